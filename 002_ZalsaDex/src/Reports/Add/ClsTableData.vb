' Holds a column-oriented report table and renders it four ways: fixed-width text into a
' RichTextBox, an HTML table, a MigraDoc PDF table and a ClosedXML worksheet. Every renderer reads
' the same Cols collection. Column 0 normally holds row descriptions, and each column carries
' headers, units, justification and widths. Row values may be strings, Parameter objects, Nothing
' or numbers, and each renderer branches on those types. When Bottom_Line is set, the last row is
' styled as a totals row, and its zero cells become "Total" in the first column and blank
' elsewhere. Rows in unity-type columns are graded PASS or FAIL, which drives the overall Result
' and the per-row text colour.
Imports ClosedXML.Excel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports ZalsaDex.UI
Imports ZalsaDex.General

Namespace Reports.Add
    ''' <summary>
    ''' Serializable so the table, including Cols and Notes, can be saved and deep-cloned; the Table
    ''' field below is excluded.
    ''' </summary>
    <Serializable>
    Public Class ClsTableData
        Inherits ReportItem

#Region " Variables and Properties "
        ''' <summary>
        ''' Builds a flat key/value map of every cell, keyed by column header plus the row's
        ''' first-column value, then adds the notes' own entries. A rebuild also sets LastHeader
        ''' from the titles as a side effect.
        ''' </summary>
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                ' A stored dictionary with items is returned as is; otherwise the map is rebuilt
                ' on every read and never written back to _CheckOuts.
                If HasItems(_CheckOuts) Then
                    Return _CheckOuts
                Else
                    ' LastHeader becomes both titles joined by a hyphen, for example "Loads" and
                    ' "Case 1" give "Loads-Case 1", or just whichever title is non-blank; with
                    ' both blank it keeps its previous value.
                    If Not IsBlank(Title1) AndAlso Not IsBlank(Title2) Then
                        LastHeader = $"{Title1}-{Title2}"
                    ElseIf Not IsBlank(Title1) AndAlso IsBlank(Title2) Then
                        LastHeader = $"{Title1}"
                    ElseIf IsBlank(Title1) AndAlso Not IsBlank(Title2) Then
                        LastHeader = $"{Title2}"
                    End If

                    Dim Result As New Dictionary(Of String, Object)
                    For Each Col In Cols

                        ' Multi-line headers are flattened so a key stays on one line: CRLF
                        ' becomes a space, and stray CR or LF characters are dropped.
                        Dim key As String = Col.HdrAll.Replace(vbCrLf, " ").Replace(vbCr, "").Replace(vbLf, "")
                        ' Separator columns whose header is just "|" carry no data and get no
                        ' keys.
                        If key.Trim = "|" Then Continue For
                        For R = 0 To Col.Row.Count - 1
                            ' Each row is paired with the same row of the first column; if that
                            ' column is shorter, the row index is used instead. Numeric pair
                            ' values get three decimals, so 2 becomes "2.000" and a key like
                            ' "Moment_2.000" results; an index of 3 likewise becomes "3.000".
                            Dim PairVal As Object = If(Cols(0).Row.Count > R, Cols(0).Row(R), R)
                            If IsNumeric(PairVal) Then PairVal = Val(PairVal).ToString("0.000") 'Paired title column should be the variable name.
                            'Add a key for each col and row index.
                            Dim dKey As String = BuildKey($"{key.Trim}_{PairVal}")
                            ' The first value for a key is kept, and later rows producing the same
                            ' key are ignored.
                            If Not Result.ContainsKey(dKey) Then
                                Result.Add(dKey, Col.Row(R))
                            Else
                                '50PercentIntervals requires the same categories to be saved on each COL. This is it.
                            End If
                        Next
                    Next

                    ' Note entries are merged after the columns, so a column key wins over a note
                    ' key with the same name.
                    For Each Note In Notes
                        For Each CO In Note.CheckOuts
                            Dim NoteKey As String = BuildKey(CO.Key)
                            If Not Result.ContainsKey(NoteKey) Then
                                Result.Add(NoteKey, CO.Value)
                            End If
                        Next
                    Next

                    Return Result
                End If
            End Get
            Set(ByVal value As Dictionary(Of String, Object))
                ' Setting a non-empty dictionary freezes the map; setting an empty one makes the
                ' getter rebuild from the columns again.
                _CheckOuts = value
            End Set
        End Property
        ''' <summary>
        ''' The titles are printed above the table and also feed the worksheet name, LastHeader and
        ''' Description.
        ''' </summary>
        Public Property Title1 As String = ""
        Public Property Title2 As String = ""
        ''' <summary>
        ''' The collection's Parent points back to this table.
        ''' </summary>
        Public Property Cols As New ClsTableColCollection With {.Parent = Me}
        ''' <summary>
        ''' HdrLine_Show adds a dashed rule under the text headers; ReportShow lets Output skip the
        ''' table entirely.
        ''' </summary>
        Public Property HdrLine_Show As Boolean = True
        Public Property ReportShow As Boolean = True
        Public Property Notes As New ClsTableNote_Collection
        ''' <summary>
        ''' Bottom_Line marks the last row as a totals row in every renderer; PrintTitle controls
        ''' the title block in the HTML and PDF output.
        ''' </summary>
        Private Property Bottom_Line As Boolean = False
        Private Property PrintTitle As Boolean = True
        Private Property Print_Header As Boolean = True

        ''' <summary>
        ''' Table is the source object the report describes. It is excluded from serialization, so
        ''' Clone restores it by hand, and AddShieldedNote reads elevations and a Header from it.
        ''' </summary>
        <NonSerialized>
        Public Table As Object 'This variable is not serialized. ie saved.
        ''' <summary>
        ''' Description is an alias for Title1 in both directions.
        ''' </summary>
        Public Overrides Property Description As String
            Get
                Return Title1
            End Get
            Set(value As String)
                Title1 = value
            End Set
        End Property
#End Region

#Region " Sub New "
        ''' <summary>
        ''' Sets only the centred bold style and leaves the titles blank and all flags at their
        ''' defaults.
        ''' </summary>
        Public Sub New()
            Alignment = HorizontalAlignment.Center
            TextStyle = HTMLFontStyle.Bold
        End Sub

        ''' <summary>
        ''' Stores the source object and table-of-contents placement, and copies the optional flags
        ''' into their properties.
        ''' </summary>
        Public Sub New(_table As Object, Optional _TOCLevel As Integer = 0, Optional TOC_Entry As String = "", Optional Table_Title1 As String = Nothing, Optional Table_Title2 As String = "",
                       Optional Print_Bottom_Line As Boolean = False, Optional Print_Title As Boolean = True, Optional Report_Show As Boolean = True)
            Table = _table
            Alignment = HorizontalAlignment.Center
            TextStyle = HTMLFontStyle.Bold
            TOCLevel = _TOCLevel
            TOCentry = TOC_Entry

            ' Table_Title1 defaults to Nothing, so when it is omitted Title1 falls back to the TOC
            ' entry; passing an empty string keeps Title1 blank instead.
            Title1 = If(Table_Title1, TOC_Entry)
            Title2 = Table_Title2
            Bottom_Line = Print_Bottom_Line
            PrintTitle = Print_Title
            ReportShow = Report_Show
        End Sub

        ''' <summary>
        ''' Wraps first-column descriptions longer than MaxLen onto extra rows, keeping every other
        ''' column aligned by inserting blank cells.
        ''' </summary>
        Public Sub FixLongDescriptions(Optional MaxLen As Integer = 25)

            ' AllDesc is a working copy of the first column that tracks the growing row count;
            ' every insert is mirrored into Cols(0).Row itself.
            Dim AllDesc = Cols(0).Row.ToListOfString

            ' With no descriptions there is nothing to wrap; the loop below needs at least one row
            ' because it only tests its exit condition after a pass.
            If AllDesc.Count = 0 Then Exit Sub

            '(Re)wrap any long descriptions.
            Dim i As Integer = 0
            ' Wrapping inserts rows, so the exit test re-reads the count each pass. With MaxLen
            ' 25, a 60-character description split into three pieces keeps piece 1 at row i and
            ' inserts pieces 2 and 3 at i+1 and i+2. It also inserts an empty string at those rows
            ' in every other non-empty column, then advances i by 3 to the next original row.
            Do
                If Len(AllDesc(i)) > MaxLen Then
                    Dim Sections As List(Of String) = Split_Into_List(AllDesc(i), MaxLen, " "c)
                    AllDesc(i) = Sections(0)
                    Cols(0).Row(i) = Sections(0)
                    For j = 1 To Sections.Count - 1
                        Dim NewIndex = i + j
                        If HasItems(AllDesc) Then AllDesc.Insert(NewIndex, Sections(j))
                        Cols(0).Row.Insert(NewIndex, Sections(j))
                        For c = 1 To Cols.Count - 1
                            ' Empty columns are skipped so they stay empty rather than gaining
                            ' blank rows.
                            If HasItems(Cols(c).Row) Then Cols(c).Row.Insert(NewIndex, "")
                        Next
                    Next
                    i += (Sections.Count - 1)
                End If
                i += 1
            Loop Until i = AllDesc.Count
        End Sub
        ''' <summary>
        ''' Deep-copies the table through DeepCloneObject, then patches the members handled
        ''' separately below.
        ''' </summary>
        Public Function Clone() As ClsTableData
            Dim Result = DeepCloneObject(Me)
            For i = 0 To Notes.Count - 1
                ' Each note's TextColor is copied from the original note at the same index.
                Result.Notes(i).TextColor = Notes(i).TextColor
            Next
            ' Table is NonSerialized; it is reassigned so the clone refers to the same source
            ' object as this table.
            Result.Table = Table 'Put back the table.

            Return Result
        End Function

#End Region

#Region " Sub Table Report "
        ''' <summary>
        ''' The table goes to the output collection only when ReportShow is on and it has a data
        ''' row. With Bottom_Line, a single row would be just the totals row, so at least two rows
        ''' are needed.
        ''' </summary>
        Public Shadows Function Output(Optional Units_Override As String = Nothing, Optional AddBlankLine As Boolean = True) As ClsOutput_Collection
            Dim Result As New ClsOutput_Collection
            If ReportShow AndAlso MaxRowCount() > If(Bottom_Line, 1, 0) Then Result.AddTable(Me, True)
            Return Result
        End Function

        Private Function MaxRowCount() As Integer
            ' Returns the length of the longest column. LINQ Max throws on an empty sequence, so
            ' callers need at least one column.
            Return Cols.Select(Function(x) x.Row.Count).Max
        End Function

        ''' <summary>
        ''' Justify values 0, 1 and 2 mean left, centre and right. For example, text width 5 centred
        ''' in a 10-wide column gives Convert.ToInt32(2.5) = 2 spaces on the left (round half to
        ''' even) and 3 on the right. Any other Justify value leaves the ByRef outputs as they were
        ''' passed in.
        ''' </summary>
        Private Sub Spaces_LeftRight(ColWidth As Integer, MaxColWidth As Integer, Justify As Integer, ByRef LeftSpaces As Integer, ByRef RightSpaces As Integer)
            Select Case Justify
                Case 0
                    'Left Justify
                    LeftSpaces = 0
                    RightSpaces = MaxColWidth - ColWidth
                Case 2
                    'Right Justify
                    LeftSpaces = MaxColWidth - ColWidth
                    RightSpaces = 0
                Case 1
                    'Center Justify
                    LeftSpaces = Convert.ToInt32((MaxColWidth - ColWidth) / 2)
                    RightSpaces = (MaxColWidth - ColWidth - LeftSpaces)
            End Select
            ' Text wider than its column would produce negative padding; clamping to 0 lets the
            ' cell simply run over its width.
            If LeftSpaces < 0 Then LeftSpaces = 0
            If RightSpaces < 0 Then RightSpaces = 0
        End Sub

        Private Sub Verify_Rows_Per_Col()
            ' Prepend(0) makes an empty collection yield 0 instead of throwing. Short columns are
            ' padded with the number 0, so padded cells render as formatted zeros, or as blanks in
            ' a totals row, rather than as Nothing.
            Dim MaxRowPerCol As Integer = Cols.Select(Function(x) x.Row.Count).Prepend(0).Max
            For c = 0 To Cols.Count - 1
                Dim Col = Cols(c)
                If Col.Row.Count < MaxRowPerCol Then
                    For r = Col.Row.Count + 1 To MaxRowPerCol
                        Col.Row.Add(0)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' The lowest bottom elevation among the argument and the source table decides shielding.
        ''' The default Double.MaxValue never wins the Min, so without an argument only Table's
        ''' elevations count; for example, two ranges with ElevBot 10 and 4 give 4.
        ''' </summary>
        Public Sub AddShieldedNote(Optional elevationBottom As Double = Double.MaxValue)
            Dim ElevList As New List(Of Double) From {elevationBottom}

            Dim RefElev = TryCast(Table, IEnumerable(Of IElevationRange))
            If HasItems(RefElev) Then ElevList.Add(RefElev.Min(Function(x) x.ElevBot))

            ' If Table is neither a range nor a collection of ranges, the minimum is just the
            ' argument.
            Dim ObjElev = TryCast(Table, IElevationRange)
            If ObjElev IsNot Nothing Then ElevList.Add(ObjElev.ElevBot)

            ' Header is read late-bound from Table; a Nothing Table or a Nothing Header falls back
            ' to the "Attachment(s)" label.
            Dim Desc As Object = Table?.Header
            If Desc Is Nothing Then Desc = "Attachment(s)"

            ' A note line is added only for a shielded elevation, with its text built by RefElevs
            ' from the label and the elevation.
            If RefElevs.Shielded(ElevList.Min) Then
                Notes.AddLine({RefElevs.ShieldNote(Desc, ElevList.Min)})
            End If
        End Sub

        Private Function TableContainsUnity() As Boolean
            ' A unity column is one whose unit name is listed in UnityNames; only these columns
            ' are graded.
            Return Cols.Any(Function(x) x.Units.Name.In(UnityNames))
        End Function

        Private Function UnityColumns() As IEnumerable(Of ClsTableCol)
            Return Cols.Where(Function(x) x.Units.Name.In(UnityNames))
        End Function

        ''' <summary>
        ''' NEUTRAL when no column is graded, FAIL as soon as any row fails, otherwise PASS. The
        ''' setter discards assigned values, so the result is always computed.
        ''' </summary>
        Public Overrides Property Result() As String
            Get
                If Not TableContainsUnity() Then Return "NEUTRAL"
                For R = 0 To MaxRowCount() - 1
                    If ResultRow(R) = "FAIL" Then Return "FAIL"
                Next
                Return "PASS"
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        ''' <summary>
        ''' Grades one row across the graded columns, and the first failing column decides. The
        ''' unit-name match is case sensitive. A Result-unit cell fails on the text "fail" in any
        ''' case, and plain unity fails above 1.0. PlusOrMinus10 fails outside 0.9 to 1.1 (1.12
        ''' fails, 0.95 passes), PlusOrMinus05 fails outside 0.95 to 1.05, and Difference fails
        ''' below 0. Unity columns with any other unit name never fail.
        ''' </summary>
        Private Function ResultRow(index As Integer) As String
            If Not TableContainsUnity() Then Return "NEUTRAL"
            For Each Col In UnityColumns()
                Select Case Col?.Units?.Name 'Case sensitive.
                    Case Unit.Result.Name
                        If Col.Row(index).ToLower = "FAIL".ToLower Then Return "FAIL"
                    Case Unit.Unity.Places3.Name, Unit.Unity.Scientific.Name, Unit.Unity.Places0.Name
                        If Extensions.ConvertToDouble(Col.Row(index)) > 1.0 Then Return "FAIL"
                    Case Unit.Unity.PlusOrMinus10.Name
                        Dim dbl = Extensions.ConvertToDouble(Col.Row(index))
                        If dbl > 1.1 Or dbl < 0.9 Then Return "FAIL"
                    Case Unit.Unity.PlusOrMinus05.Name
                        Dim dbl = Extensions.ConvertToDouble(Col.Row(index))
                        If dbl > 1.05 Or dbl < 0.95 Then Return "FAIL"
                    Case Unit.Unity.Difference.Name
                        If Extensions.ConvertToDouble(Col.Row(index)) < 0 Then Return "FAIL"
                End Select
            Next
            Return "PASS"
        End Function

        ''' <summary>
        ''' Builds a fixed-width text block 97 characters wide: header lines, a units line, an
        ''' optional dash rule and one line per row. It then writes these lines and the notes to the
        ''' RichTextBox. Formatted cell values are written back into the rows as strings, so a later
        ''' render sees strings rather than the original numbers or Parameters.
        ''' </summary>
        Public Overrides Sub RTBLineAdd(RTB As System.Windows.Controls.RichTextBox)
            Verify_Rows_Per_Col()
            Dim LColCount = Cols.Count
            Dim Tot_Col_Width = Cols.Tot_Col_Width

            ' Spare width is shared evenly between the gaps and clamped to between 1 and 10
            ' spaces. For example, a total column width of 72 over 4 columns gives (97-72)/3 =
            ' 8.33, rounded to 8.
            Dim LSpacesBetweenCols = Convert.ToInt32((97 - Tot_Col_Width) / (LColCount - 1))
            Dim LSpacesBetweenCollist As New List(Of Integer)
            Dim SectionString As New List(Of String)

            If LSpacesBetweenCols < 1 Then
                LSpacesBetweenCols = 1
            ElseIf LSpacesBetweenCols > 10 Then
                LSpacesBetweenCols = 10
            End If


            ' FudgeSpaces is the width that rounding left over; in the example, 97-72-24 = 1.
            Dim FudgeSpaces = 97 - Tot_Col_Width - (LSpacesBetweenCols * (LColCount - 1)) 'Add space here due to truncation.
            For I = 0 To LColCount - 2
                LSpacesBetweenCollist.Add(LSpacesBetweenCols)
            Next
            ' The last column gets no trailing gap.
            LSpacesBetweenCollist.Add(0)

            ' Leftover spaces go to gaps starting from the right; in the example the third gap
            ' becomes 9, and the loop stops once FudgeSpaces reaches 0.
            For I = LColCount - 2 To 0 Step -1
                LSpacesBetweenCollist(I) += 1 'For the last col widths.
                FudgeSpaces -= 1
                If FudgeSpaces = 0 Then Exit For
            Next

            Dim f = 0.0F 'Decimal place formatting to handle fractional spaces.

            'Calc Max Number of Headers...

            Dim MaxHdr As Integer = 0
            ' MaxHdr is the depth of the deepest non-blank header line across all columns;
            ' trailing blank entries do not count. Only columns with more entries than the current
            ' MaxHdr are scanned.
            For Each Col In Cols
                If Col.Hdr.Count > MaxHdr Then
                    For j = Col.Hdr.Count - 1 To 0 Step -1
                        If Col.Hdr(j) <> "" Then MaxHdr = j + 1 : Exit For
                    Next
                End If
            Next

            ' Shorter header lists are padded with empty strings in place, which also changes
            ' Col.Hdr for later renders.
            For Each Col In Cols
                If Col.Hdr.Count < MaxHdr Then
                    For i As Integer = Col.Hdr.Count To MaxHdr - 1
                        Col.Hdr.Add("")
                    Next
                End If
            Next

            ' One text line per header level: each cell is padded to its column's Max_Col_Width
            ' using the header justification and followed by its gap.
            For i As Integer = 0 To MaxHdr - 1
                Dim LSpaces As String = ""
                For LCol = 0 To Cols.Count - 1
                    Dim Col = Cols(LCol)
                    Dim MaxLen = Col.Max_Col_Width
                    Dim LSpaces1 As Integer = 0
                    Dim LSpaces2 As Integer = 0
                    Spaces_LeftRight(Col.Hdr(i).Length, MaxLen, Col.Justify_Hdr, LSpaces1, LSpaces2)
                    LSpaces += Space(LSpaces1) & Col.Hdr(i) & Space(LSpaces2) & Space(LSpacesBetweenCollist(LCol))
                Next

                If Print_Header Then SectionString.Add(LSpaces)
            Next

            'Print Units...
            Dim UnitsString As String = ""
            For LCol = 0 To Cols.Count - 1
                Dim Col = Cols(LCol)
                Dim MaxLen = Col.Max_Col_Width
                Dim LSpaces1 As Integer = 0
                Dim LSpaces2 As Integer = 0
                ' The units line uses the same padding and is added only when it contains
                ' non-blank text.
                Dim txt = Col.Unit_Format
                Spaces_LeftRight(txt.Length, MaxLen, Col.Justify_Hdr, LSpaces1, LSpaces2)
                UnitsString += Space(LSpaces1) & txt & Space(LSpaces2) & Space(LSpacesBetweenCollist(LCol))
            Next
            If IsNotBlank(UnitsString) AndAlso Print_Header Then SectionString.Add(UnitsString)


            'Print Header Line (Optional)..
            Dim HDrLine As String = ""
            ' The dash rule is also kept in HDrLine so the same rule can be repeated above the
            ' totals row.
            If HdrLine_Show Then
                Dim A1 As String = ""
                For LCol = 0 To Cols.Count - 1
                    Dim Col = Cols(LCol)
                    A1 += Dashes(Col.Max_Col_Width)
                    A1 += Space(LSpacesBetweenCollist(LCol))
                Next
                HDrLine = A1

                SectionString.Add(A1)
            End If

            Dim MaxRowIndex = MaxRowCount()
            For RowIndex As Integer = 0 To MaxRowIndex - 1
                Dim LSpaces As String = ""

                'adds the seperator line printed under the units
                If Bottom_Line And RowIndex = MaxRowIndex - 1 Then SectionString.Add(HDrLine)

                'Print Data lines...
                For LCol = 0 To Cols.Count - 1
                    ' Every column is read at the same index; Verify_Rows_Per_Col at the top
                    ' guarantees each column is long enough.
                    Dim Col = Cols(LCol)
                    ' Units_Output decides conversion: "ENGLISH" and "NONE" keep the stored value,
                    ' and anything else multiplies it by Metric_Per_English. RefElevs.Elev_Adj is
                    ' added before formatting. In a totals row, a converted value within 0.0001 of
                    ' zero prints "Total" in the first column and same-width spaces elsewhere.
                    Dim PlaceHolder As String = Col.Units_Output
                    Dim LSpaces1 As Integer = 0
                    Dim LSpaces2 As Integer = 0
                    Dim Value As String
                    If TypeOf Col.Row(RowIndex) Is String Then
                        Value = Col.Row(RowIndex).ToString
                    ElseIf Col.Row(RowIndex) Is Nothing Then
                        Value = " "
                    ElseIf TypeOf Col.Row(RowIndex) Is Parameter Then
                        Dim a As Double = If(PlaceHolder = "ENGLISH" Or PlaceHolder = "NONE", Col.Row(RowIndex).Value, Col.Row(RowIndex).Value * Col.Units.Metric_Per_English)
                        Value = Format(a + RefElevs.Elev_Adj, Col.Fixed_Format(Col.Units, PlaceHolder))
                        If Bottom_Line And RowIndex = MaxRowIndex - 1 And a.IsZero(0.0001) Then Value = If(LCol = 0, "Total", Space(Len(Value)))
                    Else
                        Dim a As Double = If(PlaceHolder = "ENGLISH" Or PlaceHolder = "NONE", Extensions.ConvertToDouble(Col.Row(RowIndex)), Extensions.ConvertToDouble(Col.Row(RowIndex)) * Col.Units.Metric_Per_English)
                        Value = Format(a + RefElevs.Elev_Adj, Col.Fixed_Format(Col.Units, PlaceHolder))
                        If Bottom_Line And RowIndex = MaxRowIndex - 1 And a.IsZero(0.0001) Then Value = If(LCol = 0, "Total", Space(Len(Value)))
                    End If

                    ' The formatted text replaces the stored value in the row.
                    Col.Row(RowIndex) = Value

                    Dim MaxWidth = Col.Max_Col_Width
                    Spaces_LeftRight(Value.Length, MaxWidth, Col.Justify_Num, LSpaces1, LSpaces2)

                    LSpaces += Space(LSpaces1) & Value & Space(LSpaces2) & Space(LSpacesBetweenCollist(LCol))
                    If f >= 1 Then 'Add fractional space.
                        LSpaces += Space(Convert.ToInt32(f))
                        f -= Int(f)
                    End If

                Next
                SectionString.Add(LSpaces)
            Next

            For Each line In SectionString
                RTB_Append_String(RTB, line)
            Next

            Notes.AddToRTB(RTB)

        End Sub

        ''' <summary>
        ''' Maps a row's grade to a text colour: red for FAIL, green for PASS and black for NEUTRAL.
        ''' </summary>
        Private Function RowColor(index As Integer) As Windows.Media.Color
            Select Case ResultRow(index)
                Case "FAIL"
                    Return Windows.Media.Colors.Red
                Case "PASS"
                    Return Windows.Media.Colors.Green
                Case Else
                    Return Windows.Media.Colors.Black
            End Select
        End Function

        ''' <summary>
        ''' Fits the table to the page width. The 876 figure is divided by the total characters,
        ''' counting one extra per column; the result is rounded down to a half point and clamped to
        ''' 6 to 8 pt. For example, width 100 in 5 columns gives floor(876/105*2)/2 = 8.0, and width
        ''' 140 in 6 columns gives 876/146 = 6.0.
        ''' </summary>
        Private Function GetFontSize() As Single
            Dim Tot_Col_Width = Cols.Tot_Col_Width
            Dim PageHoris As Integer = Cols.Count
            Dim CharHoris As Integer = Tot_Col_Width + PageHoris
            'Letter landscape = 876 pixels. Arial characters are ~ 0.6x as tall as wide.
            'HTML size 2 = 6.8pt Aria
            Dim Result = Math.Floor(((876 / CharHoris) * 2)) / 2
            Return Result.AtLeast(6).AtMost(8)
        End Function


        ''' <summary>
        ''' Shared CSS whose class names (Formatted, Footer, TableNotes, ParamDesc1Col,
        ''' ParamDesc2Col) must match those written by HTMLLineAdd and the note renderers.
        ''' </summary>
        Public Shared Function HTMLStyle() As String
            Return "
            /* Formatted Tables */
            table.Formatted {
                border-collapse: collapse;
                text-align: center;
                margin-left: auto;
                margin-right: auto;
                vertical-align: top;
                border-top:1px ridge Black;
                border-left:1px ridge #CCC;
                border-bottom:1px ridge Black !important;
            }

            table.Formatted th{
                padding: 5px;
                text-align: center;
                background: #F9F9F9;
                border-bottom:1px ridge Black;
                border-right:1px ridge #CCC;
            }

            table.Formatted td{
                margin: 0 !important;
                border-bottom:1px ridge #CCC;
                border-right:1px ridge #CCC;
            }

            table.Formatted tr.Footer{
                background: #F9F9F9;
                font-weight: bold;
                border-left:1px ridge #CCC;
                border-right:1px ridge #CCC;
            }

            table.Formatted tr.Footer td{
                border-right:0px ridge #DDD;
                padding-left: 5px;
                vertical-align: text-top;
            }

	        table.TableNotes{
                margin-left: auto;
                margin-right: auto;
                text-align: center;

                padding: 0px;
                border-collapse: collapse;
                border-inline-width: 0px;
                border: 0px solid white;
	        }

            table.TableNotes td{
                text-align: left;

            }

            table.TableNotes div.pre{
                display: inline-block;
                font-size: 7.5pt;
                font-style: italic;
            }

            tr.ParamDesc2Col td, tr.ParamDesc1Col td{
                word-break: break-all;
                vertical-align: top;
                font-size: 7.5pt;
                font-style: italic;
                min-height: 11px;
                margin: 0px;
                padding: 0px;
            }

            tr.ParamDesc1Col td:nth-child(1), tr.ParamDesc2Col td:nth-child(1), tr.ParamDesc2Col td:nth-child(4) {min-width: 20px;}
            tr.ParamDesc1Col td:nth-child(2), tr.ParamDesc2Col td:nth-child(2), tr.ParamDesc2Col td:nth-child(5) {width: 18px; text-Align: center;}
            tr.ParamDesc1Col td:nth-child(3), tr.ParamDesc2Col td:nth-child(3) {Padding-right: 5px; Padding-left: 5px;}
            tr.ParamDesc2Col td:nth-child(4) {
                border-left: solid 0.5px rgba(0,0,0,0.5);
                Padding-left: 5px;
            }
"
        End Function

        ''' <summary>
        ''' Emits an optional title, then a single header row and one table row per data row, then
        ''' the notes. Unlike the text renderer, it leaves the stored row values unchanged.
        ''' </summary>
        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As Text.StringBuilder)
            Verify_Rows_Per_Col()

            If PrintTitle Then
                SB_Header(Title1, Title2, htmlSB, HorizontalAlignment.Center, Nothing, 12.0F, HTMLFontStyle.Bold)
            End If

            htmlSB.Append("<br>")
            ' The size from GetFontSize is applied inline, so wide tables shrink.
            htmlSB.Append($"<table class='Formatted' align=""center"" Style='font-size:{GetFontSize()}pt;'>")

            htmlSB.Append("<tr>")

            ' maxHdr counts only non-blank headers, so blank padding lines added elsewhere do not
            ' add height.
            Dim maxHdr = Cols.Select(Function(item1) item1.Hdr.Where(Function(x) Not IsBlank(x)).Count).Prepend(0).Max

            For Each col In Cols
                Dim hdrs = col.Hdr.Where(Function(x) Not IsBlank(x))
                ' A column whose only non-blank header is "|" becomes a narrow grey separator with
                ' no units.
                If hdrs.Count = 1 AndAlso Regex.IsMatch(hdrs.First, "^\|$") Then
                    htmlSB.Append("<th Style='background:#BBB; padding: 1px;'></th>")
                Else

                    htmlSB.Append("<th>")
                    For Each item In hdrs
                        htmlSB.Append($"{item}<br>")
                    Next
                    ' Blank lines pad shorter headers so every units line sits at the same height.
                    htmlSB.Append("<br>".Repeat(maxHdr - hdrs.Count))
                    htmlSB.Append($"{col.Unit_Format}<br>")
                    htmlSB.Append("</th>")
                End If
            Next
            htmlSB.Append("</tr>")

            Dim MaxRowIndex = MaxRowCount()
            For RowIndex As Integer = 0 To MaxRowIndex - 1

                ' In a totals row, the Footer class applies the bold shaded style, and zero values
                ' become "Total" in the first column or empty elsewhere.
                Dim SpecialRow As Boolean = Bottom_Line And RowIndex = MaxRowIndex - 1

                htmlSB.Append($"<tr {If(SpecialRow, "class='Footer' ", "")}>")

                For Each LCol In Cols
                    Dim PlaceHolder As String = LCol.Units_Output
                    Dim Value As String
                    If TypeOf LCol.Row(RowIndex) Is String Then
                        Value = LCol.Row(RowIndex).ToString
                        If SpecialRow Then
                            ' Carriage returns in footer text become HTML line breaks.
                            Value = Value.Replace($"{vbCr}", "<br>")
                        End If
                    ElseIf LCol.Row(RowIndex) Is Nothing Then
                        Value = " "
                    ElseIf TypeOf LCol.Row(RowIndex) Is Parameter Then
                        ' Parameters flagged IsUnit supply their own formatted display; all others
                        ' go through the column's unit formatting.
                        If CType(LCol.Row(RowIndex), Parameter).IsUnit Then
                            Value = CType(LCol.Row(RowIndex), Parameter).DisplayValueFormatted
                        Else
                            Value = LCol.Units.SendStrToForm(LCol.Row(RowIndex).Value, PlaceHolder, False, LCol.Units.UseReferenceElevation, "", True)
                        End If

                        If SpecialRow And LCol.Row(RowIndex).Value = 0.0 Then
                            Value = If(LCol Is Cols.First, "Total", "")
                        End If
                    Else
                        Value = LCol.Units.SendStrToForm(LCol.Row(RowIndex), PlaceHolder, False, LCol.Units.UseReferenceElevation, "", True)
                        Try
                            ' Val parses the leading number of the raw value, so text with no
                            ' leading number counts as 0 here.
                            If SpecialRow And Val(LCol.Row(RowIndex)) = 0.0 Then
                                Value = If(LCol Is Cols.First, "Total", "")
                            End If
                        Catch ex As Exception
                            Stop
                        End Try
                    End If

                    ' Text colour comes from the row's grade, so every cell in a failing row is
                    ' red.
                    Dim cellColor = RowColor(RowIndex)
                    Dim textColor As String = $"color:rgb({cellColor.R}, {cellColor.G}, {cellColor.B});"

                    Dim rowAlignment = ""

                    Select Case LCol.Justify_Num
                        Case ClsTableCol.jNUM.Left
                            rowAlignment = "text-align:left;"
                        Case ClsTableCol.jNUM.Center
                            rowAlignment = "text-align:center;"
                        Case ClsTableCol.jNUM.Right
                            rowAlignment = "text-align:right;"
                    End Select

                    ' Cells made only of em dashes, or a single "|", are drawn as grey filler
                    ' cells instead of text.
                    If Regex.IsMatch(Value, "^\—+$") Or Regex.IsMatch(Value, "^\|$") Then
                        htmlSB.Append($"<td Style='background:#BBB; padding: 1px;'></td>")
                    Else
                        htmlSB.Append($"<td Style='{textColor}{rowAlignment}'>{Value}</td>")
                    End If
                Next
                htmlSB.Append("</tr>")

            Next

            htmlSB.Append($"</table></br>{System.Environment.NewLine}")

            Notes.AddToHTML(htmlSB)
        End Sub

        ''' <summary>
        ''' Writes the title or a blank paragraph, a sized MigraDoc table with a stacked header row
        ''' and one row per data row, then the notes.
        ''' </summary>
        Public Overrides Sub PDFLineAdd(document As MigraDoc.DocumentObjectModel.Document)
            If PrintTitle Then
                AddPDFHeader(document, Title1, Title2)
            Else 'add blank line
                document.LastSection.AddParagraph("")
            End If

            Dim LTable As New MigraDoc.DocumentObjectModel.Tables.Table
            LTable.Borders.Style = MigraDoc.DocumentObjectModel.BorderStyle.Single
            LTable.Rows.Alignment = MigraDoc.DocumentObjectModel.Tables.RowAlignment.Center

            Dim table_FontSize = GetFontSize()
            ' Widths are estimated in points: each character is about 0.6 of the font size wide,
            ' and each column gets about 1.1 font sizes of padding. Two totals are computed, one
            ' with the normal column widths and one with the small widths.
            Dim TotColWidth = Cols.Tot_Col_Width * table_FontSize * 0.6 + Cols.Count * 1.101388888888889 * table_FontSize
            Dim TotColWidthSmall = Cols.Tot_Col_Width_Small * table_FontSize * 0.6 + Cols.Count * 1.101388888888889 * table_FontSize

            Dim ColWidth As Double
            ' Separator columns are 2 points wide. If the normal widths fit within 576, each
            ' column uses its normal width. Otherwise, if the small widths fit, the columns that
            ' shrank share the leftover space equally; failing that, all columns use small widths
            ' with one font size of padding. At 8 pt, a 10-character column is 10*8*0.6 + 8*1.1014
            ' ≈ 56.8 points.
            For Each Col In Cols
                If Col.Hdr(0) = "|" Then
                    ColWidth = 2
                ElseIf TotColWidth <= 576 Then
                    ColWidth = Col.Max_Col_Width * table_FontSize * 0.6 + table_FontSize * 1.101388888888889
                ElseIf TotColWidthSmall < 576 Then
                    If Col.Max_Col_Width > Col.Max_Col_Width_Small Then
                        Dim fudge = 576 - TotColWidthSmall
                        Dim ColsTooBig = Cols.Where(Function(x) x.Max_Col_Width > x.Max_Col_Width_Small).Count
                        ColWidth = Col.Max_Col_Width_Small * table_FontSize * 0.6 + table_FontSize * 1.101388888888889 + fudge / ColsTooBig
                    Else
                        ColWidth = Col.Max_Col_Width_Small * table_FontSize * 0.6 + table_FontSize * 1.101388888888889
                    End If
                Else
                    ColWidth = Col.Max_Col_Width_Small * table_FontSize * 0.6 + table_FontSize
                End If

                LTable.AddColumn(ColWidth)
            Next

            Dim LMaxHeaderCount = Cols.Select(Function(x) x.PDFHeader.Count).Max

            Dim headerRow = LTable.AddRow()
            headerRow.Format.Alignment = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
            ' MigraDoc's four-double Color is CMYK: black at 2 gives the light header and footer
            ' shade, and 27 gives the darker separator shade.
            headerRow.Shading.Color = New MigraDoc.DocumentObjectModel.Color(0.0, 0.0, 0.0, 2.0)

            For LCol = 0 To Cols.Count - 1
                If Cols(LCol).Hdr(0) = "|" Then
                    headerRow.Cells(LCol).Shading.Color = New MigraDoc.DocumentObjectModel.Color(0.0, 0.0, 0.0, 27.0)
                Else
                    ' Header lines are stacked as separate paragraphs; "|" lines are skipped, and
                    ' empty paragraphs pad shorter headers so the units line up.
                    For Each txt In Cols(LCol).PDFHeader
                        If txt <> "|" Then
                            Dim para = MakeParagraph(txt.TrimEnd)
                            para.Format.Font.Size = table_FontSize
                            para.Format.Font.Name = "Courier New"
                            para.Format.Font.Bold = True
                            headerRow.Cells(LCol).Add(para)
                        End If
                    Next
                    If Cols(LCol).PDFHeader.Count < LMaxHeaderCount Then
                        For i As Integer = 1 To LMaxHeaderCount - Cols(LCol).PDFHeader.Count
                            headerRow.Cells(LCol).Add(MakeParagraph(""))
                        Next
                    End If

                    ' The units paragraph comes last in each header cell.
                    Dim units_para = MakeParagraph(Cols(LCol).Unit_Format)
                    units_para.Format.Font.Size = table_FontSize
                    units_para.Format.Font.Name = "Courier New"
                    units_para.Format.Font.Bold = True
                    headerRow.Cells(LCol).Add(units_para)
                End If

            Next


            ' The table object is attached before its rows are added, and rows added afterwards
            ' still appear because the section holds that same object.
            document.LastSection.Add(LTable)

            Dim LMaxRowCount = MaxRowCount()

            For LRow = 0 To LMaxRowCount - 1
                '# Adding a new row an creating a Row object at the same time.
                Dim DataRow = LTable.AddRow
                ' Row text colour follows the row's grade.
                Dim txtcolor = Me.PDFColor(RowColor(LRow))

                Dim rowIsBlank As Boolean = True

                For LCol = 0 To Cols.Count - 1
                    Dim Col = Cols(LCol)
                    Dim PlaceHolder = Col.Units_Output

                    Dim txt As String
                    ' This renderer does not pad columns, so an index past a column's end renders
                    ' as a blank.
                    If Not Col.Row.Count > LRow Then
                        txt = " "
                    ElseIf TypeOf Col.Row(LRow) Is String Then
                        txt = Col.Row(LRow).ToString.TrimEnd
                    ElseIf Col.Row(LRow) Is Nothing Then
                        txt = " "
                    ElseIf TypeOf Col.Row(LRow) Is Parameter Then
                        If CType(Col.Row(LRow), Parameter).IsUnit Then
                            txt = CType(Col.Row(LRow), Parameter).DisplayValueFormatted
                        Else
                            txt = Col.Units.SendStrToForm(Col.Row(LRow).Value, PlaceHolder, False, Col.Units.UseReferenceElevation, "", True)
                        End If
                        If Bottom_Line And LRow = LMaxRowCount - 1 And Col.Row(LRow).Value = 0.0 Then
                            txt = If(Col Is Cols.First, "Total", "")
                        End If
                    Else
                        txt = Col.Units.SendStrToForm(Col.Row(LRow), PlaceHolder, False, Col.Units.UseReferenceElevation, "", True)
                        If Bottom_Line And LRow = LMaxRowCount - 1 And Val(Col.Row(LRow)) = 0.0 Then
                            txt = If(Col Is Cols.First, "Total", "")
                        End If
                    End If


                    Dim LJ As MigraDoc.DocumentObjectModel.ParagraphAlignment = Nothing
                    Select Case Col.Justify_Num
                        Case ClsTableCol.jNUM.Left
                            LJ = MigraDoc.DocumentObjectModel.ParagraphAlignment.Left
                        Case ClsTableCol.jNUM.Center
                            LJ = MigraDoc.DocumentObjectModel.ParagraphAlignment.Center
                        Case ClsTableCol.jNUM.Right
                            LJ = MigraDoc.DocumentObjectModel.ParagraphAlignment.Right
                    End Select

                    ' Dash-only and "|" cells are shaded grey and left empty; any other cell marks
                    ' the row as not blank.
                    If Regex.IsMatch(txt, "^\—+$") Or  'Col Is a Dashline
                        Regex.IsMatch(txt, "^\|$") Then
                        DataRow.Cells(LCol).Shading.Color = New MigraDoc.DocumentObjectModel.Color(0.0, 0.0, 0.0, 27.0)
                    Else
                        rowIsBlank = False
                        Dim para = MakeParagraph(txt)
                        para.Format.Font.Size = table_FontSize
                        para.Format.Alignment = LJ
                        para.Format.Font.Bold = False
                        para.Format.Font.Name = "Courier New"
                        para.Format.Font.Color = txtcolor
                        ' Totals-row cells get the light header shade.
                        If Bottom_Line AndAlso LRow = LMaxRowCount - 1 Then
                            DataRow.Cells(LCol).Shading.Color = New MigraDoc.DocumentObjectModel.Color(0.0, 0.0, 0.0, 2.0)
                        End If
                        DataRow.Cells(LCol).Add(para)
                    End If
                Next

                'I dont like this, but it appears to fix null values.
                If rowIsBlank Then
                    ' A row made entirely of separator cells is dropped, and the row above it gets
                    ' a 1.5 pt bottom border instead, so a dash row acts as a rule.
                    LTable.Rows.RemoveObjectAt(LTable.Rows.Count - 1)
                    CType(LTable.Rows.Last, MigraDoc.DocumentObjectModel.Tables.Row).Borders.Bottom.Width = MigraDoc.DocumentObjectModel.Unit.FromPoint(1.5)
                End If

            Next
            Notes.AddToPDF(document)
        End Sub
        ''' <summary>
        ''' The batch text output writes nothing for tables.
        ''' </summary>
        Public Overrides Sub BatchLineAdd(textSB As Text.StringBuilder)

        End Sub

        ''' <summary>
        ''' Puts text into a cell, turning &lt;sup&gt; and &lt;sub&gt; tags into superscript and
        ''' subscript runs.
        ''' </summary>
        Private Sub ExcelFormat(cell As IXLCell, text As String, Optional bold As Boolean = False)
            ' The cell gets the text with tags removed, and the loop below re-walks the tagged
            ' text, formatting by position in the plain text. Positions line up only when
            ' StripHTML removes exactly the tags.
            Dim noTags = StripHTML(text)
            cell.Value = noTags

            Dim cellText = cell.GetRichText

            ' Keep track of start positions for super/sub segments
            Dim subSuperStack As Stack(Of XLFontVerticalTextAlignmentValues) = New Stack(Of XLFontVerticalTextAlignmentValues)()
            Dim startIndex As Integer = 0

            ' Process the rich text with super/sub tags
            Dim i = 0
            While i < text.Length
                If text.Substring(i).StartsWith("<sup>", StringComparison.CurrentCultureIgnoreCase) Then
                    subSuperStack.Push(XLFontVerticalTextAlignmentValues.Superscript)
                    i += "<sup>".Length
                ElseIf text.Substring(i).StartsWith("<sub>", StringComparison.CurrentCultureIgnoreCase) Then
                    subSuperStack.Push(XLFontVerticalTextAlignmentValues.Subscript)
                    i += "<sub>".Length
                ElseIf text.Substring(i).StartsWith("</sup>", StringComparison.CurrentCultureIgnoreCase) OrElse text.Substring(i).StartsWith("</sub>", StringComparison.CurrentCultureIgnoreCase) Then
                    If subSuperStack.Count > 0 Then
                        subSuperStack.Pop()
                    End If
                    ' Both closing tags are six characters long, so one length serves for either.
                    i += "</sup>".Length
                Else
                    ' Each plain character advances the plain-text position by one. For example,
                    ' "m<sup>2</sup>" gives cell text "m2", with "2" at position 1 set to
                    ' superscript.
                    Dim c As String = text(i)
                    Dim charCount = 1

                    If subSuperStack.Count > 0 Then
                        Dim alignment = subSuperStack.Peek()
                        cellText.Substring(startIndex, charCount).SetVerticalAlignment(alignment)
                    End If

                    startIndex += charCount
                    i += 1
                End If
            End While

            ' Bold applies to the whole cell text.
            If bold Then cellText.Bold = True
        End Sub

        ''' <summary>
        ''' Each table gets its own worksheet.
        ''' </summary>
        Public Overrides Sub ExcelLineAdd(ByVal workBook As XLWorkbook)
            Dim workSheet = ExcelNewWorksheet(workBook)
            ExcelBuildWorksheet(workSheet)
        End Sub


#Region " Builds New Worksheet. "
        Private Function ExcelNewWorksheet(ByVal workBook As XLWorkbook) As IXLWorksheet
            ' The name falls back from the TOC entry to Title1, Title2 and then "Table N".
            Dim W = TOCentry.Trim
            If IsBlank(W) Then W = Title1.Trim()
            If IsBlank(W) Then W = Title2.Trim()
            If IsBlank(W) Then W = $"Table {PDFMaker.WorkSheetCounter}"

            ' Characters Excel rejects in sheet names are removed, along with brackets, commas and
            ' #, and the result is cut to Excel's 31-character limit.
            W = W.Replace("[", "").Replace("]", "").Replace("*", "").Replace("/", "").Replace("\", "").Replace("?", "").Replace(":", "")
            W = W.Replace("(", "").Replace(")", "").Replace(",", "").Replace("#", "").Trim()
            If W.Length > 31 Then W = W.Substring(0, 31)
            ' A duplicate name gets the shared counter appended, trimmed first so the total stays
            ' within 31 characters; "Loads" with counter 4 becomes "Loads4". The counter rises on
            ' every call, even when no suffix was needed.
            If workBook.Worksheets.Contains(W) Then
                If (W.Length + PDFMaker.WorkSheetCounter.ToString().Length) > 31 Then W = W.Substring(0, 31 - PDFMaker.WorkSheetCounter.ToString().Length)

                W += PDFMaker.WorkSheetCounter.ToString
            End If
            PDFMaker.WorkSheetCounter += 1

            Return workBook.Worksheets.Add(W)
        End Function

        ''' <summary>
        ''' Lays the table out from column B: one row reserved for each non-blank title, then a
        ''' single header row, then one row per data row. Columns and the header rows are autosized,
        ''' and the titles are written in last.
        ''' </summary>
        Private Sub ExcelBuildWorksheet(workSheet As IXLWorksheet)

            '### sets the vairables for placing the text in this document
            '### This is the first collum
            Dim LColumnGridText = 2
            '### This is the first row
            Dim LRowGridText = 2
            '### Adds a row per textline in Titles
            If IsNotBlank(Title1) Then LRowGridText += 1
            If IsNotBlank(Title2) Then LRowGridText += 1

            Dim LRowStart = LRowGridText
            Dim LColumnStart = LColumnGridText

            ' Headers come from the PDFHeader lines; line breaks pad shorter headers so the units
            ' line sits at the same depth in every header cell.
            Dim LMaxHeaderCount = Cols.Select(Function(x) x.PDFHeader.Count).Max

            For Each Col In Cols
                Dim LCell = workSheet.Cell(CellName(LColumnGridText, LRowGridText))
                '### for added blank lines under a header
                Dim LFix As String = ""

                If Col.PDFHeader.Count < LMaxHeaderCount Then
                    LFix = vbCrLf.Repeat(LMaxHeaderCount - Col.PDFHeader.Count)
                End If

                Dim hdrtext = $"{String.Join(vbCrLf, Col.PDFHeader)}{LFix}{vbCrLf}{Col.Unit_Format}".Trim()
                ' A separator column's header cell is left empty but is still bordered and shaded.
                If hdrtext = "|" Then hdrtext = ""

                Try
                    ExcelFormat(LCell, hdrtext, True)
                Catch ex As Exception
                    ExcelFormat(LCell, hdrtext, True)
                End Try

                LCell.Style.Border.TopBorder = XLBorderStyleValues.Thin
                LCell.Style.Border.RightBorder = XLBorderStyleValues.Thin
                LCell.Style.Border.BottomBorder = XLBorderStyleValues.Thin
                LCell.Style.Border.LeftBorder = XLBorderStyleValues.Thin
                LCell.Style.Fill.BackgroundColor = XLColor.LightGray
                LCell.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top
                LCell.Style.Alignment.Horizontal = XLAlignmentHorizontalValues.Center

                LColumnGridText += 1
            Next
            ' Data rows start directly under the single header row.
            LRowGridText += 1


            '#### This adds all of the information in the data set to the cells
            '### Sets the starting text position the top left coner of the table
            LColumnGridText = 2
            ' Short columns are padded first, as the text and HTML output do, so every column has
            ' LRowCount rows here.
            Verify_Rows_Per_Col()
            '### loops through the calculated number of rows
            Dim LRowCount = MaxRowCount()
            Dim LJustify As XLAlignmentHorizontalValues
            For LR = 0 To LRowCount - 1
                For j = 0 To Cols.Count - 1
                    '# breaks out the table column
                    Dim LGridCell = workSheet.Cell(CellName(j + LColumnGridText, LR + LRowGridText))
                    Dim thisCol = Cols(j)
                    'Placing the text and value in the cell not formatted yet.
                    If thisCol.Row(LR) Is Nothing Then
                        LGridCell.Value = ""
                    ElseIf TypeOf thisCol.Row(LR) Is String AndAlso Not IsNumeric(thisCol.Row(LR).ToString) Then
                        If thisCol.Row(LR).ToString.TrimEnd = "|" Then
                            LGridCell.Value = " "
                            LGridCell.Style.Fill.BackgroundColor = XLColor.LightGray
                        Else
                            ExcelFormat(LGridCell, thisCol.Row(LR).ToString.TrimEnd, Bottom_Line And LR = LRowCount - 1)
                        End If

                    ElseIf TypeOf thisCol.Row(LR) Is Parameter Then
                        SetCell(LGridCell, thisCol.Row(LR).Value, thisCol, LR, LRowCount)
                    Else
                        SetCell(LGridCell, thisCol.Row(LR), thisCol, LR, LRowCount)
                    End If

                    'Setting the formatting of LGridCell.
                    LGridCell.Style.Border.TopBorder = XLBorderStyleValues.Thin
                    LGridCell.Style.Border.RightBorder = XLBorderStyleValues.Thin
                    LGridCell.Style.Border.BottomBorder = XLBorderStyleValues.Thin
                    LGridCell.Style.Border.LeftBorder = XLBorderStyleValues.Thin

                    ' Centre is the fallback when Justify_Num matches none of the cases.
                    LJustify = XLAlignmentHorizontalValues.Center
                    Select Case thisCol.Justify_Num
                        Case ClsTableCol.jNUM.Left
                            LJustify = XLAlignmentHorizontalValues.Left
                        Case ClsTableCol.jNUM.Center
                            LJustify = XLAlignmentHorizontalValues.Center
                        Case ClsTableCol.jNUM.Right
                            LJustify = XLAlignmentHorizontalValues.Right
                    End Select
                    LGridCell.Style.Alignment.Vertical = XLAlignmentVerticalValues.Top
                    LGridCell.Style.Alignment.Horizontal = LJustify

                    'Adds the outline to the box
                    If Bottom_Line And LR = LRowCount - 1 Then
                        LGridCell.Style.Fill.BackgroundColor = XLColor.LightGray
                        LGridCell.Style.Font.Bold = True
                    End If
                Next
            Next

            Dim LStartColumnAutoSize = LColumnStart
            ' Autosizes from the first table column through that column plus the count of
            ' non-separator columns, inclusive; autosize failures are ignored.
            For L = LStartColumnAutoSize To LStartColumnAutoSize + Cols.Where(Function(x) x.Hdr(0) <> "|").Count
                Try : workSheet.Column(L).AdjustToContents() : Catch ex As Exception : End Try
            Next

            ' LRowGridText now points at the first data row, so this autosizes the header row and
            ' the row after it.
            For i = LRowStart To LRowGridText
                Try : workSheet.Row(i).AdjustToContents() : Catch ex As Exception : End Try
            Next

            '#### Set the very top columns if there is any.
            Dim LRowText = 1
            ' Titles go in column B from row 1 down, above the header row that was pushed down to
            ' make room for them.
            If IsNotBlank(Title1) Then
                workSheet.Cell(CellName(2, LRowText)).Value = Title1
                workSheet.Cell(CellName(2, LRowText)).Style.Font.Bold = True
                LRowText += 1
            End If


            If IsNotBlank(Title2) Then
                workSheet.Cell(CellName(2, LRowText)).Value = Title2
                workSheet.Cell(CellName(2, LRowText)).Style.Font.Bold = True
            End If
        End Sub

        ''' <summary>
        ''' valueStart is the value to display, the Parameter's Value when the cell holds one, while
        ''' the zero test below re-reads the row directly. In a totals row, a zero becomes "Total"
        ''' in the first column and empty elsewhere.
        ''' </summary>
        Private Sub SetCell(cell As IXLCell, valueStart As Object, ColInst As ClsTableCol, RR As Integer, NumRows As Integer)
            '### Finding a value to test
            Dim value As Double = If(TypeOf ColInst.Row(RR) Is Parameter, CType(ColInst.Row(RR), Parameter).Value, Val(ColInst.Row(RR)))

            If Bottom_Line And RR = NumRows - 1 And value = 0.0 Then
                cell.Value = If(ColInst Is Cols.First, "Total", "")
            Else
                ' Other values are converted with the column's unit formatting. The result is
                ' stored as text for "True" or "False", as the text "NaN" for NaN, and otherwise
                ' as a number with a number format.
                Dim A = ColInst.Units.SendStrToForm(valueStart, ColInst.Units_Output, False, ColInst.Units.UseReferenceElevation, "", False)
                Try
                    If A = "True" OrElse A = "False" Then
                        cell.Value = A
                    Else
                        Dim B As Double = Extensions.ConvertToDouble(A)
                        If Double.IsNaN(B) Then
                            cell.Value = "NaN"
                        Else
                            cell.Value = B
                            ' Only "ENGLISH" selects EnglishFormat; "NONE" and every other value
                            ' use MetricFormat.
                            Dim numFormat = If(ColInst.Units_Output = "ENGLISH", ColInst.Units.EnglishFormat, ColInst.Units.MetricFormat)
                            Try
                                cell.Style.NumberFormat.Format = numFormat
                            Catch ex As Exception
                                Stop
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    cell.Value = A
                    Debugger.Break()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Builds an A1-style reference; column 2, row 5 gives "B5".
        ''' </summary>
        Private Function CellName(columnNumber As Integer, rowNumber As Integer) As String
            Return $"{GetExcelColumnName(columnNumber)}{rowNumber}"
        End Function

        ''' <summary>
        ''' Converts a 1-based column number to letters in bijective base 26. For 28, (27 Mod 26) =
        ''' 1 gives "B", then (28-1)/26 rounds to 1, which gives "A", so the result is "AB". Zero or
        ''' negative input returns an empty string.
        ''' </summary>
        Private Function GetExcelColumnName(columnNumber As Integer) As String
            Dim dividend As Integer = columnNumber
            Dim columnName As String = String.Empty
            Dim modulo As Integer

            While dividend > 0
                modulo = (dividend - 1) Mod 26
                columnName = Convert.ToChar(65 + modulo) & columnName
                dividend = CInt((dividend - modulo) / 26)
            End While

            Return columnName
        End Function

#End Region


        ''' <summary>
        ''' Adds a blank paragraph and then each note's own PDF output; PDFLineAdd itself uses
        ''' Notes.AddToPDF instead.
        ''' </summary>
        Private Sub PDFNotes(document As MigraDoc.DocumentObjectModel.Document)
            document.LastSection.AddParagraph()
            For Each txt In Notes
                txt.PDFLineAdd(document)
            Next
        End Sub
#End Region


    End Class
End Namespace
