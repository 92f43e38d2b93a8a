' Holds the concrete inputs for a baseplate or support-chair check: elastic modulus, ultimate
' strength, a derived allowable stress, a bolt-spacing multiple, the anchor type and a grout-pad
' flag. Each numeric or anchor-type setter stores its value and then calls Validate, which clears
' old errors and range-checks the values under one error category. Validate uses the shared
' DisableValidation flag to stop re-entry and skips all checks when the riser has neither a
' baseplate nor a support chair. The UI entry objects built in the constructors feed UserInput,
' and UserInput in turn drives Help.
Imports System.Math
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits

<Serializable()> Public Class ClsConcrete
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Propertties"

    ''' <summary>
    ''' Modulus of elasticity in psi; Validate accepts 2,000,000 to 4,000,000, so the default
    ''' 3,000,000 passes.
    ''' </summary>
    Public Property Econc As Double
        Get
            Return _Econc
        End Get
        Set(ByVal value As Double)
            _Econc = value
            Validate()
        End Set
    End Property
    Dim _Econc As Double
    Public Property EconcUI As UIEntry

    ''' <summary>
    ''' Ultimate compressive strength in psi. Fc is 0.4 times this value and must fall between 700
    ''' and 2000, so in effect Fcu must lie between 1750 and 5000.
    ''' </summary>
    Public Property Fcu As Double
        Get
            Return _Fcu
        End Get
        Set(ByVal value As Double)
            _Fcu = value
            Validate()
        End Set
    End Property
    Private _Fcu As Double
    Public Property FcuUI As UIEntry

    ''' <summary>
    ''' Derived allowable stress. The setter ignores any value it is given, so Fc always reads
    ''' 0.4*Fcu; the default Fcu of 3000 gives 1200.
    ''' </summary>
    Public Property Fc As Double
        Get
            Return 0.4 * Fcu
        End Get
        Set(ByVal value As Double)
        End Set
    End Property
    Public Property FcUI As UIEntry


    ''' <summary>
    ''' Minimum bolt spacing given as a multiple of bolt diameter rather than a length; Validate
    ''' accepts 3 to 10.
    ''' </summary>
    Public Property Spacing As Double
        Get
            Return _Spacing
        End Get
        Set(ByVal value As Double)
            _Spacing = value
            Validate()
        End Set
    End Property
    Dim _Spacing As Double
    Public Property SpacingUI As UIEntry
    ''' <summary>
    ''' Help text built in each constructor and handed to SpacingUI.
    ''' </summary>
    Dim spacingHelp As String

    Public Property AnchorType As String
        Get
            Return _AnchorType
        End Get
        Set(ByVal value As String)
            _AnchorType = value
            Validate()
        End Set
    End Property
    Dim _AnchorType As String
    ''' <summary>
    ''' A new list is built on each read. AnchorTypeUI binds to it by the name "AnchorTypeList", so
    ''' renaming this property breaks the dropdown.
    ''' </summary>
    Public ReadOnly Property AnchorTypeList As List(Of String)
        Get
            Return New List(Of String) From {"Cast-in Hooked Anchor", "Post Installed Anchors", "Cast-in Stud Anchor"}
        End Get
    End Property
    Public Property AnchorTypeUI As UIDropDown

    Public Property GroutPad As Units.Boolean

    Public ReadOnly Property FcuButtonText As String
        Get
            ' Builds a short caption such as the strength in the active stress unit followed by
            ' the spacing multiple, for example "Fcu=…/ 8xDbolt".
            Return String.Format("Fcu={0}/ {1}xDbolt", Unit.Stress.Psi_KPa.SendStrToForm(Fcu, True, False), Spacing)
        End Get
    End Property
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order here sets the order of the entries in Help, and the array holds references
            ' to the current UI objects.
            Return {FcuUI, FcUI, EconcUI, SpacingUI, GroutPad, AnchorTypeUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Concrete", "Concrete", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get

    End Property
#End Region

#Region "Validation"
    ''' <summary>
    ''' Each call rebuilds the whole error list from the current values, so stale errors never
    ''' survive a change.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True 'When the validation is turned on, temporarily disable it since the statements below recursively call "Validate" from properties such as Fc (which is a direct function of Fcu)

        Dim ErrCategory As String = "Baseplate Concrete"


        ClearErrorsAll()
        ' Concrete checks only matter when something rests on the concrete. If Riser is Nothing,
        ' both comparisons are false and the range checks still run.
        If Riser?.Baseplate.BaseplateType = "None" And Riser?.SupportChair.SupportChairType = "None" Then
            ' The flag must be reset before this early exit; otherwise validation would stay off
            ' for every later property change.
            DisableValidation = False
            Exit Sub
        End If

        ' Each bound is a separate ValueMeets call with its own comparison, and both are expressed
        ' in the psi/KPa unit pair.
        ValueMeets("Econc", Econc, "=>", 2 * 10 ^ 6, Unit.Stress.Psi_KPa, ErrCategory, "", True, True, 0.01)
        ValueMeets("Econc", Econc, "<=", 4 * 10 ^ 6, Unit.Stress.Psi_KPa, ErrCategory, "", False, True, 0.01)


        ' Fc is checked rather than Fcu, so the limit on strength follows from the 0.4 factor.
        ValueMeets("Fc", Fc, "=>", 700, Unit.Stress.Psi_KPa, ErrCategory, "", True, True, 0.01)
        ValueMeets("Fc", Fc, "<=", 2000, Unit.Stress.Psi_KPa, ErrCategory, "", False, True, 0.01)

        ValueMeets("Spacing", Spacing, "=>", 3, Unit.None.Places3, ErrCategory, "", True, True, 0.01)
        ValueMeets("Spacing", Spacing, "<=", 10, Unit.None.Places3, ErrCategory, "", False, True, 0.01)

        ' Fc has no backing field and no setter logic, so the UI learns of its new value only
        ' through this notification after Fcu changes.
        RaisePropertyChanged("Fc")

        DisableValidation = False


    End Sub
