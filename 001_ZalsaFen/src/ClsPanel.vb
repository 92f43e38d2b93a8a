Imports devDept.Geometry

Imports ZalsaDex
Imports ZalsaDex.Extensions

''' <summary>
''' Marked serializable, so any field added to this class must itself be serializable or serializing
''' a panel will fail.
''' </summary>
<Serializable>
Public Class ClsPanel
    Inherits UniversalParent

    ''' <summary>
    ''' Selects which corners are meaningful: "Trapezoid" uses the four named corners and "Triangle"
    ''' uses PtLwrLeft, PtLwrRight and PtUpr. Methods treat any other value differently: Points and
    ''' VectorLeft read it as a triangle, the coordinate lists read it as four corners, and Edges
    ''' returns an empty collection for it.
    ''' </summary>
    Public Property Shape As String
    ''' <summary>
    ''' Lower-left corner, shared by both shapes; the base edge used by VectorNormal, Edges and Area
    ''' runs from here to PtLwrRight.
    ''' </summary>
    Property PtLwrLeft As New Point3D
    Property PtLwrRight As New Point3D
    ''' <summary>
    ''' The upper corners are read whenever Shape is not "Triangle" by the coordinate lists, and
    ''' regardless of Shape by IsRectangle and RegionPanel.
    ''' </summary>
    Property PtUprLeft As New Point3D
    Property PtUprRight As New Point3D

    ''' <summary>
    ''' Exact string matches on this value drive LayerType, the Is* location tests, Area's choice of
    ''' rotation, Check_Orientation's special cases and the fallback for MWFRSComponent.
    ''' </summary>
    Public Property Location As String ' IE:  Wall_+X, Wall_-X, Wall_+Y, Wall_-Y

    ' Shortening for Location, IE: Wall, Parapet, Etc.  Used When Loading Building (for Labels)

    Private _Desc As String = ""

    ''' <summary>
    ''' While _Desc is blank the getter hands back Location through IfBlank, so a panel built
    ''' without a description labels itself by its location.
    ''' </summary>
    Public Property Desc As String
        Get
            Return IfBlank(_Desc, Location)
        End Get
        Set(Value As String)
            _Desc = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True; setting it False makes OverrideGCPi report a forced zero.
    ''' </summary>
    Property IncludeGCpi As Boolean = True


    'Determine if Returning Gcpi = 0.  Useful for Open Buildings
    Function OverrideGCPi() As Object
        ' Returns Object so a caller can tell a forced zero apart from Nothing, which means no
        ' override and leaves the normal value in place.
        If Not IncludeGCpi Then
            Return 0
        End If
        Return Nothing
    End Function


    Property ReferenceID As String

    ''' <summary>
    ''' Blank means derive the component from Location on every read; see the property getter.
    ''' </summary>
    Private _MWFRSComponent As String

    ''' <summary>
    ''' Until something sets it, the component follows Location through
    ''' Functions_ZalsaFen.ToMWFRSComponent. Clone copies the value the getter returns, so a cloned
    ''' panel stores the derived component and keeps it even if its Location is changed later.
    ''' </summary>
    Property MWFRSComponent As String
        'ASCE Section 26.2 Defines the main wind-force resisting systems (MWFRS) Components
        'They are being utilized to differentiate between enclosed and partially enclosed buildings
        Get
            ' A blank stored value is recomputed on every read, so changing Location also changes
            ' the component until an explicit value is assigned.
            If IsBlank(_MWFRSComponent) Then
                Return Functions_ZalsaFen.ToMWFRSComponent(Location)
            End If
            Return _MWFRSComponent
        End Get
        Set(Value As String)
            _MWFRSComponent = Value
        End Set
    End Property

    ''' <summary>
    ''' Apex of a triangle panel. Trapezoid panels keep it at its default, yet Move and Rotate still
    ''' transform it, Clone copies it, and VectorLeft reads it for any Shape other than "Trapezoid".
    ''' </summary>
    Property PtUpr As New Point3D

    ''' <summary>
    ''' Leaves every point at a fresh Point3D and the strings unset; Clone and the split routines
    ''' build panels with this constructor and then fill them through object initialisers.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Four-corner form. Desc is assigned through the property, so passing an empty description
    ''' keeps the fallback to Location. PtUpr is left at its default.
    ''' </summary>
    Public Sub New(_Location As String, _Shape As String, _PtLwrLeft As Point3D, _PtLwrRight As Point3D,
                   _PtUprLeft As Point3D, _PtUprRight As Point3D, Optional _Desc As String = "", Optional _ReferenceID As String = "")
        Location = _Location

        Shape = _Shape

        PtLwrLeft = _PtLwrLeft
        PtLwrRight = _PtLwrRight
        PtUprLeft = _PtUprLeft
        PtUprRight = _PtUprRight

        Desc = _Desc

        ReferenceID = _ReferenceID
    End Sub

    ''' <summary>
    ''' This constructor leaves PtUprLeft and PtUprRight at a default Point3D. RegionPanel still
    ''' reads them.
    ''' </summary>
    Public Sub New(_Location As String, _Shape As String, _PtLwrLeft As Point3D, _PtLwrRight As Point3D,
                   _PtUpr As Point3D, Optional _Desc As String = "", Optional _ReferenceID As String = "")
        ' Triangle form: the apex goes to PtUpr, which Points, Edges and the coordinate lists read
        ' when Shape is "Triangle".
        Location = _Location

        Shape = _Shape

        PtLwrLeft = _PtLwrLeft
        PtLwrRight = _PtLwrRight
        Me.PtUpr = _PtUpr

        Desc = _Desc

        ReferenceID = _ReferenceID
    End Sub

