Partial Module PublicConst
    Structure RiserTypes
        '**** NEED A SPACE AT THE END otherwise Det Text.Contains(Stack) will ALSO = TRUE for Liner!
        Public Const Stack As String = "Stack "
        ''' <summary>
        ''' Every value here ends in a space, so a trimmed string will not equal any of them.
        ''' </summary>
        Public Const Liner As String = "Liner "
        Public Const PiggyBack As String = "Piggy Back "
        Public Const Tandem As String = "Tandem "
    End Structure

End Module
