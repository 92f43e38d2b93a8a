''' <summary>
''' Reuses the base figure and only runs Pt3a_NewConstructor when constructed.
''' </summary>
<Serializable> _
Public Class A716_CC_Fig30_3_6_Pt3a
	Inherits A716_CC_Fig30_3_6
	Public Sub New()
		Pt3a_NewConstructor
	End Sub
End Class
