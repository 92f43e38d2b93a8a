Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' One input or result value. It holds the value natively or through the parent, converts it for
''' display in metric or imperial units, and supplies the WPF bindings, styles, validation errors
''' and report output for it.
''' </summary>
<Serializable>
Public MustInherit Class Entry(Of T)
    Implements IEntry, IOutput, INotifyDataErrorInfo

    Sub New()

    End Sub

#Region "Value T"
    ''' <summary>
    ''' Stores the value in the native units, User.inputs tab native units and output
    ''' Will appear on direct user input, should be native in output on report
    ''' </summary>
    Public NativeValue As T

    Public Overridable Property AllowableTypes As New List(Of CommonUnitBase(Of T))

    'Name of a property on the parent class that holds the value
    Public BaseOverride As String = ""

    ''' <summary>
    ''' The value is read in this order: the parent property named by BaseOverride if it returns
    ''' non-Nothing, then BaseOverrideGet, then NativeValue. Both overrides apply only while
    ''' ParentUserInput is set.
    ''' </summary>
    Public Overridable Property Value As T
        Get
            'Prefer to store value here and not in display, 
            'BUT for many cases we pass ov property names to display values
            If IsNotBlank(BaseOverride) AndAlso ParentUserInput IsNot Nothing Then
                ' A missing property name gives Nothing through the ?. chain, and the getter falls
                ' through to the next source without throwing.
                Dim returnvalueObject As Object = ParentUserInput?.GetType().GetProperty(BaseOverride)?.GetValue(ParentUserInput)
                If Not returnvalueObject Is Nothing Then
                    ' Uses Visual Basic conversion rules, so a parent property of a convertible
                    ' type is accepted as well as an exact T.
                    Return CType(returnvalueObject, T)
                End If
            End If

            If BaseOverrideGet IsNot Nothing AndAlso ParentUserInput IsNot Nothing Then
                Return BaseOverrideGet(ParentUserInput)
            Else
                Return NativeValue
            End If
        End Get
        Set(value As T)
            'Update underlying BaseOverride property
            If IsNotBlank(BaseOverride) AndAlso ParentUserInput IsNot Nothing Then
                ' Both the named parent property and BaseOverrideSet are written when both are
                ' set. NativeValue is always updated as well, so it still holds the value if the
                ' parent is later removed.
                Dim returnProperty As Reflection.PropertyInfo = ParentUserInput?.GetType().GetProperty(BaseOverride)
                ' Read-only or missing parent properties are skipped silently.
                If returnProperty?.CanWrite = True Then
                    returnProperty?.SetValue(ParentUserInput, value)
                End If
            End If

            'Update underlying BaseOverrideSet attribute
            If BaseOverrideSet IsNot Nothing AndAlso ParentUserInput IsNot Nothing Then
                BaseOverrideSet.Invoke(ParentUserInput, value)
            End If

            NativeValue = value

            'Trigger validation of parent on value change
            HasPropertyChanged = False
            ' Validate on the parent may itself call RaisePropertyChanged, which sets
            ' HasPropertyChanged to True. The check after it then skips a second raise, so one
            ' value change notifies the bindings once. Clearing the flag just before this step is
            ' what makes that work; do not move it below Validate.
            If ValidateParent AndAlso ValidationClass.DisableGlobalValidation = False AndAlso ParentUserInput IsNot Nothing AndAlso TypeOf ParentUserInput Is IValidation Then
                CType(ParentUserInput, IValidation).Validate()
            End If
            'trigger property changed event upon value change
            If HasPropertyChanged = False Then
                RaisePropertyChanged()
                ' The flag goes back to False after raising, so the next value change starts
                ' clean. A nested raise triggered by Validate leaves it True until then.
                HasPropertyChanged = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the value in display units, not Value. source is not used.
    ''' </summary>
    Public Overridable Function GetPropertyValue(source As IUserInput) As Object Implements IEntry.GetPropertyValue
        Return DisplayValue
    End Function


    Public Property ValueObject As Object Implements IEntry.ValueObject
        Get
            Return Value
        End Get
        Set(value As Object)
            ' Converted with Visual Basic rules. Nothing becomes the default of T.
            Me.Value = CType(value, T)
        End Set
    End Property
    Public Overridable WriteOnly Property SetDefaultValue As Entry(Of T)
        'Only check is that T is the same.
        'Relies on insert being run on an incoming value into this entry.
        'This should be given a new value that it is ok to persist, like default
        'Can take any default entry, updating is done in insert of user.inputs
        Set(value As Entry(Of T))
            ' Only an entry of exactly the same runtime type is accepted. Any other value is
            ' ignored without an error.
            If value.GetType() = Me.GetType() Then
                Me.Value = value.Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Required delegate to provide a getter to the value from parent class
    ''' </summary>
    ''' <returns></returns>
    Public Property BaseOverrideGet As Func(Of Object, T)
    ''' <summary>
    ''' If provided, will Set the value in the parent class this correlates with
    ''' </summary>
    ''' <returns></returns>
    Public Property BaseOverrideSet As Action(Of Object, T)

    ''' <summary>
    ''' If included, prefix will be prepended to value, in label strings and table view
    ''' </summary>
    ''' <returns></returns>
    Public Property ValuePrefix As String = "" Implements IEntry.ValuePrefix
#End Region

#Region "Display Units"
    ''' <summary>
    ''' Used to override 
    ''' </summary>
    ''' <returns></returns>
    Public Property DisplayUnitSystemOverride As String = Nothing
    ''' <summary>
    ''' When user sets ENGLISH or METRIC as their native type, the DisplayUnit_Global will update along with it
    ''' </summary>
    ''' <returns></returns>
    Public Property UnitSystemNative As String = "ENGLISH" Implements IEntry.UnitSystemNative
    ''' <summary>
    ''' Setting an override will always provide that single unit, this is used in output to ensure a preferred unit system of output
    ''' </summary>
    ''' <returns></returns>
    Public Property DisplayUnitOverride As CommonUnitBase(Of T)
    ''' <summary>
    ''' Need an imperial and metric option in here, the get on display unit decides which on to return based on UI unit selection
    ''' </summary>
    ''' <returns></returns>
    Public Property DisplayImperial As CommonUnitBase(Of T)
    Public Property DisplayMetric As CommonUnitBase(Of T)

    ''' <summary>
    ''' The unit is chosen in this order: DisplayUnitOverride, then DisplayUnitSystemOverride
    ''' ("METRIC" gives metric, "ENGLISH" or "NONE" gives imperial), then the global setting. Any
    ''' other override text, including Nothing, follows GlobalVars.UnitsGlobal, and anything but
    ''' "METRIC" there shows imperial.
    ''' </summary>
    Public ReadOnly Property DisplayUnit As CommonUnitBase(Of T)
        Get
            'Adding a blank string into the system unit overrides the other override to be a base blank class.
            'This makes it look correct on output, would need to ensure blank string not supplied to convert this way
            If DisplayUnitOverride IsNot Nothing Then
                Return DisplayUnitOverride
            Else
                Select Case DisplayUnitSystemOverride
                    Case "METRIC"
                        Return DisplayMetric
                    Case "ENGLISH",
                         "NONE"
                        Return DisplayImperial
                    Case Else
                        If GlobalVars.UnitsGlobal = "METRIC" Then
                            Return DisplayMetric
                        Else
                            Return DisplayImperial
                        End If
                End Select
            End If
        End Get
    End Property
    Public ReadOnly Property DisplayUnitString As String Implements IEntry.DisplayUnitString
        Get
            'Output formatted unit 
            Return If(DisplayUnit?.ToString(), "")
        End Get
    End Property
    ''' <summary>
    ''' Requires a DisplayUnit for the active unit system. Unlike DisplayUnitString, there is no
    ''' fallback when it is Nothing.
    ''' </summary>
    Public Overridable Property DisplayValue As T
        Get
            'Converts the value to/from the native units
            Return DisplayUnit.Value
        End Get
        Set(value As T)
            ' Writing goes through the unit object, which converts back to native units.
            DisplayUnit.Value = value
            'Need setting to allow for in place changes to TEXT objects
        End Set
    End Property
    Public Overridable ReadOnly Property DisplayValueFormatted As String Implements IEntry.DisplayValueFormatted
        Get
            Return DisplayUnit.ValueFormated()
        End Get
    End Property
    Public Overridable Function DisplayLength(Optional ShowUnits As Boolean = False, Optional Units_Output As String = Nothing) As Integer Implements IEntry.DisplayLength
        Dim temp As Object
        If ShowUnits = True Then
            temp = DisplayUnit
        Else
            temp = DisplayValue
        End If
        Return temp.ToString.Length
    End Function

    ''' <summary>
    ''' -1 means not set. Justify then derives 0 (left), 1 (center) or 2 (right) from UIType, for
    ''' example 2 for Double.
    ''' </summary>
    Public Property _Justify As Integer = -1
    Public Overloads Property Justify As Integer Implements IEntry.Justify
        'Justification, numerics right, string left
        Get
            If _Justify = -1 Then
                ''-1 is base value, overide default based on type here
                Select Case UIType
                    Case PublicConst.UITypes.String
                        'Left align
                        Return 0
                    Case PublicConst.UITypes.DropDown,
                             PublicConst.UITypes.Integer
                        'Center
                        Return 1
                    Case PublicConst.UITypes.Double,
                             PublicConst.UITypes.DoubleU
                        'Right align
                        Return 2
                    Case Else
                        'Anything else, center
                        Return 1
                End Select
            Else
                'Use override value
                Return _Justify
            End If
        End Get
        Set(value As Integer)
            _Justify = value
        End Set
    End Property

    ''' <summary>
    ''' Colors are kept as SerializableBrush because the class is marked Serializable. A Brush
    ''' passed to a setter must convert to SerializableBrush.
    ''' </summary>
    Private _col0ColorSerialized As New SerializableBrush(Colors.White)
    Private _col1ColorSerialized As New SerializableBrush(Colors.White)
    Private _col3ColorSerialized As New SerializableBrush(Colors.White)

    Public Property Col0Color As Media.Brush Implements IEntry.Col0Color
        Get
            Return CType(_col0ColorSerialized, Media.Brush)
        End Get
        Set(value As Media.Brush)
            ' Throws if the brush cannot be converted to SerializableBrush.
            _col0ColorSerialized = CType(value, SerializableBrush)
        End Set
    End Property
    Public Property Col1Color As Media.Brush Implements IEntry.Col1Color
        Get
            Return CType(_col1ColorSerialized, Media.Brush)
        End Get
        Set(value As Media.Brush)
            _col1ColorSerialized = CType(value, SerializableBrush)
        End Set
    End Property
    Public Property Col3Color As Media.Brush Implements IEntry.Col3Color
        Get
            Return CType(_col3ColorSerialized, Media.Brush)
        End Get
        Set(value As Media.Brush)
            _col3ColorSerialized = CType(value, SerializableBrush)
        End Set
    End Property
#End Region

#Region "Has Value"
    Public Overridable Function HasValue() As Boolean
        ' When T is a value type this is always True, since such a value is never Nothing.
        ' Subclasses override it for a real emptiness check.
        Return (Value IsNot Nothing)
    End Function
#End Region
#Region "Validation"
    Public Property ValidateParent As Boolean = False
#Region "Errors and Warnings"
    ''' <summary>
    ''' Fires when we create a new issue or when all issues are cleared
    ''' Fires inside of Sub:OnError change. ValidateProperty should link to the property value you want to verify on screen.
    ''' </summary>
    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

    Public ReadOnly Property PropertyCustomErrors As List(Of CustomErrorType) = New List(Of CustomErrorType) Implements IEntry.PropertyCustomErrors

    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
        Get
            Try
                Return PropertyCustomErrors.Any()
            Catch ex As Exception
                ' Any failure reading the list reports no errors rather than throwing into the WPF
                ' validation system.
                Return False
            End Try
        End Get
    End Property
    Public ReadOnly Property HasErrorType(severity As Severity) As Boolean Implements IEntry.HasErrorType
        Get
            Return PropertyCustomErrors.Any(Function(issue As CustomErrorType) issue.Severity = severity)
        End Get
    End Property
    ''' <summary>
    ''' Returns all PropertyCustomErrors to Error list 
    ''' Multiple callers but listeners seem to only linked to one at a time though
    ''' </summary>
    ''' <param name="propertyName"> DisplayValue </param>
    ''' <returns></returns>
    Public Function GetErrors(propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
        ' propertyName is ignored, so every bound property of this entry reports the same list.
        ' ErrorsChanged is only ever raised for "DisplayValue".
        Return PropertyCustomErrors
    End Function

    Private Function ParentHeader() As String
        Dim headerText As String = If(ParentUserInput IsNot Nothing AndAlso TypeOf ParentUserInput Is IUserInput, CType(ParentUserInput, IUserInput).Header, "")
        If ValretroFunctions.IsBlank(headerText) Then Return ""
        Return $"{headerText}: "
    End Function

    ''' <summary>
    ''' Any exception is swallowed. A failed add leaves no error, no parent registration and no
    ''' ErrorsChanged event.
    ''' </summary>
    Private Sub AddIssue(errorMessage As String, Optional issueSeverity As Severity = Severity.Error, Optional globalValidation As Boolean = True)
        Try
            ' The stored message is prefixed with the parent header, for example "Beam: Value too
            ' large" when the header is "Beam".
            Dim message As String = ParentHeader() & errorMessage
            'avoid duplicate entries
            If PropertyCustomErrors.Any(Function(issue As CustomErrorType) issue.ValidationMessage = message) = True Then Exit Sub
            Dim newError As New CustomErrorType(message, issueSeverity, False, globalValidation) 'add additional message
            PropertyCustomErrors.Add(newError)
            Dim parent As IValidation = TryCast(ParentUserInput, IValidation)
            ' The parent's MeasurementsList gets this entry at most once, as long as it has any
            ' issue. ClearErrors removes it again.
            If Not parent Is Nothing AndAlso Not parent.MeasurementsList.Contains(Me) Then parent.MeasurementsList.Add(Me)
            OnErrorsChanged()

        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddError(errorMessage As String)
        AddIssue(errorMessage, Severity.Error, True)
    End Sub
    Public Sub AddWarning(errorMessage As String)
        AddIssue(errorMessage, Severity.Warning, True)
    End Sub
    Public Sub AddInfo(errorMessage As String)
        ' Info is stored with Warning severity. Only the globalValidation flag being False tells
        ' it apart from AddWarning.
        AddIssue(errorMessage, Severity.Warning, False)
    End Sub

    Public Sub ClearErrors() Implements IEntry.ClearErrors
        ' Nothing happens when the list is already empty: no event is raised and the parent list
        ' is untouched.
        If PropertyCustomErrors.Any Then
            PropertyCustomErrors.Clear()
            Dim parent As IValidation = TryCast(ParentUserInput, IValidation)
            If parent IsNot Nothing Then
                parent.MeasurementsList.Remove(Me)
            End If
            OnErrorsChanged()
        End If
    End Sub
    ''' <summary>
    '''Fires when we clear invalid condition for a property
    '''Fires inside of Sub:OnError change. ValidateProperty should link to the property value you want to verify on screen.
    ''' </summary>
    Public Sub OnErrorsChanged()
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs("DisplayValue"))
    End Sub
#End Region
#End Region

#Region "Bindings"
    Private Property HasPropertyChanged As Boolean = False
    ''' <summary>
    ''' Raises the property changed function for all PropertyChanged properties in Bindings
    ''' </summary>
    Public Overridable Sub RaisePropertyChanged() Implements IEntry.RaisePropertyChanged
        ' Tells the Value setter that a nested raise already ran, so it does not raise again.
        HasPropertyChanged = True 'add variable so repetative calls to nested raisechanges do not repeat
        Dim oMaster As IRaisePropertyChanged = TryCast(ParentUserInput, IRaisePropertyChanged)
        If oMaster Is Nothing Then Exit Sub
        IEntryHelper.TryRaise(oMaster, SourceBase)
        IEntryHelper.TryRaise(oMaster, BindDescription)
        IEntryHelper.TryRaise(oMaster, BindHeaderText)
        IEntryHelper.TryRaise(oMaster, BindEnable)
        ' Skipped when BindVisibility is "0", because that means no delegate and there is no
        ' property path to raise.
        If Not BindVisibility = "0" Then IEntryHelper.TryRaise(oMaster, BindVisibility)
        IEntryHelper.TryRaise(oMaster, BindToolTip)
        IEntryHelper.TryRaise(oMaster, BindItemSource)
        ' The save button is refreshed after every raise, even when no binding paths are set.
        oMaster.RaiseSaveButton()
    End Sub
