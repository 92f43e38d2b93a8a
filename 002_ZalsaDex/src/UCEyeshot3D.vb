' Hosts an Eyeshot design viewport, VPDesign, next to two optional image diagrams, and the radio
' buttons decide which of the three is visible. The same radio states decide what gets printed.
' The model itself comes from an outside delegate, ModelBuild. GraphicsRefreshInstant calls it
' after clearing the viewport, either directly or through a zero-interval dispatcher timer that
' merges repeated refresh requests into one. Text size, arrowhead size and dimension-line offsets
' are then driven by properties and optional sliders, while Dict_DimLinePosition keeps each
' dimension's baseline position so that scaling always starts from that baseline. Mouse handlers
' pick an entity and pass drags, hiding and text edits to EntityChanges, and Loaded and Unloaded
' add the control to a shared viewport list and remove it again.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports Arrow = devDept.Eyeshot.Entities.Arrow
Imports Layer = devDept.Eyeshot.Layer
Imports MWFRS_Common

<Serializable>
Public Class UCEyeshot3D

    ''' <summary>
    ''' While this is False, GraphicsRefreshInstant returns at once, so no model is built until a
    ''' host turns it on.
    ''' </summary>
    Public Property ShowModelUpdates As Boolean = False

#Region "Diagram Display code"

    ''' <summary>
    ''' Setting either image source re-runs UpdateMenus, so the menu button and radio buttons follow
    ''' whether a diagram exists.
    ''' </summary>
    Public Property ImgKeyDiagramSource As Media.ImageSource
        Get
            Return ImgKeyDiagram2.Source
        End Get
        Set(value As Media.ImageSource)
            ImgKeyDiagram2.Source = value
            UpdateMenus()
        End Set
    End Property

    Public Property ImgCCDiagramSource As Media.ImageSource
        Get
            Return ImgCCDiagram2.Source
        End Get
        Set(value As Media.ImageSource)
            ImgCCDiagram2.Source = value
            UpdateMenus()
        End Set
    End Property

    ''' <summary>
    ''' Each assignment replaces the radio content with a new TextBlock, and a non-blank name is
    ''' added in parentheses: "North" gives "C&amp;C Diagram (North)".
    ''' </summary>
    Public WriteOnly Property ImgCCDiagramName As String
        Set(value As String)
            RdCCDiagram.Content = New TextBlock With {
                .Text = If(IsNotBlank(value), $"C&C Diagram ({value})", "C&C Diagram")
            }
        End Set
    End Property

    ''' <summary>
    ''' Shows the menu button only when at least one diagram image exists, and hides each diagram
    ''' radio that has no image. The fallbacks then force the 3D radio on, and the three panels are
    ''' shown to match the radio states. Setting Rd3DGraphics.IsChecked to True raises
    ''' Rd3DGraphics_Checked, which calls this method again and rebuilds the model.
    ''' </summary>
    Private Sub UpdateMenus()

        ButtonMenu.VisibilityUpdate(ImgKeyDiagramSource IsNot Nothing OrElse ImgCCDiagramSource IsNot Nothing)
        RdKeyDiagram.VisibilityUpdate(ImgKeyDiagramSource IsNot Nothing)
        RdCCDiagram.VisibilityUpdate(ImgCCDiagramSource IsNot Nothing)

        ' If the key diagram image is cleared while its radio is checked, the view falls back to
        ' the 3D graphics.
        If ImgKeyDiagramSource Is Nothing AndAlso RdKeyDiagram.IsChecked Then Rd3DGraphics.IsChecked = True
        If ImgCCDiagramSource Is Nothing AndAlso RdCCDiagram.IsChecked Then Rd3DGraphics.IsChecked = True
        If ImgKeyDiagramSource Is Nothing AndAlso ImgCCDiagramSource Is Nothing AndAlso Not Rd3DGraphics.IsChecked Then Rd3DGraphics.IsChecked = True
        ' Covers the case where no radio is checked yet, such as before any diagram is assigned.
        If Not RdKeyDiagram.IsChecked AndAlso Not RdCCDiagram.IsChecked AndAlso Not Rd3DGraphics.IsChecked Then Rd3DGraphics.IsChecked = True

        StkCCDiagram.VisibilityUpdate(RdCCDiagram.IsChecked)
        StkKeyDiagram.VisibilityUpdate(RdKeyDiagram.IsChecked)
        VPDesign.VisibilityUpdate(Rd3DGraphics.IsChecked)

    End Sub

    ''' <summary>
    ''' Both diagram radios share this handler, and it only switches visibility without rebuilding
    ''' the model.
    ''' </summary>
    Private Sub Diagram_Checked(sender As Object, e As RoutedEventArgs) Handles RdKeyDiagram.Checked, RdCCDiagram.Checked
        UpdateMenus()
    End Sub

    ''' <summary>
    ''' Switching to 3D rebuilds at once instead of through the timer. The rebuild still depends on
    ''' ShowModelUpdates and on the viewport being loaded.
    ''' </summary>
    Private Sub Rd3DGraphics_Checked(sender As Object, e As RoutedEventArgs) Handles Rd3DGraphics.Checked
        UpdateMenus()
        GraphicsRefreshInstant()
    End Sub

