' Connects the 3D viewer control to the structure model. EyeShotSetup must run first: it gives the
' control the ModelBuild callback and a default-colour callback, and keeps the control so
' UpdateEyeshot can refresh it later. Before setup, UpdateEyeshot does nothing.
Imports devDept.Graphics
Imports devDept.CadApi
Imports devDept.Serialization
Imports devDept.Data
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports Transform = devDept.Geometry.Transform
Imports ZalsaDex
Imports System.Windows.Controls

Module EyeShotWind1
    Private Property Eyeshot3DMaster As UCEyeshot3D
    Public Sub UpdateEyeshot()
        Eyeshot3DMaster?.Graphics_Refresh()
    End Sub
    Public Sub EyeShotSetup(Eyeshot3D As UCEyeshot3D)
        Eyeshot3D.ModelBuild = AddressOf ModelBuild
        Eyeshot3D.EyeShotColorDefault = AddressOf App.EyeShotColorDefault
        Eyeshot3DMaster = Eyeshot3D
    End Sub
    ''' <summary>
    ''' Builds the layers before any entities are added, adds the panel entities and the
    ''' auto-created dimensions, then updates the view with the slider flag passed through.
    ''' </summary>
    Private Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True)
        Eyeshot3D.BuildLayers(ASCE.Structure.GetLayers)

        'Structure panels
        Dim Items = ASCE.Structure.Panels.Entities(Eyeshot3D.TextSize)

        'Add all entities to Viewport
        Eyeshot3D.AddRange(Items)

        'Structure dimensions (auto created) (added to temp Entities of Viewport)
        Eyeshot3D.AddRange(ASCE.Structure.DimensionsEntities(Eyeshot3D.TextSize))


        Eyeshot3D.Update(UpdateTextArrowSliders)
    End Sub
End Module
