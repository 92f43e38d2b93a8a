Imports System.IO

<Serializable()>
Public Class XMLResources

    ''' <summary>
    ''' The argument is the XML text itself, not a file path; ReadXml infers tables from it. Any
    ''' failure shows a message and returns an empty DataSet, so callers never receive Nothing.
    ''' </summary>
    Public Shared Function GetDataSet(xmlResource As String) As DataSet

        Try

            Dim ds As New DataSet

            Using reader As TextReader = New StringReader(xmlResource)
                ds.ReadXml(reader)
            End Using

            Return ds

        Catch ex As Exception

            WPFError.ShowMessage(ex)
            Return New DataSet

        End Try

    End Function

    Public Shared Function GetTable(xmlSource As String, tableName As String) As DataTable

        Try

            Dim ds As DataSet = GetDataSet(xmlSource)
            ' Tables(name) returns Nothing for an unknown name, and the If operator turns that
            ' into an empty table. A parse error therefore shows one message and still yields an
            ' empty table.
            Return If(ds.Tables(tableName), New DataTable)

        Catch ex As Exception

            WPFError.ShowMessage(ex)
            Return New DataTable

        End Try

    End Function

    Public Shared Function GetTable(xmlSource As String, tableNumber As Integer) As DataTable

        Try

            Dim ds As DataSet = GetDataSet(xmlSource)
            ' An out-of-range index throws and is caught here. After a parse error, the empty
            ' DataSet from GetDataSet has no tables, so the user sees two messages.
            Return ds.Tables(tableNumber)

        Catch ex As Exception

            WPFError.ShowMessage(ex)
            Return New DataTable

        End Try

    End Function

End Class