#End Region

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        With VPDesign
            ' The origin symbol is shown only when the master-user flag is set.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then .ActiveViewport.OriginSymbol.Visible = True
            .ActiveViewport.Camera.ProjectionMode = projectionType.Perspective
            .ActiveViewport.DisplayMode = displayType.Flat
            .OrientationMode = orientationType.UpAxisY
            .SetView(viewType.Trimetric)
            .ActiveViewport.ViewCubeIcon.Size = 200
            ' Called after the view cube size is set, so the enlarged cube is used.
            .CompileUserInterfaceElements()
        End With
        ' LayersResetColors and MWFRSLayersResetColors call this same helper again when colours
        ' are reset.
        Eyeshot_Methods.SetBackgroundColors(VPDesign)

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region "User Control Load"

    ''' <summary>
    ''' SetView is applied again after the up axis changes, so the trimetric camera matches the new
    ''' Z-up orientation.
    ''' </summary>
    Sub SetViewToUpAxisZ()
        VPDesign.OrientationMode = orientationType.UpAxisZ
        VPDesign.SetView(viewType.Trimetric)
    End Sub

    ''' <summary>
    ''' Loaded adds the control to the shared Eyeshot3D.EyeShotViewPorts list and attaches the
    ''' context-menu handlers, and Unloaded reverses both. Each Loaded must be paired with an
    ''' Unloaded, or the click handlers would be attached twice.
    ''' </summary>
    Private Sub UCEyeshot3D_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'Once loaded the first time UCEyeshot3D parts does not load again, so these routines need not be repeated
        UpdateLinearDimDictionary()
        Eyeshot3D.EyeShotViewPorts.Add(Me)
        AddHandler menuItemDel.Click, AddressOf Viewport_Delete
        AddHandler menuItemChg.Click, AddressOf Viewport_ChangeText
    End Sub

    Private Sub UserControl_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        Eyeshot3D.EyeShotViewPorts.Remove(Me)
        RemoveHandler menuItemDel.Click, AddressOf Viewport_Delete
        RemoveHandler menuItemChg.Click, AddressOf Viewport_ChangeText

    End Sub

    ''' <summary>
    ''' Moving the toolbar is safe for dragging, because the mouse-move handler tests the toolbar's
    ''' current position wherever it is.
    ''' </summary>
    Public Sub MoveToolBarToRight()
        VPDesign.ActiveViewport.ToolBar.Position = devDept.Eyeshot.Control.ToolBar.positionType.UpperRight
    End Sub

#End Region

#Region "Eyeshot Print Methods"

    ''' <summary>
    ''' Previews the whole host window, not only this control.
    ''' </summary>
    Public Sub PrintWindow()
        PrintPreview.OpenFrameworkElement(Window.GetWindow(Me))
    End Sub

    ''' <summary>
    ''' The title is stored first because Print3PanelEyeshotForm takes no arguments and reads Title
    ''' back when the preview calls the delegate.
    ''' </summary>
    Public Sub PrintForm(_Title As String)
        Title = _Title
        PrintPreview.OpenFixedDelegate(AddressOf Print3PanelEyeshotForm, Window.GetWindow(Me))
    End Sub

    Public Property Title As String

    ''' <summary>
    ''' Builds one page with isometric, front and top views stacked vertically, each as wide as the
    ''' printable area.
    ''' </summary>
    Public Function Print3PanelEyeshotForm() As FixedDocument

        Dim canvas1 As FixedPage = PrintPreview.GetFixedPage()

        Dim PageWidth = PrintPreview.SelectedPaperSize.PrintableSize.Width
        Dim PageHeight = PrintPreview.SelectedPaperSize.PrintableSize.Height

        Dim EyeShotWidth As Double = PageWidth
        ' With a printable height of 1000 and no title, each view gets (1000 - 50) / 3 = 316.67,
        ' and the views start at the top margin, then 20 below each previous view.
        Dim EyeShotHeight As Double = (PageHeight - 50) / 3 ' Adjust height based on the number of EyeShot images

        Dim x As Double = PaperSize.LeftMargin
        Dim y As Double = PaperSize.TopMargin

        If Not IsBlank(Title) Then
            ' A fixed height of 20 is requested, but the measured height is what moves y and
            ' shrinks the views: a 20-high title gives (1000 - 20 - 50) / 3 = 310 per view.
            Dim TitleText = PrintPreview.GetTextBlock(Title, x, y, PageWidth, 20, HorizontalAlignment.Center, Brushes.Blue, FontWeights.Normal, Nothing, Nothing)
            canvas1.Children.Add(TitleText)

            Dim Measure As Windows.Size = PrintPreview.MeasureUI(TitleText)
            y += Measure.Height + 10 'space below
            EyeShotHeight = (PageHeight - Measure.Height - 50) / 3 'Adjust height based on the number of EyeShot images
        End If

        ' The three views are drawn through a clone that keeps the display mode, and the saved
        ' original is put back and refreshed afterwards, so the on-screen viewport keeps its own
        ' state.
        Dim ViewportDisplayMode = VPDesign.Viewports(0)
        VPDesign.Viewports(0) = VPDesign.Viewports(0).Clone
        VPDesign.Viewports(0).DisplayMode = ViewportDisplayMode.DisplayMode

        AddEyeShotBox(canvas1, VPDesign, EyeShotWidth, EyeShotHeight, x, y, "ISO View", viewType.Isometric, False)
        y += EyeShotHeight + 20
        AddEyeShotBox(canvas1, VPDesign, EyeShotWidth, EyeShotHeight, x, y, "Front View", viewType.Front, False)
        y += EyeShotHeight + 20
        AddEyeShotBox(canvas1, VPDesign, EyeShotWidth, EyeShotHeight, x, y, "Top View", viewType.Top, False)
        VPDesign.Viewports(0) = ViewportDisplayMode
        VPDesign.Refresh()

        Return PrintPreview.BuildFixedDocument({canvas1})
    End Function

    ''' <summary>
    ''' Writes layer names in three columns of one third of the page width each, coloured with the
    ''' layer colour. Layers whose names contain "arrow" or "dimension", in any case, are skipped.
    ''' Only the third column passes True as the last AddText argument, and y grows by 5 after each
    ''' full row, which the caller gets back through ByRef.
    ''' </summary>
    Public Sub PrintLayers(fixedPage As FixedPage, ByRef x As Double, ByRef y As Double)
        Dim ColumnWidth As Double = PrintPreview.SelectedPaperSize.PrintableSize.Width / 3
        Dim ColumnNo As Integer = 0

        Dim CountLayers As Integer = 0
        For Each Layer As Layer In VPDesign.Layers.Where(Function(x1) Not x1.Name.ToLower.Contains("arrow") AndAlso Not x1.Name.ToLower.Contains("dimension"))
            Select Case ColumnNo
                Case 0
                    PaperSettings.AddText(fixedPage, Layer.Name, x, y, ColumnWidth, 16, HorizontalAlignment.Center, Layer.Color.ToBrush, Nothing, Nothing, Nothing, False, False)
                    ColumnNo = 1
                Case 1
                    PaperSettings.AddText(fixedPage, Layer.Name, x + ColumnWidth, y, ColumnWidth, 16, HorizontalAlignment.Center, Layer.Color.ToBrush, Nothing, Nothing, Nothing, False, False)
                    ColumnNo = 2
                Case 2
                    PaperSettings.AddText(fixedPage, Layer.Name, x + ColumnWidth * 2, y, ColumnWidth, 16, HorizontalAlignment.Center, Layer.Color.ToBrush, Nothing, Nothing, Nothing, False, True)
                    ColumnNo = 0
                    y += 5
            End Select

            CountLayers += 1
            ' Stops after 30 names, which is ten full rows. Seven layers, for example, fill
            ' columns 0, 1, 2, 0, 1, 2, 0.
            If CountLayers >= 30 Then
                Exit Sub
            End If

        Next
    End Sub

    Public Sub PrintGraphic()
        Try

            Dim PrevDiagram = RdKeyDiagram.IsChecked
            Dim PrevCCcheck = RdCCDiagram.IsChecked
            Dim PrevVPdesign = Rd3DGraphics.IsChecked
            ' When no diagram is shown, checking the 3D radio raises Rd3DGraphics_Checked, which can
            ' rebuild the whole model before printing. The previous radio states are restored at the end.
            If Not RdKeyDiagram.IsChecked AndAlso Not RdCCDiagram.IsChecked Then Rd3DGraphics.IsChecked = True

            ' The print paths run through a cloned viewport, and the original is restored and
            ' refreshed afterwards.
            Dim ViewportDisplayMode = VPDesign.Viewports(0)
            VPDesign.Viewports(0) = VPDesign.Viewports(0).Clone
            VPDesign.Viewports(0).DisplayMode = ViewportDisplayMode.DisplayMode

            ' The 3D view goes through the fixed-document preview, while each diagram is printed
            ' straight from its image control through a standard PrintDialog.
            If Rd3DGraphics.IsChecked Then

                PrintPreview.OpenFixedDelegate(AddressOf PrintCurrentGraphic, Window.GetWindow(Me))

            ElseIf RdCCDiagram.IsChecked Then
                Dim pDialog As New PrintDialog()
                Dim doPrint As Boolean? = pDialog.ShowDialog()

                If doPrint Then
                    pDialog.PrintVisual(ImgCCDiagram2, "C&amp;C Diagram Printing.")
                End If

            ElseIf RdKeyDiagram.IsChecked Then
                Dim pDialog As New PrintDialog()
                Dim doPrint As Boolean? = pDialog.ShowDialog()

                If doPrint Then
                    pDialog.PrintVisual(ImgKeyDiagram2, "Key Diagram Printing.")
                End If
            Else
                ' When no radio is checked, the 3D preview is used as well.
                PrintPreview.OpenFixedDelegate(AddressOf PrintCurrentGraphic, Window.GetWindow(Me))

            End If

            ' The radio states are restored last. Setting a radio back to checked raises its
            ' Checked handler, so UpdateMenus, and for the 3D radio a model rebuild, can run again
            ' here.
            VPDesign.Viewports(0) = ViewportDisplayMode
            VPDesign.Refresh()

            RdKeyDiagram.IsChecked = PrevDiagram
            RdCCDiagram.IsChecked = PrevCCcheck
            Rd3DGraphics.IsChecked = PrevVPdesign

        Catch ex As Exception
            ' Any failure, including in the rebuild raised by checking the 3D radio, is reported
            ' instead of being thrown.
            WPFError.ShowMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prints one dimetric view without a caption, sized to the full printable width and height and
    ''' placed at the top-left margins.
    ''' </summary>
    Public Function PrintCurrentGraphic() As FixedDocument

        Dim canvas1 As System.Windows.Documents.FixedPage = PrintPreview.GetFixedPage()

        Dim PageWidth = PrintPreview.SelectedPaperSize.PrintableSize.Width
        Dim PageHeight = PrintPreview.SelectedPaperSize.PrintableSize.Height

        AddEyeShotBox(canvas1, VPDesign, PageWidth, PageHeight, PaperSize.LeftMargin, PaperSize.TopMargin, Nothing, viewType.Dimetric, False)
        Return PrintPreview.BuildFixedDocument({canvas1})

    End Function

