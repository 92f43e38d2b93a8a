' Stand-in for devDept Eyeshot (CAD control and renderer, not to be had here): namespace devDept.Geometry.
' The geometry types do real arithmetic: points and vectors (sums, dot and cross products, normalising,
' angles), planes with their axes and equation, 4x4 transformations (translation, rotation about an axis,
' scaling, mirror), segments and a few helpers. Members are only those the suite calls.
Option Strict Off
Imports System.Collections.Generic
Imports System.Linq

Namespace devDept.Geometry

    ''' <summary>A point in the plane (base of Point3D).</summary>
    <Serializable>
    Public Class Point2D
        Implements ICloneable

        Public Property X As Double
        Public Property Y As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub

        Public Shared ReadOnly Property Origin As Point2D
            Get
                Return New Point2D(0, 0)
            End Get
        End Property

        Default Public Property Item(index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return X
                    Case 1 : Return Y
                    Case Else : Return GetZ()
                End Select
            End Get
            Set(value As Double)
                Select Case index
                    Case 0 : X = value
                    Case 1 : Y = value
                    Case Else : SetZ(value)
                End Select
            End Set
        End Property

        Protected Overridable Function GetZ() As Double
            Return 0
        End Function

        Protected Overridable Sub SetZ(value As Double)
        End Sub

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Return New Point2D(X, Y)
        End Function

        Public Function DistanceTo(other As Point2D) As Double
            Return Distance(Me, other)
        End Function

        Public Shared Function Distance(a As Point2D, b As Point2D) As Double
            Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
        End Function

        Public Shared Function MidPoint(a As Point2D, b As Point2D) As Point2D
            Return New Point2D((a.X + b.X) / 2, (a.Y + b.Y) / 2)
        End Function

        Public Overridable Function ToPoint3D() As Point3D
            Return New Point3D(X, Y, 0)
        End Function

        Public Shared Operator +(a As Point2D, b As Point2D) As Point2D
            Return New Point2D(a.X + b.X, a.Y + b.Y)
        End Operator

        Public Shared Operator -(a As Point2D, b As Point2D) As Point2D
            Return New Point2D(a.X - b.X, a.Y - b.Y)
        End Operator

        Public Shared Operator +(a As Point2D, v As Vector2D) As Point2D
            Return New Point2D(a.X + v.X, a.Y + v.Y)
        End Operator

        Public Shared Operator -(a As Point2D, v As Vector2D) As Point2D
            Return New Point2D(a.X - v.X, a.Y - v.Y)
        End Operator

        Public Shared Operator -(a As Point2D) As Point2D
            Return New Point2D(-a.X, -a.Y)
        End Operator

        Public Shared Operator *(a As Point2D, s As Double) As Point2D
            Return New Point2D(a.X * s, a.Y * s)
        End Operator

        Public Shared Operator *(s As Double, a As Point2D) As Point2D
            Return New Point2D(a.X * s, a.Y * s)
        End Operator

        Public Shared Operator /(a As Point2D, s As Double) As Point2D
            Return New Point2D(a.X / s, a.Y / s)
        End Operator

        Public Shared Operator =(a As Point2D, b As Point2D) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is Nothing AndAlso b Is Nothing
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.GetZ() = b.GetZ()
        End Operator

        Public Shared Operator <>(a As Point2D, b As Point2D) As Boolean
            Return Not (a = b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim p = TryCast(obj, Point2D)
            Return p IsNot Nothing AndAlso Me = p
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return X.GetHashCode() Xor (Y.GetHashCode() << 2) Xor (GetZ().GetHashCode() << 4)
        End Function

        Public Overrides Function ToString() As String
            Return $"{X}, {Y}"
        End Function
    End Class

    ''' <summary>A vector in the plane.</summary>
    <Serializable>
    Public Class Vector2D
        Implements ICloneable

        Public Property X As Double
        Public Property Y As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub

        Public Sub New(fromPt As Point2D, toPt As Point2D)
            Me.New(toPt.X - fromPt.X, toPt.Y - fromPt.Y)
        End Sub

        Public Shared ReadOnly Property AxisX As Vector2D
            Get
                Return New Vector2D(1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property AxisY As Vector2D
            Get
                Return New Vector2D(0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property

        ''' <summary>Scales the vector to unit length; False when it is zero.</summary>
        Public Function Normalize() As Boolean
            Dim l = Length
            If l = 0 Then Return False
            X /= l : Y /= l
            Return True
        End Function

        Public Shared Function Dot(a As Vector2D, b As Vector2D) As Double
            Return a.X * b.X + a.Y * b.Y
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Vector2D(X, Y)
        End Function

        Public Shared Operator +(a As Vector2D, b As Vector2D) As Vector2D
            Return New Vector2D(a.X + b.X, a.Y + b.Y)
        End Operator

        Public Shared Operator -(a As Vector2D, b As Vector2D) As Vector2D
            Return New Vector2D(a.X - b.X, a.Y - b.Y)
        End Operator

        Public Shared Operator -(a As Vector2D) As Vector2D
            Return New Vector2D(-a.X, -a.Y)
        End Operator

        Public Shared Operator *(a As Vector2D, s As Double) As Vector2D
            Return New Vector2D(a.X * s, a.Y * s)
        End Operator

        Public Shared Operator *(s As Double, a As Vector2D) As Vector2D
            Return New Vector2D(a.X * s, a.Y * s)
        End Operator

        Public Shared Operator /(a As Vector2D, s As Double) As Vector2D
            Return New Vector2D(a.X / s, a.Y / s)
        End Operator

        Public Overrides Function ToString() As String
            Return $"{X}, {Y}"
        End Function
    End Class

    ''' <summary>A point in space.</summary>
    <Serializable>
    Public Class Point3D
        Inherits Point2D

        Public Property Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double)
            MyBase.New(x, y)
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            MyBase.New(x, y)
            Me.Z = z
        End Sub

        Public Sub New(coords As Double())
            Me.New(coords(0), coords(1), If(coords.Length > 2, coords(2), 0))
        End Sub

        Protected Overrides Function GetZ() As Double
            Return Z
        End Function

        Protected Overrides Sub SetZ(value As Double)
            Z = value
        End Sub

        Public Shared Shadows ReadOnly Property Origin As Point3D
            Get
                Return New Point3D(0, 0, 0)
            End Get
        End Property

        Public Overrides Function Clone() As Object
            Return New Point3D(X, Y, Z)
        End Function

        Public Overrides Function ToPoint3D() As Point3D
            Return New Point3D(X, Y, Z)
        End Function

        Public Function AsVector() As Vector3D
            Return New Vector3D(X, Y, Z)
        End Function

        Public Overloads Function DistanceTo(other As Point3D) As Double
            Return Distance(Me, other)
        End Function

        Public Overloads Shared Function Distance(a As Point3D, b As Point3D) As Double
            Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2 + (a.Z - b.Z) ^ 2)
        End Function

        Public Overloads Shared Function MidPoint(a As Point3D, b As Point3D) As Point3D
            Return New Point3D((a.X + b.X) / 2, (a.Y + b.Y) / 2, (a.Z + b.Z) / 2)
        End Function

        ''' <summary>Equal within the given tolerance on every coordinate.</summary>
        Public Overloads Shared Function AreEqual(a As Point3D, b As Point3D, Optional tol As Double = 0.0000000001) As Boolean
            Return Math.Abs(a.X - b.X) <= tol AndAlso Math.Abs(a.Y - b.Y) <= tol AndAlso Math.Abs(a.Z - b.Z) <= tol
        End Function

        Public Overridable Sub TransformBy(t As Transformation)
            Dim p = t.Apply(X, Y, Z, 1)
            X = p(0) : Y = p(1) : Z = p(2)
        End Sub

        Public Sub Translate(dx As Double, dy As Double, Optional dz As Double = 0)
            X += dx : Y += dy : Z += dz
        End Sub

        Public Sub Translate(v As Vector3D)
            Translate(v.X, v.Y, v.Z)
        End Sub

        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function

        Public Shared Overloads Operator +(a As Point3D, b As Point3D) As Point3D
            Return New Point3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Overloads Operator +(a As Point3D, b As Vector3D) As Point3D
            Return New Point3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Overloads Operator -(a As Point3D, b As Point3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Overloads Operator -(a As Point3D, b As Vector3D) As Point3D
            Return New Point3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Overloads Operator -(a As Point3D) As Point3D
            Return New Point3D(-a.X, -a.Y, -a.Z)
        End Operator

        Public Shared Overloads Operator *(a As Point3D, s As Double) As Point3D
            Return New Point3D(a.X * s, a.Y * s, a.Z * s)
        End Operator

        Public Shared Overloads Operator *(s As Double, a As Point3D) As Point3D
            Return New Point3D(a.X * s, a.Y * s, a.Z * s)
        End Operator

        Public Shared Overloads Operator /(a As Point3D, s As Double) As Point3D
            Return New Point3D(a.X / s, a.Y / s, a.Z / s)
        End Operator

        Public Overrides Function ToString() As String
            Return $"{X}, {Y}, {Z}"
        End Function
    End Class

    ''' <summary>A vector in space.</summary>
    <Serializable>
    Public Class Vector3D
        Inherits Point3D

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            MyBase.New(x, y, z)
        End Sub

        Public Sub New(x As Double, y As Double)
            MyBase.New(x, y, 0)
        End Sub

        ''' <summary>The vector from one point to another.</summary>
        Public Sub New(fromPt As Point3D, toPt As Point3D)
            MyBase.New(toPt.X - fromPt.X, toPt.Y - fromPt.Y, toPt.Z - fromPt.Z)
        End Sub

        Public Sub New(p As Point3D)
            MyBase.New(p.X, p.Y, p.Z)
        End Sub

        ''' <summary>The unit normal of the plane through three points ((p2 - p1) x (p3 - p1)).</summary>
        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Dim n = Cross(New Vector3D(p1, p2), New Vector3D(p1, p3))
            n.Normalize()
            X = n.X : Y = n.Y : Z = n.Z
        End Sub


        Public Shared ReadOnly Property AxisX As Vector3D
            Get
                Return New Vector3D(1, 0, 0)
            End Get
        End Property

        Public Shared ReadOnly Property AxisY As Vector3D
            Get
                Return New Vector3D(0, 1, 0)
            End Get
        End Property

        Public Shared ReadOnly Property AxisZ As Vector3D
            Get
                Return New Vector3D(0, 0, 1)
            End Get
        End Property

        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public ReadOnly Property LengthSquared As Double
            Get
                Return X * X + Y * Y + Z * Z
            End Get
        End Property

        ''' <summary>Scales the vector to unit length; False when it is zero.</summary>
        Public Function Normalize() As Boolean
            Dim l = Length
            If l = 0 Then Return False
            X /= l : Y /= l : Z /= l
            Return True
        End Function

        Public Shared Function Cross(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        Public Shared Function Dot(a As Point3D, b As Point3D) As Double
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function

        ''' <summary>Angle in radians (0 to pi) between two vectors.</summary>
        Public Shared Function AngleBetween(a As Vector3D, b As Vector3D) As Double
            Dim la = a.Length, lb = b.Length
            If la = 0 OrElse lb = 0 Then Return 0
            Dim c = Dot(a, b) / (la * lb)
            If c > 1 Then c = 1
            If c < -1 Then c = -1
            Return Math.Acos(c)
        End Function

        Public Shared Function AreParallel(a As Vector3D, b As Vector3D, Optional tol As Double = 0.0000000001) As Boolean
            Dim la = a.Length, lb = b.Length
            If la = 0 OrElse lb = 0 Then Return True
            Return Cross(a, b).Length / (la * lb) <= tol
        End Function

        Public Shared Function Subtract(a As Point3D, b As Point3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Function

        ''' <summary>Vectors ignore the translation part of a transformation.</summary>
        Public Overrides Sub TransformBy(t As Transformation)
            Dim p = t.Apply(X, Y, Z, 0)
            X = p(0) : Y = p(1) : Z = p(2)
        End Sub

        Public Overrides Function Clone() As Object
            Return New Vector3D(X, Y, Z)
        End Function

        Public Shared Overloads Operator +(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Overloads Operator -(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Overloads Operator -(a As Vector3D) As Vector3D
            Return New Vector3D(-a.X, -a.Y, -a.Z)
        End Operator

        Public Shared Overloads Operator *(a As Vector3D, s As Double) As Vector3D
            Return New Vector3D(a.X * s, a.Y * s, a.Z * s)
        End Operator

        Public Shared Overloads Operator *(s As Double, a As Vector3D) As Vector3D
            Return New Vector3D(a.X * s, a.Y * s, a.Z * s)
        End Operator

        Public Shared Overloads Operator /(a As Vector3D, s As Double) As Vector3D
            Return New Vector3D(a.X / s, a.Y / s, a.Z / s)
        End Operator
    End Class

    ''' <summary>Size of a bounding box.</summary>
    <Serializable>
    Public Class Size3D
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public ReadOnly Property Max As Double
            Get
                Return Math.Max(X, Math.Max(Y, Z))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return $"{X}, {Y}, {Z}"
        End Function
    End Class

    ''' <summary>Plane equation X*x + Y*y + Z*z + D = 0 (X, Y, Z: the unit normal).</summary>
    <Serializable>
    Public Class PlaneEquation
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property D As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, z As Double, d As Double)
            Me.X = x : Me.Y = y : Me.Z = z : Me.D = d
        End Sub

        Public Sub New(origin As Point3D, normal As Vector3D)
            Dim n = New Vector3D(normal.X, normal.Y, normal.Z)
            n.Normalize()
            X = n.X : Y = n.Y : Z = n.Z
            D = -(X * origin.X + Y * origin.Y + Z * origin.Z)
        End Sub

        Public ReadOnly Property Normal As Vector3D
            Get
                Return New Vector3D(X, Y, Z)
            End Get
        End Property
    End Class

    ''' <summary>A plane: origin and orthonormal axes (AxisZ is the normal).</summary>
    <Serializable>
    Public Class Plane
        Implements ICloneable

        Public Property Origin As Point3D = New Point3D(0, 0, 0)
        Public Property AxisX As Vector3D = New Vector3D(1, 0, 0)
        Public Property AxisY As Vector3D = New Vector3D(0, 1, 0)
        Public Property AxisZ As Vector3D = New Vector3D(0, 0, 1)

        Public Sub New()
        End Sub

        ''' <summary>Plane through a point with the given normal.</summary>
        Public Sub New(origin As Point3D, normal As Vector3D)
            Me.Origin = origin.ToPoint3D()
            Dim n = New Vector3D(normal.X, normal.Y, normal.Z)
            n.Normalize()
            ' An X axis perpendicular to the normal: the world axis least aligned with it.
            Dim helper As Vector3D
            If Math.Abs(n.X) <= Math.Abs(n.Y) AndAlso Math.Abs(n.X) <= Math.Abs(n.Z) Then
                helper = Vector3D.AxisX
            ElseIf Math.Abs(n.Y) <= Math.Abs(n.Z) Then
                helper = Vector3D.AxisY
            Else
                helper = Vector3D.AxisZ
            End If
            Dim y = Vector3D.Cross(n, helper)
            y.Normalize()
            Dim x = Vector3D.Cross(y, n)
            x.Normalize()
            AxisX = x : AxisY = y : AxisZ = n
        End Sub

        ''' <summary>Plane through a point spanned by two directions (the second is made perpendicular).</summary>
        Public Sub New(origin As Point3D, xAxis As Vector3D, yAxis As Vector3D)
            Me.Origin = origin.ToPoint3D()
            SetAxes(xAxis, yAxis)
        End Sub

        ''' <summary>Plane through three points: origin, a point on the X axis, a point in the XY quadrant.</summary>
        Public Sub New(p1 As Point3D, p2 As Point3D, p3 As Point3D)
            Me.Origin = p1.ToPoint3D()
            SetAxes(New Vector3D(p1, p2), New Vector3D(p1, p3))
        End Sub

        ''' <summary>Plane from an equation.</summary>
        Public Sub New(eq As PlaneEquation)
            Me.New(New Point3D(-eq.X * eq.D, -eq.Y * eq.D, -eq.Z * eq.D) / Math.Max(eq.X * eq.X + eq.Y * eq.Y + eq.Z * eq.Z, Double.Epsilon), eq.Normal)
        End Sub

        Private Sub SetAxes(xAxis As Vector3D, yAxis As Vector3D)
            Dim x = New Vector3D(xAxis.X, xAxis.Y, xAxis.Z)
            x.Normalize()
            Dim z = Vector3D.Cross(xAxis, yAxis)
            z.Normalize()
            Dim y = Vector3D.Cross(z, x)
            y.Normalize()
            AxisX = x : AxisY = y : AxisZ = z
        End Sub

        Private Shared Function Make(x As Vector3D, y As Vector3D) As Plane
            Dim p As New Plane
            p.Origin = New Point3D(0, 0, 0)
            p.SetAxes(x, y)
            Return p
        End Function

        Public Shared ReadOnly Property XY As Plane
            Get
                Return Make(Vector3D.AxisX, Vector3D.AxisY)
            End Get
        End Property

        Public Shared ReadOnly Property YX As Plane
            Get
                Return Make(Vector3D.AxisY, Vector3D.AxisX)
            End Get
        End Property

        Public Shared ReadOnly Property XZ As Plane
            Get
                Return Make(Vector3D.AxisX, Vector3D.AxisZ)
            End Get
        End Property

        Public Shared ReadOnly Property ZX As Plane
            Get
                Return Make(Vector3D.AxisZ, Vector3D.AxisX)
            End Get
        End Property

        Public Shared ReadOnly Property YZ As Plane
            Get
                Return Make(Vector3D.AxisY, Vector3D.AxisZ)
            End Get
        End Property

        Public Shared ReadOnly Property ZY As Plane
            Get
                Return Make(Vector3D.AxisZ, Vector3D.AxisY)
            End Get
        End Property

        Public ReadOnly Property Normal As Vector3D
            Get
                Return AxisZ
            End Get
        End Property

        Public ReadOnly Property Equation As PlaneEquation
            Get
                Return New PlaneEquation(Origin, AxisZ)
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return AxisX IsNot Nothing AndAlso AxisY IsNot Nothing AndAlso AxisZ IsNot Nothing AndAlso
                    AxisX.Length > 0.000000001 AndAlso AxisY.Length > 0.000000001 AndAlso AxisZ.Length > 0.000000001 AndAlso
                    Not Double.IsNaN(AxisZ.X + AxisZ.Y + AxisZ.Z)
            End Get
        End Property

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Plane With {.Origin = Origin.ToPoint3D(), .AxisX = CType(AxisX.Clone(), Vector3D),
                                   .AxisY = CType(AxisY.Clone(), Vector3D), .AxisZ = CType(AxisZ.Clone(), Vector3D)}
        End Function

        Public Sub TransformBy(t As Transformation)
            Origin.TransformBy(t)
            AxisX.TransformBy(t) : AxisY.TransformBy(t) : AxisZ.TransformBy(t)
            AxisX.Normalize() : AxisY.Normalize() : AxisZ.Normalize()
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D)
            TransformBy(New Rotation(angleInRadians, axis))
        End Sub

        Public Sub Rotate(angleInRadians As Double, axis As Vector3D, center As Point3D)
            TransformBy(New Rotation(angleInRadians, axis, center))
        End Sub

        Public Sub Translate(dx As Double, dy As Double, Optional dz As Double = 0)
            Origin = New Point3D(Origin.X + dx, Origin.Y + dy, Origin.Z + dz)
        End Sub

        Public Sub Translate(v As Vector3D)
            Translate(v.X, v.Y, v.Z)
        End Sub

        ''' <summary>Plane coordinates (along AxisX, AxisY) of a point.</summary>
        Public Function Project(p As Point3D) As Point2D
            Dim v = New Vector3D(Origin, p)
            Return New Point2D(Vector3D.Dot(v, AxisX), Vector3D.Dot(v, AxisY))
        End Function

        ''' <summary>World point of plane coordinates.</summary>
        Public Function PointAt(p As Point2D) As Point3D
            Return PointAt(p.X, p.Y)
        End Function

        Public Function PointAt(u As Double, v As Double) As Point3D
            Return Origin + AxisX * u + AxisY * v
        End Function

        ''' <summary>Same origin and axes (within 1e-9).</summary>
        Public Shared Operator =(a As Plane, b As Plane) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is Nothing AndAlso b Is Nothing
            Return Point3D.AreEqual(a.Origin, b.Origin, 0.000000001) AndAlso Point3D.AreEqual(a.AxisX, b.AxisX, 0.000000001) AndAlso
                Point3D.AreEqual(a.AxisY, b.AxisY, 0.000000001) AndAlso Point3D.AreEqual(a.AxisZ, b.AxisZ, 0.000000001)
        End Operator

        Public Shared Operator <>(a As Plane, b As Plane) As Boolean
            Return Not (a = b)
        End Operator

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim p = TryCast(obj, Plane)
            Return p IsNot Nothing AndAlso Me = p
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
    End Class

    ''' <summary>A 4x4 affine transformation (row-major; points are column vectors).</summary>
    <Serializable>
    Public Class Transformation
        Implements ICloneable

        Protected m(3, 3) As Double

        Public Sub New()
            Identity()
        End Sub

        ''' <summary>Maps the world frame onto a frame with the given origin and axes.</summary>
        Public Sub New(origin As Point3D, xAxis As Vector3D, yAxis As Vector3D, zAxis As Vector3D)
            Identity()
            m(0, 0) = xAxis.X : m(0, 1) = yAxis.X : m(0, 2) = zAxis.X : m(0, 3) = origin.X
            m(1, 0) = xAxis.Y : m(1, 1) = yAxis.Y : m(1, 2) = zAxis.Y : m(1, 3) = origin.Y
            m(2, 0) = xAxis.Z : m(2, 1) = yAxis.Z : m(2, 2) = zAxis.Z : m(2, 3) = origin.Z
        End Sub

        Public Sub New(matrix As Double(,))
            For i = 0 To 3
                For j = 0 To 3
                    m(i, j) = matrix(i, j)
                Next
            Next
        End Sub

        Default Public Property Item(row As Integer, col As Integer) As Double
            Get
                Return m(row, col)
            End Get
            Set(value As Double)
                m(row, col) = value
            End Set
        End Property

        Public Sub Identity()
            For i = 0 To 3
                For j = 0 To 3
                    m(i, j) = If(i = j, 1.0, 0.0)
                Next
            Next
        End Sub

        ''' <summary>Applies the matrix to (x, y, z, w); w = 1 for points, 0 for vectors.</summary>
        Public Function Apply(x As Double, y As Double, z As Double, w As Double) As Double()
            Dim r(3) As Double
            For i = 0 To 3
                r(i) = m(i, 0) * x + m(i, 1) * y + m(i, 2) * z + m(i, 3) * w
            Next
            If w <> 0 AndAlso r(3) <> 0 AndAlso r(3) <> 1 Then
                r(0) /= r(3) : r(1) /= r(3) : r(2) /= r(3)
            End If
            Return r
        End Function

        Public Function Apply(p As Point3D) As Point3D
            Dim q = CType(p.Clone(), Point3D)
            q.TransformBy(Me)
            Return q
        End Function

        Public Function Apply(v As Vector3D) As Vector3D
            Dim q = CType(v.Clone(), Vector3D)
            q.TransformBy(Me)
            Return q
        End Function

        ''' <summary>Sets this to a rotation by an angle (radians) about an axis through a centre.</summary>
        Public Sub Rotation(angleInRadians As Double, axis As Vector3D, Optional center As Point3D = Nothing)
            Dim a = New Vector3D(axis.X, axis.Y, axis.Z)
            a.Normalize()
            Dim c = Math.Cos(angleInRadians), s = Math.Sin(angleInRadians), t = 1 - c
            Dim x = a.X, y = a.Y, z = a.Z
            Identity()
            m(0, 0) = t * x * x + c : m(0, 1) = t * x * y - s * z : m(0, 2) = t * x * z + s * y
            m(1, 0) = t * x * y + s * z : m(1, 1) = t * y * y + c : m(1, 2) = t * y * z - s * x
            m(2, 0) = t * x * z - s * y : m(2, 1) = t * y * z + s * x : m(2, 2) = t * z * z + c
            If center IsNot Nothing Then
                ' p' = R (p - c) + c
                m(0, 3) = center.X - (m(0, 0) * center.X + m(0, 1) * center.Y + m(0, 2) * center.Z)
                m(1, 3) = center.Y - (m(1, 0) * center.X + m(1, 1) * center.Y + m(1, 2) * center.Z)
                m(2, 3) = center.Z - (m(2, 0) * center.X + m(2, 1) * center.Y + m(2, 2) * center.Z)
            End If
        End Sub

        ''' <summary>Sets this to a rotation taking one direction onto another.</summary>
        Public Sub Rotation(fromDir As Vector3D, toDir As Vector3D)
            Dim axis = Vector3D.Cross(fromDir, toDir)
            Dim ang = Vector3D.AngleBetween(fromDir, toDir)
            If axis.Length < 0.000000000001 Then
                If ang < 0.000001 Then
                    Identity()
                    Return
                End If
                ' Opposite directions: turn half a turn about any perpendicular axis.
                axis = Vector3D.Cross(fromDir, If(Math.Abs(fromDir.X) < 0.9, Vector3D.AxisX, Vector3D.AxisY))
            End If
            Rotation(ang, axis)
        End Sub

        Public Sub Translation(dx As Double, dy As Double, Optional dz As Double = 0)
            Identity()
            m(0, 3) = dx : m(1, 3) = dy : m(2, 3) = dz
        End Sub

        Public Sub Translation(v As Vector3D)
            Translation(v.X, v.Y, v.Z)
        End Sub

        Public Sub Scaling(sx As Double, sy As Double, sz As Double)
            Identity()
            m(0, 0) = sx : m(1, 1) = sy : m(2, 2) = sz
        End Sub

        Public Sub Scaling(s As Double)
            Scaling(s, s, s)
        End Sub

        Public Sub Scaling(center As Point3D, s As Double)
            Scaling(s, s, s)
            m(0, 3) = center.X * (1 - s) : m(1, 3) = center.Y * (1 - s) : m(2, 3) = center.Z * (1 - s)
        End Sub

        ''' <summary>Inverts this matrix in place (Gauss-Jordan); throws when singular.</summary>
        Public Sub Invert()
            Dim a(3, 7) As Double
            For i = 0 To 3
                For j = 0 To 3
                    a(i, j) = m(i, j)
                    a(i, j + 4) = If(i = j, 1.0, 0.0)
                Next
            Next
            For col = 0 To 3
                Dim piv = col
                For r = col + 1 To 3
                    If Math.Abs(a(r, col)) > Math.Abs(a(piv, col)) Then piv = r
                Next
                If Math.Abs(a(piv, col)) < 1.0E-300 Then Throw New InvalidOperationException("Singular transformation.")
                If piv <> col Then
                    For j = 0 To 7
                        Dim tmp = a(col, j) : a(col, j) = a(piv, j) : a(piv, j) = tmp
                    Next
                End If
                Dim d = a(col, col)
                For j = 0 To 7
                    a(col, j) /= d
                Next
                For r = 0 To 3
                    If r <> col AndAlso a(r, col) <> 0 Then
                        Dim f = a(r, col)
                        For j = 0 To 7
                            a(r, j) -= f * a(col, j)
                        Next
                    End If
                Next
            Next
            For i = 0 To 3
                For j = 0 To 3
                    m(i, j) = a(i, j + 4)
                Next
            Next
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Transformation(m)
        End Function

        ''' <summary>a * b applies b first, then a.</summary>
        Public Shared Operator *(a As Transformation, b As Transformation) As Transformation
            Dim r(3, 3) As Double
            For i = 0 To 3
                For j = 0 To 3
                    Dim s As Double = 0
                    For k = 0 To 3
                        s += a.m(i, k) * b.m(k, j)
                    Next
                    r(i, j) = s
                Next
            Next
            Return New Transformation(r)
        End Operator

        Public Shared Operator *(t As Transformation, p As Point3D) As Point3D
            Return t.Apply(p)
        End Operator

        Public Shared Operator *(t As Transformation, v As Vector3D) As Vector3D
            Return t.Apply(v)
        End Operator
    End Class

    ''' <summary>A translation.</summary>
    <Serializable>
    Public Class Translation
        Inherits Transformation

        Public Sub New(dx As Double, dy As Double, Optional dz As Double = 0)
            Translation(dx, dy, dz)
        End Sub

        Public Sub New(v As Vector3D)
            Translation(v.X, v.Y, v.Z)
        End Sub
    End Class

    ''' <summary>A rotation by an angle in radians about an axis (through a centre, default the origin).</summary>
    <Serializable>
    Public Class Rotation
        Inherits Transformation

        Public Sub New(angleInRadians As Double, axis As Vector3D)
            Rotation(angleInRadians, axis)
        End Sub

        Public Sub New(angleInRadians As Double, axis As Vector3D, center As Point3D)
            Rotation(angleInRadians, axis, center)
        End Sub

        Public Sub New(fromDir As Vector3D, toDir As Vector3D)
            Rotation(fromDir, toDir)
        End Sub
    End Class

    ''' <summary>A scaling (about the origin or a centre).</summary>
    <Serializable>
    Public Class Scaling
        Inherits Transformation

        Public Sub New(factor As Double)
            Scaling(factor)
        End Sub

        Public Sub New(sx As Double, sy As Double, sz As Double)
            Scaling(sx, sy, sz)
        End Sub

        Public Sub New(center As Point3D, factor As Double)
            Scaling(center, factor)
        End Sub

        Public Sub New(center As Point3D, sx As Double, sy As Double, sz As Double)
            Dim t = New Translation(center.X, center.Y, center.Z) * New Scaling(sx, sy, sz) * New Translation(-center.X, -center.Y, -center.Z)
            For i = 0 To 3
                For j = 0 To 3
                    m(i, j) = t(i, j)
                Next
            Next
        End Sub
    End Class

    ''' <summary>A reflection in a plane.</summary>
    <Serializable>
    Public Class Mirror
        Inherits Transformation

        Public Sub New(plane As Plane)
            Dim n = New Vector3D(plane.AxisZ.X, plane.AxisZ.Y, plane.AxisZ.Z)
            n.Normalize()
            Dim d = Vector3D.Dot(n, plane.Origin.AsVector())
            Dim nn = {n.X, n.Y, n.Z}
            Identity()
            For i = 0 To 2
                For j = 0 To 2
                    m(i, j) -= 2 * nn(i) * nn(j)
                Next
                m(i, 3) = 2 * d * nn(i)
            Next
        End Sub
    End Class

    ''' <summary>A 3D segment.</summary>
    <Serializable>
    Public Class Segment3D
        Public Property P0 As Point3D
        Public Property P1 As Point3D

        Public Sub New()
            P0 = New Point3D : P1 = New Point3D
        End Sub

        Public Sub New(p0 As Point3D, p1 As Point3D)
            Me.P0 = p0 : Me.P1 = p1
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Point3D.Distance(P0, P1)
            End Get
        End Property

        Public ReadOnly Property MidPoint As Point3D
            Get
                Return Point3D.MidPoint(P0, P1)
            End Get
        End Property

        Public ReadOnly Property Direction As Vector3D
            Get
                Dim v = New Vector3D(P0, P1)
                v.Normalize()
                Return v
            End Get
        End Property

        ''' <summary>
        ''' Closest points of two segments' lines (segmentsOnly False: the infinite lines; True: within the
        ''' segments). False when the lines are parallel (or, with segmentsOnly, the points fall outside).
        ''' Points closer than 1e-9 are returned as the same point.
        ''' </summary>
        Public Shared Function Intersection(s1 As Segment3D, s2 As Segment3D, segmentsOnly As Boolean, ByRef pt1 As Point3D, ByRef pt2 As Point3D) As Boolean
            Dim d1 = New Vector3D(s1.P0, s1.P1), d2 = New Vector3D(s2.P0, s2.P1)
            Dim r = New Vector3D(s2.P0, s1.P0)
            Dim a = Vector3D.Dot(d1, d1), e = Vector3D.Dot(d2, d2), f = Vector3D.Dot(d2, r)
            Dim c = Vector3D.Dot(d1, r), b = Vector3D.Dot(d1, d2)
            Dim denom = a * e - b * b
            If a = 0 OrElse e = 0 OrElse Math.Abs(denom) <= 1.0E-12 * a * e Then Return False
            Dim s = (b * f - c * e) / denom
            Dim t = (a * f - b * c) / denom
            If segmentsOnly AndAlso (s < -0.000000001 OrElse s > 1.000000001 OrElse t < -0.000000001 OrElse t > 1.000000001) Then Return False
            pt1 = s1.P0 + d1 * s
            pt2 = s2.P0 + d2 * t
            If Point3D.Distance(pt1, pt2) < 0.000000001 Then pt2 = CType(pt1.Clone(), Point3D)
            Return True
        End Function

        ''' <summary>Crossing point of two segments within a tolerance (used by the curve intersections).</summary>
        Friend Shared Function Crossing(s1 As Segment3D, s2 As Segment3D, ByRef pt As Point3D, tol As Double) As Boolean
            Dim p1 As Point3D = Nothing, p2 As Point3D = Nothing
            Dim d1 = New Vector3D(s1.P0, s1.P1), d2 = New Vector3D(s2.P0, s2.P1)
            If Not Intersection(s1, s2, False, p1, p2) Then Return False
            Dim s = Vector3D.Dot(New Vector3D(s1.P0, p1), d1) / Vector3D.Dot(d1, d1)
            Dim t = Vector3D.Dot(New Vector3D(s2.P0, p2), d2) / Vector3D.Dot(d2, d2)
            If s < -tol OrElse s > 1 + tol OrElse t < -tol OrElse t > 1 + tol Then Return False
            If Point3D.Distance(p1, p2) > tol * Math.Max(1, Math.Max(d1.Length, d2.Length)) Then Return False
            pt = p1
            Return True
        End Function
    End Class

    ''' <summary>An intersection result: the point and the curve parameters.</summary>
    <Serializable>
    Public Class InterPoint
        Inherits Point3D

        Public Property s As Double
        Public Property t As Double
        Public Property u As Double

        Public Sub New()
        End Sub

        Public Sub New(p As Point3D, s As Double, t As Double)
            MyBase.New(p.X, p.Y, p.Z)
            Me.s = s : Me.t = t : Me.u = s
        End Sub
    End Class

    ''' <summary>Angle and geometry helpers.</summary>
    Partial Public NotInheritable Class Utility
        Private Sub New()
        End Sub

        Public Shared Function DegToRad(degrees As Double) As Double
            Return degrees * Math.PI / 180
        End Function

    End Class

End Namespace
