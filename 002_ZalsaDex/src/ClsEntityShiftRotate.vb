' Holds a shift and a rotation for an entity and applies both in place to an Eyeshot entity.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
<Serializable> Public Class ClsEntityTransformation
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property RX As Double
    Public Property RY As Double
    Public Property RZ As Double
    Public Sub New()
    End Sub
    Public Sub New(Shift_X As Double, Shift_Y As Double, Shift_Z As Double, rot_X As Double, rot_Y As Double, rot_Z As Double)
        X = Shift_X
        Y = Shift_Y
        Z = Shift_Z
        RX = rot_X
        RY = rot_Y
        RZ = rot_Z

    End Sub
End Class

Public Module EntityShiftRotate
    ''' <summary>
    ''' Nothing means no change. Angles are in degrees and are converted to radians. They are
    ''' applied about X, then Y, then Z, and this order matters because rotations do not commute.
    ''' </summary>
    Public Sub Entity_ShiftRotate(Ent As Entity, Entity_Transformation As ClsEntityTransformation)
        If Entity_Transformation IsNot Nothing Then
            Ent.Rotate(Entity_Transformation.RX * Math.PI / 180, Vector3D.AxisX)
            Ent.Rotate(Entity_Transformation.RY * Math.PI / 180, Vector3D.AxisY)
            Ent.Rotate(Entity_Transformation.RZ * Math.PI / 180, Vector3D.AxisZ)
            ' The translation comes after the rotations, so the shift itself is not rotated. Each
            ' shift is scaled by 12, so X = 1 moves the entity 12 units.
            Ent.Translate(Entity_Transformation.X * 12, Entity_Transformation.Y * 12, Entity_Transformation.Z * 12)
        End If

    End Sub
End Module
