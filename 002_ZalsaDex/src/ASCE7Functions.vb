' Builds the chain of wind-gust and aerodynamic-damping quantities for a stack as Parameter
' objects, each carrying a value, an HTML symbol, a readable equation string and a unit format.
' The functions are meant to be chained: Zm feeds Izm, Lzm and Vzm; those feed Q, N1 and the η/R
' terms; those feed R, G2 and G3; and G picks the rigid or flexible gust factor. Constant33
' depends on the shared UnitsGlobal setting, and Calc_Shape_Factor_Round falls back to the shared
' StackHtGlobal when no height is given. Ba reads StackSys.DampCriteria to choose a manual or a
' computed damping value.
Imports System.Math

Public Class ASCE7Functions
    ''' <summary>
    ''' Reference height used in every height ratio below: 10 when UnitsGlobal is exactly "METRIC",
    ''' otherwise 33, so Zm and the other heights must be given in the matching unit system.
    ''' </summary>
    Public Shared ReadOnly Property Constant33 As Double
        Get
            Return If(UnitsGlobal = "METRIC", 10, 33)
        End Get
    End Property

    Public Shared Function Izm(ByVal C As Parameter, ByVal Zm As Parameter) As Parameter
        ' Value is C•(Constant33/Zm)^(1/6); e.g. C = 0.2 and Zm = 33 in English units gives 0.2•1
        ' = 0.2. A zero Zm makes the ratio infinite.
        Return New Parameter(C * (Constant33 / Zm) ^ 0.1666666666666666667,
                             $"I{Html.Subscript("zm")}",
                             $"Turbulence Intensity: c•({Constant33}/{Zm}){Html.Superscript("1/6")} {Ref.Ch26.Izm.Brackets}",
                             PublicUnits.Unit.None.Places3)
    End Function

    Public Shared Function Zm(ByVal Zmin As Parameter, ByVal H As Parameter) As Parameter
        ' Takes the larger of 0.6•H and Zmin; e.g. with Zmin = 30, H = 100 gives Max(30, 60) = 60,
        ' while H = 40 gives Max(30, 24) = 30.
        Return New Parameter(Max(Zmin, 0.6 * H),
                             Html.Subscript("Z", "m"),
                             $"Equiv Struc Height: Max(0.6•{H}, {Zmin})",
                             PublicUnits.Unit.Length.Ft_m_3places)
    End Function

    Public Shared Function Vzm(ByVal Amean As Parameter, ByVal Bmean As Parameter, ByVal Zm As Parameter, ByVal V As Parameter) As Parameter
        ' Mean speed at Zm is Bmean•(Zm/Constant33)^Amean•V, times 88/60 to turn miles per hour
        ' into feet per second; e.g. Bmean = 0.65, Zm = 33, V = 100 gives 0.65•100•1.4667 ≈ 95.3.
        Return New Parameter(Bmean * (Zm / Constant33) ^ Amean * V * 88 / 60,
                             Html.Subscript("V", "zm"),
                             $"{Bmean}•({Zm}/{Constant33}){Amean.Superscript}•(88/60)•{V} {Ref.Ch26.Vzm.Brackets}",
                             PublicUnits.Unit.Velocity.FtPers_mPers)
    End Function

    Public Shared Function Q(ByVal B As Parameter, ByVal H As Parameter, ByVal Lzm As Parameter) As Parameter
        ' Equals 1 when B+H is zero and falls toward 0 as B+H grows relative to Lzm.
        Return New Parameter(Math.Sqrt(1 / (1 + 0.63 * ((B + H) / Lzm) ^ 0.63)),
                             "Q",
                             $"[1/(1+0.63•[({B}+{H})/{Lzm}]{Html.Superscript("0.63")})]{Html.Superscript("", "0.5")} {Ref.Ch26.Q.Brackets}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Lzm(ByVal L As Parameter, ByVal Zm As Parameter, ByVal Eps As Parameter) As Parameter
        ' Length scale L•(Zm/Constant33)^Eps; e.g. L = 500, Zm = 66, Eps = 0.2 gives 500•2^0.2 ≈
        ' 574.3.
        Return New Parameter(L * (Zm / Constant33) ^ Eps,
                             Html.Subscript("L", "zm"),
                             $"Turbulence Integral Length Scale: {L}•({Zm}/{Constant33}){Html.Superscript("", $"{Eps}")} {Ref.Ch26.Lzm.Brackets}",
                             PublicUnits.Unit.Length.Ft_m_3places
                             )
    End Function

    Public Shared Function G1() As Parameter
        ' Fixed 0.85 that G compares against G2 for rigid structures.
        Return New Parameter(0.85,
                             Html.Subscript("G", "1"),
                             $"Simplified: For Rigid Structures can use 0.85",
                             PublicUnits.Unit.None.Places2
                             )
    End Function

    Public Shared Function G2(ByVal Izm As Parameter, ByVal Q As Parameter) As Parameter
        ' Uses the fixed 3.4 peak factors from Gq and Gv rather than arguments; e.g. Izm = 0.2, Q
        ' = 0.9 gives 0.925•(1+1.0404)/(1+1.156) = 0.925•0.9464 ≈ 0.875.
        Return New Parameter(0.925 * ((1 + 1.7 * Gq() * Izm * Q) / (1 + 1.7 * Gv() * Izm)),
                             Html.Subscript("G", "2"),
                             $"Detailed: 0.925•[(1+1.7•{Gq()}•{Izm}•{Q})/(1+1.7•{Gv()}•{Izm})] {Ref.Ch26.G2.Brackets}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function N1(ByVal f As Parameter, ByVal Lzm As Parameter, ByVal Vzm As Parameter) As Parameter
        ' Reduced frequency f•Lzm/Vzm, passed on to Rn; Vzm must be nonzero.
        Return New Parameter(f * Lzm / Vzm,
                             Html.Subscript("N", "1"),
                             $"f•{Lzm}/{Vzm} {Ref.Ch26.N1.Brackets}",
                             PublicUnits.Unit.Dynamic.Hz
                             )
    End Function

    Public Shared Function Rn(ByVal N1 As Parameter) As Parameter
        ' Value is 0 at N1 = 0; e.g. N1 = 1 gives 7.465/11.302^(5/3) ≈ 7.465/56.93 ≈ 0.131. The
        ' description prints the coefficients rounded to 7.47 and 10.3 while the value uses 7.465
        ' and 10.302.
        Return New Parameter(7.465 * N1 / ((1 + 10.302 * N1) ^ 1.6666666666666667),
                             Html.Subscript("R", "n"),
                             $"7.47•{N1}/(1+10.3•{N1}){Html.Superscript("", "5/3")} {Ref.Ch26.Rn.Brackets}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Nh(ByVal f As Parameter, ByVal H As Parameter, Vzm As Parameter) As Parameter
        ' Height term 4.6•f•H/Vzm, consumed by Rh.
        Return New Parameter(4.6 * f * H / Vzm,
                             Html.Subscript("η", "H"),
                             $"4.6•{f}•{H}/{Vzm}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Rh(ByVal nh As Parameter) As Parameter
        ' Exponent text shown as the superscript on e in the displayed equation.
        Dim ExpInner As String = $"-2*{nh}"
        Dim EquationString = $"1/{nh}-[1/(2*{nh.Superscript("2")})]*(1-{Html.Superscript("e", ExpInner)})"
        ' The expression divides by η, so a value that IsZero takes the limit 1 instead and the
        ' description states that substitution; e.g. η = 1 gives 1 − 0.5•(1 − 0.1353) ≈ 0.568.
        Return New Parameter(If(nh.IsZero, 1, (1 / nh) - ((1 / (2 * nh ^ 2)) * (1 - Exp(-2 * nh)))),
                             Html.Subscript("R", "H"),
                             If(nh.IsZero, $"When {nh} = 0 use 1", EquationString),
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Nb(ByVal f As Parameter, ByVal B As Parameter, Vzm As Parameter) As Parameter
        Return New Parameter(4.6 * f * B / Vzm,
                             Html.Subscript("η", "B"),
                             $"4.6•{f}*{B}/{Vzm}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Rb(ByVal nb As Parameter) As Parameter
        Dim ExpInner As String = $"-2*{nb}"
        Dim EquationString = $"1/{nb}-[1/(2*{nb.Superscript("2")})]*(1-{Html.Superscript("e", ExpInner)})"
        ' Same zero-guarded form as Rh, applied to the width term from Nb.
        Return New Parameter(If(nb.IsZero, 1, (1 / nb) - ((1 / (2 * nb ^ 2)) * (1 - Exp(-2 * nb)))),
                             Html.Subscript("R", "B"),
                             If(nb.IsZero, $"When {nb} = 0 use 1", EquationString),
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Nl(ByVal f As Parameter, ByVal L As Parameter, Vzm As Parameter) As Parameter
        ' Uses coefficient 15.4, unlike the 4.6 in Nh and Nb.
        Return New Parameter(15.4 * f * L / Vzm,
                             Html.Subscript("η", "L"),
                             $"15.4•f*{L}/{Vzm}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Rl(ByVal nl As Parameter) As Parameter
        Dim ExpInner As String = $"-2*{nl}"
        Dim EquationString = $"1/{nl}-[1/(2*{nl.Superscript("2")})]*(1-{Html.Superscript("e", ExpInner)})"
        ' Same zero-guarded form as Rh and Rb; R later weights this result as 0.53 + 0.47•Rl, so
        ' Rl = 1 contributes a factor of 1 and Rl = 0 a factor of 0.53.
        Return New Parameter(If(nl.IsZero, 1, (1 / nl) - ((1 / (2 * nl ^ 2)) * (1 - Exp(-2 * nl)))),
                             Html.Subscript("R", "L"),
                             If(nl.IsZero, $"When {nl} = 0 use 1", EquationString),
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function R(ByVal Beta As Parameter, ByVal Rn As Parameter, ByVal Rh As Parameter, ByVal Rb As Parameter, ByVal Rl As Parameter) As Parameter
        ' Beta must be nonzero; e.g. Beta = 0.01, Rn = 0.13 and Rh = Rb = Rl = 0.568 gives
        ' sqrt(100•0.13•0.568•0.568•0.797) ≈ sqrt(3.34) ≈ 1.83.
        Return New Parameter(Math.Sqrt((1 / Beta) * Rn * Rh * Rb * (0.53 + 0.47 * Rl)),
                             "R",
                             $"[(1/{Beta})•{Rn}•{Rh}•{Rb}•(0.53+0.47•{Rl})]{Html.Superscript("0.5")} {Ref.Ch26.R.Brackets}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Gr(ByVal f As Parameter, ByVal N1 As Parameter) As Parameter
        ' The value is computed from f (the N1 argument only appears in the text) and needs 3600•f
        ' > 1 for the log to be positive; e.g. f = 1 gives sqrt(2•8.189) = 4.047 plus 0.577/4.047
        ' ≈ 4.19.
        Return New Parameter(((2 * Log(3600 * f)) ^ 0.5) + 0.577 / ((2 * Log(3600 * f)) ^ 0.5),
                             Html.Subscript("g", "r"),
                             $"[2•ln(3600•{N1})]{Html.Superscript("0.5")} + 0.577/[2•ln(3600•{N1})]{Html.Superscript("0.5")} {Ref.Ch26.Gr.Brackets}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Gq() As Parameter
        ' Fixed 3.4 also called directly inside G2, so changing it here changes G2 too.
        Return New Parameter(3.4,
                             Html.Subscript("g", "q"),
                             "Shall be taken as 3.4",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Gv() As Parameter
        ' Fixed 3.4; G2 calls it for its denominator while G3 takes gv as an argument.
        Return New Parameter(3.4,
                             Html.Subscript("g", "v"),
                             "Shall be taken as 3.4",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function G3(ByVal Izm As Parameter, ByVal Q As Parameter, ByVal gq As Parameter, ByVal gr As Parameter, ByVal r As Parameter, ByVal gv As Parameter) As Parameter
        ' With r = 0 and gq = gv this reduces to the G2 expression, since sqrt(gq²Q²) = gq•Q for
        ' positive values; the resonant term gr•r only raises the result.
        Return New Parameter(0.925 * ((1 + (1.7 * Izm * ((gq ^ 2 * Q ^ 2 + gr ^ 2 * r ^ 2) ^ 0.5))) / (1 + 1.7 * gv * Izm)),
                                Html.Subscript("G", "3"),
                                $"0.925*[(1+1.7•{Izm}•({gq.Superscript("2")}•{Q.Superscript("2")}+{gr.Superscript("2")}•{r.Superscript("2")}){Html.Superscript("0.5")})/(1+1.7•{gv}•{Izm})] {Ref.Ch26.G3.Brackets}",
                                PublicUnits.Unit.None.Places3
                                )
    End Function

    Public Shared Function G(ByVal G1 As Parameter, ByVal G2 As Parameter, ByVal G3 As Parameter, ByVal isFlexible As Boolean, ByVal useTornadoLoads As Boolean) As Parameter
        ' Rigid structures take the smaller of G1 and G2; flexible ones take G3 and reuse its
        ' description. useTornadoLoads changes only the symbol to G_T, not the value; e.g. G1 =
        ' 0.85, G2 = 0.875 gives 0.85.
        Return New Parameter(If(isFlexible = False, Min(G1, G2), G3),
                             If(useTornadoLoads = True, Html.Subscript("G", "T"), "G"),
                             If(isFlexible = False, $"Gust Factor: Min({G1}, {G2})", $"{G3.Description}"),
                             PublicUnits.Unit.None.Places3
                             )
    End Function

    Public Shared Function Rho() As Parameter
        ' Density comes from the shared StackSys.DampCriteria settings and is tagged with the
        ' "ENGLISH" unit system, as Ba also does.
        Return New Parameter("ρ",
                             "Air Density",
                             StackSys.DampCriteria.Air_Dens,
                             PublicUnits.Unit.Density.Pcf_kcm_4places,
                             "ENGLISH"
                             )
    End Function

    Public Shared Function Cf(ByVal Riser As ClsRiser, ByVal H As Parameter, ByVal qz As Parameter) As Parameter
        ' Height is measured above RefElevs.Base_Dist, so the height-to-diameter ratio counts only
        ' the part above that base.
        Return New Parameter(Html.Subscript("C", "f"),
                             "Cylinder Shape factor",
                             Calc_Shape_Factor_Round(qz, Riser.Dm, H - RefElevs.Base_Dist),
                             PublicUnits.Unit.None.Places3,
                             "ENGLISH"
                             )
    End Function

    ''' <summary>
    ''' Average shell weight per foot (lb/ft) of the riser elements between YBot and YTop (ft),
    ''' used when the model has no FEA members. Density is in pcf, OD in feet, thickness in inches.
    ''' </summary>
    Private Shared Function Calc_Mass_of_Members(ByVal Riser As ClsRiser, ByVal YTop As Double, ByVal YBot As Double) As Double
        Dim Total_Weight As Double = 0
        For Each RisElem As ClsRisElem In Riser.RisElems
            ' Each element spans from ElBot(element) up to its Elevation; the clipped overlap with
            ' YBot..YTop is zero or negative when they don't meet, e.g. YBot = 60, YTop = 90,
            ' element 50–70 gives min(90,70) − max(60,50) = 10.
            Dim Overlap As Double = Math.Min(YTop, RisElem.Elevation) - Math.Max(YBot, Riser.RisElems.ElBot(RisElem))
            ' Ring area π/4•(OD² − (OD − 2•Thk/12)²) converts the wall thickness to feet before
            ' removing both walls from OD.
            If Overlap > 0 Then Total_Weight += Overlap * Math.PI / 4 * (RisElem.OD ^ 2 - (RisElem.OD - 2 * RisElem.Thk / 12) ^ 2) * RisElem.Dens
        Next
        ' Dividing by the range length averages over the whole band, so stretches with no element
        ' count as zero weight; YTop must differ from YBot.
        Return Total_Weight / (YTop - YBot)
    End Function

    Public Shared Function Ma(ByVal Riser As ClsRiser, ByVal FEA As ClsRisFEA) As Parameter
        Dim Ht As Double = Riser.Ht
        ' The zone is the top third, from 2/3•Ht up to Ht, e.g. Ht = 90 averages over 60–90. It
        ' uses the FEA averaging when the model has members, otherwise the element sum, and gives
        ' 1.0 when Ht is not positive.
        Dim MassOfZoneC As Double = If(Ht > 0, If(FEA.Members.Count = 0, Calc_Mass_of_Members(Riser, Ht, 2 * Ht / 3), FEA.Avg_Weight_of_Range(Ht, 2 * Ht / 3)), 1.0)
        Return New Parameter(Html.Subscript("m", "a"),
                             "Average mass of top 1/3 of stack",
                             MassOfZoneC,
                             PublicUnits.Unit.Weight.LbPerFt_KgPerm,
                             "ENGLISH"
                             )
    End Function

    Public Shared Function Cf(ByVal Dm As Parameter, ByVal H As Parameter, ByVal Qz As Double) As Parameter
        ' Unlike the riser overload, H is passed straight through without subtracting a base
        ' elevation.
        Return New Parameter(Html.Subscript("C", "f"),
                             "Shape factor of Cylinder",
                             Calc_Shape_Factor_Round(Qz, Dm, H),
                             PublicUnits.Unit.None.Places3,
                             "ENGLISH"
                             )
    End Function

    ''' <summary>
    ''' Chooses between two factor tables on Dm•sqrt(Qz), then interpolates on height/diameter
    ''' across the bands up to 7, 7–25 and above 25.
    ''' </summary>
    Public Shared Function Calc_Shape_Factor_Round(ByVal Qz As Double, ByVal Dm As Double, Optional ByVal Ht As Double = 0) As Double
        Dim Cf As Double

        ' A height within 0.0001 of zero, including the default argument, is replaced by the
        ' shared StackHtGlobal.
        If Ht.IsZero(0.0001) Then
            Ht = StackHtGlobal
        End If

        ' Dm must be nonzero for the ratio.
        Dim Hom As Double = Ht / Dm

        ' e.g. Dm = 2, Qz = 25 gives 2•5 = 10 > 2.5, the lower table; Ht = 32 gives Hom = 16,
        ' between 7 and 25, so Cf = 0.6 + (16−7)/(25−7)•0.1 = 0.65.
        If Dm * (Qz ^ 0.5) > 2.5 Then
            If Hom > 25 Then
                Cf = 0.7
            ElseIf Hom <= 25 And Hom > 7 Then
                Cf = Interpolate_LinLin(7, Hom, 25, 0.6, 0.7, True)
            Else
                Cf = Interpolate_LinLin(1, Hom, 7, 0.5, 0.6, True)
            End If
        Else
            ' The other table uses larger factors, 0.7 to 1.2, for the same ratio bands.
            If Hom > 25 Then
                Cf = 1.2
            ElseIf Hom <= 25 And Hom > 7 Then
                Cf = Interpolate_LinLin(7, Hom, 25, 0.8, 1.2, True)
            Else
                Cf = Interpolate_LinLin(1, Hom, 7, 0.7, 0.8, True)
            End If
        End If

        Cf = Cf

        Return Cf
    End Function

    ''' <summary>
    ''' Damping is Cf•Dm•ρ•Vzm/(4π•ma•f•s), where s is √1.6 when IncludeLoadFactorDenominator is set
    ''' and 1 otherwise.
    ''' </summary>
    Public Shared Function Ba(ByVal Riser As ClsRiser, ByVal FEA As ClsRisFEA, ByVal f As Parameter, ByVal H As Parameter, ByVal Vzm As Parameter,
                              ByVal IncludeLoadFactorDenominator As Boolean, ByVal qz As Parameter) As Parameter

        Dim BaValue As Double
        Dim Cf_Cylinder As Double
        Dim Ma As Double
        Dim Dm_Section1 As Double
        Dim Surge_Den As Double

        Dim OutputPre As New ClsOutput_Collection
        Dim UnitSys As String = "ENGLISH"
        Dim ba_name As String = Html.Subscript("β", "a")

        ' A "MANUAL" aero criterion returns the designer value from StackSys.DampCriteria before
        ' any of the calculation below runs.
        If StackSys.DampCriteria.Criteria_Aero = "MANUAL" Then
            Return New Parameter(ba_name,
                                 $"Aerodynamic Damping Specified by Designer",
                                 (StackSys.DampCriteria.Ba_Manual),
                                 PublicUnits.Unit.None.Places4,
                                 UnitSys
                                 )
        End If

        Cf_Cylinder = Cf(Riser, H, qz)
        Dm_Section1 = Riser.Dm

        If H > 0 Then
            ' Without FEA members the mass is the first riser element's steel ring at 490 pcf,
            ' using OD 1 and thickness 0.25 when there are no elements; otherwise the FEA average
            ' over the top third (2H/3 to H) is used.
            If FEA.Members.Count = 0 Then
                Dim OD As Double = If(Riser.RisElems.Count > 0, Riser.RisElems.Item(0).OD, 1)
                Dim Thick As Double = If(Riser.RisElems.Count > 0, Riser.RisElems.Item(0).Thick(False), 0.25)
                Ma = (Math.PI / 4) * (OD ^ 2 - (OD - 2 * Thick / 12) ^ 2) * 490 'lb/ft for steel assuming wall Uniform
            Else
                Ma = FEA.Avg_Weight_of_Range(H, 2 * H / 3)
            End If
        Else
            ' A non-positive H gives a mass of 1.
            Ma = 1
        End If

        Dim Load_Factor_Str = If(IncludeLoadFactorDenominator, $"•{Html.Superscript("1.6", "1/2")}", "")
        ' √1.6 ≈ 1.265, so including the factor divides the damping by about 1.265.
        Dim Load_Factor_Num = If(IncludeLoadFactorDenominator, 1.6 ^ 0.5, 1)

        Surge_Den = New Parameter(Load_Factor_Str,
                                  "",
                                  Load_Factor_Num,
                                  PublicUnits.Unit.None.Places3,
                                  UnitSys
                                  )

        ' e.g. Cf = 0.7, Dm = 2, ρ = 0.0765, Vzm = 100, ma = 200, f = 1, s = 1 gives 10.71/2513.3
        ' ≈ 0.00426.
        BaValue = Cf_Cylinder * Dm_Section1 * Rho() * Vzm / (4 * Math.PI * Ma * f * Surge_Den)

        ' OutputPre is attached as the empty collection created above.
        Return New Parameter(ba_name,
                             $"Aerodynamic Damping: ({Cf_Cylinder}•{Rho()}•{Dm_Section1}•{Vzm}) / (4•π•{Ma}•{f}{Surge_Den}) [STS Eqn 5-1]",
                             BaValue,
                             PublicUnits.Unit.None.Places4,
                             UnitSys
                             ) With {.OutputPre = OutputPre}

    End Function

    Public Shared Function Ke(ByVal Zalt As Units.Length) As Parameter
        ' Decays exponentially with ground elevation in feet and is then clamped to 0.8..1; e.g.
        ' 5000 ft gives e^(−0.181) ≈ 0.834, and the 0.8 floor is reached near 6164 ft.
        Dim KeValue As Double = Math.Exp(-0.0000362 * Zalt.Feet)

        If KeValue > 1 Then
            KeValue = 1
        End If
        If KeValue < 0.8 Then
            KeValue = 0.8
        End If
        Return New Parameter(KeValue,
                             Html.Subscript("K", "e"),
                             $"Ground Elev Factor {Ref.Ch26.Ke.Subscript}",
                             PublicUnits.Unit.None.Places3
                             )
    End Function

End Class
