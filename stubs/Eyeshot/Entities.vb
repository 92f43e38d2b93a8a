' Stand-in for devDept Eyeshot (CAD control and renderer, not to be had here): namespace devDept.Eyeshot.Entities.
' Entities keep what they are given (points, planes, sizes, text, colour, layer) and Translate/Rotate/
' Scale/TransformBy apply the transform to the stored points. Solids, regions and meshes made by
' extrude/revolve/sweep only keep sample points of their profile (enough for a bounding box); of the
' booleans only Region.Intersection is done (planar outlines, one of them convex); no meshing, drawing or
' rendering is done. Also here (namespace devDept.Geometry): Triangle area and
' centroid, and Utility.ConvexHull (keeps the points as a mesh; no hull is computed).
Option Strict Off
Imports System.Collections.Generic
Imports System.Linq
Imports devDept.Geometry
Imports devDept.Eyeshot

Namespace devDept.Eyeshot.Entities

    Public Enum colorMethodType
        byLayer = 0
        byEntity = 1
        byParent = 2
    End Enum

    Public Enum sweepMethodType
        FrenetSerret = 0
        RotationMinimizingFrame = 1
        RightSideFrame = 2
        BSpline = 3
    End Enum

    ''' <summary>Base of every entity: layer, colour, visibility and the stored points.</summary>
    <Serializable>
    Public MustInherit Class Entity
        Implements ICloneable

        Public Property LayerName As String = "Default"
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property ColorMethod As colorMethodType = colorMethodType.byLayer
        Public Property Visible As Boolean = True
        Public Property Selected As Boolean

        ''' <summary>Live references to the points the entity stores (moved by transforms).</summary>
        Protected Overridable Function StoredPoints() As IEnumerable(Of Point3D)
            Return Enumerable.Empty(Of Point3D)()
        End Function

        ''' <summary>Live references to the directions the entity stores (turned, not moved, by transforms).</summary>
        Protected Overridable Function StoredVectors() As IEnumerable(Of Vector3D)
            Return Enumerable.Empty(Of Vector3D)()
        End Function

        ''' <summary>Planes the entity stores.</summary>
        Protected Overridable Function StoredPlanes() As IEnumerable(Of Plane)
            Return Enumerable.Empty(Of Plane)()
        End Function

        ''' <summary>Points spanning the entity's extent (default: the stored points).</summary>
        Protected Overridable Function ExtentPoints() As IEnumerable(Of Point3D)
            Return StoredPoints()
        End Function

        ''' <summary>Deep-copies the mutable members after MemberwiseClone.</summary>
        Protected Overridable Sub CopyMembers()
        End Sub

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Dim c = CType(MemberwiseClone(), Entity)
            c.CopyMembers()
            Return c
        End Function

        Public Overridable Sub TransformBy(t As Transformation)
            ' Each stored object is moved once, even when the entity lists it twice.
            Dim done As New List(Of Object)
            For Each p In StoredPoints()
                If p Is Nothing OrElse done.Any(Function(q) q Is p) Then Continue For
                p.TransformBy(t) : done.Add(p)
            Next
            For Each v In StoredVectors()
                If v Is Nothing OrElse done.Any(Function(q) q Is v) Then Continue For
                v.TransformBy(t) : done.Add(v)
            Next
            For Each pl In StoredPlanes()
                If pl Is Nothing OrElse done.Any(Function(q) q Is pl) Then Continue For
                pl.TransformBy(t) : done.Add(pl)
            Next
        End Sub

        Public Overridable Sub Translate(dx As Double, dy As Double, Optional dz As Double = 0)
            TransformBy(New Translation(dx, dy, dz))
        End Sub

        Public Sub Translate(v As Vector3D)
            Translate(v.X, v.Y, v.Z)
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D)
            TransformBy(New Rotation(angleInRadians, axis))
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D, center As Point3D)
            TransformBy(New Rotation(angleInRadians, axis, center))
        End Sub

        Public Sub Scale(sx As Double, sy As Double, sz As Double)
            TransformBy(New Scaling(sx, sy, sz))
        End Sub

        ''' <summary>Nothing to regenerate in this stand-in.</summary>
        Public Overridable Sub Regen(chordalErr As Double)
        End Sub

        ''' <summary>
        ''' The box is worked out again from the extent points on every read, so it is there without
        ''' calling Regen and follows each transform at once; in Eyeshot the bounding box is filled
        ''' in when the entity is regenerated.
        ''' </summary>
        Public ReadOnly Property BoxMin As Point3D
            Get
                Dim pts = ExtentPoints().Where(Function(p) p IsNot Nothing).ToList()
                If pts.Count = 0 Then Return Nothing
                Return New Point3D(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z))
            End Get
        End Property

        Public ReadOnly Property BoxMax As Point3D
            Get
                Dim pts = ExtentPoints().Where(Function(p) p IsNot Nothing).ToList()
                If pts.Count = 0 Then Return Nothing
                Return New Point3D(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z))
            End Get
        End Property

        Public ReadOnly Property BoxSize As Size3D
            Get
                Dim mn = BoxMin, mx = BoxMax
                If mn Is Nothing Then Return New Size3D(0, 0, 0)
                Return New Size3D(mx.X - mn.X, mx.Y - mn.Y, mx.Z - mn.Z)
            End Get
        End Property

        ''' <summary>Drawing is not done in this stand-in.</summary>
        Protected Overridable Sub Draw(data As DrawParams)
        End Sub

        ''' <summary>Rendering is not done in this stand-in.</summary>
        Protected Overridable Sub Render(data As RenderParams)
        End Sub

        Protected Shared Function ClonePoint(p As Point3D) As Point3D
            If p Is Nothing Then Return Nothing
            Return CType(p.Clone(), Point3D)
        End Function

        Protected Shared Function ClonePlane(p As Plane) As Plane
            If p Is Nothing Then Return Nothing
            Return CType(p.Clone(), Plane)
        End Function
    End Class

    ''' <summary>A curve: start, end, length, sample points.</summary>
    Public Interface ICurve
        Property StartPoint As Point3D
        Property EndPoint As Point3D
        ReadOnly Property Length As Double
        Function GetPointsByLength(count As Integer) As Point3D()
        Function IntersectWith(other As ICurve) As Point3D()
        Sub TransformBy(t As Transformation)
        Sub Translate(dx As Double, dy As Double, Optional dz As Double = 0)
        Function Clone() As Object
        Sub Reverse()
    End Interface

    ''' <summary>Base for entities lying in a plane.</summary>
    <Serializable>
    Public MustInherit Class PlanarEntity
        Inherits Entity

        Public Property Plane As Plane = Plane.XY

        Protected Overrides Function StoredPlanes() As IEnumerable(Of Plane)
            Return {Plane}
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            Plane = ClonePlane(Plane)
        End Sub
    End Class

    ''' <summary>Shared curve helpers (sampling, polyline intersection).</summary>
    Public Module CurveHelpers
        Friend Function PolyLength(pts As IList(Of Point3D)) As Double
            Dim l As Double = 0
            For i = 1 To pts.Count - 1
                l += Point3D.Distance(pts(i - 1), pts(i))
            Next
            Return l
        End Function

        ''' <summary>Intersections of two polylines, with the parameter along the first.</summary>
        Friend Function PolyIntersect(a As IList(Of Point3D), b As IList(Of Point3D)) As Point3D()
            Dim res As New List(Of Point3D)
            Dim run As Double = 0
            For i = 1 To a.Count - 1
                Dim segA = New Segment3D(a(i - 1), a(i))
                For j = 1 To b.Count - 1
                    Dim p As Point3D = Nothing
                    If Segment3D.Crossing(segA, New Segment3D(b(j - 1), b(j)), p, 0.000001) Then
                        Dim s = run + Point3D.Distance(a(i - 1), p)
                        If Not res.Any(Function(q) Point3D.Distance(q, p) < 0.000001) Then res.Add(New InterPoint(p, s, 0))
                    End If
                Next
                run += segA.Length
            Next
            Return res.ToArray()
        End Function

        Friend Function Sample(c As ICurve, Optional n As Integer = 32) As Point3D()
            If c Is Nothing Then Return New Point3D() {}
            Return c.GetPointsByLength(n)
        End Function
    End Module

    ''' <summary>A line segment.</summary>
    <Serializable>
    Public Class Line
        Inherits Entity
        Implements ICurve

        Public Property StartPoint As Point3D Implements ICurve.StartPoint
        Public Property EndPoint As Point3D Implements ICurve.EndPoint

        Public Sub New(p1 As Point3D, p2 As Point3D)
            StartPoint = ClonePoint(p1) : EndPoint = ClonePoint(p2)
        End Sub

        Public Sub New(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            Me.New(New Point3D(x1, y1, 0), New Point3D(x2, y2, 0))
        End Sub

        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double)
            Me.New(New Point3D(x1, y1, z1), New Point3D(x2, y2, z2))
        End Sub

        Public Sub New(plane As Plane, p1 As Point2D, p2 As Point2D)
            Me.New(plane.PointAt(p1), plane.PointAt(p2))
        End Sub

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return Point3D.Distance(StartPoint, EndPoint)
            End Get
        End Property

        Public ReadOnly Property MidPoint As Point3D
            Get
                Return Point3D.MidPoint(StartPoint, EndPoint)
            End Get
        End Property

        Public ReadOnly Property Direction As Vector3D
            Get
                Dim v = New Vector3D(StartPoint, EndPoint)
                v.Normalize()
                Return v
            End Get
        End Property

        Public Function GetPointsByLength(count As Integer) As Point3D() Implements ICurve.GetPointsByLength
            Return {ClonePoint(StartPoint), ClonePoint(EndPoint)}
        End Function

        Public Function IntersectWith(other As ICurve) As Point3D() Implements ICurve.IntersectWith
            Return PolyIntersect(GetPointsByLength(2), Sample(other))
        End Function

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {StartPoint, EndPoint}
        End Function

        Protected Overrides Sub CopyMembers()
            StartPoint = ClonePoint(StartPoint) : EndPoint = ClonePoint(EndPoint)
        End Sub

        Private Sub ICurve_TransformBy(t As Transformation) Implements ICurve.TransformBy
            TransformBy(t)
        End Sub

        Private Sub ICurve_Translate(dx As Double, dy As Double, Optional dz As Double = 0) Implements ICurve.Translate
            Translate(dx, dy, dz)
        End Sub

        ''' <summary>Swaps the start and end points.</summary>
        Public Sub Reverse() Implements ICurve.Reverse
            Dim t = StartPoint : StartPoint = EndPoint : EndPoint = t
        End Sub

        Private Function ICurve_Clone() As Object Implements ICurve.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>A circular arc: centre, radius and angles (radians) in a plane.</summary>
    <Serializable>
    Public Class Arc
        Inherits PlanarEntity
        Implements ICurve

        Public Property Center As Point3D
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double

        Public Sub New()
            Center = New Point3D
        End Sub

        Public Sub New(center As Point3D, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(Plane.XY, center, radius, startAngle, endAngle)
        End Sub

        Public Sub New(plane As Plane, center As Point3D, radius As Double, startAngle As Double, endAngle As Double)
            Me.Plane = ClonePlane(plane)
            Me.Plane.Origin = ClonePoint(center)
            Me.Center = ClonePoint(center)
            Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
            If Me.EndAngle < Me.StartAngle Then
                Dim t = Me.StartAngle : Me.StartAngle = Me.EndAngle : Me.EndAngle = t
            End If
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(New Point3D(x, y, z), radius, startAngle, endAngle)
        End Sub

        ''' <summary>Arc in a plane from its centre through a start point to an end point (counter-clockwise).</summary>
        Public Sub New(plane As Plane, center As Point3D, startPt As Point3D, endPt As Point3D)
            Me.Plane = ClonePlane(plane)
            Me.Plane.Origin = ClonePoint(center)
            Me.Center = ClonePoint(center)
            Radius = Point3D.Distance(center, startPt)
            Dim a0 = AngleOf(startPt), a1 = AngleOf(endPt)
            If a1 <= a0 Then a1 += 2 * Math.PI
            StartAngle = a0 : EndAngle = a1
        End Sub

        ''' <summary>Arc in the XY-parallel plane from its centre through a start point to an end point.</summary>
        Public Sub New(center As Point3D, startPt As Point3D, endPt As Point3D)
            Me.New(PlaneThrough(center, startPt, endPt), center, startPt, endPt)
        End Sub

        ''' <summary>Arc through three points (the flag is kept for the caller's signature).</summary>
        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D, flag As Boolean)
            Dim c = Circumcenter(p1, p2, p3)
            Dim pl = New Plane(c, New Vector3D(c, p1), New Vector3D(c, p2))
            If Double.IsNaN(pl.AxisZ.X) Then pl = Plane.XY : pl.Origin = c
            Me.Plane = pl
            Center = c
            Radius = Point3D.Distance(c, p1)
            Dim a0 = AngleOf(p1), am = AngleOf(p2), a1 = AngleOf(p3)
            If am < a0 Then am += 2 * Math.PI
            If a1 < a0 Then a1 += 2 * Math.PI
            If am <= a1 Then
                StartAngle = a0 : EndAngle = a1
            Else
                ' The middle point lies on the other side: go the other way round.
                StartAngle = a1 - 2 * Math.PI : EndAngle = a0
                If StartAngle < 0 AndAlso EndAngle < StartAngle Then EndAngle += 2 * Math.PI
            End If
        End Sub

        ''' <summary>Arc in a plane with centre and radius from start to end point angles.</summary>
        Public Sub New(plane As Plane, center As Point2D, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(plane, plane.PointAt(center), radius, startAngle, endAngle)
        End Sub

        Private Shared Function PlaneThrough(center As Point3D, a As Point3D, b As Point3D) As Plane
            Dim pl = New Plane(center, New Vector3D(center, a), New Vector3D(center, b))
            If Not pl.IsValid OrElse Double.IsNaN(pl.AxisZ.X) Then
                pl = Plane.XY
                pl.Origin = ClonePoint(center)
            End If
            Return pl
        End Function

        Friend Shared Function Circumcenter(a As Point3D, b As Point3D, c As Point3D) As Point3D
            Dim ab = New Vector3D(a, b), ac = New Vector3D(a, c)
            Dim n = Vector3D.Cross(ab, ac)
            Dim d = 2 * n.LengthSquared
            If d = 0 Then Return Point3D.MidPoint(a, c)
            Dim t1 = Vector3D.Cross(n, ab) * ac.LengthSquared
            Dim t2 = Vector3D.Cross(ac, n) * ab.LengthSquared
            Return a + (t1 + t2) / d
        End Function

        Private Function AngleOf(p As Point3D) As Double
            Dim v = New Vector3D(Center, p)
            Dim a = Math.Atan2(Vector3D.Dot(v, Plane.AxisY), Vector3D.Dot(v, Plane.AxisX))
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function

        Public Function PointAt(angle As Double) As Point3D
            Return Center + Plane.AxisX * (Radius * Math.Cos(angle)) + Plane.AxisY * (Radius * Math.Sin(angle))
        End Function

        Public Property StartPoint As Point3D Implements ICurve.StartPoint
            Get
                Return PointAt(StartAngle)
            End Get
            Set(value As Point3D)
                StartAngle = AngleOf(value)
            End Set
        End Property

        Public Property EndPoint As Point3D Implements ICurve.EndPoint
            Get
                Return PointAt(EndAngle)
            End Get
            Set(value As Point3D)
                EndAngle = AngleOf(value)
                If EndAngle <= StartAngle Then EndAngle += 2 * Math.PI
            End Set
        End Property

        Public ReadOnly Property MidPoint As Point3D
            Get
                Return PointAt((StartAngle + EndAngle) / 2)
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return Radius * Math.Abs(EndAngle - StartAngle)
            End Get
        End Property

        Public Function GetPointsByLength(count As Integer) As Point3D() Implements ICurve.GetPointsByLength
            Dim n = Math.Max(2, count)
            Return Enumerable.Range(0, n).Select(Function(i) PointAt(StartAngle + (EndAngle - StartAngle) * i / (n - 1))).ToArray()
        End Function

        Public Function IntersectWith(other As ICurve) As Point3D() Implements ICurve.IntersectWith
            Return PolyIntersect(GetPointsByLength(64), Sample(other, 64))
        End Function

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {Center}
        End Function

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            ' The ends plus, for each world axis, the arc points where that coordinate peaks.
            Dim pts As New List(Of Point3D) From {StartPoint, EndPoint}
            Dim ax = {Plane.AxisX.X, Plane.AxisX.Y, Plane.AxisX.Z}, ay = {Plane.AxisY.X, Plane.AxisY.Y, Plane.AxisY.Z}
            For k = 0 To 2
                Dim th = Math.Atan2(ay(k), ax(k))
                For Each a In {th, th + Math.PI, th - Math.PI, th + 2 * Math.PI, th - 2 * Math.PI, th + 3 * Math.PI}
                    If a >= StartAngle AndAlso a <= EndAngle Then pts.Add(PointAt(a))
                Next
            Next
            Return pts
        End Function

        Public Overrides Sub TransformBy(t As Transformation)
            Dim probe = CType(Plane.AxisX.Clone(), Vector3D)
            probe.TransformBy(t)
            MyBase.TransformBy(t)
            Radius *= probe.Length
            Plane.Origin = ClonePoint(Center)
        End Sub

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            Center = ClonePoint(Center)
        End Sub

        Private Sub ICurve_TransformBy(t As Transformation) Implements ICurve.TransformBy
            TransformBy(t)
        End Sub

        Private Sub ICurve_Translate(dx As Double, dy As Double, Optional dz As Double = 0) Implements ICurve.Translate
            Translate(dx, dy, dz)
        End Sub

        ''' <summary>Runs the arc the other way (the plane is flipped).</summary>
        Public Sub Reverse() Implements ICurve.Reverse
            Plane.AxisY = -Plane.AxisY : Plane.AxisZ = -Plane.AxisZ
            Dim s = StartAngle
            StartAngle = -EndAngle : EndAngle = -s
        End Sub

        Private Function ICurve_Clone() As Object Implements ICurve.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>A full circle.</summary>
    <Serializable>
    Public Class Circle
        Inherits Arc

        Public Sub New(center As Point3D, radius As Double)
            MyBase.New(Plane.XY, center, radius, 0, 2 * Math.PI)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, radius As Double)
            Me.New(New Point3D(x, y, z), radius)
        End Sub

        Public Sub New(plane As Plane, center As Point3D, radius As Double)
            MyBase.New(plane, center, radius, 0, 2 * Math.PI)
        End Sub

        Public Sub New(plane As Plane, center As Point2D, radius As Double)
            MyBase.New(plane, plane.PointAt(center), radius, 0, 2 * Math.PI)
        End Sub

        ''' <summary>Circle centred on the plane's origin.</summary>
        Public Sub New(plane As Plane, radius As Double)
            MyBase.New(plane, plane.Origin, radius, 0, 2 * Math.PI)
        End Sub

        Public ReadOnly Property Diameter As Double
            Get
                Return 2 * Radius
            End Get
        End Property
    End Class

    ''' <summary>An elliptical arc in a plane (centre = plane origin unless given).</summary>
    <Serializable>
    Public Class EllipticalArc
        Inherits PlanarEntity
        Implements ICurve

        Public Property Center As Point3D
        Public Property RadiusX As Double
        Public Property RadiusY As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double

        Public Sub New(plane As Plane, radiusX As Double, radiusY As Double, startAngle As Double, endAngle As Double, flag As Boolean)
            Me.New(plane, plane.Origin, radiusX, radiusY, startAngle, endAngle, flag)
        End Sub

        ''' <summary>Elliptical arc about a centre in the XY-parallel plane.</summary>
        Public Sub New(center As Point3D, radiusX As Double, radiusY As Double, startAngle As Double, endAngle As Double, flag As Boolean)
            Me.New(Plane.XY, center, radiusX, radiusY, startAngle, endAngle, flag)
        End Sub

        Public Sub New(plane As Plane, center As Point3D, radiusX As Double, radiusY As Double, startAngle As Double, endAngle As Double, flag As Boolean)
            Me.Plane = ClonePlane(plane)
            Me.Center = ClonePoint(center)
            Me.RadiusX = radiusX : Me.RadiusY = radiusY
            Me.StartAngle = Math.Min(startAngle, endAngle) : Me.EndAngle = Math.Max(startAngle, endAngle)
        End Sub

        Public Function PointAt(angle As Double) As Point3D
            Return Center + Plane.AxisX * (RadiusX * Math.Cos(angle)) + Plane.AxisY * (RadiusY * Math.Sin(angle))
        End Function

        Public Property StartPoint As Point3D Implements ICurve.StartPoint
            Get
                Return PointAt(StartAngle)
            End Get
            Set(value As Point3D)
            End Set
        End Property

        Public Property EndPoint As Point3D Implements ICurve.EndPoint
            Get
                Return PointAt(EndAngle)
            End Get
            Set(value As Point3D)
            End Set
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return PolyLength(GetPointsByLength(128))
            End Get
        End Property

        Public Function GetPointsByLength(count As Integer) As Point3D() Implements ICurve.GetPointsByLength
            Dim n = Math.Max(2, count)
            Return Enumerable.Range(0, n).Select(Function(i) PointAt(StartAngle + (EndAngle - StartAngle) * i / (n - 1))).ToArray()
        End Function

        Public Function IntersectWith(other As ICurve) As Point3D() Implements ICurve.IntersectWith
            Return PolyIntersect(GetPointsByLength(64), Sample(other, 64))
        End Function

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {Center}
        End Function

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            Return GetPointsByLength(32)
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            Center = ClonePoint(Center)
        End Sub

        Private Sub ICurve_TransformBy(t As Transformation) Implements ICurve.TransformBy
            TransformBy(t)
        End Sub

        Private Sub ICurve_Translate(dx As Double, dy As Double, Optional dz As Double = 0) Implements ICurve.Translate
            Translate(dx, dy, dz)
        End Sub

        ''' <summary>Runs the arc the other way (the plane is flipped).</summary>
        Public Sub Reverse() Implements ICurve.Reverse
            Plane.AxisY = -Plane.AxisY : Plane.AxisZ = -Plane.AxisZ
            Dim s = StartAngle
            StartAngle = -EndAngle : EndAngle = -s
        End Sub

        Private Function ICurve_Clone() As Object Implements ICurve.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>A full ellipse.</summary>
    <Serializable>
    Public Class Ellipse
        Inherits EllipticalArc

        Public Sub New(plane As Plane, radiusX As Double, radiusY As Double)
            MyBase.New(plane, radiusX, radiusY, 0, 2 * Math.PI, False)
        End Sub

        Public Sub New(plane As Plane, center As Point3D, radiusX As Double, radiusY As Double)
            MyBase.New(plane, center, radiusX, radiusY, 0, 2 * Math.PI, False)
        End Sub
    End Class

    ''' <summary>A polyline through the given vertices.</summary>
    <Serializable>
    Public Class LinearPath
        Inherits Entity
        Implements ICurve

        Public Property Vertices As Point3D()

        Public Sub New()
            Vertices = New Point3D() {}
        End Sub

        Public Sub New(points As IEnumerable(Of Point3D))
            Vertices = points.Select(Function(p) ClonePoint(p)).ToArray()
        End Sub

        Public Sub New(ParamArray points As Point3D())
            Me.New(CType(points, IEnumerable(Of Point3D)))
        End Sub

        Public Sub New(points As IEnumerable(Of Point2D))
            Vertices = points.Select(Function(p) New Point3D(p.X, p.Y, 0)).ToArray()
        End Sub

        ''' <summary>A rectangle of the given width and height from the origin.</summary>
        Public Sub New(width As Double, height As Double)
            Me.New({New Point3D(0, 0, 0), New Point3D(width, 0, 0), New Point3D(width, height, 0), New Point3D(0, height, 0), New Point3D(0, 0, 0)})
        End Sub

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return Vertices.Length > 2 AndAlso Point3D.AreEqual(Vertices(0), Vertices(Vertices.Length - 1), 0.000000001)
            End Get
        End Property

        Public Property StartPoint As Point3D Implements ICurve.StartPoint
            Get
                Return If(Vertices.Length > 0, Vertices(0), Nothing)
            End Get
            Set(value As Point3D)
                If Vertices.Length > 0 Then Vertices(0) = ClonePoint(value)
            End Set
        End Property

        Public Property EndPoint As Point3D Implements ICurve.EndPoint
            Get
                Return If(Vertices.Length > 0, Vertices(Vertices.Length - 1), Nothing)
            End Get
            Set(value As Point3D)
                If Vertices.Length > 0 Then Vertices(Vertices.Length - 1) = ClonePoint(value)
            End Set
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return PolyLength(Vertices)
            End Get
        End Property

        Public Function GetPointsByLength(count As Integer) As Point3D() Implements ICurve.GetPointsByLength
            Return Vertices.Select(Function(p) ClonePoint(p)).ToArray()
        End Function

        Public Function IntersectWith(other As ICurve) As Point3D() Implements ICurve.IntersectWith
            Return PolyIntersect(Vertices, Sample(other, 64))
        End Function

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return Vertices
        End Function

        Protected Overrides Sub CopyMembers()
            Vertices = Vertices.Select(Function(p) ClonePoint(p)).ToArray()
        End Sub

        Private Sub ICurve_TransformBy(t As Transformation) Implements ICurve.TransformBy
            TransformBy(t)
        End Sub

        Private Sub ICurve_Translate(dx As Double, dy As Double, Optional dz As Double = 0) Implements ICurve.Translate
            Translate(dx, dy, dz)
        End Sub

        Public Sub Reverse() Implements ICurve.Reverse
            Array.Reverse(Vertices)
        End Sub

        Private Function ICurve_Clone() As Object Implements ICurve.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>A chain of curves.</summary>
    <Serializable>
    Public Class CompositeCurve
        Inherits Entity
        Implements ICurve

        Public Property CurveList As List(Of ICurve)

        Public Sub New()
            CurveList = New List(Of ICurve)
        End Sub

        Public Sub New(curves As IEnumerable(Of ICurve))
            CurveList = curves.Where(Function(c) c IsNot Nothing).Select(Function(c) CType(c.Clone(), ICurve)).ToList()
        End Sub

        Public Sub New(ParamArray curves As ICurve())
            Me.New(CType(curves, IEnumerable(Of ICurve)))
        End Sub

        Public Sub New(curves As IEnumerable(Of Entity))
            Me.New(curves.OfType(Of ICurve)())
        End Sub

        ''' <summary>
        ''' The sort flag is ignored here, so the curves keep the order they are given in; Eyeshot,
        ''' with sort set, reorders them into a connected chain.
        ''' </summary>
        Public Sub New(curves As IEnumerable(Of ICurve), sort As Boolean)
            Me.New(curves)
        End Sub

        Public Property StartPoint As Point3D Implements ICurve.StartPoint
            Get
                Return If(CurveList.Count > 0, CurveList(0).StartPoint, Nothing)
            End Get
            Set(value As Point3D)
                If CurveList.Count > 0 Then CurveList(0).StartPoint = value
            End Set
        End Property

        Public Property EndPoint As Point3D Implements ICurve.EndPoint
            Get
                Return If(CurveList.Count > 0, CurveList(CurveList.Count - 1).EndPoint, Nothing)
            End Get
            Set(value As Point3D)
                If CurveList.Count > 0 Then CurveList(CurveList.Count - 1).EndPoint = value
            End Set
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return CurveList.Sum(Function(c) c.Length)
            End Get
        End Property

        Public Function GetPointsByLength(count As Integer) As Point3D() Implements ICurve.GetPointsByLength
            Dim res As New List(Of Point3D)
            For Each c In CurveList
                Dim pts = c.GetPointsByLength(Math.Max(2, count \ Math.Max(1, CurveList.Count)))
                If res.Count > 0 AndAlso pts.Length > 0 AndAlso Point3D.AreEqual(res(res.Count - 1), pts(0), 0.000000001) Then
                    res.AddRange(pts.Skip(1))
                Else
                    res.AddRange(pts)
                End If
            Next
            Return res.ToArray()
        End Function

        Public Function IntersectWith(other As ICurve) As Point3D() Implements ICurve.IntersectWith
            Return PolyIntersect(GetPointsByLength(64 * Math.Max(1, CurveList.Count)), Sample(other, 64))
        End Function

        Public Overrides Sub TransformBy(t As Transformation)
            For Each c In CurveList
                c.TransformBy(t)
            Next
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            Return GetPointsByLength(32 * Math.Max(1, CurveList.Count))
        End Function

        Protected Overrides Sub CopyMembers()
            CurveList = CurveList.Select(Function(c) CType(c.Clone(), ICurve)).ToList()
        End Sub

        Private Sub ICurve_TransformBy(t As Transformation) Implements ICurve.TransformBy
            TransformBy(t)
        End Sub

        Private Sub ICurve_Translate(dx As Double, dy As Double, Optional dz As Double = 0) Implements ICurve.Translate
            Translate(dx, dy, dz)
        End Sub

        Public Sub Reverse() Implements ICurve.Reverse
            CurveList.Reverse()
            For Each c In CurveList
                c.Reverse()
            Next
        End Sub

        Private Function ICurve_Clone() As Object Implements ICurve.Clone
            Return Clone()
        End Function
    End Class

    ''' <summary>Base of bodies made from profiles: keeps sample points of their extent.</summary>
    <Serializable>
    Public MustInherit Class BodyEntity
        Inherits Entity

        Public Property Vertices As Point3D() = New Point3D() {}

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return Vertices
        End Function

        Protected Overrides Sub CopyMembers()
            Vertices = Vertices.Select(Function(p) ClonePoint(p)).ToArray()
        End Sub

        Friend Shared Function Extrude(pts As IEnumerable(Of Point3D), v As Vector3D) As Point3D()
            Dim l = pts.ToList()
            Return l.Select(Function(p) ClonePoint(p)).Concat(l.Select(Function(p) p + v)).ToArray()
        End Function

        Friend Shared Function Revolve(pts As IEnumerable(Of Point3D), startAngle As Double, deltaAngle As Double, axis As Vector3D, center As Point3D, Optional steps As Integer = 16) As Point3D()
            Dim res As New List(Of Point3D)
            Dim l = pts.ToList()
            For i = 0 To steps
                Dim t = New Rotation(startAngle + deltaAngle * i / steps, axis, center)
                res.AddRange(l.Select(Function(p) t.Apply(p)))
            Next
            Return res.ToArray()
        End Function
    End Class

    ''' <summary>A planar region bounded by contours (the first is the outer one).</summary>
    <Serializable>
    Public Class Region
        Inherits PlanarEntity

        Public Property ContourList As List(Of ICurve)

        Public Sub New()
            ContourList = New List(Of ICurve)
        End Sub

        Public Sub New(ParamArray contours As ICurve())
            Me.New(CType(contours, IEnumerable(Of ICurve)))
        End Sub

        Public Sub New(contours As IEnumerable(Of ICurve))
            ContourList = contours.Where(Function(c) c IsNot Nothing).Select(Function(c) CType(c.Clone(), ICurve)).ToList()
            Dim p = PlaneOf(ContourList)
            If p IsNot Nothing Then Plane = p
        End Sub

        Public Sub New(contours As IEnumerable(Of ICurve), plane As Plane)
            Me.New(contours)
            Me.Plane = ClonePlane(plane)
        End Sub

        Public Sub New(contour As ICurve, plane As Plane)
            Me.New({contour}, plane)
        End Sub

        Public Sub New(c1 As ICurve, c2 As ICurve, plane As Plane)
            Me.New({c1, c2}, plane)
        End Sub

        Public Sub New(curves As IEnumerable(Of Entity))
            Me.New(curves.OfType(Of ICurve)())
        End Sub

        Private Shared Function PlaneOf(curves As List(Of ICurve)) As Plane
            Dim planar = curves.OfType(Of PlanarEntity)().FirstOrDefault()
            If planar IsNot Nothing Then
                Return ClonePlane(planar.Plane)
            End If
            Dim pts = curves.SelectMany(Function(c) c.GetPointsByLength(8)).ToList()
            If pts.Count < 3 Then Return Nothing
            For i = 1 To pts.Count - 1
                For j = i + 1 To pts.Count - 1
                    Dim n = Vector3D.Cross(New Vector3D(pts(0), pts(i)), New Vector3D(pts(0), pts(j)))
                    If n.Length > 0.000000001 Then Return New Plane(pts(0), New Vector3D(pts(0), pts(i)), New Vector3D(pts(0), pts(j)))
                Next
            Next
            Return Nothing
        End Function

        Public Shared Function CreateRectangle(width As Double, height As Double, Optional centered As Boolean = False) As Region
            Return CreateRectangle(Plane.XY, width, height, centered)
        End Function

        ''' <summary>Rectangle with its corner (or centre) at x, y, turned by an angle (radians) about that point.</summary>
        Public Shared Function CreateRectangle(x As Double, y As Double, width As Double, height As Double, Optional rotation As Double = 0, Optional centered As Boolean = False) As Region
            Dim r = CreateRectangle(width, height, centered)
            If rotation <> 0 Then r.Rotate(rotation, Vector3D.AxisZ)
            r.Translate(x, y, 0)
            Return r
        End Function

        Public Shared Function CreateRectangle(plane As Plane, width As Double, height As Double, Optional centered As Boolean = False) As Region
            Dim x0 = If(centered, -width / 2, 0), y0 = If(centered, -height / 2, 0)
            Dim pts = {New Point2D(x0, y0), New Point2D(x0 + width, y0), New Point2D(x0 + width, y0 + height), New Point2D(x0, y0 + height), New Point2D(x0, y0)}
            Dim lp = New LinearPath(pts.Select(Function(p) plane.PointAt(p)))
            Return New Region(lp, plane)
        End Function

        ''' <summary>Rectangle in a plane with its corner (or centre) at plane coordinates x, y, turned by an angle (radians).</summary>
        Public Shared Function CreateRectangle(plane As Plane, x As Double, y As Double, width As Double, height As Double, Optional rotation As Double = 0, Optional centered As Boolean = False) As Region
            Dim r = CreateRectangle(width, height, centered)
            If rotation <> 0 Then r.Rotate(rotation, Vector3D.AxisZ)
            r.Translate(x, y, 0)
            r.TransformBy(New Transformation(plane.Origin, plane.AxisX, plane.AxisY, plane.AxisZ))
            Return r
        End Function

        Public Shared Function CreateCircle(radius As Double) As Region
            Return CreateCircle(Plane.XY, 0, 0, radius)
        End Function

        Public Shared Function CreateCircle(x As Double, y As Double, radius As Double) As Region
            Return CreateCircle(Plane.XY, x, y, radius)
        End Function

        Public Shared Function CreateCircle(plane As Plane, x As Double, y As Double, radius As Double) As Region
            Return New Region(New Circle(plane, New Point2D(x, y), radius), plane)
        End Function

        Public Shared Function CreateCircle(plane As Plane, center As Point2D, radius As Double) As Region
            Return New Region(New Circle(plane, center, radius), plane)
        End Function

        ''' <summary>
        ''' Overlap of two regions, in the first one's plane: every contour of one region is clipped
        ''' (Sutherland-Hodgman) by the other's outline, which must be a single convex contour; the
        ''' clipped holes stay holes. None when the regions share no area.
        ''' </summary>
        Public Shared Function Intersection(a As Region, b As Region) As Region()
            If a Is Nothing OrElse b Is Nothing Then Return New Region() {}
            Dim pl = a.Plane
            Dim Outlines = Function(r As Region) r.ContourList.Select(Function(c) Outline(c, pl)).ToList()
            Dim subject = Outlines(a), clip = Outlines(b)
            If Not IsConvex(clip) Then
                subject = clip
                clip = Outlines(a)
            End If
            If Not IsConvex(clip) Then Throw New NotSupportedException("Region.Intersection: neither region is one convex contour.")
            Dim parts = subject.Select(Function(c) ClipConvex(c, clip(0))).ToList()
            If NetArea(parts) <= 0.000000001 Then Return New Region() {}
            Return {New Region(parts.Where(Function(c) c.Count > 2).Select(Function(c) CType(New LinearPath(c.Concat({c(0)}).Select(Function(p) pl.PointAt(p))), ICurve)), pl)}
        End Function

        ''' <summary>A contour's points in plane coordinates, without the closing repeat of the first.</summary>
        Private Shared Function Outline(c As ICurve, pl As Plane) As List(Of Point2D)
            Dim pts = c.GetPointsByLength(256).Select(Function(p) pl.Project(p)).ToList()
            If pts.Count > 1 AndAlso Math.Abs(pts(0).X - pts.Last.X) < 0.000000001 AndAlso Math.Abs(pts(0).Y - pts.Last.Y) < 0.000000001 Then pts.RemoveAt(pts.Count - 1)
            Return pts
        End Function

        Private Shared Function IsConvex(contours As List(Of List(Of Point2D))) As Boolean
            If contours.Count <> 1 Then Return False
            Dim c = contours(0), n = c.Count
            Return Enumerable.Range(0, n).Select(Function(i) Turn(c(i), c((i + 1) Mod n), c((i + 2) Mod n))).Where(Function(t) Math.Abs(t) > 0.000000000001).Select(Function(t) Math.Sign(t)).Distinct().Count() <= 1
        End Function

        ''' <summary>Cross product of a→b and a→p: positive when p lies left of the line a→b.</summary>
        Private Shared Function Turn(a As Point2D, b As Point2D, p As Point2D) As Double
            Return (b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X)
        End Function

        Private Shared Function SignedArea(c As List(Of Point2D)) As Double
            Return Enumerable.Range(0, c.Count).Sum(Function(i) Turn(Point2D.Origin, c(i), c((i + 1) Mod c.Count))) / 2
        End Function

        ''' <summary>The outer contour's area less the holes'.</summary>
        Private Shared Function NetArea(contours As IEnumerable(Of List(Of Point2D))) As Double
            Return contours.Select(Function(c, i) If(i = 0, 1, -1) * Math.Abs(SignedArea(c))).Sum()
        End Function

        ''' <summary>The part of a polygon inside a convex polygon (Sutherland-Hodgman).</summary>
        Private Shared Function ClipConvex(subject As List(Of Point2D), clip As List(Of Point2D)) As List(Of Point2D)
            Dim s = Math.Sign(SignedArea(clip))
            If s = 0 Then Return New List(Of Point2D)
            Dim res = subject
            For i = 0 To clip.Count - 1
                Dim e0 = clip(i), e1 = clip((i + 1) Mod clip.Count)
                Dim input = res
                res = New List(Of Point2D)
                For k = 0 To input.Count - 1
                    Dim p = input(k), q = input((k + 1) Mod input.Count)
                    Dim sp = s * Turn(e0, e1, p), sq = s * Turn(e0, e1, q)
                    If sp >= 0 Then res.Add(p)
                    If (sp >= 0) <> (sq >= 0) Then res.Add(New Point2D(p.X + (q.X - p.X) * sp / (sp - sq), p.Y + (q.Y - p.Y) * sp / (sp - sq)))
                Next
            Next
            Return res
        End Function

        Friend Function ProfilePoints() As List(Of Point3D)
            Return ContourList.SelectMany(Function(c) c.GetPointsByLength(32)).ToList()
        End Function

        Public Function ExtrudeAsSolid(amount As Double, Optional tol As Double = 0.01) As Solid
            Return ExtrudeAsSolid(Plane.AxisZ * amount, tol)
        End Function

        Public Function ExtrudeAsSolid(direction As Vector3D, Optional tol As Double = 0.01) As Solid
            Return New Solid With {.Vertices = BodyEntity.Extrude(ProfilePoints(), direction), .Color = Color, .ColorMethod = ColorMethod, .LayerName = LayerName}
        End Function

        ''' <summary>Revolves the profile about an axis through a centre (default the origin); only sample points are kept.</summary>
        Public Function RevolveAsSolid(startAngle As Double, deltaAngle As Double, axis As Vector3D, Optional center As Point3D = Nothing, Optional slices As Integer = 32, Optional tol As Double = 0.01) As Solid
            Return New Solid With {.Vertices = BodyEntity.Revolve(ProfilePoints(), startAngle, deltaAngle, axis, If(center, Point3D.Origin))}
        End Function

        Public Function RevolveAsMesh(startAngle As Double, deltaAngle As Double, axis As Vector3D, center As Point3D, slices As Integer, tol As Double, Optional nature As Mesh.natureType = Mesh.natureType.Smooth) As Mesh
            Return New Mesh With {.Vertices = BodyEntity.Revolve(ProfilePoints(), startAngle, deltaAngle, axis, If(center, Point3D.Origin))}
        End Function

        Public Function SweepAsSolid(rail As ICurve, tol As Double, Optional method As sweepMethodType = sweepMethodType.FrenetSerret) As Solid
            Return Solid.SweepPoints(ProfilePoints(), rail)
        End Function

        Public Function ConvertToSolid(tol As Double) As Solid
            Return New Solid With {.Vertices = ProfilePoints().ToArray()}
        End Function

        Public Overrides Sub TransformBy(t As Transformation)
            For Each c In ContourList
                c.TransformBy(t)
            Next
            Plane.TransformBy(t)
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            Return ProfilePoints()
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            ContourList = ContourList.Select(Function(c) CType(c.Clone(), ICurve)).ToList()
        End Sub
    End Class

    ''' <summary>A solid body (sample points of its extent only).</summary>
    <Serializable>
    Public Class Solid
        Inherits BodyEntity

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The profile is copied to 32 points along the rail, each copy shifted by that point's
        ''' offset from the rail start but never turned to follow the rail, so the tolerance and
        ''' sweep method that callers pass play no part; Eyeshot orients the profile along the rail
        ''' by the chosen frame method.
        ''' </summary>
        Friend Shared Function SweepPoints(profile As IEnumerable(Of Point3D), rail As ICurve) As Solid
            Dim prof = profile.ToList()
            Dim res As New List(Of Point3D)(prof.Select(Function(p) ClonePoint(p)))
            If rail IsNot Nothing AndAlso rail.StartPoint IsNot Nothing Then
                For Each rp In rail.GetPointsByLength(32)
                    Dim v = New Vector3D(rail.StartPoint, rp)
                    res.AddRange(prof.Select(Function(p) p + v))
                Next
            End If
            Return New Solid With {.Vertices = res.ToArray()}
        End Function

        ''' <summary>Sweeps profile contours along a rail (the shape is only sampled).</summary>
        Public Shared Function Sweep(rail As ICurve, profile As IEnumerable(Of ICurve), Optional tol As Double = 0.01, Optional method As sweepMethodType = sweepMethodType.FrenetSerret) As Solid
            Return SweepPoints(profile.SelectMany(Function(c) c.GetPointsByLength(16)), rail)
        End Function

        Public Shared Function Sweep(rail As ICurve, profile As Region, Optional tol As Double = 0.01, Optional method As sweepMethodType = sweepMethodType.FrenetSerret, Optional flag As Boolean = False) As Solid
            Return SweepPoints(profile.ProfilePoints(), rail)
        End Function

        Public Shared Function Sweep(rail As ICurve, profile As ICurve, Optional tol As Double = 0.01, Optional method As sweepMethodType = sweepMethodType.FrenetSerret) As Solid
            Return SweepPoints(profile.GetPointsByLength(16), rail)
        End Function

        ''' <summary>Boolean removal is not computed; the solid is unchanged and no pieces are returned.</summary>
        Public Function ExtrudeRemove(region As Region, direction As Vector3D, tol As Double, Optional ByRef pieces As Solid() = Nothing) As Boolean
            pieces = Nothing
            Return True
        End Function

        Public Function ExtrudeRemove(region As Region, amount As Double, tol As Double, Optional ByRef pieces As Solid() = Nothing) As Boolean
            pieces = Nothing
            Return True
        End Function

        ''' <summary>
        ''' Like the overloads above, this leaves the solid as it is and reports success; in Eyeshot
        ''' the region is cut out of the solid.
        ''' </summary>
        Public Function ExtrudeRemove(region As Region, direction As Vector3D, tol As Double, throughAll As Boolean) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' This returns True without removing anything and clears pieces; Eyeshot subtracts the
        ''' revolved region from the solid and can hand back the resulting pieces.
        ''' </summary>
        Public Function RevolveRemove(region As Region, startAngle As Double, deltaAngle As Double, axis As Vector3D, center As Point3D, slices As Integer, tol As Double, Optional ByRef pieces As Solid() = Nothing) As Boolean
            pieces = Nothing
            Return True
        End Function

    End Class

    ''' <summary>A surface (sample points only).</summary>
    <Serializable>
    Public Class Surface
        Inherits BodyEntity
    End Class

    ''' <summary>A mesh edge: the indices of its two vertices.</summary>
    Public Structure IndexLine
        Public V1 As Integer
        Public V2 As Integer
    End Structure

    ''' <summary>A triangle mesh (vertices kept; no triangulation is built).</summary>
    <Serializable>
    Public Class Mesh
        Inherits BodyEntity

        Public Enum natureType
            Plain = 0
            Smooth = 1
            RichPlain = 2
            RichSmooth = 3
            ColorPlain = 4
            ColorSmooth = 5
            MulticolorPlain = 6
            MulticolorSmooth = 7
        End Enum

        Public Enum edgeStyleType
            None = 0
            Free = 1
            Sharp = 2
            Smooth = 3
        End Enum

        Public Property MeshNature As natureType = natureType.Plain
        Public Property EdgeStyle As edgeStyleType = edgeStyleType.Sharp
        Public Property Edges As IndexLine() = New IndexLine() {}

        Public Sub New()
        End Sub

        Public Sub New(vertices As IEnumerable(Of Point3D), nature As natureType)
            Me.Vertices = vertices.Select(Function(p) ClonePoint(p)).ToArray()
            MeshNature = nature
        End Sub

        ''' <summary>Arrow from a point along a direction: shaft (radius, length) and head (radius, length).</summary>
        Public Shared Function CreateArrow(start As Point3D, direction As Vector3D, shaftRadius As Double, shaftLength As Double,
                                           headRadius As Double, headLength As Double, slices As Integer,
                                           nature As natureType, edgeStyle As edgeStyleType) As Mesh
            ' Only six points are kept: the start, the tip at shaft plus head length along the
            ' unit direction, and four points at the start on a ring of the larger of the two
            ' radii. Slices are ignored, while Eyeshot builds faces for both the shaft and the
            ' head.
            Dim d = CType(direction.Clone(), Vector3D)
            d.Normalize()
            Dim tip = start + d * (shaftLength + headLength)
            Dim r = Math.Max(shaftRadius, headRadius)
            Dim pl = New Plane(start, d)
            Dim pts As New List(Of Point3D) From {ClonePoint(start), tip}
            For Each s In {-1, 1}
                pts.Add(start + pl.AxisX * (r * s)) : pts.Add(start + pl.AxisY * (r * s))
            Next
            Return New Mesh(pts, nature) With {.EdgeStyle = edgeStyle}
        End Function

        Public Shared Function CreateSphere(radius As Double, slices As Integer, stacks As Integer, Optional nature As natureType = natureType.Smooth) As Mesh
            ' Only two opposite corners of the sphere's bounding cube are kept, for example
            ' (-2,-2,-2) and (2,2,2) for radius 2, and slices and stacks are ignored; Eyeshot
            ' returns a triangulated sphere about the origin.
            Return New Mesh({New Point3D(-radius, -radius, -radius), New Point3D(radius, radius, radius)}, nature)
        End Function

        ''' <summary>Helical spring about the Z axis.</summary>
        Public Shared Function CreateSpring(radius As Double, wireRadius As Double, slices As Integer, stacks As Integer,
                                            pitch As Double, turns As Double, capStart As Boolean, capEnd As Boolean,
                                            nature As natureType) As Mesh
            ' Only two box corners are kept, made from the radius, wire radius, pitch and turns.
            ' For example, radius 10, wire radius 1, pitch 5 and 4 turns give (-11,-11,-1) and
            ' (11,11,21). Slices, stacks and caps are ignored, while Eyeshot builds the coiled
            ' tube as a mesh.
            Dim r = radius + wireRadius, h = pitch * turns
            Return New Mesh({New Point3D(-r, -r, -wireRadius), New Point3D(r, r, h + wireRadius)}, nature)
        End Function

    End Class

    ''' <summary>A round bar between two points.</summary>
    <Serializable>
    Public Class Bar
        Inherits Entity

        Public Property StartPoint As Point3D
        Public Property EndPoint As Point3D
        Public Property Diameter As Double
        Public Property Slices As Integer

        Public Sub New(p1 As Point3D, p2 As Point3D, diameter As Double, slices As Integer)
            StartPoint = ClonePoint(p1) : EndPoint = ClonePoint(p2)
            Me.Diameter = diameter : Me.Slices = slices
        End Sub

        Public Sub New(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double, diameter As Double, slices As Integer)
            Me.New(New Point3D(x1, y1, z1), New Point3D(x2, y2, z2), diameter, slices)
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Point3D.Distance(StartPoint, EndPoint)
            End Get
        End Property

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {StartPoint, EndPoint}
        End Function

        Protected Overrides Sub CopyMembers()
            StartPoint = ClonePoint(StartPoint) : EndPoint = ClonePoint(EndPoint)
        End Sub
    End Class

    ''' <summary>Text in a plane.</summary>
    <Serializable>
    Public Class Text
        Inherits PlanarEntity

        Public Enum alignmentType
            TopLeft = 0
            TopCenter = 1
            TopRight = 2
            MiddleLeft = 3
            MiddleCenter = 4
            MiddleRight = 5
            BaselineLeft = 6
            BaselineCenter = 7
            BaselineRight = 8
            BottomLeft = 9
            BottomCenter = 10
            BottomRight = 11
        End Enum

        Public Property TextString As String
        Public Property Height As Double
        Public Property Alignment As alignmentType = alignmentType.BaselineLeft

        Public Property InsertionPoint As Point3D
            Get
                Return Plane.Origin
            End Get
            Set(value As Point3D)
                Plane.Origin = ClonePoint(value)
            End Set
        End Property

        Public Sub New(plane As Plane, text As String, height As Double, Optional alignment As alignmentType = alignmentType.BaselineLeft)
            Me.Plane = ClonePlane(plane)
            TextString = text : Me.Height = height : Me.Alignment = alignment
        End Sub

        Public Sub New(plane As Plane, insPoint As Point3D, text As String, height As Double, Optional alignment As alignmentType = alignmentType.BaselineLeft)
            Me.New(plane, text, height, alignment)
            InsertionPoint = insPoint
        End Sub

        ''' <summary>Copy constructor.</summary>
        Public Sub New(another As Text)
            Me.New(another.Plane, another.TextString, another.Height, another.Alignment)
            LayerName = another.LayerName : Color = another.Color : ColorMethod = another.ColorMethod
            Visible = another.Visible
        End Sub

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            ' The width is guessed as 0.6 times the height for each character, so 5 characters at
            ' height 2 give a width of 6 and an empty or null string gives 0. The real class sizes
            ' text from its font, so boxes here can differ from Eyeshot's.
            Dim w = Height * If(TextString, "").Length * 0.6
            Return {ClonePoint(Plane.Origin), Plane.Origin + Plane.AxisX * w + Plane.AxisY * Height}
        End Function
    End Class

    ''' <summary>Base of the dimensions: plane, text, arrow and text sizes, the dimension line position.</summary>
    <Serializable>
    Public MustInherit Class Dimension
        Inherits Text

        Public Property DimLinePosition As Point3D
        Public Property ArrowheadSize As Double
        Public Property TextOverride As String
        Public Property TextPrefix As String
        Public Property TextSuffix As String

        Protected Sub New(plane As Plane, dimLinePos As Point3D, textHeight As Double)
            MyBase.New(plane, "", textHeight, alignmentType.MiddleCenter)
            DimLinePosition = ClonePoint(dimLinePos)
            ArrowheadSize = textHeight
        End Sub

        ''' <summary>The measured value (before text overrides).</summary>
        Public MustOverride ReadOnly Property Value As Double

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {DimLinePosition}
        End Function

        Protected Overrides Function ExtentPoints() As IEnumerable(Of Point3D)
            Return StoredPoints()
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            DimLinePosition = ClonePoint(DimLinePosition)
        End Sub
    End Class

    ''' <summary>A linear dimension between two extension-line points.</summary>
    <Serializable>
    Public Class LinearDim
        Inherits Dimension

        Public Property ExtLine1 As Point3D
        Public Property ExtLine2 As Point3D

        Public Sub New(plane As Plane, ext1 As Point3D, ext2 As Point3D, dimLinePos As Point3D, textHeight As Double)
            MyBase.New(plane, dimLinePos, textHeight)
            ExtLine1 = ClonePoint(ext1) : ExtLine2 = ClonePoint(ext2)
        End Sub

        ''' <summary>Distance measured along the plane's X axis.</summary>
        Public Overrides ReadOnly Property Value As Double
            Get
                Return Math.Abs(Vector3D.Dot(New Vector3D(ExtLine1, ExtLine2), Plane.AxisX))
            End Get
        End Property

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {ExtLine1, ExtLine2, DimLinePosition}
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            ExtLine1 = ClonePoint(ExtLine1) : ExtLine2 = ClonePoint(ExtLine2)
        End Sub
    End Class

    ''' <summary>A radius dimension of an arc or circle.</summary>
    <Serializable>
    Public Class RadialDim
        Inherits Dimension

        Public Property Center As Point3D
        Public Property Radius As Double

        Public Sub New(arc As Arc, dimLinePos As Point3D, textHeight As Double)
            MyBase.New(arc.Plane, dimLinePos, textHeight)
            Center = ClonePoint(arc.Center) : Radius = arc.Radius
        End Sub

        Public Overrides ReadOnly Property Value As Double
            Get
                Return Radius
            End Get
        End Property

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {Center, DimLinePosition}
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            Center = ClonePoint(Center)
        End Sub
    End Class

    ''' <summary>A diameter dimension of a circle.</summary>
    <Serializable>
    Public Class DiametricDim
        Inherits RadialDim

        Public Sub New(arc As Arc, dimLinePos As Point3D, textHeight As Double)
            MyBase.New(arc, dimLinePos, textHeight)
        End Sub

        Public Overrides ReadOnly Property Value As Double
            Get
                Return 2 * Radius
            End Get
        End Property
    End Class

    ''' <summary>An angular dimension (angle at the plane origin between two points, radians).</summary>
    <Serializable>
    Public Class AngularDim
        Inherits Dimension

        Public Property StartPoint As Point3D
        Public Property EndPoint As Point3D

        Public Sub New(plane As Plane, startPt As Point3D, endPt As Point3D, dimLinePos As Point3D, textHeight As Double)
            MyBase.New(plane, dimLinePos, textHeight)
            StartPoint = ClonePoint(startPt) : EndPoint = ClonePoint(endPt)
        End Sub

        Public Overrides ReadOnly Property Value As Double
            Get
                Return Vector3D.AngleBetween(New Vector3D(Plane.Origin, StartPoint), New Vector3D(Plane.Origin, EndPoint))
            End Get
        End Property

        Protected Overrides Function StoredPoints() As IEnumerable(Of Point3D)
            Return {StartPoint, EndPoint, DimLinePosition}
        End Function

        Protected Overrides Sub CopyMembers()
            MyBase.CopyMembers()
            StartPoint = ClonePoint(StartPoint) : EndPoint = ClonePoint(EndPoint)
        End Sub
    End Class

End Namespace

Namespace devDept.Geometry

    Partial Public NotInheritable Class Utility
        ''' <summary>Extent of a point cloud's hull as a mesh (only the points are kept; no hull is built).</summary>
        Public Shared Function ConvexHull(points As IList(Of Point3D), tol As Double, flag1 As Boolean, flag2 As Boolean) As devDept.Eyeshot.Entities.Mesh
            Return New devDept.Eyeshot.Entities.Mesh(points, devDept.Eyeshot.Entities.Mesh.natureType.Plain)
        End Function
    End Class

    ''' <summary>Triangle helpers.</summary>
    Public NotInheritable Class Triangle
        Private Sub New()
        End Sub

        Public Shared Function Area(a As Point3D, b As Point3D, c As Point3D) As Double
            Return Vector3D.Cross(New Vector3D(a, b), New Vector3D(a, c)).Length / 2
        End Function

        Public Shared Function Centroid(a As Point3D, b As Point3D, c As Point3D) As Point3D
            Return New Point3D((a.X + b.X + c.X) / 3, (a.Y + b.Y + c.Y) / 3, (a.Z + b.Z + c.Z) / 3)
        End Function
    End Class

End Namespace
