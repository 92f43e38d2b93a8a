' Vortex check outcomes in mixed case: pass, fail or not required.
Partial Module PublicConst
    Structure VortexResults
        Public Const Pass As String = "Pass"
        Public Const Fail As String = "Fail"
        Public Const NotReqd As String = "Not Required"

    End Structure
End Module
