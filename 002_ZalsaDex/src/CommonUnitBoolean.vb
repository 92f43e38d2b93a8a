''' <summary>
''' Specialises the unit wrapper for Boolean entries and adds operators so an instance can stand in
''' Boolean expressions and conditions. It can also be compared with a Boolean, an Entry(Of Boolean)
''' or another instance. Every operator reads Value, which goes through ParentUnit and
''' ConversionGet, and returns a plain Boolean rather than a new wrapper.
''' </summary>
<Serializable>
Public Class CommonUnitBoolean : Inherits CommonUnitBase(Of Boolean)
    Sub New()
        MyBase.New()
    End Sub
    Sub New(_parentEntry As Entry(Of Boolean), Optional _Symbol As String = "")
        ' Chains to the parameterless constructor first so the identity conversion delegates exist
        ' before the parent and symbol are set.
        Me.New
        Me.ParentUnit = _parentEntry
        Me.Symbol = _Symbol
    End Sub
    ''' <summary>
    ''' Replaces the base numeric report pattern with the plain text True or False.
    ''' </summary>
    Public Overrides Function ValueFormated() As String
        Return Value.ToString
    End Function
    Overrides Function ToString() As String
        Return Value.ToString
    End Function
    ' ---------------------for this class boolean -------------------
    Public Shared Widening Operator CType(c1 As CommonUnitBoolean) As Boolean
        Return c1.Value
    End Operator
    Public Shared Widening Operator CType(c1 As CommonUnitBoolean) As String
        Return c1.Value.ToString
    End Operator
    ''' <summary>
    ''' IsTrue and IsFalse let an instance serve directly as an If or While condition.
    ''' </summary>
    Public Shared Operator IsTrue(c1 As CommonUnitBoolean) As Boolean
        Return c1.Value
    End Operator
    Public Shared Operator IsFalse(c1 As CommonUnitBoolean) As Boolean
        Return Not c1.Value
    End Operator
    Public Shared Operator Not(c1 As CommonUnitBoolean) As Boolean
        Return Not c1.Value
    End Operator
    ''' <summary>
    ''' And, Or and Xor accept a wrapper on either side or on both, so mixed expressions need no
    ''' cast; being non-short-circuit, they read both values every time.
    ''' </summary>
    Public Shared Operator And(c1 As CommonUnitBoolean, b1 As Boolean) As Boolean
        Return c1.Value And b1
    End Operator
    Public Shared Operator And(b1 As Boolean, c1 As CommonUnitBoolean) As Boolean
        Return b1 And c1.Value
    End Operator
    Public Shared Operator And(c1 As CommonUnitBoolean, c2 As CommonUnitBoolean) As Boolean
        Return c1.Value And c2.Value
    End Operator
    Public Shared Operator Or(c1 As CommonUnitBoolean, b1 As Boolean) As Boolean
        Return c1.Value Or b1
    End Operator
    Public Shared Operator Or(b1 As Boolean, c1 As CommonUnitBoolean) As Boolean
        Return b1 Or c1.Value
    End Operator
    Public Shared Operator Or(c1 As CommonUnitBoolean, c2 As CommonUnitBoolean) As Boolean
        Return c1.Value Or c2.Value
    End Operator
    Public Shared Operator Xor(c1 As CommonUnitBoolean, b1 As Boolean) As Boolean
        Return c1.Value Xor b1
    End Operator
    Public Shared Operator Xor(b1 As Boolean, c1 As CommonUnitBoolean) As Boolean
        Return b1 Xor c1.Value
    End Operator
    Public Shared Operator Xor(c1 As CommonUnitBoolean, c2 As CommonUnitBoolean) As Boolean
        Return c1.Value Xor c2.Value
    End Operator
    ''' <summary>
    ''' Equality compares unwrapped values only, so two distinct wrappers over equal values are
    ''' equal; use Is for reference identity.
    ''' </summary>
    Public Overloads Shared Operator =(c1 As CommonUnitBoolean, b1 As Boolean) As Boolean
        Return c1.Value = b1
    End Operator
    Public Overloads Shared Operator =(b1 As Boolean, c1 As CommonUnitBoolean) As Boolean
        Return b1 = c1.Value
    End Operator
    ''' <summary>
    ''' The entry side is read raw while c1 passes through ConversionGet, so with a non-identity
    ''' conversion a wrapper can differ from its own parent entry.
    ''' </summary>
    Public Overloads Shared Operator =(c1 As CommonUnitBoolean, e1 As Entry(Of Boolean)) As Boolean
        Return c1.Value = e1.Value
    End Operator
    Public Overloads Shared Operator =(e1 As Entry(Of Boolean), c1 As CommonUnitBoolean) As Boolean
        Return e1.Value = c1.Value
    End Operator
    Public Overloads Shared Operator =(c1 As CommonUnitBoolean, c2 As CommonUnitBoolean) As Boolean
        Return c1.Value = c2.Value
    End Operator
    ''' <summary>
    ''' Each &lt;&gt; mirrors the = overload with the same operand types, since VB requires the two
    ''' to be declared in pairs.
    ''' </summary>
    Public Overloads Shared Operator <>(c1 As CommonUnitBoolean, b1 As Boolean) As Boolean
        Return c1.Value <> b1
    End Operator
    Public Overloads Shared Operator <>(b1 As Boolean, c1 As CommonUnitBoolean) As Boolean
        Return b1 <> c1.Value
    End Operator
    Public Overloads Shared Operator <>(c1 As CommonUnitBoolean, e1 As Entry(Of Boolean)) As Boolean
        Return c1.Value <> e1.Value
    End Operator
    Public Overloads Shared Operator <>(e1 As Entry(Of Boolean), c1 As CommonUnitBoolean) As Boolean
        Return e1.Value <> c1.Value
    End Operator
    Public Overloads Shared Operator <>(c1 As CommonUnitBoolean, c2 As CommonUnitBoolean) As Boolean
        Return c1.Value <> c2.Value
    End Operator

End Class
