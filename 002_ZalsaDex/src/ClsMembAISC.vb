Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
<Serializable>
Public Class ClsMembAISC
    Inherits Stiffener
    ''' <summary>
    ''' These are the required loads, in the sign convention H1 relies on: Pr positive is
    ''' compression, and the interaction check runs only when Pr is zero or positive. Mrs and Mrw
    ''' are the strong-axis and weak-axis moments, and SetActualLoads writes all three.
    ''' </summary>
    Public Property Pr As Force
    Public Property Mrs As Moment
    Public Property Mrw As Moment
    ''' <summary>
    ''' K and L feed only the computed Lc (K times L in inches). Only the second and third
    ''' constructors assign them.
    ''' </summary>
    Private Property K As Dimensionless
    Private Property L As Length
    ''' <summary>
    ''' The unbraced length is used by every lateral-torsional and flat-bar slenderness check (F2,
    ''' F4, F5, F9, F10, F11). Only the third constructor assigns it.
    ''' </summary>
    Private Property Lb As Length
    ''' <summary>
    ''' Safety factors Ω divide the nominal strength (ASD) and resistance factors φ multiply it
    ''' (LRFD). The constructors default them to 1.67 and 0.9, so a 100 kip nominal strength becomes
    ''' 59.9 kips under ASD or 90 kips under LRFD.
    ''' </summary>
    Private Property OmegaC As Dimensionless
    Private Property OmegaB As Dimensionless
    Private Property PhiB As Dimensionless
    Private Property PhiC As Dimensionless

    ''' <summary>
    ''' Copies every writable public property declared on Stiffener from CopyStiffener onto this
    ''' object by reflection. Properties declared only on ClsMembAISC fall outside
    ''' GetType(Stiffener), so they keep the values the constructor has just built.
    ''' DisableValidation is raised around the loop so that each setter accepts values that may not
    ''' yet match properties still to be copied.
    ''' </summary>
    Private Sub StiffenerUpdate(CopyStiffener As Stiffener)
        DisableValidation = True
        For Each p As Reflection.PropertyInfo In GetType(Stiffener).GetProperties
            If p.CanWrite Then p.SetValue(Me, p.GetValue(CopyStiffener))
        Next
        DisableValidation = False
    End Sub


    ''' <summary>
    ''' Builds a member from yield stress and modulus only: geometry stays as the base class creates
    ''' it, and K, L and Lb are not assigned. All three constructors repeat the same parameter
    ''' set-up, so a change to any parameter definition has to be made in all three.
    ''' </summary>
    Public Sub New(_FyPsi As Double, _EPsi As Double)
        K = New Dimensionless(Me, "K", "Effective Length Factor", Nothing, Sign.Signed, "K")
        L = New Length(Me, "L", "Length of Member", Nothing, Sign.Signed, "L")
        Lb = New Length(Me, Html.Subscript("L", "b"), "Unbraced Length", Nothing, Sign.Signed, "Lb")
        OmegaC = New Dimensionless(Me, Html.Subscript("Ω", "c"), $"ASD Compression Safety Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "OmegaC") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        OmegaB = New Dimensionless(Me, Html.Subscript("Ω", "b"), $"ASD Flexure Safety Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "OmegaB") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        PhiB = New Dimensionless(Me, Html.Subscript("φ", "b"), $"LRFD Flexure Resistance Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "PhiB") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        PhiC = New Dimensionless(Me, Html.Subscript("φ", "c"), $"LRFD Compression Resistance Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "PhiC") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        ' The λ parameters start with empty descriptions. The classification methods overwrite
        ' both value and description each time they run.
        FLambda = New Dimensionless(Me, Html.Subscript("λ", "f"), "", Nothing, Sign.Signed, "FLambda")
        FLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rf"), "", Nothing, Sign.Signed, "FLambdaR")
        FLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pf"), "", Nothing, Sign.Signed, "FLambdaP")
        WLambda = New Dimensionless(Me, Html.Subscript("λ", "w"), "", Nothing, Sign.Signed, "WLambda")
        WLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rw"), "", Nothing, Sign.Signed, "WLambdaR")
        WLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pw"), "", Nothing, Sign.Signed, "WLambdaP")
        ' Lc is not stored. Its BaseOverrideGet recomputes K times L in inches whenever it is
        ' read, so later changes to K or L flow through. Example: K = 0.8 and L = 150 in give Lc =
        ' 120 in.
        _Lc = New Length(Me, Html.Subscript("L", "c"), $"Effective Length of Member: {K}•{L}", Nothing, Sign.Signed, "Lc") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.K.Value * x.L.Inches}
        ' Slenderness is also computed on read, from the current Lc and Rmin. Example: Lc = 120 in
        ' and Rmin = 2 in give a slenderness of 60.
        _Slenderness = New Dimensionless(Me, "λ", $"Slenderness Ratio: {Lc}/{Rmin}", Nothing, Sign.Signed, "Slenderness") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Lc.Inches / x.Rmin.Inches}
        ' This limit is the boundary between the inelastic and elastic column formulas in E3_Fcr.
        ' Example: E = 29,000,000 psi and Fy = 36,000 psi give 4.71 × √805.6 ≈ 133.7.
        _Limit = New Dimensionless(Me, Html.Subscript("λ", "limit"), $"{Slenderness} Limit: {$"4.71•{($"({E}/{Fy})").SquareRoot()}"}", Nothing, Sign.Signed, "Limit") With {.BaseOverrideGet = Function(x As ClsMembAISC) 4.71 * (x.E.PSI / x.Fy.PSI) ^ 0.5}
        ' This is the plastic moment that F2_LTB, F3_FLB and F9_FLB read through the Mp property.
        ' The expression multiplies Fy in psi by Zmax in cubic inches and divides by 12. For
        ' example, Fy = 50,000 psi and Zmax = 100 in³ give 416,667, which is 5,000,000 lb·in
        ' expressed in pound-feet.
        _Mp = New Moment(Me, Html.Subscript("M", "ps"), $"Plastic Moment: {Fy}•{Zmax} {Equation("F2-1")}", Nothing, Sign.Signed, "Mp") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Fy.PSI * Zmax.CubicInches / 12}
        ' These are cleared so that F6 and its helpers fall back to Sv and Zv until F6 is given
        ' other moduli.
        F6_S = Nothing
        F6_Z = Nothing
        ' The required loads start empty. SetActualLoads, called from H1, fills them in pounds and
        ' pound-inches.
        Pr = New Force(Me, Html.Subscript("P", "r"), "Req'd Axial Strength (+=Compression)", Nothing, Sign.Signed, "Pr")
        Mrs = New Moment(Me, Html.Subscript("M", "rs"), "Req'd Strong Flexural Strength", Nothing, Sign.Signed, "Mrs")
        Mrw = New Moment(Me, Html.Subscript("M", "rw"), "Req'd Weak Flexural Strength", Nothing, Sign.Signed, "Mrw")
        ' Fy and E are set last, after every parameter that refers to them has been created.
        Fy.PSI.Value = _FyPsi
        E.PSI.Value = _EPsi
    End Sub

    ''' <summary>
    ''' Copies geometry from an existing Stiffener, then takes Fy and E from the arguments rather
    ''' than from that stiffener, together with K and the column length. Lb is left unassigned.
    ''' </summary>
    Public Sub New(_Stiffener As Stiffener,
                   _FyPsi As Double, _EPsi As Double,
                   _K As Double, _LcolumnInches As Double)

        K = New Dimensionless(Me, "K", "Effective Length Factor", Nothing, Sign.Signed, "K")
        L = New Length(Me, "L", "Length of Member", Nothing, Sign.Signed, "L")
        Lb = New Length(Me, Html.Subscript("L", "b"), "Unbraced Length", Nothing, Sign.Signed, "Lb")
        OmegaC = New Dimensionless(Me, Html.Subscript("Ω", "c"), $"ASD Compression Safety Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "OmegaC") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        OmegaB = New Dimensionless(Me, Html.Subscript("Ω", "b"), $"ASD Flexure Safety Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "OmegaB") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        PhiB = New Dimensionless(Me, Html.Subscript("φ", "b"), $"LRFD Flexure Resistance Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "PhiB") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        PhiC = New Dimensionless(Me, Html.Subscript("φ", "c"), $"LRFD Compression Resistance Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "PhiC") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        FLambda = New Dimensionless(Me, Html.Subscript("λ", "f"), "", Nothing, Sign.Signed, "FLambda")
        FLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rf"), "", Nothing, Sign.Signed, "FLambdaR")
        FLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pf"), "", Nothing, Sign.Signed, "FLambdaP")
        WLambda = New Dimensionless(Me, Html.Subscript("λ", "w"), "", Nothing, Sign.Signed, "WLambda")
        WLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rw"), "", Nothing, Sign.Signed, "WLambdaR")
        WLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pw"), "", Nothing, Sign.Signed, "WLambdaP")
        _Lc = New Length(Me, Html.Subscript("L", "c"), $"Effective Length of Member: {K}•{L}", Nothing, Sign.Signed, "Lc") With {
            .BaseOverrideGet = Function(x As ClsMembAISC) x.K.Value * x.L.Inches
        }
        _Slenderness = New Dimensionless(Me, "λ", $"Slenderness Ratio: {Lc}/{Rmin}", Nothing, Sign.Signed, "Slenderness") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Lc.Inches / x.Rmin.Inches}
        _Limit = New Dimensionless(Me, Html.Subscript("λ", "limit"), $"{Slenderness} Limit: {$"4.71•{($"({E}/{Fy})").SquareRoot()}"}", Nothing, Sign.Signed, "Limit") With {.BaseOverrideGet = Function(x As ClsMembAISC) 4.71 * (x.E.PSI / x.Fy.PSI) ^ 0.5}
        _Mp = New Moment(Me, Html.Subscript("M", "ps"), $"Plastic Moment: {Fy}•{Zmax} {Equation("F2-1")}", Nothing, Sign.Signed, "Mp") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Fy.PSI * Zmax.CubicInches / 12}
        F6_S = Nothing
        F6_Z = Nothing
        Pr = New Force(Me, Html.Subscript("P", "r"), "Req'd Axial Strength (+=Compression)", Nothing, Sign.Signed, "Pr")
        Mrs = New Moment(Me, Html.Subscript("M", "rs"), "Req'd Strong Flexural Strength", Nothing, Sign.Signed, "Mrs")
        Mrw = New Moment(Me, Html.Subscript("M", "rw"), "Req'd Weak Flexural Strength", Nothing, Sign.Signed, "Mrw")

        ' The copy runs before Fy, E, K and L are written. Any yield or modulus values carried
        ' over from the stiffener are therefore replaced by the arguments, not the other way
        ' round.
        StiffenerUpdate(_Stiffener)
        Fy.PSI.Value = _FyPsi
        E.PSI.Value = _EPsi
        K.Value = _K
        L.Inches.Value = _LcolumnInches
    End Sub

    ''' <summary>
    ''' Works like the previous constructor but takes Fy and E from the stiffener's FyPsi and EPsi.
    ''' It also sets the unbraced length Lb, which the flexural checks need, and it is the only
    ''' constructor that does so.
    ''' </summary>
    Public Sub New(_Stiffener As Stiffener,
                   _K As Double, _LColumnInches As Double, _LUnbracedInches As Double)

        K = New Dimensionless(Me, "K", "Effective Length Factor", Nothing, Sign.Signed, "K")
        L = New Length(Me, "L", "Length of Member", Nothing, Sign.Signed, "L")
        Lb = New Length(Me, Html.Subscript("L", "b"), "Unbraced Length", Nothing, Sign.Signed, "Lb")
        OmegaC = New Dimensionless(Me, Html.Subscript("Ω", "c"), $"ASD Compression Safety Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "OmegaC") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        OmegaB = New Dimensionless(Me, Html.Subscript("Ω", "b"), $"ASD Flexure Safety Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "OmegaB") With {.SetDefaultValue = Dimensionless.From.All(1.67)}
        PhiB = New Dimensionless(Me, Html.Subscript("φ", "b"), $"LRFD Flexure Resistance Factor {Html.Subscript($"{Ref.Sec}F1")}", Nothing, Sign.Signed, "PhiB") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        PhiC = New Dimensionless(Me, Html.Subscript("φ", "c"), $"LRFD Compression Resistance Factor {Html.Subscript($"{Ref.Sec}E1")}", Nothing, Sign.Signed, "PhiC") With {.SetDefaultValue = Dimensionless.From.All(0.9)}
        FLambda = New Dimensionless(Me, Html.Subscript("λ", "f"), "", Nothing, Sign.Signed, "FLambda")
        FLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rf"), "", Nothing, Sign.Signed, "FLambdaR")
        FLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pf"), "", Nothing, Sign.Signed, "FLambdaP")
        WLambda = New Dimensionless(Me, Html.Subscript("λ", "w"), "", Nothing, Sign.Signed, "WLambda")
        WLambdaR = New Dimensionless(Me, Html.Subscript("λ", "rw"), "", Nothing, Sign.Signed, "WLambdaR")
        WLambdaP = New Dimensionless(Me, Html.Subscript("λ", "pw"), "", Nothing, Sign.Signed, "WLambdaP")
        _Lc = New Length(Me, Html.Subscript("L", "c"), $"Effective Length of Member: {K}•{L}", Nothing, Sign.Signed, "Lc") With {
            .BaseOverrideGet = Function(x As ClsMembAISC) x.K.Value * x.L.Inches
        }
        _Slenderness = New Dimensionless(Me, "λ", $"Slenderness Ratio: {Lc}/{Rmin}", Nothing, Sign.Signed, "Slenderness") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Lc.Inches / x.Rmin.Inches}
        _Limit = New Dimensionless(Me, Html.Subscript("λ", "limit"), $"{Slenderness} Limit: {$"4.71•{($"({E}/{Fy})").SquareRoot()}"}", Nothing, Sign.Signed, "Limit") With {.BaseOverrideGet = Function(x As ClsMembAISC) 4.71 * (x.E.PSI / x.Fy.PSI) ^ 0.5}
        _Mp = New Moment(Me, Html.Subscript("M", "ps"), $"Plastic Moment: {Fy}•{Zmax} {Equation("F2-1")}", Nothing, Sign.Signed, "Mp") With {.BaseOverrideGet = Function(x As ClsMembAISC) x.Fy.PSI * Zmax.CubicInches / 12}
        F6_S = Nothing
        F6_Z = Nothing
        Pr = New Force(Me, Html.Subscript("P", "r"), "Req'd Axial Strength (+=Compression)", Nothing, Sign.Signed, "Pr")
        Mrs = New Moment(Me, Html.Subscript("M", "rs"), "Req'd Strong Flexural Strength", Nothing, Sign.Signed, "Mrs")
        Mrw = New Moment(Me, Html.Subscript("M", "rw"), "Req'd Weak Flexural Strength", Nothing, Sign.Signed, "Mrw")

        StiffenerUpdate(_Stiffener)
        ' FyPsi and EPsi are read from the source stiffener after the copy, so Fy and E end up
        ' matching it whatever the copy did to them.
        Fy.PSI.Value = _Stiffener.FyPsi
        E.PSI.Value = _Stiffener.EPsi
        K.Value = _K
        L.Inches.Value = _LColumnInches
        Lb.Inches.Value = _LUnbracedInches
    End Sub
#Region "Flange Classification"
    ''' <summary>
    ''' These hold the flange (or angle leg) width-to-thickness ratio and its limits.
    ''' FlangeClassification writes them, and E7_be, F3_FLB, F4, F5, F6_FLB and F9_FLB read them
    ''' afterwards, so their values belong to whichever classification ran last.
    ''' </summary>
    Private Property FLambda As Dimensionless
    Private Property FLambdaR As Dimensionless
    Private Property FLambdaP As Dimensionless
    ''' <summary>
    ''' This is a label only: angles are reported as legs and other shapes as flanges.
    ''' </summary>
    Private Function Elem_Str() As String
        Return If(Shape = "ANGLE", "Leg", "Flange")
    End Function
    ''' <summary>
    ''' Returns Nothing for a single flat bar, which has no flange to classify, so callers must be
    ''' ready for a Nothing result. Otherwise IsFlexure selects the flexure (Table B4.1b) or
    ''' compression (Table B4.1a) rules. Every call also rewrites the FLambda values.
    ''' </summary>
    Private Function FlangeClassification(IsFlexure As Boolean) As Units.String
        If Shape.In("FLAT") AndAlso FlatQty.All = 1 Then
            Return Nothing
        Else
            Return If(IsFlexure, FlangeClassificationFlexure(), FlangeClassificationCompression())
        End If
    End Function
    ''' <summary>
    ''' Compares the flange ratio λ with λr = coefficient × √(E/Fy), giving NonSlender when λ ≤ λr
    ''' and Slender otherwise. I-beams and tees use half the flange width (Bf/2Tf), channels use the
    ''' whole width, angles use the leg D over T with coefficient 0.45, and paired flats use Br over
    ''' FlatThk; shapes other than angles use 0.56. Example: Bf = 8 in, Tf = 0.5 in, Fy = 50 ksi and
    ''' E = 29,000 ksi give λ = 8 and λr = 0.56 × 24.08 = 13.49, so the flange is NonSlender.
    ''' </summary>
    Private Function FlangeClassificationCompression() As Units.String
        Dim LimitSlenderWidth As Double
        Dim RatioOut As String, ResultOut As String
        Select Case Shape
            Case "IBEAM", "TEE", "CHANNEL"
                LimitSlenderWidth = 0.56
                FLambda.Places3.Value = If(Shape = "CHANNEL", Bf.Inches / Tf.Inches, Bf.Inches / (2 * Tf.Inches))
                FLambda.Description = $"Width-to-Thick Ratio: {If(Shape = "CHANNEL", $"{Bf}/{Tf}", $"{Bf}/2•{Tf}")}"
            Case "ANGLE"
                LimitSlenderWidth = 0.45
                FLambda.Places3.Value = D.Inches / T.Inches
                FLambda.Description = $"Width-to-Thick ratio: {D}/{T.Inches}"
            Case "FLAT"
                Select Case FlatQty.All
                    Case 2
                        LimitSlenderWidth = 0.56
                        FLambda.Places3.Value = Br.Inches / FlatThk.Inches
                        FLambda.Description = $"Width-to-Thick ratio: {Br}/{FlatThk}"
                    Case 1
                End Select
        End Select

        ' λr is written even when no case matched. In that case LimitSlenderWidth keeps its
        ' default of 0, and FLambda keeps the value from the previous call.
        FLambdaR.Places3.Value = LimitSlenderWidth * (E.PSI / Fy.PSI) ^ 0.5
        FLambdaR.Description = $"Compact Limit: {LimitSlenderWidth}•({E}/{Fy})"

        ' A NaN ratio makes the method return Nothing, so callers see no classification for that
        ' element.
        If Double.IsNaN(FLambda.Places3) Then Return Nothing

        ' Equality counts as NonSlender, so λ exactly equal to λr passes.
        RatioOut = If(FLambda.Value <= FLambdaR.Value, "≤", ">")
        ResultOut = If(FLambda.Value <= FLambdaR.Value, "NonSlender", "Slender")

        ' The returned Units.String carries the class word ("NonSlender" or "Slender") in Value,
        ' and E5 and E7_be test that exact text. Its description shows the comparison that was
        ' made.
        Dim OutString As New Units.String(Me, "FS", $"{Elem_Str()} Slenderness: Since {FLambda}{RatioOut}{FLambdaR}", Nothing, "FlangeClassificationCompression") With {.Value = ResultOut}
        ' OutputPre collects a heading plus the λr and λ entries so the caller can print the
        ' working.
        With OutString.OutputPre
            .AddLine($"{TitlePrefix} {Elem_Str()} Axial Compression Classification per Table B4.1a", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            .AddEntries2Col(FLambdaR, FLambda, OutString)
        End With
        Return OutString
    End Function

    ''' <summary>
    ''' Classifies as Compact when λ ≤ λp, Slender when λ &gt; λr, and Noncompact in between, where
    ''' λp and λr are each a coefficient times √(E/Fy). I-beams, tees, channels and paired flats use
    ''' 0.38 and 1.0 on the same ratios as the compression check; angles use 0.54 and 0.91 on D/T.
    ''' Example with Fy = 50 ksi and E = 29,000 ksi: λp = 9.15 and λr = 24.08, so λ = 8 is Compact,
    ''' 12 is Noncompact and 30 is Slender.
    ''' </summary>
    Private Function FlangeClassificationFlexure() As Units.String
        Dim Lambda_P As Double, Lambda_R As Double
        Select Case Shape
            Case "IBEAM", "TEE"
                Lambda_P = 0.38
                FLambda.Places3.Value = Bf.Inches / (2 * Tf.Inches)
                FLambda.Description = $"Width-to-Thick ratio: {Bf}/2{Tf}"
                Lambda_R = 1
            Case "CHANNEL"
                Lambda_P = 0.38
                FLambda.Places3.Value = Bf.Inches / Tf.Inches
                FLambda.Description = $"Width-to-Thick ratio: {Bf}/{Tf}"
                Lambda_R = 1
            Case "FLAT"
                Select Case FlatQty.All
                    Case 2
                        Lambda_P = 0.38
                        FLambda.Places3.Value = Br.Inches / FlatThk.Inches
                        FLambda.Description = $"Width-to-Thick ratio: {Br}/{FlatThk}"
                        Lambda_R = 1
                    Case 1
                End Select
            Case "ANGLE"
                Lambda_P = 0.54
                Lambda_R = 0.91
                FLambda.Places3.Value = D.Inches / T.Inches
                FLambda.Description = $"Width-to-Thick ratio: {D}/{T}"
        End Select
        ' Both limits are written before the NaN check, so they are refreshed even when no
        ' classification is returned. For a shape matched by no case, both coefficients are 0.
        FLambdaR.Places3.Value = Lambda_R * (E.PSI / Fy.PSI) ^ 0.5
        FLambdaR.Description = $"Compact Limit: {Lambda_R}•{($"({E}/{Fy})").SquareRoot()}"

        FLambdaP.Places3.Value = Lambda_P * (E.PSI / Fy.PSI) ^ 0.5
        FLambdaP.Description = $"Slender Limit: {Lambda_P}•{($"({E}/{Fy})").SquareRoot()}"

        If Double.IsNaN(FLambda.Places3) Then Return Nothing

        Dim OutString As Units.String
        ' The Compact test comes first, so λ equal to λp is Compact and λ equal to λr is
        ' Noncompact. Determine_Compressive_Section, Determine_Flexure_Section, F3_FLB, F4, F5,
        ' F6_FLB, F9_FLB and F10_LLB all branch on these exact Value strings.
        If FLambda.Places3 <= FLambdaP.Places3 Then
            OutString = New Units.String(Me, "FC", $"{Elem_Str()} Classification: {FLambda}≤{FLambdaP}", Nothing, "FlangeClassificationFlexure") With {.Value = "Compact"}
        ElseIf FLambda.Places3 > FLambdaR.Places3 Then
            OutString = New Units.String(Me, "FC", $"{Elem_Str()} Classification: {FLambda}>{FLambdaR}", Nothing, "FlangeClassificationFlexure") With {.Value = "Slender"}
        Else
            OutString = New Units.String(Me, "FC", $"{Elem_Str()} Classification: {FLambdaP}<{FLambda}<{FLambdaR}", Nothing, "FlangeClassificationFlexure") With {.Value = "Noncompact"}
        End If

        With OutString.OutputPre
            .AddLine($"{TitlePrefix} {Elem_Str()} Flexure Classification per Table B4.1b:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            .AddEntries2Col(FLambdaP, FLambda, FLambdaR, OutString)
        End With
        Return OutString
    End Function
#End Region
#Region "Web Classification"
    ''' <summary>
    ''' These hold the web width-to-thickness ratio and its limits. The web classification methods
    ''' write them; F4's plastification factors read WLambdaP and WLambdaR, and E7_be reads WLambda
    ''' and WLambdaR.
    ''' </summary>
    Private Property WLambda As Dimensionless
    Private Property WLambdaR As Dimensionless
    Private Property WLambdaP As Dimensionless
    ''' <summary>
    ''' Uses the same single-flat gate as FlangeClassification: a lone flat has no web, so Nothing
    ''' is returned.
    ''' </summary>
    Private Function WebClassification(IsFlexure As Boolean) As Units.String
        If Shape.In("FLAT") AndAlso FlatQty.All = 1 Then
            Return Nothing
        Else
            Return If(IsFlexure, WebClassificationFlexure(), WebClassificationCompression())
        End If
    End Function

    ''' <summary>
    ''' Computes the web ratio h/tw and compares it with λr = coefficient × √(E/Fy), giving
    ''' NonSlender at or below the limit. I-beams and channels take h = D − 2Tf with 1.49; tees take
    ''' the stem D − Tf with 0.75; paired flats take the clear spacing, with StackThk as thickness
    ''' and 1.49; angles take the longer leg over T with 0.45. Example: D = 12, Tf = 0.5, Tw = 0.3
    ''' in and Fy = 50 ksi give h/tw = 11/0.3 = 36.67 against 1.49 × 24.08 = 35.88, so the web is
    ''' Slender.
    ''' </summary>
    Private Function WebClassificationCompression() As Units.String
        ' These placeholders are used only when Shape matches no case. LimitSlenderWidth likewise
        ' starts at 1 for that path.
        Dim H As New Length(Me, "h", "", Nothing, Sign.Signed, "WebClassificationCompression")
        Dim Tw As New Length(Me, Html.Subscript("T", "w"), "", Nothing, Sign.Signed, "WebClassificationCompression")
        Dim UnSlendWLambda As Units.String = Nothing
        Dim LimitSlenderWidth As Double = 1

        Select Case Shape
            Case "IBEAM", "CHANNEL"
                H = New Length(Me, "h", "Height of Web", Nothing, Sign.Signed, "WebClassificationCompression") With {
                .SetDefaultValue = Length.From.Inches(D.Inches - 2 * Tf.Inches)
                }
                ' Me.Tw is the base member's web thickness. The local variable of the same name
                ' shadows it inside this method, which is why Me is written out.
                Tw = Me.Tw
                LimitSlenderWidth = 1.49
            Case "TEE"
                H = New Length(Me, "h", "Height of Stem", Nothing, Sign.Signed, "WebClassificationCompression") With {
                    .SetDefaultValue = Length.From.Inches(D.Inches - Tf.Inches)
                    }
                Tw = Me.Tw
                LimitSlenderWidth = 0.75
            Case "FLAT"
                Select Case FlatQty.All
                    Case 2
                        H = New Length(Me, "h", $"Web Height: {FlatSpacing}-{FlatThk}", Nothing, Sign.Signed, "WebClassificationCompression") With {
                            .SetDefaultValue = Length.From.Inches(FlatSpacing.Inches - FlatThk.Inches)
                            }
                        Tw = New Length(Me, Html.Subscript("T", "w"), "Web Thick: Stack Thick", Nothing, Sign.Signed, "WebClassificationCompression") With {
                            .SetDefaultValue = Length.From.Inches(StackThk)
                            }
                        LimitSlenderWidth = 1.49
                    Case 1
                End Select
            Case "ANGLE"
                H = New Length(Me, "h", $"Angle Leg Length: Max({Bf}, {D})", Nothing, Sign.Signed, "WebClassificationCompression") With {
                    .SetDefaultValue = Length.From.Inches(Math.Max(CDbl(Bf.Inches), CDbl(D.Inches)))
                    }
                Tw = New Length(Me, Html.Subscript("t", "w"), "Thickness of Angle", Nothing, Sign.Signed, "WebClassificationCompression") With {
                    .SetDefaultValue = Length.From.Inches(CDbl(T.Inches))
                    }
                LimitSlenderWidth = 0.45
        End Select

        ' Unlike the flange check, there is no NaN test here, so a result is always built and
        ' returned.
        WLambda.Places3.Value = H.Inches / Tw.Inches
        WLambda.Description = $"Width-to-Thick ratio: {H}/{Tw}"

        WLambdaR.Places3.Value = LimitSlenderWidth * (E.PSI / Fy.PSI) ^ 0.5
        WLambdaR.Description = $"Slender Ratio: {LimitSlenderWidth}•({E}/{Fy})".SquareRoot()

        ' Equality counts as NonSlender.
        If WLambda.Places3 <= WLambdaR.Places3 Then
            UnSlendWLambda = New Units.String(Me, "WC", $"Web Classification: {WLambda}≤{WLambdaR}", Nothing, "WebClassificationCompression") With {.Value = "NonSlender"}
        Else
            UnSlendWLambda = New Units.String(Me, "WC", $"Web Classification: {WLambda}>{WLambdaR}", Nothing, "WebClassificationCompression") With {.Value = "Slender"}
        End If
        With UnSlendWLambda.OutputPre
            .AddLine($"{TitlePrefix} Axial Compression Web Classification per Table B4.1a:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            .AddEntries2Col(WLambdaR, WLambda, UnSlendWLambda)
        End With

        Return UnSlendWLambda
    End Function
    ''' <summary>
    ''' Determines if the wall is Compact, Noncompact or Slender
    ''' </summary>
    Private Function WebClassificationFlexure() As Units.String
        ' Builds h and tw per shape as the compression check does, then applies Compact,
        ' Noncompact or Slender with λp and λr each a coefficient times √(E/Fy). The coefficients
        ' are 3.76 and 5.7 for I-beams, channels and paired flats, 0.84 and 1.52 for tee stems,
        ' and 0.54 and 0.91 for angles; both start at 1 for unmatched shapes. Example with Fy = 50
        ' ksi: λp = 90.55 and λr = 137.27, so a web ratio of 36.67 is Compact and 100 is
        ' Noncompact.
        Dim H As Length = New Length(Me, "h", "", Nothing, Sign.Signed, "WebClassificationFlexure")
        Dim Tw As Length = New Length(Me, Html.Subscript("T", "w"), "", Nothing, Sign.Signed, "WebClassificationFlexure")
        Dim Res As Units.String = Nothing
        Dim Lambda_R As Double = 1
        Dim Lambda_P As Double = 1
        Select Case Shape
            Case "IBEAM", "CHANNEL"
                H = New Length(Me, "h", "Height of Web", Nothing, Sign.Signed, "WebClassificationFlexure") With {
                    .SetDefaultValue = Length.From.Inches(D.Inches - 2 * Tf.Inches)
                    }
                Tw = Me.Tw
                Lambda_P = 3.76
                Lambda_R = 5.7
            Case "TEE"
                H = New Length(Me, "h", "Height of Stem", Nothing, Sign.Signed, "WebClassificationFlexure") With {
                    .SetDefaultValue = Length.From.Inches(D.Inches - Tf.Inches)
                    }
                Tw = Me.Tw
                Lambda_P = 0.84
                Lambda_R = 1.52
            Case "FLAT"
                Select Case FlatQty.All
                    Case 2
                        ' For paired flats, the values are written straight into the placeholder
                        ' locals rather than into new Length objects as in the other cases.
                        H.Inches.Value = FlatSpacing.Inches - FlatThk.Inches
                        H.Description = "Flat Bar Spacing - Flat Bar Thk"
                        Tw.Inches.Value = StackThk
                        Tw.Description = "Web Thickness: Stack Thickness"
                        Lambda_P = 3.76
                        Lambda_R = 5.7
                    Case 1
                    Case Else
                End Select
            Case "ANGLE"
                H = New Length(Me, "h", $"Angle Leg Length: Max({Bf}, {D})", Nothing, Sign.Signed, "WebClassificationFlexure") With {
                    .SetDefaultValue = Length.From.Inches(Math.Max(CDbl(Bf.Inches), CDbl(D.Inches)))
                    }
                Tw = New Length(Me, Html.Subscript("t", "w"), "Thickness of Angle", Nothing, Sign.Signed, "WebClassificationFlexure") With {
                    .SetDefaultValue = Length.From.Inches(CDbl(T.Inches))
                    }
                Lambda_P = 0.54
                Lambda_R = 0.91
        End Select

        WLambda.Places3.Value = H.Inches / Tw.Inches
        WLambda.Description = $"Width-to-Thick Ratio: {H}/{Tw}"

        WLambdaR.Places3.Value = Lambda_R * (E.PSI / Fy.PSI) ^ 0.5
        WLambdaR.Description = ($"Compact Limit: {Lambda_R}•({E}/{Fy})").SquareRoot()

        WLambdaP.Places3.Value = Lambda_P * (E.PSI / Fy.PSI) ^ 0.5
        WLambdaP.Description = ($"Slender Limit: {Lambda_P}•({E}/{Fy})").SquareRoot()

        ' λ equal to λp is Compact and λ equal to λr is Noncompact. Determine_Flexure_Section
        ' tests these exact strings.
        If WLambda.Places3 <= WLambdaP.Places3 Then
            Res = New Units.String(Me, "WC", $"Web Classification: {WLambda}<{WLambdaP}", Nothing, "WebClassificationFlexure") With {.Value = "Compact"}
        ElseIf WLambda.Places3 > WLambdaR.Places3 Then
            Res = New Units.String(Me, "WC", $"Web Classification: {WLambda}>{WLambdaR}", Nothing, "WebClassificationFlexure") With {.Value = "Slender"}
        Else
            Res = New Units.String(Me, "WC", $"Web Classification: {WLambdaP}<{WLambda}<{WLambdaR}", Nothing, "WebClassificationFlexure") With {.Value = "Noncompact"}
        End If
        With Res.OutputPre
            .AddLine($"{TitlePrefix} Flexure Web Classification per Table B4.1b:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            .AddEntries2Col(WLambdaP, WLambda, WLambdaR, Res)
        End With

        Return Res
    End Function
#End Region
    ''' <summary>
    ''' Formats an equation reference for descriptions. It has no effect on any computed value.
    ''' </summary>
    Private Function Equation(_Reference As String) As String
        Return Html.Subscript($"{Ref.Eqn}{_Reference}")
    End Function

    ''' <summary>
    ''' These read-only properties get their computed getters through the backing fields _Lc,
    ''' _Slenderness and _Limit, which the constructors assign.
    ''' </summary>
    Private ReadOnly Property Lc As Length
    Private ReadOnly Property Slenderness As Dimensionless
    Private ReadOnly Property Limit As Dimensionless

    ''' <summary>
    ''' Selects a compression section through Determine_Compressive_Section and obtains the nominal
    ''' strength RetForce from the matching E method. It then divides by Ωc for ASD or multiplies by
    ''' φc for LRFD. When the code is E4 or E6, or no code is returned, RetForce stays the empty
    ''' Force created here. Example: Pn = 100,000 lb gives 59,880 lb under ASD and 90,000 lb under
    ''' LRFD.
    ''' </summary>
    Public Function CompressiveStrength(ASD As Boolean) As Force

        Dim Pc As New Force(Me, Html.Subscript("P", "c"), "Comp Strength", Nothing, Sign.Signed, "CompressiveStrength") With {.TwoColumns = True, .SetDefaultKipKN = True}
        Dim UseSection As String = Determine_Compressive_Section()
        Dim RetForce As New Force With {.TwoColumns = True}
        Select Case UseSection
            Case "E3"
                RetForce = E3()
                RetForce.TwoColumns = True
                Pc.OutputPre.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 E3:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Case "E4"
            Case "E5"
                RetForce = E5()
                RetForce.TwoColumns = True
                Pc.OutputPre.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 E5:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Case "E6"
            Case "E7"
                RetForce = E7()
                RetForce.TwoColumns = True
                Pc.OutputPre.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 E7:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            ' Evaluates both E3 and E4, and the smaller governs: 200 kips from E3 and 180 kips
            ' from E4 give Pn = 180 kips. ChangeParameter relabels each result so the output can
            ' tell them apart.
            Case "E3 & E4"
                Dim PcE3 As Force = E3().ChangeParameter(Html.Subscript("P", "E3"))
                Dim PcE4 As Force = E4().ChangeParameter(Html.Subscript("P", "E4"))
                Pc.OutputPre.Add(PcE3, PcE4)
                Pc.OutputPre.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 E3 & E4:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Pc.OutputPre.AddLine("Based upon Flange Classification use the Lessor of Strength obtained from E3 & E4", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                RetForce = New Force(Me, Html.Subscript("P", "n"), $"Lessor of {PcE3} or {PcE4}", Nothing, Sign.Signed, "CompressiveStrength") With {.SetDefaultValue = Force.From.Pounds(Math.Min(CDbl(PcE3.Pounds), CDbl(PcE4.Pounds))), .SetDefaultKipKN = True, .TwoColumns = True}
        End Select

        ' ASD divides and LRFD multiplies. The factor used is added as an entry so that the output
        ' shows it.
        If ASD Then
            Pc.Pounds.Value = RetForce.Pounds.Value / OmegaC.Value
            Pc.Description &= $": {RetForce}/{OmegaC} (ASD)"
            Pc.EntriesPre.Add(OmegaC)
        Else
            Pc.Pounds.Value = RetForce.Pounds.Value * PhiC.Value
            Pc.Description &= $": {RetForce}•{PhiC} (LRFD)"
            Pc.EntriesPre.Add(PhiC)
        End If
        Pc.EntriesPre.AddRange(RetForce)
        ' When the entry count is even, one blank entry is appended, so the list always ends with
        ' an odd count.
        If Pc.EntriesPre.CountAll().IsEven Then Pc.EntriesPre.Add(PublicConst.Blank())

        Return Pc
    End Function
    ''' <summary>
    ''' Determines compression section per AISC 360 based on shape and flange classification
    ''' </summary>
    ''' <returns>AISC360 Section</returns>
    Private Function Determine_Compressive_Section() As String
        ' Routes I-beams and channels by the flange's flexure classification (Table B4.1b):
        ' Slender goes to E7, and anything else, including a Nothing result, goes to E3 & E4. Tees
        ' always take E3 & E4, angles E5 and flats E3. A CUSTOM shape is routed by CustomShape.
        ' Any other shape, or an exception, yields Nothing, which CompressiveStrength treats as no
        ' matching section. The call also refreshes the FLambda values.
        Try
            Dim UseSection As String = Nothing, LambdaCheck As String
            LambdaCheck = FlangeClassification(True)?.Value
            Select Case If(Shape = "CUSTOM", CustomShape, Shape)
                Case "IBEAM"
                    If LambdaCheck = "Slender" Then UseSection = "E7" Else UseSection = "E3 & E4"
                Case "CHANNEL"
                    If LambdaCheck = "Slender" Then UseSection = "E7" Else UseSection = "E3 & E4"
                Case "TEE"
                    UseSection = "E3 & E4"
                Case "ANGLE"
                    UseSection = "E5"
                Case "FLAT"
                    UseSection = "E3"
            End Select
            Return UseSection
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Nominal compressive strength of non-slender elements
    ''' </summary>
    Private Function E3() As Force
        ' Computes Pn = Fcr × A per E3-1. Example: Fcr = 29,800 psi and A = 10 in² give 298,000
        ' lb. The entries list the slenderness chain (Lc, Rmin, λ, the limit and Fcr) so that the
        ' output shows how Fcr was chosen.
        Try
            Dim OutputPre As New ClsOutput_Collection
            Dim OutputPost As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 Sec E3:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim Fcr As Stress = E3_Fcr()
            OutputPost.AddBlank()
            Dim RetForce = New Force(Me, Html.Subscript("P", "n"), $"Buckling Strength: {Fcr}•{A} {Equation("E3-1")}", Nothing, Sign.Signed, "E3") With {.SetDefaultValue = Force.From.Pounds(Fcr.PSI * A.SquareInches), .EntriesPre = New Entries From {Lc, Rmin, Slenderness, Limit, Fcr}, .TwoColumns = True, .OutputPre = OutputPre, .OutputPost = OutputPost, .SetDefaultKipKN = True}
            Return RetForce
        Catch ex As Exception
            Return New Force
        End Try
    End Function
    ''' <summary>
    ''' Computes Fe = π²E/λ² with λ = Lc/Rmin; the constant is π², as the description shows. When λ
    ''' is within Limit, Fcr = 0.658^(Fy/Fe) × Fy; above it, Fcr = 0.877 Fe. Example: E = 29,000,000
    ''' psi, λ = 60 and Fy = 36,000 psi give Fe ≈ 79,500 psi, Fy/Fe ≈ 0.453 and Fcr ≈ 0.827 × 36,000
    ''' ≈ 29,800 psi.
    ''' </summary>
    Private Function E3_Fcr() As Stress
        Try
            Dim Fe = New Stress(Me, Html.Subscript("F", "e"), $"Elastic Buckling: {"π".Squared}•{E}/{Slenderness.Squared} {Equation("E3-4")}", Nothing, Sign.Signed, "E3_Fcr") With {.SetDefaultValue = Stress.From.PSI(9.869604401089358 * E.PSI / Slenderness.Places3 ^ 2), .SetDefaultKsiMPa = True}
            Dim Fcr = New Stress(Me, Html.Subscript("F", "cr"), "", Nothing, Sign.Signed, "E3_Fcr")

            If Slenderness.Value.IsLessThanOrEqual(Limit.Value, 0.01) Then
                Dim RatioString As String = $"({Fy}/{Fe})"
                Fcr.Description = $"Critical: [{Html.Superscript("0.658", RatioString)}]•{Fy} {Equation("E3-2")}"
                Fcr.PSI.Value = 0.658 ^ (Fy.PSI / Fe.PSI) * Fy.PSI
            Else
                Fcr.Description = $"0.877•{Fe}"
                Fcr.PSI.Value = 0.877 * Fe.PSI
            End If
            Fcr.EntriesPre.Add(Fe)
            Return Fcr
        Catch ex As Exception
            Return New Stress
        End Try

    End Function
    ''' <summary>
    ''' Computes Pn = Fcr × A per E4-1, with Fcr from E4_Fcr. Unlike E3, only Fcr is listed as an
    ''' entry.
    ''' </summary>
    Private Function E4() As Force
        Try
            Dim OutputPre As New ClsOutput_Collection
            Dim OutputPost As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix} Nominal Compressive Strength per AISC 360 Sec E4:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim Fcr As Stress = E4_Fcr()
            OutputPost.AddBlank()
            Dim RetForce = New Force(Me, Html.Subscript("P", "n"), $"Buckling Strength: {Fcr}•{A} {Equation("E4-1")}", Nothing, Sign.Signed, "E4") With {.SetDefaultValue = Force.From.Pounds(Fcr.PSI * A.SquareInches), .EntriesPre = New Entries From {Fcr}, .OutputPre = OutputPre, .OutputPost = OutputPost, .TwoColumns = True, .SetDefaultKipKN = True}


            Return RetForce
        Catch ex As Exception
            Return New Force
        End Try

    End Function
    ''' <summary>
    ''' Finds the elastic buckling stress Fe for the shape, then applies the same inelastic/elastic
    ''' pair as E3: Fcr = 0.658^(Fy/Fe) × Fy while Fy/Fe ≤ 2.25, otherwise 0.877 Fe. Example: Fy =
    ''' 50 ksi and Fe = 30 ksi give Fy/Fe = 1.67 and Fcr ≈ 0.498 × 50 ≈ 24.9 ksi. For shapes other
    ''' than I-beams, channels and tees, Fe is not assigned here.
    ''' </summary>
    Private Function E4_Fcr() As Stress
        Try
            Dim Fe As New Stress(Me, Html.Subscript("F", "e"), "", Nothing, Sign.Signed, "E4_Fcr")
            Dim Fcr As Stress

            Select Case Shape
                Case "IBEAM"
                    ' For I-beams, Fe = (π²ECw/Lc² + GJ)/(Ix + Iy), the torsional case only.
                    Fe.Description = $"[{"π".Squared}•{E}•{Cw}/{Lc.Squared}+{G}•{J}]/({Ix}+{Iy}) {Equation("E4-2")}"
                    Fe.PSI.Value = (9.869604401089358 * E.PSI * Cw.Value / Lc.Inches ^ 2 + G.PSI * J.InchesToFourth) * (1 / (Ix.InchesToFourth + Iy.InchesToFourth))
                Case "CHANNEL", "TEE"
                    ' Channels use Rx and tees use Ry in the flexural part, Fex = π²E/(Lc/r)². Fez
                    ' is the torsional term divided by A·r0².
                    Dim Rbar As Length = If(Shape = "CHANNEL", Rx, Ry)
                    Dim FeX = New Stress(Me, Html.Subscript("F", "ex"), $"Flex-Tors Elas Buckling: {"π".Squared}•{E}/{($"({Lc}/{Rbar})").Squared} {Equation("E4-1")}", Nothing, Sign.Signed, "E4_Fcr") With {.SetDefaultValue = Stress.From.PSI(9.869604401089358 * E.PSI / (Lc.Inches / Rbar.Inches) ^ 2)}
                    Dim FeZ = New Stress(Me, Html.Subscript("F", "ez"), $"Flex-Tors Elas Buckling: {"π".Squared}•{E}•{Cw}/{Lc.Squared}+{G}*{J}*(1/({A}•{R0.Squared})", Nothing, Sign.Signed, "E4_Fcr") With {.SetDefaultValue = Stress.From.PSI((9.869604401089358 * E.PSI * Cw.Value / Lc.Inches ^ 2 + G.PSI * J.InchesToFourth) * (1 / (A.SquareInches * R0 ^ 2)))}

                    ' Both branches apply the same combination, Fe = (Fex + Fez)/(2H) × [1 − √(1 −
                    ' 4FexFezH/(Fex + Fez)²)], where H is the base member's property. This is the
                    ' smaller root of H·Fe² − (Fex + Fez)·Fe + Fex·Fez = 0, so for 0 < H ≤ 1 it
                    ' never exceeds the smaller of Fex and Fez.
                    If Shape = "CHANNEL" Then
                        Fe.PSI.Value = ((FeX.PSI + FeZ.PSI) / (2 * H.Value)) * ((1 - (1 - ((4 * FeX.PSI * FeZ.PSI * H.Value) / ((FeX.PSI + FeZ.PSI) ^ 2))) ^ 0.5))
                        Fe.Description = $"[({FeX}+{FeZ})/(2•{H})]•(1-((1-4•{FeX}•{FeZ}•{H}/{($"({FeX}+{FeZ})").Squared}){"".SquareRoot}"
                    Else
                        Fe.PSI.Value = ((FeX.PSI + FeZ.PSI) / (2 * H.Value)) * ((1 - (1 - ((4 * FeX.PSI * FeZ.PSI * H.Value) / ((FeX.PSI + FeZ.PSI) ^ 2))) ^ 0.5))
                        Fe.Description = $"[({FeX}+{FeZ})/(2•{H})]•(1-((1-4•{FeX}•{FeZ}•{H}/{($"({FeX}+{FeZ})").Squared}){"".SquareRoot}"
                    End If
            End Select
            Fcr = New Stress(Me, Html.Subscript("F", "cr"), "", Nothing, Sign.Signed, "E4_Fcr")
            If (Fy.PSI / Fe.PSI) <= 2.25 Then
                Fcr.Description = $"[{Html.Superscript("0.658", $"({Fy}/{Fe}")}]•{Fy} {Equation("E3-2")}"
                Fcr.PSI.Value = (0.658 ^ (Fy.PSI / Fe.PSI)) * Fy.PSI
            Else
                Fcr.Description = $"0.877•{Fe}"
                Fcr.PSI.Value = 0.877 * Fe.PSI
            End If
            Fcr.EntriesPre.Add(Fe)
            Return Fcr
        Catch ex As Exception
            Return New Stress
        End Try
    End Function
    ''' <summary>
    ''' Handles single-angle compression. The leg's compression classification picks flexural
    ''' buckling from E7 (Slender) or E3 (otherwise). Flexural-torsional buckling then uses E4 only
    ''' when b/t, with b the longer leg, exceeds 0.71√(E/Fy). Nonzero results are collected and the
    ''' smallest becomes Pn. Example: b = 4 in and t = 0.25 in give 16 against 0.71 × 24.08 = 17.10
    ''' at Fy = 50 ksi, so FTB does not apply and Pn is the E3 value.
    ''' </summary>
    Private Function E5() As Force
        Try
            ' There is no null check here. Single flats, the case that returns Nothing, are not
            ' routed to E5, but a NaN leg ratio would also return Nothing and send the method to
            ' its catch.
            Dim Flc As String = FlangeClassification(False).Value
            Dim RetForce = New Force(Me, Html.Subscript("F", "FB"), "FB", Nothing, Sign.Signed, "E5")
            Dim RetForceFTB = New Force(Me, Html.Subscript("P", "FTB"), "FTB", Nothing, Sign.Signed, "E5")
            Dim CompressStrengthList As New List(Of Double)
            Select Case Flc
                Case "Slender"
                    RetForce = E7()
                    RetForce.Description = $"Angle Slender: Use {Ref.Sec}E7"
                Case Else
                    Dim PnFB As Force = E3().ChangeParameter(Html.Subscript("P", "nfb"))
                    RetForce = PnFB
                    RetForce.Description = $"Angle Non-slender: Use {Ref.Sec}E3"
            End Select
            ' Zero strengths are left out of the list so that a limit state that does not apply
            ' cannot govern. If both are zero, the list is empty, Min throws, and the catch
            ' returns an empty Force.
            If RetForce.Pounds.IsNotZero Then CompressStrengthList.Add(RetForce.Pounds)
            Dim b = New Length(Me, "b", $"Max Leg Angle Leg: Max({Bf},{D})", Nothing, Sign.Signed, "E5") With {.SetDefaultValue = Length.From.Inches(Math.Max(CDbl(Bf.Inches), CDbl(D.Inches)))}
            Dim bt As New Dimensionless(Me, $"{b}/{T}", $"Ratio: {b}/{T}", Nothing, Sign.Signed, "E5") With {.SetDefaultValue = Dimensionless.From.Places3(b.Inches / T.Inches)}
            Dim LambdaFTB As New Dimensionless(Me, "λ", $"Ratio: 0.71•({E}/{Fy}){"".SquareRoot}", Nothing, Sign.Signed, "E5") With {.SetDefaultValue = Dimensionless.From.Places3(0.71 * (E.PSI / Fy.PSI) ^ 0.5)}

            RetForceFTB.EntriesPre.Add(b, T, bt, LambdaFTB)

            If bt.Value <= LambdaFTB.Value Then
                RetForceFTB.Pounds.Value = 0.0
                RetForceFTB.Description = $"{bt}≤{LambdaFTB}: FTB N/A"
            Else
                ' E4 runs twice here, once for the number and once for the entry shown in the
                ' output; both runs see the same inputs.
                RetForceFTB.Pounds.Value = E4().Pounds
                RetForceFTB.Description = $"{bt}>{LambdaFTB}: Use {Ref.Sec}E4"
                RetForceFTB.EntriesPre.Add(E4())
            End If
            If RetForceFTB.Pounds.IsNotZero Then CompressStrengthList.Add(RetForceFTB.Pounds)

            Dim Ret As New ClsOutput_Collection
            Ret.AddLine($"{TitlePrefix}: Nominal Compressive Strength per AISC 360 Sec E5:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Ret.AddLine("FB = Flexural Buckling, FTB = Flexural Torsional Buckling", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim RetForce2 = New Force(Me, Html.Subscript("P", "n"), $"Nom Compression: Min({RetForce}, {RetForceFTB})", Nothing, Sign.Signed, "E5") With {.SetDefaultValue = Force.From.Pounds(CompressStrengthList.Min), .OutputPre = Ret, .EntriesPre = New Entries From {RetForce, RetForceFTB}}
            Return RetForce2
        Catch ex As Exception
            Return New Force
        End Try
    End Function
    ''' <summary>
    ''' Handles slender-element compression: Fcr comes from E7_Fcr, effective flange and web widths
    ''' from E7_be, and the resulting reduction of the gross area from E7_Ae, giving Pn = Fcr × Ae
    ''' per E7-1.
    ''' </summary>
    Private Function E7() As Force
        Try
            Dim Fcr As Stress = E7_Fcr()
            Dim be As Length = E7_be(True)
            Dim bew As Length = E7_be(False)
            Dim Ae As Area = E7_Ae(be, bew)
            Dim Ret As New ClsOutput_Collection
            Ret?.AddLine($"{TitlePrefix}: Nominal Compressive Strength per AISC 360 Sec E7:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim PnE7 As New Force(Me, Html.Subscript("P", "n"), $"Nom Comp Strength: {Fcr}•{Ae} {Equation("E7-1")}", Nothing, Sign.Signed, "E7") With {.SetDefaultValue = Force.From.Pounds(Fcr.PSI * Ae.SquareInches), .EntriesPre = New Entries From {be, bew, Ae, Fcr}, .OutputPre = Ret}
            Return PnE7
        Catch ex As Exception
            Return New Force
        End Try
    End Function
    ''' <summary>
    ''' These are labels for E7 symbols and descriptions; IsFlange selects flange or web.
    ''' </summary>
    Private Function E7_Elem(IsFlange As Boolean) As String
        Return If(IsFlange, "Flange", "Web")
    End Function
    Private Function E7_Subscript(IsFlange As Boolean) As String
        Return If(IsFlange, "f", "w")
    End Function
    ''' <summary>
    ''' Returns the gross element widths that E7_be reduces and E7_Ae subtracts from. Flange widths
    ''' are D for tees and angles and Bf for I-beams and channels. Web widths are D for tees, D −
    ''' 2Tf for I-beams and channels, and Bf for angles. Other shapes leave the width unassigned.
    ''' </summary>
    Private Function E7_b(IsFlange As Boolean) As Length
        Dim Subscript As String = E7_Subscript(IsFlange)
        Dim Res As New Length(Me, Html.Subscript("b", Subscript), "", Nothing, Sign.Signed, "E7_b")
        If IsFlange Then
            Select Case Shape
                Case "TEE"
                    Res.Inches.Value = D.Inches
                    Res.Description = $"For Tee's use {D}"
                Case "IBEAM", "CHANNEL"
                    Res.Inches.Value = Bf.Inches
                    Res.Description = $"Width of Member: {Bf}"
                Case "ANGLE"
                    Res.Inches.Value = D.Inches
                    Res.Description = $"Angle Leg Dimension: {D}"
            End Select
        Else
            Select Case Shape
                Case "TEE"
                    Res.Inches.Value = D.Inches
                    Res.Description = $"For Tee's use {D}"
                Case "IBEAM", "CHANNEL"
                    Res.Inches.Value = D.Inches - Tf.Inches * 2
                    Res.Description = $"Height of Web: {D}-2•{Tf}"
                Case "ANGLE"
                    Res.Inches.Value = Bf.Inches
                    Res.Description = $"Angle Leg Dimension: {Bf}"
            End Select
        End If
        Return Res
    End Function
    ''' <summary>
    ''' Angles reuse the flexural-buckling stress from E3; every other shape uses the stress from
    ''' E4.
    ''' </summary>
    Private Function E7_Fcr() As Stress
        Return If(Shape.In("ANGLE"), E3_Fcr(), E4_Fcr())
    End Function
    ''' <summary>
    ''' Computes the effective width per E7. If the flange compression classification is Slender and
    ''' λ exceeds λr·Fy/Fcr, then be = b(1 − c1γ)γ with γ = √(Fel/Fcr), c1 = 0.22, c2 = 1.49 and Fel
    ''' = Fy(c2·λr/λ)²; otherwise be = b. The web width also follows the flange classification, and
    ''' its λ and λr are the WLambda values from the latest web classification. Example: b = 10 in,
    ''' λ = 20, λr = 13.49, Fy = 50 ksi and Fcr = 40 ksi give a limit of 16.86, Fel ≈ 50.5 ksi, γ ≈
    ''' 1.124 and be ≈ 8.46 in.
    ''' </summary>
    Private Function E7_be(IsFlange As Boolean) As Length

        Dim Elem As String = E7_Elem(IsFlange)
        Dim Subscript As String = E7_Subscript(IsFlange)

        Dim be = New Length(Me, $"{Html.Subscript(If(Shape = "TEE", "d", "b"), $"e{Subscript}")}", $"{Elem} Eff Width", Nothing, Sign.Signed, "E7_be")
        ' This call refreshes FLambda and FLambdaR before they are read below. The WLambda values
        ' are not refreshed here.
        Dim FlangeClass As Units.String = FlangeClassification(False)
        Dim Fcr As Stress = E7_Fcr()
        Dim b = E7_b(IsFlange)
        Dim Lambda = If(IsFlange, FLambda, WLambda)
        Dim LambdaR = If(IsFlange, FLambdaR, WLambdaR)
        If FlangeClass.Value = "Slender" Then
            Dim LambdaESlend As New Dimensionless(Me, Html.Subscript("λ", $"{Subscript}"), $"{LambdaR}•{Fy}/{Fcr}", Nothing, Sign.Signed, "E7_be") With {.SetDefaultValue = Dimensionless.From.Places3(LambdaR.Value * Fy.PSI / Fcr.PSI)}
            If Lambda.Value <= LambdaESlend.Value Then
                be.Inches.Value = b.Inches
                be.Description &= $": {b}"
                be.EntriesPre.Add(b)
            Else
                Dim c1 As New Dimensionless(Me, Html.Subscript("c", "1"), $"UnStiffened Element {Html.Subscript($"{Ref.Tbl}E7.1 ")}", Nothing, Sign.Signed, "E7_be") With {.SetDefaultValue = Dimensionless.From.Places2(0.22)}
                Dim c2 As New Dimensionless(Me, Html.Subscript("c", "2"), $"UnStiffened Element {Html.Subscript($"{Ref.Tbl}E7.1 ")}", Nothing, Sign.Signed, "E7_be") With {.SetDefaultValue = Dimensionless.From.Places2(1.49)}
                Dim FelSlend As New Stress(Me, Html.Subscript("F", $"el{Subscript}"), $"{Fy}•({c2}•{LambdaR}/{Lambda}){"".Squared} {Equation("E7-5")}", Nothing, Sign.Signed, "E7_be") With {.SetDefaultValue = Stress.From.PSI(Fy.PSI * (c2.Value * LambdaR.Places3 / Lambda.Places3) ^ 2)}
                Dim Gamma As New Dimensionless(Me, "γ", $"({FelSlend}/{Fcr}){"".SquareRoot}", Nothing, Sign.Signed, "E7_be") With {.SetDefaultValue = Dimensionless.From.All((FelSlend.PSI / Fcr.PSI) ^ 0.5)}
                be.Inches.Value = b.Inches * (1 - c1.Value * Gamma.Value) * Gamma.Value
                be.Description &= $": {b}•(1-{c1}•{Gamma})•{Gamma}"
                ' c1, c2 and γ are listed only for the flange, so the web entries do not repeat
                ' them.
                If IsFlange Then be.EntriesPre.Add(Gamma, c1, c2)
                be.EntriesPre.Add(LambdaR, LambdaESlend, b, FelSlend)
            End If
        Else
            be.Inches.Value = b.Inches
            be.Description &= $": {b}"
            be.EntriesPre.Add(b)
        End If
        Return be
    End Function
    ''' <summary>
    ''' Computes Ae = A − (bf − bef)·Tf − (bw − bew)·Tw, removing the ineffective strip of each
    ''' element. Example: A = 10 in², bf = 10 in, bef = 8.46 in and Tf = 0.5 in, with the web fully
    ''' effective, give Ae = 10 − 0.77 = 9.23 in².
    ''' </summary>
    Private Function E7_Ae(bef As Length, bew As Length) As Area
        Dim bFlg As Length = E7_b(True)
        Dim bWeb As Length = E7_b(False)
        Dim AReductionFlange As New Area(Me, Html.Subscript("A", "flg"), $"Flg Reduction: ({bFlg}-{bef})•{Tf}", Nothing, Sign.Signed, "E7_Ae") With {.SetDefaultValue = Area.From.SquareInches((bFlg.Inches - bef.Inches) * Tf.Inches)}
        Dim AReductionWeb As New Area(Me, Html.Subscript("A", "web"), $"Web Reduction: ({bWeb}-{bew})•{Tw}", Nothing, Sign.Signed, "E7_Ae") With {.SetDefaultValue = Area.From.SquareInches((bWeb.Inches - bew.Inches) * Tw.Inches)}
        Dim Res As New Area(Me, Html.Subscript("A", "e"), $"Eff Tot Area: {A}-{AReductionFlange}-{AReductionWeb}", Nothing, Sign.Signed, "E7_Ae") With {.SetDefaultValue = Area.From.SquareInches(A.SquareInches - AReductionFlange.SquareInches - AReductionWeb.SquareInches)}
        Return Res
    End Function

#Region "Flexural"
    ''' <summary>
    ''' Flexural Strength of Resolved Bending Axis
    ''' </summary>
    Private Function FlexuralStrength(ASD As Boolean, IsMajorAxis As Boolean, IsCompression As Boolean) As Moment

        ' Gets the nominal moment from the F method chosen by Determine_Flexure_Section and
        ' relabels it Mn with an s or w subscript. It returns Mn/Ωb for ASD or Mn·φb for LRFD.
        ' Example: Mn = 3,000 kip-in gives 1,796 kip-in under ASD and 2,700 kip-in under LRFD.
        ' When no section is found, Mn stays the empty moment created here.
        Dim Mn As New Moment(Me, "Mn", "Nominal Flexural Strength", Nothing, Sign.Signed, "FlexuralStrength")
        Dim MSubscript = If(IsMajorAxis, "s", "w")
        Dim MSection = Determine_Flexure_Section(IsMajorAxis)
        Dim FlexActualResults As Moment

        Select Case MSection
            Case "F2"
                Mn = F2()
            Case "F3"
                Mn = F3()
            Case "F4"
                Mn = F4()
            Case "F5"
                Mn = F5()
            Case "F6"
                Mn = F6()
            Case "F9"
                Mn = F9(IsMajorAxis)
            Case "F10"
                Mn = F10(IsMajorAxis)
                ' For angles the subscript is swapped, so the major-axis flag is labelled w and
                ' the minor-axis flag s.
                MSubscript = If(IsMajorAxis, "w", "s")
            Case "F11"
                Mn = F11(IsMajorAxis)
        End Select
        Mn.ChangeParameter(Html.Subscript("M", $"n{MSubscript}"))
        FlexActualResults = Nothing
        ' The factor is listed first, and Mn's own output lines are reused as this result's
        ' heading.
        If ASD Then
            FlexActualResults = New Moment(Me, Html.Subscript("M", $"c{MSubscript}"), $"Flex Strength: {Mn}/{OmegaB} {Equation("F1")}", Nothing, Sign.Signed, "FlexuralStrength") With {.EntriesPre = New Entries From {OmegaB}, .TwoColumns = True}
            FlexActualResults.KipInch.Value = Mn.KipInch / OmegaB.Value
            FlexActualResults.EntriesPre.Add(Mn)
            FlexActualResults.OutputPre = Mn.OutputPre
        Else
            FlexActualResults = New Moment(Me, Html.Subscript("M", $"c{MSubscript}"), $"Flex Strength: {Mn}•{PhiB} {Equation("F1")}", Nothing, Sign.Signed, "FlexuralStrength") With {.EntriesPre = New Entries From {PhiB}, .TwoColumns = True}
            FlexActualResults.KipInch.Value = Mn.KipInch * PhiB.Value
            FlexActualResults.EntriesPre.Add(Mn)
            FlexActualResults.OutputPre = Mn.OutputPre
        End If
        Return KipInch2Column(FlexActualResults)
    End Function
    ''' <summary>
    ''' Determines Flexural Section
    ''' </summary>
    ''' <remarks>
    ''' F2 =  I-Sections Bending about MajorAxis
    ''' F3 =  I-Sections Bending about MajorAxis
    ''' F4 =  I-Sections Bending about MajorAxis
    ''' F5 =  I-Sections with Slender Webs Bending about MajorAxis
    ''' F6 =  Doubly Symmetric Bending about Minor Axis
    ''' F9 =  Tees and Double Angles
    ''' F10 = Single Angles if bending about centroidal principal axes
    ''' F11 = Rectangular Bars and Plates
    ''' </remarks>
    Public Function Determine_Flexure_Section(IsBendMajorAxis As Boolean) As String
        ' Routes by shape, and for I-beams and channels also by the flexure classifications.
        ' Weak-axis bending always goes to F6. On the strong axis, Compact flange and web give F2;
        ' a Noncompact or Slender flange with a Compact web gives F3; a Noncompact web gives F4; a
        ' Slender web gives F5. Tees go to F9, angles to F10 and flats to F11. A Nothing
        ' classification fails on .Value and, like any exception, returns Nothing.
        Try
            Dim OutputPre As New ClsOutput_Collection, UseFlexureSection As String = Nothing
            ' This assigns Shape itself: a pair of flats becomes CHANNEL on this object. From then
            ' on, every later method, including classification and compression routing, treats it
            ' as a channel.
            If Shape = "FLAT" And FlatQty.All = 2 Then Shape = "CHANNEL"

            Select Case If(Shape = "CUSTOM", CustomShape, Shape)
                Case "IBEAM", "CHANNEL"
                    If IsBendMajorAxis = False Then
                        UseFlexureSection = "F6"
                    Else
                        Dim FlangeClass As String = FlangeClassification(True).Value
                        Dim WebClass As String = WebClassification(True).Value
                        If FlangeClass.In("Compact") AndAlso WebClass.In("Compact") Then
                            UseFlexureSection = "F2"
                        ElseIf FlangeClass.In("Noncompact", "Slender") AndAlso WebClass.In("Compact") Then
                            UseFlexureSection = "F3"
                        ElseIf FlangeClass.In("Compact", "Noncompact", "Slender") AndAlso WebClass.In("Compact", "Noncompact") Then
                            UseFlexureSection = "F4"
                        ElseIf FlangeClass.In("Compact", "Noncompact", "Slender") AndAlso WebClass.In("Slender") Then
                            UseFlexureSection = "F5"
                        Else
                            UseFlexureSection = Nothing
                        End If

                    End If
                Case "TEE"
                    UseFlexureSection = "F9"
                Case "ANGLE"
                    UseFlexureSection = "F10"
                Case "FLAT"
                    UseFlexureSection = "F11"

            End Select
            Return UseFlexureSection

        Catch ex As Exception
            Return Nothing
        End Try


    End Function
    ''' <summary>
    ''' Plastic Moment (F2-1)
    ''' </summary>
    Private ReadOnly Property Mp As Moment
    ''' <summary>
    ''' I-Sections bent about their major axis (F2)
    ''' </summary>
    Public Function F2() As Moment
        ' Mn is the smaller of plastic yielding and lateral-torsional buckling. F2_LTB returns 0
        ' when Lb ≤ Lp to mean the limit state does not apply, which is why a zero is not added.
        ' Example: Mp = 5,000 kip-in and LTB = 4,153 kip-in give Mn = 4,153 kip-in.
        Try
            Dim NominalValsList As New List(Of Double)
            Dim Mpx As Moment = F2_Yield()
            NominalValsList.Add(Mpx.PoundInch)
            Dim MnX_LTB As Moment = F2_LTB()
            If MnX_LTB.PoundInch.IsNotZero Then NominalValsList.Add(MnX_LTB.PoundInch)
            Dim OutputPre As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix} Nominal Strong Flexural Strength per AISC 360 Sec F2:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("LTB = Lateral Torsional Buckling, N/A = Not Applicable", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim MnFlex = KipInch2Column(New Moment(Me, Html.Subscript("M", "n"), $"Min({Mpx}, {MnX_LTB})", Nothing, Sign.Signed, "F2") With {.SetDefaultValue = Moment.From.PoundInch(NominalValsList.Min), .OutputPre = OutputPre, .EntriesPre = New Entries From {KipInch2Column(Mpx), KipInch2Column(MnX_LTB)}, .TwoColumns = True})
            Return MnFlex
        Catch ex As Exception
            Return Units.Moment.From.KipInch(0)
        End Try
    End Function
    ''' <summary>
    ''' Computes Lp = 1.76·ry·√(E/Fy), recomputed on each read. Example: ry = 2 in at Fy = 50 ksi
    ''' gives 1.76 × 2 × 24.08 ≈ 84.8 in.
    ''' </summary>
    Private Function F2_Lp() As Length
        Dim Lp = New Length(Me, Html.Subscript("L", "p"), $"Limit: 1.76•{Ry}•({E}/{Fy}){"".SquareRoot} {Equation("F2-5")}", Nothing, Sign.Signed, "F2_Lp") With {.BaseOverrideGet = Function(x As ClsMembAISC) 1.76 * Ry.Inches * (x.E.PSI / x.Fy.PSI) ^ 0.5}
        Return Lp

    End Function
    ''' <summary>
    ''' Computes the ratio J·c/(Sx·ho) shared by F2-4 and F2-6; c is the base member's C.
    ''' </summary>
    Private Function F2_JcSh() As Dimensionless
        Dim JcSh As New Dimensionless(Me, Html.Subscript("Jc", "Sh"), $"{J}•{C}/({Sx}•{ho})", Nothing, Sign.Signed, "F2_JcSh") With {.SetDefaultValue = Dimensionless.From.All(J.InchesToFourth * C.Value / (Sx.CubicInches * ho.Inches)), .SetDefaultPlaces4 = True}
        Return JcSh
    End Function
    ''' <summary>
    ''' Computes 0.7Fy/E, the other input to Lr. Example: Fy = 50 ksi and E = 29,000 ksi give
    ''' 0.001207.
    ''' </summary>
    Private Function F2_FyE() As Dimensionless
        Dim FyE = New Dimensionless(Me, Html.Subscript("Fy", "E"), $"0.7•{Fy}/{E}", Nothing, Sign.Signed, "F2_FyE") With {.SetDefaultValue = Dimensionless.From.All(0.7 * Fy.PSI / E.PSI), .SetDefaultPlaces4 = True}
        Return FyE
    End Function
    ''' <summary>
    ''' Slenderness Limit F2-6
    ''' </summary>
    ''' <remarks>
    ''' This is the Limiting Slenderness that applies between the Inelastic & Elastic Stability Limit States.
    ''' </remarks>
    Private Function F2_Lr() As Length
        ' Computes Lr = 1.95·rts/(0.7Fy/E) × √(Jc/(Sx·ho) + √((Jc/(Sx·ho))² + 6.76(0.7Fy/E)²));
        ' Term already includes the outer square root. Example: rts = 2.5 in, Jc/(Sx·ho) = 0.003
        ' and 0.7Fy/E = 0.001207 give Term ≈ 0.0857 and Lr ≈ 4,039 × 0.0857 ≈ 346 in.
        Dim FyE As Dimensionless = F2_FyE()
        Dim JcSh As Dimensionless = F2_JcSh()

        Dim Term As New Dimensionless(Me, Html.Subscript("Lr", "term"), $"[{JcSh}+({JcSh.Squared}+6.76•{FyE.Squared}){"".SquareRoot}]", Nothing, Sign.Signed, "F2_Lr") With {.SetDefaultValue = Dimensionless.From.All((JcSh.Value + (JcSh.Value ^ 2 + 6.76 * FyE.Value ^ 2) ^ 0.5) ^ 0.5)}
        Dim Lr_Inch As Double = 1.95 * Rts.Inches / FyE.Value * Term.Value
        Dim Lr As New Length(Me, Html.Subscript("L", "r"), $"(1.95•{Rts}/{FyE})•{Term}{"".SquareRoot} {Equation("F2-6")}", Nothing, Sign.Signed, "F2_Lr") With {.SetDefaultValue = Length.From.Inches(Lr_Inch), .EntriesPre = New Entries From {Rts, C, ho, FyE, F2_JcSh(), Term}}
        Return Lr
    End Function

    ''' <summary>
    ''' Strong axis yield moment per F2-1
    ''' </summary>
    Private Function F2_Yield() As Moment
        ' Computes Fy·Zmax in pound-inches: Fy = 50,000 psi and Zmax = 100 in³ give 5,000,000
        ' lb·in, or 5,000 kip-in.
        Dim MpX As New Moment(Me, Html.Subscript("M", "ps"), $"Plastic Moment: {Fy}•{Zx} {Equation("F2-1")}", Nothing, Sign.Signed, "F2_Yield") With {.SetDefaultValue = Moment.From.PoundInch(Fy.PSI * Zmax.CubicInches)}
        Return KipInch2Column(MpX)
    End Function
    ''' <summary>
    ''' Works in three zones of Lb. Up to Lp the result is 0, the marker F2 drops. Up to Lr it
    ''' interpolates from Mp down to 0.7·Fy·Sx. Beyond Lr it is Fcr·Sx, with Fcr from F2-4. Cb is
    ''' fixed at 1 by its getter. Example: Mp = 5,000 kip-in, 0.7 × 50 × 88 = 3,080 kip-in, Lp =
    ''' 84.8 in, Lr = 346 in and Lb = 200 in give a ratio of 0.441 and Mn ≈ 4,153 kip-in.
    ''' </summary>
    Private Function F2_LTB() As Moment
        Dim F2List As New Entries
        Dim MpX = F2_Yield()

        Dim Cb As Dimensionless = New Dimensionless(Me, Html.Subscript("C", "b"), $"Lateral-torsional factor {Equation("F1-1")}", Nothing, Sign.Signed, "F2_LTB") With {.BaseOverrideGet = Function(x As ClsMembAISC) 1}
        'Limiting unbraced length for yielding (F2-5)
        Dim Lp As Length = F2_Lp()
        'Slenderness for transition from Inelasic to Elastic LTB (F2-6)
        Dim Lr As Length = F2_Lr()
        Dim MnFlexLTB As New Moment(Me, Html.Subscript("M", "ltb"), "", Nothing, Sign.Signed, "F2_LTB") With {.EntriesPre = New Entries From {Lp, Lr}}
        If Lb.Inches <= Lp.Inches Then
            MnFlexLTB.Description = $"Since {Lb}≤{Lp}: LTB N/A"
            MnFlexLTB.KipInch.Value = 0
        ElseIf (Lb.Inches > Lp.Inches) And (Lb.Inches <= Lr.Inches) Then
            Dim LRatio As New Dimensionless(Me, Html.Subscript("L", "ratio"), $"({Lb}-{Lp})/({Lr}-{Lp})", Nothing, Sign.Signed, "F2_LTB") With {.SetDefaultValue = Dimensionless.From.Places3((Lb.Inches - Lp.Inches) / (Lr.Inches - Lp.Inches))}
            ' Mp here is the property set up in the constructor, read in kip-inches. Fy.KSI times
            ' Sx in cubic inches is likewise in kip-inches.
            MnFlexLTB.KipInch.Value = Cb.Places3 * (Mp.KipInch - (Mp.KipInch - 0.7 * Fy.KSI * Sx.CubicInches) * LRatio.Value)
            MnFlexLTB.Description = $"{Cb}•[{Mp}-({Mp}-0.7•{Fy}•{Sx})•{LRatio}]"
            F2List.Add(LRatio)
        Else
            ' Applies F2-4: Fcr = Cb·π²E/(Lb/rts)² × √(1 + 0.078·(Jc/(Sx·ho))·(Lb/rts)²), in psi.
            ' It is then read in ksi so that Fcr·Sx comes out in kip-inches.
            Dim Fcr As Double = Cb.Places3 * 9.869604401089358 * E.PSI / (Lb.Inches / Rts.Inches) ^ 2 * (1 + 0.078 * (J.InchesToFourth * C.Places3 / (Sx.CubicInches * ho.Inches)) * (Lb.Inches / Rts.Inches) ^ 2) ^ 0.5
            Dim Stress As New Stress(Me, Html.Subscript("F", "cr"), $"Critical Stress {Equation("F2-4")}", Nothing, Sign.Signed, "F2_LTB") With {.SetDefaultValue = Units.Stress.From.PSI(Fcr)}
            MnFlexLTB.KipInch.Value = Stress.KSI * Sx.CubicInches
            MnFlexLTB.Description = $"Nom Flex Strength: {Stress}•{Sx} {Equation("F2-4")}"
            F2List.Add(Stress)
            F2List.Add(MnFlexLTB)
        End If
        Return KipInch2Column(MnFlexLTB)
    End Function
    ''' <summary>
    ''' F3, Sect 3 of AISC Manual: Nominal Strength of I-Shape Members in Major Axis with Noncompact or Slender Flanges
    ''' </summary>
    Public Function F3() As Moment
        ' Mn is the smaller of LTB (the F2 calculation) and flange local buckling, each left out
        ' when zero. Determine_Flexure_Section sends only Noncompact or Slender flanges here, but
        ' F3 is public and can be called directly.
        Try
            Dim NominalValsList As New List(Of Double)
            Dim _F3_LTB As Moment = F3_LTB()
            If _F3_LTB.Value.IsNotZero Then NominalValsList.Add(_F3_LTB.PoundInch)
            Dim MnFlb As Moment = F3_FLB()
            If MnFlb.Value.IsNotZero Then NominalValsList.Add(MnFlb.PoundInch)
            Dim OutputPre As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix}: Nominal Strong Flexural Strength per AISC 360 Sec F3:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("LTB = Lateral Torsional Buckling, FLB = Flexural Lateral Buckling", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim Mn = KipInch2Column(New Moment(Me, Html.Subscript("M", "n"), $"Nom Strength: Min({_F3_LTB}, {MnFlb})", Nothing, Sign.Signed, "F3") With {.SetDefaultValue = Moment.From.PoundInch(NominalValsList.Min), .OutputPre = OutputPre, .EntriesPre = New Entries From {_F3_LTB, MnFlb}})
            Return Mn
        Catch ex As Exception
            Return Units.Moment.From.KipInch(0)
        End Try
    End Function
    'The Following two Left for programming/clarification reason after updating
    Private Function F3_LTB() As Moment
        Return KipInch2Column(F2_LTB())
    End Function
    ''' <summary>
    ''' Uses λ = Bf/(2Tf). Noncompact flanges interpolate from Mp toward 0.7·Fy·Sx by (λ − λp)/(λr −
    ''' λp). Any other class uses 0.9·E·kc·Sx/λ², with kc = 4/√(h/tw) held between 0.35 and 0.76.
    ''' Example: h/tw = 40 gives kc = 4/6.32 ≈ 0.63, while h/tw = 200 gives 0.28, which is raised to
    ''' 0.35.
    ''' </summary>
    Private Function F3_FLB() As Moment
        Dim Lambda As New Dimensionless(Me, "λ", $"{Bf}/(2•{Tf}) {Equation("F3-2")}", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Dimensionless.From.Places3(Bf.Inches / (2 * Tf.Inches))}
        Dim MnFlb As New Moment(Me, Html.Subscript("M", "flb"), "", Nothing, Sign.Signed, "F3_FLB")
        ' The Select expression runs the classification first, so FLambdaP and FLambdaR are
        ' current when the interpolation reads them.
        Select Case FlangeClassification(True).Value
            Case "Noncompact"
                MnFlb.KipInch.Value = Mp.KipInch - (Mp.KipInch - 0.7 * Fy.KSI * Sx.CubicInches) * (Lambda.Places3 - FLambdaP.Places3) / (FLambdaR.Places3 - FLambdaP.Places3)
                MnFlb.Description = $"{Mp}-({Mp}-0.7•{Fy}•{Sx})•{Lambda} {Equation("F3-1")}"
            Case Else
                Dim hw As New Length(Me, "h", $"Height of Web: {D}-2•{Tf}", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Length.From.Inches(D.Inches - 2 * Tf.Inches)}
                Dim KcMin As New Dimensionless(Me, Html.Subscript("K", "cMin"), "Minimum Value: 0.35", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Dimensionless.From.All(0.35)}
                Dim KcMax As New Dimensionless(Me, Html.Subscript("K", "cMax"), "Maximum Value: 0.76", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Dimensionless.From.All(0.76)}
                Dim Kc0 As New Dimensionless(Me, Html.Subscript("K", "c0"), $"Slend Unstiff Element: 4/({H}/{Tw}){"".SquareRoot}", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Dimensionless.From.Places3(4 / (hw.Inches / Tw.Inches) ^ 0.5)}
                Dim Kc As New Dimensionless(Me, Html.Subscript("K", "c"), $"{KcMin} ≤ {Kc0} ≤ {KcMax}", Nothing, Sign.Signed, "F3_FLB") With {.SetDefaultValue = Dimensionless.From.Places3(Math.Max(KcMin.Value, Math.Min(Kc0.Value, KcMax.Value)))}
                ' E in psi makes this value come out in pound-inches, so it is written through
                ' PoundInch rather than KipInch.
                MnFlb.PoundInch.Value = 0.9 * E.PSI * Kc.Places3 * Sx.CubicInches / Lambda.Places3 ^ 2
                MnFlb.Description = $"0.9•{E}•{Kc}•{Sx}/{L.Squared} {Equation("F3-2")}"
                MnFlb.EntriesPre.Add(hw, KcMin, Kc0, KcMax, Kc)
        End Select
        Return KipInch2Column(MnFlb)
    End Function
    ''' <summary>
    ''' F4 I-Shapes with Compact or Noncompact Webs Bent About Major Axis
    ''' </summary>
    Private Function F4() As Moment
        ' Works in kip-inches. Mp = Fy·Zx capped at 1.6·Fy·Sx, Myc = Fy·Sxc and the web
        ' plastification factor Rpc feed four limit states: compression flange yielding (Rpc·Myc),
        ' lateral-torsional buckling, flange local buckling and tension flange yielding. A limit
        ' state that does not apply is set to 9.0E+99 so that the final Math.Min passes over it.
        ' Since cxc and cxt are both D/2, Sxt equals Sxc, and the tension-flange branch always
        ' reports not applicable.
        Try
            Dim OutputPre = New ClsOutput_Collection
            Dim FySub = Html.Subscript("F", "y")
            Dim MpX As New Moment(Me, Html.Subscript("M", "p"), $"Plastic Mom:  {FySub}•{Zx.CubicInches}<= 1.6•{FySub}•{Sx.CubicInches}  [F4-10]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Moment.From.KipInch(Fy.KSI * Zx.CubicInches)}
            MomentFormat(MpX)
            ' Computes Iyc = Tf·Bf³/12 for the compression flange. Example: Bf = 8 in and Tf = 0.5
            ' in give 21.33 in⁴. The ratio Iyc/Iy, tested against 0.23, picks the Rpc and J rules
            ' below.
            Dim Iyc As New MomOfInertia(Me, Html.Subscript("I", "yc"), Html.Superscript($"Mom of Inertia of Comp Flg about Y: {Tf}•{Bf}", "3") & "/12", Nothing, Sign.Signed, "F4") With {
                .SetDefaultValue = MomOfInertia.From.InchesToFourth(Tf.Inches * Bf.Inches ^ 3 / 12)
            }
            Dim cxc As New Length(Me, Html.Subscript("c", "xc"), $"Dist from Centroid to Outer Comp Fiber: {D}/2", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Length.From.Inches(D.Inches / 2)}
            Dim cxt As New Length(Me, Html.Subscript("c", "xt"), $"Dist from Centroid to Outer Comp Fiber: {D}/2", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Length.From.Inches(D.Inches / 2)}

            Dim Sxc As New Volume(Me, Html.Subscript("S", "xc"), $"Sec Mod Referred to Comp Flg: {Ix.InchesToFourth} / {cxc}", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Volume.From.CubicInches(Ix.InchesToFourth / cxc)}
            Dim Sxt As New Volume(Me, Html.Subscript("S", "xt"), $"Sec Mod Referred to Comp Flg: {Ix.InchesToFourth} / {cxt}", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Volume.From.CubicInches(Ix.InchesToFourth / cxt)}

            Dim MYC As New Moment(Me, Html.Subscript("M", "yc"), $"Yield Mom of Comp Flg:  {FySub}•{Sxc}", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Moment.From.KipInch(Fy.KSI * Sxc.CubicInches)}
            MomentFormat(MYC)
            Dim hc As New Length(Me, Html.Subscript("h", "c"), $"Inside flange to Inside Flange Dim: {D}-2•{Tf}", Nothing, Sign.Signed, "F4") With {
                .SetDefaultValue = Length.From.Inches(D.Inches - 2 * Tf.Inches)
                }
            ' Every branch of the Iyc/Iy test below reassigns Rpc, and MnY and MnResult are
            ' recomputed from it at the end. This starting value therefore does not reach the
            ' returned moment.
            Dim Rpc As New Dimensionless(Me, Html.Subscript("R", "pc"), "", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Dimensionless.From.Places3(MpX)}
            Dim MnY As New Moment(Me, Html.SubscriptDouble("M", "n", "y"), "Nom Flex Strength Yielding: Rpc*Myc [F4-1]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Moment.From.KipInch(Rpc * MYC)}
            MomentFormat(MnY)
            ' C_Jo carries J as a moment-typed number for the F4 formulas and is zeroed when
            ' Iyc/Iy ≤ 0.23. Fcr a few lines further down is evaluated before that step, using
            ' C_Jo as first set.
            Dim C_Jo As New Moment(Me, "J", "", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Moment.From.KipInch(J)}

            Dim aw As New Dimensionless(Me, Html.Subscript("a", "w"), $"{hc}•{Tw}/({Bf}•{Tf})      [F4-12]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Dimensionless.From.Places3(hc * Tw / (Bf * Tf))}
            ' Computes rt = Bf/√(12(1 + aw/6)). Example: hc = 11 in, Tw = 0.3 in, Bf = 8 in and Tf
            ' = 0.5 in give aw = 0.825 and rt = 8/√13.65 ≈ 2.17 in.
            Dim rt As New Length(Me, Html.Subscript("r", "t"), $"{Bf}/(12•(1+{aw}/6)){Html.Superscript("0.5")}   [F4-11]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Length.From.Inches(Bf / (12 * (1 + aw / 6)) ^ 0.5)}
            Dim Cw As New Dimensionless(Me, Html.Subscript("C", "w"), "", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Dimensionless.From.Places3(Iy * ho ^ 2 / 4)}
            Dim FL As New Stress(Me, Html.Subscript("F", "l"), "", Nothing, Sign.Signed, "F4")
            ' Computes Lp = 1.1·rt·√(E/Fy); rt = 2.17 in at Fy = 50 ksi gives about 57 in.
            Dim Lp As New Length(Me, Html.Subscript("L", "p"), $"Limiting laterally unbraced len for Yield:  1.1•{rt}•(E/{FySub}){Html.Superscript("0.5")}  [F4-7]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Length.From.Inches(1.1 * rt.Inches * (E.PSI / Fy.PSI) ^ 0.5)}
            Dim MnY_LTB As New Moment(Me, Html.SubscriptDouble("M", "n", "ltb"), "", Nothing, Sign.Signed, "F4")
            MomentFormat(MnY_LTB)
            Dim Cb As New Dimensionless(Me, Html.Subscript("C", "b"), "Lateral-torsional building modification factor [F1-1]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Dimensionless.From.Places3(1.0)}
            Dim Fcr As Double = Cb * 9.869604401089358 * E.PSI / (Lb.Inches / rt.Inches) ^ 2 * (1 + 0.078 * (C_Jo.KipInch / (Sx.CubicInches * ho.Inches)) * (Lb.Inches / rt.Inches) ^ 2) ^ 0.5
            Dim Fcr_LTB As New Stress(Me, Html.Subscript("F", "cr"), $"Critical Stress: [Cb•π{Html.Superscript("2")}•E/({Lb}/{rt}){Html.Superscript("2")}]•(1+0.078•({J}/({Sx.CubicInches}•{ho}))•({Lb}/{rt}){Html.Superscript("2")}){Html.Superscript("0.5")} [F2-4]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Stress.From.PSI(Fcr)}

            Dim Mn_LTB As New Moment(Me, Html.SubscriptDouble("M", "n", "flb"), "", Nothing, Sign.Signed, "F4")
            Dim hw As New Length(Me, "h", $"Height of Web: D-2•{Tf}", Nothing, Sign.Signed, "F4")
            Dim Kc As New Dimensionless(Me, Html.Subscript("K", "c"), "Coeff Slend Unstiff Element: 0.35 < 4/(h/Tw)^0.5 < 0.76", Nothing, Sign.Signed, "F4")
            ' Refreshes FLambda, FLambdaP and FLambdaR, which the flange local buckling formulas
            ' read later.
            Dim Lambdaclass As String = FlangeClassification(True).Value
            Dim Mn_Compression As New Moment(Me, Html.SubscriptDouble("M", "n", "tfy"), "", Nothing, Sign.Signed, "F4")
            MomentFormat(Mn_Compression)
            Dim Rpt As New Dimensionless(Me, Html.Subscript("R", "pt"), "", Nothing, Sign.Signed, "F4")
            ' This is a placeholder result. MnResult is overwritten with the minimum of all four
            ' limit states at the end.
            Dim MnResult As New Moment(Me, Html.Subscript("M", "n"), $"Lessor of {MnY}, {MnY_LTB}, {Mn_LTB} and {Mn_Compression} (where applicable)", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Moment.From.KipInch(Math.Min(CDbl(MnY), CDbl(MnY_LTB)))}
            MomentFormat(MnResult)
            OutputPre?.AddLine($"{TitlePrefix}: Nominal Flexural Strength per AISC 360 Sec F4: (Strong Axis)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre?.Add(Zx.CubicInches, Sx.CubicInches)
            ' Caps Mp at 1.6·Fy·Sx. With Fy = 50 ksi and Sx = 88 in³ the cap is 7,040 kip-in, so
            ' Zx = 100 in³ (5,000 kip-in) is unaffected.
            If MpX.KipInch > (1.6 * Fy.KSI * Sx.CubicInches) Then
                MpX.KipInch.Value = 1.6 * Fy.KSI * Sx.CubicInches
            End If
            OutputPre?.Add(MpX, Ix.InchesToFourth, Iy, Iyc, cxc, cxt, Sxc, Sxt, MYC, hc)
            MomentFormat(MpX)
            ' This web classification writes WLambdaP and WLambdaR, which the Rpc and Rpt
            ' interpolations below read, so it must stay ahead of them.
            OutputPre.Add(WebClassification(True))


            'F4 Check for Nonslender Compact or Noncompact Web Plastification Factor (Compression Flange Yield)
            If (Iyc.InchesToFourth / Iy.InchesToFourth) > 0.23 Then
                ' With Iyc/Iy > 0.23, a web at or below λpw takes Rpc = Mp/Myc; above it, Rpc
                ' falls linearly toward 1 at λrw. Example: Mp/Myc = 1.111, hc/tw = 100, λp = 90.55
                ' and λr = 137.27 give (100 − 90.55)/46.72 ≈ 0.202 and Rpc ≈ 1.089.
                If (hc.Inches / Tw.Inches) <= WLambdaP.Places3 Then
                    Rpc.Places3.Value = (MpX.KipInch / MYC.KipInch)
                Else
                    Rpc.Places3.Value = (MpX.KipInch / MYC.KipInch) - ((MpX.KipInch / MYC.KipInch) - 1) * ((hc.Inches / Tw.Inches - WLambdaP.Places3) / (WLambdaR.Places3 - WLambdaP.Places3))
                    If Rpc.Places3 > MpX.KipInch Then Rpc.Places3.Value = CDbl(MpX.KipInch)
                    Rpc.Description = $"{MpX}/{MYC}-({MpX}/{MYC}-1)*(([λ-{WLambdaP})/({WLambdaR}-{WLambdaP}))<={MpX}/{MYC} [F4-9b]"
                    OutputPre?.Add(Rpc)
                End If
            Else
                ' A flange with Iyc/Iy ≤ 0.23 takes Rpc = 1.
                Rpc.Places3.Value = 1
                Rpc.Description = "Web Plast Fac:   1 [F4-10]"
                OutputPre?.Add(Rpc)
            End If

            OutputPre?.Add(MnY, Ry.Inches)

            ' For the same small Iyc/Iy, J is treated as zero in Lr, and C_Jo carries that zero.
            If (Iyc / Iy) <= 0.23 Then
                C_Jo.KipInch.Value = 0
                C_Jo.Description = $"Since {Iyc}/{Iy} <= 0.23 then take J as zero [F4-5]"
                OutputPre?.Add(J)
            End If
            OutputPre?.Add(Lb, ho, Cw, aw, rt)

            ' FL is 0.7·Fy when Sxt/Sxc ≥ 0.7, otherwise Fy·Sxt/Sxc floored at 0.5·Fy. Since Sxt
            ' equals Sxc here, the first branch is taken.
            If (Sxt / Sxc) >= 0.7 Then
                FL.PSI.Value = 0.7 * Fy.PSI
                FL.Description = $"Nom Comp Flg Stress:  0.7•{FySub}  [F4-6a]"
            Else
                FL.PSI.Value = Fy.PSI * Sxt / Sxc
                FL.Description = $"Nom Comp Flg Stress:  {FySub}•{Sxt}/{Sxc} >= 0.5•{FySub}  [F4-6b]"
                If FL < 0.5 * Fy.PSI Then FL.PSI.Value = 0.5 * Fy.PSI
            End If

            ' Computes Lr per F4-8 from rt, the J term in C_Jo and FL. With C_Jo at zero, the
            ' bracketed term becomes √(2.6·FL/E).
            Dim Lr = New Length(Me, Html.Subscript("L", "r"), "Limiting laterally unbraced length for lateral torsion-buckling [F4 - 8]", Nothing, Sign.Signed, "F4") With {.SetDefaultValue = Length.From.Inches(1.95 * rt.Inches * (E.PSI / Fy.PSI) * (C_Jo.KipInch / (Sx.CubicInches * ho.Inches) + ((C_Jo.KipInch / (Sx.CubicInches * ho.Inches)) ^ 2 + 6.76 * (FL.PSI / E.PSI) ^ 2) ^ 0.5) ^ 0.5)}

            OutputPre?.Add(FL, Lr, Lp)
            ' When Lb ≤ Lp there is no lateral-torsional buckling; the 9.0E+99 marker ensures it
            ' never governs the minimum.
            If Lb.Inches <= Lp.Inches Then
                OutputPre?.AddLine("Since Lb<=Lp then Lateral Torsional Buckling does not apply", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                MnY_LTB.KipInch.Value = 9.0E+99

            ElseIf (Lb.Inches <= Lr.Inches) And (Lp.Inches < Lb.Inches) Then
                ' Between Lp and Lr, the result is Cb times an interpolation from Rpc·Myc down to
                ' FL·Sxc, capped at Rpc·Myc.
                MnY_LTB.KipInch.Value = Cb.Places3 * (Rpc.Places3 * MYC.KipInch - (Rpc.Places3 * MYC.KipInch - FL.KSI * Sxc.CubicInches) * (Lb.Inches - Lp.Inches) / (Lr.Inches - Lp.Inches))
                If MnY_LTB.KipInch > Rpc.Places3 * MYC.KipInch Then
                    MnY_LTB.KipInch.Value = Rpc.Places3 * MYC.KipInch
                End If
                MnY_LTB.Description = $"Nom Mom Lat Tor Bcklg: Cb•({Rpc}•{MYC}-({Rpc}•{MYC}-{FL}•{Sxc})•({Lb}-{Lp})/({Lr}-{Lp})) [F4-2]"
                OutputPre?.Add(MnY_LTB)
            Else
                ' Beyond Lr, the Fcr·Sxc value assigned here is replaced two statements later.
                ' This branch's result is Cb times an interpolation from Mp toward 0.7·Fy·Sx,
                ' capped at Mp.
                OutputPre?.Add(Fcr_LTB)
                MnY_LTB.KipInch.Value = Fcr_LTB.PSI * Sxc.CubicInches
                If MnY_LTB.KipInch > Rpc.Places3 * MYC.KipInch Then
                    MnY_LTB.KipInch.Value = Rpc.Places3 * MYC.KipInch
                End If
                OutputPre?.Add(Cb)
                MnY_LTB.KipInch.Value = Cb.Places3 * (MpX.KipInch - (MpX.KipInch - 0.7 * Fy.KSI * Sx.CubicInches) * (Lb.Inches - Lp.Inches) / (Lr.Inches - Lp.Inches))
                If MnY_LTB.KipInch > MpX.KipInch Then MnY_LTB.KipInch.Value = CDbl(MpX.KipInch)
                MnY_LTB.Description = $"{Cb}•({MpX}-({MpX}-0.7•{FySub}•{Sx.CubicInches})•({Lb}-{Lp})/({Lr}-{Lp}))<={MpX} [F2-2]"
                OutputPre?.Add(MnY_LTB)
            End If
            MomentFormat(MnY_LTB)

            ' Flange local buckling depends on the flexure class. Compact flanges do not apply
            ' (9.0E+99). Noncompact flanges interpolate from Rpc·Myc toward FL·Sxc by (λ − λp)/(λr
            ' − λp). Slender flanges use 0.9·E·kc·Sxc/λ².
            If Lambdaclass = "Compact" Then
                OutputPre?.AddLine("Sections with Compact Flanges the Limit State of Local Buckling does not Apply", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Mn_LTB.KipInch.Value = 9.0E+99
            ElseIf Lambdaclass = "Noncompact" Then
                Mn_LTB.KipInch.Value = Rpc.Places3 * MYC.KipInch - (Rpc.Places3 * MYC.KipInch - FL.KSI * Sxc.CubicInches) * (FLambda.Places3 - FLambdaP.Places3) / (FLambdaR.Places3 - FLambdaP.Places3)
                Mn_LTB.Description = $"{Rpc}•{MYC}-({Rpc}•{MYC}-{FL}•{Sxc})•({FLambda}-{FLambdaP})/({FLambdaR}-{FLambdaP}) [F4-13]"
                OutputPre?.Add(Mn_LTB)
            Else
                hw.Inches.Value = D.Inches - 2 * Tf.Inches
                OutputPre?.Add(hw)
                ' kc = 4/√(h/tw); a result above 0.76 is set to 0.75, and one below 0.35 is set to
                ' 0.35. Example: h/tw = 36.67 gives 0.66, which is left as is.
                Kc.Places3.Value = 4 / (hw / Tw) ^ 0.5
                If Kc > 0.76 Then
                    Kc.Places3.Value = 0.75
                ElseIf Kc < 0.35 Then
                    Kc.Places3.Value = 0.35
                End If
                OutputPre?.Add(Kc)
                ' E in psi makes this a pound-inch value, so it is written through PoundInch.
                Mn_LTB.PoundInch.Value = 0.9 * E.PSI * Kc.Places3 * Sxc.CubicInches / FLambda.Places3 ^ 2
                Mn_LTB.Description = $"0.9•E•{Kc}•{Sxc} / {FLambda}{Html.Superscript("2")} [F4-14]"
                OutputPre?.Add(Mn_LTB)
            End If
            MomentFormat(Mn_LTB)

            ' Tension flange yielding applies only when Sxt < Sxc; otherwise it is marked 9.0E+99.
            If Sxt >= Sxc Then
                OutputPre?.AddLine("Since Sxt>Sxc the limit state of tension flange yielding does not apply", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Mn_Compression.KipInch.Value = 9.0E+99

            ElseIf Sxt < Sxc Then
                'F4-15 Limit state of tension flange yielding
                Dim Mytension As Double = Fy.KSI * Sxt.CubicInches
                ' Rpt mirrors Rpc, with the tension yield moment Fy·Sxt in place of Myc.
                If (Iyc / Iy) > 0.23 Then
                    If (hc / Tw) <= WLambdaP.Places3 Then
                        Rpt.Places3.Value = MpX.KipInch / Mytension
                    Else
                        Rpt.Places3.Value = MpX.KipInch / Mytension - (MpX.KipInch / Mytension - 1) * ((hc.Inches / Tw.Inches - WLambdaP.Places3) / (WLambdaR.Places3 - WLambdaP.Places3))
                        If Rpt > MpX.KipInch / Mytension Then Rpt.Places3.Value = MpX.KipInch / Mytension
                        Rpt.Description = $"Web Plast Fac: ({MpX}/{Mytension}-({MpX}/{Mytension}-1)•(({hc}/{Tw}-{WLambdaP})/({WLambdaR}-{WLambdaP}))<={MpX}/{Mytension} [F4-16b]"
                        OutputPre?.Add(Rpt)
                    End If
                Else
                    Rpt.Places3.Value = 1
                    Rpt.Description = "Web Plast Fac:   1 [F4-17]"
                    OutputPre?.Add(Rpt)
                End If
                Mn_Compression.KipInch.Value = Rpt * Mytension
                Mn_Compression.Description = $"{Rpt}•{Mytension}  [F4-15]"
                OutputPre?.Add(Mn_Compression)
            End If
            MomentFormat(Mn_Compression)


            ' MnY is recomputed from the final Rpc before the minimum is taken, since its starting
            ' value came from the placeholder Rpc.
            MnY.KipInch.Value = Rpc.Places3 * MYC.KipInch
            ' The result is the least of compression flange yielding, LTB, FLB and tension flange
            ' yielding. MnY is finite, so a 9.0E+99 marker can never be the result.
            MnResult.KipInch.Value = Math.Min(Math.Min(CDbl(MnY.KipInch), CDbl(MnY_LTB.KipInch)), Math.Min(CDbl(Mn_LTB.KipInch), CDbl(Mn_Compression.KipInch)))
            MomentFormat(MnResult)
            OutputPre?.Add(MnResult)
            Return MnResult
        Catch ex As Exception
            Return Units.Moment.From.KipInch(0)
        End Try
    End Function
    ''' <summary>
    ''' F5 I-Shapes with Slender Webs Bent About Major Axis. The sections here are symmetric about
    ''' that axis, so Sxc = Sxt = Sx and tension flange yielding [F5-10] does not govern. Cb is 1,
    ''' as in F2. Each critical stress is at most Fy, and Fy stands for a limit state that does not
    ''' apply, so Mn = Rpg•Min(Fy, LTB, FLB)•Sx is the least of F5-1, F5-2 and F5-7.
    ''' </summary>
    Private Function F5() As Moment
        ' Reading the flange classification here also refreshes FLambda, FLambdaP and FLambdaR for
        ' the FLB branch below.
        Try
            Dim FlangeClass As String = FlangeClassification(True).Value
            Dim hc As New Length(Me, Html.Subscript("h", "c"), $"Height of Web: {D}-2•{Tf}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Length.From.Inches(D.Inches - 2 * Tf.Inches)}
            ' Computes aw = hc·tw/(bf·tf), capped at 10. Example: hc = 11 in, tw = 0.3 in, bf = 8
            ' in and tf = 0.5 in give 3.3/4 = 0.825.
            Dim aw As New Dimensionless(Me, Html.Subscript("a", "w"), $"{hc}•{Tw}/({Bf}•{Tf}) ≤ 10 {Equation("F4-12")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Dimensionless.From.Places3(Math.Min(10, hc.Inches * Tw.Inches / (Bf.Inches * Tf.Inches)))}
            ' Rpg reduces the strength for a slender web and is capped at 1. Example: aw = 0.825,
            ' hc/tw = 200 and 5.7√(E/Fy) = 137.27 give 1 − 0.00057 × 62.7 ≈ 0.964.
            Dim Rpg As New Dimensionless(Me, Html.Subscript("R", "pg"), $"1-{aw}/(1200+300•{aw})•({hc}/{Tw}-5.7•({E}/{Fy}){"".SquareRoot}) ≤ 1 {Equation("F5-6")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Dimensionless.From.Places3(Math.Min(1, 1 - aw.Value / (1200 + 300 * aw.Value) * (hc.Inches / Tw.Inches - 5.7 * (E.PSI / Fy.PSI) ^ 0.5)))}
            Dim rt As New Length(Me, Html.Subscript("r", "t"), $"{Bf}/(12•(1+{aw}/6)){"".SquareRoot} {Equation("F4-11")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Length.From.Inches(Bf.Inches / (12 * (1 + aw.Value / 6)) ^ 0.5)}
            Dim Lp As New Length(Me, Html.Subscript("L", "p"), $"1.1•{rt}•({E}/{Fy}){"".SquareRoot} {Equation("F4-7")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Length.From.Inches(1.1 * rt.Inches * (E.PSI / Fy.PSI) ^ 0.5)}
            ' Computes Lr = π·rt·√(E/0.7Fy). Example: rt = 2.17 in at Fy = 50 ksi gives about 196
            ' in, against Lp ≈ 57 in.
            Dim Lr As New Length(Me, Html.Subscript("L", "r"), $"π•{rt}•({E}/(0.7•{Fy})){"".SquareRoot} {Equation("F5-5")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Length.From.Inches(Math.PI * rt.Inches * (E.PSI / (0.7 * Fy.PSI)) ^ 0.5)}
            Dim FcrLtb As New Stress(Me, Html.Subscript("F", "cr,ltb"), "", Nothing, Sign.Signed, "F5")
            ' The LTB stress depends on the zone: Fy up to Lp (so it cannot govern), a linear drop
            ' to 0.7·Fy at Lr, and π²E/(Lb/rt)² beyond. Example: Lb = 120 in with Lp = 57.4 in and
            ' Lr = 195.8 in gives a ratio of 0.452 and Fcr ≈ 50 − 15 × 0.452 ≈ 43.2 ksi.
            If Lb.Inches <= Lp.Inches Then
                FcrLtb.PSI.Value = Fy.PSI
                FcrLtb.Description = $"Since {Lb}≤{Lp}: LTB N/A"
            ElseIf Lb.Inches <= Lr.Inches Then
                FcrLtb.PSI.Value = Fy.PSI - 0.3 * Fy.PSI * (Lb.Inches - Lp.Inches) / (Lr.Inches - Lp.Inches)
                FcrLtb.Description = $"{Fy}-0.3•{Fy}•({Lb}-{Lp})/({Lr}-{Lp}) {Equation("F5-3")}"
            Else
                FcrLtb.PSI.Value = 9.869604401089358 * E.PSI / (Lb.Inches / rt.Inches) ^ 2
                FcrLtb.Description = $"π{Html.Superscript("2")}•{E}/({Lb}/{rt}){Html.Superscript("2")} {Equation("F5-4")}"
            End If
            Dim FcrFlb As New Stress(Me, Html.Subscript("F", "cr,flb"), "", Nothing, Sign.Signed, "F5")
            Dim FlbEntries As New Entries
            ' The FLB stress is Fy for Compact flanges, a linear drop to 0.7·Fy across the
            ' noncompact range, and 0.9·E·kc/λ² for slender flanges.
            If FlangeClass = "Compact" Then
                FcrFlb.PSI.Value = Fy.PSI
                FcrFlb.Description = "Compact Flange: FLB N/A"
            ElseIf FlangeClass = "Noncompact" Then
                FcrFlb.PSI.Value = Fy.PSI - 0.3 * Fy.PSI * (FLambda.Value - FLambdaP.Value) / (FLambdaR.Value - FLambdaP.Value)
                FcrFlb.Description = $"{Fy}-0.3•{Fy}•({FLambda}-{FLambdaP})/({FLambdaR}-{FLambdaP}) {Equation("F5-8")}"
                FlbEntries.Add(FLambdaP, FLambda, FLambdaR)
            Else
                ' kc is 4/√(h/Tw) held within 0.35 to 0.76, as in F3.
                Dim Kc As New Dimensionless(Me, Html.Subscript("K", "c"), $"0.35 ≤ 4/({hc}/{Tw}){"".SquareRoot} ≤ 0.76", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Dimensionless.From.Places3(Math.Max(0.35, Math.Min(4 / (hc.Inches / Tw.Inches) ^ 0.5, 0.76)))}
                FcrFlb.PSI.Value = 0.9 * E.PSI * Kc.Value / FLambda.Value ^ 2
                FcrFlb.Description = $"0.9•{E}•{Kc}/{FLambda}{Html.Superscript("2")} {Equation("F5-9")}"
                FlbEntries.Add(FLambda, Kc)
            End If
            Dim OutputPre As New ClsOutput_Collection
            OutputPre.AddLine($"{TitlePrefix}: Nominal Strong Flexural Strength per AISC 360 Sec F5:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("LTB = Lateral Torsional Buckling, FLB = Flange Local Buckling, N/A = Not Applicable", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim MnEntries As New Entries From {hc, aw, Rpg, rt, Lp, Lr, FcrLtb}
            MnEntries.AddRange(FlbEntries)
            MnEntries.Add(FcrFlb)
            ' The three stresses are compared in ksi, so Rpg × stress × Sx comes out in
            ' kip-inches.
            Dim Mn = KipInch2Column(New Moment(Me, Html.Subscript("M", "n"), $"{Rpg}•Min({Fy}, {FcrLtb}, {FcrFlb})•{Sx} {Equation("F5-1")}, {Equation("F5-2")}, {Equation("F5-7")}", Nothing, Sign.Signed, "F5") With {.SetDefaultValue = Moment.From.KipInch(Rpg.Value * Math.Min(CDbl(Fy.KSI), Math.Min(CDbl(FcrLtb.KSI), CDbl(FcrFlb.KSI))) * Sx.CubicInches), .OutputPre = OutputPre, .EntriesPre = MnEntries, .TwoColumns = True})
            Return Mn
        Catch ex As Exception
            Return Units.Moment.From.KipInch(0)
        End Try
    End Function
    ''' <summary>
    ''' These hold the moduli chosen by the latest F6 call, which F6_Yield and F6_FLB read. They
    ''' stay set on the object afterwards, so F9_Yield's call with Sy and Zy leaves those in place
    ''' until the next F6 call.
    ''' </summary>
    Private Property F6_S As Volume
    Private Property F6_Z As Volume
    ''' <summary>
    ''' Computes minor-axis strength as the smaller of yielding and flange local buckling, each
    ''' dropped when zero; F6_FLB returns 0 for compact flanges. Without arguments, the moduli are
    ''' Sv and Zv.
    ''' </summary>
    Private Function F6(Optional _S As Volume = Nothing, Optional _Z As Volume = Nothing) As Moment
        Try
            F6_S = If(_S Is Nothing, Sv, _S)
            F6_Z = If(_Z Is Nothing, Zv, _Z)
            Dim ValuesList As New List(Of Double)
            Dim YieldStrength As Moment = F6_Yield()
            If YieldStrength.Value.IsNotZero Then ValuesList.Add(YieldStrength.PoundInch)
            Dim LocalBuckling As Moment = F6_FLB()
            If LocalBuckling.Value.IsNotZero Then ValuesList.Add(LocalBuckling.PoundInch)
            Dim OutputPre As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix}: Nominal Weak Flexural Strength per AISC 360 Sec F6:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("FLB = Flange Local Buckling", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim MnWeak As New Moment(Me, Html.Subscript("M", "n"), $"Nom Flex Strength: Min({YieldStrength},{LocalBuckling})", Nothing, Sign.Signed, "F6") With {.SetDefaultValue = Moment.From.PoundInch(ValuesList.Min), .OutputPre = OutputPre, .EntriesPre = New Entries From {YieldStrength, LocalBuckling}}
            MnWeak.OutputPre = OutputPre
            Return KipInch2Column(MnWeak)
        Catch ex As Exception
            Return Units.Moment.From.KipInch(0)
        End Try

    End Function
    ''' <summary>
    ''' Computes Mn = min(Fy·Z, 1.6·Fy·S). Example: Fy = 50 ksi, Z = 30 in³ and S = 20 in³ give
    ''' min(1,500, 1,600) = 1,500 kip-in.
    ''' </summary>
    Private Function F6_Yield() As Moment
        Dim S = If(F6_S Is Nothing, Sv, F6_S)
        Dim z = If(F6_Z Is Nothing, Zv, F6_Z)

        Dim MpyC As New Moment(Me, Html.Subscript("M", "pz"), $"Moment: {Fy}•{z} {Equation("F6-1")}", Nothing, Sign.Signed, "F6_Yield") With {.SetDefaultValue = Units.Moment.From.KipInch(Fy.KSI * z.CubicInches)}
        Dim MpyT As New Moment(Me, Html.Subscript("M", "ps"), $"Moment Limit: 1.6•{Fy}•{S} {Equation("F6-1")}", Nothing, Sign.Signed, "F6_Yield") With {.SetDefaultValue = Units.Moment.From.KipInch(1.6 * Fy.KSI * S.CubicInches)}
        Dim Mny As New Moment(Me, Html.Subscript("M", "ny"), $"Yield: Min({MpyC},{MpyT}) {Equation("F6-1")}", Nothing, Sign.Signed, "F6_Yield") With {.SetDefaultValue = Units.Moment.From.KipInch(Math.Min(CDbl(MpyC.KipInch), CDbl(MpyT.KipInch)))}
        Return Mny
    End Function

    ''' <summary>
    ''' Handles flange local buckling about the minor axis. Noncompact flanges interpolate from the
    ''' yield moment toward 0.7·Fy·S by (λ − λp)/(λr − λp). Slender flanges use S times Fcr =
    ''' 0.69E/(b/tf)². Any other class returns 0. Example: b/tf = 16 with E = 29,000 ksi gives Fcr ≈
    ''' 78.2 ksi.
    ''' </summary>
    Private Function F6_FLB() As Moment
        Dim FLB = New Moment(Me, Html.Subscript("M", "FLB"), "", Nothing, Sign.Signed, "F6_FLB")
        Dim S = If(F6_S Is Nothing, Sv, F6_S)
        Dim Mnw As Moment = F6_Yield()
        ' The classification call refreshes the FLambda values that the Noncompact ratio reads.
        Dim LambdaClass As String = FlangeClassification(True).Value
        Select Case LambdaClass
            Case "Noncompact"
                Dim Ratio As New Dimensionless(Me, Html.Subscript("λ", "ratio"), $"({Lb}-{FLambdaP})/({FLambdaR}-{FLambdaP})", Nothing, Sign.Signed, "F6_FLB") With {.SetDefaultValue = Dimensionless.From.Places3((FLambda.Value - FLambdaP.Value) / (FLambdaR.Value - FLambdaP.Value))}
                FLB.KipInch.Value = Mnw.KipInch - (Mnw.KipInch - 0.7 * Fy.KSI * S.CubicInches) * Ratio.Value
                FLB.Description = $"{Mnw}-({Mnw}-0.7•{Fy}•{S})•{Ratio} {Equation("F6-2")}"
                FLB.EntriesPre.Add(Ratio)
            Case "Slender"
                Dim b As New Length(Me, "b", "", Nothing, Sign.Signed, "F6_FLB")
                ' I-beams use half the flange width as b; channels and every other shape use the
                ' full Bf.
                If _Shape.In("IBEAM") Then
                    b.Inches.Value = Bf.Inches / 2
                    b.Description = $"Half Flange Width: {Bf}/2"
                Else
                    b.Inches.Value = Bf.Inches
                    b.Description = $"Flange Width: {Bf}"
                End If

                Dim Fcr As New Stress(Me, Html.Subscript("F", "cr"), $"0.69•{E}/({b}/{Tf}){"".Squared} {Equation("F6-4")}", Nothing, Sign.Signed, "F6_FLB") With {.SetDefaultValue = Stress.From.PSI(0.69 * E.PSI / (b.Inches / Tf.Inches) ^ 2)}
                FLB.KipInch.Value = Fcr.KSI * S.CubicInches
                FLB.Description = $"Nom Flex Strength: {Fcr}•{S} {Equation("F6-3")}"
                FLB.EntriesPre.Add(b, Fcr)
            Case Else
                FLB.KipInch.Value = 0
                FLB.Description = "Flanges Compact, Doesn't Apply"

        End Select
        Return KipInch2Column(FLB)
    End Function
    ''' <summary>
    ''' Flexural Strength of Tees and Double Angles
    ''' </summary>
    ''' <param name="XAxis">If x axis value then it is strong else it is weak</param>
    Public Function F9(XAxis As Boolean) As Moment
        ' Handles bending about either axis. Yielding always counts, and LTB, FLB and WLB join the
        ' minimum only when nonzero. About the weak axis, FLB and WLB return 0, so the weak result
        ' is the smaller of yielding (through F6) and LTB.
        Try
            'Get Flexural Limit States
            Dim NominalValuesList As New List(Of Double)
            Dim MnYeild As Moment = F9_Yield(XAxis)
            NominalValuesList.Add(MnYeild.PoundInch)
            Dim MNLTB As Moment = F9_LTB(XAxis)
            If MNLTB.Value.IsNotZero Then NominalValuesList.Add(MNLTB.PoundInch)
            Dim MNFlb As Moment = F9_FLB(XAxis)
            If MNFlb.Value.IsNotZero Then NominalValuesList.Add(MNFlb.PoundInch)
            Dim MNWlb As Moment = F9_WLB(XAxis)
            If MNWlb.Value.IsNotZero Then NominalValuesList.Add(MNWlb.PoundInch)
            Dim OutputPre As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix} Nominal {If(XAxis, "Strong", "Weak")} Flexural Strength per AISC 360 Sec F9:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("LTB = Lateral Torsional Buckling, FLB = Flange Lateral Buckling, WLB = Web Lateral Buckling", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim MNFlex As New Moment(Me, Html.Subscript("M", "n"), $"Min({MnYeild}, {MNLTB}, {MNWlb}, {MNFlb})", Nothing, Sign.Signed, "F9") With {.SetDefaultValue = Moment.From.PoundInch(NominalValuesList.Min), .SetDefaultKipFt_KNm = True, .EntriesPre = New Entries From {MnYeild, MNLTB, MNFlb, MNWlb}, .OutputPre = OutputPre}
            MomentFormat(MNFlex)
            Return MNFlex
        Catch ex As Exception
            Return Units.Moment.From.KipFoot(0)
        End Try
    End Function
    ''' <summary>
    ''' Computes the elastic LTB moment. On the strong axis, B = ±2.3(d/Lb)√(Iy/J) and Mcr =
    ''' 1.95E/Lb × √(Iy·J) × (B + √(1 + B²)), where Positive picks the sign of B. On the weak axis,
    ''' Mcr = π/Lb × √(E·Ix·G·J). Example: d = 6 in, Lb = 120 in, Iy = 2 in⁴ and J = 0.5 in⁴ give B
    ''' = 0.23, so the bracket is 1.256 for a positive B and 0.796 for a negative one.
    ''' </summary>
    Private Function F9_Mcr(XAxis As Boolean, Positive As Boolean) As Moment
        If XAxis Then
            Dim Sign = New Dimensionless(Me, $"{If(Positive, "", "-")}", "", Nothing, PublicConst.Sign.Signed, "F9_Mcr") With {.SetDefaultValue = Dimensionless.From.All(If(Positive, 1, -1))}
            Dim B As Dimensionless = New Dimensionless(Me, "B", $"{Sign}2.3•({D}/{Lb})•({Iy}/{J}){"".SquareRoot} {Equation("F9-11")}", Nothing, PublicConst.Sign.Signed, "F9_Mcr") With {.SetDefaultValue = Dimensionless.From.Places3(Sign.Value * 2.3 * (D.Inches / Lb.Inches) * (Iy.InchesToFourth / J.InchesToFourth) ^ (1 / 2))}
            Dim B0 As New Dimensionless(Me, Html.Subscript("B", "0"), $"{B}+(1+{B.Squared}){"".SquareRoot}", Nothing, PublicConst.Sign.Signed, "F9_Mcr") With {.SetDefaultValue = Dimensionless.From.All(B.Places3 + (1 + B.Places3 ^ 2) ^ 0.5)}
            Dim Mcr As New Moment(Me, Html.Subscript("M", "cr"), $"(1.95•{E}/{Lb})•({Iy}•{J}){"".SquareRoot}•{B0} {Equation("F9-10")}", Nothing, PublicConst.Sign.Signed, "F9_Mcr") With {.SetDefaultValue = Moment.From.PoundInch(1.95 * E.PSI / Lb.Inches * (Iy.InchesToFourth * J.InchesToFourth) ^ (1 / 2) * B0.Value), .EntriesPre = New Entries From {B, B0, Lb}}
            Return KipInch2Column(Mcr)
        Else
            Dim Mcr As New Moment(Me, Html.Subscript("M", "cr"), $"(π/{Lb})•({E}•{Ix}•{G}*{J}){"".SquareRoot} {Equation("C-F9-3")}", Nothing, PublicConst.Sign.Signed, "F9_Mcr") With {.SetDefaultValue = Moment.From.PoundInch(Math.PI / Lb.Inches * (E.PSI * Ix.InchesToFourth * G.PSI * J.InchesToFourth) ^ 0.5)}
            Return KipInch2Column(Mcr)
        End If

    End Function
    ''' <summary>
    ''' Computes Fy·Sx in pound-inches, the strong-axis yield moment shared by the F9 methods.
    ''' </summary>
    Private Function F9_My() As Moment
        Dim My As New Moment(Me, Html.Subscript("M", "y"), $"Yield Moment: {Fy}•{Sx} {Equation("F9-3")}", Nothing, Sign.Signed, "F9_My") With {.SetDefaultValue = Units.Moment.From.PoundInch(Fy.PSI * Sx.CubicInches), .SetDefaultKipIn_KNcm = True}
        MomentFormat(My)
        Return My
    End Function
    ''' <summary>
    ''' On the strong axis, a tee whose loads put it in compression (per IsCompression) takes Mp =
    ''' My; otherwise it takes the smaller of My and Fy·Zmax. Any other shape here takes 1.5·My. The
    ''' weak axis delegates to F6 with Sy and Zy. IsCompression reads the loads, so SetActualLoads
    ''' must have run first, as it does in H1.
    ''' </summary>
    Private Function F9_Yield(XAxis As Boolean) As Moment
        Dim Mny As New Moment(Me, Html.Subscript("M", "ny"), "", Nothing, Sign.Signed, "F9_Yield")
        Dim Myield As Moment = F9_My()
        Dim Mp As New Moment(Me, Html.Subscript("M", "p"), "", Nothing, Sign.Signed, "F9_Yield")
        If XAxis Then
            Select Case Shape
                Case "TEE"
                    If IsCompression() Then
                        Mp.KipInch.Value = Myield.KipInch
                        Mp.Description = $"Nom Flex Moment: {Myield} {Equation("F9-4")}"
                        Mp.EntriesPre.Add(Myield)
                    Else
                        Dim My0 As New Moment(Me, Html.Subscript("M", "p0"), $"Nom Flex Moment: {Fy}•{Zmax} {Equation("F9-2")}", Nothing, Sign.Signed, "F9_Yield") With {.SetDefaultValue = Units.Moment.From.PoundInch(Fy.PSI * Zmax.CubicInches)}
                        Mp.Description = $"Nom Flex Mom: Min({Myield},{My0}) {Equation("F9-2")}"
                        Mp.PoundInch.Value = Math.Min(CDbl(Myield.PoundInch), CDbl(My0.PoundInch))
                        Mp.EntriesPre.Add(Myield, My0)
                    End If
                Case Else
                    Mp.Description = $"Nom Flex Moment: 1.5•{Myield} {Equation("F9-5")}"
                    Mp.PoundInch.Value = 1.5 * Myield.PoundInch
                    Mp.EntriesPre.Add(Myield)
            End Select
            Mny.KipInch.Value = Mp.KipInch
            Mny.Description = $"{Mp} {Equation("F9-1")}"
            Mny.EntriesPre.Add(Mp)
        Else
            Mny.Description = $"Per Commentary {Ref.Sec}F9: Use {Ref.Sec}F6"
            Mny.KipInch.Value = F6(Sy, Zy).KipInch
        End If
        MomentFormat(Mny)
        Return Mny
    End Function


    ''' <summary>
    ''' On the strong axis, the result is the lesser of My and the Mcr from the negative-B case. On
    ''' the weak axis, with My = Fy·Sy, a ratio My/Mcr ≤ 1 gives (1.92 − 1.17√ratio)·My capped at
    ''' 1.5·My, and a larger ratio gives (0.92 − 0.17·Mcr/My)·Mcr. Example: a ratio of 0.5 gives
    ''' (1.92 − 0.827)·My ≈ 1.09·My.
    ''' </summary>
    Private Function F9_LTB(XAxis As Boolean) As Moment
        Dim MNLTB As New Moment(Me, Html.Subscript("M", "LTB"), "", Nothing, Sign.Signed, "F9_LTB")
        Dim My As Moment = F9_My()
        If XAxis Then
            Dim McrPos As Moment = F9_Mcr(XAxis, False)
            MNLTB.Description = $"LTB: Min({McrPos},{My}) {Equation("F9-13")}"
            MNLTB.KipInch.Value = Math.Min(CDbl(McrPos.KipInch), CDbl(My.KipInch))
            MNLTB.EntriesPre.Add(McrPos)
        Else
            Dim Mcr As Moment = New Moment(Me, Html.Subscript("M", "cr"), $"(π/{Lb})•({E}•{Ix}•{G}•{J}){"".SquareRoot}{Equation("C-F9-3")}", Nothing, Sign.Signed, "F9_LTB") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.PI / Lb.Inches * (E.PSI * Ix.InchesToFourth * G.PSI * J.InchesToFourth) ^ 0.5)}
            MomentFormat(Mcr)

            ' My is overwritten with the weak-axis value Fy·Sy before the ratio is formed; the
            ' F9_My call above only supplied the object.
            My.PoundInch.Value = Fy.PSI * Sy.CubicInches
            My.Description = $"Yield Moment: {Fy}•{Sy} {Equation("F9-3")}"
            Dim MRatio = New Dimensionless(Me, Html.Subscript("λ", "M"), $"Ratio: {My}/{Mcr}", Nothing, Sign.Signed, "F9_LTB") With {.SetDefaultValue = Dimensionless.From.All(My.PoundInch / Mcr.PoundInch)}

            If (My.KipInch / Mcr.KipInch) <= 1 Then
                MNLTB.KipInch.Value = (1.92 - 1.17 * (My.KipInch / Mcr.KipInch) ^ 0.5) * My.KipInch
                If MNLTB.KipInch > 1.5 * My.KipInch Then
                    MNLTB.KipInch.Value = (1.5 * My.KipInch)
                    MNLTB.Description = $"(1.92-1.17•{MRatio.SquareRoot})•{My} {Equation("F10-2")}"
                End If
            Else
                MNLTB.KipInch.Value = (0.92 - 0.17 * Mcr.KipInch / My.KipInch) * Mcr.KipInch
                MNLTB.Description = $"(0.92-0.17•{MRatio.SquareRoot})•{Mcr} {Equation("F10-3")}"
            End If
            MNLTB.EntriesPre.Add(Mcr, MRatio)
        End If
        MomentFormat(MNLTB)
        Return MNLTB
    End Function
    ''' <summary>
    ''' Applies on the strong axis only. Compact flanges give 0 (dropped by F9). Noncompact flanges
    ''' interpolate from Mp toward 0.7·Fy·Sxc, capped at 1.6·My. Slender flanges use
    ''' 0.7·E·Sxc/(bf/2tf)². Sxc = Ix/(D/2) is held in a Length object but used as a section
    ''' modulus. The weak axis returns 0.
    ''' </summary>
    Private Function F9_FLB(XAxis As Boolean) As Moment
        Dim My As Moment = F9_My()
        Dim FLB As New Moment(Me, Html.Subscript("M", "FLB"), "", Nothing, Sign.Signed, "F9_FLB")

        If XAxis Then
            ' The classification call refreshes FLambda, FLambdaP and FLambdaR for the Noncompact
            ' formula.
            Dim LambdaClass As String = FlangeClassification(True).Value

            Dim Cxc As New Length(Me, Html.Subscript("c", "xc"), $"Dist Centroid to Outer Fiber: {D}/2", Nothing, Sign.Signed, "F9_FLB") With {.SetDefaultValue = Length.From.Inches(D.Inches / 2)}
            Dim Sxc As New Length(Me, Html.Subscript("S", "xc"), $"Sec Mod Referred to Comp Flg: {Ix} / {Cxc}", Nothing, Sign.Signed, "F9_FLB") With {.SetDefaultValue = Length.From.Inches(Ix.InchesToFourth / Cxc.Inches)}
            If LambdaClass = "Compact" Then
                FLB.KipInch.Value = 0
                FLB.Description = "FLB: Compact Flanges so N/A"
            ElseIf LambdaClass = "Noncompact" Then
                FLB.KipInch.Value = Mp.KipInch - (Mp.KipInch - 0.7 * Fy.KSI * Sxc.Inches) * (FLambda.Places3 - FLambdaP.Places3) / (FLambdaR.Places3 - FLambdaP.Places3)
                If FLB.KipInch > 1.6 * My.KipInch Then FLB.KipInch.Value = (1.6 * My.KipInch)
                FLB.Description = $"FLB: {Mp}-({Mp}-0.7•{Fy}•{Sxc})•({FLambda}-{FLambdaP})/({FLambdaR}-{FLambdaP})<=1.6•{My} {Equation("F9-14")}"
            Else
                FLB.PoundInch.Value = 0.7 * E.PSI * Sxc.Inches / (Bf.Inches / (2 * Tf.Inches)) ^ 2
                FLB.Description = $"FLB: 0.7•{E}•{Sxc}/({Bf}/(2•{Tf}))^2 [F9-15]"
            End If
        Else
            FLB.KipInch.Value = 0
            FLB.Description = "FLB Not Applicable for Weak"
        End If

        MomentFormat(FLB)
        Return FLB
    End Function
    'Web Local Buckling
    Private Function F9_WLB(About_Major_Axis As Boolean) As Moment
        Dim WLB = New Moment(Me, Html.Subscript("M", "WLB"), "", Nothing, Sign.Signed, "F9_WLB")
        If About_Major_Axis Then
            Dim Elambda As New Dimensionless(Me, "ε", $"Ratio of {D}/{Tw}", Nothing, Sign.Signed, "F9_WLB") With {.SetDefaultValue = Dimensionless.From.Places3(D.Inches / Tw.Inches)}
            Dim ELambdaCmpct As New Dimensionless(Me, Html.Subscript("ε", "lwr"), $"Lower Limit: 0.84•({E}/{Fy}){"".SquareRoot}", Nothing, Sign.Signed, "F9_WLB") With {.SetDefaultValue = Dimensionless.From.Places3(0.84 * (E.PSI / Fy.PSI) ^ 0.5)}
            Dim ElambdaUprCmpt As New Dimensionless(Me, Html.Subscript("ε", "upr"), $"Upper Limit: 1.52•({E}/{Fy}){"".SquareRoot}", Nothing, Sign.Signed, "F9_WLB") With {.SetDefaultValue = Dimensionless.From.Places3(1.52 * (E.PSI / Fy.PSI) ^ 0.5)}
            ' The description is written for the first zone and replaced in the other two.
            Dim Fcr = New Stress(Me, Html.Subscript("F", "cr"), $"Since {Elambda}≤{ELambdaCmpct}: {Fy}", Nothing, Sign.Signed, "F9_WLB") With {.SetDefaultKsiMPa = True}

            If Elambda.Places3 <= ELambdaCmpct.Places3 Then 'Full tensile yield stress can be developed
                Fcr.PSI.Value = Fy.PSI
            ElseIf Elambda > ElambdaUprCmpt Then 'Web buckling in the elastic range
                Fcr.PSI.Value = 1.52 * E.PSI / (D.Inches / Tw.Inches) ^ 2
                Fcr.Description = $"{Elambda}>{ElambdaUprCmpt}: 1.52•{E}/({D}/{Tw}){"".Squared}"
            Else 'Web buckling within the transition range
                Fcr.PSI.Value = (1.43 - 0.515 * (D.Inches / Tw.Inches) * (Fy.PSI / E.PSI) ^ 0.5) * Fy.PSI
                Fcr.Description = $"{ELambdaCmpct}<{Elambda}≤{ElambdaUprCmpt}: [1.43-0.515•({D}/{Tw})•({Fy}/{E}){"".SquareRoot}]•{Fy}"
            End If

            WLB.PoundInch.Value = Fcr.PSI * Sx.CubicInches
            WLB.Description = $"WLB: {Fcr}•{Su} {Equation("F9-16")}"
            WLB.EntriesPre.Add(Elambda, ELambdaCmpct, ElambdaUprCmpt, Fcr)
        Else
            WLB.KipInch.Value = 0
            WLB.Description = "N/A for Weak Bending"
        End If
        MomentFormat(WLB)
        Return WLB

    End Function

    ''' <summary>
    ''' Handles single angles; IsTangentAxis receives FlexuralStrength's major-axis flag. Yielding
    ''' always counts, while LTB and leg local buckling join the minimum only when nonzero. For the
    ''' other axis, both of those return early without computing a value.
    ''' </summary>
    Private Function F10(IsTangentAxis As Boolean) As Moment
        'F10-1
        Try
            'Get Flexural Limit States
            Dim NominalValuesList As New List(Of Double)
            Dim MnYeild As Moment = F10_Yield(IsTangentAxis)
            NominalValuesList.Add(MnYeild.PoundInch)
            Dim MNLTB As Moment = F10_LTB(IsTangentAxis)
            If MNLTB.Value.IsNotZero Then NominalValuesList.Add(MNLTB.PoundInch)
            Dim MNLLB As Moment = F10_LLB(IsTangentAxis)
            If MNLLB.Value.IsNotZero Then NominalValuesList.Add(MNLLB.PoundInch)
            Dim OutputPre As New ClsOutput_Collection
            OutputPre?.AddLine($"{TitlePrefix} Nominal {If(IsTangentAxis, "Strong", "Weak")} Flexural Strength per AISC 360 Sec F10:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputPre.AddLine("LTB = Lateral Torsional Buckling, LLB = Leg Local Buckling", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Dim MNFlex = KipInch2Column(New Moment(Me, Html.Subscript("M", "n"), $"Min({MnYeild}, {MNLTB}, {MNLLB})", Nothing, Sign.Signed, "F10") With {.SetDefaultValue = Moment.From.PoundInch(NominalValuesList.Min), .OutputPre = OutputPre, .EntriesPre = New Entries From {MnYeild, MNLTB, MNLLB}})
            Return MNFlex
        Catch ex As Exception
            Return Units.Moment.From.KipFoot(0)
        End Try
    End Function
    ''' <summary>
    ''' Computes the yield moment Fy·S, using Su for the tangent axis and Sv for the other.
    ''' </summary>
    Private Function F10_My(IsTangentAxis As Boolean) As Moment
        Dim S = If(IsTangentAxis, Su, Sv)
        Dim My = New Moment(Me, Html.Subscript("M", "y"), $"Yield Moment: {Fy}•{S} {Equation("F10-1")}", Nothing, Sign.Signed, "F10_My") With {.SetDefaultValue = Units.Moment.From.PoundInch(Fy.PSI * S.CubicInches)}
        Return My
    End Function
    ''' <summary>
    ''' Computes Mn = 1.5·My.
    ''' </summary>
    Private Function F10_Yield(IsTangentAxis As Boolean) As Moment
        Dim MyT = F10_My(IsTangentAxis)
        Dim My = New Moment(Me, Html.Subscript("M", "ny"), $"1.5•{MyT} {Equation("F10-1")}", Nothing, Sign.Signed, "F10_Yield") With {.SetDefaultValue = Units.Moment.From.PoundInch(1.5 * MyT.PoundInch), .EntriesPre = New Entries From {KipInch2Column(MyT)}, .TwoColumns = True}
        Return KipInch2Column(My)
    End Function
    ''' <summary>
    ''' Applies to the tangent axis only: γ = 4.4·bw·rv/(Lb·t), γ1 = √(1 + γ²) + γ and Mcr =
    ''' 9·E·A·rv·t·Cb·γ1/(8·Lb). Example: γ = 0.3 gives γ1 = 1.044 + 0.3 = 1.344, while the negated
    ''' γ gives 0.744, so the negated case is smaller.
    ''' </summary>
    Private Function F10_Mcr(IsTangentAxis As Boolean) As Moment

        If IsTangentAxis Then

            Dim Cb As New Dimensionless(Me, Html.Subscript("C", "b"), "Taken as 1.0", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Dimensionless.From.Places3(1)}
            Dim Gamma As New Dimensionless(Me, "γ", $"4.4•{Bw}•{Rv}/({Lb}•{T})", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Dimensionless.From.All(4.4 * Bw.Inches * Rv.Inches / (Lb.Inches * T.Inches))}
            Dim Gamma1 = New Dimensionless(Me, Html.Subscript("γ", "1"), $"(1+{Gamma.Squared}){"".SquareRoot}+{Gamma}", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Dimensionless.From.All((1 + Gamma.Value ^ 2) ^ 0.5 + Gamma.Value)}
            Dim Mcr As New Moment(Me, Html.Subscript("M", "cr"), $"9•{E}•{A}•{Rv}•{T}•{Cb}•{Gamma1}/(8•{Lb}) {Equation("F10-4")}", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Moment.From.PoundInch(9 * E.PSI * A.SquareInches * Rv.Inches * T.Inches * Cb.Value / (8 * Lb.Inches) * Gamma1.Value), .EntriesPre = New Entries From {Cb, Gamma, Gamma1, Rv}}
            'Same check with the moment reversed, the lesser value governs.
            Dim GammaNeg As New Dimensionless(Me, "γ", $"4.4•-{Bw}•{Rv}/({Lb}•{T})", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Dimensionless.From.All(4.4 * (-1) * Bw.Inches * Rv.Inches / (Lb.Inches * T.Inches))}

            Dim Gamma1Neg = New Dimensionless(Me, Html.Subscript("γ", "1"), $"(1+{GammaNeg.Squared}){"".SquareRoot}+{GammaNeg}", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Dimensionless.From.All((1 + GammaNeg.Value ^ 2) ^ 0.5 + GammaNeg.Value)}
            Dim McrNeg As New Moment(Me, Html.Subscript("M", "cr"), $"9•{E}•{A}•{Rv}•{T}•{Cb}•{Gamma1Neg}/(8•{Lb}) {Equation("F10-4")}", Nothing, Sign.Signed, "F10_Mcr") With {.SetDefaultValue = Moment.From.PoundInch(9 * E.PSI * A.SquareInches * Rv.Inches * T.Inches * Cb.Value / (8 * Lb.Inches) * Gamma1Neg.Value), .EntriesPre = New Entries From {Cb, GammaNeg, Gamma1Neg, Rv}}

            Return {McrNeg, Mcr}.Min
        Else 'F10-1-3 Continuous lateral restraint prevents LTB.
            ' For the other axis this returns a description-only result. F10_LTB returns before
            ' calling this method for that axis.
            Return New Moment(Me, Html.Subscript("M", "cr"), "Continuous Lateral Restraint: N/A", Nothing, Sign.Signed, "F10_Mcr")
        End If


    End Function
    ''' <summary>
    ''' F10.2 Lateral-torsional buckling of single angles
    ''' </summary>
    Private Function F10_LTB(IsTangentAxis As Boolean) As Moment
        ' Uses μ = My/Mcr. At μ ≤ 1 the result is min((1.92 − 1.17√μ)·My, 1.5·My); above 1 it is
        ' (0.92 − 0.17·Mcr/My)·Mcr. Example: μ = 0.25 gives 1.335·My, and μ = 2 gives (0.92 −
        ' 0.085)·Mcr = 0.835·Mcr.
        Dim MyT = F10_My(IsTangentAxis)
        Dim MnFlex As New Moment(Me, Html.Subscript("M", "LTB"), "Continuous Lateral Restraint: N/A", Nothing, Sign.Signed, "F10_LTB")
        If IsTangentAxis = False Then Return MnFlex
        Dim Mcr = F10_Mcr(IsTangentAxis)
        Dim lambda = New Dimensionless(Me, "μ", $"Ratio: {MyT}/{Mcr}", Nothing, Sign.Signed, "F10_LTB") With {.SetDefaultValue = Dimensionless.From.Places3(MyT.PoundInch / Mcr.PoundInch)}
        MnFlex.EntriesPre.Add(KipInch2Column(MyT), Bw, Mcr, lambda)

        If lambda.Value <= 1.0 Then
            'When lateral torsional buckling governs and My/Mcr <= 1.0
            Dim MaxMn = New Moment(Me, Html.Subscript("M", "ltb0"), $"(1.92-1.17•({MyT}/{Mcr}){"".SquareRoot}", Nothing, Sign.Signed, "F10_LTB") With {.SetDefaultValue = Units.Moment.From.PoundInch((1.92 - 1.17 * lambda.Value ^ 0.5) * MyT.PoundInch)}
            Dim MnMax = New Moment(Me, Html.Subscript("M", "ltb1"), $"1.5•{MyT}", Nothing, Sign.Signed, "F10_LTB") With {.SetDefaultValue = Units.Moment.From.PoundInch(1.5 * MyT.PoundInch)}
            MnFlex.PoundInch.Value = Math.Min(CDbl(MaxMn.PoundInch), CDbl(MnMax.PoundInch))
            MnFlex.Description = $"Min({MaxMn}, {MnMax})" & " " & Equation("F10-2")
            MnFlex.EntriesPre.Add(KipInch2Column(MaxMn), KipInch2Column(MnMax))
        Else
            MnFlex.PoundInch.Value = (0.92 - 0.17 * Mcr.PoundInch / MyT.PoundInch) * Mcr.PoundInch
            MnFlex.Description = $"(0.92-0.17•{Mcr}/{MyT})•{Mcr} {Equation("F10-3")}"
        End If
        Return KipInch2Column(MnFlex)
    End Function
    ''' <summary>
    ''' F10.3 Leg local buckling
    ''' </summary>
    Private Function F10_LLB(IsTangentAxis As Boolean) As Moment
        ' Applies to the tangent axis only, with Sc = Su. Compact legs give 0. Noncompact legs
        ' give Fy·Sc·(2.43 − 1.72·λ·√(Fy/E)) with λ = LTangent/t. Slender legs give Fcr·Sc with
        ' Fcr = 0.71E/(b/t)². Example: λ = 12 at Fy = 36 ksi gives 2.43 − 1.72 × 12 × 0.0352 ≈
        ' 1.70, so Mn ≈ 1.70·Fy·Sc.
        Dim Lambda_Flg As String = FlangeClassification(True).Value
        Dim MnLeg As New Moment(Me, Html.Subscript("M", "LLB"), "Leg Welded to Cyl: N/A", Nothing, Sign.Signed, "F10_LLB")
        If IsTangentAxis = False Then Return MnLeg
        Dim LegTgt = If(IsTangentAxis, LTangent, Lradial)
        Dim Sc As New Volume(Me, Html.Subscript("S", "c"), $"Sec Mod of Toe: {Su} {Equation("F10-8")}", Nothing, Sign.Signed, "F10_LLB") With {.SetDefaultValue = Volume.From.CubicInches(CDbl(Su.CubicInches))}
        MnLeg.EntriesPre.Add(Sc)
        If Lambda_Flg = "Compact" Then
            MnLeg.KipInch.Value = 0
            MnLeg.Description = "Compact Elements: N/A"
        ElseIf Lambda_Flg = "Noncompact" Then 'Applies when section is Noncompact in Compression per table B4.1
            Dim Lambda = New Dimensionless(Me, "λ", $"Ratio: {LTangent}/{T}", Nothing, Sign.Signed, "F10_LLB") With {.SetDefaultValue = Dimensionless.From.All(LTangent.Inches / T.Inches)}
            Dim Epsilon = New Dimensionless(Me, "ε", $"Ratio: {Fy}/{E}", Nothing, Sign.Signed, "F10_LLB") With {.SetDefaultValue = Dimensionless.From.All(Fy.PSI / E.PSI)}
            MnLeg.PoundInch.Value = Fy.PSI * Sc.CubicInches * (2.43 - (1.72 * Lambda.Value * Epsilon.Value ^ 0.5))
            MnLeg.Description = $"{Fy}•{Sc}•(2.43-1.72•{Lambda}•{Epsilon.SquareRoot}) {Equation("F10-6")}"
            MnLeg.EntriesPre.Add(Lambda, Epsilon)
        Else 'Applies when section is Slender in Compression per Table B4-1
            Dim Fcr = New Stress(Me, Html.Subscript("F", "cr"), $"0.71•{E}/({LegTgt}/{T}){"".Squared}", Nothing, Sign.Signed, "F10_LLB") With {.SetDefaultValue = Stress.From.PSI(0.71 * E.PSI / (LegTgt.Inches / T.Inches) ^ 2)}
            MnLeg.PoundInch.Value = Fcr.PSI * Sc.CubicInches
            MnLeg.Description = $"Nom Flex Strength: {Fcr}•{Sc} {Equation("F10-7")}"
            MnLeg.EntriesPre.Add(Fcr)
        End If
        Return KipInch2Column(MnLeg)
    End Function
    ''' <summary>
    ''' Flexural Design of Flat Bars, Bar Flat, Flexural Buckling flat Bars
    ''' </summary>
    ''' <param name="BendMajorAxis">True is bending applied along flat majorAxis</param>
    Private Function F11(BendMajorAxis As Boolean) As Moment
        ' Handles flat bars. The smaller of Sx and Sy, and of Zx and Zy, is treated as the minor
        ' axis and the larger as the major. Both axes start from min(Fy·Z, 1.6·Fy·S). The major
        ' axis also checks LTB and the yield moment Fy·Smax, and takes the least of the three.
        Try
            ' L and T here are the bar depth and thickness. They shadow the member length L and
            ' the base T inside this method.
            Dim L = FlatDepth
            Dim T = FlatThk


            Dim OutputPre = New ClsOutput_Collection
            Dim Sxx As Volume = If(Sx.Value < Sy.Value, Sx, Sy)
            Dim Syy As Volume = If(Sx.Value < Sy.Value, Sy, Sx)
            Dim S As Volume = If(BendMajorAxis, Syy, Sxx)
            Dim Zxx As Volume = If(Zx.Value < Zy.Value, Zx, Zy)
            Dim Zyy As Volume = If(Zx.Value < Zy.Value, Zy, Zx)
            Dim Z As Volume = If(BendMajorAxis, Zyy, Zxx)
            Dim MnYield As Moment = New Moment(Me, Html.Subscript("M", "n0"), $"Nom Flex Strength: {Fy}•{Z}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(Fy.PSI * Z.CubicInches)}
            MomentFormat(MnYield)

            Dim MnStrengthLimit As Moment = New Moment(Me, Html.Subscript("M", "n1"), $"Strength Limit: 1.6•{Fy}•{S}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(1.6 * Fy.PSI * S.CubicInches)}
            MomentFormat(MnStrengthLimit)

            Dim MnWeak As Moment = New Moment(Me, Html.Subscript("M", "n"), $"Nom Strength: Min({MnYield},{MnStrengthLimit}) {Equation("F11-1")}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.Min(CDbl(MnYield.PoundInch), CDbl(MnStrengthLimit.PoundInch)))}
            MomentFormat(MnWeak)

            Dim RetMoment As New Moment(Me, Html.Subscript("M", "n?"), "Flex Strength", Nothing, Sign.Signed, "F11")
            If BendMajorAxis = False Then

                OutputPre?.AddLine($"{TitlePrefix} Nominal Weak Flexural Strength per AISC 360 Sec F11:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                OutputPre?.AddLine("Since bending is about minor axis, lateral-torsional buckling is not a concern.", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Dim MnWeak1 As Moment = New Moment(Me, Html.Subscript("M", "nw"), $"Weak Flex Strength: {MnWeak}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(CDbl(MnWeak.PoundInch)), .EntriesPre = New Entries From {MnYield, MnStrengthLimit, MnWeak}, .TwoColumns = True, .OutputPre = OutputPre}
                RetMoment = MnWeak1
            Else
                ' Smax, the larger of Sx and Sy, sets the major-axis yield moment.
                Dim Smax As Volume = {Sx, Sy}.Max
                OutputPre?.AddLine($"{TitlePrefix} Nominal Strong Flexural Strength per AISC 360 Sec F11:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                'F11-2
                Dim LambdaFlex As New Dimensionless(Me, "λ", $"Ratio: {Lb}•{L}/{T.Squared}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Dimensionless.From.All(Lb.Inches * L.Inches / T.Inches ^ 2)}
                ' λ = Lb·d/t² is compared with 0.08E/Fy and 1.9E/Fy. Example: Lb = 60 in, d = 6 in
                ' and t = 0.5 in give 1,440; at Fy = 36 ksi the limits are 64.4 and 1,530.6.
                Dim LambdaFlexLowerLimit As New Dimensionless(Me, Html.Subscript("λ", "lwr"), $"Lower Limit: 0.08•{E}/{Fy}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Dimensionless.From.All(0.08 * E.PSI / Fy.PSI)}
                Dim LambdaFlexUpperLimit As New Dimensionless(Me, Html.Subscript("λ", "upr"), $"Lower Limit: 1.9•{E}/{Fy}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Dimensionless.From.All(1.9 * E.PSI / Fy.PSI)}
                Dim Cb As New Dimensionless(Me, Html.Subscript("C", "b"), "Doubly symmetric w/ Uni Moment", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Dimensionless.From.All(1.0)}
                Dim MnYield1 As New Moment(Me, Html.Subscript("M", "y"), $"Yield Moment: {Smax}•{Fy} {Equation("F9-2")}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(Fy.PSI * Smax.CubicInches), .SetDefaultKipIn_KNcm = True}
                'F11-1
                Dim MnLTB As New Moment(Me, Html.Subscript("M", "ltb"), "", Nothing, Sign.Signed, "F11")

                ' Inside the limits, Mn = Cb(1.52 − 0.274·λ·Fy/E)·My, which for λ = 1,440 is 1.52
                ' − 0.49 = 1.03·My. Both other cases take Sy times Fcr = 1.9·E·Cb/λ. When λ is at
                ' or below the lower limit that stress is very large, so the yield terms govern
                ' the minimum.
                If LambdaFlex.Value > LambdaFlexLowerLimit.Value And LambdaFlex.Value <= LambdaFlexUpperLimit.Value Then

                    MnLTB.PoundInch.Value = Cb.Value * (1.52 - 0.274 * LambdaFlex.Value * Fy.PSI / E.PSI) * MnYield1.PoundInch
                    MnLTB.Description = $"{MnYield1}•{Cb}•(1.52-.274•{LambdaFlex}•{Fy}/{E}) {Equation("F11-2")}"
                Else

                    Dim Fcr As New Stress(Me, Html.Subscript("F", "cr"), $"1.9•{E}•{Cb}/{LambdaFlex}", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Stress.From.PSI(1.9 * E.PSI * Cb.Value / LambdaFlex.Value)}
                    MnLTB.PoundInch.Value = Fcr.PSI * Sy.CubicInches
                    MnLTB.Description = $"{Fcr}•{Sy} {Equation("F11-3")}"
                    MnLTB.EntriesPre.Add(Fcr)
                End If
                MomentFormat(MnLTB)


                'Smallest of F11-1, F11-2 or F11-3
                Dim MnStrong As New Moment(Me, Html.Subscript("M", "ns"), $"Nom Strength: Min({MnWeak},{MnLTB},{MnYield1})", Nothing, Sign.Signed, "F11") With {.SetDefaultValue = Units.Moment.From.PoundInch(Extensions.Min(MnWeak.PoundInch, MnLTB.PoundInch, MnYield1.PoundInch)), .EntriesPre = New Entries From {MnYield, MnStrengthLimit, MnWeak, MnYield1, LambdaFlex, LambdaFlexLowerLimit, LambdaFlexUpperLimit, Cb, MnLTB}, .TwoColumns = True, .OutputPre = OutputPre}
                'Nom Flex Strength
                RetMoment = MnStrong

            End If
            MomentFormat(RetMoment)
            Return RetMoment
        Catch ex As Exception
            Return Units.Moment.From.KipFoot(0)
        End Try


    End Function
#End Region
    ''' <summary>
    ''' Stores the required loads in pounds and pound-inches. IsFlexure and IsCompression read them,
    ''' so this must run before either.
    ''' </summary>
    Public Sub SetActualLoads(PrPounds As Double, MrxPoundInch As Double, MryPoundInch As Double)
        Pr.Pounds.Value = PrPounds
        Mrs.PoundInch.Value = MrxPoundInch
        Mrw.PoundInch.Value = MryPoundInch
    End Sub
    ''' <summary>
    ''' Returns True when either moment is nonzero. H1 uses it to choose the flexure or compression
    ''' classification for the output.
    ''' </summary>
    Private Function IsFlexure() As Boolean
        Return Mrs.PoundInch.IsNotZero OrElse Mrw.PoundInch.IsNotZero
    End Function
    ''' <summary>
    ''' Determines if the combined axial and flexural loads produce compression in the member
    ''' </summary>
    Private Function IsCompression() As Boolean
        ' Combines the axial stress P/A with the two bending stresses under both signs of the
        ' moments, and reports compression if either sum is positive. Example: P = 10,000 lb over
        ' 5 in² is 2,000 psi and Mrs = 50,000 lb·in over STangent = 10 in³ is 5,000 psi; the first
        ' sum is 7,000 psi, so the result is compression. With P = 0, the result is True unless
        ' the two bending stresses cancel.
        Dim Load1 As Double = Pr.Pounds / A.SquareInches
        Dim Load2 As Double = Mrw.PoundInch / SRadial.CubicInches
        Dim Load3 As Double = Mrs.PoundInch / STangent.CubicInches
        Dim Result1 As Double = Load1 + Load3 + Load2
        Dim Result2 As Double = Load1 - Load3 - Load2
        If Result1 > 0 OrElse Result2 > 0 Then Return True Else Return False

    End Function

    ''' <summary>
    ''' Manages the Combined Compressive and Flexural Loads encountered by the member
    ''' </summary>
    Public Function H1(_TitlePrefix As String, PrPounds As Double, MrxPoundInch As Double, MryPoundInch As Double, ASD As Boolean) As Unity
        ' Runs the whole check: labels, loads, classification output, available compressive
        ' strength and both flexural strengths. The interaction is computed only when Pr ≥ 0; for
        ' tension, no value is assigned to the returned Unity. Angles use the H2 sum of absolute
        ' stress ratios; other shapes use H1-1a when Pr/Pc ≥ 0.2 and H1-1b below it. Example:
        ' Pr/Pc = 0.3 with moment ratios 0.4 and 0.1 gives 0.3 + 8/9 × 0.5 ≈ 0.744, and Pr/Pc =
        ' 0.1 with the same moments gives 0.05 + 0.5 = 0.55.
        Try
            ' TitlePrefix is shared state read by every heading in the classification and strength
            ' methods, so it is set before any of them run.
            TitlePrefix = $"{_TitlePrefix}:"
            Dim Output As New ClsOutput_Collection
            SetActualLoads(PrPounds, MrxPoundInch, MryPoundInch)
            ' For non-American section data, flats excepted, a note records that the section is
            ' modelled from rectangles without fillets.
            If Country.NotIn("American") AndAlso Shape.NotIn("FLAT") Then
                Output.AddLine($"{TitlePrefix}: Member is approximated with rectangles, all fillets/radii are ignored", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            End If
            ' These calls also refresh the λ values that the strength checks below read.
            Dim FlangeClass As Units.String = FlangeClassification(IsFlexure())
            If FlangeClass IsNot Nothing Then Output.Add(FlangeClass.OutputPre, Blank())
            Dim WebClass As Units.String = WebClassification(IsFlexure())
            If WebClass IsNot Nothing Then Output.Add(WebClass.OutputPre, Blank())
            Dim Compressionstrength As Force = CompressiveStrength(ASD)
            Output.Add(Compressionstrength, Blank())
            Dim IsComp As Boolean = Pr > 0
            Dim MajorFlexure As Moment = FlexuralStrength(ASD, True, IsComp)
            Dim MinorFlexure As Moment = FlexuralStrength(ASD, False, IsComp)
            Output.Add(MajorFlexure, Blank(), MinorFlexure, Blank())
            Dim Result As New Unity(Me, Html.Subscript("UR", "H1"), "Unity Ratio", Nothing, Sign.Signed, "H1") With {.TwoColumns = True}
            Dim ResultEntries As New Entries
            ' Negative Pr (tension) skips both interaction forms.
            If Pr.Pounds >= 0.0 Then
                Select Case Shape
                    Case "ANGLE"
                        Output.AddLine($"{_TitlePrefix}: Check Member for Combined Flexure and Axial per Sec. H2:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        ' Rotates the strong and weak moments by Theta onto the angle's principal
                        ' axes: Mrz = −Mrs·sinθ + Mrw·cosθ, and the major value is Mrs·cosθ +
                        ' Mrw·sinθ. Example: Mrs = 100 kip-in, Mrw = 0 and θ = 45° give −70.7 and
                        ' 70.7 kip-in.
                        Dim Mrz As New Moment(Me, Html.Subscript("M", "rz"), $"Minor: -{Mrs}•Sin({Theta})+{Mrw}•Cos({Theta})", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Units.Moment.From.PoundInch(-Mrs.PoundInch * ValretroFunctions.Sin(Theta.Degrees, True) + Mrw.PoundInch * ValretroFunctions.Cos(Theta.Degrees, True))}
                        Dim MrwRes As New Moment(Me, Html.Subscript("M", "rw"), $"Major: {Mrs}•Cos({Theta})+{Mrw}•Sin({Theta})", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Units.Moment.From.PoundInch(Mrs.PoundInch * ValretroFunctions.Cos(Theta.Degrees, True) + Mrw.PoundInch * ValretroFunctions.Sin(Theta.Degrees, True))}
                        Dim fra As New Stress(Me, Html.Subscript("f", "ra"), $"Req'd Axial: {Pr}/{A}", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Units.Stress.From.PSI(Pr.Pounds / A.SquareInches)}
                        Dim frbz As New Stress(Me, Html.Subscript("f", "rbz"), $"Req'd Flex Strong: {Mrz}/{Su}", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Units.Stress.From.PSI(Mrz.PoundInch / Su.CubicInches)}
                        Dim frbw As New Stress(Me, Html.Subscript("f", "rbw"), $"Req'd Flex Weak: {MrwRes}/{Sv}", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Units.Stress.From.PSI(MrwRes.PoundInch / Sv.CubicInches)}
                        ResultEntries.AddRange(Mrz, MrwRes, fra, frbz, frbw)
                        'Defines F as Stress Available F = M/S
                        Dim FcA As New Stress(Me, Html.Subscript("F", "ca"), "", Nothing, Sign.Signed, "H1")
                        Dim FcBz As New Stress(Me, Html.Subscript("F", "cbz"), "", Nothing, Sign.Signed, "H1")
                        Dim FcBw As New Stress(Me, Html.Subscript("F", "cbw"), "", Nothing, Sign.Signed, "H1")
                        ' Each available stress is the available strength divided by the area or
                        ' by a section modulus. For the flexural terms, the ASD branch divides by
                        ' Sv and Su, and the LRFD branch by STangent and SRadial.
                        If ASD Then
                            FcA.Description = $"Axial Stress: {Compressionstrength}/{A} {Equation("H2")}"
                            FcA.PSI.Value = Compressionstrength.Pounds / A.SquareInches

                            FcBz.Description = $"Flex Stress: {MinorFlexure}/{Sv}"
                            FcBz.KSI.Value = MinorFlexure.KipInch / Sv.CubicInches

                            FcBw.Description = $"Flex Stress: {MinorFlexure}/{Su}"
                            FcBw.KSI.Value = MajorFlexure.KipInch / Su.CubicInches
                            ResultEntries.AddRange(FcA, FcBz, FcBw)
                        Else
                            'LRFD
                            FcA.KSI.Value = Compressionstrength.Kips / A.SquareInches
                            FcA.Description = $"Axial Stress: {Compressionstrength}/{A}"
                            FcBz.Description = $"Flex Stress: {MinorFlexure}/{STangent}"
                            FcBz.KSI.Value = MinorFlexure.KipInch / STangent.CubicInches
                            FcBw.Description = $"Flex Stress: {MajorFlexure}/{SRadial}"
                            FcBw.KSI.Value = MajorFlexure.KipInch / SRadial.CubicInches

                            ResultEntries.AddRange(PhiC, PhiB, FcA, FcBz, FcBw)
                        End If
                        Result.Parameter = Html.Subscript("UR", "H2-1")
                        Result.Description = $"|{fra}/{FcA}+{frbw}/{FcBw}+{frbz}/{FcBz}|"
                        ' Absolute values make each term count regardless of the sign of the
                        ' moment after rotation.
                        Result.Value = Math.Abs(fra.PSI / FcA.PSI) + Math.Abs(frbw.PSI / FcBw.PSI) + Math.Abs(frbz.PSI / FcBz.PSI)
                        Result.EntriesPre = ResultEntries
                        Result.OutputPre = Output
                    Case Else
                        Output.AddLine($"{_TitlePrefix}: Check Member for Combined Flexure and Axial per Sec. H1-1:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        ' Pr/Pc decides the interaction form, with 0.2 as the switch point;
                        ' equality takes H1-1a.
                        Dim ScA As New Dimensionless(Me, $"{Pr}/{Compressionstrength}", "Req'd/Actual Strength Ratio", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Dimensionless.From.Places3(Pr.Pounds / Compressionstrength.Pounds)}
                        Dim ScAEntries As New Entries From {ScA}
                        If ScA.Value >= 0.2 Then
                            Result = New Unity(Me, Html.Subscript("UR", "H1-1a"), $"{Pr}/{Compressionstrength}+(8/9)•[{Mrs}/{MajorFlexure}+{Mrw}/{MinorFlexure}]", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Unity.From.Places3(ScA.Value + 8 / 9 * (Mrs.PoundInch / MajorFlexure.PoundInch + Mrw.PoundInch / MinorFlexure.PoundInch)), .EntriesPre = ScAEntries, .OutputPre = Output, .TwoColumns = True}
                        Else
                            Result = New Unity(Me, Html.Subscript("UR", "H1-1b"), $"{Pr}/(2•{Compressionstrength})+[{Mrs}/{MajorFlexure}+{Mrw}/{MinorFlexure}]", Nothing, Sign.Signed, "H1") With {.SetDefaultValue = Unity.From.Places3(Pr.Pounds / (2 * Compressionstrength.Pounds) + Mrs.PoundInch / MajorFlexure.PoundInch + Mrw.PoundInch / MinorFlexure.PoundInch), .OutputPre = Output, .EntriesPre = ScAEntries, .TwoColumns = True}
                        End If
                End Select
            End If
            Return Result
        Catch ex As Exception
            Return New Unity
        End Try
    End Function

    ''' <summary>
    ''' Passes the moment to KipInch2Column and discards the return value, so any effect comes from
    ''' what KipInch2Column does to the object itself.
    ''' </summary>
    Private Sub MomentFormat(ByRef Mom As Moment)
        KipInch2Column(Mom)
    End Sub

End Class