#End Region

#Region "Sliders"

    ''' <summary>
    ''' Each slider is optional and stays Nothing until BuildSliders gets it, so every slider step
    ''' checks for Nothing.
    ''' </summary>
    Private FontSizeSlider As Slider
    Private ArrowSizeSlider As Slider
    Private DimensionsSlider As Slider
    ''' <summary>
    ''' Scales the model-derived default text size in TextSizeDefault.
    ''' </summary>
    Public FontMultiplier As Double = 0.35
    Public Delegate Sub DelegateUpdateSliders(Eyeshot3D As UCEyeshot3D)
    ''' <summary>
    ''' A host callback that Update calls after the slider ranges are recomputed.
    ''' </summary>
    Public UpdateSliders As DelegateUpdateSliders

    ''' <summary>
    ''' Any slider left out stays Nothing and is skipped from then on. The temporary defaults are
    ''' set right away and then rescaled to the model.
    ''' </summary>
    Public Sub BuildSliders(Optional _FontSize As Slider = Nothing,
                            Optional _ArrowSize As Slider = Nothing,
                            Optional _Dimensions As Slider = Nothing)

        FontSizeSlider = _FontSize
        ArrowSizeSlider = _ArrowSize
        DimensionsSlider = _Dimensions
        SetSliderDefaults()
    End Sub
    ''' <summary>
    ''' Sets temporary ranges with the value at 1.0, then lets UpdateSlidersAll rescale them. That
    ''' rescaling happens only when the model-derived size differs from the last one seen.
    ''' </summary>
    Public Sub SetSliderDefaults()
        If FontSizeSlider IsNot Nothing Then
            FontSizeSlider.Value = 1.0
            FontSizeSlider.Minimum = 0.2
            FontSizeSlider.Maximum = 3.0
        End If

        If ArrowSizeSlider IsNot Nothing Then
            ArrowSizeSlider.Value = 1.0
            ArrowSizeSlider.Minimum = 0.2
            ArrowSizeSlider.Maximum = 3.0
        End If

        If DimensionsSlider IsNot Nothing Then
            DimensionsSlider.Value = 1.0
            DimensionsSlider.Minimum = 0.5
            DimensionsSlider.Maximum = 3.0
        End If
        UpdateSlidersAll()
    End Sub

    ''' <summary>
    ''' Rescales the sliders when the model-derived text size changes, keeping each value at the
    ''' same fraction of its maximum, measured from zero and not from Minimum. With a default of
    ''' 2.625 and a font slider at 1.0 on 0.2–3.0, the fraction is 1/3, the new range is 0.525–7.875
    ''' and the value becomes 2.625. The arrow slider uses the same size, and the dimension slider
    ''' takes its range from DimLinePositionMin and DimLinePositionMax.
    ''' </summary>
    Public Sub UpdateSlidersAll()
        Dim MaxTextSize = TextSizeDefault
        Dim MaxArrowSize = MaxTextSize
        If MaxTextSize <> TextSizeOld Then
            TextSizeOld = MaxTextSize
            If FontSizeSlider IsNot Nothing Then
                With FontSizeSlider
                    Dim PercentPos = .Value / .Maximum
                    .Minimum = MaxTextSize * TextSizeRatioMin
                    .Maximum = MaxTextSize * TextSizeRatioMax
                    .Value = .Maximum * PercentPos
                End With
            End If
            If ArrowSizeSlider IsNot Nothing Then
                With ArrowSizeSlider
                    Dim PercentPos = .Value / .Maximum
                    .Minimum = MaxArrowSize * ArrowSizeRatioMin
                    .Maximum = MaxArrowSize * ArrowSizeRatioMax
                    .Value = .Maximum * PercentPos
                End With
            End If

            If DimensionsSlider IsNot Nothing Then
                With DimensionsSlider
                    Dim PercentPos = .Value / .Maximum
                    .Minimum = DimLinePositionMin
                    .Maximum = DimLinePositionMax
                    .Value = .Maximum * PercentPos
                End With
            End If
        End If
        ' Runs even when nothing was rescaled, so the current text and arrow sizes are always
        ' pushed onto the dimensions.
        UpdateLinearDim()
    End Sub

#End Region

#Region "Layers"

    ''' <summary>
    ''' Called after BuildLayers, when it is set, so the host can refresh its layer list.
    ''' </summary>
    Public UpdateLayerCollection As DelegateUpdateLayerCollection
    Public Delegate Sub DelegateUpdateLayerCollection()
    <NonSerialized>
    Public EyeShotColorDefault As DelegateEyeShotColorDefault
    Public Delegate Sub DelegateEyeShotColorDefault()

    ''' <summary>
    ''' Restores the default colours through the delegate, then the background, then copies colours
    ''' from Eyeshot3D.LayerColors by layer name, and invalidates to redraw.
    ''' </summary>
    Public Sub LayersResetColors()
        Try
            EyeShotColorDefault.Invoke()
            Eyeshot_Methods.SetBackgroundColors(VPDesign)
            UpdateLayerColors()
            VPDesign.Invalidate()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as LayersResetColors, but the layer colours are assigned by position instead
    ''' of by name.
    ''' </summary>
    Public Sub MWFRSLayersResetColors()
        Try
            EyeShotColorDefault.Invoke()
            Eyeshot_Methods.SetBackgroundColors(VPDesign)
            UpdateMWFRSLayerColors()
            VPDesign.Invalidate()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up colours by position, not by name: the third layer reads the key "Layer2", whatever
    ''' the layer is called.
    ''' </summary>
    Private Sub UpdateMWFRSLayerColors()
        Dim LayerNo As Integer = 0
        For Each lr As Layer In VPDesign.Layers
            lr.Color = WPFEyeShot.ToDrawingColor(Eyeshot3D.MWFRSLayerColors($"Layer{LayerNo.ToString}"))
            LayerNo += 1
        Next
    End Sub

    ''' <summary>
    ''' Layers with no entry in LayerColors keep their current colour.
    ''' </summary>
    Private Sub UpdateLayerColors()
        For Each lr As Layer In VPDesign.Layers
            If Eyeshot3D.LayerColors.ContainsKey(lr.Name) Then lr.Color = WPFEyeShot.ToDrawingColor(Eyeshot3D.LayerColors(lr.Name))
        Next
    End Sub

    Public Sub LayersResetVisible()
        For Each lr As Layer In VPDesign.Layers
            lr.Visible = True
        Next
    End Sub

    ''' <summary>
    ''' Builds the layers through the shared helper, then notifies the host.
    ''' </summary>
    Public Sub BuildLayers(layers As String())
        Eyeshot_Methods.BuildLayers(VPDesign, layers)
        If UpdateLayerCollection IsNot Nothing Then UpdateLayerCollection()
    End Sub

    ''' <summary>
    ''' A Nothing list is ignored, so nothing is added.
    ''' </summary>
    Public Sub AddRange(EntityList As EntityList)
        If EntityList IsNot Nothing Then VPDesign.Entities.AddRange(EntityList)
    End Sub

#End Region

#Region "GRAPHICS REFRESH"

    <NonSerialized>
    Public ModelBuild As DelegatePanelModel
    Public Delegate Sub DelegatePanelModel(Eyeshot3D As UCEyeshot3D, UpdateTextArrowSliders As Boolean) 'Add Text EntityList and sliders
    ''' <summary>
    ''' Its Tick is handled by GraphicsRefreshInstant.
    ''' </summary>
    Private WithEvents GraphicTimer As New System.Windows.Threading.DispatcherTimer()
    ''' <summary>
    ''' Stopping and restarting with a zero interval moves the rebuild to the dispatcher queue, so
    ''' several calls in one dispatcher pass end in a single rebuild after the current work
    ''' finishes.
    ''' </summary>
    Public Sub Graphics_Refresh()
        GraphicTimer.Stop()
        GraphicTimer.Interval = New TimeSpan(0, 0, 0)
        GraphicTimer.Start()
    End Sub

    ''' <summary>
    ''' Serves both the timer tick and direct calls. Stopping the timer first keeps a pending tick
    ''' from rebuilding a second time after a direct call.
    ''' </summary>
    Public Sub GraphicsRefreshInstant() Handles GraphicTimer.Tick
        If GraphicTimer.IsEnabled Then GraphicTimer.Stop()
        ' Nothing happens without a loaded viewport or while ShowModelUpdates is False.
        If VPDesign Is Nothing OrElse ShowModelUpdates = False OrElse VPDesign?.IsLoaded <> True Then Exit Sub

        Try
            ValretroLogAppend("Start Graphics_Refresh Method.", False)
            Mouse.OverrideCursor = Cursors.Wait
            ' Clearing removes every entity before ModelBuild adds the model again.
            VPDesign.Clear()
            If ModelBuild IsNot Nothing Then ModelBuild(Me, True) '1's for All Sliders
            ValretroLogAppend("End Graphics_Refresh Method.", False)
            Mouse.OverrideCursor = Nothing
        Catch ex As Exception
            ' The wait cursor is cleared on both paths, so a failed build does not leave it stuck.
            Mouse.OverrideCursor = Nothing
            ' Only a master user sees the error dialog, and everyone else gets a log entry.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                WPFError.ShowMessage(ex)
            Else
                ValretroLogAppend($"Error in Graphics Refresh2: {vbCrLf}{ex.Message}", False)
            End If
        End Try
    End Sub
#End Region

#Region "Text & Arrow & Dimline Position - Sliders"

    ''' <summary>
    ''' Optionally rescales the sliders and notifies the host, then captures new dimension baselines
    ''' and zooms to fit. Because the slider pass runs first, dimensions that are not yet in the
    ''' dictionary only get new sizes in that pass, and UpdateDimLines then records their positions
    ''' as they stand.
    ''' </summary>
    Public Sub Update(Optional UpdateTextArrowSliders As Boolean = True)
        If UpdateTextArrowSliders Then
            UpdateSlidersAll()
            If UpdateSliders IsNot Nothing Then UpdateSliders(Me)
        End If
        UpdateDimLines()
        VPDesign.ZoomFit()
    End Sub

    ''' <summary>
    ''' Uses exact vector equality, so an axis only close to (0, 1, 0) counts as not vertical.
    ''' </summary>
    Private Function IsVerDim(entity As devDept.Eyeshot.Entities.LinearDim) As Boolean
        If entity.Plane.AxisX = New Vector3D(0, 1, 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the single axis along which the two extension points differ, or an empty string when
    ''' they differ along more than one axis. Points (0, 5, 0) and (0, 0, 0) give "Y", and
    ''' UpdateLinearDim then leaves that axis unscaled.
    ''' </summary>
    Private Function FindDominateDirection(LinDim As LinearDim) As String
        Dim XL = LinDim.ExtLine1.X - LinDim.ExtLine2.X
        Dim YL = LinDim.ExtLine1.Y - LinDim.ExtLine2.Y
        Dim ZL = LinDim.ExtLine1.Z - LinDim.ExtLine2.Z
        If XL.IsZero(0.0001) And YL.IsZero(0.0001) And ZL.IsNotZero Then
            Return "Z"
        ElseIf XL.IsZero(0.0001) And YL.IsNotZero And ZL.IsZero(0.0001) Then
            Return "Y"
        ElseIf XL.IsNotZero And YL.IsZero(0.0001) And ZL.IsZero(0.0001) Then
            Return "X"
        Else
            Return "" 'Don't want to over process
        End If
    End Function

    ''' <summary>
    ''' Applies ArrowSize and TextSize to every LinearDim, DiametricDim and RadialDim. The types
    ''' must match exactly, so subclasses are left alone. Dimensions with a stored baseline are also
    ''' moved by the DimLinePosition factor, measured from the baseline, so repeated calls do not
    ''' build on each other.
    ''' </summary>
    Public Sub UpdateLinearDim()

        If VPDesign Is Nothing OrElse VPDesign.Entities.Count = 0 Then Exit Sub
        Try
            For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(LinearDim))
                Dim LinDim As LinearDim = ent
                LinDim.ArrowheadSize = ArrowSize
                LinDim.Height = TextSize
                If Dict_DimLinePosition.ContainsKey(LinDim) Then
                    Dim ExtDir = FindDominateDirection(LinDim)
                    ' Each axis except the measured one becomes baseline × factor. A baseline of
                    ' (10, 4, 0) measured along X with a factor of 1.5 keeps X at 10 and turns Y
                    ' into 4 + 4 × 0.5 = 6, so the line moves away from the world origin without
                    ' sliding along its own length.
                    If ExtDir <> "X" Then LinDim.DimLinePosition.X = Dict_DimLinePosition(LinDim).X + Dict_DimLinePosition(LinDim).X * (DimLinePosition - 1.0)
                    If ExtDir <> "Y" Then LinDim.DimLinePosition.Y = Dict_DimLinePosition(LinDim).Y + Dict_DimLinePosition(LinDim).Y * (DimLinePosition - 1.0)
                    If ExtDir <> "Z" Then LinDim.DimLinePosition.Z = Dict_DimLinePosition(LinDim).Z + Dict_DimLinePosition(LinDim).Z * (DimLinePosition - 1.0)
                End If
            Next
            For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(DiametricDim))
                Dim LinDim As DiametricDim = ent
                LinDim.ArrowheadSize = ArrowSize
                LinDim.Height = TextSize
                If Dict_DimLinePosition.ContainsKey(LinDim) Then
                    ' Diametric and radial dimensions scale the whole baseline point by the
                    ' factor.
                    LinDim.DimLinePosition = Dict_DimLinePosition(LinDim) * DimLinePosition
                End If
            Next
            For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(RadialDim))
                Dim LinDim As RadialDim = ent
                LinDim.ArrowheadSize = ArrowSize
                LinDim.Height = TextSize
                If Dict_DimLinePosition.ContainsKey(LinDim) Then
                    LinDim.DimLinePosition = Dict_DimLinePosition(LinDim) * DimLinePosition
                End If
            Next
            ' Regen rebuilds the changed entities before Invalidate redraws them.
            VPDesign.Entities.Regen()
            VPDesign.Invalidate()
        Catch ex As Exception
            ValretroBox.Show($"Following error has occurred while changing Text & Arrow sizes: {ex.Message}", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

#End Region

#Region "Text Size"

    ''' <summary>
    ''' Records the current positions as baselines, replacing any earlier ones. LinearDim positions
    ''' are copied into new points because UpdateLinearDim changes their X, Y and Z in place, while
    ''' the other two types get a whole new position assigned.
    ''' </summary>
    Public Sub UpdateLinearDimDictionary()
        Dict_DimLinePosition.Clear()
        For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(LinearDim))
            Dim LinDim As LinearDim = ent
            Dict_DimLinePosition(LinDim) = New Point3D(LinDim.DimLinePosition.X, LinDim.DimLinePosition.Y, LinDim.DimLinePosition.Z)
        Next
        For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(DiametricDim))
            Dim LinDim As DiametricDim = ent
            Dict_DimLinePosition(LinDim) = LinDim.DimLinePosition
        Next
        For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(RadialDim))
            Dim LinDim As RadialDim = ent
            Dict_DimLinePosition(LinDim) = LinDim.DimLinePosition
        Next
    End Sub

    ''' <summary>
    ''' An assignment equal to the current value is ignored. Otherwise the size goes to the
    ''' dimensions and to every Text entity.
    ''' </summary>
    Public Property TextSize As Double
        Get
            Return _TextSize
        End Get
        Set(value As Double)
            If value = _TextSize Then Exit Property
            _TextSize = value
            UpdateLinearDim()
            UpdateText()
        End Set
    End Property
    ''' <summary>
    ''' Used until a host sets TextSize.
    ''' </summary>
    Private _TextSize As Double = 0.05
    ''' <summary>
    ''' Starting at 0 makes the first UpdateSlidersAll rescale the sliders, unless the default also
    ''' works out to 0.
    ''' </summary>
    Private TextSizeOld As Double = 0.0

    ''' <summary>
    ''' Derives a size from the helper's "Max" measure of the model, given this list of layer names,
    ''' times 0.075 and then times FontMultiplier. A measure of 100 gives 7.5 × 0.35 = 2.625. On
    ''' error the size falls back to 20 and the error is logged.
    ''' </summary>
    Private ReadOnly Property TextSizeDefault As Double
        Get
            Try
                Dim strArray As String() = {"Dimensions", "Roof Dimensions", "Wall Dimensions", "Supports", "FEA", "Material", "Text", "Thickness"}
                Dim DefaultTextSize As Double = Eyeshot_Methods.EyeshotModelMaxDim(VPDesign, "Max", strArray)
                DefaultTextSize *= 0.075
                Return FontMultiplier * DefaultTextSize

            Catch ex As Exception
                ValretroLogAppend($"TextSizeDefault Error: {ex.Message}", False)
                Return 20.0
            End Try
        End Get
    End Property
    Private Const TextSizeRatioMin As Double = 0.2
    Private Const TextSizeRatioMax As Double = 3.0

    ''' <summary>
    ''' Only entities whose type is exactly Text get the new height.
    ''' </summary>
    Private Sub UpdateText()

        If VPDesign Is Nothing OrElse VPDesign.Entities.Count = 0 Then Exit Sub
        Try
            For Each ent In VPDesign.Entities.Where(Function(ent2) ent2.GetType = GetType(Text))
                Dim txt As Text = ent
                txt.Height = TextSize
            Next
            VPDesign.Entities.Regen()
            VPDesign.Invalidate()
        Catch ex As Exception
            ValretroBox.Show("Following error has occurred while changing Text size: " & ex.Message, "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

#End Region

#Region "Vector & Angle & Arrow Size"

    ''' <summary>
    ''' Unlike TextSize, every assignment reapplies the sizes, even when the value has not changed.
    ''' </summary>
    Public Property ArrowSize As Double
        Get
            Return _ArrowSize
        End Get
        Set(value As Double)
            _ArrowSize = value
            UpdateLinearDim()
        End Set
    End Property
    Private _ArrowSize As Double = 0.25
    Private Const ArrowSizeRatioMin As Double = 0.2
    Private Const ArrowSizeRatioMax As Double = 3.0

    ''' <summary>
    ''' Setting either this or VectorSize below also triggers a full dimension pass.
    ''' </summary>
    Public Property AngleSize As Double
        Get
            Return _AngleSize
        End Get
        Set(value As Double)
            _AngleSize = value
            UpdateLinearDim()
        End Set
    End Property
    Private _AngleSize As Double = 0.25

    Public Property VectorSize As Double
        Get
            Return _VectorSize
        End Get
        Set(value As Double)
            _VectorSize = value
            UpdateLinearDim()
        End Set
    End Property
    Private _VectorSize As Double = 2.5

#End Region

#Region "Dim Line Position"

    ''' <summary>
    ''' A multiplier on the stored baselines: 1.0 leaves every dimension line where it was captured.
    ''' </summary>
    Public Property DimLinePosition As Double
        Get
            Return _DimLinePosition
        End Get
        Set(value As Double)
            _DimLinePosition = value
            UpdateLinearDim()
        End Set
    End Property
    Private _DimLinePosition As Double = 1.0
    <NonSerialized>
    Public Dict_DimLinePosition As New Dictionary(Of Entity, Point3D)
    Private ReadOnly Property DimLinePositionDefault As Double
        Get
            Return 1.0
        End Get
    End Property

    ''' <summary>
    ''' Both limits follow the current factor: at 1.0 the range is 0.5–3.0, and at 2.0 it is
    ''' 1.0–6.0.
    ''' </summary>
    Public ReadOnly Property DimLinePositionMin As Double
        Get
            Return DimLinePosition * 0.5
        End Get
    End Property

    Public ReadOnly Property DimLinePositionMax As Double
        Get
            Return DimLinePosition * 3.0
        End Get
    End Property

    ''' <summary>
    ''' Captures baselines for all three dimension types, reading each position from a clone of the
    ''' entity. Add is used, so each entity must appear once in the list.
    ''' </summary>
    Public Sub UpdateDimLines()
        Dict_DimLinePosition.Clear()
        For Each ent In VPDesign.Entities
            If ent.GetType.In(GetType(LinearDim), GetType(DiametricDim), GetType(RadialDim)) Then
                Dict_DimLinePosition.Add(ent, CType(ent.Clone, Dimension).DimLinePosition)
            End If
        Next
    End Sub

