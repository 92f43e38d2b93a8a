''' <summary>
''' Contract for an object that exposes a top elevation and a bottom elevation as Doubles.
''' </summary>
Public Interface IElevationRange
    Property TopElev As Double
    Property ElevBot As Double

End Interface
