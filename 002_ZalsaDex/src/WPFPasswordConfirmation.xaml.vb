Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Public Class WPFPasswordConfirmation

    ''' <summary>
    ''' Remains Nothing unless Proceed is clicked with non-empty input, so callers can treat Nothing
    ''' as cancelled.
    ''' </summary>
    Private Property Password As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose.Click
        Password = Nothing
        Close()
    End Sub

    Private Sub BtnProceed_Click(sender As Object, e As RoutedEventArgs) Handles BtnProceed.Click
        If PbPassword.Password.Equals(String.Empty) Then
            ValretroBox.Show("Please enter the password", "No Password entered", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End If
        Password = PbPassword.Password
        Close()
    End Sub

    Private Sub WPFPasswordConfirmation_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Key = Key.Return Then
            ' Enter runs the same empty-input check as the button; the handler does not use sender
            ' or e, so Nothing is passed.
            BtnProceed_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Focus is set before the modal ShowDialog so typing goes straight into the box; the result is
    ''' read only after the window closes.
    ''' </summary>
    Public Function GetPassword() As String
        PbPassword.Focus()
        ShowDialog()
        Return Password
    End Function

End Class
