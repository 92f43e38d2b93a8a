' Pairs a wind-direction description, the string matched elsewhere by exact text, with the
' Vector3D that direction points along.
Imports devDept.Geometry

''' <summary>
''' Class for Wind Direction
''' </summary>
<Serializable()> Public Class ClsWindDirection

#Region "Properties"

    Public Property Description As String
    Public Property Vector As Vector3D

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    Public Sub New(_Description As String, _Vector As Vector3D)
        Description = _Description
        Vector = _Vector
    End Sub

#End Region

End Class
