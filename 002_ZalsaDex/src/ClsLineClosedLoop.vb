' Keeps an ordered list of 3D points and turns it into straight segments, either as an ICurve list
' for sweep paths and profiles or as an EntityList placed on a named layer. Points are appended
' either absolutely or as offsets from a given point or from the last one. They can then be
' translated, rotated or mirrored. Segments are rebuilt on every property read, so they always
' reflect the current Points.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
<Serializable()> Public Class ClsLineClosedLoop
    Public Property Points As List(Of Point3D)
    Public Property IsClosedLoop As Boolean = True
    ''' <summary>
    ''' Three or more points give Count-1 consecutive lines, plus one closing line back to the first
    ''' point when IsClosedLoop is set, so 4 points give 4 lines closed or 3 open. Two points give a
    ''' single line whatever the flag is, and zero or one point give an empty list.
    ''' </summary>
    Public ReadOnly Property ListICurve As List(Of ICurve)
        Get
            Dim Profile As New List(Of ICurve)
            If Points.Count > 2 Then
                For i = 0 To Points.Count - 2
                    Profile.Add(New Line(Points(i), Points(i + 1)))
                Next
                If IsClosedLoop Then Profile.Add(New Line(Points(Points.Count - 1), Points(0)))
            ElseIf Points.Count = 2 Then
                Profile.Add(New Line(Points(0), Points(1)))
            End If
            Return Profile
        End Get
    End Property
    ''' <summary>
    ''' Default property, so loop(layerName) yields the same segments as ListICurve, but as entities
    ''' assigned to that layer.
    ''' </summary>
    Default Public ReadOnly Property Entities(Layer As String) As EntityList
        Get
            Dim Profile As New EntityList
            If Points.Count > 2 Then
                For i = 0 To Points.Count - 2
                    Profile.Add(New Line(Points(i), Points(i + 1)), Layer)
                Next
                If IsClosedLoop Then Profile.Add(New Line(Points(Points.Count - 1), Points(0)), Layer)
            ElseIf Points.Count = 2 Then
                Profile.Add(New Line(Points(0), Points(1)), Layer)
            End If
            Return Profile
        End Get
    End Property
    Public Sub New()
        Points = New List(Of Point3D)
    End Sub
    Public Sub New(_IsClosedLoop As Boolean)
        IsClosedLoop = _IsClosedLoop
        Points = New List(Of Point3D)
    End Sub

    Public Sub Add(Point As Point3D)
        Points.Add(Point)
    End Sub
    Public Sub Add(PointRelative As Point3D, X As Double, Y As Double, Z As Double)
        Add(RelativePoint(PointRelative, X, Y, Z))
    End Sub
    ''' <summary>
    ''' Needs at least one point already added, since it indexes the last element.
    ''' </summary>
    Public Sub AddRelativeToLast(X As Double, Y As Double, Z As Double)
        Add(RelativePoint(Points(Points.Count - 1), X, Y, Z))
    End Sub
    ''' <summary>
    ''' Only the stored points change; later reads of ListICurve or Entities pick up the shift
    ''' because segments are built on demand.
    ''' </summary>
    Public Sub Translate(X As Double, Y As Double, Z As Double)
        For Each Item In Points
            Item.X += X
            Item.Y += Y
            Item.Z += Z
        Next
    End Sub
    Public Sub Rotate(CenterPoint As Point3D, AxisRotation As Vector3D, AngleDeg As Double)
        Points.Rotate(CenterPoint, AxisRotation, AngleDeg)
    End Sub
    Public Sub Mirror(MirrorPlane As Plane)
        ' Points is replaced by the list that Mirror returns, whereas Rotate is called on the
        ' existing list without reassignment.
        Points = Points.Mirror(MirrorPlane)
    End Sub
End Class
