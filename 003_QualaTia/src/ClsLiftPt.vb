Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports ZalsaDex
Imports System.Drawing
Imports System.Windows

''' <summary> Describes the lift points attached to the lugs </summary>
'''<remarks> For open roof vessels there will be one point, for trunnion vessels there may be one or two points.</remarks>
<Serializable> Public Class ClsLiftPt
    Inherits WPFNotificationsBase
    Implements IUserInput, ValretroFileIO.IFileIO

    ''' <summary> Give to the start of a new lift to prevent two lifts from having the same number </summary>
    Public Property Analysis As Integer
    ''' <summary> Holds the lift forces for each lift point along with the crane number </summary>
    Public Property LugForces As New ClsLiftForcesCollection
    Public Sub New(ByVal selectedLug As ClsLug, ByVal _CraneNum As Integer, ByVal _XFeet As Double, ByVal _YFeet As Double, ByVal _ZFeet As Double, ByVal _rXDegrees As Double, ByVal _rYDegrees As Double, ByVal _rZDegrees As Double)
        ' With no lug selected LugNum is 0, which Lug treats as no lug.
        LugNum.Value = If(selectedLug?.ID.All.Value, 0)
        Me.CraneNum.Value = _CraneNum
        X.Feet.Value = _XFeet
        Y.Feet.Value = _YFeet
        Z.Feet.Value = _ZFeet
        RotationX.Degrees.Value = _rXDegrees
        RotationY.Degrees.Value = _rYDegrees
        RotationZ.Degrees.Value = _rZDegrees
    End Sub
    Public Sub New()
    End Sub
    Private ReadOnly Property liftPtIndex() As Integer
        Get
            If LiftSys Is Nothing Then Return 0
            ' IndexOf gives -1 when this point is not in the list, so LiftPtNum becomes 0. Without
            ' a lift system it becomes 1.
            Return LiftSys.LiftPts.IndexOf(Me)
        End Get
    End Property
    ''' <summary> The lift point number, this is an integer</summary>
    ''' <remarks> It just increments by 1, it is redundant due to the array but maybe easier to call in the code</remarks>
    Public ReadOnly Property LiftPtNum As New Units.Integer(Me, "Lift Point", "Lift Point Number", Nothing, Sign.None) With {.BaseOverrideGet = Function(x) CType(x, ClsLiftPt).liftPtIndex + 1}
    ''' <summary> The number of the lug this lift point is attached to </summary>
    Public ReadOnly Property LugNum As New Units.Integer(Me, "Lug Number", "Lug Number", Nothing, Sign.None)
    ''' <summary> The crane number, this is an integer</summary>
    Public ReadOnly Property CraneNum As New Units.Integer(Me, "Crane Number", "Crane Number", Nothing, Sign.None)
    ''' <summary> The X dimension of this lift point</summary>
    ''' <remarks>Reference is inboard middle of vessel at grade</remarks>
    Public Property X As Units.Length = New Units.Length(Me, "X", "Lift Point X Dimension", Nothing, Sign.None) With {.SetDefaultFeetMeters = True}
    ''' <summary> The Y dimension of this lift point</summary>
    ''' <remarks>Reference is inboard middle of vessel at grade</remarks>
    Public Property Y As Units.Length = New Units.Length(Me, "Y", "Lift Point Y Dimension", Nothing, Sign.None) With {.SetDefaultFeetMeters = True}
    ''' <summary> The Z dimension of this lift point</summary>
    ''' <remarks>Reference is inboard middle of vessel at grade</remarks>
    Public Property Z As Units.Length = New Units.Length(Me, "Z", "Lift Point Z Dimension", Nothing, Sign.None) With {.SetDefaultFeetMeters = True}
    ''' <summary> The rotation of the lift point in degrees around the X Axis</summary>
    ''' <remarks> This is not rotation of the cable from base to lift point it is how the point is orented</remarks>
    Public Property RotationX As New Units.Angular(Me, Html.Subscript("R", "x"), "Rotation about Lug Local X Axis", "Specify the angle in degrees to rotate about the X axis.  Use the right hand rule to determine the direction for positive and negative angles. Please note that the rotation occurs about the lug local axis system, not the global axis. To determine the local axis system please go to the lug to see where the local axis system.", Sign.None)
    ''' <summary> The rotation of the lift point in degrees aroun the Y axis</summary>
    ''' <remarks> This is not rotation of the cable from base to lift point it is how the point is orented</remarks>
    Public Property RotationY As New Units.Angular(Me, Html.Subscript("R", "y"), "Rotation about Lug Local Y Axis", "Specify the angle in degrees to rotate about the Y axis.  Use the right hand rule to determine the direction for positive and negative angles. To determine the local axis system please go to the lug to see where the local axis system.", Sign.None)
    ''' <summary> The rotation of the lift point in degrees around the Z Axis</summary>
    ''' <remarks> This is not rotation of the cable from base to lift point it is how the point is orented</remarks>
    Public Property RotationZ As New Units.Angular(Me, Html.Subscript("R", "Z"), "Rotation about Lug Local Z Axis", "Specify the angle in degrees to rotate about the Z axis.  Use the right hand rule to determine the direction for positive and negative angles. To determine the local axis system please go to the lug to see where the local axis system.", Sign.None)

    Public ReadOnly Property RotationDescription As String
        Get
            Return $"({RotationX.Degrees}, {RotationY.Degrees}, {RotationZ.Degrees})"
        End Get
    End Property
    ''' <summary> The IUserInput interface</summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Only the three rotations are user input; Help builds its table from this list.
            Return {RotationX, RotationY, RotationZ}
        End Get
    End Property
    ''' <summary> The lug associated with this lift point</summary>
    Public ReadOnly Property Lug As ILugBase
        Get
            If LugNum < 0 Then Return Nothing
            Dim lc As ClsLug_Collection = LiftSys?.Lugs
            ' Lug numbers are 1-based; 0 or a negative number means no lug.
            If lc.HasItems AndAlso LugNum > 0 Then Return lc(LugNum - 1).SelectedLug
            Return Nothing
        End Get
    End Property
    ''' <summary> The absolute X,Y,Z coordinates of the lift cable attach point</summary>
    Public ReadOnly Property LoadPoints As IEnumerable(Of Point3D)
        Get
            Dim Result As New List(Of Point3D)
            ' If the lift eye attached to the lug is located off the centerline of the teeth
            If IsLiftEyeOffCenterline() Then
                For Each pt In Lug.LoadPoints
                    Result.Add(LoadPointTransferToGlobal(pt))
                Next
            ElseIf Lug Is Nothing Then
                ' With no lug the only load point is the lift point itself, in inches.
                Result.Add(PointInches)
            Else
                For Each pt In Lug.LoadPoints
                    Result.Add(LoadPointTransferToGlobal(pt))
                Next
            End If
            Return Result
        End Get
    End Property
    ''' <summary> Since the lug local axis system has the plates and lift eye points in local coordinates, we have the move the points into global coordinates.</summary>
    ''' <remarks>The lug local coordinates are needed when the lug is at an angle and working in free flat calculations</remarks>
    Private Function LoadPointTransferToGlobal(ByVal LoadPoint As Point3D) As Point3D
        ' Point3D is a reference type, so Rotate works on the same object that Lug.LoadPoints
        ' handed over.
        Dim GlobalLoadPoint As Point3D = LoadPoint
        ' The order is X, then Y, then Z, all about the lug origin. Rotations do not commute, so
        ' reordering these lines moves the points.
        GlobalLoadPoint.Rotate(Lug.StackRotation.X, New Point3D, Vector3D.AxisX)
        GlobalLoadPoint.Rotate(Lug.StackRotation.Y, New Point3D, Vector3D.AxisY)
        GlobalLoadPoint.Rotate(Lug.StackRotation.Z, New Point3D, Vector3D.AxisZ)
        ' The rotated local point is shifted to the lift point position, less the lug's offset
        ' from its origin to the cylinder centerline.
        GlobalLoadPoint = PointInches + GlobalLoadPoint - Lug.VectorOriginToCylinderCenterline
        Return GlobalLoadPoint
    End Function
    Private Function IsLiftEyeOffCenterline() As Boolean
        ' Any nonzero offset from origin to the cylinder centerline counts as off centerline.
        Return CBool(If(Lug IsNot Nothing, Lug?.VectorOriginToCylinderCenterline.Length > 0, False))
    End Function
    ''' <summary> The crane number associated with this lift point</summary>
    Public ReadOnly Property Crane As ClsCrane
        Get
            ' Crane numbers are 1-based. Zero, or a number past the crane count, gives Nothing.
            If CraneNum = 0 Then
                Return Nothing
            ElseIf LiftSys IsNot Nothing AndAlso LiftSys.Cranes.Count >= CraneNum Then
                Return LiftSys?.Cranes(CraneNum - 1)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary> The crane points associated with this lift point</summary>
    ''' <remarks> For a rotating system, all points have the same Crane X,Y,Z point (but not the same Z).  So this property ensures they are all the same point.  For non-rotating systems they are normal</remarks>
    Public ReadOnly Property CranePoints() As IEnumerable(Of Point3D)
        Get
            Dim Result As New List(Of Point3D)
            ' Y is vertical here. With VerticalDist 20 ft (240 in), a load point at (10, 50, 0)
            ' gives a crane point at (10, 290, 0). This requires Crane to be non-null.
            Dim L As Point3D = New Point3D(0, Crane.VerticalDist.Inches, 0)
            If LiftSys.IsRotatingSystem Then
                If LoadPoints.Count = 1 Then
                    Result.Add(LoadPoints(0) + L)
                Else
                    For Each pt As Point3D In LoadPoints
                        If Crane.IsSpreaderBeam Then
                            Result.Add(pt + L)
                        Else
                            ' Keeps each load point's own Y but uses the lift point's X and Z, so
                            ' the cables rise to one vertical line.
                            Result.Add(New Point3D(X.Inches, pt.Y, Z.Inches) + L)
                        End If
                    Next
                End If
            Else
                For Each pt In LoadPoints
                    If Crane.IsSpreaderBeam Then
                        Result.Add(pt + L)
                    Else
                        ' Without a spreader beam every cable meets the single crane restraint
                        ' point.
                        Result.Add(CraneRestraintPoint)
                    End If
                Next
            End If
            Return Result
        End Get
    End Property
    Public ReadOnly Property CraneRestraintPoint As Point3D
        Get
            ' Rotating systems return inside this block and never use the system-wide minimum
            ' height below.
            If LiftSys.IsRotatingSystem Then ' All crane restraint points are the same and it is higher to pass under communication tower
                Dim LoadPoints As IEnumerable(Of Point3D) = Me.LoadPoints
                Dim L As Point3D = New Point3D(0, Crane.VerticalDist.Inches, 0)
                If LoadPoints.Count = 1 Then    ' A truely rotating system (all points are on same radius)
                    Return LoadPoints(0) + L
                ElseIf Crane.IsSpreaderBeam Then   ' A fake rotating spreader bar
                    ' For a spreader bar the hook is centered on this lift point and sits the
                    ' crane vertical distance above the lowest of its load points.
                    Dim Y As Double = LoadPoints.Min(Function(x) x.Y)
                    Return New Point3D(PointInches.X, Y, PointInches.Z) + L
                Else
                    Return New Point3D(X.Inches, LoadPoints(0).Y, Z.Inches) + L
                End If
            End If
            Dim Result As Point3D
            Dim LiftPtl As ClsLiftPtCollection = LiftSys.LiftPts
            ' For non-rotating systems the height comes from the lowest lift point in the whole
            ' system, not just this one. X and Z come from the crane, so every cable on that crane
            ' meets one hook point.
            Dim minLiftPtY As Double = LiftPtl.Min(Function(x) x.Y.Inches.Value)
            Result = New Point3D(Crane.X.Inches, minLiftPtY + Crane.VerticalDist.Inches, Crane.Z.Inches)
            Return Result
        End Get
    End Property
    Public Function EntitiesCraneRestraint() As EntityList
        Dim Result As New EntityList
        ' The arrow is 15% of the crane vertical distance, e.g. 240 in gives 36 in. The label
        ' starts at the arrow tip.
        Dim d As Double = Crane.VerticalDist.Inches * 0.15
        Result.AddRange(ValretroFunctions.Arrow3D(CraneRestraintPoint, Vector3D.AxisY, d, "Cable", Color.Goldenrod))
        Dim NumText As String = $"Crane # {Me.CraneNum.Value}"
        Dim StartPtNum As Point3D = CraneRestraintPoint + New Point3D(0, d, 0)
        Result.AddRange(Routines.EyeshotText(NumText, StartPtNum, 1, Plane.YZ, CType(3, devDept.Eyeshot.Entities.Text.alignmentType), Vector3D.AxisX, -90))
        If Crane.IsSpreaderBeam Then
            For Each pt In CranePoints
                Result.AddRange(ValretroFunctions.Rod3D(pt, CraneRestraintPoint, 1, "Cable", Color.Red))
            Next
        End If
        Return Result
    End Function
    Public Function EntitiesLiftCables() As EntityList
        Dim Result As New EntityList
        ' Every CranePoints branch yields one point per load point, so index i is valid in both
        ' lists. Both properties rebuild their lists on each access.
        For i As Integer = 0 To LoadPoints.Count - 1
            Result.AddRange(ValretroFunctions.Rod3D(LoadPoints(i), CranePoints(i), 0.5, "Cable", Color.Magenta))
            Dim LP As Point3D = LoadPoints(i)
            Dim CP As Point3D = CranePoints(i)
            Dim StartPtNum As Point3D = New Point3D(0.5 * (LoadPoints(i).X + CranePoints(i).X), 0.5 * (LoadPoints(i).Y + CranePoints(i).Y), 0.5 * (LoadPoints(i).Z + CranePoints(i).Z))
            Dim NumText As String = $"Cable {Me.CraneNum.Value}-{Me.LiftPtNum.Value}"
            ' Slope of the cable in the YZ plane, ΔZ/ΔY, turned into the label angle. For example,
            ' ΔZ 60 and ΔY 240 give atan(0.25), about 14°. When both ends share a Y the Double
            ' division gives infinity (90°), or NaN when Z also matches.
            Dim Angle As Double = (CranePoints(i).Z - LoadPoints(i).Z) / (CranePoints(i).Y - LoadPoints(i).Y)
            Dim Angle2 As Double = ToDegrees(Math.Atan(Angle))
            Result.AddRange(Routines.EyeshotText(NumText, StartPtNum, 2, Plane.YZ, CType(1, devDept.Eyeshot.Entities.Text.alignmentType), Vector3D.AxisX, Angle2), "Dimensions")
            ' The height dimension is drawn only on the stack lift wizard step, and only for load
            ' points with Z >= 0.
            If LiftSys.SelectedLift.GridSelectItem.Key = "Wiz_Lift_Stack" Then
                If LoadPoints(i).Z >= 0 Then
                    Result.Add(DimensionVertical.Create(Plane.YZ, LoadPoints(i), CranePoints(i), Me.Crane.VerticalDist.Feet, Unit.Length.Ft_m_Flex, "H", Nothing, 1, Crane.VerticalDist.Inches * 0.4, True, True), "Dimensions")
                End If
            End If
        Next
        Return Result
    End Function
    Public Function EntitiesLiftPoint() As EntityList
        Dim L As New EntityList
        ' This needs at least one load point; an empty Lug.LoadPoints throws here.
        L.AddRange(Routines.EyeshotText($"Lift Point # {LiftPtNum.Value}", LoadPoints(0), 1, Plane.YZ, CType(3, devDept.Eyeshot.Entities.Text.alignmentType), Vector3D.AxisX, -90))
        Return L
    End Function

    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Point Rotation", "Point Rotation", "", "Point Rotation", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public ReadOnly Property PointInches As Point3D
        Get
            Return New Point3D(X.Inches, Y.Inches, Z.Inches)
        End Get
    End Property
    Public ReadOnly Property VectorLiftCable As IEnumerable(Of Vector3D)
        Get
            Dim Result As New List(Of Vector3D)
            For i As Integer = 0 To LoadPoints.Count - 1
                Dim pt1 As Point3D = LoadPoints(i)
                Dim pt2 As Point3D = CranePoints(i)
                If pt2 Is Nothing Then
                    Stop
                    Dim ptt = CranePoints
                End If
                Result.Add(New Vector3D(pt1, pt2))
            Next
            Return Result
        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String) Implements ValretroFileIO.IFileIO.FileIO
        ' Only the rotations pass through this routine, with 0 as the default. Coordinates, lug
        ' and crane numbers are not written here, and the key names must stay as they are for
        ' existing files.
        RotationX.Degrees.LineIO(prefix & "ROTX", 0)
        RotationY.Degrees.LineIO(prefix & "ROTY", 0)
        RotationZ.Degrees.LineIO(prefix & "ROTZ", 0)
    End Sub

End Class
