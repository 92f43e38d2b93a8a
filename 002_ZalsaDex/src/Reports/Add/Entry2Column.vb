' Renders a flat list of entries as a two-column table, taking the entries in consecutive pairs:
' elements 0 and 1 form the first row, 2 and 3 the next, and so on. The constructor converts the
' entries into EntryLite objects, and each output method then steps through that same sequence two
' at a time. An odd count leaves the last entry unprinted, because every loop stops at Count - 2.
' HTMLStyle supplies the CSS for the DescVal2Col class that the HTML table uses. CheckOuts maps
' each entry's header key to its report value whenever no dictionary with items has been stored.
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls

Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   You can call it by referencing entries.
    '   The entries must be lists in PAIRS.
    '//////////////////////////////////////////////////////////////////////////
    <Serializable()>
    Public Class Entry2Column
        Inherits ReportItem

        '   NOTE: MUST BE SORTED (I.E. ValueEntryLite, ValueEntryLite2, ...) within the list

        Public Property EntryLites As IEnumerable(Of EntryLite)

        ''' <summary>
        ''' Returns the stored dictionary when it has items. Otherwise it builds a new one on each
        ''' get, keyed by BuildKey of each Header. Dictionary.Add throws when two headers produce
        ''' the same key.
        ''' </summary>
        Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                If _CheckOuts.HasItems Then Return _CheckOuts
                Dim X As New Dictionary(Of String, Object)
                For Each ELite In EntryLites
                    X.Add(BuildKey(ELite.Header), ELite.ReportValue)
                Next
                Return X
            End Get
            Set(value As Dictionary(Of String, Object))

                _CheckOuts = value
            End Set
        End Property

        Public Sub New(Entries As IEnumerable(Of IEntry))
            ' The pairing loops depend on the sequence returned here keeping its order, with each
            ' left entry directly followed by its right partner.
            EntryLites = EntryStruct.EntryLites(Entries, True)
        End Sub

        ''' <summary>
        ''' Columns 1–3 and 4–6 repeat the 240/18/90 widths used for the PDF, and cell 4 gets a thin
        ''' left border that separates the two halves.
        ''' </summary>
        Public Shared Function HTMLStyle() As String
            Return "
            /* Double column w/ Desc, Val and Units*/

            table.DescVal2Col{
                display: block;
                margin: 0px;
                padding: 0px;
                width: 700px;
                border-collapse: collapse;
                border-inline-width: 0px;
                border: 0px solid white;
            }

            table.DescVal2Col td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.DescVal2Col td:nth-child(1), table.DescVal2Col td:nth-child(4) {width: 240px;}
            table.DescVal2Col td:nth-child(2), table.DescVal2Col td:nth-child(5) {width: 18px; text-align: center;}
            table.DescVal2Col td:nth-child(3), table.DescVal2Col td:nth-child(6) {width: 90px;}

            table.DescVal2Col td:nth-child(4) {
                border-left: solid 0.5px rgba(0,0,0,0.5);
                Padding-left: 4px;}
"
        End Function

        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ' For example, 5 entries give Count - 2 = 3, so i takes the values 0 and 2 and prints
            ' pairs (0,1) and (2,3), skipping entry 4. With 0 or 1 entries the loop body never
            ' runs.
            For i = 0 To EntryLites.Count - 2 Step 2   'FYI, List count is already 1 - but we also need +1 to account for the pair.
                ValretroRTB.RTB_EntryLite_Col2(RTB, EntryLites(i), EntryLites(i + 1))
            Next
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            Dim htmlString = "<table class=""DescVal2Col"">"
            Dim Style = Html.HTMLInlineStyle(HorizontalAlignment.Left, Windows.Media.Colors.Black, 12.0F, PublicConst.HTMLFonts.Normal.Style)
            For i = 0 To EntryLites.Count - 2 Step 2
                Dim EntryLite = EntryLites(i)
                Dim EntryLite2 = EntryLites(i + 1)
                htmlString &= "<tr>"
                ' A blank header fills three empty cells, so the other entry of the pair still
                ' lands in columns 4–6.
                If EntryLite.Header.IsBlank Then
                    htmlString &= Html.TDsBlank(3, "")
                Else
                    ' Cells hold "Header = Description", then "=", then ReportUnit, colored by the
                    ' entry's DynamicTextColor. Unlike the PDF, the HTML shows no ValuePrefix.
                    htmlString &= Html.TDs({$"{EntryLite.Header} = {EntryLite.Description}", "=", EntryLite.ReportUnit}, Html.HTMLInlineStyle(HorizontalAlignment.Left, EntryLite.DynamicTextColor, 12.0F, PublicConst.HTMLFonts.Normal.Style))
                End If
                If EntryLite2.Header.IsBlank Then
                    htmlString &= Html.TDsBlank(3, "")
                Else
                    htmlString &= Html.TDs({$"{EntryLite2.Header} = {EntryLite2.Description}", "=", EntryLite2.ReportUnit}, Html.HTMLInlineStyle(HorizontalAlignment.Left, EntryLite2.DynamicTextColor, 12.0F, PublicConst.HTMLFonts.Normal.Style))
                End If
                htmlString &= $"</tr>{Environment.NewLine}"
            Next
            htmlString &= $"</table>{Environment.NewLine}"
            htmlSB.Append(htmlString)
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            Dim table = New Table
            AddColumn(table, 240, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            ' The six widths match the HTML style: 240, 18 and 90 for each half.
            AddColumn(table, 90, ParagraphAlignment.Left, 0.5)
            AddColumn(table, 240, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 90, ParagraphAlignment.Left, 0)
            For i = 0 To EntryLites.Count - 2 Step 2
                Dim EntryLite = EntryLites(i)
                Dim EntryLite2 = EntryLites(i + 1)
                Dim row = table.AddRow
                ' A blank header leaves that half's three cells unfilled, while the row is still
                ' added, so the pair's other half keeps its columns.
                If EntryLite.Header.IsNotBlank Then
                    AddCell(row, 0, $"{EntryLite.Header} = {EntryLite.Description}", EntryLite.DynamicTextColor)
                    AddCell(row, 1, "=", EntryLite.DynamicTextColor)
                    AddCell(row, 2, $"{EntryLite.ValuePrefix}{EntryLite.ReportUnit}", EntryLite.DynamicTextColor)
                End If
                If EntryLite2.Header.IsNotBlank Then
                    AddCell(row, 3, $"{EntryLite2.Header} = {EntryLite2.Description}", EntryLite2.DynamicTextColor)
                    AddCell(row, 4, "=", EntryLite2.DynamicTextColor)
                    AddCell(row, 5, $"{EntryLite2.ValuePrefix}{EntryLite2.ReportUnit}", EntryLite2.DynamicTextColor)
                End If
            Next
            document.LastSection.Add(table)

        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            For i = 0 To EntryLites.Count - 2 Step 2
                Dim EntryLite = EntryLites(i)
                Dim EntryLite2 = EntryLites(i + 1)
                ' The first entry of each pair is always written as Header=Description=ReportUnit,
                ' even when it is blank. The second is written only when its description or report
                ' unit is non-blank.
                textSB.Append($"{EntryLite.Header}={EntryLite.Description}={EntryLite.ReportUnit}{Environment.NewLine}")
                If Not EntryLite2.Description.IsBlank OrElse Not EntryLite2.ReportUnit.IsBlank Then
                    textSB.Append($"{EntryLite2.Header}={EntryLite2.Description}={EntryLite2.ReportUnit}{Environment.NewLine}")
                End If
            Next
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)   ' Excel Formatting - Not in use
        End Sub

    End Class
End Namespace
