' Holds one riser's input model and presents it as an ordered list of editable entries: a Boolean
' Include, one drop-down for the vibration device, and many UIButtons. Nearly every sub-model
' (settings, dimensions, supports, attachments, details, dampers) is created in a field
' initializer with a reference back to this object. Each sub-model is shown through a read-only
' ButtonText property that its UIButton binds to by name. Each button's click handler calls the
' sub-model's Edit. When Edit returns True, the handler re-links Parent, flags EntitiesChanged and
' calls Validate, which refreshes all entries under a reentrancy flag. The visibility lambdas read
' RiserType, Include, VibrationDevice and each sub-model's Visible flag every time they run, so
' changing any of these changes which rows are shown.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class RiserUI : Inherits WPFNotificationsBase : Implements IUserInput

#Region "Riser Settings"
    ''' <summary>
    ''' SetDescription is a lambda, so the row text follows RiserType as it changes: the default
    ''' "Stack " trims to "Include Stack?". Include feeds almost every visibility lambda below. For
    ''' a non-"Stack " riser, unchecking it hides every button except TMDs, TLDs and the damping
    ''' pad, which key on VibrationDevice instead.
    ''' </summary>
    Public Property Include As New Units.Boolean(Me, NameOf(Include), "",
                                                 "Check to include this riser in the model. " &
                                                 "Uncheck if the riser is not to be included.",
                                                 "Include") With {.SetDescription = Function(x As RiserUI) $"Include {x.RiserType.Trim}?"}

    ''' <summary>
    ''' The getter re-attaches this object as Parent on every read, so a RiserSettings assigned from
    ''' elsewhere is linked by its first access. The setter stores whatever it receives, Nothing
    ''' included, and then calls Validate.
    ''' </summary>
    Public Property Settings As RiserSettings
        Get
            If _Settings IsNot Nothing Then _Settings.Parent = Me
            Return _Settings
        End Get
        Set(value As RiserSettings)
            _Settings = value : Validate()
        End Set
    End Property : Dim _Settings As New RiserSettings With {.Parent = Me}
    ''' <summary>
    ''' Uses ?. so a Nothing Settings gives Nothing here. SettingsButtonText below dereferences
    ''' Settings directly, and in that case its read would throw instead.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return Settings?.Name
        End Get
    End Property
    Public ReadOnly Property SettingsButtonText As String
        Get
            Return Settings.Name
        End Get
    End Property
    ''' <summary>
    ''' The caption comes from SettingsButtonText, so the button shows the riser's settings name.
    ''' Unlike the Stack-or-Include buttons, its visibility depends on Include alone, whatever
    ''' RiserType is. Its SetDescription lambda is live: the default type gives "Stack  Settings".
    ''' </summary>
    Public Property SettingsUI As New UIButton(Me, NameOf(SettingsButtonText), "Settings",
                                               "Click to enter the name for the riser and define other settings for " &
                                                       "how the analysis will treat this riser.", NameOf(SettingsUI)) _
        With {
        .Description = "Settings",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include,
        .ClickMethod = AddressOf SettingsClick,
        .SetDescription = Function(x As RiserUI) $"{x.RiserType} Settings",
        .Col0Color = GroupGeometryColor}
    ''' <summary>
    ''' In a single-line If, every colon-separated statement is conditional. When Edit returns
    ''' False, nothing is re-parented or validated. Every click handler below follows this same
    ''' pattern.
    ''' </summary>
    Private Sub SettingsClick()
        If Settings.Edit Then Settings.Parent = Me : Validate()
    End Sub
#End Region

