' Holds the anchor bolt pretension input, which is stored once as a percentage of the bolt's
' ultimate tensile stress and also exposed as a stress. Percentage and Stress both read and write
' the same backing field, and each setter calls Validate so both values refresh together. When the
' parent support is a concrete foundation, the sleeves flag decides whether pretension applies and
' which entries are visible. UserInput feeds the help output, and ButtonText gives a one-line
' summary.
Imports Utilities
Imports System.Windows
<Serializable>
Public Class ClsAnchorBoltPretension
	Inherits WPFNotificationsBase
	Implements IUserInput

#Region "Inputs"

	''' <summary>
	''' Backing value shared by Percentage and Stress; the Percentage getter keeps it within 0 to
	''' 100.
	''' </summary>
	Private _Percentage As Double

	''' <summary>
	''' Shown only for a concrete foundation support; elsewhere sleeves play no part in the other
	''' entries' visibility.
	''' </summary>
	Public Property BoltSteelSleeves As New Units.Boolean(Me, "Sleeve", "Anchor Bolt Steel Sleeves", "Concrete is not ideal for maintaining anchor bolt pretension due to concrete experiencing creep.  When anchor bolt pretension is desired, it is recommended that steel sleeves be embedded in the concrete to help maintain this pretension.  Selecting this option indicates that the designer does intend on using sleeves, and then the pretension value can be specified.") With {.SetVisibility = Function(x As ClsAnchorBoltPretension) x.Parent?.SupportType = "Concrete Foundation"}
	Public Property Percentage As Double
		Get
			' Clamping writes back to the field, so Stress also sees the corrected value after any
			' Percentage read.
			If _Percentage < 0 Then _Percentage = 0
			If _Percentage > 100 Then _Percentage = 100
			' A concrete foundation without sleeves reports zero pretension but keeps the stored
			' value, so re-enabling sleeves restores it.
			If Parent?.SupportType = "Concrete Foundation" AndAlso Not BoltSteelSleeves Then Return 0
			Return _Percentage
		End Get
		Set(value As Double)
			_Percentage = value
			Validate()
		End Set
	End Property
	''' <summary>
	''' Visible for any non-concrete support, and for concrete only when sleeves are selected.
	''' </summary>
	Public Property PretensionUI As New UIEntry(Me, NameOf(Percentage), UITypes.DoubleU, Unit.Percentage, "Pretension", "Bolt Pretension can be desirable to reduce the potential for fatigue failures due to cyclical loading or to increase the friction between the baseplate and support in order to resist shear loads.  When pretension load is specified, the user must install steel sleeves in the concrete in order to maintain the pretension.  Enter the pretension as a percentage of the ultimate tensile stress.  For example, if 33% of ultimate tensile stress is desired then enter 33 in the pretension entry.  The pretension load is calculated using the tensile area of the bolt, ultimate tensile stress and the specified pretension.  Currently this value is only used to increase the vertical load at the base, which increases the shear resistance due to friction.") With {.Description = "Pretension for Bolt as % of Ultimate Tensile", .SetVisibility = Function(x As ClsAnchorBoltPretension) If(x.Parent?.SupportType = "Concrete Foundation", x.BoltSteelSleeves, True)}

	Public Property Stress As Double
		Get
			' FboltUlt is divided by 1000 to match the ksi-labelled entries; for example FboltUlt
			' 120000 with 33 percent gives 120 * 0.33 = 39.6.
			Return FboltUlt / 1000 * _Percentage / 100
		End Get
		Set(value As Double)
			' Inverse of the getter: 39.6 with FboltUlt 120000 gives 100 * 39.6 / 120 = 33
			' percent. A zero FboltUlt leaves the percentage unchanged and avoids a divide by
			' zero.
			If FboltUlt.IsNotZero Then _Percentage = 100 * value / (FboltUlt / 1000)
			Validate()
		End Set
	End Property
	Public Property LoadUI As New UIEntry(Me, NameOf(Stress), UITypes.DoubleU, Unit.Stress.Ksi_Mpa.Places2, "PreStress", "Bolt Pretension Stress on Bolt.") With {.Description = "Pretension Stress on Bolt", .SetVisibility = Function(x As ClsAnchorBoltPretension) If(x.Parent?.SupportType = "Concrete Foundation", x.BoltSteelSleeves, True)}
	''' <summary>
	''' Set from outside this class; this form only displays it through FboltUlt_ksi.
	''' </summary>
	Public Property FboltUlt As Double
	Public ReadOnly Property FboltUlt_ksi As Double
		Get
			Return FboltUlt / 1000
		End Get
	End Property
	Public Property FboltUltUI As New UIEntry(Me, NameOf(FboltUlt_ksi), UITypes.DoubleU, Unit.Stress.Ksi_Mpa.Places2, "Fult", "The Bolt Ultimate Tensile Stress which is needed for the pretension calculation.  The value can not be changed on this form, in order to change you must go to the baseplate main window and then select the bolt material.") With {.Description = "Bolt Ultimate Tensile Stress", .SetVisibility = Function(x As ClsAnchorBoltPretension) If(x.Parent?.SupportType = "Concrete Foundation", x.BoltSteelSleeves, True)}

