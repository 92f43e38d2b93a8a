' Defines the serializable CCFigureBase subclass for Curve B of figure 30.12-2, built the same way
' as Curve A. Its zone names and negative lines are identical to Curve A's. It differs only in the
' shared positive line, 0.5 and 0.4 instead of 0.3 and 0.2, and in cloning the bin-isolated B
' criteria.
Imports ZalsaDex

<Serializable()>
Public Class A716_CC_Fig30_12_2B
    Inherits CCFigureBase

    Public Sub New()

        Reference = $"{Ref.Fig}30.12-2 Curve B"
        ImageName = "A716_Bin_Isolated"

        'GCp
        Dim GCpP As New CCZoneLines(100, 1000, 0.5, 0.4)

        Zones.Add(New CCZones(Me) With
              {.Zones = {"1"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -0.8, -0.65)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"2"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -0.5, -0.4)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"3"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -1.2, -0.95)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"4"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -1.4, -1.15)
               })


        ' ValidZoneTypes replaces whatever the cloned B criteria held and must list exactly the
        ' four zone names registered above.
        Me.Criteria = A716_Ch30P7_Criteria.Criteria_BinIsolatedB.Clone

        Me.Criteria.ValidZoneTypes = {"1", "2", "3", "4"}

    End Sub

End Class
