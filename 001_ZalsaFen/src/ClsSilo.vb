' Sets up a bin-type structure named Silo, whose tooltip, wizard image entry, header and help all
' derive from the name, with a Domed roof type.
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
<Serializable>
Public Class ClsSilo
	Inherits ClsBin

	Sub New()
		Name = "Silo"
		TTip = MultiLine($"{Name} Structure, which ASCE 7 considers as an 'Other' Structure.  ASCE 7 follows the same calculation procedure for a Bin, Silo or Tank.")
		GridSelectItem = New GridSelectImageSettings With {
			.Text = Name,
			.ToolTip = TTip,
			.ImageSource = "/Resources/General/Wizard/Structures/Silo.png"
			}
		_Roof_Type = "Domed"
		Me.Header = Name
		UpdateHelp(Name)
	End Sub

End Class
