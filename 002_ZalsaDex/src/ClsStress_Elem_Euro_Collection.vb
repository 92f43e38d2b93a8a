' Holds ClsStress_Elem_Euro results as a list sized by CreateBlanks and filled by index through
' SetItem. Result summarises it from each element's Unity_Ratio via the Extensions helpers.
Imports ZalsaDex.Extensions

<Serializable()> Public Class ClsStress_Elem_Euro_Collection
    Inherits Generic.List(Of ClsStress_Elem_Euro)

    Public Sub SetItem(ActStress As ClsStress_Elem_Euro, Index As Integer)
        Me(Index) = ActStress
    End Sub

    Public Sub CreateBlanks(NumEntries As Integer)
        Me.Clear()
        For i = 0 To NumEntries - 1
            Dim NewStress As New ClsStress_Elem_Euro
            Me.Add(NewStress)
        Next
    End Sub

    Public Function Result() As String
        Return Me.Select(Function(x) x.Unity_Ratio()).ToListOfDouble.ToResult
    End Function

End Class
