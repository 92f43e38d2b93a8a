' Wraps actions as WPF commands and defines UI entry types that show a property of a parent object
' by its name. Each UIEntry stores the parent, the property name (Source), the calling member name
' (SourceBase), a UI type, a unit and a header. Its getters read the live value back through the
' parent's GetPropertyValue and format it with UnitType and the global or overridden unit system.
' UIButton, UIDropDown and UIString only fix the UI type and a String unit. UIButton also turns an
' assigned Action into a RelayCommand.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Serialization
Imports Ookii.Dialogs.Wpf

''' <summary>
''' Runs a stored Action as an ICommand. When no evaluator is supplied, CanExecute always returns
''' True and CanExecuteChanged subscriptions are dropped.
''' </summary>
<Serializable()> Public Class RelayCommand
    Implements System.Windows.Input.ICommand

    Private ReadOnly _methodToExecute As Action
    Private ReadOnly _canExecuteEvaluator As Func(Of Boolean)
    Public Sub New()
    End Sub
    Public Sub New(ByVal methodToExecute As Action, ByVal canExecuteEvaluator As Func(Of Boolean))
        _methodToExecute = methodToExecute
        _canExecuteEvaluator = canExecuteEvaluator
    End Sub

    Public Sub New(ByVal methodToExecute As Action)
        Me.New(methodToExecute, Nothing)

    End Sub


    ' ICommand interface
    Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            ' Subscribers are forwarded to CommandManager.RequerySuggested only when an evaluator
            ' exists, so WPF re-asks CanExecute on its own requery cycle. Without an evaluator the
            ' answer is a constant True, so no notifications are needed. The RaiseEvent block is
            ' empty, so change notices come only from RequerySuggested.
            If IsNothing(_canExecuteEvaluator) = False Then
                AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End If
        End AddHandler
        RemoveHandler(value As EventHandler)
            If IsNothing(_canExecuteEvaluator) = False Then
                RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End If
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute

        ' The command parameter is ignored; only the evaluator decides.
        If IsNothing(_canExecuteEvaluator) = False Then
            Return _canExecuteEvaluator.Invoke()
        End If
        Return True

    End Function

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        ' The parameter is ignored here as well; the stored Action takes no arguments.
        _methodToExecute.Invoke()
    End Sub
End Class

''' <summary>
''' Strictly for control building. 
''' </summary>
<Serializable()> Public Class UIButton
    Inherits UIEntry

    Public Overrides ReadOnly Property DisplayValueFormatted As String
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return x.ToString
        End Get
    End Property

    Public Sub New()
        Call MyBase.New()
    End Sub

    ''' <param name="_ParentUserInput">Parent Class</param>
    ''' <param name="sourceProperty">Source Value (Actual property name of the source, Ideally, passed using the name of the property.</param>
    ''' <param name="headerText">Text to include on the heading</param>
    ''' <param name="toolTip">Text to include on tool tip</param>
    Public Sub New(_ParentUserInput As Object, sourceProperty As String, headerText As String, toolTip As String, <System.Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        ' Passes Button as the UI type, so UIEntry never treats it as read-only and OutputShort
        ' adds it without a display unit override.
        Call MyBase.New(_ParentUserInput, sourceProperty, PublicConst.UITypes.Button, PublicUnits.Unit.String, headerText, toolTip, memberName)

    End Sub

    Public Property Relay As RelayCommand

    ''' <summary>
    ''' Assigning an Action builds a RelayCommand with no evaluator, so the button is always
    ''' enabled. It also records a binding path built from SourceBase: an entry created with
    ''' memberName "SaveUI" gets PassingMethod "SaveUI.Relay".
    ''' </summary>
    Public WriteOnly Property ClickMethod As Action
        Set(value As Action)
            Relay = New RelayCommand(value)
            PassingMethod = $"{SourceBase}.Relay"
        End Set
    End Property

End Class

