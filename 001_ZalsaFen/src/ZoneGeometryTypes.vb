' Distinguishes roof zone geometry from wall zone geometry.
Imports ZalsaDex
Imports ZalsaDex.Units.UnitsMKS
Public Enum ZoneGeometryTypes
    Roof
    Wall
End Enum
