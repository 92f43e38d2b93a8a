Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaFen.ClsWindVB
Imports MathNet.Numerics.Statistics

<System.Serializable()>
Public Class ClsPanelGeometry
#Region "Properties"
  Private _ListPoints As New List(Of Point3D)
  Private Property ListPoints As List(Of Point3D)
    Get
      Return _ListPoints
    End Get
    Set(value As List(Of Point3D))
      _ListPoints = value
      'Update Midpoint
      Dim id = 0
      ' VectorMidPoint runs from the first point to the centroid and is refreshed only through
      ' this setter. An empty list throws here.
      VectorMidPoint = New Vector3D(_ListPoints(id), _ListPoints.MidPoint)
    End Set
  End Property
  Private VectorMidPoint As New Vector3D
#End Region
#Region "Initialize"
  ''' <summary>
  ''' After this constructor Panel is Nothing and ListPoints is empty, so the geometry methods
  ''' cannot run.
  ''' </summary>
  Public Sub New()
  End Sub
  Public Sub New(ByVal List_Points3D As List(Of Point3D), ByVal _WallOrRoof As String, ByVal _Panel As ClsPanel)
    ListPoints = List_Points3D
    WallOrRoof = _WallOrRoof
    Panel = _Panel
  End Sub
#End Region
#Region "Readonly"
  ''' <summary>
  ''' Because this is declared as Object, the .contains calls on it are resolved late-bound at run
  ''' time.
  ''' </summary>
  Private ReadOnly WallOrRoof As Object = ""
  Private ReadOnly Panel As ClsPanel
