' Automatic stiffening ring basis: "ASME STS-1", CICIND, or manual.
Partial Module PublicConst
    Structure StiffRingAutoBasis
        Public Const STS As String = "ASME STS-1"
        Public Const CICIND As String = "CICIND"
        Public Const Manual As String = "Manual"
    End Structure

End Module
