' Holds one reference text per building code edition and resolves to the text for whichever code
' the shared GetCurrent delegate reports. The conversion and the +/& operators let an entry stand
' in string expressions, always through ToString. Brackets, Superscript, Subscript, ExpandRefs and
' Replace apply string helpers to the resolved text.
Imports System.Windows

<Serializable()> Public Class RefEntry
    Public Property A05 As String
    Public Property A10 As String
    Public Property A16 As String
    Public Property A22 As String
    Public Property F17 As String
    Public Property F20 As String
    Public Property F23 As String
    Public Sub New()

    End Sub
    Public Sub New(_A05 As String, _A10 As String, _A16 As String, _A22 As String, _F17 As String, _F20 As String, _F23 As String)
        A05 = _A05
        A10 = _A10
        A16 = _A16
        A22 = _A22
        F17 = _F17
        F20 = _F20
        F23 = _F23
    End Sub
    ''' <summary>
    ''' F17, F20 and F23 stay unset here, so the Florida editions depend on the fallback in
    ''' ToString.
    ''' </summary>
    Public Sub New(_A05 As String, _A10 As String, _A16 As String, _A22 As String)
        A05 = _A05
        A10 = _A10
        A16 = _A16
        A22 = _A22
    End Sub
    ''' <summary>
    ''' Shared by every entry; whatever function is assigned decides the current code name for all
    ''' of them.
    ''' </summary>
    Public Shared Property GetCurrent As CurrentDelegate
    Public Function Brackets() As String
        Return ToString.Brackets
    End Function
    Public Function Superscript() As String
        Return ToString.Superscript
    End Function
    Public Function Subscript() As String
        Return ToString.Subscript
    End Function
    Public Function ExpandRefs() As String
        Return ToString.ExpandRefs
    End Function

    Public Function Replace(oldValue As String, newValue As String) As String
        Return ToString().Replace(oldValue, newValue)
    End Function
    Public Overrides Function ToString() As String
        ' With no delegate assigned, the ASCE 7-16 text is used.
        If GetCurrent Is Nothing Then Return A16
        Dim CCode = GetCurrent.Invoke()
        Select Case CCode
            Case "ASCE 7-05"
                Return A05
            Case "ASCE 7-10"
                Return A10
            Case "ASCE 7-16"
                Return A16
            Case "ASCE 7-22"
                Return A22
            Case "FBC 2017"
                ' Each Florida edition uses its own text unless that is blank and its ASCE base is
                ' non-empty: 2017 falls back to 7-10, 2020 to 7-16 and 2023 to 7-22.
                Return IIf(IsBlank(F17) And A10 <> "", A10, F17)
            Case "FBC 2020"
                Return IIf(IsBlank(F20) And A16 <> "", A16, F20)
            Case "FBC 2023"
                Return IIf(IsBlank(F23) And A22 <> "", A22, F23)
            ' Any unrecognised code name resolves to the ASCE 7-16 text.
            Case Else
                Return A16
        End Select
    End Function

    ''' <summary>
    ''' Widening, so an entry can be passed wherever a String is expected without an explicit cast.
    ''' </summary>
    Public Shared Widening Operator CType(r1 As RefEntry) As String
        Return r1.ToString
    End Operator
    Public Shared Operator +(r1 As RefEntry, s1 As String) As String
        Return r1.ToString + s1
    End Operator
    Public Shared Operator +(s1 As String, r1 As RefEntry) As String
        Return s1 + r1.ToString
    End Operator
    Public Shared Operator +(r1 As RefEntry, r2 As RefEntry) As String
        Return r1.ToString + r2.ToString
    End Operator
    Public Shared Operator &(s1 As String, r1 As RefEntry) As String
        Return s1 & r1.ToString
    End Operator
    Public Delegate Function CurrentDelegate() As String
End Class
