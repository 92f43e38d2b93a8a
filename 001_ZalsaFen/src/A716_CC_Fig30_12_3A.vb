' Defines the serializable CCFigureBase subclass for Curve A of figure 30.12-3, using the
' grouped-bin image. Its constructor adds zones 1, 2, 3a and 3b. All four zones share one positive
' line, and each zone's negative line is fixed. The grouped A criteria are then cloned and
' narrowed to those zone names.
Imports ZalsaDex

<Serializable()>
Public Class A716_CC_Fig30_12_3A
    Inherits CCFigureBase

    Public Sub New()

        Reference = $"{Ref.Fig}30.12-3 Curve A"
        ImageName = "A716_Bin_Group"


        'GCp
        Dim GCpP As New CCZoneLines(100, 1000, 0.3, 0.2)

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
              {.Zones = {"3a"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -2.6, -2.1)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"3b"},
               .GCpPositive = GCpP,
               .GCpNegative = New CCZoneLines(100, 1000, -2, -1.6)
               })

        ' ValidZoneTypes includes 3a and 3b rather than 3 and 4, matching the zones added above.
        Me.Criteria = A716_Ch30P7_Criteria.Criteria_BinGroupedA.Clone

        Me.Criteria.ValidZoneTypes = {"1", "2", "3a", "3b"}

    End Sub

End Class
