''' <summary>
''' Defines LineIOItem, a structure with a name, two Object values and a name list. Dim makes each
''' of its fields Public.
''' </summary>
Public Module FileIOHelpers
    Public Structure LineIOItem
        Dim VarName As String
        Dim VarVal As Object
        Dim DefaultVal As Object
        Dim VarNameList As List(Of String)
    End Structure
End Module
