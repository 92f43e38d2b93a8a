Imports ZalsaDex

''' <summary>
''' The set of limits that a value is checked against.
''' </summary>
<Serializable()>
Public Class ClsValueCriteriaCollection
    Inherits List(Of ClsValueCriteria)
    Public Shared Widening Operator CType(items As ClsValueCriteria()) As ClsValueCriteriaCollection
        Dim collection As New ClsValueCriteriaCollection
        collection.AddRange(items)
        Return collection
    End Operator
    ''' <summary>
    ''' provide the list of results that a given value meets.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <param name="evaluatedValue"></param>
    ''' <returns></returns>
    Public ReadOnly Property Results(parameter As String, evaluatedValue As Double, unitType As ClsUnit) As List(Of String)
        Get
            ' Gives one report line per criterion, in list order. Each line ends with a colour
            ' suffix, and a line may be Nothing for unsupported range operators.
            Return (From criteria As ClsValueCriteria In Me Select criteria.Result(parameter, evaluatedValue, unitType)).ToList
        End Get
    End Property

    ''' <summary>
    ''' returns true if all the criteria are met, i.e. if the value looks good.
    ''' </summary>
    ''' <param name="valueEvaluated"></param>
    ''' <returns></returns>
    Default Public ReadOnly Property CriteriaMet(valueEvaluated As Double) As Boolean
        Get
            ' True only when every criterion passes, so an empty collection passes.
            Return Me.All(Function(x) x.CriteriaMet(valueEvaluated))
        End Get
    End Property
End Class
