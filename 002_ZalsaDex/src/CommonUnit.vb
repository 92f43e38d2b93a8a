Imports ZalsaDex.UnitGlobals
''' <summary>
''' A Double in one unit, with a symbol, number formats and conversions to and from the base unit of
''' its parent Parameter.
''' </summary>
<Serializable()>
Public Class CommonUnit
Inherits CommonUnitBase(Of Double)

''' <summary>
''' Base value = value × this factor. Example: with mm as the base, a metre unit uses 1000, so 2 m
''' is stored as 2000.
''' </summary>
Public Property ConversionToBaseUnits As Double = 1.0

''' <summary>
''' The lambdas read ConversionToBaseUnits each time they run, so changing the factor later changes
''' both conversions.
''' </summary>
Public Sub New()
MyBase.New
ConversionSet = Function(value) value * ConversionToBaseUnits
ConversionGet = Function(value) value / ConversionToBaseUnits
End Sub

Public Sub New(_ParentUnit As Parameter, _Symbol As String, _ConversionToBaseUnits As Double, _FormatNumberReports As String, _FormatNumberWPF As String)
' Setting the factor after Me.New works because the delegates read it at call time.
Me.New
Me.ParentUnit = _ParentUnit
Me.Symbol = _Symbol
Me.ConversionToBaseUnits = _ConversionToBaseUnits
Me.FormatNumberReports = _FormatNumberReports
' Commas are removed, so "#,##0.00" becomes "#0.00" and WPF shows no thousands separators.
Me.FormatNumberWPF = _FormatNumberWPF.Replace(",", "")
End Sub

''' <summary>
''' Supplies its own conversions, so ConversionToBaseUnits stays 1.0 and matters only if the
''' supplied delegates read it.
''' </summary>
Public Sub New(_ParentUnit As Parameter, _NameShort As String, _ConversionSet As CommonUnitBase(Of Double).ConversionDelegate, _ConversionGet As CommonUnitBase(Of Double).ConversionDelegate, _FormatNumberReports As String, _FormatNumberWPF As String)
Me.New
Me.ParentUnit = _ParentUnit
Me.Symbol = _NameShort
' These replace the factor-based delegates installed by Me.New.
Me.ConversionSet = _ConversionSet
Me.ConversionGet = _ConversionGet
Me.FormatNumberReports = _FormatNumberReports
Me.FormatNumberWPF = _FormatNumberWPF.Replace(",", "")
End Sub

''' <summary>
''' Returns the DisplayUnit assigned to this CommonUnit.ParentUnit's Parameter
''' </summary>
''' <returns></returns>
Public Function DisplayUnitParent() As CommonUnit
' ParentUnit must be set, otherwise this call throws.
Return ParentUnit.DisplayUnit
End Function

