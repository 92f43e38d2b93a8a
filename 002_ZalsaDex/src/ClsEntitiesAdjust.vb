''' <summary>
''' Holds an integer index and an origin offset, and shifts a whole entity list by that offset,
''' doing nothing when no offset is set.
''' </summary>
<Serializable>
Public Class ClsEntitiesAdjust
    Public Property Index As Integer
    Public OriginPoint As New devDept.Geometry.Vector3D
    Sub New()

    End Sub

    Sub New(_RiserNumber As Integer, _OriginPoint As devDept.Geometry.Vector3D)
        Index = _RiserNumber
        OriginPoint = _OriginPoint
    End Sub

    Public Sub TranslateOrigin(ByRef entities As devDept.Eyeshot.EntityList)
        If Not OriginPoint Is Nothing Then
            entities.Translate(OriginPoint.X, OriginPoint.Y, OriginPoint.Z)
        End If

    End Sub

End Class
