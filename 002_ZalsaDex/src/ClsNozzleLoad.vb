' Represents one set of nozzle loads (three forces and three moments) attached to a parent nozzle,
' and moves those loads between points and coordinate systems for local nozzle checks and the
' overall stack analysis. When the API option is on, the six components, the description and the
' nominal diameter are not read from the stored fields. They are looked up in a shared table
' loaded once from an embedded resource, keyed by the parent nozzle's diameter and scaled by the
' multiplier. The transform functions clone the load, switch API off on the clone and write the
' rotated and shifted components into it. The stack summaries, weight and centre of gravity all
' read through the same API-aware getters.
Imports System.Windows
Imports devDept.Graphics
Imports ZalsaDex.ValretroFileIO
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports ZalsaDex.General
Imports System.Data

<Serializable>
Public Class ClsNozzleLoad
	Inherits StackAttachDiscrete
	Implements IUserInput, ValretroFileIO.IFileIO

	Public Overrides ReadOnly Property StackAttachLoadType As String
		Get
			Return "Point"
		End Get
	End Property

	Private _Description As String
	''' <summary>
	''' When API is on, the text is generated from the multiplier and the stored text is ignored,
	''' for example "2 x API Loads" for a multiplier of 2. The setter still stores the value, so it
	''' reappears once API is switched off.
	''' </summary>
	Public Overrides Property Description As String
		Get
			If API Then
				Return $"{APIMultiplier} x API Loads"
			Else
				Return _Description
			End If
		End Get
		Set(value As String)
			_Description = value
		End Set
	End Property
	''' <summary>
	''' Disabled while API is on, because the getter then ignores the stored description.
	''' </summary>
	Public Overrides Property DescriptionUI As New UIString(Me, "Description", "Description", "This is simply a description that Is for the users benefit.  Some examples include Inlet, Manway, etc..   Generally try to keep this input to less than 15 characters, since it will be truncated to about this length in the output due to space limitations.", "DescriptionUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _Fx As Double
	Public Property Fx As Double
		Get
			' With API on, the value is the table row for the nozzle's diameter, index 0 for Fx,
			' times the multiplier. A diameter missing from the table gives 0 rather than an
			' error. Assigning while API is on only changes the backing field, which is used again
			' once API is switched off. Fy to Mz follow the same pattern with indexes 1 to 5.
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(0) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _Fx
			End If
		End Get
		Set(value As Double)
			_Fx = value
		End Set
	End Property
	Public Property FxUI As New UIEntry(Me, "Fx", PublicConst.UITypes.Double, PublicUnits.Unit.Force.Lb_N, Html.Subscript("F", "x"), "Force acting in X direction.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -).", "FxUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _Fy As Double
	Public Property Fy As Double
		Get
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(1) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _Fy
			End If
		End Get
		Set(value As Double)
			_Fy = value
		End Set
	End Property
	Public Property FyUI As New UIEntry(Me, "Fy", PublicConst.UITypes.Double, PublicUnits.Unit.Force.Lb_N, Html.Subscript("F", "y"), "Force acting in Y direction.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -). + is acting up, and - is acting down. When considering this force as a 'Weight', it will always be assumed to be acting down.", "FyUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _Fz As Double
	Public Property Fz As Double
		Get
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(2) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _Fz
			End If
		End Get
		Set(value As Double)
			_Fz = value
		End Set
	End Property
	Public Property FzUI As New UIEntry(Me, "Fz", PublicConst.UITypes.Double, PublicUnits.Unit.Force.Lb_N, Html.Subscript("F", "z"), "Force acting in Z direction.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -).", "FzUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _Mx As Double
	Public Property Mx As Double
		Get
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(3) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _Mx
			End If
		End Get
		Set(value As Double)
			_Mx = value
		End Set
	End Property
	Public Property MxUI As New UIEntry(Me, "Mx", PublicConst.UITypes.Double, PublicUnits.Unit.Moment.Lbft_Nm, Html.Subscript("M", "x"), "Moment acting about the X axis.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -).", "MxUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _My As Double
	Public Property My As Double
		Get
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(4) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _My
			End If
		End Get
		Set(value As Double)
			_My = value
		End Set
	End Property
	Public Property MyUI As New UIEntry(Me, "My", PublicConst.UITypes.Double, PublicUnits.Unit.Moment.Lbft_Nm, Html.Subscript("M", "y"), "Moment acting about the Y axis.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -).", "MyUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	Private _Mz As Double
	Public Property Mz As Double
		Get
			If API Then
				If Dict_Loads.ContainsKey(APINomDiaInch.ToString) Then
					Return Dict_Loads(APINomDiaInch.ToString)(5) * APIMultiplier
				Else
					Return 0
				End If
			Else
				Return _Mz
			End If
		End Get
		Set(value As Double)
			_Mz = value
		End Set
	End Property
	Public Property MzUI As New UIEntry(Me, "Mz", PublicConst.UITypes.Double, PublicUnits.Unit.Moment.Lbft_Nm, Html.Subscript("M", "z"), "Moment acting about the Z axis.  The coordinate system for the loads will be dependent upon whether the user has specified Local or Global coordinate system.  The location of the loads are dependent upon where the user has specified that the loads are to be applied.  The forces will be evaluated based upon the sign entered (+ or -).", "MzUI") With {.SetEnable = Function(x As ClsNozzleLoad) Not x.API}

	''' <summary>
	''' These three strings must match the cases in the two distance functions below exactly. Any
	''' other text falls to Case Else and is treated as a load at the stack centreline.
	''' </summary>
	Public ReadOnly Property LoadsAppliedList As List(Of String)
		Get
			Dim Output As New List(Of String)
			With Output
				.Add("End of Nozzle")
				.Add("Centerline of Stack")
				.Add("Nozzle-Shell Junction")
			End With
			Return Output
		End Get
	End Property

	Public Property LoadsApplied() As String
	Public Property LoadsAppliedUI As New UIDropDown(Me, "LoadsApplied", "Loads Applied", "Specify the location where the loads that have been entered are applied.  These could be at the end of the nozzle (Flange), intersection of the shell and nozzle or at the intersection of the centerline of the stack and nozzle.  These are best illustrated by going to the 'Reference Drawing' for a graphical representation.  ValretroStack will take the loads and transform them as needed in the analysis.  For example, WRC 107/537 requires loads be at the Nozzle to Shell intersection, and the overall stack analysis needs loads to be transformed to the center-line of the stack.  These transformations happen automatically within ValretroStack as needed.", "LoadsAppliedUI") With {.BindItemSource = NameOf(LoadsAppliedList), .Justify = HorizontalAlignment.Left}

	Public Overrides ReadOnly Property LoadTypeList As IEnumerable(Of String)
		Get
			Return {"None", "Dead", "Live", "Operating"}
		End Get
	End Property
	Public Overrides Property LoadTypeUI As New UIDropDown(Me, "LoadType", "Load Type", "The load type that is specified dictates which load case(s) the loads are considered in within the overall stack analysis.  Since these forces generally represent forces imposed from connected piping on the nozzle, it is assumed that only one set of loads can occur at any given time.  Therefore if multiple load cases are entered with the same load type, then the software will attempt to determine the worst load and use it in the analysis.  For example, if two load cases were entered with the 'Load Type' of 'Dead', then the software would determine which produced the highest moment at the base of the structure and then use that in the Stack analysis.  In the case of the WRC local analysis of the nozzle, all load cases are considered.  The load type plays no role in the WRC 107/537 local analysis, it is only used for the overall stack load combinations. If you DO NOT want the loads considered in the Overall Stack Analysis, then specify the load type as 'None'.", "LoadTypeUI") With {.BindItemSource = NameOf(LoadTypeList)}

	Public ReadOnly Property LocOrGlobList As List(Of String)
		Get
			Dim Output As New List(Of String)
			With Output
				.Add("Local")
				.Add("Global")
			End With
			Return Output
		End Get
	End Property
	Public Property Locorglob() As String
	Dim TT_LocOrGlob = "Specify whether the loads entered are based upon the Local Or Global coordinate system.  The local Is referring To the local nozzle coordinate system, where x Is acting along the centerline of the nozzle, and the y axis is perpendicular to the x axis directed upward.  These are best visualized by looking at the reference drawing.  Global coordinates are those used In the overall stack analysis. "
	Public Property LocOrGlobaUI As New UIDropDown(Me, "Locorglob", "Local/" & Environment.NewLine & "Global", TT_LocOrGlob, "LocOrGlobaUI") With {.BindItemSource = NameOf(LocOrGlobList)}

	''' <summary>
	''' Setting the value is filtered: unless the nozzle local stress flag is on, the stored value
	''' is forced to False whatever the user picks.
	''' </summary>
	Public Property WRC107 As New Units.Boolean(Me, "WRC" & Environment.NewLine & "107/537", "", "This Is a PRO feature ONLY.  Checking this column will initiate ValretroStack To perform a WRC 107/537 analysis Of Each Set Of loads entered On the nozzle.  The resulting unity ratio will be displayed In the output For all loads, but only the loads producing the highest stress ratio will be shown In detail In the output.  WRC 107 Is a commonly known standard For evaluating local stress On a cylindrical shell due To a round Or rectangular attachment (In our Case nozzle), And WRC 537 Is an updated version Of this standard With more numerical approximations Of the WRC 107 curves.", "WRC107") With {.SetEnable = Function(x As ClsNozzleLoad) Flags.Stack.NozzleLocalStress, .BaseOverrideSet = Sub(x As ClsNozzleLoad, Value As Boolean) WRC107.NativeValue = If(Flags.Stack.NozzleLocalStress, Value, False)}

	'WRC 107 UI Input

	'Nozzle API Loads UI
	Private Sub UpdateLoads()
		' Raises notifications for every property whose getter depends on API, the multiplier or
		' the diameter, so bound UI cells refresh after any of those change.
		RaisePropertyChanged(NameOf(Description))
		RaisePropertyChanged(NameOf(Fx))
		RaisePropertyChanged(NameOf(Fy))
		RaisePropertyChanged(NameOf(Fz))
		RaisePropertyChanged(NameOf(Mx))
		RaisePropertyChanged(NameOf(My))
		RaisePropertyChanged(NameOf(Mz))
		RaisePropertyChanged(NameOf(APINomDiaDual))
		IEntryHelper.RaisePropertyChangedAll(Me)
	End Sub

	''' <summary>
	''' Toggling the box refreshes the derived values through UpdateLoads, since the getters switch
	''' between stored and table values.
	''' </summary>
	Public Property API As New Units.Boolean(Me, "API Loads", "", "Checking this box will calculate nozzle loads per API-660/API-537 (The fired heater and flare stack standards respectively).  A multiplier can also be entered, such ath the API loads will be multiplied by the specified multiplier.", "API") With {.BaseOverrideSet = Sub(x As ClsNozzleLoad, Value As Boolean) x.UpdateLoads()}

	Private _APIMultiplier As Double
	Public Property APIMultiplier As Double
		Get
			' Returns 1 while API is off, so the stored multiplier only takes effect in API mode.
			If API Then
				Return _APIMultiplier
			Else
				Return 1
			End If
		End Get
		Set(value As Double)
			_APIMultiplier = value
			UpdateLoads()
		End Set
	End Property
	Public Property APIMultiplierUI As New UIEntry(Me, "APIMultiplier", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "API" & Environment.NewLine & "Multiplier", "If API loads are specified, then this multiplier is multiplied by the values taken from the API standard.  For example, if 3 is entered then the API loads are multiplied by 3. ", "APIMultiplierUI") With {.SetEnable = Function(x As ClsNozzleLoad) x.API}

	Public Property NomDiaDualOverride As String = Nothing

	Private _APINomDiaDual As String
	''' <summary>
	''' Converts the displayed dual-unit diameter to inches. The getters use its ToString as the
	''' dictionary key.
	''' </summary>
	Private ReadOnly Property APINomDiaInch As Double
		Get
			Return ClsPipeData.NomDiaInch(APINomDiaDual)
		End Get
	End Property
	Public Property APINomDiaDual As String
		Get
			' While API is on, the getter recomputes the value on every read from the parent
			' nozzle, or from the override or a 1 inch default when there is no parent. A value
			' assigned through the setter is therefore overwritten on the next read.
			If Not API Then Return "Not Applicable"
			If Nozzle() Is Nothing Then
				_APINomDiaDual = If(NomDiaDualOverride, "1 inch [25.4 mm]")
			Else
				_APINomDiaDual = Nozzle.NomDiaDual
			End If
			Return _APINomDiaDual
		End Get
		Set(value As String)
			_APINomDiaDual = value
			UpdateLoads()
		End Set
	End Property
	Public Property APINomDiaDualUI As New UIString(Me, "APINomDiaDual", "API" & Environment.NewLine & "Nominal" & Environment.NewLine & "Diameter", "The nominal diameter used for the basis of looking up the API nozzle loads.  This will be the same diameter as the nozzle.", "APINomDiaDualUI") With {.SetEnable = Function(x As ClsNozzleLoad) False}

	'Nozzle API Loads UI

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' The help builder reads this same sequence, so adding an input here also adds it to
			' the help text.
			Return {DescriptionUI, FxUI, FyUI, FzUI, MxUI, MyUI, MzUI, LoadsAppliedUI, LoadTypeUI, LocOrGlobaUI, WRC107, API, APIMultiplierUI, APINomDiaDualUI}
		End Get
	End Property

	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
		Get

			Dim Fx = Html.Subscript("F", "x")
			Dim Fy = Html.Subscript("F", "y")
			Dim Fz = Html.Subscript("F", "z")
			Dim Mx = Html.Subscript("M", "x")
			Dim My = Html.Subscript("M", "y")
			Dim Mz = Html.Subscript("M", "z")

			Dim Output = New ClsOutput_Collection

			With Output
				.AddLineMulti("On this Nozzle Load form you enter the loadings that you want to be considered for the nozzle analysis as well as the overall stack.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
				.AddLine("These nozzle loads are applied only to the nozzle being selected.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
				.AddBlank()
				.AddImage("Nozzle_Drawing", 350, HorizontalAlignment.Center)
				.AddBlank()
				.AddLine("Local Nozzle Load Analysis (WRC 107):", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Underline)
				.AddLineMulti("Please refer to the Reference Drawing for a representation of the coordinate system and 'Loads Applied' locations.  Only the signs entered in this table for each Force and Moment are considered.  If multiple combinations of +/-Forces and Moments are needed in order to find the worst combination then the user must enter those combinations directly.  Please consider that each combination of Forces and Moments could control a different aspect of the design.  Please note that in the Global Coordinates a +Fy force would be acting upward trying to lift the stack off the ground.  To have Fy acting downward in the direction of gravity, the Fy must be negative.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
				.AddBlank()
				.AddLine("Global Stack Analysis:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Underline)
				.AddLineMulti($"When the load is specified, the designer indicates the Load Type (Dead, operating, etc..).  When the primary loads are calculated the software checks to see if there are any nozzle loads that are to apply to that load type.  Since multiple load cases could have been entered with the same load type, ValretroStack calculates the resultant shear ({FxUI.Squared}+{FzUI.Squared}){Html.Superscript("", "0.5")}, resultant vertical ({FyUI}) and resultant Moment ({MxUI.Squared}+{MzUI.Squared}){Html.Superscript("", "0.5")} for each load case.  Then the analysis determines the load producing the highest resultant moment and that is what is used in the analysis.  It just adds the resultant forces and moments to the primary load case that was specified. ", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
				.AddBlank()
				.AddLine("Weight:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Underline)
				.AddLineMulti($"The nozzle loads are also converted to weights. If the load is specified as a dead load, then the weight is combined with the dead loads of the structure. The load could also be specified as an operating or live. Some standards require that seismic analysis consider some percentage of live and/or operating weights, and so these nozzle loads must be converted to 'weights'. It would not make sense to have a weight that is lifting the stack up, and so the weights always find the maximum {FyUI} value specified, and then apply it in the downward direction.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
			End With

			' Combines the form-specific text above with the standard help generated from
			' UIEntries.
			Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Nozzle Load Help", "Nozzle Load Help", "", "", Output.[With](), TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Private Function Nozzle() As ClsNozzle
		' Callers test the result for Nothing, which is how a load not yet attached to a nozzle is
		' handled.
		Return FindParent(Of ClsNozzle)(Me)
	End Function

	Public Overrides Property Header As String
		Get
			' The header is always derived from the parent nozzle's description, so the
			' assignments in the constructors have no effect.
			Return "Nozzle Loads" & If(Nozzle() Is Nothing, "", ": " & Nozzle.Desc)
		End Get
		Set(value As String)
			'do nothing
		End Set
	End Property

	Public Sub New()

		Defaults()

	End Sub
	Public Sub New(_Description As String, _Fx_lb As Double, _Fy_lb As Double, _Fz_lb As Double, _Mx_lb_ft As Double, _My_lb_ft As Double, _Mz_lb_ft As Double, _LoadsApplied As String)

		' Each component goes through its setter, which writes the backing field. They are
		' returned only while API is off, which is the default here.
		Header = "Nozzle Load(s)"
		Description = _Description
		Fx = _Fx_lb
		Fy = _Fy_lb
		Fz = _Fz_lb
		Mx = _Mx_lb_ft
		Me.My = _My_lb_ft
		Mz = _Mz_lb_ft
		LoadsApplied = _LoadsApplied

	End Sub

	Private Sub Defaults()

		' Sets the initial state: a zero operating load at the nozzle end in local axes, with WRC
		' checking requested and API off.
		Header = "Nozzle Load(s)"

		Fx = 0
		Fy = 0
		Fz = 0
		Mx = 0
		Me.My = 0
		Mz = 0
		LoadsApplied = "End of Nozzle"

		WRC107.Value = True

		LoadType = "Operating"
		Locorglob = "Local"

		' API is cleared before the multiplier is set, because the multiplier setter calls
		' UpdateLoads, which reads the API-dependent getters.
		API.Value = False
		APIMultiplier = 1

	End Sub

	''' <summary>
	''' Shared by all instances. Each list holds Fx, Fy, Fz, Mx, My, Mz in that order, matching the
	''' indexes the getters use.
	''' </summary>
	Private Shared Dict_Loads As New Dictionary(Of String, List(Of Double))
	Public Shared ReadOnly List_NomDiaDual As List(Of String)

	Shared Sub New()

		' Runs once per application. A repeated pipe size in the table would make Dictionary.Add
		' throw and fail type initialisation.
		Dim AllLoads = XMLResources.GetTable(Global.ZalsaDex.My.Resources.API537Loads, "API537Load")

		Dict_Loads = New Dictionary(Of String, List(Of Double))
		List_NomDiaDual = New List(Of String)

		For Each Row As DataRow In AllLoads.Rows
			Dim Load As New List(Of Double)
			With Load
				.Add(Row("Fx_lbs"))
				.Add(Row("Fy_lbs"))
				.Add(Row("Fz_lbs"))
				.Add(Row("Mx_lb_ft"))
				.Add(Row("My_lb_ft"))
				.Add(Row("Mz_lb_ft"))
			End With
			Dict_Loads.Add(Row("PipeSize_Inch"), Load)
			' Builds a parallel list of display diameters in table row order.
			List_NomDiaDual.Add(ClsPipeData.GetDiaDual(Row("PipeSize_Inch")))
		Next

	End Sub

	''' <summary>
	''' Returns the horizontal distance in feet from the stack centreline to the chosen point.
	''' Nozzle length is converted from inches by dividing by 12. Example: end of nozzle, length 24,
	''' tilt 0, OD 10 gives 2 + 5 = 7.
	''' </summary>
	Private Function GlobalRadialDistToStackCtr(AppliedPoint As String, StackOD_ft As Double, NozLen_in As Double, Tilt_Deg As Double) As Double
		Select Case AppliedPoint
			Case "Centerline of Stack"
				Return 0
			Case "Nozzle-Shell Junction"
				Return StackOD_ft / 2
			Case "End of Nozzle"
				Return (NozLen_in / 12) * Cos(Tilt_Deg, True) + StackOD_ft / 2
			Case Else
				Return 0
		End Select

	End Function
	''' <summary>
	''' Returns the vertical offset in feet of the chosen point relative to where the nozzle axis
	''' meets the stack centreline. It is zero when tilt is 0 and negative for a positive tilt.
	''' Example: junction, OD 10, tilt 45 gives -5.
	''' </summary>
	Private Function GlobalVerticalDistToStackCtr(AppliedPoint As String, StackOD_ft As Double, NozLen_in As Double, Tilt_Deg As Double) As Double

		Select Case AppliedPoint
			Case "Centerline of Stack"
				Return 0
			Case "Nozzle-Shell Junction"
				Return -(StackOD_ft / 2) * Tan(Tilt_Deg, True)
			Case "End of Nozzle"
				Return -(NozLen_in / 12) * Sin(Tilt_Deg, True) - StackOD_ft / 2 * Tan(Tilt_Deg, True)
			Case Else
				Return 0
		End Select

	End Function

	''' <summary>
	''' Produces a copy of this load expressed in global X-Y axes and moved to the nozzle-shell
	''' junction, for the local WRC check.
	''' </summary>
	Public Function TransformToLocalNozShellIntersection(StackOD_ft As Double, Tilt_Deg As Double, Orientation_Deg As Double, NozLen_in As Double) As ClsNozzleLoad
		Try

			' API is cleared on the copy so that the components written below are the ones its
			' getters return. The source values are still read from this instance, including table
			' values when API is on.
			Dim Output As ClsNozzleLoad = Me.Clone()
			Output.API.Value = False

			'Transform the different system to the global system
			Dim x_local As Vector3D
			If Locorglob = "Local" Then
				' In local mode the nozzle axis is tilted in the X-Y plane. z×x then gives y_local
				' = (sin, cos, 0), so at tilt 0 both axes equal the global ones.
				x_local = New Vector3D(Cos(Tilt_Deg, True), -Sin(Tilt_Deg, True), 0)
			Else
				x_local = New Vector3D(1, 0, 0)
			End If

			Dim z_local As New Vector3D(0, 0, 1)

			Dim y_local As Vector3D
			If Locorglob = "Local" Then
				y_local = Vector3D.Cross(z_local, x_local)
			Else
				y_local = New Vector3D(0, 1, 0)
			End If

			'First for F we need to transform it
			Dim RadDist = GlobalRadialDistToStackCtr(LoadsApplied, StackOD_ft, NozLen_in, Tilt_Deg)
			Dim ShellNoz = GlobalRadialDistToStackCtr("Nozzle-Shell Junction", StackOD_ft, NozLen_in, Tilt_Deg)
			' rx and ry form the lever arm from the junction to the applied point. Example: end of
			' nozzle, length 24 in, tilt 0, OD 10 ft gives rx = 7 - 5 = 2 and ry = 0.
			Dim rx = RadDist - ShellNoz

			Dim VerDist = GlobalVerticalDistToStackCtr(LoadsApplied, StackOD_ft, NozLen_in, Tilt_Deg)
			Dim ShellNozVer = GlobalVerticalDistToStackCtr("Nozzle-Shell Junction", StackOD_ft, NozLen_in, Tilt_Deg)
			Dim ry = VerDist - ShellNozVer

			Dim rNew As New Vector3D(rx, ry, 0)

			Dim F As Vector3D = Fx * x_local + Fy * y_local + Fz * z_local
			' Moving the force to the junction adds r × F. Continuing the example, a local Fy of
			' -1000 gives F = (0, -1000, 0) and an added moment of (0, 0, -2000), so Mz drops by
			' 2000.
			Dim M As Vector3D = Mx * x_local + Me.My * y_local + Mz * z_local + Vector3D.Cross(rNew, F)

			Output.Fx = F.X
			Output.Fy = F.Y
			Output.Fz = F.Z

			Output.Mx = M.X
			Output.My = M.Y
			Output.Mz = M.Z
			With Output
				.LoadsApplied = "Nozzle-Shell Junction"
				.LoadType = LoadType
				.Locorglob = "Global"
				.WRC107 = WRC107
			End With

			Return Output

		Catch ex As Exception

			' Any exception yields a fresh default load on the same parent, which carries zero
			' forces and moments, instead of propagating.
			Return New ClsNozzleLoad With {.Parent = Parent}

		End Try

	End Function

	Public Function Stack_Ver() As Double
		' The vertical component is taken as it stands, with sign, so negative values act
		' downward.
		Return Fy
	End Function

	Public Function Stack_Mom() As Double
		Try
			' Resultant moment about the two horizontal axes. My, the twist about the vertical
			' axis, is not included.
			Return ((Mx) ^ 2 + (Mz) ^ 2) ^ 0.5
		Catch ex As Exception
			Return 0
		End Try
	End Function

	Public Function Stack_Shear() As Double
		Try
			' Horizontal shear resultant. For example, Fx = 3 and Fz = 4 give 5.
			Return ((Fx) ^ 2 + (Fz) ^ 2) ^ 0.5
		Catch ex As Exception
			Return 0
		End Try
	End Function

	''' <summary>
	''' Set from outside the class. Only the load flagged here contributes a weight.
	''' </summary>
	Public Property IsWorstWeight As Boolean = False

	Public Overrides Property WeightValue As Double
		Get
			If IsWorstWeight Then
				' The sign is flipped so that a downward Fy counts as a positive weight. For
				' example, Fy = -500 gives 500. All other loads report 0, and the setter discards
				' values.
				Return -Fy
			Else
				Return 0
			End If
		End Get
		Set(value As Double)
		End Set
	End Property

	Public Overrides Property COG As Double
		Get
			' Elevation of the load point: the nozzle elevation plus the vertical offset of the
			' chosen location. It is 0 without a parent nozzle, and the setter discards values.
			If Nozzle() Is Nothing Then Return 0
			Return Nozzle.Elevation + GlobalVerticalDistToStackCtr(LoadsApplied, FindOD(Nozzle.Elevation).Feet, Nozzle.NozLen(), Nozzle.Tilt.Degrees)
		End Get
		Set(value As Double)
		End Set
	End Property

	Private Function StackOD() As Double
		' Dereferences the parent nozzle without checking for Nothing, so it requires an attached
		' nozzle.
		Return CDbl(Nozzle.RiserDims.FindOD(Nozzle.Elevation, 0).Feet)
	End Function

	''' <summary>
	''' Like the junction transform, but it also rotates by the nozzle's orientation about the
	''' vertical axis and moves the load to any of the three named locations.
	''' </summary>
	Public Function TransformLocalToGlobal(GlobalLoadLocation As String, StackOD_ft As Double, Tilt_Deg As Double, Orientation_Deg As Double, NozLen_in As Double) As ClsNozzleLoad

		Try

			Dim output As ClsNozzleLoad = Me.Clone()
			output.API.Value = False

			Dim x_local, y_local, z_local
			If Locorglob = "Local" Then
				' The local nozzle axis is rotated by tilt out of the horizontal and by
				' orientation in the X-Z plane. At orientation 0 this reduces to the same axes as
				' the junction transform.
				x_local = New Vector3D(Cos(Tilt_Deg, True) * Cos(Orientation_Deg, True), -Sin(Tilt_Deg, True), -Cos(Tilt_Deg, True) * Sin(Orientation_Deg, True))
				z_local = New Vector3D(Sin(Orientation_Deg, True), 0, Cos(Orientation_Deg, True))
				y_local = Vector3D.Cross(z_local, x_local)
			Else
				' In global mode the axes are the global ones, since z×x gives (0, 1, 0).
				x_local = New Vector3D(1, 0, 0)
				z_local = New Vector3D(0, 0, 1)
				y_local = Vector3D.Cross(z_local, x_local)
			End If

			Dim rx As Double, ry As Double
			Dim RadDist = GlobalRadialDistToStackCtr(LoadsApplied, StackOD_ft, NozLen_in, Tilt_Deg)
			Dim GlobalLoadRadDist = GlobalRadialDistToStackCtr(GlobalLoadLocation, StackOD_ft, NozLen_in, Tilt_Deg)
			rx = RadDist - GlobalLoadRadDist

			Dim VerDist = GlobalVerticalDistToStackCtr(LoadsApplied, StackOD_ft, NozLen_in, Tilt_Deg)
			Dim GlobalLoadVerDist = GlobalVerticalDistToStackCtr(GlobalLoadLocation, StackOD_ft, NozLen_in, Tilt_Deg)
			ry = VerDist - GlobalLoadVerDist

			' The horizontal lever arm is rotated by orientation in the X-Z plane in both modes.
			' Example: end of nozzle to centreline, length 24 in, tilt 0, OD 10 ft, orientation 0
			' gives r = (7, 0, 0). A local Fy of -1000 then adds Mz = -7000.
			Dim Rnew As New Vector3D(rx * Cos(Orientation_Deg, True), ry, -rx * Sin(Orientation_Deg, True))

			Dim F = Fx * x_local + Fy * y_local + Fz * z_local
			Dim M = Mx * x_local + Me.My * y_local + Mz * z_local + Vector3D.Cross(Rnew, F)

			output.Fx = CDbl(F.X)
			output.Fy = CDbl(F.Y)
			output.Fz = CDbl(F.Z)

			output.Mx = CDbl(M.X)
			output.My = CDbl(M.Y)
			output.Mz = CDbl(M.Z)
			With output
				.LoadsApplied = GlobalLoadLocation
				.LoadType = LoadType
				.Locorglob = "Global"
				.WRC107 = WRC107
			End With

			Return output

		Catch ex As Exception

			' As above, a failure returns a zero-load default on the same parent.
			Return New ClsNozzleLoad With {.Parent = Parent}

		End Try

	End Function

	''' <summary>
	''' Persists each input under the prefix plus a fixed key. Several keys differ from the property
	''' names ("LoadApplied", "CheckNoz", "Local"), and changing a key string changes what is
	''' stored. The component values passed in are the getters' results, so with API on they are the
	''' table-derived ones.
	''' </summary>
	Public Overrides Sub FileIO(Prefix As String)

		LineIO(Prefix & "Description", Description, "")
		LineIO(Prefix & "Fx", Fx, 0)
		LineIO(Prefix & "Fy", Fy, 0)
		LineIO(Prefix & "Fz", Fz, 0)
		LineIO(Prefix & "Mx", Mx, 0)
		LineIO(Prefix & "My", Me.My, 0)
		LineIO(Prefix & "Mz", Mz, 0)
		LineIO(Prefix & "LoadType", LoadType, "Dead")
		LineIO(Prefix & "LoadApplied", LoadsApplied, "")
		WRC107.All.LineIO(Prefix & "CheckNoz", False)
		API.All.LineIO(Prefix & "API", False)
		LineIO(Prefix & "APIMultiplier", APIMultiplier, 1)
		LineIO(Prefix & "Local", Locorglob, "Local")

	End Sub

	Public Function ConvertToPtLoad() As ClsPtLoad
		' Forces are divided by 1000 and moments by 12000. For example, Fx = 2500 becomes 2.5 and
		' Mx = 24000 becomes 2. The values come through the API-aware getters.
		Return New ClsPtLoad(Fx / 1000, Fy / 1000, Fz / 1000, Mx / 12000, Me.My / 12000, Mz / 12000)
	End Function

End Class
