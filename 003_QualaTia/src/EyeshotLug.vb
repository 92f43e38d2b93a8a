' Builds the 3D model of a single lug, held in the module's Lug property, with the same delegate
' wiring as the lift module. ModelBuild builds the layers, then builds the selected lug at the
' origin with no rotation or offset, adds it and refreshes the view.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex

Public Module EyeshotLug
    Public Property Lug As New ClsLug


    Public Sub EyeShotSetup(eyeshot3D As UCEyeshot3D)
        eyeshot3D.ModelBuild = AddressOf EyeshotLug.ModelBuild
        eyeshot3D.EyeShotColorDefault = AddressOf DefaultColors.EyeShotColorDefault
    End Sub

    Private Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True)
        SetupLayersLug(Eyeshot3D)
        ' Unlike the lift build, the last argument here is True, and each call gets fresh
        ' transformation and change objects.
        Dim eList As EntityList = Lug.SelectedLug.Entities(0, 0, 0, 0, 0, 0, 0, Vector3D.AxisX, New Point3D, New ClsEntityTransformation, New ClsEntityChange_Collection, Eyeshot3D.TextSize, PublicConst.IsLiftSys, True)
        Eyeshot3D.AddRange(eList)
        Eyeshot3D.Update(UpdateTextArrowSliders)
    End Sub

    Private Sub SetupLayersLug(Eyeshot3D As UCEyeshot3D)
        Eyeshot3D.BuildLayers({"Lug", "Cheek Plates", "Dimensions", "Welds", "Shackle", "Attachment", "Cable", "Analysis Members", "Labels", "Spreader", "Repad", "Pipe", "Stiffeners"})
    End Sub

End Module
