' Keeps lists of up to ten recently opened file paths in persisted settings and shows each list as
' a WPF submenu. A RecentFileMenuItem does nothing until BuildMenu binds it to one
' PreviousFilesBase list and a load callback. Each refresh first moves the current file to slot 1
' and saves the settings, then shows or hides the ten child items to match the stored paths.
' Clicking an item checks that its path exists, makes it the current file name, and runs the bound
' callback.
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

#Region "Class Recent Files"
''' <summary>
''' Two independent lists exist, each under its own settings category, so two menus can show
''' separate histories without sharing slots.
''' </summary>
Public Module RecentFiles
    Public Property PreviousFiles As New PreviousFilesBase("PreviousFiles")
    Public Property LugPreviousFiles As New PreviousFilesBase("PreviousFilesLug")
    Public Class PreviousFilesBase

        ''' <summary>
        ''' Settings category under which the ten File entries are read and written; it is what
        ''' keeps one list apart from another.
        ''' </summary>
        Private ReadOnly Category As String
        ''' <summary>
        ''' Creates the ten slots with empty defaults; slot 1 holds the most recent file and slot 10
        ''' the oldest, an order kept by UpdateRecentFileNames.
        ''' </summary>
        Sub New(_Category As String)
            Category = _Category
            File1 = New Setting(Category, "File1", "")
            File2 = New Setting(Category, "File2", "")
            File3 = New Setting(Category, "File3", "")
            File4 = New Setting(Category, "File4", "")
            File5 = New Setting(Category, "File5", "")
            File6 = New Setting(Category, "File6", "")
            File7 = New Setting(Category, "File7", "")
            File8 = New Setting(Category, "File8", "")
            File9 = New Setting(Category, "File9", "")
            File10 = New Setting(Category, "File10", "")
        End Sub
        Public ReadOnly File1 As Setting
        Public ReadOnly File2 As Setting
        Public ReadOnly File3 As Setting
        Public ReadOnly File4 As Setting
        Public ReadOnly File5 As Setting
        Public ReadOnly File6 As Setting
        Public ReadOnly File7 As Setting
        Public ReadOnly File8 As Setting
        Public ReadOnly File9 As Setting
        Public ReadOnly File10 As Setting

    End Class
End Module
#End Region

#Region "Recent File Menu Item"
Public Class RecentFileMenuItem
    Inherits MenuItem
    ''' <summary>
    ''' Child items are added in slot order, so slot 1 appears at the top; the header set here is
    ''' replaced by BuildMenu.
    ''' </summary>
    Sub New()
        Me.Header = "Recent Files"
        Me.Background = New BrushConverter().ConvertFrom("#F0F0F0")
        Me.Icon = GetImage("ListFolderOpen_16x.png")
        Me.Items.Add(MenuFileRecentFile1)
        Me.Items.Add(MenuFileRecentFile2)
        Me.Items.Add(MenuFileRecentFile3)
        Me.Items.Add(MenuFileRecentFile4)
        Me.Items.Add(MenuFileRecentFile5)
        Me.Items.Add(MenuFileRecentFile6)
        Me.Items.Add(MenuFileRecentFile7)
        Me.Items.Add(MenuFileRecentFile8)
        Me.Items.Add(MenuFileRecentFile9)
        Me.Items.Add(MenuFileRecentFile10)
    End Sub
#Region "Properties"
    ''' <summary>
    ''' All ten items start collapsed so an unbound menu or an empty slot shows nothing;
    ''' RecentFileUpdate makes a slot visible only once it holds a path.
    ''' </summary>
    Private WithEvents MenuFileRecentFile1 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile2 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile3 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile4 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile5 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile6 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile7 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile8 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile9 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    Private WithEvents MenuFileRecentFile10 As New MenuItem With {.Visibility = Windows.Visibility.Collapsed}
    ''' <summary>
    ''' List bound by BuildMenu; while it is Nothing, UpdateRecentFiles does nothing.
    ''' </summary>
    Property PreviousFileList As PreviousFilesBase

    ''' <summary>
    ''' Callback run after a chosen path has been made the current file name.
    ''' </summary>
    Private LoadFile As Action
#End Region

#Region "Private"
    Private Function GetImage(location As String) As Image
        ' Loads an icon from the application's embedded resources through a pack URI rooted at the
        ' main form's Icons folder.
        Dim Source As New BitmapImage(New System.Uri("pack://application:,,,/ZalsaDex;component/Forms/MainForm/Icons/" & location))
        Return New Image With {.Source = Source}
    End Function

#End Region

