' Holds before/after file pairs for a batch post and saves or restores each entry's acceptable
' flag and comment in a BatchSettings.txt file. FileIO treats any argument other than WRITE as a
' read. Validate delegates to every entry.
Imports System.IO
Imports System.Security.Principal

<Serializable>
Public Class BatchPostFileEntryCol
    Inherits WPFNotificationsCollectionBase(Of BatchPostFileEntry)
    Implements IUserInputs

    Public Overloads Sub Add(_Parent As Object, OldFile As FileInfo, NewFile As FileInfo)
        ' Each Add overwrites Parent, so the collection keeps whichever parent was passed last.
        Parent = _Parent

        Dim iBatchPostFileEntry As New BatchPostFileEntry(Me, OldFile, NewFile)
        MyBase.Add(iBatchPostFileEntry)

    End Sub
    Sub FileIO(readOrWrite1 As String)

        ReadOrWrite = readOrWrite1

        '''''file IO stuff
        Dim iNewFolder As New Setting("BatchTool", "NewFolder", "")
        ' Replace drops Processed\ wherever it appears, so Batch\Processed\ becomes
        ' Batch\BatchSettings.txt.
        Dim iFilePath As String = iNewFolder.Value.Replace("Processed\", "") & "BatchSettings.txt"
        If ReadOrWrite = "WRITE" Then
            FileIOWriterList.Clear()
        Else
            ReadFile(iFilePath, True)
        End If

        For Each iBatchPostFileEntry As BatchPostFileEntry In Me
            ' When reading with no settings file, each entry is reset to unacceptable with an empty comment.
            If ReadOrWrite = "WRITE" OrElse File.Exists(iFilePath) Then
                ' Keys are the file name plus a dot, so entries with the same file name share
                ' keys.
                Dim iName As String = iBatchPostFileEntry.FileName + "."
                iBatchPostFileEntry.Acceptable.All.LineIO(iName + "Acceptable", False)
                LineIO(iName + "Comment", iBatchPostFileEntry.Comment, " ")
            Else
                iBatchPostFileEntry.Acceptable.Value = False
                iBatchPostFileEntry.Comment = ""
            End If
        Next

        If ReadOrWrite = "WRITE" Then 'write to file
            FileIOWriter(iFilePath)
        End If
    End Sub

    Public Overrides Sub Validate()
        For Each iBatchPostFileEntry As BatchPostFileEntry In Me
            iBatchPostFileEntry.Validate()
        Next
    End Sub
End Class
