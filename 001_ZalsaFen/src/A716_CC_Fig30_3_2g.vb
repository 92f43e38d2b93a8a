' Sets up hipped-roof coefficients for slopes above 20 and up to 27 degrees, with roof and
' overhang zones in one figure. The roof groups (1, and 2e, 2r, 3 together) share a positive line
' from 0.7 to 0.3 and carry geometry delegates; the three overhang groups share a zero positive
' line and have none. Unlike the 7 to 20 degree figures, every negative line here uses the
' four-value form with a single set.
Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2g; Components and Cladding Design Wind Pressures for Enclosed Buildings</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2g
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.3-2G"
        ImageName = "A716_Fig30_3_2G"

        Dim GCpRoof_1 As New CCZoneLines(10, 100, 0.7, 0.3)
        Zones.Add(New CCZones(Me) With {.Zones = {"1"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(10, 100, -1.4, -0.8),
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone1(Fig, Nothing)})
        ' Zones 2e, 2r and 3 share one negative line, -2 to -1, and one geometry delegate.
        Dim GCpRoof2e_2r_3 = New CCZoneLines(10, 200, -2, -1)
        Zones.Add(New CCZones(Me) With {.Zones = {"2e", "2r", "3"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = GCpRoof2e_2r_3,
                                        .DelegateGeometries = Function(Fig) A716CC.HippedZone2e_2r_3(Fig, Nothing, Nothing)})

        Dim GCpRoof_2 As New CCZoneLines(10, 100, 0, 0)
        ' Overhang lines start at 7 rather than 10.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"},
                                        .GCpPositive = GCpRoof_2,
                                        .GCpNegative = New CCZoneLines(7, 200, -1.9, -1.8)})
        Dim GCp2e_2rOHS = New CCZoneLines(7, 200, -2.5, -2)
        Zones.Add(New CCZones(Me) With {.Zones = {"2e_OH", "2e_OHS", "2r_OH", "2r_OHS"},
                                        .GCpPositive = GCpRoof_2,
                                        .GCpNegative = GCp2e_2rOHS})
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"},
                                        .GCpPositive = GCpRoof_2,
                                        .GCpNegative = New CCZoneLines(7, 200, -3.1, -1.5)})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                                               .ValidRoofTypes = {"Hipped"},
                                               .HtCriteria = {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = {New ClsValueCriteria(">", 20), New ClsValueCriteria("<=", 27)}}

        ' Two custom areas are listed, 20 and 50, against one in the lower-slope figures.
        CustomAreas = {20, 50}

    End Sub

End Class
