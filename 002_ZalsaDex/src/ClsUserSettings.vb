' Two settings classes expose buttons to a shared user-input editor through IUserInput.
' ClsPathSettings keeps the default folder for new project files inside a Setting object, starts
' it at the user's Documents folder, and lets a folder browser dialog replace it. ClsUserSettings
' is a top-level menu of two buttons: one opens the editor on MasterReportSettings.ReportSettings
' and the other on MasterPathSettings.PathSettings. If the active window is itself a WPFUserInput,
' it is hidden while the nested editor runs and restored afterwards. Both classes return their
' buttons from UserInput and build help text from the same objects.
Imports System.Windows
Imports Ookii.Dialogs.Wpf


<Serializable()> Partial Public Class ClsPathSettings
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' Backing store for SelectedPath. Reads and writes go through its Value, so the path is held
    ''' by this Setting rather than by a plain string field.
    ''' </summary>
    Private selectedPathSetting As Setting

    ''' <summary>
    ''' The Setting must be created before the button, because the button's arguments read
    ''' SelectedPath at once. With the order reversed, the Value lookup would run on Nothing.
    ''' </summary>
    Sub New()

        'Ensure default filepath of new file is always pointing to the stored filepath.
        selectedPathSetting = New Setting("PathSettings", "DefaultPath", $"{System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)}")
        'UI
        '--------------------------------------------------------------------------------------------
        Dim ButtonPathUI = New UIButton(Me, NameOf(ButtonPathText), $"Path", $"{SelectedPath}", NameOf(PathUI)) With {
            .Description = "Default new project file path.",
            .ClickMethod = New Action(AddressOf PathClick),
            .Col0Color = System.Windows.Media.Brushes.Aqua}
        PathUI = ButtonPathUI
        '--------------------------------------------------------------------------------------------

    End Sub

    'Default path 
    Public Property SelectedPath As String
        Get
            Return selectedPathSetting.Value
        End Get
        Set(value As String)
            selectedPathSetting.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Shortens long paths for the button caption by keeping only the last three segments after an
    ''' ellipsis.
    ''' </summary>
    Public ReadOnly Property ButtonPathText As String

        Get
            'Provides a way to get the title for the button text on the selct path button.
            Dim SplitPath() = SelectedPath.Split(IO.Path.DirectorySeparatorChar)

            ' Example: "C:\A\B\C\D" splits into five parts, Skip(2) keeps "B", "C" and "D", and
            ' the caption becomes "...\B\C\D". A path of three or fewer parts, such as "C:\A\B",
            ' is returned unchanged.
            If SplitPath.Length > 3 Then
                Return $"...{IO.Path.DirectorySeparatorChar}{String.Join(IO.Path.DirectorySeparatorChar, SplitPath.Skip(SplitPath.Length - 3))}"
            Else
                Return SelectedPath
            End If
        End Get
    End Property

    Public Property PathUI As UIButton

    ''' <summary>
    ''' Opens the Windows Forms folder browser at the current path. SelectedPath is overwritten only
    ''' when the dialog returns OK, so cancelling or closing the dialog keeps the old value. The
    ''' Using block disposes the dialog afterwards.
    ''' </summary>
    Private Sub PathClick()
        'Intended use: Allow the user to pick an updated path new project files should be saved to.
        '-----------------
        Using Dialog = New System.Windows.Forms.FolderBrowserDialog
            With Dialog
                .Description = "Select the folder you wish to save project files to."     'Text that displays at the top of the window 
                .ShowNewFolderButton = True
                ' Seeds the dialog so it opens on the folder already stored.
                .SelectedPath = SelectedPath
            End With
            If Dialog.ShowDialog = Forms.DialogResult.OK Then
                SelectedPath = Dialog.SelectedPath
            End If
        End Using
    End Sub

    'COMMON IUSERINPUT COMPONENTS - AS REQUIRED FOR INTERFACE
    '-----------------------------------------------------------------------------------------------------------------------------------------

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Exposes the single path button as this object's only editable entry.
            Return New IEntry() {PathUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim ret As New ClsOutput_Collection()
            ' Help is assembled top-down: a bold header, a bullet line of explanation, then the
            ' standard block for this object at TOC level 0, with blank lines between the parts.
            ret.AddHdr(0, "Default Path Settings", "Default Path Settings", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            ret.AddBlank()
            ret.AddLineMulti("• Sets the default path of new files to a specific folder", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            ret.AddBlank()
            ret.Add(HelpBuilders.HelpBuilder.Standard(Me, "Path Settings", "Path Settings", "", "", Nothing, 0, System.Windows.HorizontalAlignment.Center))
            ret.AddBlank()
            Return ret
        End Get
    End Property

End Class

<Serializable()> Public Class ClsUserSettings
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' Each button receives the name of its caption property and of the property that holds it,
    ''' plus an Action that runs when it is clicked.
    ''' </summary>
    Sub New()

        'Report Settings UI
        '--------------------------------------------------------------------------------------------
        Dim ButtonReportSettingsUI = New UIButton(Me, NameOf(ButtonReportSettingsText), $"ReportSettings", $"Click to Edit Report Settings.", NameOf(ReportSettingsUI)) With {
            .Description = "Report Settings",
            .ClickMethod = New Action(AddressOf ReportSettingsClick),
            .Col0Color = System.Windows.Media.Brushes.Aqua}
        ReportSettingsUI = ButtonReportSettingsUI
        '--------------------------------------------------------------------------------------------

        'Default path settings UI
        '--------------------------------------------------------------------------------------------
        Dim ButtonPathSettingsUI = New UIButton(Me, NameOf(ButtonPathSettingsText), $"PathSettings", $"Click to Edit the default filepath of a new file.", NameOf(PathSettingsUI)) With {
            .Description = "Path Settings",
            .ClickMethod = New Action(AddressOf PathSettingsClick),
            .Col0Color = System.Windows.Media.Brushes.Aqua}
        PathSettingsUI = ButtonPathSettingsUI
        '--------------------------------------------------------------------------------------------

    End Sub

    Public ReadOnly Property ButtonReportSettingsText As String
        Get
            Return $"Report Settings"
        End Get
    End Property
    Public Property ReportSettingsUI As UIButton

    Private Sub ReportSettingsClick()
        ' Picks the window that currently has focus. OfType keeps only WPF windows, and
        ' DefaultIfEmpty supplies the main window when the collection is empty. FirstOrDefault
        ' then takes the first window whose IsActive is True.
        Dim ActiveWindow As Window = Application.Current.Windows.OfType(Of Window).DefaultIfEmpty(Application.Current.MainWindow).FirstOrDefault(Function(x) x.IsActive = True)

        ' When the click comes from inside an existing editor window, that window is hidden for
        ' the nested edit. After Edit returns, it is shown, activated and focused again so control
        ' goes back to it.
        If ActiveWindow.GetType = GetType(WPFUserInput) Then
            ActiveWindow.Hide()
            WPFUserInput.Edit(MasterReportSettings.ReportSettings, "Report Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, False, Nothing)
            ActiveWindow.Show()
            ActiveWindow.Activate()
            ActiveWindow.Focus()
        Else
            ' Any other active window is left as it is and the editor opens over it.
            WPFUserInput.Edit(MasterReportSettings.ReportSettings, "Report Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, False, Nothing)
        End If

    End Sub

    Public ReadOnly Property ButtonPathSettingsText As String
        Get
            Return $"Path Settings"
        End Get
    End Property
    Public Property PathSettingsUI As UIButton

    ''' <summary>
    ''' Follows the same hide, edit and restore pattern as ReportSettingsClick, but edits the shared
    ''' path settings object instead.
    ''' </summary>
    Private Sub PathSettingsClick()
        Dim ActiveWindow As Window = Application.Current.Windows.OfType(Of Window).DefaultIfEmpty(Application.Current.MainWindow).FirstOrDefault(Function(x) x.IsActive = True)

        If ActiveWindow.GetType = GetType(WPFUserInput) Then
            ActiveWindow.Hide()
            WPFUserInput.Edit(MasterPathSettings.PathSettings, "Path Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, False, Nothing)
            ActiveWindow.Show()
            ActiveWindow.Activate()
            ActiveWindow.Focus()
        Else
            WPFUserInput.Edit(MasterPathSettings.PathSettings, "Path Settings", "Parameters", "Description", "Value", "Units", False, True, True, False, 10, False, Nothing)
        End If
    End Sub

    'COMMON IUSERINPUT COMPONENTS - AS REQUIRED FOR INTERFACE
    '-----------------------------------------------------------------------------------------------------------------------------------------

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Returns both buttons, report settings first.
            Return New IEntry() {ReportSettingsUI, PathSettingsUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help comes entirely from the standard builder, with the caller's TOCLevel passed
            ' through so the block can nest under a parent's table of contents.
            Return HelpBuilders.HelpBuilder.Standard(Me, "User Settings", "User Settings", "", "", Nothing, TOCLevel, System.Windows.HorizontalAlignment.Center)
        End Get
    End Property

End Class
