Imports System.Windows
Imports System.Windows.Navigation

Public Class WPFAbout
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DataContext = Valretro_ApplicationInfo.AppInfo
    End Sub

    ''' <summary>
    ''' Opens the link through the shell; Handled stops the event going further.
    ''' </summary>
    Private Sub Hyperlink_RequestNavigate(ByVal sender As Object, ByVal e As RequestNavigateEventArgs)
        Process.Start(e.Uri.AbsoluteUri)
        e.Handled = True
    End Sub

End Class
