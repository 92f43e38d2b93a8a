' Soffit sides, each "Soffit_" plus a signed axis.
Partial Module PublicConst
    Structure SoffitLocations
        Public Const NegX = "Soffit_-X"
        Public Const PosX = "Soffit_+X"
        Public Const NegY = "Soffit_-Y"
        Public Const PosY = "Soffit_+Y"
    End Structure

End Module
