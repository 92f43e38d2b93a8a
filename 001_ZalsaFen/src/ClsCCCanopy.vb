' Returns positive and negative GCp values for a named canopy zone by passing the area, bounds 10
' and 100 and a zone-specific pair of end values to ChartVal, and sets Fig to the chosen figure
' label.
Imports ZalsaDex
<Serializable()> Public Class ClsCCCanopy
    Private Property Canopy As New ClsCanopy

    Public Sub New(_Canopy As ClsCanopy)
        Canopy = _Canopy
    End Sub

    ' Juste pour la classe C
    Public Function Calc_GCp_Pos(Zone As String, Area As Double, ByRef Fig As String) As Double
        Select Case Zone
            Case "Upper Surface", "Lower Surface"
                Fig = "Fig 30.11-1A"
                Return ChartVal(10, Area, 100, 0.8, 0.6)
            Case "Upr & Lwr Surf"
                Fig = "Fig 30.11-1B"
                Return ChartVal(10, Area, 100, 0.9, 0.65)
            Case Else
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                Return 0
        End Select
    End Function

    ' Juste pour la classe C
    Public Function Calc_GCp_Neg(Zone As String, Area As Double, ByRef Fig As String) As Double
        Select Case Zone
            Case "Upper Surface"
                Fig = "Fig 30.11-1A"
                Return ChartVal(10, Area, 100, -1.1, -0.7)
            Case "Lower Surface"
                Fig = "Fig 30.11-1A"
                Return ChartVal(10, Area, 100, -0.8, -0.65)
            Case "Upr & Lwr Surf"
                Fig = "Fig 30.11-1B"
                ' An Hc/He ratio at or below 0.5 picks the smaller pair: for example, Hc 4 ft over
                ' He 10 ft gives 0.4, which returns the -0.55/-0.45 chart.
                If Canopy.Hc.Feet / Canopy.He.Feet <= 0.5 Then
                    Return ChartVal(10, Area, 100, -0.55, -0.45)
                Else
                    Return ChartVal(10, Area, 100, -0.85, -0.65)
                End If
            Case Else
                ' An unmatched zone leaves Fig unchanged and returns 0; for master users, Stop
                ' halts first.
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                Return 0
        End Select
    End Function

End Class
