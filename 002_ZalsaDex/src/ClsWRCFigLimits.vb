''' <summary>
''' Stores rows that pair a gamma value with lower and upper beta limits, and checks a beta against
''' the limits found for a given gamma. Check_Limits calls Find_Beta_Limits, which rebuilds three
''' parallel lists from the rows in insertion order and passes them to List_Lookup once for each
''' bound.
''' </summary>
<Serializable()>
Public Class ClsWRCFigLimits

    Property Gamma As Double = 0
    Property Beta_Lwr As Double = 0
    Property Beta_Upr As Double = 0

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Used by the collection's Add overload, so every row passes through here.
    ''' </summary>
    Public Sub New(_Gamma As Double, _Beta_Lwr As Double, _Beta_Upr As Double)
        Gamma = _Gamma
        Beta_Lwr = _Beta_Lwr
        Beta_Upr = _Beta_Upr
    End Sub

End Class

<Serializable()>
Public Class ClsWRCFigLimits_Collection
    Inherits List(Of ClsWRCFigLimits)
    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Rows are neither sorted nor checked for a duplicate gamma, so the order of Add calls is the
    ''' order List_Lookup receives.
    ''' </summary>
    Overloads Sub Add(Gamma As Double, Beta_Lwr As Double, Beta_Upr As Double)
        MyBase.Add(New ClsWRCFigLimits(Gamma, Beta_Lwr, Beta_Upr))
    End Sub

    ''' <summary>
    ''' Each bound is looked up separately against the same gamma column, and the returned object
    ''' echoes the requested gamma rather than a stored row.
    ''' </summary>
    Public Function Find_Beta_Limits(Gamma As Double) As ClsWRCFigLimits
        Dim _BetaLimits = New ClsWRCFigLimits
        With _BetaLimits
            .Gamma = Gamma
            .Beta_Lwr = List_Lookup(List_Gamma(), List_Beta_Lwr(), Gamma, False, True)
            .Beta_Upr = List_Lookup(List_Gamma(), List_Beta_Upr(), Gamma, False, True)
        End With
        Return _BetaLimits
    End Function

    ''' <summary>
    ''' Index i here matches index i of List_Beta_Lwr and List_Beta_Upr, because all three walk the
    ''' rows in the same order.
    ''' </summary>
    Private Function List_Gamma() As List(Of Double)
        Dim ColList As New List(Of Double)
        For Each item As ClsWRCFigLimits In Me : ColList.Add(item.Gamma) : Next
        Return ColList
    End Function

    Private Function List_Beta_Lwr() As List(Of Double)
        Dim ColList As New List(Of Double)
        For Each item As ClsWRCFigLimits In Me : ColList.Add(item.Beta_Lwr) : Next
        Return ColList
    End Function

    Private Function List_Beta_Upr() As List(Of Double)
        Dim ColList As New List(Of Double)
        For Each item As ClsWRCFigLimits In Me : ColList.Add(item.Beta_Upr) : Next
        Return ColList
    End Function

    ''' <summary>
    ''' Returns Nothing when beta is inside the bounds, with bounds included since both tests are
    ''' strict. The lower test runs first. For example, if the lookup gives an upper limit of 0.5,
    ''' beta 0.55 returns "Error: Beta of 0.5500 is greater than upper limit of 0.5000 shown on
    ''' Figure " followed by Fig.
    ''' </summary>
    Public Function Check_Limits(Fig As String, Gamma As Double, Beta As Double) As String
        Dim lists = Find_Beta_Limits(Gamma)
        Select Case True
            Case Beta < lists.Beta_Lwr
                Return "Error: Beta of " & Format(Beta, "0.0000") & " is less than lower limit of " & Format(lists.Beta_Lwr, "0.0000") & " shown on Figure " & Fig
            Case Beta > lists.Beta_Upr
                Return "Error: Beta of " & Format(Beta, "0.0000") & " is greater than upper limit of " & Format(lists.Beta_Upr, "0.0000") & " shown on Figure " & Fig
            Case Else
                Return Nothing
        End Select
    End Function

End Class
