'---------------------------------------------------------------------
<Serializable>
Public Class ClsStress_AISC360_16
    Inherits StressBase
    Implements IStressStandard

    ''' <summary>
    ''' Clears every error and warning, then warns only when the centerline eccentric moment is
    ''' turned off, because ActualStresses adds that moment to Mr only when InclMomEcc is set.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()

        If Not InclMomEcc Then
            AddWarning("InclMomEcc", "It is recommended that this option be checked.")
        End If

    End Sub

    ''' <summary>
    ''' Holds one allowable record per riser element, in element order. AllowableStresses clears and
    ''' rebuilds it, and ActualStresses and both lift methods read it by element index, so
    ''' AllowableStresses has to run before them.
    ''' </summary>
    Private Property Allowables As New ClsAllow_AISC360_16_Collection
    Public Property Title As String = "Standard: AISC 360-16"
    ''' <summary>
    ''' Gives the report title as a read-only UI entry. Title is its initial value and also its
    ''' description.
    ''' </summary>
    Public Property TitleUI As New UIEntry(Me, "Title", PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "AISC 360-16 'Manual of Steel Construction'") With {.Description = Title}

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The UI shows these three entries in this order: title, eccentric-moment option,
            ' detailed-output option.
            Return {TitleUI, InclMomEcc, IsDetailedOutput}
        End Get
    End Property

    Public Sub New()

        ' Runs on every new instance, so the eccentric moment is on by default and the stress code
        ' key and header are set before anything reads them.
        Defaults()
    End Sub

    Private Sub Defaults()
        InclMomEcc.Value = True

        ' Code_Stress is the key that picks this standard, and Header is the heading shown for it.
        Code_Stress = "AISC36016"
        Header = "Stress AISC 360-16"

    End Sub

    ''' <summary>
    ''' Builds a new instance with its own copy of Allowables (Nothing stays Nothing). CloneBase
    ''' then copies the base-class state onto that instance before it is returned.
    ''' </summary>
    Public Function Clone() As ClsStress_AISC360_16
        Clone = New ClsStress_AISC360_16 With {.Allowables = If(Allowables Is Nothing, Nothing, Allowables.Clone)}
        CloneBase(Clone.[With])
        Return Clone.[With]
    End Function
    ''' <summary>
    ''' Saving and loading pass straight to the base class under the given prefix. This class adds
    ''' no fields of its own to the file.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String) Implements IStressStandard.FileIO
        FileIOStressBase(prefix)
    End Sub

    ''' <summary>
    ''' Fills Combos with the standard ASD combinations in three groups: wind, then seismic, then
    ''' vortex. Each group adds a heading line to Combos.Description. Combos is flagged ASD and
    ''' automatic so the later checks treat it that way.
    ''' </summary>
    Public Overloads Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal IsGuyed As Boolean, ByVal IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        'Table 2.3-2 ASD Combos for ASCE 7-05
        Dim CallsUsed As Boolean = True
        Dim Factors As New ClsLoadFac_Collection
        Dim FirstWind As Boolean = False
        Combos.ASD = True      'So the d/c =1.5 check will be done outside 'addself'
        Combos.Automatic = True
        ' A 1.5 stress factor goes to every wind and seismic combination. Only the vortex block
        ' below changes it, and that block comes after the others, so the change does not reach
        ' them.
        Dim SigmaFac As Double = 1.5

        'Local Wind combinations
        Combos.Description.Add("Wind Combinations:")
        ' The branch depends on whether wind was entered as ASD or as ultimate loads. An ultimate
        ' entry gets the strength-level ASCE 7-10 combinations and also sets FirstWind, so a
        ' disclaimer is appended at the end.
        Select Case Codes.WindConversion.ASD
            Case False   'Ultimate wind load defined
                Combos.Description.Add("  Ultimate wind loads specified, use combos per ASCE 7-10 (Strength)")
                Dim Wind As New ClsWind_ASCE710
                Wind.StdWindCombinations(Combos, True, SigmaFac, IsGuyed) 'ASD combos but use 1.5 Sigma factor
                FirstWind = True
            ' CallsUsed is always True, so this case matches ASD wind and the ASCE 7-05
            ' combinations are used.
            Case CallsUsed 'ASD wind
                Combos.Description.Add("  ASD specified, us load combinations per ASCE 7-05")
                Dim Wind As New ClsWind_ASCE705
                Wind.StdWindCombinations(Combos, True, SigmaFac, IsGuyed)
        End Select


        'Seismic combinations
        If Codes.Code_Seismic <> "Code_Seismic_None" Then
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            ' This block runs only when a seismic code is selected. An ASD seismic basis builds
            ' its three combinations here with unit factors. Any other basis hands over to the
            ' ASCE 7-05 seismic combinations.
            Select Case Codes.SeismicDescriptions.Basis
                Case "ASD"
                    Combos.Description.Add(" Since Seismic is ASD we use load factors of 1")
                    ' One Factors object is cleared and reused for each combination. Each
                    ' AddGuyorSelf call therefore gets Factors.Clone, so an earlier combination
                    ' keeps its own factors after the next Clear.
                    Factors.Clear()
                    Factors.AddDead(1)
                    Factors.AddSeismic(1)      'this covers Ev+Eh or Ev-Eh
                    Factors.AddSeismicVer(1)   'this covers Ev+Eh or Ev-Eh
                    Combos.AddGuyorSelf("D+(Eh+Ev)", True, True, SigmaFac, Factors.Clone, IsGuyed)

                    Factors.Clear()
                    Factors.AddDead(1)
                    Factors.AddSeismic(1)      'this covers Ev+Eh or Ev-Eh
                    ' The same combination is repeated with the vertical seismic factor set to −1,
                    ' so both signs of Ev with Eh are covered.
                    Factors.AddSeismicVer(-1)   'this covers Ev+Eh or Ev-Eh
                    Combos.AddGuyorSelf("D+(Eh-Ev)", True, True, SigmaFac, Factors.Clone, IsGuyed)

                    Factors.Clear()
                    Factors.AddDead(1)
                    Factors.AddSeismic(1)      'this covers Ev+Eh or Ev-Eh
                    Factors.AddSeismicVer(1)   'this covers Ev+Eh or Ev-Eh
                    Factors.AddLive(1)
                    Combos.AddGuyorSelf("D+L+(Eh+Ev)", True, True, SigmaFac, Factors.Clone, IsGuyed)
                Case Else 'ASCE 7 uses Ultimate
                    ' Any basis other than "ASD" counts as ultimate seismic. The combinations come
                    ' from the ASCE 7-05 wind class, which also supplies the seismic set.
                    Combos.Description.Add("  Seismic is Ultimate and so use ASCE 7-05 ASD combos since ASCE 7 seismic is Ultimate")
                    Dim Wind As New ClsWind_ASCE705
                    Wind.StdSeismicCombinations(Combos, True, SigmaFac, IsGuyed)
            End Select
        End If

        'Vortex Shedding Lock-in
        If Codes.Code_Vortex <> "Code_Vortex_Disable" And StackSys.DampCriteria.Vortex_Device <> "Helical Strakes" Then
            ' Vortex combinations are added only when vortex is enabled and the damping device is
            ' not helical strakes. SigmaFac is 1.5 for an ASD vortex basis and 1.0 for any other
            ' basis.
            Combos.Description.Add("")
            Combos.Description.Add("Vortex Combinations:")
            Select Case Codes.CurrentVortex.DescriptionBasis
                Case "ASD"
                    Combos.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.5")
                    SigmaFac = 1.5
                    Factors.Clear()
                    Factors.AddDead(1)
                    Factors.AddVortex(1)
                    Combos.AddGuyorSelf("D+V", True, True, SigmaFac, Factors.Clone, IsGuyed)
                    ' Live load is added on top of the factors already used for D+V, so the second
                    ' combination is D+L+V with no Clear needed. Swapping these two steps would
                    ' put live load into D+V.
                    Factors.AddLive(1)
                    Combos.AddGuyorSelf("D+L+V", True, True, SigmaFac, Factors.Clone, IsGuyed)
                Case Else
                    Combos.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.0")
                    SigmaFac = 1.0
                    Factors.Clear()
                    Factors.AddDead(1)
                    Factors.AddVortex(1)
                    Combos.AddGuyorSelf("D+V", True, True, SigmaFac, Factors.Clone, IsGuyed)
                    Factors.AddLive(1)
                    Combos.AddGuyorSelf("D+L+V", True, True, SigmaFac, Factors.Clone, IsGuyed)
            End Select

        End If

        ' The disclaimer is appended only when the ultimate (ASCE 7-10) wind branch ran.
        If FirstWind Then Combos.AddDisclaimer()

    End Sub

    ''' <summary>
    ''' Works out the H1-1 unity ratio for each riser element under each combination flagged for
    ''' stress. It keeps the worst result per element in ActStress and in WorstRisStresses, and
    ''' builds one detail table per combination plus an optional pressure table. It depends on
    ''' Allowables already being filled by AllowableStresses.
    ''' </summary>
    Public Overrides Function ActualStresses(ByVal TOCLevel As Integer) As OutputResult
        Dim Output As New ClsOutput_Collection
        Dim OutputPress As New ClsOutput_Collection     'Pressure Stress

        '** ActStress Area assumes FEA is for Wind
        Dim ActStress As New ClsActual_AISC360_16_Collection
        ' One blank worst-case slot is made per element. A lift analysis gets one extra slot for
        ' the lift point, matching its extra loop pass below.
        If IsLiftAnal = False Then
            ActStress.CreateBlanks(RisElems.Count)     'Each Riser Element above and below
        Else
            ActStress.CreateBlanks(RisElems.Count + 1) 'Each Riser Element above and below + 1 for the Lift point
        End If

        ' The corroded flag is read once and used for every eccentricity and for the pressure
        ' stress lists.
        Dim Corroded As Boolean = Config.Corroded

        For ComboNum As Integer = 0 To ComboLoads.Count - 1
            Dim Combo As ClsLoadCombo = ComboLoads(ComboNum)
            ' Combinations not flagged for stress are skipped entirely. They add no table, no
            ' worst-case entry and no pressure output.
            If Combo.Stress Then
                Dim StratStress As New ClsActual_AISC360_16_Collection

                ' Example: with 5 primary loads, combination index 2 is load 7, which is FEA load
                ' case "8", because FEA cases start at 1.
                Dim LoadNum As Integer = PrimaryLoads.Count + ComboNum 'Primary Loads are not in the combinations.
                Dim FEALoadCase As String = (LoadNum + 1).ToString     'FEA Loadcase assumed to start with Load Case 1
                Dim TitleFea As String
                Dim TitleFea1 As String
                Dim TitleFea2 As String

                ' A lift runs RisElems.Count + 1 passes. The extra pass reports the bottom of the
                ' last element, for which only a lift holds an entry.
                For I = 0 To If(IsLiftAnal, RisElems.Count, RisElems.Count - 1) 'Each Single stress will center about each RisElem (# - 1 since we go up/down 1 elem)
                    Dim RisElemEl As ClsRisElem
                    Dim El_Top As Double
                    Dim El_Bot As Double
                    Dim EndNum As Integer
                    ' On a normal pass, El_Top is the element's elevation and El_Bot is its
                    ' bottom. Both are shifted by the global reference adjustment.
                    If I <= RisElems.Count - 1 Then 'handles  the places ABOVE/BELOW RisElem centerline
                        RisElemEl = RisElems(I)
                        El_Top = RisElemEl.Elevation + GlobalVars.RefElevs.Elev_Adj   'Convert from FEA to Global Elev
                        El_Bot = RisElems.ElBot(RisElemEl) + GlobalVars.RefElevs.Elev_Adj
                        EndNum = 1
                    Else                            'We need to do the last elevation
                        ' On the extra lift pass, both elevations are the last element's bottom.
                        ' Forces come from end 2 of that element's member.
                        RisElemEl = RisElems(RisElems.Count - 1)
                        El_Bot = RisElems.ElBot(RisElemEl) + GlobalVars.RefElevs.Elev_Adj
                        El_Top = El_Bot
                        EndNum = 2      'We use the bottom of the elem to collect results
                    End If
                    ' The element's member number selects the FEA member whose end forces are
                    ' read.
                    Dim Memb As ClsMemb = FEA.Members.GetMembNum(RisElemEl.MembNum)

                    Dim ActStressI As New ClsActual_AISC360_16
                    With ActStressI
                        ' A lift reads the end chosen above (1, or 2 on the extra pass). A normal
                        ' run always reads end 2 of the member.
                        Dim EndForce As Object = If(IsLiftAnal, FEA.MemberEndForces.GetForces(Memb.Num, EndNum, FEALoadCase), FEA.MemberEndForces.GetForces(Memb.Num, 2, FEALoadCase))
                        ' The reported elevation is El_Top for a lift and El_Bot otherwise, each
                        ' shifted again by the riser elevation adjustment.
                        .ElBot = If(IsLiftAnal, El_Top + RisElems.Elev_Adj, El_Bot + RisElems.Elev_Adj)
                        .LoadNum = Combo.Number
                        ' Shear and moment are vector resultants of the two transverse components.
                        ' For example, Fy = 3,000 and Fz = 4,000 give a shear of 5,000.
                        .Shear = (EndForce.Fy ^ 2 + EndForce.Fz ^ 2) ^ 0.5 'sum Fy, Fz - this picks up weak/strong shear  
                        .Mr = (EndForce.My ^ 2 + EndForce.Mz ^ 2) ^ 0.5   'sum My and Mz to pick up weak and strong bending
                        ' Fx keeps its FEA sign. Positive Pr is treated as tension when Pc is
                        ' chosen below.
                        .Pr = EndForce.Fx

                        'Per AISC 5.5 Combine End Forces with theoretical centerline eccentric moment
                        If InclMomEcc Then
                            ' The eccentricity is the element's centroid offset, taken for the
                            ' corroded or uncorroded section.
                            Dim EccMom As Double = RisElemEl.Dist_Centroid(Corroded)
                            Dim ZMom As Double
                            ZMom = -(.Pr * EccMom)
                            ' Mr comes from a square root, so it is not negative here, and the
                            ' size of Pr × eccentricity is added. Example: Pr = −20,000 with an
                            ' eccentricity of 2 raises Mr by 40,000.
                            If .Mr < 0 Then .Mr -= Math.Abs(ZMom) Else .Mr += Math.Abs(ZMom)
                        End If

                        'Calcs (Eq. H1-1) -  H1.1 Double Symmetric Rectangular Shapes Bending about each Axis Seperately
                        'For Each Axis the Axis that can resist less Axial or Bending Force is the one that controls – For each side of the pipe
                        Dim WindFac As Double = Combo.Load_Factors.Get_Factor("Wind")   'Get Load Factor for the wind load
                        ' The extra lift pass uses the last element's allowables. Every other pass
                        ' uses its own element's entry.
                        Dim LoadCaseAllow As ClsAllow_AISC360_16 = If(I <= RisElems.Count - 1, Allowables(I), Allowables(I - 1))
                        With LoadCaseAllow
                            ' Pc is written onto the shared allowable record. Tension (Pr ≥ 0)
                            ' uses the tensile capacity Pct, and compression uses Pcc. Each new
                            ' combination overwrites the value.
                            If ActStressI.Pr >= 0 Then .Pc = .Pct Else .Pc = .Pcc
                        End With

                        With LoadCaseAllow
                            ' Capacities are copied onto the result record so the tables can show
                            ' them next to the demands.
                            ActStressI.Pc = .Pc
                            ActStressI.Pcc = .Pcc
                            ActStressI.Pct = .Pct
                            ActStressI.Mc = .Mc
                        End With

                        Dim Ratio As Double
                        ' The ratio uses the magnitude of Pr, so compressive (negative) Pr
                        ' selects the branch the same way as tensile Pr.
                        ' Example: Pr = 30 kips, Pc = 100 kips gives 0.3, so H1-1a: 0.3 + 8/9 ×
                        ' 0.45 = 0.70 when Mr/Mc = 0.45.
                        If Math.Abs(ActStressI.Pr) / LoadCaseAllow.Pc >= 0.2 Then
                            Ratio = Math.Abs(ActStressI.Pr) / ActStressI.Pc + 8 / 9 * 'Ratio of required axial strength to available
                           (Math.Abs(ActStressI.Mr) / ActStressI.Mc)  'Ratio of required flexural strength to available flexural strength - Usually this one
                        Else 'When Pr/Pc < 0.2
                            ' H1-1b applies for small axial loads. Example: Pr = 10 kips and Pc =
                            ' 100 kips give 10/200 = 0.05, which is then added in full to Mr/Mc.
                            Ratio = Math.Abs(ActStressI.Pr) / (2 * ActStressI.Pc) + Math.Abs(ActStressI.Mr) / ActStressI.Mc
                        End If

                        ' UR is what Find_Worst_Act_Stress and the worst-case summary rank on,
                        ' through WorstRatio.
                        ActStressI.UR = Ratio
                        'Check for worst cases.
                        Dim OldWorst As Object = If(I <= RisElems.Count - 1, ActStress(I).Clone, ActStress(I - 1).Clone)
                        ActStress.SetItem(Find_Worst_Act_Stress(OldWorst, ActStressI.Clone), I)

                        'Add to the array
                        StratStress.Add(ActStressI.Clone)
                    End With
                    'WorstRisStress
                    Dim WorstRisStress As New ClsWorstRisStress
                    With WorstRisStress
                        ' Builds the per-element worst-case candidate from the global elevations,
                        ' the FEA load case and the ratio. The element's CheckWorst then compares
                        ' it with what is already stored.
                        .ElTop.Feet.Value = El_Top
                        .ElBot.Feet.Value = El_Bot
                        .LoadNum.All.Value = FEALoadCase
                        .LoadCase = Combo.Desc_Long
                        .ControllingCase = "Flexural & Bending"
                        .Ratio.Places3.Value = ActStressI.UR
                    End With
                    ' WorstRisStresses holds one entry per element, so the extra pass at I =
                    ' RisElems.Count goes to the last element's entry.
                    WorstRisStresses(Math.Min(I, RisElems.Count - 1)).CheckWorst(WorstRisStress)
                Next

                ' Lift runs and normal runs differ only in their table titles. A lift title also
                ' carries the riser angle.
                If IsLiftAnal = True Then
                    TitleFea = $"{RiserName}Lifting Stress, Ld # {FEALoadCase}, Angle = {Config.RiserAngle} Deg"
                    TitleFea1 = $"{RiserName}Lifting Stresses per AISC 360-16, Load # {FEALoadCase}, Lift Angle = {Config.RiserAngle} Deg"
                Else
                    TitleFea = $"{RiserName}Compressive Stress, Load # {FEALoadCase}"
                    TitleFea1 = $"{RiserName}Compressive Stresses per AISC 360-16, Load # {FEALoadCase}"
                End If
                ' The second title line names the combination, its configuration and its factor of
                ' safety to four places.
                TitleFea2 = $"Load Combination #{FEALoadCase} {Combo.Desc_Long} ({Combo.Config.Description(False, False, StackSys.IsGap)}), FS = {Combo.SF.Places4}"

                ' The detail table for this combination goes one TOC level below the summary and
                ' has no load-case column.
                Output.Add(Actual_Stress_Table(TOCLevel + 1, TitleFea, TitleFea1, TitleFea2, StratStress, IsLiftAnal, False))

                ' A pressure stress table is produced only when the combination has a nonzero
                ' pressure factor and the FEA model includes pressure. It uses axial and bending
                ' stresses derived from this combination's results.
                Dim PressFac As Double = Combo.Load_Factors.Get_Factor("Pressure")   'Get Load Factor for the pressure load
                If PressFac.IsNotZero And FEA.IsPressure Then
                    Dim fa As List(Of Double) = StratStress.List_fa(RisElems, Corroded)
                    Dim fb As List(Of Double) = StratStress.List_fb(RisElems, Corroded)
                    OutputPress.Add(Riser.Pressures.PressureStress(TOCLevel + 1, RiserType, FEA, Combo, fa, fb, WorstRisStresses))
                End If
            End If
        Next

        ' A lift returns only the detail tables. Otherwise the worst-case summary comes first,
        ' then the details, then the pressure tables.
        Dim TableSummary As New ClsOutput_Collection 'Need a summary to put AFTER the detailed results 
        If IsLiftAnal = True Then
            TableSummary.Add(Output)
        Else
            Dim Action As String = $"{RiserName}Compressive Stress Summary"
            Dim Title1 As String = $"{RiserName}Compressive Stesses per AISC 360-16, Worst Case"
            Dim Title2 As String = "Highest Unity ratios for each member and the load case that produces it."
            ' The summary table shows the worst entry per element. It includes the load-case
            ' column, taken from the LoadNum stored on each record.
            TableSummary.Add(Actual_Stress_Table(TOCLevel, Action, Title1, Title2, ActStress, IsLiftAnal, True))
            TableSummary.Add(Output)
            TableSummary.Add(OutputPress)
        End If

        ' The tables go back together with the overall result of the worst-case collection.
        Return New OutputResult(TableSummary, ActStress.Result)


    End Function

    ''' <summary>
    ''' Turns a set of result records into one report table. Lift runs get an "Elev" column and no
    ''' Result column. ShowLoadcase adds the load-case column used by the worst-case summary.
    ''' </summary>
    Private Function Actual_Stress_Table(ByVal _TOCLevel As Integer, ByVal TOC_Entry As String, ByVal Title_Line1 As String, ByVal Title_Line2 As String,
                                         ByVal ActStress As ClsActual_AISC360_16_Collection, ByVal LiftAnal As Boolean, ByVal ShowLoadcase As Boolean) As ClsOutput_Collection

        Dim ElBot As New List(Of Double)
        Dim Shear As New List(Of Double)
        Dim Mr As New List(Of Double)
        Dim Pr As New List(Of Double)
        Dim Pc As New List(Of Double)
        Dim Mc As New List(Of Double)
        Dim UR As New List(Of Double)
        Dim PcCom As New List(Of Double)
        Dim PcTen As New List(Of Double)
        Dim Result As New List(Of String)
        Dim LoadNum As New List(Of Integer)

        For I = 0 To ActStress.Count - 1
            With ActStress(I)
                ElBot.Add(.ElBot)
                ' Forces are divided by 1000 and moments by 12000, so the values fit the kip and
                ' kip-ft column units. The moments are therefore held per inch.
                Shear.Add(.Shear / 1000)
                Mr.Add(.Mr / 12000)
                Pr.Add(.Pr / 1000)
                PcCom.Add(.Pcc / 1000)
                PcTen.Add(.Pct / 1000)
                Pc.Add(.Pc / 1000)
                Mc.Add(.Mc / 12000)
                UR.Add(.UR)
                Result.Add(.Result)
                LoadNum.Add(.LoadNum)
            End With
        Next

        ' The table is built under the given TOC level and its two title lines.
        Dim Table As New Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        If LiftAnal Then
            With Table.Cols
                .AddDouble("Elev", "", Unit.Elevation.Places3, ElBot)
            End With
        Else
            Table.Cols.AddDouble("Bot", "Elev", Unit.Elevation.Places3, ElBot)
        End If

        With Table.Cols
            .AddDouble("Shear", "", Unit.Force.Kip_KN, Shear)
            .AddDouble("Mr", "", Unit.Moment.Kft_KNm, Mr)
            .AddDouble("Pr", "", Unit.Force.Kip_KN, Pr)
            .AddDouble("Pcc", "", Unit.Force.Kip_KN, PcCom)
            .AddDouble("Pct", "", Unit.Force.Kip_KN, PcTen)
            .AddDouble("Pc", "", Unit.Force.Kip_KN, Pc)
            .AddDouble("Mc", "", Unit.Moment.Kft_KNm, Mc)
            .AddDouble("Unity", "Ratio", Unit.Unity.Places3, UR)

            ' Only the summary passes ShowLoadcase = True. Detail tables leave the column out
            ' because each covers a single combination.
            If ShowLoadcase = True Then .AddInteger(LoadNum, "Load", "Case")
            If LiftAnal = False Then
                .AddStrings(Result, "Result")
            End If
        End With

        ' These notes explain the columns and restate the two interaction formulas used by
        ' ActualStresses.
        Table.Notes.AddLine({"Mr    = Required Flexural Strength      Mc  = Design Capacity Flexural Strength"})
        Table.Notes.AddLine({"Pr    = Required Axial Strength         Pcc = Design Capacity Compressive Strength"})
        Table.Notes.AddLine({"Pc    = Design Axial Strength           Pct = Design Capacity Tensile Strength"})
        Table.Notes.AddLine({"Unity Ratio:"})
        Table.Notes.AddLine({"     If Pr/Pc >= 0.2:   Pr / Pc  + (8/9)*(Mr / Mc)  {H1-1a}"})
        Table.Notes.AddLine({"     if Pr/Pc < 0.2:    Pr / (2*Pc) + (Mr / Mc)     {H1-1b}"})

        Return Table.Output

    End Function

    ''' <summary>
    ''' A standalone lift check that takes its FEA model, loads and worst-case collection as
    ''' arguments instead of using class state. It still reads Allowables, so AllowableStresses must
    ''' have run for the same elements. Each flagged combination adds a lift table built with
    ''' Actual_Stress_Lift_Table.
    ''' </summary>
    Public Function Actual_Stress_Lift(ByVal FEA As ClsRisFEA, ByVal PrimaryLoads As ClsLoadPrimary_Collection,
                                        ByVal ComboLoads As ClsLoadCombo_Collection,
                                       ByVal WindPress As List(Of Double), ByVal UnitsGlobal As String,
                                       ByRef WorstRisStresses As ClsWorstRisStress_Collection) As ClsOutput_Collection
        'Get ActStress for each RisElem
        Dim Output As New ClsOutput_Collection

        '** ActStress Area assumes FEA is for Wind
        Dim ActStress As New ClsActual_AISC360_16_Collection
        ' There is one slot per element plus one for the lift point, to match the loop below,
        ' which runs to RisElems.Count inclusive.
        ActStress.CreateBlanks(FEA.RisElems.Count + 1) 'Each Riser Element above and below + 1 for the Lift point

        For ComboNum As Integer = 0 To ComboLoads.Count - 1
            Dim Combo As ClsLoadCombo = ComboLoads(ComboNum)
            If Combo.Stress Then        'don't stress small cases
                Dim StratStress As New ClsActual_AISC360_16_Collection

                ' Example: with 5 primary loads, combination index 2 is read from FEA load case
                ' "8".
                Dim LoadNum As Integer = PrimaryLoads.Count + ComboNum 'Primary Loads are not in the combinations.
                Dim FEALoadCase As String = (LoadNum + 1).ToString     'FEA Loadcase assumed to start with Load Case 1

                For I = 0 To FEA.RisElems.Count 'Each Single stress will center about each RisElem (# - 1 since we go up/down 1 elem)
                    Dim ActStressI As New ClsActual_AISC360_16
                    Dim RisElemEl As ClsRisElem
                    Dim El_Top As Double
                    Dim El_Bot As Double
                    Dim EndNum As Integer

                    If I <= FEA.RisElems.Count - 1 Then 'handles  the places ABOVE/BELOW RisElem centerline
                        RisElemEl = FEA.RisElems(I)
                        El_Top = RisElemEl.Elevation + GlobalVars.RefElevs.Elev_Adj   'Convert from FEA to Global Elev
                        El_Bot = FEA.RisElems.ElBot(RisElemEl) + GlobalVars.RefElevs.Elev_Adj
                        EndNum = 1
                    Else                            'We need to do the last elevation
                        ' The extra pass uses the last element's bottom for both elevations and
                        ' reads end 2 of the member.
                        RisElemEl = FEA.RisElems(I - 1)
                        El_Bot = FEA.RisElems.ElBot(RisElemEl) + GlobalVars.RefElevs.Elev_Adj
                        El_Top = El_Bot
                        EndNum = 2      'We use the bottom of the elem to collect results
                    End If

                    Dim FeaMemberI As ClsMemb = FEA.Members(I)
                    Dim EndForce As ClsMembEndForce = FEA.MemberEndForces.GetForces(FeaMemberI.Num, EndNum, FEALoadCase)
                    With ActStressI
                        .ElBot = El_Top + FEA.RisElems.Elev_Adj
                        .LoadNum = ComboNum
                        .Shear = (EndForce.Fy ^ 2 + EndForce.Fz ^ 2) ^ 0.5 'sum Fy, Fz - this picks up weak/strong shear  
                        .Mr = (EndForce.My ^ 2 + EndForce.Mz ^ 2) ^ 0.5   'sum My and Mz to pick up weak and strong bending
                        ' The sign of Fx is reversed here, unlike in ActualStresses. Which of Pct
                        ' or Pcc is chosen below follows this reversed sign.
                        .Pr = -EndForce.Fx

                        ' The extra pass reuses the last element's allowables. Pc on that record
                        ' is overwritten for every pass and combination.
                        Dim LoadCaseAllow As Object = If(I <= FEA.RisElems.Count - 1, Allowables(I), Allowables(I - 1))

                        If ActStressI.Pr >= 0 Then LoadCaseAllow.Pc = LoadCaseAllow.Pct Else LoadCaseAllow.Pc = LoadCaseAllow.Pcc

                        .Pc = LoadCaseAllow.Pc
                        .Pcc = LoadCaseAllow.Pcc
                        .Pct = LoadCaseAllow.Pct
                        .Mc = LoadCaseAllow.Mc

                        'Calcs (Eq. H1-1) -  H1.1 Double Symmetric Rectangular Shapes Bending about each Axis Seperately
                        'For Each Axis the Axis that can resist less Axial or Bending Force is the one that controls – For ECH side of the pipe
                        If Math.Abs(.Pr) / LoadCaseAllow.Pc >= 0.2 Then
                            ' This is the same H1-1a and H1-1b interaction as in ActualStresses,
                            ' but it divides by the allowables record directly.
                            .UR = Math.Abs(.Pr) / LoadCaseAllow.Pc + 8 / 9 * 'Ratio of required axial strength to available
                               (Math.Abs(.Mr) / LoadCaseAllow.Mc)           'Ratio of required flexural strength to available flexural strength - Usually this one
                        Else 'When Pr/Pc < 0.2
                            .UR = Math.Abs(.Pr) / (2 * LoadCaseAllow.Pc) + Math.Abs(.Mr) / LoadCaseAllow.Mc
                        End If
                    End With
                    ' The worst ratio is read through the record's controlling case.
                    ' ControllingCase is labeled below only when that ratio equals UR.
                    Dim WorstUR As Double = ActStressI.WorstRatio(ActStressI.Controlling_Case)
                    'Check for worst cases.
                    Dim OldWorst As ClsActual_AISC360_16 = ActStress(I)
                    ' The stored record is replaced only by a strictly higher ratio. The new
                    ' record is stored without cloning, the same instance that is also added to
                    ' StratStress.
                    ActStress.SetItem(Find_Worst_Act_Stress(OldWorst, ActStressI), I)
                    'Add to the array
                    StratStress.Add(ActStressI)

                    'WorstRisStress
                    Dim WorstRisStress As New ClsWorstRisStress
                    With WorstRisStress
                        .ElTop.Feet.Value = El_Top
                        .ElBot.Feet.Value = El_Bot
                        .LoadNum.All.Value = FEALoadCase
                        .LoadCase = "Lift Angle = " & FEA.Config.RiserAngle.ToString & " Deg"
                        Select Case WorstUR
                            Case ActStressI.UR
                                .ControllingCase = "Flexural & Axial"
                        End Select
                        .Ratio.Places3.Value = WorstUR
                    End With

                    ' Each pass, including the extra one, goes to WorstRisStresses(I), so the
                    ' extra pass needs an entry at index RisElems.Count.
                    WorstRisStresses(I).CheckWorst(WorstRisStress)

                Next

                ' Lift tables are always placed at TOC level 0, and their second title line gives
                ' the configuration without the gap option.
                Dim TOCLevel As Integer = 0
                Dim TOC_Entry As String = $"Stack Lifting Stress, Ld # {FEALoadCase}, Angle = {FEA.Config.RiserAngle} Deg"
                Dim Title_Line1 As String = $"Stack Lifting Stresses per AISC 360-16, Load # {FEALoadCase}, Lift Angle = {FEA.Config.RiserAngle} Deg"
                Dim Title_Line2 As String = $"Load Combination #{FEALoadCase} {Combo.Desc_Long} ({Combo.Config.Description(False, False, False)}), FS = {Combo.SF.Places4}"
                Output.Add(Actual_Stress_Lift_Table(TOCLevel, TOC_Entry, Title_Line1, Title_Line2, StratStress))
            End If

        Next

        Return Output
    End Function

    ''' <summary>
    ''' Builds the lift table. It shows demands together with the axial and bending stresses derived
    ''' from each row's section, and with the allowable stresses stored by AllowableStresses.
    ''' </summary>
    Private Function Actual_Stress_Lift_Table(ByVal _TOCLevel As Integer, ByVal TOC_Entry As String, ByVal Title_Line1 As String, ByVal Title_Line2 As String,
                                         ByVal ActStress As ClsActual_AISC360_16_Collection) As ClsOutput_Collection

        Dim ElBot As New List(Of Double)
        Dim Moment As New List(Of Double)
        Dim Shear As New List(Of Double)
        Dim Vert As New List(Of Double)
        Dim fa As New List(Of Double)
        Dim fb As New List(Of Double)
        Dim Sbl As New List(Of Double)
        Dim Scl As New List(Of Double)
        Dim UR As New List(Of Double)
        Dim Result As New List(Of String)
        For I = 0 To ActStress.Count - 1
            ' Row I is riser element I; the extra last row, at the bottom of the last element,
            ' takes that element's section and allowables, as Actual_Stress_Lift does.
            Dim RisElemI As ClsRisElem = RisElems(Math.Min(I, RisElems.Count - 1))
            Dim AllowI As ClsAllow_AISC360_16 = Allowables(Math.Min(I, Allowables.Count - 1))
            With ActStress(I)
                ElBot.Add(.ElBot)
                Shear.Add(.Shear / 1000)
                Moment.Add(.Mr / 12000)
                Vert.Add(.Pr / 1000)
                ' fa = Pr / area and fb = Mr / section modulus, each divided by 1000 for the ksi
                ' column. Example: Pr = 50,000 on 100 in² gives 0.5.
                fa.Add(.Pr / RisElemI.Area(IsCorroded) / 1000)
                fb.Add(.Mr / RisElemI.SecMod(IsCorroded) / 1000)
                ' The allowable stresses are Fa_allow = Pcc/Ae and Fb_allow = Mc/S, both set in
                ' AllowableStresses.
                Scl.Add(AllowI.Fa_allow / 1000)
                Sbl.Add(AllowI.Fb_allow / 1000)
                UR.Add(.UR)
                Result.Add(.Result)
            End With
        Next
        ' The column order is fixed: elevation, moment, shear, vertical force, the two actual
        ' stresses, the two allowable stresses, the unity ratio, then the result.
        Dim Table As New Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        Table.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, ElBot)
        Table.Cols.AddDouble("Moment", "", Unit.Moment.Kft_KNm, Moment)
        Table.Cols.AddDouble("Shear", "", Unit.Force.Kip_KN, Shear)
        Table.Cols.AddDouble("Vert", "", Unit.Force.Kip_KN, Vert)
        Table.Cols.AddDouble("fa", "", Unit.Stress.Ksi_Mpa.Places2, fa)
        Table.Cols.AddDouble("fb", "", Unit.Stress.Ksi_Mpa.Places2, fb)
        Table.Cols.AddDouble("Scl", "", Unit.Stress.Ksi_Mpa.Places2, Scl)
        Table.Cols.AddDouble("Sbl", "", Unit.Stress.Ksi_Mpa.Places2, Sbl)
        Table.Cols.AddDouble("Unity", "Ratio", Unit.Unity.Places3, UR)
        Table.Cols.AddStrings(Result, "Result")

        Table.Notes.AddLine({"fa    = Axial Comp Stress           fb    = Bending Stress      "})
        Table.Notes.AddLine({"Scc   = Scl  = Allow Comp Stress    Sbl   = Allow Bend Comp Stress"})
        Table.Notes.AddLine({"Case1*= fa/Scl                      Case4 = (fa+fb)/Sbl + (fc/Scc)^2"})
        Table.Notes.AddLine({"*If Section Is governed by AISC, Then Case1 = fa / Scl + fb / Sbl"})
        Table.Notes.AddLine({"Case value are a maximum Of unity, Case 2 Not checked since Case 4 always higher."})

        Return Table.Output

    End Function

    ''' <summary>
    ''' Compares the two records by WorstRatio. A tie keeps the old record. The reference argument
    ''' is reassigned to a clone of the new record when that one is worse, and the kept record is
    ''' returned.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_AISC360_16, ByVal NewActStress As ClsActual_AISC360_16) As ClsActual_AISC360_16

        Dim StressOld As Double = OldActStress.WorstRatio
        Dim StressNew As Double = NewActStress.WorstRatio

        If StressNew > StressOld Then OldActStress = NewActStress.Clone 'If the new stress is worse then replace the old stress

        Return OldActStress

    End Function

    ''' <summary>
    ''' Clears Allowables and rebuilds it with one record per riser element, in element order,
    ''' holding the AISC 360-16 axial and flexural capacities. ActualStresses and the lift methods
    ''' read these records by index. The method returns a flexural table and then an axial table.
    ''' </summary>
    Public Overrides Function AllowableStresses(ByVal TOCLevel As Integer) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim Tbl As Reports.Add.ClsTableData
        Dim AllowComp As String = ""
        Dim AllowTen As String = ""
        Dim AllowBend As String = ""

        Allowables.Clear()

        Dim Eqn_Comp As New List(Of String)
        Dim Class_Local As New List(Of String)
        Dim Elev As New List(Of Double)
        Dim Dt As New List(Of Double)
        Dim E4_Fy11 As New List(Of Double)
        Dim E4_Fy45 As New List(Of Double)
        Dim F8_Fy07 As New List(Of Double)
        Dim F8_Fy31 As New List(Of Double)
        Dim Ae As New List(Of Double)
        Dim Ag As New List(Of Double)
        Dim Lc As New List(Of Double)
        Dim LcoverR As New List(Of Double)
        Dim Fcr As New List(Of Double)
        Dim Fe As New List(Of Double)
        Dim Pnc As New List(Of Double)
        Dim Pnt As New List(Of Double)
        Dim Pcc As New List(Of Double)
        Dim Pct As New List(Of Double)
        Dim Mn_Yield As New List(Of Double)
        Dim Mn_Local As New List(Of Double)
        Dim MnTemp As New List(Of Double)
        Dim McTemp As New List(Of Double)
        Dim McMax As New List(Of Double)
        Dim AllowPressure As New List(Of Double)

        For I = 0 To RisElems.Count - 1
            Dim RisElemI As ClsRisElem = RisElems(I)
            ' Thickness follows the corroded flag. Yield stress and modulus follow the hot flag.
            Dim thk As Double = RisElemI.Thick(IsCorroded)
            Dim Dia As Double = RisElemI.OD
            Dim fy As Double = RisElemI.Fy(IsHot)
            Dim E As Double = RisElemI.E(IsHot)
            Dim AllowCompInfo As New ClsAllow_AISC360_16

            With AllowCompInfo 'H2.1 DOUBLE SYMMETRIC RECTANGULAR CLOSED SHAPES
                ' Diameter is multiplied by 12 and thickness is not, so the ratio mixes feet of
                ' diameter with inches of wall. Example: a 4 ft diameter and 0.5 in wall give D/t
                ' = 96.
                .Dt = Dia * 12 / thk 'Ratio of Diameter to UniformthickNess
                ' Example: E = 29,000,000 and fy = 36,000 give E/fy ≈ 805.6, so the limits are
                ' about 88.6 (0.11) and 362.5 (0.45).
                .EFy11 = 0.11 * E / fy 'Limiting Slenderness Ratio for EFy = 0.11
                .EFy45 = 0.45 * E / fy 'Limiting Slenderness Ratio for EFy = 0.45

                .Ag = RisElemI.Area(IsCorroded)
                'Compute Ae
                If .Dt <= .EFy11 Then
                    ' At or below the 0.11 limit, the whole gross area is effective.
                    .Ae = .Ag
                    .Eqn_Comp = "E7-6"
                ElseIf .Dt > .EFy11 And .Dt < .EFy45 Then
                    ' Above the 0.11 limit, area is reduced. Example: with the values above and
                    ' D/t = 96, 0.038 × 805.6 / 96 + 2/3 ≈ 0.986, so Ae ≈ 0.986 Ag.
                    .Ae = (0.038 * E / ((fy * Dia * 12 / thk)) + 2 / 3) * .Ag 'Update AISC360-16
                    .Eqn_Comp = "E7-7"
                Else
                    .Ae = (0.038 * E / ((fy * Dia * 12 / thk)) + 2 / 3) * .Ag 'Update AISC360-16
                    ' Past the 0.45 limit, the same reduction is applied, and the equation label
                    ' gets an asterisk to mark the case.
                    .Eqn_Comp = "E7-7*" 'update*
                End If

                'Compute Lc
                Dim DiaMax As Double = RisElemI.Dia
                ' SupElev becomes the highest elevation among elements of the same diameter
                ' (within 0.01). MinelemElev becomes the lowest elevation among elements at least
                ' 1.5 times as wide.
                Dim SupElev As Double = 0
                Dim MinelemElev As Double = 9.0E+99

                For Each RisElemIt As ClsRisElem In RisElems
                    If ValretroFunctions.IsMatch(RisElemIt.Dia, DiaMax, 0.01) And RisElemIt.Elevation > SupElev Then
                        SupElev = RisElemIt.Elevation
                    End If
                    If RisElemIt.Dia >= 1.5 * DiaMax And RisElemIt.Elevation < MinelemElev Then
                        MinelemElev = RisElemIt.Elevation
                    End If
                Next

                ' If no element is that wide, the sentinel stays and the base elevation is taken
                ' as 0.
                If ValretroFunctions.IsMatch(MinelemElev, 9.0E+99, 0.01) Then
                    MinelemElev = 0
                End If

                ' The height is doubled, and Lc is the smaller of the element's Leff and that
                ' value. Example: same-diameter elements up to 100 ft with nothing wider below
                ' give min(Leff, 200) ft.
                Dim RiserHeight As Double = (SupElev - MinelemElev) * 2
                Dim LcRes As Double = Math.Min(RisElemI.Leff, RiserHeight)
                ' Lc is converted from feet to inches. The Lc table column divides by 12 again to
                ' show feet.
                .Lc = LcRes * 12

                'Compute L/r
                Dim RadGye As Double = RisElemI.RadOfGyration(IsCorroded)
                .Lcor = .Lc / RadGye

                ' Euler elastic buckling stress: π²E / (Lc/r)².
                .Fe = Math.PI ^ 2 * E / (.Lc / RadGye) ^ 2 'Elastic Bucking Stress when compared with Fy 

                ' The slenderness limit is 4.71√(E/fy), which is about 133.7 when E/fy ≈ 805.6. At
                ' or below it the inelastic formula 0.658^(fy/Fe)·fy is used, and above it
                ' 0.877·Fe.
                If .Lcor <= 4.71 * (E / fy) ^ 0.5 Then
                    .Fcr = 0.658 ^ (fy / .Fe) * fy
                Else
                    .Fcr = 0.877 * .Fe
                End If
                .Pnc = .Fcr * .Ae

                ' ASD divides nominal strength by 1.67 and LRFD multiplies it by 0.9. The note
                ' text is rewritten each pass, so the table shows the text from the last element.
                If ASD = True Then
                    .Pcc = .Pnc / 1.67
                    AllowComp = "Pcc = Design Capacity Compressive Strength: Pnc / 1.67 {E1}"
                Else
                    .Pcc = .Pnc * 0.9
                    AllowComp = "Pcc = Design Capacity Compressive Strength: Pnc * 0.9 {E1}"
                End If

                ' Nominal tensile strength is yield over the gross area, reduced the same ASD or
                ' LRFD way as compression.
                .Pnt = fy * .Ag
                If ASD = True Then
                    .Pct = .Pnt / 1.67
                    AllowTen = "Pct = Design Capacity Tensile Strength: Pnt / 1.67 {E1}"
                Else
                    .Pct = .Pnt * 0.9
                    AllowTen = "Pct = Design Capacity Tensile Strength: Pnt * 0.9 {E1}"
                End If
                ' The allowable axial stress is the compressive capacity spread over the effective
                ' area. The lift table uses it.
                .Fa_allow = .Pcc / .Ae

                'Compute Mn
                'Compute Limiting D/t
                .EFy07 = 0.07 * E / fy 'EF8.2
                .EFy31 = 0.31 * E / fy 'EF8.2
                ' Plastic moment: yield stress times the plastic modulus.
                .Mn_Yield = fy * RisElemI.Zplastic(IsCorroded)

                ' The local-buckling class comes from D/t against 0.07 E/fy and 0.31 E/fy.
                ' Example: 96 lies between about 56.4 and 249.7, so the section is NONCOMPACT.
                If .Dt <= .EFy07 Then
                    'Compact Member
                    .Classification = "COMPACT"
                    .Mn_Local = .Mn_Yield
                ElseIf .Dt > .EFy07 And .Dt <= .EFy31 Then
                    .Classification = "NONCOMPACT"
                    ' For a noncompact section, Mn = (0.021E/(D/t) + fy) × S.
                    .Mn_Local = (0.021 * E / .Dt + fy) * RisElemI.SecMod(IsCorroded) 'F8.2
                Else
                    .Classification = "SLENDER"
                    ' For a slender section, the buckling stress 0.33E/(D/t) acts on the elastic
                    ' section modulus.
                    .Fcrb = 0.33 * E / .Dt
                    .Mn_Local = .Fcrb * RisElemI.SecMod(IsCorroded)
                End If

                ' The nominal moment is the lower of yielding and local buckling.
                .Mn = If(.Mn_Yield < .Mn_Local, .Mn_Yield, .Mn_Local)

                If ASD = False Then
                    .Mc = .Mn * 0.9
                    AllowBend = "M = Design Capacity Flexural Strength: 0.9*Mn {F1}"
                Else
                    .Mc = .Mn / 1.67
                    AllowBend = "M = Design Capacity Flexural Strength: Mn/1.67 {F1}"
                End If

                ' The allowable bending stress is Mc over the elastic section modulus. The lift
                ' table uses it.
                .Fb_allow = .Mc / RisElemI.SecMod(IsCorroded)

                ' The table lists are filled in the same element order as Allowables. Moments are
                ' divided by 12000 and forces and stresses by 1000 to fit the kip-ft, kip and ksi
                ' columns.
                Elev.Add(RisElemI.Elevation + RisElems.Elev_Adj)
                Dt.Add(.Dt)
                F8_Fy07.Add(.EFy07)
                E4_Fy11.Add(.EFy11)
                F8_Fy31.Add(.EFy31)
                E4_Fy45.Add(.EFy45)
                Ae.Add(.Ae)
                Ag.Add(.Ag)
                Eqn_Comp.Add(.Eqn_Comp)
                Lc.Add(.Lc / 12)
                LcoverR.Add(.Lcor)
                Fcr.Add(.Fcr / 1000)
                Fe.Add(.Fe / 1000)
                Pnc.Add(.Pnc / 1000)
                Pcc.Add(.Pcc / 1000)
                MnTemp.Add(.Fa_allow / 1000)
                Mn_Yield.Add(.Mn_Yield / 12000)
                Class_Local.Add(.Classification)
                Mn_Local.Add(.Mn_Local / 12000)
                McTemp.Add(.Mn / 12000)
                McMax.Add(.Mc / 12000)
                AllowPressure.Add(.Fb_allow / 1000)
                Pnt.Add(.Pnt / 1000)
                Pct.Add(.Pct / 1000)

            End With
            ' The record is appended at index I, which is the index that ActualStresses uses to
            ' look up this element.
            Allowables.Add(AllowCompInfo)
        Next I

        ' The flexural table shows slenderness, classification and moment capacities per element.
        ' Its bending note comes from the last element processed.
        Tbl = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Allowable Flexural Stress Summary", $"{RiserName}Allowable Flexural Stress Summary for Stack per AISC 360-16", "FS = 1 for this summary, but each Load Combination uses the FS entered by user", False, True, True)
        With Tbl.Cols
            .AddDouble("Bot", "Elev", Unit.Elevation.Places3, Elev)
            .AddDouble("Lc", "", Unit.Length.Ft_m_1place, Lc)
            .AddDouble("Lc/r", "", Unit.None.Places2, LcoverR)
            .AddDouble("D/t", "", Unit.None.Places2, Dt)
            .AddDouble("0.07*", "E/Fy", Unit.None.Places2, F8_Fy07)
            .AddDouble("0.31*", "E/Fy", Unit.None.Places2, F8_Fy31)
            .AddStrings(Class_Local, "Class-", "ification")
            .AddDouble("Mn", "Yield", Unit.Moment.Kft_KNm, Mn_Yield)
            .AddDouble("Mn", "Local", Unit.Moment.Kft_KNm, Mn_Local)
            .AddDouble("Mn", "", Unit.Moment.Kft_KNm, McTemp)
            .AddDouble("Mc", "", Unit.Moment.Kft_KNm, McMax)
            Tbl.Notes.AddLine({"Lc = Effective length of Stack            r  = Radius of Gyration of Stack"})
            Tbl.Notes.AddLine({"Fy = Yield Stress of Stack                E  = Modulus of Elasticity of Stack"})
            Tbl.Notes.AddLine({"Classification Per Table B4.1B: Compact<=0.07*E/Fy<NonCompact<=0.31*E/Fy<Slender"})
            Tbl.Notes.AddLine({"Mn_Local = Nominal Flexural Strength Local Buckling {F8.2}"})
            Tbl.Notes.AddLine({"Mn_Yield = Nominal Flexural Strength for Yielding {F8-1}"})
            Tbl.Notes.AddLine({AllowBend})

        End With
        Output.Add(Tbl.Output())
        Tbl = Nothing


        ' The axial table shows effective area, buckling stresses and both axial capacities per
        ' element, with the compression and tension notes from the last element.
        Tbl = New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Allowable Axial Stress Summary", $"{RiserName}Allowable Axial Stress Summary for Stack per AISC 360-16", "FS = 1 for this summary, but each Load Combination uses the FS entered by user", False, True, True)
        With Tbl.Cols
            .AddDouble("Bot", "Elev", Unit.Elevation.Places3, Elev)
            .AddDouble("D/t", "", Unit.None.Places2, Dt) 'Update AISC360-16
            .AddDouble("0.11*", "E/Fy", Unit.None.Places2, E4_Fy11)
            .AddDouble("0.45*", "E/Fy", Unit.None.Places2, E4_Fy45)

            .AddDouble("Ag", "", Unit.Area.In_Cm, Ag)
            .AddDouble("Ae", "", Unit.Area.In_Cm, Ae)
            .AddDouble("Fe", "", Unit.Stress.Ksi_Mpa.Places2, Fe)
            .AddDouble("Fcr", "", Unit.Stress.Ksi_Mpa.Places2, Fcr)
            .AddDouble("Pnc", "", Unit.Force.Kip_KN, Pnc)
            .AddDouble("Pcc", "", Unit.Force.Kip_KN, Pcc)
            .AddDouble("Pnt", "", Unit.Force.Kip_KN, Pnt)
            .AddDouble("Pct", "", Unit.Force.Kip_KN, Pct)

            Tbl.Notes.AddLine({"Ae  = Effective area per Sec E2            Eqn = Equation used to calculate 'Ae'"})
            Tbl.Notes.AddLine({"Fe  = Elastic Building Stress {E3-4}       Fcr = Critical Stress per E3"})
            Tbl.Notes.AddLine({"Pnc = Nominal Compressive Stress: Fcr * Ae {E3-1}"})
            Tbl.Notes.AddLine({AllowComp})
            Tbl.Notes.AddLine({"Pnt = Nominal Tensile Stress: Fy * Ag {D2-1}"})
            Tbl.Notes.AddLine({AllowTen})

        End With
        Output.Add(Tbl.Output())
        Tbl = Nothing
        ' The flexural table comes first in the output and the axial table second.
        Return Output
    End Function

End Class
