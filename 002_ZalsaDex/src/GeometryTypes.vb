' Triangular or square geometry; Triangle's text is the adjective "Triangular".
Partial Module PublicConst
    Structure GeometryTypes

        Public Const Triangle As String = "Triangular"
        Public Const Square As String = "Square"
    End Structure

End Module
