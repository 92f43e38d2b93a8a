' Labels for averaging a diameter over the whole stack or only its top third.
Partial Module PublicConst
    Structure AvgDiaTypes
        Public Const WholeStack = "Whole Stack"
        Public Const TopThird = "Top Third"

    End Structure

End Module
