' Computes net pressure coefficients for an open pitched roof. Calc_Cn fills zones A and B with
' windward and leeward values, either fixed below 7.5 degrees or taken from two-row tables across
' six roof angles. Unlike the monoslope version, the coefficients and the windward face do not
' depend on wind direction. Direction only changes the figure chosen.
Imports ZalsaDex
<Serializable> Public Class ClsMWFRSOpenPitched
    Inherits ClsMWFRSOpenBase

    Public Sub New()
        MyBase.New()
        MWFRSOpenAlongRidge = New ClsMWFRSOpenAlongRidge()
    End Sub

    Protected Overrides Function GetImageName() As String
        ' Only 90 degrees gets the along-ridge figure. All other directions share a single figure.
        If Wind_Direction = "Wind Dir 90 Deg" Then Return "A710_Fig27_4_7_Pitched"
        Return "A710_Fig27_4_5"
    End Function

    Protected Overrides Function GetPanelsWW() As ClsPanel_Collection
        ' The -Y face is windward for every direction, because the pitched case has no direction
        ' switch.
        Return Panels.Find_Panels("Roof_-Y") 'So code takes the first solution
    End Function

    Protected Overrides Function GetPanelsLW() As ClsPanel_Collection
        Return Panels.Find_Panels("Roof_+Y") ' So code takes the first solution
    End Function

    Protected Overrides Sub Calc_Cn()

        ' Only slots 1 to 4 are filled. Slots 1 and 2 come from table A, and slots 3 and 4 from
        ' table B.
        Dim CpArr(9) As Double
        Dim Betas As New List(Of Double)
        Dim Thetas As New List(Of Double)
        Dim Cp_A As New List(Of List(Of Double))
        Dim Cp_B As New List(Of List(Of Double))

        ' Two row keys are used: row 1 gives the windward value and row 2 the leeward value in
        ' each table.
        Betas.AddRange(New List(Of Double) From {1.0, 2.0})
        Thetas.AddRange(New List(Of Double) From {7.5, 15.0, 22.5, 30.0, 37.5, 45.0})

        If WindFlow = "Clear" Then
            If Theta < 7.5 Then
                CpArr(1) = 1.2 : CpArr(2) = 0.3
                CpArr(3) = -1.1 : CpArr(4) = -0.1
            Else
                Cp_A.Add(New List(Of Double) From {1.1, 1.1, 1.1, 1.3, 1.3, 1.1})
                Cp_A.Add(New List(Of Double) From {-0.3, -0.4, 0.1, 0.3, 0.6, 0.9})
                CpArr(1) = List_InterpolateDouble(Betas, Thetas, Cp_A, 1.0, Theta)
                CpArr(2) = List_InterpolateDouble(Betas, Thetas, Cp_A, 2.0, Theta)

                Cp_B.Add(New List(Of Double) From {0.2, 0.1, -0.1, -0.1, -0.2, -0.3})
                Cp_B.Add(New List(Of Double) From {-1.2, -1.1, -0.8, -0.9, -0.6, -0.5})
                CpArr(3) = List_InterpolateDouble(Betas, Thetas, Cp_B, 1.0, Theta)
                CpArr(4) = List_InterpolateDouble(Betas, Thetas, Cp_B, 2.0, Theta)
            End If
        ElseIf WindFlow = "Obstructed" Then
            If Theta < 7.5 Then
                CpArr(1) = -0.5 : CpArr(2) = -1.2
                CpArr(3) = -1.1 : CpArr(4) = -0.6
            Else
                ' Example: for Obstructed flow at Theta 30, table A row 1 holds -0.7, and so does
                ' row 2.
                Cp_A.Add(New List(Of Double) From {-1.6, -1.2, -1.2, -0.7, -0.6, -0.5})
                Cp_A.Add(New List(Of Double) From {-1.0, -1.0, -1.2, -0.7, -0.6, -0.5})
                CpArr(1) = List_InterpolateDouble(Betas, Thetas, Cp_A, 1.0, Theta)
                CpArr(2) = List_InterpolateDouble(Betas, Thetas, Cp_A, 2.0, Theta)

                Cp_B.Add(New List(Of Double) From {-0.9, -0.6, -0.8, -0.2, -0.3, -0.3})
                Cp_B.Add(New List(Of Double) From {-1.7, -1.6, -1.7, -1.1, -0.9, -0.7})
                CpArr(3) = List_InterpolateDouble(Betas, Thetas, Cp_B, 1.0, Theta)
                CpArr(4) = List_InterpolateDouble(Betas, Thetas, Cp_B, 2.0, Theta)
            End If
        End If

        ' Slots stay 0 if WindFlow matches neither string, which gives zero coefficients.
        Cnw_A = CpArr(1) : Cnl_A = CpArr(2) : Cnw_B = CpArr(3) : Cnl_B = CpArr(4)
    End Sub

End Class