#End Region

#Region "CTOR"
    Public Sub New()

        ' Every UI entry is created before any value is assigned, so each entry exists by the time
        ' the setters below call Validate.
        EconcUI = New UIEntry(Me, "Econc", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("E", "conc"), "Enter the modulus of Elasticity of the Concrete.  This is used in the analysis to determine the interaction between the baseplate, bolts and concrete. A typical value is 3,000,000 psi [20,684,200 KPa]", "EconcUI") With {.Description = "Modulus of Elasticity"}
        FcuUI = New UIEntry(Me, "Fcu", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("f'", "c"), "The ultimate compressive strength of concrete based on 28-day tests.  A typical value is 4,000 psi [27,560 KPa]", "FcuUI") With {.Description = "Ultimate Compressive Stress"}
        ' SetEnable always returns False, so the computed allowable stress is shown but cannot be
        ' edited.
        FcUI = New UIEntry(Me, "Fc", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("F", "c"), $"The allowable compressive stress which is automatically calculated by the software.  It is calculated to be 0.4•{FcuUI.Header}.", "FcUI") With {.Description = $"Allow Compressio: 0.4•{FcuUI.Header}", .SetEnable = Function(x As ClsConcrete) False}
        spacingHelp = MultiLine({"Concrete design standards recommend minimum spacing for anchor bolts, and it's usually recommended as a multiple of the bolt diameter.  ACI 318 recomments the following:",
                                     "",
                                     "Cast-in Anchor:         Torqued 6*Dbolt",
                                     "                        Not Torqued 4*Dbolt",
                                     "Post-Installed Anchor:  Torque-Controlled 8*Dbolt",
                                     "                        Displacement-Controlled 10*Dbolt",
                                     "                        Screw, Undercut Or Adhesive 6*Dbolt",
                                     "",
                                     "By default the value is assumed to be 8.  If 8 is specified and the bolt diameter is 50 mm, then the minimum bolt spacing is 8x50 = 400 mm.  If the user does not wish to require a minimum bolt spacing, then enter a very low value such as 3 to avoid a failure on this check."})


        SpacingUI = New UIEntry(Me, "Spacing", PublicConst.UITypes.DoubleU, Unit.None.Places3, "Space", spacingHelp, "SpacingUI") With {.Description = $"Bolt Spacing: [Value]•{Html.Subscript("D", "bolt")}"}

        AnchorTypeUI = New UIDropDown(Me, "AnchorType", "Type", "Specify the type of Anchor bolt being used, which is used for the ACI 318-19 method.  If the anchor type is unknown, the most conservative option is the 'Cast-in Hooked Anchor'", "AnchorTypeUI") With {.Description = "Anchor Bolt Type", .BindItemSource = "AnchorTypeList"}
        ' GroutPad is an object whose Value is set separately. It has no setter in this class, so
        ' toggling it does not call Validate.
        GroutPad = New Units.Boolean(Me, "Grout", "Use Built-Up Grout Pad", "Specify whether a grout pad is being utilized for the Anchor Bolts.  According to ACI 318-19 when a grout pad is used, the shear resistance of the bolt is multiplied by 0.8.  There is no indication for how thick the grout pad must be, just whether or not it exists.", "GroutPad")

        ' Defaults are chosen to pass every range check: spacing 8, Fcu 3000 (Fc 1200) and Econc
        ' 3,000,000.
        Spacing = 8 'Default
        Fcu = 3000.0
        Econc = 3000000.0
        GroutPad.Value = True
        ' The default anchor type matches the first entry of AnchorTypeList.
        AnchorType = "Cast-in Hooked Anchor"
        ' Leaves validation enabled, so later edits trigger range checks.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds the same UI entries as the parameterless constructor, then applies the caller's
    ''' values. Out-of-range arguments are not rejected; they produce validation errors instead.
    ''' </summary>
    Public Sub New(ByVal _Fcu As Double, ByVal _E As Double, ByVal _Spacing As Double, ByVal _AnchorType As String, ByVal _GroutPad As Boolean)

        EconcUI = New UIEntry(Me, "Econc", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("E", "conc"), "Enter the modulus of Elasticity of the Concrete.  This is used in the analysis to determine the interaction between the baseplate, bolts and concrete. A typical value is 3,000,000 psi [20,684,200 KPa]", "EconcUI") With {.Description = "Modulus of Elasticity"}
        FcuUI = New UIEntry(Me, "Fcu", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("f'", "c"), "The ultimate compressive strength of concrete based on 28-day tests.  A typical value is 4,000 psi [27,560 KPa]", "FcuUI") With {.Description = "Ultimate Compressive Stress"}
        FcUI = New UIEntry(Me, "Fc", PublicConst.UITypes.DoubleU, Unit.Stress.Psi_KPa, Html.Subscript("F", "c"), $"The allowable compressive stress which is automatically calculated by the software.  It is calculated to be 0.4•{FcuUI.Header}.", "FcUI") With {.Description = $"Allow Compressio: 0.4•{FcuUI.Header}", .SetEnable = Function(x As ClsConcrete) False}

        spacingHelp = MultiLine({"Concrete design standards recommend minimum spacing for anchor bolts, and it's usually recommended as a multiple of the bolt diameter.  ACI 318 recomments the following:",
                                     "",
                                     "Cast-in Anchor:         Torqued 6*Dbolt",
                                     "                        Not Torqued 4*Dbolt",
                                     "Post-Installed Anchor:  Torque-Controlled 8*Dbolt",
                                     "                        Displacement-Controlled 10*Dbolt",
                                     "                        Screw, Undercut Or Adhesive 6*Dbolt",
                                     "",
                                     "By default the value is assumed to be 8.  If 8 is specified and the bolt diameter is 50 mm, then the minimum bolt spacing is 8x50 = 400 mm.  If the user does not wish to require a minimum bolt spacing, then enter a very low value such as 3 to avoid a failure on this check."})


        SpacingUI = New UIEntry(Me, "Spacing", PublicConst.UITypes.DoubleU, Unit.None.Places3, "Space", spacingHelp, "SpacingUI") With {.Description = $"Bolt Spacing: [Value]•{Html.Subscript("D", "bolt")}"}

        AnchorTypeUI = New UIDropDown(Me, "AnchorType", "Type", "Specify the type of Anchor bolt being used, which is used for the ACI 318-19 method.  If the anchor type is unknown, the most conservative option is the 'Cast-in Hooked Anchor'", "AnchorTypeUI") With {.Description = "Anchor Bolt Type", .BindItemSource = "AnchorTypeList"}
        GroutPad = New Units.Boolean(Me, "Grout", "Use Built-Up Grout Pad", "Specify whether a grout pad is being utilized for the Anchor Bolts.  According to ACI 318-19 when a grout pad is used, the shear resistance of the bolt is multiplied by 0.8.  There is no indication for how thick the grout pad must be, just whether or not it exists.", "GroutPad")

        ' Each assignment goes through a property setter, so Validate may run after each one
        ' against values only partly set.
        Fcu = _Fcu
        Econc = _E
        Spacing = _Spacing
        AnchorType = _AnchorType
        GroutPad.Value = _GroutPad

        ' Leaves validation enabled once all values are in place.
        DisableValidation = False
    End Sub
#End Region

#Region "InputEcho"
    ''' <summary>
    ''' Echoes the inputs under a bold "Concrete:" heading.
    ''' </summary>
    Public ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            Return InputEchoBuilder.Standard(Me, 0, "", "Concrete:  ", "", "", True, Nothing, 12, HTMLFontStyle.Bold, True)
        End Get
    End Property
#End Region


End Class
