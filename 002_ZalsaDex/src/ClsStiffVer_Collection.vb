' Holds the vertical stiffeners of a stack, with the header, load type, layer names and file key
' fixed in the constructor. Editing switches every stiffener to summary UI before opening a
' data-grid editor.
Imports ZalsaDex.Reports.Add

<Serializable>
Public Class ClsStiffVer_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsStiffVer)
    Implements IUserInputs

    Public Sub New()
        Header = "Vertical Stiffeners"
        StackAttachLoadType = "Uniform"
        Layer = "Stiffeners - Vertical"
        LayerElevations = "Elevations Stiffeners"

        FileIOKey = "_StiffVer_"
    End Sub

    Private Sub UseSummaryUI(ByVal Value As Boolean)
        For Each Stiff In Me
            Stiff.Stiffener.UseSummaryUI = Value
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Summary mode must be set before the grid opens. Nothing here sets it back to False.
        UseSummaryUI(True)
        Return WPFUserInputDG.Edit(Me, "Vertical Stiffeners")
    End Function

    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection
        ' The weight table lists per-stiffener properties, followed by COG and weight columns that
        ' carry computed totals.
        Dim td As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{StackComponent} [{LoadType}]")

        td.Cols.Add(New IEntry() {Me.Props.TopElevUI, Me.Props.BotElevUI, Me.Props.Length, Me.Props.StiffAreaUI, Me.Props.Density, Me.Props.QtyUI, Me.Props.WtUniform})
        td.Cols.Add(Me.Props.COGUI, COG())
        td.Cols.Add(Me.Props.Weight, Weight())

        Return td.Output
    End Function

End Class
