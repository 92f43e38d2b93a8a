Imports MathNet.Numerics.LinearAlgebra
Imports DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
Imports DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector
Imports devDept.Geometry

<Serializable>
Public Class ClsRisFEA
    Inherits UniversalParent

#Region "Properties"
    Public Property JointDeflections As New ClsJointDefl_Collection
    Public Property KGlobBC As New DenseMatrix(3, 3)
    Public Property KGlob As New DenseMatrix(3, 3)
    Protected Property MGlobBC As New DenseMatrix(3, 3)
    Public Property Loads As New DenseMatrix(3, 3)
    Public Property LoadsBC As New DenseMatrix(3, 3)
    Public Property Defl As New DenseMatrix(3, 3)
    Public Property Config As New ClsConfig With {.Parent = Me}
    Public Property Members As New ClsMemb_Collection

    Public Property Joints As ClsJoint_Collection
        Get
            Return _Joints
        End Get
        Set(value As ClsJoint_Collection)
            _Joints = value
            ' Every member is re-pointed at the joint with the same Num in the new collection. A
            ' member whose joint number is absent ends up with Nothing.
            For Each Memb In Members
                Memb.JointStart = _Joints.FirstOrDefault(Function(x) x.Num = Memb.JointStart.Num)
                Memb.JointEnd = _Joints.FirstOrDefault(Function(x) x.Num = Memb.JointEnd.Num)
            Next
        End Set
    End Property
    Private _Joints As New ClsJoint_Collection With {
        .Parent = Me
    }

#Region " Membjointloads "
    Public Property Masses As New ClsMembJointLoad_Collection With {
        .Parent = Me
    }
    Public Property MemberEndForces As New ClsMembEndForce_Collection With {.Parent = Me}
    Public Property Reactions As New ClsReactions_Collection With {.Parent = Me}

#End Region

#Region " Guys"
    Public Property GuyTensions As New ClsGuyTension_Collection
#End Region

#Region " Misc"
    Public Property Wt As Double
    Protected Property COG As Double
    Public Property Restraints As New ClsJointRestraint_Collection
    Public Property DynModes As New ClsDynMode_Collection
    Public Property LoadInfo As New FEA_LoadInfo.ClsLoadInfo_Collection
    Private Property Lifting As ClsLift
    Private Property IsFreqAnal As Boolean
    Private Property CenterLineTranslation As Vector3D
    Private Property StartJointNumber As Integer
    Private Property StartMemberNumber As Integer

#End Region

#Region " Riser Related"
    Private _Riser As ClsRiser
    Private _RisElems As ClsRisElem_Collection

    <Validation.NoGlobalValidate, Extensions.NoClone, Parents.NoParent>
    Public Property Riser As ClsRiser
        Get
            ' Uses the explicitly set riser first, then the nearest parent riser, then the global
            ' stack's riser.
            Return {_Riser, Parents.FindParent(Of ClsRiser)(Me), GlobalValretroStack.StackSys?.Riser}.FirstValid
        End Get
        Set(value As ClsRiser)
            _Riser = value
        End Set
    End Property

    Public Property RisElems As ClsRisElem_Collection
        Get
            ' While a riser is available its element list is read and written; the local field
            ' applies only when there is no riser.
            Return If(Riser?.RisElems, _RisElems)
        End Get
        Set(value As ClsRisElem_Collection)
            If Riser IsNot Nothing Then
                Riser.RisElems = value
            Else
                _RisElems = value
            End If
        End Set
    End Property

    Public ReadOnly Property RisMasses As ClsRisMembJointLoad_Collection
        Get
            Return Riser?.RisMasses
        End Get
    End Property

    Private ReadOnly Property DynamicMasses As ClsRisMembJointLoad_Collection
        Get
            Return Riser?.DynamicMasses
        End Get
    End Property

#End Region

#End Region

#Region " Constructors"
    Public Sub New()
    End Sub

    Public Sub New(_Riser As ClsRiser, _Config As ClsConfig, _StartJointNumber As Integer, _StartMemberNumber As Integer, _CenterlineTranslation As Vector3D, _Lifting As ClsLift, _FreqAnal As Boolean)
        Riser = _Riser
        StartJointNumber = _StartJointNumber
        StartMemberNumber = _StartMemberNumber
        Config = _Config
        Lifting = _Lifting
        IsFreqAnal = _FreqAnal
        CenterLineTranslation = _CenterlineTranslation

        ' Order matters. Riser joints and members are numbered from StartJointNumber and
        ' StartMemberNumber first, and guy joints follow. Restraints come after both, because
        ' deadman and spring joints are looked up in, or appended to, that numbering.
        SetupJointsMembers_Riser()
        SetupJointsMembers_Guys()
        Members.UpdateJoints(Joints)

        'Set the guy tensions so that deflections and stresses are determined by guy load
        If Riser.IsGuyed AndAlso Lifting Is Nothing Then
            ' Guy tensions are set under a thermal case with load number 0; lifted towers skip
            ' this. The local LoadInfo hides the LoadInfo property here.
            Dim LoadInfo = New FEA_LoadInfo.ClsLoadInfo(0, If(Config.IsHot, "Thermal Hot", "Thermal Cold"), Config.Direction, 0, True)
            Riser.GuySys.Set_Initial_Tensions(LoadInfo, Nothing, GuyTensions)
            Riser.GuySys.GuySets.Set_Guy_Memb_Props(Members, 0, GuyTensions)
        End If

        'Must be at the end because the masses are independent of temp, wind direction
        CreateRestraints()
        ' Frequency analysis uses DynamicMasses, otherwise RisMasses.
        Masses.AddRange((If(IsFreqAnal, DynamicMasses, RisMasses)).ConvertToMembJointLoads(Me, Lifting IsNot Nothing, Nothing, False))
        Apply_Masses_to_MembJoints() 'do this so that masses appear in print out
    End Sub

    Public Function Clone() As ClsRisFEA
        Dim Result As New ClsRisFEA
        ' Riser is shared by reference, not cloned.
        Result.Riser = Riser
        Result.JointDeflections = JointDeflections?.Clone
        Result.KGlobBC = KGlobBC?.Clone
        Result.KGlob = KGlob.Clone
        Result.MGlobBC = MGlobBC?.Clone
        Result.Loads = Loads?.Clone
        Result.LoadsBC = LoadsBC?.Clone
        Result.Defl = Defl?.Clone
        Result.Config = Config?.Clone
        ' Members must be assigned before Joints, because the Joints setter rewires the cloned
        ' members onto the cloned joints. Swapping the two lines leaves members pointing at the
        ' source's joints.
        Result.Members = Members?.Clone
        Result.Joints = Joints?.Clone
        Result.Masses = Masses?.Clone
        Result.MemberEndForces = MemberEndForces?.Clone
        Result.Reactions = Reactions?.Clone
        Result.GuyTensions = GuyTensions?.Clone
        Result.Wt = Wt
        Result.COG = COG
        Result.Restraints = Restraints?.Clone
        Result.DynModes = DynModes?.Clone
        Result.LoadInfo = LoadInfo?.Clone
        Result.Lifting = Lifting?.Clone
        Result.IsFreqAnal = IsFreqAnal
        Result.CenterLineTranslation = CenterLineTranslation?.Clone
        Result.StartJointNumber = StartJointNumber
        Result.StartMemberNumber = StartMemberNumber
        Result.SupportsDeadmen = SupportsDeadmen?.Clone()
        Return Result.With()
    End Function

#End Region

