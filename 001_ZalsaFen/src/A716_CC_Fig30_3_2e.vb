' Sets up the components-and-cladding coefficients for hipped roofs sloped above 7 and up to 20
' degrees. The constructor registers three zone groups, each pairing a positive and a negative
' coefficient line with a delegate that builds that zone's geometry, then sets the criteria that
' decide when the figure applies.
Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2e; Components and Cladding Design Wind Pressures for Enclosed Buildings</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2e
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.3-2E"
        ImageName = "A716_Fig30_3_2E"

        Dim GCpRoof_1 As New CCZoneLines(10, 100, 0.7, 0.3)
        ' The ten-value negative line carries two five-value sets, led by 0.8 and 0.5, each with
        ' its own limits (20, 100) and its own pair of suction coefficients.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(0.8, 20, 100, -1.8, -1, 0.5, 20, 100, -1.3, -1),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone1(Fig, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2r"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(10, 200, -2.4, -1.3),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone2r(Fig, Nothing)})
        Dim GCpRoof2e_3 = New CCZoneLines(0.8, 10, 200, -2.6, -1.4, 0.5, 10, 200, -1.8, -1.1)
        ' Zones 2e and 3 share one group, so both receive identical coefficients and a single
        ' geometry delegate.
        Zones.Add(New CCZones(Me) With {.Zones = {"2e", "3"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = GCpRoof2e_3,
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone2e_3(Fig, Nothing, Nothing)})

        ' The LessThan7Deg subclass keeps everything set here and replaces only this slope rule.
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                                               .ValidRoofTypes = {"Hipped"},
                                               .ValidZoneTypes = {"1", "2r", "2e", "3"},
                                               .HtCriteria = {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 20)}}

        CustomAreas = {50}

    End Sub

End Class
