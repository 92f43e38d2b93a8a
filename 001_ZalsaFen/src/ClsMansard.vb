' Models a mansard roof on a rectangular building centred at the origin: x runs over the length L
' and y over the width W. A flat top of width F_W sits at height RHt between two slopes that fall
' to the eaves along the ±Y walls. Panels assembles overhang, wall and roof panels into one
' collection and then passes it to PanelsElevated. The constructor's defaults shape the geometry:
' a 50 by 100 ft plan, eave 20 ft, top 25 ft, flat top 10 ft.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Units
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities

<Serializable>
Public Class ClsMansard
	Inherits EnclosedRoofTypeBase
	Implements IUserInput




	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' The order of this array sets the order of the input groups, and Help builds its page
			' from the same list.
			Return (New Object() {
				HelpButtonUI,
				UIEntriesSlope,
				UIEntriesDims,
				F_W,
				UIEntriesOH,
				UIEntriesParapet,
				UIEntriesPartialEncl,
				UIEntriesHtRA,
				UIEntriesElevated
				}).IEntries
		End Get
	End Property


	''' <inheritdoc/>
	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
		Get
			Return HelpBuilder.Standard(UIEntries, "Mansard Roof", "Mansard Roof", "", "The Mansard roof has a flat section on top with sloped roof on the perimeter.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property


	''' <inheritdoc/>
	Public Overrides Sub Validate()
		ValidateAllRoofTypes()
	End Sub


	''' <summary>
	''' Building width perpendicular to Ridge
	''' </summary>
	''' <returns></returns>
	Public Overrides Property W As Length

	''' <inheritdoc/>
	Public Overrides Function HtWall(WindDirection As String) As Double
		' Any direction other than the exact string "Parallel to Ridge" takes the eave height, so
		' a misspelled direction also falls back to Eht.
		If WindDirection <> "Parallel to Ridge" Then Return Eht Else Return RHt
	End Function

	''' <inheritdoc/>
	Public Sub New()
		' The tooltip text depends on RoofTypeName: for "MultiGabled" or "Stepped" the width is
		' described as calculated. The field is enabled only when IsMulti is false.
		W = New Length(Me, NameOf(W), "Building Width", "", PublicConst.Sign.Positive, NameOf(W)) With {.Col0Color = Brushes.LightCyan, .SetToolTip = Function(x As EnclosedRoofTypeBase) If(x.RoofTypeName.In({"MultiGabled", "Stepped"}), "The overall width of the building including all modules which is automatically calculated.", "Enter the width of the building, if there is a roof with a ridge then the width is the length perpendicular to the ridge."), .SetEnable = Function(x As EnclosedRoofTypeBase) Not x.IsMulti, .SetDefaultFeetMeters = True}
		Header = "Mansard Roof"
		RoofTypeName = "Mansard"
		Overhangs = New ClsOverhang_Collection("Mansard")
		WidthSlopeTypeSelected = 3
		F_W_Validate = True
		W.Feet.Value = 50
		L.Feet.Value = 100
		_Eht = 20
		_RHt = 25
		F_W.Feet.Value = 10
		_Pitch = 1
		_Htman = 0
		_RAman = 0
		DisableValidation = False
	End Sub

	''' <inheritdoc/>
	Public Overrides Sub FileIO(prefix As String)
		FileIOAllRoofTypes(prefix)
	End Sub

	''' <summary>
	''' Builds eight overhang strips. Two corner pieces and one strip at each X end close the gap
	''' between the eave line (y = ±W/2 plus the Y overhang) and the flat top edge (y = ±F_W/2) at
	''' RHt. The last two strips run along the ±Y eaves.
	''' </summary>
	Private Function PanelsOverhang() As ClsPanel_Collection

		Dim OH As New ClsPanel_Collection

		' Corner pieces slope from the eave-edge height out at the Y overhang up to RHt at the
		' flat-top edge, matching the adjacent roof slope.
		OH.AddRange(Overhangs.NegX().CreatePanels(New Point3D(-L.Feet / 2 - OverhangNegX().Width, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2 - OverhangNegX().Width, -F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2, -F_W.Feet / 2, RHt), "Overhang", "5", False, "OH_-X-Y"))
		OH.AddRange(Overhangs.NegX().CreatePanels(New Point3D(-L.Feet / 2 - OverhangNegX().Width, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(-L.Feet / 2 - OverhangNegX().Width, F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2, F_W.Feet / 2, RHt), "Overhang", "7", False, "OH_-X+Y"))

		' Lies entirely at RHt, so it is the flat extension of the top past the -X wall.
		OH.AddRange(Overhangs.NegX().CreatePanels(New Point3D(-L.Feet / 2, F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2 - OverhangNegX().Width, F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2, -F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2 - OverhangNegX().Width, -F_W.Feet / 2, RHt), "Overhang", "10", False, "OH_-X"))

		OH.AddRange(Overhangs.PosX().CreatePanels(New Point3D(L.Feet / 2 + OverhangPosX().Width, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2 + OverhangPosX().Width, -F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, -F_W.Feet / 2, RHt), "Overhang", "6", False, "OH_+X-Y"))

		OH.AddRange(Overhangs.PosX().CreatePanels(New Point3D(L.Feet / 2 + OverhangPosX().Width, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(L.Feet / 2 + OverhangPosX().Width, F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, F_W.Feet / 2, RHt), "Overhang", "8", False, "OH_+X+Y"))

		OH.AddRange(Overhangs.PosX().CreatePanels(New Point3D(L.Feet / 2, F_W.Feet / 2, RHt), New Point3D(L.Feet / 2 + OverhangPosX().Width, F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, -F_W.Feet / 2, RHt), New Point3D(L.Feet / 2 + OverhangPosX().Width, -F_W.Feet / 2, RHt), "Overhang", "9", False, "OH_+X"))

		' Only the eave strips pass True to CreatePanels; every end-overhang call passes False.
		OH.AddRange(Overhangs.NegY().CreatePanels(New Point3D(-L.Feet / 2, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(L.Feet / 2, -W.Feet / 2 - OverhangNegY().Width, OverhangHtEdgeNegY), New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), "Overhang", "3", True, "OH_-Y"))

		OH.AddRange(Overhangs.PosY().CreatePanels(New Point3D(L.Feet / 2, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(-L.Feet / 2, W.Feet / 2 + OverhangPosY().Width, OverhangHtEdgePosY), New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), "Overhang", "4", True, "OH_+Y"))

		Return OH

	End Function

	''' <summary>
	''' If W is within 0.01 ft of zero or L is zero, an empty collection is returned rather than
	''' walls of zero size.
	''' </summary>
	Private Function PanelsWall() As ClsPanel_Collection

		If W.Feet.IsZero(0.01) OrElse L.IsZero Then Return New ClsPanel_Collection

		Dim MyPanels As New ClsWallCollection

		With MyPanels

			' Long walls along +X at y = ±W/2 use the per-side eave heights EHtNegY and EHtPosY at
			' both ends.
			.Add(New ClsWall(New Point2D(-L.Feet / 2, -W.Feet / 2), Vector2D.AxisX, L.Feet, EHtNegY.Feet, EHtNegY.Feet, 0, 0))
			.Add(New ClsWall(New Point2D(-L.Feet / 2, W.Feet / 2), Vector2D.AxisX, L.Feet, EHtPosY.Feet, EHtPosY.Feet, 0, 0))

			' Each end wall is split into three pieces that follow the roof profile. With the
			' defaults, the outer pieces are 25 - 5 = 20 ft long and rise from 20 ft to 25 ft, and
			' the middle 10 ft piece stays level at 25 ft.
			.Add(New ClsWall(New Point2D(L.Feet / 2, -W.Feet / 2), Vector2D.AxisY, W.Feet / 2 - F_W.Feet / 2, Eht, RHt, 0, 0))
			.Add(New ClsWall(New Point2D(L.Feet / 2, -F_W.Feet / 2), Vector2D.AxisY, F_W.Feet, RHt, RHt, 0, 0))
			.Add(New ClsWall(New Point2D(L.Feet / 2, F_W.Feet / 2), Vector2D.AxisY, W.Feet / 2 - F_W.Feet / 2, RHt, Eht, 0, 0))

			.Add(New ClsWall(New Point2D(-L.Feet / 2, -W.Feet / 2), Vector2D.AxisY, W.Feet / 2 - F_W.Feet / 2, Eht, RHt, 0, 0))
			.Add(New ClsWall(New Point2D(-L.Feet / 2, -F_W.Feet / 2), Vector2D.AxisY, F_W.Feet, RHt, RHt, 0, 0))
			.Add(New ClsWall(New Point2D(-L.Feet / 2, F_W.Feet / 2), Vector2D.AxisY, W.Feet / 2 - F_W.Feet / 2, RHt, Eht, 0, 0))

		End With

		' The wall collection turns its segments into panels under the label "Wall".
		Return MyPanels.Panels("Wall")

	End Function

	''' <summary>
	''' Three roof panels: the -Y slope, the flat top, and the +Y slope. The outer edges of the
	''' slopes sit at the overhang wall heights, so they meet the eave overhang strips.
	''' </summary>
	Private Function PanelsRoof() As ClsPanel_Collection

		Dim R As New ClsPanel_Collection
		With R

			.Add(New ClsPanel("Roof_-Y", "Trapezoid", New Point3D(-L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), New Point3D(L.Feet / 2, -W.Feet / 2, OverhangHtWallNegY), New Point3D(-L.Feet / 2, -F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, -F_W.Feet / 2, RHt), "Roof", "1") With {.MWFRSComponent = "Roof"})
			' Corners are listed in reverse x order compared with "Roof_-Y", which mirrors the
			' panel across the ridge.
			.Add(New ClsPanel("Roof_+Y", "Trapezoid", New Point3D(L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), New Point3D(-L.Feet / 2, W.Feet / 2, OverhangHtWallPosY), New Point3D(L.Feet / 2, F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2, F_W.Feet / 2, RHt), "Roof", "3") With {.MWFRSComponent = "Roof"})
			.Add(New ClsPanel("Roof", "Trapezoid", New Point3D(-L.Feet / 2, -F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, -F_W.Feet / 2, RHt), New Point3D(-L.Feet / 2, F_W.Feet / 2, RHt), New Point3D(L.Feet / 2, F_W.Feet / 2, RHt), "Roof", "2") With {.MWFRSComponent = "Roof"})

		End With

		Return R

	End Function

	''' <inheritdoc/>
	Public Overrides Function Panels() As ClsPanel_Collection

		Dim MyPanels As New ClsPanel_Collection

		Dim TmpEht As Double = Eht
		Dim TmpRHt As Double = RHt

		' Panels are added in the order overhang, wall, roof. PanelsElevated then receives the
		' combined collection.
		MyPanels.AddRange(PanelsOverhang)
		MyPanels.AddRange(PanelsWall)
		MyPanels.AddRange(PanelsRoof)
		PanelsElevated(MyPanels)

		Return MyPanels

	End Function

End Class