''' <summary>
''' Calculates the Unit String for the provided value.  e.g., provide the Base Unit value (e.g., mm) to return the string representation in the ParentUnit's DisplayUnit.  e.g., calling Unit(1) on a Length unit using mm internally and feet for display returns: "3.28 ft"
''' </summary>
''' <param name="newValue">Value using the ParentUnit units, converted to the Display units, then assigns the converted value as a string with the number format and Symbol.</param>
''' <returns></returns>
Public Function Unit(newValue As Double) As String
' Converts from this unit to the base unit, then to the display unit. Example: a factor of 1000
' here and 25.4 for the display unit gives 1 → 1000 → 39.37.
Dim baseValue = ConversionSet.Invoke(newValue)
Dim toDisplay = DisplayUnitParent.ConversionGet.Invoke(baseValue)
' The symbol is appended with a space only when it is not blank.
Return String.Format("{0}{1}", Format(toDisplay, DisplayUnitParent.FormatNumberReports), If(IsBlank(DisplayUnitParent.Symbol), "", $" {DisplayUnitParent.Symbol}"))
End Function

''' <summary>
''' Shortcut for adding Error or Warning messages verifying a Parameter matches a particular operator and value.  
''' </summary>
''' <param name="Comparison">Comparison operator to use.  &lt;, &lt;=, =&lt;, &gt;, &gt;=, =&gt;, =</param>
''' <param name="comparisonValue">Value to test against using the provided comparison operator</param>
''' <param name="ErrorStringOverride">Description of the Error, prepended to the auto generated error message explaining the parameter and the value specified.</param>
''' <param name="ClearError">True - Preexisting errors will be cleared </param>
''' <param name="Warning">False prevents Run() and will show an Error Message.  True will create an Warning Message (appropraite for situations where the solution might actually work even though it is outside the typical range).  </param>
''' <param name="Tolerance">When testing Equals/Not Equals the tolerance determines how close is close enough.  0.1 equals EXACTLY 0.1, while 0.11 (1.1x) equals if tolerance is 10% or higher (.1 or greater).  </param>
Public Sub ValueMeets(Comparison As String, Optional comparisonValue As Double = 0, Optional ErrorStringOverride As String = "", Optional ClearError As Boolean = True, Optional Warning As Boolean = False, Optional Tolerance As Double = 0.01)
' This clears every error on the parent Parameter, not only errors from this check.
' AcceptableRange passes False on its maximum checks so the minimum's message survives.
If ClearError Then ParentUnit.ClearErrors()
Select Case Comparison
    ' Strict comparisons use no tolerance, while the inclusive ones and "=" pass within Tolerance.
    Case "<"
        If Value < comparisonValue Then Exit Sub
    Case "<=", "=<"
        If Value.IsLessThanOrEqual(comparisonValue, Tolerance) Or IsMatch(Value, comparisonValue, Tolerance) Then Exit Sub
    Case ">"
        If Value > comparisonValue Then Exit Sub
    Case ">=", "=>"
        If Value.IsGreaterThanOrEqual(comparisonValue, Tolerance) Or IsMatch(Value, comparisonValue, Tolerance) Then Exit Sub
    Case "="
        If IsMatch(Value, comparisonValue, Tolerance) Then Exit Sub
    ' Any other operator string, such as "<>" or a blank, adds no message.
    Case Else
        Exit Sub
End Select
Dim warnErr = If(Warning, "Should typically", "Must")
' The Comparison text appears in the message as given, and the limit is shown in display units
' through Unit().
Dim errMsg As String = If(IsBlank(ErrorStringOverride), $"{ParentUnit.Parameter} {warnErr} be {Comparison} {Unit(comparisonValue)}", $"{ErrorStringOverride} ({ParentUnit.Parameter} {Comparison} {Unit(comparisonValue)})")
If Warning Then
    ParentUnit.AddWarning(errMsg)
Else
    ParentUnit.AddError(errMsg)
End If
End Sub

''' <summary>
''' Verifies value matches the acceptable range, with optional warning levels.  Name is prepended to remainder of the error message.  
''' </summary>
''' <param name="ErrorMinimumValue">Error at values below the provided value.  Necessary</param>
''' <param name="ErrorMaximumValue">Error at values above the provided value.  Necessary</param>
''' <param name="WarningMinimumValue">Warning at values below the provided value.  Optional.</param>
''' <param name="WarningMaximumValue">Warning at values above the provided value, assumed to be Error if not provided.  Optional.</param>
''' <param name="ErrorMinimumComparison">Default value, "&gt;=".  Allows overriding "&gt;=" with "&gt;"</param>
''' <param name="ErrorMaximumComparison">Default value, "&lt;=".  Allows overriding "&lt;=" with "&lt;"</param>
''' <param name="WarningMinimumComparison">Default value, "&gt;=".  Allows overriding "&gt;=" with "&gt;"</param>
''' <param name="WarningMaximumComparison">Default value, "&lt;=".  Allows overriding "&lt;=" with "&lt;"</param>
Public Sub AcceptableRange(ErrorMinimumValue As Double, ErrorMaximumValue As Double, WarningMinimumValue As Double, WarningMaximumValue As Double, Optional ErrorMinimumComparison As String = ">=", Optional ErrorMaximumComparison As String = "<=", Optional WarningMinimumComparison As String = ">=", Optional WarningMaximumComparison As String = "<=", Optional ClearErrors As Boolean = True)
' The warning minimum is checked only when this error test does not trip. Only ">=" and ">" can
' take the error branch; any other ErrorMinimumComparison goes straight to the warning check.
If (ErrorMinimumComparison = ">=" AndAlso Value < ErrorMinimumValue) OrElse (ErrorMinimumComparison = ">" AndAlso Not Value > ErrorMinimumValue) Then
    ValueMeets(ErrorMinimumComparison, ErrorMinimumValue, $"The value specified ({DisplayUnitParent()}) Must be {ErrorMinimumComparison} {Unit(ErrorMinimumValue)}", ClearErrors)
Else
    ValueMeets(WarningMinimumComparison, WarningMinimumValue, $"The value specified ({DisplayUnitParent()}) would typically be {WarningMinimumComparison} {Unit(WarningMinimumValue)}.  This won't prevent you from proceeding, but please confirm that the value entered is as intended.", ClearErrors, True)
End If
' Same pattern for the maximum, with ClearErrors False so messages from the minimum check are
' kept.
If (ErrorMaximumComparison = "<=" AndAlso Value > ErrorMaximumValue) OrElse (ErrorMaximumComparison = "<" AndAlso Not Value < ErrorMaximumValue) Then
    ValueMeets(ErrorMaximumComparison, ErrorMaximumValue, $"The value specified ({DisplayUnitParent()}) Must be {ErrorMaximumComparison} {Unit(ErrorMaximumValue)}", False)
Else
    ValueMeets(WarningMaximumComparison, WarningMaximumValue, $"The value specified ({DisplayUnitParent()}) Would typically be {WarningMaximumComparison} {Unit(WarningMaximumValue)}.  This won't prevent you from proceeding, but please confirm that the value entered is as intended.", False, True)
End If
End Sub

''' <summary>
''' These work on Value as stored in this unit, with no conversion. SquareRoot of a negative Value
''' gives NaN.
''' </summary>
Public Function Squared() As Double
Return Value ^ 2
End Function

Public Function Cubed() As Double
Return Value ^ 3
End Function

Public Function SquareRoot() As Double
Return Value ^ 0.5
End Function

Public Function ToPower(Power As Double) As Double
Return Value ^ Power
End Function

''' <summary>
''' Changes Value in place and assumes addValue is in this unit.
''' </summary>
Public Sub Add(addValue As Double)
Value = Value + addValue
End Sub

