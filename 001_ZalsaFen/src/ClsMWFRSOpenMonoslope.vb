' Computes net pressure coefficients for an open monoslope roof, for one wind direction and one
' flow condition. Calc_Cn fills two zones, A and B, with windward and leeward values, taken either
' from fixed values or from tables keyed by row and roof angle. GetPanelsWW and GetPanelsLW choose
' which roof face counts as windward for that direction. GetImageName picks the figure to match.
' The base class supplies Theta, WindFlow, Wind_Direction and Panels, and consumes the Cn fields
' and the panel sets.
Imports ZalsaDex
<Serializable> Public Class ClsMWFRSOpenMonoslope
    Inherits ClsMWFRSOpenBase

    Public Sub New()
        MyBase.New()
        ' Along-ridge loading is delegated to a separate calculator, created here so every
        ' monoslope instance has one.
        MWFRSOpenAlongRidge = New ClsMWFRSOpenAlongRidge()
    End Sub

    Protected Overrides Function GetImageName() As String
        Dim ImageName As String
        ' Only the exact strings for 0 and 90 degrees are matched. Any other direction string
        ' falls through to the 180 degree figure.
        Select Case Wind_Direction
            Case "Wind Dir 0 Deg"
                ImageName = "A710_Fig27_4_4_0Deg"
            Case "Wind Dir 90 Deg"
                ImageName = "A710_Fig27_4_7_Monoslope"
            Case Else
                ImageName = "A710_Fig27_4_4_180Deg"
        End Select
        Return ImageName
    End Function

    Protected Overrides Function GetPanelsWW() As ClsPanel_Collection
        ' At 0 degrees the -Y roof face is windward. Every other direction, including 90, treats
        ' +Y as windward.
        If Wind_Direction = "Wind Dir 0 Deg" Then Return Panels.Find_Panels("Roof_-Y") 'So code takes the first solution
        Return Panels.Find_Panels("Roof_+Y") 'So code takes the first solution
    End Function

    Protected Overrides Function GetPanelsLW() As ClsPanel_Collection
        ' The faces mirror GetPanelsWW, so windward and leeward never resolve to the same face for
        ' a given direction.
        If Wind_Direction = "Wind Dir 0 Deg" Then Return Panels.Find_Panels("Roof_+Y") 'So code takes the first solution
        Return Panels.Find_Panels("Roof_-Y") 'So code takes the first solution
    End Function

    ''' <summary>
    ''' Slots 1 to 4 of CpArr come from table A and slots 5 to 8 from table B. Within each table,
    ''' rows 1 and 2 are used for 0 degrees and rows 3 and 4 for the other directions. If WindFlow
    ''' is neither "Clear" nor "Obstructed", every slot stays 0 and all four Cn values end up 0.
    ''' </summary>
    Protected Overrides Sub Calc_Cn()

        Dim CpArr(9) As Double
        Dim Betas As New List(Of Double)
        Dim Thetas As New List(Of Double)
        Dim Cp_A As New List(Of List(Of Double))
        Dim Cp_B As New List(Of List(Of Double))

        ' Row keys for the tables. Each table has five rows but only keys 1.0 to 4.0 are
        ' requested, and row 5 repeats row 4.
        Betas.AddRange(New List(Of Double) From {1.0, 2.0, 3.0, 4.0, 5.0})
        ' Column keys are roof angles in degrees. They line up with the six values in each table
        ' row.
        Thetas.AddRange(New List(Of Double) From {7.5, 15.0, 22.5, 30.0, 37.5, 45.0})

        If WindFlow = "Clear" Then
            ' Angles below the first table column of 7.5 use fixed coefficients instead of a table
            ' lookup.
            If Theta < 7.5 Then
                CpArr(1) = 1.2 : CpArr(2) = 0.3 : CpArr(3) = 1.2 : CpArr(4) = 0.3
                CpArr(5) = -1.1 : CpArr(6) = -0.1 : CpArr(7) = -1.1 : CpArr(8) = -0.1
            Else
                ' Example: for Clear flow at Theta 15, row 1 of table A holds -0.9 in the 15
                ' degree column.
                Cp_A.Add(New List(Of Double) From {-0.6, -0.9, -1.5, -1.8, -1.8, -1.6})
                Cp_A.Add(New List(Of Double) From {-1.0, -1.3, -1.6, -1.8, -1.8, -1.8})
                Cp_A.Add(New List(Of Double) From {0.9, 1.3, 1.7, 2.1, 2.1, 2.2})
                Cp_A.Add(New List(Of Double) From {1.5, 1.6, 1.8, 2.1, 2.2, 2.5})
                Cp_A.Add(New List(Of Double) From {1.5, 1.6, 1.8, 2.1, 2.2, 2.5})
                CpArr(1) = List_InterpolateDouble(Betas, Thetas, Cp_A, 1.0, Theta)
                CpArr(2) = List_InterpolateDouble(Betas, Thetas, Cp_A, 2.0, Theta)
                CpArr(3) = List_InterpolateDouble(Betas, Thetas, Cp_A, 3.0, Theta)
                CpArr(4) = List_InterpolateDouble(Betas, Thetas, Cp_A, 4.0, Theta)

                Cp_B.Add(New List(Of Double) From {-1.4, -1.9, -2.4, -2.5, -2.4, -2.3})
                Cp_B.Add(New List(Of Double) From {0.0, 0.0, -0.3, -0.5, -0.6, -0.7})
                Cp_B.Add(New List(Of Double) From {1.6, 1.8, 2.2, 2.6, 2.7, 2.6})
                Cp_B.Add(New List(Of Double) From {0.3, 0.6, 0.7, 1.0, 1.1, 1.4})
                Cp_B.Add(New List(Of Double) From {0.3, 0.6, 0.7, 1.0, 1.1, 1.4})
                CpArr(5) = List_InterpolateDouble(Betas, Thetas, Cp_B, 1.0, Theta)
                CpArr(6) = List_InterpolateDouble(Betas, Thetas, Cp_B, 2.0, Theta)
                CpArr(7) = List_InterpolateDouble(Betas, Thetas, Cp_B, 3.0, Theta)
                CpArr(8) = List_InterpolateDouble(Betas, Thetas, Cp_B, 4.0, Theta)
            End If
        ElseIf WindFlow = "Obstructed" Then
            If Theta < 7.5 Then
                CpArr(1) = -0.5 : CpArr(2) = -1.2 : CpArr(3) = -0.5 : CpArr(4) = -1.2
                CpArr(5) = -1.1 : CpArr(6) = -0.6 : CpArr(7) = -1.1 : CpArr(8) = -0.6
            Else
                Cp_A.Add(New List(Of Double) From {-1.0, -1.1, -1.5, -1.5, -1.5, -1.3})
                Cp_A.Add(New List(Of Double) From {-1.5, -1.5, -1.7, -1.8, -1.8, -1.8})
                Cp_A.Add(New List(Of Double) From {-0.2, 0.4, 0.5, 0.6, 0.7, 0.8})
                Cp_A.Add(New List(Of Double) From {-1.2, -1.1, -1.0, -1.0, -0.9, -0.9})
                Cp_A.Add(New List(Of Double) From {-1.2, -1.1, -1.0, -1.0, -0.9, -0.9})
                CpArr(1) = List_InterpolateDouble(Betas, Thetas, Cp_A, 1.0, Theta)
                CpArr(2) = List_InterpolateDouble(Betas, Thetas, Cp_A, 2.0, Theta)
                CpArr(3) = List_InterpolateDouble(Betas, Thetas, Cp_A, 3.0, Theta)
                CpArr(4) = List_InterpolateDouble(Betas, Thetas, Cp_A, 4.0, Theta)

                Cp_B.Add(New List(Of Double) From {-1.7, -2.1, -2.3, -2.3, -2.2, -1.9})
                Cp_B.Add(New List(Of Double) From {-0.8, -0.6, -0.9, -1.1, -1.1, -1.2})
                Cp_B.Add(New List(Of Double) From {0.8, 1.2, 1.3, 1.6, 1.9, 2.1})
                Cp_B.Add(New List(Of Double) From {-0.3, -0.3, 0.0, 0.1, 0.3, 0.4})
                Cp_B.Add(New List(Of Double) From {-0.3, -0.3, 0.0, 0.1, 0.3, 0.4})
                CpArr(5) = List_InterpolateDouble(Betas, Thetas, Cp_B, 1.0, Theta)
                CpArr(6) = List_InterpolateDouble(Betas, Thetas, Cp_B, 2.0, Theta)
                CpArr(7) = List_InterpolateDouble(Betas, Thetas, Cp_B, 3.0, Theta)
                CpArr(8) = List_InterpolateDouble(Betas, Thetas, Cp_B, 4.0, Theta)
            End If
        End If

        ' The 0 degree case takes slots 1, 2, 5 and 6. Every other direction takes slots 3, 4, 7
        ' and 8.
        Select Case Wind_Direction
            Case "Wind Dir 0 Deg" : Cnw_A = CpArr(1) : Cnl_A = CpArr(2) : Cnw_B = CpArr(5) : Cnl_B = CpArr(6)
            Case Else : Cnw_A = CpArr(3) : Cnl_A = CpArr(4) : Cnw_B = CpArr(7) : Cnl_B = CpArr(8)
        End Select

    End Sub

End Class
