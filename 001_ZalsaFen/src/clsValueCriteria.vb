' Tests a number against either one comparison or two comparisons that bound a range, and formats
' the test as a display string ending in a |Green or |Red marker. Criteria and LimitingValue hold
' the single or lower condition, and Criteria1 and LimitingValue1 hold the upper one. CriteriaMet
' requires both sides whenever Criteria1 is set, and delegates each side to SelectCriteriaMet.
' Apart from strict < and >, the comparisons pass a 0.01 tolerance. Two special criteria strings
' read the building's least horizontal dimension and height from ASCE.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits.Unit.Dynamic
<Serializable()>
Public Class ClsValueCriteria
    Private Property LimitingValue As Double
    Private Property Criteria As String
    Private Property LimitingValue1 As Double
    Private Property Criteria1 As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Setting Criteria1 to Nothing puts the object in single-limit mode for both CriteriaMet and
    ''' Result.
    ''' </summary>
    Public Sub New(_Criteria As String, _LimitingValue As Double)
        LimitingValue = _LimitingValue
        Criteria = _Criteria
        Criteria1 = Nothing
    End Sub

    ''' <summary>
    ''' Creates the criteria depending upon the lower and upper limit
    ''' </summary>
    ''' <param name="_LowerCriteria"></param>
    ''' <param name="_LowerLimit"></param>
    ''' <param name="_UpperCriteria"></param>
    ''' <param name="_UpperLimit"></param>
    ''' <remarks></remarks>
    Public Sub New(_LowerCriteria As String, _LowerLimit As Double, _UpperCriteria As String, _UpperLimit As Double)
        ' The pair is ordered so that LimitingValue is the smaller limit: New("<=", 20, ">", 5)
        ' becomes Criteria ">" at 5 and Criteria1 "<=" at 20, so a value of 12 passes both. If the
        ' limits are within 0.01 of each other, nothing is assigned, both criteria stay Nothing,
        ' and SelectCriteriaMet falls to Case Else and returns False for every value.
        If Not _LowerLimit.IsEqual(_UpperLimit, 0.01) Then
            If _LowerLimit < _UpperLimit Then
                LimitingValue = _LowerLimit
                LimitingValue1 = _UpperLimit
                Criteria = _LowerCriteria
                Criteria1 = _UpperCriteria
            Else
                LimitingValue1 = _LowerLimit
                LimitingValue = _UpperLimit
                Criteria1 = _LowerCriteria
                Criteria = _UpperCriteria
            End If
        End If

        ' A range counts only when one side is a > form and the other a < form; the aliases "=<"
        ' and "=>" are not recognised by this check.
        Dim ranges As Boolean
        Select Case Criteria
            Case ">", ">="
                Select Case Criteria1
                    Case "<", "<="
                        ranges = True
                    Case Else
                        ranges = False
                End Select
            Case "<", "<="
                Select Case Criteria1
                    Case ">", ">="
                        ranges = True
                    Case Else
                        ranges = False
                End Select
            Case Else
                ranges = False
        End Select
        ' The message appears only for master users; the object is constructed either way.
        If Not ranges AndAlso Valretro_ApplicationInfo.IsValretroMasterUser Then
            ZalsaDex.ValretroBox.Show("Error in clsValueCriteria.New: the upper and lower limit are the same value. ")
        End If
    End Sub

    Public Function CriteriaMet(Value As Double) As Boolean
        If Criteria1 Is Nothing Then
            Return SelectCriteriaMet(Value, False)
        Else
            ' Because And does not short-circuit, both sides are always evaluated.
            Return SelectCriteriaMet(Value, False) And SelectCriteriaMet(Value, True)
        End If
    End Function

    Private Function SelectCriteriaMet(value As Double, UseCriteria1 As Boolean) As Boolean
        Dim criteriaLocal, limitingValueLocal As String

        If UseCriteria1 Then
            criteriaLocal = Criteria1
            limitingValueLocal = CStr(LimitingValue1)
        Else
            criteriaLocal = Criteria
            limitingValueLocal = CStr(LimitingValue)
        End If

        Select Case criteriaLocal
            Case "<"
                Return value < CDbl(limitingValueLocal)
            Case "<=", "=<"
                Return value.IsLessThanOrEqual(CDbl(limitingValueLocal), 0.01)
            Case ">"
                Return value > CDbl(limitingValueLocal)
            Case ">=", "=>"
                Return value.IsGreaterThanOrEqual(CDbl(limitingValueLocal), 0.01)
            Case "<>", "><"
                Return value.IsNotEqual(CDbl(limitingValueLocal), 0.01)
            Case "="
                Return value.IsEqual(CDbl(limitingValueLocal), 0.01)
            Case "<= Least Horizontal Dimension"
                ' When ASCE is Nothing, this criterion fails for every value.
                Return ASCE IsNot Nothing AndAlso value.IsLessThanOrEqual(ASCE.Standard.Building.Least_Hor_Dim, 0.01)
            Case "> Constant / Ht"
                If ASCE IsNot Nothing Then
                    ' A zero value passes automatically when the structure is set as Rigid.
                    If value.IsZero AndAlso ASCE.Settings.DynType = "Rigid" Then Return True
                    ' The threshold always uses LimitingValue, whichever side was selected: with
                    ' LimitingValue 1 and Ht 50 the threshold is 0.02, so 0.5 passes.
                    If value.IsGreaterThanOrEqual(LimitingValue / ASCE.Standard.Building.Ht, 0.01) Then Return True
                    Return False
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function


    ''' <summary>
    ''' All three strings are formatted up front, even in single-limit mode where limit1 goes
    ''' unused.
    ''' </summary>
    Public Function Result(parameter As String, value As Double, unitType As ClsUnit) As String
        Dim valueStr As String = unitType.SendStrToForm(value)
        Dim limit As String = unitType.SendStrToForm(LimitingValue)
        Dim limit1 As String = unitType.SendStrToForm(LimitingValue1)

        ' A Criteria1 of Nothing selects the single-limit format.
        If Criteria1 IsNot Nothing Then
            Select Case Criteria
                Case ">"
                    ' The lower limit is written first, so limits of 5 and 20 read "5 < parameter
                    ' (value) <= 20" followed by the color marker.
                    Return $"{limit} < {parameter} ({valueStr}) {Criteria1} {limit1}{ResultColor(CriteriaMet(value))}"
                Case ">="
                    Return $"{limit} <= {parameter} ({valueStr}) {Criteria1} {limit1}{ResultColor(CriteriaMet(value))}"
                Case "<"
                    Return $"{parameter} ({valueStr}) {Criteria}{limit}   AND  {parameter} ({valueStr}) {Criteria1} {limit1}{ResultColor(CriteriaMet(value))}"
                Case Else
                    ' A range whose lower operator is neither ">", ">=" nor "<" yields Nothing.
                    Return Nothing
            End Select

        Else
            Select Case Criteria
                Case "<= Least Horizontal Dimension"
                    If ASCE IsNot Nothing Then
                        ' The printed limit is replaced by the building's least horizontal
                        ' dimension in parentheses.
                        limit = $" ({unitType.SendStrToForm(ASCE.Standard.Building.Least_Hor_Dim)})"
                    End If
                    Return $"{parameter} ({valueStr}) {Criteria}{limit}{ResultColor(CriteriaMet(value))}"
                Case "> Constant / Ht"
                    If value.IsZero AndAlso ASCE.Settings.DynType = "Rigid" Then
                        Return $"{parameter} ({valueStr}) > {LimitingValue.ToString}/Ht : Structure was specified as Rigid{ResultColor(CriteriaMet(value))}"
                    Else
                        ' The computed threshold LimitingValue / Ht is formatted through Hz.
                        Return $"{parameter} ({valueStr}) > {LimitingValue.ToString}/Ht ({Hz.SendStrToForm(LimitingValue / ASCE.Standard.Building.Ht)}){ResultColor(CriteriaMet(value))}"
                    End If
                Case Else
                    Return $"{parameter} ({valueStr}) {Criteria}{limit}{ResultColor(CriteriaMet(value))}"
            End Select
        End If
    End Function

    Private Function ResultColor(result As Boolean) As String
        ' The pass/fail color follows a pipe at the very end of every string that Result builds.
        Return If(result, "|Green", "|Red")
    End Function
End Class
