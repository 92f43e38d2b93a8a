' Runs the IS 6533 vortex-shedding check for a stack and turns any resonance into across-wind
' member loads and report output. Analysis sets up the wind speed, then runs Vortex once per stack
' arrangement, swapping Arrangement and DynMode on this object each pass. Vortex builds its report
' from parameter functions (Vcr, Qcr, Vz, Vlwr, Vupr and the per-element Z, H, D, Fe1, Phi, F1),
' which recompute from FEA, DynMode and the settings on every call. The shared StaticLoads and
' AlongLoads collections are refilled on each pass, so Analysis snapshots them into each
' arrangement by cloning.
Imports System.Windows.Media

<Serializable> Public Class ClsVortex_Indian : Inherits VortexBase : Implements IVortexStandard

#Region "Basic"

    Property Title As String = "Standard: Indian IS 6533 (Part 1)"
    ''' <summary>
    ''' The Title string supplies both the label and the description of this title entry.
    ''' </summary>
    Property TitleUI As New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String,
                                                                Title,
                                    "Indian IS 875 (Part 3): 1987 'Code of Practice for Design Loads for Buildings and Structures'",
                                    NameOf(TitleUI)) With {.Description = Title}
    ''' <summary>
    ''' Sets which inputs the UI shows and their order.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, ArrangementUI, SpacingUI, Custom_SUI, NumOfModes_VortexUI, ShowAllCases}
        End Get
    End Property
    ''' <summary>
    ''' Clears old errors, then checks NumOfModes_Vortex ≥ 2. For custom arrangements it also checks
    ''' that Custom_S lies between 0.1 and 0.3, and for group arrangements that Spacing is above 0.
    ''' Arrangement is matched case-insensitively by substring here.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ValueMeets(NameOf(NumOfModes_Vortex), NumOfModes_Vortex, ">=", 2, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)
        If Arrangement?.ToLower.Contains("custom") Then
            ValueMeets(NameOf(Custom_S), Custom_S, ">=", 0.1, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
            ValueMeets(NameOf(Custom_S), Custom_S, "<=", 0.3, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)
        End If
        If Arrangement?.ToLower.Contains("group") Then ValueMeets(NameOf(Spacing), Spacing, ">", 0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ' Raises change notifications on every entry so the UI shows the new error state.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    Property CodeName As String
    ''' <summary>
    ''' Set at the start of each Vortex run and read by Vlwr, by the report and by the wind-pressure
    ''' calculation.
    ''' </summary>
    Private Property Lined As Boolean
    ''' <summary>
    ''' Transverse force coefficient, fixed at 0.25 by the constructor. Fe1 multiplies it in, and it
    ''' fills the Cy table column.
    ''' </summary>
    Private Property Cy As Parameter
    Private Function Wind_Indian() As IStackWindIndian
        ' Any code other than "Code_Wind_Indian16" falls through to the Indian wind object, including
        ' non-Indian codes.
        Return If(Codes.Code_Wind = "Code_Wind_Indian16", Codes.Wind_Indian16, Codes.Wind_Indian)
    End Function

#End Region

#Region "New, Clone and FileIO"

    Sub New()
        Cy = New Parameter(Html.Subscript("C", "y"), "Coefficient of Transverse Force", 0.25, PublicUnits.Unit.None.Places3, "ENGLISH")
        Code_Vortex = "Code_Vortex_Indian"
        Header = "Vortex Indian"
    End Sub

    ''' <summary>
    ''' Copies CodeName here and leaves the shared vortex settings to CloneBase.
    ''' </summary>
    Function Clone() As ClsVortex_Indian
        Dim cln As New ClsVortex_Indian
        cln.CodeName = CodeName
        CloneBase(cln.With)
        Return cln.With
    End Function

    ''' <summary>
    ''' Reads or writes the four settings under keys prefixed "INDIAN.". The third argument of each
    ''' LineIO call is the default: a single stack, zero spacing, zero S and 2 modes.
    ''' </summary>
    Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO
        prefix &= "INDIAN."
        LineIO(prefix & "GROUP", Arrangement, "Single")
        LineIO(prefix & "SPACING", Spacing, 0.0)
        LineIO(prefix & "S", Custom_S, 0.0)
        LineIO(prefix & "NUMOFMODES_VORTEX", NumOfModes_Vortex, 2)
    End Sub

