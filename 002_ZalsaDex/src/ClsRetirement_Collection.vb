' Keeps one record per iteration of a corrosion-estimation loop, each pairing a corrosion
' collection with the worst stress ratios it produced. Add builds a record from those two
' collections, and Generate_Output writes every record under a numbered iteration header.
' Est_Corrosion_BruteForce proposes the next corrosion values from the latest record, using
' Previous_Corrosion_SR to look back over earlier records. AllPass checks the latest record's
' ratios. The code assumes every record lists its elements in the same order, because element
' positions are shared across records.
Imports System.Windows

Public Class ClsRetirement_Collection
    Inherits List(Of ClsRetirement)

    Public Sub New()
    End Sub
    Public Overloads Sub Add(Corrosion As ClsCorrosion_Collection, Worst_SR As ClsWorstRisStress_Collection)
        Dim Rtmt As ClsRetirement = New ClsRetirement(Corrosion, Worst_SR)
        MyBase.Add(Rtmt)
    End Sub
    Public Function Generate_Output() As ClsOutput_Collection
        Dim oph As New ClsOutput_Collection
        Dim iter As Integer = 0
        Dim header As String

        For Each ret In Me
            iter += 1
            ' Iterations are numbered from 1 in list order.
            header = String.Format("Iteration # {0}", iter)
            oph.AddHdr(0, header, header, "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12.0, General.HTMLFontStyle.Bold)
            oph.Add(ret.Generate_Output())
        Next

        Return oph

    End Function

    ''' <summary>
    ''' Moves each element's corrosion toward a stress ratio just under 1, using smaller steps as
    ''' the ratio gets closer. A ratio above 1 lowers corrosion and a ratio below 1 raises it, by
    ''' 0.020 outside 0.3–2, by 0.003 outside 0.7–1.3 and by 0.001 outside 0.95–1.02. Ratios from 1
    ''' to 1.02 lower it by 0.001, and ratios from 0.95 to 1 leave it unchanged. Example: ratio 1.5
    ''' with corrosion 0.100 gives 0.097.
    ''' </summary>
    Public Function Est_Corrosion_BruteForce() As ClsCorrosion_Collection
        Dim Corrosion As ClsCorrosion_Collection = New ClsCorrosion_Collection(Me)
        ' Cleared so the result holds only the per-element values added in the loop.
        Corrosion.Clear()

        ' The element count and elevations come from the first record, while the ratios and
        ' current corrosion come from the last.
        For Idx_Lastest_Sset As Integer = 0 To Me(0).Corrosion.Count - 1
            Dim Elev As Double = Me(0).Corrosion(Idx_Lastest_Sset).Elevation
            Dim Ret As ClsRetirement = Me(Me.Count - 1)
            Dim New_SR As Double = Ret.Worst_SR(Idx_Lastest_Sset).Ratio.Places3.Value
            Dim Old_Cor As Double = Ret.Corrosion(Idx_Lastest_Sset).Corrosion
            Dim New_Cor As Double

            If New_SR > 2 Then
                New_Cor = Old_Cor - 0.020
            ElseIf New_SR < 0.3 Then
                New_Cor = Old_Cor + 0.020
            ElseIf New_SR > 1.3 Then
                New_Cor = Old_Cor - 0.003
            ElseIf New_SR < 0.7 Then
                New_Cor = Old_Cor + 0.003
            ElseIf New_SR > 1.02 Then
                New_Cor = Old_Cor - 0.001
            ElseIf New_SR < 0.95 Then
                New_Cor = Old_Cor + 0.001
                'check for infinite loop
                Dim prev_SR As Double = Previous_Corrosion_SR(New_Cor, Idx_Lastest_Sset)
                If prev_SR <> Double.NaN Then
                    If prev_SR > 1 Then
                        New_Cor = Old_Cor
                    End If
                End If
            ElseIf New_SR > 1 Then
                New_Cor = Old_Cor - 0.001
            Else
                New_Cor = Old_Cor  'no change in corrosion
            End If

            Corrosion.Add(Elev, New_Cor)

        Next

        Return Corrosion
    End Function

    ''' <summary>
    ''' Returns the worst ratio of the first record whose corrosion for this element equals New_Cor
    ''' by exact Double equality. Returns NaN when no record matches.
    ''' </summary>
    Private Function Previous_Corrosion_SR(New_Cor As Double, Elem_Index As Integer) As Double
        Dim Corrosion As List(Of Double) = Me.Select(Function(Retirement) Retirement.Corrosion(Elem_Index).Corrosion).ToList
        Dim Worst_SR As List(Of Double) = Me.Select(Function(Retirement) Retirement.Worst_SR(Elem_Index).Ratio.Places3.Value).ToList

        If Corrosion.Contains(New_Cor) Then
            Return Worst_SR.Item(Corrosion.IndexOf(New_Cor))
        Else
            Return Double.NaN
        End If

    End Function

    ''' <summary>
    ''' NumFails counts the last record's elements whose 3-place ratio exceeds 1, and the check
    ''' passes only when that count is zero.
    ''' </summary>
    Public Function AllPass(ByRef NumFails As Integer) As Boolean
        NumFails = Me.Last?.Worst_SR.Where(Function(x) x.Ratio.Places3 > 1).Count
        Return NumFails <= 0
    End Function

End Class
