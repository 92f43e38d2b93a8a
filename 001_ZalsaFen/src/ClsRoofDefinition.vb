' Holds one roof profile point: a distance, a height and a component name. Equality matches both
' numbers within 0.01 and requires the components to match.
Imports ZalsaDex

<Serializable()> Public Class ClsRoofDefinition
	Public DistanceFromStart, Height As Double
	Public Component As String

	Public Sub New()
	End Sub

	Public Sub New(_DistanceFromStart As Double, _Height As Double, _Component As String)
		DistanceFromStart = _DistanceFromStart
		Height = _Height
		Component = _Component
	End Sub

	Public Overrides Function Equals(obj As Object) As Boolean
		If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then
			Return False
		End If
		Dim RoofDef = CType(obj, ClsRoofDefinition)
		' The collection's Add relies on this through Contains, so a point within 0.01 of one
		' already stored is not added again.
		Return DistanceFromStart.IsEqual(RoofDef.DistanceFromStart, 0.01) AndAlso Height.IsEqual(RoofDef.Height, 0.01) AndAlso Component.IsEqual(RoofDef.Component)
	End Function

	Public Overrides Function GetHashCode() As Integer
		Return DistanceFromStart.GetHashCode() Xor Height.GetHashCode() Xor Component.GetHashCode()
	End Function
End Class
