' Supplies canopy coefficients from fixed breakpoint values at areas 10, 100 and 1000. The
' exception is the combined-surface negative line, whose three values depend on CanopyHcHe. Its
' criteria require only a canopy taller than 60, with no upper height bound.
Imports ZalsaDex.Extensions

<Serializable> _
Public Class A722_CC_Fig30_9_2AB
    Inherits CCFigureBase

    Public Sub New()
        Reference = String.Format("{0}30.9-2A/B", Ref.Fig)
        ImageName = "A716_Fig30_11_1_CC"

        Dim LineGCpPositive As CCZoneLines = New CCZoneLines(10, 100, 0.8, 0.6)

        Zones.Add(New CCZones(Me) With {.Zones = {"Upper Surface"},
            .GCpPositive = LineGCpPositive,
            .GCpNegative = New CCZoneLines(10, 100, 1000, -1.9, -1.7, -1)})

        Zones.Add(New CCZones(Me) With {.Zones = {"Lower Surface"},
            .GCpPositive = LineGCpPositive,
            .GCpNegative = New CCZoneLines(10, 100, 1000, -1, -0.8, -0.5)})

        Zones.Add(New CCZones(Me) With {.Zones = {"Upr & Lwr Surf"},
                  .GCpPositive = New CCZoneLines(10, 100, 0.9, 0.65),
                  .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() 1000, AddressOf LowerGCp, AddressOf MiddleGCp, AddressOf UpperGCp)})

        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Canopy"},
            .HtCriteria = New ClsValueCriteriaCollection From
            {
                New ClsValueCriteria(">", 60)
            }
        }

        CustomAreas = {20, 50}
    End Sub

    Private Function LowerGCp() As Double
        ' The 0.9 threshold is exclusive: 0.89 gives -1.3, while exactly 0.9 gives -2.3.
        If CanopyHcHe < 0.9 Then Return -1.3
        Return -2.3
    End Function

    Private Function MiddleGCp() As Double
        If CanopyHcHe < 0.9 Then Return -0.75
        Return -2.1
    End Function

    Private Function UpperGCp() As Double
        If CanopyHcHe < 0.9 Then Return -0.75
        Return -1.2
    End Function

End Class
