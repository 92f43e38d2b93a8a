' Computes the wind force on an open sign or lattice frame. Generate_Output clamps the solidity
' ratio, writes the velocity pressure, and gets the force coefficient from Calc_Cf. It then forms
' the gross and net areas and passes height, Cf and net area to the standard's force routine. Key
' values are also recorded in the standard's CheckOut list.
Imports ZalsaDex
<Serializable> Public Class ClsMWFRSOpenSign
    Private Property OpenSign As New ClsOpenSign
    Sub New(_OpenSign As ClsOpenSign)
        OpenSign = _OpenSign
    End Sub


    ''' <summary>
    ''' Solidity ratio, rounded to four places. Every Cf threshold in Calc_Cf compares against this
    ''' value.
    ''' </summary>
    Private Function E() As Double
        Return OpenSign.Solidity.Places4
    End Function

    ''' <summary>
    ''' Calc_Cf reads the sign passed to the constructor. Round members branch on Dqz at 2.5. For
    ''' example, a 1 ft diameter with qz 25 gives Dqz 5, which selects the lower set of 0.8, 0.9 or
    ''' 1.1. Flat members use 2.0, 1.8 or 1.6, with higher solidity giving a lower value.
    ''' </summary>
    Private Function Calc_Cf(qz As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Cf As Double
        With OpenSign
            If .RoundMembers = True Then
                Dim Dqz As Double = .Dia.Feet * (qz ^ 0.5)
                Output?.Add("Dqz", "Parameter:  Dia * qz^0.5 {Imperial Units}", Dqz, Unit.none.places2)
                If Dqz <= 2.5 Then
                    If E() < 0.1 Then Cf = 1.2
                    If E() >= 0.1 And E() < 0.3 Then Cf = 1.3
                    If E() >= 0.3 Then Cf = 1.5
                Else
                    If E() < 0.1 Then Cf = 0.8
                    If E() >= 0.1 And E() < 0.3 Then Cf = 0.9
                    If E() >= 0.3 Then Cf = 1.1
                End If
            Else
                If E() < 0.1 Then Cf = 2.0
                If E() >= 0.1 And E() < 0.3 Then Cf = 1.8
                If E() >= 0.3 Then Cf = 1.6
            End If
            Output?.Add("Cf", "Force Coefficient per " + Ref.Ch29.OpenSign.Figure, Cf, Unit.None.Places2)
        End With
        Return Cf
    End Function

    Public Function Generate_Output() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        Dim MyOpenSign As ClsOpenSign = MainMenuGlobal.ASCE.Standard.Structures.CurrentItem
        Dim shortDesc As String = MyOpenSign.Desc_Short
        Dim longDesc As String = MyOpenSign.Desc_Long

        'Clean up data if the items exist
        If MyOpenSign.Solidity.Places4 > 1 Then
            ' Solidity above 1 is forced to 1 before An is computed. The message box is skipped
            ' when BatchTools reports a batch process.
            If Not BatchTools.IsBatchProcess Then ValretroBox.Show("Error, the solidity entered is > 1 which is impossible.  The value has been changed to 1.")
            MyOpenSign.Solidity.Places4.Value = 1
        End If

        output.AddHdr(1, $"MWFRS {MainMenuGlobal.ASCE.Standard.WindLoadType} {shortDesc} per {Ref.Ch29.Other.Ref}", $"MWFRS {MainMenuGlobal.ASCE.Standard.WindLoadType} Pressures on {longDesc} per {Ref.Ch29.OpenSign.Figure}:")
        output.AddImage("A710_OpenSign", 400, Windows.HorizontalAlignment.Center)

        'Pressure Section
        Dim qh As Parameter = MainMenuGlobal.ASCE.Standard.Qh(False)
        output.Add(qh.Output)

        Dim G As Double = MainMenuGlobal.ASCE.Standard.G()
        Dim Cf As Double = Calc_Cf(qh.Value, output)
        ' Example: B 10 ft and s 5 ft give Ag 50 sq ft. A solidity of 0.4 then gives An 20 sq ft.
        Dim Ag As Double = MyOpenSign.S.Feet * MyOpenSign.B.Feet
        output.Add("Ag", $"Gross Area of {shortDesc}:  B * s", Ag, Unit.Area.Ft_m_2place)
        Dim An As Double = Ag * MyOpenSign.Solidity.Places4
        output.Add("An", "Net Area: Ag * e", An, Unit.Area.Ft_m_2place)

        ' The sign height H is passed with Cf and the net area, not the gross area.
        Dim F As Parameter = MainMenuGlobal.ASCE.Standard.ForceOther(MyOpenSign.H.Feet, Cf, An)
        output.Add(F)
        output.AddBlank()

        'Checkout
        With MainMenuGlobal.ASCE.Standard.CheckOut
            .Add("G", G)
            .Add("Cf", Cf)
            .Add("Ag", Ag)
            .Add("An", An)
            .Add("F", F.Value)
        End With
        Return output

    End Function

End Class
