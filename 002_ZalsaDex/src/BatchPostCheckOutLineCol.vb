''' <summary>
''' Builds a list of numeric output entries from a key-to-value dictionary, skipping non-numeric
''' values and padding every line's key array with empty strings to the longest length so columns
''' line up by index. Filtered keeps lines whose leading key columns match the filter keys,
''' optionally joining extra columns past GroupLevel on the same line objects rather than copies,
''' and re-pads the result. ColumnIndex finds a key's position in the first line only.
''' UniqueKeysNextColumn and ListValuesDoubles read the following column, giving distinct
''' descriptions and, per description, the first matching line's value as a Double, or 0.0 when none
''' matches.
''' </summary>
<Serializable>
Public Class BatchPostCheckOutLineCol
    Inherits List(Of BatchPostCheckOutLine)
    Public Sub New()
    End Sub
    Public Sub New(fileDictionary As Dictionary(Of String, Object))
        For Each kvp In fileDictionary
            If Not IsNumeric(kvp.Value) Then Continue For
            Me.Add(New BatchPostCheckOutLine(kvp.Key, kvp.Value))
        Next
        MakeKeyCountMatch()
    End Sub

    Private Sub MakeKeyCountMatch()
        If Not Me.HasItems Then Exit Sub
        Dim MaxInd = Me.Max(Function(line) line.Keys.Count)
        For Each line In Me
            Dim ExtraKeyCount = MaxInd - line.Keys.Count
            If ExtraKeyCount > 0 Then
                Dim newKeyArray(MaxInd - 1) As String
                Array.Copy(line.Keys, newKeyArray, line.Keys.Length)
                For ind = line.Keys.Length To MaxInd - 1
                    newKeyArray(ind) = ""
                Next
                line.Keys = newKeyArray
            End If
        Next
    End Sub

    Public Function Filtered(filterKeys As IEnumerable(Of String), Optional GroupLevel As Integer = 0) As BatchPostCheckOutLineCol
        Dim FilteredLines As New BatchPostCheckOutLineCol
        For Each line In Me
            Dim lineHasMatchingKeys As Boolean = True
            For ind = 0 To filterKeys.Count - 1
                If Not line.Keys(ind).IsEqual(filterKeys(ind)) Then
                    lineHasMatchingKeys = False
                    Exit For
                End If
            Next
            If Not lineHasMatchingKeys Then Continue For
            If GroupLevel > 0 Then line.JoinExtraKeys(GroupLevel)
            FilteredLines.Add(line)
        Next
        FilteredLines.MakeKeyCountMatch()
        Return FilteredLines
    End Function
    Public Function UniqueKeysAt(index As Integer) As IEnumerable(Of String)
        Return Me.Select(Function(checkOut) checkOut.Keys(index)).Distinct
    End Function
    Public Function UniqueKeysNextColumn(CurrentColumnKey As String) As IEnumerable(Of String)
        If Not Me.HasItems Then Return New List(Of String)
        Return UniqueKeysAt(ColumnIndex(CurrentColumnKey) + 1)
    End Function
    Public Function ColumnIndex(ColumnKey As String) As Integer
        If Not Me.HasItems Then Return -1
        Dim DataStartIndex = -1
        With Me(0)
            For Each checkOutKey In .Keys
                If checkOutKey.IsEqual(ColumnKey) Then
                    DataStartIndex = Array.IndexOf(.Keys, checkOutKey)
                    Exit For
                End If
            Next
        End With
        Return DataStartIndex

    End Function

    Public Function ListValuesDoubles(KeyIndex As Integer, KeyValues As IEnumerable(Of String)) As List(Of Double)
        Return KeyValues.Select(Function(key)
                                    Dim line = Me.FirstOrDefault(Function(co) co.Keys(KeyIndex).IsEqual(key))
                                    Return If(line IsNot Nothing, Convert.ToDouble(line.Value), 0.0)
                                End Function).ToList
    End Function

End Class
