' Labels classing a structure as flexible or rigid.
Partial Module PublicConst
    Structure DynamicTypes

        Public Const Flexible As String = "Flexible"
        Public Const Rigid As String = "Rigid"


    End Structure

End Module
