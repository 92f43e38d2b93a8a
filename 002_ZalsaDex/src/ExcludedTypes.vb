''' <summary>
''' Names four exclusion categories as string constants: duplicates, uniques, inputs and outputs.
''' </summary>
Public Structure ExcludedTypes
    Public Const Duplicates As String = "Duplicates"
    Public Const Uniques As String = "Uniques"
    Public Const Inputs As String = "Inputs"
    Public Const Outputs As String = "Outputs"
End Structure
