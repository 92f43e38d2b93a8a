''' <summary>
''' Holds one BatchPostKeyEntry per keyword and reports on them as a group: how many entries failed
''' or passed, a short fail summary, and a table of their values and results. It passes bulk
''' operations down to the entries, setting every Include flag, pushing the validation switch to
''' each entry, and refreshing each entry while clearing its own cached values. Its owning
''' BatchPostKey is found by walking up the parent chain and cached until Refresh.
''' </summary>
<Serializable>
Public Class BatchPostKeyEntryCol
    Inherits WPFNotificationsCollectionBase(Of BatchPostKeyEntry)
    Implements IUserInputs

#Region "New"
    Sub New()
        DisableValidation = False
    End Sub

    Sub New(_Parent As Object, listString As List(Of String), ExcludedType As String)
        DisableValidation = True
        Parent = _Parent
        ' Validation is off while entries are added, and each entry gets this collection as its
        ' parent and the shared excluded type.
        For Each keyword In listString
            Dim item As New BatchPostKeyEntry With {.Parent = Me, .ExcludedType = ExcludedType, .Keyword = keyword}
            Me.Add(item)
        Next
        DisableValidation = False
    End Sub

#End Region

#Region "Sub-Properties"
    Protected Function BatchPostKey() As BatchPostKey
        ' The owner is looked up once on first use; Refresh clears the cache so that it is found
        ' again.
        If _BatchPostKey Is Nothing Then _BatchPostKey = FindParent(Of BatchPostKey)(Me)
        Return _BatchPostKey
    End Function

    Private _BatchPostKey As BatchPostKey = Nothing

    Public Sub CheckAll(Value As Boolean)
        For Each item As BatchPostKeyEntry In Me
            item.Include.Value = Value
        Next
    End Sub

    Private _FailQty As Integer = -1
    Public ReadOnly Property FailQty() As Integer
        Get
            ' The cache is cleared on every read, so the count is always taken fresh from current
            ' results. PassQty, by contrast, keeps its count until Refresh.
            _FailQty = -1
            If _FailQty = -1 Then
                _FailQty = Me.Where(Function(x) x.Result = "FAIL").Count
            End If
            Return _FailQty
        End Get
    End Property

    Private _PassQty As Integer = -1
    Public ReadOnly Property PassQty() As Integer
        Get
            If _PassQty = -1 Then
                _PassQty = Me.Where(Function(x) x.Result = "PASS").Count
            End If
            Return _PassQty
        End Get
    End Property

    Public Sub Refresh()
        _FailQty = -1
        _PassQty = -1
        _ResultsSummary = Nothing
        _BatchPostKey = Nothing
        For Each item As BatchPostKeyEntry In Me
            item.Refresh()
        Next
    End Sub

    Private _ResultsSummary As String = Nothing
    Public ReadOnly Property ResultsSummary As String
        Get

            '-----Get Pass/Fail summary
            Dim TxtString As String = ""
            ' Example: two FAIL entries give "Fail=2", and with none the summary is an empty
            ' string.
            If FailQty > 0 Then
                TxtString &= String.Format("Fail={0}", FailQty)
            End If
            Return TxtString
        End Get
    End Property

    Public Sub SetDisableValidation(value As Boolean)
        DisableValidation = value
        For Each item As BatchPostKeyEntry In Me
            item.SetDisableValidation(value)
        Next
    End Sub
#End Region

#Region "Output"
    Public Function TableOutput(TOCLevel As Integer, Title As String) As ClsOutput_Collection
        With New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, Title)
            With .Cols
                .Add({Me.Props.KeywordUI, Me.Props.OldValueUI, Me.Props.NewValueUI, Me.Props.PercentToleranceUI, Me.Props.ResultUI})
            End With
            Return .Output(, True)
        End With
    End Function

#End Region

End Class
