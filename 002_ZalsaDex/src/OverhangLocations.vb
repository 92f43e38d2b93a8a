' Overhang location keys, all prefixed "OH_": single sides, corner pairs, grouped selections and
' end-specific sides. Corner pairs come in both orders, so "OH_+X+Y" and "OH_+Y+X" are distinct
' strings.
Partial Module PublicConst
    Structure OverhangLocations
        Public Const PosY As String = "OH_+Y"
        Public Const NegY As String = "OH_-Y"
        Public Const PosX As String = "OH_+X"
        Public Const NegX As String = "OH_-X"
        Public Const PosXPosY As String = "OH_+X+Y"
        Public Const PosXNegY As String = "OH_+X-Y"
        Public Const NegXPosY As String = "OH_-X+Y"
        Public Const NegXNegY As String = "OH_-X-Y"
        Public Const PosYPosX As String = "OH_+Y+X"
        Public Const PosYNegX As String = "OH_+Y-X"
        Public Const NegYPosX As String = "OH_-Y+X"
        Public Const NegYNegX As String = "OH_-Y-X"
        Public Const Flat As String = "OH_Flat"
        Public Const X As String = "OH_X"
        Public Const Y As String = "OH_Y"
        ''' <summary>
        ''' This ALL is "OH_ALL" and does not match OverhangConfigurations.All, whose text is "All
        ''' Same".
        ''' </summary>
        Public Const ALL As String = "OH_ALL"
        Public Const Walls As String = "OH_WALLS"

        ''' <summary>
        ''' End entries put END1_ or END2_ before the side. End1 covers -X, -Y and +Y, while End2
        ''' covers -Y, -X and +X.
        ''' </summary>
        Public Const End1_NegX As String = "OH_END1_-X"
        Public Const End1_NegY As String = "OH_END1_-Y"
        Public Const End1_PosY As String = "OH_END1_+Y"

        Public Const End2_NegY As String = "OH_END2_-Y"
        Public Const End2_NegX As String = "OH_END2_-X"
        Public Const End2_PosX As String = "OH_END2_+X"

    End Structure

End Module
