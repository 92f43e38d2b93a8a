' A WPF dialog that gathers a bug report, saves a copy of the current working file under a dated
' bug-report name, and emails a generated HTML table with the log, that copy and any user-picked
' files attached. The caller opens it through LaunchForm, which saves the copy, fills the fields
' through PopulateBasicInfo and shows the window modally. The user's name and email persist
' between runs as encrypted settings: UserInfoLoad reads them, falling back to an ini file when no
' setting exists, and UserInfoSave writes them on Send or Cancel. FileObject keeps full attachment
' paths and FileList keeps only their names for display, and both are appended and cleared
' together.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Forms
Imports ZalsaDex.SecurityLibrary

Public Class WPFReportBug
    Private ReadOnly Property ExceptionMsg As String
    Private DebugFile As String = ""
    ''' <summary>
    ''' All three settings share one category and default to an empty string; their values hold
    ''' encrypted text, never plain text.
    ''' </summary>
    Private Structure UserInformation
        Private Shared ReadOnly Category As String = NameOf(UserInformation)
        Public Shared ReadOnly UserFirstName As Setting = New Setting(Category, NameOf(UserFirstName), "")
        Public Shared ReadOnly UserLastName As Setting = New Setting(Category, NameOf(UserLastName), "")
        Public Shared ReadOnly UserEmailId As Setting = New Setting(Category, NameOf(UserEmailId), "")
    End Structure

    Public Sub New()
        'This call is required by the designer.
        InitializeComponent()
        ' FileList is created before it is bound, so the list box follows every later Add and
        ' Clear.
        FileList = New ObservableCollection(Of String)()
        AttachmentBox.ItemsSource = FileList
    End Sub
    Public Sub New(ErrorException As Exception)
        Me.New()
        ' Exception.ToString gives the type, message and stack trace; a non-empty ExceptionMsg
        ' later shows the error row, tags the subject and adds an Error row to the mail body.
        ExceptionMsg = ErrorException.ToString()
        TbError.Text = ExceptionMsg
    End Sub
    ''' <summary>
    ''' Only the last match is replaced, so a folder sharing the file's name is untouched:
    ''' "C:\plan\plan.xyz" with "plan" to "plan_BugReport_d" becomes "C:\plan\plan_BugReport_d.xyz".
    ''' When there is no match, the input comes back unchanged.
    ''' </summary>
    Function ReplaceLastIndexOf(originalString As String, wordToReplace As String, replacement As String) As String
        Dim index As Integer = originalString.LastIndexOf(wordToReplace)

        If index <> -1 Then
            Return originalString.Substring(0, index) & replacement & originalString.Substring(index + wordToReplace.Length)
        Else
            Return originalString
        End If
    End Function
    Public Sub LaunchForm(SaveFileNew As Action)
        ' A Nothing argument falls back to the application's own save action.
        If SaveFileNew Is Nothing Then
            SaveFileNew = Valretro_ApplicationInfo.AppInfo.SaveFileNew
        End If
        If Not FileMgmt.CurrentFileName Is Nothing Then
            Dim tempCurrentFileName As String = FileMgmt.CurrentFileName
            ' Split on "." keeps the text before the first dot, so "plan.v2.xyz" gives "plan" as
            ' the base name.
            Dim currentFileName() As String = Path.GetFileName(FileMgmt.CurrentFileName).Split(".")
            Dim selectedFileName As String = currentFileName(0)
            Dim newFileName As String = selectedFileName & String.Format("_BugReport_{0}", DateTime.Now.Date.ToString("yyyy-MM-dd"))
            FileMgmt.CurrentFileName = ReplaceLastIndexOf(FileMgmt.CurrentFileName, String.Format("{0}", currentFileName(0)), String.Format("{0}", newFileName))
            ' DebugFile remembers the path of the copy so BtnSend_Click can attach it.
            DebugFile = FileMgmt.CurrentFileName
            SaveFileNew()
            ' The original name is restored after the save, so the user's working file name is
            ' unchanged once the copy exists.
            FileMgmt.CurrentFileName = tempCurrentFileName
        Else
            ' With no current file, a bare dated name is saved; DebugFile stays empty and
            ' CurrentFileName keeps this report name afterwards.
            FileMgmt.CurrentFileName = String.Format("VALRETRO_BugReport_{0}", DateTime.Now.Date.ToString("yyyy-MM-dd"))
            SaveFileNew()
        End If
        PopulateBasicInfo()
        ValretroLog.ValretroLogStop()
        ' ShowDialog blocks until Close, and the log is stopped for that whole time.
        ShowDialog()
        ValretroLog.ValretroLogResume()
    End Sub
    Private Sub PopulateBasicInfo()
        ValretroLog.ValretroLogAppend("Performing ReportBug", False)
        UserInfoLoad()
        TbFirst.Text = UserFirstName
        TbLast.Text = UserLastName
        TbFrom.Text = UserEmailId
        TbTo.Text = $"support@vendor.example"
        TbTo.IsEnabled = False
        TbSubject.Text = $"Report a Bug for {Valretro_ApplicationInfo.AppInfo.Name} v{Valretro_ApplicationInfo.AppInfo.CurrentVersion}"
        If String.IsNullOrEmpty(ExceptionMsg) Then
            lblError.Visibility = Visibility.Collapsed
            TbError.Visibility = Visibility.Collapsed
            ' With no exception, the error label and box are collapsed and the row height is set
            ' to Auto so the row shrinks away.
            RowError.Height = GridLength.Auto
        Else
            TbSubject.Text &= " (Error)"
            lblError.Visibility = Visibility.Visible
            TbError.Visibility = Visibility.Visible
        End If
    End Sub
    Private Sub BtnValretroLog_Click(sender As Object, e As RoutedEventArgs) Handles BtnValretroLog.Click
        FileOpenInNotepad(ValretroLog.ValretroLogFilePath)
    End Sub

    Private Sub BtnMInput_Click(sender As Object, e As RoutedEventArgs) Handles BtnMInput.Click
        ' After LaunchForm with an open file, this opens the restored working file, not the dated
        ' copy.
        FileOpenInNotepad(FileMgmt.CurrentFileName)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        ' The name properties change only on Send, so Cancel writes back the values loaded at
        ' launch, re-encrypted.
        UserInfoSave()
        Close()
    End Sub

    Private Sub BtnSend_Click(sender As Object, e As RoutedEventArgs) Handles BtnSend.Click
        Dim IsError As Boolean

        ' Any blank field, or a From address with no "@", fails the check; one message is shown
        ' and the dialog stays open.
        If String.IsNullOrWhiteSpace(TbFirst.Text) Then IsError = True
        If String.IsNullOrWhiteSpace(TbLast.Text) Then IsError = True
        If String.IsNullOrWhiteSpace(TbFrom.Text) Then IsError = True
        If Not TbFrom.Text.Contains("@") Then IsError = True
        If String.IsNullOrWhiteSpace(TbTo.Text) Then IsError = True
        If String.IsNullOrWhiteSpace(TbDescription.Text) Then IsError = True

        If IsError Then
            ValretroBox.Show("All the Information is required.", Valretro_ApplicationInfo.AppInfo.Name)
        Else
            Dim bodyhtml As String = GenerateBody(TbDescription.Text)
            ' The log, the current file and DebugFile come first, even when DebugFile is empty;
            ' after them come user-picked files by their full paths.
            Dim SelectedInfiles As List(Of String) = New List(Of String) From {
                       ValretroLog.ValretroLogFilePath,
                       FileMgmt.CurrentFileName,
                       DebugFile
                   }
            For Each item In FileObject
                SelectedInfiles.Add(item)
            Next
            ' The trimmed values are saved before sending, so they are kept even if the mail
            ' fails.
            UserFirstName = TbFirst.Text.Trim()
            UserLastName = TbLast.Text.Trim()
            UserEmailId = TbFrom.Text.Trim()
            UserInfoSave()

            If email.SendEmail(TbFrom.Text, TbSubject.Text, TbTo.Text, bodyhtml, SelectedInfiles) Then
                ValretroBox.Show("The Report Has Been Sent Successfully." & Environment.NewLine, Valretro_ApplicationInfo.AppInfo.Name)
            Else
                ValretroBox.Show("The Report Could Not Be Sent At Present." & Environment.NewLine, Valretro_ApplicationInfo.AppInfo.Name)
            End If
            ' The dialog closes whether or not the send succeeded.
            Close()

        End If
    End Sub
    ''' <summary>
    ''' Each row pairs a bold label with a value; the description fills a final two-column cell,
    ''' replaced by a placeholder when blank.
    ''' </summary>
    Private Function GenerateBody(bodyMessage As String) As String
        Dim DtTblStr As String = ""
        DtTblStr += ("<TABLE BORDER='1' CELLPADDING='3'>")
        DtTblStr += ("<TR>")
        DtTblStr += ("<TD WIDTH=25%><B> Application </B></TD>")
        DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", Valretro_ApplicationInfo.AppInfo.WindowTitleShort()))
        DtTblStr += ("</TR>")
        DtTblStr += ("<TR>")
        DtTblStr += ("<TD WIDTH=25%><B> LicenseId </B></TD>")
        DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", MLicense.LicenseID))
        DtTblStr += ("</TR>")
        DtTblStr += ("<TR>")
        DtTblStr += ("<TD WIDTH=25%><B> First Name </B></TD>")
        DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", TbFirst.Text))
        DtTblStr += ("</TR>")
        DtTblStr += ("<TR>")
        DtTblStr += ("<TD WIDTH=25%><B> Last Name </B></TD>")
        DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", TbLast.Text))
        DtTblStr += ("</TR>")
        DtTblStr += ("<TR>")
        DtTblStr += ("<TD WIDTH=25%><B> Email </B></TD>")
        DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", TbFrom.Text))
        DtTblStr += ("</TR>")
        ' The Error row appears only when the dialog was opened with an exception.
        If Not String.IsNullOrEmpty(ExceptionMsg) Then
            DtTblStr += ("<TR>")
            DtTblStr += ("<TD WIDTH=25%><B> Error </B></TD>")
            DtTblStr += (String.Format("<TD WIDTH=60%> {0} </TD>", ExceptionMsg))
            DtTblStr += ("</TR>")
        End If
        DtTblStr += ("<TR><TD COLSPAN='2'>")
        DtTblStr += If(Not IsBlank(bodyMessage), bodyMessage, " No Description Entered ")
        DtTblStr += ("</TD></TR>")
        DtTblStr += ("</TABLE>")
        Return DtTblStr
    End Function



    ''' <summary>
    ''' These hold plain-text copies of the stored settings and stay empty until UserInfoLoad runs.
    ''' </summary>
    Private Property UserFirstName As String = ""
    Private Property UserLastName As String = ""
    Private Property UserEmailId As String = ""


    Private Sub UserInfoLoad()

        ' Only the first-name setting is checked; the other two are read on the assumption that
        ' they exist alongside it.
        If UserInformation.UserFirstName.Exists Then
            UserFirstName = IntegrationEncryption.Decrypt(CStr(UserInformation.UserFirstName))
            UserLastName = IntegrationEncryption.Decrypt(CStr(UserInformation.UserLastName))
            UserEmailId = IntegrationEncryption.Decrypt(CStr(UserInformation.UserEmailId))
        Else
            ' With no settings, values come from the ini file and are saved at once, which creates
            ' the settings.
            OldFileIOReadOnly()
            UserInfoSave()
        End If
    End Sub
    Private Sub UserInfoSave()

        UserInformation.UserFirstName.Value = IntegrationEncryption.Encrypt(UserFirstName)
        UserInformation.UserLastName.Value = IntegrationEncryption.Encrypt(UserLastName)
        UserInformation.UserEmailId.Value = IntegrationEncryption.Encrypt(UserEmailId)

        Settings.SaveXML()
    End Sub


    Private Sub OldFileIOReadOnly()
        Try
            Dim inifile As String = Valretro_ApplicationInfo.AppInfo("UserInfo.ini")
            If File.Exists(inifile) Then
                Dim temptext1 As String = File.ReadAllText(inifile, System.Text.Encoding.ASCII)
                Dim temptext2 As String = IntegrationEncryption.Decrypt(temptext1)
                ' The decrypted text is expected as first|last|email; a whitespace-only part
                ' becomes "".
                Dim splitValues As String() = temptext2.Split("|")
                UserFirstName = If(String.IsNullOrWhiteSpace(splitValues(0)), "", splitValues(0).Trim())
                UserLastName = If(String.IsNullOrWhiteSpace(splitValues(1)), "", splitValues(1).Trim())
                UserEmailId = If(String.IsNullOrWhiteSpace(splitValues(2)), "", splitValues(2).Trim())
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnTextFileInput_Click(sender As Object, e As RoutedEventArgs) Handles BtnTextFileInput.Click
        OpenFileExplorerAndAttachFile()
    End Sub

    ''' <summary>
    ''' FileObject and FileList are filled in step, so entries at the same index describe the same
    ''' file.
    ''' </summary>
    Public FileObject As New List(Of String)
    Public FileList As ObservableCollection(Of String)
    Public Sub OpenFileExplorerAndAttachFile()
        ' Open a file dialog for the user to select a file
        Dim fileDialog As New OpenFileDialog()
        fileDialog.Filter = "All Files (*.*)|*.*"
        If fileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Get the selected file name
            Dim selectedFileName As String = fileDialog.FileName
            FileObject.Add(selectedFileName)
            FileList.Add(Path.GetFileName(selectedFileName))

            If FileList.Count > 0 Then
                BtnRemoveFileInput.Visibility = Visibility.Visible
            End If
            System.Windows.Forms.MessageBox.Show("File selected: " & selectedFileName)
        End If

    End Sub

    Private Sub BtnRemoveFileInput_Click(sender As Object, e As RoutedEventArgs) Handles BtnRemoveFileInput.Click
        ' This clears every attachment at once, not just the selected one, and hides the button
        ' again.
        FileObject.Clear()
        FileList.Clear()
        BtnRemoveFileInput.Visibility = Visibility.Hidden
    End Sub
End Class
