''' <summary>
''' Wraps a value held by a parent Entry(Of T) and gives it a symbol and display formats. Reads and
''' writes go through ConversionGet and ConversionSet, which the constructor sets to identity, so
''' ParentUnit must be assigned before Value is used.
''' </summary>
<Serializable>
Public MustInherit Class CommonUnitBase(Of T)
    Public Property Symbol As String = ""

    Property ParentUnit As Entry(Of T)


    <Extensions.NoClone>
    Property Value As T
        Set(value As T)
            ParentUnit.Value = ConversionSet(value)
        End Set
        Get
            Return ConversionGet(ParentUnit.Value)
        End Get
    End Property

    Protected Sub New()
        ' With these identity defaults, Value reads and writes the parent's value unchanged until
        ' a caller replaces the delegates.
        ConversionSet = Function(value As T) value
        ConversionGet = Function(value As T) value
    End Sub

    Property ConversionSet As ConversionDelegate
    Property ConversionGet As ConversionDelegate
    Overridable Function ValueFormated() As String
        Return Format(Value, FormatNumberReports)
    End Function

    ''' <summary>
    ''' Reports show four fixed decimals, e.g. 1234.5 becomes 1,234.5000 under a culture with comma
    ''' grouping and a dot decimal.
    ''' </summary>
    Property FormatNumberReports As String = "#,##0.0000"
    Property FormatNumberWPF As String = "#,##0.####"

    Public Function DisplayLengthParent(Optional ShowUnits As Boolean = False, Optional Units_Output As String = Nothing) As Integer
        Return ParentUnit.DisplayLength(ShowUnits, Units_Output)
    End Function

    Public Overridable Sub LineIO(Prefix As String, Optional defaultValue As T = Nothing)
        With ParentUnit
            Dim _validate As Boolean = .ValidateParent
            ' Parent validation is switched off only while the line is read or written, then set
            ' back to its earlier value.
            .ValidateParent = False
            ValretroFileIO.LineIO(Prefix, Value, defaultValue)
            .ValidateParent = _validate
        End With
    End Sub

    Public Shared Widening Operator CType(p1 As CommonUnitBase(Of T)) As String
        Return p1.Value.ToString
    End Operator
    Public Delegate Function ConversionDelegate(value As T) As T
End Class
