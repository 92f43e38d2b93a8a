''' <summary>
''' Holds one report row as plain strings plus a text color, and turns raw inputs into that form.
''' The full constructor stores the native and output unit systems first. RevisedValue then converts
''' a numeric value, or a Parameter's value, between English and metric when the two systems differ.
''' SendStrToFormMaster on the unit type builds DisplayUnit from the now-aligned systems, and
''' FindColor grades unity-type values red or green. The EntryStruct module instead copies existing
''' IEntry items into EntryLite objects with no conversion, optionally passing the entries through
''' MakeEven first.
''' </summary>
<Serializable>
Public Class EntryLite
    Public Property Header As String
    Public Property Description As String
    Public Property ReportUnit As String
    Public Property ReportValue As String
    ''' <summary>
    ''' ARGB integer that stores DynamicTextColor; the property converts through WPFEyeShot on every
    ''' get and set.
    ''' </summary>
    Private DynamicTextColorInt As Integer
    Public Property DynamicTextColor As System.Windows.Media.Color
        Get
            Return WPFEyeShot.ToMediaColor(DynamicTextColorInt)
        End Get
        Set(value As System.Windows.Media.Color)
            DynamicTextColorInt = WPFEyeShot.ToArgb(value)
        End Set
    End Property
    Public Property ValuePrefix As String
    Public Property UnitSystemNative As String = "ENGLISH"
    Public Property ReportUnitOverride As String = Nothing
    Public ReadOnly Property UnitSystemOutput As String 'Always uses Report Units Or Global metric / English setting
        Get
            ' The two-argument If falls back to the global setting only when the override is
            ' Nothing; an empty-string override is returned as it is.
            Return If(Me.ReportUnitOverride, GlobalVars.UnitsGlobal)
        End Get
    End Property

    ''' <summary>
    ''' Nothing, non-numeric values and values already in the output system (or native "NONE") come
    ''' back untouched, after a Parameter is unwrapped to its value. Otherwise temperature goes
    ''' through the conversion functions and every other unit is multiplied by the unit's ratio, for
    ''' example 10 times English_Per_Metric when output is "ENGLISH" and native differs.
    ''' </summary>
    Private Function RevisedValue(UnitType As ClsUnit, Value As Object) As Object
        If Value Is Nothing Then Return Value
        If Value.GetType Is GetType(Parameter) Then Value = Value.value
        If Not IsNumeric(Value) Then Return Value
        If UnitSystemNative = UnitSystemOutput OrElse UnitSystemNative = "NONE" Then
            Return Value
        Else
            ' Any output system other than "ENGLISH" takes the Metric_Per_English branch, so the
            ' direction depends only on UnitSystemOutput.
            Dim rv = If(UnitSystemOutput = "ENGLISH", If(UnitType.Name = Unit.Temperature.Name, TemperatureConvert_CtoF(Value), Value * UnitType.English_Per_Metric), If(UnitType.Name = Unit.Temperature.Name, TemperatureConvert_FtoC(Value), Value * UnitType.Metric_Per_English))

            ' Recording the value as now being in the output system lets the constructor's later
            ' DisplayUnit call see matching systems, and a repeat call would not convert twice.
            UnitSystemNative = UnitSystemOutput
            Return rv
        End If
    End Function
    ''' <summary>
    ''' Only a numeric ReportValue is graded. Places0 and Places3 turn red above 1, PlusOrMinus05
    ''' red outside 0.95 to 1.05 (1.07 red, 0.97 green), PlusOrMinus10 red outside 0.9 to 1.1, and
    ''' Difference red below 0; every other case gets ColorNorm.
    ''' </summary>
    Private Function FindColor(UnitType As ClsUnit) As System.Windows.Media.Color
        If IsNumeric(ReportValue) Then

            Dim RV = CDbl(ReportValue)
            Select Case UnitType?.Name
                Case PublicUnits.Unit.Unity.Places0.Name, PublicUnits.Unit.Unity.Places3.Name
                    Return If(RV > 1, System.Windows.Media.Colors.Red, System.Windows.Media.Colors.Green)
                Case PublicUnits.Unit.Unity.PlusOrMinus05.Name
                    Return If(RV > 1.05 Or RV < 0.95, System.Windows.Media.Colors.Red, System.Windows.Media.Colors.Green)
                Case PublicUnits.Unit.Unity.PlusOrMinus10.Name
                    Return If(RV > 1.1 Or RV < 0.9, System.Windows.Media.Colors.Red, System.Windows.Media.Colors.Green)
                Case PublicUnits.Unit.Unity.Difference.Name
                    Return If(RV < 0, System.Windows.Media.Colors.Red, System.Windows.Media.Colors.Green)
            End Select
        End If
        Return ColorNorm
    End Function
    Public Property DisplayUnit As String

    ''' <summary>
    ''' Native and override systems are stored before anything else because RevisedValue and
    ''' UnitSystemOutput read them; a CommonUnit value is taken as its Value without conversion, and
    ''' ReportValue becomes a string by assignment.
    ''' </summary>
    Public Sub New(Param As String, Desc As String, Value As Object, Unit_Type As ClsUnit, Optional UnitsInput As String = "ENGLISH",
                   Optional UnitsOutputOverride As String = Nothing, Optional ValPrefix As String = "")
        Header = Param
        Description = Desc
        UnitSystemNative = UnitsInput
        ReportUnitOverride = UnitsOutputOverride

        If Value IsNot Nothing AndAlso Value.GetType Is GetType(CommonUnit) Then
            ReportValue = Value.Value
        Else
            ReportValue = RevisedValue(Unit_Type, Value)
        End If
        ValuePrefix = ValPrefix
        ' Reads UnitSystemNative after RevisedValue may have changed it; appending an empty string
        ' turns the Nothing from a missing unit type into an empty string.
        DisplayUnit = Unit_Type?.SendStrToFormMaster(UnitSystemNative, UnitSystemOutput, ReportValue, True) & ""
        ' Set last because FindColor grades the final, possibly converted ReportValue.
        DynamicTextColor = FindColor(Unit_Type)

    End Sub
    ''' <summary>
    ''' Leaves every property at its default; GetEntryLite uses it together with an object
    ''' initializer.
    ''' </summary>
    Public Sub New()

    End Sub


End Class

Public Module EntryStruct

    ''' <summary>
    ''' Copies display fields as they stand, so no unit conversion or color grading happens here;
    ''' the header is Parameter unless that is blank, in which case Header is used.
    ''' </summary>
    Private Function GetEntryLite(Entry As IEntry) As EntryLite
        Return New EntryLite With {.Header = If(IsBlank(Entry.Parameter), Entry.Header, Entry.Parameter),
                                   .Description = Entry.Description,
                                   .ReportUnit = Entry.ReportUnit,
                                   .ReportValue = Entry.ReportValue,
                                   .DynamicTextColor = Entry.DynamicTextColor,
                                   .ValuePrefix = Entry.ValuePrefix}
    End Function
    ''' <summary>
    ''' With Even set, the entries go to MakeEven before they are mapped; ToList builds the result
    ''' at once rather than leaving a lazy query.
    ''' </summary>
    Public Function EntryLites(Entries As IEnumerable(Of IEntry), Optional Even As Boolean = False) As List(Of EntryLite)
        If Even Then MakeEven(Entries)
        Return Entries.Select(Function(x) GetEntryLite(x)).ToList
    End Function

End Module
