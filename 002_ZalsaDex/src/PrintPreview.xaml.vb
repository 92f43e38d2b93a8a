' Builds printable pages as WPF FixedDocuments, writes them into an in-memory XPS package for
' on-screen preview, and sends that XPS content to a chosen printer. Callers pass either a
' delegate that returns a FixedDocument or a FrameworkElement that is captured as a bitmap. The
' delegate is kept in shared state and rerun whenever paper size, orientation or margins change,
' so the preview follows the current settings. The shared helpers size everything from
' SelectedPaperSize, so it must be set before a builder runs. The preview is a shared window
' reached through PaperSettings.PrintPreviewMaster that hides instead of closing, and its stream,
' XPS document and package-store entry are replaced on each refresh and released on each close.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.IO.Packaging
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging

Imports System.Linq
Imports System.Windows.Media.Imaging

Public Partial Class PrintPreview : Inherits Window

    ''' <summary>
    ''' Keys double as the paper-size combo box entries and must match the names tested in
    ''' Print_Document and the "A4" check in PopulateMargins.
    ''' </summary>
    Private Shared PaperSizes As New Dictionary(Of String, PaperSize) From {
        {"Letter", New PaperSize("Letter", 215.9, 279.4)},
        {"A4", New PaperSize("A4", 210, 297)},
        {"Legal", New PaperSize("Legal", 215.9, 355.6)},
        {"Tabloid", New PaperSize("Tabloid", 279.4, 431.8)}
    }
    ''' <summary>
    ''' Starts as the first entry, Letter. It is shared so the static page helpers see the same
    ''' size, and its orientation flag is changed in place by the layout handlers.
    ''' </summary>
    Public Shared SelectedPaperSize As PaperSize = PaperSizes.First().Value
    Public Delegate Function PrintFixedPageDelegate() As FixedDocument
    Private _document As FixedDocumentSequence
    ''' <summary>
    ''' Stays True until the end of the constructor so the selection handlers ignore the changes
    ''' caused by filling the combo boxes.
    ''' </summary>
    Private ReadOnly loading As Boolean = True

    Public Sub New()
        'ДИЗАЙН
        InitializeComponent()
        LoadPrinters()
        ' Printers, paper sizes and margins are filled before loading is cleared, so these initial
        ' selections do not trigger a rebuild.
        Me.PreviewD.FitToMaxPagesAcross()
        For Each psize In PaperSizes
            PaperSizeSelected.Items.Add(psize.Key)
        Next
        PaperSizeSelected.SelectedItem = SelectedPaperSize.Name
        PopulateMarginsAll()

        loading = False ' Сбрасываем флаг после завершения загрузки
        ' The manual refresh button is only shown for the master user.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            BtnRefresh.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub LoadPrinters()
        For Each sPrinter As String In PrinterSettings.InstalledPrinters
            PrinterSelected.Items.Add(sPrinter)           'Set the combobox to contain all installed printers.
        Next
        Dim Settings As New PrinterSettings
        ' Selecting the default printer's name only works if that name appears among the installed
        ' printers added above.
        PrinterSelected.SelectedItem = Settings.PrinterName   'Set the combobox index to the default printer.
    End Sub
    ''' <summary>
    ''' Measures against the full page pixel size and arranges at the desired size, so ActualWidth
    ''' and ActualHeight are valid before the element is placed on a page. GetTextBlock uses this
    ''' for centred and right alignment.
    ''' </summary>
    Public Shared Function MeasureUI(candidate As FrameworkElement) As Size
        ' force element's size calculation
        candidate.Measure(New Size(SelectedPaperSize.WidthPx, SelectedPaperSize.HeightPx))
        candidate.Arrange(New Rect(candidate.DesiredSize))
        Dim result = New Size(candidate.ActualWidth, candidate.ActualHeight)
        Return result
    End Function

    Public Shared Function GetFixedPage() As FixedPage
        ' create print size page
        Dim page = New FixedPage()
        page.Background = Brushes.White
        page.Width = SelectedPaperSize.WidthPx
        page.Height = SelectedPaperSize.HeightPx
        Return page
    End Function

    Public Shared Function BuildFixedDocument(pages As IEnumerable(Of FixedPage)) As FixedDocument
        ' add pages to a fixed document
        Dim doc = New FixedDocument()

        doc.DocumentPaginator.PageSize = SelectedPaperSize.PaperSize
        For Each p In pages
            ' Each page is measured, arranged and laid out before being wrapped in PageContent, so
            ' its children have positions when the document is serialized to XPS.
            p.Measure(SelectedPaperSize.PaperSize)
            p.Arrange(New Rect(New Point(), SelectedPaperSize.PaperSize))
            p.UpdateLayout()
            Dim container = New PageContent()
            CType(container, IAddChild).AddChild(p)
            doc.Pages.Add(container)
        Next
        Return doc
    End Function

#Region "XPS Basic Pages"

    ''' <summary>
    ''' Worked example with x = 50, width = 500 and a measured text width of 100: Center gives left
    ''' = 50 + (500 - 100) / 2 = 250, and Right gives 450. Left skips measuring. Stretch matches no
    ''' case, so the block is placed at 0 and x is ignored.
    ''' </summary>
    Public Shared Function GetTextBlock(text As String, x As Double, y As Double, Optional width As Double = Double.PositiveInfinity, Optional fontSize As Double = 12, Optional alignment As HorizontalAlignment = HorizontalAlignment.Center, Optional foreGround As Brush = Nothing, Optional fontWeight As FontWeight = Nothing, Optional fontStyle As FontStyle = Nothing, Optional textDecorations As TextDecorationCollection = Nothing) As UIElement
        ' use textblock with text and alignment passed.
        If foreGround Is Nothing Then foreGround = Brushes.Black
        If fontWeight = Nothing Then fontWeight = FontWeights.Normal
        If fontStyle = Nothing Then fontStyle = FontStyles.Normal
        ' An omitted width means the full printable width of the selected paper.
        If width = Double.PositiveInfinity Then width = SelectedPaperSize.PrintableSize.Width

        Dim tb As TextBlock = New TextBlock() With {
            .Text = text,
            .Foreground = foreGround,
            .FontSize = fontSize,
            .FontWeight = fontWeight,
            .FontStyle = fontStyle,
            .TextDecorations = textDecorations,
            .Margin = New Thickness(0),
            .Padding = New Thickness(0),
            .FontFamily = New FontFamily("Microsoft Sans Serif")
        }
        Dim leftPosition As Double = 0
        Select Case alignment
            Case HorizontalAlignment.Left
                leftPosition = x
            Case HorizontalAlignment.Center
                Dim size = MeasureUI(tb)
                leftPosition = x + (width - size.Width) / 2
            Case HorizontalAlignment.Right
                Dim size = MeasureUI(tb)
                leftPosition = x + (width - size.Width)
        End Select

        FixedPage.SetLeft(tb, leftPosition)
        FixedPage.SetTop(tb, y)
        Return tb
    End Function

