''' <summary>
''' Exposes one program-wide ClsDrawFlags field, which stays Nothing until some code assigns it.
''' </summary>
Public Module DrawFlagsModule
    Public DrawFlags As ClsDrawFlags
End Module
