''' <summary>
''' Builds HTML fragments as strings for reports: sub- and superscript tags, escaping that keeps
''' those tags working, div wrappers with inline styles, and table cells. SB_Header and SB_Norm_Line
''' append divs of class "pre" to a caller's StringBuilder. Each joins HTMLInlineStyle for the style
''' attribute with AddFormattingTags for bold, italic and underline wrapping, and a Nothing builder
''' means nothing is appended. TDs escapes every cell through HTMLClean before wrapping it.
''' </summary>
Public Module Html
    Public Const Dash = "—"
    Public ReadOnly Property Dashes(count As Int32) As String
        Get
            Return Dash.Repeat(count)
        End Get
    End Property
    <Runtime.CompilerServices.Extension()>
    Function Subscript(subText As String) As String
        Return $"<sub>{subText}</sub>"
    End Function
    <Runtime.CompilerServices.Extension()>
    Function Subscript(text As String, subText As String) As String
        Return $"{text}{Subscript(subText)}"
    End Function
    ''' <summary>
    ''' Nests the second subscript inside the first: ("x", "a", "b") gives
    ''' "x&lt;sub&gt;a&lt;sub&gt;b&lt;/sub&gt;&lt;/sub&gt;".
    ''' </summary>
    Function SubscriptDouble(text As String, firstSub As String, secondSub As String) As String
        Return Subscript(text, Subscript(firstSub, secondSub))
    End Function
    <Runtime.CompilerServices.Extension()>
    Function Superscript(superText As String) As String
        Return $"<sup>{superText}</sup>"
    End Function
    <Runtime.CompilerServices.Extension()>
    Function Superscript(text As String, superText As String) As String
        Return $"{text}{Superscript(superText)}"
    End Function
    ''' <summary>
    ''' Escapes angle brackets in place through ByRef, then restores only the exact lowercase sub
    ''' and sup tags, so "a&lt;b &lt;sub&gt;2&lt;/sub&gt;" becomes "a&amp;lt;b
    ''' &lt;sub&gt;2&lt;/sub&gt;". Ampersands are not escaped, unlike in HTMLClean, and a blank
    ''' string is left as it is.
    ''' </summary>
    Sub FixLtGt(ByRef Desc As String)

        If IsBlank(Desc) Then Exit Sub

        Desc = Desc.Replace("<", "&lt;")
        Desc = Desc.Replace(">", "&gt;")
        Desc = Desc.Replace("&lt;sub&gt;", "<sub>")
        Desc = Desc.Replace("&lt;/sub&gt;", "</sub>")
        Desc = Desc.Replace("&lt;sup&gt;", "<sup>")
        Desc = Desc.Replace("&lt;/sup&gt;", "</sup>")

    End Sub
    ''' <summary>
    ''' This will draw a header
    ''' </summary> 
    Public Sub SB_Header(Title1 As String, Title2 As String, ByVal htmlSB As System.Text.StringBuilder,
                              Optional ByVal Align As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center,
                              Optional ByVal textcolor As System.Windows.Media.Color = Nothing,
                              Optional ByVal FontSize As Single = 12, Optional ByVal FontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Bold)
        ' A color left at Nothing equals the default Color, so an explicitly passed default color
        ' is also replaced by ColorHdr.
        If textcolor = Nothing Then textcolor = ColorHdr

        If IsNotBlank(Title1) Then

            ' The first title, with apostrophes and double quotes removed, becomes the div id so
            ' the quoted attribute stays intact.
            Dim Div As String = Title1.Replace("'", "").Replace("""", "")
            ' A font size of zero or less falls back to 12, which HTMLInlineStyle then leaves out
            ' of the style because 12 is its default.
            htmlSB?.Append($"<div class=""pre"" id=""{Div}""{HTMLInlineStyle(Align, textcolor, CSng(If(FontSize <= 0, 12, FontSize)), FontStyle)}>" & AddFormattingTags(FontStyle, Title1) & $"</div>{Environment.NewLine}")

        End If
        If IsNotBlank(Title2) Then
            If textcolor = Nothing Then textcolor = ColorHdr
            ' The second title gets the same style but no id attribute.
            htmlSB?.Append($"<div class=""pre"" {HTMLInlineStyle(Align, textcolor, CSng(If(FontSize <= 0, 12, FontSize)), FontStyle)}>" & AddFormattingTags(FontStyle, Title2) & $"</div>{Environment.NewLine}")

        End If
        ' Stop breaks into the debugger, for the master user only, when a second title arrives
        ' without a first.
        If Valretro_ApplicationInfo.IsValretroMasterUser AndAlso IsBlank(Title1) AndAlso IsNotBlank(Title2) Then
            Stop
        End If
    End Sub
    '''<summary>Draws a normal line in the HTML report</summary>
    ''' <param name="TxtAlign">Horizontal alignment of the text</param>
    ''' <param name="Text">Text to write to the html sb</param> 
    ''' <param name="FontSize">Font size to use for this line (upsizes smaller font sizes)</param>
    Public Sub SB_Norm_Line(ByVal TxtAlign As Integer, ByVal Text As String, ByVal htmlSB As System.Text.StringBuilder,
                            Optional ByVal textcolor As System.Windows.Media.Color = Nothing,
                            Optional ByVal FontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular, Optional ByVal FontSize As Single = 12)
        Dim FontSizeMax = {FontSize, HTMLFonts.Normal.Size}.Max() 'If the font size of this call is not the same as the default use that one.
        ' The integer is cast to the WPF HorizontalAlignment enum, so 0 is Left, 1 Center, 2 Right
        ' and 3 Stretch; Left adds no text-align rule.
        Dim InlineStyle = HTMLInlineStyle(CType(TxtAlign, System.Windows.HorizontalAlignment), textcolor, FontSizeMax, FontStyle)

        htmlSB?.Append(Div(AddFormattingTags(FontStyle, Text), "pre", InlineStyle, True))

    End Sub

    ''' <summary>
    ''' Wraps the line in tags for the combined styles listed; any other style, Regular included,
    ''' returns the line unchanged.
    ''' </summary>
    Public Function AddFormattingTags(FontStyle As General.HTMLFontStyle, Line As String) As String
        Select Case FontStyle
            Case General.HTMLFontStyle.Bold : Return $"<B>{Line}</B>"
            Case General.HTMLFontStyle.BoldItalic : Return $"<B><i>{Line}</i></B>"
            Case General.HTMLFontStyle.Underline : Return $"<u>{Line}</u>"
            Case General.HTMLFontStyle.BoldUnderline : Return $"<B><u>{Line}</u></B>"
            Case General.HTMLFontStyle.BoldItalicUnderline : Return $"<B><u><i>{Line}</i></u></B>"
            Case Else : Return Line
        End Select
    End Function
    ''' <summary>
    ''' Blank class or style arguments are dropped with no stray attribute, so Div("x", "pre") gives
    ''' "&lt;div class="pre"&gt;x&lt;/div&gt;"; inlineStyles is inserted verbatim as a whole
    ''' attribute.
    ''' </summary>
    Function Div(text As String, Optional classNames As String = "", Optional inlineStyles As String = "", Optional newLine As Boolean = False) As String
        Dim cn = If(IsBlank(classNames), "", $" class=""{classNames}""")
        Dim ils = If(IsBlank(inlineStyles), "", $" {inlineStyles}")
        Dim nl = If(newLine, Environment.NewLine, Nothing)

        Return $"<div{cn}{ils}>{text}</div>{nl}"
    End Function
    ''' <summary>
    ''' Turns each space into a non-breaking space so the browser keeps runs of spaces; Nothing
    ''' passes through as Nothing.
    ''' </summary>
    Function HTMLBlankFix(text As String) As String
        Return text?.Replace(" ", "&nbsp;")
    End Function
    ''' <summary>
    ''' Ampersands are escaped first so the entities made by the later replacements are not escaped
    ''' again; "a &amp; &lt;sub&gt;2&lt;/sub&gt;" becomes "a &amp;amp; &lt;sub&gt;2&lt;/sub&gt;".
    ''' </summary>
    Function HTMLClean(text As String) As String
        Return text?.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("&lt;sub&gt;", "<sub>").Replace("&lt;/sub&gt;", "</sub>").Replace("&lt;sup&gt;", "<sup>").Replace("&lt;/sup&gt;", "</sup>")
    End Function
    ''' <summary>
    ''' Emits only rules that differ from the defaults, so Left alignment, size 12, Regular style
    ''' and a color whose red, green and blue are all zero give an empty string; alpha is not
    ''' checked. Center, red (255, 0, 0), size 14 and Bold give " style="text-align: Center; color:
    ''' rgb(255, 0, 0); font-size: 14px; font-style: Bold; "". The leading space lets it follow a
    ''' tag name directly.
    ''' </summary>
    Function HTMLInlineStyle(textAlign As System.Windows.HorizontalAlignment, Optional textColor As System.Windows.Media.Color = Nothing, Optional textFontSize As Single = 12, Optional textFontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular) As String
        Dim S = ""

        If textAlign <> System.Windows.HorizontalAlignment.Left Then S &= $"text-align: {textAlign}; "
        If textColor.R <> Nothing OrElse textColor.G <> Nothing OrElse textColor.B <> Nothing Then S &= $"color: rgb({textColor.R}, {textColor.G}, {textColor.B}); "
        If textFontSize <> 12 Then S &= $"font-size: {textFontSize}px; "
        If textFontStyle <> General.HTMLFontStyle.Regular Then S &= $"font-style: {textFontStyle}; "
        If S <> "" Then S = $" style=""{S}"""

        Return S
    End Function
    ''' <summary>
    ''' inlineStyle goes straight after "&lt;td", so it needs its own leading space, as
    ''' HTMLInlineStyle output has; every cell's text is escaped with HTMLClean.
    ''' </summary>
    Function TDs(list As IEnumerable(Of String), Optional inlineStyle As String = "") As String
        Dim td As New System.Text.StringBuilder
        For Each str As String In list
            td.Append($"<td{inlineStyle}>{HTMLClean(str)}</td>")
        Next
        Return td.ToString
    End Function
    Function TDsBlank(count As Integer, Optional inlineStyle As String = "") As String
        ' Each of the count cells holds a single space, which HTMLClean leaves unchanged.
        Return TDs(Enumerable.Repeat(" ", count), inlineStyle)
    End Function

End Module
