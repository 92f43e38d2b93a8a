' Deflection criteria labels: None, Valretro, Height or Diameter, each stored as its own name.
Partial Module PublicConst
    Structure DeflectionCriteria

        Public Const None As String = "None"
        Public Const Valretro As String = "Valretro"

        Public Const Height As String = "Height"
        Public Const Diameter As String = "Diameter"
    End Structure

End Module