#End Region

#Region "Units"

    Public Property IsUnit As Boolean = False Implements IEntry.IsUnit 'Indicates that the entry is associated with a unit measurement and allows a change in units 
    Public Property UnitName As String

    Public Overridable Property UnitType As ClsUnit Implements IEntry.UnitType
    Public Overridable ReadOnly Property CurrentUnit As String Implements IEntry.CurrentUnit
        Get

            'Prefer to use underlying ucUnit control as native as possible
            Return If(DisplayUnit?.Symbol, "")
        End Get
    End Property
#End Region
#Region "Help"
    Public Property Help As ClsOutput_Collection = Nothing Implements IEntry.Help
    Public Property HelpSubItems As ClsOutput_Collection = Nothing Implements IEntry.HelpSubItems

#End Region

#Region "UI - Format"
    Public Property TextAlignment As TextAlignment
        Get
            ' TextAlignment.Left is enum value 0, the same as the unset field. An explicit Left
            ' therefore counts as unset here and is replaced by the UIType default, for example
            ' Right for Double.
            If _TextAlignment <> Nothing Then
                Return _TextAlignment
            Else
                Select Case UIType
                    Case PublicConst.UITypes.Double,
                     PublicConst.UITypes.DoubleU,
                     PublicConst.UITypes.Single,
                     PublicConst.UITypes.SingleU,
                     PublicConst.UITypes.StringD,
                     PublicConst.UITypes.StringDU
                        'Numbers Right
                        Return TextAlignment.Right
                    Case PublicConst.UITypes.Integer,
                         PublicConst.UITypes.IntegerU,
                         PublicConst.UITypes.StringI,
                         PublicConst.UITypes.StringIU
                        Return TextAlignment.Right
                    Case PublicConst.UITypes.String
                        'Strings Left
                        Return TextAlignment.Left
                    Case PublicConst.UITypes.StringCenter
                        Return TextAlignment.Center
                    Case Else
                        'Center default
                        Return TextAlignment.Center
                End Select
            End If
        End Get
        Set(value As TextAlignment)
            _TextAlignment = value
        End Set
    End Property
    Private _TextAlignment As TextAlignment

