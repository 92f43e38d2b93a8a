' Element shape names: trapezoid or triangle.
Partial Module PublicConst
    Structure ElementShapes

        Public Const Trap As String = "Trapezoid"
        Public Const Tri As String = "Triangle"

    End Structure

End Module