''' <summary>
''' Strictly for control building. 
''' </summary>
<Serializable()> Public Class UIDropDown
    Inherits UIEntry

    ''' <summary>
    ''' A missing value shows as an empty string instead of going through UnitType formatting.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayValueFormatted As String
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return If(x Is Nothing, String.Empty, x.ToString)
        End Get
    End Property

    Public Sub New()
        Call MyBase.New()
    End Sub

    ''' <param name="_ParentUserInput">Parent Class</param>
    ''' <param name="sourceProperty">Source Value (Actual property name of the source, Ideally, passed using the name of the property.</param>
    ''' <param name="headerText">Text to include on the heading</param>
    ''' <param name="toolTip">Text to include on tool tip</param>
    Public Sub New(_ParentUserInput As Object, sourceProperty As String, headerText As String, toolTip As String, <System.Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        Call MyBase.New(_ParentUserInput, sourceProperty, PublicConst.UITypes.DropDown, PublicUnits.Unit.String, headerText, toolTip, memberName)

    End Sub

End Class

''' <summary>
''' Strictly for control building. 
''' </summary>
<Serializable()> Public Class UIString
    Inherits UIEntry

    ''' <summary>
    ''' Nothing displays as an empty string, while any other value is shown through its own
    ''' ToString, with no unit conversion.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayValueFormatted As String
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return If(x Is Nothing, String.Empty, x.ToString)
        End Get
    End Property

    Public Sub New()
        Call MyBase.New()
    End Sub


    ''' <param name="_ParentUserInput">Parent Class</param>
    ''' <param name="sourceProperty">Source Value (Actual property name of the source, Ideally, passed using the name of the property.</param>
    ''' <param name="headerText">Text to include on the heading</param>
    ''' <param name="toolTip">Text to include on tool tip</param>
    Public Sub New(_ParentUserInput As Object, sourceProperty As String, headerText As String, toolTip As String, <System.Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        Call MyBase.New(_ParentUserInput, sourceProperty, PublicConst.UITypes.String, PublicUnits.Unit.String, headerText, toolTip, memberName)

    End Sub

End Class


''' <summary>
''' Base for string-keyed UI entries: Source names a property on ParentUserInput, and every
''' displayed or reported value is read from that property when requested, not cached.
''' </summary>
<Serializable()> Public Class UIEntry
    Inherits Entry(Of String)

    ''Adding in raise Property changed functionality. 
    Public Overrides Sub RaisePropertyChanged()
        ' Notification runs only when the parent implements IRaisePropertyChanged. Otherwise the
        ' method returns before the base raise, so neither the entry nor the parent is notified.
        Dim x As IRaisePropertyChanged = TryCast(ParentUserInput, IRaisePropertyChanged)
        If x Is Nothing Then Return
        MyBase.RaisePropertyChanged()
        Call IEntryHelper.TryRaise(x, Source)
    End Sub

    Protected Overrides ReadOnly Property [ReadOnly] As Boolean
        Get
            ' Read-only is found by reflection: an entry is read-only when the parent type's
            ' property named by Source has no setter. Buttons, entries without a parent and
            ' entries with a blank Source are always editable.
            If UIType.NotIn({PublicConst.UITypes.Button}) AndAlso Me.ParentUserInput IsNot Nothing AndAlso ValretroFunctions.IsNotBlank(Me.Source) Then
                Return Me.ParentUserInput?.GetType?.GetProperty(Me.Source)?.CanWrite = False
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The argument is the object to read from; Me.Source is the property name passed to its
    ''' lookup.
    ''' </summary>
    Public Overrides Function GetPropertyValue(source As IUserInput) As Object
        Return source.GetPropertyValue(Me.Source)
    End Function

    ''' <summary>
    ''' Uses GlobalVars.UnitsGlobal directly, not CurrentUnitSystem, so DisplayUnitSystemOverride
    ''' does not affect this text. ReportValue makes the same call, and ReportUnit differs only by
    ''' passing True as the third argument.
    ''' </summary>
    Public Overrides ReadOnly Property DisplayValueFormatted As String
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return UnitType.SendStrToForm(x, GlobalVars.UnitsGlobal, False, False, "", True)
        End Get
    End Property

    Public Overrides ReadOnly Property ReportUnit As String
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return UnitType.SendStrToForm(x, GlobalVars.UnitsGlobal, True, False, "", True)
        End Get
    End Property

    Public Overrides ReadOnly Property ReportValue As Object
        Get
            Dim x As Object = GetPropertyValue(Me.ParentUserInput)
            Return UnitType.SendStrToForm(x, GlobalVars.UnitsGlobal, False, False, "", True)
        End Get
    End Property

    Private ReadOnly Property CurrentUnitSystem As String
        Get
            Dim runit As String
            ' The override wins only when it is "ENGLISH" or "METRIC". Any other value, blank
            ' included, falls back to the global unit system.
            If DisplayUnitSystemOverride.NotIn({"ENGLISH", "METRIC"}) Then
                runit = GlobalVars.UnitsGlobal
            Else
                runit = DisplayUnitSystemOverride
            End If

            Return runit
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentUnit As String
        Get
            Return UnitType.Units(Me.CurrentUnitSystem)
        End Get
    End Property

    Protected Overrides ReadOnly Property HeaderMultiLine As String
        Get
            ' Example: header "Length" with current unit "mm" gives "Length", a line break, then
            ' "(mm)". With a blank unit it gives just "Length".
            Return Me.Header & If(ValretroFunctions.IsNotBlank(Me.CurrentUnit), $"{System.Environment.NewLine}({Me.CurrentUnit})", "")
        End Get
    End Property


    Protected Overrides Function OutputShort(Units_Override As String) As ClsOutput_Collection

        Dim col As New ClsOutput_Collection

        ' With no parent there is nothing to read, so an empty collection is returned.
        If Me.ParentUserInput Is Nothing Then Return col

        Dim dVal As Object = GetPropertyValue(Me.ParentUserInput)

        If dVal Is Nothing Then
        End If

        ' Buttons and drop-downs are added without the display override. Numeric and string types
        ' pass DisplayUnitSystemOverride along. Checkboxes store the value's text. Any other UI
        ' type adds nothing, so the collection comes back empty.
        Select Case UIType
            'These entries should never have a unit type, but will add them in at the bottom to WC.
            Case PublicConst.UITypes.Button, PublicConst.UITypes.DropDown
                col.Add(Header, Description, dVal, UnitSystemNative, UnitType)

            Case PublicConst.UITypes.Double, PublicConst.UITypes.DoubleU,
                 PublicConst.UITypes.Single, PublicConst.UITypes.SingleU,
                 PublicConst.UITypes.Integer, PublicConst.UITypes.IntegerU,
                 PublicConst.UITypes.String, PublicConst.UITypes.StringD, PublicConst.UITypes.StringDU,
                 PublicConst.UITypes.StringI, PublicConst.UITypes.StringIU 'Include in the case to make sure it doesn't try to get formatted. 
                col.Add(Header, Description, dVal, UnitSystemNative, UnitType, DisplayUnitSystemOverride)

            Case PublicConst.UITypes.CheckBox
                col.Add(Header, Description, dVal.ToString, UnitSystemNative, UnitType)


        End Select

        Return col

    End Function

    Protected Overrides Function GetNumberBinding() As System.Windows.Data.Binding
        ' The converter is handed, in this order, the unit type, the native unit system and the
        ' system currently displayed. This lets bound numbers show in the display system while the
        ' property keeps native units.
        Dim IMC As New ImperialMetricConverter
        Dim params As Object() = New Object() {Me.UnitType, Me.UnitSystemNative, Me.CurrentUnitSystem}
        Dim bind As System.Windows.Data.Binding = Me.GetStandardBinding()
        bind.Converter = IMC
        bind.ConverterParameter = params
        Return bind
    End Function


    Public Sub New()
        MyBase.New()

    End Sub

    ''' <param name="_ParentUserInput">Parent Class</param>
    ''' <param name="sourceProperty">Source Value (Actual property name of the source, Ideally, passed using the name of the property.</param>
    ''' <param name="uiType">Control type for Display on the UI and Valretro Class Fortmatting Setup</param>
    ''' <param name="unitType">Associated unit type</param>
    ''' <param name="headerText">Text to include on the heading</param>
    ''' <param name="toolTip">Text to include on tool tip</param>
    Public Sub New(_ParentUserInput As Object, sourceProperty As String, uiType As PublicConst.UITypes, unitType As ClsUnit, headerText As String, toolTip As String, <System.Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        MyBase.New(sourceProperty)
        ' The parent is stored only when it implements IUserInput. Otherwise ParentUserInput stays
        ' unset, so OutputShort returns an empty collection and ReadOnly reports False.
        If TypeOf _ParentUserInput Is IUserInput Then
            Me.ParentUserInput = _ParentUserInput
        ElseIf TypeOf _ParentUserInput IsNot WeightDetails Then
        End If
        ' memberName is either given explicitly or filled by CallerMemberName with the calling
        ' member's name. UIButton.ClickMethod builds its Relay path from this SourceBase.
        Me.SourceBase = memberName
        Me.UIType = uiType
        Me.UnitType = unitType
        Me.Header = headerText
        Me.ToolTip = toolTip
    End Sub


    ''' <summary>
    ''' ToString and every operator below work on Header, not on the entry's value. An entry with
    ''' header "Client Name" compares equal to the string "Client Name", and concatenation inserts
    ''' the header text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Header
    End Function

    Public Overloads Shared Widening Operator CType(p1 As UIEntry) As String
        Return p1.Header
    End Operator

    Public Overloads Shared Operator =(p1 As UIEntry, s1 As String) As Boolean
        Return p1.Header = s1
    End Operator

    Public Overloads Shared Operator =(s1 As String, p1 As UIEntry) As Boolean
        Return s1 = p1.Header
    End Operator

    Public Overloads Shared Operator <>(p1 As UIEntry, s1 As String) As Boolean
        Return p1.Header <> s1
    End Operator

    Public Overloads Shared Operator <>(s1 As String, p1 As UIEntry) As Boolean
        Return s1 <> p1.Header
    End Operator

    Public Overloads Shared Operator +(p1 As UIEntry, s1 As String) As String
        Return p1.Header & s1
    End Operator

    Public Overloads Shared Operator +(s1 As String, p1 As UIEntry) As String
        Return s1 & p1.Header
    End Operator

    Public Overloads Shared Operator &(p1 As UIEntry, s1 As String) As String
        Return p1.Header & s1
    End Operator

    Public Overloads Shared Operator &(s1 As String, p1 As UIEntry) As String
        Return s1 & p1.Header
    End Operator

End Class
