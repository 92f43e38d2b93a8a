' Defines the overhang coefficients for hipped roofs sloped above 7 and up to 20 degrees. Each of
' the four groups covers one zone in its _OH and _OHS forms, all share a zero positive line, and
' none has a geometry delegate, unlike the roof zones of Fig 30.3-2E.
Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2f; Components and Cladding Design Wind Pressures for Enclosed Buildings</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2f
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.3-2F"
        ImageName = "A716_Fig30_3_2F"

        ' Both positive values are 0, leaving only the negative lines to vary.
        Dim GCpRoof_1 As New CCZoneLines(10, 100, 0, 0)
        ' Zone 1 uses limits 20 and 100 under 0.8 but 10 and 100 under 0.5, and its second set
        ' ends at -2, more negative than its -1.8 start.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(0.8, 20, 100, -2.3, -2, 0.5, 10, 100, -1.8, -2)})
        ' For 2r both five-value sets are identical (-2.9 to -2.3), so the leading 0.8 or 0.5
        ' makes no difference here.
        Zones.Add(New CCZones(Me) With {.Zones = {"2r_OH", "2r_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(0.8, 10, 200, -2.9, -2.3, 0.5, 10, 200, -2.9, -2.3)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2e_OH", "2e_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(0.8, 10, 200, -3.1, -2.4, 0.5, 10, 200, -2.3, -2.1)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(0.8, 10, 200, -3.7, -1.9, 0.5, 10, 200, -2.9, -1.6)})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                                               .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2r_OH", "2r_OHS", "3_OH", "3_OHS"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                                               .ValidRoofTypes = {"Hipped"},
                                               .HtCriteria = {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 20)}}

        CustomAreas = {50}

    End Sub

End Class
