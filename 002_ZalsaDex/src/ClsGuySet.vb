Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicConst

<Serializable()>
Public Class ClsGuySet
    Inherits StackAttachDiscrete
    Implements IUserInput

#Region "User Entry Variables"

    Public Overrides Property Elevation As Double
        Get
            Return _Elevation
        End Get
        Set(ByVal Value As Double)
            _Elevation = Value

            'set the elevation on the guy lug
            GuyLug.Elevation = Value

            Validate()
        End Set
    End Property

    Public Overrides Property ElevUI As UIEntry

    ''' <summary>
    ''' Pretension on the guy wire for this guy wire set.
    ''' </summary>
    Public Property Pretension() As Double
        Get
            Return PretensionBasis.Pretension
        End Get
        Set(ByVal Value As Double)
            PretensionBasis.Force = Value
            Validate()
        End Set
    End Property

    Private _pretensionbasis As ClsPretension

    ''' <summary>
    ''' Pretension on the guy wire for this guy wire set.
    ''' </summary>
    Public Property PretensionBasis As ClsPretension
        Get
            If _pretensionbasis Is Nothing Then
                ' The pretension object is created on first read, so it is never Nothing.
                _pretensionbasis = New ClsPretension With {.Parent = Me}
            End If
            Return _pretensionbasis
        End Get
        Set(value As ClsPretension)
            _pretensionbasis = value
        End Set
    End Property

    Public ReadOnly Property PretensionBtn() As String
        Get
            Return PretensionBasis.ShortDesc
        End Get
    End Property

    Public Property PretensionBtnUI As UIButton
    Private Sub PretensionBtnClick()
        If WPFUserInput.Edit(PretensionBasis, "Pretension Settings", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then RaisePropertyChanged(NameOf(PretensionBtn))
    End Sub

    Private _cable As ClsCable
    Public Property Cable() As ClsCable
        Get
            Return _cable
        End Get
        Set(value As ClsCable)
            _cable = value
            RaisePropertyChanged(NameOf(CableBtn))
        End Set
    End Property
    Public ReadOnly Property CableBtn() As String
        Get
            Return Cable.ShortDescription
        End Get
    End Property
    Public Property CableBtnUI As UIButton
    Private Sub CableBtnClick()
        If WPFUserInput.Edit(Cable, "Cable Selection", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            ' A new cable re-sizes the turnbuckle and shackle before revalidation.
            GuyHardware.AutoSizeTurnbuckle()
            GuyHardware.AutoSizeStackShackle()
            RaisePropertyChanged(NameOf(CableBtn))
            Validate()
        End If
    End Sub

    Private _guyHardware As ClsGuyHardware
    Public Property GuyHardware() As ClsGuyHardware
        Get
            Return _guyHardware
        End Get
        Set(value As ClsGuyHardware)
            _guyHardware = value
        End Set
    End Property
    Public ReadOnly Property StackHardwareBtn() As String
        Get
            Select Case GuyHardware.StackTermination
                Case "Rope Clips"
                    Return GuyHardware.StackTermination & " " & GuyHardware.ShackleSize
                Case Else
                    Return GuyHardware.StackTermination
            End Select
        End Get
    End Property
    Public Property StackHardwareBtnUI As UIButton
    Private Sub StackHardwareBtnClick()
        If WPFStkConnHelp.Edit(Me) Then RaisePropertyChanged(NameOf(StackHardwareBtn))
    End Sub

    Public Property GuyLug() As ClsGuyLug
        Set(ByVal value As ClsGuyLug)
            _guyLug = value
            ' Assigning Nothing throws here, because Parent is set on the new value.
            _guyLug.Parent = Me
        End Set
        Get
            Return _guyLug
        End Get
    End Property
    Public ReadOnly Property GuylugBtn() As String
        Get
            Return GuyLug.GuyLugType
        End Get
    End Property
    Public Property GuylugBtnUI As UIButton
    Private Sub GuyLugBtnClick()
        If WPFGuyLug.Edit(GuyLug) Then
            RaisePropertyChanged("GuylugBtn")
            Validate()
        End If
    End Sub

    Public Property DMCount As Integer
        Get
            Return _dmCount
        End Get
        Set(ByVal Value As Integer)
            _dmCount = Value
            Validate()
            RaisePropertyChanged(NameOf(DM_Num_List))
            RaisePropertyChanged(NameOf(DM_NumString))
        End Set
    End Property

    Public ReadOnly Property DM_Num_List As List(Of String)
        Get
            Dim numList As List(Of String)
            numList = New List(Of String)

            For i As Integer = 1 To DMCount
                numList.Add("Set " & i.ToString)
            Next
            ' "None" is always the last entry. With DMCount 0 it is the only entry.
            numList.Add("None")

            Return numList
        End Get
    End Property

    Private _DM_Num As Integer
    Public Property DM_Num As Integer
        Get
            Return _DM_Num
        End Get
        Set(ByVal Value As Integer)
            _DM_Num = Value
            Validate()
            RaisePropertyChanged(NameOf(DM_NumString))
        End Set
    End Property

    Public Property DM_NumString As String
        Get
            If DM_Num < 0 Then
                Return "None"
            Else
                ' Index 0 is shown as "Set 1", and -1 means "None".
                Return "Set " & (DM_Num + 1).ToString
            End If

        End Get
        Set(value As String)
            If value Is Nothing Then Return
            value = value.Replace("Set ", "")
            ' Val("None") is 0, which stores -1. "Set 3" becomes 3, which stores index 2.
            DM_Num = CInt(Val(value)) - 1
        End Set
    End Property
    Public Property DM_NumUI As UIDropDown

    Public ReadOnly Property DMHardwareBtn() As String
        Get
            ' Only these four hardware combinations are described. Every other combination shows
            ' "None".
            If GuyHardware.Adj = "Turnbuckle" AndAlso GuyHardware.AdjType = "Jaw-Jaw" AndAlso GuyHardware.DMTermination = "Spelter" Then
                Return GuyHardware.DMTermination & " " & GuyHardware.AdjType & " " & GuyHardware.Adj & " " & GuyHardware.AdjSize
            ElseIf GuyHardware.Adj = "Turnbuckle" AndAlso GuyHardware.AdjType = "Jaw-Eye" AndAlso GuyHardware.DMTermination = "Spelter" Then
                Return GuyHardware.DMTermination & " " & GuyHardware.AdjType & " " & GuyHardware.Adj & " " & GuyHardware.AdjSize
            ElseIf GuyHardware.Adj = "Turnbuckle" AndAlso GuyHardware.AdjType = "Jaw-Jaw" AndAlso GuyHardware.DMTermination = "Rope Clips" Then
                Return GuyHardware.DMTermination & " " & GuyHardware.AdjType & " " & GuyHardware.Adj & " " & GuyHardware.AdjSize
            ElseIf GuyHardware.Adj = "Take Up" AndAlso GuyHardware.AdjType = "Open Strand" AndAlso GuyHardware.DMTermination = "Not Applicable" Then
                Return GuyHardware.AdjType & " " & GuyHardware.Adj & " " & GuyHardware.AdjSize
            Else
                Return "None"
            End If
        End Get
    End Property
    Public Property DMHardwareBtnUI As UIButton
    Private Sub DmHardwareBtnClick()
        If WPFDdmConnHelp.Edit(Me) Then RaisePropertyChanged(NameOf(DMHardwareBtn))
    End Sub

#End Region

    Public Overrides Property WeightValue As Double
        Get
            Dim total = 0.0

            ' The loop body does not use i, so the total is GuysPerSet times one guy's weight.
            ' Every guy uses the length at Orien_Num.
            For i = 0 To GuysPerSet - 1
                Dim lenpurch As Double = Len_Purchased(Me.Orien_Num, Me.Riser.GuySys.Settings)  '--- get the length of the guys including hardware clips etc.
                ' Purchased length in feet times cable weight in lb/ft gives lb.
                Dim cablewt As Double = lenpurch * Wt() '--- weight of the cable

                ' WeightFactor scales the hardware as well as the cable.
                total += (cablewt + Me.HardwareStackWeight + Me.HardwareDMWeight) * Me.Riser.GuySys.Settings.WeightFactor

            Next i

            Return total
        End Get
        Set(value As Double)

        End Set
    End Property

    Public Overrides Property COG As Double
        Get
            Return Elevation
        End Get
        Set(value As Double)
            ' Setting COG moves the set's elevation, which also moves the lug and revalidates.
            Elevation = value
        End Set
    End Property

    Public Overrides Sub Validate()
        ' Errors are cleared first so that repeated validation does not pile them up.
        ClearErrorsAll()
        Header = "Guy Wire Set"

        ValidateElevation(NameOf(Elevation), Elevation, Header)

        ' An index left over after DMCount shrinks is reported here, not corrected.
        If _DM_Num > DMCount - 1 Then
            AddError(NameOf(DM_NumString), "Not a valid Set", Header)
        End If
        If _DM_Num = -1 Then
            AddError(NameOf(DM_NumString), "No Deadmen Set Selected", Header)
        End If
        If GuylugBtn = "None" Then
            AddWarning(NameOf(GuylugBtn), "No Guy Lug Selected", Header)
        End If

        GuyLug.Validate()
        ' The lug is validated first so that its fresh errors are copied onto the lug button.
        GetErrors(GuyLug, NameOf(GuylugBtn), Header, True)

        ' This checks the whole parent list of attachments, not only this set.
        ElevationHelper.ValidateElevationsDescending(Me.Parent)

        ValidateParent()
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {ElevUI, PretensionBtnUI, CableBtnUI, StackHardwareBtnUI, GuylugBtnUI, DM_NumUI, DMHardwareBtnUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = Nothing,
                            Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Return HelpBuilder.Standard(UIEntries, "Guy Wire Set", "Guy Wire Set", "",
                                        "A Guy Wire Set is defined as all guy wires that are connected to a single elevation of the stack.  As a minimum there are 3 guy wires in a set, but there could be 4 guy wires per set specified.",
                                        Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#Region "Properties Defined by the Calling Module"

    Public Property Orien_Num As Integer 'The Orieientation Number. E.g. Orientation #1, #2, #3,...

    Public Property DM_Offset_Rad As Double 'The horizontal offset from the ggived joint to the Deadman, in lunits.
    Public Property DM_Offset_Elev As Double 'The vertical offset of the Deadman from the given elevation, in lunits. //03.13.11

    Public Property StkEff As Double  'The efficiency of the stack side guy connection, if no fiiting. (Placed here because it allows the 'Eff' function bellow to remain.)
    Public Property DeMEff As Double 'THe efficiency of the DeM end guy connection . (Placed here because it allows the 'Eff' function bellow to remain.)
    Public Property Lug_Type As String 'The type of lug, either double or single, being used on the stack side of the guy

#Region "Variables that will be set by the calling procedure (the first few are new to the ClsGuyWire Class)"

    Public Property AngIdeal As List(Of Double) 'The angle from horizontal for this set of guy wires. Assumes symmetry
    Public Property LenIdeal As List(Of Double) 'The ideal length (commonly referred to as 'L(0)0 for this set of guy wires. Assumes symmetry
    Public Property Xvector As List(Of Double)  'The vector component in the global x - direction of the unstretched cable Assumes symmetry.
    Public Property Yvector As List(Of Double)  'The vector component in the global y - direction of the unstretched cable Assumes symmetry.
    Public Property Zvector As List(Of Double)  'The vector component in the global z - direction of the unstretched cable Assumes symmetry.
    Public Property PT As List(Of Double)       'The pretension assigned to the guy wire (This is set iteratively.  It's input is just the starting value.)
    Public Property GuyTh_Cold As List(Of Double) 'The changle in the angle from the Z-direction bwetween the DM and the stack joints
    Public Property GuyTh_Hot As List(Of Double)   'The angle from the Z-direction for the guys for this set for the hot case.
    Public Property Stack_Hot_Exp As Double 'The amount the stack is projected to expand in the x- or y- direction due to the passage of hot gas. This value is considered positive.
    Public Property Stack_Cold_Exp As Double  'The amount the stack is projected to expand in the x- or y- direction due to the passage of hot gas. This value is considered positive.

#End Region

#Region "Joint,Members...Lists and collections for finding joint and member numbers"

    Public Property Joints_DM() As ClsJoint_Collection      'Joint numbers for the DM side of the guy wires
    Public Property Joints_Dummy() As ClsJoint_Collection   'Joint numbers for the dummy joints ona t the DM
    Public Property Joints_Stack() As ClsJoint_Collection   'Joint numbers for the stack side connection of this set
    Public Property Membs_Guy() As ClsMemb_Collection
    Public Property Membs_Dummy() As ClsMemb_Collection
    Public Property MaxTension As List(Of Double)
    Public Property GuySetMod_Collection As ClsGuySetMod_Collection

#End Region

#End Region

    'Defined in the Calling Module.
    Public ReadOnly Property ElevAct(Optional ByVal Orien_Index As Integer = 0) As Double
        Get
            ' Only master users with modifications get the per-orientation elevation shift.
            Return _Elevation + If(Valretro_ApplicationInfo.IsValretroMasterUser AndAlso GuySetMod_Collection.Count > 0, GuySetMod_Collection(Orien_Index).Stack_Delta_Elev, 0.0)
        End Get
    End Property

    Private _Dia As Double
    Public Property Dia(ByVal Optional Orien_Index As Integer = 0) As Double
        Get
            _Dia = Cable.Diameter_Inch
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                ' A zero override means none, so the cable value is used. Only Dia checks that
                ' Orien_Index is within the collection. BS, Modulus, Area and Wt check only that
                ' the collection is not empty.
                Dim VarModVal As Double = If(GuySetMod_Collection.Count > Orien_Index, GuySetMod_Collection(Orien_Index).Dia, 0.0)
                Return If(Extensions.IsNotZero(VarModVal), VarModVal, _Dia)
            Else
                Return _Dia
            End If
        End Get
        Set(value As Double)
            _Dia = value
        End Set
    End Property

    Public ReadOnly Property Type_Guy(ByVal Optional Orien_Index As Integer = 0) As String
        Get
            Return Cable.CableType
        End Get
    End Property

    Private _BS As Double
    Public Property BS(ByVal Optional Orien_Index As Integer = 0) As Double
        Get
            ' Pounds are converted to kips.
            _BS = Cable.BS_lbs / 1000
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Dim VarModVal As Double = If(GuySetMod_Collection.Count > 0, GuySetMod_Collection(Orien_Index).BS, 0.0)
                Return If(Extensions.IsNotZero(VarModVal), VarModVal, _BS)
            Else
                Return _BS
            End If
        End Get
        Set(value As Double)
            _BS = value
            If GuyHardware IsNot Nothing Then
                ' The hardware load limit is kept at one third of BS() in kips.
                GuyHardware.MaxLoad = BS() / 3
            End If
        End Set
    End Property

    Private _Modulus As Double
    Public Property Modulus(Optional ByVal Orien_Index As Integer = 0) As Double
        Get
            ' Psi is converted to ksi.
            _Modulus = Cable.E_psi / 1000
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Dim VarModVal As Double = If(GuySetMod_Collection.Count > 0, GuySetMod_Collection(Orien_Index).Modulus, 0.0)
                Return If(Extensions.IsNotZero(VarModVal), VarModVal, _Modulus)
            Else
                Return _Modulus
            End If

        End Get
        Set(value As Double)
            _Modulus = value
        End Set
    End Property

    Private _Area As Double
    Public Property Area(ByVal Optional Orien_Index As Integer = 0) As Double
        Get
            _Area = Cable.A_sqin
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Dim VarModVal As Double = If(GuySetMod_Collection.Count > 0, GuySetMod_Collection(Orien_Index).Area, 0.0)
                Return If(Extensions.IsNotZero(VarModVal), VarModVal, _Area)
            Else
                Return _Area
            End If
        End Get
        Set(value As Double)
            _Area = value
        End Set
    End Property

    Private _Wt As Double
    Public Property Wt(ByVal Optional Orien_Index As Integer = 0) As Double
        Get
            _Wt = Cable.Wt_lbperft
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Dim VarModVal As Double = If(GuySetMod_Collection.Count > 0, GuySetMod_Collection(Orien_Index).Wt, 0.0)
                Return If(Extensions.IsNotZero(VarModVal), VarModVal, _Wt)
            Else
                Return _Wt
            End If
        End Get
        Set(value As Double)
            _Wt = value
        End Set
    End Property

    Public ReadOnly Property Eff As Double
        Get
            ' Rope clips on either end give 0.8 and take precedence over a Custom stack
            ' termination.
            If (GuyHardware.StackTermination = "Rope Clips") Or (GuyHardware.DMTermination = "Rope Clips") Then
                Return 0.8
            ElseIf GuyHardware.StackTermination = "Custom" Then
                Return StkEff
            Else
                Return 1
            End If
        End Get
    End Property

    Public ReadOnly Property JointNum_DM(Orien_Num As Integer) As Integer
        Get
            Return Joints_DM(Orien_Num).Num
        End Get
    End Property

    Public ReadOnly Property JointNum_Dummy(Orien_Num As Integer) As Integer
        Get
            Return Joints_Dummy(Orien_Num).Num
        End Get
    End Property

    Public ReadOnly Property JointNum_Stack(Orien_Num As Integer) As Integer
        Get
            Return Joints_Stack(Orien_Num).Num
        End Get
    End Property

    Public ReadOnly Property MembNum_Guy(Orien_Num As Integer) As Integer
        Get
            Return Membs_Guy(Orien_Num).Num
        End Get
    End Property

    Public ReadOnly Property MembNum_Dummy(Orien_Num As Integer) As Integer
        Get
            Return Membs_Dummy(Orien_Num).Num
        End Get
    End Property

    Public Property GuysPerSet As Integer
    Public Property Symmetrical As Boolean  'Is this set symmetric about an elevation.
    Private _dmCount As Integer
    Private _guyLug As ClsGuyLug

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property
    Public Sub New()
        MyBase.New()

        ElevUI = New UIEntry(Me, NameOf(Elevation), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Enter the elevation of the guy wire, which is taken at the centerline of the guy lug attachment to the stack.", NameOf(ElevUI))

        PretensionBtnUI = New UIButton(Me, NameOf(PretensionBtn), "Pretension", "Click to specify the pretension on the cable.  ", NameOf(PretensionBtnUI))
        PretensionBtnUI.ClickMethod = AddressOf PretensionBtnClick

        _cable = New ClsCable With {.Parent = Me}
        CableBtnUI = New UIButton(Me, NameOf(CableBtn), "Cable Information", "Click to select the cable that is to be used for the guy wires.", NameOf(CableBtnUI))
        CableBtnUI.ClickMethod = AddressOf CableBtnClick

        _guyHardware = New ClsGuyHardware With {.Parent = Me}
        StackHardwareBtnUI = New UIButton(Me, NameOf(StackHardwareBtn), $"Guy Lug{Environment.NewLine}Termination", "Click to specify the cable hardware to attach to the stack guy lug.", NameOf(StackHardwareBtnUI))
        StackHardwareBtnUI.ClickMethod = AddressOf StackHardwareBtnClick
        StackHardwareBtnUI.HeaderColor = Brushes.LightCyan

        _guyLug = New ClsGuyLug With {.Parent = Me}
        GuylugBtnUI = New UIButton(Me, NameOf(GuylugBtn), "Guy Lug", "Click to specify the guy lug attachment used to attach the guy wire to the stack.", NameOf(GuylugBtnUI))
        GuylugBtnUI.Description = "Guy Lug"
        GuylugBtnUI.ClickMethod = AddressOf GuyLugBtnClick
        GuylugBtnUI.HeaderColor = Brushes.LightCyan

        _dmCount = 0
        ' The backing fields are set directly so the constructor does not call Validate. -1 starts
        ' the set with no deadman selected.
        _DM_Num = -1
        DM_NumUI = New UIDropDown(Me, NameOf(DM_NumString), $"Deadmen{Environment.NewLine}Set #", "Select the deadman number that is to be the anchor point for this set of guy wires.  ", NameOf(DM_NumUI))
        DM_NumUI.Description = "Deadman Number"
        DM_NumUI.HeaderColor = Brushes.Aquamarine
        DM_NumUI.BindItemSource = NameOf(DM_Num_List)

        DMHardwareBtnUI = New UIButton(Me, NameOf(DMHardwareBtn), $"Deadman{Environment.NewLine}Termination", "Click to specify the cable hardware to attach to the Deadman", NameOf(DMHardwareBtnUI))
        DMHardwareBtnUI.ClickMethod = AddressOf DmHardwareBtnClick
        DMHardwareBtnUI.HeaderColor = Brushes.Bisque

        AngIdeal = New List(Of Double)
        LenIdeal = New List(Of Double)
        Xvector = New List(Of Double)
        Yvector = New List(Of Double)
        Zvector = New List(Of Double)
        PT = New List(Of Double)
        GuyTh_Cold = New List(Of Double)
        GuyTh_Hot = New List(Of Double)

        Joints_DM = New ClsJoint_Collection
        Joints_Dummy = New ClsJoint_Collection
        Joints_Stack = New ClsJoint_Collection
        Membs_Guy = New ClsMemb_Collection
        Membs_Dummy = New ClsMemb_Collection
        MaxTension = New List(Of Double)

        GuySetMod_Collection = New ClsGuySetMod_Collection

        LayerElevation = "Elevations Stack"
        ' The field is written directly, bypassing the setter's lug update and validation.
        _Elevation = 0.7 * RiserHt

    End Sub

    Public Sub ClearCalcVals()
        ' PT, GuyTh_Cold, GuyTh_Hot, the joints and the members are kept.
        AngIdeal.Clear()
        LenIdeal.Clear()
        Xvector.Clear()
        Yvector.Clear()
        Zvector.Clear()
    End Sub

    Public Function DeltaGuy(ByVal Orien As Integer, ByRef Tth As Double) As Double
        'Define the function that Calculates the distance with only the guy outside the elasic loop sag at the pretension
        Dim DeltaL As Double

        ' Elastic stretch in inches, (L*12)*(Tth - PT*1000)/(A*E), with PT in kips, Modulus in ksi
        ' and Tth in lb. For example, L = 100 ft, A = 0.5 sq in, E = 20000 ksi and Tth = 5500 lb
        ' against PT = 5 kips give 1200*500/1e7 = 0.06 in.
        DeltaL = LenIdeal(Orien) * 12 * PT(Orien) * 1000 / (Area() * Modulus() * 1000) * (Tth / (PT(Orien) * 1000) - 1)
        ' This adds the sag take-up between pretension T0 and Tth, (wL)^2*L/(24*T0^2)*(1 -
        ' (T0/Tth)^2), in inches. Both terms are zero when Tth equals PT*1000. A zero Tth or zero
        ' PT divides by zero.
        Return DeltaL + (Wt() * LenIdeal(Orien)) ^ 2 * LenIdeal(Orien) * 12 / (24 * (PT(Orien) * 1000) ^ 2) * (1 - 1 / (Tth / (PT(Orien) * 1000)) ^ 2)

    End Function

    Public Function Guy_Tension_Thermal_Expansion(ByVal Orien_Num As Integer, ByVal StackExpansion As Double) As Double

        'NOTE: DeltaGuy is expected for a change in L which is strictly for a guy with no saa
        'Also, T is expected in units of lb.

        'IF an earlier find overwrote the Guy Horizontal extension for the Thermal growth, use a slider here //06.28.10

        If StackExpansion.IsZero(0.0001) Then
            ' Stack growth under 0.0001 adds no tension. This also skips the iteration, which
            ' divides by PT.
            Return 0
        End If

        Dim i As Integer, error_Renamed As Double

        ' Index 0 is never used. The loop stops at i = 1000, which is the last element, so the
        ' arrays cannot overrun.
        Dim scratch_Guy(1000) As Double
        Dim Tth(1000) As Double
        Dim Delta_Elev As Double

        'Assumes vertical pole deflection in global y-drection is small. This is not a bad assumption.
        Delta_Elev = StackExpansion * Math.Sin(AngIdeal(Orien_Num))

        ' The first seed is the pretension in lb, for which DeltaGuy is zero. The second seed, 10%
        ' higher, gives the secant its first slope.
        Tth(1) = PT(Orien_Num) * 1000 'Starting point of 2 idealy pretensioned guy.
        scratch_Guy(1) = DeltaGuy(Orien_Num, Tth(1))

        Tth(2) = Tth(1) * 1.1
        scratch_Guy(2) = DeltaGuy(Orien_Num, Tth(2))
        i = 2

        Do
            i = i + 1
            If (scratch_Guy(i - 1) - scratch_Guy(i - 2)).IsZero(0.0001) Then
                ' When the last two deltas are equal, the tension is repeated rather than dividing
                ' by zero. After that the next difference is also zero, so the loop ends only on
                ' tolerance or at i = 1000.
                Tth(i) = Tth(i - 1)
            Else
                ' This is a secant step toward the Tth at which DeltaGuy equals Delta_Elev. For
                ' example, with a purely elastic guy where 5000 lb gives 0 in, 5500 lb gives 0.06
                ' in and the target is 0.3 in, the next tension is 500/0.06*0.3 + 5000 = 7500 lb.
                Tth(i) = (Tth(i - 1) - Tth(i - 2)) / (scratch_Guy(i - 1) - scratch_Guy(i - 2)) * (Delta_Elev - scratch_Guy(i - 2)) + Tth(i - 2)
            End If

            scratch_Guy(i) = DeltaGuy(Orien_Num, Tth(i))
            error_Renamed = Math.Abs(scratch_Guy(i) - Delta_Elev)
        Loop Until error_Renamed <= 1.0E-02 Or i = 1000

        ' This returns only the added tension in kips, not the total. For the 7500 lb example it
        ' returns 7.5 - 5 = 2.5.
        Return Tth(i) / 1000 - PT(Orien_Num)

    End Function

    Public Sub Clear_lists()
        'This procecure erases the values in all of the lists in the ClsGuyOrien object.

        AngIdeal.Clear()
        ' MaxTension and GuySetMod_Collection are not cleared.
        LenIdeal.Clear()
        Xvector.Clear()
        Yvector.Clear()
        Zvector.Clear()
        PT.Clear()
        GuyTh_Cold.Clear()
        GuyTh_Hot.Clear()

        Joints_DM.Clear()
        Joints_Stack.Clear()
        Joints_Dummy.Clear()
        Membs_Guy.Clear()
        Membs_Dummy.Clear()

    End Sub
    Private Function Cable_Stiffness(ByVal DM_Num As Integer, Memb As ClsMemb, Tension As Double, ActualLength As Double) As Double
        Dim Lxz As Double

        ' A negative tension is raised to 0.1 lb so the cube stays positive. A zero tension is
        ' passed through unchanged.
        If Tension < 0 Then Tension = 0.1

        Lxz = Memb.XZl.Inches.Value


        ' This is an equivalent modulus in psi for a sagging cable, E/(1 +
        ' (w*Lxz)^2*A*E/(12*T^3)), with w in lb/in and Lxz the member's XZ length in inches. Low
        ' tension lowers it sharply because T is cubed.
        Dim K As Double = (Modulus() * 1000) / (1 + ((Wt() / 12 * Lxz) ^ 2 * Area() * Modulus() * 1000) / (12 * ((Tension) ^ 3)))

        If ActualLength.IsZero(0.0001) Then ActualLength = LenIdeal(DM_Num) * 12
        ' The result is the axial stiffness A*K/L in lb/in. It uses the cable's own area, not the
        ' per-orientation Area override.
        Return Cable.A_sqin * K / (ActualLength)


    End Function

    Public Sub Set_Dummy_Memb_Props(ByRef Members As ClsMemb_Collection)
        For i = 0 To LenIdeal.Count - 1
            Dim Memb As ClsMemb = Members.FindInst(MembNum_Dummy(i))
            Dim RisElem As New ClsRisElem(Me)
            ' An OD of 2 in with a 1 in wall makes a solid bar. With E = 300,000,000 psi it is far
            ' stiffer than the cable it connects to.
            RisElem.OD = 2.0
            RisElem.Thk = 1.0
            Dim SteelI As Double
            SteelI = RisElem.MomOfInertia(False)

            Memb.Ax.SquareInches.Value = RisElem.Area(False)
            Memb.J.InchesToFourth.Value = RisElem.PolarMomofInertia(False)
            Memb.Iy.InchesToFourth.Value = SteelI
            Memb.Iz.InchesToFourth.Value = SteelI
            Memb.E.PSI.Value = 300000000
            Memb.G.PSI.Value = 120000000
            Memb.R.Inches.Value = RisElem.RadOfGyration(False)
        Next i
    End Sub

    Public Sub Set_Guy_Memb_Props(ByRef Members As ClsMemb_Collection, LoadNum As Integer, ByRef Tensions As ClsGuyTension_Collection, GuySetNum As Integer)
        For i = 0 To LenIdeal.Count - 1
            Dim Tension As ClsGuyTension
            Tension = Tensions.LastIteration(GuySetNum, i, LoadNum)
            ' If no tension was found for this set, orientation and load, a new ClsGuyTension is
            ' used. Its ActualLength is then replaced by LenIdeal*12 on the next line.
            If Tension Is Nothing Then Tension = New ClsGuyTension

            Dim Memb As ClsMemb = Members.FindInst(MembNum_Guy(i))
            If Tension.ActualLength <= 0 Then Tension.ActualLength = LenIdeal(i) * 12
            Memb.AEOLOverride = Units.UniformForce.From.PoundPerInch(Cable_Stiffness(i, Memb, Tension.Tension, Tension.ActualLength))

            Memb.Ax.SquareInches.Value = Area(i)
            ' A cable carries no bending or torsion, so J, Iy, R and G are set to zero.
            Memb.J.InchesToFourth.Value = 0
            Memb.Iy.InchesToFourth.Value = 0
            ' E is back-computed so that E*A/L matches AEOLOverride. For example, 5000 lb/in, L =
            ' 1200 in and A = 0.5 sq in give E = 12,000,000 psi.
            Memb.E.PSI.Value = Memb.AEOLOverride.PoundPerInch * Memb.L.Inches / Memb.Ax.SquareInches
            Memb.R.Inches.Value = 0
            Memb.G.PSI.Value = 0

        Next i
    End Sub

    'Determines the guy length from Stack to DM at a parrticular stack elevation.
    Public Function Guy_Length(Orien_Num As Integer, Optional Stack_X_Defl As Double = 0, Optional Stack_Y_Defl As Double = 0, Optional Stack_Z_Defl As Double = 0) As Double
        'Assumes set is symetric about the given elevation, Elevation
        Dim Joint_DM, Joint_Stack As ClsJoint
        ' These locals hide the class's Joints_DM and Joints_Dummy properties. Below they hold
        ' coordinates fetched from GuySys, not the stored collections.
        Dim Joints_DM, Joints_Dummy As Dictionary(Of String, ClsJoint)

        'Assembles joints collections with deflections from the stack all zero.  This assumes stack defleections are not sufficent to change vertical component.
        Dim Joints As New ClsJoint_Collection

        Joints_Dummy = Riser.GuySys?.Dummy_Coordinates(0, 0, 0)
        Joints_DM = Riser.GuySys?.DM_Coordinates(0, 0, 0)

        'Get X, Y and Z Coordinates of DM side connection
        Joint_DM = If(Joints_DM?.Count > 0, Joints_DM.Item(Riser.GuySys?.KeyDM(Riser.GuySys?.GuySetIndex(Elevation), Orien_Num)), New ClsJoint)
        ' A missing DM joint falls back to 1 in on each axis. A missing stack-side joint falls
        ' back to 0, so the result is never a zero length.
        Dim X_DM = If(Joint_DM Is Nothing, 1, Joint_DM.X.Inches)
        Dim Y_DM = If(Joint_DM Is Nothing, 1, Joint_DM.Y.Inches)
        Dim Z_DM = If(Joint_DM Is Nothing, 1, Joint_DM.Z.Inches)
        'Get X, Y and Z Coordinates of Dummy side connection
        Joint_Stack = If(Joints_Dummy?.Count > 0, Joints_Dummy.Item(Riser.GuySys?.KeyDM(Riser.GuySys?.GuySetIndex(Elevation), Orien_Num)), New ClsJoint)
        Dim X_Stack = If(Joint_Stack Is Nothing, 0.0, Joint_Stack.X.Inches + Stack_X_Defl)
        Dim Y_Stack = If(Joint_Stack Is Nothing, 0.0, Joint_Stack.Y.Inches + Stack_Y_Defl)
        Dim Z_Stack = If(Joint_Stack Is Nothing, 0.0, Joint_Stack.Z.Inches + Stack_Z_Defl)

        Dim DeltaX = X_Stack - X_DM
        Dim DeltaY = Y_Stack - Y_DM
        Dim DeltaZ = Z_Stack - Z_DM

        'Calcullates and returns the length
        Return (DeltaX ^ 2 + DeltaY ^ 2 + DeltaZ ^ 2) ^ 0.5

    End Function


    'Determines the UNSTRETCHED length of the guy wire from the DM to the stack. Assumes cable is unstreteched.
    Public Function Guy_Length(ByVal Joints As ClsJoint_Collection, Orien_Num As Integer) As Double

        Dim Joint_DM As ClsJoint = Joints.FindInst(Joints_DM(Orien_Num).Num)
        ' The length is measured from the DM to the dummy joint, not to the stack joint.
        Dim Joint_Dummy As ClsJoint = Joints.FindInst(Joints_Dummy(Orien_Num).Num)

        Dim DeltaX As Double = Joint_Dummy.X.Inches - Joint_DM.X.Inches
        Dim DeltaY As Double = Joint_Dummy.Y.Inches - Joint_DM.Y.Inches
        Dim DeltaZ As Double = Joint_Dummy.Z.Inches - Joint_DM.Z.Inches

        Return (DeltaX ^ 2 + DeltaY ^ 2 + DeltaZ ^ 2) ^ 0.5


    End Function

    Public Function Stack_Offset_Rad(Optional ByVal Orien_Index As Integer = 0) As Double
        'This function returns the required radial offset between the centerline of the guy attachment and the centerline of the stack.

        'Calculates the radius and stiffener depth. //03.11.11
        Dim lug As ClsGuyLug = GuyLug
        ' The OD is taken at ElevAct, so a master user's elevation shift changes the offset.
        Dim OD As CommonUnit = FindOD(ElevAct(Orien_Index)).Inches
        Dim StkRadPlusStiff As Double
        ' A Double lug adds the stiffener depth and the hole distance. A Single lug adds the lug
        ' radius and the radial hole distance. Any other type uses half the OD alone.
        If Lug_Type = "Double" Then

            StkRadPlusStiff = OD / 2 + lug.StiffDepth_Hs + lug.DistStiffToHole_Hl.Inches
        ElseIf Lug_Type = "Single" Then

            StkRadPlusStiff = OD / 2 + lug.Radius_R.Inches + lug.RadialDistToHole_A
        Else
            StkRadPlusStiff = OD / 2
        End If


        Stack_Offset_Rad = StkRadPlusStiff

    End Function

    Public Function Len_PinToPin(ByVal OrienNum As Integer) As Double
        Dim DeltaL As Double
        Dim Ang As Double
        Dim GuyLen As Double

        GuyLen = Guy_Length(OrienNum, 0, 0, 0)

        If AngIdeal.Count <= 0 OrElse OrienNum >= AngIdeal.Count Then Ang = 0.0 Else Ang = AngIdeal(OrienNum)

        ' Mid-span sag in feet, w*L^2*cos(Ang)/(8*T), with L in feet and T in lb. A missing angle
        ' falls back to 0 and a missing PT falls back to 1 kip.
        DeltaL = (Wt() * (GuyLen / 12) ^ 2 * Math.Cos(Ang)) / (8 * If(PT.Count <= 0 OrElse OrienNum >= PT.Count, 1.0, PT(OrienNum)) * 1000)
        ' This is the parabolic arc length L + 8d^2/(3L) in inches. For example, w = 1 lb/ft, L =
        ' 100 ft, Ang = 0 and PT = 5 give d = 0.25 ft = 3 in, which adds 8*9/3600 = 0.02 in.
        Return GuyLen + (8 * (12 * DeltaL) ^ 2) / (3 * GuyLen)

    End Function

    Public Function Len_Purchased(ByVal OrienNum As Integer, _Settings As ClsSettings_Guy) As Double

        Dim SettingsVar As ClsSettings_Guy = _Settings

        Dim Len_PinToPin As Double
        Dim DM_Turn_HalfLen As Double
        Dim len_default As Double

        ' copied from "Built-up cable length" property in module to help move this to class

        Len_PinToPin = Me.Len_PinToPin(OrienNum) / 12

        'Sets the Hooks to hook distance(depends on assembly type). This has been replaced by an Entry on the Guy Hardware //1.25.17
        DM_Turn_HalfLen = GuyHardware.Adj_HalfLen / 12

        'Purchased length defaults to the Pin_To_Pin length.
        len_default = Len_PinToPin - DM_Turn_HalfLen
        'Code added to find the DM side rope clips turnback. Rope clips is now an option. //1.25.17
        If GuyHardware.DMTermination = "Rope Clips" Then
            ' Turnbacks are counted only when the DM end uses rope clips. In that case the
            ' stack-end turnback is added as well, if the stack also uses clips.
            Dim DM_Clips_Turnback As Double = GuyHardware.RopeClips.Rope_Turnback / 12
            Dim Stack_Clips_Turnback As Double = If(GuyHardware.StackTermination = "Rope Clips", GuyHardware.RopeClips.Rope_Turnback / 12, 0)
            Dim ClipsExtraLenPerGuy As Double = If(SettingsVar Is Nothing, 0.0, SettingsVar.Clips_Extra)

            len_default = len_default + DM_Clips_Turnback + Stack_Clips_Turnback + ClipsExtraLenPerGuy

        End If


        Return len_default


    End Function
    Public Function HardwareStackWeight() As Double
        Select Case GuyHardware.StackTermination
            Case "Spelter"
                Return GuyHardware.Spelter.Weight
            Case "Rope Clips"
                ' Rope clips add clips, a thimble and a shackle. Terminations other than Spelter
                ' and Rope Clips weigh nothing here.
                Return (GuyHardware.RopeClips.Num_Clips * GuyHardware.RopeClips.Weight + GuyHardware.Thimble.Weight + GuyHardware.Shackle.Weight)
            Case Else
                Return 0.0
        End Select

    End Function

    Public Function HardwareDMWeight() As Double

        Dim adjwt As Double
        Select Case GuyHardware.Adj
            Case "Turnbuckle"
                adjwt = GuyHardware.Turnbuckle.Weight
            Case "Take Up"
                adjwt = GuyHardware.TakeUp.Weight
            ' The adjuster weight counts only when the DM termination is Spelter or Rope Clips.
            ' Any other termination returns 0.
            Case Else
                adjwt = 0.0
        End Select

        Select Case GuyHardware.DMTermination
            Case "Spelter"
                Return GuyHardware.Spelter.Weight + adjwt
            Case "Rope Clips"
                Return (GuyHardware.RopeClips.Num_Clips * GuyHardware.RopeClips.Weight + adjwt)
            Case Else
                Return 0.0
        End Select

    End Function

End Class
