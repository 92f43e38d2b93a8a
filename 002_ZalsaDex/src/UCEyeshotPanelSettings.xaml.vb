' Code-behind for a settings panel that passes the user's choices on to a UCEyeshot3D control. The
' constructor hides the elevation, thickness and material label and slider pairs and sets
' tooltips. On Loaded, the 3D control is asked to build the font size, arrow size and dimension
' sliders. Each slider's ValueChanged handler copies its value into a matching property of
' Eyeshot3d. The reset button restores the view, layers and sliders, refreshes the layer panel and
' redraws. The host must assign Eyeshot3d and EyeshotPanelLayers before Loaded and before any
' button click, because only the slider handlers check for Nothing.
Imports System.Runtime.Versioning
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class UCEyeshotPanelSettings

#Region "Public Properties"
    ''' <summary>
    ''' All handlers in this panel act on this control. Only the slider handlers guard against
    ''' Nothing, because ValueChanged may fire before the host assigns it.
    ''' </summary>
    Public Property Eyeshot3d As UCEyeshot3D
    ''' <summary>
    ''' Used only by the reset handler, to refresh the layer panel's bindings after the layer state
    ''' has been reset. It is not checked for Nothing.
    ''' </summary>
    Public Property EyeshotPanelLayers As UCEyeshotPanelLayers
    ''' <summary>
    ''' Set by WPFUserInputEyeshot.xaml; the panel has no floating button, so the value is only kept.
    ''' </summary>
    Public Property ButtonFloating_Visibility As Visibility

#End Region 'Public Properties

#Region "Constructors"
    Public Sub New()
        InitializeComponent()
        ' Each label is collapsed together with its slider, so the user cannot move these three
        ' sliders. Their handlers below stay wired to them. The dimension, font size and arrow
        ' pairs stay visible, and these are the three sliders handed to BuildSliders.
        Elevations.Visibility = Visibility.Collapsed
        EyeShotElevations.Visibility = Visibility.Collapsed
        Thickness.Visibility = Visibility.Collapsed
        EyeShotThickness.Visibility = Visibility.Collapsed
        Material.Visibility = Visibility.Collapsed
        EyeShotMaterial.Visibility = Visibility.Collapsed
        ' Each label and its slider get the same text, so hovering over either one shows the same
        ' help.
        LayersChangeColor.ToolTip = "Change the color(s) being used for the background of the 3D graphic.  The user may select a single color or a gradient of 2 to 3 colors."
        LayersResetDefaults.ToolTip = "The 3D graphics can be manually altered by changing text, colors or placement of text.  The reset removes all changes that have been made by the user and reverts all settings back to the original default settings."
        Elevations.ToolTip = "The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user."
        EyeShotElevations.ToolTip = "The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user."
        Thickness.ToolTip = "The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user."
        EyeShotThickness.ToolTip = "The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user."
        Material.ToolTip = "The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user."
        EyeShotMaterial.ToolTip = "The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user."
        Dimensions.ToolTip = "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user."
        EyeShotDimensions.ToolTip = "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user."
        tbFontSize.ToolTip = "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left)."
        EyeShotFontSize.ToolTip = "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left)."
        Arrows.ToolTip = "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left)."
        EyeShotArrowSize.ToolTip = "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left)."
    End Sub 'New

#End Region 'Constructors

#Region "Private Methods"
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' This runs at Loaded rather than in the constructor because Eyeshot3d is assigned only
        ' after construction. WPF can raise Loaded again when the control re-enters the visual
        ' tree, so BuildSliders may run more than once.
        Eyeshot3d.BuildSliders(EyeShotFontSize, EyeShotArrowSize, EyeShotDimensions)
    End Sub

    ''' <summary>
    ''' The order matters. The viewport style, display, view and projection are reset first, then
    ''' layer colors and visibility, entity changes, action mode and slider defaults. The layer
    ''' panel's bindings are refreshed only after the layers have been reset, and Graphics_Refresh
    ''' comes last so that one redraw shows everything. No Try block is used, so exceptions reach
    ''' the caller.
    ''' </summary>
    Private Sub LayersResetDefaults_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles LayersResetDefaults.Click 'Reset default button is clcked Delete all changes and reset the drawing
        Eyeshot3d.VPDesign.ActiveViewport.Background.StyleMode = backgroundStyleType.Solid
        Eyeshot3d.DisplayTypeUpdate(displayType.Flat)
        Eyeshot3d.ViewTypeUpdate(viewType.Trimetric)
        Eyeshot3d.ProjectionTypeUpdate(projectionType.Perspective)
        Eyeshot3d.LayersResetColors()
        Eyeshot3d.LayersResetVisible()
        ' Empties the EntityChanges collection, so no earlier per-entity edits remain recorded
        ' after the reset.
        Eyeshot3d.EntityChanges.Clear()
        ' Clears any interactive mode such as rotate or zoom, so the view is not left in a tool
        ' mode after the reset.
        Eyeshot3d.VPDesign.ActionMode = actionType.None
        ' If this moves the visible sliders, their ValueChanged handlers below copy each new value
        ' back into Eyeshot3d.
        Eyeshot3d.SetSliderDefaults()
        EyeshotPanelLayers.UpdateBindings()
        Eyeshot3d.Graphics_Refresh()
    End Sub 'LayersResetDefaults_Click

    Private Sub LayersChangeColor_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles LayersChangeColor.Click
        Try
            ' The background is applied only when Edit returns True. Otherwise the viewport keeps
            ' its current colors. An exception from either call is shown through WPFError instead
            ' of propagating.
            If WPFBackground.Edit Then
                SetBackgroundColors(Eyeshot3d.VPDesign)
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub 'LayersChangeColor_Click

    ''' <summary>
    ''' Every slider handler follows the same pattern. It copies the slider's current Value, which
    ''' equals e.NewValue at this point, straight into one Eyeshot3d property, and does nothing
    ''' while Eyeshot3d is Nothing. This slider is collapsed, so it changes only if code sets its
    ''' value.
    ''' </summary>
    Private Sub EyeShotElevations_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotElevations.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocElev = EyeShotElevations.Value
    End Sub

    Private Sub EyeShotThickness_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotThickness.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocThk = EyeShotThickness.Value
    End Sub

    ''' <summary>
    ''' Maps to LocMatl. Like the elevation and thickness sliders, this one is hidden, so the user
    ''' cannot drag it.
    ''' </summary>
    Private Sub EyeShotMaterial_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotMaterial.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocMatl = EyeShotMaterial.Value
    End Sub

    Private Sub EyeShotDimensions_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotDimensions.ValueChanged
        ' This slider's value goes to DimLinePosition, whose name differs from the slider's. For
        ' example, a value of 2.5 here sets DimLinePosition to 2.5.
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.DimLinePosition = EyeShotDimensions.Value
    End Sub

    Private Sub EyeShotFontSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotFontSize.ValueChanged
        ' The font size slider writes to TextSize rather than to a property named after fonts.
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.TextSize = EyeShotFontSize.Value
    End Sub

    Private Sub EyeShotArrowSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotArrowSize.ValueChanged
        ' The arrow size slider writes its value unchanged to ArrowSize, with no scaling or
        ' clamping in this handler.
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.ArrowSize = EyeShotArrowSize.Value
    End Sub

#End Region 'Private Methods

End Class 'UCEyeshotPanelSettings
