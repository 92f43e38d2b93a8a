' Holds one internal-pressure entry: an elevation, a gauge pressure and circumferential and
' longitudinal joint efficiencies. Each property setter stores its value and re-runs Validate,
' which clears old errors, checks ranges and then asks the parent to validate. A DisableValidation
' flag stops Validate from re-entering itself while it reads properties. UIEntry fields bind the
' editor to the properties by name, and FileIO hands each value to LineIO under a key built from
' the caller's prefix.
Imports System.Windows
Imports ZalsaDex.Reports

<Serializable> Public Class ClsPressure
    Inherits WPFNotificationsBaseRiser
	Implements IUserInput
	Implements IElevation
	Implements ValretroFileIO.IFileIO

	''' <summary>
	''' The getter can change state: reading it on the first item snaps the value to RiserHt and
	''' revalidates.
	''' </summary>
	Public Overloads Property Elevation As Double Implements IElevation.Elevation
		Get
			'When the top elevation is entered then if other pressure entries have not yet been entered then the elevation should default to the riser height
			If IsFirstItem AndAlso _Elevation <> RiserHt Then
				_Elevation = RiserHt
				Validate()
			End If
			Return _Elevation
		End Get
		Set(Value As Double)
			_Elevation = Value
			Validate()
		End Set
	End Property
	Private _Elevation As Double

	Public Property ElevationUI As New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3,
											   headerText:=NameOf(Elevation),
											   ToolTip:=ToolTips.Elevation("Pressure") & "  The the first elevation should be at the top of the stack, and then the subsequent elevations should decrease or go down the stack.",
											   memberName:=NameOf(ElevationUI) _
	 )

	Public Property Pressure As Double
		Get
			Return _Pressure
		End Get
		Set(Value As Double)
			_Pressure = Value
			Validate()
		End Set
	End Property
	Private _Pressure As Double
	Public Property PressureUI As New UIEntry(Me, NameOf(Pressure), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
											  headerText:=NameOf(Pressure),
											  ToolTip:="Enter the internal gauge pressure acting on the stack.  The pressures are gauge rather than absolute, meaning a value of 15 psi would be 15 psi above atmospheric pressure. External pressure is not supported in the calculations.",
											  memberName:=NameOf(PressureUI) _
	)


	Public Property Circ_Joint_Eff As Double
		Get
			Return _Circ_Joint_Eff
		End Get
		Set(Value As Double)
			_Circ_Joint_Eff = Value
			Validate()
		End Set
	End Property
	''' <summary>
	''' The 0.7 default equals the lower validation bound, so a new entry passes the efficiency
	''' checks without edits.
	''' </summary>
	Private _Circ_Joint_Eff As Double = 0.7

	Public Property Circ_Joint_EffUI As New UIEntry(Me, NameOf(Circ_Joint_Eff), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places4,
									   headerText:="Circumferential Joint Efficiency",
									   ToolTip:="The joint efficiency must be between > 0 and no more than 1." _
					& "  The joint efficiencies are taken from ASME Sec. VIII Div. 1.  Here are some guidelines for typical values: " _
					 & Environment.NewLine & Environment.NewLine &
					 $"No Radiography = 0.7{Environment.NewLine}Spot Radiography = 0.85" _
					  & Environment.NewLine &
					 $"Full Radiography = 1.00",
									   memberName:=NameOf(Circ_Joint_EffUI) _
	 )

	Public Property Long_Joint_Eff As Double
		Get
			Return _Long_Joint_Eff
		End Get
		Set(Value As Double)
			_Long_Joint_Eff = Value
			Validate()
		End Set
	End Property
	Private _Long_Joint_Eff As Double = 0.7

	Public Property Long_Joint_EffUI As New UIEntry(Me, NameOf(Long_Joint_Eff), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places4,
									  headerText:="Longitudinal Joint Efficiency",
									  ToolTip:="The joint efficiency must be between > 0 and no more than 1." _
				   & "  The joint efficiencies are taken from ASME Sec. VIII Div. 1.  Here are some guidelines for typical values: " _
					& Environment.NewLine & Environment.NewLine &
					$"No Radiography = 0.7{Environment.NewLine}Spot Radiography = 0.85" _
					 & Environment.NewLine &
					$"Full Radiography = 1.00",
									  memberName:=NameOf(Long_Joint_EffUI) _
)

	''' <summary>
	''' Validate reads Elevation, whose getter can itself call Validate on the first item; the flag
	''' turns that inner call into an immediate exit instead of recursion.
	''' </summary>
	Public Overrides Sub Validate()

		If DisableValidation Then Exit Sub 'during load ignore
		DisableValidation = True

		' Errors are cleared first so a value corrected since the last pass no longer shows its
		' old message.
		ClearErrorsAll()

		ValidateElevation(NameOf(Elevation), Elevation, Header)
		' Elevation must be strictly above zero.
		ValueMeets(NameOf(Elevation), Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header)

		' Pressure is compared with 15 in pressure units. This call passes an explanatory message
		' and two extra true flags, which the range checks below do not all use.
		ValueMeets(NameOf(Pressure), Pressure, "<=", 15, PublicUnits.Unit.Stress.Psi_KPa, Header, Header & " ASME Sec VIII Div 1 requires pressure ≥ 15 psi [103 kPa] be designed as a pressure vessel per that standard.  The stress will be checked, but this software can not perform a proper ASME Sec VIII, Div 1 analysis.", True, True)

		' Each efficiency is held between 0.7 and 1. Only the lower-bound calls pass the extra
		' message and flags.
		ValueMeets(NameOf(Circ_Joint_Eff), Circ_Joint_Eff, ">=", 0.7, PublicUnits.Unit.None.Places3, Header, "", True, True)
		ValueMeets(NameOf(Circ_Joint_Eff), Circ_Joint_Eff, "<=", 1, PublicUnits.Unit.None.Places3, Header)

		ValueMeets(NameOf(Long_Joint_Eff), Long_Joint_Eff, ">=", 0.7, PublicUnits.Unit.None.Places3, Header, "", True, True)
		ValueMeets(NameOf(Long_Joint_Eff), Long_Joint_Eff, "<=", 1, PublicUnits.Unit.None.Places3, Header)

		' The parent is checked last, after this entry's own errors are set.
		ValidateParent()

		' Reset only at the end, so later property changes trigger validation again.
		DisableValidation = False
	End Sub

	Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
		Get
			' Order here fixes the order of the entry fields in the editor and in the help table.
			Return {ElevationUI, PressureUI, Circ_Joint_EffUI, Long_Joint_EffUI}
		End Get
	End Property
	Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
		Get
			Dim cOut As New ClsOutput_Collection
			cOut.AddLineMulti("Internal pressure can be specified on the inside of the stack.  When pressure is entered ValretroStack calculates the longitudinal and circumferential (Hoop) stress for the stack due to pressure.  The software can not support an external pressure (Negative Pressure) because that involves buckling analysis of the cylinder.  Although ValretroStack performs these basic stress checks for pressure it should not be considered to be equivalent to a pressure vessel design software.  Since stack is typically open at the top it is not usually possible to generate large internal pressures for long periods of time.  more often the pressure is either some small nominal pressure due to the exhaust gases, or a pressure due to an internal surge or detonation.  ")
			cOut.AddBlank()
			cOut.AddLineMulti("A stack cylindrical shell is typically controlled due to the compressive stress on the leeward side, which causes buckling.  Internal pressure actually reduces the compressive longitudinal stress, therefore we do not want to be un-conservative and consider that the pressure is 'Helping' with compressive buckling since the design pressure can not be counted upon to always be present.  ValretroStack does not consider the pressure on the compressive checks for the cylinder, since that would be un-conservative.  On the tensile side the pressure is important.  The tensile stress is calculated and it is compared to the ASME Sec II Allowable Tensile Stress, which is taken as the Ultimate Tensile stress / 3.5 when the material is not in ASME Sec II.  This comparision can sometimes create a strange situation where a stack is being controlled due to tensile stress.  The reason is that the Allowable Tensile Stress is sometimes lower than the allowable buckling stress used on the compressive side.  The allowable tensile stress can be entered or verified on the Material entry.")
			cOut.AddBlank()
			cOut.AddLineMulti("The pressure fields are entered from top to bottom.  For example, if a stack is 100 ft tall and the pressure is to be 3 psi for the first 80 ft and 0 psi for the bottom 20 ft (Due to false floor), then that would be entered as follows:")
			cOut.AddBlank()
			cOut.AddLine("100 ft    3 psi")
			cOut.AddLine(" 20 ft    0 psi")
			cOut.AddBlank()
			cOut.AddLineMulti("When a floor is specified then the pressure should not go below the elevation of the floor, since this area below the floor would be considered the skirt. ValretroStack will give a warning if the user enters pressure for the skirt region. If the floor/head were at 20 ft, then the pressure would be entered as shown in the example above.")
			' The prose built above is passed as extra text to the standard help builder together
			' with the input fields.
			Return HelpBuilders.HelpBuilder.Standard(UserInput, "Internal Pressure", "Internal Pressure", "", "", cOut.[With](), TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Sub New()
		'Initial Values when New was created
		'Initially when it is first created the edit mode will be on
		Header = "Pressure"
		' Validation starts enabled, so the first property set runs the checks.
		DisableValidation = False
	End Sub

	Public Overrides Sub FileIO(prefix As String)
		' Reading Elevation here goes through the getter, so the first item is saved with RiserHt
		' as its elevation.
		LineIO($"{prefix}Elev", Elevation)
		LineIO($"{prefix}Pressure", Pressure)
		LineIO($"{prefix}Circ_Joint_Eff", Circ_Joint_Eff)
		LineIO($"{prefix}Long_Joint_Eff", Long_Joint_Eff)
	End Sub

End Class
