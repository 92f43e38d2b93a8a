' Abstract base for one report item, which each subclass must be able to write to a rich text box,
' HTML, PDF, batch text and an Excel workbook. It also holds the item's text colour, size, style
' and alignment, and gives the PDF writers helpers that turn those into MigraDoc formatting. Text
' bound for PDF first passes through PDFText, which decodes a few entities and "<br>". ParseHtml
' then builds an HtmlNode tree from the <sub> and <sup> markup, and GetFormatedText turns that
' tree into formatted text. MakeParagraph and FormatParagraph wrap the result in a paragraph
' styled with the item's settings, and AddHTMLParagraph splits out <a href> links before doing the
' same. LastHeader is shared by every item, so any key BuildKey makes depends on whichever item
' set it last.
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Color = System.Windows.Media.Color
Imports Colors = System.Windows.Media.Colors
Imports ClosedXML.Excel
Imports ZalsaDex.General
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables

<Serializable()>
Public MustInherit Class ReportItem
    Inherits ValretroObject
    Implements IOutput

#Region "Prefix & Header & Parameters"

    ' Property for controlling if prefix should be shown to user
    Public Property ShowPrefix As Boolean = True

    Public Property PreFix As String = ""

    Public Property ShowHeader As Boolean = True

    ''' <summary>
    ''' Shared across all instances rather than held per item, so BuildKey on any item picks up the
    ''' most recent header.
    ''' </summary>
    Public Shared Property LastHeader As String = ""

    ' Property for controlling if parameters should be shown to user
    Public Property ShowParameters As Boolean = True

#End Region

#Region "Checkouts"
    ''' <summary>
    ''' The setter replaces the whole dictionary, so callers holding the old instance no longer see
    ''' new entries.
    ''' </summary>
    Protected _CheckOuts As New Dictionary(Of String, Object)

    Public Overridable Property CheckOuts As Dictionary(Of String, Object)
        Get
            Return _CheckOuts
        End Get
        Set(ByVal Value As Dictionary(Of String, Object))
            _CheckOuts = Value
        End Set
    End Property

    ''' <summary>
    ''' Each part is added only when its Show flag is on and its text is not blank, and the prefix
    ''' and header parts end in "|". For example, PreFix "A", LastHeader "H" and parameter "x" give
    ''' "A|H|x". With ShowParameters off the same item gives "A|H|".
    ''' </summary>
    Protected Function BuildKey(ByVal parameter As String) As String
        Dim strPrefix = If(ShowPrefix AndAlso Not IsBlank(PreFix), $"{PreFix}|", "")
        Dim strHeader = If(ShowHeader AndAlso Not IsBlank(LastHeader), $"{LastHeader}|", "")
        Dim strParameter = If(ShowParameters AndAlso Not IsBlank(parameter), $"{parameter}", "")
        Return $"{strPrefix}{strHeader}{strParameter}"
    End Function

#End Region

#Region "Text output"
    <NonSerialized>
    Public _TextColor As Color = Colors.Black
    Public Property TextColor As Color
        Get
            ' Any colour with all four channels at zero is treated as unset and becomes Black, so
            ' transparent black can never be kept here.
            If _TextColor.A = 0 AndAlso _TextColor.R = 0 AndAlso _TextColor.G = 0 AndAlso _TextColor.B = 0 Then
                _TextColor = Colors.Black
            End If

            Return _TextColor
        End Get
        Set(value As Color)
            _TextColor = value
        End Set
    End Property

    ''' <summary>
    ''' FormatParagraph multiplies this by 0.75, so the default of about 10.67 becomes an 8-point
    ''' MigraDoc font.
    ''' </summary>
    Private _TextSize As Double = 10.666666666666666
    Public Property TextSize As Double
        Get
            Return _TextSize
        End Get
        Set(value As Double)
            ' Zero and negative sizes are ignored, and the previous size stays in place.
            If value > 0 Then
                _TextSize = value
            End If
        End Set
    End Property

    Public Property TextStyle As HTMLFontStyle = HTMLFontStyle.Regular
    Public Overridable Property Alignment As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>
    ''' Stretch is the only value that maps to Justify, and any value outside the four listed cases
    ''' falls back to Left.
    ''' </summary>
    Protected ReadOnly Property PDFAlign As ParagraphAlignment
        Get
            Select Case Alignment
                Case HorizontalAlignment.Left
                    Return ParagraphAlignment.Left
                Case HorizontalAlignment.Center
                    Return ParagraphAlignment.Center
                Case HorizontalAlignment.Right
                    Return ParagraphAlignment.Right
                Case HorizontalAlignment.Stretch
                    Return ParagraphAlignment.Justify
                Case Else
                    Return ParagraphAlignment.Left
            End Select
        End Get
    End Property

    Public Property UnitSystemNative As String = "ENGLISH"
    Public Property UnitSystemOutputOverride As String
    Protected ReadOnly Property UnitSystemOutput As String
        Get
            ' Only Nothing falls through to the global units, so an empty-string override still
            ' counts as an override.
            Return If(UnitSystemOutputOverride, GlobalVars.UnitsGlobal)
        End Get
    End Property

