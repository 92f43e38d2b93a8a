' English, metric or none unit system labels.
Partial Module PublicConst
    Structure UnitSystems
        Public Const English As String = "ENGLISH"
        Public Const Metric As String = "METRIC"
        Public Const None As String = "NONE"

    End Structure

End Module
