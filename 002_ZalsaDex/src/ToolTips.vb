''' <summary>
''' Builds tooltip texts for elevation entries, naming the given item and showing the allowed range
''' from 0 to ElevationHelper.StackHtGlobal, formatted by the elevation unit's SendStrToForm.
''' </summary>
Public Class ToolTips
	Public Shared Function TopElevation(item As String) As String
		' StackHtGlobal is read on each call, so the text follows the current stack height.
		Return "Enter the Top Elevation for this " & item & ", which should never be higher than the top of the stack (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(ElevationHelper.StackHtGlobal, True, True) & ")."
	End Function

	Public Shared Function BottomElevation(item As String) As String
		Return "Enter the Bottom elevation for this " & item & ", which should never be lower than the bottom of the stack (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(0, True, True) & ")."
	End Function

	Public Shared Function Elevation(item As String) As String
		Return "Enter the elevation for this " & item & ", which should be between (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(0, True, True) & ") and (" & PublicUnits.Unit.Elevation.Flex3.SendStrToForm(ElevationHelper.StackHtGlobal, True, True) & ")"
	End Function

End Class
