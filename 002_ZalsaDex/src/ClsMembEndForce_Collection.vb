''' <summary>
''' Holds member end force records, each keyed by member number, end, load number and iteration, and
''' each carrying three forces and three moments. GetForce and GetForces scan the list in order and
''' use the first record that matches all four keys. Add_All_Iterations takes the sorted distinct
''' load and member numbers, sums every iteration for ends 1 and 2 through SumIterations, and
''' relabels each sum with one new load number. Clone and MembEndForces_by_LoadNum fill their
''' results with each record's Clone, while the merging Add and SetLoadNum change the records they
''' are given.
''' </summary>
<Serializable()> Public Class ClsMembEndForce_Collection
    Inherits ParentCollection(Of ClsMembEndForce)

    Public Function Clone() As ClsMembEndForce_Collection
        Dim membendforces As New ClsMembEndForce_Collection
        For Each membendforce In Me
            membendforces.Add(membendforce.Clone)
        Next
        Return membendforces.With
    End Function

    Public Overloads Sub Add(MembEndForces As ClsMembEndForce_Collection, Optional LoadNum As Integer = 0)
        For Each membEndForce In MembEndForces
            ' A LoadNum of 0 keeps each incoming record's own load number; any other value
            ' overwrites it on the incoming record before that record is added uncloned.
            If LoadNum <> 0 Then membEndForce.LoadNum = LoadNum
            MyBase.Add(membEndForce)
        Next
    End Sub

    Public Function MembEndForces_by_LoadNum(LoadNum As Integer) As ClsMembEndForce_Collection
        Dim forces As New ClsMembEndForce_Collection
        For Each force In Me
            With force
                ' Matches are added as clones, not as the stored objects.
                If .LoadNum = LoadNum Then forces.Add(force.Clone)
            End With
        Next
        Return forces
    End Function

    Sub AddAllForces(MembNum As Integer, StartOrEnd As Integer, LoadNum As Integer,
                  Fx As Double, Fy As Double, Fz As Double,
                  Mx As Double, My As Double, Mz As Double,
                    Optional Iteration As Integer = 0)
        Dim memberendforce As New ClsMembEndForce
        With memberendforce
            .SetAllForces(MembNum, StartOrEnd, LoadNum, Fx, Fy, Fz, Mx, My, Mz, Iteration, Nothing)
        End With
        MyBase.Add(memberendforce)
    End Sub

    ''' <summary>
    ''' ForceType 1 to 6 selects Fx, Fy, Fz, Mx, My or Mz; any other ForceType, or no matching
    ''' record, returns 0, so a missing record reads the same as a zero force.
    ''' </summary>
    Function GetForce(MembNum As Integer, StartOrEnd As Integer, ForceType As Integer, LoadNum As Integer, Optional Iteration As Integer = 0) As Double
        For i = 0 To Me.Count - 1
            Dim x As ClsMembEndForce = Me(i)
            With x
                ' The first record matching all four keys wins, and later duplicates are never
                ' read.
                If MembNum = .MembNum _
                   And StartOrEnd = .StartOrEnd _
                   And LoadNum = .LoadNum _
                   And Iteration = .Iteration _
                Then
                    Select Case ForceType
                        Case 1 : Return .Fx
                        Case 2 : Return .Fy
                        Case 3 : Return .Fz
                        Case 4 : Return .Mx
                        Case 5 : Return .My
                        Case 6 : Return .Mz
                    End Select
                    Return 0
                End If
            End With
        Next
        Return 0
    End Function

    Function GetForces(MembNum As Integer, StartOrEnd As Integer, LoadNum As Integer, Optional Iteration As Integer = 0) As ClsMembEndForce
        For i = 0 To Me.Count - 1
            Dim x As ClsMembEndForce = Me(i)
            With x
                If MembNum = .MembNum _
                   And StartOrEnd = .StartOrEnd _
                   And LoadNum = .LoadNum _
                   And Iteration = .Iteration _
                Then
                    Return x
                End If
            End With
        Next
        ' With no match, a new record is returned instead of Nothing, so callers cannot test the
        ' result for Nothing.
        Return New ClsMembEndForce
    End Function

    Private Function SumIterations(MembNum As Integer, StartOrEnd As Integer,
                                   LoadNum As Integer) As ClsMembEndForce
        Dim forces As New ClsMembEndForce
        For i = 0 To Count - 1
            Dim SingleForces As ClsMembEndForce = Item(i)
            With SingleForces
                ' Iteration is left out of the match on purpose, so every iteration of this member
                ' end and load is added into one record.
                If MembNum = .MembNum _
                   And StartOrEnd = .StartOrEnd _
                   And LoadNum = .LoadNum _
                Then
                    forces.Add_To(SingleForces)
                End If
            End With
        Next
        Return forces
    End Function

    Private Function List_Unique_LoadNums() As List(Of Double)
        Dim uniqueLoadNums As New List(Of Double)
        For Each EndF In Me
            List_Add_Unique_Object(uniqueLoadNums, CDbl(EndF.LoadNum))
        Next
        ' The ascending sort fixes the output order of Add_All_Iterations: load first, then
        ' member, then end.
        uniqueLoadNums.Sort()
        Return uniqueLoadNums
    End Function

    Private Function List_Unique_MembNums() As List(Of Double)
        Dim uniqueMembNums As New List(Of Double)
        For Each EndF In Me
            List_Add_Unique_Object(uniqueMembNums, CDbl(EndF.MembNum))
        Next
        uniqueMembNums.Sort()
        Return uniqueMembNums
    End Function

    Function Max_Iterations() As Integer
        ' An empty collection gives 0.
        Return Me.MaxOrDefault(Function(x) x.Iteration, 0)
    End Function

    Function Add_All_Iterations(NewLoadNum As Integer) As ClsMembEndForce_Collection
        ' For example, loads {1, 3} and members {5, 7} give 2 × 2 × 2 = 8 summed records, starting
        ' load 1, member 5, end 1. A combination is still produced when no stored record matches
        ' it.
        Dim loadNums = List_Unique_LoadNums()
        Dim membNums = List_Unique_MembNums()
        Dim returnEndF As New ClsMembEndForce_Collection
        For l = 0 To loadNums.Count - 1
            Dim loadNum = CType(loadNums(l), Integer)
            For m = 0 To membNums.Count - 1
                Dim membNum = CType(membNums(m), Integer)
                For Startendi = 1 To 2
                    Dim endforce = SumIterations(membNum, Startendi, loadNum)
                    ' The source load number is replaced, so sums from different loads for the
                    ' same member end come out as separate records that share NewLoadNum.
                    endforce.LoadNum = NewLoadNum
                    returnEndF.Add(endforce)
                Next
            Next
        Next
        Return returnEndF
    End Function

    Sub ConsoleWriteline(Optional LoadNum As Integer = -1, Optional MembNum As Integer = -1)
        For Each forces In Me
            With forces
                ' A value of -1 for either argument turns that filter off.
                If (LoadNum = -1 OrElse forces.LoadNum = LoadNum) _
                        AndAlso (MembNum = -1 OrElse MembNum = .MembNum) Then

                    ' Forces are divided by 1000 and moments by 12000 before they are formatted.
                    Dim message As String = " Fx=" & Unit.Force.Kip_KN.SendStrToForm(.Fx / 1000, True, False)
                    message &= " Fy=" & Unit.Force.Kip_KN.SendStrToForm(.Fy / 1000, True, False)
                    message &= " Fz=" & Unit.Force.Kip_KN.SendStrToForm(.Fz / 1000, True, False)
                    message &= " Mx=" & Unit.Moment.Kft_KNm.SendStrToForm(.Mx / 12000, True, False)
                    message &= " My=" & Unit.Moment.Kft_KNm.SendStrToForm(.My / 12000, True, False)
                    message &= " Mz=" & Unit.Moment.Kft_KNm.SendStrToForm(.Mz / 12000, True, False)

                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Overwrites the load number of every stored record in place.
    ''' </summary>
    Public Sub SetLoadNum(LoadNum As Integer)
        For Each force In Me
            force.LoadNum = LoadNum
        Next
    End Sub

End Class
