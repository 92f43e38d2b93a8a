' Extension helpers for file paths and file-name text boxes: existence checks, a lock probe,
' extension replacement and deletion that is skipped when the file is absent. FileOpenInNotepad
' ties them together: it uses FileIsLocked to pick a copy path, FileReplaceExtension to name that
' copy, and OpenCopyDeleteOnExit to open the copy and remove it after its viewer process ends.
Imports System.IO
Imports Microsoft.Win32


Public Module FileExtensions

    ''' <summary>
    ''' Marks the box white with no tooltip when its text names an existing file, and light coral
    ''' with a tooltip otherwise, so it can be called again after each edit.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub FileExistsValidation(ByRef fileTextBox As Windows.Controls.TextBox)
        If File.Exists(fileTextBox.Text) Then
            fileTextBox.Background = Windows.Media.Brushes.White
            fileTextBox.ToolTip = Nothing
        Else
            fileTextBox.Background = Windows.Media.Brushes.LightCoral
            fileTextBox.ToolTip = "Directory Does Not Exist"
        End If
    End Sub

    ''' <summary>
    ''' Opens the file for read/write with FileShare.None; an IOException or
    ''' UnauthorizedAccessException counts as locked. FileNotFoundException derives from
    ''' IOException, so a missing file also returns True.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function FileIsLocked(FileName As String) As Boolean
        Dim fi As New FileInfo(FileName)
        Try
            Dim stream As System.IO.FileStream = fi.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            If stream Is Nothing Then
            Else
                stream.Close()
            End If
            FileIsLocked = stream Is Nothing
        Catch ex As IOException
            FileIsLocked = True
        Catch ex As UnauthorizedAccessException
            FileIsLocked = True
        End Try
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function FileExists(FileName As String) As Boolean
        Return File.Exists(FileName)
    End Function
    ''' <summary>
    ''' Returns False for a name that IsBlank reports as blank, before a DirectoryInfo is built from
    ''' it.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function DirectoryExists(FolderName As String) As Boolean
        If FolderName.IsBlank Then Return False
        Return New DirectoryInfo(FolderName).Exists
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub FileDelete(ByVal fileName As String)
        If File.Exists(fileName) Then
            File.Delete(fileName)
        End If
    End Sub

    ''' <summary>
    ''' Cuts off the extension that Path.GetExtension finds, dot included, and appends NewExtension.
    ''' For example, "C:\a\b.log" with ".txt" gives "C:\a\b.txt", and the default "" gives "C:\a\b".
    ''' A name with no extension just gets NewExtension appended.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function FileReplaceExtension(FileName As String, Optional NewExtension As String = "") As String
        Dim OldExtension As String = FileGetExtension(FileName, True)
        Return FileName.Substring(0, FileName.Length - OldExtension.Length) & NewExtension
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Function FileGetExtension(FileName As String, Optional IncludePeriod As Boolean = True) As String
        If IncludePeriod Then
            Return Path.GetExtension(FileName)
        Else
            Return Path.GetExtension(FileName).Replace(".", "")
        End If
    End Function


    ''' <summary>
    ''' A locked file is opened through a copy beside it, named "&lt;name without
    ''' extension&gt;_Copy.txt". Any earlier copy with that name is deleted first, because File.Copy
    ''' will not overwrite.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub FileOpenInNotepad(FileName As String)
        If FileIsLocked(FileName) Then
            Dim CopyFile As String = FileReplaceExtension(FileName, "") & "_Copy.txt"
            If File.Exists(CopyFile) Then
                File.Delete(CopyFile)
            End If
            File.Copy(FileName, CopyFile)
            OpenCopyDeleteOnExit(CopyFile)
        Else
            ' The extension test ignores case, so ".TXT" files are also opened directly.
            If FileGetExtension(FileName, True).ToLower = ".txt" Then
                Process.Start(FileName)
            Else
                ' Non-.txt files are copied to a uniquely named .txt file in the temp folder so
                ' they open in the .txt handler.
                Dim CopyFile As String = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(FileName) & "_" & Guid.NewGuid().ToString("N") & ".txt")
                File.Copy(FileName, CopyFile)
                OpenCopyDeleteOnExit(CopyFile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the copy and deletes it in the background once the viewer has closed.
    ''' </summary>
    Private Sub OpenCopyDeleteOnExit(CopyFile As String)
        ' When Process.Start returns Nothing there is no process to wait on, so the copy is not
        ' deleted. Otherwise a pool thread waits for the viewer to exit and then removes the copy.
        Dim viewer As Process = Process.Start(CopyFile)
        System.Threading.Tasks.Task.Run(Sub()
                                            If viewer IsNot Nothing Then
                                                viewer.WaitForExit()
                                                FileDelete(CopyFile)
                                            End If
                                        End Sub)
    End Sub

End Module
