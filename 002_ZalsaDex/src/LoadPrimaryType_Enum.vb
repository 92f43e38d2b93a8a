''' <summary>
''' Primary load types of the stack analysis. The names are the load-type texts of the primary
''' loads (ClsLoadPrimary) and of the load factors in the combinations.
''' </summary>
Public Enum LoadPrimaryType_Enum
    Dead
    Live
    Operating
    Wind
    Seismic
    Vortex
    Lining
    Pretension
End Enum
