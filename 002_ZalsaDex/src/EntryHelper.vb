''' <summary>
''' Pads an entry or parameter sequence with one blank Parameter when its count is odd, so items
''' pair off, e.g. three items become four.
''' </summary>
Public Module EntryHelper
    Sub MakeEven(ByRef entries As IEnumerable(Of IEntry))
        If MathNet.Numerics.Euclid.IsOdd(entries.Count) Then
            entries = entries.Concat({New Parameter})
        End If
    End Sub
    Sub MakeEven(ByRef parameters As IEnumerable(Of Parameter))
        If MathNet.Numerics.Euclid.IsOdd(parameters.Count) Then
            parameters = parameters.Concat({New Parameter})
        End If
    End Sub

End Module
