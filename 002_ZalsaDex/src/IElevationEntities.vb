''' <summary>
''' Gives read-only access to an object's ElevationEntities, supplied by the implementer.
''' </summary>
Public Interface IElevationEntities
    ReadOnly Property Entities As ElevationEntities
End Interface
