' Tracks the current working file of a desktop app and runs its open, save, save-as, new and
' startup-load flows around callbacks supplied by the caller. CurrentFileName is the shared state:
' dialogs and startup logic set it first and only then invoke the parameterless load or save
' callback, so those callbacks can reach the target path only through this property. At startup, a
' matching command-line argument is tried first, then the path remembered in the settings store,
' then a path read from an older text file. Window size and position are stored in the same
' settings store and pulled back onto a visible screen when restored.
Option Strict Off

Partial Public Class FileIOUpdater

    Private Delegate Function NewValueDelegate(oldValue As String) As String

    Public Delegate Sub FileIOUpdaterDelegate()

End Class
''' <summary>
''' List all files within Assembly to be for Save/Load
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class LineIOValues
    Inherits System.Attribute

    Public Name As String
    Public DevaultValue As Object

    ''' <summary>
    ''' Both values are stored exactly as passed. Attribute arguments must be compile-time
    ''' constants, so the default value can only be a constant type.
    ''' </summary>
    Public Sub New(ByVal _Name As String, ByVal _DevaultValue As Object)
        Name = _Name
        DevaultValue = _DevaultValue
    End Sub

End Class
Public Module FileMgmt

    ''' <summary>
    ''' 1 - File that got either read or write
    ''' </summary>
    Public Delegate Sub DelegateFileIOTop(ByVal ReadOrWrite1 As String)
    Public Delegate Sub DelegateSaveAsFile()

#Region "File Location Management"

#Region "Screen Size Management"

    ''' <summary>
    ''' Writes five keys named after the window into the "WindowSizes" section and saves them to
    ''' disk at once. CStr on the WindowState enum stores its number, which WindowStateLoad parses
    ''' back with CInt.
    ''' </summary>
    Public Sub WindowSizeSave(ByVal current As System.Windows.Window, ByVal name As String)
        Settings.Value("WindowSizes", name & ".Width") = CStr(current.Width)
        Settings.Value("WindowSizes", name & ".Height") = CStr(current.Height)
        Settings.Value("WindowSizes", name & ".Top") = CStr(current.Top)
        Settings.Value("WindowSizes", name & ".Left") = CStr(current.Left)
        Settings.Value("WindowSizes", name & ".State") = CStr(current.WindowState)
        Settings.SaveXML()
    End Sub

    ''' <summary>
    ''' Restores the saved bounds. A missing width or height falls back to the given default, and a
    ''' missing position falls back to 0,0. Screen.FromRectangle picks the screen that the saved
    ''' rectangle mostly overlaps, and the bounds are then fitted into that screen's working area.
    ''' </summary>
    Public Sub WindowSizeLoad(ByVal current As System.Windows.Window, ByVal name As String, ByVal defaultWidth As Integer, ByVal defaultHeight As Integer)
        Dim pHeight As Double = CDbl(Settings.Value("WindowSizes", name & ".Height", CStr(defaultHeight)))
        Dim pWidth As Double = CDbl(Settings.Value("WindowSizes", name & ".Width", CStr(defaultWidth)))
        Dim pLeft As Double = CDbl(Settings.Value("WindowSizes", name & ".Left", CStr(0)))
        Dim pTop As Double = CDbl(Settings.Value("WindowSizes", name & ".Top", CStr(0)))
        Dim pRight As Double = pLeft + pWidth
        Dim pBottom As Double = pTop + pHeight

        Dim screenPointedto As System.Windows.Forms.Screen
        Dim screenArea As System.Drawing.Rectangle = New System.Drawing.Rectangle(CInt(pLeft), CInt(pTop), CInt(pWidth), CInt(pHeight))
        screenPointedto = Windows.Forms.Screen.FromRectangle(screenArea)
        Dim screenRectangle As System.Drawing.Rectangle = screenPointedto.WorkingArea

        ' The size is shrunk to the working area before any edge is moved, so the later shifts can
        ' always make the window fit.
        If pWidth > screenRectangle.Width Then
            pWidth = screenRectangle.Width
            pRight = pLeft + pWidth
        End If

        If pHeight > screenRectangle.Height Then
            pHeight = screenRectangle.Height
            pBottom = pTop + pHeight
        End If

        If pBottom > screenRectangle.Bottom Then
            pBottom = screenRectangle.Bottom
            pTop = pBottom - pHeight
        End If

        ' The top and left checks run after the bottom and right checks, so the top-left edge
        ' wins. Example: working area 0..1920 wide, saved left 1800 and width 400 gives right
        ' 2200, which is shifted to right 1920 and left 1520.
        If pTop < screenRectangle.Top Then
            pTop = screenRectangle.Top
            pBottom = pTop + pHeight
        End If

        If pRight > screenRectangle.Right Then
            pRight = screenRectangle.Right
            pLeft = pRight - pWidth
        End If

        If pLeft < screenRectangle.Left Then
            pLeft = screenRectangle.Left
            pRight = pLeft + pWidth
        End If

        current.Height = pBottom - pTop
        current.Width = pRight - pLeft
        current.Left = pLeft
        current.Top = pTop
    End Sub

    Public Sub WindowStateLoad(ByVal current As System.Windows.Window, ByVal name As String)
        ' If nothing was saved, the default 2 gives WindowState.Maximized. The parsed integer is
        ' assigned to the enum, which Option Strict Off allows.
        current.WindowState = CInt(Settings.Value("WindowSizes", name & ".State", CStr(2)))
    End Sub

#End Region

    ''' <summary>
    ''' Shared by every routine in this module. A blank value means no file is currently chosen.
    ''' </summary>
    Public Property CurrentFileName As String

    Public Sub DefaultFileSave(ByVal fileName As String, ByVal fileExtension As String, ByVal settingName As String, ByVal saveAsFile As DelegateSaveAsFile, fileIOTop As DelegateFileIOTop)
        Try
            ' A blank name only triggers save-as. The same parameter is still blank at the next
            ' check, so the method then returns without writing anything itself.
            If IsBlank(fileName) Then
                'User has hit cancel button
                saveAsFile.Invoke()
            End If

            If IsBlank(fileName) OrElse fileName = fileExtension Then
                'either cancel was selected in the window
                Exit Sub
            End If

            ' CurrentFileName is set before the write so the callback writes to the new name. If
            ' the write throws, the old name is restored, the setting is left alone and the error
            ' is shown.
            Dim previousFileName As String = CurrentFileName
            CurrentFileName = fileName
            Try
                fileIOTop.Invoke("WRITE")
            Catch
                CurrentFileName = previousFileName
                Throw
            End Try

            ' The setting is updated only after the write returns, so the remembered path never
            ' points at a save that failed.
            DefaultFileSettingSave(settingName)
        Catch ex As Exception
            ' Any error, including the one rethrown from the write, is shown to the user and does
            ' not reach the caller.
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub DefaultFileSettingSave(ByVal title As String)
        ' This section and key are the ones DefaultFileLoadOrNew reads back at startup.
        Settings.Value("ValretroLibraryGeneral", title) = CurrentFileName
        Settings.SaveXML()
    End Sub

    ''' <summary>
    ''' Any exception from the path check counts as a missing file.
    ''' </summary>
    Private Function TestFileExist() As Boolean
        Try
            If IsNotBlank(CurrentFileName) AndAlso System.IO.File.Exists(CurrentFileName) Then Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Upon Initializing, if the file currently set exists, just load it, otherwise load the default file if it exists, otherwise create a new file
    ''' </summary>
    Public Sub DefaultFileLoadOrNew(Optional title As String = "DefaultFile", Optional fileName As String = "DefaultFileInfo.ini", Optional loadFile As Action = Nothing, Optional newFile As Action = Nothing)
        ' A file that is already set and present wins over the remembered setting.
        If TestFileExist() Then
            FileLoadOrNew(loadFile, newFile)
        Else
            ' Otherwise the name is replaced by the remembered path. The older text file is
            ' consulted only when no path was remembered.
            CurrentFileName = Settings.Value("ValretroLibraryGeneral", title)
            If IsBlank(CurrentFileName) Then GetDefaultFileOld(title, fileName)

            FileLoadOrNew(loadFile, newFile)
        End If
    End Sub

    Public Sub FileLoadOrNew(Optional loadFile As Action = Nothing, Optional newFile As Action = Nothing)
        If TestFileExist() Then
            'Load Default File
            loadFile?.Invoke()
        Else
            ' The name is cleared after logging, so the new-file callback starts with no target.
            ValretroLogAppend($"LoadDefaultFile : File Name is blank or does not exist: {CurrentFileName}", False)
            CurrentFileName = ""
            newFile?.Invoke()
        End If
    End Sub

    Private Sub GetDefaultFileOld(ByVal title As String, fileName As String)

        ' The older file's location is looked up by the fileName key.
        Dim TempDefaultFileName As String = Valretro_ApplicationInfo.AppInfo.Item(fileName)

        Try
            If System.IO.File.Exists(TempDefaultFileName) Then
                Dim tempFile As String = System.IO.File.ReadAllText(TempDefaultFileName)
                Dim InvalidChars() As Char = System.IO.Path.GetInvalidPathChars()
                ' The file's text is the path. Splitting on invalid path characters and joining
                ' the pieces removes them, such as control characters like a trailing line break:
                ' "C:\a\b.dex" plus CR LF becomes "C:\a\b.dex".
                CurrentFileName = String.Concat(tempFile.Split(InvalidChars))
            End If

            ' The path is copied into the settings only if it points at an existing file.
            ' Otherwise the name stays as read and FileLoadOrNew will clear it.
            If System.IO.File.Exists(CurrentFileName) Then
                DefaultFileSettingSave(title)
            End If
        Catch ex As Exception
            ' Errors are only logged, and CurrentFileName keeps whatever value it had reached.
            ValretroLogAppend($"GetDefaultFileOld : Error while loading the Default File Location: {TempDefaultFileName}", False)
        End Try

    End Sub