#Region " Restraints"
    Public Sub CreateRestraints()
        If Lifting IsNot Nothing Then CreateRestraintsLift() Else CreateRestraintsOperating()
    End Sub

    Private Sub CreateRestraintsOperating()
        For Each Support In Riser.Supports
            Dim NewSupport = Support.Clone
            With NewSupport
                ' Looks up the joint at X = 0, Z = 0 with Y equal to the support elevation.
                Dim JointNum As Integer = Joints.FindJointNum(0.0, .Elevation, 0.0, False)

                'replace Guide w/ Gap with Guide if Modal Analysis is being run
                If IsFreqAnal AndAlso IsGap() Then
                    If .SupportType = "Guide w/ Gap" Then
                        'has gaps that are engaged, replace with just a guide
                        If Config.GapsEngaged Then
                            .SupportType = "Guide"
                            'replace with no support at all
                        Else
                            .SupportType = Nothing
                        End If
                    End If
                End If

                ' A support whose clone ends with no type gets no restraint.
                If .SupportType IsNot Nothing Then
                    If IsFreqAnal AndAlso .SupportType = "Guide w/ Displacement" Then
                        .DisplacementX.Inches.Value = 0.0
                        .SupportType = "Guide"
                    End If
                    RestraintAdd(JointNum, NewSupport)
                    Support.RestraintJointNumbers = NewSupport.RestraintJointNumbers
                End If
            End With
        Next
        ' Deadman springs go on after the supports and skip any deadman joint that already carries
        ' a restraint.
        CreateRestraintsDeadmen()
    End Sub
    Public Property SupportsDeadmen As New ClsSupport_Collection

    Private Sub CreateRestraintsDeadmen()
        SupportsDeadmen.Clear()
        If Riser.GuySys Is Nothing OrElse Not Riser.GuySys.NumGuys > 0 Then Return

        ' Use a list to track unique DM_Num values
        Dim UniqueDmNums As New List(Of Integer)

        For i = 0 To Riser.GuySys.NumGuys - 1
            Dim GuySet = Riser.GuySys.GuySets(i)

            ' Check if the DM_Num is already processed
            If Not GuySet.DM_Num.In(UniqueDmNums) Then
                UniqueDmNums.Add(GuySet.DM_Num)

                For k = 0 To Riser.GuySys.GuysPerSet - 1
                    If GuySet.DM_Num = -1 Then Continue For ' No more deadmen for this tower
                    Dim DM = Riser.GuySys.DMSets(GuySet.DM_Num)(k)
                    Dim JointNumDeadman = GuySet.JointNum_DM(k)
                    If Not Restraints.DoesJtNumExist(JointNumDeadman) Then
                        Dim Desc = $"DM {i + 1}-{k + 1}"
                        Dim NewDeadman As New ClsSupport("Deadman Spring(s)", Desc, 1, 1, 1, 0, 0, 0) With {.Springs = DM.Springs}
                        AddSpring(JointNumDeadman, "X", NewDeadman, 1)
                        AddSpring(JointNumDeadman, "Y", NewDeadman, 1)
                        AddSpring(JointNumDeadman, "Z", NewDeadman, 1)
                        ' The three AddSpring calls append exactly two joints each, so the last
                        ' six joints are this deadman's spring joints. Anything else appended
                        ' between the calls would break this.
                        NewDeadman.RestraintJointNumbers = Joints.TakeLast(6).Select(Function(jj) jj.Num).ToListOfInteger
                        NewDeadman.JointNumber = JointNumDeadman
                        SupportsDeadmen.Add(NewDeadman)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lift points are found by position along the riser axis at RiserAngle. When offsets are used,
    ''' they are found instead by the descriptions written in SetupJointsMembers_RiserLifting
    ''' ("Lifting Pt", "Tailing Lug").
    ''' </summary>
    Private Sub CreateRestraintsLift()
        Dim RiserAngle As Double = Config.RiserAngle

        Dim LiftUpr As Double = Lifting.LiftUpr
        Dim LiftUprX As Double = LiftUpr * Math.Cos(ValretroFunctions.DegToRad(RiserAngle))
        Dim LiftUprY As Double = LiftUpr * Math.Sin(ValretroFunctions.DegToRad(RiserAngle))
        Dim LiftUprJointNum = If(Lifting.UprLongOffset > 0, Joints.FindJointNumsWithDescs("Lifting").First, Joints.FindJointNum(LiftUprX, LiftUprY, 0.0, False))

        ' Below 90° the upper point takes four restraint flags and the lower point one; at 90°
        ' only the upper point is held, with all six.
        If Config.RiserAngle < 90.0 Then
            Dim LiftLwr As Double = Lifting.LiftLwr
            Dim LiftLwrX As Double = LiftLwr * Math.Cos(ValretroFunctions.DegToRad(RiserAngle))
            Dim LiftLwrY As Double = LiftLwr * Math.Sin(ValretroFunctions.DegToRad(RiserAngle))
            ' With LwrRadOffset ≤ 0 the tailing lug joint still exists at the default 0.35 offset,
            ' but the restraint goes on the riser joint at LiftLwr.
            Dim LiftLwrJointNum = If(Lifting.LwrRadOffset <= 0, Joints.FindJointNum(LiftLwrX, LiftLwrY, 0.0, False), Joints.FindJointNumsWithDescs("Tailing").First)

            Restraints.Add(LiftUprJointNum, "Upper Lift Point", True, True, True, True, False, False, 0, 0)
            Restraints.Add(LiftLwrJointNum, "Lower Lift Point", False, True, False, False, False, False, 0, 0)
        Else 'fully vertical, upper lift point supported in all directions
            Restraints.Add(LiftUprJointNum, "Upper Lift Point", True, True, True, True, True, True, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' True when any support is a Guide w/ Gap with a gap larger than 0.0001.
    ''' </summary>
    Private Function IsGap() As Boolean
        Return Riser.Supports.Any(Function(Support) _
        Support.SupportType = "Guide w/ Gap" AndAlso
        Support.Gap.IsNotZero(0.0001))
    End Function

    Private Sub RestraintAdd(JointNum As Integer, Support As ClsSupport)
        Select Case Support.SupportType
            Case "Fixed w/ Spring(s)"
                AddSpring(JointNum, "X", Support, 1)
                AddSpring(JointNum, "Y", Support, 1)
                AddSpring(JointNum, "Z", Support, 1)
                ' Three axes at two joints each: the last six joints belong to this support.
                Support.RestraintJointNumbers = Joints.TakeLast(6).Select(Function(j) j.Num).ToListOfInteger
            Case "Guide w/ Spring"
                AddSpring(JointNum, "X", Support, 1)
                AddSpring(JointNum, "Z", Support, 1)
                ' Two axes at two joints each: the last four joints belong to this support.
                Support.RestraintJointNumbers = Joints.TakeLast(4).Select(Function(j) j.Num).ToListOfInteger
            Case Else 'remaining types of supports are handled the same
                Restraints.Add(JointNum, Support)
                Support.RestraintJointNumbers = New List(Of Integer) From {JointNum}
        End Select
    End Sub

    ''' <summary>
    ''' Each call appends two joints 1 in on either side of the joint along Axis, a SPRING member
    ''' from the joint to each, and full fixity at each new joint. That is two joints, two members
    ''' and two restraints per call. Axis is case-insensitive. An unknown JointNum leaves j as
    ''' Nothing, and the first use of j throws.
    ''' </summary>
    Private Sub AddSpring(JointNum As Integer, Axis As String, Support As ClsSupport, SpringFactor As Double)

        'Create 2 dummy joints 1 inch apart
        'then create a dummy member to represent the spring between the 2 dummy joints
        'then fix the 2nd dummy joint in all 6 DOF

        Axis = Axis.ToUpper
        Dim ValidAxes As New List(Of String) From {"X", "Y", "Z"}
        If Not ValidAxes.Contains(Axis) Then Throw New Exception("ClsRisFEA.AddSpring: Axis must be X, Y, or Z")

        Dim j = Joints.FirstOrDefault(Function(x) x.Num = JointNum)

        Joints.Add(Riser?.Name, Joints.MaxJointNum + 1, j.X.Inches + If(Axis = "X", 1, 0), j.Y.Inches + If(Axis = "Y", 1, 0), j.Z.Inches + If(Axis = "Z", 1, 0), 0, "Spring Support", Nothing)
        Members.Add(Members.MaxMembNum + 1, j, Joints.Last, "SPRING", Support, SpringFactor)
        ' The joint just added has the highest number, so MaxJointNum addresses it.
        Restraints.Add(Joints.MaxJointNum, Support.Description, True, True, True, True, True, True, 0, 0, Nothing, Support)

        Joints.Add(Riser?.Name, Joints.MaxJointNum + 1, j.X.Inches + If(Axis = "X", -1, 0), j.Y.Inches + If(Axis = "Y", -1, 0), j.Z.Inches + If(Axis = "Z", -1, 0), 0, "Spring Support", Nothing)
        Members.Add(Members.MaxMembNum + 1, j, Joints.Last, "SPRING", Support, SpringFactor)
        Restraints.Add(Joints.MaxJointNum, Support.Description, True, True, True, True, True, True, 0, 0, Nothing, Support)
    End Sub

#End Region

