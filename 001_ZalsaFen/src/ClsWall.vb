' Models the walls of a rectangular building as vertical outlines in plan coordinates and cuts
' each wall into triangle and trapezoid panels. A ClsWall holds a start and end point at ground
' level, a top height at each end, and optional intermediate top points (ClsWallDefinition)
' measured along the wall. PopulatePoints turns these into matching base and top point lists, and
' Panels walks consecutive pairs of those points. ClsWallCollection builds the four walls of a
' gabled box from length, width, eave and ridge heights, then merges all their panels into one
' collection.
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports ZalsaDex

''' <summary>
''' The base of every wall is at Z = 0, and every height stored here is the absolute Z of the top
''' edge.
''' </summary>
<Serializable()> Public Class ClsWall
    '===================================================
    '================ CLASS CONSTRUCTORS ===============
    '===================================================
#Region "CLASS CONSTRUCTORS"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Master Wall constructor (use case when there are 2 defined heights inside the wall)
    ''' </summary>
    Public Sub New(_StartPoint As Point2D, _EndPoint As Point2D, _StartHeight As Double, _EndHeight As Double, _StartOverhang As Double, _EndOverhang As Double, Optional _WallDefinitions As ClsWallDefinitionCollection = Nothing)
        StartPoint = _StartPoint
        EndPoint = _EndPoint
        Me.StartHeight = _StartHeight
        Me.EndHeight = _EndHeight
        Me.StartOverhang = _StartOverhang
        Me.EndOverhang = _EndOverhang
        Me.WallDefinitions = _WallDefinitions
    End Sub
    ''' <summary>
    ''' Master Wall constructor (use case when there are 2 defined heights inside the wall)
    ''' </summary>
    Public Sub New(_StartPoint As Point2D, DirectionVector As Vector2D, _WallLength As Double, _StartHeight As Double, _EndHeight As Double, _StartOverhang As Double, _EndOverhang As Double, Optional _WallDefinitions As ClsWallDefinitionCollection = Nothing)
        StartPoint = _StartPoint
        ' The direction is scaled to unit length so the end point lands exactly _WallLength from
        ' the start, whatever the vector's original magnitude.
        DirectionVector.Normalize()
        EndPoint = _StartPoint + _WallLength * DirectionVector
        Me.StartHeight = _StartHeight
        Me.EndHeight = _EndHeight
        Me.StartOverhang = _StartOverhang
        Me.EndOverhang = _EndOverhang
        Me.WallDefinitions = _WallDefinitions
    End Sub
    ''' <summary>
    ''' A single definition is stored only when the mid height differs from the start height or the
    ''' end height by more than 0.01; otherwise the top is treated as straight and WallDefinitions
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(_StartPoint As Point2D, DirectionVector As Vector2D, _WallLength As Double, _StartHeight As Double, _MidHeight As Double, _EndHeight As Double, _StartOverhang As Double, _EndOverhang As Double, Optional MidHeightDistFromStart As Double = 0)
        StartPoint = _StartPoint
        DirectionVector.Normalize()
        EndPoint = _StartPoint + _WallLength * DirectionVector
        Me.StartHeight = _StartHeight
        Me.EndHeight = _EndHeight
        Me.StartOverhang = _StartOverhang
        Me.EndOverhang = _EndOverhang
        ' EndPoint must already be assigned here because WallLength() reads it. A
        ' MidHeightDistFromStart of zero (within 0.0001) puts the peak at mid-length, so a 10-long
        ' wall gets its definition at 5.
        Me.WallDefinitions = If(Not IsEqual(_StartHeight, _MidHeight, 0.01) OrElse Not IsEqual(_EndHeight, _MidHeight, 0.01),
             New ClsWallDefinitionCollection From {New ClsWallDefinition(If(IsZero(MidHeightDistFromStart, 0.0001), WallLength() / 2, MidHeightDistFromStart), _MidHeight)}, Nothing)
    End Sub
    ''' <summary>
    ''' Same as the direction-based mid-height overload, but the end point is given directly.
    ''' </summary>
    Public Sub New(_StartPoint As Point2D, _EndPoint As Point2D, _StartHeight As Double, _MidHeight As Double, _EndHeight As Double, _StartOverhang As Double, _EndOverhang As Double, Optional MidHeightDistFromStart As Double = 0)
        StartPoint = _StartPoint
        EndPoint = _EndPoint
        Me.StartHeight = _StartHeight
        Me.EndHeight = _EndHeight
        Me.StartOverhang = _StartOverhang
        Me.EndOverhang = _EndOverhang
        Me.WallDefinitions = If(Not IsEqual(_StartHeight, _MidHeight, 0.01) OrElse Not IsEqual(_EndHeight, _MidHeight, 0.01),
             New ClsWallDefinitionCollection From {New ClsWallDefinition(If(IsZero(MidHeightDistFromStart, 0.0001), WallLength() / 2, MidHeightDistFromStart), _MidHeight)}, Nothing)
    End Sub
#End Region
    '===================================================
    '================ CLASS PROPERTIES =================
    '===================================================
