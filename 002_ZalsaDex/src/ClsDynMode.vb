' Models one natural vibration mode of a stack for vortex-shedding checks: it holds the frequency,
' the per-joint mode shape parts PhiX, PhiY and PhiZ, the joints, members and masses, and the
' vortex results stored by SetResults. Calc_NormalizedModeShapeList turns the mode shape into a
' signed list with a peak of one, and ModeShapeJoint reads that list per joint. Calc_Me,
' Integral_Phi_Squared and Calc_ReducedMass weight member lengths and masses by the square of that
' shape. Calc_Sc combines the mass from Calc_Me with damping Bs and the top-third diameter.
' Find_Nodes and Find_AntiNodes scan the dominant shape part along the joints for zero crossings
' and peaks. PhiX, PhiY and PhiZ are read at the same index as Joints, so they must stay aligned
' with it.
Imports MathNet.Numerics

<Serializable>
Public Class ClsDynMode
    Private _Frequency As Double 'hz
    ''' <summary>
    ''' Cached equivalent uniform mass in lb/ft; zero means not yet computed, and the Me1 getter
    ''' then fills it through Calc_Me.
    ''' </summary>
    Private _Me As Double
    ''' <summary>
    ''' Holds the last result of Calc_NormalizedModeShapeList; the property getter rebuilds it on
    ''' every read.
    ''' </summary>
    Private _NormalizedModeShapeList As New List(Of Double)
    Public Property RisElems As New ClsRisElem_Collection
    Public Property RisMasses As New ClsRisMembJointLoad_Collection
    Private _ModeNum As Integer
    Public Property ModeNum As Integer
        Get
            Return _ModeNum
        End Get
        Set(ByVal value As Integer)
            _ModeNum = value
        End Set
    End Property
    ''' <summary>
    ''' Mode identifer string, eg "1 P STR ↔"
    ''' </summary>
    ''' <returns></returns>
    Public Property Config As New ClsConfig
    Public Property FrequencyOverride As Double
    ''' <summary>
    ''' Mode shape X part per joint, indexed like Joints; Y is treated as elevation elsewhere, so X
    ''' and Z are the horizontal parts.
    ''' </summary>
    Public Property PhiX As New List(Of Double)
    Public Property PhiY As New List(Of Double)
    Public Property PhiZ As New List(Of Double)
    ''' <summary>
    ''' Written by SetResults from Calc_Sc and reported by CheckOut.
    ''' </summary>
    Public Property Scruton As Double
    Private Property Vortex_Defl As Double
    Private Property Vortex_SR As Double
    Private Property Vortex_FatigueRatio As Double
    Private Property Vortex_Shear As Double
    Private Property Vortex_Limit As Double
    ''' <summary>
    ''' Indian practice
    ''' Indian practice - if VIV LoD > 5.0x10^-4D, then VIV load is 
    ''' kg/m=0.5•Cd(1.25z)•V^2•D
    ''' </summary>
    ''' <returns></returns>
    Public Property Vortex_IndianLimit As Double

#Region "Joints Members Masses"
    Public Property Joints As New ClsJoint_Collection
    Public Property Members As New ClsMemb_Collection
    Public Property Masses As New ClsMembJointLoad_Collection
#End Region

    Private _Bs As Double
    ''' <summary>
    ''' Damping factor ('bs' is for 'beta•sub-s')
    ''' Beta_s = ζ
    ''' </summary>
    ''' <returns></returns>
    Public Property Bs() As Double
        Get
            ' A zero or negative damping is replaced by 0.001 and stored, so the Scruton number
            ' never gets zero damping from this property.
            If _Bs <= 0 Then _Bs = 0.001
            Return _Bs
        End Get
        Set(ByVal value As Double)
            _Bs = value
        End Set
    End Property
    Public Property Deflection As New Units.Length(Me, "Defl", "Deflection due to Vortex Shedding",, PublicConst.Sign.Signed)
    Public Property Deflection_Limit As New Units.Length(Me, "Defl Limit", "Deflection Limit",, PublicConst.Sign.Signed)
    Public Property Result As String
    Public Property Vcrit As New Units.Velocity(Me, Subscript("V", "c"), "Critical Wind Speed",, PublicConst.Sign.Signed)
    Public Property EquivalentStaticLoad As New Units.Force(Me, Subscript("F", "static"), "Equivalent Total Static Force",, PublicConst.Sign.Signed)
    Public Property EquivalentFatigueLoad As New Units.Force(Me, Subscript("F", "fatigue"), "Equivalent Total Fatigue Force",, PublicConst.Sign.Signed)

    Public Property ReducedMass As Double
    Public Property NumCycles As Long
    Public Property Comment As String
    Property Frequency As Double
        Get
            ' A nonzero override wins over the stored frequency; the setter below only writes the
            ' stored value, so setting Frequency never clears an override.
            If IsZero(FrequencyOverride) Then
                Return _Frequency
            Else
                Return FrequencyOverride
            End If
        End Get
        Set(ByVal value As Double)
            _Frequency = value
        End Set
    End Property
    Public Property FrequencyParam() As Parameter
        Get
            Return New Parameter("f", "Frequency", Frequency, Unit.Dynamic.Hz)
        End Get
        Set(ByVal value As Parameter)
            ' Goes through the Frequency setter, so only the stored frequency changes and any
            ' override still takes precedence on reads.
            Frequency = CDbl(value)
        End Set
    End Property

    Public Property Me1() As Double
        Get
            ' Lazy fill: Calc_Me writes its result times 12 back through this setter, so the first
            ' read returns lb/ft.
            If IsZero(_Me) Then Calc_Me()
            Return _Me
        End Get
        Set(ByVal value As Double)
            _Me = value
        End Set
    End Property
    Property NormalizedModeShapeList As List(Of Double)
        Get
            ' Recomputed from PhiX, PhiY and PhiZ on each read, so a list assigned through the
            ' setter is replaced on the next read.
            Calc_NormalizedModeShapeList()
            Return _NormalizedModeShapeList
        End Get
        Set(ByVal value As List(Of Double))
            _NormalizedModeShapeList = value
        End Set
    End Property
    ''' <summary>
    ''' The Check_Out function for pressures from Dynamic Modes (i.e. Vortex).
    ''' </summary>
    Public Function CheckOut() As ClsCheckOutput_Collection
        CheckOut = New ClsCheckOutput_Collection
        ' Every key shares the prefix "Vortex|Mode # n|config description|", so outputs from
        ' several modes stay apart.
        Dim VIV As String = $"Vortex|Mode # {_ModeNum}|{Config.Desc}|"
        CheckOut.Add($"{VIV}Frequency", [Frequency])
        CheckOut.Add($"{VIV}Scruton", Scruton)
        CheckOut.Add($"{VIV}ReducedMass", ReducedMass)
        CheckOut.Add($"{VIV}Deflection", Deflection.Inches.Value)
        CheckOut.Add($"{VIV}DeflectionLimit", Deflection_Limit.Inches.Value)
        ' Utilisation ratio of deflection to limit, both in inches; for example 2 in against an 8
        ' in limit gives 0.25.
        CheckOut.Add($"{VIV}DeflectionUR", Deflection.Inches / Deflection_Limit.Inches)
    End Function

#Region "New"
    Public Sub New()
        ModeNum = 1
        Frequency = 0
    End Sub
    Public Sub New(ByVal NumEntries As Integer)
        ModeNum = 1
        Frequency = 0
        ' This zero list is only kept until the first read of NormalizedModeShapeList, which
        ' rebuilds it from PhiX.
        NormalizedModeShapeList = List_Create(0.0, NumEntries)
    End Sub
#End Region
#Region "SetResults"
    ''' <summary>
    ''' The parameter names shadow the private fields of the same name, so inside this method _Bs
    ''' means the argument, not the backing field. NumCycles left out arrives as 0.
    ''' </summary>
    Public Sub SetResults(ByVal _Bs As Double, ByVal _Deflection As Units.Length, ByVal _Deflection_Limit As Units.Length, ByVal _Result As String, ByVal _Vcrit As Units.Velocity, Optional ByVal _EquivalentStaticLoad As Units.Force = Nothing, Optional ByVal _EquivalentFatigueLoad As Units.Force = Nothing, Optional ByVal _NumCycles As Long = Nothing, Optional ByVal _Comment As String = Nothing)
        ' Bs has to be stored before Calc_Sc runs below, because the Scruton number reads Bs.
        Bs = _Bs
        Deflection = _Deflection
        Deflection_Limit = _Deflection_Limit
        Result = _Result
        Vcrit = _Vcrit
        ' A missing load is replaced by a new force object set to zero. The two
        ' lines below keep only the magnitude.
        If _EquivalentStaticLoad IsNot Nothing Then EquivalentStaticLoad = _EquivalentStaticLoad Else EquivalentStaticLoad = New Units.Force(Me, Subscript("F", "static"), "Equivalent Total Static Force",, PublicConst.Sign.Signed) : EquivalentStaticLoad.Pounds.Value = 0
        If _EquivalentFatigueLoad IsNot Nothing Then EquivalentFatigueLoad = _EquivalentFatigueLoad Else EquivalentFatigueLoad = New Units.Force(Me, Subscript("F", "fatigue"), "Equivalent Total Fatigue Force",, PublicConst.Sign.Signed) : EquivalentFatigueLoad.Pounds.Value = 0
        EquivalentStaticLoad.Pounds.Value = Math.Abs(EquivalentStaticLoad.Pounds.Value)
        EquivalentFatigueLoad.Pounds.Value = Math.Abs(EquivalentFatigueLoad.Pounds.Value)
        ' Reduced mass and Scruton number are always worked out again here from the current mode
        ' shape, using average end-joint shapes.
        ReducedMass = Calc_ReducedMass(True)
        Scruton = Calc_Sc().Value
        NumCycles = _NumCycles
        Comment = _Comment
    End Sub
#End Region
#Region "Clone"
    ''' <summary>
    ''' Shallow copy: the PhiX, PhiY and PhiZ lists are assigned by reference, so changes to them
    ''' show in both modes. The cached Me1 is not copied, so the clone computes it again on first
    ''' read.
    ''' </summary>
    Public Function Clone() As ClsDynMode
        Clone = New ClsDynMode
        With Clone
            .ModeNum = ModeNum
            .Config = Config
            ' Copies the effective frequency, which may be the override, into the clone's stored
            ' frequency; the override is copied as well on the next line.
            .Frequency = [Frequency]
            .FrequencyOverride = FrequencyOverride
            .PhiX = PhiX
            .PhiY = PhiY
            .PhiZ = PhiZ
            .Scruton = Scruton
            .Vortex_Defl = Vortex_Defl
            .Vortex_SR = Vortex_SR
            .Vortex_FatigueRatio = Vortex_FatigueRatio
            .Vortex_Shear = Vortex_Shear
            .Vortex_Limit = Vortex_Limit
            .Vortex_IndianLimit = Vortex_IndianLimit
            .Joints = Joints
            .Members = Members
            .Masses = Masses
            .RisElems = RisElems
            .RisMasses = RisMasses
            .NumCycles = NumCycles
            .Bs = Bs
            .Deflection = Deflection
            .Deflection_Limit = Deflection_Limit
            .Result = Result
            .Vcrit = Vcrit
            .EquivalentStaticLoad = EquivalentStaticLoad
            .EquivalentFatigueLoad = EquivalentFatigueLoad
            .ReducedMass = ReducedMass
            .Comment = Comment
        End With
    End Function
