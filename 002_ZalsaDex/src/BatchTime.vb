''' <summary>
''' Holds a single module-wide Boolean field, WriteToConsole, which starts as True.
''' </summary>
Public Module BatchTime

    Public WriteToConsole As Boolean = True

End Module
