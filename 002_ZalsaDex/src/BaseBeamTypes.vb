' Two base beam labels; the slender one is stored as "Slender Grid".
Partial Module PublicConst
    Structure BaseBeamTypes
        Public Const Grid As String = "Grid"
        Public Const Slender As String = "Slender Grid"
    End Structure
End Module
