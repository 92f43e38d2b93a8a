' Pretension given either as a force or as a percentage of breaking strength.
Partial Module PublicConst
    Structure PretensionBasis
        Public Const Force As String = "Pretension Force"
        Public Const Percentage As String = "% of Breaking Strength"
    End Structure
End Module
