' Floor weld options; Other is stored as "User Specified", not as its name.
Partial Module PublicConst

    Structure FloorWeldTypes
        Public Const Other As String = "User Specified"
        Public Const Fillets As String = "Double Fillets"
        Public Const Penetration As String = "Penetration"
    End Structure

End Module
