''' <summary>
''' Holds the two string values, Local and Global, that name elevation-control choices.
''' </summary>
Public Module CCElevationControl

    Public Structure ElevationControls
        Public Const Local As String = "Local"
        Public Const [Global] As String = "Global"
    End Structure

End Module
