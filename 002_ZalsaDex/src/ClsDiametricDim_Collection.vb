''' <summary>
''' A plain typed list of diametric dimensions with no members of its own.
''' </summary>
Public Class ClsDiametricDim_Collection
    Inherits List(Of ClsDiametricDim)

End Class
