' Two elevated-type labels, Stilts and Manual.
Partial Module PublicConst

    Structure ElevatedTypes
        Public Const Stilts = "Stilts"
        Public Const Manual = "Manual"
    End Structure

End Module
