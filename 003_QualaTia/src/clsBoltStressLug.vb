' Checks a lug's bolt group and reports one governing unity ratio. It works out the bolt group
' loads, then uses a rectangular bolt pattern to find the bolt shear V and tension T. From these
' it builds shear, bearing and tensile stresses and compares them with allowables for shear (or
' slip resistance), tension with shear interaction, and bearing. Each computed quantity is created
' with Me as its owner and a formula caption, so values and report text travel together. Results
' are cached in private fields on first read. The constructor must set Lug and Load before the
' bolt pattern is built from them.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports MathNet.Numerics

Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.Units
<Serializable> Public Class ClsBoltStressLug
    Inherits ClsStressCheckBase
    ''' <summary>
    ''' Stays Nothing until BoltLoads runs, and only the FEA resultant case stores a value here.
    ''' </summary>
    Private _BoltLoads As ClsPtLoad
    ''' <summary>
    ''' Built on the first read of UnityRatio; later reads reuse it, including the report output
    ''' attached to it.
    ''' </summary>
    Private _UnityRatio As Unity
    ''' <summary>
    ''' Built once in the constructor; its V and T are the loads that fv, fp, ft and the slip ratio
    ''' divide by.
    ''' </summary>
    Private BoltPattern As BoltPatternRectangularCol
    ''' <summary>
    ''' Lazy caches; fv is shared by the shear check and the tension interaction allowable.
    ''' </summary>
    Private _fv, _fp, _ft As Stress
    Private _Ps As Force
    ''' <summary>
    ''' Cached tensile stress area, shared by Ps and by the slip pre-load.
    ''' </summary>
    Private _As As Area
#Region "Initialization"
    'New analysis
    Public Sub New(ByVal _Lug As ILugBase, ByVal _Load As ClsPtLoad, ByVal WorstCaseCol As ClsWorstCase_Collection)
        MyBase.New()
        TitleBase = "Lug Bolting"



        ' These must be set before BoltPattern below, because BoltLoads and the pattern geometry
        ' read Lug.
        Lug = _Lug
        Load = _Load

        ' Cleared so the first reads of BoltLoads and UnityRatio compute fresh values.
        _BoltLoads = Nothing    ' Calculated in function 
        _UnityRatio = Nothing   ' Calculated in function 

        ' BoltLoads is evaluated here, so in the FEA resultant case the pattern receives the
        ' re-derived moments.
        BoltPattern = New BoltPatternRectangularCol(Lug.Nrow, Lug.Ncol, Lug.Srow, Lug.Scol,
                                               BoltLoads.Fx, BoltLoads.Fy, BoltLoads.Fz, BoltLoads.Mx, BoltLoads.My, BoltLoads.Mz)

        TOCLevel = 1

        ' Reading UnityRatio.Value here runs every sub-check while TOCLevel is 1, so sub-headers
        ' built now stay at level 2 even if Output later changes TOCLevel.
        If WorstCaseCol IsNot Nothing Then
            WorstCaseCol.AddRatio("Lug Bolting", UnityRatio.Value, 1.0, BoltLoads.Num)
        End If
    End Sub
#End Region

#Region "Properties"

#Region "Loads"
    ''' <summary>
    ''' In the FEA resultant case the weld load's moments are replaced by moments taken about the
    ''' bolt pattern. Every other case returns WeldLoad without caching it, so each call reads
    ''' WeldLoad again.
    ''' </summary>
    Public Function BoltLoads() As ClsPtLoad
        If _BoltLoads Is Nothing Then
            Select Case LugAnalysisType
                Case LugAnalysisTypes.LugAnalysisType_FEAResultant
                    _BoltLoads = WeldLoad
                    Dim Fx As Force = _BoltLoads.Fx, Fy As Force = _BoltLoads.Fy, Fz As Force = _BoltLoads.Fz
                    ' The getter recomputes Hl + (L1+L2-Hl)/2 + Lug.Ecol in inches from the
                    ' instance. Example: Hl=2, L1=6, L2=4, Lug.Ecol=1 gives 2+4+1 = 7 in.
                    Dim Ecol As Length = New Length(Me, Html.Subscript("D", "col"), "Dist Along Bolt Column Axis from Hole to Pattern Centroid", , , "BoltLoads") With {.BaseOverrideGet = Function(x As ClsBoltStressLug) (x.Hl.Inches + (x.L1.Inches + x.L2.Inches - x.Hl.Inches) / 2) + x.Lug.Ecol.Inches}
                    ' The same distance serves as the lever arm for the row moment and for
                    ' torsion.
                    Dim Srow As Length = Ecol
                    ' Example: Fz=1000 lb, Srow=5 in, Fy=200 lb, T=1 in gives 5000-100 = 4900
                    ' lb·in.
                    _BoltLoads.Mx = New Moment(Me, Html.Subscript("M", "row"), $"Row Moment: {Fz}•{Srow}-{Fy}•{T}/2", , , "BoltLoads") With {.SetDefaultValue = Moment.From.PoundInch(Fz.Pounds * Srow.Inches - Fy.Pounds * T.Inches / 2), .SetDefaultKipIn_KNcm = True}
                    ' Fx acts at half the thickness, and Fz at the offset W2-Erow.
                    _BoltLoads.My = New Moment(Me, Html.Subscript("M", "col"), $"Col Moment: {Fx}•{T}/2-{Fz}•({W2}-{Lug.Erow})", , , "BoltLoads") With {.SetDefaultValue = Moment.From.PoundInch(Fx.Pounds * T.Inches / 2 - Fz.Pounds * (W2.Inches - Lug.Erow.Inches)), .SetDefaultKipIn_KNcm = True}
                    _BoltLoads.Mz = New Moment(Me, Html.Subscript("M", "n"), $"Torsion: {Fy}•({W2}-{Lug.Erow})-{Fx}•{Srow}", , , "BoltLoads") With {.SetDefaultValue = Moment.From.PoundInch(Fy.Pounds * (W2.Inches - Lug.Erow.Inches) - Fx.Pounds * Srow.Inches), .SetDefaultKipIn_KNcm = True}

                Case Else
                    Return WeldLoad
            End Select
        End If
        Return _BoltLoads
    End Function
