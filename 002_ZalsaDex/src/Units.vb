''' <summary>
''' Declares no members, so instances carry no state.
''' </summary>
<Serializable>
Public Class Units

End Class
