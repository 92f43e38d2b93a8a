''' <summary>
''' Holds member and joint loads for a frame model and turns them into derived masses, report tables
''' and MEMBER LOAD / JOINT LOAD command text. Each item is tagged by its LoadingType text, "Member
''' Uniform Load" or "Joint Load", and every reader branches on that exact text, so the Add helpers
''' and the readers must agree on it. Uniform loads are kept in lb/in: the helpers convert their
''' input on entry, and the report routines multiply by 12 to show lb/ft. Stored member and joint
''' numbers are resolved later through the model's member and joint collections, so they must exist
''' there when the mass or output methods run. The second class keeps elevation-based loads with a
''' separate corroded value, and scales a clone when a factor is applied.
''' </summary>
<Serializable>
Public Class ClsMembJointLoad_Collection
    Inherits ParentCollection(Of ClsMembJointLoad)
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Appends each item of another collection, in its order, through the single-item Add.
    ''' </summary>
    Public Overloads Sub Add(Collection As ClsMembJointLoad_Collection)
        For Each item As ClsMembJointLoad In Collection
            Me.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' Stores the value unchanged, because lb/in is the unit every member uniform load in this
    ''' collection is kept in.
    ''' </summary>
    Public Sub AddMembUni_lb_per_in(_Desc As String, _MemberNumber As Integer, _UniformLoad_lb_per_in As Double, _LoadType As String)
        Dim Load As New ClsMembJointLoad
        With Load
            ' EffMembMass_lb_per_in, both output methods and StaadPro_Out match on this exact
            ' text, so its spelling must stay the same everywhere.
            .LoadingType = "Member Uniform Load"
            .Desc = _Desc
            .Number = _MemberNumber
            .Load = _UniformLoad_lb_per_in
            .LoadType = _LoadType
        End With
        Me.Add(Load)
    End Sub
    ''' <summary>
    ''' Converts lb/ft to the stored lb/in by dividing by 12. For example, 24 lb/ft is stored as 2
    ''' lb/in.
    ''' </summary>
    Public Sub AddMembUni_lb_per_ft(_Desc As String, _MemberNumber As Integer, _UniformLoad_lb_per_ft As Double, _LoadType As String)
        Dim Load As New ClsMembJointLoad
        With Load
            .LoadingType = "Member Uniform Load"
            .Desc = _Desc
            .Number = _MemberNumber
            .Load = _UniformLoad_lb_per_ft * 0.08333333333333333
            .LoadType = _LoadType
        End With
        Me.Add(Load)
    End Sub
    ''' <summary>
    ''' Adds one uniform load per list entry, each converted the same way. Each entry goes through
    ''' CInt, so a non-numeric entry throws partway and leaves the earlier loads already added.
    ''' </summary>
    Public Sub AddMembUni_lb_per_ft(_Desc As String, _MemberNumberList As List(Of Object), _UniformLoad_lb_per_ft As Double, _LoadType As String)
        For i As Integer = 0 To _MemberNumberList.Count - 1
            Dim Load As New ClsMembJointLoad
            With Load
                .LoadingType = "Member Uniform Load"
                .Desc = _Desc
                .Number = CInt(_MemberNumberList(i))
                .Load = _UniformLoad_lb_per_ft * 0.08333333333333333
                .LoadType = _LoadType
            End With
            Me.Add(Load)
        Next
    End Sub
    ''' <summary>
    ''' Scales the N/m input by a fixed factor and then divides by 12, so the result lands in the
    ''' same lb/in unit as the other uniform loads.
    ''' </summary>
    Public Sub AddMembUni_N_per_m(_Desc As String, _MemberNumber As Integer, _UniformLoad_N_per_m As Double, _LoadType As String)
        Dim Load As New ClsMembJointLoad
        With Load
            .LoadingType = "Member Uniform Load"
            .Desc = _Desc
            .Number = _MemberNumber
            .Load = _UniformLoad_N_per_m * 0.06852186150446359 * 0.08333333333333333
            .LoadType = _LoadType
        End With
        Me.Add(Load)
    End Sub
    ''' <summary>
    ''' List form of the lb/in helper: values are stored unchanged, one load per member number.
    ''' </summary>
    Public Sub AddMembUni_lb_per_in(_Desc As String, _MemberNumberList As List(Of Object), _UniformLoad_lb_per_in As Double, _LoadType As String)
        For i As Integer = 0 To _MemberNumberList.Count - 1
            Dim Load As New ClsMembJointLoad
            With Load
                .LoadingType = "Member Uniform Load"
                .Desc = _Desc
                .Number = CInt(_MemberNumberList(i))
                .Load = _UniformLoad_lb_per_in
                .LoadType = _LoadType
            End With
            Me.Add(Load)
        Next
    End Sub
    ''' <summary>
    ''' Joint loads keep the given value as a force, with no unit conversion.
    ''' </summary>
    Public Sub AddJointLd(_Desc As String, _JointNumber As Integer, _JointLoad As Double, _LoadType As String)
        Dim Load As New ClsMembJointLoad
        With Load
            .LoadingType = "Joint Load"
            .Desc = _Desc
            .Number = _JointNumber
            .Load = _JointLoad
            .LoadType = _LoadType
        End With
        Me.Add(Load)
    End Sub
    ''' <summary>
    ''' Adds the same load to every joint number from start to end inclusive. For 5 to 7, joints 5,
    ''' 6 and 7 each get the load; if start is greater than end, nothing is added.
    ''' </summary>
    Public Sub AddJointLd(_Desc As String, _JointNumberStart As Integer, _JointNumberEnd As Integer, _JointLoad As Double, _LoadType As String)
        For i As Integer = _JointNumberStart To _JointNumberEnd
            Dim Load As New ClsMembJointLoad
            With Load
                .LoadingType = "Joint Load"
                .Desc = _Desc
                .Number = i
                .Load = _JointLoad
                .LoadType = _LoadType
            End With
            Me.Add(Load)
        Next
    End Sub
    ''' <summary>
    ''' Spreads the loads on one member into an equivalent uniform value in lb/in. The member's own
    ''' uniform loads are summed, and each joint load at either end is split evenly among the
    ''' members counted at that joint.
    ''' </summary>
    Public Function EffMembMass_lb_per_in(MembNum As Integer, Members As ClsMemb_Collection, Joints As ClsJoint_Collection, Optional Incl_Rigid As Boolean = True, Optional Incl_Guy As Boolean = True) As Double
        'Add the joint and member loads together in local X and Y directions
        'Add member masses based on the center of gravity of the members
        'OR
        'Add member masses based on their end point coordinates (to the points connected to the joints)
        'THE FIRST OPTION IS BETTER FOR WIND LOADING BUT IS NOT A GOOD REPRESENTATION OF CABLE MASS FOR SEISMIC

        Dim MembIndex As Integer = Members.FindMemberNumIndex(MembNum)
        ' Indexes with the result of FindMemberNumIndex, so the member number must exist in
        ' Members.
        Dim Memb As ClsMemb = Members(MembIndex)

        Dim JntS As ClsJoint = Joints.FindInst(Memb.JointStart.Num)
        Dim JntE As ClsJoint = Joints.FindInst(Memb.JointEnd.Num)


        Incl_Rigid = False
        Incl_Guy = False
        ' These counts divide the end-joint loads below, so each joint load is shared among the
        ' members counted at that joint.
        Dim NumMembJntS As Integer = Members.NumMembsConnectedToJoint(JntS.Num, Incl_Rigid, Incl_Guy)
        Dim NumMembJntE As Integer = Members.NumMembsConnectedToJoint(JntE.Num, Incl_Rigid, Incl_Guy)

        Dim MembUni As Double = 0.0
        Dim JntSLoad As Double = 0.0
        Dim JntELoad As Double = 0.0

        ' Joint loads are matched on the end joints' numbers and uniform loads on the member
        ' number; any other LoadingType is ignored.
        For i As Integer = 0 To Me.Count - 1
            With Me(i)
                If .LoadingType = "Joint Load" Then
                    If JntS.Num = .Number Then
                        JntSLoad += .Load / NumMembJntS
                    End If
                    If JntE.Num = .Number Then
                        JntELoad += .Load / NumMembJntE
                    End If
                ElseIf .LoadingType = "Member Uniform Load" Then 'uniform loads
                    If MembNum = .Number Then
                        MembUni += .Load
                    End If
                End If
            End With
        Next

        ' Turns the joint shares into an average over the length. Example: 2 lb/in on a 120 in
        ' member, plus a 60 lb start-joint load shared by 2 members, gives (240 + 30 + 0) / 120 =
        ' 2.25 lb/in.
        EffMembMass_lb_per_in = (MembUni * Memb.L.Inches + JntSLoad + JntELoad)
        EffMembMass_lb_per_in /= Memb.L.Inches

    End Function
    ''' <summary>
    ''' Lumps mass at a joint as the joint's own mass plus half of each connected member's mass in
    ''' lb. For example, a 50 lb joint with members of 40 and 60 lb gives 50 + 20 + 30 = 100 lb.
    ''' </summary>
    Public Function EffJointMass_lb(JointNum As Integer, Members As ClsMemb_Collection, Joints As ClsJoint_Collection) As Double
        Dim NumMembs As Integer = Members.NumMembsConnectedToJoint(JointNum, True, True)
        ' Member numbers come back as Double and are turned back into Integer with CInt for the
        ' lookup.
        Dim ConnectedMembs As List(Of Double) = Members.MembsConnectedToJoint(JointNum)

        Dim JointIndex As Integer = Joints.FindJointNumIndex(JointNum)
        Dim Joint As ClsJoint = Joints(JointIndex)
        Dim TotalMass As Double = Joint.Mass

        For Each J As Double In ConnectedMembs
            Dim MyIndex As Integer = Members.FindMemberNumIndex(CInt(J))
            Dim Memb As ClsMemb = Members(MyIndex)
            TotalMass += Memb.Mass.Lb / 2
        Next

        Return TotalMass
    End Function
    Public Function Generate_Output(FEA As ClsRisFEA, Elev_Adj As Double, tocEntry As String, Title1 As String, Title2 As String) As ClsOutput_Collection
        Dim Output_List As New ClsOutput_Collection

        ' An empty collection returns an empty output, with no header.
        If Count = 0 Then Return Output_List

        Dim LoadList As New List(Of Double)

        Dim MembUniElevTop As New List(Of Object)
        Dim MembUniElevBot As New List(Of Object)
        Dim MembUniLoad As New List(Of Object)
        Dim JtLelev As New List(Of Object)
        Dim JtLLoad As New List(Of Object)

        If Count > 0 Then
            Output_List.AddBlank()
            Output_List.AddHdr(1, tocEntry, Title1, Title2, "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        End If
        For Each item As ClsMembJointLoad In Me
            With item
                If .LoadingType = "Member Uniform Load" Then
                    ' Resolves the member and both end joints for every uniform load, so every
                    ' stored member number and joint number must be present in FEA.
                    Dim Memb As ClsMemb = FEA.Members(FEA.Members.FindMemberNumIndex(.Number))
                    Dim JS As ClsJoint = FEA.Joints.FindInst(Memb.JointStart.Num)
                    Dim JE As ClsJoint = FEA.Joints.FindInst(Memb.JointEnd.Num)
                    Dim JSElev As Double = JS.Y.Feet.Value
                    Dim JEElev As Double = JE.Y.Feet.Value

                    MembUniElevTop.Add(JSElev)
                    MembUniElevBot.Add(JEElev)
                    MembUniLoad.Add(.Load * 12) 'convert to lb/ft
                    ' The total force is the lb/ft value times the start elevation minus the end
                    ' elevation, so it is positive only when the start joint is higher. For
                    ' example, 2 lb/in between 100 ft and 80 ft gives 12 × 2 × 20 = 480 lb.
                    Dim Tot As Double = 12 * .Load * (JSElev - JEElev)
                    LoadList.Add(Tot)

                ElseIf .LoadingType = "Joint Load" Then
                    Dim Jt As ClsJoint = FEA.Joints.FindInst(.Number)
                    Dim Elev As Double = Jt.Y.Feet.Value
                    JtLelev.Add(Elev)
                    JtLLoad.Add(.Load)
                End If
            End With
        Next

        Dim ElevLoadsTot As Double = LoadList.Sum
        ' Appends a closing Total row that carries the sum of the per-member totals; the blank
        ' entries keep every column the same length.
        MembUniElevTop.Add("Total")
        MembUniElevBot.Add("")
        MembUniLoad.Add("")
        LoadList.Add(ElevLoadsTot)

        If MembUniElevTop.Count > 0 Then
            Dim MembTable As New Reports.Add.ClsTableData(Me, 1, "", $"{Title1} : Uniform Loads", Title2, True, False, True)
            With MembTable
                .Cols.AddCol("Top", "Elev", PublicUnits.Unit.Elevation.Places3, MembUniElevTop)
                .Cols.AddCol("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, MembUniElevBot)
                .Cols.AddCol("Uniform", "Load", PublicUnits.Unit.UniformForce.Lb_ft, MembUniLoad)
                .Cols.AddDouble("Total", "Load", PublicUnits.Unit.Force.Lb_N, LoadList)
                Output_List.Add(.Output(Nothing, True))
            End With
        End If
        If JtLelev.Count > 0 Then
            ' Only the joint-load table receives tocEntry; the uniform table passes an empty
            ' entry.
            Dim JtTable As New Reports.Add.ClsTableData(Me, 1, tocEntry, $"{Title1} : Joint Loads", Title2, True, False, True)
            With JtTable
                .Cols.AddCol("Elevation", "", PublicUnits.Unit.Elevation.Places3, JtLelev)
                .Cols.AddCol("Load", "", PublicUnits.Unit.Force.Lb_N, JtLLoad)
                Output_List.Add(.Output(Nothing, True))
            End With
        End If

        Return Output_List
    End Function
    ''' <summary>
    ''' Builds the same two tables as Generate_Output, but at a caller-chosen TOC level with no
    ''' separate header. Joint elevations are shifted by Elev_Adj, and the joint table gets a Total
    ''' row of its own.
    ''' </summary>
    Public Function Output(TOCLevel As Integer, FEA As ClsRisFEA, Elev_Adj As Double, tocEntry As String, Title1 As String, Optional Title2 As String = "") As ClsOutput_Collection
        'Elev_Adj = desired elevation of first joint (typical 0 to adjust to ground)
        Dim Output_List As New ClsOutput_Collection

        Dim LoadList As New List(Of Double)
        Dim JtLoadList As New List(Of Double)

        Dim MembUniElevTop As New List(Of Object)
        Dim MembUniElevBot As New List(Of Object)
        Dim MembUniLoad As New List(Of Object)
        Dim JtLElev As New List(Of Object)

        For Each item As ClsMembJointLoad In Me
            With item
                If .LoadingType = "Member Uniform Load" Then
                    Dim Memb As ClsMemb = FEA.Members(FEA.Members.FindMemberNumIndex(.Number))
                    Dim JS As ClsJoint = FEA.Joints.FindInst(Memb.JointStart.Num)
                    Dim JE As ClsJoint = FEA.Joints.FindInst(Memb.JointEnd.Num)
                    Dim JSElev As Double = JS.Y.Feet.Value
                    Dim JEElev As Double = JE.Y.Feet.Value

                    MembUniElevTop.Add(JSElev)
                    MembUniElevBot.Add(JEElev)
                    MembUniLoad.Add(.Load * 12)
                    Dim Tot As Double = .Load * 12 * (JSElev - JEElev)
                    LoadList.Add(Tot)
                ElseIf .LoadingType = "Joint Load" Then
                    Dim Jt As ClsJoint = FEA.Joints.FindInst(.Number)
                    ' Shifts each joint's listed elevation by Elev_Adj; a joint at 30 ft with
                    ' Elev_Adj 5 is listed at 35 ft.
                    Dim Elev As Double = Jt.Y.Feet + Elev_Adj
                    JtLElev.Add(Elev)
                    JtLoadList.Add(.Load)
                End If
            End With
        Next
        Dim ElevLoadsTot As Double = LoadList.Sum

        MembUniElevTop.Add("Total")
        MembUniElevBot.Add("")
        MembUniLoad.Add("")

        LoadList.Add(ElevLoadsTot)
        With Output_List
            If MembUniElevTop.Count > 0 Then
                Dim MembTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Title1} : Uniform Loads", Nothing, Title2, True, True, True)
                With MembTable
                    .Cols.AddCol("Top", "Elev", PublicUnits.Unit.Elevation.Places3, MembUniElevTop)
                    .Cols.AddCol("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, MembUniElevBot)
                    .Cols.AddCol("Uniform", "Load", PublicUnits.Unit.UniformForce.Lb_ft, MembUniLoad)
                    .Cols.AddDouble("Total", "Load", PublicUnits.Unit.Force.Lb_N, LoadList)
                    Output_List.Add(.Output(Nothing, True))
                End With
            End If
            If JtLElev.Count > 0 Then
                ' The joint Total row is added only when joint loads exist; it pairs the label
                ' with the sum of all joint loads.
                JtLElev.Add("Total")
                JtLoadList.Add(JtLoadList.Sum)
                Dim JointTable As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Title1} : Joint Loads", Nothing, Title2, True, True, True)
                With JointTable
                    .Cols.AddCol("Elevation", "", PublicUnits.Unit.Elevation.Places3, JtLElev)
                    .Cols.AddDouble("Load", "", PublicUnits.Unit.Force.Lb_N, JtLoadList)
                    Output_List.Add(.Output(Nothing, True))
                End With
            End If
        End With

        Return Output_List
    End Function
    ''' <summary>
    ''' Writes the loads as analysis-input text. X, Y and Z are direction factors: each non-zero
    ''' factor adds a global-direction component scaled by it, formatted in the given Units.
    ''' </summary>
    Public Function StaadPro_Out(X As Double, Y As Double, Z As Double, Units As String, Consolidate As Boolean) As ClsOutput_Collection
        'Factor is used to create X, Y, or Z components of uniform load
        Dim Out As New ClsOutput_Collection

        Dim JntNum As New List(Of Object)
        Dim JLd As New List(Of Object)
        Dim JLdDesc As New List(Of Object)
        Dim MembNum As New List(Of Object)
        Dim MLdX As New List(Of Object)
        Dim MLdY As New List(Of Object)
        Dim MLdZ As New List(Of Object)
        Dim MLdXDesc As New List(Of Object)
        Dim MLdYDesc As New List(Of Object)
        Dim MLdZDesc As New List(Of Object)

        For Each i As ClsMembJointLoad In Me
            With i
                Select Case .LoadingType
                    Case "Member Uniform Load"
                        Dim t As Double
                        ' A uniform load gets a separate line for each non-zero direction. With X
                        ' = 0 and Y = -1, a 2 lb/in load yields only a UNI GY line for -2 lb/in,
                        ' before unit formatting.
                        If X.IsNotZero Then t = .Load * X : MLdX.Add("UNI GX " & PublicUnits.Unit.UniformForce.Lb_in.SendStrToForm(t, Units, False, False, "", False))
                        If Y.IsNotZero Then t = .Load * Y : MLdY.Add("UNI GY " & PublicUnits.Unit.UniformForce.Lb_in.SendStrToForm(t, Units, False, False, "", False))
                        If Z.IsNotZero Then t = .Load * Z : MLdZ.Add("UNI GZ " & PublicUnits.Unit.UniformForce.Lb_in.SendStrToForm(t, Units, False, False, "", False))
                        ' Number and description are recorded once per uniform load, whichever
                        ' factors are non-zero.
                        MembNum.Add(.Number)
                        MLdXDesc.Add(.Desc)
                        MLdYDesc.Add(.Desc)
                        MLdZDesc.Add(.Desc)
                    Case "Joint Load"
                        ' A joint load becomes a single string with one FX, FY or FZ part per
                        ' non-zero factor, so all three directions share one line; if every factor
                        ' is zero, the string stays empty.
                        Dim s As String = ""
                        If X.IsNotZero Then s &= " FX " & PublicUnits.Unit.Force.Lb_N.SendStrToForm(.Load * X, Units, False, False, "", False)
                        If Y.IsNotZero Then s &= " FY " & PublicUnits.Unit.Force.Lb_N.SendStrToForm(.Load * Y, Units, False, False, "", False)
                        If Z.IsNotZero Then s &= " FZ " & PublicUnits.Unit.Force.Lb_N.SendStrToForm(.Load * Z, Units, False, False, "", False)
                        JLd.Add(s)
                        JLdDesc.Add(.Desc)
                        JntNum.Add(.Number)
                End Select
            End With
        Next

        Dim Assembled As New List(Of Object)
        ' With Consolidate set, each direction's list goes through StaadPro_Consolidate together
        ' with the member numbers and descriptions, and the results are joined in X, then Y, then
        ' Z order.
        If Consolidate Then
            If MLdX.Count > 0 Then Assembled = StaadPro_Consolidate(MembNum, MLdX, MLdXDesc, 1, True)
            If MLdY.Count > 0 Then Assembled.AddRange(StaadPro_Consolidate(MembNum, MLdY, MLdYDesc, 1, True))
            If MLdZ.Count > 0 Then Assembled.AddRange(StaadPro_Consolidate(MembNum, MLdZ, MLdZDesc, 1, True))
        Else
            ' Without consolidation, each line is the member number followed by its load text.
            For i As Integer = 0 To MLdX.Count - 1
                Assembled.Add(MembNum(i).ToString + " " + MLdX(i))
            Next
            For i As Integer = 0 To MLdY.Count - 1
                Assembled.Add(MembNum(i).ToString + " " + MLdY(i))
            Next
            For i As Integer = 0 To MLdZ.Count - 1
                Assembled.Add(MembNum(i).ToString + " " + MLdZ(i))
            Next
        End If

        ' The MEMBER LOAD header and its trailing blank line are written only when there is at
        ' least one member line.
        If Assembled.Count > 0 Then
            Out.AddLine("MEMBER LOAD", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            For i As Integer = 0 To Assembled.Count - 1
                Out.AddLine(CStr(Assembled(i)), Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Next
            Out.AddBlank()
        End If

        Dim JAssem As New List(Of Object)
        If Consolidate Then
            JAssem = StaadPro_Consolidate(JntNum, JLd, JLdDesc, 1, True)
        Else
            For i As Integer = 0 To JLd.Count - 1
                JAssem.Add(JntNum(i).ToString + " " + JLd(i))
            Next
        End If

        ' Likewise, the JOINT LOAD block appears only when joint lines were produced.
        If JAssem.Count > 0 Then
            Out.AddLine("JOINT LOAD", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            For i As Integer = 0 To JAssem.Count - 1
                Out.AddLine(CStr(JAssem(i)), Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Next
            Out.AddBlank()
        End If

        Return Out
    End Function
    ''' <summary>
    ''' Returns a new collection holding each item's ApplyFactor result, in the same order; the list
    ''' of items in this collection is not altered.
    ''' </summary>
    Public Function ApplyFactor(Factor As Double) As ClsMembJointLoad_Collection
        ApplyFactor = New ClsMembJointLoad_Collection
        For Each item As ClsMembJointLoad In Me
            ApplyFactor.Add(item.ApplyFactor(Factor))
        Next
    End Function
End Class
''' <summary>
''' A load record placed by elevation rather than by member or joint number. Depending on
''' LoadingType, one instance holds either a uniform load over an elevation span or a joint load at
''' an elevation, each with a corroded counterpart.
''' </summary>
<Serializable>
Public Class ClsRisMembJointLoad
    Inherits UniversalParent
    Public Property Desc As String
    Public Property LoadingType As String
    Public Property LoadType As String
    Public Property ElevTop As Double
    Public Property ElevBot As Double
    Public Property UniformLoad As Double
    ''' <summary>
    ''' The corroded values run parallel to the regular ones and are scaled together with them by
    ''' ApplyFactor.
    ''' </summary>
    Public Property UniformLoadCorroded As Double

    Public Property Elev As Double
    Public Property JtLoad As Double
    Public Property JtLoadCorroded As Double

    Public Property InclLift As Boolean
    Public Property Filter As String
    ''' <summary>
    ''' Sets this instance up as a uniform load; the joint fields keep whatever values they already
    ''' had.
    ''' </summary>
    Public Sub AddMembUni(_Desc As String, _ElevTop As Double, _ElevBot As Double, _UniformLoad As Double, Optional _UniformLoadCorroded As Double = 0)
        LoadingType = "Member Uniform Load"
        Desc = _Desc
        ElevTop = _ElevTop
        ElevBot = _ElevBot
        UniformLoad = _UniformLoad
        ' A corroded value that IsZero(0.0001) accepts, including the default 0, means none was
        ' given, so the regular load is copied in.
        If _UniformLoadCorroded.IsZero(0.0001) Then
            UniformLoadCorroded = _UniformLoad
        Else
            UniformLoadCorroded = _UniformLoadCorroded
        End If
    End Sub
    ''' <summary>
    ''' Sets this instance up as a joint load at one elevation, with the same fallback for the
    ''' corroded value.
    ''' </summary>
    Public Sub AddJointLd(_Desc As String, _Elev As Double, _JtLoad As Double, Optional _JtLoadCorroded As Double = 0)
        LoadingType = "Joint Load"
        Desc = _Desc
        Elev = _Elev
        JtLoad = _JtLoad
        If _JtLoadCorroded.IsZero(0.0001) Then
            JtLoadCorroded = JtLoad
        Else
            JtLoadCorroded = _JtLoadCorroded
        End If
    End Sub
    ''' <summary>
    ''' Copies each declared property into a new instance, so ApplyFactor can scale the copy without
    ''' touching this one.
    ''' </summary>
    Public Function Clone() As ClsRisMembJointLoad
        Clone = New ClsRisMembJointLoad
        With Clone
            .Desc = Me.Desc
            .LoadingType = Me.LoadingType
            .LoadType = Me.LoadType
            .ElevTop = Me.ElevTop
            .ElevBot = Me.ElevBot
            .UniformLoad = Me.UniformLoad
            .UniformLoadCorroded = Me.UniformLoadCorroded
            .Elev = Me.Elev
            .JtLoad = Me.JtLoad
            .JtLoadCorroded = Me.JtLoadCorroded
            .InclLift = Me.InclLift
            .Filter = Me.Filter
        End With
    End Function
    ''' <summary>
    ''' Any LoadingType other than the exact uniform text, including an unset one, has its joint
    ''' pair scaled instead. For example, factor 1.6 on a uniform load of 10 gives 16, and the
    ''' corroded value is scaled the same way.
    ''' </summary>
    Public Function ApplyFactor(Factor As Double) As ClsRisMembJointLoad
        ApplyFactor = Clone()
        With ApplyFactor
            If .LoadingType = "Member Uniform Load" Then
                .UniformLoad *= Factor
                .UniformLoadCorroded *= Factor
            Else
                .JtLoad *= Factor
                .JtLoadCorroded *= Factor
            End If
        End With
    End Function
End Class
