' Overhang setup modes: none, all the same, symmetrical or custom; brackets let None and All serve
' as names.
Partial Module PublicConst
    Structure OverhangConfigurations
        Public Const [None] As String = "None"
        Public Const [All] As String = "All Same"
        Public Const Symmetrical As String = "Symmetrical"
        Public Const Custom As String = "Custom"
    End Structure
End Module
