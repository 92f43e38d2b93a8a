' Stress basis choices: allowable stress or limit state.
Partial Module PublicConst

    Structure APIStressBasis
        Public Const ASD As String = "Allowable Stress"
        Public Const Limit As String = "Limit State"
    End Structure
End Module
