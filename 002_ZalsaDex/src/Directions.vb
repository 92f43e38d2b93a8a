' Axis labels X, Y and Z, the same texts as the first three DeadLoadDirections.
Partial Module PublicConst
    Structure Directions
        Public Const X As String = "X"
        Public Const Y As String = "Y"
        Public Const Z As String = "Z"
    End Structure

End Module
