''' <summary>
''' Contract for objects that echo their inputs as an output collection at a given TOCLevel.
''' </summary>
Public Interface IInputEcho
    Function InputEcho(ByVal TOCLevel As Integer) As ClsOutput_Collection
End Interface
