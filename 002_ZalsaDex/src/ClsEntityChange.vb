' Holds one serializable edit to an entity picked out by number and type: a displacement vector,
' an angle, optional replacement text and a delete flag. FileIO passes every field to
' ValretroFileIO.LineIO under Prefix plus a fixed key, each with its own default, so several
' instances can sit side by side under distinct prefixes.
Imports devDept.Geometry

<Serializable> Public Class ClsEntityChange

    Public Property Entity_Number() As Integer
    Public Property Entity_Type() As String
    Public Property Entity_Delta() As New Vector3D
    Public Property Angle() As Double
    Public Property Text_Override() As String
    Public Property Delete() As Boolean
    Sub New()
    End Sub
    Sub New(Number As Integer, EType As String, Delta As Vector3D, _Angle As Double, Optional _Text_Override As String = Nothing, Optional _Delete As Boolean = False)
        Entity_Number = Number
        Entity_Type = EType
        Entity_Delta = Delta
        Angle = _Angle
        Text_Override = _Text_Override
        Delete = _Delete
    End Sub
    Sub FileIO(Prefix As String)
        ValretroFileIO.LineIO(Prefix + "ENTITY_NUMBER", Entity_Number, 0)
        ValretroFileIO.LineIO(Prefix + "ENTITY_TYPE", Entity_Type, "NONE")
        ' The delta goes through as three separate X, Y and Z keys, not as one vector value.
        ValretroFileIO.LineIO(Prefix + "ENTITY_DELTA_X", Entity_Delta.X, 0.0)
        ValretroFileIO.LineIO(Prefix + "ENTITY_DELTA_Y", Entity_Delta.Y, 0.0)
        ValretroFileIO.LineIO(Prefix + "ENTITY_DELTA_Z", Entity_Delta.Z, 0.0)

        ValretroFileIO.LineIO(Prefix + "ANGLE", Angle, 0.0)
        ValretroFileIO.LineIO(Prefix + "TEXT_OVERRIDE", Text_Override, "")
        ValretroFileIO.LineIO(Prefix + "DELETE", Delete, False)
    End Sub
End Class
