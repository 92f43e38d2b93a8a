' Wraps a named, described double value together with its unit, for use in input forms and
' reports. ValueMeets compares the value against another Parameter and records an error or a
' warning, and UnitType, the report properties and the WPF binding decide how the value is
' formatted. A small per-instance dictionary holds extra values under lower-cased keys. A large
' set of operators lets a Parameter be used directly as a Double, a String (its name) or a Boolean
' (non-zero within 0.01), so arithmetic and tests can be written without reading .Value.
Imports System.Runtime.CompilerServices
Imports System.Windows.Data
Imports System.Windows.Media
Imports Microsoft.VisualBasic.CompilerServices
Imports ZalsaDex.Reports
Imports ZalsaDex.PublicUnits

''' <summary>
''' Arithmetic operators return plain Doubles, so a result carries no name, description or unit;
''' wrap it in a new Parameter if those are needed.
''' </summary>
<Serializable>
Public Class Parameter
    Inherits Entry(Of Double)
    Implements IComparable(Of Parameter)

    ''' <summary>
    ''' Nothing is recorded when the comparison holds or when the operator string is not recognised.
    ''' Otherwise a message is built and added as a warning or as an error. With ClearError left
    ''' True, earlier messages on this parameter are cleared first, so only the latest check is
    ''' shown.
    ''' </summary>
    Public Sub ValueMeets(ByVal Comparison As String, ByVal comparisonValue As Parameter,
                          Optional ByVal ErrorStringOverride As String = "", Optional ByVal ClearError As Boolean = True,
                          Optional ByVal Warning As Boolean = False, Optional ByVal Tolerance As Double = 0.01)
        If ClearError Then
            ClearErrors()
        End If

        Select Case Comparison
            Case "<"

                ' Value is a Double here, so this uses the Double-versus-Parameter < operator
                ' defined below.
                If Value < comparisonValue Then
                    Exit Sub
                End If

            Case "<=", "=<"

                'comparison for allowance of .001 tenth of a percent
                If (Value.IsLessThanOrEqual(comparisonValue, 0.01) Or IsMatch(Value, comparisonValue, Tolerance)) Then
                    ' The less-or-equal test passes if either the fixed 0.01 check or IsMatch with
                    ' the caller's Tolerance succeeds. The first check always uses 0.01, whatever
                    ' Tolerance is passed.
                    Exit Sub
                End If

            Case ">"

                If Value > comparisonValue Then
                    Exit Sub
                End If

            Case ">=", "=>"

                'comparison for allowance of .001 tenth of a percent
                If (Value.IsGreaterThanOrEqual(comparisonValue, 0.01) Or IsMatch(Value, comparisonValue, Tolerance)) Then
                    ' This mirrors the less-or-equal case: a fixed 0.01 check, or else IsMatch
                    ' with the caller's Tolerance.
                    Exit Sub
                End If

            Case "="
                ' Equality is tested only through IsMatch with the given Tolerance, never with
                ' exact equality.
                If IsMatch(Value, comparisonValue, Tolerance) Then
                    Exit Sub
                End If

            Case Else
                ' Any other comparison string, including an empty one, exits silently and records
                ' nothing.
                Exit Sub
        End Select

        ' Warnings use softer wording. For example, a parameter named Width failing "<=" reads
        ' "Width Must be <= ..." as an error, or "Width Should typically be <= ..." as a warning.
        Dim Desc As String = If(Warning, "Should typically", "Must")
        Dim ErrorString As String

        ' When an override text is supplied, the standard phrase is replaced by that text,
        ' followed by the comparison in brackets.
        ErrorString = If(
            ErrorStringOverride = "",
            $"{Me.Parameter} {Desc} be {Comparison} {comparisonValue.DisplayUnit}",
            $"{ErrorStringOverride} ({Me.Parameter} {Comparison} {comparisonValue.DisplayUnit})")

        If Warning Then
            AddWarning(ErrorString)
        Else
            AddError(ErrorString)
        End If
    End Sub

    Public Overrides ReadOnly Property Source As String
        Get
            ' The binding path points at DisplayValue under the base path, so the UI shows the
            ' formatted value rather than the raw Double.
            Return $"{SourceBase}.DisplayValue"
        End Get
    End Property

    Protected Overrides Function GetNumberBinding() As Binding
        Dim StandardBinding As Binding = GetStandardBinding()
        ' The number format follows the current display unit, and the converter handles the
        ' conversion between displayed text and the stored value.
        StandardBinding.StringFormat = DisplayUnit.FormatNumberWPF
        StandardBinding.Converter = New ParameterWPFConverter
        Return StandardBinding
    End Function


    Public Overrides Sub RaisePropertyChanged()
        ' Change notification is raised only when the parent input can receive it. Without such a
        ' parent, even the base notification is skipped.
        Dim RaiseEntry = TryCast(ParentUserInput, IRaisePropertyChanged)

        If RaiseEntry Is Nothing Then
            Exit Sub
        End If

        MyBase.RaisePropertyChanged()
        ' After the entry's own notification, the parent is told its Source path changed, so
        ' controls bound through the parent refresh as well.
        IEntryHelper.TryRaise(RaiseEntry, Source)

    End Sub

    Private _UnitType As ClsUnit

    Public Overrides Property UnitType As ClsUnit
        Get
            ' An explicitly assigned unit always wins over the derived one.
            If _UnitType IsNot Nothing Then
                Return _UnitType
            End If

            If IsUnit = True Then
                ' The factor is the ratio of the metric conversion of 1 to the imperial conversion
                ' of 1. For example, 0.3048 over 1 gives 0.3048. The resulting ClsUnit is rebuilt
                ' on each read and never stored in _UnitType.
                Dim ConvFact = DisplayMetric.ConversionSet.Invoke(1) / DisplayImperial.ConversionSet.Invoke(1)
                Return New ClsUnit(UnitName, DisplayImperial.Symbol, DisplayMetric.Symbol, ConvFact,
                                   DisplayImperial.FormatNumberReports, DisplayMetric.FormatNumberReports, False)
            Else
                ' A non-unit parameter with no assigned unit reports no UnitType, and callers
                ' below guard against that with ?. where they use it.
                Return Nothing
            End If
        End Get

        Set(ByVal value As ClsUnit)
            _UnitType = value
        End Set
    End Property

    Public Overrides Function DisplayLength(Optional ShowUnits As Boolean = False,
                                            Optional Units_Output As String = Nothing) As Integer
        If IsUnit Then
            ' For unit-based values, the length is measured on the displayed text.
            Return If(ShowUnits, CDbl(DisplayUnit), DisplayValue).ToString.Length
        Else
            ' Otherwise the value is formatted through UnitType, in the requested unit system or
            ' else the global one, and the character count of that text is returned.
            Return CType(UnitType.SendStrToForm(Value, If(Units_Output, UnitsGlobal), ShowUnits,
                                                UnitType.UseReferenceElevation, "", True), String).Length
        End If
    End Function

    ''' <summary>
    ''' Keys are stored lower-cased, so lookups ignore case.
    ''' </summary>
    Private Property DictionaryValues As New Dictionary(Of String, Object)

    Public Sub AddDictionaryValue(ByVal Value As Object, Optional ByVal ParameterName As String = "Name")
        ' The first value stored under a key stays. A later Add with the same name, in any casing,
        ' is ignored.
        If DictionaryValues.ContainsKey(ParameterName.ToLower) = False Then
            DictionaryValues.Add(ParameterName.ToLower, Value)
        End If
    End Sub

    Public Function DictionaryValue(Optional ByVal ParameterName As String = "Name") As Object
        ' With no entries, the fixed text "Key Not Found" is returned instead of raising an error.
        If DictionaryValues.Keys.Count = 0 Then
            Return "Key Not Found"
        End If

        If DictionaryValues.ContainsKey(ParameterName.ToLower) = False Then
            ' An unknown key does not fail: it returns the value of the first entry the dictionary
            ' enumerates. Callers cannot tell this apart from a real match.
            Return DictionaryValues.First.Value
        End If

        If DictionaryValues.ContainsKey(ParameterName.ToLower) Then
            Return DictionaryValues.Item(ParameterName.ToLower)
        Else
            Return "Key Not Found"
        End If
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A bare name-and-value parameter gets a unitless, zero-decimal unit.
    ''' </summary>
    Public Sub New(ByVal _Parameter As String, ByVal _Value As Double)
        Value = _Value
        Me.Parameter = _Parameter
        UnitType = Unit.None.Places0
    End Sub

    Public Sub New(ByVal _Value As Double, ByVal _Parameter As String, ByVal _Description As String,
                   ByVal _Units As ClsUnit)
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = _Units
    End Sub

    ''' <summary>
    ''' Native units default to "ENGLISH" in this and several later overloads, and ValuePrefix is
    ''' kept for report output.
    ''' </summary>
    Public Sub New(ByVal _Value As Double, ByVal _Parameter As String, ByVal _Description As String,
                   ByVal _Units As ClsUnit, Optional ByVal _NativeUnits As String = "ENGLISH",
                   Optional ByVal _ValuePrefix As String = "")
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = _Units
        Me.UnitSystemNative = _NativeUnits
        ValuePrefix = _ValuePrefix
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _Value As Double,
                   ByVal _NativeUnits As String, ByVal _Units As ClsUnit)
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = _Units
        Me.UnitSystemNative = _NativeUnits
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _Value As Double,
                   ByVal Unit As ClsUnit, Optional ByVal _NativeUnits As String = "ENGLISH")
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = Unit
        Me.UnitSystemNative = _NativeUnits
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _Value As Object,
                   ByVal Unit As ClsUnit, Optional ByVal _NativeUnits As String = "ENGLISH")
        ' Only a boxed Double is kept. Any other type, or Nothing, gives 0; for example a boxed
        ' Integer 5 becomes 0, not 5.
        Value = If(_Value?.GetType = GetType(Double), _Value, CDbl(0))
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = Unit
        Me.UnitSystemNative = _NativeUnits
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _Value As Parameter,
                   ByVal Unit As ClsUnit, Optional ByVal _NativeUnits As String = "ENGLISH")
        ' Only the numeric value is copied from the source parameter. The name, description and
        ' unit come from the other arguments.
        Value = _Value.Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = Unit
        Me.UnitSystemNative = _NativeUnits
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _cUnit As CommonUnit,
                   ByVal _Units As ClsUnit)
        ' Only the value of the CommonUnit is taken. The unit used for display is the one passed
        ' in.
        Value = _cUnit.Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        Me.UnitType = _Units
    End Sub


    Public Sub New(ByVal _Parameter As String, ByVal _Description As String, ByVal _Value As Double)
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        ' Overloads that take no unit default to a unitless, two-decimal unit.
        UnitType = Unit.None.Places2
    End Sub

    Public Sub New(ByVal _Value As Double, ByVal _Parameter As String, ByVal _Description As String)
        Value = _Value
        Me.Parameter = _Parameter
        Me.Description = _Description
        UnitType = Unit.None.Places2
    End Sub

    Public Sub New(ByVal _Parameter As String, ByVal _Description As String)
        Value = 0
        Me.Parameter = _Parameter
        Me.Description = _Description
        UnitType = Unit.None.Places2
    End Sub

    Protected Overrides Function OutputShort(ByVal Units_Override As String) As ClsOutput_Collection

        ' Unit-based parameters become a one-column report row built from this entry. Others pass
        ' every field, plus the unit override, to the collection's Add.
        If IsUnit Then
            Dim co As New ClsOutput_Collection
            co.Add(New Reports.Add.Parameter1Column(New IEntry() {Me}))
            Return co
        Else
            Dim co As New ClsOutput_Collection
            co.Add(Parameter, Description, Value, UnitSystemNative, UnitType, Units_Override, ValuePrefix)
            Return co
        End If

    End Function

    Public Overrides ReadOnly Property DynamicTextColor(Optional ByVal OverrideValue As Object = Nothing) As Color
        Get
            ' An override that is not a Double falls back to the normal colour, so no numeric test
            ' is attempted on it.
            If OverrideValue IsNot Nothing AndAlso OverrideValue.GetType IsNot GetType(Double) Then
                Return PublicConst.ColorNorm
            End If

            ' This local shadows the Value property, so the tests below apply to the override when
            ' one is given.
            Dim Value As Double = If(OverrideValue Is Nothing, Me.Value, CDbl(OverrideValue))
            Select Case UnitType?.Name

                ' Unity ratios at or below 1 are green and above 1 are red. For example, 0.98 is
                ' green and 1.02 is red.
                Case Unit.Unity.Places0.Name,
                     Unit.Unity.Places3.Name

                    If Value <= 1 Then
                        Return Colors.Green
                    Else
                        Return Colors.Red
                    End If
                Case Unit.Unity.PlusOrMinus05.Name

                    ' This band runs from 0.95 to 1.05 inclusive, so 1.04 is green and 1.06 is
                    ' red.
                    If Value <= 1.05 And Value >= 0.95 Then
                        Return Colors.Green
                    Else
                        Return Colors.Red
                    End If
                Case Unit.Unity.PlusOrMinus10.Name

                    ' The wider band runs from 0.9 to 1.1 inclusive.
                    If Value <= 1.1 And Value >= 0.9 Then
                        Return Colors.Green
                    Else
                        Return Colors.Red
                    End If
                Case Unit.Unity.Difference.Name

                    ' A difference of zero or more is green, and any negative difference is red.
                    If Value >= 0 Then
                        Return Colors.Green
                    Else
                        Return Colors.Red
                    End If

                Case Else
                    ' Any other unit, or a missing UnitType, uses the normal colour.
                    Return PublicConst.ColorNorm
            End Select

        End Get
    End Property

    Public Overrides ReadOnly Property ReportValue As Object
        Get
            If IsUnit = False Then
                ' Non-unit values are formatted through UnitType without units. If there is no
                ' UnitType, the boxed number 0 is returned.
                Return If(UnitType?.SendStrToForm(Value, False, False), CObj(0))
            Else
                Return DisplayValue
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ReportUnit As String
        Get
            If IsUnit = False Then
                ' This uses the same formatting as ReportValue, asking for the units text; with no
                ' UnitType it gives an empty string.
                Return If(UnitType?.SendStrToForm(Value, True, False), "")
            Else
                Return DisplayUnit.ToString
            End If
        End Get
    End Property

    Public Overrides Function IsBlank() As Boolean
        ' A parameter counts as blank only when both its description and its name are blank. The
        ' value is not considered.
        Return (ValretroFunctions.IsBlank(Me.Description) AndAlso
                ValretroFunctions.IsBlank(Me.Parameter))
    End Function

    Public Function IsZero() As Boolean
        ' Zero is tested with a much tighter tolerance (0.0001) than the 0.01 used by the Boolean
        ' conversion.
        Return Value.IsZero(0.0001)
    End Function

    Public Sub SetZero()
        Me.Value = 0
    End Sub

    Public Overrides Function HasValue() As Boolean
        ' NaN and the infinities count as having no value.
        Return Me.Value.IsFinite
    End Function

    Public Sub Add(ByVal addUnit As Parameter)
        ' Add and Subtract change this instance in place, unlike the + and - operators, which
        ' return a new Double.
        Value = Value + addUnit.Value
    End Sub

    Public Sub Subtract(ByVal subUnit As Parameter)
        Value = Value - subUnit.Value
    End Sub
    Public Overrides Function ToString() As String
        ' The name is returned rather than the value, so string interpolation of a Parameter shows
        ' its name.
        Return Me.Parameter
    End Function

