' A modal dialog loads the custom CC database, lets the user filter rows by zone validity and
' description text, and can write edits back. Edit builds the window, shows it modally and reports
' whether a write succeeded. Two collections are kept: the working list bound to the grid and a
' snapshot used to detect edits. Exit-and-add saves if needed, then passes the selected rows to
' the caller's CC collection.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports ZalsaDex

''' <summary>
''' Interaction logic for WPFCCDatabase.xaml
''' </summary>
Public Class WPFCCDatabase
    Private Property CCDatabaseCol As New ClsCCDatabase_Collection
    Private Property CCDatabaseColOriginal As New ClsCCDatabase_Collection
    Private Property CC_Col As ClsCC_Collection
    Private Property Help As ClsOutput_Collection
    Private Property Saved As Boolean = False
    ''' <summary>
    ''' Computed once per window, so the zone list is fixed while the dialog is open.
    ''' </summary>
    Private ReadOnly Property ValidZones As List(Of String) = MainMenuGlobal.ASCE.List_Zones()

    Sub New(ByRef CCInputClass As IUserInputs)
        InitializeComponent()

        LoadCC()
        ' Runs before the grid is built, so every row starts with its visibility and validation
        ' set.
        FilterGrid()

        'Add reference to custom collection
        CC_Col = DirectCast(CCInputClass, ClsCC_Collection)

        'Load the DataGrid
        UIDG.BuildDG(CCDatabaseCol, StkGridCCDatabase, False, True)

        'Builds the Help content
        Help = HelpBuilders.Help(CCDatabaseCol, 0, HorizontalAlignment.Center)

        'Save Button
        SaveButtonHelper.SaveButtonBinding(SaveButton, CCDatabaseCol)


    End Sub

    Public Shared Function Edit(ByRef CCInputClass As IUserInputs) As Boolean
        'Initialize the dialogue box
        Dim CCDialout As New WPFCCDatabase(CCInputClass)
        CCDialout.ShowDialog()
        ' False unless a write to the database completed without an exception.
        Return CCDialout.Saved
    End Function


    Private Sub LoadCC()
        'Load list
        CCDatabaseColOriginal.FileIO("", "READ", "Custom")

        'Remove items with zone 0
        CCDatabaseColOriginal.RemoveAll(Function(x) x.Zone = "0")

        CCDatabaseCol.Add(CCDatabaseColOriginal.OrderBy(Function(x) x.Description))
        'Set a copy
        CCDatabaseColOriginal.Clear()
        ' The snapshot is refilled from the sorted working list, so both start in the same order.
        CCDatabaseColOriginal.Add(CCDatabaseCol)

    End Sub



    Private Sub BtnExitandAdd_Click(sender As Object, e As EventArgs) Handles BtnExitandAdd.Click
        Try
            SaveChangesToDatabase()

            For Each CCDB In CCDatabaseCol.Where(Function(x) x.SelectedRow)
                ' Width and span are passed in feet.
                CC_Col.Add(CCDB.Description, CCDB.Width.Feet.Value, CCDB.Span.Feet.Value, CCDB.Zone)
            Next

            Close()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub SaveChangesToDatabase()

        ' The prompt appears only when edits exist, and only Yes writes; No or closing the prompt
        ' skips saving.
        If CCDatabaseColOriginal.IsChanged(CCDatabaseCol) _
           AndAlso ValretroBox.Show("Do you want to save the changes to CC database?",
                                "Save CC", MessageBoxButton.YesNo, MessageBoxImage.None,
                                MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
            Try
                CCDatabaseCol.FileIO("", "WRITE", "Custom")
                Saved = True
            Catch ex As Exception
                WPFError.ShowMessage(ex)
            End Try
        End If
    End Sub
    Private Sub TxtSearch_TextChanged(sender As Object, e As EventArgs) Handles TxtSearch.TextChanged
        FilterGrid()
    End Sub
    Private Sub FilterGrid()
        Dim SearchText = TxtSearch?.Text.Trim()

        For Each i In CCDatabaseCol

            'Visible when (All is selected Or the zone is valid) And the description matches the search text.
            i.IsRowVisible =
                ((Not buttonValid?.IsChecked) OrElse Not i.Zone.NotIn(ValidZones)) _
                AndAlso (Not ValretroFunctions.IsNotBlank(SearchText) OrElse i.Description.Contains(SearchText))

            i.Validate()
        Next

    End Sub

    Private Sub BtnSave_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        SaveChangesToDatabase()
        ' Closes without adding any selected rows to the caller.
        Close()
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RoutedEventArgs)
        WPFOutput.ViewHelp("Help", Help)
    End Sub

    Private Sub Buttons_Checked(sender As Object, e As RoutedEventArgs) Handles buttonValid.Checked, buttonAll.Checked
        FilterGrid()
    End Sub
End Class
