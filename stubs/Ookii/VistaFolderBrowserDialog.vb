' Stand-in for Ookii.Dialogs.Wpf.VistaFolderBrowserDialog, written from the members ZalsaDex calls:
' it hands the folder choice on to the WinForms FolderBrowserDialog.
Namespace Ookii.Dialogs.Wpf

    Public Class VistaFolderBrowserDialog
        Public Property SelectedPath As String = ""

        ''' <summary>True when a folder was chosen; SelectedPath then holds it, otherwise it is unchanged.</summary>
        Public Function ShowDialog() As Boolean
            Using Dialog As New System.Windows.Forms.FolderBrowserDialog With {.SelectedPath = SelectedPath}
                If Dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                SelectedPath = Dialog.SelectedPath
                Return True
            End Using
        End Function
    End Class

End Namespace
