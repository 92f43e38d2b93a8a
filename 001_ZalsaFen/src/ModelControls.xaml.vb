''' <summary>
''' Declares no members of its own in this code-behind.
''' </summary>
Public Class ModelControls

End Class
