' Names three bin roof forms: conical, flat or domed.
Partial Module PublicConst
    Structure BinRoofTypes
        Public Const Conical As String = "Conical"
        Public Const Flat As String = "Flat"
        Public Const Domed As String = "Domed"
    End Structure

End Module
