' Serves as the application's main menu. From here the user can start a new lifting system, design
' a single lug, import a stack file, or reopen an existing .lft or .lug file, and each choice is
' sent to FileMgmt.LiftForm or FileMgmt.LugForm. The window registers itself as
' FileMgmt.SelectAnalysisTypeForm so that sub-forms can come back through LaunchForm, which hides
' the caller and shows this window again. Which buttons are enabled follows
' SecurityLibrary.LicenseLevel and is refreshed on every SecurityStatusChanged event. Closing this
' window shuts down the whole application.
Imports System.Windows
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.WPFHelpers
Imports Microsoft.Win32
Imports ZalsaDex

Public Class WPFSelectAnalysis

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FileMgmt.SelectAnalysisTypeForm = Me
        ' The handler is attached before SetupModules, so a status change raised during setup
        ' already refreshes the buttons; the direct UpdateMenus call below covers the case where
        ' no event fires.
        AddHandler ZalsaDex.SecurityLibrary.SecurityStatusChanged, AddressOf UpdateMenus
        ZalsaDex.SecurityLibrary.SetupModules()
        UpdateMenus()
        ' Both recent-file menus share RecentFileLoad, which opens whatever
        ' FileMgmt.CurrentFileName holds at the moment it runs.
        LiftMenuFileRecentFiles.BuildMenu(RecentFiles.PreviousFiles, AddressOf RecentFileLoad, "Recent Lift Files")
        LugMenuFileRecentFiles.BuildMenu(RecentFiles.LugPreviousFiles, AddressOf RecentFileLoad, "Recent Lug Files")
        ' If CurrentFileName is already set when the window is built, the matching sub-form opens
        ' at once; a blank name does nothing.
        OpenSubFormFromFile()
    End Sub
    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The event is shared, so without this removal the library would keep a reference to the
        ' closed window and keep calling UpdateMenus on it.
        RemoveHandler ZalsaDex.SecurityLibrary.SecurityStatusChanged, AddressOf UpdateMenus

    End Sub
    ''' <summary>
    ''' Chooses the sub-form by file extension, ignoring case because of ToLower, so "Job.LFT" opens
    ''' LiftForm.LaunchForm(False). A missing file or an unknown extension only shows a warning, and
    ''' CurrentFileName is left unchanged.
    ''' </summary>
    Private Sub OpenSubFormFromFile()
        If Not IsBlank(ZalsaDex.FileMgmt.CurrentFileName) Then
            If Not FileExtensions.FileExists(ZalsaDex.FileMgmt.CurrentFileName) Then
                ValretroBox.Show(String.Format("The file {0} does not exist or could not be found.  " &
                                                        "Select File - Open to browse for a valid file.",
                                                        ZalsaDex.FileMgmt.CurrentFileName), "Invalid File",
                             MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            Select Case IO.Path.GetExtension(ZalsaDex.FileMgmt.CurrentFileName).ToLower
                Case ".lug"
                    FileMgmt.LugForm.LaunchForm()
                Case ".lft"
                    FileMgmt.LiftForm.LaunchForm(False)
                Case Else
                    ValretroBox.Show(
                        String.Format(
                            "The file {0} is not a valid QualaTia File.  Select File - Open to browse for a valid file.",
                            ZalsaDex.FileMgmt.CurrentFileName), "Invalid File",
                        MessageBoxButton.OK, MessageBoxImage.Warning)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Sub-forms call this to return to the main menu. Yes runs saveFile and then continues, No
    ''' continues without saving, and Cancel changes nothing. Clearing CurrentFileName stops a later
    ''' OpenSubFormFromFile from reopening the same file. An exception, including one thrown from
    ''' saveFile, is reported through WPFError before Hide, so the old window stays visible.
    ''' </summary>
    Public Sub LaunchForm(saveFile As SaveFileDelegate, oldWindow As Window)
        Try
            Dim dialogResult As MessageBoxResult = ValretroBox.Show("Do you want to save changes before returning to Main Menu?", "Save Changes?", MessageBoxButton.YesNoCancel)
            If dialogResult = MessageBoxResult.Yes Then
                saveFile.Invoke()
            ElseIf dialogResult = MessageBoxResult.Cancel Then
                Exit Sub
            End If
            ZalsaDex.FileMgmt.CurrentFileName = ""

            oldWindow.Hide()
            Me.Show()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub Lifting_Click(sender As Object, e As EventArgs) Handles BtnLifting2.Click, BtnLifting1.Click
        ' UpdateMenus always sets both lifting buttons to the same state, so checking BtnLifting1
        ' covers both of them.
        If Not BtnLifting1.IsEnabled Then
            ValretroBox.Show("Please upgrade to Pro version to enable Lifting System option.", "QualaTia", MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            ' True is passed for a new lifting system, while the file-open and import paths pass
            ' False.
            FileMgmt.LiftForm.LaunchForm(True)
        End If
    End Sub

    Private Sub Lug_Click(sender As Object, e As EventArgs) Handles BtnLug2.Click, BtnLug1.Click
        IsLiftSysUI = False
        FileMgmt.LugForm.LaunchForm()
    End Sub

    Private Sub ValretroStackImport_Click(sender As Object, e As EventArgs) Handles BtnValretroStackImport1.Click, BtnValretroStackImport2.Click
        Dim ValretroStackForm As New WPFValretroStackFile
        ' The path starts as a placeholder name. Unless LaunchForm replaces it with a real file,
        ' the FileExists check skips the import.
        Dim ValretroStackPath As String = "File Missing"
        ValretroStackForm.LaunchForm(ValretroStackPath)
        If FileExists(ValretroStackPath) Then
            ' A new ClsLiftSys replaces any lifting system already held in LiftSys.
            LiftSys = New ClsLiftSys With {.Wiz_Selected = "Wiz_Lift_Stack"}
            With LiftSys.Lift_Stack
                .ValretroStackFile = ValretroStackPath
                ' This first read fills ValretroStackLift, which supplies the lug IDs and
                ' dimensions used below.
                .FileIOValretroStack("READ")

                Dim UprLugItem As New ClsLug() With {.SelectedID = LiftSys.Lift_Stack.ValretroStackLift.LiftID}
                ' A value of zero or less falls back to a default: a 36 in diameter, a 1/4 in
                ' wall, and an upper offset of 0.5, which is stored in feet.
                Dim Dcyl As Double = If(LiftSys.Lift_Stack.ValretroStackLift.Lift_Dcyl > 0, LiftSys.Lift_Stack.ValretroStackLift.Lift_Dcyl, 36)
                Dim Tcyl As Double = If(LiftSys.Lift_Stack.ValretroStackLift.Lift_Tcyl > 0, LiftSys.Lift_Stack.ValretroStackLift.Lift_Tcyl, 1 / 4)
                Dim Hl As Double = If(LiftSys.Lift_Stack.ValretroStackLift.UprLongOffset > 0, LiftSys.Lift_Stack.ValretroStackLift.UprLongOffset, 1 / 2)
                With UprLugItem.SelectedLug
                    .AttachCylinder.Dcyl.Inches.Value = Dcyl
                    .AttachCylinder.Tcyl.Inches.Value = Tcyl
                    .Hl.Feet.Value = Hl
                End With
                ' The description follows the lug type, and any ID other than the two cylinder
                ' types is labelled "Lift Lugs".
                Select Case UprLugItem.SelectedId
                    Case "Lug_Cylinder_Trunnion"
                        UprLugItem.Description = "Trunnions"
                    Case "Lug_Cylinder_Stub"
                        UprLugItem.Description = "Trunnion Stubs"
                    Case Else
                        UprLugItem.Description = "Lift Lugs"
                End Select
                LiftSys.Lugs.Add(UprLugItem)
                Dim LwrLugItem As New ClsLug() With {.SelectedID = LiftSys.Lift_Stack.ValretroStackLift.TailID}
                Dim Dcyl2 As Double = If(LiftSys.Lift_Stack.ValretroStackLift.Tail_Dcyl > 0, LiftSys.Lift_Stack.ValretroStackLift.Tail_Dcyl, 36)
                Dim Tcyl2 As Double = If(LiftSys.Lift_Stack.ValretroStackLift.Tail_Tcyl > 0, LiftSys.Lift_Stack.ValretroStackLift.Tail_Tcyl, 1 / 4)
                ' A positive LwrRadOffset is multiplied by 12 and stored in inches, so 1.5 becomes
                ' 18. Otherwise the offset is half the diameter plus 0.5, so a 36 in diameter
                ' gives 18.5 in.
                Dim Hl2 As Double = If(LiftSys.Lift_Stack.ValretroStackLift.LwrRadOffset > 0, LiftSys.Lift_Stack.ValretroStackLift.LwrRadOffset * 12, Dcyl2 / 2.0R + 0.5R)
                With LwrLugItem.SelectedLug
                    .AttachCylinder.Dcyl.Inches.Value = Dcyl2
                    .AttachCylinder.Tcyl.Inches.Value = Tcyl2
                    .Hl.Inches.Value = Hl2
                End With
                LwrLugItem.Description = "Tailing Lug"
                LiftSys.Lugs.Add(LwrLugItem)
                With LiftSys.Lift_Stack
                    .Lug1Selected = UprLugItem
                    .Lug2Selected = LwrLugItem
                    ' The link flag is set and the stack file is read again after both lugs are
                    ' attached. The values from that second read then fill the lift, tail and COG
                    ' lengths in feet and the weight in lb.
                    .IsValretroStackLink.Value = True
                    .ValretroStackFile = ValretroStackPath
                    .FileIOValretroStack("READ")
                    .Llift.Feet.Value = .ValretroStackLift.LiftUpr
                    .Ltail.Feet.Value = .ValretroStackLift.LiftLwr
                    .Lcog.Feet.Value = .ValretroStackLift.COG
                    .Wt.Lb.Value = .ValretroStackLift.Wt

                End With
                ' CurrentFileName becomes the stack file path, so the lift form opens under that
                ' name.
                ZalsaDex.FileMgmt.CurrentFileName = String.Format("{0}", ValretroStackPath)
                FileMgmt.LiftForm.LaunchForm(False)
            End With
        End If
    End Sub

    ''' <summary>
    ''' The tooltips are reset on every call, so a change from Standard back to Pro restores the
    ''' normal text. Pro and Ult enable everything. Standard disables lifting and import and shows
    ''' the reason. Any other level enables lifting but disables import.
    ''' </summary>
    Private Sub UpdateMenus()
        BtnLifting1.ToolTip = "Create a lifting system using one of the built in templates"
        BtnLifting2.ToolTip = BtnLifting1.ToolTip
        BtnValretroStackImport1.ToolTip = "Import a ValretroStack file that will speed up the process of creating a lifting system."
        BtnValretroStackImport2.ToolTip = BtnValretroStackImport1.ToolTip
        BtnLug1.ToolTip = "Design a single lifting lug where you design and enter the loads to be used for the lifting lug."
        BtnLug2.ToolTip = BtnLug1.ToolTip
        BtnLiftandLug.ToolTip = "Open an existing file that is either a lifting sytem (*.lft) or a lifting lug (*.lug)"
        BtnExit.ToolTip = "Exit and close the application"


        Select Case SecurityLibrary.LicenseLevel
            Case "Pro", "Ult"
                BtnLifting1.IsEnabled = True
                BtnLifting2.IsEnabled = True
                BtnValretroStackImport1.IsEnabled = True
                BtnValretroStackImport2.IsEnabled = True
            Case "Standard"
                BtnLifting1.IsEnabled = False
                BtnLifting2.IsEnabled = False
                BtnValretroStackImport1.IsEnabled = False
                BtnValretroStackImport2.IsEnabled = False
                Dim disablereason As String = "This feature is only available for Pro licenses."
                BtnLifting1.ToolTip = disablereason
                BtnLifting2.ToolTip = disablereason
                BtnValretroStackImport1.ToolTip = disablereason
                BtnValretroStackImport2.ToolTip = disablereason
            Case Else
                BtnLifting1.IsEnabled = True
                BtnLifting2.IsEnabled = True
                BtnValretroStackImport1.IsEnabled = False
                BtnValretroStackImport2.IsEnabled = False
        End Select

        Title = ZalsaDex.Valretro_ApplicationInfo.AppInfo.WindowTitleLong(Nothing)
    End Sub

    Private Sub BtnExit_Click(sender As Object, e As EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    Private Sub MnuHelpContent_Click(sender As Object, e As EventArgs) Handles MnuHelpContent.Click
        ' Help is opened through the shared LiftSys object.
        LiftSys.DisplayHelp()
    End Sub


    Private Sub MnuAbout_Click(sender As Object, e As EventArgs) Handles MnuAbout.Click
        Dim About As New WPFAbout
        About.ShowDialog()
    End Sub

    Private Sub MnuCheckforUpdate_Click(sender As Object, e As EventArgs) Handles MnuCheckforUpdate.Click
        SecurityLibrary.CheckForUpdates(True)
    End Sub

    Private Sub MnuRevisionHistory_Click(sender As Object, e As EventArgs) Handles MnuRevisionHistory.Click
        WPFOutput.ViewRevisions(LugVersionHistory.GetVersionHistory())
    End Sub

    Private Sub TeamviewerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TeamviewerToolStripMenuItem.Click
        MainMenus.OpenTeamviewer()
    End Sub

    Private Sub BtnLiftandLug_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click, BtnLiftandLug.Click
        ' The filter's first entry shows both extensions together, and the next two show each one
        ' alone.
        Dim ofd As New OpenFileDialog With {.Title = "Open Table Of Contents",
            .Filter = "Lifts & Lugs|*.lft;*.lug|Lifts|*.lft|Lugs|*.lug",
            .RestoreDirectory = True}
        ' Cancel makes ShowDialog return False, so the empty first branch runs and only an
        ' accepted dialog goes on to open the file.
        If Not ofd.ShowDialog Then
        Else
            If Not ofd.FileName = "" Then
                If ofd.CheckFileExists Then
                    ZalsaDex.FileMgmt.CurrentFileName = ofd.FileName
                    OpenSubFormFromFile()
                End If
            End If
        End If
    End Sub
    Private Sub RecentFileLoad()
        ' Recent-file entries go through the same extension dispatch as File - Open.
        OpenSubFormFromFile()
    End Sub

    Private Sub WPFSelectAnalysis_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' ApplicationExiting is set before Shutdown, so code that runs while other windows close
        ' during shutdown can read it.
        FileMgmt.ApplicationExiting = True
        Application.Current.Shutdown()
    End Sub

    Private Sub MnuFile_Click(sender As Object, e As RoutedEventArgs) Handles MnuFile.Click

    End Sub

    Private Sub WPFSelectAnalysis_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        ' Val turns the default "0000" into 0, so the revision history appears whenever the stored
        ' version is lower than the running version or no version has been stored.
        If ZalsaDex.Valretro_ApplicationInfo.AppInfo.CurrentVersion > Val(Settings.Value("ValretroLibraryGeneral", "ShowRevisionVersion", "0000")) Then
            WPFOutput.ViewRevisions(LugVersionHistory.GetVersionHistory)
        End If
    End Sub
End Class
