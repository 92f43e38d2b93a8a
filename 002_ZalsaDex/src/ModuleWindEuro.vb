''' <summary>
''' Groups two sets of wind input string constants: terrain categories, and the national annex
''' choice of None or British.
''' </summary>
Public Module ModuleWindEuro
    Public Structure BSTerrains
        Public Const Sea As String = "Sea"
        Public Const Country As String = "Country"
        Public Const Town As String = "Town"
    End Structure

    Public Structure EuroWindNationalAnnex
        Public Const None As String = "None"
        Public Const BS As String = "British"
    End Structure
End Module
