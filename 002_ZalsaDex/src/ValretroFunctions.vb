Imports System.IO
Imports System.Text.RegularExpressions
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.Statistics


Public Module ValretroFunctions

	Public Property SWP As New StopWatchPro

	<Serializable>
	Public Class ListBounds

		''' <summary>
		''' The bound values are read from ValueList when constructed, so later changes to the list
		''' are not reflected. Both indices must be valid in the list.
		''' </summary>
		Public Sub New(ValueList As List(Of Double), _LowerIndex As Integer, _UpperIndex As Integer)
			LowerIndex = _LowerIndex
			UpperIndex = _UpperIndex
			LowerValue = ValueList(LowerIndex)
			UpperValue = ValueList(UpperIndex)
		End Sub

		Public LowerValue As Double
		Public LowerIndex As Integer
		Public UpperValue As Double
		Public UpperIndex As Integer
	End Class
	
	Public Class StopWatchPro
		Inherits System.Diagnostics.Stopwatch
		Public Sub New()
		End Sub
    
		Public Sub ShowClear(header As String)
			Me.Restart()
			
		End Sub
		
		Public Sub Show(header As String)
		
		End Sub
		
	End Class
	''' <summary>
	''' Returns True if the text is Nothing, empty or only white space
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function IsBlank(originalValue As String) As Boolean
		Return String.IsNullOrWhiteSpace(originalValue)
	End Function
	''' <summary>
	''' Returns True if the text is not blank
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function IsNotBlank(originalValue As String) As Boolean
		Return Not IsBlank(originalValue)
	End Function
	Public Function IfBlank(originalString As String, replacementString As String) As String
		' Whitespace-only text counts as blank and is replaced.
		Return If(IsNotBlank(originalString), originalString, replacementString)
	End Function

	Public Function ValueOrDefault(originalValue As String, replacementString As String) As Boolean
		' The chosen text goes through CBool, so it must be "True", "False" or numeric; any other
		' text throws InvalidCastException.
		Return CBool(If(String.IsNullOrWhiteSpace(originalValue), replacementString, originalValue))
	End Function
	''' <summary>
	''' The value is snapped only when it differs but lies within the tolerance (inclusive). Larger
	''' differences leave it unchanged.
	''' </summary>
	Public Sub UpdateIfClose(ByRef originalValue As Double, newValue As Double, Optional toleranceDifference As Double = 0.01)
		Dim difference As Double = Math.Abs(originalValue - newValue)
		If difference > 0.0 AndAlso difference <= toleranceDifference Then originalValue = newValue
	End Sub
	<Runtime.CompilerServices.Extension()>
	Public Function IsMatch(value1 As Double, value2 As Double, Optional toleranceDifference As Double = 0.01) As Boolean
		Dim difference As Double = Math.Abs(value1 - value2)
		Return (difference <= toleranceDifference)
	End Function
	Public Function IsNotMatch(value1 As Double, value2 As Double, Optional toleranceDifference As Double = 0.01) As Boolean
	    Return Not IsMatch(value1, value2, toleranceDifference)
	End Function
	Public Function TemperatureConvert_FtoC(Temperature_F As Double) As Double
		Return (5 / 9) * (Temperature_F - 32)
	End Function
	Public Function TemperatureConvert_CtoF(Temperature_C As Double) As Double
		Return (9 / 5) * (Temperature_C) + 32
	End Function

	Public Function Letter(Index As Integer) As String
		'Returns 0 - A, 1-B, 2-C, etc...
		If (Index < 0) OrElse (Index > 25) Then Return "AA"  'out of bound return AA
		Return Chr(65 + Index)
	End Function
	Public Function DegToRad(degree As Double) As Double
		Return Trig.DegreeToRadian(degree)
	End Function
	Public Function RadToDeg(radian As Double) As Double
		Return Trig.RadianToDegree(radian)
	End Function

	''' <summary>
	''' Pitch is the rise per 12 units of run, e.g. a pitch of 12 gives 45 degrees.
	''' </summary>
	Public Function PitchToDeg(Pitch As Double) As Double
		'Returns angle in Degrees given the following Pitch
		Return Math.Atan(Pitch / 12.0) * 180 / Math.PI
	End Function

	Public Function DegToPitch(Deg As Double) As Double
		'Returns Pitch given the following Angle in Degrees
		Return Math.Tan(Deg * Math.PI / 180) * 12.0
	End Function


	''' <summary>
	''' TempVal is passed ByRef, so the caller's string has its commas replaced by dots, e.g. "1,5"
	''' becomes "1.5" and returns 1.5. Val stops at the first non-numeric character, and Nothing or
	''' empty returns 0.
	''' </summary>
	Public Function StrVal(ByRef TempVal As String) As Double
		Try
			TempVal = Replace(TempVal, ",", ".")
			Return If(Len(TempVal).IsNotZero, Val(TempVal), 0)
		Catch ex As Exception
			Return Val(TempVal)
		End Try
	End Function

	Public Function MultiLine(ParamArray lines() As String) As String
		' Nothing entries are dropped, but empty strings remain as blank lines.
		Return String.Join(Environment.NewLine, lines.Where(Function(line) line IsNot Nothing))
	End Function

	''' <summary>
	''' Each piece ends at the last split character seen, and that character is kept at the end of
	''' the piece. When no split character has been seen, the cut is forced at Max_Chars_Per_Line.
	''' An empty string returns an empty list.
	''' </summary>
	Public Function Split_Into_List(Line As String, Max_Chars_Per_Line As Integer, Optional Split_On_Character As Char = " "c) As List(Of String)
		'Ex: Takes a string and returns a list of strings that are not longer than Max_Chars_Per_Line.  The split occurs on the last occurrence of the string
		'Line:=BackgroundWorker Process Starting, Max_Chars_Per_Line:=15, Split_On_Character:=" "
		'Return:=|"BackgroundWorker" , "Process Starting"|

		'Ex: Line:=C:\My_Folder\My_Sub_Fold\My_Subby_Fold\MyFileName.txt", Max_Chars_Per_Line:=20, Split_On_Character:="\"
		'Return:= |"C:\My_Folder\", "My_Sub_Fold\", "My_Subby_Fold\", "MyFileName.txt"

		If Line Is Nothing Then Return Nothing

		Dim last_split_pos As Integer = 0, Count_Since_Last_Split As Integer = 0, Counter As Integer = 0, Output As String = ""
		Dim Output_List As New List(Of String)

		For I As Integer = 0 To Line.Length - 1
			' The final index always counts as a split point, so the last piece is flushed even
			' when it does not end in a split character.
			If Line(I) = Split_On_Character Or I = Line.Length - 1 Then   'determine last possible place to split
				last_split_pos = I
			End If

			Count_Since_Last_Split += 1
			If Count_Since_Last_Split = Max_Chars_Per_Line Or I = Line.Length - 1 Then 'perform the split
				If last_split_pos = 0 Then
					If I = Line.Length - 1 Then
						last_split_pos = Line.Length - 1
					Else
						'no split case, this wont find a proper period to split on.  We force it.
						last_split_pos = Max_Chars_Per_Line + Counter - 1
					End If
				End If
				' J runs inclusive from Counter to last_split_pos, so the next piece starts right
				' after the split character.
				For J As Integer = Counter To last_split_pos
					Output &= Line(J)
				Next
				Output_List.Add(Output)
				Counter = last_split_pos + 1
				Count_Since_Last_Split = 0
				Output = ""
				last_split_pos = 0
			End If
		Next
		Return Output_List
	End Function

	Public Function String_To_Multi(Line As String, Optional Max_Chars_Per_Line As Integer = 50) As String
		If Line Is Nothing Then Return Nothing
		Dim List As List(Of String) = Split_Into_List(Line, Max_Chars_Per_Line)

		' Every piece is followed by a newline; Trim then removes the final one, along with any
		' leading or trailing spaces.
		Dim Output As String = List.Aggregate("", Function(current, obj) current & obj & Environment.NewLine)
		Return Output.Trim
	End Function

	Public Function AirDensity(Elevation As Double) As Double
		'Given an elevation this will find the air density in lb/ft^3 based on the Table
		Dim Elevation_LIST As List(Of Double) = New Double() {0, 1000, 2000, 3000, 3281, 4000,
		5000, 6000, 6562, 7000, 8000, 9000, 9843, 10000}.ToList
		Dim AirDensity_LIST As List(Of Double) = New Double() {0.0765, 0.0742, 0.072, 0.0699, 0.0693, 0.0678,
		0.0659, 0.0639, 0.0629, 0.062, 0.0602, 0.0584, 0.0569, 0.0567}.ToList

		' The elevation is clamped to the table's 0 to 10000 range, e.g. 500 gives 0.07535 and
		' 12000 gives 0.0567.
		If Elevation < 0 Then Elevation = 0
		If Elevation > 10000 Then Elevation = 10000
		Return Interpolate_List(Elevation_LIST, AirDensity_LIST, Elevation)

	End Function

	Public Function Boolean_To_String(Bool_Val As Boolean) As String
		Return If(Bool_Val, "True", "False")
	End Function

	Public Function Boolean_To_YesNo(Bool_Val As Boolean) As String
		Return If(Bool_Val, "Yes", "No")
	End Function

	Public Function Num_of_Cols_Per_Table(Num_Cols_Tot As Integer, Max_Cols_Per_Table As Integer) As List(Of Integer)
		'ex) if Num_Cols_Tot = 14 and Max_Cols_Per_Table = 7
		'Then this function should return the List of integers: {7, 7} because the original table would be split evenly to Max Cols allowed

		'ex) Num_Cols_Tot = 14 and Max_Cols_Per_Table = 6
		'Then this function should return the List of integers: {5,5,4}   because we need 3 tables to fit the Original table of 14 cols
		'NOTE: If you just divided the cols evenly you would get {6,6,2}  which is not desired because we want to make the tables as even as possible


		Dim Num_of_Tabs As Double = Math.Ceiling(Num_Cols_Tot / Max_Cols_Per_Table)
		' For example, 14 columns with a maximum of 6 give ceil(14/6) = 3 tables and floor(14/3) =
		' 4 each, with remainder 14 Mod 3 = 2, so the first two tables get one extra column:
		' {5,5,4}.
		Dim Num_Cols_Even As Double = Math.Floor(Num_Cols_Tot / Num_of_Tabs)
		Dim Num_Remainder As Double = Num_Cols_Tot Mod Num_of_Tabs

		Dim Output_List As New List(Of Integer)

		For I As Double = 1 To Num_of_Tabs
			Dim Num_Cols As Double = If(I <= Num_Remainder, Num_Cols_Even + 1, Num_Cols_Even)
			Output_List.Add(Num_Cols)
		Next
		Return Output_List
	End Function

	Public Function Round_Precision(Val As Double, Precision As Double) As Double
		' A precision outside (0,1) falls back to whole-number rounding. Math.Round rounds halves
		' to even, so 2.5 gives 2.
		If Precision <= 0 Or Precision >= 1 Then Return Math.Round(Val)
		'Rounds the Value given the following Precision
		'Ex) Val=2.34 -  then round_Precision(Val, 0.25) will give 2.25
		'If instead Precision was =0.1, then the rounded value would be 2.3
		Return (Math.Round(Val / Precision) * Precision)
	End Function
	Public Function Round_Precision(Val As Double, FormatString As String) As Double

		If FormatString.Length = 0 OrElse FormatString.Contains("E") Then Return Val
		' A format with no "." converts through Convert.ToInt32, which also rounds halves to even
		' and throws OverflowException outside the Int32 range.
		If Not FormatString.Contains(".") Then Return Convert.ToInt32(Val)
		' The decimal count is the number of characters after the first ".", e.g. "0.000" rounds
		' to 3 places. Only an uppercase "E" is treated as scientific and returned unrounded.
		Dim Num_Deci As Integer = FormatString.Length - (FormatString.IndexOf(".", StringComparison.Ordinal) + 1)

		Dim Precision As Double = 10 ^ Num_Deci
		Return Math.Round(Val, Num_Deci)
	End Function

	Public Function IsString(Obj As Object) As Boolean
		Return TypeOf Obj Is String
	End Function

	''' <summary>
	''' A ratio exactly equal to Max_SR passes.
	''' </summary>
	Public Function Find_Result(SR As Double, Optional Max_SR As Double = 1.0) As String
		'Returns PASS if SR<=1.0
		'Returns FAIL if SR>1.0

		Return If(SR > Max_SR, "FAIL", "PASS")
	End Function

	''' <summary>
	''' Frustum volume is pi*H/3*(Rbot^2 + Rbot*Rtop + Rtop^2) in cubic inches; the factor 1/1728
	''' turns it into cubic feet to match the lb/ft^3 density.
	''' </summary>
	Public Function ConeWt(ODtop_in As Double, ODbot_in As Double, Thk_in As Double, H_in As Double, Dens_pcf As Double) As Double
		'ODtop_in - Outer diameter of the top of the cone (in)
		'ODBot_in - Outer diamter of the bottom of the cone (in)
		'Thk_in - Thickness of the cone (in)
		'H_in - Height of the cone (in)
		'Dens_pcf - Desity of the material of the cone (lb/ft^3)

		Dim Rtop As Double = ODtop_in / 2.0
		Dim Rbot As Double = ODbot_in / 2.0
		Dim Vol_Tot As Double = (Math.PI * H_in / 3.0) * (Rbot ^ 2 + (Rbot * Rtop) + Rtop ^ 2) * 0.0005787037037037037
		' The shell is hollowed only when the wall is thinner than the top radius and no thicker
		' than the bottom radius; otherwise the cone is weighed as solid. For example, OD 24 at
		' both ends, H 12, Thk 1 and density 490 give (1728 - 1452)*pi/1728 = 0.502 ft^3, about
		' 246 lb.
		If (Thk_in < ODtop_in / 2.0) AndAlso (Thk_in <= ODbot_in / 2.0) Then
			Rtop = (ODtop_in - 2.0 * Thk_in) / 2.0
			Rbot = (ODbot_in - 2.0 * Thk_in) / 2.0
			Dim Vol_In As Double = (Math.PI * H_in / 3.0) * (Rbot ^ 2 + (Rbot * Rtop) + Rtop ^ 2) * 0.0005787037037037037
			Return (Vol_Tot - Vol_In) * Dens_pcf
		Else
			Return Vol_Tot * Dens_pcf
		End If
	End Function

	''' <summary>
	''' The test is strict: a difference of exactly 0.1 does not match. This differs from IsMatch,
	''' which is inclusive at 0.01.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function ElevMatch(Elevation As Double, compare As Double) As Boolean
		'Returns TRUE if both elevs are within 0.1 inches of each other

		Dim difference As Double
		difference = Math.Abs(Elevation - compare)
		Return (difference < 0.1)
	End Function

	''' <summary>
	''' elevation must be below maxTop by at least 0.1, e.g. 16.0 against 16.05 is False because the
	''' two match within tolerance.
	''' </summary>
	Public Function ElevLess(elevation As Double, maxTop As Double) As Boolean
		'Perform the following logic: elevation < maxTop
		'Also includes tolerance in case an elev is within 0.1in of the check
		'ex) ElevLess(16.0,16.05)=FALSE
		'    ElevLess(16.0,15.95)=FALSE
		'    ElevLess(16.0,16.2) =TRUE
		'    ElevLess(16.0,15.85)=FALSE

		Return ((elevation < maxTop) AndAlso (Not (ElevMatch(elevation, maxTop))))
	End Function
	<Runtime.CompilerServices.Extension()>
	Public Function ElevLessOrMatch(elevation As Double, maxTop As Double) As Boolean
		'Perform the following logic: elevation < maxTop
		'Also includes tolerance in case an elev is within 0.1in of the check
		'ex) ElevLess(16.0,16.05)=TRUE
		'    ElevLess(16.0,15.95)=TRUE
		'    ElevLess(16.0,16.2) =TRUE
		'    ElevLess(16.0,15.85)=FALSE

		Return (elevation < maxTop) OrElse ElevMatch(elevation, maxTop)
	End Function
	Public Function ElevMore(elevation As Double, maxBot As Double) As Boolean
		'Perform the following logic: elevation > maxbot
		'Also includes tolerance in case an elev is within 0.1in of the check
		'ex) ElevLess(16.0,16.05)=FALSE
		'    ElevLess(16.0,15.95)=FALSE
		'    ElevLess(16.0,16.2) =FALSE
		'    ElevLess(16.0,15.85)=TRUE
		Return (ElevLess(maxBot, elevation))
	End Function
	<Runtime.CompilerServices.Extension()>
	Public Function ElevMoreOrMatch(elevation As Double, maxBot As Double) As Boolean
		'Perform the following logic: elevation > maxbot
		'Also includes tolerance in case an elev is within 0.1in of the check
		'ex) ElevLess(16.0,16.05)=TRUE
		'    ElevLess(16.0,15.95)=TRUE
		'    ElevLess(16.0,16.2) =FALSE
		'    ElevLess(16.0,15.85)=TRUE

		Return (ElevLessOrMatch(maxBot, elevation))
	End Function
	''' <summary>
	''' A single elevation is checked as both top and bottom, with a 0.1 tolerance at each bound.
	''' </summary>
	Public Function ElevInRange(elevation As Double, maxTop As Double, maxBot As Double) As Boolean
		Return (ElevInRange(elevation, elevation, maxTop, maxBot))
	End Function
	Public Function ElevInRange(elevTop As Double, elevBot As Double, maxTop As Double, maxBot As Double) As Boolean
		Return (ElevLessOrMatch(elevTop, maxTop) AndAlso ElevMoreOrMatch(elevBot, maxBot))
	End Function

	Public Function ExpandReferences(Reference As String) As String
		'Replaces Eqn with Equation and Tbl with Table
		Dim TempStr As String = Reference.Replace("Eqn", "Equation")
		TempStr = Regex.Replace(TempStr, "Eq(?!uation)", "Equation")
		TempStr = TempStr.Replace("E.", "Equation")
		TempStr = TempStr.Replace("Tbl", "Table")
		TempStr = TempStr.Replace("Fig", "Figure")

		Return TempStr
	End Function

	Public Function VersionRelease(VersionNumber As Integer, ReleaseDate As String, RevisionLines As IEnumerable(Of String)) As ClsOutput_Collection
		Dim OutputColl As New ClsOutput_Collection
		OutputColl.AddHdr(0, VersionNumber.ToString, $"Version {VersionNumber}", ReleaseDate, "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
		OutputColl.AddBlank()
		For Each Revision As String In RevisionLines
			OutputColl.AddLineMulti($"• {Revision}", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
		Next
		OutputColl.AddBlank()
		Return OutputColl.With
	End Function


	''' <summary>
	''' The result is y1^(1-w)*y2^w, with w linear in x, e.g. x 2 between 1 and 3 with y 10/1000
	''' gives 100. y1 and y2 must be positive, because Math.Pow of a negative base with a fractional
	''' exponent returns NaN.
	''' </summary>
	Public Function Interpolate_LogLog(x1 As Double, x As Double, x2 As Double, y1 As Double, y2 As Double) As Double
		'Performs Logrithmic Interpolation (1 for 1)
		If IsMatch(x1, x2, 0.01) Then Return y2  'Do not divide by zero
		Dim a As Double = (x - x1)
		Dim b As Double = (x2 - x)
		Dim c As Double = a + b
		Dim w1 As Double = a / c
		Dim w2 As Double = 1 - w1
		Dim result As Double = (y2 ^ w1) * (y1 ^ w2)
		Return result
	End Function

	''' <summary>
	''' The weight w1 = (x - x1)/(x2 - x1), e.g. x1 10, x2 20, x 15 and y 100/200 give 150, while x
	''' 25 extrapolates to 250. When x1 and x2 are within 0.01, y2 is returned to avoid dividing by
	''' a near-zero span.
	''' </summary>
	Public Function Interpolate_LinLin(x1 As Double, x As Double, x2 As Double, y1 As Double, y2 As Double, Optional Extrapolate As Boolean = True) As Double
		'Performs Linear Interpolation (1 for 1)
		If Not Extrapolate Then
			If x < x1 Then x = x1
			If x > x2 Then x = x2
		End If
		If IsMatch(x1, x2, 0.01) Then Return y2  'Do not divide by zero
		Dim a As Double = (x - x1)
		Dim b As Double = (x2 - x)
		Dim c As Double = a + b
		Dim w1 As Double = a / c
		Dim w2 As Double = 1 - w1
		Dim result As Double = y2 * w1 + y1 * w2
		Return result
	End Function

	''' <summary>
	''' The weight uses ln(x), so x, x1 and x2 must be positive, e.g. x 10 between 1 and 100 falls
	''' exactly halfway.
	''' </summary>
	Public Function Interpolate_LogLin(x1 As Double, x As Double, x2 As Double, y1 As Double, y2 As Double) As Double
		'Performs Log-Linear Interpolation (1 for 1)
		If IsMatch(x1, x2, 0.01) Then Return y2  'Do not divide by zero
		Dim a As Double = (Math.Log(x) - Math.Log(x1))
		Dim b As Double = (Math.Log(x2) - Math.Log(x))
		Dim c As Double = a + b
		Dim w1 As Double = a / c
		Dim w2 As Double = 1 - w1
		Dim result As Double = y2 * w1 + y1 * w2
		Return result
	End Function

	Public Function Interpolate_LinLog(x1 As Double, x As Double, x2 As Double, y1 As Double, y2 As Double) As Double
		'Performs Linear-Log Interpolation (1 for 1)
		If IsMatch(x1, x2, 0.01) Then Return y2  'Do not divide by zero
		Dim a As Double = (x - x1)
		Dim b As Double = (x2 - x)
		Dim c As Double = a + b
		Dim w1 As Double = a / c
		Dim w2 As Double = 1 - w1
		Dim result As Double = (y2 ^ w1) * (y1 ^ w2)
		Return result
	End Function

	''' <summary>
	''' The pairs must be in ascending x order and the list must not be empty, since First and Last
	''' throw on an empty sequence. Inputs below the first x or above the last x return the end y
	''' with no extrapolation.
	''' </summary>
	Public Function InterpolateLinLin(input As Double, list As IEnumerable(Of (Double, Double))) As Double
		If input < list.First.Item1 Then Return list.First.Item2
		For I As Integer = 1 To list.Count - 1
			Dim x1 As Double = list(I - 1).Item1
			Dim x2 As Double = list(I).Item1
			Dim y1 As Double = list(I - 1).Item2
			Dim y2 As Double = list(I).Item2
			If input <= x2 Then
				Return ValretroFunctions.Interpolate_LinLin(x1, input, x2, y1, y2)
			End If
		Next
		If input > list.Last.Item1 Then
			Return list.Last.Item2
		End If
		Return 0
	End Function

	''' <summary>
	''' This returns 0.0 for empty lists, for x values that are neither ascending nor descending,
	''' and for any exception. A one-point list also returns 0.0 without extrapolation, because
	''' there is no segment to interpolate.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function Interpolate_List(vX As List(Of Double), vY As List(Of Double), x As Double, Optional Extrapolate As Boolean = False) As Double
		'This will perform a Linear Interpolation
		'Given a List of doubles for X and Y, and given a value for X, return a double for Y
		'Ex) vX = {10, 20, 40} and vY = {100, 200, 400} then Interpolate_List(vX, vY, 15) will be 150

		'If we are outside of the range, and the user wants to extrapolate, then extrapolate the data
		Try       'To interpolate the data
			If (Not vX.HasItems) Or (Not vY.HasItems) Then Return 0.0

			' A count mismatch only warns, and only for the master user. Indexing past the shorter
			' list then throws, and the catch returns 0.0.
			If IsValretroMasterUser And (vX.Count <> vY.Count) Then
				ValretroBox.Show("Warning in ValretroFunctions: Interpolate_List: The Array sizes for vX and vY are not the same.", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
			End If

			Dim isDescend As Boolean = IsOrderedDescending(vX)
			Dim isAscend As Boolean = IsOrderedAscending(vX)
			If (Not isDescend) AndAlso (Not isAscend) Then
				'disordered
				Return 0.0
			End If

			' Extrapolation always uses the first two or the last two points, so it needs at least
			' two entries.
			If Extrapolate And (x < vX.Min) Then
				If isAscend Then Return Interpolate_LinLin(vX(0), x, vX(1), vY(0), vY(1), True)
				Return Interpolate_LinLin(vX(vX.Count - 2), x, vX(vX.Count - 1), vY(vX.Count - 2), vY(vX.Count - 1), True)
			End If
			If Extrapolate And (x > vX.Max) Then
				If Not isAscend Then Return Interpolate_LinLin(vX(0), x, vX(1), vY(0), vY(1), True)
				Return Interpolate_LinLin(vX(vX.Count - 2), x, vX(vX.Count - 1), vY(vX.Count - 2), vY(vX.Count - 1), True)
			End If

			' Without extrapolation x is clamped to [Min, Max], so outside values return the end
			' y, e.g. x 5 on {10,20,40}/{100,200,400} gives 100.
			If Not Extrapolate Then
				If x > vX.Max Then x = vX.Max
				If x < vX.Min Then x = vX.Min
			End If

			For I As Integer = 0 To vX.Count - 2
				If isAscend Then
					If (x <= vX(I + 1)) And (x >= vX(I)) Then
						Return Interpolate_LinLin(vX(I), x, vX(I + 1), vY(I), vY(I + 1), True)
					End If
				Else
					If (x >= vX(I + 1)) And (x <= vX(I)) Then
						Return Interpolate_LinLin(vX(I), x, vX(I + 1), vY(I), vY(I + 1), True)
					End If
				End If
			Next
			Return 0.0
		Catch ex As Exception
			If IsValretroMasterUser Then
				ValretroBox.Show("ValretroFunctions:Interpolate_List: " & ex.Message, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
			End If
			Return 0.0
		End Try

	End Function

	''' <summary>
	''' Rows must be sorted ascending by rowFilter. An exact hit makes row1 and row2 the same row,
	''' and Interpolate_LinLin then returns that row's value. Non-numeric cells throw in CDbl.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function Interpolate(DtTemp As DataTable, rowFilter As String, columnFilter As String, Value As Double) As Double
		'This will perform a interpolation (only one input value)
		If DtTemp.Rows.Count = 0 Then Return 0.0
		Dim DtTemp_Enum As EnumerableRowCollection(Of DataRow) = DtTemp.AsEnumerable

		Dim rowFirst As Double = Val(DtTemp_Enum.First()(rowFilter))
		Dim rowLast As Double = Val(DtTemp_Enum.Last()(rowFilter))
		If Value < rowFirst Then Value = rowFirst
		If Value > rowLast Then Value = rowLast

		Dim row1 As DataRow = DtTemp_Enum.Last(Function(row) CDbl(row(rowFilter)) <= Value)
		Dim row2 As DataRow = DtTemp_Enum.First(Function(row) CDbl(row(rowFilter)) >= Value)

		Dim row1Val = row1(rowFilter)
		Dim row2Val = row2(rowFilter)

		Dim row1Result = row1(columnFilter)
		Dim row2Result = row2(columnFilter)
		Return Interpolate_LinLin(row1Val, Value, row2Val, row1Result, row2Result)

	End Function

	<Runtime.CompilerServices.Extension()>
	Public Function DoubleInterpolate(DtTemp As DataTable, rowFilter As String, rowValue As Double, columnHeader As String, columnValue As Double, columnRange As IEnumerable(Of Integer)) As Double
		Return DoubleInterpolate(DtTemp.AsEnumerable, rowFilter, rowValue, columnHeader, columnValue, columnRange)
	End Function
	<Runtime.CompilerServices.Extension()>
	Public Function DoubleInterpolate(tableEnum As EnumerableRowCollection(Of DataRow), rowFilter As String, rowValue As Double, columnHeader As String, columnValue As Double, columnRange As IEnumerable(Of Integer)) As Double

		'This will perform a following 4 interpolations (to interpolate between two values)
		'R1       Row1Result1      Row1Result2
		'R        Value1           Value2
		'R2       Row2Result1      Row2Result2


		If tableEnum.Count = 0 Then Return 0.0
		Dim rowFirst As Double = Val(tableEnum.First()(rowFilter))
		Dim rowLast As Double = Val(tableEnum.Last()(rowFilter))
		If rowValue < rowFirst Then rowValue = rowFirst
		If rowValue > rowLast Then rowValue = rowLast

		Dim row1 As DataRow = tableEnum.Last(Function(row) CDbl(row(rowFilter)) <= rowValue)
		Dim row2 As DataRow = tableEnum.First(Function(row) CDbl(row(rowFilter)) >= rowValue)

		Dim row1Val As Double = row1(rowFilter)
		Dim row2Val As Double = row2(rowFilter)

		'Convert columnValue and get columnLower and columnUpper
		Dim columnLower As Integer = columnRange.ItemLower(columnValue)
		Dim columnUpper As Integer = columnRange.ItemUpper(columnValue)

		' Column names are built as the header plus an integer suffix, so a header "W" and a bound
		' of 10 read column "W10". Both columns must exist in the table.
		Dim columnHeaderLower = $"{columnHeader}{columnLower}"
		Dim columnHeaderUpper = $"{columnHeader}{columnUpper}"

		Dim row1Result1 As Double = row1(columnHeaderLower)
		Dim row1Result2 As Double = row1(columnHeaderUpper)
		Dim row2Result1 As Double = row2(columnHeaderLower)
		Dim row2Result2 As Double = row2(columnHeaderUpper)

		Return Interpolate_DoublePair(columnLower, columnValue, columnUpper, row1Val, rowValue, row2Val,
						 row1Result1, row1Result2, row2Result1, row2Result2)
	End Function

	''' <summary>
	''' Interpolation runs across the columns on each row first, then between the two rows, e.g. C 5
	''' and R 5 on a 0/10 grid with corner values 0,10,20,30 give 5 and 25 on the rows, then 15.
	''' </summary>
	Public Function Interpolate_DoublePair(C1 As Double, C As Double, C2 As Double, R1 As Double, R As Double, R2 As Double,
						 R1C1 As Double, R1C2 As Double, R2C1 As Double, R2C2 As Double) As Double
		'		R1       R1C1          R1C2
		'		R        Co          Result
		'		R2       R2C1          R2C2

		Dim row1Result3 As Double = Interpolate_LinLin(C1, C, C2, R1C1, R1C2)
		Dim row2Result3 As Double = Interpolate_LinLin(C1, C, C2, R2C1, R2C2)
		Dim Result As Double = Interpolate_LinLin(R1, R, R2, row1Result3, row2Result3)
		Return Result

	End Function

	''' <summary>
	''' DataRowCol is indexed [column][row]. Empty headers make GetListBounds return Nothing, and
	''' reading its indices then throws a NullReferenceException.
	''' </summary>
	Public Function List_InterpolateDouble(ColumnHeaders As List(Of Double), RowHeaders As List(Of Double), DataRowCol As List(Of List(Of Double)), ColumnValue As Double, RowValue As Double, Optional UseExtrapolation As Boolean = False) As Double

		Dim ColBound As ListBounds = GetListBounds(ColumnHeaders, ColumnValue, UseExtrapolation)
		Dim RowBounds As ListBounds = GetListBounds(RowHeaders, RowValue, UseExtrapolation)

		Dim R1C1 As Double = DataRowCol(ColBound.LowerIndex)(RowBounds.LowerIndex)
		Dim R1C2 As Double = DataRowCol(ColBound.UpperIndex)(RowBounds.LowerIndex)
		Dim R2C1 As Double = DataRowCol(ColBound.LowerIndex)(RowBounds.UpperIndex)
		Dim R2C2 As Double = DataRowCol(ColBound.UpperIndex)(RowBounds.UpperIndex)

		Return ValretroFunctions.Interpolate_DoublePair(ColBound.LowerValue, ColumnValue, ColBound.UpperValue,
													RowBounds.LowerValue, RowValue, RowBounds.UpperValue,
													R1C1, R1C2, R2C1, R2C2)
	End Function

	''' <summary>
	''' Values are compared with a 0.01 tolerance. A value at or beyond either end gives a
	''' zero-width bound (both indices equal), which clamps the result. With Extrapolate set, the
	''' end pair is returned instead, so the list needs at least two entries.
	''' </summary>
	Public Function GetListBounds(ValueList As List(Of Double), Value As Double, Optional Extrapolate As Boolean = False) As ListBounds
		If ValueList Is Nothing OrElse ValueList.Count = 0 Then Return Nothing
		Dim LowerIndex, UpperIndex As Integer
		Dim EndIndex As Integer = ValueList.Count - 1
		' Any list that is not descending, including an unordered one, is searched as if it were
		' ascending.
		If IsOrderedDescending(ValueList) Then
			If Value.IsGreaterThanOrEqual(ValueList(0), 0.01) Then
				LowerIndex = 0
				UpperIndex = If(Extrapolate, 1, 0)
			ElseIf Value.IsLessThanOrEqual(ValueList(EndIndex), 0.01) Then
				LowerIndex = If(Extrapolate, EndIndex - 1, EndIndex)
				UpperIndex = EndIndex
			Else
				For I As Integer = 0 To EndIndex - 1
					If Value.IsLessThanOrEqual(ValueList(I), 0.01) AndAlso Value.IsGreaterThanOrEqual(ValueList(I + 1), 0.01) Then
						LowerIndex = I
						UpperIndex = I + 1
						Exit For
					End If
				Next
			End If
		Else
			If Value.IsLessThanOrEqual(ValueList(0), 0.01) Then
				LowerIndex = 0
				UpperIndex = If(Extrapolate, 1, 0)
			ElseIf Value.IsGreaterThanOrEqual(ValueList(EndIndex), 0.01) Then
				LowerIndex = If(Extrapolate, EndIndex - 1, EndIndex)
				UpperIndex = EndIndex
			Else
				For I As Integer = 0 To EndIndex - 1
					If Value.IsGreaterThanOrEqual(ValueList(I), 0.01) AndAlso Value.IsLessThanOrEqual(ValueList(I + 1), 0.01) Then
						LowerIndex = I
						UpperIndex = I + 1
						Exit For
					End If
				Next
			End If
		End If
		' If no pair brackets the value, for example when it is NaN, both indices stay 0.
		Return New ListBounds(ValueList, LowerIndex, UpperIndex)
	End Function

	''' <summary>
	''' DataArray is indexed (row, column) and is transposed here into the [column][row] layout that
	''' the list overload expects.
	''' </summary>
	Public Function List_InterpolateDouble(ColumnHeaders As List(Of Double), RowHeaders As List(Of Double), DataArray As Double(,), ColumnValue As Double, RowValue As Double, Optional UseExtrapolation As Boolean = False) As Double
		Dim ListOfRows As New List(Of List(Of Double))
		For I As Integer = 0 To ColumnHeaders.Count - 1
			Dim RowList As New List(Of Double)
			For J As Integer = 0 To RowHeaders.Count - 1
				RowList.Add(DataArray(J, I))
			Next
			ListOfRows.Add(RowList)
		Next
		Return List_InterpolateDouble(ColumnHeaders, RowHeaders, ListOfRows, ColumnValue, RowValue, UseExtrapolation)
	End Function

	Public Function Interpolate_Points3D(Pt1 As devDept.Geometry.Point3D, Pt2 As devDept.Geometry.Point3D, XYorZ As String, XYorZ_Val As Double) As devDept.Geometry.Point3D
		'Interpolates the point given one if XorYorZ is equal to XYorZ_Val.

		Dim PT3 As New devDept.Geometry.Point3D

		' XYorZ is compared case-insensitively. Any other text leaves PT3 as constructed. The
		' point is extrapolated when the value lies outside the two given points.
		Select Case UCase(XYorZ)
			Case "X"
				PT3.X = XYorZ_Val
				PT3.Y = Interpolate_LinLin(Pt1.X, XYorZ_Val, Pt2.X, Pt1.Y, Pt2.Y, True)
				PT3.Z = Interpolate_LinLin(Pt1.X, XYorZ_Val, Pt2.X, Pt1.Z, Pt2.Z, True)
			Case "Y"
				PT3.X = Interpolate_LinLin(Pt1.Y, XYorZ_Val, Pt2.Y, Pt1.X, Pt2.X, True)
				PT3.Y = XYorZ_Val
				PT3.Z = Interpolate_LinLin(Pt1.Y, XYorZ_Val, Pt2.Y, Pt1.Z, Pt2.Z, True)
			Case "Z"
				PT3.X = Interpolate_LinLin(Pt1.Z, XYorZ_Val, Pt2.Z, Pt1.X, Pt2.X, True)
				PT3.Y = Interpolate_LinLin(Pt1.Z, XYorZ_Val, Pt2.Z, Pt1.Y, Pt2.Y, True)
				PT3.Z = XYorZ_Val
		End Select
		Return PT3
	End Function

	''' <summary>
	''' A Fraction outside 0 to 1 extrapolates beyond Pt1 or Pt2. Fraction is a Single, so it
	''' carries less precision than the coordinates.
	''' </summary>
	Public Function Interpolate_Pt3D(Pt1 As devDept.Geometry.Point3D, Pt2 As devDept.Geometry.Point3D, Fraction As Single) As devDept.Geometry.Point3D
		'Interpolates the point given a fraction of the distance between the points
		'(Fraction=0.1 will be in the front 1/10 length of the line
		'(Fraction=0.5 will be in the middle of the line
		'(Fraction=0.9 will be in the back 9/10 length of the line

		Dim xDelta As Double = Pt2.X - Pt1.X
		Dim yDelta As Double = Pt2.Y - Pt1.Y
		Dim zDelta As Double = Pt2.Z - Pt1.Z

		Dim xVal As Double = xDelta * Fraction
		Dim yVal As Double = yDelta * Fraction
		Dim zVal As Double = zDelta * Fraction

		Return New devDept.Geometry.Point3D(Pt1.X + xVal, Pt1.Y + yVal, Pt1.Z + zVal)
	End Function
	Public Function Interpolate_Pt2D(Pt1 As devDept.Geometry.Point2D, Pt2 As devDept.Geometry.Point2D, Fraction As Single) As devDept.Geometry.Point2D
		'Interpolates the point given a fraction of the distance between the points
		'(Fraction=0.1 will be in the front 1/10 length of the line
		'(Fraction=0.5 will be in the middle of the line
		'(Fraction=0.9 will be in the back 9/10 length of the line

		Dim xDelta As Double = Pt2.X - Pt1.X
		Dim yDelta As Double = Pt2.Y - Pt1.Y

		Dim xVal As Double = xDelta * Fraction
		Dim yVal As Double = yDelta * Fraction

		Return New devDept.Geometry.Point2D(Pt1.X + xVal, Pt1.Y + yVal)
	End Function

	''' <summary>
	''' This returns a scaled copy; the matrix itself is unchanged.
	''' </summary>
	Function MatrixColumnToList(Mat As DenseMatrix, ColNum As Integer, Optional Fac As Double = 1) As List(Of Double)
		Return Mat.Column(ColNum).Select(Function(item) item * Fac).ToList
	End Function

	Function MatrixRowToList(Mat As DenseMatrix, RowNum As Integer, Optional Fac As Double = 1) As List(Of Double)
		Return Mat.Row(RowNum).Select(Function(item) item * Fac).ToList
	End Function


	''' <summary>
	''' The comparison is strict and has no tolerance, so an elevation equal to Bottom_Elev is
	''' excluded.
	''' </summary>
	Public Function ListElevNonZero(AL As List(Of Double), Optional Bottom_Elev As Double = 0.0) As List(Of Double)
		'Returns a list of the Elevations > Bottom_Elev
		Return AL.Where(Function(item) item - Bottom_Elev > 0).ToList
	End Function

	Public Function List_Count_Object(AL As List(Of Object), entry As Object) As Integer
		Dim ind As Integer = AL.Where(Function(item) item = entry).Count
		Return ind
	End Function

	<Runtime.CompilerServices.Extension()>
	Public Sub List_Add_Unique_Object(ByRef AL As List(Of Double), entry As Double)
		'Adds the object to the AL if the entry is not already in the AL
		If (AL Is Nothing) OrElse (Double.IsNaN(entry)) Then Exit Sub
		' Values within 0.0001 of an existing entry are treated as duplicates, e.g. 1.00005 is not
		' added to {1.0}. NaN is never added.
		If AL.All(Function(item) Math.Abs(entry - item) > 0.0001) Then AL.Add(entry)
	End Sub

	<Runtime.CompilerServices.Extension()>
	Public Sub List_Add_Unique_Object(ByRef AL As List(Of Object), entry As Object)
		'Adds the object to the AL if the entry is not already in the AL
		'Works for values of Type String, Integer, Double, OR Datatables rows (any Type object actually)
		If (AL Is Nothing) OrElse (entry Is Nothing) Then Exit Sub

		' Existing Double elements are compared with a 0.0001 tolerance through late binding.
		' Other elements use =, and a DBNull entry skips that comparison, so it is appended again.
		For Each Obj As Object In AL
			If Obj.GetType = GetType(Double) Then
				If Math.Abs(entry - Obj) <= 0.0001 Then Exit Sub
			Else
				If Not IsDBNull(entry) AndAlso entry = Obj Then Exit Sub
			End If
		Next
		AL.Add(entry)
	End Sub
	<Runtime.CompilerServices.Extension()>
	Public Sub List_Add_Unique_Object(ByRef AL As List(Of String), entry As String)
		'Adds the Str to the AL if the entry is not already in the AL
		If (AL Is Nothing) OrElse (entry Is Nothing) Then Exit Sub
		If AL.All(Function(item) entry <> item) Then AL.Add(entry)
	End Sub

	Public Sub List_Add_Unique_AL(ByRef AL_Orig As List(Of Double), AL_New As IEnumerable(Of Double))
		If AL_New Is Nothing Then Exit Sub
		For Each value As Double In AL_New
			List_Add_Unique_Object(AL_Orig, value)
		Next
	End Sub
	
	Public Function List_Found_Elem(AL As List(Of Object), entry As Object) As Boolean
		'Returns TRUE if the ENTRY has an exact match with one of the elements in the AL
		Return AL.Any(Function(item) item = entry)
	End Function
	Public Function List_Found_Elem(AL As List(Of String), entry As String) As Boolean
		'Returns TRUE if the ENTRY has an exact match with one of the elements in the AL
		Return AL.Any(Function(item) item = entry)
	End Function
	''' <summary>
	''' Doubles match within the 0.01 default of IsMatch, not exactly.
	''' </summary>
	Public Function List_Found_Elem(AL As List(Of Double), entry As Double) As Boolean
		'Returns TRUE if the ENTRY has an exact match with one of the elements in the AL
		Return AL.Any(Function(item) IsMatch(item, entry))
	End Function

	''' <summary>
	''' This is a shallow copy: the new list refers to the same element objects.
	''' </summary>
	Public Function List_Clone(SourceList As List(Of Object)) As List(Of Object)
		Dim DestinationList As New List(Of Object)
		SourceList.ForEach(Sub(x) DestinationList.Add(x))
		Return DestinationList
	End Function
	Public Function List_Clone(sourceList As IEnumerable(Of Double)) As List(Of Double)
		Return sourceList.ToList
	End Function


	''' <summary>
	''' Ties return the first closest entry. An empty list throws from Min.
	''' </summary>
	Public Function List_Find_Closest(AL As List(Of Double), SearchValue As Double) As Double
		'This will find the closest value in the AL to SearchValue
		Dim alDiff As New List(Of Double)
		For I As Integer = 0 To AL.Count - 1
			alDiff.Add(Math.Abs(AL(I) - SearchValue))
		Next
		Dim indMin = alDiff.IndexOf(alDiff.Min)
		Return AL(indMin)

	End Function
	''' <summary>
	''' IndexOf returns the first position of the closest value, so duplicates resolve to the
	''' earliest index.
	''' </summary>
	Public Function List_Find_ClosestIndex(AL As List(Of Double), SearchValue As Double) As Integer
		'This will find the index of the closest value in the AL to SearchValue
		Return AL.IndexOf(List_Find_Closest(AL, SearchValue))
	End Function

	''' <summary>
	''' An empty list returns True. The types must be identical, so Integer 1 does not match Double
	''' 1.0.
	''' </summary>
	Public Function List_ContainsOnly(AL As List(Of Object), AllObject As Object) As Boolean
		'Checks that all elements in the AL ARE AllObject by Value AND by Type

		For I As Integer = 0 To AL.Count - 1
			If AL(I).GetType <> AllObject.GetType Then Return False
			If AL(I) <> AllObject Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' MathNet's Maximum returns NaN for an empty list, which falls back to DefaultValue here.
	''' </summary>
	Public Function MaxOrDefault(AL As List(Of Double), DefaultValue As Double) As Double
		Dim result = AL.Maximum()
		Return If(result.IsNotFinite, DefaultValue, result)
	End Function

	''' <summary>
	''' An empty list returns 0.0 instead of the library's result.
	''' </summary>
	Public Function List_MaxAbsolute(AL As List(Of Double)) As Double
		' The maximum absolute value of a Vector
		Return If(AL.Count = 0, 0.0, AL.MaximumAbsolute())
	End Function
	Public Function List_MinAbsolute(AL As List(Of Double)) As Double
		' The minimum absolute value of a Vector
		Return If(AL.Count = 0, 0.0, AL.MinimumAbsolute())
	End Function

	''' <summary>
	''' Every entry holds the same DefaultVal, so with a reference type all entries share one
	''' object.
	''' </summary>
	Public Function List_Create(DefaultVal As Object, NumEntries As Integer) As List(Of Object)

		Dim List_Obj As New List(Of Object)
		For I As Integer = 0 To NumEntries - 1
			List_Obj.Add(DefaultVal)
		Next
		Return List_Obj
	End Function
	Public Function List_Create(DefaultVal As Double, NumEntries As Integer) As List(Of Double)

		Dim List_Doub As New List(Of Double)
		For I As Integer = 0 To NumEntries - 1
			List_Doub.Add(DefaultVal)
		Next
		Return List_Doub
	End Function

	Public Function List_Factor(AL As List(Of Double), Factor As Double) As List(Of Double)
		Return AL.Select(Function(item) item * Factor).ToList
	End Function

	''' <summary>
	''' Every item, including the last, is followed by a newline.
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function List_to_String(AL As List(Of String)) As String
		Return AL.Aggregate("", Function(current, item) current & item & Environment.NewLine)
	End Function

	Public Function List_to_Output(AL As List(Of String)) As ClsOutput_Collection
		Dim OutputColl As New ClsOutput_Collection
		For Each item As String In AL
			OutputColl.AddLineMulti(item, Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
		Next
		Return OutputColl
	End Function

	''' <summary>
	''' An item is appended before the length is checked, so a line can run past MaxStringLength by
	''' up to one item. Empty items and the start of a line get no separator, and every line except
	''' the last ends with ",".
	''' </summary>
	<Runtime.CompilerServices.Extension()>
	Public Function List_to_String(AL As List(Of String), MaxStringLength As Integer, Optional AddSpaceBetweenValues As Boolean = True) As List(Of String)
		'Takes a List of Strings (AL) and returns a List of Strings (AL)
		'Each element of the AL is a Multi-line String where each line is less than the Max_String_Length
		'Each item in the List of Strings will also have a newline at the end except for the last line of the last string in the AL

		'   AL - List of Strings
		'   Ex) AL = [ "Dam Name", "C:\Some Directory\Some Sub Dir\Name_of_Dam.txt", "Reservoir A"]
		'   Max_String_Length = 40
		'   AddSpaceBetweenValues = True
		'
		'	Returns: A List of Strings which looks like this...
		'	[ "Dam Name, C:\Some Directory\Some Sub Dir\",
		'	  "Name_of_Dam.txt, Reservoir A"  ]


		Dim strValue As String
		Dim Line_Temp As String = ""
		Dim LinesOut As New List(Of String)
		For I As Integer = 0 To AL.Count - 1
			strValue = AL(I)
			Dim space As String = If(AddSpaceBetweenValues, " ", "")
			If (I > 0) And (AL(I) <> "") And (Line_Temp <> "") Then
				strValue = "," & space & strValue
			End If
			Line_Temp &= strValue
			If Line_Temp.Length >= MaxStringLength And I < (AL.Count - 1) Then
				Line_Temp &= ","
				LinesOut.Add(Line_Temp)
				Line_Temp = ""
			End If
		Next
		LinesOut.Add(Line_Temp)
		Return LinesOut
	End Function

	''' <summary>
	''' This returns the values of T's public instance fields in a default instance, not their
	''' names. A String or other reference-type field is Nothing there, so ToString throws.
	''' </summary>
	Public Function GetStructureFields(Of T As Structure)() As List(Of String)
		Dim OB As New T
		Dim OB_Fields As Reflection.FieldInfo() = GetType(T).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
		Dim OB_Field_Names As IEnumerable(Of String) = OB_Fields.Select(Function(field) field.GetValue(OB).ToString)
		Return OB_Field_Names.ToList
	End Function

	''' <summary>
	''' StartIndex defaults to 1, so Count items are read from index 1 onward and the array needs an
	''' upper bound of at least StartIndex + Count - 1.
	''' </summary>
	Public Function ArrayToList(Array_Var As Double(), Count As Integer, Optional StartIndex As Integer = 1) As List(Of Double)
		Dim ListArrayVar As New List(Of Double)
		For I As Integer = StartIndex To StartIndex + Count - 1
			ListArrayVar.Add(Array_Var(I))
		Next
		Return ListArrayVar
	End Function

	''' <summary>
	''' The lists are normalised to descending order before searching. With InterpolateBetween off,
	''' the value at the larger x of the bracketing pair is returned, e.g. 25 on {10..60}/{100..600}
	''' gives 300.
	''' </summary>
	Public Function List_Lookup(ListLookup As List(Of Double), ListValues As List(Of Double), Lookup As Double, Optional Extrapolate As Boolean = False, Optional InterpolateBetween As Boolean = True) As Double
		'Given a ListLookup {10, 20, 30, 40, 50, 60} and a ListValues {100, 200, 300, 400, 500, 600}
		'   this will return the value of the ListValues by interpolating the Lookup location
		'   ex) List_Lookup(ListLookup, ListValues, 25, False, True) will give the value of 250 by interpolating 25 between 20 and 30
		'   ex) List_Lookup(ListLookup, ListValues, 25, False, False) will give the value of 200 by NOT interpolating and returning the lower value of 200

		Dim DescendLookupList, DescendValueList As List(Of Double)
		If ListLookup.First > ListLookup.Last Then
			DescendLookupList = ListLookup
			DescendValueList = ListValues
		Else
			DescendLookupList = ListLookup.Clone
			DescendLookupList.Reverse()
			DescendValueList = ListValues.Clone
			DescendValueList.Reverse()
		End If


		' A lookup equal to an end x takes the end branch, so an exact hit on the first or last x
		' is never interpolated.
		Select Case Lookup
			Case Is >= DescendLookupList(0)                 'BEFORE or Equal to the Lowest X value
				If Extrapolate Then
					' A single-entry list gets a second point at x 0.0 with the same value, so
					' extrapolation from it stays flat.
					If DescendLookupList.Count = 1 Then
						'Only 1 item in the list - we add an item at 0 with the same value
						DescendLookupList.Add(0.0)
						DescendValueList.Add(DescendValueList(0))
					End If
					Return Interpolate_LinLin(DescendLookupList(0), Lookup, DescendLookupList(1), DescendValueList(0), DescendValueList(1), True)
				Else
					Return DescendValueList(0)
				End If
			Case Is <= DescendLookupList(DescendLookupList.Count - 1)      'AFTER or Equal to the Highest X value
				If Extrapolate Then
					If DescendLookupList.Count = 1 Then
						'Only 1 item in the list - we add an item at 0 with the same value
						DescendLookupList.Add(0.0)
						DescendValueList.Add(DescendValueList(0))
					End If
					Return Interpolate_LinLin(DescendLookupList(DescendLookupList.Count - 2), Lookup, DescendLookupList(DescendLookupList.Count - 1), DescendValueList(DescendValueList.Count - 2), DescendValueList(DescendValueList.Count - 1), True)
				Else
					Return DescendValueList(DescendValueList.Count - 1)
				End If
		End Select

		'Not Before and Not After the List X values 
		For I = 0 To DescendLookupList.Count - 2
			Dim lowX1 As Double = DescendLookupList(I)
			Dim lowX2 As Double = DescendLookupList(I + 1)
			Dim lowY1 As Double = DescendValueList(I)
			Dim lowY2 As Double = DescendValueList(I + 1)
			If ((Lookup <= lowX1) And (Lookup > lowX2)) Then
				If InterpolateBetween Then
					Return Interpolate_LinLin(lowX1, Lookup, lowX2, lowY1, lowY2, True)
				Else
					Return lowY1
				End If
			End If
		Next

		Return 0.0
	End Function

	''' <summary>
	''' This always interpolates and clamps at both ends. Because segments include both end points,
	''' an interior x that equals a table entry takes the first segment found in the descending
	''' order.
	''' </summary>
	Public Function List_Lookup_Incremental(ListLookup As List(Of Double), ListValues As List(Of Double), Lookup As Double) As Double

		Dim DescendLookupList As List(Of Double), DescendValueList As List(Of Double)
		If ListLookup(0) > ListLookup(ListLookup.Count - 1) Then
			DescendLookupList = ListLookup
			DescendValueList = ListValues
		Else
			DescendLookupList = ListLookup.Clone
			DescendLookupList.Reverse()
			DescendValueList = ListValues.Clone
			DescendValueList.Reverse()
		End If

		Select Case Lookup
			Case Is >= DescendLookupList(0)          'BEFORE the Lowest X value
				Return DescendValueList(0)
			Case Is <= DescendLookupList(DescendLookupList.Count - 1)         'AFTER the Highest X value
				Return DescendValueList(DescendValueList.Count - 1)
		End Select

		'Not Before and Not After the List X.  Lets find one that is less than the Lookup value, if it has passed
		'It is the one right after the previously passed one.  So if 24 has passed, the next value is at 26.
		'Note the next value might be 26.01 or 0 or worse -10.5 we don't know.
		For I = 0 To DescendLookupList.Count - 2
			Dim lowX1 As Double = DescendLookupList(I)
			Dim lowX2 As Double = DescendLookupList(I + 1)
			Dim lowY1 As Double = DescendValueList(I)
			Dim lowY2 As Double = DescendValueList(I + 1)
			If ((Lookup <= lowX1) And (Lookup >= lowX2)) Then Return Interpolate_LinLin(lowX1, Lookup, lowX2, lowY1, lowY2, True)
		Next
		Return 0.0
	End Function

	Public Function List_Convert_Double_To_Obj(List_Double As List(Of Double)) As List(Of Object)
		Dim Obj_List As List(Of Object) = List_Double.Select(Of Object)(Function(item) item).ToList
		Return Obj_List
	End Function

	Public Sub List_Sort_Ascending(ByRef AL As List(Of Double))
		If AL.Count > 0 Then AL.Sort(Function(x, y) x.CompareTo(y))
	End Sub
	Public Sub List_Sort_Ascending(ByRef AL As List(Of String))
		If AL.Count > 0 Then AL.Sort(Function(x, y) String.Compare(x, y, StringComparison.Ordinal))
	End Sub

	Public Sub List_Sort_Descending(ByRef AL As List(Of Object))
		If AL.Count > 0 Then AL.Sort(Function(x, y) y.CompareTo(x))
	End Sub

	Public Sub List_Sort_Descending(ByRef AL As List(Of Double))
		If AL.Count > 0 Then AL.Sort(Function(x, y) y.CompareTo(x))
	End Sub

	Public Sub List_RemoveZeros(ByRef AL As List(Of Double))
		If AL Is Nothing OrElse AL.Count = 0 Then Exit Sub
		' Values within 0.01 of zero are removed, e.g. 0.005 and -0.01 are both dropped.
		AL.RemoveAll(Function(item) IsMatch(item, 0.0))
	End Sub

	Public Function List_InRange(AL As List(Of Double), MinVal As Double, MaxVal As Double) As List(Of Double)
		'This will return a new List for only the values in range of MinVal and MaxVal

		Dim vRet As New List(Of Double)
		For Each entry As Double In AL
			' Entries within 0.1 of a bound are snapped to it before the inclusive test, so the
			' returned list holds the snapped values, e.g. 9.95 with MinVal 10 is returned as 10.
			If ElevMatch(entry, MinVal) Then entry = MinVal
			If ElevMatch(entry, MaxVal) Then entry = MaxVal
			If MinVal <= entry And entry <= MaxVal Then vRet.Add(entry)
		Next
		Return vRet
	End Function

	Public Sub Breach_Removal(ByRef Incl As List(Of Object), Wid As Double, Orien As Double, StackOD As Double)
		'This Sub Finds the Start angle (Alpha) and the End angle of the breach as degrees from horizontal

		Dim Alpha2_rad As Double = Math.Asin(0.5 * Wid / (0.5 * StackOD))
		' The half-angle is asin(Wid / StackOD), e.g. Wid 12 and StackOD 24 give 30 degrees, so an
		' orientation of 90 clears 60 to 120 degrees. A Wid larger than StackOD makes Asin return
		' NaN.
		Dim Alpha2_deg As Double = Alpha2_rad * 180 / Math.PI
		Dim Ang1 As Double = Orien - Alpha2_deg
		Dim Ang2 As Double = Orien + Alpha2_deg

		Dim Breach_Angle1 As Double
		Dim Breach_Angle2 As Double
		Dim Breach_Angle3 As Double
		Dim Breach_Angle4 As Double

		' A breach that crosses 0 or 360 is split into [Angle1, 360] plus [0, Angle4]. If it
		' crosses both, no branch matches, all four angles stay 0 and nothing is cleared.
		If ((Ang1 >= 0.0) And (Ang2 <= 360.0)) Then
			'the breach does not need to be split
			Breach_Angle1 = Ang1
			Breach_Angle2 = Ang2
			Breach_Angle3 = 0.0
			Breach_Angle4 = 0.0
		ElseIf ((Ang1 <= 0.0) And (Ang2 <= 360.0)) Then
			'the breach needs to be split.  We define Angle1 for looping, and Angle 3 and 4 also
			Breach_Angle1 = 360.0 + Ang1
			Breach_Angle2 = 360.0
			Breach_Angle3 = 0.0
			Breach_Angle4 = Ang2     'We add to the list 0 to Ang2

		ElseIf ((Ang1 >= 0.0) And (Ang2 >= 360.0)) Then
			'the breach needs to be split.  We define Angle1 for looping, and Angle 3 and 4 also
			Breach_Angle1 = Ang1
			Breach_Angle2 = 360.0
			Breach_Angle3 = 0.0
			Breach_Angle4 = Ang2 - 360.0       'We add to the list from 0 to Ang2-360
		End If
		'Loop throughout both sections
		Dim MaxIndex As Integer = Incl.Count
		' Incl is treated as equal segments around a full circle, e.g. 36 entries give 10 degrees
		' each, so 60 to 120 degrees clears indices 6 through 11. Math.Round rounds halves to even
		' when picking the boundary index.
		Dim SegIncr As Double = 360 / MaxIndex
		Dim StartIndex, EndIndex As Integer
		StartIndex = Math.Round((Breach_Angle1 / SegIncr), 0)
		EndIndex = Math.Round((Breach_Angle2 / SegIncr), 0)
		For I As Integer = StartIndex To EndIndex - 1
			Dim Index As Integer
			If I < 0 Then
				Index = I + Incl.Count
			ElseIf I > Incl.Count - 1 Then
				Index = I - Incl.Count
			Else
				Index = I
			End If
			' Cleared segments hold the Boolean False, so Incl mixes types if its other entries
			' are not Booleans.
			Incl(Index) = False
		Next

		' The second range is walked only when it has nonzero width, which is the case only after
		' a wrap-around split.
		If (Breach_Angle3.IsNotEqual(Breach_Angle4, 0.01)) Then
			StartIndex = Math.Round((Breach_Angle3 / SegIncr), 0)
			EndIndex = Math.Round((Breach_Angle4 / SegIncr), 0)
			For I As Integer = StartIndex To EndIndex - 1
				Dim Index As Integer
				If I < 0 Then
					Index = I + Incl.Count
				ElseIf I > Incl.Count - 1 Then
					Index = I - Incl.Count
				Else
					Index = I
				End If
				Incl(Index) = False
			Next
		End If


	End Sub

	''' <summary>
	''' Equal neighbours are allowed, so a constant list is both ascending and descending. Lists of
	''' 0 or 1 items are always ordered.
	''' </summary>
	Public Function IsOrderedAscending(Of T)(list As IList(Of T), Optional comparer As IComparer(Of T) = Nothing) As Boolean
		If comparer Is Nothing Then comparer = System.Collections.Generic.Comparer(Of T).Default
		If list.Count <= 1 Then Return True
		For I As Integer = 1 To list.Count - 1
			If comparer.Compare(list(I - 1), list(I)) > 0 Then Return False
		Next
		Return True
	End Function
	Public Function IsOrderedDescending(Of T)(list As IList(Of T), Optional comparer As IComparer(Of T) = Nothing) As Boolean
		If comparer Is Nothing Then comparer = System.Collections.Generic.Comparer(Of T).Default
		If list.Count <= 1 Then Return True
		For I As Integer = 1 To list.Count - 1
			If comparer.Compare(list(I - 1), list(I)) < 0 Then Return False
		Next
		Return True
	End Function

	''' <summary>
	''' Dashes are inserted only when List1 has items and List2 is either Nothing or non-empty.
	''' Their length is that of the longest item in either list. When List2 is Nothing, List1 is
	''' appended a second time.
	''' </summary>
	Public Function DashesList(Of T)(List1 As IEnumerable(Of T), Optional List2 As IEnumerable(Of Object) = Nothing,
									 Optional IncludeDashesBetweenLists As Boolean = True) As List(Of Object)
		Dim Aggregated As List(Of Object) = List1.ToListOfObject.Clone
		If IncludeDashesBetweenLists Then
			Dim Len1 As Integer = If(List1.HasItems, List1.Max(Function(x) x.ToString.Length), 0)
			Dim Len2 As Integer = If(List2.HasItems, List2.Max(Function(x) x.ToString.Length), 0)
			Dim NumDashes As Integer = Math.Max(Len1, Len2)
			If List1.HasItems AndAlso ((List2 Is Nothing) OrElse List2.HasItems) Then
				Aggregated.AddDashes(NumDashes)
			End If
		End If
		Aggregated.AddRange(If(List2, List1).ToListOfObject)
		Return Aggregated
	End Function

	Public Function ToList(Of T)(value As T, count As Integer) As IEnumerable(Of T)
		Return Enumerable.Repeat(value, count)
	End Function

	''' <summary>
	''' Members are grouped by property, each group is collapsed into runs Num_Step apart, and the
	''' output lines are ordered by the first number of each run, so properties can interleave. With
	''' Num_At_Front, nums {13,14,15,22} that all share "8x12" give "13 TO 15 8x12" and "22 8x12".
	''' </summary>
	Public Function StaadPro_Consolidate(List_Nums As List(Of Object), List_Props As List(Of Object), ByRef List_Desc As List(Of Object), Num_Step As Integer, Num_At_Front As Boolean) As List(Of Object)
		'This will Consolidate continouous numbers from List_Nums (ex.  for Member Connectivity)
		'Preserving the ordering of List_Nums but Bundles the Props together in sequence.
		'Num_Step is the difference in value between List_Nums to conslidate (ex if Num_Step = 1 then 7,8,9,10,11 are continous, but if Num_Step = 2 then 7, 9, 11 are continous)

		'First load data from List_Nums and List_Props and Lis_Desc into dictionary of list
		'ex) (After this step)
		'DictionaryDesc[8"x12"] = |"*" ,     "*"  |
		'DictionaryVal[8"x12"] = |" 13" ,    " 22"|

		'Next Step, Sort the DictionaryVal by the first element (DictionaryVal[List]) within dictionary.values, and populate a List_Str with the list by using " TO ", "TO"
		'ex) (Added L_Str entry to the Dictionary)
		'L_Str[8"x12"] = |" 13 TO 22"  |
		'DictionaryDesc[8"x12"] = |"*" ,     "*"  |
		'DictionaryVal[8"x12"] = |" 13" ,    " 22"|

		'Finally, AddEntry to List_Output with key and value of L_Str, and append lines from the Dictionary Dictionary of Lists (L_Str's) to the List_Output
		'Output =| " 13 TO 22 8"x12"
		'        | " 23 TO 24 8"x12"  |

		Dim Dictionary_Desc As New Dictionary(Of Object, Object)
		Dim Dictionary_Val As New Dictionary(Of Object, List(Of Object))

		Dim Desc, Val, Prop As Object
		' List_Props sets the loop length; List_Nums must be at least as long, and any extra
		' entries are ignored.
		For Romeo As Integer = 0 To List_Props.Count - 1
			Prop = List_Props(Romeo)
			Val = List_Nums(Romeo)
			' When List_Desc is Nothing or too short, the description defaults to "*". Each
			' property keeps the description of its first occurrence only.
			Desc = If((List_Desc Is Nothing) OrElse (List_Desc.Count <= Romeo), "*", List_Desc(Romeo))
			If Not Dictionary_Val.ContainsKey(Prop) Then
				Dictionary_Val(Prop) = New List(Of Object)
				Dictionary_Desc(Prop) = Desc
			End If
			Dictionary_Val(Prop).Add(Val)
		Next

		'2. Sort the DictionaryVal by the first element (DictionaryVal[List]) within dictionary.values, and populate a List_Str with the list by using " TO ", "TO"
		Dim List_Descs As New List(Of String)
		Dim List_Vals As New List(Of Tuple(Of Integer, String, Object))  '<Item1=Main sort, Item2=The actual string to add, Item3=TheDesc>

		For Each PropKey As Object In Dictionary_Val.Keys
			Dim List_Y As List(Of Object) = Dictionary_Val(PropKey)
			Dim PropDesc As Object = Dictionary_Desc(PropKey)
			Dim list_z As List(Of Tuple(Of Integer, String)) = ConsolidateNumbers(List_Y, Num_Step) '<Item1=start #, Item2=the consolidated string of numbers>
			For Each MemRange As Tuple(Of Integer, String) In list_z
				'main number is Item1, the consolidated string is Item2
				List_Vals.Add(New Tuple(Of Integer, String, Object)(MemRange.Item1, If(Num_At_Front, MemRange.Item2 & " " & PropKey, PropKey & " " & MemRange.Item2), PropDesc))
			Next
		Next
		'3. Finally, AddEntry to List_List_Output with key and value of L_Str, and append lines from the Dictionary Dictionary of Lists to the List_List_Output
		List_Vals.Sort(Function(x, y) x.Item1.CompareTo(y.Item1))
		List_Descs = List_Vals.Select(Function(x) x.Item2).ToList
		' List_Desc is passed ByRef and is replaced by a new list that is aligned one to one with
		' the returned lines.
		List_Desc = List_Vals.Select(Function(x) x.Item3).ToList

		Dim List_Output As List(Of Object) = List_Descs.ToListOfObject
		Return List_Output
	End Function
	''' <summary>
	''' This sorts the caller's list in place and needs at least one element. Each key in
	''' StaadPro_Consolidate always has one. For example, step 2 on {7,9,11,14} gives (7,"7 TO 11")
	''' and (14,"14").
	''' </summary>
	Private Function ConsolidateNumbers(nums As List(Of Object), numStep As Integer) As List(Of Tuple(Of Integer, String))
		'always put in Acending order
		nums.Sort()

		'Identify and consolidate ranges
		Dim result As New List(Of Tuple(Of Integer, String))
		Dim start As Integer = nums(0)  ' Initialize 'start' to the first number
		Dim [end] As Integer = start  ' Initialize 'end' to the same number as 'start'

		For i As Integer = 1 To nums.Count - 1
			' Elements are compared late-bound with =, so an Integer element and a Double element
			' of equal value still count as continuous.
			If nums(i) = [end] + numStep Then              'The current number is numstep away from the preceding number
				[end] = CInt(nums(i))  ' Extend the range
			Else  ' The current range has ended; add it to results
				result.Add(New Tuple(Of Integer, String)(start, FormatRange(start, [end])))
				start = CInt(nums(i))  ' Start a new range
				[end] = start  ' Initialize end to the new start value
			End If
		Next

		' Add the last range to the result
		result.Add(New Tuple(Of Integer, String)(start, FormatRange(start, [end])))
		Return result
	End Function
	Private Function FormatRange(startNum As Integer, endNum As Integer) As String
		' Format a range of numbers into a string: "X TO Y" or a single number if start = end
		If startNum = endNum Then Return startNum.ToString
		Return startNum.ToString() & " TO " & endNum.ToString()
	End Function


	Public Function StaadPro_Units_lbft_kgm() As ClsOutput_Collection
		'This writes the StaadPro formatted output line for the Units lbf-ft or if Units are KN-m it will be kg-m
		Dim OutputColl As New ClsOutput_Collection
		' Any value other than "ENGLISH" produces the metric units line.
		If UnitsGlobal = "ENGLISH" Then
			OutputColl.AddLine("UNITS POUND FEET", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		Else
			OutputColl.AddLine("UNITS KGS METER", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		End If
		Return OutputColl.With
	End Function
	Public Function StaadPro_Units_lbin_Nmms() As ClsOutput_Collection
		'This writes the StaadPro formatted output line for the Units lbf-in or if Units are KN-mm
		Dim OutputColl As New ClsOutput_Collection
		If UnitsGlobal = "ENGLISH" Then
			OutputColl.AddLine("UNITS POUND INCH", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		Else
			OutputColl.AddLine("UNITS NEWTON MMS", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
		End If
		Return OutputColl.With
	End Function

	''' <summary>
	''' The returned vector is the input scaled to unit length, e.g. (3,4,0) gives (0.6,0.8,0).
	''' </summary>
	Public Function Direction_Vector(Optional Dx As Double = 0, Optional Dy As Double = 0, Optional Dz As Double = 0) As DenseVector
		'Unit Direction Vector for Ellipse Eyeshot Entity
		Dim Length_Vector As Double = (Dx ^ 2 + Dy ^ 2 + Dz ^ 2) ^ 0.5
		' A zero-length input divides by zero and gives NaN components.
		Dim DirVector As New DenseVector(3)
		DirVector(0) = Dx
		DirVector(1) = Dy
		DirVector(2) = Dz
		Return DirVector.Divide(Length_Vector)
	End Function

	Public Sub Rotate_Pt2D(ByRef Pt As devDept.Geometry.Point2D, PtCtr As devDept.Geometry.Point2D, Rotation_Ang_Deg As Double)
		'Rotates the given 2D Point around a Rotation Center Point by the angle given.
		Dim Anon As New devDept.Geometry.Point2D
		Dim Ang_rad As Double = Rotation_Ang_Deg * Math.PI / 180.0
		' A positive angle turns counter-clockwise about PtCtr, e.g. (1,0) about the origin by 90
		' degrees becomes (0,1).
		Anon.X = PtCtr.X + (Pt.X - PtCtr.X) * Math.Cos(Ang_rad) - (Pt.Y - PtCtr.Y) * Math.Sin(Ang_rad)
		Anon.Y = PtCtr.Y + (Pt.X - PtCtr.X) * Math.Sin(Ang_rad) + (Pt.Y - PtCtr.Y) * Math.Cos(Ang_rad)
		' Anon holds both results so that Y is computed from the original X rather than the
		' updated one.
		Pt.X = Anon.X
		Pt.Y = Anon.Y

	End Sub

	Public Sub Rotate_Pt2D_List(ByRef Pts As List(Of devDept.Geometry.Point2D), PtCtr As devDept.Geometry.Point2D, Rotation_Ang_Deg As Double)
		'Rotates the List of 2D Points around a given Rotation Center Point by the given angle value.
		For Each item As devDept.Geometry.Point2D In Pts
			Rotate_Pt2D(item, PtCtr, Rotation_Ang_Deg)
		Next
	End Sub

	''' <summary>
	''' The list returns |min| then |max|, e.g. Y values -5 and 3 give {5, 3}. An empty list returns
	''' 9e99 twice.
	''' </summary>
	Public Function Extremes_Y_Pt2d_List(Pts As List(Of devDept.Geometry.Point2D)) As List(Of Double)
		'Returns a List(Of Double) of the minimum and Maximum values of the list of Points
		'These are returned as Absolute values.
		Dim Min_Y As Double = 9.0E+99
		Dim Max_Y As Double = -9.0E+99
		For Each Val As Double In (From item In Pts Select item.Y)
			If Val < Min_Y Then Min_Y = Val
			If Val > Max_Y Then Max_Y = Val
		Next
		Return New List(Of Double) From {Math.Abs(Min_Y), Math.Abs(Max_Y)}

	End Function
	Public Function Extremes_X_Pt2d_List(Pts As List(Of devDept.Geometry.Point2D)) As List(Of Double)
		'Returns a List(Of Double) of the minimum and Maximum values of the list of Points
		'These are returned as Absolute values.
		Dim Min_X As Double = 9.0E+99
		Dim Max_X As Double = -9.0E+99
		For Each Val As Double In (From item In Pts Select item.X)
			If Val < Min_X Then Min_X = Val
			If Val > Max_X Then Max_X = Val
		Next
		Return New List(Of Double) From {Math.Abs(Min_X), Math.Abs(Max_X)}

	End Function

	''' <summary>
	''' Arc_Width here is the half-chord: R = (d^2 + w^2)/(2d), e.g. depth 2 and half-chord 4 give
	''' 5. A zero depth divides by zero.
	''' </summary>
	Public Function Calc_Arc_Radius(Arc_Width As Double, Arc_Depth As Double) As Double
		Dim Arc_Rad As Double = (Arc_Depth ^ 2 + Arc_Width ^ 2) / (2.0 * Arc_Depth)
		Return Arc_Rad
	End Function

	Public Function Calc_Arc_Sagitta(Arc_Radius As Double, Arc_Width As Double) As List(Of Double)
		' Both roots of R ± sqrt(R^2 - w^2) are returned, smaller first, e.g. R 5 and w 4 give {2,
		' 8}. A w larger than R gives NaN.
		Dim Sag1 As Double = Arc_Radius + (Arc_Radius ^ 2 - (Arc_Width) ^ 2) ^ 0.5
		Dim Sag2 As Double = Arc_Radius - (Arc_Radius ^ 2 - (Arc_Width) ^ 2) ^ 0.5
		Dim SagList As New List(Of Double) From {Sag1, Sag2}
		List_Sort_Ascending(SagList)
		Return SagList
	End Function
	''' <summary>
	''' Returns the Total Angle for an Arc (Radians)  (EXact)
	''' </summary>
	''' <param name="Arc_Width">Arc_Width (inches)</param>
	''' <param name="Arc_Rad">Arc_Rad (inches)</param>
	''' <returns>Arc_Angle_Rad</returns>
	Public Function Calc_Arc_Total_Angle_Rad(Arc_Width As Double, Arc_Rad As Double) As Double
		' Here Arc_Width is the full chord and is halved, e.g. chord 8 with radius 5 gives
		' 2*asin(0.8) = 1.855 rad. The value -1.0 signals a negative width, a non-positive radius,
		' or a chord wider than the diameter.
		Dim Ins As Double = Arc_Width / 2
		Dim Outs As Double = Arc_Rad

		If (Ins >= 0) And (Outs > 0) And (Ins / Outs <= 1.0) Then
			Return 2.0 * Math.Asin(Ins / Outs)
		End If
		Return -1.0
	End Function

	''' <summary>
	''' This is the sagitta for a full OD and a half-width, e.g. OD 10 and half-width 4 give 5 - 3 =
	''' 2.
	''' </summary>
	Public Function ArcDrop(OD As Double, HalfWidth As Double) As Double
		Dim Smlside As Double = (((OD / 2) ^ 2 - (HalfWidth) ^ 2) ^ 0.5)
		Dim DropSegArc As Double = OD / 2 - Smlside
		Return DropSegArc
	End Function

	Public Function Dome_Radius(Dome_Ht As Double, Dome_Base_Dia As Double) As Double
		' This is the spherical-cap radius h/2 + D^2/(8h), e.g. height 2 and base 8 give 5. A zero
		' height divides by zero.
		Dim R As Double = (Dome_Ht) / (2) + Dome_Base_Dia ^ 2 / (8 * Dome_Ht)
		Return R
	End Function
	Public Function Dome_Surf_Area(Dome_Ht As Double, Dome_Base_Dia As Double) As Double
		Dim R As Double = Dome_Radius(Dome_Ht, Dome_Base_Dia)
		' 2*pi*R*h is the curved cap surface only, without the base, e.g. 62.83 for R 5 and h 2.
		Dim Surf_Area As Double = 2 * Math.PI * R * Dome_Ht
		Return Surf_Area
	End Function
	<Runtime.CompilerServices.Extension()>
	Public Function Datatable_BuildIndex(table As System.Data.DataTable,
							keyColumnIndex As Integer) As Dictionary(Of String, System.Data.DataRow)
		' Later rows with the same key overwrite earlier ones, so the index holds the last row for
		' each key.
		Dim index As New Dictionary(Of String, System.Data.DataRow)(table.Rows.Count)
		For Each row In table.Rows
			index(row(keyColumnIndex)) = row
		Next
		Return index
	End Function

	Public Function Rotate_Pt(Point As devDept.Geometry.Point3D, Rotation_Angle_Deg As Double, Rotation_Vector As devDept.Geometry.Vector3D, Rotation_Pt As devDept.Geometry.Point3D) As devDept.Geometry.Point3D
		'Rotates the given Point by the angle given.  It rotates around the vector aligned with the Rotation_Pt with direction of the Rotate_Vector
		Dim Tr As New devDept.Geometry.Transformation
		Dim Ang_rad As Double = DegToRad(Rotation_Angle_Deg)
		Tr.Rotation(Ang_rad, Rotation_Vector, Rotation_Pt)
		Dim Pt As devDept.Geometry.Point3D = Tr * Point
		Return Pt
	End Function

	''' <summary>
	''' Edges within 0.01 of each other are snapped together first, so segments that only touch end
	''' to end, such as 10-20 and 20.005-30, do not overlap. Any exception returns False.
	''' </summary>
	Function IsOverlapping(Stack_Y_Top As Double, Stack_Y_Bot As Double, Elem_Y_Top As Double, Elem_Y_Bot As Double) As Boolean
		'This will return True If any of the Segment Data is between the two y values
		'   Elem_Y_Bot = Elem_Y1
		'   Elem_Y_Top = Elem_Y2

		Try
			If Elem_Y_Bot.IsEqual(Stack_Y_Top, 0.01) Then Elem_Y_Bot = Stack_Y_Top
			If Elem_Y_Top.IsEqual(Stack_Y_Bot, 0.01) Then Elem_Y_Top = Stack_Y_Bot
			Return (Elem_Y_Bot < Stack_Y_Top) AndAlso (Elem_Y_Top > Stack_Y_Bot)


		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' The element range is clipped to the stack range after snapping ends that lie within 0.1. A
	''' zero-length overlap returns False, and when there is no overlap both outputs are set to 0.
	''' </summary>
	Public Function OverlappingRange(Stack_Y_Top As Double, Stack_Y_Bot As Double,
									 Elem_Y_Top As Double, Elem_Y_Bot As Double,
									 ByRef Elem_Overlap_Y_Top As Double,
									 ByRef Elem_Overlap_Y_Bot As Double) As Boolean
		'This will return False if none of the element is between the two y values

		'This uses the 0.01 inch tolerance so that between the range of (stack_y - 0.1) to (stack_y), that 
		'the Elev will already match to stack_y
		Try
			If IsOverlapping(Stack_Y_Top, Stack_Y_Bot, Elem_Y_Top, Elem_Y_Bot) Then
				'Fix Tolerance Issues
				If ElevMatch(Stack_Y_Top, Elem_Y_Top) Then Elem_Y_Top = Stack_Y_Top
				If ElevMatch(Stack_Y_Bot, Elem_Y_Bot) Then Elem_Y_Bot = Stack_Y_Bot

				'Update the Y-Elevations List to match to the Top and Bottom of the Stack
				Elem_Overlap_Y_Top = If(Elem_Y_Top <= Stack_Y_Top, Elem_Y_Top, Stack_Y_Top)
				Elem_Overlap_Y_Bot = If(Elem_Y_Bot >= Stack_Y_Bot, Elem_Y_Bot, Stack_Y_Bot)

				Return (Elem_Overlap_Y_Bot <> Elem_Overlap_Y_Top)
			Else
				Elem_Overlap_Y_Top = 0
				Elem_Overlap_Y_Bot = 0
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Points are kept greedily in input order. A point within tolerance 1 of an already kept point
	''' is dropped, so the count can depend on order when points form a chain.
	''' </summary>
	Public Function DistinctPoints(points As IEnumerable(Of devDept.Geometry.Point3D)) As Integer
		'Returns the number of unique points from a list of devdept point3D, matching points within a tolerance of 1
		Dim list As New List(Of devDept.Geometry.Point3D)
		For Each pt In points
			If (Not list.HasItems) OrElse list.All(Function(x) Not PointMatch(x, pt)) Then list.Add(pt)
		Next
		Return list.Count
	End Function

	Private Function PointMatch(p1 As devDept.Geometry.Point3D, p2 As devDept.Geometry.Point3D) As Boolean
		Return devDept.Geometry.Point3D.AreEqual(p1, p2, 1)
	End Function

	Public Function EllipsoidVolume(Volume As String, Rx_in As Parameter, Ry_in As Parameter, Rz_in As Parameter) As Parameter
		' This is half an ellipsoid, (2/3)*pi*a*b*c, e.g. all radii 1 give 2.094.
		Dim volume_in3 As Double = (2.0 / 3.0) * Math.PI * Rx_in * Ry_in * Rz_in
		Return New Parameter($"{Volume}", $"Volume of 1/2 Ellipsoid: 0.5•(4/3)•π•{Rx_in}•{Ry_in}•{Rz_in}", volume_in3, PublicUnits.Unit.Volume.In_mm_2places)
	End Function

	Public Function Arrow3D(StartPointInches As devDept.Geometry.Point3D, Vector As devDept.Geometry.Vector3D,
							ArrowLengthInches As Double, Layer As String, EntityColor As System.Drawing.Color) As devDept.Eyeshot.EntityList

		Dim EntArrows As New devDept.Eyeshot.EntityList
		' Proportions are taken from the arrow length L: sphere diameter 0.15L, shaft 0.75L long
		' with radius 0.0375L, and head 0.25L long with radius 0.075L, e.g. L 100 gives a 15
		' sphere, a 3.75 shaft radius and a 7.5 head radius.
		Dim SphericalEndDia As Double = ArrowLengthInches * 0.15
		Dim MshSphere As devDept.Eyeshot.Entities.Mesh
		MshSphere = devDept.Eyeshot.Entities.Mesh.CreateSphere(SphericalEndDia * 0.5, 10, 10, devDept.Eyeshot.Entities.Mesh.natureType.ColorSmooth)
		'No other type of translation/rotation for Sphere...only translation
		Dim Vector1 As New devDept.Geometry.Vector3D(devDept.Geometry.Point3D.Origin, StartPointInches)
		' The sphere is created at the origin and only translated, so it sits centred on the
		' arrow's start point.
		MshSphere.Translate(Vector1)
		EntArrows.Add(MshSphere, Layer, EntityColor)

		Dim CylindricalShaftLength As Double = ArrowLengthInches * 0.75
		Dim CylindricalShaftRadius As Double = SphericalEndDia * 0.25
		Dim ConeHeight As Double = ArrowLengthInches * 0.25
		Dim ConeBaseRadius As Double = CylindricalShaftRadius * 2

		Vector.Normalize()
		Dim ptStart As devDept.Geometry.Point3D = StartPointInches
		Dim EndPoint As New devDept.Geometry.Point3D(ptStart.X + ArrowLengthInches * Vector.X, ptStart.Y + ArrowLengthInches * Vector.Y, ptStart.Z + ArrowLengthInches * Vector.Z)

		Dim MshArrow As devDept.Eyeshot.Entities.Mesh
		MshArrow = devDept.Eyeshot.Entities.Mesh.CreateArrow(ptStart, Vector, CylindricalShaftRadius, CylindricalShaftLength, ConeBaseRadius, ConeHeight, 16, devDept.Eyeshot.Entities.Mesh.natureType.ColorSmooth, devDept.Eyeshot.Entities.Mesh.edgeStyleType.Sharp)
		EntArrows.Add(MshArrow, Layer, EntityColor)
		Return EntArrows

	End Function
	Public Function Rod3D(StartPointInches As devDept.Geometry.Point3D, EndPointInches As devDept.Geometry.Point3D,
						  RodODInches As Double, Layer As String, EntityColor As System.Drawing.Color) As devDept.Eyeshot.EntityList
		Dim EntArrows As New devDept.Eyeshot.EntityList
		Dim myBar As New devDept.Eyeshot.Entities.Bar(StartPointInches, EndPointInches, RodODInches, 8)
		' Coloring byEntity makes the bar use EntityColor instead of its layer color.
		myBar.ColorMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
		EntArrows.Add(myBar, Layer, EntityColor)
		Return EntArrows

	End Function


	''' <summary>
	''' Results pass through CleanUpRoundOffError, so they can differ from Math.Sin/Cos/Tan by up to
	''' about 1e-5 near 0 and 1 and by 5e-8 elsewhere.
	''' </summary>
	Public Function Sin(Ang As Double, Optional IsDeg As Boolean = False) As Double
		Return CleanUpRoundOffError(If(IsDeg, Math.Sin(DegToRad(Ang)), Math.Sin(Ang)))
	End Function

	Public Function Cos(Ang As Double, Optional IsDeg As Boolean = False) As Double
		Return CleanUpRoundOffError(If(IsDeg, Math.Cos(DegToRad(Ang)), Math.Cos(Ang)))
	End Function

	Public Function Tan(Ang As Double, Optional IsDeg As Boolean = False) As Double
		Return CleanUpRoundOffError(If(IsDeg, Math.Tan(DegToRad(Ang)), Math.Tan(Ang)))
	End Function

	''' <summary>
	''' A Nothing angle returns NaN instead of throwing, so NaN can reach callers from these
	''' overloads.
	''' </summary>
	Public Function Sin(Ang As Units.Angular) As Double
		Return If(Ang Is Nothing, Double.NaN, CleanUpRoundOffError(Math.Sin(Ang.Radians)))
	End Function

	Public Function Cos(Ang As Units.Angular) As Double
		Return If(Ang Is Nothing, Double.NaN, CleanUpRoundOffError(Math.Cos(Ang.Radians)))
	End Function

	Public Function Tan(Ang As Units.Angular) As Double
		Return If(Ang Is Nothing, Double.NaN, CleanUpRoundOffError(Math.Tan(Ang.Radians)))
	End Function


	Public Function AngleBetweenVectors(Vec1 As devDept.Geometry.Vector3D, Vec2 As devDept.Geometry.Vector3D) As Double
		'This returns the angle between vectors in radians
		If (Vec1 / Vec1.Length = Vec2 / Vec2.Length) Then Return 0.0
		Return Math.Acos(devDept.Geometry.Vector3D.Dot(Vec1, Vec2) / (Vec1.Length * Vec2.Length))
	End Function

	Private Function CleanUpRoundOffError(CalculatedValue As Double) As Double
		If CalculatedValue.IsEqual(0, 1.0E-05) Then CalculatedValue = 0
		' Values within 1e-5 of 0 or 1 are snapped to exactly 0 or 1, then everything is rounded
		' to 1e-7 steps, e.g. Cos(90, True) gives about 6.1e-17 from Math.Cos and comes back as 0.
		If CalculatedValue.IsEqual(1, 1.0E-05) Then CalculatedValue = 1
		Return Round_Precision(CalculatedValue, 1.0E-07)
	End Function

	Public Function ArcTan(y As Double, x As Double) As Units.Angular
		'This will do a 4-quadrant arctan given y/x in the cartesian coordinates
		'          y
		'           .
		'     x.asd |asd.x
		'  ---------------- x
		'   asd     |.asd
		'           .
		Dim ThetaDeg As Double = (Math.Atan2(y, x).ToDegrees)
		' The angle is shifted into [0, 360), e.g. y -1 and x 0 give -90, which becomes 270.
		If ThetaDeg < 0 Then ThetaDeg += 360
		Return Units.Angular.From.Degrees(ThetaDeg)
	End Function


	Public Function GravityConversionImperial() As Parameter
		Return New Parameter(Html.Subscript("g", "c"), $"Imperial conversion for gravity: lbm•ft/(lbf•{"s".Superscript("2")})", 32.2, PublicUnits.Unit.None.Places3)
	End Function

	Public Sub DirectoryCleanup(path As String)
		Try
			If Not Directory.Exists(path) Then Exit Sub

			Dim Info = New DirectoryInfo(path)
			Dim Fileinfos = Info.GetFiles()
			' Files are sorted oldest first so the loop can stop at the first recent file. With
			' 130 files the 30 oldest go first, and then later files are removed only while they
			' are older than 90 days.
			Dim files As List(Of FileInfo) = Fileinfos.OrderBy(Function(f) f.LastWriteTime).ToList
			Dim OriginalFilesCount As Integer = files.Count

			' Any exception ends the whole cleanup quietly and leaves the remaining files alone.
			' Subfolders are never touched.
			For Each oldFile As FileInfo In files
				'If we have more than 100 files then delete until we have 100 files
				If OriginalFilesCount > 100 Then
					' The attributes are reset to Normal before deleting so that read-only files
					' can also be removed.
					File.SetAttributes(oldFile.FullName, FileAttributes.Normal)
					oldFile.Delete()
					OriginalFilesCount -= 1
				Else
					'otherwise if the file is less than 90 days old.  Stop
					If oldFile.LastWriteTime > (Date.Now.AddDays(-90)) Then Exit Sub

					File.SetAttributes(oldFile.FullName, FileAttributes.Normal)
					oldFile.Delete()
				End If
			Next
		Catch ex As Exception
		End Try
	End Sub

	Public Sub DirectoriesCleanup(path As String)
		Try
			If Not Directory.Exists(path) Then Exit Sub

			Dim AllDirectories = New DirectoryInfo(path).GetDirectories()
			' This is the first of two passes: folders last written more than 15 days ago are
			' removed.
			Dim directories = From x In AllDirectories Where x.LastWriteTime < Date.Now.AddDays(-15)
			'delete any directories that are older than 2 weeks

			For Each oldDirectory As DirectoryInfo In directories
				Try
					Directory.Delete(oldDirectory.FullName, True)
				Catch ex As Exception
				End Try
			Next

			'only keep 20 newest version directories
			Dim newestDirectories = (From f In New DirectoryInfo(path).GetDirectories()
									Order By f.LastWriteTime Descending).Skip(20)
			' The second pass reads the folder list again and removes all but the 20 most recently
			' written. A folder that fails to delete is skipped without stopping the rest.
			For Each newestDirectory As DirectoryInfo In newestDirectories
				Try
					Directory.Delete(newestDirectory.FullName, True)
				Catch ex As Exception
				End Try
			Next
		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' This is the larger of the percentage of |CorrectValue| and the minimum, e.g. 500 gives 5,
	''' while 0.5 gives 0.01.
	''' </summary>
	Public Function WithinTolerance(CorrectValue As Double, Optional Percentage As Double = 0.01, Optional MinimumDifference As Double = 0.01) As Double

		' The % Difference (default 1%)
		' or the .01 (inches, units, etc) for decimals

		Return Math.Max(MinimumDifference, Math.Abs(CorrectValue) * Percentage)
	End Function

	Public Sub BeyondCompare(LeftFile As String, RightFile As String)
		Process.Start($"{"C:\Program Files\Beyond Compare 4\Bcompare.exe"}", $"""{LeftFile}"" ""{RightFile}""")
	End Sub

	Public Sub Draftable(LeftFile As String, RightFile As String)
		Process.Start($"{"c:\users\jdoe\appdata\local\draftableDesktop\current\draftabledesktop.exe"}", $"""{LeftFile}""")
		Threading.Thread.Sleep(1200)
		Process.Start($"{"c:\users\jdoe\appdata\local\draftableDesktop\current\draftabledesktop.exe"}", $"-run ""{RightFile}""")
	End Sub

	Public Sub ExportMatrixToCSV(matrix As MathNet.Numerics.LinearAlgebra.Matrix(Of Double), filePath As String)
		' An existing file at filePath is overwritten. There is no header row, and there is one
		' line per matrix row.
		Using writer As New StreamWriter(filePath)
			For i As Integer = 0 To matrix.RowCount - 1
				Dim rowValues As New List(Of String)()
				For j As Integer = 0 To matrix.ColumnCount - 1
					rowValues.Add(matrix(i, j).ToString(System.Globalization.CultureInfo.InvariantCulture))
				Next
				' Join the row values with commas and write to file
				Dim rowString As String = String.Join(",", rowValues)
				writer.WriteLine(rowString)
			Next
		End Using

	End Sub

	Public Function GetImageFromName(ImageName As String) As System.Drawing.Image
		'This will return the appropriate resource image from the resources file
		'which is based on a string containing the Image name
		'   ex. GetImageFromName("Ball_Files") will return the resource ball_files from resources

		'This function returns Nothing if it cannot find the ImageName
		'   ex. GetImageFromName("Ball_Files_1") will return Nothing, if this resource is not in resources
		'   ex. GetImageFromName("") will return Nothing

		Dim resImage As System.Drawing.Bitmap
		' Resources are searched in order: the application's ResourceManager, then My.Resources,
		' then the name as a file path. A resource that is not a Bitmap throws
		' InvalidCastException from DirectCast.
		If IsBlank(ImageName) Then Return Nothing
		resImage = DirectCast(AppInfo?.ResourceManager?.GetObject(ImageName), System.Drawing.Bitmap)
		If resImage Is Nothing Then resImage = DirectCast(My.Resources.ResourceManager.GetObject(ImageName), System.Drawing.Bitmap)
		If (resImage Is Nothing) And FileExists(ImageName) Then resImage = New System.Drawing.Bitmap(ImageName)
		If resImage Is Nothing Then
			If IsValretroMasterUser Then ValretroBox.Show($"Missing Image Resource: {ImageName}", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
			' A missing image is always logged, while the dialog appears only for the master user.
			ValretroLogAppend($"Missing Image Resource: {ImageName}", False)
			Return Nothing
		Else
			Return resImage
		End If
	End Function

	''' <summary>
	''' This returns True when any value is flagged non-finite, so True means invalid data is
	''' present.
	''' </summary>
	Public Function CheckValidValues(value As IEnumerable(Of Double)) As Boolean
		'since sometimes comparing double.nan gives false in .net
		Dim isInvalid As Boolean = False
		For Each val As Double In value
			If val.IsNotFinite Then isInvalid = True
		Next

		Return isInvalid
	End Function

	Public Function GetSourceFolder() As String
		Dim sourceDirRoot As String = $"\\nas.example\BatchTool\Source\{AppInfo.Name}"
		' Only folder names that start with "v" followed by digits count, matched
		' case-insensitively. "v12" and "v12_x" both read as version 12, and ties are broken by
		' the newest creation time.
		Dim pattern As New Regex("^v(\d+)", RegexOptions.IgnoreCase)
		Dim versionInfos =
				(From Info In New DirectoryInfo(sourceDirRoot).GetDirectories("v*")
				 Let Match = pattern.Match(Info.Name)
				 Where Match.Success
				 Select New With {
				   .Info = Info,
				   .Version = Int32.Parse(Match.Groups(1).Value)
				 }).ToList
		' This returns an empty string when no version folder matches. A missing root folder
		' throws from GetDirectories instead.
		If versionInfos.Count = 0 Then
			Return String.Empty
		End If
		Dim nextVersion = versionInfos.Max(Function(x) x.Version)
		Dim versionInfo = (From item In versionInfos
						  Where item.Version = nextVersion
						  Order By item.Info.CreationTime Descending
						  ).First
		Return versionInfo.Info.FullName
	End Function

End Module
