' Checks steel chimney shell elements to IS 6533: allowable compressive stress, actual stress
' unity ratios for each load combination, stiffening rings, and the standard load combinations.
' AllowableStresses must run first. It refills the private hot and cold allowable sets, one entry
' per element in RisElems order. ActualStresses then reads those sets by element index and by each
' combination's hot flag. ActualStresses turns FEA member end forces into SI stresses, divides
' them by the factored allowable, and keeps the worst ratio per element. Every check writes its
' results as report tables through ClsTableData.
Imports System.Math
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.General
Imports ZalsaDex.Html
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Tower
Imports PLUSManaged

<Serializable> Public Class ClsStress_Indian : Inherits StressBase : Implements IStressStandard
    Public Property Title As String = "Standard: IS 6533"
    ''' <summary>
    ''' Built from Title's value when the object is created, so the UI entry and its description
    ''' both start with the standard's name.
    ''' </summary>
    Public Property TitleUI As New UIEntry(Me, "Title", UITypes.Title, Unit.String, Title, "Indian Code IS6533: 1989 'Code of Practice for Design and Construction of Steel Chimneys'", "TitleUI") With {.Description = Title}

    ''' <summary>
    ''' Descriptive text passed to the Use_Kt entry. It contrasts scaling the cold yield stress by
    ''' Kt with using the yield stress at the hot design temperature, which are the two branches
    ''' taken in AllowableStresses.
    ''' </summary>
    Dim TT As String = MultiLine({
    "IS 6533 Pt 2 Para 7.7.1 indicates that for materials other than IS 226 and IS 2062 ",
    "that the values from Table 3 and/or Appendix C be multiplied by the ratio of Fy ",
    "divided by 250 (Where Fy is the yield stress of the material).  In addition, para ",
    "7.8.1 indicates that the permissible stress be multiplied by the Temperature ",
    "Coefficient Kt taken from Table 4.  If this 'Use_Kt' is checked, then this method",
    "is used as indicated in IS 6533 Pt 2 Para 7.7.1 and 7.8.1.",
    "",
    "It is Valretro's interpretation that the procedure outlined in IS 6533 is to account",
    "for the reduction in material yield stress at elevated temperatures.  Since our",
    "material database already has the actual yield stress values at elevated tempeartures,",
    "we feel it is justified to use those values, rather than (Fy/250)*Kt, we would use ",
    "Fy at the hot design temperature.  This was the method we used until v5496 of the",
    "and users requested an option to allow the user to use either method. By unchecking",
    "the option 'Use_Kt', you will be following Valretro's alterantive approach."
    })

    ''' <summary>
    ''' AllowableStresses tests this option to choose between the cold yield stress scaled by Kt on
    ''' hot passes and the element's hot or cold yield stress used directly.
    ''' </summary>
    Public Property Use_Kt As New Units.Boolean(Me, NameOf(Use_Kt), "Use the Kt value as specified in IS6533 Pt2 Table 4", TT, NameOf(Use_Kt))

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' These are the entries shown for this standard, in this display order.
            Return New IEntry() {TitleUI, Use_Kt, InclMomEcc, IsDetailedOutput}
        End Get
    End Property

    Public Overrides Sub Validate()
    End Sub

    ''' <summary>
    ''' Allowable stress sets, one entry per shell element. AllowableStresses fills them and
    ''' ActualStresses reads them by element index, so both must follow the same RisElems order.
    ''' </summary>
    Private Property AllowablesHot As New ClsAllow_Indian_Collection
    Private Property AllowablesCold As New ClsAllow_Indian_Collection

    ''' <summary>
    ''' Picks the hot or cold set by flag, so callers can read or replace either set without
    ''' branching themselves.
    ''' </summary>
    Private Overloads Property Allowables(IsHot As Boolean) As ClsAllow_Indian_Collection
        Get
            If IsHot Then Return AllowablesHot Else Return AllowablesCold
        End Get
        Set(ByVal value As ClsAllow_Indian_Collection)
            If IsHot Then AllowablesHot = value Else AllowablesCold = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults for a new standard: Kt scaling and the moment from vertical load eccentricity are
    ''' on, and the flange bolt spacing check is not disabled but has a zero multiple. Code_Stress
    ''' is set to INDIAN, which FileIO uses as its key prefix.
    ''' </summary>
    Public Sub New()
        Use_Kt.Value = True
        InclMomEcc.Value = True
        FlangeMaxBoltSpacingMultiple = 0
        DisableFlangeMaxBoltSpacing.Value = False
        Code_Stress = "INDIAN"
        AdjustAllowableStressForStressFac = True
        StressFacNormal = 1.0
        Me.Header = "Stress IS 6533"
    End Sub

    ''' <summary>
    ''' Copies Use_Kt and both allowable sets through their Clone methods, skipping any set that is
    ''' Nothing. CloneBase then copies the state held in StressBase.
    ''' </summary>
    Public Function Clone() As ClsStress_Indian
        Dim out As New ClsStress_Indian
        out.Use_Kt.Value = Use_Kt.Value
        With out : .AllowablesCold = AllowablesCold?.Clone : .AllowablesHot = AllowablesHot?.Clone : End With
        CloneBase(out)
        Return out
    End Function

    ''' <summary>
    ''' Base fields are handled first with the caller's prefix. Use_Kt is then keyed under that
    ''' prefix plus the Code_Stress value and a dot, so with the constructor default the key ends in
    ''' INDIAN.Use_Kt.
    ''' </summary>
    Overrides Sub FileIO(ByVal prefix As String) Implements IStressStandard.FileIO
        FileIOStressBase(prefix)
        prefix = prefix & Code_Stress & "."
        Use_Kt.All.LineIO(prefix & NameOf(Use_Kt), True)
    End Sub

    ''' <summary>
    ''' Returns the temperature factor Kt for a temperature in °C. It is 1.0 at or below 200 and 0.0
    ''' above 400. In between, the value comes from List_Lookup over the five-point table below,
    ''' which pairs each temperature with the factor at the same index, such as 300 with 0.67.
    ''' </summary>
    Private Function Calc_Kt(ByVal TemperatureC As Double) As Double
        Dim TempV As New List(Of Double)
        Dim Ktv As New List(Of Double)
        'Get Kt values
        With TempV
            .Add(200)
            .Add(250)
            .Add(300)
            .Add(350)
            .Add(400)
        End With

        With Ktv
            .Add(1.0)
            .Add(0.75)
            .Add(0.67)
            .Add(0.6)
            .Add(0.5)
        End With

        If TemperatureC <= 200 Then
            Return 1.0
        ElseIf TemperatureC > 400 Then
            Return 0.0
        Else
            Return List_Lookup(TempV, Ktv, TemperatureC, False, True)
        End If
    End Function

    ''' <summary>
    ''' Builds and reports the allowable compressive stress of every shell element. A guyed stack
    ''' (NumGuys &gt; 0) gets two passes, hot then cold; any other stack gets one pass. In a lift
    ''' analysis IsHot is forced to false, so every pass fills the cold set.
    ''' </summary>
    Public Overrides Function AllowableStresses(ByVal TOCLevel As Integer) As ClsOutput_Collection
        AllowableStresses = New ClsOutput_Collection
        For HotCold = 0 To If(RiserSelected.GuySys.NumGuys > 0, 1, 0)
            Dim IsHot As Boolean = If(IsLiftAnal, False, (HotCold = 0))
            ' The chosen set is emptied before it is refilled, so its entries stay index-aligned
            ' with RisElems, which ActualStresses relies on.
            If IsHot Then AllowablesHot.Clear() Else AllowablesCold.Clear()
            Dim Allow_Indian = Allowables(IsHot)
            Allow_Indian.Clear()

            AllowableStresses.AddHdr(TOCLevel, $"{RiserName}Indian Allowable Stress {IsHot.ToString_IsHot}", $"{RiserName}Allowable Stress Summary for Stack per Indian Code {IsHot.ToString_IsHot}", "Ref IS 6533 Part 2: 1989 'Code of Practice for Design and Construction of Steel Chimney'", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, HTMLFontStyle.Bold)

            ' Parallel columns for the report table, each getting one value per element in loop
            ' order. The exception is Ktvec, which is filled only on hot passes with Use_Kt on.
            Dim ELBvec As New List(Of Double)
            Dim Leffvec As New List(Of Double)
            Dim tvec As New List(Of Double)
            Dim Avec As New List(Of Double)
            Dim Bvec As New List(Of Double)
            Dim FySvec As New List(Of Double)
            Dim Allow_cvec As New List(Of Double)
            Dim Dinvec As New List(Of Double)
            Dim Tinvec As New List(Of Double)
            Dim Leffinvec As New List(Of Double)
            Dim Ktvec As New List(Of Double)

            For i As Integer = 0 To RisElems.Count - 1
                Dim elem As ClsRisElem = RisElems(i)
                ' Elevation and diameter go from feet to metres and thickness from inches to
                ' metres. The corroded thickness is used when the configuration is corroded.
                Dim ElBot As Double = RisElems.ElBot(elem) * 0.304801
                Dim dIN As Double = elem.OD * 0.304801
                Dim TIN As Double = elem.Thick(Config.Corroded) * 25.4 / 1000
                Dim LeffIN As Double = elem.Leff * 0.304801
                Dim Fy_Hot As Double
                ' With Use_Kt on, the cold yield stress is always taken and Kt is applied later,
                ' only on hot passes. With it off, the yield stress for the current hot or cold
                ' state is used. In both cases Fy is converted from psi to kPa.
                If Use_Kt Then Fy_Hot = elem.Fy(False) * Unit.Stress.Psi_KPa.Metric_Per_English Else Fy_Hot = elem.Fy(IsHot) * Unit.Stress.Psi_KPa.Metric_Per_English
                Dim Ai As New ClsAllow_Indian                   'The allowable stress
                With Ai
                    .T = TIN
                    ' D is the mean diameter: outside diameter less one thickness. For example, OD
                    ' 3.0 m and t 0.010 m give D = 2.990 m.
                    .D = dIN - .T

                    ' Slenderness factor A is 1 below h_e/D of 21. For h_e/D = 30, 0.019·30 =
                    ' 0.57, squared 0.3249, so A = 1/1.1649 ≈ 0.858. At exactly 21 the formula
                    ' gives about 1.0008.
                    If LeffIN / .D < 21 Then .A = 1 Else .A = 1 / (0.84 + (0.019 * LeffIN / .D) ^ 2)

                    ' Local buckling factor B is 1 below D/t of 130. For D/t = 200, t/D = 0.005,
                    ' so 270·0.005 = 1.35 and 1-0.335 = 0.665, giving B ≈ 0.898. At exactly 130
                    ' the formula gives about 1.007.
                    If .D / .T < 130 Then
                        .B = 1
                    Else
                        .B = 270 * (.T / .D) * (1 - 67 * (.T / .D))
                    End If

                    ' Kt uses the element's hot temperature, converted from °F to °C. Example: Fy
                    ' 250,000 kPa, A = B = 1 and Kt 0.75 give 0.5·250,000·0.75 = 93,750 kPa.
                    If Use_Kt And IsHot Then
                        Dim KtVal As Double = Calc_Kt(TemperatureConvert_FtoC(elem.TempH))
                        Ktvec.Add(KtVal)
                        .Allow = 0.5 * (Fy_Hot * KtVal) * .A * .B   'kPa
                    Else
                        .Allow = 0.5 * Fy_Hot * .A * .B   'kPa
                    End If

                    ' The table lists keep ratios as they are and convert stresses from kPa to MPa
                    ' by dividing by 1000, so the example allowable is listed as 93.75.
                    ELBvec.Add(ElBot)
                    Leffvec.Add(LeffIN / .D)
                    tvec.Add(.D / .T)
                    Avec.Add(.A)
                    Bvec.Add(.B)
                    FySvec.Add(Fy_Hot / 1000)
                    Allow_cvec.Add(.Allow / 1000)

                    Leffinvec.Add(LeffIN)
                    Dinvec.Add(.D)
                    Tinvec.Add(.T)

                End With
                Allow_Indian.Add(Ai)
            Next

            ' These Parameter objects supply symbols and descriptions for column headers and the
            ' notes block. The sigma_y description follows whichever yield stress Use_Kt selected
            ' above.
            Dim D As New Parameter("D", "Mean Diameter (Corroded)")
            Dim t As New Parameter("t", "Corroded Thickness of Stack Shell")
            Dim h_e As New Parameter(Subscript("h", "e"), "Effective Ht for Buckling")

            Dim sigma_y As Parameter
            If Use_Kt Then sigma_y = New Parameter(Subscript("F", "y"), "Cold Yield stress of Stack") Else sigma_y = New Parameter(Subscript("F", "y"), "Hot Yield stress of Stack")

            Dim A As New Parameter("A", $"1/[0.84+(0.019•{h_e}/{D}){Superscript("", "2")}]  [{h_e}/{D}>21] OR 1 [{h_e}/{D}≤21]")
            Dim B As New Parameter("B", $"270•({t}/{D})•(1-67•({t}/{D})) [{D}/{t}>130] OR 1 [{D}/{t}≤130]")
            Dim Kt As New Parameter(Subscript("K", "t"), "Stress Concentration Factor")
            Dim sigma_allName As String = Subscript("σ", "Allow")
            Dim sigma_all As Parameter
            ' The allowable description shows Kt only in the branch where the calculation applies
            ' it.
            If Use_Kt Then
                sigma_all = New Parameter(sigma_allName, $"Allowable Compressive stress: 0.5•{sigma_y}•{Kt}•{A}•{B} [Annex C]")
            Else
                sigma_all = New Parameter(sigma_allName, $"Allowable Compressive stress: 0.5•{sigma_y}•{A}•{B}")
            End If

            Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Indian Allowable Stress Table", $"{RiserName}Indian Allowable Stress Table", "", False, False, True)
            Tbl.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, ELBvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, ELBvec, "METRIC", "ENGLISH")
            Tbl.Cols.AddDouble(h_e.Parameter, "", Unit.Length.Ft_m_3places, Leffinvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble(D.Parameter, "", Unit.Length.Ft_m_3places, Dinvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble(t.Parameter, "", Unit.Length.Ft_m_3places, Tinvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{h_e}/{D}", "", Unit.None.Places2, Leffvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{D}/{t}", "", Unit.None.Places2, tvec, "METRIC", "METRIC")
            ' The Kt column is added whenever Use_Kt is on, but on a cold pass Ktvec has no
            ' values.
            If Use_Kt Then Tbl.Cols.AddDouble(Kt.Parameter, "", Unit.None.Places3, Ktvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{sigma_y}", "", Unit.Stress.Ksi_Mpa.Places2, FySvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{A}", "", Unit.None.Places3, Avec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{B}", "", Unit.None.Places3, Bvec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble($"{sigma_all}", "Comp", Unit.Stress.Ksi_Mpa.Places2, Allow_cvec, "METRIC", "ENGLISH")
            Tbl.Cols.AddDouble($"{sigma_all}", "Comp", Unit.Stress.Ksi_Mpa.Places2, Allow_cvec, "METRIC", "METRIC")

            ' The notes list every parameter, Kt included, whether or not its column was added.
            Tbl.Notes.Add2Col(New Object() {D, t, h_e, sigma_y, A, B, Kt, sigma_all})

            ' Each pass appends one header and one table, so a guyed stack gets its sections in
            ' pass order.
            AllowableStresses.Add(Tbl.Output(Nothing, True))
        Next
    End Function

    ''' <summary>
    ''' A clone of the new record replaces the old one only when its WorstRatio is strictly higher.
    ''' Ties therefore keep the record from the earlier combination.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_Indian, ByVal NewActStress As ClsActual_Indian) As ClsActual_Indian
        'Compare  OldActStress to NewActStress  if NewActStress is worse, then Replace OldActStress with NewActStress
        Dim WorstOld As Double = OldActStress.WorstRatio
        Dim WorstNew As Double = NewActStress.WorstRatio
        If WorstNew > WorstOld Then OldActStress = NewActStress.Clone
        Return OldActStress
    End Function

    ''' <summary>
    ''' Evaluates each combination flagged for stress. For every element it reads member end forces,
    ''' forms axial and bending stress, and divides their sum by the allowable from the matching hot
    ''' or cold set scaled by the combination's stress factor. AllowableStresses must have filled
    ''' those sets for the same elements first.
    ''' </summary>
    Public Overrides Function ActualStresses(ByVal TOCLevel As Integer) As OutputResult
        Dim OutStressBC As New ClsOutput_Collection
        Dim OutStressBC_SC As New ClsOutput_Collection
        Dim ActStress_WorstCaseBC As New ClsActual_Indian_Collection

        ' Starts with one blank record per FEA element, which the first combination's records are
        ' compared against in Find_Worst_Act_Stress.
        ActStress_WorstCaseBC.CreateBlanks(FEA.RisElems.Count)

        Dim IsCorroded As Boolean = Config.Corroded

        For j As Integer = 0 To ComboLoads.Count - 1
            Dim Jcombo As ClsLoadCombo = ComboLoads(j)
            If Jcombo.Stress Then
                Dim SF As Double = Jcombo.SF.Places4.Value
                ' A stress factor that rounds to zero at four places would divide the allowable by
                ' zero, so it falls back to 1.0 under ASD or 0.6 otherwise.
                If IsZero(SF, 0.0001) Then SF = If(ComboLoads.ASD, 1.0, 0.6)

                Dim ActStress_Indian_Collect As New ClsActual_Indian_Collection
                ' Combination results are numbered after the primary loads and looked up by a
                ' 1-based string. With 5 primary loads, combination index 0 reads load "6".
                Dim LoadNumStress As Integer = PrimaryLoads.Count + j
                Dim LoadNumStressStr As String = (LoadNumStress + 1).ToString

                For i = 0 To RisElems.Count - 1
                    Dim E As ClsRisElem = RisElems(i)
                    Dim M As ClsMemb = FEA.Members.GetMembNum(E.MembNum)
                    Dim ActStress_Indian As New ClsActual_Indian
                    Dim MembEndForce As ClsMembEndForce
                    If IsLiftAnal Then

                        MembEndForce = FEA.MemberEndForces.GetForces(M.Num, 2, LoadNumStressStr, 0)
                    Else
                        MembEndForce = FEA.MemberEndForces.GetForces(M.Num, 2, LoadNumStressStr, 0)
                    End If

                    With ActStress_Indian
                        .ElBot = E.Elevation
                        .LoadIndex = Jcombo.Number
                        ' Shear and moment are resultants of the two transverse components. For
                        ' example, Fy 3 lb and Fz 4 lb give 5 lb, or about 22.24 N.
                        .Shear = (MembEndForce.Fy ^ 2 + MembEndForce.Fz ^ 2) ^ 0.5 * 4.44823             '.... Forces come in as lb, and are converted to N
                        .Moment = (MembEndForce.My ^ 2 + MembEndForce.Mz ^ 2) ^ 0.5 * 4.44823 * 0.304801 / 12   '........ Forces come in as ft-lb, and are converted to kN-m
                        .Vertical = MembEndForce.Fx * 4.44823
                        ' The eccentric moment P·e is added by magnitude. Moment is a square root
                        ' here and so is not negative, which means the absolute value of P·e
                        ' increases it.
                        If InclMomEcc Then
                            'Add in moment due to vertical load (P) and eccentricity (e)
                            Dim Eccentricity As Double = E.Dist_Centroid(IsCorroded) / 12 * 0.304801    'Change ft to m
                            Dim e_Vertical As Double = -.Vertical * Eccentricity 'get the additional moment due to eccentricity
                            If .Moment < 0 Then .Moment -= Abs(e_Vertical) Else .Moment += Abs(e_Vertical)
                        End If

                        Dim A As Units.Area = M.Ax
                        Dim Sect As Units.Volume = M.S
                        ' Stresses are force in newtons over the member's area or section modulus
                        ' in metres. The allowable below is multiplied by 1000 from kPa to reach
                        ' the same base.
                        .Fa = -.Vertical / A.SquareMeters             'kN/ m²
                        .Fb = .Moment / Sect.CubicMeters  'kN/ m²

                        ' The allowable set is chosen by the combination's own hot flag. Index i
                        ' assumes that set was filled in the same RisElems order.
                        Dim Allowset As ClsAllow_Indian_Collection = Me.Allowables(Jcombo.Config.IsHot)
                        Dim Allow_Indian As ClsAllow_Indian = Allowset(i)
                        ' The allowable is divided by SF. For example, 93,750 kPa with SF 0.75
                        ' becomes 125,000,000 on the stress base.
                        .Allow = Allow_Indian.Allow * 1000 / SF     'kN/m²

                        ' The unity ratio uses the absolute combined stress. For example, Fa 20
                        ' MPa and Fb 60 MPa against an allowable of 100 MPa give 0.8.
                        .Case1 = Abs(ActStress_Indian.Fa + .Fb) / .Allow

                    End With

                    Dim Worst As Double = ActStress_Indian.WorstRatio(ActStress_Indian.Controlling_Case)

                    ' The element's running worst case across all combinations is updated at index
                    ' i.
                    ActStress_WorstCaseBC.SetItem(Find_Worst_Act_Stress(ActStress_WorstCaseBC(i), ActStress_Indian), i)
                    ActStress_Indian_Collect.Add(ActStress_Indian)

                    '-----Worst Stress-----
                    Dim TempWorstRisStresses As New ClsWorstRisStress
                    With TempWorstRisStresses
                        .ElTop.Feet.Value = E.Elevation
                        .ElBot.Feet.Value = RisElems.ElBot(E)
                        .LoadNum.All.Value = LoadNumStressStr
                        .LoadCase = Jcombo.Desc_Long
                        ' The controlling case text is chosen by exact equality of Worst with
                        ' Case1 or Case2. If neither matches, ControllingCase is not set here.
                        Select Case Worst
                            Case ActStress_Indian.Case1 : .ControllingCase = ActStress_Indian.Desc_Case1
                            Case ActStress_Indian.Case2 : .ControllingCase = ActStress_Indian.Desc_Case2
                        End Select
                        .Ratio.Places3.Value = Worst
                    End With
                    ' WorstRisStresses is shared per-element state. CheckWorst is handed each
                    ' candidate and decides whether to keep it.
                    WorstRisStresses(i).CheckWorst(TempWorstRisStresses)
                    '------------------------

                Next
                '--- Output a table for each each combination ---

                Dim Title_Line1 As String
                ' A lift analysis titles each table with the riser angle instead of calling it
                ' compressive stress.
                If IsLiftAnal Then Title_Line1 = $"{RiserName}Lifting Stress, Lift Angle = {Config.RiserAngle} Deg" Else Title_Line1 = $"{RiserName}Compressive Stress, Load # {LoadNumStressStr}"

                Dim Title_Line2 As String
                If IsLiftAnal Then
                    Title_Line2 = $"{RiserName}Lifting Stresses Per IS 6533, Load # {LoadNumStressStr}, Lift Angle = {Config.RiserAngle} Deg"
                Else
                    Title_Line2 = $"{RiserName}COMPRESSIVE STRESSES PER IS 6533, Load # {LoadNumStressStr}"
                End If

                Dim TOC_Entry As String = $"Load Combination #{LoadNumStressStr} {Jcombo.Desc_Long} ({Jcombo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap())}), FS = {Jcombo.SF.Places3}"
                ' One table is produced per stress combination, nested one level below the
                ' caller's TOC level.
                OutStressBC.Add(Actual_Stress_Table(CStr(TOCLevel + 1), Title_Line1, Title_Line2, TOC_Entry, ActStress_Indian_Collect, IsLiftAnal))

                'Pressure Calcs -------------------------------------------------------
                'If there is a pressure load, calculate the change in stress.
                Dim Pressure As Double = Jcombo.Load_Factors.Get_Factor("Pressure")
                Dim PressureExists As Boolean = IsNotZero(Pressure) And FEA.IsPressure
                ' Pressure stresses are computed in both lift and normal analyses. The Pa lists are
                ' converted to psi before they are passed on.
                If PressureExists Then 'Lifting pressures are at bottoms of elements so the worst case pdm is the bottom element
                    Dim fa As List(Of Double) = List_Factor(ActStress_Indian_Collect.List_fa, Unit.Stress.Psi_KPa.English_Per_Metric / 1000)
                    Dim fb As List(Of Double) = List_Factor(ActStress_Indian_Collect.List_fb, Unit.Stress.Psi_KPa.English_Per_Metric / 1000)

                    ' Pressure results are collected apart and placed after the stress tables in
                    ' the result. The shared WorstRisStresses is passed along with them.
                    OutStressBC_SC.Add(Riser.Pressures.PressureStress(TOCLevel + 1, RiserType, FEA, Jcombo, fa, fb, WorstRisStresses))
                End If

            End If
        Next

        '--- Worst Stress Table ---
        Dim T_Line1 As String = $"{RiserName}Compressive Stress, Worst Case"
        Dim T_Line2 As String = $"{RiserName}COMPRESSIVE STRESSES PER IS 6533, Worst Case"
        Dim T_TOC_Entry As String = "Highest Unity ratios for each member and the load case that produces it."

        ' A lift analysis returns only the per-combination and pressure tables. Otherwise the
        ' worst-case table comes first, at the caller's own TOC level.
        Dim Result As New ClsOutput_Collection
        If IsLiftAnal Then
            Result.Add(OutStressBC)
            Result.Add(OutStressBC_SC)
        Else
            Result.Add(Actual_Stress_Table(CStr(TOCLevel), T_Line1, T_Line2, T_TOC_Entry, ActStress_WorstCaseBC, IsLiftAnal))
            Result.Add(OutStressBC)
            Result.Add(OutStressBC_SC)
        End If

        ' The summary returned with the tables comes from the worst-case collection.
        Return New OutputResult(Result, ActStress_WorstCaseBC.Result)
    End Function
    ''' <summary>
    ''' Turns a collection of actual stress records into one report table. Forces are divided by
    ''' 1000 (N to kN) and stresses by 1000² (N/m² to MPa). Elevations are passed through as stored,
    ''' in feet, and tagged as English.
    ''' </summary>
    Private Function Actual_Stress_Table(ByVal _TOCLevel As String, ByVal TOC_Entry As String, ByVal Title_Line1 As String, ByVal Title_Line2 As String, ByVal ActStress As ClsActual_Indian_Collection, ByVal LiftAnal As Boolean) As ClsOutput_Collection
        Dim Elvec As New List(Of Double)
        Dim MomVec As New List(Of Double)
        Dim VertVec As New List(Of Double)
        Dim FnumVec As New List(Of Double)
        Dim FavVec As New List(Of Double)
        Dim FbVec As New List(Of Double)
        Dim FTotVec As New List(Of Double)
        Dim AllowVec As New List(Of Double)
        Dim LoadNumVec As New List(Of Double)
        Dim Desc1Vec As New List(Of Object)

        For i = 0 To ActStress.Count - 1
            With ActStress(i)
                Elvec.Add(.ElBot)
                FnumVec.Add(.Shear / 1000)
                MomVec.Add(.Moment / 1000)
                VertVec.Add(.Vertical / 1000)
                FavVec.Add(.Fa / 1000 ^ 2)
                FbVec.Add(.Fb / 1000 ^ 2)
                FTotVec.Add((.Fa + .Fb) / 1000 ^ 2)
                AllowVec.Add(.Allow / 1000 ^ 2)
                LoadNumVec.Add(CDbl(.LoadIndex))
                ' The UR column holds the stored Case1 ratio, not a value recomputed from the
                ' table's stresses.
                Desc1Vec.Add(.Case1)
            End With
        Next

        Dim fa As New Parameter(Subscript("f", "a"), "Axial Stress")
        Dim fb As New Parameter(Subscript("f", "b"), "Bending Stress")
        Dim ftot As New Parameter(Subscript("f", "tot"), $"Combined Axial & Bend: {fa}+{fb}")
        Dim sigma_all As New Parameter(Subscript("σ", "Allow"), "Allowable Compressive Stress [Annex C] multiplied by FS")
        Dim UR As New Parameter("UR", $"Unity Ratio: {ftot}/{sigma_all}")

        Dim T As New Reports.Add.ClsTableData(Me, CInt(_TOCLevel), TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        If LiftAnal Then T.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elvec, "ENGLISH", "METRIC") Else T.Cols.AddDouble("Bot El", "", Unit.Elevation.Places3, Elvec, "ENGLISH", "METRIC")
        T.Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, FnumVec, "METRIC", "METRIC")
        T.Cols.AddDouble("Moment", "", Unit.Moment.Kft_KNm, MomVec, "METRIC", "METRIC")
        T.Cols.AddDouble("Vertical", "", Unit.Force.Kip_KN, VertVec, "METRIC", "METRIC")
        T.Cols.AddDouble($"{fa}", "", Unit.Stress.Ksi_Mpa.Places2, FavVec, "METRIC", "METRIC")
        T.Cols.AddDouble($"{fb}", "", Unit.Stress.Ksi_Mpa.Places2, FbVec, "METRIC", "METRIC")
        T.Cols.AddDouble($"{ftot}", "", Unit.Stress.Ksi_Mpa.Places2, FTotVec, "METRIC", "METRIC")
        ' Under global English units, combined and allowable stress also get English-tagged
        ' columns.
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            T.Cols.AddDouble($"{ftot}", "", Unit.Stress.Ksi_Mpa.Places2, FTotVec, "METRIC", "ENGLISH")
            T.Cols.AddDouble($"{sigma_all}", "", Unit.Stress.Ksi_Mpa.Places2, AllowVec, "METRIC", "ENGLISH")
        End If
        T.Cols.AddDouble($"{sigma_all}", "", Unit.Stress.Ksi_Mpa.Places2, AllowVec, "METRIC", "METRIC")
        T.Cols.AddDouble("Load", "Case", Unit.None.Places0, LoadNumVec, "METRIC", "METRIC", 1)
        T.Cols.AddCol("UR", "", Unit.Unity.Places3, 2, 1, Desc1Vec, "METRIC", "METRIC")
        T.Notes.Add2Col(New Object() {fa, fb, ftot, UR, sigma_all})
        Return T.Output(Nothing, True)
    End Function

    ''' <summary>
    ''' Checks whether the shell needs stiffening rings. With at most one ring defined, each
    ''' element's thickness is compared with d/300. With more rings, each ring's inertia is compared
    ''' with a required equivalent stiffness. Returns the tables together with PASS or FAIL.
    ''' </summary>
    Public Overrides Function StiffeningRingStatic(ByVal TOCLevel As Integer) As OutputResult
        Dim Result As New ClsOutput_Collection
        Dim Ie As Single          'Equivalent stiffness required for stiffener
        Dim RingRatio As Single   'Ie / Is
        Dim RatioStr As String = ""
        Dim PassFail As String = ""

        Dim Min_Thick As New Parameter(Subscript("t", "min"), "Minimum Shell Thickness")


        If RiserStiffRings.Count <= 1 Then
            Dim CheckCol_t As New List(Of Double)
            Dim Elev As New List(Of Double)
            Dim Dima_in As New List(Of Double)
            Dim Thick_in As New List(Of Double)
            Dim Control_ratio As New List(Of Double)
            Dim Result_vec As New List(Of Object)

            Dim Codecriteria As Double
            Dim CheckY As Double

            'Loop per shell section
            PassFail = "PASS"
            For i As Integer = 0 To RisElems.Count - 1

                Dim E As ClsRisElem = RisElems(i)
                ' The elevation in metres includes the reference elevation adjustment.
                Dim ElBot As Double = E.Elevation * 0.304801 + GlobalVars.RefElevs.Elev_Adj * 0.304801
                Dim dia As Double = E.OD * 0.304801      'Meters
                Dim Thick As Double = E.Thick(Config.Corroded) * 25.4       'mm
                ' The minimum thickness in mm is d/300, so d = 3.0 m gives 10 mm. An 8 mm shell
                ' then has a ratio of 1.25 and fails. The shell must strictly exceed the minimum,
                ' so any ratio of 1 or more fails.
                Codecriteria = dia / 300 * 1000  'mm
                CheckY = Codecriteria / Thick                                                'Criteria is code shell thickness when ring is needed  or not

                Dim Checker As Object

                If Thick > Codecriteria Then
                    Checker = $"Pass: t Greater than {Min_Thick}"
                Else
                    Checker = $"Fail, Ring Req'd (t less than {Min_Thick})"
                    ' One failing element makes the overall result FAIL, and nothing in the loop
                    ' sets it back to PASS.
                    PassFail = "FAIL"
                End If

                Elev.Add(ElBot)
                Dima_in.Add(dia)
                Thick_in.Add(Thick)
                CheckCol_t.Add(Codecriteria)
                Control_ratio.Add(CheckY)
                Result_vec.Add(Checker)

            Next

            Dim T As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Ring Analysis", $"{RiserName}Check Stiffening Rings per IS 6533 (Part 2) : Para A-9", "If thickness > 300 • d then no rings are required", False, True, True)
            T.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elev, "METRIC", "METRIC")
            T.Cols.AddDouble("d", "", Unit.Length.Ft_m_3places, Dima_in, "METRIC", "METRIC")
            T.Cols.AddDouble("t", "", Unit.Length.In_mm, Thick_in, "METRIC", "METRIC")
            T.Cols.AddDouble($"{Min_Thick}", "", Unit.Length.In_mm, CheckCol_t, "METRIC", "METRIC")
            T.Cols.AddDouble("Ratio", $"{Min_Thick}/t", Unit.Unity.Places3, Control_ratio, "NONE", "NONE")
            T.Cols.AddCol("Result", "", Unit.String, 0, 1, Result_vec, "NONE", "NONE")
            Result.Add(T.Output(Nothing, True))

            If PassFail = "PASS" Then
                Result.AddLine("All checks passed, no stiffening rings are required on the stack.", System.Windows.Media.Colors.Green, System.Windows.HorizontalAlignment.Center, 12, HTMLFontStyle.Regular)
            Else
                Result.AddLine("All checks did NOT pass, therefore the stack requires stiffening at one or more locations.", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Center, 12, HTMLFontStyle.Regular)
            End If
            Result.AddBlank()
        Else
            'If there are multiple rings, then loop per ring and adjust for the requirement that:  length / Lmax < 1.0.
            Dim Result_vec As New List(Of Object)
            Dim Result_ratio As New List(Of Object)
            Dim Elev As New List(Of Double)
            Dim Lambdavec As New List(Of Double)
            Dim Inertia_s As New List(Of Double)
            Dim ERR As New List(Of Double)
            Dim Ratio_IeIs As New List(Of Double)
            Dim we As New List(Of Double)
            Dim te As New List(Of Double)
            Dim LmaxVec As New List(Of Double)
            Dim Ratio_LsLmax As New List(Of Double)

            Dim Ringcount As New List(Of Integer)

            If RiserStiffRings.Count = 0 Then Return Nothing
            PassFail = "PASS"
            'Loop per ring
            For j = 0 To RiserStiffRings.Count - 1
                Dim JJ As Integer = j + 1
                Ringcount.Add(JJ)
                Dim R As RiserStiffeningRing = RiserStiffRings(j)
                Dim Elevation As Double = R.Elevation
                ' The shell element at the ring's elevation supplies the diameter and thickness.
                Dim elem As ClsRisElem = RisElems.FindElem(Elevation)

                With R
                    Elev.Add(.Elevation + RisElems.Elev_Adj)
                    Result_vec.Add(.Stiff_Ring_ID)
                    Dim d As Double = elem.OD * 0.304801               'Meters
                    ' te is d/200 in mm and we is 16·te. For d = 3.0 m, te = 15 mm and we = 240
                    ' mm, so Ie = 240·15³/12 = 67,500 mm⁴, or 6.75 cm⁴.
                    Dim t_Es As Double = d * 1000 / 200            'mm
                    Dim We_Es As Double = 16 * t_Es
                    Ie = CSng(We_Es * t_Es ^ 3 / 12 * 0.00010000000000000002)  'mm^4 to cm^4
                    ERR.Add(Ie)

                    ' The ring's inertia comes from its section properties, converted to cm⁴ so it
                    ' matches Ie.
                    Dim InertiaRing As Double = .SectProp(False).Comb_Iy * Unit.MomOfInertia.In_Cm.Metric_Per_English
                    Inertia_s.Add(InertiaRing)
                    we.Add(We_Es)
                    te.Add(t_Es)

                    '--- Ratio
                    Dim L As Double = .Stiffener_Spacing * 0.304801     'in meters
                    Lambdavec.Add(L)

                    RingRatio = CSng(Ie / InertiaRing)
                    ' A ring passes when its own inertia exceeds the required Ie, that is, when
                    ' Ie/Is is below 1. Any failing ring sets the overall result to FAIL.
                    If RingRatio < 1 Then RatioStr = "PASS" Else RatioStr = "FAIL" : PassFail = "FAIL"
                    Ratio_IeIs.Add(RingRatio)
                    Result_ratio.Add(RatioStr)

                    Dim t As Double = elem.Thick(Config.Corroded) * 25.4      'mm
                    ' Lmax in metres is 1500·t with t in mm, divided by 1000, so 8 mm gives 12 m.
                    ' The Ls/Lmax ratio is only reported and does not change PassFail.
                    Dim Lmax As Double = 1500 * t / 1000
                    LmaxVec.Add(Lmax)
                    Dim Ratio_Lvsmax As Double = L / Lmax
                    Ratio_LsLmax.Add(Ratio_Lvsmax)

                End With
            Next

            Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Stiffening Rings per Indian Code", $"{RiserName}Stiffening Ring check per IS 6533 (Part 2) Annex A, Para A-9", "", False, True, True)
            Tbl.Cols.AddInteger(Ringcount, "Num", "")
            Tbl.Cols.AddCol("Stiff", "Ring", Unit.String, 1, 0, Result_vec, "ENGLISH", "METRIC")
            Tbl.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, Elev, "ENGLISH", "METRIC")
            Tbl.Cols.AddDouble("Ls", "", Unit.Length.Ft_m_3places, Lambdavec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("Lmax", "", Unit.Length.Ft_m_3places, LmaxVec, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("te", "", Unit.Length.In_mm, te, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("we", "", Unit.Length.In_mm, we, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("Ie", "", Unit.MomOfInertia.In_Cm, ERR, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("Is", "", Unit.MomOfInertia.In_Cm, Inertia_s, "METRIC", "METRIC")
            Tbl.Cols.AddDouble("Ratio", "Ls/Lmax", Unit.Unity.Places3, Ratio_LsLmax)
            Tbl.Cols.AddDouble("Ratio", "Ie/Is", Unit.Unity.Places3, Ratio_IeIs)
            Tbl.Cols.AddCol("Result", "", Unit.String, 0, 1, Result_ratio, "NONE", "NONE")

            Tbl.Notes.AddLine({"Ls   = Sum Of 1/2 Of Distances On Each side Of Stiffening Ring"})
            Tbl.Notes.AddLine({"Lmax = Maximum spacing of stiffeners:  1500*t "})
            Tbl.Notes.AddLine({"Is   = Moment Of Inertia Of Stiffener"})
            Tbl.Notes.AddLine({"te   = Equivalent thickness required for shell = D/200"})
            Tbl.Notes.AddLine({"we   = Equivalent width: 16*te"})
            Tbl.Notes.AddLine({"Ie   = Equivalent Stiffness required for stiffener: we*te^3 / 12  (Para A-9)"})
            Result.Add(Tbl.Output(Nothing, True))

        End If
        Return New OutputResult(Result, PassFail)

    End Function

    ''' <summary>
    ''' Fills Combos with this standard's ASD load combinations and description lines. The stress
    ''' factors depend on whether the wind conversion is ASD. Seismic combinations are added only
    ''' when a seismic code is selected. A disclaimer is appended once at the end if any branch
    ''' flagged one.
    ''' </summary>
    Public Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal IsGuyed As Boolean, ByVal IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        Dim ShowDisclaimer As Boolean = True
        Dim LF As ClsLoadFac_Collection
        Dim Gamma_1776 As Double, Gamma_Balanced As Double, SF_Seismic As Double
        Dim DisclaimerNeeded As Boolean = False

        Combos.ASD = True
        Combos.Automatic = True

        'Wind Combinations
        Combos.Description.Add($"Wind Combinations:")
        ' A wind conversion that is not ASD raises every stress factor used below.
        If Not Codes.WindConversion.ASD Then
            'Wind load convervsion is not based upon ASD (it is UBD)
            Gamma_1776 = 0.83333333333333337
            SF_Seismic = 1.5
            Gamma_Balanced = 1.1250028125070313
            Combos.Description.Add($"  IS 6533 stress criteria is based upon limit states, and the IS 875 wind is based")
            Combos.Description.Add($"  upon service loads.  Since a wind code has been selected that is based upon Ultimate")
            Combos.Description.Add($"  loading, then there is an inconsistency.  To reconcile the load factors are kept to")
            Combos.Description.Add($"  be the same as indicated in IS 6533 Part 2 Para 6.5, 7.10 and 9.1; however, since ultimate ")
            Combos.Description.Add($"  loads are generally about 1.5 times higher than service loads, the stress factor is")
            Combos.Description.Add($"  Multiplied by 1.5")

            DisclaimerNeeded = True
        Else
            If Codes.WindConversion.ASD = True Then
                Gamma_1776 = 0.5555555555555556
                SF_Seismic = 1.0
                Gamma_Balanced = 0.7500187504687618
                ' The description, and whether a disclaimer is needed, depend on whether IS 875
                ' wind is the selected code.
                If Codes.Code_Wind = "Code_Wind_Indian" Then
                    Combos.Description.Add($"  Use the standard load combinations in IS 6533 Part 2, Para 6.5 and 9.1.")
                Else
                    Combos.Description.Add($"  A wind criteria other than IS 875 has been specified.  Since the wind criteria")
                    Combos.Description.Add($"  specified is based upon Service Loads (ASD), And IS 875 wind loads have the")
                    Combos.Description.Add($"  same basis, use the same load combinations as those specified in ")
                    Combos.Description.Add($"  IS 6533 Part 2, Para 6.5, 7.10 and 9.1.")
                    DisclaimerNeeded = True
                End If
            End If
        End If

        'Wind combos using _1776 Method
        LF = New ClsLoadFac_Collection
        ' The Para 6.5 combinations take SF_Seismic as their stress factor (1.5 or 1.0 from the
        ' branch above). The Para 9.1 combinations take Gamma_1776.
        LF.AddDead(1.0) : LF.AddWind(1.0)
        Combos.AddGuyorSelf("Para 6.5: D+W", True, False, SF_Seismic, LF, IsGuyed)

        LF = New ClsLoadFac_Collection
        LF.AddDead(1.0) : LF.AddLining(1.0) : LF.AddLive(1.0) : LF.AddWind(1.0)
        Combos.AddGuyorSelf("Para 6.5: D+Ln+L+W", True, False, SF_Seismic, LF, IsGuyed)

        LF = New ClsLoadFac_Collection
        LF.AddDead(0.9) : LF.AddWind(1.6)
        Combos.AddGuyorSelf("Para 9.1: 0.9*D+1.6*W", True, False, Gamma_1776, LF, IsGuyed)

        LF = New ClsLoadFac_Collection
        LF.AddDead(0.9) : LF.AddWind(1.6) : LF.AddLive(1.6)
        Combos.AddGuyorSelf("Para 9.1: 0.9*D+1.6*L+1.6*W", True, False, Gamma_1776, LF, IsGuyed)

        'Wind combos using Balanced Condition
        LF = New ClsLoadFac_Collection
        ' The static wind combination is added with its two flags the reverse of the others and
        ' SF_Seismic as its factor.
        LF.AddDead(1.0) : LF.AddWindStatic(1.0)
        Combos.AddGuyorSelf("D+WS", False, True, SF_Seismic, LF, IsGuyed)

        'Seismic Combinations
        If Codes.Code_Seismic <> "Code_Seismic_None" Then

            Combos.Description.Add($"")
            Combos.Description.Add($"Seismic Combinations:")

            ' Only an ASD seismic basis resets Gamma_Balanced. For any other basis the value set
            ' in the wind branch stays in force, and no seismic description line beyond the
            ' heading is added.
            Select Case Codes.SeismicDescriptions.Basis
                Case "ASD"
                    Gamma_Balanced = 0.7500001875000468             'IS 6533-2:1989
                    If Codes.Code_Seismic = "Code_Seismic_Indian" Or Codes.Code_Seismic = "Code_Seismic_Indian2015" Then
                        Combos.Description.Add($"  Use the standard combinations in IS 6533 Part 2, Para 6.5, 7.10 and 9.1.")
                    Else
                        Combos.Description.Add($"  A seismic criteria other than IS 1893 has been specified.  Since the seismic criteria")
                        Combos.Description.Add($"  specified is based upon Service Loads (ASD), and IS 1893 seismic loads have the")
                        Combos.Description.Add($"  same basis, it Is deemed acceptable to use the same load combinations as those")
                        Combos.Description.Add($"  specified in IS 6533 Part 2, Para 6.5, 7.10 and 9.1. ")
                        DisclaimerNeeded = True
                    End If
            End Select

            'Seismic combos
            LF = New ClsLoadFac_Collection
            LF.AddDead(1.0) : LF.AddSeismic(1.0)
            Combos.AddGuyorSelf("Para 6.5 & 7.10: D+E", True, False, Gamma_Balanced, LF, IsGuyed)

            LF = New ClsLoadFac_Collection
            LF.AddDead(1.0) : LF.AddLining(1.0) : LF.AddLive(1.0) : LF.AddSeismic(1.0)
            Combos.AddGuyorSelf("Para 6.5 & 7.10: D+Ln+L+E", True, False, Gamma_Balanced, LF, IsGuyed)

        End If

        If DisclaimerNeeded Then Combos.AddDisclaimer()
    End Sub

End Class