#End Region

    Public Sub GetStartFile(ByVal extension As String)
        Try
            ' The first argument whose extension matches, ignoring case, and that exists on disk
            ' is taken. The first element of the array is the program's own path.
            CurrentFileName = Environment.GetCommandLineArgs.FirstOrDefault(Function(x) x.ToLower.EndsWith(extension.ToLower) AndAlso IO.File.Exists(x), "")
        Catch ex As Exception
            ValretroLogAppend("GetOutsideFile: Error while reading file.", False)
            CurrentFileName = ""
        End Try

        If IsBlank(CurrentFileName) Then
            ' No callbacks are passed here, so this call only resolves or clears CurrentFileName.
            ' Nothing is loaded and no new file is created.
            DefaultFileLoadOrNew()
        End If
    End Sub

    Public Sub OpenFile(ByVal ext As String, ByVal filter As String, loadFile As Action)
        ' A name with no backslash has no usable folder, so the configured path is used instead.
        Dim path As String = If(Not IsBlank(CurrentFileName) AndAlso CurrentFileName.Contains("\"), IO.Path.GetDirectoryName(CurrentFileName), MasterPathSettings.PathSettings.SelectedPath)

        Dim Open1 As New Windows.Forms.OpenFileDialog With {
            .InitialDirectory = path,
            .CheckFileExists = True,
            .DefaultExt = ext,
            .FileName = String.Format("*.{0}", ext),
            .Filter = String.Format("{0}|*.{1}", filter, ext),
            .FilterIndex = 1
        }

        ' Only Cancel aborts. Any other dialog result goes on to the validity check.
        If Open1.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The name is replaced only after the check passes, so an invalid pick leaves the current
        ' file unchanged.
        If FileExists(Open1.FileName) Then
            CurrentFileName = Open1.FileName
            loadFile.Invoke()
        Else
            ValretroBox.Show(String.Format("Selected File {0} is not valid", Open1.FileName), "Invalid File", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        End If

    End Sub

    Public Sub SaveFileMaster(saveFileNew As Action, saveAsFile As Action)
        Try
            If FileExists(CurrentFileName) Then
                saveFileNew()
            Else
                saveAsFile.Invoke()
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    Public Sub SaveAsFileMaster(ByVal ext As String, ByVal filter As String, saveFile As Action)
        Try
            Dim path As String = If(Not IsBlank(CurrentFileName) AndAlso CurrentFileName.Contains("\"), IO.Path.GetDirectoryName(CurrentFileName), MasterPathSettings.PathSettings.SelectedPath)
            ' Suggests the current file name, or a "*.ext" pattern when there is no usable current
            ' path.
            Dim name As String = If(Not IsBlank(CurrentFileName) AndAlso CurrentFileName.Contains("\"), IO.Path.GetFileName(CurrentFileName), String.Format("*.{0}", ext))

            Dim mySaveFileDialog As Windows.Forms.SaveFileDialog = New Windows.Forms.SaveFileDialog With {
                .DefaultExt = ext,
                .FileName = name,
                .InitialDirectory = path,
                .Filter = String.Format("{0}|*.{1}", filter, ext),
                .FilterIndex = 1
            }

            Dim result As Windows.Forms.DialogResult = mySaveFileDialog.ShowDialog

            If result = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' A name still equal to the pattern is treated as a cancel, and CurrentFileName is
            ' left untouched.
            If mySaveFileDialog.FileName <> String.Format("*.{0}", ext) Then
                CurrentFileName = mySaveFileDialog.FileName
                saveFile.Invoke()
            Else
                'Cancel was selected in the window
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Yes saves to the current name if it passes FilenameIsOK and otherwise goes through save-as.
    ''' The name is cleared whatever the answer, even if save-as is cancelled.
    ''' </summary>
    Public Sub NewFileSave(fileIOTop As Action(Of String), saveAsFile As Action)

        Dim response = ValretroBox.Show("Do you want to save your project before proceeding?", $"{Valretro_ApplicationInfo.AppInfo.Name} - Save Project?", Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")

        If response = Windows.MessageBoxResult.Yes Then
            If FilenameIsOK(CurrentFileName) Then
                fileIOTop.Invoke("WRITE")
            Else
                saveAsFile.Invoke()
            End If
        End If

        'Empty the CurrentFileName
        CurrentFileName = ""

    End Sub

    ''' <summary>
    ''' Return true if the file otherwise false
    ''' </summary>
    Public Function FilenameIsOK(ByVal fileName As String) As Boolean
        'File name cannot be more than 260 character long
        If fileName Is Nothing Then Return False
        If fileName.Count > 260 Then Return False
        ' Names of four characters or fewer are rejected: "a.db" fails, while "ab.db" passes.
        If fileName.Count <= 4 Then Return False
        ' Rejects dialog patterns such as "*.dex".
        If CStr(fileName.First) = "*" Then Return False

        'Check for invalid name
        Dim fileNameNoPath As String = IO.Path.GetFileName(fileName)
        Dim PathNoFileName As String = IO.Path.GetDirectoryName(fileName)
        ' The file part and the folder part are checked against different character sets, because
        ' a path may contain characters, such as the backslash, that a file name may not.
        If fileNameNoPath.Intersect(IO.Path.GetInvalidFileNameChars()).Any Then Return False
        If PathNoFileName.Intersect(IO.Path.GetInvalidPathChars()).Any Then Return False

        'Check for existence
        If IO.File.Exists(fileName) Then Return True

        'Check if you can actually save to that name, doesn't work if you check in a different location than where you save the file
        Try
            ' This probe creates the file and then deletes it. Any failure, such as a missing
            ' folder or denied access, makes the name invalid.
            IO.File.WriteAllText(fileName, "FileNameIsOk")
            IO.File.Delete(fileName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Module
