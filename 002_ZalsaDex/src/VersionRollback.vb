Imports System.IO
Imports System.Web
Imports System.Net
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows
Imports System.Media
Imports ZalsaDex.Valretro_ApplicationInfo

''' <summary>
''' Menu entry whose submenu lists the previous RevisionCount versions; choosing one downloads that
''' version's installer, starts it and shuts the application down.
''' </summary>
Public Class VersionRollback
    Inherits MenuItem

    ''' <summary>
    ''' Number of older versions offered in the submenu.
    ''' </summary>
    Private Const RevisionCount As Integer = 10

    ' Get 16x Image from Folder
    Private Function GetImage(ByVal location As String) As Image
        ' The pack URI loads the icon from resources built into the ZalsaDex assembly, so location
        ' is just a file name under Forms/MainForm/Icons.
        Dim SourceUri As New Uri($"pack://application:,,,/ZalsaDex;component/Forms/MainForm/Icons/{location}")
        Dim ImgSource As BitmapImage = New BitmapImage(SourceUri)
        Dim Image As New Image()
        Image.Source = ImgSource
        Return Image
    End Function

    Sub New()
        Header = "Rollback to Previous Update"
        Background = New BrushConverter().ConvertFrom("#F0F0F0")
        Icon = GetImage("ListFolderOpen_16x.png")

        ' Counts down so the newest older version comes first; with CurrentVersion 25 the items
        ' run 24, 23 and on down to 15.
        For version = AppInfo.CurrentVersion - 1 To AppInfo.CurrentVersion - RevisionCount Step -1
            AddItem(version)
        Next
    End Sub

    Private Sub AddItem(ByVal version As Integer)
        Dim headerT = $"Rollback to version {version}"
        Dim subMenuItemHeader = New TextBlock With {.Text = headerT}
        ' Tag carries the version number, so the one shared click handler can tell which item was
        ' chosen.
        Dim subMenuItem = New MenuItem With {
                .Header = subMenuItemHeader,
                .ToolTip = headerT,
                .Tag = version
            }
        AddHandler subMenuItem.Click, AddressOf RollBack_Click
        Items.Add(subMenuItem)
    End Sub

    Private Function GetName(ByVal version As Integer) As String
        ' For Name "ZalsaDex" and version 24 this gives "zalsadexinstall_v24.exe"; the same name
        ' is used for the remote file and for the local copy.
        Return String.Format("{0}install_v{1}.exe", AppInfo.Name.ToLower(), version)
    End Function

    Private Function GetLink(ByVal version As Integer) As String
        Return $"https://www.vendor-site.example/downloads/software/{GetName(version)}"
    End Function

    Private Function GetLocalLink(ByVal version As Integer) As String
        Return LocalDownloadPath(GetName(version))
    End Function

    ''' <summary>
    ''' Clears the Temp\Valretro download folder and returns the path for fileName in a new
    ''' time-stamped folder inside it. The update window downloads its installer here too.
    ''' </summary>
    Friend Shared Function LocalDownloadPath(ByVal fileName As String) As String
        ' The millisecond time stamp gives each call its own folder under the shared download
        ' root.
        Dim subDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), $"Temp\Valretro\{Now():yyyy.MM.dd.HH.mm.ss.fff}\")
        Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp\Valretro\")
        Try
            ' Removes earlier downloads first; if a file is locked or access is denied, the error
            ' is ignored and the new subfolder is still created.
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
        Directory.CreateDirectory(subDirectory)
        Return Path.Combine(subDirectory, fileName)
    End Function

    Private Sub RollBack_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' sender is the submenu item built in AddItem, whose Tag holds the version as an Integer.
        Dim tag = CInt(CType(sender, Control).Tag)

        Dim result = MessageBox.Show($"Are you sure you want to rollback to {AppInfo.Name} version {tag}?", "Rollback to Previous Version", MessageBoxButton.YesNo, MessageBoxImage.Question)

        If result = MessageBoxResult.Yes Then
            Dim myUri As New Uri(GetLink(tag))
            ' Kept in the shared FileMgmt field so the completion handler knows which file to
            ' start.
            FileMgmt.CurrentFileName = GetLocalLink(tag)
            Dim wc As New WebClient()

            ' The download runs in the background, so this method returns as soon as the notice
            ' box is dismissed.
            wc.DownloadFileAsync(myUri, FileMgmt.CurrentFileName)
            AddHandler wc.DownloadFileCompleted, AddressOf Wc_DownloadFileCompleted
            MessageBox.Show($"Wait while we download {AppInfo.Name} version {tag}.{vbCrLf}Application will automatically close shortly.", "Downloading Previous Version", MessageBoxButton.OK, MessageBoxImage.Asterisk)
        End If
    End Sub

    Private Sub Wc_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' On success, starts the downloaded installer and closes the application; on failure, only
        ' a message is shown and the application stays open.
        If IsNothing(e.Error) Then
            Process.Start(FileMgmt.CurrentFileName)
            Application.Current.Shutdown()
        Else
            ValretroBox.Show("Unable to download exe, please check your connection", "Download failed!", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub

End Class
