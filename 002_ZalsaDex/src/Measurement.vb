''' <summary>
''' A serializable subclass of Parameter with no members of its own, so it behaves exactly as
''' Parameter does.
''' </summary>
<Serializable>
Public Class Measurement
    Inherits Parameter
End Class