#Region "Styles"
    'Keep in here as some are required by WPF
    Private ReadOnly Property TextBlockAlignmentSetter As Setter
        Get
            Dim returnSetter As New Setter
            returnSetter.Property = TextBlock.TextAlignmentProperty
            returnSetter.Value = Me.TextAlignment
            Return returnSetter
        End Get
    End Property
    Private ReadOnly Property TextBoxAlignmentSetter As Setter
        Get
            Dim returnSetter As New Setter
            returnSetter.Property = TextBox.TextAlignmentProperty
            returnSetter.Value = Me.TextAlignment
            Return returnSetter
        End Get
    End Property


    Public ReadOnly Property TextBlockStyle As Style Implements IEntry.TextBlockStyle
        Get
            Dim returnstyle As Style = WPF2.GetStyles(GetType(TextBlock), "UITextBlock", Me)
            returnstyle.Setters.Add(TextBlockAlignmentSetter)
            Return returnstyle
        End Get
    End Property
    ''' <summary>
    ''' Setters are added in this order: key filter, lost-focus cleanup, select-all on focus, then
    ''' alignment.
    ''' </summary>
    Public ReadOnly Property TextBoxStyle As Style Implements IEntry.TextBoxStyle
        Get
            Dim returnstyle As Style = WPF2.GetStyles(GetType(TextBox), "UITextBox", Me)
            returnstyle.Setters.Add(PreviewKeyDownEventSetter)
            returnstyle.Setters.Add(LostFocusEventSetter)
            returnstyle.Setters.Add(SelectAllOnFocusEventSetter)
            returnstyle.Setters.Add(TextBoxAlignmentSetter)
            Return returnstyle
        End Get
    End Property
    'Might still move these, probably not quite as important as I thought though
    Private ReadOnly Property PreviewKeyDownEventSetter As EventSetter
        Get
            'PreviewKeyDownEventSetter
            Dim PreviewKeyDownEventHandlerLocal As KeyEventHandler
            ' Single shares the Double filters. The text-backed StringD and StringI types get
            ' numeric key filters too, while the U variants get the NoSign filters.
            Select Case UIType
                Case PublicConst.UITypes.Double,
                     PublicConst.UITypes.Single,
                     PublicConst.UITypes.StringD
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.DoubleSign
                Case PublicConst.UITypes.DoubleU,
                     PublicConst.UITypes.SingleU,
                     PublicConst.UITypes.StringDU
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.DoubleNoSign
                Case PublicConst.UITypes.Scientific
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.ScientificSign
                Case PublicConst.UITypes.ScientificU
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.ScientificNoSign
                Case PublicConst.UITypes.Integer,
                     PublicConst.UITypes.StringI
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.IntegerSign
                Case PublicConst.UITypes.IntegerU,
                     PublicConst.UITypes.StringIU
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.IntegerNoSign
                Case Else
                    PreviewKeyDownEventHandlerLocal = AddressOf TextBoxValidator.Strings
            End Select

            Dim returnSetter As New EventSetter
            returnSetter.Event = UIElement.PreviewKeyDownEvent
            returnSetter.Handler = PreviewKeyDownEventHandlerLocal
            Return returnSetter
        End Get
    End Property
    Private ReadOnly Property LostFocusEventSetter As EventSetter
        Get
            Dim LostFocusEventHandlerLocal As RoutedEventHandler
            ' Only decimal and scientific types get the numeric cleanup on LostFocus. Integer
            ' types do not.
            Select Case UIType
                Case PublicConst.UITypes.Double,
                     PublicConst.UITypes.DoubleU,
                     PublicConst.UITypes.Scientific,
                     PublicConst.UITypes.ScientificU,
                     PublicConst.UITypes.Single,
                     PublicConst.UITypes.SingleU,
                     PublicConst.UITypes.StringD,
                     PublicConst.UITypes.StringDU
                    LostFocusEventHandlerLocal = AddressOf TextBoxValidator.EditedTextBoxNumbersLostFocusCleanup
                Case Else
                    LostFocusEventHandlerLocal = AddressOf TextBoxValidator.UIElementDoNothing
            End Select
            Dim returnSetter As New EventSetter
            returnSetter.Event = UIElement.LostFocusEvent
            returnSetter.Handler = LostFocusEventHandlerLocal
            Return returnSetter
        End Get
    End Property
    Private ReadOnly Property SelectAllOnFocusEventSetter As EventSetter
        Get
            Dim GotFocusEventHandlerLocal As RoutedEventHandler
            Select Case UIType
                Case PublicConst.UITypes.Double,
                     PublicConst.UITypes.DoubleU,
                     PublicConst.UITypes.Scientific,
                     PublicConst.UITypes.ScientificU,
                     PublicConst.UITypes.Integer,
                     PublicConst.UITypes.IntegerU,
                     PublicConst.UITypes.String,
                     PublicConst.UITypes.StringD,
                     PublicConst.UITypes.StringDU,
                     PublicConst.UITypes.StringI,
                     PublicConst.UITypes.StringIU
                    GotFocusEventHandlerLocal = AddressOf TextBoxValidator.SelectAllOnFocus
                Case Else
                    GotFocusEventHandlerLocal = AddressOf TextBoxValidator.UIElementDoNothing
            End Select

            Dim returnSetter As New EventSetter
            returnSetter.Event = UIElement.GotFocusEvent
            returnSetter.Handler = GotFocusEventHandlerLocal
            Return returnSetter
        End Get
    End Property

