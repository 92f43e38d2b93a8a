' Builds a three-column report table from a corrosion collection and a worst stress-ratio
' collection. Each row is elevation, corrosion loss and the matching maximum stress ratio.
Imports ZalsaDex.Reports.Add

Public Class ClsRetirement

    Public Property Corrosion As ClsCorrosion_Collection
    Public Property Worst_SR As ClsWorstRisStress_Collection

    Public Sub New(ByVal _Corrosion As ClsCorrosion_Collection, _Worst_SR As ClsWorstRisStress_Collection)
        Corrosion = _Corrosion
        Worst_SR = _Worst_SR
    End Sub

    Public Function Generate_Output() As ClsOutput_Collection

        Dim Elevation As New List(Of Double)
        Dim Corrosion_Loss As New List(Of Double)
        Dim SR_Vals As New List(Of Double)

        ' Rows are paired by position, so Worst_SR needs at least as many items as Corrosion. Item
        ' i of one collection must describe the same elevation as item i of the other.
        For i = 0 To Corrosion.Count - 1
            Dim cur_Corrosion = Corrosion.Item(i)
            Elevation.Add(cur_Corrosion.Elevation)
            Corrosion_Loss.Add(cur_Corrosion.Corrosion)
            SR_Vals.Add(Worst_SR.Item(i).Ratio.Places3)
        Next


        'GENERIC
        Dim table As New ClsTableData(Me, 0, "", Nothing, "", False, True, True) With {.HdrLine_Show = False}

        ' Each column takes its unit and display format from the Unit setting passed here.
        table.Cols.AddDouble("Elevation", "", Unit.Elevation.Places3, Elevation)
        table.Cols.AddDouble("Corrosion", "", Unit.Length.In_mm, Corrosion_Loss)
        table.Cols.AddDouble("Max SR", "", Unit.Unity.Places3, SR_Vals)

        Return table.Output(Nothing, True)

    End Function

End Class
