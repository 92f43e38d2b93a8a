''' <summary>
''' A plain typed list of radial dimensions with no members of its own.
''' </summary>
Public Class ClsRadialDim_Collection
    Inherits List(Of ClsRadialDim)

End Class
