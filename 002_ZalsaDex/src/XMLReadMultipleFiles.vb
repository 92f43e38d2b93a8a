Imports System.Data
Imports System.IO

''' <summary>
''' Loads XML strings into named tables of DataSet_Data, optionally builds a numeric dropdown table
''' per source, and serves row lookups, field reads with defaults, column lists and substring
''' filters.
''' </summary>
<Serializable()>
Public Class XMLReadMultipleFiles

    ''' <summary>
    ''' After add the desired datatables, the resulting datasets will be stored here
    ''' </summary>
    Public ReadOnly DataSet_Data As New DataSet("Data")

    ''' <summary>
    ''' Dropdown Datasets are automatically built whenever a new database is added
    ''' </summary>
    Private ReadOnly Property DataSet_Dropdown As New DataSet("Dropdown")


    ''' <summary>
    ''' This list is Shared, so AddDatatables on any instance appends its dictionary here, unlike
    ''' the per-instance name list below.
    ''' </summary>
    Private Shared ReadOnly List_Dictionary As New List(Of Dictionary(Of String, DataRow))


    Private ReadOnly List_Dictionary_Index As New List(Of Object)


    ''' <summary>
    ''' xmlResource is XML content, not a path. It is read through a StringReader, and only its
    ''' first table is kept, renamed to TableName. Reusing a TableName throws DuplicateNameException
    ''' when the copy is added.
    ''' </summary>
    Public Sub AddDatatables(xmlResource As String, TableName As String, Optional ByVal DropdownColumnName As String = Nothing, Optional ByVal DictionaryColumnIndex As Integer = 0)
        Dim DataSet_Temp As New DataSet(TableName)
        DataSet_Temp.ReadXml(New StringReader(xmlResource))

        Dim DataTable_Temp As DataTable = DataSet_Temp.Tables(0)
        DataTable_Temp.TableName = TableName
        ' A DataTable can belong to only one DataSet, so a copy is added here while the original
        ' stays in DataSet_Temp for indexing below.
        DataSet_Data.Tables.Add(DataTable_Temp.Copy)

        '-----

        Dim List_Dropdown As New List(Of Object)
        If DropdownColumnName IsNot Nothing Then
            For Each row As DataRow In DataSet_Data.Tables(TableName).Rows
                List_Dropdown.Add(row(DropdownColumnName))
            Next

            '-----

            Dim Datatable_Dropdown As New DataTable(TableName)
            Datatable_Dropdown.Columns.Add("Dropdown", GetType(Object))
            For Each Item_Dropdown As Object In List_Dropdown
                If Item_Dropdown IsNot Nothing AndAlso Item_Dropdown.ToString <> "" Then
                    ' Val keeps only a leading number, so dropdown entries are Doubles: "12 in"
                    ' becomes 12 and "A36" becomes 0. Nothing, DBNull and empty cells are skipped
                    ' because their text is empty.
                    Datatable_Dropdown.Rows.Add(Val(Item_Dropdown))
                End If
            Next
            DataSet_Dropdown.Tables.Add(Datatable_Dropdown)
        End If

        '-----

        List_Dictionary_Index.Add(TableName)
        ' This indexes the renamed table still held by DataSet_Temp, not the copy in DataSet_Data.
        Dim Dictionary_Temp As Dictionary(Of String, DataRow) = Datatable_BuildIndex(DataSet_Temp.Tables(TableName), DictionaryColumnIndex)
        List_Dictionary.Add(Dictionary_Temp)
    End Sub


    ''' <summary>
    ''' Returns the first matching row, or Nothing when the table is unknown or no row matches. A
    ''' String or non-numeric value compares as lower-cased text, so "36" passed as a String is
    ''' matched as text. Numbers go through IsMatch with 0.01 against Val of the cell. A Nothing
    ''' lookup value never matches.
    ''' </summary>
    Public Function GetRow(TableName As String, ColumnLookupName As String, ColumnLookupValue As Object) As DataRow
        Dim Datatable_Temp As DataTable = DataSet_Data.Tables(TableName)
        If Datatable_Temp IsNot Nothing Then

            ' search for result
            Dim LookupAsText As Boolean = Not IsNumeric(ColumnLookupValue) OrElse TypeOf ColumnLookupValue Is String
            For Each datarow_Temp As DataRow In Datatable_Temp.Rows
                If LookupAsText Then
                    If ColumnLookupValue IsNot Nothing AndAlso ColumnLookupValue.ToString.ToLower = datarow_Temp(ColumnLookupName).ToString.ToLower Then
                        Return datarow_Temp
                    End If

                Else
                    If IsMatch(CDbl(ColumnLookupValue), Val(datarow_Temp(ColumnLookupName)), 0.01) Then
                        Return datarow_Temp
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function


    Public Function GetRow(TableName As String, ColumnLookupName As String, ColumnLookupValue As Object, defaultColumnLookupValue As Object) As DataRow
        Dim result As DataRow = GetRow(TableName, ColumnLookupName, ColumnLookupValue)
        If result Is Nothing Then result = GetRow(TableName, ColumnLookupName, defaultColumnLookupValue)
        Return result
    End Function


    Public Function GetField(TableName As String, ColumnLookupName As String, ColumnLookupValue As Object, defaultColumnLookupValue As Object, fieldLookupName As String, Optional defaultValue As String = Nothing) As String
        Try
            ' Any failure, including a Nothing row or an unknown field, returns defaultValue
            ' instead of throwing.
            Return GetRow(TableName, ColumnLookupName, ColumnLookupValue, defaultColumnLookupValue)(fieldLookupName).ToString
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function


    Public Function DropDown_List(Of T)(TableName As String) As List(Of T)
        Dim List_Result As New List(Of T)
        Dim Datatable_Temp As DataTable = DataSet_Dropdown.Tables(TableName)

        If Datatable_Temp IsNot Nothing Then

            ' search for result
            For Each datarow_Temp As DataRow In Datatable_Temp.Rows
                ' Cells hold Doubles from Val, so T must accept a conversion from Double. A table
                ' added without DropdownColumnName has no dropdown table and yields an empty list.
                List_Result.Add(CType(datarow_Temp("Dropdown"), T))
            Next
        End If

        Return List_Result
    End Function


    Public Function DropDown_List(TableName As String, ColumnName As String) As List(Of String)
        Dim Datatable_Temp As DataTable = DataSet_Data.Tables(TableName)
        If Datatable_Temp Is Nothing Then Return New List(Of String)

        ' DBNull cells are excluded before conversion, and each remaining item is then passed in
        ' order to List_Add_Unique_Object.
        Dim List_Temp As List(Of String) = (From row As DataRow In Datatable_Temp.Rows Where Not IsDBNull(row(ColumnName)) Select row(ColumnName)).ToListOfString
        Dim List_Result As New List(Of String)

        For Each item As String In List_Temp
            List_Add_Unique_Object(List_Result, item)
        Next

        Return List_Result
    End Function


    Public Function Filter_DataTable(TableName As String, ColumnName As String, ColumnContains As String) As DataTable
        Dim Datatable_Temp As DataTable = DataSet_Data.Tables(TableName)
        ' Clone copies the schema without rows; an unknown table gives an empty table with no
        ' columns.
        Dim Datatable_Result As DataTable = If(Datatable_Temp IsNot Nothing, Datatable_Temp.Clone, New DataTable(TableName))
        Datatable_Result.Rows.Clear()

        If Datatable_Temp IsNot Nothing Then
            ' look at table for result
            For Each datarow_Temp As DataRow In Datatable_Temp.Rows
                Dim ColumnValue As String = datarow_Temp(ColumnName).ToString.ToUpper
                ' Both sides are upper-cased, so the match ignores case, and an empty
                ' ColumnContains matches every row.
                If ColumnValue.Contains(ColumnContains.ToUpper) Then
                    Datatable_Result.ImportRow(datarow_Temp)
                End If
            Next
        End If

        Return Datatable_Result
    End Function

End Class
