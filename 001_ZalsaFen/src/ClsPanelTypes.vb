''' <summary>
''' Declares one untyped property, WallOrRoof, and nothing else.
''' </summary>
Public Class ClsPanelTypes

    Public Property WallOrRoof
End Class
