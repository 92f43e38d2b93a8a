Imports System.ComponentModel

''' <summary>
''' Checks lists of elevation entries that are expected to run from the top entry down to the bottom
''' one. Errors are attached to the list items themselves.
''' </summary>
Public Module ElevationHelper


    ''' <summary>
    ''' Validates list for specified kind of validation done for 2 items
    ''' </summary>
    ''' <param name="source">List to validate each item of</param>
    ''' <param name="propertyName">The property to perform the validation on</param>
    ''' <param name="validate2Items">The specified validation that compares 2 items to validate against</param>
    ''' <remarks>>2 is neccessary because there must be at least 2 items in the list for any of these validation to be necessary.</remarks>

    Public Delegate Sub Validate2Items(Current As Object, Other As Object, propertyName As String)
    ''' <summary>
    ''' Validates the list, comparing each item to the next item only
    ''' </summary>
    ''' <param name="source">List to validate</param>
    ''' <param name="propertyName">Property to check</param>
    ''' <param name="validate2Items">Specific kind of validation for 2 items</param>
    ''' <remarks>Assumes the list is in descending order with the first item on top and the last on the bottom</remarks>
    Public Sub ValidateListNext(source As Object, propertyName As String, validate2Items As Validate2Items)
        ' Errors are cleared before the count check, so an empty or single-item list still loses
        ' its old errors.
        ClearListErrors(source, propertyName)
        If source.Count <= 1 Then
            Exit Sub 'Need at least 2 items in the list to compare 2 items to validate against
        End If

        ' Each item is compared only with the next one, and the last item is never passed as
        ' Current.
        For Current = 0 To source.Count - 2
            validate2Items(source.Item(Current), source.Item(Current + 1), propertyName)
        Next

    End Sub
    ''' <summary>
    ''' Validates the list against every other item in the list
    ''' </summary>
    ''' <param name="source">The list to run validation for</param>
    ''' <param name="propertyName">Property to run the validation against</param>
    ''' <param name="validate2Items">The specific kind of validation for 2 items</param>
    ''' <remarks>Could be used for if multiple items overlap which could be difficult for the higher level item to check. Or for bands that need to overlap</remarks>
    Public Sub ValidateListAll(source As Object, propertyName As String, validate2Items As Validate2Items)
        ClearListErrors(source, propertyName)
        If source.Count <= 1 Then
            Exit Sub 'Need at least 2 items in the list to compare 2 items to validate against
        End If
        ' Every ordered pair is visited, so each pair is checked in both directions. For example,
        ' 4 items give 12 calls.
        For Current = 0 To source.Count - 1
            For Other = 0 To source.Count - 1
                If Current <> Other Then
                    validate2Items(source.Item(Current), source.Item(Other), propertyName)
                End If
            Next
        Next
    End Sub
    Private Sub AddCollectionError(other As Object, errorStr As String)
        other.AddCollectionError("TopElev", errorStr, Severity.Warning)
        other.AddCollectionError("BotElev", errorStr, Severity.Warning)
    End Sub
    ''' <summary>
    ''' The collection is late bound, so every item must expose ClearCollectionErrors. An empty
    ''' collection does nothing.
    ''' </summary>
    Public Sub ClearListErrors(collection As Object, propertyName As String)
        For Each itm In collection
            itm.ClearCollectionErrors(propertyName)
        Next
    End Sub

    Public Event GlobalStackHeightChanged As EventHandler(Of EventArgs)

    Public Property StackHtGlobal As Double
        Get
            ' In Demo the getter always returns 260, whatever value was set.
            If LicenseLevel = "Demo" Then
                Return 260
            End If
            Return If(GlobalValretroStack.StackSys?.Riser?.Ht, 0) ' If a stacked test is run
        End Get
        Set(value As Double)
            GlobalValretroStack.StackSys.Riser.Ht = value
        End Set
    End Property
    ''' <summary>
    ''' Each item's ElevBot must equal the TopElev of the item below it. The error goes on the lower
    ''' item. Exceptions are shown to the user rather than thrown.
    ''' </summary>
    Public Sub ValidateElevationRangesDescending(Of T As {WPFNotificationsBase, IElevationRange})(elevationCollection As BindingList(Of T), propertyName As String)
        If elevationCollection Is Nothing Then Exit Sub
        Try
            ClearListErrors(elevationCollection, propertyName)
            With elevationCollection
                If .Count <= 1 Then Exit Sub 'Check to make sure there are at least 2 entries
                For count = 0 To .Count - 2 ' -2 is so it doesn't go beyond the final entry.
                    Dim dblVal As Double = .Item(count).ElevBot
                    Dim dblValToCompareAgainst As Double = .Item(count + 1).TopElev
                    Dim item As WPFNotificationsBase = .Item(count + 1)
                    ' This is an exact Double comparison with no tolerance, so any difference
                    ' counts as a gap or overlap.
                    If dblVal <> dblValToCompareAgainst Then
                        item?.AddCollectionError(propertyName, $"The elevations must be entered in descending order without gaps, so this elevation must be = {Unit.Elevation.Flex3.SendStrToForm(dblVal)}", Severity.Error)
                    End If
                Next

            End With
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each elevation must be strictly below the one before it. The error goes on the lower item.
    ''' </summary>
    Public Sub ValidateElevationsDescending(Of T As {WPFNotificationsBase, IElevation})(elevationCollection As BindingList(Of T), Optional propertyName As String = "Elevation")
        If elevationCollection Is Nothing Then Exit Sub
        Try
            ClearListErrors(elevationCollection, propertyName)
            With elevationCollection
                If .Count <= 1 Then Exit Sub 'Check to make sure there are at least 2 entries
                For count = 0 To .Count - 2 ' -2 is so it doesn't go beyond the final entry.
                    Dim dblVal As Double = .Item(count).Elevation
                    Dim dblValToCompareAgainst As Double = .Item(count + 1).Elevation
                    Dim item As WPFNotificationsBase = .Item(count + 1)
                    If dblVal <= dblValToCompareAgainst Then
                        item?.AddCollectionError(propertyName, $"The elevations must be entered in descending order, so this elevation must be < {Unit.Elevation.Flex3.SendStrToForm(dblVal)}", Severity.Error)
                    ElseIf ElevMatch(dblVal, dblValToCompareAgainst) Then
                        item?.AddCollectionError(propertyName, $"The elevations can not be withing 0.1 ft [0.03 m] within each other, or it creates instabilities due to the small element size. Elevation must be < {Unit.Elevation.Flex3.SendStrToForm(dblVal - 0.1)}", Severity.Error)
                    End If
                Next

            End With
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    'Notes about low elevs not lining up with the top elevation of the next.
    Public Sub ValidateElevationsOverlap(Of T As {WPFNotificationsBase, IElevationRange})(elevationCollection As BindingList(Of T), typeName As String)
        If elevationCollection Is Nothing Then Exit Sub
        ClearListErrors(elevationCollection, "ElevTop")
        If elevationCollection.Count <= 1 Then Exit Sub 'Check to make sure there are at least 2 entries
        For count = 0 To elevationCollection.Count - 2 ' -2 is so it doesn't go beyond the final entry.
            Dim currentItem As IElevationRange = elevationCollection.Item(count)
            For otherCount = count + 1 To elevationCollection.Count - 1 ' -1 is because count is on 0
                Dim otherItem As IElevationRange = elevationCollection.Item(otherCount)
                Dim overlapTop As Double
                Dim overlapBot As Double
                If OverlappingRange(currentItem.TopElev, currentItem.ElevBot, otherItem.TopElev, otherItem.ElevBot, overlapTop, overlapBot) Then
                    Dim errorStr = $"This {typeName} overlaps with the {typeName} from {Unit.Elevation.Flex3.SendStrToForm(currentItem.TopElev)} to {Unit.Elevation.Flex3.SendStrToForm(currentItem.ElevBot)}"
                    CType(otherItem, WPFNotificationsBase)?.AddCollectionError("ElevTop", errorStr, Severity.Error)
                End If
            Next
        Next
    End Sub

End Module
