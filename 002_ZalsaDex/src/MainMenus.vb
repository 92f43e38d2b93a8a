' Menu actions that start outside programs: one launches a remote-support executable that sits
' next to the application's own executable, and the other hands a link or path to the shell.
Imports System.Windows
Imports System.Windows.Input

Public Module MainMenus
    Public Sub OpenTeamviewer()
        Try
            ' The Finally block resets the wait cursor, so it clears after a launch, a missing
            ' file or an exception.
            Mouse.OverrideCursor = Cursors.Wait
            Dim teamviewer As String = IO.Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath) & "\TeamViewerQS_Valretro.exe"
            ' This call runs before the file check, so if it throws, the Catch shows the same
            ' not-found message.
            SecurityLibrary.MLicense.UpdateTeamViewerID()
            If IO.File.Exists(teamviewer) Then
                Process.Start(teamviewer)
            Else
                ValretroBox.Show("The system cannot find TeamViewer file. Please contact support@vendor.example to get the problem resolve.", "Information", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        Catch ex As Exception
            ValretroBox.Show("The system cannot find TeamViewer file. Please contact support@vendor.example to get the problem resolve.", "Information", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        Finally
            Mouse.OverrideCursor = Nothing
        End Try
    End Sub
    Public Sub ViewRevision(ByVal link As String)
        Try

            Process.Start(link)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

End Module
