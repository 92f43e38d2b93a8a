' Support rigidity labels for damping, in upper case, including the two-word "VERY RIGID".
Partial Module PublicConst

    Structure DampingSupport
        Public Const Rigid As String = "RIGID"
        Public Const Elastic As String = "ELASTIC"
        Public Const VeryRigid As String = "VERY RIGID"
        Public Const Guyed As String = "GUYED"
    End Structure
End Module
