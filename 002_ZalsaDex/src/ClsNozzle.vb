Imports System.Windows
Imports System.Windows.Media

''' <summary>
''' The UI wrappers are marked NonSerialized and do not travel with the object.
''' </summary>
<Serializable()>
Public Class ClsNozzle
    Inherits StackAttachDiscrete
    Implements IUserInput, Eyeshot_Methods.IEntities, ValretroFileIO.IFileIO

#Region " STACK ATTACH LOAD TYPE "
    Public Overrides ReadOnly Property StackAttachLoadType As String
        'Point Type of Load Coupling
        Get
            StackAttachLoadType = "Point"
        End Get
    End Property
#End Region

#Region " NUMBER "
    Public Property Number As Integer
        Get
            Return _Number
        End Get
        Set(value As Integer)
            _Number = value
            ' Every number change revalidates the whole nozzle.
            Validate()
        End Set
    End Property
    Private _Number As Integer
    Public Property NumberUI As UIEntry
        Get
            Return _NumberUI
        End Get
        Set(value As UIEntry)
            _NumberUI = value
        End Set
    End Property
    ''' <summary>
    ''' Not serialized.
    ''' </summary>
    <NonSerialized> Private _NumberUI As UIEntry
#End Region

#Region " DESCRIPTION "
    Public Property Desc As String
        Get
            Return _Desc
        End Get
        Set(value As String)
            _Desc = value
        End Set
    End Property
    Public Property DescUI As UIString
        Get
            Return _DescUI
        End Get
        Set(value As UIString)
            _DescUI = value
        End Set
    End Property
    Private _Desc As String
    <NonSerialized> Private _DescUI As UIString
#End Region

#Region " Elevation "
    Public Overrides Property ElevUI As UIEntry
        Get
            Return _ElevUI
        End Get
        Set(value As UIEntry)
            _ElevUI = value
        End Set
    End Property
    <NonSerialized> Private _ElevUI As UIEntry
#End Region

#Region " NOMINAL DIAMETER "
    Public Property NomDiaDual As String
        Get
            ' A blank diameter is replaced by the first list entry and stored, so later reads see
            ' the same value.
            If String.IsNullOrWhiteSpace(_nomDiaDual) Then
                _nomDiaDual = NomDiaDual_DropDown(0).ToString
            End If
            Return _nomDiaDual
        End Get
        Set(value As String)
            ' Only a real change pushes the diameter to the loads and refreshes the schedule list.
            ' The schedule falls back to the first available entry when the old one is not offered
            ' for the new size.
            If _nomDiaDual <> value Then
                _nomDiaDual = value
                'Reset Schedule, since the available schedule can change with value
                NozLoads.NomDiaDual = value
                RaisePropertyChanged("Schedule_DropDown")
                If Not Schedule_DropDown.Contains(_Schedule) Then
                    _Schedule = Schedule_DropDown(0).ToString
                End If
            End If
            ' Runs even when the value is unchanged.
            Validate()
        End Set
    End Property
    Public ReadOnly Property NomDiaDual_DropDown As List(Of String)
        Get
            Return ClsPipeData.List_NomDiaDual
        End Get
    End Property
    Dim _nomDiaDual As String

    Private ReadOnly Property NominalDia As Double
        Get
            ' For Custom, the nominal size is taken to be the actual OD in inches.
            Return If(IsCustom, CDbl(Dact.Inches), ClsPipeData.GetNominalDiameter(NomDiaDual))
        End Get
    End Property

    Public ReadOnly Property IsCustom As Boolean
        Get
            ' Any value containing "custom" in any case counts as custom.
            Return NomDiaDual.ToLower.Contains("custom")
        End Get
    End Property


    Public Property NomDiaDualUI As UIDropDown
        Get
            Return _NomDiaDualUI
        End Get
        Set(value As UIDropDown)
            _NomDiaDualUI = value
        End Set
    End Property
    <NonSerialized> Private _NomDiaDualUI As UIDropDown
#End Region

#Region " Schedule "
    Public Property Schedule As String
        Get
            Return _Schedule
        End Get
        Set(value As String)
            _Schedule = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property Schedule_DropDown As List(Of Object)
        Get
            ' Offers only "Custom" when no diameter is set or the diameter is exactly "custom",
            ' ignoring case.
            If _nomDiaDual IsNot Nothing AndAlso _nomDiaDual.ToLower <> "custom" Then
                Return ClsPipeData.Schedule_List(_nomDiaDual)
            Else
                Dim s As New List(Of Object)
                s.Add("Custom")
                Return s
            End If
        End Get
    End Property
    Public Property ScheduleUI As UIDropDown
        Get
            Return _ScheduleUI
        End Get
        Set(value As UIDropDown)
            _ScheduleUI = value
        End Set
    End Property
    Dim _Schedule As String
    <NonSerialized> Private _ScheduleUI As UIDropDown
#End Region

#Region " Dact "
    Public Property Dact As Units.Length
        Get
            Return _Dact
        End Get
        Set(value As Units.Length)
            _Dact = value
        End Set
    End Property


    Private _Dact As Units.Length
#End Region

#Region " t "
    Public Property T As Units.Length
        Get
            Return _T
        End Get
        Set(value As Units.Length)
            _T = value
        End Set
    End Property
    Private _T As Units.Length
#End Region

    ''' <summary>
    ''' Both width and thickness must be positive. One positive value alone means no repad is drawn,
    ''' weighed or analysed.
    ''' </summary>
    Private Function IsRepad() As Boolean
        'Determine if Repad is used
        IsRepad = Rt.Inches > 0 And Rw.Inches > 0
    End Function

#Region " Rw "
    Public Property Rw As Units.Length
        Get
            Return _Rw
        End Get
        Set(value As Units.Length)
            _Rw = value
        End Set
    End Property
    Private _Rw As Units.Length 'Repad Width (Radial from OD of nozzle To OD of Repad)
#End Region

#Region " Rt "
    Public Property Rt As Units.Length
        Get
            Return _Rt
        End Get
        Set(value As Units.Length)
            _Rt = value
        End Set
    End Property
    Private _Rt As Units.Length 'Actual thickness of repad (No corrosion assumed since it's on the outside)
#End Region

#Region " Tilt "
    Public Property Tilt As Units.Angular
        Get
            Return _Tilt
        End Get
        Set(value As Units.Angular)
            _Tilt = value
        End Set
    End Property
    Dim _Tilt As Units.Angular
#End Region

#Region " Orientation "
    Public Property Orientation As Units.Angular
        Get
            Return _Orientation

        End Get
        Set(value As Units.Angular)
            _Orientation = value
        End Set
    End Property

    Private _Orientation As Units.Angular
#End Region

#Region " Orientations of Liner "
    Public Property Orientations As ClsOrientationCollection
        Get
            Return _Orientations
        End Get
        Set(value As ClsOrientationCollection)
            _Orientations = value
        End Set
    End Property
    Public ReadOnly Property OrientationsText As String
        Get
            Return Orientations.ButtonText
        End Get
    End Property
    Public Property OrientationsUI As UIButton
        Get
            Return _OrientationsUI
        End Get
        Set(value As UIButton)
            _OrientationsUI = value
        End Set
    End Property
    Private _Orientations As ClsOrientationCollection
    <NonSerialized> Private _OrientationsUI As UIButton

    Private Sub OrientationsMethod()
        If IsLiner() Then
            ' Keeps one orientation per liner riser before the dialog opens.
            Orientations.Quantity = Liner.LinerInputs.Quantity
        End If

        ' The button text is refreshed only when the dialog is accepted.
        If WPFUserInputDG.Edit(Orientations, "Orientations", 450, 450, True, False, Nothing) Then
            RaisePropertyChanged("OrientationsText")
        End If
    End Sub

#End Region

#Region " Projection "
    Public Property Projection As Units.Length
        Get
            Return _Projection
        End Get
        Set(value As Units.Length)
            _Projection = value
        End Set
    End Property


    Private _Projection As Units.Length  'Radial distance from OD of stack To End of nozzle (Or flange)
#End Region

#Region " Breach Check "
    Public Property BreachAnal As Units.Boolean
        Get
            Return _BreachAnal
        End Get
        Set(value As Units.Boolean)
            _BreachAnal = value
        End Set
    End Property
    Private _BreachAnal As Units.Boolean
#End Region