#Region "Functions and Methods"

    ''' <summary>
    ''' Builds a new panel holding copies of all five points, so moving or rotating the copy leaves
    ''' this panel untouched. Desc and MWFRSComponent are copied through their getters, so a blank
    ''' description becomes the Location text and the derived component becomes a stored one in the
    ''' copy. Parent is carried over as the same object, not a copy.
    ''' </summary>
    Public Function Clone() As ClsPanel
        Return New ClsPanel With {
            .Location = Location,
            .Shape = Shape,
            .PtLwrLeft = PtLwrLeft.Clone,
            .PtLwrRight = PtLwrRight.Clone,
            .PtUprLeft = PtUprLeft.Clone,
            .PtUprRight = PtUprRight.Clone,
            .PtUpr = PtUpr.Clone,
            .Desc = Desc,
            .ReferenceID = ReferenceID,
            .IncludeGCpi = IncludeGCpi,
            .MWFRSComponent = MWFRSComponent,
            .Parent = Parent
        }


    End Function

    Function Panels() As ClsPanel_Collection
        ' Finds the ClsPanel_Collection that owns this panel through Parents.FindParent. The wind
        ' tests check the result for Nothing before using it, and VectorNormal needs it in order
        ' to work.
        Return Parents.FindParent(Of ClsPanel_Collection)(Me)
    End Function

    Private Function PanelsCenterPointWalls() As Point3D
        Return Panels.CenterPointWalls
    End Function

    ''' <summary>
    ''' Takes the cross product of the left edge and the base edge, flips it when its dot product
    ''' with the walls' center point (read as a vector from the origin) is negative, then normalises
    ''' it. Example: base (1,0,0) and left (0,0,1) give left x base = (0,1,0); with CenterPointWalls
    ''' at (0,-5,0) the dot is -5, so the normal becomes (0,-1,0).
    ''' </summary>
    Function VectorNormal() As Vector3D
        Dim VctNormal = Vector3D.Cross(VectorLeft(), VectorBase())
        ' The sign is chosen against the center point's own coordinates rather than against a
        ' vector from this panel to that point, so the result depends on where the origin sits
        ' relative to the building.
        If Vector3D.Dot(PanelsCenterPointWalls(), VctNormal) < 0 Then
            VctNormal = -1 * VctNormal
        End If
        VctNormal.Normalize()
        Return VctNormal
    End Function

    Private Function VectorBase() As Vector3D
        Return New Vector3D(PtLwrLeft, PtLwrRight)
    End Function

    Private Function VectorLeft() As Vector3D
        ' For "Trapezoid" the left edge runs up to PtUprLeft; every other Shape uses the triangle
        ' apex PtUpr.
        Return New Vector3D(PtLwrLeft, If(Shape = "Trapezoid", PtUprLeft, PtUpr))
    End Function

    ''' <summary>
    ''' Turns the panel's extent along the wind axis into a distance from the windward edge. For +X
    ''' or +Y the minimum coordinate is shifted by the offset; for -X or -Y the maximum coordinate
    ''' is subtracted from the offset, so distances grow in the direction the wind travels either
    ''' way. Example: X spanning 2 to 8 with offset 10 gives 12 for "Wind Dir +X" and 10 - 8 = 2 for
    ''' "Wind Dir -X". An unlisted direction returns 0.
    ''' </summary>
    Function StartRelativeWindwardEdge(Dist_Windward_Edge_To_Centroid As Double, WindDirection As String) As Double
        Select Case WindDirection
            Case "Parallel to Ridge", "Wind Dir +X"
                Return X_min() + Dist_Windward_Edge_To_Centroid

            Case "Parallel to Ridge -X", "Wind Dir -X"
                Return Dist_Windward_Edge_To_Centroid - X_max()

            Case "Normal to Ridge", "Wind Dir +Y"
                Return Y_min() + Dist_Windward_Edge_To_Centroid
            Case "Normal to Eave", "Wind Dir -Y"
                Return Dist_Windward_Edge_To_Centroid - Y_max()
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Mirror of StartRelativeWindwardEdge using the opposite bound, so the start never exceeds the
    ''' end for a listed direction. With X spanning 2 to 8 and offset 10 this gives 18 for +X and 10
    ''' - 2 = 8 for -X; an unlisted direction returns 0.
    ''' </summary>
    Function EndRelativeWindwardEdge(Dist_Windward_Edge_To_Centroid As Double, WindDirection As String) As Double
        Select Case WindDirection
            Case "Parallel to Ridge", "Wind Dir +X"
                Return X_max() + Dist_Windward_Edge_To_Centroid

            Case "Parallel to Ridge -X", "Wind Dir -X"
                Return Dist_Windward_Edge_To_Centroid - X_min()

            Case "Normal to Ridge", "Wind Dir +Y"
                Return Y_max() + Dist_Windward_Edge_To_Centroid
            Case "Normal to Eave", "Wind Dir -Y"
                Return Dist_Windward_Edge_To_Centroid - Y_min()
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Swaps left and right on both the lower and upper edges, changing only the labels and leaving
    ''' the geometry where it is; the temporary panel just holds the swapped corners during the
    ''' exchange. PtUpr is not touched, so a triangle's apex stays as it was.
    ''' </summary>
    Friend Sub Flip_About_Y()
        Dim cLP As New ClsPanel()

        cLP.PtLwrLeft = PtLwrRight
        cLP.PtLwrRight = PtLwrLeft
        cLP.PtUprLeft = PtUprRight
        cLP.PtUprRight = PtUprLeft

        PtLwrLeft = cLP.PtLwrLeft.Clone
        PtLwrRight = cLP.PtLwrRight.Clone
        PtUprLeft = cLP.PtUprLeft
        PtUprRight = cLP.PtUprRight

        cLP = Nothing


    End Sub

    ''' <summary>
    ''' Swaps the lower and upper rows while keeping each corner on its own side, so PtLwrLeft and
    ''' PtUprLeft trade places and so do the right corners. PtUpr is not touched.
    ''' </summary>
    Friend Sub Flip_About_X()
        Dim cLP As New ClsPanel()

        cLP.PtLwrLeft = PtUprLeft
        cLP.PtLwrRight = PtUprRight
        cLP.PtUprLeft = PtLwrLeft
        cLP.PtUprRight = PtLwrRight

        PtLwrLeft = cLP.PtLwrLeft.Clone
        PtLwrRight = cLP.PtLwrRight.Clone
        PtUprLeft = cLP.PtUprLeft
        PtUprRight = cLP.PtUprRight

        cLP = Nothing

    End Sub

    ''' <summary>
    ''' Translates all five points in place, PtUpr included, so panels of either shape move
    ''' completely. Because the existing Point3D objects are changed rather than replaced, anything
    ''' else holding the same point instances moves with them; Clone first when that is not wanted.
    ''' </summary>
    Friend Sub Move(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)

        PtLwrLeft.X += X
        PtLwrRight.X += X
        PtUprLeft.X += X
        PtUprRight.X += X
        PtUpr.X += X

        PtLwrLeft.Y += Y
        PtLwrRight.Y += Y
        PtUprLeft.Y += Y
        PtUprRight.Y += Y
        PtUpr.Y += Y

        PtLwrLeft.Z += Z
        PtLwrRight.Z += Z
        PtUprLeft.Z += Z
        PtUprRight.Z += Z
        PtUpr.Z += Z

    End Sub

    Public Sub Move(point As Point3D)
        ' Convenience overload that treats the point's coordinates as the offset to add.
        Move(point.X, point.Y, point.Z)
    End Sub


    ''' <summary>
    ''' Rotates all five points in place about an axis through CenterPoint, with the angle in
    ''' radians. Area clones the panel before calling this so that its own corners stay put.
    ''' </summary>
    Public Sub Rotate(Rotation_Axis As Vector3D, Rotation_Angle_Rad As Double, Optional CenterPoint As Point3D = Nothing)
        Dim tRot As New Transformation

        ' A class-typed Optional parameter can only default to Nothing, so the origin is
        ' substituted here.
        If CenterPoint Is Nothing Then
            CenterPoint = New Point3D(0, 0, 0)
        End If
        tRot.Rotation(Rotation_Angle_Rad, Rotation_Axis, CenterPoint)

        PtLwrLeft.TransformBy(tRot)
        PtLwrRight.TransformBy(tRot)
        PtUprLeft.TransformBy(tRot)
        PtUprRight.TransformBy(tRot)
        PtUpr.TransformBy(tRot)
    End Sub

    ''' <summary>
    ''' Three values for "Triangle" (the base corners and the apex) and the four named corners for
    ''' any other Shape. X_min, X_max, MidPoint and GetXYZList all build on these lists and
    ''' therefore follow the same rule.
    ''' </summary>
    Public Function X_List() As List(Of Double)
        If Shape = "Triangle" Then
            Return New List(Of Double) From {
                PtLwrLeft.X, PtLwrRight.X, PtUpr.X
            }
        End If

        Return New List(Of Double) From {
            PtLwrLeft.X, PtLwrRight.X, PtUprLeft.X, PtUprRight.X
        }

    End Function

    Public Function Y_List() As List(Of Double)
        ' Same selection rule as X_List, applied to Y.
        If Shape = "Triangle" Then
            Return New List(Of Double) From {
            PtLwrLeft.Y, PtLwrRight.Y, PtUpr.Y
        }
        End If

        Return New List(Of Double) From {
            PtLwrLeft.Y, PtLwrRight.Y, PtUprLeft.Y, PtUprRight.Y
        }

    End Function

    Public Function Z_List() As List(Of Double)
        ' Same selection rule as X_List, applied to Z.
        If Shape = "Triangle" Then
            Return New List(Of Double) From {
            PtLwrLeft.Z, PtLwrRight.Z, PtUpr.Z}
        End If

        Return New List(Of Double) From {
            PtLwrLeft.Z, PtLwrRight.Z, PtUprLeft.Z, PtUprRight.Z
        }

    End Function

    ''' <summary>
    ''' The bounds are Min and Max over the coordinate lists, which always hold three or four
    ''' values, so an empty sequence cannot reach Enumerable.Min or Enumerable.Max here.
    ''' </summary>
    Friend Function X_min() As Double
        Return Enumerable.Min(X_List)

    End Function

    Friend Function X_max() As Double
        Return Enumerable.Max(X_List)
    End Function

    Friend Function Y_min() As Double
        Return Enumerable.Min(Y_List)
    End Function

    Friend Function Y_max() As Double
        Return Enumerable.Max(Y_List)
    End Function

    Friend Function Z_max() As Double
        Return Enumerable.Max(Z_List)
    End Function

    Friend Function Z_min() As Double
        Return Enumerable.Min(Z_List)
    End Function

    ''' <summary>
    ''' Averages the three corners of a "Triangle" and the four trapezoid corners otherwise.
    ''' </summary>
    Public Function MidPoint() As Point3D
        ' Example: corners (0,0,0), (4,0,0), (0,2,0) and (4,2,0) average to (2,1,0). For a
        ' trapezoid whose parallel sides differ in length, this vertex average is not the same
        ' point as the centroid of the area.
        Return New Point3D With {
            .X = Enumerable.Average(X_List),
            .Y = Enumerable.Average(Y_List),
            .Z = Enumerable.Average(Z_List)
        }
    End Function


    ''' <summary>
    ''' Trapezoid order is lower-left, lower-right, upper-left, upper-right, which zigzags across
    ''' the panel rather than walking its boundary; PointsCcW gives the walking order. Any Shape
    ''' other than "Trapezoid" returns the three triangle points, and GetZForPointXY reads the first
    ''' three entries of this list.
    ''' </summary>
    Public Function Points() As List(Of Point3D)
        Select Case Shape
            Case "Trapezoid"
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUprLeft, PtUprRight
                }

            Case "Triangle"
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUpr
                }

            Case Else
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUpr
                }

        End Select
    End Function

    ''' <summary>
    ''' Boundary walk lower-left, lower-right, upper-right, upper-left. Whether it runs
    ''' counter-clockwise in plan depends on how the corners were labelled, which Check_Orientation,
    ''' Sort_Point3dList_Clockwise and VerifyPointArrangement set.
    ''' </summary>
    Public Function PointsCcW() As List(Of Point3D)
        Select Case Shape
            Case "Trapezoid"
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUprRight, PtUprLeft
                }

            Case "Triangle"
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUpr
                }

            Case Else
                Return New List(Of Point3D) From {
                    PtLwrLeft, PtLwrRight, PtUpr
                }

        End Select
    End Function

    ''' <summary>
    ''' Appends rather than replaces, so a caller can gather the coordinates of several panels into
    ''' the same three lists; the lists must already exist when passed in.
    ''' </summary>
    Public Sub GetXYZList(ByRef XList As List(Of Double), ByRef YList As List(Of Double), ByRef ZList As List(Of Double))

        XList.AddRange(X_List)
        YList.AddRange(Y_List)
        ZList.AddRange(Z_List)
    End Sub

    ''' <summary>
    ''' A plan-view test that first filters by component against the global CC location setting:
    ''' when that setting is "Floor" only floor panels can answer True, otherwise only roof and
    ''' overhang panels can. It then runs an even-odd ray cast over the PointsCcW outline using X
    ''' and Y only, so Z never matters.
    ''' </summary>
    Public Function IsPointUnderRoof(PointXY As Point2D) As Boolean
        If MainMenuGlobal.ASCE.CCSettings.CCLocation = "Floor" Then
            If MWFRSComponent.NotIn("Floor") Then Return False

        Else
            If MWFRSComponent.NotIn("Roof", "Overhang") Then
                Return False

            End If
        End If

        Dim inside As Boolean = False
        Dim p1X As Double, p1Y As Double
        Dim P2X As Double, p2Y As Double
        ' j starts at the last vertex, so the first edge examined is the closing edge from the
        ' last point back to the first.
        Dim j As Integer = PointsCcW.Count - 1

        For i As Integer = 0 To PointsCcW.Count - 1
            p1X = PointsCcW(i).X
            p1Y = PointsCcW(i).Y
            P2X = PointsCcW(j).X
            p2Y = PointsCcW(j).Y

            ' Recognizes edge of roof as being under roof
            If IsPointOnLineSegment(PointXY, New Point2D(p1X, p1Y), New Point2D(P2X, p2Y)) Then
                Return True

            End If

            ' Toggles when a horizontal ray from the point toward +X crosses edge j-i. The Y test
            ' requires the edge to straddle the point's Y, which also keeps p2Y - p1Y from being
            ' zero in the division, and the X test compares against the edge's X at that Y.
            ' Example: square 0..10 and point (5,5); only the edges at X = 0 and X = 10 straddle Y
            ' = 5, only X = 10 lies to the right, so one toggle gives True.
            If ((p1Y > PointXY.Y) <> (p2Y > PointXY.Y)) AndAlso (PointXY.X < (P2X - p1X) * (PointXY.Y - p1Y) / (p2Y - p1Y) + p1X) Then
                inside = Not inside

            End If

            ' Moving j to i keeps the pair as consecutive vertices on the next pass.
            j = i

        Next

        Return inside

    End Function

    ''' <summary>
    ''' Three plan checks in order. First the 2D cross product must lie within 0.0001 of zero; since
    ''' that product equals the segment length times the point's distance from the line, the allowed
    ''' offset shrinks as segments get longer. Then the projection onto the segment must lie between
    ''' 0 and the squared length. Example: segment (0,0)-(4,0) with point (2,0) gives cross 0, dot 8
    ''' and squared length 16, so True; point (5,0) gives dot 20 &gt; 16, so False.
    ''' </summary>
    Private Function IsPointOnLineSegment(Point As Point2D, StartPt As Point2D, EndPt As Point2D) As Boolean
        Dim crossProduct As Double = (Point.Y - StartPt.Y) * (EndPt.X - StartPt.X) - (Point.X - StartPt.X) * (EndPt.Y - StartPt.Y)

        If Math.Abs(crossProduct) > 0.0001 Then
            Return False ' Not collinear
        End If

        Dim dotProduct As Double = (Point.X - StartPt.X) * (EndPt.X - StartPt.X) + (Point.Y - StartPt.Y) * (EndPt.Y - StartPt.Y)

        If dotProduct < 0 Then
            Return False ' Outside the segment start
        End If

        Dim squaredLength As Double = (EndPt.X - StartPt.X) ^ 2 + (EndPt.Y - StartPt.Y) ^ 2
        If dotProduct > squaredLength Then
            Return False ' Outside the segment end
        End If

        Return True ' The point lies on the segment
    End Function


    ''' <summary>
    ''' Uses only the first three entries of Points, so for a trapezoid the plane passes through the
    ''' lower-left, lower-right and upper-left corners and the upper-right corner is assumed to lie
    ''' on it. Example: points (0,0,0), (10,0,0) and (0,10,5) give A = 0, B = -50, C = 100 and D =
    ''' 0, so at (4,6) z = (50 * 6) / 100 = 3.
    ''' </summary>
    Public Function GetZForPointXY(PointXY As Point2D) As Double
        'Returns the Corresponding Z Location for the Point along the Plane
        If Points.Count < 3 Then
            Throw New Exception("Not enough points to define a plane.")
        End If

        ' Get three points from the list to define a plane
        Dim pt1 As Point3D = Points(0)
        Dim pt2 As Point3D = Points(1)
        Dim pt3 As Point3D = Points(2)

        ' Calculate the coefficients of the plane equation Ax + By + Cz + D = 0
        ' A = (y2 - y1) * (z3 - z1) - (z2 - z1) * (y3 - y1)
        ' B = (z2 - z1) * (x3 - x1) - (x2 - x1) * (z3 - z1)
        ' C = (x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1)
        ' D = -(A*x1 + B*y1 + C*z1)

        Dim A As Double = (pt2.Y - pt1.Y) * (pt3.Z - pt1.Z) - (pt2.Z - pt1.Z) * (pt3.Y - pt1.Y)
        Dim B As Double = (pt2.Z - pt1.Z) * (pt3.X - pt1.X) - (pt2.X - pt1.X) * (pt3.Z - pt1.Z)
        Dim C As Double = (pt2.X - pt1.X) * (pt3.Y - pt1.Y) - (pt2.Y - pt1.Y) * (pt3.X - pt1.X)
        Dim D As Double = -(A * pt1.X + B * pt1.Y + C * pt1.Z)

        ' Check if the plane is vertical in Z
        ' Rearrange to solve for z: Ax + By + Cz + D = 0 => z = (-A*x - B*y - D) / C
        If Math.Abs(C) < 0.000001 Then
            Throw New Exception("Plane is vertical or nearly vertical; cannot solve for Z.")
        End If

        ' Solve for z using the plane equation
        Dim z As Double = (-A * PointXY.X - B * PointXY.Y - D) / C

        Return z

    End Function



    ''' <summary>
    ''' A triangle gives base, left side and right side; a trapezoid gives base, left, right and
    ''' top. Each edge carries this panel's MWFRSComponent. Any other Shape yields an empty
    ''' collection.
    ''' </summary>
    Function Edges() As ClsPanelEdgeCollection
        Dim cLPEC As New ClsPanelEdgeCollection

        Select Case Shape
            Case "Triangle"

                cLPEC.Add(New ClsPanelEdge(PtLwrLeft, PtLwrRight, MWFRSComponent))
                cLPEC.Add(New ClsPanelEdge(PtLwrLeft, PtUpr, MWFRSComponent))
                cLPEC.Add(New ClsPanelEdge(PtLwrRight, PtUpr, MWFRSComponent))


            Case "Trapezoid"
                cLPEC.Add(New ClsPanelEdge(PtLwrLeft, PtLwrRight, MWFRSComponent))
                cLPEC.Add(New ClsPanelEdge(PtLwrLeft, PtUprLeft, MWFRSComponent))
                cLPEC.Add(New ClsPanelEdge(PtLwrRight, PtUprRight, MWFRSComponent))
                cLPEC.Add(New ClsPanelEdge(PtUprLeft, PtUprRight, MWFRSComponent))

        End Select

        Return cLPEC

    End Function

    Private Function HorizontalEdge() As ClsPanelEdge
        ' Returns the first edge reporting IsHorizontal, in Edges order, so a trapezoid's base
        ' wins over its top. The result is Nothing when no edge qualifies, so IsNormalToWind and
        ' IsSide need the panel to have at least one horizontal edge.
        Return Edges().FirstOrDefault(Function(x) x.IsHorizontal)
    End Function

    ''' <summary>
    ''' True only when Shape is "Trapezoid" and the corners fail IsRectangle, that is, for a
    ''' non-rectangular quadrilateral. The ByRef argument receives Parallel_Axis's letter on every
    ''' call, even for rectangles and triangles.
    ''' </summary>
    Private Function IsTrapezoid(Optional ByRef Parallel_Side_Direction As String = "") As Boolean

        Dim bIsRectangle As Boolean = IsRectangle()

        If Shape = "Trapezoid" Then
            IsTrapezoid = Not bIsRectangle
        Else
            IsTrapezoid = False
        End If

        Parallel_Side_Direction = Parallel_Axis()

    End Function

    ''' <summary>
    ''' Checks three corner angles, each against 90 degrees within 1% (about 89.1 to 90.9 degrees):
    ''' at the lower-left between the left and base edges, at the lower-right between its right edge
    ''' and the base, and at the upper-right between the right edge and the top. A planar
    ''' quadrilateral with three right angles has a fourth. The four named corners are read whatever
    ''' Shape is.
    ''' </summary>
    Private Function IsRectangle() As Boolean
        Dim vctLU As New Vector3D(PtLwrLeft, PtUprLeft)
        Dim vctLL As New Vector3D(PtLwrLeft, PtLwrRight)
        Dim vctRU As New Vector3D(PtLwrRight, PtUprRight)
        Dim vctRL As New Vector3D(PtLwrRight, PtLwrLeft)
        Dim vctUR As New Vector3D(PtUprRight, PtLwrRight)
        Dim vctUL As New Vector3D(PtUprRight, PtUprLeft)

        vctLU.Normalize()
        vctLL.Normalize()
        vctRU.Normalize()
        vctRL.Normalize()
        vctUR.Normalize()
        vctUL.Normalize()


        ' AngleBetween works on the normalised vectors and the bounds are expressed in radians
        ' around PI / 2.
        Dim AngRadLU_LL As Double = Math.Abs(Vector3D.AngleBetween(vctLU, vctLL))
        Dim AngRadRU_RL As Double = Math.Abs(Vector3D.AngleBetween(vctRU, vctRL))
        Dim AngRadUR_UL As Double = Math.Abs(Vector3D.AngleBetween(vctUR, vctUL))

        Dim IsRectang As Boolean = True

        If AngRadLU_LL < Math.PI / 2 * 0.99 Or AngRadLU_LL > Math.PI / 2 * 1.01 Then
            IsRectang = False

        End If

        If AngRadRU_RL < Math.PI / 2 * 0.99 Or AngRadRU_RL > Math.PI / 2 * 1.01 Then
            IsRectang = False

        End If

        If AngRadUR_UL < Math.PI / 2 * 0.99 Or AngRadUR_UL > Math.PI / 2 * 1.01 Then
            IsRectang = False

        End If

        Return IsRectang

    End Function

    ''' <summary>
    ''' Only for "Triangle": collects the three points' X, Y and Z values through
    ''' List_Add_Unique_Object and encodes which axes they line up with into the ByRef string. Two X
    ''' values set "Y", two Y values append "X" (so both together give "YX"), and a single X value
    ''' with two Z values replaces the result with "Y". Any other Shape returns False without
    ''' touching the argument.
    ''' </summary>
    Private Function IsTriangle(Optional ByRef Side_Parallel_To_Wind As String = "") As Boolean
        IsRectangle()

        'Returns true if shape is Triangle, IsTriangle Returns if Triangles are parallel to wind, Sides_Parallel_TO_Wind gives normals is Stacked, Quadrant 4 Configuration, Exists for six configurations
        'Required By ComponentsAndCladdingTriangles()
        If Shape = "Triangle" Then
            Dim lstX As New List(Of Double)
            Dim lstY As New List(Of Double)
            Dim lstZ As New List(Of Double)

            List_Add_Unique_Object(lstX, PtLwrLeft.X)
            List_Add_Unique_Object(lstX, PtLwrRight.X)
            List_Add_Unique_Object(lstX, PtUpr.X)

            List_Add_Unique_Object(lstY, PtLwrLeft.Y)
            List_Add_Unique_Object(lstY, PtLwrRight.Y)
            List_Add_Unique_Object(lstY, PtUpr.Y)

            List_Add_Unique_Object(lstZ, PtLwrLeft.Z)
            List_Add_Unique_Object(lstZ, PtLwrRight.Z)
            List_Add_Unique_Object(lstZ, PtUpr.Z)

            'PArallel To Y_Axis, X-Axis Constant, Z is Not Constant
            If lstX.Count = 2 Then Side_Parallel_To_Wind = "Y"

            ' Parralel To X_Axis, Y-Axis Constant
            If lstY.Count = 2 Then Side_Parallel_To_Wind &= "X"

            If lstX.Count = 1 Then
                If lstZ.Count = 2 Then
                    Side_Parallel_To_Wind = "Y"
                End If
            End If

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reports which global axis the panel lines up with. It first looks for any edge parallel to
    ''' X, Y or Z within 0.01, then tests the plane-normal vector's components against zero with
    ''' ElevMatch. The flags are read in the order X, Y, Z and the first one set wins. When a letter
    ''' is returned, Vec3D and Axis both hold that unit axis; with no match the result is "" and
    ''' Axis is Nothing.
    ''' </summary>
    Private Function Parallel_Axis(Optional ByRef Vec3D As Vector3D = Nothing, Optional ByRef Axis As Vector3D = Nothing, Optional ByRef PtOnVec3D As Point3D = Nothing) As String

        'Returns Vector of Which Vector and the Axis that it is Parallel And a Point on that Vector
        Dim LstVec3d As New List(Of Vector3D)

        ' Edges are base, left, right and top for a trapezoid, and base and the two sides to PtUpr
        ' for any other Shape.
        If Shape = "Trapezoid" Then
            LstVec3d.Add(New Vector3D(PtLwrLeft, PtLwrRight))
            LstVec3d.Add(New Vector3D(PtLwrLeft, PtUprLeft))
            LstVec3d.Add(New Vector3D(PtLwrRight, PtUprRight))
            LstVec3d.Add(New Vector3D(PtUprLeft, PtUprRight))
        Else
            LstVec3d.Add(New Vector3D(PtLwrLeft, PtLwrRight))
            LstVec3d.Add(New Vector3D(PtLwrLeft, PtUpr))
            LstVec3d.Add(New Vector3D(PtLwrRight, PtUpr))

        End If

        Dim MyPointList As New List(Of Point3D)
        If Shape = "Trapezoid" Then
            MyPointList.Add(PtLwrLeft)
            MyPointList.Add(PtUprLeft)
            MyPointList.Add(PtLwrRight)
            MyPointList.Add(PtUprRight)
        Else
            MyPointList.Add(PtLwrLeft)
            MyPointList.Add(PtLwrRight)
            MyPointList.Add(PtUpr)
        End If

        Dim IsParallelX As Boolean
        Dim IsParallelY As Boolean
        Dim IsParallelZ As Boolean

        ' Ensure All Vectors are Unit VEctors
        For Each rVec3D As Vector3D In LstVec3d
            rVec3D.Normalize()
        Next

        ' Initialize Parameters
        IsParallelX = False
        IsParallelY = False
        IsParallelZ = False

        Dim IntLoop As Integer = 0

        ' Loop Through all Vectors
        For Each rVec As Vector3D In LstVec3d

            ' Check if Vector is Parallel to Axis
            If Vector3D.AreParallel(rVec, Vector3D.AxisX, 0.01) Then
                IsParallelX = True
                Vec3D = rVec
                PtOnVec3D = MyPointList(IntLoop)

            End If

            If Vector3D.AreParallel(rVec, Vector3D.AxisY, 0.01) Then
                IsParallelY = True
                Vec3D = rVec
                PtOnVec3D = MyPointList(IntLoop)

            End If

            If Vector3D.AreParallel(rVec, Vector3D.AxisZ, 0.01) Then
                IsParallelZ = True
                Vec3D = rVec
                PtOnVec3D = MyPointList(IntLoop)

            End If


            IntLoop += 1
        Next

        Dim MyPlane As New Plane(MyPointList(0), MyPointList(1), MyPointList(2))
        Dim PlaneNormal As New Vector3D(MyPointList(0), MyPointList(1), MyPointList(2))

        Dim dX As Double = Vector3D.Dot(PlaneNormal, Vector3D.AxisX)
        Dim dY As Double = Vector3D.Dot(PlaneNormal, Vector3D.AxisY)
        Dim dZ As Double = Vector3D.Dot(PlaneNormal, Vector3D.AxisZ)

        ' The ElseIf chain lets the plane test set at most one extra flag, checked X first, then
        ' Y, then Z.
        If ElevMatch(0, dX) Then
            IsParallelX = True

        ElseIf ElevMatch(0, dY) Then
            IsParallelY = True

        ElseIf ElevMatch(0, dZ) Then
            IsParallelZ = True

        End If

        ' Because X is tested first, a wall standing in the XZ plane, which has edges along both X
        ' and Z, reports "X".
        If IsParallelX Then
            Parallel_Axis = "X"
            Axis = Vector3D.AxisX
            Vec3D = Vector3D.AxisX

        ElseIf IsParallelY Then
            Parallel_Axis = "Y"
            Axis = Vector3D.AxisY
            Vec3D = Vector3D.AxisY

        ElseIf IsParallelZ Then
            Parallel_Axis = "Z"
            Axis = Vector3D.AxisZ
            Vec3D = Vector3D.AxisZ

        Else
            Parallel_Axis = ""
            Axis = Nothing

        End If

    End Function

    ''' <summary>
    ''' Maps Location to a layer name by exact string match. "Floor" and "Substructure" pass through
    ''' unchanged and any unlisted value becomes "Other", so a new Location string has to be added
    ''' here or it is filed under "Other".
    ''' </summary>
    Function LayerType() As String

        Select Case Location
            Case "Wall_-X", "Wall_+X", "Wall_-Y", "Wall_+Y", "WallLocations.Interior"
                Return "Wall"

            Case "Parapet_-X", "Parapet_+X", "Parapet_-Y", "Parapet_+Y"
                Return "Parapet"

            Case "Fascia_-X", "Fascia_+X", "Fascia_-Y", "Fascia_+Y"
                Return "Fascia"

            Case "Roof_-X", "Roof_-Y", "Roof_+X", "Roof_+Y", "RoofLocations.Flat", "Roof", "RoofLocations.End1", "RoofLocations.End2",
                 "Roof_+X-Y", "Roof_+X+Y", "Roof_-X-Y", "Roof_-X+Y"
                Return "Roof"

            Case "OH_-X", "OH_-Y", "OH_+X", "OH_+Y", "OH_X", "OH_Y", "OH_+X+Y", "OH_+X-Y", "OH_-X+Y", "OH_-X-Y",
                 "OH_END1_-Y", "OH_END2_-X", "OH_END1_+Y", "OH_END2_+X", "OH_+Y+X", "OH_+Y-X", "OH_-Y+X", "OH_-Y-X",
                 "OH_END1_-X", "OH_ALL"
                Return "Overhang"

            Case "Soffit", "Soffit_-X", "Soffit_-Y", "Soffit_+X", "Soffit_+Y"
                Return "Soffit"

            Case "Solar Panels on Roof", "Solar Panels on Ground"
                Return "Solar"

            Case "Stilt_-X", "Stilt_+X", "Stilt_-Y", "Stilt_+Y"
                Return "Stilts"
            Case "Floor", "Substructure"
                Return Location
            Case Else
                Return "Other"

        End Select

    End Function

    ''' <summary>
    ''' Computes the area two ways. dArea comes from side lengths: length times width for a
    ''' rectangle, or for other trapezoids a split into primary shapes whose parts are summed.
    ''' ComputedArea lays the boundary flat in 2D and applies the shoelace formula. Panels that pass
    ''' IsRectangle return dArea and every other panel returns ComputedArea.
    ''' </summary>
    Friend Function Area() As Double
        'Needed For Roughness Length
        Dim dArea As Double = 0.0
        Dim vecJ As New Vector3D(0, 1, 0)        ' Bug Fix when one of the Rotation Axis is the Y Axis
        Dim dAngleRad As Double = 0        ' Bug Fix when one of the Rotation Axis is the Y Axis

        If Shape = "Trapezoid" Then
            ' Rectangle: base length times left-side length; a 4 by 3 panel gives 12.
            If IsRectangle() Then
                Dim vecU As New Vector3D(PtLwrLeft, PtLwrRight)
                Dim vecV As New Vector3D(PtLwrLeft, PtUprLeft)
                Dim Length_U As Double = vecU.Length
                Dim Length_V As Double = vecV.Length

                Dim AreaPart As Double = Length_U * Length_V
                dArea += AreaPart

            Else

                ' Walls, parapets and fascias on the -X side are turned 90 degrees about Y first.
                ' That rotation carries a plane of constant X onto a plane of constant Z, giving
                ' the "Wind Dir +X" split below a layout it can cut along X.
                If Location.In("Wall_-X", "Parapet_-X", "Fascia_-X") Then
                    dAngleRad = Math.PI / 2
                    vecJ = New Vector3D(0, 1, 0)

                Else
                    dAngleRad = 0
                End If

                ' The rotation is applied to a clone so this panel's own corners are not moved.
                Dim tmpPanel As ClsPanel = Me.Clone

                tmpPanel.Rotate(vecJ, dAngleRad)
                ' Trapezoid pieces are measured as base length times left-side length; triangle
                ' pieces use Heron's formula.
                For Each dPanel As ClsPanel In tmpPanel.Split_Into_Primary_Shapes("Wind Dir +X")
                    If dPanel.Shape = "Trapezoid" Then
                        Dim vecU As New Vector3D(dPanel.PtLwrLeft, dPanel.PtLwrRight)
                        Dim vecV As New Vector3D(dPanel.PtLwrLeft, dPanel.PtUprLeft)
                        Dim Length_U As Double = vecU.Length
                        Dim Length_V As Double = vecV.Length

                        Dim AreaPart As Double = Length_U * Length_V
                        dArea += AreaPart

                    Else
                        Dim vecA As New Vector3D(dPanel.PtLwrLeft, dPanel.PtLwrRight)
                        Dim vecB As New Vector3D(dPanel.PtLwrLeft, dPanel.PtUpr)
                        Dim vecC As New Vector3D(dPanel.PtUpr, dPanel.PtLwrRight)
                        Dim Length_a As Double = vecA.Length
                        Dim Length_b As Double = vecB.Length
                        Dim Length_c As Double = vecC.Length

                        Dim S As Double = (Length_a + Length_b + Length_c) * 0.5
                        ' Heron's formula from the three side lengths; sides 3, 4 and 5 give s = 6
                        ' and area sqrt(6 * 3 * 2 * 1) = 6.
                        Dim AreaPart As Double = (S * (S - Length_a) * (S - Length_b) * (S - Length_c)) ^ 0.5
                        dArea += AreaPart
                    End If
                Next dPanel
            End If
        Else
            ' A triangle panel goes straight to Heron's formula on its base, left and right sides.
            Dim vecA As New Vector3D(PtLwrLeft, PtLwrRight)
            Dim vecB As New Vector3D(PtLwrLeft, PtUpr)
            Dim vecC As New Vector3D(PtUpr, PtLwrRight)
            Dim Length_a As Double = vecA.Length
            Dim Length_b As Double = vecB.Length
            Dim Length_c As Double = vecC.Length

            Dim S As Double = (Length_a + Length_b + Length_c) * 0.5
            dArea = (S * (S - Length_a) * (S - Length_b) * (S - Length_c)) ^ 0.5
        End If

        Dim Pts As List(Of Point3D)

        ' Panels standing on the X sides are turned 90 degrees about Y, and those on the Y sides
        ' 90 degrees about X, which takes a plane of constant Y onto a plane of constant Z. Either
        ' way the outline is brought to lie flat before it is walked; every other Location uses
        ' its points as stored.
        Select Case Location
            Case "Wall_+X", "Wall_-X", "Parapet_+X", "Parapet_-X", "Fascia_-X", "Fascia_+X"
                Dim tmpPanel As ClsPanel = Clone()
                dAngleRad = Math.PI / 2
                vecJ = New Vector3D(0, 1, 0)
                tmpPanel.Rotate(vecJ, dAngleRad)
                Pts = tmpPanel.Points
            Case "Wall_+Y", "Wall_-Y", "Parapet_+Y", "Parapet_-Y", "Fascia_-Y", "Fascia_+Y"
                Dim tmpPanel As ClsPanel = Clone()
                dAngleRad = Math.PI / 2
                vecJ = New Vector3D(1, 0, 0)
                tmpPanel.Rotate(vecJ, dAngleRad)
                Pts = tmpPanel.Points
            Case Else
                Pts = Points
        End Select

        ' Sort List Descending Y, Ascending X and Ascending Z And Return Bottom Left Point
        Dim lstPtsSrtedBtmLeft As List(Of Point3D) = Sort_Point3dList_Clockwise(Pts, True)
        ' Create List for Vector3Ds  And Initial Values
        Dim lstVectors3D As New List(Of Vector3D)
        Dim Vec1_Store_Orig As New Vector3D    ' Stores First Vector
        Dim PtOfInter_Store_Orig As New Point3D    ' Stores The Point of Intersection
        Dim vecAxis_Store_Orig As New Vector3D    ' Stores The Axis of Rotation
        Dim Parallel_Axis_Str As String

        ' Parallel_Axis runs on this panel's unrotated corners. Whenever it returns a letter,
        ' Vec1_Store_Orig holds that unit axis, which serves as the rotation axis for flattening
        ' the edges below.
        Parallel_Axis_Str = Parallel_Axis(Vec1_Store_Orig, vecAxis_Store_Orig, PtOfInter_Store_Orig)
        ' Next Rotate Each Vector to XZ Plane.  Determine is so... Then Determine just which Axis. Check if Both Equal to Account for Rectangular Shapes
        Dim tRot As New Transformation
        ' Origin Point
        Dim ptOrig As New Point3D
        ' End Point
        Dim ptEnd As New Point3D
        ' Convert To Vector Points
        Dim vec1 As New Vector3D
        ' Builds one vector per consecutive pair of sorted points; the closing edge back to the
        ' first point is not added here because the shoelace sum closes the outline itself.
        For idx As Integer = 0 To lstPtsSrtedBtmLeft.Count - 2

            ptOrig = lstPtsSrtedBtmLeft(idx)
            ptEnd = lstPtsSrtedBtmLeft(idx + 1)
            vec1 = New Vector3D(ptOrig, ptEnd)
            Dim ToMovevec1 As Vector3D = vec1.Clone
            Dim Tmpvec1 As Vector3D = vec1.Clone

            tRot = New Transformation
            Dim IsParallelToAxis As Boolean = False
            Dim Angle As Double
            ' For an X-aligned panel the edge's tilt is Z over Y, and for a Y-aligned panel it is
            ' Z over X. Edges with no component in that denominator, and panels aligned with
            ' neither axis, keep their vector unchanged.
            If Parallel_Axis_Str = "X" Then
                If IsNotZero(vec1.Y) Then
                    Angle = Math.Atan((vec1.Z / vec1.Y))
                    IsParallelToAxis = True
                End If

            ElseIf Parallel_Axis_Str = "Y" Then
                If IsNotZero(vec1.X) Then
                    Angle = Math.Atan((vec1.Z / vec1.X))
                    IsParallelToAxis = True
                End If

            End If

            ' Rotates a copy of the edge by +Angle and another by -Angle about the axis, keeping
            ' the first when its Z is under 0.01 and the second otherwise. Rotation keeps length,
            ' so an edge (0,3,4) on an X-aligned panel, with Angle = atan(4/3), is laid flat as a
            ' vector of length 5 in the XY plane.
            If IsParallelToAxis Then
                tRot.Rotation(Angle, Vec1_Store_Orig)
                ToMovevec1.TransformBy(tRot)

                tRot.Rotation(-Angle, Vec1_Store_Orig)
                Tmpvec1.TransformBy(tRot)

                If Math.Abs(ToMovevec1.Z) < 0.01 Then
                    lstVectors3D.Add(ToMovevec1.Clone)
                Else
                    lstVectors3D.Add(Tmpvec1.Clone)
                End If
            Else
                lstVectors3D.Add(vec1.Clone)
            End If

        Next

        Dim NewPointList As New List(Of Point2D)
        ' Create Point At Zero, Zero
        Dim ComputePtInitial As New Point2D()
        Dim IntLoop As Integer = 0
        Dim vecTempNoZ As New Vector2D()
        NewPointList.Add(New Point2D(0, 0))

        ' Walks from (0,0) adding each flattened edge in turn. Example: vectors (4,0,0), (0,3,0)
        ' and (-4,0,0) produce the points (0,0), (4,0), (4,3) and (0,3).
        For Each rVector3D As Vector3D In lstVectors3D

            Dim dLength As Double = rVector3D.Length

            ' The unit vector's X and Y scaled back by the full length equal the vector's own X
            ' and Y, so any Z that remains after flattening is simply dropped.
            rVector3D.Normalize()
            vecTempNoZ.X = rVector3D.X
            vecTempNoZ.Y = rVector3D.Y

            ComputePtInitial = NewPointList(IntLoop) + (dLength * vecTempNoZ)
            NewPointList.Add(ComputePtInitial.Clone)
            IntLoop += 1

        Next

        Dim Sigma1 As Double = 0
        Dim Sigma2 As Double = 0

        ' https://www.mathopenref.com/coordpolygonarea2.html
        For idx As Integer = 0 To NewPointList.Count - 2
            Dim ptLocal As Point2D = NewPointList(idx)
            Dim ptNext As Point2D = NewPointList(idx + 1)
            Sigma1 += ptLocal.X * ptNext.Y
            Sigma2 += ptNext.X * ptLocal.Y
        Next

        Dim ptLastLocal As Point2D = NewPointList(NewPointList.Count - 1)
        Dim ptFirstLocal As Point2D = NewPointList(0)
        ' The wrap-around terms from the last point back to the first close the polygon, and the
        ' absolute value makes the result independent of the walking direction.
        Dim ComputedArea As Double = 0.5 * Math.Abs(Sigma1 + ptLastLocal.X * ptFirstLocal.Y - Sigma2 - ptFirstLocal.X * ptLastLocal.Y)
        Dim dArea2 As Double

        ' Rectangles keep the side-length result; every other panel takes the flattened shoelace
        ' result.
        If IsRectangle() = False Then
            dArea2 = ComputedArea

        Else
            dArea2 = dArea

        End If

        Dim Difference As Double = Math.Abs(ComputedArea - dArea)
        Return dArea2

    End Function

    ''' <summary>
    ''' Relabels the panel's corners in place by passing its Points through
    ''' Sort_Point3dList_Clockwise with UpdatePanelPoints set; the returned list is discarded.
    ''' Chimney panels are left alone. Floors, -Y stilts with a positive lower-left Y and -X stilts
    ''' with a positive lower-left X are sorted with Clockwise False, which for four corners swaps
    ''' each side's pair as written back.
    ''' </summary>
    Sub Check_Orientation()

        Dim bCheckOrientation As Boolean = True

        If Location.In("Chimney") Then
            Exit Sub

        End If

        If Location.In("Floor") Then
            bCheckOrientation = False

        End If

        If Location = "Stilt_-Y" And PtLwrLeft.Y > 0 Then
            bCheckOrientation = False

        End If

        If Location = "Stilt_-X" And PtLwrLeft.X > 0 Then
            bCheckOrientation = False

        End If

        Dim MyPoints As List(Of Point3D) = Points()

        Sort_Point3dList_Clockwise(MyPoints, bCheckOrientation, True)

    End Sub

    ''' <summary>
    ''' Rotates the clockwise list so it begins at LowerLeftPoint while keeping the cyclic order.
    ''' Example: [B, C, D, A] with A as the lower-left gives [A, B, C, D]. The match uses Point3D's
    ''' = operator; when no point matches, IntLowerLeft stays 0 and the list comes back in its
    ''' original order.
    ''' </summary>
    Private Function ReSort_Point3dList(LowerLeftPoint As Point3D, ClockwisePoints As List(Of Point3D)) As List(Of Point3D)
        'Take The List of Points and Arrange in Clockwise Form Starting with Lower Left
        Dim IntLowerLeft As Integer

        For Each pt As Point3D In ClockwisePoints
            If pt = LowerLeftPoint Then
                IntLowerLeft = ClockwisePoints.IndexOf(pt)
                Exit For
            End If

        Next

        Dim ReSortedListOfPoints As New List(Of Point3D)

        For idxPt As Integer = IntLowerLeft To ClockwisePoints.Count - 1
            ReSortedListOfPoints.Add(ClockwisePoints(idxPt))

        Next

        If IntLowerLeft > 0 Then
            For idxPt As Integer = 0 To IntLowerLeft - 1
                ReSortedListOfPoints.Add(ClockwisePoints(idxPt))

            Next

        End If

        Return ReSortedListOfPoints

    End Function

    ''' <summary>
    ''' Keeps the first point and reverses the rest, so the walk starts at the same corner but runs
    ''' the other way: [A, B, C, D] becomes [A, D, C, B].
    ''' </summary>
    Private Function CounterClockwiseList(ClockwiseList As List(Of Point3D)) As List(Of Point3D)
        'reverse the list of points
        Dim ClockWise As New List(Of Point3D) From {
            ClockwiseList.Item(0)
            }
        If ClockwiseList.Count > 0 Then
            For index = ClockwiseList.Count - 1 To 1 Step -1

                ClockWise.Add(ClockwiseList(index))
            Next
        End If

        Return ClockWise
    End Function


    ''' <summary>
    ''' Creates a Clockwise List of Points
    ''' </summary>
    ''' <param name="Clockwise">Clockwise = True, Counter Clockwise = False</param>
    Function Sort_Point3dList_Clockwise(List_Points3d As List(Of Point3D), Clockwise As Boolean, Optional UpdatePanelPoints As Boolean = False) As List(Of Point3D)

        Dim CW As List(Of Point3D)

        ' Three points are handled as a triangle and any other count as a quadrilateral. Both
        ' branches ask ClsPanelGeometry for the lower-left index and the clockwise order, rotate
        ' that order to start at the lower-left point, and then rebuild the geometry from the
        ' rotated list so later reads see that start.
        If List_Points3d.Count = 3 Then
            'Create List of Points that Represents a Triangle
            Dim PointGeo As New ClsPanelGeometry(List_Points3d, Location, Me)
            Dim intIdxLowerLeft As Integer = PointGeo.FindTrueLowerLeftIndex()
            Dim tmpPoints As List(Of Point3D) = ReSort_Point3dList(List_Points3d(intIdxLowerLeft), PointGeo.ClockWisePoints)
            PointGeo = New ClsPanelGeometry(tmpPoints, Location, Me)
            'Start With Lower Left

            ' Assume First Point is A
            ' Return Second Point B and Third Point C


            'Convert To Clockwise
            'Upper Point needs to be the third of the list of Points

            If UpdatePanelPoints Then
                ' With UpdatePanelPoints set, the clockwise points are written back as lower-left,
                ' lower-right and apex; the apex is item 2 when IsBottom is true and item 1
                ' otherwise.
                If PointGeo.IsBottom Then
                    PtLwrLeft = PointGeo.ClockWisePoints.Item(0)
                    PtUpr = PointGeo.ClockWisePoints.Item(2)
                    PtLwrRight = PointGeo.ClockWisePoints.Item(1)
                Else
                    PtLwrLeft = PointGeo.ClockWisePoints.Item(0)
                    PtUpr = PointGeo.ClockWisePoints.Item(1)
                    PtLwrRight = PointGeo.ClockWisePoints.Item(2)
                End If
            End If


            ' For a triangle the clockwise list is returned only when Clockwise is requested and
            ' IsBottom is false; when IsBottom is true, or when counter-clockwise is requested,
            ' the reversed list from CounterClockwiseList is returned.
            If Clockwise Then
                If Not PointGeo.IsBottom Then
                    CW = PointGeo.ClockWisePoints

                Else
                    CW = CounterClockwiseList(PointGeo.ClockWisePoints)

                End If
            Else
                CW = CounterClockwiseList(PointGeo.ClockWisePoints)

            End If

        Else
            'Assume Rectangle
            Dim PointGeo As New ClsPanelGeometry(List_Points3d, Location, Me)
            Dim intIdxLowerLeft As Integer = PointGeo.FindTrueLowerLeftIndex()
            Dim tmpPoints As List(Of Point3D) = ReSort_Point3dList(List_Points3d(intIdxLowerLeft), PointGeo.ClockWisePoints)

            PointGeo = New ClsPanelGeometry(tmpPoints, Location, Me)
            Dim PointsToUse As List(Of Point3D) = PointGeo.ClockWisePoints()

            ' When Clockwise is requested, items 0 to 3 become lower-left, upper-left, upper-right
            ' and lower-right, which walks up the left side, across the top and down the right
            ' side. Counter-clockwise swaps the two corners on each side instead.
            If UpdatePanelPoints Then
                With Me
                    If Clockwise Then
                        .PtLwrLeft = PointsToUse.Item(0)
                        .PtUprLeft = PointsToUse.Item(1)
                        .PtUprRight = PointsToUse.Item(2)
                        .PtLwrRight = PointsToUse.Item(3)
                    Else
                        .PtLwrLeft = PointsToUse.Item(1)
                        .PtUprLeft = PointsToUse.Item(0)
                        .PtUprRight = PointsToUse.Item(3)
                        .PtLwrRight = PointsToUse.Item(2)
                    End If
                End With
            End If

            If Clockwise Then
                ' Reassigning List_Points3d only rebinds the local ByVal parameter; the caller's
                ' list is left as it was and the new order reaches the caller only through the
                ' return value.
                List_Points3d = PointsToUse
            Else
                ' The counter-clockwise order takes items 1, 0, 3, 2, so [LL, UL, UR, LR] becomes
                ' [UL, LL, LR, UR], which is the same outline walked the other way.
                List_Points3d = New List(Of Point3D) From {
                    PointsToUse(1), PointsToUse(0), PointsToUse(3), PointsToUse(2)
                }
            End If

            CW = List_Points3d
        End If
        Return CW
    End Function

    ''' <summary>
    ''' Relabels the corners from coordinates alone, treating Z as up and Y as running from left to
    ''' right. Only "Trapezoid" panels give four points here; everything else comes through the
    ''' three-point branch.
    ''' </summary>
    Public Sub VerifyPointArrangement()
        Dim cPts As List(Of Point3D) = Points
        If cPts.Count = 4 Then
            Dim LrPts As List(Of Point3D) = cPts.OrderBy(Function(p) p.Z).ThenBy(Function(p) p.Y).ThenBy(Function(p) p.X).ToList()

            ' The bottom pair is every corner whose Z equals the lowest Z, and the top pair every
            ' corner whose Z equals the highest. Example: (0,0,0), (0,5,0), (0,0,3), (0,5,3) give
            ' lower-left (0,0,0), lower-right (0,5,0), upper-left (0,0,3) and upper-right (0,5,3).
            Dim FirstPair As List(Of Point3D) = cPts.Where(Function(p) IsEqual(p.Z, LrPts.First.Z)).ToList

            Dim LastPair As List(Of Point3D) = cPts.Where(Function(p) IsEqual(p.Z, LrPts.Last.Z)).ToList
            Dim BtmPts As List(Of Point3D) = FirstPair.OrderBy(Function(p) p.Y).ToList
            Dim UprPts As List(Of Point3D) = LastPair.OrderBy(Function(p) p.Y).ToList

            ' When both corners in a pair share the same Y, the Else branch picks the order, so
            ' the left/right labels then follow the Y sort rather than any X difference.
            If BtmPts.First.Y < BtmPts.Last.Y Then
                PtLwrLeft = BtmPts.First
                PtLwrRight = BtmPts.Last
            Else
                PtLwrLeft = BtmPts.Last
                PtLwrRight = BtmPts.First
            End If

            If UprPts.First.Y < UprPts.Last.Y Then
                PtUprLeft = UprPts.First
                PtUprRight = UprPts.Last
            Else
                PtUprLeft = UprPts.Last
                PtUprRight = UprPts.First
            End If

        ElseIf cPts.Count = 3 Then
            ' After sorting by Z, then Y, then X, the last point has the highest Z (ties going to
            ' the larger Y, then X) and becomes the apex; the other two, ordered by Y, become the
            ' lower corners.
            Dim order As List(Of Point3D) = cPts.OrderBy(Function(p) p.Z).ThenBy(Function(p) p.Y).ThenBy(Function(p) p.X).ToList()
            PtUpr = order.Last()

            Dim SortedPts As List(Of Point3D) = order.Take(2).OrderBy(Function(p) p.Y).ToList()

            If SortedPts.First.Y < SortedPts.Last.Y Then
                PtLwrLeft = SortedPts.First
                PtLwrRight = SortedPts.Last
            Else
                PtLwrLeft = SortedPts.Last
                PtLwrRight = SortedPts.First
            End If

        End If


    End Sub

    ''' <summary>
    ''' Breaks a panel into pieces that Split_Panels_For_Range can clip. A rectangle comes back as a
    ''' single clone. A non-rectangular trapezoid is cut through its corners, across the wind axis,
    ''' into up to two corner triangles plus a middle trapezoid. A triangle is split at its middle
    ''' vertex into two triangles, or returned whole when it lines up with both axes. Pieces carry
    ''' only Shape, Location and points, so they have no Parent.
    ''' </summary>
    Function Split_Into_Primary_Shapes(Wind_Direction As String) As ClsPanel_Collection
        Dim cLP_Collection As New ClsPanel_Collection

        'Confirms the Shape is a Trapezoid and One Side is Parallel to Direction Wind is Coming From
        Dim Side_Parallel_To_Wind As String = ""

        If Shape = "Trapezoid" Then
            ' IsTrapezoid also fills Side_Parallel_To_Wind, but the trapezoid branch below chooses
            ' its cuts from the point layout and the wind direction, not from that string.
            If IsTrapezoid(Side_Parallel_To_Wind) Then
                Dim cLP_Triangle As New ClsPanel
                Dim cLP_Trapezoid As New ClsPanel

                With cLP_Triangle

                    ' Only the listed direction strings are handled. Any other value matches no
                    ' Case, and a non-rectangular trapezoid then comes back as an empty collection.
                    Select Case Wind_Direction
                        ' This group cuts at X values. "Transverse" and "Transverse Torsional"
                        ' belong to it here, while Split_Panels_For_Range files them under Y.
                        Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Parallel to Ridge -X", "Wind Dir +X",
                             "Wind Dir -X", "Transverse", "Transverse Torsional"

                            ' Create List of Points And Sort by X
                            Dim ptL As List(Of Point3D) = ZalsaDex.Sort.Sort_by_XYZ(Points)

                            'get the Largest X Value
                            Dim dblLargestX As Double = ptL(3).X

                            Dim PanelCOGToLowerLeftPt As New Vector3D(MidPoint, ptL(0))
                            PanelCOGToLowerLeftPt.Normalize()
                            ' Examine Case of One Pair of Points having Identical X-Values
                            Dim ptList As List(Of Point3D) = Sort_Point3dList_Clockwise(Points, True)

                            ' The ElseIf chain is tested in order and the first orientation that
                            ' matches wins; if none matches, nothing is added and the collection
                            ' comes back empty. In this first case sides 0-3 and 1-2 run along X
                            ' and ptList(3) holds the largest X. Example: 0=(0,0), 1=(2,4),
                            ' 2=(6,4), 3=(10,0) give triangles (0,0),(2,0),(2,4) and
                            ' (6,0),(10,0),(6,4), plus the middle piece (2,0),(6,0),(2,4),(6,4).
                            If IsEqual(ptList(3).X, dblLargestX, 0.01) And IsEqual(ptList(0).Y, ptList(3).Y, 0.01) And IsEqual(ptList(1).Y, ptList(2).Y, 0.01) Then

                                ' A corner triangle is only cut when it has some width; when
                                ' ptList(0) and ptList(1) share an X, that end is already square.
                                If ptList(0).X < ptList(1).X Then

                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = ptList(0)
                                    .PtLwrRight = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(1).X)
                                    .PtUpr = ptList(1)
                                    ' Adding a Clone takes a snapshot of the working triangle, so
                                    ' the same object can be reconfigured for the next piece.
                                    ' Clone also copies the points, so the pieces share no Point3D
                                    ' objects with this panel.
                                    cLP_Collection.Add(.Clone)

                                End If

                                If ptList(2).X < ptList(3).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(2).X)
                                    .PtLwrRight = ptList(3)
                                    .PtUpr = ptList(2)
                                    cLP_Collection.Add(.Clone)

                                End If

                                ' The middle piece is always added, bounded by the two cut points
                                ' on the long side and the two ends of the short side.
                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(1).X)
                                    .PtLwrRight = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(2).X)
                                    .PtUprLeft = ptList(1)
                                    .PtUprRight = ptList(2)
                                    cLP_Collection.Add(.Clone)
                                End With


                            ElseIf IsEqual(ptList(0).X, dblLargestX, 0.01) And IsEqual(ptList(0).Y, ptList(1).Y, 0.01) And IsEqual(ptList(2).Y, ptList(3).Y, 0.01) Then

                                ' Here ptList(0) holds the largest X, the long side runs from
                                ' ptList(1) to ptList(0), and the short side's ends ptList(2) and
                                ' ptList(3) are dropped onto it to cut off each corner triangle
                                ' that has width.
                                If ptList(1).X < ptList(2).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(1)
                                    .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(0), "X", ptList(2).X)
                                    .PtUpr = ptList(2)
                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(3).X < ptList(0).X Then

                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(0), "X", ptList(3).X)
                                    .PtLwrRight = ptList(0)
                                    .PtUpr = ptList(3)

                                    cLP_Collection.Add(.Clone)

                                End If

                                ' The middle piece spans the cut points at ptList(2).X and
                                ' ptList(3).X on the long side, with the short side on top.
                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(0), "X", ptList(2).X)
                                    .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(0), "X", ptList(3).X)
                                    .PtUprLeft = ptList(2)
                                    .PtUprRight = ptList(3)
                                    cLP_Collection.Add(.Clone)

                                End With


                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(ptList(1).Y, ptList(2).Y, 0.01) And IsEqual(ptList(0).Y, ptList(3).Y, 0.01) And ptList(0).X < ptList(1).X Then

                                ' Offset case: side 1-2 reaches the largest X while side 0-3
                                ' starts further left. The cut at ptList(1).X lands on side 0-3
                                ' and the cut at ptList(3).X lands on side 1-2, leaving a triangle
                                ' at each end and a four-cornered piece between the two cuts.
                                If ptList(0).X < ptList(1).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(1).X)
                                    .PtLwrRight = ptList(1)
                                    .PtUpr = ptList(0)

                                    cLP_Collection.Add(.Clone)

                                End If

                                If ptList(2).X > ptList(3).X Then

                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(3).X)
                                    .PtLwrRight = ptList(3)
                                    .PtUpr = ptList(2)

                                    cLP_Collection.Add(.Clone)

                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "X", ptList(1).X)
                                    .PtLwrRight = ptList(3)
                                    .PtUprLeft = ptList(1)
                                    .PtUprRight = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(3).X)
                                    cLP_Collection.Add(.Clone)

                                End With


                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(ptList(0).Y, ptList(1).Y, 0.01) And IsEqual(ptList(3).Y, ptList(2).Y, 0.01) Then

                                ' Sides 0-1 and 3-2 run along X with ptList(2) at the largest X.
                                ' Cuts are made at ptList(3).X on side 0-1 and at ptList(1).X on
                                ' side 3-2, and the end triangles use ptList(0) and ptList(3) as
                                ' apexes.
                                If ptList(0).X < ptList(1).X Then

                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = ptList(3)
                                    .PtLwrRight = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(3).X)
                                    .PtUpr = ptList(0)

                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(2).X < ptList(3).X Then
                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = Interpolate_Points3D(ptList(3), ptList(2), "X", ptList(1).X)
                                    .PtLwrRight = ptList(2)
                                    .PtUpr = ptList(3)

                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location

                                    .PtLwrLeft = ptList(3)
                                    .PtLwrRight = Interpolate_Points3D(ptList(3), ptList(2), "X", ptList(1).X)
                                    .PtUprLeft = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(3).X)
                                    .PtUprRight = ptList(1)
                                    cLP_Collection.Add(.Clone)

                                End With


                            ElseIf IsEqual(dblLargestX, ptList(1).X, 0.01) And IsEqual(ptList(0).Y, ptList(1).Y, 0.01) And IsEqual(ptList(3).Y, ptList(2).Y, 0.01) Then

                                ' The long side 0-1 ends at the largest X in ptList(1). The short
                                ' side's ends ptList(3) and ptList(2) are projected onto it,
                                ' cutting a triangle at each end that has width and leaving the
                                ' middle piece with the short side as its base.
                                If ptList(0).X < ptList(3).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(3).X)
                                    .PtLwrRight = ptList(0)
                                    .PtUpr = ptList(3)

                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(2).X < ptList(1).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(2).X)
                                    .PtLwrRight = ptList(2)
                                    .PtUpr = ptList(1)

                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptList(3)
                                    .PtLwrRight = ptList(2)
                                    .PtUprLeft = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(3).X)
                                    .PtUprRight = Interpolate_Points3D(ptList(0), ptList(1), "X", ptList(2).X)
                                    cLP_Collection.Add(.Clone)

                                End With


                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(ptList(0).Y, ptList(3).Y, 0.01) And IsEqual(ptList(1).Y, ptList(2).Y, 0.01) And ptList(1).X <= ptList(0).X Then

                                ' The long side runs from ptList(1), at or left of ptList(0), to
                                ' ptList(2) at the largest X. The short side 0-3 is projected up
                                ' onto it, and the middle piece stands on the short side.
                                If ptList(1).X < ptList(0).X Then
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(0).X)
                                    .PtLwrLeft = ptList(0)
                                    .PtUpr = ptList(1)

                                    cLP_Collection.Add(.Clone)
                                End If


                                If ptList(3).X < ptList(2).X Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(3).X)
                                    .PtLwrRight = ptList(3)
                                    .PtUpr = ptList(2)
                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptList(0)
                                    .PtLwrRight = ptList(3)
                                    .PtUprLeft = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(0).X)
                                    .PtUprRight = Interpolate_Points3D(ptList(1), ptList(2), "X", ptList(3).X)
                                    cLP_Collection.Add(.Clone)

                                End With


                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(dblLargestX, ptList(3).X, 0.01) And ptList(3).Y >= ptList(0).Y And ptList(2).Y >= ptList(1).Y Then

                                ' The two corners at the largest X form a side running along Y, so
                                ' the parallel sides run along Y and the cuts here are made at Y
                                ' values instead of X. When ptList(3) sits below ptList(1), two
                                ' triangles and one four-cornered middle piece result.
                                If ptList(3).Y < ptList(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(1)
                                    .PtLwrRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(1).Y)

                                    .PtUpr = ptList(2)


                                    cLP_Collection.Add(.Clone)


                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(3)
                                    .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(0), "Y", ptList(3).Y)
                                    .PtUpr = ptList(0)

                                    cLP_Collection.Add(.Clone)

                                    With cLP_Trapezoid
                                        .Shape = "Trapezoid"
                                        .Location = Location

                                        .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(1), "Y", ptList(3).Y)

                                        .PtLwrRight = ptList(3)
                                        .PtUprLeft = ptList(1)
                                        .PtUprRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(1).Y)

                                        cLP_Collection.Add(.Clone)
                                    End With

                                Else

                                    ' Otherwise the cuts cross over. The two end triangles are
                                    ' taken, and the remaining middle piece is not yet guaranteed
                                    ' to be rectangular.
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(2), "Y", ptList(3).Y)
                                    .PtLwrRight = ptList(3)
                                    .PtUpr = ptList(2)

                                    cLP_Collection.Add(.Clone)

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "Y", ptList(1).Y)
                                    .PtLwrRight = ptList(1)
                                    .PtUpr = ptList(0)

                                    cLP_Collection.Add(.Clone)

                                    Dim tmpPanel As New ClsPanel With {
                                        .Shape = "Trapezoid",
                                        .Location = Location,
                                        .PtLwrLeft = ptList(1),
                                        .PtLwrRight = Interpolate_Points3D(ptList(0), ptList(3), "Y", ptList(1).Y),
                                        .PtUprLeft = Interpolate_Points3D(ptList(1), ptList(2), "Y", ptList(3).Y),
                                        .PtUprRight = ptList(3)
                                    }

                                    ' The middle piece goes back through this method and its
                                    ' pieces are added to this collection, so only the primary
                                    ' shapes of that piece reach the caller.
                                    cLP_Collection.Add(tmpPanel.Split_Into_Primary_Shapes(Wind_Direction))


                                End If


                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(dblLargestX, ptList(3).X, 0.01) And ptList(3).Y < ptList(0).Y Then

                                ' The right side at the largest X runs along Y and ptList(3) lies
                                ' below ptList(0). A triangle is cut at each end that has height
                                ' and the middle piece spans the Y range from ptList(0) to
                                ' ptList(1).
                                If ptList(2).Y > ptList(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(1)
                                    .PtLwrRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(1).Y)
                                    .PtUpr = ptList(2)

                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(0).Y > ptList(3).Y Then
                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = ptList(3)
                                    .PtLwrRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(0).Y)
                                    .PtUpr = ptList(0)

                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptList(0)
                                    .PtLwrRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(0).Y)
                                    .PtUprLeft = ptList(1)
                                    .PtUprRight = Interpolate_Points3D(ptList(3), ptList(2), "Y", ptList(1).Y)
                                    cLP_Collection.Add(.Clone)
                                End With

                            ElseIf IsEqual(dblLargestX, ptList(2).X, 0.01) And IsEqual(dblLargestX, ptList(3).X, 0.01) And ptList(3).Y >= ptList(0).Y And ptList(1).Y >= ptList(2).Y Then

                                ' The right side at the largest X runs along Y and ptList(2) is no
                                ' higher than ptList(1). The cuts fall on side 1-0 at the Y values
                                ' of ptList(2) and ptList(3).
                                If ptList(2).Y < ptList(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(1)
                                    .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(0), "Y", ptList(2).Y)
                                    .PtUpr = ptList(2)

                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(3).Y > ptList(0).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtUpr = ptList(3)
                                    .PtLwrLeft = Interpolate_Points3D(ptList(1), ptList(0), "Y", ptList(3).Y)
                                    .PtLwrRight = ptList(0)

                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(1), "Y", ptList(3).Y)
                                    .PtLwrRight = ptList(3)
                                    .PtUprLeft = Interpolate_Points3D(ptList(0), ptList(1), "Y", ptList(2).Y)
                                    .PtUprRight = ptList(2)
                                    cLP_Collection.Add(.Clone)
                                End With


                            ElseIf IsEqual(dblLargestX, ptList(1).X, 0.01) And IsEqual(dblLargestX, ptList(2).X, 0.01) And ptList(2).Y >= ptList(3).Y And ptList(0).Y >= ptList(1).Y Then

                                ' Here ptList(1) and ptList(2) share the largest X. The cuts fall
                                ' on side 0-3 at the Y values of ptList(1) and ptList(2), and the
                                ' middle piece keeps ptList(1) and ptList(2) as its right-hand
                                ' corners.
                                If ptList(1).Y < ptList(0).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptList(0)
                                    .PtLwrRight = Interpolate_Points3D(ptList(0), ptList(3), "Y", ptList(1).Y)
                                    .PtUpr = ptList(1)


                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptList(2).Y > ptList(3).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtUpr = ptList(2)
                                    .PtLwrLeft = Interpolate_Points3D(ptList(0), ptList(3), "Y", ptList(2).Y)
                                    .PtLwrRight = ptList(3)

                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptList(3), ptList(0), "Y", ptList(2).Y)
                                    .PtLwrRight = ptList(2)
                                    .PtUprLeft = Interpolate_Points3D(ptList(3), ptList(0), "Y", ptList(1).Y)
                                    .PtUprRight = ptList(1)

                                    cLP_Collection.Add(.Clone)
                                End With

                            ElseIf IsEqual(dblLargestX, ptList(1).X, 0.01) AndAlso ptList(1).Y > ptList(0).Y AndAlso IsEqual(ptList(3).Y, ptList(2).Y, 0.01) Then

                                ' A single corner triangle is cut above ptList(0) at its own Y,
                                ' with no width check, and the remainder becomes one four-cornered
                                ' piece.
                                .Shape = "Triangle"
                                .Location = Location
                                .PtLwrLeft = ptList(0)
                                .PtLwrRight = Interpolate_Points3D(ptList(1), ptList(2), "Y", ptList(0).Y)
                                .PtUpr = ptList(1)

                                cLP_Collection.Add(.Clone)

                                With cLP_Trapezoid

                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptList(0)
                                    .PtLwrRight = ptList(3)
                                    .PtUprLeft = Interpolate_Points3D(ptList(1), ptList(2), "Y", ptList(0).Y)
                                    .PtUprRight = ptList(2)
                                    cLP_Collection.Add(.Clone)
                                End With

                            End If

                        Case "Normal to Ridge", "Wind Dir +Y", "Normal to Eave", "Wind Dir -Y"
                            ' This group cuts at Y values. The points are ordered by descending Y
                            ' and then rearranged into ClsPanelGeometry's clockwise order, so the
                            ' branches below read that clockwise order.
                            Dim ptL As List(Of Point3D) = ZalsaDex.Sort.Sort_by_YXZ_DescAscAsc(Points)
                            Dim ptList As List(Of Point3D) = New ClsPanelGeometry(ptL, Location, Me).ClockWisePoints()

                            ' A very large starting value that any real Y undercuts, so the loop
                            ' leaves the smallest Y of the four corners.
                            Dim dblLowestY As Double = 9.0E+99

                            For NX As Integer = 0 To ptList.Count - 1
                                'Identify Lowest Y
                                If ptList(NX).Y < dblLowestY Then dblLowestY = ptList(NX).Y
                            Next
                            Dim PanelCOGToLowerLeftPt As New Vector3D(MidPoint, ptList(0))
                            PanelCOGToLowerLeftPt.Normalize()

                            Dim ptL2 As List(Of Point3D) = ptList

                            ' As in the X group, the ElseIf chain is taken in order and an
                            ' unmatched layout adds nothing. Here ptList(3) sits at the lowest Y
                            ' and side 0-3 spans the panel vertically in plan. ptList(1) and
                            ' ptList(2) are carried across onto that side at their own Y values,
                            ' trimming a triangle at each end that has height.
                            If IsEqual(ptL2(3).Y, dblLowestY, 0.01) Then

                                If ptL2(1).Y < ptL2(0).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location

                                    .PtLwrLeft = ptL2(1)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(1).Y)
                                    .PtUpr = ptL2(0)

                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptL2(2).Y > ptL2(3).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(2).Y)
                                    .PtLwrRight = ptL2(3)
                                    .PtUpr = ptL2(2)
                                    cLP_Collection.Add(.Clone)
                                End If

                                ' The middle piece's lower pair sits on side 0-3 and its upper
                                ' pair is ptList(2) and ptList(1), so each cut line stays square
                                ' to the Y axis.
                                With cLP_Trapezoid

                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(1).Y)
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(2).Y)
                                    .PtUprRight = ptL2(1)
                                    .PtUprLeft = ptL2(2)
                                    cLP_Collection.Add(.Clone)
                                End With

                            ElseIf IsEqual(dblLowestY, ptL2(2).Y, 0.01) And ptL2(1).X < ptL2(2).X Then

                                If ptL2(0).Y > ptL2(3).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)
                                    .PtLwrRight = ptL2(3)
                                    .PtUpr = ptL2(0)
                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptL2(2).Y < ptL2(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(3), ptL2(2), "Y", ptL2(1).Y)
                                    .PtLwrRight = ptL2(1)
                                    .PtUpr = ptL2(2)
                                    cLP_Collection.Add(.Clone)
                                End If
                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)
                                    .PtUprLeft = Interpolate_Points3D(ptL2(2), ptL2(3), "Y", ptL2(1).Y)
                                    .PtUprRight = ptL2(1)
                                    cLP_Collection.Add(.Clone)
                                End With

                            ElseIf IsEqual(dblLowestY, ptL2(2).Y, 0.01) And ptL2(2).X < ptL2(3).X And ptL2(3).Y < ptL2(1).Y Then

                                ' ptList(2) is lowest, lies left of ptList(3), and ptList(3) sits
                                ' below ptList(1). Cuts fall at ptList(1).Y on side 0-3 and at
                                ' ptList(3).Y on side 1-2.
                                If ptL2(0).Y > ptL2(3).Y Then
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(1)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(1).Y)
                                    .PtUpr = ptL2(0)
                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptL2(2).Y < ptL2(3).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(1), ptL2(2), "Y", ptL2(3).Y)
                                    .PtLwrRight = ptL2(2)
                                    .PtUpr = ptL2(3)
                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid

                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(3), ptL2(0), "Y", ptL2(1).Y)
                                    .PtUprLeft = Interpolate_Points3D(ptL2(2), ptL2(1), "Y", ptL2(3).Y)
                                    .PtUprRight = ptL2(1)
                                    cLP_Collection.Add(.Clone)

                                End With

                            ElseIf IsEqual(dblLowestY, ptL2(2).Y, 0.01) And ptL2(2).X < ptL2(1).X And ptL2(1).Y < ptL2(3).Y Then

                                ' ptList(2) is lowest, lies left of ptList(1), and ptList(1) sits
                                ' below ptList(3). Cuts fall at ptList(3).Y on side 0-1 and at
                                ' ptList(1).Y on side 3-2.
                                If ptL2(0).Y > ptL2(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)
                                    .PtUpr = ptL2(0)
                                    cLP_Collection.Add(.Clone)
                                End If

                                If ptL2(2).Y < ptL2(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(3), ptL2(2), "Y", ptL2(1).Y)
                                    .PtLwrRight = ptL2(2)
                                    .PtUpr = ptL2(1)
                                    cLP_Collection.Add(.Clone)
                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(1)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(1), ptL2(0), "Y", ptL2(3).Y)
                                    .PtUprLeft = Interpolate_Points3D(ptL2(2), ptL2(3), "Y", ptL2(1).Y)
                                    .PtUprRight = ptL2(3)
                                    cLP_Collection.Add(.Clone)
                                End With

                            ElseIf IsEqual(dblLowestY, ptL2(1).Y, 0.01) Then

                                ' ptList(1) holds the lowest Y, so side 0-1 spans the panel
                                ' vertically. ptList(3) and ptList(2) are carried across onto it
                                ' at their own Y values, and the middle piece has ptList(3) and
                                ' ptList(2) as its lower corners.
                                If ptL2(0).Y > ptL2(3).Y Then
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)
                                    .PtUpr = ptL2(0)
                                    cLP_Collection.Add(.Clone)

                                End If

                                If ptL2(2).Y > ptL2(1).Y Then
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(2).Y)
                                    .PtLwrRight = ptL2(1)
                                    .PtUpr = ptL2(2)
                                    cLP_Collection.Add(.Clone)

                                End If

                                With cLP_Trapezoid
                                    .Shape = "Trapezoid"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = ptL2(2)
                                    .PtUprLeft = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)
                                    .PtUprRight = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(2).Y)
                                    cLP_Collection.Add(.Clone)
                                End With


                            ElseIf IsEqual(dblLowestY, ptL2(2).Y, 0.01) And ptL2(2).X < ptL2(3).X And ptL2(3).Y >= ptL2(1).Y Then


                                ' ptList(2) is lowest, lies left of ptList(3), and ptList(3) is no
                                ' lower than ptList(1). When ptList(3) is strictly higher, the two
                                ' triangles are taken and the remaining middle piece goes back
                                ' through this method.
                                If ptL2(3).Y > ptL2(1).Y Then

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(3)
                                    .PtLwrRight = ptL2(0)
                                    .PtUpr = Interpolate_Points3D(ptL2(0), ptL2(1), "Y", ptL2(3).Y)

                                    cLP_Collection.Add(.Clone)

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(1), ptL2(2), "Y", ptL2(3).Y)
                                    .PtLwrRight = ptL2(2)
                                    .PtUpr = ptL2(3)

                                    cLP_Collection.Add(.Clone)

                                    Dim tmpPanel As New ClsPanel() With {
                                        .Shape = "Trapezoid",
                                        .Location = Location,
                                        .PtLwrLeft = ptL2(1),
                                        .PtLwrRight = Interpolate_Points3D(ptL2(2), ptL2(3), "Y", ptL2(1).Y),
                                        .PtUprLeft = Interpolate_Points3D(ptL2(1), ptL2(0), "Y", ptL2(3).Y),
                                        .PtUprRight = ptL2(3)
                                    }

                                    ' As in the X group, the middle piece's own primary shapes are
                                    ' added in its place.
                                    cLP_Collection.Add(tmpPanel.Split_Into_Primary_Shapes(Wind_Direction))

                                Else

                                    ' With ptList(3) and ptList(1) level, both end triangles and a
                                    ' single middle piece are built directly.
                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = ptL2(1)
                                    .PtLwrRight = Interpolate_Points3D(ptL2(0), ptL2(3), "Y", ptL2(1).Y)
                                    .PtUpr = ptL2(0)

                                    cLP_Collection.Add(.Clone)

                                    .Shape = "Triangle"
                                    .Location = Location
                                    .PtLwrLeft = Interpolate_Points3D(ptL2(1), ptL2(2), "Y", ptL2(3).Y)
                                    .PtLwrRight = ptL2(2)
                                    .PtUpr = ptL2(3)

                                    cLP_Collection.Add(.Clone)

                                    With cLP_Trapezoid

                                        .Shape = "Trapezoid"
                                        .Location = Location
                                        .PtLwrLeft = Interpolate_Points3D(ptL2(1), ptL2(2), "Y", ptL2(3).Y)
                                        .PtLwrRight = ptL2(3)
                                        .PtUprLeft = ptL2(1)
                                        .PtUprRight = Interpolate_Points3D(ptL2(3), ptL2(0), "Y", ptL2(1).Y)
                                        cLP_Collection.Add(.Clone)

                                    End With

                                End If
                            End If

                    End Select


                    'Determine Side Parallel To Wind Dir And Axis


                    ' Secondly Determine if Trapezoid is Rectangular or Triangular

                    'Split Into 2 Triangles and 1 Trapezoid, or Just Return Original Panel if Rectangle.  SPlit the Midpoint of the Panel.  Trapezoid, Orient From Special Case

                    Return cLP_Collection

                End With

            Else
                ' Rectangles come back as one clone; they need no splitting.
                cLP_Collection.Add(Clone)

                Return cLP_Collection

            End If
            'create triangles object
        Else
            ' Fills Side_Parallel_To_Wind from the triangle's shared coordinates. A triangle that
            ' leaves it blank, or sets any value other than "YX", "X" or "Y", adds nothing and
            ' comes back as an empty collection.
            IsTriangle(Side_Parallel_To_Wind)
            If Side_Parallel_To_Wind = "YX" Then
                cLP_Collection.Add(Clone)

            ElseIf Side_Parallel_To_Wind = "X" Then
                Dim cLP_Triangle2 As New ClsPanel
                ' Cut through the middle-X vertex onto the opposite side. Example: (0,0,0),
                ' (4,6,0), (10,0,0) give the cut point (4,0,0) and the triangles (0,0),(4,0),(4,6)
                ' and (4,0),(10,0),(4,6).
                Dim ptL As List(Of Point3D) = ZalsaDex.Sort.Sort_by_XYZ(Points)

                'Create first new ClsPanel

                With cLP_Triangle2
                    .Shape = "Triangle"
                    .Location = Location
                    .PtLwrLeft = ptL(0)
                    .PtLwrRight = Interpolate_Points3D(ptL(0), ptL(2), "X", ptL(1).X)
                    .PtUpr = ptL(1)
                    cLP_Collection.Add(.Clone)

                    'Create Second New ClsPanel

                    .Shape = "Triangle"
                    .Location = Location
                    .PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), "X", ptL(1).X)
                    .PtLwrRight = ptL(2)
                    .PtUpr = ptL(1)
                    cLP_Collection.Add(.Clone)
                End With


            ElseIf Side_Parallel_To_Wind = "Y" Then
                Dim cLP_Triangle2 As New ClsPanel
                ' Same split along Y: the vertex with the middle Y is joined to the point at that
                ' Y on the side between the lowest and highest points.
                Dim ptL As List(Of Point3D) = ZalsaDex.Sort.Sort_by_YXZ(Points)

                'Create first new ClsPanel

                With cLP_Triangle2

                    .Shape = "Triangle"
                    .Location = Location
                    .PtLwrLeft = ptL(0)
                    .PtLwrRight = Interpolate_Points3D(ptL(0), ptL(2), "Y", ptL(1).Y)
                    .PtUpr = ptL(1)
                    cLP_Collection.Add(.Clone)

                    'Create Second new ClsPanel

                    .Shape = "Triangle"
                    .Location = Location
                    .PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), "Y", ptL(1).Y)
                    .PtLwrRight = ptL(2)
                    .PtUpr = ptL(1)
                    cLP_Collection.Add(.Clone)
                End With

            End If

            Return cLP_Collection


        End If
        Return cLP_Collection

    End Function

    ''' <summary>
    ''' Splits a Panel into Primary Shapes for a Specified Range
    ''' </summary>
    Function Split_Panels_For_Range(Wind_Direction As String, Zone_Start As Double, Zone_End As Double,
                                    Dist_Windward_Edge_To_Centroid As Double) As ClsPanel_Collection
        ' Every primary piece is clipped to the band from Zone_Start to Zone_End measured from the
        ' windward edge. Coordinates along the wind axis become windward distances through
        ' Dist_Windward_Edge_To_Centroid (coordinate plus offset for +X and +Y, offset minus
        ' coordinate for -X and -Y). Num_Pts_To_Left's counts locate each zone boundary among the
        ' corners, and the cut levels are turned back into coordinates before new corners are
        ' interpolated. Pieces outside the band are dropped.
        Dim cLP_Col As ClsPanel_Collection = Split_Into_Primary_Shapes(Wind_Direction)
        'Earlier Routines Split Panel into Primary Shape
        'Rectangular and Parallelogram are Split into two Trapezoids

        'Handles Reversal Issues between Windward and Leeward Dimension.
        Dim cLP_Col_Returned As New ClsPanel_Collection
        For Each cClsPanel As ClsPanel In cLP_Col
            Dim ptL As New List(Of Point3D)
            Dim ptLDbl As New List(Of Object)
            Dim MainDirection As String = ""

            ' Negative directions sort descending along the wind axis, so ptL(0) is always the
            ' corner nearest the windward edge. "Transverse" and "Transverse Torsional" are
            ' treated as Y here.
            Select Case Wind_Direction
                Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X"
                    ptL = ZalsaDex.Sort.Sort_by_XYZ(cClsPanel.Points)
                    MainDirection = "X"

                Case "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                    ptL = ZalsaDex.Sort.Sort_by_YXZ(cClsPanel.Points)
                    MainDirection = "Y"

                Case "Parallel to Ridge -X", "Wind Dir -X"
                    ptL = ZalsaDex.Sort.Sort_by_XYZ_DescDescAsc(cClsPanel.Points)
                    MainDirection = "X"

                Case "Normal to Eave", "Wind Dir -Y"
                    ptL = ZalsaDex.Sort.Sort_by_YXZ_DescAscAsc(cClsPanel.Points)
                    MainDirection = "Y"

            End Select

            ' ptLDbl holds each sorted corner's coordinate along the wind axis, boxed as Object,
            ' which is why later comparisons convert with CDbl.
            For Index As Integer = 0 To ptL.Count - 1
                Select Case MainDirection
                    Case "X"
                        ptLDbl.Add(ptL(Index).X)

                    Case "Y"
                        ptLDbl.Add(ptL(Index).Y)

                    Case "Z"
                        ptLDbl.Add(ptL(Index).Z)

                End Select
            Next

            ' Counts of corners lying before each boundary; for example 2 of 4 means the boundary
            ' falls between the second and third corner.
            Dim num_zone_start As Integer = Num_Pts_To_Left(Wind_Direction, ptL, Zone_Start, Dist_Windward_Edge_To_Centroid)
            Dim num_zone_end As Integer = Num_Pts_To_Left(Wind_Direction, ptL, Zone_End, Dist_Windward_Edge_To_Centroid)

            Dim IsRectang As Boolean = cClsPanel.IsRectangle()
            Dim Str_ParallelSide As String = ""
            Dim IsTraz As Boolean = cClsPanel.IsTrapezoid(Str_ParallelSide)

            'Determine Level Start Point By First Calling Num_Pts_To_Left and then Determining Relative to Windward/Leeward Edge
            Dim Level_Start As Double
            Dim Level_End As Double


            ' Rectangles, and trapezoids whose parallel sides do not run along the wind axis, are
            ' clipped as four-cornered bands. A count of 0 puts the level at the first corner, 2
            ' puts it at the zone boundary turned back into a coordinate, and 4 puts it at the
            ' last corner. Example: +X, offset 10, corners at X 2, 2, 8, 8, zone 14 to 30: start
            ' count 2 gives level 14 - 10 = 4, end count 4 gives 8, so the band X 4 to 8 is kept.
            If IsRectang Or (IsTraz And Str_ParallelSide <> MainDirection) Then
                Select Case num_zone_start
                    Case 0
                        Level_Start = ptLDbl(0)

                    Case 2
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                Level_Start = Zone_Start - Dist_Windward_Edge_To_Centroid
                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                Level_Start = Dist_Windward_Edge_To_Centroid - Zone_Start
                        End Select

                    Case 4
                        Level_Start = ptLDbl(3)

                End Select

                Select Case num_zone_end
                    Case 0
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                ' A zone that ends before every corner sets the end level below
                                ' the start (with a positive offset) for +X and +Y, or equal to it
                                ' for -X and -Y, so the checks below drop the piece.
                                Level_End = Level_Start - Dist_Windward_Edge_To_Centroid
                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                Level_End = Level_Start
                        End Select

                    Case 2
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                Level_End = Zone_End - Dist_Windward_Edge_To_Centroid
                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                Level_End = Dist_Windward_Edge_To_Centroid - Zone_End
                        End Select


                    Case 4
                        Level_End = ptLDbl(3)

                End Select

                Dim tmpClsPanel As ClsPanel

                ' Coordinates fall in the wind's direction for -X and -Y, so the end level must
                ' lie below the start there and above it for +X and +Y; levels within 0.01 of each
                ' other give no piece.
                Select Case Wind_Direction
                    Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                        If Level_End < Level_Start AndAlso IsNotEqual(Level_Start, Level_End, 0.01) Then
                            tmpClsPanel = cClsPanel.Clone
                            tmpClsPanel.Shape = "Trapezoid"

                            ' With the sort above, an axis-aligned rectangle has ptL(0) to ptL(2)
                            ' and ptL(1) to ptL(3) as its two sides along the wind axis; the lower
                            ' corners are cut at Level_Start and the upper corners at Level_End.
                            tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(1), ptL(3), MainDirection, Level_Start)
                            tmpClsPanel.PtUprLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                            tmpClsPanel.PtUprRight = Interpolate_Points3D(ptL(1), ptL(3), MainDirection, Level_End)
                            cLP_Col_Returned.Add(tmpClsPanel)
                        End If


                    Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                         "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                        If Level_End > Level_Start AndAlso IsNotEqual(Level_Start, Level_End, 0.01) Then
                            tmpClsPanel = cClsPanel.Clone
                            tmpClsPanel.Shape = "Trapezoid"

                            tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(1), ptL(3), MainDirection, Level_Start)
                            tmpClsPanel.PtUprLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                            tmpClsPanel.PtUprRight = Interpolate_Points3D(ptL(1), ptL(3), MainDirection, Level_End)
                            cLP_Col_Returned.Add(tmpClsPanel)
                        End If


                End Select

            ElseIf Not (IsTraz And Str_ParallelSide = MainDirection) Then
                ' Triangles use three-corner counts: 0 puts the level at the first corner, 1 or 2
                ' at the zone boundary, 3 at the third corner. Trapezoids whose parallel sides run
                ' along the wind axis match neither branch and contribute nothing.
                Select Case num_zone_start
                    Case 0
                        Level_Start = ptLDbl(0)

                    Case 1, 2
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                Level_Start = Zone_Start - Dist_Windward_Edge_To_Centroid
                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                Level_Start = Dist_Windward_Edge_To_Centroid - Zone_Start
                        End Select


                    Case 3
                        Level_Start = ptLDbl(2)

                End Select

                Select Case num_zone_end
                    Case 0
                        ' A zone ending before every corner makes both levels equal, and IsMatch
                        ' below then drops the piece.
                        Level_End = Level_Start

                    Case 1, 2
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                Level_End = Zone_End - Dist_Windward_Edge_To_Centroid
                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                Level_End = Dist_Windward_Edge_To_Centroid - Zone_End
                        End Select


                    Case 3
                        Level_End = ptLDbl(2)

                End Select

                If Not IsMatch(Level_Start, Level_End, 0.01) Then
                    ' The first two sorted corners share their wind-axis coordinate, so the
                    ' triangle's base faces the windward edge. When the band reaches the apex the
                    ' piece is a triangle from the start cut to ptL(2); otherwise it is a
                    ' four-cornered slice between two cut lines. Example: (0,0), (0,6), (9,3) with
                    ' +X, offset 0 and zone 3 to 12 gives the triangle (3,1), (3,5), (9,3).
                    If IsMatch(CDbl(ptLDbl(0)), CDbl(ptLDbl(1)), 0.01) Then
                        If IsMatch(CDbl(ptLDbl(2)), Level_End, 0.01) Then
                            Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                            tmpClsPanel.Shape = "Triangle"
                            tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(1), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtUpr = ptL(2)
                            cLP_Col_Returned.Add(tmpClsPanel)
                        Else
                            Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                            tmpClsPanel.Shape = "Trapezoid"
                            tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(1), ptL(2), MainDirection, Level_Start)
                            tmpClsPanel.PtUprLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                            tmpClsPanel.PtUprRight = Interpolate_Points3D(ptL(1), ptL(2), MainDirection, Level_End)
                            cLP_Col_Returned.Add(tmpClsPanel.Clone)
                        End If

                    Else
                        ' Otherwise the apex ptL(0) faces the windward edge, and both sides
                        ' leaving it, toward ptL(1) and ptL(2), are cut.
                        Select Case Wind_Direction
                            Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X",
                                 "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                                ' A band that starts past the apex gives a slice between the start
                                ' and end cuts on those two sides; otherwise the band contains the
                                ' apex and the piece is the triangle from ptL(0) to the end cut.
                                If Level_Start > ptLDbl(0) AndAlso IsNotEqual(Level_Start, CDbl(ptLDbl(0)), 0.01) Then
                                    Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                                    tmpClsPanel.Shape = "Trapezoid"
                                    tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_Start)
                                    tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_End)
                                    tmpClsPanel.PtUprLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                                    tmpClsPanel.PtUprRight = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)

                                    Dim vectLower As New Vector3D(tmpClsPanel.PtLwrLeft, tmpClsPanel.PtLwrRight)
                                    ' When the slice's lower edge runs at a slant in both X and Y,
                                    ' the corners are relabelled diagonally: the old upper-right
                                    ' and upper-left become the new lower-left and lower-right,
                                    ' and the old lower-right and lower-left become the new upper
                                    ' pair.
                                    If IsNotZero(vectLower.Y) Then
                                        If IsNotZero(vectLower.X) Then

                                            'Need to Shift Points so that there is a horizontal edge
                                            Dim Pt1 As Point3D = tmpClsPanel.PtLwrLeft
                                            Dim pt2 As Point3D = tmpClsPanel.PtLwrRight
                                            tmpClsPanel.PtLwrLeft = tmpClsPanel.PtUprRight
                                            tmpClsPanel.PtLwrRight = tmpClsPanel.PtUprLeft
                                            tmpClsPanel.PtUprLeft = pt2
                                            tmpClsPanel.PtUprRight = Pt1

                                        End If

                                    End If

                                    cLP_Col_Returned.Add(tmpClsPanel)

                                Else
                                    Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                                    tmpClsPanel.Shape = "Triangle"
                                    tmpClsPanel.PtLwrLeft = ptL(0)
                                    tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                                    tmpClsPanel.PtUpr = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_End)
                                    cLP_Col_Returned.Add(tmpClsPanel)
                                End If

                            Case "Parallel to Ridge -X", "Wind Dir -X", "Normal to Eave", "Wind Dir -Y"
                                ' The mirrored test for -X and -Y, where the start lies past the
                                ' apex when its coordinate is smaller; these slices keep their
                                ' corners as cut, with no relabelling.
                                If Level_Start < ptLDbl(0) AndAlso IsNotEqual(Level_Start, CDbl(ptLDbl(0)), 0.01) Then
                                    Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                                    tmpClsPanel.Shape = "Trapezoid"

                                    tmpClsPanel.PtLwrLeft = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_Start)
                                    tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_End)
                                    tmpClsPanel.PtUprLeft = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_Start)
                                    tmpClsPanel.PtUprRight = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                                    cLP_Col_Returned.Add(tmpClsPanel)

                                Else
                                    Dim tmpClsPanel As ClsPanel = cClsPanel.Clone
                                    tmpClsPanel.Shape = "Triangle"
                                    tmpClsPanel.PtLwrLeft = ptL(0)
                                    tmpClsPanel.PtLwrRight = Interpolate_Points3D(ptL(0), ptL(2), MainDirection, Level_End)
                                    tmpClsPanel.PtUpr = Interpolate_Points3D(ptL(0), ptL(1), MainDirection, Level_End)
                                    cLP_Col_Returned.Add(tmpClsPanel)
                                End If


                        End Select

                    End If

                End If
            End If
        Next

        Return cLP_Col_Returned
    End Function

    ''' <summary>
    ''' Counts corners whose windward distance is strictly less than Dist: coordinate plus offset
    ''' for +X and +Y, offset minus coordinate for -X and -Y. A corner exactly on the boundary is
    ''' not counted. Example: -X, offset 20, corners at X 15, 15, 5, 5 give distances 5, 5, 15, 15,
    ''' so Dist 10 yields 2. An unlisted direction returns 0 at the first point.
    ''' </summary>
    Private Function Num_Pts_To_Left(Wind_Direction As String, Pts As List(Of Point3D), Dist As Double, Dist_Windward_Edge_To_Centroid As Double) As Integer
        Dim Cnt As Integer = 0

        For Each Pt As Point3D In Pts
            Dim PtDistToEdge As Double

            Select Case Wind_Direction
                Case "Longitudinal", "Longitudinal Torsional", "Parallel to Ridge", "Wind Dir +X"
                    PtDistToEdge = Pt.X

                    If PtDistToEdge + Dist_Windward_Edge_To_Centroid < Dist Then
                        Cnt += 1
                    End If

                Case "Parallel to Ridge -X", "Wind Dir -X"
                    PtDistToEdge = Pt.X

                    If Dist_Windward_Edge_To_Centroid - PtDistToEdge < Dist Then
                        Cnt += 1
                    End If

                Case "Transverse", "Transverse Torsional", "Normal to Ridge", "Wind Dir +Y"
                    PtDistToEdge = Pt.Y

                    If PtDistToEdge + Dist_Windward_Edge_To_Centroid < Dist Then
                        Cnt += 1
                    End If

                Case "Normal to Eave", "Wind Dir -Y"
                    PtDistToEdge = Pt.Y

                    If Dist_Windward_Edge_To_Centroid - PtDistToEdge < Dist Then
                        Cnt += 1
                    End If

                Case Else
                    Return 0
            End Select
        Next

        Return Cnt

    End Function

    ''' <summary>
    ''' Builds a closed outline from the corners (four lines for "Trapezoid", three through PtUpr
    ''' for any other Shape), makes a region from it and extrudes it a short way along the panel
    ''' normal. Any exception leaves the result Nothing, so callers have to handle a missing solid.
    ''' </summary>
    Public Function Solid() As devDept.Eyeshot.Entities.Solid
        Dim Lst_cICurve As New List(Of devDept.Eyeshot.Entities.ICurve)
        Dim Extruded_Solid As devDept.Eyeshot.Entities.Solid = Nothing

        Try
            ' Create the Lines.  Use Different Logic for Triangle than Trapezoid because of spacing between points Returned from Other Methods
            Dim cVect1, cVect2 As Vector3D
            Select Case Shape
                Case "Trapezoid"
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtLwrLeft, PtUprLeft))
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtUprLeft, PtUprRight))
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtUprRight, PtLwrRight))
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtLwrRight, PtLwrLeft))

                    cVect1 = New Vector3D(PtLwrLeft, PtUprLeft)
                    cVect2 = New Vector3D(PtLwrLeft, PtLwrRight)
                Case Else
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtLwrLeft, PtUpr))
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtUpr, PtLwrRight))
                    Lst_cICurve.Add(New devDept.Eyeshot.Entities.Line(PtLwrRight, PtLwrLeft))

                    cVect1 = New Vector3D(PtLwrLeft, PtUpr)
                    cVect2 = New Vector3D(PtLwrLeft, PtLwrRight)
            End Select

            Dim cCompCurve As New devDept.Eyeshot.Entities.CompositeCurve(Lst_cICurve)
            Dim cRegion As New devDept.Eyeshot.Entities.Region(cCompCurve)

            'Now Create A Vaiable For Extruding in Normal Direction
            Dim cNormalVector As Vector3D = Vector3D.Cross(cVect1, cVect2)
            cNormalVector.Normalize()
            ' Only a positive Z component is negated, so after this line the normal's Z is never
            ' positive; vertical panels, whose normal has no Z, keep their direction.
            If cNormalVector.Z > 0 Then cNormalVector.Z = -cNormalVector.Z
            ' The normal is scaled to a thousandth of a unit, and the length test that follows
            ' skips extrusion when the scaled vector has effectively no length.
            cNormalVector *= 1 / 1000

            If Not IsZero(cNormalVector.Length, 0.0001) Then
                Extruded_Solid = cRegion.ExtrudeAsSolid(cNormalVector, 0.01)

            Else
                Extruded_Solid = Nothing

            End If

        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
            End If
            Extruded_Solid = Nothing
        End Try


        Return Extruded_Solid
    End Function

    ''' <summary>
    ''' A strict test: the value must lie strictly between the panel's minimum and maximum along the
    ''' named axis, so a value exactly on a corner or on the bounding edge returns False. Example: X
    ''' spanning 2 to 8 gives True for 5 and False for 2. An unknown Direction returns False.
    ''' </summary>
    Function Contains_Value(Direction As String, Divide_Value As Double) As Boolean

        'Most General Form is Test if Contains Value even if has same value in A and B
        Try
            Select Case Direction
                Case "X"
                    If Divide_Value > X_min() And Divide_Value < X_max() Then
                        Return True
                    End If
                Case "Y"
                    If Divide_Value > Y_min() And Divide_Value < Y_max() Then
                        Return True
                    End If
                Case "Z"
                    If Divide_Value > Z_min() And Divide_Value < Z_max() Then
                        Return True
                    End If

            End Select
            'Returns True If Any Two Points of the Four Contains the Value.
            Return False
        Catch ex As Exception
            Throw
        End Try

    End Function

#Region "MWFRSComponent"

    ''' <summary>
    ''' The wall, parapet, stilt, fascia, chimney and floor tests match on Location directly, while
    ''' the roof, overhang and soffit tests below match on MWFRSComponent.
    ''' </summary>
    Function IsWall() As Boolean
        Return Location.In("Wall_-X", "Wall_+X", "Wall_-Y", "Wall_+Y")
    End Function

    Function IsParapet() As Boolean
        Return Location.In("Parapet_-X", "Parapet_+X", "Parapet_-Y", "Parapet_+Y")
    End Function

    Function IsStilt() As Boolean
        Return Location.In("Stilt_-X", "Stilt_+X", "Stilt_-Y", "Stilt_+Y")
    End Function

    Function IsFascia() As Boolean
        Return Location.In("Fascia_-X", "Fascia_+X", "Fascia_-Y", "Fascia_+Y")
    End Function

    ''' <summary>
    ''' Matches on MWFRSComponent, which falls back to a value derived from Location when none has
    ''' been set.
    ''' </summary>
    Function IsRoof() As Boolean
        Return MWFRSComponent.In("Roof")
    End Function
    Function IsOverhang() As Boolean
        Return MWFRSComponent.In("Overhang")
    End Function

    Function IsOverhangBottom() As Boolean
        Return MWFRSComponent.In("Overhang Bottom")
    End Function

    Function IsSoffit() As Boolean
        Return MWFRSComponent.In("Soffit")
    End Function


    Function IsChimney() As Boolean
        Return Location.In("Chimney")
    End Function

    Function IsFloor() As Boolean
        Return Location.In("Floor")
    End Function

#End Region

#Region "Wind"
    ''' <summary>
    ''' Only the first horizontal edge from Edges is tested, with IsZero's own tolerance on the dot
    ''' product.
    ''' </summary>
    Function IsNormalToWind(WindVector As Vector3D) As Boolean
        ' Get Horizontal Edge of PAnel
        ' Create Vector of Horizontal edge
        ' Create a Dot Product of the Wind Vector and the Horizontal Vector
        ' Return True if Dot product is Zero
        Return IsZero(Vector3D.Dot(WindVector, HorizontalEdge.Vector))

    End Function

    ''' <summary>
    ''' Any non-zero dot product counts as parallel here, so a panel lying oblique to the wind is
    ''' also reported as parallel.
    ''' </summary>
    Function IsParallelToWind(WindVector As Vector3D) As Boolean
        Return Not IsNormalToWind(WindVector)
    End Function

    ''' <summary>
    ''' Uses VectorNormal, so it needs the same parent collection; the flip VectorNormal applies to
    ''' the normal does not change a zero dot product.
    ''' </summary>
    Function IsVectorInPlane(Vector As Vector3D) As Boolean
        Return IsZero(Vector3D.Dot(VectorNormal, Vector))

    End Function

    ''' <summary>
    ''' Orders the corners along the wind axis (X when the wind has any X component, otherwise Y),
    ''' breaks ties on the other horizontal axis, and divides the rise from first to last corner by
    ''' their run, with the run's sign flipped when X + Y of the wind is negative. Example: wind
    ''' (1,0,0) and a roof rising from Z 10 at X 0 to Z 15 at X 20 give atan(5/20), about 14.0
    ''' degrees.
    ''' </summary>
    Function SlopeRelativeToWind(WindVector As Vector3D) As Units.Angular

        Dim PanelPoints As List(Of Point3D) = Points()
        Dim IsNormalToXAxis As Boolean = IsNotZero(Abs(WindVector.X))


        ' First and last of this ordering are the two extreme corners along the wind axis; for a
        ' rectangle they are diagonally opposite.
        Dim ListOrderedPoints As IOrderedEnumerable(Of Point3D) = PanelPoints.OrderBy(Function(pt) If(IsNormalToXAxis, pt.X, pt.Y)).ThenBy(Function(pt) If(IsNormalToXAxis, pt.Y, pt.X))

        Dim DiffZ As Double = ListOrderedPoints.Last.Z - ListOrderedPoints.First.Z
        'Set to 1 is normal to X Vector, -1 if this is 
        Dim MultiplyByThis As Integer = If(WindVector.X + WindVector.Y < 0, -1, 1)

        Dim diffDistanceBetweenPointsNormalToWind As Double = If(IsNormalToXAxis, ListOrderedPoints.Last.X - ListOrderedPoints.First.X, ListOrderedPoints.Last.Y - ListOrderedPoints.First.Y) * MultiplyByThis
        ' A zero run, meaning a face that is vertical in that direction, returns 90 degrees; a
        ' wind vector lying in the panel's plane returns 0 before any division happens.
        Return Units.Angular.From.Radians(If(IsZero(diffDistanceBetweenPointsNormalToWind, 0.0001), Math.PI / 2, If(IsVectorInPlane(WindVector), 0, Math.Atan(DiffZ / diffDistanceBetweenPointsNormalToWind))))

    End Function

    ''' <summary>
    ''' Roofs and overhangs are windward when their slope toward the wind is strictly positive.
    ''' Walls and parapets are windward when the lower-left corner's coordinate along the wind axis
    ''' equals the wall panels' WindwardDimension. Overhang bottoms and soffits compare their
    ''' leading edge with that dimension within 0.01. Everything else, and any panel outside a
    ''' collection, is not windward.
    ''' </summary>
    Function IsWindward(WindVector As Vector3D) As Boolean
        'If Roof is Sloping Up Toward Dominant Horizontal Direction Then Returns Windward Component = True (Windward Roof)
        If IsRoof() OrElse IsOverhang() Then
            Dim TestAngle As Units.Angular = SlopeRelativeToWind(WindVector)
            Return TestAngle.Value > 0

        End If
        'Dominant Horizontal Direction Can be Different Between Roof and Walls, Depending on Configuration of Roof (Trapezoid)
        If IsWall() Or IsParapet() Then
            ' Same Thing as Check Leeward Edge, Except Return False for Roof, then Comparison for Wall
            'PanelsCollection - FilterPanelsByLocation Use Original Location
            'Determine the Dominant Horizontal Direction:  Parallel or Perpendicular, Y or X Dir
            'Determine Leeward Edge Side Have Low X, High X, Low Y, High Y
            'Return True if Edge is Equal to Dominant Direction

            If Panels Is Nothing Then Return False
            ' Only the lower-left corner is compared, so this depends on the corner labels set by
            ' the orientation routines.
            Return IsEqual(Panels.FilterPanelsByMWFRSComponent({"Wall"}).WindwardDimension(WindVector),
                                   If(IsNotZero(Abs(WindVector.X)), PtLwrLeft.X(), PtLwrLeft.Y()))
        End If

            'Overhangs Bottoms (ASCE 7 16, Figure 27.4-4)--Never Used Because Roof is All Overhang on Solid and Partially Enclosed Buildings
            If IsOverhangBottom() OrElse IsSoffit() Then
                ' A) Find the Leeward Edge of Matching Wall Panel.  Differentiate between Closest Point and Furthest Point
                ' 1)  What Wall is the Right Wall
                ' 2)  Which Direction is Line Normal
                If Panels Is Nothing Then Return False
                Dim dblWindward As Double = Panels.FilterPanelsByMWFRSComponent({"Wall"}).WindwardDimension(WindVector)
                Dim IsNormalToXAxis As Boolean = IsNotZero(Abs(WindVector.X))
                ' The leading edge is the largest coordinate along the wind axis when X + Y of the
                ' wind is positive and the smallest otherwise.
                Dim ListOrderedPoints As IOrderedEnumerable(Of Point3D) = Points().OrderBy(Function(pt) If(IsNormalToXAxis, pt.X, pt.Y))
                Dim MultiplyByThis As Integer = If(WindVector.X + WindVector.Y > 0, 1, -1)

                Dim dblEdgeToCheck As Double = (If(WindVector.X + WindVector.Y > 0,
                                                       If(IsNormalToXAxis, ListOrderedPoints.Last.X, ListOrderedPoints.Last.Y),
                                                       If(IsNormalToXAxis, ListOrderedPoints.First.X, ListOrderedPoints.First.Y)))

                Return IsEqual(dblWindward, dblEdgeToCheck, 0.01)


            End If

            Return False


    End Function


    ''' <summary>
    ''' Roofs and overhangs are leeward when their slope is zero or negative within 0.01, so a flat
    ''' roof is leeward for every wind direction. Walls and parapets compare their lower-left corner
    ''' with the collection's LeewardDimension, taken from the whole collection rather than the wall
    ''' subset that IsWindward uses.
    ''' </summary>
    Function IsLeeward(WindVector As Vector3D) As Boolean

        If IsRoof() OrElse IsOverhang() Then
            'Return The Angle Is Zero or Negative. 
            Dim TestAngle As Units.Angular = SlopeRelativeToWind(WindVector)
            Return IsLessThanOrEqual(TestAngle.Value, 0, 0.01)

        End If

        If IsWall() OrElse IsParapet() Then
            If Panels Is Nothing Then Return False
            'Find Leeward Edge of Building

            'Return if Equal

            Return IsEqual(Panels.LeewardDimension(WindVector),
                                   If(IsNotZero(Abs(WindVector.X)), PtLwrLeft.X(), PtLwrLeft.Y()))

        End If

        Return False

    End Function

    ''' <summary>
    ''' Walls and parapets whose horizontal edge is parallel to the wind, giving a zero cross
    ''' product, are side faces. Example: wind (1,0,0) and a base edge (10,0,0) give a zero cross
    ''' product, so the answer is True.
    ''' </summary>
    Function IsSide(WindVector As Vector3D) As Boolean
        'If Panel is Parallel to Wind Then Side = True
        If IsWall() OrElse IsParapet() Then
            Return IsZero(Vector3D.Cross(HorizontalEdge.Vector, WindVector).LengthSquared)

        End If

        Return False
    End Function

#End Region

#End Region

    Function RegionPanel() As devDept.Eyeshot.Entities.Region
        ' The outline runs lower-left, lower-right, upper-right, upper-left and back to lower-left
        ' to close it, and each 2D point from ToListOfPoint2D is set back at Z = 0, so the region
        ' lies in the XY plane whatever the panel's height or Shape.
        Dim lst As List(Of Point2D) = (New List(Of Point3D) From {PtLwrLeft, PtLwrRight, PtUprRight, PtUprLeft, PtLwrLeft}).ToListOfPoint2D

        Return New devDept.Eyeshot.Entities.Region(New devDept.Eyeshot.Entities.LinearPath(lst.Select(Function(p) New Point3D(p.X, p.Y, 0)).ToArray()))

    End Function

End Class