#End Region


#End Region


#Region "Binding"
    'Getting the binding is getting so complicated
    ' A mess of reusing some of the below unique parts for all items, pointing to things like the above style bound to everything, and sometimes not
    'Probably will exclude them from input and alternative style ones also.
    'Future refactor, dedicated quick entry ONLY control for everything that is not dependant on a user.inputs class
    'This would fix a lot of the remaining problems with complex things having to use these to grab settings, pull values, etc.
    'When it is not a user.inputs with the required interface to define these functions, this all fails
    'So we need to treat this object like the WPFControl records that they are now, and bind just to them.
    'Then we decouple the whole event/validation side from the WPF/Input side of things like styles and converters

    Public Property SourceBase As String Implements IEntry.SourceBase 'Carries property name at container class level
    Public Overridable ReadOnly Property Source As String Implements IEntry.Source
    ''' <summary>
    ''' Carries property parent class at time of "BIND" for converter
    ''' </summary>
    ''' <returns></returns>
    Public Property ParentUserInput As Object Implements IEntry.ParentUserInput
    Public Property BindItemSource As String Implements IEntry.BindItemSource
    Public Property PassingMethod As String Implements IEntry.PassingMethod

    ''' <summary>
    ''' Default of string
    ''' Global setting
    ''' Should be determined via intended result field and populated
    ''' Inputs either populate or use base populated values from this class
    ''' </summary>
    ''' <returns></returns>
    Public Property UIType As PublicConst.UITypes Implements IEntry.UIType
    ''' <summary>
    ''' Include + sign, force positive vs actual sign of value.
    ''' </summary>
    ''' <returns></returns>
    Public Property Sign As PublicConst.Sign
    'THis needs to change at output, so easier
    'to implement this as part of the class.
    'Define Converters/stylesthat space.

    'On input, things are updated actively on LostFocus
    'On Output, the format and unit type is different based on what is selected by the user at that time
    'Converters need to trigger a formal value object change within user.inputs class, and then deal with the update
    'itself from then on out.

    ''' <summary>
    ''' Get non formatted (raw binding)
    ''' </summary>
    ''' <returns></returns>
    Protected Function GetStandardBinding() As Binding
        ' PropertyChanged pushes every keystroke to the source, so validation runs while typing,
        ' not on leaving the box.
        Dim returnBinding As New Binding(Source) With {
            .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged,
            .NotifyOnValidationError = True,
            .ValidatesOnExceptions = True,
            .ValidatesOnDataErrors = True
        }
        ' Read-only entries bind one-way so the control never writes back.
        If [ReadOnly] = True Then returnBinding.Mode = BindingMode.OneWay
        Return returnBinding
    End Function
    ''' <summary>
    ''' Gets binding format specific for numbers
    ''' 
    ''' </summary>
    ''' <returns></returns>
    Protected Overridable Function GetNumberBinding() As Binding
        Dim returnBinding As Binding = GetStandardBinding()
        returnBinding.StringFormat = "{0:format}" 'replaced at final stage by number formatter
        returnBinding.Converter = New ParameterWPFConverter
        Return returnBinding
    End Function


    ''' <summary>
    ''' Only the numeric UITypes get the number format and converter. StringD, StringI and the other
    ''' text types bind as raw strings.
    ''' </summary>
    Public ReadOnly Property Binding() As Binding Implements IEntry.Binding
        Get
            Select Case UIType
                Case PublicConst.UITypes.Double,
                     PublicConst.UITypes.DoubleU,
                     PublicConst.UITypes.Scientific,
                     PublicConst.UITypes.ScientificU,
                     PublicConst.UITypes.Single,
                     PublicConst.UITypes.SingleU,
                     PublicConst.UITypes.Integer,
                     PublicConst.UITypes.IntegerU
                    Return GetNumberBinding()
                Case Else
                    Return GetStandardBinding()
            End Select
        End Get
    End Property


