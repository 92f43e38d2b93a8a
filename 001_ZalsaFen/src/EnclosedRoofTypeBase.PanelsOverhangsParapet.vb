' Builds the wall, floor, stilt and substructure panels for an enclosed roof type, and holds its
' overhang, parapet, mean-roof-height and internal-pressure inputs. WallPanels adds cuts at two
' clamped heights on the four wall faces, then sorts the faces into windward, leeward and side
' groups by a wind-direction string. PanelsElevated raises the building panels by Helev and
' appends a floor plus either a stilt grid or the PanelsSubstructure walls. Most setters store
' their value and then call Validate. The overhang setter also calls SlopeUpdate, so UI edits
' re-run the dependent checks.
#Region "Imports"
Imports System.ComponentModel
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports System.Windows
#End Region

#Disable Warning BC42356
Partial Public MustInherit Class EnclosedRoofTypeBase
	Inherits RoofTypeBase
	Implements IRoofTypeBase, ZalsaDex.IUserInput

#Region "Panels"
	''' <summary>
	''' The location prefix comes from the flags, and IsParapet wins over IsSubStruc. Cuts at Zmax
	''' and Zmin are inserted on all four faces before any Find_Panels lookup, so each lookup sees
	''' the collection after those insertions.
	''' </summary>
	Public Overridable Function WallPanels(Panels1 As ClsPanel_Collection, WindDirection As String, Zmax As Double, Zmin As Double, IsParapet As Boolean, IsSubStruc As Boolean) As ClsWallPanels Implements IRoofTypeBase.WallPanels
		Dim WallPanels1 As New ClsWallPanels
		Dim MinusX As String = If(IsParapet, "Parapet_-X", If(IsSubStruc, "SubStruc_-X", "Wall_-X"))
		Dim MinusY As String = If(IsParapet, "Parapet_-Y", If(IsSubStruc, "SubStruc_-Y", "Wall_-Y"))
		Dim PlusX As String = If(IsParapet, "Parapet_+X", If(IsSubStruc, "SubStruc_+X", "Wall_+X"))
		Dim PlusY As String = If(IsParapet, "Parapet_+Y", If(IsSubStruc, "SubStruc_+Y", "Wall_+Y"))
		' Both heights are clamped at grade. For example, Zmax = -2 and Zmin = -5 both become 0.
		Dim Ht As Double = Math.Max(Zmax, 0) ' Insure no elevation below grade
		Dim Ht1 As Double = Math.Max(Zmin, 0) ' Insure no elevation below grade

		Panels1.InsertPanel(MinusX, "Z", Ht)
		Panels1.InsertPanel(PlusX, "Z", Ht)
		Panels1.InsertPanel(MinusY, "Z", Ht)
		Panels1.InsertPanel(PlusY, "Z", Ht)

		Panels1.InsertPanel(MinusX, "Z", Ht1)
		Panels1.InsertPanel(PlusX, "Z", Ht1)
		Panels1.InsertPanel(MinusY, "Z", Ht1)
		Panels1.InsertPanel(PlusY, "Z", Ht1)

		With WallPanels1
			' An unmatched string, including an empty one, falls to Case Else. There the -Y face
			' is windward, the same as wind blowing toward +Y. Both side faces are always the two
			' faces not used for windward and leeward.
			Select Case WindDirection
				Case "Normal to Eave", "Wind Dir -Y"
					.Windward = Panels1.Find_Panels(PlusY, Ht, Ht1)
					.Leeward = Panels1.Find_Panels(MinusY, Ht, Ht1)
					.Side = Panels1.Find_Panels(PlusX, Ht, Ht1)
					' The second face's panels are appended to the collection returned for the
					' first, so Side holds both opposite faces.
					.Side.Add(Panels1.Find_Panels(MinusX, Ht, Ht1))
				Case "Parallel to Ridge", "Wind Dir +X"
					.Windward = Panels1.Find_Panels(MinusX, Ht, Ht1)
					.Leeward = Panels1.Find_Panels(PlusX, Ht, Ht1)
					.Side = Panels1.Find_Panels(MinusY, Ht, Ht1)
					.Side.Add(Panels1.Find_Panels(PlusY, Ht, Ht1))
				Case "Parallel to Ridge -X", "Wind Dir -X"
					.Windward = Panels1.Find_Panels(PlusX, Ht, Ht1)
					.Leeward = Panels1.Find_Panels(MinusX, Ht, Ht1)
					.Side = Panels1.Find_Panels(MinusY, Ht, Ht1)
					.Side.Add(Panels1.Find_Panels(PlusY, Ht, Ht1))
				Case Else ' Wind Dir +y
					.Windward = Panels1.Find_Panels(MinusY, Ht, Ht1)
					.Leeward = Panels1.Find_Panels(PlusY, Ht, Ht1)
					.Side = Panels1.Find_Panels(PlusX, Ht, Ht1)
					.Side.Add(Panels1.Find_Panels(MinusX, Ht, Ht1))
			End Select
		End With
		Return WallPanels1
	End Function

	''' <summary>
	''' Does nothing unless IsElevated is true, and IsElevated is false whenever the current
	''' standard hides the option. The caller's collection is moved in place. The new panels are
	''' built separately and appended at the end.
	''' </summary>
	Public Overridable Sub PanelsElevated(ByRef PanelsBuilding As ClsPanel_Collection) Implements IRoofTypeBase.PanelsElevated
		Dim PanelsElevated1 As New ClsPanel_Collection
		If IsElevated Then
			' PanelsBuilding lifted by Helev and the Floor and Elevation elements added to PanelsElevated
			PanelsBuilding.Move(0, 0, Helev.Feet)

			' Floor panel lifted to Helev
			Dim ClsTemp As New ClsPanel
			' The floor spans the full plan at height Helev, with X along the ridge and Y across
			' it. With a ridge length of 100, a width of 40 and Helev = 8, the corners are (±50,
			' ±20, 8).
			ClsTemp.PtLwrLeft = New Point3D(-Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, Helev.Feet)
			ClsTemp.PtLwrRight = New Point3D(-Length_Of_Ridge() / 2, WidthNorm_To_Ridge() / 2, Helev.Feet)
			ClsTemp.PtUprLeft = New Point3D(Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, Helev.Feet)
			ClsTemp.PtUprRight = New Point3D(Length_Of_Ridge() / 2, WidthNorm_To_Ridge() / 2, Helev.Feet)
			ClsTemp.Shape = "Trapezoid"
			ClsTemp.Desc = "Floor"
			ClsTemp.Location = "Floor"
			PanelsElevated1.Add(ClsTemp)

			' The Elevated portion of the structure is created here.
			Select Case ElevatedType
				' Lays out an Nx by Ny grid of Wx by Wy stilts running from grade to Helev. The
				' first stilt starts at -L/2 and the last ends at +L/2. For L = 100, Wx = 1 and Nx
				' = 3: dx = 49.5 and X1 = -50, -0.5 and 49. With a count of 1 the spacing stays 0,
				' so the single stilt sits at the -X/-Y corner.
				Case "Stilts"
					Dim WxTemp As CommonUnit = Wx.Feet
					Dim WyTemp As CommonUnit = Wy.Feet
					Dim dx As Double = 0
					If Nx.All > 1 Then dx = (Length_Of_Ridge - WxTemp) / (Nx.All - 1)
					Dim dy As Double = 0
					If Ny.All > 1 Then dy = (WidthNorm_To_Ridge - WyTemp) / (Ny.All - 1)
					For i As Double = 1 To Nx.All
						For j As Double = 1 To Ny.All
							Dim X1 As Double = -Length_Of_Ridge() / 2 + (i - 1) * dx
							Dim Y1 As Double = -WidthNorm_To_Ridge() / 2 + (j - 1) * dy
							' Only the -X face (at x = X1, running from Y1 to Y1 + Wy) and the -Y
							' face (at y = Y1) are built directly. A clone of each is added before
							' the object is rotated and relabelled for the opposite face.
							Dim ClsTemp1 As New ClsPanel
							ClsTemp1.PtLwrLeft = New Point3D(X1, Y1, 0)
							ClsTemp1.PtLwrRight = New Point3D(X1, Y1 + WyTemp, 0)
							ClsTemp1.PtUprLeft = New Point3D(X1, Y1, Helev.Feet)
							ClsTemp1.PtUprRight = New Point3D(X1, Y1 + WyTemp, Helev.Feet)
							ClsTemp1.Shape = "Trapezoid"
							ClsTemp1.Location = "Stilt_-X"
							ClsTemp1.Desc = ClsTemp1.Location
							PanelsElevated1.Add(ClsTemp1.Clone)

							Dim ClsTemp2 As New ClsPanel
							ClsTemp2.PtLwrLeft = New Point3D(X1 + WxTemp, Y1, 0)
							ClsTemp2.PtLwrRight = New Point3D(X1, Y1, 0)
							ClsTemp2.PtUprLeft = New Point3D(X1 + WxTemp, Y1, Helev.Feet)
							ClsTemp2.PtUprRight = New Point3D(X1, Y1, Helev.Feet)
							ClsTemp2.Shape = "Trapezoid"
							ClsTemp2.Location = "Stilt_-Y"
							ClsTemp2.Desc = ClsTemp2.Location
							PanelsElevated1.Add(ClsTemp2.Clone)

							' Rotate to create Stilt on the far side.

							Dim ptCenter As New Point3D(X1 + WxTemp / 2, Y1 + WyTemp / 2, 0)
							' A 180° turn about the stilt's centre carries the face at x = X1 over
							' to x = X1 + Wx. For example, with X1 = -50 and Wx = 1 the centre is
							' at -49.5, so the face moves to -49.
							ClsTemp1.Rotate(Vector3D.AxisZ, DegToRad(180), ptCenter)
							ClsTemp1.Location = "Stilt_+X"
							ClsTemp1.Desc = ClsTemp1.Location
							PanelsElevated1.Add(ClsTemp1.Clone)

							ClsTemp2.Rotate(Vector3D.AxisZ, DegToRad(180), ptCenter)
							ClsTemp2.Location = "Stilt_+Y"
							ClsTemp2.Desc = ClsTemp2.Location
							PanelsElevated1.Add(ClsTemp2.Clone)

						Next
					Next

				' "Manual" adds the full-perimeter substructure walls. Any other type adds only
				' the floor.
				Case "Manual"
					PanelsElevated1.Add(PanelsSubstructure)
				Case Else
			End Select ' Construct the elevated section

			' Appended after the Move, so these panels keep their grade-based Z values and are not
			' raised by Helev a second time.
			PanelsBuilding.Add(PanelsElevated1) ' Add the elevated section
		End If
	End Sub

	''' <summary>
	''' Builds the four perimeter walls from grade up to Helev. The first wall of each pair is added
	''' as a clone. It is then rotated 180° about Z, relabelled, and added again as the opposite
	''' face.
	''' </summary>
	Public Function PanelsSubstructure() As ClsPanel_Collection Implements IRoofTypeBase.PanelsSubstructure
		Dim Substructure As New ClsPanel_Collection
		Dim ClsTemp As New ClsPanel
		'       xx
		ClsTemp.PtLwrLeft = New Point3D(-Length_Of_Ridge() / 2, WidthNorm_To_Ridge() / 2, 0)
		ClsTemp.PtLwrRight = New Point3D(-Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, 0)
		ClsTemp.PtUprLeft = New Point3D(-Length_Of_Ridge() / 2, WidthNorm_To_Ridge() / 2, Helev.Feet)
		ClsTemp.PtUprRight = New Point3D(-Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, Helev.Feet)
		ClsTemp.Shape = "Trapezoid"
		ClsTemp.Location = "SubStruc_-X"
		Substructure.Add(ClsTemp.Clone)
		ClsTemp.Rotate(Vector3D.AxisZ, DegToRad(180), Nothing)
		ClsTemp.Location = "SubStruc_+X"
		Substructure.Add(ClsTemp.[With])
		ClsTemp = Nothing


		'       yy
		Dim ClsTemp1 As New ClsPanel
		ClsTemp1.PtLwrLeft = New Point3D(-Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, 0)
		ClsTemp1.PtLwrRight = New Point3D(Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, 0)
		ClsTemp1.PtUprLeft = New Point3D(-Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, Helev.Feet)
		ClsTemp1.PtUprRight = New Point3D(Length_Of_Ridge() / 2, -WidthNorm_To_Ridge() / 2, Helev.Feet)
		ClsTemp1.Shape = "Trapezoid"
		ClsTemp1.Location = "SubStruc_-Y"
		Substructure.Add(ClsTemp1.Clone)
		ClsTemp1.Rotate(Vector3D.AxisZ, DegToRad(180), Nothing)
		ClsTemp1.Location = "SubStruc_+Y"
		Substructure.Add(ClsTemp1.[With])
		ClsTemp1 = Nothing

		Return Substructure
	End Function

#End Region  ' Panels	

#Region "Overhang"
	Public ReadOnly Property OH As String
		Get
			Return Overhangs.Description
		End Get
	End Property

	Private _Overhang_Col As ClsOverhang_Collection
	''' <summary>
	''' The setter order is: store the value, validate the collection, recompute slopes, then
	''' validate the roof.
	''' </summary>
	Public Overridable Property Overhangs As ClsOverhang_Collection Implements IRoofTypeBase.Overhangs
		Get
			Return _Overhang_Col
		End Get
		Set(Value As ClsOverhang_Collection)
			_Overhang_Col = Value
			Value.Validate()
			SlopeUpdate(True, True)
			Validate()
		End Set
	End Property

	Public Property OHUI As UIButton
	''' <summary>
	''' The edited collection is always assigned back, which runs the setter's SlopeUpdate and
	''' Validate. When the dialog reports a change, those run again and the main window is refreshed
	''' as well.
	''' </summary>
	Private Sub OHClick()
		Dim Win As ClsOverhang_Collection = Overhangs ' Get the Class data.
		Dim Change As Boolean = WPFOverhangs.Edit(Win, "Overhangs", 650, 650, False, "Parameters", "Description", "Value", "Units", False, True, True, True)
		Overhangs = Win
		If Change Then
			' Validate data 
			SlopeUpdate(True, True)
			MainMenuGlobal.MainWindowMaster?.UpdateCC()
			Validate()
		End If
	End Sub

	''' <summary>
	''' A default indexed property, so instance(windDirection) returns the windward overhang. It
	''' returns Nothing when no overhang collection is set.
	''' </summary>
	Protected Default ReadOnly Property OH_Windward(WindDirection As String) As ClsOverhang
		Get
			Return Overhangs?.Windward(WindDirection, RoofTypeName)
		End Get
	End Property

	' Find the Overhang based on the Location names
	Protected ReadOnly Property OH_Find(OHType As String) As ClsOverhang
		Get
			' Side-specific names collapse to a shared key. "OH_-Y" and "OH_+Y" both look up
			' "OH_Y", and the X names look up "OH_X". Any other name is passed through unchanged.
			Dim OHType1 As String
			Select Case OHType
				Case "OH_-Y", "OH_+Y"
					OHType1 = "OH_Y"
				Case "OH_-X", "OH_+X"
					OHType1 = "OH_X"
				Case Else
					OHType1 = OHType
			End Select
			Return Overhangs.Location1(OHType1)
		End Get
	End Property

	Protected ReadOnly Property OH_Leeward(WindDirection As String) As ClsOverhang
		Get
			Return Overhangs?.Leeward(WindDirection, RoofTypeName)
		End Get
	End Property

	Protected Function OverhangNegX() As ClsOverhang
		Return Overhangs.NegX()
	End Function

	Protected Function OverhangPosX() As ClsOverhang
		Return Overhangs.PosX()
	End Function

	Protected Function OverhangNegY() As ClsOverhang
		Return Overhangs.NegY()
	End Function

	Protected Function OverhangPosY() As ClsOverhang
		Return Overhangs.PosY
	End Function

	' Method to calc heights at the Wall boundary (bottom of panel)
	Protected Overridable Function OverhangHtWallNegY() As Double
		' Each side uses its own eave height and slope. The Y overhangs are the only ones given
		' height helpers here.
		Return OverhangNegY.HtAtWall(EHtNegY.Feet, SlopeNegY.Degrees)
	End Function

	' Method to calc heights at the Wall boundary (bottom of panel)
	Protected Overridable Function OverhangHtWallPosY() As Double
		Return OverhangPosY.HtAtWall(EHtPosY.Feet, SlopePosY.Degrees)
	End Function

	' Method to calc heights at edge of the roof
	Protected Overridable Function OverhangHtEdgeNegY() As Double
		Return OverhangNegY.HtAtEdge(EHtNegY.Feet, SlopeNegY.Degrees)
	End Function

	' Method to calc heights at edge of the roof
	Protected Overridable Function OverhangHtEdgePosY() As Double
		Return OverhangPosY.HtAtEdge(EHtPosY.Feet, SlopePosY.Degrees)
	End Function
