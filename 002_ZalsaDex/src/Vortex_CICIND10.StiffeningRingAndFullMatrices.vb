' Runs the CICIND 2010 ovalling check for a riser and builds its report, and lazily builds the
' per-elevation wind and vortex matrices used elsewhere in the class. StiffeningRingDynamic first
' compares each riser element's local wind speed with its ovalling critical speed. If any element
' can oval and the riser has stiffening rings, it then checks each ring's spacing and moment of
' inertia. The three PASS/FAIL verdicts, status message and tables go into one OutputResult. Each
' matrix property fills its backing field on first read, and later matrices read the earlier ones,
' so Full_V feeds Full_Vr, Full_Kao, Full_Kan and Full_Karn.
Imports ZalsaDex.ValretroFunctions
Imports System.Math
Imports MathNet.Numerics.LinearAlgebra.[Double]

Partial Public Class Vortex_CICIND10
    Inherits VortexBase
    Implements IVortexStandard

    ''' <summary>
    ''' Builds up to three report sections: shell ovalling, ring spacing and ring size. The shell
    ''' table is always emitted; the two ring tables appear only when the shell check fails and at
    ''' least one stiffening ring exists. The returned result carries the size, spacing and shell
    ''' verdicts in that order.
    ''' </summary>
    Public Overrides Function StiffeningRingDynamic(_TOCLevel As Integer) As OutputResult
        TOCLevel = _TOCLevel
        ''''''''''''''''''''''''''''''''''
        'Stiff Ring Locations
        Dim L_Stiff_Ring As New Generic.List(Of Object)
        Dim L_Stiff_Ring_Elevs As New Generic.List(Of Double)
        Dim L_Stiff_Ring_Spacing As New Generic.List(Of Double)
        Dim L_Stiff_Ring_d As New Generic.List(Of Double)
        Dim L_Stiff_Ring_t As New Generic.List(Of Double)
        Dim L_Stiff_Ring_E As New Generic.List(Of Double)
        Dim L_Stiff_Ring_density As New Generic.List(Of Double)
        Dim L_Stiff_Ring_Lmax_Static As New Generic.List(Of Double)
        Dim L_Stiff_Ring_Lmax_Dynamic As New Generic.List(Of Double)
        Dim L_Stiff_Ring_L_Smax As New Generic.List(Of Double)
        Dim L_Stiff_Ring_I_act As New Generic.List(Of Double)
        Dim L_Stiff_Ring_br As New Generic.List(Of Double)
        Dim L_Stiff_Ring_I_req As New Generic.List(Of Double)
        Dim L_Ring_Num As New Generic.List(Of Integer)
        Dim L_Stiff_Ring_Po As New Generic.List(Of Double)
        Dim L_Stiff_Ring_Shell_Height As New Generic.List(Of Double)
        Dim L_Unity As New Generic.List(Of Double)
        Dim L_Unity_I As New Generic.List(Of Double)

        ' Verdict strings start as PASS and only flip to FAIL inside the loops; the branch after
        ' the ring loop may force them back to PASS.
        Dim UnityStiffRing As String = "PASS"
        Dim UnityStiffRingLmax As String = "PASS"
        Dim UnityStiffRingIreqd As String = "PASS"
        ' PCS gates the ring spacing table and PCSI gates the ring size table; both stay False
        ' unless rings exist and the shell check fails.
        Dim PC As Boolean = False
        Dim PCS As Boolean = False
        Dim PCSI As Boolean = False
        Dim PC_Check_Message As String = ""
        Dim PCSI_Color As Windows.Media.Color = New Windows.Media.Color


        ' A count of zero skips the ring loop entirely, so only the shell table and any failure
        ' message are reported.
        Dim NumSR As Integer = FEA.Riser.RiserStiffRings.Count

        ''''''''''''''''''''''''''''''''''
        'Loop Thru Stiff Rings
        '''''''''''''''''''''''''''''''''
        'Stiff Ring's at the OD
        Dim Comp_El As New Generic.List(Of Double)
        Dim Comp_d As New Generic.List(Of Double)
        Dim Comp_t As New Generic.List(Of Double)
        Dim Comp_E As New Generic.List(Of Double)
        Dim Comp_Density As New Generic.List(Of Double)
        Dim Comp_F0 As New Generic.List(Of Double)
        Dim Comp_Vr As New Generic.List(Of Double)
        Dim Comp_Vz As New Generic.List(Of Double)
        Dim Comp_Unity As New Generic.List(Of Double)

        ' One row per riser element. Every element is checked, not just those near rings, so a
        ' single overspeed element fails the whole shell check.
        For i As Integer = 0 To RisElems.Count - 1
            Dim te As ClsRisElem = RisElems.Item(i)

            Dim Comp_ElevCurr As Double = te.Elevation
            Dim Comp_dCurr As Double = te.OD
            Dim Comp_tCurr As Double = te.Thick(FEA.Config.Corroded)
            Dim Comp_ECurr As Double = te.E(FEA.Config.IsHot)
            Dim Comp_DensCurr As Double = te.Dens

            ' Elevation is shifted by the global reference adjustment for display only; the wind
            ' lookup below uses the unadjusted element elevation.
            Comp_El.Add(Comp_ElevCurr + GlobalVars.RefElevs.Elev_Adj())
            Comp_d.Add(Comp_dCurr)
            Comp_t.Add(Comp_tCurr)
            ' E is stored divided by 1000 so the column, formatted as ksi/MPa, shows psi values as
            ' ksi.
            Comp_E.Add(Comp_ECurr / 1000)

            Comp_Density.Add(Comp_DensCurr)

            ' The formula needs SI units: diameter in metres, E in Pa (kPa times 1000) and density
            ' in the metric density unit, while thickness is converted to mm here and to metres
            ' inside the formula.
            Dim d_m As Double
            d_m = Comp_dCurr * Unit.Length.Ft_m_3places.Metric_Per_English
            Dim E_m As Double
            E_m = Comp_ECurr * Unit.Stress.Psi_KPa.Metric_Per_English * 1000
            Dim Density_m As Double
            Density_m = Comp_DensCurr * Unit.Density.Pcf_kcm_1place.Metric_Per_English
            Dim tc As Double
            tc = Comp_tCurr * Unit.Length.In_mm.Metric_Per_English

            'Formula 7.46
            Dim F0_curr As Double = 0.5 * (tc / 1000) / d_m ^ 2 * (E_m / Density_m) ^ 0.5

            ' F0 is 0.5·t/d²·√(E/ρ) with t and d in metres; a thicker or stiffer shell raises the
            ' frequency, and a larger diameter lowers it quadratically.
            Comp_F0.Add(F0_curr)

            Dim Vr_curr As Double
            ' Critical speed is the speed whose Strouhal shedding frequency equals twice the
            ' ovalling frequency: Vr = F0·d/(2·St). For example F0 = 10 Hz, d = 2 m, St = 0.2
            ' gives Vr = 50 m/s.
            Vr_curr = F0_curr * d_m / (2 * St)

            Comp_Vr.Add(Vr_curr)
            Dim Vz_curr As Double
            ' Wind speed is taken at the element's own elevation converted to metric, not at the
            ' adjusted display elevation.
            Vz_curr = Wind.V(Comp_ElevCurr * Unit.Elevation.Flex3.Metric_Per_English)
            Comp_Vz.Add(Vz_curr)
            ''''''''''''''''''''''''''''''''''
            'Calc Unity
            Dim Diff_critV As Double = Vz_curr / Vr_curr
            ' A ratio above 1 means the local wind exceeds the critical speed. For example Vz = 30
            ' and Vr = 25 gives 1.2, which fails. Exactly 1 still passes.
            If Diff_critV > 1 Then UnityStiffRing = "FAIL"
            Comp_Unity.Add(Diff_critV)

        Next


        ''''''''''''''''''''''''''''''''''
        'Local Check Variables
        ''''''''''''''''''''''''''''''''''

        Dim d As New Parameter("d", "Outer diameter of shell")
        Dim t As New Parameter("t", "Corroded thickness of shell")
        Dim E_local As New Parameter("E", "Modulus of Elasticity")
        Dim Density As New Parameter("ρ", "Density of Material")
        Dim F0 As New Parameter(Html.Subscript("f", "o"), "Ovalling Freq Eqn 7.46")
        Dim Vr As New Parameter(Html.Subscript("V", "r"), String.Format("Critical Wind Speed: {0}•{1}/(2•St)", F0, d))
        Dim Vz As New Parameter(Html.Subscript("V", "z"), "Wind Speed at Elevation")
        ' The descriptions embed the other parameters through String.Format so the notes read as
        ' the formula used.
        Dim Unity As New Parameter("Unity", String.Format("Unity Ratio: {0}/{1}, If < 1 no chance of Ovalling Vibration", Vz, Vr))


        ' With no rings there is nothing to remedy a shell failure, so only the failure message is
        ' set and the ring flags stay False.
        If NumSR = 0 Then
            PC = True
            If UnityStiffRing = "FAIL" Then
                Dim FailMessage As String
                FailMessage = "** FAIL, Potential for Ovalling Vibration, either increase the stack thickness or add stiffening ring(s). **"

                PC_Check_Message = FailMessage
            Else
                'Do Nothing

            End If
        Else

            ' Each ring is checked against the shell properties of the riser element found at the
            ' ring's elevation.
            For i As Integer = 0 To NumSR - 1
                Dim srC As RiserStiffeningRing = FEA.Riser.RiserStiffRings.Item(i)
                Dim sr As RiserStiffeningRing = srC

                ' Ring numbers are 1-based positions in the ring collection, not the ring IDs,
                ' which go to L_Stiff_Ring.
                L_Ring_Num.Add(i + 1)
                L_Stiff_Ring_Elevs.Add(sr.Elevation + GlobalVars.RefElevs.Elev_Adj())
                L_Stiff_Ring.Add(sr.Stiff_Ring_ID)

                ' The element at the ring's elevation supplies the shell diameter, thickness,
                ' modulus and density used for both ring checks.
                Dim te As ClsRisElem = RisElems.FindElem(sr.Elevation)
                Dim ElevCurr As Double = te.Elevation
                Dim dCurr As Double = te.OD
                Dim tCurr As Double = te.Thick(FEA.Config.Corroded)
                Dim ECurr As Double = te.E(FEA.Config.IsHot)
                Dim DensCurr As Double = te.Dens


                L_Stiff_Ring_Spacing.Add(sr.Stiffener_Spacing)

                Dim d_local As Double
                d_local = dCurr * Unit.Length.Ft_m_3places.Metric_Per_English
                L_Stiff_Ring_d.Add(dCurr)
                Dim t_local As Double
                ' Thickness is taken to metres (in→mm→m) for the equations, then converted back
                ' through feet to inches (×1/ft-per-m ×12) for the table.
                t_local = tCurr * Unit.Length.In_mm.Metric_Per_English / 1000
                L_Stiff_Ring_t.Add(t_local * (1 / Unit.Length.Ft_m_3places.Metric_Per_English) * 12)
                Dim Elev_m As Double
                Elev_m = ElevCurr * Unit.Length.Ft_m_3places.Metric_Per_English
                Dim E_local_ As Double
                E_local_ = ECurr * Unit.Stress.Psi_KPa.Metric_Per_English * 1000
                L_Stiff_Ring_E.Add(ECurr / 1000)
                Dim Density_local As Double
                Density_local = DensCurr * Unit.Density.Pcf_kcm_1place.Metric_Per_English
                ' Density is converted to metric for the equations and straight back for display,
                ' so the table column holds the original English value.
                L_Stiff_Ring_density.Add(Density_local / Unit.Density.Pcf_kcm_1place.Metric_Per_English)

                Dim Vz_local As Double
                Dim LmaxS As Double

                ' A separate CICIND stress object supplies the static spacing limit and required
                ' inertia; the dynamic spacing limit, wind speed and pressure come from this
                ' class.
                Dim Vortex As New ClsStress_CICIND10

                'Eqn 7.48
                LmaxS = Vortex.Oval_Static_Lmax(d_local, t_local) * Unit.Length.Ft_m_3places.English_Per_Metric
                L_Stiff_Ring_Lmax_Static.Add(LmaxS)

                'Equation 7.49 from CICIND 2010 Code Book
                Dim LmaxD As Double
                ' Both spacing limits are computed in metres from metric inputs and converted back
                ' to feet so they can be compared with the ring spacing in feet.
                LmaxD = Oval_Dynamic_Lmax(d_local, Elev_m, E_local_, Density_local) * Unit.Length.Ft_m_3places.English_Per_Metric
                L_Stiff_Ring_Lmax_Dynamic.Add(LmaxD)

                Dim Lmax As Double

                ' The governing spacing is the smaller limit. For example static 12 ft and dynamic
                ' 9 ft gives Lmax = 9 ft.
                Lmax = Min(LmaxS, LmaxD)
                L_Stiff_Ring_L_Smax.Add(Lmax)

                ''''''''''''''''''''''''''''''
                'Unity
                Dim Lunity As Double
                ' Spacing above the governing limit fails. For example spacing 10 ft against Lmax
                ' 9 ft gives 1.11, which fails.
                Lunity = sr.Stiffener_Spacing / Lmax
                If Lunity > 1 Then UnityStiffRingLmax = "FAIL"
                L_Unity.Add(Lunity)

                Dim Ig_Stf_Ring As Double
                'Working on similar rings with identical sizes
                Ig_Stf_Ring = sr.SectProp(True).Comb_Iy
                L_Stiff_Ring_I_act.Add(Ig_Stf_Ring)

                Dim br_wide As Double
                'Working on similar rings with identical sizes
                br_wide = sr.CICIND_Br_RingWidth()
                ' Ring width is converted to inches through feet (×1/ft-per-m ×12) for display,
                ' while the metric value goes to the required-inertia equation.
                L_Stiff_Ring_br.Add(br_wide * (1 / Unit.Length.Ft_m_3places.Metric_Per_English) * 12)


                ''''
                'I Required

                Dim I_reqd As Double
                I_reqd = Vortex.Oval_Ir(Elev_m, d_local, br_wide, E_local_, t_local)

                ' Required inertia comes back in m⁴. Multiplying by 1000⁴ gives mm⁴, and dividing
                ' by the inch-to-mm factor to the fourth power gives in⁴, matching the actual
                ' inertia's units.
                I_reqd = I_reqd * 1000 ^ 4 * (1 / Unit.Length.In_mm.Metric_Per_English ^ 4)
                'Modified I_Reqd to take credit for the ring spacing
                If Stress_CICIND10.Modified_Ir Then
                    ' When enabled, the requirement scales with how full the allowed spacing is.
                    ' For example spacing 6 ft with Lmax 9 ft reduces the requirement to two
                    ' thirds.
                    I_reqd = I_reqd * sr.Stiffener_Spacing / Lmax
                End If

                L_Stiff_Ring_I_req.Add(I_reqd)

                'Unity Ratio
                Dim I_unity As Double
                ' Required over actual inertia; a ring with half the needed inertia scores 2 and
                ' fails.
                I_unity = I_reqd / Ig_Stf_Ring
                If I_unity > 1 Then UnityStiffRingIreqd = "FAIL"
                L_Unity_I.Add(I_unity)

                ' Despite its name this list holds the wind speed at the ring elevation, converted
                ' from m/s to mph for the Vz column.
                L_Stiff_Ring_Shell_Height.Add(V(Elev_m) * PublicUnits.mph_per_mps)
                ' Ovalling pressure is scaled by a fixed factor to match the psf/kPa column it
                ' fills.
                L_Stiff_Ring_Po.Add(Oval_Po(Elev_m) * 0.0208854)

                sr = Nothing

            Next

            ' If every element's wind speed is below its critical speed, ovalling cannot occur.
            ' The ring tables are hidden and any ring FAILs are overwritten, so spacing and size
            ' failures cannot fail an otherwise passing riser.
            If UnityStiffRing = "PASS" Then
                'Reset PC Options
                PC = True
                PCS = False
                PCSI = False
                PC_Check_Message = String.Format("** PASS, {0} > {1} for all Elevations, no potential for ovalling vibration. **", Vr, Vz)
                PCSI_Color = Windows.Media.Colors.Green
                UnityStiffRingLmax = "PASS"
                UnityStiffRingIreqd = "PASS"
            Else
                PC = True
                PCS = True
                PCSI = True
                ' The shell failure is cleared only when both ring checks pass for every ring.
                ' Otherwise the shell, spacing or size verdicts stay FAIL and the message turns
                ' red.
                If UnityStiffRingLmax = "PASS" And UnityStiffRingIreqd = "PASS" Then
                    PC_Check_Message = MultiLine("** PASS, Stack is susceptible to Ovalling vibrations but the stiff ring checks below Pass **", "    ** Please ignore the FAIL's above, because the stiffening rings solve the problem.       **")
                    PCSI_Color = Windows.Media.Colors.Green
                    UnityStiffRing = "PASS"
                Else
                    PC_Check_Message = "** FAIL, Stiffening Rings are not currently adequate to address Ovalling vibrations. **"
                    PCSI_Color = Windows.Media.Colors.Red
                End If
            End If

        End If


        ''''''''''''''''''''''''''''''''
        'Make Table
        Dim ResultOutput As New ClsOutput_Collection
        'Make Heading
        ResultOutput.AddHdr(TOCLevel, String.Format("{0}Ovalling Dynamic Check Wind Speed", RiserName), String.Format("{0}Summary of Ovalling Dynamic Check Wind Speed to Determine if Ovalling is possible", RiserName), String.Format("If {0}/{1} > 1 then Vortex shedding is Possible per CICIND 2010 Para 7.2.5.2", Vz, Vr), UnityStiffRing)

        ' The shell ovalling table is always emitted, even when rings exist; velocity columns pass
        ' metric flags because Vr and Vz were computed in m/s.
        Dim t3 As New Reports.Add.ClsTableData(Me)
        'Columns
        t3.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Comp_El)
        t3.Cols.AddDouble(d.Parameter, "", Unit.Length.Ft_m_3places, Comp_d)
        t3.Cols.AddDouble(t.Parameter, "", Unit.Length.In_mm, Comp_t)
        t3.Cols.AddDouble(E_local.Parameter, "", Unit.Stress.Ksi_Mpa.Places2, Comp_E)
        t3.Cols.AddDouble(Density.Parameter, "", Unit.Density.Pcf_kcm_1place, Comp_Density)
        t3.Cols.AddDouble(F0.Parameter, "", Unit.Dynamic.Hz, Comp_F0)
        t3.Cols.AddDouble(Vr.Parameter, "", Unit.Velocity.Mph_mPers, Comp_Vr, "METRIC", "METRIC")
        t3.Cols.AddDouble(Vz.Parameter, "", Unit.Velocity.Mph_mPers, Comp_Vz, "METRIC", "METRIC")
        t3.Cols.AddDouble(Unity.Parameter, "", Unit.Unity.Places3, Comp_Unity)

        'Notes
        t3.Notes.Add2Col(d, t, E_local, Density, F0, Vr, Vz, Unity)
        ResultOutput.Add(t3.Output())
        t3 = Nothing


        ' These parameters label the spacing table's columns and notes and build the unity
        ' description from the spacing and Lmax symbols.
        Dim LmaxS_n As New Parameter(Html.Subscript("L", "Max1"), String.Format("Max Static Stiff Ring Spacing [{0} 7.48]", Ref.Eqn))
        Dim LmaxD_n As New Parameter(Html.Subscript("L", "Max2"), String.Format("Max Dynamic Stiff Ring Spacing [{0} C3.5.25]", Ref.Eqn))
        Dim Lmax_n As New Parameter(Html.Subscript("L", "sMax"), String.Format("Min Spacing: Min({0},{1})", LmaxS_n, LmaxD_n))
        Dim s_n As New Parameter(Html.Subscript("L", "s"), "1/2 of dist on each side of stiff")
        Dim Unity_n As New Parameter("Unity", String.Format("Unity Ratio: {0}/{1}", s_n, Lmax_n))


        ''''''''''''''''''''''''''''''''
        'Make Table
        ResultOutput.AddLine(PC_Check_Message, PCSI_Color)
        ' The status line follows the shell table, so a PASS message about rings appears after the
        ' shell FAIL rows it overrides.
        ResultOutput.AddBlank()

        ' The spacing table appears only when rings exist and the shell check failed.
        If PCS = True Then
            'Make Heading
            ResultOutput.AddHdr(TOCLevel, String.Format("{0}Ovalling Dynamic Check Ring Spacing", RiserName), String.Format("{0}SUMMARY OF Ovalling DYNAMIC CHECK OF STIFFENING RING SPACING", RiserName), "Check stiffening ring spacing per CICIND 2010 Para 7.2.5.2", UnityStiffRingLmax)

            Dim t2 As New Reports.Add.ClsTableData(Me)
            'Columns
            t2.Cols.AddInteger(L_Ring_Num, "Ring", "Num")
            t2.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, L_Stiff_Ring_Elevs)
            t2.Cols.AddDouble(d.Parameter, "", Unit.Length.Ft_m_3places, L_Stiff_Ring_d)
            t2.Cols.AddDouble(t.Parameter, "", Unit.Length.In_mm, L_Stiff_Ring_t)
            t2.Cols.AddDouble(E_local.Parameter, "", Unit.Stress.Ksi_Mpa.Places2, L_Stiff_Ring_E)
            t2.Cols.AddDouble(Density.Parameter, "", Unit.Density.Pcf_kcm_1place, L_Stiff_Ring_density)

            ' The spacing column comes straight from the ring's stored spacing in feet, matching
            ' the Lmax columns converted back to feet.
            t2.Cols.AddDouble(s_n.Parameter, "", Unit.Length.Ft_m_3places, L_Stiff_Ring_Spacing)
            t2.Cols.AddDouble(LmaxS_n.Parameter, "Static", Unit.Length.Ft_m_3places, L_Stiff_Ring_Lmax_Static)
            t2.Cols.AddDouble(LmaxD_n.Parameter, "Dynamic", Unit.Length.Ft_m_3places, L_Stiff_Ring_Lmax_Dynamic)
            t2.Cols.AddDouble(Lmax_n.Parameter, "", Unit.Length.Ft_m_3places, L_Stiff_Ring_L_Smax)
            t2.Cols.AddDouble(Unity_n.Parameter, "", Unit.Unity.Places3, L_Unity)

            t2.Notes.Add2Col(d, t, E_local, Density, LmaxS_n, LmaxD_n, Lmax_n, s_n, Unity_n)

            ResultOutput.Add(t2.Output)
            t2 = Nothing
        End If

        Dim br_In As New Parameter(Html.Subscript("b", "r"), "Width of Stiffening Ring")
        Dim d_in As New Parameter("d", "Diameter of Stack")
        Dim Po As New Parameter(Html.Subscript("p", "o"), String.Format("Wind Press: 0.5•{0}•{1}", Density, Vz.Superscript("2")))
        Dim I_act As New Parameter(Html.Subscript("I", "act"), "Mom of Inertia of Ring + Shell")
        ' The note text follows the Modified_Ir setting so the printed formula matches the one
        ' used for I_reqd above.
        Dim I_Ring_Reqd As New Parameter(Html.Subscript("I", "reqd"),
                                         If(Stress_CICIND10.Modified_Ir,
                                            String.Format("Modified to take credit for rings spaced closer than LsMax: ({0}/{1})•0.06•{2}*{3}•({4}+6•{5})/({6}•{7}) [{8} 7.49]",
                                                          s_n, Lmax_n, Po, d.Superscript("4"), d, br_In, E_local, t, Ref.Eqn),
                                            String.Format("Req'd Mom of Inertia of Ring+Shell: 0.060•{0}•{1}•({2}+6•{3})/({4}•{5})  [{6} 7.49]", Po, d.Superscript("4"), d, br_In, E_local, t, Ref.Eqn)
                                            ))
        Dim Unity_I As New Parameter("Unity", String.Format("Unity Ratio: {0}/{1}", I_Ring_Reqd, I_act))


        ' The size table uses the same gating condition as the spacing table, since PCS and PCSI
        ' are always set together.
        If PCSI = True Then
            'Make Heading
            ResultOutput.AddHdr(TOCLevel, String.Format("{0}Ovalling Dynamic Check Ring Size", RiserName), String.Format("{0}SUMMARY OF Ovalling DYNAMIC CHECK OF STIFFENING RING SIZE", RiserName), "Check stiffening rings per CICIND 2010 Para 7.2.5.2", UnityStiffRingIreqd)

            Dim t1 As New Reports.Add.ClsTableData(Me)
            'Columns
            t1.Cols.AddInteger(L_Ring_Num, "Ring", "Num")
            t1.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, L_Stiff_Ring_Elevs)
            t1.Cols.AddDouble(br_In.Parameter, "", Unit.Length.In_mm, L_Stiff_Ring_br)
            t1.Cols.AddDouble(d.Parameter, "", Unit.Length.Ft_m_3places, L_Stiff_Ring_d) 'OD
            t1.Cols.AddDouble(Vz.Parameter, "", Unit.Velocity.Mph_mPers, L_Stiff_Ring_Shell_Height)
            t1.Cols.AddDouble(Po.Parameter, "", Unit.WindPress.Psf_KPa, L_Stiff_Ring_Po)
            t1.Cols.AddDouble(I_act.Parameter, "", Unit.MomOfInertia.In_Cm, L_Stiff_Ring_I_act)  'Stiffening Ring Size
            t1.Cols.AddDouble(I_Ring_Reqd.Parameter, "", Unit.MomOfInertia.In_Cm, L_Stiff_Ring_I_req)
            t1.Cols.AddDouble(Unity_I.Parameter, "", Unit.Unity.Places3, L_Unity_I)

            t1.Notes.Add(New IEntry() {br_In, d, Vz, Po, I_act, I_Ring_Reqd, Unity_I})

            ResultOutput.Add(t1.Output())
            t1 = Nothing
        End If


        ' Combines the three verdicts (size, spacing, shell) into the overall result through
        ' ToResult.
        Return New OutputResult(ResultOutput, (New List(Of String) From {UnityStiffRingIreqd, UnityStiffRingLmax, UnityStiffRing}).ToResult())
    End Function

#Region "Precalculated Variables F,Vb,V,Vr,Bz,Iv"

    ''' <summary>
    ''' One base wind speed per column: the speed from Calc_Vb at Vcr scaled by that column's Full_F
    ''' factor. Computed once and cached.
    ''' </summary>
    Private ReadOnly Property Full_Vb As DenseMatrix
        Get
            If _FullVb Is Nothing Then
                _FullVb = SetupMatrix(Cols, Function(j As Integer)
                                                Return Wind.Calc_Vb(Vcr) * Full_F(0, j)
                                            End Function)
            End If
            Return _FullVb
        End Get
    End Property
    ''' <summary>
    ''' Fills a one-row matrix by calling the supplied function with each column index.
    ''' </summary>
    Private Function SetupMatrix(cols As Integer, calculation As Func(Of Integer, Double)) As DenseMatrix
        Dim explName As New DenseMatrix(1, cols)
        For j As Integer = 0 To cols - 1
            explName(0, j) = calculation.Invoke(j)
        Next
        Return explName
    End Function
    ''' <summary>
    ''' Wind speed for every elevation row and column: the height factor K(z) times Kt.Places3 times
    ''' the column's base speed, so each column is the same profile scaled.
    ''' </summary>
    Private ReadOnly Property Full_V As DenseMatrix
        Get
            If _Full_V Is Nothing Then
                _Full_V = New DenseMatrix(Rows, Cols)
                For j As Integer = 0 To Cols - 1
                    For i As Integer = 0 To Rows - 1
                        Dim z As Double = Zelevs(i)
                        Dim Vb As Double = Full_Vb(0, j)
                        _Full_V(i, j) = Wind.K(z) * Wind.Kt.Places3 * Vb
                    Next
                Next
            End If
            Return _Full_V
        End Get
    End Property

    ''' <summary>
    ''' Per-elevation value 0.1 + Iv(z), capped at 0.35. For example Iv = 0.15 gives 0.25, and Iv =
    ''' 0.30 gives 0.40, capped to 0.35.
    ''' </summary>
    Private ReadOnly Property Full_Bz As DenseMatrix
        Get
            If _FullBz Is Nothing Then
                _FullBz = New DenseMatrix(Rows, 1)
                For i As Integer = 0 To Rows - 1
                    Dim z As Double = Zelevs(i)
                    Dim bar As Double = 0.1 + Iv(z)
                    If bar > 0.35 Then bar = 0.35
                    _FullBz(i, 0) = bar
                Next
            End If
            Return _FullBz
        End Get
    End Property

    ''' <summary>
    ''' Reduced velocity: each wind speed divided by Vcr, so 1.0 marks the critical speed.
    ''' </summary>
    Private ReadOnly Property Full_Vr As DenseMatrix
        Get
            Try
                If _FullVr Is Nothing Then
                    _FullVr = New DenseMatrix(Rows, Cols)
                    For i As Integer = 0 To Rows - 1
                        For j As Integer = 0 To Cols - 1
                            _FullVr(i, j) = Full_V(i, j) / Vcr
                        Next
                    Next
                End If
            Catch ex As Exception
                ' On failure the cache is cleared before rethrowing, so a partly filled matrix is
                ' not returned on the next read.
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
                _FullVr = Nothing
                Throw
            End Try

            Return _FullVr
        End Get
    End Property

    ''' <summary>
    ''' Turbulence intensity at each elevation, one column, reused by Full_Kao for every wind
    ''' column.
    ''' </summary>
    Private ReadOnly Property Full_Iv As DenseMatrix
        Get
            If _FullIv Is Nothing Then
                _FullIv = New DenseMatrix(Rows, 1)
                For i As Integer = 0 To Rows - 1
                    Dim z As Double = Zelevs(i)
                    _FullIv(i, 0) = Iv(z)
                Next
            End If
            Return _FullIv
        End Get
    End Property

    ''' <summary>
    ''' Base aerodynamic factor per cell, zero outside the reduced-velocity band whose limits are
    ''' Fat_V1 and Fat_V2 divided by Vcr.
    ''' </summary>
    Private ReadOnly Property Full_Kao As DenseMatrix
        Get
            If _FullKao Is Nothing Then
                _FullKao = New DenseMatrix(Rows, Cols)
                Dim lower As Double = Fat_V1() / Vcr
                Dim upper As Double = Fat_V2() / Vcr
                For i As Integer = 0 To Rows - 1
                    For j As Integer = 0 To Cols - 1
                        Dim frac As Double = Full_Vr(i, j)
                        ' For example with bounds 0.8 and 1.2, a cell at 1.3 gets 0 and a cell at
                        ' 1.0 gets Kao(1.0, Iv). Values equal to a bound count as inside.
                        Dim Kaocurr As Double = If(frac < lower OrElse frac > upper, 0, Kao(Full_Vr(i, j), Full_Iv(i, 0)))
                        _FullKao(i, j) = Kaocurr
                    Next
                Next
            End If
            Return _FullKao
        End Get
    End Property

    ''' <summary>
    ''' Scales each base factor by Ka_max_n, so cells outside the band stay zero.
    ''' </summary>
    Private ReadOnly Property Full_Kan As DenseMatrix
        Get
            If _FullKan Is Nothing Then
                _FullKan = New DenseMatrix(Rows, Cols)
                For i As Integer = 0 To Rows - 1
                    For j As Integer = 0 To Cols - 1
                        Dim Kaocurr As Double = Full_Kao(i, j)
                        _FullKan(i, j) = Kaocurr * Ka_max_n
                    Next
                Next
            End If

            Return _FullKan
        End Get
    End Property

    ''' <summary>
    ''' Per column, a trapezoid integral over elevation of Kan·D²·Un². Each step averages adjacent
    ''' points and multiplies by Zelevs(i) − Zelevs(i+1), which is positive when elevations are
    ''' listed from top down.
    ''' </summary>
    Private ReadOnly Property Full_Karn_Num As DenseMatrix
        Get

            If _FullKarnNum Is Nothing Then
                _FullKarnNum = New DenseMatrix(1, Cols)
                For j As Integer = 0 To Cols - 1
                    _FullKarnNum(0, j) = 0
                    For i As Integer = 0 To Rows - 2
                        Dim diam As Double = D_list(i)
                        Dim diamplus1 As Double = D_list(i + 1)
                        ' With an empty mode-shape list every term uses zero, so the numerator is
                        ' zero for all columns.
                        Dim undimmed As Double = If(Un_list.Count > 0, Un_list(i), 0)
                        Dim undimmedplus1 As Double = If(Un_list.Count > 0, Un_list(i + 1), 0)
                        Dim elev As Double = Zelevs(i)
                        Dim elevplus1 As Double = Zelevs(i + 1)
                        Dim curr_kan_undim_squared As Double = Full_Kan(i, j) * diam ^ 2 * undimmed ^ 2
                        Dim nxt_kan_undim_squared As Double = Full_Kan(i + 1, j) * diamplus1 ^ 2 * undimmedplus1 ^ 2
                        Dim area As Double = 0.5 * (curr_kan_undim_squared + nxt_kan_undim_squared)
                        ' For example elevations 10 and 8 with integrand values 4 and 6 add
                        ' 0.5·(4+6)·2 = 10 to the column total.
                        Dim delta As Double = elev - elevplus1
                        _FullKarnNum(0, j) += area * delta
                    Next
                Next

            End If
            Return _FullKarnNum
        End Get
    End Property

    ''' <summary>
    ''' The denominator is the same in every column: Integral_Un_Squared times D1() squared.
    ''' </summary>
    Private ReadOnly Property Full_Karn_Den As DenseMatrix
        Get
            If _FullKarnDen Is Nothing Then
                _FullKarnDen = New DenseMatrix(1, Cols)
                Dim Un_sq_avg As Double = Integral_Un_Squared
                For j As Integer = 0 To Cols - 1
                    _FullKarnDen(0, j) = Un_sq_avg * D1() ^ 2
                Next
            End If
            Return _FullKarnDen
        End Get
    End Property

    ''' <summary>
    ''' Ratio of the two integrals per column, reading both cached matrices; a zero denominator
    ''' yields infinity or NaN under floating-point division.
    ''' </summary>
    Private ReadOnly Property Full_Karn As DenseMatrix
        Get

            If _FullKarn Is Nothing Then
                _FullKarn = New DenseMatrix(1, Cols)
                For j As Integer = 0 To Cols - 1
                    _FullKarn(0, j) = Full_Karn_Num(0, j) / Full_Karn_Den(0, j)
                Next
            End If
            Return _FullKarn

        End Get
    End Property

    ''' <summary>
    ''' Shedding frequency St·V/D for each elevation and wind column, using the diameter at that
    ''' elevation.
    ''' </summary>
    Private ReadOnly Property Full_Fs As DenseMatrix
        Get
            If _FullFs Is Nothing Then
                _FullFs = New DenseMatrix(Rows, Cols)
                For j As Integer = 0 To Cols - 1
                    For i As Integer = 0 To Rows - 1
                        Dim diam As Double = D_list(i)
                        Dim s As Double = St * Full_V(i, j) / diam
                        _FullFs(i, j) = s
                    Next
                Next
            End If
            Return _FullFs
        End Get
    End Property

    ''' <summary>
    ''' Per column, a trapezoid integral of Gn² over elevation, using the same top-down step as the
    ''' Karn numerator. For example Gn of 1 and 3 across a 2-unit step adds 0.5·(1+9)·2 = 10.
    ''' </summary>
    Private ReadOnly Property Full_Integral_Gn As DenseMatrix
        Get
            If _FullIntegralGn Is Nothing Then
                _FullIntegralGn = New DenseMatrix(1, Cols)
                For j As Integer = 0 To Cols - 1
                    Dim integral As Double = 0
                    For i As Integer = 0 To Rows - 2
                        Dim curr_elev As Double = Zelevs(i)
                        Dim curr_plus1_elev As Double = Zelevs(i + 1)
                        Dim delta As Double = curr_elev - curr_plus1_elev
                        Dim curr_Gn As Double = Gn(i, j)
                        Dim curr_plus1_Gn As Double = Gn(i + 1, j)

                        Dim area As Double = 0.5 * (curr_Gn ^ 2 + curr_plus1_Gn ^ 2)
                        integral += area * delta
                    Next

                    _FullIntegralGn(0, j) = integral
                Next
            End If

            Return _FullIntegralGn
        End Get
    End Property

#End Region


End Class
