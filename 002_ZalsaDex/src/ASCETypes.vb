Partial Module PublicConst

    ''' <summary>
    ''' Two nested sets of string constants; being constants, they are read through the type, as
    ''' ASCETypes.Categories.II, with no instance needed.
    ''' </summary>
    Structure ASCETypes
        ''' <summary>
        ''' Each value is the Roman numeral spelled exactly as its name.
        ''' </summary>
        Structure Categories
            Public Const I As String = "I"
            Public Const II As String = "II"
            Public Const III As String = "III"
            Public Const IV As String = "IV"
        End Structure

        ''' <summary>
        ''' Each value is the single upper-case letter matching its name.
        ''' </summary>
        Structure Exposures
            Public Const A As String = "A"
            Public Const B As String = "B"
            Public Const C As String = "C"
            Public Const D As String = "D"
        End Structure
    End Structure
End Module
