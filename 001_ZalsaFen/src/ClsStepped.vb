' Models a stepped-roof building for wind calculations. It has a high block of width W1 beside a
' low block of width W2, plus a second high block of width W3 when Nhi is "2". The inputs W1, W2,
' W3, L, Hs1 and Hs2 feed the read-only lengths W and H and the heights returned by Ht, RHt and
' Eht. Panels, DimensionsEntities and the windward-distance method all lay the blocks out along
' +Y, with the first high block centered on the origin. Setting Nhi or a height runs Validate,
' which refreshes the derived lengths shown in the UI.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.HelpBuilders
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Geometry

<Serializable>
Public Class ClsStepped
	Inherits EnclosedRoofTypeBase
	Implements IUserInput

	''' <summary>
	''' Backing field for Nhi. The getter replaces any stored value that is not in NHiList.
	''' </summary>
	Private _Nhi As String

#Region "Dimensions"
	Public Sub New()
		'------------------------------------------------------------------------------
		'Boolean stuff FIRST
		'------------------------------------------------------------------------------
		DisableValidationAllRoofTypes = False

		Header = "Stepped Roof"
		RoofTypeName = "Stepped"

		' Assigning through the property setter runs Validate during construction.
		Nhi = "1"

		W1.Feet.Value = 20.0
		W2.Feet.Value = 20.0
		W3.Feet.Value = 20.0
		Hs1.Feet.Value = 10.0
		Hs2.Feet.Value = 10.0
		L.Feet.Value = 50.0


		RHt_Validation = False
		W_Validation = False
		Slope_Validation = False
		EHt_Validation = False
		DisableValidation = False

	End Sub

	''' <summary>
	''' The getter coerces any stored value outside NHiList to "1", so the rest of the class only
	''' sees "1" or "2". For example, a loaded "3" becomes "1" on first read. The setter stores the
	''' raw value and then validates.
	''' </summary>
	Property Nhi As String
		Get
			If _Nhi.NotIn(NHiList) Then

				_Nhi = NHiList.First
			End If
			Return _Nhi
		End Get
		Set(value As String)
			_Nhi = value
			Validate()
		End Set
	End Property

	ReadOnly Property NHiList As List(Of String)
		Get
			Return New List(Of String) From {"1", "2"}
		End Get
	End Property

	Property NHiUI As UIDropDown = New UIDropDown(Me, NameOf(Nhi), Html.Subscript("N", "hi"), "Number of High Roofs.", "NHiUI") With {.Description = "Number of High Roofs", .BindItemSource = NameOf(NHiList), .ToolTip = "The number of high roofs, which can be 1 or 2."}

	Property W1 As Length = New Length(Me, Html.Subscript("W", "1"), "Building Width for High Roof.", "The width of the high roof building. The width is defined as the direction perpendicular to the wall that joins the stepped buildings.") With {.SetDefaultFeetMeters = True, .Col0Color = Brushes.LightGreen}
	Property W2 As Length = New Length(Me, Html.Subscript("W", "2"), "Building Width for Low Roof.", "The width of the low roof building. The width is defined as the direction perpendicular to the wall that joins the stepped buildings.") With {.SetDefaultFeetMeters = True, .Col0Color = Brushes.LightGreen}
	''' <summary>
	''' W3 is shown only for two high roofs. Otherwise its value is kept but is left out of W, the
	''' panels and the windward distance.
	''' </summary>
	Property W3 As Length = New Length(Me, Html.Subscript("W", "3"), "Building Width for the other High Roof.", "The width of the other high roof building. The width is defined as the direction perpendicular to the wall that joins the stepped buildings.") With {.SetVisibility = Function(x As ClsStepped) x.Nhi = "2", .SetDefaultFeetMeters = True, .Col0Color = Brushes.LightGreen}

	''' <summary>
	''' W is not editable and is computed from the block widths, so assigning it does not change
	''' those widths.
	''' </summary>
	Public Overloads Overrides Property W As Length = New Length(Me, "W", "Building Width") With {.Col0Color = Brushes.LightGreen,
		.SetToolTip = Function(x As ClsStepped) x.WToolTip,
		.SetEnable = Function(x As EnclosedRoofTypeBase) False,
		.BaseOverrideGet = Function(x As ClsStepped)
							   ' Sums in inches. With the 20 ft defaults, Nhi "1" gives 240 + 240
							   ' = 480 in (40 ft) and Nhi "2" gives 720 in (60 ft). Returns 0 when
							   ' W1 is Nothing.
							   Return If(x.W1 Is Nothing, 0, x.W1?.Inches + x.W2?.Inches + If(x.Nhi = "2", x.W3?.Inches, 0))
						   End Function,
		.BaseOverrideSet = Sub(x As ClsStepped, Value As Double)
							   x.SlopeUpdate()
							   x._Pitch = x.PitchCalc(x.Eht, x.WidthSlope)
							   x._SlopeValue = PitchToDeg(x._Pitch)
						   End Sub,
		.SetDefaultFeetMeters = True}
	Private Function WToolTip() As String
		Select Case Nhi
			Case "1"
				Return "The overall width of building, which is W1 + W2."
			Case Else
				Return "The overall width of building, which is W1 + W2 + W3."
		End Select

	End Function

	Property Hs1 As Length = New Length(Me, Html.Subscript("h", "s1"), "Vertical Distance from High to Low Roof", "The vertical distance from the top of the high roof to the top of the lower roof. In other words it is the distance that the high roof extends above the low roof.") With {.SetDefaultFeetMeters = True, .Col0Color = Brushes.LightCoral}

	Property Hs2 As Length = New Length(Me, Html.Subscript("h", "s2"), "Height from Grade to Top of Low Roof", "The vertical height from grade to the top of the low roof.") With {.SetDefaultFeetMeters = True, .Col0Color = Brushes.LightCoral}

	''' <summary>
	''' Displayed in inches as Ht feet times 12, the same inch basis W's override returns.
	''' </summary>
	Property H As Length = New Length(Me, "h", "Height to High Roof", "Height of building from grade to top of high roof.") With {.SetEnable = Function(x As ClsStepped) False, .Col0Color = Brushes.LightCoral, .SetDefaultFeetMeters = True, .BaseOverrideGet = Function(x As ClsStepped) x.Ht * 12.0}

	Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
		' Uses the manual height Htman when Htover is set, otherwise Hs1 + Hs2. With the defaults
		' that is 10 + 10 = 20 ft.
		Dim result As Double? = If(CBool(Htover), Htman, If(Hs1 Is Nothing, 0.0, Hs1?.Feet.Value + Hs2?.Feet.Value))
		Return result.Value
	End Function

	Public Overrides Property RHt As Double
		Get
			' The getter always recomputes from Ht, so a value stored by the setter is replaced on
			' the next read. The setter's lasting effect is resetting the pitch, updating the
			' slope, validating and refreshing C&C.
			_RHt = Ht()
			Return _RHt
		End Get
		Set(value As Double)
			_RHt = value
			Pitch = 0.0
			SlopeUpdate()
			Validate()
			MainMenuGlobal.RefreshCC()
		End Set
	End Property
	Public Overrides Property Eht As Double
		Get
			' Like RHt, the mean roof height is always Ht, the top of the high roof.
			_Eht = Ht()
			Return _Eht
		End Get
		Set(value As Double)
			_Eht = value
			Pitch = 0.0
			SlopeUpdate()
			Validate()
			MainMenuGlobal.RefreshCC()
		End Set
	End Property
#End Region

#Region "3D Display"
	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' This order sets the order of the input rows and of the Help entries built from them.
			Return IEntries(New Object() {NHiUI, W1, W2, W3, W, L, Hs1, Hs2, H, HelpButtonUI})
		End Get
	End Property
#End Region

#Region "Help"
	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
		Get
			Return HelpBuilder.Standard(UIEntries, $"{RoofTypeName} Roof", $"{RoofTypeName} Roof",, "A flat roof is one in which the roof is completely flat with no slope.  It is preferable to use a flat roof rather than specifying as a monoslope with zero slope.", TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
		End Get
	End Property
#End Region

#Region "FileIO and Validation"
	Public Overrides Sub FileIO(prefix As String)
		' Each value is paired with a key carrying the given prefix and a default equal to the
		' constructor's default.
		LineIO(prefix & "Nhi", Nhi, "1")
		W1.Feet.LineIO(prefix & "W1", 20)
		W2.Feet.LineIO(prefix & "W2", 20)
		W3.Feet.LineIO(prefix & "W3", 20)
		Hs1.Feet.LineIO(prefix & "HS1", 10)
		Hs2.Feet.LineIO(prefix & "HS2", 10)
		L.Feet.LineIO(prefix & "L", 50)


	End Sub

	''' <summary>
	''' DisableValidation is set while this runs, so any nested Validate call returns at once. It is
	''' cleared at the end.
	''' </summary>
	Public Overrides Sub Validate()
		' Call the validation routine in the base class
		If DisableValidation = True Then Exit Sub

		DisableValidation = True
		ValidateAllRoofTypes()


		' Eht comes from Ht in feet, so the warning fires only above 60 ft and only when a C&C
		' type is selected.
		If Eht > 60.0 AndAlso MainMenuGlobal.ASCE.CCSettings.CCType <> "None" Then
			AddWarning("EHt", $"There is only C&C criteria for a stepped roof with mean roof height ≤ 60 ft [18.29 m]")
		End If

		' Raising change on the widths and derived lengths makes the UI re-read W, H and the
		' visibility of W3 after Nhi or a dimension changes.
		W1?.RaisePropertyChanged()
		W2?.RaisePropertyChanged()
		W3?.RaisePropertyChanged()
		W?.RaisePropertyChanged()
		H?.RaisePropertyChanged()
		DisableValidation = False
	End Sub
#End Region

#Region "Special"

	Public Overrides Function Yroof() As Length
		' The width normal to the ridge defaults to W1, the first high block's width.
		Dim result As New Length(Me, Html.Subscript("W", "roof"), "Width of Roof Normal to Ridge") With {.SetDefaultFeetMeters = True, .SetDefaultValue = W1}
		Return result
	End Function

#End Region
#Region "Dimension Entities"

	Public Overrides Function DimensionsEntities(TextSize As Double) As devDept.Eyeshot.EntityList
		Dim DimList As New devDept.Eyeshot.EntityList
		Dim EntTran As New ClsEntityTransformation
		' The L dimension runs along X at y = -W1/2, the -Y edge of the first high block.
		DimList.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.XY, New devDept.Geometry.Point3D(-L.Feet / 2, -W1.Feet / 2, 0.0), New devDept.Geometry.Point3D(L.Feet / 2, -W1.Feet / 2, 0.0), L.Feet, Unit.Length.Ft_m_3places, "L", EntTran, TextSize, -0.2 * W.Feet, True, True, False, True), "Dimensions")

		' Width dimensions chain along +Y from y = -W1/2. Their offsets step -0.15, -0.25, -0.35
		' and -0.5 times L so the stacked lines stay apart.
		DimList.Add(DimensionHorizontal.Create(Plane.YX, New devDept.Geometry.Point3D(L.Feet / 2, W1.Feet / 2), New devDept.Geometry.Point3D(L.Feet / 2, -W1.Feet / 2), W1, EntTran, TextSize, -0.15 * L.Feet, True, False, True, True), "Dimensions")
		DimList.Add(DimensionHorizontal.Create(Plane.YX, New devDept.Geometry.Point3D(L.Feet / 2, W1.Feet / 2), New devDept.Geometry.Point3D(L.Feet / 2, W1.Feet / 2 + W2.Feet), W2, EntTran, TextSize, -0.25 * L.Feet, True, False, True, True), "Dimensions")
		If Nhi = 2 Then
			DimList.Add(DimensionHorizontal.Create(Plane.YX, New devDept.Geometry.Point3D(L.Feet / 2, W1.Feet / 2 + W2.Feet), New devDept.Geometry.Point3D(L.Feet / 2, W1.Feet / 2 + W2.Feet + W3.Feet), W3, EntTran, TextSize, -0.35 * L.Feet, True, False, True, True), "Dimensions")
		End If
		' The end of the overall-width dimension includes W3 only when W3 is visible.
		DimList.Add(DimensionHorizontal.Create(Plane.YX, New devDept.Geometry.Point3D(L.Feet / 2, -W1.Feet / 2), New devDept.Geometry.Point3D(L.Feet / 2, If(W3.InternalVisibility.ToBoolean, W1.Feet / 2 + W2.Feet + W3.Feet, W1.Feet / 2 + W2.Feet)), W, EntTran, TextSize, -0.5 * L.Feet, True, False, True, True), "Dimensions")
		' Vertical dimensions sit at x = -L/2 on the step line y = W1/2. Hs2 runs from grade, Hs1
		' stacks above it and H spans the full height, at offsets -0.65, -0.8 and -1.0 times W.
		DimList.Add(DimensionVertical.Create(Plane.ZY, New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2, 0.0), New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2, Hs2.Feet), Hs2, EntTran, TextSize, -0.65 * W.Feet, True, True), "Dimensions")
		DimList.Add(DimensionVertical.Create(Plane.ZY, New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2, Hs2.Feet), New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2, Hs1.Feet + Hs2.Feet), Hs1, EntTran, TextSize, -0.8 * W.Feet, True, True), "Dimensions")
		DimList.Add(DimensionVertical.Create(Plane.ZY, New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2), New devDept.Geometry.Point3D(-L.Feet / 2, W1.Feet / 2, Hs1.Feet + Hs2.Feet), H, EntTran, TextSize, -W.Feet, True, True), "Dimensions")

		Return DimList
	End Function

#End Region

#Region "Wind Panels" '==========================================================

	Public Overrides Function Panels() As ClsPanel_Collection
		Dim result As New ClsPanel_Collection
		' Returns no panels when Hs1 is Nothing or zero.
		If Hs1 Is Nothing OrElse Hs1.Feet.IsZero Then Return result

		' The first high block is centered at the origin with height Hs1 + Hs2. Its -Y wall starts
		' at grade and its +Y wall starts at Hs2, where the low roof meets it. With the defaults
		' that wall spans 10 to 20 ft.
		result.Add(PanelModule(W1.Feet, L.Feet, Hs1.Feet + Hs2.Feet, 0, Hs2.Feet, New devDept.Geometry.Point2D(0, 0)))
		' The low block is centered at W1/2 + W2/2 (20 ft with the defaults) with height Hs2. Its
		' -Y base equals its height, so it gets no -Y wall. Its +Y base is Hs2 when a second high
		' block abuts it, otherwise grade.
		result.Add(PanelModule(W2.Feet, L.Feet, Hs2.Feet, Hs2.Feet, If(Nhi = "2", Hs2.Feet.Value, 0), New devDept.Geometry.Point2D(0, W1.Feet / 2 + W2.Feet / 2)))
		If Nhi = "2" Then
			' The second high block sits beyond the low block, and its -Y wall starts at the low
			' roof level Hs2.
			result.Add(PanelModule(W3.Feet, L.Feet, Hs1.Feet + Hs2.Feet, Hs2.Feet, 0, New devDept.Geometry.Point2D(0, W1.Feet / 2 + W2.Feet + W3.Feet / 2)))
		End If

		Return result
	End Function

	''' <summary>
	''' Builds the walls and flat roof of one rectangular block of width _W (Y) by _L (X), centered
	''' at CenterPoint. The ±Y walls start at the given base heights.
	''' </summary>
	Private Function PanelModule(_W As Double, _L As Double, Ht As Double, WallBaseNegY As Double, WallBasePosY As Double, CenterPoint As devDept.Geometry.Point2D) As ClsPanel_Collection

		' The corner order is 0:(-L/2,-W/2), 1:(-L/2,+W/2), 2:(+L/2,+W/2), 3:(+L/2,-W/2). The
		' panel definitions below rely on these indexes.
		Dim PanelLL As New List(Of devDept.Geometry.Point3D)
		With PanelLL
			.AddAbsolute(-_L / 2, -_W / 2, 0)
			.AddAbsolute(-_L / 2, _W / 2, 0)
			.AddAbsolute(_L / 2, _W / 2, 0)
			.AddAbsolute(_L / 2, -_W / 2, 0)
		End With

		PanelLL = PanelLL.Move(CenterPoint.X, CenterPoint.Y, 0)

		' Each lifted copy starts from the moved footprint and rises to the roof height or to a
		' wall base height.
		Dim PanelUL As List(Of devDept.Geometry.Point3D) = PanelLL.Clone.Move(0, 0, Ht)
		Dim PanelBaseNegY As List(Of devDept.Geometry.Point3D) = PanelLL.Clone.Move(0, 0, WallBaseNegY)
		Dim PanelBasePosY As List(Of devDept.Geometry.Point3D) = PanelLL.Clone.Move(0, 0, WallBasePosY)

		Dim Panels As New ClsPanel_Collection
		With Panels
			' The ±X end walls always run from grade to Ht.
			.Add("Wall_-X", "Trapezoid", PanelLL(1), PanelLL(0), PanelUL(1), PanelUL(0), "Wall", "")
			.Add("Wall_+X", "Trapezoid", PanelLL(3), PanelLL(2), PanelUL(3), PanelUL(2), "Wall", "")
			' A Y wall is added only when Ht is strictly above its base. The low block, where Ht
			' equals the base at Hs2, therefore gets none.
			If Ht > WallBaseNegY Then
				.Add("Wall_-Y", "Trapezoid", PanelBaseNegY(0), PanelBaseNegY(3), PanelUL(0), PanelUL(3), "Wall", "")
			End If
			If Ht > WallBasePosY Then
				.Add("Wall_+Y", "Trapezoid", PanelBasePosY(2), PanelBasePosY(1), PanelUL(2), PanelUL(1), "Wall", "")
			End If

			' The flat roof panel covers the whole footprint at height Ht.
			.Add("Roof_-Y", "Trapezoid", PanelUL(0), PanelUL(3), PanelUL(1), PanelUL(2), "", "")

		End With
		Return Panels

	End Function

	''' <summary>
	''' The Panel argument is not used. For Y winds the distance is measured to y = 0, the center of
	''' the first high block.
	''' </summary>
	Public Overrides Function Dist_Windward_Edge_To_Centroid(WindDirection As String, Panel As ClsPanel) As Double
		Select Case WindDirection
			Case "Parallel to Ridge", "Wind Dir +X" 'Wind Direction +X
				Return L_WidthParToWind(WindDirection) / 2 + Overhangs.NegX.Width
			Case "Parallel to Ridge -X", "Wind Dir -X" 'Wind DIrection -X
				Return L_WidthParToWind(WindDirection) / 2 + Overhangs.PosX.Width
			Case "Normal to Ridge", "Wind Dir +Y" 'Wind Direction +Y
				Return W1.Feet / 2 + Overhangs.NegY.Width
			Case "Normal to Eave", "Wind Dir -Y" 'Wind Direction -Y
				' With Nhi "1" and the defaults this is 0 + 20 + 10 = 30 ft, plus the +Y overhang.
				Return If(Nhi = "2", W3.Feet, 0) + W2.Feet + W1.Feet / 2 + Overhangs.PosY.Width
			Case Else
				Return 0
		End Select

	End Function

	Public Overrides Function Struc_Elev_List() As IEnumerable(Of Double)
		' Returns the low roof top, the high roof top and the base, each raised by Helev. With the
		' defaults and a zero Helev these are 10, 20 and 0 ft.
		Return New Double() {Hs2.Feet + Helev.Feet, Hs1.Feet + Hs2.Feet + Helev.Feet, Helev.Feet}
	End Function

#End Region
End Class