Public Sub Subtract(subValue As Double)
Value = Value - subValue
End Sub

''' <summary>
''' Returns the Value with units in DisplayUnit Value and units.  For boolean ParentUnits, returns True rather than 1 when showing False rather than 0.  
''' </summary>
''' <returns></returns>
Public Overrides Function ToString() As String
' ParentUnit?. tolerates a missing parent: the Boolean branch is skipped and the prefix is empty.
If ParentUnit?.UnitName = "Boolean" Then
    Return Value.IsNotZero.ToString
Else
    Dim valuePrefix As String = If(ParentUnit?.ValuePrefix, "")
    ' With a blank Symbol, TrimEnd removes the lone space, so no trailing space is left.
    Dim valueSymbol As String = $" {Symbol}".TrimEnd()
    ' Formats Value as stored in this unit with FormatNumberReports. No conversion to the display
    ' unit is done here.
    Return $"{valuePrefix}{Format(Value, FormatNumberReports)}{valueSymbol}"
End If
End Function

Public Function IsNotZero() As Boolean
Return Not Value.IsZero(0.0001)
End Function

''' <summary>
''' Compares self against input value, using the input Tolerance value (0.05 for 5%, 0.005 for 0.5% deviation, etc)
''' </summary>
''' <param name="equalValue"></param>
''' <param name="Tolerance">Default is 0.01, (1% deviation).  When comparing 0.995 to '1', IsEqual returns TRUE.  For comparing 0.98 to 1, specify Tolerance of 0.05 of higher.</param>
''' <returns></returns>
Public Function IsEqual(equalValue As Double, Optional Tolerance As Double = 0.01) As Boolean
Return Value.IsEqual(equalValue, Tolerance)
End Function

''' <summary>
''' Compares self against input value, using the input Tolerance value (0.05 for 5%, 0.005 for 0.5% deviation, etc)
''' </summary>
''' <param name="compareValue"></param>
''' <param name="Tolerance">Default is 0.01, (1% deviation).  When comparing 0.995 to '1', IsEqual returns TRUE.  For comparing 0.98 to 1, specify Tolerance of 0.05 of higher.</param>
''' <returns></returns>
Public Function IsEqual(compareValue As CommonUnit, Optional Tolerance As Double = 0.01) As Boolean
Return Value.IsEqual(compareValue.Value, Tolerance)
End Function

