' Code-behind for a user control whose Loaded handler is empty.
Imports System.Windows

Public Class UCEyeshotPanelSummary
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
    End Sub
End Class
