' Roof location keys. Sides and corners use "Roof_" plus signed axes, while Flat, End1 and End2
' use "RoofLocations." plus the name. Gen is just "Roof", which is a prefix of every "Roof_" key.
Partial Module PublicConst
    Structure RoofLocations
        Public Const PosY = "Roof_+Y"
        Public Const NegY = "Roof_-Y"
        Public Const PosX = "Roof_+X"
        Public Const NegX = "Roof_-X"
        Public Const Flat = "RoofLocations.Flat"
        Public Const Gen = "Roof"

        Public Const End1 = "RoofLocations.End1"
        Public Const End2 = "RoofLocations.End2"

        Public Const NegXNegY = "Roof_-X-Y"
        Public Const NegXPosY = "Roof_-X+Y"
        Public Const PosXNegY = "Roof_+X-Y"
        Public Const PosXPosY = "Roof_+X+Y"
    End Structure
End Module
