' Keeps one worst-deflection record per model location. Add merges each new result into the
' existing record for its location through CheckWorst, or appends it when the location is new. The
' stored records then feed a report table, an overall PASS/FAIL/NEUTRAL verdict and a single
' checkout value for the largest deflection.
Imports ZalsaDex.Classes.Collections

<Serializable> Public Class ClsWorstDefl_Collection
    Inherits List(Of ClsWorstDefl)
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Only the first record with a matching Location is offered the new result. CheckWorst
    ''' replaces it when the new ratio is higher, or when the new deflection is higher if the
    ''' incoming limit is near zero, or whenever the stored LoadNum is 0.
    ''' </summary>
    Public Overloads Sub Add(ByVal Location As String, ByVal DeflectionResultant As Double, ByVal Limit As Double, ByVal Ratio As Double, ByVal Result As String, ByVal LoadNum As Integer, ByVal LoadCase As String)

        Dim Defl As New ClsWorstDefl(Location, DeflectionResultant, Limit, Ratio, Result, LoadNum, LoadCase)

        'Check if the Defl is a location that is in the list already
        Dim blnExists As Boolean = False
        For Each WorstDefl In Me.Where(Function(WorstDefl1) WorstDefl1.Location = Location)
            WorstDefl.CheckWorst(Defl)
            blnExists = True

            Exit For 'Only one max allowed in each location
        Next

        'Location not found in list, so add it
        If Not blnExists Then MyBase.Add(Defl)

    End Sub

    Public Function Report(ByVal TOCLevel As Integer, ByVal TOCEntry As String, ByVal Title1 As String, ByVal Title2 As String) As ClsOutput_Collection
        Dim Description As New List(Of Object)
        Dim Load_Num As New List(Of Integer)
        Dim LoadCase As New List(Of Object)
        Dim DeflectionMax As New List(Of Object)
        Dim Defl_Limit As New List(Of Object)
        Dim Ratio As New List(Of Object)
        Dim Result As New List(Of Object)

        ' Each column list is filled in collection order, so row i of every column comes from the
        ' same record.
        For i As Integer = 0 To Me.Count - 1
            Dim defl As ClsWorstDefl = Me.Item(i)
            With defl
                Description.Add(.Location)
                Load_Num.Add(.LoadNum)
                LoadCase.Add(.LoadCase)
                DeflectionMax.Add(.Max)
                Defl_Limit.Add(.Limit)
                Ratio.Add(.Ratio)
                Result.Add(.Result)
            End With
        Next

        'Create Table
        Dim Table As New Reports.Add.ClsTableData(Me, TOCLevel, TOCEntry, Title1, Title2, False, True, True)
        Table.Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, Description)
        Table.Cols.AddInteger(Load_Num, "Load #", "")
        Table.Cols.AddCol("Load Case", "", PublicUnits.Unit.String, 0, 1, LoadCase)
        Table.Cols.AddCol("Defl Max", "", PublicUnits.Unit.Length.In_mm, 2, 1, DeflectionMax)
        Table.Cols.AddCol("Defl Limit", "", PublicUnits.Unit.Length.In_mm, 2, 1, Defl_Limit)
        ' Shows the Ratio stored with each record; it is not recomputed here from Max and Limit.
        Table.Cols.AddCol("Unity", "", PublicUnits.Unit.Unity.Places3, 2, 1, Ratio)
        Table.Cols.AddCol("Result", "", PublicUnits.Unit.String, 1, 1, Result)
        Table.Notes.AddLine({"Ratio = Defl Max / Defl Limit"})

        Return Table.Output(Nothing, True)

    End Function
    Public Function Result() As String
        Dim R As New List(Of String)
        For Each defl In Me
            R.Add(defl.Result.ToLower)
        Next
        ' Matching ignores case because every result is lowercased first. Any FAIL wins, then any
        ' PASS; an empty collection, or one holding only other words, gives NEUTRAL.
        Result =
            If(R.Contains("FAIL".ToLower), "FAIL",
            If(R.Contains("Pass".ToLower), "PASS", "NEUTRAL"))
    End Function

    Public Sub CheckOut(Prefix As String, Checkouts As ClsCheckOutput_Collection)
        If Me.HasItems Then
            'Find the max
            Dim Max = Me.First

            'Check the max values
            For Each Defl In Me.Where(Function(Worst1) Worst1.Max > Max.Max)
                ' Where is evaluated lazily and its lambda reads the current Max, so each item is
                ' compared with the largest found so far. Max values 0.1, 0.3 and 0.2 end on 0.3,
                ' and a tie keeps the earlier record.
                Max = Defl
            Next
            Checkouts.Add($"{Prefix}Max Defl|LC={Max.LoadNum.ToString.Trim} {Max.LoadCase}", Max.Max)
        End If
    End Sub
End Class
