' Wind flow labels: clear or obstructed.
Partial Module PublicConst
    Structure WindFlowTypes
        Public Const Clear As String = "Clear"
        Public Const Obstructed As String = "Obstructed"
    End Structure
End Module
