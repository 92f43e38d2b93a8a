' Wires a WPF toolbar's buttons to a 3D viewer user control, so that each click forwards one
' command to it. The constructor builds the XAML-defined controls and then attaches tooltip text
' to each toolbar and button. The Click handlers pass work to the UCEyeshot3D instance held in
' Eyeshot3d, or to shared Eyeshot_Methods helpers given its VPDesign viewport: clipboard copy,
' image and model export, printing, camera view, display style, projection and rebuild. The host
' must assign Eyeshot3d before the user can click, because every Click handler dereferences it. On
' Loaded, the control passes itself to WPF2.UpdateStyle.
Imports System.Windows
Imports System.Windows.Controls

Class UCEyeshotToolBar
    ''' <summary>
    ''' Nothing assigns this inside the class, so it stays Nothing until the owner sets it. Each
    ''' handler reads it again on every click, so the viewer can be reassigned at run time without
    ''' rewiring events.
    ''' </summary>
    Public Property Eyeshot3d As UCEyeshot3D
    ''' <summary>
    ''' The tooltips must be set after InitializeComponent, because the named control fields are
    ''' still Nothing until that call builds the XAML tree. Setting one earlier would throw a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ToolBarGraphics.ToolTip = "Graphics options to assist user in utilizing the 3D image."
        GraphicsCopyButton.ToolTip = "Copy the 3D model to the clipboard, so that it may be pasted to another application such as Microsoft Word or any application that allows images to be pasted."
        GraphicsSaveDrawingButton.ToolTip = "Save an image of the graphics to a file using one of the supported image formats (bmp, png, wmf or emf)."
        GraphicsSave3DButton.ToolTip = "Save a 3D model to a file using one of the supported 3D model formats (obj, stl, html, step or iges)"
        ToolBarPrint.ToolTip = "Toolbar to either print the 3D Graphics or Window to a printer."
        PrintGraphicButton.ToolTip = "Print the current graphic to a printer."
        PrintWindowButton.ToolTip = "Print the entire window (Menu, Toolbar, Graphics, etc..) to a printer."
        ToolBarViews.ToolTip = "Toolbox allows you to quickly select different views of the model that allow better viewing of certain details. "
        EyeShotViewHome.ToolTip = "Default 'Home' view which shows a similar view to the Isometric, except that it has a bit better perspective of the model."
        EyeShotViewISO.ToolTip = "Isometric 3D view that gives a good overall view of the model."
        EyeShotViewBottom.ToolTip = "View looking up from the bottom of the part (Looking in the +Y Direction)"
        EyeShotViewTop.ToolTip = "View looking down from the top of the part (Looking in the -Y Direction)"
        EyeShotViewRight.ToolTip = "View looking up from the right side of the part (Looking in the -X Direction)"
        EyeShotViewLeft.ToolTip = "View looking up from the left side of the part (Looking in the +X Direction)"
        EyeShotViewBack.ToolTip = "View looking up from the back side of the part (Looking in the +Z Direction)"
        EyeShotViewFront.ToolTip = "View looking up from the front side of the part (Looking in the -Z Direction).  This is the view the gives the best view of the dimensions and elevations."
        ToolBarViewType.ToolTip = "The view type is the style that is used to render the 3D image."
        EyeShotViewTypeWire.ToolTip = "A Wire Frame model where you can see through the parts."
        EyeShotViewTypeHidden.ToolTip = "A Hidden Line Black and White rendering where you can't see through the part."
        EyeShotViewTypeFlat.ToolTip = "A Flat View which is 3D but has more of a flat texture."
        EyeShotViewTypeShaded.ToolTip = "A Shaded view that has a wire frame defining the surface with shaded surfaces."
        EyeShotViewTypeRendered.ToolTip = "A Rendered view that gives the most realistic 3D rendering of the object without wire frame lines being visible."
        ToolBarViewProjection.ToolTip = "The projection of the model defines the perspective used for the model."
        EyeShotViewProjectionOrthographic.ToolTip = "The model is shown with Orthoginal lines so that the 3D image is not distorted in any way.  For example, looking at a cylinder from the end would show a perfect circle."
        EyeShotViewProjectionPerspective.ToolTip = "The model is modified to show perspective so that the objects that are closest appear larger.  For example, looking at a cylinder from the end would show somewhat of a telescoping cylinder."
        EyeShotViewRebuild.ToolTip = "Re-build entire 3D model and refresh graphics window."
    End Sub


    Private Sub GraphicsCopyButton_Click(sender As Object, e As RoutedEventArgs) Handles GraphicsCopyButton.Click
        Try
            ' Any exception from the raster copy is caught and shown through WPFError.ShowMessage,
            ' so a failed copy does not propagate out of the Click event.
            Eyeshot3d.VPDesign.CopyToClipboardRaster()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub GraphicsSaveDrawingButton_Click(sender As Object, e As RoutedEventArgs) Handles GraphicsSaveDrawingButton.Click
        ' The helper receives the VPDesign viewport, not the user control, so export works on the
        ' viewport object directly. Unlike the copy handler, this handler has no Try block, so any
        ' exception propagates.
        Eyeshot_Methods.SaveEyeshotToImage(Eyeshot3d.VPDesign)
    End Sub

    Private Sub GraphicsSave3DButton_Click(sender As Object, e As RoutedEventArgs) Handles GraphicsSave3DButton.Click
        Eyeshot_Methods.Export3DModel(Eyeshot3d.VPDesign)
    End Sub

    Private Sub PrintGraphicButton_Click(sender As Object, e As RoutedEventArgs) Handles PrintGraphicButton.Click
        ' Printing is delegated to methods on UCEyeshot3D itself, not to the viewport. The
        ' window-print handler below follows the same pattern.
        Eyeshot3d.PrintGraphic()
    End Sub

    Private Sub PrintWindowButton_Click(sender As Object, e As RoutedEventArgs) Handles PrintWindowButton.Click
        Eyeshot3d.PrintWindow()
    End Sub

    Private Sub EyeShotViewHome_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewHome.Click
        ' The view is chosen by casting a raw integer to devDept.Eyeshot.viewType rather than by
        ' naming a member. Which view results therefore depends on the enum's underlying values.
        ' The same applies to each view handler down to the front view.
        Eyeshot3d.ViewTypeUpdate(CType(8, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewISO_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewISO.Click
        Eyeshot3d.ViewTypeUpdate(CType(6, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewBottom_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewBottom.Click
        Eyeshot3d.ViewTypeUpdate(CType(5, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewTop_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTop.Click
        Eyeshot3d.ViewTypeUpdate(CType(4, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewRight_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewRight.Click
        Eyeshot3d.ViewTypeUpdate(CType(1, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewLeft_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewLeft.Click
        Eyeshot3d.ViewTypeUpdate(CType(3, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewBack_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewBack.Click
        Eyeshot3d.ViewTypeUpdate(CType(2, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewFront_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewFront.Click
        ' Each view handler differs only in the integer passed, so adding a view means a new
        ' button in XAML, a tooltip in the constructor and a handler here.
        Eyeshot3d.ViewTypeUpdate(CType(0, devDept.Eyeshot.viewType))
    End Sub

    Private Sub EyeShotViewTypeHidden_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTypeHidden.Click
        ' Display styles are passed as named displayType members, so these five handlers are
        ' unaffected by the enum's numeric values.
        Eyeshot3d.DisplayTypeUpdate(devDept.Eyeshot.displayType.HiddenLines)
    End Sub

    Private Sub EyeShotViewTypeWire_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTypeWire.Click
        Eyeshot3d.DisplayTypeUpdate(devDept.Eyeshot.displayType.Wireframe)
    End Sub

    Private Sub EyeShotViewTypeFlat_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTypeFlat.Click
        Eyeshot3d.DisplayTypeUpdate(devDept.Eyeshot.displayType.Flat)
    End Sub

    Private Sub EyeShotViewTypeShaded_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTypeShaded.Click
        Eyeshot3d.DisplayTypeUpdate(devDept.Eyeshot.displayType.Shaded)
    End Sub

    Private Sub EyeShotViewTypeRendered_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewTypeRendered.Click
        Eyeshot3d.DisplayTypeUpdate(devDept.Eyeshot.displayType.Rendered)
    End Sub

    Private Sub EyeShotViewProjectionPerspective_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewProjectionPerspective.Click
        ' Projection uses the same raw-integer cast as the view buttons. The two projection
        ' handlers pass 1 and 0 to ProjectionTypeUpdate.
        Eyeshot3d.ProjectionTypeUpdate(CType(1, devDept.Eyeshot.projectionType))
    End Sub

    Private Sub EyeShotViewProjectionOrthographic_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewProjectionOrthographic.Click
        Eyeshot3d.ProjectionTypeUpdate(CType(0, devDept.Eyeshot.projectionType))
    End Sub

    Private Sub EyeShotViewRebuild_Click(sender As Object, e As RoutedEventArgs) Handles EyeShotViewRebuild.Click
        ' The refresh runs before the layer-collection delegate is invoked. UpdateLayerCollection
        ' must be assigned on the viewer, or Invoke throws a NullReferenceException after the
        ' refresh has already run.
        Eyeshot3d.Graphics_Refresh()
        Eyeshot3d.UpdateLayerCollection.Invoke()
    End Sub

    Private Sub UCEyeshotToolBar_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Handles Me.Loaded, which WPF raises whenever the control enters a loaded visual tree.
        ' The style update therefore runs again if the toolbar is removed and re-added.
        WPF2.UpdateStyle(Me)
    End Sub

End Class