''' <summary>
''' Compares self against input value, using the input Tolerance value (0.05 for 5%, 0.005 for 0.5% deviation, etc)
''' </summary>
''' <param name="compareValue"></param>
''' <param name="Tolerance">Default is 0.01, (1% deviation).  When comparing 0.995 to '1', IsEqual returns TRUE.  For comparing 0.98 to 1, specify Tolerance of 0.05 of higher.</param>
''' <returns></returns>
Public Function IsNotEqual(compareValue As CommonUnit, Optional Tolerance As Double = 0.01) As Boolean
Return Value.IsNotEqual(compareValue.Value, Tolerance)
End Function

#Region "Operators"
''' <summary>
''' Because this is a widening conversion, a CommonUnit converts implicitly wherever a Double is
''' expected. The number is in this unit, not the base unit, and a Nothing operand throws.
''' </summary>
Public Shared Widening Operator CType(p1 As CommonUnit) As Double
Return p1.Value
End Operator

''' <summary>
''' Uses Double.ToString, not the ToString override, so there is no prefix, symbol or report format.
''' </summary>
Public Shared Widening Operator CType(p1 As CommonUnit) As String
Return p1.Value.ToString
End Operator

Public Shared Widening Operator CType(p1 As CommonUnit) As Boolean
Return p1.Value.IsNotEqual(0R, 0.01)
End Operator

''' <summary>
''' Every operator returns a plain Double, so the result carries no unit. Operands are combined as
''' stored, with no conversion between units, and Nothing operands throw.
''' </summary>
Public Shared Operator +(c1 As CommonUnit) As Double
Return c1.Value
End Operator

Public Shared Operator +(c1 As CommonUnit, d1 As Double) As Double
Return c1.Value + d1
End Operator

Public Shared Operator +(d1 As Double, c1 As CommonUnit) As Double
Return d1 + c1.Value
End Operator

Public Shared Operator +(c1 As CommonUnit, p1 As Parameter) As Double
Return c1.Value + p1.Value
End Operator

Public Shared Operator +(p1 As Parameter, c1 As CommonUnit) As Double
Return p1.Value + c1.Value
End Operator

Public Shared Operator +(c1 As CommonUnit, c2 As CommonUnit) As Double
Return c1.Value + c2.Value
End Operator

Public Shared Operator -(c1 As CommonUnit) As Double
Return -c1.Value
End Operator

Public Shared Operator -(c1 As CommonUnit, d1 As Double) As Double
Return c1.Value - d1
End Operator

Public Shared Operator -(d1 As Double, c1 As CommonUnit) As Double
Return d1 - c1.Value
End Operator

Public Shared Operator -(c1 As CommonUnit, p1 As Parameter) As Double
Return c1.Value - p1.Value
End Operator

Public Shared Operator -(p1 As Parameter, c1 As CommonUnit) As Double
Return p1.Value - c1.Value
End Operator

Public Shared Operator -(c1 As CommonUnit, c2 As CommonUnit) As Double
Return c1.Value - c2.Value
End Operator

Public Shared Operator *(c1 As CommonUnit, d1 As Double) As Double
Return c1.Value * d1
End Operator

Public Shared Operator *(d1 As Double, c1 As CommonUnit) As Double
Return d1 * c1.Value
End Operator

Public Shared Operator *(c1 As CommonUnit, p1 As Parameter) As Double
Return c1.Value * p1.Value
End Operator

Public Shared Operator *(p1 As Parameter, c1 As CommonUnit) As Double
Return p1.Value * c1.Value
End Operator

Public Shared Operator *(c1 As CommonUnit, c2 As CommonUnit) As Double
Return c1.Value * c2.Value
End Operator

Public Shared Operator /(c1 As CommonUnit, d1 As Double) As Double
Return c1.Value / d1
End Operator

Public Shared Operator /(d1 As Double, c1 As CommonUnit) As Double
Return d1 / c1.Value
End Operator

Public Shared Operator /(c1 As CommonUnit, p1 As Parameter) As Double
Return c1.Value / p1.Value
End Operator

Public Shared Operator /(p1 As Parameter, c1 As CommonUnit) As Double
Return p1.Value / c1.Value
End Operator

Public Shared Operator /(c1 As CommonUnit, c2 As CommonUnit) As Double
Return c1.Value / c2.Value
End Operator

Public Shared Operator ^(c1 As CommonUnit, d1 As Double) As Double
Return c1.Value ^ d1
End Operator

Public Shared Operator ^(d1 As Double, c1 As CommonUnit) As Double
Return d1 ^ c1.Value
End Operator

Public Shared Operator ^(c1 As CommonUnit, p1 As Parameter) As Double
Return c1.Value ^ p1.Value
End Operator

Public Shared Operator ^(p1 As Parameter, c1 As CommonUnit) As Double
Return p1.Value ^ c1.Value
End Operator

Public Shared Operator ^(c1 As CommonUnit, c2 As CommonUnit) As Double
Return c1.Value ^ c2.Value
End Operator

Public Shared Operator <(c1 As CommonUnit, d1 As Double) As Boolean
Return c1.Value < d1
End Operator

Public Shared Operator <(d1 As Double, c1 As CommonUnit) As Boolean
Return d1 < c1.Value
End Operator

Public Shared Operator <(c1 As CommonUnit, p1 As Parameter) As Boolean
Return c1.Value < p1.Value
End Operator

Public Shared Operator <(p1 As Parameter, c1 As CommonUnit) As Boolean
Return p1.Value < c1.Value
End Operator

Public Shared Operator <(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return c1.Value < c2.Value
End Operator

Public Shared Operator <=(c1 As CommonUnit, d1 As Double) As Boolean
Return c1.Value <= d1
End Operator

Public Shared Operator <=(d1 As Double, c1 As CommonUnit) As Boolean
Return d1 <= c1.Value
End Operator

Public Shared Operator <=(c1 As CommonUnit, p1 As Parameter) As Boolean
Return c1.Value <= p1.Value
End Operator

Public Shared Operator <=(p1 As Parameter, c1 As CommonUnit) As Boolean
Return p1.Value <= c1.Value
End Operator

Public Shared Operator <=(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return c1.Value <= c2.Value
End Operator

''' <summary>
''' = compares exactly, unlike IsEqual with its 1% default tolerance.
''' </summary>
Public Shared Operator =(c1 As CommonUnit, d1 As Double) As Boolean
Return c1.Value = d1
End Operator

