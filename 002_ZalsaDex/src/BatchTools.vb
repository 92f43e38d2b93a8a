' Runs an analysis over every file that matches a search pattern in a source folder tree. Each
' matching file is copied into a mirrored destination tree, and after its run it is moved into a
' Processed or Failed subfolder. BatchToolProcess is the entry point: it gates on the master user,
' optionally shows the folder dialog, and then calls the recursive BatchToolProcessInternal. That
' routine adds to the passed and failed counts by reference and adds each folder's elapsed time to
' TotalBatchTime. The work on each file is done by the BatchPerformAnalysis delegate, and
' IsBatchProcessPassed is read after each call to pick where the file goes. The PDF helpers write
' a report either beside the file or into the Output folder that the same flag selects.
Imports System.IO
Imports System.Linq
Imports System.Windows

Public Module BatchTools

    Public Property IsBatchProcess As Boolean = False
    Public Property IsBatchProcessPassed As Boolean = True
    Public Property IsFastBatch As Boolean = False      ' When listing all file to run, if False grab all files, if True, grab files in list.
    Public Property TotalBatchTime As TimeSpan
    ''' <summary>
    ''' Called with the full path of each copied file in the destination folder; it must be assigned
    ''' before any folder with matching files is processed.
    ''' </summary>
    Public BatchPerformAnalysis As Action(Of String)


    ''' <summary>
    ''' Root source folder, kept so that fast-batch mode reads fastbatch_list.txt from the root even
    ''' while the recursion is working in a subfolder.
    ''' </summary>
    Private OriginalBatchSource As String

    Public Sub BatchToolProcess(fileExtension As String, Optional IsBatchAutomation As Boolean = False, Optional BatchSourcePath As String = "", Optional BatchDestinationPath As String = "")

        ' Utility Used to execute all files in a specific folder.
        If Not Valretro_ApplicationInfo.IsValretroMasterUser Then Exit Sub

        ' Saved here and restored after the run, because the per-file analyses may change the
        ' current file name.
        Dim CurrentFileName As String = FileMgmt.CurrentFileName

        Dim Cancel As Boolean = False
        Dim BatchSettings As WPFBatchFolders = New WPFBatchFolders()

        If Not IsBatchAutomation Then
            BatchSettings.LaunchForm(BatchSourcePath, BatchDestinationPath, Cancel)
            ' Going by this check, the batch goes on only when LaunchForm leaves Cancel as True; a
            ' False value ends the call before any file is touched.
            If Not Cancel Then Exit Sub
        End If


        Dim filesPassed As Integer = 0
        Dim filesFailed As Integer = 0

        OriginalBatchSource = BatchSourcePath
        TotalBatchTime = TimeSpan.Zero

        BatchToolProcessInternal(fileExtension, BatchSourcePath, BatchDestinationPath, filesPassed, filesFailed)

        ' Days are dropped from the display: a total of 1:05:09 shows as "01:05:09", while 1 day
        ' and 2 hours shows only "02:00:00".
        Dim BatchTimeDisplay As String = String.Format("{0:D2}:{1:D2}:{2:D2}", TotalBatchTime.Hours, TotalBatchTime.Minutes, TotalBatchTime.Seconds)


        If Not IsBatchAutomation Then
            Dim Msg As String = $"All {fileExtension} files executed in folder: {System.Environment.NewLine}{BatchDestinationPath}{System.Environment.NewLine}{System.Environment.NewLine}    Number of Files Passed = {filesPassed}{System.Environment.NewLine}{System.Environment.NewLine}    Number of Files Failed = {filesFailed}{System.Environment.NewLine}{System.Environment.NewLine}  Total Time: {BatchTimeDisplay}"
            ValretroBox.Show(Msg, "The Batch Process is Complete", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If

        FileMgmt.CurrentFileName = CurrentFileName

        ' Turn flag back to False so hydraulics and other programs do not print while running normally.
        IsBatchProcess = False
    End Sub

    ''' <summary>
    ''' Depth-first: every subfolder is handled before the folder's own files. Each call has its own
    ''' Try, so an error in one subfolder is logged there and its parent and sibling folders still
    ''' run.
    ''' </summary>
    Private Sub BatchToolProcessInternal(fileExtension As String, BatchSourcePath As String, BatchDestinationPath As String, ByRef passedCount As Integer, ByRef failedCount As Integer)
        Try

            Dim di As DirectoryInfo = New DirectoryInfo(BatchSourcePath)
            Dim diarSubFolders() As DirectoryInfo = di.GetDirectories()

            ' Recursive call.
            For Each subDirectory In diarSubFolders
                ' A source subfolder named "Processed" maps onto the same destination; for example
                ' C:\In\Processed still writes to Dest, while C:\In\A writes to Dest\A.
                Dim NewBatchDestinationPath As String = BatchDestinationPath & If(subDirectory.Name = "Processed", "", $"\{ subDirectory.Name }")
                BatchToolProcessInternal(fileExtension, $"{BatchSourcePath}\{ subDirectory.Name }", NewBatchDestinationPath, passedCount, failedCount)
            Next

            Dim DirectoryInfo1 As DirectoryInfo = New DirectoryInfo(BatchSourcePath)
            Dim filesToRun() As FileInfo


            If Not IsFastBatch Then
                ' fileExtension is used as a search pattern here, so it needs a wildcard form such
                ' as "*.ext".
                filesToRun = DirectoryInfo1.GetFiles(fileExtension)
            Else
                ' Fast batch mode = filter to pre-determined list of source files 
                Dim listFilePath As String = Path.Combine(OriginalBatchSource, "fastbatch_list.txt")

                ' Names are trimmed and blank lines are dropped; a missing list file throws and
                ' ends this folder through the Catch below.
                Dim listFileNames As List(Of String) = File.ReadAllLines(listFilePath) _
                    .Select(Function(x) x.Trim()) _
                    .Where(Function(x) Not String.IsNullOrWhiteSpace(x)) _
                    .ToList()

                ' Names are resolved against the current folder, and names not found there are
                ' skipped, so one list serves every subfolder. The extension filter is applied
                ' later, when the destination is re-listed.
                filesToRun = listFileNames.
                          Select(Function(n) New FileInfo(Path.Combine(BatchSourcePath, n))).
                          Where(Function(f) f.Exists).
                          ToArray()
            End If


            If filesToRun.HasItems Then
                Directory.CreateDirectory(BatchDestinationPath)
                Dim startTime = Now()
                Dim di2 As DirectoryInfo = New DirectoryInfo(BatchDestinationPath)
                Dim fList() As FileInfo = di2.GetFiles("*.*")

                Dim FailedDirectory As String = $"{BatchDestinationPath}\Failed"
                Dim ProcessedDirectory As String = $"{BatchDestinationPath}\Processed"

                ' A fresh run removes every non-.txt file from the destination and deletes the old
                ' Processed and Failed trees. A continued run keeps the earlier results.
                If Valretro_ApplicationInfo.ContinueBatchProcess = False Then
                    For Each fi As FileInfo In fList
                        If fi.Extension <> ".txt" Then fi.Delete()
                    Next

                    If Directory.Exists(ProcessedDirectory) Then Directory.Delete(ProcessedDirectory, True)
                    If Directory.Exists(FailedDirectory) Then Directory.Delete(FailedDirectory, True)

                End If

                Directory.CreateDirectory(ProcessedDirectory)
                Directory.CreateDirectory(FailedDirectory)

                System.Threading.Thread.Sleep(250)

                Directory.CreateDirectory(FailedDirectory & "\Output")
                Directory.CreateDirectory(ProcessedDirectory & "\Output")

                ' Only a fresh run copies the sources; a continued run works on whatever is still
                ' left in the destination root.
                If Valretro_ApplicationInfo.ContinueBatchProcess = False Then
                    For Each fi As FileInfo In filesToRun
                        fi.CopyTo(BatchDestinationPath & "\" & fi.Name)
                    Next
                End If

                DirectoryInfo1 = New DirectoryInfo(BatchDestinationPath)
                ' The folder is re-listed from the destination so that the analysis runs on the
                ' copies. On a resumed run, files already moved to Processed or Failed are no
                ' longer in the root, so they are not run again.
                filesToRun = DirectoryInfo1.GetFiles(fileExtension)


                GC.Collect()
                GC.WaitForPendingFinalizers()

                ' The flag stays True through every recursive call and is cleared only when
                ' BatchToolProcess finishes.
                IsBatchProcess = True

                Dim fileNumber As Integer = 0
                For Each fi As FileInfo In filesToRun
                    fileNumber += 1
                    Dim startTimeFile = Now()
                    BatchPerformAnalysis.Invoke(fi.FullName)
                    ' Nothing here resets the flag between files, so each outcome is whatever
                    ' value the flag holds after the delegate returns.
                    If IsBatchProcessPassed Then
                        passedCount += 1
                        File.Move(fi.FullName, ProcessedDirectory & "\" & fi.Name)
                    Else
                        File.Move(fi.FullName, FailedDirectory & "\" & fi.Name)
                        failedCount += 1
                    End If

                Next

                ' Wall-clock time for this folder, including cleanup and copying; totals from
                ' subfolders are added by their own calls.
                TotalBatchTime += Now() - startTime
            End If
        Catch ex As Exception
            ' Any failure in this folder, such as reading the list, copying or moving, stops the
            ' rest of this folder. Counts gathered before it are kept, and the log text is the
            ' same whatever failed.
            ValretroLogAppend("Error while moving file(s) to processed folder.", False)
            WPFError.ShowMessage(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Derives the Output folder from the file's path. For example, D:\Out\A\Processed\x.dat gives
    ''' D:\Out\A and then D:\Out\A\Processed\Output\x.PDF, or ...\Failed\Output\x.PDF when the flag
    ''' is False. Every "\Processed" and "\Failed" anywhere in the path is removed.
    ''' </summary>
    Private Sub GeneratePDFReport(fileName1 As String, output As ClsOutput_Collection)
        Dim parentDirectory As String = Path.GetDirectoryName(fileName1)
        Dim parentDirectory2 As String = parentDirectory.Replace("\Processed", "").Replace("\Failed", "")
        Dim pdfOutputPath As String = Path.Combine(parentDirectory2, If(IsBatchProcessPassed, "Processed", "Failed"), "Output", $"{Path.GetFileNameWithoutExtension(fileName1)}.PDF")
        Dim doc = PDFMaker.CreateDocument()
        output.PDFAdd(doc, True)
        PDFMaker.Build(doc, pdfOutputPath)
    End Sub

    ''' <summary>
    ''' Writes the PDF beside the input with only the extension changed, so x.dat becomes x.PDF.
    ''' Errors are swallowed, and only the master user gets a debugger break.
    ''' </summary>
    Public Sub GeneratePDFReport2(fileName1 As String, output As ClsOutput_Collection)
        Try
            Dim pdfOutputPath As String = Path.ChangeExtension(fileName1, ".PDF")
            Dim doc = PDFMaker.CreateDocument()
            output.PDFAdd(doc, True)
            PDFMaker.Build(doc, pdfOutputPath)
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        End Try
    End Sub

    ''' <summary>
    ''' Reached from outside because GeneratePDFReport is private; it uses the Processed or Failed
    ''' Output folder.
    ''' </summary>
    Sub GenerateReport(fileName1 As String, output As ClsOutput_Collection)
        GeneratePDFReport(fileName1, output)

    End Sub

    ''' <summary>
    ''' Writes the report beside the file through GeneratePDFReport2.
    ''' </summary>
    Sub GenerateReport2(fileName1 As String, output As ClsOutput_Collection)
        GeneratePDFReport2(fileName1, output)

    End Sub

End Module
