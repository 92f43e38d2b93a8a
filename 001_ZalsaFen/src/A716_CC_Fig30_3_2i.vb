' Provides the overhang coefficients for hipped roofs sloped above 27 and up to 45 degrees, using
' Slope-dependent lambdas like Fig 30.3-2H. Each group covers a zone in _OH and _OHS form over a
' zero positive line and has no geometry delegate. Every coefficient term is 0.8 lower than the
' matching roof-zone term in Fig 30.3-2H.
Imports ZalsaDex

''' <summary>
''' Hipped Roofs
''' </summary>
''' <remarks>Figure 30.3-2i; Components and Cladding Design Wind Pressures for Enclosed Buildings</remarks>
<Serializable()> _
Public Class A716_CC_Fig30_3_2i
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.3-2I"
        ImageName = "A716_Fig30_3_2I"

        Dim GCpRoof_1 As New CCZoneLines(10, 100, 0, 0)
        ' At Slope 30 this gives -1.4175 - 0.6 = -2.0175 and -0.895 - 0.405 = -1.3.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 10, Function() 200, Function() -1.4175 - 0.02 * Slope, Function() -0.895 - 0.0135 * Slope)})

        ' At Slope 30 the limits are 3 and 130, and the coefficients are -2.61 and -1.6.
        Zones.Add(New CCZones(Me) With {.Zones = {"2e_OH", "2e_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 3, Function() 280 - 5 * Slope, Function() -0.6 - 0.067 * Slope, Function() -1.6)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2r_OH", "2r_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 7, Function() 100, Function() 0.2 - 0.082 * Slope, Function() -1.8)})
        ' At Slope 30 the first limit is 9 - 0.125*30 = 5.25, and the first coefficient is 0.45 -
        ' 3.24 = -2.79.
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"},
                                        .GCpPositive = GCpRoof_1,
                                        .GCpNegative = New CCZoneLines(Function() 9 - 0.125 * Slope, Function() 50, Function() 0.45 - 0.108 * Slope, Function() -1.8)})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                                               .ValidRoofTypes = {"Hipped"},
                                               .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2r_OH", "2r_OHS", "3_OH", "3_OHS"},
                                               .HtCriteria = {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}}

        CustomAreas = {10, 20}

    End Sub

End Class
