' Holds one named zone's plan outline, with an optional hole, and turns it into 3D geometry.
' Outlines come from point lists or from rectangles placed by a reference corner; roof outlines
' are closed, and a two-point outline is a wall segment. OuterCurve3D, Region3D and
' GetIsValidClosedShape take heights through FindZ, which reads the active building's panels and
' settings from MainMenuGlobal. Each constructor finishes by caching IsValidClosedShape, so
' validity reflects the global building state at construction time. Entities extrudes the 3D
' region into a thin solid, and the split and mirror methods return new point lists or geometries
' built from OuterCurve and InnerCurve.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex

<Serializable()>
Public Class ClsZoneGeometry
    Inherits UniversalParent
    ''' <summary>
    ''' Used as the key of the solid that Entities returns and copied onto every piece from
    ''' SplitGeometryByLine; IsRoof treats the labels "4" and "5" as non-roof.
    ''' </summary>
    Public Zone As String
    ''' <summary>
    ''' For a roof this is closed by the constructors, with its first point repeated at the end; for
    ''' a wall it is exactly the two base points of the segment, left open.
    ''' </summary>
    Public OuterCurve As List(Of Point2D)
    ''' <summary>
    ''' Nothing means "no hole": Region2D, Region3D, the mirror methods, the split methods and
    ''' SplitGeometryByLine all branch on Nothing, not on an empty list.
    ''' </summary>
    Public InnerCurve As List(Of Point2D) = Nothing
    ''' <summary>
    ''' Within this class the flag is only set by constructors and copied by the mirror methods; the
    ''' axis-split methods do not read it.
    ''' </summary>
    Public SplitAlongXAxis As Boolean = True
    ''' <summary>
    ''' Declared without a type, so it holds an enum value as Object. Wall is chosen when the
    ''' outline has exactly two points. OuterCurve3D and FindZ branch on it. The Roof default covers
    ''' the parameterless and rectangle constructors.
    ''' </summary>
    Private ZoneGeometryType = ZoneGeometryTypes.Roof
    ''' <summary>
    ''' Any nonzero value makes FindZ return it for every point and skip the panel lookup; a
    ''' requested height of exactly 0 therefore falls through to the normal lookup.
    ''' </summary>
    Public OverrideZ As Double = 0
    ''' <summary>
    ''' When True, FindZ returns the building height value even if a panel lies above the outline.
    ''' </summary>
    Property FlattenRoof As Boolean = False
    ''' <summary>
    ''' The outline is empty, so OuterCurve3D has no points to map and the validity check fails its
    ''' four-point test.
    ''' </summary>
    Public Sub New()
        Zone = ""
        OuterCurve = New List(Of Point2D)
        ' Validity is computed once here; later changes to OuterCurve, InnerCurve, OverrideZ,
        ' FlattenRoof or the active building do not refresh it.
        _IsValidClosedShape = GetIsValidClosedShape()
    End Sub

    Public Sub New(_zone As String,
                   _OuterCurve As List(Of Point2D),
                   Optional _SplitAlongXAxis As Boolean = True)

        Zone = _zone
        SplitAlongXAxis = _SplitAlongXAxis
        ' Two points form a wall base segment kept as given; any other count is treated as a roof
        ' outline and closed, e.g. four corners become five points.
        If _OuterCurve.Count = 2 Then
            ZoneGeometryType = ZoneGeometryTypes.Wall
            OuterCurve = _OuterCurve
        Else
            ZoneGeometryType = ZoneGeometryTypes.Roof
            ' ClosedShape appends to and returns the caller's own list, so the caller's list gains
            ' the closing point and is shared with this instance.
            OuterCurve = ClosedShape(_OuterCurve)

        End If
        ' Must run last because the validity check reads OuterCurve and ZoneGeometryType through
        ' OuterCurve3D.
        _IsValidClosedShape = GetIsValidClosedShape()
    End Sub

    ''' <summary>
    ''' SplitAlongXAxis defaults to False here, unlike the two-list overload's True; a call passing
    ''' a list and a Boolean binds to that other overload.
    ''' </summary>
    Public Sub New(_zone As String,
                   _OuterCurve As List(Of Point2D),
                   _InnerCurve As List(Of Point2D),
                   Optional _SplitAlongXAxis As Boolean = False)

        Zone = _zone
        SplitAlongXAxis = _SplitAlongXAxis
        If _OuterCurve.Count = 2 Then
            ZoneGeometryType = ZoneGeometryTypes.Wall
            OuterCurve = _OuterCurve
        Else
            ZoneGeometryType = ZoneGeometryTypes.Roof
            OuterCurve = ClosedShape(_OuterCurve)
        End If
        ' The hole is kept and closed only when _InnerCurve.HasItems holds; otherwise InnerCurve
        ' stays Nothing.
        InnerCurve = If(_InnerCurve.HasItems, ClosedShape(_InnerCurve), Nothing)
        _IsValidClosedShape = GetIsValidClosedShape()
    End Sub

    Public Sub New(_zone As String,
                   RectangleX As Double,
                   RectangleY As Double,
                   ReferencePoint As Point2D,
                   Optional ReferencePointType As ReferencePointTypes = ReferencePointTypes.Center)

        Zone = _zone
        Dim CenterPoint = RectangleCenterPoint(RectangleX, RectangleY, ReferencePoint, ReferencePointType)
        ' Subtracting the negated half sizes lists the corners counter-clockwise from the top
        ' right. For X=10 and Y=4 about (0,0) this gives (5,2), (-5,2), (-5,-2), (5,-2), and
        ' ClosedShape then appends (5,2).
        OuterCurve = ClosedShape(New List(Of Point2D) From {CenterPoint - New Point2D(-RectangleX / 2, -RectangleY / 2),
                                                            CenterPoint - New Point2D(RectangleX / 2, -RectangleY / 2),
                                                            CenterPoint - New Point2D(RectangleX / 2, RectangleY / 2),
                                                            CenterPoint - New Point2D(-RectangleX / 2, RectangleY / 2)})
        _IsValidClosedShape = GetIsValidClosedShape()
    End Sub

    ''' <summary>
    ''' One ReferencePointType positions both rectangles; each rectangle's own reference point and
    ''' size give its centre.
    ''' </summary>
    Public Sub New(_zone As String,
                   OuterRectangleX As Double,
                   OuterRectangleY As Double,
                   OuterReferencePoint As Point2D,
                   InnerRectangleX As Double,
                   InnerRectangleY As Double,
                   InnerReferencePoint As Point2D,
                   Optional ReferencePointType As ReferencePointTypes = ReferencePointTypes.Center,
                   Optional SplitAlongXAxis As Boolean = True)

        Zone = _zone
        Me.SplitAlongXAxis = SplitAlongXAxis
        Dim OuterCenterPoint = RectangleCenterPoint(OuterRectangleX, OuterRectangleY, OuterReferencePoint, ReferencePointType)
        Dim InnerCenterPoint = RectangleCenterPoint(InnerRectangleX, InnerRectangleY, InnerReferencePoint, ReferencePointType)

        OuterCurve = ClosedShape(New List(Of Point2D) From {
            OuterCenterPoint - New Point2D(-OuterRectangleX / 2, -OuterRectangleY / 2),
            OuterCenterPoint - New Point2D(OuterRectangleX / 2, -OuterRectangleY / 2),
            OuterCenterPoint - New Point2D(OuterRectangleX / 2, OuterRectangleY / 2),
            OuterCenterPoint - New Point2D(-OuterRectangleX / 2, OuterRectangleY / 2)})
        InnerCurve = ClosedShape(New List(Of Point2D) From {
            InnerCenterPoint - New Point2D(-InnerRectangleX / 2, -InnerRectangleY / 2),
            InnerCenterPoint - New Point2D(InnerRectangleX / 2, -InnerRectangleY / 2),
            InnerCenterPoint - New Point2D(InnerRectangleX / 2, InnerRectangleY / 2),
            InnerCenterPoint - New Point2D(-InnerRectangleX / 2, InnerRectangleY / 2)})
        _IsValidClosedShape = GetIsValidClosedShape()
    End Sub

    ''' <summary>
    ''' An empty list, or a list whose first point equals its last under Point2D equality, is
    ''' returned unchanged. Otherwise a clone of the first point is appended in place, so the
    ''' closing point is a separate object from the first.
    ''' </summary>
    Private Function ClosedShape(Points As List(Of Point2D)) As List(Of Point2D)
        If Not Points.HasItems Then Return Points
        If Points.First() = Points.Last() Then Return Points
        Points.Add(CType(Points.First().Clone, Point2D))
        Return Points
    End Function


    ''' <summary>
    ''' Y is taken as pointing up: a top reference moves the centre down and a left reference moves
    ''' it right. For TopLeft (0,10) with X=6 and Y=4 the centre is (3,8). Center, and any other
    ''' value, returns the reference point itself.
    ''' </summary>
    Public Function RectangleCenterPoint(RectangleX As Double,
                                     RectangleY As Double,
                                     ReferencePoint As Point2D,
                                     ReferencePointType As ReferencePointTypes) As Point2D

        Select Case ReferencePointType
            Case ReferencePointTypes.TopLeft
                Return ReferencePoint + New Point2D(RectangleX / 2, -RectangleY / 2)
            Case ReferencePointTypes.TopRight
                Return ReferencePoint + New Point2D(-RectangleX / 2, -RectangleY / 2)
            Case ReferencePointTypes.BottomLeft
                Return ReferencePoint + New Point2D(RectangleX / 2, RectangleY / 2)
            Case ReferencePointTypes.BottomRight
                Return ReferencePoint + New Point2D(-RectangleX / 2, RectangleY / 2)
            Case Else
                Return ReferencePoint
        End Select
    End Function

    ''' <summary>
    ''' SplitAlongXAxis is copied onto the clone only when the mirror line is the axis itself
    ''' (YValue.IsZero); the hole is mirrored only when one exists.
    ''' </summary>
    Public Function MirrorAboutX(Optional YValue As Double = 0.0) As ClsZoneGeometry
        Dim NewZoneGeometry = Me.Clone
        If YValue.IsZero Then NewZoneGeometry.SplitAlongXAxis = SplitAlongXAxis
        NewZoneGeometry.ZoneGeometryType = ZoneGeometryType
        NewZoneGeometry.Zone = Zone
        NewZoneGeometry.OuterCurve = NewZoneGeometry.OuterCurve.Clone.MirrorX(False, YValue)
        If NewZoneGeometry.InnerCurve IsNot Nothing Then
            NewZoneGeometry.InnerCurve = NewZoneGeometry.InnerCurve.MirrorX(False, YValue)
        End If
        Return NewZoneGeometry
    End Function

    ''' <summary>
    ''' Same steps as MirrorAboutX, but mirroring across the vertical line X = XValue.
    ''' </summary>
    Public Function MirrorAboutY(Optional XValue As Double = 0.0) As ClsZoneGeometry
        Dim NewZoneGeometry = Me.Clone
        If XValue.IsZero Then NewZoneGeometry.SplitAlongXAxis = SplitAlongXAxis
        NewZoneGeometry.ZoneGeometryType = ZoneGeometryType
        NewZoneGeometry.Zone = Zone
        NewZoneGeometry.OuterCurve = NewZoneGeometry.OuterCurve.MirrorY(False, XValue)
        If NewZoneGeometry.InnerCurve IsNot Nothing Then
            NewZoneGeometry.InnerCurve = NewZoneGeometry.InnerCurve.MirrorY(False, XValue)
        End If
        Return NewZoneGeometry
    End Function

    ''' <summary>
    ''' If any link in the chain is Nothing, the string comparison yields False, so the height falls
    ''' back to the EHt value.
    ''' </summary>
    Private Function IsFloor() As Boolean
        Return MainMenuGlobal.ASCE?.CCSettings?.CCLocation = "Floor"
    End Function

    ''' <summary>
    ''' Returns a clone of the active roof type's panels, or an empty collection when no roof type
    ''' is active, so height lookups never touch the live collection.
    ''' </summary>
    Private Function Panels() As ClsPanel_Collection
        Dim CurrentRoofType = MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType
        Dim CurrentRoofTypeV = TryCast(MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType, IValidation)
        Dim RoofPanels As New ClsPanel_Collection
        If CurrentRoofType IsNot Nothing Then
            ' For multi-span roofs, the module count is temporarily set to 1 with validation
            ' disabled, so the cloned panels describe one module. It is restored before validation
            ' is switched back on.
            If IsMultiSpan() Then
                CurrentRoofTypeV.DisableValidation = True
                Dim OrigionalNModule = CurrentRoofType.Nmodule.All.Value
                CurrentRoofType.Nmodule.All.Value = 1
                RoofPanels = CurrentRoofType.Panels.Clone
                CurrentRoofType.Nmodule.All.Value = OrigionalNModule
                CurrentRoofTypeV.DisableValidation = False
            Else
                RoofPanels = CurrentRoofType.Panels.Clone
            End If
        End If
        Return RoofPanels
    End Function


    ''' <summary>
    ''' Flat region at Z = 0; when a hole exists it is passed as the region's inner contour.
    ''' </summary>
    Public Function Region2D() As Region
        Dim OuterPath = New LinearPath(OuterCurve.Select(Function(p) New Point3D(p.X, p.Y, 0)).ToArray)
        If InnerCurve Is Nothing Then
            Return New Region(OuterPath)
        Else
            Dim RegionInner = New LinearPath(InnerCurve.Select(Function(p) New Point3D(p.X, p.Y, 0)).ToArray)
            Return New Region(OuterPath, RegionInner)
        End If
    End Function
    ''' <summary>
    ''' Lifts the outline into 3D using the panel chosen for the whole outline, so every roof point
    ''' takes its height from that one panel.
    ''' </summary>
    Private Function OuterCurve3D() As List(Of Point3D)
        Dim Curve3D As New List(Of Point3D)
        Dim Panels = Me.Panels

        With Curve3D

            Dim PanelAbove = Panels.PanelAbove(OuterCurve)
            Dim ApplyFlattenRoof As Boolean = PanelAbove Is Nothing Or FlattenRoof
            Dim HEAVE = MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.EHt()

            ' A wall becomes a vertical rectangle: base points at Z = 0, top points at FindZ, then
            ' the first point again. For (0,0)-(10,0) the result is (0,0,0), (10,0,0), (10,0,z1),
            ' (0,0,z0), (0,0,0).
            If ZoneGeometryType = ZoneGeometryTypes.Wall Then
                .Add(New Point3D(OuterCurve(0).X, OuterCurve(0).Y, 0))
                .Add(New Point3D(OuterCurve(1).X, OuterCurve(1).Y, 0))
                .Add(New Point3D(OuterCurve(1).X, OuterCurve(1).Y,
                                 FindZ(OuterCurve(1), PanelAbove, Me.Panels)))
                .Add(New Point3D(OuterCurve(0).X, OuterCurve(0).Y,
                                 FindZ(OuterCurve(0), PanelAbove, Panels)))
                .Add(CType(.First.Clone, Point3D))
            Else
                ' Each outline point, including the closing one, keeps its XY and gets a height
                ' from FindZ, so the closing point repeats the first point's height.
                .AddRange(OuterCurve.Select(Function(Curve)
                                                Return New Point3D(Curve.X, Curve.Y,
                                                                   FindZ(Curve, PanelAbove, Panels))
                                            End Function))
            End If
        End With
        Return Curve3D
    End Function

    ''' <summary>
    ''' Precedence: a nonzero OverrideZ wins. Next, with no panel above or FlattenRoof set, the
    ''' building height is used: Helev in feet for floor location, otherwise EHt. Otherwise a wall
    ''' asks the whole collection (FindRoofZ) and a roof asks the chosen panel (GetZForPointXY).
    ''' </summary>
    Private Function FindZ(Curve As Point2D, PanelAbove As ClsPanel, Panels As ClsPanel_Collection) As Double
        If OverrideZ <> 0 Then Return OverrideZ
        Dim ApplyFlattenRoof As Boolean = PanelAbove Is Nothing Or FlattenRoof
        Dim HEAVE = If(IsFloor, _
                       MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Helev.Feet.Value, _
                       MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.EHt)
        If ZoneGeometryType = ZoneGeometryTypes.Wall Then Return If(ApplyFlattenRoof, HEAVE, Panels.FindRoofZ(Curve))
        Return If(ApplyFlattenRoof, HEAVE, PanelAbove.GetZForPointXY(Curve))
    End Function


    Private Function IsMultiSpan() As Boolean
        ' A missing building or roof type yields Nothing, which becomes False on return.
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In({"MultiGabled", "Sawtooth"})
    End Function

    ''' <summary>
    ''' Builds the same outer path as OuterCurve3D.
    ''' </summary>
    Private Function Region3D() As Region
        Dim Panels = Me.Panels
        Dim OuterPath = New LinearPath(OuterCurve3D.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToArray)

        If InnerCurve Is Nothing Then
            Return New Region(OuterPath)
        Else
            Dim Section3D As New List(Of Point3D)
            ' Picked from the outer outline exactly as in OuterCurve3D, so hole heights use the
            ' same panel as the outline.
            Dim PanelAbove = Panels.PanelAbove(OuterCurve)
            If InnerCurve IsNot Nothing Then Section3D.AddRange(InnerCurve.Select(Function(Curve)
                                                                                      ' Inner points go through FindZ with the outline's
                                                                                      ' panel, so the hole lies in the outline's plane.
                                                                                      Return New Point3D(Curve.X, Curve.Y, FindZ(Curve, PanelAbove, Panels))
                                                                                  End Function))
            Dim RegionInner = New LinearPath(Section3D.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToArray())
            Return New Region(OuterPath, RegionInner)
        End If

    End Function

    Private Function IsRoof() As Boolean
        ' Only the zone labels "4" and "5" give False.
        Return Zone.NotIn({"4", "5"})
    End Function
    ''' <summary>
    ''' Returns a one-entry list holding a thin solid keyed by Zone, or an empty list when the
    ''' normal has zero length, the region is Nothing or any step throws. Each OuterCurve3D and
    ''' Region3D call rebuilds the panel clone.
    ''' </summary>
    Public Function Entities() As EntityList
        Dim ZoneEntities As EntityList
        Try
            Dim _Normal = OuterCurve3D.NormalVector
            ' A normal with positive Z is flipped, so a roof solid extends 0.001 below its
            ' surface. A wall's normal is horizontal (Z = 0) and is left as computed.
            If _Normal.Z > 0 Then _Normal *= -1
            Dim Region3D = Me.Region3D
            If Region3D IsNot Nothing AndAlso _Normal.Length > 0 Then
                ZoneEntities = New EntityList From {
                            {Region3D.ExtrudeAsSolid(_Normal * 0.001, 0.00001), Zone}
                            }
            Else
                ZoneEntities = New EntityList
            End If
        Catch ex As Exception
            ' The exception is logged only for master users; for everyone else it is swallowed and
            ' an empty list is returned.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                ValretroLog.ValretroLogAppend("C&C Graphics (Exception): " & ex.Message, False)
            End If
            ZoneEntities = New EntityList
        End Try
        Return ZoneEntities
    End Function

    ''' <summary>
    ''' Returns one piece when the line does not cut the outline, or two pieces when it does. With a
    ''' hole, pieces are paired by position (the outer's first part with the hole's first part). A
    ''' side is kept only if both its outer and inner parts exist, so when the line cuts the outline
    ''' but not the hole, only the first outer piece is kept, together with the whole hole.
    ''' </summary>
    Public Function SplitGeometryByLine(Line As ZalsaDex.Line2D) As ClsZoneGeometryCollection
        Dim SplitZoneGeometries As New ClsZoneGeometryCollection

        Dim SplitCurve = SplitCurveByLine(Line, OuterCurve)
        If InnerCurve IsNot Nothing Then
            Dim SplitInnerCurve = If(InnerCurve Is Nothing, Nothing, SplitCurveByLine(Line, InnerCurve))
            If SplitCurve.Item1 IsNot Nothing AndAlso SplitInnerCurve.Item1 IsNot Nothing Then SplitZoneGeometries.Add(Zone, SplitCurve.Item1, SplitInnerCurve.Item1, False)
            If SplitCurve.Item2 IsNot Nothing AndAlso SplitInnerCurve.Item2 IsNot Nothing Then SplitZoneGeometries.Add(Zone, SplitCurve.Item2, SplitInnerCurve.Item2, False)
        Else
            If SplitCurve.Item1 IsNot Nothing Then SplitZoneGeometries.Add(Zone, SplitCurve.Item1, True)
            If SplitCurve.Item2 IsNot Nothing Then SplitZoneGeometries.Add(Zone, SplitCurve.Item2, True)
        End If
        Return SplitZoneGeometries
    End Function

    ''' <summary>
    ''' The first pass gathers the distinct points where the segment crosses any edge, including the
    ''' last-to-first edge. A vertex hit on two edges counts once, and a zero-length closing edge is
    ''' parallel and gives nothing. Any count other than two returns (points, Nothing), with the
    ''' original list.
    ''' </summary>
    Private Function SplitCurveByLine(line As ZalsaDex.Line2D, points As List(Of Point2D)) As (List(Of Point2D), List(Of Point2D))
        Dim p1 = line.StartPoint
        Dim p2 = line.EndPoint
        Dim intersectionPoints As New List(Of Point2D)
        Dim firstPart As New List(Of Point2D)
        Dim secondPart As New List(Of Point2D)
        For i As Integer = 0 To points.Count - 1
            Dim p3 = points(i)
            Dim p4 = points((i + 1) Mod points.Count)

            Dim intersection = FindIntersection(p3, p4, p1, p2)
            If intersection IsNot Nothing AndAlso Not intersectionPoints.Contains(intersection) Then
                intersectionPoints.Add(intersection)
            End If
        Next

        If intersectionPoints.Count <> 2 Then
            Return (points, Nothing)
        End If

        ' Walk the vertices, sending each to the current part; at every crossing the point goes to
        ' both parts and the current part switches. For the square
        ' (0,0),(10,0),(10,10),(0,10),(0,0) cut by x=5, the parts are
        ' (0,0),(5,0),(5,10),(0,10),(0,0) and (5,0),(10,0),(10,10),(5,10), which is then closed
        ' with (5,0).
        Dim firstPartIsCurrent = True

        For i As Integer = 0 To points.Count - 1
            Dim p3 = points(i)
            Dim p4 = points((i + 1) Mod points.Count)

            If firstPartIsCurrent Then
                firstPart.Add(p3)
            Else
                secondPart.Add(p3)
            End If

            Dim intersection = FindIntersection(p3, p4, p1, p2)
            If intersection IsNot Nothing Then
                firstPart.Add(intersection)
                secondPart.Add(intersection)
                firstPartIsCurrent = Not firstPartIsCurrent
            End If
        Next

        If firstPart.Count > 0 AndAlso firstPart(0) <> firstPart.Last() Then
            firstPart.Add(firstPart(0))
        End If

        If secondPart.Count > 0 AndAlso secondPart(0) <> secondPart.Last() Then
            secondPart.Add(secondPart(0))
        End If

        Return (firstPart, secondPart)
    End Function

    ''' <summary>
    ''' Parametric segment intersection: the denominator is the cross product of the two directions,
    ''' and values under 1e-6 are treated as parallel. t and u are the positions along p and q; both
    ''' must lie in [0,1], so endpoints count as hits. For p (0,0)-(10,0) and q (5,-1)-(5,11):
    ''' denominator 120, t = 60/120 = 0.5, u = 10/120, giving (5,0).
    ''' </summary>
    Public Function FindIntersection(p1 As Point2D, p2 As Point2D, q1 As Point2D, q2 As Point2D) As Point2D
        Dim denominator = (p2.X - p1.X) * (q2.Y - q1.Y) - (p2.Y - p1.Y) * (q2.X - q1.X)
        If Math.Abs(denominator) < 0.000001 Then
            Return Nothing ' Lines are parallel or coincident
        End If

        Dim t As Double = ((q2.X - q1.X) * (p1.Y - q1.Y) - (q2.Y - q1.Y) * (p1.X - q1.X)) / denominator
        Dim u As Double = ((p2.X - p1.X) * (p1.Y - q1.Y) - (p2.Y - p1.Y) * (p1.X - q1.X)) / denominator

        If t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1 Then
            Dim intersectX = p1.X + t * (p2.X - p1.X)
            Dim intersectY = p1.Y + t * (p2.Y - p1.Y)
            Return New Point2D(intersectX, intersectY)
        Else
            Return Nothing ' No intersection within segments
        End If
    End Function

    ''' <summary>
    ''' Splits about the line Y = 0: the first list of each pair gets the part with Y &lt; 0 and the
    ''' second the part with Y &gt;= 0. The inner lists stay empty when there is no hole.
    ''' </summary>
    Public Function SplitCurvesAlongXAxis() As (List(Of Point2D), List(Of Point2D), List(Of Point2D), List(Of Point2D))
        Dim leftCurveOuter As New List(Of Point2D)
        Dim rightCurveOuter As New List(Of Point2D)
        Dim leftCurveInner As New List(Of Point2D)
        Dim rightCurveInner As New List(Of Point2D)

        SplitCurveAlongXAxis(OuterCurve, leftCurveOuter, rightCurveOuter)

        If InnerCurve IsNot Nothing Then
            SplitCurveAlongXAxis(InnerCurve, leftCurveInner, rightCurveInner)
        End If

        Return (leftCurveOuter, rightCurveOuter, leftCurveInner, rightCurveInner)
    End Function
    ''' <summary>
    ''' The walk includes the last-to-first edge. Points exactly on Y = 0 count as the Y &gt;= 0
    ''' side, and a point equal to the last one added on that side is skipped. For the closed square
    ''' (-5,-5),(5,-5),(5,5),(-5,5),(-5,-5) the Y &lt; 0 part is
    ''' (-5,-5),(5,-5),(5,0),(-5,0),(-5,-5).
    ''' </summary>
    Private Sub SplitCurveAlongXAxis(curve As List(Of Point2D), leftCurve As List(Of Point2D), rightCurve As List(Of Point2D))
        Dim lastLeftPoint As Point2D = Nothing
        Dim lastRightPoint As Point2D = Nothing
        For i As Integer = 0 To curve.Count - 1
            Dim p1 = curve(i)
            Dim p2 = If(i = curve.Count - 1, curve(0), curve(i + 1)) ' Wrap around for the last segment

            Dim isLeft1 = p1.Y < 0
            Dim isLeft2 = p2.Y < 0

            If isLeft1 AndAlso isLeft2 Then
                If lastLeftPoint Is Nothing OrElse Not p1.Equals(lastLeftPoint) Then
                    leftCurve.Add(p1)
                End If

                If Not p2.Equals(p1) Then
                    leftCurve.Add(p2)
                End If

                lastLeftPoint = p2

            ElseIf Not isLeft1 AndAlso Not isLeft2 Then
                If lastRightPoint Is Nothing OrElse Not p1.Equals(lastRightPoint) Then
                    rightCurve.Add(p1)
                End If

                If Not p2.Equals(p1) Then
                    rightCurve.Add(p2)
                End If

                lastRightPoint = p2

            Else
                Dim intersection = CalculateXAxisIntersection(p1, p2)

                If isLeft1 Then
                    If lastLeftPoint Is Nothing OrElse Not p1.Equals(lastLeftPoint) Then
                        leftCurve.Add(p1)
                    End If
                    leftCurve.Add(intersection)
                    If lastRightPoint Is Nothing OrElse Not intersection.Equals(lastRightPoint) Then
                        rightCurve.Add(intersection)
                    End If
                    lastLeftPoint = intersection
                    lastRightPoint = intersection
                Else
                    If lastRightPoint Is Nothing OrElse Not p1.Equals(lastRightPoint) Then
                        rightCurve.Add(p1)
                    End If
                    rightCurve.Add(intersection)
                    If lastLeftPoint Is Nothing OrElse Not intersection.Equals(lastLeftPoint) Then
                        leftCurve.Add(intersection)
                    End If
                    lastRightPoint = intersection
                    lastLeftPoint = intersection
                End If
            End If
        Next
        ' ClosedShape appends to the very lists passed in, so the caller's lists end up closed;
        ' the reassignment itself only changes the local parameters.
        leftCurve = ClosedShape(leftCurve)
        rightCurve = ClosedShape(rightCurve)
    End Sub

    Private Function CalculateXAxisIntersection(p1 As Point2D, p2 As Point2D) As Point2D
        ' Called only for edges whose endpoints lie on opposite sides, so their Y values differ
        ' and the division is defined. For (5,-5)-(5,5), t = 0.5, giving (5,0).
        Dim t As Double = (-p1.Y) / (p2.Y - p1.Y)
        Dim intersectX As Double = p1.X + t * (p2.X - p1.X)
        Return New Point2D(intersectX, 0)
    End Function

    ''' <summary>
    ''' Splits about the line X = 0: the first list of each pair gets the part with X &lt; 0 and the
    ''' second the part with X &gt;= 0.
    ''' </summary>
    Public Function SplitCurvesAlongYAxis() As (List(Of Point2D), List(Of Point2D), List(Of Point2D), List(Of Point2D))
        Dim leftCurveOuter As New List(Of Point2D)
        Dim rightCurveOuter As New List(Of Point2D)
        Dim leftCurveInner As New List(Of Point2D)
        Dim rightCurveInner As New List(Of Point2D)

        SplitCurveAlongYAxis(OuterCurve, leftCurveOuter, rightCurveOuter)

        If InnerCurve IsNot Nothing Then
            SplitCurveAlongYAxis(InnerCurve, leftCurveInner, rightCurveInner)
        End If

        Return (leftCurveOuter, rightCurveOuter, leftCurveInner, rightCurveInner)
    End Function

    Private Sub SplitCurveAlongYAxis(curve As List(Of Point2D), leftCurve As List(Of Point2D), rightCurve As List(Of Point2D))
        Dim lastLeftPoint As Point2D = Nothing
        Dim lastRightPoint As Point2D = Nothing

        ' Unlike the X-axis split there is no wrap edge, so an input that is not already closed
        ' loses its last-to-first edge.
        For i As Integer = 0 To curve.Count - 2 ' Avoid duplicating the last point
            Dim p1 = curve(i)
            Dim p2 = curve(i + 1)

            Dim isLeft1 = p1.X < 0
            Dim isLeft2 = p2.X < 0

            If isLeft1 AndAlso isLeft2 Then
                If lastLeftPoint Is Nothing OrElse Not p1.Equals(lastLeftPoint) Then
                    leftCurve.Add(p1)
                End If

                If Not p2.Equals(p1) Then
                    leftCurve.Add(p2)
                End If

                lastLeftPoint = p2

            ElseIf Not isLeft1 AndAlso Not isLeft2 Then
                If lastRightPoint Is Nothing OrElse Not p1.Equals(lastRightPoint) Then
                    rightCurve.Add(p1)
                End If

                If Not p2.Equals(p1) Then
                    rightCurve.Add(p2)
                End If

                lastRightPoint = p2

            Else
                Dim intersection = CalculateYAxisIntersection(p1, p2)

                If isLeft1 Then
                    If lastLeftPoint Is Nothing OrElse Not p1.Equals(lastLeftPoint) Then
                        leftCurve.Add(p1)
                    End If
                    leftCurve.Add(intersection)

                    If lastRightPoint Is Nothing OrElse Not intersection.Equals(lastRightPoint) Then
                        rightCurve.Add(intersection)
                    End If

                    lastLeftPoint = intersection
                    lastRightPoint = intersection
                Else
                    If lastRightPoint Is Nothing OrElse Not p1.Equals(lastRightPoint) Then
                        rightCurve.Add(p1)
                    End If
                    rightCurve.Add(intersection)

                    If lastLeftPoint Is Nothing OrElse Not intersection.Equals(lastLeftPoint) Then
                        leftCurve.Add(intersection)
                    End If

                    lastRightPoint = intersection
                    lastLeftPoint = intersection
                End If
            End If
        Next
        ' Results are left open: a repeated closing point is removed, the opposite of the X-axis
        ' split, which closes its lists.
        If leftCurve.Count > 1 AndAlso leftCurve.First().Equals(leftCurve.Last()) Then
            leftCurve.RemoveAt(leftCurve.Count - 1)
        End If
        If rightCurve.Count > 1 AndAlso rightCurve.First().Equals(rightCurve.Last()) Then
            rightCurve.RemoveAt(rightCurve.Count - 1)
        End If
    End Sub
    Private Function CalculateYAxisIntersection(p1 As Point2D, p2 As Point2D) As Point2D
        ' As with the X-axis version, only called for edges crossing X = 0, so p2.X differs from
        ' p1.X.
        Dim t As Double = (-p1.X) / (p2.X - p1.X)
        Dim intersectY As Double = p1.Y + t * (p2.Y - p1.Y)
        Return New Point2D(0, intersectY)
    End Function


    Public ReadOnly Property IsValidClosedShape As Boolean
        Get
            Return _IsValidClosedShape
        End Get
    End Property
    Dim _IsValidClosedShape As Boolean
    ''' <summary>
    ''' Needs at least four 3D points, a last point equal to the first and three distinct points. It
    ''' returns True at the first consecutive triple of distinct points whose cross product is not
    ''' exactly zero. A wall segment's five-point rectangle passes; collinear points fail. Each
    ''' OuterCurve3D call recomputes the curve and the panels.
    ''' </summary>
    Private Function GetIsValidClosedShape() As Boolean
        If OuterCurve3D.Count < 4 Then Return False
        If OuterCurve3D.First <> OuterCurve3D.Last Then Return False

        Dim uniquePoints = OuterCurve3D.Distinct().ToList()
        If uniquePoints.Count < 3 Then Return False

        For i = 0 To uniquePoints.Count - 3
            Dim p1 = uniquePoints(i)
            Dim p2 = uniquePoints(i + 1)
            Dim p3 = uniquePoints(i + 2)

            Dim v1 = New Point3D(p2.X - p1.X, p2.Y - p1.Y, p2.Z - p1.Z)
            Dim v2 = New Point3D(p3.X - p1.X, p3.Y - p1.Y, p3.Z - p1.Z)

            Dim normal = New Point3D(
            v1.Y * v2.Z - v1.Z * v2.Y,
            v1.Z * v2.X - v1.X * v2.Z,
            v1.X * v2.Y - v1.Y * v2.X)

            If normal.X <> 0 OrElse normal.Y <> 0 OrElse normal.Z <> 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' "Roof -Y" rejects the zone if any outline point lies above the ridge offset, and "Roof +Y"
    ''' rejects it if any point lies below. Points exactly on the offset pass both. Any other
    ''' location, or an empty outline, gives True. If the ridge offset is Nothing, the comparison is
    ''' treated as False, so that point does not reject the zone.
    ''' </summary>
    Public Function Included(RoofLocation As String) As Boolean
        For Each Curve In OuterCurve
            Select Case RoofLocation
                Case "Roof -Y"
                    If Curve.Y > MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RidgeOffset.Feet.Value Then Return False
                Case "Roof +Y"
                    If Curve.Y < MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RidgeOffset.Feet.Value Then Return False
                Case Else
                    Return True
            End Select
        Next
        Return True
    End Function

End Class
