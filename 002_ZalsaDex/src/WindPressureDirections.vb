' Pressure direction: normal or vertical.
Partial Module PublicConst
    Structure WindPressureDirections
        Public Const Normal As String = "Normal"
        Public Const Vertical As String = "Vertical"

    End Structure
End Module
