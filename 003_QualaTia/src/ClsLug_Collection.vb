' Holds the list of lugs for an analysis: it checks every lug again when rows are added, removed,
' moved or reset, and it builds the save tooltip from each row's error state. FileIO reads or
' writes the list as prefixed key lines, depending on ReadOrWrite. BuildTable and Clone produce a
' summary table and a per-item copy.
Imports System.ComponentModel
Imports ZalsaDex
Imports ZalsaDex.Reports.Add

<Serializable()> Public Class ClsLug_Collection : Inherits WPFNotificationsCollectionBase(Of ClsLug) : Implements IUserInputs

    Public ValidationHolder As String

    Public Sub New()
        DisableValidation = False
        Header = "Lugs"
        SaveErrorMessage = "Analyzing Lift"
        SaveOKMessage = "Analyze Lift"
    End Sub

    ''' <summary>
    ''' Edits inside a row raise ItemChanged and are not handled here. The ListChangeValidating flag
    ''' stops item validation that raises further list events from starting a nested pass.
    ''' </summary>
    Protected Sub ListItemsChanged2(sender As Object, e As ListChangedEventArgs) Handles MyBase.ListChanged
        If ListChangeValidating Then Exit Sub
        If e.ListChangedType.In(ListChangedType.ItemAdded,
                                  ListChangedType.ItemDeleted,
                                  ListChangedType.ItemMoved,
                                  ListChangedType.Reset) Then
            ListChangeValidating = True
            For Each Item As ClsLug In Me
                Item.Validate()
            Next
            ListChangeValidating = False
        End If
    End Sub

    ''' <summary>
    ''' DisableValidation works as a re-entry guard, so that the property-change notifications
    ''' raised below cannot start another pass while this one runs.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        GetCollectionErrors("ValidationHolder")
        RaisePropertyChanged(NameOf(SaveToolTips))
        RaisePropertyChanged(NameOf(SaveEnabled))
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' If Header is "Lugs", row 1 is fatal and row 3 only warns, the result is "Fix Lugs Errors
    ''' before Analyzing Lift:" with " - Errors In Row 1", then a blank line, then "Review Lugs
    ''' Warnings before ..." with " - Warnings In Row 3". Rows are numbered from 1.
    ''' </summary>
    Public Overrides ReadOnly Property SaveToolTips As String
        Get
            Dim Prefix = If(IsNotBlank(Header), $"{Header.Trim} ", "")
            Dim ErrorString = ""
            Dim WarningString = ""
            For idx = 0 To Items.Count - 1
                Dim CurrItem As ZalsaDex.IValidation = Items(idx)
                If CurrItem.HasErrors Then
                    If CurrItem.HasErrorType(Severity.Fatal) Then
                        ErrorString &= $"{Environment.NewLine} - Errors In Row {idx + 1}"
                    Else
                        WarningString &= $"{Environment.NewLine} - Warnings In Row {idx + 1}"
                    End If
                End If
            Next
            If Not IsBlank(ErrorString) Then ErrorString = $"Fix {Prefix}Errors before {SaveErrorMessage}: {ErrorString}"
            If Not IsBlank(WarningString) Then WarningString = $"Review {Prefix}Warnings before {SaveErrorMessage}: {WarningString}"
            Dim DoubleLine = If(IsBlank(ErrorString) OrElse IsBlank(WarningString), "", Environment.NewLine & Environment.NewLine)
            ' The collection's own HasErrors decides the outcome, so SaveOKMessage is shown
            ' whenever it is false, whatever the row strings hold.
            Return If(HasErrors, ErrorString & DoubleLine & WarningString, SaveOKMessage)
        End Get
    End Property

    ''' <summary>
    ''' With prefix "" the first lug uses keys such as "LUG_0_ID" and "LUG_0_Description". On read,
    ''' the list is emptied and the loop count is whatever LineIO leaves in N.
    ''' </summary>
    Public Sub FileIO(prefix As String)
        Dim N As Integer
        If ReadOrWrite = "WRITE" Then
            N = Count
            LineIO("LUG_NUM", N, 0)
        Else
            Clear()
            LineIO("LUG_NUM", N, 0)
        End If
        For I = 0 To N - 1
            Dim CL As ClsLug = New ClsLug
            ' On write, the new ClsLug is replaced by the existing item, so the same LineIO calls
            ' serialize it. On read, the fresh object is filled and then appended.
            If ReadOrWrite = "WRITE" Then CL = Item(I)
            Dim Prefix2 As String = prefix & $"LUG_{I}_"
            LineIO(Prefix2 & "ID", CL.SelectedID, CL.SelectedID)
            LineIO(Prefix2 & NameOf(CL.Description), CL.Description, "")
            CL.Fexx.PSI.LineIO(Prefix2 & NameOf(CL.Fexx), 70000)
            CL.OutPlaneFactor.Places2.LineIO(Prefix2 & NameOf(CL.OutPlaneFactor), 0)
            CL.Shackle.FileIO(Prefix2)
            CL.Material.FileIO(Prefix2 & "Material.")
            For Each SLT In CL.SelectionLugTypes
                SLT.FileIO($"{Prefix2}")
            Next
            If ReadOrWrite = "READ" Then Add(CL)
        Next
    End Sub

    Public Function BuildTable(TOCLevel As Integer) As ClsOutput_Collection
        Dim A = New ClsTableData(Me, TOCLevel, "Lug Summary", Nothing, "", False, True, Count.IsNotZero)
        A.Cols.Add({Me.Props.ID, Me.Props.DescriptionUI})
        Return A.With.Output
    End Function

    ''' <summary>
    ''' Each lug is copied through its own Clone instead of being shared with the source list.
    ''' </summary>
    Public Function Clone() As ClsLug_Collection
        Dim LC = New ClsLug_Collection
        For Each CL In Me
            LC.Add(CL.Clone)
        Next
        Return LC.With
    End Function

End Class
