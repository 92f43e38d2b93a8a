' Produces canopy pressure coefficients for heights between 60 and 90 by blending two fixed-height
' figures. Each negative coefficient is a deferred function that calls GCp. GCp reads the current
' height and asks both underlying figures for that zone and area before interpolating. Results
' therefore follow later height changes rather than the height at construction.
Imports ZalsaDex.Extensions
<Serializable> _
Public Class A722_CC_Fig30_9_1_2_Alt
    Inherits CCFigureBase
    Private ReadOnly Fig30_9_1AB = New A722_CC_Fig30_9_1AB
    Private ReadOnly Fig30_9_2AB = New A722_CC_Fig30_9_2AB
    Public Sub New()
        Reference = String.Format("{0}30.9 Alt", Ref.Sec)
        ImageName = "A716_Fig30_11_1_CC"

        ' One positive line object is shared by the upper and lower surface zones.
        Dim LineGCpPositive As CCZoneLines = New CCZoneLines(10, 100, 0.8, 0.6)

        Zones.Add(New CCZones(Me) With {.Zones = {"Upper Surface"},
            .GCpPositive = LineGCpPositive,
            .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() 1000, Function() GCp("Upper Surface", 10, False), Function() GCp("Upper Surface", 100, False), Function() GCp("Upper Surface", 1000, False))})

        Zones.Add(New CCZones(Me) With {.Zones = {"Lower Surface"},
            .GCpPositive = LineGCpPositive,
            .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() 1000, AddressOf GCpLower10, AddressOf GCpLower100, AddressOf GCpLower1000)})

        Zones.Add(New CCZones(Me) With {.Zones = {"Upr & Lwr Surf"},
            .GCpPositive = New CCZoneLines(10, 100, 0.9, 0.65),
            .GCpNegative = New CCZoneLines(Function() 10, Function() 100, Function() 1000, Function() GCp("Upr & Lwr Surf", 10, False), Function() GCp("Upr & Lwr Surf", 100, False), Function() GCp("Upr & Lwr Surf", 1000, False))})

        Dim Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Canopy"},
            .HtCriteria = New ClsValueCriteriaCollection From
            {
                New ClsValueCriteria(">", 60),
                New ClsValueCriteria("<", 90)
            }
        }

        ' This uses the same structure type and height range as the A722_CC_Ch30Pt4a method, so
        ' the figure is offered wherever that method is.
        Me.Criteria = Criteria
        CustomAreas = {20, 50}
    End Sub

    ''' <summary>
    ''' X1 and X2 pair the first and second figures' values with heights 60 and 90, and Ht is placed
    ''' on that span. For example, a height of 75 lies at its midpoint.
    ''' </summary>
    Private Function GCp(Zone As String, Area As Double, Positive As Boolean) As Double
        Dim X1 As Double = 60
        Dim X = Ht
        Dim X2 As Double = 90
        Dim Y11 As Double = Fig30_9_1AB.GetGCp(Zone, Area, Positive)
        Dim Y22 As Double = Fig30_9_2AB.GetGCp(Zone, Area, Positive)

        Return Interpolate_LinLin(X1, X, X2, Y11, Y22, True)
    End Function

    ''' <summary>
    ''' These named wrappers act like the lambdas used for the other zones. They fix the area at 10,
    ''' 100 or 1000 and always request the negative value.
    ''' </summary>
    Private Function GCpLower10() As Double
        Return GCp("Lower Surface", 10, False)
    End Function

    Private Function GCpLower100() As Double
        Return GCp("Lower Surface", 100, False)
    End Function

    Private Function GCpLower1000() As Double
        Return GCp("Lower Surface", 1000, False)
    End Function

End Class
