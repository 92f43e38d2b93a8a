''' <summary>
''' A list of variable/value check outputs. Typed Add overloads wrap each pair in a ClsCheckOutput,
''' and the AddLists helpers build pipe-delimited keys from parallel lists. The collected entries go
''' out in one of two ways: FileIO writes each one through ValretroFileIO.LineIO, and
''' AppendDictionary merges them into a caller's dictionary under "CheckOut|" keys.
''' </summary>
<Serializable()>
Public Class ClsCheckOutput_Collection
    Inherits List(Of ClsCheckOutput)

#Region "Methods"


    Public Overloads Sub Add(ByVal Variable As String, ByVal Value As Boolean)
        MyBase.Add(New ClsCheckOutput(Variable, Value))
    End Sub

    Public Overloads Sub Add(ByVal Variable As String, ByVal Value As String)
        MyBase.Add(New ClsCheckOutput(Variable, Value))
    End Sub

    Public Overloads Sub Add(ByVal Variable As String, ByVal Value As Double)
        MyBase.Add(New ClsCheckOutput(Variable, Value))
    End Sub

    ''' <summary>
    ''' A Parameter of Nothing is skipped without error, and only its Value is stored, not the
    ''' Parameter object.
    ''' </summary>
    Public Overloads Sub Add(ByVal Variable As String, ByVal Parameter As Parameter)
        If Parameter IsNot Nothing Then
            MyBase.Add(New ClsCheckOutput(Variable, Parameter.Value))
        End If
    End Sub


    Public Overloads Sub Add(ByVal CheckOut_Col As ClsCheckOutput_Collection)

        ' Null entries in the source collection are skipped, and each remaining one is added again
        ' by its Variable and Value.
        For Each CheckOut In CheckOut_Col.Where(Function(x) x IsNot Nothing)
            Me.Add(CheckOut.Variable, CheckOut.Value)

        Next

    End Sub

    Public Sub FileIO(ByVal prefix As String)
        For Each CheckOut In Me
            Dim Value As Object = CheckOut.Value
            ' Only Double or Single values above 0.01 in magnitude are rounded to four decimals,
            ' for example 3.14159265 formats as "3.1416" and Val turns it back into 3.1416.
            ' Smaller values pass unchanged, because "#.####" would format 0.00001 as an empty
            ' string and Val would turn that into 0.
            If (TypeOf CheckOut.Value Is Double Or TypeOf CheckOut.Value Is Single) AndAlso Math.Abs(CDbl(CheckOut.Value)) > 0.01 Then
                Value = Val(DirectCast(CheckOut.Value, IFormattable).ToString("#.####", Globalization.CultureInfo.InvariantCulture))
            End If
            ' The key is the prefix and a pipe before Variable, or Variable alone when the prefix
            ' is blank, for example prefix "Riser" and Variable "Freq" give "Riser|Freq".
            ValretroFileIO.LineIO($"{prefix}{If(IsBlank(prefix), "", "|")}{CheckOut.Variable}", Value, "")
        Next
    End Sub


    Public Sub AddLists(ByVal Prefix As String, ByVal Desc As List(Of String), ByVal Vals As List(Of Object), Optional ByVal UseIndexValues As Boolean = False)
        ' Pairs are taken only up to the shorter list, and if either list is empty, endLoop is -1
        ' and nothing is added.
        Dim endLoop As Integer = Math.Min(Desc.Count, Vals.Count) - 1
        For v As Integer = 0 To endLoop
            ' Unlike FileIO, the pipe after Prefix is always written. For example, Prefix "Freq
            ' Mode # 1", index 2 and Desc "Case A" with UseIndexValues give "Freq Mode # 1|2|Case
            ' A".
            Add($"{Prefix}|{If(UseIndexValues = True, $"{v}|", "")}{Desc(v)}", Vals(v))
        Next
    End Sub


    Public Sub AddLists(ByVal Prefix As String, ByVal Desc As List(Of String), ByVal Vals As List(Of String), Optional ByVal UseIndexValues As Boolean = False)

        Dim endLoop As Integer = Math.Min(Desc.Count, Vals.Count) - 1
        For v As Integer = 0 To endLoop
            Add($"{Prefix}|{If(UseIndexValues = True, $"{v}|", "")}{Desc(v)}", Vals(v))
        Next
    End Sub

    Public Sub AddLists(ByVal Prefix As String, ByVal Desc As List(Of String), ByVal Vals As List(Of Double), Optional ByVal UseIndexValues As Boolean = False)

        Dim endLoop As Integer = Math.Min(Desc.Count, Vals.Count) - 1
        For v As Integer = 0 To endLoop
            Add($"{Prefix}|{If(UseIndexValues = True, $"{v}|", "")}{Desc(v)}", Vals(v))
        Next
    End Sub

    ''' <summary>
    ''' Existing keys are never overwritten, so the first value for a key wins. String values have
    ''' CR and LF replaced by spaces so that each value stays on one line. The same dictionary that
    ''' was passed in is changed and returned.
    ''' </summary>
    Public Function AppendDictionary(ByVal Dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)

        For Each CheckOutput In Me
            If Dict.ContainsKey($"CheckOut|{CheckOutput.Variable}") = False Then
                If TypeOf CheckOutput.Value Is String Then
                    Dict.Add($"CheckOut|{CheckOutput.Variable}", CheckOutput.Value?.ToString.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " "))
                Else
                    Dict.Add($"CheckOut|{CheckOutput.Variable}", CheckOutput.Value)
                End If

            End If
        Next

        Return Dict

    End Function

#End Region

End Class
