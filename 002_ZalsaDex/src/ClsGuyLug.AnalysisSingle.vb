' Checks a lifting lug against one pair of loads, Hl and Hv, at four places in turn: the net
' section a-a through the hole, section b-b where the lug meets the stack, the lug weld, and ring
' bending in the shell or stiffener. Each quantity is built as a Units object holding a symbol and
' a formula description, then given its value through SetDefaultValue or Value. Each entry is
' appended to myOutput in report order. Each governing stress and its allowable is passed to
' worstcase.AddMaxStress. This method only adds to worstcase and never resets it, then reads back
' the largest ratio at the end.
Imports Eyeshot.Labels
Imports ZalsaDex.PublicConst
Imports File = System.IO.File
Imports System.Windows.TextWrapping
Imports System.Windows.FontStyle
Imports devDept.Geometry

Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput

#Region "Single Loads"

    ''' <summary>
    ''' Hl is used as the tensile load on a-a and Hv as the shear load. Fv, Ft, Fw and Fb are the
    ''' allowables that the unity ratios divide by, and RisElem supplies only the outside diameter
    ''' used for the ring radius. Returns the report lines built here.
    ''' </summary>
    Public Overloads Function Analysis_Single(Hl As Units.Force, Hv As Units.Force, Fv As Units.Stress, Ft As Units.Stress, Fw As Units.Stress, RisElem As ClsRisElem, Fb As Units.Stress) As ClsOutput_Collection
        Dim myOutput As New ClsOutput_Collection

#Region "Stresses on Plane a-a"

        ' Net area through the hole, (R + D − Hd)·Bt. For example, R = 2, D = 3, Hd = 1.5 and Bt =
        ' 1 give 3.5 in².
        Dim Aaa As New Units.Area(Me, Html.Subscript("A", "aa"), $"Area of Section: ({Radius_R}+{DistTopToHole_D}-{Hd()})•{Bt()}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        Aaa.SetDefaultValue = Units.Area.From.SquareInches((Radius_R.Inches + DistTopToHole_D.Inches - Hd.Inches) * Bt.Inches)

        Dim fa As New Units.Stress(Me, Html.SubscriptDouble("f", "t", "aa"), $"Tensile Stress: {Hl}/{Aaa}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        ' Direct tension on the net area. For example, Hl = 10 kips over 3.5 in² gives 2.857 ksi,
        ' and with Ft = 20 ksi the ratio below is 0.143.
        fa.SetDefaultValue = Units.Stress.From.KSI(Hl.Kips / Aaa.SquareInches)

        Dim UR_ft As New Units.Unity(Me, Html.Subscript("UR", "ft"), $"Unity Ratio: {fa}/{Ft}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        UR_ft.SetDefaultValue = Units.Unity.From.Places3(fa.KSI / Ft.KSI)

        Dim fv_aa As New Units.Stress(Me, Html.SubscriptDouble("f", "v", "aa"), $"Shear Stress: {Hv}/{Aaa}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        fv_aa.SetDefaultValue = Units.Stress.From.KSI(Hv.Kips / Aaa.SquareInches)

        Dim UR_fv As New Units.Unity(Me, Html.Subscript("UR", "fv"), $"Unity Ratio: {fv_aa}/{Fv}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        UR_fv.SetDefaultValue = Units.Unity.From.Places3(fv_aa.KSI / Fv.KSI)


        Call myOutput.AddLine("Stresses on Plane a-a:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)

        Call myOutput.AddEntries2Col(New IEntry() {Aaa, fa, fv_aa, UR_ft, UR_fv})
        Call myOutput.AddBlank()

        ' Both a-a checks are recorded separately, so that either can become the governing ratio
        ' picked up at the end.
        Call worstcase.AddMaxStress("Tensile on Plane a-a", fa.KSI, Ft.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
        Call worstcase.AddMaxStress("Shear Plane a-a", fv_aa.KSI, Fv.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
#End Region

#Region "Stresses on Plane b-b (Where lug intersects Stack)"

        Call myOutput.AddLine("Stresses on Plane b-b (Where lug intersects Stack):", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)

        Dim sec As New ClsRectangle_Collection
        ' Section b-b is the full lug depth R + D (no hole deduction) by width Bt, centred at half
        ' depth. When BandThk_Rt1 is positive, a band Rt1 thick and 8·Rt1 wide is stacked directly
        ' beyond the lug depth. The combined properties then come from the collection.
        Call sec.AddRect("Lug", Bt.Inches, Radius_R.Inches + DistTopToHole_D.Inches, 0, (Radius_R.Inches + DistTopToHole_D.Inches) / 2, 0, True, 0)
        If BandThk_Rt1 > 0 Then Call sec.AddRect($"Ring: Width=8•{Rt1()}", 8 * Rt1.Inches, Rt1.Inches, 0, Radius_R.Inches + DistTopToHole_D.Inches + Rt1.Inches / 2, 0, True, 0)

        Call myOutput.Add(sec.Sect_Prop_Table(True, True))


        Dim Sx As New Units.Volume(Me, Html.Subscript("S", "bb"), "Sec Modulus", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        Sx.SetDefaultValue = Units.Volume.From.CubicInches(sec.Comb_Sx)

        Dim A1 As New Units.Area(Me, Html.Subscript("A", "bb"), $"Area of Section ({Radius_R}+{DistTopToHole_D})•{Bt()}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        A1.SetDefaultValue = Units.Area.From.SquareInches(sec.Comb_Area)

        Dim M_bb As New Units.Moment(Me, Html.Subscript("M", "bb"), $"Bending Moment: {Hv}•{A()}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        ' The lever arm for Hv is A. For example, Hv = 5 kips and A = 4 in give 20 kip-in.
        M_bb.SetDefaultValue = Units.Moment.From.KipInch(Hv.Kips * A.Inches)
        M_bb.SetDefaultKipIn_KNcm = True

        ' fa and UR_fv are reassigned to new objects for b-b. The a-a objects had already been
        ' passed to myOutput and worstcase before this point.
        fa = New Units.Stress(Me, Html.SubscriptDouble("f", "t", "bb"), $"Bending + Axial: {M_bb}/{Sx}+{Hl}/{A1}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        ' Bending plus axial are added with the same sign. For example, 20 kip-in over Sx = 5 in³
        ' gives 4 ksi, and 10 kips over A1 = 5 in² gives 2 ksi, for a total of 6 ksi.
        fa.SetDefaultValue = Units.Stress.From.KSI((M_bb.KipInch / Sx.CubicInches) + (Hl.Kips / A1.SquareInches))

        Dim fbv As Units.Stress = New Units.Stress(Me, Html.SubscriptDouble("f", "v", "bb"), $"Shear Stress: {Hv}/{A1}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        fbv.SetDefaultValue = Units.Stress.From.KSI(Hv.Kips / A1.SquareInches)

        ' Despite its name, UR_fv here holds the b-b combined tensile ratio against Ft.
        UR_fv = New Units.Unity(Me, Html.SubscriptDouble("UR", "ft", "bb"), $"Unity Ratio: {fa}/{Ft}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        UR_fv.SetDefaultValue = Units.Unity.From.Places3(fa.KSI / Ft.KSI)

        Dim UR_fbv As Units.Unity = New Units.Unity(Me, Html.SubscriptDouble("UR", "fv", "bb"), $"Unity Ratio: {fbv}/{Fv}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
        UR_fbv.SetDefaultValue = Units.Unity.From.Places3((fbv.KSI) / Fv.KSI)

        Call myOutput.AddEntries2Col(New IEntry() {Sx, A1, M_bb, fa, fbv, UR_fv, UR_fbv})
        Call myOutput.AddBlank()

        Call worstcase.AddMaxStress("Combined Stress on b-b", fa.KSI, Ft.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
        Call worstcase.AddMaxStress("Shear Plane b-b", fbv.KSI, Fv.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)

#End Region

#Region "Check Welding"


        ' A weld size of zero, within 0.0001, is taken as a full penetration weld. No weld stress
        ' is computed and nothing is added to worstcase for the weld in that case.
        If Weld_Tw.IsZero(0.0001) Then
            Call myOutput.AddLine("Check Welding of Lug:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call myOutput.AddLine("  A Full Penetration weld is being used, no further checks required", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call myOutput.AddLine("  since the weld is at least as strong as the base metal.", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call myOutput.AddBlank()
        Else


            ' fweld starts with an empty description and UR_fv at 0. Each branch below fills in
            ' both before they are output.
            Dim fweld As New Units.Stress(Me, Html.Subscript("f", "w"), "", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
            UR_fv = New Units.Unity(Me, Html.Subscript("UR", "fw"), $"Unity Ratio: {fweld}/{Fw}", Nothing, PublicConst.Sign.Signed, "Analysis_Single")
            UR_fv.SetDefaultValue = Units.Unity.From.Places3(0)


            ' Without a stiffener (StiffThk_Rt not positive), the weld is two straight lines along
            ' the lug depth L = R + D, with throat 0.707·Tw. Aw = 2·L·0.707·Tw, and Sw =
            ' 0.707·Tw·L²/3 is two lines of L²/6 each. For example, L = 5 and Tw = 0.25 give Aw =
            ' 1.768 in² and Sw = 1.473 in³.
            If Not (StiffThk_Rt > 0) Then
                Dim Aw As New Units.Area(Me, Html.Subscript("A", "w"), $"Weld Area:  ({Radius_R}+{DistTopToHole_D})•2•{Tw()}•0.707", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Area.From.SquareInches((Radius_R.Inches + DistTopToHole_D.Inches) * 2 * Tw.Inches * 0.707)}

                Dim Sw As New Units.Volume(Me, Html.Subscript("S", "w"), $"Section modulus of weld: 0.707•{Tw()}•({Radius_R}+{DistTopToHole_D}{Html.Superscript(")", "2")}/3", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Volume.From.CubicInches(0.707 * Tw.Inches * (Radius_R.Inches + DistTopToHole_D.Inches) ^ 2 / 3)}

                fweld.Description = $"Weld stress: {Hl}/{Aw} + {Hv}•{A()}/{Sw}"
                ' Direct stress from Hl and bending stress from Hv·A are summed, both with a
                ' positive sign.
                fweld.Value = Hl.Kips / Aw.SquareInches + Hv.Kips * A.Inches / Sw.CubicInches
                UR_fv.Places3.Value = fweld.KSI / Fw.KSI

                Call myOutput.AddLine("Check Welding of Lug:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
                ' This branch adds its four entries through Add rather than AddEntries2Col, unlike
                ' the stiffened branch.
                Call myOutput.Add(New IOutput() {Aw, Sw, fweld, UR_fv})
                Call myOutput.AddBlank()

                Call worstcase.AddMaxStress("Weld Stress", fweld.KSI, Fw.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)
            Else
                ' With a stiffener, each side of the weld is treated as an angle-shaped line with
                ' legs b = A + R and d = R + D. ClsLineModulus gives the length and polar modulus
                ' of one angle, and these are doubled below for the two sides.
                Dim b, d As Units.Length

                b = New Units.Length(Me, "b", "Line Modulus Width", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(A().Inches + Radius_R.Inches)}
                d = New Units.Length(Me, "d", "Line Modulus Depth", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(Radius_R.Inches + DistTopToHole_D.Inches)}

                Dim axis As ClsLineModulus = New ClsLineModulus("Angle Shape", b, d, Tw, Axes.X, Axes.Y, Axes.Z)

                ' Lw is twice the single-angle length from axis.LengthMod.
                Dim Lw As Units.Length = New Units.Length(Me, Html.Subscript("L", "w"), $"Length of Weld:  2•({b}+{d})", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(axis.LengthMod.Inches * 2)}
                Dim Sw As Units.Volume = New Units.Volume(Me, Html.Subscript("Z", "z"), $"Polar Modulus: 2•[({b}+{d}{Html.Superscript(")", "4")}-6•{Html.Superscript($"{b}", "2")}•{Html.Superscript("d", "2")}]/(12•(b+d))", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Volume.From.CubicInches(axis.LineModPolar.CubicInches * 2)}

                ' The centroid distances cy (from the top) and cx (from the repad OD) set the
                ' torsion lever arms used in T and in the corner force components below.
                Dim cy As Units.Length = New Units.Length(Me, Html.SubscriptDouble("D", "c", "y"), "Dist from Top to Centroid", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = axis.VerticalCentroid}
                Dim cx As Units.Length = New Units.Length(Me, Html.SubscriptDouble("D", "c", "x"), "Dist from Repad OD to Centroid", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = axis.HorizontalCentroid}

                '' Torsion  T = -Hv*(A-Dcx)+f1*(C-Dcy)
                Dim T As New Units.Moment(Me, "T", $"Torsion: -{Hv}•({A()}-{cx})+{Hl}•({DistTopToHole_D}-{cy})", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Moment.From.KipInch(-Hv.Kips * (A.Inches - cx.Inches) + Hl.Kips * (DistTopToHole_D.Inches - cy.Inches)), .SetDefaultKipIn_KNcm = True}

                '' f h u  = Hor Force/Length of Weld - Torsion*(DCY)/Polar modulus
                Dim fhu As New Units.UniformForce(Me, Html.SubscriptDouble("f", "h", "u"), $"Hor Force: {Hl}/{Lw}-{T}•{cy}/{Sw}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hl.Kips / Lw.Inches - T.KipInch * cy.Inches / Sw.CubicInches), .SetDefaultKipPerInch_KNPerMillimeter = True}

                '' f h l  = Hor Force/Length of Weld + Torsion*(C+B-DCY)/Polar modulus
                Dim fhl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "h", "l"), $"Hor Force: {Hl}/{Lw}+{T}•({Radius_R}+{DistTopToHole_D}-{cy})/{Sw}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hl.Kips / Lw.Inches + T.KipInch * (Radius_R.Inches + DistTopToHole_D.Inches - cy.Inches) / Sw.CubicInches), .SetDefaultKipPerInch_KNPerMillimeter = True}

                '' f v u  = Ver Force/Length of Weld - Torsion*(A+C+B-DCX)/Polar Modulus
                Dim fvu As New Units.UniformForce(Me, Html.SubscriptDouble("f", "v", "u"), $"Ver Force: {Hv}/{Lw}-{T}•({A()}+{Radius_R}-{cx})/{Sw}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hv.Kips / Lw.Inches - T.KipInch * (A.Inches + Radius_R.Inches - cx.Inches) / Sw.CubicInches), .SetDefaultKipPerInch_KNPerMillimeter = True}

                '' f v l  = Ver Force/Length of Weld + Torsion*(DCX)/Polar Modulus
                Dim fvl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "v", "l"), $"Ver Force: {Hv}/{Lw}+{T}•{cx}/{Sw}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hv.Kips / Lw.Inches + T.KipInch * cx.Inches / Sw.CubicInches), .SetDefaultKipPerInch_KNPerMillimeter = True}

                '' f res u  
                Dim fru As New Units.UniformForce(Me, Html.SubscriptDouble("f", "r", "u"), Html.Superscript($"Resultant Force: ({Html.Superscript($"{fhu}", "2")}+{Html.Superscript($"{fvu}", "2")})", "0.5"), Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch((fhu.KipPerInch ^ 2 + fvu.KipPerInch ^ 2) ^ 0.5), .SetDefaultKipPerInch_KNPerMillimeter = True}

                ' The upper-corner resultant line force is turned into a stress on the throat
                ' 0.707·Tw. For example, fru = 2 kip/in with Tw = 0.25 in gives 11.3 ksi. At this
                ' corner the torsion term is subtracted from both components, while the lower
                ' corner adds it.
                Dim fw_u As New Units.Stress(Me, Html.SubscriptDouble("f", "w", "u"), $"Resultant Stress: {fru}/(0.707•{Tw()})", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Stress.From.KSI(fru.KipPerInch / (0.707 * Tw.Inches)), .SetDefaultKsiMPa = True}

                '' f res l  
                Dim frl As New Units.UniformForce(Me, Html.SubscriptDouble("f", "r", "l"), Html.Superscript($"Resultant Force: ({Html.Superscript($"{fhl}", "2")}+{Html.Superscript($"{fvl}", "2")})", "0.5"), Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch((fhl.KipPerInch ^ 2 + fvl.KipPerInch ^ 2) ^ 0.5), .SetDefaultKipPerInch_KNPerMillimeter = True}

                Dim fw_l As New Units.Stress(Me, Html.SubscriptDouble("f", "w", "l"), $"Resultant Stress: {frl}/(0.707•{Tw()})", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Stress.From.KSI(frl.KipPerInch / (0.707 * Tw.Inches)), .SetDefaultKsiMPa = True}

                ' Only the larger of the two corner stresses is carried forward into fweld and its
                ' unity ratio.
                fweld.Description = $"Worst case Stress: Max({fw_u}, {fw_l})"
                fweld.Value = Units.Stress.From.KSI(Math.Max(CDbl(fw_l.KSI), CDbl(fw_u.KSI)))
                UR_fv.Places3.Value = fweld.KSI / Fw.KSI


                Call myOutput.AddLine("Check Welding of Lug:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
                Call myOutput.AddEntries2Col(New IEntry() {b, d, cy, cx, Lw, T, Sw})
                Call myOutput.AddBlank()
                ' The heading's two halves match the entry arrays below, which list lower-corner
                ' and upper-corner items in alternating pairs.
                Call myOutput.AddLine("Lower Corner of Weld                                   Upper Corner of Weld", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic)
                Call myOutput.AddEntries2Col(New IEntry() {fhl, fhu, fvl, fvu, frl, fru, fw_l, fw_u})
                Call myOutput.AddBlank()
                Call myOutput.AddEntries2Col(New IEntry() {fweld, UR_fv})

                Call myOutput.AddBlank()

                ' Each weld branch records exactly one "Weld Stress" entry, so worstcase sees one
                ' weld check per call.
                Call worstcase.AddMaxStress("Weld Stress", fweld.KSI, Fw.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)

            End If
        End If

#End Region
#Region "Ring Bending Stress per Roark 7th Edition - Table 9.2 Case 15"

        ' The ring section depends on IsStiff. With a stiffener, it holds the reinforcement band
        ' and/or the stiffener ring, each only if its thickness is positive. Otherwise it holds a
        ' single shell strip Ts thick spanning the lug depth R + D.
        Dim ring As New ClsRectangle_Collection

        If IsStiff Then
            ' The band is Rt1 wide radially and R + D + 2·Rs tall. The ring, A + R wide and Rt
            ' thick, is placed radially just outside the band.
            If Rt1.Inches > 0 Then Call ring.AddRect($"Reinforcement Band ({Rt1()})", Rt1.Inches, Radius_R.Inches + DistTopToHole_D.Inches + 2 * Rs.Inches, Rt1.Inches / 2, 0, 0, True, 0)
            If Rt.Inches > 0 Then Call ring.AddRect($"Ring ({Rt()})", A.Inches + Radius_R.Inches, Rt.Inches, Rt1.Inches + 1 / 2 * (A.Inches + Radius_R.Inches), DistTopToHole_D.Inches + Rt.Inches / 2, 0, True, 0)
        Else
            Call ring.AddRect($"Cylindrical Shell ({Ts()})", Ts.Inches, Radius_R.Inches + DistTopToHole_D.Inches, Ts.Inches / 2, 0, 0, True, 0)
        End If

        ' RisElem.OD is a full diameter and is halved in the radius below.
        Dim R As Double = RisElem.OD

        ' When a ring is present, r reaches the ring's radial mid-width past the band; otherwise r
        ' is the band's mid-thickness. For example, OD = 48, A = 4, R = 2 and Rt1 = 0.5 with a
        ' ring give 24 + 3 + 0.5 = 27.5 in.
        Dim r_I As Units.Length = If(Rt.Inches > 0,
            New Units.Length(Me, "r", $"(OD/2)+({A()}+{Radius_R})/2+{Rt1()}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(R / 2 + (A.Inches + Radius_R.Inches) / 2 + Rt1.Inches)},
            New Units.Length(Me, "r", $"(OD/2)+{Rt1()}/2", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(R / 2 + Rt1.Inches / 2)})
        ' Hl is spread as a uniform line load around the full circumference. For example, 10 kips
        ' over 2π·27.5 gives 0.0579 kip/in.
        Dim w As Units.UniformForce = New Units.UniformForce(Me, "w", $"{Hl}/(2•π•r)", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.UniformForce.From.KipPerInch(Hl.Kips / (2 * Math.PI * r_I.Inches)), .SetDefaultKipPerInch_KNPerMillimeter = True}

        ' Continuing the example, Mmax = 1.5·0.0579·27.5² ≈ 65.7 kip-in, and the force on the next
        ' line is 0.0579·27.5/2 ≈ 0.796 kips.
        Dim Mmax As Units.Moment = New Units.Moment(Me, Html.Subscript("M", "max"), Html.Superscript("1.5•w•r", "2"), Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Moment.From.KipInch(1.5 * w.KipPerInch * r_I.Inches ^ 2), .SetDefaultKipIn_KNcm = True}
        Dim Fmaxx As Units.Force = New Units.Force(Me, Html.Subscript("F", "max"), "w•r/2", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Force.From.Kips(w.KipPerInch * r_I.Inches / 2), .SetDefaultKipKN = True}

        ' Ring properties are taken about the y axis (Comb_Xc, Comb_Iy, Comb_Sy), because the
        ' radial dimension is laid out along x. Section b-b used Comb_Sx instead.
        Dim Z As New Units.Length(Me, Html.Subscript("Z", "g"), "Center of Gravity", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Length.From.Inches(ring.Comb_Xc)}
        Dim Ix As New Units.MomOfInertia(Me, "I", "Moment of Inertia", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(ring.Comb_Iy)}
        Dim S_ring As New Units.Volume(Me, "S", "Section Modulus", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Volume.From.CubicInches(ring.Comb_Sy)}
        Dim A_ring As New Units.Area(Me, "A", "Area", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Area.From.SquareInches(ring.Comb_Area)}

        ' The axial term is taken as an absolute value, so it always adds to the bending stress.
        ' The result is checked against Fb rather than Ft.
        Dim fring As Units.Stress = New Units.Stress(Me, Html.Subscript("f", "ring"), $"Ring Bending: {Mmax}/{S_ring}+{Fmaxx}/{A_ring}", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Stress.From.KSI(Mmax.KipInch / S_ring.CubicInches + Math.Abs(Fmaxx.Kips / A_ring.SquareInches))}
        Dim UR_rng As New Units.Unity(Me, Html.SubscriptDouble("UR", "f", "ring"), "Unity Ratio", Nothing, PublicConst.Sign.Signed, "Analysis_Single") With {.SetDefaultValue = Units.Unity.From.Places3(fring.KSI / Fb.KSI)}

        Call myOutput.AddLine("Ring Bending Stress per Roark 7th Edition - Table 9.2 Case 15:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Call myOutput.AddBlank()
        Call myOutput.Add(ring.Sect_Prop_Table(False, True))

        Call myOutput.AddEntries2Col(New IEntry() {w, r_I, Mmax, Fmaxx, Z, Ix, S_ring, A_ring, fring, UR_rng})
        Call myOutput.AddBlank()

        Call worstcase.AddMaxStress("Ring Stress", fring.KSI, Fb.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 1, False, False, 0, True, "", Nothing, Nothing)

#End Region
        ' This is the largest ratio among all entries now held by worstcase, including any added
        ' before this call. It is handed to getWorstResult before the report is returned.
        Dim myRatio As Double = worstcase.FindMaxRatio()
        Call getWorstResult(myRatio)
        Return myOutput
    End Function
#End Region




End Class
