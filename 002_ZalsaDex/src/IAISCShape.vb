''' <summary>
''' Assembly-only interface for a shape: its Shape string, its size list, and DataRows keyed by
''' string.
''' </summary>
Friend Interface IAISCShape
    ReadOnly Property SizeList As List(Of String)
    Property Shape As String
    Property Items As Dictionary(Of String, DataRow)

End Interface
