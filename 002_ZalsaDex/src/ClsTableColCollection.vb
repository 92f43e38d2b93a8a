' Builds the columns of a report table, either by reading properties off the rows of the parent
' ClsTableData's Table through reflection, or from value lists the caller supplies. Every Add path
' ends in MyBase.Add of a ClsTableCol. Each ClsTableCol carries header text, a unit,
' justification, the input and output unit-system names, and the cell values. Row counts come from
' enumerating GetTable(), so this collection must already sit under a ClsTableData whose Table is
' enumerable before any reflection-based add or default-height divider is called. The width
' functions then total the finished columns for layout.
Imports ValretroLibraryPCB
Imports System.Windows
Imports ZalsaDex.Extensions
Imports ZalsaDex.Reports.Add
Imports System.Reflection


<Serializable()> _
Public Class ClsTableColCollection
    Inherits ParentCollection(Of ClsTableCol)

    Public Sub New()
        MyBase.New()
    End Sub

    Private Function GetTable() As IEnumerable
        ' The null-conditional yields Nothing when no ClsTableData parent is found, and any Table
        ' that is not IEnumerable is also turned into Nothing.
        Dim tableObj As Object = Parents.GetParent(Of ClsTableData)(Me)?.Table

        Return If(tableObj IsNot Nothing AndAlso TypeOf tableObj Is IEnumerable,
             tableObj,
             Nothing)
    End Function

    Public Overloads Sub Add(UI As IEntry, Optional BottomRow As Object = Nothing)
        ' Wraps the single entry and optional bottom value into one-element arrays so both
        ' overloads share one code path, with no dash-list duplication.
        Add(New IEntry() {UI}, If(BottomRow Is Nothing, Nothing, New Object() {BottomRow}), False)
    End Sub

    ''' <summary>Adds an entry to the table creating a column.
    ''' BottomRow is set to nothing if not used (rather than having blanks)</summary>
    Public Overloads Sub Add(UIs As IEnumerable(Of IEntry), Optional BottomRow As IEnumerable(Of Object) = Nothing, Optional DuplicateWithDashList As Boolean = False)
        ' A count mismatch is only logged, along with every entry and bottom value, and processing
        ' continues. When the master-user flag is set, Stop breaks into the debugger.
        If BottomRow IsNot Nothing AndAlso UIs.Count <> BottomRow.Count Then
            If IsValretroMasterUser Then Stop
            ValretroLogAppend($"Error: UI & BottomRow Counts do not match: {UIs.Count} vs {BottomRow.Count} for {GetTable().GetType}")
            UIs.ForEach(Sub(ui) ValretroLogAppend($"  {ui.Parameter} - {ui.Description}"))
            BottomRow.ForEach(Sub(bottom) ValretroLogAppend($"    {bottom}"))
        End If

        ' Rows is the column height handed to dividers so they match the data columns. For
        ' example, 5 table rows with duplication gives 5*2+1 = 11, and a bottom row makes it 12.
        Dim Rows As Integer = 0
        Dim row As Object

        'get length of data set
        For Each row In GetTable()
            Rows += 1
        Next

        If DuplicateWithDashList Then
            ' Two copies of the data plus one line reserved between them for the dash row.
            Rows = Rows * 2 + 1
        End If

        If BottomRow IsNot Nothing Then
            Rows += 1
        End If

        ' The element type of the table collection decides which properties can be looked up by
        ' UI.SourceBase.
        Dim objType As Type = GetTable().GetType.GetCollectionElementType()

        For Each UI In UIs
            ' The "ColumnDivider" parameter is a marker that produces a "|" column instead of
            ' reading a property.
            If UI.Parameter = "ColumnDivider" Then
                AddDivider(Rows)
            Else
                Dim _prop As PropertyInfo = objType.GetProperty(UI.SourceBase)

                ' A property that is missing from the row type is logged with UI.Source, and that
                ' UI produces no column.
                If _prop Is Nothing Then
                    ValretroLogAppend($"TableCol.Add Error - {objType.Name} - {UI.Source}")
                    If IsValretroMasterUser Then Stop
                    Continue For
                End If

                'get indexer parameters for this property
                Dim _idx_paras As ParameterInfo() = _prop.GetIndexParameters()
                Dim hasIndexer As Boolean = _idx_paras.HasItems
                ' Indexed properties are read with the values returned by
                ' GetDefaultParameterValues, so each row uses the same index arguments.
                Dim _idx_vals As Object() = _idx_paras.GetDefaultParameterValues()

                Dim data_list As New List(Of String)

                Dim EntryVal As IEntry
                For Each row In GetTable()

                    If hasIndexer Then
                        EntryVal = _prop.GetValue(row, _idx_vals)
                    Else
                        EntryVal = _prop.GetValue(row)
                    End If

                    ' The property value is taken as an IEntry, and its DisplayValueFormatted text
                    ' becomes the cell.
                    data_list.Add(EntryVal.DisplayValueFormatted)
                Next

                If DuplicateWithDashList Then
                    ' The dash width is the longest text in the first copy. DefaultIfEmpty("")
                    ' keeps Max from throwing when the table has no rows, giving a width of 0.
                    data_list.AddDashes(data_list.DefaultIfEmpty("").Max(Function(x) x.ToString.Length))
                    For Each row In GetTable()
                        EntryVal = If(hasIndexer, _prop.GetValue(row, _idx_vals), _prop.GetValue(row))
                        data_list.Add(EntryVal.DisplayValueFormatted)
                    Next
                End If

                If BottomRow.HasItems Then
                    ' The bottom value is matched to this UI by its position in UIs.
                    Dim bottomrowval = BottomRow(UIs.ToListOfObject.IndexOf(UI))
                    'I tried doing: BottomRow(UIs.IndexOf(UI)), but that crashed the UnitTest event for the comparison.
                    If bottomrowval IsNot Nothing Then
                        data_list.Add(UI.UnitType.SendStrToForm(bottomrowval, GlobalVars.UnitsGlobal))
                    End If
                End If

                MyBase.Add(New ClsTableCol(UI, data_list))

            End If
        Next

    End Sub

    Public Sub AddOldColIEntry(entry As IEntry, Rows As IEnumerable(Of Object), Optional Unit_Sys As ClsUnit = Nothing, Optional Justify_Num As Integer = 2, Optional Header2 As String = "")
        ' The unit defaults to the entry's own unit type. The combined header puts Header2 on a
        ' second line under the parameter name.
        If Unit_Sys Is Nothing Then Unit_Sys = entry.UnitType
        MyBase.Add(New ClsTableCol(entry.Parameter, "", Unit_Sys, Justify_Num, 1, Rows, "ENGLISH", GlobalVars.UnitsGlobal, $"{entry.Parameter}{Environment.NewLine}{Header2}"))
    End Sub

    Public Overloads Sub AddOldColMetric(entry As IEntry, Rows As IEnumerable(Of Object), Optional Justify_Num As Integer = 2, Optional NativeUnits As String = "ENGLISH")
        ' Uses the entry's unit type, an empty second header and header justification 1. Values
        ' are read in NativeUnits and output in the global units.
        MyBase.Add(New ClsTableCol(entry.Parameter, "", entry.UnitType, Justify_Num, 1, Rows, NativeUnits, GlobalVars.UnitsGlobal, entry.Parameter))
    End Sub

    Public Overloads Sub AddOldColMetric(entry As IEntry, Rows As IEnumerable(Of Double), Optional Justify_Num As Integer = 2, Optional NativeUnits As String = "ENGLISH")
        ' Same as the Object overload after the doubles are converted to an object list.
        MyBase.Add(New ClsTableCol(entry.Parameter, "", entry.UnitType, Justify_Num, 1, Rows.ToListOfObject, NativeUnits, GlobalVars.UnitsGlobal, entry.Parameter))
    End Sub

    Public Sub AddDivider(Optional rowCount As Integer = 0)
        ' A rowCount of 0 means "match the table", so the table rows are counted instead. An empty
        ' table still yields 0.
        If rowCount = 0 Then
            For Each row In GetTable()
                rowCount += 1
            Next
        End If

        ' Both the input and output units are "ENGLISH" here, not the global setting.
        AddCol("|", "", Unit.String, 1, 1, List_Create("|", rowCount), "ENGLISH", "ENGLISH")
    End Sub

    Public Sub AddCol(Header1 As String, Header2 As String, Unit_Sys As ClsUnit, Rows As IEnumerable(Of Object))

        ' Fixed number justification 2 and header justification 1, with output in the global
        ' units.
        MyBase.Add(New ClsTableCol(Header1, Header2, Unit_Sys, 2, 1, Rows.ToListOfObject, "ENGLISH", GlobalVars.UnitsGlobal, $"{Header1}{Environment.NewLine}{Header2}"))

    End Sub

    Public Sub AddCol(Header1 As String, Header2 As String, Unit_Sys As ClsUnit, Justify_Num As Integer, Justify_Hdr As Integer,
                      Rows As List(Of Object))
        AddCol(Header1, Header2, Unit_Sys, Justify_Num, Justify_Hdr, Rows, "ENGLISH", GlobalVars.UnitsGlobal)
    End Sub

    Public Sub AddCol(Header1 As String, Optional Header2 As String = "", Optional Unit_Sys As ClsUnit = Nothing, Optional Justify_Num As Integer = 2, Optional Justify_Hdr As Integer = 1,
                      Optional Rows As List(Of Object) = Nothing, Optional _Unit_Input As String = "ENGLISH", Optional _Unit_Output As String = Nothing)
        ' Nothing for the output units means the global units setting. Input defaults to
        ' "ENGLISH".
        If _Unit_Output Is Nothing Then _Unit_Output = GlobalVars.UnitsGlobal
        MyBase.Add(New ClsTableCol(Header1, Header2, Unit_Sys, Justify_Num, Justify_Hdr, Rows, _Unit_Input, _Unit_Output, $"{Header1}{Environment.NewLine}{Header2}"))
    End Sub

    Public Sub AddCol2(Header1 As String, Header2 As String, Unit_Sys As ClsUnit, propertyName As String)

        Dim list = GetTable()

        ' Unlike Add, the raw property values are stored without formatting, and indexed
        ' properties are not handled.
        Dim _prop As PropertyInfo = list.GetType().GetCollectionElementType().GetProperty(propertyName)

        Dim data_list As New List(Of Object)

        For Each row In list
            data_list.Add(_prop.GetValue(row))
        Next

        AddCol(Header1, Header2, Unit_Sys, 2, 1, data_list, "ENGLISH", GlobalVars.UnitsGlobal)
    End Sub

    Public Sub AddDouble(Header1 As String, Optional Header2 As String = "", Optional Unit_Sys As ClsUnit = Nothing, Optional Rows As IEnumerable(Of Double) = Nothing,
                         Optional NativeUnits As String = "ENGLISH", Optional UnitsOutput As String = Nothing, Optional Justify_Num As Integer = 2)
        If UnitsOutput Is Nothing Then UnitsOutput = GlobalVars.UnitsGlobal

        ' Both AddDouble overloads behave the same way and differ only in parameter order.
        AddCol(Header1, Header2, Unit_Sys, Justify_Num, 1, Rows.ToListOfObject, NativeUnits, UnitsOutput)
    End Sub

    Public Sub AddDouble(Rows As IEnumerable(Of Double), Header1 As String, Header2 As String, Unit_Sys As ClsUnit,
                         Optional NativeUnits As String = "ENGLISH", Optional UnitsOutput As String = Nothing, Optional Justify_Num As Integer = 2)

        If UnitsOutput Is Nothing Then UnitsOutput = GlobalVars.UnitsGlobal

        AddCol(Header1, Header2, Unit_Sys, Justify_Num, 1, Rows.ToListOfObject, NativeUnits, UnitsOutput)
    End Sub

    Public Sub AddInteger(Rows As IEnumerable(Of Integer), Header1 As String, Optional Header2 As String = "")
        ' Integers use number justification 1 and the Integer unit.
        AddCol(Header1, Header2, Unit.Integer, 1, 1, Rows.ToListOfObject, "ENGLISH", GlobalVars.UnitsGlobal)
    End Sub

    Public Sub AddCol(Header1 As String, Header2 As String, Unit_Sys As ClsUnit, Alignment As Integer, Rows As IEnumerable(Of String))
        AddCol(Header1, Header2, Unit_Sys, Alignment, 1, Rows.ToListOfObject, "ENGLISH", GlobalVars.UnitsGlobal)
    End Sub

    'subject to replacement by AddCol
    Public Sub AddStrings(Rows As IEnumerable(Of String), Header1 As String, Optional Header2 As String = "", Optional Alignment As HorizontalAlignment = HorizontalAlignment.Center)

        ' The HorizontalAlignment value is passed where the other overloads pass a justification
        ' number.
        MyBase.Add(New ClsTableCol(Header1, Header2, Unit.String, Alignment, 1, Rows.ToListOfObject, "ENGLISH", GlobalVars.UnitsGlobal, $"{Header1}{Environment.NewLine}{Header2}"))

    End Sub

    'subject to replacement by AddCol
    Public Sub AddResults(Rows As IEnumerable(Of String), Optional Header1 As String = "Result", Optional Header2 As String = "")

        ' Result columns use the Result unit with justification 1 for both numbers and header.
        AddCol(Header1, Header2, Unit.Result, 1, 1, Rows.ToListOfObject, "ENGLISH", GlobalVars.UnitsGlobal)

    End Sub

    Public Function Tot_Col_Width() As Integer
        ' The sum of each column's Max_Col_Width. The next function does the same with the small
        ' widths.
        Return Me.Sum(Function(x) x.Max_Col_Width)
    End Function

    Public Function Tot_Col_Width_Small() As Integer
        Return Me.Sum(Function(x) x.Max_Col_Width_Small)
    End Function

End Class
