' Refractory support as linear or at the bottom.
Partial Module PublicConst
    Structure RefractorySupport
        Public Const Linear As String = "Linear"
        Public Const Bottom As String = "Bottom"
    End Structure
End Module