#End Region

#Region "IsReadOnly"
    Protected Overridable ReadOnly Property [ReadOnly] As Boolean = False
#End Region

#Region "Enabled"

    Private ReadOnly Property BindEnable As String
        Get
            If SetEnable Is Nothing Then Return ""
            ' Binding path relative to the parent input. SourceBase "Length" gives
            ' "Length.InternalEnable".
            Return $"{SourceBase}.{"InternalEnable"}"
        End Get
    End Property
    Public Property SetEnable As DelegateFunctionBoolean

    Public ReadOnly Property InternalEnable As Boolean
        Get
            'object always enabled, use forced version to decide
            Return If(SetEnable Is Nothing, True, SetEnable(ParentUserInput)).Value
        End Get
    End Property

    Public ReadOnly Property EnabledSetter As Setter Implements IEntry.EnabledSetter
        Get
            ' The order is: read-only entries are always disabled, a SetEnable delegate gives a
            ' one-way binding to InternalEnable, and anything else is enabled.
            If [ReadOnly] = True Then
                Dim returnSetter As New Setter
                returnSetter.Property = UIElement.IsEnabledProperty
                returnSetter.Value = False
                Return returnSetter
            ElseIf IsNotBlank(BindEnable) Then
                Dim returnbind As New Binding(BindEnable) With {
                    .UpdateSourceTrigger = UpdateSourceTrigger.Explicit,
                    .NotifyOnValidationError = False,
                    .ValidatesOnExceptions = False,
                    .ValidatesOnDataErrors = False,
                    .Mode = BindingMode.OneWay
                }
                Dim returnSetter As New Setter
                returnSetter.Property = UIElement.IsEnabledProperty
                returnSetter.Value = returnbind
                Return returnSetter
            Else
                Dim returnSetter As New Setter
                returnSetter.Property = UIElement.IsEnabledProperty
                returnSetter.Value = True
                Return returnSetter
            End If
        End Get
    End Property
#End Region

