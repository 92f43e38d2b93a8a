' Computes the longitudinal end load on open buildings with transverse frames. The constructor
' stores the building and its width normal to the wind. Generate_Output averages zone coefficients
' from the Chapter 28 Part 1 calculator and applies the frame-width factor Kb and the shielding
' factor Ks to get pressure p. It multiplies p by the end-wall area of the current roof shape to
' get total force F. Nothing is produced unless the roof type has transverse frames enabled.
Imports ZalsaDex
<Serializable> Public Class ClsMWFRSOpenTransverse

    Private Property Building As ClsBuilding
    Private Function CurrentRoofType() As IRoofTypeBase
        Return Building.CurrentRoofType
    End Function
    Private Property Width_Perp_Ridge As Double
    ''' <summary>
    ''' The parameterless constructor leaves Building unset. CurrentRoofType, Calc_Ks and
    ''' Generate_Output need the other constructor to have been used first.
    ''' </summary>
    Sub New()
    End Sub
    Public Sub New(_building As ClsBuilding, Wind_Direction As String)
        Building = _building
        Width_Perp_Ridge = _building.B_WidthNormToWind(Wind_Direction)
    End Sub

    Private Function Calc_Kb(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Returned As Double
        ' The two branches meet at 100, where 1.8 - 0.01*100 = 0.8. For example, a width of 60
        ' gives 1.2.
        If Width_Perp_Ridge < 100.0 Then
            Returned = 1.8 - 0.01 * Width_Perp_Ridge
            Output?.Add("Kb", "Frame Width Factor:  B < 100 ft [30.5 m]  1.8-0.01*B", Returned, Unit.None.Places3)
        Else
            Returned = 0.8
            Output?.Add("Kb", "Frame Width Factor:  B >= 100 ft [30.5 m]  0.8", Returned, Unit.None.Places3)
        End If
        Return Returned
    End Function
    Private Function Calc_Ks(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim n As Double = CurrentRoofType.Num_Frames.All
        Dim E As Double = CurrentRoofType.Solidity_Ratio.Places4
        ' Example: n = 3 and E = 0 give 0.6. With n = 5 and E = 0.5, the result is 0.6 + 0.146 +
        ' 1.25*0.287, which is about 1.105.
        Dim Returned As Double = 0.6 + 0.073 * (n - 3.0) + 1.25 * E ^ 1.8
        Output?.Add("Ks", "Shielding Factor: 0.6 + 0.073*(n-3) + 1.25*E^1.8", Returned, Unit.None.Places3)
        Return Returned
    End Function

    Private Function Calc_GCpf_Windward(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim GCpf5 As Double = MainMenuGlobal.ASCE.Standard.MWFRSCh28Pt1.Calc_GCp_LCB("5", Output, "GCpf5")
        Dim GCpf5E As Double = MainMenuGlobal.ASCE.Standard.MWFRSCh28Pt1.Calc_GCp_LCB("5E", Output, "GCpf5E")
        ' The windward coefficient is the plain mean of zones 5 and 5E. Both are written to Output
        ' as they are computed.
        Dim Returned As Double = (GCpf5 + GCpf5E) / 2.0
        Output?.Add("GCpf_W", "Windward GCpf:  (GCpf5 + GCpf5E)*0.5", Returned, Unit.None.Places2)
        Return Returned
    End Function
    Private Function Calc_GCpf_Leeward(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim GCpf6 As Double = MainMenuGlobal.ASCE.Standard.MWFRSCh28Pt1.Calc_GCp_LCB("6", Output, "GCpf6")
        Dim GCpf6E As Double = MainMenuGlobal.ASCE.Standard.MWFRSCh28Pt1.Calc_GCp_LCB("6E", Output, "GCpf6E")
        ' The leeward coefficient likewise averages zones 6 and 6E.
        Dim Returned As Double = (GCpf6 + GCpf6E) / 2.0
        Output?.Add("GCpf_L", "Leeward GCpf:  (GCpf6 + GCpf6E)*0.5", Returned, Unit.None.Places2)
        Return Returned
    End Function

    Public Overridable Function P(GCpf_windward As Double, GCpf_leeward As Double, Kb As Double, Ks As Double) As Parameter
        Dim qh As Parameter = MainMenuGlobal.ASCE.Standard.Qh(True)
        Dim gCpf As New Parameter(GCpf_windward, Html.Subscript("GC", "pf_windward"), $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}", Unit.none.Places3)
        Dim gCpb As New Parameter(GCpf_leeward, Html.Subscript("GC", "pf_leeward"), $"External pressure Coefficient {Ref.Ch28.Pt1.Figure.Brackets}", Unit.none.Places3)
        ' p = qh times (windward minus leeward) times Kb times Ks. The text form embeds each
        ' parameter's display and the equation reference.
        Return New Parameter(qh * (gCpf - gCpb) * Kb * Ks, "p", $"{qh}•({gCpf}-{gCpb})•{ "Kb"}•{ "Ks"}  {Ref.Ch28.Pt1.TransverseFramesEqn.Brackets}", Unit.WindPress.psf_kPa)
    End Function

    Public Function Generate_Output(Wind_Direction As String) As ClsOutput_Collection

        Dim output As New ClsOutput_Collection

        ' The roof type's Transverse_Frames flag gates the whole section. Without it the caller
        ' receives an empty collection.
        If Not CurrentRoofType.Transverse_Frames Then Return output

        output.AddHdr(1, "MWFRS Frames End Load per Sec 28.3.5", $"Horizontal Wind End Loads on Transverse Frames per Sec 28.3.5: {Wind_Direction}", "", "NEUTRAL", Windows.HorizontalAlignment.Center)
        output.AddBlank()
        output.Add(CurrentRoofType.Transverse_Frames)
        output.Add(CurrentRoofType.Num_Frames)
        output.Add(CurrentRoofType.Solidity_Ratio)
        output.AddBlank()

        Dim qh As Parameter = MainMenuGlobal.ASCE.Standard.Qh(True)
        output.Add(qh.Output)

        ' The B shown here is queried from the global building with "Parallel to Ridge". Kb uses
        ' the width stored at construction.
        Dim B As Double = MainMenuGlobal.ASCE.Standard.Building.B_WidthNormToWind("Parallel to Ridge")
        output.Add("B", "Width of Building Perpendicular to Ridge", B, Unit.Length.Ft_m_3places)
        output.AddBlank()
        'Calc Forces
        Dim GCpf_W As Double = Calc_GCpf_Windward(output)
        output.AddBlank()
        Dim GCpf_L As Double = Calc_GCpf_Leeward(output)
        output.AddBlank()
        Dim Kb As Double = Calc_Kb(output)
        Dim Ks As Double = Calc_Ks(output)

        'Calc Ae
        Dim Ae As Double
        ' Both sides are lowercased, so matching ignores case. Roof types other than these three
        ' leave Ae at 0, which makes F 0. Each shape adds a rectangle up to eave height and a
        ' triangle up to the ridge. For example, L 40, eave 12 and ridge 16 give 480 + 80 = 560.
        Select Case MainMenuGlobal.ASCE.Standard.Building.RoofType.ToLower
            Case "Open Monoslope".ToLower
                With MainMenuGlobal.ASCE.Standard.Building.OpenMonoSlope
                    Dim ridge As Double = .RHt
                    Dim eave As Double = .Eht
                    Dim Ld As Double = .L.Feet
                    Ae = Ld * eave
                    Ae += 0.5 * Ld * (ridge - eave)
                End With
            Case "Pitched".ToLower
                With MainMenuGlobal.ASCE.Standard.Building.OpenPitched
                    Dim ridge As Double = .RHt
                    Dim eave As Double = .Eht
                    Dim Ld As Double = .L.Feet
                    Ae = Ld * eave
                    Ae += 0.5 * Ld * (ridge - eave)
                End With
            Case "Troughed".ToLower
                With MainMenuGlobal.ASCE.Standard.Building.OpenTroughed
                    Dim ridge As Double = .RHt
                    Dim eave As Double = .Eht
                    Dim Ld As Double = .L.Feet
                    Ae = Ld * eave
                    Ae += 0.5 * Ld * (ridge - eave)
                End With
        End Select

        output.Add("Ae", "Total End Wall Area", Ae, Unit.Area.Ft_m_2place)

        'Calc p
        output.AddBlank()
        Dim pressure As Parameter = P(GCpf_W, GCpf_L, Kb, Ks)
        output.Add(pressure)

        'Calc F
        Dim F As Double = pressure * Ae
        output.Add("F", "Total longitudinal force to be resisted by MWFRS:  p*Ae", F, Unit.Force.Lb_N)

        output.AddBlank()
        output.AddLine("Applicable to building with open end walls and with end walls fully or partially enclosed", Nothing, Windows.HorizontalAlignment.Left)
        output.AddLine("with Cladding.  The force 'F' is the total force for which the MWFRS longitudinal bracing", Nothing, Windows.HorizontalAlignment.Left)
        output.AddLine("shall be designed.  The distribution to each sidewall shall be based upon the force 'F' ", Nothing, Windows.HorizontalAlignment.Left)
        output.AddLine("applied at the centroid of the end wall area.  Fascia load only needs to be considered ", Nothing, Windows.HorizontalAlignment.Left)
        output.AddLine("separately if the fascia was not considered in the solidity ratio entered.", Nothing, Windows.HorizontalAlignment.Left)
        output.AddBlank()

        Return output
    End Function

End Class
