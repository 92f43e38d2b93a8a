Imports System.ComponentModel
Imports devDept.Eyeshot
Imports ZalsaDex


Class WPFLift
    ''' <summary>
    ''' One command instance per window, used only to carry the Alt+M gesture bound below.
    ''' </summary>
    Private ReadOnly Property NewCmd As New RoutedCommand

#Region "Initialization"

    Public Sub New()

        'This call is required by the designer.  
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' NOTE: This block is duplicated in MainWindow and WPFLift.  Any changes made should be added to all files.

        ' Set the Security Update Code
        AddHandler SecurityLibrary.SecurityStatusChanged, AddressOf Setup_Demo
        ' Called once directly because the handler above only runs on later security status
        ' changes. It sets the title and the unit buttons.
        Setup_Demo()

        'Set the tool tips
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

        ' The toolbar buttons reuse the menu tooltips, so edit the menu text only.
        NewButton.ToolTip = MenuFileNew.ToolTip
        OpenButton.ToolTip = MenuFileOpen.ToolTip
        SaveButton.ToolTip = MenuFileSave.ToolTip

        'Set the save button.
        SaveButtonHelper.AddSaveOverRide(Me)

        'Add Alt-M shortcut for Valretro Tools
        NewCmd.InputGestures.Add(New KeyGesture(Key.M, ModifierKeys.Alt))
        CommandBindings.Add(New CommandBinding(NewCmd, AddressOf ValretroToolsShortcutPress))

        'Display the Valretro Tools Menu Item for master users.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then ValretroToolsMenu.Visibility = Visibility.Visible

        'Lift Test.
        AddHandler EyeshotPanelAnalysis.AnalyzeLiftMethod, AddressOf BtnAnalysis_Click
        AddHandler EyeshotPanelAnalysis.LugMethod, AddressOf ReturnToMainMenuWindow

        ' Every AddHandler here has a matching RemoveHandler in Window_Closed. Add any new
        ' subscription to both places.
        AddHandler MainMenuGlobal.LiftSys.GridUpdate, AddressOf GridUCUpdate
        AddHandler MainMenuGlobal.LiftSys.Lugs.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        AddHandler MainMenuGlobal.LiftSys.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        AddHandler FileMgmt.LugValidateChanged, AddressOf UpdateTabColor
        AddHandler FileMgmt.LiftValidateChanged, AddressOf UpdateTabColor

        ' Ctrl+Shift+F loads a path from the clipboard. It is wired for master users only.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then AddHandler PreviewKeyDown, AddressOf MainWindow_PreviewKeyDown

        '---Eyeshot set-up
        Eyeshot3D.VPDesign.CreateControl()
        EyeshotLift.EyeShotSetup(Eyeshot3D)
        EyeshotToolBar.Eyeshot3d = Eyeshot3D
        EyeshotLugPanelSettings.Eyeshot3d = Eyeshot3D
        EyeshotLugPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers
        EyeshotPanelLayers.Eyeshot3d = Eyeshot3D
        EyeshotLugPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers

        'Add update layer collection.
        Eyeshot3D.UpdateLayerCollection = AddressOf EyeshotPanelLayers.UpdateBindings

        Eyeshot3D.FontMultiplier = 0.2

        '---Turn on the origin symbol for master users so it can be observed for debugging.  
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Eyeshot3D.VPDesign.ActiveViewport.OriginSymbol.Visible = True

        '---Configure the recent files for this form.
        MenuFileRecentFiles.BuildMenu(RecentFiles.PreviousFiles, AddressOf LoadFile, "Recent Files")

        'Window Title update
        UpdateMainMenu()

        'Grid View
        GridUCUpdate()

        'Set Size of Window
        ZalsaDex.FileMgmt.WindowSizeLoad(Me, "frmLifting", 1000, 800)

    End Sub

    Private Sub MainWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        If (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control AndAlso (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift Then
            If e.Key = Key.F Then
                e.Handled = True
                If Clipboard.ContainsText() Then
                    ' Strips surrounding quotes, as in a path copied with quotes: "C:\jobs\a.lft"
                    ' becomes C:\jobs\a.lft.
                    Dim path As String = Clipboard.GetText().Trim(""""c)
                    If IO.File.Exists(path) Then
                        ' LoadFile takes no argument and reads the path from CurrentFileName, so
                        ' this must be set first.
                        CurrentFileName = path
                        LoadFile()
                    Else
                        ValretroBox.Show("Clipboard does not contain a valid file path.", "Invalid Path")
                    End If
                Else
                    ValretroBox.Show("Clipboard does not contain text.", "Clipboard Empty")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Undoes the subscriptions made in New, one for one.
    ''' </summary>
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        'Remove security changed event handler
        RemoveHandler SecurityLibrary.SecurityStatusChanged, AddressOf Setup_Demo

        RemoveHandler EyeshotPanelAnalysis.AnalyzeLiftMethod, AddressOf BtnAnalysis_Click
        RemoveHandler EyeshotPanelAnalysis.LugMethod, AddressOf ReturnToMainMenuWindow

        RemoveHandler MainMenuGlobal.LiftSys.GridUpdate, AddressOf GridUCUpdate
        RemoveHandler MainMenuGlobal.LiftSys.Lugs.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        RemoveHandler MainMenuGlobal.LiftSys.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        RemoveHandler FileMgmt.LugValidateChanged, AddressOf UpdateTabColor
        RemoveHandler FileMgmt.LiftValidateChanged, AddressOf UpdateTabColor

    End Sub

    Public Sub LaunchForm(openDefault As Boolean)

        Mouse.OverrideCursor = Cursors.Wait

        ' Both flags are set before any file is loaded or created below.
        PublicConst.IsLiftSys = True
        PublicConst.IsLiftSysUI = True

        ' Registers this window's save routines so shared library code can save through them.
        Valretro_ApplicationInfo.AppInfo.SaveAs = AddressOf SaveAsFile
        Valretro_ApplicationInfo.AppInfo.SaveFileNew = AddressOf SaveFileNew


        'Setup the user interface
        GridLiftType.Children.Clear()
        ' This control is bound to the lift system itself. GridUCUpdate fills GridLiftSystem with
        ' the selected lift's input.
        GridLiftType.Children.Add(New UCUserInput(MainMenuGlobal.LiftSys)) '<-'User Interface Link

        ValretroLog.ValretroLogAppend("Load Default Files")
        If openDefault Then
            ' Reads the default file stored under "DefaultFileLift", the same key
            ' MenuFileSetCurrent writes.
            ZalsaDex.FileMgmt.DefaultFileLoadOrNew("DefaultFileLift", "DefaultLift.ini", AddressOf LoadFile, AddressOf NewFile)
        Else
            ZalsaDex.FileMgmt.FileLoadOrNew(AddressOf LoadFile, AddressOf NewFile)
        End If

        'Eyeshot quick update.
        Eyeshot3D.ShowModelUpdates = True
        ' ShowModelUpdates is set first so this refresh, and the Hide call below, draw the model.
        Eyeshot3D.Graphics_Refresh()

        'Set Angle
        SetAngle()

        GridUCUpdate()

        GridUC.Children.Clear()
        GridUC.Children.Add(New UCUserInputDG(MainMenuGlobal.LiftSys.Lugs, False, True, False)) '<-'User Interface Link
        FileMgmt.LiftForm.UpdateUnitsGlobal()

        'This can cause an eyeshot redraw, so needs to be after ShowModelUpdates set to True.
        FileMgmt.SelectAnalysisTypeForm.Hide()

        Mouse.OverrideCursor = Nothing

        '---Show the form
        Me.Show()

        Me.Activate()
        Focus()

    End Sub

