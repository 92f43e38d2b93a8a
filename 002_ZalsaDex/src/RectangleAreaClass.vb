''' <summary>
''' Plain data holders: one keeps four doubles for area and centroid above and below, the other
''' pairs a rectangle collection with a linear dimension collection.
''' </summary>
<Serializable()>
Public Class RectangleAboveBelow
    Public AreaAbove As Double
    Public AreaBelow As Double
    Public CentroidAbove As Double
    Public CentroidBelow As Double
End Class

Public Class RectanglesAndDimensions
    Public RectangleCol As ClsRectangle_Collection
    Public DimensionCol As ClsLinearDimCollection

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Stores both arguments as given, with no null checks; the parameterless constructor leaves
    ''' both fields Nothing.
    ''' </summary>
    Public Sub New(_RectangleCol As ClsRectangle_Collection, _DimensionCol As ClsLinearDimCollection)
        RectangleCol = _RectangleCol
        DimensionCol = _DimensionCol
    End Sub
End Class
