' Keeps the map from load descriptions to the STAAD load numbers given out while writing the deck,
' so combinations can find a primary load by name.
Imports ZalsaDex.General

Partial Public Class StaadPro

    '********************************************************************************************************************
    Public Class ClsLoadList
        Property LoadNum As Integer
        Property Description As String
        Sub New(_LoadNum As Integer, _Description As String)
            LoadNum = _LoadNum
            Description = _Description
        End Sub
    End Class

    Public Class ClsLoadList_Collection
        Inherits List(Of ClsLoadList)

        Sub New()

        End Sub

        Sub Add(LoadNum As Integer, Description As String)
            MyBase.Add(New ClsLoadList(LoadNum, Description))
        End Sub

        ''' <summary>
        ''' Returns the number of the first entry whose description matches exactly, so with
        ''' duplicates the earlier one wins; if none matches, Nothing becomes 0 for the Integer
        ''' result.
        ''' </summary>
        Function LoadNum(Desc As String) As Integer
            For i As Integer = 0 To Me.Count - 1
                If Item(i).Description = Desc Then
                    Return Item(i).LoadNum
                End If
            Next
            Return Nothing
        End Function

    End Class
End Class
