' Builds the 3D model of a lift system in a viewer control. EyeShotSetup stores ModelBuild and a
' default-color routine as delegates on the control, which calls them later. ModelBuild reads the
' shared LiftSys. It builds the layers, then adds the lift system's own entities if there are lift
' points. Next, for each lift point that refers to a lug, it builds that lug, turns it and moves
' it into place. It refreshes the view once at the end.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex

Public Module EyeshotLift

    Public Sub EyeShotSetup(Eyeshot3D As UCEyeshot3D)
        Eyeshot3D.ModelBuild = AddressOf EyeshotLift.ModelBuild
        Eyeshot3D.EyeShotColorDefault = AddressOf DefaultColors.EyeShotColorDefault
    End Sub

    Private Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True)
        SetupLayersLift(Eyeshot3D)
        If LiftSys.LiftPts.Count > 0 Then
            Try
                Eyeshot3D.VPDesign.Entities.AddRange(MainMenuGlobal.LiftSys.Entities(Eyeshot3D.TextSize).EntityList)
            Catch ex As Exception
                'Just do nothing.  This is most likely a drawing without a lifttpt from our current version that is being opened in the new version
            End Try
        End If
        ' LugNum counts from 1, and 0 means the point has no lug, so a LugNum of 1 reads Lugs(0).
        For Each lp As ClsLiftPt In LiftSys.LiftPts.Where(Function(p As ClsLiftPt) p.LugNum > 0)
            Dim transformation As New ClsEntityTransformation
            Dim changeApplyCollect As New ClsEntityChange_Collection
            Dim l As ILugBase = LiftSys.Lugs(lp.LugNum - 1).SelectedLug
            Dim eList As EntityList = l.Entities(0, 0, 0, 0, 0, 0, 0, Vector3D.AxisX, New Point3D, transformation, changeApplyCollect, Eyeshot3D.TextSize, PublicConst.IsLiftSys, False)
            If Not IsNothing(eList) Then
                ' In the stack wizard, the lug's own StackRotation, given in degrees, sets the
                ' orientation; otherwise the lift point's rotation does. The turns are applied
                ' about X, then Y, then Z, and changing that order changes the result.
                If MainMenuGlobal.LiftSys.Wiz_Selected.In("Wiz_Lift_Stack") Then
                    eList.Rotate(l.StackRotation.X.ToRadians, Vector3D.AxisX)
                    eList.Rotate(l.StackRotation.Y.ToRadians, Vector3D.AxisY)
                    eList.Rotate(l.StackRotation.Z.ToRadians, Vector3D.AxisZ)
                Else
                    eList.Rotate(lp.RotationX.Radians.Value, Vector3D.AxisX)
                    eList.Rotate(lp.RotationY.Radians.Value, Vector3D.AxisY)
                    eList.Rotate(lp.RotationZ.Radians.Value, Vector3D.AxisZ)
                End If
                ' The lift point position is in inches. The centerline offset is applied after
                ' rotation, so it is not rotated.
                eList.Translate(lp.X.Inches, lp.Y.Inches, lp.Z.Inches)
                eList.Translate(l.VectorOriginToCylinderCenterline * -1)

                Eyeshot3D.AddRange(eList)
            End If
        Next

        ' One refresh after all the entities are added.
        Eyeshot3D.Update(UpdateTextArrowSliders)

    End Sub

    Private Sub SetupLayersLift(Eyeshot3D As UCEyeshot3D)
        Eyeshot3D.BuildLayers({"Lug", "Cheek Plates", "Dimensions", "Welds", "Shackle", "Attachment", "Cable", "Analysis Members", "Labels", "Spreader", "Repad", "Pipe", "Stiffeners"})
    End Sub

End Module
