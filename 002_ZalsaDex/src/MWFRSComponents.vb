' Names of building surfaces for wind loading: walls, roof, floor, parapet, overhang and soffit.
' Windward, Leeward and Side all contain "Wall" in their texts, so a substring test for "Wall"
' matches four values.
Partial Module PublicConst
    Structure MWFRSComponents

        Public Const Wall As String = "Wall"
        Public Const Windward As String = "Windward Wall"
        Public Const Leeward As String = "Leeward Wall"
        Public Const Side As String = "Side Wall"
        Public Const Roof As String = "Roof"
        Public Const Floor As String = "Floor"
        Public Const Parapet As String = "Parapet"
        Public Const Overhang As String = "Overhang"
        Public Const OverhangBottom As String = "Overhang Bottom"
        Public Const Soffit As String = "Soffit"

    End Structure

End Module
