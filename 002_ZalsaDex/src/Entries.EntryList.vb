''' <summary>
''' A list of IEntry items that can look up a value by parameter name and add entries in several
''' forms. It can also pad entries into a two-column layout and gather every entry's output into one
''' collection.
''' </summary>
<Serializable>
Public Class Entries : Inherits List(Of IEntry)
    Private Function GetEntry(entryName As String) As IEntry
        ' When no name matches, this falls back to a new blank Parameter, so Value returns that
        ' object's ValueObject instead of throwing.
        Return Me.FirstOrDefault(Function(x) x.Parameter = entryName, New Parameter)
    End Function
    Public Function Value(entryName As String) As Object
        Return GetEntry(entryName).ValueObject
    End Function
    Public Overloads Sub Add(entryList As IEnumerable(Of IEntry))
        AddRange(entryList)
    End Sub
    Public Overloads Sub Add(ParamArray entries As IEntry())
        AddRange(entries)
    End Sub
    Public Overloads Sub Add(Of T1 As IEntry, T2 As IEntry)(entry1 As T1, entry2 As T2)
        MyBase.Add(entry1)
        MyBase.Add(entry2)
    End Sub
    Public Overloads Sub AddRange(ParamArray entries As IEntry())
        MyBase.AddRange(entries)
    End Sub
    Public Overloads Sub Add(entryName As String, entryValue As Double)
        MyBase.Add(New Parameter(entryName, entryValue))
    End Sub
    Public Function Output() As ClsOutput_Collection
        Return New ClsOutput_Collection(Me.SelectMany(Function(x) x.Output(Nothing, True)))
    End Function
    Public Sub AddToRightColumn(entry As IEntry)
        ' When IsEven holds, a blank goes in first so the entry lands in the right-hand slot of
        ' its pair.
        If Me.IsEven Then
            Me.AddRange({PublicConst.Blank(), entry})
        Else
            Me.AddRange({entry})
        End If
    End Sub

    Public Function CountAll() As Integer
        Dim recursiveCount As Integer = 0
        ' Counts each entry once plus, recursively, everything under its EntriesPre; an entry
        ' whose EntriesPre is empty adds just 1.
        For Each entry As IEntry In Me
            recursiveCount += 1         ' add one for the original entry
            recursiveCount += entry.EntriesPre.CountAll()
        Next
        Return recursiveCount
    End Function
End Class
