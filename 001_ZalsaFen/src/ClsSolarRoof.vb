' Models a grid of solar panels mounted above a building roof for wind-load work, with a Section
' choice between 29.4.3 and 29.4.4. All inputs are Units entries created in the constructor;
' setting Section or editing inputs leads to Validate, which rebuilds range errors and then
' refreshes settings, bindings and the 3D view. Geometry comes from the Building held by
' ASCE.Standard. Panels starts from the building's own panels and adds one trapezoid per solar
' panel, placed by row and column pitch and raised above the roof height found by Calc_Roof_Loc.
' FileIO persists the same inputs under keys prefixed "Solar.".
Imports System.ComponentModel
Imports System.Windows.Media.Animation
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Colors
Imports ZalsaDex.General
Imports ZalsaDex.HelpOutput
Imports ZalsaFen.MainMenuGlobal
''' <summary>
''' Building, and through it the overhangs, roof type and heights, is read from ASCE.Standard on
''' each access, so methods that read Building need ASCE and its Standard to be set; otherwise
''' Building is Nothing.
''' </summary>
<Serializable> Public Class ClsSolarRoof : Inherits ClsStructureBase : Implements IUserInput, IStructure

	''' <summary>
	''' Order matters: the first entry, "29.4.4", is both the field default and the fallback for any
	''' value not in the list.
	''' </summary>
	Public ReadOnly Property SectionList As New List(Of String) From {"29.4.4", "29.4.3"}
	Private _Section As String = SectionList.First
	Public Property Section As String
		Get
			Return _Section
		End Get
		Set(value As String)
			' An unknown value such as "29.4.5" is replaced by "29.4.4" rather than rejected, and
			' Validate then runs so the section limits are rechecked at once.
			If value.In(SectionList) Then _Section = value Else _Section = SectionList.First
			Validate()
		End Set
	End Property
	Public ReadOnly Property SectionVisibility As Boolean
		Get
			' The section dropdown is shown only when the standard's runtime type is one of these
			' two classes.
			Return ASCE.Standard.GetType.In({GetType(ClsASCE7_16), GetType(ClsASCE7_22)})
		End Get
	End Property
	Public Property SectionUI As UIDropDown

	Public Property Hny As Units.Length
	Public Property Hpy As Units.Length
	Public Property Lp As Units.Length

	''' <summary>
	''' The result is in degrees. Feet are used for all three lengths, and only their ratio matters,
	''' so the unit choice does not change the angle.
	''' </summary>
	Public ReadOnly Property WPanelSlopeValue
		Get
			' Abs lets either end be the higher one. For example, Hny = 10 in, Hpy = 24 in and Lp
			' = 65 in give asin(14/65) = 12.44°. A ratio beyond ±1, or Lp = 0, gives NaN. Validate
			' flags Lp <= 0 and a gap difference larger than Lp.
			Return Math.Abs(Math.Asin((Hpy.Feet - Hny.Feet) / Lp.Feet)) * 180 / Math.PI
		End Get
	End Property
	Public Property WPanelSlope As Units.Angular
	Public Property Wp As Units.Length

	Public Property Nrows As Units.Integer
	Public Property Ncols As Units.Integer
	Public Property Sr As Units.Length
	Public Property Sc As Units.Length

	Public Property Xstart As Units.Length
	Public Property Ystart As Units.Length
	''' <summary>
	''' Wind-direction widths come straight from the building; the panels add nothing to them.
	''' </summary>
	Public Overrides Function B_WidthNormToWind(WindDirection As String) As Double
		Return Building.B_WidthNormToWind(WindDirection)
	End Function
	Public Overrides Function L_WidthParToWind(WindDirection As String) As Double
		Return Building.L_WidthParToWind(WindDirection)
	End Function

	''' <summary>
	''' This list is also passed to HelpBuilder.Standard in Help.
	''' </summary>
	Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
		Get
			Return {HelpButtonUI, SectionUI, Hny, Hpy, Lp, Wp, WPanelSlope, Nrows, Ncols, Sr, Sc, Xstart, Ystart}
		End Get
	End Property

	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
		Get
			' Intro text, a video, two links and a figure are collected first, then handed to
			' HelpBuilder.Standard together with UIEntries.
			Dim Output As New ClsOutput_Collection
			Output.AddLineMulti("ASCE 7 has a method for calculating wind loads on a solar panel or solar panel array.  The parameters are specified for the panels.  The user will then obtain a table that shows the pressures for an Exposed and Not exposed panel, and the designer will determine which panels should be considered exposed or not exposed.  Here are some additional resources for this analysis:")
			Output.AddBlank()
			Output.AddVideo("GPIJroW3RIw")
			Output.AddBlank()
			Output.AddURL("", "https://www.windsoftware.example/how-to-solar-panel-wind-pressure/", "How to find wind pressure on solar panels")
			Output.AddBlank()
			Output.AddURL("", "https://help.windsoftware.example/a/solutions/articles/43000625905", "Knowledge based article about Solar arrays")
			Output.AddBlank()
			Output.AddImage("A716_Fig29_4_7", 350)
			Output.AddBlank()
			Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Solar Panel(s) on Roof", "Solar Panel(s) on Roof", "", "", Output.[With](), TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Public Overrides Sub Validate()
		' DisableValidation acts as a re-entrancy guard. It is set before any error or
		' property-change call, so setters or notifications that call Validate again during this
		' run return at once, and it is cleared only at the end.
		If DisableValidation Then Exit Sub
		DisableValidation = True
		' Errors are rebuilt from scratch on each run, so an input that has been corrected loses
		' its old message.
		ClearErrorsAll()


		If Hny.Inches <= 0 Then Hny.AddError($"{Hny}({Hny.Inches}) must be > 0 in.")
		If Hpy.Inches <= 0 Then Hpy.AddError($"{Hpy}({Hpy.Inches}) must be > 0 in.")
		If Lp.Inches <= 0 Then Lp.AddError($"{Lp}({Lp.Inches}) must be > 0 in.")
		' For example, Hny = 10 in, Hpy = 90 in and Lp = 65 in fail, since the 80 in difference
		' exceeds 65 in.
		If Math.Abs(Hpy.Feet - Hny.Feet) > Lp.Feet Then Lp.AddError($"{Lp}({Lp.Inches}) must be >= the difference between {Hny} and {Hpy}.")
		If Wp.Inches <= 0 Then Wp.AddError($"{Wp}({Wp.Inches}) must be > 0 in.")

		' Row and column counts must be at least 1; with 0 the loops in Panels would add no solar
		' panels.
		ValueMeets("Nrows", Nrows, ">=", 1, PublicUnits.Unit.Integer, "Solar")
		ValueMeets("Ncols", Ncols, ">=", 1, PublicUnits.Unit.Integer, "Solar")

		' Spacing is bounded on both sides, from 0.25 in to 80.4 in, and Lp shares the same 80.4
		' in upper bound below.
		If Sr.Inches < 0.25 Then Sr.AddError($"{Sr}({Sr.Inches}) must be >= 0.25 in.")
		If Sc.Inches < 0.25 Then Sc.AddError($"{Sc}({Sc.Inches}) must be >= 0.25 in.")
		If Sr.Inches > 80.4 Then Sr.AddError($"{Sr}({Sr.Inches}) must be <= 80.4 in.")
		If Sc.Inches > 80.4 Then Sc.AddError($"{Sc}({Sc.Inches}) must be <= 80.4 in.")

		If Lp.Inches > 80.4 Then Lp.AddError($"{Lp}({Lp.Inches}) must be <= 80.4 in.")

		' Only the two listed sections add limits. FileIO writes _Section directly, so a value
		' outside them reaches Case Else and adds none.
		Select Case Section
			Case "29.4.3"
				' Under 29.4.3 the roof itself must be at most 7°, so this error is attached to
				' Section rather than to a panel input.
				If Building.Slope_Deg > 7 Then Me.AddError(NameOf(Section), $"Building's Roof Slope({Building.Slope_Deg:0.##}) must be <= 7 Deg", Me.Header)
				If WPanelSlope.Degrees > 35 Then WPanelSlope.AddError($"Solar Panel Angle ({WPanelSlope.Degrees:0.##}) must be <= 35 Deg.  Adjust {Hny}, {Hpy}, or {Lp} to correct.")
				' Gap limits depend on which end is higher. Equal gaps are each capped at 24 in,
				' while a tilted panel allows 24 in at the lower end and 48 in at the higher one.
				' For example, Hny = 20 in with Hpy = 40 in passes, but Hny = 30 in with Hpy = 40
				' in flags Hny.
				If Hny.Inches = Hpy.Inches Then
					If Hny.Inches > 24 Then Hny.AddError($"{Hny}({Hny.Inches}) must be <= 24 in.")
					If Hpy.Inches > 24 Then Hpy.AddError($"{Hpy}({Hpy.Inches}) must be <= 24 in.")

				ElseIf Hny.Inches < Hpy.Inches Then
					If Hny.Inches > 24 Then Hny.AddError($"{Hny}({Hny.Inches}) must be <= 24 in.")
					If Hpy.Inches > 48 Then Hpy.AddError($"{Hpy}({Hpy.Inches}) must be <= 48 in.")
				Else
					If Hny.Inches > 48 Then Hny.AddError($"{Hny}({Hny.Inches}) must be <= 48 in.")
					If Hpy.Inches > 24 Then Hpy.AddError($"{Hpy}({Hpy.Inches}) must be <= 24 in.")
				End If


			Case "29.4.4"
				' 29.4.4 needs a nearly parallel panel: with Lp = 65 in, ω ≤ 2° allows a gap
				' difference of only about 2.27 in (65·sin 2°).
				If WPanelSlope.Degrees > 2 Then WPanelSlope.AddError($"Solar Panel Angle ({WPanelSlope.Degrees:0.##}) must be <= 2 Deg.  Adjust {Hny}, {Hpy}, or {Lp} to correct.")
				If Hny.Inches > 10 Then Hny.AddError($"{Hny}({Hny.Inches}) must be <= 10 in.")
				If Hpy.Inches > 10 Then Hpy.AddError($"{Hpy}({Hpy.Inches}) must be <= 10 in.")

			Case Else

		End Select

		' Runs only when ASCE is set; the settings' own criteria are rechecked after the solar
		' inputs.
		If ASCE IsNot Nothing Then
			ASCE.Settings.ValidateCriteria()
		End If
		' The derived angle and the section are announced explicitly, then every entry is
		' refreshed and the 3D view redrawn while the guard is still set.
		RaisePropertyChanged("WPanelSlope")
		RaisePropertyChanged("Section")

		IEntryHelper.RaisePropertyChangedAll(Me)
		EyeShotWind1.UpdateEyeshot()

		DisableValidation = False
	End Sub
	''' <summary>
	''' Returns Nothing when ASCE or its Standard is missing, and in that case the setter does
	''' nothing.
	''' </summary>
	Public Property Building As ClsBuilding
		Get
			Return ASCE?.Standard?.Building
		End Get
		Set(value As ClsBuilding)
			If ASCE?.Standard IsNot Nothing Then ASCE.Standard.Building = value
		End Set
	End Property
	''' <summary>
	''' Used by Roof_Panel and Panels to widen the roof and to shift the panel origin by each
	''' overhang width.
	''' </summary>
	Private ReadOnly Property Overhangs As ClsOverhang_Collection
		Get
			Return Building.Overhangs
		End Get
	End Property
	Sub New()
		' The dropdown is bound by property name, and its visibility is evaluated per instance
		' through SectionVisibility.
		Dim T_Section As New UIDropDown(Me, NameOf(Section), "Section", $"{Ref.Sec}29.4.3 applies to buildings of all heights with flat, gable or hip roofs with slopes ≤ 7°. {Ref.Sec}29.4.4 applies to buildings of all heights and roof slopes.", "SectionUI") With {.Description = "MWFRS Section"}
		T_Section.SetVisibility = Function(x As ClsSolarRoof) x.SectionVisibility
		T_Section.BindItemSource = NameOf(SectionList)
		Me.SectionUI = T_Section

		Hny = New Units.Length(Me, Html.Subscript("h", "ny"), "Gap between Panel & Roof (-Y)", "The gap (Perpendicular to roof) from the roof surface to the Panel at the -Y end of the panel", , NameOf(Hny)) With {.Header = Html.Subscript("h", "ny")}
		Hpy = New Units.Length(Me, Html.Subscript("h", "py"), "Gap between Panel & Roof (+Y)", "The Gap (Perpendicular to roof) from the roof surface to the Panel at the +Y end of the Panel.", , NameOf(Hpy)) With {.Header = Html.Subscript("h", "py")}

		Lp = New Units.Length(Me, Html.Subscript("L", "p"), "Panel Chord Length", "The solar panel chord length which is the panel length along the slope of the roof.", , NameOf(Lp)) With {.Header = Html.Subscript("L", "p")}

		' WPanelSlope is tied by name to WPanelSlopeValue through BaseOverride, and its entry is
		' disabled, so the angle shown comes from Hny, Hpy and Lp rather than from typing.
		Dim T_WPanelSlope As New Units.Angular(Me, "ω", "Solar Panel Angle to Roof Surface", $"The Angle that the solar panel makes with the roof surface: ASin(({Hpy}-{Hny})/{Lp})•180°/π", , NameOf(WPanelSlope)) With {.BaseOverride = NameOf(WPanelSlopeValue)}
		T_WPanelSlope.SetEnable = Function(x As ClsSolarRoof) False
		Me.WPanelSlope = T_WPanelSlope

		Wp = New Units.Length(Me, Html.Subscript("W", "p"), "Panel Chord Width", "The solar panel chord width which is the length along the ridge of the building.", , NameOf(Wp)) With {.Header = Html.Subscript("W", "p")}

		Nrows = New Units.Integer(Me, Html.Subscript("N", "rows"), "Number of Rows", "The number of rows of panels in the direction perpendicular to the building ridge.  Enter 1 if only a single solar panel is being modeled.", , NameOf(Nrows)) With {.Header = Html.Subscript("N", "rows")}

		Ncols = New Units.Integer(Me, Html.Subscript("N", "cols"), "Number of Columns", "Enter the number of Columns of panels, in the direction parallel with the building ridge.  Enter 1 if only a single solar panel is being modeled.", , NameOf(Ncols)) With {.Header = Html.Subscript("N", "cols")}

		Sr = New Units.Length(Me, Html.Subscript("S", "r"), "Spacing between Rows", $"Enter the spacing of the panel rows in the direction perpendicular to the ridge.  This is the space between two adjacent panels.  Please keep in mind that this spacing is measured along the slope of the roof (if applicable) and also takes into consideration the Solar Panel projection of Lp onto the surface of the roof.  Not used if {Nrows} = 1.", , NameOf(Sr)) With {.Header = Html.Subscript("S", "r")}
		Sc = New Units.Length(Me, Html.Subscript("S", "c"), "Spacing between Columns", $"Enter the distance between the panels in the direction parallel to the ridge.  This is the space between two adjacent panels.  Not used if a {Ncols} = 1.", , NameOf(Sc)) With {.Header = Html.Subscript("S", "c")}

		Xstart = New Units.Length(Me, Html.Subscript("X", "start"), "X Distance to Corner", "Enter the X distance from the Corner of the building roof (-x & -y) to the starting corner of the solar panel.  The building reference point is the corner of the roof.", , NameOf(Xstart)) With {.SetDefaultImperial = "Feet", .SetDefaultMetric = "Meters"}
		Ystart = New Units.Length(Me, Html.Subscript("Y", "start"), "Y Distance to Corner", "Enter the Y distance from the Corner of the building roof (-x & -y) to the starting corner of the solar panel.  The building reference point is the corner of the roof.", , NameOf(Ystart)) With {.SetDefaultImperial = "Feet", .SetDefaultMetric = "Meters"}


		' These defaults give a flat panel (equal 10 in gaps) of 65 by 39 in, 5 ft from the -x,-y
		' roof corner, which meets the gap and angle limits of both sections.
		Lp.Inches.Value = 65 'Roughly - not a limit
		Wp.Inches.Value = 39 'Roughly - not a limit

		Hny.Inches.Value = 10
		Hpy.Inches.Value = 10

		Sr.Inches.Value = 12
		Sc.Inches.Value = 12

		Nrows.Value = 1
		Ncols.Value = 1
		Xstart.Feet.Value = 5
		Ystart.Feet.Value = 5

		Name = "Solar Panels on Roof"

		TTip = MultiLine("A solar panel or an array of solar panels mounted to the roof of a building.")

		GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip,
														   .ImageSource = "/Resources/General/Wizard/Structures/SolarPanel.png"}

		Header = Name
		UpdateHelp(Name)
		' Clearing DisableValidation last lets later edits run Validate once every entry exists.
		DisableValidation = False
	End Sub

	Public Overrides Function GetLayers() As String()
		Return {"Dimensions", "Wall", "Roof", "Overhang", "Soffit", "Parapet", "Floor", "Stilts", "Substructure", "Other", "Solar"}
	End Function
	''' <summary>
	''' Keys are "Solar." plus a name. Hny and Hpy use the lowercase keys "hny" and "hpy", so
	''' renaming any key changes which stored entry it matches. Section goes through _Section,
	''' skipping the setter's fallback and Validate. Lengths go through their Feet views, so the
	''' numbers passed here (10 ft for Lp, 1 ft for the gaps) are in feet, unlike the inch defaults
	''' set in the constructor.
	''' </summary>
	Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO

		prefix &= $"Solar."
		ValretroFileIO.LineIO(prefix & NameOf(Section), _Section, "29.4.4")
		Lp.Feet.LineIO(prefix & NameOf(Lp), 10)
		Wp.Feet.LineIO(prefix & NameOf(Wp), 5)

		Hny.Feet.LineIO(prefix & "hny", 1)
		Hpy.Feet.LineIO(prefix & "hpy", 1)

		Sr.Feet.LineIO(prefix & NameOf(Sr), 5)
		Sc.Feet.LineIO(prefix & NameOf(Sc), 5)

		Nrows.All.LineIO(prefix & NameOf(Nrows), 1)
		Ncols.All.LineIO(prefix & NameOf(Ncols), 1)

		Xstart.Feet.LineIO(prefix & NameOf(Xstart), 5)
		Ystart.Feet.LineIO(prefix & NameOf(Ystart), 5)

	End Sub

	Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
		Return InputEchoBuilder.Standard(Me, 0, "Solar Roof Panel Inputs", "Solar Roof Panel Inputs")
	End Function

	''' <summary>
	''' Built fresh on each call from the current gaps; for example, Hny = 10 in and Hpy = 24 in
	''' give h1 = 10 in and h2 = 24 in.
	''' </summary>
	Public Function h1() As Units.Length
		Dim T = New Units.Length(Me, Html.Subscript("h", "1"), $"Dist from Roof to Lower Panel Edge: Min({Hny}, {Hpy})", Nothing, PublicConst.Sign.Any, NameOf(h1))
		T.SetDefaultValue = Units.Length.From.Inches(Math.Min(Hny.Inches, Hpy.Inches))
		Return T

	End Function
	Public Function h2() As Units.Length
		Dim T = New Units.Length(Me, Html.Subscript("h", "2"), $"Dist from Roof to Upper Panel Edge: Max({Hny}, {Hpy})", Nothing, PublicConst.Sign.Any, NameOf(h2))
		T.SetDefaultValue = Units.Length.From.Inches(Math.Max(Hny.Inches, Hpy.Inches))
		Return T
	End Function
	''' <summary>
	''' Builds the -Y roof plane as a trapezoid extended by the overhangs. For Flat and Monoslope it
	''' spans the full width, from RHt at -Y to EHt at +Y. For Gabled and Hipped it runs from the
	''' eave at EHt up to the ridge at Y = 0, and Hipped narrows the ridge edge to the hip length.
	''' Any other roof type leaves the corner points unset.
	''' </summary>
	Public Function Roof_Panel() As ClsPanel
		Dim Overhang_NegX As Double = Overhangs.NegX().Width
		Dim Overhang_PosX As Double = Overhangs.PosX().Width
		Dim Overhang_NegY As Double = Overhangs.NegY().Width
		Dim Overhang_PosY As Double = Overhangs.PosY().Width

		Dim RoofPanel As New ClsPanel
		Dim RoofLength = Building.WidthNorm_To_Ridge
		Dim RoofHorizontal = Building.Length_Of_Ridge
		Dim EHt = Building.EHt
		Dim RHt = Building.RHt

		With RoofPanel 'Calculate the points of the roof
			.Shape = "Trapezoid"
			.Location = "Roof_-Y"
			Select Case Building.RoofType
				Case "Flat", "Monoslope" 'The location of the Roof differs for all the various roof types.
					.PtLwrLeft = New Point3D(-RoofHorizontal / 2 - Overhang_NegX, -RoofLength / 2 - Overhang_NegY, RHt)  'Corner at roof, back left
					.PtLwrRight = New Point3D(RoofHorizontal / 2 + Overhang_PosX, -RoofLength / 2 - Overhang_NegY, RHt) ' Corner at Roof, back right

					.PtUprLeft = New Point3D(-RoofHorizontal / 2 - Overhang_NegX, RoofLength / 2 + Overhang_PosY, EHt)
					.PtUprRight = New Point3D(RoofHorizontal / 2 + Overhang_PosX, RoofLength / 2 + Overhang_PosY, EHt)
				Case "Gabled"

					.PtLwrLeft = New Point3D(-RoofHorizontal / 2 - Overhang_NegX, -RoofLength / 2 - Overhang_NegY, EHt)  'Corner at roof, back left
					.PtLwrRight = New Point3D(RoofHorizontal / 2 + Overhang_PosX, -RoofLength / 2 - Overhang_NegY, EHt) ' Corner at Roof, back right

					.PtUprLeft = New Point3D(-RoofHorizontal / 2 - Overhang_NegX, 0, RHt)
					.PtUprRight = New Point3D(RoofHorizontal / 2 + Overhang_PosX, 0, RHt)

				Case "Hipped"
					.PtLwrLeft = New Point3D(-RoofHorizontal / 2 - Overhang_NegX, -RoofLength / 2 - Overhang_NegY, EHt)  'Corner at roof, back left
					.PtLwrRight = New Point3D(RoofHorizontal / 2 + Overhang_PosX, -RoofLength / 2 - Overhang_NegY, EHt) ' Corner at Roof, back right

					.PtUprLeft = New Point3D(-Building.Hipped.HipLen.Feet / 2, 0, RHt)
					.PtUprRight = New Point3D(Building.Hipped.HipLen.Feet / 2, 0, RHt)

				Case Else
			End Select
			'End of RoofPanel calculation
		End With

		Return RoofPanel
	End Function

	''' <summary>
	''' A Vector3D built from two points holds their difference, so Wl.X is the eave length along X
	''' and Wl2.Y is the plane's depth in Y. For example, a 60 ft gabled roof 40 ft wide with no
	''' overhangs gives 60 and 20, so Calc_Wl returns 60 and Calc_Ws returns 20.
	''' </summary>
	Public Function Calc_Wl() As Double
		Dim RoofPanel = Roof_Panel()
		Dim Wl = New Vector3D(RoofPanel.PtLwrLeft, RoofPanel.PtLwrRight)
		Dim Wl2 = New Vector3D(RoofPanel.PtLwrLeft, RoofPanel.PtUprLeft)
		Return {Wl.X, Wl2.Y}.Max()
	End Function
	Public Function Calc_Ws() As Double
		Dim RoofPanel = Roof_Panel()
		Dim Ws = New Vector3D(RoofPanel.PtLwrLeft, RoofPanel.PtLwrRight)
		Dim Ws2 = New Vector3D(RoofPanel.PtLwrLeft, RoofPanel.PtUprLeft)
		Return {Ws.X, Ws2.Y}.Min()
	End Function

	Public Function Calc_hpt() As Units.Length
		'This function will calculate the height of the parapet.
		Dim TempUnitLength = New Units.Length(Me, Html.Subscript("h", "pt"), "Height of Parapet", Nothing, PublicConst.Sign.Any, NameOf(Calc_hpt)) 'This variable is going to be assigned the value of the height of the Parapet
		' Zero when the building has no parapet; Parapet_Ht is read as inches.
		TempUnitLength.SetDefaultValue = Units.Length.From.Inches(If(Building.Parapet.IsParapet, Building.Parapet.Parapet_Ht, 0))
		Return TempUnitLength
	End Function
	''' <summary>
	''' Returns, through ByRef, the roof height Z and the roof slope at plan position Y. Flat uses
	''' the eave height everywhere. Gabled and Hipped interpolate by |Y| between the eave at half
	''' the width and the ridge at Y = 0, with the slope's sign set by side; for example, width 40,
	''' eave 10 and ridge 20 give Z = 17.5 at Y = -5. Monoslope runs from RHt at the -Y edge to
	''' EHt_Wall at the +Y edge. Other roof types leave Z and Slope as the caller had them.
	''' </summary>
	Private Sub Calc_Roof_Loc(Y As Double, ByRef Z As Double, ByRef Slope As Double)
		Select Case Building.RoofType
			Case "Flat"
				Z = Building.EHt
				Slope = 0
				Exit Sub
			Case "Gabled"
				Dim AbsY As Double = Math.Abs(Y)
				Z = Interpolate_LinLin(Building.WidthNorm_To_Ridge / 2, AbsY, 0, Building.Gabled.EHt_Wall, Building.Gabled.RHt, True)
				Slope = If(Y < 0, Building.Slope_Deg, -Building.Slope_Deg)
			Case "Monoslope"
				Z = Interpolate_LinLin(-Building.WidthNorm_To_Ridge / 2, Y, Building.WidthNorm_To_Ridge / 2, Building.MonoSlope.RHt, Building.MonoSlope.EHt_Wall, True)
				Slope = -Building.Slope_Deg
			Case "Hipped"
				Dim AbsY As Double = Math.Abs(Y)
				Z = Interpolate_LinLin(Building.WidthNorm_To_Ridge / 2, AbsY, 0, Building.Hipped.EHt_Wall, Building.Hipped.RHt, True)
				Slope = If(Y < 0, Building.Slope_Deg, -Building.Slope_Deg)
			Case Else
				Exit Sub
		End Select
	End Sub

	Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
		Return Building.Ht(Output)
	End Function
	Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
		' The origin is the -x,-y roof corner including overhangs, so Xstart = 5 ft on a 60 ft
		' ridge with a 1 ft -X overhang gives X = 5 - 30 - 1 = -26 ft.
		Dim X As Double = Xstart.Feet.Value - Building.Length_Of_Ridge() / 2 - Overhangs.NegX().Width
		Dim Y As Double = Ystart.Feet.Value - Building.WidthNorm_To_Ridge / 2 - Overhangs.NegY().Width
		' Solar panels are appended to the building's panel collection, so the result holds both.
		Dim AllPanels As ClsPanel_Collection = Building.Panels()
		' Columns form the outer loop and rows the inner one; Generate_Solar_Panel receives row J
		' before column I.
		For I = 1 To Ncols.Value ' @ColNum = 1 To Ncols
			For J = 1 To Nrows.Value ' @RowNum = 1 To Nrows
				' Column pitch is width plus spacing, for example 39 in + 12 in = 4.25 ft. Row
				' pitch is Sr plus the panel's projected chord, scaled by the cosine of the roof
				' slope: with Sr = 1 ft, Lp = 65 in and ω = 0 on a flat roof it is 1 + 5.417 =
				' 6.417 ft.
				Dim PanelX As Double = X + (I - 1) * (Sc.Feet + Wp.Feet)
				Dim PanelY As Double = Y + (J - 1) * ((Sr.Feet + Lp.Feet * Math.Cos(WPanelSlope.Radians)) * Math.Cos(DegToRad(Building.Slope_Deg)))
				AllPanels.Add(Generate_Solar_Panel(PanelX, PanelY, J, I))
			Next J
		Next I
		Return AllPanels
	End Function
	Private Function Generate_Solar_Panel(X As Double, Y As Double, RowNum As Integer, ColNum As Integer) As ClsPanel_Collection
		Dim Height As Double
		Dim Slope1 As Double
		Dim Slope2 As Double
		Dim Slope3 = WPanelSlope.Degrees
		Dim Roof_Y_Neg = Y
		' The +Y edge in plan uses the panel angle plus the roof slope; with ω = 0 on a flat roof
		' it sits Lp further along Y.
		Dim Roof_Y_Pos = Y + Lp.Feet * Math.Cos(DegToRad(Slope3 + Building.Slope_Deg))

		'Step 1: Calculate the height and Slope of the Solar Panel				
		Calc_Roof_Loc(Roof_Y_Neg, Height, Slope1)
		' The second call stores the roof height at the +Y edge in Slope2 and overwrites Slope1
		' with the slope there; Slope2 is then used as the base height of the upper corners.
		Calc_Roof_Loc(Roof_Y_Pos, Slope2, Slope1)


		' Lower corners sit Hny above the roof at the -Y edge and upper corners sit Hpy above it
		' at the +Y edge; Desc records "row-col", for example "2-3".
		Dim Panel As New ClsPanel With {
			.PtLwrLeft = New Point3D(X, Roof_Y_Neg, Height + Hny.Feet),
			.PtLwrRight = New Point3D(X + Wp.Feet, Roof_Y_Neg, Height + Hny.Feet),
			.PtUprLeft = New Point3D(X, Roof_Y_Pos, Slope2 + Hpy.Feet),
			.PtUprRight = New Point3D(X + Wp.Feet, Roof_Y_Pos, Slope2 + Hpy.Feet),
			.Shape = "Trapezoid",
			.Location = "Solar Panels on Roof",
			.Desc = $"{RowNum}-{ColNum}"
		}

		' Wrapped in a one-item collection, which is the form Panels adds to its result.
		Dim Panels As New ClsPanel_Collection
		Panels.Add(Panel)
		Return Panels
	End Function

	''' <summary>
	''' A single elevation: the building height.
	''' </summary>
	Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
		Return {Ht()}
	End Function

	''' <summary>
	''' Dimensions come from the roof type alone; the panel grid adds none.
	''' </summary>
	Public Overrides Function DimensionsEntities(TextSize As Double) As EntityList
		Return Building.CurrentRoofType.DimensionsEntities(TextSize)
	End Function
End Class
