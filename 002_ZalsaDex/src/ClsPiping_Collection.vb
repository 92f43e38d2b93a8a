''' <summary>
''' Holds piping entries, sets their display and file settings on construction, and builds two
''' reports: a weight table with per-entry dimensions plus collection COG and weight, and a wind
''' area output joined from each entry's own.
''' </summary>
<Serializable>
Public Class ClsPiping_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsPiping)
    Implements IUserInputs
    Public Sub New()
        Header = "Piping"
        StackAttachLoadType = "Uniform"
        EditWindowWidth = 1400
        EditWindowHeight = 500
        FileIOKey = "_Piping_"
    End Sub

    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection
        ' The title joins the riser type, the header and the load type, and COG and weight take
        ' collection-level totals.
        With New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{Header} [{LoadType}]")
            .Cols.Add(Me.Props.DescriptionUI, "Total")
            .Cols.Add(New IEntry() {Me.Props.TopElevUI, Me.Props.BotElevUI, Me.Props.Actual_Outer_DiaUI, Me.Props.QtyUI,
                      Me.Props.ThkUI, Me.Props.Insul_ThkUI, Me.Props.WtUniform})
            .Cols.Add(Me.Props.COGUI, COG)
            .Cols.Add(Me.Props.Weight, Weight)
            Return .Output
        End With
    End Function

    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        ' The order of entries and of their outputs is kept.
        Return New ClsOutput_Collection(Me.SelectMany(Function(x) x.OutputWindArea(TOCLevel)))
    End Function

End Class
