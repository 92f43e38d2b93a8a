''' <summary>
''' ClsActual_STS holds the actual stresses and four case ratios for one load case. WorstRatio takes
''' the largest of those ratios and can also name which case governs; Result and Controlling_Case
''' are built on it to give PASS/FAIL and the governing label. ClsActual_STS_Collection is a list of
''' these records with helpers to pre-fill blank entries, replace an entry by position, pull out the
''' Fa and Fb series in list order and combine every entry's result into one.
''' </summary>
<Serializable>
Public Class ClsActual_STS

    Public Property ElBot As Double
    Public Property Shear As Double
    Public Property Moment As Double
    Public Property Vertical As Double
    Public Property Fa As Double
    Public Property Fb As Double
    Public Property Fc As Double

    ''' <summary>
    ''' Sls equation
    ''' </summary>
    Public Property Scl_Eqn As String

    Public Property Scc As Double
    Public Property Scl As Double
    Public Property Sbl As Double


    Public Property Case1 As Double
    Public Property Case2 As Double
    Public Property Case3 As Double
    Public Property Case4 As Double

    Public Property LoadNum As Integer

    ''' <summary>
    ''' Sets every value except Case2, Scl_Eqn and LoadNum, so those keep their defaults of 0,
    ''' Nothing and 0.
    ''' </summary>
    Public Sub New(_ElBot As Double, _Shear As Double, _Moment As Double, _Vertical As Double, _fa As Double, _fb As Double, _fc As Double, _Scc As Double, _Scl As Double, _Sbl As Double, _Case1 As Double, _Case3 As Double, _Case4 As Double)
        Me.ElBot = _ElBot
        Me.Shear = _Shear
        Me.Moment = _Moment
        Me.Vertical = _Vertical
        Me.Fa = _fa
        Me.Fb = _fb
        Me.Fc = _fc
        Me.Scc = _Scc
        Me.Scl = _Scl
        Me.Sbl = _Sbl
        Me.Case1 = _Case1
        Me.Case3 = _Case3
        Me.Case4 = _Case4
    End Sub

    ''' <summary>
    ''' Zeroes every numeric field explicitly, leaving Scl_Eqn as Nothing and LoadNum as 0.
    ''' </summary>
    Public Sub New()
        ElBot = 0.0
        Shear = 0.0
        Moment = 0.0
        Vertical = 0.0
        Fa = 0.0
        Fb = 0.0
        Fc = 0.0
        Scc = 0.0
        Scl = 0.0
        Sbl = 0.0
        Case1 = 0.0
        Case2 = 0.0
        Case3 = 0.0
        Case4 = 0.0
    End Sub

    Public Function WorstRatio(Optional ByRef Controlling_Case As String = Nothing) As Double

        ' Each ratio goes through Round_Precision with 0.00001 before the maximum is taken, so the
        ' returned value and the Select Case below compare the same rounded numbers.
        Dim WR As Double = {Round_Precision(Case1, 0.00001), Round_Precision(Case2, 0.00001), Round_Precision(Case3, 0.00001), Round_Precision(Case4, 0.00001)}.Max

        ' A caller that passes Nothing gets only the number, and one that passes any string, even
        ' "", gets the governing label written back through ByRef.
        If Controlling_Case IsNot Nothing Then
            ' Select Case stops at the first match, so ties go to the earlier case; for example,
            ' Case1=0.8 with Case2=Case3=0.95 gives WR=0.95 and the label "Bending & Compressive".
            Select Case WR
                Case Round_Precision(Case1, 0.00001)
                    Controlling_Case = "Compressive"
                Case Round_Precision(Case2, 0.00001)
                    Controlling_Case = "Bending & Compressive"
                Case Round_Precision(Case3, 0.00001)
                    Controlling_Case = "Circumferential Compressive"
                Case Round_Precision(Case4, 0.00001)
                    Controlling_Case = "Bending, Comp & Circumferential"
            End Select

        End If

        Return WR
    End Function

    ''' <summary>
    ''' Builds a new instance with all sixteen properties copied, so changing the clone's numbers
    ''' leaves this one unchanged.
    ''' </summary>
    Public Function Clone() As ClsActual_STS
        Dim x As New ClsActual_STS
        With x
            .ElBot = Me.ElBot
            .Shear = Me.Shear
            .Moment = Me.Moment
            .Vertical = Me.Vertical
            .Fa = Me.Fa
            .Fb = Me.Fb
            .Fc = Me.Fc
            .Scl_Eqn = Me.Scl_Eqn
            .Scc = Me.Scc
            .Scl = Me.Scl
            .Sbl = Me.Sbl
            .Case1 = Me.Case1
            .Case2 = Me.Case2
            .Case3 = Me.Case3
            .Case4 = Me.Case4
            .LoadNum = Me.LoadNum
        End With
        Return x
    End Function


    ''' <summary>
    ''' Passes "" rather than Nothing so that WorstRatio fills in the label.
    ''' </summary>
    Public Function Controlling_Case() As String
        Dim CaseName As String = ""
        WorstRatio(CaseName)
        Return CaseName
    End Function

    Public Function Result() As String
        Dim WR As Double
        Dim Controlling_Case As String = Nothing
        WR = WorstRatio(Controlling_Case)
        ' The test is strictly greater than 1, so a worst ratio of exactly 1.0 still returns
        ' "PASS".
        If WR > 1 Then
            Return "FAIL"
        Else
            Return "PASS"
        End If
    End Function


End Class

<Serializable>
Public Class ClsActual_STS_Collection
    Inherits List(Of ClsActual_STS)

    Sub New()


    End Sub

    ''' <summary>
    ''' Replaces the whole contents with NumEntries new zeroed records; zero or a negative count
    ''' leaves the list empty.
    ''' </summary>
    Public Sub CreateBlanks(ByVal NumEntries As Integer)
        Clear()
        For i As Integer = 0 To NumEntries - 1
            Dim ClsASTS As New ClsActual_STS
            Add(ClsASTS)
        Next
    End Sub

    ''' <summary>
    ''' Overwrites an existing slot, so Index must already lie in 0..Count-1 (for example after
    ''' CreateBlanks), or List(Of T) throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub SetItem(ByVal ActStress As ClsActual_STS, ByVal Index As Integer)
        Me.Item(Index) = ActStress
    End Sub

    ''' <summary>
    ''' Returns the Fa values in list order, so index i matches Item(i); List_fb does the same for
    ''' Fb.
    ''' </summary>
    Public Function List_fa() As List(Of Double)
        Dim fa As New List(Of Double)
        For i As Integer = 0 To Count - 1
            With Me.Item(i)
                fa.Add(.Fa)
            End With
        Next
        Return fa
    End Function

    Public Function List_fb() As List(Of Double)
        Dim fb As New List(Of Double)
        For i As Integer = 0 To Count - 1
            With Me.Item(i)
                fb.Add(.Fb)
            End With
        Next
        Return fb
    End Function

    Public Function Result() As String
        ' Maps each record to its own PASS/FAIL string in list order and hands that list to
        ' ToResult to combine.
        Return Me.Select(Function(x) x.Result).ToListOfString.ToResult
    End Function


End Class
