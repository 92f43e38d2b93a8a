' Shows a modal window that picks a map image by design standard, region and category, and lets
' the user pan and zoom it. The constructor builds a DataTable that maps each region and standard
' to four per-category image names and a resource folder. FindImage queries that table, and
' SetImgMapSource paints the result as the canvas background. LauchForm must set Category and the
' ClsASCE7 object before the window shows, because Loaded, the region combo and the category radio
' buttons all read StandardName and reload the image through SelectImage. Zoom goes through the
' slider, and ScrollChanged then moves the scroll offsets so that a saved point stays fixed in
' view.
Imports System
Imports System.Data
Imports System.Windows.Markup
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports ZalsaDex

Public Class WPFMap
    Inherits Window

#Region "Globals"
    Const WesternUSA As String = "Western USA"
    Const EasternUSA As String = "Eastern USA"
    Const Maui As String = "Maui"
    Const Molokai As String = "Molokai"
    Const Lanai As String = "Lanai"
    Const Hawaii As String = "Hawaii"
    Const OahaandKauai As String = "Oaha and Kauai"
    Const NorthEast_USA As String = "NorthEast USA"
    Const SouthEast_USA As String = "SouthEast USA"
    Const Gulf_USA As String = "Gulf USA"
    ''' <summary>
    ''' Upper bound for the slider, and also the cap that RectangleZoom applies to its computed
    ''' zoom.
    ''' </summary>
    Private Const ZoomMax As Double = 8
    ''' <summary>
    ''' Lookup table built once in the constructor; FindImage reads it on each image change.
    ''' </summary>
    Private dtRegion As DataTable
    Private Category As String
    Private ASCE As ClsASCE7

    Private colsRegionType() As DataColumn
    Private rowsStructureType() As Object
    Private ImageName = ""
    Private CategoryType = ""
    Private Regiontype As String

#End Region

#Region "Canvas Related Variables"
    ''' <summary>
    ''' Canvas point recorded at the viewport center by a slider change or by RectangleZoom.
    ''' ScrollChanged reads it but never clears it, so it stays as a fallback for later zooms.
    ''' </summary>
    Private lastCenterPositionOnTarget As Point?
    ''' <summary>
    ''' Set only by a mouse-wheel zoom. ScrollChanged uses it once and then clears it, so the next
    ''' slider-driven zoom falls back to the center point.
    ''' </summary>
    Private lastMousePositionOnTarget As Point?
    ''' <summary>
    ''' Viewport position from the previous pan step. It is Nothing when no drag is in progress, and
    ''' MouseMove checks that before it scrolls.
    ''' </summary>
    Private lastDragPoint As Point?
    Private ReadOnly BasicPath = "pack://application:,,,/ZalsaFen;component/Resources/"
    Private ImagePath = ""
    ''' <summary>
    ''' RectangleZoom clears this flag while it sets the slider, so the slider handler does not
    ''' overwrite the rectangle center with the viewport center.
    ''' </summary>
    Private sliderEnabled As Boolean = True


#End Region

#Region "Constructor"
    ''' <summary>
    ''' The table must exist before LauchForm shows the window, because Loaded triggers FindImage.
    ''' The slider range of 0.9 to ZoomMax bounds every zoom step.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        FillDatatable()
        slider.Minimum = 0.9
        slider.Maximum = ZoomMax

    End Sub
#End Region

