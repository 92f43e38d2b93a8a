' Shows a modal window hosting a caller-supplied image selection grid and its notes, then commits
' or discards the user's choice depending on how the window closed.
Imports System.Windows

Public Class SelectGridWindow
    Public Property Saved As Boolean = False
    Public Shared Function Edit(Of T)(UserInputClass As IGridImageSelectionItems(Of T), windowTitle As String, Optional owner As Window = Nothing) As Boolean
        Try
            UserInputClass.ResetSelectGrid()
            Dim win As SelectGridWindow = New SelectGridWindow() With {.Title = windowTitle}
            win.GridUC.Children.Add(UserInputClass.SelectGrid)
            win.Note.Text = UserInputClass.Notes
            win.Owner = owner
            win.ShowDialog()
            ' Detaches the grid so the same element can go into a new window on the next call,
            ' since a WPF element has only one visual parent.
            win.GridUC.Children.Clear()
            ' Saved stays False unless the Save button closed the window, so any other close
            ' resets the selection.
            If win.Saved Then UserInputClass.SaveSelectGrid() Else UserInputClass.ResetSelectGrid()
            Return win.Saved
        Catch ex As Exception
            WPFError.ShowMessage(ex)
            Return False
        End Try
    End Function

    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Saved = True
        Me.Close()
    End Sub
End Class
