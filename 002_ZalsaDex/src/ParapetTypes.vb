' Parapet kinds: none, solid, low, high, or manual entry.
Partial Module PublicConst
    Structure ParapetTypes

        Public Const None As String = "None"
        Public Const Solid As String = "Solid"
        Public Const Low As String = "Low"
        Public Const High As String = "High"
        Public Const Manual As String = "Manual"

    End Structure

End Module
