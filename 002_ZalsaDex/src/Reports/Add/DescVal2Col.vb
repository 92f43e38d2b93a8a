Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls

Namespace Reports.Add

    '//////////////////////////////////////////////////////////////////////////
    '   About CheckOuts: 
    '   They need to be OVERRIDDEN if more than one entry checkout is required
    '   CheckOut to a single class item, by default, can only look for a single output
    '   (e.g., It cannot find both .Description and .Value within the same call)
    '//////////////////////////////////////////////////////////////////////////

    <Serializable()>
    Public Class DescVal2Col
        Inherits ParameterDescriptionValue

        Public Property EntryLite2 As EntryLite

        '       NOTE: I'm turning off the 'hide" table option for now
        '       - Recycled from the SingleReinforcement object - so the output remains, but was more complicated to code HTML
        '       '   Need to add a "code" to exclude a table line if one of the values is "blank" but
        '       '   the calculations still require the reinforcements for all

        Sub New(Param1 As String,
                Param2 As String,
                Description1 As String,
                Description2 As String,
                Value1 As Object,
                Value2 As Object,
                Unit_Type1 As ClsUnit,
                Unit_Type2 As ClsUnit,
                OverrideUnitsOutput As String
                )

            ' Both entries are built with "ENGLISH" and the same OverrideUnitsOutput, so the two
            ' halves cannot differ in those settings.
            MyBase.New(Param1, Description1, Value1, Unit_Type1, "ENGLISH", OverrideUnitsOutput, "")
            EntryLite2 = New EntryLite(Param2, Description2, Value2, Unit_Type2, "ENGLISH", OverrideUnitsOutput, "")
            ' UnitType2 is stored separately because the rich text output passes it alongside
            ' UnitType1.
            UnitType2 = Unit_Type2
        End Sub

        '********************
        '   Ideally need to override this but then add base classes 
        '   to make it work for lists.
        '********************
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                ' A non-empty stored dictionary wins. Otherwise a new one is built on each read,
                ' keyed by BuildKey of each description and holding DisplayUnit. Blank
                ' descriptions are skipped. Two descriptions giving the same key make
                ' Dictionary.Add throw.
                If _CheckOuts.HasItems Then Return _CheckOuts
                Dim X As New Dictionary(Of String, Object)
                If Not EntryLite.Description.IsBlank Then X.Add(BuildKey(EntryLite.Description), EntryLite.DisplayUnit)
                If Not EntryLite2.Description.IsBlank Then X.Add(BuildKey(EntryLite2.Description), EntryLite2.DisplayUnit)
                Return X
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property

        Public Property UnitType2 As ClsUnit

        ''' <summary>
        ''' Entry2Column.HTMLStyle returns the same rules for the same DescVal2Col class name. A
        ''' change to one must be matched in the other.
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
            ValretroRTB.RTB_Norm_Col2_Units(RTB, EntryLite.Description, EntryLite.ReportValue, UnitType1, EntryLite2.Description, EntryLite2.ReportValue, UnitType2)
        End Sub

        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            Html.FixLtGt(EntryLite.Description)
            Html.FixLtGt(EntryLite2.Description)

            Dim Style = Html.HTMLInlineStyle(HorizontalAlignment.Left, PublicConst.HTMLFonts.Normal.Color, 12.0F, PublicConst.HTMLFonts.Normal.Style)
            Dim htmlString = $"<table class=""DescVal2Col"" {Style}><tr>"
            Dim Value = $"{EntryLite.ValuePrefix}{EntryLite.DisplayUnit}"
            htmlString &= $"<td>{Html.HTMLBlankFix(EntryLite.Description)}</td>"
            htmlString &= "<td>=</td>"
            htmlString &= $"<td>{Value}</td>"
            ' HTML writes the second half when Description2 or its value is non-blank.
            ' PDF always writes all six cells.
            Dim Value2 = $"{EntryLite2.ValuePrefix}{EntryLite2.DisplayUnit}"
            If Not EntryLite2.Description.IsBlank OrElse Not Value2.IsBlank Then
                htmlString &= $"<td>{Html.HTMLBlankFix(EntryLite2.Description)}</td>"
                htmlString &= $"<td>{If(EntryLite2.Description.IsBlank And Value2.IsBlank, " ", "=")}</td>"
                htmlString &= $"<td>{Value2}</td>"
            End If
            htmlString &= $"</tr></table>{Environment.NewLine}"

            htmlSB.Append(htmlString)
        End Sub

        Public Overrides Sub PDFLineAdd(document As Document)
            Dim table = New Table
            ' These widths match the 240/18/90 per half in HTMLStyle, so PDF and HTML columns line
            ' up.
            AddColumn(table, 240, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 90, ParagraphAlignment.Left, 0.5)

            AddColumn(table, 240, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 90, ParagraphAlignment.Left, 0)

            Dim row = table.AddRow
            Dim Value = $"{EntryLite.ValuePrefix}{EntryLite.DisplayUnit}"
            Dim Value2 = $"{EntryLite2.ValuePrefix}{EntryLite2.DisplayUnit}"

            AddCell(row, 0, EntryLite.Description, Nothing)
            AddCell(row, 1, "=", Nothing)
            AddCell(row, 2, Value, Nothing)

            AddCell(row, 3, EntryLite2.Description, Nothing)
            ' In the PDF the "=" is replaced by a space only when both the second description and
            ' its value are blank.
            AddCell(row, 4, If(EntryLite2.Description.IsBlank And Value2.IsBlank, " ", "="), Nothing)
            AddCell(row, 5, Value2, Nothing)

            ' LastSection is used directly, so the document must already hold a section.
            document.LastSection.Add(table)
        End Sub

        Public Overrides Sub BatchLineAdd(ByVal textSB As StringBuilder)
            Dim Value2 = EntryLite2.DisplayUnit
            textSB.Append($"{EntryLite.Description}={EntryLite.DisplayUnit}{Environment.NewLine}")
            ' The first pair is always written. The second line appears when either its
            ' description or its value is non-blank.
            If Not EntryLite2.Description.IsBlank OrElse Not Value2.IsBlank Then
                textSB.Append($"{EntryLite2.Description}={Value2}{Environment.NewLine}")
            End If
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)
        End Sub

    End Class
End Namespace
