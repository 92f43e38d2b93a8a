' Upper-case guy wire labels: two user-defined entries prefixed USER_, several strand and rope
' kinds, and NONE. Some texts use an underscore and others a space; for example, SS_Strand is
' "SS_STRAND" while StrucStrand is "STRUCTURAL STRAND".
Partial Module PublicConst

    Structure GuyWireTypes
        Public Const UserStrand As String = "USER_STRAND"
        Public Const UserRope As String = "USER_ROPE"

        Public Const EXIWRC As String = "EXIWRC"
        Public Const IWRC As String = "IWRC"
        Public Const Strand As String = "STRAND"
        Public Const Fiber As String = "FIBER"
        Public Const SS_Strand As String = "SS_STRAND"
        Public Const StrucStrand As String = "STRUCTURAL STRAND"
        Public Const WireRope As String = "WIRE ROPE"
        Public Const StrucWireRope As String = "STRUCTURAL WIRE ROPE"
        Public Const None As String = "NONE"

    End Structure

End Module
