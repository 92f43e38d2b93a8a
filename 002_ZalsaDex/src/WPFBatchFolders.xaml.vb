' A dialog where the user picks the source and destination folders for a batch run and sets batch
' options that are stored in shared state elsewhere. LaunchForm fills the text boxes, shows the
' window modally, then passes the two paths and a validity flag back through its ByRef arguments.
' Start_Click is the only place that checks the folders, saves both paths to the settings store
' and marks the input valid before closing. The checkbox handlers copy their state into shared
' flags as soon as it changes.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Ookii.Dialogs.Wpf

Public Class WPFBatchFolders
    Private Structure BatchTool
        ''' <summary>
        ''' Both paths are stored under this one category. Only Destination is read back in
        ''' ReadPathFile; the source box is filled from GetSourceFolder instead.
        ''' </summary>
        Private Shared ReadOnly Category As String = "BatchTool"
        Public Shared ReadOnly Source As New Setting(Category, "SourcePath", "")
        Public Shared ReadOnly Destination As New Setting(Category, "DestinationPath", "")
    End Structure

    Private Property InputIsValid As Boolean

    ''' <summary>
    ''' ShowDialog blocks until the window closes, so the outputs hold the boxes' final text.
    ''' validInput is True only when Start_Click passed every check; otherwise it keeps the
    ''' property's default of False.
    ''' </summary>
    Public Sub LaunchForm(ByRef folderSource As String, ByRef folderDestination As String, ByRef validInput As Boolean)
        ReadPathFile()
        ShowDialog()

        folderSource = Source.Text
        folderDestination = Destination.Text
        validInput = InputIsValid
    End Sub
    Private Sub SetDestination_Click(sender As Object, e As RoutedEventArgs) Handles SetDestination.Click
        ' The browser opens at the folder currently typed in the box. The path it reports
        ' afterwards replaces the box text, which also reruns the validation colouring.
        Dim Dialog As New VistaFolderBrowserDialog With {.SelectedPath = Destination.Text}
        Dialog.ShowDialog()
        Destination.Text = Dialog.SelectedPath
    End Sub
    Private Sub SetSource_Click(sender As Object, e As RoutedEventArgs) Handles SetSource.Click
        Dim Dialog As New VistaFolderBrowserDialog With {.SelectedPath = Source.Text}
        Dialog.ShowDialog()
        Source.Text = Dialog.SelectedPath
    End Sub

    Private Sub ReadPathFile()
        ' If reading fails, the exception is swallowed and the boxes keep whatever text they
        ' already had.
        Try
            Dim srcFolder = GetSourceFolder()
            ' Only the QualaTia application adds a subfolder, picked by IsLiftSys.
            If Valretro_ApplicationInfo.AppInfo.Name = "QualaTia" Then
                ' For example, a source folder of C:\Data becomes C:\Data\LiftSys when IsLiftSys
                ' is set and C:\Data\Lug otherwise.
                If IsLiftSys Then srcFolder = $"{GetSourceFolder()}\LiftSys" Else srcFolder = $"{GetSourceFolder()}\Lug"
            End If
            Source.Text = srcFolder
            Destination.Text = BatchTool.Destination.Value.ToString
        Catch ex As Exception
        End Try
    End Sub

    Private Sub WritePathFile()
        Try
            BatchTool.Source.Value = Source.Text
            BatchTool.Destination.Value = Destination.Text
            ' This saves the whole settings store, not just these two values. A failure here is
            ' ignored, and Start_Click still marks the input valid and closes.
            Settings.SaveXML()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Start_Click(sender As Object, e As RoutedEventArgs) Handles Start.Click
        ' The paths are compared as plain strings, so two that differ only in letter case or a
        ' trailing slash pass this check.
        If Source.Text = Destination.Text Then
            ValretroBox.Show("The source and destination Locations need to be different.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End If
        Dim dirSource As DirectoryInfo = New DirectoryInfo(Source.Text)
        If dirSource.Exists = False Then
            ValretroBox.Show($"The Source folder doesn't exist, try again: {Environment.NewLine} {Source.Text}", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End If

        Dim dirDest As DirectoryInfo = Nothing
        Try
            ' Creates the destination and any missing parent folders, and does nothing if it
            ' already exists. An invalid path throws, leaving dirDest as Nothing, which the next
            ' check reports.
            Dim newFolderDest = Directory.CreateDirectory(Destination.Text)
            dirDest = New DirectoryInfo(Destination.Text)
        Catch ex As Exception
        End Try
        If dirDest Is Nothing OrElse dirDest.Exists = False Then
            ValretroBox.Show($"The Destination folder is invalid, try again:  {Environment.NewLine} {Destination.Text}", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End If
        ' The paths are saved only after every check has passed, so a rejected attempt never
        ' overwrites the stored settings.
        WritePathFile()
        InputIsValid = True
        Close()
    End Sub
    ''' <summary>
    ''' Either box changing rechecks both, so both colours stay in step with what is on disk.
    ''' </summary>
    Private Sub SourceDestination_TextChanged(sender As Object, e As TextChangedEventArgs) Handles Source.TextChanged, Destination.TextChanged
        DirectoryTextBoxValidation(Source)
        DirectoryTextBoxValidation(Destination)
    End Sub
    ''' <summary>
    ''' Colours the box light coral with a tooltip when the typed folder does not exist, and resets
    ''' it to white when it does. An empty box counts as missing.
    ''' </summary>
    Private Shared Sub DirectoryTextBoxValidation(ByRef pathTextBox As TextBox)

        If IO.Directory.Exists(pathTextBox.Text) Then
            pathTextBox.Background = Media.Brushes.White
            pathTextBox.ToolTip = Nothing

        Else
            pathTextBox.Background = Media.Brushes.LightCoral
            pathTextBox.ToolTip = "Directory Does Not Exist"


        End If
    End Sub
    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        ' The checked and unchecked handlers both copy the current state, so the shared flag
        ' always mirrors the box.
        Valretro_ApplicationInfo.ContinueBatchProcess = ChkContinueBatchProcess.IsChecked
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        Valretro_ApplicationInfo.ContinueBatchProcess = ChkContinueBatchProcess.IsChecked
    End Sub
    Private Sub FastBatch_Checked(sender As Object, e As RoutedEventArgs) Handles FastBatch.Checked
        BatchTools.IsFastBatch = FastBatch.IsChecked
    End Sub
    Private Sub FastBatch_Unchecked(sender As Object, e As RoutedEventArgs) Handles FastBatch.Unchecked
        BatchTools.IsFastBatch = FastBatch.IsChecked
    End Sub
    Private Sub ChkBatchLiftAnalysis_Checked(sender As Object, e As RoutedEventArgs) Handles ChkBatchLiftAnalysis.Checked
        IsLiftAnalysis = ChkBatchLiftAnalysis.IsChecked
    End Sub

    Private Sub ChkBatchLiftAnalysis_Unchecked(sender As Object, e As RoutedEventArgs) Handles ChkBatchLiftAnalysis.Unchecked
        IsLiftAnalysis = ChkBatchLiftAnalysis.IsChecked
    End Sub
    Private Shared BatchSameVersionFileIOUpdater As Boolean
    ''' <summary>
    ''' Shared, so other code can read it without an instance of the dialog. It is true only while
    ''' the repeat-last-version box is ticked and a batch process is running.
    ''' </summary>
    Public Shared ReadOnly Property BatchFileIOUpdater
        Get
            Return BatchSameVersionFileIOUpdater AndAlso BatchTools.IsBatchProcess
        End Get
    End Property
    ''' <summary>
    ''' One handler serves both events and stores the box state in the shared field that
    ''' BatchFileIOUpdater reads.
    ''' </summary>
    Private Sub ChkFileIOUpdaterRepeatLastVersion_Checked(sender As Object, e As RoutedEventArgs) Handles ChkFileIOUpdaterRepeatLastVersion.Checked, ChkFileIOUpdaterRepeatLastVersion.Unchecked
        BatchSameVersionFileIOUpdater = ChkFileIOUpdaterRepeatLastVersion.IsChecked
    End Sub
End Class
