' Abstract base for vortex shedding checks under a selectable standard. It holds the shared user
' inputs (stack arrangement, group spacing, custom Strouhal number, diameter override, number of
' modes), the FEA model and dynamic mode, and three load collections: static, fatigue and
' along-wind. Each collection becomes a report section and a primary load case on the FEA model.
' Setters call Validate, which is guarded by DisableValidation. StackArrangementsOutput copies the
' worst-case arrangement's mode and loads into this instance. The code descriptions come from a
' shared XML table looked up by Code_Vortex.
Imports ZalsaDex.General
Imports System.Math
Imports ZalsaDex.Structures
Imports MathNet.Numerics
Imports ZalsaDex.ValretroClasses
Imports System.Windows

Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Riser

<Serializable>
Public MustInherit Class VortexBase
    Inherits CodeBase
    Implements IVortexStandardBase
    Implements IUserInput


    ''' <summary>
    ''' Creates the FEA holder bound to Riser and the UI entries. The visibility lambdas are stored
    ''' and run later against the instance, so they always see the current Arrangement and override
    ''' state.
    ''' </summary>
    Sub New()
        FEA = New ClsRisFEA With {.Riser = Riser}
        DynMode = New ClsDynMode

        ArrangementUI = New UIDropDown(Me, NameOf(Arrangement), "Arrangement", ArrangementToolTip, NameOf(ArrangementUI)) With {.Description = "Stack Arrangement", .BindItemSource = NameOf(ArrangementList)}

        _SpacingToolTip = "When Group is specified then the center to center distance of the stacks/chimneys are required."
        _SpacingDesc = "Center to Center Spacing of Chimneys"

        ' The spacing entry shows only while Arrangement is "Group". The tooltip and description
        ' are set just above because SpacingToolTip and SpacingDesc read those fields.
        SpacingUI = New UIEntry(Me, NameOf(Spacing), PublicConst.UITypes.DoubleU, Unit.Length.Ft_m_3places, "Spacing", CStr(SpacingToolTip), NameOf(SpacingUI)) With {.Description = CStr(SpacingDesc), .SetVisibility = Function(x As VortexBase) x.Arrangement = "Group"}

        ' The custom Strouhal entry shows only while Arrangement is "Custom", which matches the
        ' third choice in ArrangementList.
        Custom_SUI = New UIEntry(Me, NameOf(Custom_S), PublicConst.UITypes.DoubleU, Unit.None.Places4, Html.Subscript("S", "custom"), "If 'Custom' is selected for Arrange, then manually enter a value for strouhal number.  This value could be based upon testing, past experience or other technical papers or publications.", NameOf(Custom_SUI)) With {.Description = "Manually entered Strouhal Number", .SetVisibility = Function(x As VortexBase) x.Arrangement = "Custom"}

        tt_Disable_Vortex = MultiLine({"This option will disable vortex shedding checks on this stack.", "This option should only be used if the user understands the implications", "because generally vortex shedding MUST be checked since it is one of the", "most important checks for a stack.  An example of when this option might", "be selected is in the preliminary stages of designing a stack, where the", "user wants to ignore vortex shedding in order to perform their initial ", "sizing, and then turn it on after all diameters and thickness values have", "been determined in order to determine if vortex shedding is a problem."})

        Disable_Vortex = New Units.Boolean(Me, "Disable_V", "Disable Vortex Shedding Check", tt_Disable_Vortex, "Disable_Vortex")

        OverrideDiameter = New Units.Boolean(Me, "OverDia", "Override Diameter", "Check to override the diameter that is used for the vortex shedding calculations.", "OverrideDiameter") With {.SetVisibility = Function(x As VortexBase) Flags.Stack.VortexOverrideDiameter}

        ' Dover needs both the global override flag and the OverrideDiameter checkbox to be
        ' visible. BaseOverride names DoverValue, which reads zero whenever Dover is hidden.
        Dover = New Units.Length(Me, Html.Subscript("D", "over"), "Override Diameter used in Calculations", "Enter the value to be used in the vortex shedding calculations.", PublicConst.Sign.UnSigned, "Dover") With {.SetVisibility = Function(x As VortexBase) Flags.Stack.VortexOverrideDiameter And x.OverrideDiameter, .BaseOverride = NameOf(DoverValue)}

        NumOfModes_VortexUI = New UIEntry(Me, NameOf(NumOfModes_Vortex), PublicConst.UITypes.IntegerU, Unit.Integer, "Modes", "Enter the number of modes to consider in the vortex shedding analysis.  Generally only the 1st and maybe the 2nd modes are necessary", NameOf(NumOfModes_VortexUI)) With {.Description = "Number of Modes to consider in Vortex Shedding Analysis"}
        StaticLoads = New ClsMembJointLoad_Collection
        FatigueLoads = New ClsMembJointLoad_Collection
        AlongLoads = New ClsMembJointLoad_Collection

        TOCLevel = 1

        ShowAllCases = New Units.Boolean(Me, "ShowAll", "Show All Vortex Shedding Calculations", "If Unchecked then the detailed calculations will only be shown for the vortex shedding case that is the worst case, but if this option is checked then all cases will be shown (Not just the worst case).", "ShowAllCases") With {.SetVisibility = Function(x As VortexBase) Not x.Disable_Vortex}
        ' Detailed output defaults to the worst case only.
        ShowAllCases.Value = False
    End Sub
    ''' <summary>
    ''' Used in code to upload a database of codes
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared XMLData As XMLReadMultipleFiles

    ''' <summary>
    ''' Runs once per type, before any instance or shared member is used. DescriptionShort,
    ''' DescriptionLong and DescriptionBasis all read rows from the "Vortex" data loaded here.
    ''' </summary>
    Shared Sub New()
        XMLData = New XMLReadMultipleFiles
        XMLData.AddDatatables(My.Resources.Vortex, "Vortex", Nothing, 0)
    End Sub

    ''' <summary>
    ''' The default returns an empty result so that standards without a stiffening-ring check need
    ''' no override.
    ''' </summary>
    Public Overridable Function StiffeningRingDynamic(_TOCLevel As Integer) As OutputResult Implements IVortexStandardBase.StiffeningRingDynamic
        Return New OutputResult()
    End Function

    Public Property CodeDesc As String Implements IVortexStandardBase.CodeDesc
    Public Overridable Property DynMode As ClsDynMode Implements IVortexStandardBase.DynMode
    Public Overrides Property FEA As ClsRisFEA Implements IVortexStandardBase.FEA

    ''' <summary>
    ''' Stores the given references directly, so later changes to the caller's FEA or DynMode
    ''' objects are seen here.
    ''' </summary>
    Public Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _DynMode As ClsDynMode) Implements IVortexStandardBase.UpdateSupportingInfo
        RiserName = _RiserName
        FEA = _FEA
        DynMode = _DynMode
    End Sub

    ReadOnly Property DampCriteria As ClsDamp_Criteria
        Get
            ' The null-conditional returns Nothing when no stack system is loaded, so callers must
            ' handle a Nothing criteria.
            Return GlobalValretroStack.StackSys?.DampCriteria
        End Get
    End Property
    Public Overridable Property Vcrit As Double Implements IVortexStandardBase.Vcrit

    Public Property Code_Vortex As String Implements IVortexStandardBase.Code_Vortex

    Public Overridable Sub ClearBackingFields() Implements IVortexStandardBase.ClearBackingFields

    End Sub

    ''' <summary>
    ''' The default reports zero cycles with a note saying the standard defines none. Standards that
    ''' support fatigue override this.
    ''' </summary>
    Public Overridable Function GetNCycles() As Parameter Implements IVortexStandardBase.GetNCycles
        Dim Notes As New ClsOutput_Collection
        Notes.AddLine("Number Of cycles calculations are not defined for this standard", Media.Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Return New Parameter("N", "Num Cycles:", 0, Unit.Scientific.Places3, "NONE") With {.OutputPre = Notes}

    End Function

#Region "Stack Arrangements For Vortex Calc"

    Protected _Arrangement As String

    Protected Overridable ReadOnly Property ArrangementToolTip As String
        Get
            Return MultiLine({"Single = A Single Stack (St = 0.2)", "Group  = 2 or More Identical Steel Stacks Without Coupling", "Custom = Enter a custom value for the strouhal number"})
        End Get
    End Property
    ''' <summary>
    ''' Arrangement feeds ArrangementUI and the visibility of the Spacing and Custom_S entries.
    ''' </summary>
    Public Property Arrangement As String Implements IVortexStandardBase.Arrangement
        Get
            ' Any value outside ArrangementList is replaced in the backing field on read. For
            ' example, a stored "Pair" reads back as "Single" and stays "Single" from then on.
            If Not _Arrangement.In(ArrangementList) Then _Arrangement = "Single"
            Return _Arrangement
        End Get
        Set(value As String)
            _Arrangement = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ArrangementList As IEnumerable(Of String)
        Get
            Return {"Single", "Group", "Custom"}
        End Get
    End Property
    Public Property ArrangementUI As UIDropDown



    Protected Property StackArrangements As StackArrangementCollection



    ''' <summary>
    ''' Requires StackArrangements to be filled by the derived class first. The arrangement is
    ''' restored before anything else, then the worst case's DynMode and load collections replace
    ''' this instance's. After this call, StaticLoadsPrimary, FatigueLoadsPrimary and
    ''' AlongLoadsPrimary reflect the governing arrangement.
    ''' </summary>
    Protected Function StackArrangementsOutput(ArrangementOriginal As String) As ClsOutput_Collection
        Arrangement = ArrangementOriginal


        Dim WorstCaseDyn = StackArrangements.FindWorstCase()

        With WorstCaseDyn
            DynMode = .DynMode

            StaticLoads = .StaticLoads
            FatigueLoads = .FatigueLoads
            AlongLoads = .AlongLoads
        End With

        ' The report order is: the worst case's header, then the summary of all arrangements, then
        ' the worst case's detailed output.
        Dim Output As New ClsOutput_Collection
        Output.Add(WorstCaseDyn.Header)
        Output.Add(StackArrangements.Output)
        Output.Add(WorstCaseDyn.Output)
        Return Output

    End Function


