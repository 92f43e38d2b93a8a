' Whether the structure lies downwind or upwind.
Partial Module PublicConst
    Structure TopographicStrucLocations

        Public Const Downwind As String = "Downwind"
        Public Const Upwind As String = "Upwind"
    End Structure

End Module
