' Upper-case names for entry kinds: numeric, string, button, dropdown, checkbox, title and
' description. Brackets let Double, Single, Integer and String serve as member names even though
' they are keywords.
Partial Module PublicConst
    Structure Entries
        Public Const [Double] As String = "DOUBLE"
        Public Const [Single] As String = "SINGLE"
        Public Const [Integer] As String = "INTEGER"

        Public Const Button As String = "BUTTON"
        Public Const DropDown As String = "DROPDOWN"
        Public Const CheckBox As String = "CHECKBOX"
        Public Const Title As String = "TITLE"
        Public Const [String] As String = "STRING"
        Public Const Desc As String = "DESCRIPTION"

    End Structure

End Module
