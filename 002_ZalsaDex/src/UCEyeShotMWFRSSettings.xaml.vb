' Code-behind for a settings panel that adjusts the Eyeshot design viewport: background colors,
' text and arrow sizes, a reset to default view settings, and print requests raised as events.
' Eyeshot3D and EyeshotPanelLayers must be assigned before the viewport handlers run, since they
' use them without a check. Slider values and ranges are set on load from the model's size, and
' later slider moves push the values back into Eyeshot3D.
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Graphics

Public Class UCEyeShotMWFRSSettings

    Public Property Eyeshot3D As UCEyeshot3D
    Public Property EyeshotPanelLayers As UCEyeshotPanelLayers
    Private Sub LayersChangeColor_Click(sender As Object, e As RoutedEventArgs) Handles LayersChangeColor.Click
        Try
            ' Colors are applied only when the background editor reports an edit, and Invalidate
            ' then forces a redraw.
            If WPFBackground.Edit Then
                SetBackgroundColors(Eyeshot3D.VPDesign)
                Eyeshot3D.VPDesign.Invalidate()
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub LayersResetDefaults_Click(sender As Object, e As RoutedEventArgs) Handles LayersResetDefaults.Click

        ' Each slider is set to the middle of its range, so Minimum 0 and Maximum 6 give 3. This
        ' also fires the shared ValueChanged handler. UpdateBindings runs last so the layers panel
        ' shows the reset colors and visibility.
        Eyeshot3D.VPDesign.ActiveViewport.Background.StyleMode = CType(3, backgroundStyleType)
        Eyeshot3D.DisplayTypeUpdate(CType(3, displayType))
        Eyeshot3D.ViewTypeUpdate(CType(8, viewType))
        Eyeshot3D.ProjectionTypeUpdate(CType(0, projectionType))
        EyeShotVectorSize.Value = (EyeShotVectorSize.Maximum + EyeShotVectorSize.Minimum) / 2
        EyeShotFontSize.Value = (EyeShotFontSize.Maximum + EyeShotFontSize.Minimum) / 2
        Eyeshot3d.MWFRSLayersResetColors()
        Eyeshot3d.LayersResetVisible()
        Eyeshot3D.VPDesign.ActionMode = actionType.None
        Eyeshot3D.VPDesign.Clear()
        Eyeshot3D.Graphics_Refresh()
        EyeshotPanelLayers.UpdateBindings()
    End Sub

    ''' <summary>
    ''' Both sliders share this handler, so moving either one writes both TextSize and ArrowSize.
    ''' Hidden layers are listed before the refresh, and their Visible flags are written back after
    ''' it.
    ''' </summary>
    Private Sub EyeShotFontSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotFontSize.ValueChanged, EyeShotVectorSize.ValueChanged
        Dim InvisibleLayers = Eyeshot3D.VPDesign.Layers.Where(Function(x) x.Visible = False).ToList
        Eyeshot3D.TextSize = EyeShotFontSize.Value
        Eyeshot3D.ArrowSize = EyeShotVectorSize.Value
        Eyeshot3D.GraphicsRefreshInstant()
        For Each layer In InvisibleLayers
            Eyeshot3D.VPDesign.Layers(layer.Name).Visible = layer.Visible
        Next
    End Sub

    Public Event ExecutePrintCurrentMethod As EventHandler
    Private Sub ButtonPrintCurrent_Click(sender As Object, e As RoutedEventArgs) Handles ButtonPrintCurrent.Click
        RaiseEvent ExecutePrintCurrentMethod(Me, EventArgs.Empty)
    End Sub
    Public Event ExecutePrintAllMethod As EventHandler
    Private Sub ButtonPrintAll_Click(sender As Object, e As RoutedEventArgs) Handles ButtonPrintAll.Click
        RaiseEvent ExecutePrintAllMethod(Me, EventArgs.Empty)
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCancel.Click
        Window.GetWindow(Me).Close()
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Model updates stay off while the sliders are set and are turned back on for one refresh
        ' at the end. Starting values come from interpolating the largest box dimension divided by
        ' the layer count. Each Maximum is three times the current size, so a TextSize of 2 allows
        ' up to 6.
        Eyeshot3D.ShowModelUpdates = False
        Dim Size As devDept.Geometry.Size3D = Eyeshot3D.VPDesign.Entities.BoxSize
        Dim MaxSize As Double = {Size.X, Size.Y, Size.Z}.Max()
        Dim NumLayers As Integer = Eyeshot3D.VPDesign.Layers.Count
        EyeShotFontSize.Value = Interpolate_LinLin(0.7, MaxSize / NumLayers, 20, 0.5, 4, False)
        EyeShotFontSize.Minimum = 0
        EyeShotFontSize.Maximum = Eyeshot3d.TextSize * 3

        EyeShotVectorSize.Value = Interpolate_LinLin(0.7, MaxSize / NumLayers, 20, 0.6, 1.5, False)
        EyeShotVectorSize.Minimum = 0
        EyeShotVectorSize.Maximum = Eyeshot3d.VectorSize * 3

        Eyeshot3D.ShowModelUpdates = True
        Eyeshot3D.GraphicsRefreshInstant()

    End Sub
End Class
