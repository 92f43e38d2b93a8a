' Holds a riser's weight loads, either uniform loads spread between a top and bottom elevation or
' point loads at one elevation, and turns them into finite-element member and joint loads,
' averaged weights and report tables. Each item's LoadingType string, set to "Member Uniform Load"
' or "Joint Load" by the two Add methods, picks the branch taken in every later method, so those
' exact strings must stay in step. ConvertToMembJointLoads maps elevations onto joints of a
' ClsRisFEA model, straight up the Y axis or along the riser angle for lift analysis.
' Avg_Weight_of_Range works on clones, splits uniform loads at the range bounds and divides the
' total weight by the range length.
Imports ZalsaDex.Reports.Add

<Serializable> Public Class ClsRisMembJointLoad_Collection
    Inherits ParentCollection(Of ClsRisMembJointLoad)

    ''' <summary>
    ''' A zero corroded load means none was given, so the corroded value falls back to the
    ''' uncorroded one; a real corroded load of zero cannot be stored through this method.
    ''' </summary>
    Public Sub AddMembUni_lb_per_ft(ByVal _Desc As String, ByVal _ElevTop As Double, ByVal _ElevBot As Double, ByVal _UniformLoad As Double, ByVal _LoadType As String, ByVal _UniformLoadCorroded As Double, Optional ByVal Filter As String = "", Optional ByVal InclLift As Boolean = True)
        Dim MembJointLoad As New ClsRisMembJointLoad
        With MembJointLoad
            .LoadingType = "Member Uniform Load"
            .LoadType = _LoadType
            .Desc = _Desc
            .ElevTop = _ElevTop
            .ElevBot = _ElevBot
            .UniformLoad = _UniformLoad
            If _UniformLoadCorroded.IsZero Then
                .UniformLoadCorroded = _UniformLoad
            Else
                .UniformLoadCorroded = _UniformLoadCorroded
            End If
            .Filter = Filter
            .InclLift = InclLift
        End With
        Me.Add(MembJointLoad)
    End Sub
    ''' <summary>
    ''' Same zero fallback as the uniform case, copying JtLoad into JtLoadCorroded when no corroded
    ''' value is passed.
    ''' </summary>
    Public Sub AddJointLd(ByVal _Desc As String, ByVal _Elev As Double, ByVal _JtLoad As Double, ByVal _LoadType As String, ByVal _JtLoadCorroded As Double, Optional ByVal Filter As String = "", Optional ByVal InclLift As Boolean = True)
        Dim MembJointLoad As New ClsRisMembJointLoad
        With MembJointLoad
            .LoadingType = "Joint Load"
            .LoadType = _LoadType
            .Desc = _Desc
            .Elev = _Elev
            .JtLoad = _JtLoad
            If _JtLoadCorroded.IsZero Then
                .JtLoadCorroded = .JtLoad
            Else
                .JtLoadCorroded = _JtLoadCorroded
            End If
            .Filter = Filter
            .InclLift = InclLift

        End With
        Me.Add(MembJointLoad)
    End Sub
    ''' <summary>
    ''' Builds a new collection from each item's Clone, so inserts and removals on the result leave
    ''' this collection's item list unchanged.
    ''' </summary>
    Public Function Clone() As ClsRisMembJointLoad_Collection
        Dim Output As New ClsRisMembJointLoad_Collection
        Me.ForEach(Sub(x) Output.Add(x.Clone))
        Return Output
    End Function
    ''' <summary>
    ''' Loads whose Filter is "TMD Moving Mass" are dropped when FreqAnal is set and kept otherwise;
    ''' every other filter value is kept. Any LoadingType other than "Member Uniform Load" goes down
    ''' the joint-load branch.
    ''' </summary>
    Public Function ConvertToMembJointLoads(ByVal FEA As ClsRisFEA, ByVal LiftAnal As Boolean, Optional ByVal LFs As ClsLoadFac_Collection = Nothing, Optional ByVal FreqAnal As Boolean = False) As ClsMembJointLoad_Collection
        Dim Output As New ClsMembJointLoad_Collection
        Dim Include As Boolean
        For i = 0 To Me.Count - 1
            With Me(i)
                Include = True
                Select Case .Filter
                    Case "TMD Moving Mass"
                        If FreqAnal Then
                            Include = False
                        Else
                            Include = True
                        End If
                    Case Else
                        Include = True

                End Select
                If Include Then
                    With Me(i)
                        Select Case .LoadingType
                            Case "Member Uniform Load"
                                Dim JtTop As ClsJoint, JtBot As ClsJoint
                                ' Lift analysis places joints along the inclined riser axis using
                                ' the configured angle; otherwise joints are looked up on the
                                ' vertical Y axis at x = 0, z = 0.
                                If LiftAnal Then
                                    JtTop = FEA.Joints.FindJoint(Me(i).ElevTop, FEA.Config.RiserAngle)
                                    JtBot = FEA.Joints.FindJoint(Me(i).ElevBot, FEA.Config.RiserAngle)

                                Else
                                    JtTop = FEA.Joints.FindJoint(0, Me(i).ElevTop, 0)
                                    JtBot = FEA.Joints.FindJoint(0, Me(i).ElevBot, 0)
                                End If
                                IsJointExact(FEA, JtTop.Num, Me(i).ElevTop, Me(i))
                                IsJointExact(FEA, JtBot.Num, Me(i).ElevBot, Me(i))
                                Dim MembList As List(Of Object) = FEA.Members.GetMembRange(JtTop.Num, JtBot.Num)
                                ' Rescales the per-foot load from vertical span to actual
                                ' joint-to-joint length so the total is kept: a 10 ft span at 6
                                ' lb/ft between joints 12 ft apart gives P = 10 / 12 * 6 = 5
                                ' lb/ft, and 5 * 12 = 60 lb, the same as 6 * 10.
                                Dim P As Double = (.ElevTop - .ElevBot) / JtTop.Length(JtBot).Feet * .UniformLoad
                                If LFs Is Nothing Then
                                    Output.AddMembUni_lb_per_ft(.Desc, MembList, P, .LoadType)
                                Else
                                    ' The factor is looked up by the item's LoadType and
                                    ' multiplies the load; with no factor collection the load
                                    ' passes through unscaled.
                                    Dim LF As Double = LFs.Get_Factor(.LoadType)
                                    Output.AddMembUni_lb_per_ft(.Desc, MembList, P * LF, .LoadType)
                                End If
                            Case Else
                                Dim Elev As Double, JtNum As Integer
                                Elev = .Elev
                                If LiftAnal Then
                                    Dim Elev_X As Double, Elev_Y As Double
                                    ' Resolves the elevation, taken as distance along the riser,
                                    ' into X and Y components at the riser angle, so at 90 degrees
                                    ' X is about 0 and Y equals Elev.
                                    Elev_X = Elev * Math.Cos(DegToRad(FEA.Config.RiserAngle))
                                    Elev_Y = Elev * Math.Sin(DegToRad(FEA.Config.RiserAngle))
                                    JtNum = FEA.Joints.FindJointNum(Elev_X, Elev_Y, 0)
                                    ' In lift analysis the Y component, not the full distance
                                    ' along the riser, is passed as the elevation to compare
                                    ' against.
                                    IsJointExact(FEA, JtNum, Elev_Y, Me(i))
                                Else
                                    JtNum = FEA.Joints.FindJointNum(0, Elev, 0)
                                    IsJointExact(FEA, JtNum, Elev, Me(i))

                                End If
                                If LFs Is Nothing Then
                                    Output.AddJointLd(.Desc, JtNum, JtNum, .JtLoad, .LoadType)
                                Else
                                    Dim LF As Double = LFs.Get_Factor(.LoadType)
                                    Output.AddJointLd(.Desc, JtNum, JtNum, .JtLoad * LF, .LoadType)

                                End If
                        End Select

                    End With
                End If
            End With
        Next
        Return Output
    End Function
    Public Sub IsJointExact(ByVal FEA As ClsRisFEA, ByVal JointNum As Integer, ByVal Elev As Double, ByVal MembJointLoad As ClsRisMembJointLoad)
        Dim Jt As ClsJoint
        Jt = FEA.Joints(FEA.Joints.FindJointNumIndex(JointNum))
        Dim ElevAsJ As Double
        ' Takes the joint's distance from the origin in the X-Y plane, so a joint on an inclined
        ' riser is measured along its length; the comparison below allows a tolerance of 0.1.
        ElevAsJ = (Jt.X.Feet ^ 2 + Jt.Y.Feet ^ 2) ^ 0.5
        If Not IsMatch(ElevAsJ, Elev, 0.1) Then
            If Valretro_ApplicationInfo.IsValretroMasterUser Then

                Exit Sub
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns the highest elevation among all loads, using Elev for joint loads and ElevTop for
    ''' the rest; the start value is 0, so an empty collection or all-negative elevations give 0.
    ''' </summary>
    Public Function StackHt() As Double
        Dim Output As Double = 0
        Dim MembJointLoad As ClsRisMembJointLoad
        For Each MembJointLoad In Me
            With MembJointLoad
                Select Case .LoadingType
                    Case "Joint Load"
                        If .Elev > Output Then Output = .Elev
                    Case Else
                        If .ElevTop > Output Then Output = .ElevTop
                End Select
            End With
            Output = Output
        Next
        Return Output
    End Function
    ''' <summary>
    ''' Returns average weight per unit length between ElBot and ElTop, using corroded values when
    ''' Corroded is set.
    ''' </summary>
    Public Function Avg_Weight_of_Range(ByVal ElTop As Double, ByVal ElBot As Double, ByVal Corroded As Boolean) As Double
        Dim Output As Double = 0
        ' Ends that lie within ElevMatch tolerance of a bound are snapped onto it, so a near miss
        ' does not leave a sliver piece when loads are split below.
        Dim MembJointLd_Coll = Me.Clone
        For i = 0 To MembJointLd_Coll.Count - 1
            If ElevMatch(ElTop, MembJointLd_Coll(i).ElevTop) Then
                MembJointLd_Coll(i).ElevTop = ElTop
            End If
            If ElevMatch(ElBot, MembJointLd_Coll(i).ElevBot) Then
                MembJointLd_Coll(i).ElevBot = ElBot
            End If
        Next
        Dim MembJointLd_Coll2 As ClsRisMembJointLoad_Collection
        MembJointLd_Coll2 = MembJointLd_Coll.Clone
        Dim Changes As Boolean
        ' Repeats until no load straddles ElBot: the straddling load keeps the part above ElBot
        ' and a clone holding the part below is inserted after it, then the scan restarts because
        ' the list has changed.
        Do
            Changes = False
            For i = 0 To MembJointLd_Coll2.Count - 1
                Dim MembJointLd As ClsRisMembJointLoad = MembJointLd_Coll2.Item(i)
                If ElBot > MembJointLd.ElevBot And ElBot < MembJointLd.ElevTop Then
                    Dim MembJointLd_new As ClsRisMembJointLoad = MembJointLd.Clone
                    MembJointLd.ElevBot = ElBot
                    MembJointLd_new.ElevTop = ElBot
                    MembJointLd_Coll2.Insert(i + 1, MembJointLd_new)
                    Changes = True
                    Exit For
                End If
            Next
        Loop While Changes
        ' Same splitting at ElTop. Example for range 10 to 20 with a 5 lb/ft load from 0 to 30:
        ' the first loop gives pieces 10–30 and 0–10, and this loop splits 10–30 into 20–30 and
        ' 10–20.
        Do
            Changes = False
            For i = 0 To MembJointLd_Coll2.Count - 1
                Dim MembJointLd As ClsRisMembJointLoad = MembJointLd_Coll2.Item(i)
                If ElTop > MembJointLd.ElevBot And ElTop < MembJointLd.ElevTop Then
                    'MembJointLoad in present layer being divided by top of the layer
                    Dim MembJointLd2 As ClsRisMembJointLoad = MembJointLd.Clone
                    MembJointLd.ElevBot = ElTop
                    MembJointLd2.ElevTop = ElTop
                    MembJointLd_Coll2.Insert(i + 1, MembJointLd2)
                    Changes = True
                    Exit For
                End If
            Next
        Loop While Changes
        For i = 0 To MembJointLd_Coll2.Count - 1
            With MembJointLd_Coll2.Item(i)
                Select Case .LoadingType
                    Case "Joint Load"
                        ' A joint load on the stack top or at elevation 0 counts in full; any
                        ' other joint load counts half, as it is shared with the adjoining range.
                        ' A 100 lb load at 15 in the range 10 to 20 adds 50.
                        If .Elev <= ElTop And .Elev >= ElBot Then
                            If Corroded Then
                                If ElevMatch(Me.StackHt, .Elev) Or ElevMatch(0, .Elev) Then
                                    Output += .JtLoadCorroded
                                Else
                                    Output += .JtLoadCorroded / 2
                                End If
                            Else
                                If ElevMatch(Me.StackHt, .Elev) Or ElevMatch(0, .Elev) Then
                                    Output += .JtLoad
                                Else
                                    Output += .JtLoad / 2
                                End If

                            End If
                        End If
                    Case "Member Uniform Load"
                        ' ElTop and ElBot are reassigned here, so the snapped values carry into
                        ' later items and into the final division.
                        If ElevMatch(ElTop, .ElevTop) Then
                            ElTop = .ElevTop
                        End If
                        If ElevMatch(ElBot, .ElevBot) Then
                            ElBot = .ElevBot
                        End If
                        ' Only pieces lying wholly inside the range add weight, as load times
                        ' length; after the splitting, pieces outside the bounds are skipped.
                        If .ElevTop <= ElTop And .ElevTop > ElBot And .ElevBot >= ElBot And .ElevBot < ElTop Then
                            Dim ElTop_Zone, Elbot_zone, Len_Zone As Double
                            If ElTop > .ElevTop Then
                                ElTop_Zone = .ElevTop
                            ElseIf ElevMatch(ElTop, .ElevTop) Then
                                ElTop_Zone = ElTop
                            Else
                                ElTop_Zone = ElTop
                            End If
                            If ElBot > .ElevBot Then
                                Elbot_zone = ElBot
                            Else
                                Elbot_zone = .ElevBot
                            End If
                            Len_Zone = ElTop_Zone - Elbot_zone
                            If Corroded Then
                                Output += .UniformLoadCorroded * Len_Zone
                            Else
                                Output += .UniformLoad * Len_Zone
                            End If
                        End If
                End Select
            End With
        Next

        ' Continuing the example, 5 * 10 + 50 = 100 lb over 10 ft gives 10 lb/ft. If ElTop equals
        ' ElBot, Double division gives infinity or NaN rather than an error.
        Output /= (ElTop - ElBot)
        Return Output
    End Function
    ''' <summary>
    ''' Averages over the span from the element's own elevation down to the bottom elevation that
    ''' RisElems reports for it.
    ''' </summary>
    Public Function Avg_Weight_of_RisElem(ByVal RisElem As ClsRisElem, ByVal RisElems As ClsRisElem_Collection, ByVal Corroded As Boolean) As Double
        Dim Elev As Double = RisElem.Elevation
        Dim ElBot As Double = RisElems.ElBot(RisElem)
        Return Avg_Weight_of_Range(Elev, ElBot, Corroded)
    End Function
    Public Function Output_Summary(Optional ByVal Units As String = "ENGLISH") As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        With Output
            .AddHdr(0, "Valretro Member and Joint Loads", "Valretro Member and Joint Loads", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            .AddBlank()
        End With
        ' The uniform-load and point-load tables are each added only when loads of that kind
        ' exist; the total-weight line is added in every case.
        Dim Have_Uni_Loads As IEnumerable(Of ClsRisMembJointLoad) = Me.Where(Function(x) x.LoadingType = "Member Uniform Load")
        If Have_Uni_Loads.HasItems Then
            Dim Uni_LoadNames As List(Of String) = Have_Uni_Loads.Select(Function(x) x.Desc).ToList
            Dim Uni_LoadVals As List(Of Double) = Have_Uni_Loads.Select(Function(x) x.UniformLoad).ToList
            ' The total for each uniform load is the load per foot times its vertical span; a
            ' "Total" row holding the sum is appended to the list.
            Dim Uni_LoadTotVals As List(Of Double) = Have_Uni_Loads.Select(Function(x) x.UniformLoad * (x.ElevTop - x.ElevBot)).ToList
            Uni_LoadNames.Add("Total")
            Uni_LoadTotVals.Add(Uni_LoadTotVals.Sum)
            With New ClsTableData(Me, 0, "Uniform Member Loads", , , True, True, Have_Uni_Loads.HasItems)
                .Cols.AddStrings(Uni_LoadNames, "Description")
                .Cols.AddDouble("Elev", "Top", Unit.Elevation.Places3, Have_Uni_Loads.Select(Function(x) x.ElevTop), , Units)
                .Cols.AddDouble("Elev", "Bot", Unit.Elevation.Places3, Have_Uni_Loads.Select(Function(x) x.ElevBot), , Units)
                .Cols.AddDouble("Wt", "Uniform", Unit.Weight.LbPerFt_KgPerm, Have_Uni_Loads.Select(Function(x) x.UniformLoad), , Units)
                .Cols.AddDouble("Wt", "Total", Unit.Weight.Lb_Kg.Places0, Uni_LoadTotVals, , Units)
                Output.Add(.Output)
            End With

        End If
        Dim Have_Jnt_Loads As IEnumerable(Of ClsRisMembJointLoad) = Me.Where(Function(x) x.LoadingType = "Joint Load")
        If Have_Jnt_Loads.HasItems Then
            Dim Jnt_LoadNames As List(Of String) = Have_Jnt_Loads.Select(Function(x) x.Desc).ToList
            Dim Jnt_LoadVals As List(Of Double) = Have_Jnt_Loads.Select(Function(x) x.JtLoad).ToList
            Jnt_LoadNames.Add("Total")
            Jnt_LoadVals.Add(Jnt_LoadVals.Sum)
            With New ClsTableData(Me, 0, "Point Loads", , , True, True, True)

                .Cols.AddStrings(Jnt_LoadNames, "Description")
                .Cols.AddDouble("Elev", , Unit.Elevation.Places3, Have_Jnt_Loads.Select(Function(x) x.Elev), , Units)
                .Cols.AddDouble("Wt", "Total", Unit.Weight.Lb_Kg.Places0, Jnt_LoadVals, , Units)
                Output.Add(.Output)
            End With

        End If
        ' Grand total uses uncorroded values only: uniform loads times their spans plus every
        ' joint load.
        Dim Tot_Wt As Double = Have_Uni_Loads.Sum(Function(x) x.UniformLoad * (x.ElevTop - x.ElevBot)) + Have_Jnt_Loads.Sum(Function(x) x.JtLoad)
        Output.Add("Wt", "Total Weight", Tot_Wt, "ENGLISH", Unit.Weight.Lb_Kg.Places0, Units)
        Return Output
    End Function
    ''' <summary>
    ''' Returns a new collection built from each item's own ApplyFactor result; this collection is
    ''' not changed.
    ''' </summary>
    Public Function ApplyFactor(ByVal Factor As Double) As ClsRisMembJointLoad_Collection
        Return New ClsRisMembJointLoad_Collection().AddItems(Me.Select(Function(x) x.ApplyFactor(Factor)))
    End Function
End Class
