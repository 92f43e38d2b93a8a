' Stiffening ring elevations are entered here either by hand or by an auto-generation form.
' StiffeningRingElevations owns one StiffeningRingElevationAuto and one
' StiffeningRingElevationsCol. Its Auto button edits the auto settings, then clears the collection
' and refills it from ElTop down to ElBot in steps of the computed Spacing.
' StiffeningRingElevationAuto derives Spacing from the stack diameter and shell thickness found at
' both elevations, using the chosen basis, unless the basis is "Manual". Each
' StiffeningRingElevation checks its value against the riser's bottom and height and then
' validates its parent.
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.HelpBuilders
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Media
''' <summary>
''' This class is for user input that works with <see cref="StiffeningRingElevationsCol"/> it scales the elevations desired for its stack, based upon
''' certain standardizations which are described in <see cref="StiffeningRingElevationAuto.Basis"/>
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class StiffeningRingElevations
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

    ''' <summary>
    ''' The button is bound to the AutoButton property by name, and its ClickMethod routes every
    ''' click to AutoGenerateForm.
    ''' </summary>
    Sub New()
        'Set up UIButtons
        AutoButtonUI = New UIButton(Me, "AutoButton",
                          "Auto",
                          "Click Button to launch a form which automatically generates a set of orientations based " &
                          "upon stiffeners being evenly distributed around circumference.  This could be used to quickly " &
                          "generate a set of orientations, and then manually adjust those orientations as needed.  " &
                          "This option does not have to be used, the user can instead enter the orientations completely " &
                          "manually.", "AutoButtonUI") With {
                              .Description = "Click to Automatically Generate Orientations",
                              .ClickMethod = AddressOf AutoGenerateForm
                          }

        Saved = False
    End Sub

    ''' <summary>
    ''' A single auto-settings instance lives as long as this object, so reopening the form shows
    ''' the parameters last used.
    ''' </summary>
    Public Property StiffRingAuto() As New StiffeningRingElevationAuto
    Public Property Elevations() As New StiffeningRingElevationsCol

    Public ReadOnly Property AutoButton() As String
        Get
            Return "Auto Generate"
        End Get
    End Property

    Public Property AutoButtonUI As UIButton

    Public Property Saved As Boolean


    ''' <summary>
    ''' Two confirmations are needed before anything changes: the edit form must return True and the
    ''' user must then answer Yes.
    ''' </summary>
    Public Sub AutoGenerateForm()
        If WPFUserInput.Edit(StiffRingAuto, "Auto Generate Stiffening Ring Elevations", "Parameters",
                             "Description", "Value", "Units",
                             True, True, True, True, 10, True, Nothing) Then
            If ValretroBox.Show("Do you wish to overwrite the Elevation with the Auto Generated Standard Elevations?",
                            "Overwrite Elevations?",
                            System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.None,
                            System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel") = System.Windows.MessageBoxResult.Yes Then
                Saved = True
                ' The collection is cleared first, so generated elevations replace the existing
                ' ones rather than being appended.
                Elevations.Clear()
                With StiffRingAuto
                    'Utilize the default elevations automatically generated, stepping down from the top.
                    For Ele As Double = .ElTop To .ElBot Step -.Spacing
                        ' This uses the collection's Double overload, which wraps each value in a
                        ' StiffeningRingElevation; that wrapper validates as soon as its Elevation
                        ' is set.
                        Elevations.Add(Ele)
                    Next
                End With
            End If
        End If
    End Sub

#Region "IUserInput Items - Help"
    ''' <summary>
    ''' Only the Auto button is listed as user input; individual elevations are edited through the
    ''' collection's own entries.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {AutoButtonUI}
        End Get
    End Property

    Public ReadOnly Property Help(
                    Optional TOCLevel As Integer = 0,
                    Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection _
                    Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Stiffening Ring Elevations", "Stiffening Ring Elevations",
                         "", "Stiffening Ring Elevations", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

#Region "Access to Stiff Elevations Col"
    ''' <summary>
    ''' Converts between plain doubles and the wrapped collection. The setter always clears first,
    ''' so assigning Nothing leaves the collection empty.
    ''' </summary>
    Public Property List_Elevations As List(Of Double)
        Get
            Return Elevations.Select(Function(item) item.Elevation).ToList
        End Get
        Set(value As List(Of Double))
            Elevations.Clear
            If value Is Nothing Then Exit Property
            For Each Elevation As Double In value
                Elevations.Add(New StiffeningRingElevation With {.Elevation = Elevation})
            Next
        End Set
    End Property
#End Region

#Region "Observable Objects"


    ''' <summary>
    ''' Builds the button caption. With no elevations it returns a prompt. Otherwise it joins the
    ''' formatted elevations with commas and wraps the text onto new lines.
    ''' </summary>
    Public ReadOnly Property ElevationsButtonText As String
        Get
            Dim Items As Integer = List_Elevations.Count
            If Items = 0 Then
                Return "Click to Enter Elevations"
            End If
            Dim StrSum As String = ""
            If Elevations Is Nothing = False Then
                Dim LineLength As Integer = 0
                For i As Integer = 0 To Elevations.Count - 1
                    ' Val turns the Double into text and back, and any elevation below zero is
                    ' left out of the caption.
                    If Val(Elevations(i).Elevation) >= 0 Then
                        Dim str As String = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Val(Elevations(i).Elevation), False, True)
                        If i > 0 Then
                            ' The separator is skipped at the start of a new line, because the
                            ' previous line already ended with a comma.
                            If LineLength > 0 Then str = ", " + str
                        End If
                        ' Each entry counts as its length plus two. With 8-character values the
                        ' running count goes 10, 22, 34, 46. At 46 it is at or above 40, so that
                        ' fourth entry is followed by a comma and a line break, and the count
                        ' resets to 0. No break is added after the last entry.
                        LineLength += str.Length + 2
                        If LineLength >= 40 AndAlso i < Elevations.Count - 1 Then
                            StrSum += str + "," + vbCrLf
                            LineLength = 0
                        Else
                            StrSum += str
                        End If
                    End If
                Next
                Return StrSum
            Else
                Return ""
            End If
        End Get
    End Property
