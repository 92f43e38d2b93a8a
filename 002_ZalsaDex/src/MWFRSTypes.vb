' Method labels for main wind system selection, by chapter and part, plus general choices; CCTypes
' reuses Simplified, Analytical and Other.
Partial Module PublicConst
    Structure MWFRSTypes

        Public Const None As String = "None"

        Public Const Ch27 As String = "Ch 27"
        Public Const Ch27Pt1 As String = "Ch 27 Pt 1"
        Public Const Ch27Pt2 As String = "Ch 27 Pt 2"
        Public Const Ch27Pt2Class1 As String = "Ch 27 Pt 2 Class 1"
        Public Const Ch27Pt2Class2 As String = "Ch 27 Pt 2 Class 2"

        Public Const Ch28 As String = "Ch 28"
        Public Const Ch28Pt1 As String = "Ch 28 Pt 1"
        Public Const Ch28Pt2 As String = "Ch 28 Pt 2"
        Public Const Ch29 As String = "Ch 29"

        Public Const FBC1609 As String = "FBC"

        Public Const Simplified As String = "Simplified"
        Public Const Analytical As String = "Analytical"
        ''' <summary>
        ''' Joins Analytical, a space and "Low-Rise" at compile time, giving "Analytical Low-Rise",
        ''' so this text starts with Analytical's text.
        ''' </summary>
        Public Const AnalyticalLow As String = Analytical & " " & "Low-Rise"

        Public Const Other As String = "Other"
    End Structure

End Module
