' Checks a steel stack against ASME STS-1-2016 and builds the report tables for each check.
' Allowable stresses come first: AllowableStresses fills the hot and cold allowable collections,
' one entry per riser element. ActualStresses then reads those same collections by element index
' for every stress load combination, so it must run after AllowableStresses for the same RisElems.
' StdLoadCombinations builds the ASD wind and seismic combinations that those checks later
' iterate. MinimumThicknessAndStiffeners and StiffeningRingStatic are independent table checks.
' The two disable flags, persisted through FileIO, switch off the Table 4.4.7-1 minimums and the 6
' in flange bolt-spacing limit.
Imports Ookii.Dialogs.Wpf
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.PublicUnits

<Serializable>
Public Class ClsStress_STS16
    Inherits StressBase
    Implements IStressStandard
    ''' <summary>
    ''' Tooltip text for the bolt-spacing disable entry, built once in the constructor and handed to
    ''' the Units.Boolean.
    ''' </summary>
    Private TT_Space As String
    ''' <summary>
    ''' Tooltip text for the Table 4.4.7-1 disable entry, built in the constructor.
    ''' </summary>
    Private TT As String
    ''' <summary>
    ''' Allowables for the hot configuration, one ClsAllow_STS per riser element in RisElems order;
    ''' filled by AllowableStresses and read by ActualStresses through the Allowables indexer.
    ''' </summary>
    Private Property AllowablesHot As New ClsAllow_STS_Collection
    ''' <summary>
    ''' Allowables for the cold configuration, used for lift analysis and for the second pass on
    ''' guyed stacks; same element order as AllowablesHot.
    ''' </summary>
    Private Property AllowablesCold As New ClsAllow_STS_Collection

#Region "  DISABLE CHECKS"


    ''' <summary>
    ''' Boolean that determines if the flange is disabled for the max bolt spacing (6"[152 mm]) specified in STS 4.6.2(b)
    ''' </summary>
    Public Overrides Property DisableFlangeMaxBoltSpacing As Units.Boolean

    ''' <summary>
    ''' Boolean that determines if STS Min Stiffeners and Shell thickness are disabled per STS 4.4.7-1
    ''' </summary>
    Public Overrides Property Disable_STS_Mins As Units.Boolean

#End Region

#Region "Set Properties upon Instantiation"

    ''' <summary>
    ''' Builds every UI entry before Defaults runs, because Defaults writes through .Value on these
    ''' objects and would fail on an entry that does not yet exist.
    ''' </summary>
    Public Sub New()
        TT_Space = ValretroFunctions.MultiLine({"Para 4.6.2(b) Of STS indicates that bolts spacing center To center",
                                            "shall Not exceed 6 inches [152 mm].  By checking this box the user",
                                            "Is turning off this check And making a decision To use spacing greater",
                                            "than 6 inches [152 mm].  This could risk the flange leaking With larger",
                                            "spacing. "})
        ' The short key "Dis_BS" and NameOf give the entry its identity for the UI and validation
        ' messages.
        DisableFlangeMaxBoltSpacing = New Units.Boolean(Me, "Dis_BS", $"Disable Flange Bolt Spacing per 4.6.2(b)", TT_Space, NameOf(DisableFlangeMaxBoltSpacing))

        TT = ValretroFunctions.MultiLine({"ASME STS-1 Table 4.4.7-1 contains Minimum Fabricated Thickness And Maximum ",
                                      "Stiffener spacing.  These are a good Engineering Practice And should be ",
                                      "followed On most stacks; however, there are some stacks where this criteria",
                                      "Is impractical.  The criteria was written With constant diameter stacks In mind,",
                                      "And In the Case Of stepped stacks Of varying diameters the criteria Is often too",
                                      "conservative.  Checking this box disables this criteria so that it won't be ",
                                      "followed.  This option should only be checked if the designer understands",
                                      "the criteria and is confident that it doesn't need to be followed."})
        Disable_STS_Mins = New Units.Boolean(Me, "STS_Mins", $"Disable check of min Shell Thk and Stiff rings per Table 4.4.7-1", TT, NameOf(Disable_STS_Mins))

        ' The Qz factor multiplies the wind pressure in all three required ring properties of
        ' StiffeningRingStatic, so a value of 2 doubles each required area, inertia and section
        ' modulus.
        StaticRingQzFactor = New Units.Dimensionless(Me, Html.SubscriptDouble("Q", "z", "fac"),
                                                                        $"Factor applied to {Html.Subscript("Q", "z")}",
                                                                         $"This is the Qz factor for the static ring.  This is used to calculate the allowable stress for the static ring.",
                                                                         PublicConst.Sign.UnSigned,
                                                                         NameOf(StaticRingQzFactor))
        ' The default of 1 leaves the wind pressure unscaled; Defaults also writes 1 to .Value.
        StaticRingQzFactor.SetDefaultValue = Units.Dimensionless.From.Places3(1)

        ' Title feeds both TitleUI and its Description, so it is set before TitleUI is created.
        Title = "Standard: ASME STS-1-2016"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, $"ASME STS-1-2016 'Steel Stack Design'", NameOf(TitleUI))
        TitleUI.Description = Title

        ' The collections start empty and stay empty until AllowableStresses runs; ActualStresses
        ' indexes them by element, so calling it first would find no entries.
        AllowablesHot = New ClsAllow_STS_Collection
        AllowablesCold = New ClsAllow_STS_Collection
        ' Code_Stress becomes the key segment in FileIO, so a prefix "P." reads and writes
        ' "P.STS16.DISABLE_STS_MINS".
        Code_Stress = "STS16"
        ' Defaults runs after all entries exist, since it sets values on them.
        Defaults()

        Header = "Stress ASME STS-1-2016"
        CodeDesc = "ASME STS-1-2016"

    End Sub

    ''' <summary>
    ''' Instantiates properties upon loading of program or new stack
    ''' </summary>
    Public Sub Defaults()
        ' Both checks start enabled, and the flange spacing limit starts at 6 to match the STS
        ' 4.6.2(b) limit quoted in the tooltip.
        Disable_STS_Mins.Value = False
        DisableFlangeMaxBoltSpacing.Value = False
        FlangeMaxBoltSpacing = 6.0#
        ' With InclMomEcc on, ActualStresses adds the vertical load times the centroid offset to
        ' each moment.
        InclMomEcc.Value = True
        StaticRingQzFactor.Value = 1.0#

    End Sub

    ''' <summary>
    ''' Makes a fresh instance, so the constructor and Defaults run first; CloneBase then overwrites
    ''' the defaults with this instance's values.
    ''' </summary>
    Public Function Clone() As ClsStress_STS16
        Dim NewClone As New ClsStress_STS16
        CloneBase(NewClone)
        Return NewClone
    End Function

    ''' <summary>
    ''' Copies the STS-specific values onto NewClone and then lets the base class copy its own
    ''' state.
    ''' </summary>
    Public Sub CloneBase(NewClone As ClsStress_STS16)
        With NewClone
            .Disable_STS_Mins.Value = Disable_STS_Mins.Value
            .StaticRingQzFactor.Value = StaticRingQzFactor.Value
            ' The null-conditional call leaves the clone's collection as Nothing when this one is
            ' Nothing, instead of throwing.
            .AllowablesCold = AllowablesCold?.Clone()
            .AllowablesHot = AllowablesHot?.Clone()
        End With
        ' The base copy runs last, so any field the base class also sets ends with the base
        ' class's value.
        MyBase.CloneBase(NewClone)
    End Sub

    ''' <summary>
    ''' Reads or writes this standard's settings under a key prefix; the shared StressBase settings
    ''' use the caller's prefix unchanged.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStressStandard.FileIO
        ' The base settings are handled before the prefix is extended, so their keys do not
        ' contain the Code_Stress segment.
        FileIOStressBase(prefix)
        prefix = prefix & Code_Stress & "."
        ' The False argument is passed through to LineIO together with the key built from the
        ' extended prefix.
        Disable_STS_Mins.All.LineIO(prefix & "DISABLE_STS_MINS", False)
        ' When the spacing check is still enabled, the spacing goes back to 6 after loading, so a
        ' file cannot carry a different limit unless the check is disabled.
        If Not MyBase.DisableFlangeMaxBoltSpacing Then MyBase.FlangeMaxBoltSpacing = 6.0#
    End Sub
#End Region

#Region "Basic StressCode Properties"

    ''' <summary>
    ''' Lists the entries shown in the report and checked during validation, in display order.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            'Meant to be used for report and validation        
            Return {TitleUI, DisableFlangeMaxBoltSpacing, Disable_STS_Mins, InclMomEcc, IsDetailedOutput}
        End Get
    End Property

    ''' <summary>
    ''' Runs the base validation first, then attaches a warning to each disable flag that is
    ''' switched on; the warnings do not block the analysis.
    ''' </summary>
    Public Overrides Sub Validate()
        ValidateBase()

        If MyBase.DisableFlangeMaxBoltSpacing Then DisableFlangeMaxBoltSpacing.AddWarning("Disable Flange Bolt Spacing should only be disabled if the designer is confident that leakage is not a problem.")
        If MyBase.Disable_STS_Mins Then Disable_STS_Mins.AddWarning("Disable STS Minimums should only be disabled if the designer is confident that ovalling of the shell is not a concern.")
    End Sub

    ''' <summary>
    ''' Factor applied to Qz for the static stiffening ring check
    ''' </summary>
    Protected Property StaticRingQzFactor As Units.Dimensionless

    ''' <summary>
    ''' The title of the stress standard
    ''' </summary>
    Public Overridable Property Title As String
    Public Overridable Property TitleUI As UIEntry


    ''' <summary>
    ''' Returns the current collection object (hot or cold).
    ''' </summary>
    Default Public Property Allowables(ByVal IsHot As Boolean) As ClsAllow_STS_Collection

        Get
            ' The Boolean index picks the collection: Allowables(True) is the hot set and
            ' Allowables(False) the cold set.
            If IsHot Then
                Return AllowablesHot
            Else
                Return AllowablesCold
            End If
        End Get

        Set(value As ClsAllow_STS_Collection)
            ' The setter swaps in a whole collection for one configuration and leaves the other
            ' untouched.
            If IsHot Then
                AllowablesHot = value
            Else
                AllowablesCold = value
            End If
        End Set
    End Property

