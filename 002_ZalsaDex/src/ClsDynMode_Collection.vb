' Holds the dynamic modes found for a structure and answers questions across them: near-duplicate
' frequency checks, the lowest-frequency mode, the shortest-period first mode, and a vortex
' shedding report. Vortex_Shedding_Summary reads each mode's already-computed values into parallel
' column lists, one entry per mode in list order. It then picks a worst-case row and hands the
' lists to a table builder, whose output collection it returns. The worst row index and the
' overall PASS/FAIL text go back to the caller through ByRef arguments.
Imports devDept.Eyeshot.Translators
Imports System.Windows
Imports ZalsaDex.PublicUnits

<Serializable()> Public Class ClsDynMode_Collection
    Inherits List(Of ClsDynMode)


    Function Clone() As ClsDynMode_Collection
        Dim Out As New ClsDynMode_Collection
        ' The new list holds whatever each mode's Clone returns, in the same order.
        ForEach(Sub(x) Out.Add(x.Clone()))
        Return Out
    End Function

    Sub AddMode(ModeNum As Integer, Config As ClsConfig, Frequency As Double, FrequencyOverride As Double, ByVal PhiX As List(Of Double), ByVal PhiY As List(Of Double), ByVal PhiZ As List(Of Double), Joints As ClsJoint_Collection, Members As ClsMemb_Collection, Masses As ClsMembJointLoad_Collection, RisElems As ClsRisElem_Collection, RisMasses As ClsRisMembJointLoad_Collection)
        ' The lists and collections are stored as passed; ByVal on a reference type copies only
        ' the reference, so later changes the caller makes to them show through in the mode.
        Me.Add(New ClsDynMode With {.ModeNum = ModeNum, .Config = Config, .Frequency = Frequency, .FrequencyOverride = FrequencyOverride, .PhiX = PhiX, .PhiY = PhiY, .PhiZ = PhiZ, .Joints = Joints, .Members = Members, .Masses = Masses, .RisElems = RisElems, .RisMasses = RisMasses})
    End Sub

    ''' <summary>
    ''' True when any stored mode lies within 1% of NewNF, with both bounds exclusive. Example: a
    ''' stored 2.0 Hz mode matches 2.015 Hz (ratio 1.0075) but not 2.03 Hz (ratio 1.015). An empty
    ''' collection gives False, and a stored frequency of zero makes the ratio infinite or NaN, so
    ''' that mode never matches.
    ''' </summary>
    Function MatchFreq(NewNF As Double) As Boolean
        For Each itm In Me
            Dim ModeNF = itm.Frequency
            Dim Ratio = NewNF / ModeNF
            If Ratio > 0.99 And Ratio < 1.01 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Strict less-than means the earliest mode wins a tie. An empty collection yields a new blank
    ''' mode, not Nothing.
    ''' </summary>
    Function MinFreqMode() As ClsDynMode

        If Me.Count > 0 Then
            MinFreqMode = Me(0)
            For Each Mode In Me
                If Mode.Frequency < MinFreqMode.Frequency Then MinFreqMode = Mode
            Next
        Else
            MinFreqMode = New ClsDynMode
        End If

    End Function
    ''' <summary>
    ''' Only modes numbered 1 are considered, and the shortest Period wins against a 9e99 starting
    ''' sentinel. If no mode qualifies, including when the collection is empty, a new blank mode is
    ''' returned.
    ''' </summary>
    Function MinPeriodFirstMode() As ClsDynMode
        Dim MinPeriod = 9.0E+99
        Dim MinPeriodMode As New ClsDynMode
        If Me.Count > 0 Then
            For Each Mode In Me
                If Mode.ModeNum = 1 And Mode.Period < MinPeriod Then
                    MinPeriodMode = Mode
                    MinPeriod = Mode.Period
                End If
            Next
            Return MinPeriodMode
        Else
            Return MinPeriodMode
        End If

    End Function

    ''' <summary>
    ''' MaxIndex is written only when a mode beats the running worst, so if none does it keeps the
    ''' caller's value, which then picks the starred row. Result is set whether or not show_result
    ''' adds the result column.
    ''' </summary>
    Function Vortex_Shedding_Summary(ByRef MaxIndex As Integer, Optional Show_Defl As Boolean = True, Optional Show_Worst As Boolean = True, Optional Show_Comment As Boolean = True, Optional Show_Defl_Ratio As Boolean = True, Optional Show_Scruton As Boolean = True, Optional ByVal show_result As Boolean = False, Optional ByRef Result As String = "NEUTRAL") As ClsOutput_Collection


        Dim ModeNum As New List(Of Integer)
        Dim NF As New List(Of Object)
        Dim Vcrit As New List(Of Object)
        Dim Dscr As New List(Of Object)
        Dim Defl As New List(Of Object)
        Dim Mass As New List(Of Object)
        Dim SL As New List(Of Object)
        Dim FL As New List(Of Object)
        Dim Limit As New List(Of Object)
        Dim Ratio As New List(Of Object)
        Dim WorstLetter As New List(Of String)
        Dim CommentS As New List(Of String)
        Dim Desc As New List(Of String)
        Dim NotMax As New List(Of String)

        Dim WorstDefl = 0.0
        Dim WorstLoad = 0.0

        ' These flags are computed before the loop so every row is ranked by the same rule; static
        ' load takes priority when both loads exist.
        Dim HasSL As Boolean = Me.Any(Function(item) Not item.EquivalentStaticLoad.IsZero())
        Dim HasFL As Boolean = Me.Any(Function(item) Not item.EquivalentFatigueLoad.IsZero())

        For index = 0 To Count - 1

            Dim itm = Item(index)

            With itm
                ModeNum.Add(.ModeNum)
                Desc.Add(.Config.Desc)
                NF.Add(.Frequency)
                Vcrit.Add(.Vcrit.mph.Value)
                Dscr.Add(.Scruton)
                Defl.Add(.Deflection.Inches.Value)
                Mass.Add(.ReducedMass)
                SL.Add(.EquivalentStaticLoad)
                FL.Add(.EquivalentFatigueLoad)
                ' Each row starts unmarked, and the worst row gets its star after the loop.
                NotMax.Add(" ")
                CommentS.Add(If(.Comment, ""))
                Limit.Add(.Deflection_Limit.Inches.Value)
                ' A limit that IsZero(0.01) treats as zero gives a ratio of 0 instead of a
                ' division. Example: 0.5 in over a 2 in limit gives 0.25.
                Ratio.Add(If(.Deflection_Limit.Inches.IsZero(0.01), 0.0, .Deflection.Inches / .Deflection_Limit.Inches))
                ' Worst case is ranked by the load column shown (static load, else fatigue load),
                ' and by deflection alone only when no mode has either load.
                If HasSL Then
                    ' Strict greater-than keeps the earliest mode on ties.
                    If .EquivalentStaticLoad > WorstLoad Then
                        WorstLoad = .EquivalentStaticLoad.Pounds
                        WorstDefl = .Deflection.Inches
                        MaxIndex = index
                    End If
                ElseIf HasFL Then
                    If .EquivalentFatigueLoad > WorstLoad Then
                        WorstLoad = .EquivalentFatigueLoad.Pounds
                        WorstDefl = .Deflection.Inches
                        MaxIndex = index
                    End If
                Else

                    If .Deflection.Inches > WorstDefl Then
                        WorstDefl = .Deflection.Inches.Value
                        MaxIndex = index
                    End If

                End If
                ' A mode with no Result counts as PASS, so the overall Result is FAIL only if some
                ' mode reports FAIL.
                WorstLetter.Add(If(.Result, "PASS"))

            End With

        Next

        Result = If(WorstLetter.Contains("FAIL"), "FAIL", "PASS")

        ' This step is skipped on an empty collection, where there is no row to mark.
        If NotMax.Count > 0 Then NotMax(MaxIndex) = "*"

        '-----------------------------------------
        ' Output the data in a table
        '-----------------------------------------
        Dim Data As New Reports.Add.ClsTableData(Me, 0, "Vortex Shedding Summary", Nothing, "", False, True, True)


        With Data.Cols
            .AddInteger(ModeNum, "Mode", "Num")
            .AddStrings(Desc, "Configuration", "", HorizontalAlignment.Center)
            .AddCol("Frequency", "", Unit.Dynamic.Hz, 2, 1, NF)
            .AddCol("Crit Wind", "Speed", Unit.Velocity.Mph_mPers, 2, 1, Vcrit)
            If Show_Scruton Then .AddCol("Scruton", "Number", Unit.None.Places2, 2, 1, Dscr)
            .AddCol("Reduced", "Mass", Unit.Weight.Lb_Kg.Places0, 2, 1, Mass)
            ' The load column mirrors the ranking choice above, so the starred row matches the
            ' load that is shown.
            If HasSL Then
                .AddCol("Equivalent", "Static Load", Unit.Force.Lb_N, 2, 1, SL)
            ElseIf HasFL Then
                .AddCol("Equivalent", "Fatigue Load", Unit.Force.Lb_N, 2, 1, FL)
            End If
            If Show_Defl Then .AddCol("Defl", "Max", Unit.Length.In_mm, 2, 1, Defl)
            If Show_Defl_Ratio Then
                .AddCol("Defl", "Limit", Unit.Length.In_mm, 2, 1, Limit)
                .AddCol("Defl", "Ratio", Unit.Unity.Places3, 2, 1, Ratio, "NONE", "NONE")
            End If
            If show_result Then .AddResults(WorstLetter, "Result", "")
            If Show_Worst Then .AddStrings(NotMax, "Worst", "Case", HorizontalAlignment.Center)
            If Show_Comment Then .AddStrings(CommentS, "Notes", "", HorizontalAlignment.Center)
        End With

        If Show_Defl Then Data.Notes.AddLine("Defl Max = The maximum deflection calculated by applying the static loads on the stack")
        If Show_Defl_Ratio Then Data.Notes.AddLine("Defl Ratio = Defl Max / Defl Limit")

        Return Data.Output(Nothing, True)

    End Function

End Class
