''' <summary>
''' Records the guy tension and actual length for each guy set, DM number and load number, keeping
''' every iteration of each. The collection numbers the iterations itself when entries are added,
''' and it returns the latest one by its number rather than by its position in the list.
''' </summary>
<Serializable>
Public Class ClsGuyTension
    Public Property GuySetNum As Integer
    Public Property DMNum As Integer
    Public Property LoadNum As Integer
    Public Property Iteration As Integer
    Public Property Tension As Double

    Private _ActualLength As Double
    Public Property ActualLength As Double
        Get
            Return _ActualLength
        End Get
        Set(value As Double)
            _ActualLength = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(_GuySetNum As Integer, _DMNum As Integer, _LoadNum As Integer, _Iteration As Integer, _Tension As Double, _ActualLength As Double)
        GuySetNum = _GuySetNum
        DMNum = _DMNum
        LoadNum = _LoadNum
        Iteration = _Iteration
        Tension = _Tension
        ActualLength = _ActualLength    '2023.06.06: new field
    End Sub
End Class

<Serializable>
Public Class ClsGuyTension_Collection
    Inherits List(Of ClsGuyTension)

    ''' <summary>
    ''' The iteration is one more than the highest already stored for the same set, DM and load key.
    ''' For example, existing iterations 1 and 2 give 3, and the first entry for a key gets 1.
    ''' </summary>
    Public Overloads Sub Add(GuySetNum As Integer, DMNum As Integer, LoadNum As Integer, Tens As Double, ActLen As Double)
        Dim Iteration As Integer
        Dim Instance As ClsGuyTension

        Iteration = MaxIterations(GuySetNum, DMNum, LoadNum) + 1
        Instance = New ClsGuyTension(GuySetNum, DMNum, LoadNum, Iteration, Tens, ActLen)
        MyBase.Add(Instance)
    End Sub

    ''' <summary>
    ''' The search matches on the highest iteration number, not on list order, and it returns
    ''' Nothing when no entry has that key.
    ''' </summary>
    Public Function LastIteration(GuySetNum As Integer, DM_Num As Integer, LoadNum As Integer) As ClsGuyTension
        Dim Iteration As Integer           '2019 02 27: Edited to remedy issue when guy tension was based not on order added but number calculated
        Dim Instance As ClsGuyTension

        Iteration = MaxIterations(GuySetNum, DM_Num, LoadNum)
        For i = 0 To Count - 1
            Instance = Item(i)
            With Instance
                If .LoadNum = LoadNum And .DMNum = DM_Num And .Iteration = Iteration And .GuySetNum = GuySetNum Then Return Instance
            End With
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' This is a linear scan over all entries that returns 0 when nothing matches the key.
    ''' </summary>
    Private Function MaxIterations(GuySetNum As Integer, DMNum As Integer, LoadNum As Integer) As Integer
        Dim Iteration As Integer
        Dim Instance As ClsGuyTension

        Iteration = 0
        For i = 0 To Count - 1
            Instance = Item(i)
            With Instance
                If (.GuySetNum = GuySetNum) And (.DMNum = DMNum) And (.LoadNum = LoadNum) Then
                    If .Iteration > Iteration Then Iteration = .Iteration
                End If
            End With
        Next
        Return Iteration

    End Function

End Class
