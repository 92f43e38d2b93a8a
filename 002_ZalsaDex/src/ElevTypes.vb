' Elevation entry modes: manual, automatic, or mean height stored as "Mean Ht".
Partial Module PublicConst

    Structure ElevTypes

        Public Const Manual As String = "Manual"
        Public Const Auto As String = "Automatic"
        Public Const MeanHt As String = "Mean Ht"

    End Structure

End Module