#Region "Geometry"
    ''' <summary>
    ''' The trailing space matters: the visibility lambdas compare against the exact string "Stack
    ''' ", so a value of "Stack" without the space takes the Include-based branch instead. It is
    ''' declared above the buttons because their interpolated strings read it while the field
    ''' initializers run.
    ''' </summary>
    Public Property RiserType As String = "Stack " 'Stack, Stack Sup, A, B, C, D, E, etc.
    Public GroupGeometryColor As Brush = Brushes.LightCoral
    Public GroupGeometryHeader As Object = "Geometry"

    ''' <summary>
    ''' Like Settings, the getter re-links Parent on every read.
    ''' </summary>
    Public Property Dims As RiserDims.ClsRiserDims
        Get
            If _Dims IsNot Nothing Then _Dims.Parent = Me
            Return _Dims
        End Get
        Set(value As RiserDims.ClsRiserDims)
            ' Assigning Nothing is accepted and skips the flagging, but Validate still runs.
            _Dims = value
            If _Dims IsNot Nothing Then
                _Dims.EntitiesChanged = True
                ' Only this setter also flags the nested ThicknessCol and DiameterCol, so
                ' replacing Dims marks those inner collections changed as well as the container.
                _Dims.ThicknessCol.EntitiesChanged = True
                _Dims.DiameterCol.EntitiesChanged = True
                _Dims.Parent = Me
            End If
            Validate()
        End Set
    End Property : Dim _Dims As New RiserDims.ClsRiserDims(Me)
    Public ReadOnly Property DimsButtonText As String
        Get
            Return Dims.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' The tooltip and Description are interpolated once. Field and property initializers run in
    ''' declaration order, so this reads RiserType as "Stack " and produces "Stack  Geometry" with
    ''' two spaces. Later changes to RiserType do not update these strings. Anything an entry
    ''' captures at construction, such as headers and colors, must be declared above that entry.
    ''' </summary>
    Public Property DimsUI As New UIButton(Me, NameOf(DimsButtonText), GroupGeometryHeader,
                                           $"Click to enter the Geometry (Diameters, Thickness and Corrosion) for the {RiserType}.", NameOf(DimsUI)) _
        With {
        .Description = $"{RiserType} Geometry",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.Dims.Visible,
        .ClickMethod = AddressOf DimsClick, .Col0Color = GroupGeometryColor}
    ''' <summary>
    ''' Only the Dims container is flagged here. The nested thickness and diameter collections are
    ''' flagged only when a new Dims is assigned through the setter.
    ''' </summary>
    Private Sub DimsClick()
        If Dims.Edit Then Dims.Parent = Me : Dims.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Unlike Settings and Dims, this getter does not re-link Parent. Parent is set only by the
    ''' initializer, the setter and the click handler. The setter accepts Nothing, flags only a
    ''' non-null value, and validates either way. The same shape repeats for each collection
    ''' property below.
    ''' </summary>
    Public Property Supports As ClsSupport_Collection
        Get
            Return _Supports
        End Get
        Set(value As ClsSupport_Collection)
            _Supports = value
            If _Supports IsNot Nothing Then _Supports.EntitiesChanged = True : _Supports.Parent = Me
            Validate()
        End Set
    End Property : Dim _Supports As New ClsSupport_Collection With {.Parent = Me}
    ''' <summary>
    ''' Dereferences Supports without a null check, so reading it after Supports is set to Nothing
    ''' would throw. The same holds for the other ButtonText properties.
    ''' </summary>
    Public ReadOnly Property SupportsButtonText As String
        Get
            Return Supports.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' For RiserType "Stack " the button is always visible, whatever Include or Supports.Visible
    ''' say. For another type, e.g. "A ", it needs Include checked and Supports.Visible True. And,
    ''' unlike AndAlso, evaluates both operands, so Supports.Visible is read even when Include is
    ''' False.
    ''' </summary>
    Public Property SupportsUI As New UIButton(Me, NameOf(SupportsButtonText), GroupGeometryHeader,
                                               "Specify the supports/boundary conditions for the riser.", NameOf(SupportsUI)) _
        With {
        .Description = "Supports",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Supports.Visible),
        .ClickMethod = AddressOf SupportsClick, .Col0Color = GroupGeometryColor}
    Private Sub SupportsClick()
        If Supports.Edit Then Supports.Parent = Me : Supports.EntitiesChanged = True : Validate()
    End Sub

    Public Property RisMatls As ClsRisMatl_Collection
        Get
            Return _RisMatls
        End Get
        Set(value As ClsRisMatl_Collection)
            _RisMatls = value
            If _RisMatls IsNot Nothing Then _RisMatls.EntitiesChanged = True : _RisMatls.Parent = Me
            Validate()
        End Set
    End Property : Dim _RisMatls As New ClsRisMatl_Collection With {.Parent = Me}
    Public ReadOnly Property RisMatlsButtonText As String
        Get
            Return RisMatls.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visibility ignores RiserType, so even a "Stack " riser hides the material button when
    ''' Include is unchecked.
    ''' </summary>
    Public Property RisMatlsUI As New UIButton(Me, NameOf(RisMatlsButtonText), GroupGeometryHeader,
                                               "Specify the material for the riser.", NameOf(RisMatlsUI)) _
        With {
        .Description = "Material",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.RisMatls.Visible,
        .ClickMethod = AddressOf RisMatlsClick, .Col0Color = GroupGeometryColor}
    Private Sub RisMatlsClick()
        If RisMatls.Edit Then RisMatls.Parent = Me : RisMatls.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Same backing-field pattern as Supports: the setter flags a non-null value, sets its Parent
    ''' and validates.
    ''' </summary>
    Public Property GuySys As ClsGuySys
        Get
            Return _GuySys
        End Get
        Set(value As ClsGuySys)
            _GuySys = value
            If _GuySys IsNot Nothing Then _GuySys.EntitiesChanged = True : _GuySys.Parent = Me
            Validate()
        End Set
    End Property : Dim _GuySys As New ClsGuySys With {.Parent = Me}
    Public ReadOnly Property GuySysButtonText As String
        Get
            Return GuySys.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Uses the same Stack-or-Include rule as SupportsUI, so a "Stack " riser always shows the
    ''' guy-wire button.
    ''' </summary>
    Public Property GuySysUI As New UIButton(Me, NameOf(GuySysButtonText), GroupGeometryHeader,
                                             "Define guy wire system to provide lateral support for the stack. " &
                                             "This is option is only available in the Pro version of ValretroStack.", NameOf(GuySysUI)) _
        With {
        .Description = "Guy Wire System",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.GuySys.Visible),
        .ClickMethod = AddressOf GuySysClick, .Col0Color = GroupGeometryColor}
    Private Sub GuySysClick()
        If GuySys.Edit Then GuySys.Parent = Me : GuySys.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Auto-property with no setter logic. Assigning a new collection does not set Parent, flag
    ''' EntitiesChanged or call Validate, unlike the backing-field properties around it. The initial
    ''' instance starts with EntitiesChanged already True.
    ''' </summary>
    Public Property StiffRings As New StiffenerCollection With {.Parent = Me, .EntitiesChanged = True}
    ''' <summary>
    ''' Has no button or UserInput entry of its own. It is set up only from StiffRingsClick, so it
    ''' matches StiffRings only after an edit made through that handler.
    ''' </summary>
    Public Property RiserStiffRings As New RiserStiffeningRingCol With {.Parent = Me}
    Public ReadOnly Property StiffRingsButtonText As String
        Get
            Return StiffRings.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visibility ignores RiserType, so the stiffening-ring button needs Include checked even on a
    ''' "Stack " riser.
    ''' </summary>
    Public Property StiffRingsUI As New UIButton(Me, NameOf(StiffRingsButtonText), GroupGeometryHeader,
                                                 "Specify circumferential stiffening rings for the riser.", NameOf(StiffRingsUI)) _
        With {
        .Description = "Stiffening Rings",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.StiffRings.Visible,
        .ClickMethod = AddressOf StiffRingsClick, .Col0Color = GroupGeometryColor}
    ''' <summary>
    ''' After a successful edit, RiserStiffRings is first set up from the stress code currently held
    ''' by StackSys.Codes. Then both collections are re-linked and flagged, so Validate runs with
    ''' both marked changed. A cancelled edit leaves RiserStiffRings untouched.
    ''' </summary>
    Private Sub StiffRingsClick()
        If StiffRings.Edit Then
            RiserStiffRings.Setup(StackSys.Codes.CurrentStress.Code_Stress, True, True)
            RiserStiffRings.EntitiesChanged = True
            StiffRings.Parent = Me : StiffRings.EntitiesChanged = True
            RiserStiffRings.Parent = Me : RiserStiffRings.EntitiesChanged = True
            Validate()
        End If
    End Sub

    'There will always be only return 1 vertical stiffener spanning the length of the section,
    'however, the collection can be used for setting its width and thickness..
    Public Property StiffVerticals As ClsStiffVer_Collection
        Get
            Return _StiffVerticals
        End Get
        Set(value As ClsStiffVer_Collection)
            _StiffVerticals = value
            ' As with the other collections, a null assignment is stored but not flagged or
            ' parented.
            If _StiffVerticals IsNot Nothing Then _StiffVerticals.EntitiesChanged = True : _StiffVerticals.Parent = Me
            Validate()
        End Set
    End Property : Dim _StiffVerticals As New ClsStiffVer_Collection With {.Parent = Me}
    Public ReadOnly Property StiffVerticalsButtonText As String
        Get
            Return StiffVerticals.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Stack-or-Include rule again: "Stack " always shows it, other types need Include and
    ''' StiffVerticals.Visible.
    ''' </summary>
    Public Property StiffVerColUI As New UIButton(Me, NameOf(StiffVerticalsButtonText), GroupGeometryHeader,
                                                  "Define any vertical stiffeners on the stack. A vertical stiffener is one or more 'ribs' that run longitudinally along the stack " &
                                                  "to increase it's stiffness.  Adding vertical stiffeners also significantly increases the aerodynamic shape factor which will increase " &
                                                  "the wind loads on that portion of the riser.", NameOf(StiffVerColUI)) _
        With {
        .Description = "Vertical Stiffeners",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.StiffVerticals.Visible),
        .ClickMethod = AddressOf StiffVerticalsClick, .Col0Color = GroupGeometryColor}
    Private Sub StiffVerticalsClick()
        If StiffVerticals.Edit Then StiffVerticals.Parent = Me : StiffVerticals.EntitiesChanged = True : Validate()
    End Sub
#End Region 'Riser Geometry, Material, guy wires, vertical stiffeners

#Region "Attachment"
    Public GroupAttachmentColor As Object = Brushes.LightBlue
    Public GroupAttachmentHeader As Object = "Attachment"

    ''' <summary>
    ''' ReadOnly auto-property, so the instance built here can never be replaced. There is no setter
    ''' to flag or validate, and only the click handler marks it changed.
    ''' </summary>
    Public ReadOnly Property GenAttachUni As New ClsGenAttachUni_Collection With {.Parent = Me}
    Public ReadOnly Property GenAttachUniButtonText As String
        Get
            Return GenAttachUni.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visible for "Stack " regardless of Include, otherwise only with Include and
    ''' GenAttachUni.Visible.
    ''' </summary>
    Public Property GenAttachUniUI As New UIButton(Me, NameOf(GenAttachUniButtonText), GroupAttachmentHeader,
                                                   "General non-structural attachment which adds weight and/or wind area to the stack.", NameOf(GenAttachUniUI)) _
        With {
        .Description = "General Attachment Uniform",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.GenAttachUni.Visible),
        .ClickMethod = AddressOf GenAttachUniClick, .Col0Color = GroupAttachmentColor}
    Private Sub GenAttachUniClick()
        If GenAttachUni.Edit Then GenAttachUni.Parent = Me : GenAttachUni.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Also ReadOnly, and like GenAttachUni it is flagged only from its click handler.
    ''' </summary>
    Public ReadOnly Property GenAttachConc As New ClsGenAttachConc_Collection With {.Parent = Me}
    Public ReadOnly Property GenAttachConcButtonText As String
        Get
            Return GenAttachConc.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' The Include branch is And False, so this button is visible only when RiserType is exactly
    ''' "Stack ". GenAttachConc.Visible is never consulted.
    ''' </summary>
    Public Property GenAttachConcUI As New UIButton(Me, NameOf(GenAttachConcButtonText), GroupAttachmentHeader,
                                                    "General non-structural attachment which adds weight and/or wind area to the stack.", NameOf(GenAttachConcUI)) _
        With {
        .Description = "General Attachment Concentrated",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And False),
        .ClickMethod = AddressOf GenAttachConcClick, .Col0Color = GroupAttachmentColor}
    Private Sub GenAttachConcClick()
        If GenAttachConc.Edit Then GenAttachConc.Parent = Me : GenAttachConc.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Backing-field pattern: the initializer links Parent, and the setter flags and re-links any
    ''' non-null replacement before validating.
    ''' </summary>
    Public Property Refractory As ClsRefractory_Collection
        Get
            Return _Refractory
        End Get
        Set(value As ClsRefractory_Collection)
            _Refractory = value
            If _Refractory IsNot Nothing Then _Refractory.EntitiesChanged = True : _Refractory.Parent = Me
            Validate()
        End Set
    End Property : Dim _Refractory As New ClsRefractory_Collection With {.Parent = Me}
    Public ReadOnly Property RefractoryButtonText As String
        Get
            Return Refractory.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Stack-or-Include visibility, like the other attachment buttons except GenAttachConc.
    ''' </summary>
    Public Property RefractoryUI As New UIButton(Me, NameOf(RefractoryButtonText), GroupAttachmentHeader,
                                                 "Specify insulation or refractory that is either on the inside or outside of the stack shell.", NameOf(RefractoryUI)) _
        With {
        .Description = "Insulation or Refractory",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Refractory.Visible),
        .ClickMethod = AddressOf RefractoryClick, .Col0Color = GroupAttachmentColor}
    Private Sub RefractoryClick()
        If Refractory.Edit Then Refractory.Parent = Me : Refractory.EntitiesChanged = True : Validate()
    End Sub

    Public Property Piping As ClsPiping_Collection
        Get
            Return _Piping
        End Get
        Set(value As ClsPiping_Collection)
            _Piping = value
            If _Piping IsNot Nothing Then _Piping.EntitiesChanged = True : _Piping.Parent = Me
            Validate()
        End Set
    End Property : Dim _Piping As New ClsPiping_Collection With {.Parent = Me}
    Public ReadOnly Property PipingButtonText As String
        Get
            Return Piping.ButtonText
        End Get
    End Property
    Public Property PipingUI As New UIButton(Me, NameOf(PipingButtonText), GroupAttachmentHeader,
                                             "Piping that is non-structural and attached to the stack, typically on the outside of the stack.", NameOf(PipingUI)) _
        With {
        .Description = "Piping Attached to Stack",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Piping.Visible),
        .ClickMethod = AddressOf PipingClick, .Col0Color = GroupAttachmentColor}
    Private Sub PipingClick()
        If Piping.Edit Then Piping.Parent = Me : Piping.EntitiesChanged = True : Validate()
    End Sub

    Public Property Jackets As ClsJacket_Collection
        Get
            Return _Jackets
        End Get
        Set(value As ClsJacket_Collection)
            _Jackets = value
            If _Jackets IsNot Nothing Then _Jackets.EntitiesChanged = True : _Jackets.Parent = Me
            Validate()
        End Set
    End Property : Dim _Jackets As New ClsJacket_Collection With {.Parent = Me}
    Public ReadOnly Property JacketsButtonText As String
        Get
            Return Jackets.ButtonText
        End Get
    End Property
    Public Property JacketsUI As New UIButton(Me, NameOf(JacketsButtonText), GroupAttachmentHeader,
                                              "Specify jacket(s) on the riser. A jacket is a shroud that goes around the outside of the stack, " &
                                              "such as a rain shield or personnel protection.", NameOf(JacketsUI)) _
        With {
        .Description = "Jackets",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Jackets.Visible),
        .ClickMethod = AddressOf JacketsClick, .Col0Color = GroupAttachmentColor}
    Private Sub JacketsClick()
        If Jackets.Edit Then Jackets.Parent = Me : Jackets.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Flare is a single object rather than a collection, but it follows the same setter contract.
    ''' </summary>
    Public Property Flare As ClsFlare
        Get
            Return _Flare
        End Get
        Set(value As ClsFlare)
            _Flare = value
            If _Flare IsNot Nothing Then _Flare.EntitiesChanged = True : _Flare.Parent = Me
            Validate()
        End Set
    End Property : Dim _Flare As New ClsFlare With {.Parent = Me}
    Public ReadOnly Property FlareButtonText As String
        Get
            Return Flare.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visibility ignores RiserType, so the flare button needs Include checked even on a "Stack "
    ''' riser.
    ''' </summary>
    Public Property FlareUI As New UIButton(Me, NameOf(FlareButtonText), GroupAttachmentHeader,
                                            "Specify a flare tip mounted at the top of the riser. " &
                                            "A couple of options are available for a basic single point (utility pipe flare) and a multi-point flare. " &
                                            "When a flare tip is selected then no structural analysis is performed on that region of the riser, only the weight and wind area are considered for the overall riser design.", NameOf(FlareUI)) _
        With {
        .Description = "Flare Tip",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.Flare.Visible,
        .ClickMethod = AddressOf FlareClick, .Col0Color = GroupAttachmentColor}
    Private Sub FlareClick()
        If Flare.Edit Then Flare.Parent = Me : Flare.EntitiesChanged = True : Validate()
    End Sub

    Public Property ExtLoads As ClsExtLoad_Collection
        Get
            Return _ExtLoads
        End Get
        Set(value As ClsExtLoad_Collection)
            _ExtLoads = value
            If _ExtLoads IsNot Nothing Then _ExtLoads.EntitiesChanged = True : _ExtLoads.Parent = Me
            Validate()
        End Set
    End Property : Dim _ExtLoads As New ClsExtLoad_Collection With {.Parent = Me}
    Public ReadOnly Property ExtLoadsButtonText As String
        Get
            Return ExtLoads.ButtonText
        End Get
    End Property
    Public Property ExtLoadsUI As New UIButton(Me, NameOf(ExtLoadsButtonText), GroupAttachmentHeader,
                                               "Specify external point loads acting on the riser. " &
                                               "This might be used for piping loads or some external equipment applying forces to the riser.", NameOf(ExtLoadsUI)) _
        With {
        .Description = "External Loads",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.ExtLoads.Visible),
        .ClickMethod = AddressOf ExtLoadsClick, .Col0Color = GroupAttachmentColor}
    Private Sub ExtLoadsClick()
        If ExtLoads.Edit Then ExtLoads.Parent = Me : ExtLoads.EntitiesChanged = True : Validate()
    End Sub

    Public Property Ladders As ClsLadder_Collection
        Get
            Return _Ladders
        End Get
        Set(value As ClsLadder_Collection)
            _Ladders = value
            If _Ladders IsNot Nothing Then _Ladders.EntitiesChanged = True : _Ladders.Parent = Me
            Validate()
        End Set
    End Property : Dim _Ladders As New ClsLadder_Collection With {.Parent = Me}
    Public ReadOnly Property LaddersButtonText As String
        Get
            Return Ladders.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' The caption and click target are Ladders only. Platforms below has no button in this class.
    ''' </summary>
    Public Property LaddersUI As New UIButton(Me, NameOf(LaddersButtonText), GroupAttachmentHeader,
                                              "Add ladders and platforms to the riser. " &
                                              "These are considered non-structural attachments which add weight and wind area to the riser, but provide no structural stiffness.  " &
                                              "This option does not perform any structural analysis of the ladder(s) or platform(s), it only considers the additional weight and wind area added to the riser.", NameOf(LaddersUI)) _
        With {
        .Description = "Ladders and Platforms",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Ladders.Visible),
        .ClickMethod = AddressOf LaddersClick, .Col0Color = GroupAttachmentColor}
    Private Sub LaddersClick()
        If Ladders.Edit Then Ladders.Parent = Me : Ladders.EntitiesChanged = True : Validate()
    End Sub
    ''' <summary>
    ''' Plain public field with no UserInput entry. Replacing it bypasses parent linking, flagging
    ''' and Validate.
    ''' </summary>
    Public Platforms As New ClsPlatform_Collection With {.Parent = Me}
#End Region  'Jacket, Piping , Ladders

#Region "Details"
    Public GroupDetailsColor As Object = Brushes.LightGreen
    Public GroupDetailsHeader As Object = "Details"

    Public Property FieldWelds As ClsFieldWeld_Collection
        Get
            Return _FieldWelds
        End Get
        Set(value As ClsFieldWeld_Collection)
            _FieldWelds = value
            If _FieldWelds IsNot Nothing Then _FieldWelds.EntitiesChanged = True : _FieldWelds.Parent = Me
            Validate()
        End Set
    End Property : Dim _FieldWelds As New ClsFieldWeld_Collection With {.Parent = Me}
    Public ReadOnly Property FieldWeldsButtonText As String
        Get
            Return FieldWelds.ButtonText
        End Get
    End Property
    Public Property FieldWeldsUI As New UIButton(Me, NameOf(FieldWeldsButtonText), GroupDetailsHeader,
                                                 "Field welds for the riser which is used to break up the riser and calculate lifting weights for each section.", NameOf(FieldWeldsUI)) _
        With {
        .Description = "Field Welds",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.FieldWelds.Visible),
        .ClickMethod = AddressOf FieldWeldsClick, .Col0Color = GroupDetailsColor}
    Private Sub FieldWeldsClick()
        If FieldWelds.Edit Then FieldWelds.Parent = Me : FieldWelds.EntitiesChanged = True : Validate()
    End Sub

    Public Property StrucFlanges As ClsStrucFlange_Collection
        Get
            Return _StrucFlanges
        End Get
        Set(value As ClsStrucFlange_Collection)
            _StrucFlanges = value
            If _StrucFlanges IsNot Nothing Then _StrucFlanges.EntitiesChanged = True : _StrucFlanges.Parent = Me
            Validate()
        End Set
    End Property : Dim _StrucFlanges As New ClsStrucFlange_Collection With {.Parent = Me}
    Public ReadOnly Property StrucFlangesButtonText As String
        Get
            Return StrucFlanges.ButtonText
        End Get
    End Property
    Public Property StrucFlangesUI As New UIButton(Me, NameOf(StrucFlangesButtonText), GroupDetailsHeader,
                                                   "Structural flanges that are used to splice sections of the riser instead of field welds.", NameOf(StrucFlangesUI)) _
        With {
        .Description = "Structural Flanges",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.StrucFlanges.Visible),
        .ClickMethod = AddressOf StrucFlangesClick, .Col0Color = GroupDetailsColor}
    Private Sub StrucFlangesClick()
        If StrucFlanges.Edit Then StrucFlanges.Parent = Me : StrucFlanges.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Baseplate and SupportChair are independent objects with separate buttons. Editing one
    ''' neither flags nor validates the other except through the shared Validate call.
    ''' </summary>
    Public Property Baseplate As ClsBaseplate
        Get
            Return _Baseplate
        End Get
        Set(value As ClsBaseplate)
            _Baseplate = value
            If _Baseplate IsNot Nothing Then _Baseplate.EntitiesChanged = True : _Baseplate.Parent = Me
            Validate()
        End Set
    End Property : Dim _Baseplate As New ClsBaseplate With {.Parent = Me}
    Public ReadOnly Property BaseplateButtonText As String
        Get
            Return Baseplate.ButtonText
        End Get
    End Property
    Public Property BaseplateUI As New UIButton(Me, NameOf(BaseplateButtonText), GroupDetailsHeader,
                                                "Specify the baseplate design which attaches the riser to the foundation. " &
                                                "This option is also selected to define a support lug chair that is bolted to another structure, such as a structural steel frame.", NameOf(BaseplateUI)) _
        With {
        .Description = "Baseplate or Support Chair",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Baseplate.Visible),
        .ClickMethod = AddressOf BaseplateClick, .Col0Color = GroupDetailsColor}
    Private Sub BaseplateClick()
        If Baseplate.Edit Then Baseplate.Parent = Me : Baseplate.EntitiesChanged = True : Validate()
    End Sub

    Public Property SupportChair As ClsSupportChair
        Get
            Return _SupportChair
        End Get
        Set(value As ClsSupportChair)
            _SupportChair = value
            If _SupportChair IsNot Nothing Then _SupportChair.EntitiesChanged = True : _SupportChair.Parent = Me
            Validate()
        End Set
    End Property : Dim _SupportChair As New ClsSupportChair With {.Parent = Me}
    Public ReadOnly Property SupportChairButtonText As String
        Get
            Return SupportChair.ButtonText
        End Get
    End Property
    Public Property SupportChairUI As New UIButton(Me, NameOf(SupportChairButtonText), GroupDetailsHeader,
                                                   "Specify the SupportChair design which attaches the riser to the foundation. " &
                                                   "This option is also selected to define a support lug chair that is bolted to another structure, such as a structural steel frame.", NameOf(SupportChairUI)) _
        With {
        .Description = "SupportChair or Support Chair",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.SupportChair.Visible),
        .ClickMethod = AddressOf SupportChairClick, .Col0Color = GroupDetailsColor}
    Private Sub SupportChairClick()
        If SupportChair.Edit Then SupportChair.Parent = Me : SupportChair.EntitiesChanged = True : Validate()
    End Sub

    Public Property BreachCol As ClsBreach_Collection
        Get
            Return _BreachCol
        End Get
        Set(value As ClsBreach_Collection)
            _BreachCol = value
            If _BreachCol IsNot Nothing Then _BreachCol.EntitiesChanged = True : _BreachCol.Parent = Me
            Validate()
        End Set
    End Property : Dim _BreachCol As New ClsBreach_Collection With {.Parent = Me}
    Public ReadOnly Property BreachColButtonText As String
        Get
            Return BreachCol.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visibility ignores RiserType, so breach openings need Include checked on every riser type.
    ''' </summary>
    Public Property BreachColUI As New UIButton(Me, NameOf(BreachColButtonText), GroupDetailsHeader,
                                                "Define any breach openings in the riser. " &
                                                "A breach is a hole cut into the riser which could be used for access or to connect ducting. " &
                                                "Typically a breach is rectangular but it could also be round. " &
                                                "A breach will weaken the cylindrical shell and so defining a breach will revise shell properties so that this compromised structural integrity is considered.", NameOf(BreachColUI)) _
        With {
        .Description = "Breach Openings",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.BreachCol.Visible,
        .ClickMethod = AddressOf BreachColClick, .Col0Color = GroupDetailsColor}
    Private Sub BreachColClick()
        If BreachCol.Edit Then BreachCol.Parent = Me : BreachCol.EntitiesChanged = True : Validate()
    End Sub

    Public Property NozzleCol As ClsNozzle_Collection
        Get
            Return _NozzleCol
        End Get
        Set(value As ClsNozzle_Collection)
            _NozzleCol = value
            If _NozzleCol IsNot Nothing Then _NozzleCol.EntitiesChanged = True : _NozzleCol.Parent = Me
            Validate()
        End Set
    End Property : Dim _NozzleCol As New ClsNozzle_Collection With {.Parent = Me}
    Public ReadOnly Property NozzleColButtonText As String
        Get
            Return NozzleCol.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Stack-or-Include visibility, like most detail buttons.
    ''' </summary>
    Public Property NozzleColUI As New UIButton(Me, NameOf(NozzleColButtonText), GroupDetailsHeader,
                                                "Define a nozzle in the riser shell. A nozzle is a round pipe connection penetrating the cylindrical shell. When a nozzle is defined the user has the option to treat it like a breach, where is evaluates the structural integrity due to the addition of the cutout. The user may also apply nozzle loads on the nozzle and also evaluate local stress between the nozzle and shell using Welding Research Council (WRC) publication 107.", NameOf(NozzleColUI)) _
            With {
            .Description = "Nozzles",
            .SetEnable = Function(x As RiserUI) True,
            .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.NozzleCol.Visible),
            .ClickMethod = AddressOf NozzleColClick, .Col0Color = GroupDetailsColor}
    Private Sub NozzleColClick()
        If NozzleCol.Edit Then NozzleCol.Parent = Me : NozzleCol.EntitiesChanged = True : Validate()
    End Sub

    Public Property Floor As ClsFloor
        Get
            Return _Floor
        End Get
        Set(value As ClsFloor)
            _Floor = value
            If _Floor IsNot Nothing Then _Floor.EntitiesChanged = True : _Floor.Parent = Me
            Validate()
        End Set
    End Property : Dim _Floor As New ClsFloor With {.Parent = Me}
    Public ReadOnly Property FloorButtonText As String
        Get
            Return Floor.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' With-initializer order does not matter, so listing SetVisibility before SetEnable here
    ''' changes nothing.
    ''' </summary>
    Public Property FloorUI As New UIButton(Me, NameOf(FloorButtonText), GroupDetailsHeader,
                                            "Define a floor or head that defines the lower bounds for the surfaces of the riser which contact the exhaust stack.", NameOf(FloorUI)) _
        With {
        .Description = "Floor or Head",
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.Include And x.Floor.Visible),
        .SetEnable = Function(x As RiserUI) True,
        .ClickMethod = AddressOf FloorClick, .Col0Color = GroupDetailsColor}
    Private Sub FloorClick()
        If Floor.Edit Then Floor.Parent = Me : Floor.EntitiesChanged = True : Validate()
    End Sub

#End Region

#Region "Vibration"
    Public GroupVibrationColor As Object = Brushes.LightCyan
    Public GroupVibrationHeader As Object = "Vibration"

    ''' <summary>
    ''' The getter repairs itself: any stored value not in VibrationDeviceList is replaced by the
    ''' list's first item, "None", before it is returned.
    ''' </summary>
    Public Property VibrationDevice As String 'Type of Vibration Device being used on the STack
        Get
            If Not _VibrationDevice.In(VibrationDeviceList) Then _VibrationDevice = VibrationDeviceList.FirstOrDefault
            Return _VibrationDevice
        End Get
        Set(ByVal Value As String)
            _VibrationDevice = Value.MustBeIn(VibrationDeviceList)
            ' Pushes the device into the parent's damping criteria, forwarding Value as passed in,
            ' and does nothing when Parent is Nothing. Validate then re-runs the visibility
            ' lambdas. For example, choosing "Tuned Mass Damper" on an "A " riser shows TMDsUI (if
            ' TMDs.Visible) and hides TLDsUI and DampPadUI.
            If Parent IsNot Nothing Then Parent.DampCriteria.Vortex_Device = Value
            Validate()
        End Set
    End Property : Dim _VibrationDevice As String = VibrationDeviceList.FirstOrDefault
    ''' <summary>
    ''' Builds a new five-item array on every read. Order matters because both the getter and the
    ''' field initializer fall back to the first item. The TMD, TLD and damping-pad lambdas compare
    ''' these strings literally, so a renamed entry must also be renamed there.
    ''' </summary>
    Public ReadOnly Property VibrationDeviceList As IEnumerable(Of String)
        Get
            Return {"None", "Damping Pad", "Helical Strakes", "Tuned Liquid Damper", "Tuned Mass Damper"}
        End Get
    End Property
    ''' <summary>
    ''' Extra switch ANDed with Include for the device drop-down. It starts True, and nothing in
    ''' this class changes it.
    ''' </summary>
    Public VibrationShow As Boolean = True
    ''' <summary>
    ''' Binds its selection to VibrationDevice and its item list, by name, to VibrationDeviceList.
    ''' Hidden whenever Include is unchecked, whatever the riser type.
    ''' </summary>
    Public Property VibrationDeviceUI() As New UIDropDown(Me, NameOf(VibrationDevice), GroupVibrationHeader,
                                                          "Select the type of Vibration Device being utilized on the riser.  If no Vibration device, then specify None.", NameOf(VibrationDeviceUI)) _
        With {
        .Description = "Vibration Device",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.VibrationShow,
        .BindItemSource = NameOf(VibrationDeviceList), .Col0Color = GroupVibrationColor}

    Public Property Strakes As ClsStrake_Collection
        Get
            Return _Strakes
        End Get
        Set(value As ClsStrake_Collection)
            _Strakes = value
            If _Strakes IsNot Nothing Then _Strakes.EntitiesChanged = True : _Strakes.Parent = Me
            Validate()
        End Set
    End Property : Dim _Strakes As New ClsStrake_Collection With {.Parent = Me}
    Public ReadOnly Property StrakesButtonText As String
        Get
            Return Strakes.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Reading this property has a side effect for non-"Stack " risers: it overwrites
    ''' Strakes.Visible. It reads the device from StackSys.DampCriteria, not from this object's
    ''' VibrationDevice.
    ''' </summary>
    Public ReadOnly Property StrakesVisible As Visibility
        Get
            ' For "Stack " it returns before Strakes.Visible is written, so that flag keeps
            ' whatever value it already had.
            If RiserType.In({"Stack "}) Then Return True.ToVisibility
            ' Example: with the damping criteria device "Helical Strakes" and Include checked,
            ' both operands are True and the result maps to Visible. With Include unchecked, the
            ' same device yields the False mapping.
            Dim Visible As Boolean = StackSys.DampCriteria.Vortex_Device = "Helical Strakes" : Strakes.Visible = Visible
            Return (Include And Visible).ToVisibility
        End Get
    End Property
    ''' <summary>
    ''' Comparison binds tighter than And, so this evaluates as Include And (StrakesVisible =
    ''' Visible). Unlike the Stack-or-Include buttons, even a "Stack " riser hides strakes when
    ''' Include is unchecked. Reading StrakesVisible here also refreshes Strakes.Visible.
    ''' </summary>
    Public Property StrakesUI As New UIButton(Me, NameOf(StrakesButtonText), GroupVibrationHeader,
                                          "Add helical strakes to the riser to disrupt the formation of wind vortices.  Adding strakes also adds a significant amount of wind load to the riser due to its increased aerodynamic shape factor.", NameOf(StrakesUI)) _
        With {
        .Description = "Helical Strakes",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.Include And x.StrakesVisible = Visibility.Visible,
        .ClickMethod = AddressOf StrakesClick, .Col0Color = GroupVibrationColor}
    Private Sub StrakesClick()
        If Strakes.Edit Then Strakes.Parent = Me : Strakes.EntitiesChanged = True : Validate()
    End Sub

    ''' <summary>
    ''' Starts with the three TMD entries added in the constructor.
    ''' </summary>
    Public Property TMDs As ClsTMD_Collection
        Get
            Return _TMDs
        End Get
        Set(value As ClsTMD_Collection)
            _TMDs = value
            If _TMDs IsNot Nothing Then _TMDs.EntitiesChanged = True : _TMDs.Parent = Me
            Validate()
        End Set
    End Property : Dim _TMDs As New ClsTMD_Collection With {.Parent = Me}

    Public ReadOnly Property TMDsButtonText As String
        Get
            Return TMDs.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Keys on this riser's VibrationDevice rather than Include. A non-"Stack " riser set to "Tuned
    ''' Mass Damper" shows the button even with Include unchecked, provided TMDs.Visible. AndAlso
    ''' skips reading TMDs.Visible when the device differs.
    ''' </summary>
    Public Property TMDsUI As New UIButton(Me, NameOf(TMDsButtonText), GroupVibrationHeader,
                                           "Add a Tuned Mass Damper (TMD) to the riser to increase the structural damping and suppress the vibration due to vortex shedding. " &
                                           "Selecting this option will not size or design the TMD, that a specialized proprietary design; however, it will add the weight and wind area to the riser as well as graphically depict the TMD.", NameOf(TMDsUI)) _
        With {
        .Description = "Tuned Mass Damper (TMD)",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.VibrationDevice = "Tuned Mass Damper" AndAlso x.TMDs.Visible),
        .ClickMethod = AddressOf TMDsClick, .Col0Color = GroupVibrationColor}
    Private Sub TMDsClick()
        If TMDs.Edit Then TMDs.Parent = Me : TMDs.EntitiesChanged = True : Validate()
    End Sub

    Public Property TLDs As ClsTLD_Collection
        Get
            Return _TLDs
        End Get
        Set(value As ClsTLD_Collection)
            _TLDs = value
            If _TLDs IsNot Nothing Then _TLDs.EntitiesChanged = True : _TLDs.Parent = Me
            Validate()
        End Set
    End Property : Dim _TLDs As New ClsTLD_Collection With {.Parent = Me}
    Public ReadOnly Property TLDsButtonText As String
        Get
            Return TLDs.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Same rule as TMDsUI, with the device string "Tuned Liquid Damper".
    ''' </summary>
    Public Property TLDsUI As New UIButton(Me, NameOf(TLDsButtonText), GroupVibrationHeader,
                                           "Add a Tuned Liquid Damper (TLD) to the riser to suppress the vibration due to vortex shedding. " &
                                           "Selecting this option will not size or design the TMD, that a specialized proprietary design; however, it will add the weight and wind area to the riser as well as graphically depict the TMD.", NameOf(TLDsUI)) _
        With {
        .Description = "Tuned Liquid Damper (TLD)",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.VibrationDevice = "Tuned Liquid Damper" AndAlso x.TLDs.Visible),
        .ClickMethod = AddressOf TLDsClick, .Col0Color = GroupVibrationColor}
    Private Sub TLDsClick()
        If TLDs.Edit Then TLDs.Parent = Me : TLDs.EntitiesChanged = True : Validate()
    End Sub

    Public Property DampPad As ClsDampPad
        Get
            Return _DampPad
        End Get
        Set(value As ClsDampPad)
            _DampPad = value
            If _DampPad IsNot Nothing Then _DampPad.EntitiesChanged = True : _DampPad.Parent = Me
            Validate()
        End Set
    End Property : Dim _DampPad As New ClsDampPad With {.Parent = Me}
    Public ReadOnly Property DampPadButtonText As String
        Get
            Return DampPad.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Same rule, with the device string "Damping Pad". Include is not consulted.
    ''' </summary>
    Public Property DampPadUI As New UIButton(Me, NameOf(DampPadButtonText), GroupVibrationHeader,
                                              "Add a damping pad underneath the Baseplate of the riser which will increase the damping and suppress vibration due to Vortex Shedding. " &
                                              "When this option is selected you will need to send Valretro the ValretroStack input file so that the amount of damping offered by the damping pad can be estimated.", NameOf(DampPadUI)) _
        With {
        .Description = "Damping Pad",
        .SetEnable = Function(x As RiserUI) True,
        .SetVisibility = Function(x As RiserUI) x.RiserType.In({"Stack "}) OrElse (x.VibrationDevice = "Damping Pad" AndAlso x.DampPad.Visible),
        .ClickMethod = AddressOf DampPadClick, .Col0Color = GroupVibrationColor}
    Private Sub DampPadClick()
        If DampPad.Edit Then DampPad.Parent = Me : DampPad.EntitiesChanged = True : Validate()
    End Sub