#Region " Standard Flange "
    Public Property Flange As Module_Flanges.ClsFlange
        Get
            Return _Flange
        End Get
        Set(value As Module_Flanges.ClsFlange)
            _Flange = value
        End Set
    End Property
    Public ReadOnly Property StandardBtn As String
        Get
            Return Flange.ButtonText
        End Get
    End Property
    Public Property FlangeUI As UIButton
        Get
            Return _FlangeUI
        End Get
        Set(value As UIButton)
            _FlangeUI = value
        End Set
    End Property

    Public Sub FlangeClick()
        UpdateStandardFlange()
        If WPFUserInput.Edit(Flange, "Flange", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            'Not required to do anything, button will just show correct text
            Validate()
        End If
    End Sub
    Private Sub UpdateStandardFlange()
        Call Flange.SetValues((Dact.Inches), (T.Inches), (T.Inches), 1, (Dact.Inches + 4), (Dact.Inches + 2), 1, 8) 'Estimate, just set these values based upon the Nozzle.
    End Sub
    Private Function Specification() As Units.String
        Return New Units.String(Me, "Flange Specification", StandardBtn, Nothing, "Specification") With {.Value = "Spec"}
    End Function
    Public Property FlangeType() As String
        Get
            Return Flange.FlangeType
        End Get
        Set(value As String)
            If Flange IsNot Nothing Then
                Flange.FlangeType = value
            End If
        End Set
    End Property
    Public ReadOnly Property FlangeWidth As Units.Length
        Get
            ' The full diametral difference, not a per-side width. For example, a 19 in flange on
            ' 12.75 in pipe gives 6.25 in.
            Return Units.Length.From.Inches(Flange.OD.Inches - Dact.Inches)
        End Get
    End Property
    Public ReadOnly Property FlangeThk As Units.Length
        Get
            Return Flange.T
        End Get
    End Property
    Dim _Flange As Module_Flanges.ClsFlange
    <NonSerialized> Private _FlangeUI As UIButton
#End Region

#Region " Nozzle Loads "
    Public Property NozLoads As ClsNozzleLoad_Collection
        Get
            Return _NozLoads
        End Get
        Set(value As ClsNozzleLoad_Collection)
            _NozLoads = value
        End Set
    End Property
    Public Property NozzleLoadsUI As UIButton
        Get
            Return _NozzleLoadsUI
        End Get
        Set(value As UIButton)
            _NozzleLoadsUI = value
        End Set
    End Property
    Public ReadOnly Property NozzleLoadsText As String
        Get
            Return "Loads = " & NozLoads.Count.ToString
        End Get
    End Property
    Private Sub NozzleLoadsForm()
        If WPFUserInputDG.Edit(NozLoads, "Nozzle Loads", 950, 450, True, False, Nothing) Then
            RaisePropertyChanged("NozzleLoadsText")
        End If
    End Sub
    Dim _NozLoads As ClsNozzleLoad_Collection
    <NonSerialized> Private _NozzleLoadsUI As UIButton
#End Region

#Region " UIEntries "
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Liners show a button for the per-riser orientations. A single nozzle shows its one
            ' angle.
            UIEntries = New IEntry() {DescUI, ElevUI, NomDiaDualUI, ScheduleUI, Dact, T, Tilt,
                                      If(Not IsLiner(), CType(Orientation, IEntry), OrientationsUI),
                                      Projection, BreachAnal,
                                      Rw, Rt, FlangeUI, NozzleLoadsUI}
        End Get
    End Property
    'Mix in the parent entries for the UIEntries
    Public Overrides ReadOnly Property UIEntries1 As IEnumerable(Of IEntry)
        Get
            ' Unlike UIEntries, this list includes the number and always uses the single
            ' Orientation entry.
            Return New IEntry() {NumberUI, DescUI, ElevUI, NomDiaDualUI, ScheduleUI, Dact, T, Tilt,
                                      Orientation,
                                      Projection, BreachAnal,
                                      Rw, Rt, FlangeUI, NozzleLoadsUI}
        End Get
    End Property

#End Region

#Region " HELP TEXT "
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim s As New ClsOutput_Collection

            s.AddLineMulti("A nozzle Is a cylindrical pipe attached To the stack.  There are two primary reasons why you would include a nozzle In ValretroStack:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            s.AddLine("    1) The nozzle could reduce the strength of the shell ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            s.AddLine("    2) Piping forces acting on the nozzle which should be considered Globally, Locally Or both", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            s.AddBlank()
            s.AddImage("Nozzle_Drawing", 350, HorizontalAlignment.Center)

            s.AddBlank()
            s.AddLine("On the Nozzle form there are the following inputs: ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            s.AddBlank()


            Return HelpBuilders.HelpBuilder.Standard(Me.UIEntries, "Nozzle", "Nozzle",
                                               "",
                                               "A nozzle is defined as a round pipe penetration in the stack.  It's a term more common in pressure vessel design, but adopted in ValretroStack as well since many users are also familiar with pressure vessel design.  The user has the option of indicating whether the nozzle is to be treated as a 'Breach' cutout when specifying the nozzle.  For large nozzles, it is generally recommended that a nozzle be treated as a breach.",
                                               s.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region " VALIDATE "
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' Set before any work. Setters and property-changed notifications raised below can call
        ' Validate again, and those re-entries exit at the check above.
        DisableValidation = True
        ClearErrorsAll()

#Region " HEADER "
        Header = "Nozzle"
#End Region

#Region " LINKED VALUES "
        Flange.GetDimensions() 'This is used to calculate the flange dimensions (ie. FlangeOD and FlangeThk, and this is also used in the UIEntries so the properties need to be re-calculated.
#End Region

#Region " INDIVIDUAL VALIDATIONS "

        'Validate the Elevation
        ValidateElevation("Elevation", Elevation, Header)
        ValueMeets("Elevation", Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)

        'Should these validations be here?  Possible factored into stability programs?  At least need to put warnings that they are potentially unstable.
        Tilt.Degrees.ValueMeets(">=", 0, "", True, False, 0.01)
        ' Tilt is accepted only in [0, 90) degrees.
        Tilt.Degrees.ValueMeets("<", 90, "", False, False, 0.01)

        Orientation.Degrees.ValueMeets(">=", 0, "", True, False, 0.01)
        ' Orientation is accepted only in [0, 360) degrees.
        Orientation.Degrees.ValueMeets("<", 360, "", False, False, 0.01)

        'Make sure the OD of the nozzle is <= 95% of the total stack OD. 
        Dim StackOD As Double = FindOD(Elevation, 0).Inches
        ' The OD check is skipped when no stack OD is found at this elevation. For example, a 96
        ' in stack allows Dact up to 91.2 in.
        If StackOD > 0 Then
            Dact.Inches.ValueMeets("<=", 0.95 * StackOD, "Nozzle", True, False, 0.01)  'Should probably do this more stringent 2x.  Or should I be more lenient to take 98%?
        End If

        'If not Standard Pipe, then use custom values
        If IsCustom Then
            ' A custom pipe must leave a positive bore. For example, Dact = 10 in requires T < 5
            ' in.
            Dact.Inches.ValueMeets(">", 2 * T.Inches, "", False, False, 0.01)
            T.Inches.ValueMeets("<", Dact.Inches / 2, "", True, False, 0.01)
        End If


        'Make sure Projection > 0.
        Projection.Inches.ValueMeets(">", 0, "", True, False, 0.01)

        ' A repad needs both a width and a thickness. Entering only one of them is flagged, and
        ' IsRepad treats that case as no repad.
        If Rt.Inches > 0 Then Rw.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        If Rw.Inches > 0 Then Rt.Inches.ValueMeets(">", 0, "", True, False, 0.01)


        'Validate Flange
        GetErrors("Flange")

        'Warning if the Breach Check is set, but the nozzle is small (.e.g. less than 10% of the stack)
        'Then a detailed nozzle analysis isn't required, since the nozzle is very small, but for design purposes
        'it is sometimes more suitable to under estimate the section properties area of 
        '(e.g. when a valve/gauge that is not properly supported is to be screwed in)
        Dim ClsNozCol = Parents.FindParent(Of ClsNozzle_Collection)(Me)
        ' Example: on a 120 in stack the limit is 12 in nominal. A 12 in nozzle is not below it
        ' and gets no warning, while a 10 in nozzle does.
        If BreachAnal.Value AndAlso ClsNozCol IsNot Nothing AndAlso ClsNozCol.QuantityAtElevation(Elevation) = 1 Then 'Don't send this warning if there is more than one nozzle at the elevation, since other nozzles at the elevation may be producing the large cutout.
            'Check the NOMINAL dimemeter, since often the nominal diameter is different than the Actual diameter.
            'For example, a 3" nozzle on an 8' stack may result in .5% of the overal stack area removed, which may be small, but a 4" nozzle would be 18" =.74%, which is also small for which a detailed check is often not necessary.
            'If the remaining shell thickness is sufficient

            'Add the warning if less than 10% of the stack as validated above.
            If NominalDia < 0.1 * FindOD(Elevation, 0).Inches.Value Then
                'There was a case in which the remaining shell for reduced secion calculations was based upon the thickness at the Nominal Diameter and not the Actual Diameter which was thicker.
                BreachAnal.AddWarning("A breach analysis of such a small nozzle is not typically not necessary unless there are special circumstances.")

            End If


        End If

#End Region

#Region " LINKED VALIDATIONS "
        'Here all we need to do is reset the drop down menu, and re-display changed values
        RaisePropertyChanged("Schedule_DropDown")
        RaisePropertyChanged("IsCustom")
        RaisePropertyChanged("Schedule")
        BreachAnal.RaisePropertyChanged()

        RaisePropertyChanged("OrientationsText")
        ' Re-reads every bound entry so that values changed by the lookups above, such as Dact and
        ' T, reach the form.
        IEntryHelper.RaisePropertyChangedAll(Me)

        ' The parent is validated last, after this nozzle's values are settled.
        ValidateParent()
#End Region

        DisableValidation = False 'Re-enable Validation
    End Sub

#End Region

#Region " NEW AND DEFAULTS "
    Public Sub New()
        'Add the parent value here.  But we must make sure that the base class constructor is still called since the base class constructor that is being overridden with this one calls stuff for this class
        '... such as in the case of entries.

        'Make sure the UI components are set before considering defaults
        NumberUI = New UIEntry(Me, "Number", PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, "Number", "The nozzle number.", "NumberUI") With {.Description = "Nozzle Number",
                                                                                                                          .SetEnable = Function(x As ClsNozzle) False}

        DescUI = New UIString(Me, "Desc", "Description", "This Is simply a description that Is for the users benefit.  Some examples include Inlet, Manway, etc..   Generally try to keep this input to less than 15 characters, since it will be truncated to about this length in the output due to space limitations.", "DescUI") With {.Justify = 1}
        ElevUI = New UIEntry(Me, "Elevation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Enter the centerline elevation of the nozzle.  For a tilted nozzle, please refer to the reference drawing button on this form which illustrates the elevation that Is required for entry.", "ElevUI")

        ' Backing fields are set directly here. The NomDiaDual and Schedule setters call Validate
        ' and touch NozLoads and Flange, which are not created until further down.
        _nomDiaDual = ClsPipeData.GetDiaDual("12")
        NomDiaDualUI = New UIDropDown(Me, "NomDiaDual", "Nominal Diameter", "Select the nominal pipe diameter.  The nominal diameters are always listed in inches.  Selecting the nominal will result in the software using the correct actual diameter.  For example, If you select a nominal diameter of 6 inches [152.4 mm] then the actual diameter that will be used in the calculations will be 6.625 in [168.3 mm].  For a custom pipe size that is not shown on this list, please select 'Custom' and then manually enter the Actual Diameter and Thickness on this row.", "NomDiaDualUI") With {.BindItemSource = "NomDiaDual_DropDown", .HeaderColor = Brushes.Bisque, .Justify = 0}
        _Schedule = "Std"
        ScheduleUI = New UIDropDown(Me, "Schedule", "Schedule", "Select the schedule Of the pipe from the dropdown list.  The list will show only the schedules that are available For the nominal diameter selected.  Once the nominal diameter And schedule are selected, the corresponding pipe thickness will be shown in the appropriate field.  If the nominal diameter Is chosen to be 'Custom', then this field is not required. ", "ScheduleUI") With {.BindItemSource = "Schedule_DropDown", .HeaderColor = Brushes.Bisque}

        ' For a standard pipe, the displayed and used diameter comes from the pipe table, and the
        ' field is only editable for Custom.
        Dact = New Units.Length(Me, Html.Subscript("D", "act"), "Actual Nozzle Outer Diameter", Nothing, PublicConst.Sign.Signed, "Dact") With {
.ToolTip = "Enter the outer diameter of the nozzle.  For example, if it Is a 12 inch [304.8] nominal diameter pipe, then you would enter the actual diameter of the pipe, which would be 12.75 in [323.85].  Please note that this can also be done automatically by clicking the 'Std Pipe' button on this form.  The Actual OD of the nozzle should be <= 95% of the stack OD at this elevation, otherwise it creates instability in the analysis. If a full diameter nozzle is required, then the user will need to validate that is acceptable through their own experience or by use of some other method such as Finite Element Analysis.",
.SetEnable = Function(x As ClsNozzle) x.IsCustom,
.HeaderColor = Brushes.Bisque, .Header = "Outer" & Environment.NewLine & "Diameter",
.BaseOverrideGet = Function(x As ClsNozzle) If(x.IsCustom, x.Dact.NativeValue, ClsPipeData.GetActualOuterDiameter(x.NomDiaDual))
}

        ' For a standard pipe, the thickness comes from the pipe table for the chosen diameter and
        ' schedule. It is only editable for Custom.
        T = New Units.Length(Me, "T", "Nozzle Thickness", Nothing, PublicConst.Sign.Signed, "T") With {
.ToolTip = "The thickness of the nozzle neck (Pipe or rolled cylinder).  Since WRC 107/537 doesn't actually use the nozzle neck thickness in it's calculations and so this is only used to graphically show the correct thickness and to display the correct value in the output.",
.SetEnable = Function(x As ClsNozzle) x.IsCustom,
.HeaderColor = Brushes.Bisque, .Header = "Thickness",
.BaseOverrideGet = Function(x As ClsNozzle) If(x.IsCustom, x.T.NativeValue, ClsPipeData.Thickness(x.NomDiaDual, x.Schedule))
}

        Rw = New Units.Length(Me, Html.Subscript("R", "w"), "Radial Repad Width", Nothing, PublicConst.Sign.Signed, "Rw") With {.ToolTip = "The radial distance from the OD Of the nozzle To the OD Of the Reinforcement Pad.  Refer To the reference drawing button On the nozzle form For an graphical representation Of the Repad.", .HeaderColor = Brushes.Lavender, .Header = "Repad" & Environment.NewLine & "Width"}
        Rt = New Units.Length(Me, Html.Subscript("R", "t"), "Repad Thickness", Nothing, PublicConst.Sign.Signed, "Rt") With {.ToolTip = "The thickness Of the reinforcement pad.  The actual thickness entered Is what Is considered For any WRC 107/537 analysis, because it Is assumed no corrosion will occur since it Is On the outside And Not In contact With the process.  Refer To the reference drawing button On the nozzle form For an graphical representation Of the Repad.", .HeaderColor = Brushes.Lavender, .Header = "Repad" & Environment.NewLine & "Thickness"}
        Tilt = New Units.Angular(Me, "Tilt", "Tilt Relative To Horizontal (0 Is Horizontal, + Is down)", "If the nozzle Is tilted, Then enter that angle In degrees here.  Please note that a positive value Is assumed To cause the nozzle To tilt downward toward the ground.  Refer To the reference drawing button On the nozzle form For an graphical representation.", PublicConst.Sign.Signed, "Tilt")
        Orientation = New Units.Angular(Me, "Orientation", "Orientation Of Nozzle In the Plan View", "This represents the orientation Of the nozzle In the plan view.  The orientation Is considered When the section properties are calculated And will take into consideration multiple nozzles at the same elevation When considering the combined section properties Of the stack And nozzles.", PublicConst.Sign.UnSigned, "Orientation") With {
.BaseOverrideGet = Function(x As ClsNozzle)
                       ' A liner with more than one riser takes its angle from Orientations at
                       ' LinerIndex. Reading this value also resizes Orientations to the liner
                       ' quantity.
                       If x.IsLiner AndAlso x.LinerInputs.Quantity > 1 Then
                           x.Orientations.Quantity = x.LinerInputs.Quantity
                           Return CDbl(x.Orientations(x.LinerIndex).ChildOrientation)
                       Else
                           Return x.Orientation.NativeValue
                       End If
                   End Function
}
        Orientations = New ClsOrientationCollection
        OrientationsUI = New UIButton(Me, "OrientationsText", "Orientations", "Click To specify the orientation For Each Riser", "OrientationsUI") With {.ClickMethod = AddressOf OrientationsMethod}

        Projection = New Units.Length(Me, "Projection", "Radial Projection from OD Of Stack To End Of Nozzle/Flange", "The radial distance from the outside Of the stack shell To the End Of the nozzle (Or flange).  If it Is a tilted nozzle Then the length Is referring To the bottom chord Of the nozzle.  With this In mind, always enter a value > 0 In order To ensure a stable graphical representation Of the nozzle i made On the screen.  Please refer To the Reference Drawing On the Nozzle form For a graphical representation.", PublicConst.Sign.UnSigned, "Projection")

        'Breach Check
        BreachAnal = New Units.Boolean(Me, "Breach" & Environment.NewLine & "Check", "", "Entering a nozzle will automatically cause ValretroStack To consider the area Of the shell removed For the nozzle cutout, When calculating the section properties.  If this box Is checked, Then an additional check Is performed which looks at the nozzle As a breach And considers the reduced buckling strength Of the cylinder due To the addition Of the nozzle cutout.  Refer To the Breach analysis (Troitsky) For more detail On the actual analysis.  The repad Is only considered In that the loads acting On the breach/nozzle section may be altered, primarily because Of the change In section properties affect the stiffness Of the stack.  There are no provisions In Troitsky To consider the repad, And treating it As Vertical And Circumferential stiffeners has Not proven To be very realistic In tests performed by Valretro.  We Do recommend this check be performed, And If failures result Then more analysis (Possibly a Finite Element Analysis) be performed.  Another Option To address failures Is To remove the nozzle And enter this On the Breach screen instead, simulating With a rectangular opening that fits the dimensions Of the nozzle (If tilted nozzle, Then enter a rectangular opening, If nozzle Is Not tilted Then a square opening can be assumed).  The breach screen offers the additional flexibility Of specifying vertical And circumferential stiffeners To reinforce the opening.", "BreachAnal")

        Flange = New Module_Flanges.ClsFlange
        FlangeUI = New UIButton(Me, "StandardBtn", "Standard", "Click to select a standard flange.  The plate flange are standard dimensions based upon the bolt diameter, and the other ANSI flanges standards are looked up from the selected standard. This is only used to calculate the weight, no other analysis is performed for the flange.", "FlangeUI") With {.Description = "Standard", .ClickMethod = AddressOf FlangeClick}

        NozLoads = New ClsNozzleLoad_Collection With {.Parent = Me} 'Set the parent value so we know what type of stack attach load it is.
        NozzleLoadsUI = New UIButton(Me, "NozzleLoadsText", "Nozzle" & Environment.NewLine & "Loads", "Click To open a form that allows you To specify loads acting On the nozzle.  This Is used In situations where piping Or ducting Is attached To the nozzle, And loads from the piping are being imposed On the nozzle.", "NozzleLoadsUI") With {.ClickMethod = AddressOf NozzleLoadsForm}

        WtRemovedShellUI = New UIEntry(Me, "WtRemovedShell", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Weight Removed Shell", "", "WtRemovedShellUI")
        WtNozzleNeckUI = New UIEntry(Me, "WtNozzleNeck", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Weight Nozzle Neck", "", "WtNozzleNeckUI")
        WtRepadUI = New UIEntry(Me, "WtRepad", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Weight Repad", "", "WtRepadUI")
        WtFlangeUI = New UIEntry(Me, "WtFlange", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Weight Flange", "", "WtFlangeUI")
        WtExternalUI = New UIEntry(Me, "WtExternal", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Weight.Lb_Kg.Places0, "Weight External Loads", "", "WtExternalUI")

        ' Defaults runs last because it sets values through the entries created above.
        Defaults()
    End Sub
    Private Sub Defaults()
        ' Elevation is in feet here, and Projection in inches.
        Elevation = 10
        Header = "Nozzle(s)"
        BreachAnal.Value = True
        DisableValidation = False
        Layer = "Nozzle"
        LayerElevation = "Elevations Stack"
        Projection.Inches.Value = 12
    End Sub
#End Region

#Region " SOLVE NOZZLE GEOMETRY "
    ''' <summary>
    ''' A zero _ELtop is read as "not yet solved" and triggers a solve. A nozzle whose solved top is
    ''' genuinely zero is therefore re-solved on every read.
    ''' </summary>
    Public Property ELtop As Double
        Get
            If _ELtop.IsZero(0.0001) And Not Solving_Geometry Then
                SolveNozzleGeometry()
            End If
            Return _ELtop
        End Get
        Set(value As Double)
            _ELtop = value
        End Set
    End Property
    ''' <summary>
    ''' Same lazy solve as ELtop. A zero _ELbot means unsolved.
    ''' </summary>
    Public Property ELbot As Double
        Get
            If _ELbot.IsZero(0.0001) And Not Solving_Geometry Then
                SolveNozzleGeometry()
            End If
            Return _ELbot
        End Get
        Set(value As Double)
            _ELbot = value
        End Set
    End Property
    Private _ELbot As Double  'Elev of bottom of nozzle along vertical plane passing through nozzle center
    Private _ELtop As Double    'Elev of top of nozzle along vertical plane passing through nozzle center


    Private Function Elev_Top() As Double

        ' Elevations are in feet. A tilted circle cut by a vertical plane has a half-height of
        ' D/2/cos(tilt). For example, Dact = 2 ft at 60° puts the top 2 ft above centre.
        Elev_Top = Elevation + Dact.Feet / 2 / System.Math.Cos(Tilt.Radians)
    End Function

    Private Function Elev_Bot() As Double
        Elev_Bot = Elevation - Dact.Feet / 2 / System.Math.Cos(Tilt.Radians)
    End Function

    Public Function ElMid() As Double
        Try
            ElMid = 0.5 * (ELtop + ELbot)
        Catch ex As Exception
            ElMid = 0
        End Try
    End Function
    Public Function Elev_In_Noz(ByVal Elev As Double) As Boolean
        ' The top is inclusive and the bottom exclusive, so a level exactly at Elev_Bot is outside
        ' the nozzle.
        Elev_In_Noz = Elev <= Elev_Top() And Elev > Elev_Bot()
    End Function

    ''' <summary>
    ''' Bottom intersection of the tilted nozzle with the shell, taking the shell OD as linear
    ''' between El_Top and the centreline elevation. Passing 0 substitutes the initial top estimate.
    ''' </summary>
    Private Function Calc_El_Bot(Optional El_Top As Double = 0) As Double
        If El_Top.IsZero(0.0001) Then
            El_Top = Calc_El_Top_Initial()
        End If

        'Find OD at ELtop, at CL and find slope. Since this is a linear solution, usually this can be captured up top,
        'but in the bot case, it needs to be adjacusted for any slope changes since the elevations get adjusted
        Dim OD_Top As CommonUnit = RiserDims.FindOD(El_Top, 0).Feet
        Dim OD_El As CommonUnit = RiserDims.FindOD(Elevation, 0).Feet
        ' Change in OD (ft) per ft going down from El_Top. For example, 9.9 ft at El_Top and 10 ft
        ' one foot lower gives 0.1. El_Top equal to Elevation divides by zero.
        Dim Slope As Double = (OD_El - OD_Top) / (El_Top - Elevation)

        Dim Theta As CommonUnit = Tilt.Radians
        Dim d As CommonUnit = Dact.Feet

        ' With zero tilt, Cos = 1 and Tan = 0, so this reduces to Elevation - d/2, the plain
        ' bottom of the circle.
        Calc_El_Bot = Elevation + (-d * (System.Math.Cos(Theta) + System.Math.Sin(Theta) * System.Math.Tan(Theta)) - System.Math.Tan(Theta) * (OD_Top + Slope * El_Top - Slope * Elevation)) / (2 - Slope * System.Math.Tan(Theta))

        Return Calc_El_Bot

    End Function

    Public Function In_Elev_Range(ByVal Stack_El_Bot As Double, ByVal Stack_El_Top As Double) As Boolean
        ' True for any overlap between the nozzle band and the segment. A nozzle spanning the
        ' whole segment is caught by the first test. A nozzle that only touches a segment end,
        ' with ELtop equal to Stack_El_Bot, is not counted.
        If ELtop > Stack_El_Top And ELbot < Stack_El_Top Then 'Top at El inside nozzle
            Return True
        ElseIf ELtop <= Stack_El_Top And ELbot >= Stack_El_Bot Then 'Nozzle in stack
            Return True
        ElseIf ELtop > Stack_El_Bot And ELbot < Stack_El_Bot Then 'Bot of nozzle in stack
            Return True
        Else
            Return False
        End If
    End Function

    Private Function Calc_El_Top_Initial() As Double
        ' Half the vertical chord of the tilted circle, in feet. Dact is in inches, hence the
        ' factor of 12.
        Dim Delta_Elev As Double = 0.5 * Dact.Inches / (Cos(Tilt.Radians, False) * 12)
        ' With no riser dimensions, the stack OD is assumed to be 1.5 times the nozzle OD.
        Dim Od_Top As Double = If(RiserDims IsNot Nothing, RiserDims.FindOD(Elevation, 0).Feet.Value, 1.5 * Dact.Feet)

        ' Elevation is measured where the nozzle axis meets the stack axis. A positive (downward)
        ' tilt drops the axis by R·tan(tilt) by the time it reaches the shell. For example, an 8
        ' ft OD at 30° is 4 × 0.577 = 2.31 ft lower.
        Return Elevation - Od_Top * 0.5 * Tan(Tilt.Radians, False) + Delta_Elev 'Delta_Elev is < 0 for tilt up nozzles
    End Function
    Public Overrides Function Entities(Optional ByVal Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList Implements Eyeshot_Methods.IEntities.Entities
        Dim el As New devDept.Eyeshot.EntityList
        Try
            ' The caller's index selects which liner riser this drawing is for. The Orientation
            ' getter reads it.
            If (Adjust IsNot Nothing) AndAlso IsLiner() Then
                LinerIndex = Adjust.Index
            End If


            ' Solved before drawing so that ELtop and ELbot match the current inputs.
            SolveNozzleGeometry()

            'Draw an ellipsoid/cylinder
            'Project on Horiz plane a circle of radius D/2
            'Project on Vert plane an ellipsoid with Major Axis 0.5 Dact and Minor axis 0.5 * Dact/cosTheta

            If Elevation > 0 And Dact.Inches > 0 And T.Inches > 0 And Projection.Inches > 0 Then
                'Let's start drawing.  We want a Circle in the XY plane.  I usually think of this as the XY plane.

                'Find the max OD at the the ELtop, ElMid, ELbot that will be used by the nozzle.
                'That will be the max radius of the 3D solid that needs to penetrate the stack
                Dim OD_Noz_Top As Double = Riser.Dims.FindOD(Elev_Top(), 0).Feet
                ' The largest of the shell ODs at the top, centre and bottom of the nozzle is
                ' used, so the cutting solids clear a tapered shell.
                Dim OD_Noz_Mid As Double = Riser.Dims.FindOD(Elevation, 0).Feet
                Dim OD_Noz_Bot As Double = Riser.Dims.FindOD(Elev_Bot(), 0).Feet
                Dim OD_Noz_Max As Double = (New Double() {OD_Noz_Top, OD_Noz_Mid, OD_Noz_Bot}).Max()
                Dim Thk As Units.Length = FindThk(Elevation, False, 0)
                Dim PlaneZY As devDept.Geometry.Plane = devDept.Geometry.Plane.ZY


                ' Rotated by the magnitude of the tilt only. Negative tilts are handled by the
                ' 180° flips below.
                PlaneZY.Rotate(-Math.Abs(Tilt.Radians), devDept.Geometry.Vector3D.AxisZ, New devDept.Geometry.Point3D(0, 0, 0))

                Dim Dact_Draw As Double = Math.Min(CDbl(Dact.Feet), OD_Noz_Max)

                Dim Ellip_c As Single = ((OD_Noz_Max / 2) ^ 2 - (Dact_Draw / 2) ^ 2) ^ 0.5 'Distance to Center of Ellipse

                Dim r_nozz As Double = Dact_Draw / 2
                Dim r_nozz_inside As Double = (Dact_Draw - 2 * Thk.Feet) / 2
                ' Floored so the inner circle stays a valid region when the wall is as thick as
                ' the radius.
                If r_nozz_inside <= 0 Then r_nozz_inside = 0.001

                'Created the Nozzle (Using difference between OD & ID
                Dim l_CrvOD As New List(Of devDept.Eyeshot.Entities.ICurve)
                Dim l_CrvID As New List(Of devDept.Eyeshot.Entities.ICurve)
                Dim CircleOD As New devDept.Eyeshot.Entities.Circle(PlaneZY, r_nozz)
                Dim CircleID As New devDept.Eyeshot.Entities.Circle(PlaneZY, r_nozz_inside)
                Call l_CrvOD.Add(CircleOD)
                Call l_CrvID.Add(CircleID)


                Dim RegionOD As New devDept.Eyeshot.Entities.Region(l_CrvOD)
                Dim RegionID As New devDept.Eyeshot.Entities.Region(l_CrvID)


                ' The tube runs from the nozzle end back past the stack axis by half the largest
                ' OD along the tilt. The excess inside the shell is cut away later. NozLen is in
                ' inches.
                Dim ProjectionTot As Double = NozLen() / 12 + OD_Noz_Max * 0.5 / Cos(Math.Abs(Tilt.Radians), False)
                Dim NozzleSolid As devDept.Eyeshot.Entities.Solid = RegionOD.ExtrudeAsSolid(-ProjectionTot, 0.01) 'Extrude Circle
                NozzleSolid.ExtrudeRemove(RegionID, -ProjectionTot, 0.01)

                ' Mirrors the solid for a negative tilt, which the rotation above does not
                ' distinguish.
                If Tilt.Degrees < 0 Then
                    NozzleSolid.Rotate(DegToRad(180), devDept.Geometry.Vector3D.AxisX)
                End If

                ' Y is vertical. The solid is lifted to the centreline elevation and then turned
                ' about Y to its plan angle.
                NozzleSolid.Translate(0, Elevation, 0)
                NozzleSolid.Rotate(Orientation.Radians, devDept.Geometry.Vector3D.AxisY)

                'Add the nozzle flange first, then the nozzle and then the repad last to create the penetration.
                'Use a subtraction process, where the extruded solids above are a subtraction process at penetrations. 

                Dim RepadSolid As New devDept.Eyeshot.Entities.Solid 'We need to declare these here becase they are also used in the flange.  If we declare them in the repad IF, then they would only be visible for the Repad.

                'First do the repad, which involves a subtraction at the OD of the nozzle
                If IsRepad() Then

                    'Add the repad to the nozzle using a subtraction of the old OD and the new OD
                    Dim r_OuterRepad As Double = r_nozz + Rw.Feet
                    ' The repad ring starts at the nozzle OD.
                    Dim r_InnerRepad As Double = r_nozz

                    l_CrvOD = New List(Of devDept.Eyeshot.Entities.ICurve)
                    l_CrvID = New List(Of devDept.Eyeshot.Entities.ICurve)

                    Dim CircleRepadOD As New devDept.Eyeshot.Entities.Circle(PlaneZY, r_OuterRepad)
                    Dim CircelRepadID As New devDept.Eyeshot.Entities.Circle(PlaneZY, r_InnerRepad)
                    Call l_CrvOD.Add(CircleRepadOD)
                    Call l_CrvID.Add(CircelRepadID)

                    RegionOD = New devDept.Eyeshot.Entities.Region(l_CrvOD)
                    RegionID = New devDept.Eyeshot.Entities.Region(l_CrvID)

                    'The radients should be parallel, so the extrude vector is normal to the ZY plane via axisx
                    RepadSolid = RegionOD.ExtrudeAsSolid(-ProjectionTot, 0.01) 'Extrude Circle
                    RepadSolid.ExtrudeRemove(RegionID, -ProjectionTot, 0.01)
                    RepadSolid.Translate(0, Elevation, 0)
                    RepadSolid.Rotate(Orientation.Radians, devDept.Geometry.Vector3D.AxisY)

                    'Create a Region based upon the stack OD to remove the excess nozzle and repad.

                    Dim ElTopStack As Double = Elevation + Dact_Draw + Rw.Feet
                    Dim ElBotStack As Double = Elevation - OD_Noz_Max * 0.5 * Tan(Tilt.Radians, False) - Dact_Draw - Rw.Feet

                    ' Clamped to the first diameter entry's elevation and to zero, so the cutting
                    ' profile stays within the stack.
                    If ElTopStack > RiserDims.DiameterCol(0).Elevation Then ElTopStack = RiserDims.DiameterCol(0).Elevation
                    If ElBotStack < 0 Then ElBotStack = 0

                    Dim r_ODTop As Double = RiserDims.FindOD(ElTopStack, 0).Feet + Rt.Feet 'Use the OD from the Riser since it adjusts to the repad thickness precisely
                    Dim r_ODBot As Double = RiserDims.FindOD(ElBotStack, 0).Feet + Rt.Feet

                    ' This profile is revolved about the stack axis to remove the repad lying
                    ' outside the shell surface.
                    Dim RevolvePath2 = New devDept.Eyeshot.Entities.LinearPath(New devDept.Geometry.Point3D() _
                                                        {New devDept.Geometry.Point3D(-2 * r_ODBot, ElBotStack, 0), New devDept.Geometry.Point3D(-r_ODBot / 2, ElBotStack, 0), New devDept.Geometry.Point3D(-r_ODTop / 2, ElTopStack, 0),
                                                         New devDept.Geometry.Point3D(-2 * r_ODTop, ElTopStack, 0), New devDept.Geometry.Point3D(-2 * r_ODBot, ElBotStack, 0)})

                    Dim RevolveRegion2 As New devDept.Eyeshot.Entities.Region(RevolvePath2)

                    RepadSolid.RevolveRemove(RevolveRegion2, 0, 2 * Math.PI, devDept.Geometry.Vector3D.AxisY, devDept.Geometry.Point3D.Origin, 100, 0.01)
                End If

                'Now add the Flange stuff
                If Flange.Specification.NotIn("None") Then
                    Dim PlaneFlange As devDept.Geometry.Plane = PlaneZY
                    ' Moves the flange plane to the end of the tilted extrusion.
                    PlaneFlange.Translate(ProjectionTot * System.Math.Cos(Tilt.Radians), -ProjectionTot * System.Math.Sin(Tilt.Radians), 0)

                    l_CrvOD = New List(Of devDept.Eyeshot.Entities.ICurve)
                    l_CrvID = New List(Of devDept.Eyeshot.Entities.ICurve)

                    Dim CircleFlangeOD As New devDept.Eyeshot.Entities.Circle(PlaneFlange, Flange.OD.Feet / 2)
                    Dim CircleFlangeID As New devDept.Eyeshot.Entities.Circle(PlaneFlange, r_nozz) 'Use the nozzle radius

                    Call l_CrvOD.Add(CircleFlangeOD)
                    Call l_CrvID.Add(CircleFlangeID)

                    Dim RegionFlangeOD As New devDept.Eyeshot.Entities.Region(l_CrvOD)
                    Dim RegionFlangeID As New devDept.Eyeshot.Entities.Region(l_CrvID)

                    Dim FlangeSolid As devDept.Eyeshot.Entities.Solid = RegionFlangeOD.ExtrudeAsSolid(Flange.T.Feet, 0.01) 'Extrude Circle
                    FlangeSolid.ExtrudeRemove(RegionFlangeID, Flange.T.Feet, 0.01)
                    FlangeSolid.Translate(0, Elevation, 0)
                    FlangeSolid.Rotate(Orientation.Radians, devDept.Geometry.Vector3D.AxisY)

                    ' Same mirror as the nozzle, so the flange stays on the nozzle end.
                    If Tilt.Degrees.Value < 0 Then
                        FlangeSolid.Rotate(DegToRad(180), devDept.Geometry.Vector3D.AxisX)
                    End If
                    el.Add(FlangeSolid, Layer)

                End If

                'Now create the Neck of the nozzle
                'Radial projection is based upon the OD at the Elevation
                'Thickness is based upon the thickness of the shell.
                'This is to punch the completed hole in the stack


                'Start drawing the Nozzle + Repad
                Dim ELtpR As Double 'Top of Repad or Top of Nozzle (if no Repad)
                Dim ELbtR As Double 'Bottom of Repad or Top of Nozzle (if no Repad)

                Dim H_Rep_W_In_Stack As Double 'Repad height used in the stack (takes into account the OD vs Elev change from the stack top to the repad top)

                'See if the repad is within the stack, or if it's enclosed in a radial line
                'Set the correct values for the repad OD in terms of the stack
                'Bottom of repad can actually be above the top of the repad if the nozzle is steep

                If IsRepad() Then
                    ' The repad widens the band by Rw on each side.
                    H_Rep_W_In_Stack = Dact_Draw + 2 * Rw.Feet
                Else
                    H_Rep_W_In_Stack = Dact_Draw
                End If

                ELtpR = Elevation + H_Rep_W_In_Stack / 2
                ' Lowered by the drop of the axis across half the stack and by half the band
                ' height along the tilt.
                ELbtR = Elevation - OD_Noz_Max * 0.5 * Tan(System.Math.Abs(Tilt.Radians), False) - 0.5 * H_Rep_W_In_Stack / Cos(Math.Abs(Tilt.Radians), False)

                If ELtpR > RiserDims.DiameterCol(0).Elevation Then ELtpR = RiserDims.DiameterCol(0).Elevation
                If ELbtR < 0 Then ELbtR = 0

                ' Mirrors both limits about the centreline elevation, matching the flipped solids.
                If Tilt.Degrees < 0 Then    'Tilt is negative, so flip the repad
                    ELtpR = Elevation + (Elevation - ELtpR)
                    ELbtR = Elevation + (Elevation - ELbtR)
                End If

                ' Uses the shell thickness at the centreline for both limits, giving the inside
                ' diameter of the shell.
                Dim ODTP As Double = Riser.Dims.FindOD(ELtpR, 0).Feet - 2 * Thk.Feet
                Dim ODbtp As Double = Riser.Dims.FindOD(ELbtR, 0).Feet - 2 * Thk.Feet

                ' This profile runs from the stack axis to the shell inside surface. Revolving it
                ' punches away the nozzle and repad inside the shell.
                Dim RevolvePath = New devDept.Eyeshot.Entities.LinearPath(New devDept.Geometry.Point3D() _
                                            {New devDept.Geometry.Point3D(0, ELbtR, 0), New devDept.Geometry.Point3D(-ODbtp / 2, ELbtR, 0), New devDept.Geometry.Point3D(-ODTP / 2, ELtpR, 0),
                                             New devDept.Geometry.Point3D(0, ELtpR, 0), New devDept.Geometry.Point3D(0, ELbtR, 0)})
                Dim RevolveRegion As New devDept.Eyeshot.Entities.Region(RevolvePath)

                NozzleSolid.RevolveRemove(RevolveRegion, 0, 2 * Math.PI, devDept.Geometry.Vector3D.AxisY, devDept.Geometry.Point3D.Origin, 100, 0.01)

                If IsRepad() Then
                    RepadSolid.RevolveRemove(RevolveRegion, 0, 2 * Math.PI, devDept.Geometry.Vector3D.AxisY, devDept.Geometry.Point3D.Origin, 100, 0.01)
                    ' The global elevation offset is applied only after all cuts, so every cut
                    ' shares one frame.
                    RepadSolid.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)

                    el.Add(RepadSolid, Layer)
                End If

                NozzleSolid.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)
                el.Add(NozzleSolid, Layer)
            End If

            ' Shifts the finished entities when a liner adjustment is supplied.
            Adjust?.TranslateOrigin(el)
        Catch ex As Exception
            ' Any failure draws nothing for this nozzle instead of throwing to the caller.
            Entities = New devDept.Eyeshot.EntityList
            Exit Function
        End Try

        Return el

    End Function

    Public Function Eff_Width(ByVal _Elev As Double) As Double

        'Return 0 if Elev not in Nozzle range
        'Return effective width Be,i if Elev in nozzle range
        Dim Hi As Double

        If Elev_In_Noz(_Elev) Then
            ' Half-chord of the nozzle circle at _Elev, in inches. For example, Dact = 12 in with
            ' _Elev 0.25 ft above centre gives sqrt(36 - 9) = 5.196, a width of 10.39 in.
            Hi = ((Dact.Inches / 2) ^ 2 - (12 * Elevation - 12 * _Elev) ^ 2) ^ 0.5
            ' Elev_In_Noz uses the tilted band, which can be taller than D/2, so the root can be
            ' of a negative number.
            If Double.IsNaN(Hi) Then Hi = 0
            Eff_Width = 2 * Hi

        Else
            Eff_Width = 0
        End If

    End Function
    Public Function Eff_Width_Repad(ByVal _Elev As Double) As Double

        'Return 0 if Elev not in Nozzle range
        'Return effective width Be,i if Elev in nozzle range
        Dim Hi As Double
        Dim Hi2 As Double

        If Elev_In_Noz(_Elev) Then
            Hi = ((Dact.Inches / 2) ^ 2 - (12 * Elevation - 12 * _Elev) ^ 2) ^ 0.5
            If Double.IsNaN(Hi) Then Hi = 0
            Hi = 2 * Hi
            If Double.IsNaN(Hi) Then Hi = 0


            Hi2 = ((Dact.Inches / 2 + Rw.Inches) ^ 2 - (12 * Elevation - 12 * _Elev) ^ 2) ^ 0.5
            If Double.IsNaN(Hi2) Then Hi2 = 0
            ' Returns half the difference between the outer chord and the nozzle chord.
            Eff_Width_Repad = (2 * Hi2 - Hi) / 2
        Else
            Eff_Width_Repad = 0
        End If

    End Function
#End Region

#Region " NOZZLE LOADS "
    Public Function WRC107() As Boolean
        Try
            ' A missing or failing load collection reads as "no WRC check".
            Return NozLoads.Any(Function(NozLoad As ClsNozzleLoad) NozLoad.WRC107)
        Catch
            Return False
        End Try
    End Function
    Public Function IsLoads() As Boolean
        'Determine if there are any loads
        'We don't want to consider a load that is specified, but there
        'was no load value there.  Otherwise it causes the program to 
        'execute unnecessarily which doesn't effect the results, but slows down the execution
        If NozLoads Is Nothing OrElse NozLoads.Count = 0 Then
            Return False
        Else
            ' A load counts only if at least one of its six components is nonzero.
            Return NozLoads.Any(Function(Load) Load.Fx.IsNotZero Or
                                                Load.Fy.IsNotZero Or
                                                Load.Fz.IsNotZero Or
                                                Load.Mx.IsNotZero Or
                                                Load.My.IsNotZero Or
                                                Load.Mz.IsNotZero)
        End If
    End Function
    Public Function CheckNozLoads(TOCLevel As Integer, Prefix As String, RisElems As ClsRisElem_Collection, ByRef Result As String) As ClsOutput_Collection
        'So lets make a fictitious PtLoad for each nozzle.  If there is more than one load, then loop it
        Try
            ' With no flagged or nonzero loads, Nothing is returned and Result is left as passed
            ' in.
            If WRC107() And IsLoads() Then

                Dim s As New ClsOutput_Collection
                Dim Sb As New ClsOutput_Collection

                'Nozzle Details

                'Find the Shell Us for the corroded thickness
                Dim Ds As New Units.Length(Me, Html.Subscript("D", "s"), "Outer Diameter of Stack @ Nozzle", Nothing,
                                           PublicConst.Sign.Signed, "CheckNozLoads") With {.SetDefaultValue = Units.Length.From.Feet(RisElems.Find_OD(Elevation, False))}

                Dim ElevIndex As Integer = RisElems.FindElevIndex(Elevation)
                Dim Ts As New Units.Length(Me, Html.Subscript("T", "s"), "Corroded Thickness of Stack @ Nozzle", Nothing, PublicConst.Sign.Signed, "CheckNozLoads") With {.SetDefaultValue = Units.Length.From.Inches(RisElems.Thick(ElevIndex, True))}


                Dim RisElem = RisElems(ElevIndex)

                Dim TestitemEff As New Units.Length(Me, Html.Subscript("T", "eff"), "", Nothing, PublicConst.Sign.Signed, "CheckNozLoads")
                Dim testItemRcyl As New Units.Length(Me, Html.Subscript("R", "cyl"), "", Nothing, PublicConst.Sign.Signed, "CheckNozLoads")

                Sb.Add(Ds, Ts)
                If IsRepad() Then
                    ' For example, Ts = 0.25 in and Rt = 0.375 in give sqrt(0.0625 + 0.1406) =
                    ' 0.451 in.
                    TestitemEff.Inches.Value = ((Ts.Inches) ^ 2 + (Rt.Inches) ^ 2) ^ 0.5
                    TestitemEff.Description = $"Effective Thickness: ({Ts.Squared}+{Rt.Squared}){SquareRoot("")}"
                    ' Equals the formula shown in the description. For example, Ds = 96, Rt = 0.5
                    ' and Ts = 0.25 give 48.125 in.
                    testItemRcyl.Inches.Value = 0.5 * (Ds.Inches + Rt.Inches - Ts.Inches)
                    testItemRcyl.Description = $"Mean Cylinder Radius: [({Ds}+2•{Rt})+({Ds}-2•{Ts})]/4"

                    Sb.Add(Rw, Rt, TestitemEff, testItemRcyl)
                Else
                    TestitemEff.Inches.Value = Ts.Inches
                    TestitemEff.Description = $"Effective Thickness: {Ts}"
                    ' For example, Ds = 96 in and Ts = 0.25 in give 47.875 in.
                    testItemRcyl.Inches.Value = Ds.Inches / 2 - Ts.Inches / 2
                    testItemRcyl.Description = $"Mean Cylinder Radius: ({Ds}/2-{Ts}/2)"
                    Sb.Add(TestitemEff, testItemRcyl)

                End If

                Dim ClsAllowStrEx = AllowLocalStress.AllowLocalStressASME(Me, RisElem.FyH, RisElem.AllowH * 3.5, RisElem.AllowH)
                Sb.Add(ClsAllowStrEx)

                Sb.AddBlank()

                Dim Ls As New List(Of Object)
                Dim ClsTablesOut As New List(Of ClsOutput_Collection)
                Dim ClsWorstCase As New List(Of ClsWorstCase_Collection)
                Dim DblRatio As New List(Of Double)
                Dim LoadDes As New List(Of Object)
                Dim LtDbPt01 As New List(Of Double)
                Dim LtVlPt01 As New List(Of Double)
                Dim LtVcPt01 As New List(Of Double)
                Dim LtMlPt01 As New List(Of Double)
                Dim LtMtPt01 As New List(Of Double)
                Dim LtMcPt01 As New List(Of Double)
                Dim LtDbPt01_g As New List(Of Double)
                Dim LtVlPt01_g As New List(Of Double)
                Dim LtVcPt01_g As New List(Of Double)
                Dim LtMlPt01_g As New List(Of Double)
                Dim LtMtPt01_g As New List(Of Double)
                Dim LtMcPt01_g As New List(Of Double)
                Dim Lap As New List(Of Object)
                Dim Ltyp As New List(Of Object)
                Dim LDnumb As New List(Of Integer)
                Dim LDLocGlob As New List(Of Object)

                ' Load numbers are 1-based and shared by both tables and the detailed output.
                Dim count As Integer = 0 'Initialize number of Liners as zero

                'OK, these are loads coming from the piping, but there is no equivalent WRC for it
                'So the idea is that we need to convert the loads in the global directions back to transform them to the nozzle position.  This is because the DFC transformations are coded for the nozzle.

                For Each NozLoad In NozLoads
                    Dim Sout As New ClsOutput_Collection
                    Dim ObjectWorstCase As New ClsWorstCase_Collection

                    count = count + 1

                    ' Loads are moved to the nozzle-shell intersection using the stack OD, tilt,
                    ' orientation and nozzle length in inches.
                    Dim Lcl_G_Nozz = NozLoad.TransformToLocalNozShellIntersection(Ds.Feet, Me.Tilt.Degrees, Me.Orientation.Degrees, NozLen())

                    Dim NozLoadFx As Double = Lcl_G_Nozz.Fx
                    Dim NozLoadFY As Double = Lcl_G_Nozz.Fy
                    Dim NozLoadFz As Double = Lcl_G_Nozz.Fz
                    Dim NozLoadMx As Double = Lcl_G_Nozz.Mx
                    Dim NozLoadMy As Double = Lcl_G_Nozz.My
                    Dim NozLoadMz As Double = Lcl_G_Nozz.Mz

                    If NozLoad.Description = Nothing Then NozLoad.Description = ""
                    LoadDes.Add(Left(NozLoad.Description, 20))
                    ' Divided by 1000 to match the kilo-unit columns of the summary table.
                    LtDbPt01.Add(NozLoad.Fx / 1000)
                    LtVlPt01.Add(NozLoad.Fy / 1000)
                    LtVcPt01.Add(NozLoad.Fz / 1000)
                    LtMlPt01.Add(NozLoad.Mx / 1000)
                    LtMtPt01.Add(NozLoad.My / 1000)
                    LtMcPt01.Add(NozLoad.Mz / 1000)
                    ' The transformed loads, as used in the WRC 537 check.
                    LtDbPt01_g.Add(NozLoadFx / 1000)
                    LtVlPt01_g.Add(NozLoadFY / 1000)
                    LtVcPt01_g.Add(NozLoadFz / 1000)
                    LtMlPt01_g.Add(NozLoadMx / 1000)
                    LtMtPt01_g.Add(NozLoadMy / 1000)
                    LtMcPt01_g.Add(NozLoadMz / 1000)
                    Lap.Add(NozLoad.LoadsApplied)
                    Ltyp.Add(NozLoad.LoadType)
                    LDnumb.Add(count)
                    LDLocGlob.Add(NozLoad.Locorglob)

                    Dim ClsPtLoad = NozLoad.ConvertToPtLoad
                    ClsPtLoad.Num = count

                    Dim ClsWRC537 As New NameSpaceWRC.ClsWRC537(TOCLevel, "Nozzle", ClsPtLoad, Axes.Y, Axes.X, Ds, Ts, Dact, T, ClsAllowStrEx, ObjectWorstCase, IsRepad(), Rt, Rw)

                    Sout.Add(ClsWRC537.Output(TOCLevel, $"{Prefix}Load # {count}", Nothing)) 'Pass in the ClsPtLoad
                    ClsWorstCase.Add(ObjectWorstCase)
                    ClsTablesOut.Add(Sout)
                    ' DblRatio and ClsTablesOut stay index-aligned, so MaxIndex selects the
                    ' matching detail table.
                    DblRatio.Add(ObjectWorstCase.FindMaxRatio)
                Next

                'Now we have the the worst case load
                Dim MaxRatio = DblRatio.Max
                ' Ties resolve to the first load.
                Dim MaxIndex = DblRatio.IndexOf(MaxRatio)

                ' A ratio of exactly 1 passes.
                Result = If(MaxRatio > 1, "FAIL", "PASS")

                'Put an * in the table in the table for the worst case
                Dim LoadCombo As New List(Of Object)
                For I = 0 To DblRatio.Count - 1
                    ' Any ratio within 0.01 of the maximum is starred, so several rows can be
                    ' starred while only MaxIndex is detailed.
                    If DblRatio(I).IsEqual(MaxRatio, 0.01) Then
                        LoadCombo.Add("*")
                    Else
                        LoadCombo.Add(" ")
                    End If
                Next

                Dim TableBase As New Reports.Add.ClsTableData(Me, TOCLevel, Prefix & "Nozzle WRC Load Summary", Nothing, "", False, True, True)
                TableBase.Cols.AddInteger(LDnumb, "Load", "Num")
                TableBase.Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, LoadDes)
                TableBase.Cols.AddDouble(Html.Subscript("F", "x"), "", PublicUnits.Unit.Force.Kip_KN, LtDbPt01)
                TableBase.Cols.AddDouble(Html.Subscript("F", "y"), "", PublicUnits.Unit.Force.Kip_KN, LtVlPt01)
                TableBase.Cols.AddDouble(Html.Subscript("F", "z"), "", PublicUnits.Unit.Force.Kip_KN, LtVcPt01)

                TableBase.Cols.AddDouble(Html.Subscript("M", "x"), "", PublicUnits.Unit.Moment.Kft_KNm, LtMlPt01)
                TableBase.Cols.AddDouble(Html.Subscript("M", "y"), "", PublicUnits.Unit.Moment.Kft_KNm, LtMtPt01)
                TableBase.Cols.AddDouble(Html.Subscript("M", "z"), "", PublicUnits.Unit.Moment.Kft_KNm, LtMcPt01)
                TableBase.Cols.AddCol("Local/", "Global", PublicUnits.Unit.String, 1, 1, LDLocGlob)
                TableBase.Cols.AddCol("Load", "Applied", PublicUnits.Unit.String, 1, 1, Lap)
                TableBase.Cols.AddCol("Load", "Type", PublicUnits.Unit.String, 1, 1, Ltyp)

                TableBase.Cols.AddDouble("Max", "Ratio", PublicUnits.Unit.Unity.Places3, DblRatio)

                TableBase.Cols.AddCol("Worst", "Case", PublicUnits.Unit.String, 1, 1, LoadCombo)
                TableBase.Notes.AddLine({"* is the worst case loading"})
                Call s.Add(TableBase.[With]())
                TableBase = Nothing

                'Summary table of transformed loads
                Dim TableTrans As New Reports.Add.ClsTableData(Me, TOCLevel, Prefix & "Summary Transformed Loads", Prefix & "WRC Load Summary of Transformed Loads",
                                                    "Transformation of Loads to Nozzle/Shell Intersection", False, True, True)

                TableTrans.Cols.AddInteger(LDnumb, "Load", "Num")
                TableTrans.Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, LoadDes)
                TableTrans.Cols.AddDouble(Html.Subscript("F", "xt"), "[P]", PublicUnits.Unit.Force.Kip_KN, LtDbPt01_g)
                TableTrans.Cols.AddDouble(Html.Subscript("F", "yt"), $"[{Html.Subscript("V", "l")}]", PublicUnits.Unit.Force.Kip_KN, LtVlPt01_g)
                TableTrans.Cols.AddDouble(Html.Subscript("F", "zt"), $"[{Html.Subscript("V", "c")}]", PublicUnits.Unit.Force.Kip_KN, LtVcPt01_g)
                TableTrans.Cols.AddDouble(Html.Subscript("M", "xt"), $"[{Html.Subscript("M", "t")}]", PublicUnits.Unit.Moment.Kft_KNm, LtMlPt01_g)
                TableTrans.Cols.AddDouble(Html.Subscript("M", "yt"), $"[{Html.Subscript("M", "c")}]", PublicUnits.Unit.Moment.Kft_KNm, LtMtPt01_g)
                TableTrans.Cols.AddDouble(Html.Subscript("M", "zt"), $"[{Html.Subscript("M", "l")}]", PublicUnits.Unit.Moment.Kft_KNm, LtMcPt01_g)

                TableTrans.Cols.AddCol("Load", "Type", PublicUnits.Unit.String, 1, 1, Ltyp)
                TableTrans.Cols.AddDouble("Max", "Ratio", PublicUnits.Unit.Unity.Places3, DblRatio)
                TableTrans.Cols.AddCol("Worst", "Case", PublicUnits.Unit.String, 1, 1, LoadCombo)
                TableTrans.Notes.AddLine({"* WRC 107 Analysis is based upon loads being at the Nozzle to Shell Interface"})
                TableTrans.Notes.AddLine({"* Values in [] represent those values that are used in WRC 537 stress analysis"})
                Call s.Add(TableTrans.[With]())
                TableTrans = Nothing


                s.AddBlank()
                s.AddHdr(TOCLevel, Prefix & "Worst Case Loads", Prefix & " Nozzle Load Detailed Calculations for Load Producing Highest Stress Ratio:", "Load #'s Refer to the Load # for the Nozzle Loads Only", Find_Result(MaxRatio, 1), HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                s.AddBlank()

                If Tilt.Degrees.IsNotZero Then
                    s.AddLineMulti("The nozzle is tilted and WRC 537/107 isn't equipped to handle that situation.  The loads have been transformed to be global at the Shell-Nozzle interface, and the nozzle is treated as a radial nozzle (No tilt).  This is intended to be a conservative approach, since a radial nozzle has a smaller contact area with the shell than a tilted nozzle; however, please review these results with caution, and consider Finite Element Analysis in order to get a more accurate analysis.",
                                   Windows.Media.Colors.DarkGoldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                    s.AddBlank()
                End If
                'Table of details at each load

                s.Add(Sb)

                s.Add(ClsTablesOut(MaxIndex)) 'Only output the worst case

                Return s
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure returns Nothing. Result may already hold PASS or FAIL.
            Return Nothing
        End Try

    End Function
#End Region

#Region " SOLVE NOZZLE GEOMETRY "

    Private Function Calc_OD_Top_Initial() As Double
        ' The fallback OD of 1.5 times Dact matches Calc_El_Top_Initial.
        Return If(RiserDims IsNot Nothing, CDbl(RiserDims.FindOD(Calc_El_Top_Initial(), 0).Feet), 1.5 * Dact.Inches / 12)
    End Function

    Private Function Calc_Cone_Slope() As Double
        'Find OD at El and +1 foot above El
        Dim OD_u As CommonUnit = RiserDims.FindOD(Elevation, 0).Feet
        Dim OD_u1 As CommonUnit = RiserDims.FindOD(Elevation + 1, 0).Feet
        ' Positive when the stack narrows going up. For example, 10 ft at the centreline and 9.9
        ' ft one foot higher give 0.1.
        Dim OD_dD As Double = (OD_u - OD_u1) / 1.0#
        Calc_Cone_Slope = OD_dD
    End Function
    Private Function Calc_Dist_Pen_Upr(ByVal y As Double, ByVal ODtop As Double, ByVal ELtop As Double) As Double
        'Given CL of nozzle at a distance Theta above Horizontal and y above Elevation
        'Calculate the distance along the midplane from the stack centerline to the 
        'penetration through the stack.  Assume a linear taper (but not uniform - makes problem more
        'difficult to solve)
        'start with top

        Dim OD As Double = ODtop + Calc_Cone_Slope() * (ELtop - Elevation - y)
        Dim Dist_Pen_Upr As Double
        If OD > Dact.Feet Then
            ' For example, OD = 10 ft and Dact = 2 ft give sqrt(25 - 1) = 4.899 ft. A nozzle as
            ' wide as the shell or wider returns 0.
            Dist_Pen_Upr = ((OD / 2) ^ 2 - (Dact.Feet / 2) ^ 2) ^ 0.5
        Else
            Dist_Pen_Upr = 0
        End If
        Return Dist_Pen_Upr
    End Function

    Private Function Calc_x_upr(ByVal y As Double) As Double
        Dim d As CommonUnit = Dact.Feet
        Dim Theta As CommonUnit = Tilt.Radians

        Calc_x_upr = (0.5 * d * System.Math.Cos(Theta) + 0.5 * d * System.Math.Sin(Theta) * System.Math.Tan(Theta) - y) / System.Math.Tan(Theta)

    End Function

    Private Function Calc_x_lwr(ByVal y As Double) As Double

        Calc_x_lwr = (-0.5 * Dact.Inches * System.Math.Cos(Tilt.Radians) - 0.5 * Dact.Inches * System.Math.Sin(Tilt.Radians) * System.Math.Tan(Tilt.Radians) - y) / System.Math.Tan(Tilt.Radians)

    End Function

    Public Function SolveNozzleGeometry() As Boolean
        Try
            ' While this flag is set, the ELtop and ELbot getters do not call back into this
            ' method. The search reads ELtop, so without the flag it would recurse.
            Solving_Geometry = True
            Dim El_Top_Init As Double = Calc_El_Top_Initial()
            Dim OD_Top_Init As Double = Calc_OD_Top_Initial()

            ' With no stack OD at the nozzle there is nothing to intersect, so no geometry is
            ' solved.
            If OD_Top_Init.IsZero(0.0001) Then Return False

            Dim X_upr As Double
            Dim Dist_Pen_Upr As Double
            Dim Err As Double
            Dim y_Chg As Double = 0.001
            Dim d_y As Double = 0.001       'Was 0.0012' was not enough.  Ended up with an infinite loop  Increments of change in y from El_Top
            Dim y As Double = d_y
            Dim d_y_Start As Double = d_y
            Dim PrevErrSign As Integer = 0
            Dim Stck_Cone As Double

            Stck_Cone = Calc_Cone_Slope()

            ELtop = El_Top_Init                 'First guess is the larger of the two - Top Sim or Top Act (not iterating the top of Actual because it is always above the Sim)
            Dim CtrIter As Integer = 0

            ' Search for the offset y above the first-guess top at which the tilted nozzle's upper
            ' edge meets the shell. Each step moves y by d_y toward the side that shrinks Err.
            ' "Continue Do" skips the pass counter below, so this inner search has no iteration
            ' cap of its own.
            Do
                Dist_Pen_Upr = Calc_Dist_Pen_Upr(y, OD_Top_Init, ELtop)

                ' With Stck_Cone at or below 0.01, or with no tilt, X_upr is set equal to
                ' Dist_Pen_Upr. Err is then zero and the search converges on the first pass.
                If Stck_Cone <= 0.01 Then 'Plate case
                    X_upr = Dist_Pen_Upr
                ElseIf Stck_Cone > 0.01 And Tilt.Degrees.IsZero(0.01) Then 'Vertical tilt case
                    X_upr = Dist_Pen_Upr
                Else        'All other general shell and tilted nozzle cases
                    ' Calc_x_upr divides by Tan(Tilt), so it is only reached when the tilt is not
                    ' zero.
                    X_upr = Calc_x_upr(y)
                End If

                Err = X_upr - Dist_Pen_Upr

                If Math.Abs(Err) <= y_Chg Then
                    'Converged with y solved
                Else
                    If PrevErrSign <> 0 AndAlso Math.Sign(Err) <> PrevErrSign Then d_y = d_y / 2
                    PrevErrSign = Math.Sign(Err)
                    If Err > 0 Then
                        y = y + d_y
                    Else
                        y = y - d_y
                    End If
                    Continue Do
                End If

                If Calc_Cone_Slope() <= 0.01 Then 'Plate case
                    ELtop = El_Top_Init
                Else
                    ELtop = El_Top_Init + y
                End If
                OD_Top_Init = RiserDims.FindOD(ELtop, 0).Feet

                CtrIter += 1
                d_y = d_y_Start
                PrevErrSign = 0
                ' The outer update runs twice. The second pass repeats the search with the OD and
                ' top elevation found in the first.
                If CtrIter > 1 Then Exit Do

            Loop


            'Exiting the loop

            ELbot = Calc_El_Bot(ELtop)

            Dim OD_El_Bot As CommonUnit = RiserDims.FindOD(ELbot, 0).Feet
            Dim Dact_u As CommonUnit = Dact.Feet
            Dim Theta As CommonUnit = Tilt.Radians
            ' Straight-line distance from the stack axis at the centreline elevation to the shell
            ' surface at ELbot.
            Dim Dist_Nozz_Adj As Double = ((Elevation - ELbot) ^ 2 + (OD_El_Bot / 2) ^ 2) ^ 0.5

            ' Centreline length from the stack axis to the nozzle end. For example,
            ' Elevation-ELbot = 1 ft and OD_El_Bot/2 = 4 ft give sqrt(17) = 4.123 ft. With Dact/2
            ' = 1 ft that becomes sqrt(17-1) = 4 ft, plus a 1 ft Projection gives 5 ft.
            Projection_CtrLine = ((Dist_Nozz_Adj) ^ 2 - (Dact_u / 2) ^ 2) ^ 0.5 + Projection.Feet
            Return True

        Catch ex As Exception
            Return False
        Finally
            Solving_Geometry = False
        End Try

    End Function

    Public Property Projection_CtrLine As Double
        Get
            Return _Projection_CtrLine
        End Get
        Set(value As Double)
            _Projection_CtrLine = value
        End Set
    End Property
    Dim _Projection_CtrLine As Double
    Private Property Solving_Geometry As Boolean

#End Region

#Region " NOZZLE PROPERTIES "
    Public ReadOnly Property RiserDims As RiserDims.ClsRiserDims
        Get
            ' With no riser, a new ClsRiserDims is built from this nozzle on every read.
            Return If(Riser?.Dims, New RiserDims.ClsRiserDims(Me))
        End Get
    End Property

    Public Function NozLen() As Double
        Try
            ' Inches. For example, a 12 in projection with Dact = 12 in at 30° gives 12 + 6 ×
            ' 0.577 = 15.46 in.
            Return Projection.Inches + 0.5 * Dact.Inches * Tan(Tilt.Radians, False)

        Catch ex As Exception
            NozLen = 0
        End Try
    End Function
#End Region

#Region " OUTPUT "
    Public Function Generate_Output(TOCLevel As Integer, Index As Integer, Result As String) As ClsOutput_Collection
        Try
            Dim s As New ClsOutput_Collection
            Dim RiserName = Parents.FindParent(Of ClsRiser)(Me)?.Name
            ' With no parent riser, the name part is empty.
            s.AddHdr(TOCLevel, $"{RiserName}Nozzle # " & Index.ToString & " WRC 107 Analysis",
                                "Nozzle # " & Index.ToString & ": Check Nozzle Loads Per WRC 107/537",
                                "Description: " & Me.Desc,
                         Result, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

            s.AddBlank()
            s.Add("Elev", "Elev of Ctr of Nozzle to Ctr of Stack Intersection", Elevation, "ENGLISH", PublicUnits.Unit.Elevation.Flex3)
            s.Add(Dact, T, Projection, Rw, Rt, Tilt, Orientation, FlangeWidth, FlangeThk)
            s.AddBlank()

            Return s
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
#End Region

#Region " DUCT WT "
    Public Function Duct_Wt(ByVal Dens As Double, ByVal ThkUsed As Double, ByRef COG_Elev As Double) As Double

        ' Dact_u is in inches and Dact_d in feet.
        Dim Dact_u As Double = Dact.Inches
        Dim Dact_d As Double = RiserDims.FindOD(Elevation, 0).Feet
        Dim OutVol_Tube As Double
        Dim COG_Tube As Double

        COG_Elev = 0

        '1) Areas Inside and Outside penetrating the plate meeting tilted nozzle
        '2) Area of region of attachment underneath the plate
        '3) Area of region of attachment above the plate

        'Duct
        OutVol_Tube = 0.7853981633974483 * ((Dact_u / 12) ^ 2 - (Dact_u / 12 - 2 * ThkUsed / 12) ^ 2) * Projection.Feet * Dens
        COG_Tube = ELbot + Dact_u / 12 * 0.5 * Cos(Tilt.Radians, False) - Projection.Feet * 0.5 * Sin(Tilt.Radians, False)


        'Penetration punched above CL of stack by Dact-section above 
        Dim Dact_a As Double = Dact_u * Tan(Tilt.Radians, False)
        Dim Vol_Tube_Above_CL As Double
        Dim COG_Tube_Above_CL As Double
        ' Zero when the nozzle is not tilted.
        Vol_Tube_Above_CL = If(Tilt.Degrees <> 0, 0.7853981633974483 * ((Dact_u / 12) ^ 2 - (Dact_u / 12 - 2 * ThkUsed / 12) ^ 2) * (1.0 * Dact_a / 12) * Dens, 0)
        COG_Tube_Above_CL = ELbot + 2 / 3 * Dact_u * Cos(Tilt.Radians, False) * (1 / 12) + 1 / 3 * Dact_a * Sin(Tilt.Radians, False) * (1 / 12)

        'Penetration punched below CL of stack by r_stack_cos(90-theta)=r_cos90costheta + rstack_sin90sintheta = 0 +
        Dim Dact_b As Double
        Dim Vol_Tube_Below_CL As Double
        Dim COG_Tube_Below_CL As Double
        ' Depth of the shell arc under the nozzle's half-width, in feet. For example, an 8 ft
        ' stack with Dact = 24 in gives 4 - sqrt(16 - 1) = 0.127 ft.
        Dact_b = 0.5 * Dact_d - ((Dact_d * 0.5) ^ 2 - (Dact_u / 24) ^ 2) ^ 0.5
        Dim Dact_c As Double = Dact_u / (12 * Cos(Tilt.Radians, False))
        Vol_Tube_Below_CL = If(Tilt.Degrees <> 0, 0.7853981633974483 * ((Dact_u / 12) ^ 2 - (Dact_u / 12 - 2 * ThkUsed / 12) ^ 2) * Dact_b * Dens, 0)
        COG_Tube_Below_CL = ELbot + Dact_b * Tan(Tilt.Radians, False) + Dact_c * 0.5 'This is a sloped region whose COG occurs at the mid height

        Duct_Wt = OutVol_Tube + Vol_Tube_Above_CL + Vol_Tube_Below_CL

        COG_Elev += OutVol_Tube * COG_Tube
        COG_Elev += Vol_Tube_Above_CL * COG_Tube_Above_CL
        COG_Elev += Vol_Tube_Below_CL * COG_Tube_Below_CL
        ' A zero total weight makes COG_Elev NaN.
        COG_Elev /= Duct_Wt

    End Function

#End Region

#Region " HOLE WT "
    Public Function Hole_Wt(ByVal Dens As Double, ByVal Thickness As Double, ByVal IsRefractory As Boolean, ByRef COG_Elev As Double) As Double

        Dim ODstack As Units.Length = FindOD(Elevation, 0)
        Dim ThkStack As Units.Length = FindThk(Elevation, False, 0)
        Dim ODstack_u As Double

        ' For refractory, the inside diameters of both the stack and the nozzle are used, reduced
        ' further by the lining.
        If IsRefractory Then
            ODstack_u = ODstack.Feet - 2 * ThkStack.Feet
        Else
            ODstack_u = ODstack.Feet
        End If
        Dim Dact_u As Double

        If IsRefractory Then
            Dact_u = Dact.Feet - 2 * T.Feet - 2 * Thickness / 12
        Else
            Dact_u = Dact.Feet - 2 * T.Feet
        End If
        ' Clamped so a thick lining cannot give a negative opening.
        If Dact_u < 0 Then Dact_u = 0


        '1) Areas Inside and Outside penetrating the plate meeting tilted nozzle
        '2) Area of region of attachment underneath the plate
        '3) Area of region of attachment above the plate

        Dim Ang As Double = ValretroFunctions.Calc_Arc_Total_Angle_Rad(Dact_u, ODstack_u / 2) * 180 / Math.PI

        ' An ellipse of semi-axes a and a/cos(tilt), times the thickness in inches /12. For
        ' example, Dact_u = 2 ft, no tilt and 0.25 in give π × 0.25/12 = 0.0654 ft³.
        Hole_Wt = Math.PI * (0.5 * Dact_u) * (0.5 * Dact_u / ValretroFunctions.Cos(Tilt.Radians, False)) * Thickness * Dens / 12

        COG_Elev = Hole_COG
    End Function
    Private ReadOnly Property Hole_COG As Double
        Get
            Return (ELtop + ELbot) / 2
        End Get
    End Property
#End Region

#Region " ICoG and IWeight Interface  (Weight info) "

    Private ReadOnly Property Dens As Double 'Intermediate variable for Rho of the stack (not the repad, but they are likely very similar)
        Get
            Return FindMaterial(Elevation).Density
        End Get
    End Property

    Public ReadOnly Property WtRemovedShell As Double
        Get
            Dim CoG As Double
            ' Negative, because the cut-out shell is subtracted from the nozzle's weight.
            Return -Hole_Wt(Dens, FindThk(Elevation, False, 0).Inches, False, CoG)
        End Get
    End Property
    Public Property WtRemovedShellUI As UIEntry
        Get
            Return _WtRemovedShellUI
        End Get
        Set(value As UIEntry)
            _WtRemovedShellUI = value
        End Set
    End Property
    <NonSerialized> Private _WtRemovedShellUI As UIEntry

    Public ReadOnly Property WtNozzleNeck As Double
        Get
            Dim CoG As Double
            Return Duct_Wt(Dens, T.Inches, CoG)
        End Get
    End Property
    Public Property WtNozzleNeckUI As UIEntry
        Get
            Return _WtNozzleNeckUI
        End Get
        Set(value As UIEntry)
            _WtNozzleNeckUI = value
        End Set
    End Property
    <NonSerialized> Private _WtNozzleNeckUI As UIEntry

    Public ReadOnly Property WtRepad As Double
        Get
            If IsRepad() Then
                Return 0.7853981633974483 * ((Dact.Inches + Rw.Inches * 2) ^ 2 - Dact.Inches ^ 2) * Rt.Inches * Dens / 1728
            Else
                Return 0
            End If
        End Get
    End Property
    Public Property WtRepadUI As UIEntry
        Get
            Return _WtRepadUI
        End Get
        Set(value As UIEntry)
            _WtRepadUI = value
        End Set
    End Property
    <NonSerialized> Private _WtRepadUI As UIEntry

    Public ReadOnly Property WtFlange As Double
        Get
            ' The flange dimensions are re-estimated from Dact and T before every weight read.
            UpdateStandardFlange()
            Return Flange.Weight.Lb.Value
        End Get
    End Property
    Public Property WtFlangeUI As UIEntry
        Get
            Return _WtFlangeUI
        End Get
        Set(value As UIEntry)
            _WtFlangeUI = value
        End Set
    End Property
    <NonSerialized> Private _WtFlangeUI As UIEntry

    Public ReadOnly Property WtExternal As Double
        Get
            Dim NozLoad = NozLoads.Global_Worst_DeadWt(Me, "Dead")
            Dim CoG As Double = Elevation
            ' Sign flipped so a downward dead load reads as a positive weight.
            Return -NozLoad.Fy
        End Get
    End Property
    Public Property WtExternalUI As UIEntry
        Get
            Return _WtExternalUI
        End Get
        Set(value As UIEntry)
            _WtExternalUI = value
        End Set
    End Property
    <NonSerialized> Private _WtExternalUI As UIEntry

    Public Overrides Property COG As Double
        Get

            Dim CoGNozR = 0.0
            Hole_Wt(Dens, FindThk(Elevation, False, 0).Inches, False, CoGNozR)
            Dim CoGDact = 0.0
            Duct_Wt(Dens, T.Inches, CoGDact)

            ' The repad and flange are placed at the nozzle mid-elevation.
            Dim CoGRepad As Double = (ELtop + ELbot) * 0.5
            Dim CoGFlange As Double = (ELtop + ELbot) * 0.5
            Dim WtRisComps = WtRemovedShell * CoGNozR + WtNozzleNeck * CoGDact + WtRepad * CoGRepad + WtFlange * CoGFlange
            ' Divides by the total weight, so a zero total gives no finite COG. Writes to COG are
            ' ignored.
            Return WtRisComps / Weight.Lb

        End Get
        Set

        End Set
    End Property

    Public Overrides Property WeightValue As Double
        Get
            Return WtRemovedShell + WtNozzleNeck + WtRepad + WtFlange 'Don't include External (external is part of the stack load)
        End Get
        Set(value As Double)
            'Don't set it, it is inferred, otherwise you may have an infinite recursion since all other values of weight reference the gross weight of the column

        End Set
    End Property
#End Region

#Region " IFileIO "
    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        LineIO(prefix & "Desc", Desc, "")
        LineIO(prefix & "Elev", Elevation, 0)

        Dact.Inches.LineIO(prefix & "ActualOuterDia", 0)
        T.Inches.LineIO(prefix & "Thk", 0)

        LineIO(prefix & "NomDiaDual", NomDiaDual, ClsPipeData.List_NomDiaDual(0))
        ' Schedule is read after NomDiaDual, since a diameter change can reset the schedule to the
        ' first entry in its list.
        LineIO(prefix & "Schedule", Schedule, "Std")

        Rw.Inches.LineIO(prefix & "Repad_Width", 0)
        Rt.Inches.LineIO(prefix & "Repad_Thk", 0)
        Tilt.Degrees.LineIO(prefix & "Tilt", 0)
        Projection.Inches.LineIO(prefix & "Projection", 0)

        BreachAnal.All.LineIO(prefix & "BreachAnal", True)
        'Nozzle Orientations
        If IsLiner() Then
            Orientations.FileIO(prefix)
        Else
            Orientation.Degrees.LineIO(prefix & "Orientation", 0)
        End If

        Flange.FileIO(prefix)
        NozLoads.FileIO(prefix)
    End Sub
#End Region
End Class
