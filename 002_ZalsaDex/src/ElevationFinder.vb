''' <summary>
''' Maps an elevation to the stack item whose band contains it, and keeps item 0's elevation equal
''' to the global stack height. Index 0 is the top. Each item's band runs from the next item's
''' elevation, or 0 for the last item, up to its own, so elevations must descend by index.
''' </summary>
Public Module ElevationFinder

    Public Sub UpdateStackHtOnItem0(Of T As IElevation)(collection As WPFNotificationsCollectionBase(Of T))
        If collection.Count > 0 AndAlso collection(0).Elevation <> ElevationHelper.StackHtGlobal Then
            collection(0).Elevation = ElevationHelper.StackHtGlobal
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function FindAtElevation(Of T As IElevation)(collection As WPFNotificationsCollectionBase(Of T), Elev As Double) As T

        If collection.HasItems.IsFalse Then Return Nothing
        'If above highest tank--use top tank
        If ElevationHelper.StackHtGlobal.IsNotZero AndAlso Elev > ElevationHelper.StackHtGlobal Then Elev = ElevationHelper.StackHtGlobal

        If Elev < 0 Then Elev = 0

        For i As Integer = 0 To collection.Count - 1
            Dim item = collection(i)
            Dim Top As Double = item.Elevation
            Dim bottom As Double = If(collection.IndexOverEnd(i + 1), 0, collection(i + 1).Elevation)
            'If elevation hits an elevation boundary, use that boundary
            If Elev.ElevMatch(Top) Then Elev = Top
            If Elev.ElevMatch(bottom) Then Elev = bottom

            ' For example, with tops 30, 20, 10 and Elev 15, the band (20,30] fails and the band
            ' (10,20] returns item 1.
            If Elev <= Top And Elev > bottom Then Return item
        Next

        'If still not found, then check for a zero elevation case
        If Elev.IsMatch(0, 0.01) Then Return collection(collection.Count - 1)

        Return Nothing

    End Function

End Module
