' Serializable pair of a 3D base point and a chimney collection, filled by the two-argument
' constructor or assigned after the empty one.
Imports devDept.Geometry
<Serializable()>
Public Class ClsOpenRoofColumn
    Public Property BasePoint As New Point3D

    Public Property Column As ClsChimney_Collection


    Public Sub New()

    End Sub
    Public Sub New(_BasePoint As Point3D, _Column As ClsChimney_Collection)
        BasePoint = _BasePoint
        Column = _Column
    End Sub


End Class
