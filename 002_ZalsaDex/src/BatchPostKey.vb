' Holds the keyword list for a batch post and the four user inputs that act on it: check all,
' uncheck all, edit the excluded keywords, and hide included rows. The keyword entries live in
' KeyCol, a BatchPostKeyEntryCol that is given this object as its parent. The check buttons flip
' each entry's Include flag through CheckChange, while ExcludedClick rebuilds the flags from the
' edited Excluded list. Validation is gated by DisableValidation, which constructors and bulk
' edits raise while they work and lower before calling Validate. The fail count is cached in
' _FailQty, where -1 means stale, and it is reset whenever KeyCol is replaced or Refresh runs.
Imports System.Windows
Imports ZalsaDex.HelpBuilders

<Serializable>
Public Class BatchPostKey
    Inherits BatchPostBase
    Implements IUserInputBatchPost

    Sub New()
        DisableValidation = False
        HideIncluded.Value = True '--Default to true
    End Sub

    Public Sub New(_Parent As Object, listString As List(Of String), _ExcludedType As String)
        ' Validation stays off while KeyCol is assigned, so the Validate call in its setter
        ' returns at once. It is turned back on only after the collection has been built with one
        ' entry per string.
        DisableValidation = True
        Parent = _Parent
        ExcludedType = _ExcludedType
        KeyCol = New BatchPostKeyEntryCol(Me, listString, ExcludedType) With {.ShowUC = True}
        DisableValidation = False
        HideIncluded.Value = True '--Default to true
    End Sub

    '-----Overload when no list of strings is passed
    Public Sub New(_Parent As Object, _ExcludedType As String)
        DisableValidation = True
        Parent = _Parent
        ExcludedType = _ExcludedType
        KeyCol = New BatchPostKeyEntryCol(Me, New List(Of String), ExcludedType) With {.Parent = Me, .ShowUC = True}
        DisableValidation = False
        HideIncluded.Value = True '--Default to true
    End Sub

    Public Property KeyCol As BatchPostKeyEntryCol
        Set(value As BatchPostKeyEntryCol)
            _KeyCol = value
            ' Resetting to -1 makes the next FailQty call recount from the new collection instead
            ' of returning the count cached for the old one.
            _FailQty = -1 '--Force refresh
            Validate()
        End Set
        Get
            Return _KeyCol
        End Get
    End Property : Private _KeyCol As BatchPostKeyEntryCol

#Region "Check All"
    Public ReadOnly Property CheckAllText As String
        Get
            Return "Click to Check All"
        End Get
    End Property

    Public Property CheckAll As Boolean
        Set(value As Boolean)
            _CheckAll = value
        End Set
        Get
            Return _CheckAll
        End Get
    End Property : Private _CheckAll As Boolean

    ''' <summary>
    ''' The label and value property names are passed as strings, so they must still match
    ''' CheckAllText and CheckAll if either is renamed.
    ''' </summary>
    Public Property CheckAllUI As New UIButton(Me, "CheckAllText", "CheckAll", "Click to check all entries.", "CheckAllUI") With {.Description = "Check All Entries", .ClickMethod = AddressOf CheckAllClick}
#End Region

#Region "Check to Uncheck All"
    Private Sub CheckChange(Value As Boolean)
        '--Necessary to turn off validation temporarily, otherwise UI is slow to respond to check all
        DisableValidation = True
        KeyCol.SetDisableValidation(True)
        KeyCol.CheckAll(Value)
        KeyCol.SetDisableValidation(False)
        ' With entry validation back on, the collection is validated once as a whole rather than
        ' once per changed entry. Only after that is this object's own Validate allowed to run.
        KeyCol.ValidateSubItems()
        DisableValidation = False
        Validate()
    End Sub

    Private Sub CheckAllClick()
        CheckChange(True)
    End Sub
#End Region

#Region "Un-Check All"
    Public ReadOnly Property CheckNoneText As String
        Get
            Return "Click to Uncheck All"
        End Get
    End Property

    Public Property CheckNone As Boolean
        Set(value As Boolean)
            _CheckNone = value
        End Set
        Get
            Return _CheckNone
        End Get
    End Property : Private _CheckNone As Boolean

    Public Property CheckNoneUI As New UIButton(Me, "CheckNoneText", "CheckNone", "Click to Un-check all entries.", "CheckNoneUI") With {.Description = "Un-Check All Entries", .ClickMethod = AddressOf CheckNoneClick}

    Private Sub CheckNoneClick()
        CheckChange(False)
    End Sub
#End Region

