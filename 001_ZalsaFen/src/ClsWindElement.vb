' Models one flat wind-loaded surface of a building (wall, roof, overhang, soffit, parapet or
' chimney face) as a triangle or quadrilateral whose corner points are stored in a ClsPanel, and
' turns a pressure type into nodal loads, summary force vectors, labels and drawn entities. Edge
' vectors, an outward normal and a centre point are derived from the corners. These feed a node
' grid, a projected wind area, and joint loads equal to pressure times area spread over the
' surface nodes. Node points, joint loads and labels are cached in private fields until
' SetupElement calls Initialize, after which they are rebuilt on demand and drawn into an Eyeshot
' workspace as arrow meshes and a thin extruded panel solid.
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Eyeshot_Methods
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.UCEyeshot3D
Imports ZalsaDex.WPFEyeShot
Imports System.Math
''' <summary>
''' Marked serializable, so the panel, the pressure types and every cache field are serialized with
''' the element.
''' </summary>
<Serializable()> Public Class ClsWindElement

    ''' <summary>
    ''' The leading four characters and keywords of this text decide IsWall, IsRoof, IsOverhang and
    ''' IsNotArched, the windward test for walls and parapets in WindArea, and the layer names built
    ''' in PressureLayerName.
    ''' </summary>
    Public Property Description As String
    'Used for Layer Names
    '   "Wind Wall 1", "Wind Wall 2", "Wind Wall 3", "Leew Wall 1", "Side Wall 1", "Side Wall 2", "OH T 1", "OH B 1", "Windward Parapet 1", "Leeward Parapet 1",
    '   "Chimney Side A 1", "Chimney Side B 1", "Chimney Side C 1", "Chimney Side D 1", Chimney Top 1")

#Region "Properties and Variables"

    'Node points are below
    Public Property PtLwrLeft As Point3D
        Get
            ' Each corner property forwards to Panel; getters yield Nothing when Panel is Nothing,
            ' but setters dereference Panel directly.
            Return Panel?.PtLwrLeft
        End Get
        Set(value As Point3D)
            Panel.PtLwrLeft = value
        End Set
    End Property
    Public Property PtUprLeft As Point3D
        Get
            Return Panel?.PtUprLeft
        End Get
        Set(value As Point3D)
            Panel.PtUprLeft = value
        End Set
    End Property
    Public Property PtLwrRight As Point3D
        Get
            Return Panel?.PtLwrRight
        End Get
        Set(value As Point3D)
            Panel.PtLwrRight = value
        End Set
    End Property
    Public Property PtUprRight As Point3D
        Get
            Return Panel?.PtUprRight
        End Get
        Set(value As Point3D)
            Panel.PtUprRight = value
        End Set
    End Property
    Public Property PtUpr As Point3D
        Get
            Return Panel?.PtUpr
        End Get
        Set(value As Point3D)
            Panel.PtUpr = value
        End Set
    End Property
    ''' <summary>
    ''' ReadOnly, so only a constructor can replace it; the parameterless constructor keeps this new
    ''' empty panel.
    ''' </summary>
    Private ReadOnly Panel As New ClsPanel

    ''' <summary>
    ''' Any panel shape other than "Triangle" is treated as four-sided, and that choice switches
    ''' between PtUpr and the two upper corners throughout the class.
    ''' </summary>
    Public ReadOnly Property NumSides As Integer
        Get
            If Panel.Shape = "Triangle" Then
                Return 3
            Else
                Return 4
            End If
        End Get
    End Property
    Public Property Thk As Double
    Public Property InclFirstRow As Boolean
    Public Property HorPress As Boolean
    Public Property WindDirection As String
    Private ReadOnly Property LayerType As String
        Get
            Return Panel.LayerType
        End Get
    End Property
    ''' <summary>
    ''' Returns a floor of 0.001 whenever the raw pressure or the wind area is within 0.0001 of
    ''' zero; calling it also recomputes WindArea, which overwrites _WindArea.
    ''' </summary>
    Private ReadOnly Property Pressure(PressType As String) As Double
        Get
            'Adding WindArea() != 0 to make sure Vector is not NAN
            Dim Press As Double = WindPressTypes.GetPressure(PressType)
            Return If(WindArea(PressType).IsZero(0.0001) Or Press.IsZero(0.0001), 0.001, Press)
        End Get
    End Property
    Public Property WindPressTypes As ClsWindPressTypeCollection
    ''' <summary>
    ''' Lazily built caches that Initialize resets; once built, each stays valid until the next
    ''' SetupElement call.
    ''' </summary>
    Private _NodePts As List(Of Point3D)
    Private _WindArea As Double
    Private _JointLoads As ClsJoint_Load_Collection
    Private _WindVectors As ClsWind_Vector_Collection
    Private _PressureLabel As ClsLabel_Press
    Private _ElevationLabel As ClsLabel_Elev
    Private _DimensionLabel As ClsLabel_Dim

#End Region

    Public Sub New()

    End Sub
    ''' <summary>
    ''' The three pressure values arrive as Single and are widened into the
    ''' ClsWindPressTypeCollection that Pressure later queries by pressure type name.
    ''' </summary>
    Public Sub New(ByVal _Desc As String, ByVal _Panel As ClsPanel, ByVal _PressPosGCPi As Single, ByVal _PressNegGCPi As Single, ByVal _PressMin As Single, ByVal _Thk As Single, ByVal _InclFirstRow As Boolean, ByVal _WindDirection As String, Optional _HorPress As Boolean = False)
        Description = _Desc
        Panel = _Panel
        Thk = _Thk
        InclFirstRow = _InclFirstRow
        WindDirection = _WindDirection
        HorPress = _HorPress 'Added 7/17/08 to determine wind direction.
        WindPressTypes = New ClsWindPressTypeCollection(_PressPosGCPi, _PressNegGCPi, _PressMin)
    End Sub
    ''' <summary>
    ''' Clearing the caches forces the next NodePts, JointLoads and label calls to rebuild from the
    ''' current corners and WindDirection.
    ''' </summary>
    Private Sub Initialize()
        _NodePts = Nothing
        _JointLoads = Nothing
        _WindVectors = Nothing
        _PressureLabel = Nothing
        _ElevationLabel = Nothing
        _DimensionLabel = Nothing
        _WindArea = 0
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Collects only the coordinates this shape actually uses (9 for a triangle, 12 otherwise) and
    ''' reports True if any is NaN or infinite.
    ''' </summary>
    Public Function IsError() As Boolean

        Dim Values As New List(Of Double)
        Select Case NumSides
            Case 3
                Values.AddRange({PtLwrLeft.X, PtLwrLeft.Y, PtLwrLeft.Z, PtLwrRight.X, PtLwrRight.Y, PtLwrRight.Z, PtUpr.X, PtUpr.Y, PtUpr.Z})
            Case Else
                Values.AddRange({PtLwrLeft.X, PtLwrLeft.Y, PtLwrLeft.Z, PtLwrRight.X, PtLwrRight.Y, PtLwrRight.Z, PtUprLeft.X, PtUprLeft.Y, PtUprLeft.Z, PtUprRight.X, PtUprRight.Y, PtUprRight.Z})
        End Select

        Return Values.Any(Function(item) item.IsNotFinite)

    End Function
    Public Function LeastHorDim() As Double
        Return ASCE.Building.CurrentRoofType.Least_Hor_Dim
    End Function
    ''' <summary>
    ''' Rows of nodes run up the left and right edges; the shorter of the two decides the count.
    ''' </summary>
    Public Function NumNodeHt() As Integer
        Return CalcNumNodes(VectorLeft, VectorRight)
    End Function
    ''' <summary>
    ''' Nodes across the width are counted from the shorter of the top and bottom edges; for a
    ''' triangle the top vector is the left edge.
    ''' </summary>
    Public Function NumNodeWid() As Integer
        Select Case NumSides
            Case 3
                Return CalcNumNodes(VectorTop, VectorBottom)
            Case Else
                Return CalcNumNodes(VectorTop, VectorBottom)
        End Select
    End Function
    Public Function TotNumNodes() As Integer
        Return NumNodeHt() * NumNodeWid()
    End Function
    ''' <summary>
    ''' Node count is Int(shorter length / 5 * 10 / LeastHorDim) + 1, never below 2. For example,
    ''' with 100 and 40 it gives Int(5) + 1 = 6, while 40 and 80 gives Int(1) + 1 = 2.
    ''' </summary>
    Private Function CalcNumNodes(ByVal Vector1 As Vector3D, ByVal Vector2 As Vector3D) As Integer
        Return Max(Int(Min(Vector1.Length, Vector2.Length) / 5 * 10 / LeastHorDim) + 1, 2)
    End Function
    ''' <summary>
    ''' Returns -1 for overhang bottoms and soffits, and for sawtooth windward walls whose
    ''' lower-left X is positive; every other case returns 1. The sign multiplies VectorPos, VectorX
    ''' and VectorY.
    ''' </summary>
    Private Function VectorDirection() As Double
        If Panel.MWFRSComponent.In({"Overhang Bottom", "Soffit"}) Then
            Return -1 'Invert vector if it is the bottom of the OH (going up also so points out the bottom)
        ElseIf ASCE.Building.RoofType = "Sawtooth" AndAlso Description.Contains("Windward Wall") Then
            Return If(PtLwrLeft.X > 0, -1, 1) 'Invert Incline point direction for Sawtooth roof on the Windward Wall
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' A triangle has no separate upper corners, so both side edges converge on the apex PtUpr.
    ''' </summary>
    Private Function VectorLeft() As Vector3D
        If NumSides = 3 Then
            Return New Vector3D(PtLwrLeft, PtUpr)
        Else
            Return New Vector3D(PtLwrLeft, PtUprLeft)
        End If
    End Function
    Private Function VectorRight() As Vector3D
        If NumSides = 3 Then
            Return New Vector3D(PtLwrRight, PtUpr)
        Else
            Return New Vector3D(PtLwrRight, PtUprRight)
        End If
    End Function
    ''' <summary>
    ''' For a triangle this returns the same vector as VectorLeft, so NumNodeWid compares the left
    ''' edge with the base.
    ''' </summary>
    Private Function VectorTop() As Vector3D
        Select Case NumSides
            Case 3
                'It's an arrow to the point
                Return New Vector3D(PtLwrLeft, PtUpr)
            Case Else
                Return New Vector3D(PtUprLeft, PtUprRight)
        End Select
    End Function
    Private Function VectorBottom() As Vector3D
        Return New Vector3D(PtLwrLeft, PtLwrRight)
    End Function
    ''' <summary>
    ''' The normal is Left × Bottom made unit length and then flipped by VectorDirection. Node
    ''' thickness offsets, the panel solid's extrusion and the default pressure direction all use
    ''' it.
    ''' </summary>
    Private Function VectorPos() As Vector3D
        Dim tmp As Vector3D = Vector3D.Cross(VectorLeft, VectorBottom)
        tmp.Normalize()
        Return tmp * VectorDirection()
    End Function
    ''' <summary>
    ''' Bottom × Left is the opposite cross product, but VectorDirection is not applied, so it
    ''' equals -VectorPos only where the direction is 1.
    ''' </summary>
    Private Function VectorNeg() As Vector3D
        Dim tmp As Vector3D = Vector3D.Cross(VectorBottom, VectorLeft)
        tmp.Normalize()
        Return tmp
    End Function
    ''' <summary>
    ''' Unit vector along the bottom edge, sign-adjusted; it is the in-plane X axis for label planes
    ''' and the offset direction for labels.
    ''' </summary>
    Private Function VectorX() As Vector3D
        Dim tmp As Vector3D = VectorBottom
        tmp.Normalize()
        Return tmp * VectorDirection()
    End Function
    ''' <summary>
    ''' Completes the label frame as Bottom × VectorPos, giving an in-plane axis perpendicular to
    ''' the bottom edge.
    ''' </summary>
    Private Function VectorY() As Vector3D
        Dim tmp As Vector3D = Vector3D.Cross(VectorBottom, VectorPos)
        tmp.Normalize()
        Return tmp * VectorDirection()
    End Function
    ''' <summary>
    ''' For a quadrilateral the centre is the midpoint between the midpoints of the left and right
    ''' edges; triangles use the centroid of the three corners.
    ''' </summary>
    Private Function PtCenter() As Point3D
        Select Case NumSides
            Case 4
                Dim Pt1 As Point3D = PtLwrLeft + 0.5 * VectorLeft()
                Dim Pt2 As Point3D = PtLwrRight + 0.5 * VectorRight()
                Dim VectorWidth = New Vector3D(Pt1, Pt2)
                Return Pt1 + VectorWidth * 0.5
            Case Else
                Return Triangle.Centroid(PtLwrLeft, PtUpr, PtLwrRight)
        End Select
    End Function
    ''' <summary>
    ''' Maps a direction name to a fixed global unit axis, "Vertical" to straight down, and anything
    ''' else (including "Normal") to the panel's outward normal.
    ''' </summary>
    Private Function PressureVector(ByVal PressType As String) As Vector3D

        Select Case WindPressureDirection(PressType)
            Case "Wind Dir +X", "Parallel to Ridge", "Longitudinal", "Longitudinal Torsional", "Wind Dir 90 Deg", "A"
                Return New Vector3D(1, 0, 0)
            Case "Wind Dir -Y", "Normal to Eave", "Wind Dir 180 Deg", "B"
                Return New Vector3D(0, -1, 0)
            Case "Wind Dir -X", "Parallel to Ridge -X", "C"
                Return New Vector3D(-1, 0, 0)
            Case "Wind Dir +Y", "Normal to Ridge", "Transverse", "Transverse Torsional", "Wind Dir 0 Deg", "D"
                Return New Vector3D(0, 1, 0)
            Case "Vertical"
                Return New Vector3D(0, 0, -1)
            Case Else
                Return VectorPos
        End Select

    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Points are ordered lower-left, lower-right, then the upper point or points, which is not
    ''' perimeter order; WindArea sorts them before using indices 0 and 2.
    ''' </summary>
    Public Function List_Pts() As List(Of Point3D)

        Select Case NumSides
            Case 3
                Return New List(Of Point3D) From {PtLwrLeft, PtLwrRight, PtUpr}
            Case Else
                Return New List(Of Point3D) From {PtLwrLeft, PtLwrRight, PtUprLeft, PtUprRight}
        End Select

    End Function
    ''' <summary>
    ''' Fails, and logs the count, when coincident corners leave fewer distinct points than sides.
    ''' </summary>
    Public Function IsValid() As Boolean
        Dim Distinct As Integer = If(NumSides = 4, DistinctPoints({PtLwrLeft, PtLwrRight, PtUprLeft, PtUprRight}), DistinctPoints({PtLwrLeft, PtLwrRight, PtUpr}))
        If Distinct < NumSides Then
            ValretroLog.ValretroLogAppend($"Error In Panel: Only {Distinct} of {NumSides} points Distinct", False)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Compares the upper-cased first four characters of Description against the listed prefixes.
    ''' </summary>
    Public Function IsWall() As Boolean
        Return (UCase(Mid(Description, 1, 4))).In({"WIND", "LEEW", "SIDE", Mid("Chimney", 1, 4)})
    End Function
    ''' <summary>
    ''' True only for four-sided elements whose Description starts with "WIND" and whose two upper
    ''' corners lie within 0.01 in Z, meaning a level top edge. ElevationLabel depends on this test.
    ''' </summary>
    Public Function IsNotArched() As Boolean
        'I need to make the IsWall one False for the Sloped side of a Sawtooth roof, so I added the other check
        Return NumSides <> 3 AndAlso (UCase(Mid(Description, 1, 4))).In({"WIND"}) AndAlso PtUprRight.Z.IsEqual(PtUprLeft.Z, 0.01)
    End Function
    ''' <summary>
    ''' Substring test on the upper-cased Description, so any description containing "TOP" also
    ''' counts as roof.
    ''' </summary>
    Public Function IsRoof() As Boolean
        Return Description.ToUpper.ContainsAny({"ROOF", "OH T", "OVERHANG", "TOP"})
    End Function
    Public Function IsOverhang() As Boolean
        Return (UCase(Mid(Description, 1, 4))).In({"OH T"})

    End Function
    ''' <summary>
    ''' Each surface node adds two points: the surface point at an even index and a thickness point
    ''' at the next odd index. JointLoads and PressureVectorEntities rely on this interleaving, and
    ''' a 3 × 4 quadrilateral grid therefore gives 24 points.
    ''' </summary>
    Public Function NodePts(Optional ByRef GlobalNodePts As List(Of Point3D) = Nothing) As List(Of Point3D)
        If _NodePts Is Nothing Then
            _NodePts = New List(Of Point3D)
            For i As Integer = 0 To NumNodeHt() - 1 'Hold the height of the panel as Constant
                ' Row i sits at fraction i/(NumNodeHt-1) up the left and right edges, so row 0 is
                ' the bottom edge and the last row is the top edge or the apex.
                Dim PtHt1 As Point3D = Interpolate_Pt3D(PtLwrLeft, If(NumSides = 3, PtUpr, PtUprLeft), i / (NumNodeHt() - 1)) 'using PtLwrLeft
                Dim PtHt2 As Point3D = Interpolate_Pt3D(PtLwrRight, If(NumSides = 3, PtUpr, PtUprRight), i / (NumNodeHt() - 1)) 'using PtLwrRight

                ' Triangle rows lose one node per row toward the apex; with 3 rows and width 4 the
                ' rows hold 4, 3 and 2 nodes. A row whose count reaches zero or below adds
                ' nothing.
                Dim NumWidNds = If(NumSides = 3, NumNodeWid() - i, NumNodeWid())
                For j As Integer = 0 To NumWidNds - 1 'Create the Node Points for the Ht Length between the 2 points   (1 to Bot  2 to Top)
                    ' Max keeps the divisor at least 1, so a single-node row places its node at
                    ' PtHt1 instead of dividing by zero.
                    Dim Pt0 As Point3D = Interpolate_Pt3D(PtHt1, PtHt2, j / Max(NumWidNds - 1, 1))
                    _NodePts.Add(New Point3D(Pt0.X, Pt0.Y, Pt0.Z)) 'Pt on the Outer edge of the Panel

                    ' The thickness point is offset by Thk along the outward normal VectorPos.
                    Dim Pt2 As New Point3D(Pt0.X + Thk * VectorPos.X, Pt0.Y + Thk * VectorPos.Y, Pt0.Z + Thk * VectorPos.Z) 'Pt on the Inner edge of the Panel (in the normal direction (to create a line to the Pt on the outer edge)
                    If IsWall() Then 'Move the inner point (Pt2) in from the side so it does not override the point on the other side in the case of a hip or gable
                        ' The first node in a row is shifted toward the right corner and every
                        ' later node toward the left, each by Thk along the base direction.
                        Dim VectSide = If(j.IsZero, New Vector3D(PtLwrLeft, PtLwrRight), New Vector3D(PtLwrRight, PtLwrLeft))
                        VectSide.Normalize()
                        Pt2 = New Point3D(Pt2.X + VectSide.X * Thk, Pt2.Y + VectSide.Y * Thk, Pt2.Z + VectSide.Z * Thk)
                    End If
                    _NodePts.Add(Pt2) 'Pt to show the panel thickness 
                Next
            Next
            ' The shared list is appended only when the cache is first built; later calls return
            ' the cached list without adding to it again.
            If GlobalNodePts IsNot Nothing Then GlobalNodePts.AddRange(_NodePts)
        End If
        Return _NodePts
    End Function
    ''' <summary>
    ''' The panel outline is extruded 0.001 along the normal, reversed for roofs, to make a thin
    ''' display solid.
    ''' </summary>
    Public Function PanelSolid() As Solid
        Dim LineOffset As Vector3D = 0.001 * VectorPos()
        Dim Curve As New CompositeCurve(If(NumSides = 4, CreateICurveList({PtLwrLeft, PtUprLeft, PtUprRight, PtLwrRight}), CreateICurveList({PtLwrLeft, PtUpr, PtLwrRight})))
        Dim Region As New Region(Curve)
        Dim IsRoof = If(Me.IsRoof, -1, 1)
        ' Horizontal-pressure elements get no solid; SetupElement tests for Nothing before adding
        ' one.
        If HorPress Then
            Return Nothing
        Else
            Return CType(Region.ExtrudeAsSolid(LineOffset * IsRoof, 0.01), Solid)
        End If
    End Function
    ''' <summary>
    ''' HorPress elements and the "Min Pressure" type keep the stored WindDirection. Domed roofs use
    ''' it for walls and "Normal" elsewhere. The "Ch 28 Pt 2" standard gives walls "Normal" and
    ''' other surfaces "Vertical", and every other case is "Normal".
    ''' </summary>
    Private Function WindPressureDirection(ByVal PressType As String) As String
        'Direction of the force acting On The Wind Surface  (Windward, Leeward, etc)
        If HorPress Or PressType = "Min Pressure" Then
            Return WindDirection
        End If
        Select Case ASCE.Building.RoofType
            Case "Domed"
                Return If(LayerType.ContainsAny("WALL"), WindDirection, "Normal")
            Case Else

                Select Case ASCE.Standard.MWFRSType
                    Case "Ch 28 Pt 2"
                        Return If(LayerType.ContainsAny("WALL"), "Normal", "Vertical")
                    Case Else
                        Return "Normal"
                End Select
        End Select
    End Function
    Public ReadOnly Property AreaManual() As Double
        Get
            Return Panel.Area()
        End Get
    End Property
    ''' <summary>
    ''' "Normal" uses the true surface area. "Vertical" uses the plan area projected onto XY. Named
    ''' wind directions use the area projected onto the plane perpendicular to that axis, which is
    ''' set to zero when the surface is judged not windward. The result is also stored in _WindArea.
    ''' </summary>
    Private Function WindArea(ByVal PressType As String) As Double

        'Vector aligned with the PanelSolids Position Vector and pointing outside of the panel surface  (need to call WindPressureDirection to determine X,Y or Z)
        'The Window in the Wind Surface pointing in the Wind Direction will be subtracted from the Total Surface Area

        Dim Xarr(5), Yarr(5) As Double
        Dim WindwardPts As New List(Of Point3D)

        Select Case WindPressureDirection(PressType)
            Case "Normal"
                Select Case NumSides
                    Case 3
                        _WindArea = Triangle.Area(PtLwrLeft, PtUpr, PtLwrRight)
                    Case Else
                        _WindArea = AreaManual
                End Select
            Case "Vertical"
                ' The shoelace formula over X and Y gives the horizontal footprint; for example, a
                ' roof panel over a 10 × 20 plan yields 200 whatever its slope.
                SetArrayXY(Xarr, Yarr, "X", "Y")
                _WindArea = CalcArea(Xarr, Yarr)
            Case Else

                ' A direction name found in neither list leaves both arrays at zero and
                ' WindwardPts empty, so the area comes out 0 and the windward test is skipped.
                Select Case WindPressureDirection(PressType)
                    Case "Wind Dir -Y", "Wind Dir +Y", "Normal to Ridge", "Normal to Eave", "Transverse", "Wind Dir 0 Deg", "Wind Dir 180 Deg"
                        'Walls that are Perpendicular to the Ridge (evenly surrounding the ridge)
                        SetArrayXY(Xarr, Yarr, "X", "Z")
                        WindwardPts = Sort_by_YXZ(Me.List_Pts)
                    Case "Parallel to Ridge", "Longitudinal", "Wind Dir 90 Deg", "Wind Dir +X", "Wind Dir -X", "Parallel to Ridge -X"
                        'Walls that are Parallel to the Ridge (evenly on each side of the ridge)
                        SetArrayXY(Xarr, Yarr, "Y", "Z")
                        WindwardPts = Sort_by_XYZ(Me.List_Pts)
                End Select
                _WindArea = CalcArea(Xarr, Yarr)
                If WindwardPts.Count > 0 Then
                    Dim Windward As Boolean
                    ' After sorting, this compares the Z of the third point with the first to tell
                    ' whether the surface rises or falls along the sort order.
                    Dim PosAngle = WindwardPts(2).Z > WindwardPts(0).Z
                    Select Case WindPressureDirection(PressType)
                        Case "Wind Dir +Y", "Normal to Ridge", "Transverse", "Wind Dir 0 Deg", "Parallel to Ridge", "Wind Dir +X", "Longitudinal", "Wind Dir 90 Deg"
                            If PosAngle Then
                                Windward = Not MainMenuGlobal.ASCE.Building.BuildingType = "Open" Or Not MainMenuGlobal.ASCE.Building.RoofType = "Troughed" 'Should be True everywhere but on a Troughed Roof
                            Else
                                Windward = MainMenuGlobal.ASCE.Building.BuildingType = "Open" And MainMenuGlobal.ASCE.Building.RoofType.In({"Troughed", "Open Monoslope"}) 'true for Open Troughed/Monoslopes
                            End If
                        Case "Normal to Eave", "Wind Dir -Y", "Wind Dir 180 Deg"
                            Windward = Not PosAngle 'true if the '2' point is lower than the '0' point (Angled down away from the wind)
                        Case Else
                            Windward = Not PosAngle 'true if the '2' point is lower than the '0' point (Angled down away from the wind)
                    End Select

                    ' The layer type can override the slope result: roofs and overhangs keep it,
                    ' soffits use the reverse slope test, walls, parapets and fascias depend only
                    ' on "WINDWARD" in Description, and any other layer type counts as windward.
                    Select Case LayerType
                        Case "Roof", "Overhang"
                        Case "Soffit"
                            Windward = WindwardPts(2).Z < WindwardPts(0).Z 'true if the '2' point is lower than the '0' point (Angled down into the wind)
                        Case "Wall", "Parapet", "Fascia"
                            Windward = (UCase(Description).Contains("WINDWARD"))
                        Case Else
                            Windward = True 'I'm Not Sure What Type of Wind Element This Is, So Assume it's 
                    End Select
                    If Not Windward Then _WindArea = 0
                End If
        End Select
        Return _WindArea
    End Function
    ''' <summary>
    ''' The arrays are filled from index 1, with index 0 unused, and the first corner is repeated
    ''' after the last to close the polygon. For a triangle, index 5 stays 0 and is never read.
    ''' </summary>
    Private Sub SetArrayXY(ByRef X() As Double, ByRef Y() As Double, ByVal XAxis As String, ByVal YAxis As String)
        Select Case NumSides
            Case 3
                X(1) = GetAxisValue(PtLwrLeft, XAxis) : Y(1) = GetAxisValue(PtLwrLeft, YAxis)
                X(2) = GetAxisValue(PtUpr, XAxis) : Y(2) = GetAxisValue(PtUpr, YAxis)
                X(3) = GetAxisValue(PtLwrRight, XAxis) : Y(3) = GetAxisValue(PtLwrRight, YAxis)
                X(4) = X(1) : Y(4) = Y(1)
            Case Else
                X(1) = GetAxisValue(PtLwrLeft, XAxis) : Y(1) = GetAxisValue(PtLwrLeft, YAxis)
                X(2) = GetAxisValue(PtUprLeft, XAxis) : Y(2) = GetAxisValue(PtUprLeft, YAxis)
                X(3) = GetAxisValue(PtUprRight, XAxis) : Y(3) = GetAxisValue(PtUprRight, YAxis)
                X(4) = GetAxisValue(PtLwrRight, XAxis) : Y(4) = GetAxisValue(PtLwrRight, YAxis)
                X(5) = X(1) : Y(5) = Y(1)
        End Select
    End Sub
    ''' <summary>
    ''' Only the first letter of the axis name matters, case-insensitively; anything other than X or
    ''' Y reads Z.
    ''' </summary>
    Private Function GetAxisValue(ByVal Point As Point3D, ByVal Axis As String) As Double
        Axis = Mid(Axis, 1, 1).ToUpper()
        Select Case Axis
            Case "X"
                GetAxisValue = Point.X
            Case "Y"
                GetAxisValue = Point.Y
            Case Else
                GetAxisValue = Point.Z
        End Select
    End Function
    ''' <summary>
    ''' Shoelace area over the closed polygon. The two branches sum with opposite sign conventions,
    ''' and Abs removes the sign. A unit square (0,0),(0,1),(1,1),(1,0) sums 0 + 1 + 1 + 0 = 2, and
    ''' half of that gives 1.
    ''' </summary>
    Private Function CalcArea(ByVal X() As Double, ByVal Y() As Double) As Double
        'From Excel legends 
        Dim Area As Double = 0
        Select Case NumSides
            Case 3
                Area = 0
                For i As Integer = 1 To 3
                    Area += 1 / 2 * (X(i) * Y(i + 1) - X(i + 1) * Y(i))
                Next
            Case Else
                ' With six-element arrays the loop runs i = 1 to 4, pairing each corner with the
                ' next, including the repeated closing point.
                For i As Integer = 1 To X.Length - 2
                    Area += 1 / 2 * (X(i + 1) * Y(i) - X(i) * Y(i + 1))
                Next
        End Select
        Area = Math.Abs(Area)
        If Area.IsZero(0.0001) Then Area = 0
        Return Area
    End Function
    Private Function BaseWidth() As Double
        Return VectorBottom.Length

    End Function
    ''' <summary>
    ''' Quadrilateral height is the distance between the midpoints of the bottom and top edges;
    ''' triangles report 0, which keeps PressureLabel from rotating them.
    ''' </summary>
    Private Function Height() As Double
        Select Case NumSides
            Case 3
                Return 0
            Case Else
                Dim HtPt1 As Point3D = PtLwrLeft + 0.5 * VectorBottom
                Dim HtPt2 As Point3D = PtUprLeft + 0.5 * VectorTop

                Dim SegmentZ As New Segment3D(HtPt1, HtPt2)
                Return SegmentZ.Length
        End Select
    End Function
    ''' <summary>
    ''' Built once and reused until Initialize clears it, so a later call returns the loads built
    ''' for the PressType of the first call.
    ''' </summary>
    Public Function JointLoads(ByVal PressType As String) As ClsJoint_Load_Collection
        If _JointLoads Is Nothing Then
            _JointLoads = New ClsJoint_Load_Collection
            ' This is the load per surface node: pressure × projected area ÷ the number of surface
            ' nodes loaded below (half of NodePts; a triangle's rows shrink toward the apex, so it
            ' has fewer than TotNumNodes). For a 3 × 4 grid, 20 psf over 100 sq ft gives
            ' 2000/12 ≈ 166.7 per joint.
            Dim NodeCount As Integer = NodePts(Nothing).Count
            Dim WallArea As Double = Pressure(PressType) * WindArea(PressType) / (NodeCount / 2)
            ' When the first row is excluded, the counter skips its interleaved points. With
            ' NumNodeWid 4 the counter is 8, so joints 0, 2, 4 and 6 get Press 0 while ActualLoad
            ' stays unchanged.
            Dim NodeWidCounter As Integer = If(InclFirstRow, 0, NumNodeWid() * 2)
            ' Stepping by 2 visits only the even-index surface points of NodePts, so each Jt is an
            ' index into that list.
            For i As Integer = 0 To If(NumSides = 3, NodeCount - 2, NodeCount - 1) Step 2 'Skip 2 since it's only 1 wall 
                Dim JointLoad As New ClsJoint_Load With {
                        .Jt = i,
                        .ActualLoad = WallArea,
                        .PressDesc = Description,
                        .VectorPos = PressureVector(PressType),
                        .VectorNeg = -1 * PressureVector(PressType),
                        .Press = If(i >= NodeWidCounter, Pressure(PressType), 0)
                }
                _JointLoads.Add(JointLoad)
            Next
        End If

        Return _JointLoads
    End Function
    ''' <summary>
    ''' Rebuilt on every call, with one entry per pressure type. Force is zero when |Press| is at
    ''' most 0.001, which includes the 0.001 floor that Pressure returns for zero area or pressure.
    ''' MomentArm runs from the element centre to the origin.
    ''' </summary>
    Public Function WindVectors(ByVal PressType As String) As ClsWind_Vector_Collection
        'This Routine is only to Label the Pressures on The Center of the Wind Element
        _WindVectors = New ClsWind_Vector_Collection
        For Each WindPressTyp As ClsWindPressType In WindPressTypes
            Dim Area As Double = WindArea(WindPressTyp.PressType)
            Dim Press As Double = Pressure(WindPressTyp.PressType)
            Dim WindVector As New ClsWind_Vector With {
                .AreaType = If(NumSides = 3, "Triangle", "Trapezoid"),
                .Area = Area,
                .Press = Press,
                .Desc = Description,
                .Wind_Direction = WindDirection,
                .PressType = WindPressTyp.PressType,
                .Force = If(Math.Abs(Press) > 0.001, Press * Area * PressureVector(WindPressTyp.PressType), New Vector3D(0, 0, 0)),
                .MomentArm = New Vector3D(PtCenter, Point3D.Origin)
            }
            _WindVectors.Add(WindVector)
        Next

        Return _WindVectors
    End Function
    ''' <summary>
    ''' The label plane passes through the centre and is spanned by VectorX and VectorY, so label
    ''' text lies flat on the panel.
    ''' </summary>
    Public Function PlaneLabel() As Plane
        Return New Plane(PtCenter(), PtCenter() + VectorX, PtCenter() + VectorY)
    End Function
    ''' <summary>
    ''' Cached like the other labels; the point sits 0.01 off the surface along VectorNeg, and the
    ''' shown pressure is 0 unless both pressure and wind area are nonzero.
    ''' </summary>
    Public Function PressureLabel(ByVal PressType As String) As ClsLabel_Press
        If _PressureLabel Is Nothing Then
            _PressureLabel = New ClsLabel_Press
            With _PressureLabel
                .Plane = PlaneLabel()
                .Pt = PtCenter() + 0.01 * VectorNeg()
                If Panel.MWFRSComponent.In({"Overhang Bottom", "Soffit"}) Then 'Move the label outward away from the Nodes on the OH 
                    .Pt += VectorX() * 12
                End If
                If HorPress Then 'Move the Label out away from the Bearing Wall if doing a Horizontal Press
                    .Pt += -3 * Vector3D.AxisY
                End If
                .Press = If(Pressure(PressType).IsNotZero AndAlso WindArea(PressType).IsNotZero, Pressure(PressType), 0)
                ' Tall, narrow quadrilaterals turn the label 90 degrees; height 12 and width 4
                ' satisfy both 12 ≥ 8 and 4 < 5.
                .Rotate = If(Height() >= 2 * BaseWidth And BaseWidth() < 5, 90, 0)
                .RotateVector = VectorPos()
            End With
        End If
        Return _PressureLabel
    End Function
    ''' <summary>
    ''' Only level-topped windward walls get an elevation label: a 5-unit leader from the
    ''' upper-right corner along VectorX, showing the upper-left Z. When the result is Nothing the
    ''' cache stays empty, so the next call tries again.
    ''' </summary>
    Public Function ElevationLabel(Optional ElevationLabels As ClsLabel_Elev_Collection = Nothing) As ClsLabel_Elev
        If _ElevationLabel Is Nothing Then
            _ElevationLabel = New ClsLabel_Elev
            If IsNotArched() Then
                With _ElevationLabel
                    .PtStart = PtUprRight
                    .PtEnd = .PtStart + VectorX() * 5
                    .Elev = PtUprLeft.Z
                    .Plane = PlaneLabel()
                    If ASCE.Building.CurrentRoofType.RoofTypeName = "Domed" Then
                        ' On domed roofs the label is kept only for the panel whose upper-left
                        ' corner lies on the positive X axis, with Y within 0.0001 of zero.
                        If Not (PtUprLeft.X > 0) OrElse Not PtUprLeft.Y.IsZero(0.0001) Then _ElevationLabel = Nothing
                    End If
                End With
            Else
                _ElevationLabel = Nothing
            End If
            If ElevationLabels IsNot Nothing AndAlso _ElevationLabel IsNot Nothing Then ElevationLabels.Add(_ElevationLabel)
        End If
        Return _ElevationLabel
    End Function

    ''' <summary>
    ''' Only roof elements get a dimension label along the right edge; the dimension value is left
    ''' at 0.
    ''' </summary>
    Public Function DimensionLabel(Optional DimensionLabels As ClsLabel_Dim_Collection = Nothing) As ClsLabel_Dim
        If _DimensionLabel Is Nothing Then
            _DimensionLabel = New ClsLabel_Dim
            If IsRoof() Then
                ' The offset from the edge midpoint is 5 for roofs and 2 × 2 = 4 for overhangs.
                Dim Offset As Double = If(IsOverhang(), 2, 5)
                If IsOverhang() Then Offset *= 2
                With _DimensionLabel
                    .PtStart = PtLwrRight
                    .PtEnd = If(NumSides = 4, PtUprRight, PtUpr)
                    .PtLabel = (.PtStart + .PtEnd) / 2 + VectorX() * Offset
                    .DimVal = 0
                    .Plane = PlaneLabel.Clone
                    ' Rotating a copy of the label plane a quarter turn about VectorNeg aligns the
                    ' text with the right edge without changing PlaneLabel's result.
                    .Plane.Rotate(-Math.PI / 2, VectorNeg())
                End With
            Else
                _DimensionLabel = Nothing
            End If
            If DimensionLabels IsNot Nothing AndAlso _DimensionLabel IsNot Nothing Then DimensionLabels.Add(_DimensionLabel)
        End If
        Return _DimensionLabel
    End Function
    ''' <summary>
    ''' Draws one arrow per joint load on a layer named after the description and pressure. Tip size
    ''' grows with |Press|: at scale 0.25 and 20 psf, rtip = 0.25 × 0.5 × 6 = 0.75 and the total
    ''' length is 0.75 + 0.1875 = 0.9375.
    ''' </summary>
    Public Sub PressureVectorEntities(Eyeshot3d As UCEyeshot3D, PressType As String)
        Dim DesignVP As Workspace = Eyeshot3d.VPDesign
        For Each JointLoad As ClsJoint_Load In JointLoads(PressType)
            Dim PressureLayerName As String = Me.PressureLayerName(JointLoad.PressDesc, PressType)
            If Not DesignVP.Layers.Contains(PressureLayerName) Then
                Dim i = DesignVP.Layers.Count
                ' New layers take their colour from the palette entry for the current layer count,
                ' capped at entry 60.
                If i > 60 Then i = 60
                DesignVP.Layers.Add(PressureLayerName, ZalsaDex.Eyeshot3D.MWFRSLayerColors($"Layer{i}").ToDrawingColor)
            End If
            Dim LabelScale As Double = If(Eyeshot3d?.ArrowSize, 0.25)
            Dim rbody As Double = LabelScale * 0.125
            Dim rtip As Double = LabelScale * (Math.Abs(JointLoad.Press) / 40) * 6
            Dim rtail As Double = rbody * 2
            Dim ArrowHt As Double = 3 * rtail
            Dim length As Double = rtip + ArrowHt
            Dim Pt1 As Point3D = NodePts(Nothing)(JointLoad.Jt)
            Dim Vect As Vector3D = If(JointLoad.Press > 0, JointLoad.VectorPos, JointLoad.VectorNeg)
            ' Positive pressure starts the arrow one length back along VectorNeg and points along
            ' VectorPos, so it ends at the node; negative pressure starts at the node and points
            ' along VectorNeg.
            Dim Pt2 As Point3D = If(JointLoad.Press > 0, Pt1 + JointLoad.VectorNeg * length, Pt1)
            If LabelScale > 0 AndAlso JointLoad.ActualLoad.IsNotZero AndAlso JointLoad.Press.IsNotZero Then
                DesignVP.Entities.Add(Mesh.CreateArrow(Pt2, Vect, rbody, rtip, rtail, ArrowHt, 16, CType(5, Mesh.natureType), CType(2, Mesh.edgeStyleType)), PressureLayerName)
            End If
        Next

    End Sub
    ''' <summary>
    ''' The parameter shadows the Description property; the pressure is formatted as text by the
    ''' units helper, so elements with the same description and pressure share a layer.
    ''' </summary>
    Public Function PressureLayerName(Description As String, PressType As String) As String
        Return Description & " " & PublicUnits.Unit.WindPress.Psf_KPa.SendStrToForm(Pressure(PressType), True, False)
    End Function

    ''' <summary>
    ''' Invalid geometry exits before any cache is cleared or anything is drawn. Any exception
    ''' raised while drawing stops the setup and does not reach the caller.
    ''' </summary>
    Public Sub SetupElement(ShowGraphics1 As Boolean, ShowVectors As Boolean, _PressType As String, _WindDirection As String, Optional _Eyeshot3D As UCEyeshot3D = Nothing)
        Try
            If Not IsValid() Then Exit Sub
            ' Clearing the caches before drawing makes node points, joint loads and labels reflect
            ' the requested pressure type and wind direction instead of an earlier call's.
            Initialize()
            WindDirection = _WindDirection
            With _Eyeshot3D
                If ShowGraphics1 Then
                    If ShowVectors Then PressureVectorEntities(_Eyeshot3D, _PressType)
                    If PanelSolid() IsNot Nothing Then .VPDesign.Entities.Add(PanelSolid(), PressureLayerName(Description, _PressType))
                End If
            End With
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
            End If
        End Try
    End Sub
#End Region

End Class
