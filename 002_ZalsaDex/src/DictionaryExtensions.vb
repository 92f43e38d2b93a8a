''' <summary>
''' Adds a dictionary lookup that returns a fallback value instead of throwing when the key is
''' absent.
''' </summary>
Public Module DictionaryExtensions

    <Runtime.CompilerServices.Extension()>
    Public Function GetValue(Of TK, TV)(ByVal dict As IDictionary(Of TK, TV), ByVal key As TK, Optional ByVal defaultValue As TV = Nothing) As TV
        ' A Nothing key skips the lookup and returns defaultValue, which is Nothing unless the
        ' caller passes one.
        If key IsNot Nothing Then
            Dim value As TV
            If dict.TryGetValue(key, value) Then
                Return value
            End If
        End If

        Return defaultValue
    End Function

End Module
