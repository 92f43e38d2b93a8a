' Builds a Eurocode seismic design response spectrum for towers, masts and chimneys from ground
' acceleration, ground type, spectrum shape, behaviour factor and lower-bound factor, then hands
' that curve to the response-spectrum step of an FEA run. Each input property stores its value and
' reruns Validate, which range-checks the effective spectrum parameters. The paired UI entries and
' dropdowns expose the inputs, and their visibility switches between table-driven and custom
' parameters according to Ground. Tb, Tc, Td and S pick values from a ground/shape table or fall
' back to the Custom_ fields; Calc_Sd evaluates the piecewise spectrum at one period, and
' Calculations samples it at fixed periods and keeps the resulting loads in SeismicLoads. FileIO
' moves the inputs under an "EURO." key prefix, and Clone copies them onto a fresh instance.
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits


<Serializable()>
Public Class EQ_Euro : Inherits EQBase : Implements ISeismicStandard
	''' <summary>
	''' Backing fields for the input properties below; code in this class writes them only through
	''' those properties, so every change reruns Validate.
	''' </summary>
	Private _Ag As Double
	Private _Importance As String
	Private _Ground As String
	Private _Shape As String
	Private _Q As Double
	Private _Beta As Double
	Private _Custom_S As Double
	Private _Custom_Tb As Double
	Private _Custom_Tc As Double
	Private _Custom_Td As Double

	Public Property Title As String = "Standard: EN 1998-6"
	Public Property TitleUI As New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Eurocode EN 1998-6 Towers, masts and chimneys", "TitleUI") With
		{
			.Description = Title
		}
	''' <summary>
	''' Like every input property here, the setter stores the value before calling Validate, so the
	''' checks always see the newest value; Validate returns at once while DisableValidation is set.
	''' </summary>
	Public Property Ag As Double
		Get
			Return _Ag
		End Get
		Set(value As Double)
			_Ag = value
			Me.Validate()
		End Set
	End Property
	Public Property AgUI As New UIEntry(Me, NameOf(Ag), PublicConst.UITypes.Double, PublicUnits.Unit.None.Places3, "ag", "Per EN 1998-1:2004 Section 3.2.2.2 the Ag is the ground acceleration for Type A ground.", "AgUI") With
		{
			.Description = "Design ground acceleration on type A ground"
		}
	Public Property Importance As String
		Get
			Return _Importance
		End Get
		Set(value As String)
			_Importance = value
			Me.Validate()
		End Set
	End Property
	''' <summary>
	''' Builds a new list on each read. Importance is only reported in Calculations; Calc_Sd reads
	''' Ag, Q, Beta, Ground and Shape but not this value.
	''' </summary>
	Public ReadOnly Property ImportanceList As List(Of String)
		Get
			Return {"I", "II", "III", "IV"}.ToList
		End Get
	End Property
	Private ReadOnly TT_Imp As String = ValretroFunctions.MultiLine({"EN 1998-6: Table 4.1 Importance classes for towers, masts and chimneys:", " ",
																"Importance  Description",
																"----------  -----------------------------------------------------------------------",
																"I           Chimney of minor importance for public safety",
																"II          Chimney not belonging to classes I, III or IV",
																"III         Chimney whose collapse may affect surrounding buildings or areas",
																"            likely to be crowded with people.",
																"IV          Chimneys whose integrity is of vital importance to maintain",
																"            operational civil protection services (water supply systems, ",
																"            an electrical powerplants, telecommunications, hospitals)."})

	Public Property ImportanceUI As New UIDropDown(Me, NameOf(Importance), "I", TT_Imp, "ImportanceUI") With
		{
			.Description = "Importance Class",
			.BindItemSource = NameOf(ImportanceList)
		}
	Public Property Ground As String
		Get
			Return _Ground
		End Get
		Set(value As String)
			_Ground = value
			Me.Validate()
		End Set
	End Property
	''' <summary>
	''' The values A to E select table rows in Tb, Tc, Td and S by a case-sensitive exact match;
	''' "Custom", or any other string, falls through to the Custom_ fields.
	''' </summary>
	Public ReadOnly Property GroundList As IEnumerable(Of String)
		Get
			Return {"A", "B", "C", "D", "E", "Custom"}
		End Get
	End Property
	Private ReadOnly TT_Ground As String = ValretroFunctions.MultiLine({"EN 1998-1:  Table 3.1 Ground Types", "",
																   "Ground  Description  ",
																   "------  ----------------------------------------------------------------------",
																   "A       Rock or othre rock like geological formation, including at most 5 m of",
																   "        weaker material at the surface. ",
																   "B       Deposits of very dense sand, gravel, or very stiff clay, at least several",
																   "        tens of meters in thickness, characterised by a gradual increase of",
																   "        mechanical properties with depth.",
																   "C       Deep deposits of dense or medium-dense sand, gravel or stiff clay with",
																   "        thickness from several tens to many hundreds of meters.",
																   "D       Deposits of loose-to-medium cohesionless soil (With or without some soft",
																   "        cohesive layers), ort of predominately soft-to-firm cohesive soil.",
																   "E       A soil profile consisting of a surface alluvium layer with vs values of",
																   "        type C or D and thickness varying between about 5 m and 20 m, underlain",
																   "        by stiffer materialwith vs > 800 m/s",
																   "Custom  User specifies the parameters Tb, Tc, Td and S"})
	Public Property GroundUI As New UIDropDown(Me, NameOf(Ground), "Ground", TT_Ground, "GroundUI") With
		{
			.Description = "Type of Ground",
			.BindItemSource = NameOf(GroundList)
		}

	Public Property Shape As String
		Get
			Return _Shape
		End Get
		Set(value As String)
			_Shape = value
			Me.Validate()
		End Set
	End Property
	Public ReadOnly Property ShapeList As List(Of String)
		Get
			Return {"Type 1", "Type 2"}.ToList
		End Get
	End Property
	Private Const TT_Shape As String = "Per Section EN 1998-1 3.2.2 definition for (2)P, tif deep geology is not accounted for (See 3.1.2(1)), the recommended choice is the use of two types of spectra: Tyep 1 and Type 2.  If the earthquakes that contribute most to the seismic hazard defined for the site for the purpose of probabilistic hazard assessment have a surface-wave magnitude, Ms, not greater than 5.5, it is recommended that the Type 2 spectrum is adopted.  For the five ground types A, B, C, D and E the recommended values of parameters S, Tb, Tc and Td are given in Table 3.2 for the Tyep 1 Spectrum and in Table 3.3 for the Type 2 Spectrum.  Figure 3.2 and Figure 3.3 Show the shapes of the recommended Type 1 and Type 2 spectra, respectively, normalized by Ag for 5% damping.  Different spectra may be defined in the national Annex, if deep geology is accounted for."

	''' <summary>
	''' The shape is hidden when Ground contains "custom" in any letter case, because the custom
	''' parameters then replace the table rows for both shapes.
	''' </summary>
	Public Property ShapeUI As New UIDropDown(Me, NameOf(Shape), NameOf(Shape), TT_Shape, "ShapeUI") With
		{
			.Description = "Shape of the Spectrum [EN 1998-1 Para 3.2.2.2]",
			.BindItemSource = NameOf(ShapeList),
			.SetVisibility = Function(x As EQ_Euro) Not x.Ground.ToLower.Contains("custom")
		}
	Private ReadOnly TT_q As String = ValretroFunctions.MultiLine({"EN 1998-6 Para 3.3 Behavior Factor:", "",
															 "Chimneys designed for elastic behaviour until the Ultimate Limit State may be appropriate, use q = 1.5.", "",
															 "Design for elastic behaviour may be based on the elastic response spectrum with q = 1.0 and the values of damping which are chosen to be appropriate for the particular accordance with 4.2.4"})

	Public Property Q As Double
		Get
			Return _Q
		End Get
		Set(value As Double)
			_Q = value
			Me.Validate()
		End Set
	End Property
	Public Property QUI As New UIEntry(Me, NameOf(Q), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "q", TT_q, "QUI") With
		{
			.Description = "Behaviour Factor [EN 1998-6 Para 3.3]"
		}
	Public Property Beta As Double
		Get
			Return _Beta
		End Get
		Set(value As Double)
			_Beta = value
			Me.Validate()
		End Set
	End Property
	Public Property BetaUI As New UIEntry(Me, NameOf(Beta), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Beta", "The value can be found in the National Annex, but the recommended value is 0.2", "BetaUI") With
		{
			.Description = "Lower bound factor for the horizontal design spectrum"
		}
	Public Property Custom_S As Double
		Get
			Return _Custom_S
		End Get
		Set(value As Double)
			_Custom_S = value
			Me.Validate()
		End Set
	End Property
	''' <summary>
	''' Shown only for a custom ground, the reverse of ShapeUI's rule; the same lambda gates the
	''' Custom_Tb, Custom_Tc and Custom_Td entries.
	''' </summary>
	Public Property Custom_SUI As New UIEntry(Me, NameOf(Custom_S), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "S", "This entry is only used if 'Custom' Ground type is selected", "Custom_SUI") With
		{
			.Description = "The Soil Factor",
			.SetVisibility = Function(x As EQ_Euro) x.Ground.ToLower.Contains("custom")
		}

	Public Property Custom_Tb As Double
		Get
			Return _Custom_Tb
		End Get
		Set(value As Double)
			_Custom_Tb = value
			Me.Validate()
		End Set
	End Property
	Public Property Custom_TbUI As New UIEntry(Me, NameOf(Custom_Tb), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Time.Seconds, "Tb", "This entry is only used if 'Custom' Ground type is selected", "Custom_TbUI") With
		{
			.Description = "Lower limit of the period of the constant spectral acceleration",
			.SetVisibility = Function(x As EQ_Euro) x.Ground.ToLower.Contains("custom")
		}
	Public Property Custom_Tc As Double
		Get
			Return _Custom_Tc
		End Get
		Set(value As Double)
			_Custom_Tc = value
			Me.Validate()
		End Set
	End Property
	Public Property Custom_TcUI As New UIEntry(Me, NameOf(Custom_Tc), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Time.Seconds, "Tc", "This entry is only used if 'Custom' Ground type is selected", "Custom_TcUI") With
		{
			.Description = "Upper limit of the period of the constant spectral acceleration",
			.SetVisibility = Function(x As EQ_Euro) x.Ground.ToLower.Contains("custom")
		}
	Public Property Custom_Td As Double
		Get
			Return _Custom_Td
		End Get
		Set(value As Double)
			_Custom_Td = value
			Me.Validate()
		End Set
	End Property
	Public Property Custom_TdUI As New UIEntry(Me, NameOf(Custom_Td), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Time.Seconds, "Td", "This entry is only used if 'Custom' Ground type is selected", "Custom_TdUI") With
		{
			.Description = "Beginning of constant displ response range of the spectrum",
			.SetVisibility = Function(x As EQ_Euro) x.Ground.ToLower.Contains("custom")
		}

	''' <summary>
	''' Entries are handed out in this array order; Fac_Live and Fac_Oper are inherited members
	''' rather than ones declared in this class.
	''' </summary>
	Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
		Get
			Return New IEntry() {TitleUI, AgUI, ImportanceUI, GroundUI, ShapeUI, QUI, BetaUI, Custom_SUI, Custom_TbUI, Custom_TcUI, Custom_TdUI, Fac_Live, Fac_Oper}
		End Get
	End Property

	Public Overrides Sub Validate()
		' Validate sets this flag on entry and clears it on exit, so a call made while it is
		' running returns here without doing anything.
		If Me.DisableValidation = True Then Exit Sub
		Me.DisableValidation = True : Me.ClearErrorsAll()
		Me.ValueMeets(NameOf(Me.Ag), Ag, ">", 0.0, PublicUnits.Unit.None.Places3, Me.Header, "", True, False, 0.01)
		' Q is bounded on both sides, 1.0 to 1.5, by two separate calls against the same property.
		Me.ValueMeets(NameOf(Me.Q), Q, ">=", 1.0, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		Me.ValueMeets(NameOf(Me.Q), Q, "<=", 1.5, PublicUnits.Unit.None.Places3, Me.Header, "", False, True, 0.01)
		Me.ValueMeets(NameOf(Me.Beta), Beta, "=", 0.2, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		' The checks use S(), Tb(), Tc() and Td() rather than the Custom_ fields. Every table
		' value lies inside these bounds (S 1.0–1.8, Tb 0.05–0.2, Tc 0.25–0.8, Td 1.2–2.0), so
		' only custom entries can fail them. For example, a Custom ground with Custom_S left at
		' 0.0 fails S >= 1.0, and the error is filed under Custom_S.
		Me.ValueMeets(NameOf(Me.Custom_S), S(), ">=", 1.0, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_S), S(), "<=", 1.8, PublicUnits.Unit.None.Places3, Me.Header, "", False, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Tb), Tb(), ">=", 0.05, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Tb), Tb(), "<=", 0.2, PublicUnits.Unit.None.Places3, Me.Header, "", False, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Tc), Tc(), ">=", 0.25, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Tc), Tc(), "<=", 0.8, PublicUnits.Unit.None.Places3, Me.Header, "", False, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Td), Td(), ">=", 1.2, PublicUnits.Unit.None.Places3, Me.Header, "", True, True, 0.01)
		Me.ValueMeets(NameOf(Me.Custom_Td), Td(), "<=", 2.0, PublicUnits.Unit.None.Places3, Me.Header, "", False, True, 0.01)

		' Raised while DisableValidation is still True, so a handler that writes back into a
		' property cannot start a nested validation.
		IEntryHelper.RaisePropertyChangedAll(Me)
		Me.DisableValidation = False
	End Sub
	''' <summary>
	''' Damping correction factor; the constructor and Clone hold it at 1.0, and it only appears in
	''' the Calculations report.
	''' </summary>
	Private Property N As Double
	Public Sub New()
		MyBase.New
		' The custom values are set before Ground. While Ground is still Nothing, it matches none
		' of the cases A to E, so any lookup that runs at this point reads these fields.
		Me.Custom_S = 0.0 : Me.Custom_Tb = 0.0 : Me.Custom_Tc = 0.0 : Me.Custom_Td = 0.0
		Me.Ag = 1.0 : Me.Q = 1.0
		Me.Importance = "III" : Me.Ground = "D" : Me.Shape = "Type 1"
		Me.Beta = 0.20 : Me.N = 1.0
		Me.Code_Seismic = "Code_Seismic_Euro"
		Me.Header = "Seismic Euro"
		' Clearing the flag at the end leaves the instance ready to validate on the next property
		' change.
		Me.DisableValidation = False
	End Sub

	''' <summary>
	''' The new instance first gets the constructor defaults, and each input is then overwritten;
	''' every assignment reruns Validate on the copy. State held by the base class is passed across
	''' afterwards by CloneBase.
	''' </summary>
	Public Function Clone() As EQ_Euro
		Dim X As New EQ_Euro
		X.Ag = Me.Ag : X.Q = Me.Q
		X.Importance = Me.Importance : X.Ground = Me.Ground : X.Shape = Me.Shape
		X.Beta = Me.Beta : X.N = Me.N
		X.Custom_S = Me.Custom_S : X.Custom_Tb = Me.Custom_Tb
		X.Custom_Tc = Me.Custom_Tc : X.Custom_Td = Me.Custom_Td

		Me.CloneBase(X)

		Return X
	End Function

	Public Overrides Sub FileIO(prefix As String) Implements ISeismicStandard.FileIO
		' Appends to the caller's prefix, so a prefix "X." gives keys such as "X.EURO.q". The
		' third argument of each call repeats the constructor default for that input.
		prefix &= "EURO."
		Call ValretroFileIO.LineIO(prefix & "q", Q, 1.0)
		Call ValretroFileIO.LineIO(prefix & "ag", Ag, 1.0)
		Call ValretroFileIO.LineIO(prefix & "Importance", Importance, "III")
		Call ValretroFileIO.LineIO(prefix & "Ground", Ground, "D")
		Call ValretroFileIO.LineIO(prefix & "Beta", Beta, 0.2)
		Call ValretroFileIO.LineIO(prefix & "Shape", Shape, "Type 1")
		Call ValretroFileIO.LineIO(prefix & "Custom_S", Custom_S, 0.0)
		Call ValretroFileIO.LineIO(prefix & "Custom_Tb", Custom_Tb, 0.0)
		Call ValretroFileIO.LineIO(prefix & "Custom_Tc", Custom_Tc, 0.0)
		Call ValretroFileIO.LineIO(prefix & "Custom_Td", Custom_Td, 0.0)

		' The two load factors handle their own line under the same prefix, each with a default of
		' 0.6.
		Me.Fac_Live.Places3.LineIO(prefix & "FAC_LIVE", 0.6)
		Me.Fac_Oper.Places3.LineIO(prefix & "FAC_OPER", 0.6)
	End Sub

	''' <summary>
	''' Shape "Type 1" takes the first value, and any other shape string takes the second. For
	''' example, ground C with Type 2 gives Tb 0.1, and then Tc 0.25, Td 1.2 and S 1.5 from the
	''' functions below.
	''' </summary>
	Private Function Tb() As Double
		Select Case Ground
			Case "A" : Return If(Shape = "Type 1", 0.15, 0.05)
			Case "B" : Return If(Shape = "Type 1", 0.15, 0.05)
			Case "C" : Return If(Shape = "Type 1", 0.2, 0.1)
			Case "D" : Return If(Shape = "Type 1", 0.2, 0.1)
			Case "E" : Return If(Shape = "Type 1", 0.15, 0.05)
			Case Else : Return Me.Custom_Tb
		End Select
	End Function
	Private Function Tc() As Double
		Select Case Ground
			Case "A" : Return If(Shape = "Type 1", 0.4, 0.25)
			Case "B" : Return If(Shape = "Type 1", 0.5, 0.25)
			Case "C" : Return If(Shape = "Type 1", 0.6, 0.25)
			Case "D" : Return If(Shape = "Type 1", 0.8, 0.3)
			Case "E" : Return If(Shape = "Type 1", 0.5, 0.25)
			Case Else : Return Me.Custom_Tc
		End Select
	End Function
	Private Function Td() As Double
		Select Case Ground
			Case "A" : Return If(Shape = "Type 1", 2.0, 1.2)
			Case "B" : Return If(Shape = "Type 1", 2.0, 1.2)
			Case "C" : Return If(Shape = "Type 1", 2.0, 1.2)
			Case "D" : Return If(Shape = "Type 1", 2.0, 1.2)
			Case "E" : Return If(Shape = "Type 1", 2.0, 1.2)
			Case Else : Return Me.Custom_Td
		End Select
	End Function

	''' <summary>
	''' Ground A has a soil factor of 1.0 for both shapes, so for A the shape only affects the
	''' periods.
	''' </summary>
	Private Function S() As Double
		Select Case Ground
			Case "A" : Return If(Shape = "Type 1", 1.0, 1.0)
			Case "B" : Return If(Shape = "Type 1", 1.2, 1.35)
			Case "C" : Return If(Shape = "Type 1", 1.15, 1.5)
			Case "D" : Return If(Shape = "Type 1", 1.35, 1.8)
			Case "E" : Return If(Shape = "Type 1", 1.4, 1.6)
			Case Else : Return Me.Custom_S
		End Select
	End Function

	''' <summary>
	''' Returns the design spectral acceleration at period T. A T lying exactly on Tb or Td goes to
	''' the earlier branch, and Tc goes to the plateau. Output is optional; Calculations calls this
	''' without it, so nothing is logged during sampling there.
	''' </summary>
	Private Function Calc_Sd(ByVal T As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
		Dim Value As Double
		Dim _Tb As Double = Tb()
		Dim _Tc As Double = Tc()
		Dim _Td As Double = Td()
		Dim _S As Double = S()

		' Define the acceleration intensity as the classical
		' peak ground acceleration on type 1 soil ( a group with
		' rock or stiff soil deposits with soil shear wave velocity
		' Vseqso > 800 mt/sec).
		If T >= 0 And T <= _Tb Then
			' This is a linear ramp. For ground D, Type 1, Ag 1 and Q 1 (S 1.35, Tb 0.2), T = 0
			' gives 1.35 × 2/3 = 0.9. T = Tb gives 1.35 × 2.5 = 3.375, which meets the plateau
			' value, so the curve is continuous at Tb.
			Value = Me.Ag * S() * (2 / 3 + T / _Tb * (2.5 / Me.Q - 2 / 3))
			Output?.Add("Sd", "0<=T<=Tb:  ag*S*[2/3 + (T/Tb) * ((2.5/q) - (2/3))]   [Eqn 3.13]", S(), "ENGLISH", PublicUnits.Unit.None.Places3)
		ElseIf T >= _Tb And T <= _Tc Then
			' Flat between Tb and Tc; with the same inputs this is 2.5 × 1 × 1.35 / 1 = 3.375.
			Value = 2.5 * Me.Ag * _S / Me.Q
			Output?.Add("Sd", "Tb<=T<=Tc:  2.5*ag*S / q   [Eqn 3.14]", S(), "ENGLISH", PublicUnits.Unit.None.Places3)
		ElseIf T > _Tc And T <= _Td Then  ' parameter N (Eq 3.2) not taken into account here
			' Falls as 1/T from the plateau: T = 1.6 with Tc = 0.8 gives 3.375 × 0.5 = 1.6875.
			Dim _Sd1 As Double = 2.5 * Me.Ag * (_S / Me.Q) * (_Tc / T)
			' The Beta × Ag floor applies only in this branch and the last one; the two
			' short-period branches have no floor.
			Dim Ba As Double = Me.Beta * Me.Ag
			Value = Math.Max(_Sd1, Ba)
			Output?.Add("Sd1", "Tc<=T<=Td:  2.5*ag*(S / q) * (Tc/T)   [Eqn 3.15]", _Sd1, "ENGLISH", PublicUnits.Unit.None.Places3)
			Output?.Add("Ba", "Beta * ag", Ba, "ENGLISH", PublicUnits.Unit.None.Places3)
			Output?.Add("Sd", "Max(Sd1 , Ba)", Value, "ENGLISH", PublicUnits.Unit.None.Places3)
		Else ' parameter N (Eq 3.2) not taken into account here
			' Falls as 1/T². At T = 10 with Tc = 0.8 and Td = 2, this gives 3.375 × 1.6 / 100 =
			' 0.054, and the floor of 0.2 × 1 = 0.2 replaces it.
			Dim _Sd1 As Double = 2.5 * Me.Ag * (_S / Me.Q) * (_Tc * _Td / T ^ 2.0)
			Dim Ba As Double = Me.Beta * Me.Ag
			Value = Math.Max(_Sd1, Ba)
			Output?.Add("Sd1", "T>Td:  2.5*ag*(S / q) * (Tc*Td/T^2)   [Eqn 3.16]", _Sd1, "ENGLISH", PublicUnits.Unit.None.Places3)
			Output?.Add("Ba", "Beta * ag", Ba, "ENGLISH", PublicUnits.Unit.None.Places3)
			Output?.Add("Sd", "Max(Sd1 , Ba)", Value, "ENGLISH", PublicUnits.Unit.None.Places3)
		End If
		Return Value
	End Function
	''' <summary>
	''' Writes a report of all inputs and the derived periods. It then takes the structure period
	''' from the FEA modes, samples the spectrum at fixed periods, adds the sampled table and the
	''' response-spectrum results to the report, and finally stores the seismic loads for the FEA
	''' run.
	''' </summary>
	Public Function Calculations(ByVal FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
		Dim Output As New ClsOutput_Collection
		' Emptied first, so a repeat run starts from an empty set instead of adding to earlier
		' loads.
		Me.SeismicLoads.Clear()  'Clear all previous entries

		Dim Hdr1 As String = "Seismic Loads per Euroode"
		Dim Hdr2 As String = "EN 1998-1 and 1998-6 Seismic Analysis"
		Dim Hdr3 As String = "Response Spectrum Analysis"
		Output.AddHdr(0, Hdr1, Hdr2, Hdr3, "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

		Output.AddBlank()
		Output.Add("ag", "Design ground acceleration on type A ground", Me.Ag, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("I", "Importance Class", Me.Importance, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("Shape", "Shape of the Spectrum [EN 1998-1 Para 3.2.2.2]", Me.Shape, "ENGLISH", PublicUnits.Unit.String)
		Output.Add("q", "Behaviour Factor [EN 1998-6 Para 3.3]", Me.Q, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("Beta", "Lower bound factor for the horizontal design spectrum", Me.Beta, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("n", "Damping Correction factor", Me.N, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("Ground", "Type of Ground", Me.Ground, "ENGLISH", PublicUnits.Unit.String)
		Output.Add("S", "The Soil Factor ", Me.S, "ENGLISH", PublicUnits.Unit.None.Places3)
		Output.Add("Tb", "Lower limit of the period of the constant spectral acceleration ", Me.Tb, "ENGLISH", PublicUnits.Unit.Time.Seconds)
		Output.Add("Tc", "Upper limit of the period of the constant spectral acceleration ", Me.Tc, "ENGLISH", PublicUnits.Unit.Time.Seconds)
		Output.Add("Td", "Beginning of constant displ response range of the spectrum ", Me.Td, "ENGLISH", PublicUnits.Unit.Time.Seconds)
		Output.Add(Fac_Live)
		Output.Add(Fac_Oper)

		' Calculate T
		Dim Mode As ClsDynMode = FEA.DynModes.MinPeriodFirstMode
		' The period is the reciprocal of that mode's frequency; for example, 2 Hz gives T = 0.5
		' s. T goes only into the report and is not one of the sample points below.
		Dim T = (1 / Mode.Frequency)
		Output.Add("T", "Period of Structure", T, PublicUnits.Unit.Dynamic.Period)

		Dim Resp As New ClsEQ_Response_Collection
		' Each period is read once into a local that shadows the function of the same name, so all
		' sample points share one set of values.
		Dim Tb As Double = Me.Tb
		Dim Tc As Double = Me.Tc
		Dim Td As Double = Me.Td

		' Spectrum plot
		' Eurocode is slightly different.  See Eqn 3.13 through 3.16

		Resp.Clear()
		Dim x As Double = 0.0
		' For ground D with Type 1, the points below are 0, 0.05, 0.1, 0.15, 0.2, 0.8, 1.1, 1.4,
		' 1.7, and then Td onward: 13 in all.
		Resp.Add(x, Calc_Sd(x))
		'  (Straight Line) 0<=T<=Tb
		x = Tb / 4
		Resp.Add(x, Calc_Sd(x))
		x = Tb / 2
		Resp.Add(x, Calc_Sd(x))
		x = Tb * 3 / 4
		Resp.Add(x, Calc_Sd(x))
		x = Tb
		' At x = Tb the ramp branch is taken, and it already reaches the plateau value.
		Resp.Add(x, Calc_Sd(x))

		'  (Rectangular acceleration) Tb<=T<=Tc
		x = Tc
		' The plateau is flat, so one point at Tc is enough to draw it.
		Resp.Add(x, Calc_Sd(x))

		'  (Rectangular velocity) Tc<=T<=Td
		x = ((Td - Tc) * 0.25 + Tc)
		' Quarter points between Tc and Td; for Tc 0.8 and Td 2.0 they fall at 1.1, 1.4 and 1.7.
		Resp.Add(x, Calc_Sd(x))
		x = ((Td - Tc) * 0.5 + Tc)
		Resp.Add(x, Calc_Sd(x))
		x = ((Td - Tc) * 0.75 + Tc)
		Resp.Add(x, Calc_Sd(x))

		'  (Rectangular displacement) T>Td
		Dim NumRect As Integer = 3
		' The last segment runs from Td to 10 s in three steps. For example, Td = 2 gives dx = 8/3
		' and points 2, 4.667, 7.333 and 10.
		Dim dx As Double = (10.0 - Td) / NumRect
		' When i = 0 the point is Td itself, which no earlier step sampled; it is evaluated in the
		' Tc-to-Td branch.
		For i As Integer = 0 To NumRect
			x = Td + i * dx
			Resp.Add(x, Calc_Sd(x))
		Next

		' Adds the sampled period/acceleration table to the report before the response-spectrum
		' results.
		Output.Add(Resp.Generate_Output)
		Output.AddBlank()
		' RespSpect runs before SeismicLoads is taken from Resp on the next line, so the stored
		' loads are those present after this call.
		Output.Add(Resp.RespSpect(FEA, 1.0))

		'Fill up seismic load for FEA run
		Me.SeismicLoads = Resp.SeismicLoads.Clone

		Return Output
	End Function

End Class
