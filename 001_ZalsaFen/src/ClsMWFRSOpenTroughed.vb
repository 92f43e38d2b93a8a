' Supplies the troughed-roof version of the open-building main wind-force calculation on top of
' ClsMWFRSOpenBase. It picks the figure to show from the wind direction, names which roof panels
' are windward and leeward, and fills four net pressure coefficients from the wind-flow condition
' and the roof angle Theta. Calc_Cn writes Cnw_A, Cnl_A, Cnw_B and Cnl_B, so WindFlow and Theta
' must be set before it runs.
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions

<Serializable>
Public Class ClsMWFRSOpenTroughed
    Inherits ClsMWFRSOpenBase

    Sub New()
        MyBase.New
        MWFRSOpenAlongRidge = New ClsMWFRSOpenAlongRidge()
    End Sub

    Protected Overrides Function GetImageName() As String
        ' Only the exact text "Wind Dir 90 Deg" selects the troughed figure; any other direction,
        ' including an empty one, gets the general figure.
        If Wind_Direction <> "Wind Dir 90 Deg" Then
            Return "A710_Fig27_4_6"
        Else
            Return "A710_Fig27_4_7_Troughed"
        End If
    End Function


    Protected Overrides Function GetPanelsWW() As ClsPanel_Collection
        ' Panels labelled "Roof_-Y" are treated as windward and "Roof_+Y" as leeward, so the -Y
        ' side faces the wind.
        Return Panels.Find_Panels("Roof_-Y", 0, 0)
    End Function
    Protected Overrides Function GetPanelsLW() As ClsPanel_Collection
        Return Panels.Find_Panels("Roof_+Y", 0, 0)
    End Function


    Protected Overrides Sub Calc_Cn()
        Dim Cn(9) As Double
        Dim xcol As New List(Of Double)
        Dim ycol As New List(Of Double)
        Dim ZCombCn1 As New List(Of List(Of Double))
        Dim ZCombCn2 As New List(Of List(Of Double))

        xcol.AddRange(New List(Of Double) From {1.0, 2.0})
        ' The column keys are roof angles in 7.5-degree steps. The fourth argument of each lookup
        ' is one of the row keys in xcol.
        ycol.AddRange(New List(Of Double) From {7.5, 15.0, 22.5, 30.0, 37.5, 45.0})

        If WindFlow = "Clear" Then
            ' Below 7.5 degrees, the first column, fixed coefficients are used instead of a table
            ' lookup.
            If Theta < 7.5 Then
                Cn(1) = 1.2
                Cn(2) = 0.3
                Cn(3) = -1.1
                Cn(4) = -0.1
            Else
                ' Row 1 of each table feeds the windward coefficient and row 2 the leeward one.
                ' For example, Theta = 30 under clear flow reads -1.3 and -0.3 for case A.
                ZCombCn1.Add(New List(Of Double) From {-1.1, -1.1, -1.1, -1.3, -1.3, -1.1})
                ZCombCn1.Add(New List(Of Double) From {0.3, 0.4, -0.1, -0.3, -0.6, -0.9})
                Cn(1) = List_InterpolateDouble(xcol, ycol, ZCombCn1, 1, Theta, False)
                Cn(2) = List_InterpolateDouble(xcol, ycol, ZCombCn1, 2, Theta, False)
                ZCombCn2.Add(New List(Of Double) From {-0.2, 0.1, -0.1, -0.1, 0.2, 0.3})
                ZCombCn2.Add(New List(Of Double) From {1.2, 1.1, 0.8, 0.9, 0.6, 0.5})
                Cn(3) = List_InterpolateDouble(xcol, ycol, ZCombCn2, 1, Theta, False)
                Cn(4) = List_InterpolateDouble(xcol, ycol, ZCombCn2, 2, Theta, False)
            End If

        ElseIf WindFlow = "Obstructed" Then
            If Theta < 7.5 Then
                Cn(1) = -0.5
                Cn(2) = -1.2
                Cn(3) = -1.1
                Cn(4) = -0.6
            Else
                ZCombCn1.Add(New List(Of Double) From {-1.6, -1.2, -1.2, -1.4, -1.4, -1.2})
                ZCombCn1.Add(New List(Of Double) From {-0.5, -0.5, -0.6, -0.4, -0.3, -0.3})
                Cn(1) = List_InterpolateDouble(xcol, ycol, ZCombCn1, 1, Theta, False)
                Cn(2) = List_InterpolateDouble(xcol, ycol, ZCombCn1, 2, Theta, False)
                ZCombCn2.Add(New List(Of Double) From {-0.9, -0.6, -0.8, -0.2, -0.3, -0.3})
                ZCombCn2.Add(New List(Of Double) From {-0.8, -0.8, -0.8, -0.5, -0.4, -0.4})
                Cn(3) = List_InterpolateDouble(xcol, ycol, ZCombCn2, 1, Theta, False)
                Cn(4) = List_InterpolateDouble(xcol, ycol, ZCombCn2, 2, Theta, False)
            End If
        End If

        ' If WindFlow is neither "Clear" nor "Obstructed", the array keeps its zero defaults and
        ' all four coefficients become 0.
        Cnw_A = Cn(1)
        Cnl_A = Cn(2)
        Cnw_B = Cn(3)
        Cnl_B = Cn(4)
    End Sub




End Class