#End Region

#Region "Parapet"
	Public ReadOnly Property ParapetBtn As String
		Get
			Return Parapet.Desc
		End Get
	End Property

	Public ReadOnly Property ParapetVisible As Boolean
		Get
			' Reading this property has a side effect. For any structure that is not a ClsBuilding
			' it switches the parapet off, so merely binding visibility can clear IsParapet.
			Dim Hold = MainMenuGlobal.ASCE.Standard.Structure.GetType Is GetType(ClsBuilding)
			If Hold = False Then Parapet.IsParapet = False
			Return Hold
		End Get
	End Property

	Public Property Parapet As ClsParapet Implements IRoofTypeBase.Parapet
	Public Property ParapetBtnUI As UIButton
	Protected Function IsParapet() As Boolean
		Return Parapet.IsParapet
	End Function

	''' <summary>
	''' The form edits the Parapet object directly. Validation and the refresh follow the form call.
	''' </summary>
	Private Sub ParapetBtnClick()
		WPFParapet.Launch_Form(Parapet)
		Validate()
		MainMenuGlobal.RefreshCC()
	End Sub

	Public Property ParapetHt As Units.Length

#End Region

#Region "GCpiMember "
	Public Property Htover As Units.Boolean Implements IRoofTypeBase.Htover
	Protected _Htman As Double
	Public Property Htman As Double Implements IRoofTypeBase.Htman
		Get
			' AndAlso binds tighter than OrElse, so the result is 0 when ASCE is missing or when
			' the structure is neither "Building" nor "Solar Panels on Roof". Ht() is only called
			' here when Htover is off, and Ht only reads Htman when Htover is on, so the two never
			' recurse into each other.
			If MainMenuGlobal.ASCE Is Nothing OrElse MainMenuGlobal.ASCE.Standard.Structure.Name <> "Building" AndAlso MainMenuGlobal.ASCE.Standard.Structure.Name <> "Solar Panels on Roof" Then
				Return 0
			ElseIf Htover Then
				Return _Htman
			Else
				Return Ht()
			End If
		End Get
		Set(Value As Double)
			_Htman = Value
			Validate()
		End Set
	End Property
	Public Property HtmanUI As UIEntry
	Public Property RAover As Units.Boolean
	Protected _RAman As Double
	Public Property RAman As Double
		Get
			If RAover Then
				Return _RAman
			Else
				' While the override is off, a non-positive stored value is seeded from RoofArea.
				' A later switch of RAover to true then returns that area instead of 0.
				If _RAman <= 0 Then _RAman = RoofArea.SquareFeet
				Return RoofArea.SquareFeet
			End If
		End Get
		Set(Value As Double)
			_RAman = Value
			Validate()
		End Set
	End Property

	Public Property RAmanUI As UIEntry

	Private GCPi As String
	Public Property GCPiOverride As Units.Boolean Implements IRoofTypeBase.GCPiOverride
	Private _GCPiMan As Double

	' GCpiMan is the value set by the user
	Public Property GCPiMan As Double Implements IRoofTypeBase.GCPiMan
		Get
			' Without the override the result is always 0, whatever value was stored.
			If GCPiOverride Then Return _GCPiMan
			Return 0 '  If override not checked just use dumby rather than GCpi.Sign
		End Get
		Set(Value As Double)
			_GCPiMan = Value
			Call Validate()
		End Set
	End Property

	Public Property GCPiManUI As UIEntry

	''' <summary>
	''' Chooses the height by slope. Within 0.01 of flat, or up to 10°, the result is Eht; negative
	''' slopes also fall here. Above 10° it is the average of eave and ridge heights: Eht = 20 and
	''' RHt = 30 at 20° give 25. When Output is supplied, the values used are logged to it.
	''' </summary>
	Public Overridable Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double Implements IRoofTypeBase.Ht
		If Htover Then
			Output?.Add("h", "Mean Roof Height manually specified by User", Htman, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
			Return Htman
		ElseIf IsMatch(SlopeValue, 0, 0.01) Then     ' Flat  Roof
			Output?.Add("h", "Mean Roof Height", Eht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
			Return Eht
		ElseIf SlopeValue <= 10 Then ' Theta <=10 Obstructed
			Output?.Add("Theta", "Roof Slope in Degrees", SlopeValue, "ENGLISH", PublicUnits.Unit.Angular.Degrees.Places2)
			Output?.Add("h", "Mean Roof Height: Theta <= 10 Deg use Eave Height", Eht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
			Return Eht
		Else  ' Theta 10<Theta<=45 Obstructed and all Unobstructed
			Dim HtHold As Double = 0.5 * (RHt + Eht)
			Output?.Add("EHt", "Eave Height", Eht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
			Output?.Add("RHt", "Ridge Height", RHt, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
			Output?.Add("h", "Mean Roof Height:  0.5*(EHt+RHt)", HtHold, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)

			Return HtHold
		End If
	End Function

	Public Function HtAboveGrade() As Units.Length Implements IRoofTypeBase.HtAboveGrade
		Dim Desc As String = $"Mean Roof Height Above Grade: Ht+{MainMenuGlobal.ASCE.Settings.Base_Dist}"
		If IsElevated Then Desc = $"{Desc}+{Helev}"
		' The value is computed in inches each time it is read. For Ht = 25 ft, a base distance of
		' 0 and Helev = 8 ft, it is (25 + 0) × 12 + 96 = 396 inches.
		Dim HtAbove As New Units.Length(Me, Html.Subscript("h", "grade"), Desc) With {
			.BaseOverrideGet = Function() (Ht() + GlobalVars.RefElevs.Base_Dist) * 12 + Helev.Inches,
			.SetDefaultFeetMeters = True
	}
		Return HtAbove
	End Function

	Public ReadOnly Property EHt_Wall As Object
		Get
			Dim OH As ClsOverhang = Overhangs.Y()
			' Only the Y overhang is consulted. Without one, the plain eave height is returned.
			Return If(OH Is Nothing, Eht, OH.HtAtWall(Eht, SlopeValue))
		End Get
	End Property

	Public ReadOnly Property PartiallyEnclosedVisibility As Boolean
		Get
			Return MainMenuGlobal.ASCE.Settings.StrucType = "Building" AndAlso MainMenuGlobal.ASCE.Standard.Building.BuildingType = "Partially Enclosed"
		End Get
	End Property

	Public Property Vi As Units.Volume

	Public Property Aog As Units.Area

	Public ReadOnly Property Ri As Double	' Area reduction factor, assumed = to 1 if Enclosed or Unenclosed
		Get
			Dim KaTemp As Double
			' When the building is not Partially Enclosed, or when Vi or Aog is not positive, the
			' factor is 1. Otherwise 0.5 × (1 + 1/√(1 + Vi/(22800·Aog))), where ^ binds before /.
			' For Vi = 22800 ft³ and Aog = 1 ft²: 0.5 × (1 + 1/√2) ≈ 0.854.
			If MainMenuGlobal.ASCE.Standard.Building.BuildingType = "Partially Enclosed" AndAlso Vi.CubicFeet > 0 AndAlso Aog.SquareFeet > 0 Then ' Check for Partially Enclosed and set intial values to 1.0
				KaTemp = 0.5 * (1 + 1 / (1 + Vi.CubicFeet / (22800 * Aog.SquareFeet)) ^ 0.5)
			Else
				KaTemp = 1.0
			End If
			' For positive inputs the formula already stays at or below 1. This cap bounds the
			' result in every case.
			If KaTemp > 1 Then KaTemp = 1
			Return KaTemp
		End Get
	End Property

	Public Property RiUI As UIEntry

	' Special processing for Zi
	Public Property ZiValue As Double
		Get
			' Settings store Zi in feet, and this property exposes it multiplied by 12. The setter
			' divides by 12, so the two directions round-trip.
			Return MainMenuGlobal.ASCE?.Settings?.Z_internal * 12 ' Zi is in feet for Ground Speed Up
		End Get
		Set(ByVal Value As Double)
			MainMenuGlobal.ASCE.Settings.Z_internal = Value / 12
			Validate()
		End Set
	End Property

	Public Property Zi As Units.Length Implements IRoofTypeBase.Zi

	Public ReadOnly Property IsElevatedVisible As Boolean
		Get
			' Elevated structures are offered for any standard outside this list.
			Return MainMenuGlobal.ASCE?.StandardName.NotIn({"ASCE 7-05", "ASCE 7-10", "ASCE 7-16", "FBC 2017", "FBC 2020"})
		End Get
	End Property

	Public Property IsElevated As Boolean Implements IRoofTypeBase.IsElevated
		Get
			' The stored flag is kept but ignored while the option is hidden. Helev_Value and
			' StiltsVisible inherit this gating.
			Return IsElevatedVisible AndAlso _IsElevated
		End Get
		Set(Value As Boolean)
			_IsElevated = Value
			Validate()
		End Set
	End Property
	Private _IsElevated As Boolean

	Public Property IsElevatedUI As Units.Boolean

	Public Property Helev_Value As Double Implements IRoofTypeBase.Helev_Value
		Get
			' The stored height is returned only while elevated. Otherwise it reads as 0 but is
			' not cleared.
			If IsElevated Then
				Return _HelevValue
			Else
				Return 0
			End If

		End Get
		Set(Value As Double)
			_HelevValue = Value
			Validate()
		End Set
	End Property
	Private _HelevValue As Double

	Public Property Helev As Units.Length
	Protected Function HelevParam() As Units.Length Implements IRoofTypeBase.Helev
		Return Helev
	End Function

	Public ReadOnly Property ElevatedTypeList As IEnumerable(Of String)

	Public Property ElevatedType As String
		Get
			Return _ElevatedType
		End Get
		Set(Value As String)
			_ElevatedType = Value
			Validate()

		End Set
	End Property
	Private _ElevatedType As String


	Public ReadOnly Property StiltsVisible As Boolean
		Get
			Return IsElevated AndAlso ElevatedType = "Stilts"
		End Get
	End Property

	Public Property ElevatedTypeUI As UIDropDown

	Protected Function ElevatedTypeParam() As Units.String Implements IRoofTypeBase.ElevatedType
		' A new Units.String is built on every call, labelled with the dropdown's header and
		' holding the current type.
		Dim IStr = New ZalsaDex.Units.String(Me, ElevatedTypeUI.Header, "Elevated Structure Type")
		With IStr
			.Value = ElevatedType
		End With
		Return IStr
	End Function

	Public Property Nx As Units.Integer
	Protected Function NxParam() As Units.Integer Implements IRoofTypeBase.Nx
		Return Nx
	End Function
	Public Property Ny As Units.Integer
	Protected Function NyParam() As Units.Integer Implements IRoofTypeBase.Ny
		Return Ny
	End Function

	Public Property Wx As Units.Length
	Protected Function WxParam() As Units.Length Implements IRoofTypeBase.Wx
		Return Wx
	End Function

	Public Property Wy As Units.Length
	Protected Function WyParam() As Units.Length Implements IRoofTypeBase.Wy
		Return Wy
	End Function
	' ===========================================================================================================================================================
	' Variables used in the calculation of the pressure as a function of area Ap
	' ===========================================================================================================================================================
	Public Property Ap As Units.Area Implements IRoofTypeBase.Ap
	''' <summary>
	''' The X-Z and Y-Z projected areas sit beside Ap and are exposed through the same interface for
	''' area-dependent pressure calculations.
	''' </summary>
	Public Property Apxz As Units.Area Implements IRoofTypeBase.Apxz
	Public Property Apyz As Units.Area Implements IRoofTypeBase.Apyz
		#End Region
	End Class 
#Enable Warning BC42356