#End Region

	Public ReadOnly Property ButtonText As String
		Get
			' For a concrete foundation, the summary reads "No Pretension" when sleeves are off or
			' the stress is not positive; other supports always show the values.
			If Parent?.SupportType = "Concrete Foundation" Then
				Select Case BoltSteelSleeves
					Case False
						Return "No Pretension"
					Case Else
						If Stress > 0 Then
							Return $"{Unit.Percentage.SendStrToForm(Percentage, True)} of Ult / {Unit.Stress.Ksi_Mpa.Places2.SendStrToForm(Stress, True)}"
						Else
							Return "No Pretension"
						End If
				End Select
			End If

			Return $"{Unit.Percentage.SendStrToForm(Percentage, True)} of Ult / {Unit.Stress.Ksi_Mpa.Places2.SendStrToForm(Stress, True)}"
		End Get
	End Property

#Region "Input/Output Build"
	Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
		Get
			Return {BoltSteelSleeves, PretensionUI, FboltUltUI, LoadUI}
		End Get
	End Property

	Public ReadOnly Property InputEcho As ClsOutput_Collection
		Get
			Return InputEchoBuilder.Standard(Me, title1:="Anchor Bolt Pretension:")
		End Get
	End Property
	Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
		Get
			Dim output As New ClsOutput_Collection

			Return HelpBuilders.HelpBuilder.Standard(UserInput, "Anchor Bolt Pretension", "Anchor Bolt Pretension", , "Anchor bolts don't always have pretension, but when they do these fields can be used to specify the pretension load.", output.With, TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property
#End Region
	Public Overrides Sub Validate()

		Header = "Baseplate Anchor Bolt Pretension"
		ValueMeets(NameOf(Percentage), Percentage, "<=", 100, Unit.Percentage, Header)    'Check Pretension percentage doesn't exceed 100%

		' Caps stress at the ultimate stress in the same ksi units, which matches the 100 percent
		' limit.
		ValueMeets(NameOf(Stress), Stress, "<=", FboltUlt / 1000, Unit.Stress.Ksi_Mpa.Places2, Header)


		' Both names are raised because either setter changes the shared field behind both values.
		RaisePropertyChanged(NameOf(Percentage))
		RaisePropertyChanged(NameOf(Stress))
		IEntryHelper.RaisePropertyChangedAll(Me)

	End Sub

	Public Sub New()
	End Sub
	Public Sub New(_Sleeves As Boolean, _Percentage As Double)
		' Sleeves are set first because the Percentage setter runs Validate, which reads the
		' sleeve-dependent Percentage getter.
		BoltSteelSleeves.Value = _Sleeves
		Me.Percentage = _Percentage
	End Sub
End Class