#End Region

    ''' <summary>
    ''' File Read/Write.
    ''' </summary>
    ''' <param name="prefix"></param>
    ''' <remarks></remarks>
    Public Overrides Sub FileIO(ByVal prefix As String)

    End Sub

End Class

''' <inheritdoc cref="StiffeningRingElevations"/>
<Serializable()>
Public Class StiffeningRingElevationAuto
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Observables"
    ''' <summary>
    ''' Backing fields. Each public setter writes its field and then runs Validate, so any edit
    ''' refreshes the derived Spacing.
    ''' </summary>
    Private _Basis As String
    Private _ElTop As Double
    Private _ElBot As Double
    Private _Spacing As Double

    Public Property Basis As String
        Get
            Return _Basis
        End Get
        Set(value As String)
            _Basis = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' These choices feed the Basis dropdown through BindItemSource. Only "Manual" makes Spacing
    ''' return the stored value; the others compute it.
    ''' </summary>
    Public ReadOnly Property BasisList As IEnumerable(Of String)
        Get
            Return {"ASME STS-1", "CICIND", "Manual"}
        End Get
    End Property

    Public Property BasisUI As UIDropDown

    Public Property ElTop As Double
        Get
            Return _ElTop
        End Get
        Set(value As Double)
            _ElTop = value
            Validate()
        End Set
    End Property

    Public Property ElTopUI As UIEntry

    Public Property ElBot As Double
        Get
            Return _ElBot
        End Get
        Set(value As Double)
            _ElBot = value
            Validate()
        End Set
    End Property

    Public Property ElBotUI As UIEntry

    ''' <summary>
    ''' For "Manual" the stored _Spacing is returned. Any other basis truncates SpacingStandard to
    ''' four decimals, so 122.69047 becomes 122.6904. The setter always stores the value, but it is
    ''' read back only while Basis is "Manual", which is also the only case in which SpacingUI is
    ''' enabled.
    ''' </summary>
    Public Property Spacing As Double
        Get
            Select Case Basis
                Case "Manual"
                    Return _Spacing
                Case Else
                    Return Int(SpacingStandard * 10000) / 10000
            End Select
        End Get
        Set(value As Double)
            _Spacing = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Looks up the outside diameter in feet and the shell thickness in inches at both ElTop and
    ''' ElBot.
    ''' </summary>
    Private ReadOnly Property SpacingStandard As Double
        Get
            'Takes from the ElTop and ElBot the larger diameter and then determines the thickness to use:
            Dim DiaTop As CommonUnit = FindOD(ElTop, 0).Feet
            Dim DiaBot As CommonUnit = FindOD(ElBot, 0).Feet
            Dim ShellThkTop As CommonUnit = FindThk(ElTop, False, 0).Inches
            Dim ShellThkBot As CommonUnit = FindThk(ElBot, False, 0).Inches
            ' Despite its name, AvgDia holds the larger of the two diameters.
            Dim AvgDia As Double = Math.Max(DiaTop, DiaBot)
            Dim Shell As CommonUnit
            ' The shell thickness is taken from whichever end has that larger diameter.
            If IsMatch(AvgDia, DiaTop, 0.01) Then Shell = ShellThkTop Else Shell = ShellThkBot
            ' When both diameters match within 0.01 but the thicknesses differ, the thinner shell
            ' is used.
            If IsMatch(DiaTop, DiaBot, 0.01) And ShellThkTop.IsNotEqual(ShellThkBot, 0.01) Then Shell.Value = Math.Min(ShellThkTop, ShellThkBot)
            ' A zero thickness is replaced with 1/8 inch, which also keeps the CICIND ratio from
            ' dividing by zero.
            If Shell.IsZero(0.01) Then Shell.Value = 0.125 '1/8" Which is min thickness of a stack.
            Select Case Basis
                Case "ASME STS-1"
                    ' ASME STS-1 multiplies the diameter by a factor that falls in bands. For
                    ' example, D 3 gives 15, D 6 gives 18, D 12 gives 24, and D 20 gives 30.
                    If AvgDia <= 3.5 Then Return AvgDia * 5
                    If AvgDia > 3.5 And AvgDia <= 8.5 Then Return AvgDia * 3
                    If AvgDia > 8.5 And AvgDia <= 18 Then Return AvgDia * 2
                    Return AvgDia * 1.5
                Case "CICIND"
                    ' 0.56 * D * sqrt(D / t), with D taken in inches inside the ratio to match t. For D
                    ' 10 ft and t 0.25 in, sqrt(480) = 21.909, so 0.56 * 10 * 21.909 = 122.69 ft.
                    Return AvgDia * 0.56 * (AvgDia * 12 / Shell) ^ 0.5
            End Select

            ' Any other basis, including "Manual", gives 0 here; "Manual" never reaches this value
            ' because Spacing returns _Spacing directly.
            Return 0
        End Get
    End Property

    Public Property SpacingUI As UIEntry