#End Region

    Function Analysis(_TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        Dim Output As New ClsOutput_Collection
        TOCLevel = _TOCLevel
        ' For wind codes other than the two Indian ones, the Indian wind object still needs a
        ' critical speed. It is converted from that object's Basis into its Vcr in mph before any
        ' arrangement is run.
        If Codes.Code_Wind <> "Code_Wind_Indian" And Codes.Code_Wind <> "Code_Wind_Indian16" Then
            With Codes.Wind_Indian
                .Vcr.mph.Value = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_Indian.Basis,
                                                                                                      "ENGLISH", GlobalVars.UnitsGlobal, Output, 0, "Vortex Shedding Wind Conversion")
            End With
        End If
        ' Without a dynamic mode there is nothing to analyse, so the caller gets Nothing rather
        ' than an empty collection.
        If DynMode Is Nothing Then
            Return Nothing
        Else
            StackArrangements = New StackArrangementCollection(Me.Arrangement, DynMode)
            Dim PrimaryArrangement = Me.Arrangement
            ' Each pass overwrites Arrangement on this object. After the loop the report
            ' (StackArrangementsOutput) restores the primary one.
            For Each SA In StackArrangements
                ' Vortex reads Arrangement and DynMode from this object, so each pass must set
                ' both before calling it.
                Me.Arrangement = SA.Arrangement : Me.DynMode = SA.DynMode
                Dim SAOutput = Me.Vortex
                With SA
                    .Header = SAOutput.Header
                    .Output = SAOutput.Output
                    ' Results and loads are cloned because the next pass clears and refills the
                    ' same StaticLoads and replaces AlongLoads and DynMode state. Without the
                    ' clones every arrangement would end up pointing at the last pass's data.
                    .DynMode = DynMode.Clone
                    .StaticLoads = StaticLoads.Clone
                    .FatigueLoads = FatigueLoads.Clone
                    .AlongLoads = AlongLoads.Clone
                End With
            Next
            Output.Add(StackArrangementsOutput(PrimaryArrangement))
            Return Output
        End If

    End Function

