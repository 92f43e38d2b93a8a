' Models a garage or rolling door as a structure with four inputs: roof angle, mean roof height,
' door width and door height. The constructor sets defaults that match the fallback values in
' FileIO, which stores the inputs under "Garage." keys. Validate checks ranges and then refreshes
' the criteria and the 3D view. Panels turns the door size into one wall panel, while Ht and
' Struc_Elev_List report the building height rather than the door height.
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General
Imports devDept.Geometry
Imports ZalsaDex.Units
Imports ZalsaDex
Imports System.Windows

<Serializable>
Public Class ClsGarage
	Inherits ClsStructureBase
	Implements IStructure

#Region "Intrinsic Variables"

	Property RoofAngDeg As Angular
	Property BldgHt As Length
	Property Width As Length
	Property Height As Length
#End Region

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' HelpButtonUI comes first, then the four inputs; Help passes this same list to the
			' help builder, so the help covers exactly these entries.
			Return {HelpButtonUI,
RoofAngDeg, BldgHt, Width, Height}
		End Get
	End Property

	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
		Get
			Return HelpBuilder.Standard(UIEntries, "Garage Door", "Garage Door", , "The Florida Building Code has a special provision for consideration of wind loads on garage or rolling doors.", , TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Public Overrides Sub Validate()
		' All lengths are compared in feet, so the checks hold whatever units are shown.
		BldgHt.Feet.ValueMeets(">", 0)
		Width.Feet.ValueMeets(">", 0)
		Height.Feet.ValueMeets(">", 0)
		RoofAngDeg.Degrees.ValueMeets("<=", 90)

		' The door must fit within the building; with the defaults, 8 ft ≤ 30 ft passes.
		Height.Feet.ValueMeets("<=", BldgHt.Feet)

		' When no ASCE object exists, the null-conditional skips the criteria check.
		MainMenuGlobal.ASCE?.Settings.ValidateCriteria()
		EyeShotWind1.UpdateEyeshot
	End Sub

	Sub New()
		RoofAngDeg = New Angular(Me, "Ang", "Roof Angle", "The angle of the roof relative to horizontal.   This entry is used to determine if the building falls into one of two classifications, < 10 Deg or > 10 Deg.", , "RoofAngDeg")
		BldgHt = New Length(Me, "BldgHt", "Building Mean Roof Height", "The mean roof height of the building.", , "BldgHt") With {.SetDefaultFeetMeters = True}
		Width = New Length(Me, "W", "Width of Door", "The width of the garage door", , "Width") With {.SetDefaultFeetMeters = True}
		Height = New Length(Me, "H", "Height of Door", "The height of the garage door.", , "Height") With {.SetDefaultFeetMeters = True}

		' These defaults must match the fallback values given to LineIO in FileIO, or new and
		' freshly loaded objects would differ.
		Width.Feet.Value = 8
		Height.Feet.Value = 8
		RoofAngDeg.Degrees.Value = 10
		BldgHt.Feet.Value = 30

		Name = "Garage & Rolling Doors"
		TTip = ValretroFunctions.MultiLine("The Florida Building Code has some special provisions for Overhead doors, and so the 'Garage' option is for this purpose.")
		GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/Garage.png"}
		Header = Name
		UpdateHelp(Name)
	End Sub

	Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
		' The prefix is fixed to "Garage.", not built from Name, so keys read like "Garage.Width".
		prefix &= $"Garage."

		RoofAngDeg.Degrees.LineIO($"{prefix}RoofAngDeg", 10)
		Width.Feet.LineIO($"{prefix}Width", 8)
		Height.Feet.LineIO($"{prefix}Height", 8)
		BldgHt.Feet.LineIO($"{prefix}BldgHt", 30)
	End Sub

	Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
		Return InputEchoBuilder.Standard(Me, 0, "Garage or Rolling Door Inputs", "Garage or Rolling Door Inputs")
	End Function

	Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
		Dim Res As Double
		' The result is the building's mean roof height, not the door height.
		Res = BldgHt.Feet.Value

		' When a caller passes a collection, the entry is added so its output shows where the
		' height came from.
		Output?.Add(BldgHt)

		Return Res
	End Function

	Public Overrides Function GetLayers() As String()
		Return {"Dimensions", "Wall"}
	End Function

	Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
		Panels = New ClsPanel_Collection
		' The door becomes a single wall panel on the -Y side; the width is passed as two halves
		' (4 ft each for the default 8 ft door) along with the door height.
		Panels.Add_Wall_Rect("Wall_-Y", 0, Width.Feet / 2, Width.Feet / 2, Height, 0)
	End Function

	Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
		Return {Ht()}
	End Function

End Class
