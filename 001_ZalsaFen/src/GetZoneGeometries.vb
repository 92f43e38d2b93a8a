''' <summary>
''' Callback that maps a CCFigureBase figure to its zone geometry collection.
''' </summary>
Public Delegate Function GetZoneGeometries(x As CCFigureBase) As ClsZoneGeometryCollection
