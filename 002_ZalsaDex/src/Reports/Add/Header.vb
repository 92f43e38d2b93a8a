Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '    The five methods required to override
    ' RTBLineAdd 
    ' HTMLLineAdd 
    ' PDFLineAdd 
    ' BatchLineAdd
    ' ExcelLineAdd 
    '//////////////////////////////////////////////////////////////////////////
    '   Minimum inputs are Description (and associated HeaderType)
    '   Inputs determine the major way your item outputs
    '   Performs the main report info.
    '   In contrast, a SubHeader would be a subset, such as "Quality Control Checks"
    '       where most of the data can be further searched within the subheader.
    '//////////////////////////////////////////////////////////////////////////
    <Serializable()>
    Public Class Header
        Inherits ReportItem

        ''' <summary>
        ''' Reading this sets LastHeader as a side effect. For example, "Loads" and "Case 1" give
        ''' "Loads-Case 1". When both descriptions are blank, LastHeader keeps its earlier value.
        ''' The stored dictionary is returned as is and is never built here.
        ''' </summary>
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                If Not Description.IsBlank AndAlso Not Description2.IsBlank Then
                    LastHeader = $"{Description}-{Description2}"
                ElseIf Not Description.IsBlank AndAlso Description2.IsBlank Then
                    LastHeader = $"{Description}"
                ElseIf Description.IsBlank AndAlso Not Description2.IsBlank Then
                    LastHeader = $"{Description2}"
                End If
                Return _CheckOuts
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property

        ''' <summary>
        ''' Headers default to centred bold text. FileLocation inherits these defaults through this
        ''' constructor.
        ''' </summary>
        Public Sub New() 'Blank constructor
            Alignment = HorizontalAlignment.Center
            TextStyle = General.HTMLFontStyle.Bold
        End Sub
        ''' <summary>
        ''' Both descriptions are appended even when Description2 is blank.
        ''' </summary>
        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ValretroRTB.RTB_Append_String(RTB, Description)
            ValretroRTB.RTB_Append_String(RTB, Description2)
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            Html.SB_Header(Description, Description2, htmlSB, Alignment, TextColor, TextSize, TextStyle)
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            AddPDFHeader(document, Description, Description2)
        End Sub

        ''' <summary>
        ''' Description is always written, giving an empty line when it is blank. Description2 adds
        ''' a second line only when it is non-blank.
        ''' </summary>
        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            textSB?.Append($"{Description}{Environment.NewLine}")
            If Not Description2.IsBlank Then
                textSB?.Append($"{Description2}{Environment.NewLine}")
            End If
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)     ' Excel Formatting - Not in use
        End Sub

    End Class
End Namespace
