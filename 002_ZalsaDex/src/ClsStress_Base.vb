''' <summary>
''' Base of the element stress checks (e.g. ClsStress_Elem_Euro): an object placed under a parent
''' (the stress standard, the material or the riser material that owns it).
''' </summary>
<Serializable()> Public MustInherit Class ClsStress_Base
    Inherits UniversalParent
End Class
