''' <summary>
''' Holds one worst-stress record per riser element. It can merge records from further runs and turn
''' them into report output. Merge pairs entries by list position, so collections being merged must
''' hold elements in the same order. WorstSummary fills a report table and also pushes ratio and
''' load-case lists to the check output. Result reduces every entry's outcome to one overall status.
''' </summary>
<Serializable()> Public Class ClsWorstRisStress_Collection
    Inherits List(Of ClsWorstRisStress)

    ''' <summary>
    ''' Pre-filling NumElems blank records gives Merge a same-length list to pair against; zero or a
    ''' negative count leaves the list empty.
    ''' </summary>
    Sub New(NumElems As Integer)
        MyBase.New()

        For I = 0 To NumElems - 1
            Dim NewWorst As ClsWorstRisStress = New ClsWorstRisStress()
            Me.Add(NewWorst)
        Next
    End Sub

    Sub New()
        MyBase.New()
    End Sub

#Region "Results"
    Public Function WorstSummary(TOCLevel As Integer, RiserType As String, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult
        Dim URs As New List(Of Double)
        Dim PlotLabels As New List(Of String)
        For Each Worst In Me
            PlotLabels.Add(String.Format("EL={0:0.000} ft ({1})", Worst.ElBot.Feet.Value, PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(Worst.ElBot.Feet.Value, "METRIC", True, False, "", False)))
            ' Ratios are rounded to 0.001. Both check-output lists share PlotLabels, so position i
            ' in each refers to the same element.
            URs.Add(Round_Precision(Worst.Ratio.Places3.Value, 0.001))
        Next

        Dim oTable As New Reports.Add.ClsTableData(Me, TOCLevel, String.Format("{0}Worst Stress Summary", RiserType),,
                                                   "Summary of the load and highest stress ratios for each stack element")
        oTable.Cols.Add(New IEntry() {Props.ElTop, Props.ElBot, Props.LoadNum})
        oTable.Cols.AddStrings(Me.Select(Function(x) x.LoadCase), "Load Case")
        oTable.Cols.AddStrings(Me.Select(Function(x) x.ControllingCase), "Controlling Case")
        oTable.Cols.Add(New IEntry() {Props.Ratio})
        oTable.Cols.AddStrings(Me.Select(Function(x) x.Result), "Result", , System.Windows.HorizontalAlignment.Center)

        CheckOut.AddLists("Worst Stress UR", PlotLabels, URs)
        CheckOut.AddLists("Worst Stress LC", PlotLabels, Me.Select(Function(x) x.LoadCase).ToList)

        Return New OutputResult(oTable.Output(,), Me.Select(Function(x) x.Result).ToList.ToResult)
    End Function

    Public Sub Merge(NewWorstCases As ClsWorstRisStress_Collection)
        ' An empty collection simply adopts the new records. Otherwise the item at each position
        ' is updated through CheckWorst, which needs this list to have at least as many entries as
        ' NewWorstCases.
        If Me.HasItems() Then
            For Each newItem In NewWorstCases
                Dim I = NewWorstCases.IndexOf(newItem)
                Me.Item(I).CheckWorst(newItem)
            Next
        Else
            Me.AddRange(NewWorstCases)
        End If

    End Sub

    Function Result() As String
        Dim Results = New List(Of String)
        For Each item As ClsWorstRisStress In Me
            Results.Add(item.Result.ToLower)
        Next
        ' Matching ignores case and FAIL outranks PASS. Any other outcome, or an empty collection,
        ' yields NEUTRAL.
        If Results.Contains("FAIL".ToLower) Then
            Return "FAIL"
        ElseIf Results.Contains("PASS".ToLower) Then
            Return "PASS"
        Else
            Return "NEUTRAL"
        End If
    End Function
#End Region
End Class
