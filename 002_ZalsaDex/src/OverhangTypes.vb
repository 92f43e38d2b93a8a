' Overhang kinds: none, soffit or overhang.
Partial Module PublicConst
    Structure OverhangTypes

        Public Const None As String = "None"
        Public Const Soffit As String = "Soffit"
        Public Const Overhang As String = "Overhang"

    End Structure

End Module
