' Report item that writes an empty line in each output format: a normal line of two spaces in the
' rich text box, a <br> in HTML, an empty "Normal" paragraph in the PDF's last section, and a bare
' newline in batch text, while Excel output adds nothing.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Imports System.Windows.Controls

Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   A blank line
    '//////////////////////////////////////////////////////////////////////////
    <Serializable()>
    Public Class BlankLine
        Inherits ReportItem

        Public Sub New() 'Blank constructor
        End Sub

        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ValretroRTB.RTB_Norm_Line(RTB, "  ")
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            ' The null-conditional append does nothing when no builder is passed.
            htmlSB?.Append($"<br>{Environment.NewLine}")
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            document.LastSection.AddParagraph("", "Normal")
        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            textSB?.Append($"{Environment.NewLine}")
        End Sub
        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)     ' Excel Formatting - Not in use
        End Sub
    End Class
End Namespace