#End Region

#Region "Spacing Between Stacks in Group"
    Protected _Spacing As Double
    Private _SpacingToolTip As String
    Private _SpacingDesc As String

    'Returns the spacing used for a cluster of stacks
    Public Property Spacing As Double Implements IVortexStandardBase.Spacing
        Get
            Return _Spacing
        End Get
        Set(value As Double)
            _Spacing = value
            Validate()
        End Set
    End Property

    Protected ReadOnly Property SpacingToolTip As Object
        Get
            Return _SpacingToolTip
        End Get

    End Property

    Protected ReadOnly Property SpacingDesc As Object
        Get
            Return _SpacingDesc
        End Get
    End Property


    Public Overridable Property SpacingUI As UIEntry

#End Region

#Region "Custom Strouhal Number"
    Protected _Custom_S As Double

    Public Property Custom_S As Double
        Get
            Return _Custom_S
        End Get
        Set(value As Double)
            _Custom_S = value
            Validate()
        End Set
    End Property


    Public Property Custom_SUI As UIEntry

#End Region

#Region "Override Diameter"
    Private tt_Disable_Vortex As String
    Private _DoverValue As Double

    Public Property Disable_Vortex As Units.Boolean Implements IVortexStandardBase.Disable_Vortex

    ''' <summary>
    ''' All three conditions must hold. Because DoverValue reads 0 whenever Dover is hidden, a
    ''' stored diameter is ignored once the checkbox or the global flag is off.
    ''' </summary>
    Protected ReadOnly Property IsDiameterOverride As Boolean
        Get
            Return Flags.Stack.VortexOverrideDiameter And OverrideDiameter And DoverValue > 0
        End Get
    End Property

    Public Property OverrideDiameter As Units.Boolean
    Public ReadOnly Property DoverVisibility As Visibility
        Get
            Return (Flags.Stack.VortexOverrideDiameter And OverrideDiameter).ToVisibility
        End Get
    End Property
    Public Property DoverValue As Double
        Get
            ' Returning Nothing from a Double property yields 0. The backing field keeps the
            ' entered value, so re-checking the box restores it.
            If DoverVisibility = Visibility.Visible Then Return _DoverValue Else Return Nothing

        End Get
        Set(value As Double)
            _DoverValue = value

        End Set
    End Property

    Public Property Dover As Units.Length