#End Region

#Region "Required output"

    Public Overridable Property Print As Boolean? = Nothing

    ''' <summary>
    ''' Opis toke
    ''' </summary>
    Public Overridable Property Description As String = ""

    ''' <summary>
    ''' Dodatni opis toke
    ''' </summary>
    Public Property Description2 As String = ""

    ''' <summary>
    ''' Predznak neposredno ispred rezultata
    ''' </summary>
    Public Overridable Property ValuePrefix As String = ""

    ''' <summary>
    ''' Defaults to Description, so two items with the same description share an ID unless a
    ''' subclass overrides this.
    ''' </summary>
    Public Overridable ReadOnly Property JScriptID As String
        Get
            Return Description
        End Get
    End Property

    ''' <summary>
    ''' Završni rezultat ispitivanja
    ''' </summary>
    Public Overridable Property Result As String

#End Region


    Private _TOCentry As String = ""
    ''' <summary>
    ''' The getter pads the stored text with two spaces per TOCLevel, so level 2 and "Loads" return
    ''' four spaces followed by "Loads". Leading spaces in the stored value are kept and add to that
    ''' padding.
    ''' </summary>
    Public Property TOCentry As String
        Get
            Return $"{" ".Repeat(TOCLevel * 2)}{_TOCentry}"
        End Get
        Set(value As String)
            _TOCentry = value
            If Valretro_ApplicationInfo.IsValretroMasterUser AndAlso LTrim(value) <> value Then
            End If
        End Set
    End Property

    ''' <summary>
    ''' Counts all leading whitespace, both the TOCLevel padding and any stored in the value, then
    ''' halves it and rounds down. For example, TOCLevel 1 with the value " X" gives 3 blanks, and 3
    ''' / 2 = 1.5 rounds down to 1.
    ''' </summary>
    Public ReadOnly Property TOCLevelTrue As Integer
        Get
            Dim NumOfBlanks = TOCentry.Count - TOCentry.TrimStart(Nothing).Count
            Return Math.Floor(NumOfBlanks / 2)
        End Get
    End Property

    Private _TOCLevel As Integer = 0
    Public Property TOCLevel As Integer
        Get
            Return _TOCLevel
        End Get
        Set(value As Integer)
            ' Negative levels are ignored, which keeps the padding in TOCentry non-negative.
            If value >= 0 Then
                _TOCLevel = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base version ignores both arguments and returns a collection holding just this item.
    ''' </summary>
    Public Overridable Function Output(Optional Units_Override As String = Nothing,
                                       Optional AddBlankLine As Boolean = True) As ClsOutput_Collection Implements IOutput.Output
        Dim outputs = New ClsOutput_Collection()
        outputs.Add(Me)
        Return outputs
    End Function

    Public MustOverride Sub RTBLineAdd(ByVal RTB As Controls.RichTextBox)


    Protected Function PDFText(ByVal source As String) As String
        ' Blank input returns "" rather than Nothing, so ParseHtml always receives a string when
        ' called through MakeFormattedText.
        If IsBlank(source) Then Return ""
        ' CompareMethod.Text makes these case-insensitive, so "<BR>" also breaks. "&lt;" is
        ' decoded before "<br>" is replaced, so "&lt;br&gt;" also becomes a line break.
        source = Replace(source, "&copy;", "©", Compare:=CompareMethod.Text)
        source = Replace(source, "&lt;", "<", Compare:=CompareMethod.Text)
        source = Replace(source, "&gt;", ">", Compare:=CompareMethod.Text)
        source = Replace(source, "<br>", Environment.NewLine, Compare:=CompareMethod.Text)
        Return source
    End Function

    ''' <summary>
    ''' Text is decoded before links are searched for, so an encoded "&amp;lt;a href" also becomes a
    ''' link. Regex.Split puts each link's two captured groups between the surrounding text, for
    ''' example "See &lt;a href="u"&gt;doc&lt;/a&gt; now" splits to "See ", "u", "doc", " now".
    ''' Because the pattern forbids "&lt;" inside the href and inside the link text, a link
    ''' containing &lt;sub&gt; or &lt;sup&gt; is not matched and stays as plain text.
    ''' </summary>
    Protected Sub AddHTMLParagraph(ByVal document As Document, ByVal text As String)
        text = PDFText(text)
        Dim pattern = "<a href=""([^<]+)"">([^<]+)</a>"
        Dim linkFinder = New Regex(pattern, RegexOptions.IgnoreCase)
        Dim links = linkFinder.Matches(text)
        Dim pieces = linkFinder.Split(text)
        ' With links, the paragraph is added straight to the last section and formatted after all
        ' pieces are in. Without links, MakeParagraph builds an already formatted paragraph that
        ' is then added.
        If links.Count > 0 Then
            Dim paragraph = document.LastSection.AddParagraph()

            Dim linkNo = 0
            For i As Integer = 0 To pieces.Count - 1
                Dim piece = pieces(i)
                ' Every third piece, starting at index 1, is an href. Skipping one index
                ' passes over its text piece, which AddLink has already written.
                If i Mod 3 = 1 AndAlso linkNo < links.Count Then
                    ' Group 1 is the URL and group 2 the visible text, taken from the match rather
                    ' than from the pieces.
                    AddLink(paragraph, links(linkNo).Groups(1).ToString, links(linkNo).Groups(2).ToString)
                    linkNo += 1
                    i += 1
                Else
                    paragraph.Add(MakeFormattedText(piece))
                End If
            Next

            FormatParagraph(paragraph)
        Else
            document.LastSection.Add(MakeParagraph(text))
        End If
    End Sub

    ''' <summary>
    ''' The link text is marked underlined and blue after parsing, then placed inside a URL
    ''' hyperlink on the given paragraph.
    ''' </summary>
    Protected Sub AddLink(ByVal para As Paragraph, ByVal link As String, ByVal text As String)
        Dim link_text As FormattedText = MakeFormattedText(text)
        link_text.Underline = Underline.Single
        link_text.Font.Color = MigraDoc.DocumentObjectModel.Colors.Blue
        Dim link_item As MigraDoc.DocumentObjectModel.Hyperlink = para.AddHyperlink(link, HyperlinkType.Url)
        link_item.Add(link_text)
    End Sub

    Protected Function MakeFormattedText(ByVal text As String) As FormattedText
        Return ParseHtml(PDFText(text)).GetFormatedText
    End Function

    ''' <summary>
    ''' Tree node for the parsed markup. The root has no TagName, tag nodes carry "sub" or "sup",
    ''' and text nodes carry "Text" with their InnerText.
    ''' </summary>
    Public Class HtmlNode
        Public Property TagName As String
        Public Property InnerText As String
        Public Property ParentNode As HtmlNode
        Public Property Children As New List(Of HtmlNode)

        ''' <summary>
        ''' Builds this node's own text first and then appends each child's formatted text in order.
        ''' It then applies subscript or superscript from the node's level string. Text nodes
        ''' inherit their parent's level, so the "2" in "H&lt;sub&gt;2&lt;/sub&gt;O" gets level "0-"
        ''' and is subscripted.
        ''' </summary>
        Public Function GetFormatedText() As FormattedText
            Dim fText = New FormattedText()

            If Not IsBlank(InnerText) Then fText.Elements.AddFormattedText(InnerText)

            For Each child In Children
                fText.Add(child.GetFormatedText())
            Next

            Dim level As String = Me.GetLevel()

            ' Character 1 of the level string records the outermost tag. For example, root "0"
            ' with <sub> gives "0-", which means subscript.
            If level.Count >= 2 Then
                If level(1) = "-"c Then
                    fText.Subscript = True
                End If
                If level(1) = "+"c Then
                    fText.Superscript = True
                End If
            End If
            ' Character 2 records one nested tag, which sets size 6 for sub or size 9 for sup, so
            ' "0-+" is subscript at 9. Deeper nesting is ignored.
            If level.Count >= 3 Then
                If level(2) = "-"c Then
                    fText.Size = New MigraDoc.DocumentObjectModel.Unit(6)
                End If
                If level(2) = "+"c Then
                    fText.Size = New MigraDoc.DocumentObjectModel.Unit(9)
                End If
            End If

            Return fText
        End Function

        Private Function GetLevel() As String
            ' Walks up ParentNode until it reaches a node with no parent, which starts the string
            ' at "0". Then one "-" or "+" is appended per enclosing sub or sup tag.
            Dim parentLevel As String = If(ParentNode?.GetLevel(), "0")
            If TagName?.ToLower() = "sub" Then
                parentLevel = parentLevel + "-"
            End If
            If TagName?.ToLower() = "sup" Then
                parentLevel = parentLevel + "+"
            End If
            Return parentLevel
        End Function
    End Class

    ''' <summary>
    ''' Recognises only the exact lowercase tags "&lt;sub&gt;", "&lt;sup&gt;", "&lt;/sub&gt;" and
    ''' "&lt;/sup&gt;"; any other markup stays in the output as literal text. The top of the stack
    ''' is the current parent, and the root never leaves the stack. For example,
    ''' "H&lt;sub&gt;2&lt;/sub&gt;O" gives root children "H", then sub (containing "2"), then "O".
    ''' </summary>
    Public Function ParseHtml(ByVal htmlCode As String) As HtmlNode
        Dim root As HtmlNode = New HtmlNode()

        Dim htmlStack As Stack(Of HtmlNode) = New Stack(Of HtmlNode)()
        htmlStack.Push(root)

        Dim i As Integer = 0
        Try
            While i < htmlCode.Length
                ' The i + 5 bound ensures all six characters of a closing tag are inside the
                ' string before they are read.
                If i + 5 < htmlCode.Length AndAlso htmlCode(i) = "<"c AndAlso htmlCode(i + 1) = "/"c AndAlso htmlCode(i + 2) = "s"c AndAlso htmlCode(i + 3) = "u"c AndAlso (htmlCode(i + 4) = "b"c OrElse htmlCode(i + 4) = "p"c) AndAlso htmlCode(i + 5) = ">"c Then
                    'End Tag
                    Dim startIndex = i
                    Dim endIndex = htmlCode.IndexOf(">", startIndex + 1)
                    If (endIndex > startIndex) Then
                        ' The tag name is the text between "</" and ">". An end tag that does not
                        ' match the open tag is consumed without popping.
                        Dim tagName = htmlCode.Substring(startIndex + 2, endIndex - startIndex - 2)
                        ' Requiring more than one entry keeps the root on the stack even when
                        ' there are extra closing tags.
                        If (htmlStack.Count > 1 AndAlso htmlStack.Peek().TagName = tagName) Then
                            htmlStack.Pop()
                        End If
                        ' Moves i onto the ">" so the i += 1 below resumes just after the tag.
                        i = endIndex
                    End If
                ElseIf (i + 4 < htmlCode.Length AndAlso htmlCode(i) = "<"c AndAlso htmlCode(i + 1) = "s"c AndAlso htmlCode(i + 2) = "u"c AndAlso (htmlCode(i + 3) = "b"c OrElse htmlCode(i + 3) = "p"c) AndAlso htmlCode(i + 4) = ">"c) Then
                    ' Start Tag
                    Dim startIndex = i
                    Dim endIndex = htmlCode.IndexOf(">", startIndex + 1)
                    If (endIndex > startIndex) Then
                        Dim tagName As String = htmlCode.Substring(startIndex + 1, endIndex - startIndex - 1)

                        If (Not IsBlank(tagName)) Then
                            Dim node = New HtmlNode() With {
                                        .TagName = tagName,
                                        .ParentNode = htmlStack.Peek()
                                        }
                            htmlStack.Peek().Children.Add(node)
                            htmlStack.Push(node)
                        End If
                        i = endIndex
                    End If
                Else
                    ' Text
                    Dim startIndex = i
                    ' The search starts one character past i, so a "<" that did not form a
                    ' recognised tag is taken as text instead of being seen again. For example,
                    ' "a<b" becomes a single text node.
                    Dim endIndex = findSub(htmlCode, startIndex + 1)
                    If (endIndex = -1) Then
                        endIndex = htmlCode.Count()
                    End If
                    If (endIndex > startIndex) Then
                        Dim text As String = htmlCode.Substring(startIndex, endIndex - startIndex)
                        If (If(text?.Length, 0) > 0 AndAlso htmlStack.Count > 0) Then
                            Dim node = New HtmlNode() With {
                                            .TagName = "Text",
                                            .InnerText = text,
                                            .ParentNode = htmlStack.Peek()
                                        }
                            htmlStack.Peek().Children.Add(node)
                        End If
                        ' Stops one before the next tag so that the i += 1 below lands exactly on
                        ' its "<".
                        i = endIndex - 1
                    End If
                End If

                i += 1
            End While
        Catch ex As Exception
            Debugger.Break()
        End Try

        Return root
    End Function

    ''' <summary>
    ''' Returns the smallest index, at or after startIndex, of any of the four tags, or -1 if none
    ''' is found. Missing tags count as Integer.MaxValue so that Min ignores them. For example,
    ''' "x&lt;/sub&gt;&lt;sup&gt;" searched from 1 gives 1.
    ''' </summary>
    Private Function findSub(ByVal htmlCode As String, ByVal startIndex As Integer) As Integer
        Dim subIndex = htmlCode.IndexOf("<sub>", startIndex)
        Dim supIndex = htmlCode.IndexOf("<sup>", startIndex)
        Dim subBIndex = htmlCode.IndexOf("</sub>", startIndex)
        Dim supBIndex = htmlCode.IndexOf("</sup>", startIndex)

        Dim minIndex = {If(subIndex = -1, Integer.MaxValue, subIndex),
                        If(supIndex = -1, Integer.MaxValue, supIndex),
                        If(subBIndex = -1, Integer.MaxValue, subBIndex),
                        If(supBIndex = -1, Integer.MaxValue, supBIndex)}.Min()

        If (minIndex = Integer.MaxValue) Then
            minIndex = -1
        End If

        Return minIndex
    End Function

    ''' <summary>
    ''' Width is given in pixels and multiplied by 0.75 to get points, so 100 becomes 75 pt.
    ''' AddColumn2 takes points directly. A right border is set only when rightBorder is not zero.
    ''' </summary>
    Public Sub AddColumn(ByVal table As Table, ByVal px As Double, Optional ByVal alignment As ParagraphAlignment = ParagraphAlignment.Left, Optional rightBorder As Double = 0)
        Dim c1 = table.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromPoint(px * 0.75))
        c1.Format.Alignment = alignment
        If (rightBorder).IsNotZero Then
            c1.Borders.Right.Width = MigraDoc.DocumentObjectModel.Unit.FromPoint(rightBorder)
        End If
    End Sub

    Public Sub AddColumn2(ByVal table As Table, ByVal pt As Double, Optional ByVal alignment As ParagraphAlignment = ParagraphAlignment.Left, Optional rightBorder As Double = 0)
        Dim c1 = table.AddColumn(MigraDoc.DocumentObjectModel.Unit.FromPoint(pt))
        c1.Format.Alignment = alignment
        If (rightBorder).IsNotZero Then
            c1.Borders.Right.Width = MigraDoc.DocumentObjectModel.Unit.FromPoint(rightBorder)
        End If
    End Sub

    ''' <summary>
    ''' Blank text adds nothing and returns Nothing, so callers must allow for a missing paragraph.
    ''' When a colour is given, it is set after MakeParagraph has formatted the paragraph, so it
    ''' overrides the item's TextColor.
    ''' </summary>
    Public Function AddCell(ByVal row As Row, ByVal cell As Integer, ByVal text As String, Optional ByVal TextColor As Color = Nothing) As Paragraph
        If IsBlank(text) Then Return Nothing
        Dim c = MakeParagraph(text)
        If TextColor <> Nothing Then c.Format.Font.Color = PDFColor(TextColor)
        row.Cells(cell).Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Create new paragraph
    ''' </summary>
    ''' <param name="text">Should be without Enters (vbCrLf, Environment.NewLine, Chr(13))</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeParagraph(ByVal text As String) As Paragraph
        ' Builds a detached, fully formatted paragraph, and the caller must add it to a section or
        ' cell.
        Dim para As New Paragraph()
        para.Add(MakeFormattedText(text))
        FormatParagraph(para)
        Return para
    End Function

    Protected Function PDFColor(ByVal originalColor As Color) As MigraDoc.DocumentObjectModel.Color
        ' Copies the alpha, red, green and blue channels straight across into MigraDoc's colour.
        Dim targetColor = New MigraDoc.DocumentObjectModel.Color(originalColor.A, originalColor.R, originalColor.G, originalColor.B)
        Return targetColor
    End Function

    Protected Sub FormatParagraph(ByVal para As Paragraph)
        ' Uses the item's current settings and overwrites any alignment, font or colour already on
        ' the paragraph.
        FormatParagraph(para, PDFAlign, TextSize, TextColor, TextStyle)
    End Sub

    Protected Sub FormatParagraph(ByVal para As Paragraph,
                               ByVal _alignment As ParagraphAlignment,
                               ByVal _textSize As Double,
                               ByVal _textColor As Color,
                               ByVal _textStyle As HTMLFontStyle)
        para.Format.Alignment = _alignment
        para.Format.Font.Size = _textSize * 0.75
        para.Format.Font.Color = PDFColor(_textColor)
        ' Bold, italic and underline are each set separately, and each is true when the style is
        ' one of the listed combined values that include it.
        para.Format.Font.Bold = _textStyle.In(HTMLFontStyle.Bold, HTMLFontStyle.BoldItalic, HTMLFontStyle.BoldUnderline, HTMLFontStyle.BoldItalicUnderline)
        para.Format.Font.Italic = _textStyle.In(HTMLFontStyle.Italic, HTMLFontStyle.BoldItalic, HTMLFontStyle.ItalicUnderline, HTMLFontStyle.BoldItalicUnderline)
        para.Format.Font.Underline = If(_textStyle.In(HTMLFontStyle.Underline, HTMLFontStyle.BoldUnderline, HTMLFontStyle.ItalicUnderline, HTMLFontStyle.BoldItalicUnderline), Underline.Single, Underline.None)
    End Sub

    ''' <summary>
    ''' Writes nothing when TOCentry is blank. Otherwise the heading level is half the leading
    ''' blanks, rounded up, plus one, so TOCLevel 0 gives Heading1 and TOCLevel 1 gives Heading2.
    ''' The document must therefore define the matching "ValretroHeader" style.
    ''' </summary>
    Protected Sub AddPDFHeader(ByVal document As Document, ByVal title1 As String, ByVal title2 As String)

        If TOCentry.Trim = "" Then
            If Valretro_ApplicationInfo.IsValretroMasterUser AndAlso GetType(Reports.Add.ClsTableData) IsNot Me.GetType Then
            End If
        Else
            Dim i As Integer = Math.Ceiling((TOCentry.Length - LTrim(TOCentry).Length) / 2) + 1
            Dim par_head = document.LastSection.AddParagraph(TOCentry.Trim, $"Heading{i}")
            ' The heading paragraph carries the table-of-contents text at font size 0, and the
            ' visible titles come from the paragraphs added after it.
            par_head.Format.Font.Size = 0

            Dim paraTitle1 = MakeParagraph(title1)
            paraTitle1.Style = $"ValretroHeader{i}"
            FormatParagraph(paraTitle1)
            document.LastSection.Add(paraTitle1)

            If Not IsBlank(title2) Then
                Dim paraTitle2 = MakeParagraph(title2)
                paraTitle2.Style = $"ValretroHeader{i}"
                FormatParagraph(paraTitle2)
                document.LastSection.Add(paraTitle2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each subclass writes itself to HTML, PDF, batch text and Excel through these four methods,
    ''' alongside RTBLineAdd for the rich text box.
    ''' </summary>
    Public MustOverride Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
    Public MustOverride Sub PDFLineAdd(ByVal document As Document)
    Public MustOverride Sub BatchLineAdd(ByVal textSB As StringBuilder)
    Public MustOverride Sub ExcelLineAdd(ByVal workBook As XLWorkbook)


End Class
