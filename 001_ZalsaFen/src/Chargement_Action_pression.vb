' Serializable classes hold values for joint loads, pressure labels, elevation and dimension
' labels, and support reactions, each tied to devDept points, vectors or planes. Every class only
' stores properties, and each collection is a plain List subclass. The reactions collection is the
' only one with its own lookup, which matches on wind direction, pressure type and load case
' together.
Imports devDept.Geometry
Imports ZalsaDex


<Serializable()>
Public Class ClsJoint_Load
    Public Property Jt As Integer

    Public Property VectorPos As Vector3D

    Public Property VectorNeg As Vector3D

    Public Property ActualLoad As Double

    Public Property Press As Double
    Public Property PressDesc As String
End Class

<Serializable()>
Public Class ClsJoint_Load_Collection
    Inherits List(Of ClsJoint_Load)

End Class

<Serializable()>
Public Class ClsLabel_Press
    Public Property Plane As Plane

    Public Property Press As Double

    Public Property Pt As Point3D

    Public Property Rotate As Double

    Public Property RotateVector As Vector3D
    ''' <summary>
    ''' Press and Rotate arrive as Single and widen to the Double properties. All five values are
    ''' assigned in one call, with no checks on them.
    ''' </summary>
    Public Sub SetAll(_Plane As Plane, _Press As Single, _Pt As Point3D, _Rotate As Single, _RotateVector As Vector3D)
        Plane = _Plane
        Press = _Press
        Pt = _Pt
        Rotate = _Rotate
        RotateVector = _RotateVector
    End Sub
End Class

<Serializable()>
Public Class ClsLabel_Press_Collection
    Inherits List(Of ClsLabel_Press)

End Class

<Serializable()>
Public Class ClsLabel_Elev
    Public Property PtStart As Point3D
    Public Property PtEnd As Point3D
    Public Property Elev As Single
    Public Property Plane As Plane
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Arguments map in order to the start point, end point, elevation value and plane.
    ''' </summary>
    Public Sub New(_PtStart As Point3D, _PtEnd As Point3D, _Elev As Single, _Plane As Plane)
        PtStart = _PtStart
        PtEnd = _PtEnd
        Elev = _Elev
        Plane = _Plane
    End Sub
End Class
<Serializable()>
Public Class ClsLabel_Elev_Collection
    Inherits List(Of ClsLabel_Elev)
End Class

<Serializable()>
Public Class ClsLabel_Dim
    Public Property PtStart As Point3D
    Public Property PtEnd As Point3D
    Public Property PtLabel As Point3D
    Public Property DimVal As Single
    Public Property Plane As Plane
    Public Sub New()
    End Sub
    Public Sub New(_PtStart As Point3D, _PtEnd As Point3D, _PtLabel As Point3D, _DimVal As Single, _Plane As Plane)
        PtStart = _PtStart
        PtEnd = _PtEnd
        PtLabel = _PtLabel
        DimVal = _DimVal
        Plane = _Plane
    End Sub
End Class
<Serializable()>
Public Class ClsLabel_Dim_Collection
    Inherits List(Of ClsLabel_Dim)
End Class


<Serializable()>
Public Class ClsReactions
    Public Property Description As String
    Public Property Fx As Double
    Public Property Fy As Double
    Public Property Fz As Double
    Public Property Mx As Double
    Public Property My As Double
    Public Property Mz As Double
    Public Property Press_Type As String
    Public Property Load_Case As String
    Public Property Wind_Direction As String
End Class

<Serializable()>
Public Class ClsReactions_Collection
    Inherits List(Of ClsReactions)
    ''' <summary>
    ''' Returns the first entry whose three strings all match. With no match, it returns a new
    ''' ClsReactions with zero forces and moments rather than Nothing, so callers cannot detect a
    ''' miss by a null check. That fallback object is built on every call, even when a match exists.
    ''' </summary>
    Public Overloads Function Find_Reactions(Wind_Direction As String, Press_Type As String, Load_Case As String) As ClsReactions
        Return Me.FirstOrDefault(Function(reactions) reactions.Wind_Direction = Wind_Direction AndAlso reactions.Press_Type = Press_Type AndAlso reactions.Load_Case = Load_Case, New ClsReactions)
    End Function
End Class