#End Region

#Region "Minimum Shell Thickness and Stiffener Spacing"

    ''' <summary>
    ''' Checks each riser element against Table 4.4.7-1: the effective ring spacing must not exceed
    ''' Lmax and the fabricated thickness must not fall below Tmin, both chosen by the element's
    ''' outside diameter.
    ''' </summary>
    Public Overrides Function MinimumThicknessAndStiffeners(ByVal TOCLevel As Integer) As OutputResult

        ' When the minimums are disabled, an empty OutputResult is returned and no table is built.
        If Disable_STS_Mins Then
            MinimumThicknessAndStiffeners = New OutputResult
            Exit Function
        End If

        Dim Result As String = ""
        Dim Result_Elem As String = ""

        ' Each list below holds one entry per element in RisElems order, and all of them become
        ' table columns, so they must stay the same length.
        Dim Ltop_exceeded As New List(Of Object)
        Dim Tmin_exceeded As New List(Of Object)

        Dim Elev_top As New List(Of Object)
        Dim Elev_bot As New List(Of Object)
        Dim Lsr_List As New List(Of Object)
        Dim Lmax_List As New List(Of Object)
        Dim Tact_List As New List(Of Object)
        Dim Tmin_List As New List(Of Object)

        Dim Result_Collection As New List(Of String)

        For i As Integer = 0 To RisElems.Count - 1
            ' Result is reset for each element, so every entry in Result_Collection reflects only
            ' that element.
            Result = "PASS"
            Dim RisElem As ClsRisElem = RisElems(i)
            ' OD is in feet here: the Lmax bands are compared directly against it, and it is
            ' multiplied by 12 elsewhere to get inches.
            Dim Dia As Double = RisElem.OD

            '1
            Elev_top.Add(RisElem.Elevation)

            '2
            Elev_bot.Add(RisElems.ElBot(RisElem))

            '3
            Lmax_List.Add(Lmax(Dia).Value) : Lsr_List.Add(Lsr(RisElem).Value)
            Result_Elem = "PASS"
            ' The spacing passes when Lmax ≥ Lsr within a 0.01 tolerance; for example OD 5 ft
            ' gives Lmax 15 ft, so an Lsr of 15.005 still passes.
            If Lmax(Dia).Value.IsGreaterThanOrEqual(CDbl(Lsr_List(Lsr_List.Count - 1)), 0.01) = False Then
                Ltop_exceeded.Add("FAIL") : Result_Elem = "FAIL" : Result = "FAIL"
            Else
                Ltop_exceeded.Add("Pass")
            End If

            '5
            Tmin_List.Add(Tmin(Dia).Value) : Tact_List.Add(Tact(RisElem).Value)
            ' The thickness passes when Tact ≥ Tmin within 0.01; for an OD of 10 ft, Tmin is
            ' 0.1875 in.
            If Tact(RisElem).Value.IsGreaterThanOrEqual(Tmin(Dia).Value, 0.01) Then
                Tmin_exceeded.Add("Pass")
            Else
                Tmin_exceeded.Add("FAIL") : Result_Elem = "FAIL" : Result = "FAIL"
            End If

            ' One overall result per element; it is FAIL when either the spacing or the thickness
            ' test failed.
            Result_Collection.Add(Result)

        Next

        Dim Param_Elev_top As New Parameter(Html.Subscript("EL", "top"), "Elevation of Top of Section")
        Dim Param_Elev_bot As New Parameter(Html.Subscript("EL", "bot"), "Elevation of Bottom of Section")
        ' Only the label of this parameter is used, for the Lsr column header; the element
        ' wrapping the riser just supplies a value for the label call.
        Dim Param_Lsr As Parameter = Me.Lsr(New ClsRisElem(GlobalValretroStack.StackSys?.Riser))

        '*  Max distance between Stiffeners per STS 4.4.7(c).
        Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}ASME STS Min Stiff & Shell Thk", $"{RiserName}Summary of {CodeDesc} Minimum Stiffening Ring and Shell Thickness", "Per Table 4.4.7-1 Minimum Fabricated Plate Thickness and Maximum Stiffener Spacing", False, True, True)

        Tbl.Cols.AddCol(Param_Elev_top.Parameter, "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elev_top)
        Tbl.Cols.AddCol(Param_Elev_bot.Parameter, "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elev_bot)
        Tbl.Cols.AddCol(Param_Lsr.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, Lsr_List)
        ' Lmax(0.0#) and the other zero-argument calls only supply the symbol and description for
        ' headers and notes; their values are not shown.
        Tbl.Cols.AddCol(Lmax(0.0#).Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, Lmax_List)
        ' The sub-header writes the pass rule as a formula built from the parameters' text, for
        ' example "Lsr ≤ Lmax".
        Tbl.Cols.AddCol($"Adequate Stiff Ring?", $"{Param_Lsr} ≤ {Lmax(0.0#)}", PublicUnits.Unit.String, 1, 1, Ltop_exceeded)
        Tbl.Cols.AddCol(Tact(Nothing).Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Tact_List)
        Tbl.Cols.AddCol(Tmin(0.0#).Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Tmin_List)
        Tbl.Cols.AddCol($"Adequate Thickness?", $"{Tact(Nothing)} ≥ {Tmin(0.0#)}", PublicUnits.Unit.String, 1, 1, Tmin_exceeded)


        ' The per-element results become the last column and feed the overall result through
        ' ToResult below.
        Tbl.Cols.AddResults(Result_Collection, "Result", "")

        ' The notes define each symbol used in the column headers.
        Tbl.Notes.Add2Col(Param_Elev_top, Param_Elev_bot, Lsr(Nothing), Lmax(0.0#), Tact(Nothing), Tmin(0.0#))
        Tbl.Notes.AddLine({$"* {Lsr(Nothing)} considers 1/2 of distance above and below the stiffener to the next stiffer.  If no stiffener above, then length from top of stack to stiffener is used for the tributary length above the ring."})


        ' The table output and the combined pass/fail of all elements are returned together.
        MinimumThicknessAndStiffeners = New OutputResult(Tbl.Output(Nothing, True), Result_Collection.ToResult)
    End Function

    ''' <summary>
    ''' Maximum Stiffener Spacing
    ''' </summary>
    ''' <param name="Dia"></param>
    ''' <remarks>STS 4.4.7-1 Table</remarks>
    Private Function Lmax(Optional Dia As Double = 0.0#) As Parameter

        ' The band edges below use a 0.01 tolerance, so an OD a hair above a band edge still takes
        ' the lower band's multiplier.
        Dim Val As Double

        ' OD up to 3.5 ft allows spacing of 5 diameters; for example 3.5 ft gives 17.5 ft.
        If Dia.IsLessThanOrEqual(3.5, 0.01) Then
            Val = 5.0# * Dia
        ElseIf Dia > 3.5# And Dia.IsLessThanOrEqual(8.5, 0.01) Then
            ' OD above 3.5 ft up to 8.5 ft allows 3 diameters; for example 5 ft gives 15 ft.
            Val = 3.0# * Dia
        ElseIf Dia > 8.5 And Dia.IsLessThanOrEqual(18, 0.01) Then
            ' OD above 8.5 ft up to 18 ft allows 2 diameters; for example 10 ft gives 20 ft.
            Val = 2.0# * Dia
        Else
            ' OD above 18 ft allows 1.5 diameters; for example 20 ft gives 30 ft. A zero OD falls
            ' in the first band and gives 0.
            Val = 1.5 * Dia
        End If

        ' The value is in feet, matching RisElem.Lsr, which it is compared against in
        ' MinimumThicknessAndStiffeners.
        Return New Parameter(Html.Subscript("L", "max"), $"Max Stiff Spacing per Table 4.4.7-1", Val, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")

    End Function

    ''' <summary>
    ''' Effective Distance (inch/mm) between Stiffening rings
    ''' </summary>
    Private Function Lsr(Optional ByVal RisElem As ClsRisElem = Nothing) As Parameter
        'STS 4.4.7-1(a)
        Return New Parameter(Html.Subscript("L", "sr"), $"Effective Dist between Stiff rings*", If(RisElem IsNot Nothing, RisElem.Lsr, 0.0#), PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")

    End Function

    ''' <summary>
    ''' Minimum Shell Thickness (inch/mm)
    ''' </summary>
    ''' <param name="Dia"></param>
    Private Function Tmin(Optional Dia As Double = 0.0#) As Parameter
        'STS 4.4.7-1(b)
        Dim Val As Double

        ' Tmin is stepped by OD in feet: up to 3.5 ft gives 0.125 in, above 3.5 ft up to 18 ft
        ' gives 0.1875 in, and larger stacks give 0.25 in.
        If Dia.IsLessThanOrEqual(3.5, 0.01) Then
            Val = 0.125
        ElseIf Dia > 3.5# And Dia <= 8.5 Then
            Val = 0.1875
        ElseIf Dia > 8.5 And Dia <= 18 Then
            Val = 0.1875
        Else
            Val = 0.25
        End If

        ' The value is in inches, the same unit as RisElem.Thick, which it is compared against.
        Return New Parameter(Html.Subscript("T", "min"), $"Min Shell Thickness per Table 4.4.7-1", Val, PublicUnits.Unit.Length.In_mm, "ENGLISH")

    End Function

    ''' <summary>
    ''' Actual Thickness of the Risers Shell (inch/mm)
    ''' </summary>
    ''' <param name="RisElem"></param>
    Private Function Tact(Optional ByVal RisElem As ClsRisElem = Nothing) As Parameter
        ' Passes False to Thick, while the allowable-stress calculations pass IsCorroded; with no
        ' element the value is 0, which only occurs for the header label.
        Return New Parameter(Html.Subscript("T", "act"), $"Actual Fabricated Thickness", If(RisElem IsNot Nothing, RisElem.Thick(False), 0.0#), PublicUnits.Unit.Length.In_mm, "ENGLISH")
    End Function

#End Region

#Region "Create Standard Load Combinations"

    ''' <summary>
    ''' Fills Combos, passed ByRef, with the ASD wind and seismic combinations for this standard.
    ''' When wind comes in as ultimate, the ASCE 7-10 strength wind combos are used instead and a
    ''' disclaimer is appended at the end.
    ''' </summary>
    Public Overridable Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal IsGuyed As Boolean, ByVal IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        Dim IsASD As Boolean = True

        'For guyed stacks wind loads come in as ultimate
        'So need to apply 1.5 factor to get ASD basis wind

        Dim Disable_STS_Wind As Boolean

        ' When the STS standard or ASCE 7-05 wind is selected, the ASCE 7-05 wind object's flag
        ' decides whether the STS wind combos are replaced; every other wind code replaces them.
        If Codes.Code_Standard = "Code_Std_STS16" Or Codes.Code_Wind = "Code_Wind_ASCE705" Then
            'Treat as ASCE 7-05 combination
            Disable_STS_Wind = Codes.Wind_ASCE705.Disable_STS_Wind
        ElseIf Codes.Code_Wind = "Code_Wind_ASCE710" Then
            'ASCE 7-10 Combos (account for in ASCE 7-10 Wind Combos)
            Disable_STS_Wind = True
        Else
            ' For any other wind code the STS wind combos are switched off and the ASCE 7-05
            ' combos are used in their place.
            Disable_STS_Wind = True
        End If

        Dim Temp As ClsLoadFac_Collection
        ' Set only when ultimate wind combos are generated; it triggers the disclaimer at the end.
        Dim Ultimate As Boolean = False

        ' Marks the whole set as ASD and automatic; ActualStresses reads ComboLoads.ASD to pick
        ' the default factor of safety.
        Combos.ASD = True   'Need to say that all these combos are ASD so that Automatic hides them in the report
        Combos.Automatic = True  '8/16/17

        ' This 1.5 is passed to every AddGuyorSelf and StdWindCombinations call below, so all wind
        ' and seismic combos receive the same factor.
        Dim ASCE_Wind_Factor As Double = 1.5

        Combos.Description.Add("Wind Combinations:")

        ' Branches on whether the configured wind conversion is ASD.
        Select Case Codes.WindConversion().ASD
            Case True
                ' Only two STS wind combos are added, D+W and D+L+W; reduced-dead-load forms are
                ' not generated.
                If Disable_STS_Wind = False Then
                    Combos.Description.Add("  Based upon ASME STS-1 Table 4.4.6-1")

                    'Stress - W
                    Temp = New ClsLoadFac_Collection
                    Temp.AddDead(1.0#)
                    Temp.AddWind(1.0#)
                    ' AddGuyorSelf receives IsGuyed, so one call serves both guyed and
                    ' self-supporting stacks.
                    Combos.AddGuyorSelf("D+W", True, True, ASCE_Wind_Factor, Temp, IsGuyed)

                    '    8.	0.9D + 1.0W (N/A)
                    'STS doesn't allow minimized dead load in combination 8 unless seismic is used

                    'Stress -L + W

                    Temp = New ClsLoadFac_Collection
                    Temp.AddDead(1.0#)
                    Temp.AddWind(1.0#)
                    Temp.AddLive(1.0#)
                    Combos.AddGuyorSelf("D+L+W", True, True, ASCE_Wind_Factor, Temp, IsGuyed)

                    '10.	0.9D+0.75Lr+1.0W  (N/A)
                    '11.	0.9D+0.75S+1.0W  (N/A)



                Else
                    Combos.Description.Add("  STS-1 is disabled and so apply wind combos per ASCE 7-05")

                    'Create 7-05 Combos
                    Dim ASCE_Wind As New ClsWind_ASCE705
                    ' A throwaway ASCE 7-05 wind object generates its standard combinations into
                    ' the same Combos collection.
                    ASCE_Wind.StdWindCombinations(Combos, True, ASCE_Wind_Factor, IsGuyed)

                End If

            ' IsASD is always True here, so this case expression evaluates to False and the branch
            ' matches when the wind conversion is not ASD.
            Case IsASD = False
                Combos.Description.Add("  Ultimate wind loads specified, use combos per ASCE 7-10 (Strength)")
                Dim ASCE_Wind As New ClsWind_ASCE710
                ASCE_Wind.StdWindCombinations(Combos, True, ASCE_Wind_Factor, IsGuyed)
                ' Recorded so that the disclaimer is added once all combinations exist.
                Ultimate = True

        End Select

        ' Seismic combinations are added only when a seismic code is selected.
        If Codes.Code_Seismic <> "Code_Seismic_None" Then

            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")

            ' An ASD seismic basis uses unit factors on Eh and Ev; any other basis uses the ASCE
            ' 7-05 seismic combinations.
            If Codes.SeismicDescriptions.Basis = "ASD" Then
                'Create Seismic Combinations

                'Seismic is ASD and so factor in 7-10 is 1.0
                Dim ASCE_Seis As New ClsWind_ASCE710
                ' The ASCE 7-10 wind routine runs here only to create the base combinations the
                ' seismic ones build on, so for ASD seismic these are added on top of whatever the
                ' wind branch above produced.
                ASCE_Seis.StdWindCombinations(Combos, True, ASCE_Wind_Factor, IsGuyed) 'Need to run to create base combos for seismic
                'We just run this routine to create the basic combinations
                Combos.Description.Add(" Since Seismic is ASD we use load factors of 1")

                '9.	1.0D + 0.7Eh + 0.525Ev + (0.6 or 1.0)W
                Temp = New ClsLoadFac_Collection
                Temp.AddDead(1.0#)
                Temp.AddSeismic(1.0#)
                Temp.AddSeismicVer(1.0#)
                ' Dead load plus horizontal and upward vertical seismic, each at a factor of 1.
                Combos.AddGuyorSelf("D+(Eh+Ev)", True, True, ASCE_Wind_Factor, Temp, IsGuyed)

                'Need to create a mirror combination 9 with - signs

                Temp = New ClsLoadFac_Collection
                Temp.AddDead(1.0#)
                Temp.AddSeismic(1.0#)
                Temp.AddSeismicVer(-1.0#)
                ' The mirror of the previous combo with vertical seismic at -1, so both signs of
                ' Ev are checked.
                Combos.AddGuyorSelf("D+(Eh-Ev)", True, True, ASCE_Wind_Factor, Temp, IsGuyed)

                '12. 1.0D + 0.45S + 0.7Eh + 0.525Ev
                'STS doesn't allow not including live with seismic
                Temp = New ClsLoadFac_Collection
                Temp.AddDead(1.0#)
                Temp.AddSeismic(1.0#)
                Temp.AddSeismicVer(1.0#)
                Temp.AddLive(1.0#)
                ' Live load is always included with seismic here; no seismic combo without live is
                ' generated beyond the two above.
                Combos.AddGuyorSelf("D+L+(Eh+Ev)", True, True, ASCE_Wind_Factor, Temp, IsGuyed)

                '13. 1.0D + 0.7Eh + (0.6 or 1.0)W
                'ASD goes with the combination 9 with Ev = 0.0 (Combo 10 for ASD is same)

                '    14.	0.9D+0.7Eh+(0.6W+0.75S)(N/A)
                '    15.	0.9D+0.75S+0.7Eh(N/A)
                '    16.	0.9D-(0.6 or 1.0)W +0.7Eh(N/A)

            Else   'Seismic per ASCE 7-05 uses Ultimate Strength Combos
                'Though STS is an ASD code, since Seismic is Ultimate then STS Commentary
                'states to use combos in ASCE 7-05 6.1.3.  ASCE 7-10 can be used

                Combos.Description.Add("  Seismic is Ultimate and so use ASCE 7-05 ASD combos since ASCE 7 seismic is Ultimate")
                ' Ultimate seismic takes the ASCE 7-05 seismic combinations, generated by that
                ' class's StdSeismicCombinations.
                Dim ASCE_Seis As New ClsWind_ASCE705

                ASCE_Seis.StdSeismicCombinations(Combos, True, ASCE_Wind_Factor, IsGuyed)

            End If

        End If

        ' The disclaimer is appended once, after all combos, and only when ultimate wind combos
        ' were used.
        If Ultimate Then Combos.AddDisclaimer()
    End Sub

#End Region

#Region "Actual Compressive Stresses"

    ''' <summary>
    ''' For every stress combination, turns FEA end forces into axial, bending and circumferential
    ''' stresses for each element, divides them by allowables taken from the hot or cold collection,
    ''' and keeps the worst ratios. The output holds a worst-case summary, one table per combination
    ''' and any pressure checks; lift analysis outputs only the per-combination tables.
    ''' </summary>
    Public Overrides Function ActualStresses(ByVal TOCLevel As Integer) As OutputResult

        Dim StressTable As New ClsOutput_Collection
        Dim StressCheck As New ClsOutput_Collection
        Dim ActStress As New ClsActual_STS_Collection

        ' Lift analysis reports one extra row for the far end of the last element, so the
        ' worst-case collection gets one more blank slot.
        If IsLiftAnal Then
            ActStress.CreateBlanks(RisElems.Count + 1)
        Else
            ActStress.CreateBlanks(RisElems.Count)
        End If

        ' For a RiserType that matches "Liner " through RiserType.In, FEA loads are looked up by
        ' the combination's own number instead of by position.
        Dim _IsPressToDelete As Boolean = RiserType.In("Liner ")
        Dim LoadMultiplier As Double


        For i As Integer = 0 To ComboLoads.Count - 1
            Dim Load As ClsLoadCombo = ComboLoads(i)

            Dim _AllowablesHOTorCOLD As ClsAllow_STS_Collection

            If IsLiftAnal Then
                ' Lift analysis always uses the cold allowables; other analyses use the
                ' combination's configuration on a hot stack and the hot set otherwise, which is
                ' the set AllowableStresses fills on its first pass.
                _AllowablesHOTorCOLD = Allowables(False)
            Else
                If GlobalValretroStack.StackSys.IsHot Then
                    _AllowablesHOTorCOLD = Allowables(Load.Config.IsHot)
                Else
                    _AllowablesHOTorCOLD = Allowables(True)
                End If
            End If

            If Load.Stress Then
                ' The combination's factor of safety divides the allowables below; for example an
                ' ASD allowable of 30 ksi with SF 1.5 becomes 20 ksi.
                LoadMultiplier = Load.SF.Places4

                ' A zero SF would divide by zero, so it falls back to 1.5 for ASD combination sets
                ' and 1.0 otherwise.
                If LoadMultiplier.IsZero(0.0001) Then
                    If ComboLoads.ASD Then LoadMultiplier = 1.5 Else LoadMultiplier = 1.0#
                End If

                Dim ActStressPerLoad As New ClsActual_STS_Collection

                ' Combinations are numbered after the primary loads in FEA; with 5 primaries, the
                ' third combination (i = 2) maps to load 8.
                Dim LoadCollectionNum As Integer = PrimaryLoads.Count + i

                Dim LoadNum As Integer
                If _IsPressToDelete Then
                    LoadNum = Load.Number
                Else
                    LoadNum = LoadCollectionNum + 1
                End If

                ' The member end forces for this load are fetched once and reused for every
                ' element.
                Dim MembEndForces_PerLoadNum As ClsMembEndForce_Collection = FEA.MemberEndForces.MembEndForces_by_LoadNum(LoadNum)

                ' The upper bound includes one extra index for lift analysis; that pass reuses the
                ' last element.
                For RisIndex As Integer = 0 To If(IsLiftAnal, RisElems.Count, RisElems.Count - 1)

                    Dim RisElem As Object
                    Dim ElevTopAct As Double
                    Dim ElevBotAct As Double
                    Dim MembEnd As Integer

                    If RisIndex <= RisElems.Count - 1 Then
                        RisElem = RisElems(RisIndex)
                        ElevTopAct = RisElem.Elevation
                        ElevBotAct = RisElems.ElBot(RisElem)
                        MembEnd = 1
                    Else
                        ' The extra lift row reuses the last element at member end 2 with its top
                        ' set to its bottom, so it reports the far end of that member.
                        RisElem = RisElems(RisElems.Count - 1)
                        ElevBotAct = RisElems.ElBot(RisElem)
                        ElevTopAct = ElevBotAct
                        MembEnd = 2
                    End If

                    Dim Memb As ClsMemb = Member(RisElem)
                    Dim Actual_STS As New ClsActual_STS

                    Dim FEAForces As Object

                    If IsLiftAnal Then
                        ' Lift analysis takes the end chosen above; other analyses always take end
                        ' 2.
                        FEAForces = MembEndForces_PerLoadNum.GetForces(Memb.Num, MembEnd, LoadNum, 0)
                    Else
                        FEAForces = MembEndForces_PerLoadNum.GetForces(Memb.Num, 2, LoadNum, 0)
                    End If

                    '  The Elevation to Print is the bottom of the element’s stiffness
                    If IsLiftAnal Then
                        ' Lift analysis prints the top elevation, other analyses print the bottom,
                        ' and both are shifted by Elev_Adj.
                        Actual_STS.ElBot = ElevTopAct + RisElems.Elev_Adj
                    Else
                        Actual_STS.ElBot = ElevBotAct + RisElems.Elev_Adj
                    End If

                    '***   Stresses from FEA and actual concurrent load from FEA
                    Actual_STS.LoadNum = Load.Number

                    ' Shear and moment are vector magnitudes of the two lateral components; for
                    ' example Fy 3 and Fz 4 give 5.
                    Actual_STS.Shear = (FEAForces.Fy ^ 2 + FEAForces.Fz ^ 2) ^ 0.5
                    Actual_STS.Moment = (FEAForces.My ^ 2 + FEAForces.Mz ^ 2) ^ 0.5 '6/19/22 Changed from 1000
                    ' Fx is the vertical load; Fa below negates it, so the sign convention of FEA
                    ' decides which direction gives a positive compressive stress.
                    Actual_STS.Vertical = FEAForces.Fx
                    'New code to account for vertical load due to eccentricity (7/3/16)

                    If InclMomEcc Then
                        ' The eccentric moment is the vertical load times the centroid offset for
                        ' the current corrosion state; only its magnitude is added to the moment.
                        Dim Ecc_Moment As Double = -Actual_STS.Vertical * RisElem.Dist_Centroid(IsCorroded)

                        If Actual_STS.Moment < 0 Then
                            Actual_STS.Moment -= Math.Abs(Ecc_Moment)
                        Else
                            Actual_STS.Moment += Math.Abs(Ecc_Moment)
                        End If
                    End If

                    Dim WindPressElem As Double

                    ' An element with no matching wind pressure entry, or no wind data at all,
                    ' gets zero pressure, which makes Fc and Case3 zero.
                    If WindPress IsNot Nothing Then
                        If WindPress.Count > 0 Then
                            If RisIndex <= WindPress.Count - 1 Then
                                WindPressElem = WindPress(RisIndex)
                            Else
                                WindPressElem = 0.0#
                            End If
                        Else
                            WindPressElem = 0.0#
                        End If
                    Else
                        WindPressElem = 0.0#
                    End If

                    ' Axial and bending stresses use corroded or uncorroded section properties
                    ' depending on IsCorroded.
                    Actual_STS.Fa = -Actual_STS.Vertical / RisElem.Area(IsCorroded)
                    Actual_STS.Fb = Actual_STS.Moment / RisElem.SecMod(IsCorroded)

                    ' Circumferential stress is computed only for combinations containing a wind
                    ' load and is zero otherwise.
                    If Load.FindLoadType("Wind") Then   'Stress - L + W
                        ' WindOD is multiplied by 12, converting its feet to the inches used with
                        ' the shell thickness.
                        Actual_STS.Fc = (WindPressElem * (RisElem.WindOD * 12)) / (288 * RisElem.Thick(IsCorroded))

                    Else
                        Actual_STS.Fc = 0.0#
                    End If

                    Dim AllowObj As ClsAllow_STS
                    If RisIndex <= RisElems.Count - 1 Then
                        ' The extra lift row has no allowables of its own and uses the last
                        ' element's entry.
                        AllowObj = _AllowablesHOTorCOLD(RisIndex)
                    Else
                        AllowObj = _AllowablesHOTorCOLD(RisIndex - 1)
                    End If

                    ' The circumferential allowable is always divided by the load multiplier.
                    Actual_STS.Scc = AllowObj.Scc / LoadMultiplier
                    Actual_STS.Scl_Eqn = AllowObj.Scl_Eqn

                    ' For STS equations the longitudinal allowables are divided by the multiplier
                    ' and Case1 is axial only; for AISC sections the allowables are used as they
                    ' are and Case1 becomes the combined axial plus bending ratio.
                    If AllowObj.Scl_Eqn <> "AISC" Then
                        Actual_STS.Scl = AllowObj.Scl / LoadMultiplier
                        Actual_STS.Sbl = AllowObj.Sbl / LoadMultiplier
                        Actual_STS.Case1 = Math.Abs(Actual_STS.Fa / Actual_STS.Scl)
                    Else	'For AISC we use actual allowables and factors of safety do not apply
                        Actual_STS.Scl = AllowObj.Scl
                        Actual_STS.Sbl = AllowObj.Sbl
                        Actual_STS.Case1 = Actual_STS.Fa / Actual_STS.Scl + Actual_STS.Fb / Actual_STS.Sbl
                    End If

                    ' The lower of the two longitudinal allowables is written back onto the
                    ' element for use outside this method.
                    RisElem.AllowLocBuckling = Math.Min(Actual_STS.Scl, Actual_STS.Sbl)

                    ' Case2 is stored and reported but, per the table note, not shown as a column.
                    Actual_STS.Case2 = (Actual_STS.Fa + Actual_STS.Fb) / Actual_STS.Sbl

                    Actual_STS.Case3 = Actual_STS.Fc / Actual_STS.Scc
                    ' The combined check adds the absolute longitudinal ratio to the square of the
                    ' circumferential ratio; for example 0.6 and 0.5 give 0.6 + 0.25 = 0.85.
                    Actual_STS.Case4 = Math.Abs(Actual_STS.Fa + Actual_STS.Fb) / Actual_STS.Sbl + (Actual_STS.Fc / Actual_STS.Scc) ^ 2
                    ' The worst of the case ratios, as chosen by the element's Controlling_Case,
                    ' is the value used to rank this load.
                    Dim WorstRatio As Double = Actual_STS.WorstRatio(Actual_STS.Controlling_Case)

                    Dim ActStress_Element_Corroded As Object

                    If RisIndex <= RisElems.Count - 1 Then
                        ' A clone of the current worst entry is compared, so the stored entry is
                        ' replaced, not changed in place.
                        ActStress_Element_Corroded = ActStress(RisIndex).Clone
                    Else
                        ActStress_Element_Corroded = ActStress(RisIndex - 1).Clone
                    End If

                    ' The worst-case summary keeps, per element, whichever load gave the higher
                    ' worst ratio so far.
                    ActStress.SetItem(Find_Worst_Act_Stress(ActStress_Element_Corroded, Actual_STS.Clone), RisIndex)
                    ' A clone is kept for the per-combination table so later changes do not alter
                    ' it.
                    ActStressPerLoad.Add(Actual_STS.Clone)

                    Dim WorstRisStress As New ClsWorstRisStress

                    With WorstRisStress
                        .ElTop.Feet.Value = ElevTopAct
                        .ElBot.Feet.Value = ElevBotAct
                        .LoadNum.All.Value = LoadNum
                        .LoadCase = Load.Desc_Long

                        ' The exact match picks a label first; the tolerance chain that follows
                        ' then assigns the label again, checking Case1 to Case4 in order, so Case1
                        ' wins near ties.
                        Select Case WorstRatio
                            Case Actual_STS.Case1 : .ControllingCase = "Longitudinal Compression"
                            Case Actual_STS.Case2 : .ControllingCase = "Long Comp & Bending"
                            Case Actual_STS.Case3 : .ControllingCase = "Circumferential Stress"
                            Case Actual_STS.Case4 : .ControllingCase = "Combined Long and Circ"
                        End Select

                        If WorstRatio.IsEqual(Actual_STS.Case1, 0.01) Then
                            .ControllingCase = "Longitudinal Compression"
                        ElseIf WorstRatio.IsEqual(Actual_STS.Case2, 0.01) Then
                            .ControllingCase = "Long Comp & Bending"
                        ElseIf WorstRatio.IsEqual(Actual_STS.Case3, 0.01) Then
                            .ControllingCase = "Circumferential Stress"
                        ElseIf WorstRatio.IsEqual(Actual_STS.Case4, 0.01) Then
                            .ControllingCase = "Combined Long and Circ"
                        End If

                        .Ratio.Places3.Value = WorstRatio
                    End With

                    ' The index is clamped so the extra lift row updates the last element's
                    ' record.
                    WorstRisStresses(Math.Min(RisIndex, RisElems.Count - 1)).CheckWorst(WorstRisStress)

                Next

                Dim TOC_Entry As String

                If IsLiftAnal Then
                    TOC_Entry = $"{RiserName}Lifting Stress, Ld # {LoadNum}, Angle = {Config.RiserAngle} Deg"
                Else
                    TOC_Entry = $"{RiserName}Compressive Stress, Load # {LoadNum}"
                End If

                Dim Title_Line1 As String

                If IsLiftAnal Then
                    Title_Line1 = $"{RiserName}Lifting Stresses per {CodeDesc}, Load # {LoadNum}, Lift Angle = {Config.RiserAngle} Deg"
                Else
                    Title_Line1 = $"{RiserName}Compressive Stress per {CodeDesc}, Load # {LoadNum}"
                End If

                ' The second title line states the combination, its configuration and its factor
                ' of safety.
                Dim Title_Line2 As String = $"Load Combination #{LoadNum} {Load.Desc_Long} ({Load.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Load.SF.Places4}"

                ' Adds the table for this combination, with no load column and one level deeper in
                ' the table of contents.
                StressTable.Add(Actual_Stress_Table(TOCLevel + 1, TOC_Entry, Title_Line1, Title_Line2, ActStressPerLoad, IsLiftAnal, False))

                'Handle Pressure Stress
                Dim Press As Double = Load.Load_Factors.Get_Factor("Pressure")

                ' A pressure check is added only when the combination has a non-zero pressure
                ' factor and FEA includes pressure; it reuses this combination's fa and fb lists.
                If Press.IsNotZero And FEA.IsPressure Then
                    Dim fa As List(Of Double) = ActStressPerLoad.List_fa
                    Dim fb As List(Of Double) = ActStressPerLoad.List_fb

                    StressCheck.Add(Riser.Pressures.PressureStress(TOCLevel + 1, RiserType, FEA, Load, fa, fb, WorstRisStresses))
                End If

            End If
        Next

        Dim Result_Collection As New ClsOutput_Collection

        ' Lift analysis returns only the per-combination tables; otherwise the worst-case summary
        ' comes first, then the per-combination tables, then the pressure checks.
        If IsLiftAnal Then
            Result_Collection.Add(StressTable)
        Else
            Dim TOC_Entry As String = $"{RiserName}Compressive Stress Summary"
            Dim Title_Line1 As String = $"{RiserName}Compressive Stresses per {CodeDesc}, Worst Case"

            Result_Collection.Add(Actual_Stress_Table(TOCLevel, TOC_Entry, Title_Line1, "Highest Unity ratios and the load case that produces it.", ActStress, IsLiftAnal, True))
            Result_Collection.Add(StressTable)
            Result_Collection.Add(StressCheck)
        End If

        ' The overall result comes from the worst-case collection.
        Return New OutputResult(Result_Collection.With, ActStress.Result)

    End Function

    ''' <summary>
    ''' Turns a stress collection into one report table: forces become kips, moments kip-ft and
    ''' stresses ksi, matching the column units. The load column is shown only when ShowLoadcase is
    ''' set, and the result column only when not lifting.
    ''' </summary>
    Private Function Actual_Stress_Table(ByVal _TOCLevel As Integer,
                                         ByVal TOC_Entry As String,
                                         ByVal Title_Line1 As String,
                                         ByVal Title_Line2 As String,
                                         ByVal ActStress As ClsActual_STS_Collection,
                                         ByVal LiftAnal As Boolean,
                                         ByVal ShowLoadcase As Boolean) As ClsOutput_Collection
        Dim Elevation As New List(Of Object)
        Dim Shear As New List(Of Object)
        Dim Moment As New List(Of Object)
        Dim Vertical As New List(Of Object)
        Dim fa As New List(Of Object)
        Dim fb As New List(Of Object)
        Dim fc As New List(Of Object)
        Dim Scl_Eqn As New List(Of Object)
        Dim Scc As New List(Of Object)
        Dim Scl As New List(Of Object)
        Dim Sbl As New List(Of Object)
        Dim Case1 As New List(Of Object)
        Dim Case2 As New List(Of Object)
        Dim Case3 As New List(Of Object)
        Dim Case4 As New List(Of Object)
        Dim Results As New List(Of Object)
        Dim LoadNum As New List(Of Integer)

        For i As Integer = 0 To ActStress.Count - 1
            Dim ActStress_Element As ClsActual_STS = ActStress(i)
            With ActStress_Element
                Elevation.Add(.ElBot)
                Shear.Add(.Shear / 1000.0#)
                ' Moment is divided by 12000: 12 for inch to foot and 1000 for pound to kip.
                Moment.Add(.Moment / 12000.0#)
                Vertical.Add(.Vertical / 1000.0#)
                fa.Add(.Fa / 1000.0#)
                fb.Add(.Fb / 1000.0#)
                fc.Add(.Fc / 1000.0#)
                Scl_Eqn.Add(.Scl_Eqn)
                Scc.Add(.Scc / 1000.0#)
                Scl.Add(.Scl / 1000.0#)
                Sbl.Add(.Sbl / 1000.0#)
                Case1.Add(.Case1)
                Case2.Add(.Case2)
                Case3.Add(.Case3)
                Case4.Add(.Case4)
                Results.Add(.Result)
                LoadNum.Add(.LoadNum)
            End With
        Next
        Dim Param_fa As New Parameter(Html.Subscript("f", "a"), $"Axial Compressive Stress")
        Dim Param_fb As New Parameter(Html.Subscript("f", "b"), $"Bending Stress")
        Dim Param_fc As New Parameter(Html.Subscript("f", "c"), $"Circumferential Stress")
        Dim Param_Scc As New Parameter(Html.Subscript("S", "cc"), $"Allowable Circumferential Stress")
        Dim Param_Scl As New Parameter(Html.Subscript("S", "cl"), $"Allowable Compressive Stress")
        Dim Param_Sbl As New Parameter(Html.Subscript("S", "bl"), $"Allowable Bending Compressive Stress")

        Dim Param_Case1 As New Parameter("Case 1", $"{Param_fa.Parameter}/{Param_Scl.Parameter}")
        Dim Param_Case3 As New Parameter("Case 3", $"{Param_fc.Parameter}/{Param_Scc.Parameter}")
        Dim Param_Case4 As New Parameter("Case 4", Html.Superscript($"({Param_fa.Parameter}+{Param_fb.Parameter})/{Param_Sbl.Parameter} + ({Param_fc.Parameter}/{Param_Scc.Parameter})", "2"))

        Dim Tbl As New ZalsaDex.Reports.Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        If LiftAnal Then
            ' For lift the elevation column carries the printed top elevation, so its header does
            ' not say Bot.
            Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevation)
            Tbl.Cols.AddCol("Shear", "", PublicUnits.Unit.Force.Kip_KN, 2, 1, Shear)
        Else
            Tbl.Cols.AddCol("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevation)
            Tbl.Cols.AddCol("Shear", "", PublicUnits.Unit.Force.Kip_KN, 2, 1, Shear)
        End If

        Tbl.Cols.AddCol("Vert", "", PublicUnits.Unit.Force.Kip_KN, 2, 1, Vertical)
        Tbl.Cols.AddCol("Moment", "", PublicUnits.Unit.Moment.Kft_KNm, 2, 1, Moment)

        Tbl.Cols.AddCol(Param_fa.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, fa)
        Tbl.Cols.AddCol(Param_fb.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, fb)
        Tbl.Cols.AddCol(Param_fc.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places3, 2, 1, fc)
        Tbl.Cols.AddCol("Eqn", "", PublicUnits.Unit.String, 2, 1, Scl_Eqn)
        Tbl.Cols.AddCol(Param_Scc.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places3, 2, 1, Scc)
        Tbl.Cols.AddCol(Param_Scl.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Scl)
        Tbl.Cols.AddCol(Param_Sbl.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Sbl)

        ' Case2 is not given a column; the note below states the reason.
        Tbl.Cols.AddCol("Case", "1", PublicUnits.Unit.Unity.Places3, 2, 1, Case1)
        Tbl.Cols.AddCol("Case", "3", PublicUnits.Unit.Unity.Places3, 2, 1, Case3)
        Tbl.Cols.AddCol("Case", "4", PublicUnits.Unit.Unity.Places3, 2, 1, Case4)
        If ShowLoadcase Then Tbl.Cols.AddInteger(LoadNum, "Load", "Case")
        If Not LiftAnal Then Tbl.Cols.AddCol("Result", "", PublicUnits.Unit.String, 1, 1, Results)

        Tbl.Notes.AddLine({"Moment= Moment due to Lateral Load + Vertical * Eccentricity due to Breach"})

        Tbl.Notes.Add2Col(Param_fa, Param_fb, Param_fc, Param_Scc, Param_Scl, Param_Sbl, Param_Case1, Param_Case3, Param_Case4)

        Tbl.Notes.AddLine({$"*If Section Is governed by AISC, Then Case1 = {Param_fa}/{Param_Scl} + {Param_fb}/{Param_Sbl}"})
        Tbl.Notes.AddLine({"Case value are a maximum Of unity, Case 2 Not checked since Case 4 always higher."})

        Actual_Stress_Table = Tbl.Output(Nothing, True)

    End Function

    ''' <summary>
    '''  Find_Worst_Act_Stress compares the old compressive stress with one just calculated to find out which is higher.
    ''' </summary>
    ''' <param name="OldActStress"></param>
    ''' <param name="NewActStress"></param>
    ''' <returns>The larger of the input (compressive stresses relevant to Mecalog)</returns>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_STS, ByVal NewActStress As ClsActual_STS) As ClsActual_STS
        'This is the code that reports the maximum actual comp stress
        Dim worst_stress As Double = OldActStress.WorstRatio(Nothing)
        Dim Current_ratio As Double = NewActStress.WorstRatio(Nothing)

        ' The new entry is cloned before being kept, so the caller's object is never the stored
        ' one.
        If Current_ratio > worst_stress Then OldActStress = NewActStress.Clone
        Return OldActStress
    End Function

#End Region

#Region "Allowable Stresses"

    ''' <summary>
    ''' Computes allowable stresses for every element and fills the hot and/or cold collection that
    ''' ActualStresses later indexes. Self-supporting stacks take one pass, guyed stacks take two
    ''' (hot then cold), and lift analysis makes every pass cold. Each pass emits two report tables.
    ''' </summary>
    Public Overrides Function AllowableStresses(ByVal TOCLevel As Integer) As ClsOutput_Collection

        Dim Result_Collection As New ClsOutput_Collection
        Dim MaxHotCold As Integer

        'Need to determine if Guyed stack
        If RiserSelected.GuySys.NumGuys > 0 Then    'Guyed stack
            MaxHotCold = 1
        Else        'self supporting stack
            MaxHotCold = 0
        End If


        For k As Integer = 0 To MaxHotCold

            ' The first pass is hot unless lifting; the second pass, run only for guyed stacks, is
            ' always cold.
            Dim IsHot As Boolean = IsLiftAnal = False AndAlso k = 0

            ' The target collection is cleared before refilling, so repeated runs do not append
            ' duplicate entries.
            If IsHot Then
                AllowablesHot.Clear()
            Else
                AllowablesCold.Clear()
            End If

            Dim D As New List(Of Double)
            Dim t As New List(Of Double)
            Dim Fy As New List(Of Double)
            Dim E As New List(Of Double)
            Dim Elevation As New List(Of Object)
            Dim Leffective As New List(Of Object)
            Dim Lsr_List As New List(Of Object)
            Dim Td As New List(Of Object)
            Dim FoE_28 As New List(Of Object)
            Dim FOE_10 As New List(Of Object)
            Dim KFac As New List(Of Object)
            Dim Y As New List(Of Object)
            Dim Leor As New List(Of Object)
            Dim Ks As New List(Of Object)
            Dim Eqn As New List(Of Object)
            Dim Scc As New List(Of Object)
            Dim Scl As New List(Of Object)
            Dim Sbl As New List(Of Object)

            For i As Integer = 0 To RisElems.Count - 1
                Dim RisElem As ClsRisElem = RisElems(i)

                ' Thickness uses IsCorroded, while yield and modulus come from the hot or cold
                ' material values for this pass.
                Dim Thk As Double = RisElem.Thick(IsCorroded)
                Dim Dia As Double = RisElem.OD
                Dim FY_Double As Double = RisElem.Fy(IsHot)
                Dim E_Double As Double = RisElem.E(IsHot)

                Dim Allow_STS As New ClsAllow_STS

                'Column   1
                D.Add(Dia * 12.0#)

                'Column  2
                t.Add(Thk)

                'Column 3
                Fy.Add(FY_Double / 1000.0#)

                'Column 4
                E.Add(E_Double / 1000.0#)

                ' Example used below: Fy 36000, E 29,000,000, t 0.5 in, D 60 in gives Fy/E ≈
                ' 0.001241, 10•Fy/E ≈ 0.01241, 2.8•Fy/E ≈ 0.003476 and t/D ≈ 0.00833, which lies
                ' in the middle band.
                With Allow_STS

                    'Td is the thickness/diameter
                    .Td = Thk / (Dia * 12.0#)

                    '10(Fy/E)
                    .FoE10 = 10.0# * FY_Double / E_Double

                    '2.8(Fy/E)
                    .FoE28 = 2.8 * FY_Double / E_Double

                    'Column 14   K
                    If .Td <= .FoE10 And .Td > .FoE28 Then
                        ' Only for the middle band of t/D; with the example numbers K ≈ 0.250 +
                        ' 0.465 − 0.156 ≈ 0.559. A non-positive K is replaced by 1.
                        .K = 1.68 * FY_Double * Dia * 12.0# / (E_Double * Thk) + 0.465 - 0.0232 * E_Double * Thk / (FY_Double * Dia * 12.0#)
                        '***  Checking the K value for the limits =0 =1
                        If .K <= 0.0 Then .K = 1.0#
                    Else
                        ' Outside the middle band K is 1.
                        .K = 1.0#
                    End If

                    ' Lsr and OD are both in feet, so their ratio has no units; Lsr is floored at
                    ' 1 so a zero spacing cannot divide by zero.
                    .Scc = 1.3 * E_Double * .K * (.Td ^ 1.5) / (System.Math.Max(1.0#, RisElem.Lsr) / Dia)

                    Dim RoG As Double = RisElem.RadOfGyration(IsCorroded)
                    ' Effective length is converted from feet to inches before dividing by the
                    ' radius of gyration.
                    .Leor = RisElem.Leff * 12 / RoG

                    Dim DiaIn As Double = Dia * 12.0#
                    ' SF is 1 here, so the stored allowables are unfactored; ActualStresses
                    ' divides by each combination's factor.
                    Dim SF As Double = 1.0#

                    'Y is a dimensionless parameter used to asses Long Comp Stress
                    If .Leor > 60.0# Then
                        ' Y drops below 1 for slender shells; for example Leff/r 120 gives
                        ' 21600/(18000 + 14400) ≈ 0.667.
                        .Y = 21600.0# / (18000.0# + .Leor ^ 2)
                    ElseIf .Leor <= 60.0# Then
                        .Y = 1.0#
                    End If
                    Dim YFac As Double = .Y

                    ' With the example numbers Ks ≈ ((0.01241 − 0.00833)/0.00894)^2 ≈ 0.208.
                    .Ks = ((10.0# * FY_Double / E_Double - Thk / DiaIn) / (7.2 * FY_Double / E_Double)) ^ 2
                    ' The same t/D as before, since DiaIn equals Dia•12.
                    .Td = Thk / DiaIn

                    If .Td > .FoE28 And .Td <= .FoE10 Then
                        ' Middle band: with the example numbers Scl ≈ 36000 × (1 − 0.0625) × Y ≈
                        ' 33750 × Y; Sbl is the same value without Y.
                        .Scl = FY_Double * (1.0# - .Ks * 0.3) * YFac / SF
                        .Sbl = FY_Double * (1.0# - .Ks * 0.3) * 1.0# / SF
                        .Scl_Eqn = "4.10"
                    ElseIf .Td <= .FoE28 Then
                        ' Thin shells, t/D at or below 2.8•Fy/E: for example t 0.25 in and D 120
                        ' in give Scl = 29e6 × 0.25 × Y / 480 ≈ 15100 × Y.
                        .Scl = E_Double * Thk * YFac / (4.0# * DiaIn * SF)
                        .Sbl = E_Double * Thk * 1.0# / (4.0# * DiaIn * SF)
                        .Scl_Eqn = "4.9"
                    Else
                        ' Shells thicker than 10•Fy/E take AISC allowables, which ActualStresses
                        ' uses without dividing by the factor of safety.
                        Dim AISC_Allow As New ClsAISCAllow With {.ASD = ASD}
                        AISC_Allow.Calc_AISC_Cylinder(RisElem, RisElems, IsCorroded, IsHot)
                        .Leor = RisElem.Leff * 12 / RoG
                        .Scl = AISC_Allow.FaAllow
                        .Scl_Eqn = "AISC"
                        .Sbl = AISC_Allow.FbAllow
                    End If

                    ' Under negative pressure the longitudinal allowable is capped by the
                    ' element's hot or cold allowable for this pass.
                    If RisElem.Press < 0.0# Then
                        Dim AllowPress As Double
                        If IsHot Then
                            AllowPress = RisElem.AllowH
                        Else
                            AllowPress = RisElem.AllowC
                        End If
                        If .Scl > AllowPress Then .Scl = AllowPress
                    End If

                    '***  Column 1 Elevation
                    Elevation.Add(RisElem.Elevation + RisElems.Elev_Adj)

                    '*  Actual Unsupported length of Shell from STS
                    Leffective.Add(RisElem.Leff)

                    '*  Max distance between Stiffeners.
                    Lsr_List.Add(RisElem.Lsr)

                    'Here, Td is entered for comparison of Fy/E ratios with t/D.
                    Td.Add(.Td)

                    Y.Add(.Y)

                    'Actual Slenderness Ratio in Longitudinal Direction
                    Leor.Add(.Leor)

                    Ks.Add(.Ks)

                    Scc.Add(.Scc / 1000.0#)

                    Scl.Add(.Scl / 1000.0#)

                    Eqn.Add(.Scl_Eqn)

                    Sbl.Add(.Sbl / 1000.0#)

                    FoE_28.Add(.FoE28)
                    FOE_10.Add(.FoE10)

                    KFac.Add(.K)
                End With

                ' Entries are added in RisElems order, so their index matches the element index
                ' ActualStresses uses.
                Allowables(IsHot).Add(Allow_STS)
            Next

            Dim Param_Leff As New Parameter(Html.Subscript("L", "e"), $"Effective length of Stack")
            Dim Param_Lsr As New Parameter(Html.Subscript("L", "sr"), $"Effective Dist between Stiff rings*")
            Dim Param_Thk As New Parameter("t", $"Corroded Thickness of Stack")
            Dim Param_Dia As New Parameter("D", $"Outer Diameter of Stack")
            Dim Param_Fyk As New Parameter(Html.Subscript("F", "y"), $"Hot Yield Stress of Stack")
            Dim Param_E As New Parameter("E", $"Hot Modulus of Elasticity of Stack")
            Dim Param_Y As New Parameter("Y", $"Coefficient for Long Comp Stress")
            Dim Param_RoG As New Parameter("r", $"Radius of Gyration")
            Dim Param_KFac As New Parameter(Html.Subscript("K", "s"), $"Factor for Long Comp Stress")
            Dim Param_Scc As New Parameter(Html.Subscript("S", "cc"), $"Allow Circumferential Stress (Eqn 4-13)")
            Dim Param_Scl As New Parameter(Html.Subscript("S", "cl"), $"Allow Longitudinal Compress stress")
            Dim Param_Sbl As New Parameter(Html.Subscript("S", "bl"), $"Allow Long Comp and Bending (Y = 1)")

            Dim Param_Eqn As New Parameter("Eqn", $"Equation used for {Param_Scl} & {Param_Sbl}")

            ' The subtitle records that these values use FS = 1.
            Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Allowable Stress Summary {IsHot.ToString_IsHot}", $"{RiserName}Allowable Stress Summary per {CodeDesc} {IsHot.ToString_IsHot}", "FS = 1 for this summary, but each Load Combination uses the FS entered by user", False, True, True)
            Tbl.Cols.AddCol("Top", "Elev", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevation)
            Tbl.Cols.AddDouble(Param_Dia.Parameter, "", PublicUnits.Unit.Length.In_mm_Flex, D)
            Tbl.Cols.AddDouble(Param_Thk.Parameter, "", PublicUnits.Unit.Length.In_mm_Flex, t)
            Tbl.Cols.AddDouble(Param_Fyk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Fy)
            Tbl.Cols.AddDouble(Param_E.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places0, E)
            Tbl.Cols.AddCol(Param_Leff.Parameter, "", PublicUnits.Unit.Length.Ft_m_Flex, 2, 1, Leffective)
            Tbl.Cols.AddCol(Param_Lsr.Parameter, "", PublicUnits.Unit.Length.Ft_m_Flex, 2, 1, Lsr_List)
            Tbl.Cols.AddCol(Param_Thk.Parameter & "/D", "", PublicUnits.Unit.None.Places4, 2, 1, Td)
            Tbl.Cols.AddCol("2.8•", $"{Param_Fyk.Parameter}/E", PublicUnits.Unit.None.Places4, 2, 1, FoE_28)
            Tbl.Cols.AddCol("10•", $"{Param_Fyk.Parameter}/E", PublicUnits.Unit.None.Places4, 2, 1, FOE_10)
            Tbl.Cols.AddCol(Param_Y.Parameter, "", PublicUnits.Unit.None.Places2, 2, 1, Y)
            Tbl.Cols.AddCol(Param_Leff.Parameter & "/r", "", PublicUnits.Unit.None.Places1, 2, 1, Leor)
            Tbl.Cols.AddCol(Param_KFac.Parameter, "", PublicUnits.Unit.None.Places2, 2, 1, Ks)
            Tbl.Cols.AddCol("K", "", PublicUnits.Unit.None.Places2, 2, 1, KFac)

            Result_Collection.Add(Tbl.Output(Nothing, True))

            Dim Tbl_two As New Reports.Add.ClsTableData(Me, TOCLevel, "", Nothing, "", False, False, True)
            Tbl_two.Cols.AddCol("Top", "Elev", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevation)
            Tbl_two.Cols.AddCol("Eqn", "", PublicUnits.Unit.String, 1, 1, Eqn)
            Tbl_two.Cols.AddCol(Param_Scc.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Scc)
            Tbl_two.Cols.AddCol(Param_Scl.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Scl)
            Tbl_two.Cols.AddCol(Param_Sbl.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Sbl)

            Tbl_two.Notes.Add2Col(Param_Leff, Param_Lsr, Param_Thk, Param_Dia, Param_Fyk, Param_E, Param_Y, Param_RoG, Param_KFac, Param_Scc, Param_Scl, Param_Sbl, Param_Eqn)
            Tbl_two.Notes.AddLine({$"* {Lsr(Nothing)} considers 1/2 of distance above and below the stiffener to the next stiffer.  If no stiffener above, then length from top of stack to stiffener is used for the tributary length above the ring."})

            ' The AISC explanation is added at most once per pass, when any element uses AISC.
            For j As Integer = 0 To Allowables(IsHot).Count - 1
                Dim Allow_STS As ClsAllow_STS = Allowables(IsHot)(j)

                If Allow_STS.Scl_Eqn = "AISC" Then
                    Tbl_two.Notes.AddLine({$"Eqn = Equation used for Scl, if 'AISC' is indicated then t/D exceeds 10•{Param_Fyk}/E and STS"})
                    Tbl_two.Notes.AddLine({$"     refers to American Institute of Steel Construction (AISC 360-05).  For this case, "})
                    Tbl_two.Notes.AddLine({$"     the {Param_Scl} column refers to the allowable compressive stress per Chapter E and the"})
                    Tbl_two.Notes.AddLine({$"     the {Param_Sbl} column refers to the allowable flexure stress per Chapter F.  The Factor"})
                    Tbl_two.Notes.AddLine({$"     of safety (SF) is not applicable, since the safety factors follow AISC."})
                    Tbl_two.Notes.AddLine({$"     especially for cantilever section at top of stack, so we use 1•Length."})
                    Exit For
                End If
            Next

            Result_Collection.Add(Tbl_two.Output(Nothing, True))

        Next

        AllowableStresses = Result_Collection

    End Function

#End Region

#Region "Other Checks"

    ''' <summary>
    ''' Stiffness Check on individual stiffening rings per STS 4-7.4.3
    ''' </summary>
    ''' <param name="TOCLevel"></param>
    Public Overrides Function StiffeningRingStatic(ByVal TOCLevel As Integer) As OutputResult

        Dim Output As New ClsOutput_Collection

        ' These intermediates are Single, so the Double results assigned to them are stored at
        ' single precision.
        Dim DeltaMz As Single
        Dim FccStiff As Single
        Dim DeltaAo As Single
        Dim DeltaFo As Single
        Dim RatioI As Single
        Dim RatioArea As Single
        Dim RatioS As Single
        Dim RatioMax As Single

        Dim FS As New Units.Dimensionless(Me, "FS", $"Factor of  Safety ({If(ASD, "ASD", "LRFD")} Design)", Nothing, PublicConst.Sign.Signed)
        ' The factor of safety is 1.5 for ASD and 1.0 otherwise; it multiplies the required
        ' inertia and section modulus.
        FS.SetDefaultValue = Units.Dimensionless.From.Places3(If(ASD, 1.5#, 1.0#))

        ' With one ring or none, a header and note are returned with a NEUTRAL result and no ring
        ' table.
        If RiserStiffRings.Count <= 1 Then
            Output.AddHdr(TOCLevel, $"{RiserName}Stiffening Rings Static Analysis", $"{RiserName}Summary of Stiffening Static Analysis", $"per {CodeDesc}", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12.0#, General.HTMLFontStyle.Bold)
            Output.AddBlank()

            Output.AddLine("In order to perform a stiffening ring analysis the stack needs a minimum of 2 stiffening", Nothing, System.Windows.HorizontalAlignment.Left, 12.0#, General.HTMLFontStyle.Regular)
            Output.AddLine("rings.  Table 4.4.7-1 specified the minimum stiffening ring requirements, but in this ", Nothing, System.Windows.HorizontalAlignment.Left, 12.0#, General.HTMLFontStyle.Regular)
            Output.AddLine("design the designer has determined that stiffening rings are not required.  ", Nothing, System.Windows.HorizontalAlignment.Left, 12.0#, General.HTMLFontStyle.Regular)
            Output.AddBlank()
            Return New OutputResult(Output, "NEUTRAL")

        End If

        Dim stype As New List(Of Object)
        Dim SR_Elev As New List(Of Object)
        Dim Lsr_List As New List(Of Object)
        Dim fcc As New List(Of Object)
        Dim As_p As New List(Of Object)
        Dim ASReqd As New List(Of Object)
        Dim Is_p As New List(Of Object)
        Dim ISReqd As New List(Of Object)
        Dim Ss_p As New List(Of Object)
        Dim SSReqd As New List(Of Object)
        Dim RatioTot As New List(Of Object)
        Dim FS_List As New List(Of Object)
        Dim D As New List(Of Object)
        Dim Fy_Min As New List(Of Object)
        Dim E_Min As New List(Of Object)
        Dim Pressure As New List(Of Object)
        Dim Lsr_above As New List(Of Object)
        Dim Lsr_below As New List(Of Object)
        Dim Result_Collection As New List(Of String)
        Dim Stiff_ID As New List(Of Integer)

        Dim Config_IsHot As Boolean = Config.IsHot

        If RiserStiffRings.Count = 0 Then Return Nothing

        For i As Integer = 0 To RiserStiffRings.Count - 1
            Dim stiffidx As Integer = i + 1
            Stiff_ID.Add(stiffidx)

            Dim RiserStiff As RiserStiffeningRing = RiserStiffRings(i)

            Dim StiffElev As Double = RiserStiff.Elevation
            ' The first ring uses its own elevation; every later ring uses the elevation of the
            ' ring below it.
            Dim StiffElev_Below As Double = If(i = 0, StiffElev, RiserStiffRings(i - 1).Elevation)
            Dim RisAtStiffElev As ClsRisElem
            Dim RisAtStiffElevIdx As Integer

            ' The element found at that lower elevation supplies the modulus and OD for the
            ' allowable ring stress; the last element is used when none is found.
            RisAtStiffElev = RisElems.FindElem(StiffElev_Below)

            If RisAtStiffElev Is Nothing Then RisAtStiffElev = RisElems(RisElems.Count - 1)

            If StiffElev < ElevationHelper.StackHtGlobal AndAlso StiffElev.IsNotEqual(ElevationHelper.StackHtGlobal, 0.01) Then
                ' Below the stack top, the index is one less than the element index at the ring
                ' elevation, clamped at 0; at or above the top it is 0.
                RisAtStiffElevIdx = Math.Max(RisElems.FindElevIndex(StiffElev) - 1, 0)
            Else
                RisAtStiffElevIdx = 0
            End If

            Dim Max_ODofSection As Double = 0.0#
            Dim Min_EofSection As Double = 9.0E+99
            Dim Min_FyofSection As Double = 9.0E+99

            ' At either end of the stack only one element is considered; otherwise the element at
            ' the index and the one above it are scanned for the largest OD and the smallest Fy
            ' and E.
            If RisAtStiffElevIdx = RisElems.Count - 1 Then
                Dim Elem As ClsRisElem = RisElems(RisElems.Count - 1)
                If Elem.OD > Max_ODofSection Then Max_ODofSection = Elem.OD 'Needed for the Stack top Insertion Hub, which only impacts the top section over a very short hgt
                If Elem.Fy(Config_IsHot) < Min_FyofSection Then Min_FyofSection = Elem.Fy(Config_IsHot)
                If Elem.E(Config_IsHot) < Min_EofSection Then Min_EofSection = Elem.E(Config_IsHot)
            ElseIf RisAtStiffElevIdx = 0 Then
                Dim Elem As ClsRisElem = RisElems(0)
                If Elem.OD > Max_ODofSection Then Max_ODofSection = Elem.OD
                If Elem.Fy(Config_IsHot) < Min_FyofSection Then Min_FyofSection = Elem.Fy(Config_IsHot)
                If Elem.E(Config_IsHot) < Min_EofSection Then Min_EofSection = Elem.E(Config_IsHot)
            Else
                For RisIndex As Integer = RisAtStiffElevIdx To RisAtStiffElevIdx + 1
                    Dim Elem As ClsRisElem = RisElems(RisIndex)
                    If Elem.OD > Max_ODofSection Then Max_ODofSection = Elem.OD
                    If Elem.Fy(Config_IsHot) < Min_FyofSection Then Min_FyofSection = Elem.Fy(Config_IsHot)
                    If Elem.E(Config_IsHot) < Min_EofSection Then Min_EofSection = Elem.E(Config_IsHot)
                Next
            End If

            D.Add(Max_ODofSection * 12.0#)
            Fy_Min.Add(Min_FyofSection / 1000.0#)
            E_Min.Add(Min_EofSection / 1000.0#)

            With RiserStiff

                SR_Elev.Add(.Elevation + RisElems.Elev_Adj)
                stype.Add(.Stiff_Ring_ID)

                'Allowable circumferential stress in the stiffener
                FccStiff = 1.0# / .SectProp(True).Comb_Area * (RisAtStiffElev.E(Config_IsHot) * .SectProp(True).Comb_Iy / (RisAtStiffElev.OD * 12.0#) ^ 2) * (2.0# / 3.0#)

                'Wind pressure at the stiffener
                Dim WindPressFz As Double = WindPress(RisAtStiffElevIdx)

                'Mom of Inertia Reqd
                DeltaAo = StaticRingQzFactor * WindPressFz * (.Stiffener_Spacing * 12.0#) * (Max_ODofSection * 12.0#) ^ 3 * FS / (3456.0# * Min_EofSection)

                'Area Reqd
                DeltaFo = StaticRingQzFactor * WindPressFz * (.Stiffener_Spacing * 12.0#) * (Max_ODofSection * 12.0#) / (288.0F * FccStiff)

                'Section Modulus Reqd
                DeltaMz = StaticRingQzFactor * WindPressFz * (Max_ODofSection * 12.0#) ^ 2 * (.Stiffener_Spacing * 12.0#) * FS / (1830.0# * Min_FyofSection)

                ASReqd.Add(DeltaFo)
                ISReqd.Add(DeltaAo)
                SSReqd.Add(DeltaMz)

                'Combined properties of stiffener and shell
                As_p.Add(.SectProp(True).Comb_Area)
                Is_p.Add(.SectProp(True).Comb_Iy)
                Ss_p.Add(.SectProp(True).Comb_Sy)

                fcc.Add(FccStiff / 1000.0F)

                ' Ring spacing is converted from feet to inches for the parameters table.
                Dim ElevMax As Double = RiserStiff.Stiffener_Spacing
                Lsr_List.Add(ElevMax * 12.0#)
                Lsr_above.Add(RiserStiff.Stiffener_Spacing_Above * 12.0#)
                Lsr_below.Add(RiserStiff.Stiffener_Spacing_Below * 12.0#)
                FS_List.Add(FS.Value)
                Pressure.Add(WindPressFz)

                ' Each ratio is required over provided, so a value below 1 means the ring has
                ' spare capacity.
                RatioArea = DeltaFo / .SectProp(True).Comb_Area
                RatioI = DeltaAo / .SectProp(True).Comb_Iy
                RatioS = DeltaMz / .SectProp(True).Comb_Sy

                RatioTot.Add(Math.Max(Math.Max(RatioArea, RatioI), RatioS))

                ' Picks the same maximum as RatioTot, checking area, then inertia, then section
                ' modulus.
                If RatioArea >= RatioI And RatioArea >= RatioS Then
                    RatioMax = RatioArea
                ElseIf RatioI >= RatioArea And RatioI >= RatioS Then
                    RatioMax = RatioI
                Else
                    RatioMax = RatioS
                End If

                ' Pass needs the largest ratio strictly below 1; exactly 1 fails.
                Result_Collection.Add(If(RatioMax < 1.0F, "Pass", "FAIL"))

            End With

        Next
        Dim Param_Lsr_above As New Parameter(Html.Subscript("L", "above"), $"Distance above stiffener that is tributary to this stiffener")
        Dim Param_Lsr_below As New Parameter(Html.Subscript("L", "below"), $"Distance below stiffener that is tributary to this stiffener")
        Dim Param_Lsr As New Parameter(Html.Subscript("L", "s"), $"Total length tributary to this stiffener: {Param_Lsr_above}+{Param_Lsr_below}")
        Dim Param_Fy_min_bet_srings As New Parameter(Html.Subscript("F", "y_min"), $"Minimum Yield stress that occurs between stiffening rings")
        Dim Param_E_min_bet_srings As New Parameter(Html.Subscript("E", "min"), $"Minimum modulus of Elasticity that occurs between stiffening rings")
        Dim Param_Qz As New Parameter(Html.Subscript("q", "z"), $"Wind pressure at stiffener elevation")
        Dim Param_Thk_Ris As New Parameter(Html.Subscript("T", "stk"), $"Thickness of Stack Shell")
        Dim Param_Dia_Max As New Parameter(Html.Subscript("OD", "max"), $"Maximum OD of stack that exists between stiffening rings")
        Dim Param_fccs As New Parameter(Html.Subscript("S", "ccs"), $"Allowable circumferential stress In stiffener")

        Dim Param_Lsr1 As New Parameter(Html.Subscript("L", "s"), $"Sum Of 1/2 Of Distances On Each side Of Stiffening Ring")
        Dim Param_As_p As New Parameter(Html.Subscript("A", "s+p"), $"Combined area Of Stiffener And Shell (Width = 8•{Param_Thk_Ris})")
        Dim Param_Is_p As New Parameter(Html.Subscript("I", "s+p"), $"Combined Moment Of Inertia Of Stiffener And Shell (Width = 8•{Param_Thk_Ris})")
        Dim Param_Ss_p As New Parameter(Html.Subscript("S", "s+p"), $"Combined Section Modulus Of Stiffener And Shell (Width = 8•{Param_Thk_Ris})")
        Dim Param_As_reqd As New Parameter(Html.Subscript("A", "reqd"), $"Req'd Area")
        Dim Param_Is_reqd As New Parameter(Html.Subscript("I", "reqd"), $"Req'd Mom of Inertia")
        Dim Param_Ss_reqd As New Parameter(Html.Subscript("S", "reqd"), $"Req'd Sec Modulus")

        Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}Circumferential Stiffening Rings per STS", $"{RiserName}Summary Of Circumferential Stiffening Rings", $"Check Stiffening Rings per {CodeDesc}", False, True, True)

        Tbl.Cols.AddInteger(Stiff_ID, "Num", "")
        Tbl.Cols.AddCol("Stiffener Type", "", PublicUnits.Unit.String, 0, 0, stype)
        Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, SR_Elev)
        Tbl.Cols.AddCol(Param_fccs.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, fcc)
        Tbl.Cols.AddCol(Param_As_p.Parameter, "", PublicUnits.Unit.Area.In_Cm, 2, 1, As_p)
        Tbl.Cols.AddCol(Param_As_reqd.Parameter, "", PublicUnits.Unit.Area.In_Cm, 2, 1, ASReqd)
        Tbl.Cols.AddCol(Param_Is_p.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, Is_p)
        Tbl.Cols.AddCol(Param_Is_reqd.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, ISReqd)
        Tbl.Cols.AddCol(Param_Ss_p.Parameter, "", PublicUnits.Unit.Volume.In_Cm, 2, 1, Ss_p)
        Tbl.Cols.AddCol(Param_Ss_reqd.Parameter, "", PublicUnits.Unit.Volume.In_Cm, 2, 1, SSReqd)
        Tbl.Cols.AddCol("Unity", "", PublicUnits.Unit.Unity.Places3, 1, 1, RatioTot)
        Tbl.Cols.AddResults(Result_Collection, "Result", "")

        Tbl.Notes.Add(Param_Thk_Ris, Param_Lsr1, Param_As_p, Param_Is_p, Param_Ss_p, Param_fccs, Param_As_reqd, Param_Is_reqd, Param_Ss_reqd, FS)

        ' The note depends on whether cones are treated as stiffeners.
        If TreatConesAsStiffeners Then
            Tbl.Notes.AddLine({$"Cones treated as stiffeners, with properties based upon 8•{Param_Thk_Ris} on each side of junction."})
        Else
            Tbl.Notes.AddLine({"Base of stack treated as a stiffener with properties considered of baseplate."})
        End If

        Output.Add(Tbl.Output(Nothing, True))

        ' A second table, one level deeper, lists the inputs behind each ring's required values.
        Dim Tbl_Par_stk As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{RiserName}Circumferential Stiffening Rings per STS Parameters", $"{RiserName}Summary Of Circumferential Stiffening Rings Parameters", $"Check Stiffening Rings per {CodeDesc}", False, True, True)
        Tbl_Par_stk.Cols.AddInteger(Stiff_ID, "Num", "")
        Tbl_Par_stk.Cols.AddCol("Stiffener Type", "", PublicUnits.Unit.String, 0, 0, stype)
        Tbl_Par_stk.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, SR_Elev)
        Tbl_Par_stk.Cols.AddCol(Param_Lsr_above.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Lsr_above)
        Tbl_Par_stk.Cols.AddCol(Param_Lsr_below.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Lsr_below)
        Tbl_Par_stk.Cols.AddCol(Param_Lsr.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Lsr_List)
        Tbl_Par_stk.Cols.AddCol(Param_Dia_Max.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, D)
        Tbl_Par_stk.Cols.AddCol(Param_Fy_min_bet_srings.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, Fy_Min)
        Tbl_Par_stk.Cols.AddCol(Param_E_min_bet_srings.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, 2, 1, E_Min)
        Tbl_Par_stk.Cols.AddCol(Param_Qz.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, Pressure)
        Tbl_Par_stk.Cols.AddCol(FS.Parameter, "", PublicUnits.Unit.None.Places3, 2, 1, FS_List)
        Tbl_Par_stk.Notes.Add(Param_Lsr_above, Param_Lsr_below, Param_Lsr, Param_Dia_Max, Param_Fy_min_bet_srings, Param_E_min_bet_srings, FS, Param_Qz)

        Output.Add(Tbl_Par_stk.Output(Nothing, True))

        ' The overall result combines all ring results.
        Return New OutputResult(Output, Result_Collection.ToResult)
    End Function

#End Region

End Class
