' Dome zone labels by angle band; the names begin with an underscore because identifiers cannot
' begin with a digit.
Partial Module PublicConst
    Structure DomeCCZones
        Public Const _0to60 = "0 To 60 Deg"
        Public Const _61to90 = "61 To 90 Deg"
    End Structure
End Module
