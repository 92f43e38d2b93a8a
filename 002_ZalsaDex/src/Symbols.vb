Partial Public Module Html
    ''' <summary>
    ''' Holds HTML subscript markup, so it shows as a subscript only where the text is rendered as
    ''' HTML.
    ''' </summary>
    Public Const Strouhal As String = "S<sub>t</sub>"
    Public Const f As String = "f"
    Public Const Rho As String = "ρ"

    Public Structure Greek
        Public Const gamma As String = "γ"
    End Structure
End Module

''' <summary>
''' Comparison signs written into report text.
''' </summary>
Public Module CharsW
    Public Const LEQ As String = "≤"
    Public Const GEQ As String = "≥"
End Module

Public Structure UnitSystem
    Public Const Eng As String = PublicConst.UnitSystems.English
End Structure

Partial Module PublicConst
    ''' <summary>
    ''' Refers to the same constant as UnitSystem.Eng, so either name gives the same value.
    ''' </summary>
    Public Const ENGLISH As String = UnitSystems.English

    ''' <summary>
    ''' Property-grid category names.
    ''' </summary>
    Public Structure Category
        Public Const Material As String = "Material"
        Public Const Stiffener As String = "Stiffener"
        ''' <summary>
        ''' Its text matches the literal "User Button" that other Category attributes use, so those
        ''' buttons fall into the same group.
        ''' </summary>
        Public Const Userbutton As String = "User Button"
    End Structure
End Module
