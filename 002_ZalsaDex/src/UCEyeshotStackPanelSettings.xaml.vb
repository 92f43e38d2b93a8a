' Provides a WPF settings panel that adjusts how a 3D stack model shown by a UCEyeshot3D control
' is laid out and drawn. The constructor sets tooltips, and the Loaded handler hands the font,
' arrow and dimension sliders to Eyeshot3d.BuildSliders. Each slider change is copied into a
' matching Eyeshot3d property, and four of them also raise an event for outside listeners.
' Eyeshot3d, and for the reset button EyeshotPanelLayers, must be assigned before the control
' loads or its buttons are clicked, because those handlers use them without checking for Nothing.
' UpdateSliders rescales the four position sliders from the size of the current model.
Imports System.ComponentModel
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
''' <summary>
''' The user control for setting up the Layer functions.
''' </summary>
Public Class UCEyeshotStackPanelSettings
    ''' <summary>
    ''' The 3D control this panel edits; the slider handlers skip their update while it is Nothing,
    ''' but the Loaded, reset, color and UpdateSliders code requires it to be set.
    ''' </summary>
    Public Property Eyeshot3d As UCEyeshot3D
    ''' <summary>
    ''' Used only by the reset button, to refresh its bindings after the 3D control has been
    ''' returned to its defaults.
    ''' </summary>
    Public Property EyeshotPanelLayers As UCEyeshotPanelLayers

    ''' <summary>
    ''' Each setting appears as a pair of controls, such as Elevations and EyeShotElevations, and
    ''' both members of a pair get the same tooltip text.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With LayersChangeColor
            .ToolTip = "Change the color(s) being used for the background of the 3D graphic.  The user may select a single color or a gradient of 2 to 3 colors."
        End With
        With LayersResetDefaults
            .ToolTip = "The 3D graphics can be manually altered by changing text, colors or placement of text.  The reset removes all changes that have been made by the user and reverts all settings back to the original default settings."
        End With

        With Elevations
            .ToolTip = "The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user."
        End With
        With EyeShotElevations
            .ToolTip = "The application attempts to place the elevations at a good location, but sometimes the placement is less than ideal.  This slider allows the Elevations to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all elevations at once to a location deemed desireable by the user."
        End With

        With Thickness
            .ToolTip = "The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user."
        End With
        With EyeShotThickness
            .ToolTip = "The application attempts to place the Thickness at a good location, but sometimes the placement is less than ideal.  This slider allows the Thickness to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Thicknesses at once to a location deemed desireable by the user."
        End With

        With Material
            .ToolTip = "The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user."
        End With
        With EyeShotMaterial
            .ToolTip = "The application attempts to place the Material labels at a good location, but sometimes the placement is less than ideal.  This slider allows the labels to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all labels at once to a location deemed desireable by the user."
        End With

        With Dimensions
            .ToolTip = "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user."
        End With
        With EyeShotDimensions
            .ToolTip = "The application attempts to place the Dimensions at a good location, but sometimes the placement is less than ideal.  This slider allows the Dimensions to be placed further from the stack (Slide to right) or closer to the stack (Slide to left).  It is a quick way to move all Dimensions at once to a location deemed desireable by the user."
        End With

        With tbFontSize
            .ToolTip = "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left)."
        End With
        With EyeShotFontSize
            .ToolTip = "The application attempts to use a Font size that is visible for the scale of stack being modeled; however, sometimes the Font size is not ideal.  This slider allows the user to make all fonts larger (Slide to right) or smaller (Slide to left)."
        End With

        With Arrows
            .ToolTip = "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left)."
        End With
        With EyeShotArrowSize
            .ToolTip = "The application attempts to use a Arrow size that is visible for the scale of stack being modeled; however, sometimes the Arrow size is not ideal.  This slider allows the user to make all Arrows larger (Slide to right) or smaller (Slide to left)."
        End With

    End Sub

    ''' <summary>
    ''' Only the font, arrow and dimension sliders are passed to BuildSliders; the elevation,
    ''' thickness and material sliders get their ranges from UpdateSliders instead.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        Eyeshot3d.BuildSliders(EyeShotFontSize, EyeShotArrowSize, EyeShotDimensions)
    End Sub
    ''' <summary>
    ''' Restores the view in a fixed order: background, display, view and projection first, then
    ''' layer colors and visibility, then user edits, slider defaults and panel bindings, with one
    ''' redraw at the end.
    ''' </summary>
    Private Sub LayersResetDefaults_Click(sender As Object, e As Windows.RoutedEventArgs) Handles LayersResetDefaults.Click
        Eyeshot3d.VPDesign.ActiveViewport.Background.StyleMode = devDept.Graphics.backgroundStyleType.Solid
        Eyeshot3d.DisplayTypeUpdate(displayType.Flat)
        Eyeshot3d.ViewTypeUpdate(viewType.Trimetric)
        Eyeshot3d.ProjectionTypeUpdate(projectionType.Perspective)

        Eyeshot3d.LayersResetColors()
        Eyeshot3d.LayersResetVisible()
        Eyeshot3d.EntityChanges.Clear() 'clear all manual changes

        ' Setting the action mode to None leaves any interactive viewport mode that was active, so
        ' the reset view is not left in a pending mouse action.
        Eyeshot3d.VPDesign.ActionMode = actionType.None

        Eyeshot3d.SetSliderDefaults()
        ' Runs after SetSliderDefaults so the layer panel picks up the values that were just
        ' restored.
        EyeshotPanelLayers.UpdateBindings()

        ' Redraws once, after every setting above has been changed.
        Eyeshot3d.Graphics_Refresh()
    End Sub
    ''' <summary>
    ''' The new background is applied only when Edit returns True; any exception is shown through
    ''' WPFError instead of leaving the click handler.
    ''' </summary>
    Private Sub LayersChangeColor_Click(sender As Object, e As Windows.RoutedEventArgs) Handles LayersChangeColor.Click
        Try
            If WPFBackground.Edit() Then
                Eyeshot_Methods.SetBackgroundColors(Eyeshot3d.VPDesign)
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Carries no value; listeners read the new position from the slider or from Eyeshot3d.
    ''' </summary>
    Public Event ElevValueChangedMethod As EventHandler
    Private Sub EyeShotElevations_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotElevations.ValueChanged
        ' The guard lets value changes made before Eyeshot3d is assigned pass without error; the
        ' event below is still raised in that case.
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocElev = EyeShotElevations.Value
        RaiseEvent ElevValueChangedMethod(Me, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Raised after every thickness slider change, following the same pattern as the elevation
    ''' event.
    ''' </summary>
    Public Event ThkValueChangedMethod As EventHandler
    Private Sub EyeShotThickness_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotThickness.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocThk = EyeShotThickness.Value
        RaiseEvent ThkValueChangedMethod(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raised after every material slider change, whether or not Eyeshot3d is set.
    ''' </summary>
    Public Event MatValueChangedMethod As EventHandler
    Private Sub EyeShotMaterial_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotMaterial.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocMatl = EyeShotMaterial.Value
        RaiseEvent MatValueChangedMethod(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Raised after every dimension slider change; the Dia prefix pairs with the LocDia property
    ''' set below.
    ''' </summary>
    Public Event DiaValueChangedMethod As EventHandler
    Private Sub EyeShotDimensions_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotDimensions.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.LocDia = EyeShotDimensions.Value
        RaiseEvent DiaValueChangedMethod(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Font size and arrow size raise no event of their own; they only update Eyeshot3d.
    ''' </summary>
    Private Sub EyeShotFontSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotFontSize.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.TextSize = EyeShotFontSize.Value
    End Sub

    ''' <summary>
    ''' Copies the slider value straight into ArrowSize and does nothing while Eyeshot3d is unset.
    ''' </summary>
    Private Sub EyeShotArrowSize_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double)) Handles EyeShotArrowSize.ValueChanged
        If Eyeshot3d IsNot Nothing Then Eyeshot3d.ArrowSize = EyeShotArrowSize.Value
    End Sub
    ''' <summary>
    ''' Scales the four position sliders from the model's largest X dimension. For example, with
    ''' maxSize 40 the minimum is 20, the maximum 200, elevations and thickness start at 30, and
    ''' material and dimensions start at 40. Assigning Value raises each slider's ValueChanged
    ''' handler, which copies the new position into Eyeshot3d and raises its event.
    ''' </summary>
    Public Sub UpdateSliders()

        Dim maxSize As Double
        ' Measures along "X" for the listed layer names; the named layers are passed in, and
        ' EyeshotModelMaxDim decides how they affect the result.
        maxSize = Eyeshot_Methods.EyeshotModelMaxDim(Eyeshot3d.VPDesign, "X", New List(Of String)({"Dimensions", "Roof Dimensions", "Wall Dimensions", "Thickness", "Material", "Elevations Stack", "Elevations Field Welds", "Elevations Stiffeners", "Elevations Struc Flanges", "Elevations Platforms", "Guy Wire", "Elevation Floor",
                              "Supports", "FEA"}))
        With EyeShotElevations
            ' With maxSize 0, the minimum, maximum and value of every slider all become 0.
            .Minimum = maxSize / 2
            ' Maximum is computed from the Minimum assigned on the line above, so the range always
            ' spans ten times its lower end.
            .Maximum = .Minimum * 10
            .Value = .Minimum * 1.5
        End With
        With EyeShotThickness
            .Minimum = maxSize / 2
            .Maximum = .Minimum * 10
            .Value = .Minimum * 1.5
        End With

        With EyeShotMaterial
            .Minimum = maxSize / 2
            .Maximum = .Minimum * 10
            ' Material and dimension labels start at twice the minimum, further out than the 1.5
            ' times used for elevations and thickness.
            .Value = .Minimum * 2
        End With
        With EyeShotDimensions
            .Minimum = maxSize / 2
            .Maximum = .Minimum * 10
            .Value = .Minimum * 2
        End With

    End Sub

End Class
