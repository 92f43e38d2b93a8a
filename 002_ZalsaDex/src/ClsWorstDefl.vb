<Serializable> Public Class ClsWorstDefl
    Public Property Location As String = "" 'Location on the model
    Public Property LoadNum As Integer = 0 'Load number 'Webplate Only
    Public Property LoadCase As String = "" 'Load case 'Webplate Only
    Public Property Max As Double = 0 'Maximum Deflection Magnitude
    Public Property Limit As Double = 0 'Deflection limit
    Public Property Ratio As Double = 0 'Defl Max / Limit
    Public Property Result As String = "" 'Pass__Fail

    Public Sub New()

    End Sub
    Public Sub New(ByVal _Location As String, ByVal _Deflection As Double, ByVal _Limit As Double, ByVal _Ratio As Double, ByVal _Result As String, ByVal _LoadNum As Integer, ByVal _LoadCase As String)
        Location = _Location        'Location on the model
        LoadNum = _LoadNum          'Load number
        LoadCase = _LoadCase        'Load case
        Max = _Deflection
        Limit = _Limit              'deflection limit
        Ratio = _Ratio              'deflection max / limit
        Result = _Result            'Pass/Fail
    End Sub
    ''' <summary>
    ''' Copies Defl over this entry and returns True when Defl is worse. A limit within 0.0001 of
    ''' zero gives no usable ratio, so Max is compared instead. An entry with LoadNum 0 is always
    ''' replaced, and on a tie the current entry stays.
    ''' </summary>
    Public Function CheckWorst(Defl As ClsWorstDefl) As Boolean
        'Determine Worst
        Dim Worst As Boolean = False
        If IsZero(Defl.Limit, 0.0001) Then
            If Defl.Max > Max Or LoadNum = 0 Then Worst = True
        Else
            If Defl.Ratio > Ratio Or LoadNum = 0 Then Worst = True
        End If

        'Replace the existing if defl is worst
        If Worst Then
            With Defl
                Location = .Location
                LoadNum = .LoadNum
                LoadCase = .LoadCase
                Max = .Max
                Limit = .Limit
                Ratio = .Ratio
                Result = .Result
            End With
            Return True
        Else
            Return False
        End If
    End Function
End Class