#End Region

    Private ReadOnly Property Bolt As ClsBolt
        Get
            Return Lug.Bolt
        End Get
    End Property

#Region "Stresses"
    ' Allowable stresses required by UnityRatioBolt
    Private ReadOnly Property fv As Stress
        Get
            If _fv Is Nothing Then
                ' Shear uses the bolt's minor area, while ft uses its tensile area.
                Dim Asf As Area = Bolt.Bolt_Area("Minor Area", Html.Subscript("A", "v"))
                _fv = New Stress(Me, Html.Subscript("f", "v"), $"Shear Stress: {BoltPattern.V}/{Asf}", , , "fv") With {.SetDefaultValue = Stress.From.PSI(BoltPattern.V.Pounds / Asf.SquareInches), .OutputPre = New ClsOutput_Collection From {Asf}, .SetDefaultPsiKPa = True}
            End If
            Return _fv
        End Get
    End Property

    Private ReadOnly Property fp As Stress
        Get
            If _fp Is Nothing Then
                ' Takes the thinner of T and Tattach; on a tie T is used.
                Dim Tb As Length = If(T.Inches <= Tattach.Inches, T, Tattach)
                ' Example: V=3000 lb, Tb=0.5 in, Db=0.75 in gives 3000/0.375 = 8000 psi.
                _fp = New Stress(Me, Html.Subscript("f", "p"), $"Bearing Stress: {BoltPattern.V}/({Tb}•{Lug.Db})", , , "fp") With {.SetDefaultValue = Stress.From.PSI(BoltPattern.V.Pounds / (Tb.Inches * Lug.Db.Inches)), .OutputPre = New ClsOutput_Collection From {Tb}, .SetDefaultPsiKPa = True}
            End If
            Return _fp
        End Get
    End Property

    Private ReadOnly Property ft As Stress
        Get
            If _ft Is Nothing Then
                Dim Asf As Area = Bolt.Bolt_Area("Tensile Area", Html.Subscript("A", "t"))
                ' The tension in the pattern is divided by the tensile area of the bolt.
                _ft = New Stress(Me, Html.Subscript("f", "t"), $"Tensile Stress: {BoltPattern.T}/{Asf}", , , "ft") With {.SetDefaultValue = Stress.From.PSI(BoltPattern.T.Pounds / Asf.SquareInches), .OutputPre = New ClsOutput_Collection From {Asf}, .SetDefaultPsiKPa = True}
            End If
            Return _ft
        End Get
    End Property
