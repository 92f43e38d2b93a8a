' Flare arrangement labels: NONE, SINGLE or MULTI.
Partial Module PublicConst
    Structure FlareTypes

        Public Const None As String = "NONE"
        Public Const [Single] As String = "SINGLE"
        Public Const MULTI As String = "MULTI"
    End Structure

End Module
