' Holds ISO 13705 stress records in the same layout as the Indian classes. ClsAllow_ISO13705
' reduces two equation results to one allowable through ASD. ClsActual_ISO13705 stores one load's
' stresses, with a worst ratio taken as the larger of Case1 and Case2. Case2 is private, so the
' ten-argument constructor is the only way to set it, while Allow, Su and A are set separately.
' Collections are sized with CreateBlanks before SetItem writes by index, and Result feeds each
' WorstRatio into the Extensions helpers.
Imports ZalsaDex.Extensions

<Serializable()> Public Class ClsAllow_ISO13705

    Property EqnH1 As Double

    Property EqnH2 As Double

    Property Rt As Double

    Property Ao As Double

    Property Ah As Double

    Property A As Double

    Property Scr As Double

    Function ASD() As Double
        ' The smaller of the two equation results governs: EqnH1 = 120 and EqnH2 = 95 give 95.
        Return Math.Min(EqnH1, EqnH2)
    End Function

End Class

<Serializable()> Public Class ClsAllow_ISO13705_Collection
    Inherits Generic.List(Of ClsAllow_ISO13705)

End Class

<Serializable()> Public Class ClsActual_ISO13705

    Property ElBot As Double

    Property Shear As Double

    Property Moment As Double

    Property Vertical As Double

    Property Fa As Double

    Property Fb As Double

    Property Case1 As Double

    ''' <summary>
    ''' An object built by the parameterless constructor keeps Case2 at zero, and that zero still
    ''' takes part in WorstRatio.
    ''' </summary>
    Private Property Case2 As Double

    Property LoadIndex As Integer

    Property Allow As Double

    Property Su As Double

    Property A As Double

    Property LoadNum As Integer

    Public Sub New()

    End Sub

    Public Sub New(_ElBot As Double, _Shear As Double, _Moment As Double, _Vertical As Double, _fa As Double, _fb As Double, _Case1 As Double, _Case2 As Double, _LoadIndex As Integer, _LoadNum As Integer)
        Me.ElBot = _ElBot
        Me.Shear = _Shear
        Me.Moment = _Moment
        Me.Vertical = _Vertical
        Me.Fa = _fa
        Me.Fb = _fb
        Me.Case1 = _Case1
        Me.Case2 = _Case2
        Me.LoadIndex = _LoadIndex
        Me.LoadNum = _LoadNum

    End Sub

    Public Function WorstRatio(Optional ByRef Controlling_Case As String = Nothing) As Double
        ' Ties resolve to Case1 because it is tested first. The label is written only when the
        ' caller supplies a non-Nothing string.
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
        Dim OutStr As String = ""
        WorstRatio(OutStr)
        Return OutStr
    End Function

    Public Function Desc_Case1() As String
        Return "Combined Bending & Axial"
    End Function

    Private Function Desc_Case2() As String
        Return ""
    End Function

End Class

<Serializable()> Public Class ClsActual_ISO13705_Collection
    Inherits Generic.List(Of ClsActual_ISO13705)

    Public Sub CreateBlanks(NumEntries As Integer)
        Me.Clear()
        For i = 0 To NumEntries - 1
            Dim NewStress As New ClsActual_ISO13705
            Me.Add(NewStress)
        Next
    End Sub

    Public Sub SetItem(ActStress As ClsActual_ISO13705, Index As Integer)
        ' The index must already exist, so CreateBlanks has to run first. An index outside 0 to
        ' Count - 1 makes the List indexer throw ArgumentOutOfRangeException.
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
