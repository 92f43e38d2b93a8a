''' <summary>
''' Defines enumerations and string-constant groups that label component-and-cladding bases, bin
''' surfaces, location types and zone-line options. The string constants are compared as text, so
''' their exact spelling matters.
''' </summary>
<Serializable>
Public Enum CCBases
    LowRise
    LowRiseSimplified
    HiRise
    HiRiseSpecial
    HiRiseSimplified

    Open
    Appurtenance
    CanopyAlternate
    Other
    FBC17
    Manual
End Enum

''' <summary>
''' Unlike CCBases, this enum carries no Serializable attribute.
''' </summary>
Public Enum CCBinSurfaces
    Wall
    Roof
    Floor
End Enum

Public Structure CCLocationTypes
    Public Const Roof As String = "Roof & Wall"
    Public Const Floor As String = "Floor"
    Public Const End1 As String = "End 1"
    Public Const End2 As String = "End 2"
    Public Const Bin As String = "Bin/Silo/Wall"
    Public Const Canopy As String = "Canopy"
    Public Const RoofPavers As String = "Roof Pavers"
    Public Const RoofNegY As String = "Roof -Y"
    Public Const RoofPosY As String = "Roof +Y"
End Structure

Public Structure CCZoneLinesTypes
    Public Const Normal As String = "Normal"
    Public Const Interpolate_hb As String = "Interpolate based upon h/B"
End Structure