#End Region
#Region "Function"
#Region "Checks"
  ''' <summary>
  ''' Identification of the plane de panel : YZ, XZ, XY
  ''' </summary>
  Private ReadOnly Property Plane As String
    Get
      ' X is tested first, so a panel flat in both X and Y within 0.01 reports "YZ Plane".
      If ListDirection("X").Min.IsEqual(ListDirection("X").Max, 0.01) Then
        Return "YZ Plane"
      ElseIf ListDirection("Y").Min.IsEqual(ListDirection("Y").Max, 0.01) Then
        Return "XZ Plane"
      ElseIf ListDirection("Z").Min.IsEqual(ListDirection("Z").Max, 0.01) Then
        Return "XY Plane"
      End If
      ' A panel flat in no axis, such as a sloped roof, is reported as "Sloped Plane".
      Return "Sloped Plane"
    End Get
  End Property
#End Region
  Private ReadOnly Property ListVectors As IEnumerable(Of Vector3D)
    Get
      Dim cm = ListPoints.MidPoint
      Return From Pt As Point3D In ListPoints Select New Vector3D(cm, Pt)
    End Get
  End Property
  ''' <summary>
  ''' Find the index of the point in ListPoints with the smallest angle with FindTrapRefPoint.
  ''' </summary>
  ''' <param name="RefPoint">Reference Point3D. Returned index refers to ListPoints index.</param>
  ''' <returns>Index of the diagonal point. If the diagonal is not found (Geometry error), the function will return index 0</returns>
  Private Function DiagonalPointIndex(ByVal RefPoint As Point3D) As Integer
    Dim ListPointVectors As New List(Of Vector3D)
    For id = 0 To ListPoints.Count - 1
      If ListPoints(id) = RefPoint Then
        ' Nothing is kept as a placeholder so that indexes stay aligned with ListPoints.
        ListPointVectors.Add(Nothing)
      Else
        ListPointVectors.Add(New Vector3D(RefPoint, ListPoints(id)))
      End If
    Next
    Dim VectorDiagonal = New Vector3D(RefPoint, FindTrapRefPoint)
    ' This stays 0 if every point equals RefPoint.
    Dim Output As Integer
    ' The start value is larger than any angle, so the first real angle replaces it.
    Dim MinAngle = 9.0E+99
    For id = 0 To ListPointVectors.Count - 1
      If ListPointVectors(id) Is Nothing Then Continue For 'disregard RefPoint index
      Dim Angle = ValretroFunctions.AngleBetweenVectors(ListPointVectors(id), VectorDiagonal)
      If Angle < MinAngle Then
        MinAngle = Angle
        Output = id
      End If
    Next
    Return Output
  End Function
  ''' <summary>
  ''' Give the list of double value of a panel in function of the direction. (List Point X Values, Y Values or Z Values)
  ''' </summary>
  ''' <param name="Direction">"X", "Y" or "Z"</param>
  ''' <returns>List of Values</returns>
  Private Function ListDirection(ByVal Direction As String) As List(Of Double)
    Dim out As New List(Of Double)
    For id = 0 To ListPoints.Count - 1
      Select Case Direction
        Case "X"
          out.Add(ListPoints(id).X)
        Case "Y"
          out.Add(ListPoints(id).Y)
        Case "Z"
          out.Add(ListPoints(id).Z)
      End Select
    Next
    Return out
  End Function
  ''' <summary>
  ''' Find the lower X or Y of the panel. (For most of the cases, the lower right corner)
  ''' </summary>
  ''' <returns>Direction "X" or "Y"</returns>
  Public Function LowerRightDirection() As String
    Select Case Plane
      Case "XY Plane"
        Return DirectionWithSmallestDimension("X", "Y")
      Case "XZ Plane"
        Return DirectionWithSmallestDimension("X", "Z")
      Case "YZ Plane"
        Return DirectionWithSmallestDimension("Y", "Z")
      Case Else
        If WallOrRoof.contains("Roof") OrElse WallOrRoof.contains("OH") Then
          If UnitySign(VectorMidPoint.X).IsEqual(UnitySign(VectorMidPoint.Y), 0.01) Then
            Return "Y"
          Else
            Return "X"
          End If
        Else
          Return "Z"
        End If
    End Select
  End Function
  ''' <summary>
  ''' Return the Unity Sign of a value : 1 for positive, -1 for negative and 0 for 0.
  ''' </summary>
  ''' <param name="Value">Value to evalate</param>
  ''' <returns>1, -1 or 0</returns>
  Private Function UnitySign(ByVal Value As Double) As Double
    ' Values within 0.0001 of zero count as zero. For example, 0.00005 gives 0 and -3.2 gives -1.
    If Value.IsZero(0.0001) Then Return 0
    Return Value / Math.Abs(Value)
  End Function
  ''' <summary>
  ''' Find the index of a point in a list of vectors matching a Direction Vector. (List of Point Vectors must have the same Midpoint)
  ''' </summary>
  ''' <param name="DirectionVector">Direction Vector in which the function will find the matching Point vector</param>
  ''' <param name="PointVectors">List of Point Vectors</param>
  ''' <returns>Index of the Point Vector in the list</returns>
  Private Function FindPointIndex(ByVal DirectionVector As Vector3D, ByVal PointVectors As List(Of Vector3D), Optional ByVal IgnoreDirection As String = "") As Integer
    For Each PointVector In PointVectors
      Dim Matching = True
      ' Signs are -1, 0 or 1, so the 0.01 tolerance makes this an exact sign match. The ignored
      ' axis is the plane normal. For example, (-1, -1, 0) ignoring Z matches (-2.5, -0.7, 3).
      If IgnoreDirection <> "X" Then If Not UnitySign(DirectionVector.X).IsEqual(UnitySign(PointVector.X), 0.01) Then Matching = False
      If IgnoreDirection <> "Y" Then If Not UnitySign(DirectionVector.Y).IsEqual(UnitySign(PointVector.Y), 0.01) Then Matching = False
      If IgnoreDirection <> "Z" Then If Not UnitySign(DirectionVector.Z).IsEqual(UnitySign(PointVector.Z), 0.01) Then Matching = False
      If Matching Then Return PointVectors.IndexOf(PointVector)
    Next
    ' No match also returns 0, the same value as a match at index 0.
    Return 0
  End Function
  ''' <summary>
  ''' Give the biggest ForWhatDirection length of a panel. (Panel height, usually)
  ''' </summary>
  Private Function DirectionWithLargestDimension(ByVal Direction1 As String, ByVal Direction2 As String,
                                Optional ByVal Direction3 As String = Nothing) As String
    ' Extents come from Panel's bounds, not from ListPoints. Any name other than "X" or "Y" is
    ' measured as Z.
    Dim Dimension1 As Double = If(Direction1 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction1 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    Dim Dimension2 As Double = If(Direction2 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction2 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    Dim Dimension3 As Double = If(Direction3 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction3 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    If Direction3 Is Nothing Then
      ' On a tie the first direction wins. In the three-way case, a tie between Dimension1 and
      ' Dimension3 goes to Direction3.
      If Dimension1 >= Dimension2 Then Return Direction1 Else Return Direction2
    Else
      If Dimension1 >= Dimension2 Then
        If Dimension1 > Dimension3 Then Return Direction1 Else Return Direction3
      Else
        If Dimension2 > Dimension3 Then Return Direction2 Else Return Direction3
      End If
    End If
  End Function
  Private Function DirectionWithSmallestDimension(ByVal Direction1 As String, ByVal Direction2 As String,
                                Optional ByVal Direction3 As String = Nothing) As String
    Dim Dimension1 As Double = If(Direction1 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction1 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    Dim Dimension2 As Double = If(Direction2 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction2 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    Dim Dimension3 As Double = If(Direction3 = "X", Math.Abs(Panel.X_max - Panel.X_min), If(Direction3 = "Y", Math.Abs(Panel.Y_max - Panel.Y_min), Math.Abs(Panel.Z_max - Panel.Z_min)))
    If Direction3 Is Nothing Then
      ' On a two-way tie Direction2 is returned. In the three-way case, ties favour the earlier
      ' direction.
      If Dimension1 < Dimension2 Then Return Direction1 Else Return Direction2
    Else
      If Dimension1 <= Dimension2 Then
        If Dimension1 <= Dimension3 Then Return Direction1 Else Return Direction3
      Else
        If Dimension2 <= Dimension3 Then Return Direction2 Else Return Direction3
      End If
    End If
  End Function
#End Region
#Region "CheckFunction"
  ''' <summary>
  ''' Verify if the panel description is a bottom surface.
  ''' </summary>
  ''' <returns>True if the panel description is "Bot" or "Soffit". False otherwise</returns>
  Public Function IsBottom() As Boolean
    ' The match is case-insensitive on the whole description.
    Return Panel.Desc.ToUpper.In({"SOFFIT", "BOT"})
  End Function
#End Region
#Region "TrapezoidSpecific"
  ''' <summary>
  ''' Find a point, on a non perfect rectangle panel, which if the intersection of the two diagonals.
  ''' </summary>
  ''' <returns>The Reference point</returns>
  Private Function FindTrapRefPoint() As Point3D
    ' At least four points are required, and only the first four are used.
    Dim pt0 = ListPoints(0)
    Dim pt1 = ListPoints(1)
    Dim pt2 = ListPoints(2)
    Dim pt3 = ListPoints(3)
    ' The three ways of pairing four points are tried in this order, and the first pairing whose
    ' lines meet at one point wins. For a rectangle listed 0-1-2-3, sides 0-1 and 2-3 are
    ' parallel, so pair 0-2/1-3 gives the centre.
    For Each segmentpair In {(New Segment3D(pt0, pt1), New Segment3D(pt2, pt3)),
                                   (New Segment3D(pt0, pt2), New Segment3D(pt1, pt3)),
                                   (New Segment3D(pt0, pt3), New Segment3D(pt1, pt2))}
      Dim output = GetIntersection(segmentpair.Item1, segmentpair.Item2)
      If output IsNot Nothing Then Return output
    Next
    ' This runs when no pairing meets at a single point, because the lines are parallel or skew.
    Return ListPoints.MidPoint
  End Function
  ''' <summary>
  ''' Find the Point of intersection of two Segment3D. (Line to Line intersection)
  ''' </summary>
  ''' <param name="LineA">Segment3D. Since a line has infinite length, when a segment cross it's trajectory, this function will give a Point3D.</param>
  ''' <param name="LineB">Segment3D. Since a line has infinite length, when a segment cross it's trajectory, this function will give a Point3D.</param>
  ''' <returns>Point of intersection. If lines don't cross one another, the function will return Nothing.</returns>
  Private Function GetIntersection(ByVal LineA As Segment3D, ByVal LineB As Segment3D) As Point3D
    Try
      Dim Pt1, Pt2 As New Point3D
      If Segment3D.Intersection(LineA, LineB, False, Pt1, Pt2) Then
        ' Both closest points must compare equal, so skew lines that never touch give Nothing.
        If Pt1 = Pt2 Then
          Return Pt1
        End If
      End If
    Catch ex As System.Exception
    End Try
    Return Nothing
  End Function
#End Region
#Region "Sorting the List Point3D porperly"
#Region "Find"
  ''' <summary>
  ''' Find the index of the point in ListPoints
  ''' </summary>
  ''' <returns>Index of the lower left corner</returns>
  Public Function FindTrueLowerLeftIndex() As Integer
    If ListPoints.Count = 3 Then
      Dim vectors As New List(Of Vector3D)
      Dim distances As New List(Of Double)
      Dim xPlane, yPlane, zPlane As Boolean
      Dim xLength, yLength, zLength As Double
      For id = 0 To 2
        Dim newVector
        If id < 2 Then
          newVector = New Vector3D(ListPoints(id), ListPoints(id + 1))
        Else 'id=2
          newVector = New Vector3D(ListPoints(2), ListPoints(0))
        End If
        ' Not binds only to the first test. An edge counts as lying along an axis when exactly
        ' that component is non-zero and the other two are exactly zero, with no tolerance.
        If Not newVector.X = 0 AndAlso newVector.Y = 0 AndAlso newVector.Z = 0 Then
          xPlane = True
          xLength = newVector.Length
        ElseIf Not newVector.Y = 0 AndAlso newVector.X = 0 AndAlso newVector.Z = 0 Then
          yPlane = True
          yLength = newVector.Length
        ElseIf Not newVector.Z = 0 AndAlso newVector.X = 0 AndAlso newVector.Y = 0 Then
          zPlane = True
          zLength = newVector.Length
        End If
        vectors.Add(newVector)
        distances.Add(newVector.Length)
      Next
      Dim Direction As String
      Dim tempVector As Vector3D
      ' The longest axis-aligned edge decides Direction. Ties go to X over Y or Z, and to Y over
      ' Z.
      If xPlane Then
        If yPlane Then
          If xLength >= yLength Then
            Direction = "X"
          Else
            Direction = "Y"
          End If
        ElseIf zPlane Then
          If xLength >= zLength Then
            Direction = "X"
          Else
            Direction = "Z"
          End If
        Else
          Direction = "X"
        End If
      ElseIf yPlane Then
        If zPlane Then
          If yLength >= zLength Then
            Direction = "Y"
          Else
            Direction = "Z"
          End If
        Else
          Direction = "Y"
        End If
      Else 'It seem impossible to be here except if 3 points are align
        ' This uses the longest edge and its largest signed component. For example, edge (-5, 2,
        ' 1) gives "Y".
        tempVector = vectors(distances.IndexOf(distances.Max))
        Dim maxValue = Math.Max(tempVector.X, Math.Max(tempVector.Y, tempVector.Z))
        Direction = If(tempVector.X.IsEqual(maxValue, 0.01), "X", If(tempVector.Y.IsEqual(maxValue, 0.01), "Y", "Z"))
      End If
      ' The sign of the centroid's coordinate normal to the plane tells which side of the origin
      ' the panel is on, and that flips whether the min or the max end is taken. For example, an
      ' XZ panel at Y = 10 with an X edge returns the max-X end.
      Dim RefVector As New Vector3D(Point3D.Origin, ListPoints.MidPoint)
      Select Case Plane
        Case "XY Plane"
          Select Case Direction
            Case "X"
              If RefVector.Z > 0 Then
                Return FindLinePointIndex("X", False)
              Else
                Return FindLinePointIndex("X", True)
              End If
            Case Else
              If RefVector.Z > 0 Then
                Return FindLinePointIndex("Y", True)
              Else
                Return FindLinePointIndex("Y", False)
              End If
          End Select
        Case "XZ Plane"
          Select Case Direction
            Case "X"
              If RefVector.Y > 0 Then
                Return FindLinePointIndex("X", True)
              Else
                Return FindLinePointIndex("X", False)
              End If
            Case Else
              If RefVector.Y > 0 Then
                Return FindLinePointIndex("Z", False)
              Else
                Return FindLinePointIndex("Z", True)
              End If
          End Select
        Case "YZ Plane"
          Select Case Direction
            Case "Y"
              If RefVector.X > 0 Then
                Return FindLinePointIndex("Y", False)
              Else
                Return FindLinePointIndex("Y", True)
              End If
            Case Else
              If RefVector.X > 0 Then
                Return FindLinePointIndex("Z", True)
              Else
                Return FindLinePointIndex("Z", False)
              End If
          End Select
        Case Else
          Select Case Direction
            Case "Y"
              If RefVector.Z < 0 Then
                ' IndexOf returns the first point holding that extreme value.
                Return ListDirection("Y").IndexOf(ListDirection("Y").Min)
              Else
                Return ListDirection("Y").IndexOf(ListDirection("Y").Max)
              End If
            Case "Z"
              If RefVector.Z < 0 Then
                Return ListDirection("Z").IndexOf(ListDirection("Z").Min)
              Else
                Return ListDirection("Z").IndexOf(ListDirection("Z").Max)
              End If
            Case Else
              If RefVector.Z < 0 Then
                Return ListDirection("X").IndexOf(ListDirection("X").Min)
              Else
                Return ListDirection("X").IndexOf(ListDirection("X").Max)
              End If
          End Select
      End Select
    Else
      Dim vectors As New List(Of Vector3D)
      ' Each corner's vector from the diagonal intersection points into one quadrant, and
      ' FindPointIndex picks the corner in the wanted quadrant.
      Dim RefPoint = FindTrapRefPoint()
      For Each pt As Point3D In ListPoints
        vectors.Add(New Vector3D(RefPoint, pt))
      Next
      Select Case Plane
        Case "XY Plane"
          ' The side is judged from the first point's Z, not from the centroid, and bottom
          ' surfaces use the other pattern.
          If ListPoints(0).Z > 0 AndAlso Not IsBottom() Then
            Select Case DirectionWithLargestDimension("X", "Y")
              Case "X"
                Return FindPointIndex(New Vector3D(-1, -1, 0), vectors, "Z")
              Case Else
                Return FindPointIndex(New Vector3D(-1, 1, 0), vectors, "Z")
            End Select
          Else
            Select Case DirectionWithLargestDimension("X", "Y")
              Case "X"
                Return FindPointIndex(New Vector3D(1, -1, 0), vectors, "Z")
              Case Else
                Return FindPointIndex(New Vector3D(-1, -1, 0), vectors, "Z")
            End Select
          End If
        Case "XZ Plane"
          If ListPoints(0).Y > 0 Then
            Select Case DirectionWithLargestDimension("X", "Z")
              Case "X"
                Return FindPointIndex(New Vector3D(1, 0, -1), vectors, "Y")
              Case Else
                Return FindPointIndex(New Vector3D(-1, 0, -1), vectors, "Y")
            End Select
          Else
            Select Case DirectionWithLargestDimension("X", "Z")
              Case "X"
                Return FindPointIndex(New Vector3D(-1, 0, -1), vectors, "Y")
              Case Else
                Return FindPointIndex(New Vector3D(-1, 0, 1), vectors, "Y")
            End Select
          End If
        Case "YZ Plane"
          If ListPoints(0).X > 0 Then
            Select Case DirectionWithLargestDimension("Y", "Z")
              Case "Y"
                Return FindPointIndex(New Vector3D(0, -1, -1), vectors, "X")
              Case Else
                Return FindPointIndex(New Vector3D(0, -1, 1), vectors, "X")
            End Select
          Else
            Select Case DirectionWithLargestDimension("Y", "Z")
              Case "Y"
                Return FindPointIndex(New Vector3D(0, 1, -1), vectors, "X")
              Case Else
                Return FindPointIndex(New Vector3D(0, -1, -1), vectors, "X")
            End Select
          End If
        Case Else
          If IsBottom() Then
            Select Case DirectionWithLargestDimension("X", "Y", "Z")
              Case "X"
                Return FindPointIndex(New Vector3D(-1, 1, 0), vectors, "Z")
              Case "Y"
                Return FindPointIndex(New Vector3D(-1, -1, 0), vectors, "Z")
              Case Else
                Return FindPointIndex(New Vector3D(1, -1, 1), vectors, "Z")
            End Select
          Else
            Select Case DirectionWithLargestDimension("X", "Y", "Z")
              Case "X"
                Return FindPointIndex(New Vector3D(-1, -1, 0), vectors, "Z")
              Case "Y"
                Return FindPointIndex(New Vector3D(-1, 1, 0), vectors, "Z")
              Case Else
                Return FindPointIndex(New Vector3D(-1, 1, 1), vectors, "Z")
            End Select
          End If
      End Select
    End If
  End Function
  ''' <summary>
  ''' Find the index of two point in a line (Line in Direction "X", "Y" or "Z") and return the index of the Max or Min value.
  ''' </summary>
  ''' <param name="Direction">"X", "Y" or "Z"</param>
  ''' <param name="Max">If False, function will return the index of the Min value point between the two points.</param>
  ''' <returns>Index of the point with the Min or Max value.</returns>
  Private Function FindLinePointIndex(ByVal Direction As String, ByVal Max As Boolean) As Integer
    ' This is for triangles only: edges are 0-1, 1-2 and 2-0. It returns the chosen end of the
    ' first edge lying exactly along Direction, or 0 if no edge does.
    For id = 0 To 2
      Dim pt1 = ListPoints(id)
      Dim Id2 As Integer
      If id < 2 Then
        Id2 = id + 1
      Else
        Id2 = 0
      End If
      Dim pt2 = ListPoints(Id2)
      Dim vector As New Vector3D(pt1, pt2)
      If Direction = "X" AndAlso Not vector.X = 0 AndAlso vector.Y = 0 AndAlso vector.Z = 0 Then
        If Max Then
          If pt1.X > pt2.X Then
            Return id
          Else
            Return Id2
          End If
        Else
          If pt1.X < pt2.X Then
            Return id
          Else
            Return Id2
          End If
        End If
      ElseIf Direction = "Y" AndAlso Not vector.Y = 0 AndAlso vector.X = 0 AndAlso vector.Z = 0 Then
        If Max Then
          If pt1.Y > pt2.Y Then
            Return id
          Else
            Return Id2
          End If
        Else
          If pt1.Y < pt2.Y Then
            Return id
          Else
            Return Id2
          End If
        End If
      ElseIf Direction = "Z" AndAlso Not vector.Z = 0 AndAlso
        vector.X = 0 AndAlso vector.Y = 0 Then
        If Max Then
          If pt1.Z > pt2.Z Then
            Return id
          Else
            Return Id2
          End If
        Else
          If pt1.Z < pt2.Z Then
            Return id
          Else
            Return Id2
          End If
        End If
      End If
    Next
    Return 0
  End Function
#End Region
#Region "Clockwise Sort"
  ''' <summary>
  ''' Sort the list points with specific method
  ''' </summary>
  ''' <returns>Clockwise Sort List Point 3D</returns>
  Public Function ClockWisePoints() As List(Of Point3D)
    Dim LowerLeftIndex As Integer = 0
    If ListPoints.Count = 3 Then
      Dim V1 As New Vector3D(ListPoints(0), ListPoints.MidPoint)
      Dim V2 As New Vector3D(ListPoints(0), ListPoints(1))
      ' The cross product's component along the plane normal gives the winding. Its sign test is
      ' flipped when the centroid lies on the negative side of the origin.
      Dim Cross = Vector3D.Cross(V1, V2)
      Dim RefVector As New Vector3D(Point3D.Origin, ListPoints.MidPoint)
      Dim Check As Boolean
      Select Case Plane
        Case "YZ Plane"
          Check = If(RefVector.X > 0, Cross.X >= 0, Cross.X < 0)
        Case "XZ Plane"
          Check = If(RefVector.Y > 0, Cross.Y >= 0, Cross.Y < 0)
        Case Else
          Check = If(RefVector.Z > 0, Cross.Z >= 0, Cross.Z < 0)
      End Select
      ' The kept order returns the internal list itself, not a copy. The other order swaps points
      ' 1 and 2, so point 0 always comes first.
      If Check Then Return ListPoints Else Return New List(Of Point3D) From {ListPoints(0), ListPoints(2), ListPoints(1)}
    Else
      ' The diagonal corner is the one whose direction from point 0 is closest in angle to the
      ' line from point 0 to the diagonal intersection.
      Dim IndexDiagonalPoint = DiagonalPointIndex(_ListPoints(LowerLeftIndex))
      Dim RemainingPointsIndex As New List(Of Integer)
      Dim RemainingPointsDistances As New List(Of Double)
      For id = 0 To ListPoints.Count - 1
        ' The start corner is always ListPoints(0); FindTrueLowerLeftIndex is not called here, so
        ' the list must already begin at the intended lower-left corner.
        If id = IndexDiagonalPoint OrElse id = LowerLeftIndex Then Continue For
        RemainingPointsIndex.Add(id)
        ' The axis comes from the smallest in-plane dimension of Panel.
        Select Case LowerRightDirection()
          Case "X"
            RemainingPointsDistances.Add(ListPoints(id).X - ListPoints(LowerLeftIndex).X)
          Case "Y"
            RemainingPointsDistances.Add(ListPoints(id).Y - ListPoints(LowerLeftIndex).Y)
          Case Else
            RemainingPointsDistances.Add(ListPoints(id).Z - ListPoints(LowerLeftIndex).Z)
        End Select
      Next
      ' The offsets are signed distances from point 0 along the panel's smallest in-plane axis.
      ' The corner at the smallest offset, within 0.01, is taken as lower right.
      Dim minDistance As Double = Statistics.Minimum(RemainingPointsDistances)
      Dim LowerRightIndex, UpperRightIndex As Integer
      For id = 0 To RemainingPointsDistances.Count - 1
        If RemainingPointsDistances(id).IsEqual(minDistance, 0.01) Then
          ' Index 0 is skipped in the loop above, so a LowerRightIndex of zero means it is still
          ' unset. When both remaining offsets tie within 0.01, the first becomes lower right and
          ' the second upper right.
          If LowerRightIndex.IsNotZero Then
            UpperRightIndex = RemainingPointsIndex(id)
          Else
            LowerRightIndex = RemainingPointsIndex(id)
          End If
        Else
          UpperRightIndex = RemainingPointsIndex(id)
        End If
      Next
      ' The order is lower-left, upper-right, diagonal, lower-right. For example, with corners 0,
      ' 1, 2, 3, diagonal 2 and offsets 0 for point 1 and 4 for point 3, the result is {0, 3, 2,
      ' 1}.
      Return New List(Of Point3D) From {ListPoints(LowerLeftIndex), ListPoints(UpperRightIndex), ListPoints(IndexDiagonalPoint), ListPoints(LowerRightIndex)}
    End If
  End Function
#End Region
#End Region
End Class