#End Region

#Region "Unity Ratio"

    Private ReadOnly Property Ps As Force   'AISC Limit States Design of Structural Joints using High-Strength Bolts Equation 2
        Get
            If _Ps Is Nothing Then
                ' The number of slip planes is fixed at one; Integer is bracketed because it is a
                ' keyword.
                Dim m As New Units.[Integer](Me, "m", "Number of Slip Planes", , , "Ps") With {.SetDefaultValue = Units.[Integer].From.All(1)}
                ' Example: As=0.5 in², Fub=120000 psi, Nd=1 gives 0.26·0.5·120000/1.2 = 13000 lb.
                _Ps = New Force(Me, Html.Subscript("P", "s"), $"Resistance:{m}•0.26•{[As]}•{Fub}/(1.2•{Nd})", , , "Ps") With {.SetDefaultValue = Force.From.Pounds(m.All * 0.26 * [As].SquareInches * Fub.PSI / (1.2 * Nd.Places3)), .OutputPre = New ClsOutput_Collection From {[As], m}}
            End If
            Return _Ps
        End Get
    End Property

    Private ReadOnly Property [As] As Area   'AISC Limit States Design of Structural Joints using High-Strength Bolts Equation 3b
        Get
            If _As Is Nothing Then
                ' n is the reciprocal of Bolt.Pitch.
                Dim Threads As New Dimensionless(Me, "n", "Pitch: Threads per inch", , , "As") With {.SetDefaultValue = Dimensionless.From.Places3(1.0 / Bolt.Pitch)}
                Select Case UnitsGlobal
                    Case "ENGLISH"
                        ' Example: Db=0.75 in, n=10 gives (0.75-0.09743)² = 0.42585, and ×π/4 that
                        ' is about 0.3345 in².
                        _As = New Area(Me, Html.Subscript("A", "s"), $"Tensile Area: (π/4)•({Db}-0.9743/{Threads}){Squared("")}", , , "As") With {.SetDefaultValue = Area.From.SquareInches(Math.PI / 4 * (Db.Inches - 0.9743 / Threads.Value) ^ 2), .OutputPre = New ClsOutput_Collection From {Threads}}
                    Case Else
                        ' The pitch is 25.4/n, taken from the same n.
                        Dim Metric_Pitch As New Dimensionless(Me, "p", "Thread Pitch Metric (mm)", , , "As") With {.SetDefaultValue = Dimensionless.From.Places3(1.0 / Threads.Places3 * 25.4)}
                        _As = New Area(Me, Html.Subscript("A", "s"), $"Tensile Area: (π/4)•({Db}-0.9382•{Metric_Pitch}){Squared("")}", , , "As") With {.SetDefaultValue = Area.From.SquareInches(Math.PI / 4 * (Db.Inches - 0.9382 * Metric_Pitch.Value) ^ 2), .OutputPre = New ClsOutput_Collection From {Metric_Pitch}}
                End Select
            End If
            Return _As
        End Get
    End Property

    Private ReadOnly Property Fub As Stress
        Get
            ' A new owned copy is made on every access; it is not cached.
            Return DirectCast(Lug.BoltUltimateStress.CopyTo(Me, "Fub"), Stress)
        End Get
    End Property

    Private ReadOnly Property Db As Length
        Get
            ' Like Fub, this copies Lug.Db on every access.
            Return DirectCast(Lug.Db.CopyTo(Me, "Db"), Length)
        End Get
    End Property

    Public Overrides ReadOnly Property UnityRatio As Unity
        Get
            If _UnityRatio Is Nothing Then
                ' IsSlip picks either the slip-critical check or the bearing-type shear check;
                ' only one shear result enters the ratio.
                Dim ur_Shear As Unity = If(CBool(Lug.IsSlip), UnityRatioSlipCritical, UnityRatioBoltShear)
                ' All three checks are built before the branch, so their output appears even when
                ' the ratio is forced to 2.
                Dim ur_Tension As Unity = UnityRatioBoltTension, ur_Bearing As Unity = UnityRatioBoltBearing

                ' With a single row a nonzero Mx cannot be shared between rows. A value of 2 makes
                ' the result fail against 1.0 and tells the user to add a row.
                If BoltLoads.Mx.Value.IsNotZero() AndAlso Lug.Nrow.Value.IsEqual(1.0) Then
                    _UnityRatio = New Unity(Me, Html.Subscript("UR", "bolt"), $"{Lug.Nrow} needs to be increased to 2", , , "UnityRatio") With {.SetDefaultValue = Unity.From.Places3(2)}

                ElseIf BoltLoads.My.Value.IsNotZero() AndAlso Lug.Ncol.Value.IsEqual(1.0) Then
                    _UnityRatio = New Unity(Me, Html.Subscript("UR", "bolt"), $"{Lug.Ncol} needs to be increased to 2", , , "UnityRatio") With {.SetDefaultValue = Unity.From.Places3(2)}

                Else
                    ' Example: shear 0.45, tension 0.82, bearing 0.30 gives 0.82.
                    _UnityRatio = New Unity(Me, Html.Subscript("UR", "bolt"), $"Max Bolt Unity Ratio: Max({ur_Shear},{ur_Tension},{ur_Bearing})", , , "UnityRatio") With {.SetDefaultValue = Unity.From.Places3({CDbl(ur_Shear), ur_Tension.Value, ur_Bearing.Value}.Max())}
                End If
                ' The sub-check results, separated by blanks, are attached to the governing ratio
                ' so that they print with it.
                _UnityRatio.OutputPre.Add({ur_Shear, Blank(), ur_Tension, Blank(), ur_Bearing, Blank()})

                AddSubHeader(_UnityRatio.OutputPre, "Bolt Max Unity Ratio", Nothing, _UnityRatio)
            End If
            Return _UnityRatio
        End Get
    End Property

    ''' <summary>
    ''' A Nothing title falls back to the TOC text. The heading goes one level below TOCLevel, with
    ''' the TOC text prefixed by the load's short label and the title followed by its long label.
    ''' </summary>
    Private Sub AddSubHeader(ByVal Output As ClsOutput_Collection, ByVal TOCDescription As String, ByVal TitleDescription As String, ByVal Unity As Unity)
        If TitleDescription Is Nothing Then TitleDescription = TOCDescription
        Output.AddHdr(TOCLevel + 1, $"{Load.LugLoadShort}{TOCDescription}", $"{TitleDescription} {Load.LoadLugLong}", "", Unity.Result, HorizontalAlignment.Left)
    End Sub

    Private ReadOnly Property UnityRatioBoltShear As Unity
        Get
            'AISC Specification for Structural Joints Using ASTM A325 or A490 Bolts SECTION 5(C) Method 2

            'LRFD: Fv=.62*FuB
            'LRFS: Fv=30 ksi (207 Mpa). Using AISC 14th with nominal properties of Bolts we have 0.62*120/1.25=60 KSI
            Dim Fv_Allowable As New Stress(Me, Html.Subscript("F", "v"), $"Allowable: .62•{Fub}/(1.2•{Nd}){Html.Subscript($"{Ref.Eqn}3-41")}", , , "UnityRatioBoltShear") With {.SetDefaultValue = Stress.From.PSI(0.62 * Fub.PSI / (1.2 * Nd)), .SetDefaultPsiKPa = True}
            ' Example: Fub=120000 psi, Nd=1 gives Fv = 0.62·120000/1.2 = 62000 psi. A new Unity is
            ' built on each access.
            Dim URshr As New Unity(Me, Html.Subscript("UR", "shr"), $"Unity Ratio Bolt Shear: {fv}/{Fv_Allowable}", , , "UnityRatioBoltShear") With {.SetDefaultValue = Unity.From.Places3(fv.PSI / Fv_Allowable.PSI), .TwoColumns = True, .EntriesPre = New Entries From {fv, Fv_Allowable, Blank()}}

            With URshr.OutputPre
                AddSubHeader(.With, "Bolt Shear Stress", "Bolt Shear Stress Check", URshr)
            End With

            Return URshr
        End Get
    End Property

    Private ReadOnly Property UnityRatioSlipCritical As Unity
        Get
            ' The pre-tension is 70% of Fub, for example 84000 psi when Fub is 120000 psi.
            Dim Fpt As New Stress(Me, Html.Subscript("F", "pt"), $"Min Requied Pre-tension: 0.7•{Fub}", , , "UnityRatioSlipCritical") With {.SetDefaultValue = Stress.From.PSI(0.7 * Fub.PSI)} ' Minimum bolt pre-tension required. Pg. 27
            Dim K As New Dimensionless(Me, "K", "Coefficient of Thread Friction", , , "UnityRatioSlipCritical") With {.SetDefaultValue = Dimensionless.From.Places3(0.2)}
            Dim Ppt As New Force(Me, Html.Subscript("P", "pt"), $"Pre-Load on Bolt: {Fpt}•{[As]}", , , "UnityRatioSlipCritical") With {.SetDefaultValue = Force.From.Pounds(Fpt.PSI * [As].SquareInches)}
            ' The torque is only reported. Example: Ppt = 84000·0.3345 ≈ 28098 lb and Db=0.75 in
            ' gives Ts = 0.2·28098·0.75 ≈ 4215 lb·in.
            Dim Ts As New Moment(Me, Html.Subscript("T", "pt"), $"Required Torque: {K}•{Ppt}•{Db}", , , "UnityRatioSlipCritical") With {.SetDefaultValue = Moment.From.PoundInch(K.Places3 * Ppt.Pounds * Db.Inches)}
            ' The ratio compares the pattern shear with the slip resistance Ps; K, Fpt, Ppt and Ts
            ' are listed for reference.
            Dim URslip As New Unity(Me, Html.Subscript("UR", "sc"), $"Unity Ratio Slip Crit: {BoltPattern.V}/{Ps}", , , "UnityRatioSlipCritical") With {.SetDefaultValue = Unity.From.Places3(BoltPattern.V.Pounds / Ps.Pounds), .TwoColumns = True, .EntriesPre = New Entries From {K, Fpt, Ppt, Ts, Ps}}

            With URslip.OutputPre

                AddSubHeader(.With, "Bolt Slip Critical", "Bolt Slip Critical Check", URslip)

                ' The lug's slip-critical requirement text is appended in goldenrod.
                .AddLineMulti(Lug.SlipCriticalRequirements, Colors.Goldenrod, HorizontalAlignment.Left, 12.0, , 105)

                .AddBlank()
            End With
            Return URslip
        End Get
    End Property

    Private ReadOnly Property UnityRatioBoltBearing As Unity
        Get
            'Bolt Bearing
            Dim Fp_Allowable As New Stress(Me, Html.Subscript("F", "p"), $"Allowable:2.4•{Fult}/(1.2*{Nd}){Html.Subscript($"{Ref.Eqn}3-42")}", , , "UnityRatioBoltBearing") With {.SetDefaultValue = Stress.From.PSI(2.4 * Fult.PSI / (1.2 * Nd)), .SetDefaultPsiKPa = True}
            ' fp already uses the thinner of the two plates.
            Dim URbrg As New Unity(Me, Html.Subscript("UR", "brg"), $"Unity Ratio Bearing: {fp}/{Fp_Allowable}", , , "UnityRatioBoltBearing") With {.SetDefaultValue = Unity.From.Places3(fp.PSI / Fp_Allowable.PSI), .TwoColumns = True, .EntriesPre = New Entries From {fp, Fp_Allowable, Blank()}}

            AddSubHeader(URbrg.OutputPre, "Bolt Bearing Stress", Nothing, URbrg)


            Return URbrg
        End Get
    End Property

    Private ReadOnly Property UnityRatioBoltTension As Unity

        Get
            ' Example: Fub=120000 psi, Nd=1 gives Ft = 100000 psi.
            Dim Ft_Allowable As New Stress(Me, Html.Subscript("F", "t"), $"{Fub}/(1.2*{Nd}) {Html.Subscript($"{Ref.Eqn}3-40")}", , , "UnityRatioBoltTension") With {.SetDefaultValue = Stress.From.PSI(Fub.PSI / (1.2 * Nd)), .SetDefaultPsiKPa = True}
            ' The allowable is reduced for shear: with Ft=100000 and fv=20000, √(1e10-1.04e9) ≈
            ' 94658 psi.
            Dim Fpt_Allowable As New Stress(Me, Html.Subscript("F", "tp"), $"Allowable:({Ft_Allowable.Squared}-2.6•{fv.Squared}){SquareRoot("")} {Html.Subscript($"{Ref.Eqn}3-43")}", , , "UnityRatioBoltTension") With {.SetDefaultValue = Stress.From.PSI((Ft_Allowable.PSI ^ 2 - 2.6 * fv.PSI ^ 2) ^ 0.5), .SetDefaultPsiKPa = True}

            ' The value divides ft by the reduced allowable Fpt, while the caption shows Ft; both
            ' allowables are listed in the entries.
            Dim URtens As New Unity(Me, Html.Subscript("UR", "tens"), $"Unity Ratio Tension: {ft}/{Ft_Allowable}", , , "UnityRatioBoltTension") With {.SetDefaultValue = Unity.From.Places3(ft.PSI / Fpt_Allowable.PSI), .TwoColumns = True, .EntriesPre = New Entries From {ft, Ft_Allowable, Fpt_Allowable}} ' 'Allowable for 3-40 and 3-43 (use the load that roduces the smaller tensile stress on the bolt) pg 3-89 stein 1

            AddSubHeader(URtens.OutputPre, "Bolt Tensile Stress", Nothing, URtens)

            Return URtens
        End Get
    End Property

    Protected Overrides Function ParameterCol() As Entries
        ' No input parameter table is produced for this check.
        Return Nothing
    End Function

    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        ' This is set first so that headers built during this call use the new level.
        TOCLevel = zTOCLevel
        With New ClsOutput_Collection
            ' Reading UnityRatio here builds and caches it if no earlier access has done so.
            .AddHdr(TOCLevel, TOC, Title, "", UnityRatio.Result, HorizontalAlignment.Left)

            ' The bolt pattern's load table comes before the ratio.
            .Add(BoltPattern.BuildTable(TOCLevel, TOC, Title))

            .AddBlank()
            ' Adds the governing ratio together with the sub-check output attached to it.
            .Add(UnityRatio)

            Return .With
        End With
    End Function
#End Region
#End Region

End Class
