' String labels for component-and-cladding choices. Most are literal chapter-part texts, while
' some take MWFRSTypes constants so both selections share identical strings.
Partial Module PublicConst

    Structure CCTypes
        Public Const Ch30Pt1 As String = "Ch 30 Pt 1"
        Public Const Ch30Pt2 As String = "Ch 30 Pt 2"
        Public Const Ch30Pt2a As String = "Ch 30 Pt 2a"
        Public Const Ch30Pt3 As String = "Ch 30 Pt 3"
        Public Const Ch30Pt3a As String = "Ch 30 Pt 3a"
        Public Const Ch30Pt4 As String = "Ch 30 Pt 4"
        Public Const Ch30Pt4a As String = "Ch 30 Pt 4a"
        Public Const Ch30Pt5 As String = "Ch 30 Pt 5"

        Public Const Ch30Pt6 As String = "Ch 30 Pt 6"
        Public Const Ch30Pt7 As String = "Ch 30 Pt 7"

        ''' <summary>
        ''' The text is "FBC 17 Alt", which differs from MWFRSTypes.FBC1609 ("FBC"), so the two do
        ''' not compare equal.
        ''' </summary>
        Public Const FBC1609 As String = "FBC 17 Alt"

        Public Const None As String = "None"

        ''' <summary>
        ''' Simplified and Analytical hold exactly the MWFRSTypes values, so the same string matches
        ''' in both groups.
        ''' </summary>
        Public Const Simplified As String = MWFRSTypes.Simplified
        Public Const Analytical As String = MWFRSTypes.Analytical

        Public Const AnalyticalLow As String = "Low Rise"
        Public Const AnalyticalAlt As String = "Alternative"
        Public Const AnalyticalOpen As String = "Open"

        ''' <summary>
        ''' AnalyticalOther takes MWFRSTypes.Other, so its text is "Other".
        ''' </summary>
        Public Const AnalyticalOther As String = MWFRSTypes.Other

    End Structure


End Module
