''' <summary>
''' Holds one report table column: its header text, unit, justification codes, input and output unit
''' systems, and row values. The constructors fill the rows, and the first one converts numeric
''' inputs to English units. The width methods measure the header lines, the unit label from
''' Unit_Format and each row's display text, then return the largest so callers can size the column.
''' All three width methods read PDFHeader, which splits HdrAll, so HdrAll must be set before they
''' are called.
''' </summary>
<Serializable>
Public Class ClsTableCol
	Public Property Hdr As List(Of String)
	Public Property HdrAll As String 'for WPF
	Public ReadOnly Property PDFHeader As IEnumerable(Of String)
		Get

			' Splits on both newline forms and drops empty entries, so blank lines do not count as
			' header lines.
			Return HdrAll.Split({Environment.NewLine, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
		End Get
	End Property
	Public Property Units As ClsUnit
	Public Property Row As New List(Of Object)
	Public Property Justify_Num As Int32
	Public Property Justify_Hdr As Int32
	Public Property Units_Input As String
	Public Property Units_Output As String
	''' <summary>
	''' Justify_Num and Justify_Hdr are plain Int32 values, not this enum, so they are not limited
	''' to these three values.
	''' </summary>
	Public Enum jNUM
		Left = 0
		Center = 1
		Right = 2
	End Enum
	Public Sub New()

	End Sub
	Public Sub New(Header1 As String, Header2 As String, Unit_Type As ClsUnit, Num_Justify As Int32, Hdr_Justify As Int32, Data_Rows As IEnumerable(Of Object), _Units_Input As String, _Units_Output As String, HeaderAll As String)
		Hdr = {Header1, Header2}.ToList
		Units = Unit_Type

		If Valretro_ApplicationInfo.IsValretroMasterUser Then
			If Unit_Type Is Nothing Then
				Stop
			End If
		End If

		Justify_Num = Num_Justify
		Justify_Hdr = Hdr_Justify
		Units_Input = _Units_Input
		Units_Output = _Units_Output
		HdrAll = HeaderAll
		' A value is multiplied only when the input system is neither ENGLISH nor NONE, the unit
		' is not the string unit, and the value is neither a String nor an IEntry. For example, 2
		' with English_Per_Metric 3.28 is stored as 6.56, so stored numbers are in English units.
		Row.AddRange(Data_Rows.Select(Function(x) If(Not Units_Input.In("ENGLISH", "NONE") AndAlso Not Unit_Type.Name = PublicUnits.Unit.String.Name AndAlso Not TypeOf x Is String AndAlso Not TypeOf x Is IEntry,
											  Extensions.ConvertToDouble(x) * Unit_Type.English_Per_Metric,
											  x)))
	End Sub

	Public Sub New(UI As IEntry, Data_Rows As List(Of String))
		Hdr = UI.HeaderTableColumn
		Units = UI.UnitType
		Justify_Num = UI.Justify
		' The header justification is fixed at 1, which is Center in jNUM.
		Justify_Hdr = 1
		Units_Input = "ENGLISH"
		' Input is taken as English, and output follows the global unit setting.
		Units_Output = GlobalVars.UnitsGlobal
		HdrAll = UI.Header
		Row.AddRange(Data_Rows)
	End Sub
	''' <summary>
	''' Returns the width in characters, taking the longest HTML-stripped line of each header or
	''' text cell.
	''' </summary>
	Public Function Max_Col_Width() As Int32
		'https://stackoverflow.com/questions/7314444/autofit-columncontents-in-migradoc
		'PdfSharp.dll

		Dim Header_Widths = PDFHeader.Select(Function(x) x.ToString.StripHTML.Split(Environment.NewLine).Max(Function(w) w.Length))
		Dim V As Int32 = If(Header_Widths.HasItems, Header_Widths.Max, 0)
		' The seed 0 keeps L.Max defined even when there are no headers or rows.
		Dim L As New List(Of Int32) From {0, V, CStr(Unit_Format).StripHTML.Length}

		For Each Data As Object In (From x In Row Where x IsNot Nothing)
			If TypeOf (Data) Is String Then
				L.Add(Data.ToString.StripHTML.Split(Environment.NewLine).Max(Function(w) w.Length))
			ElseIf TypeOf Data Is IEntry Then
				L.Add(CType(Data, IEntry).DisplayLength(False, Units_Output))
			ElseIf TypeOf Data Is CommonUnit Then
				Try
					L.Add(CType(Data, CommonUnit).DisplayLengthParent(False, Units_Output))
				Catch ex As Exception
					If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
				End Try
			Else
				Try
					' A number is formatted in the output units and its text length is measured.
					' If formatting throws, that value adds no width.
					L.Add(Units.SendStrToForm(Val(Data), Units_Output, False, Units.UseReferenceElevation, "", True).Length)
				Catch ex As Exception
					If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
					Dim x As Type = Data.GetType
					Dim Input As Double = Val(Data)
					Dim QQ As ClsUnit = Units
					Dim Q = Units.SendStrToForm(Val(Data), Units_Output, False, Units.UseReferenceElevation, "", True)
				End Try

			End If
		Next
		Return L.Max
	End Function
	''' <summary>
	''' Returns the width in points, using PDFMaker.GetWidthPt at textSize. Lines are not
	''' HTML-stripped here, and empty lines are kept.
	''' </summary>
	Public Function Max_Col_Width_Pt(textSize As Double) As Double
		Dim LIST_TO_COMPARE As New List(Of String)
		Dim HeaderLines = PDFHeader?.Where(Function(x) x IsNot Nothing).SelectMany(Function(s) s.Split({Environment.NewLine}, StringSplitOptions.None))
		If HeaderLines IsNot Nothing Then LIST_TO_COMPARE.AddRange(HeaderLines)
		' The unit label is always added, so Max always has at least one item.
		LIST_TO_COMPARE.Add(Unit_Format())

		For Each Data As Object In (From x In Row Where x IsNot Nothing)
			If TypeOf (Data) Is String Then
				LIST_TO_COMPARE.AddRange(CStr(Data).Split({Environment.NewLine}, StringSplitOptions.None))
			ElseIf TypeOf Data Is IEntry Then
				LIST_TO_COMPARE.Add(CType(Data, IEntry).DisplayValueFormatted)
			Else
				Try
					LIST_TO_COMPARE.Add(Units.SendStrToForm(Val(Data), Units_Output, False, Units.UseReferenceElevation, "", True))
				Catch ex As Exception
					If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
				End Try
			End If
		Next
		Return LIST_TO_COMPARE.Max(Function(x) PDFMaker.GetWidthPt(x, textSize, Double.MaxValue, 0))
	End Function
	''' <summary>
	''' Split with no arguments breaks text at whitespace, so only the longest single word counts.
	''' This allows cells to wrap at spaces.
	''' </summary>
	Public Function Max_Col_Width_Small() As Int32
		'https://stackoverflow.com/questions/7314444/autofit-columncontents-in-migradoc
		'PdfSharp.dll

		Dim Header_Widths = PDFHeader.Select(Function(x) x.ToString.StripHTML.Split.Max(Function(w) w.Length))
		Dim V As Int32 = If(Header_Widths.HasItems, Header_Widths.Max, 0)
		Dim L As New List(Of Int32) From {0, V, CStr(Unit_Format).StripHTML.Length}

		For Each Data As Object In (From x In Row Where x IsNot Nothing)
			If TypeOf (Data) Is String Then
				L.Add(Data.ToString.StripHTML.Split.Max(Function(w) w.Length))
			ElseIf TypeOf Data Is IEntry Then
				L.Add(CType(Data, IEntry).DisplayLength(False, Units_Output))
			Else
				L.Add(Units.SendStrToForm(Val(Data), Units_Output, False, Units.UseReferenceElevation, "", True).StripHTML.Length)
			End If
		Next
		Return L.Max
	End Function
	Function Fixed_Format(Units As ClsUnit, UnitSystem As String) As String
		If Units Is Nothing Then Return Nothing
		'*****Adds Zero to force the decimial places to show in the column
		Dim MyFormat As String = If(UnitSystem = "METRIC", Units.MetricFormat, Units.EnglishFormat)
		Dim _Fixed_Format As String
		' D is the 1-based position of the dot, so p1 keeps the dot and p2 is the fractional part.
		' For example, "#,##0.##" becomes "#,##0.00".
		Dim D As Int32 = InStr(MyFormat, ".")
		If D > 0 Then
			Dim p1 As String = Left(MyFormat, D)
			Dim p2 As String = Right(MyFormat, MyFormat.Length - D)
			_Fixed_Format = p1 & Replace(p2, "#", "0")
		Else
			_Fixed_Format = MyFormat
		End If
		Return _Fixed_Format
	End Function
	''' <summary>
	''' Returns the unit label for the output system. It returns an empty string for any other
	''' system or when Units is Nothing.
	''' </summary>
	Function Unit_Format() As String
		Select Case Units_Output
			Case "ENGLISH"
				Return If(Units?.English_Unit, "")
			Case "METRIC"
				Return If(Units?.Metric_Unit, "")
			Case Else
				Return ""
		End Select
	End Function
End Class
