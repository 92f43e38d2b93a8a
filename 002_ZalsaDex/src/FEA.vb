' Constants for finite element data. Member and Force hold integer indexes that start at 1, while
' MemberType and Tags hold string labels.
Partial Module PublicConst
    Structure FEA

        Structure Member
            Public Const Start As Integer = 1 'Used for storing Nodal Forces for Member in Members collection
            ''' <summary>
            ''' End is bracketed because it is a keyword; it pairs with Start as index 2.
            ''' </summary>
            Public Const [End] As Integer = 2
        End Structure

        ''' <summary>
        ''' Six component indexes, numbered 1 to 6 in the listed order.
        ''' </summary>
        Structure Force
            Public Const Fx As Integer = 1
            Public Const Fy As Integer = 2
            Public Const Fz As Integer = 3
            Public Const Mx As Integer = 4
            Public Const My As Integer = 5
            Public Const Mz As Integer = 6
        End Structure

        ''' <summary>
        ''' Upper-case member type texts. "MODIFIED CYLINDER" contains "CYLINDER", so a substring
        ''' check for Cylinder also matches it.
        ''' </summary>
        Structure MemberType
            Public Const Cylinder As String = "CYLINDER"
            Public Const Cylinder_Modified As String = "MODIFIED CYLINDER"
            Public Const Rigid As String = "RIGID"
            Public Const Guy As String = "GUY"
            Public Const Spring As String = "SPRING"

        End Structure

        ''' <summary>
        ''' Tags for points and parts; Lifting and Tailing have two-word texts that end in "Point".
        ''' </summary>
        Structure Tags
            Public Const Stack As String = "Stack"
            Public Const Riser As String = "Riser"
            Public Const Dummy As String = "Dummy"
            Public Const Deadman As String = "Deadman"
            Public Const Lifting As String = "Lifting Point"
            Public Const Tailing As String = "Tailing Point"
        End Structure
    End Structure
End Module
