Option Strict Off

''' <summary>
''' The report's PDF path: PDFMaker.CreateDocument, a figure added as ReportImage.PDFLineAdd adds
''' it (a "base64:" PNG; ReportImage holds a WPF colour and does not load under Mono), then
''' PDFMaker.Build.
''' </summary>
Public Class PdfReportTests

    ''' <summary>Linux has no Courier New: every face is served from DejaVu Sans Mono.</summary>
    Private Class DejaVuFontResolver
        Implements IFontResolver

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(If(bold, "DejaVuSansMono-Bold", "DejaVuSansMono"))
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return IO.File.ReadAllBytes($"/usr/share/fonts/truetype/dejavu/{faceName}.ttf")
        End Function
    End Class

    <Fact>
    Public Sub CreateAndBuild_WritePdfWithBase64PngFigure()
        If Environment.OSVersion.Platform = PlatformID.Unix AndAlso GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New DejaVuFontResolver
        End If
        Dim png As String
        Using figure As New Bitmap(40, 30), stream As New MemoryStream()
            Using g = Graphics.FromImage(figure)
                g.Clear(Color.SteelBlue)
            End Using
            figure.Save(stream, ImageFormat.Png)
            png = Convert.ToBase64String(stream.ToArray())
        End Using

        Dim document = PDFMaker.CreateDocument()
        document.LastSection.AddParagraph("Figure 1")
        document.LastSection.AddImage("base64:" & png)
        Dim file = Path.Combine(Path.GetTempPath(), "ZalsaDexPdfReportTests.pdf")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        PDFMaker.Build(document, file)

        Dim pdf = System.Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file))
        Assert.StartsWith("%PDF", pdf)
        Assert.Contains("/Subtype/Image", pdf)
        Assert.Contains("/Width 40/Height 30", pdf)
    End Sub

End Class
