Imports System.Text
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports PLUSManaged
Imports ssvLibrary

<Serializable>
Partial Public Class ClsTableNote
    Inherits ReportItem
    Implements IParent
    ''' <summary>
    ''' When a dictionary has been assigned and has items, it is returned as is; otherwise a new
    ''' dictionary is built from Entry1 and Entry2 on every read and is not stored. Entries with a
    ''' blank header are skipped, and a second entry whose header duplicates the first is dropped,
    ''' so Entry1 "D"/"Diameter" with Entry2 "D"/"Depth" gives only {"D": "Diameter"}.
    ''' </summary>
    Public Overrides Property CheckOuts As Dictionary(Of String, Object)
        Get
            If _CheckOuts.HasItems Then Return _CheckOuts
            Dim R As New Dictionary(Of String, Object)
            If Entry1 IsNot Nothing AndAlso Not Entry1.Header.IsBlank AndAlso Not R.ContainsKey(Entry1.Header) Then R.Add(Entry1.Header, Entry1.Description)
            If Entry2 IsNot Nothing AndAlso Not Entry2.Header.IsBlank AndAlso Not R.ContainsKey(Entry2.Header) Then R.Add(Entry2.Header, Entry2.Description)
            Return R
        End Get
        Set(value As Dictionary(Of String, Object))
            _CheckOuts = value
        End Set
    End Property
    ''' <summary>
    ''' OutputType is set by the constructor and selects the HTML and PDF renderer: "Line",
    ''' "ParamDesc1Col" or "ParamDesc2Col". With any other value, HTMLLineAdd and PDFLineAdd write
    ''' nothing.
    ''' </summary>
    Public Property Entry1 As IEntry
    Public Property Entry2 As IEntry
    Public Property OutputType As String
    Public Property Parent As Object Implements IParent.Parent
    Public Function GetParentRoot() As IParentRoot Implements IParent.GetParentRoot
        Return FindParent(Of IParentRoot)(Me)
    End Function
    ''' <summary>
    ''' DefaultFontSize is given to every note by its constructor. equalWidth is the fixed width of
    ''' each "=" column in the PDF tables. maxTableSize is the width limit that PDF column widths
    ''' are scaled down to.
    ''' </summary>
    Const DefaultFontSize As Double = 10
    Const equalWidth As Double = 10.0
    Const maxTableSize As Integer = 525
    Sub New()
    End Sub
    ''' <summary>
    ''' Builds a free-text "Line" note. The colour is replaced only when a non-default Color is
    ''' passed. Any style other than Bold becomes Italic.
    ''' </summary>
    Sub New(_Text As String,
            Optional _TextColor As System.Windows.Media.Color = Nothing,
            Optional _TextStyle As General.HTMLFontStyle = General.HTMLFontStyle.Italic)
        Description = _Text
        If _TextColor <> Nothing Then TextColor = _TextColor
        TextSize = DefaultFontSize
        TextStyle = If(_TextStyle = General.HTMLFontStyle.Bold,
                       General.HTMLFontStyle.Bold,
                       General.HTMLFontStyle.Italic)
        OutputType = "Line" ' One Column, One Row
    End Sub
    Sub New(_Entry1 As IEntry,
                _Entry2 As IEntry)
        Entry1 = _Entry1
        ' A missing second entry is replaced by an empty Parameter, so the two-column renderers
        ' can read Entry2.Header without a null check. That row then shows blank cells and a space
        ' in place of "=".
        Entry2 = If(_Entry2, New Parameter("", ""))
        OutputType = "ParamDesc2Col" ' Two Columns, One Row
        TextSize = DefaultFontSize
        TextStyle = General.HTMLFontStyle.Italic
    End Sub
    ''' <summary>
    ''' Single-entry note. Entry2 stays Nothing, and CheckOuts skips it.
    ''' </summary>
    Sub New(_Entry1 As IEntry)
        Entry1 = _Entry1
        OutputType = "ParamDesc1Col" ' One Column, One Row
        TextSize = DefaultFontSize
        TextStyle = General.HTMLFontStyle.Italic
    End Sub
    Public Overrides Sub RTBLineAdd(RTB As System.Windows.Controls.RichTextBox)
        ' No RichTextBox Analog
    End Sub
    ''' <summary>
    ''' Each renderer appends one table row and expects the surrounding table markup from
    ''' ClsTableNote_Collection.AddToHTML. Rows span six cells, so they line up whichever type they
    ''' are.
    ''' </summary>
    Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
        Select Case OutputType
            Case "Line"
                SB_Line(htmlSB)
            Case "ParamDesc2Col"
                SB_ParamDesc2Col(htmlSB)
            Case "ParamDesc1Col"
                SB_ParamDesc1Col(htmlSB)
            Case Else
        End Select
    End Sub
    Private Sub SB_Line(htmlSB As StringBuilder)
        Dim S1 As String
        If Description IsNot Nothing Then FixLtGt(Description)
        ' The font size is the larger of TextSize and the normal HTML font size, so a note is
        ' never smaller than body text. For example, 10 against a normal size of 12 gives 12.
        S1 = HTMLInlineStyle(System.Windows.HorizontalAlignment.Left,
                             TextColor,
                             CSng({TextSize, PublicConst.HTMLFonts.Normal.Size}.Max),
                             TextStyle)
        htmlSB.Append($"<tr><td colspan=""6"">")
        ' The text goes in a "pre" div, which keeps its line breaks and repeated spaces in the
        ' HTML.
        htmlSB?.Append(Div(AddFormattingTags(TextStyle, Description), "pre", S1, True))
        htmlSB.Append($"</td></tr>")
    End Sub
    Private Sub SB_ParamDesc1Col(htmlSB As StringBuilder)
        htmlSB.Append($"<tr class=""ParamDesc1Col"">")
        htmlSB.Append($"<td>{HTMLClean(Entry1.Header)}</td>")
        htmlSB.Append($"<td>=</td>")
        htmlSB.Append($"<td colspan=""4"">{HTMLClean(Entry1.Description)}</td>")
        htmlSB.Append($"</tr>{Environment.NewLine}")
    End Sub
    Private Sub SB_ParamDesc2Col(htmlSB As StringBuilder)
        htmlSB.Append($"<tr class=""ParamDesc2Col"">")
        htmlSB.Append($"<td>{HTMLClean(Entry1.Header)}</td>")
        htmlSB.Append($"<td>=</td>")
        htmlSB.Append($"<td>{HTMLClean(Entry1.Description)}</td>")
        htmlSB.Append($"<td>{HTMLClean(Entry2.Header)}</td>")
        ' The second "=" is replaced by a space when both parts of Entry2 are blank, as with the
        ' padded last entry from an odd count in Add2Col.
        htmlSB.Append($"<td>{If(Entry2.Header.IsBlank And Entry2.Description.IsBlank, " ", "=")}</td>")
        htmlSB.Append($"<td>{HTMLClean(Entry2.Description)}</td>")
        htmlSB.Append($"</tr>{Environment.NewLine}")
    End Sub
    ''' <summary>
    ''' Each note adds its own MigraDoc table to the last section. Column widths are measured across
    ''' all sibling notes of the same type, so the separate tables line up as one block.
    ''' </summary>
    Public Overrides Sub PDFLineAdd(document As Document)
        Select Case OutputType
            Case "Line"
                PDF_Line(document)
            Case "ParamDesc2Col"
                PDF_ParamDesc2Col(document)
            Case "ParamDesc1Col"
                PDF_ParamDesc1Col(document)
            Case Else
        End Select
    End Sub
    Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
        ' Not written to the batch file
    End Sub
    Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)
    End Sub
    ''' <summary>
    ''' Finds siblings through the parent ClsTableNote_Collection, so the PDF width methods need
    ''' this note to be inside such a collection. Every row is measured with this note's TextSize.
    ''' </summary>
    Private Function LineRows() As IEnumerable(Of ClsTableNote)
        Return Parents.GetParent(Of ClsTableNote_Collection)(Me).Where(Function(x) x.OutputType = "Line")
    End Function
    Private Function LineWidth() As Double
        ' Widest trimmed line text, measured with no width limit. TableWidth is called only from
        ' PDF_Line, so this note itself is a Line row and Max always has at least one element.
        Dim W As Double = LineRows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Description.TrimEnd, TextSize, Double.MaxValue, 0))
        Return W.AtMost(maxTableSize)
    End Function
    Private Function P1Rows() As IEnumerable(Of ClsTableNote)
        Return Parents.GetParent(Of ClsTableNote_Collection)(Me).Where(Function(x) x.OutputType = "ParamDesc1Col")
    End Function
    Private Function P1HWidth() As Double
        Return P1Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry1.Header, TextSize, Double.MaxValue, 0))
    End Function
    Private Function P1DWidth() As Double
        Return P1Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry1.Description, TextSize, Double.MaxValue, 0))
    End Function
    ''' <summary>
    ''' Width of the widest one-entry row: widest header, plus the "=" column, plus widest
    ''' description. The empty check guards Max, which would fail on no rows.
    ''' </summary>
    Private Function P1Width() As Double ' Returns 0 if there are no "1 column" rows
        If Not P1Rows().HasItems Then Return 0
        Dim MW As Double = P1HWidth() + equalWidth + P1DWidth()
        Return MW.AtMost(maxTableSize)
    End Function
    Private Function P2Rows() As IEnumerable(Of ClsTableNote)
        Return Parents.GetParent(Of ClsTableNote_Collection)(Me).Where(Function(x) x.OutputType = "ParamDesc2Col")
    End Function
    Private Function P2H1Width() As Double
        Return P2Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry1.Header, TextSize, Double.MaxValue, 0))
    End Function
    Private Function P2D1Width() As Double
        Return P2Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry1.Description, TextSize, Double.MaxValue, 0))
    End Function
    Private Function P2H2Width() As Double
        Return P2Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry2.Header, TextSize, Double.MaxValue, 0))
    End Function
    Private Function P2D2Width() As Double
        Return P2Rows()?.Max(Function(x) PDFMaker.GetWidthPt(x.Entry2.Description, TextSize, Double.MaxValue, 0))
    End Function
    ''' <summary>
    ''' The two-entry total is built the same way, with two "=" columns. For example, headers 40 and
    ''' 30 with descriptions 200 and 150 give 40+10+200+30+10+150 = 440.
    ''' </summary>
    Private Function P2Width() As Double ' Returns 0 if there are no "2 column" rows
        If Not P2Rows().HasItems Then Return 0
        Dim MW As Double = P2H1Width() + equalWidth + P2D1Width() + P2H2Width() + equalWidth + P2D2Width()
        Return MW.AtMost(maxTableSize)
    End Function
    Private Function TableWidth() As Double
        Return Enumerable.Max(New Double() {LineWidth(), P1Width(), P2Width()})
    End Function
    Private Sub PDF_Line(document As Document)
        Dim table As New Table
        table.Borders.Style = BorderStyle.None
        table.Borders.Visible = False
        table.Rows.Alignment = RowAlignment.Center

        document.LastSection.Add(table)
        Dim LW As Double = TableWidth()
        table.AddColumn(LW)
        If Description IsNot Nothing Then FixLtGt(Description)
        Dim L As String = Description.TrimEnd
        ' Pairs of spaces become pairs of non-breaking spaces (U+00A0), so spacing within a note
        ' line is not used as a break point.
        If LineWidth() <= TableWidth() Then L = L.Replace("  ", ChrW(&HA0) & ChrW(&HA0))
        Dim row As Row = table.AddRow()
        AddCell(row, 0, L, Nothing)
    End Sub
    Private Sub PDF_ParamDesc1Col(document As Document)
        Dim table As New Table
        table.Borders.Style = BorderStyle.None
        table.Borders.Visible = False
        table.Rows.Alignment = RowAlignment.Center

        document.LastSection.Add(table)
        Dim W0 As Double = P1HWidth()
        Dim W1 As Double = P1DWidth()
        ' When the total is over the limit, only the text columns shrink, by one shared factor,
        ' and the "=" column keeps its width. For example, 100 + 10 + 500 = 610: Shrink = 85,
        ' B4Shrink = 600, factor 0.8583, giving 85.83 + 10 + 429.17 = 525.
        Dim FullTableSize As Double = W0 + equalWidth + W1
        If FullTableSize > maxTableSize Then
            Dim B4Shrink As Double = FullTableSize - equalWidth
            Dim Shrink As Double = FullTableSize - maxTableSize
            W0 = W0 * (1 - Shrink / B4Shrink)
            W1 = W1 * (1 - Shrink / B4Shrink)
        End If
        table.AddColumn(W0)
        table.AddColumn(equalWidth)
        table.AddColumn(W1)
        Dim row As Row = table.AddRow()
        AddCell(row, 0, Entry1.Header, Nothing)
        AddCell(row, 1, "=", Nothing)
        AddCell(row, 2, Entry1.Description, Nothing)
    End Sub
    Private Sub PDF_ParamDesc2Col(document As Document)
        Dim table As New Table
        table.Borders.Style = BorderStyle.None
        table.Borders.Visible = False
        table.Rows.Alignment = RowAlignment.Center

        document.LastSection.Add(table)
        Dim W0 As Double = P2H1Width()
        Dim W1 As Double = P2D1Width()
        Dim W2 As Double = P2H2Width()
        Dim W3 As Double = P2D2Width()
        ' Same proportional shrink over four text columns, with two fixed "=" columns. For
        ' example, 50, 300, 50 and 200 give 620: Shrink = 95, B4Shrink = 600, factor 0.8417,
        ' giving 505 + 20 = 525.
        Dim FullTableSize As Double = W0 + equalWidth + W1 + W2 + equalWidth + W3
        If FullTableSize > maxTableSize Then
            Dim B4Shrink As Double = FullTableSize - equalWidth - equalWidth
            Dim Shrink As Double = FullTableSize - maxTableSize
            W0 = W0 * (1 - Shrink / B4Shrink)
            W1 = W1 * (1 - Shrink / B4Shrink)
            W2 = W2 * (1 - Shrink / B4Shrink)
            W3 = W3 * (1 - Shrink / B4Shrink)
        End If
        table.AddColumn(W0)
        table.AddColumn(equalWidth)
        ' Only the first description column goes through AddColumn2, with left alignment. The
        ' other columns use plain AddColumn.
        AddColumn2(table, W1, ParagraphAlignment.Left, 0.25)
        table.AddColumn(W2)
        table.AddColumn(equalWidth)
        table.AddColumn(W3)
        Dim row As Row = table.AddRow()
        AddCell(row, 0, Entry1.Header, Nothing)
        AddCell(row, 1, "=", Nothing)
        AddCell(row, 2, Entry1.Description, Nothing)
        AddCell(row, 3, Entry2.Header, Nothing)
        ' As in the HTML row, the "=" is dropped when the second entry is entirely blank.
        AddCell(row, 4, If(Entry2.Header.IsBlank And Entry2.Description.IsBlank, " ", "="), Nothing)
        AddCell(row, 5, Entry2.Description, Nothing)
    End Sub
End Class
