' Holds roof profile points and thins them to where the slope or component changes. Add skips
' near-duplicates, and RemoveRedundant sorts by distance then height before comparing neighbouring
' slopes.
Imports ZalsaDex

<Serializable()> Public Class ClsRoofDefinitionCollection
	Inherits List(Of ClsRoofDefinition)

	Public Sub New()
	End Sub

	Public Sub New(List As IEnumerable(Of ClsRoofDefinition))
		AddRange(List)
	End Sub

	Public Overloads Sub Add(_DistanceFromStart As Double, _Height As Double, _Component As String)
		Dim NewRoof As New ClsRoofDefinition(_DistanceFromStart, _Height, _Component)
		If Not Contains(NewRoof) Then Add(NewRoof)
	End Sub

	Public Function Slope(RoofIndex As Integer) As Units.Angular
		If RoofIndex < 0 OrElse RoofIndex > Count - 1 Then Return Units.Angular.From.Degrees(0)
		' The last index reuses the preceding segment, and any other index uses the segment to the
		' next point; e.g. (0,3) then (4,5) gives atan(2/4) ≈ 26.57°.
		Dim RoofFirst = Me(If(RoofIndex = Count - 1, RoofIndex - 1, RoofIndex))
		Dim RoofSecond = Me(If(RoofIndex = Count - 1, RoofIndex, RoofIndex + 1))
		Dim Slope_ = Math.Atan((RoofSecond.Height - RoofFirst.Height) / (RoofSecond.DistanceFromStart - RoofFirst.DistanceFromStart))
		Return Units.Angular.From.Degrees(Slope_ * 180 / Math.PI)
	End Function

	Private Sub SortList()
		Dim Sorted As New ClsRoofDefinitionCollection(From Roof In Me Order By Roof.DistanceFromStart, Roof.Height)
		Clear()
		For Each Roof In Sorted
			Add(Roof)
		Next
	End Sub

	Public Function RemoveRedundant() As ClsRoofDefinitionCollection
		SortList()
		If Count <= 2 Then Return Me
		Dim FilteredList As New ClsRoofDefinitionCollection From {Me(0)}
		' Each middle point stays only if the slopes into and out of it differ beyond 0.01
		' degrees, or the component changes after it.
		For n = 1 To Count - 2
			If Slope(n - 1).Degrees.IsNotEqual(Slope(n).Degrees, 0.01) OrElse
					Me(n).Component.IsNotEqual(Me(n + 1).Component) Then
				FilteredList.Add(Me(n))
			End If
		Next
		FilteredList.Add(Me.Last)
		Return FilteredList
	End Function
End Class
