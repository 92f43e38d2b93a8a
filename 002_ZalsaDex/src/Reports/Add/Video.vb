' Turns a report item that holds a YouTube video id, kept in the inherited ImageName, into report
' output. The HTML output is a link that wraps a thumbnail and a play icon, and the CSS from
' HTMLStyle must be in the page to layer the icon over the thumbnail. The PDF output is an
' underlined text hyperlink to the same video, while rich-text, batch and Excel output get
' nothing.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel

Namespace Reports.Add
<Serializable> Public Class Video
    Inherits ReportImage

    Public Overrides Sub RTBLineAdd(RTB As System.Windows.Controls.RichTextBox)
        'Does nothing...
    End Sub

    Public Overrides Sub HTMLLineAdd(ByRef htmlSB As System.Text.StringBuilder)
        Dim newline As String = $"<br>{Environment.NewLine}"
        Dim itemId As String = ImageName
        ' The thumbnail and the watch link are both built from the same id, so an empty ImageName
        ' yields broken URLs in both.
        Dim imageURL As String = $"https://img.youtube.com/vi/{itemId}/maxresdefault.jpg"
        Dim playButton As String = "http://www.softwarevendor.example/downloads/software/YouTubePlayIcon.png"
        Dim videoURL As String = $"https://www.youtube.com/watch?v={itemId}"
        Dim htmlThumbnail As String = $"<img src=""{imageURL}"" alt=""Valretro YouTube Video"">"
        Dim htmlPlayButton As String = $"<img src=""{playButton}"" alt=""Valretro YouTube Video"">"
        ' The thumbnail must come before the play icon, because HTMLStyle styles them by position
        ' as nth-child(1) and nth-child(2).
        Dim htmlURL As String = $"<a href=""{videoURL}"">{htmlThumbnail}{htmlPlayButton}</a>"
        Dim htmlYouTube As String = $"<div class=""youtube "">{htmlURL}</div>"
        ' If htmlSB is Nothing, nothing is appended.
        htmlSB?.Append($"{newline}{htmlYouTube}{newline}")
    End Sub

    ''' <summary>
    ''' The icon offsets center a 64px icon on the 640x360 frame: left (640-64)/2=288, top
    ''' (360-64)/2=148.
    ''' </summary>
    Public Shared Function HTMLStyle() As String
        Return "
            /* YouTube Video*/

            div.youtube{
                position: relative;
                top: 0px;
                left: 0px;
                width: 640px;
                height: 360px;
                border: 1px solid black;
            }

            div.youtube img:nth-child(1) {
                position: absolute;
                top: 0;
                left: 0;
                width: 640px;
                height: 360px;
                z-index: 1;
            }

            div.youtube img:nth-child(2) {
                position: absolute;
                top: 148px;
                left: 288px;
                width: 64px;
                height: 64px;
                z-index: 2;
            }

"
    End Function

    Public Overrides Sub PDFLineAdd(document As Document)
        ' The document must already contain a section for LastSection to add to.
        Dim paragraph = document.LastSection.AddParagraph()
        ' The PDF link, like the HTML links, is built from ImageName.
        Dim hyperLink = paragraph.AddHyperlink($"https://www.youtube.com/watch?v={ImageName}", HyperlinkType.Web)
        Dim formattedText = hyperLink.AddFormattedText("Watch YouTube Video", TextFormat.Underline)
        formattedText.Font.Color = Colors.Blue
        formattedText.Font.Italic = True

    End Sub

    ''' <summary>
    ''' No batch line is written, and ExcelLineAdd below likewise leaves the workbook unchanged.
    ''' </summary>
    Public Overrides Sub BatchLineAdd(textSB As System.Text.StringBuilder)
    End Sub

    Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)

    End Sub

End Class
End Namespace
