' Two CFEShapeTypes labels, "Type 1" and "Type 2".
Partial Module PublicConst

    Structure CFEShapeTypes
        Public Const Type1 As String = "Type 1"
        Public Const Type2 As String = "Type 2"

    End Structure
End Module
