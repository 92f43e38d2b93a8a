Partial Module PublicConst
    ''' <summary>
    ''' Values are upper case, so they match only the same-cased text.
    ''' </summary>
    Structure DampingCriteria

        Public Const STS As String = "STS"
        Public Const CICIND As String = "CICIND"
        Public Const Euro As String = "EURO"


        'USED TO SET to Other Criteria
        Public Const Manual As String = "MANUAL"
    End Structure
End Module
