' Sizes the plates, gussets and shell thickness of a baseplate support using plate-bending and
' column-buckling formulas, and returns each result as a unit object that carries its own
' printable working. TopPlate, Gussets and Local are the public entry points. Each first writes
' any override arguments onto the instance (Pbolt, _Fbw, FcMax, _FbShell), so those values persist
' for later calls, then branches on the BaseplateType string. Each routine collects its
' intermediate quantities in ClsOutput_Collection lists and attaches them to the returned value
' through OutputPre and OutputPost, with the unity ratio in the post list. Unrecognised type
' strings yield an empty object, or Nothing from WeldLength.
Imports ZalsaDex.General
Imports ZalsaDex.PrintOutputs
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units.Force
Imports ZalsaDex.Units.Length
Imports ZalsaDex.Units.Stress
Imports System.ComponentModel

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput
    Implements IStackWeight
    Implements IWindArea
    Implements IInputEcho

#Region "Saved Variables"
#End Region


    ''' <summary>
    ''' Returns the larger of two required bottom-plate thicknesses, one from bolt tension lifting
    ''' the plate between gussets and one from concrete bearing pushing up on it, each plus the
    ''' corrosion allowance Caplt.
    ''' </summary>
    Private Function BottomPlate_Chair() As Units.Length
        ' MOutput holds the working shown before the result; POutput holds the unity ratio shown
        ' after it.
        Dim POutput As New ClsOutput_Collection
        Dim MOutput As New ClsOutput_Collection

        '
        ' Bottom (Bearing) Plate Calculation
        ' From Pressure Vessel Design Manual 3rd Edition, Dennis Moss, Chair Design
        '
        MOutput.AddLine("Bottom (Bearing) Plate: ('Pressure Vessel Design Manual' 3rd Edition by Dennis Moss)", , , , General.HTMLFontStyle.Bold)
        MOutput.AddLine("Tension Case Between Gussets where gussets attempt to Lift up Bottom Plate", , , , General.HTMLFontStyle.Italic)

        'Stiffener spacing
        Dim Bxval = Bx("b")
        MOutput.Add(Bxval)
        MOutput.Add(Bs())


        ' Mo is the midspan moment of the plate span b under the bolt load, Pbolt·b/8; for example
        ' 10000 lb over 8 in gives 10000.
        Dim Mo As New Units.Stress(Me, Html.Subscript("M", "o"), $"Moment due to Tension: {Pbolt}•{Bxval}/8") With {.SetDefaultValue = Units.Stress.From.PSI(Pbolt.Pounds * Bxval.Inches / 8), .SetDefaultMetric = "KPa"}
        MOutput.Add(Mo)


        ' w is the radial plate width; the bolt-hole diameter Dbh is subtracted from it below to
        ' get the net section resisting Mo.
        Dim w = New Units.Length(Me, "w", $"Radial Width of Bottom Plate: 0.5•({OD}-{ID})") With {.SetDefaultValue = Units.Length.From.Inches((OD.Inches - ID.Inches) * 0.5)}
        MOutput.Add(w)

        ' Gives t = √(6·Mo/((w−Dbh)·Fbw)) + Caplt; w−Dbh must be positive for a real root.
        Dim tS = New Units.Length(Me, tbtS, Html.Superscript($"Thickness Req'd for Tension: (6•{Mo}/(({w}-{Dbh})•{Fbs()})", "0.5") & $"+{Caplt}") With {.SetDefaultValue = Units.Length.From.Inches((6 * Mo.PSI / ((w - Dbh.Inches) * Fbw.PSI)) ^ 0.5 + Caplt.Inches)}
        MOutput.Add(tS)

        MOutput.AddLine("Compression Case where concrete bearing is applied to Bottom Plate ", , , , General.HTMLFontStyle.Italic)

        ' The wider of the two inside gusset spacings governs the compression panel.
        Dim bmax = New Units.Length(Me, Html.Subscript("b", "max"), $"Controlling Inside Gusset Spacing: Max({Bxval}, {Bs()})") With {.SetDefaultValue = Units.Length.From.Inches(Math.Max(CDbl(Bxval.Inches), CDbl(Bs().Inches)))}
        MOutput.Add(bmax)

        Dim BendingWidth = New Units.Length(Me, "L", $"Radial bending width: 0.5•({OD}-{Dstk})") With {.SetDefaultValue = Units.Length.From.Inches((OD.Inches - Dstk.Inches) / 2)}
        MOutput.Add(BendingWidth)

        ' The ratio is rounded to three places before the table lookups, so C1 and C2 are read at
        ' that rounded value.
        Dim lbmax = New Units.Dimensionless(Me, $"l/{bmax}", $"Ratio used for Moment Calculation: {BendingWidth}/{bmax}") With {.SetDefaultValue = Units.Dimensionless.From.Places3(BendingWidth.Inches / bmax.Inches)}
        MOutput.Add(lbmax)

        ' CC1val and CC2val map l/b to the x and y moment coefficients; the code takes absolute
        ' values when it forms the moments.
        Dim C1 = New Units.Dimensionless(Me, Html.SubscriptDouble("C", "c", "1"), $"Moment coefficient taken from Table 3-36 using {lbmax}") With {.SetDefaultValue = Units.Dimensionless.From.Places4(CC1val(CDbl(lbmax.Places3)))}
        MOutput.Add(C1)
        Dim C2 = New Units.Dimensionless(Me, Html.SubscriptDouble("C", "c", "2"), $"Moment coefficient taken from Table 3-36 using {lbmax}") With {.SetDefaultValue = Units.Dimensionless.From.Places4(CC2val(CDbl(lbmax.Places3)))}
        MOutput.Add(C2)


        ' Both moments are per unit length (coefficient × bearing pressure × span²), stored as
        ' Force with the per-length display flag.
        Dim Mx = New Units.Force(Me, Html.Subscript("M", "x"), Html.Superscript($"Moment in x dir: {C1}•{FcMax}•{bmax}", "2") & " [Units Force•Length/Length]") With {.SetDefaultValue = Units.Force.From.Pounds(Extensions.Abs(C1.Places4 * FcMax.PSI * bmax.Inches ^ 2)), .SetDefaultKipInPerInKNMMPerMM = True}
        Dim My = New Units.Force(Me, Html.Subscript("M", "y"), Html.Superscript($"Moment in y dir: {C2}•{FcMax}•{BendingWidth}", "2") & " [Units Force•Length/Length]") With {.SetDefaultValue = Units.Force.From.Pounds(Extensions.Abs(C2.Places4 * FcMax.PSI * BendingWidth.Inches ^ 2)), .SetDefaultKipInPerInKNMMPerMM = True}
        Dim Mmax = New Units.Force(Me, Html.Subscript("M", "max"), $"Maximum Moment: Max({Mx}, {My}) [Units Force•Length/Length]") With {.SetDefaultValue = Units.Force.From.Pounds(Math.Max(Math.Abs(CDbl(Mx.Pounds)), Math.Abs(CDbl(My.Pounds)))), .SetDefaultKipInPerInKNMMPerMM = True}

        ' Same plate-bending form as the tension case, but no hole deduction because Mmax is
        ' already per unit width.
        Dim tC1 = New Units.Length(Me, tbcS, Html.Superscript($"Req'd Thickness for Compression: (6•{Mmax}/{Fbw}", "0.5") & $"+{Caplt}") With {.SetDefaultValue = Units.Length.From.Inches((6 * Mmax.Pounds / Fbw.PSI) ^ 0.5 + Caplt.Inches)}
        ' tout carries both output lists, so printing it shows the full derivation and its unity
        ' ratio.
        Dim tout = New Units.Length(Me, tbS, $"Thickness req'd for Bottom Plate: Max({tbcS}, {tbtS})") With {.SetDefaultValue = Units.Length.From.Inches(Math.Max(CDbl(tS.Inches), CDbl(tC1.Inches))), .OutputPre = MOutput, .OutputPost = POutput}
        ' The compression moments are added to MOutput only after the tension lines, which keeps
        ' the printed order tension first, then compression.
        MOutput.Add({Mx, My, Mmax, tC1})

        ' Unity ratio of required over provided bottom-plate thickness; above 1 means Tb is too
        ' thin.
        Dim URb = tout / Tb.Inches
        POutput.Add(Html.Subscript("UR", "bot"), $"Unity Ratio: {tbS} / {Tb}", URb, PublicUnits.Unit.Unity.Places3)
        Return tout
    End Function

    ''' <summary>
    ''' Top-plate thickness for chair types from the Brownell &amp; Young concentrated-load plate
    ''' solution; other types return an empty Length.
    ''' </summary>
    Public Function TopPlate(Optional ByVal Override_Pbolt As Units.Force = Nothing, Optional ByVal Override_Fbw As Units.Stress = Nothing) As Units.Length
        If BaseplateType.NotIn("Chair Continuous Plate", "Chair Segmented Plate") Then Return New Units.Length

        Dim IOutput As New ClsOutput_Collection
        Dim COutput As New ClsOutput_Collection()

        If Not Override_Pbolt Is Nothing Then Pbolt = Override_Pbolt
        If Not Override_Fbw Is Nothing Then _Fbw = Override_Fbw

        ' l1 is the gusset spacing at the top plate and L4 the radial distance from the shell to
        ' the plate edge.
        Dim l1 = Bx(Html.Subscript("b", "t"))

        Dim L4 = New Units.Length(Me, Html.Subscript("L", "t"), $"Radial distance:  ({OD}-{Dbc})/2") With {.SetDefaultValue = Units.Length.From.Inches((OD.Inches - Dstk.Inches) / 2)}

        ' This comparison orients the panel so that Localspe is always at least 1 and ly is the
        ' smaller of l1 and L4. For example, l1 = 4 and L4 = 6 give 0.667, so Localspe = 1.5, ly =
        ' 4 and lx = Wg/2. With l1 = 6 and L4 = 4, Localspe = 1.5, ly = 4 and lx = (Dbc−Dstk)/2.
        Dim speL1L4 = l1.Inches / L4
        Dim Localspe = If(speL1L4 < 1, L4.Inches / l1.Inches, l1.Inches / L4.Inches) 'Whichever is lower of l1/L4 or L4/l1
        Dim ly As Double = If(speL1L4 < 1, l1.Inches, L4.Inches) 'Longer length parrallel with length = ly
        Dim lx = If(speL1L4 < 1, Wg.Inches / 2, (Dbc.Inches - Dstk.Inches) / 2)

        Dim lyString = Html.Subscript("l", "y")
        Dim lxstr = Html.Subscript("a", "t")

        Dim MomentString = Html.Subscript("M", "max")
        ' The printed moment labels swap with the rotation, so M_x and M_y follow the rotated
        ' axes.
        Dim Mystr = If(speL1L4 < 1, Html.Subscript("M", "y"), Html.Subscript("M", "x"))
        Dim Mxstr = If(speL1L4 < 1, Html.Subscript("M", "x"), Html.Subscript("M", "y"))

        ' γ1 and γ2 are table lookups on the oriented ratio Localspe.
        Dim g1 = New Units.Dimensionless(Me, Html.Subscript("γ", "1"), "Value from Table 10.6") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Gama1(Localspe))}
        Dim g2 = New Units.Dimensionless(Me, Html.Subscript("γ", "2"), "Value from Table 10.6") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Gama2(Localspe))}

        ' e is the nut half-width, the radius of the loaded area in the plate formula.
        Dim e = New Units.Length(Me, "e", "1/2 Distance across flats of Bolting Nut") With {.SetDefaultValue = Units.Length.From.Inches(NutFlatDimension(0))}
        Dim Term0 = New Units.Force(Me, Html.Subscript("Term", "0"), $"[{Pbolt}/(4•π)]") With {.SetDefaultValue = Units.Force.From.Pounds(Pbolt.Pounds / (4 * Math.PI))}

        ' Math.Log below is the natural log, and spe must be positive for a finite result. For
        ' example, ly = 4, lx = 2 and e = 0.5 give 2·4·sin(π/2)/(π·0.5) ≈ 5.093.
        Dim spe = New Units.Dimensionless(Me, Html.Subscript("Term", "1"), $"[2•{lyString}•Sin(π•{lxstr}/{lyString})]/(π•e)") With {.SetDefaultValue = Units.Dimensionless.From.Places3(2 * ly * Math.Sin(Math.PI * lx / ly) / (Math.PI * e.Inches.Value))}

        ' Both moments share Term0·((1+U)·ln(spe)+1): this one subtracts (1−U−γ2)·Term0, the other
        ' subtracts γ1·Term0. U is read rounded to one place.
        Dim mxy = New Units.Force(Me, Mystr, $"{Term0.Description}•([(1+{U.Parameter})•Log({spe})+1]-[1-{U.Parameter}-{g2}])") With {.SetDefaultValue = Units.Force.From.Pounds(Math.Abs(Term0.Pounds * ((1 + U.Places1) * Math.Log(spe) + 1 - (1 - U.Places1 - g2)))), .SetDefaultKipInPerInKNMMPerMM = True}
        Dim myx = New Units.Force(Me, Mxstr, $"{Term0.Description}•((1+{U})•Log({spe})+1)-({g1}•{Term0.Description})") With {.SetDefaultValue = Units.Force.From.Pounds(Math.Abs(Term0.Pounds * ((1 + U.Places1) * Math.Log(spe) + 1) - g1 * Term0.Pounds)), .SetDefaultKipInPerInKNMMPerMM = True}
        Dim Mmax = New Units.Force(Me, MomentString, $"Maximum Moment: Max({mxy}, {myx}) [Units Force•Length/Length]") With {.SetDefaultValue = Units.Force.From.Pounds(Math.Max(Math.Abs(CDbl(mxy.Pounds)), Math.Abs(CDbl(myx.Pounds)))), .SetDefaultKipInPerInKNMMPerMM = True}

        ' The required thickness carries IOutput and COutput as its printed working and result
        ' check.
        Dim ttReq = New Units.Length(Me, Html.Subscript("t", "t"), Html.Superscript($"Req'd Thickness: (6•{MomentString}/{Fbw}", "0.5") & $"+{Caplt}") With {.SetDefaultValue = Units.Length.From.Inches((6 * Mmax.Pounds / Fbw.PSI) ^ 0.5 + Caplt.Inches), .OutputPre = IOutput, .OutputPost = COutput}

        With IOutput
            .AddBlank()
            .AddLine("Top Plate: ('Process Equipment Design' by Brownell & Young)", , , , General.HTMLFontStyle.Bold)
            .Add({l1})
            .Add(L4)
            ' The rotated case prints the inverted ratio and the Wg/2 offset; the other case
            ' prints l1/L4 and the bolt-circle offset.
            If speL1L4 < 1 Then 'If l1/L4 < 1 then invert and rotate by 90 degrees
                .AddLine($"Since {l1}/{L4} < 1, invert {l1}/{L4} and rotate axes by 90 Deg")
                .Add(New Units.Dimensionless(Me, Html.Subscript("b", "l"), $"{L4}/{l1}") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Localspe)})
                .Add(New Units.Length(Me, Html.Subscript("l", "y"), $"Distance in y direction: {l1}") With {.SetDefaultValue = Units.Length.From.Inches(ly)})
                .Add(New Units.Length(Me, Html.Subscript("a", "t"), $"({Wg}/2)") With {.SetDefaultValue = Units.Length.From.Inches(lx)})
            Else
                .Add(New Units.Dimensionless(Me, Html.Subscript("b", "l"), $"{l1}/{L4}") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Localspe)})
                .Add(New Units.Length(Me, Html.Subscript("l", "y"), $"Distance in x direction: {L4}") With {.SetDefaultValue = Units.Length.From.Inches(ly)})
                .Add(New Units.Length(Me, Html.Subscript("a", "t"), $"({Dbc}-{Dstk})/2") With {.SetDefaultValue = Units.Length.From.Inches(lx)})
            End If
            .Add({g1, g2, e, U, spe, mxy, myx, Mmax})
        End With

        With COutput
            ' Compares the required top-plate thickness with the provided thickness TT.
            .Add(Html.Subscript("UR", "top"), $"Unity Ratio {ttReq} / {TT}", ttReq / TT.Inches.Value, "ENGLISH", PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With

        Return ttReq
    End Function

    Public Function SolverBY() As ClsSolver_BY
        ' Builds a ClsSolver_BY from the baseplate's current loads, bolt data, diameters and
        ' material values.
        Return New ClsSolver_BY(SupportType, Mbp, Vbp, Nbolt, Abolt, Aroot, Dbc, OD, ID, Pallow, Eh, Ec, Fcallow)
    End Function

    ''' <summary>
    ''' Applies any overrides, then sends single gusseted plates to the bending check and chair
    ''' types to the buckling check; other types return an empty Unity.
    ''' </summary>
    Public Function Gussets(Optional Override_FcMax As Units.Stress = Nothing, Optional Override_Pbolt As Units.Force = Nothing, Optional Override_Fbw As Units.Stress = Nothing) As Units.Unity
        If Not Override_FcMax Is Nothing Then FcMax = Override_FcMax
        If Not Override_Pbolt Is Nothing Then Pbolt = Override_Pbolt
        If Not Override_Fbw Is Nothing Then _Fbw = Override_Fbw


        Select Case BaseplateType
            Case "Single Baseplate with Gussets" : Return Gussets_SingleGus()
            Case "Chair Continuous Plate", "Chair Segmented Plate" : Return Gussets_Chair()
            Case Else : Return New Units.Unity
        End Select
    End Function
    ''' <summary>
    ''' Chair gussets are checked as ASD compression members, each carrying an equal share of the
    ''' bolt load.
    ''' </summary>
    Private Function Gussets_Chair() As Units.Unity

        Dim IOutput As New ClsOutput_Collection

        ' From ASME AISC 360-10 Chapter E column buckling
        '
        '   Load is determined as Pbolt divided by the number of gussets
        '   then check gusset for column buckling load capacity.
        '
        ' Gusset Compression Section


        Dim ho = (OD.Inches.Value - Dstk.Inches) / 2
        ' The gusset section is the radial projection ho by the corroded thickness Tg−Caplt.
        Dim Gussetobj As New Stiffener(ho, Tg.Inches - Caplt.Inches, MaterialBPSpec, TempH, "Gusset")
        ' The unbraced length is the clear height between plates, Hg−TT−Tb, and the yield stress
        ' and modulus are taken at the hot condition.
        Dim ColumnStrength = New ClsMembAISC(Gussetobj, Fyh.PSI, Eh, 1, Hg.Inches - TT.Inches - Tb.Inches).CompressiveStrength(ASD)
        ColumnStrength.SetDefaultKipKN = True

        ' Example: Pbolt = 20000 lb with 2 gussets gives Pg = 10000 lb; with a capacity of 40000
        ' lb the ratio is 0.25.
        Dim Pg = New Units.Force(Me, Html.Subscript("P", "g"), Html.Subscript($"Bolt load per gusset:  {Pbolt}/N", "gus")) With {.SetDefaultValue = Units.Force.From.Pounds(Pbolt.Pounds / CDbl(NumGusset)), .SetDefaultKipKN = True}

        Dim URgus = Pg.Pounds / ColumnStrength.Pounds

        With IOutput
            .AddLine("Gussets: (AISC 15th Edition for Column Buckling)", , , , General.HTMLFontStyle.Bold)
            .Add({ColumnStrength, Pg})
        End With

        ' Records this ratio against the current load case and configuration so the worst case
        ' over all runs can be reported.
        WorstCases.AddRatio("Gussets", URgus, 1, LoadNum, Config.IsHot, Config.Corroded, Config.Direction, , , LoadDesc)

        Dim con = New Units.Unity(Me, Html.Subscript("UR", "gusset"), Html.Subscript("Unity Ratio: P", "g") & Html.Subscript("/P", "c")) With {.SetDefaultValue = Units.Unity.From.Places3(URgus), .OutputPre = IOutput}

        Return con

    End Function
    ''' <summary>
    ''' Single-baseplate gusset thickness from the bearing load on the tributary plate area; unlike
    ''' the chair branch, the ratio is not passed to WorstCases.
    ''' </summary>
    Private Function Gussets_SingleGus() As Units.Unity
        Dim IOutput As New ClsOutput_Collection

        ' First need to calculate the radial width (l) of baseplate plate between plate and vessel shell.
        Dim l = New Units.Length(Me, "l", $"Radial Width of Bottom Plate:  0.5•({OD}-{Dstk})") With {.SetDefaultValue = Units.Length.From.Inches((OD.Inches - Dstk.Inches) * 0.5)}
        ' Pl is the bearing pressure on the radial width times the gusset centre spacing. For
        ' example, 500 psi × 4 in × 6 in gives 12000 lb.
        Dim Pl = New Units.Force(Me, Html.Subscript("P", "l"), $"Gusset Compressive Load: {FcMax}•{l}•{GussetCenterSpacing("b")}") With {.SetDefaultValue = Units.Force.From.Pounds(FcMax.PSI * l.Inches * GussetCenterSpacing("b").Inches)}

        Dim a = New Units.Length(Me, "a", $"Radial Dist to BCD:  0.5•({Dbc}-{Dstk})") With {.SetDefaultValue = Units.Length.From.Inches((Dbc.Inches - Dstk.Inches) * 0.5)}

        ' Calculate the mininmum required thickness tbt
        ' From Pressure Vessel Design Manual

        Dim tgReq = New Units.Length(Me, Html.Subscript("t", "g"), Html.Subscript($"Required Gusset Thickness: {Pl}•(6•{a}-2•{l})/(F", "b") & Html.Superscript($"•{l}", "2") & ")") With {.SetDefaultValue = Units.Length.From.Inches(Pl.Pounds * (6 * a.Inches - 2 * l.Inches) / (Fbw.PSI * l.Inches ^ 2))}

        Dim BptgUR = tgReq.Inches / Tg.Inches

        With IOutput
            .AddLine("Gussets: ('Pressure Vessel Design Manual' 3rd ed Dennis Moss)", , , , General.HTMLFontStyle.Bold)
            .Add(l)
            .Add(GussetCenterSpacing("b").Output)
            .Add({Pl, a, Tg})
        End With

        Dim con = New Units.Unity(Me, Html.Subscript("UR", "gusset"), $"Unity Ratio:  {tgReq}/{Tg}") With {.OutputPre = IOutput, .SetDefaultValue = Units.Unity.From.Places3(BptgUR)}

        Return con
    End Function

    ''' <summary>
    ''' Applies any overrides, including the shell bending allowable, then routes to the
    ''' single-plate or chair shell-stress routine; other types return an empty Length.
    ''' </summary>
    Public Function Local(Optional ByVal Override_Pbolt As Units.Force = Nothing, Optional ByVal Override_Fbw As Units.Stress = Nothing, Optional ByVal Override_FbShell As Units.Stress = Nothing) As Units.Length
        If Not Override_FbShell Is Nothing Then _FbShell = Override_FbShell
        If Not Override_Pbolt Is Nothing Then Pbolt = Override_Pbolt
        If Not Override_Fbw Is Nothing Then _Fbw = Override_Fbw

        Select Case BaseplateType
            Case "Single Baseplate with Gussets" : Return Local_Single()
            Case "Chair Continuous Plate", "Chair Segmented Plate" : Return Local_Chair()
            Case Else : Return New Units.Length
        End Select
    End Function

    ''' <summary>
    ''' Minimum shell thickness so the gusset reactions do not overstress the shell locally.
    ''' </summary>
    Private Function Local_Single() As Units.Length
        Dim IOutput As New ClsOutput_Collection
        Dim COutput As New ClsOutput_Collection

        'Shell Local Stresses (''Structural Analysis and Design of Process Equipment' by Jawwad and Farr)

        Dim l = New Units.Length(Me, "b", $"Radial Width:  0.5•({OD}-{Dstk})") With {.SetDefaultValue = Units.Length.From.Inches(0.5 * (OD.Inches - Dstk.Inches))}
        ' t = √(1.5·Pbolt·l/(N·π·FbShell·Hg)). For example, 10000 lb, 4 in, 2 gussets, 20000 psi
        ' and 10 in give √0.0477 ≈ 0.218 in.
        Dim tmin = New Units.Length(Me, Html.Subscript("t", "s"), Html.Superscript($"1.5•{Pbolt}•{l}/({NumGusset}•π•{FbShell}•{Hg}))", "0.5")) With {.SetDefaultValue = Units.Length.From.Inches((1.5 * Pbolt.Pounds * l.Inches / (NumGusset * Math.PI * FbShell.PSI * Hg.Inches)) ^ 0.5)}
        Dim BptS = tmin / Tstk.Inches

        With IOutput
            .AddBlank()
            .AddLine("Shell Local Stress: ('Structural Analysis and Design of Process Equipment' by Jawad & Farr)", , , , General.HTMLFontStyle.Bold)
            .Add(l)
        End With
        With COutput
            .Add(Tstkoutput)
            ' Ratio of the required shell thickness to the provided shell thickness Tstk.
            .Add(Html.Subscript("UR", "stress"), $"Unity Ratio {tmin}/{Tstk}", tmin / Tstk.Inches, "ENGLISH", PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With
        ' The output lists are attached after construction; the returned tmin still carries both
        ' for printing.
        tmin.OutputPre = IOutput
        tmin.OutputPost = COutput


        Return tmin

    End Function

    ''' <summary>
    ''' Weld length per bolt: for continuous and single plates, the shell circumference divided by
    ''' the bolt count; segmented chairs use At directly.
    ''' </summary>
    Private Function WeldLength() As Units.Length
        Dim IOutput As New ClsOutput_Collection

        Select Case BaseplateType
            Case "Chair Continuous Plate", "Single Baseplate", "Single Baseplate with Gussets"
                ' Example: Dstk = 60 in with 12 bolts gives π·60/12 ≈ 15.708 in.
                Return New Units.Length(Me, "m", $"π•{Dstk}/{Nbolt}") With {.SetDefaultValue = Units.Length.From.Inches(Math.PI * Dstk.Inches / Nbolt.All)}
            Case "Chair Segmented Plate"
                Return New Units.Length(Me, "m", $"{At}") With {.SetDefaultValue = Units.Length.From.Inches(At.Inches)}
            Case Else
                ' Unlisted types return Nothing rather than an empty Length, so callers must check
                ' for it.
                Return Nothing
        End Select

    End Function

End Class
