' Builds the report block that names who prepared the calculations and whom they were prepared
' for, from the company and project fields in MiscInfo. HTMLLeft and HTMLRight each join their
' non-blank fields with <br>. HTMLLineAdd places those strings in an HTML table, and PDFLineAdd
' places the same strings in a MigraDoc table. SingleColumn sets the layout for both outputs: when
' every project field is blank, the right header and the right column are left out. The rich text
' and batch outputs add nothing.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports System.Windows.Media
Imports System.Text
Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   Used for input fields and other name/company info
    '       This version is for label information
    '//////////////////////////////////////////////////////////////////////////
    <Serializable()>
    Public Class CompanyCustomerInfo
        Inherits ReportItem

        Public Sub New() 'Blank constructor

            ' The table-of-contents entry, the Description and the PDF heading text all carry the
            ' same label.
            Me.TOCLevel = 1
            Me.TOCentry = "Company/Customer Info"

            Me.Description = "Company/Customer Info"
            Me.Result = "NEUTRAL"

        End Sub

        Public Overrides Sub RTBLineAdd(RTB As Windows.Controls.RichTextBox)
        End Sub

        ''' <summary>
        ''' True only when all four fields that HTMLRight can print are blank, so the right column
        ''' would be empty. For example, a client name alone makes this False and gives two columns
        ''' 350 wide.
        ''' </summary>
        Private ReadOnly Property SingleColumn As Boolean
            Get
                Return MiscInfo.ProjectInfo.ClientName.IsBlank AndAlso
                       MiscInfo.ProjectInfo.ProjectNumber.IsBlank AndAlso
                       MiscInfo.ProjectInfo.ProjectLocation.IsBlank AndAlso
                       MiscInfo.ProjectInfo.ProjectDescription.IsBlank
            End Get
        End Property

        Private ReadOnly Property HeaderLeft As String = "Calculations Prepared by:"

        Private ReadOnly Property HeaderRight As String = "Calculations Prepared For:"

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            ' Row one holds the blue headers and row two holds the field text. Each cell's text
            ' goes through Html.HTMLBlankFix before it is inserted.
            Dim htmlString = "<table id=""Company/Customer Info"" class=""CompanyInfo"" style=""margin: 0px; padding: 0px""><tr>"

            htmlString &= $"<th style=""color: blue; width: 350px; margin: 0px; padding: 0px; text-align: left;"">{HeaderLeft}</th>"

            If Not SingleColumn Then htmlString &= $"<th style=""color: blue; width: 350px; margin: 0px; padding: 0px; text-align: left;"">{HeaderRight}</th>"

            htmlString &= "</tr><tr>"
            ' The left cell is always written, because HTMLLeft always contains at least the date
            ' line.
            htmlString &= $"<td style=""vertical-align: top; width: 350px; margin: 0px; padding: 0px; word-wrap: break-word;""><div class=""pre1"">{Html.HTMLBlankFix(HTMLLeft())}</div></td>"
            If Not SingleColumn Then
                htmlString &= $"<td style=""vertical-align: top; width: 350px; margin: 0px; padding: 0px; word-wrap: break-word;""><div class=""pre1"">{Html.HTMLBlankFix(HTMLRight())}</div></td>"
            End If

            htmlString &= $"</tr></table>{Environment.NewLine}"
            htmlSB.Append(htmlString)
        End Sub

        Private Function HTMLLeft() As String
            Dim AllSubString = ""

            If MiscInfo.CompanyInfo.CompanyName.IsNotBlank Then
                AllSubString &= $"{MiscInfo.CompanyInfo.CompanyName.Trim}<br>"
            End If

            If MiscInfo.CompanyInfo.CompanyAddress1.IsNotBlank Then
                AllSubString &= $"{MiscInfo.CompanyInfo.CompanyAddress1.Trim}<br>"
            End If

            If MiscInfo.CompanyInfo.CompanyAddress2.IsNotBlank Then
                AllSubString &= $"{MiscInfo.CompanyInfo.CompanyAddress2.Trim}<br>"
            End If

            If MiscInfo.CompanyInfo.CompanyAddress3.IsNotBlank Then
                AllSubString &= $"{MiscInfo.CompanyInfo.CompanyAddress3.Trim}<br>"
            End If

            ' City, state and zip share one line, and state and zip each get a ", " prefix only
            ' when they are present. For example, "Reno", "NV" and a blank zip give "Reno, NV". A
            ' blank city with a state set gives a line that starts with ", ".
            Dim Address4 = MiscInfo.CompanyInfo.CompanyCity
            If MiscInfo.CompanyInfo.CompanyState.IsNotBlank Then
                Address4 &= $", {MiscInfo.CompanyInfo.CompanyState.Trim}"
            End If
            If MiscInfo.CompanyInfo.CompanyZip.IsNotBlank Then
                Address4 &= $", {MiscInfo.CompanyInfo.CompanyZip.Trim}"
            End If
            If Address4.IsNotBlank Then
                AllSubString &= $"{Address4}<br>"
            End If

            ' The date line is added unconditionally and shows today's date in "MMM dd, yyyy"
            ' form.
            AllSubString &= $"Date: {Date.Now:MMM dd, yyyy}<br>"

            If MiscInfo.ProjectInfo.Designer.IsNotBlank Then
                AllSubString &= $"Designer: {MiscInfo.ProjectInfo.Designer.Trim}<br>"
            End If

            ' Cuts off the final "<br>", which is 4 characters long. The unconditional date line
            ' makes sure the string ends in "<br>" at this point.
            Return AllSubString.Substring(0, AllSubString.Length - 4)
        End Function

        Private Function HTMLRight() As String
            Dim AllRightSubString = ""

            If MiscInfo.ProjectInfo.ClientName.IsNotBlank Then
                AllRightSubString &= $"Client:&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp{MiscInfo.ProjectInfo.ClientName.Trim}<br>"
            End If

            If MiscInfo.ProjectInfo.ProjectNumber.IsNotBlank Then
                AllRightSubString &= $"Project #:&nbsp&nbsp&nbsp{MiscInfo.ProjectInfo.ProjectNumber.Trim}<br>"
            End If

            If MiscInfo.ProjectInfo.ProjectLocation.IsNotBlank Then
                AllRightSubString &= $"Location:&nbsp&nbsp&nbsp&nbsp{MiscInfo.ProjectInfo.ProjectLocation}<br>"
            End If

            If MiscInfo.ProjectInfo.ProjectDescription.IsNotBlank Then
                AllRightSubString &= $"Description:&nbsp{MiscInfo.ProjectInfo.ProjectDescription.Trim}<br>"
            End If

            ' Cuts off the trailing "<br>". Both callers reach this only when SingleColumn is
            ' False, so at least one field has been added. If every field were blank, the string
            ' would be empty and Substring(0, -4) would throw.
            Return AllRightSubString.Substring(0, AllRightSubString.Length - 4)

        End Function

        Public Overrides Sub PDFLineAdd(document As Document)
            ' The paragraph takes the Heading2 style, but its font size is set to 0, so the label
            ' takes up no visible size on the page.
            Dim LabelHead = document.LastSection.AddParagraph("Company/Customer Info", "Heading2")
            LabelHead.Format.Font.Size = 0

            Dim Table1 As New MigraDoc.DocumentObjectModel.Tables.Table
            ' Both layouts total 700, either one column of 700 or two of 350, which matches the
            ' HTML cell widths.
            If SingleColumn Then
                AddColumn(Table1, 700, ParagraphAlignment.Left, 0)
            Else
                AddColumn(Table1, 350, ParagraphAlignment.Left, 0)
                AddColumn(Table1, 350, ParagraphAlignment.Left, 0)
            End If

            Dim Row1 = Table1.AddRow
            ' Header cells are passed no color through AddCell and are then set to blue, bold and
            ' size 8.
            Dim Para1 = AddCell(Row1, 0, HeaderLeft, Nothing)
            Para1.Format.Font.Color = PDFColor(Windows.Media.Colors.Blue)
            Para1.Format.Font.Bold = True
            Para1.Format.Font.Size = 8
            Dim Para2 As Paragraph
            ' Para2 is assigned and used only under this same two-column condition.
            If Not SingleColumn Then
                Para2 = AddCell(Row1, 1, HeaderRight, Nothing)
                Para2.Format.Font.Color = PDFColor(Windows.Media.Colors.Blue)
                Para2.Format.Font.Bold = True
                Para2.Format.Font.Size = 8
            End If

            ' Start with HeaderRow then add contents of left, then right
            Row1 = Table1.AddRow
            ' The cells receive the same text as the HTML, including its "<br>" and "&nbsp"
            ' markup.
            Para1 = AddCell(Row1, 0, HTMLLeft, Nothing)
            Para1.Format.Font.Size = 8
            If Not SingleColumn Then
                Para2 = AddCell(Row1, 1, HTMLRight, Nothing)
                Para2.Format.Font.Size = 8
            End If

            ' The table goes into the last section, after the zero-size heading.
            document.LastSection.Add(Table1)
        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
        End Sub
        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)     ' Excel Formatting - Not in use
        End Sub

    End Class
End Namespace