#End Region

#Region "IUserInput"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {BasisUI, SpacingUI, ElTopUI, ElBotUI}
        End Get
    End Property

    Public ReadOnly Property Help(
                    Optional TOCLevel As Integer = 0,
                    Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection _
                    Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "", "",
                     "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Acts as a re-entrancy guard: Validate raises property changes that can feed back into
    ''' setters, and this flag stops those nested calls from validating again.
    ''' </summary>
    Private Property MyValidation As Boolean

    ''' <summary>
    ''' Validation is skipped while it is already running or while global validation is suppressed.
    ''' The elevation range check runs under the shared header, and then Spacing, Basis and every
    ''' entry are re-raised so a computed spacing shows up immediately.
    ''' </summary>
    Public Overrides Sub Validate()
        If MyValidation Or ZalsaDex.Validation.ValidationGlobal Then Exit Sub
        MyValidation = True

        Header = "Stiffening Ring Auto Spacing"
        ValidationElevationRange("ElTop", ElTop, "ElBot", ElBot, Header)
        RaisePropertyChanged("Spacing")
        RaisePropertyChanged("Basis")
        IEntryHelper.RaisePropertyChangedAll(Me)
        MyValidation = False 'Reset to False once complete.
    End Sub
#End Region

#Region "Sub New"
    ''' <summary>
    ''' The UI entries are built before Defaults runs, and the Validate calls triggered by its
    ''' setters raise change notifications for all entries.
    ''' </summary>
    Sub New()
        'UIEntries
        BasisUI = New UIDropDown(Me, NameOf(Basis),
                                       "Basis",
                                       "Select the basis for the automatic spacing that will be generated.  If you wish to utilize your own spacing, then select 'Manual'.",
                                       NameOf(BasisUI)) With {
                                           .Description = "Select the basis for the spacing",
                                           .BindItemSource = NameOf(BasisList),
                                           .Col0Color = Brushes.Bisque
                                       }

        ElTopUI = New UIEntry(Me, NameOf(ElTop), UITypes.DoubleU, Unit.Elevation.Flex3, "Top Elevation",
                             "Enter the Top Elevation of the region of the stack over which you are going to utilize this stiffening ring.  The Elevation range being considered should be a range of the same diameter, since most spacing recommendations are " &
                             " a function of diameter.",
                             NameOf(ElTopUI)) With {
                                     .Description = "Top Elevation of the Range being Considered",
                                     .Col0Color = Brushes.LightSteelBlue
                                 }
        ElBotUI = New UIEntry(Me, NameOf(ElBot), UITypes.DoubleU, Unit.Elevation.Flex3, "Bottom Elevation",
                             "Enter the Bottom Elevation of the region of the stack over which you are going to utilze this stiffening ring.  The Elevation range being considered should be a range of the same diameter, since most spacing recommendations are " &
                             " a function of diameter.",
                             NameOf(ElBotUI)) With {
                                     .Description = "Bottom Elevation of the Range being Considered",
                                     .Col0Color = Brushes.LightSteelBlue
                                 }
        ' SetEnable makes the spacing field editable only when Basis is "Manual"; otherwise it
        ' displays the computed value.
        SpacingUI = New UIEntry(Me, NameOf(Spacing), UITypes.DoubleU, Unit.Length.Ft_m_3places, "Spacing",
                             "The spacing between stiffeners which will be utilized.  This is based upon the Basis that is selected.  If the 'Basis' is manual, then the user will manually specify, and for other options the spacing is determined based upon the Basis selected.",
                             NameOf(SpacingUI)) With {
                         .Description = "The spacing between",
                         .SetEnable = Function(x As StiffeningRingElevationAuto)(x.Basis = "Manual"),
                         .Col0Color = Brushes.Bisque
                     }
        ' The guard is cleared before Defaults runs, so the Validate calls made by the default
        ' setters are not skipped.
        MyValidation = False
        Defaults()
    End Sub
    Private Sub Defaults()
        ' The top elevation starts at the global stack height and the bottom at 0, giving a
        ' full-height range. ASME STS-1 is set last, so the first computed spacing uses both
        ' elevations.
        ElTop = ElevationHelper.StackHtGlobal
        ElBot = 0
        Basis = "ASME STS-1"
    End Sub
#End Region

End Class

''' <summary>
''' Custom Class which describes a single Double wrapped in WPF Notifications Base Riser
''' </summary>
<Serializable()>
Public Class StiffeningRingElevation
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Observables"
    Private _Elevation As Double

    ''' <summary>
    ''' Every assignment, including the one made by the collection's Add overload, validates at
    ''' once.
    ''' </summary>
    Public Property Elevation As Double
        Get
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
            Validate()
        End Set
    End Property
    Public Property ElevationUI As New UIEntry(Me, NameOf(Elevation), UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "Enter the Elevation of each stiffening Ring.", NameOf(ElevationUI)) With {.Description = "Elevation of Stiffening Ring"}
#End Region

#Region "IUserInput"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ElevationUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "", "", "", "", New ClsOutput_Collection().[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' The bounds check runs only when a Riser is attached: the elevation must lie between
    ''' Riser.BottomElevation and Riser.Ht within 0.01. ValidateParent is called in every case, so
    ''' the parent is informed even without a riser.
    ''' </summary>
    Public Overrides Sub Validate()
        Header = "Stiffening Ring Elevation"
        If Riser IsNot Nothing Then
            ValueMeets("Elevation", Elevation, "<=", Riser.Ht, Unit.Elevation.Flex3, Header, "", True, False, 0.01)
            ValueMeets("Elevation", Elevation, ">=", Riser.BottomElevation, Unit.Elevation.Flex3, Header, "", True, False, 0.01)
        End If
        ValidateParent()
    End Sub
#End Region

End Class

''' <summary>
''' Collection of <see cref="StiffeningRingElevation"/> which can be utilized to generate the stiffening ring elevations
''' </summary>
<Serializable()>
Public Class StiffeningRingElevationsCol
    Inherits WPFNotificationsCollectionBase(Of StiffeningRingElevation)
    Implements IUserInputs

#Region "Add Methods"

    ''' <summary>
    ''' Adds a Stiffening Ring Elevation to the collection
    ''' </summary>
    ''' <param name="Elevation"></param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(Elevation As Double)
        ' Lets callers add a bare number. The wrapper's Elevation is set during object
        ' initialisation, so it validates before it joins the collection.
        MyBase.Add(New StiffeningRingElevation With {.Elevation = Elevation})
    End Sub

#End Region

End Class
