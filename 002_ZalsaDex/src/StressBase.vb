' An abstract, serializable base for stress design codes: it turns material strengths (ultimate
' tensile, yield, weld ultimate, in psi) into allowable stresses for bolts, plates and fillet
' welds, under either ASD or LRFD. Each result is a labelled Units object whose formula text and
' intermediate values are kept for report output. A shared XML dataset, loaded once, supplies the
' descriptions for the selected Code_Stress. The instance field _stressFactor is shared state:
' each allowable-stress method first stores its StressFac argument there, then calls StressFactor
' to get the multiplier it applies. The class also handles settings file I/O, cloning, validation
' and the user-input and help lists, and leaves the code-specific checks as overridable stubs that
' return empty results.
<Serializable>
Partial Public MustInherit Class StressBase
    Inherits CodeBase
    Implements IStressStandardBase, IUserInput
    ''' <summary> Gets a common Shared Dataset that is used to retrieve stress coefficients
    ''' based on a users selected stress code </summary>
    Public Shared ReadOnly XMLData As XMLReadMultipleFiles
    ''' <summary>
    ''' Runs once, before any instance or shared member is used, so every instance and the
    ''' description properties read the same loaded Stress tables.
    ''' </summary>
    Shared Sub New()
        StressBase.XMLData = New XMLReadMultipleFiles
        StressBase.XMLData.AddDatatables(My.Resources.Stress, "Stress", Nothing, 0)
    End Sub

    ''' <summary>
    ''' New instances default to including the eccentric moment, which is the setting ValidateBase
    ''' does not warn about.
    ''' </summary>
    Public Sub New()
        InclMomEcc.Value = True
    End Sub

