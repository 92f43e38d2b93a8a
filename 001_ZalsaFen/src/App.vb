' Holds app-wide state for ZalsaFen: two Friend properties that any code in the assembly can read
' and set, a routine that fills the Eyeshot3D layer color tables, and constant layer and settings
' names. EyeShotColorDefault first calls the two default routines and then writes its own colors
' into LayerColors and MWFRSLayerColors. Because its writes come last, its colors replace any the
' defaults gave the same keys. Most LayerTypes constants match LayerColors keys, but the zone keys
' such as "1'" or "3BCD" appear only as literals in the color routine.
Imports ZalsaDex

Module App


    ''' <summary>
    ''' Supress Panel property change events during certain bulk operations  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property IsParapetValidation As Boolean = False

    ''' <summary>
    ''' Determines the width of the parapet along the parapet side of the object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property ParapetCount As Integer = 0


    ''' <summary>
    ''' Assigns colors to specific layers in ZalsaFen.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EyeShotColorDefault()

        ' The two default calls must come first, since each later assignment overwrites whatever
        ' they stored under the same key.
        Eyeshot3D.DefaultBackgroundColors()
        Eyeshot3D.DefaultMWFRSLayerColors()

        ' Keys are the plain layer names, the same strings LayerTypes holds for Wall, Roof,
        ' Overhang and Soffit.
        Eyeshot3D.LayerColors("Wall") = Windows.Media.Colors.Goldenrod
        Eyeshot3D.LayerColors("Roof") = Windows.Media.Colors.Blue
        Eyeshot3D.LayerColors("Overhang") = Windows.Media.Colors.LightBlue
        Eyeshot3D.LayerColors("Soffit") = Windows.Media.Colors.Pink

        Eyeshot3D.LayerColors("Dimensions") = Windows.Media.Colors.DarkGreen
        Eyeshot3D.LayerColors("Roof Dimensions") = Windows.Media.Colors.Black
        Eyeshot3D.LayerColors("Wall Dimensions") = Windows.Media.Colors.Magenta

        Eyeshot3D.LayerColors("Parapet") = Windows.Media.Colors.Maroon
        Eyeshot3D.LayerColors("Fascia") = Windows.Media.Colors.Maroon
        Eyeshot3D.LayerColors("Other") = Windows.Media.Colors.Bisque
        Eyeshot3D.LayerColors("Solar") = Windows.Media.Colors.Silver
        Eyeshot3D.LayerColors("Floor") = Windows.Media.Colors.Purple

        Eyeshot3D.LayerColors("Stilts") = Windows.Media.Colors.Red
        Eyeshot3D.LayerColors("Substructure") = Windows.Media.Colors.White

        ' This one goes into MWFRSLayerColors, not LayerColors, under the same string as
        ' LayerTypes.WindArrow.
        Eyeshot3D.MWFRSLayerColors("Wind Arrow") = Windows.Media.Colors.Goldenrod

        ' Each zone label is its own key, so "1", "1'" and "1L" each need an entry even when two
        ' of them share a color, as "1L" and "B" do.
        Eyeshot3D.LayerColors("1'") = Windows.Media.Colors.LightGreen
        Eyeshot3D.LayerColors("1") = Windows.Media.Colors.Green
        Eyeshot3D.LayerColors("1L") = Windows.Media.Colors.GreenYellow
        Eyeshot3D.LayerColors("B") = Windows.Media.Colors.GreenYellow

        Eyeshot3D.LayerColors("2") = Windows.Media.Colors.Yellow
        Eyeshot3D.LayerColors("2e") = Windows.Media.Colors.Yellow
        Eyeshot3D.LayerColors("2r") = Windows.Media.Colors.Goldenrod

        Eyeshot3D.LayerColors("2n") = Windows.Media.Colors.Cyan

        Eyeshot3D.LayerColors("2'") = Windows.Media.Colors.Yellow
        Eyeshot3D.LayerColors("2L") = Windows.Media.Colors.LightGoldenrodYellow
        Eyeshot3D.LayerColors("A") = Windows.Media.Colors.LightGoldenrodYellow

        Eyeshot3D.LayerColors("3") = Windows.Media.Colors.Red
        Eyeshot3D.LayerColors("3r") = Windows.Media.Colors.Red
        Eyeshot3D.LayerColors("3e") = Windows.Media.Colors.Purple

        Eyeshot3D.LayerColors("3'") = Windows.Media.Colors.Purple
        ' "3A" and "3BCD" are keys separate from "3"; all three get Red, but each must be set on
        ' its own.
        Eyeshot3D.LayerColors("3A") = Windows.Media.Colors.Red
        Eyeshot3D.LayerColors("3BCD") = Windows.Media.Colors.Red
        Eyeshot3D.LayerColors("3L") = Windows.Media.Colors.Pink

        Eyeshot3D.LayerColors("4") = Windows.Media.Colors.LightGray
        Eyeshot3D.LayerColors("5") = Windows.Media.Colors.Gray
        Eyeshot3D.LayerColors("4+") = Windows.Media.Colors.Silver
        Eyeshot3D.LayerColors("4*") = Windows.Media.Colors.Silver

        ' The "_P" keys reuse the grays of "4" and "5", so these zones draw the same as their
        ' plain counterparts.
        Eyeshot3D.LayerColors("4_P") = Windows.Media.Colors.LightGray
        Eyeshot3D.LayerColors("5_P") = Windows.Media.Colors.Gray

    End Sub

    ''' <summary>
    ''' Only Const members, no instance data, so this structure serves purely as a named group of
    ''' layer-name strings.
    ''' </summary>
    Public Structure LayerTypes
        Public Const Wall As String = "Wall"
        Public Const Roof As String = "Roof"

        ''' <summary>
        ''' OverHang
        ''' </summary>
        ''' <remarks></remarks>
        Public Const OH As String = "Overhang"
        Public Const Soffit As String = "Soffit"
        Public Const Dimensions As String = "Labels & Dimensions"
        Public Const Other As String = "Other"
        Public Const Parapet As String = "Parapet"
        Public Const Fascia As String = "Fascia"
        Public Const Solar As String = "Solar"
        Public Const WindArrow As String = "Wind Arrow"

        Public Const Floor As String = "Floor"

        Public Const Stilts As String = "Stilts"
        Public Const SubStructure As String = "Substructure"

    End Structure


    Public Structure SettingsCategoryWind
        Public Const General As String = "ZalsaFenGeneral"
    End Structure

End Module
