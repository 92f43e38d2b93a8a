' Which lug sides are welded: vertical, horizontal, vertical with bottom, or all sides.
Partial Module PublicConst
    Structure LugWeldTypes
        Public Const Vertical As String = "Vertical Sides"
        Public Const Horizontal As String = "Horizontal Sides"
        Public Const VerticalSidesBot As String = "Vertical Sides & Bottom"
        Public Const All As String = "All Sides"

    End Structure

End Module
