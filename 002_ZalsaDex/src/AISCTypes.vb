' Groups string labels under AISCTypes in three nested sets, Comp, Flex and Slend. Each value is
' plain text, and the partial module lets each group file add its structure to PublicConst.
Partial Module PublicConst
    Structure AISCTypes

        Structure Comp
            Public Const E3 As String = "E3"
            Public Const E4 As String = "E4"
            Public Const E5 As String = "E5"
            Public Const E6 As String = "E6"
            Public Const E7 As String = "E7"

            ''' <summary>
            ''' The concatenation is evaluated at compile time and gives "E3 &amp; E4", with spaces
            ''' around the ampersand. E3 is written as a literal but E4 refers to the constant
            ''' above, so editing E4 changes only the second half.
            ''' </summary>
            Public Const E3_E4 As String = "E3" & " " & "&" & " " & E4

        End Structure

        Structure Flex
            Public Const F2 As String = "F2"
            Public Const F3 As String = "F3"
            Public Const F4 As String = "F4"
            Public Const F5 As String = "F5"
            Public Const F6 As String = "F6"
            Public Const F7 As String = "F7"
            Public Const F8 As String = "F8"
            Public Const F9 As String = "F9"
            Public Const F10 As String = "F10"
            Public Const F11 As String = "F11"

        End Structure

        Structure Slend
            Public Const C As String = "Compact"
            Public Const NC As String = "Noncompact"
            Public Const S As String = "Slender"
            Public Const NS As String = "NonSlender"
            Public Const NA As String = "Not Applicable"

        End Structure


    End Structure
End Module
