' Defines a serializable CCFigureBase subclass whose constructor fills in the reference label, the
' image name, four zone entries and the criteria for Curve A of figure 30.12-2. Each zone is a
' CCZones tied back to this figure and holds a positive and a negative CCZoneLines.
Imports ZalsaDex

<Serializable()>
Public Class A716_CC_Fig30_12_2A
    Inherits CCFigureBase

    Public Sub New()

        Reference = $"{Ref.Fig}30.12-2 Curve A"
        ImageName = "A716_Bin_Isolated"


        'GCp
        Dim GCpP As New CCZoneLines(100, 1000, 0.3, 0.2)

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


        ' Criteria start as a Clone of the bin-isolated A set, then ValidZoneTypes is overwritten
        ' with the zone names added above, so both lists must be kept matching when a zone is
        ' added or renamed.
        Me.Criteria = A716_Ch30P7_Criteria.Criteria_BinIsolatedA.Clone

        Me.Criteria.ValidZoneTypes = {"1", "2", "3", "4"}

    End Sub

End Class