#Region " Code Specific Calcs "
    '5.2(c):  distance to the top of the stack

    Private Function StackHtm() As Double 'in 6533, all elevations are z from the top of the stack
        ' Converts the global stack height from feet to metres with the 0.304801 factor. The
        ' result is the elevation at which the design wind speed Vz is looked up.
        Return ElevationHelper.StackHtGlobal * 0.304801
    End Function

    ''' <summary>
    ''' Builds one arrangement's report and loads. It finds Vcr, compares it with the band from Vlwr
    ''' to Vupr and, only inside that band, computes the resonance forces per element. Those become
    ''' StaticLoads, and the along-wind pressure from the Indian wind object becomes AlongLoads.
    ''' Each route ends by recording its result on DynMode through SetResults.
    ''' </summary>
    Function Vortex() As StackArrangement
        Lined = GlobalValretroStack.StackSys?.IsLined()
        ' Clears the loads left by a previous arrangement or run, so only this pass's loads
        ' remain.
        AlongLoads.Clear() : StaticLoads.Clear()
        Dim VortexArrangement As New StackArrangement
        ' A missing or jointless mode is replaced by a new one sized to the element count. An
        ' empty mode shape gets one zero per element, so Phi(i) can index every element.
        If DynMode Is Nothing OrElse DynMode.Joints.Count = 0 Then
            DynMode = New ClsDynMode(FEA.RisElems.Count)
        ElseIf DynMode.NormalizedModeShapeList.Count = 0 Then
            DynMode.NormalizedModeShapeList = List_Create(0.0, FEA.RisElems.Count)
        End If

        VortexArrangement.Header.AddHdr(1, $"Vortex Shedding Analysis {DynMode.Description}",
                                           $"IS 6533(1) 1989 Vortex Shedding Analysis {DynMode.Description}", "Ref IS 6533(1) 1989",
                                           "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        VortexArrangement.Header.AddBlank()
        VortexArrangement.Output.Add({PublicConst.Blank, F, Bs, Dt, Sc, Vcr, Qcr})
        VortexArrangement.Output.AddBlank()
        Dim CheckResult As String = ""

        ' With strakes no resonance check or loads are made. The mode is recorded as passing with
        ' zero deflection, against the vortex tip-deflection limit for Dt.
        If DampCriteria.Vortex_Device = "Helical Strakes" Then 'devices to prevent vortex shedding
            VortexArrangement.Output.Add(DampCriteria.Strake_Disclaimer) 'interpretation:  only requirement is no resonance.  Deflection doesn't matter
            DynMode.SetResults(Bs, Units.Length.From.Feet(0), Codes.Deflection.MaxTipDefl_Vortex(Dt.Feet, ElevationHelper.StackHtGlobal), "PASS", Vcr, Nothing, Nothing, 0, "Pass: Strakes") 'we know it passes if strakes installed, but deflection doesn't matter
        Else
            VortexArrangement.Output.AddLine($"Check for Resonance:  [IS 6533: Pt 2, {Ref.Sec}8.4]", Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            VortexArrangement.Output.Add("Lined", "Is the Stack Lined", Lined.ToString, "METRIC", PublicUnits.Unit.String)
            VortexArrangement.Output.Add({Vz(StackHtm), Vupr, Vlwr})
            VortexArrangement.Output.AddBlank()
            Dim NeedsChecked As Boolean = False : Dim VcrCheckDesc As String = ""
            ' Example, unlined stack with Vz = 40 m/s: Vlwr = 0.33·40 = 13.2 and Vupr = 0.8·40 =
            ' 32. A Vcr of 15 m/s falls inside the band and triggers the Annex A check, while 12
            ' or 35 m/s would pass.
            If Vcr >= Vlwr And Vcr <= Vupr Then ' the stack does need checked and need to determine whether or not resonance can occur  
                VortexArrangement.Output.AddLine($"Since {Vlwr} ≤ {Vcr} ≤ {Vupr} then Resonance must be checked per IS 6533 Annex A", Colors.Orange, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                NeedsChecked = True
            Else
                If Vcr.mps < Vlwr.mps Then
                    VortexArrangement.Output.AddLine($"Since {Vcr} < {Vlwr}, Resonance does not need to be checked.", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    VcrCheckDesc = $"Pass: {Vcr} < {Vlwr}"
                Else
                    VortexArrangement.Output.AddLine($"Since {Vcr} > {Vupr}, Resonance does not need to be checked", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    VcrCheckDesc = $"Pass: {Vcr} > {Vupr}"
                End If
            End If
            VortexArrangement.Output.AddBlank()
            If NeedsChecked Then
                Dim PHI_List As New List(Of Double) : Dim Fe_List As New List(Of Double)
                Dim F1_List As New List(Of Double) : Dim H_List As New List(Of Double) : Dim D_List As New List(Of Double)
                Dim Cy_List As New List(Of Double) : Dim Z_List As New List(Of Double)
                ' One row per riser element, each collecting the table values and applying its
                ' force as a uniform member load.
                For i As Integer = 0 To FEA.RisElems.Count - 1
                    Z_List.Add(Z(i))
                    H_List.Add(H(i))
                    D_List.Add(D(i))
                    Cy_List.Add(Cy)
                    Fe_List.Add(Fe1(i))
                    PHI_List.Add(Phi(i))
                    F1_List.Add(F1(i))
                    ' Spreads the element force F1 over its height h, then converts from metric
                    ' force per length to lb/ft for AddMembUni_lb_per_ft. Example: F1 = 600 N over
                    ' h = 3 m gives 200 N/m before conversion.
                    Dim qi = (F1(i) / H(i)) * PublicUnits.Unit.UniformForce.Lb_ft.English_Per_Metric
                    Dim MembNum = FEA.Members(i).Num
                    StaticLoads.AddMembUni_lb_per_ft($"Across Wind Resonance Load", MembNum, qi, "Vortex")
                Next
                ' Appends a total row to only the F1, H and Fe columns. F1_List.Last is therefore
                ' the summed force later passed to SetResults.
                F1_List.Add(F1_List.Sum)
                H_List.Add(H_List.Sum)
                Fe_List.Add(Fe_List.Sum)
                Dim table As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"Across Wind: Resonance Forces", $"Resonance Forces per IS 6533 (Part 2) 1989 Annex A Para A-4",
                                                          "Forces are acting perpendicular to the direction of the wind", True, True, True)
                ' Z and F1 each appear twice, once in metric and once in English output units.
                table.Cols.AddDouble(Z(0).Parameter, "", PublicUnits.Unit.Elevation.Places3, Z_List, "METRIC", "METRIC")
                table.Cols.AddDouble(Z(0).Parameter, "", PublicUnits.Unit.Elevation.Places3, Z_List, "METRIC", "ENGLISH")
                table.Cols.AddDouble(H(0).Parameter, "", PublicUnits.Unit.Elevation.Places3, H_List, "METRIC", "METRIC")
                table.Cols.AddDouble(D(0).Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, D_List, "METRIC", "METRIC")
                table.Cols.AddDouble(Cy.Parameter, "", PublicUnits.Unit.None.Places2, Cy_List, "METRIC", "METRIC")
                table.Cols.AddDouble(Fe1(0).Parameter, "", PublicUnits.Unit.Force.Lb_N, Fe_List, "METRIC", "METRIC")
                table.Cols.AddDouble(Phi(0).Parameter, "", PublicUnits.Unit.None.Places3, PHI_List, "NONE", "NONE")
                table.Cols.AddDouble(F1(0).Parameter, "", PublicUnits.Unit.Force.Lb_N, F1_List, "METRIC", "ENGLISH")   'force
                table.Cols.AddDouble(F1(0).Parameter, "", PublicUnits.Unit.Force.Lb_N, F1_List, "METRIC", "METRIC")   'force
                table.Notes.Add2Col(Z(0), H(0), D(0), Cy, Fe1(0), Phi(0), F1(0))
                VortexArrangement.Output.Add(table.Output(Nothing, True)) : table = Nothing 'add the next set of tables

                ' Wind_Indian picks the Indian wind object to match the active wind code. It needs
                ' this Vcr set before Calc_Wind_Press, and its WindLoads then become the
                ' along-wind loads.
                Dim CodeWind = Wind_Indian()
                CodeWind.Vcr = Vcr
                VortexArrangement.Output.Add(CodeWind.Calc_Wind_Press(Riser, FEA, Lined, True, DynMode))
                AlongLoads = CodeWind.WindLoads

                ' Records the tip deflection from the stack system's vortex calculation against
                ' the limit, with the total resonance force in newtons.
                DynMode.SetResults(Bs, GlobalValretroStack.StackSys.VortexTipDeflection(FEA),
                                 Codes.Deflection.MaxTipDefl_Vortex(Dt.Feet, ElevationHelper.StackHtGlobal), "PASS", Vcr, Units.Force.From.Newtons(F1_List.Last), Nothing, 0, CheckResult)
            Else
                ' Outside the band no loads are made; the pass text from the Vcr comparison
                ' becomes the mode's result description.
                CheckResult = "PASS" : DynMode.SetResults(Bs, Units.Length.From.Feet(0), Codes.Deflection.MaxTipDefl_Vortex(Dt.Feet, ElevationHelper.StackHtGlobal), CheckResult, Vcr, Nothing, Nothing, 0, VcrCheckDesc)
            End If
        End If
        Return VortexArrangement
    End Function

    ''' <summary>
    ''' Element top elevation plus the base offset, converted from feet to metres.
    ''' </summary>
    Private Function Z(Optional Index As Integer = 0) As Parameter   'IS 6533-Annex A-1.4 (a)
        Return New Parameter("z", "Elevation to top of Element", (FEA.RisElems(Index).Elevation + GlobalVars.RefElevs.Base_Dist) * 0.304801, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")
    End Function
    ''' <summary>
    ''' Element height is its top elevation minus the bottom elevation given by ElBot, converted to
    ''' metres.
    ''' </summary>
    Private Function H(Optional Index As Integer = 0) As Parameter
        Return New Parameter("h", "Height of Element", (FEA.RisElems(Index).Elevation - FEA.RisElems.ElBot(FEA.RisElems(Index))) * 0.304801, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")
    End Function
    Private Function D(Optional Index As Integer = 0) As Parameter
        Return New Parameter("d", "Outer Diameter", FEA.RisElems(Index).WindOD * 0.304801, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")
    End Function
    ''' <summary>
    ''' Fe1 = Cy·qcr·d·h. Example: 0.25 · 14.06 · 2 m · 3 m ≈ 21.1 in the force unit of qcr times
    ''' area.
    ''' </summary>
    Private Function Fe1(Optional Index As Integer = 0) As Parameter   'IS 6533-Annex A-1.4 (b)  Resonance's Across wind force.
        Return New Parameter(Html.Subscript("F", "e1"), $"{Cy}•{Qcr}•{D(Index)}•{H(Index)} [{Ref.Eqn} 2]",
                             Cy * Qcr * D(Index) * H(Index), PublicUnits.Unit.Force.Lb_N, "ENGLISH")
    End Function
    Private Function Phi(Optional Index As Integer = 0) As Parameter   'IS 6533-Annex A-1.4 (c)  Mode Shape
        Return New Parameter("φ", $"Mode Shape", DynMode.NormalizedModeShapeList(Index),
                             PublicUnits.Unit.None.Places4, "ENGLISH")
    End Function
    ''' <summary>
    ''' Scales the element's across-wind force by its normalized mode shape value, so elements with
    ''' zero mode shape carry no resonance load.
    ''' </summary>
    Private Function F1(Optional Index As Integer = 0) As Parameter   'IS 6533-Annex A-1.4 (c) 
        Return New Parameter(Html.Subscript("F", "1"), $"Aerodynamic Force: {Fe1(Index)}•{Phi(Index)} [{Ref.Eqn} 2]", Fe1(Index) * Phi(Index), PublicUnits.Unit.Force.Lb_N, "ENGLISH")
    End Function

#End Region

#Region "Parameters - Vortex Shedding"
    Private Function F() As Parameter
        Return New Parameter("f", $"Natural Frequency for Mode # {DynMode.ModeNum}", DynMode.Frequency, PublicUnits.Unit.Dynamic.Hz, "ENGLISH")
    End Function
    Private Function Bs() As Parameter
        ' Damping is looked up in DampCriteria by the current mode number.
        Return New Parameter(Html.Subscript("β", "s"), "Structural Damping", DampCriteria(DynMode.ModeNum), PublicUnits.Unit.None.Places4, "ENGLISH")
    End Function
    ''' <summary>
    ''' Averages the WindOD of the elements between 2/3 of the stack height and the top, in feet, to
    ''' give the top-third diameter.
    ''' </summary>
    Private Function Dt() As Units.Length
        Dim _Length = New Units.Length(Me, Html.Subscript("D", "t"), "Top 1/3 Average Diameter", Nothing, PublicConst.Sign.Signed, "Dt") With {
            .SetDefaultValue = Units.Length.From.Feet(FEA.RisElems.AvgODRange(ElevationHelper.StackHtGlobal, 2 / 3 * ElevationHelper.StackHtGlobal, "WindOD"))}
        Return _Length
    End Function
    Private Function Sc() As Parameter
        ' Copies the damping onto DynMode before Calc_Sc so the Scruton number is computed with
        ' the current damping.
        DynMode.Bs = Bs.Value ' provided for informtion acepts structural damping
        Return New Parameter(Html.Subscript("S", "c"), "Scruton Number (Provided for information only)", DynMode.Calc_Sc.Value, PublicUnits.Unit.None.Places2, "NONE")
    End Function
    ''' <summary>
    ''' Three cases, matched exactly on Arrangement. "Single" uses Vcr = 5·Dt·f. "Group" divides
    ''' Dt·f by the Strouhal number from an STS-1 group calculation. Any other value divides Dt·f by
    ''' the user's Custom_S. Example: Dt = 2 m and f = 1.5 Hz give 15 m/s for a single stack, and
    ''' also for Custom_S = 0.2.
    ''' </summary>
    Private Function Vcr() As Units.Velocity
        Dim _Result As Units.Velocity
        Dim Desc_Vcr = Html.Subscript("V", "cr")
        Dim Desc_S = Html.Subscript("S", "t")
        Dim _Out As New ClsOutput_Collection
        Dim _Vel As Units.Velocity
        If Arrangement = "Single" Then
            _Vel = New Units.Velocity(Me, Desc_Vcr, $"Critical Wind Speed: 5•{Dt}•{F}   [IS 6533: Annex A, {Ref.Eqn} 1]", Nothing, PublicConst.Sign.Signed, "Vcr")
            _Vel.SetDefaultValue = Units.Velocity.From.MeterPerSec(5 * Dt.Meters * F)
            _Result = _Vel
        ElseIf Arrangement = "Group" Then
            Dim _Vortex As New ClsVortex_STS16
            ' A zero or negative spacing is replaced on this object by 1 after a message, so the
            ' change also persists into later calls and file output.
            If Spacing <= 0 Then
                ValretroBox.Show("A group arrangement has been specified, but no value for the spacing of the identical stacks has been specified.  A value of 1 m has been assumed in order to proceed with the calculations",
                             "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
                Spacing = 1
            End If
            _Vortex.Arrangement = "Group" : _Vortex.Spacing = Spacing
            _Vortex.FEA = Me.FEA
            _Out.AddLine("A group of stacks was specified, and there is nothing provided in IS 6533 to handle this situation.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            _Out.AddLine("Therefore we will use the criteria in ASME STS-1 to calculate St for a group of identical stacks.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            _Out.AddBlank()
            Dim _Param = _Vortex.S : _Out.Add(_Param.Output(Nothing, True))
            _Vel = New Units.Velocity(Me, Desc_Vcr, $"Critical Wind Speed: {Dt}•{F}/{_Param} [IS 6533: Annex A, {Ref.Eqn} 1)", Nothing, PublicConst.Sign.Signed, "Vcr")
            _Vel.SetDefaultValue = Units.Velocity.From.MeterPerSec(Dt.Meters * F / _Vortex.S)
            _Result = _Vel
        Else
            Dim _Strouhal = New Parameter(Desc_S, "Strouhal number entered by user", Custom_S, PublicUnits.Unit.None.Places3, "METRIC")
            _Vel = New Units.Velocity(Me, Desc_Vcr, $"Critical Wind Speed: {Dt}•{F}/{_Strouhal} [IS 6533: Annex A, {Ref.Eqn} 1]", Nothing, PublicConst.Sign.Signed, "Vcr")
            _Vel.SetDefaultValue = Units.Velocity.From.MeterPerSec(Dt.Meters * F / _Strouhal)
            _Result = _Vel
        End If
        ' Only the group case writes explanatory lines. They are attached as text shown before the
        ' Vcr value.
        _Result.OutputPre = _Out.With
        _Out = Nothing
        _Result.SetDefaultImperial = "mph"
        Return _Result
    End Function

    ''' <summary>
    ''' qcr = Vcr²/16 with Vcr in m/s. Example: 15 m/s gives 225/16 ≈ 14.06. Every call recomputes
    ''' Vcr, including the group message path.
    ''' </summary>
    Private Function Qcr() As Parameter
        Return New Parameter(Html.Subscript("q", "cr"), $"Speed Thrust for {Vcr}:  {Vcr.Superscript("2")}/16 [IS 6533: Annex A, {Ref.Eqn} 2]",
                             Vcr.mps ^ 2 / 16, PublicUnits.Unit.WindPress.Psf_KPa, "METRIC")
    End Function
    Private Function Vz(Optional Elev As Double = 0) As Units.Velocity
        ' Delegates the design wind speed at elevation Elev to the selected Indian wind object and
        ' rewraps it as a velocity shown in mph for imperial output.
        Dim Wind_Speed = Wind_Indian.Vz(Elev)
        Return New Units.Velocity(Me, Wind_Speed.Parameter, Wind_Speed.Description, Nothing, PublicConst.Sign.Signed, "Vz") With {
            .SetDefaultValue = Units.Velocity.From.MeterPerSec(Wind_Speed.mps), .SetDefaultImperial = "mph"}
    End Function
    Private Function Vlwr() As Units.Velocity
        ' The factor is 0.5 for lined stacks and 0.33 for unlined ones, applied to the design wind
        ' speed at the stack height.
        Return New Units.Velocity(Me, Html.Subscript("V", "lwr"), $"Lower Limit for Design Wind for Lined Chimney: {If(Lined, 0.5, 0.33)}•{Vz(0)}", Nothing, PublicConst.Sign.Signed, "Vlwr") With {
            .SetDefaultValue = Units.Velocity.From.MeterPerSec(If(Lined, 0.5, 0.33) * Vz(StackHtm).mps), .SetDefaultImperial = "mph"}
    End Function
    Private Function Vupr() As Units.Velocity
        ' The upper bound is 0.8 of the design wind speed at the stack height, whether or not the
        ' stack is lined.
        Return New Units.Velocity(Me, Html.Subscript("V", "upr"), $"Upper Limit for Design Wind for Lined Chimney: 0.8•{Vz(0)}", Nothing, PublicConst.Sign.Signed, "Vupr") With {
            .SetDefaultValue = Units.Velocity.From.MeterPerSec(0.8 * Vz(StackHtm).mps), .SetDefaultImperial = "mph"}
    End Function

#End Region

#Region "ClsLoadPrimary"
    Public Overrides Function StaticLoadsOutput() As ClsOutput_Collection
        ' Returns an empty collection when no resonance loads exist, e.g. after a passing check or
        ' with strakes.
        If StaticLoads.Count > 0 Then
            Return StaticLoads.Output(TOCLevel + 1, FEA, 0, "Resonance Loads Applied to Model",
                                      "Resonance Loads Applied to Stack (Loads Perpendicular to Wind Direction)", "")
        Else
            Return New ClsOutput_Collection
        End If
    End Function
    Public Overrides ReadOnly Property StaticLoadsPrimary As ClsLoadPrimary
        Get
            ' Builds the across-wind load case from the current StaticLoads along direction (0, 0,
            ' 1) with factor 1. It reflects whichever arrangement ran last unless StaticLoads is
            ' refilled.
            Return New ClsLoadPrimary("Vortex Across", "V", "Vortex",
                                         FEA.Create_Load_Vector(StaticLoads, Direction_Vector(0, 0, 1), 1))
        End Get
    End Property
#End Region

End Class
