' Defines the serializable CCFigureBase subclass for figure 30.12-4, with zones 5a, 5b, 8 and 9 on
' the grouped-bin image. Zone 5a carries a positive line with a zero negative line. The other
' three zones share a zero positive line and have separate negative lines. Unlike the other
' figures, its criteria are built here instead of cloned.
Imports ZalsaDex

<Serializable()>
Public Class A716_CC_Fig30_12_4
    Inherits CCFigureBase

    Public Sub New()

        Reference = $"{Ref.Fig}30.12-4"
        ImageName = "A716_Bin_Group"

        Dim GCpN As CCZoneLines

        Zones.Add(New CCZones(Me) With
              {.Zones = {"5a"},
               .GCpPositive = New CCZoneLines(100, 1000, 1.2, 1),
               .GCpNegative = New CCZoneLines(100, 1000, 0, 0)
               })

        ' GCpN, a 100-to-1000 line with both values zero, serves as the positive line for zones
        ' 5b, 8 and 9, since those zones have only negative values.
        GCpN = New CCZoneLines(100, 1000, 0, 0)

        Zones.Add(New CCZones(Me) With
              {.Zones = {"5b"},
               .GCpPositive = GCpN,
               .GCpNegative = New CCZoneLines(100, 1000, -1.2, -1)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"8"},
               .GCpPositive = GCpN,
               .GCpNegative = New CCZoneLines(100, 1000, -1.6, -1.3)
               })

        Zones.Add(New CCZones(Me) With
              {.Zones = {"9"},
               .GCpPositive = GCpN,
               .GCpNegative = New CCZoneLines(100, 1000, -2.5, -2)
               })

        ' Criteria accept only grouped bins, silos or tanks with diameter at most 120 and
        ' slenderness above 0.25 up to 4; for example, slenderness 0.25 fails the strict ">" check
        ' while 4 passes "<=".
        Me.Criteria = New ClsMethodCriteria() With
            {
                .ValidStructureTypes = {"Bin", "Silo", "Tank"},
                .ValidZoneTypes = {"5a", "5b", "8", "9"},
                .BinMustBeGroup = True,
                .DiameterCriteria = New ClsValueCriteriaCollection From
                    {New ClsValueCriteria("<=", 120)},
                .SlendernessCriteria = New ClsValueCriteriaCollection From
                    {New ClsValueCriteria(">", 0.25),
                     New ClsValueCriteria("<=", 4)}
            }

    End Sub

End Class
