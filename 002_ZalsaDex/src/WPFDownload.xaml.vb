' Window whose only button click handler currently does nothing.
Imports System.Windows

Public Class WPFDownload

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

    End Sub
End Class
