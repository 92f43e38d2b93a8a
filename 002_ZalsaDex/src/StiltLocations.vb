' Stilt sides, each "Stilt_" plus a signed axis.
Partial Module PublicConst
    Structure StiltLocations
        Public Const NegY = "Stilt_-Y"
        Public Const PosY = "Stilt_+Y"
        Public Const NegX = "Stilt_-X"
        Public Const PosX = "Stilt_+X"
    End Structure

End Module
