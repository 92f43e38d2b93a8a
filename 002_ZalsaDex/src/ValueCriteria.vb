' Criteria labels; the second joins "> Constant ", "/" and " Ht" into "> Constant / Ht".
Partial Module PublicConst

    Structure ValueCriteria
        Public Const LessThanOrEqualLeastHorDim As String = "<= Least Horizontal Dimension"
        Public Const NotLessThanConstantOverHt As String = "> Constant " & "/" & " Ht"
    End Structure
End Module