#Region "Description & Code"
    Public Property Code_Stress As String Implements IStressStandardBase.Code_Stress

    Public Property CodeDesc As String Implements IStressStandardBase.CodeDesc
    ''' <summary>
    ''' Defaults to reporting only the worst-case load for each component; when checked, every
    ''' loaded case is reported.
    ''' </summary>
    Public ReadOnly Property IsDetailedOutput As New Units.Boolean(Me, "Dtl", "Include Detailed Output for all Components", "By Default the components (Cone, Structural Flange, Baseplate, etc...) are only checked for the worst case loading. By checking this option the user will see the calculations for all loaded cases, not just the worst case.", "IsDetailedOutput") Implements IStressStandardBase.IsDetailedOutput
    ''' <summary>
    ''' Looks up the row keyed by Code_Stress in the "Codes" table of the "Stress" dataset, so
    ''' Code_Stress must already hold a code present in that table. DescriptionLong and
    ''' DescriptionBasis read other columns of the same row.
    ''' </summary>
    Public ReadOnly Property DescriptionShort As String Implements IStressStandardBase.DescriptionShort
        Get
            Dim row As DataRow
            row = StressBase.XMLData.GetRow("Stress", "Codes", Code_Stress)
            Return CStr(row.Item("Short_Description"))
        End Get
    End Property
    Public ReadOnly Property DescriptionLong As String Implements IStressStandardBase.DescriptionLong
        Get
            Dim row As DataRow
            row = StressBase.XMLData.GetRow("Stress", "Codes", Code_Stress)
            Return CStr(row.Item("Long_Description"))
        End Get
    End Property
    Public ReadOnly Property DescriptionBasis As String Implements IStressStandardBase.DescriptionBasis
        Get
            Dim row As DataRow
            row = StressBase.XMLData.GetRow("Stress", "Codes", Code_Stress)
            Return CStr(row.Item("Basis"))
        End Get
    End Property
    ''' <summary>
    ''' Copies the user-chosen code, header and option values from this instance into NewClone; the
    ''' boolean options are copied by value into the clone's own Units objects rather than by
    ''' replacing those objects.
    ''' </summary>
    Public Sub CloneBase(NewClone As StressBase)
        'Carry over description & Code_Stress if a code already selected
        With NewClone
            .CodeDesc = Me.CodeDesc
            .Code_Stress = Me.Code_Stress
            .Header = Me.Header
            .InclMomEcc.Value = Me.InclMomEcc.Value
            .FlangeMaxBoltSpacing = Me.FlangeMaxBoltSpacing
            .FlangeMaxBoltSpacingMultiple = Me.FlangeMaxBoltSpacingMultiple
            .DisableFlangeMaxBoltSpacing.Value = Me.DisableFlangeMaxBoltSpacing.Value
            .Disable_STS_Mins.Value = Me.Disable_STS_Mins.Value
            .IsDetailedOutput.Value = Me.IsDetailedOutput.Value
        End With
    End Sub
    ''' <summary>
    ''' Builds a bold 12-point section titled "Stress Criteria" that shows the long description, so
    ''' it needs a valid Code_Stress, as DescriptionLong does.
    ''' </summary>
    Public ReadOnly Property InputEcho As ClsOutput_Collection Implements IStressStandardBase.InputEcho
        Get
            Return InputEchoBuilder.Standard(Me, 1, "Stress Criteria", $"Stress Criteria:  {Me.DescriptionLong}", "", "", False, Nothing, 12.0F, General.HTMLFontStyle.Bold, False)
        End Get
    End Property
    ''' <summary>
    ''' Returns UIEntries, so a derived class that overrides UIEntries changes both this list and
    ''' the Help output built from it.
    ''' </summary>
    Public Overridable ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return UIEntries
        End Get
    End Property
    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry)
    Public Overridable ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(Me.UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region  'Description & Code

#Region "Input Parameters"

    ''' <summary>
    ''' Tooltip text for InclMomEcc; it is declared before InclMomEcc, so its initializer runs first
    ''' and the string already exists when the Units.Boolean is built.
    ''' </summary>
    Public ReadOnly TT_Ecc As String = ValretroFunctions.MultiLine({
"When a stack section has a breach, nozzle or vertical stiffeners the new ",
"section properties are calculated of this section, and the centroid of the",
"section may not be on the centerline of the stack.  Setting this option to",
"true will consider the additional eccentric moment due to this offset of the",
"section centroid from the centerline of the stack.  This is the proper way to",
"do the analysis; however prior to v5505 we were not considering this moment.",
"therefore the option is added to allow users to simulate an analysis that",
"was performed prior to v5505 and match prior results.  ",
"",
"The technically correct way to do the analysis is to check this box and include",
"the eccentric moment due to the centroid being offset from the centerline."})

    ''' <summary> If <b>true</b>, the eccentric moments due to a moved stack section centroid is incorporated.  This makes sense.
    ''' If <b>false</b> the eccentric moments are not incorporated.  This may be a simulation moving older analyses where the program did
    ''' not consider the section centroid at the breach on the stack (vs. the centerline).  Before v5505 the program did not consider
    ''' a section centroid at the breach movement from the centerline. </summary>
    Public Property InclMomEcc As New Units.Boolean(Me,
                                                "Incl_Ecc",
                                                "Include Eccentric Moment when Centroid is Offset", TT_Ecc, "InclMomEcc")
#Region "Setup"
    ''' <summary>
    ''' Clears every earlier error and warning before re-checking, so repeated validation does not
    ''' pile up duplicate warnings.
    ''' </summary>
    Public Sub ValidateBase()
        ClearErrorsAll()

        If Not InclMomEcc Then InclMomEcc.AddWarning("It is recommended that this option be checked.")
    End Sub

    ''' <summary>
    ''' Opening the editor is passed to the object returned by Codes(), and its result is returned
    ''' unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return Codes().Edit()
    End Function

    Private _FlangeMaxBoltSpacingMultiple As Double
    Public Overridable Property FlangeMaxBoltSpacingMultiple As Double Implements IStressStandardBase.FlangeMaxBoltSpacingMultiple
        Get
            Return Me._FlangeMaxBoltSpacingMultiple
        End Get
        Set(value As Double)
            Me._FlangeMaxBoltSpacingMultiple = value
        End Set
    End Property

    Private _FlangeMaxBoltSpacing As Double
    Public Overridable Property FlangeMaxBoltSpacing As Double Implements IStressStandardBase.FlangeMaxBoltSpacing
        Get
            Return Me._FlangeMaxBoltSpacing
        End Get
        Set(value As Double)
            Me._FlangeMaxBoltSpacing = value
        End Set
    End Property

    ''' <summary>
    ''' Off by default; its value is saved by FileIOStressBase and copied by CloneBase.
    ''' </summary>
    Public Overridable Property DisableFlangeMaxBoltSpacing As New Units.Boolean(Me, Html.Subscript("Dis", "BS"), "", "", "DisableFlangeMaxBoltSpacing") Implements IStressStandardBase.DisableFlangeMaxBoltSpacing
#End Region



#End Region  'Input Parameters

    ''' <summary>
    ''' The same call both reads and writes, depending on ValretroFileIO.ReadOrWrite; the last
    ''' argument of each LineIO is the default. Keys include the code, so with prefix "Riser1." and
    ''' Code_Stress "ABC" the eccentric option is stored as "Riser1.ABC.INCLMOMECC", and settings
    ''' for different codes do not overwrite each other.
    ''' </summary>
    Public Sub FileIOStressBase(prefix As String)
        prefix &= Me.Code_Stress & "."
        Me.DisableFlangeMaxBoltSpacing.All.LineIO(prefix & "DisableFlangeMaxBoltSpacing", False)
        ValretroFileIO.LineIO(prefix & "FlangeMaxBoltSpacingMultiple", Me.FlangeMaxBoltSpacingMultiple, 0)
        Me.InclMomEcc.All.LineIO(prefix & "INCLMOMECC", True)
        ' On write the Units.Boolean is passed directly; on read the value goes into a local
        ' Boolean first and is then assigned to IsDetailedOutput.All.Value.
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroFileIO.LineIO(prefix & "DetailedOutput", Me.IsDetailedOutput.All, False)
        Else
            ' Assigning Nothing to a Boolean gives False, so a missing key leaves detailed output
            ' off.
            Dim b As Boolean = Nothing
            ValretroFileIO.LineIO(prefix & "DetailedOutput", b, False)
            Me.IsDetailedOutput.All.Value = b
        End If


    End Sub

    ''' <summary>
    ''' Working holder for the material strength: the bolt methods set Fu.PSI.Value before building
    ''' Fnt, Fnv and the formula text, so labels and values match the current bolt.
    ''' </summary>
    Private Property Fu As New Units.Stress(Me, Html.Subscript("F", "u"), "Ultimate Tensile Stress", Nothing, PublicConst.Sign.Signed, "Fu")
    Private Property Fy As New Units.Stress(Me, Html.Subscript("F", "y"), "Yield Stress", Nothing, PublicConst.Sign.Signed, "Fy")

    ''' <summary>
    ''' A new Units object is built on each call, so changing the default here (Ω = 2) affects every
    ''' ASD formula that uses it. Phi below works the same way with Φ = 0.75.
    ''' </summary>
    Private Function Omega() As Units.Dimensionless
        Return New Units.Dimensionless(Me, "Ω", "Safety factor for ASD", Nothing, PublicConst.Sign.Signed, "Omega") With {.SetDefaultValue = Units.Dimensionless.From.Places0(2)}
    End Function
    Private Function Phi() As Units.Dimensionless
        Return New Units.Dimensionless(Me, "Φ", "Resistance factor for LRFD", Nothing, PublicConst.Sign.Signed, "Phi") With {.SetDefaultValue = Units.Dimensionless.From.Places0(0.75)}
    End Function
    ''' <summary>
    ''' Fnt = 0.75·Fu·SF, using the Fu set by the caller; for Fu = 120000 psi and SF = 1 this gives
    ''' 90000 psi.
    ''' </summary>
    Private Function Fnt() As Units.Stress
        Return New Units.Stress(Me, $"{Html.Subscript("F", "nt")}", $"Nominal Tensile Strength: 0.75•{Fu}{Me.StressFactor.Parameter} [Table J3.2]", Nothing, PublicConst.Sign.Signed, "Fnt") With {.SetDefaultValue = Units.Stress.From.PSI(0.75 * Fu.PSI * Me.StressFactor.Places3)}
    End Function
    ''' <summary>
    ''' Fnv = 0.45·Fu·SF; for Fu = 120000 psi and SF = 1 this gives 54000 psi.
    ''' </summary>
    Private Function Fnv() As Units.Stress
        Return New Units.Stress(Me, $"{Html.Subscript("F", "nv")}", $"Nominal Shear Strength: 0.45•{Fu}{Me.StressFactor.Parameter} [Table J3.2]", Nothing, PublicConst.Sign.Signed, "Fnv") With {.SetDefaultValue = Units.Stress.From.PSI(0.45 * Fu.PSI * Me.StressFactor.Places3)}
    End Function

#Region " Stress Factor "
    ''' <summary>
    ''' Last stress factor passed in by an allowable-stress method; StressFactor reads it, so it
    ''' must be set before StressFactor is called.
    ''' </summary>
    Private _stressFactor As Double = 1
    Public Property StressFacNormal As Double = 1
    ''' <summary>
    ''' While false, StressFactor always gives a multiplier of 1, whatever stress factor the load
    ''' combination uses.
    ''' </summary>
    Public Property AdjustAllowableStressForStressFac As Boolean = False

    ''' <summary>
    ''' Returns the multiplier applied to allowable stresses, with its display text in Parameter
    ''' and, when adjusted, explanatory lines in OutputPre. The multiplier is
    ''' StressFacNormal/_stressFactor; for a normal factor of 1 and a combination factor of 1.333 it
    ''' is about 0.75, and Parameter becomes "•0.75".
    ''' </summary>
    Public Function StressFactor(Optional OverrideStressFac As Double = 0) As Units.Dimensionless Implements IStressStandardBase.StressFactor
        ' Zero, the default, means no override, so a call with no argument uses the value the last
        ' allowable method stored.
        If OverrideStressFac <> 0 Then _stressFactor = OverrideStressFac
        Dim SF As Double
        Dim param As String
        Dim ptr As New ClsOutput_Collection
        If AdjustAllowableStressForStressFac Then
            ' When IsMatch with tolerance 0.01 treats the two factors as equal, no adjustment is
            ' made and no explanation lines are output.
            If Not ValretroFunctions.IsMatch(_stressFactor, Me.StressFacNormal, 0.01) Then
                SF = StressFacNormal / _stressFactor
                param = "•" + Units.Dimensionless.From.Places2(SF)
                With ptr
                    .AddBlank()
                    Dim u1 = PublicUnits.Unit.None.Places3
                    Dim s1 = u1.SendStrToForm(StressFacNormal, False, False)
                    Dim s2 = u1.SendStrToForm(_stressFactor, False, False)
                    .AddLineMulti($"The normal Stress Factor Is {s1}, but this load combo has a stress factor of {s2}", Nothing, System.Windows.HorizontalAlignment.Left, 12.0, General.HTMLFontStyle.Regular, 105)
                    .Add("SF", $"Allowable Stress Multiplication Factor {s1}/{s2}", SF, u1)
                    .AddBlank()
                End With
            Else
                SF = 1
                param = ""
                ptr = Nothing
            End If
        Else
            SF = 1
            param = ""
            ptr = Nothing
        End If

        ' In the cases without an adjustment, ptr is Nothing, so no extra lines are printed before
        ' the value.
        Return New Units.Dimensionless(Me, param, "", Nothing, PublicConst.Sign.Signed, "StressFactor") With {.SetDefaultValue = Units.Dimensionless.From.Places0(SF), .OutputPre = ptr}
    End Function
#End Region

#Region "Allowable Stress"

#Region " Bolt "
#Region "General Bolt Functions"

    ''' <summary>
    ''' Sets Fu and _stressFactor first, because the formula text and StressFactor both read them.
    ''' ASD gives Fu·0.75·SF/Ω and LRFD gives Φ·0.75·Fu·SF; for Fu = 120000 psi and SF = 1 these are
    ''' 45000 psi and 67500 psi.
    ''' </summary>
    Public Overridable Function BoltTensionAllow(BoltUltimateTensilePsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Ft") As Units.Stress
        Fu.PSI.Value = BoltUltimateTensilePsi
        _stressFactor = StressFac
        ' Only the default name "Ft" is turned into a subscripted label; any other name is used as
        ' given.
        Parameter = If(Parameter = "Ft", Html.Subscript("F", "t"), Parameter)
        If ASD Then  '14.2.2
            Return New Units.Stress(Me, Parameter, $"Allowable Bolt Tensile Stress: (ASD) 0.75•{Fu}/{Omega()}{Me.StressFactor(0).Parameter}", Nothing, PublicConst.Sign.Signed, "BoltTensionAllow") With {.SetDefaultValue = Units.Stress.From.PSI(BoltUltimateTensilePsi * (1 / Omega.Places3) * 0.75 * Me.StressFactor.Places3)}
        Else '(LRFD) (14.2.3) Phi taken value from 6.1.A.1 References page 31
            Return New Units.Stress(Me, Parameter, $"Allowable Bolt Tensile Stress: (LRFD) {Phi()}•0.75•{Fu}{Me.StressFactor(0).Parameter}", Nothing, PublicConst.Sign.Signed, "BoltTensionAllow") With {.SetDefaultValue = Units.Stress.From.PSI(BoltUltimateTensilePsi * Phi().Places3 * 0.75 * Me.StressFactor.Places3)}
        End If
    End Function
    ''' <summary>
    ''' Tension allowed in a bolt that also carries shear: the nominal tension is reduced by the
    ''' actual shear stress frv, capped at Fnt, and then divided by Ω (ASD) or multiplied by Φ
    ''' (LRFD). Fu must be set before Fnt() and Fnv() are built, which is why it is set first.
    ''' </summary>
    Public Overridable Function BoltCombinedTensionShearAllow(BoltUltimateTensilePsi As Double, ActualShearStressPSI As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fntp", Optional ParameterShear As String = "frv") As Units.Stress Implements IStressStandardBase.BoltCombinedTensionShearAllow
        Fu.PSI.Value = BoltUltimateTensilePsi
        _stressFactor = StressFac
        Parameter = If(Parameter = "Fntp", Html.Subscript("F", "nt") & "'", Parameter)
        ParameterShear = If(ParameterShear = "frv", Html.Subscript("f", "rv"), ParameterShear)


        If ASD Then  '9th ED J3.7a (Page 16.1-67)
            ' Fnt' = min(1.3·Fnt − Ω·Fnt/Fnv·frv·SF, Fnt). For Fu = 120000 psi, frv = 10000 psi
            ' and SF = 1: 117000 − 2·90000/54000·10000 ≈ 83667 psi, which is below the 90000 cap.
            Dim Fntp = New Units.Stress(Me, Parameter, $"Nominal Tensile Stress Modified: (ASD) 1.3•{Fnt()}-({Omega()}•{Fnt()}/{Fnv()})•{ParameterShear}≤{Fnt()}{Me.StressFactor.Parameter} [J3.2]", Nothing, PublicConst.Sign.Signed, "BoltCombinedTensionShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Math.Min(1.3 * Fnt() - Omega.Places3 * Fnt() / Fnv() * ActualShearStressPSI * Me.StressFactor.Places3, Fnt()))}
            ' Ft = Fnt'/Ω, clamped at zero so a large shear gives no negative allowable; 83667/2 ≈
            ' 41833 psi. OutputPre lists Ω, Fnt, Fnv and Fnt' so the report shows each step.
            Dim Fplp = New Units.Stress(Me, Html.Subscript("F", "t"), $"Allowable Bolt Tensile Stress: {Fntp}/{Omega()} ≥ 0", Nothing, PublicConst.Sign.Signed, "BoltCombinedTensionShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Math.Max(0, Fntp / Omega.Places3)), .OutputPre = New ClsOutput_Collection() From {Omega(), Fnt(), Fnv(), Fntp}}
            Return Fplp
        Else '(LRFD) J3.7b (Page 16.1-67)
            ' Fnt' = min(1.3·Fnt − Fnt/(Φ·Fnv)·frv·SF, Fnt). With the same inputs, 117000 −
            ' 90000/40500·10000 ≈ 94778 psi, so the 90000 psi cap applies.
            Dim Fntp = New Units.Stress(Me, Parameter, $"Nominal Tensile Stress Modified: (LRFD) 1.3•{Fnt()}-({Fnt()}/[{Phi()}•{Fnv()}])•{ParameterShear}≤{Fnt()}{Me.StressFactor.Parameter} [J3.2]", Nothing, PublicConst.Sign.Signed, "BoltCombinedTensionShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Math.Min(1.3 * Fnt() - Fnt() / (Phi.Places3 * Fnv()) * ActualShearStressPSI * Me.StressFactor.Places3, Fnt()))}
            ' Ft = max(0, Φ·Fnt'), which is 0.75·90000 = 67500 psi in the example above.
            Dim Fplp = New Units.Stress(Me, Html.Subscript("F", "t"), $"Allowable Bolt Tensile Stress: {Fntp}•{Phi()} ≥ 0", Nothing, PublicConst.Sign.Signed, "BoltCombinedTensionShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Math.Max(0, Fntp * Phi.Places3)), .OutputPre = New ClsOutput_Collection() From {Phi(), Fnt(), Fnv(), Fntp}}

            Return Fplp
        End If
    End Function
    ''' <summary>
    ''' ASD gives Fnv/Ω and LRFD gives Φ·Fnv, where Fnv already includes the stress factor; for Fu =
    ''' 120000 psi and SF = 1 these are 27000 psi and 40500 psi.
    ''' </summary>
    Public Overridable Function BoltShearAllow(BoltUltimateTensilePsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fv") As Units.Stress Implements IStressStandardBase.BoltShearAllow
        Fu.PSI.Value = BoltUltimateTensilePsi
        _stressFactor = StressFac
        Parameter = If(Parameter = "Fv", Html.Subscript("F", "v"), Parameter)
        If ASD Then
            Dim Fplp = New Units.Stress(Me, Parameter, $"Allowable Bolt Shear Stress: (ASD) {Fnv()}/{Omega()}", Nothing, PublicConst.Sign.Signed, "BoltShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fnv().PSI / Omega.Places3), .OutputPre = New ClsOutput_Collection() From {Omega(), Fnv()}}
            Return Fplp
        Else '(LRFD)
            Dim Fplp = New Units.Stress(Me, Parameter, $"Allowable Bolt Shear Stress: (LRFD) {Phi()}•{Fnv()}{Me.StressFactor(0).Parameter}", Nothing, PublicConst.Sign.Signed, "BoltShearAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Phi() * Fnv()), .OutputPre = New ClsOutput_Collection() From {Phi(), Fnv()}}
            Return Fplp
        End If
    End Function
#End Region

#End Region

#Region "Plates"
    ''' <summary>
    ''' Works from the yield stress passed in: ASD gives 0.9·Fy·SF and LRFD gives 1.35·Fy·SF, so Fy
    ''' = 36000 psi gives 32400 psi or 48600 psi.
    ''' </summary>
    Public Overridable Function PlateWeakBendingAllow(PlateYieldStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fbwp") As Units.Stress Implements IStressStandardBase.PlateWeakBendingAllow
        _stressFactor = StressFac
        Parameter = If(Parameter = "Fbwp", Html.Subscript("F", "bwp"), Parameter)
        If ASD Then
            Dim Fplp = PlateYieldStressPsi * 0.9 * Me.StressFactor.Places3
            Dim Fnt = New Units.Stress(Me, Parameter, $"Allowable Plate Weak Bending: (ASD) 0.9•{Fy}{Me.StressFactor.Parameter}", Nothing, PublicConst.Sign.Signed, "PlateWeakBendingAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fplp)}
            Return Fnt
        Else
            Dim Fplp = PlateYieldStressPsi * 1.35 * Me.StressFactor.Places3
            Dim Fnt = New Units.Stress(Me, Parameter, $"Allowable Plate Weak Bending: (LRFD) 1.35•{Fy}{Me.StressFactor.Parameter}", Nothing, PublicConst.Sign.Signed, "PlateWeakBendingAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fplp)}
            Return Fnt
        End If
    End Function
    ''' <summary>
    ''' ASD gives 0.6·Fy·SF and LRFD gives 0.9·Fy·SF; for Fy = 36000 psi these are 21600 psi and
    ''' 32400 psi.
    ''' </summary>
    Public Overridable Function PlateStrongBendingAllow(PlateYieldStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Fbsp") As Units.Stress Implements IStressStandardBase.PlateStrongBendingAllow
        _stressFactor = StressFac
        Parameter = If(Parameter = "Fbsp", Html.Subscript("F", "bsp"), Parameter)
        If ASD Then
            Dim Fplp = PlateYieldStressPsi * 0.6 * Me.StressFactor.Places3
            Dim Fbs = New Units.Stress(Me, Parameter, $"Allowable Plate Strong Bending: (ASD) 0.6•{Fy}{Me.StressFactor.Parameter}", Nothing, PublicConst.Sign.Signed, "PlateStrongBendingAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fplp)}
            Return Fbs
        Else
            Dim Fplp = PlateYieldStressPsi * 0.9 * Me.StressFactor.Places3
            Dim Fbs = New Units.Stress(Me, Parameter, $"Allowable Plate Strong Bending: (LRFD) 0.9•{Fy}{Me.StressFactor.Parameter}", Nothing, PublicConst.Sign.Signed, "PlateStrongBendingAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fplp)}
            Return Fbs
        End If
    End Function
#End Region

#Region "Weld"
    ''' <summary>
    ''' ASD gives 0.3·Fuw·SF and LRFD gives 0.45·Fuw·SF; for a weld ultimate stress of 70000 psi
    ''' these are 21000 psi and 31500 psi. The default parameter names are replaced by subscripted
    ''' labels, as in the other methods.
    ''' </summary>
    Public Overridable Function FilletWeldAllow(WeldUltimateStressPsi As Double, ASD As Boolean, StressFac As Double, Optional Parameter As String = "Sw", Optional ParameterUltStress As String = "Fuw") As Units.Stress Implements IStressStandardBase.FilletWeldAllow
        _stressFactor = StressFac
        Parameter = If(Parameter = "Sw", Html.Subscript("S", "w"), Parameter)
        ParameterUltStress = If(ParameterUltStress = "Fuw", Html.Subscript("F", "uw"), ParameterUltStress)
        If ASD Then '14.3.2
            Dim Fwa = WeldUltimateStressPsi * 0.3 * Me.StressFactor.Places3
            Dim Fw = New Units.Stress(Me, Parameter, $"Allowable Fillet Weld Stress: (ASD) 0.3•{ParameterUltStress}{Me.StressFactor(0).Parameter}", Nothing, PublicConst.Sign.Signed, "FilletWeldAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fwa)}
            Return Fw

        Else '(LRFD) (14.3.3)
            Dim Fwa = WeldUltimateStressPsi * 0.45 * Me.StressFactor.Places3
            Dim Fw = New Units.Stress(Me, Parameter, $"Allowable Fillet Weld Stress: (LRFD) 0.45•{ParameterUltStress}{Me.StressFactor(0).Parameter}", Nothing, PublicConst.Sign.Signed, "FilletWeldAllow") With {.SetDefaultValue = Units.Stress.From.PSI(Fwa)}
            Return Fw
        End If
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Off by default; saved with the other options through CloneBase.
    ''' </summary>
    Public Overridable Property Disable_STS_Mins As New Units.Boolean(Me, Html.Subscript("STS", "Mins"), "", "", "Disable_STS_Mins")

#Region " User Input - Minimum Thickness & Stiffeners "

    ''' <summary>
    ''' Base versions return empty results; a derived stress code overrides them to produce its own
    ''' checks.
    ''' </summary>
    Public Overridable Function MinimumThicknessAndStiffeners(TOCLevel As Integer) As OutputResult Implements IStressStandardBase.MinimumThicknessAndStiffeners
        Return New OutputResult()
    End Function
    Public Overridable Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult Implements IStressStandardBase.StiffeningRingStatic
        Return New OutputResult()
    End Function
#End Region

    'Not Shared with other stress codes but needed by all stress codes so put into the base code
    Public Sub UpdateSupportingInfo(_RiserName As String, _FEA As ClsRisFEA, _IsLiftAnal As Boolean,
                                          _PrimaryLoads As ClsLoadPrimary_Collection,
                                          _ComboLoads As ClsLoadCombo_Collection,
                                          _WindPress As List(Of Double),
                                          _TreatConesAsStiffeners As Boolean,
                                          ByRef _WorstRisStresses As ClsWorstRisStress_Collection) Implements IStressStandardBase.UpdateSupportingInfo

        ' Stores references to the caller's riser, FEA, load and wind data, and to its
        ' worst-stress collection, so the overridable check methods can use them later; it must be
        ' called before those checks run.
        RiserName = _RiserName
        FEA = _FEA
        IsLiftAnal = _IsLiftAnal
        PrimaryLoads = _PrimaryLoads
        ComboLoads = _ComboLoads
        WindPress = _WindPress
        WorstRisStresses = _WorstRisStresses
    End Sub

    ''' <summary>
    ''' Base versions return empty collections and results; each derived code supplies its own
    ''' allowable and actual stress output.
    ''' </summary>
    Public Overridable Function AllowableStresses(TOCLevel As Integer) As ClsOutput_Collection Implements IStressStandardBase.AllowableStresses
        Return New ClsOutput_Collection
    End Function
    Public Overridable Function ActualStresses(TOCLevel As Integer) As OutputResult Implements IStressStandardBase.ActualStresses
        Return New OutputResult
    End Function
End Class
