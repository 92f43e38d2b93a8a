' Reads and writes settings files made of lines in the form "name",value, using one module-wide
' mode flag, ReadOrWrite, and shared buffers. ReadFile loads every line into FileIOList and a
' name-to-value map in FileIODictionary. In read mode the LineIO overloads take values from that
' map, and in write mode they append formatted lines to FileIOWriterList, which FileIOWriter then
' saves. ListIO and FileIOCollection build on LineIO to store lists as a count entry followed by
' indexed entries, and the extraction helpers trim and shift elevation lists before they are
' written. ReadOrWrite must be set before any LineIO-based call, and FileIOWriterList must be
' filled before FileIOWriter is called.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Public Module ValretroFileIO

    ''' <summary>
    ''' One name/value pair for UpdateFileIO. Value is formatted by LineIOWrite, so strings end up
    ''' quoted and numbers are written in en-US format.
    ''' </summary>
    Public Class ClsFileFindReplace
        Property Variable As String
        Property Value As Object

        Sub New(_Variable As String, _Value As Object)
            Variable = _Variable
            Value = _Value
        End Sub
    End Class

    Public Class ClsFileFindReplace_Collection
        Inherits List(Of ClsFileFindReplace)

        Sub New()
        End Sub

        Overloads Sub Add(Variable As String, Value As Object)
            MyBase.Add(New ClsFileFindReplace(Variable, Value))
        End Sub

        ''' <summary>
        ''' Rewrites the file in place, replacing each line whose first field matches a stored
        ''' Variable. The comparison ignores case and quotes. Unmatched lines are copied unchanged.
        ''' An empty collection leaves the file untouched.
        ''' </summary>
        Sub UpdateFileIO(FilePath As String)
            If Me.Count = 0 Then Exit Sub

            Dim firstExtension As String = IO.Path.GetExtension(FilePath).ToUpper
            Dim ReplaceExtension As String = ".TMP"
            ' Switching to .TEM when the source already ends in .TMP keeps the temp path from
            ' being the file being read.
            If ReplaceExtension = firstExtension Then ReplaceExtension = ".TEM"

            Dim tempFilePath As String = IO.Path.ChangeExtension(FilePath, ReplaceExtension)

            Using SR As New StreamReader(FilePath), SW As New StreamWriter(tempFilePath)

                ReadOrWrite = "WRITE"
                SR.DiscardBufferedData()
                SR.BaseStream.Seek(0, SeekOrigin.Begin)
                'Transfer File
                While Not SR.EndOfStream
                    Dim Line As String = SR.ReadLine
                    ' Only the text before the first comma is used as the key. If two entries
                    ' share a name, each writes its own line in place of the one line.
                    Dim splitLine As String() = Split(Line, ",")
                    Dim Variable As String
                    Variable = splitLine(0).Replace("""", "")
                    Dim FindReplaceFound As Boolean = False
                    Dim itmFindReplace As ClsFileFindReplace
                    For Index As Integer = 0 To Me.Count - 1
                        itmFindReplace = Me(Index)
                        With itmFindReplace
                            Dim FindVariable As String = .Variable
                            Dim FindValue As Object = .Value
                            If UCase(FindVariable) = UCase(Variable) Then
                                ' A matched line is replaced by the new one. LineIO runs in write mode
                                ' and adds its text to FileIOWriterList, from where it is moved to the
                                ' temp file. ReadOrWrite stays "WRITE" after this method returns.
                                LineIO(FindVariable, FindValue, FindValue)
                                SW.WriteLine(FileIOWriterList.Last) : FileIOWriterList.RemoveAt(FileIOWriterList.Count - 1)
                                FindReplaceFound = True
                            End If
                        End With
                    Next
                    If Not FindReplaceFound Then
                        SW.WriteLine(Line)
                    End If
                End While
            End Using
            ' The original is kept as .BAK, and any older .BAK is deleted first, because File.Move
            ' will not overwrite. The temp file then takes the original name.
            Dim FileNameBAK As String = IO.Path.ChangeExtension(FilePath, ".BAK")
            If IO.File.Exists(FileNameBAK) Then IO.File.Delete(FileNameBAK)
            IO.File.Move(FilePath, FileNameBAK)
            IO.File.Move(tempFilePath, FilePath)
        End Sub
    End Class

    ''' <summary>
    ''' Stores a list as "&lt;prefix&gt;_Count" followed by "&lt;prefix&gt;_Item_0",
    ''' "&lt;prefix&gt;_Item_1" and so on. For example, "Loads" with {1.5, 2} writes
    ''' "Loads_Count",2, then "Loads_Item_0",1.5, then "Loads_Item_1",2.
    ''' </summary>
    Public Sub ListIO(prefix As String, ByRef AL As List(Of Double))

        If AL Is Nothing Then AL = New List(Of Double)

        ' Only "WRITE" writes here; any other mode value reads.
        If ReadOrWrite = "WRITE" Then 'Item(index)

            Dim cnt_Prefix As String = prefix & "_Count"
            Dim cnt_Ref As Integer = AL.Count
            LineIO(cnt_Prefix, cnt_Ref, 0)

            For Index As Integer = 0 To AL.Count - 1
                Dim item_Prefix As String = prefix & $"_Item_{Index}"
                Dim item_Ref As Double = AL(Index) : LineIO(item_Prefix, item_Ref, 0.0#) : AL(Index) = item_Ref
            Next
        Else
            ' On read the list is rebuilt from scratch, so a missing count entry, which defaults
            ' to 0, leaves it empty, and each missing item defaults to 0.
            AL.Clear()

            Dim Cnt As Integer = 0 : LineIO(prefix & "_Count", Cnt, 0)

            For Index As Integer = 0 To Cnt - 1
                Const DefaultItem As Double = 0.0#
                Dim item As Double = DefaultItem : LineIO(prefix & $"_Item_{Index}", item, DefaultItem)
                AL.Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the Double overload. Missing items read back as empty strings.
    ''' </summary>
    Public Sub ListIO(prefix As String, ByRef AL As List(Of String))

        If AL Is Nothing Then AL = New List(Of String)

        If ReadOrWrite = "WRITE" Then 'Item(index)

            Dim cnt_Prefix As String = prefix & "_Count"
            Dim cnt_Ref As Integer = AL.Count
            LineIO(cnt_Prefix, cnt_Ref, 0)

            For Index As Integer = 0 To AL.Count - 1
                Dim item_Prefix As String = prefix & $"_Item_{Index}"
                Dim item_Ref As String = AL(Index) : LineIO(item_Prefix, item_Ref, "") : AL(Index) = item_Ref
            Next
        Else
            AL.Clear()

            Dim Cnt As Integer = 0 : LineIO(prefix & "_Count", Cnt, 0)

            For Index As Integer = 0 To Cnt - 1
                Const DefaultItem As String = ""
                Dim item As String = DefaultItem : LineIO(prefix & $"_Item_{Index}", item, DefaultItem)
                AL.Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes one pair of enclosing double quotes when the text both starts and ends with one,
    ''' then trims. For example, a quoted " a " becomes "a".
    ''' </summary>
    Public Function StripQuotesEnds(temp As String) As String
        Return If(Left(temp, 1) = """" And Right(temp, 1) = """", Mid(temp, 2, Len(temp) - 2), temp).Trim
    End Function

    ''' <summary>
    ''' Implemented by types that store themselves through LineIO calls under the prefix they are
    ''' given.
    ''' </summary>
    Public Interface IFileIO
        Sub FileIO(prefix As String)
    End Interface

    ''' <summary>
    ''' Only "READ" reads here; any other mode value writes. The count key is prefix &amp;
    ''' countTitle, with no separator. Each item gets prefix, its number and separator as its
    ''' prefix. For example, prefix "Pile" with startNum 1 uses "PileCount", "Pile1_", "Pile2_".
    ''' </summary>
    Public Sub FileIOCollection(Of T As {New, IFileIO})(list As IList(Of T),
                                                        prefix As String,
                               Optional countTitle As String = "Count",
                               Optional separator As String = "_",
                               Optional startNum As Integer = 0)

        If ReadOrWrite = "READ" Then
            FileIOCollectionRead(list, prefix, countTitle, separator, startNum)
        Else
            FileIOCollectionWrite(list, prefix, countTitle, separator, startNum)
        End If

    End Sub

    Private Sub FileIOCollectionRead(Of T As {New, IFileIO})(list As IList(Of T),
                                                             prefix As String,
                                                             Optional countTitle As String = "Count",
                                                             Optional separator As String = "_",
                                                             Optional startNum As Integer = 0)
        'Read File Procedure
        If ReadOrWrite <> "READ" Then Exit Sub

        list.Clear()

        ' Reading clears the list and creates one new T for each counted entry, so the item order
        ' follows the stored numbers.
        Dim Cnt As Integer = 0 : LineIO(prefix & countTitle, Cnt, 0)

        For Index As Integer = 0 To Cnt - 1
            Dim temp As New T
            temp.FileIO($"{prefix}{Index + startNum}{separator}")
            list.Add(temp)
        Next
    End Sub

    Private Sub FileIOCollectionWrite(Of T As {New, IFileIO})(list As IList(Of T),
                                                             prefix As String,
                                                             Optional countTitle As String = "Count",
                                                             Optional separator As String = "_",
                                                             Optional startNum As Integer = 0)
        'Write File Procedure
        If ReadOrWrite <> "WRITE" Then Exit Sub

        ' The written count is the list size at the time of the call. Items are written in list
        ' order, numbered from startNum.
        Dim Cnt As Integer = list.Count : LineIO(prefix & countTitle, Cnt, 0)
        For Index As Integer = 0 To list.Count - 1
            list(Index).FileIO($"{prefix}{Index + startNum}{separator}")
        Next

    End Sub

    ''' <summary>
    ''' Runs only when LiftExtraction.Extract is set and the mode is "WRITE". It edits the list
    ''' itself, so the items held in memory change as well as the output.
    ''' </summary>
    Public Sub FileIOExtractionRangeDouble(Of T As IElevationRange)(list As IList(Of T))
        If Not LiftExtraction.Extract OrElse ReadOrWrite <> "WRITE" Then
            Exit Sub
        End If

        Dim removeList As New List(Of T)

        Dim tempBreakOuts As List(Of BreakPoint) = BreakPoint.ListBreakPoints

        For Index As Integer = 0 To list.Count - 1
            Dim itm = list(Index)
            Dim newTopElev As Double = itm.TopElev
            Dim newElevBot As Double = itm.ElevBot
            ' An end that ElevMatch pairs with Top or Bottom is snapped to that exact value, so
            ' the boundary tests below see it as equal.
            If ElevMatch(newTopElev, LiftExtraction.Top) Then
                newTopElev = LiftExtraction.Top
            ElseIf ElevMatch(newTopElev, LiftExtraction.Bottom) Then
                newTopElev = LiftExtraction.Bottom
            End If
            If ElevMatch(newElevBot, LiftExtraction.Top) Then
                newElevBot = LiftExtraction.Top
            ElseIf ElevMatch(newElevBot, LiftExtraction.Bottom) Then
                newElevBot = LiftExtraction.Bottom
            End If
            ' Ranges that lie wholly at or above Top, or wholly below Bottom, are removed. Kept
            ' ranges are clipped to [Bottom, Top] and shifted so Bottom becomes 0. For example,
            ' with Top 20 and Bottom 5, a range from 25 down to 10 becomes 15 down to 5, and a
            ' bottom of 3 becomes 0.
            If newElevBot >= LiftExtraction.Top OrElse newTopElev < LiftExtraction.Bottom Then
                removeList.Add(itm)
            Else
                'Set value down
                itm.ElevBot = If(newElevBot <= LiftExtraction.Bottom, 0, itm.ElevBot - LiftExtraction.Bottom)
                itm.TopElev = If(newTopElev >= LiftExtraction.Top, LiftExtraction.Top - LiftExtraction.Bottom, itm.TopElev - LiftExtraction.Bottom)

            End If
        Next
        For Each itRemove In removeList
            list.Remove(itRemove)
        Next
    End Sub
    ''' <summary>
    ''' Treats each item as the top of a band that runs down to the next item's elevation, with 0
    ''' after the last item. It follows the same Extract and "WRITE" gate as the range version and
    ''' also edits the list in place.
    ''' </summary>
    Public Sub FileIOExtractionRangeSingle(Of T As IElevation)(list As IList(Of T))
        If Not LiftExtraction.Extract OrElse ReadOrWrite <> "WRITE" Then
            Exit Sub
        End If

        Dim removeList As New List(Of T)

        For Index As Integer = 0 To list.Count - 1
            Dim itm = list(Index)
            Dim newElevation As Double = itm.Elevation
            Dim newNextElevation As Double = If(Index < list.Count - 1, list(Index + 1).Elevation, 0)
            If ElevMatch(newElevation, LiftExtraction.Top) Then
                newElevation = LiftExtraction.Top
            ElseIf ElevMatch(newElevation, LiftExtraction.Bottom) Then
                newElevation = LiftExtraction.Bottom
            End If
            If ElevMatch(newNextElevation, LiftExtraction.Top) Then
                newNextElevation = LiftExtraction.Top
            ElseIf ElevMatch(newNextElevation, LiftExtraction.Bottom) Then
                newNextElevation = LiftExtraction.Bottom
            End If
            ' The item at or above Top whose next item falls below Top becomes the capped top, Top
            ' - Bottom. Items in (Bottom, Top] that lie above their next item are shifted down,
            ' and all others are removed. For example, with Top 20 and Bottom 5, the list 30, 25,
            ' 15, 8, 2 becomes 15, 10, 3.
            If newElevation >= LiftExtraction.Top AndAlso newNextElevation < LiftExtraction.Top Then
                itm.Elevation = LiftExtraction.Top - LiftExtraction.Bottom
            ElseIf newElevation <= LiftExtraction.Top AndAlso newElevation > LiftExtraction.Bottom AndAlso newElevation > newNextElevation Then
                'Set value down
                itm.Elevation = newElevation - LiftExtraction.Bottom
            Else
                removeList.Add(itm)
            End If
        Next
        ' If every item would be removed, the first one is kept, so a non-empty list never ends up
        ' empty.
        If removeList.HasItems AndAlso removeList.Count = list.Count Then
            removeList.RemoveAt(0)
        End If
        For Each itRemove In removeList
            list.Remove(itRemove)
        Next
    End Sub
    ''' <summary>
    ''' Keeps only elevations inside [Bottom, Top], shifted down by Bottom. With Top 20 and Bottom
    ''' 5, 12 becomes 7, 5 becomes 0, and 21 is removed. It checks Extract only, not the read/write
    ''' mode.
    ''' </summary>
    Public Sub FileIOExtractionDiscrete(Of T As IElevation)(list As IList(Of T))
        If Not LiftExtraction.Extract Then
            Exit Sub
        End If

        Dim removeList As New List(Of T)

        For Index As Integer = 0 To list.Count - 1
            Dim itm = list(Index)
            Dim newElevation As Double = itm.Elevation
            If ElevMatch(newElevation, LiftExtraction.Top) Then
                newElevation = LiftExtraction.Top
            ElseIf ElevMatch(newElevation, LiftExtraction.Bottom) Then
                newElevation = LiftExtraction.Bottom
            End If
            If newElevation <= LiftExtraction.Top And newElevation >= LiftExtraction.Bottom Then
                'Set value down
                itm.Elevation = newElevation - LiftExtraction.Bottom
            Else
                removeList.Add(itm)
            End If
        Next
        For Each itRemove In removeList
            list.Remove(itRemove)
        Next
    End Sub

    ''' <summary>
    ''' Yields each item's TopElev and then its ElevBot, one pair per item, in input order.
    ''' </summary>
    Public Function ListElevationsFromRange(Of T As IElevationRange)(ByVal list As IEnumerable(Of T), Optional ByVal sortDescending As Boolean = False) As IEnumerable(Of Double)
        Return list.SelectMany(Function(x) New Double() {x.TopElev, x.ElevBot})
    End Function
    Public Function ListElevations(Of T As IElevation)(ByVal list As IEnumerable(Of T)) As IEnumerable(Of Double)
        Return list.Select(Function(x) x.Elevation)
    End Function

    ''' <summary>
    ''' Every prefix joined with every suffix, with the prefix as the outer loop. For example,
    ''' {"A","B"} and {"1","2"} give A1, A2, B1, B2.
    ''' </summary>
    Public Function List_PrefixSuffix_Combos(Prefix As List(Of String), Suffix As List(Of String)) As List(Of String)
        Return (From Pre In Prefix
                From Suf In Suffix
                Select Pre & Suf).ToList
    End Function

    ''' <summary>
    ''' Module-wide mode checked by every LineIO-based call. LineIOInternal and FileIOCollection
    ''' treat any value other than "READ" as write, while ListIO treats any value other than "WRITE"
    ''' as read.
    ''' </summary>
    Public Property ReadOrWrite As String
    Public Sub LineIO(ByVal VarName As String, ByRef VarVal As String, Optional ByVal DefaultVal As String = "")
        LineIOInternal(VarName, VarVal, DefaultVal)
    End Sub
    Public Sub LineIO(ByVal VarName As String, ByRef VarVal As Double, Optional ByVal DefaultVal As Double = 0)
        LineIOInternal(VarName, VarVal, DefaultVal)
    End Sub
    Public Sub LineIO(ByVal VarName As String, ByRef VarVal As Integer, Optional ByVal DefaultVal As Integer = 0)
        LineIOInternal(VarName, VarVal, DefaultVal)
    End Sub

    Public Sub LineIO(ByVal VarName As String, ByRef VarVal As Boolean, Optional ByVal DefaultVal As Boolean = False)
        LineIOInternal(VarName, VarVal, DefaultVal)
    End Sub

    Public Sub LineIO(ByVal VarName As String, ByRef VarVal As Object, ByVal DefaultVal As Object)
        'This Object types are variable
        LineIOInternal(VarName, VarVal, DefaultVal)

    End Sub

    Private Sub LineIOInternal(ByVal VarName As String, ByRef VarVal As Object, ByVal DefaultVal As Object)
        'This Sub should never be called directly!
        If ReadOrWrite = "READ" Then
            LineIORead(VarName, VarVal, DefaultVal)
        Else
            LineIOWrite(VarName, VarVal, DefaultVal)
        End If
    End Sub

    Private Sub LineIORead(ByVal VarName As String, ByRef VarVal As Object, ByVal DefaultVal As Object)
        'This Value Stores the value from FileIO Dictionary for processing
        Dim ReadVarVal As String = FileIODictionary.GetValue(VarName, DefaultVal.ToString)
        SetValue(VarVal, DefaultVal, ReadVarVal)

    End Sub

    ''' <summary>
    ''' Booleans accept only "true" or "false", ignoring case and any "#" characters; other text
    ''' gives the default. Every other type receives text, which the caller's ByRef copy-back
    ''' converts to the target type.
    ''' </summary>
    Private Sub SetValue(ByRef VarVal As Object, DefaultVal As Object, ReadVarVal As String)

        If TypeOf DefaultVal Is Boolean Then 'Read Value is Boolean value
            ReadVarVal = ReadVarVal.Replace("#", "")
            If ReadVarVal.ToLower = "true" OrElse ReadVarVal.ToLower = "false" Then
                VarVal = CBool(ReadVarVal)
            Else
                VarVal = DefaultVal
            End If
            Exit Sub
        End If

        Select Case Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Case "."
                ' Empty text falls back to the default for non-string targets, as under a ","
                ' decimal culture. A string target gets "".
                If ReadVarVal = "" Then 'Allow blank Strings to be passed
                    If TypeOf DefaultVal Is String Then
                        VarVal = ReadVarVal
                    Else
                        VarVal = DefaultVal
                    End If
                Else
                    VarVal = ReadVarVal
                End If
            ' On comma-decimal cultures, dots become commas so the copy-back conversion parses
            ' "12.5" as 12.5. String values are left as read; empty text falls back to the
            ' default for non-string targets, as under ".".
            Case ","
                If Not TypeOf DefaultVal Is String Then ReadVarVal = ReadVarVal.Replace(".", ",")
                VarVal = If(ReadVarVal = "" AndAlso Not TypeOf DefaultVal Is String, DefaultVal, ReadVarVal)
            ' Under any other decimal separator, VarVal is left as it was passed in.
            Case Else
        End Select


    End Sub


    ''' <summary>
    ''' Appends one line, "name",value, to FileIOWriterList. Strings are quoted and have CR, LF and
    ''' tab removed so that each entry stays on one line.
    ''' </summary>
    Public Sub LineIOWrite(ByVal VarName As String, ByRef VarVal As Object, Optional ByVal DefaultVal As Object = Nothing)

        If VarVal Is Nothing Then
            ' A Nothing value carries no type, so the default tells a string (written as empty
            ' text, as "" is) from a number (written as 0).
            VarVal = If(TypeOf DefaultVal Is String, CObj(""), CObj(0))
        End If

        'If Vartype is string do Replace code and add additional quotes due to potential commas
        Dim Line As String = $"{""""c}{VarName}{""""c},"
        If VarVal.GetType Is GetType(String) Then
            If VarVal IsNot Nothing Then
                VarVal = VarVal.Replace(ControlChars.Lf, String.Empty)
                VarVal = VarVal.Replace(ControlChars.Tab, String.Empty)
                VarVal = VarVal.Replace(ControlChars.Cr, String.Empty)
            End If
            Line &= $"{""""c}{VarVal}{""""c}"
        Else
            ' Numbers are formatted under en-US so they always use "." as the decimal point, for
            ' example 12.5 rather than "12,5". The previous culture is restored afterwards.
            Dim tempCi As CultureInfo = CultureInfo.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("EN-US")
            Line &= $"{VarVal}"
            Thread.CurrentThread.CurrentCulture = tempCi
        End If

        FileIOWriterList.Add(Line)

    End Sub

    ''' <summary>
    ''' Name-to-value map filled by ReadFile, with the quotes already removed. Read-mode LineIO
    ''' calls look up values here.
    ''' </summary>
    Public Property FileIODictionary As New Dictionary(Of String, String)
    ''' <summary>
    ''' Raw lines as read, kept so that FileIOListUpdater can edit them and FileIOListWriter can
    ''' save them back in their original order.
    ''' </summary>
    Public Property FileIOList As New List(Of String)
    ''' <summary>
    ''' Output lines collected by write-mode LineIO calls. FileIOWriter saves them, and UpdateFileIO
    ''' takes them back off the end.
    ''' </summary>
    Public Property FileIOWriterList As New List(Of String)
    ''' <summary>
    ''' Overwrites the file with the buffered lines without clearing the buffer. On a failure the
    ''' error is logged and then rethrown.
    ''' </summary>
    Public Sub FileIOWriter(filePath As String)
        Try

            Using streamWriter As New StreamWriter(filePath)
                For Each Line As String In FileIOWriterList
                    streamWriter.WriteLine(Line)
                Next
            End Using
        Catch ex As Exception
            ValretroLogAppend($"Error FileIOWriter: {ex.Message}", False)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every stored raw line whose name matches key, ignoring case, with "key",newValue.
    ''' String values are wrapped in quotes first.
    ''' </summary>
    Public Sub FileIOListUpdater(key As String, newValue As Object)
        If TypeOf newValue Is String Then
            newValue = $"""{newValue}"""
        End If
        For index As Integer = 0 To FileIOList.Count - 1
            If Regex.Match(FileIOList(index), $"^""{key}"",", RegexOptions.IgnoreCase).Success Then
                FileIOList(index) = $"""{key}"",{newValue}"
            End If
        Next
    End Sub

    Public Sub FileIOListWriter(filePath As String)

        Using streamWriter As New StreamWriter(filePath)
            For Each line As String In FileIOList
                streamWriter.WriteLine(line)
            Next

        End Using

    End Sub

    ''' <summary>
    ''' A missing file leaves all state unchanged. With clear set to False, the new lines are added
    ''' to the existing map and line list, and a repeated key takes its latest value.
    ''' </summary>
    Public Sub ReadFile(filePath As String, Optional clear As Boolean = True)
        If Not File.Exists(filePath) Then Exit Sub
        Using streamReader As New StreamReader(filePath)
            Dim Value As String = ""
            If clear Then
                FileIODictionary.Clear()
            End If
            If clear Then
                FileIOList.Clear()
            End If
            Dim Delimeters As Char() = {","c}
            While Not streamReader.EndOfStream
                Dim line As String = streamReader.ReadLine
                FileIOList.Add(line)
                ' The line is split at the first comma only, so a value that contains commas stays
                ' whole. All double quotes are then removed from both the key and the value.
                Dim Parts As String() = line.Split(Delimeters, 2, StringSplitOptions.None)
                Dim Key As String = Parts(0).Replace("""", "")
                If Parts.Length > 1 Then
                    Value = Parts(1).Replace("""", "")
                End If
                FileIODictionary(Key) = Value 'Acceptable Assignment. No Error
            End While
        End Using
        ' Runs once the whole file has been loaded into the map and line list.
        FileIOUpdater.UpdateFileIO()

    End Sub

End Module
