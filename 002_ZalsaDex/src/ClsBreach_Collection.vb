' Runs the breach check for one riser, and also echoes, weighs and reads and writes the riser's
' breaches. Analysis copies its inputs into fields and merges the user breaches with nozzles
' flagged for breach analysis. For each breach it then calls PrecomputeMemberNumbers,
' GetWorstLoads, GetBWorst and GetOutput in that order. GetBWorst refills the parallel List_B_*
' fields that GetOutput reads straight afterwards, so the two must stay paired per breach.
' GetOutput collects ratios into MaxRatioBreach, which GetOutputResult turns into one PASS or FAIL
' under a single header. Wt_COG builds a dead-weight table and centre of gravity, and FileIO and
' FileIO_OldBreach move breaches to and from the current and legacy key formats.
Imports System.Runtime.CompilerServices

<Serializable>
Public Class ClsBreach_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsBreach)
    Implements IUserInputs, IStackWeight
    Implements IInputEcho

    ''' <summary>
    ''' These fields are copied from the Analysis arguments and read by every later step, so
    ''' Members, Breach_Col and the helpers below must not run before Analysis sets FEA, LoadCombos
    ''' and Noz_Col.
    ''' </summary>
    Private TOCLevel As Integer
    Private FEA As ClsRisFEA
    Private LoadCombos As ClsLoadCombo_Collection
    Private LiftAnal As Boolean
    Private Noz_Col As ClsNozzle_Collection
    Private CheckOut As ClsCheckOutput_Collection

    ''' <summary>
    ''' Four parallel lists that GetBWorst rebuilds for one breach at a time. Entry k of each list
    ''' holds the output, highest ratio, load number and PASS/FAIL text of the same load, and
    ''' GetOutput finds k with List_B_Loadnum.IndexOf. Adding to one list without the others would
    ''' misalign every later entry.
    ''' </summary>
    Private List_B_OUT As New List(Of ClsOutput_Collection)
    Private List_B_MaxRatio As New List(Of Double)
    Private List_B_Loadnum As New List(Of Integer)
    Private List_B_Result As New List(Of String)
    ''' <summary>
    ''' Truncated moment and shear pairs already analysed for the current breach; used by
    ''' CheckUniqueLoadCases and cleared together with the List_B_* lists.
    ''' </summary>
    Private List_Unique_M As New List(Of Double)
    Private List_Unique_V As New List(Of Double)
    ''' <summary>
    ''' Highest ratio per shown load across all breaches of one Analysis call; cleared at the start
    ''' of that call and read by GetOutputResult for the overall verdict.
    ''' </summary>
    Private MaxRatioBreach As New List(Of Double)
    ''' <summary>
    ''' Replaced by GetWorstLoads for each breach; in detailed-output mode it lists every stress
    ''' load that GetOutput then shows.
    ''' </summary>
    Private AllLoads As New List(Of FEA_LoadInfo.ClsLoadInfo)

    Public Sub New()
        Header = "Breach(s)"
        Layer = "Breach"
    End Sub

    ''' <summary>
    ''' Members of the analysed model that belong to this riser, found by riser name; needs FEA from
    ''' Analysis.
    ''' </summary>
    Private Function Members() As ClsMemb_Collection
        Return FEA.Members.FilteredByRiserName(RiserName())
    End Function

    ''' <summary>
    ''' Returns NEUTRAL with only a warning when there are no stress combinations; otherwise returns
    ''' the breach sections wrapped by GetOutputResult.
    ''' </summary>
    Public Function Analysis(_TOCLevel As Integer, _FEA As ClsRisFEA, _LoadCombos As ClsLoadCombo_Collection, _LiftAnal As Boolean, _Noz_Col As ClsNozzle_Collection, _CheckOut As ClsCheckOutput_Collection) As OutputResult
        Dim Output As New ClsOutput_Collection
        TOCLevel = _TOCLevel
        FEA = _FEA
        LoadCombos = _LoadCombos
        LiftAnal = _LiftAnal
        Noz_Col = _Noz_Col
        CheckOut = _CheckOut
        ' Clearing the cache makes Breach_Col rebuild from the nozzles just passed in, rather than
        ' from those of an earlier call.
        _Breach_Col = Nothing

        ' Without this, ratios from a previous run would still feed the PASS/FAIL verdict.
        MaxRatioBreach.Clear()

        '1. If no stress loads are found then skip the loop bc the user wants to do Lift check only
        If LoadCombos.NoStress Then
            Output.AddHdr(TOCLevel, "Breach Analysis Warning", "Breach Analysis Warning", "", "NEUTRAL")
            Output.AddLine($"{"Breach Analysis Warning"}. Unable to perform Analysis due to no Stress Load Combinations. Please select at least one Stress Load Combination and re-run Analysis.", Nothing, System.Windows.HorizontalAlignment.Left)
            Output.AddBlank() ' Adds a blank to spread out tight text
            Return New OutputResult(Output, "NEUTRAL")
        End If

        ' User breaches keep their own objects, with Index reset to their position; each nozzle
        ' with BreachAnal set becomes a new Troitsky breach numbered after them.
        Dim BreachCol = CombinedBreachAndNozzle(Noz_Col)

        Dim BWorstDict As New Dictionary(Of ClsBreach, ClsWorstCase_Collection)

        ' Order matters here: GetBWorst overwrites the List_B_* lists and GetWorstLoads overwrites
        ' AllLoads, so GetOutput has to run for this breach before the next breach starts.
        For Each Breach In BreachCol
            Dim MemberNumbers = PrecomputeMemberNumbers(Breach)
            Dim WorstLoads = GetWorstLoads(Breach, MemberNumbers)
            Dim BWorst = GetBWorst(Breach, WorstLoads)
            BWorstDict(Breach) = BWorst
            Output.Add(GetOutput(Breach, BWorst))
        Next

        Return GetOutputResult(Output)
    End Function

    ''' <summary>
    ''' Member numbers at the top, mid-height and bottom elevations of the opening; for a breach
    ''' from 48 ft to 52 ft the mid lookup is made at 0.5 × (52 + 48) = 50 ft. Only GetWorstLoads
    ''' uses these; GetBWorst looks the same members up again itself.
    ''' </summary>
    Private Function PrecomputeMemberNumbers(Breach As ClsBreach) As Dictionary(Of String, Integer)
        Return New Dictionary(Of String, Integer) From {
        {"Top", Members.FindMembNum(FEA, 2, 0, Breach.Eltop.Feet)},
        {"Mid", Members.FindMembNum(FEA, 2, 0, 0.5 * (Breach.Eltop.Feet + Breach.Elbot.Feet))},
        {"Bot", Members.FindMembNum(FEA, 2, 0, Breach.Elbot.Feet)}
}
    End Function

    ''' <summary>
    ''' In detailed-output mode returns every stress load. Otherwise returns two entries: the load
    ''' with the largest absolute Mres and the load with the largest absolute Fx over the three
    ''' stations, which can be the same load twice.
    ''' </summary>
    Private Function GetWorstLoads(_Breach As ClsBreach, MemberNumbers As Dictionary(Of String, Integer)) As List(Of FEA_LoadInfo.ClsLoadInfo)
        ' Starting at Double.MinValue means the first stress load always becomes the current
        ' maximum, even if all its forces are zero.
        Dim MaxMoment As Double = Double.MinValue
        Dim MaxShear As Double = Double.MinValue
        Dim MaxMomentLoad As FEA_LoadInfo.ClsLoadInfo = Nothing
        Dim MaxShearLoad As FEA_LoadInfo.ClsLoadInfo = Nothing
        AllLoads = New List(Of FEA_LoadInfo.ClsLoadInfo)

        For Each LdInfo In FEA.LoadInfo
            Dim LoadNum As Integer = LdInfo.LoadNum

            ' Loads not selected as stress combinations are neither kept nor compared.
            If Not LoadCombos.CheckStress(LoadNum) Then Continue For

            If IsDetailedOutputFunc() Then
                AllLoads.Add(LdInfo)
            Else
                Dim FUnit_Top As ClsMembEndForce = FEA.MemberEndForces.GetForces(MemberNumbers("Top"), 2, LoadNum)
                Dim FUnit_Mid As ClsMembEndForce = FEA.MemberEndForces.GetForces(MemberNumbers("Mid"), 2, LoadNum)
                Dim FUnit_BOT As ClsMembEndForce = FEA.MemberEndForces.GetForces(MemberNumbers("Bot"), 2, LoadNum)

                ' Only size counts here, not sign: Mres values of 120, -450 and 300 at top, mid
                ' and bottom give MaxMres = 450.
                Dim MaxMres As Double = Math.Max(Math.Abs(FUnit_Top.Mres), Math.Max(Math.Abs(FUnit_Mid.Mres), Math.Abs(FUnit_BOT.Mres)))
                Dim MaxFx As Double = Math.Max(Math.Abs(FUnit_Top.Fx), Math.Max(Math.Abs(FUnit_Mid.Fx), Math.Abs(FUnit_BOT.Fx)))

                ' Strict greater-than keeps the earlier load when two loads tie.
                If MaxMres > MaxMoment Then
                    MaxMoment = MaxMres
                    MaxMomentLoad = LdInfo
                End If

                If MaxFx > MaxShear Then
                    MaxShear = MaxFx
                    MaxShearLoad = LdInfo
                End If
            End If
        Next

        If IsDetailedOutputFunc() Then
            Return AllLoads
        Else
            Return New List(Of FEA_LoadInfo.ClsLoadInfo) From {MaxMomentLoad, MaxShearLoad}
        End If
    End Function

    ''' <summary>
    ''' Builds one subsection per shown load from the results GetBWorst just stored for this same
    ''' breach, and records ratios for the check summary and the overall verdict.
    ''' </summary>
    Private Function GetOutput(Breach As ClsBreach, BWorst As ClsWorstCase_Collection) As ClsOutput_Collection
        'WORKS TO GET COMPONENT OUTPUTS
        Dim Output = New ClsOutput_Collection

        ' Detailed mode shows every stress load kept in AllLoads; otherwise only the load numbers
        ' held in BWorst are shown.
        Dim VisibleLoadNums = If(IsDetailedOutputFunc(),
                         AllLoads.Select(Function(x) x.LoadNum),
                         BWorst.List_LoadNum())


        For Each Loadnum In VisibleLoadNums
            ' A load that GetBWorst skipped has no entry and is left out, for example a primary
            ' load outside lift analysis or a load with no geometry at mid-height. If a load was
            ' stored twice, IndexOf uses its first entry.
            Dim LoadCombIndex As Integer = List_B_Loadnum.IndexOf(Loadnum)
            If LoadCombIndex < 0 Then Continue For

            Dim LoadCase = BWorst.Controlling(Loadnum)
            Dim MajorLoadtxt As String = ""
            If IsNotBlank(LoadCase) Then
                MajorLoadtxt = $"Controlling: {LoadCase}"
            End If

            Dim LdInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo.FindInstanceOfLoadNum(Loadnum)

            ' Only Troitsky-based breaches get a subsection and a check-output entry; the nozzle
            ' breaches built by CombinedBreachAndNozzle are always Troitsky.
            If Breach.Design_Basis.In({"Troitsky", "Troitsky Modified"}) Then

                Dim index = Breach.Index

                Dim LiftTxt = If(LiftAnal, $" Lift Angle = {FEA.Config.RiserAngle} Deg,", "")
                ' Index is zero-based, so the breach at Index 0 is shown as Breach # 1.
                Dim Comp_Name = $"{RiserName()}Breach # {index + 1},{LiftTxt} Load # {Loadnum}"
                Dim str_Comp_Headernum = $"{RiserName()}Breach # {index + 1}: Elev {PublicUnits.Unit.Elevation.Places3.SendStrToForm(Breach.Elevation)},{LiftTxt} Load # {LdInfo.LoadNum}"
                Dim ldDesc = $"Load Combination # {LdInfo.LoadNum}, {LdInfo.LoadDesc_Long}"

                Output.AddHdr(TOCLevel + 1, Comp_Name, str_Comp_Headernum, ldDesc, List_B_Result(LoadCombIndex))
                Output.AddLine(MajorLoadtxt, Nothing, System.Windows.HorizontalAlignment.Center)
                Output.AddBlank()

                Output.Add(List_B_OUT(LoadCombIndex))

                ' The key combines riser name, breach number and load number; the ratio is written
                ' to three decimals, so 0.8567 becomes 0.857.
                CheckOut.Add($"{RiserName().Trim}|Breach # {index + 1} UR|LC={Loadnum}", Format(List_B_MaxRatio(LoadCombIndex), "0.000"))

            End If

            ' Adds the highest ratio of the whole breach for every shown load, not the ratio of
            ' this load. List_B_MaxRatio cannot be empty here, because the load was found in the
            ' parallel List_B_Loadnum.
            MaxRatioBreach.Add(List_B_MaxRatio.Max)

        Next

        Return Output

    End Function

    ''' <summary>
    ''' With no user breaches and no breach-analysed nozzles, returns an empty output marked
    ''' NEUTRAL; otherwise puts one header over all the breach sections.
    ''' </summary>
    Private Function GetOutputResult(Output As ClsOutput_Collection) As OutputResult
        Dim Result As String = "NEUTRAL"
        Dim NewOutput As New ClsOutput_Collection

        ' Breach_Col is rebuilt here because Analysis cleared the cache, so nozzle breaches count
        ' even when this collection itself is empty.
        If Breach_Col.Count > 0 Then


            ' Any shown load with a ratio above 1 fails the riser, while exactly 1 passes. The
            ' HasItems test avoids Max on an empty list, which throws, and reports PASS when no
            ' load was shown.
            Result = If(MaxRatioBreach.HasItems AndAlso MaxRatioBreach.Max > 1, "FAIL", "PASS")

            If LiftAnal Then
                NewOutput.AddHdr(TOCLevel, $"{RiserName()}Breach Analysis, Lift Angle = {FEA.Config.RiserAngle} Deg", $"{RiserName()}Breach Analysis, Angle = {FEA.Config.RiserAngle} Deg", "", Result, System.Windows.HorizontalAlignment.Left, DefaultHTMLFontStyle:=General.HTMLFontStyle.BoldUnderline)
            Else
                NewOutput.AddHdr(TOCLevel, $"{RiserName()}Breach Analysis", $"{RiserName()}Breach Analysis", "", Result, System.Windows.HorizontalAlignment.Left, DefaultHTMLFontStyle:=General.HTMLFontStyle.BoldUnderline)
            End If

            NewOutput.AddBlank() ' Adds a blank to space out from the table

            NewOutput.Add(Output)

        End If

        Return New OutputResult(NewOutput, Result)
    End Function

    ''' <summary>
    ''' For each candidate load, takes the forces at the station of largest moment and runs the
    ''' breach analysis once per distinct force pair. Returns all the worst cases gathered, and
    ''' refills the List_B_* lists as a side effect.
    ''' </summary>
    Private Function GetBWorst(_Breach As ClsBreach, WorstLoads As List(Of FEA_LoadInfo.ClsLoadInfo)) As ClsWorstCase_Collection
        Dim Breach As ClsBreach = _Breach

        Dim BWorst As New ClsWorstCase_Collection

        ' All per-breach lists start empty, so entries from the previous breach cannot be matched
        ' to this one.
        List_B_OUT.Clear()
        List_B_MaxRatio.Clear()
        List_B_Loadnum.Clear()
        List_B_Result.Clear()
        List_Unique_M.Clear()
        List_Unique_V.Clear()
        For Each ld In WorstLoads
            Dim i = ld.LoadNum

            Dim ASD As Boolean = LoadCombos.ASD
            Dim IsStress As Boolean = LoadCombos.CheckStress(i)

            ' Checked case by case: outside lift analysis a load runs only when it is a stress
            ' combination and not a primary load; in lift analysis every stress combination runs,
            ' primary or not.
            If (LiftAnal OrElse ld.PrimaryLoad OrElse (Not IsStress)) AndAlso (Not LiftAnal OrElse Not IsStress) Then Continue For

            Dim TopMembNum = Members.FindMembNum(FEA, 2, 0, Breach.Eltop.Feet)
            Dim MidMembNum = Members.FindMembNum(FEA, 2, 0, 0.5 * (Breach.Eltop.Feet + Breach.Elbot.Feet))
            Dim BotMembNum = Members.FindMembNum(FEA, 2, 0, Breach.Elbot.Feet)

            Dim FUnit_Top As ClsMembEndForce = FEA.MemberEndForces.GetForces(TopMembNum, 2, i)
            Dim FUnit_Mid As ClsMembEndForce = FEA.MemberEndForces.GetForces(MidMembNum, 2, i)
            Dim FUnit_BOT As ClsMembEndForce = FEA.MemberEndForces.GetForces(BotMembNum, 2, i)

            Dim M() = {FUnit_Top.Mres, FUnit_Mid.Mres, FUnit_BOT.Mres}
            Dim V() = {FUnit_Top.Fx, FUnit_Mid.Fx, FUnit_BOT.Fx}


            ' Searches the signed moments for the largest absolute value, which picks the station
            ' whose moment and shear are used; with moments 120, 450 and 300 the index is 1, the
            ' mid station.
            Dim IndexOfMax As Integer = Array.IndexOf(M, M.Max(Function(x) Math.Abs(x)))
            Dim GeomRiser = RisElems.FindElem_ElBot(Breach.Elmid.Feet)
            Dim GeomMemb = RisElems.FindElem(Breach.Elmid.Feet)
            ' Without both a riser element and a member at mid-height there is no element height
            ' to pass, so the load adds nothing to the lists and GetOutput drops it.
            If GeomRiser Is Nothing OrElse GeomMemb Is Nothing Then Continue For
            Dim Output = New ClsOutput_Collection
            Dim LoadCombo = LoadCombos(ld.ComboColIndex)

            ' A load whose combination is not marked Stress also adds no list entry.
            If LoadCombo.Stress Then

                Dim Mom = M(IndexOfMax)
                ' Shear is taken at the same station as the moment, with its sign reversed before
                ' the analysis.
                Dim Ver = -V(IndexOfMax)

                ' Called for every stress load, so the pair is recorded even when the breach is
                ' not Troitsky-based.
                Dim IsUnique As Boolean = CheckUniqueLoadCases(Mom, Ver)

                ' The smaller of the two element heights found at mid-height is the one passed to
                ' the analysis.
                Dim h_elem = Math.Min(GeomRiser.EH, GeomMemb.EH)

                ' Geometry is recomputed before each analysis so it reflects the current
                ' dimensions.
                Breach.SolveBreachGeometry()

                If (Breach.Design_Basis = "Troitsky" OrElse Breach.Design_Basis = "Troitsky Modified") AndAlso IsUnique Then 'Will not work for Design_Basis="Section Properties"

                    Dim BreachWorst = New ClsWorstCase_Collection
                    Dim Index = _Breach.Index
                    ' BreachWorst goes in empty and is filled by the analysis; the maximum ratio
                    ' below is read from it, and is 0 when the analysis adds nothing.
                    Dim BreachOut As New ClsOutput_Collection From {Breach.Analysis(
                             TOCLevel + 1, Index, Mom, Ver, h_elem, GeomMemb.AllowLocBuckling / 1000,
                             BreachWorst, i, FEA.Config, $"Breach # {Index + 1} Ld {i}",
                             ASD)}

                    With BreachOut
                        ' Overlap is tested only against the user breaches in this collection. The
                        ' unqualified Count is this collection's count, not the output's.
                        If IsBreachOverlapping(Breach) AndAlso Count > 1 Then
                            .AddBlank()
                            .AddLineMulti("Warning: This Breach is near other openings. Interaction effects are not considered.", HTMLFontColor:=System.Windows.Media.Colors.Red, Align:=System.Windows.HorizontalAlignment.Left, HTMLFontSize:=12, HTMLFontStyle:=General.HTMLFontStyle.Regular)
                            .AddBlank()
                        End If
                    End With
                    Dim MaxRatio = If(BreachWorst.HasItems, BreachWorst.FindMaxRatio, 0)

                    Dim BreachResult As String = If(MaxRatio > 1, "FAIL", "PASS")

                    ' BWorst gathers the worst cases of every analysed load of this breach;
                    ' GetOutput then uses it for its load list and controlling text.
                    BWorst.Add(BreachWorst, True)

                    List_B_OUT.Add(BreachOut)
                    List_B_MaxRatio.Add(MaxRatio)
                    List_B_Loadnum.Add(i)
                    List_B_Result.Add(BreachResult)

                Else
                    ' Repeats and non-Troitsky breaches still get an entry, with empty output,
                    ' ratio 0 and PASS, so the load stays in the lists and the indexes stay
                    ' aligned.
                    List_B_OUT.Add(New ClsOutput_Collection)
                    List_B_MaxRatio.Add(0)
                    List_B_Loadnum.Add(i)
                    List_B_Result.Add("PASS")
                End If
            End If


        Next
        Return BWorst
    End Function


    ''' <summary>
    ''' Int rounds toward negative infinity, so 1234.7 becomes 1234 and -2.5 becomes -3. A load case
    ''' counts as a repeat, and is not analysed again, when its truncated moment and its truncated
    ''' shear are both found at the same index of their lists for this breach.
    ''' </summary>
    Private Function CheckUniqueLoadCases(Mom As Double, Ver As Double) As Boolean

        Dim Mom_Int As Double = Int(Mom)
        Dim Ver_INt As Double = Int(Ver)


        If List_Unique_M.Count = 0 Then
            List_Unique_M.Add(Mom_Int)
            List_Unique_V.Add(Ver_INt)
            Return True
        End If

        ' Each stored index is compared as a pair, so an equal moment with a different shear
        ' counts as new: after (1234, -3), the pair (1234, 7) is stored.
        If Enumerable.Range(0, List_Unique_M.Count).Any(Function(k) List_Unique_M(k) = Mom_Int AndAlso List_Unique_V(k) = Ver_INt) Then Return False

        List_Unique_M.Add(Mom_Int)
        List_Unique_V.Add(Ver_INt)

        Return True

    End Function


    ''' <summary>
    ''' Returns a new collection holding the user breaches, the same objects as in this collection
    ''' with Index set to their position. A freshly built breach follows for each nozzle flagged for
    ''' breach analysis.
    ''' </summary>
    Public Function CombinedBreachAndNozzle(ByVal Noz_Col As ClsNozzle_Collection) As ClsBreach_Collection

        Dim CombinedBC As New ClsBreach_Collection
        For Each Breach In Me
            ' IndexOf gives the zero-based position in this collection, so three user breaches get
            ' 0, 1 and 2.
            Breach.Index = IndexOf(Breach)
            CombinedBC.Add(Breach)
        Next
        For Each Noz In Noz_Col.Where(Function(item) item.BreachAnal)
            ' Parent is this collection, and the Troitsky basis means GetOutput shows this breach.
            Dim NozBreach = New ClsBreach With {.Parent = Me,
                                                          .Elevation = Noz.Elevation,
                                                          .IsNozzle = True, .IsReinf = False,
                                                          .Design_Basis = "Troitsky"}
            With NozBreach
                .IsRound.Value = False
                .Orientation.Degrees.Value = Noz.Orientation.Degrees
                .Tilt.Degrees.Value = Noz.Tilt.Degrees
                ' The nozzle's Dact is used for both height and width, and IsRound is false, so
                ' the opening is treated as square.
                .Height.Inches.Value = Noz.Dact.Inches
                .Width.Inches.Value = Noz.Dact.Inches
                .Thickness.Inches.Value = Noz.T.Inches
                .Projection.Inches.Value = Noz.Projection.Inches
                .FlangeWidth.Inches.Value = Noz.FlangeWidth
                .FlangeThk.Inches.Value = Noz.FlangeThk
                .VStiff.Shape = "NONE" 'No Flat Vstiff for a nozzle breach.
                .CStiff.Shape = "NONE" 'Not sure if we want to add a flange to a breach analysis
                ' Numbering continues after the user breaches: with three of them, the first
                ' nozzle gets Index 3 and prints as Breach # 4.
                .Index = CombinedBC.Count
                .SolveBreachGeometry()
                CombinedBC.Add(NozBreach)
            End With
        Next

        Return CombinedBC
    End Function

    ''' <summary>
    ''' Built on first use from Noz_Col and kept until the next Analysis call clears it. Noz_Col is
    ''' only set by Analysis, so this reflects the nozzles given to the latest Analysis call and must
    ''' not be read before it.
    ''' </summary>
    Private ReadOnly Property Breach_Col As ClsBreach_Collection
        Get
            'Need Noz_Col defined
            If _Breach_Col Is Nothing Then _Breach_Col = CombinedBreachAndNozzle(Noz_Col)

            Return _Breach_Col
        End Get
    End Property
    Private _Breach_Col As ClsBreach_Collection

    ''' <summary>
    ''' Echoes only the user breaches, numbered from 1 in collection order, each with a header and
    ''' the breach's own Generate_Output. An empty collection gives an empty output, while any
    ''' exception returns Nothing, so callers can get either.
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        Try
            If IsZero(Count) Then Return New ClsOutput_Collection

            Dim OutputInput As New ClsOutput_Collection
            Dim i As Integer = 1
            For Each Breach As ClsBreach In Me
                OutputInput.AddHdr(TOCLevel, $"{Riser.RiserType}Breach # " & i.ToString, $"{Riser.RiserType}Breach # " & i.ToString, "", "NEUTRAL", System.Windows.HorizontalAlignment.Left)
                OutputInput.AddBlank() ' Adds a blank to spread out tight text

                OutputInput.Add(Breach.Generate_Output())
                i += 1
            Next


            Return OutputInput

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#Region "Troitsky Breach Listings: List_Elev, IsBreachOverlapping"
    ''' <summary>
    ''' Flattens every breach's own elevation list into one sequence in collection order, passing
    ''' the sequence type through unchanged.
    ''' </summary>
    Public Function List_Elev(Optional SequenceType As String = "Analysis") As IEnumerable(Of Double)
        Return Me.SelectMany(Function(x) x.List_Elev(SequenceType))
    End Function
    ''' <summary>
    ''' True when any other breach in this collection overlaps the given breach's span from Elbot to
    ''' Eltop; orientation plays no part in the overlap test. Breaches matching the given one in
    ''' elevation, orientation, width and height within 0.01 are skipped, including the breach
    ''' itself. Any exception gives True.
    ''' </summary>
    Public Function IsBreachOverlapping(Breach As ClsBreach) As Boolean
        Try
            ' With one breach or none there is nothing to compare against.
            If Count <= 1 Then Return False

            'Does the Breach have the same width, Height, Orientation, and vertical span as any of the other Breaches?
            For Each otherbreach In Me
                If Not IsNotEqual(otherbreach.Elevation, Breach.Elevation, 0.01) AndAlso Not otherbreach.Orientation.IsNotEqual(Breach.Orientation, 0.01) AndAlso Not otherbreach.Width.IsNotEqual(Breach.Width, 0.01) AndAlso Not otherbreach.Height.IsNotEqual(Breach.Height, 0.01) Then
                    'Breach is identical to this one. Continue to next breach.
                    Continue For
                Else
                    If IsOverlapping(otherbreach.Eltop.Feet, otherbreach.Elbot.Feet, Breach.Eltop.Feet, Breach.Elbot.Feet) Then Return True
                End If

            Next
            Return False
        Catch ex As Exception
            Return True 'Err on the Side of caution. 
        End Try
    End Function
#End Region

#Region "Weight and COG  ****IStackWeight****"
    ''' <summary>
    ''' Breaches add only a Dead entry to the stack weight.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Return New Dictionary(Of String, WeightDetails) From {
            {"Dead", Wt_COG(TOCLevel)}
        }
    End Function
    ''' <summary>
    ''' Weight is the sum of all breaches' component weights, and COG is the weight-weighted mean of
    ''' each breach's COG. Breach.Wt_COG also adds its joint loads straight into
    ''' WeightOutput.MemberJointLoads.
    ''' </summary>
    Private Function Wt_COG(TOCLevel As Integer) As WeightDetails
        Dim WeightOutput As New WeightDetails("Dead", Header, 0, 0, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)

        If Me.Count > 0 Then
            Dim Count_Temp As Integer = 0
            Dim listNum = New List(Of String)
            Dim listCOG As New List(Of Object)
            Dim listElev As New List(Of Object)
            Dim listWid As New List(Of Object)
            Dim listHt As New List(Of Object)
            Dim listWt As New List(Of Double)
            Dim ListTitles As New List(Of Object)
            Dim ListUnits As New List(Of Object)
            Dim listValues As New List(Of List(Of Double))

            For Each Breach In Me
                Count_Temp = Count_Temp + 1
                Dim Breach_ListTitles As New List(Of Object)
                Dim Breach_ListUnits As New List(Of Object)
                Dim listBreach As New List(Of Double)
                Dim listCOG_Element As New List(Of Double)
                ' Fills the component weights and their COG elevations in matching order, plus the
                ' titles and units.
                Breach.Wt_COG(listBreach, Breach_ListTitles, Breach_ListUnits, listCOG_Element, WeightOutput.MemberJointLoads)

                Dim WtBreach_txt_Temp = listBreach.Sum

                Dim COG_Breach_Temp As Double = 0
                For i As Integer = 0 To listBreach.Count - 1
                    COG_Breach_Temp += listBreach(i) * listCOG_Element(i)
                Next
                ' Example: components of 100 lb at 10 ft and 50 lb at 16 ft give (1000 + 800) /
                ' 150 = 12 ft. A breach with zero weight is left out of the COG sum and the row
                ' lists below.
                COG_Breach_Temp = COG_Breach_Temp / WtBreach_txt_Temp

                'ASSIGN BOX WEIGHT PARAMETERS
                If ListTitles.Count = 0 And Breach_ListTitles.Count > 0 Then  'Only get this once
                    ListTitles = Breach_ListTitles
                    ListUnits = Breach_ListUnits
                End If

                If listValues.Count = 0 Then
                    For i As Integer = 0 To ListTitles.Count - 1
                        listValues.Add(New List(Of Double))
                    Next
                End If

                For i As Integer = 0 To listBreach.Count - 1
                    listValues(i).Add(listBreach(i))
                Next

                ' Only breaches with nonzero weight get a table row and contribute to the COG.
                If IsNotZero(WtBreach_txt_Temp) Then
                    WeightOutput.COG += COG_Breach_Temp * WtBreach_txt_Temp

                    listNum.Add(Count_Temp.ToString)
                    listWid.Add(Breach.Width.Inches.Value)
                    listHt.Add(Breach.Height.Inches.Value)
                    listElev.Add(Breach.Elevation)
                    listCOG.Add(COG_Breach_Temp)
                    listWt.Add(WtBreach_txt_Temp)
                End If

            Next

            ' Two breaches of 150 lb at 12 ft and 50 lb at 20 ft give weight 200 and COG (1800 +
            ' 1000) / 200 = 14 ft. A zero total weight gives COG 0 instead of a division by zero.
            WeightOutput.Weight = listWt.Sum

            If IsNotZero(WeightOutput.Weight) Then
                WeightOutput.COG /= WeightOutput.Weight
            Else
                WeightOutput.COG = 0
            End If

            ' The Total row holds the summed weight and the overall COG, blanks for elevation,
            ' width and height, and each component column's own sum.
            listWt.Add(listWt.Sum)
            listCOG.Add(WeightOutput.COG)

            listNum.Add("Total")
            listElev.Add("")
            listWid.Add("")
            listHt.Add("")

            For i As Integer = 0 To ListTitles.Count - 1
                listValues(i).Add(listValues(i).Sum)
            Next

            'Add Totals
            If listWt.Count = 0 Then
                WeightOutput.COG = 0
                WeightOutput.Weight = 0

            Else
                'HEADER NAME SHOULD MATCH VARIABLE
                Dim TableName As String = $"{Riser.RiserType}Breach [Dead]"
                ' Lists number, elevation, width and height, then one column per component weight,
                ' then COG and weight; every column relies on the row order of the lists built
                ' above.
                With New Reports.Add.ClsTableData(Me, TOCLevel, TableName, Nothing)

                    .Cols.AddStrings(listNum, "Num", "")
                    .Cols.AddCol("Elev", , PublicUnits.Unit.Elevation.Places3, , , listElev)
                    .Cols.AddCol("Width", , PublicUnits.Unit.Length.In_mm, , , listWid)
                    .Cols.AddCol("Height", , PublicUnits.Unit.Length.In_mm, , , listHt)

                    For i As Integer = 0 To ListTitles.Count - 1
                        .Cols.AddDouble(ListTitles(i), ListUnits(i), PublicUnits.Unit.Weight.Lb_Kg.Places2, listValues(i))
                    Next

                    .Cols.AddCol("Elev", "COG", PublicUnits.Unit.Elevation.Places3, , , listCOG)
                    .Cols.AddDouble("Weight", , PublicUnits.Unit.Weight.Lb_Kg.Places2, listWt)


                    WeightOutput.WeightTable.Add(.Output)
                End With '(Starts With on WTCOGReport)
            End If
        End If

        Return WeightOutput

    End Function

    ''' <summary>
    ''' Opens the shared input grid for this collection with the given title and size, and returns
    ''' its result.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return WPFUserInputDG.Edit(Me, "Breach Menu", 500, 450)
    End Function

    ''' <summary>
    ''' Reads the legacy opening keys, spelled "Breech", one numbered group per opening, into
    ''' Section Properties breaches; openings are appended only when ReadOrWrite is READ.
    ''' </summary>
    Sub FileIO_OldBreach(Prefix As String)
        Dim NumOpen As Integer = 0
        LineIO(Prefix & "_NumBreech", NumOpen)
        If NumOpen > 0 Then
            For i As Integer = 0 To NumOpen - 1 'i increases by one to get us to the second open herein "..."
                Dim T As New ClsBreach With {.Parent = Me}
                With T
                    .Design_Basis = "Section Properties" 'For Breach = Nozzles and reinforcements

                    ' Str gives a leading space for non-negative numbers, which Trim removes, so
                    ' the keys end in 0, 1, 2 and so on.
                    Dim BreachNum = Str(i).Trim
                    LineIO(Prefix & "_BreechRect.Elev_" & BreachNum, .Elevation)
                    .Height.Feet.LineIO(Prefix & "_BreechRect.Ht_" & BreachNum)
                    .Width.Feet.LineIO(Prefix & "_BreechRect.Wid_" & BreachNum)
                    Dim Qty As Integer
                    LineIO(Prefix & "_BreechRect.Qty_" & BreachNum, Qty)
                    Dim Area As Double
                    LineIO(Prefix & "_BreechRect.Area_" & BreachNum, Area)

                    ' A positive area becomes a flat vertical stiffener 1 in thick with depth Area
                    ' / 1, so its area equals the stored area: 4 sq in gives a 1 in by 4 in flat.
                    ' The flat extends 3 in above and below the opening and sits 1 in beside it.
                    If Area > 0 Then
                        .IsReinf = True
                        .IsNozzle = False
                        .VStiff.Shape = "FLAT"
                        .VStiff.FlatThk.Inches.Value = 1
                        .VStiff.FlatDepth.Inches.Value = Area / 1
                        .VStiff_Ext_Above_Opening.Inches.Value = 3
                        .VStiff_Ext_Below_Opening.Inches.Value = 3
                        .VStiff_Dist_Beside_Opening.Inches.Value = 1

                        .CStiff.Shape = "NONE"
                    Else
                        .IsReinf = False
                        .VStiff.Shape = "NONE"
                        .CStiff.Shape = "NONE"
                    End If

                    .Orientation.Degrees.LineIO(Prefix & "_BreechRect.Orien_" & BreachNum)
                    .Tilt.Degrees.LineIO(Prefix & "_BreechRect.Tilt_" & BreachNum)
                    .Projection.Inches.LineIO(Prefix & "_BreechRect.Proj_" & BreachNum)
                    .Thickness.Inches.LineIO(Prefix & "_BreechRect.Thk_" & BreachNum)
                    .IsRound.All.LineIO(Prefix & "_BreechRect.Round_" & BreachNum, False)
                    .FlangeWidth.Inches.LineIO(Prefix & "_BreechRect.FlangeWidth_" & BreachNum)
                    .FlangeThk.Inches.LineIO(Prefix & "_BreechRect.FlangeThk_" & BreachNum)

                    If ReadOrWrite = "READ" Then
                        ' Openings at elevation 0 or below, or with zero height or width, are
                        ' dropped.
                        If .Elevation > 0 And .Height.IsNotZero(0.0001) And .Width.IsNotZero(0.0001) Then 'Don't create blank openings.
                            Me.Add(T) 'has to be here before other code executes
                            ' A quantity of 2 adds a clone turned 180 degrees, so an opening at 30
                            ' degrees gets a partner at 210 degrees; any other quantity adds one
                            ' opening.
                            If Qty = 2 Then
                                Dim SymBreach = T.Clone
                                SymBreach.Orientation.Degrees.Value = T.Orientation + 180
                                Me.Add(SymBreach)
                            End If
                        End If
                    End If

                End With
            Next
        End If
    End Sub 'For Old Open_ (Application.Compatibility.mec) files

    ''' <summary>
    ''' Reading replaces the collection's contents. Writing saves every breach or, during lift
    ''' extraction, only the breaches inside the extracted span with shifted elevations. Key names
    ''' and trailing arguments (3, True, "Troitsky", False) repeat in all three branches and must be
    ''' changed together.
    ''' </summary>
    Sub FileIO(Prefix As String)
        If ReadOrWrite = "READ" Then Me.Clear()

        Prefix = Prefix & "_"
        If ReadOrWrite = "WRITE" And LiftExtraction.Extract = False Then
            LineIO(Prefix & "Breach_Count", Me.Count)
            For i = 0 To Me.Count - 1
                Dim Prefix2 As String = Prefix & $"Breach_{i}_"
                With Me(i)
                    LineIO(Prefix2 & "Number", .VStiff.Number)
                    LineIO(Prefix2 & "Elevations", .Elevation)
                    .Width.Inches.LineIO(Prefix2 & "Width")
                    .Height.Inches.LineIO(Prefix2 & "Height")
                    .Orientation.Degrees.LineIO(Prefix2 & "Orientation")
                    .Tilt.Degrees.LineIO(Prefix2 & "Tilt")
                    .Projection.Inches.LineIO(Prefix2 & "Projection")
                    .Thickness.Inches.LineIO(Prefix2 & "Thickness")
                    .IsRound.All.LineIO(Prefix2 & "Round", False)
                    .FlangeWidth.Inches.LineIO(Prefix2 & "Flange_Width")
                    .FlangeThk.Inches.LineIO(Prefix2 & "Flange_Thickness")
                    LineIO(Prefix2 & "IsReinf", .IsReinf)
                    LineIO(Prefix2 & "Design_Basis", .Design_Basis, "Troitsky")

                    .VStiff_Ext_Above_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Above_Opening", 3)
                    .VStiff_Ext_Below_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Below_Opening", 3)
                    .VStiff_Dist_Beside_Opening.Inches.LineIO(Prefix2 & "VStiff_Dist_Beside_Opening", 3)

                    .CStiff_Above_Opening.Inches.LineIO(Prefix2 & "CStiff_Above_Opening", 3)
                    .CStiff_Below_Opening.Inches.LineIO(Prefix2 & "CStiff_Below_Opening", 3)
                    LineIO(Prefix2 & "CStiff_FullRing", .CSTiff_FullRing, True)

                    .VStiff.FileIO(Prefix2 & "VStiff_")
                    .CStiff.FileIO(Prefix2 & "CStiff_")

                End With
            Next
        ElseIf ReadOrWrite = "WRITE" And LiftExtraction.Extract Then
            ' Working on a clone leaves the breaches in this collection untouched when their
            ' elevations are shifted.
            Dim ExtractedBreachCollection As ClsBreach_Collection = Me.Clone
            Dim BreachCol_New As New ClsBreach_Collection
            For Each buBreach In ExtractedBreachCollection
                ' A breach is kept when any part of its span lies strictly between Bottom and Top,
                ' even if it extends past either end.
                If buBreach.Elbot.Feet < LiftExtraction.Top And buBreach.Eltop.Feet > LiftExtraction.Bottom Then
                    'Make changes to elevations
                    buBreach.Elevation -= LiftExtraction.Bottom
                    BreachCol_New.Add(buBreach.Clone)
                Else

                End If
            Next
            ' The count written is that of the kept breaches, so it matches the number of entries
            ' written below.
            LineIO(Prefix & "Breach_Count", BreachCol_New.Count)
            For i = 0 To BreachCol_New.Count - 1
                Dim Prefix2 As String = Prefix & $"Breach_{i}_"
                With BreachCol_New(i)
                    LineIO(Prefix2 & "Number", .VStiff.Number)
                    LineIO(Prefix2 & "Elevations", .Elevation)
                    .Width.Inches.LineIO(Prefix2 & "Width")
                    .Height.Inches.LineIO(Prefix2 & "Height")
                    .Orientation.Degrees.LineIO(Prefix2 & "Orientation")
                    .Tilt.Degrees.LineIO(Prefix2 & "Tilt")
                    .Projection.Inches.LineIO(Prefix2 & "Projection")
                    .Thickness.Inches.LineIO(Prefix2 & "Thickness")
                    .IsRound.All.LineIO(Prefix2 & "Round", False)
                    .FlangeWidth.Inches.LineIO(Prefix2 & "Flange_Width")
                    .FlangeThk.Inches.LineIO(Prefix2 & "Flange_Thickness")
                    LineIO(Prefix2 & "IsReinf", .IsReinf)
                    LineIO(Prefix2 & "Design_Basis", .Design_Basis, "Troitsky")

                    .VStiff_Ext_Above_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Above_Opening", 3)
                    .VStiff_Ext_Below_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Below_Opening", 3)
                    .VStiff_Dist_Beside_Opening.Inches.LineIO(Prefix2 & "VStiff_Dist_Beside_Opening", 3)

                    .CStiff_Above_Opening.Inches.LineIO(Prefix2 & "CStiff_Above_Opening", 3)
                    .CStiff_Below_Opening.Inches.LineIO(Prefix2 & "CStiff_Below_Opening", 3)
                    LineIO(Prefix2 & "CStiff_FullRing", .CSTiff_FullRing, True)

                    .VStiff.FileIO(Prefix2 & "VStiff_")
                    .CStiff.FileIO(Prefix2 & "CStiff_")

                End With
            Next

        Else
            ' Reading builds a new breach per entry, parented to this collection, and appends it
            ' only after all its keys are read.
            Dim Count As Integer
            LineIO(Prefix & "Breach_Count", Count)

            For i = 0 To Count - 1
                Dim Prefix2 As String = Prefix & "Breach_" & i.ToString & "_"
                Dim T As New ClsBreach With {.Parent = Me}
                With T
                    LineIO(Prefix2 & "Number", .VStiff.Number) 'Used Twice 2020-10-09 Original release
                    LineIO(Prefix2 & "Elevations", .Elevation)
                    .Width.Inches.LineIO(Prefix2 & "Width")
                    .Height.Inches.LineIO(Prefix2 & "Height")
                    .Orientation.Degrees.LineIO(Prefix2 & "Orientation")
                    .Tilt.Degrees.LineIO(Prefix2 & "Tilt")
                    .Projection.Inches.LineIO(Prefix2 & "Projection")
                    .Thickness.Inches.LineIO(Prefix2 & "Thickness")
                    .IsRound.All.LineIO(Prefix2 & "Round", False)
                    .FlangeWidth.Inches.LineIO(Prefix2 & "Flange_Width")
                    .FlangeThk.Inches.LineIO(Prefix2 & "Flange_Thickness")
                    LineIO(Prefix2 & "IsReinf", .IsReinf)
                    LineIO(Prefix2 & "Design_Basis", .Design_Basis, "Troitsky")

                    .VStiff_Ext_Above_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Above_Opening", 3)
                    .VStiff_Ext_Below_Opening.Inches.LineIO(Prefix2 & "VStiff_Ext_Below_Opening", 3)
                    .VStiff_Dist_Beside_Opening.Inches.LineIO(Prefix2 & "VStiff_Dist_Beside_Opening", 3)

                    .CStiff_Above_Opening.Inches.LineIO(Prefix2 & "CStiff_Above_Opening", 3)
                    .CStiff_Below_Opening.Inches.LineIO(Prefix2 & "CStiff_Below_Opening", 3)
                    LineIO(Prefix2 & "CStiff_FullRing", .CSTiff_FullRing, True)

                    .VStiff.FileIO(Prefix2 & "VStiff_")
                    .CStiff.FileIO(Prefix2 & "CStiff_")
                End With
                Me.Add(T)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Recomputes the derived geometry of every user breach; nozzle breaches are built and solved
    ''' separately in CombinedBreachAndNozzle.
    ''' </summary>
    Public Sub Solve_Breach_Geometry()
        If IsZero(Count) Then Return
        For Each T As ClsBreach In Me
            T.SolveBreachGeometry()
        Next
    End Sub
End Class
