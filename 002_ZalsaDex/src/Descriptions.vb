''' <summary>
''' A serializable class that carries a single text property named Basis.
''' </summary>
<Serializable>
Public Class Descriptions
    Property Basis As String
End Class