#Region "Sub"
    'populates the menu
    Public Sub BuildMenu(_PreviousFileList As PreviousFilesBase, _LoadFile As Action, Optional _Header As String = "Recent Files")
        ' Binding must happen before any refresh or click can act, because both check for the list
        ' or the callback first.
        PreviousFileList = _PreviousFileList
        LoadFile = _LoadFile
        MyBase.Header = _Header
        UpdateRecentFiles()
    End Sub
    Public Sub UpdateRecentFiles()
        If PreviousFileList Is Nothing Then Return
        ' Reordering runs before the items are rebuilt so the current file already sits in slot 1
        ' when the menu is drawn.
        UpdateRecentFileNames()
        RecentFileUpdate(MenuFileRecentFile1, PreviousFileList.File1)
        RecentFileUpdate(MenuFileRecentFile2, PreviousFileList.File2)
        RecentFileUpdate(MenuFileRecentFile3, PreviousFileList.File3)
        RecentFileUpdate(MenuFileRecentFile4, PreviousFileList.File4)
        RecentFileUpdate(MenuFileRecentFile5, PreviousFileList.File5)
        RecentFileUpdate(MenuFileRecentFile6, PreviousFileList.File6)
        RecentFileUpdate(MenuFileRecentFile7, PreviousFileList.File7)
        RecentFileUpdate(MenuFileRecentFile8, PreviousFileList.File8)
        RecentFileUpdate(MenuFileRecentFile9, PreviousFileList.File9)
        RecentFileUpdate(MenuFileRecentFile10, PreviousFileList.File10)
    End Sub

    Private Sub RecentFileUpdate(item As MenuItem, filePath As Setting)
        ' Blank and "..." entries count as empty slots and are hidden.
        If filePath <> "" AndAlso filePath <> "..." Then
            Dim fileName = IO.Path.GetFileName(filePath)
            ' The header shows only the file name, e.g. C:\Data\run1.xml becomes run1.xml, while
            ' the tooltip and Tag keep the full path; a TextBlock header shows underscores
            ' literally instead of treating them as access-key markers.
            Dim tb = New TextBlock With {.Text = fileName}
            item.Header = tb
            item.ToolTip = filePath.Value
            item.Visibility = Windows.Visibility.Visible
            item.Tag = filePath.Value
        Else
            item.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    'updates the list in settings.xml
    Private Sub UpdateRecentFileNames()
        ' Nothing is recorded unless the current file exists on disk, so an unsaved or deleted
        ' file leaves the list unchanged.
        If Not IO.File.Exists(FileMgmt.CurrentFileName) Then Return
        If PreviousFileList Is Nothing Then Return
        'loads the files
        Dim RecentFiles As List(Of String) = {PreviousFileList.File1.Value, PreviousFileList.File2.Value, PreviousFileList.File3.Value, PreviousFileList.File4.Value, PreviousFileList.File5.Value, PreviousFileList.File6.Value, PreviousFileList.File7.Value, PreviousFileList.File8.Value, PreviousFileList.File9.Value, PreviousFileList.File10.Value}.ToList
        ' Remove drops only the first exact match. Example: slots A,B,C with current file B give
        ' A,C; then slot 1 gets B, slot 2 A, slot 3 C. If the current file is absent, nothing is
        ' removed and the old tenth entry falls off.
        RecentFiles.Remove(FileMgmt.CurrentFileName) 'remove current

        'insert at the top
        PreviousFileList.File10.Value = RecentFiles(8)
        PreviousFileList.File9.Value = RecentFiles(7)
        PreviousFileList.File8.Value = RecentFiles(6)
        PreviousFileList.File7.Value = RecentFiles(5)
        PreviousFileList.File6.Value = RecentFiles(4)
        PreviousFileList.File5.Value = RecentFiles(3)
        PreviousFileList.File4.Value = RecentFiles(2)
        PreviousFileList.File3.Value = RecentFiles(1)
        PreviousFileList.File2.Value = RecentFiles(0)
        PreviousFileList.File1.Value = FileMgmt.CurrentFileName
        ' Persists the reordered slots at once so the order survives a restart.
        Settings.SaveXML()
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' One handler serves all ten items; the sender's Tag carries the full path set in
    ''' RecentFileUpdate.
    ''' </summary>
    Private Sub MenuFileRecentFile_Click(sender As Object, e As RoutedEventArgs) Handles MenuFileRecentFile1.Click, MenuFileRecentFile10.Click, MenuFileRecentFile2.Click, MenuFileRecentFile3.Click, MenuFileRecentFile4.Click, MenuFileRecentFile5.Click, MenuFileRecentFile6.Click, MenuFileRecentFile7.Click, MenuFileRecentFile8.Click, MenuFileRecentFile9.Click
        Dim file As String = DirectCast(sender, Control).Tag

        ' Does nothing when the menu was never bound or the item's path is blank.
        If LoadFile Is Nothing OrElse file.IsBlank Then Return

        ' A missing file is reported and not loaded, and the stored list stays as it is.
        If Not IO.File.Exists(file) Then
            ValretroBox.Show("The recent file you selected does not exist or could not be found.  Select File - Open to browse for a valid file.", Valretro_ApplicationInfo.AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End If

        RecentFileLoad(file)
    End Sub

    Private Sub RecentFileLoad(recentFile As String)
        Try
            If FileExtensions.FileExists(recentFile) Then
                ' LoadFile takes no arguments, so the chosen path is handed over by setting the
                ' current file name before invoking it.
                FileMgmt.CurrentFileName = recentFile
                LoadFile.Invoke
            Else
                ValretroBox.Show($"The file {recentFile} is no longer valid. Please try File Open Instead", "Invalid File", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        Catch ex As Exception
            ' Any exception from the check or the load ends in a generic message box instead of
            ' propagating to the menu.
            ValretroBox.Show("An error has occurred loading the recent file.  Please verify the file you are attempting to open exists.  If you still have a problem, then save this input file and email the input file to to support@vendor.example.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return
        End Try
    End Sub

#End Region

End Class
#End Region