#Region "Visibility"
    Private ReadOnly Property BindVisibility As String
        Get
            ' Visibility.Visible is enum value 0. Without a SetVisibility delegate this string is
            ' therefore "0", and RaisePropertyChanged skips raising it. With a delegate it is a
            ' binding path such as "Length.InternalVisibility" when SourceBase is "Length".
            Return If(SetVisibility Is Nothing, Visibility.Visible, $"{SourceBase}.{"InternalVisibility"}")
        End Get
    End Property
    Public Property SetVisibility As DelegateFunctionBoolean 'Optional inverse false as a visibility collapsed state setter.
    Public ReadOnly Property InternalVisibility As Visibility
        Get
            'object always visible, use forced version to decide
            Return If(SetVisibility Is Nothing, True, SetVisibility(ParentUserInput)).ToVisibility
        End Get
    End Property
    ''' <summary>
    ''' Sets visibility to collapsed and removes from table if hideimmediate = true
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property RowVisibilitySetter As Setter Implements IEntry.RowVisibilitySetter
        Get
            Select Case BindVisibility
                'It is expected that visibility value is invisible, hideimmediate, hideontable, otherwise visible
                'Hideontable will be deleted in input process
                Case "1", "2" 'hideImmediate, hideontable
                    Dim returnSetter As New Setter
                    returnSetter.Property = RowDefinition.HeightProperty
                    returnSetter.Value = New GridLength(0)
                    Return returnSetter
                ' "0" from BindVisibility means no SetVisibility delegate. The row keeps automatic
                ' height and the element stays visible. Any other path is bound through
                ' RowVisibilityConverter below.
                Case "0", "", Nothing 'notfound, display
                    Dim returnSetter As New Setter
                    returnSetter.Property = RowDefinition.HeightProperty
                    returnSetter.Value = GridLength.Auto
                    Return returnSetter
                Case Else
                    Dim returnbind As New Binding(BindVisibility) With {
                         .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged,
                         .NotifyOnValidationError = True,
                         .ValidatesOnExceptions = True,
                         .ValidatesOnDataErrors = True,
                         .Converter = New RowVisibilityConverter
                     }
                    Dim returnSetter As New Setter
                    returnSetter.Property = RowDefinition.HeightProperty
                    returnSetter.Value = returnbind
                    Return returnSetter
            End Select
        End Get
    End Property
    Public ReadOnly Property VisibilitySetter As Setter Implements IEntry.VisibilitySetter
        Get
            Select Case BindVisibility
                'It is expected that visibility value is invisible, hideimmediate, hideontable, otherwise visible
                'Hideontable will be deleted in input process
                Case "1", "2" 'hideImmediate, hideontable
                    Dim returnSetter As New Setter
                    returnSetter.Property = UIElement.VisibilityProperty
                    returnSetter.Value = Visibility.Hidden
                    Return returnSetter
                Case "0", "", Nothing 'notfound, display
                    Dim returnSetter As New Setter
                    returnSetter.Property = UIElement.VisibilityProperty
                    returnSetter.Value = Visibility.Visible
                    Return returnSetter
                Case Else
                    Dim returnbind As New Binding(BindVisibility) With {
                     .UpdateSourceTrigger = UpdateSourceTrigger.Explicit,
                     .NotifyOnValidationError = False,
                     .ValidatesOnExceptions = False,
                     .ValidatesOnDataErrors = False
                 }
                    Dim returnSetter As New Setter
                    returnSetter.Property = UIElement.VisibilityProperty
                    returnSetter.Value = returnbind
                    Return returnSetter
            End Select
        End Get
    End Property

    Public Function IsVisible() As Boolean Implements IEntry.IsVisible
        Return InternalVisibility = Visibility.Visible
    End Function

#End Region

