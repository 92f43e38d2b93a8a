' Substructure sides, each "SubStruc_" plus a signed axis.
Partial Module PublicConst
    Structure SubStrucLocations
        Public Const NegY = "SubStruc_-Y"
        Public Const PosY = "SubStruc_+Y"
        Public Const NegX = "SubStruc_-X"
        Public Const PosX = "SubStruc_+X"
    End Structure

End Module
