' Hosts the editor for a single lug model, shown in a 3D viewport beside parameter grids, and runs
' in one of two modes. LaunchForm starts it standalone from the analysis-type window and loads the
' default file or a new one. LaunchFormFromLift takes a lug from the lift system and hides the
' file menu and toolbar. Each time EyeshotLug.Lug is replaced, UpdateLugHandlers rewires its
' events and GridUCUpdate rebuilds the input grids, because the new object has no subscribers. The
' IsLiftSys flag, set at launch, decides where closing navigates to and whether saves warn that
' only this lug is written.
Imports System.Windows
Imports System.Windows.Input
Imports ZalsaDex
Imports ZalsaDex.PublicConst
Imports ZalsaDex.WPFUserInput
Partial Public Class WPFLug
    ''' <summary>
    ''' Routed command that only carries the Alt+M gesture; the CommandBinding added in the
    ''' constructor sends it to ValretroToolsShortcutPress.
    ''' </summary>
    Private ReadOnly Property NewCmd As RoutedCommand = New RoutedCommand()

    ''' <summary>
    ''' Wiring order matters: Eyeshot3D must be created and set up before the toolbar, settings and
    ''' layer panels are given it, and the recent-files menu and saved window size come last.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler SecurityLibrary.SecurityStatusChanged, AddressOf Setup_Demo

        ' Called directly once so the title and unit buttons are set at startup; afterwards it
        ' runs on each security status change.
        Setup_Demo()
        ' The Ctrl+Shift+F clipboard loader is hooked up only for master users, so other users
        ' never see that shortcut.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            AddHandler PreviewKeyDown, AddressOf MainWindow_PreviewKeyDown
        End If

        'Setup ToolTips
        MenuFile.ToolTip = "The File menu contains the basic file operations such as Opening, Saving and Printing."
        MenuFileNew.ToolTip = "Create a New file, which will erase the current data."
        MenuFileOpen.ToolTip = "Open an existing input file on your computer Or network.  You will need to navigate to the current folder on your commputer in order to find the file."
        MenuFileSave.ToolTip = "Save the current data to a file.  This will save using the current file name And file location, And if no file name has been defined then the user will be prompted to specify the file location And file name."
        MenuFileSaveAs.ToolTip = "Save the current data to a file, And the user will be prompted to specify the file location And file name."
        MenuFileSetCurrent.ToolTip = "This will save the current file as the default file.  This means that when the application Is launched, then this default file will be opened when the application Is started."
        MenuFileRecentFiles.ToolTip = "Provides a list of a few of the most recent files that have been accessed by the software.  This makes it convenient to access recent files which the user has utilized.  Please note that if those recent files or folders and deleted, renamed or moved, then the applicaiton won't be able to find this file when selected and a warning would be provided to the user indicating that the file is no longer available."
        MenuFileCompanyInfo.ToolTip = "Enter the information for the company performing the calculations.  This is saved globally and will be used each time the software is opened.  If this data is changed, it will be changed for all subsequent calculations.  It is included in the header of the output report. "
        MenuFileProjectInfo.ToolTip = "The project information is shown on the header of the output report."
        MenuFileExit.ToolTip = "Closes the application.  The user will be prompted to ask if they would like to save any changes made to the file."
        NewButton.ToolTip = "Create a New file, which will erase the current data."
        OpenButton.ToolTip = "Open an existing input file on your computer Or network.  You will need to navigate to the current folder on your commputer in order to find the file."
        SaveButton.ToolTip = "Save the current data to a file.  This will save using the current file name And file location, And if no file name has been defined then the user will be prompted to specify the file location And file name."


        'Add Save override for classes inheriting from WPFBaseControl
        SaveButtonHelper.AddSaveOverRide(Me)

        'Setup shortcut key which doesn't coincide with key strokes used in Eyeshot
        NewCmd.InputGestures.Add(New KeyGesture(Key.M, ModifierKeys.Alt))
        ' The gesture alone does nothing; this binding is what makes Alt+M run the toggle.
        CommandBindings.Add(New CommandBinding(NewCmd, AddressOf ValretroToolsShortcutPress))

        ' For other users the menu is left as it is here, and the shortcut cannot show it for them
        ' either.
        If Valretro_ApplicationInfo.IsValretroMasterUser = True Then
            ValretroToolsMenu.Visibility = Windows.Visibility.Visible
        End If

        'Setup Analysis form standarized buttons
        AddHandler EyeshotPanelAnalysis.OkMethod, AddressOf BtnOK_Click
        ' The panel's ReturnToLiftMethod goes to ReturnToLiftWindow, while its LiftMethod goes to
        ' ReturnToMainMenuWindow; Window_Closed detaches the same four handlers.
        AddHandler EyeshotPanelAnalysis.ReturnToLiftMethod, AddressOf ReturnToLiftWindow
        AddHandler EyeshotPanelAnalysis.AnalyzeLugMethod, AddressOf BtnAnalysis_Click
        AddHandler EyeshotPanelAnalysis.LiftMethod, AddressOf ReturnToMainMenuWindow


        'Add Lug Panel Analysis to the list of panel analysis items which need to be updated when the Analysis Type is Selected.
        FileMgmt.LugPanelAnalysis = EyeshotPanelAnalysis

        'Initialize Eyeshot
        Eyeshot3D.VPDesign.CreateControl()
        ' CreateControl runs first so the viewport exists before EyeShotSetup configures it.
        EyeshotLug.EyeShotSetup(Eyeshot3D)

        'Setup the multiple Eyeshot Tabs
        EyeshotToolBar.Eyeshot3d = Eyeshot3D
        EyeshotLugPanelSettings.Eyeshot3d = Eyeshot3D
        EyeshotPanelLayers.Eyeshot3d = Eyeshot3D
        EyeshotLugPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers
        ' Stored as a delegate so LoadFile can refresh the layer panel through
        ' UpdateLayerCollection.Invoke without referencing the panel.
        Eyeshot3D.UpdateLayerCollection = AddressOf EyeshotPanelLayers.UpdateBindings
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Eyeshot3D.VPDesign.ActiveViewport.OriginSymbol.Visible = True

        ' Each recent-file entry calls LoadFile when picked.
        MenuFileRecentFiles.BuildMenu(RecentFiles.LugPreviousFiles, AddressOf LoadFile, "Recent Files")
        UpdateMainMenu()
        ' Restores the window size under the key "FrmLug", the same key that WindowSizeSave uses
        ' while closing.
        ZalsaDex.FileMgmt.WindowSizeLoad(Me, "FrmLug", 1000, 800)
    End Sub
    ''' <summary>
    ''' Master-user shortcut: treats the clipboard text as a file path and opens it as the current
    ''' lug file.
    ''' </summary>
    Private Sub MainWindow_PreviewKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Check if Ctrl+Shift+F is pressed
        If (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control AndAlso (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift AndAlso e.Key = Key.F Then
            ' Marked handled before the clipboard is checked, so the keystroke is consumed even
            ' when the load fails.
            e.Handled = True ' Prevent other handlers from processing the event

            If Clipboard.ContainsText Then
                ' Trim('"'c) strips quote characters from both ends only, so a copied
                ' "C:\Jobs\A.lug" (with quotes) becomes C:\Jobs\A.lug; surrounding spaces are not
                ' removed.
                Dim FilePath As String = Clipboard.GetText.Trim(""""c)

                If IO.File.Exists(FilePath) Then
                    ' LoadFile takes no path, so CurrentFileName has to be set before it is
                    ' called.
                    ZalsaDex.FileMgmt.CurrentFileName = FilePath
                    LoadFile()
                Else
                    ValretroBox.Show("Clipboard does not contain a valid file path.", "Invalid Path", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                End If
            Else
                ValretroBox.Show("Clipboard does not contain text.", "Clipboard Empty", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached only when Closing does not cancel, that is, while the application is exiting. It
    ''' detaches the library and panel handlers so they no longer call into this window.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        RemoveHandler SecurityLibrary.SecurityStatusChanged, AddressOf Setup_Demo
        RemoveHandler EyeshotPanelAnalysis.OkMethod, AddressOf BtnOK_Click
        RemoveHandler EyeshotPanelAnalysis.ReturnToLiftMethod, AddressOf ReturnToLiftWindow
        RemoveHandler EyeshotPanelAnalysis.AnalyzeLugMethod, AddressOf BtnAnalysis_Click
        RemoveHandler EyeshotPanelAnalysis.LiftMethod, AddressOf ReturnToMainMenuWindow
        RemoveHandler EyeshotLug.Lug.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        RemoveHandler EyeshotLug.Lug.GridUpdate, AddressOf GridUCUpdate
    End Sub
    ''' <summary>
    ''' Standalone entry point. It shows a wait cursor for the whole load and hides the
    ''' analysis-type window once the lug is ready.
    ''' </summary>
    Public Sub LaunchForm()
        Mouse.OverrideCursor = Cursors.Wait
        ' False makes closing return to the main menu and lets saves run without the single-lug
        ' warning.
        IsLiftSys = False
        ' Points the shared SaveAs and SaveFileNew delegates at this window, so shared code saves
        ' a lug file.
        Valretro_ApplicationInfo.AppInfo.SaveAs = AddressOf SaveAsFile
        Valretro_ApplicationInfo.AppInfo.SaveFileNew = AddressOf SaveFileNew

        FileMgmt.LugForm.MenuFile.Visibility = Windows.Visibility.Visible
        FileMgmt.LugForm.FileToolbar.Visibility = Windows.Visibility.Visible

        ' Turned off while the default file loads and turned on again before the single explicit
        ' refresh at the end.
        Eyeshot3D.ShowModelUpdates = False

        EyeshotPanelAnalysis.ButtonsUpdate()
        ValretroLog.ValretroLogAppend("Load Default Files", False)
        ' Loads the file named under DefaultFileLug in DefaultFileInfo.ini through LoadFile, or
        ' starts a new lug through NewFile.
        ZalsaDex.FileMgmt.DefaultFileLoadOrNew("DefaultFileLug", "DefaultFileInfo.ini", AddressOf LoadFile, AddressOf NewFile)

        UpdateLugHandlers()
        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.Graphics_Refresh()
        Eyeshot3D.MoveToolBarToRight()
        FileMgmt.SelectAnalysisTypeForm.Hide()
        Mouse.OverrideCursor = Nothing
        Me.Show()
        Me.Activate()
        Me.Focus()

    End Sub

    ''' <summary>
    ''' Entry point from the lift window: EyeshotLug.Lug is set to the lug passed in, and the editor
    ''' is shown in place of the lift window.
    ''' </summary>
    Public Sub LaunchFormFromLift(ByRef _Lug As ClsLug)

        ' Changes Interface to Lug
        Mouse.OverrideCursor = Cursors.Wait
        ' IsLiftSys makes closing return to the lift window. IsLiftSysUI stays False while this
        ' editor is active and is set True again in ReturnToLiftWindow.
        IsLiftSys = True
        IsLiftSysUI = False
        Valretro_ApplicationInfo.AppInfo.SaveAs = AddressOf SaveAsFile
        Valretro_ApplicationInfo.AppInfo.SaveFileNew = AddressOf SaveFileNew

        ' Collapses the file menu and toolbar in this mode; LaunchForm makes them visible again.
        FileMgmt.LugForm.MenuFile.Visibility = Windows.Visibility.Collapsed
        FileMgmt.LugForm.FileToolbar.Visibility = Windows.Visibility.Collapsed

        EyeshotPanelAnalysis.ButtonsUpdate()
        EyeshotLug.Lug = _Lug
        ' Runs before GridUCUpdate, which builds the second grid from SelectedLug.
        EyeshotLug.Lug.UpdateLugSelection()
        UpdateLugHandlers()
        GridUCUpdate()
        UpdateUnitsGlobal()
        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.Graphics_Refresh()

        FileMgmt.LiftForm.Hide()
        Me.Show()
        Mouse.OverrideCursor = Nothing

    End Sub
    ''' <summary>
    ''' Needed after each replacement of EyeshotLug.Lug, so that model changes redraw the viewport,
    ''' grid changes rebuild the inputs and diagram changes update the image.
    ''' </summary>
    Private Sub UpdateLugHandlers()

        AddHandler EyeshotLug.Lug.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        AddHandler EyeshotLug.Lug.GridUpdate, AddressOf GridUCUpdate
        AddHandler EyeshotLug.Lug.KeyDiagramUpdated, AddressOf UpdateKeyDiagram
    End Sub

    Private Sub ValretroToolsShortcutPress(sender As Object, e As ExecutedRoutedEventArgs)

        ' The Boolean is true only for a master user whose tools menu is not visible yet. Pressing
        ' Alt+M therefore toggles the menu for master users and always yields the hidden state for
        ' everyone else.
        ValretroToolsMenu.Visibility = (Valretro_ApplicationInfo.IsValretroMasterUser AndAlso ValretroToolsMenu.Visibility <> Windows.Visibility.Visible).ToVisibility
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub ReturnToMainMenuWindow(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Passes SaveFile as the save callback for the analysis-type window.
        FileMgmt.SelectAnalysisTypeForm.LaunchForm(AddressOf SaveFile, Me)
    End Sub
    ''' <summary>
    ''' Refreshes the lift window's units, grid and graphics before showing it. It re-raises
    ''' Description so views bound to the lug pick up an edited name, then validates the lug and the
    ''' lift system's lug collection.
    ''' </summary>
    Private Sub ReturnToLiftWindow(ByVal sender As System.Object, e As EventArgs)
        'Collect all relevant information
        Mouse.OverrideCursor = Cursors.Wait
        FileMgmt.LiftForm.UpdateUnitsGlobal()
        FileMgmt.LiftForm.GridUCUpdate()
        FileMgmt.LiftForm.Eyeshot3D.Graphics_Refresh()
        EyeshotLug.Lug.RaisePropertyChanged("Description")
        EyeshotLug.Lug.Validate()
        MainMenuGlobal.LiftSys.Lugs.Validate()
        IsLiftSysUI = True
        Me.Hide()
        FileMgmt.LiftForm.Show()
        FileMgmt.LiftForm.Activate()
        FileMgmt.LiftForm.Focus()
        Mouse.OverrideCursor = Nothing
    End Sub

    Private Sub BtnAnalysis_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs Calculations(0, "") on the current lug and wraps its result in a one-item output
        ' collection for the viewer.
        Dim Results As New ClsOutput_Collection From {EyeshotLug.Lug.Calculations(0, "")}
        WPFOutput.ViewAnalysis("QualaTia Calculations", Results, False, "", Nothing)
        'Update buttons
        FileMgmt.LugPanelAnalysis?.AnalyzeLugBaseEnabled(True)
        FileMgmt.LugPanelAnalysis.AnalyzeLugToolTip = "Save edited values."

    End Sub

    ''' <summary>
    ''' For master users the uppercased git branch is appended to the title, for example "main"
    ''' gives "&lt;title&gt; - MAIN"; the unit buttons are then synced to UnitsGlobal.
    ''' </summary>
    Private Sub UpdateMainMenu()

        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong(Nothing) & " - " & GetGitBranch().ToUpper
        Else
            Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong(Nothing)
        End If
        UpdateUnitsGlobal()
    End Sub

    ''' <summary>
    ''' Runs "git rev-parse --abbrev-ref HEAD" in the process's current directory. It returns
    ''' "Unknown Branch" when git prints nothing and "Branch Not Found" if git cannot start or
    ''' anything throws.
    ''' </summary>
    Private Function GetGitBranch() As String
        Try
            ' Get the current working directory
            Dim repoPath As String = IO.Directory.GetCurrentDirectory()

            Dim gitProcessInfo As New ProcessStartInfo() With {
                .FileName = "git",
                .Arguments = "rev-parse --abbrev-ref HEAD",
                .RedirectStandardOutput = True,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .WorkingDirectory = repoPath
            }

            Using gitProcess As Process = Process.Start(gitProcessInfo)
                ' Standard output is read to the end before WaitForExit, so git cannot block on a
                ' full output pipe while this code waits for it to exit.
                Dim branchName As String = gitProcess.StandardOutput.ReadToEnd().Trim()
                gitProcess.WaitForExit()

                Return If(String.IsNullOrEmpty(branchName), "Unknown Branch", branchName)
            End Using
        Catch ex As Exception
            Return "Branch Not Found"
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds both input grids with new UCUserInput controls so they bind to the current lug and
    ''' its selected lug. With no selection, GridUC is only hidden and neither grid is cleared.
    ''' </summary>
    Private Sub GridUCUpdate()

        If EyeshotLug.Lug.SelectedLug Is Nothing Then
            GridUC.Visibility = Windows.Visibility.Hidden
        Else
            GridLugType.Children.Clear()
            GridLugType.Children.Add(New UCUserInput(EyeshotLug.Lug, "Parameters", "Description", "Value", "Units", True, True, True, True, 10))

            GridUC.Visibility = Windows.Visibility.Visible
            GridUC.Children.Clear()
            GridUC.Children.Add(New UCUserInput(EyeshotLug.Lug.SelectedLug, "Parameters", "Description", "Value", "Units", True, True, True, True, 10))
        End If
        UpdateKeyDiagram()

    End Sub

    Public Sub UpdateKeyDiagram()
        ' The null-conditional gives Nothing when no lug is selected, which clears the key diagram
        ' image.
        Eyeshot3D.ImgKeyDiagramSource = EyeshotLug.Lug.SelectedLug?.KeyDiagram
    End Sub

    Private Sub ButtonUnitType_Click(sender As Object, e As RoutedEventArgs) Handles ButtonUnitImperial.Click, ButtonUnitMetric.Click
        ' GetValueOrDefault treats an unset IsChecked as False, so that case selects "METRIC". The
        ' grid is rebuilt afterwards so the inputs show the new units.
        UnitsGlobal = If(ButtonUnitImperial.IsChecked.GetValueOrDefault, "ENGLISH", "METRIC")
        GridUCUpdate()
        Eyeshot3D.Graphics_Refresh()
    End Sub
    Public Sub UpdateUnitsGlobal()

        ' Any UnitsGlobal value other than "ENGLISH" checks the metric button.
        If UnitsGlobal = "ENGLISH" Then
            ButtonUnitImperial.IsChecked = True
        Else
            ButtonUnitMetric.IsChecked = True
        End If
    End Sub

    Private Sub FileNew_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileNew.Click, NewButton.Click
        NewFile()
    End Sub

    Private Sub FileOpen_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileOpen.Click, OpenButton.Click
        ZalsaDex.FileMgmt.OpenFile("lug", "Lug", AddressOf LoadFile)
    End Sub
    Private Sub Save_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSave.Click, SaveButton.Click
        SaveFile()
    End Sub
    Private Sub MenuFileSaveAs_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSaveAs.Click
        SaveAsFile()
    End Sub
    Private Sub MenuFileSetCurrent_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSetCurrent.Click

        ' Records the current file name under DefaultFileLug for "*.lug" files, passing SaveAsFile
        ' and the lug's FileIOTop as callbacks.
        ZalsaDex.FileMgmt.DefaultFileSave(ZalsaDex.FileMgmt.CurrentFileName, "*.lug", "DefaultFileLug", AddressOf SaveAsFile, AddressOf EyeshotLug.Lug.FileIOTop)

    End Sub
    Private Sub MenuFileCompanyInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileCompanyInfo.Click
        MiscInfo.CompanyInfo.Edit()
    End Sub

    Private Sub MenuFileProjectInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileProjectInfo.Click

        MiscInfo.ProjectInfo.Edit()
    End Sub

    Private Sub MenuFileExit_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileExit.Click
        Me.Close()

    End Sub
    ''' <summary>
    ''' The window size is saved on every close attempt. Unless the application is exiting, the
    ''' close is cancelled and turned into navigation: in lift mode the lug's calculations rerun
    ''' before returning to the lift window, otherwise the main menu is shown.
    ''' </summary>
    Private Sub WindMainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ZalsaDex.FileMgmt.WindowSizeSave(Me, "FrmLug")
        If FileMgmt.ApplicationExiting = False Then
            If IsLiftSys Then
                EyeshotLug.Lug.Calculations(0, "")
                ReturnToLiftWindow(Me, Nothing)
                e.Cancel = True
            Else
                ReturnToMainMenuWindow(Me, Nothing)
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Security status handler; it only refreshes the title and unit buttons.
    ''' </summary>
    Private Sub Setup_Demo()
        UpdateMainMenu()
    End Sub

    Private Sub MenuHelpManual_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpManual.Click
        LiftSys.DisplayHelp()
    End Sub

    Private Sub MenuHelpCheckUpdates_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpCheckUpdates.Click
        SecurityLibrary.CheckForUpdates(True)
    End Sub

    Private Sub MenuHelpRevisionHistory_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpRevisionHistory.Click
        WPFOutput.ViewRevisions(LugVersionHistory.GetVersionHistory())
    End Sub

    Private Sub MenuHelpAbout_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpAbout.Click
        Dim WPFAbout As New WPFAbout
        WPFAbout.ShowDialog()
    End Sub

    Private Sub MenuHelpReportBug_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpReportBug.Click
        Dim WPFReportBug As New WPFReportBug
        WPFReportBug.LaunchForm(AddressOf SaveFileNew)
    End Sub

    Private Sub MenuHelpTeamViewer_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpTeamViewer.Click
        MainMenus.OpenTeamviewer()
    End Sub

    Private Sub MenuValretroToolsBatchTools_Click(sender As Object, e As RoutedEventArgs) Handles MenuValretroToolsBatchTools.Click

        ' Model updates are turned off for the whole batch run and turned on again afterwards.
        Eyeshot3D.ShowModelUpdates = False

        ' Sets the per-file analysis used by the batch tools to the lug routine before processing
        ' "*.lug" files.
        BatchTools.BatchPerformAnalysis = AddressOf LugLiftGlobal.BatchPerFormAnalysisLug

        BatchTools.BatchToolProcess("*.lug", False, "", "")
        Eyeshot3D.ShowModelUpdates = True

    End Sub

    Private Sub MenuValretroToolsBatchToolsPostProcessing_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsBatchToolsPostProcessing.Click

        Dim BatchPost As New BatchPost
        BatchTools.BatchPerformAnalysis = AddressOf LugLiftGlobal.BatchPerFormAnalysisLug
        ' Settings are saved only when Edit returns True.
        If WPFUserInput.Edit(BatchPost, "Batch Post Processing", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            BatchPost.SaveSettings()
        End If


    End Sub


    Private Sub MenuValretroToolsTest1_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest1.Click
        ValretroBox.Show("Test1", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")

    End Sub

    Private Sub MenuValretroToolsTest2_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest2.Click
        ValretroBox.Show("Test2", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")

    End Sub

    Private Sub MenuValretroToolsTest3_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest3.Click
        ValretroBox.Show("Test3", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub


    ''' <summary>
    ''' Calls NewFileSave with the current lug's FileIOTop and SaveAsFile before the lug is
    ''' replaced. Any exception is shown through WPFError rather than propagated.
    ''' </summary>
    Private Sub NewFile()
        Try
            ZalsaDex.FileMgmt.NewFileSave(AddressOf EyeshotLug.Lug.FileIOTop, AddressOf SaveAsFile)

            ' The new lug needs its handlers and grids set up before the viewport and title are
            ' refreshed.
            EyeshotLug.Lug = New ClsLug
            UpdateLugHandlers()

            GridUCUpdate()
            Eyeshot3D.Graphics_Refresh()
            UpdateMainMenu()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A fresh ClsLug reads itself through FileIOTop("READ"); callers such as the clipboard
    ''' shortcut set FileMgmt.CurrentFileName beforehand.
    ''' </summary>
    Private Sub LoadFile()

        ValretroLog.ValretroLogAppend("Load File Start", False)
        EyeshotLug.Lug = New ClsLug
        EyeshotLug.Lug.FileIOTop("READ")
        MenuFileRecentFiles.UpdateRecentFiles()
        UpdateMainMenu()
        ' Handlers are attached before GridUCUpdate and UpdateLugSelection so those updates reach
        ' this window.
        UpdateLugHandlers()
        GridUCUpdate()
        EyeshotLug.Lug.UpdateLugSelection()
        Eyeshot3D.Graphics_Refresh()
        Eyeshot3D.UpdateSlidersAll()
        ' Calls the layer panel's UpdateBindings through the delegate set in the constructor.
        Eyeshot3D.UpdateLayerCollection.Invoke()


        ValretroLog.ValretroLogAppend("Load File End", False)


    End Sub

    ''' <summary>
    ''' Writes the current lug through FileIOTop("WRITE"), then refreshes the recent-files list and
    ''' title. It is the callback that the file-manager save routines and bug report use.
    ''' </summary>
    Private Sub SaveFileNew()
        EyeshotLug.Lug.FileIOTop("WRITE")
        MenuFileRecentFiles.UpdateRecentFiles()
        UpdateMainMenu()
    End Sub

    Private Sub SaveFile()

        ' In lift mode the notice is shown on every save, before SaveFileMaster, naming the lug by
        ' ID and description.
        If IsLiftSys Then ValretroBox.Show($"Only the current Lug ({EyeshotLug.Lug.ID.All}-{EyeshotLug.Lug.Description}) will be saved, if you wish to save the entire lifting system then go back to the lifting menu and select 'File' 'Save' or 'Save As'", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        ZalsaDex.FileMgmt.SaveFileMaster(AddressOf SaveFileNew, AddressOf SaveAsFile)
    End Sub
    Private Sub SaveAsFile()

        If IsLiftSys Then ValretroBox.Show($"Only the current Lug ({EyeshotLug.Lug.ID.All}-{EyeshotLug.Lug.Description}) will be saved, if you wish to save the entire lifting system then go back to the lifting menu and select 'File' 'Save' or 'Save As'", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        ' Asks for a ".lug" location and then writes through SaveFileNew.
        ZalsaDex.FileMgmt.SaveAsFileMaster("lug", "Lug", AddressOf SaveFileNew)

    End Sub
    ''' <summary>
    ''' Second Closed handler; for non-master users it posts a count using the selected lug's
    ''' SoloPostID.
    ''' </summary>
    Private Sub WPFLug_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If Valretro_ApplicationInfo.IsValretroMasterUser = False Then
            Dim LugCountPostData As New ClsCountPostData
            LugCountPostData.LugCountPostData(EyeshotLug.Lug.SelectedLug.SoloPostID)
        End If
    End Sub

    Private Sub WPFLug_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Applies UpdateStyle to the file toolbar once the window has loaded.
        UpdateStyle(FileToolbar)
    End Sub

    Private Sub MenuSettings_Click(sender As Object, e As RoutedEventArgs) Handles MenuSettings.Click
        ' Edits the shared user settings. The Edit result is not checked here, unlike the batch
        ' post settings.
        WPFUserInput.Edit(MasterUserSettings.UserSettings, "User Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, True, Nothing)
    End Sub

End Class
