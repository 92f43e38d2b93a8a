' READ or WRITE labels for input and output direction.
Partial Module PublicConst
    Structure IOTypes

        Public Const Read As String = "READ"
        Public Const Write As String = "WRITE"
    End Structure

End Module
