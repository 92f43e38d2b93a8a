Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Imports System.Windows.Controls

Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   The Empty line is used to prevent previous item retention 
    '   when a CustomCheckList output option is not selected.
    '//////////////////////////////////////////////////////////////////////////

    <Serializable()>
    Public Class EmptyOutput
        Inherits ReportItem

        ''' <summary>
        ''' Every output method writes nothing, so this item can fill a report slot and replace a
        ''' previous item without adding anything to the rich text, HTML, PDF, text or Excel output.
        ''' </summary>
        Public Sub New() 'Blank constructor
        End Sub

        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ' Do nothing
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            ' Do nothing
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            ' Do nothing
        End Sub

        Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
            ' Do nothing
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)     ' Excel Formatting - Not in use
            ' Do nothing
        End Sub

    End Class
End Namespace
