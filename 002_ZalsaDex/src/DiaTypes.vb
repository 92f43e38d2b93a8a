' Two diameter labels whose texts equal their names, OD and WindOD.
Partial Module PublicConst
    Structure DiaTypes

        Public Const OD As String = "OD"
        Public Const WindOD As String = "WindOD"
    End Structure

End Module
