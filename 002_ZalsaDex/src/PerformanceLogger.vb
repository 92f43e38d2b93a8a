Imports System.Diagnostics

Public Class PerformanceLogger
    ' This dictionary stores multiple stopwatches by name, along with the count for each marker
    Private Shared ReadOnly markers As New Dictionary(Of String, (Stopwatch As Stopwatch, Count As Integer, TotalElapsed As Long))()

    ''' <summary>
    ''' While False, every member except DeleteAllMarkers returns at once, and StopMarker then
    ''' returns 0.
    ''' </summary>
    Public Shared Property Enabled As Boolean = False

    ''' <summary>
    ''' Starts a stopwatch for the specified marker name.
    ''' </summary>
    Public shared Sub StartMarker(markerName As String)
        if not Enabled then Exit sub
        ' Add the marker if not already present, or restart it if it exists
        If Not markers.ContainsKey(markerName) Then
            markers(markerName) = (New Stopwatch(), 0, 0)
        End If

        ' Reset and start the stopwatch for the marker
        markers(markerName).Stopwatch.Restart()
        ' Restarting a running marker discards its current interval and still counts as a start.
        markers(markerName) = (markers(markerName).Item1, markers(markerName).Item2 + 1, markers(markerName).Item3)
    End Sub

    ''' <summary>
    ''' Stops the stopwatch for the specified marker name and logs the elapsed time.
    ''' Returns the elapsed time in milliseconds.
    ''' </summary>
    Public shared Function StopMarker(markerName As String) As Long

        If not Enabled then Exit Function

        If markers.ContainsKey(markerName) AndAlso markers(markerName).Stopwatch.IsRunning Then
            ' Stop the stopwatch
            markers(markerName).Stopwatch.Stop()

            ' Compute elapsed time in milliseconds
            Dim elapsed As Long = markers(markerName).Stopwatch.ElapsedMilliseconds
            Dim totalElapsed As Long = markers(markerName).TotalElapsed + elapsed

            ' Update the total elapsed time
            markers(markerName) = (markers(markerName).Stopwatch, markers(markerName).Count, totalElapsed)


            ' Optionally, log the elapsed time to a file or the console
            LogElapsedTime(markerName, elapsed)

            Return elapsed
        Else
            ' Also thrown for a marker that is already stopped, which is why ToggleMarker and
            ' StopAllMarkers test IsRunning first.
            Throw New ArgumentException("Marker name not found or marker not started.")
        End If
    End Function

    Public Shared Sub ToggleMarker(markername As String)
        If Not Enabled Then Exit Sub
        If markers.ContainsKey(markername) AndAlso markers(markername).Stopwatch.IsRunning Then
            StopMarker(markername)
        Else StartMarker(markername)
        End If
    End Sub

    ''' <summary>
    ''' Logs the elapsed time (Can be extended to file or external system logging).
    ''' </summary>
    Private Shared Sub LogElapsedTime(markerName As String, elapsedMilliseconds As Long)
    End Sub

    ''' <summary>
    ''' Stops all markers and logs the times.
    ''' </summary>
    Public Shared Sub StopAllMarkers()
        if not Enabled then Exit sub
        ' Keys are copied because StopMarker writes entries back, which would break a live
        ' enumeration of the dictionary.
        For Each markerName As String In markers.Keys.ToList()
            If markers(markerName).Stopwatch.IsRunning Then
                StopMarker(markerName)
            End If
        Next
    End Sub

    Public Shared Sub DisplayAllMarkers()
        if not Enabled then Exit sub
        ' Find the largest elapsed time among all markers
        Dim maxElapsedTime As Long = markers.Values.Select(Function(m) m.TotalElapsed).DefaultIfEmpty(0).Max()

        For Each markerName As String In markers.Keys
            Select Case markerName

                Case Else
                    Dim markerData = markers(markerName)
                    Dim totalElapsed = markerData.TotalElapsed
                    Dim count As Integer = markerData.Count
                    ' Example: 50 ms against a maximum of 200 ms gives 25. The guard gives 0 when
                    ' every total is 0.
                    Dim percentage As Double = If(maxElapsedTime > 0, (totalElapsed / maxElapsedTime) * 100, 0)
            End Select
        Next
        ' Totals and counts are cleared after each display, but the marker names remain.
        ResetAllMarkers()
    End Sub

    ''' <summary>
    ''' Resets all markers.
    ''' </summary>
    Public Shared Sub ResetAllMarkers()
        if not Enabled then Exit sub
        For Each markerName As String In markers.Keys.ToList()
            If markers(markerName).Stopwatch.IsRunning Then markers(markerName).Stopwatch.Restart() Else markers(markerName).Stopwatch.Reset()
            markers(markerName) = (markers(markerName).Stopwatch, 0, 0)
        Next
    End Sub

    ''' <summary>
    ''' Deletes all markers
    ''' </summary>
    Public Shared Sub DeleteAllMarkers()
        markers.Clear()
    End Sub

    ''' <summary>
    ''' Provides a using-disposable scope for auto start/stop timing around a code block.
    ''' </summary>
    Public NotInheritable Class Scope
        Implements IDisposable

        Private ReadOnly _markerName As String
        Private _disposed As Boolean = False

        Public Sub New(markerName As String)
            if not Enabled then Exit Sub
            _markerName = markerName
            StartMarker(_markerName)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            if not Enabled then Exit sub
            If Not _disposed Then
                StopMarker(_markerName)
                ' Prevents a second StopMarker, which would throw on the stopped stopwatch.
                _disposed = True
            End If
        End Sub
    End Class
End Class
