''' <summary>
''' Holds one named check result: a variable name with ≥, ≤ and • rewritten to ASCII, paired with an
''' untyped value.
''' </summary>
<Serializable()>
Public Class ClsCheckOutput

#Region "Constructors"

    Public Sub New()

    End Sub

    Public Sub New(ByVal _Variable As String, ByVal _Value As Object)
        ' Only this constructor cleans the name; assigning Variable directly keeps the symbols
        ' unchanged.
        Me.Variable = Clean(_Variable)
        Me.Value = _Value
    End Sub

    ''' <summary>
    ''' Maps ≥, ≤ and • to ASCII forms. A Nothing name throws here.
    ''' </summary>
    Private Function Clean(ByVal _Variable As String) As String
        _Variable = _Variable.Replace("≥", ">=")
        _Variable = _Variable.Replace("≤", "<=")
        _Variable = _Variable.Replace("•", "*")
        Return _Variable
    End Function

#End Region


#Region "Properties"

    Public Property Variable As String

    Public Property Value As Object

#End Region

End Class
