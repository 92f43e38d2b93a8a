''' <summary>
''' Contract for producing an output collection. The units override is optional, and a trailing
''' blank line is added by default.
''' </summary>
Public Interface IOutput

    Function Output(Optional Units_Override As String = Nothing, Optional AddBlankLine As Boolean = True) As ClsOutput_Collection

End Interface
