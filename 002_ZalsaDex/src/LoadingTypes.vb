' Loading kinds: a uniform load on a member or a load at a joint.
Partial Module PublicConst
    Structure LoadingTypes
        Public Const Uni As String = "Member Uniform Load"
        Public Const Joint As String = "Joint Load"
    End Structure

End Module