#Region "CLASS PROPERTIES"
    Private Property StartPoint As Point2D
    Private Property EndPoint As Point2D
    Private Property StartHeight As Double
    Private Property EndHeight As Double
    Private Property StartOverhang As Double
    Private Property EndOverhang As Double
    ''' <summary>
    ''' PopulatePoints walks these in list order and does not sort them, so they must already run
    ''' from start to end by DistanceFromStart.
    ''' </summary>
    Private Property WallDefinitions As ClsWallDefinitionCollection
#End Region
    '===================================================
    '================ CLASS METHODS ====================
    '===================================================
#Region "CLASS METHODS"
    Private Function WallLength() As Double
        Return StartPoint.DistanceTo(EndPoint)
    End Function
    Private Function WallVector() As Vector2D
        Return New Vector2D(StartPoint, EndPoint)
    End Function
    ''' <summary>
    ''' Parallel lists filled by PopulatePoints: index k in each holds the same plan position, with
    ''' the base at Z = 0 and the top at that position's height.
    ''' </summary>
    Private ReadOnly BasePoints As New List(Of Point3D),
                     TopPoints As New List(Of Point3D)
    ''' <summary>
    ''' Produces n+2 points per list for n definitions: the start, then each definition, then the
    ''' end. Both lists are cleared first because they are reused on every Panels call.
    ''' </summary>
    Private Sub PopulatePoints()
        BasePoints.Clear()
        TopPoints.Clear()

        BasePoints.Add(New Point3D(StartPoint.X, StartPoint.Y, 0))
        TopPoints.Add(New Point3D(StartPoint.X, StartPoint.Y, 0 + StartHeight))

        If HasItems(WallDefinitions) Then
            For Each Def In WallDefinitions
                ' The definition is placed by its fraction of the wall length; a definition at 5
                ' on a 20-long wall gives 0.25 of the way from start to end.
                Dim IntPt = Interpolate_Pt2D(StartPoint, EndPoint, Def.DistanceFromStart / WallLength())
                BasePoints.Add(New Point3D(IntPt.X, IntPt.Y, 0))
                ' The height is added to the base Z of 0, so Def.Height is the absolute top
                ' elevation.
                TopPoints.Add(New Point3D(BasePoints.Last.X, BasePoints.Last.Y, BasePoints.Last.Z + Def.Height))
            Next
        End If

        BasePoints.Add(New Point3D(EndPoint.X, EndPoint.Y, 0))
        TopPoints.Add(New Point3D(EndPoint.X, EndPoint.Y, 0 + EndHeight))
    End Sub
    ''' <summary>
    ''' Names the wall by the building side it sits on. A wall running mostly along X is named by
    ''' the sign of its start Y; otherwise it is named by the sign of its start X. The wall from
    ''' (-L/2, -W/2) along X gives "Wall_-Y", and a start coordinate of exactly 0 counts as
    ''' negative.
    ''' </summary>
    Private Function WallLocation() As String
        Dim Vector = WallVector()
        If Abs(Vector.X) > Abs(Vector.Y) Then
            If StartPoint.Y > 0 Then
                Return "Wall_+Y"
            Else
                Return "Wall_-Y"
            End If
        Else
            If StartPoint.X > 0 Then
                Return "Wall_+X"
            Else
                Return "Wall_-X"
            End If
        End If
    End Function
    ''' <summary>
    ''' A segment whose two top heights are equal becomes one trapezoid. When the heights differ,
    ''' the segment is split at the lower height into a flat-bottomed triangle above and a trapezoid
    ''' below, so every trapezoid has a level top.
    ''' </summary>
    Public Function Panels(Optional MWFRSComponent As String = "Wall") As ClsPanel_Collection
        Dim PanelsList As New ClsPanel_Collection
        PopulatePoints()

        Dim WallVector = Me.WallVector()
        WallVector.Normalize()
        For i = 0 To BasePoints.Count - 2
            Dim Trianglei = TopPoints(i)
            Dim Triangleip1 = TopPoints(i + 1)
            ' Sloped example: tops at Z 3 and 5 give TriangleZ 3, a triangle from Z 3 up to the
            ' apex at the Z 5 top point, and a trapezoid from Z 0 up to Z 3.
            If IsNotEqual(Trianglei.Z, Triangleip1.Z) Then
                Dim TriangleZ = Min(Trianglei.Z, Triangleip1.Z)
                Dim TopPoint = If(Trianglei.Z > Triangleip1.Z, Trianglei, Triangleip1)

                ' Overhangs only widen a triangle's base. On the first segment the start overhang
                ' pushes the first corner back along the wall; on the last segment the end
                ' overhang pushes the second corner forward. With no definitions there is a single
                ' segment, so both apply; level-top segments ignore overhangs.
                Dim StartOverhangVector As Vector2D = If(i = 0, StartOverhang * -1 * WallVector, New Vector2D)
                Dim EndOverhangVector As Vector2D = If(i = BasePoints.Count - 2, EndOverhang * WallVector, New Vector2D)
                'Flat Triangle
                PanelsList.Add(New ClsPanel(WallLocation(), "Triangle", New Point3D(TopPoints(i).X + StartOverhangVector.X, TopPoints(i).Y + StartOverhangVector.Y, TriangleZ),
                                            New Point3D(TopPoints(i + 1).X + EndOverhangVector.X, TopPoints(i + 1).Y + EndOverhangVector.Y, TriangleZ), TopPoint) With {.MWFRSComponent = MWFRSComponent})

                'Cladding Trapezoid
                PanelsList.Add(New ClsPanel(WallLocation(), "Trapezoid", BasePoints(i), BasePoints(i + 1),
                                            New Point3D(TopPoints(i).X, TopPoints(i).Y, TriangleZ),
                                            New Point3D(TopPoints(i + 1).X, TopPoints(i + 1).Y, TriangleZ)) With {.MWFRSComponent = MWFRSComponent})


            Else
                PanelsList.Add(New ClsPanel(WallLocation(), "Trapezoid", BasePoints(i), BasePoints(i + 1), TopPoints(i), TopPoints(i + 1)) With {.MWFRSComponent = MWFRSComponent})
            End If
        Next

        ' Returns the collection's Consolidated result rather than the raw list.
        Return PanelsList.Consolidated
    End Function
#End Region

End Class
''' <summary>
''' Its main constructor lays out a gabled rectangular building centred on the origin.
''' </summary>
<Serializable()> Public Class ClsWallCollection
    Inherits List(Of ClsWall)
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Generate walls for enclosed or partially enclosed rectangular building
    ''' </summary>
    ''' <param name="L">building length</param>
    ''' <param name="W">building width</param>
    ''' <param name="EHt">Eave Height</param>
    ''' <param name="RHt">Ridge Height</param>
    Public Sub New(L As Double, W As Double, EHt As Double, RHt As Double, RidgeOffset As Double, Overhangs As ClsOverhang_Collection)
        ' Keeps the ridge strictly inside the width: an offset within 0.01 of ±W/2, or beyond it,
        ' is pulled to 0.1 inside. For example, W = 20 with RidgeOffset = 12 becomes 9.9.
        If IsGreaterThanOrEqual(RidgeOffset, W / 2, 0.01) Then
            RidgeOffset = W / 2 - 0.1
        End If

        If IsLessThanOrEqual(RidgeOffset, -W / 2, 0.01) Then
            RidgeOffset = -W / 2 + 0.1
        End If
        ' Side walls run along X at Y = ±W/2 with eave height at both ends. Their tops are level,
        ' so their overhang values produce no triangles.
        Me.Add(New ClsWall(New Point2D(-L / 2, -W / 2), Vector2D.AxisX, L, EHt, EHt, Overhangs.NegY.WidthSoffit, Overhangs.NegY.WidthSoffit))
        Me.Add(New ClsWall(New Point2D(-L / 2, W / 2), Vector2D.AxisX, L, EHt, EHt, Overhangs.PosY.WidthSoffit, Overhangs.PosY.WidthSoffit))

        ' Gable end walls run along Y from the -Y corner at X = ±L/2 and peak at RHt, W/2 +
        ' RidgeOffset from that corner. They take their start and end overhangs from the -Y and +Y
        ' eaves because they run from -Y to +Y. If RHt equals EHt within 0.01, these walls are
        ' flat.
        Me.Add(New ClsWall(New Point2D(-L / 2, -W / 2), Vector2D.AxisY, W, EHt, RHt, EHt, Overhangs.NegY.WidthSoffit, Overhangs.PosY.WidthSoffit, W / 2 + RidgeOffset))
        Me.Add(New ClsWall(New Point2D(L / 2, -W / 2), Vector2D.AxisY, W, EHt, RHt, EHt, Overhangs.NegY.WidthSoffit, Overhangs.PosY.WidthSoffit, W / 2 + RidgeOffset))

    End Sub
    ''' <summary>
    ''' Concatenates each wall's consolidated panels, then calls VerifyPointArrangement once on the
    ''' combined collection before returning it.
    ''' </summary>
    Public Function Panels(Optional MWFRSComponent As String = "Wall") As ClsPanel_Collection
        Dim PanelsList As New ClsPanel_Collection
        For Each Wall In Me
            PanelsList.AddRange(Wall.Panels(MWFRSComponent))
        Next
        PanelsList.VerifyPointArrangement()
        Return PanelsList
    End Function
End Class

''' <summary>
''' One intermediate top point: DistanceFromStart is measured along the wall from its start point,
''' and Height is the absolute top Z.
''' </summary>
<Serializable()> Public Class ClsWallDefinition
    Public Sub New()
    End Sub
    Public Sub New(_DistanceFromStart As Double, _Height As Double)
        With Me
            .DistanceFromStart = _DistanceFromStart
            .Height = _Height
        End With
    End Sub
    Public DistanceFromStart As Double,
           Height As Double

End Class
<Serializable()> Public Class ClsWallDefinitionCollection
    Inherits List(Of ClsWallDefinition)
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Shorthand that builds the definition from its two values.
    ''' </summary>
    Public Overloads Sub Add(_DistanceFromStart As Double, _Height As Double)
        MyBase.Add(New ClsWallDefinition(_DistanceFromStart, _Height))
    End Sub


End Class
