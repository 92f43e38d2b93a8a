' Floor shape labels, from none to flat plate, flanged and dished, 2:1 elliptical or
' hemispherical.
Partial Module PublicConst

    Structure FloorTypes
        Public Const None As String = "None"
        Public Const Flat As String = "Flat Plate"
        Public Const FlangeDished As String = "Flanged & Dished"
        Public Const Elliptical As String = "2:1 Elliptical"
        Public Const Hemispherical As String = "Hemispherical"

    End Structure
End Module
