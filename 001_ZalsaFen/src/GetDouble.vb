''' <summary>
''' A parameterless callback that supplies a Double value on demand.
''' </summary>
Public Delegate Function GetDouble() As Double
