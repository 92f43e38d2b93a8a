' Country labels; Custom's text is upper-case "CUSTOM", unlike the other entries.
Partial Module PublicConst

    Structure Countries
        Public Const American = "American"
        Public Const Chinese = "Chinese"
        Public Const French = "French"
        Public Const German = "German"
        Public Const Indian = "Indian"
        Public Const Custom = "CUSTOM"
    End Structure

End Module
