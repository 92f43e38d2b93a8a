' Sequence labels Analysis, Drawing, Weight and Lift, each stored as its own name.
Partial Module PublicConst
    Structure SequenceTypes

        Public Const Analysis As String = "Analysis"
        Public Const Drawing As String = "Drawing"
        Public Const Weight As String = "Weight"
        Public Const Lift As String = "Lift"
    End Structure

End Module
