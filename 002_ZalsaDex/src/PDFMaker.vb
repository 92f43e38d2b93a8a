' Produces report PDFs with MigraDoc and PdfSharp and can convert a finished PDF to Word with
' PdfFocus. CreateDocument sets metadata, defines styles through Styles.DefineStyles and adds one
' letter-size section with margins from the report settings. The caller fills that document and
' then passes it to Build, which renders and saves the file. SaveUsingPDFfocus works only on a PDF
' already on disk. GetWidthPt estimates text width in points, counting subscript and superscript
' characters at half the width of normal ones.
Imports System.Text.RegularExpressions

Public Module PDFMaker

    ''' <summary>
    ''' Module-level counter starting at 1, shared by every caller in the process.
    ''' </summary>
    Public Property WorkSheetCounter As Integer = 1
    Public Sub Build(ByVal document As MigraDoc.DocumentObjectModel.Document, ByVal pdfFileName As String)
        ' The package's core build finds the Windows fonts (Courier New) only when told to.
        PdfSharp.Fonts.GlobalFontSettings.UseWindowsFontsUnderWindows = True
        Dim renderer As New MigraDoc.Rendering.PdfDocumentRenderer() With {.Document = document}
        ' Rendering fills renderer.PdfDocument, so it must run before Save writes the file.
        renderer.RenderDocument()
        renderer.PdfDocument.Save(pdfFileName)
    End Sub

    ''' <summary>
    ''' Writes a Word file to path from the PDF at pdfPath in the given format. A missing PDF
    ''' returns at once and any exception is caught, so the caller gets no sign of failure.
    ''' </summary>
    Public Sub SaveUsingPDFfocus(path As String, pdfPath As String, format As SautinSoft.PdfFocus.CWordOptions.eWordDocument)
        Try
            If pdfPath.FileExists = False Then Exit Sub
            SautinSoft.PdfFocus.SetLicense("PDFFOCUS_SERIAL_PLACEHOLDER")
            Dim m As New SautinSoft.PdfFocus
            Try
            m.OpenPdf(pdfPath)

            ' A PDF with no pages produces no output file.
            If m.PageCount > 0 Then
                m.WordOptions.Format = format 'set output format Rtf or Docx
                m.WordOptions.RenderMode = SautinSoft.PdfFocus.CWordOptions.eRenderMode.Flowing
                m.WordOptions.DetectTables = True 'set option to try find tables in the PDF
                m.WordOptions.KeepCharScaleAndSpacing = True 'Keeping char scale and spacing
                m.WordOptions.ShowInvisibleText = False 'ignore invisible text
                Dim outputRtf As Integer = m.ToWord(path)

            End If
            Finally
                ' Closes the PDF even when conversion throws, before the outer Catch runs.
                m.ClosePdf()
            End Try

        Catch ex As Exception
            ' Stop breaks into the debugger for the master user only; everyone else continues
            ' silently.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        End Try
    End Sub

    Public Function CreateDocument() As MigraDoc.DocumentObjectModel.Document

        ' Create a new MigraDoc document
        Dim document As New MigraDoc.DocumentObjectModel.Document
        document.Info.Title = $"{Valretro_ApplicationInfo.AppInfo.Name} Report"
        document.Info.Author = "Valretro Enterprises"
        document.Info.Subject = $"{Valretro_ApplicationInfo.AppInfo.Name} Report Created by Valretro Enterprises"
        document.Info.Keywords = $"Valretro Enterprises"

        PDFMaker.Styles.DefineStyles(document)

        Dim sec = document.AddSection

        ' Val reads the leading number and yields 0 for text that does not start with one, so
        ' "0.75in" gives 0.75 inch and "abc" gives a zero margin.
        Dim TopMargin As Double = Val(MasterReportSettings.ReportInfo.ReportMarginTop.Value)
        Dim BottomMargin As Double = Val(MasterReportSettings.ReportInfo.ReportMarginBottom.Value)

        sec.PageSetup.TopMargin = MigraDoc.DocumentObjectModel.Unit.FromInch(TopMargin)
        sec.PageSetup.BottomMargin = MigraDoc.DocumentObjectModel.Unit.FromInch(BottomMargin)
        ' Side margins are fixed at 0.6 inch whatever the report settings say.
        sec.PageSetup.LeftMargin = MigraDoc.DocumentObjectModel.Unit.FromInch(0.6)
        sec.PageSetup.RightMargin = MigraDoc.DocumentObjectModel.Unit.FromInch(0.6)
        sec.PageSetup.PageFormat = MigraDoc.DocumentObjectModel.PageFormat.Letter

        Return document


    End Function

    ''' <summary>
    ''' Sums the lengths of the text inside each lazily matched, case-sensitive tag pair, so
    ''' "H&lt;sub&gt;2&lt;/sub&gt;O&lt;sub&gt;ab&lt;/sub&gt;" with "sub" gives 3.
    ''' </summary>
    Private Function CountCharactersInTag(input As String, tagName As String) As Integer
        Dim pattern As String = $"<{tagName}>(.*?)</{tagName}>"
        Dim matches = Regex.Matches(input, pattern)
        Dim count = 0
        For Each match As Match In matches
            count += match.Groups(1).Value.Length
        Next
        Return count
    End Function

    Private Function RemoveSubSupTags(input As String) As String
        ' The backreference \1 makes the closing tag match the opening one. With IgnoreCase,
        ' "<SUB>x</SUB>" is removed here although CountCharactersInTag does not count it, so those
        ' characters drop out of the width.
        Dim pattern As String = "<(sub|sup)>.*?</\1>"
        Dim result As String = Regex.Replace(input, pattern, String.Empty, RegexOptions.IgnoreCase)
        Return result
    End Function

    Public Function GetWidthPt(text As String,
                               Optional fontSize As Double = 10,
                               Optional maxWidth As Double = Double.MaxValue,
                               Optional minWidth As Double = 0) As Double
        If text Is Nothing Then text = ""
        Dim CompressedSubCount As Integer = CountCharactersInTag(text, "sub")
        Dim CompressedSupCount As Integer = CountCharactersInTag(text, "sup")
        ' Count on a string is the LINQ character count, the same as its length.
        Dim normalCount As Integer = RemoveSubSupTags(text).Count
        ' Sub and sup characters count a quarter of the font size, others half, plus 10 pt.
        ' "H<sub>2</sub>O" at size 10 gives 1 × 2.5 + 2 × 5 + 10 = 22.5 pt, and empty or Nothing
        ' text gives 10 before AtLeast and AtMost are applied.
        Dim lengthPt As Double = ((CompressedSubCount + CompressedSupCount) * (fontSize * 0.25)) + (normalCount * (fontSize * 0.50)) + 10
        Return lengthPt.AtLeast(minWidth).AtMost(maxWidth)
    End Function


    ''' <summary>
    ''' Holds the style setup that CreateDocument applies to each document it makes.
    ''' </summary>
    Public Class Styles
        ''' <summary>
        ''' Defines the styles used in the document.
        ''' </summary>
        ''' <param name="document">The document to which the styles should be added.</param>
        Public Shared Sub DefineStyles(ByVal document As MigraDoc.DocumentObjectModel.Document)
            ' Get the predefined style Normal.
            Dim style As MigraDoc.DocumentObjectModel.Style = document.Styles("Normal")
            ' Because all styles are derived from Normal, the next line changes the 
            ' font of the whole document. Or, more exactly, it changes the font of
            ' all styles and paragraphs that do not redefine the font.
            style.Font.Name = "Courier New"

            ' The built-in Heading1 to Heading5 styles get font size 0; Heading1 also keeps with
            ' the paragraph after it.
            style = document.Styles("Heading1")
            style.Font.Size = 0
            style.ParagraphFormat.KeepWithNext = True

            style = document.Styles("Heading2")
            style.Font.Size = 0

            style = document.Styles("Heading3")
            style.Font.Size = 0

            style = document.Styles("Heading4")
            style.Font.Size = 0

            style = document.Styles("Heading5")
            style.Font.Size = 0


            ' create the headers for valretro reports 
            style = document.Styles.AddStyle("ValretroHeader1", "Normal")
            ' The five ValretroHeader styles derive from Normal, so they keep Courier New; all are
            ' centered, bold and blue, at 16, 14 and then 12 pt. KeepWithNext keeps each header on
            ' the same page as the text that follows it.
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            style.Font.Size = 16
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.KeepWithNext = True

            style = document.Styles.AddStyle("ValretroHeader2", "Normal")
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            style.Font.Size = 14
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.KeepWithNext = True

            style = document.Styles.AddStyle("ValretroHeader3", "Normal")
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            style.Font.Size = 12
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.KeepWithNext = True

            style = document.Styles.AddStyle("ValretroHeader4", "Normal")
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            style.Font.Size = 12
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.KeepWithNext = True

            style = document.Styles.AddStyle("ValretroHeader5", "Normal")
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            style.Font.Size = 12
            style.Font.Bold = True
            style.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
            style.ParagraphFormat.PageBreakBefore = False
            style.ParagraphFormat.KeepWithNext = True

            ' Create a new style called TextBox based on style Normal
            style = document.Styles.AddStyle("TextBox", "Normal")
            ' TextBox paragraphs are justified, with a 2.5-wide border set 3 pt from the text and
            ' sky-blue shading.
            style.ParagraphFormat.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Justify
            style.ParagraphFormat.Borders.Width = 2.5
            style.ParagraphFormat.Borders.Distance = "3pt"
            style.ParagraphFormat.Shading.Color = MigraDoc.DocumentObjectModel.Colors.SkyBlue

            ' Create a new style called TOC based on style Normal
            style = document.Styles.AddStyle("TOC", "Normal")
            ' The right-aligned dot-leader tab at 16 cm lies inside the usable width of a letter
            ' page with 0.6-inch side margins, 21.59 − 3.05 ≈ 18.5 cm.
            style.ParagraphFormat.AddTabStop("16cm", MigraDoc.DocumentObjectModel.TabAlignment.Right, MigraDoc.DocumentObjectModel.TabLeader.Dots)
            style.ParagraphFormat.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue

        End Sub
    End Class
End Module
