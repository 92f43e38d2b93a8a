Imports devDept.Eyeshot
''' <summary>
''' EntitiesChanged is read-write, so both implementers and callers can reset it.
''' </summary>
Public Interface IEyeshotEntity
    Property EntitiesChanged As Boolean
    ''' <summary>Supplies the 3D representation of the object.</summary>
    Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
    Property Visible As Boolean
    Property Layer As String
    Property LayerElevations As String
End Interface