#Region "Header Text info"
    ''' <summary>
    ''' SetHeader wins whenever it returns non-Nothing, even an empty string. Otherwise a non-blank
    ''' _Header is used, and failing that Parameter.
    ''' </summary>
    Public Overridable Property Header As String Implements IEntry.Header
        Get
            'Function is more likely to be set than static text, allow this as first preference
            Dim returnvalue As String = SetHeader?.Invoke(ParentUserInput)
            If returnvalue Is Nothing Then
                returnvalue = If(ValretroFunctions.IsBlank(_Header), Parameter, _Header)
            End If
            Return returnvalue
        End Get
        Set(value As String)
            _Header = value
        End Set
    End Property
    Public _Header As String = ""
    Protected Overridable ReadOnly Property HeaderMultiLine As String
        Get
            'Adds unit information
            Dim str_unit As String
            ' Header "Length" with symbol "ft" gives "Length", a line break, then "(ft)". With no
            ' unit or a blank symbol the header is returned alone.
            str_unit = If(DisplayUnit IsNot Nothing AndAlso IsNotBlank(DisplayUnit.Symbol), $"{Environment.NewLine}({DisplayUnit.Symbol})", "")
            Return $"{Header}{str_unit}"
        End Get
    End Property
    'For WPF Controls instead of just a string
    Protected Overridable ReadOnly Property HeaderTableColumn As List(Of String) Implements IEntry.HeaderTableColumn
        Get
            ' Splits on whitespace and keeps the first word apart. "Wall Thickness Max" gives
            ' "Wall" and "Thickness Max", and a one-word header gives that word and "".
            Dim parts As String() = Header.Split() ' Split on whitespace
            Dim part1 As String = parts.FirstOrDefault()
            Dim part2 As String = String.Join(" ", parts.Skip(1))
            Return {part1, part2}.ToList
        End Get
    End Property

    Public Function HeaderString() As TextBlock Implements IEntry.HeaderString
        Dim Inlines As New List(Of Inline)
        WPF2.Parse(HeaderMultiLine, Inlines, "sub", 12)
        Dim returnblock As New TextBlock With {
            .HorizontalAlignment = HorizontalAlignment.Center,
            .TextAlignment = TextAlignment.Center
        }
        returnblock.Inlines.AddRange(Inlines)
        Return returnblock
    End Function

    Public ReadOnly Property BindHeaderText As String Implements IEntry.BindHeaderText
        Get
            If SetHeader Is Nothing Then Return ""
            Return $"{SourceBase}.{"Header"}"
        End Get
    End Property
    Public Property SetHeader As DelegateFunctionString
    'Unique control for background,
    Private _headerColorSerialized As New SerializableBrush(Colors.LightGray)

    Public Property HeaderColor As Media.Brush Implements IEntry.HeaderColor
        Get
            Return CType(_headerColorSerialized, Media.Brush)
        End Get
        Set(value As Media.Brush)
            _headerColorSerialized = CType(value, SerializableBrush)
        End Set
    End Property

    Public ReadOnly Property HeaderColorSetter As Setter Implements IEntry.HeaderColorSetter
        Get
            Dim returnSetter As New Setter
            returnSetter.Property = Control.BackgroundProperty
            returnSetter.Value = Me.HeaderColor
            Return returnSetter
        End Get
    End Property

    Public Property Parameter As String Implements IEntry.Parameter
        Get
            ' SetParameter wins unless it returns Nothing. The same rule applies to Description
            ' and ToolTip.
            Return If(SetParameter?.Invoke(ParentUserInput), _Parameter)
        End Get
        Set(value As String)
            _Parameter = value
        End Set
    End Property
    Private Property _Parameter As String
    Public Function Subscript(Optional ByVal text As String = "") As String
        If ValretroFunctions.IsBlank(text) Then Return [Html].Subscript(Parameter) Else Return [Html].Subscript(Parameter, text)
    End Function
    Public Function Superscript(Optional ByVal text As String = "") As String
        If ValretroFunctions.IsBlank(text) Then Return [Html].Superscript(Parameter) Else Return [Html].Superscript(Parameter, text)
    End Function
    Public Function ToPower(ByVal Power As Double) As String
        Return [Html].Superscript(Parameter, Power.ToString)
    End Function
    Function Squared() As String
        Return [Html].Superscript(Parameter, "2")
    End Function
    Function Cubed() As String
        Return [Html].Superscript(Parameter, "3")
    End Function
    Function SquareRoot() As String
        ' Square root is written as a superscript exponent of 0.5.
        Return [Html].Superscript(Parameter, "0.5")
    End Function
    ''' <summary>
    ''' Tests the Parameter text, not the value.
    ''' </summary>
    Public Overridable Function IsBlank() As Boolean
        Return ValretroFunctions.IsBlank(Parameter)
    End Function
    Private Function IEntry_IsBlank() As Boolean Implements IEntry.IsBlank
        Return ValretroFunctions.IsBlank(Parameter)
    End Function
    Public Property SetParameter As DelegateFunctionString

#End Region

#Region "Descriptive Text info"
    Public Property Description As String Implements IEntry.Description
        Get
            Return If(SetDescription?.Invoke(ParentUserInput), _Description)
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Public _Description As String

    Public ReadOnly Property DescriptionLong(HideHeaderText As Boolean) As String Implements IEntry.DescriptionLong
        Get
            ' Header "L" with Description "Span length" gives "L = Span length".
            Return If(HideHeaderText, Description, $"{Header} = {Description}")
        End Get
    End Property

    Public ReadOnly Property BindDescription As String Implements IEntry.BindDescription
        Get
            If SetDescription Is Nothing Then Return ""
            Return $"{SourceBase}.{"Description"}"
        End Get
    End Property
    Public Property SetDescription As DelegateFunctionString

#End Region
#Region "Tool Tips"
    Public Property ToolTip As String Implements IEntry.ToolTip
        Get
            Return If(SetToolTip?.Invoke(ParentUserInput), _ToolTip)
        End Get
        Set(value As String)
            _ToolTip = value
        End Set
    End Property
    Public _ToolTip As String
    Public ReadOnly Property BindToolTip As String Implements IEntry.BindToolTip
        Get
            If SetToolTip Is Nothing Then Return ""
            Return $"{SourceBase}.{"ToolTip"}"
        End Get
    End Property
    Public Property SetToolTip As DelegateFunctionString
    Public ReadOnly Property ToolTipSetter As Setter Implements IEntry.ToolTipSetter
        Get
            Dim returnSetter As New Setter
            returnSetter.Property = FrameworkElement.ToolTipProperty
            ' With a SetToolTip delegate the tooltip is bound and updates when it is raised.
            ' Otherwise the current text is fixed into the setter.
            returnSetter.Value = If(ValretroFunctions.IsBlank(BindToolTip), ToolTip, New Binding(BindToolTip))
            Return returnSetter
        End Get
    End Property
    Public ReadOnly Property ToolTipHeaderSetter As Setter Implements IEntry.ToolTipHeaderSetter
        Get
            Dim returnSetter As New Setter
            returnSetter.Property = FrameworkElement.ToolTipProperty
            ' Always the text evaluated now, never bound.
            returnSetter.Value = ToolTip
            Return returnSetter
        End Get
    End Property
#End Region

#Region "Echo - Input list"
    Private _ExcludeInputEcho As Boolean = False
    Public Property ExcludedInputEcho As Boolean Implements IEntry.ExcludedInputEcho
        Get
            Return _ExcludeInputEcho
        End Get
        Set(value As Boolean)
            _ExcludeInputEcho = value
        End Set
    End Property
#End Region


#Region "Pre-Post Outputs"

    Public Property OutputPre As ClsOutput_Collection = New ClsOutput_Collection 'Output before 
    Public Property EntriesPre As Entries = New Entries Implements IEntry.EntriesPre 'Entries to display before entry
    Public Property TwoColumns As Boolean = False 'entry placed above the secondary entries in a 2 column format

    Public Property OutputMainShow As Boolean = True
    Public Property OutputPost As ClsOutput_Collection = New ClsOutput_Collection 'Output after


#End Region

#Region "Output"
    Protected Overridable Function OutputShort(Units_Override As String) As ClsOutput_Collection
        Return New ClsOutput_Collection
    End Function
    ''' <summary>
    ''' Intended ouptput call, would use Units_Override if longer term calcualtions needed a specific unit set that was forced by the user.inputs
    ''' </summary>
    ''' <param name="Units_Override"></param>
    ''' <param name="AddBlankLine"></param>
    ''' <returns></returns>
    Public Function Output(
                     Optional Units_Override As String = Nothing,
                     Optional AddBlankLine As Boolean = True
                     ) As ClsOutput_Collection Implements IEntry.Output, IOutput.Output


        ' With OutputMainShow False only the pre and post outputs appear.
        If OutputMainShow = True Then
            ' When EntriesPre has items, they replace OutputShort, and Units_Override has no
            ' effect on this branch.
            If EntriesPre.HasItems Then
                Dim temp As New ClsOutput_Collection
                temp.Add(OutputPre)
                If TwoColumns Then
                    temp.AddEntries2Col(Me)
                Else
                    'Display expanded row under current variable
                    temp.Add(EntriesPre, Me)
                End If
                temp.Add(OutputPost)
                Return temp.With
            Else
                'Generic output method, originally written for cost analysis
                Dim temp As New ClsOutput_Collection
                temp.Add(OutputPre)
                ' Units_Override reaches only this branch. The base OutputShort returns an empty
                ' collection.
                temp.Add(OutputShort(Units_Override))
                temp.Add(OutputPost)
                Return temp
            End If
        Else
            Dim temp As New ClsOutput_Collection
            temp.Add(OutputPre)
            temp.Add(OutputPost)
            Return temp
        End If
    End Function

    Public Overridable ReadOnly Property DynamicTextColor(Optional OverrideValue As Object = Nothing) As Color Implements IEntry.DynamicTextColor
        Get
            Return PublicConst.ColorNorm
        End Get
    End Property

    Public Overridable ReadOnly Property ReportValue As Object Implements IEntry.ReportValue
        Get
            'Default for string types
            Return DisplayValue
        End Get
    End Property

    ''' <summary>
    ''' Requires DisplayUnit. Unlike DisplayUnitString, it does not fall back to "".
    ''' </summary>
    Public Overridable ReadOnly Property ReportUnit As String Implements IEntry.ReportUnit
        Get
            'Default for string types
            Return DisplayUnit.ToString
        End Get
    End Property

    Public Overridable Function CopyTo(_source As Object, <CallerMemberName> Optional memberName As String = Nothing) As Entry(Of T)
        ' Uses the runtime subclass, so every concrete entry type needs a public parameterless
        ' constructor.
        Dim temp As Entry(Of T) = CType(Activator.CreateInstance(Me.GetType), Entry(Of T))
        temp.With.UpdateAll(Me)

        temp.ParentUserInput = _source
        ' CallerMemberName fills this with the calling member. Calling CopyTo(Me) inside a
        ' property named "Length" gives SourceBase "Length", which becomes the root of every
        ' binding path built from it.
        temp.SourceBase = memberName
        'Change validation option when copying Entry between ValretroLib and VR projects
        temp.ValidateParent = ValidateParent AndAlso TypeOf _source Is IUserInput
        Return temp.With
    End Function
    Public Overridable Function MoveTo(_source As Object, <CallerMemberName> Optional memberName As String = Nothing) As Entry(Of T)
        ' Rebinds this same instance instead of copying. Any earlier parent that held this entry
        ' now shares it with the new one.
        ParentUserInput = _source
        ValidateParent = ValidateParent AndAlso TypeOf ParentUserInput Is IUserInput
        SourceBase = memberName
        Return Me
    End Function

