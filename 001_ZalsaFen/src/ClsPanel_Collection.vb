' Holds a list of flat building panels, each a four-corner Trapezoid or three-corner Triangle with
' a location string such as "Wall_-X", "Roof_+Y" or "OH_-X-Y", and builds them from dimensions.
' Most builders work in plan around the origin, where ±X and ±Y name the building sides. They
' compute corner coordinates and pass them through Add, AddTrap or AddTri, which wrap the corners
' in a new ClsPanel appended at the end. The other members then filter panels by location, shape
' or component, split or merge them, and turn them into wind elements, coefficient sets and
' display entities. Point3DArray is shared state that the integer-index AddTrap and AddTri
' overloads read, so it must be set before they are called.
Imports System.Collections.ObjectModel
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex

''' <summary>
''' Marked Serializable so the panel list can be persisted; the list itself, with Add, AddRange,
''' Clear, Count and indexing, comes from ParentCollection(Of ClsPanel).
''' </summary>
<Serializable()> Public Class ClsPanel_Collection : Inherits ParentCollection(Of ClsPanel)
    ''' <summary>
    ''' Vertex table read only by the integer-index AddTrap and AddTri overloads. While it is
    ''' Nothing those overloads add nothing, and an index outside its bounds raises an error.
    ''' </summary>
    Public Property Point3DArray As Point3D()



