' Refractory placed inside or outside.
Partial Module PublicConst
    Structure RefractoryLocation
        Public Const Internal As String = "Internal"
        Public Const External As String = "External"
    End Structure
End Module