#End Region

    Protected _NumOfModes_Vortex As Integer

    Public Property NumOfModes_Vortex As Integer Implements IVortexStandardBase.NumOfModes_Vortex

        Get
            Return _NumOfModes_Vortex
        End Get
        Set(value As Integer)
            _NumOfModes_Vortex = value
            Validate()

        End Set
    End Property


    Public Property NumOfModes_VortexUI As UIEntry
    Public Property StaticLoads As ClsMembJointLoad_Collection Implements IVortexStandardBase.StaticLoads

    Public Overridable Function StaticLoadsOutput() As ClsOutput_Collection Implements IVortexStandardBase.StaticLoadsOutput
        ' With no static loads this returns an empty collection, so the report gets no section for
        ' them.
        Return If(StaticLoads.Count > 0, StaticLoads.Output(TOCLevel, FEA, 0, "Static Loads Applied", "Vortex Shedding Static Loads Applied to Model", ""), New ClsOutput_Collection)
    End Function
    Public ReadOnly Overridable Property StaticLoadsPrimary As ClsLoadPrimary Implements IVortexStandardBase.StaticLoadsPrimary
        Get
            ' A new primary load is built from the current StaticLoads on every read. The loads
            ' are applied along the z direction vector with factor 1; fatigue loads use the same
            ' direction.
            Return New ClsLoadPrimary("Vortex Static", "VS", "Vortex", FEA.Create_Load_Vector(StaticLoads, Direction_Vector(0, 0, 1), 1))
        End Get
    End Property
    Public Property FatigueLoads As ClsMembJointLoad_Collection Implements IVortexStandardBase.FatigueLoads
    Public Overridable Function FatigueLoadsOutput() As ClsOutput_Collection Implements IVortexStandardBase.FatigueLoadsOutput
        Return If(FatigueLoads.Count > 0, FatigueLoads.Output(TOCLevel, FEA, 0, "Fatigue Loads Applied", "Vortex Shedding Fatigue Loads Applied to Model", ""), New ClsOutput_Collection)
    End Function
    Public ReadOnly Property FatigueLoadsPrimary As ClsLoadPrimary Implements IVortexStandardBase.FatigueLoadsPrimary
        Get
            Return New ClsLoadPrimary("Vortex Fatigue", "VF", "Vortex Fatigue", FEA.Create_Load_Vector(FatigueLoads, Direction_Vector(0, 0, 1), 1))
        End Get
    End Property

    Public Property AlongLoads As ClsMembJointLoad_Collection Implements IVortexStandardBase.AlongLoads
    Public Overridable Function AlongLoadsOutput() As ClsOutput_Collection Implements IVortexStandardBase.AlongLoadsOutput
        ' Along-wind loads are listed one heading level below the static and fatigue loads.
        Return If(AlongLoads.Count > 0, AlongLoads.Output(TOCLevel + 1, FEA, 0, "Along Wind Loads Applied to Model", "Along Wind Loads Applied to the Model (Wind Speed = Vcr)", ""), New ClsOutput_Collection)
    End Function
    Public ReadOnly Property AlongLoadsPrimary As ClsLoadPrimary Implements IVortexStandardBase.AlongLoadsPrimary
        Get
            ' Along-wind loads use the x direction vector (1, 0, 0), unlike the static and fatigue
            ' loads, which use z.
            Return New ClsLoadPrimary("Vortex Along", "VA", "Vortex Along", FEA.Create_Load_Vector(AlongLoads, Direction_Vector(1, 0, 0), 1))
        End Get
    End Property
    Public ReadOnly Property DescriptionShort As String Implements IVortexStandardBase.DescriptionShort
        Get
            ' Each description property reads a row of the "Codes" table keyed by Code_Vortex, so
            ' Code_Vortex must match a row in the shared data.
            Dim dr = XMLData.GetRow("Vortex", "Codes", Code_Vortex)
            Return CStr(dr("Short_Description"))
        End Get
    End Property
    Public ReadOnly Property DescriptionLong As String Implements IVortexStandardBase.DescriptionLong
        Get
            Dim dr = XMLData.GetRow("Vortex", "Codes", Code_Vortex)
            Return CStr(dr("Long_Description"))
        End Get
    End Property
    Public ReadOnly Property DescriptionBasis As String Implements IVortexStandardBase.DescriptionBasis
        Get
            Dim dr = XMLData.GetRow("Vortex", "Codes", Code_Vortex)
            Return CStr(dr("Basis"))
        End Get
    End Property
    ''' <summary>
    ''' Set to 1 in the constructor. It is the base heading level for the load output sections.
    ''' </summary>
    Protected Property TOCLevel As Integer
    Public Property ShowAllCases As Units.Boolean Implements IVortexStandardBase.ShowAllCases

    ''' <summary>
    ''' Forwards to UIEntries, so a derived class that overrides UIEntries controls both the input
    ''' list and the Help built from it.
    ''' </summary>
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    ''' <summary>
    ''' The Help parameter TOCLevel shadows the TOCLevel property inside this getter.
    ''' </summary>
    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public ReadOnly Property InputEcho As ClsOutput_Collection Implements IVortexStandardBase.InputEcho
        Get
            ' This local constant shadows the TOCLevel property, so the input echo is always at
            ' heading level 1 whatever the instance's level.
            Const TOCLevel As Integer = 1

            Return InputEchoBuilder.Standard(Me, TOCLevel, "Vortex Criteria", $"Vortex Criteria:  {DescriptionLong}", "", "", False, Nothing, 12, General.HTMLFontStyle.Bold, False)
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Guards against re-entry. RaisePropertyChangedAll can reach setters that call Validate
        ' again, and the flag stops that from recursing.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        Me.RaisePropertyChangedAll()

        ' The override diameter, read in inches, is checked against a lower bound of 0 only while
        ' the override checkbox is on.
        If CBool(OverrideDiameter) Then
            Dover.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        End If

        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Clone Routine used in Derived Classes
    ''' </summary>
    ''' <param name="NewClone"></param>
    ''' <remarks></remarks>
    Protected Sub CloneBase(ByRef NewClone As VortexBase)

        With NewClone
            .CodeDesc = CodeDesc
            .Code_Vortex = Code_Vortex
            ' The null-conditional Clone keeps Nothing as Nothing instead of failing when FEA or
            ' DynMode is unset.
            .FEA = FEA?.Clone
            .DynMode = DynMode?.Clone
            .StaticLoads = StaticLoads?.Clone
            .Vcrit = Vcrit
            ' Reading Arrangement through its getter means the clone always receives one of the
            ' three listed choices.
            .Arrangement = Arrangement
            .Spacing = Spacing
            .Custom_S = Custom_S
            .Disable_Vortex.Value = Disable_Vortex.Value
            .OverrideDiameter.Value = OverrideDiameter.Value
            ' Copies the backing field, not DoverValue, so a diameter entered while hidden
            ' survives cloning instead of becoming 0.
            .DoverValue = _DoverValue
            .NumOfModes_Vortex = NumOfModes_Vortex
            .ShowAllCases.Value = ShowAllCases.Value
            .FatigueLoads = FatigueLoads?.Clone
            .AlongLoads = AlongLoads?.Clone
            .StaticLoads = StaticLoads?.Clone
        End With
    End Sub

    ''' <summary>
    ''' Editing is handed to Codes.Edit, and its result is returned as is.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return Codes.Edit
    End Function


End Class
