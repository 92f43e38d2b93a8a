''' <summary>Footer type.</summary>
Public Structure FooterTypes
    ''' <summary>
    ''' Each value here is the member's own name in upper case, unlike the sibling structures, which
    ''' hold longer display text.
    ''' </summary>
    Public Const Sum As String = "SUM"
    Public Const Count As String = "COUNT"
    Public Const Average As String = "AVERAGE"
    Public Const Min As String = "MIN"
    Public Const Max As String = "MAX"
    Public Const COG As String = "COG"
    Public Const Text As String = "TEXT"
    Public Const Total As String = "TOTAL"
End Structure
