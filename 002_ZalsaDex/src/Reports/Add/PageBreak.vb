' Report item that forces a page break: an <hr> with page-break-after in HTML, a MigraDoc page
' break in the PDF, and a horizontal page break in the last Excel worksheet. The rich text and
' batch outputs add nothing.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Imports System.Windows.Controls
Namespace Reports.Add

    <Serializable()>
    Public Class PageBreak
        Inherits ReportItem

        Public Sub New() 'Blank constructor
        End Sub

        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ' Do Nothing 
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            htmlSB?.Append("<hr style='page-break-after: always;'>")
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            ' A null document is ignored. When the document has no sections yet, one is created
            ' first so that the break has a section to go into.
            If document IsNot Nothing Then
                If document.Sections.Count > 0 Then
                    Dim section = document.LastSection
                    section.AddPageBreak()
                Else
                    Dim section = document.AddSection()
                    section.AddPageBreak()
                End If
            End If
        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            ' Do Nothing 
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)
            If workBook IsNot Nothing Then
                If workBook.Worksheets.Count > 0 Then
                    ' ClosedXML worksheet positions start at 1, so passing Count selects the last
                    ' sheet.
                    Dim ws = workBook.Worksheet(workBook.Worksheets.Count)
                    ' The break goes after the last used row of the last worksheet, where this
                    ' item sits in the report.
                    Dim lastRow = ws.LastRowUsed()
                    ' A worksheet with no used row returns Nothing here, and no break is added in
                    ' that case.
                    If lastRow IsNot Nothing Then
                        ws.PageSetup.AddHorizontalPageBreak(lastRow.RowNumber())
                    End If
                End If
            End If
        End Sub

    End Class
End Namespace