#End Region

#Region "Lifting Form - Specific Code"

    Private Sub ValretroToolsShortcutPress(sender As Object, e As ExecutedRoutedEventArgs)

        ' The value is True only for master users when the menu is not yet visible. Each press
        ' toggles it, and for everyone else the menu stays collapsed.
        ValretroToolsMenu.Visibility = (Valretro_ApplicationInfo.IsValretroMasterUser AndAlso ValretroToolsMenu.Visibility <> Visibility.Visible).ToVisibility

    End Sub

    Private Sub UpdateMainMenu()
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            ' The branch suffix is shown to master users only. GetGitBranch never throws.
            Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong() & " - " & GetGitBranch().ToUpper
        Else
            Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong()
        End If

        ' Also syncs the unit radio buttons, so Setup_Demo updates them too.
        UpdateUnitsGlobal()
    End Sub

    Private Function GetGitBranch() As String
        Try
            Dim currentDirectory = IO.Directory.GetCurrentDirectory ' Get the current directory where the app is running

            ' The working directory is set to the current directory
            Using gitProcess As Process = Process.Start(New ProcessStartInfo() With {
                .FileName = "git",
                .Arguments = "rev-parse --abbrev-ref HEAD",
                .RedirectStandardOutput = True,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .WorkingDirectory = currentDirectory
            })

                ' Standard output is read to the end before WaitForExit. Waiting first can block if
                ' git fills the output buffer. Outside a repository git writes only to standard error,
                ' which gives "Unknown Branch". If git cannot be started, the result is "Branch Not
                ' Found".
                Dim branchName As String = gitProcess.StandardOutput.ReadToEnd().Trim()
                gitProcess.WaitForExit()

                Return If(String.IsNullOrEmpty(branchName), "Unknown Branch", branchName)
            End Using
        Catch ex As Exception
            Return "Branch Not Found"
        End Try
    End Function

    Private Sub TabControl1_Selected(sender As Object, e As SelectionChangedEventArgs) Handles LiftFormTabControl.SelectionChanged

        Dim addedItem = If(e.AddedItems.Count > 0, e.AddedItems(0), Nothing)
        Dim removedItem = If(e.RemovedItems.Count > 0, e.RemovedItems(0), Nothing)

        Dim addedTabItem = addedItem?.GetType()
        Dim removedTabItem = removedItem?.GetType()
        Dim tabItemType = GetType(TabItem)
        ' SelectionChanged bubbles up from combo boxes and lists inside the tabs. Requiring an
        ' exact TabItem on both sides ignores those events.
        If addedTabItem Is tabItemType AndAlso removedTabItem Is tabItemType Then

            Dim addedTabItemHeader = DirectCast(addedItem, TabItem).Header

            'If the added tab is lugs tab, then don't update the tabs so the rotation angle is not reset.
            Select Case addedTabItemHeader
                ' Matched on the header text, so renaming a tab header in the XAML changes this
                ' logic.
                Case "Lugs"
                Case "Lifting"

                    'Update the tabs.  This will update the list in case that has changed or any lifts were added.
                    UpdateSelectLugLists()

            End Select

            ' Tab Colors
            UpdateTabColor(Me, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' The order matters. The selections are saved, the list notifications may reset the indexes to
    ''' the first item, and only then are the selections restored and Lug1 to Lug4 raised.
    ''' Reordering these steps loses the user's lug choices.
    ''' </summary>
    Private Sub UpdateSelectLugLists()
        Dim Lift As LiftBase = MainMenuGlobal.LiftSys.SelectedLift

        'Save the currently selected Lugs
        Dim LugSaveSelected1 = Lift.Lug1Selected
        ' The lift is assumed to be non-null here.
        Dim LugSaveSelected2 = Lift.Lug2Selected
        Dim LugSaveSelected3 = Lift.Lug3Selected
        Dim LugSaveSelected4 = Lift.Lug4Selected

        'These lugs have already been validated so actual index should be found.
        'If these don't find the index, index value will fall back to first index.

        'Update the Lug list.
        Lift.RaisePropertyChanged("Lug_List") 'This will updated the list for all Lifts, but the LiftLugList property will be linked to the index of this list.

        'Return the Lug with the actual index.
        'This updates Lug1 through Lug4 list and their index values.
        Lift.RaisePropertyChanged("LiftLugList")
        Lift.RaisePropertyChanged("TailLugList")


        'Set the original selected items.
        Lift.Lug1Selected = LugSaveSelected1
        Lift.Lug2Selected = LugSaveSelected2
        Lift.Lug3Selected = LugSaveSelected3
        Lift.Lug4Selected = LugSaveSelected4

        'Update the acutal lugs since this is what the software uses.
        Lift.RaisePropertyChanged("Lug1")
        Lift.RaisePropertyChanged("Lug2")
        Lift.RaisePropertyChanged("Lug3")
        Lift.RaisePropertyChanged("Lug4")

        Lift.RaisePropertyChanged("LiftLug")
        Lift.RaisePropertyChanged("TailLug")

        Lift.RaisePropertyChanged("Rotation1Enable")
        Lift.RaisePropertyChanged("Rotation2Enable")
        Lift.RaisePropertyChanged("Rotation3Enable")
        Lift.RaisePropertyChanged("Rotation4Enable")

    End Sub

    Private Sub UpdateSaveBinding()

        ' Re-bound on every grid rebuild because SelectedLift can be a different object after
        ' Create_LiftSys.
        SaveButtonHelper.SaveButtonBinding(EyeshotPanelAnalysis.ButtonAnalysis, New Object() {MainMenuGlobal.LiftSys.SelectedLift, MainMenuGlobal.LiftSys.Lugs})

    End Sub

    Private Sub UpdateTabColor(sender As Object, e As EventArgs)

        TabLifting.TabColor(MainMenuGlobal.LiftSys.SelectedLift)
        TabLug.TabColor(MainMenuGlobal.LiftSys.Lugs)

    End Sub

    Public Sub GridUCUpdate()

        ' Each call replaces the lift input control with a new one bound to the current
        ' SelectedLift.
        MainMenuGlobal.LiftSys.Create_LiftSys()

        'Create the grids for the user controls
        GridLiftSystem.Children.Clear()

        GridLiftSystem.Children.Add(New UCUserInput(MainMenuGlobal.LiftSys.SelectedLift))  '<-'User Interface Link

        'Update the Lug Lists
        UpdateSelectLugLists()


        'Update the Keydiagram source (this is all the same for now).
        Eyeshot3D.ImgKeyDiagramSource = MainMenuGlobal.LiftSys.SelectedLift.KeyDiagram

        'Save button binding
        UpdateSaveBinding()

        'Enable or disable the Validatation Tab Color
        UpdateTabColor(Me, Nothing)

        Eyeshot3D.Graphics_Refresh()

    End Sub

    Private Sub ButtonUnitType_Click(sender As Object, e As RoutedEventArgs) Handles ButtonUnitImperial.Click, ButtonUnitMetric.Click

        ' UpdateUnitsGlobal compares against "ENGLISH" exactly, and any other value checks Metric.
        ' Clicking the already-checked button still rebuilds the grids.
        UnitsGlobal = If(ButtonUnitImperial.IsChecked.GetValueOrDefault, "ENGLISH", "METRIC")

        GridUCUpdate()

        Eyeshot3D.Graphics_Refresh()

    End Sub

    Public Sub UpdateUnitsGlobal()
        If UnitsGlobal = "ENGLISH" Then
            ButtonUnitImperial.IsChecked = True
        Else
            ButtonUnitMetric.IsChecked = True
        End If
    End Sub

#End Region

#Region "Ribbon"


#Region "File Tab"
    Private Sub FileNew_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileNew.Click, NewButton.Click

        NewFile()

    End Sub

    Private Sub FileOpen_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileOpen.Click, OpenButton.Click

        OpenFile("lft", "Lifts", AddressOf LoadFile)


    End Sub

    Private Sub FileSave_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSave.Click, SaveButton.Click

        SaveFile()

    End Sub

    Private Sub MenuFileSaveAs_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSaveAs.Click

        SaveAsFile()

    End Sub

    Private Sub MenuFileSetCurrent_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSetCurrent.Click

        ' Stores the current file under "DefaultFileLift", which LaunchForm(True) reads at
        ' startup.
        DefaultFileSave(CurrentFileName, "*.lft", "DefaultFileLift", AddressOf SaveAsFile, AddressOf MainMenuGlobal.LiftSys.FileIOTop)

    End Sub

    Private Sub MenuFileCompanyInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileCompanyInfo.Click

        CompanyInfo.Edit()

    End Sub

    Private Sub MenuFileProjectInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileProjectInfo.Click

        ProjectInfo.Edit()

    End Sub


#End Region

#Region "Exit Program"
    Private Sub MenuFileExit_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileExit.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The window size is saved even when the close is cancelled.
    ''' </summary>
    Private Sub WindMainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        'Save Window Size
        WindowSizeSave(Me, "frmLifting")

        'Determine if user wants to Exit, or switch menus.
        If Not FileMgmt.ApplicationExiting Then

            ' Unless the application is exiting, closing only hides into the analysis type
            ' selector and the window is kept.
            ReturnToMainMenuWindow(Me, Nothing)

            'Return to main menu window.
            e.Cancel = True
        End If

    End Sub

#End Region

#Region "Demo Purposes"

    Private Sub Setup_Demo()

        UpdateMainMenu()

    End Sub
#End Region

#Region "Help Tab"

    Private Sub MenuHelpManual_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpManual.Click

        MainMenuGlobal.LiftSys.DisplayHelp()

    End Sub

    Private Sub MenuHelpCheckUpdates_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpCheckUpdates.Click

        SecurityLibrary.CheckForUpdates(True)

    End Sub

    Private Sub MenuHelpRevisionHistory_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpRevisionHistory.Click

        WPFOutput.ViewRevisions(LugVersionHistory.GetVersionHistory)

    End Sub

    Private Sub MenuHelpAbout_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpAbout.Click

        Dim AboutForm As New WPFAbout()

        AboutForm.ShowDialog()

    End Sub

    Private Sub MenuHelpReportBug_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpReportBug.Click

        Dim ReportBugForm As New WPFReportBug()
        ReportBugForm.LaunchForm(AddressOf SaveFileNew) 'Use NEW File

    End Sub

    Private Sub MenuHelpTeamViewer_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpTeamViewer.Click

        MainMenus.OpenTeamviewer()
    End Sub

#End Region

#Region "Valretro Tools"

    ' ReSharper disable once InconsistentNaming
    ' ReSharper disable once MemberCanBeMadeStatic.Local
    Private Sub MenuValretroToolsBatchTools_Click(sender As Object, e As RoutedEventArgs) Handles MenuValretroToolsBatchTools.Click


        ' Model updates are off during the batch so each processed file does not redraw the view.
        Eyeshot3D.ShowModelUpdates = False
        ' The callback must be assigned before BatchToolProcess, which runs the analysis through
        ' it.
        BatchPerformAnalysis = AddressOf BatchPerFormAnalysisLift
        BatchTools.BatchToolProcess("*.lft")
        Eyeshot3D.ShowModelUpdates = True

    End Sub

    ''' <summary>
    ''' This will up the call-back for batch post-processing.
    ''' </summary>

    Private Sub MenuValretroToolsBatchToolsPostProcessing_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsBatchToolsPostProcessing.Click

        Dim postProcess As New BatchPost()

        BatchPerformAnalysis = AddressOf BatchPerFormAnalysisLift

        If WPFUserInput.Edit(postProcess, "Batch Post Processing") Then postProcess.SaveSettings

    End Sub

    Private Sub MenuValretroToolsTest1_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest1.Click

        ValretroBox.Show("Test1")

    End Sub

    Private Sub MenuValretroToolsTest2_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest2.Click

        ValretroBox.Show("Test2")

    End Sub

    Private Sub MenuValretroToolsTest3_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest3.Click

        ValretroBox.Show("Test3")

    End Sub

#End Region

#End Region


    Private Sub NewFile()


        Try

            'Check if a save is needed before resetting all the data.
            ZalsaDex.FileMgmt.NewFileSave(AddressOf MainMenuGlobal.LiftSys.FileIOTop, AddressOf SaveAsFile)

            MainMenuGlobal.LiftSys.Clear()

            'Create the grids for the user controls
            GridLiftType.Children.Clear()
            GridLiftType.Children.Add(New UCUserInput(MainMenuGlobal.LiftSys)) '<-'User Interface Link

            RemoveHandler MainMenuGlobal.LiftSys.GridUpdate, AddressOf GridUCUpdate
            AddHandler MainMenuGlobal.LiftSys.GridUpdate, AddressOf GridUCUpdate
            EyeshotLift.EyeShotSetup(Eyeshot3D)

            'The call below will load lugs onto the screen.
            GridUCUpdate()

            'Load up the grid control - make sure this only happens once
            GridUC.Children.Clear()
            GridUC.Children.Add(New UCUserInputDG(MainMenuGlobal.LiftSys.Lugs, False, True, False)) '<-'User Interface Link
            ' A new file starts at angle 0.
            PublicConst.Selected_Angle = 0

            Eyeshot3D.Graphics_Refresh()

            UpdateMainMenu()

        Catch ex As Exception
            WPFError.ShowMessage(ex)

        End Try

    End Sub

    Private Sub LoadFile()

        ValretroLog.ValretroLogAppend("Load File Start")

        'Skip all code if a file wasn't picked.
        If Not IO.File.Exists(CurrentFileName) Then Exit Sub

        'Ignore any stack files
        If Mid(CurrentFileName, CurrentFileName.Length - 2, 3).ToLower = "stk" Then

            Exit Sub

        End If

        'Clear and rebuild Eyeshort
        Eyeshot3D.VPDesign.Clear()
        Eyeshot3D.Graphics_Refresh()
        ' Turned off after the clear is drawn, so reading the file and rebuilding the grids do not
        ' redraw on every change. It is turned back on further below.
        Eyeshot3D.ShowModelUpdates = False

        'READ FILE
        MainMenuGlobal.LiftSys.FileIOTop("READ")

        ' CType throws if SelectedLift is not a LiftBase.
        CType(MainMenuGlobal.LiftSys.SelectedLift, LiftBase).Validate()


        'Update the recent file list.
        MenuFileRecentFiles.UpdateRecentFiles()

        'Update the title
        UpdateMainMenu()

        'Update the UI (Eyeshot updates are off)
        GridUCUpdate()

        'Eyeshot quick update.
        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.Graphics_Refresh()
        Eyeshot3D.UpdateSlidersAll()
        Eyeshot3D.UpdateLayerCollection.Invoke()

        ValretroLog.ValretroLogAppend("Load File End")

    End Sub

    Private Sub SaveFileNew() 'Saved by the dialog so reset the current file name.

        'Save file
        MainMenuGlobal.LiftSys.FileIOTop("WRITE")

        'Update the recent file list.
        MenuFileRecentFiles.UpdateRecentFiles()

        'Update the title to show the new file name.
        UpdateMainMenu()

    End Sub

    Private Sub SaveFile() 'Use current file name.

        SaveFileMaster(AddressOf SaveFileNew, AddressOf SaveAsFile)

    End Sub

    Private Sub SaveAsFile() ' Get a new file name

        SaveAsFileMaster("lft", "Lift", AddressOf SaveFileNew)

    End Sub

    Private Sub ReturnToMainMenuWindow(sender As Object, e As EventArgs)

        ' Passes SaveFile so the selector can offer to save before switching.
        FileMgmt.SelectAnalysisTypeForm.LaunchForm(AddressOf SaveFile, Me)

    End Sub

    Private Sub BtnAnalysis_Click(sender As Object, e As EventArgs)

        Try

            Mouse.OverrideCursor = Cursors.Wait

            Dim myOutput As New ClsOutput_Collection
            MainMenuGlobal.LiftSys.Calculations(myOutput)
            WPFOutput.ViewAnalysis("ValretroStack Lifting Analysis", myOutput)

        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error in Lifting Analysis Button Click:")
            ValretroLog.ValretroLogAppend(ex.ToString())
            ' The break is for master users only. Other users get the message below.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
            ValretroBox.Show("The model is not ready for analysis, please double check all entries and try again.")
        Finally
            ' Clears the override whether or not the analysis succeeded.
            Mouse.OverrideCursor = Nothing
        End Try

    End Sub


#Region "Readme"

    Private Sub SetAngle()

        If MainMenuGlobal.LiftSys.IsRotatingSystem Then

            'Set the rotation.
            PublicConst.Selected_Angle = 0
            ' Only rotating systems set the angle step. For other systems AngleSize keeps its
            ' previous value.
            Eyeshot3D.AngleSize = MainMenuGlobal.LiftSys.LiftAngleIncrement

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Closed runs only when the Closing handler did not cancel, which is when the application is
    ''' exiting.
    ''' </summary>
    Private Sub WPFLift_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        'Don't count data for dev users.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Exit Sub
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Exit Sub

        Dim clsCountPostData As New ClsCountPostData
        clsCountPostData.LiftCountPostData(MainMenuGlobal.LiftSys)

    End Sub

    Private Sub WPFLift_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        'Add Theme Styles to Ribbon
        UpdateStyle(FileToolbar)

    End Sub

    Private Sub MenuSettings_Click(sender As Object, e As RoutedEventArgs) Handles MenuSettings.Click

        WPFUserInput.Edit(MasterUserSettings.UserSettings, "User Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, True, Nothing)

    End Sub

End Class
