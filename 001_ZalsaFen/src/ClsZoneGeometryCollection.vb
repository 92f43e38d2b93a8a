' Holds the zone polygons of a roof or wall for a component-and-cladding drawing, builds them from
' point lists or rectangles, and turns them into Eyeshot entities with dimension chains and notes.
' The Add overloads create ClsZoneGeometry items and set their Parent to this collection; the
' rectangle overloads may instead split the shape into triangles or two half-rings, which go back
' through the point-list overload. Entities filters the zones by roof location, pushes the flatten
' flag to them, gathers each zone's entities, then appends roof and wall dimensions. Both
' dimension methods collect the distinct X and Y coordinates of the zone outlines and draw one
' dimension between each consecutive pair, reading building sizes from the shared ASCE object.
' NoteY is instance state that EntitiesDimensionsRoof resets and each AddNote call then advances,
' so notes stack only when called in that order.
Imports devDept.Geometry
Imports ZalsaDex

<Serializable> Public Class ClsZoneGeometryCollection
	Inherits List(Of ClsZoneGeometry)

	''' <summary>
	''' Backing field for FlattenRoof; the setter copies the value to the zones present at that
	''' moment, so zones added later keep their own setting.
	''' </summary>
	Private _FlattenRoof As Boolean
	Public Property FlattenRoof As Boolean
		Get
			Return _FlattenRoof
		End Get
		Set(value As Boolean)
			_FlattenRoof = value
			For Each _ClsZoneGeometry In Me
				_ClsZoneGeometry.FlattenRoof = value
			Next
		End Set
	End Property

	''' <summary>
	''' Assigns Parent to this collection so each zone links back to it; the other overloads,
	''' MirrorAboutX/Y and SplitGeometryByLines all add through here or set Parent the same way.
	''' </summary>
	Public Overloads Sub Add(ZoneGeometry As ClsZoneGeometry)
		'This sub adds a new ClsZoneGeometry to the collection
		ZoneGeometry.Parent = Me
		If ZoneGeometry IsNot Nothing Then _
			MyBase.Add(ZoneGeometry)
	End Sub

	''' <summary>
	''' Nothing is added when HasItems is false for the outer curve. SplitAlongXAxis defaults to
	''' True here but to False in the overload with a hole.
	''' </summary>
	Public Overloads Sub Add(Zone As String, _OuterCurve As List(Of Point2D), Optional SplitAlongXAxis As Boolean = True)
		'This sub adds a new ClsZoneGeometry (with no hole) to the collection
		If _OuterCurve.HasItems Then _
			MyBase.Add(New ClsZoneGeometry(Zone, _OuterCurve, SplitAlongXAxis) With {.Parent = Me})
	End Sub

	Public Overloads Sub Add(Zone As String, _OuterCurve As List(Of Point2D), _InnerCurve As List(Of Point2D), Optional SplitAlongXAxis As Boolean = False)
		'This sub adds a new ClsZoneGeometry (with a hole) to the collection
		If _OuterCurve.HasItems Then _
			MyBase.Add(New ClsZoneGeometry(Zone, _OuterCurve, _InnerCurve, SplitAlongXAxis) With {.Parent = Me})
	End Sub

	Public Overloads Sub Add(Zone As String, RectangleX As Double, RectangleY As Double, ReferencePoint As Point2D, Optional ReferencePointType As ReferencePointTypes = ReferencePointTypes.Center, Optional SplitAlongDiagonal As Boolean = False, Optional SplitAlongXAxis As Boolean = True)
		'This sub adds a new ClsZoneGeometry (with no hole) to the collection (Rectangle)
		Dim _ClsZoneGeometry = New ClsZoneGeometry(Zone, RectangleX, RectangleY, ReferencePoint, ReferencePointType) With {.Parent = Me}
		' Set after construction because the rectangle constructor used above takes no split flag.
		_ClsZoneGeometry.SplitAlongXAxis = SplitAlongXAxis
		' Pt1 to Pt4 are the bottom-left, top-right, bottom-right and top-left corners. The signs
		' of Pt1.X and the bottom edge Y choose the diagonal. When the rectangle lies in one
		' quadrant, the diagonal starts at the corner nearest the origin. A value of exactly
		' zero counts as positive. Example: 10 x 4 centered at (20,
		' 10) gives triangles (15,8),(15,12),(25,12) and (15,8),(25,8),(25,12). The object built
		' above is not added on this path.
		If SplitAlongDiagonal Then
			'the rectangle is splitted along diagonal to avoid overlaping curves in the polyline created by Eyeshot

			Dim RectCenter As Point2D = _ClsZoneGeometry.RectangleCenterPoint(RectangleX, RectangleY, ReferencePoint, ReferencePointType)
			Dim Pt1 As Point2D = RectCenter + New Point2D(-RectangleX / 2, -RectangleY / 2)
			Dim Pt2 As Point2D = RectCenter + New Point2D(RectangleX / 2, RectangleY / 2)
			Dim Pt3 As Point2D = RectCenter + New Point2D(RectangleX / 2, -RectangleY / 2)
			Dim Pt4 As Point2D = RectCenter + New Point2D(-RectangleX / 2, RectangleY / 2)

			If Pt1.X >= 0 AndAlso Pt1.Y >= 0 Then
				' Each triangle goes through the point-list overload with SplitAlongXAxis forced
				' to True, whatever value was passed in.
				Add(Zone, New List(Of Point2D) From {Pt1, Pt4, Pt2}, True)
				Add(Zone, New List(Of Point2D) From {Pt1, Pt3, Pt2}, True)
			ElseIf Pt1.X >= 0 AndAlso Pt3.Y < 0 Then
				Add(Zone, New List(Of Point2D) From {Pt4, Pt2, Pt3}, True)
				Add(Zone, New List(Of Point2D) From {Pt4, Pt1, Pt3}, True)
			ElseIf Pt1.X < 0 AndAlso Pt3.Y >= 0 Then
				Add(Zone, New List(Of Point2D) From {Pt3, Pt1, Pt4}, True)
				Add(Zone, New List(Of Point2D) From {Pt3, Pt2, Pt4}, True)
			ElseIf Pt1.X < 0 AndAlso Pt3.Y < 0 Then
				Add(Zone, New List(Of Point2D) From {Pt2, Pt3, Pt1}, True)
				Add(Zone, New List(Of Point2D) From {Pt2, Pt4, Pt1}, True)
			End If
		Else
			Add(_ClsZoneGeometry)
		End If
	End Sub

	Public Overloads Sub Add(Zone As String, OuterRectangleX As Double, OuterRectangleY As Double, OuterReferencePoint As Point2D,
													 InnerRectangleX As Double, InnerRectangleY As Double, InnerReferencePoint As Point2D,
														Optional ReferencePointType As ReferencePointTypes = ReferencePointTypes.Center,
														Optional SplitAlongXAxis As Boolean = True)

		'This sub adds a new ClsZoneGeometry (with a hole) to the collection (Rectangle)

		Dim _ClsZoneGeometry = New ClsZoneGeometry
		' The new empty geometry only serves to call RectangleCenterPoint for both rectangles; it
		' is never added.
		Dim OuterRectCenter As Point2D = _ClsZoneGeometry.RectangleCenterPoint(OuterRectangleX, OuterRectangleY, OuterReferencePoint, ReferencePointType)
		Dim InnerRectCenter As Point2D = _ClsZoneGeometry.RectangleCenterPoint(InnerRectangleX, InnerRectangleY, InnerReferencePoint, ReferencePointType)
		If SplitAlongXAxis Then
			' Subtracting the negated half-sizes makes dPtInnerNeg the top-right corner,
			' dPtInnerPosPos the top-left, dPtExternalPos the bottom-left and dPtExternalNeg the
			' bottom-right, with dPtInner0Neg and dPtOuter0Pos the right and left midpoints; the
			' inner set follows the same pattern.
			Dim dPtInnerNeg As Point2D = OuterRectCenter - New Point2D(-OuterRectangleX / 2, -OuterRectangleY / 2)   'outer negative point
			Dim dPtInnerPosPos As Point2D = OuterRectCenter - New Point2D(+OuterRectangleX / 2, -OuterRectangleY / 2)  'outer positive point
			Dim dPtExternalPos As Point2D = OuterRectCenter - New Point2D(+OuterRectangleX / 2, +OuterRectangleY / 2)   'outer positive point
			Dim dPtExternalNeg As Point2D = OuterRectCenter - New Point2D(-OuterRectangleX / 2, +OuterRectangleY / 2)   'outer negative point
			Dim dPtInner0Neg As Point2D = OuterRectCenter - New Point2D(-OuterRectangleX / 2, 0.0)
			Dim dPtOuter0Pos As Point2D = OuterRectCenter - New Point2D(+OuterRectangleX / 2, 0.0)

			Dim dIntNeg As Point2D = InnerRectCenter - New Point2D(-InnerRectangleX / 2, -InnerRectangleY / 2)  'inner negative point
			Dim dIntPosPos As Point2D = InnerRectCenter - New Point2D(+InnerRectangleX / 2, -InnerRectangleY / 2)  'inner positive point
			Dim dIntPos As Point2D = InnerRectCenter - New Point2D(+InnerRectangleX / 2, +InnerRectangleY / 2)  'inner positive point
			Dim dIntNegPos As Point2D = InnerRectCenter - New Point2D(-InnerRectangleX / 2, +InnerRectangleY / 2)  'inner negative point
			Dim dInt0Neg As Point2D = InnerRectCenter - New Point2D(-InnerRectangleX / 2, 0.0)
			Dim dInt0Pos As Point2D = InnerRectCenter - New Point2D(+InnerRectangleX / 2, 0.0)

			'=============================================================================================
			Dim dPtCurve_1 As New List(Of Point2D) From {dPtInner0Neg, dPtExternalNeg, dPtExternalPos, dPtOuter0Pos, dInt0Pos, dIntPos, dIntNegPos, dInt0Neg, dPtInner0Neg}
			Dim dPtCurve_2 As New List(Of Point2D) From {dPtOuter0Pos, dPtInnerPosPos, dPtInnerNeg, dPtInner0Neg, dInt0Neg, dIntNeg, dIntPosPos, dInt0Pos, dPtOuter0Pos}
			' The hole is cut along the horizontal line through each center into a lower and an
			' upper ring, each added without an inner curve. Example: outer 20 x 10 and inner 10 x
			' 4, both centered at (0,0), give the lower ring
			' (10,0),(10,-5),(-10,-5),(-10,0),(-5,0),(-5,-2),(5,-2),(5,0),(10,0).
			Add(Zone, dPtCurve_1, True)
			Add(Zone, dPtCurve_2, True)
		Else
			' Without the split, one geometry keeps both rectangles, and the constructor receives
			' SplitAlongXAxis, which is False on this branch.
			Add(New ClsZoneGeometry(Zone, OuterRectangleX, OuterRectangleY, OuterReferencePoint, InnerRectangleX, InnerRectangleY, InnerReferencePoint, ReferencePointType, SplitAlongXAxis) With {.Parent = Me})
		End If
	End Sub

	''' <summary>
	''' Returns two names, zone &amp; "_OH" and zone &amp; "_OHS", for each zone whose Region2D
	''' overlaps any overhang panel region. The HashSet merges zones that share a name. Example: a
	''' zone "2" that overlaps one panel yields "2_OH" and "2_OHS". With no panel list, the result
	''' is empty.
	''' </summary>
	Public Function ApplicableOverhangZones() As IEnumerable(Of String)
		Dim Set_Result As New HashSet(Of String)()
		Dim Roof_OHPanels = ASCE?.Building?.CurrentRoofType?.OHPanels()
		If Roof_OHPanels Is Nothing Then Return Enumerable.Empty(Of String)()

		For Each _ClsZoneGeometry In Me
			Dim Zone = _ClsZoneGeometry.Zone
			For Each _ClsPanel In Roof_OHPanels
				If _ClsZoneGeometry.Region2D.IsOverlappingRegion(_ClsPanel.RegionPanel) Then
					Set_Result.Add(Zone)
					' One overlapping panel is enough, so the remaining panels are skipped.
					Exit For
				End If
			Next
		Next
		Return Set_Result.SelectMany(Function(z) {z & "_OH", z & "_OHS"}).ToList
	End Function
	''' <summary>
	''' Gives 0 when any link in the chain is Nothing, through GetValueOrDefault.
	''' </summary>
	Private Function RidgeOffset() As Double
		Return (ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RidgeOffset.Feet.Value).GetValueOrDefault
	End Function
	''' <summary>
	''' Returns this same collection unchanged; both dimension methods take their zones from it.
	''' </summary>
	Private Function SplitAlongXAxis() As ClsZoneGeometryCollection
		Return Me
	End Function

	Public Function Entities(Optional RoofLocation As String = Nothing) As DevDept.Eyeshot.EntityList
		Try
			Dim EntityList As New DevDept.Eyeshot.EntityList
			' Setting FlattenRoof on the Filtered result pushes the flag to each zone in it before
			' its entities are built. The dimension methods below read the whole collection, not
			' just the filtered zones.
			Dim _ClsZoneGeometryCollection = Me.Filtered(Function(x) x.Included(RoofLocation))
			_ClsZoneGeometryCollection.FlattenRoof = IsRoofFlattened()
			For Each _ClsZoneGeometry In _ClsZoneGeometryCollection
				Dim Index = IndexOf(_ClsZoneGeometry)
				EntityList.AddRange(_ClsZoneGeometry.Entities())
			Next


			EntityList.AddRange(EntitiesDimensionsRoof(RoofLocation))
			EntityList.AddRange(EntitiesDimensionsWall(RoofLocation))
			Return EntityList
		Catch ex As Exception
			' Any exception is logged and an empty list is returned, so one failure drops all zone
			' graphics and dimensions together.
			ValretroLog.ValretroLogAppend($"C&C Graphics (Exception): {ex.Message}", False)
			If Valretro_ApplicationInfo.IsValretroMasterUser Then
				ValretroBox.Show($"C&C Graphics (Exception): {ex.Message}")
			End If
			Return New DevDept.Eyeshot.EntityList
		End Try
	End Function
	''' <summary>
	''' Gives True for any Hipped or Arched roof under any standard, and for a Gabled roof with a
	''' slope of at most 7 degrees under the two newer standard names in the second test. Example: a
	''' Gabled roof at 5 degrees gives True under "ASCE 7-16" and False under "ASCE 7-10".
	''' </summary>
	Private Function IsRoofFlattened() As Boolean
		If ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In("Hipped") Then Return True
		If ASCE?.StandardName?.In("ASCE 7-16", "ASCE 7-22") AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In("Hipped", "Gabled") AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType.SlopeCC().Degrees <= 7 Then Return True
		If ASCE?.StandardName?.In("ASCE 7-16") AndAlso ASCE?.CCSettings?.CCType = "Ch 30 Pt 2" AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In("Hipped") AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.SlopeCC().Degrees <= 7 Then Return True
		If ASCE?.StandardName?.In("ASCE 7-10") AndAlso ASCE?.CCSettings?.CCType = "Ch 30 Pt 4" AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In("Hipped") AndAlso ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.SlopeCC().Degrees < 10 Then Return True
		If ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName.In("Arched") Then Return True
		Return False
	End Function
	Private Function EntitiesDimensionsRoof(Optional RoofLocation As String = Nothing) As DevDept.Eyeshot.EntityList
		Dim EntityList As New DevDept.Eyeshot.EntityList
		Try
			Dim RoofDimension As Double
			Dim MyTrans As ClsEntityTransformation
			Dim Nb As Integer
			Dim LineToCalculate As List(Of Point2D)
			Dim ListX As List(Of Double)
			Dim ListY As Object

			'---------------------------------------------------------
			'Ridge dimensions
			'---------------------------------------------------------

			Dim _ClsZoneGeometryCollection = SplitAlongXAxis()

			LineToCalculate = New List(Of Point2D)
			For Each _ClsZoneGeometry In _ClsZoneGeometryCollection
				' Roof dimensions skip zones "4" and "5"; the wall method takes only those two.
				If Not _ClsZoneGeometry.Zone.In("4", "5") Then
					LineToCalculate.AddRange(_ClsZoneGeometry.OuterCurve)
					If _ClsZoneGeometry.InnerCurve IsNot Nothing Then LineToCalculate.AddRange(_ClsZoneGeometry.InnerCurve)
				End If
			Next
			' Only X values at or left of 0, in ascending order, are kept. Adding 0 at the end
			' keeps that order, so the chain stops at the center line. Example: outline X values
			' -30, -20, -10, 10 give -30, -20, -10, 0 and three 10-unit dimensions.
			ListX = LineToCalculate.Where(Function(p) p.X <= 0).Select(Function(p) p.X).Distinct().OrderBy(Function(x) x).ToList

			If Not ListX.Contains(0.0#) Then ListX.Add(0.0#)
			' "Roof -Y" keeps Y values at or below the ridge offset. A custom roof with the same
			' figures keeps every Y and gets no ridge point. Any other case keeps Y values at or
			' above the ridge offset. The ridge offset is added so the chain ends or starts at the ridge.
			If RoofLocation = "Roof -Y" Then
				ListY = LineToCalculate.Where(Function(p) p.Y <= RidgeOffset()).Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
				' Every kept Y is at or below the ridge offset, so appending the ridge keeps the
				' list ascending.
				If Not ListY.Contains(RidgeOffset()) Then ListY.Add(RidgeOffset())
			Else
				If ASCE?.Standard?.ActiveBuilding?.CurrentRoofType.IsCustomRoof AndAlso Not ASCE.CCSettings.IsCustomRoofWithDifferentFigures Then
					ListY = LineToCalculate.Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
				Else
					ListY = LineToCalculate.Where(Function(p) p.Y >= RidgeOffset()).Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
					' Every kept Y is at or above the ridge offset, so inserting it at the front
					' keeps the list ascending.
					If Not ListY.Contains(RidgeOffset()) Then ListY.Insert(0, RidgeOffset())
				End If
			End If


			MyTrans = New ClsEntityTransformation
			Nb = 0
			' Nb walks both lists in step, so successive dimensions take offset factors 1, 1.5, 2,
			' 2.5, 2, 1.5, 1 and the EList flag passed to DimensionHorizontal.Create.
			Dim EList = {False, False, False, False, True, True, True}.ToList
			Dim DimList = {1.0, 1.5, 2.0, 2.5, 2.0, 1.5, 1.0}.ToList
			' One eighth of the smaller roof side. Example: Xroof 80 and Yroof 40 give 5, so
			' offsets run -5, -7.5, -10, -12.5, then back down.
			RoofDimension = 0.25 * {XRoof(), YRoof()}.Min / 2
			For i = 0 To ListX.Count - 2
				Dim A = ListX(i)
				Dim B = ListX(i + 1)
				' Dir of -1 for "Roof +Y" moves the baseline to the +Y edge and flips the sign of
				' the offset.
				Dim Dir = If(RoofLocation = "Roof +Y", -1, 1)

				Dim Y0 As Double = -YRoof() / 2 * Dir
				Dim len = Math.Abs(A - B)

				EntityList.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(A, Y0, EHt()), New Point3D(B, Y0, EHt()), len, PublicUnits.Unit.Length.Ft_m_3places, "", MyTrans, 1.0, -RoofDimension * DimList(Nb) * Dir, EList(Nb), True, False, True), "Roof Dimensions")
				' Wraps back to the first entry after the seventh dimension, so the pattern
				' repeats along long chains.
				If Nb = EList.Count - 1 Then Nb = 0 Else Nb += 1
			Next

			Nb = 0
			EList = {False, False, False, False, False, False, False}.ToList
			' Y dimensions grow outward from factor 2 in steps of 0.6, up to 5.6, and sit on the
			' left roof edge at -XRoof/2.
			Dim dRidgOffset As Double = 2
			DimList = {dRidgOffset, dRidgOffset + 0.6, dRidgOffset + 1.2, dRidgOffset + 1.8, dRidgOffset + 2.4, dRidgOffset + 3, dRidgOffset + 3.6}.ToList
			RoofDimension = 0.25 * {XRoof(), YRoof()}.Min / 2
			For i = 0 To ListY.Count - 2
				Dim A = ListY(i)
				Dim B = ListY(i + 1)
				Dim X0 As Double = -XRoof() / 2
				Dim len = Math.Abs(A - B)
				EntityList.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(X0, A, EHt()), New Point3D(X0, B, EHt()), len, PublicUnits.Unit.Length.Ft_m_3places, "", MyTrans, 1.0, -RoofDimension * DimList(Nb), EList(Nb), True, True, True), "Roof Dimensions")
				If Nb = EList.Count - 1 Then Nb = 0 Else Nb += 1
			Next


			' Reset on each call: notes start at Y = -YRoof * NoteY. Example: YRoof 40, not "Roof
			' +Y", gives the first note at -30; NoteY then grows by 0.05, so the next note sits at
			' -32.
			NoteY = If(RoofLocation = "Roof +Y", 0.1, 1 * 3 / 4)
			If IsRoofFlattened() Then EntityList.AddRange(AddNote("Roof is represented as a flat roof for simplification"))
			If ASCE?.Building?.IsParapet Then EntityList.AddRange(AddNote($"Building shown without parapet, Refer to Calculations for Parapet Pressures"))
			If ASCE.CCSettings.IsCustomRoofWithDifferentFigures Then EntityList.AddRange(AddNote($"Custom Roof with different Figures governing each half, only {RoofLocation} is currently shown."))
		Catch ex As Exception
			' On failure the list returns whatever dimensions were added before the exception; the
			' flagged user also reaches Stop.
			ValretroLog.ValretroLogAppend($"C&C Roof Dimensions (Exception): {ex.Message}", False)
			If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
		End Try

		Return EntityList
	End Function
	Private Function EntitiesDimensionsWall(Optional RoofLocation As String = Nothing) As DevDept.Eyeshot.EntityList
		Dim EntityList As New DevDept.Eyeshot.EntityList
		Try
			Dim WallDimension As Double
			Dim MyTrans As ClsEntityTransformation
			Dim Nb As Integer
			Dim LineToCalculate As List(Of Point2D)

			' A floor location gets no wall dimensions.
			If IsFloor() Then Return EntityList

			Dim _ClsZoneGeometryCollection = SplitAlongXAxis()

			LineToCalculate = New List(Of Point2D)
			For Each _ClsZoneGeometry In _ClsZoneGeometryCollection
				If _ClsZoneGeometry.Zone.In("4", "5") Then
					LineToCalculate.AddRange(_ClsZoneGeometry.OuterCurve)
					If _ClsZoneGeometry.InnerCurve IsNot Nothing Then LineToCalculate.AddRange(_ClsZoneGeometry.InnerCurve)
				End If
			Next

			' Kept X values are at or right of 0, in descending order, so appending 0 ends the
			' chain at the center, mirroring the roof chain on the other side.
			Dim ListX As List(Of Double) = LineToCalculate.Where(Function(p) p.X >= 0).Select(Function(p) p.X).Distinct().OrderByDescending(Function(x) x).ToList

			If Not ListX.Contains(0.0#) Then ListX.Add(0.0#)
			Dim ListY As Object
			If RoofLocation = "Roof -Y" Then
				ListY = LineToCalculate.Where(Function(p) p.Y <= RidgeOffset()).Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
			ElseIf ASCE.Building.CurrentRoofType.IsCustomRoof AndAlso Not ASCE.CCSettings.IsCustomRoofWithDifferentFigures Then
				ListY = LineToCalculate.Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
			Else
				ListY = LineToCalculate.Where(Function(p) p.Y >= RidgeOffset()).Select(Function(p) p.Y).Distinct().OrderBy(Function(x) x).ToList
			End If
			' In the "at or above" branches the ridge can be smaller than every kept value, so the
			' Sort on the next line restores ascending order after appending it.
			If Not ListY.Contains(RidgeOffset()) Then ListY.Add(RidgeOffset())
			ListY.Sort()


			MyTrans = New ClsEntityTransformation
			' Walls use the building length and width rather than the roof extents; each value
			' falls back to 0 when it is missing.
			Dim BuildingLength = (ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.L.Feet.Value).GetValueOrDefault
			Dim BuildingWidth = (ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.W.Feet.Value).GetValueOrDefault
			Nb = 0
			Dim EList = {False, False, False, False, True, True, True}.ToList
			Dim DimList = {1.0, 1.5, 2.0, 2.5, 2.0, 1.5, 1.0}.ToList
			' Uses 0.45 of half the smaller plan size. Example: L 60 and W 40 give 9.
			WallDimension = 0.45 * {BuildingLength, BuildingWidth}.Min / 2

			For i = 0 To ListX.Count - 2
				Dim A = ListX(i)
				Dim B = ListX(i + 1)
				Dim Dir = If(RoofLocation = "Roof +Y", -1, 1)

				Dim Y0 As Double = -BuildingWidth / 2 * Dir
				Dim len = Math.Abs(A - B)

				' Wall dimensions are drawn at Z = 0, while roof dimensions sit at EHt.
				EntityList.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(A, Y0, 0.0), New Point3D(B, Y0, 0.0), len, PublicUnits.Unit.Length.Ft_m_3places, "", MyTrans, 1.0, -WallDimension * DimList(Nb) * Dir, EList(Nb), True, False, True), "Wall Dimensions")
				If Nb = EList.Count - 1 Then Nb = 0 Else Nb += 1
			Next

			Nb = 0

			For i = 0 To ListY.Count - 2
				Dim A = ListY(i)
				Dim B = ListY(i + 1)
				' Vertical wall dimensions sit on the right side at +L/2, with a positive offset,
				' opposite to the roof chain on the left.
				Dim X0 As Double = BuildingLength / 2

				Dim len = Math.Abs(A - B)
				EntityList.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(X0, A, 0.0), New Point3D(X0, B, 0.0), len, PublicUnits.Unit.Length.Ft_m_3places, "", MyTrans, 1.0, WallDimension * DimList(Nb), EList(Nb), True, True, True), "Wall Dimensions")
				If Nb = EList.Count - 1 Then Nb = 0 Else Nb += 1
			Next

		Catch ex As Exception
			ValretroLog.ValretroLogAppend($"C&C Wall Dimensions (Exception): {ex.Message}", False)
			If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
		End Try

		Return EntityList
	End Function

	Sub New()
	End Sub

	''' <summary>
	''' Uses the base List AddRange, which does not go through the Add overload, so the Parent of
	''' these zones is not changed.
	''' </summary>
	Sub New(zoneList As IEnumerable(Of ClsZoneGeometry))
		MyBase.New
		AddRange(zoneList)
	End Sub

	''' <summary>
	''' Floor dimensions lie at Z = 0; otherwise the height is EHt plus Helev in feet, and it
	''' becomes 0 when either value is missing.
	''' </summary>
	Private Function EHt() As Double
		If IsFloor() Then
			Return 0.0#
		Else
			Return (ASCE?.Building?.EHt + ASCE?.Building?.Helev.Feet.Value).GetValueOrDefault
		End If
	End Function

	Private Function XRoof() As Double
		Return (ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.Xroof.Feet.Value).GetValueOrDefault
	End Function
	Private Function YRoof() As Double
		Return (ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.Yroof.Feet.Value).GetValueOrDefault
	End Function
	''' <summary>
	''' Vertical position factor for the next note, shared between EntitiesDimensionsRoof and
	''' AddNote.
	''' </summary>
	Dim NoteY As Double = 1
	Private Function AddNote(Note As String) As DevDept.Eyeshot.EntityList
		Dim NewEntityList As New DevDept.Eyeshot.EntityList

		Dim UnitText As New DevDept.Eyeshot.Entities.Text(Plane.XY, Note, 1, DevDept.Eyeshot.Entities.Text.alignmentType.MiddleCenter) With {
				.InsertionPoint = New Point3D(0, -YRoof() * NoteY, 0)
			}

		NewEntityList.Add(UnitText, "Roof Dimensions")
		' Each note pushes the next one down by an eighth of one percent of YRoof, as a fraction
		' of YRoof.
		NoteY += 0.125 * (YRoof() / 100)
		Return NewEntityList
	End Function

	Public Sub MirrorAboutX(Optional PreviousNumberOfEntries As Integer = 0, Optional YValue As Double = 0.0#)
		' With 0, every zone is mirrored; otherwise only the last PreviousNumberOfEntries zones
		' are. The loop bound is fixed when the loop starts, so the copies it appends are not
		' mirrored again. Example: 6 zones with a value of 2 mirror items 4 and 5, ending with 8
		' zones.
		Dim Index As Integer = If(PreviousNumberOfEntries = 0, 0, Count - PreviousNumberOfEntries)
		For i = Index To Count - 1
			Add(Item(i).MirrorAboutX(YValue))
		Next
	End Sub

	Public Sub MirrorAboutY(Optional PreviousNumberOfEntries As Integer = 0, Optional XValue As Double = 0.0#)
		Dim Index As Integer = If(PreviousNumberOfEntries = 0, 0, Count - PreviousNumberOfEntries)
		For i = Index To Count - 1
			Add(Item(i).MirrorAboutY(XValue))
		Next
	End Sub


	''' <summary>
	''' Split Geometry around overhang ( Not yet implemented as it is not working)
	''' </summary>
	''' <returns></returns>
	Public Function SplitGeometryAtOverhang() As ClsZoneGeometryCollection
		Return Me
	End Function
	''' <summary>
	''' Split the zone geometry along lines
	''' </summary>
	''' <param name="Lines">List of lines used to split geometry</param>
	''' <returns></returns>
	Public Function SplitGeometryByLines(Lines As List(Of Line2D)) As ClsZoneGeometryCollection
		' Each line is applied to the pieces cut by the earlier lines, and the last pieces are
		' collected. Zones "4" and "5" pass through unchanged, and Add sets their Parent to NewList.
		Dim NewList As New ClsZoneGeometryCollection
		For Each _ClsZoneGeometry In Me
			If _ClsZoneGeometry.Zone.NotIn("4", "5") Then
				Dim Pieces As New List(Of ClsZoneGeometry) From {_ClsZoneGeometry}
				For Each _Line2D In Lines
					Dim Index = IndexOf(_ClsZoneGeometry)
					' Every current piece is cut by this line and the results are flattened, so
					' each line can increase the piece count.
					Pieces = Pieces.SelectMany(Function(Piece) Piece.SplitGeometryByLine(_Line2D)).ToList
				Next
				NewList.AddRange(Pieces)
			Else
				NewList.Add(_ClsZoneGeometry)
			End If
		Next
		Return NewList
	End Function

	''' <summary>
	''' Builds four lines inset from the roof edges by each side's overhang width. Example: Xroof
	''' 60, Yroof 40 and a NegY width of 2 give the line from (-30, -18) to (30, -18).
	''' </summary>
	Private Shared Function LinesOverhang() As List(Of Line2D)
		Dim dOHNeg = ASCE?.Building?.Overhangs?.NegY()?.Width
		Dim dOHPos = ASCE?.Building?.Overhangs?.PosY?.Width
		Dim dOHLeft = ASCE?.Building?.Overhangs?.NegX?.Width
		Dim dOHRight = ASCE?.Building?.Overhangs?.PosX?.Width
		Dim dXRoof = ASCE?.Building?.CurrentRoofType?.Xroof()?.Feet.Value
		Dim dYRoof = ASCE?.Building?.CurrentRoofType?.Yroof?.Feet.Value

		Dim _Lines = New List(Of Line2D) From {
			New Line2D(-dXRoof / 2, -dYRoof / 2 + dOHNeg, dXRoof / 2, -dYRoof / 2 + dOHNeg),
			New Line2D(-dXRoof / 2, dYRoof / 2 - dOHPos, dXRoof / 2, dYRoof / 2 - dOHPos),
			New Line2D(-dXRoof / 2 + dOHLeft, -dYRoof / 2, -dXRoof / 2 + dOHLeft, dYRoof / 2),
			New Line2D(dXRoof / 2 - dOHRight, -dYRoof / 2, dXRoof / 2 - dOHRight, dYRoof / 2)
		}
		Return _Lines
	End Function

	Public Sub OverrideZ(Z As Double)
		For Each _Geometry In Me
			' Applies only to the zones present now.
			_Geometry.OverrideZ = Z
		Next
	End Sub


	''' <summary>
	''' The floor location changes EHt to 0 and turns off the wall dimensions.
	''' </summary>
	Private Function IsFloor() As Boolean
		Return ASCE?.CCSettings?.CCLocation = "Floor"
	End Function

	''' <summary>
	''' Calls Move(X, Y) on every outer-curve point and on every inner-curve point where an inner
	''' curve exists.
	''' </summary>
	Public Sub MoveCurves(X As Double, Y As Double)
		For Each _ClsZoneGeometry In Me
			For i = 0 To _ClsZoneGeometry.OuterCurve.Count - 1
				_ClsZoneGeometry.OuterCurve(i).Move(X, Y)
			Next
			If _ClsZoneGeometry.InnerCurve IsNot Nothing Then
				For i = 0 To _ClsZoneGeometry.InnerCurve.Count - 1
					_ClsZoneGeometry.InnerCurve(i).Move(X, Y)
				Next
			End If
		Next
	End Sub

End Class