#End Region
#Region "Magnitude"
    Private Function Magnitude(ByVal Index As Integer) As Double
        ' Full 3D length of the shape vector at one joint; for parts (3, 4, 12) it gives 13.
        Dim A = Math.Pow((Math.Pow(PhiX(Index), 2) + Math.Pow(PhiY(Index), 2) + Math.Pow(PhiZ(Index), 2)), 0.5)
        Magnitude = A
    End Function
#End Region
#Region "SmallModeShape"
    Private Sub Calc_NormalizedModeShapeList()
        Dim Num As Integer = PhiX.Count
        Dim A As New List(Of Double)(Num)
        ' The sign of each entry comes from the dominant axis only, while the size comes from the
        ' full 3D magnitude.
        Dim Phi_Direction = Find_Dominate_Direction()
        For i As Integer = 0 To Num - 1
            ' A negative dominant part gives a plus sign, and a zero or positive one gives a minus
            ' sign.
            Dim Sign = If(Phi_Direction(i) < 0, 1, -1)
            A.Add(Magnitude(i) * Sign)  'Mode Magnitude
        Next
        ' Divides by the largest absolute entry, so the peak becomes 1 in size. The result is then
        ' multiplied by the sign of the first entry, so the first entry ends up positive. For
        ' example, PhiX [-2, 1] with zero Y and Z gives A = [2, -1], then [1, -0.5]. If the first
        ' entry is 0, its sign is 0 and every entry becomes 0.
        Dim ModeMax = Statistics.Statistics.MaximumAbsolute(A)
        If A.Count > 0 Then
            Dim Sign = Math.Sign(A(0))
            For i As Integer = 0 To A.Count - 1
                A(i) = (A(i) / ModeMax) * Sign
            Next
        End If
        NormalizedModeShapeList = A
    End Sub

    ''' <summary>
    ''' Maps a joint number to its position in the joint collection and returns the normalized shape
    ''' there. An index past the end of the list gives 0. Each read of NormalizedModeShapeList
    ''' rebuilds the whole list.
    ''' </summary>
    Function ModeShapeJoint(JointNum As Integer, Joints As ClsJoint_Collection) As Double
        Dim JointIndex = Joints.FindJointNumIndex(JointNum)
        If JointIndex > NormalizedModeShapeList.Count - 1 Then Return 0
        Return NormalizedModeShapeList(JointIndex)
    End Function
#End Region
#Region "Calc_Me"
    ''' <summary>
    ''' Mode-weighted mean mass of cylinder and modified cylinder members only:
    ''' sum(m·L·φ²)/sum(L·φ²) in lb/in. For example, members of 120 in with 2 and 4 lb/in and φ of 1
    ''' and 0.5 give (240+120)/(120+30) = 2.4 lb/in.
    ''' </summary>
    Public Function Calc_Me(Optional ByVal UseAvgPhi As Boolean = True) As Double
        Dim TotalMemAvgMass As Double = 0, TotalMemLength As Double = 0
        For MemIndex As Integer = 0 To Members.Count - 1
            Dim Mem = Members(MemIndex)
            If Mem.MembType = "CYLINDER" Or Mem.MembType = "MODIFIED CYLINDER" Then
                Dim MemNum = Mem.Num
                Dim JointStart = Mem.JointStart.Num
                Dim JointEnd = Mem.JointEnd.Num
                Dim Joint1Phi = ModeShapeJoint(JointStart, Joints)
                Dim Joint2Phi = ModeShapeJoint(JointEnd, Joints)
                Dim MemAvgPhi = If(UseAvgPhi, (Joint1Phi + Joint2Phi) * 0.5, Joint1Phi)
                Dim MemAvgMass = Masses.EffMembMass_lb_per_in(MemNum, Members, Joints)
                TotalMemAvgMass += MemAvgMass * Mem.L.Inches * (MemAvgPhi ^ 2)
                TotalMemLength += Mem.L.Inches * (MemAvgPhi ^ 2)
            End If
        Next
        Calc_Me = TotalMemAvgMass / TotalMemLength
        ' Stores the lb/ft value (2.4 lb/in becomes 28.8 lb/ft), but the function itself returns
        ' the lb/in value.
        Me1 = Calc_Me * 12
        Return Calc_Me
    End Function

    Public Function Integral_Phi_Squared(
                                        ybot As Double,
                                        ytop As Double,
                                        Optional UseAvgPhi As Boolean = True
                                        ) As Double
        ' Only members of the first riser name are used; with no StackSys, Nothing is passed as
        ' the filter.
        Dim Mems = Members.FilteredByRiserName(StackSys?.RiserNames(0))
        If Mems.Count = 0 Then Return 0
        Dim JStart As Integer, JEnd As Integer
        Dim Total As Double = 0.0

        For MemNum As Integer = 0 To Mems.Count - 1
            Dim Mem = Mems(MemNum)
            If Mem.MembType.ToUpper = "CYLINDER".ToUpper Then
                Dim JointStart = Joints.FindInst(Mem.JointStart.Num)
                Dim JointEnd = Joints.FindInst(Mem.JointEnd.Num)
                ' The last cylinder whose start joint matches ytop sets the first index, and the
                ' last one whose end joint matches ybot sets the last index. An elevation with no
                ' match leaves its index at 0.
                If ElevMatch(JointStart.Y.Feet, ytop) Then JStart = MemNum
                If ElevMatch(JointEnd.Y.Feet, ybot) Then JEnd = MemNum
            End If
        Next

        ' Inclusive range over the filtered list. If the end index is below the start index, the
        ' loop does not run and the result is 0.
        For MemNum As Integer = JStart To JEnd
            Dim Mem = Mems(MemNum)
            If Not (Mem.MembType = "CYLINDER" OrElse Mem.MembType = "MODIFIED CYLINDER") Then Continue For
            Dim JointStart = Mem.JointStart.Num
            Dim JointEnd = Mem.JointEnd.Num
            Dim Joint1Phi = ModeShapeJoint(JointStart, Joints)
            Dim Joint2Phi = ModeShapeJoint(JointEnd, Joints)
            Dim MemAvgPhi = If(UseAvgPhi, (Joint1Phi + Joint2Phi) * 0.5, Joint1Phi)
            ' Length is in feet here, so the sum is in ft, unlike Calc_Me, which works in inches.
            Total += (Mem.L.Feet) * (MemAvgPhi ^ 2)
        Next
        Return Total
    End Function

