' Models a rigid roof tile for uplift checks, with building height, tile length, exposed width,
' moment arm, lift coefficient and roof pressure coefficient as inputs. The constructor sets
' defaults that match the FileIO fallbacks, and the keys carry a "RigidTile." prefix built from
' Name. Validate clears old errors, requires every input to be positive and warns, without
' failing, when the lift coefficient differs from its typical value. Panels builds one roof panel
' at height H sized from the tile dimensions, and Ht and Struc_Elev_List report H.
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General
Imports devDept.Geometry
Imports ZalsaDex.Units
Imports System.Windows

<Serializable>
Public Class ClsRigidTile
	Inherits ClsStructureBase
	Implements IStructure

#Region "Intrinsic Variables"

	Property H As Length
	Property L As Length
	Property B As Length
	Property La As Length
	Property Cl As Dimensionless
	Property GCp As Dimensionless
#End Region

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			Return {HelpButtonUI,
H, L, B, La, Cl, GCp}
		End Get
	End Property

	Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
		Get
			Return HelpBuilder.Standard(UIEntries, "Rigid Tile", "Rigid Tile", , "The Florida Building Code has some special provisions for Rigid Tile.", , TOCLevel, HeaderTextHorizontalAlignment)
		End Get
	End Property

	Public Overrides Sub Validate()
		' Old errors are cleared first so that only the current values' problems remain.
		ClearErrorsAll()

		H.Feet.ValueMeets(">", 0)
		L.Feet.ValueMeets(">", 0)
		B.Feet.ValueMeets(">", 0)
		La.Feet.ValueMeets(">", 0)

		Cl.Places3.ValueMeets(">", 0)
		' A value other than 0.2 only adds a warning, so values found by testing are still
		' accepted.
		If ValretroFunctions.IsMatch(Cl.Places3.Value, 0.2) = False Then Cl.AddWarning("The typical value is 0.2.")

		' Only positivity is checked; the user supplies GCp for the zone being considered.
		GCp.Places3.ValueMeets(">", 0)

		MainMenuGlobal.ASCE?.Settings.ValidateCriteria()
		EyeShotWind1.UpdateEyeshot
	End Sub

	Sub New()
		H = New Length(Me, "h", "Building Mean Roof Height", "Enter the mean roof height of the building, which must be <= 60 ft [18.3 m] in order to use this method.", , "H") With {.SetDefaultFeetMeters = True}
		L = New Length(Me, "L", "Length of the roof tile", "The length of the roof tile.", , "L") With {.SetDefaultFeetMeters = True}
		B = New Length(Me, "B", "Width of the roof tile", "The exposed width of the roof tile.", , "B") With {.SetDefaultFeetMeters = True}
		' The entry symbol is built as "L" with subscript "a" for display.
		La = New Length(Me, Html.Subscript("L", "a"), "Moment Arm", "Moment arm from the axis of rotation to the point of uplift on the oof tile.  The point of uplift shall be taken at 0.76L from the head of the tile and the middle of the exposed width.  For roof tiles with nails or screws (with or without a tail clip), the axis of rotation shall be taken as the head of the tile for direct deck application or as the top edge of the batten for battened applications.  For roof tiles fastened only by a nail or screw along the side of the tile, the axis of rotation shall be determined by testing.  For roof tiles installed with battens and fastened only by a clip near the tail of the tile, the moment arm shall be determined about the top edge of the batten with consideration given for the point of rotation of the tiles based on straight bond or broken bond and the tile profile.", , "La") With {.SetDefaultFeetMeters = True}
		Cl = New Dimensionless(Me, Html.Subscript("C", "l"), "Lift Coefficient", "The lift coefficient for concrete and clay tile shall be 0.2 or shall be determined by testing in accordance with Section 1504.2.1", , "Cl")
		GCp = New Dimensionless(Me, Html.Subscript("GC", "p"), "Roof Pressure Coefficient", "Roof pressure coefficient for each applicable roof zone determined from Chapter 30 of ASCE 7.  Roof coefficients shall not be adjusted for internal pressure.  Recommend modeling the building in ZalsaFen and selecting ASCE 7-10.  Then determine the GCp for the zone under consideration, and come back to this screen and enter that value of GCp.", , "GCp")

		' These defaults must match the LineIO fallbacks below, or new and freshly loaded objects
		' would differ.
		B.Feet.Value = 1
		L.Feet.Value = 1
		La.Feet.Value = 0.5
		Cl.Places3.Value = 0.2
		GCp.Places3.Value = 0.5
		H.Feet.Value = 30

		Name = "Rigid Tile"
		TTip = ValretroFunctions.MultiLine("The Florida Building Code has some special provisions for rigid tile roofs, and this option is to access those provisions.")
		GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/RigidTile.png"}
		Header = Name
		UpdateHelp(Name)
	End Sub

	Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
		' With Name "Rigid Tile", the prefix becomes "RigidTile.".
		prefix &= $"{Name.Replace(" ", "")}."

		Cl.Places3.LineIO($"{prefix}Cl", 0.2)
		L.Feet.LineIO($"{prefix}L", 1)
		La.Feet.LineIO($"{prefix}La", 0.5)
		' Keys are stored exactly as written, for example "RigidTile.b" in lowercase; changing one
		' changes which saved value is matched.
		B.Feet.LineIO($"{prefix}b", 1)
		H.Feet.LineIO($"{prefix}h", 30)
		GCp.Places3.LineIO($"{prefix}GCp", 0.5)
	End Sub

	Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
		' When a caller passes a collection, H is added so the reported height is shown.
		Output?.Add(H)

		Return H.Feet.Value
	End Function

	Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
		Return InputEchoBuilder.Standard(Me, 0, "Rigid Tile Inputs", "Rigid Tile Inputs")
	End Function

	Public Overrides Function GetLayers() As String()
		' The layers are Dimensions and Roof, where the garage uses Wall.
		Return {"Dimensions", "Roof"}
	End Function

	Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
		Panels = New ClsPanel_Collection
		' With the defaults, the arguments are 30, 30, −0.5, 1 and then 0.5 four times. H appears
		' twice and the tile width is passed as halves.
		Panels.Add_Roof_Trap("Roof_-Y", H.Feet.Value, H.Feet.Value, -L.Feet / 2, L.Feet.Value, B.Feet / 2, B.Feet / 2, B.Feet / 2, B.Feet / 2)
	End Function


	Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
		Return {Ht()}
	End Function
End Class
