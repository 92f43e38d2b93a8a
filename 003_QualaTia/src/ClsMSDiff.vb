' Holds one shared value as two stored strings, one per side, plus two checkboxes that choose
' which side wins. The getters substitute the other side's stored value while a box is checked, so
' both columns show the winning value without either field being overwritten. The two Enabled
' properties make the boxes mutually exclusive and offer them only while the stored values differ.
' Validate compares the displayed values, flags both columns on a mismatch and passes the result
' to the parent.
Imports System.Windows
Imports ZalsaDex

''' <summary>
''' One value shared by the linked ValretroStack file and this analysis. The user picks which
''' side wins, and Validate flags the row while the two values differ.
''' </summary>
<Serializable()> Public Class ClsMSDiff : Inherits WPFNotificationsBase : Implements IUserInput

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Validate()
        End Set
    End Property : Private _Description As String

    Public ReadOnly Property DescriptionUI As UIString = New UIString(Me, NameOf(Description), "Description", "The description of the parameter that is being compared between ValretroStack and QualaTia.") With {
        .SetEnable = Function(x) False}

    Public Property UnitType As ClsUnit
    Public ReadOnly Property UnitText As String
        Get
            Return UnitType.Units
        End Get
    End Property
    Public ReadOnly Property UnitUI As UIString = New UIString(Me, NameOf(UnitText), "Units", "The units for the values shown.")

    Public Property QualaTia As String
        Get
            ' When UseValretroStack is checked, this shows the ValretroStack value. The value
            ' set here stays in _QualaTia and comes back if the box is cleared.
            If UseValretroStack Then
                Return _ValretroStack
            Else
                Return _QualaTia
            End If
        End Get
        Set(value As String)
            _QualaTia = value
            Validate()
        End Set
    End Property : Private _QualaTia As String

    Public ReadOnly Property QualaTiaUI As UIString = New UIString(Me, NameOf(QualaTia), "QualaTia", "The value that is currently being used in the QualaTia input.") With {
        .SetEnable = Function(x) False,
        .HeaderColor = Media.Brushes.LightGreen}

    Public Property ValretroStack As String
        Get
            ' This mirrors the QualaTia getter. A checked UseQualaTia makes this column show
            ' the QualaTia value without changing _ValretroStack.
            If UseQualaTia() Then
                Return _QualaTia
            Else
                Return _ValretroStack
            End If
        End Get
        Set(value As String)
            _ValretroStack = value
            Validate()
        End Set
    End Property : Private _ValretroStack As String

    Public ReadOnly Property ValretroStackUI As UIString = New UIString(Me, NameOf(ValretroStack), "ValretroStack", "The value that is currently being used in the ValretroStack input.") With {
        .SetEnable = Function(x) False,
        .HeaderColor = Media.Brushes.LightCyan}

    ''' <summary>
    ''' This compares the stored fields, not the displayed values. For example, with _QualaTia "10"
    ''' and _ValretroStack "12" the box stays available even after the other side's getter starts
    ''' returning the substituted value.
    ''' </summary>
    Public ReadOnly Property UseValretroStackEnabled As Boolean
        Get
            If UseQualaTia Then Return False
            If _ValretroStack = _QualaTia Then Return False
            Return True
        End Get
    End Property
    Public ReadOnly Property UseValretroStack As New Units.Boolean(Me, $"Use{Environment.NewLine}ValretroStack" & Environment.NewLine & "Value", "", "When there is a discrepancy between the ValretroStack and QualaTia values, checking this box will change the QualaTia value to match that in the ValretroStack file.") With {
        .SetEnable = Function(x) x.UseValretroStackEnabled,
        .HeaderColor = Media.Brushes.LightCyan}

    ''' <summary>
    ''' Once UseValretroStack is checked, this returns False, which locks the opposite box until the
    ''' first one is cleared.
    ''' </summary>
    Public ReadOnly Property UseQualaTiaEnabled As Boolean
        Get
            If UseValretroStack Then Return False
            If _ValretroStack = _QualaTia Then Return False
            ' When changes to ValretroStack are not allowed, the conflict can only be resolved
            ' by using the ValretroStack value, or by editing that file by hand.
            If Not ValretroStackChangeAllowed Then Return False
            Return True
        End Get
    End Property
    Public ReadOnly Property UseQualaTia As New Units.Boolean(Me, $"Use{Environment.NewLine}QualaTia" & Environment.NewLine & "Value", "", "When there is a discrepancy between the ValretroStack and QualaTia values, checking this box will change the ValretroStack value to match that in the QualaTia file. If this field is disabled even though there is a conflict then it is because it is not possible to automatically force the ValretroStack value to match QualaTia.  When this situation occurs, the user must manually make the change in ValretroStack.") With {
        .SetEnable = Function(x) x.UseQualaTiaEnabled,
        .HeaderColor = Media.Brushes.LightGreen}


    Public Property ValretroStack_Variable() As String
    Public Property ValretroStackChangeAllowed As Boolean = True

    ''' <summary>
    ''' Help passes this same set of entries to the standard help builder.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {DescriptionUI, UnitUI, UseValretroStack, ValretroStackUI, UseQualaTia, QualaTiaUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim HelpText = New ClsOutput_Collection
            HelpText.AddLineMulti("Users of ValretroStack software can link a ValretroStack file to their QualaTia analysis, so that the common variables are shared.   This screen summarizes the discrepancies between these two screens.  Select which values shall be used, and the other file will be updated.  For example, if you select to 'Use QualaTia' then the ValretroStack file will be updated to use QualaTia values, and if you select 'Use ValretroStack' then QualaTia will be updated to use the ValretroStack Values.")
            HelpText.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Piping", "Piping", "", "", HelpText.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' The Description, QualaTia and ValretroStack setters each run Validate. Because UnitType is
    ''' still Nothing at that point, those runs skip the comparison.
    ''' </summary>
    Public Sub New(_Description As String, _Val_ML As Object, _Val_MS As Object, _Unit As ClsUnit, _UseValretroStack As Boolean, _UseQualaTia As Boolean, _MS_Var As String, _ValretroStackChangeAllowed As Boolean)
        Description = _Description
        QualaTia = CStr(_Val_ML)
        ValretroStack = CStr(_Val_MS)
        UnitType = _Unit
        UseValretroStack.Value = _UseValretroStack
        UseQualaTia.Value = _UseQualaTia
        ValretroStack_Variable() = _MS_Var
        ValretroStackChangeAllowed = _ValretroStackChangeAllowed
    End Sub
    Public Sub New()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Example: with stored "10" and "12", nothing checked, both columns get "ValretroStack value
    ''' (12) does not match QualaTia value (10)". After UseValretroStack is checked, both getters
    ''' return "12" and no error is added.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        ' Header is set before AddError because it is passed to AddError as the group for both
        ' messages.
        Header = "Comparison"

        If UnitType IsNot Nothing Then
            If QualaTia <> ValretroStack Then
                Dim ErrorMSG As String = "ValretroStack value (" & ValretroStack & ") does not match QualaTia value (" & QualaTia & ")"
                AddError("ValretroStack", ErrorMSG, Header)
                AddError("QualaTia", ErrorMSG, Header)
            End If
            ' Both getters depend on the checkboxes, so the columns are refreshed here to show the
            ' winning value after a box changes.
            RaisePropertyChanged("QualaTia")
            RaisePropertyChanged("ValretroStack")
        End If
        ' This runs after the errors are rebuilt, so the parent sees this row's current state.
        ValidateParent()
    End Sub

End Class
