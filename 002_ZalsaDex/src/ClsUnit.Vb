<Serializable>
Public Class ClsUnit

    Public Property Name As String
    Public Property English_Unit As String
    Public Property Metric_Unit As String
    Public Property English_Per_Metric As Double
    Public ReadOnly Property Metric_Per_English As Double
        Get
            Return 1 / English_Per_Metric
        End Get
    End Property
    Public Property EnglishFormat As String
    Public Property MetricFormat As String
    Public Property NonDimensional As Boolean
    Public Property UseReferenceElevation As Boolean = False


    Public Sub New()

    End Sub
    Public Sub New(_Name As String, English_Unit As String, Metric_Unit As String, English_Per_Metric As Double, English_Format As String, Metric_Format As String, Optional _NonDimensional As Boolean = False)
        Name = _Name
        Me.English_Unit = English_Unit
        Me.Metric_Unit = Metric_Unit
        Me.English_Per_Metric = English_Per_Metric
        Me.EnglishFormat = English_Format
        Me.MetricFormat = Metric_Format
        Me.NonDimensional = _NonDimensional
    End Sub

    Public Function SendStrToForm(Val As Object, Optional DisplayUnits As Boolean = False, Optional UseRefElevs As Boolean = False) As String
        Return SendStrToForm(Val, UnitsGlobal, DisplayUnits, UseRefElevs, "", False)
    End Function

    Public Function SendStrToForm(Val As Object, UnitSystemOutput As String, Optional DisplayUnits As Boolean = False, Optional UseRefElevs As Boolean = False, Optional ValuePrefix As String = "", Optional Commas As Boolean = False) As String
        Dim OutStr As String

        If Val Is Nothing Then Return Nothing
        If Val.GetType Is GetType(CommonUnit) Then Val = Val.Value

        Dim ElevAdj As Double
        ElevAdj = If(UseRefElevs OrElse UseReferenceElevation, RefElevs.Elev_Adj, 0)

        If Val.GetType Is GetType(String) Then
            OutStr = ValuePrefix & Val.ToString
        ElseIf Val.GetType() Is GetType(Boolean) Then
            OutStr = Val.ToString
        Else
            Dim FormatNumber As String
            FormatNumber = If(UnitSystemOutput.In("ENGLISH", "NONE"), EnglishFormat, MetricFormat)
            If Not Commas Then FormatNumber = StripCommas(FormatNumber)

            If Name = "Temperature" Then
                Dim TempVal = If(UnitSystemOutput = "NONE", Val, PublicUnits.Unit.Temperature.Conversion(Extensions.ConvertToDouble(Val), "ENGLISH", UnitSystemOutput))
                OutStr = Format(TempVal, FormatNumber)

            Else
                If Name = "String" Then                ' throws error if Val is a string
                    OutStr = Val.ToString
                Else
                    Select Case UnitSystemOutput       ' use Select for units conversion
                        Case "ENGLISH"
                            OutStr = Format(Extensions.ConvertToDouble(Val) + ElevAdj, FormatNumber)
                        Case "NONE"
                            OutStr = Format(Val, FormatNumber)
                        Case Else
                            OutStr = Format((Extensions.ConvertToDouble(Val) + ElevAdj) * Metric_Per_English, FormatNumber)
                    End Select

                End If
            End If

            OutStr = ValuePrefix & OutStr

            If DisplayUnits Then OutStr &= String.Format(" {0}", Units(UnitSystemOutput))
        End If

        Return OutStr
    End Function

    Public Function SendStrToFormMaster(UnitSystemNative As String, UnitSystemOutput As String, Val As Object, Optional DisplayUnits As Boolean = False) As String
        If Val Is Nothing Then Return ""
        If Val.GetType Is GetType(Parameter) Then Val = Val.Value
        If Val.GetType Is GetType(CommonUnit) Then Val = Val.Value

        If Val Is Nothing Then Return ""
        If Val.GetType Is GetType(String) Then
            If Not IsNumeric(Val) Then Return Val.ToString()
        ElseIf Val.GetType() Is GetType(Boolean) Then
            Return Val.ToString()
        End If

        If (UnitSystemNative = UnitSystemOutput) Or (UnitSystemOutput = "NONE") Then
            Return SendStrToFormSame2(Val, UnitSystemOutput, DisplayUnits)
        Else
            Return SendStrToForm(Conversion(CDbl(Val), UnitSystemNative, "ENGLISH"), UnitSystemOutput, DisplayUnits)
        End If
    End Function


    Private Function SendStrToFormSame2(Val As Object, UnitSystemOutput As String, Optional DisplayUnits As Boolean = False) As String ' used to quick convert from english to metric - used for converting the RAWSele (empty shell)
        Try
            If Val Is Nothing Then Return Nothing
            If TypeOf Val Is CommonUnit Then Return Val.ToString
            If Val.GetType Is GetType(Parameter) Then Val = CType(Val, Parameter).Value

            Dim ElevAdj As Double
            ElevAdj = If(UseReferenceElevation, RefElevs.Elev_Adj * If(UnitSystemOutput = "METRIC", Metric_Per_English, 1), 0)

            Dim FormatNumber As String
            FormatNumber = If(UnitSystemOutput.In("ENGLISH", "NONE"), EnglishFormat, MetricFormat)

            Dim OutString = $"{Format(Val + ElevAdj, StripCommas(FormatNumber))}{If(DisplayUnits, $" {Units(UnitSystemOutput)}", "")}"
            Return OutString

        Catch ex As Exception
            If IsValretroMasterUser Then Stop
            ValretroLogAppend($"Error in SendStrToFormSame2: {Val} {ex.Message}", False)
            Return ""
        End Try
    End Function

    Public Function SendStrToFormSame(Val As Object, UnitSystem As String) As String   ' used to place a value only in engilsh units.
        If Val Is Nothing Then Return Nothing
        If Val.GetType Is GetType(String) Then
            Return Val.ToString
        End If

        Dim FuncFormat As String
        Dim ValString As String

        FuncFormat = If(UnitSystem.In("ENGLISH", "NONE"), EnglishFormat, MetricFormat)
        Val = Round_Precision(CDbl(Val), FuncFormat)
        ValString = Val.ToString

        Return RoundFormat(ValString, FuncFormat)

    End Function

    Private Function RoundFormat(ValString As String, _format As String) As String

        If Not ValString.Contains(".") Then 'if the val has no decimals then set all as old value
            Return ValString    'the rounded val has no decimal - just return a string of the val
        End If

        If ValString.Contains("E") Then
            Return ValString.ToDouble.ToString(_format)
        End If

        Dim LenPostFormat As Integer
        Dim LenPostVal As Integer

        LenPostFormat = _format.Length - _format.IndexOf(".")
        LenPostVal = ValString.Length - ValString.LastIndexOf(".")

        If LenPostVal > LenPostFormat Then
            Return ValString.Substring(0, ValString.Length - (LenPostVal - LenPostFormat))
        End If

        Return ValString

    End Function

    Public Function GetValFromForm(Str As String) As Double
        Return GetValFromForm(Str, UnitsGlobal, False)
    End Function

    Public Function GetValFromForm(Str As String, UnitSystem As String, Optional UseRefElevs As Boolean = False) As Double
        Dim ElevAdj As Double
        ElevAdj = If(UseRefElevs, RefElevs.Elev_Adj, 0)

        Dim Val As Double
        Val = Convert.ToDouble(If(IsNumeric(Str), Str, 0), System.Globalization.CultureInfo.InvariantCulture)
        Select Case UnitSystem
            Case "ENGLISH", "NONE"

            Case Else
                If Metric_Unit = PublicUnits.Unit.Temperature.Metric_Unit Then
                    Return TemperatureConvert_CtoF(Val)
                Else
                    Return (Val * English_Per_Metric) - ElevAdj
                End If

        End Select
        If English_Unit = PublicUnits.Unit.Temperature.English_Unit Then
            Return Val
        Else
            Return Val - ElevAdj
        End If
    End Function

    Public Function Conversion(Val As Double, Units_From As String, Units_To As String) As Double
        If NonDimensional Then Return Val
        If English_Unit = PublicUnits.Unit.Temperature.English_Unit Then
            If Units_From = "ENGLISH" AndAlso Units_To = "METRIC" Then Return TemperatureConvert_FtoC(Val)
            If Units_From = "METRIC" AndAlso Units_To = "ENGLISH" Then Return TemperatureConvert_CtoF(Val)
            Return Val
        Else
            If Units_From = "ENGLISH" AndAlso Units_To = "METRIC" Then Return Val * Metric_Per_English
            If Units_From = "METRIC" AndAlso Units_To = "ENGLISH" Then Return Val / Metric_Per_English
            Return Val
        End If

    End Function

    Public Function Units() As String
        Return Units(UnitsGlobal)
    End Function

    Public Function Units(UnitSystem As String) As String
        Return If(UnitSystem.ToUpper = "ENGLISH", English_Unit, Metric_Unit)
    End Function

    Public Function UnitParenthesis() As String
        Return UnitParenthesis(UnitsGlobal)
    End Function

    Public Function UnitParenthesis(UnitSystem As String) As String
        Return If(Units(UnitSystem) = "", "", "(" & Units(UnitSystem) & ")")
    End Function


    Private Function StripCommas(str As String) As String
        Return If(IsBlank(str), "", str.Replace(",", ""))
    End Function

End Class
