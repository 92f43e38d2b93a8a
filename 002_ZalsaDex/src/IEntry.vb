' Defines the contract for one entry shown in the WPF interface. An entry covers its value, unit
' and report value, and the binding, styles, setters and brushes that render it. It also carries
' its header, description, tooltip and help text, and its visibility and blank checks. Errors are
' kept per entry, and each entry can produce report output. The two Imports let Style, Setter,
' Brush, Color and Controls.TextBlock be named without full namespaces.
Imports System.Windows
Imports System.Windows.Media

Public Interface IEntry
    ReadOnly Property PropertyCustomErrors As List(Of CustomErrorType)
    Sub ClearErrors()
    ReadOnly Property Source As String
    Property SourceBase As String
    Property ParentUserInput As Object
    Property BindItemSource As String
    Property PassingMethod As String
    Property UIType As PublicConst.UITypes
    ReadOnly Property Binding As System.Windows.Data.Binding
    Property IsUnit As Boolean
    Property UnitType As ClsUnit
    Property ValuePrefix As String
    ReadOnly Property ReportUnit As String
    ReadOnly Property ReportValue As Object
    ReadOnly Property DisplayUnitString As String
    ReadOnly Property DisplayValueFormatted As String
    Property EntriesPre As Entries
    Property Justify As Integer
    Function DisplayLength(Optional ShowUnits As Boolean = False, Optional Units_Output As String = Nothing) As Integer
    Property ValueObject As Object
    Property UnitSystemNative As String
    ReadOnly Property CurrentUnit As String
    Function GetPropertyValue(source As IUserInput) As Object
    Property Help As ClsOutput_Collection
    Property HelpSubItems As ClsOutput_Collection
    ReadOnly Property TextBlockStyle As Style
    ReadOnly Property TextBoxStyle As Style
    ReadOnly Property EnabledSetter As Setter
    Property Col0Color As Brush
    Property Col1Color As Brush
    Property Col3Color As Brush
    ''' <summary>
    ''' This is a parameterized read-only property with an optional argument, so callers can read it
    ''' with or without an override value.
    ''' </summary>
    ReadOnly Property DynamicTextColor(Optional OverrideValue As Object = Nothing) As Color
    Function IsVisible() As Boolean
    ReadOnly Property VisibilitySetter As Setter
    ReadOnly Property RowVisibilitySetter As Setter
    Function IsBlank() As Boolean
    Property Header As String
    Property Parameter As String
    ReadOnly Property HeaderTableColumn As List(Of String)
    ReadOnly Property BindHeaderText As String
    Property HeaderColor As Brush
    ReadOnly Property HeaderColorSetter As Setter
    Function HeaderString() As Controls.TextBlock
    Property Description As String
    ReadOnly Property DescriptionLong(HideHeaderText As Boolean) As String
    ReadOnly Property BindDescription As String
    Property ToolTip As String
    ReadOnly Property BindToolTip As String
    ReadOnly Property ToolTipSetter As Setter
    ReadOnly Property ToolTipHeaderSetter As Setter
    Sub RaisePropertyChanged()
    Property ExcludedInputEcho As Boolean
    ''' <summary>
    ''' This has the same signature as IOutput.Output, so a class implementing both interfaces can
    ''' meet both with one method.
    ''' </summary>
    Function Output(Optional Units_Override As String = Nothing, Optional AddBlankLine As Boolean = True) As ClsOutput_Collection
    ''' <summary>
    ''' Takes another entry of the same contract as the source to update from.
    ''' </summary>
    Sub UpdateAll(sourceEntry As IEntry)
    ReadOnly Property HasErrorType(severity As Severity) As Boolean
End Interface
