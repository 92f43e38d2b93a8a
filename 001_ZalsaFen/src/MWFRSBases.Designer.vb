Imports ZalsaDex
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex.Units
Imports ZalsaDex.Units.UnitsMKS

#Region "Enums"
<Serializable>
Public Enum MWFRSBases
    Directional
    DirectionalSimpleDiaphragm
    EnvelopeLowRise
    EnvelopeLowRiseSimpleDiaphragm
    Other
End Enum

#End Region
