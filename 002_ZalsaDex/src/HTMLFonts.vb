' Holds Normal, a default HTML font built from FontName (Courier New), regular style, HtmlSizeNorm
' (12) and black.
Imports System.Windows.Media
Imports ZalsaDex.General

Partial Module PublicConst
    Structure HTMLFonts

        Public Shared Property Normal As ClsHTMLFont = New ClsHTMLFont(FontName, HTMLFontStyle.Regular, HtmlSizeNorm, System.Windows.Media.Colors.Black)

    End Structure
End Module