#End Region 'Vibration Device, Strakes, TMD, TLD

    ''' <summary>
    ''' By the time this body runs, the field initializers have already created every sub-model and
    ''' button. Three default ClsTMD entries are added through the TMDs getter, so no setter or
    ''' Validate call runs. DisableValidation is cleared last so that later setter calls and click
    ''' handlers actually refresh.
    ''' </summary>
    Public Sub New()
        TMDs.Add(New ClsTMD)
        TMDs.Add(New ClsTMD)
        TMDs.Add(New ClsTMD)
        DisableValidation = False
    End Sub

#Region "API"
    ''' <summary>
    ''' Returns a new array on every read, in a fixed order that differs from declaration order. For
    ''' example, SupportsUI, FlareUI and LaddersUI come right after the stiffener buttons. Platforms
    ''' and RiserStiffRings have no entry. Browsable(False) keeps property grids from listing this
    ''' member.
    ''' </summary>
    <Browsable(False)>
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {
             Include,
            SettingsUI,
            DimsUI, RisMatlsUI, GuySysUI,
            StiffRingsUI, StiffVerColUI,
            SupportsUI, FlareUI, LaddersUI,
            GenAttachUniUI, GenAttachConcUI, RefractoryUI, PipingUI, JacketsUI, ExtLoadsUI,
            BreachColUI, NozzleColUI, BaseplateUI, SupportChairUI, StrucFlangesUI, FieldWeldsUI, FloorUI,
            VibrationDeviceUI, StrakesUI, TMDsUI, TLDsUI, DampPadUI}
        End Get
    End Property

    ''' <summary>
    ''' Both parameters are ignored: each read creates a new ClsOutput_Collection and returns it
    ''' with nothing added.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                  Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return New ClsOutput_Collection 'get help
        End Get
    End Property

    ''' <summary>
    ''' Reentrancy guard: setters and click handlers call Validate. Any Validate reached while the
    ''' helper runs returns at once because the flag is already True.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' There is no Try/Finally, so if this call throws, DisableValidation stays True and every
        ' later Validate returns without refreshing.
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub
#End Region
End Class
