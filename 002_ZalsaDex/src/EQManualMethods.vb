' Two labels for manual earthquake methods, written as standard designations.
Partial Module PublicConst

    Structure EQManualMethods
        Public Const ASCE710 As String = "ASCE 7-10"
        Public Const NZS1170_5 As String = "NZS 1170.5"
    End Structure

End Module
