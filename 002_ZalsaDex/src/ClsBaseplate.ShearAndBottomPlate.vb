' Checks the baseplate against shear and sizes its bottom plate for bolt tension and bearing
' compression. Each step builds a Units value: its label holds the formula text for the report,
' and its default value holds the number. Two ClsOutput_Collection objects, pre and post, are
' attached to the returned value so the report prints around the result. BottomPlate first applies
' any overrides to instance fields, then dispatches on BaseplateType. ShearResistance also records
' its unity ratio in WorstCases for the current load case.
Imports ZalsaDex.Units

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho


#Region "Methods"

    ''' <summary>
    ''' Shear
    ''' </summary>
    Private Function ShearResistance() As Units.Unity
        ' pre gathers the report lines printed before the result; Vb is added to it only when
        ' friction alone cannot carry the shear.
        Dim pre As New ClsOutput_Collection

        'Shear check, does not check 3 load cases
        If BasisBoltDesign = "Brownell & Young" Then Return Nothing
        ' Reached only for bolt designs other than Brownell & Young, which return Nothing, so
        ' callers must accept a null Unity. Vb is the basic bolt shear strength from
        ' Bolt.Shear_Strength, given the bolt tension Pbolt and thickness Tb.
        Dim Vb As Units.Force = Bolt.Shear_Strength(BasisBoltDesign, IsSeismicLoad, ASD, SupportType, Pbolt.Pounds, Tb.Inches, Html.Subscript("V", "b"))
        ' Vb is scaled by StressFactor, so a 10,000 lb Vb with a factor of 1.33 gives 13,300 lb;
        ' this scaled value, not Vb, is the divisor for Nbs.
        Dim Vbolt As New Units.Force(Me, Html.Subscript("V", "b1"), $"Bolt Shear Strength Including Stress Factor: {Vb}•{StressFactor}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Force.From.Pounds(Vb.Pounds * StressFactor), .SetDefaultKipKN = True}
        ' Pretension counts only when steel sleeves are used or the support is not a concrete
        ' foundation, and is 0 otherwise. Example: 50% of a 1.0 in² root area at 60,000 psi on 8
        ' bolts gives 240,000 lb.
        Dim Vpt As New Units.Force(Me, Html.Subscript("V", "pt"), $"Total Pretension acting on Baseplate: ({AnchorBoltPretension.Percentage}/100)•{Aroot}•{FboltUlt}•{Nbolt}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Force.From.Pounds(If(AnchorBoltPretension.BoltSteelSleeves Or SupportType <> "Concrete Foundation", AnchorBoltPretension.Percentage / 100 * Aroot.SquareInches * FboltUlt.PSI * Nbolt.All, 0))}
        ' Friction acts on the sum of the baseplate load and the total pretension. Example:
        ' (20,000 + 240,000) lb at a coefficient of 0.30 gives 78,000 lb.
        Dim Zfric As New Units.Force(Me, Html.Subscript("V", "f"), $"Shear Resistance Offered by Friction: ({Vbp}+{Vpt})•{Friction}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Force.From.Pounds((Vbp.Pounds + Vpt.Pounds) * Friction.Places2), .SetDefaultKipKN = True}
        ' Gives the shear left after friction, divided by one bolt's factored strength; it goes
        ' negative when friction exceeds Sbp, which the next check resets.
        Dim Nbs As New Units.Dimensionless(Me, Html.Subscript("N", "bs"), $"Number of Bolts needed to Resist Shear: ({Sbp}-{Zfric})/{Vb}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Dimensionless.From.Places2((Sbp.Pounds - Zfric.Pounds) / Vbolt.Pounds)}

        ' When friction meets or exceeds the shear, Nbs is forced to 0, which drives the unity
        ' ratio to 0; otherwise Vb and a blank line open the report.
        If Zfric >= Sbp.Pounds Then
            Nbs.Description = $"Since {Zfric}≥{Sbp} -> Friction entirely resists shear"
            Nbs.Places2.Value = 0
        Else
            pre.Add({Vb, PublicConst.Blank()})
        End If

        ' Half the total bolt count, so 8 bolts give 4; the unity ratio measures the bolts needed
        ' against this half, because not all bolts may engage at once.
        Dim NboltHalf As New Units.Dimensionless(Me, Html.SubscriptDouble("N", "b", "max"), $"Max Num of Bolts Desired to Resist Shear: 0.5•{Nbs}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Dimensionless.From.Places2(Nbolt.All / 2)}
        ' Dividing by 1000 and by the bolt count gives kips per bolt, so 240,000 lb on 8 bolts
        ' reports 30 kips.
        Dim PtBolt As New Units.Force(Me, Html.Subscript("PT", "bolt"), $"Pretension Load in Each Bolt: {Aroot}•{FboltUlt}•PT", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Force.From.Kips(Vpt / (1000 * Nbolt.All))}
        Dim PtBoltPercent As New Units.Dimensionless(Me, $"PT", $"Pretension of Bolt as % of Ultimate Tensile", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Dimensionless.From.Places3(AnchorBoltPretension.Percentage)}

        pre.AddLine("Shear Resistance:", Nothing, Nothing, 12, General.HTMLFontStyle.Bold)
        pre.Add({Sbp, Zfric, Friction})

        ' Pretension details are listed only for concrete foundations with sleeves and a positive
        ' percentage, or for steel beam and rigid steel bases. Other support types show no
        ' pretension lines, although Vpt still enters the friction term whenever the support is
        ' not a concrete foundation.
        If SupportType = "Concrete Foundation" And AnchorBoltPretension.BoltSteelSleeves AndAlso AnchorBoltPretension.Percentage > 0 Then
            pre.Add(Aroot)
            ' The sleeve flag is printed as Yes or No in the English unit column.
            pre.Add("Sleeve", "Are Steel Sleeves being Embedded in Concrete", ValretroFunctions.Boolean_To_YesNo(AnchorBoltPretension.BoltSteelSleeves), "ENGLISH", PublicUnits.Unit.String)
            pre.Add({PtBoltPercent, PtBolt, Vpt})
        ElseIf SupportType = "Steel Beams" Or SupportType = "Rigid Steel Base" Then
            pre.Add({Aroot, PtBoltPercent, PtBolt, Vpt})
        Else 'Steel Stub Beam
            'Pretension does not exist
        End If

        pre.Add(Vbolt)
        ' A bolt strength under 0.01 lb is treated as zero, and a goldenrod note explains it comes
        ' from high tension leaving no spare bolt capacity.
        If Vbolt.Pounds.IsZero(0.01) Then pre.AddLine($"{Vbolt} is 0 because tension is high and there is no excess bolt capacity to resist the shear", System.Windows.Media.Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        pre.Add({Nbs, NboltHalf})

        Dim post As New ClsOutput_Collection

        ' Example: 2.5 bolts needed against 4 allowed gives 0.625; a result of 1 or less means
        ' bolt shear capacity is adequate.
        Dim ur As New Units.Unity(Me, Html.Subscript("UR", "shear"), $"Unity Ratio:  {Nbs}/{NboltHalf}", Nothing, PublicConst.Sign.Signed, "ShearResistance") With {.SetDefaultValue = Unity.From.Places3(Nbs / NboltHalf)}

        ' Registers the ratio under "Shear" with a limit of 1, tagged with the load number, the
        ' hot, corroded and direction settings, and the load description, so the governing case
        ' can be picked across all load cases.
        WorstCases.AddRatio("Shear", ur.Value, 1, LoadNum, Config.IsHot, Config.Corroded, Config.Direction, 0, False, LoadDesc, Nothing, Nothing)

        ' The sliding and partial-engagement caution appears only when bolts are actually needed
        ' to resist shear.
        If Nbs > 0 Then
            post.AddBlank()
            post.AddLine($"The friction does not resist 100% of the shear load.  Since the baseplate bolt holes are over-sized this means that the stack could slide before bolts are engaged, and all bolts may not engage simultaneously.  In order to be conservative the bolts have been checked to determine if more than 1/2 of the anchor bolts are needed in order to resist the shear.  If above Ratio is ≤ 1 then the bolt shear capacity is adequate.", System.Windows.Media.Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If

        ' The report sections travel with the returned value; callers print them from OutputPre
        ' and OutputPost.
        ur.OutputPre = pre
        ur.OutputPost = post
        Return ur

    End Function

    ''' <summary>
    ''' Overrides are written to the instance fields FcMax, Pbolt and _Fbw, so they persist for
    ''' later calls and are not restored. Arguments left as Nothing keep the current values.
    ''' </summary>
    Public Function BottomPlate(Optional Override_FcMax As Units.Stress = Nothing, Optional Override_Pbolt As Units.Force = Nothing, Optional Override_Fbw As Units.Stress = Nothing) As Units.Length

        If Override_FcMax IsNot Nothing Then FcMax = Override_FcMax
        If Override_Pbolt IsNot Nothing Then Pbolt = Override_Pbolt
        If Override_Fbw IsNot Nothing Then _Fbw = Override_Fbw

        ' Exact string match on the baseplate type; any other type returns Nothing, with no output
        ' attached.
        Select Case BaseplateType
            Case "Single Baseplate"
                Return BottomPlate_Single()
            Case "Single Baseplate with Gussets"
                Return BottomPlate_SingleGus()
            Case "Chair Continuous Plate", "Chair Segmented Plate"
                Return BottomPlate_Chair()
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' The plate is treated as a cantilever from the shell out to the bolt circle. The required
    ''' thickness is the larger of the tension and compression thicknesses, each plus the corrosion
    ''' allowance Caplt.
    ''' </summary>
    Private Function BottomPlate_Single() As Units.Length
        Dim pre As New ClsOutput_Collection
        Dim post As New ClsOutput_Collection

        ' Example: a 60 in bolt circle on a 54 in stack gives a = 3 in.
        Dim a As New Units.Length(Me, "a", $"Radial Dist to Bolts: ({Dbc}-{Dstk})/2", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches((Dbc.Inches - Dstk.Inches) / 2)}
        ' Shell circumference shared per bolt: π•54/8 ≈ 21.2 in for 54 in and 8 bolts.
        Dim b As New Units.Length(Me, "b", $"Effective width:  {Dstk}•π/{Nbolt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches((Math.PI * Dstk.Inches) / Nbolt.All)} 'Baseplate width: diameter at be of shell


        ' ASD divides the yield stress by 1.67, while LRFD multiplies it by 0.9. Example (ASD):
        ' 4•20,000•3/(21.2•21,557) ≈ 0.525, whose square root is ≈ 0.725 in before Caplt.
        Dim tbSmin As Double = If(ASD,
                (4 * Pbolt.Pounds * a / (b * Fyh.PSI / 1.67)) ^ 0.5 + Caplt.Inches,
                (4 * Pbolt.Pounds * a / (b * Fyh.PSI * 0.9)) ^ 0.5 + Caplt.Inches)
        ' Projection of the plate beyond the shell that carries bearing pressure, e.g. (62 − 54)/2
        ' = 4 in.
        Dim ForceArea_Width As New Units.Length(Me, "L", $"Radial Width: 0.5•({OD}-{Dstk})", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches((OD.Inches - Dstk.Inches) / 2)}
        ' Example: L = 4 in, FcMax = 500 psi and Fbw = 20,000 psi give 4•√0.075 ≈ 1.10 in before
        ' Caplt.
        Dim tbSc As New Units.Length(Me, tbcS, $"{Html.Superscript($"Req'd Thickness for Compression: {ForceArea_Width}•(3•{FcMax}/{Fbw})", 0.5)}+{Caplt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches(ForceArea_Width * (3 * FcMax.PSI / Fbw.PSI) ^ 0.5 + Caplt.Inches)}
        Dim tbSmax As New Units.Length(Me, tbS, $"Required Baseplate Thickness: Max({tbtS}, {tbcS})", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches(Math.Max(tbSmin, tbSc.Inches))}

        With pre
            .AddLine("Bottom Plate:", Nothing, , 12, General.HTMLFontStyle.Bold)

            .AddLine("Check bottom plate for tension using AISC 15th Edition Eqn F11-1", Nothing, , 12, General.HTMLFontStyle.Italic)
            .Add(a)
            .Add(b)

            ' The tension line is rebuilt here only for the report, with ASD or LRFD formula text
            ' matching the branch used for tbSmin.
            If ASD Then
                .Add(New Units.Length(Me, tbtS, $"{Html.Superscript($"Req'd Thickness for Tension (ASD): (4•{Pbolt}/(b•{Fyh}/1.67))", 0.5)}+{Caplt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches(tbSmin)})
            Else
                .Add(New Units.Length(Me, tbtS, $"{Html.Superscript($"Req'd Thickness for Tension (LRFD): (4•{Pbolt}/(b•{Fyh}•0.9))", 0.5)}+{Caplt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_Single") With {.SetDefaultValue = Length.From.Inches(tbSmin)})
            End If

            .AddLine("Check bottom plate for compression per B&Y Eqn 10.32a", Nothing, , 12, General.HTMLFontStyle.Italic)
            .Add(ForceArea_Width)
            .Add(tbSc)
        End With

        With post
            ' Required over actual thickness; for example, 1.10/1.25 = 0.880.
            .Add(Html.Subscript("UR", "bot"), $"Unity Ratio: {tbS}/{Tb}", tbSmax / Tb.Inches, "ENGLISH", PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With


        tbSmax.OutputPre = pre
        tbSmax.OutputPost = post
        Return tbSmax

    End Function

    ''' <summary>
    ''' Compression uses table coefficients Cc1 and Cc2 on the b by l panel. Tension treats the
    ''' panel around each bolt as a plate with gamma coefficients. The larger resulting thickness
    ''' governs.
    ''' </summary>
    Private Function BottomPlate_SingleGus() As Units.Length
        Dim pre As New ClsOutput_Collection
        Dim post As New ClsOutput_Collection


        Dim b As Units.Length
        Dim b1, B2 As New Units.Length
        ' With one gusset, b is the bolt-circle arc per bolt. Otherwise b1 (spacing at the bolts)
        ' and b2 (clear arc outside the gussets) are compared, and the larger governs; b1 and B2
        ' are printed only in this case.
        If NumGusset = 1 Then
            b = New Units.Length(Me, "b", $"Effective width:  {Dbc}•π/{Nbolt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(Math.PI * Dbc.Inches / Nbolt.All)}  'Baseplate width: diameter at be of shell
        Else
            b1 = New Units.Length(Me, Html.Subscript("b", "1"), $"Gusset Spacing @ Bolts: {Wg}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(Wg.Inches)}
            ' Example: Dbc = 60 in, 8 bolts, Wg = 4 in and Tg = 0.5 in give (188.5 − 40)/8 ≈ 18.56
            ' in.
            B2 = New Units.Length(Me, Html.Subscript("b", "2"), $"Gusset Spacing outside of Bolts: (π•{Dbc}-{Nbolt}•({Wg}+2•{Tg}))/{Nbolt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((Math.PI * Dbc.Inches - Nbolt.All * (Wg.Inches + 2 * Tg.Inches)) / Nbolt.All)}
            b = New Units.Length(Me, "b", $"Max({b1}, {B2})", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(If(b1.Inches > B2.Inches, b1.Inches, B2.Inches))}
        End If


        Dim l As New Units.Length(Me, "L", $"Radial Width: 0.5•({OD}-{Dstk})", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((OD.Inches - Dstk.Inches) / 2)}
        ' Stored to four places, but CC1val and CC2val receive it rounded to three.
        Dim lb_ratio As New Units.Dimensionless(Me, "l/b", $"Ratio Used in Table 10.3: {l}/{b}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places4(l.Inches / b.Inches)}

        Dim cc1 As New Units.Dimensionless(Me, Html.SubscriptDouble("C", "c", "1"), "Value from Table 10.2", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places4(CC1val(lb_ratio.Places3))}
        Dim cc2 As New Units.Dimensionless(Me, Html.SubscriptDouble("C", "c", "2"), "Value from Table 10.2", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places4(CC2val(lb_ratio.Places3))}
        ' Absolute values keep the moment positive whatever the sign of the table coefficient; the
        ' result is per unit width, in pound-inch per inch.
        Dim Mb_x As New Units.Moment(Me, Html.Subscript("M", "x"), $"{Html.Superscript($"{cc1}•{FcMax}•{b}", "2")}[Units Force•Length/Length]", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.Abs(cc1.Places4 * FcMax.PSI * b.Inches ^ 2)), .SetDefaultKipFt_KNm = True} 'Kip-inch/in) Ref: AISC 15th Edition Table 10:2
        Dim Mb_y As New Units.Moment(Me, Html.Subscript("M", "y"), $"{Html.Superscript($"{cc2}•{FcMax}•{l}", "2")}[Units Force•Length/Length]", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.Abs(cc2.Places4 * FcMax.PSI * l.Inches ^ 2)), .SetDefaultKipFt_KNm = True} ' '(Kip-inch/in) Ref: AISC Table 10:2
        Dim Moment_compr As New Units.Moment(Me, Html.Subscript("M", "max"), $"Maximum of {Mb_x} or {Mb_y} [Units Force•Length/Length]", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.Max(Math.Abs(Mb_x.PoundInch), Math.Abs(Mb_y.PoundInch))), .SetDefaultKipFt_KNm = True}

        ' Example: a 2,000 lb•in/in moment at Fbw = 20,000 psi needs √0.6 ≈ 0.775 in before Caplt.
        Dim tbScmp As New Units.Length(Me, tbcS, $"{Html.Superscript($"Req'd Thickness (6•{Moment_compr}/{Fbs()})", ".5")}+{Caplt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((6 * Moment_compr.PoundInch / Fbw.PSI) ^ 0.5 + Caplt.Inches)} 'Mb_xy already inluded Cc 1 and 2.

        Dim tPlatY As Units.Length = Bx(Html.Subscript("b", "t")) ' tPlatY CANNOT be greater than 12x tbc and 1/2 can be greater than 6x tbc
        Dim tPlatX As New Units.Length(Me, Html.Subscript("L", "t"), $"Radial distance:  ({OD}-{Dbc})/2", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((OD.Inches.Value - Dstk.Inches) / 2)}

        Dim GammaL As Units.Dimensionless
        Dim L_y As Units.Length
        Dim a_t As Units.Length
        ' The ratio is kept at 1 or more for the Table 10.6 lookup. When tPlatY is the shorter
        ' side the axes swap: a_t becomes half the gusset spacing, and the two labels below swap
        ' the same way.
        If (tPlatY.Inches / tPlatX.Inches) < 1 Then
            GammaL = New Units.Dimensionless(Me, Html.Subscript("b", "l"), $"{tPlatX}/{tPlatY}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places3(tPlatX.Inches / tPlatY.Inches)}
            L_y = New Units.Length(Me, Html.Subscript("l", "y"), $"Distance in y direction: {tPlatY}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(tPlatY.Inches)}
            a_t = New Units.Length(Me, Html.Subscript("a", "t"), $"({Wg}/2)", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(Wg.Inches / 2)}
        Else
            GammaL = New Units.Dimensionless(Me, Html.Subscript("b", "l"), $"{tPlatY}/{tPlatX}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places3(tPlatY.Inches / tPlatX.Inches)}
            L_y = New Units.Length(Me, Html.Subscript("l", "y"), $"Distance in x direction: {tPlatX}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(tPlatX.Inches)}
            a_t = New Units.Length(Me, Html.Subscript("a", "t"), $"({Dbc}-{Dstk})/2", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((Dbc.Inches - Dstk.Inches) / 2)}
        End If
        ' Same test as the swap above, so the long and short moment labels follow the rotated
        ' axes.
        Dim GammaBaseLabel As String = If(tPlatY.Inches / tPlatX < 1, Html.Subscript("M", "y"), Html.Subscript("M", "x"))
        Dim GammaBaseCalc As String = If(tPlatY.Inches / tPlatX < 1, Html.Subscript("M", "x"), Html.Subscript("M", "y"))

        ' Gama1 and Gama2 are looked up with the ratio rounded to three places; since the ratio is
        ' kept at 1 or more, lookups start at 1.
        Dim GamaOneA As New Units.Dimensionless(Me, Html.Subscript("γ", "1"), $"Gamma 1 Value from Table 10.6", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places3(Gama1(GammaL.Places3))}
        Dim GamaTwoA As New Units.Dimensionless(Me, Html.Subscript("γ", "2"), $"Gamma 2 Value from Table 10.6", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places3(Gama2(GammaL.Places3))}

        ' e is taken from NutFlatDimension(0).
        Dim eBase As New Units.Length(Me, "e", $"1/2 Distance across flats of Bolting Nut", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(NutFlatDimension(0))}
        ' Example: a 20,000 lb bolt load gives 20,000/(4π) ≈ 1,591.5 lb.
        Dim Term_0 As New Units.Force(Me, Html.Subscript("Term", "0"), $"{Pbolt}/(4•π)", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Force.From.Pounds(Pbolt.Pounds / (4 * Math.PI))}
        ' This term later feeds Math.Log, the natural logarithm, so it must be positive; zero
        ' gives negative infinity and a negative value gives NaN.
        Dim Term_1 As New Units.Dimensionless(Me, Html.Subscript("Term", "1"), $"[2•{L_y}•Sin(π•{a_t}/{L_y})]/(π•{eBase})", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Dimensionless.From.Places4((2 * L_y.Inches * Math.Sin(Math.PI * a_t.Inches / L_y.Inches)) / (Math.PI * eBase.Inches))}

        ' The moment is computed in pound-inch and divided by 12 for From.PoundFoot. U enters
        ' rounded to one place.
        Dim Mbase_long As New Units.Moment(Me, GammaBaseLabel, $"{Term_0.Description}•([(1+{U.Parameter})•Log({Term_1})+1]-[1-{U.Parameter}-{GamaTwoA}]) [Eqn 10.39]", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Units.Moment.From.PoundFoot(Math.Abs(Term_0 * ((1 + U.Places1) * Math.Log(Term_1) + 1) - (1 - U.Places1 - GamaTwoA) * Term_0) / 12), .SetDefaultMetric = "KiloNewtonMeter"}
        Dim Mbase_short As New Units.Moment(Me, GammaBaseCalc, $"{Term_0.Description}•((1+{U.Parameter})•Log({Term_1})+1)-({GamaOneA}•{Term_0.Description}) [Eqn 10.38]", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Units.Moment.From.PoundFoot(Math.Abs(Term_0 * ((1 + U.Places1) * Math.Log(Term_1) + 1) - GamaOneA * Term_0) / 12), .SetDefaultMetric = "KiloNewtonMeter"}

        ' The governing tension moment is the larger of the two, read back in pound-inch to match
        ' the thickness formula.
        Dim Moment_tens = Math.Max(Mbase_short.PoundInch, Mbase_long.PoundInch)


        ' Same √(6M/Fbw) + Caplt form as compression, but with the tension moment, so the two
        ' thicknesses compare directly.
        Dim tbStens As New Units.Length(Me, tbtS, $"{Html.Superscript($"Req'd Thickness for Tension: (6•{Moment_compr}/{Fbs()})", 0.5)}+{Caplt}", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches((6 * Moment_tens / Fbw.PSI) ^ 0.5 + Caplt.Inches)}

        ' Whichever of the compression and tension checks needs more plate sets the required
        ' thickness used for the unity ratio.
        Dim tbSmax As New Units.Length(Me, tbS, $"Required Thickness: Max({tbcS}, {tbtS})", Nothing, PublicConst.Sign.Signed, "BottomPlate_SingleGus") With {.SetDefaultValue = Length.From.Inches(Math.Max(tbScmp.Inches, tbStens.Inches))}

        With pre
            .AddLine("Bottom Plate:", Nothing, , 12, General.HTMLFontStyle.Bold)

            .AddLine("Check Compression per 'Process Equipment Design' by Brownell & Young", Nothing, , 12)
            If NumGusset = 1 Then
                .Add(b)
            Else
                .Add({b1, B2, b})
            End If

            .Add({l, lb_ratio, cc1, cc2, Mb_x, Mb_y, Moment_compr, tbScmp})
            .AddBlank()

            .AddLine("Check Tension Treating as a Compression Plate per 'Process Equipment Design' by Brownell & Young", Nothing, , 12)
            .Add({tPlatY, tPlatX})
            ' The note is printed only when the axes were swapped, matching the branch that set
            ' GammaL, L_y and a_t.
            If (tPlatY.Inches / tPlatX.Inches) < 1 Then .AddLine($"Since {tPlatY}/{tPlatX} < 1, invert {tPlatY}/{tPlatX} and rotate axes by 90 Deg", Nothing, , 12)
            .Add({GammaL, L_y})
            .Add({a_t, GamaOneA, GamaTwoA, eBase, Term_1, Mbase_long, Mbase_short, tbStens})
            .AddBlank()
        End With

        With post
            ' Required over actual plate thickness, shown to three places; the ratio exceeds 1
            ' when the plate is too thin.
            .Add(Html.Subscript("UR", "bot"), $"Unity Ratio:  {tbS}/{Tb}", tbSmax / Tb.Inches, PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With

        tbSmax.OutputPre = pre
        tbSmax.OutputPost = post
        Return tbSmax
    End Function

#End Region

End Class
