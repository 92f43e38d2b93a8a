''' <summary>
''' Serializable class that adds nothing to A716_MWFRS_SolidSign and inherits everything from it.
''' </summary>
<Serializable>
Public Class A722_MWFRS_SolidSign
    Inherits A716_MWFRS_SolidSign
End Class
