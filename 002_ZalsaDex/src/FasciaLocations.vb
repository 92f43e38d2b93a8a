' Fascia side labels, each "Fascia_" plus a signed axis.
Partial Module PublicConst
    Structure FasciaLocations
        Public Const NegY = "Fascia_-Y"
        Public Const PosY = "Fascia_+Y"
        Public Const NegX = "Fascia_-X"
        Public Const PosX = "Fascia_+X"
    End Structure

End Module