#End Region

#Region "Elev Stack"

    Public Property LocElev As Double
    Public Property LocThk As Double
    Public Property LocMatl As Double
    Public Property LocDia As Double
#End Region

#Region "Eyeshot_Display Update"

    Public Sub DisplayTypeUpdate(displayModeType As displayType)
        Try
            ' The new mode applies to the active viewport only.
            VPDesign.ActiveViewport.DisplayMode = displayModeType
            VPDesign.Invalidate()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Public Sub ViewTypeUpdate(newView As viewType)
        Try
            VPDesign.SetView(newView)
            VPDesign.ZoomFit()
            VPDesign.Invalidate()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Public Sub ProjectionTypeUpdate(newMode As projectionType)
        Try
            VPDesign.ActiveViewport.Camera.ProjectionMode = newMode
            ' The near and far planes are recomputed for the new projection so that the entities
            ' still fit between them.
            If VPDesign.Entities IsNot Nothing Then VPDesign.AdjustNearAndFarPlanes()
            VPDesign.ZoomFit()
            VPDesign.Invalidate()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

#End Region

    Public Function Clone() As UCEyeshot3D
        ' The new control gets this control's VPDesign instance and colour delegate, and
        ' everything else keeps its default value.
        Return New UCEyeshot3D With {.VPDesign = Me.VPDesign, .EyeShotColorDefault = Me.EyeShotColorDefault}
    End Function

