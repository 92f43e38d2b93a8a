' Guy lug options single, double or none; brackets let keywords name two of the members.
Partial Module PublicConst

    Structure GuyLugTypes

        Public Const [Single] As String = "Single"
        Public Const [Double] As String = "Double"
        Public Const None As String = "None"

    End Structure

End Module
