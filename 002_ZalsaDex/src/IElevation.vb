''' <summary>
''' Implemented by anything placed at one height, read and written as Elevation.
''' </summary>
Public Interface IElevation
    Property Elevation As Double
End Interface
