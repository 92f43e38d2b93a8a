' Local or global coordinate labels; the underscore on _Global avoids the Global keyword.
Partial Module PublicConst
    Structure CoordinateSystemTypes
        Public Const Local As String = "Local"
        Public Const _Global As String = "Global"
    End Structure

End Module
