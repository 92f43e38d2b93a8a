' Sets the 3D viewer's layer colours, keyed by the layer names in LayerType. It also holds
' application-wide form instances and two validation events. Other code raises those events when
' lug or lift input changes. EyeShotColorDefault resets the background colours before it assigns
' the layer colours.
Imports ZalsaDex
Imports ZalsaDex.ClsFrontPage
Imports System.Windows.Media
Friend Module DefaultColors

    Public Sub EyeShotColorDefault()

        ' Runs before the layer assignments, so the per-layer colours set below are the ones left
        ' in place.
        Eyeshot3D.DefaultBackgroundColors()
        Eyeshot3D.LayerColors(LayerType.Lug) = Colors.Blue
        Eyeshot3D.LayerColors(LayerType.Cheek) = Colors.Magenta
        Eyeshot3D.LayerColors(LayerType.Dims) = Colors.Green
        ' Welds, Shackle and Stiffeners are given Transparent rather than a visible colour.
        Eyeshot3D.LayerColors(LayerType.Welds) = Colors.Transparent
        Eyeshot3D.LayerColors(LayerType.Shackle) = Colors.Transparent
        Eyeshot3D.LayerColors(LayerType.Attach) = Colors.Cyan
        Eyeshot3D.LayerColors(LayerType.Cable) = Colors.Magenta
        Eyeshot3D.LayerColors(LayerType.Analysis) = Colors.Pink
        Eyeshot3D.LayerColors(LayerType.Labels) = Colors.Black
        Eyeshot3D.LayerColors(LayerType.Spreader) = Colors.Red
        Eyeshot3D.LayerColors(LayerType.Repad) = Colors.Maroon
        Eyeshot3D.LayerColors(LayerType.Pipe) = Colors.DarkSlateGray

        Eyeshot3D.LayerColors(LayerType.Stiffeners) = Colors.Transparent

    End Sub

    ''' <summary>
    ''' These names are both the LayerColors keys and the layer names passed to
    ''' Eyeshot_Methods.BuildLayers, so renaming one changes both uses.
    ''' </summary>
    Public Structure LayerType

        Const Lug As String = "Lug"
        Const Cheek As String = "Cheek Plates"
        Const Dims As String = "Dimensions"
        Const Welds As String = "Welds"
        Const Shackle As String = "Shackle"
        Const Attach As String = "Attachment"
        Const Cable As String = "Cable"

        Const Analysis As String = "Analysis Members"
        Const Labels As String = "Labels"
        Const Spreader As String = "Spreader"
        Const Repad As String = "Repad"
        Const Pipe As String = "Pipe"

        Const Stiffeners As String = "Stiffeners"


    End Structure

End Module

' This is stuff that would typically be inside of  FileMgmt classes in each application.   Globally synchronized to remake things.
Public Module FileMgmt


    ''' <summary>
    ''' This form has no initializer and stays Nothing until assigned, unlike LugForm and LiftForm,
    ''' which are created when the module initializes.
    ''' </summary>
    Public Property SelectAnalysisTypeForm As WPFSelectAnalysis
    Public Property LugForm As New WPFLug
    Public Property LiftForm As New WPFLift
    Public Property ApplicationExiting As Boolean = False   'used by the close program to disable repaint events.

    Public Property LugPanelAnalysis As UCEyeshotLugPanelAnalysis

    Public Event LugValidateChanged As EventHandler
    Public Event LiftValidateChanged As EventHandler

    ''' <summary>
    ''' The sender is Nothing and the EventArgs are empty, so handlers learn only that lug
    ''' validation should be redone.
    ''' </summary>
    Public Sub RaiseLugValidation()
        RaiseEvent LugValidateChanged(Nothing, New EventArgs())
    End Sub

    Public Sub RaiseLiftValidation()
        RaiseEvent LiftValidateChanged(Nothing, New EventArgs())
    End Sub

     Structure SettingsCategoryLug

        ''' <summary>
        ''' Category name for the application's general settings.
        ''' </summary>
        Const General As String = "QualaTiaGeneral"

    End Structure

End Module
