' Roof input by pitch, slope or ridge; the bracketed names act as ordinary identifiers.
Partial Module PublicConst
    Structure RoofEntry
        Public Const [Pitch] = "Pitch"
        Public Const [Slope] = "Slope"
        Public Const [Ridge] = "Ridge"

    End Structure
End Module
