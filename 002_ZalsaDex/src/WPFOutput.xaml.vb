' Shows a collection of report items as HTML in a WebView2 browser, beside a tree of checkboxes
' that serves as a table of contents, and exports the selected items to Excel, PDF, Word or HTML.
' The shared ViewHelp and ViewAnalysis methods close any open window with the same title and build
' a new one. The new window writes the collection to a timestamped HTML file and points the
' browser at that file. A property-changed callback passed to TreeViewModel.SetTree turns tree
' changes into jQuery scripts that hide or reveal the matching HTML section and scroll to it.
' Before any export, UpdatePrintFromChecked copies the tree's checked state into each item's Print
' flag, and the save then runs on a background task. On close, the tree's state goes into the
' shared TreeViewModel.FileIODictionary, which HideUncheckedItems reads after each navigation.
Imports ClosedXML.Excel
Imports System.ComponentModel
Imports System.Text
Imports MigraDoc.DocumentObjectModel
Imports SautinSoft.PdfFocus
Imports System.IO
Imports Microsoft.Web.WebView2.Core
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

Partial Public Class WPFOutput
    Inherits Window

    ''' <summary>
    ''' The items that are shown and exported. The constructor replaces this default with the
    ''' caller's collection, and the header and footer images are inserted and removed at its two
    ''' ends.
    ''' </summary>
    Private Property Output As ClsOutput_Collection = New ClsOutput_Collection
    ''' <summary>
    ''' BtnCheck_Click and CheckParentAndChildren turn this off around bulk checking, so
    ''' IntTreeViewHTMLUpdate reveals each section without scrolling the page to each one in turn.
    ''' </summary>
    Dim ScrollEnabled = True

    ''' <summary>
    ''' Builds a one-item menu at the pointer to replace the browser's own menu, which
    ''' InitializeAsync disables. Its Copy item copies whatever text is currently selected in the
    ''' page.
    ''' </summary>
    Private Sub ShowCustomContextMenu()
        Dim contextMenu As New ContextMenu()

        Dim separator As New Separator

        ' Create and add a new menu item (optional)
        Dim menuItem As New MenuItem()
        menuItem.Header = "Copy"
        ' The script is sent without waiting for it, and it runs on the control directly rather
        ' than through the wrapper. The menu can only open after initialisation, because the
        ' message that opens it comes from the injected page script.
        AddHandler menuItem.Click, Sub(sender, e) WebView.ExecuteScriptAsync("document.execCommand('copy');")
        contextMenu.Items.Add(menuItem)

        ' Set the context menu on the WebView2 control
        contextMenu.PlacementTarget = WebView
        ' MousePoint puts the menu wherever the cursor is when it opens, which is straight after
        ' the right-click message arrives.
        contextMenu.Placement = Controls.Primitives.PlacementMode.MousePoint
        contextMenu.IsOpen = True
    End Sub
    ''' <summary>
    ''' Raised by the script that InitializeAsync injects, which posts a message on every
    ''' contextmenu event. The message body is not inspected, so any web message opens the menu.
    ''' </summary>
    Private Sub CoreWebView2_WebMessageReceived(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2WebMessageReceivedEventArgs)
        ' Display the context menu at the cursor position when a message is received
        ShowCustomContextMenu()
    End Sub

    ' Optional: Handle when new window requested to ensure proper link behavior
    Private Sub SetupWebViewHandlers()
        ' Handle navigation to ensure external links open in the system browser
        AddHandler WebView.CoreWebView2.NewWindowRequested, AddressOf CoreWebView2_NewWindowRequested
        ' Called only at the end of InitializeAsync, after EnsureCoreWebView2Async has completed,
        ' because CoreWebView2 is Nothing before then and attaching to its events would fail.
        AddHandler WebView.NavigationCompleted, AddressOf WebView_NavigationCompleted
        AddHandler WebView.CoreWebView2.NavigationStarting, AddressOf CoreWebView2_NavigationStarting
        ' This handler is what replaces the disabled default context menu with
        ' ShowCustomContextMenu.
        AddHandler WebView.CoreWebView2.WebMessageReceived, AddressOf CoreWebView2_WebMessageReceived
    End Sub

    ''' <summary>
    ''' Handles links that ask for a new window. Setting Handled stops WebView2 from opening a
    ''' popup, and the URL goes to the shell, which opens it in the default browser.
    ''' </summary>
    Private Sub CoreWebView2_NewWindowRequested(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NewWindowRequestedEventArgs)
        ' Mark the request as handled so WebView2 doesn't open a new window
        e.Handled = True

        ' Capture the URL that was requested
        Dim url As String = e.Uri

        ' Open in system browser
        Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
    End Sub

    Private Sub CoreWebView2_NavigationStarting(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs)
        ' Check if navigation is to an external URL (not about:blank or file:///)
        Dim url As String = e.Uri
        If Not url.StartsWith("data:") AndAlso Not url.StartsWith("about:") AndAlso Not url.StartsWith("file:///") Then
            ' Cancel navigation in WebView2 and open in system browser
            e.Cancel = True
            Try
                ' UseShellExecute lets the shell resolve a URL to the default browser. A failure
                ' to launch is only logged, and the navigation stays cancelled.
                Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
            Catch ex As Exception
                ValretroLog.ValretroLogAppend($"Error launching external link: {ex.Message}", False)
            End Try
        End If
    End Sub

    Private Sub WebView_NavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs)
        If e.IsSuccess Then
            ' Navigation succeeded
        Else
            ' Handle navigation failure
        End If
    End Sub

    ''' <summary>
    ''' The order matters here. InitializeComponent creates WebView, and InitializeAsync then starts
    ''' the core creation and returns at its first Await. Only after that are the window size
    ''' restored, the collection stored and the tree built from it. showSettings only decides
    ''' whether the Report Settings button is shown.
    ''' </summary>
    Sub New(_output As ClsOutput_Collection, Optional showSettings As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()
        ' InitializeAsync is an Async Sub, so the constructor does not wait for it. It sets
        ' CreationProperties before anything sets Source, which the user data folder needs.
        InitializeAsync() ' This will initialize the WebView2 control
        ' Add any initialization after the InitializeComponent() call.
        FileMgmt.WindowSizeLoad(Me, NameOf(WPFOutput), 1000, 600)
        Output = _output
        ' When IsLastAnalysis is true, the note telling the user this is the last run analysis is
        ' shown.
        If IsLastAnalysis Then
            LastRanNote.Visibility = Visibility.Visible
        End If
        If showSettings = False Then
            BtnReportSettings.Visibility = Visibility.Collapsed
        End If
        ' The tree must be built after Output is assigned, or it would reflect the empty default
        ' collection. TreeViewHTMLUpdate is passed in so that tree item changes reach the page.
        TreeView2.ItemsSource = TreeViewModel.SetTree(Output, AddressOf TreeViewHTMLUpdate)
    End Sub

    ''' <summary>
    ''' Shows the version history through ViewHelp, then records the running version in the
    ''' ShowRevisionVersion setting.
    ''' </summary>
    Public Shared Sub ViewRevisions(_Output As ClsOutput_Collection)
        ViewHelp($"{AppInfo.Name} Version History", _Output)
        Settings.Value("ValretroLibraryGeneral", "ShowRevisionVersion", "") = AppInfo.CurrentVersion.ToString

    End Sub
    ''' <summary>
    ''' Unlike ViewAnalysis, this adds no header or footer images and hides the settings button. It
    ''' also checks every box, so every section is visible.
    ''' </summary>
    Public Shared Sub ViewHelp(_Title As String, _Output As ClsOutput_Collection)

        'Close any Existing copies of this report that are showing
        Application.Current.Windows.OfType(Of WPFOutput).Where(Function(w) w.Title.Equals(_Title)).ForEach(Sub(x) x.Close())

        ' The window is built before HasItems is checked. When the collection is empty, the window
        ' is never shown and only the error box appears.
        Dim NewWindow As New WPFOutput(_Output, False)
        If _Output.HasItems Then
            NewWindow.Title = _Title
            ' GetHtml comes first, so the checks made next send their reveal and scroll scripts
            ' against the report page.
            NewWindow.GetHtml()
            ' True and False mean every level is checked, not just the roots.
            NewWindow.SetAllCheckBoxes(True, False)
            NewWindow.Show()
            NewWindow.Activate()
            NewWindow.Focus()
        Else
            ValretroBox.Show("An error was encountered and the Help file is not available.  Please try restarting the application.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub
    ''' <summary>
    ''' Writes the whole collection to a new file in AppInfo("Output"), named from the current time
    ''' down to milliseconds, so each call gets its own file. That includes the call made after the
    ''' report settings change.
    ''' </summary>
    Private Sub GetHtml()
        'Create the output file
        Dim HTML_FileName As String = Path.Combine(AppInfo("Output"), $"WPFOutput{Now:yyyy.MM.dd.HH.mm.ss.fff}.HTML")
        Dim HTML_FileContent As New StringBuilder
        _Output.HTMLAdd(HTML_FileContent, True)
        _Output.HTMLCreate(HTML_FileName, HTML_FileContent, True)
        WebView.Source = New Uri(HTML_FileName)

    End Sub
    ''' <summary>
    ''' The caller's collection is modified in place. When the image files exist, a header image is
    ''' inserted at index 0 and a footer image is appended, each 700 wide and centred. Their
    ''' Description values are the markers BtnReportSettings_Click later uses to find them.
    ''' </summary>
    Public Shared Sub ViewAnalysis(_Title As String, _Output As ClsOutput_Collection, Optional ButtonShow As Boolean = False, Optional ButtonText As String = "", Optional ButtonMethod As RoutedEventHandler = Nothing)
        'Close any Existing copies of this report that are showing
        Application.Current.Windows.OfType(Of WPFOutput).Where(Function(w) w.Title.Equals(_Title)).ForEach(Sub(x) x.Close())
        'Append the page header and footer images as specified
        If FileExists(MasterReportSettings.ReportInfo.ReportHeaderImage.Value) Then
            _Output.Insert(0, New Reports.Add.ReportImage() With {.Description = "ReportHeader", .ImageName = MasterReportSettings.ReportInfo.ReportHeaderImage.Value, .ImageWidth = 700, .Alignment = HorizontalAlignment.Center})
        End If
        If FileExists(MasterReportSettings.ReportInfo.ReportFooterImage.Value) Then
            _Output.Add(New Reports.Add.ReportImage() With {.Description = "ReportFooter", .ImageName = MasterReportSettings.ReportInfo.ReportFooterImage.Value, .ImageWidth = 700, .Alignment = HorizontalAlignment.Center})
        End If

        ' True here makes the Report Settings button visible, so the header and footer can be
        ' rebuilt from new settings.
        Dim NewWindow As New WPFOutput(_Output, True)
        If _Output.HasItems Then
            ' BtnSpecial is a button the caller configures. Its text comes from ButtonText and its
            ' visibility from ButtonShow.
            NewWindow.BtnSpecial.Content = ButtonText

            ' A handler is attached only when one is given. With ButtonShow True and no method,
            ' the button shows but does nothing.
            If ButtonMethod IsNot Nothing Then NewWindow.BtnSpecial.AddHandler(ButtonBase.ClickEvent, ButtonMethod)
            NewWindow.BtnSpecial.Visibility = ButtonShow.ToVisibility()

            NewWindow.Title = _Title
            ' SetAllCheckBoxes is not called here, so the checkboxes keep whatever state SetTree
            ' gave them.
            NewWindow.GetHtml()
            NewWindow.Show()
            NewWindow.Activate()
            NewWindow.Focus()
        Else
            ValretroBox.Show("An error was encountered and so the output file is not available.  Please double check the input parameters, most likely there is an error in the input.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If

    End Sub
    ''' <summary>
    ''' Builds the HTML in memory with HTMLBuild and loads it through NavigateToString, instead of
    ''' writing a file the way GetHtml does.
    ''' </summary>
    Private Sub GetHtmlFast()

        'Create the viewer html file
        Dim HTML_FileContent As New StringBuilder
        Output.HTMLAdd(HTML_FileContent, True)
        Output.HTMLBuild(HTML_FileContent, True)

        ' Convert StringBuilder content to a base64 encoded string
        Dim htmlString As String = HTML_FileContent.ToString()
        Dim htmlBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(htmlString)
        Dim base64EncodedHtml As String = Convert.ToBase64String(htmlBytes)

        ' Display the html in the WebView2 control
        LoadHtmlContent(HTML_FileContent.ToString)

    End Sub
    ''' <summary>
    ''' Scrolling is switched off so that checking every item only reveals each section, rather than
    ''' jumping the page to each one in turn.
    ''' </summary>
    Private Sub BtnCheck_Click(sender As Object, e As RoutedEventArgs) Handles BtnCheck.Click
        ScrollEnabled = False
        SetAllCheckBoxes(True, False)
        ScrollEnabled = True
    End Sub

    ''' <summary>
    ''' Each uncheck sends a hide script. The ScrollEnabled flag is not needed here because the
    ''' unchecked branch never scrolls.
    ''' </summary>
    Private Sub BtnUnCheck_Click(sender As Object, e As RoutedEventArgs) Handles BtnUnCheck.Click
        SetAllCheckBoxes(False, False)
    End Sub

    ''' <summary>
    ''' Only the root items are checked, and their children keep their current state.
    ''' </summary>
    Private Sub BtnCheckTop_Click(sender As Object, e As RoutedEventArgs) Handles BtnCheckTop.Click
        SetAllCheckBoxes(True, True)
    End Sub
    ''' <summary>
    ''' Print is a nullable Boolean. Print is cleared on every item, each root node sets Print on
    ''' its own items, and each remaining Nothing takes the last explicit value before it, starting
    ''' from True. For example, [Nothing, True, Nothing, False, Nothing] becomes [True, True, True,
    ''' False, False]. The function returns False, after a warning, when no item ends up True, and
    ''' every export handler then stops.
    ''' </summary>
    Private Function UpdatePrintFromChecked() As Boolean
        'Clear any previous print selection
        For Each item In Output
            item.Print = Nothing
        Next
        For Each item As TreeViewModel In TreeView2.Items
            item.UpdatePrint()
        Next
        Dim AllInclude = True
        'Convert the booleans to True or False (change null to False)
        For Each item In Output
            ' Comparing Nothing with True or False gives Nothing, which If treats as false, so
            ' only items still Nothing reach the Else branch.
            If item.Print = True Then
                AllInclude = True
            ElseIf item.Print = False Then
                AllInclude = False
            Else
                item.Print = AllInclude
            End If
        Next
        ' If(x.Print, False) counts Nothing as not selected.
        Dim anyTrue = Output.Any(Function(x) If(x.Print, False))
        If Not anyTrue Then
            ValretroBox.Show("No output was selected for the output report.  Please click the checkboxes in the table of contents next to the output you want to be included in the output report.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
        Return anyTrue
    End Function

    ''' <summary>
    ''' Recurses depth first, setting IsChecked on the item and, unless TopLevelOnly, on all its
    ''' descendants. TreeViewHTMLUpdate reads IsChecked to decide whether a section is hidden or
    ''' revealed.
    ''' </summary>
    Private Sub SetCheckBoxes(item As TreeViewModel, CheckBoxValue As Boolean, TopLevelOnly As Boolean)
        item.IsChecked = CheckBoxValue
        If Not TopLevelOnly Then
            For Each child In item.Children
                SetCheckBoxes(child, CheckBoxValue, TopLevelOnly)
            Next
        End If
    End Sub
    Private Sub SetAllCheckBoxes(CheckBoxValue As Boolean, TopLevelOnly As Boolean)
        For Each item As TreeViewModel In TreeView2.Items
            SetCheckBoxes(item, CheckBoxValue, TopLevelOnly)
        Next
    End Sub

    ''' <summary>
    ''' On a right-click, walks up to 10 visual parents from the clicked element to the first
    ''' TreeViewItem and focuses it. The context menu commands act on SelectedItem, so the selection
    ''' has to follow the click. If no TreeViewItem is found within 10 levels, nothing is focused.
    ''' </summary>
    Private Sub TreeView2_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs) Handles TreeView2.PreviewMouseRightButtonDown
        Dim tvi = e.OriginalSource
        For i As Integer = 1 To 10
            tvi = System.Windows.Media.VisualTreeHelper.GetParent(DirectCast(tvi, System.Windows.DependencyObject))
            If tvi.GetType = GetType(TreeViewItem) Then
                DirectCast(tvi, TreeViewItem).Focus()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks the selected node and all of its descendants with scrolling suppressed. The
    ''' right-button handler has already moved the selection to the clicked node.
    ''' </summary>
    Private Sub CheckParentAndChildren(sender As Object, e As RoutedEventArgs)
        ScrollEnabled = False
        If TreeView2.SelectedItem Is Nothing Then
            'Nothing to do, no item selected
        Else
            SetCheckBoxes(TreeView2.SelectedItem, True, False)
        End If
        ScrollEnabled = True
    End Sub
    ''' <summary>
    ''' The counterpart that unchecks the selected node and all its descendants. No scroll flag is
    ''' needed because hiding never scrolls.
    ''' </summary>
    Private Sub UnCheckParentAndChildren(sender As Object, e As RoutedEventArgs)
        If TreeView2.SelectedItem Is Nothing Then
            'Nothing to do, no item selected
        Else
            SetCheckBoxes(TreeView2.SelectedItem, False, False)
        End If
    End Sub
    ''' <summary>
    ''' Scrolls the page to the selected node's section only when that node is checked, because
    ''' unchecked sections are hidden.
    ''' </summary>
    Private Sub TreeView2_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles TreeView2.SelectedItemChanged
        Dim tvm = DirectCast(TreeView2.SelectedItem, TreeViewModel)
        ' The quotes are stripped the same way as in IntTreeViewHTMLUpdate so that both methods
        ' target the same element id.
        Dim id = tvm.ReportItem.JScriptID.Replace("'", "").Replace("""", "")
        If tvm.IsChecked Then
            ' The attribute selector [id="..."] matches the id literally, whereas a #id selector
            ' would read characters such as dots or colons as selector syntax.
            Dim script As String = $"(function() {{ $('[id=""{id}""]')[0].scrollIntoView(); }})();"

            ' Execute the JavaScript code
            ExecuteScriptAsync(script)
        End If
    End Sub
    ''' <summary>
    ''' Reacts only to senders whose exact type is TreeViewModel. The work runs through
    ''' Dispatcher.Invoke, so WebView and TreeView2 are touched on the UI thread whichever thread
    ''' raised the change. HideUncheckedItems also calls this directly, passing Nothing for the
    ''' event args.
    ''' </summary>
    Private Sub TreeViewHTMLUpdate(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        If sender Is Nothing OrElse sender.GetType <> GetType(TreeViewModel) Then
            'Nothing to do
        Else
            Dim treeItem = DirectCast(sender, TreeViewModel)
            Application.Current.Dispatcher.Invoke(Sub()
                                                      IntTreeViewHTMLUpdate(treeItem)
                                                  End Sub)
        End If
    End Sub
    Private Sub IntTreeViewHTMLUpdate(treeItem As TreeViewModel)
        ' Single quotes are removed because the ID is placed inside a single-quoted JavaScript
        ' string below. Double quotes are removed as SB_Header removes them from the div id.
        Dim ID = treeItem.ReportItem.JScriptID.Replace("'", "").Replace("""", "")
        ' Takes the branch from the node's IsChecked value at the moment of the call, not from the
        ' property named in the event.
        If treeItem.IsChecked Then
            'the following Removes the 'hide' css style to any previously hidden elements
            Dim script As String = $"(function() {{ $('[id=""{ID}""]').nextUntil('[id]').addBack().removeClass(""hide""); }})();"
            ExecuteScriptAsync(script)

            'Add ID To Start of Script To Scroll to the ID in the output
            script = $"(function() {{ var selector2 = '{ID}'; var el = document.getElementById(selector2); if(el) {{ el.scrollIntoView(); }} else {{console.log(""{ID}"");}} }})();"
            ' getElementById uses the plain id. When no element matches, the id is written to the
            ' browser console instead of scrolling.
            If ScrollEnabled Then ExecuteScriptAsync(script)
            ' Selecting the node raises TreeView2_SelectedItemChanged, which sends its own scroll
            ' script without checking ScrollEnabled.
            If TreeView2.SelectedItem IsNot treeItem Then treeItem.IsSelected = True
        Else
            'Hide all future TOC items that are lower heading levels than this one (all items with lower tier number)
            'the following Adds a 'hide' CSS to all items from the clicked one to the next item with an ID (so it stops at the next toc header)
            Dim script As String = $"(function() {{ $('[id=""{ID}""]').nextUntil('[id]').addBack().addClass(""hide""); }})();"
            ExecuteScriptAsync(script)

        End If
    End Sub

    ''' <summary>
    ''' SendWait sends keys to the window that has focus, so WebView is focused first so that the
    ''' browser receives F3.
    ''' </summary>
    Private Sub BtnFind_Click(sender As Object, e As RoutedEventArgs) Handles BtnFind.Click
        WebView.Focus()
        System.Windows.Forms.SendKeys.SendWait("{F3}")
    End Sub
    ''' <summary>
    ''' Shared by the zoom buttons, Ctrl+wheel and AutoSizeWebBrowser. A step of 0.1 happens only
    ''' while the value is below 8 or above 0.5, so one step can pass a limit: 0.55 becomes 0.45.
    ''' </summary>
    Private zoom As Double = 1.0
    Private Sub BtnZoomIn_Click(sender As Object, e As RoutedEventArgs) Handles BtnZoomIn.Click
        If zoom < 8 Then
            zoom += 0.1
            ZoomSet()
        End If

    End Sub

    Private Sub BtnZoomOut_Click(sender As Object, e As RoutedEventArgs) Handles BtnZoomOut.Click
        If zoom > 0.5 Then
            zoom -= 0.1
            ZoomSet()
        End If
    End Sub
    ''' <summary>
    ''' Every zoom change passes through this method, which copies the field to the control.
    ''' </summary>
    Private Sub ZoomSet()
        WebView.ZoomFactor = zoom
    End Sub
    ''' <summary>
    ''' Fits the page so that 816 units span the control's width less 60 for the scroll bar. For
    ''' example, an ActualWidth of 876 gives (876 - 60) / 816 = 1.0, and 468 gives 0.5. The value is
    ''' assigned directly, so the next button or wheel step starts from it. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub AutoSizeWebBrowser()
        Try
            Const ScrollBarWidth = 60
            Dim availableWidth = WebView.ActualWidth - ScrollBarWidth
            zoom = availableWidth / 816 * 1
            WebView.Focus()
            ZoomSet()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every resize refits the page, replacing any zoom the user set by hand.
    ''' </summary>
    Private Sub WebBrowser1SizeChanged(sender As Object, e As EventArgs) Handles WebView.SizeChanged
        AutoSizeWebBrowser()
    End Sub
    ''' <summary>
    ''' Uses the WinForms ModifierKeys check, so zooming needs Ctrl alone; Ctrl+Shift does not
    ''' match. The event is marked handled even when a limit blocks the step.
    ''' </summary>
    Private Sub WebBrowser1Scroll(sender As Object, e As Windows.Input.MouseWheelEventArgs) Handles WebView.PreviewMouseWheel
        If System.Windows.Forms.Control.ModifierKeys = Forms.Keys.Control Then
            'Zoom if control is held down while scrolling
            If e.Delta > 0 AndAlso zoom < 8 Then  ' Mouse wheel up
                zoom += 0.1
                ZoomSet()
            ElseIf e.Delta < 0 AndAlso zoom > 0.5 Then  ' Mouse wheel down
                zoom -= 0.1
                ZoomSet()
            End If
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Reapplies the current zoom at the start and at the end of every navigation, so a newly
    ''' loaded page keeps the zoom.
    ''' </summary>
    Private Sub FrameLoadStart(sender As Object, e As EventArgs) Handles WebView.NavigationStarting, WebView.NavigationCompleted
        ZoomSet()
    End Sub

    ''' <summary>
    ''' For each key whose FileIODictionary value is False, looks the node up in every root. A root
    ''' that does not hold the key gives Nothing and is skipped. Each node found goes to
    ''' TreeViewHTMLUpdate, which hides or reveals its section according to the node's current
    ''' IsChecked.
    ''' </summary>
    Private Sub HideUncheckedItems(sender As Object, e As EventArgs) Handles WebView.NavigationCompleted
        For Each kvp In TreeViewModel.FileIODictionary.Where(Function(x) Not x.Value)
            For Each treeModel As TreeViewModel In TreeView2.Items
                Dim tvm = treeModel(kvp.Key)
                If tvm IsNot Nothing Then
                    TreeViewHTMLUpdate(tvm, Nothing)
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' The size was restored in the constructor. The saved window state is applied here, once the
    ''' window has loaded.
    ''' </summary>
    Private Sub WPFOutput_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
        FileMgmt.WindowStateLoad(Me, NameOf(WPFOutput))
        Me.Activate()
    End Sub
    ''' <summary>
    ''' FileIODictionary is shared and is rebuilt from scratch, so it holds only this tree's nodes.
    ''' When several windows close, the last one to close decides what HideUncheckedItems reads
    ''' next.
    ''' </summary>
    Private Sub WPFOutput_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        FileMgmt.WindowSizeSave(Me, NameOf(WPFOutput))

        'Update the FileIODictionary
        TreeViewModel.FileIODictionary.Clear()
        For Each treeModel As TreeViewModel In TreeView2.Items
            treeModel.UpdateFileIODictionary
        Next
    End Sub


#Region "Save File Buttons"
    ''' <summary>
    ''' Runs on a worker thread through Task.Run. The target file is deleted first and
    ''' PDFMaker.WorkSheetCounter is reset to 1 before the workbook is built. A file is written only
    ''' when at least one worksheet was added, so with none the old file is gone and no new one
    ''' appears. Errors are handled here, so the caller's Catch does not see them.
    ''' </summary>
    Private Sub SaveExcel(fileName As String)
        Try

            'Delete existing marker file
            If File.Exists(fileName) Then
                File.Delete(fileName)
            End If

            PDFMaker.WorkSheetCounter = 1
            Using myWorkbook = New XLWorkbook()
                Output.ExcelAdd(myWorkbook)
                If myWorkbook.Worksheets.Count > 0 Then
                    myWorkbook.SaveAs(fileName)
                End If
            End Using

        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error Save Excel: {ex.Message}", False)
            If ex.Message.Contains("because it is being used by another process.") Then
                ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Else
                ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds a MigraDoc document from the items and writes it to the chosen file through PDFMaker.
    ''' Errors are logged and reported here rather than passed to the caller.
    ''' </summary>
    Private Sub SavePDF(fileName As String)
        Try
            'Create the PDF
            Dim MigraFormat As MigraDoc.DocumentObjectModel.Document = PDFMaker.CreateDocument()
            Output.PDFAdd(MigraFormat, False)
            PDFMaker.Build(MigraFormat, fileName)
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error Save PDF: {ex.Message}", False)
            If ex.Message.Contains("because it is being used by another process.") Then
                ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Else
                ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the PDF into temp.pdf in the output folder, a fixed name that is overwritten on each
    ''' call, then converts it to .docx with PDF Focus. It has no Try block, so failures reach
    ''' BtnWord_Click's inner Catch through the Await.
    ''' </summary>
    Private Sub SaveWord(fileName As String)

        'Create the PDF
        Dim MigraFormat As Document = PDFMaker.CreateDocument()
        Output.PDFAdd(MigraFormat, False)
        Dim TempFile As String = Path.Combine(AppInfo("Output"), "temp.pdf")
        PDFMaker.Build(MigraFormat, TempFile)

        PDFMaker.SaveUsingPDFfocus(fileName, TempFile, CWordOptions.eWordDocument.Docx)

    End Sub
    ''' <summary>
    ''' The flag here is False, whereas GetHtml passes True for the on-screen page. The caller has
    ''' already deleted any existing file, and errors reach the caller through the Await.
    ''' </summary>
    Private Sub SaveHTML(filename As String)
        Dim sb As New StringBuilder
        Output.HTMLAdd(sb, False)
        Output.HTMLCreate(filename, sb, False)
    End Sub
    Private Sub Print_Click(sender As Object, e As RoutedEventArgs) Handles ImagePrint.PreviewMouseLeftButtonDown
        ' window.print runs inside the page, so printing uses the page as currently rendered,
        ' including which sections are hidden.
        ExecuteScriptAsync("window.print();")
    End Sub

    ''' <summary>
    ''' Selects the whole page, copies it, then clears the selection so the page is not left
    ''' highlighted.
    ''' </summary>
    Private Sub Copy_Click(sender As Object, e As RoutedEventArgs) Handles ImageCopy.PreviewMouseLeftButtonDown
        ExecuteScriptAsync("document.execCommand('selectAll');")
        ExecuteScriptAsync("document.execCommand('copy');")
        ExecuteScriptAsync("(function clearSelection(){ if (window.getSelection) {window.getSelection().removeAllRanges();}  else if (document.selection) {document.selection.empty();} })();")
    End Sub

    ''' <summary>
    ''' All four export handlers follow the same sequence. Print is synced from the tree, and the
    ''' handler stops if nothing is selected. The user picks a file, the grid is swapped for the
    ''' saving text under a wait cursor, and the save runs on Task.Run so the UI stays responsive.
    ''' The restore steps come after the inner Try, so they run whether the save succeeded or
    ''' failed.
    ''' </summary>
    Private Async Sub BtnExcelTables_Click(sender As Object, e As RoutedEventArgs) Handles ImageExcelTables.PreviewMouseLeftButtonDown
        If UpdatePrintFromChecked() = False Then Exit Sub
        Try
            Dim sfd As New Microsoft.Win32.SaveFileDialog()
            With sfd
                .Title = "Save Output Tables to a Excel File."
                .Filter = "Excel File|*.xlsx"
                .DefaultExt = ".xlsx"
                ' ShowDialog returns a nullable Boolean, and a cancelled dialog gives False, so
                ' the handler skips the save.
                If .ShowDialog Then
                    Try
                        'Log in session logger
                        ValretroLog.ValretroLogAppend("Save Excel", False)

                        'Update the status image to show a save is being processed
                        Mouse.OverrideCursor = Cursors.Wait
                        SavingText.Text = "Saving Tables As Excel File."
                        MasterGrid.Visibility = Windows.Visibility.Hidden
                        SavingText.Visibility = Visibility.Visible

                        'Start secondary thread to run the save
                        Await Task.Run(Sub()
                                           ' sfd is captured by the lambda, and its FileName is
                                           ' read on the worker thread after the dialog has
                                           ' closed.
                                           Me.SaveExcel(sfd.FileName)
                                       End Sub)

                    Catch ex As Exception
                        ValretroLog.ValretroLogAppend($"Error Save Excel: {ex.Message}{Constants.vbNewLine}{ex}", False)
                        If ex.Message.Contains("because it is being used by another process.") Then
                            ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        Else
                            ' For IsValretroMasterUser the message also shows the full exception,
                            ' its inner exception, Data and Source.
                            If IsValretroMasterUser Then
                                ValretroBox.Show($"Error Saving File.  Please Restart and Try Again.{Constants.vbNewLine}{ex.Message}{Constants.vbNewLine}{ex}{Constants.vbNewLine}{ex.InnerException}{Constants.vbNewLine}{ex.Data}{Constants.vbNewLine}{ex.Source}{Constants.vbNewLine}{Constants.vbNewLine}", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                            Else
                                ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                            End If

                        End If
                    End Try
                    'Save done or failed, restore status
                    SavingText.Visibility = Visibility.Hidden
                    MasterGrid.Visibility = Windows.Visibility.Visible
                    'Restore the cursor
                    Mouse.OverrideCursor = Nothing
                End If
            End With
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error in BtnExcelTables_Click: {Constants.vbNewLine}{ex.Message}", False)
        End Try
    End Sub
    ''' <summary>
    ''' Works like the Excel handler, but it is hooked to the bubbling MouseLeftButtonDown rather
    ''' than the preview event.
    ''' </summary>
    Private Async Sub BtnPDF_Click(sender As Object, e As RoutedEventArgs) Handles ImagePDF.MouseLeftButtonDown
        If UpdatePrintFromChecked() = False Then Exit Sub
        Try
            Dim sfd As New Microsoft.Win32.SaveFileDialog()
            With sfd
                .Title = "Save Output to a PDF File."
                .Filter = "PDF File|*.pdf"
                .DefaultExt = ".pdf"
                If .ShowDialog Then
                    Try

                        'Log in session logger
                        ValretroLog.ValretroLogAppend("Save PDF", False)

                        'Update the status image to show a save is being processed
                        Mouse.OverrideCursor = Cursors.Wait
                        SavingText.Text = "Saving Report As PDF File."
                        MasterGrid.Visibility = Windows.Visibility.Hidden
                        SavingText.Visibility = Visibility.Visible

                        'Start secondary thread to run the save
                        Await Task.Run(Sub()
                                           ' SavePDF catches its own errors, so this inner Catch
                                           ' sees only failures from outside it.
                                           Me.SavePDF(sfd.FileName)
                                       End Sub)

                    Catch ex As Exception
                        ValretroLog.ValretroLogAppend($"Error Save PDF: {ex.Message}", False)
                        If ex.Message.Contains("because it is being used by another process.") Then
                            ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        Else
                            ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        End If
                    End Try
                    'Save done or failed, restore status
                    SavingText.Visibility = Visibility.Hidden
                    MasterGrid.Visibility = Windows.Visibility.Visible
                    'Restore the cursor
                    Mouse.OverrideCursor = Nothing
                End If
            End With
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error in BtnPDF_Click: {Constants.vbNewLine}{ex.Message}", False)
        End Try
    End Sub

    ''' <summary>
    ''' SaveWord has no Try block of its own, so a failed Word save is reported by this handler's
    ''' inner Catch.
    ''' </summary>
    Private Async Sub BtnWord_Click(sender As Object, e As RoutedEventArgs) Handles ImageWord.MouseLeftButtonDown
        If UpdatePrintFromChecked() = False Then Exit Sub
        Try
            Dim sfd As New Microsoft.Win32.SaveFileDialog()
            With sfd
                .Title = "Save Output to a Word File."
                .Filter = "Word File|*.docx"
                .DefaultExt = ".docx"
                If .ShowDialog Then
                    Try
                        'Log in session logger
                        ValretroLog.ValretroLogAppend("Save Word", False)

                        'Update the status image to show a save is being processed
                        Mouse.OverrideCursor = Cursors.Wait
                        SavingText.Text = "Saving Report As Word File."
                        MasterGrid.Visibility = Windows.Visibility.Hidden
                        SavingText.Visibility = Visibility.Visible

                        'Start secondary thread to run the save
                        Await Task.Run(Sub()
                                           Me.SaveWord(sfd.FileName)
                                       End Sub)

                    Catch ex As Exception
                        ValretroLog.ValretroLogAppend($"Error Save Word: {ex.Message}", False)
                        If ex.Message.Contains("because it is being used by another process.") Then
                            ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        Else
                            ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        End If
                    End Try
                    'Save done or failed, restore status
                    SavingText.Visibility = Visibility.Hidden
                    MasterGrid.Visibility = Windows.Visibility.Visible
                    'Restore the cursor
                    Mouse.OverrideCursor = Nothing
                End If
            End With
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error in BtnWord_Click: {Constants.vbNewLine}{ex.Message}", False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other exports, the existing file is deleted here on the UI thread before the
    ''' worker starts. A file locked by another program makes Delete throw, and the in-use message
    ''' check catches that.
    ''' </summary>
    Private Async Sub BtnHTML_Click(sender As Object, e As RoutedEventArgs) Handles ImageHTML.MouseLeftButtonDown
        If UpdatePrintFromChecked() = False Then Exit Sub
        Try
            Dim sfd As New Microsoft.Win32.SaveFileDialog()
            With sfd
                .Title = "Save Output to a HTML File."
                .Filter = "HTML File|*.html"
                .DefaultExt = ".html"
                If .ShowDialog Then
                    Try
                        'Log in session logger
                        ValretroLog.ValretroLogAppend("Save HTML", False)

                        'Update the status image to show a save is being processed
                        Mouse.OverrideCursor = Cursors.Wait
                        SavingText.Text = "Saving Report As HTML File."
                        MasterGrid.Visibility = Windows.Visibility.Hidden
                        SavingText.Visibility = Visibility.Visible

                        'Delete existing file
                        If FileExists(sfd.FileName) Then File.Delete(sfd.FileName)

                        'Start secondary thread to run the save
                        Await Task.Run(Sub()
                                           Me.SaveHTML(sfd.FileName)
                                       End Sub)

                    Catch ex As Exception
                        ValretroLog.ValretroLogAppend($"Error Save HTML: {ex.Message}", False)
                        If ex.Message.Contains("because it is being used by another process.") Then
                            ValretroBox.Show("File is currently in use by another process. Please close the other application and try again or choose an alternative file name.", "Error Saving File.", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        Else
                            ValretroBox.Show("Error Saving File.  Please Restart and Try Again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        End If
                    End Try
                    'Save done or failed, restore status
                    SavingText.Visibility = Visibility.Hidden
                    MasterGrid.Visibility = Windows.Visibility.Visible
                    'Restore the cursor
                    Mouse.OverrideCursor = Nothing
                End If
            End With
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"Error in BtnHTML_Click: {Constants.vbNewLine}{ex.Message}", False)
        End Try
    End Sub

#End Region
#Region "Report Setting Buttons"
    ''' <summary>
    ''' Edits ReportSettings in a dialog and writes it back. The header and footer images are then
    ''' rebuilt from MasterReportSettings and a fresh page file is written with GetHtml. The tree is
    ''' not rebuilt.
    ''' </summary>
    Private Sub BtnReportSettings_Click(sender As Object, e As RoutedEventArgs) Handles BtnReportSettings.Click

        'Remove the header and footer if it's present
        Dim Settings As IUserInput = ReportSettings
        WPFUserInput.Edit(Settings, "Report Settings")
        ReportSettings = Settings
        ' Only index 0 and the last item are checked, so each run removes at most one header and
        ' one footer before adding new ones, and repeated runs do not stack images.
        If Output(0).Description = "ReportHeader" Then Output.RemoveAt(0)
        If Output.Last.Description = "ReportFooter" Then Output.RemoveAt(Output.Count - 1)

        If FileExists(MasterReportSettings.ReportInfo.ReportHeaderImage.Value) Then
            Output.Insert(0, New Reports.Add.ReportImage() With {.Description = "ReportHeader", .ImageName = MasterReportSettings.ReportInfo.ReportHeaderImage.Value, .ImageWidth = 700, .Alignment = HorizontalAlignment.Center})
        End If
        If FileExists(MasterReportSettings.ReportInfo.ReportFooterImage.Value) Then
            Output.Add(New Reports.Add.ReportImage() With {.Description = "ReportFooter", .ImageName = MasterReportSettings.ReportInfo.ReportFooterImage.Value, .ImageWidth = 700, .Alignment = HorizontalAlignment.Center})
        End If
        GetHtml()
    End Sub


#End Region
    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sends the same F3 keystroke as BtnFind_Click once, half a second after the window first
    ''' renders. The Await keeps the UI thread free during the delay.
    ''' </summary>
    Private Async Sub WPFOutput_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Await Task.Delay(500)
        WebView.Focus()
        System.Windows.Forms.SendKeys.SendWait("{F3}")
    End Sub

#Region "Webview 2 wrapper"
    ''' <summary>
    ''' The user data folder is a fixed subfolder of LocalApplicationData, used by every window of
    ''' this class. After the core is ready, the default menus are disabled, a right-click script is
    ''' registered for every later document, including the report page, and the event handlers are
    ''' attached.
    ''' </summary>
    Private Async Sub InitializeAsync()

        'Application's local app data folder path
        Dim localAppDataPath As String = System.IO.Path.Combine(
           Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
           "ValretroStackWebView2Data"
       )

        ' The local user data folder is handed over through CreationProperties, and initialisation
        ' starts before the first Await, so the Source that GetHtml sets joins it.
        WebView.CreationProperties = New Microsoft.Web.WebView2.Wpf.CoreWebView2CreationProperties With {.UserDataFolder = localAppDataPath}

        ' Now, ensure CoreWebView2 is initialized
        Await WebView.EnsureCoreWebView2Async(Nothing, Nothing)
        ' The browser's own menu is turned off so that only ShowCustomContextMenu appears on a
        ' right-click.
        WebView.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False

        ' Improved JavaScript to customize context menu for paragraph copy
        Await WebView.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync("
        document.addEventListener('contextmenu', function(e) {
            e.preventDefault();
            chrome.webview.postMessage({ type: 'rightclick'});
            });
        ")
        ' Setup additional handlers
        SetupWebViewHandlers()

    End Sub
    ''' <summary>
    ''' Waits for the core before NavigateToString, so a call made during initialisation still loads
    ''' once the control is ready.
    ''' </summary>
    Private Async Sub LoadHtmlContent(html As String)
        Await WebView.EnsureCoreWebView2Async(Nothing, Nothing)
        WebView.NavigateToString(html)

    End Sub

    ''' <summary>
    ''' Callers never wait for a script to finish and never see its result. A script sent while the
    ''' control is still initialising (ViewHelp checks every box before then) waits for it.
    ''' </summary>
    Private Async Sub ExecuteScriptAsync(Script As String)
        ' WebView.ExecuteScriptAsync on the next line is the control's own method. Calls in this
        ' class to the bare name ExecuteScriptAsync come here and go through the wait above.
        Await WebView.EnsureCoreWebView2Async(Nothing, Nothing)
        Await WebView.ExecuteScriptAsync(Script)
    End Sub

#End Region
End Class
