' Report item that writes its Description as a single line in each format: a normal rich-text
' line, an HTML line shaped by Alignment, TextColor, TextStyle and TextSize, a PDF paragraph built
' through AddHTMLParagraph, and one line of batch text. Excel output adds nothing.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Imports System.Windows.Controls
Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   A single line of text
    '//////////////////////////////////////////////////////////////////////////
    <Serializable()>
    Public Class SingleLine
        Inherits ReportItem

        Public Sub New() 'Blank constructor
        End Sub

        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ValretroRTB.RTB_Norm_Line(RTB, Description)
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            Html.SB_Norm_Line(Alignment, Description, htmlSB, TextColor, TextStyle, TextSize)
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            AddHTMLParagraph(document, Description)
        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            ' A missing builder is skipped by the null-conditional append.
            textSB?.Append($"{Description}{Environment.NewLine}")
        End Sub
        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)     ' Excel Formatting - Not in use
        End Sub

    End Class
End Namespace