#Region "Mouse Change Entity Location"

    ''' <summary>
    ''' Handles drags, hiding and text edits, and gets the current viewport on each mouse down.
    ''' </summary>
    Public Property EntityChanges As New ClsEntityChange_Collection
    ''' <summary>
    ''' Set to -1 when nothing is under the cursor. The context-menu actions use the value from the
    ''' last mouse down.
    ''' </summary>
    Private Property EntityIndex As Integer 'temp entity for moves
    Private Property MoveFrom As Point3D
    Private Property MouseMoving As Boolean = False
    Private Contextmenu1 As New ContextMenu
    ''' <summary>
    ''' The menu items are created once and added to the menu again on each right-click.
    ''' </summary>
    Private menuItemDel As New MenuItem With {.Header = New TextBlock With {.Text = "Hide"}}
    Private menuItemChg As New MenuItem With {.Header = New TextBlock With {.Text = "Change Text"}}

    Private Sub Model2_MouseUp(sender As Object, e As Input.MouseButtonEventArgs) Handles VPDesign.MouseUp
        MouseMoving = False 'change mouse status
    End Sub

    Private Sub Model2_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles VPDesign.MouseDown
        Try
            ' Picking is skipped for other buttons and while Eyeshot is in an action mode such as
            ' rotate or zoom.
            If Not e.ChangedButton.In(Input.MouseButton.Left, Input.MouseButton.Right, Input.MouseButton.Middle) OrElse VPDesign.ActionMode <> actionType.None Then Exit Sub 'No action unless in no action Mode
            MouseMoving = True
            EntityChanges.VPDesign = VPDesign
            'Select the entity
            Dim Pos As Windows.Point = e.GetPosition(Me)
            ' The WPF position, taken relative to this control, is rounded to whole pixels for
            ' Eyeshot's picking.
            Dim Pos2 As System.Drawing.Point = New System.Drawing.Point(Pos.X, Pos.Y)
            EntityIndex = VPDesign.GetEntityUnderMouseCursor(Pos2, True)

            ' The menu is built for the entity just picked, before any move starts.
            If e.ChangedButton.In(Input.MouseButton.Right) Then AddContextMenu()
            If EntityIndex >= 0 Then MoveFrom = EntityChanges.MoveFrom(EntityIndex, Pos2)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub Model2_MouseMove(sender As Object, e As Input.MouseEventArgs) Handles VPDesign.MouseMove
        Try
            Dim Pos As Windows.Point = e.GetPosition(Me)
            Dim Pos2 As System.Drawing.Point = New System.Drawing.Point(Pos.X, Pos.Y)

            ' A drag continues only while the left button is held, outside any action mode and
            ' away from the toolbar, with an entity picked on one of these annotation layers.
            ' Entities on other layers can be picked but not moved.
            If e.LeftButton = MouseButtonState.Released OrElse VPDesign.ActionMode <> actionType.None OrElse VPDesign.ActiveViewport.ToolBar.Contains(Pos2) OrElse VPDesign.Entities.Count = 0 OrElse EntityIndex = -1 OrElse Not MouseMoving OrElse Not VPDesign.Entities(EntityIndex).LayerName.In("Dimensions", "Roof Dimensions", "Wall Dimensions", "Material", "Thickness", "Elevations Stack", "Elevations Field Welds", "Elevations Platforms", "Elevations Stiffeners", "Elevations Struc Flanges") Then _
                Exit Sub

            'Move Entity
            If MoveFrom Is Nothing Then Exit Sub
            ' Moves the entity relative to the start point recorded on mouse down.
            EntityChanges.MoveTo(EntityIndex, Pos2, MoveFrom, New Point3D)

            VPDesign.Entities.Regen()
            VPDesign.Invalidate()

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub Viewport_ChangeText(Sender As Object, e As EventArgs)
        ' Works on the entity picked at the last mouse down.
        EntityChanges.Change_Text(EntityIndex)
    End Sub

    Private Sub Viewport_Delete(Sender As Object, e As EventArgs)
        EntityChanges.Delete(EntityIndex)
    End Sub

    ''' <summary>
    ''' The menu is cleared first, so right-clicking empty space shows no menu. "Hide" is always
    ''' offered, and "Change Text" only for Text and LinearDim, matched by type name with the
    ''' namespace removed.
    ''' </summary>
    Private Sub AddContextMenu()
        VPDesign.ContextMenu = Nothing
        If EntityIndex = -1 Then Exit Sub
        Contextmenu1.Items.Clear()
        Contextmenu1.Items.Add(menuItemDel)
        Dim ent As Entity = VPDesign.Entities(EntityIndex)
        Dim Text = ent.GetType.ToString.Replace("devDept.Eyeshot.Entities.", "")
        If Text.In("Text", "LinearDim") Then
            Contextmenu1.Items.Add(menuItemChg)
        End If
        VPDesign.ContextMenu = Contextmenu1
    End Sub

#End Region

End Class
