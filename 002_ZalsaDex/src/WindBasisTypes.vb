' Wind design basis: ASD or LRFD.
Partial Module PublicConst

    Structure WindBasisTypes
        Public Const ASD As String = "ASD"
        Public Const LRFD As String = "LRFD"

    End Structure


End Module
