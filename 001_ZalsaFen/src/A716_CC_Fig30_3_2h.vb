' Builds the hipped-roof coefficients for slopes above 27 and up to 45 degrees, where the negative
' lines are lambdas of Slope instead of constants. Because each lambda reads Slope when it runs,
' the coefficients follow the slope current at evaluation, not at construction. All four roof
' zones share a positive line from 0.9 to 0.3, and each has its own geometry delegate.
Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2h; Components and Cladding Design Wind Pressures for Enclosed Buildings</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2h
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.3-2H"
        ImageName = "A716_Fig30_3_2H"

        Dim GCpRoof_1 As New CCZoneLines(3, 100, 0.9, 0.3)
        ' At Slope 30, zone 1 gives -0.6175 - 0.6 = -1.2175 and -0.095 - 0.405 = -0.5.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 10, Function() 200, Function() -0.6175 - 0.02 * Slope, Function() -0.095 - 0.0135 * Slope),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone1(Fig, Nothing)})
        ' The second limit shrinks with slope: 280 - 5*30 = 130 at 30 degrees and 55 at 45; the
        ' first coefficient is 0.2 - 2.01 = -1.81 at 30.
        Zones.Add(New CCZones(Me) With {.Zones = {"2e"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 3, Function() 280 - 5 * Slope, Function() 0.2 - 0.067 * Slope, Function() -0.8),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone2e(Fig, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2r"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 7, Function() 100, Function() 1 - 0.082 * Slope, Function() -1),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone2r(Fig, Nothing)})
        ' Even the first limit varies here: 9 - 0.135*30 = 4.95, with coefficient 1.25 - 3.24 =
        ' -1.99.
        Zones.Add(New CCZones(Me) With {.Zones = {"3"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 9 - 0.135 * Slope, Function() 50, Function() 1.25 - 0.108 * Slope, Function() -1),
                                        .DelegateGeometries = Function(Fig) A716CC.Hipped2EZone3(Fig, Nothing)})


        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                                               .ValidRoofTypes = {"Hipped"},
                                               .ValidZoneTypes = {"1", "2e", "2r", "3"},
                                               .HtCriteria = {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}}

        CustomAreas = {10, 20}

    End Sub

End Class
