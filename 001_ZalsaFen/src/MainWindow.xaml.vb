' Main window of a wind-load application: it binds the shared ASCE model to its tabs, the
' Eyeshot3D view and the toolbar, and routes file, help, unit and master-user menu actions. New
' and opened files replace ASCE entirely, so both paths rebind DataContext and move the
' Building.ModelUpdated handler to the new instance before refreshing. Refreshes flow from
' UpdateTabs into UpdateCC, UpdateCCDiagram, UpdateKeyDiagrams and UpdateTabColor. The shared
' flags DisableMainWindowUpdate, DisableGlobalValidation and Eyeshot3D.ShowModelUpdates suppress
' refresh and validation during bulk changes, and each path that sets them clears them again at
' its end.
Imports System.Windows.Media.Animation
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.WPF
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Math
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Public Class MainWindow

    ''' <summary>
    ''' Routed command that Window_Loaded binds to Alt+M, so the shortcut toggles the master tools
    ''' menu without needing a visible menu item.
    ''' </summary>
    Private ReadOnly _newCmd As New RoutedCommand
    ''' <summary>
    ''' Holds the image object last shown as the C&amp;C diagram, so UpdateCCDiagram can skip the
    ''' bitmap conversion when the analysis still returns the same instance.
    ''' </summary>
    Private Property CurrentImage As System.Drawing.Image
    Public Sub New()
        ' Security modules are set up before the XAML is built, and the save delegates are
        ' published on AppInfo so code outside this window can save through it.
        SecurityLibrary.SetupModules()
        InitializeComponent()
        MainMenuGlobal.MainWindowMaster = Me
        DataContext = ASCE
        Valretro_ApplicationInfo.AppInfo.SaveAs = AddressOf SaveAsFile
        Valretro_ApplicationInfo.AppInfo.SaveFileNew = AddressOf SaveFileNew
        ' Each handler added here is removed again in Window_Closed.
        AddHandler SecurityLibrary.SecurityStatusChanged, AddressOf UpdateMainMenu
        AddHandler MainMenuGlobal.WindowUpdateNeeded, AddressOf UpdateTabs
        AddHandler MainMenuGlobal.CCDiagramUpdateNeeded, AddressOf UpdateCCDiagram
        ' The Ctrl+Shift+F clipboard shortcut is wired only for master users.
        If IsValretroMasterUser Then AddHandler PreviewKeyDown, AddressOf MainWindow_PreviewKeyDown

        EyeShotWind1.EyeShotSetup(Eyeshot3D)

        ' Couple the toolbar, panels and 3D drawing control to allow interactions
        EyeshotToolBar.Eyeshot3d = Eyeshot3D
        EyeshotPanelSettings.Eyeshot3d = Eyeshot3D
        EyeshotPanelLayers.Eyeshot3d = Eyeshot3D
        EyeshotPanelSettings.EyeshotPanelLayers = EyeshotPanelLayers
        ' Gives the 3D control a callback into the layers panel, so layer changes made in the view
        ' refresh that panel's bindings.
        Eyeshot3D.UpdateLayerCollection = AddressOf EyeshotPanelLayers.UpdateBindings
        Eyeshot3D.EyeShotColorDefault()
        Eyeshot3D.VPDesign.CreateControl()
        ' Restores the stored window size under the key "MainWindow", passing 1000 and 600 as the
        ' size values.
        WindowSizeLoad(Me, "MainWindow", 1000, 600)
        Eyeshot3D.SetViewToUpAxisZ()
        ' This handler belongs to the current ASCE instance's Building, so NewFile and LoadFile
        ' must remove it before replacing ASCE and add it to the new one; otherwise the discarded
        ' model would keep triggering refreshes and the new model would trigger none.
        AddHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        If IsValretroMasterUser Then
            ValretroToolsMenu.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub MainWindow_PreviewKeyDown(sender As Object, e As KeyEventArgs)
        ' The modifier tests are bitmask checks, so the shortcut still fires when Alt is also
        ' held, as long as Ctrl and Shift are both down.
        If (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control AndAlso (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift AndAlso e.Key = Key.F Then
            ' Prevent triggering multiple times
            e.Handled = True
            ' Check clipboard for valid file path
            If Clipboard.ContainsText() Then
                ' Only quote characters are stripped from the ends, so a path copied as
                ' "C:\Jobs\a.wnd" with its quotes becomes C:\Jobs\a.wnd, while surrounding spaces
                ' are kept.
                Dim clipboardContent As String = Clipboard.GetText().Trim(""""c) ' Remove surrounding quotes if present
                If IO.File.Exists(clipboardContent) Then
                    ' LoadFile takes no argument and reads whatever CurrentFileName holds, so the
                    ' name must be set before the call.
                    CurrentFileName = clipboardContent ' Set the current file name
                    LoadFile()
                Else
                    ValretroBox.Show("Clipboard does not contain a valid file path.", "Invalid Path")
                End If
            Else
                ValretroBox.Show("Clipboard does not contain text.", "Clipboard Empty")
            End If
        End If
    End Sub
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Mirrors the subscriptions made in the constructor; the ModelUpdated handler is removed
        ' from whichever ASCE instance is current at close time.
        RemoveHandler MainMenuGlobal.CCDiagramUpdateNeeded, AddressOf UpdateCCDiagram
        RemoveHandler MainMenuGlobal.WindowUpdateNeeded, AddressOf UpdateTabs
        RemoveHandler SecurityLibrary.SecurityStatusChanged, AddressOf UpdateMainMenu
        RemoveHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
    End Sub

    Private Sub ValretroToolsShortcutPress(sender As Object, e As ExecutedRoutedEventArgs)
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            ' Master users get the menu flipped: Collapsed becomes True, which is converted to a
            ' visibility, and any other state becomes False.
            ValretroToolsMenu.Visibility = (ValretroToolsMenu.Visibility = Visibility.Collapsed).ToVisibility()
        End If
        ' For non-master users the visibility is left as it is, but the flag is still recomputed
        ' from it, and the model is revalidated either way.
        Valretro_ApplicationInfo.ValretroMasterVisible = (ValretroToolsMenu.Visibility = Visibility.Visible)
        ValidateMaster({ASCE})
    End Sub

    Public Sub LoadTabs()
        ' A new settings input control is built on every call, which is how a unit switch in
        ' ButtonUnitType_Click gets its values shown again in the new units.
        tabMainSettings.Content = New UCUserInput(ASCE.Settings,
                                              "Parameters",
                                              "Description",
                                              "Value",
                                              "Units",
                                              True,
                                              True,
                                              True,
                                              True,
                                              10)
        UpdateTabs()
    End Sub

    Private Sub MainFormTabControl_Selected(sender As Object, e As SelectionChangedEventArgs) Handles MainFormTabControl.SelectionChanged
        ' SelectionChanged bubbles up from selectors nested inside the tabs, so the name check
        ' limits this to the tab control itself; selecting index 3 also refreshes the C&C content.
        If e.OriginalSource.Name = "MainFormTabControl" AndAlso e.OriginalSource.SelectedIndex = 3 Then UpdateCC()
        If e.OriginalSource.Name = "MainFormTabControl" Then UpdateTabColor()
    End Sub

    Public Sub UpdateTabColor()
        ' Tab colouring is skipped while global validation is off, as it is during NewFile and
        ' LoadFile.
        If Not DisableGlobalValidation Then
            TabStructure.TabColor(ASCE.Standard.Structures.CurrentItem)
            TabSolarBuilding.TabColor(ASCE.Standard.Building)
        End If
    End Sub

    Public Sub UpdateTabs()
        ' Batch runs load files without updating the window, so the whole tab refresh is skipped
        ' while one is in progress.
        If BatchTools.IsBatchProcess Then Exit Sub
        DisableMainWindowUpdate = True
        TabStructure.Header = ASCE.Settings.StrucType
        Dim structureControl = ASCE.Standard.Structures.CurrentItem.UserControl
        ' Content is replaced only when the structure's control is a different instance, so
        ' switching back to the same structure does not reattach its control.
        If TabStructure.Content IsNot structureControl Then
            TabStructure.Content = structureControl
        End If
        TabStructure.Visibility = Visibility.Visible
        ' The solar building tab is shown only for the "Solar Panels on Roof" structure, and its
        ' content is assigned only then.
        Dim solarBuilding = ASCE.Structure.Name.In({"Solar Panels on Roof"})
        TabSolarBuilding.Visibility = solarBuilding.ToVisibility()
        If solarBuilding Then
            Dim solarBuildingControl = ASCE.Standard.Building.UserControl
            If TabSolarBuilding.Content IsNot solarBuildingControl Then
                TabSolarBuilding.Content = solarBuildingControl
            End If
        End If
        ' The C&C refresh runs before tab colouring and settings validation, so those see the
        ' updated C&C state.
        UpdateCC()
        UpdateKeyDiagrams()
        UpdateTabColor()
        Eyeshot3D.Graphics_Refresh()
        ASCE.Settings.Validate()
        DisableMainWindowUpdate = False
    End Sub
    Public Sub UpdateCC()
        ' Recomputes C&C data, updates button captions and reattaches the C&C control before it
        ' refreshes and validates itself, and only then redraws the diagram.
        RefreshCC()
        UpdateButtons()
        TabCC.Content = ASCE.Standard.CCSettings.uccc
        ASCE.Standard.CCSettings.uccc.UpdateCC()
        ASCE.Standard.CCSettings.ValidateInternal()
        UpdateCCDiagram()
        ' If the C&C tab is selected while no C&C type is chosen, selection moves to the first tab
        ' before the tab is hidden below.
        If MainFormTabControl.SelectedItem Is TabCC AndAlso ASCE.Standard.CCAnalysis.CCType = "None" Then MainFormTabControl.SelectedIndex = 0
        ' The tab stays visible only when a C&C type is set and the structure is not one of the
        ' four listed types.
        TabCC.Visibility = (ASCE.Settings.CCType <> "None" AndAlso ASCE.Standard.Structure.Name.
            NotIn({"Rooftop Equipment", "Chimney", "Trussed Tower", "Solar Panels on Roof"})).ToVisibility()
    End Sub


    Public Sub UpdateCCDiagram()
        ' Skipped while an analysis runs, so the diagram is not redrawn in the middle of a
        ' calculation.
        If PerformingAnalysis Then Exit Sub
        Dim newImage = ASCE.Standard.CCAnalysis.CC_Image
        ' A missing image or C&C type "None" clears both the picture and its caption, and also
        ' clears CurrentImage so a later image is always converted.
        If newImage Is Nothing OrElse ASCE.Standard.CCAnalysis.CCType = "None" Then
            Eyeshot3D.ImgCCDiagramSource = Nothing
            Eyeshot3D.ImgCCDiagramName = ""
            CurrentImage = Nothing
            Exit Sub
        End If
        ' Compares references, not pixels, so a new image object with the same content is still
        ' converted again.
        If CurrentImage IsNot newImage Then
            CurrentImage = newImage
            Eyeshot3D.ImgCCDiagramSource = WPF.ToBitmapImage(newImage)
            ' The null-conditional chain yields Nothing as the caption when any link, such as the
            ' main figure, is missing.
            Eyeshot3D.ImgCCDiagramName = ASCE?.Standard?.CCAnalysis?.GetFigureMain?.Reference
        End If
    End Sub

    Public Sub UpdateKeyDiagrams()
        Eyeshot3D.ImgKeyDiagramSource = ASCE.Standard.Structures.CurrentItem.KeyDiagram
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' Restores the saved window state first, then looks for a start file with the "wnd"
        ' extension; with none, validation is switched on and the tabs are built from the default
        ' model.
        WindowStateLoad(Me, "MainWindow")
        Eyeshot3D.ShowModelUpdates = True
        GetStartFile("wnd")
        If IsNotBlank(CurrentFileName) Then
            ASCE.FileIOTop("READ")
        Else
            DisableGlobalValidation = False
            LoadTabs()
        End If

        ButtonMWFRS.Content = "MWFRS: " & ASCE.Standard.MethodsMWFRS.GetMethodSelectedName
        ' Here the C&C button shows the selected method name, while UpdateButtons writes the C&C
        ' type, so the caption changes at the next UpdateCC.
        ButtonCC.Content = "C&C: " & ASCE.Standard.CCAnalysis.MethodsCC.GetMethodSelectedName
        ' The unit toggles are set from the global unit string; LoadFile repeats this because a
        ' file can change UnitsGlobal.
        ButtonUnitMetric.IsChecked = (UnitsGlobal = "METRIC")
        ButtonUnitImperial.IsChecked = (UnitsGlobal = "ENGLISH")
        UpdateMainMenu()
        Eyeshot3D.ShowModelUpdates = True

        ' Window_Loaded adds this gesture and binding, so each time it runs they are added again.
        _newCmd.InputGestures.Add(New KeyGesture(Key.M, ModifierKeys.Alt))
        CommandBindings.Add(New CommandBinding(_newCmd, AddressOf ValretroToolsShortcutPress))
        ' Each recent-file entry calls LoadFile as its callback.
        MenuFileRecentFiles.BuildMenu(RecentFiles.PreviousFiles, AddressOf LoadFile)
        EyeshotPanelShowOutputGraphics.IsChecked = ShowGraphics
        WPF2.UpdateStyle(FileToolbar)
        WPF2.UpdateStyle(WizardToolBar)
    End Sub

    Private Sub MainWindow_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        ' The stored revision setting is converted with Val and compared numerically, so the
        ' revision history opens only when the running version is higher than the stored one.
        If Valretro_ApplicationInfo.AppInfo.CurrentVersion > Val(Settings.Value("ValretroLibraryGeneral", "ShowRevisionVersion")) Then
            WPFOutput.ViewRevisions(WindVersionHistory.GetVersionHistory(0))
        End If
    End Sub

    Private Sub UpdateMainMenu()
        If IsValretroMasterUser Then
            ' Master users also see the source branch name in capitals in the title.
            Me.Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong & " - " & GetGitBranch.ToUpper
        Else
            Me.Title = Valretro_ApplicationInfo.AppInfo.WindowTitleLong
        End If
    End Sub
    Private Function GetGitBranch() As String
        Try
            ' The repository is looked up from the process working directory, not from the
            ' executable's folder.
            Dim repoPath As String = IO.Directory.GetCurrentDirectory()
            Dim psi As New ProcessStartInfo() With {
                .FileName = "git",
                .Arguments = "rev-parse --abbrev-ref HEAD",
                .RedirectStandardOutput = True,
                .UseShellExecute = False,
                .CreateNoWindow = True,
                .WorkingDirectory = repoPath
            }
            Using gitProcess As Process = Process.Start(psi)
                ' Standard output is read to the end before WaitForExit, because waiting first can
                ' block if the child fills the output pipe.
                Dim branchName As String = gitProcess.StandardOutput.ReadToEnd().Trim()
                gitProcess.WaitForExit()
                ' Empty output, as when the folder is not a repository and git writes only to its
                ' error stream, gives "Unknown Branch"; failing to start git at all falls through
                ' to the catch.
                Return If(String.IsNullOrEmpty(branchName), "Unknown Branch", branchName)
            End Using
        Catch ex As Exception
            Return "Branch Not Found"
        End Try
    End Function
#Region "File Menu"

    ''' <summary>
    ''' Each file handler serves both the toolbar button and the matching menu item, listed in its
    ''' Handles clause.
    ''' </summary>
    Private Sub MenuFileNew_Click(sender As Object, e As RoutedEventArgs) Handles NewButton.Click, MenuFileNew.Click
        NewFile()
    End Sub

    Private Sub MenuFileOpen_Click(sender As Object, e As RoutedEventArgs) Handles OpenButton.Click, MenuFileOpen.Click
        FileMgmt.OpenFile("wnd", "Wind", AddressOf LoadFile)
    End Sub

    Private Sub MenuFileSave_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click, MenuFileSave.Click
        SaveFile()
    End Sub

    Private Sub MenuFileSaveAs_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSaveAs.Click
        SaveAsFile()
    End Sub

    Private Sub MenuFileSetCurrent_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileSetCurrent.Click
        ' The current file is stored as the default file; DefaultFileSave gets the save-as and
        ' read/write callbacks to use as it needs.
        DefaultFileSave(CurrentFileName, "*.wnd", "DefaultFile", AddressOf SaveAsFile, AddressOf ASCE.FileIOTop)
    End Sub

    Private Sub MenuFileCompanyInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileCompanyInfo.Click
        CompanyInfo.Edit()
    End Sub

    Private Sub MenuFileProjectInfo_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileProjectInfo.Click
        ProjectInfo.Edit()
    End Sub

    Private Sub MenuFileExit_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileExit.Click
        Close()
    End Sub

    Private Sub EyeshotPanelShowOutputGraphics_Checked(sender As Object, e As RoutedEventArgs) Handles EyeshotPanelShowOutputGraphics.Checked,
        EyeshotPanelShowOutputGraphics.Unchecked
        ' ShowGraphics mirrors the checkbox for both Checked and Unchecked; Window_Loaded sets the
        ' box from this value at start-up.
        ShowGraphics = EyeshotPanelShowOutputGraphics.IsChecked.Value
    End Sub
#End Region


    Private Sub Analysis_Click(sender As Object, e As RoutedEventArgs) Handles MenuAnalysisPerform.Click, ButtonPerformAnalysis.Click
        PerformAnalysis()
    End Sub
#Region "Help Menu"


    Private Sub MenuHelpManual_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpManual.Click
        ' Builds the help document section by section, so the order of the Add calls is the order
        ' the reader sees.
        Dim output As New ClsOutput_Collection

        output.Add(Help.HelpApplication)

        output.AddHdr(1, "Demo Limitations", "Demo Limitations", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddURL("When in Demo mode the Following Limitations will be Applied: ",
                      "https://support.example/a/solutions/articles/43000501261", "Click to View Limitations",
                      Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        output.AddBlank()

        output.AddHdr(1, "Video Tutorial", "Software Tutorial Video", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti("Here is a video that will give a user a quick overview of the software and how to use it.",
                            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.AddVideo("8bLOxF3ELGA")
        output.AddBlank()

        output.AddHdr(0, "Menu Controls", "Menu Controls", "Common controls for entire application", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)

        output.AddBlank()
        output.AddLineMulti(
            "The menu across the top, toolbar and graphic controls are the same thru-out the application, and so this is a common help section that covers these common controls.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.Add(Help.HelpFileMenu(1))
        output.Add(Help.HelpMenu(1))


        output.AddHdr(1, "Units", "Units", "", 0, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        output.AddLineMulti(
            "Select the units as either Imperial (English) or Metric.  When the units are toggled, the graphics and all inputs are automatically toggled to the units selected.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.AddVideo("bF1ja-m5f0w")
        output.AddBlank()



        output.Add(Help.HelpToolBoxAll(1))

        output.AddHdr(0, "Graphics Panels", "Graphics Panels", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        output.AddLineMulti(
            "There is a 3D graphic of the image shown to help the user visualize the data that is entered.  As the user alters the inputs the graphic is automatically updated (as applicable).  This gives the user instant visual feedback so that they know that the entries are as intended.  There is some functionality built into the 3D graphics that may be of use:",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

        output.AddBlank()
        output.AddLineMulti(
            "The panels on the right side of the screen is used to control the 3D Graphics and at the bottom of the panel is an option to Perform Analysis.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.AddVideo("Bbp88qYsiu4")
        output.AddBlank()

        output.Add(Help.HelpEyeshotLayerPanel(1))
        output.AddBlank()

        output.AddHdr(1, "Graphics Panel", "Graphics Panel", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

        output.AddBlank()
        output.AddHdr(2, "Change Background Color", "Change Background Color", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti(
            "Change the color(s) being used for the background of the 3D graphic.  The user may select a single color or a gradient of 2 to 3 colors.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.AddHdr(2, "Reset to Defaults", "Reset to Defaults", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti(
            "The 3D graphics can be manually altered by changing text, colors or placement of text.  The reset removes all changes that have been made by the user and reverts all settings back to the original default settings.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()
        output.AddHdr(2, "Dimensions Slider", "Dimensions Slider", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti(
            "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user.",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()

        output.AddHdr(2, "Font Size Slider", "Font Size Slider", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti(
            "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left).",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()

        output.AddHdr(2, "Arrow Size Slider", "Arrow Size Slider", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        output.AddLineMulti(
            "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left).",
            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()

        output.AddHdr(1, "Analysis Panel", "Analysis Panel", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        output.AddLine("Include Graphics (Check Box):", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        output.AddLineMulti("Include or hide graphics in the Analysis Report.",
                            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()

        output.AddLine("Perform Analysis (Button):", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        output.AddLineMulti("Perform an analysis of the current structure.  If there are errors in the current inputs then this button will be red and disabled until those errors are addressed.",
                            Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        output.AddBlank()

        output.Add(ASCE.Settings.Help(0, HorizontalAlignment.Center))

        output.AddHdr(0, "Structure Types", "Structure Types", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        ' Adds the help of every registered structure type at level 1, in the order the instances
        ' are enumerated.
        For Each [structure] In Structures.Instances.Select(Function(item) item.Value)
            output.Add([structure].Help(1, HorizontalAlignment.Center))
        Next

        output.AddHdr(0, "C&C", "C&C", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        output.Add(ASCE.CCSettings.Help(1, HorizontalAlignment.Center))
        ' A fresh C&C entry instance is created just to produce its help section.
        output.Add(New ClsCCEntryBase().Help(1, HorizontalAlignment.Center))

        WPFOutput.ViewHelp("ZalsaFen", output.[With]())
    End Sub

    Private Sub MenuHelpCheckUpdates_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpCheckUpdates.Click
        CheckForUpdates(True)
    End Sub
    Private Sub MenuHelpRevisionHistory_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpRevisionHistory.Click
        WPFOutput.ViewRevisions(WindVersionHistory.GetVersionHistory(0))
    End Sub
    Private Sub MenuHelpAbout_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpAbout.Click
        DirectCast(New WPFAbout, Window).ShowDialog()
    End Sub

    Private Sub MenuHelpReportBug_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpReportBug.Click
        Dim Bug As New WPFReportBug
        ' The bug report form gets SaveFileNew so it can write the current model through the
        ' normal save path.
        Bug.LaunchForm(AddressOf SaveFileNew)
    End Sub

    Private Sub MenuHelpTeamViewer_Click(sender As Object, e As RoutedEventArgs) Handles MenuHelpTeamViewer.Click
        MainMenus.OpenTeamviewer()
    End Sub

#End Region

#Region "Valretro Tools menu"

    Private Sub MenuValretroToolsBatchTools_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsBatchTools.Click
        ' Model-update drawing is switched off for the batch run, then the current file is
        ' reloaded through LoadFile so the window shows the model from disk again.
        Eyeshot3D.ShowModelUpdates = False
        ' The batch tools call back into the wind analysis through this delegate for each file
        ' they process.
        BatchTools.BatchPerformAnalysis = AddressOf BatchPerFormAnalysisWind
        BatchTools.BatchToolProcess("*.wnd")
        Eyeshot3D.ShowModelUpdates = True
        LoadFile()
    End Sub

    Private Sub MenuValretroToolsBatchToolsPostProcessing_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsBatchToolsPostProcessing.Click
        Dim POST = New BatchPost
        BatchTools.BatchPerformAnalysis = AddressOf BatchPerFormAnalysisWind
        ' Post-processing settings are saved only when the edit dialog returns True.
        If WPFUserInput.Edit(POST, "Batch Post Processing") Then POST.SaveSettings()
    End Sub


    Private Sub MenuValretroToolsGarbage_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsGarbage.Click
        ' Forces a full collection and waits for finalizers, so memory held by released models is
        ' reclaimed at once.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
    End Sub
    Private Sub MenuValretroToolsTest1_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest1.Click
        For Each item In DataTypes2.OrderBy(Function(x) x.Value)
        Next
    End Sub

    Private Sub MenuValretroToolsTest2_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest2.Click
        DataTypes2.Clear()
    End Sub
    Private Sub MenuValretroToolsTest3_Click(sender As Object, e As EventArgs) Handles MenuValretroToolsTest3.Click
        ValretroBox.Show("Test3")
    End Sub

#End Region
    Private Sub ButtonUnitType_Click(sender As Object, e As RoutedEventArgs) Handles ButtonUnitMetric.Click, ButtonUnitImperial.Click
        ' Both unit buttons share this handler; Imperial checked gives "ENGLISH" and anything else
        ' gives "METRIC", then the settings tab is rebuilt and the graphics redrawn in the new
        ' units.
        UnitsGlobal = If(ButtonUnitImperial.IsChecked.GetValueOrDefault(), "ENGLISH", "METRIC")
        LoadTabs()
        Eyeshot3D.Graphics_Refresh()
    End Sub
#Region "Security"
    Private Sub UpdateButtons()
        ' Captions are rebuilt from the current model on every UpdateCC, so they follow standard,
        ' MWFRS method and C&C type changes.
        ButtonStandard.Content = $"Standard: {ASCE.StandardName}"
        ButtonMWFRS.Content = $"MWFRS: {ASCE.Standard.MethodsMWFRS.GetMethodSelectedName}"
        ButtonCC.Content = $"C&C: {ASCE.Standard.CCAnalysis.CCType}"
    End Sub
    Private Sub ButtonStandard_Click(sender As Object, e As RoutedEventArgs) Handles ButtonStandard.Click
        ' The standard, MWFRS and C&C buttons hand their clicks to the settings object, which owns
        ' those selections.
        ASCE.Settings.StandardClick()
    End Sub

    Private Sub ButtonMWFRS_Click(sender As Object, e As RoutedEventArgs) Handles ButtonMWFRS.Click
        ASCE.Settings.MWFRSTypeClick()
    End Sub

    Private Sub ButtonCC_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCC.Click
        ASCE.Settings.CCTypeClick()
    End Sub
#End Region

#Region "File Control"
    Private Sub ButtonWizard_Click(sender As Object, e As RoutedEventArgs) Handles ButtonWizard.Click
        WindWizard.Edit()
    End Sub
    Private Sub NewFile()
        ' All refresh, validation and model-update drawing are suppressed before the model is torn
        ' down, so no handler runs against a half-built model.
        Try
            DisableMainWindowUpdate = True
            DisableGlobalValidation = True
            Eyeshot3D.ShowModelUpdates = False
            ' Parapet count and parapet validation are global state and are reset so nothing
            ' carries over from the previous file.
            App.ParapetCount = 0
            App.IsParapetValidation = False
            ' NewFileSave receives the read/write and save-as callbacks before the structures, C&C
            ' locations and ASCE model are replaced.
            NewFileSave(AddressOf ASCE.FileIOTop, AddressOf SaveAsFile)
            Structures.NewStructures()
            CC.CCLocations = New ClsCCLocations
            RemoveHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
            ASCE = New ClsASCE7
            ' The handler is moved to the new model and DataContext is rebound, so bindings and
            ' redraws follow the new instance.
            AddHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
            DataContext = ASCE
            ' The flags are cleared before LoadTabs so that the tab build runs its refresh,
            ' colouring and validation.
            DisableMainWindowUpdate = False
            DisableGlobalValidation = False
            Eyeshot3D.ShowModelUpdates = True
            LoadTabs()
            UpdateMainMenu()
            EyeshotPanelLayers.UpdateBindings()
        Catch ex As Exception
            ' Any failure is shown to the user instead of ending the application.
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub LoadFile()
        DisableMainWindowUpdate = True
        Eyeshot3D.ShowModelUpdates = False
        DisableGlobalValidation = True
        ' A wait cursor is shown during the read and reset to the arrow once loading finishes.
        Cursor = Cursors.Wait
        ValretroLogAppend("Load File Start")
        RemoveHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        ' A new model is built and bound before READ, so reading fills the instance the window is
        ' already bound to.
        ASCE = New ClsASCE7
        DataContext = ASCE
        ASCE.FileIOTop("READ")
        ' The handler is attached only after READ, so events raised while reading do not trigger
        ' refreshes, and it lands on whichever Building exists once reading is done.
        AddHandler ASCE.Standard.Building.ModelUpdated, AddressOf Eyeshot3D.Graphics_Refresh
        MenuFileRecentFiles.UpdateRecentFiles()
        UpdateMainMenu()
        Eyeshot3D.UpdateSlidersAll()
        EyeshotPanelLayers.UpdateBindings()
        Cursor = Cursors.Arrow
        ButtonUnitMetric.IsChecked = (UnitsGlobal = "METRIC")
        ButtonUnitImperial.IsChecked = (UnitsGlobal = "ENGLISH")
        DisableMainWindowUpdate = False
        ' Drawing is turned back on before the explicit refresh, and validation is switched on
        ' only after that.
        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.Graphics_Refresh()
        DisableGlobalValidation = False
    End Sub


    Private Sub SaveFileNew()
        ' Remembers whether the structure tab was active, switches away for the write, and
        ' reselects it afterwards.
        Dim StructureSelected = TabStructure.IsSelected
        If StructureSelected Then tabMainSettings.IsSelected = True   ' Set to main tab as there is no valid method to save m and cc inputs
        ASCE.FileIOTop("WRITE")
        MenuFileRecentFiles.UpdateRecentFiles()
        UpdateMainMenu()
        TabStructure.IsSelected = StructureSelected     ' Set back to original tab which was selected
    End Sub


    Private Sub SaveFile()
        ' SaveFileMaster is given both the direct save and the save-as path, so a file without a
        ' name can still be saved.
        SaveFileMaster(AddressOf SaveFileNew, AddressOf SaveAsFile)
    End Sub

    Private Sub SaveAsFile()
        ' Saves under a newly chosen name with the "wnd" extension, then writes through
        ' SaveFileNew.
        SaveAsFileMaster("wnd", "Wind", AddressOf SaveFileNew)
    End Sub

#End Region
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            ' If ConfirmExit returns False the close is cancelled and the window stays open;
            ' otherwise the window size is stored and the whole application shuts down.
            If Not ConfirmExit(AddressOf SaveFile) Then
                e.Cancel = True
                Exit Sub
            End If
            WindowSizeSave(Me, "MainWindow")
            Application.Current.Shutdown()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub MenuSettings_Click(sender As Object, e As RoutedEventArgs) Handles MenuSettings.Click
        ' Opens the user settings in the generic input editor with this editor's fixed column
        ' headers and options.
        WPFUserInput.Edit(MasterUserSettings.UserSettings, "User Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, True, Nothing)
    End Sub
End Class