#Region "Form Functions"

    Private Sub FillDatatable()

        dtRegion = New DataTable("Region")
        colsRegionType = New DataColumn() {
                New DataColumn("Region", GetType(String)),
                New DataColumn("Standard", GetType(String)),
                New DataColumn("Category1", GetType(String)),
                New DataColumn("Category2", GetType(String)),
                New DataColumn("Category3", GetType(String)),
                New DataColumn("Category4", GetType(String)),
                 New DataColumn("Path", GetType(String))}
        dtRegion.Columns.AddRange(colsRegionType)


        rowsStructureType = New Object() {
            New Object() {WesternUSA, "ASCE 7-16", "A716_Fig26_5_1A1", "A716_Fig26_5_1B1", "A716_Fig26_5_1C1", "A716_Fig26_5_1D1", "A716/Fig 26_5/"},
               New Object() {WesternUSA, "ASCE 7-10", "", "A710_Fig26_5_1Aa", "A710_Fig26_5_1Ba", "A710_Fig26_5_1Ba", "A710/Fig 26_5/"},
              New Object() {EasternUSA, "ASCE 7-16", "A716_Fig26_5_1A2", "A716_Fig26_5_1B2", "A716_Fig26_5_1C2", "A716_Fig26_5_1D2", "A716/Fig 26_5/"},
            New Object() {EasternUSA, "ASCE 7-10", "", "A710_Fig26_5_1Ab", "A710_Fig26_5_1Bb", "A710_Fig26_5_1Bb", "A710/Fig 26_5/"},
              New Object() {Maui, "ASCE 7-16", "A716_Fig26_5_2A1", "A716_Fig26_5_2B1", "A716_Fig26_5_2C1", "A716_Fig26_5_2D1", "A716/Fig 26_5/"},
            New Object() {Molokai, "ASCE 7-16", "A716_Fig26_5_2A1", "A716_Fig26_5_2B1", "A716_Fig26_5_2C1", "A716_Fig26_5_2D1", "A716/Fig 26_5/"},
            New Object() {Lanai, "ASCE 7-16", "A716_Fig26_5_2A1", "A716_Fig26_5_2B1", "A716_Fig26_5_2C1", "A716_Fig26_5_2D1", "A716/Fig 26_5/"},
            New Object() {Hawaii, "ASCE 7-16", "A716_Fig26_5_2A1", "A716_Fig26_5_2B1", "A716_Fig26_5_2C1", "A716_Fig26_5_2D1", "A716/Fig 26_5/"},
            New Object() {OahaandKauai, "ASCE 7-16", "A716_Fig26_5_2A2", "A716_Fig26_5_2B2", "A716_Fig26_5_2C2", "A716_Fig26_5_2D2", "A716/Fig 26_5/"},
              New Object() {WesternUSA, "ASCE 7-05", "A705_USA_Western", "A705_USA_Western", "A705_USA_Western", "A705_USA_Western", "A705/Maps/"},
            New Object() {EasternUSA, "ASCE 7-05", "A705_USA_Eastern", "A705_USA_Eastern", "A705_USA_Eastern", "A705_USA_Eastern", "A705/Maps/"},
            New Object() {NorthEast_USA, "ASCE 7-05", "A705_USA_NorthEast", "A705_USA_NorthEast", "A705_USA_NorthEast", "A705_USA_NorthEast", "A705/Maps/"},
            New Object() {SouthEast_USA, "ASCE 7-05", "A705_USA_SouthEast", "A705_USA_SouthEast", "A705_USA_SouthEast", "A705_USA_SouthEast", "A705/Maps/"},
            New Object() {Gulf_USA, "ASCE 7-05", "A705_USA_Gulf", "A705_USA_Gulf", "A705_USA_Gulf", "A705_USA_Gulf", "A705/Maps/"},
              New Object() {"", "FBC 2017", "Map_FBC_2017_CatI", "Map_FBC_2017_CatII", "Map_FBC_2017_CatIII", "Map_FBC_2017_CatIII", "FBC17/Maps/"},
                 New Object() {"", "FBC 2020", "Map_FBC_2020_CatI", "Map_FBC_2020_CatII", "Map_FBC_2020_CatIII", "Map_FBC_2020_CatIV", "FBC20/Maps/"}}

        ' Each inner array fills the seven columns in order. A row with the wrong length or order
        ' would misalign Path and the category columns.
        For Each rowsData As Object() In rowsStructureType

            dtRegion.Rows.Add(rowsData)
        Next

    End Sub

    ''' <summary>
    ''' Adds the extra regions only for the standards whose table rows use them. Setting
    ''' SelectedIndex to 0 raises SelectionChanged, which loads a first image through SelectImage
    ''' before Loaded calls SetImgMapSource itself.
    ''' </summary>
    Private Sub Fillcombo()

        CmbRegion.Items.Add(WesternUSA)
        CmbRegion.Items.Add(EasternUSA)
        If ASCE.StandardName = "ASCE 7-16" Then
            CmbRegion.Items.Add(Maui)
            CmbRegion.Items.Add(Molokai)
            CmbRegion.Items.Add(Lanai)
            CmbRegion.Items.Add(Hawaii)
            CmbRegion.Items.Add(OahaandKauai)
        End If
        If ASCE.StandardName = "ASCE 7-05" Then
            CmbRegion.Items.Add(NorthEast_USA)
            CmbRegion.Items.Add(SouthEast_USA)
            CmbRegion.Items.Add(Gulf_USA)
        End If
        CmbRegion.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the window closes. Both fields must be assigned before it, because
    ''' Loaded dereferences ASCE straight away.
    ''' </summary>
    Public Sub LauchForm(_category As String, _ASCE As ClsASCE7)

        Category = _category
        ASCE = _ASCE
        Me.ShowDialog()

    End Sub

    ''' <summary>
    ''' Returns a pack URI for the image of the current standard, region and the given category, or
    ''' "" when no row matches. For example, Western USA, ASCE 7-16 and "II" gives BasicPath +
    ''' "A716/Fig 26_5/A716_Fig26_5_1B2"… no: it gives BasicPath + "A716/Fig
    ''' 26_5/A716_Fig26_5_1B1.png".
    ''' </summary>
    Private Function FindImage(_Category As String) As String
        Dim drFound As DataTable = New DataTable()

        ' With no selection, VB compares Nothing with "" as equal, so the lookup falls back to
        ' Western USA.
        Regiontype = If(CmbRegion.SelectedItem = "", WesternUSA, CmbRegion.SelectedItem)

        If dtRegion IsNot Nothing Then
            ' FBC standards ignore the region combo and take their single row by standard name.
            If ASCE.StandardName = "FBC 2017" Or ASCE.StandardName = "FBC 2020" Then
                If dtRegion.Select("Standard='" & ASCE.StandardName & "'").Length > 0 Then
                    drFound = dtRegion.Select("Standard='" & ASCE.StandardName & "'").CopyToDataTable
                End If
            ElseIf dtRegion.Select("Region= '" & Regiontype & "' AND Standard='" & ASCE.StandardName & "'").Length > 0 Then
                drFound = dtRegion.Select("Region= '" & Regiontype & "' AND Standard='" & ASCE.StandardName & "'").CopyToDataTable
            End If

        End If

        If drFound.Rows.Count > 0 Then
            Select Case _Category
                Case "I"
                    CategoryType = "Category1"
                    RdBtnCat1.IsChecked = True
                Case "II"
                    CategoryType = "Category2"
                    RdBtnCat2.IsChecked = True
                Case "III"
                    CategoryType = "Category3"
                    RdBtnCat3.IsChecked = True
                Case "IV"
                    CategoryType = "Category4"
                    RdBtnCat4.IsChecked = True
            End Select

            ' Repeats the enable rules from Loaded, so that each reload matches the table: 7-10
            ' has no Category1 image, 7-05 uses one image for all categories, and FBC has no
            ' region choice.
            StackRegion.Visibility = Visibility.Visible
            If ASCE.StandardName = "ASCE 7-10" Then
                RdBtnCat1.IsEnabled = False
            ElseIf ASCE.StandardName = "ASCE 7-05" Then
                RdBtnCat1.IsEnabled = False
                RdBtnCat2.IsEnabled = False
                RdBtnCat3.IsEnabled = False
                RdBtnCat4.IsEnabled = False
            ElseIf ASCE.StandardName = "FBC 2017" Or ASCE.StandardName = "FBC 2020" Then
                StackRegion.Visibility = Visibility.Hidden
            Else
                RdBtnCat1.IsEnabled = True
            End If

            ' ImagePath is a field. If CategoryType has never been set, the method returns the
            ' path from an earlier call.
            If Not CategoryType = "" Then
                ImageName = drFound(0).Item(CategoryType).ToString & ".png"
                ImagePath = BasicPath + drFound(0)("Path").ToString + ImageName
            End If

            Return ImagePath
        Else
            Return ""
        End If
    End Function

#End Region

#Region "Windows, Controls and Buttons Events"

    ''' <summary>
    ''' Opens in pan mode. It then applies the standard's radio and region rules and loads the image
    ''' for the category passed to LauchForm.
    ''' </summary>
    Private Sub WPFMap_Loaded(sender As Object, e As RoutedEventArgs)
        Fillcombo()
        RdBtnPanMode.IsChecked = True

        StackRegion.Visibility = Visibility.Visible

        If ASCE.StandardName = "ASCE 7-10" Then
            RdBtnCat1.IsEnabled = False
        ElseIf ASCE.StandardName = "ASCE 7-05" Then
            RdBtnCat1.IsEnabled = False
            RdBtnCat2.IsEnabled = False
            RdBtnCat3.IsEnabled = False
            RdBtnCat4.IsEnabled = False
        ElseIf ASCE.StandardName = "FBC 2017" Or ASCE.StandardName = "FBC 2020" Then
            StackRegion.Visibility = Visibility.Hidden
        Else
            RdBtnCat1.IsEnabled = True
        End If


        SetImgMapSource(Category)
    End Sub


    Private Sub BtnFitImg_Click(sender As Object, e As RoutedEventArgs) Handles BtnFitImg.Click
        ' 0.9 is the slider minimum, so "fit" means the smallest zoom.
        slider.Value = 0.9
    End Sub


    ''' <summary>
    ''' Scales the canvas to the slider value. ScrollChanged reacts to the resulting extent change
    ''' and uses the center point recorded here to keep that spot in view.
    ''' </summary>
    Private Sub OnSliderValueChanged(ByVal sender As Object, ByVal e As RoutedPropertyChangedEventArgs(Of Double)) Handles slider.ValueChanged
        ' We want to zoom relative to the image center position..
        scaleTransform.ScaleX = e.NewValue
        scaleTransform.ScaleY = e.NewValue

        If sliderEnabled Then
            Dim centerOfViewport = New Point(scrollViewer.ViewportWidth / 2, scrollViewer.ViewportHeight / 2)
            lastCenterPositionOnTarget = scrollViewer.TranslatePoint(centerOfViewport, mainCanvas)
        End If

    End Sub

    Private Sub BtnZoomOut_Click(sender As Object, e As RoutedEventArgs) Handles BtnZoomOut.Click
        ' The slider coerces the value into its 0.9 to 8 range, so repeated clicks stop at the
        ' ends.
        slider.Value -= 0.2
    End Sub

    Private Sub BtnZoomIn_Click(sender As Object, e As RoutedEventArgs) Handles BtnZoomIn.Click
        slider.Value += 0.2
    End Sub


    Private Sub RdBtns_Checked(sender As Object, e As RoutedEventArgs) Handles RdBtnCat1.Checked, RdBtnCat2.Checked, RdBtnCat3.Checked, RdBtnCat4.Checked
        SelectImage()
    End Sub

#End Region

#Region "Methods"


    ''' <summary>
    ''' An empty path from FindImage makes the Uri constructor throw. The exception is caught, so
    ''' the canvas keeps its previous background.
    ''' </summary>
    Private Sub SetImgMapSource(name As String)
        Try
            Dim ImgPath As String = FindImage(name)
            mainCanvas.Background = New ImageBrush(New BitmapImage(New Uri(ImgPath)))
            slider.Value = CType(Me.SizeToContent, Integer)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CmbRegion_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles CmbRegion.SelectionChanged
        SelectImage()
    End Sub

    Private Sub SelectImage()

        Dim Category As String = ""
        If RdBtnCat1.IsChecked Then
            Category = "I"
        ElseIf RdBtnCat2.IsChecked Then
            Category = "II"
        ElseIf RdBtnCat3.IsChecked Then
            Category = "III"
        ElseIf RdBtnCat4.IsChecked Then
            Category = "IV"
        End If

        If Category = "" Then
            If Me.Category = "I" Then
                Category = "I"
            ElseIf Me.Category = "II" Then
                Category = "II"
            ElseIf Me.Category = "III" Then
                Category = "III"
            Else
                Category = "IV"
            End If
        End If

        Me.Category = Category

        SetImgMapSource(Category)


    End Sub

#End Region

#Region "Canvas related Events"

    ''' <summary>
    ''' Runs only when the scrollable extent changes, which is what a scale change causes. It
    ''' compares where a saved canvas point was with where the same view position now lands, and
    ''' shifts the offsets by that difference. For example, a wheel zoom saved (100,100), the mouse
    ''' now maps to (50,50), and extent divided by ActualWidth is 2: dX is -50, so the offset grows
    ''' by 100, putting (100,100) back under the pointer.
    ''' </summary>
    Private Sub ScrollViewer_ScrollChanged(ByVal sender As Object, ByVal e As ScrollChangedEventArgs) Handles scrollViewer.ScrollChanged


        ' Preform a translation from the mouse pointer
        If (e.ExtentHeightChange.IsNotZero() OrElse e.ExtentWidthChange.IsNotZero()) Then
            Dim lastMousePositionOnTargetViewportSpace As Point? = Nothing
            Dim lastMousePositionOnTargetMousePosition As Point? = Nothing
            ' Capture mouse position
            If Not lastMousePositionOnTarget.HasValue Then
                ' Without a wheel position, the canvas point now at the viewport center is
                ' compared with the center saved before the zoom. Here the "MousePosition"
                ' variable holds the current center, not the mouse.
                If lastCenterPositionOnTarget.HasValue Then
                    Dim centerOfViewport = New Point(scrollViewer.ViewportWidth / 2, scrollViewer.ViewportHeight / 2)
                    lastMousePositionOnTargetMousePosition = scrollViewer.TranslatePoint(centerOfViewport, mainCanvas)
                    lastMousePositionOnTargetViewportSpace = lastCenterPositionOnTarget
                End If
            Else
                lastMousePositionOnTargetViewportSpace = lastMousePositionOnTarget
                lastMousePositionOnTargetMousePosition = Mouse.GetPosition(mainCanvas)
                lastMousePositionOnTarget = Nothing
            End If

            If lastMousePositionOnTargetViewportSpace.HasValue Then
                Dim dXInTargetPixels As Double = lastMousePositionOnTargetMousePosition.Value.X - lastMousePositionOnTargetViewportSpace.Value.X
                Dim dYInTargetPixels As Double = lastMousePositionOnTargetMousePosition.Value.Y - lastMousePositionOnTargetViewportSpace.Value.Y
                ' Converts canvas units into scroll-offset units. The result grows with zoom: an
                ' extent twice the canvas width gives 2.
                Dim multiplicatorX As Double = e.ExtentWidth / mainCanvas.ActualWidth
                Dim multiplicatorY As Double = e.ExtentHeight / mainCanvas.ActualHeight
                Dim newOffsetX As Double = scrollViewer.HorizontalOffset - dXInTargetPixels * multiplicatorX
                Dim newOffsetY As Double = scrollViewer.VerticalOffset - dYInTargetPixels * multiplicatorY
                ' A zero-size canvas or extent can turn the arithmetic into NaN. In that case the
                ' method leaves the offsets unchanged.
                If Double.IsNaN(newOffsetX) OrElse Double.IsNaN(newOffsetY) Then
                    Return
                End If

                scrollViewer.ScrollToHorizontalOffset(newOffsetX)
                scrollViewer.ScrollToVerticalOffset(newOffsetY)
            End If
        End If

    End Sub

    ' ********************************************************

    Private Sub ScrollViewer_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles scrollViewer.PreviewMouseLeftButtonDown
        ' The comparison with the nullable IsChecked is true only when pan mode is checked.
        If Not RdBtnPanMode.IsChecked = False Then
            Dim position = e.GetPosition(scrollViewer)
            ' Clicks beyond the viewport, on the scroll bars, start no drag, so the scroll bars
            ' keep working.
            If (position.X <= scrollViewer.ViewportWidth AndAlso position.Y < scrollViewer.ViewportHeight) Then
                scrollViewer.Cursor = Cursors.SizeAll
                lastDragPoint = position
                Mouse.Capture(scrollViewer)
            End If
        End If

    End Sub

    ''' <summary>
    ''' In window-zoom mode, a press on the canvas records the rubber-band start and captures the
    ''' mouse. The capture is what later lets the move and release handlers run.
    ''' </summary>
    Private Sub MainCanvas_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles mainCanvas.PreviewMouseLeftButtonDown
        If RdBtnWindowZoom.IsChecked = False Then
            Exit Sub
        End If
        If mainCanvas.IsMouseCaptured = False Then
            startPoint = e.GetPosition(mainCanvas)
            Mouse.Capture(mainCanvas)
        End If
    End Sub

    ' ********************************************************

    Private Sub ScrollViewer_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles scrollViewer.MouseMove
        ' Moving the content with the pointer means scrolling opposite to the drag. Dragging right
        ' by 10 reduces HorizontalOffset by 10. lastDragPoint is advanced on each step so that
        ' deltas don't accumulate.
        If RdBtnPanMode.IsChecked = False OrElse Not lastDragPoint.HasValue Then
            Return
        End If

        Dim posNow = e.GetPosition(scrollViewer)

        Dim dX = posNow.X - lastDragPoint.Value.X
        Dim dY = posNow.Y - lastDragPoint.Value.Y

        lastDragPoint = posNow
        scrollViewer.ScrollToHorizontalOffset(scrollViewer.HorizontalOffset - dX)
        scrollViewer.ScrollToVerticalOffset(scrollViewer.VerticalOffset - dY)

    End Sub

    'Window Zoom
    Private startPoint, endPoint As Point
    Private rubberBand As Shape

    ''' <summary>
    ''' Creates the dashed rectangle on the first move and resizes it afterwards. Min and Abs keep
    ''' it valid for drags in any direction: start (50,80) and end (20,100) give left 20, top 80,
    ''' width 30, height 20.
    ''' </summary>
    Private Sub MainCanvas_MouseMove(sender As Object, e As MouseEventArgs) Handles mainCanvas.MouseMove
        If RdBtnWindowZoom.IsChecked = False OrElse Not mainCanvas.IsMouseCaptured Then Exit Sub

        endPoint = e.GetPosition(mainCanvas)

        If rubberBand Is Nothing Then
            rubberBand = New Rectangle() With {
            .Stroke = Brushes.Red,
            .StrokeDashArray = New DoubleCollection(New Double() {4, 2})
        }
            mainCanvas.Children.Add(rubberBand)
        End If

        rubberBand.Width = Math.Abs(startPoint.X - endPoint.X)
        rubberBand.Height = Math.Abs(startPoint.Y - endPoint.Y)

        Dim x = Math.Min(startPoint.X, endPoint.X)
        Dim y = Math.Min(startPoint.Y, endPoint.Y)

        Canvas.SetLeft(rubberBand, x)
        Canvas.SetTop(rubberBand, y)

    End Sub


    ' ********************************************************

    Private Sub OnMouseLeftButton_Up(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles scrollViewer.PreviewMouseLeftButtonUp
        ' Ends a pan by restoring the cursor, releasing capture and clearing lastDragPoint so
        ' MouseMove stops scrolling.
        If RdBtnPanMode.IsChecked = False Then
            Return
        End If
        scrollViewer.Cursor = Cursors.Arrow
        scrollViewer.ReleaseMouseCapture()
        lastDragPoint = Nothing

    End Sub

    ''' <summary>
    ''' A click with no movement creates no rectangle, so the mouse is only released and no zoom
    ''' happens.
    ''' </summary>
    Private Sub MainCanvas_OnMouseLeftButton_Up(sender As Object, e As MouseButtonEventArgs) Handles mainCanvas.PreviewMouseLeftButtonUp
        If RdBtnWindowZoom.IsChecked = False OrElse Not mainCanvas.IsMouseCaptured Then Exit Sub

        If rubberBand IsNot Nothing Then
            RectangleZoom(Canvas.GetLeft(rubberBand), Canvas.GetTop(rubberBand), rubberBand.Width, rubberBand.Height)
            mainCanvas.Children.Remove(rubberBand)
            rubberBand = Nothing
        End If
        mainCanvas.ReleaseMouseCapture()
    End Sub

    ''' <summary>
    ''' Saves the pointer's canvas position so ScrollChanged zooms around it. Handled stops the
    ''' ScrollViewer from also scrolling on the wheel.
    ''' </summary>
    Private Sub ScrollViewer_PreviewMouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs) Handles scrollViewer.PreviewMouseWheel
        lastMousePositionOnTarget = Mouse.GetPosition(mainCanvas)

        If e.Delta > 0 Then
            slider.Value += 0.2
        End If
        If e.Delta < 0 Then
            slider.Value -= 0.2
        End If

        e.Handled = True

    End Sub

    ''' <summary>
    ''' Keeps the canvas square, with a side equal to the smaller of the scroll viewer's height and
    ''' width. A viewer 535 high and 910 wide gives a 535 by 535 canvas.
    ''' </summary>
    Private Sub Window_SizeChanged(sender As Object, e As SizeChangedEventArgs)

        slider.Height = e.NewSize.Height - 265
        scrollViewer.Height = e.NewSize.Height - 265
        scrollViewer.Width = e.NewSize.Width - 90

        If scrollViewer.Height > scrollViewer.Width Then
            mainCanvas.Width = scrollViewer.Width
            mainCanvas.Height = scrollViewer.Width
        Else
            mainCanvas.Width = scrollViewer.Height
            mainCanvas.Height = scrollViewer.Height
        End If

    End Sub


    ''' <summary>
    ''' Picks the largest zoom at which the whole rectangle fits the viewport, capped at ZoomMax.
    ''' For example, a 600x400 viewport and a 100x100 rectangle give 6 and 4, so the zoom is 4. A
    ''' zero-width drag divides to infinity and falls to the cap.
    ''' </summary>
    Private Sub RectangleZoom(x As Double, y As Double, width As Double, height As Double)

        Dim dZoomX = scrollViewer.ViewportWidth / width
        Dim dZoomY = scrollViewer.ViewportHeight / height
        Dim dMaxZoom = If(dZoomX < dZoomY, dZoomX, dZoomY)
        If dMaxZoom > ZoomMax Then dMaxZoom = ZoomMax

        Me.sliderEnabled = False
        slider.Value = dMaxZoom
        Me.sliderEnabled = True

        ' Calculate  center of rectangle
        Dim dCenterX = x + width / 2
        Dim dCenterY = y + height / 2
        ' Written after the slider change, so the pending ScrollChanged centers the view on the
        ' rectangle's middle rather than on the old viewport center.
        lastCenterPositionOnTarget = New Point(dCenterX, dCenterY)

        ' Switches back to pan mode after each rectangle zoom, so the next drag pans instead of
        ' drawing.
        RdBtnPanMode.IsChecked = True

    End Sub

#End Region

End Class
