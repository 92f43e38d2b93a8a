''' <summary>
''' Answers whether any given layer name should be drawn: true when the list holds one of the names,
''' or whenever All is set, which the constructor turns on.
''' </summary>
Public Class ClsDrawFlags
    Inherits List(Of String)

    Public Sub New()
        All = True
    End Sub
    Public Function Flag(item As String) As Boolean
        Return Flag({item})
    End Function
    Public Function Flag(list As IEnumerable(Of String)) As Boolean
        Return list.Any(Function(layer As String) Me.Contains(layer)) Or All
    End Function
    Public Property All As Boolean
End Class
