' Computes MWFRS wind forces on a solid sign and builds the report output for it. Generate_Output
' clamps the current sign's solidity to the range 0.7 to 1, writes the header and optional image,
' then chooses between Attached_To_Wall (component and cladding pressures on the gross area) and
' Not_Attached_To_Wall (Cases A, B and, when B/s ≥ 2, Case C, plus column loads). The calculations
' read the fields B, H, S, Solidity and Lr, which hold constructor defaults until SetAll copies
' the sign's dimensions in feet. Calc_Cf fills the shared CfAB value and the parallel CfC, Dist_C
' and Dist_C_Desc lists, which Not_Attached_To_Wall then trims to the sign length and turns into a
' region table. Derived classes supply double-faced handling and the Case B eccentricity.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Html
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Reports.Add
Imports System.Windows
Imports System.Windows.Media

<Serializable()> Partial Public MustInherit Class ClsMWFRSSolidSignBase
    Implements IMWFRSSolidSign

    'FBC 2017 31-4  M500.13.4   Wind Load on Solid Signs -------------
    Public Sub New()

        ' Defaults give B/s = 2 and s/h = 0.5, so every lookup has in-range ratios before SetAll
        ' replaces them.
        B = 20
        H = 20
        S = 10
        Solidity = New Parameter("ε", "Solidity Ratio", 100, Unit.None.Places3, "ENGLISH")
        Lr = 1

    End Sub

    ''' <summary>
    ''' Net force coefficient shared by Cases A and B; Calc_Cf sets it and ProcessDoubleFaced may
    ''' replace it through its ByRef argument.
    ''' </summary>
    Protected Property CfAB As Double  'Part of 29.6 - Chapter 29-3
    ''' <summary>
    ''' Case C coefficients, one per region, kept index-aligned with Dist_C and Dist_C_Desc; every
    ''' add and remove touches all three together.
    ''' </summary>
    Protected Property CfC As New List(Of Double)
    ''' <summary>
    ''' End distance of each Case C region from the windward edge, in feet, as multiples of S until
    ''' the trimming loop in Not_Attached_To_Wall caps the last one at B.
    ''' </summary>
    Protected Property Dist_C As New List(Of Double)  'End distance of Trib Area
    Protected Property Dist_C_Desc As New List(Of String)

    Public Property B As Double
    Protected Property H As Double
    Protected Property S As Double
    ''' <summary>
    ''' Declared without a type, so it is Object: it holds a Parameter after the constructor and the
    ''' sign's Places4 value after SetAll.
    ''' </summary>
    Protected Property Solidity
    Protected Property Lr As Double

    Public Function Generate_Output() As ClsOutput_Collection Implements IMWFRSSolidSign.Generate_Output 'Chapter 29-3

        'Step 1 - Defininte ----------------------------

        Dim output As New ClsOutput_Collection

        ' CType throws if the current structure item is not a ClsSolidSign, so this class only
        ' runs with a sign selected.
        Dim SolidSign = CType(ASCE.Standard.Structures.CurrentItem, ClsSolidSign)

        ' Clamps the solidity stored on the sign object itself to 0.7 to 1, so 1.2 becomes 1 and
        ' 0.5 becomes 0.7. The Solidity field here changes only on the next SetAll. The dialog is
        ' suppressed during batch runs, but the log entry is always written.
        If SolidSign.Solidity.Places4 > 1 Then
            SolidSign.Solidity.Places4.Value = 1
            ValretroLog.ValretroLogAppend("Error, the solidity entered is > 1 which is impossible.  The value has been changed to 1.")
            If Not BatchTools.IsBatchProcess Then
                ValretroBox.Show("Error, the solidity entered is > 1 which is impossible.  The value has been changed to 1.")
            End If
        ElseIf SolidSign.Solidity.Places4 < 0.7 Then
            SolidSign.Solidity.Places4.Value = 0.7
            ValretroLog.ValretroLogAppend("Error, the solidity entered is < 0.7 which is impossible.  The value has been changed to 0.7.")
            If Not BatchTools.IsBatchProcess Then
                ValretroBox.Show("Error, the solidity entered is < 0.7 which is impossible.  The value has been changed to 0.7")
            End If
        End If

        'HEADER -  -----------------------
        output.AddHdr(1, $"MWFRS {ASCE.Standard.WindLoadType} {SolidSign.Name} per {Ref.Ch29.Other.Ref}", $"MWFRS {ASCE.Standard.WindLoadType} Pressures on {SolidSign.Name} per {Ref.Ch29.SolidSign.Ref}")

        Dim sld As ClsSolidSign = CType(ASCE.Standard.Structures.CurrentItem, ClsSolidSign)

        ' Image widths differ by layout: 500 for the wall-mounted picture and 600 for the
        ' free-standing one.
        If AnalysisMethods.ShowGraphics Then
            output.AddBlank()
            If sld.AttachWall Then
                output.AddImage(Ref.Ch29.SolidSign.ImageWall, 500)
            Else
                output.AddImage(Ref.Ch29.SolidSign.ImageNoWall, 600)
            End If
        End If
        ' AttachWall selects the whole method of analysis, not just the picture: wall signs use
        ' C&C pressures, free-standing signs use force coefficients.
        If sld.AttachWall Then
            output.Add(Attached_To_Wall)
        Else
            output.Add(Not_Attached_To_Wall)
        End If

        Return output

    End Function

    ''' <summary>
    ''' Clears CfAB and the Case C lists so nothing from a previously analysed sign remains before
    ''' Calc_Cf refills them. All lengths are copied in feet, the unit every later formula assumes.
    ''' </summary>
    Public Sub SetAll(ByVal SolidSign As ClsSolidSign) 'Step 2

        CfAB = 0.0
        CfC.Clear()
        Dist_C.Clear()
        Dist_C_Desc.Clear()

        With SolidSign
            B = .B.Feet
            H = .H.Feet
            S = .S.Feet
            Solidity = .Solidity.Places4
            Lr = .Lr.Feet
        End With

    End Sub

    ''' <summary>
    ''' R = 1 − (1 − ε)^1.5. For example, ε = 0.8 gives 1 − 0.2^1.5 ≈ 1 − 0.089 = 0.911, ε = 1 gives
    ''' 1, and the clamp floor ε = 0.7 gives about 0.836.
    ''' </summary>
    Protected Function ReductionFactor() As Parameter 'Step 5 - eq 30.6-1 and 30.6-2
        Return New Parameter("R", $"Reduction factor to account for openings:  (1-(1-{Solidity}){Superscript("", "3/2")})", Double.Parse(1 - (1 - Solidity) ^ 1.5))
    End Function

    ''' <summary>
    ''' Only clearances with s/h above 0.8 reduce Case C. s/h = 0.9 gives 0.9, s/h = 1 gives 0.8,
    ''' and anything at or below 0.8 returns 1 so the product in the Case C table is unchanged.
    ''' </summary>
    Protected Function ReductionFactor_CaseC() As Parameter
        'FBC 2017 31-4  M500.13.4 Case C
        If S / H > 0.8 Then
            Return New Parameter(Subscript("R", "c"), "Reduction factor for Case C since s/h > 0.8: (1.8-s/h)", 1.8 - S / H)
        Else
            Return New Parameter(Subscript("R", "c"), "Reduction factor for Case C not applicable since s/h <= 0.8", 1)
        End If
    End Function

    ''' <summary>
    ''' Returns 1 when Lr ≤ 0. Otherwise the ratio Lr/s is mapped through the breakpoints 0→1,
    ''' 0.3→0.9, 1→0.75 and 2→0.6, and any ratio of 2 or more is held at 0.6. For example, Lr = S
    ''' gives exactly 0.75. The ratio line is attached as OutputPre so it prints ahead of the
    ''' factor.
    ''' </summary>
    Protected Function ReductionFactor_Lr() As Parameter

        '29.6-3 when Lr > 0 -------------------
        '-----------------------------------------
        'Additional reduction factor for return corner per FBC 2017 Figure 31-4 M500.13.4
        Dim ch29 As New Ref.Ch29.SolidSign
        Dim Rlr As Double
        Dim LrStr = Subscript("L", "r")

        If Lr > 0 Then
            Dim output As New ClsOutput_Collection

            output?.Add($"{LrStr}/s", $"Ratio of {LrStr} / s", Lr / S)
            Select Case Lr / S
                Case Is <= 0.3
                    Rlr = Interpolate_LinLin(0, Lr / S, 0.3, 1, 0.9, True)
                Case Is <= 1
                    Rlr = Interpolate_LinLin(0.3, Lr / S, 1, 0.9, 0.75, True)
                Case Is < 2
                    Rlr = Interpolate_LinLin(1, Lr / S, 2, 0.75, 0.6, True)
                Case Is >= 2
                    Rlr = 0.6
                Case Else
                    'Error.  It can't go here
                    Rlr = 1
            End Select
            Dim ParameterRlr As New Parameter(Subscript("R", "lr"), "Reduction factor for return corner per " & ch29.Ref, Rlr)
            ParameterRlr.OutputPre = output
            Return ParameterRlr
        End If
        Return New Parameter(Subscript("R", "lr"), "Reduction factor for return corner not applicable", 1)

    End Function

    ''' <summary>
    ''' Sets B, S and H directly, bypassing SetAll and the sign object, then runs Calc_Cf. CfC is
    ''' padded with zeros to seven entries so the fixed keys CfC0 to CfC6 always exist. The
    ''' 3s-to-10s branch yields four real values; the B/s &gt; 10 branch yields seven.
    ''' </summary>
    Public Function UnitTest_Calc_Cf(_B As Double, _s As Double, _h As Double) As Entries 'Not used in a flow
        B = _B
        S = _s
        H = _h
        Calc_Cf()
        If CfC.Count < 7 Then
            For i = CfC.Count To 6
                CfC.Add(0.0)
            Next
        End If
        Return New Entries From {{"CfAB", CfAB}, {"CfC0", CfC(0)}, {"CfC1", CfC(1)}, {"CfC2", CfC(2)}, {"CfC3", CfC(3)}, {"CfC4", CfC(4)}, {"CfC5", CfC(5)}, {"CfC6", CfC(6)}}
    End Function

    ''' <summary>
    ''' Looks up CfAB from the table with B/s against the 14 row keys and s/h against the 9 column
    ''' keys. The Case C coefficients are only built when B/s ≥ 2; Cf_interp slot 0 is never used.
    ''' </summary>
    Protected Sub Calc_Cf() 'Step 8, 8a and 8b           <---- Figure 29.6-1-----

        Dim l_div_s As Double = B / S   'step 6
        Dim Cf_interp(8) As Double
        ' The final key 999999 repeats the previous row or column of values, so the table stays
        ' flat beyond B/s = 45 and s/h = 1.
        Dim LoH As New List(Of Double) From {0.0, 0.05, 0.1, 0.2, 0.5, 1.0, 2.0, 4.0, 5.0, 10.0, 20.0, 30.0, 45.0, 999999}  'Step 16 values
        Dim sDivH As New List(Of Double) From {0.0, 0.16, 0.2, 0.3, 0.5, 0.7, 0.9, 1.0, 999999}
        Dim CfAB_interp As New List(Of List(Of Double)) From { _
            New List(Of Double) From {1.95, 1.95, 1.95, 1.95, 1.95, 1.9, 1.85, 1.8, 1.8},
            New List(Of Double) From {1.95, 1.95, 1.95, 1.95, 1.95, 1.9, 1.85, 1.8, 1.8},
            New List(Of Double) From {1.9, 1.9, 1.9, 1.9, 1.85, 1.85, 1.75, 1.7, 1.7},
            New List(Of Double) From {1.85, 1.85, 1.85, 1.85, 1.8, 1.75, 1.7, 1.65, 1.65},
            New List(Of Double) From {1.85, 1.85, 1.8, 1.8, 1.75, 1.7, 1.6, 1.55, 1.55},
            New List(Of Double) From {1.8, 1.8, 1.8, 1.8, 1.75, 1.65, 1.55, 1.45, 1.45},
            New List(Of Double) From {1.8, 1.8, 1.8, 1.8, 1.7, 1.6, 1.5, 1.4, 1.4},
            New List(Of Double) From {1.85, 1.85, 1.8, 1.8, 1.7, 1.6, 1.45, 1.35, 1.35},
            New List(Of Double) From {1.85, 1.85, 1.8, 1.8, 1.7, 1.55, 1.45, 1.35, 1.35},
            New List(Of Double) From {1.85, 1.85, 1.85, 1.8, 1.7, 1.55, 1.4, 1.3, 1.3},
            New List(Of Double) From {1.9, 1.9, 1.9, 1.85, 1.7, 1.55, 1.4, 1.3, 1.3},
            New List(Of Double) From {1.9, 1.9, 1.9, 1.85, 1.7, 1.55, 1.4, 1.3, 1.3},
            New List(Of Double) From {1.95, 1.95, 1.95, 1.85, 1.75, 1.55, 1.4, 1.3, 1.3},
            New List(Of Double) From {1.95, 1.95, 1.95, 1.85, 1.75, 1.55, 1.4, 1.3, 1.3}}
        'Step 8b determine CfAB
        Cf_interp(1) = List_InterpolateDouble(LoH, sDivH, CfAB_interp, B / S, S / H)
        CfAB = Cf_interp(1)

        'Step 9 Area and aspect ratio greater than 2 ---------------------------
        If l_div_s >= 2 Then
            ' Row keys for Case C by aspect ratio. The 3s-to-10s table has nine rows, matching
            ' keys 2 through 10; the wider table adds rows for 13 and 45 plus the sentinel.
            Dim LDivsList As New List(Of Double) From {2, 3, 4, 5, 6, 7, 8, 9, 10, 13, 45, 999999}
            CfC.Clear()
            Dist_C.Clear()
            'Step 9b
            If l_div_s > 10 Then    'Step 11a for 10 < l_div_s <= 45
                ' Column keys are distances from the windward edge. Each region's coefficient is
                ' read at that region's outer end, so "0 to s" is read at S. The 10.01·S and
                ' 99999999 columns keep the last region's values constant beyond 10s.
                Dim z As New List(Of Double) From {0.0, S, 2 * S, 3 * S, 4 * S, 5 * S, 10 * S, 10.01 * S, 99999999}
                Dim CfC_interp As New List(Of List(Of Double)) From { _
                    New List(Of Double) From {2.25, 2.25, 1.5, 1.15, 1.1, 0, 0, 0, 0},
                    New List(Of Double) From {2.6, 2.6, 1.7, 1.15, 1.1, 0, 0, 0, 0},
                    New List(Of Double) From {2.9, 2.9, 1.9, 1.3, 1.1, 0, 0, 0, 0},
                    New List(Of Double) From {3.1, 3.1, 2, 1.45, 1.05, 0, 0, 0, 0},
                    New List(Of Double) From {3.3, 3.3, 2.15, 1.55, 1.05, 0, 0, 0, 0},
                    New List(Of Double) From {3.4, 3.4, 2.25, 1.65, 1.05, 0, 0, 0, 0},
                    New List(Of Double) From {3.55, 3.55, 2.3, 1.7, 1.05, 0, 0, 0, 0},
                    New List(Of Double) From {3.65, 3.65, 2.35, 1.75, 1.0, 0, 0, 0, 0},
                    New List(Of Double) From {3.75, 3.75, 2.45, 1.85, 0.95, 0, 0, 0, 0},
                    New List(Of Double) From {4.0, 4.0, 2.6, 2.0, 1.5, 1.35, 0.9, 0.55, 0.55},
                    New List(Of Double) From {4.3, 4.3, 2.55, 1.95, 1.85, 1.85, 1.1, 0.55, 0.55},
                    New List(Of Double) From {4.3, 4.3, 2.55, 1.95, 1.85, 1.85, 1.1, 0.55, 0.55}}
                Cf_interp(2) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, S)
                Cf_interp(3) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (2 * S))
                Cf_interp(4) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (3 * S))
                Cf_interp(5) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (4 * S))
                Cf_interp(6) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (5 * S))
                Cf_interp(7) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (10 * S))
                Cf_interp(8) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (10.01 * S))
                'Step 12
                CfC.Add(Cf_interp(2))
                ' Region ends are stored in feet here. The last end, 9999·S, stands in for an
                ' unbounded region and is later cut back to B. For example, S = 10 and B = 120
                ' gives ends 10, 20, 30, 40, 50, 100 and 99990, and the last becomes 120.
                Dist_C.Add(S)
                Dist_C_Desc.Add("0 to s")
                CfC.Add(Cf_interp(3))
                Dist_C.Add(2 * S)
                Dist_C_Desc.Add("s to 2s")
                CfC.Add(Cf_interp(4))
                Dist_C.Add(3 * S)
                Dist_C_Desc.Add("2s to 3s")
                CfC.Add(Cf_interp(5))
                Dist_C.Add(4 * S)
                Dist_C_Desc.Add("3s to 4s")
                CfC.Add(Cf_interp(6))
                Dist_C.Add(5 * S)
                Dist_C_Desc.Add("4s to 5s")
                CfC.Add(Cf_interp(7))
                Dist_C.Add(10 * S)
                Dist_C_Desc.Add("5s to 10s")
                CfC.Add(Cf_interp(8))
                Dist_C.Add(9999 * S)
                Dist_C_Desc.Add(">10s")
            Else    '  Using table 29.6-1 -------

                ' Used when 2 ≤ B/s ≤ 10: four regions with ends at s, 2s, 3s and 10s, always
                ' longer than the sign because B ≤ 10s.
                Dim z As New List(Of Double) From {0.0, S, 2 * S, 3 * S, 10 * S}
                Dim CfC_interp As New List(Of List(Of Double)) From { _
                    New List(Of Double) From {2.25, 2.25, 1.5, 1.15, 1.1},
                    New List(Of Double) From {2.6, 2.6, 1.7, 1.15, 1.1},
                    New List(Of Double) From {2.9, 2.9, 1.9, 1.3, 1.1},
                    New List(Of Double) From {3.1, 3.1, 2, 1.45, 1.05},
                    New List(Of Double) From {3.3, 3.3, 2.15, 1.55, 1.05},
                    New List(Of Double) From {3.4, 3.4, 2.25, 1.65, 1.05},
                    New List(Of Double) From {3.55, 3.55, 2.3, 1.7, 1.05},
                    New List(Of Double) From {3.65, 3.65, 2.35, 1.75, 1.0},
                    New List(Of Double) From {3.75, 3.75, 2.45, 1.85, 0.95}}

                Cf_interp(2) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, S)
                Cf_interp(3) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (2 * S))
                Cf_interp(4) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (3 * S))
                Cf_interp(5) = List_InterpolateDouble(LDivsList, z, CfC_interp, B / S, (10 * S))
                CfC.Add(Cf_interp(2))
                Dist_C.Add(S)
                Dist_C_Desc.Add("0 to s")
                CfC.Add(Cf_interp(3))
                Dist_C.Add(2 * S)
                Dist_C_Desc.Add("s to 2s")
                CfC.Add(Cf_interp(4))
                Dist_C.Add(3 * S)
                Dist_C_Desc.Add("2s to 3s")
                CfC.Add(Cf_interp(5))
                Dist_C.Add(10 * S)
                Dist_C_Desc.Add("3s to 10s")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order matters here. Calc_Cf must run before CfAB is read for the Case A/B parameter, and
    ''' ProcessDoubleFaced may change CfAB before the forces are computed, so F uses the adjusted
    ''' value.
    ''' </summary>
    Protected Function Not_Attached_To_Wall() As ClsOutput_Collection 'Step 3 --
        Dim sld As ClsSolidSign = CType(ASCE.Standard.Structures.CurrentItem, ClsSolidSign)
        Dim output As New ClsOutput_Collection
        Dim ParameterQh As Parameter = ASCE.Standard.Qh(False)

        '---- Step 6 ----------------------------------
        Dim ParameterR = ReductionFactor()
        output.Add(ParameterR)

        'Step 7 and 8
        Dim CommentC As String = "Force Coefficient from " & Ref.Ch29.SolidSign.Ref
        Dim ParameterCf As New Parameter(Subscript("C", "f"), CommentC)
        Dim ParameterCr = ReductionFactor_CaseC()
        output.Add(ParameterCr)

        Calc_Cf()

        ' Gross face area s·B; for example, B = 20 and S = 10 give 200 ft².
        Dim As_calc = S * B
        output.Add(Subscript("A", "s"), $"Gross Area of {sld.Name}:  B•s", As_calc, "ENGLISH", Unit.Area.Ft_m_2place)
        Dim AspectRatio As New Parameter("B/s", "Aspect Ratio:  B/s", B / S)
        Dim ClearanceRatio As New Parameter("s/h", "Clearance Ratio: s/h", S / H)
        Dim ParameterCfAB As New Parameter(Subscript("C", "f"), "Net Force Coefficient for Case A and B per " & Ref.Ch29.SolidSign.Ref, CfAB)
        'Case A ------
        output.Add(AspectRatio, ClearanceRatio, ParameterCfAB)

        '-----------
        ProcessDoubleFaced(sld, CfAB, output)
        '-----------

        'Step 14                Figure 29.6-1 Sheet 3
        Dim e = CaseB_eccentricity(sld, output)

        ' The moment arm is the height of the force above the base. It is h − s/2, the face
        ' centroid, unless s/h is within 0.01 of 1, in which case it is h/2 + 0.05h. For example,
        ' H = 20 and S = 10 give 15 ft, while S = H = 20 gives 11 ft.
        Dim OvertunringDist As New Units.Length(Me, If(ClearanceRatio.Value.IsEqual(1, 0.01), "h/2+0.05•h", "h-s/2"), $"Moment arm for X Moment: {If(ClearanceRatio.Value.IsEqual(1, 0.01), "h/2+0.05•h", "h-s/2")}") With {.SetDefaultValue = Units.Length.From.Feet(If(ClearanceRatio.Value.IsEqual(1, 0.01), H / 2 + 0.05 * H, H - S / 2))}
        Dim ParameterF = ASCE.Standard.ForceOther(sld.H.Feet, CfAB, As_calc)
        ' Case A uses the unreduced force F and moment F × arm; the opening reduction R is applied
        ' only in the Case B and Case C results below.
        Dim MomentM As New Units.Moment(Me, "M", $"Overturning Moment: F•({OvertunringDist})") With {.SetDefaultValue = Units.Moment.From.PoundFoot(ParameterF.Value * OvertunringDist.Feet)}   '<---------------------------- units change to ft-lb (From FT-Lb)
        Dim ReducedParameterF As New Parameter(Subscript("F", "1"), $"Reduced Design Force: {ParameterF}•{ParameterR}", ParameterF.Value * ParameterR, Unit.Force.Lb_N, "ENGLISH")
        Dim ReducedMomentM1 As New Units.Moment(Me, Subscript("M", "1"), $"Overturning Moment: {ReducedParameterF}•({OvertunringDist})") With {.SetDefaultValue = Units.Moment.From.PoundFoot(ReducedParameterF.Value * OvertunringDist.Feet)}  '<---------------------------- units change to ft-lb (From FT-Lb)
        Dim ReducedMomentT As New Units.Moment(Me, Subscript("T", "1"), $"Torsion about Vertical Axis: {ReducedParameterF}•e•b") With {.SetDefaultValue = Units.Moment.From.PoundFoot(ReducedParameterF.Value * e * B)}

        '- --------------------------------------------------------------------------------------------------------------------------------------------- -

        Dim Dx As Double = e * B
        ' When s/h ≈ 1, s ≈ h, so 0.05·S gives the same upward offset as the 0.05h in the
        ' engineering-judgment note. Otherwise it stays 0, and that 0 is what goes to CheckOut.
        Dim e2 As Double = 0.0
        If ClearanceRatio.Value.IsEqual(1, 0.01) Then
            'Case C 
            'engineering judgment: where s/h = 1, it is recommended that pressures be applied 0.05h above the center
            e2 = 0.05 * S
        End If

        ' Built once and reused in Cases A, B and C. When s/h is not ≈ 1 it stays empty, so adding
        ' it under Case C prints nothing.
        Dim outputExtra As New ClsOutput_Collection
        output.AddBlank()
        output.AddLine("Case A:  Resultant force acts normal to face through geometric center", Colors.DarkGreen)
        If ClearanceRatio.Value.IsEqual(1, 0.01) Then
            outputExtra.AddLine($"         and since {ClearanceRatio} = 1 then consider force acting 0.05*s above the geometric center", Colors.DarkGreen)
            outputExtra.AddBlank()
            outputExtra.Add("0.05•s", $"Since {ClearanceRatio} = 1, load applied at vertical offset from geom center", e2, "ENGLISH", Unit.Length.Ft_m_3places)
            output.Add(outputExtra)
        End If
        output.Add(ParameterF.Output)
        output.Add(MomentM)

        output.AddBlank()
        Dim EText = Ref.Ch29.SolidSign.EText
        output.AddLine("Case B:  Resultant force acts normal to face at a distance from the geometric", Colors.DarkGreen)
        output.AddLine("         center toward the windward edge equal to " & EText & " times the average width", Colors.DarkGreen)
        If ClearanceRatio.Value.IsEqual(1, 0.01) Then
            output.Add(outputExtra)
        End If
        output.Add(Subscript("D", "x"), "Force Offset from Center toward windward edge:  " & EText & "•B", Dx, "ENGLISH", Unit.Length.Ft_m_3places)
        output.Add(ParameterF.Output)
        output.Add(ReducedParameterF.Output)
        output.Add(ReducedMomentT)
        output.Add(ReducedMomentM1)
        output.AddBlank()

        'Checkout
        ASCE.Standard.CheckOut.Add("As", As_calc)
        ASCE.Standard.CheckOut.Add("B/s", AspectRatio)
        ASCE.Standard.CheckOut.Add("s/h", S / H)
        ASCE.Standard.CheckOut.Add("Cf_AB", CfAB)
        ASCE.Standard.CheckOut.Add("0.05*s", e2)
        ASCE.Standard.CheckOut.Add("Dx", Dx)
        ASCE.Standard.CheckOut.Add("F", ReducedParameterF)

        ' Uses the same B/s ≥ 2 condition under which Calc_Cf fills CfC, so the region lists are
        ' populated when this block runs.
        If AspectRatio.Value.IsGreaterThanOrEqual(2, 0.01) Then '        <<-----------------    Case C  ------------------------
            output.AddLine("Case C:  Since B/s >= 2 then B need not be considered and Case C must be considered", Colors.DarkGreen)
            output.AddLine("         Forces act normal to the face and through the geometric center of each region", Colors.DarkGreen)
            output.Add(outputExtra)
            output.AddBlank()

            ' These lists hold Object rather than Double so the Total row can hold a blank string
            ' in columns that are not summed.
            Dim Date_Dist_C As New List(Of Object)
            Dim End_Dist_C As New List(Of Object)
            Dim xl_Dist_C As New List(Of Object)
            Dim Cf_DistC_List As New List(Of Object)
            Dim Pc_List As New List(Of Object)
            Dim AreaC As New List(Of Double)
            Dim Fc As New List(Of Double)
            Dim F As New List(Of Double)
            Dim M As New List(Of Double)
            Dim Mxc As New List(Of Double)
            Dim Cf_DistC As Double
            Dim M_xc As Double
            Dim M_yc As Double
            'Take a rectangular trib area and break it into smaller segments and calculate pritential OTM regions
            Dim EndSegment As Integer
            ' Cuts the region list at the sign length B. At the first end that reaches B, if the
            ' previous end was short of B that end is trimmed to B, and all later regions are
            ' removed. For example, S = 10 and B = 25 give ends 10, 20, 30 and 100; 30 becomes 25
            ' and the 100 region is dropped. If no later regions exist, nothing is removed and the
            ' loop continues.
            For i As Integer = 0 To Dist_C.Count - 1
                If Dist_C(i) >= B Then  'Check to see if you have reached a level that exceed the length do not create an additional segment past that point. (ie the l > x loop in flowchart of Fig 29.6-1 sheet 4)
                    'account for when the last segment and the end of the building should both be included
                    If Dist_C(i - 1) < B Then  'check right before to see if you are over a section.  If this is the first section not full than it needs to be trimmed.
                        Dist_C(i) = B
                        EndSegment = i + 1 'Catch the case when it needs to be trimmed
                    ElseIf Dist_C(i - 1).IsEqual(B, 0.01) Then  'If you currently only have the edge of the building zone then use this value
                        EndSegment = i + 1
                    End If
                    If Dist_C.Count - 1 >= EndSegment Then 'only run if you have not hit the final topic size segment which is 10s
                        For j As Integer = Dist_C.Count - 1 To EndSegment Step -1
                            Dist_C.RemoveAt(j)
                            CfC.RemoveAt(j)
                            Dist_C_Desc.RemoveAt(j)
                        Next
                        Exit For
                    End If
                End If
            Next

            Dim Rlr_List As New List(Of Object)
            Dim ParameterA = New Parameter("A", "Area Of Region: (End Dist - Start Dist)•s")
            Dim ParameterFc = New Parameter(Subscript("F", "c"), $"{ASCE.Standard.ForceOther(0, 0, 0, True, "F", Nothing, "A", Nothing).Description}")
            Dim ParameterPc = New Parameter(Subscript("P", "c"), $"{ASCE.Standard.ForceOther(0, 0, 0, True, "F", Nothing, "", Nothing).Description}")
            Dim ParameterRlr = New Parameter(Subscript("R", "lr"), "Reduction factor for return corner per " & Ref.Ch29.SolidSign.Ref & " which applies for 0 to s for B/s ≥ 5")
            Dim ParameterF1 = New Parameter(Subscript("F", "c1"), $"Reduced Force acting on Region:  {ParameterFc}•{ParameterR}•{ParameterRlr}•{ParameterCr}")
            Dim ParameterXc = New Parameter(Subscript("X", "c"), "Horizontal Distance from windward edge to geometric center: B/2 = " & Unit.Length.Ft_m_3places.SendStrToForm(B / 2, True, False))
            Dim ParameterXl = New Parameter(Subscript("X", "l"), "Horizontal distance from windward edge to load:  0.5•(Start_Dist + End_Dist)")
            Dim ParameterMx = New Parameter(Subscript("M", "x"), $"Moment about Base: {ParameterF1}•({OvertunringDist})")
            Dim ParameterMyc = New Parameter(Subscript("M", "y"), $"Moment about geometric center due to force: {ParameterF1}•(Load_Dist - {ParameterXc})")

            'Step 14
            For z As Integer = 0 To CfC.Count - 1
                'step 16 Figure 29.6-1 Sheet 4
                Dim StartDist As Double = If(z = 0, 0, Dist_C(z - 1))
                Date_Dist_C.Add(StartDist)
                'FBC 2017 31-4  M500.13.4: When using reduction factor for Lr you see from Fig. M500.13.4-1 in the FBC that there are 
                'linear ratios for x/b and Rlr where x/b = begining and end of a region.  For example the ratio between 4b and 5b the 
                'ratio of x/b is from 4-5 and the associated Rlr for example is 1 at 4 and 0.9 at 5 therefore if you enter a sign
                'that is 4.5 times longer than the sign itself then the Rlr is approximately 0.95 instead of 1.
                Dim Rlr As Double = If(z = 0, If(AspectRatio >= 5, CDbl(ReductionFactor_Lr()), If(AspectRatio > 4 And AspectRatio < 5, Interpolate_LinLin(4, CDbl(AspectRatio), 5, 1, CDbl(ReductionFactor_Lr()), True), 1)), 1)
                Rlr_List.Add(Rlr)
                Dim EndDist As Double = If(z = CfC.Count - 1, B, Dist_C(z))
                End_Dist_C.Add(EndDist)
                Cf_DistC = CfC(z)
                ' Region area is its length times the face height s; for example, the 2s-to-3s
                ' region with S = 10 covers 10 × 10 = 100 ft².
                Dim Area_C As Double = (EndDist - StartDist) * S
                Dim Sub_Fc = ASCE.Standard.ForceOther(sld.H.Feet, CfC(z), Area_C, True, ParameterFc, ParameterCf, "A", Nothing)
                ' Passing an area of 1 makes ForceOther return the force on one square foot, which
                ' the table reports as the region pressure Pc.
                Dim Sub_Pc = ASCE.Standard.ForceOther(sld.H.Feet, CfC(z), 1, True, ParameterFc, ParameterCf, "", Nothing)   'This returns Pc for '1 square ft. res
                ' F1 = Fc·R·Rlr·Rc: the openings reduction, return-corner reduction and Case C
                ' clearance reduction all multiply the region force.
                Dim Sub_F1 As New Parameter(ParameterF1.Parameter, $"{Sub_Fc}•{ParameterR}•{Rlr}•{ParameterCr}", Sub_Fc * ParameterR * Rlr * ParameterCr, Unit.Force.Lb_N, "ENGLISH")
                'moment
                M_xc = Sub_F1 * (0.5 * (EndDist + StartDist) - B / 2)
                M_yc = Sub_F1 * OvertunringDist.Feet
                Dim Dist_xl As Double = 0.5 * (StartDist + EndDist)
                Cf_DistC_List.Add(Cf_DistC)
                xl_Dist_C.Add(Dist_xl)
                AreaC.Add(Area_C)
                Fc.Add(Sub_Fc)
                Pc_List.Add(Sub_Pc)
                F.Add(Sub_F1)
                Mxc.Add(M_yc)
                M.Add(M_xc)
            Next
            ' Appends the Total row so every list has one more entry than there are regions. Area,
            ' forces and both moments are summed; the other columns are blank. "Total" is added to
            ' the Dist_C_Desc field itself.
            Dist_C_Desc.Add("Total")
            Date_Dist_C.Add("")
            End_Dist_C.Add("")
            xl_Dist_C.Add("")
            Cf_DistC_List.Add("")
            Rlr_List.Add("")
            AreaC.Add(AreaC.Sum)
            Fc.Add(Fc.Sum)
            Pc_List.Add("")
            F.Add(F.Sum)
            Mxc.Add(Mxc.Sum)
            M.Add(M.Sum)

            ' The table columns are index-aligned lists, so each row reads region i across
            ' Dist_C_Desc and all the value lists built above.
            Dim ReportTable As New ClsTableData(Me, 1, "Case C", $"MWFRS Pressures per {Ref.Ch29.SolidSign.Ref} on {sld.Name}", ASCE.Standard.LoadFac_String)
            ReportTable.Cols.AddStrings(Dist_C_Desc, "Range")
            ReportTable.Cols.AddCol("Start", "Dist", Unit.Length.Ft_m_3places, 2, 1, Date_Dist_C)
            ReportTable.Cols.AddCol("End", "Dist", Unit.Length.Ft_m_3places, 2, 1, End_Dist_C)
            ReportTable.Cols.AddCol(ParameterXl.Parameter, "", Unit.Length.Ft_m_3places, 2, 1, xl_Dist_C)
            ReportTable.Cols.AddCol(ParameterCf.Parameter, "", Unit.None.Places3, 2, 1, Cf_DistC_List)
            ReportTable.Cols.AddCol(ParameterRlr.Parameter, "", Unit.None.Places3, 2, 1, Rlr_List)
            ReportTable.Cols.AddCol(ParameterPc.Parameter, "", Unit.WindPress.Psf_Pa, Pc_List)
            ReportTable.Cols.AddDouble(ParameterA.Parameter, "", Unit.Area.Ft_m_2place, AreaC)
            ReportTable.Cols.AddDouble(ParameterFc.Parameter, "", Unit.Force.Lb_N, Fc)
            ReportTable.Cols.AddDouble(ParameterF1.Parameter, "", Unit.Force.Lb_N, F)
            ReportTable.Cols.AddDouble(ParameterMx.Parameter, "", Unit.Moment.Lbft_Nm_Places0, Mxc)
            ReportTable.Cols.AddDouble(ParameterMyc.Parameter, "", Unit.Moment.Lbft_Nm_Places0, M)
            ReportTable.Notes.Add(ParameterCf, ParameterA, ParameterFc, ParameterPc, ParameterF1, ParameterXc, ParameterXl, ParameterMx, ParameterMyc, ParameterRlr)
            output.Add(ReportTable.Output)

            'Checkout
            ASCE.Standard.CheckOut.AddLists("Start_Dist", Dist_C_Desc, Date_Dist_C)
            ASCE.Standard.CheckOut.AddLists("End_Dist", Dist_C_Desc, End_Dist_C)
            ASCE.Standard.CheckOut.AddLists("xl", Dist_C_Desc, xl_Dist_C)
            ASCE.Standard.CheckOut.AddLists("Cf", Dist_C_Desc, Cf_DistC_List)
            ASCE.Standard.CheckOut.AddLists("A", Dist_C_Desc, AreaC)
            ASCE.Standard.CheckOut.AddLists("F", Dist_C_Desc, Fc)
            ASCE.Standard.CheckOut.AddLists("M", Dist_C_Desc, M)
        End If


        ' - Column Loading ------------------------------------------------------------------------------------------------------------
        If sld.IsColumnValid Then
            output.AddLine("Wind Load Acting on Column(s):")
            Dim Dc As New Parameter(sld.ColumnWidth.Feet, Subscript("D", "c"), "Width Of Column", Unit.Length.Ft_m_3places)
            Dim hc As New Parameter(sld.H.Feet - sld.S.Feet, Subscript("h", "c"), $"Height of Column: h - s", Unit.Length.Ft_m_3places)
            Dim ParameterFR As New Parameter(hc / Dc, $"{hc}/{Dc}", $"Ratio: {hc} / {Dc}", Unit.None.Places3)
            Dim z As New Parameter(hc.Value, "z", $"Height to top of columns: {hc}", Unit.Length.Ft_m_3places)
            Dim qz = ASCE.Standard.Qz(False, z, False)
            ' Dc·√qz, shown as the input the chimney shape-factor lookup depends on, alongside the
            ' height and column shape passed to ClsChimney.
            Dim Dq As New Parameter(Dc * qz.Value ^ 0.5, Subscript("Dq", "z"), $"Parameter for Shape Fac: {Dc}*{qz.Superscript("0.5")}", Unit.None.Places3)
            Dim Chimney As New ClsChimney(z, 0, Dc, sld.ColumnShape)
            Dim Cf As New Parameter(Chimney.Cf, Subscript("C", "fc"), $"Shape Factor of Column {Ref.Ch29.Chimney.Ref}", Unit.None.Places3)
            Dim Ac As New Parameter(Dc * hc, Subscript("A", "c"), $"Area of a Column: {hc}•{Dc}", Unit.Area.Ft_m_2place)
            Dim ParameterClF As Parameter = ASCE.Standard.ForceOther(hc + GlobalVars.RefElevs.Base_Dist, Cf, Ac, True, Subscript("F", "c"), Cf, Ac, sld.ColumnQtyParam)
            ParameterClF.Description = "Force on Column(s): " & ParameterClF.Description

            output.Add(sld.ColumnQtyParam, Dc, hc, ParameterFR, z, qz, Dq, Cf, Ac, ParameterClF)

        End If

        Return output

    End Function

    ''' <summary>
    ''' The sign's gross area B·S is forced in as the C&amp;C effective area, and its zone is taken
    ''' from the sign, so the pressure coefficients reflect the whole face rather than a default
    ''' area.
    ''' </summary>
    Protected Function Attached_To_Wall() As ClsOutput_Collection 'Section 6.4 Area 

        Dim sld As ClsSolidSign = CType(ASCE.Standard.Structures.CurrentItem, ClsSolidSign)

        Dim output As New ClsOutput_Collection

        Dim As_calc As New Parameter(B * S, Subscript("A", "s"), "Gross Area of Sign: B•S", Unit.Area.Ft_m_2place)

        Dim CC As New ClsCC
        CC.Zone = sld.Zone
        CC.Area_Override.SquareFeet.Value = As_calc

        ' h <= 60 ft uses Part 1. Taller signs use Part 2 under ASCE 7-22 or FBC 2023 and Part 3
        ' otherwise. This is set before CC.Reference, CC.GCpuValue and CC.GCpdValue are read, and
        ' it is reset to "None" right after GCpdValue.
        ASCE.Standard.CCAnalysis.CCType = If(sld.H.Feet <= 60, "Ch 30 Pt 1", If(ASCE?.Standard.CodeNameShort.[In]({"ASCE 7-22", "FBC 2023"}), "Ch 30 Pt 2", "Ch 30 Pt 3"))
        'Chapter 30 Pt 1 or Pt 2
        output.AddLineMulti($"Per {Ref.Ch29.SolidSign.RefAttachedWall} then Figure {CC.Reference} will be used to calculate pressures.", , HorizontalAlignment.Left, , , 105)
        output.Add("Zone", "Zone specified by User for location of the sign", sld.Zone, "ENGLISH", Unit.String)
        ' The uplift coefficient read from GCpuValue is reported as the negative coefficient, and
        ' GCpdValue below as the positive one. Each gives a total force at height h over the full
        ' gross area.
        Dim GCp_posneg As New Parameter(CC.GCpuValue, Subscript("GC", "p_neg"), $"Negative External Pressure Coefficient per Figure {CC.Reference}", Unit.None.Places3)
        Dim ParameterQz As Parameter = ASCE.Standard.Qz(False, sld.H.Feet)
        Dim Pneg As Parameter = ASCE.Standard.ForceOther(sld.H.Feet, GCp_posneg, As_calc, True, Subscript("F", "neg"), GCp_posneg, As_calc)
        Dim GCp_pp As New Parameter(CC.GCpdValue, Subscript("GC", "p_pos"), $"Positive External Pressure Coefficient per Figure {CC.Reference}", Unit.None.Places3)
        ASCE.Standard.CCAnalysis.CCType = "None"
        Dim Ppos As Parameter = ASCE.Standard.ForceOther(sld.H.Feet, GCp_pp, As_calc, True, Subscript("F", "pos"), GCp_pp, As_calc)
        output.Add(As_calc, ParameterQz, GCp_posneg, Pneg)
        output.AddBlank()
        output.Add(GCp_pp, Ppos)

        Return output

    End Function

    ''' <summary>
    ''' Receives CfAB by reference so a double-faced sign can replace the Case A/B coefficient
    ''' before any force is computed from it.
    ''' </summary>
    Protected MustOverride Sub ProcessDoubleFaced(SolidSign As ClsSolidSign, ByRef Cf_AB As Double, Output As ClsOutput_Collection)
    ''' <summary>
    ''' Returns the Case B offset as a fraction of B, and may add its own working to the output when
    ''' a collection is passed.
    ''' </summary>
    Protected MustOverride Function CaseB_eccentricity(SolidSign As ClsSolidSign, Optional Output As ClsOutput_Collection = Nothing) As Double
End Class