#End Region
#Region "Calc_Me_Out"
    Public Function Calc_Me_Out(Optional ByRef Out As ClsOutput_Collection = Nothing,
                                Optional ByVal Units As String = "ENGLISH",
                                Optional ByVal UseAvgPhi As Boolean = True
                                ) As Double
        Calc_Me(UseAvgPhi)
        ' Returns Me1 in lb/ft, while Calc_Me returns lb/in.
        Out?.Add("me", "Equivalent Uniform Mass", Me1, "ENGLISH", Unit.Weight.LbPerFt_KgPerm, Units)
        Return Me1
    End Function
    Public Function [Me](Optional ByVal UseAvgPhi As Boolean = True) As Parameter
        Calc_Me(UseAvgPhi)
        Return New Parameter(Subscript("m", "e"), "Equivalent Uniform Mass", Me1, Unit.Weight.LbPerFt_KgPerm)
    End Function
#End Region
#Region "Calc ReducedMass"
    ''' <summary>
    ''' Sums m·L·φ² over every member with no type filter and no division, so the result is a mass
    ''' in lb (lb/in times in). SetResults stores it as ReducedMass.
    ''' </summary>
    Public Function Calc_ReducedMass(UseAvgPhi As Boolean) As Double
        '   This function calculates the theoretical reduced mass of a cyclinder
        '   cylinder using the modal analysis mode shape input
        '   Caution!! The tool is based on the assumption that the cylinder walls are uniformly loaded. 
        'also assume motion of riser in horizontal direction
        Dim Total As Double = 0
        For MemNum As Integer = 0 To Members.Count - 1
            Dim Mem = Members(MemNum)
            Dim MemID = Mem.Num
            Dim Joint1 = Mem.JointStart.Num
            Dim Joint2 = Mem.JointEnd.Num
            Dim Joint1Phi = ModeShapeJoint(Joint1, Joints)
            Dim Joint2Phi = ModeShapeJoint(Joint2, Joints)
            Dim MemAvgPhi = If(UseAvgPhi, (Joint1Phi + Joint2Phi) * 0.5, Joint1Phi)
            Dim MemAvgMass = Masses.EffMembMass_lb_per_in(MemID, Members, Joints)
            Total += MemAvgMass * Mem.L.Inches * (MemAvgPhi ^ 2)
        Next
        Return Total
    End Function
    Public Function Calc_ReducedMass_Out(UseAvgPhi As Boolean,
                                         Optional ByRef Out As ClsOutput_Collection = Nothing
                                         ) As Double
        Dim CalcVal = Calc_ReducedMass(UseAvgPhi)
        Out?.Add("Mred", "Reduced Mass at Top of Stack", CalcVal, "ENGLISH", Unit.Weight.Lb_Kg.Places0)
        Return CalcVal
    End Function
    Public Function Mred(UseAvgPhi As Boolean) As Parameter
        Return New Parameter(Subscript("M", "red"), "Reduced Mass at Top of Stack", Calc_ReducedMass(UseAvgPhi), Unit.Weight.Lb_Kg.Places0)
    End Function
