Public Structure StructureTypes
    Public Const Building As String = "Building"
    Public Const Bin As String = "Bin"
    Public Const Canopy As String = "Canopy"
    Public Const Chimney As String = "Chimney"
    Public Const Garage As String = "Garage & Rolling Doors"
    Public Const OpenSign As String = "Open Sign"
    Public Const RigidTile As String = "Rigid Tile"
    Public Const RoofEquip As String = "Rooftop Equipment"
    Public Const RoofPavers As String = "Roof Pavers"
    Public Const Silo As String = "Silo"
    Public Const SingleFrame As String = "Single Plane Open Frame"
    Public Const SolarRoof As String = "Solar Panels on Roof"
    Public Const SolarGround As String = "Solar Panels on Ground"
    Public Const SolidSign As String = "Solid Sign"
    Public Const Tank As String = "Tank"
    Public Const Tower As String = "Trussed Tower"
    Public Const Wall As String = "Freestanding Wall"
End Structure

Public Enum WidthSlopeType
    Eht_Rht = 0
    Gabled = 1
    Monoslope = 2
    Mansard = 3
End Enum

Public Structure PanelPlanes
    Public Const XY As String = "XY Plane"
    Public Const XZ As String = "XZ Plane"
    Public Const YZ As String = "YZ Plane"
    Public Const AllPlanes As String = "All Planes"
End Structure

Public Enum ReferencePointTypes
    TopLeft
    TopRight
    BottomLeft
    BottomRight
    Center
End Enum