#Region " Masses"
    ''' <summary>
    ''' Clearing first makes Apply_Masses_to_MembJoints repeatable without double counting.
    ''' </summary>
    Private Sub Clear_Masses_On_MembJoints()
        Dim JointIndex As Integer

        For JointIndex = 0 To Joints.Count - 1
            Dim Joint = Joints(JointIndex)
            Joint.Mass = 0
        Next
        For Each Memb In Members
            Memb.Mass.Lb.Value = 0
        Next
    End Sub

    Public Sub Apply_Masses_to_MembJoints()
        Clear_Masses_On_MembJoints()
        Dim JointNum As Integer
        For MassIndex As Integer = 0 To Masses.Count - 1
            Dim Mass = Masses(MassIndex)
            ' Joint loads add directly; member uniform loads in the second pass add Load × L.
            ' Example: 2 lb/in on a 120 in member gives 240 lb.
            If Mass.LoadingType = "Joint Load" Then
                JointNum = Mass.Number
                Dim Joint = Joints(Joints.FindJointNumIndex(JointNum))
                Joint.Mass += Mass.Load
            End If
            Mass = Nothing
        Next
        For MassIndex = 0 To Masses.Count - 1
            Dim Mass = Masses(MassIndex)
            If Mass.LoadingType = "Member Uniform Load" Then
                Dim MembIndex = Members.FindMemberNumIndex(Mass.Number)
                Dim Memb = Members(MembIndex)
                Memb.Mass.Lb.Value += Memb.L.Inches * Mass.Load
            End If
            Mass = Nothing
        Next
    End Sub

#End Region

#Region " Matrix Setup"

#Region " Global Stiffness"
    Private Sub GlobStiffMatrix(ByRef Kglob As DenseMatrix, ByRef Mglob As DenseMatrix)
        Dim KSize As Integer
        Dim Memb As ClsMemb
        Dim KLoc, KGlobMemb, AMatrix, MLoc, MGlobMemb As DenseMatrix
        ' Six DOF per joint, three translations then three rotations, so 20 joints give 120×120 K
        ' and M. Both are rebuilt from zero on every call.
        KSize = (Joints.Count) * 6
        AMatrix = New DenseMatrix(12, 12)
        Kglob = New DenseMatrix(KSize, KSize)
        Mglob = New DenseMatrix(KSize, KSize)
        For Each Memb In Members
            Dim JointStart = Joints.FindInst(Memb.JointStart.Num)
            Dim JointEnd = Joints.FindInst(Memb.JointEnd.Num)
            With Memb
                KLoc = .Local_Stiff_Matrix
                'divide weight by 386.4 to get the mass
                Dim TotalWeight = GetTotalWeight(.Mass.Lb, JointStart, JointEnd)
                ' 386.4 is gravity in in/s², so weight in lb becomes mass in lb·s²/in, consistent
                ' with the inch units of K. Example: 772.8 lb → 2.0.
                Dim MemberMass = TotalWeight / 386.4
                MLoc = .Local_Mass_Matrix(MemberMass)

                PopulateAMatrix(AMatrix, .A1, .A2, .A3, .A4, .A5, .A6, .A7, .A8, .A9)

                Dim ATranspose = DirectCast(AMatrix.Transpose, DenseMatrix)
                ' Shear releases permute the local K and M before the A transformation; moment
                ' releases permute the already transformed 12×12 matrices. Each step swaps K and M
                ' identically, so they stay paired.
                If .HasShearRelease Then 'Account for any shear transfer releases
                    HandleShearReleases(KLoc, MLoc, Memb)
                End If

                ' Member stiffness and mass go to global axes as Aᵀ·K·A and Aᵀ·M·A.
                KGlobMemb = DirectCast(ATranspose.Multiply(KLoc.Multiply(AMatrix)), DenseMatrix)
                MGlobMemb = DirectCast(ATranspose.Multiply(MLoc.Multiply(AMatrix)), DenseMatrix)
                If .HasMomentRelease Then 'Account for any moment transfer releases
                    HandleMomentReleases(KGlobMemb, MGlobMemb, Memb)
                End If
            End With
            ' The global block is found from the joint's list position, as restraints, loads and
            ' results index by FindJointNumIndex: the joint at index i owns rows and columns 6i to
            ' 6i+5. Example: index 3 → rows 18 to 23.
            Dim StartIndex = Joints.FindJointNumIndex(JointStart.Num) * 6
            Dim EndIndex = Joints.FindJointNumIndex(JointEnd.Num) * 6

            'Determine the Kglob matrix for this member and add it to the
            'system stiffness matrix for the structure (KGlob)
            'Sample of KLoc, a 12x12 matrix
            'col0,col1,col2  ______________________ ,col9,col10, col11
            '# 1, # 2, # 3   ______________________ , 10,  11,   12
            For j = 0 To 11
                Dim JG As Integer
                If j < 6 Then
                    JG = StartIndex + j
                Else
                    JG = EndIndex + j - 6
                End If
                For k = 0 To 11
                    Dim KG As Integer
                    If k < 6 Then
                        KG = StartIndex + k
                    Else
                        KG = EndIndex + k - 6
                    End If
                    ' Overlapping blocks accumulate, so a joint shared by several members sums
                    ' their contributions.
                    Kglob(JG, KG) += KGlobMemb(j, k)
                    Mglob(JG, KG) += MGlobMemb(j, k)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' A joint's lumped mass is shared equally among the members attached to it, so summing over
    ''' all members counts each joint mass once. Example: 300 lb at a joint with three members adds
    ''' 100 lb to each.
    ''' </summary>
    Private Function GetTotalWeight(memberMass As Double, jointStart As ClsJoint, jointEnd As ClsJoint) As Double
        Dim numMembsStart As Integer = Members.NumMembsConnectedToJoint(jointStart.Num, True, True)
        Dim jointMassStart As Double = jointStart.Mass / numMembsStart
        Dim numMembsEnd As Integer = Members.NumMembsConnectedToJoint(jointEnd.Num, True, True)
        Dim jointMassEnd As Double = jointEnd.Mass / numMembsEnd

        Return jointMassStart + jointMassEnd + memberMass
    End Function

    ''' <summary>
    ''' Writes the 3×3 block Values(0..8), row by row, onto the four diagonal blocks of the 12×12
    ''' matrix at offsets 0, 3, 6 and 9. Off-diagonal blocks are never written, so reusing AMatrix
    ''' across members leaves them at zero.
    ''' </summary>
    Private Sub PopulateAMatrix(ByRef Amatrix As DenseMatrix, ParamArray Values() As Double)

        Dim AMatrixPos() As Integer = {0, 3, 6, 9}
        For I = 0 To 3
            Dim AMatrixValues() As Double
            AMatrixValues = Values
            Amatrix(AMatrixPos(I), AMatrixPos(I)) = AMatrixValues(0)
            Amatrix(AMatrixPos(I), AMatrixPos(I) + 1) = AMatrixValues(1)
            Amatrix(AMatrixPos(I), AMatrixPos(I) + 2) = AMatrixValues(2)
            Amatrix(AMatrixPos(I) + 1, AMatrixPos(I)) = AMatrixValues(3)
            Amatrix(AMatrixPos(I) + 1, AMatrixPos(I) + 1) = AMatrixValues(4)
            Amatrix(AMatrixPos(I) + 1, AMatrixPos(I) + 2) = AMatrixValues(5)
            Amatrix(AMatrixPos(I) + 2, AMatrixPos(I)) = AMatrixValues(6)
            Amatrix(AMatrixPos(I) + 2, AMatrixPos(I) + 1) = AMatrixValues(7)
            Amatrix(AMatrixPos(I) + 2, AMatrixPos(I) + 2) = AMatrixValues(8)
        Next
    End Sub

    ''' <summary>
    ''' Each released shear DOF (1-based 2, 3, 8, 9) is swapped with the next slot counting down
    ''' from 12, in the order end-Z, end-Y, start-Z, start-Y. Example: FzRelEnd and FyRelStart →
    ''' 9↔12, then 2↔11. Only rows 1–4 and columns 1–2 of TransReleases are used.
    ''' </summary>
    Private Sub HandleShearReleases(ByRef KLocTran As DenseMatrix, ByRef MLocTran As DenseMatrix, ByRef Memb As ClsMemb)
        Dim TValue As Short, RelCounter As Short
        Dim TransReleases(12, 12) As Long
        Dim reeldx As Integer
        TValue = 12
        If Memb.FyRelStart Or Memb.FzRelStart Or Memb.FyRelEnd Or Memb.FzRelEnd Then
            RelCounter = 0
            With Memb
                If .FzRelEnd Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 9
                    TransReleases(RelCounter, 2) = TValue
                    TValue = CShort(TValue - 1)
                End If
                If .FyRelEnd Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 8
                    TransReleases(RelCounter, 2) = TValue
                    TValue = CShort(TValue - 1)
                End If
                If .FzRelStart Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 3
                    TransReleases(RelCounter, 2) = TValue
                    TValue = CShort(TValue - 1)
                End If
                If .FyRelStart Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 2
                    TransReleases(RelCounter, 2) = TValue
                End If
                For reeldx = 1 To RelCounter
                    SwapColumns(KLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapRows(KLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapColumns(MLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapRows(MLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Same scheme for moment DOFs 5, 6, 11 and 12. DOF 12 already sits in the last slot, so
    ''' MzRelEnd swaps it with itself but still moves the next release to slot 11. Example: MzRelEnd
    ''' and MyRelStart → 12↔12, then 5↔11.
    ''' </summary>
    Private Sub HandleMomentReleases(ByRef KLocTran As DenseMatrix, ByRef MLocTran As DenseMatrix, ByRef Memb As ClsMemb)
        Dim TValue As Short, RelCounter As Short
        Dim TransReleases(12, 12) As Long
        Dim reeldx As Integer
        TValue = 12
        If Memb.MyRelStart Or Memb.MzRelStart Or Memb.MyRelEnd Or Memb.MzRelEnd Then
            RelCounter = 0
            With Memb
                If .MzRelEnd Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 12
                    TransReleases(RelCounter, 2) = 12
                    TValue = CShort(TValue - 1)
                End If
                If .MyRelEnd Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 11
                    TransReleases(RelCounter, 2) = TValue
                    TValue = CShort(TValue - 1)
                End If
                If .MzRelStart Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 6
                    TransReleases(RelCounter, 2) = TValue
                    TValue = CShort(TValue - 1)
                End If
                If .MyRelStart Then
                    RelCounter = RelCounter + 1
                    TransReleases(RelCounter, 1) = 5
                    TransReleases(RelCounter, 2) = TValue
                End If
                For reeldx = 1 To RelCounter
                    SwapColumns(KLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapRows(KLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapColumns(MLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                    SwapRows(MLocTran, TransReleases(reeldx, 1) - 1, TransReleases(reeldx, 2) - 1)
                Next
            End With
        End If
    End Sub

    Private Sub SwapRows(ByRef Mat As DenseMatrix, Row1 As Integer, Row2 As Integer)
        Dim Temp = Mat.Row(Row1).Clone
        Mat.SetRow(Row1, Mat.Row(Row2))
        Mat.SetRow(Row2, Temp)
    End Sub

    Private Sub SwapColumns(ByRef Mat As DenseMatrix, Col1 As Integer, Col2 As Integer)
        Dim Temp = Mat.Column(Col1).Clone
        Mat.SetColumn(Col1, Mat.Column(Col2))
        Mat.SetColumn(Col2, Temp)
    End Sub
#End Region

#Region " Boundary Conditions for Supports or for Lifting"

    ''' <summary>
    ''' Rebuilds K and M from scratch, so it must be re-run after members, masses or restraints
    ''' change, and before Solve_Modes. Gap displacements are consumed on each call, so two calls in
    ''' a row need not give the same restrained system.
    ''' </summary>
    Public Sub Setup_Matrices(ByRef Loads_bc As DenseMatrix, IsVortexLoad As Boolean)
        GlobStiffMatrix(KGlobBC, MGlobBC)
        ' KGlob must be copied before any restraint is applied, so it keeps the unrestrained
        ' stiffness after KGlobBC has restrained rows and columns zeroed.
        KGlob = KGlobBC.Clone
        'Restraints can cause a previous gap to become engaged, like how a displacement-only guy will keep loading until
        'A gap becomes engaged.
        For Each Restraint In Restraints
            ' Any restraint with an active gap and a prescribed X displacement sets Dx = Gap on
            ' every other engaged gap restraint whose Dx is still near zero. Without a prescribed
            ' Dx, the same is done for Dz. ApplyRestraintForForceType consumes and clears these
            ' values, so this block must run before the application loop below.
            If Restraint.Gap.IsNotZero AndAlso Restraint.Dx.IsNotZero Then
                For Each OtherRestraint In Restraints
                    If Not OtherRestraint Is Restraint Then
                        If OtherRestraint.Gap.IsNotZero AndAlso OtherRestraint.GapEngaged AndAlso OtherRestraint.Dx.IsZero(0.0001) Then
                            OtherRestraint.Dx = OtherRestraint.Gap
                        End If
                    End If
                Next
            ElseIf Restraint.Gap.IsNotZero Then
                For Each OtherRestraint In Restraints
                    If Not OtherRestraint Is Restraint Then
                        If OtherRestraint.Gap.IsNotZero AndAlso OtherRestraint.GapEngaged AndAlso OtherRestraint.Dz.IsZero(0.0001) Then
                            OtherRestraint.Dz = OtherRestraint.Gap
                        End If
                    End If
                Next
            End If
        Next


        For Each Restraint In Restraints
            If Restraint.IsValid Then
                ApplyRestraintForForceType(Joints.FindJointNumIndex(Restraint.JointNum), Restraint, Loads_bc, IsVortexLoad)
            End If
        Next
    End Sub

    Private Sub ApplyRestraintForForceType(JointIndex As Integer, Restraint As ClsJointRestraint, ByRef Loads_bc As DenseMatrix, IsVortexLoad As Boolean)
        ' In a vortex case the X restraint always uses Dx without clearing it and the Z restraint
        ' carries the gap logic; otherwise the roles swap. Y and all rotations are always held at
        ' zero.
        If Restraint.Fx AndAlso Not IsVortexLoad Then
            If Restraint.Gap.IsNotZero AndAlso Restraint.Dx.IsNotZero Then
                DelMatrixRestraint(JointIndex, 1, Loads_bc, Restraint.Dx)
                ' Gap restraints use Dx once. It is cleared after being applied, so a second
                ' Setup_Matrices call holds this DOF at zero instead of at the gap.
                Restraint.Dx = 0
            Else
                DelMatrixRestraint(JointIndex, 1, Loads_bc, Restraint.Dx)
            End If
        ElseIf Restraint.Fx Then
            DelMatrixRestraint(JointIndex, 1, Loads_bc, Restraint.Dx)
        End If
        If Restraint.Fy Then DelMatrixRestraint(JointIndex, 2, Loads_bc, 0)
        If Restraint.Fz AndAlso IsVortexLoad Then
            If Restraint.Gap.IsNotZero AndAlso Restraint.Dz.IsNotZero Then
                DelMatrixRestraint(JointIndex, 3, Loads_bc, Restraint.Dz)
                ' Same one-shot use of Dz for gap restraints in a vortex case.
                Restraint.Dz = 0
            Else
                DelMatrixRestraint(JointIndex, 3, Loads_bc, Restraint.Dz)
            End If
        ElseIf Restraint.Fz Then
            DelMatrixRestraint(JointIndex, 3, Loads_bc, Restraint.Dz)
        End If

        If Restraint.Mx Then DelMatrixRestraint(JointIndex, 4, Loads_bc, 0)
        If Restraint.My Then DelMatrixRestraint(JointIndex, 5, Loads_bc, 0)
        If Restraint.Mz Then DelMatrixRestraint(JointIndex, 6, Loads_bc, 0)
    End Sub

    ''' <summary>
    ''' Restraint by elimination: the DOF's row and column are zeroed in both KGlobBC and MGlobBC
    ''' and a 1 is put on each diagonal. KGlobBC stays square and non-singular in that row, and the
    ''' DOF is decoupled from every other one.
    ''' </summary>
    Private Sub DelMatrixRestraint(ByVal JtIndex As Long, ByVal ForceType As Integer, ByRef Loads_bc As DenseMatrix, Optional RestraintDisplacement As Double = 0)
        ValidateJointIndex(JtIndex)
        ' ForceType 1–6 maps to Fx, Fy, Fz, Mx, My and Mz. Example: joint index 2, ForceType 3 →
        ' row 14.
        Dim RowColIndex As Integer = 6 * JtIndex + (ForceType - 1)
        AdjustLoadsForRestraint(Loads_bc, JtIndex, RestraintDisplacement, RowColIndex, ForceType)
        ZeroOutMatrixColumns(RowColIndex)
        'For the KGlobBC matrix
        KGlobBC(RowColIndex, RowColIndex) = 1
        'For the MGlobBC matrix
        MGlobBC(RowColIndex, RowColIndex) = 1
    End Sub

    ''' <summary>
    ''' Only shows a message for a negative index; DelMatrixRestraint continues with the same index
    ''' afterwards.
    ''' </summary>
    Private Sub ValidateJointIndex(ByVal JtIndex As Long)
        Select Case JtIndex
            Case Is < 0
                ValretroBox.Show("There was an error, a boundary condition is being " _
                      & "applied to a joint that doesn't exist. Please email file to support@vendor.example .", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")

            Case Else
        End Select
    End Sub

    Private Sub ZeroOutMatrixColumns(ByVal RowColIndex As Integer)
        For i = 0 To KGlobBC.RowCount - 1
            KGlobBC(i, RowColIndex) = 0
            KGlobBC(RowColIndex, i) = 0
            MGlobBC(i, RowColIndex) = 0
            MGlobBC(RowColIndex, i) = 0
        Next
    End Sub

    Private Sub AdjustLoadsForRestraint(ByRef Loads_bc As DenseMatrix, JtIndex As Long, RestraintDisplacement As Double, RowColIndex As Integer, ForceType As Integer)
        'Modify the loads by adding the displacment if the loads_bc matrix has been created (matches size of the KGlobBC Matrix).
        If Loads_bc.RowCount <> KGlobBC.RowCount Then
            Exit Sub
        End If
        Dim RestrainedRow As Integer = JtIndex * 6 + (ForceType - 1)
        For i = 0 To Loads_bc.ColumnCount - 1 'loop through all load cases
            If RestraintDisplacement.IsNotZero Then
                For j As Integer = 0 To Loads_bc.RowCount - 1 'for each displaced row, adjust all others with the displacement value
                    ' For a prescribed displacement d at row r, every other row j has K(j,r)·d
                    ' subtracted and row r is set to d. K(j,r) is read from KGlobBC before column r
                    ' is zeroed, so rows restrained earlier (already zero there) are left alone. Row
                    ' r of KGlobBC is then zero except the unit diagonal, so the solved value there
                    ' equals the final load entry in that row.
                    ' Example: d = 0.25 in, K(j,r) = 4000 lb/in → 1000 lb removed from row j.
                    Loads_bc(j, i) = If(j = RestrainedRow, RestraintDisplacement, Loads_bc(j, i) - KGlobBC(j, RestrainedRow) * RestraintDisplacement)
                Next
            Else
                ' With zero displacement only the restrained row is cleared, since K(j,r)·0 leaves
                ' the other rows unchanged.
                Loads_bc(RowColIndex, i) = 0
            End If
        Next
    End Sub

#End Region

#Region " Reactions, etc."
    ''' <summary>
    ''' 6 × joints after Setup_Matrices; 3 before it, from the default 3×3 matrix.
    ''' </summary>
    Public Function NEQ() As Integer
        Return KGlobBC.RowCount
    End Function

    ''' <summary>
    ''' Negates all six components of every reaction in place.
    ''' </summary>
    Public Sub Flip_All_Signs(ByRef Reacs As ClsReactions_Collection)
        For Each Reac In Reacs
            With Reac
                .Fx.Pounds.Value = -.Fx.Pounds
                .Fy.Pounds.Value = -.Fy.Pounds
                .Fz.Pounds.Value = -.Fz.Pounds

                .Mx.PoundInch.Value = -.Mx.PoundInch
                .My.PoundInch.Value = -.My.PoundInch
                .Mz.PoundInch.Value = -.Mz.PoundInch
            End With
        Next
    End Sub

    ''' <summary>
    ''' LoadMatrix_NoBC must be the load matrix before restraints. Each restrained component starts
    ''' at minus its applied load, then member end forces in global axes are added, so reaction =
    ''' sum of member forces − applied load. Each column is one load case, numbered from 1.
    ''' </summary>
    Public Sub Calc_MembForces_Reactions(ByRef MembEndForces As ClsMembEndForce_Collection, ByRef Reacs As ClsReactions_Collection,
                                         ByRef LoadMatrix_NoBC As DenseMatrix, Optional Iteration As Integer = 0)
        Dim ColCounter, LoadNum As Integer

        For ColCounter = 0 To LoadMatrix_NoBC.ColumnCount - 1
            LoadNum = ColCounter + 1

            'since the eigenvectors have normalized displacements (partially?) they will not give the correct solution for the reactions
            'So you have to subtract out the forces without boundary conditions to get the reactions due to the load.
            For Each Restraint In Restraints
                If Restraint.IsValid Then
                    Dim RowIndex = MatrixRow(Joints.FindJointNumIndex(Restraint.JointNum), 1)
                    Dim Rxx = If(Restraint.Fx, -LoadMatrix_NoBC(RowIndex, ColCounter), 0)
                    Dim Ryy = If(Restraint.Fy, -LoadMatrix_NoBC(RowIndex + 1, ColCounter), 0)
                    Dim Rzz = If(Restraint.Fz, -LoadMatrix_NoBC(RowIndex + 2, ColCounter), 0)
                    Dim Mxx = If(Restraint.Mx, -LoadMatrix_NoBC(RowIndex + 3, ColCounter), 0)
                    Dim Myy = If(Restraint.My, -LoadMatrix_NoBC(RowIndex + 4, ColCounter), 0)
                    Dim Mzz = If(Restraint.Mz, -LoadMatrix_NoBC(RowIndex + 5, ColCounter), 0)
                    Reacs.Add(Restraint.JointNum, LoadNum, Rxx, Ryy, Rzz, Mxx, Myy, Mzz, -1, Nothing)
                Else
                    Reacs.Add(Restraint.JointNum, LoadNum, 0, 0, 0, 0, 0, 0, -1, Nothing)
                End If
            Next

            For Each Memb In Members
                MembEndForces.AddRange(MemberForces(Memb, LoadNum, Reacs, Iteration, Memb.Tags))
                ' Runs after each member, so a vertical member is matched against the reactions
                ' accumulated from the members processed so far.
                ForceMemberEndForcesToMatchReactions(MembEndForces, Reacs, Memb, LoadNum, Iteration)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Works from global joint displacements in Defl; the A1–A9 terms inside each formula turn them
    ''' to local axes, so no separate transformation is done. DL and MF are 1-based, and index 0 is
    ''' unused.
    ''' </summary>
    Private Function MemberForces(ByVal _Memb As ClsMemb, LoadNum As Integer, ByRef Reacs As ClsReactions_Collection, Iteration As Integer, Tags As List(Of String)) As ClsMembEndForce_Collection
        With _Memb
            Dim StartJointIndex = Joints.FindJointNumIndex(.JointStart.Num)
            Dim EndJointIndex = Joints.FindJointNumIndex(.JointEnd.Num)

            'Find the joint display based on the member display given
            'need joint displacements in local coordinates
            'Remember that DL (6) is your joint deflections for this member (start joint and end joint) in local coordinates.
            Dim DL(12) As Double
            DL(1) = Defl(StartJointIndex * 6 + 0, LoadNum - 1) ' correctly access joint start x value matrix
            DL(2) = Defl(StartJointIndex * 6 + 1, LoadNum - 1) ' correctly access joint start y value matrix
            DL(3) = Defl(StartJointIndex * 6 + 2, LoadNum - 1) ' correctly access joint start z value matrix
            DL(4) = Defl(StartJointIndex * 6 + 3, LoadNum - 1) ' correctly access joint start xx value matrix
            DL(5) = Defl(StartJointIndex * 6 + 4, LoadNum - 1) ' correctly access joint start yy value matrix
            DL(6) = Defl(StartJointIndex * 6 + 5, LoadNum - 1) ' correctly access joint start zz value matrix
            DL(7) = Defl(EndJointIndex * 6 + 0, LoadNum - 1) ' correctly access joint end x value matrix
            DL(8) = Defl(EndJointIndex * 6 + 1, LoadNum - 1) ' correctly access joint end y value matrix
            DL(9) = Defl(EndJointIndex * 6 + 2, LoadNum - 1) ' correctly access joint end z value matrix
            DL(10) = Defl(EndJointIndex * 6 + 3, LoadNum - 1) ' correctly access joint end xx value matrix
            DL(11) = Defl(EndJointIndex * 6 + 4, LoadNum - 1) ' correctly access joint end yy value matrix
            DL(12) = Defl(EndJointIndex * 6 + 5, LoadNum - 1) ' correctly access joint end zz value matrix
            Dim ALPHA As Double = .AEOL.PoundPerInch.Value 'EA/L
            Dim GAMMA As Double = .GIOL.PoundInch.Value   'GJ/L
            ' BETA1 = EIz/L, BETA3 = 2EIz/L, BETA4 = 6EIz/L² and BETA5 = 12EIz/L³; BETA2, 6, 7 and
            ' 8 are the same with Iy. Example: E = 29e6 psi, Iz = 100 in⁴, L = 100 in → BETA4 =
            ' 1.74e6, BETA5 = 34,800.
            Dim BETA1 As Double = .E.PSI * .Iz.InchesToFourth / .L.Inches
            Dim BETA2 As Double = .E.PSI * .Iy.InchesToFourth / .L.Inches
            Dim BETA3 As Double = 2 * BETA1
            Dim BETA4 As Double = 6 * BETA1 / .L.Inches
            Dim BETA5 As Double = 2 * BETA4 / .L.Inches
            Dim BETA6 As Double = 2 * BETA2
            Dim BETA7 As Double = 6 * BETA2 / .L.Inches
            Dim BETA8 As Double = 2 * BETA7 / .L.Inches
            'Isolate the local forces based on local member displacements (it's the multiplication of stiffness x disp.)
            'where the stiffness needed above starts at v(1) to v(12)
            '
            'and the displacements needed above (Vl()) start at v1(1) to v1(6), then Vl(1) to Vl(6)
            Dim MF(12) As Double
            'Remember that Mf(1,6) will be your forces local for Startjointnumber and Mf(7,12) will be your forces local for EndJointNumber

            MF(1) = ALPHA * ((DL(1) - DL(7)) * .A1 + (DL(2) - DL(8)) * .A2 + (DL(3) - DL(9)) * .A3)
            MF(2) = BETA4 * ((DL(4) + DL(10)) * .A7 + (DL(6) + DL(12)) * .A9) + BETA5 * ((DL(1) - DL(7)) * .A4 + (DL(2) - DL(8)) * .A5 + (DL(3) - DL(9)) * .A6)
            MF(3) = -BETA7 * ((DL(4) + DL(10)) * .A4 + (DL(5) + DL(11)) * .A5 + (DL(6) + DL(12)) * .A6) + BETA8 * ((DL(1) - DL(7)) * .A7 + (DL(3) - DL(9)) * .A9)
            MF(4) = GAMMA * ((DL(4) - DL(10)) * .A1 + (DL(5) - DL(11)) * .A2 + (DL(6) - DL(12)) * .A3)
            ' Start moments weight rotations as (2·start + end); MF(11) and MF(12) below use
            ' (start + 2·end).
            MF(5) = -BETA7 * ((DL(1) - DL(7)) * .A7 + (DL(3) - DL(9)) * .A9) + BETA6 * ((2 * DL(4) + DL(10)) * .A4 + (2 * DL(5) + DL(11)) * .A5 + (2 * DL(6) + DL(12)) * .A6)
            MF(6) = BETA4 * ((DL(1) - DL(7)) * .A4 + (DL(2) - DL(8)) * .A5 + (DL(3) - DL(9)) * .A6) + BETA3 * ((2 * DL(4) + DL(10)) * .A7 + (2 * DL(6) + DL(12)) * .A9)
            '
            'distributed load
            'reverse the signs for the section of these answers corresponding to the end J
            'sign change for mf(y) needed further illustration
            MF(7) = -MF(1)
            ' End axial, shear and torsion are the negated start values, which holds when nothing
            ' is applied along the member between its joints.
            MF(8) = -MF(2)
            MF(9) = -MF(3)
            MF(10) = -MF(4)
            MF(11) = -BETA7 * ((DL(1) - DL(7)) * .A7 + (DL(3) - DL(9)) * .A9) + BETA6 * ((DL(4) + 2 * DL(10)) * .A4 + (DL(5) + 2 * DL(11)) * .A5 + (DL(6) + 2 * DL(12)) * .A6)
            MF(12) = BETA4 * ((DL(1) - DL(7)) * .A4 + (DL(2) - DL(8)) * .A5 + (DL(3) - DL(9)) * .A6) + BETA3 * ((DL(4) + 2 * DL(10)) * .A7 + (DL(6) + 2 * DL(12)) * .A9)

            'Now just set these forces into the forces vector.
            Dim MembEndForces_New = New ClsMembEndForce_Collection
            'Forces vector is an array of forces by member (rows).  Col 0 = Number
            '                                                      Col 1 = Type (1=Start,2=End)
            '                                                      Col 2 = LoadNum
            '                                                      Col 3 to Col 8 stores Fx,Fy,Fz,MFx,MFy,Mz (this is fine for riser, not for cables).
            'Loop through MF (which is size 13 with the forces Local for the start and end joint)
            'Put Mf(1,6) values to row zero, then put mf(7,12) values to row one, repeat.

            MembEndForces_New.AddAllForces(.Num, 1, LoadNum, MF(1), MF(2), MF(3), MF(4), MF(5), MF(6), Iteration)
            MembEndForces_New.AddAllForces(.Num, 2, LoadNum, MF(7), MF(8), MF(9), MF(10), MF(11), MF(12), Iteration)
            'Now we have to convert the forces calculated in local coordinates into global coordinates.
            'Then set into the reactions matrix (assuming the joint has a restraint).
            'Reminder, start with updating col zero which represents Fx.
            'to convert global coordinates count back on the 'a' vectors.
            'the properly cosine terms are located in the stiffness matrix values.
            'remember that Rx, Ry, ALPHA (and all of the stiffness terms) are all
            'in terms of local coordinates.

            'Now determine the reactions at the joints.
            'If the member starts or ends at a joint then sum the forces due to
            'the member load. If the end of the member is at the joint were you
            'are checking the reactions then make sure to take the negative of the forces, because they
            'are acting on the other joint not the joint you are checking the reactions for.
            Dim Cz As Single
            ' Cz and Cy here are local Single factors, not the member's .Cz and .Cy: Cz = .Cx/.Cxz
            ' and Cy = .Cz/.Cxz. When .Cxz is within 1e-6 of zero (member along Y), they fall back
            ' to −1 and 0 instead of dividing by zero. As Single they carry about seven
            ' significant digits.
            Dim Cy As Single
            If ValretroFunctions.IsMatch(.Cxz, 0, 0.000001) Then
                Cz = -1
                Cy = 0
            Else
                Cz = .Cx / .Cxz
                Cy = .Cz / .Cxz
            End If

            For Each Restraint In Restraints
                Dim JointNum = Restraint.JointNum
                Dim Index = Joints.FindJointNumIndex(JointNum)
                Dim Reac = Reacs.Find_Reactions(Restraint.JointNum, LoadNum, Iteration)
                Reac.Description = Restraint.Desc

                'a vessel and a column can have two joints with the same joint
                'number. Therefore, if this is vessel/column reaction and Joint Num
                'match then only use the start joint, it should have an IsRigid
                'value of True.
                If StartJointIndex = Index AndAlso Restraint.IsValid Then
                    ' Only restrained components of a valid restraint pick up member forces; the
                    ' rest of the reaction stays as created.
                    If Restraint.Fx Then Reac.Fx.Pounds.Value += .Cx * MF(1) - .Cy * Cz * MF(2) - Cy * MF(3)
                    If Restraint.Fy Then Reac.Fy.Pounds.Value += .Cy * MF(1) + .Cxz * MF(2)
                    If Restraint.Fz Then Reac.Fz.Pounds.Value += .Cz * MF(1) - .Cy * Cy * MF(2) + Cz * MF(3)

                    If Restraint.Mx Then Reac.Mx.PoundInch.Value += .Cx * MF(4) - .Cy * Cz * MF(5) - Cy * MF(6)
                    If Restraint.My Then Reac.My.PoundInch.Value += .Cy * MF(4) + .Cxz * MF(5)
                    If Restraint.Mz Then Reac.Mz.PoundInch.Value += .Cz * MF(4) - .Cy * Cy * MF(5) + Cz * MF(6)
                End If

                ' The end joint uses MF(7)–MF(12) with the same global transform.
                If EndJointIndex = Index AndAlso Restraint.IsValid Then
                    If Restraint.Fx Then
                        Reac.Fx.Pounds.Value += .Cx * MF(7) - .Cy * Cz * MF(8) - Cy * MF(9)
                    End If
                    If Restraint.Fy Then Reac.Fy.Pounds.Value += .Cy * MF(7) + .Cxz * MF(8)
                    If Restraint.Fz Then Reac.Fz.Pounds.Value += .Cz * MF(7) - .Cy * Cy * MF(8) + Cz * MF(9)

                    If Restraint.Mx Then Reac.Mx.PoundInch.Value += .Cx * MF(10) - .Cy * Cz * MF(11) - Cy * MF(12)
                    If Restraint.My Then Reac.My.PoundInch.Value += .Cy * MF(10) + .Cxz * MF(11)
                    If Restraint.Mz Then Reac.Mz.PoundInch.Value += .Cz * MF(10) - .Cy * Cy * MF(11) + Cz * MF(12)
                End If
            Next

            Return MembEndForces_New
        End With
    End Function

    ''' <summary>
    ''' Applies only to members with |Cy| &gt; 0.99, i.e. lying along global Y. For those, the
    ''' reaction's X components are written to the member's Y components and vice versa, while Z
    ''' keeps its axis, all negated. The reaction used is the one from that joint's last iteration.
    ''' </summary>
    Private Sub ForceMemberEndForcesToMatchReactions(ByRef MembEndForces As ClsMembEndForce_Collection, Reacs As ClsReactions_Collection, Memb As ClsMemb, LoadNum As Integer, Iteration As Integer)
        'again...we are storing opposite the direction for riser members (calcing forces end to start)
        'so we have to add in the force at the 2nd joint to match the 1st
        Dim StartJointNum As Integer = Memb.JointStart.Num
        Dim EndJointNum As Integer = Memb.JointEnd.Num

        Dim MembEndForceEnd = MembEndForces.GetForces(Memb.Num, ClsMembEndForce.TypeForces.End_, LoadNum, Iteration)
        Dim MembEndForceStart = MembEndForces.GetForces(Memb.Num, ClsMembEndForce.TypeForces.Start, LoadNum, Iteration)

        For i = 0 To Restraints.Count - 1
            Dim Restraint = Restraints(i)
            Dim JointNum As Integer = Restraint.JointNum
            Dim LastIteration As Integer = Reacs.Max_Iterations(JointNum, LoadNum)
            Dim Reac As ClsReactions = Reacs.Find_Reactions(JointNum, LoadNum, LastIteration)
            ' Check the orientation of the member - we only want to do this if the member is vertical
            If System.Math.Abs(Memb.Cy) > 0.99 Then
                If (StartJointNum = JointNum Or EndJointNum = JointNum) AndAlso Restraint.IsValid Then
                    If StartJointNum = JointNum Then
                        If Restraint.Fx Then MembEndForceStart.Fy = -Reac.Fx.Pounds
                        If Restraint.Fy Then MembEndForceStart.Fx = -Reac.Fy.Pounds
                        If Restraint.Fz Then MembEndForceStart.Fz = -Reac.Fz.Pounds

                        If Restraint.Mx Then MembEndForceStart.My = -Reac.Mx.PoundInch
                        If Restraint.My Then MembEndForceStart.Mx = -Reac.My.PoundInch
                        If Restraint.Mz Then MembEndForceStart.Mz = -Reac.Mz.PoundInch
                    Else
                        If Restraint.Fx Then MembEndForceEnd.Fy = -Reac.Fx.Pounds
                        If Restraint.Fy Then MembEndForceEnd.Fx = -Reac.Fy.Pounds
                        If Restraint.Fz Then MembEndForceEnd.Fz = -Reac.Fz.Pounds

                        If Restraint.Mx Then MembEndForceEnd.My = -Reac.Mx.PoundInch
                        If Restraint.My Then MembEndForceEnd.Mx = -Reac.My.PoundInch
                        If Restraint.Mz Then MembEndForceEnd.Mz = -Reac.Mz.PoundInch
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region " Solve Linear (Dead and Displacement Loads)"
    ''' <summary>
    ''' Returns without solving when Members.IsError. Each column of Loads is a load case, and the
    ''' whole right-hand side is solved with one explicit inverse of KGlobBC.
    ''' </summary>
    Public Sub Solve_Linear()
        If Members.IsError(Joints) Then Exit Sub
        LoadsBC = Loads.Clone
        Setup_Matrices(LoadsBC, False)
        Try
            Defl = KGlobBC.Inverse.Multiply(LoadsBC)
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error: ClsRisFEA.Solve_Modes - KGlobBC.Inverse.Multiply(LoadsBC)", False)
            Throw ex
        End Try

        JointDeflections.Clear()

        'Get the joint deflections.
        For ColCounter = 0 To Loads.ColumnCount - 1
            Dim LoadNum As Integer = ColCounter + 1
            For i = 0 To Joints.Count - 1
                Dim CurrentRowIndex As Integer = MatrixRow(i, 1)
                Dim CurrentJoint = Joints(i)
                Dim restraint = Restraints.FindRestraint(CurrentJoint.Num)
                ' A restrained joint with a nonzero Dx reports that value as its X deflection.
                ' Setup_Matrices has already cleared Dx on gap restraints, so only non-gap
                ' prescribed displacements show here.
                Dim jointDeflection = If(restraint IsNot Nothing AndAlso restraint.Dx.IsNotZero, restraint.Dx, Defl(CurrentRowIndex, ColCounter))
                ' When LoadInfo has items it needs one per load column.
                Dim loadDescription = If(LoadInfo.HasItems, LoadInfo(ColCounter).LoadDesc_Long, "")
                JointDeflections.Add(CurrentJoint, LoadNum, loadDescription, jointDeflection, Defl(CurrentRowIndex + 1, ColCounter), Defl(CurrentRowIndex + 2, ColCounter), Defl(CurrentRowIndex + 3, ColCounter), Defl(CurrentRowIndex + 4, ColCounter), Defl(CurrentRowIndex + 5, ColCounter))
            Next

        Next

        ' The unrestrained loads are passed, so reactions subtract the actual applied loads, not
        ' the restraint-modified ones.
        Calc_MembForces_Reactions(MemberEndForces, Reactions, Loads.Clone, 0)
    End Sub
#End Region

#Region " Solve Modes"
    ''' <summary>
    ''' Needs Setup_Matrices first. Kφ = ω²Mφ is rewritten as (K⁻¹M)φ = (1/ω²)φ. K⁻¹M is not
    ''' symmetric in general, hence Symmetricity.Unknown. Sorting by ascending frequency makes mode
    ''' 1 the lowest.
    ''' </summary>
    Public Sub Solve_Modes()
        DynModes.Clear()

        ' Calculate Inverse of Stiffness Matrix
        Dim KInverse As DenseMatrix
        Try
            KInverse = KGlobBC.Inverse
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Error: ClsRisFEA.Solve_Modes - KGlobBC.Inverse", False)
            Throw ex
        End Try

        ' Calculate Inverse of Stiffness Matrix Multiplied to the Mass Matrix
        Dim KInverseMass = KInverse * MGlobBC

        ' Eigenvalue Decomposition
        Dim eigen = KInverseMass.Evd(Symmetricity.Unknown)
        Dim dv = SortEigenValues(eigen)

        Dim modeNumber = 0
        Dim frequencyList As New List(Of Double)

        For Each eigenvalue In dv
            Dim Frequency As Double = eigenvalue("Frequency")
            Dim modeVector As DenseVector = eigenvalue("Vector")

            ' Frequencies within 1% of an already accepted one are skipped, so a repeated root
            ' counts once. Example: 2.000 Hz is kept and 2.015 Hz is dropped (0.75%).
            If IsFrequencyMatch(Frequency, frequencyList) Then
            Else
                Dim validVectors = ExtractModeVectors(modeVector)
                Dim dislX = validVectors.Item1
                Dim dislY = validVectors.Item2
                Dim Rotz = validVectors.Item3

                modeNumber += 1
                frequencyList.Add(Frequency)
                Dim frequencyOverride = GetFrequencyOverride(modeNumber, Frequency)
                DynModes.AddMode(modeNumber, Config, Frequency, frequencyOverride, dislX, dislY, Rotz, Joints, Members, Masses, RisElems, RisMasses)

                ' Stops after DampCriteria.NumOfModes distinct modes; fewer are stored if the
                ' eigenvalues run out first.
                If modeNumber >= GlobalValretroStack.StackSys.DampCriteria.NumOfModes Then
                    Exit For
                End If
            End If
        Next

        ' KInverse, KInverseMass and the decomposition are dense N×N arrays. Above 85,000 bytes
        ' these live on the large object heap, which is collected only with generation 2.
        ForceGarbageCollection()
    End Sub

    ''' <summary>
    ''' The difference is taken relative to CurrentFrequency. A zero CurrentFrequency gives a
    ''' non-finite ratio, so it never matches.
    ''' </summary>
    Private Function IsFrequencyMatch(CurrentFrequency As Double, FrequencyList As List(Of Double)) As Boolean
        For Each ExistingFrequency As Double In FrequencyList
            If Math.Abs((ExistingFrequency - CurrentFrequency) / CurrentFrequency) <= 0.01 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function SortEigenValues(eigenValues As Factorization.Evd(Of Double)) As DataView
        Dim dt = Evd.BuildEvdDataTable(eigenValues)
        dt.DefaultView.Sort = "Frequency ASC"

        Return dt.DefaultView
    End Function

    ''' <summary>
    ''' For each joint, in joint-list order, takes DOF 0 into dislX, DOF 2 into dislY and DOF 3 into
    ''' Rotz.
    ''' </summary>
    Private Function ExtractModeVectors(modeVector As DenseVector) As (List(Of Double), List(Of Double), List(Of Double))
        Dim vectorCount = modeVector.Count / 6
        Dim dislX As New List(Of Double)(modeVector.Count)
        Dim dislY As New List(Of Double)(modeVector.Count)
        Dim Rotz As New List(Of Double)(modeVector.Count)

        For i = 0 To vectorCount - 1
            Dim index = i * 6
            dislX.Add(modeVector(CInt(index)))
            dislY.Add(modeVector(CInt(index + 2)))
            Rotz.Add(modeVector(CInt(index + 3)))
        Next

        Return (dislX, dislY, Rotz)
    End Function

    ''' <summary>
    ''' modeNumber is 1-based. The override is used only when DampFreqCol has that entry and its
    ''' flag is set, and the computed frequency is still passed alongside it.
    ''' </summary>
    Private Function GetFrequencyOverride(modeNumber As Integer, defaultFrequency As Double) As Double
        Dim DampCriteria = GlobalValretroStack.StackSys.DampCriteria

        If DampCriteria.DampFreqCol.Count >= modeNumber AndAlso
        DampCriteria.DampFreqCol(modeNumber - 1).OverrideFrequency.Value Then

            Return DampCriteria.DampFreqCol(modeNumber - 1).Frequency
        End If
        Return defaultFrequency
    End Function

    Private Sub ForceGarbageCollection()
        GC.Collect(2) ' Collect generation 2 objects which includes large objects on the LOH
        GC.WaitForPendingFinalizers() ' wait for finalization tasks to complete
    End Sub

#Region " Reporting"

    Public Function Summary_Mode(NumModes As Integer) As ClsOutput_Collection
        Dim modeData As List(Of List(Of Double)) = GenerateModeData(NumModes)
        Return CreateOutputFromModeData(modeData, NumModes)
    End Function

    Private Function GenerateModeData(NumModes As Integer) As List(Of List(Of Double))
        Dim Elevations = RisElems.Select(Function(risElem) risElem.Elevation).ToList()
        Dim modeData As New List(Of List(Of Double))
        For i = 0 To NumModes - 1
            'Fix elevations in Disp.Modelist(i).NormalizedModeShapeList if higher than RisElems(RisElem.Count-1).Elevation
            'Then it gets confused when the tower (RisElem elevations) is shorter than the dynamic model 
            'First it created an error about inconsistent list sizes (FixModeShapes=False) Now it results in NaN for dynamic modes and the dynamic analysis fails with an error popup but a broken report tree and buggy tower objects
            Dim modeShape = DynModes(i).NormalizedModeShapeList
            ' Mode shapes longer than the RisElems elevation list are cut to its length, in the
            ' list NormalizedModeShapeList returns; shorter ones are left as they are. NumModes
            ' must not exceed DynModes.Count.
            If modeShape.Count > Elevations.Count Then
                modeShape.RemoveRange(Elevations.Count, modeShape.Count - Elevations.Count)
            End If
            modeData.Add(modeShape)
        Next
        Return modeData
    End Function

    Private Function CreateOutputFromModeData(modeData As List(Of List(Of Double)), NumModes As Integer) As ClsOutput_Collection
        Dim outputCollection As New ClsOutput_Collection()

        Dim Elevations = RisElems.Select(Function(risElem) risElem.Elevation).ToList()

        ' Six modes per table. Example: NumModes = 14 → three tables with modes 1–6, 7–12 and
        ' 13–14.
        Dim tableCount As Double = Math.Ceiling(NumModes / 6)

        For tableNum As Double = 0 To tableCount - 1
            Dim startMode As Double = tableNum * 6
            Dim endMode As Double = Math.Min(startMode + 6 - 1,
        NumModes - 1)
            Dim modeTable As New ZalsaDex.Reports.Add.ClsTableData(Me, 1, $"Mode Shape ({Config.Desc}) {startMode + 1} to {endMode + 1}", Nothing, "", False, True, True)
            modeTable.Cols.AddDouble("Elevation", "", PublicUnits.Unit.Elevation.Places3, Elevations)

            For modeNum As Double = startMode To endMode
                Dim modeHeader As String = $"({PublicUnits.Unit.Dynamic.Hz.SendStrToForm(DynModes(CInt(modeNum)).Frequency, True, False)})"
                modeTable.Cols.AddDouble($"Mode # {modeNum + 1}", modeHeader, PublicUnits.Unit.Dynamic.Mode, modeData(CInt(modeNum)))
            Next

            outputCollection.Add(modeTable.Output(Nothing, True))
        Next

        Return outputCollection
    End Function

#End Region

#End Region

#End Region

#Region " Apply Effect to Load Vector"
    '------------------------------------------------------
    'Routine to apply forces based upon the given Dir_Vector;
    '------------------------------------------------------
    Public Sub Apply_Joint_Effect(JointIndex As Integer, Dir_Vector As DenseVector,
                                  ByRef Load As DenseVector, Effect As Double,
                                  EffectTypes As List(Of String))
        ' Dir_Vector only gives a direction; its length is divided out, so a zero vector produces
        ' non-finite loads. EffectTypes hold ForceType numbers as strings, "1" to "6".
        Dim L2Norm As Double = Dir_Vector.L2Norm
        Dim directionUnit = DirectCast(Dir_Vector.Divide(L2Norm), DenseVector)
        Dim effectValues As New List(Of Double) From {Effect * directionUnit(0), Effect * directionUnit(1), Effect * directionUnit(2)}

        For i As Integer = 0 To 2
            ApplyEffectToLoad(Load, JointIndex, effectValues(i), EffectTypes(i))
        Next
    End Sub

    Private Sub ApplyEffectToLoad(ByRef Load As DenseVector, JointIndex As Integer, EffectValue As Double, EffectType As String)
        Dim RowIndex As Integer = MatrixRow(JointIndex, CInt(EffectType))
        ' An out-of-range row is skipped silently unless the master-user flag is set.
        If RowIndex >= 0 And RowIndex <= Load.Count - 1 Then
            Load(RowIndex) += EffectValue
        ElseIf Valretro_ApplicationInfo.ShowValretroMasterUser Then
            ValretroBox.Show("There is a problem, the Joint Index being used is outside of the available joints", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub

    Public Sub Apply_Joint_Force(JointIndex As Integer, Dir_Vector As DenseVector,
                                 ByRef Load As DenseVector, Force As Double)
        ' The Integer literals become strings here and are turned back with CInt in
        ' ApplyEffectToLoad.
        Apply_Joint_Effect(JointIndex, Dir_Vector, Load, Force, New List(Of String) From {1, 2, 3})
    End Sub

    Public Sub Apply_Joint_Moment(JointIndex As Integer, Dir_Vector As DenseVector,
                                  ByRef Load As DenseVector, Moment As Double)
        Apply_Joint_Effect(JointIndex, Dir_Vector, Load, Moment, New List(Of String) From {4, 5, 6})
    End Sub

    ''' <summary>
    ''' Half of each load component goes to each end. The X and Z components are multiplied by the
    ''' member's projected lengths on the two other axes; the Y component also uses its projection
    ''' on Y itself. Example: w = 2 lb/in along Y on a vertical 120 in member gives 120 lb at each
    ''' end. MembIndex is a list position, not a member number.
    ''' </summary>
    Public Sub Apply_Memb_Uni_Force(MembIndex As Integer, Dir_Vector As DenseVector,
                                    ByRef Load As DenseVector, Force_Uni_lbperinch As Double)
        'Determine the X, Y, and Z local force terms.  Use the ratios of the
        'Arrowlength to get the x, y, and Z local force terms (X loads are along the Y direaxisN)

        Dim Memb = Members(MembIndex) 'could be start index rather than End index
        Dim StartIndex = Joints.FindJointNumIndex(Memb.JointStart.Num)
        Dim EndIndex = Joints.FindJointNumIndex(Memb.JointEnd.Num)

        Dim Arrowlength = (Dir_Vector(0) ^ 2 + Dir_Vector(1) ^ 2 + Dir_Vector(2) ^ 2) ^ 0.5
        Dim directionUnit = DirectCast(Dir_Vector.Divide(Arrowlength), DenseVector) ' Normalize Unit Direction vector
        Dim Vector_X_Force = Force_Uni_lbperinch * directionUnit(0)
        Dim Vector_Y_Force = Force_Uni_lbperinch * directionUnit(1)
        Dim Vector_Z_Force = Force_Uni_lbperinch * directionUnit(2)

        Dim LenSqrX As Double = Math.Abs(Memb.L.Inches * Memb.Cx) 'acos(alpha)
        Dim LenSqrY As Double = Math.Abs(Memb.L.Inches * Memb.Cy) 'sin(alpha)
        Dim LenSqrZ As Double = Math.Abs(Memb.L.Inches * Memb.Cz) 'cos(alpha)

        ' Add direction 1 (x) force to joints
        Dim MatIndex = MatrixRow(StartIndex, 1)
        Load(MatIndex) += 0.5 * Vector_X_Force * LenSqrY
        MatIndex = MatrixRow(EndIndex, 1)
        Load(MatIndex) += 0.5 * Vector_X_Force * LenSqrY
        MatIndex = MatrixRow(StartIndex, 1)
        Load(MatIndex) += 0.5 * Vector_X_Force * LenSqrZ
        MatIndex = MatrixRow(EndIndex, 1)
        Load(MatIndex) += 0.5 * Vector_X_Force * LenSqrZ

        ' Add direction 2 (y) force to joints
        MatIndex = MatrixRow(StartIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * LenSqrX
        MatIndex = MatrixRow(EndIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * LenSqrX
        MatIndex = MatrixRow(StartIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * Math.Abs(LenSqrY)
        MatIndex = MatrixRow(EndIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * Math.Abs(LenSqrY)
        MatIndex = MatrixRow(StartIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * LenSqrZ
        MatIndex = MatrixRow(EndIndex, 2)
        Load(MatIndex) += 0.5 * Vector_Y_Force * LenSqrZ

        'Add direction 3 (z) force to joints
        MatIndex = MatrixRow(StartIndex, 3)
        Load(MatIndex) += 0.5 * Vector_Z_Force * LenSqrX
        MatIndex = MatrixRow(EndIndex, 3)
        Load(MatIndex) += 0.5 * Vector_Z_Force * LenSqrX
        MatIndex = MatrixRow(StartIndex, 3)
        Load(MatIndex) += 0.5 * Vector_Z_Force * LenSqrY
        MatIndex = MatrixRow(EndIndex, 3)
        Load(MatIndex) += 0.5 * Vector_Z_Force * LenSqrY
    End Sub

    ''' <summary>
    ''' Returns Nothing with no joints. Loads of other types are ignored, and Factor scales every
    ''' load.
    ''' </summary>
    Public Function Create_Load_Vector(Forces As ClsMembJointLoad_Collection, Dir_Vector As DenseVector, Optional Factor As Double = 1.0) As DenseVector
        'Create Joint Loading Matrix:
        'This routine will setup the Loads matrix (load at all the joint displacements).  The
        'Dir_Vector will be used to determine the factor for the magnitude compared to the
        'major direction that loads are applied based upon the a matrix.  Recall that the a matrix
        'represents the Cos values for a member.

        'If it's a cable's integrity load then the load cables masses in the Dir_Vector direction.
        'If it's an earthquake load case then this is your Acceleration*cos(angle).  Otherwise,
        'If it's some other load then this is your arbitrary load in lbs/in or lbs.
        'For an earthquake the effect due to the dir_vector angle must be taken into account to
        'determine the force in each of the cable.

        'If you have a valid Joints and member matrix then continue.
        'Setup members loading
        If (Joints.Count > 0) Then
            Dim Size = Joints.Count * 6
            Dim Load = New DenseVector(Size)
            For CurForceNum = 0 To Forces.Count - 1
                Dim Forc = Forces(CurForceNum)
                With Forc
                    If .LoadingType = "Member Uniform Load" Then
                        Dim MembIndex = Members.FindMemberNumIndex(.Number)
                        Apply_Memb_Uni_Force(MembIndex, Dir_Vector, Load, .Load * Factor)
                    ElseIf .LoadingType = "Joint Load" Then
                        Dim JointIndex = Joints.FindJointNumIndex(.Number)
                        Apply_Joint_Force(JointIndex, Dir_Vector, Load, .Load * Factor)
                    End If
                End With
            Next
            Return Load
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads Memb.Mass and Joint.Mass, so Apply_Masses_to_MembJoints must run first. Each member's
    ''' mass is split half to each end, and each joint's own mass is added whole. Example: a 200 lb
    ''' member adds 100 lb to each end.
    ''' </summary>
    Public Function Create_Mass_Load_Vector(Dir_Vector As DenseVector, Factor As Double) As DenseVector
        'Get all the joint locations that have masses (Joints or members).
        'Then cycle through the joints getting the forces applied at each joint
        'using the Dir_Vector.  Member Masses are added based upon the user defined contributing
        'lengths to the respective joints.

        If (Joints.Count > 0) Then
            Dim Size = Joints.Count * 6
            Dim Load = New DenseVector(Size)
            For i = 0 To Members.Count - 1
                Dim Memb = Members(i)
                Dim x1 = Joints.FindJointNumIndex(Memb.JointStart.Num)
                Dim x2 = Joints.FindJointNumIndex(Memb.JointEnd.Num)
                Apply_Joint_Force(x1, Dir_Vector, Load, Factor * (Memb.Mass.Lb * 0.5))
                Apply_Joint_Force(x2, Dir_Vector, Load, Factor * (Memb.Mass.Lb * 0.5))
            Next
            For i = 0 To Joints.Count - 1
                Dim Jt = Joints(i)
                Apply_Joint_Force(i, Dir_Vector, Load, Factor * Jt.Mass)
            Next
            Return Load
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region " Utilities"
    ''' <summary>
    ''' Equals 6·Index + ForceType − 1 for ForceType 1–6; any other ForceType falls back to the Fx
    ''' row. Index is a list position. Example: Index 3, ForceType 2 → row 19.
    ''' </summary>
    Public Function MatrixRow(Index As Integer, ForceType As Integer) As Integer
        Dim Modulus As Integer
        If ForceType = 1 Then Modulus = 0
        If ForceType = 2 Then Modulus = 1
        If ForceType = 3 Then Modulus = 2
        If ForceType = 4 Then Modulus = 3
        If ForceType = 5 Then Modulus = 4
        If ForceType = 6 Then Modulus = 5
        Return (Index + 1) * 6 - 6 + Modulus
    End Function

#End Region

#Region " Effects of other items"
    ''' <summary>
    ''' Elevations are in feet. The start joint is expected above the end joint, as
    ''' SetupJointsMembers_Riser builds members top-down. A member's own weight counts only when
    ''' both joints lie in range. Joint masses are added once per connected member, so an interior
    ''' joint shared by two members contributes 0.5 + 0.5 of its mass. With no whole member in
    ''' range, the divisor is 0 − 9e99 and the result is a tiny negative number.
    ''' </summary>
    Public Function Avg_Weight_of_Range(YTop As Double, YBot As Double) As Double
        Dim Total_Weight As Double = 0
        Dim MaxY As Double = 0
        Dim MinY As Double = 9.0E+99
        For Each Memb In Members
            Dim JointStart = Joints.FindInst(Memb.JointStart.Num)
            Dim JointEnd = Joints.FindInst(Memb.JointEnd.Num)

            Dim Y1 As Double = JointStart.Y.Feet
            Dim Y2 As Double = JointEnd.Y.Feet

            Y1 = UpdateYValueBasedOnMatch(Y1, YTop, YBot)
            Y2 = UpdateYValueBasedOnMatch(Y2, YTop, YBot)

            If Y1 <= YTop And Y1 > YBot And Y2 >= YBot And Y2 < YTop Then 'entire member is in range
                Total_Weight += Memb.Mass.Lb
                MaxY = Math.Max(MaxY, Y1)
                MinY = Math.Min(MinY, Y2)
            End If

            'depending on the Y location of the joints
            Total_Weight += CalculateJointMass(Y1, JointStart.Mass, YTop, YBot)
            Total_Weight += CalculateJointMass(Y2, JointEnd.Mass, YTop, YBot)
        Next

        Return Total_Weight / (MaxY - MinY)
    End Function

    ''' <summary>
    ''' An elevation within ElevMatch of a boundary snaps to it, so the strict and inclusive range
    ''' checks treat it as on the boundary.
    ''' </summary>
    Private Function UpdateYValueBasedOnMatch(currentY As Double, YTop As Double, YBot As Double) As Double
        If ValretroFunctions.ElevMatch(currentY, YTop) Then
            Return YTop
        ElseIf ValretroFunctions.ElevMatch(currentY, YBot) Then
            Return YBot
        End If
        Return currentY
    End Function

    ''' <summary>
    ''' A joint inside the range gives half its mass. A joint at the first joint's elevation or at
    ''' zero, and above YBot, gives all of it. A joint at YTop gives half; any other joint gives
    ''' none.
    ''' </summary>
    Private Function CalculateJointMass(Y As Double, mass As Double, YTop As Double, YBot As Double) As Double
        Dim Y0 As Double = Joints(0).Y.Feet
        If Y < YTop And Y > YBot Then
            Return mass * 0.5
        ElseIf (ValretroFunctions.ElevMatch(Y, Y0) Or ValretroFunctions.ElevMatch(Y, 0)) And Y > YBot Then
            Return mass
        ElseIf ValretroFunctions.ElevMatch(Y, YTop) Then
            Return mass * 0.5
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Each guy's tension acts along the line between its dummy joint and deadman joint, pulling
    ''' each toward the other, so the pair sums to zero. Only column 0 of JtForces is written,
    ''' whatever LoadNum is. Coincident joints would divide by a zero length.
    ''' </summary>
    Public Sub Apply_Cable_Preload_Forces(LoadNum As Integer, ByRef JtForces As DenseMatrix)
        For Each Guyset In Riser.GuySys.GuySets
            For i = 0 To Riser.GuySys.GuysPerSet - 1
                Dim GuyJoint = Guyset.Joints_Dummy(i)
                Dim GuyJointDM = Guyset.Joints_DM(i)

                Dim Displacement = CalculateDisplacement(GuyJoint, GuyJointDM)
                Dim Tension = GuyTensions.LastIteration(Riser.GuySys.GuySets.IndexOf(Guyset), i, LoadNum).Tension

                'xDeadLoadFactor is -1 or +1 depending on which end of guy is attached to structure
                UpdateJointForces(JtForces, GuyJoint, Tension, Displacement, -1.0)
                UpdateJointForces(JtForces, GuyJointDM, Tension, Displacement, 1.0)
            Next
        Next
    End Sub

    Private Function CalculateDisplacement(Joint1 As ClsJoint, Joint2 As ClsJoint) As (Double, Double, Double, Double)
        Dim dx = Joint1.X.Inches - Joint2.X.Inches
        Dim dy = Joint1.Y.Inches - Joint2.Y.Inches
        Dim dz = Joint1.Z.Inches - Joint2.Z.Inches

        Dim dNorMag = Math.Sqrt(dx ^ 2 + dy ^ 2 + dz ^ 2)
        Return (dx, dy, dz, dNorMag)
    End Function

    Private Sub UpdateJointForces(ByRef JtForces As DenseMatrix, Joint As ClsJoint, Tension As Double, Displacement As (Double, Double, Double, Double), Factor As Double)
        Dim JointIndex As Integer = Joints.FindJointNumIndex(Joint.Num)
        Dim RowIndex = MatrixRow(JointIndex, 1)

        JtForces(RowIndex, 0) += Factor * Tension * Displacement.Item1 / Displacement.Item4
        JtForces(RowIndex + 1, 0) += Factor * Tension * Displacement.Item2 / Displacement.Item4
        JtForces(RowIndex + 2, 0) += Factor * Tension * Displacement.Item3 / Displacement.Item4
    End Sub

    Public Function IsPressure() As Boolean
        Return RisElems.Any(Function(RisElem) _
        RisElem.Press.IsNotZero)
    End Function
#End Region

#Region " Setup Joints/Members"

    ''' <summary>
    ''' JointNum and MembNum carry the next free numbers from the riser setup into the lifting
    ''' setup.
    ''' </summary>
    Private JointNum, MembNum As Integer
    Private XShift, YShift, ZShift As Double

    ''' <summary>
    ''' Coordinates are in inches (elevations in feet × 12) along the riser axis at RiserAngle in
    ''' the XY plane, shifted by CenterLineTranslation. Elements run top-down: the first adds the
    ''' top joint, then each adds its bottom joint and a CYLINDER member to it, so neighbours share
    ''' a joint. Example: 3 elements → 4 joints and 3 members.
    ''' </summary>
    Private Sub SetupJointsMembers_Riser()
        JointNum = StartJointNumber
        MembNum = StartMemberNumber
        XShift = CenterLineTranslation.X
        YShift = CenterLineTranslation.Y
        ZShift = CenterLineTranslation.Z

        Joints.Clear()
        Members.Clear()
        Restraints.Clear()
        Dim Tags = New List(Of String) From {Riser.RiserType, "Riser"}
        For E = 0 To Riser.RisElems.Count - 1
            Dim RisElem = Riser.RisElems(E)

            Dim Elev As Double = RisElem.Elevation 'E originally
            Dim ElevDesc = $"{Riser?.Name}: Elev={PublicUnits.Unit.Elevation.Places3.SendStrToForm(Elev, True, True)}"

            If E = 0 Then 'This is the top elevation point so add a joint here
                Joints.Add(Riser?.Name, JointNum, ValretroFunctions.Round_Precision(Elev * 12 * ValretroFunctions.Cos(Config.RiserAngle, True) + XShift, 0.000001),
                           ValretroFunctions.Round_Precision(Elev * 12 * ValretroFunctions.Sin(Config.RiserAngle, True) + YShift, 0.000001), ValretroFunctions.Round_Precision(0 + ZShift, 0.000001), 0, ElevDesc, Tags)
                JointNum += 1
            End If

            Dim JointStart As ClsJoint = Joints.Last

            Dim ElevBot As Double = RisElem.ElevBot 'E + 1 originally
            Dim ElevDescBot = $"{Riser?.Name}: Elev={PublicUnits.Unit.Elevation.Places3.SendStrToForm(ElevBot, True, True)}"
            If E = Riser.RisElems.Count - 1 Then 'This is the last riser elevation point so add a joint here
                ' The last bottom joint sits at BottomElevation straight along Y from the shift,
                ' without the RiserAngle terms used for the other joints.
                Joints.Add(Riser?.Name, JointNum, XShift, YShift + Riser.BottomElevation * 12, ZShift, 0, ElevDescBot, Tags)
            Else 'there's another riser elevation point below this, use RisElem.ElevBot instead
                Joints.Add(Riser?.Name, JointNum, ValretroFunctions.Round_Precision(ElevBot * 12 * ValretroFunctions.Cos(Config.RiserAngle, True) + XShift, 0.000001),
                           ValretroFunctions.Round_Precision(ElevBot * 12 * ValretroFunctions.Sin(Config.RiserAngle, True) + YShift, 0.000001), ValretroFunctions.Round_Precision(0 + ZShift, 0.000001), 0, ElevDescBot, Tags)
            End If

            Dim JointEnd As ClsJoint = Joints.Last
            JointNum += 1

            'no more sections
            If Not E > Riser.RisElems.Count - 1 Then
                Members.Add(Riser?.Name, MembNum, JointStart, JointEnd, "CYLINDER", Riser.RiserType, Tags)
                RisElem.MembNum = MembNum

                Members(Members.Count - 1).SetPropertiesFromRisElem(RisElem, Config.Corroded, Config.IsHot)
                MembNum += 1
            End If
        Next

        SetupJointsMembers_RiserLifting()
    End Sub

    Private Sub SetupJointsMembers_RiserLifting()
        ' Lifting members are added only for the first riser of the stack.
        If Riser?.Name = GlobalValretroStack.StackSys?.RiserNames.ElementAtOrDefault(0) AndAlso Lifting IsNot Nothing Then
            'first, set up lifting members

            'get jointnum of final tailing point, but still draw as rigid, stress is in short upper link
            Dim LwrJointNum As Integer = Joints.FindJointNum(Lifting.LiftLwr * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle)),
                                                             Lifting.LiftLwr * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle)), 0, False)
            Dim JtLiftLower As Integer = JointNum
            ' LiftLwr and LwrRadOffset are in feet until the ×12 below. The lug sits LwrRadOffset
            ' off the axis, perpendicular to it, and the offset defaults to 0.35 when not
            ' positive.
            Dim LwrRadOffset As Double = If(Lifting.LwrRadOffset <= 0, 0.35, Lifting.LwrRadOffset)   'assume that tailing pt is offset from riser by the vertical distance between
            Dim RadLwrX As Double = Lifting.LiftLwr * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle)) - LwrRadOffset _
                 * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle))
            Dim RadLwrY As Double = Lifting.LiftLwr * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle)) + LwrRadOffset _
                 * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle))
            Dim RadLwrZ As Double = 0
            RadLwrX *= 12
            RadLwrY *= 12
            RadLwrZ *= 12
            Joints.Add(Riser?.Name, JtLiftLower, RadLwrX + XShift, RadLwrY + YShift, RadLwrZ + ZShift, 0, "Tailing Lug", New List(Of String) From {"Tailing Point"})
            Dim aJoint = Joints.FirstOrDefault(Function(Joint) Joint.Num = LwrJointNum)
            Dim bJoint = Joints.FirstOrDefault(Function(Joint) Joint.Num = JtLiftLower)
            Members.Add(CStr(MembNum), aJoint, bJoint, "RIGID", "", 0)
            MembNum += 1

            'now determine upper joints
            If Lifting.UprLongOffset.IsNotZero Then
                Dim UprJointNum As Integer = Joints.FindJointNum(Lifting.LiftUpr * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle)),
                                                                 Lifting.LiftUpr * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle)), 0, False)
                ' The upper lift joint takes JointNum + 1 because the lug used JointNum without
                ' advancing it. It sits UprLongOffset beyond LiftUpr along the axis.
                Dim JtLiftUpper As Integer = JointNum + 1
                Dim LongOffset As Double = Lifting.UprLongOffset
                Dim LongUprX As Double = Lifting.LiftUpr * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle)) + LongOffset * Math.Cos(ValretroFunctions.DegToRad(Config.RiserAngle))
                Dim LongUprY As Double = Lifting.LiftUpr * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle)) + LongOffset * Math.Sin(ValretroFunctions.DegToRad(Config.RiserAngle))
                Dim LongUprZ As Double = 0
                LongUprX *= 12
                LongUprY *= 12
                LongUprZ *= 12
                Joints.Add(Riser?.Name, JtLiftUpper, LongUprX + XShift, LongUprY + YShift, LongUprZ + ZShift, 0, "Lifting Pt", New List(Of String) From {"Tailing Point"})

                Dim cJoint = Joints.FirstOrDefault(Function(Joint) Joint.Num = UprJointNum)
                Dim dJoint = Joints.FirstOrDefault(Function(Joint) Joint.Num = JtLiftUpper)
                Members.Add(CStr(MembNum), cJoint, dJoint, "RIGID", "", 0)
            End If
        End If
    End Sub

    Private Sub SetupJointsMembers_Guys()
        ' Guys are modelled only for a guyed tower that is not being lifted. Deadman and dummy
        ' joints are added before the guy members that connect them.
        If Riser.IsGuyed AndAlso Lifting Is Nothing Then

            'only handle top elev guys because bottom joints already existed in original model
            'top elev guys have to be replaced at every top elev section shift
            Dim GuySys = Riser.GuySys

            GuySys.Add_Joints_DM(Joints, 0, 0, 0)
            GuySys.Add_Joints_Dummy(Joints, 0, 0, 0)
            GuySys.Add_Membs_Guy(Members, Joints, Config.IsHot, GuyTensions)
            GuySys.Add_Membs_Dummy(Members, Joints)
        End If
    End Sub

#End Region

End Class