#End Region
#Region "Calc_Sc"
    Private Function Calc_D(Optional ByRef Out As ClsOutput_Collection = Nothing) As Double
        ' Mean wind diameter over the top third of the riser elements, labelled in feet.
        Dim NumDiamator = RisElems?.AvgOD("Top Third", "WindOD")
        Out?.Add("D", "Average Diameter of Top 1/3 of Stack", NumDiamator, "ENGLISH", Unit.Length.Ft_m_3places)
        Calc_D = NumDiamator
    End Function

    Function Calc_Sc() As Parameter
        Dim Sc As Double, D As Double

        D = Calc_D()
        If Members.Count > 0 Then
            ' Sc = 4π·me·βs/(ρ·D²), with me in lb/ft from Me1. For example, me 28.8, βs 0.005, ρ
            ' 0.0765 and D 5 give 1.8096/1.9125 ≈ 0.946. With no members, Sc is set to 1.
            Sc = (4 * Math.PI * Me1 * Bs) / (StackSys.DampCriteria.Air_Dens * D ^ 2)
        Else
            Sc = 1
        End If

        Return New Parameter(
            Subscript("S", "c"),
            $"Scruton Number:  4•π•{[Me](True)}•{Subscript("β", "s")}/(ρ•{Superscript("D", "2")})",
            Sc,
            Unit.None.Places4
            )
    End Function
