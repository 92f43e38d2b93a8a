' Defines the serializable CCFigureBase subclass for Curve B of figure 30.12-3. Zones 1, 2 and 3b
' have fixed lines. Zone 4's negative line is built from delegates that read Slope, so its values
' follow the slope when evaluated rather than when constructed. A warning records the slope rule
' for zone 4.
Imports ZalsaDex

<Serializable()>
Public Class A716_CC_Fig30_12_3B
    Inherits CCFigureBase

    Public Sub New()

        Reference = $"{Ref.Fig}30.12-3 Curve B"
        ImageName = "A716_Bin_Group"

        'GCp
        Dim GCpP As New CCZoneLines(100, 1000, 0.5, 0.4)

        Zones.Add(New CCZones(Me) With
              {.Zones = {"1"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -1.3, -1.05)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"2"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -0.7, -0.6)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"3b"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -2, -1.6)
               })

        ' Using the Func overload defers the Slope check: with Slope 20 the line yields -2 and
        ' -1.6, the same as zone 3b, while Slope 15 or 10 yields -1.3 and -1.05, the same as zone
        ' 1.
        Zones.Add(New CCZones(Me) With
              {.Zones = {"4"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(Function() 100,
                                              Function() 1000,
                                              Function() If(Slope > 15, -2, -1.3),
                                              Function() If(Slope > 15, -1.6, -1.05))
               })

        Me.Criteria = A716_Ch30P7_Criteria.Criteria_BinGroupedB.Clone

        Me.Criteria.ValidZoneTypes = {"1", "2", "3b", "4"}

        ' The warning text explains the slope switch coded in zone 4's negative line, so keep the
        ' 15° threshold in both places the same.
        Warnings.Add("Zone 4", $"Per Note 7 of {Ref.Ch30.Bin.Group.Roof}, Zone 4 is only applicable for θ > 15°.  If θ ≤ 15° then Zone 1 values are used for Zone 4.", False)

    End Sub

End Class
