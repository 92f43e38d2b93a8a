' Two string labels for a round or square aerodynamic shape.
Partial Module PublicConst
    Structure AerodynamicShapes
        Public Const Round As String = "Round"
        Public Const Square As String = "Square"
    End Structure
End Module