#End Region
#Region "MaxMode/MinMode"
    ''' <summary>
    ''' Scans the horizontal magnitude at each joint. Because the magnitude is never negative,
    ''' Max_XZ gets the magnitude itself. The strict comparison keeps the first index on ties, and
    ''' if every magnitude is 0 both ByRef outputs are left unchanged.
    ''' </summary>
    Public Sub MaxMode(ByRef Max_Y_Index As Integer, ByRef Max_XZ As Double)
        Dim Max_YZ As Double = 0
        'Max_XZ is the mode shape or the magnitude of the mode shape
        Dim Num As Integer = PhiX.Count
        For i As Integer = 0 To Num - 1
            Dim Magni = Phi_Magnitude(i)
            If Math.Abs(Magni) > Max_YZ Then
                Max_YZ = Math.Abs(Magni)
                Max_XZ = Magni
                Max_Y_Index = i
            End If
        Next
    End Sub

    Public Sub MinMode(ByRef Min_Y_Index As Integer, ByRef Min_XZ As Double)
        ' Starting from a very large value makes the first joint always set the outputs, unless
        ' PhiX is empty.
        Dim Min_YZ As Double = 9.0E+99
        'Min_XZ is the mode shape in X direction or Z direction
        Dim Num As Integer = PhiX.Count
        For i As Integer = 0 To Num - 1
            Dim Magni = Phi_Magnitude(i)
            If Math.Abs(Magni) < Min_YZ Then
                Min_YZ = Math.Abs(Magni)
                Min_XZ = Magni
                Min_Y_Index = i
            End If
        Next
    End Sub
    Function Phi_Magnitude_Y(Y_Value As Double) As Double
        ' Elevations in inches of joints on the first riser, matched without regard to case, so
        ' Y_Value must also be in inches.
        Dim ElevList As List(Of Double) = (From x As ClsJoint In Joints Where x.RiserName.ToLower = StackSys.RiserNames(0).ToLower Select x.Y.Inches.Value).ToList
        Dim NMSL As List(Of Double) = NormalizedModeShapeList.Clone
        ' Trims the shape list to the number of riser joints, so the interpolation pairs each
        ' elevation with one shape value.
        If ElevList.Count < NMSL.Count Then NMSL = NMSL.GetRange(0, ElevList.Count)
        Return Math.Abs(Interpolate_List(ElevList, NMSL, Y_Value))
    End Function
    Private Function Phi_Magnitude(ByVal Y_Index As Integer) As Double
        ' Horizontal size only: X and Z, leaving out the vertical Y part. For (3, 4, 12) it gives
        ' 5.
        Phi_Magnitude = (Math.Pow(Math.Pow(PhiX(Y_Index), 2) + Math.Pow(PhiZ(Y_Index), 2), 0.5))
    End Function

    Public Function MaxMode_Y_Index() As Integer
        ' Declared as Double but passed ByRef to an Integer parameter; VB converts the value on
        ' the way in and out. The result stays 0 if no joint has a nonzero magnitude.
        Dim Max_XZ As Double = Nothing, Max_Y_Index As Double = Nothing
        MaxMode(Max_Y_Index, Max_XZ)
        MaxMode_Y_Index = Max_Y_Index
    End Function

    Public Function MinMode_Y_Index() As Integer
        Dim Min_XZ As Double = Nothing, Min_Y_Index As Double = Nothing
        MinMode(Min_Y_Index, Min_XZ)
        MinMode_Y_Index = Min_Y_Index
    End Function
#End Region
#Region "Nodes/AntiNodes"
    Private Function Find_Dominate_Direction() As List(Of Double)
        Dim MaxX As Double, MaxY As Double, MaxZ As Double
        ' Stops one short of the last joint, so the last joint's parts do not take part in
        ' choosing the axis.
        For i As Integer = 0 To Joints.Count - 2
            Dim XJoint = Math.Abs(PhiX(i))
            Dim YJoint = Math.Abs(PhiY(i))
            Dim ZJoint = Math.Abs(PhiZ(i))
            If XJoint > MaxX Then MaxX = XJoint
            If YJoint > MaxY Then MaxY = YJoint
            If ZJoint > MaxZ Then MaxZ = ZJoint
        Next
        Dim MaxXYZ = {MaxX, MaxY, MaxZ}.Max
        ' Checked in X, Y, Z order, so an axis matching the maximum goes to the first one tested.
        ' The list is returned as is, not copied.
        If IsMatch(MaxXYZ, MaxX) Then
            Return PhiX
        ElseIf IsMatch(MaxXYZ, MaxY) Then
            Return PhiY
        Else
            Return PhiZ
        End If
    End Function

    Private Function LastRiserJoint() As Integer
        'Note: this loop is not general.
        For i As Integer = 0 To Joints.Count - 2
            ' Returns the last joint of the first run of joints tagged Riser. For example, with
            ' joints 0–9 tagged and joint 10 not tagged, it returns 9. If no such change of tag
            ' exists, it returns the last index.
            If Joints(i).Tags.Contains("Riser") AndAlso Not Joints(i + 1).Tags.Contains("Riser") Then
                Return i
            End If
        Next
        Return Joints.Count - 1
    End Function

    ''' <summary>
    ''' The first node (32 joint example) will be the top of the stack
    ''' we need to pass a boolean to check whether the user need the top most node or not
    ''' </summary>
    ''' <param name="Add_Top_Node"></param>
    ''' <returns></returns>
    Public Function Find_Nodes(Add_Top_Node As Boolean) As List(Of Double)
        Dim XYZ_Mode_Shape = Find_Dominate_Direction()
        Dim Elev As New List(Of Double)
        ' Pairs joint i with joint i+1, so the last pair ends at the last riser joint.
        Dim LastJointSearch = LastRiserJoint() - 1
        For i As Integer = 0 To LastJointSearch
            Dim Joint = Joints(i)
            Dim NextJoint = Joints(i + 1)
            ' A pair is skipped when either joint is a support.
            If Not Joint.IsNotSupport() Then Continue For
            If Not NextJoint.IsNotSupport() Then Continue For
            Dim CurrentDominantShapeValue = XYZ_Mode_Shape(i)
            Dim NextDominantShapeValue = XYZ_Mode_Shape(i + 1)
            ' An exact zero at a joint counts as a node at that joint's elevation.
            If CurrentDominantShapeValue = 0 Then
                Elev.Add(Joint.Y.Feet)
            ElseIf i = LastRiserJoint() - 1 And NextDominantShapeValue = 0 Then 'If we are at the last connected joint AND Phi is 0 at the end of the 0 then consider that as the a node.
                Elev.Add(NextJoint.Y.Feet)
            ElseIf CurrentDominantShapeValue / NextDominantShapeValue < 0 Then
                Dim Node = Interpolate_LinLin(CurrentDominantShapeValue, 0, NextDominantShapeValue, Joint.Y.Inches, NextJoint.Y.Inches)
                Elev.Add(Node / 12)
            End If
        Next
        If Add_Top_Node Then
            ' The top is added only when at least one node was found and the first node is not
            ' already at the stack height, so an empty list stays empty.
            If Elev.Count.IsNotZero Then
                If Not ElevMatch(Elev(0), StackSys.StackHt) Then
                    Elev.Insert(0, StackSys.StackHt)
                End If
            End If
        End If
        Return Elev
    End Function
    Public Function Find_AntiNodes() As List(Of Double)
        '
        '' ANTINODES is actually BULGES -- if you have a deflected stack shape with the maximum
        '' displacement located at node #1,2, it would still be considered an antinode -
        '' one in between each node point.
        'Antinodes uses joints to locate the nodes.  Since jnt.y may be different from
        'the stack elevations when the fwscode mirrors about 0 instead of stack height, adjust the joint
        'elevation for the stack calcs.
        '
        Dim XYZ_Mode_Shape = Find_Dominate_Direction()
        Dim Elev1 As List(Of Double), AntiNodes As New List(Of Double)
        Dim ELEV_Top = Joints(0).Y.Feet
        Elev1 = Find_Nodes(True)
        ' Snaps a first node that matches the top joint within tolerance to exactly the top
        ' elevation, so the exact search below finds it.
        If Elev1.Count > 0 AndAlso ElevMatch(Elev1(0), ELEV_Top) Then Elev1(0) = ELEV_Top

        If Not List_Found_Elem(Elev1, ELEV_Top) Then
            List_Add_Unique_Object(Elev1, ELEV_Top)
            ' After the top is added, the list is sorted highest first, because each interval
            ' below runs from a higher starty down to a lower endy.
            Elev1.Sort()
            Elev1.Reverse()
        End If

        ' With only one elevation there are no intervals, and the top joint is the only peak.
        If Elev1.Count = 1 Then
            AntiNodes.Add(Joints(0).Y.Feet())
            Return AntiNodes
        End If
        For i As Integer = 0 To Elev1.Count - 2
            Dim starty = Elev1(i)
            Dim endy = Elev1(i + 1)
            'X_Mode_Shape is dependent on X Directions
            'Y_Mode_Shape is dependend on Y Direction

            'Dominated Direction is choosen, so in case when everything is moving in Y direction, we are using XYZMag to prevent zero denom
            Dim BiggestDisp As Double = 0
            Dim CorrespondingY As Double = 0
            For j As Integer = 0 To Joints.Count - 2
                Dim Joint = Joints(j)
                'Of course it can be a case that an antinode occurs above the bottom cyl joint. 
                'this makes sure to handle this properly.
                Dim currelev = Joint.Y.Feet.Value
                ' Both ends of the interval are included, so a joint on a node elevation can be
                ' tested in two intervals. If no joint in the interval has a nonzero shape value,
                ' the peak stays at elevation 0.
                If currelev <= starty And currelev >= endy Then
                    Dim Current_Displacemnet = Math.Abs(XYZ_Mode_Shape(j))
                    If Current_Displacemnet > BiggestDisp Then
                        BiggestDisp = Current_Displacemnet
                        CorrespondingY = currelev
                    End If
                End If
            Next

            AntiNodes.Add(CorrespondingY)
        Next
        Return AntiNodes
    End Function
#End Region
#Region "Other Functions"
    Function Period() As Double
        ' A zero frequency gives positive infinity under Double division, not an error.
        Period = 1.0 / Frequency
    End Function
    Function PeriodParam() As Parameter
        Return New Parameter("T", "Period of Vibration", Period, Unit.Time.Seconds)
    End Function
    Function Description(Optional Suffix As String = "") As String
        ' A blank suffix is left out. For example, mode 2 with suffix "X" gives "(Mode 2, <config
        ' desc>, X)".
        Return $"(Mode {ModeNum}, {Config.Desc}{If(IsBlank(Suffix), "", $", {Suffix}")})"
    End Function
#End Region
End Class

#Region "NOTES"
'w_m=f_m·2•pi 'rad/s=(1/T)x2 x pi
'f_m=w_m/2/pi 'hz
#End Region