Public Shared Operator =(d1 As Double, c1 As CommonUnit) As Boolean
Return d1 = c1.Value
End Operator

Public Shared Operator =(c1 As CommonUnit, p1 As Parameter) As Boolean
Return c1.Value = p1.Value
End Operator

Public Shared Operator =(p1 As Parameter, c1 As CommonUnit) As Boolean
Return p1.Value = c1.Value
End Operator

Public Shared Operator =(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return c1.Value = c2.Value
End Operator

Public Shared Operator >(c1 As CommonUnit, d1 As Double) As Boolean
Return c1.Value > d1
End Operator

Public Shared Operator >(d1 As Double, c1 As CommonUnit) As Boolean
Return d1 > c1.Value
End Operator

Public Shared Operator >(c1 As CommonUnit, p1 As Parameter) As Boolean
Return c1.Value > p1.Value
End Operator

Public Shared Operator >(p1 As Parameter, c1 As CommonUnit) As Boolean
Return p1.Value > c1.Value
End Operator

Public Shared Operator >(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return c1.Value > c2.Value
End Operator

Public Shared Operator >=(c1 As CommonUnit, d1 As Double) As Boolean
Return c1.Value >= d1
End Operator

Public Shared Operator >=(d1 As Double, c1 As CommonUnit) As Boolean
Return d1 >= c1.Value
End Operator

Public Shared Operator >=(c1 As CommonUnit, p1 As Parameter) As Boolean
Return c1.Value >= p1.Value
End Operator

Public Shared Operator >=(p1 As Parameter, c1 As CommonUnit) As Boolean
Return p1.Value >= c1.Value
End Operator

Public Shared Operator >=(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return c1.Value >= c2.Value
End Operator

''' <summary>
''' &lt;&gt; is defined as Not =, so it is also exact, and NaN on either side makes it True.
''' </summary>
Public Shared Operator <>(c1 As CommonUnit, d1 As Double) As Boolean
Return Not c1.Value = d1
End Operator

Public Shared Operator <>(d1 As Double, c1 As CommonUnit) As Boolean
Return Not d1 = c1.Value
End Operator

Public Shared Operator <>(c1 As CommonUnit, p1 As Parameter) As Boolean
Return Not c1.Value = p1.Value
End Operator

Public Shared Operator <>(p1 As Parameter, c1 As CommonUnit) As Boolean
Return Not p1.Value = c1.Value
End Operator

Public Shared Operator <>(c1 As CommonUnit, c2 As CommonUnit) As Boolean
Return Not c1.Value = c2.Value
End Operator

#End Region

End Class
