''' <summary>
''' Reuses the A705 structure-type definitions unchanged, adding no members.
''' </summary>
<Serializable>
Public Class ClsStructureTypesA710
    Inherits ClsStructureTypesA705
End Class
