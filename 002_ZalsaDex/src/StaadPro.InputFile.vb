' Writes a STAAD.Pro input deck as lines in ClsOutput_Collection objects, built from a riser FEA
' model. Geometry, DeadLoad and PerformAnal read the model held in the FEA field, so they need the
' constructor that takes one; LoadCases and Temperature take the model as an argument instead.
' LoadCases gives each primary load it emits the next number and records that number under a
' description in a ClsLoadList_Collection. CombinationLoad then searches that collection to build
' each Repeat Load line, so primary loads must be written before the combinations that refer to
' them.
Imports ZalsaDex.General

Public Class StaadPro

    ''' <summary>
    ''' Set only by the constructor that takes a model; the parameterless constructor leaves it
    ''' Nothing.
    ''' </summary>
    Dim FEA As ClsRisFEA

    Public Sub New()

    End Sub

    Public Sub New(_FEA As ClsRisFEA)
        FEA = _FEA
    End Sub

    Function Geometry() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(0, "STAAD SPACE", "STAAD SPACE", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

        Output.AddLine("INPUT WIDTH 72")
        Output.AddLine("SET NL " & FEA.LoadInfo.Count)

        Output.Add(StaadPro_Units_lbft_kgm)
        Output.Add(FEA.Joints.StaadPro)
        Output.Add(FEA.Members.StaadPro)
        Output.Add(FEA.Restraints.StaadPro)
        Output.Add(FEA.Riser.GuySys.StaadPro)

        Return Output

    End Function

    ''' <summary>
    ''' Emits one dead-load case: a uniform self-weight on each riser element, uniform loads from
    ''' member masses, and concentrated joint loads. Sign multiplies every value so the load can
    ''' point either way. A Load_Case_Num of 0 or less writes no LOAD header.
    ''' </summary>
    Function DeadLoad(Load_Case_Num As Integer, Load_Case_Desc As String, Dead_Dir As String, Sign As Double, Optional Corroded As Boolean = False) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim RisElems As ClsRisElem_Collection = FEA.RisElems
        Dim RisMasses As ClsRisMembJointLoad_Collection = FEA.RisMasses

        Dim DeadDir As String = ""
        ' For example, Dead_Dir "Y" gives " UNI GY ", while "SEISMIC" gives " UNI " with no axis
        ' letter.
        If Dead_Dir = "SEISMIC" Then
            DeadDir = " UNI "
        Else
            DeadDir = " UNI G" & Dead_Dir & " "
        End If
        Output.AddLine("*")
        Output.Add(StaadPro_Units_lbft_kgm)
        Output.AddLine("*")
        If Load_Case_Num > 0 Then
            Output.AddLine("LOAD " & Load_Case_Num.ToString & "  " & Load_Case_Desc)
            Output.AddLine("*")
        End If

        '--------------------------------------------------
        Output.AddLine("*")
        Output.AddLine("MEMBER LOAD")

        Dim LoadElemts As New List(Of Object)
        Dim LoadTable As New List(Of Object)

        For i As Integer = 0 To RisElems.Count - 1
            Dim Elem As ClsRisElem = RisElems.Item(i)
            With Elem
                ' Weight per length is the annular area π/4·(OD²−ID²) times density, using the
                ' corroded inside diameter when asked; OD 2 and ID 1 give about 2.356 times Dens.
                Dim _Weight As Double = PI / 4 * (.OD ^ 2 - .ID(Corroded) ^ 2) * .Dens
                Dim DeadStr As String = DeadDir & Unit.Weight.LbPerFt_KgPerm.SendStrToForm(Sign * _Weight)
                ' Elements whose weight is zero are skipped, and i + 1 turns the zero-based index
                ' into a one-based member number.
                If _Weight.IsNotZero Then
                    LoadElemts.Add(i + 1)
                    LoadTable.Add(DeadStr)
                End If
            End With
        Next
        '--------------------------------------------------
        ' ************************* - Eccentric Dead Loads
        Dim LoadCases As New List(Of Object)
        Dim StaadMemb As New List(Of Object)
        Dim StaadWeight As New List(Of Object)
        For i = 0 To RisMasses.Count - 1
            With RisMasses.Item(i)
                If .LoadingType = "Member Uniform Load" Then
                    ' Each uniform load covers every member from the one at its top elevation down
                    ' to the one at its bottom, both found by elevation index plus one. If the top
                    ' index is greater than the bottom one, the loop adds nothing.
                    Dim MembTop As Integer = RisElems.FindElevIndex(.ElevTop) + 1
                    Dim MembBot As Integer = RisElems.FindElevIndex(.ElevBot) + 1
                    For j As Integer = MembTop To MembBot
                        Dim MembStr As String = j.ToString
                        StaadMemb.Add(MembStr)
                        Dim LoadCaseStr As String = " * " & .Desc & " Uniform Load = " & Unit.Weight.LbPerFt_KgPerm.SendStrToForm(Sign * .UniformLoad, True)
                        LoadCases.Add(LoadCaseStr)
                        Dim WeightStr As String = DeadDir + Unit.Weight.LbPerFt_KgPerm.SendStrToForm(Sign * .UniformLoad)
                        StaadWeight.Add(WeightStr)
                    Next
                End If
            End With
        Next
        ' Each member gets its own entry with a matching comment string. The three lists go to
        ' StaadPro_Consolidate, and each line of its result is written after any non-empty comment
        ' at the same position.
        Dim StaadMembCons As List(Of Object) = StaadPro_Consolidate(StaadMemb, StaadWeight, LoadCases, 1, True)

        Output.AddLine("*")
        For j As Integer = 0 To StaadMembCons.Count - 1
            If LoadCases.Item(j) <> "" Then Output.AddLine(LoadCases.Item(j))
            Output.AddLine(StaadMembCons.Item(j))
        Next
        '--------------------------------------------------
        'Concentrated Joint Forces
        Output.AddLine("*")
        Output.AddLine("JOINT LOAD")
        Output.AddLine("*")

        Dim JointLoadStr As New List(Of Object)
        Dim JointLoadTable As New List(Of Object)
        For i = 0 To RisMasses.Count - 1
            With RisMasses.Item(i)
                If .LoadingType = "Joint Load" Then
                    If .JtLoad.IsNotZero Then
                        ' Unlike the member numbers above, the elevation index is used as the
                        ' joint number without adding one.
                        Dim JtNum As Integer = RisElems.FindElevIndex(.Elev)
                        Dim LoadCaseStr As String = "* " & .Desc & ": Joint Load = " & Unit.Weight.Lb_Kg.Places0.SendStrToForm(Sign * .JtLoad, True) & "  Joint # " & JtNum.ToString
                        JointLoadStr.Add(LoadCaseStr)
                        Dim JointDir As String = ""
                        ' A joint line reads number, direction, value: joint 5 with Dead_Dir "Y"
                        ' gives "5 FY " and then the formatted load, while "SEISMIC" writes WEIGHT
                        ' in place of the force direction.
                        If Dead_Dir = "SEISMIC" Then
                            JointDir = " WEIGHT "
                        Else
                            JointDir = " F" & Dead_Dir & " "
                        End If
                        Dim JointWeight As String = JtNum.ToString + JointDir + Unit.Weight.Lb_Kg.Places0.SendStrToForm(Sign * .JtLoad)
                        JointLoadTable.Add(JointWeight)
                    End If
                End If
            End With
        Next
        For i = 0 To JointLoadTable.Count - 1
            Output.AddLine(JointLoadStr.Item(i))
            Output.AddLine(JointLoadTable.Item(i))
        Next
        ' Only X and Z get the trailing MODE 5 line; Y and SEISMIC do not.
        If Dead_Dir = "X" Or Dead_Dir = "Z" Then
            Output.AddLine("*")
            Output.AddLine("MODE 5")
        End If
        Return Output
    End Function

    ''' <summary>
    ''' Writes PERFORM ANALYSIS, then a PARAMETERS block giving each member its yield stress as an
    ''' FYLD line, then FINISH.
    ''' </summary>
    Function PerformAnal() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddLine("*")
        Output.AddLine("PERFORM ANALYSIS")
        Output.AddLine("*")
        Output.AddLine("PARAMETERS")
        Output.Add(StaadPro_Units_lbin_Nmms)
        Dim Members As New List(Of Object)
        Dim FYStr As New List(Of Object)
        ' The lists hold one member number and one FYLD string per member, in the order
        ' FEA.Members enumerates them, and are consolidated without comments.
        For Each Memb As ClsMemb In FEA.Members
            Members.Add(Memb.Num)
            FYStr.Add("FYLD " & Unit.Stress.Psi_MPa.SendStrToForm(Memb.Fy.PSI.Value) & " MEMB ")
        Next
        Output.AddLine("*")
        Dim StaadMembCons As List(Of Object) = StaadPro_Consolidate(Members, FYStr, Nothing, 1, False)
        For i As Integer = 0 To StaadMembCons.Count - 1
            Output.AddLine(StaadMembCons.Item(i))
        Next
        Output.AddLine("FINISH")

        Return Output.With

    End Function

    ''' <summary>
    ''' Writes one temperature load case: each riser element, keyed by its MembNum, gets its hot or
    ''' cold temperature minus the installation temperature. It reads the model from its FEA
    ''' argument, which hides the field of the same name.
    ''' </summary>
    Private Function Temperature(LoadNum As Integer, LoadDesc As String, Install_Temp As Double, IsHot As Boolean, FEA As ClsRisFEA) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection

        Output.AddLine("LOAD " & LoadNum.ToString & " " & LoadDesc)
        Output.AddLine("Temperature Load")

        Dim LoadCaseStr As New List(Of Object)
        Dim LoadElemts As New List(Of Object)
        For Each Elem As ClsRisElem In FEA.RisElems
            Dim MembNum As Integer = Elem.MembNum
            Dim TempDelta As Double
            If IsHot Then
                TempDelta = Elem.TempH
            Else
                TempDelta = Elem.TempC
            End If
            ' For example, TempH 200 with Install_Temp 70 gives a hot TEMP of 130 before unit
            ' formatting.
            Dim TempStr As String = Unit.Temperature.SendStrToForm(TempDelta - Install_Temp)
            LoadElemts.Add(MembNum)
            LoadCaseStr.Add(" TEMP " & TempStr)
        Next
        Dim StaadLoadCons As List(Of Object) = StaadPro_Consolidate(LoadElemts, LoadCaseStr, Nothing, 1, True)
        For j As Integer = 0 To StaadLoadCons.Count - 1
            Output.AddLine(StaadLoadCons.Item(j))
        Next
        Output.AddBlank()
        Return Output.With

    End Function

    ''' <summary>
    ''' Builds a Repeat Load combination from the combination's load factors, finding each primary
    ''' load's number by description in StaadLoadNums. Wind, seismic and vortex factors are split
    ''' across their X and Z cases by the combination's direction. Pretension is skipped, and
    ''' Pressure only adds a comment line.
    ''' </summary>
    Private Function CombinationLoad(ComboLoadNum As Integer, ComboLoad As ClsLoadCombo, StaadLoadNums As ClsLoadList_Collection) As ClsOutput_Collection
        Dim RepeatLoad As String = ""

        Dim AngleDeg As Double = ComboLoad.Config.Direction
        Dim Comments As New List(Of Object)
        For Each Lfac As ClsLoadFac In ComboLoad.Load_Factors
            Select Case Lfac.LoadType
                Case "Wind", "Seismic", "Vortex"
                    Dim StrLoadX As String = Lfac.LoadType & "X"
                    Dim StrLoadZ As String = Lfac.LoadType & "Z"
                    Dim i As Integer = StaadLoadNums.LoadNum(StrLoadX)
                    Dim j As Integer = StaadLoadNums.LoadNum(StrLoadZ)
                    ' With direction 0 and factor 1.4, FacX is 1.4 and FacZ is 0, so only the X
                    ' case is written, as its number followed by "1.4". Any share smaller than
                    ' 0.0001 in size is dropped.
                    Dim FacX As Double = Lfac.Factor * Cos(AngleDeg, True)
                    Dim FacZ As Double = Lfac.Factor * Sin(AngleDeg, True)
                    If Math.Abs(FacX) > 0.0001 Then
                        RepeatLoad &= i.ToString & " " & Format(FacX, "0.0####") & "  "
                    End If
                    If Math.Abs(FacZ) > 0.0001 Then
                        RepeatLoad &= j.ToString & " " & Format(FacZ, "0.0####") & "  "
                    End If
                Case "Pretension"
                    'Don't do anything
                Case "Pressure"
                    Comments.Add("* Pressure is in the load case, but StaadPro can not consider internal pressure so it is ignored")

                Case Else
                    ' Other load types must match a recorded description exactly, such as "Dead"
                    ' or "Live"; an unknown one makes LoadNum return 0.
                    Dim i As Integer = StaadLoadNums.LoadNum(Lfac.LoadType)
                    RepeatLoad &= i.ToString & " " & Format(Lfac.Factor, "0.0####") & "  "
            End Select

        Next

        Dim Output As New ClsOutput_Collection
        Output.AddLine("LOAD " & ComboLoadNum.ToString & " " & ComboLoad.Desc_Long)
        If Comments.Count > 0 Then
            For i As Integer = 0 To Comments.Count - 1
                Output.AddLine(Comments.Item(i))
            Next
        End If
        Output.AddLine("Repeat Load")
        Output.AddLine(RepeatLoad)
        Output.AddBlank()
        Return Output.With()

    End Function


    ''' <summary>
    ''' Writes one primary load only if the collection has that type. It then raises the caller's
    ''' LoadNum, which is passed ByRef, and records the new number under the load's type plus Dir,
    ''' such as "WindX". Types that are absent use no number, so the numbering has no gaps.
    ''' </summary>
    Private Sub BuildOutput(Joints As ClsJoint_Collection, PrimaryLoads As ClsLoadPrimary_Collection, Output As ClsOutput_Collection, ByRef LoadNum As Integer, LoadNums As ClsLoadList_Collection, loadType As String, Dir As String)
        Dim Wind As ClsLoadPrimary = PrimaryLoads.Find_LoadType(loadType)
        If Wind IsNot Nothing Then
            LoadNum += 1
            LoadNums.Add(LoadNum, Wind.LoadType & Dir)
            Output.Add(Wind.StaadPro_Load_Out(LoadNum, Dir, Joints))
        End If
    End Sub

    ''' <summary>
    ''' The call order fixes the numbers. With every type present, Seismic X and Z are 1 and 2, Dead
    ''' 3, Live 4, Wind 5 and 6, Seismic Vertical 7, Vortex 8 and 9, Thermal 10 and 11, Operating
    ''' 12, and combinations start at 13.
    ''' </summary>
    Function LoadCases(PrimaryLoads As ClsLoadPrimary_Collection, ComboLoads As ClsLoadCombo_Collection, FEA As ClsRisFEA, Install_Temp As Double) As ClsOutput_Collection
        Try
            Dim Output As New ClsOutput_Collection

            Dim LoadNums As New ClsLoadList_Collection
            Dim LoadNum As Integer = 0
            Dim Joints As ClsJoint_Collection = FEA.Joints

            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Seismic", "X")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Seismic", "Z")

            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Dead", "")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Live", "")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Wind", "X")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Wind", "Z")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Seismic Vertical", "")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Vortex", "X")
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Vortex", "Z")

            'Thermal
            LoadNum += 1
            LoadNums.Add(LoadNum, "Thermal Hot")
            Output.Add(Temperature(LoadNum, "Temperature Hot", Install_Temp, True, FEA))
            LoadNum += 1
            LoadNums.Add(LoadNum, "Thermal Cold")
            Output.Add(Temperature(LoadNum, "Temperature Cold", Install_Temp, False, FEA))

            'Operating
            BuildOutput(Joints, PrimaryLoads, Output, LoadNum, LoadNums, "Operating", "")

            Dim StartCombo As Integer = LoadNum
            If ComboLoads IsNot Nothing Then
                For i As Integer = 0 To ComboLoads.Count - 1
                    Dim ComboLoad As ClsLoadCombo = ComboLoads.Item(i)
                    StartCombo += 1
                    Output.Add(CombinationLoad(StartCombo, ComboLoad, LoadNums))
                    ' Perform Analysis and Change Load go between one combination and the next,
                    ' but not after the last.
                    If i < ComboLoads.Count - 1 Then
                        Output.AddLine("Perform Analysis")
                        Output.AddLine("Change Load")
                        Output.AddBlank()
                    End If
                Next
            End If
            Return Output

        Catch ex As Exception
            Throw
        End Try


    End Function

End Class
