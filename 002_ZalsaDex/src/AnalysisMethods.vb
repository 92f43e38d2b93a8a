''' <summary>
''' Holds a single module-wide Boolean flag, ShowGraphics, which starts as True.
''' </summary>
Public Module AnalysisMethods

    Public Property ShowGraphics As Boolean = True

End Module
