' ShowReacsTypes levels: none, summary or detailed.
Partial Module PublicConst
    Structure ShowReacsTypes
        Public Const None As String = "None"
        Public Const Summary As String = "Summary"
        Public Const Detailed As String = "Detailed"
    End Structure

End Module
