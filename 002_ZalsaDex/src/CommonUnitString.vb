''' <summary>
''' Specialises the unit wrapper for String entries so an instance can be joined with + or &amp; and
''' compared with strings, Entry(Of String) values or other instances. Each operator reads Value
''' through the parent and returns a plain String or Boolean.
''' </summary>
<Serializable>
Public Class CommonUnitString
    Inherits CommonUnitBase(Of String)
    Sub New()
        MyBase.New()
    End Sub
    Sub New(_parentEntry As Entry(Of String), Optional _Symbol As String = "")
        Me.New
        Me.ParentUnit = _parentEntry
        Me.Symbol = _Symbol
    End Sub
    Public Overrides Function ValueFormated() As String
        ' Returns the text as is, skipping the base numeric pattern; unlike ToString, this yields
        ' Nothing rather than throwing when Value is Nothing.
        Return Value
    End Function
    Overrides Function ToString() As String
        Return Value.ToString
    End Function

    Public Overloads Shared Widening Operator CType(c1 As CommonUnitString) As String
        Return c1.Value.ToString
    End Operator
    ''' <summary>
    ''' Concatenation yields a new String, not a wrapper, so the parent entry is left unchanged.
    ''' </summary>
    Public Overloads Shared Operator +(c1 As CommonUnitString, s1 As String) As String
        Return c1.Value + s1
    End Operator
    Public Overloads Shared Operator +(s1 As String, c1 As CommonUnitString) As String
        Return s1 + c1.Value
    End Operator
    Public Overloads Shared Operator &(c1 As CommonUnitString, s1 As String) As String
        Return c1.Value & s1
    End Operator
    Public Overloads Shared Operator &(s1 As String, c1 As CommonUnitString) As String
        Return s1 & c1.Value
    End Operator
    ''' <summary>
    ''' Uses VB string equality, which treats Nothing and an empty string as equal and follows
    ''' Option Compare; ConversionGet applies to c1 but not to an Entry operand.
    ''' </summary>
    Public Overloads Shared Operator =(c1 As CommonUnitString, b1 As String) As Boolean
        Return c1.Value = b1
    End Operator
    Public Overloads Shared Operator =(b1 As String, c1 As CommonUnitString) As Boolean
        Return b1 = c1.Value
    End Operator
    Public Overloads Shared Operator =(c1 As CommonUnitString, e1 As Entry(Of String)) As Boolean
        Return c1.Value = e1.Value
    End Operator
    Public Overloads Shared Operator =(e1 As Entry(Of String), c1 As CommonUnitString) As Boolean
        Return e1.Value = c1.Value
    End Operator
    Public Overloads Shared Operator =(c1 As CommonUnitString, c2 As CommonUnitString) As Boolean
        Return c1.Value = c2.Value
    End Operator
    Public Overloads Shared Operator <>(c1 As CommonUnitString, b1 As String) As Boolean
        Return c1.Value <> b1
    End Operator
    Public Overloads Shared Operator <>(b1 As String, c1 As CommonUnitString) As Boolean
        Return b1 <> c1.Value
    End Operator
    Public Overloads Shared Operator <>(c1 As CommonUnitString, e1 As Entry(Of String)) As Boolean
        Return c1.Value <> e1.Value
    End Operator
    Public Overloads Shared Operator <>(e1 As Entry(Of String), c1 As CommonUnitString) As Boolean
        Return e1.Value <> c1.Value
    End Operator
    Public Overloads Shared Operator <>(c1 As CommonUnitString, c2 As CommonUnitString) As Boolean
        Return c1.Value <> c2.Value
    End Operator
End Class
