Imports System.Windows
Imports devDept.Eyeshot

''' <summary>
''' Default colours for the 3D view layers, set by layer name, so a name here has to match the layer
''' name exactly to take effect.
''' </summary>
Public Module AppValretroStack

    '2013.11.29: Added 
    Public Sub EyeShotColorDefault()
        Eyeshot3D.DefaultBackgroundColors()

        Eyeshot3D.LayerColors("Stack Shell") = Media.Colors.LightGray
        Eyeshot3D.LayerColors("Flare Tip") = Media.Colors.Red
        Eyeshot3D.LayerColors("Jacket") = Media.Colors.LightYellow
        Eyeshot3D.LayerColors("Dimensions") = Media.Colors.DarkGreen

        Eyeshot3D.LayerColors("Stiffeners - Rings") = Media.Colors.Magenta
        Eyeshot3D.LayerColors("Stiffeners - Vertical") = Media.Colors.Magenta
        Eyeshot3D.LayerColors("Stiffeners") = Media.Colors.Blue
        Eyeshot3D.LayerColors("Guy Wire") = Media.Colors.Coral                '2020.05.28: changing color
        Eyeshot3D.LayerColors("Baseplate") = Media.Colors.Cyan
        Eyeshot3D.LayerColors("Material") = Media.Colors.DarkBlue
        Eyeshot3D.LayerColors("Thickness") = Media.Colors.DarkRed

        Eyeshot3D.LayerColors("Supports") = Media.Colors.LightGreen           '2014.02.25: changed to light green
        Eyeshot3D.LayerColors("Dampers & Strakes") = Media.Colors.Fuchsia     '2018 05 07: added dampers & strakes layer
        Eyeshot3D.LayerColors("Guy Lugs") = Media.Colors.Crimson              '2017.06.29: Added Guy Lugs
        Eyeshot3D.LayerColors("Structural Flange") = Media.Colors.Aquamarine  '2018 05 16: Added Structural Flange layer
        Eyeshot3D.LayerColors("Ladder") = Media.Colors.Gold                   '2016.03.20: Added Ladders, Platforms 
        Eyeshot3D.LayerColors("Platform") = Media.Colors.Goldenrod            '2016.03.20: Added Ladders, Platforms

        Eyeshot3D.LayerColors("Elevations Stack") = Media.Colors.Black                                        '2016.03.20: copied colors from the 2D layers
        Eyeshot3D.LayerColors("Breach") = Media.Colors.Coral
        Eyeshot3D.LayerColors("Nozzle") = Media.Colors.DarkGreen
        Eyeshot3D.LayerColors("Liner") = Media.Colors.GreenYellow
        Eyeshot3D.LayerColors("Floor") = Media.Colors.Wheat
        Eyeshot3D.LayerColors("Stack") = Media.Colors.Transparent                 '2018 06 27: Added so that the COG wouldn't be drawn onto the stack on drawings
        ' These elevation layers read back colours assigned above, so they must stay after those
        ' lines or they would copy an earlier colour.
        Eyeshot3D.LayerColors("Elevations Stiffeners") = Eyeshot3D.LayerColors("Stiffeners - Rings")
        Eyeshot3D.LayerColors("Elevations Struc Flanges") = Eyeshot3D.LayerColors("Structural Flange")  '2018 05 16: Added Structural Flange layer
        Eyeshot3D.LayerColors("Elevations Field Welds") = Eyeshot3D.LayerColors("Structural Flange")    '2021.11.11: color changed
        Eyeshot3D.LayerColors("Elevations Platforms") = Eyeshot3D.LayerColors("Ladder")
        Eyeshot3D.LayerColors("Elevation Floor") = Eyeshot3D.LayerColors("Floor")

        Eyeshot3D.LayerColors("FEA") = Media.Colors.Red                           '2019 07 23: made red to stand out
    End Sub
End Module
