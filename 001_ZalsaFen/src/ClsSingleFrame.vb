' Reuses the open-sign inputs, validation and panel under another name. Because Name is no longer
' "Open Sign", descriptions read "Lattice Framework" and saved keys become
' "SinglePlaneOpenFrame.".
Imports ZalsaDex.General
Imports ZalsaDex
<Serializable>
Public Class ClsSingleFrame
	Inherits ClsOpenSign
	Sub New()
		Name = "Single Plane Open Frame"
		TTip = ValretroFunctions.MultiLine("A single truss frame which is comprised of 30% or more openings in the gross area.  ASCE 7 uses the same wind loading criteria for Open Signs as it does for the Single Frame design.")
		GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/OpenFrame.png"}
		Header = Name
		UpdateHelp(Name)
	End Sub

End Class
