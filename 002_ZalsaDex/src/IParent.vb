''' <summary>
''' Exposes a settable parent object and a lookup returning an IParentRoot.
''' </summary>
Public Interface IParent
    Property Parent As Object
    Function GetParentRoot() As IParentRoot
End Interface
