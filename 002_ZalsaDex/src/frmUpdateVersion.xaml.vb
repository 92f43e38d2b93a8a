Imports System.Net.NetworkInformation
Imports System.Net.WebClient
Imports System.Net
Imports System.Windows

''' <summary>
''' Asks whether to install a newer version. It can download the installer itself, with a progress
''' bar, and run it when the download finishes.
''' </summary>
Public Class WPFUpdateVersion

    ''' <summary>
    ''' Set only when the user chooses the in-window update; callers can read it after LaunchForm
    ''' returns.
    ''' </summary>
    Public Property IsYes As Boolean = False
    '''This form launches when an update is needed
    Public Sub LaunchForm(Msg As String, Old_Version As String, New_Version As String)
        lblInfo.Text = $"A New version {New_Version} is available!"


        lblVersionNumber.Text = $"You currently have version {Old_Version}"
        RichTbInfo.AppendText($"{Msg}{vbNewLine}Do you wish to download the update to the software?")
        PgVersionDownload.Visibility = Visibility.Hidden
        StkProgress.Visibility = Visibility.Hidden
        ' ShowDialog blocks until one of the button handlers or a finished download closes the
        ' window.
        ShowDialog()
    End Sub

    'Holds onto the download file
    Private Sub Wc_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        'When the download is completed, check for errors. Otherwise install the software
        If e.Error Is Nothing Then
            ' The downloaded installer is started from the path that BtnUpdate_Click stored in
            ' FileMgmt.CurrentFileName, then the dialog closes.
            Process.Start(FileMgmt.CurrentFileName)
            Close()
        Else
            ' On failure the buttons and window border come back, so the user can pick another
            ' option.
            ButtonBar.Visibility = Visibility.Visible
            WindowStyle = WindowStyle.SingleBorderWindow
            ValretroBox.Show("Unable to download exe, please check your connection", "Download failed!", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub

    'Updates progress bar
    Private Sub Wc_DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        PgVersionDownload.Value = e.ProgressPercentage
        ' When the percentage reaches the maximum, the bar is reset to 0.
        If PgVersionDownload.Value.IsMatch(PgVersionDownload.Maximum, 0.01) Then PgVersionDownload.Value = 0
    End Sub

    'Calls the pdf.
    Private Sub LblInfo_LinkClicked(sender As Object, e As RoutedEventArgs) Handles RevisionLink.Click
        ' Opens the revision history PDF, whose file name is built from the lower-cased
        ' application name.
        Process.Start($"http://www.vendor.example/downloads/software/{Valretro_ApplicationInfo.AppInfo.Name.ToLower()}revisionhistory.pdf")
    End Sub

    Private Sub BtnUpdate_Click(sender As Object, e As EventArgs) Handles BtnUpdate.Click
        IsYes = True
        Dim File As String

        ' Switches to the progress view and hides the buttons and window chrome, so nothing else
        ' can be clicked during the download.
        StkProgress.Visibility = Visibility.Visible
        PgVersionDownload.Visibility = Visibility.Visible
        RichTbInfo.Visibility = Visibility.Hidden
        ButtonBar.Visibility = Visibility.Hidden
        WindowStyle = WindowStyle.None
        File = $"{Valretro_ApplicationInfo.AppInfo.Name.ToLower()}install.exe"
        Dim webAddress As String = $"https://www.vendor.example/downloads/software/{File}"
        Dim uri1 As Uri = New Uri(webAddress)
        'Clear all files from "Temp\Valretro\" directory 
        FileMgmt.CurrentFileName = VersionRollback.LocalDownloadPath(File)
        Dim wc As System.Net.WebClient = New WebClient
        wc.DownloadFileAsync(uri1, FileMgmt.CurrentFileName)

        AddHandler wc.DownloadProgressChanged, New System.Net.DownloadProgressChangedEventHandler(AddressOf Wc_DownloadProgressChanged)
        AddHandler wc.DownloadFileCompleted, New System.ComponentModel.AsyncCompletedEventHandler(AddressOf Wc_DownloadFileCompleted)

    End Sub

    'Opens the installer download in the browser
    Private Sub BtnContinuewithoutUpdate_Click(sender As Object, e As EventArgs) Handles BtnCUpdate.Click
        Process.Start($"https://www.vendor.example/downloads/software/{Valretro_ApplicationInfo.AppInfo.Name.ToLower()}install.exe")
        Close()
    End Sub

    Private Sub BtnRemidMeLater_Click(sender As Object, e As EventArgs) Handles BtnRML.Click
        ' Records the reminder date through SecurityLibrary before closing. IsYes stays False.
        SecurityLibrary.SaveValretroUpdateVersionDate()
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Close()
    End Sub


End Class
