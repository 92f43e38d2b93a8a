' Checks a lug on a stack shell, with or without stiffener plates above and below it, under a
' vertical load Hv and a horizontal load Hh, and builds a formatted report. Analysis_Double runs
' three checks in a fixed order: lug axial plus bending, the lug weld, then the stiffening ring.
' Each check appends labeled quantities to one ClsOutput_Collection and records its stress and
' allowable in the shared Worstcase object, which is read for the largest ratio only after every
' check has added to it. The input functions wrap raw dimension fields as newly built labeled
' lengths, serving both as numbers in formulas and as text in descriptions.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits

Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput

    ''' <summary>
    ''' Fb is the allowable for both the lug and the ring bending checks; Fw is used only by the
    ''' fillet weld checks. Mz is computed once for the lug and reused by the unstiffened weld check
    ''' and the ring reaction, so those steps must stay after it.
    ''' </summary>
    Public Function Analysis_Double(ByVal Hv As Units.Force, ByVal Hh As Units.Force, ByVal Fb As Units.Stress, ByVal Fw As Units.Stress, ByVal RisElem As ClsRisElem) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim RiserOD As Double
        ' Lug height between the stiffener plates, H - 2•Ts; for example H = 12 in and Ts = 1 in
        ' give 10 in. With no stiffener thickness it is the full height.
        Dim Hlug As New Units.Length(Me, Html.Subscript("H", "lug"), "Height of Lug") : Hlug.SetDefaultValue = Units.Length.From.Inches(LugHt_H.Inches - 2 * Ts.Inches)
        Dim Ax As New Units.Area(Me, Html.Subscript("A", "x"), $"Area: {Hlug}•{Bt}") : Ax.SetDefaultValue = Units.Area.From.SquareInches(Hlug.Inches * Bt.Inches)
        ' Rectangular section moduli about each axis; with Bt = 1 and Hlug = 10, Sz = 1•100/6 =
        ' 16.667 in³ and Sy = 10•1/6 = 1.667 in³.
        Dim Sz As New Units.Volume(Me, Html.Subscript("S", "z"), $"Strong Sec Mod: {Bt}•{Html.Superscript($"{Hlug}", "2")}/6") : Sz.SetDefaultValue = Units.Volume.From.CubicInches(Bt.Inches * Hlug.Inches ^ 2 / 6)
        Dim Sy As New Units.Volume(Me, Html.Subscript("S", "y"), $"Weak Sec Mod: {Hlug}•{Html.Superscript($"{Bt}", "2")}/6") : Sy.SetDefaultValue = Units.Volume.From.CubicInches(Hlug.Inches * Bt.Inches ^ 2 / 6)
        Dim Mz As Units.Moment
        ' Both the stiffener thickness and depth must be positive for the half-depth arm to apply.
        ' Otherwise the full Hs is added. With Hv = 10 kips, HL = 6 and Hs = 4 this gives 10•(6+2)
        ' = 80 kip-in, or 10•(6+4) = 100 kip-in.
        If StiffThk_Ts > 0 And StiffDepth_Hs > 0 Then
            Mz = New Units.Moment(Me, Html.Subscript("M", "z"), $"Strong Moment: {Hv}•({HL}+{Hs}/2)")
            Mz.SetDefaultValue = Units.Moment.From.KipInch(Hv.Kips * (DistStiffToHole_Hl.Inches + Hs.Inches / 2))
            Mz.SetDefaultImperial = "KipInch"
        Else
            Mz = New Units.Moment(Me, Html.Subscript("M", "z"), $"Strong Moment: {Hv}•({HL}+{Hs})")
            Mz.SetDefaultValue = Units.Moment.From.KipInch(Hv.Kips * (DistStiffToHole_Hl.Inches + Hs.Inches))
            Mz.SetDefaultImperial = "KipInch"
        End If
        ' Weak-axis bending is shown in the report but is always zero, so fby adds nothing to the
        ' ratio below.
        Dim My As New Units.Moment(Me, Html.Subscript("M", "y"), "Weak Moment: none considered") : My.SetDefaultValue = Units.Moment.From.KipInch(0) : My.SetDefaultImperial = "KipInch"
        Dim fa As New Units.Stress(Me, Html.Subscript("f", "a"), $"Axial Stress: {Hh}/{Ax}") : fa.SetDefaultValue = Units.Stress.From.KSI(Hh.Kips / Ax.SquareInches)
        Dim fbz As New Units.Stress(Me, Html.Subscript("f", "bz"), $"Strong Bend Stress: {Mz}/{Sz}") : fbz.SetDefaultValue = Units.Stress.From.KSI(Mz.KipInch / Sz.CubicInches)
        Dim fby As New Units.Stress(Me, Html.Subscript("f", "by"), $"Weak Bend Stress: {My}/{Sy}") : fby.SetDefaultValue = Units.Stress.From.KSI(0)
        ' Stresses are added directly. Continuing the example with Hh = 5 kips and Ax = 10 in², fa
        ' = 0.5 ksi and fbz = 80/16.667 = 4.8 ksi. With Fb = 20 ksi, UR = 5.3/20 = 0.265, kept to
        ' three places.
        Dim UR_fb As New Units.Unity(Me, Html.Subscript("UR", "fb"), $"Stress Ratio: ({fa}+{fby}+{fbz})/{Fb}") : UR_fb.SetDefaultValue = Units.Unity.From.Places3((fa.KSI + fby.KSI + fbz.KSI) / Fb.KSI)

        Output.AddLine("Lug Axial + Bending:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
        Output.AddEntries2Col(New IEntry() {Hlug, Ax, Sz, Sy, Mz, My, fa, fbz, fby, UR_fb})
        Output.AddBlank()
        ' Records the summed lug stress against Fb so FindMaxRatio at the end can compare it with
        ' the weld and ring entries.
        Worstcase.AddMaxStress("Lug Axial + Bending", fa.KSI + fby.KSI + fbz.KSI, Fb.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)

        ' A weld size within 0.0001 of zero is read as a full penetration weld. The weld check is
        ' then skipped and no weld entry goes into Worstcase, so only the lug and ring can govern.
        If Weld_Tw.IsZero(0.0001) Then
            Output.AddLine("Check Welding of Lug:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
            Output.AddLine("  A Full Penetration weld is being used, no further checks required", Colors.Green, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            Output.AddLine("  since the weld is at least as strong as the base metal.", Colors.Green, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            Output.AddBlank()
        Else
            ' With stiffeners the weld is treated as a line group around the stiffener flanges and
            ' lug. Without them it is two straight fillet lines along the full lug height.
            If StiffThk_Ts > 0 And StiffDepth_Hs > 0 Then
                Dim b As New Units.Length(Me, "b", "Line modulus Width") : b.SetDefaultValue = Units.Length.From.Inches(Hs.Inches)
                Dim d As New Units.Length(Me, "d", "Line modulus Depth") : d.SetDefaultValue = Units.Length.From.Inches(LugHt_H.Inches - 2 * Ts.Inches)
                ' b is the stiffener depth and d is the clear lug height H - 2•Ts. The
                ' ClsLineModulus result supplies the polar modulus, length and centroid used
                ' below.
                Dim LineMod As New ClsLineModulus("Channel Flanges Horizontal", b, d, Tw, Axes.X, Axes.Y, Axes.Z)
                ' The description reuses the line-modulus text with its "/Rt" term removed and
                ' "•2" appended, matching the doubling of the polar modulus value.
                Dim Zz As New Units.Volume(Me, Html.Subscript("Z", "z"), LineMod.LineModPolar.Description.Replace($"/{Html.Subscript("R", "t")}", "") & "•2") : Zz.SetDefaultValue = Units.Volume.From.CubicInches(LineMod.LineModPolar * 2)
                Dim Jw As New Units.Volume(Me, Html.Subscript("J", "w"), $"{LineMod.Sz.Description}") : Jw.SetDefaultValue = Units.Volume.From.CubicInches(LineMod.Sz.CubicInches * 2)
                ' Weld length is doubled, as is Zz, so both sides of the lug are counted in one
                ' group.
                Dim Lw As New Units.Length(Me, Html.Subscript("L", "w"), "Length of Weld:  2•(2•b+d)") : Lw.SetDefaultValue = Units.Length.From.Inches(LineMod.LengthMod.Inches * 2)
                Dim Dcx As New Units.Length(Me, Html.SubscriptDouble("D", "c", "x"), "Dist from Stack OD to centroid") : Dcx.SetDefaultValue = LineMod.HorizontalCentroid
                ' Torsion about the weld group centroid: Hv acts at Hs + HL from the stack OD, and
                ' Dcx, the centroid's distance from the OD, is subtracted. The leading minus sets
                ' the sign convention that the upper and lower points below rely on.
                Dim T As New Units.Moment(Me, "T", $"Torsion: -{Hv}*({Hs}+{HL}-{Dcx})") : T.SetDefaultValue = Units.Moment.From.KipInch(-Hv.Kips * (Hs.Inches + DistStiffToHole_Hl.Inches - Dcx.Inches)) : T.SetDefaultKipIn_KNcm = True
                ' Upper outer point: direct shear Hh/Lw, less the torsional part with lever arm H
                ' - 2•Ts divided by Zz. The lower point adds that same term instead, so one of the
                ' two points is always the more heavily loaded.
                Dim fhu As New Units.UniformForce(Me, Html.SubscriptDouble("f", "h", "u"), $"Hor force: {Hh}/{Lw}-{T}•({H}-2•{Ts})/{Zz}") : fhu.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hh.Kips / Lw.Inches - T.KipInch * (LugHt_H.Inches - 2 * Ts.Inches) / Zz.CubicInches) : fhu.SetDefaultKipPerInch_KNPerMillimeter = True
                Dim fvu As New Units.UniformForce(Me, Html.SubscriptDouble("f", "v", "u"), $"Vert force: {Hv}/{Lw}-{T}•({Hs}-{Dcx})/{Zz}") : fvu.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hv.Kips / Lw.Inches - T.KipInch * (Hs.Inches - Dcx.Inches) / Zz.CubicInches) : fvu.SetDefaultKipPerInch_KNPerMillimeter = True
                Dim frshu As New Units.UniformForce(Me, Html.SubscriptDouble("f", "r", "u"), Html.Superscript($"Resultant force:  ({Html.Superscript($"{fhu}", "2")}+{Html.Superscript($"{fvu}", "2")})", "0.5")) : frshu.SetDefaultValue = Units.UniformForce.From.KipPerInch((fhu.KipPerInch ^ 2 + fvu.KipPerInch ^ 2) ^ 0.5) : frshu.SetDefaultKipPerInch_KNPerMillimeter = True
                ' Line force is turned into stress on the fillet throat, 0.707 times the leg size
                ' Tw. For example, 2 kip/in on a 0.25 in leg gives 2/0.17675 ≈ 11.3 ksi.
                Dim fwu As New Units.Stress(Me, Html.SubscriptDouble("f", "w", "u"), $"Resultant Stress: {frshu}/(0.707•{Tw})") : fwu.SetDefaultValue = Units.Stress.From.KSI(frshu.KipPerInch / (0.707 * Tw.Inches))
                Dim fhl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "h", "l"), $"Hor force: {Hh}/{Lw}+{T}•({H}-2•{Ts})/{Zz}") : fhl.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hh.Kips / Lw.Inches + T.KipInch * (LugHt_H.Inches - 2 * Ts.Inches) / Zz.CubicInches) : fhl.SetDefaultKipPerInch_KNPerMillimeter = True
                Dim fvl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "v", "l"), $"Vert force:  {Hv}/{Lw}-{T}•({Hs}-{Dcx})/{Zz}") : fvl.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hv.Kips / Lw.Inches - T.KipInch * (Hs.Inches - Dcx.Inches) / Zz.CubicInches) : fvl.SetDefaultKipPerInch_KNPerMillimeter = True
                Dim frshl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "r", "l"), Html.Superscript($"Resultant force:  ({Html.Superscript($"{fhl}", "2")}+{Html.Superscript($"{fvl}", "2")})", "0.5")) : frshl.SetDefaultValue = Units.UniformForce.From.KipPerInch((fhl.KipPerInch ^ 2 + fvl.KipPerInch ^ 2) ^ 0.5) : frshl.SetDefaultKipPerInch_KNPerMillimeter = True
                Dim fwl As New Units.Stress(Me, Html.SubscriptDouble("f", "w", "l"), $"Resultant Stress: {frshl}/(0.707•{Tw})") : fwl.SetDefaultValue = Units.Stress.From.KSI(frshl.KipPerInch / (0.707 * Tw.Inches))
                ' The larger of the two corner stresses governs, and only that value is reported
                ' against Fw and recorded in Worstcase.
                Dim fwmax As New Units.Stress(Me, Html.Subscript("f", "w"), $"Worst Case Stress: Max({fwu}, {fwl})") : fwmax.SetDefaultValue = Units.Stress.From.KSI(Math.Max(fwu.KSI, fwl.KSI))
                Dim UR_fw As New Units.Unity(Me, Html.Subscript("UR", "fw"), $"Unity Ratio: {fwmax}/{Fw}") : UR_fw.SetDefaultValue = Units.Unity.From.Places3(fwmax.KSI / Fw.KSI)

                Output.AddLine("Check Welding of Lug:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
                Output.AddEntries2Col(New IEntry() {b, d, Dcx, Lw, T, Zz})
                Output.AddBlank()
                Output.AddLine("Lower Outer Point                                      Upper Outer Point", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Italic)
                Output.AddEntries2Col(New IEntry() {fhl, fhu, fvl, fvu, frshl, frshu, fwl, fwu})
                Output.AddBlank()
                Output.AddEntries2Col(New IEntry() {fwmax, UR_fw})
                Output.AddBlank()
                Worstcase.AddMaxStress("Weld Stress", fwmax.KSI, Fw.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
            Else
                Output.AddLine("Welding:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
                ' Two fillet lines, each the full lug height H with throat 0.707•Tw. For H = 12
                ' and Tw = 0.25, Aw = 4.242 in² and Sw = 24•0.17675•2 = 8.484 in³.
                Dim Aw As New Units.Area(Me, Html.Subscript("A", "w"), $"{H}•0.707•{Tw}•2") : Aw.SetDefaultValue = Units.Area.From.SquareInches(LugHt_H.Inches * 0.707 * Tw.Inches * 2)
                Dim Sw As New Units.Volume(Me, Html.Subscript("S", "w"), $"{Html.Superscript($"{H}", "2")}/6•0.707•{Tw}•2") : Sw.SetDefaultValue = Units.Volume.From.CubicInches(LugHt_H.Inches ^ 2 / 6 * 0.707 * Tw.Inches * 2)
                ' Bending and axial stress add in one direction, and vertical shear combines with
                ' them as a vector. With Mz = 100, Hh = 5 and Hv = 10, this gives ((11.787+1.179)²
                ' + 2.357²)^0.5 ≈ 13.18 ksi.
                Dim fwmax As New Units.Stress(Me, Html.Subscript("f", "w"), Html.Superscript($"(({Mz}/{Sw}+{Hh}/{Aw}){Html.Superscript("", "2")}+{Hv}/{Aw}{Html.Superscript("", "2")})", "0.5")) : fwmax.SetDefaultValue = Units.Stress.From.KSI(((Mz.KipInch / Sw.CubicInches + Hh.Kips / Aw.SquareInches) ^ 2 + (Hv.Kips / Aw.SquareInches) ^ 2) ^ 0.5)
                Dim UR_fw As New Units.Unity(Me, Html.Subscript("UR", "fw"), $"Unity Ratio: {fwmax}/{Fw}") : UR_fw.SetDefaultValue = Units.Unity.From.Places3(fwmax.KSI / Fw.KSI)
                Output.Add(New IOutput() {Aw, Sw, fwmax, UR_fw})
                Output.AddBlank()
                Worstcase.AddMaxStress("Weld Stress", fwmax.KSI, Fw.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
            End If
        End If
        'Ring
        RiserOD = RisElem.OD
        ' Load on one stiffener: half of Hh plus the couple Mz resolved over H - Ts, the distance
        ' between the top and bottom ring centroids placed below. For Hh = 5, Mz = 80, H = 12 and
        ' Ts = 1, F = 2.5 + 80/11 ≈ 9.77 kips.
        Dim Freact As New Units.Force(Me, "F", "Max Radial Load on Stiffener", , PublicConst.Sign.Signed) : Freact.SetDefaultValue = Units.Force.From.Kips(Hh.Kips / 2 + Mz.KipInch / (LugHt_H.Inches - Ts.Inches)) : Freact.SetDefaultKipKN = True
        Output.AddLine("Check Stiffening Ring:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
        Output.AddLine("     Design per 'Roark's Formulas for Stress and Strain' by Young & Budynas", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        Output.AddLine("     [7th ed, Table 9.2 Case 4]", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        Dim RingCol As New ClsRectangle_Collection()
        ' The two rings sit at ±(H/2 - Ts/2) vertically and at positive x out to Hs. The shell
        ' strip sits at negative x, which makes x = 0 the shell's outer face, as R and D1 below
        ' assume.
        RingCol.AddRect("Top Ring", Hs.Inches, Ts.Inches, Hs.Inches / 2, LugHt_H.Inches / 2 - Ts.Inches / 2, 0, True, 0)
        RingCol.AddRect("Bottom Ring", Hs.Inches, Ts.Inches, Hs.Inches / 2, -LugHt_H.Inches / 2 + Ts.Inches / 2, 0, True, 0)
        RingCol.AddRect("Shell", RisElem.Thick(True), LugHt_H.Inches, -RisElem.Thick(True) / 2, 0, 0, True, 0)
        ' The ×12 puts RisElem.OD on the same inch basis as Xc, so R is measured from the stack
        ' axis to the combined centroid.
        Dim R As New Units.Length(Me, "R", "Ring Radius: OD/2 + Xc") : R.SetDefaultValue = Units.Length.From.Inches(0.5 * RisElem.OD * 12 + RingCol.Comb_Xc)
        Dim Tcyl As New Units.Length(Me, Html.Subscript("T", "cyl"), "Thickness of Shell") : Tcyl.SetDefaultValue = Units.Length.From.Inches(RisElem.Thick(True))
        Dim Iring As New Units.MomOfInertia(Me, "I", "Moment of Inertia") : Iring.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(RingCol.Comb_Iy)
        Dim Aring As New Units.Area(Me, "A", "Area of Ring") : Aring.SetDefaultValue = Units.Area.From.SquareInches(RingCol.Comb_Area)
        ' D1 runs from the centroid to the shell's inner face and D2 to the ring tips. Comb_Sy is
        ' taken as the section modulus, as the description describes with the larger of these
        ' distances.
        Dim d1ring As New Units.Length(Me, Html.Subscript("D", "1"), $"Dist from centroid: Xc+{Tcyl}") : d1ring.SetDefaultValue = Units.Length.From.Inches(RingCol.Comb_Xc + RisElem.Thick(True))
        Dim d2ring As New Units.Length(Me, Html.Subscript("D", "2"), $"Dist from centroid:  {Hs}-Xc") : d2ring.SetDefaultValue = Units.Length.From.Inches(Hs.Inches - RingCol.Comb_Xc)
        Dim Sring As New Units.Volume(Me, "S", $"Section Modulus: {Iring}/Max({d1ring},{d2ring})") : Sring.SetDefaultValue = Units.Volume.From.CubicInches(RingCol.Comb_Sy)
        Output.Add(RingCol.Sect_Prop_Table(False, True))
        ' The stiffener reaction is spread as a uniform line load over the circumference π•OD in
        ' inches. For example, 9.77 kips on a 48 in OD gives about 0.0648 kip/in.
        Dim w As New Units.UniformForce(Me, "W", "Equiv uniform load: F/(π•OD)") : w.SetDefaultValue = Units.UniformForce.From.KipPerInch(Freact.Kips / (Math.PI * 12 * RiserOD)) : w.SetDefaultKipPerInch_KNPerMillimeter = True
        ' α is rounded to three places before K2 = 1 - α uses it, so Mn sees the rounded value,
        ' not the exact ratio.
        Dim ar As New Units.Dimensionless(Me, "α", Html.Superscript("Hoop deformation factor: I/A•R", "2")) : ar.SetDefaultValue = Units.Dimensionless.From.Places3(Iring.InchesToFourth / (Aring.SquareInches * R.Inches ^ 2))
        Dim k2 As New Units.Dimensionless(Me, Html.Subscript("K", "2"), $"1-{ar}") : k2.SetDefaultValue = Units.Dimensionless.From.Places3(1 - ar.Places3)
        ' With w = 0.0648 kip/in and R = 25.5 in, M+ = 1.5•0.0648•650.25 ≈ 63.2 kip-in. With α =
        ' 0.01, M- = -0.0648•650.25•(1.6508-0.99) ≈ -27.8 kip-in.
        Dim Mp As New Units.Moment(Me, Html.Superscript("M", "+"), Html.Superscript("Max + Moment: (3/2)•W•R", "2")) : Mp.SetDefaultValue = Units.Moment.From.KipInch(1.5 * w.KipPerInch * R.Inches ^ 2) : Mp.SetDefaultKipIn_KNcm = True
        Dim Mn As New Units.Moment(Me, Html.Superscript("M", "-"), $"Max - Moment: -W•R{Html.Superscript("", "2")}•(1.6508-{k2})") : Mn.SetDefaultValue = Units.Moment.From.KipInch(-w.KipPerInch * R.Inches ^ 2 * (1.6508 - k2.Places3)) : Mn.SetDefaultKipIn_KNcm = True
        ' The larger magnitude is kept as a positive value and written straight into KipInch.Value
        ' instead of through SetDefaultValue.
        Dim Mring As New Units.Moment(Me, Html.Subscript("M", "max"), $"Abs Max of {Mp} or {Mn}") : Mring.SetDefaultKipIn_KNcm = True : If Math.Abs(Mp) > Math.Abs(Mn) Then Mring.KipInch.Value = Math.Abs(Mp.KipInch) Else Mring.KipInch.Value = Math.Abs(Mn.KipInch)
        Dim fbring As New Units.Stress(Me, Html.Subscript("f", "bend"), $"Bending Stress: {Mring} / S") : fbring.SetDefaultValue = Units.Stress.From.KSI(Mring.KipInch / Sring.CubicInches)
        ' The ring bending stress is compared against the same allowable Fb used for the lug.
        Dim UR_ring As New Units.Unity(Me, Html.Subscript("UR", "ring"), $"Unity Ratio: {fbring}/{Fb}") : UR_ring.SetDefaultValue = Units.Unity.From.Places3(fbring.KSI / Fb.KSI)
        Output.AddEntries2Col(New IEntry() {Freact, R, Tcyl, d1ring, d2ring, Iring, Sring, Aring, w, ar, k2, Mp, Mn, Mring, fbring, UR_ring})
        Output.AddBlank()
        Worstcase.AddMaxStress("Ring Stress", fbring.KSI, Fb.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
        ' Runs only after all AddMaxStress calls, so the governing ratio covers every check
        ' recorded by this analysis.
        Dim maxstress As Double = Worstcase.FindMaxRatio()
        Me.getWorstResult(maxstress)
        Return Output
    End Function

#Region "Inputs"
    ''' <summary>
    ''' Each input function builds a new labeled length from its backing field on every call, using
    ''' the VB function-name variable as the return value. Inside interpolated descriptions, calls
    ''' like {HL} therefore produce fresh objects.
    ''' </summary>
    Private Function A() As Units.Length
        A = New Units.Length(Me, "A", "Dist from Repad OD to Hole")
        A.SetDefaultValue = Units.Length.From.Inches(RadialDistToHole_A)
        Return A
    End Function

    Private Function Bt() As Units.Length
        Bt = New Units.Length(Me, Html.Subscript("B", "t"), "Lug Thickness")
        Bt.SetDefaultValue = Units.Length.From.Inches(LugThk_Bt)
        Return Bt
    End Function

    Private Function Hd() As Units.Length
        Hd = New Units.Length(Me, Html.Subscript("H", "d"), "Hole Diameter")
        Hd.SetDefaultValue = Units.Length.From.Inches(HoleDia_Hd)
        Return Hd
    End Function

    Private Function Rt() As Units.Length
        Rt = New Units.Length(Me, Html.Subscript("R", "t"), "Stiffening Ring Thickness")
        Rt.SetDefaultValue = Units.Length.From.Inches(StiffThk_Rt)
        Return Rt
    End Function

    Private Function Rt1() As Units.Length
        Rt1 = New Units.Length(Me, Html.Subscript("R", "t1"), "Reinforcement Band Thickness")
        Rt1.SetDefaultValue = Units.Length.From.Inches(BandThk_Rt1)
        Return Rt1
    End Function

    Private Function Rs() As Units.Length
        Rs = New Units.Length(Me, Html.Subscript("R", "s"), "Reinforcement Band Extension")
        Rs.SetDefaultValue = Units.Length.From.Inches(BandExt_Rs)
        Return Rs
    End Function

    Private Function Pt() As Units.Length
        Pt = New Units.Length(Me, Html.Subscript("P", "t"), "Cheek Plate Thickness")
        Pt.SetDefaultValue = Units.Length.From.Inches(CheekThk_Tp)
        Return Pt
    End Function

    Private Function Pd() As Units.Length
        Pd = New Units.Length(Me, Html.Subscript("P", "d"), "OD of Cheek Plates")
        Pd.SetDefaultValue = Units.Length.From.Inches(CheekOD_Pd)
        Return Pd
    End Function

    Private Function Tw() As Units.Length
        Tw = New Units.Length(Me, Html.Subscript("T", "w"), "Fillet Weld Leg Size")
        Tw.SetDefaultValue = Units.Length.From.Inches(Weld_Tw)
        Return Tw
    End Function

    ''' <summary>
    ''' Input table for the single layout, which lists the hole and band dimensions rather than the
    ''' stiffener ones used by Analysis_Double.
    ''' </summary>
    Private Function InputParameters_Single() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        output.AddLine("Inputs:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
        output.AddEntries2Col(New IEntry() {A, Radius_R, DistTopToHole_D, Bt, Hd, Rt, Rt1, Rs, Pt, Pd})
        ' The same 0.0001 tolerance as the analysis. A full penetration weld replaces the Tw entry
        ' with a note, so the inputs and the skipped weld check stay consistent.
        If Weld_Tw.IsZero(0.0001) Then
            output.AddLine("A full penetration weld is being used on Lug", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        Else
            output.AddEntries2Col(New IEntry() {Tw})
        End If
        ' The brackets let the keyword With be used as a method name.
        Return output.[With]()
    End Function
    ''' <summary>
    ''' Overall lug height including both stiffener plates. The clear height used in the formulas is
    ''' this minus 2•Ts.
    ''' </summary>
    Private Function H() As Units.Length
        H = New Units.Length(Me, "H", "Overall Lug Height")
        H.SetDefaultValue = Units.Length.From.Inches(LugHt_H)
        Return H
    End Function
    Private Function HL() As Units.Length
        HL = New Units.Length(Me, Html.Subscript("H", "L"), "Dist from Stiff Edge Hole Ctr")
        HL.SetDefaultValue = Units.Length.From.Inches(DistStiffToHole_Hl)
        Return HL
    End Function
    Private Function Hs() As Units.Length
        Hs = New Units.Length(Me, Html.Subscript("H", "s"), "Depth of Stiffeners")
        Hs.SetDefaultValue = Units.Length.From.Inches(StiffDepth_Hs)
        Return Hs
    End Function
    Private Function Ts() As Units.Length
        Ts = New Units.Length(Me, Html.Subscript("T", "s"), "Thickness of Stiffeners")
        Ts.SetDefaultValue = Units.Length.From.Inches(StiffThk_Ts)
        Return Ts
    End Function
    ''' <summary>
    ''' Input table for the stiffened layout whose dimensions Analysis_Double reads.
    ''' </summary>
    Private Function InputParameters_Double() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        output.AddLine("Inputs:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Bold)
        ' For a full penetration weld the last array slot is Nothing rather than Tw, and the note
        ' line below explains the weld instead.
        output.AddEntries2Col(New IEntry() {H, HL, Radius_R, Bt, Hd, Pt, Pd, Hs, Ts, If(Weld_Tw.IsZero(0.0001), Nothing, Tw)})
        If Weld_Tw.IsZero(0.0001) Then
            output.AddLine("A full penetration weld is being used on Lug", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        End If
        Return output.[With]()
    End Function
#End Region

End Class
