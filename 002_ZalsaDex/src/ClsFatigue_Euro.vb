' Checks stack members for wind fatigue under Eurocode rules, first for across-wind vortex
' shedding and then for along-wind gusting, and builds a report table for each. Each check takes
' the riser's non-guy members and finds a bending moment per member from the finite element
' results. It turns that moment into a stress range, scales it by the equivalence factor λ from
' the cycle count, and compares it with the detail-category strength reduced by GMf. Each member's
' ratio is also passed to WorstRisStresses at the member's position for the summary.
<Serializable>
Partial Public Class ClsFatigue_Euro : Inherits FatigueBase : Implements IFatigueStandard
    ''' <summary>
    ''' Tooltip text for GMf. It is built in the constructor before GMf is created so that it can be
    ''' passed to GMf's constructor.
    ''' </summary>
    Private GMf_TT As String
    ''' <summary>
    ''' These parameters carry only a symbol and a description. They serve as column headings and
    ''' note entries in both stress tables.
    ''' </summary>
    Private MParam, SParam, DSE2Param, DScParam, RatioParam As Parameter

    Public Property Title As String
    Public Property TitleUI As UIEntry
    Public ReadOnly Property Categories As String
        Get
            ' Button summary text. It shows only how many categories are entered, not their
            ' values.
            Categories = $"Entries = {FatCat_Col.Count}"
        End Get
    End Property
    Public Property CategoriesUI As UIButton
    ''' <summary>
    ''' Opens the category grid editor. Validate reruns only when the editor returns True, which
    ''' keeps the error markers in step with the edited list.
    ''' </summary>
    Public Sub CategoriesClick()
        If WPFUserInputDG.Edit(FatCat_Col,
                               "Euro Fatigue Category", 500, 450, True, False, Nothing) Then Validate()
    End Sub

    Public Property GMf As Units.Dimensionless

    Public Property GFf As Units.Dimensionless

    Public Property FatCat_Col As ClsFatigueCategory_Collection

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Entries are shown on the input form in this order. The category list is reached
            ' through its button rather than listed inline.
            UIEntries = {TitleUI, CategoriesUI, TyrsLifeUI, GMf, GFf}
        End Get
    End Property

    Public Overrides Sub Validate()

        ' Errors are rebuilt from scratch. During a lift analysis the method stops right after
        ' clearing, so no fatigue errors are reported at all.
        ClearErrorsAll()
        If GlobalVars.IsLiftAnalysis Then Exit Sub

        ValueMeets("TyrsLife",
                   TyrsLife, ">", 0, PublicUnits.Unit.None.Places1, Header, "", True, False, 0.01)

        ' GMf must lie between 1 and 1.35, the span of the tooltip's table, and GFf must equal 1.
        GMf.Places3.ValueMeets(">=", 1, "", True, True, 0.01)
        GMf.Places3.ValueMeets("<=", 1.35, "", False, True, 0.01)
        GFf.Places3.ValueMeets("=", 1, "", True, True, 0.01)

        ' An empty category list is flagged because both member loops look up a category at every
        ' elevation. Errors held by the collection itself are then gathered under the same
        ' Categories key.
        If Not FatCat_Col.HasItems Then AddError("Categories", $"{Header}: There are no fatigue categories specified.", Header)
        GetErrors(FatCat_Col, "Categories", Header, True)

    End Sub

    Public Sub New()

        Title = "Fatigue Criteria:  EN 1993-3-2"

        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Eurocode 3 - Design of Steel structures:  Part 3-2: Towers, masts and chimneys", "TitleUI")
        TitleUI.Description = Title

        CategoriesUI = New UIButton(Me, NameOf(Categories), NameOf(Categories),
                                    "List_to_String(HelpCategory.ToListOfObject)", "CategoriesUI")
        CategoriesUI.Description = "Construction Detail Category"
        CategoriesUI.ClickMethod = AddressOf CategoriesClick

        GMf_TT = ValretroFunctions.MultiLine({"EN 1993-3-2 Para 9.5 refers GMf to Table 3.1 of EN 1993-1-9: ", "", "       Assessment Method                Consequence of Failure",
                            "                                   Low Consequence      High Consequence", "       ------------------          ---------------      ----------------",
                            "       Damage Tolerant                  1.00                  1.15", "       Safe Tolerant                    1.15                  1.35"})
        ' GMf and GFf must exist before RatioParam's description below is built, because that
        ' string interpolates them. A Nothing there would print as empty text.
        GMf = New Units.Dimensionless(Me, Html.Subscript("G", "Mf"),
                                      "Partial Safety Factor Fatigue Strength", GMf_TT, PublicConst.Sign.UnSigned, "GMf")
        GFf = New Units.Dimensionless(Me, Html.Subscript("G", "Ff"), "Partial Safety Factor Stress Range",
                                      "EN 1993-3-2 Para 9.5 recommends a value of 1.0", PublicConst.Sign.UnSigned, "GFf")

        MParam = New Parameter("M", "Moment on Stack Element")
        SParam = New Parameter("S", "Section Modulus of Stack Element")
        ' λ appears in this description only as text. Lambda(0) is called just to supply it.
        DSE2Param = New Parameter(Html.Subscript("D", "SE2"),
            $"{Html.Subscript("D", "SE")}•{Lambda(0)} [EN 1993-3-2 9.1]")
        DScParam = New Parameter(Html.Subscript("D", "Sc"), "Fatigue Strength Category")
        RatioParam = New Parameter("Ratio", $"{GFf}•{DSE2Param}/({DScParam}/{GMf}) [EN 1993-1-9 8.2]")

        ' These defaults (a 50-year life, GFf of 1, GMf of 1.35) match the defaults FileIO passes
        ' for the same keys.
        TyrsLife = 50

        GFf.Places3.Value = 1
        GMf.Places3.Value = 1.35

        FatCat_Col = New ClsFatigueCategory_Collection

        Code_Fatigue = Code.Fatigue.EURO
        Header = "Fatigue Euro"
        Title = Header

    End Sub

    ''' <summary>
    ''' Copies the user inputs into a fresh object whose constructor has already built the UI
    ''' entries and parameters. The category list is cloned only when present, and CloneBase copies
    ''' the state held by FatigueBase.
    ''' </summary>
    Public Function Clone() As ClsFatigue_Euro
        Dim NewClone = New ClsFatigue_Euro
        With NewClone
            .Title = Title
            .GMf.Value = GMf.Value
            .GFf.Value = GFf.Value
            .TyrsLife = TyrsLife
            .FatCat_Col = FatCat_Col?.Clone
            CloneBase(.[With])
            Return .[With]
        End With
    End Function

    ''' <summary>
    ''' Help lines for the categories button, named in CategoriesUI's help expression. The listed
    ''' numbers are the kind of value FatCat_Col.FindCat returns, which the member loops scale into
    ''' a strength.
    ''' </summary>
    Public ReadOnly Property HelpCategory As List(Of String)
        Get
            HelpCategory = New List(Of String) : With HelpCategory
                .Add("The fatigue categories should be taken from " &
                     "EN 1993-3-2 and EN 1993-1-9 (Table 8.1 through 8.10) based upon the type of construction.  " &
                     "Since there may be multiple categories that apply to a stack, the user has the option of " &
                     "entering multiple categories for the stack. The assumption is that the elevations are " &
                     "entered from top to bottom in decreasing value.  The categories apply from the elevation " &
                     "listed down to the next elevation (or 0 if no elevation is entered on the subsequent row).  " &
                     "Here are some typical construction categories, with a lower category being a more conservative " &
                     "value:  ")
                .Add("")
                .Add("Category   Description")
                .Add("--------   ------------------------")
                .Add("50         Stack flange with fillet welds")
                .Add("71         Stack flange with full penetration butt welds")
                .Add("36         Butt welds made from one side only (No backing strip)")
                .Add("71         Butt welds made from one side only when full penetration checked by NDT (No backing strip)")
                .Add("71         Butt weld on a permanent backing strip tapered in thickness with a slope <= 1/4")
                .Add("112        Butt weld from both sides with full penetration and checked by NDT.")
            End With
        End Get

    End Property

    Public Overrides Sub FileIO(prefix As String) Implements IFatigueStandard.FileIO

        ' The category collection gets the same extended prefix, so its keys sit under the "EURO."
        ' keys.
        prefix &= "EURO."

        ValretroFileIO.LineIO(prefix & "LIFE", TyrsLife, 50)

        GMf.Places3.LineIO(prefix & "GMF", 1.35)
        GFf.Places3.LineIO(prefix & "GFF", 1)

        FatCat_Col.FileIO(prefix)

    End Sub

    ''' <summary>
    ''' Gives the S-N slope: 3 for up to 5,000,000 cycles and 5 above that. It is wrapped as a
    ''' Parameter so it can be printed.
    ''' </summary>
    Private Function m(NCycles As Double) As Parameter

        Dim Slope = 0.0
        If NCycles <= 5000000 Then Slope = 3 Else If NCycles > 5000000 Then Slope = 5
        m = New Parameter("m", "Slope of S-N curve per EN 1993-1-9 Figure 7.1", Slope, PublicUnits.Unit.None.Places3, "ENGLISH")

    End Function
    ''' <summary>
    ''' Computes λ = (N / 2,000,000)^(1/m), with N capped at 1E8. For N = 100,000, m is 3 and λ =
    ''' 0.05^(1/3) ≈ 0.368. For a capped N of 1E8, m is 5 and λ = 50^0.2 ≈ 2.19.
    ''' </summary>
    Private Function Lambda(NCycles As Integer) As Parameter

        Dim MyOut = New ClsOutput_Collection
        ' The cap is applied before m is chosen, so a capped count always uses slope 5.
        If NCycles > 100000000 Then
            MyOut.AddLine("Since N > 1E8 we are using 1E8 instead of N", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            NCycles = 100000000
        End If
        Dim MyParam = New Parameter("λ", $"Equivalence Factor  (N/{Html.Superscript("2x10", "6")}){Html.Superscript("", $"1/{m(NCycles)}")} [EN 1993-3-2 9.2]", (NCycles / 2000000) ^ (1 / m(NCycles)), PublicUnits.Unit.None.Places3, "ENGLISH")
        Lambda = MyParam

    End Function
    ''' <summary>
    ''' Runs the across-wind check before the along-wind check and appends both outputs under one
    ''' header. The combined result is built from both checks' ratio lists.
    ''' </summary>
    Public Overrides Function FatigueStresses(TOCLevel As Integer) As OutputResult

        ' The vortex standard is given this object's FEA before Fatigue_Across asks it for the
        ' cycle count.
        Codes().CurrentVortex.FEA = FEA

        Dim MyOut = New OutputResult
        MyOut.Output.AddHdr(TOCLevel, $"{RiserName}Fatigue Analysis", $"{RiserName}Fatigue Analysis Per Euro Code Considering Across & Along Loadings", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        MyOut.Output.AddBlank()

        ' *** Get the Across Wind Fatigue Analysis under Level TOCLevel+1 ***
        Dim Across_Wind = Fatigue_Across(TOCLevel + 1)
        Dim Along_Wind = Fatigue_Along(TOCLevel + 1)
        MyOut.Output.Add(Across_Wind.Output) : MyOut.Output.Add(Along_Wind.Output)

        MyOut.Result = {Across_Wind.Result, Along_Wind.Result}.ToResult
        Return MyOut.[With]

    End Function
    ''' <summary>
    ''' The loops index WorstRisStresses by position in this list, so the list must line up with
    ''' that collection item for item.
    ''' </summary>
    Private Function GetMembersRiser() As ClsMemb_Collection
        GetMembersRiser = FEA.Members.FilteredByRiserName(RiserName).Filtered(Function(x As ClsMemb) x.MembType.NotIn({"GUY"}))
    End Function
    ''' <summary>
    ''' Runs only when the vortex mode has a nonzero frequency and a load of type "Vortex" exists.
    ''' Otherwise it returns an empty result and adds nothing to the report.
    ''' </summary>
    Public Function Fatigue_Across(TOCLevel As Integer) As OutputResult

        If DynMode_Vortex.Frequency.IsNotZero Then

            ' ***** INITIALIZE REQUIRED VARIABLES *****
            Dim LoadNum = PrimaryLoads.Find_LoadType_Index("Vortex")
            If LoadNum = -1 Then Return New OutputResult

            Dim MyOut As New ClsOutput_Collection
            Dim Corroded As Boolean = FEA.Config.Corroded
            Dim LoadCase As String = PrimaryLoads(LoadNum).Desc_Long
            Dim LoadNumber As Integer = PrimaryLoads(LoadNum).Number
            Dim RisElems As ClsRisElem_Collection = RiserSelected.RisElems
            Dim RiserName As String = RiserSelected.Name

            ' *** Set the Analysis Results to "PASS" as default. ***
            Dim Results = "PASS"
            MyOut.AddBlank() : MyOut.Add(InputEcho)

            ' *** Define the Parameters specific to this analysis ***
            Dim VortexCode As IVortexStandard = Codes().CurrentVortex
            VortexCode.ClearBackingFields()
            Dim Ncycles As Parameter = VortexCode.GetNCycles()

            ' The count is clamped to Integer.MaxValue before CInt, so a very large count from the
            ' vortex code cannot overflow the conversion. Lambda then caps it at 1E8.
            Dim LambdaParam As Parameter = Lambda(CInt(Math.Min(Ncycles.Value, Integer.MaxValue)))

            MyOut.Add(New IOutput() {Ncycles, m(Ncycles.Value), LambdaParam})

            ' ***** Across Wind ANALYSIS ****
            ' *** Get the members for the riser under analysis * Go through each member and get the details needed for the analysis ***
            ' *** ELEMENT WISE CALCULATION (ACROSS) ***
            ' ***** INITIALIZE VARIABLES *****
            Dim ElevTop_Col As New List(Of Object) : Dim ElevBot_Col As New List(Of Object) : Dim Moment_Col As New List(Of Object)
            Dim ElevRange_Col As New List(Of Object) : Dim Lambda_Col As New List(Of Object) : Dim SEDsc_Col As New List(Of Object)
            Dim Zcm_Col As New List(Of Object) : Dim LambdaDSE2_GMf_Col As New List(Of Object)

            ' *** Get the members for the riser under analysis * Go through each member and get the details needed for the analysis ***
            Dim Members = GetMembersRiser()
            For i = 0 To Members.Count - 1
                Dim Mem = Members(i)
                Dim ElevTop = Mem.JointStart.Y.Feet.Value
                Dim ElevBot = Mem.JointEnd.Y.Feet.Value

                Dim Di As ClsMembEndForce = FEA.MemberEndForces.GetForces(Mem.Num, 2, LoadNum + 1, 0)

                ' The moment is the vector sum of the two bending components, so My = 3 and Mz = 4
                ' give 5.
                Dim M_Across = Math.Pow(Math.Pow(Di.My, 2) + Math.Pow(Di.Mz, 2), 0.5)
                Dim S = Mem.S.CubicInches.Value

                ' Doubling M/S gives the full range, swinging from +M/S to −M/S.
                Dim M_S = 2 * (M_Across / S)

                Dim Elem_Ds2 = LambdaParam * M_S
                ' The category is looked up at the member's top elevation. A member that crosses a
                ' category boundary therefore takes the category in force at its top.
                Dim Elem_Dsc = FatCat_Col.FindCat(ElevTop)
                ' The category value is multiplied by 1000 and converted with the
                ' English-per-metric stress factor. This puts it in the same units as M/S before
                ' the ratio is formed.
                Dim GMf_Dsc = Elem_Dsc * 1000 * PublicUnits.Unit.Stress.Psi_KPa.English_Per_Metric

                ' Ratio = GFf·ΔσE2 / (ΔσC / GMf). With GFf = 1, ΔσE2 = 20, ΔσC = 50 and GMf =
                ' 1.35, the allowable is 37.04 and the ratio is 0.54. Any member above 1 marks the
                ' whole check FAIL.
                Dim Ratio = GFf.Places3 * Elem_Ds2 / (GMf_Dsc / GMf.Places3)
                If Ratio > 1 Then Results = "FAIL"
                ' Moments are divided by 12·1000 and stresses by 1000 to suit the kip-foot and ksi
                ' table columns.
                ElevTop_Col.Add(ElevTop) : ElevBot_Col.Add(ElevBot) : Moment_Col.Add(M_Across / (12 * 1000))
                Zcm_Col.Add(S) : ElevRange_Col.Add(M_S / 1000) : Lambda_Col.Add(Elem_Ds2 / 1000) : SEDsc_Col.Add(GMf_Dsc / 1000)
                LambdaDSE2_GMf_Col.Add(Ratio)
                Dim TempWorst As New ClsWorstRisStress
                With TempWorst
                    .ElTop.Feet.Value = ElevTop
                    .ElBot.Feet.Value = ElevBot
                    .LoadNum.All.Value = LoadNumber
                    .LoadCase = LoadCase
                    .ControllingCase = "Fatigue due to Vortex Shedding"
                    .Ratio.Places3.Value = Ratio
                End With
                ' CheckWorst compares this member's record with the one held at position i. The
                ' along-wind check later feeds the same positions.
                WorstRisStresses(i).CheckWorst(TempWorst)

            Next
            Dim M_Across_Param = New Parameter(Html.Subscript("D", "SE"), $"Stress Range: 2•{MParam}/{SParam}")

            ' ****** TABLE ON ACROSS WIND STRESSES RANGES ****** 
            Dim ColTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Fatigue Stress Across Wind", $"{RiserName}Fatigue Stress due to Across Wind Loads", "Fatigue Analysis per Eurocode EN 1993-1-9", False, True, True)
            ColTable.Cols.AddCol("Elev", "Top", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevTop_Col) : ColTable.Cols.AddCol("Elev", "Bot", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevBot_Col)
            ColTable.Cols.AddCol(MParam.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, Moment_Col) : ColTable.Cols.AddCol(SParam.Parameter, "", PublicUnits.Unit.Volume.In_Cm, 2, 1, Zcm_Col)
            ColTable.Cols.AddCol(M_Across_Param.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, ElevRange_Col)
            ColTable.Cols.AddCol(DSE2Param.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Lambda_Col)
            ColTable.Cols.AddCol(DScParam.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, SEDsc_Col)
            ColTable.Cols.AddCol(RatioParam.Parameter, "", PublicUnits.Unit.Unity.Places3, 2, 1, LambdaDSE2_GMf_Col)
            ColTable.Notes.Add2Col(New Object() {MParam, SParam, GFf, GMf, M_Across_Param, DSE2Param, DScParam, RatioParam}) : MyOut.Add(ColTable.Output(Nothing, True))

            ' ***** PREPARE THE FINAL OUTPUT *****
            Dim MyOut2 = New ClsOutput_Collection
            With New ClsOutput_Collection
                .AddHdr(1, "Fatigue Analysis Across Wind", "Fatigue Analysis Across Wind per Eurocode", "Ref EN 1993-2 Sect 9.2 and EN 1993-1-9", Results, System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .Add(MyOut)
                MyOut2.Add(.[With])
            End With
            ' The returned result is built from the per-member ratios, while the header carries
            ' the PASS/FAIL text.
            Fatigue_Across = New OutputResult(MyOut2, LambdaDSE2_GMf_Col.ToListOfDouble.ToResult)

        Else
            Fatigue_Across = New OutputResult
        End If
    End Function

    ''' <summary>
    ''' The along-wind check needs a load of type "Wind". Without one it returns an empty result.
    ''' </summary>
    Public Function Fatigue_Along(TOCLevel As Integer) As OutputResult

        ' ***** INITIALIZE REQUIRED VARIABLES *****
        With Codes().Wind_EURO
            ' The Eurocode wind standard is set to the lowest-frequency mode before Cs, Cd and Ce
            ' are read from the same object below.
            .DynMode = GlobalValretroStack.StackSys.DynModeCol.MinFreqMode
            Dim LoadNum As Integer = PrimaryLoads.Find_LoadType_Index("Wind")
            If LoadNum = -1 Then Return New OutputResult
            Dim MyOut = New ClsOutput_Collection
            Dim Corroded As Boolean = FEA.Config.Corroded
            Dim LoadCase As String = PrimaryLoads(LoadNum).Desc_Long
            Dim LoadNumber As Integer = PrimaryLoads(LoadNum).Number
            Dim Results = "PASS"
            Dim RisElems As ClsRisElem_Collection = RiserSelected.RisElems
            Dim RiserName As String = RiserSelected.Name : MyOut.AddBlank() : MyOut.Add(InputEcho)

            ' ***** DEFINE THE PARAMETERS SPECIFIC TO THIS ANALYSIS *****
            Dim Nc As Parameter = New Parameter("N",
                $"Number of cycles: {Html.Superscript("10", "5")}•{TyrsLifeUI.Parameter}/50 [EN 1993-3-1 Eqn 9.1]", 10 ^ 5 * TyrsLife / 50, PublicUnits.Unit.Scientific.Places3, "ENGLISH")
            Dim LambdaParam = Lambda(CInt(Nc.Value))

            Dim Cs = .Cs : Dim Cd = .Cd
            ' Stack height is converted to metres before Ce is evaluated from it.
            Dim StackHeight = New Parameter("H", "Stack Height", StackHt() * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            Dim Ce As Parameter = .Ce(StackHeight)
            ' G = Ce·Cs·Cd − 1. For example, Ce = 2.5, Cs = 0.9 and Cd = 1 give G = 1.25.
            Dim G As New Parameter("G",
                $"Gust Response Factor: {Ce}•{Cs}•{Cd}-1  [EN 1993-3-1 Eqn 9.1]", Ce * Cs * Cd - 1, PublicUnits.Unit.None.Places3, "ENGLISH")

            MyOut.Add(New IOutput() {Nc, m(CDbl(Nc)), Cs, Cd, Lambda(CInt(Nc.Value)), StackHeight, Ce, G})

            ' ***** ELEMENT WISE CALCULATION (ALONG) *****
            Dim ElevTop_Col As New List(Of Object) : Dim ElevBot_Col As New List(Of Object) : Dim Moment_Col As New List(Of Object)
            Dim GSR_SE_Col As New List(Of Object) : Dim Lambda_Col As New List(Of Object) : Dim SEDsc_Col As New List(Of Object)
            Dim LambdaDSEDsc_GMf_Col As New List(Of Object) : Dim Zcm_Col As New List(Of Object) : Dim ElevRange_Col As New List(Of Object)

            ' *** Get the members for the riser under analysis * Go through each member and get the details needed for the analysis ***
            Dim Members = GetMembersRiser()

            For i = 0 To Members.Count - 1
                Dim Mem = Members(i)
                Dim ElevTop = Mem.JointStart.Y.Feet.Value
                Dim ElevBot = Mem.JointEnd.Y.Feet.Value

                Dim Di As ClsMembEndForce = FEA.MemberEndForces.GetForces(Mem.Num, 2, LoadNum + 1, 0)
                Dim M_Along = Math.Pow(Math.Pow(Di.My, 2) + Math.Pow(Di.Mz, 2), 0.5)
                Dim S = Mem.S.CubicInches.Value

                Dim SR_ = 2 * M_Along / S
                ' ΔσE = 1.1·SR·(1 − G/4). With G = 1.25 this is 0.756·SR, so a range of 10 becomes
                ' about 7.56 before λ is applied.
                Dim Elem_Dse As Double = 1.1 * (SR_ - G / 4 * SR_)
                Dim Elem_Ds2 = LambdaParam * Elem_Dse
                Dim Elem_Dsc = FatCat_Col.FindCat(ElevTop)
                Dim GMf_Dsc = Elem_Dsc * 1000 * PublicUnits.Unit.Stress.Psi_KPa.English_Per_Metric
                ' Uses the same ratio and FAIL rule as the across-wind check, with the
                ' gust-reduced range in place of 2M/S.
                Dim Ratio = GFf.Places3 * Elem_Ds2 / (GMf_Dsc / GMf.Places3)
                If Ratio > 1 Then Results = "FAIL"

                ElevTop_Col.Add(ElevTop) : ElevBot_Col.Add(ElevBot)
                Moment_Col.Add(M_Along / (12 * 1000)) : ElevRange_Col.Add(SR_ / 1000) : GSR_SE_Col.Add(Elem_Dse / 1000)
                Lambda_Col.Add(Elem_Ds2 / 1000)
                SEDsc_Col.Add(GMf_Dsc / 1000)
                Zcm_Col.Add(S) : LambdaDSEDsc_GMf_Col.Add(Ratio)

                ' *** Assign values to "WorstRisStresses" for Output Summary ***
                Dim TempWorst As New ClsWorstRisStress
                With TempWorst
                    .ElTop.Feet.Value = ElevTop
                    .ElBot.Feet.Value = ElevBot
                    .LoadNum.All.Value = LoadNumber
                    .LoadCase = LoadCase
                    .ControllingCase = "Fatigue due to Along Wind"
                    .Ratio.Places3.Value = Ratio
                End With
                WorstRisStresses(i).CheckWorst(TempWorst)
            Next

            Dim SR_Along_Param = New Parameter("SR", $"Full Stress Range due to 10 minute Mean wind speed: {MParam}/{SParam}")
            Dim DSE_Along_Param = New Parameter(Html.Subscript("D", "SE"), $"1.1•({SR_Along_Param}-(G/r)*SR)  [EN 1993-3-1 9.1]")

            ' ****** ALONG WIND TABLE OF STRESSES RANGES ****** 
            Dim ColTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Fatigue Stress Along Wind", $"{RiserName}Fatigue Stres due to Along Wind Loads", "Fatigue Analysis per Eurocode EN 1993-1-9", False, True, True)
            ColTable.Cols.AddCol("Elev", "Top", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevTop_Col) : ColTable.Cols.AddCol("Bot El", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevBot_Col)
            ColTable.Cols.AddCol(MParam.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, Moment_Col) : ColTable.Cols.AddCol(SParam.Parameter, "", PublicUnits.Unit.Volume.In_Cm, 2, 1, Zcm_Col)
            ColTable.Cols.AddCol(SR_Along_Param.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, ElevRange_Col)
            ColTable.Cols.AddCol(DSE_Along_Param.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, GSR_SE_Col)
            ColTable.Cols.AddCol(DSE2Param.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Lambda_Col)
            ColTable.Cols.AddCol(DScParam.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, SEDsc_Col)
            ColTable.Cols.AddCol(RatioParam.Parameter, "", PublicUnits.Unit.Unity.Places3, 2, 1, LambdaDSEDsc_GMf_Col)
            ColTable.Notes.Add(New IEntry() {MParam, SParam, SR_Along_Param, DSE_Along_Param, DSE2Param, DScParam, RatioParam})
            MyOut.Add(ColTable.Output(Nothing, True))

            ' ***** PREPARE THE FINAL OUTPUT *****
            With New OutputResult
                .Output.AddHdr(1, "Fatigue Analysis Along Wind", "Fatigue Analysis Along Wind per Eurocode", "Ref EN 1993-2 Sect 9.2.1, EN 1993-3-1 9.2.1 and EN 1993-1-9", Results, System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                .Output.Add(MyOut)
                ' Only this check's ratios go into the result. FatigueStresses combines it with
                ' the across-wind result.
                .Result = LambdaDSEDsc_GMf_Col.ToListOfDouble.ToResult
                Fatigue_Along = .[With]
            End With
        End With
    End Function

    ''' <summary>
    ''' Echoes the header inputs plus the category table in the global units. It is placed at the
    ''' start of each wind check's output.
    ''' </summary>
    Public Overrides ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            With New ClsOutput_Collection
                .Add(InputEchoBuilder.Standard(Me, 1, "Fatigue Criteria", $"Fatigue Criteria:  {DescriptionLong}", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False))
                .Add(FatCat_Col.Generate_Output(GlobalVars.UnitsGlobal))
                InputEcho = .[With]
            End With
        End Get
    End Property

End Class
