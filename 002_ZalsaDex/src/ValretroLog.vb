Imports System.IO
Imports ZalsaDex.Valretro_ApplicationInfo

Public Module ValretroLog
    Private ReadOnly Property ValretroLogFolderPath As String = AppInfo.AppPath & "\Log\"
    ''' <summary>
    ''' Evaluated once when the module is first used, so the timestamp stays fixed and
    ''' ValretroLogResume appends to the same file that ValretroLogStart created.
    ''' </summary>
    Public ReadOnly Property ValretroLogFilePath As String = ValretroLogFolderPath & "\Mecalog " & Now.ToString("yyyy.MM.dd.HH.mm.ss") & ".txt"
    Private Property Writer As StreamWriter

    ''' <summary>
    ''' One slot, so only one WriteLineAsync is in flight at a time and lines do not interleave.
    ''' </summary>
    Private ReadOnly _fileLock As New System.Threading.SemaphoreSlim(1)

    ''' <summary>
    ''' Call completed before any logging values have been returned.
    ''' </summary>
    Public Sub ValretroLogStart()
        Try
            System.IO.Directory.CreateDirectory(ValretroLogFolderPath)

            'Need to overwrite existing log areas.
            Writer = File.CreateText(ValretroLogFilePath)
            'Writes meta information first before other values.
            ValretroLogAppend("ValretroLogStart: " & Now.ToString)
            ValretroLogAppend("AppName: " & AppInfo.WindowTitleVersion(AppInfo.Name))
            ValretroLogAppend("AppPath: " & AppInfo.AppPath)
            ValretroLogAppend("ExePath: " & Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location))
            ' skip is False, so this writes an empty separator line.
            ValretroLogAppend("", False)

            ValretroLogAppend(MathNet.Numerics.Control.Describe)

        Catch ex As IOException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Call New ValretroLog that was completed after a ValretroLogStop was completed.
    ''' </summary>
    Public Sub ValretroLogResume()
        Try
            ' AppendText keeps earlier content, while CreateText in ValretroLogStart truncates the
            ' file.
            Writer = File.AppendText(ValretroLogFilePath)
            ValretroLogAppend("ValretroLogResume: " & Now.ToString)
        Catch ex As IOException
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stop the existing log file and close the writer.
    ''' </summary>
    Public Sub ValretroLogStop()
        Try
            'Writes close of File.
            '_fileLock is taken after the appends queued before it, so they finish before the close.
            ValretroLogAppend("ValretroLogStop: " & Now.ToString)
            WaitPumping(_fileLock.WaitAsync())
            Try
                Writer.Close()
                Writer.Dispose()
            Finally
                _fileLock.Release()
            End Try
            DirectoryCleanup(ValretroLogFolderPath)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Blocks until the task completes, pumping the dispatcher when called on the UI thread.
    ''' </summary>
    Private Sub WaitPumping(ByVal task As System.Threading.Tasks.Task)
        Dim app = System.Windows.Application.Current
        If app IsNot Nothing AndAlso app.Dispatcher.CheckAccess() Then
            Dim frame As New System.Windows.Threading.DispatcherFrame()
            task.ContinueWith(Sub(t) frame.Continue = False, System.Threading.Tasks.TaskScheduler.Default)
            System.Windows.Threading.Dispatcher.PushFrame(frame)
        Else
            task.Wait()
        End If
    End Sub


    Public Sub ValretroLogSave(ByVal textString As String)
        ValretroLogAppend(textString)
        ' Closing and reopening the writer pushes everything appended so far to disk.
        ValretroLogStop()
        ValretroLogResume()
    End Sub

    ''' <summary>
    ''' Append a text String to the already created file.
    ''' </summary>
    ''' <param name="textString"></param>
    Public Async Sub ValretroLogAppend(ByVal textString As String, Optional ByVal skip As Boolean = False)

        If skip = True Then
            'Skip
        Else
            Try
                ' Calls made before ValretroLogStart are dropped without error.
                If Writer IsNot Nothing Then
                    Await _fileLock.WaitAsync()
                    Try
                        ' The write starts on the WPF UI thread and is awaited before the slot is
                        ' released. Without a current Application the call throws and the line is
                        ' lost.
                        Await System.Windows.Application.Current.Dispatcher.Invoke(Function() Writer.WriteLineAsync(textString))
                    Finally
                        _fileLock.Release()
                    End Try
                End If
            Catch ex As IOException
            Catch ex As Exception
            End Try
        End If
    End Sub


End Module
