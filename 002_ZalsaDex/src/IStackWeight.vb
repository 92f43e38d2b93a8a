''' <summary>
''' A stack component that contributes weight: its weight breakdown keyed by load type ("Dead",
''' "Live", "Operating", ...).
''' </summary>
Public Interface IStackWeight
    Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails)
End Interface
