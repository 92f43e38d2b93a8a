''' <summary>
''' Holds one named group of warning messages plus a flag marking them as errors, which controls
''' their display color.
''' </summary>
<Serializable>
Public Class ClsWarning
    Public Property Name As String
    Public Property Warnings As List(Of String)
    Public Property IsError As Boolean

    Public Sub New(_Name As String, _Warnings As List(Of String), _IsError As Boolean)
        Name = _Name
        Warnings = _Warnings
        IsError = _IsError
    End Sub
End Class
