''' <summary>
''' Declares no members, so instances carry no state.
''' </summary>
<Serializable>
Partial Public Class Units

End Class
