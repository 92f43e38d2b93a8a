' Compares the numeric outputs of an old and a new output file and writes them as report tables.
' The constructor turns both output dictionaries into key-column line lists. Summary writes a
' header and the two file paths, then adds a section chosen by the application name. Each section
' asks SummaryGroup for key paths such as {"Weight"}. SummaryGroup recurses along the key columns
' and has DetailLevel build tables of description, old value, new value, percent difference and
' PASS/FAIL.
Imports System.Windows
Imports ZalsaDex.Reports.Add

<Serializable>
Partial Public Class BatchPostSummary
    Private ReadOnly OldCheckOuts As BatchPostCheckOutLineCol
    Private ReadOnly NewCheckOuts As BatchPostCheckOutLineCol
    Private ReadOnly OldVersionNumber As String
    Private ReadOnly NewVersionNumber As String
    ''' <summary>
    ''' Only Percentage is read here, as the PASS/FAIL threshold in Result.
    ''' </summary>
    Private ReadOnly BatchPost As BatchPost
    Private ReadOnly FileComparison As BatchPostFileEntry

    Public Sub New()
    End Sub

    Public Sub New(_FileComparison As BatchPostFileEntry, _BatchPost As BatchPost)
        BatchPost = _BatchPost
        FileComparison = _FileComparison
        OldCheckOuts = New BatchPostCheckOutLineCol(FileComparison.OldOutputDictionary)
        NewCheckOuts = New BatchPostCheckOutLineCol(FileComparison.NewOutputDictionary)
        OldVersionNumber = FileComparison.OldVersionNumber
        NewVersionNumber = FileComparison.NewVersionNumber
    End Sub

    ''' <summary>
    ''' If the application name matches neither section below, the result holds only the header, the
    ''' blank lines and the two file paths.
    ''' </summary>
    Public Function Summary() As ClsOutput_Collection
        Dim HdrText = $"{Valretro_ApplicationInfo.AppInfo.Name} Comparison"
        Dim output As New ClsOutput_Collection
        output.AddHdr(0, HdrText, HdrText, $"{FileComparison.OldVersionNumber} vs {FileComparison.NewVersionNumber}",
                      "NEUTRAL", HorizontalAlignment.Center,
                      DefaultFontSize:=12, DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
        output.AddBlank()
        output.AddLine($"OLD File: {FileComparison.OldFile.FullName}")
        output.AddLine($"NEW File: {FileComparison.NewFile.FullName}")
        output.AddBlank()
        ' Lower-casing makes the name test case-insensitive; the mecastack test runs first, so a
        ' name containing both strings gets only that section.
        If Valretro_ApplicationInfo.AppInfo.Name.ToLower.Contains("mecastack") Then
            output.Add(ValretroStack)
        ElseIf Valretro_ApplicationInfo.AppInfo.Name.ToLower.Contains("zalsafen") Then
            output.Add(ZalsaFen)
        End If
        Return output.With
    End Function

    ''' <summary>
    ''' Headers are added unconditionally, but a SummaryGroup whose key path is missing from either
    ''' file adds nothing, so a header can stand over no table.
    ''' </summary>
    Private Function ValretroStack() As ClsOutput_Collection
        Dim Summary As New ClsOutput_Collection
        'SingleList values
        Summary.Add(SummaryGroup(0, {"Weight"}, 2, Unit.Weight.Lb_Kg.Places0, False))
        Summary.Add(SummaryGroup(0, {"COG"}, 2, Unit.Length.Ft_m_3places, False))

        Summary.AddHdr(0, "Summation of Forces", "Summation of Forces", "", "NEUTRAL", HorizontalAlignment.Center, DefaultFontSize:=12, DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
        Summary.Add(SummaryGroup(1, {"Summation Fx"}, 1, Unit.Force.Kip_KN, False))
        Summary.Add(SummaryGroup(1, {"Summation Fy"}, 1, Unit.Force.Kip_KN, False))
        Summary.Add(SummaryGroup(1, {"Summation Fz"}, 1, Unit.Force.Kip_KN, False))

        Summary.AddHdr(0, "Frequencies", "Frequencies", "", "NEUTRAL", HorizontalAlignment.Center, DefaultFontSize:=12, DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
        ' Mode numbers 1 to 10 are probed as they stand; a mode absent from either file simply
        ' yields no table.
        For i = 1 To 10
            Summary.Add(SummaryGroup(1, {$"Freq Mode # {i.ToString.Trim}"}, 1, Unit.Dynamic.Hz, True))
        Next

        Summary.AddHdr(0, "Vortex Shedding", "Vortex Shedding", "", "NEUTRAL", HorizontalAlignment.Center, DefaultFontSize:=12, DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
        For i = 1 To 10
            Summary.Add(SummaryGroup(1, {"Vortex", $"Mode{i.ToString.Trim}"}, 3, Unit.None.Places3, True))
        Next

        Summary.AddHdr(0, "Structural Flanges", "Structural Flanges", "", "NEUTRAL", HorizontalAlignment.Center, DefaultFontSize:=12, DefaultHTMLFontStyle:=HTMLFontStyle.Bold)
        For i = 1 To 10
            Summary.Add(SummaryGroup(1, {$"StrucFlg # {i.ToString.Trim}"}, 1, Unit.None.Places4, True))
        Next

        Return Summary.With
    End Function

    Private Function ZalsaFen() As ClsOutput_Collection
        Dim Summary As New ClsOutput_Collection
        'SingleList values
        Summary.Add(SummaryGroup(0, {"MWFRS"}, 2, Unit.WindPress.Psf_Pa, False))

        Return Summary
    End Function

    ''' <summary>
    ''' Emits one table for Keys, then, while Keys has fewer columns than GroupLevels, one nested
    ''' group one TOC level deeper for each distinct next-column key found in either file. For
    ''' example, {"Weight"} with 2 gives a Weight table plus one table per sub-key, and {"Summation
    ''' Fx"} with 1 gives a single table.
    ''' </summary>
    Private Function SummaryGroup(TOCLevel As Integer, Keys As IEnumerable(Of String), GroupLevels As Integer, ValueUnit As ClsUnit, Sort As Boolean) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim OldComparison = OldCheckOuts.Filtered(Keys)
        Dim NewComparison = NewCheckOuts.Filtered(Keys)
        ' A key path must exist in both files; otherwise this group and all its nested groups are
        ' skipped.
        If Not OldComparison.HasItems OrElse Not NewComparison.HasItems Then Return Output
        Dim OldDescriptions = OldComparison.UniqueKeysNextColumn(Keys.Last)
        Dim NewDescriptions = NewComparison.UniqueKeysNextColumn(Keys.Last)
        Dim Descriptions = OldDescriptions.Concat(NewDescriptions).Distinct
        Output.Add(DetailLevel(TOCLevel, ValueUnit, Keys, GroupLevels, Sort))
        If Keys.Count < GroupLevels Then
            For Each subs In Descriptions
                Output.Add(SummaryGroup(TOCLevel + 1, Keys.Concat({subs}), GroupLevels, ValueUnit, Sort))
            Next
        End If
        Return Output
    End Function

    ''' <summary>
    ''' Rows are the union of next-column descriptions from both files, proper-cased and, when Sort
    ''' is set, ordered alphabetically. Each row's value is looked up by that description, giving
    ''' 0.0 where a file has no matching line.
    ''' </summary>
    Private Function DetailLevel(TOCLevel As Integer, ValueUnit As ClsUnit, Keys As IEnumerable(Of String), GroupLevels As Integer, Sort As Boolean) As ClsOutput_Collection
        ' With GroupLevels + 1, key columns after index GroupLevels are pipe-joined into that
        ' index. The join rewrites the Keys of the lines held in OldCheckOuts and NewCheckOuts, so
        ' later filters see the joined keys.
        Dim OldComparison = OldCheckOuts.Filtered(Keys, GroupLevels + 1)
        Dim NewComparison = NewCheckOuts.Filtered(Keys, GroupLevels + 1)
        Dim OldDescriptions = OldComparison.UniqueKeysNextColumn(Keys.Last)
        Dim NewDescriptions = NewComparison.UniqueKeysNextColumn(Keys.Last)
        Dim Descriptions = OldDescriptions.Concat(NewDescriptions).Distinct.Select(Function(str) StrConv(str, VbStrConv.ProperCase))
        If Sort Then Descriptions = Descriptions.OrderBy(Function(subs) subs)

        ' The description column sits just after the last filter key, as found in the first old
        ' line; the new values are read at the same index, so both files must share that key
        ' layout.
        Dim ValuesIndex = OldComparison.ColumnIndex(Keys.Last) + 1
        Dim OldValues = OldComparison.ListValuesDoubles(ValuesIndex, Descriptions)
        Dim NewValues = NewComparison.ListValuesDoubles(ValuesIndex, Descriptions)
        Dim ResultListValues = Result(OldValues, NewValues)

        Dim Table As New ClsTableData(Me, TOCLevel, $"{String.Join(": ", Keys.Select(Function(str) StrConv(str, VbStrConv.ProperCase)))}")
        Table.Cols.AddStrings(Descriptions, "Description")
        Table.Cols.AddDouble($"{OldVersionNumber}", "Value", ValueUnit, OldValues)
        Table.Cols.AddDouble($"{NewVersionNumber}", "Value", ValueUnit, NewValues)
        Table.Cols.AddDouble("Difference", "", Unit.Percentage, ResultListValues.Item1)
        Table.Cols.AddResults(ResultListValues.Item2, "Result")

        Return Table.Output
    End Function

    ''' <summary>
    ''' For each row, pairs the PercentDifference result with PASS when it is at most
    ''' BatchPost.Percentage and FAIL otherwise. DetailLevel builds both lists from the same
    ''' descriptions, so their counts match there.
    ''' </summary>
    Private Function Result(OldValues As List(Of Double), NewValues As List(Of Double)) As Tuple(Of List(Of Double), List(Of String))
        If OldValues.Count <> NewValues.Count Then
            ValretroBox.Show("There is a problem because these lists should have the same count.", "Error")
            Return Nothing
        End If

        Dim PercentDList As New List(Of Double)
        Dim ResultString As New List(Of String)

        For ind = 0 To OldValues.Count - 1
            Dim PercentD = PercentDifference(OldValues(ind), NewValues(ind))
            PercentDList.Add(PercentD)
            If PercentD.IsLessThanOrEqual(BatchPost.Percentage) Then
                ResultString.Add("PASS")
            Else
                ResultString.Add("FAIL")
            End If
        Next

        Return Tuple.Create(PercentDList, ResultString)
    End Function

End Class