#End Region


    ''' <summary>
    ''' Shared state links OpenFrameworkElement to GetImage and keeps the current XPS objects across
    ''' refreshes, so only one preview package exists at a time.
    ''' </summary>
    Private Shared Property WPFElement As FrameworkElement
    Private Shared Property MemoryStream As New MemoryStream
    Private Shared Property XpsDoc() As XpsDocument
    Private Shared Builder As PrintFixedPageDelegate
    ''' <summary>
    ''' Fixed key under which the in-memory package is registered in PackageStore, so the
    ''' XpsDocument can resolve its parts by this URI.
    ''' </summary>
    Private Shared Property PackageUri As New Uri("memorystream://myXps.xps")

    ''' <summary>
    ''' Order matters: store the builder, render the preview, hide the parent, then block in
    ''' ShowDialog until the preview hides itself, and finally restore the parent and the cursor.
    ''' </summary>
    Public Shared Sub OpenFixedDelegate(_builder As PrintFixedPageDelegate, Optional parentWindow As Window = Nothing)
        Builder = _builder
        Mouse.OverrideCursor = Cursors.Wait

        PaperSettings.PrintPreviewMaster.PreviewD.Visibility = Visibility.Hidden

        PaperSettings.PrintPreviewMaster.UpdatePreviewFixedDocument()

        If parentWindow IsNot Nothing Then parentWindow.Visibility = Visibility.Hidden

        PaperSettings.PrintPreviewMaster.ShowDialog()

        If parentWindow IsNot Nothing Then parentWindow.Visibility = Visibility.Visible

        Mouse.OverrideCursor = Nothing
    End Sub

    Private Sub UpdatePreviewFixedDocument()
        Mouse.OverrideCursor = Cursors.Wait

        PreviewD.Visibility = Visibility.Hidden

        ' There is nothing to render until a builder has been supplied.
        If Builder Is Nothing Then Return

        ' The previous document, stream and registration are released first, because
        ' PackageStore.AddPackage throws if the URI is already registered.
        If XpsDoc IsNot Nothing Then XpsDoc.Close()
        If MemoryStream IsNot Nothing Then MemoryStream.Close()
        If PackageStore.GetPackage(PackageUri) IsNot Nothing Then PackageStore.RemovePackage(PackageUri)

        MemoryStream = New MemoryStream()
        Dim package As Package = Package.Open(MemoryStream, FileMode.OpenOrCreate, FileAccess.ReadWrite)
        PackageStore.AddPackage(PackageUri, package)
        XpsDoc = New XpsDocument(package, CompressionOption.SuperFast, PackageUri.AbsoluteUri)
        Dim writer As XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(XpsDoc)
        ' The builder runs on every refresh, so it reads the current SelectedPaperSize and margins
        ' each time.
        writer.Write(Builder())

        ' The preview shows the sequence read back from the XPS package, and _document keeps it
        ' for Print_Document, so what prints is what was previewed.
        Dim fds As FixedDocumentSequence = XpsDoc.GetFixedDocumentSequence()
        _document = fds
        PreviewD.Document = fds
        PreviewD.Visibility = Visibility.Visible

        PreviewD.FitToMaxPagesAcross()
        Mouse.OverrideCursor = Nothing
    End Sub

    Public Shared Sub OpenFrameworkElement(wpf_Element As FrameworkElement)
        If wpf_Element Is Nothing Then
            Return
        End If
        WPFElement = wpf_Element
        ' The element is also passed as the parent to hide only when its runtime type is exactly
        ' Window.
        OpenFixedDelegate(New PrintFixedPageDelegate(AddressOf PrintCurrentFrameWork), If(wpf_Element.GetType = GetType(Window), wpf_Element, Nothing))
    End Sub

    Private Shared Function GetImage() As Image
        ' render the current view of the framework element as an image
        Dim isWindow = TypeOf WPFElement Is Window
        ' Captures at 96 dpi from the element's actual size, subtracting fixed amounts when it is
        ' a Window. Math.Max keeps the bitmap at least 1×1 for an element that has no size yet.
        Dim bmp = New RenderTargetBitmap(Math.Max(1, CInt(WPFElement.ActualWidth - If(isWindow, 16, 0))), Math.Max(1, CInt(WPFElement.ActualHeight - If(isWindow, 39, 0))), 96, 96, PixelFormats.Pbgra32)
        bmp.Render(WPFElement)
        Dim ie = New BmpBitmapEncoder()
        ie.Frames.Add(BitmapFrame.Create(bmp))

        Dim bmpImage = New BitmapImage()
        ' OnLoad decodes the whole stream during EndInit, so the image does not depend on the
        ' stream afterwards.
        bmpImage.CacheOption = BitmapCacheOption.OnLoad
        Dim MemoryStream = New MemoryStream()
        ie.Save(MemoryStream)
        MemoryStream.Seek(0, SeekOrigin.Begin)
        bmpImage.BeginInit()
        bmpImage.StreamSource = MemoryStream
        bmpImage.EndInit()

        Dim img = New Image()
        img.Source = bmpImage
        ' The snapshot is fitted into the printable area of the selected paper rather than kept at
        ' its screen size.
        img.Width = SelectedPaperSize.PrintableSize.Width
        img.Height = SelectedPaperSize.PrintableSize.Height
        Return img
    End Function

    Private Shared Function PrintCurrentFrameWork() As FixedDocument

        Dim page = GetFixedPage()
        Dim img = GetImage()
        ' The image is offset by the shared margins so it starts inside them.
        FixedPage.SetLeft(img, PaperSize.LeftMargin)
        FixedPage.SetTop(img, PaperSize.TopMargin)
        page.Children.Add(img)
        Return BuildFixedDocument({page})

    End Function

    ''' <summary>
    ''' The close is cancelled and the window hidden, so the shared instance survives for the next
    ''' ShowDialog. The XPS resources freed here are recreated by the next
    ''' UpdatePreviewFixedDocument.
    ''' </summary>
    Private Sub PrintPreview_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If XpsDoc IsNot Nothing Then XpsDoc.Close()
        If MemoryStream IsNot Nothing Then MemoryStream.Close()
        If PackageStore.GetPackage(PackageUri) IsNot Nothing Then PackageStore.RemovePackage(PackageUri)
        e.Cancel = True
        Hide()
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose.Click
        Close()
    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As RoutedEventArgs) Handles BtnPrint.Click
        Print_Document()
        Close()
    End Sub

    Private Sub Print_Document()

        '1. Создаём настройки текущего принтера
        Dim pdlg = New PrintDialog()
        ' Starts from the queue's default ticket and then overrides orientation, media size,
        ' scaling and borderless mode, so driver defaults apply only to settings not set here.
        pdlg.PrintTicket = pdlg.PrintQueue.DefaultPrintTicket

        pdlg.PrintTicket.PageOrientation = If(SelectedPaperSize.IsPortraitMode, PageOrientation.Portrait, PageOrientation.Landscape)

        Select Case SelectedPaperSize.Name
            Case "Letter"
                pdlg.PrintTicket.PageMediaSize = New PageMediaSize(PageMediaSizeName.NorthAmericaLetter)
            Case "A4"
                pdlg.PrintTicket.PageMediaSize = New PageMediaSize(PageMediaSizeName.ISOA4)
            Case "Legal"
                pdlg.PrintTicket.PageMediaSize = New PageMediaSize(PageMediaSizeName.NorthAmericaLegal)
            Case "Tabloid"
                pdlg.PrintTicket.PageMediaSize = New PageMediaSize(PageMediaSizeName.NorthAmericaTabloid)
        End Select
        pdlg.PrintTicket.PageScalingFactor = 100
        pdlg.PrintTicket.PageBorderless = PageBorderless.None
        Dim printerName = CStr(PrinterSelected.SelectedItem)
        ' A network name such as "\\srv\lab" gives splitAt = 5, server "\\srv" and queue "lab". A
        ' local name has no leading "\\", so it uses the local print server and the full name.
        Dim splitAt = If(printerName.StartsWith("\\"), printerName.IndexOf("\"c, 2), -1)
        Using server = If(splitAt > 0, New PrintServer(printerName.Substring(0, splitAt)), New PrintServer())
            Using queue = New PrintQueue(server, If(splitAt > 0, printerName.Substring(splitAt + 1), printerName))
                pdlg.PrintQueue = queue

                ' The ticket is attached to the document and also passed to Write, so the settings
                ' reach the printer either way.
                _document.PrintTicket = pdlg.PrintTicket
                Dim w = PrintQueue.CreateXpsDocumentWriter(pdlg.PrintQueue)
                w.Write(_document, pdlg.PrintTicket)
            End Using
        End Using
    End Sub

    Private Sub SelectedPrinter_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles PrinterSelected.SelectionChanged
        If loading Then Return ' Пропускаем, если идет загрузка

    End Sub
    Private Sub PaperSizeSelected_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles PaperSizeSelected.SelectionChanged
        If loading Then Return ' Пропускаем, если идет загрузка
        ' The combo text is used directly as the dictionary key.
        SelectedPaperSize = PaperSizes(CStr(PaperSizeSelected.SelectedItem))

        SelectedPaperSize.IsPortraitMode = Not PageLayoutSelected.SelectedItem.ToString().Contains("Landscape")
        ' A4 gets millimetre margin options and the other sizes get inch options. Repopulating
        ' selects a default, which fires PaperMargins_SelectionChanged and refreshes again.
        PopulateMarginsAll()
        UpdatePreviewFixedDocument()
    End Sub
    Private Sub PageLayoutSelected_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles PageLayoutSelected.SelectionChanged
        If loading Then Return ' Пропускаем, если идет загрузка
        SelectedPaperSize.IsPortraitMode = Not PageLayoutSelected.SelectedItem.ToString().Contains("Landscape")
        UpdatePreviewFixedDocument()
    End Sub

    Private Sub PaperMargins_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles PaperMarginLeftSelected.SelectionChanged, PaperMarginTopSelected.SelectionChanged, PaperMarginRightSelected.SelectionChanged, PaperMarginBottomSelected.SelectionChanged
        If loading Then Return ' Пропускаем, если идет загрузка

        ' All four boxes are read on every change, so each call replaces all the shared margins.
        ' While the lists are being refilled, a box with no selection yet falls to the default
        ' value.
        PaperSize.LeftMargin = UpdateMarginValue(Me.PaperMarginLeftSelected)
        PaperSize.TopMargin = UpdateMarginValue(Me.PaperMarginTopSelected)
        PaperSize.RightMargin = UpdateMarginValue(Me.PaperMarginRightSelected)
        PaperSize.BottomMargin = UpdateMarginValue(Me.PaperMarginBottomSelected)
        UpdatePreviewFixedDocument()

    End Sub

    ''' <summary>
    ''' Converts a label to pixels at 96 per inch: 30mm gives 30 / 25.4 × 96 ≈ 113.39, and 0.75"
    ''' gives 0.75 × 96 = 72. A null box or any other label returns the default.
    ''' </summary>
    Private Function UpdateMarginValue(CB As ComboBox) As Double
        Select Case CB?.SelectedItem?.ToString()
            Case "30mm"
                Return 113.38582677165356
            Case "25mm"
                Return 94.48818897637796
            Case "20mm"
                Return 75.59055118110237
            Case "15mm"
                Return 56.69291338582678
            Case "10mm"
                Return 37.795275590551185
            Case "1.00"""
                Return 96
            Case "0.75"""
                Return 72
            Case "0.50"""
                Return 48
            Case "0.25"""
                Return 24
            Case Else
                Return 9.600000000000001 ' Default value in pixels
        End Select
    End Function

    Private Sub PopulateMarginsAll()
        PopulateMargins(Me.PaperMarginLeftSelected)
        PopulateMargins(Me.PaperMarginTopSelected)
        PopulateMargins(Me.PaperMarginRightSelected)
        PopulateMargins(Me.PaperMarginBottomSelected)
    End Sub
    Private Sub PopulateMargins(CB As ComboBox)
        CB.Items.Clear()
        If SelectedPaperSize.Name = "A4" Then
            CB.Items.Add("30mm")
            CB.Items.Add("25mm")
            CB.Items.Add("20mm")
            CB.Items.Add("15mm")
            CB.Items.Add("10mm")
            ' A4 defaults to the smallest option, 10mm (index 4), and the other sizes default to
            ' 0.25" (index 3).
            CB.SelectedItem = CB.Items(4)
        Else
            CB.Items.Add("1.00""")
            CB.Items.Add("0.75""")
            CB.Items.Add("0.50""")
            CB.Items.Add("0.25""")
            CB.SelectedItem = CB.Items(3)
        End If
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As RoutedEventArgs) Handles BtnRefresh.Click
        UpdatePreviewFixedDocument()
    End Sub


End Class
