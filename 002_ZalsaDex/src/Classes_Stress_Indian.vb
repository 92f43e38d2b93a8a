' Holds allowable and actual stress records for one design check. ClsAllow_Indian stores the
' allowables, and ClsActual_Indian stores one load's stresses, with its worst ratio taken as the
' larger of Case1 and Case2. A collection is sized first with CreateBlanks so that SetItem can
' overwrite entries by index. It is then read back through List_fa, List_fb and Result, which
' passes every entry's WorstRatio through the ZalsaDex.Extensions helpers.
Imports ZalsaDex.Extensions

<Serializable()> Public Class ClsAllow_Indian
    Property Allow As Double
    Property A As Double
    Property D As Double
    Property T As Double
    Property B As Double

    Sub New()

    End Sub

    Sub New(_Allow As Double, _A As Double, _D As Double, _t As Double, _B As Double)
        Me.Allow = _Allow
        Me.A = _A
        Me.D = _D
        Me.T = _t
        Me.B = _B

    End Sub

End Class

<Serializable()> Public Class ClsAllow_Indian_Collection
    Inherits Generic.List(Of ClsAllow_Indian)

End Class

<Serializable()> Public Class ClsActual_Indian

    Property ElBot As Double
    Property Shear As Double
    Property Moment As Double
    Property Vertical As Double
    Property Fa As Double
    Property Fb As Double
    Property Case1 As Double
    Property Case2 As Double
    Property LoadIndex As Integer
    Property Allow As Double

    ''' <summary>
    ''' Returns the larger of Case1 and Case2. On a tie Case1 is matched first, so two default zeros
    ''' report the Case1 label. The label is written only when the caller passes a non-Nothing
    ''' string: for example, Case1 = 0.8 and Case2 = 0.95 return 0.95 with the Desc_Case2 label.
    ''' </summary>
    Public Function WorstRatio(Optional ByRef Controlling_Case As String = Nothing) As Double
        Dim maxVal = {Case1, Case2}.Max
        Select Case maxVal
            Case Case1
                If Controlling_Case Is Nothing = False Then
                    Controlling_Case = Me.Desc_Case1
                End If
            Case Case2
                If Controlling_Case Is Nothing = False Then
                    Controlling_Case = Me.Desc_Case2
                End If
        End Select
        Return maxVal
    End Function

    Public Function Controlling_Case() As String
        ' Starting from a non-Nothing string is what lets WorstRatio write the label back.
        Dim OutStr As String = ""
        WorstRatio(OutStr)
        Return OutStr
    End Function

    Public Function Desc_Case1() As String
        Return "Combined Bending & Axial"
    End Function

    Public Function Desc_Case2() As String
        Return ""
    End Function

End Class

<Serializable()> Public Class ClsActual_Indian_Collection
    Inherits Generic.List(Of ClsActual_Indian)

    ''' <summary>
    ''' Any existing entries are discarded first, and a count of zero or less leaves the list empty.
    ''' </summary>
    Public Sub CreateBlanks(NumEntries As Integer)
        Me.Clear()
        For i = 0 To NumEntries - 1
            Dim NewStress As New ClsActual_Indian
            Me.Add(NewStress)
        Next
    End Sub

    Public Sub SetItem(ActStress As ClsActual_Indian, Index As Integer)
        Me(Index) = ActStress
    End Sub

    Public Function List_fa() As List(Of Double)
        Dim outList As New List(Of Double)
        For i = 0 To Me.Count - 1
            Dim act = Me.Item(i)
            outList.Add(act.Fa)
        Next
        Return outList
    End Function

    Public Function List_fb() As List(Of Double)
        Dim outList As New List(Of Double)
        For i = 0 To Me.Count - 1
            Dim act = Me.Item(i)
            outList.Add(act.Fb)
        Next
        Return outList
    End Function

    Public Function Result() As String
        Return Me.Select(Function(x) x.WorstRatio()).ToListOfDouble.ToResult
    End Function

End Class