#Region "Into Class"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Appends the items of _List in their order. A Nothing _List raises an error as soon as the
    ''' For Each starts.
    ''' </summary>
    Public Sub New(_List As IEnumerable(Of ClsPanel))
        MyBase.New()
        MyBase.Clear()
        For Each item As ClsPanel In _List
            MyBase.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Builds the six faces of an axis-aligned box whose base corner is StartPt. Pt1 to Pt4 form
    ''' the bottom and Pt5 to Pt8 the top. X and Y are shortened by 0.001 and Z keeps the full Dz.
    ''' Example: StartPt (0,0,0), Dx 10, Dy 4, Dz 3 gives Pt3 (9.999, 3.999, 0) and Pt7 (9.999,
    ''' 3.999, 3). Every face gets the same WallOrRoof location, the Trapezoid shape and Description
    ''' as Desc.
    ''' </summary>
    Public Sub New(Description As String, WallOrRoof As String, StartPt As Point3D, Dx As Double, Dy As Double, Dz As Double)
        MyBase.Clear()

        Dim Pt1 As Point3D = StartPt
        Dim Pt2 As Point3D = StartPt + New Point3D((Dx - 0.001), 0, 0)
        Dim Pt3 As Point3D = StartPt + New Point3D((Dx - 0.001), (Dy - 0.001), 0)
        Dim Pt4 As Point3D = StartPt + New Point3D(0, (Dy - 0.001), 0)
        Dim Pt5 As Point3D = StartPt + New Point3D(0, 0, Dz)
        Dim Pt6 As Point3D = StartPt + New Point3D((Dx - 0.001), 0, Dz)
        Dim Pt7 As Point3D = StartPt + New Point3D((Dx - 0.001), (Dy - 0.001), Dz)
        Dim Pt8 As Point3D = StartPt + New Point3D(0, (Dy - 0.001), Dz)

        ' Faces are added as bottom, top, the side at StartPt.Y, the side at Y + Dy, the side at
        ' StartPt.X and the side at X + Dx. Each gets lower-left, lower-right, upper-left and
        ' upper-right in that positional order.
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt1, Pt4, Pt2, Pt3, "", "") With {.Desc = Description})
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt8, Pt5, Pt7, Pt6, "", "") With {.Desc = Description})
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt1, Pt2, Pt5, Pt6, "", "") With {.Desc = Description})
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt4, Pt3, Pt8, Pt7, "", "") With {.Desc = Description})
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt4, Pt1, Pt8, Pt5, "", "") With {.Desc = Description})
        Me.Add(New ClsPanel(WallOrRoof, "Trapezoid", Pt3, Pt2, Pt7, Pt6, "", "") With {.Desc = Description})
    End Sub
#End Region

#Region "Add"

    ''' <summary>
    ''' Appends every non-Nothing panel of Panels and keeps their order. A Nothing argument is
    ''' ignored. The dome, cone and gabled-wall builders stage their panels in a separate collection
    ''' and merge them through this overload.
    ''' </summary>
    Public Overloads Sub Add(Panels As ClsPanel_Collection)
        If Panels IsNot Nothing Then
            MyBase.AddRange(From x In Panels Where x IsNot Nothing)
        End If
    End Sub

    ''' <summary>
    ''' General wrapper for any shape string. The corner order (lower-left, lower-right, upper-left,
    ''' upper-right) is the positional convention every builder in this class follows.
    ''' </summary>
    Public Overloads Sub Add(_Location As String, _Shape As String, ByVal _PtLwrLeft As Point3D, _PtLwrRight As Point3D, _PtUprLeft As Point3D, _PtUprRight As Point3D, Optional _Desc As String = "", Optional _ReferenceID As String = "")
        MyBase.Add(New ClsPanel(_Location, _Shape, _PtLwrLeft, _PtLwrRight, _PtUprLeft, _PtUprRight, _Desc, _ReferenceID))
    End Sub

    ''' <summary>
    ''' Trapezoid with an empty reference ID. Most roof, wall and overhang builders below end by
    ''' calling this with the corners they computed.
    ''' </summary>
    Public Sub AddTrap(WallOrRoof As String, PtLwrLeft As Point3D, PtLwrRight As Point3D, PtUprLeft As Point3D, PtUprRight As Point3D, Optional Desc As String = "")
        MyBase.Add(New ClsPanel(WallOrRoof, "Trapezoid", PtLwrLeft, PtLwrRight, PtUprLeft, PtUprRight, Desc, ""))
    End Sub

    ''' <summary>
    ''' Copies the four corner properties of a wind element. Add_Overhang_Hipped refills one element
    ''' between calls. It assigns new Point3D objects each time, so panels already added keep their
    ''' own corners.
    ''' </summary>
    Public Sub AddTrap(WallOrRoof As String, ByVal Trap As ClsWindElement, Optional Desc As String = "")
        MyBase.Add(New ClsPanel(WallOrRoof, "Trapezoid", Trap.PtLwrLeft, Trap.PtLwrRight, Trap.PtUprLeft, Trap.PtUprRight, Desc, ""))
    End Sub

    ''' <summary>
    ''' Looks up corners by index in Point3DArray, so many faces can share one vertex table.
    ''' Example: AddTrap("Wall_-X", 0, 1, 4, 5) uses table entries 0, 1, 4 and 5 as lower-left,
    ''' lower-right, upper-left and upper-right.
    ''' </summary>
    Public Sub AddTrap(WallOrRoof As String, PtLwrLeft As Integer, PtLwrRight As Integer, PtUprLeft As Integer, PtUprRight As Integer)
        If Point3DArray IsNot Nothing Then
            MyBase.Add(New ClsPanel(WallOrRoof, "Trapezoid", Point3DArray(PtLwrLeft), Point3DArray(PtLwrRight), Point3DArray(PtUprLeft), Point3DArray(PtUprRight), "", ""))
        End If
    End Sub

    ''' <summary>
    ''' Same lookup, but only the two upper corners are offset by ShiftPoint. With ShiftPoint
    ''' (0,0,2) the top edge sits 2 above the table points while the bottom edge stays where the
    ''' table puts it.
    ''' </summary>
    Public Sub AddTrap(WallOrRoof As String, PtLwrLeft As Integer, PtLwrRight As Integer, PtUprLeft As Integer, PtUprRight As Integer, ShiftPoint As Point3D)
        If Point3DArray IsNot Nothing Then
            MyBase.Add(New ClsPanel(WallOrRoof, "Trapezoid", Point3DArray(PtLwrLeft), Point3DArray(PtLwrRight), Point3DArray(PtUprLeft) + ShiftPoint, Point3DArray(PtUprRight) + ShiftPoint, "", ""))
        End If
    End Sub

    ''' <summary>
    ''' Wraps three corners as a Triangle, the third being the apex (PtUpr).
    ''' </summary>
    Public Sub AddTri(WallOrRoof As String, PtLwrLeft As Point3D, PtLwrRight As Point3D, PtUpr As Point3D, Optional Desc As String = "")
        ' Any exception while building or adding the triangle is caught and dropped. A failing
        ' call therefore adds nothing and the caller gets no signal. Builders such as
        ' Add_Wall_MonoEnd and Add_Roof_Tri route through this overload.
        Try
            MyBase.Add(New ClsPanel(WallOrRoof, "Triangle", PtLwrLeft, PtLwrRight, PtUpr, Desc, ""))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Takes lower-left, lower-right and apex from the wind element. Unlike the point overload,
    ''' this one has no Try block, so errors reach the caller.
    ''' </summary>
    Public Sub AddTri(WallOrRoof As String, ByVal Tri As ClsWindElement, Optional Desc As String = "")
        MyBase.Add(New ClsPanel(WallOrRoof, "Triangle", Tri.PtLwrLeft, Tri.PtLwrRight, Tri.PtUpr, Desc, ""))
    End Sub

    ''' <summary>
    ''' Index-based triangle from Point3DArray; adds nothing when the table is Nothing.
    ''' </summary>
    Public Sub AddTri(WallOrRoof As String, PtLwrLeft As Integer, PtLwrRight As Integer, PtUpr As Integer)
        If Point3DArray IsNot Nothing Then MyBase.Add(New ClsPanel(WallOrRoof, "Triangle", Point3DArray(PtLwrLeft), Point3DArray(PtLwrRight), Point3DArray(PtUpr), "", ""))
    End Sub

    Public Sub AddTri(WallOrRoof As String, PtLwrLeft As Integer, PtLwrRight As Integer, PtUpr As Integer, ShiftPoint As Point3D)
        ' Here only the lower-left corner is offset by ShiftPoint; the lower-right and apex come
        ' from the table unchanged.
        If Point3DArray IsNot Nothing Then MyBase.Add(New ClsPanel(WallOrRoof, "Triangle", Point3DArray(PtLwrLeft) + ShiftPoint, Point3DArray(PtLwrRight), Point3DArray(PtUpr), "", ""))
    End Sub

    '-------------------
    ' ROOF

    Public Sub Add_Roof_Trap(RoofType As String, RHt As Double, EHt_Adj As Double, DistToStart As Double, DistToEnd As Double, Width_Start_Neg As Double, Width_Start_Pos As Double, Width_End_Neg As Double, Width_End_Pos As Double)
        ' Builds one sloped roof plane with a start edge at height RHt and an end edge at EHt_Adj.
        ' For the X types both edges run along Y at x = DistToStart and x = DistToEnd. For the Y
        ' types they run along X. Widths on each side of the centreline are used as absolute
        ' values. Example: Roof_-Y, DistToStart 10, DistToEnd 5, widths 6 puts the start edge at y
        ' = -10 and the end edge at y = 15, because that case adds the two distances. An unmatched
        ' type leaves every coordinate at 0.
        Dim x1, y1, h1, x2, y2, h2, x3, y3, h3, x4, y4, h4 As Double 'Changed so start and end are in plan view dimensions.  0, W and D correspond to eaves.  Ridge is EHt+0.5*RSlope*0.5*W
        Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
        ' Matching ignores case because both the argument and each label are lowered.
        ' RoofLocations.Flat is placed like Roof_-Y.
        Select Case RoofType.ToLower
            Case "Roof_-X".ToLower
                x1 = DistToStart : x2 = x1 : x3 = DistToEnd : x4 = x3
                y1 = -Abs(Width_Start_Neg) : y2 = Abs(Width_Start_Pos) : y3 = -Abs(Width_End_Neg) : y4 = Abs(Width_End_Pos)
                h1 = RHt : h2 = h1 : h3 = EHt_Adj : h4 = h3
            Case "Roof_+X".ToLower
                x1 = DistToStart : x2 = x1 : x3 = DistToEnd : x4 = x3
                y1 = -Abs(Width_Start_Neg) : y2 = Abs(Width_Start_Pos) : y3 = -Abs(Width_End_Neg) : y4 = Abs(Width_End_Pos)
                h1 = RHt : h2 = RHt : h3 = EHt_Adj : h4 = EHt_Adj
            Case "Roof_-Y".ToLower, "RoofLocations.Flat".ToLower
                x1 = -Abs(Width_Start_Neg) : x2 = Abs(Width_Start_Pos) : x3 = -Abs(Width_End_Neg) : x4 = Abs(Width_End_Pos)
                y1 = -Abs(DistToStart) : y2 = y1 : y3 = DistToStart + DistToEnd : y4 = y3
                h1 = RHt : h2 = h1 : h3 = EHt_Adj : h4 = h3
            Case "Roof_+Y".ToLower
                x1 = -Abs(Width_Start_Neg) : x2 = Abs(Width_Start_Pos) : x3 = -Abs(Width_End_Neg) : x4 = Abs(Width_End_Pos)
                y1 = Abs(DistToStart) : y2 = y1 : y3 = Abs(DistToEnd) : y4 = y3
                h1 = RHt : h2 = h1 : h3 = EHt_Adj : h4 = h3
        End Select
        ' The start edge becomes the lower pair and the end edge the upper pair, so the panel's
        ' lower side is the RHt edge. The location stored is RoofType as passed in, not its
        ' lowered form.
        StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
        AddTrap(RoofType, StartPt, StartPt2, EndPt, EndPt2, "Main Roof")
    End Sub

    ''' <summary>
    ''' Single plane over an L by W footprint centred on the origin, always tagged Roof_+Y. It sits
    ''' at RHt along y = -W/2 and at EHt_Adj along y = +W/2. Example: L 20, W 10 gives corners
    ''' (-10,-5,RHt), (10,-5,RHt), (-10,5,EHt_Adj) and (10,5,EHt_Adj).
    ''' </summary>
    Public Sub Add_Roof_Monoslope(RHt As Double, EHt_Adj As Double, W As Double, L As Double)
        Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
        Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
        x1 = -L / 2 : x2 = L / 2 : x3 = -L / 2 : x4 = L / 2
        y1 = -W / 2 : y2 = y1 : y3 = W / 2 : y4 = y3
        h1 = RHt : h2 = h1 : h3 = EHt_Adj : h4 = h3
        StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
        AddTrap("Roof_+Y", StartPt, StartPt2, EndPt, EndPt2, "Main Roof")
    End Sub

    ''' <summary>
    ''' Builds a triangular roof facet with its base at DistToEnd and height EHt_Adj, and its apex
    ''' on the centreline at DistToStart and height RHt. The X types, including the corner variants
    ''' with a -Y or +Y suffix, put the base parallel to Y. The Y types put it parallel to X.
    ''' Example: Roof_+X, DistToEnd 10, DistToStart 4, widths 5 and 5 gives a base from (10,-5) to
    ''' (10,5) and an apex at (4,0).
    ''' </summary>
    Public Sub Add_Roof_Tri(RoofType As String, RHt As Double, EHt_Adj As Double, DistToStart As Double, DistToEnd As Double, Width_End_Neg As Double, Width_End_Pos As Double)
        Dim x1, y1, h1, x2, y2, h2, x3, y3, h3, SB As Double
        Dim StartPt, StartPt2, EndPt As Point3D
        SB = EHt_Adj
        ' Case-insensitive like Add_Roof_Trap. The -X and -Y cases negate DistToEnd and
        ' DistToStart themselves, so callers pass these distances as positive.
        Select Case RoofType.ToLower
            Case "Roof_-X".ToLower, "Roof_-X-Y".ToLower, "Roof_-X+Y".ToLower
                x1 = -DistToEnd : x2 = -DistToEnd : x3 = -DistToStart
                y1 = -Abs(Width_End_Neg) : y2 = Abs(Width_End_Pos) : y3 = 0
                h1 = SB : h2 = SB : h3 = RHt
            Case "Roof_+X".ToLower, "Roof_+X-Y".ToLower, "Roof_+X+Y".ToLower
                x1 = DistToEnd : x2 = DistToEnd : x3 = DistToStart
                y1 = -Abs(Width_End_Neg) : y2 = Abs(Width_End_Pos) : y3 = 0
                h1 = SB : h2 = SB : h3 = RHt
            Case "Roof_-Y".ToLower
                x1 = -Abs(Width_End_Neg) : x2 = Abs(Width_End_Pos) : x3 = 0
                y1 = -DistToEnd : y2 = -DistToEnd : y3 = -DistToStart
                h1 = SB : h2 = SB : h3 = RHt
            Case "Roof_+Y".ToLower
                x1 = -Abs(Width_End_Neg) : x2 = Abs(Width_End_Pos) : x3 = 0
                y1 = DistToEnd : y2 = DistToEnd : y3 = DistToStart
                h1 = SB : h2 = SB : h3 = RHt
        End Select
        StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x2, y2, h2) : StartPt2 = New Point3D(x3, y3, h3)
        ' The triangle goes through the Try-wrapped AddTri, so a failure here adds nothing without
        ' an error.
        AddTri(RoofType, StartPt.Clone, EndPt.Clone, StartPt2.Clone, "Main Roof")
    End Sub

    ''' <summary>
    ''' Adds up to four overhang planes, one at each corner of a gabled roof. Each runs from the
    ''' wall at ±L/2 outward by the overhang width. In y it runs from past the eave, at the eave
    ''' height less the drop z, up to the ridge line y = 0 at RHt. Each block runs only when its
    ''' overhang has a positive width and a type other than None.
    ''' </summary>
    Public Sub Add_Overhang_GabledEnds(Overhangs As ClsOverhang_Collection, RHt As Double, EHt As Double, Bldg_Length As Double, Bldg_Width As Double, Slope_Deg As Double)
        Dim L As Double = Bldg_Length
        Dim W As Double = Bldg_Width
        ' Eave height at the wall line comes from the Y overhang's HtAtWall with the roof slope.
        ' All four blocks start their outer edge from this value.
        Dim EHt_at_Wall As Double = Overhangs.Y.HtAtWall(EHt, Slope_Deg)

        Dim OH As ClsOverhang
        OH = Overhangs.NegX
        ' And evaluates both tests; the block runs only when both hold.
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim m = DegToRad(Slope_Deg)
            ' z is the vertical drop across the -Y overhang, width × tan(slope). Example: width 2
            ' at 30° gives z ≈ 1.155, so the outer eave edge sits 1.155 below EHt_at_Wall.
            Dim z As Double = Overhangs.NegY.Width * Tan(DegToRad(Slope_Deg))  'Change in EHt due to OH
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            ' Outer edge at x = -L/2 - width and wall edge at x = -L/2. The lower pair lies at the
            ' outer eave y, the upper pair on the ridge at y = 0.
            x1 = -L / 2 - OH.Width : x2 = -L / 2 : x3 = x1 : x4 = x2
            y1 = -W / 2 - Overhangs.NegY.Width : y2 = y1 : y3 = 0 : y4 = 0
            h1 = EHt_at_Wall - z : h2 = h1 : h3 = RHt : h4 = h3

            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_-X-Y", StartPt, StartPt2, EndPt, EndPt2, "Roof Top Overhang")
        End If
        ' OH is cleared between blocks; each block reassigns it before reading it.
        OH = Nothing


        ' The -X/+Y corner: the first block mirrored to positive y, with width and drop taken from
        ' Overhangs.X and Overhangs.Y.
        OH = Overhangs.X
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim m = DegToRad(Slope_Deg)
            Dim z As Double = Overhangs.Y.Width * Tan(m)
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            x1 = -L / 2 - OH.Width : x2 = -L / 2 : x3 = x1 : x4 = x2
            y1 = W / 2 + Overhangs.Y.Width : y2 = y1 : y3 = 0 : y4 = 0
            h1 = EHt_at_Wall - z : h2 = h1 : h3 = RHt : h4 = h3
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_-X+Y", StartPt, StartPt2, EndPt, EndPt2, "Roof Top Overhang")
        End If
        OH = Nothing

        ' The +X/-Y corner, with the outer edge at x = L/2 + width.
        OH = Overhangs.X
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim m = DegToRad(Slope_Deg)
            Dim z As Double = Overhangs.Y.Width * Tan(m)
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            x1 = L / 2 + OH.Width : x2 = L / 2 : x3 = x1 : x4 = x2
            y1 = -W / 2 - Overhangs.Y.Width : y2 = y1 : y3 = 0 : y4 = 0  '20160928
            h1 = EHt_at_Wall - z : h2 = h1 : h3 = RHt : h4 = h3

            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_+X-Y", StartPt, StartPt2, EndPt, EndPt2, "Roof Top Overhang")
        End If
        OH = Nothing

        ' The +X/+Y corner, mirroring the previous block to positive y.
        OH = Overhangs.X
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim m = DegToRad(Slope_Deg)
            Dim z As Double = Overhangs.Y.Width * Tan(m)
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            x1 = L / 2 + OH.Width : x2 = L / 2 : x3 = x1 : x4 = x2
            y1 = W / 2 + Overhangs.Y.Width : y2 = y1 : y3 = 0 : y4 = 0
            h1 = EHt_at_Wall - z : h2 = h1 : h3 = RHt : h4 = h3

            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_+X+Y", StartPt, StartPt2, EndPt, EndPt2, "")
        End If
        OH = Nothing

    End Sub

    ''' <summary>
    ''' Adds end overhangs beyond the -X and +X walls of a single-slope roof. Each spans the
    ''' building width plus both Y overhangs. Heights extend the roof line outward: the -Y edge is
    ''' RHt raised by NegY width × tan(slope), and the +Y edge is EHt lowered by PosY width ×
    ''' tan(slope). Example: RHt 12, EHt 10, slope 10°, both Y overhangs 1 gives edges at about
    ''' 12.176 and 9.824.
    ''' </summary>
    Public Sub Add_Overhang_MonoEnds(Overhangs As ClsOverhang_Collection, RHt As Double, EHt As Double, Bldg_Length As Double, Bldg_Width As Double, Slope_Deg As Double)
        Dim L As Double = Bldg_Length
        Dim W As Double = Bldg_Width

        Dim EHt_at_End As Double = EHt
        ' Ctr_H holds the slope converted to radians; only its tangent is used below.
        Dim Ctr_H As Double = DegToRad(Slope_Deg)

        Dim OH As ClsOverhang
        OH = Overhangs.NegX
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            x1 = -L / 2 - OH.Width : x2 = -L / 2 : x3 = x1 : x4 = x2
            y1 = -W / 2 - Overhangs.NegY.Width : y2 = y1
            y3 = W / 2 + Overhangs.PosY.Width : y4 = y3
            h1 = RHt + Overhangs.NegY.Width * Tan(Ctr_H) : h2 = h1
            h3 = EHt - Overhangs.PosY.Width * Tan(Ctr_H) : h4 = h3
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_-X", StartPt, StartPt2, EndPt, EndPt2, "Overhang Top")
            ' Changes the panel AddTrap has just appended (Me.Last). No other Add may run between
            ' that call and this line, or the wrong panel would have IncludeGCpi cleared.
            If Overhangs.NegX.GCPI Is Nothing = False Then Me.Last.IncludeGCpi = False 'Only exclude GCpi on lower part of sloped roof with GCpi on one side
        End If
        OH = Nothing

        OH = Overhangs.PosX
        If OH.Width > 0 And OH.OverhangType <> "None" Then
            Dim x1, x2, y1, y2, x3, x4, y3, y4, h1, h2, h3, h4 As Double 'h1 h2 depend on position along Y axis
            Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
            ' Here the wall line is the first pair and the outer edge (x = L/2 + width) the
            ' second. Along x this is the reverse of the -X block.
            x1 = L / 2 : x2 = L / 2 + OH.Width : x3 = x1 : x4 = x2
            y1 = -W / 2 - Overhangs.NegY.Width : y2 = y1  'Caution!  NegY
            y3 = W / 2 + Overhangs.PosY.Width : y4 = y3   'Caution!  posY
            h1 = RHt + Overhangs.NegY.Width * Tan(Ctr_H) : h2 = h1
            h3 = EHt_at_End - Overhangs.PosY.Width * Tan(Ctr_H) : h4 = h3
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap("OH_+X", StartPt, StartPt2, EndPt, EndPt2, "Overhang Top")
            If Overhangs.PosX.GCPI Is Nothing = False Then Me.Last.IncludeGCpi = False 'Only exclude GCpi on lower part of sloped roof with GCpi on one side
        End If
        OH = Nothing


    End Sub

    ''' <summary>
    ''' Builds a shallow dome of height Ht_Dome on a circle of diameter Dia, raised by Ht_Cyl, with
    ''' an optional vertical cylinder under it. The dome is swept in two passes, y ≤ 0 and then y ≥
    ''' 0, each of six rings. Each 10° sector built on the x ≥ 0 side is mirrored to x ≤ 0.
    ''' Everything is staged in TempColl and appended at the end. The method returns without adding
    ''' anything when Ht_Dome exceeds the radius.
    ''' </summary>
    Public Sub Add_Domed(Dia As Double, Ht_Dome As Double, Ht_Cyl As Double, Optional Show_Cyl As Boolean = True, Optional Roof_Desc As String = "Roof")
        Dim x1, x2, x3, x4, y1, y2, y3, y4, h1, h2, h3, h4 As Double
        Dim i As Integer
        Dim TempPanel As New ClsPanel
        Dim TempColl As New ClsPanel_Collection
        ' Sector angle in degrees. 90/10 gives nine sectors per quarter, and mirroring makes
        ' eighteen per pass.
        Dim dz As Double = 10 'delta degree step c to c
        Dim Psi_Deg As Double 'Angle from center line to roof radius
        Dim Ht_at_Phi As Double
        Dim Ht_at_Theta As Double
        Dim R As Double = Dia / 2

        If Ht_Dome > R Then Exit Sub  'Panels can't have a negative angle
        ' RtPhi is the sphere's horizontal half-width at the dome's height, and cos_Phi scales the
        ' sphere into the dome. Example: R 10, Ht_Dome 6 gives RtPhi 8 and cos_Phi 0.8, so 1 -
        ' cos² = 0.36. Each height below is then 0.6 × √(R² - r²), which is 6 at the centre and 0
        ' at the rim.
        Dim RtPhi = Pow((R ^ 2 - Ht_Dome ^ 2), 0.5)  'Horizontal width at Phi, the top of the overall dome
        Dim cos_Phi = RtPhi / R
        Dim RtTheta, HtTheta, Hstep As Double

        ' Starts at the -Y rim. Hstep is 0 on entry so ring 1 begins exactly at -R, and each later
        ' ring begins where the previous one ended.
        RtTheta = -R
        Hstep = 0
        Dim Nstep As Integer = 6
        ' Rings 1 and 2 each cover 10% of R and rings 3 to 6 each 20%, totalling R. Example with R
        ' 10: ring edges fall at -10, -9, -8, -6, -4, -2 and 0.
        For i = 1 To Nstep
            RtTheta += Hstep
            If i <= 2 Then
                Hstep = R * 0.2 / 2 'Make the bottom two rows half the height of the rest of the rows.  The total height is 20%, so each bottom row is 20/4% of height
            Else
                Hstep = R * 0.8 / (Nstep - 2)
            End If
            ' Ht_at_Phi is the dome height at the ring's outer edge and Ht_at_Theta at its inner
            ' edge. With R 10 and cos_Phi 0.8, the edge at -8 gives 0.6 × √(100 - 64) = 3.6.
            Ht_at_Phi = ((R ^ 2 - RtTheta ^ 2) * (1 - cos_Phi ^ 2)) ^ 0.5
            HtTheta = RtTheta + Hstep
            Ht_at_Theta = ((R ^ 2 - HtTheta ^ 2) * (1 - cos_Phi ^ 2)) ^ 0.5

            ' Psi runs 0 to 80 in 10° steps. x uses |RtTheta| and sin ≥ 0, so it stays ≥ 0, while
            ' y = RtTheta·cos stays ≤ 0 because RtTheta is negative in this pass.
            For Psi_Deg = 0 To 90 - dz Step dz
                'Half Dome on one side of centerline
                x1 = Abs(RtTheta) * Sin(DegToRad(Psi_Deg + dz)) : y1 = RtTheta * Cos(DegToRad(Psi_Deg + dz)) : h1 = Ht_Cyl + Ht_at_Phi
                x2 = Abs(RtTheta) * Sin(DegToRad(Psi_Deg)) : y2 = RtTheta * Cos(DegToRad(Psi_Deg)) : h2 = Ht_Cyl + Ht_at_Phi
                x3 = Abs(HtTheta) * Sin(DegToRad(Psi_Deg + dz)) : y3 = HtTheta * Cos(DegToRad(Psi_Deg + dz)) : h3 = Ht_Cyl + Ht_at_Theta
                x4 = Abs(HtTheta) * Sin(DegToRad(Psi_Deg)) : y4 = HtTheta * Cos(DegToRad(Psi_Deg)) : h4 = Ht_Cyl + Ht_at_Theta

                ' A new panel for each sector. It is cloned into TempColl once per mirror half, so
                ' its corners can be overwritten between the two adds.
                TempPanel = New ClsPanel() With {.Location = Roof_Desc}
                With TempPanel
                    ' In ring 6 the inner edge is at radius 0, so points 3 and 4 coincide at the
                    ' apex and the sector is stored as a triangle.
                    If i = Nstep Then
                        .Shape = "Triangle"
                        'Half the panel starting at x1
                        .PtLwrLeft = New Point3D(x1, y1, h1) : .PtLwrRight = New Point3D(x3, y3, h3) : .PtUpr = New Point3D(x2, y2, h2)
                        TempColl.Add(TempPanel.Clone)
                        'Mirror other half starting at x2 and x4
                        .PtLwrLeft = New Point3D(-x2, y2, h2) : .PtLwrRight = New Point3D(-x4, y4, h4) : .PtUpr = New Point3D(-x1, y1, h1)
                        TempColl.Add(TempPanel.Clone)
                    Else
                        .Shape = "Trapezoid"
                        'Half the panel starting at x1 and x3
                        .PtLwrLeft = New Point3D(x1, y1, h1) : .PtUprLeft = New Point3D(x2, y2, h2) : .PtLwrRight = New Point3D(x3, y3, h3) : .PtUprRight = New Point3D(x4, y4, h4)
                        TempColl.Add(TempPanel.Clone)
                        'Mirror other half starting at x2 and x4
                        .PtLwrLeft = New Point3D(-x2, y2, h2) : .PtUprLeft = New Point3D(-x1, y1, h1) : .PtLwrRight = New Point3D(-x4, y4, h4) : .PtUprRight = New Point3D(-x3, y3, h3)
                        TempColl.Add(TempPanel.Clone)
                    End If
                End With
            Next
        Next

        ' Mirror pass starting at +R and moving inward. With Psi from 90 to 170, cos ≤ 0, so y =
        ' -RtTheta·cos is ≥ 0 and this pass fills the +Y half.
        RtTheta = R
        Hstep = 0
        For i = 1 To Nstep
            RtTheta -= Hstep
            If i <= 2 Then
                Hstep = R * 0.2 / 2 'Make the bottom two rows half the height of the rest of the rows.  The total height is 20%, so each bottom row is 20/4% of height
            Else
                Hstep = R * 0.8 / (Nstep - 2)
            End If
            Ht_at_Phi = ((R ^ 2 - RtTheta ^ 2) * (1 - cos_Phi ^ 2)) ^ 0.5
            HtTheta = RtTheta - Hstep
            Ht_at_Theta = ((R ^ 2 - HtTheta ^ 2) * (1 - cos_Phi ^ 2)) ^ 0.5

            For Psi_Deg = 90 To 180 - dz Step dz
                x1 = Abs(RtTheta) * Sin(DegToRad(Psi_Deg + dz)) : y1 = -RtTheta * Cos(DegToRad(Psi_Deg + dz)) : h1 = Ht_Cyl + Ht_at_Phi
                x2 = Abs(RtTheta) * Sin(DegToRad(Psi_Deg)) : y2 = -RtTheta * Cos(DegToRad(Psi_Deg)) : h2 = Ht_Cyl + Ht_at_Phi
                x3 = Abs(HtTheta) * Sin(DegToRad(Psi_Deg + dz)) : y3 = -HtTheta * Cos(DegToRad(Psi_Deg + dz)) : h3 = Ht_Cyl + Ht_at_Theta
                x4 = Abs(HtTheta) * Sin(DegToRad(Psi_Deg)) : y4 = -HtTheta * Cos(DegToRad(Psi_Deg)) : h4 = Ht_Cyl + Ht_at_Theta

                TempPanel = New ClsPanel() With {.Location = Roof_Desc}
                With TempPanel
                    If i = Nstep Then
                        .Shape = "Triangle"
                        'Half the panel starting at x1
                        .PtLwrLeft = New Point3D(x1, y1, h1) : .PtLwrRight = New Point3D(x3, y3, h3) : .PtUpr = New Point3D(x2, y2, h2)
                        TempColl.Add(TempPanel.Clone)
                        'Mirror other half starting at x2 and x4
                        .PtLwrLeft = New Point3D(-x2, y2, h2) : .PtLwrRight = New Point3D(-x4, y4, h4) : .PtUpr = New Point3D(-x1, y1, h1)
                        TempColl.Add(TempPanel.Clone)
                    Else
                        .Shape = "Trapezoid"
                        'Half the panel starting at x1 and x3
                        .PtLwrLeft = New Point3D(x1, y1, h1) : .PtUprLeft = New Point3D(x2, y2, h2) : .PtLwrRight = New Point3D(x3, y3, h3) : .PtUprRight = New Point3D(x4, y4, h4)
                        TempColl.Add(TempPanel.Clone)
                        'Mirror other half starting at x2 and x4
                        .PtLwrLeft = New Point3D(-x2, y2, h2) : .PtUprLeft = New Point3D(-x1, y1, h1) : .PtLwrRight = New Point3D(-x4, y4, h4) : .PtUprRight = New Point3D(-x3, y3, h3)
                        TempColl.Add(TempPanel.Clone)
                    End If
                End With
            Next
        Next

        ' Cylinder wall of radius R from z 0 to Ht_Cyl. Sectors 0° to 170° sweep y from +R to -R
        ' on the x ≥ 0 side and are mirrored to x ≤ 0. Coordinates are rounded with
        ' Round_Precision to 0.000001.
        If Show_Cyl Then
            RtTheta = R / 1

            For Psi_Deg = 0 To 180 - dz Step dz
                x1 = Round_Precision(Abs(RtTheta) * Sin(DegToRad(Psi_Deg)), 0.000001) : y1 = Round_Precision(RtTheta * Cos(DegToRad(Psi_Deg)), 0.000001) : h1 = 0
                x2 = Round_Precision(Abs(RtTheta) * Sin(DegToRad(Psi_Deg + dz)), 0.000001) : y2 = Round_Precision(RtTheta * Cos(DegToRad(Psi_Deg + dz)), 0.000001) : h2 = 0
                x3 = Round_Precision(Abs(RtTheta) * Sin(DegToRad(Psi_Deg)), 0.000001) : y3 = Round_Precision(RtTheta * Cos(DegToRad(Psi_Deg)), 0.000001) : h3 = Ht_Cyl
                x4 = Round_Precision(Abs(RtTheta) * Sin(DegToRad(Psi_Deg + dz)), 0.000001) : y4 = Round_Precision(RtTheta * Cos(DegToRad(Psi_Deg + dz)), 0.000001) : h4 = Ht_Cyl

                ' Both left corners are at z 0 and both right corners at Ht_Cyl. For these panels
                ' the lower and upper labels therefore run around the circle rather than up the
                ' wall.
                TempPanel.Desc = "Cylinder" : TempPanel.Shape = "Trapezoid" : TempPanel.PtLwrLeft = New Point3D(x1, y1, h1) : TempPanel.PtUprLeft = New Point3D(x2, y2, h2) : TempPanel.PtLwrRight = New Point3D(x3, y3, h3) : TempPanel.PtUprRight = New Point3D(x4, y4, h4)
                With TempPanel
                    ' A panel whose Y_max is at most 0.1 is tagged Wall_-Y and any other Wall_+Y.
                    ' Example with R 10: the 90° to 100° sector has y from 0 down to about -1.74,
                    ' so it is Wall_-Y, while the 80° to 90° sector reaches y ≈ 1.74 and becomes
                    ' Wall_+Y.
                    .Location = If(.Y_max <= 0.1, "Wall_-Y", "Wall_+Y")
                    TempColl.Add(TempPanel.Clone)
                    'Mirror start with x2 and x4
                    .PtLwrLeft = New Point3D(-x2, y2, h2) : .PtUprLeft = New Point3D(-x1, y1, h1) : .PtLwrRight = New Point3D(-x4, y4, h4) : .PtUprRight = New Point3D(-x3, y3, h3)
                    .Location = If(.Y_max <= 0.1, "Wall_-Y", "Wall_+Y")
                    TempColl.Add(TempPanel.Clone)
                End With
            Next
        End If

        ' A clone of the staging collection is merged through Add(ClsPanel_Collection), which
        ' skips Nothing entries.
        Add(TempColl.Clone)

    End Sub

    ''' <summary>
    ''' Builds a conical frustum, or a cylinder when both diameters match, from Z_Base to Z_Base +
    ''' Ht_Cone. It has 5 height bands of 24 trapezoids, 120 panels in all. Every panel takes Desc
    ''' as its Location and has no Desc of its own.
    ''' </summary>
    Public Sub Add_Cone(OD_Top As Double, OD_Bot As Double, Ht_Cone As Double, Z_Base As Double, Desc As String)
        Dim ConeColl As New ClsPanel_Collection

        Dim Nstep_Ht = 5
        Dim Nstep_Rad = 24
        Dim Radius_Bot = OD_Bot / 2
        Dim Radius_Top = OD_Top / 2
        ' Angular width of one panel, 2π/24 = 15°.
        Dim Theta_Star As Double = 2 * PI / Nstep_Rad
        Dim RadiusZList As New List(Of Double)
        Dim ZList As New List(Of Double)

        ' Fills six edge values per list, one for each i from 1 to Nstep_Ht + 1. Each comes from
        ' Interpolate_LinLin over the range 1 to 6 between the bottom and top values, and the five
        ' bands lie between neighbouring entries.
        For i = 1 To Nstep_Ht + 1
            RadiusZList.Add(Interpolate_LinLin(1, i, Nstep_Ht + 1, Radius_Bot, Radius_Top, True))
            ZList.Add(Interpolate_LinLin(1, i, Nstep_Ht + 1, Z_Base, Z_Base + Ht_Cone, True))
        Next

        For j = 0 To RadiusZList.Count - 2
            Dim TempRad As Double = RadiusZList(j)
            Dim TempRadNext As Double = RadiusZList(j + 1)
            Dim TempZ As Double = ZList(j)
            Dim TempZNext As Double = ZList(j + 1)
            For i = 1 To Nstep_Rad
                ' Theta starts at 0 on the +X axis and advances 15° per panel. Theta_1 is the next
                ' edge, so panel 24 ends at 360° and closes the ring.
                Dim Theta As Double = (i - 1) * 2 * PI / Nstep_Rad
                Dim Theta_1 As Double = Theta + Theta_Star

                ' The lower edge lies on band edge j and the upper edge on j + 1. Both left
                ' corners are at Theta and both right corners at Theta_1.
                Dim TrapElem As New ClsPanel With {.Location = Desc, .Shape = "Trapezoid",
                                                   .PtLwrLeft = New Point3D(TempRad * Cos(Theta), TempRad * Sin(Theta), TempZ),
                                                   .PtLwrRight = New Point3D(TempRad * Cos(Theta_1), TempRad * Sin(Theta_1), TempZ),
                                                   .PtUprLeft = New Point3D(TempRadNext * Cos(Theta), TempRadNext * Sin(Theta), TempZNext),
                                                   .PtUprRight = New Point3D(TempRadNext * Cos(Theta_1), TempRadNext * Sin(Theta_1), TempZNext)}

                ConeColl.Add(TrapElem)
            Next
        Next

        Add(ConeColl)
    End Sub

    ''' <summary>
    ''' Builds the vertical sides of a regular NumSides-sided prism centred on Pt_Ctr, from Pt_Ctr.Z
    ''' up by Ht, all tagged Chimney. Each side is first made facing +X at the apothem distance. It
    ''' is then rotated by Rotation_Rad plus (i - 1)·Theta about a vertical direction and moved by
    ''' Pt_Ctr's X and Y. Example: Dia 2, NumSides 4 gives Theta 90°, apothem 1·cos 45° ≈ 0.707 and
    ''' half-side ≈ 0.707.
    ''' </summary>
    Public Sub Add_Polygon_Zaxis(Dia As Double, Ht As Double, NumSides As Integer, Pt_Ctr As Point3D, Rotation_Rad As Double)
        ' With NumSides 0 the loop below does not run, so nothing is added.
        Dim Theta = 360 / NumSides
        Dim NSide_Flat_x As Double = Dia / 2 * Cos(DegToRad(Theta / 2)) 'Linear distance from center to flat side of polygon
        Dim NSide_Flat_y As Double = Dia / 2 * Sin(DegToRad(Theta / 2)) '1/2 width of one side
        Dim TempPanel As New ClsPanel
        For i = 1 To NumSides
            ' Corners are reset on every pass, so rotations do not accumulate on the reused
            ' TempPanel.
            TempPanel.PtLwrLeft = New Point3D(NSide_Flat_x, -NSide_Flat_y, Pt_Ctr.Z) : TempPanel.PtLwrRight = New Point3D(NSide_Flat_x, NSide_Flat_y, Pt_Ctr.Z) : TempPanel.PtUprLeft = New Point3D(NSide_Flat_x, -NSide_Flat_y, Pt_Ctr.Z + Ht) : TempPanel.PtUprRight = New Point3D(NSide_Flat_x, NSide_Flat_y, Pt_Ctr.Z + Ht)
            TempPanel.Shape = "Trapezoid" : TempPanel.Location = "Chimney" : TempPanel.Desc = "Chimney"
            TempPanel.Rotate(New Vector3D(Pt_Ctr, New Point3D(Pt_Ctr.X, Pt_Ctr.Y, Pt_Ctr.Z + 1)), Rotation_Rad + DegToRad(Theta * (i - 1)))
            TempPanel.Move(Pt_Ctr.X, Pt_Ctr.Y, 0)
            ' TempPanel is one object reused for every side, so a clone is stored. Adding
            ' TempPanel itself would leave every entry pointing at the same panel.
            MyBase.Add(TempPanel.Clone)
        Next
    End Sub

    'I-----------------
    'I WALLS
    Public Sub Add_Wall_Rect(WallType As String, DistToWall As Double, Width_Neg As Double, Width_Pos As Double, HtTop As Double, Optional HtBot As Double = 0)

        ' Builds one rectangular wall or parapet in the plane x = ±DistToWall or y = ±DistToWall,
        ' from HtBot to HtTop. Width_Neg and Width_Pos are taken as magnitudes on each side of the
        ' centreline. The sign pattern makes each bottom edge, seen from above, run
        ' counterclockwise around the origin. Example: widths 5 and 5 give Wall_-X from y = 5 to y
        ' = -5, Wall_+X from -5 to 5, Wall_-Y from x = -5 to 5 and Wall_+Y from 5 to -5.
        Dim x1, y1, h1, x2, y2, h2, x3, y3, h3, x4, y4, h4 As Double 'Changed so start and end are in plan view dimensions.  0, W and D correspond to eaves.  Ridge is EHt+0.5*RSlope*0.5*W

        ' Matching is exact and case-sensitive. An unknown WallType leaves every coordinate at 0,
        ' and the second Select then adds no panel.
        Select Case WallType
            Case "Wall_-X", "Parapet_-X"
                x1 = -Abs(DistToWall) : x2 = x1 : x3 = x1 : x4 = x2
                y1 = Abs(Width_Neg) : y2 = -Abs(Width_Pos) : y3 = Abs(Width_Neg) : y4 = -Abs(Width_Pos)
                h1 = HtBot : h2 = HtBot : h3 = HtTop : h4 = HtTop
            Case "Wall_+X", "Parapet_+X"
                x1 = Abs(DistToWall) : x2 = x1 : x3 = x1 : x4 = x2
                y1 = -Abs(Width_Neg) : y2 = Abs(Width_Pos) : y3 = -Abs(Width_Neg) : y4 = Abs(Width_Pos)
                h1 = HtBot : h2 = HtBot : h3 = HtTop : h4 = HtTop
            Case "Wall_-Y", "Parapet_-Y"
                x1 = -Abs(Width_Neg) : x2 = Abs(Width_Pos) : x3 = -Abs(Width_Neg) : x4 = Abs(Width_Pos)
                y1 = -Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = HtBot : h2 = HtBot : h3 = HtTop : h4 = HtTop
            Case "Wall_+Y", "Parapet_+Y"
                x1 = Abs(Width_Neg) : x2 = -Abs(Width_Pos) : x3 = Abs(Width_Neg) : x4 = -Abs(Width_Pos)
                y1 = Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = HtBot : h2 = HtBot : h3 = HtTop : h4 = HtTop
        End Select
        Dim StartPt As New Point3D(x1, y1, h1), EndPt As New Point3D(x3, y3, h3), StartPt2 As New Point3D(x2, y2, h2), StartPt2End As New Point3D(x4, y4, h4)
        ' Desc is set to Wall or Parapet according to the type's prefix.
        Select Case WallType
            Case "Wall_-X", "Wall_-Y", "Wall_+X", "Wall_+Y"
                AddTrap(WallType, StartPt, StartPt2, EndPt, StartPt2End, "Wall")
            Case "Parapet_-X", "Parapet_-Y", "Parapet_+X", "Parapet_+Y"
                AddTrap(WallType, StartPt, StartPt2, EndPt, StartPt2End, "Parapet")
        End Select
    End Sub


    ''' <summary>
    ''' Like Add_Wall_Rect, but Width_Neg and Width_Pos are signed coordinates rather than
    ''' magnitudes, the base is always at 0, and WallLocations.Interior is placed like Wall_-X.
    ''' Example: Wall_-Y with widths -3 and 7 spans x = -3 to 7. Wall_+X uses DistToWall as given,
    ''' while the other cases take its absolute value. The panel is added even when WallType matches
    ''' no case.
    ''' </summary>
    Public Sub Add_Wall_Rect_Act(WallType As String, DistToWall As Double, Width_Neg As Double, Width_Pos As Double, Ht As Double)
        Dim x1, y1, h1, x2, y2, h2, x3, y3, h3, x4, y4, h4 As Double 'Changed so start and end are in plan view dimensions.  0, W and D correspond to eaves.  Ridge is EHt+0.5*RSlope*0.5*W

        Select Case WallType
            Case "Wall_-X", "WallLocations.Interior"
                x1 = -Abs(DistToWall) : x2 = x1 : x3 = x1 : x4 = x2
                y1 = Width_Neg : y2 = Width_Pos : y3 = Width_Neg : y4 = Width_Pos
                h1 = 0 : h2 = 0 : h3 = Ht : h4 = Ht
            Case "Wall_+X"
                x1 = DistToWall : x2 = x1 : x3 = x1 : x4 = x2
                y1 = Width_Neg : y2 = Width_Pos : y3 = Width_Neg : y4 = Width_Pos
                h1 = 0 : h2 = 0 : h3 = Ht : h4 = Ht
            Case "Wall_-Y"
                x1 = Width_Neg : x2 = Width_Pos : x3 = Width_Neg : x4 = Width_Pos
                y1 = -Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = 0 : h2 = 0 : h3 = Ht : h4 = Ht
            Case "Wall_+Y"
                x1 = Width_Neg : x2 = Width_Pos : x3 = Width_Neg : x4 = Width_Pos
                y1 = Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = 0 : h2 = 0 : h3 = Ht : h4 = Ht
        End Select
        Dim StartPt As New Point3D(x1, y1, h1), EndPt As New Point3D(x3, y3, h3), StartPt2 As New Point3D(x2, y2, h2), StartPt2End As New Point3D(x4, y4, h4)
        AddTrap(WallType, StartPt, StartPt2, EndPt, StartPt2End, "Wall")

    End Sub

    ''' <summary>
    ''' Builds a wall with a bottom width Width_Bot at Elev_Bot and a top width Width_Top at
    ''' Elev_Top, both centred on the wall's centreline. Example: Wall_+Y, DistToWall 8, Width_Bot
    ''' 10, Width_Top 4 gives bottom corners (5,8) and (-5,8), top corners (2,8) and (-2,8). The
    ''' order follows the counterclockwise convention of Add_Wall_Rect.
    ''' </summary>
    Public Sub Add_Wall_Trap(WallType As String, DistToWall As Double, Width_Bot As Double, Width_Top As Double, Elev_Bot As Double, Elev_Top As Double)
        Dim x1, y1, h1, x2, y2, h2, x3, y3, h3, x4, y4, h4 As Double  'Changed so start and end are in plan view dimensions.  0, W and D correspond to eaves.  Ridge is EHt+0.5*RSlope*0.5*W

        Select Case WallType
            Case "Wall_-X"
                x1 = -Abs(DistToWall) : x2 = x1 : x3 = x1 : x4 = x2
                y1 = Abs(Width_Bot / 2) : y2 = -Abs(Width_Bot / 2) : y3 = Abs(Width_Top / 2) : y4 = -Abs(Width_Top / 2)
                h1 = Elev_Bot : h2 = Elev_Bot : h3 = Elev_Top : h4 = Elev_Top
            Case "Wall_+X"
                x1 = Abs(DistToWall) : x2 = x1 : x3 = x1 : x4 = x2
                y1 = -Abs(Width_Bot / 2) : y2 = Abs(Width_Bot / 2) : y3 = -Abs(Width_Top / 2) : y4 = Abs(Width_Top / 2)
                h1 = Elev_Bot : h2 = Elev_Bot : h3 = Elev_Top : h4 = Elev_Top
            Case "Wall_-Y"
                x1 = -Abs(Width_Bot / 2) : x2 = Abs(Width_Bot / 2) : x3 = -Abs(Width_Top / 2) : x4 = Abs(Width_Top / 2)
                y1 = -Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = Elev_Bot : h2 = Elev_Bot : h3 = Elev_Top : h4 = Elev_Top
            Case "Wall_+Y"
                x1 = Abs(Width_Bot / 2) : x2 = -Abs(Width_Bot / 2) : x3 = Abs(Width_Top / 2) : x4 = -Abs(Width_Top / 2)
                y1 = Abs(DistToWall) : y2 = y1 : y3 = y1 : y4 = y1
                h1 = Elev_Bot : h2 = Elev_Bot : h3 = Elev_Top : h4 = Elev_Top
        End Select
        Dim StartPt As New Point3D(x1, y1, h1), EndPt As New Point3D(x3, y3, h3), StartPt2 As New Point3D(x2, y2, h2), StartPt2End As New Point3D(x4, y4, h4)
        AddTrap(WallType, StartPt, StartPt2, EndPt, StartPt2End, "Wall")

    End Sub

    ''' <summary>
    ''' Fills the arched end wall under a curved roof with 8 horizontal strips stacked from the
    ''' chord up to the crown, on x = ±DistToWall only. The circle's centre is placed
    ''' Radius·cos(Ang/2) below Elev_Bot, so the chord's ends sit exactly at Elev_Bot. Example:
    ''' Width_Bot 10, Radius 10 gives Ang 60°, a centre 8.660 below Elev_Bot and the crown 1.340
    ''' above it.
    ''' </summary>
    Public Sub Add_Arch_Wall(WallType As String, DistToWall As Double, Width_Bot As Double, Radius As Double, Elev_Bot As Double)
        Dim i As Integer
        Dim Panels_per_90deg As Integer = 8
        Dim Ang As Double = Chord_Ang_Rad(Width_Bot, Radius)
        ' Chord_Ang_Rad returns -1 when the chord cannot fit the radius, and the method then adds
        ' nothing.
        If Ang.IsEqual(-1, 0.01) Then Exit Sub

        Dim Dist_to_Ctr As Double = Elev_Bot - Radius * Cos(Ang / 2)
        Dim x_Start, x_End, y1, y1N, y2, y2N As Double 'Changed so start and end are in plan view dimensions.  0, W and D correspond to eaves.  Ridge is EHt+0.5*RSlope*0.5*W
        Dim Ang_i As Double
        Dim Ang1, Ang2 As Double 'Starting left and right angle of arc
        ' The four wall types sweep from π/2 - Ang/2 up to π/2 in steps of Ang/16. Other types
        ' such as WallLocations.Interior start at π/2 + Ang/2 and step back to π/2, which gives
        ' the same strips with the horizontal offset negated.
        Select Case WallType
            Case "Wall_-X", "Wall_+X", "Wall_-Y", "Wall_+Y"
                Ang1 = PI / 2 - Ang / 2
                Ang2 = (PI / 2 - Ang1) / Panels_per_90deg
            Case Else
                Ang1 = PI / 2 + Ang / 2
                Ang2 = (PI / 2 - Ang1) / Panels_per_90deg
        End Select

        ' Only -X, Interior and +X walls reach the loop. Y walls return here, and any other type
        ' keeps x_Start at 0.
        Select Case WallType
            Case "Wall_-X", "WallLocations.Interior"
                x_Start = -DistToWall : x_End = x_Start
            Case "Wall_+X"
                x_Start = DistToWall : x_End = x_Start
            Case "Wall_-Y", "Wall_+Y"
                Exit Sub
        End Select

        For i = 0 To Panels_per_90deg - 1
            Ang_i = Ang1 + i * Ang2
            ' y1 is the half-width at the strip's lower edge and y2 its height, despite the
            ' letter. The N values give the same at the strip's upper edge.
            y1 = Radius * Cos(Ang_i) : y1N = Radius * Cos(Ang_i + Ang2)
            y2 = Radius * Sin(Ang_i) + Dist_to_Ctr : y2N = Radius * Sin(Ang_i + Ang2) + Dist_to_Ctr

            Dim WallPanel As New ClsPanel
            ' The last strip's upper edge is at π/2, where the half-width is about 0, so it is
            ' stored as a triangle with its apex at the crown.
            If i = Panels_per_90deg - 1 Then
                ' Wall_-X lists +y before -y, matching the order Add_Wall_Rect uses for that wall;
                ' other types list -y first.
                If WallType = "Wall_-X" Then
                    WallPanel.PtLwrLeft = New Point3D(x_Start, y1, y2) : WallPanel.PtLwrRight = New Point3D(x_Start, -y1, y2) : WallPanel.PtUpr = New Point3D(x_Start, y1N, y2N)
                Else
                    WallPanel.PtLwrLeft = New Point3D(x_Start, -y1, y2) : WallPanel.PtLwrRight = New Point3D(x_Start, y1, y2) : WallPanel.PtUpr = New Point3D(x_Start, y1N, y2N)
                End If
                WallPanel.Shape = "Triangle" : WallPanel.Location = WallType
            Else
                If WallType = "Wall_-X" Then
                    WallPanel.PtLwrLeft = New Point3D(x_Start, y1, y2) : WallPanel.PtLwrRight = New Point3D(x_Start, -y1, y2) : WallPanel.PtUprLeft = New Point3D(x_Start, y1N, y2N) : WallPanel.PtUprRight = New Point3D(x_Start, -y1N, y2N)
                Else
                    WallPanel.PtLwrLeft = New Point3D(x_Start, -y1, y2) : WallPanel.PtLwrRight = New Point3D(x_Start, y1, y2) : WallPanel.PtUprLeft = New Point3D(x_Start, -y1N, y2N) : WallPanel.PtUprRight = New Point3D(x_Start, y1N, y2N)
                End If
                WallPanel.Shape = "Trapezoid" : WallPanel.Location = WallType
            End If
            ' A new panel object is built for each strip, so it is added directly without a clone.
            MyBase.Add(WallPanel)
        Next
    End Sub

    ''' <summary>
    ''' Gives the plan direction in which a wall runs from its start point, in the same
    ''' counterclockwise order as the rectangle builders. -X walls run toward -Y, +X walls toward
    ''' +Y, -Y walls toward +X and +Y walls toward -X. Any other location returns the parameterless
    ''' Vector2D.
    ''' </summary>
    Private Function WallDirectionVector(WallLocation As String) As Vector2D
        Dim v As New Vector2D
        Select Case WallLocation
            Case "Wall_-X"
                v = New Vector2D(0, -1)
            Case "Wall_+X"
                v = New Vector2D(0, 1)
            Case "Wall_-Y"
                v = New Vector2D(1, 0)
            Case "Wall_+Y"
                v = New Vector2D(-1, 0)
        End Select
        Return v
    End Function

    ''' <summary>
    ''' Builds a gabled end wall through ClsWall instead of computing corners here. The start point
    ''' is the wall's first corner in the counterclockwise order. Example: Wall_-X starts at
    ''' (-DistToWall, Width/2) and runs toward -Y for Width. Only the soffit widths of the two
    ''' overhangs are passed on, together with Width, EHt and RHt.
    ''' </summary>
    Public Sub Add_Wall_GabledEnd(MWFRSComponent As String, startOH As ClsOverhang, endOH As ClsOverhang, DistToWall As Double, RHt As Double, EHt As Double, Width As Double, RidgeDist As Double)
        Dim Wall_Start_Location As New Point2D
        ' Forces the distance positive so the sign comes only from the case below.
        DistToWall = DistToWall.Abs
        Select Case MWFRSComponent
            Case "Wall_-X"
                Wall_Start_Location = New Point2D(-DistToWall, Width / 2)
            Case "Wall_+X"
                Wall_Start_Location = New Point2D(DistToWall, -Width / 2)
            Case "Wall_-Y"
                Wall_Start_Location = New Point2D(-Width / 2, -DistToWall)
            Case "Wall_+Y"
                Wall_Start_Location = New Point2D(Width / 2, DistToWall)
        End Select

        Dim TempWall As New ClsWall(Wall_Start_Location, WallDirectionVector(MWFRSComponent), Width, EHt, RHt, EHt, startOH.WidthSoffit, endOH.WidthSoffit, 0)
        ' The panels ClsWall yields for this component each get VerifyPointArrangement before
        ' being appended through Add(ClsPanel_Collection).
        Dim TempColl As ClsPanel_Collection = TempWall.Panels(MWFRSComponent)
        For Each panel In TempColl
            panel.VerifyPointArrangement()
        Next
        Add(TempColl)
    End Sub

    ''' <summary>
    ''' Chooses the overhangs at each end of the wall from the counterclockwise run. A -X wall runs
    ''' from +Y to -Y, so its start overhang is PosY and its end overhang NegY. The other sides
    ''' follow the same pattern, and an unmatched component adds nothing.
    ''' </summary>
    Public Sub Add_Wall_GabledEnd(MWFRSComponent As String, Overhangs As ClsOverhang_Collection, DistToWall As Double, RHt As Double, EHt As Double, Width As Double, RidgeDist As Double)
        Select Case MWFRSComponent
            Case "Wall_-X"
                Add_Wall_GabledEnd(MWFRSComponent, Overhangs.PosY, Overhangs.NegY, DistToWall, RHt, EHt, Width, RidgeDist)
            Case "Wall_+X"
                Add_Wall_GabledEnd(MWFRSComponent, Overhangs.NegY, Overhangs.PosY, DistToWall, RHt, EHt, Width, RidgeDist)
            Case "Wall_-Y"
                Add_Wall_GabledEnd(MWFRSComponent, Overhangs.NegX, Overhangs.PosX, DistToWall, RHt, EHt, Width, RidgeDist)
            Case "Wall_+Y"
                Add_Wall_GabledEnd(MWFRSComponent, Overhangs.PosX, Overhangs.NegX, DistToWall, RHt, EHt, Width, RidgeDist)
        End Select
    End Sub

    ''' <summary>
    ''' Builds the end wall under a single-slope roof as a rectangle up to EHt with a triangle on
    ''' top, whose apex is at RidgeDist along the wall and at height RHt. For X walls an overhang of
    ''' type Soffit pushes one base corner of the triangle outward by its width. Example: Width 10
    ''' with a soffit 1 wide gives a -X base from y = 6 to y = -5.
    ''' </summary>
    Public Sub Add_Wall_MonoEnd(WallType As String, Overhang As ClsOverhang, DistToWall As Double, RHt As Double, EHt As Double, Width As Double, RidgeDist As Double)
        Dim Ht_at_Ridge As Double = EHt
        ' The rectangle uses half the width on each side and runs from 0 to EHt, so the triangle's
        ' base sits on its top edge.
        Call Add_Wall_Rect(WallType, DistToWall, Width / 2, Width / 2, Ht_at_Ridge, 0)
        Dim OH_Width As Double = If(Overhang.OverhangType = "Soffit", Overhang.Width, 0)

        Dim x1, x2, x3, y1, y2, y3, h1, h2, h3 As Double
        Select Case WallType
            Case "Wall_-X"
                x1 = -Abs(DistToWall) : x2 = x1 : x3 = x1
                y1 = Abs(Width / 2) + OH_Width : y2 = -Abs(Width / 2) : y3 = RidgeDist
                h1 = Ht_at_Ridge : h2 = Ht_at_Ridge : h3 = RHt
            Case "Wall_+X"
                x1 = Abs(DistToWall) : x2 = x1 : x3 = x1
                y1 = -Abs(Width / 2) : y2 = Abs(Width / 2) + OH_Width : y3 = RidgeDist
                h1 = Ht_at_Ridge : h2 = Ht_at_Ridge : h3 = RHt
            Case "Wall_-Y"
                x1 = -Abs(Width / 2) : x2 = Abs(Width / 2) : x3 = RidgeDist
                y1 = -Abs(DistToWall) : y2 = y1 : y3 = y1
                h1 = Ht_at_Ridge : h2 = Ht_at_Ridge : h3 = RHt
            Case "Wall_+Y"
                x1 = Abs(Width / 2) : x2 = -Abs(Width / 2) : x3 = RidgeDist
                y1 = Abs(DistToWall) : y2 = y1 : y3 = y1
                h1 = Ht_at_Ridge : h2 = Ht_at_Ridge : h3 = RHt
        End Select

        Dim StartPt As New Point3D(x1, y1, h1), StartPt2 As New Point3D(x2, y2, h2), EndPt As New Point3D(x3, y3, h3)
        ' Goes through the Try-wrapped AddTri, so a failure adds no triangle while the rectangle
        ' above stays.
        Call AddTri(WallType, StartPt, StartPt2, EndPt, "Triangular wall section for Sloped Roof")
    End Sub

    'I------------------
    'I OVERHANGS "OH_..."
    Public Sub Add_Overhang_EaveRidge(Overhangs As ClsOverhang_Collection, OH_Loc As String, EHt As Double, Slope_Deg As Double, DistToStart As Double, Width As Double, Optional SlopeDown As Boolean = True)
        ' Adds the top plane of one eave or ridge overhang, plus a flat soffit under it when the
        ' type is Soffit and the slope is positive. DistToStart and Width are full dimensions and
        ' are halved here. Example: 30 and 20 put the wall face at ±15 and the span at -10 to 10.
        ' The method returns without adding when the width is not positive or the type is None.
        Dim OH As ClsOverhang = Overhangs.Location1(OH_Loc)
        DistToStart = DistToStart / 2 : Width = Width / 2
        Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D
        With OH
            If .Width <= 0 Or .OverhangType = "None" Then Exit Sub
            Dim m = DegToRad(Slope_Deg)
            ' With SlopeDown the outer edge drops by width × tan(slope); otherwise it rises by the
            ' same amount. Example: width 2 at 20° gives z ≈ 0.728.
            Dim z As Double = If(SlopeDown, .Width * Tan(m), -.Width * Tan(m))
            Dim x1, x2, x3, x4, y1, y2, y3, y4, h1, h2, h3, h4 As Double
            Select Case OH_Loc
                Case "OH_-X"
                    ' For -X and +X the wall edge is the lower pair at EHt and the outer edge the
                    ' upper pair at EHt - z.
                    x1 = -Abs(DistToStart) : x2 = x1 : x3 = x1 - .Width : x4 = x3 : y1 = -Abs(Width) : y2 = Abs(Width) : y3 = y1 : y4 = y2
                    h1 = EHt : h2 = h1 : h3 = h1 - z : h4 = h3
                Case "OH_+X"
                    x1 = Abs(DistToStart) : x2 = x1 : x3 = x1 + .Width : x4 = x3 : y1 = -Abs(Width) : y2 = Abs(Width) : y3 = y1 : y4 = y2
                    h1 = EHt : h2 = h1 : h3 = h1 - z : h4 = h3
                Case "OH_-Y"
                    ' -Y lists the outer edge first, as the lower pair at EHt - z, and the wall
                    ' edge second. +Y goes back to wall edge first.
                    x1 = -Abs(Width) : x2 = Abs(Width) : x3 = x1 : x4 = x2 : y1 = -Abs(DistToStart) - .Width : y2 = y1 : y3 = -Abs(DistToStart) : y4 = y3
                    h1 = EHt - z : h2 = h1 : h3 = EHt : h4 = EHt
                Case "OH_+Y"
                    x1 = -Abs(Width) : x2 = Abs(Width) : x3 = x1 : x4 = x2 : y1 = Abs(DistToStart) : y2 = y1 : y3 = Abs(DistToStart) + .Width : y4 = y3
                    h1 = EHt : h2 = h1 : h3 = EHt - z : h4 = h3
            End Select
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap(OH_Loc, StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
            ' Acts on the panel AddTrap just appended, so nothing may be added between these two
            ' lines.
            If OH.GCPI Is Nothing = False Then Me.Last.IncludeGCpi = False 'Only exclude GCpi on lower part of sloped roof with GCpi on one side

            ' The soffit corners start as clones of the top-plane corners, and only their Z is
            ' changed below.
            Dim x1a As Point3D = StartPt.Clone : Dim x2a As Point3D = EndPt.Clone : Dim x3a As Point3D = StartPt2.Clone : Dim x4a As Point3D = EndPt2.Clone
            If .OverhangType = "Soffit" And Slope_Deg > 0 Then
                ' The soffit lies flat at EHt - z, the height of the overhang's outer edge.
                Dim z2 As Double = EHt - z
                x1a.Z = z2 : x2a.Z = z2 : x3a.Z = z2 : x4a.Z = z2
                ' x3a holds StartPt2 and x2a holds EndPt, so the corners go in the same positional
                ' order as the top plane.
                AddTrap(If(OH_Loc = "OH_-Y", "Soffit_-Y", "Soffit_+Y"), x1a.Clone, x3a.Clone, x2a.Clone, x4a.Clone, "Overhang Soffit")  'Correct arrangement of points
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds the end overhang at -X or +X of a roof with a flat top of width Width_Flat. Two sloped
    ''' side planes rise from the eave up to RHt at the flat's edge, and one level plane at RHt
    ''' covers the flat strip. All three dimensions arrive whole and are halved. Geometry is defined
    ''' only for OH_-X and OH_+X.
    ''' </summary>
    Public Sub Add_Overhang_Mansard_End(Overhangs As ClsOverhang_Collection, OH_Loc As String, EHt_Adj As Double, RHt As Double, Slope_Deg As Double, DistToStart As Double, Width_Bldg As Double, Width_Flat As Double)
        DistToStart = DistToStart / 2 : Width_Bldg = Width_Bldg / 2 : Width_Flat = Width_Flat / 2
        Dim StartPt, StartPt2, EndPt, EndPt2 As Point3D

        Dim OH As ClsOverhang = Overhangs.Location1(OH_Loc)
        With OH
            If .Width <= 0 Or .OverhangType = "None" Then Exit Sub
            Dim m = DegToRad(Slope_Deg)
            Dim z As Double = Tan(m)
            ' dz is the drop across the -Y overhang, width × tan(slope). The -Y side plane's eave
            ' edge sits at EHt_Adj - dz and reaches out to y = -(Width_Bldg + OHwidth).
            Dim OHwidth As Double = Overhangs.Location1("OH_-Y").Width : Dim dz As Double = OHwidth * Tan(DegToRad(Slope_Deg))  'Change in EHt due to OH
            Dim x1, x2, x3, x4, y1, y2, y3, y4, h1, h2, h3, h4 As Double
            Select Case OH_Loc
                Case "OH_-X"
                    x1 = -Abs(DistToStart) : x2 = x1 : x3 = x1 - .Width : x4 = x3 : y1 = -Abs(Width_Bldg + OHwidth) : y2 = -Abs(Width_Flat) : y3 = y1 : y4 = y2
                    ' In this case the eave corner is the first of each pair and the RHt corner
                    ' the second; +X swaps them.
                    h1 = EHt_Adj - dz : h2 = RHt : h3 = h1 : h4 = h2
                    'Go counterclockwise from minimum
                Case "OH_+X"
                    x1 = Abs(DistToStart) : x2 = x1 : x3 = x1 + .Width : x4 = x3 : y1 = -Abs(Width_Flat) : y2 = -Abs(Width_Bldg + OHwidth) : y3 = y1 : y4 = y2
                    h1 = RHt : h2 = EHt_Adj - dz : h3 = h1 : h4 = h2
                    'Go counterclockwise
            End Select
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            Select Case OH_Loc
                Case "OH_-X" : AddTrap("OH_-X-Y", StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
                Case "OH_+X" : AddTrap("OH_+X-Y", StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
            End Select

            ' The +Y side repeats the same shape, with the +Y overhang's width and drop, mirrored
            ' to positive y.
            OHwidth = Overhangs.Location1("OH_+Y").Width : dz = OHwidth * Tan(DegToRad(Slope_Deg))  'Change in EHt due to OH
            Select Case OH_Loc
                Case "OH_-X" : x1 = -Abs(DistToStart) : x2 = x1 : x3 = x1 - .Width : x4 = x3 : y1 = Abs(Width_Bldg + OHwidth) : y2 = Abs(Width_Flat) : y3 = y1 : y4 = y2 : h1 = EHt_Adj - dz : h2 = RHt : h3 = h1 : h4 = h2
                Case "OH_+X" : x1 = Abs(DistToStart) : x2 = x1 : x3 = x1 + .Width : x4 = x3 : y1 = Abs(Width_Flat) : y2 = Abs(Width_Bldg + OHwidth) : y3 = y1 : y4 = y2 : h1 = RHt : h2 = EHt_Adj - dz : h3 = h1 : h4 = h2
            End Select
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            Select Case OH_Loc
                Case "OH_-X" : AddTrap("OH_-X+Y", StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
                Case "OH_+X" : AddTrap("OH_+X+Y", StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
            End Select

            ' The level middle plane spans ±Width_Flat at RHt. It keeps OH_Loc as its location,
            ' while the side planes get corner names such as OH_-X-Y.
            Select Case OH_Loc
                Case "OH_-X" : x1 = -Abs(DistToStart) : x2 = x1 : x3 = x1 - .Width : x4 = x3 : y1 = -Abs(Width_Flat) : y2 = Abs(Width_Flat) : y3 = y1 : y4 = y2 : h1 = RHt : h2 = h1 : h3 = h1 : h4 = h3
                Case "OH_+X" : x1 = Abs(DistToStart) : x2 = x1 : x3 = x1 + .Width : x4 = x3 : y1 = Abs(Width_Flat) : y2 = -Abs(Width_Flat) : y3 = y1 : y4 = y2 : h1 = RHt : h2 = h1 : h3 = h1 : h4 = h3
            End Select
            StartPt = New Point3D(x1, y1, h1) : EndPt = New Point3D(x3, y3, h3) : StartPt2 = New Point3D(x2, y2, h2) : EndPt2 = New Point3D(x4, y4, h4)
            AddTrap(OH_Loc, StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Roof Top")
        End With
    End Sub

    ''' <summary>
    ''' Adds the overhang along one side of a hipped roof in four pieces. Two corner triangles reach
    ''' out to the neighbouring overhangs' widths, and two trapezoids run from the centreline to the
    ''' ends of the wall. Each piece is tagged with a corner location such as OH_-X-Y or OH_-Y-X.
    ''' Heights start at Soffit_Ht along the wall and drop by z at the outer edge. A flat soffit at
    ''' EHt follows when the type is Soffit and the slope is positive.
    ''' </summary>
    Public Sub Add_Overhang_Hipped(Overhangs As ClsOverhang_Collection, OH_Loc As String, EHt As Double, Slope_Deg As Double, DistToStart As Double, Width As Double, Optional SlopeDown As Boolean = True)  'To cover angles greater than OverhangholderAngleDegrees.  This method merges tip of roof with eave height and leaves holes in roof.
        Dim Soffit_Ht As Double
        Dim OH As ClsOverhang = Overhangs.Location1(OH_Loc)
        ' A missing overhang ends the call before any dimension is halved.
        If OH Is Nothing Then Exit Sub
        Width = Width / 2 : DistToStart = DistToStart / 2
        ' The start height is the overhang's HtAtWall when the slope is non-zero, and plain EHt
        ' when it is zero.
        Soffit_Ht = If(IsNotZero(Slope_Deg), OH.HtAtWall(EHt, Slope_Deg), EHt)
        With OH
            If .Width <= 0 Or .OverhangType = "None" Then Exit Sub
            Dim m = DegToRad(Slope_Deg)
            Dim z As Double = If(SlopeDown, .Width * Tan(m), -.Width * Tan(m))
            Dim x1, x2, x3, x4, y1, y2, y3, y4, h1, h2, h3, h4 As Double

            'Updated 20180105 to fix holes in roof.  Triangle is on tip or roof.  Trapezoid is extended soffit under hole
            Dim E1 As New ClsWindElement
            ' One ClsWindElement is refilled for every piece. Each corner is replaced with a new
            ' Point3D rather than modified in place.
            Select Case OH_Loc
                ' -X example: Width 20 and DistToStart 30 halve to 10 and 15. The wall edge then
                ' runs from y = -10 to 10 at x = -15. The outer edge at x = -15 - width is widened
                ' by the -Y and +Y overhang widths.
                Case "OH_-X" : x1 = -Abs(DistToStart) : x2 = x1 : x3 = x1 - .Width : x4 = x3 : y1 = -Abs(Width) : y2 = Abs(Width) : y3 = -Abs(Width) - Overhangs.Location1("OH_-Y").Width : y4 = Abs(Width) + Overhangs.Location1("OH_+Y").Width
                    h1 = Soffit_Ht : h2 = h1 : h3 = h1 - z : h4 = h3
                    ' The -Y corner triangle: its base runs along the outer edge from y1 out to
                    ' y3, and its apex is at the wall end (x1, y1).
                    E1.PtLwrLeft = New Point3D(x3, y1, h3) : E1.PtLwrRight = New Point3D(x3, y3, h3) : E1.PtUpr = New Point3D(x1, y1, h1)
                    AddTri("OH_-X-Y", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y4, h4) : E1.PtLwrRight = New Point3D(x4, y2, h4) : E1.PtUpr = New Point3D(x2, y2, h2)
                    AddTri("OH_-X+Y", E1, "Overhang Roof Top")

                    ' The trapezoids run from y = 0 to each wall end, so the two halves meet on
                    ' the centreline.
                    E1.PtLwrLeft = New Point3D(x3, 0, h3) : E1.PtLwrRight = New Point3D(x3, y1, h3) : E1.PtUprLeft = New Point3D(x1, 0, h1) : E1.PtUprRight = New Point3D(x1, y1, h1)
                    AddTrap("OH_-X-Y", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y2, h4) : E1.PtLwrRight = New Point3D(x4, 0, h4) : E1.PtUprLeft = New Point3D(x2, y2, h2) : E1.PtUprRight = New Point3D(x2, 0, h2)
                    AddTrap("OH_-X+Y", E1, "Overhang Roof Top")


                ' Mirror of the -X case at positive x, with the +Y widening taken for y3 and the
                ' -Y widening for y4.
                Case "OH_+X" : x1 = Abs(DistToStart) : x2 = x1 : x3 = x1 + .Width : x4 = x3 : y1 = Abs(Width) : y2 = -Abs(Width) : y3 = Abs(Width) + Overhangs.Location1("OH_+Y").Width : y4 = -Abs(Width) - Overhangs.Location1("OH_-Y").Width
                    h1 = Soffit_Ht : h2 = h1 : h3 = h1 - z : h4 = h3
                    E1.PtLwrLeft = New Point3D(x3, y3, h3) : E1.PtLwrRight = New Point3D(x3, y1, h3) : E1.PtUpr = New Point3D(x1, y1, h1)
                    AddTri("OH_+X+Y", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y2, h4) : E1.PtLwrRight = New Point3D(x4, y4, h4) : E1.PtUpr = New Point3D(x2, y2, h2)
                    AddTri("OH_+X-Y", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y2, h4) : E1.PtLwrRight = New Point3D(x4, 0, h4) : E1.PtUprLeft = New Point3D(x2, y2, h2) : E1.PtUprRight = New Point3D(x2, 0, h2)
                    AddTrap("OH_+X-Y", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x3, 0, h3) : E1.PtLwrRight = New Point3D(x3, y1, h3) : E1.PtUprLeft = New Point3D(x1, 0, h1) : E1.PtUprRight = New Point3D(x1, y1, h1)
                    AddTrap("OH_+X+Y", E1, "Overhang Roof Top")

                ' On -Y the outer edge is the lower pair at Soffit_Ht - z and the wall edge the
                ' upper pair. The corner widths come from the X overhangs.
                Case "OH_-Y" : x1 = -Abs(Width) - Overhangs.Location1("OH_-X").Width : x2 = Abs(Width) + Overhangs.Location1("OH_+X").Width : x3 = -Abs(Width) : x4 = Abs(Width)
                    y3 = -Abs(DistToStart) : y4 = y3 : y1 = y3 - .Width : y2 = y3 - .Width
                    h1 = Soffit_Ht - z : h2 = h1 : h3 = Soffit_Ht : h4 = h3
                    E1.PtLwrLeft = New Point3D(x1, y1, h1) : E1.PtLwrRight = New Point3D(x3, y1, h1) : E1.PtUpr = New Point3D(x3, y3, h3)
                    AddTri("OH_-Y-X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y2, h2) : E1.PtLwrRight = New Point3D(x2, y2, h2) : E1.PtUpr = New Point3D(x4, y4, h4)
                    AddTri("OH_-Y+X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x3, y1, h1) : E1.PtLwrRight = New Point3D(0, y1, h1) : E1.PtUprLeft = New Point3D(x3, y3, h3) : E1.PtUprRight = New Point3D(0, y3, h3)
                    AddTrap("OH_-Y-X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(0, y2, h2) : E1.PtLwrRight = New Point3D(x4, y2, h2) : E1.PtUprLeft = New Point3D(0, y4, h4) : E1.PtUprRight = New Point3D(x4, y4, h4)
                    AddTrap("OH_-Y+X", E1, "Overhang Roof Top")

                ' On +Y the wall edge comes first at Soffit_Ht and the outer edge second, widened
                ' by the -X and +X overhangs.
                Case "OH_+Y" : x1 = -Abs(Width) : x2 = Abs(Width) : x3 = -Abs(Width) - Overhangs.Location1("OH_-X").Width : x4 = Abs(Width) + Overhangs.Location1("OH_+X").Width
                    y1 = Abs(DistToStart) : y2 = y1 : y3 = Abs(DistToStart) + .Width : y4 = y3
                    h1 = Soffit_Ht : h2 = h1 : h3 = Soffit_Ht - z : h4 = h3
                    E1.PtLwrLeft = New Point3D(x1, y3, h3) : E1.PtLwrRight = New Point3D(x3, y3, h3) : E1.PtUpr = New Point3D(x1, y1, h1)
                    AddTri("OH_+Y-X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x4, y4, h4) : E1.PtLwrRight = New Point3D(x2, y4, h4) : E1.PtUpr = New Point3D(x2, y2, h2)
                    AddTri("OH_+Y+X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(0, y3, h3) : E1.PtLwrRight = New Point3D(x1, y3, h3) : E1.PtUprLeft = New Point3D(0, y1, h1) : E1.PtUprRight = New Point3D(x1, y1, h1)
                    AddTrap("OH_+Y-X", E1, "Overhang Roof Top")

                    E1.PtLwrLeft = New Point3D(x2, y4, h4) : E1.PtLwrRight = New Point3D(0, y4, h4) : E1.PtUprLeft = New Point3D(x2, y2, h2) : E1.PtUprRight = New Point3D(0, y2, h2)
                    AddTrap("OH_+Y+X", E1, "Overhang Roof Top")

            End Select

            ' The soffit reuses x1 to y4 from the chosen case, so it spans from the wall edge to
            ' the widened outer edge, all at EHt.
            If .OverhangType = "Soffit" And Slope_Deg > 0 Then
                Dim StartPt As New Point3D(x1, y1, EHt)
                Dim EndPt As New Point3D(x3, y3, EHt)
                Dim StartPt2 As New Point3D(x2, y2, EHt)
                Dim EndPt2 As New Point3D(x4, y4, EHt)
                Dim strSoffit As String = ""
                Select Case OH_Loc
                    Case "OH_+X" : strSoffit = "Soffit_+X"
                    Case "OH_-X" : strSoffit = "Soffit_-X"
                    Case "OH_+Y" : strSoffit = "Soffit_+Y"
                    Case "OH_-Y" : strSoffit = "Soffit_-Y"
                End Select
                AddTrap(strSoffit, StartPt.Clone, StartPt2.Clone, EndPt.Clone, EndPt2.Clone, "Overhang Soffit")  'Correct arrangement of points
            End If
        End With
    End Sub
    ''' <summary>
    ''' Two roof planes over an X by Y footprint that meet along y = 0 at YMidHeight. Roof_-Y runs
    ''' from Y1Height at y = -Y/2, and Roof_+Y continues to Y2Height at y = +Y/2. The shared edge is
    ''' the upper edge of the first and the lower edge of the second.
    ''' </summary>
    Public Sub Add_Roof_Split(X As Double, Y As Double, Y1Height As Double, YMidHeight As Double, Y2Height As Double)
        Dim Roof_Top1 As New ClsPanel
        With Roof_Top1
            .PtLwrLeft = New Point3D(-X / 2, -Y / 2, Y1Height) : .PtLwrRight = New Point3D(X / 2, -Y / 2, Y1Height) : .PtUprLeft = New Point3D(-X / 2, 0, YMidHeight) : .PtUprRight = New Point3D(X / 2, 0, YMidHeight)
            .Shape = "Trapezoid" : .Location = "Roof_-Y" : .Desc = "Roof_-Y"
        End With
        Me.Add(Roof_Top1)
        Dim Roof_Top2 As New ClsPanel
        With Roof_Top2
            .PtLwrLeft = New Point3D(-X / 2, 0, YMidHeight) : .PtLwrRight = New Point3D(X / 2, 0, YMidHeight) : .PtUprLeft = New Point3D(-X / 2, Y / 2, Y2Height) : .PtUprRight = New Point3D(X / 2, Y / 2, Y2Height)
            .Shape = "Trapezoid" : .Location = "Roof_+Y" : .Desc = "Roof_+Y"
        End With
        Me.Add(Roof_Top2)
    End Sub


    'I-----------------
    'I Fascia along sloped roof
    Public Sub Add_Fascia(FasciaHeight As Double, LengthAlongRidge As Double, LengthNormalRidge As Double, HtAtNegY As Double, HtAtZeroY As Double, HtAtPosY As Double)
        'Add first side of fascia
        Dim Roof_Top1 As New ClsPanel 'Start at the ridge and go to -Y
        ' Adds a fascia band FasciaHeight deep, hanging below the roof edge on all four sides.
        ' Each end at x = ±LengthAlongRidge/2 gets two panels that meet at y = 0 and follow the
        ' roof line from HtAtZeroY down to HtAtNegY or HtAtPosY. Each eave side gets one level
        ' band. Example: ridge 15, eaves 10, fascia 1 gives -X pieces spanning 14 to 15 at the
        ' ridge and 9 to 10 at the eaves.
        With Roof_Top1
            .PtLwrLeft = New Point3D(-LengthAlongRidge / 2, 0, HtAtZeroY - FasciaHeight) : .PtLwrRight = New Point3D(-LengthAlongRidge / 2, -LengthNormalRidge / 2, HtAtNegY - FasciaHeight) : .PtUprLeft = New Point3D(-LengthAlongRidge / 2, 0, HtAtZeroY) : .PtUprRight = New Point3D(-LengthAlongRidge / 2, -LengthNormalRidge / 2, HtAtNegY)
            .Shape = "Trapezoid" : .Location = "Fascia_-X" : .Desc = "Fascia_-X"
        End With
        Me.Add(Roof_Top1)
        Dim Roof_Top1b As New ClsPanel   'Start at the ridge and go to +Y
        With Roof_Top1b
            .PtLwrLeft = New Point3D(-LengthAlongRidge / 2, LengthNormalRidge / 2, HtAtPosY - FasciaHeight) : .PtLwrRight = New Point3D(-LengthAlongRidge / 2, 0, HtAtZeroY - FasciaHeight) : .PtUprLeft = New Point3D(-LengthAlongRidge / 2, LengthNormalRidge / 2, HtAtPosY) : .PtUprRight = New Point3D(-LengthAlongRidge / 2, 0, HtAtZeroY)
            .Shape = "Trapezoid" : .Location = "Fascia_-X" : .Desc = "Fascia_-X"
        End With
        Me.Add(Roof_Top1b)

        ' The +X end lists its corners in the opposite y order to the -X end.
        Dim Roof_Top2 As New ClsPanel
        With Roof_Top2
            .PtLwrLeft = New Point3D((LengthAlongRidge) / 2, -LengthNormalRidge / 2, HtAtNegY - FasciaHeight) : .PtLwrRight = New Point3D((LengthAlongRidge) / 2, 0, HtAtZeroY - FasciaHeight) : .PtUprLeft = New Point3D((LengthAlongRidge) / 2, -LengthNormalRidge / 2, HtAtNegY) : .PtUprRight = New Point3D((LengthAlongRidge) / 2, 0, HtAtZeroY)
            .Shape = "Trapezoid" : .Location = "Fascia_+X" : .Desc = "Fascia_+X"
        End With
        Me.Add(Roof_Top2)
        Dim Roof_Top2b As New ClsPanel
        With Roof_Top2b
            .PtLwrLeft = New Point3D((LengthAlongRidge) / 2, 0, HtAtZeroY - FasciaHeight) : .PtLwrRight = New Point3D((LengthAlongRidge) / 2, LengthNormalRidge / 2, HtAtPosY - FasciaHeight) : .PtUprLeft = New Point3D((LengthAlongRidge) / 2, 0, HtAtZeroY) : .PtUprRight = New Point3D((LengthAlongRidge) / 2, LengthNormalRidge / 2, HtAtPosY)
            .Shape = "Trapezoid" : .Location = "Fascia_+X" : .Desc = "Fascia_+X"
        End With
        Me.Add(Roof_Top2b)

        ' The eave bands are level, at HtAtNegY and HtAtPosY, and span the full length along the
        ' ridge.
        Dim Roof_Top3 As New ClsPanel
        With Roof_Top3
            .PtLwrLeft = New Point3D(-LengthAlongRidge / 2, -LengthNormalRidge / 2, HtAtNegY - FasciaHeight) : .PtLwrRight = New Point3D((LengthAlongRidge) / 2, -LengthNormalRidge / 2, HtAtNegY - FasciaHeight) : .PtUprLeft = New Point3D(-LengthAlongRidge / 2, -LengthNormalRidge / 2, HtAtNegY) : .PtUprRight = New Point3D((LengthAlongRidge) / 2, -LengthNormalRidge / 2, HtAtNegY)
            .Shape = "Trapezoid" : .Location = "Fascia_-Y" : .Desc = "Fascia_-Y"
        End With
        Me.Add(Roof_Top3)
        Dim Roof_Top4 As New ClsPanel
        With Roof_Top4
            .PtLwrLeft = New Point3D((LengthAlongRidge) / 2, LengthNormalRidge / 2, HtAtPosY - FasciaHeight) : .PtLwrRight = New Point3D(-LengthAlongRidge / 2, LengthNormalRidge / 2, HtAtPosY - FasciaHeight) : .PtUprLeft = New Point3D((LengthAlongRidge) / 2, LengthNormalRidge / 2, HtAtPosY) : .PtUprRight = New Point3D(-LengthAlongRidge / 2, LengthNormalRidge / 2, HtAtPosY)
            .Shape = "Trapezoid" : .Location = "Fascia_+Y" : .Desc = "Fascia_+Y"
        End With
        Me.Add(Roof_Top4)
    End Sub
#End Region

#Region "Panel Consolidation"

    ''' <summary>
    ''' Checks collinearity in plan only, comparing the cross-multiplied slopes of pq and pr from X
    ''' and Y with Z ignored. IsEqual is given a tolerance of 1/100. Example: p (0,0), q (2,1), r
    ''' (4,2) gives 1·4 = 2·2, so true. Points that share X and Y, such as the top and bottom of a
    ''' vertical edge, always pass.
    ''' </summary>
    Private Shared Function AreCollinear(p As Point3D, q As Point3D, r As Point3D) As Boolean
        ' Using the slope formula to check collinearity
        Return Extensions.IsEqual((q.Y - p.Y) * (r.X - p.X), (r.Y - p.Y) * (q.X - p.X), 1 / 100)
    End Function

    ''' <summary>
    ''' Returns the merged triangle when two triangles share exactly two points and both unshared
    ''' points are collinear in plan with the shared edge; otherwise it returns Nothing. Shared
    ''' points are found with LINQ Intersect, so they must compare equal as Point3D values.
    ''' </summary>
    Private Function CanFormLargerTriangle(
        triangle1 As List(Of Point3D),
        triangle2 As List(Of Point3D)
    ) As List(Of Point3D)
        ' Get the common points between the two triangles
        Dim commonPoints As List(Of Point3D) = triangle1.Intersect(triangle2).ToList()

        ' Check if there are exactly two common points
        If commonPoints.Count <> 2 Then
            Return Nothing ' Not adjacent due to common points
        End If

        ' Get the points that are not common
        Dim complement As List(Of Point3D) = triangle1.Union(triangle2).Except(commonPoints).ToList()
        ' Check if the points form a larger triangle
        If AreCollinear(commonPoints(0), commonPoints(1), complement(0)) AndAlso AreCollinear(commonPoints(0), commonPoints(1), complement(1)) Then
            ' When complement(0), commonPoints(0) and complement(1) are collinear, commonPoints(0)
            ' lies on the new long side, so commonPoints(1) becomes the third corner. Otherwise
            ' commonPoints(0) does.
            Return New List(Of Point3D) From {complement(0), complement(1),
            If(AreCollinear(complement(0), commonPoints(0), complement(1)), commonPoints(1), commonPoints(0))
        }
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Merge test for four-point panels that share exactly two points. Union keeps rectangle1's
    ''' order and then adds rectangle2's new points, so complement holds the first panel's two
    ''' unshared points followed by the second's. The collinearity test checks the first two of
    ''' these.
    ''' </summary>
    Public Shared Function CanFormLargerRectangle(
    rectangle1 As List(Of Point3D),
    rectangle2 As List(Of Point3D)) As List(Of Point3D)

        Dim commonPoints As List(Of Point3D) = rectangle1.Intersect(rectangle2).ToList
        'Exit early if there are not 2 common points
        If commonPoints.Count <> 2 Then Return Nothing

        Dim complement As List(Of Point3D) = rectangle1.Union(rectangle2).Except(commonPoints).ToList()

        If AreCollinear(commonPoints(0), commonPoints(1), complement(0)) AndAlso
           AreCollinear(commonPoints(0), commonPoints(1), complement(1)) Then
            Return New List(Of Point3D) From {complement(0), complement(1), complement(2), complement(3)}
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Builds a new collection in which trapezoids and then triangles are merged pairwise wherever
    ''' the helper functions accept a pair. Panels whose Shape is neither string are not carried
    ''' into the result.
    ''' </summary>
    Public Function Consolidated() As ClsPanel_Collection
        Dim ConsolidatedCollection As New ClsPanel_Collection

        ConsolidatePanels(ConsolidatedCollection, "Trapezoid", AddressOf CanFormLargerRectangle)
        ConsolidatePanels(ConsolidatedCollection, "Triangle", AddressOf CanFormLargerTriangle)

        Return ConsolidatedCollection
    End Function

    ''' <summary>
    ''' Makes a single greedy pass. Each panel is paired with the first later, unused panel the
    ''' merge function accepts, and merged panels are not tried again. Example: strips A, B and C in
    ''' a row where A and B merge give two panels, AB and C, not one.
    ''' </summary>
    Private Sub ConsolidatePanels(ByRef consolidatedCollection As ClsPanel_Collection,
                                   shapeType As String,
                                   canFormLargerFunc As Func(Of List(Of Point3D), List(Of Point3D), List(Of Point3D)))
        ' Filter panels by shape type (triangle or trapezoid)
        Dim filteredPanels As ClsPanel_Collection = FilterPanelsByElementShape(shapeType)


        If filteredPanels.Count = 0 Then
            ' No panels to consolidate, exit the sub
            Exit Sub
        End If

        ' A lone panel cannot merge and is passed through as it is.
        If filteredPanels.Count = 1 Then
            consolidatedCollection.Add(filteredPanels(0))
            Exit Sub
        End If

        ' Use a HashSet for faster lookups
        Dim indicesToSkip As New HashSet(Of Integer)

        ' Iterate through the filtered panels
        For i = 0 To filteredPanels.Count - 1
            ' Indices already consumed as the partner of an earlier panel are skipped.
            If indicesToSkip.Contains(i) Then Continue For

            Dim combined As Boolean = False

            For j = i + 1 To filteredPanels.Count - 1
                If indicesToSkip.Contains(j) Then Continue For

                ' Try combining panels using CanFormLargerRectangle or CanFormLargerTriangle function
                Dim combinedPoints As List(Of Point3D) = canFormLargerFunc(filteredPanels(i).Points(),
                                                                           filteredPanels(j).Points())

                If combinedPoints IsNot Nothing Then
                    ' The merged panel is a clone of panel i, so it keeps that panel's location,
                    ' description and other settings, with only the corners replaced.
                    Dim combinedPanel As ClsPanel = filteredPanels(i).Clone

                    ' The helper's list order maps to lower-left, lower-right, upper-left and
                    ' upper-right for trapezoids, and to lower-left, lower-right and apex for
                    ' triangles.
                    If shapeType = "Trapezoid" Then
                        combinedPanel.PtLwrLeft = combinedPoints(0)
                        combinedPanel.PtLwrRight = combinedPoints(1)
                        combinedPanel.PtUprLeft = combinedPoints(2)
                        combinedPanel.PtUprRight = combinedPoints(3)
                    ElseIf shapeType = "Triangle" Then
                        combinedPanel.PtLwrLeft = combinedPoints(0)
                        combinedPanel.PtLwrRight = combinedPoints(1)
                        combinedPanel.PtUpr = combinedPoints(2)
                    End If

                    ' Add the combined panel to the consolidated collection
                    consolidatedCollection.Add(combinedPanel)

                    ' Mark the current and target panels as processed
                    indicesToSkip.Add(i)
                    indicesToSkip.Add(j)
                    combined = True
                    ' Stops at the first partner; panel i is marked and is not tried again.
                    Exit For
                End If
            Next

            ' If the current panel cannot be combined, add it to the consolidated collection
            If Not combined Then
                ' Unmerged panels go in as they come from the filtered copy.
                consolidatedCollection.Add(filteredPanels(i))
            End If
        Next
    End Sub

#End Region

#Region "Find Panels by Criteria"
    ''' <summary>
    ''' Keeps panels whose Shape equals the string exactly and returns a clone of that collection.
    ''' </summary>
    Private Function FilterPanelsByElementShape(ElementShape As String) As ClsPanel_Collection
        Dim coll As New ClsPanel_Collection
        coll.AddRange(From panel In Me Where panel.Shape = ElementShape)
        Return coll.Clone
    End Function

    ''' <summary>
    ''' Keeps panels whose MWFRSComponent is one of the given strings and returns a clone.
    ''' </summary>
    Public Function FilterPanelsByMWFRSComponent(MWFRSComponents As IEnumerable(Of String)) As ClsPanel_Collection
        Dim coll As New ClsPanel_Collection
        coll.AddRange(From panel In Me Where panel.MWFRSComponent.In(MWFRSComponents))
        Return coll.Clone
    End Function

    ''' <summary>
    ''' Runs the single-location search for each entry and concatenates the results. A location
    ''' listed twice yields its panels twice, and Zmin stays 0 in every search.
    ''' </summary>
    Public Function Find_Panels(List_WallOrRoof As IEnumerable(Of String), Optional ByVal Zmax As Double = 0) As ClsPanel_Collection  'Find panel sizes that match one or several in a list.
        Dim coll As New ClsPanel_Collection
        For Each WallOrRoof In List_WallOrRoof
            coll.Add(Find_Panels(WallOrRoof, Zmax))
        Next
        Return coll
    End Function

    ''' <summary>
    ''' Selects panels with exactly this Location and then filters by the lowest and highest Z of
    ''' each. With Zmax 0 every panel at the location is kept. With Zmin 0 a panel is kept when its
    ''' top is at or below Zmax, or matches Zmax by ElevMatch. With both set, the top must be at or
    ''' below Zmax (snapped to Zmax when ElevMatch holds) and the bottom at or above Zmin. Example:
    ''' Zmax 10, Zmin 4 keeps a panel spanning 4 to 9.5 and drops one spanning 3 to 8.
    ''' </summary>
    Public Function Find_Panels(WallOrRoof As String, Optional ByVal Zmax As Double = 0, Optional ByVal Zmin As Double = 0) As ClsPanel_Collection
        Dim coll As New ClsPanel_Collection
        For Each item As ClsPanel In Me
            If item.Location = WallOrRoof Then
                Dim TempList As List(Of Double) = item.Z_List
                Dim Min As Double = TempList.Min
                Dim Max As Double = TempList.Max
                If Zmax.IsZero Then
                    coll.Add(item)
                ElseIf Zmin.IsZero Then
                    If ElevMatch(Zmax, Max) Then
                        coll.Add(item)
                    Else
                        If Max <= Zmax Then coll.Add(item)
                    End If
                Else
                    ' With a non-zero Zmin, a negative Zmax keeps nothing.
                    If Zmax > 0 Then
                        If ElevMatch(Zmax, Max) Then Max = Zmax
                        If Max <= Zmax And Min >= Zmin Then coll.Add(item)
                    End If

                End If

            End If
        Next
        Find_Panels = coll
    End Function


    ''' <summary>
    ''' Averages the corners of every panel whose component is Wall. A corner shared by neighbouring
    ''' walls is counted once per panel, so it weighs more in the average.
    ''' </summary>
    Public Function CenterPointWalls() As Point3D
        Dim walls As ClsPanel_Collection = FilterPanelsByMWFRSComponent({"Wall"})
        Dim pts As New List(Of Point3D)
        For Each wall In walls
            pts.AddRange(wall.Points)
        Next
        Return ZalsaDex.Extensions.Average(pts)
    End Function


#End Region

#Region "Move or Flip"
    ''' <summary>
    ''' The flip and move methods apply the same change to each panel in place.
    ''' </summary>
    Public Sub Flip_About_Y()
        For Each item As ClsPanel In Me
            item.Flip_About_Y()
        Next
    End Sub
    Public Sub Flip_About_X()
        For Each item As ClsPanel In Me
            item.Flip_About_X()
        Next
    End Sub
    Public Sub Move(X As Double, Y As Double, Z As Double)
        For Each item As ClsPanel In Me
            item.Move(X, Y, Z)
        Next
    End Sub

#End Region

#Region "Create Panels for ArchedRoof or Domes"
    ''' <summary>
    ''' Builds a barrel roof as 16 strips between Xstart and Xend, following an arc of radius Radius
    ''' whose chord Width sits at height Zstart. The sweep runs from π/2 - Ang/2 to π/2 + Ang/2, so
    ''' the strips go from the +y edge over the crown to the -y edge. Example: Width 10, Radius 10
    ''' gives Ang 60°, steps of 3.75° and a crown at Zstart + 1.340.
    ''' </summary>
    Public Sub Arched_Roof(WallOrRoof As String, Width As Double, Radius As Double, Xstart As Double, Xend As Double, Zstart As Double)
        Dim i As Integer
        Dim Panels_per_arch = 16
        Dim Ang As Double = Chord_Ang_Rad(Width, Radius)
        ' -1 marks a chord that cannot fit the radius, and the roof is then left out.
        If Ang.IsEqual(-1, 0.01) Then Exit Sub
        Dim Dist_to_Ctr As Double = Zstart - Radius * Cos(Ang / 2)
        Dim Ang_i, Ang1, Ang2 As Double
        Dim y1, y1N, y2, y2N As Double
        Ang1 = PI / 2 - Ang / 2
        Ang2 = (PI / 2 + Ang / 2 - Ang1) / Panels_per_arch
        Dim x_Start As Double
        Dim x_End As Double

        For i = 0 To Panels_per_arch - 1
            x_Start = Xstart
            x_End = Xend
            Ang_i = Ang1 + i * Ang2
            y1 = Radius * Cos(Ang_i) : y1N = Radius * Cos(Ang_i + Ang2)
            ' y1 is the horizontal offset and y2 the height (Z) of a strip's lower edge; the N
            ' values belong to its upper edge.
            y2 = Radius * Sin(Ang_i) + Dist_to_Ctr : y2N = Radius * Sin(Ang_i + Ang2) + Dist_to_Ctr
            Dim Panel As New ClsPanel With {.PtUprLeft = New Point3D(x_Start, y1N, y2N), .PtUprRight = New Point3D(x_End, y1N, y2N),
                    .PtLwrLeft = New Point3D(x_Start, y1, y2), .PtLwrRight = New Point3D(x_End, y1, y2),
                    .Shape = "Trapezoid", .Location = WallOrRoof}
            MyBase.Add(Panel)
        Next
    End Sub

    ''' <summary>
    ''' Returns the angle a chord subtends at the centre, 2·asin(half-chord / radius). It returns -1
    ''' when the half-chord is negative, the radius is not positive or the chord is longer than the
    ''' diameter. Example: chord 10, radius 10 gives 2·asin(0.5) = π/3.
    ''' </summary>
    Private Function Chord_Ang_Rad(Chord_Width As Double, Chord_Rad As Double) As Double
        Try
            Dim a As Double = Chord_Width / 2
            Dim b As Double = Chord_Rad
            Return If(a >= 0 And b > 0 And a / b <= 1, 2 * Math.Asin(a / b), -1)

        Catch ex As Exception
            ' On an exception it shows the message and returns 0, a value the callers' -1 check
            ' does not catch.
            ValretroBox.Show("A combination of R, W, RHt and EHT have been entered which do not produce an arch.  Please check inputs.")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Turns each panel into a ClsWindElement added to windElems, carrying the pressures, PressMin,
    ''' wind direction and HorPress flag. A first pass finds the lowest Z among wall-type panels and
    ''' the lowest Y among roof-type panels. Panels that reach those minima are marked to include
    ''' their first row. A non-blank Description replaces every panel's own Desc.
    ''' </summary>
    Public Sub Create_Elements(Description As String, Pressure1 As Double, Pressure2 As Double, PressMin As Double, WindDirection As String, ByRef windElems As ClsWindElementCollection, Optional ByVal HorPress As Boolean = False)
        Dim Wall_X As New List(Of Double) : Dim Wall_Y As New List(Of Double) : Dim Wall_Z As New List(Of Double) 'Walls

        Dim Top_X As New List(Of Double) : Dim Top_Y As New List(Of Double) : Dim Top_Z As New List(Of Double) 'Roof and other locations
        Dim Wall_z_Min As Double
        Dim Roof_Y_Min As Double
        For Each panel As ClsPanel In Me
            ' Walls, parapets, stilts, chimneys and fascia feed the wall lists; roofs, overhangs
            ' and floors feed the top lists; any other panel feeds neither.
            If panel.IsWall OrElse panel.IsParapet OrElse panel.IsStilt OrElse panel.IsChimney OrElse panel.IsFascia Then
                panel.GetXYZList(Wall_X, Wall_Y, Wall_Z)
            ElseIf panel.IsRoof OrElse panel.IsOverhang OrElse panel.IsFloor Then
                panel.GetXYZList(Top_X, Top_Y, Top_Z)
            End If
        Next
        ' A group with no panels gets a minimum of 0.
        Wall_z_Min = If(Wall_X.Count > 0, Wall_Z.Min, 0) : Roof_Y_Min = If(Top_X.Count > 0, Top_Y.Min, 0)


        For Each item As ClsPanel In Me
            Dim InclFirstRow As Boolean = False
            Dim Fix_LwrLeft As Boolean = False
            Dim Fix_LwrRight As Boolean = False

            With item
                DetermineFirstRowAndFixFlags(item, Wall_z_Min, Roof_Y_Min, InclFirstRow, Fix_LwrLeft, Fix_LwrRight)
                ' Orientation is checked, and may be changed on the panel itself, before the
                ' element is built.
                .Check_Orientation()
                Dim TempDesc As String = If(IsNotBlank(Description), Description, .Desc)

                If .Shape = "Trapezoid" Then
                    If DistinctPoints({ .PtLwrLeft, .PtUprLeft, .PtLwrRight, .PtUprRight}) = 4 Then 'Create Element is not programmed to handle a segment with just two distinction points i.e. a triangle cast as a trapezoid
                        windElems.Add(New ClsWindElement(TempDesc, item, Pressure1, Pressure2, PressMin, 0.001, InclFirstRow, WindDirection, HorPress))
                    End If
                Else
                    ' Triangles with a repeated corner are skipped, as trapezoids are above.
                    If DistinctPoints({ .PtLwrLeft, .PtUpr, .PtLwrRight}) = 3 Then
                        windElems.Add(New ClsWindElement(TempDesc, item, Pressure1, Pressure2, PressMin, 0.001, InclFirstRow, WindDirection, HorPress))
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Sets InclFirstRow when the panel reaches the collection-wide minimum: by lowest Z for the
    ''' wall-like layer types, by lowest Y for roof, overhang and floor panels. Example: walls with
    ''' lowest Z of 0, 0 and 3 mark the first two. For wall-like layers the Fix flags are set at the
    ''' same time.
    ''' </summary>
    Private Sub DetermineFirstRowAndFixFlags(Panel As ClsPanel, Wall_Z_Min As Double, Roof_Y_Min As Double, ByRef InclFirstRow As Boolean, ByRef Fix_LwrLeft As Boolean, ByRef Fix_LwrRight As Boolean)

        If Panel.LayerType.In({"Wall", "Parapet", "Fascia", "Stilts", "Other"}) Then
            If IsEqual(Panel.Z_List.Min, Wall_Z_Min) Then InclFirstRow = True : Fix_LwrLeft = True : Fix_LwrRight = True
        ElseIf Panel.IsRoof OrElse Panel.IsOverhang OrElse Panel.IsFloor Then
            If IsEqual(Panel.Y_List.Min, Roof_Y_Min) Then InclFirstRow = True
        End If
    End Sub

    Public Sub Chg_Desc(NewDesc As String)
        For Each item As ClsPanel In Me
            item.Desc = NewDesc
        Next
    End Sub

    ''' <summary>
    ''' This takes a single grid location and divides it into two grids at Divide_Value.  The division is identified by a value (meters, feet)
    ''' and a direction (X, Y, Z).
    ''' </summary>
    Public Sub InsertPanel(WallOrRoof As String, Direction As String, Divide_Value As Double)
        ' For each panel at WallOrRoof that contains Divide_Value in Direction, finds the points
        ' where that value cuts its left and right edges, or the edges to the apex for triangles
        ' cut in Z. It then splits the panel there. Example: a trapezoid from z 0 to 10 cut at Z 4
        ' becomes 0 to 4 in place, and a new 4 to 10 panel is appended at the end. The loop bound
        ' is fixed at the starting count, so appended halves are not cut again.
        Dim i As Integer
        Dim PtA As New Point3D
        Dim PtB As New Point3D
        Dim n As ClsPanel
        Dim old As ClsPanel
        For i = 0 To MyBase.Count - 1
            old = Me(i)
            If old.Location = WallOrRoof And old.Contains_Value(Direction, Divide_Value) = True Then
                With old
                    Select Case Direction
                        Case "X" 'Interpolate to find Y, Z
                            PtA.X = Divide_Value : PtA.Y = Interpolate_LinLin(.PtLwrLeft.X, Divide_Value, .PtUprLeft.X, .PtLwrLeft.Y, .PtUprLeft.Y) : PtA.Z = Interpolate_LinLin(.PtLwrLeft.X, Divide_Value, .PtUprLeft.X, .PtLwrLeft.Z, .PtUprLeft.Z)
                            PtB.X = Divide_Value : PtB.Y = Interpolate_LinLin(.PtLwrRight.X, Divide_Value, .PtUprRight.X, .PtLwrRight.Y, .PtUprRight.Y) : PtB.Z = Interpolate_LinLin(.PtLwrRight.X, Divide_Value, .PtUprRight.X, .PtLwrRight.Z, .PtUprRight.Z)
                        Case "Y"
                            PtA.X = Interpolate_LinLin(.PtLwrLeft.Y, Divide_Value, .PtUprLeft.Y, .PtLwrLeft.X, .PtUprLeft.X) : PtA.Y = Divide_Value : PtA.Z = Interpolate_LinLin(.PtLwrLeft.Y, Divide_Value, .PtUprLeft.Y, .PtLwrLeft.Z, .PtUprLeft.Z)
                            PtB.X = Interpolate_LinLin(.PtLwrRight.Y, Divide_Value, .PtUprRight.Y, .PtLwrRight.X, .PtUprRight.X) : PtB.Y = Divide_Value : PtB.Z = Interpolate_LinLin(.PtLwrRight.Y, Divide_Value, .PtUprRight.Y, .PtLwrRight.Z, .PtUprRight.Z)
                        Case "Z"
                            If old.Shape = "Trapezoid" Then
                                PtA.X = Interpolate_LinLin(.PtLwrLeft.Z, Divide_Value, .PtUprLeft.Z, .PtLwrLeft.X, .PtUprLeft.X) : PtA.Y = Interpolate_LinLin(.PtLwrLeft.Z, Divide_Value, .PtUprLeft.Z, .PtLwrLeft.Y, .PtUprLeft.Y) : PtA.Z = Divide_Value
                                PtB.X = Interpolate_LinLin(.PtLwrRight.Z, Divide_Value, .PtUprRight.Z, .PtLwrRight.X, .PtUprRight.X) : PtB.Y = Interpolate_LinLin(.PtLwrRight.Z, Divide_Value, .PtUprRight.Z, .PtLwrRight.Y, .PtUprRight.Y) : PtB.Z = Divide_Value
                            Else 'Triangle
                                PtA.X = Interpolate_LinLin(.PtLwrLeft.Z, Divide_Value, .PtUpr.Z, .PtLwrLeft.X, .PtUpr.X) : PtA.Y = Interpolate_LinLin(.PtLwrLeft.Z, Divide_Value, .PtUpr.Z, .PtLwrLeft.Y, .PtUpr.Y) : PtA.Z = Divide_Value
                                PtB.X = Interpolate_LinLin(.PtLwrRight.Z, Divide_Value, .PtUpr.Z, .PtLwrRight.X, .PtUpr.X) : PtB.Y = Interpolate_LinLin(.PtLwrRight.Z, Divide_Value, .PtUpr.Z, .PtLwrRight.Y, .PtUpr.Y) : PtB.Z = Divide_Value
                            End If
                    End Select
                End With
                ' The clone becomes the part above the cut, with its lower corners moved to the
                ' cut.
                n = old.Clone
                If old.Shape = "Trapezoid" Then
                    n.PtLwrLeft = PtA : n.PtLwrRight = PtB
                Else
                    n.PtLwrLeft = PtA : n.PtLwrRight = PtB
                End If

                ' The original keeps its lower corners and takes the cut as its upper edge. The
                ' lower part of a triangle has four corners, so it is retyped as Trapezoid.
                If old.Shape = "Trapezoid" Then
                    old.PtUprLeft = PtA.Clone : old.PtUprRight = PtB.Clone
                Else
                    old.Shape = "Trapezoid"
                    old.PtUprLeft = PtA.Clone : old.PtUprRight = PtB.Clone
                End If

                MyBase.Add(n.Clone)
            End If
        Next

    End Sub

#End Region

#Region "Building Structure Support"

    ''' <summary>
    ''' Adds each panel's Solid that is not Nothing to an Eyeshot EntityList, with the panel's
    ''' LayerType as the layer argument. When the current structure is named Building and the
    ''' collection is not empty, it also adds that structure's dimension entities at TextSize.
    ''' </summary>
    Public Function Entities(TextSize As Double) As devDept.Eyeshot.EntityList
        Dim Temp As New devDept.Eyeshot.EntityList
        Using e = (From Panel1 In Me Where Panel1.Solid IsNot Nothing).GetEnumerator
            While e.MoveNext
                Temp.Add(e.Current.Solid, e.Current.LayerType)
            End While
        End Using
        If MainMenuGlobal.ASCE.Standard.Structures.CurrentItem.Name = "Building" AndAlso Me.Count > 0 Then
            Temp.AddRange(MainMenuGlobal.ASCE.Standard.Structure.DimensionsEntities(TextSize))
        End If
        Return Temp
    End Function

    Public Function Roof_Area() As Units.Area
        ' Sums Area over Roof and Overhang panels and reads the total as square feet for the
        ' Units.Area default.
        Dim RoofPanels = Me.Where(Function(x) x.MWFRSComponent.In({"Roof", "Overhang"}))
        Return New Units.Area(Me, Html.Subscript("A", "roof"), "Roof Area",, ,
                              NameOf(Roof_Area)) With {.SetDefaultValue = Units.Area.From.SquareFeet(RoofPanels.Sum(Function(panel) panel.Area)), .SetDefaultFeetMeters = True}
    End Function
#End Region

    ''' <summary>
    ''' Runs each panel's own orientation check in place.
    ''' </summary>
    Friend Sub Check_Orientation()
        Me.ForEach(Sub(panel) panel.Check_Orientation())
    End Sub

#Region "PointArrangement"
    Public Sub VerifyPointArrangement()
        For Each panel In Me
            panel.VerifyPointArrangement()
        Next
    End Sub

#End Region

#Region "GetPanels"
    ''' <summary>
    ''' For each Get panel, perform a find on the name of the member elements
    ''' </summary>
    Public Function Overhang_PosY() As ClsPanel_Collection
        ' These lookups call Find_Panels with Zmax 0, so each returns every panel at exactly that
        ' location, whatever its height.
        Return Find_Panels("OH_+Y")
    End Function
    Public Function Overhang_NegY() As ClsPanel_Collection
        Return Find_Panels("OH_-Y")
    End Function
    Public Function Overhang_PosX() As ClsPanel_Collection
        Return Find_Panels("OH_+X")
    End Function
    Public Function Overhang_NegX() As ClsPanel_Collection
        Return Find_Panels("OH_-X")
    End Function
    ''' <summary>
    ''' Corner overhangs exist under both axis orders, such as OH_+X-Y and OH_+Y-X, and
    ''' Add_Overhang_Hipped writes both. Each lookup matches only its own spelling.
    ''' </summary>
    Public Function Overhang_PosXNegY() As ClsPanel_Collection
        Return Find_Panels("OH_+X-Y")
    End Function
    Public Function Overhang_PosYNegX() As ClsPanel_Collection
        Return Find_Panels("OH_+Y-X")
    End Function
    Public Function Overhang_NegXNegY() As ClsPanel_Collection
        Return Find_Panels("OH_-X-Y")
    End Function
    Public Function Overhang_NegYNegX() As ClsPanel_Collection
        Return Find_Panels("OH_-Y-X")
    End Function
    Public Function Overhang_NegXPosY() As ClsPanel_Collection
        Return Find_Panels("OH_-X+Y")
    End Function
    Public Function Overhang_NegYPosX() As ClsPanel_Collection
        Return Find_Panels("OH_-Y+X")
    End Function
    Public Function Overhang_PosXPosY() As ClsPanel_Collection
        Return Find_Panels("OH_+X+Y")
    End Function

    Public Function Soffit_PosY() As ClsPanel_Collection
        Return Find_Panels("Soffit_+Y")
    End Function
    Public Function Soffit_NegY() As ClsPanel_Collection
        Return Find_Panels("Soffit_-Y")
    End Function

    Public Function Soffit_PosX() As ClsPanel_Collection
        Return Find_Panels("Soffit_+X")
    End Function
    Public Function Soffit_NegX() As ClsPanel_Collection
        Return Find_Panels("Soffit_-X")
    End Function

    Public Function Wall_PosY() As ClsPanel_Collection
        Return Find_Panels("Wall_+Y")
    End Function
    Public Function Wall_NegY() As ClsPanel_Collection
        Return Find_Panels("Wall_-Y")
    End Function
    Public Function Wall_PosX() As ClsPanel_Collection
        Return Find_Panels("Wall_+X")
    End Function
    Public Function Wall_NegX() As ClsPanel_Collection
        Return Find_Panels("Wall_-X")
    End Function

    Public Function Roof_PosY() As ClsPanel_Collection
        Return Find_Panels("Roof_+Y")
    End Function
    Public Function Roof_NegY() As ClsPanel_Collection
        Return Find_Panels("Roof_-Y")
    End Function
    Public Function Roof_PosX() As ClsPanel_Collection
        Return Find_Panels("Roof_+X")
    End Function
    Public Function Roof_NegX() As ClsPanel_Collection
        Return Find_Panels("Roof_-X")
    End Function

    Public Function Fascia_PosY() As ClsPanel_Collection
        Return Find_Panels("Fascia_+Y")
    End Function
    Public Function Fascia_NegY() As ClsPanel_Collection
        Return Find_Panels("Fascia_-Y")
    End Function
    Public Function Fascia_PosX() As ClsPanel_Collection
        Return Find_Panels("Fascia_+X")
    End Function
    Public Function Fascia_NegX() As ClsPanel_Collection
        Return Find_Panels("Fascia_-X")
    End Function

    Public Function Parapet_PosY() As ClsPanel_Collection
        Return Find_Panels("Parapet_+Y")
    End Function
    Public Function Parapet_NegY() As ClsPanel_Collection
        Return Find_Panels("Parapet_-Y")
    End Function
    Public Function Parapet_PosX() As ClsPanel_Collection
        Return Find_Panels("Parapet_+X")
    End Function
    Public Function Parapet_NegX() As ClsPanel_Collection
        Return Find_Panels("Parapet_-X")
    End Function

    Public Function Stilts_PosY() As ClsPanel_Collection
        ' Stilt locations are spelled Stilt_ even though the functions are named Stilts_.
        Return Find_Panels("Stilt_+Y")
    End Function
    Public Function Stilts_NegY() As ClsPanel_Collection
        Return Find_Panels("Stilt_-Y")
    End Function

    Public Function Stilts_PosX() As ClsPanel_Collection
        Return Find_Panels("Stilt_+X")
    End Function
    Public Function Stilts_NegX() As ClsPanel_Collection
        Return Find_Panels("Stilt_-X")
    End Function

#End Region

#Region "List"

    ''' <summary>
    ''' Flattens every panel's corners in collection order. Corners shared by neighbouring panels
    ''' appear once per panel.
    ''' </summary>
    Public Function List_Points3D() As List(Of Point3D)
        Return Me.SelectMany(Function(panel) panel.Points).ToList
    End Function

    Public Function List_X() As List(Of Double)
        Return Me.SelectMany(Function(panel) panel.X_List).ToList
    End Function
    Public Function List_Y() As List(Of Double)
        Return Me.SelectMany(Function(panel) panel.Y_List).ToList
    End Function
    Public Function List_Z() As List(Of Double)
        Return Me.SelectMany(Function(panel) panel.Z_List).ToList
    End Function

    Private Function Points() As List(Of Point3D)
        Return Me.SelectMany(Function(panel) panel.Points).ToList
    End Function

#End Region

#Region "Windwards and Other Methods"

    ''' <summary>
    ''' Among panels normal to the wind, returns the coordinate of the face the wind reaches first.
    ''' For wind toward +X that is the smallest X, toward -X the largest, and likewise for Y. Any
    ''' other vector, diagonals included, returns 0. Example: walls at x = -15 and 15 under +X wind
    ''' give -15. With no matching panel, First or Last raises an error.
    ''' </summary>
    Public Overloads Function WindwardDimension(WindVector As Vector3D) As Double
        With Me.Filtered(Function(x) x.IsNormalToWind(WindVector))
            Dim pts As List(Of Point3D) = .Points
            Select Case WindVector
                Case New Vector3D(1, 0, 0)
                    Return pts.OrderBy(Function(pt) pt.X).First.X
                Case New Vector3D(-1, 0, 0)
                    Return pts.OrderBy(Function(pt) pt.X).Last.X
                Case New Vector3D(0, 1, 0)
                    Return pts.OrderBy(Function(pt) pt.Y).First.Y
                Case New Vector3D(0, -1, 0)
                    Return pts.OrderBy(Function(pt) pt.Y).Last.Y
                Case Else
                    Return 0
            End Select
        End With
    End Function
    ''' <summary>
    ''' Opposite of WindwardDimension: the far face along the wind, giving 15 in the same example.
    ''' </summary>
    Public Overloads Function LeewardDimension(WindVector As Vector3D) As Double
        With Me.Filtered(Function(x) x.IsNormalToWind(WindVector))
            Dim pts As List(Of Point3D) = .Points
            Select Case WindVector
                Case New Vector3D(1, 0, 0)
                    Return pts.OrderBy(Function(pt) pt.X).Last.X
                Case New Vector3D(-1, 0, 0)
                    Return pts.OrderBy(Function(pt) pt.X).First.X
                Case New Vector3D(0, 1, 0)
                    Return pts.OrderBy(Function(pt) pt.Y).Last.Y
                Case New Vector3D(0, -1, 0)
                    Return pts.OrderBy(Function(pt) pt.Y).First.Y
                Case Else
                    Return 0
            End Select
        End With
    End Function
    ''' <summary>
    ''' Builds a ClsCp_Roof_Collection for one wind vector, with the caller's delegates doing the
    ''' value lookups. Roof or overhang panels that are parallel to the wind, or normal to it with a
    ''' slope under 10°, take the parallel-to-ridge lookup. The rest take two normal-to-ridge
    ''' values. Windward overhang bottoms and soffits then get the windward wall value.
    ''' </summary>
    Public Function Cp_Roof(WindVector As Vector3D, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection

        Dim RoofOverhangs As ClsPanel_Collection
        Cp_Roof = New ClsCp_Roof_Collection

        'Loop through roof first
        RoofOverhangs = FilterPanelsByMWFRSComponent({"Roof", "Overhang"})
        For Each Panel In RoofOverhangs
            Dim SlopeDeg As Double = Panel.SlopeRelativeToWind(WindVector).Degrees.Value
            ' Slopes within 0.01 of ±10° snap to exactly ±10 for the < 10 test and the lookups.
            ' Example: 9.995 becomes 10 and therefore takes the normal-to-ridge branch.
            If SlopeDeg.IsEqual(10, 1 / 100) Then SlopeDeg = 10
            If SlopeDeg.IsEqual(-10, 1 / 100) Then SlopeDeg = -10

            ' Each lookup receives a one-panel collection.
            Dim PanelColl As New ClsPanel_Collection : PanelColl.Add(Panel) : Dim pc = PanelColl
            If Panel.IsParallelToWind(WindVector) OrElse (Panel.IsNormalToWind(WindVector) AndAlso SlopeDeg.Abs < 10) Then
                Cp_Roof.Add(determineRoofCpParRidge(Panel.MWFRSComponent, Panel.MWFRSComponent, Panel.ReferenceID, pc), Panel.OverrideGCPi)
            Else
                Dim cp1, cp2 As Double
                ' A positive slope asks for WindwardMin and WindwardMax; zero or negative asks for
                ' Leeward twice. The SubLocation label comes separately from IsWindward, not from
                ' the slope sign.
                cp1 = determineRoofCpNormRidge(If(SlopeDeg > 0, "WindwardMin", "Leeward"), SlopeDeg, 0, 0)
                cp2 = determineRoofCpNormRidge(If(SlopeDeg > 0, "WindwardMax", "Leeward"), SlopeDeg, 0, 0)
                Dim SubLocation As String = $"{If(Panel.IsWindward(WindVector), "Windward", "Leeward")}"
                Cp_Roof.Add_Norm(Panel.MWFRSComponent, SubLocation, 0, 0, cp1, cp2, pc, Panel.OverrideGCPi, Panel.ReferenceID, False)
            End If
        Next

        'Loop through other walls (overhang and below roof walls)
        Dim OverhangBotWindulator = FilterPanelsByMWFRSComponent({"Overhang Bottom", "Wall", "Soffit"})
        ' Only windward overhang-bottom and soffit panels add entries. Wall panels and leeward
        ' ones in this set add none.
        For Each Panel In OverhangBotWindulator
            If Panel.IsOverhangBottom OrElse Panel.IsSoffit Then 'Overhang Bottom walls
                If Panel.IsWindward(WindVector) Then  'Variable dimension goes up the windward side of wall
                    Dim SubLocation As String = "Bottom"
                    ' The windward wall value is used for both the first and the second entry.
                    Cp_Roof.Add_Norm(Panel.MWFRSComponent, SubLocation, 0, 0, determineWallCpWindward().Value, determineWallCpWindward().Value, New ClsPanel_Collection From {Panel}, Panel.OverrideGCPi, Panel.ReferenceID, True)
                End If
            End If
        Next
    End Function
#End Region

#Region "Roof"
    ''' <summary>
    ''' Returns Z on the first panel, in collection order, whose IsPointUnderRoof holds, so
    ''' overlapping panels resolve by order; 0 when none does.
    ''' </summary>
    Public Function FindRoofZ(PointXY As Point2D) As Double
        For Each Panel In Me
            If Panel.IsPointUnderRoof(PointXY) Then Return Panel.GetZForPointXY(PointXY)
        Next
        Return 0
    End Function

    Public Function PanelAbove(Points2D As List(Of Point2D)) As ClsPanel
        ' Initialize default values
        Dim maxUnderPoints As Integer = 0
        ' Keeps the panel that covers the most points, and breaks ties by the smaller total
        ' distance from its uncovered points to its outline. Because the distance starts at 0 and
        ' a tie needs a strictly smaller value, a panel covering no points is never chosen. When
        ' no panel covers any point the result is Nothing. Example: A and B each cover 2 of 3
        ' points, with the third 1.5 from A and 0.4 from B, so B wins.
        Dim minTotalDistance As Double = 0
        Dim bestMatchingPanel As ClsPanel = Nothing

        ' Loop through each panel in the collection
        For Each panel In Me
            ' Initialize counters for the current panel
            Dim totalUnderPoints As Integer = 0
            Dim totalDistance As Double = 0

            ' Process each point for the current panel
            For Each pt In Points2D
                ' Check if the point is under the current panel
                If panel.IsPointUnderRoof(pt) Then
                    totalUnderPoints += 1
                Else
                    totalDistance += MinDistanceToClosedShape(panel.Points.ToListOfPoint2D, pt)
                End If
            Next

            ' Update the best matching panel if the current one is better (most under points or minimum distance)
            If totalUnderPoints > maxUnderPoints Then
                maxUnderPoints = totalUnderPoints
                minTotalDistance = totalDistance
                bestMatchingPanel = panel
            ElseIf totalUnderPoints = maxUnderPoints And totalDistance < minTotalDistance Then
                maxUnderPoints = totalUnderPoints
                minTotalDistance = totalDistance
                bestMatchingPanel = panel
            End If
        Next

        ' Return the panel that best matches the given list of points
        Return bestMatchingPanel
    End Function


    ''' <summary>
    ''' Calculates the distance from a point to the closest point on a closed shape.
    ''' </summary>
    ''' <param name="shape">The closed shape defined by a list of points.</param>
    ''' <param name="point">The point for which to find the closest point on the shape.</param>
    ''' <returns>The distance from the point to the closest point on the shape.</returns>
    Private Function MinDistanceToClosedShape(shape As List(Of Point2D), point As Point2D) As Double
        ' The modulo wraps the last point back to the first so the closing edge is measured. An
        ' empty shape returns Double.MaxValue.
        Dim minDistance As Double = Double.MaxValue

        For i As Integer = 0 To shape.Count - 1
            Dim p1 As Point2D = shape(i)
            Dim p2 As Point2D = shape((i + 1) Mod shape.Count)

            Dim distance As Double = DistanceToSegment(point, p1, p2)
            minDistance = Math.Min(minDistance, distance)
        Next

        Return minDistance
    End Function

    ''' <summary>
    ''' Calculates the distance from a point to a line segment.
    ''' </summary>
    ''' <param name="p">The point for which to find the closest point on the segment.</param>
    ''' <param name="p1">The start point of the line segment.</param>
    ''' <param name="p2">The end point of the line segment.</param>
    ''' <returns>The distance from the point to the closest point on the segment.</returns>
    Private Function DistanceToSegment(p As Point2D, p1 As Point2D, p2 As Point2D) As Double
        ' Projects p onto the segment's line, clamps the parameter to 0..1 and measures to that
        ' point. Example with segment (0,0)-(2,0): p (1,1) gives t 0.5, closest point (1,0),
        ' distance 1; p (3,1) gives t 1.5 clamped to 1, distance √2.
        Dim dx As Double = p2.X - p1.X
        Dim dy As Double = p2.Y - p1.Y

        If dx = 0 AndAlso dy = 0 Then
            ' If the two points are the same, calculate the distance from the point to the first point of the segment
            Return Math.Sqrt((p.X - p1.X) ^ 2 + (p.Y - p1.Y) ^ 2)
        End If

        ' Calculate the parameter (t) that represents the closest point on the line segment to the given point
        Dim t As Double = ((p.X - p1.X) * dx + (p.Y - p1.Y) * dy) / (dx * dx + dy * dy)

        ' Clamp t to the range [0, 1] to get the closest point on the segment
        t = Math.Max(0, Math.Min(1, t))

        ' Calculate the coordinates of the closest point on the segment
        Dim closestX As Double = p1.X + t * dx
        Dim closestY As Double = p1.Y + t * dy

        ' Calculate the distance between the given point and the closest point
        Return Math.Sqrt((p.X - closestX) ^ 2 + (p.Y - closestY) ^ 2)
    End Function


#End Region

#Region "Min Max"
    ''' <summary>
    ''' LINQ Min and Max over Doubles raise an error on an empty collection, so these need at least
    ''' one panel.
    ''' </summary>
    Public Function X_Min() As Double
        Return Me.Min(Function(Panel) Panel.X_min)
    End Function

    Public Function X_Max() As Double
        Return Me.Max(Function(Panel) Panel.X_max)
    End Function
    Public Function Y_Min() As Double
        Return Me.Min(Function(Panel) Panel.Y_min)
    End Function

    Public Function Y_Max() As Double
        Return Me.Max(Function(Panel) Panel.Y_max)
    End Function

#End Region

End Class
