''' <summary>
''' Maps flange type names to their short abbreviations and holds the string constants used for
''' flange specifications and types.
''' </summary>
Public Module Module_Flanges
    ''' <summary>
    ''' The match is made against the full type name, such as "Weld Neck" giving "WN", and any other
    ''' text returns an empty string.
    ''' </summary>
    Public Function Abbreviation(Val As String) As String
        Select Case Val
            Case FlangeTypes.SO
                Return "SO"
            Case FlangeTypes.WN
                Return "WN"
            Case FlangeTypes.LWN
                Return "LWN"
            Case Else
                Return ""
        End Select
    End Function

    Public Structure FlangeSpecifications
        Public Const None As String = "None"
        Public Const Plate As String = "Plate Flange"
        Public Const Angle As String = "Angle Flange"
        Public Const ANSI_B16 As String = "ANSI B16.5 150# Flange"
        Public Const ANSI_B16_SeriesA As String = "ANSI B16.47 Series A 150# Flange"
        Public Const ANSI_B16_SeriesB As String = "ANSI B16.47 Series B 150# Flange"
    End Structure

    ''' <summary>
    ''' These full names are the values that Abbreviation matches against.
    ''' </summary>
    Public Structure FlangeTypes
        Public Const SO As String = "Slip-On"
        Public Const WN As String = "Weld Neck"
        Public Const LWN As String = "Long Weld Neck"
    End Structure
End Module