#Region "Excluded"
    Public ReadOnly Property ExcludedText As String
        Get
            If Excluded Is Nothing Then
                Return ""
            Else
                Return String.Format("Qty = {0}", Excluded.ExcludedCol.Count)
            End If
        End Get
    End Property

    Public Property ExcludedUI As New UIButton(Me, "ExcludedText", "Excluded", "Click to view excluded keywords.", "ExcludedUI") With {.Description = "Excluded Keywords", .ClickMethod = AddressOf ExcludedClick}
    Private ExcludedOriginal As BatchPostExcluded

    Public Sub ExcludedClick()
        ' Excluded must already be set when the button is clicked. Entries are resynced only when
        ' the edit dialog returns True; otherwise the Include flags and the stored list are left
        ' untouched.
        If WPFUserInputAndDG.Edit(Excluded, Excluded.ExcludedCol, "Excluded Keywords", 500, 450, True) Then
            '-----Reset include/exclude status of those keywords in the batch list
            DisableValidation = True
            For Each cell In KeyCol
                ' After this loop an entry's Include flag is true exactly when its keyword is in
                ' the edited Excluded list. For example, an included entry whose keyword was
                ' removed in the dialog becomes unincluded, and an entry whose keyword was added
                ' becomes included. Entries that already agree are not touched.
                If Excluded.ContainsKeyword(cell.Keyword) AndAlso Not cell.Include Then
                    cell.Include.Value = True
                ElseIf cell.Include And Not Excluded.ContainsKeyword(cell.Keyword) Then
                    cell.Include.Value = False
                End If
            Next

            '-----Update excluded objects such that new exclusions will be deleted if canceled
            ExcludedOriginal = Excluded.Clone
            ' NewExcluded starts from this snapshot and adds any included keyword not yet listed.
            ' Because the loop above already made Include match the list, the result holds the
            ' same keywords as the snapshot.
            Excluded = NewExcluded()

            '-----Write Batch's Excluded to DB
            Excluded.ExcludedCol.FileIO("WRITE")

            DisableValidation = False
            Me.Validate()
        End If
    End Sub
#End Region

#Region "HideIncluded"
    Public Property HideIncluded As New Units.Boolean(Me, "HideIncl", "Hide Included & Passing Rows", "Check to hide all rows that are already included or passing", "HideIncluded")
#End Region

#Region "Override base class UserInput"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInputBatchPost.UserInput
        Get
            Return {CheckAllUI, CheckNoneUI, ExcludedUI, HideIncluded}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = Nothing, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInputBatchPost.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Input Keywords", "Input Keywords", , , , TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


#End Region

    Public Function NewExcluded() As BatchPostExcluded
        ' ExcludedOriginal must be assigned before this is called, and ExcludedClick sets it just
        ' before the call. Cloning leaves the snapshot unchanged while keywords are added to the
        ' copy.
        Dim _excluded As BatchPostExcluded = ExcludedOriginal.Clone

        '-----Incoporate newly excluded cells from the original batch list
        For Each cell In KeyCol
            ' Example: the snapshot holds A and B, and the included entries are B and C, so the
            ' result holds A, B and C.
            If cell.Include And Not _excluded.ContainsKeyword(cell.Keyword) Then _excluded.ExcludedCol.AddKeyword(cell.Keyword)
        Next
        Return _excluded
    End Function

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub

        '-----Clear Errors
        DisableValidation = True

        ClearErrorsAll()
        Header = "Input Keywords"

        ' Raising the change lets bound views re-read ExcludedText, so the excluded count shown on
        ' the button is current.
        RaisePropertyChanged("ExcludedText")
        DisableValidation = False
    End Sub

    Public Sub Refresh() Implements IUserInputBatchPost.Refresh
        ' This object's cached count is cleared before the collection and its entries refresh, so
        ' the next FailQty reflects the refreshed results.
        _FailQty = -1
        KeyCol.Refresh()
    End Sub

    Private _FailQty As Integer = -1
    Public Function FailQty() As Integer
        ' Example: with three entries whose Result is FAIL, the first call stores 3. Later calls
        ' return 3 without recounting until Refresh runs or a new KeyCol is assigned.
        If _FailQty = -1 Then
            _FailQty = KeyCol.FailQty
        End If
        Return _FailQty
    End Function

    Public Function ButtonText() As String
        ' Because And does not short-circuit, FailQty is evaluated even when the collection has no
        ' items.
        If KeyCol.HasItems And FailQty() > 0 Then
            Return String.Format("Qty = {0}", FailQty)
        Else
            Return ""
        End If
    End Function

    End Class
