' Labels for placing an item outside or inside a cylinder.
Partial Module PublicConst

    Structure CylinderLocation
        Public Const Outside As String = "Outside"
        Public Const Inside As String = "Inside"
    End Structure

End Module
