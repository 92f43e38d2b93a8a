' Declares the "Report" group of settings: header and footer image settings and top and bottom
' margin settings, each built from the shared category, a name and a string value.
Partial Public Module MasterReportSettings

    Public Structure ReportInfo

        Private Shared ReadOnly Category As String = "Report"

        Public Shared ReadOnly ReportHeaderImage As New Setting(Category, "ReportHeaderImage", "")
        Public Shared ReadOnly ReportFooterImage As New Setting(Category, "ReportFooterImage", "")
        ''' <summary>
        ''' Both margins are given the text "0.6" rather than a number.
        ''' </summary>
        Public Shared ReadOnly ReportMarginTop As New Setting(Category, "ReportMarginTop", "0.6")
        Public Shared ReadOnly ReportMarginBottom As New Setting(Category, "ReportMarginBottom", "0.6")

    End Structure


End Module