#Region "operators"

    Public Shared Widening Operator CType(ByVal p1 As Parameter) As Double
        Return p1?.Value
    End Operator

    Public Shared Widening Operator CType(ByVal p1 As Parameter) As String
        Return p1?.Parameter
    End Operator

    ''' <summary>
    ''' A null parameter is False. Otherwise any value more than 0.01 from zero is True; for example
    ''' 0.005 is False and 0.02 is True.
    ''' </summary>
    Private Shared Function ToBool(ByVal p1 As Parameter) As Boolean
        If p1 Is Nothing Then
            Return False
        Else
            Return p1.Value.IsNotEqual(0, 0.01)
        End If
    End Function

    Public Shared Widening Operator CType(ByVal p1 As Parameter) As Boolean
        Return ToBool(p1)
    End Operator

    ''' <summary>
    ''' IsTrue and IsFalse let a Parameter be used directly in If statements and with
    ''' AndAlso/OrElse.
    ''' </summary>
    Public Shared Operator IsTrue(ByVal p1 As Parameter) As Boolean
        Return ToBool(p1)
    End Operator

    Public Shared Operator IsFalse(ByVal p1 As Parameter) As Boolean
        Return Not ToBool(p1)
    End Operator

    'logical not operator
    Public Shared Operator Not(ByVal p1 As Parameter) As Boolean
        Return Not ToBool(p1)
    End Operator

    Public Shared Operator And(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return ToBool(p1) AndAlso ToBool(p2)
    End Operator

    Public Shared Operator Or(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return ToBool(p1) OrElse ToBool(p2)
    End Operator

    Public Shared Operator Xor(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return ToBool(p1) Xor ToBool(p2)
    End Operator

    Public Shared Operator And(ByVal b1 As Boolean, ByVal p2 As Parameter) As Boolean
        ' The mixed Boolean overloads short-circuit the same way as AndAlso and OrElse.
        Return b1 AndAlso ToBool(p2)
    End Operator

    Public Shared Operator Or(ByVal b1 As Boolean, ByVal p2 As Parameter) As Boolean
        Return b1 OrElse ToBool(p2)
    End Operator

    Public Shared Operator Xor(ByVal b1 As Boolean, ByVal p2 As Parameter) As Boolean
        Return b1 Xor ToBool(p2)
    End Operator

    Public Shared Operator And(ByVal p1 As Parameter, ByVal b2 As Boolean) As Boolean
        ' When the parameter is False, the Boolean operand is not consulted.
        Return If(Not ToBool(p1), False, b2)
    End Operator

    Public Shared Operator Or(ByVal p1 As Parameter, ByVal b2 As Boolean) As Boolean
        Return b2 OrElse ToBool(p1)
    End Operator

    Public Shared Operator Xor(ByVal p1 As Parameter, ByVal b2 As Boolean) As Boolean
        Return ToBool(p1) Xor b2
    End Operator

    Public Shared Operator +(ByVal p1 As Parameter) As Double
        ' The arithmetic operators read .Value on every Parameter operand, so each one must be
        ' non-null.
        Return p1.Value
    End Operator

    Public Shared Operator +(ByVal p1 As Parameter, ByVal d1 As Double) As Double
        Return p1.Value + d1
    End Operator

    Public Shared Operator +(ByVal d1 As Double, ByVal p1 As Parameter) As Double
        Return d1 + p1.Value
    End Operator

    Public Shared Operator +(ByVal p1 As Parameter, ByVal p2 As Parameter) As Double
        Return p1.Value + p2.Value
    End Operator

    Public Shared Operator -(ByVal p1 As Parameter) As Double
        Return -p1.Value
    End Operator

    Public Shared Operator -(ByVal p1 As Parameter, ByVal d1 As Double) As Double
        Return p1.Value - d1
    End Operator

    Public Shared Operator -(ByVal d1 As Double, ByVal p1 As Parameter) As Double
        Return d1 - p1.Value
    End Operator

    Public Shared Operator -(ByVal p1 As Parameter, ByVal p2 As Parameter) As Double
        Return p1.Value - p2.Value
    End Operator

    Public Shared Operator *(ByVal p1 As Parameter, ByVal d1 As Double) As Double
        Return p1.Value * d1
    End Operator

    Public Shared Operator *(ByVal d1 As Double, ByVal p1 As Parameter) As Double
        Return d1 * p1.Value
    End Operator

    Public Shared Operator *(ByVal p1 As Parameter, ByVal p2 As Parameter) As Double
        Return p1.Value * p2.Value
    End Operator

    Public Shared Operator /(ByVal p1 As Parameter, ByVal d1 As Double) As Double
        Return p1.Value / d1
    End Operator

    Public Shared Operator /(ByVal d1 As Double, ByVal p1 As Parameter) As Double
        ' Dividing by a parameter whose value is zero follows Double rules and gives infinity or
        ' NaN, not an exception.
        Return d1 / p1.Value
    End Operator

    Public Shared Operator /(ByVal p1 As Parameter, ByVal p2 As Parameter) As Double
        Return p1.Value / p2.Value
    End Operator

    Public Shared Operator ^(ByVal p1 As Parameter, ByVal d1 As Double) As Double
        Return p1.Value ^ d1
    End Operator

    Public Shared Operator ^(ByVal d1 As Double, ByVal p1 As Parameter) As Double
        Return d1 ^ p1.Value
    End Operator

    Public Shared Operator ^(ByVal p1 As Parameter, ByVal p2 As Parameter) As Double
        Return p1.Value ^ p2.Value
    End Operator

    Public Function CompareTo(ByVal other As Parameter) As Integer Implements IComparable(Of Parameter).CompareTo
        ' A null other sorts before this parameter. Non-null values are ordered by
        ' Double.CompareTo, which places NaN below every number.
        If other Is Nothing Then
            Return 1
        End If

        Return Value.CompareTo(other.Value)
    End Function

    Public Function IsNotZero(Optional ByVal Tolerance As Double = 0.0001) As Boolean
        ' The tolerance defaults to 0.0001 here, whereas IsNotEqual and IsEqual default to 0.01.
        Return Value.IsNotEqual(0, Tolerance)
    End Function

    Public Function IsNotEqual(ByVal compareParameter As Parameter,
                               Optional ByVal Tolerance As Double = 0.01) As Boolean
        Return Value.IsNotEqual(compareParameter.Value, Tolerance)
    End Function

    Public Function IsEqual(ByVal compareParameter As Parameter, Optional ByVal Tolerance As Double = 0.01) As Boolean
        Return Value.IsEqual(compareParameter.Value, Tolerance)
    End Function

    Public Function IsLessThanOrEqual(ByVal compareEntry As Parameter, Optional ByVal Tolerance As Double = 0.01) As Boolean
        ' The value counts as less or equal when it matches within Tolerance or is strictly less.
        Return (IsMatch(Value, compareEntry.Value, Tolerance) OrElse Value < compareEntry.Value)
    End Function

    Public Shared Operator <(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        ' This overload tests for null explicitly and returns False for a missing parameter; the
        ' other comparisons lift through ?. instead.
        Return p1 IsNot Nothing AndAlso p1.Value < d1
    End Operator

    Public Shared Operator <(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 < p1?.Value
    End Operator

    Public Shared Operator <(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return p1?.Value < p2?.Value
    End Operator

    Public Shared Operator <=(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        Return p1?.Value <= d1
    End Operator

    Public Shared Operator <=(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 <= p1?.Value
    End Operator

    Public Shared Operator <=(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return p1?.Value <= p2?.Value
    End Operator


    Public Shared Operator =(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        ' Equality with a Double is exact, with no tolerance; use IsEqual when a tolerance is
        ' wanted.
        Return p1?.Value = d1
    End Operator

    Public Shared Operator =(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 = p1?.Value
    End Operator

    Public Shared Operator =(ByVal p1 As Parameter, ByVal s1 As String) As Boolean
        ' Comparing with a String tests the parameter's name, not its value; for example a
        ' parameter named "Width" equals "Width".
        Return p1?.Parameter = s1
    End Operator

    Public Shared Operator =(ByVal s1 As String, ByVal p1 As Parameter) As Boolean
        Return s1 = p1?.Parameter
    End Operator

    Public Shared Operator >(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        Return p1?.Value > d1
    End Operator

    Public Shared Operator >(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 > p1?.Value
    End Operator

    Public Shared Operator >(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return p1?.Value > p2?.Value
    End Operator

    Public Shared Operator >=(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        Return p1?.Value >= d1
    End Operator

    Public Shared Operator >=(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 >= p1?.Value
    End Operator

    Public Shared Operator >=(ByVal p1 As Parameter, ByVal p2 As Parameter) As Boolean
        Return p1?.Value >= p2?.Value
    End Operator


    Public Shared Operator <>(ByVal p1 As Parameter, ByVal d1 As Double) As Boolean
        Return p1?.Value <> d1
    End Operator

    Public Shared Operator <>(ByVal d1 As Double, ByVal p1 As Parameter) As Boolean
        Return d1 <> p1?.Value
    End Operator

    Public Shared Operator <>(ByVal p1 As Parameter, ByVal s1 As String) As Boolean
        Return p1?.Parameter <> s1
    End Operator

    Public Shared Operator <>(ByVal s1 As String, ByVal p1 As Parameter) As Boolean
        Return s1 <> p1?.Parameter
    End Operator


    Public Shared Operator +(ByVal p1 As Parameter, ByVal s1 As String) As String
        ' Joining with a String uses the name, not the value.
        Return p1.Parameter & s1
    End Operator

    Public Shared Operator +(ByVal s1 As String, ByVal p1 As Parameter) As String
        Return s1 & p1.Parameter
    End Operator

    Public Shared Operator &(ByVal p1 As Parameter, ByVal s1 As String) As String
        Return p1.Parameter & s1
    End Operator

    Public Shared Operator &(ByVal s1 As String, ByVal p1 As Parameter) As String
        Return s1 & p1.Parameter
    End Operator
#End Region

    Public Function IsNotFinite() As Boolean
        ' This is the inverse of HasValue: NaN and the infinities return True.
        Return Me.Value.IsNotFinite
    End Function

End Class
