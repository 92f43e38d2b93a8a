''' <summary>
''' Represents one keyword row in a batch post check, reporting whether the keyword is excluded and,
''' when built with old and new values, whether they agree within a percent tolerance. Setting
''' OldValue or NewValue calls Validate, which recomputes Result, adds a warning for failing rows
''' that are not included, and raises change notifications so the bound UI entries refresh. The
''' Include entry reads and writes the Excluded collection directly, so toggling it adds or removes
''' the keyword there. DisableValidation stops Validate from re-entering while its own notifications
''' are being handled.
''' </summary>
<Serializable()> Public Class BatchPostKeyEntry
    Inherits BatchPostBase
    Implements IUserInput
    ''' <summary>
    ''' Keyword-only row: with ShowValues False, Result is FAIL unless the keyword is excluded, and
    ''' only Include and Keyword are shown.
    ''' </summary>
    Public Sub New()
        ShowValues = False
        Defaults()
    End Sub
    ''' <summary>
    ''' ShowValues, ExcludedType and Keyword are set before the values because the OldValue and
    ''' NewValue setters call Validate, which reads them.
    ''' </summary>
    Public Sub New(_Parent As Object, _Keyword As String, _OldValue As String, _NewValue As String, _ExcludedType As String)
        Parent = _Parent
        ShowValues = True
        ExcludedType = _ExcludedType
        Keyword = _Keyword
        OldValue = _OldValue
        NewValue = _NewValue
        Defaults()
    End Sub

    ''' <summary>
    ''' Called last in each constructor so that validation is switched on once every field has been
    ''' assigned.
    ''' </summary>
    Private Sub Defaults()
        DisableValidation = False
    End Sub
    <NonSerialized> Private _BatchPostKey As BatchPostKey = Nothing
    Protected Function BatchPostKey() As BatchPostKey
        ' The parent lookup is cached, and the field is NonSerialized, so it is looked up again
        ' after deserialization; if no parent is found it stays Nothing and the search is repeated
        ' on each call.
        If _BatchPostKey Is Nothing Then _BatchPostKey = Parents.FindParent(Of BatchPostKey)(Me)
        Return _BatchPostKey
    End Function
    ''' <summary>
    ''' With no Excluded collection nothing counts as excluded; the Outputs, Inputs and Uniques
    ''' types pass True as the second argument to ContainsKeyword, and every other type passes
    ''' False.
    ''' </summary>
    Private Function IsExcluded() As Boolean
        If Excluded Is Nothing Then Return False
        Select Case ExcludedType
            Case "Outputs", "Inputs", "Uniques"
                Return Excluded.ContainsKeyword(Keyword, True)
        End Select
        Return Excluded.ContainsKeyword(Keyword, False)
    End Function

    ''' <summary>
    ''' Include has no stored value of its own: reading it returns IsExcluded, and writing it adds
    ''' the keyword to or removes it from Excluded.ExcludedCol.
    ''' </summary>
    Public Property Include As New Units.Boolean(Me, "Include", "Include this keyword as an 'Excluded' keyword so that it will not be considered a problem in all batch file checks.") With {.BaseOverrideGet = Function(x As BatchPostKeyEntry) x.IsExcluded(), .BaseOverrideSet = Sub(x As BatchPostKeyEntry, Value As Boolean)
                                                                                                                                                                                                                                         If Value Then
                                                                                                                                                                                                                                             x.Excluded.ExcludedCol.AddKeyword(x.Keyword)
                                                                                                                                                                                                                                         Else
                                                                                                                                                                                                                                             x.Excluded.ExcludedCol.RemoveKeyword(x.Keyword)
                                                                                                                                                                                                                                         End If
                                                                                                                                                                                                                                     End Sub}


    Public Property Keyword As String
    Public ReadOnly Property KeywordEnable As Boolean
        Get
            Return False
        End Get
    End Property
    Public Property KeywordUI As New UIString(Me, NameOf(Keyword), "Keyword", "This is the keyword which has a problem") With {.Description = "Keyword in Input File", .SetEnable = Function(x As BatchPostKeyEntry) False}
    Public Overrides Property IsRowVisible As Boolean
        Get
            ' If there is no parent BatchPostKey, the null-conditional gives Nothing, which If
            ' treats as false, so the row stays visible.
            If BatchPostKey?.HideIncluded Then Return Not Include And IsFailing
            Return True
        End Get
        Set
        End Set
    End Property

    Private Property ShowValues As Boolean = False 'Primary to show the Old Value, New Value, Tolerance and Result
    Public Property OldValue As String
        Get
            Return _OldValue
        End Get
        Set
            _OldValue = Value
            ' Each assignment re-runs Validate so that Result and the warning follow the new
            ' value.
            Validate()
        End Set
    End Property
    Dim _OldValue As String
    Public Property OldValueUI As New UIString(Me, NameOf(OldValue), "Old Value", "This is the value associated with the Key for the old value") With {.Description = "Old Value", .SetEnable = Function(x As BatchPostKeyEntry) False}
    Public Property NewValue As String
        Get
            Return _NewValue
        End Get
        Set(value As String)
            _NewValue = value
            Validate()
        End Set
    End Property
    Dim _NewValue As String

    Public Property NewValueUI As New UIString(Me, NameOf(NewValue), "New Value", "This is the value associated with the Key for the old value") With {.Description = "New Value", .SetEnable = Function(x As BatchPostKeyEntry) False}
    Public ReadOnly Property PercentTolerance As Double
        Get
            ' Example: Old "10" and New "11" give 100 * |11 / 10 - 1| = 10, unless |11 - 10| is
            ' within BatchPost.Difference, which gives 0; Old "0" with New "5" gives 100;
            ' non-numeric text gives 0 when equal and 100 otherwise.
            If IsNumeric(OldValue) AndAlso IsNumeric(NewValue) Then 'Both can be converted to a number
                If Val(OldValue).IsZero AndAlso Val(NewValue).IsZero() Then
                    Return 0
                End If
                If CDbl(OldValue) <> 0 Then 'OldValue is real number
                    ' The subtraction works on the two strings through Visual Basic's implicit
                    ' numeric conversion, which is safe here because both passed IsNumeric.
                    If Math.Abs(NewValue - OldValue) <= BatchPost.Difference Then
                        Return 0
                    End If
                    Return 100 * Math.Abs(CDbl(NewValue) / CDbl(OldValue) - 1)
                Else 'OldValue = 0
                    Return 100
                End If
            Else
                If OldValue.IsEqual(NewValue) Then
                    Return 0
                Else
                    Return 100
                End If
            End If
        End Get
    End Property
    Public Property PercentToleranceUI As New UIEntry(Me, NameOf(PercentTolerance), PublicConst.UITypes.Double, PublicUnits.Unit.Percentage, $"Percent{Environment.NewLine}Tolerance", "The Percentage Tolerance between the old and new value = (New / Old) - 1") With {.Description = "Tolerance Percentage"}
    Public ReadOnly Property Result As String
        Get
            ' Checked in order: no Excluded collection fails, an excluded keyword passes, a
            ' keyword-only row fails, and otherwise the tolerance is compared with
            ' BatchPost.Percentage, for example 10 against a limit of 5 fails.
            If Excluded Is Nothing Then
                Return "FAIL"
            End If
            If IsExcluded() Then Return "PASS"
            If Not ShowValues Then Return "FAIL"
            Return If(PercentTolerance <= BatchPost.Percentage, "PASS", "FAIL")
        End Get
    End Property
    Public Property ResultUI As New UIString(Me, NameOf(Result), "Result", "The result of the comparison.") With {.Description = "Comparison Result"}
    Public ReadOnly Property IsFailing As Boolean
        Get
            ' Drives IsRowVisible when included rows are hidden.
            Return Result.In("FAIL")
        End Get
    End Property
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order of this array sets the column order for display and for Help.
            If ShowValues Then
                Return {Include, KeywordUI, OldValueUI, NewValueUI, PercentToleranceUI, ResultUI}
            Else
                Return {Include, KeywordUI}
            End If
        End Get
    End Property


    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Input Keywords", "Input Keywords", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' Prevents recursion when the property-change notifications raised below lead back into
        ' Validate.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        Header = "Input Keywords"
        ' A row that fails but has been marked Include gets no warning, because excluding it
        ' accepts the problem.
        If Result.IsEqual("FAIL") And Not Include Then

            If ShowValues Then
                AddWarning(NameOf(Result), "Old and New Item are not within acceptable tolerance", Header)
            Else
                AddWarning(NameOf(Keyword), "Problem with Keyword", Header)
            End If
        End If
        ' Result, Include, KeywordEnable and IsRowVisible are computed properties with no setter
        ' notification, so they are raised here explicitly.
        RaisePropertyChanged(NameOf(Result))
        Include.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(KeywordEnable))
        RaisePropertyChanged(NameOf(IsRowVisible))
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' While this is True, the value setters still store their values but Validate returns at once
    ''' without recomputing errors.
    ''' </summary>
    Public Sub SetDisableValidation(Value As Boolean)
        DisableValidation = Value
    End Sub
    ''' <summary>
    ''' Re-runs Validate, for example after the Excluded list or the tolerance limits have changed
    ''' elsewhere.
    ''' </summary>
    Sub Refresh()
        Validate()
    End Sub

End Class
