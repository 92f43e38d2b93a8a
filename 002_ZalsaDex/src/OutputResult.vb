''' <summary>
''' Pairs a ClsOutput_Collection with a result string and gathers such pairs. The collection folds
''' all results into one string through ToResult and merges every output into a new
''' ClsOutput_Collection; adding only an output records "NEUTRAL".
''' </summary>
<Serializable>
Public Class OutputResult
    Public Output As New ClsOutput_Collection
    Public Result As String
    Public Sub New()
    End Sub
    Public Sub New(Output As ClsOutput_Collection, Result As String)
        Me.Output = Output
        Me.Result = Result
    End Sub
End Class

<Serializable>
Public Class OutputResultCollection
    Inherits ParentCollection(Of OutputResult)
    Public Sub New()
    End Sub
    Public Overloads Sub Add(OutputResult As OutputResult)
        MyBase.Add(OutputResult)
    End Sub
    Public Overloads Sub Add(Output As ClsOutput_Collection, Result As String)
        MyBase.Add(New OutputResult(Output, Result))
    End Sub
    Public Overloads Sub Add(Output As ClsOutput_Collection)
        MyBase.Add(New OutputResult(Output, "NEUTRAL"))
    End Sub
    Public Function Result() As String
        Return Me.Select(Function(x) x.Result).ToList.ToResult
    End Function
    Public Function Output() As ClsOutput_Collection
        Return New ClsOutput_Collection(Me.Select(Function(x) x.Output))
    End Function
End Class
