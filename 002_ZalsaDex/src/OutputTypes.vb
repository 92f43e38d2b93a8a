' Output kinds Line, ParamDesc1Col and ParamDesc2Col, each stored under its own name.
Partial Module PublicConst
    Structure OutputTypes

        Public Const Line As String = "Line"
        Public Const ParamDesc1Col As String = "ParamDesc1Col"
        Public Const ParamDesc2Col As String = "ParamDesc2Col"
    End Structure

End Module
