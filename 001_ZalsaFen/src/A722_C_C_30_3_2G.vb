' Defines figure 30.3-2G for hipped roofs with slopes above 27 and up to 45 and heights up to 60,
' plus an overhang variant with the same limits and overhang zone names. The main class builds
' zones 1, 2 and 3, each with one shared positive line and negative lines interpolated linearly in
' Slope. The overhang class takes its zones from Overhang and builds a separate main figure to
' supply its special criteria.
Imports ZalsaDex
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_2g
    Inherits CCFigureBase

    Sub New()
        Me.Reference = $"{Ref.Fig}30.3-2G"
        Me.ImageName = "A722_Fig30_3_2E"

        ' This single CCZoneLines instance is shared as the positive line of all three zones, so a
        ' change to it affects each of them.
        Dim gLimits As New CCZoneLines(10, 100, 0.7, 0.3)

        ' Zone 1 negative lines interpolate linearly in Slope between 27 and 45 and are
        ' re-evaluated on each call: the first runs from -1.4 at 27 to -1.5 at 45 (Slope 36 gives
        ' -1.45), and the second runs from -0.8 to -0.7.
        Me.Zones.Add(
            New CCZones(Me) With {
                .Zones = {"1"},
                .GCpPositive = gLimits,
                .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() (-1.5 + 1.4) * (Slope - 27) / 18 - 1.4,
                                               Function() (-0.7 + 0.8) * (Slope - 27) / 18 - 0.8),
                .DelegateGeometries = AddressOf A716CC.HippedZone1
            }
        )

        ' Zone 2 negative lines run from -2.0 at Slope 27 to -1.8 at 45, and from -1.0 to -0.8.
        Me.Zones.Add(
            New CCZones(Me) With {
                .Zones = {"2"},
                .GCpPositive = gLimits,
                .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() (-1.8 + 2.0) * (Slope - 27) / 18 - 2.0,
                                               Function() (-0.8 + 1.0) * (Slope - 27) / 18 - 1.0),
                .DelegateGeometries = AddressOf A722CC.Hipped2EZone2
            }
        )

        ' The first zone 3 negative line goes from -2.0 at Slope 27 to -2.4 at 45; the second
        ' stays at -1.0.
        Me.Zones.Add(
            New CCZones(Me) With {
                .Zones = {"3"},
                .GCpPositive = gLimits,
                .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() (-2.4 + 2.0) * (Slope - 27) / 18 - 2.0,
                                               Function() -1.0),
                .DelegateGeometries = AddressOf A722CC.Hipped2EZone3
            }
        )

        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 60)
            },
            .ValidZoneTypes = {"1", "2", "3"},
            .SlopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", 27),
                New ClsValueCriteria("<=", 45)
            }
        }

        Me.CustomAreas = {+10.0, +20.0}

    End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2g_OH
    Inherits CCFigureBase

    Sub New()

        Me.Reference = $"{Ref.Fig}30.3-2G"
        Me.ImageName = "A722_Fig30_3_2E"

        ' All zones come from Overhang.OH_Zones, which is built against this instance.
        Me.Zones.AddRange(Overhang.OH_Zones(Me))

        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 60)
            },
            .ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"},
            .SlopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", 27),
                New ClsValueCriteria("<=", 45)
            }
        }

        Me.CustomAreas = {+10.0, +20.0}

        ' A fresh A722_CC_Fig30_3_2g is built here, so the overhang special criteria refer to a
        ' separate figure rather than to this one.
        Me.SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2g))

    End Sub

End Class
