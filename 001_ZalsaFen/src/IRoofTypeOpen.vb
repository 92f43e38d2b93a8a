' Settable open-roof geometry, wind flow and column options, plus panels and a fascia flag.
Imports ZalsaDex

Public Interface IRoofTypeOpen

	'Gets and sets
	Property Ht As Double
	Property L As Units.Length
	Property D As Units.Length
	Property Slope As Double
	Property WindFlow As String
	Function Panels() As ClsPanel_Collection
	Property IsColumn As Units.Boolean
	Property ColumnWidth As Units.Length
    Property ColumnShape As String
    ''' <summary>
    ''' ReadOnly fixes the list reference only; its contents stay changeable.
    ''' </summary>
    ReadOnly Property Columns As List(Of ClsOpenRoofColumn)
    ReadOnly Property IsFascia As Units.Boolean

End Interface
