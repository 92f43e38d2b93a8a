' Models an open sign or single-frame wall through inputs for top height, width, sign depth,
' solidity ratio, round members and member diameter. Descriptive text comes from Desc_Long and
' Desc_Short, which read Name, so ClsSingleFrame changes the wording just by setting a different
' Name. Validate is guarded by DisableValidation, so a call made while it runs returns at once. It
' clears errors, checks ranges, refreshes criteria, raises change notifications and redraws.
' Panels places one panel spanning from H − S up to H.
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General
Imports devDept.Geometry
Imports ZalsaDex.Units
Imports ZalsaDex
Imports System.Windows

<Serializable>
Public Class ClsOpenSign
	Inherits ClsStructureBase
	Implements IStructure

#Region "Intrinsic Variables"

	Property H As Length
	Property B As Length
	Property S As Length
	Property Solidity As Dimensionless
	Property RoundMembers As Units.[Boolean]
	Property Dia As Length
#End Region
	''' <summary>
	''' The width normal to the wind is always B, whatever the wind direction passed in.
	''' </summary>
	Public Overrides Function B_WidthNormToWind(WindDirection As String) As Double
		Return B.Feet.Value
	End Function

	''' <summary>
	''' The parallel width is the constant 1 for every direction.
	''' </summary>
	Public Overrides Function L_WidthParToWind(WindDirection As String) As Double
		Return 1
	End Function

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			Return {HelpButtonUI,
H, B, S, Solidity, RoundMembers, Dia}
		End Get
	End Property

	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
		Get
			Dim Txt As New ClsOutput_Collection
			With Txt
				.AddLineMulti("The open sign criteria can be used for either an open sign or a single frame wall.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
				.AddBlank()
				.AddImage("A710_OpenSign", 350, HorizontalAlignment.Center)
				.AddBlank()
				.AddVideo("jHnNV3PrJCA")
				.AddBlank()
			End With


			' The extra text, image and video are passed through Txt.With() into the standard help
			' layout built from UIEntries.
			Return HelpBuilder.Standard(UIEntries, Name, Name, , , Txt.[With](), TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Public Overrides Sub Validate()
		' Nested calls return at once, for example calls raised by the notifications near the end,
		' so only the outer call does the work.
		If DisableValidation Then Exit Sub

		DisableValidation = True
		ClearErrorsAll()

		' Each validation replaces the header set from Name in the constructor.
		Header = "Open Sign/Wall"

		H.Feet.ValueMeets(">", 0)
		B.Feet.ValueMeets(">", 0)

		S.Feet.ValueMeets(">", 0)

		Solidity.Places4.ValueMeets(">", 0)
		' An upper bound of 0.7 means at least 30% open area, matching the "30% or more" rule in
		' the tooltip.
		Solidity.Places4.ValueMeets("<=", 0.7, , False)

		Dia.Inches.ValueMeets(">", 0)

		MainMenuGlobal.ASCE?.Settings.ValidateCriteria()

		' Notifications go out only after every check has run, so the UI sees all errors at once.
		Me.RaisePropertyChangedAll()
		EyeShotWind1.UpdateEyeshot
		' Turning the guard off last keeps the notifications above from starting a second
		' validation.
		DisableValidation = False
	End Sub

	Sub New()
		' Only a plain ClsOpenSign gets "Open Sign" here. For a subclass, Name is not yet "Open
		' Sign" when the entries below are built, so their descriptions use "Lattice Framework".
		If Me.GetType() Is GetType(ClsOpenSign) Then Name = "Open Sign"
		H = New Length(Me, "h", "Height to top", $"Height from Grade to top of {Desc_Long()}", , "H") With {.SetDefaultFeetMeters = True}
		B = New Length(Me, "B", "Horizontal Width", $"Horizontal Dimension of {Desc_Long()}", , "B") With {.SetDefaultFeetMeters = True}
		S = New Length(Me, "s", "Vertical Height", $"Vertical dimensions of Sign/Wall from bottom of sign/wall to top of {Desc_Long()}", , "S") With {.SetDefaultFeetMeters = True}
		Solidity = New Dimensionless(Me, "e", "Solidity Ratio", "Ratio of Solid Area to Gross Area.  Value is entered as a decimal value, a 100% solid sign is entered as '1.0', a 50% solid sign is entered as '0.5'", , "Solidity")
		RoundMembers = New Units.[Boolean](Me, "Rnd", "Round Members", $"Check if the {Desc_Long()} is comprised of round members.  The shape factor is lower if round members are used rather than flat members, resulting in reduced wind loads.", "RoundMembers")
		' The diameter entry is shown only while RoundMembers is checked.
		Dia = New Length(Me, "Dia", "Round Member Typical Diameter", "If round members are used, what is the typical diameter of the members.   This diameter is used to determine the shape factor.  Please note that a smaller value gives a higher shape factor, and so it is more conservative to use a smaller diameter.", , "Dia") With {.SetVisibility = Function(x As ClsOpenSign) New Nullable(Of Boolean)(x.RoundMembers)}

		H.Feet.Value = 20
		B.Feet.Value = 10
		S.Feet.Value = 10
		Solidity.Places4.Value = 0.25
		RoundMembers.Value = False
		Dia.Inches.Value = 6


		' This assignment is unconditional, so a subclass constructor, which runs after this one,
		' must set its own Name again.
		Name = "Open Sign"
		TTip = ValretroFunctions.MultiLine("An open sign is a sign comprised of openings that are 30% or more of the gross area.")
		GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/OpenSign.png"}
		Header = Name
		UpdateHelp(Name)
		' Validation is left enabled once all entries exist and their defaults are set.
		DisableValidation = False
	End Sub

	Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
		' Spaces are removed from Name, giving "OpenSign." or "SinglePlaneOpenFrame.", so each
		' type saves under its own keys.
		prefix &= $"{Name.Replace(" ", "")}."

		H.Feet.LineIO($"{prefix}h", 20)
		B.Feet.LineIO($"{prefix}B", 10)
		S.Feet.LineIO($"{prefix}s", 10)
		Solidity.Places4.LineIO($"{prefix}Solidity", 0.25)
		RoundMembers.All.LineIO($"{prefix}RoundMembers", False)
		Dia.Inches.LineIO($"{prefix}Dia", 6)
	End Sub

	Function Desc_Long() As String
		' The choice depends on an exact match of Name; any other name, including a subclass's,
		' yields the framework wording.
		If Name = "Open Sign" Then
			Return "Open Sign"
		Else
			Return "Lattice Framework"
		End If
	End Function

	Function Desc_Short() As String
		If Name = "Open Sign" Then
			Return "Sign"
		Else
			Return "Framework"
		End If
	End Function

	Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
		Return InputEchoBuilder.Standard(Me, 0, $"{Desc_Long()} Inputs", $"{Desc_Long()} Inputs")
	End Function

	Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
		Output?.Add(H)

		Return H.Feet.Value
	End Function

	Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
		Dim Panel As New ClsPanel
		' Corners lie in the plane y = 0, from −B/2 to B/2 across and from H − S up to H. The
		' defaults H = 20, S = 10 and B = 10 give corners (−5, 0, 10) to (5, 0, 20).
		Panel.PtLwrLeft = New devDept.Geometry.Point3D(-B.Feet / 2, 0, H.Feet - S.Feet)
		Panel.PtLwrRight = New devDept.Geometry.Point3D(B.Feet / 2, 0, H.Feet - S.Feet)
		Panel.PtUprLeft = New devDept.Geometry.Point3D(-B.Feet / 2, 0, H.Feet)
		Panel.PtUprRight = New devDept.Geometry.Point3D(B.Feet / 2, 0, H.Feet)
		Panel.Shape = "Trapezoid"
		Panel.Location = "Open Sign"
		Panel.Desc = Desc_Long()

		Dim Coll As New ClsPanel_Collection
		Coll.Add(Panel)
		Return Coll
	End Function

	Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
		Return {Ht()}
	End Function

End Class
