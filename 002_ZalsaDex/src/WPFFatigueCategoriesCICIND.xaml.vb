' Code-behind for a window that simply closes itself when its Close button is clicked.
Imports System.Windows

Partial Public Class WPFFatigueCategoriesCICIND

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
End Class
