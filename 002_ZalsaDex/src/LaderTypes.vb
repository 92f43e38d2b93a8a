' Ladder options; the caged-with-platform text gives a platform every 30' (9 m).
Partial Module PublicConst

    Structure LaderTypes
        Public Const Caged As String = "Caged Ladder Only"
        Public Const CagedRest As String = "Caged w/ Plat every 30' (9 m)"
        Public Const Ladder As String = "Ladder Only"
    End Structure
End Module
