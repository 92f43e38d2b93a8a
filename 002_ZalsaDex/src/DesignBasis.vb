' Three design basis labels: Troitsky, a modified Troitsky, or section properties.
Partial Module PublicConst

    Structure DesignBasis
        Public Const Troitsky As String = "Troitsky"
        Public Const TroitskyMod As String = "Troitsky Modified"
        Public Const SecProps As String = "Section Properties"
    End Structure
End Module
