' Worst case criteria: maximum stress, minimum or maximum dimension, minimum capacity, maximum
' force, boolean, or ratio; _Boolean avoids the Boolean keyword.
Partial Module PublicConst
    Structure WorstCaseTypes

        Public Const MaxStress As String = "Maximum Stress"
        Public Const MinDim As String = "Minimum Dimension"
        Public Const MaxDim As String = "Maximum Dimension"

        Public Const MinCapacity As String = "Minimum Capacity"
        Public Const MaxForce As String = "Maximum Force"

        Public Const _Boolean As String = "Boolean"
        Public Const Ratio As String = "Ratio"

    End Structure
End Module