#Region "Update Updating Copying of Entries"

    Public Function UpdateParameter(newParameter As String) As Entry(Of T)
        Me.Parameter = newParameter
        Return Me
    End Function

    Public Function UpdateParameter(sourceEntry As Entry(Of T)) As Entry(Of T)
        Me.Parameter = sourceEntry.Parameter
        Return Me
    End Function

    Public Function UpdateDescription(newDescription As String) As Entry(Of T)
        Description = newDescription
        Return Me
    End Function

    Public Function UpdateDescription(sourceEntry As Entry(Of T)) As Entry(Of T)
        Description = sourceEntry.Description
        Return Me
    End Function


    Public Function UpdateParameterAndDescription(newParameter As String, newDescription As String) As Entry(Of T)
        Me.Parameter = newParameter
        Description = newDescription
        Return Me
    End Function

    Public Function UpdateParameterAndDescription(sourceEntry As Entry(Of T)) As Entry(Of T)
        Me.Parameter = sourceEntry.Parameter
        Description = sourceEntry.Description
        Return Me
    End Function

    ''' <summary>
    ''' Attempts to copy the matching CommonUnitBase entry
    ''' Note: sourceEntry version is complicated here as they could have slightly different backing options for the 
    ''' classes, even thought they have the same T. 
    ''' Function returns nothing for dynamic properties and will not update those without interface.
    ''' </summary>
    ''' <param name="sourceUnit"></param>
    ''' <returns></returns>
    Private Function GetCommonUnit(sourceUnit As CommonUnitBase(Of T)) As CommonUnitBase(Of T)
        If sourceUnit Is Nothing Then Return Nothing
        ' The fallback argument AllowableTypes.First is evaluated before the search runs.
        ' AllowableTypes must therefore hold at least one unit whenever sourceUnit is set, even if
        ' a match exists. When no unit matches both Symbol and FormatNumberWPF, the first
        ' allowable unit is used instead.
        Return AllowableTypes.FirstOrDefault(Function(x As CommonUnitBase(Of T)) x.Symbol = sourceUnit.Symbol AndAlso x.FormatNumberWPF = sourceUnit.FormatNumberWPF AndAlso x.FormatNumberWPF = sourceUnit.FormatNumberWPF, AllowableTypes.First)
    End Function

    Public Sub UpdateAll(sourceEntry As IEntry) Implements IEntry.UpdateAll
        ' Throws if sourceEntry is not an Entry(Of T) with the same T.
        With CType(sourceEntry, Entry(Of T))
            Parameter = .Parameter
            ' Header, Parameter, Description and ToolTip copy the currently evaluated text, not
            ' the Set* delegates. Labels that were computed on the source become fixed text on the
            ' target. BaseOverride, BaseOverrideGet and BaseOverrideSet are not copied either.
            Header = .Header
            Description = .Description
            ' On a fresh copy ParentUserInput is still Nothing here. The value is stored only in
            ' NativeValue, and no parent property, BaseOverrideSet or validation is touched. The
            ' value copied is the source's effective Value, including any BaseOverride lookup.
            Value = .Value
            ToolTip = .ToolTip
            UIType = .UIType
            DisplayImperial = GetCommonUnit(.DisplayImperial)
            DisplayMetric = GetCommonUnit(.DisplayMetric)
            DisplayUnitOverride = GetCommonUnit(.DisplayUnitOverride)
            DisplayUnitSystemOverride = .DisplayUnitSystemOverride
            ParentUserInput = .ParentUserInput
            ExcludedInputEcho = .ExcludedInputEcho

            TwoColumns = .TwoColumns
            OutputMainShow = .OutputMainShow
            OutputPre = .OutputPre.Clone
            OutputPost = .OutputPost.Clone
            ' Snapshots are appended to the existing EntriesPre, not replacing it. Calling
            ' UpdateAll twice on the same target adds them twice.
            For Each _entry As IEntry In .EntriesPre
                EntriesPre.Add(_entry.SnapShot)
            Next
        End With
    End Sub


#End Region
    ''' <summary>
    ''' Sets the binding path returned by Source. The parameterless constructor leaves it unset.
    ''' </summary>
    Public Sub New(sourceProperty As String)
        _Source = sourceProperty
    End Sub

    Public Function Clone() As Object
        ValretroLogAppend($"Migrate Clone - Entry.Clone - {Me.GetType.Name} - {SourceBase} - {Parameter} - {Description} - {Value}", False)
        ' Breaks into the debugger only for the master user, and only when one is attached.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break() ' Only want clones in working documents in deved tool. On frequent or levels.

        Return DeepCloneObject(Me)

    End Function


#End Region
#Region "Delegates"
    ''' <summary>
    ''' Nullable so a delegate can return no answer. InternalEnable still needs a value.
    ''' </summary>
    Public Delegate Function DelegateFunctionBoolean(source As Object) As Boolean?
    Public Delegate Function DelegateFunctionString(source As Object) As String
#End Region

End Class
