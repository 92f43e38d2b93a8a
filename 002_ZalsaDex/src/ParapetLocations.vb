' Parapet sides, each "Parapet_" plus a signed axis.
Partial Module PublicConst
    Structure ParapetLocations
        Public Const NegY = "Parapet_-Y"
        Public Const PosY = "Parapet_+Y"
        Public Const NegX = "Parapet_-X"
        Public Const PosX = "Parapet_+X"
    End Structure

End Module
