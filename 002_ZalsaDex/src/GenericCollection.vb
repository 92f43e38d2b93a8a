''' <summary>
''' Holds a list of items in Items, which Add appends to. The other methods run a selector over
''' every item, in list order, and return lists of numbers or objects, sometimes with a sum or
''' footer entry on the end.
''' </summary>
<Serializable>
Public Class GenericCollection(Of T)

	''' <summary>
	''' Creates a list of Counters Based on a 1-Based Counter
	''' </summary>
	''' <param name="StartNumber"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CounterList(Optional StartNumber As Integer = 1) As List(Of Integer)
		Dim result As New List(Of Integer)

		' With three items and the default StartNumber of 1 this yields 1, 2, 3; an empty
		' collection yields an empty list.
		For i = 0 To Items.Count - 1
			result.Add(i + StartNumber)
		Next

		Return result

	End Function

	Public Function GetListOfDouble(propertySelector As Func(Of T, Double), Optional AddSumRow As Boolean = False) As List(Of Double)
		Dim result As List(Of Double) = Items.Select(propertySelector).ToList
		If AddSumRow Then
			' The sum is taken before it is appended, so it covers only the item values, and the
			' result has one more entry than Items.
			result.Add(result.Sum)
		End If
		Return result.ToListOfDouble()
	End Function

	Public Function GetListOfObject(propertySelector As Func(Of T, String), Optional ByVal FooterRow As String = "") As List(Of Object)
		Dim result = Items.Select(propertySelector).ToListOfObject()
		' The footer is always added, even when left at its empty default.
		result.Add(FooterRow)
		Return result
	End Function

	Public Function GetListOfObject(propertySelector As Func(Of T, Double), Optional ByVal FooterRow As String = "") As List(Of Object)
		Dim result = Items.Select(propertySelector).ToListOfObject()
		result.Add(FooterRow)
		Return result.ToListOfObject()
	End Function

	Public Function Sum(propertySelector As Func(Of T, Double)) As Double
		Return Items.Select(propertySelector).ToList.Sum
	End Function

	Public Property Items() As List(Of T) = New List(Of T)

	Public Sub Add(item As T)
		Items.Add(item)
	End Sub
End Class
