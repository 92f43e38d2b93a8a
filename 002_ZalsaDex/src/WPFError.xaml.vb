Imports System.Windows
Imports ZalsaDex.Valretro_ApplicationInfo

Public Class WPFError

    Private Shared Property FormInstance As WPFError

    ''' <summary>
    ''' Read-only, so it can only be set while the window is being constructed.
    ''' </summary>
    Private ReadOnly Property ErrorException As Exception

    Public Sub New(ByVal _ErrorException As Exception)
        InitializeComponent()
        ' The parameter has the same name as the property's hidden backing field, so Me. is needed
        ' to assign the field rather than the parameter itself.
        Me._ErrorException = _ErrorException

        ' UI Aesthetics
        TbException.Text = ErrorException.ToString
        Title = AppInfo.Name & " Error"
        TbMessage.Text = ErrorException.Message

    End Sub

    Public Shared Sub ShowMessage(ByVal _ErrorException As Exception)

        ' Form instance
        FormInstance = New WPFError(_ErrorException)

        ' Blocks the caller until the user closes the error window.
        FormInstance.ShowDialog()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose.Click
        Close()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As RoutedEventArgs) Handles BtnCopy.Click
        My.Computer.Clipboard.SetText(ErrorException.ToString)
        ValretroBox.Show("Exception Copied To Clipboard", AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Asterisk, MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub

    Private Sub BtnEmail_Click(sender As Object, e As RoutedEventArgs) Handles BtnEmail.Click

        ' The bug report form receives the same exception, so it can include its details.
        Dim WPFReportBug As WPFReportBug = New WPFReportBug(ErrorException)

        WPFReportBug.LaunchForm(Nothing)

    End Sub

End Class
