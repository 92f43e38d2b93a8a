' Local stress bases: none, WRC 537, or line loads.
Partial Module PublicConst
    Structure LocalStressBases
        Public Const None As String = "None"
        Public Const WRC537 As String = "WRC 537"
        Public Const Line As String = "Line Loads"
    End Structure

End Module
