Imports System.Windows
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General

''' <summary>
''' A pendulum tuned mass damper for one vibration mode of the stack: a steel mass ring hung on
''' rods of length Pend_Length from Nsup supports at Elevation, tuned by Nsprings horizontal coil
''' springs. Its weight and wind area count only while it is Included and a TMD is the selected
''' vortex device. Lengths are in inches, weights in lb, stresses in psi.
''' </summary>
<Serializable> Public Class ClsTMD
    Inherits StackAttachDiscrete
    Implements IUserInput,
               ValretroFileIO.IFileIO

    ''' <summary>Steel weight density (lb/in³).</summary>
    Private Const RhoSteel As Double = 0.2836
    ''' <summary>Acceleration of gravity (in/s²).</summary>
    Private Const Grav As Double = 386.09
    ''' <summary>Shear modulus of the spring steel (psi).</summary>
    Private Const Gspring As Double = 11500000.0

#Region "Inputs"
    Public Property Included As Units.Boolean

    ''' <summary>
    ''' Mode the damper is tuned to: its position in the TMD list (one TMD per mode).
    ''' </summary>
    Public ReadOnly Property ModeNum As Integer
        Get
            Dim Col = TryCast(Parent, ClsTMD_Collection)
            Return If(Col Is Nothing, 1, Col.IndexOf(Me) + 1)
        End Get
    End Property
    Public Property Mode As UIEntry

    ''' <summary>Damper mass over the reduced (modal) mass of the stack.</summary>
    Public Property MassRatio As Double
    Public Property Nsprings As Integer
    Public Property Nsup As Integer
    ''' <summary>Lower and upper bound of the stack frequency, as fractions of the computed one.</summary>
    Public Property Fn_Lwr As Units.Dimensionless
    Public Property Fn_Upr As Units.Dimensionless
    ''' <summary>Structural damping of the stack without the damper.</summary>
    Public Property Bstruc As Double
    Public Property IsChainAbove As Units.Boolean
    Public Property IsChainBelow As Units.Boolean

    Public Property Pend_Length As Units.Length
    ''' <summary>Mean coil diameter of the tuning springs.</summary>
    Public Property Dcoil As Units.Length
    Public Property Ncoils As Units.Dimensionless
    ''' <summary>Rod diameter of the hangers and of the spring wire.</summary>
    Public Property Drod As Units.Length
    ''' <summary>Radial wall of the steel mass ring.</summary>
    Public Property Tmass As Units.Length
    ''' <summary>Radial clearance between the stack and the mass ring.</summary>
    Public Property Cutout_Width As Units.Length
    Public Property Nstiff As Integer
    Public Property Dstiff As Units.Length
    Public Property Tstiff As Units.Length
    Public Property Langle As Units.Length
    Public Property Tangle As Units.Length
    ''' <summary>Factor on the support loads for dynamic (swinging) effects.</summary>
    Public Property Spfac As Double
    Public Property Tblock As Double
    Public Property Lblock As Double
    Public Property Dtube As Units.Length
    Public Property Wtube As Units.Length
    Public Property Ttube As Units.Length
    Public Property Repad_Wid As Units.Length
    Public Property Repad_Thk As Units.Length
    Public Property Fy_Mass As Double
    Public Property Fy_Angle As Double
    Public Property Fy_Tube As Double
    Public Property Fy_Rods As Double
    ''' <summary>Cost per lb of the mass, and of the supports.</summary>
    Public Property ZCost_Mass As Units.Dimensionless
    Public Property ZCost_Sup As Units.Dimensionless
    Public Property Profit_margin As Double
#End Region

#Region "Results"
    Public Property Mass_Ht As Units.Length
    Public Property Mass_OD As Units.Length
    Public Property Wt_Mass As Units.Weight
    Public Property Wt_Tot As Units.Weight
    ''' <summary>Equivalent damping of the stack with the damper (worst over the frequency band).</summary>
    Public Property Btmd As Double
    Public Property BtmdUI As UIEntry
#End Region

    Public Function IsTMD() As Boolean
        Return GlobalValretroStack.StackSys.DampCriteria.Vortex_Device = "Tuned Mass Damper"
    End Function

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property

    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Return If(Included.Value AndAlso IsTMD(), New Double() {Elevation}, New Double() {})
    End Function

    ''' <summary>The mass wider than the riser element it hangs in (below Elevation), times that element's shape factor.</summary>
    Public Function FactoredWindArea() As Double
        Dim x = Riser.RisElems.FindElem(Elevation)
        Return (Mass_OD.Feet - x.OD) * x.WindAreas.Cf_Riser
    End Function

    ''' <summary>Adds FactoredWindArea to the element the mass hangs in, as OutputWindArea reports it.</summary>
    Public Overrides Sub UpdateWindArea()
        If Included.Value AndAlso IsTMD() Then Riser.RisElems.FindElem(Elevation).WindAreas.Attach += FactoredWindArea()
    End Sub

    Public Overrides Property WeightValue As Double
        Get
            Return If(Included, Wt_Tot.Lb.Value, 0.0)
        End Get
        Set(value As Double)
        End Set
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {Mode, Included, ElevUI, Pend_Length, Mass_OD, Mass_Ht, Wt_Tot, Wt_Mass, BtmdUI}
        End Get
    End Property

#Region "Tuning"
    ''' <summary>Damper weight: MassRatio•reduced mass of the mode.</summary>
    Public Function Calc_ma(DynMode As ClsDynMode) As Double
        Return MassRatio * DynMode.ReducedMass
    End Function

    ''' <summary>
    ''' Optimum damper frequency (Den Hartog): f/(1+μ). Example: f = 1.0 Hz, μ = 0.02 gives 0.980 Hz.
    ''' </summary>
    Public Function Calc_f_opt(f As Double) As Double
        Return f / (1 + MassRatio)
    End Function

    ''' <summary>Optimum damping ratio of the damper (Den Hartog): √(3μ/(8(1+μ)³)).</summary>
    Public Function Calc_Zeta_opt() As Double
        Return Math.Sqrt(3 * MassRatio / (8 * (1 + MassRatio) ^ 3))
    End Function

    ''' <summary>
    ''' Rate of one coil spring (lb/in): G•d⁴/(8•D³•N), d = Drod, D = Dcoil, N = Ncoils.
    ''' </summary>
    Public Function Calc_k_spring() As Double
        If Ncoils.Places1.Value <= 0 OrElse Dcoil.Inches.Value <= 0 Then Return 0.0
        Return Gspring * Drod.Inches ^ 4 / (8 * Dcoil.Inches ^ 3 * Ncoils.Places1)
    End Function

    ''' <summary>
    ''' Number of active coils that tunes the damper to f_opt: the springs supply what the pendulum
    ''' stiffness ma/L lacks of ma/g•(2π•f_opt)². Zero when the pendulum alone is already too stiff
    ''' (a longer pendulum is needed). Rounded to half coils.
    ''' </summary>
    Public Function Optimize_Ncoils(DynMode As ClsDynMode) As Double
        Dim ma = Calc_ma(DynMode)
        If ma <= 0 OrElse Pend_Length.Inches.Value <= 0 OrElse Nsprings < 1 Then Return 0.0
        Dim kTotal = ma / Grav * (2 * Math.PI * Calc_f_opt(DynMode.Frequency)) ^ 2
        Dim kSprings = kTotal - ma / Pend_Length.Inches
        If kSprings <= 0 Then Return 0.0
        Dim N = Gspring * Drod.Inches ^ 4 / (8 * Dcoil.Inches ^ 3 * (kSprings / Nsprings))
        Return Math.Round(N * 2) / 2
    End Function

    ''' <summary>Frequency of the damper (Hz) from the pendulum and the springs.</summary>
    Public Function Calc_fa(DynMode As ClsDynMode) As Double
        Dim ma = Calc_ma(DynMode)
        If ma <= 0 OrElse Pend_Length.Inches.Value <= 0 Then Return 0.0
        Dim k = ma / Pend_Length.Inches + Nsprings * Calc_k_spring()
        Return Math.Sqrt(k * Grav / ma) / (2 * Math.PI)
    End Function

    Public Function Calc_fa_fao_ratio(DynMode As ClsDynMode) As Double
        Dim fOpt = Calc_f_opt(DynMode.Frequency)
        Return If(fOpt > 0, Calc_fa(DynMode) / fOpt, 0.0)
    End Function

    ''' <summary>
    ''' Stack frequencies the damper must cover: eleven points from Fn_Lwr•f to Fn_Upr•f.
    ''' </summary>
    Public Function List_f(DynMode As ClsDynMode) As List(Of Double)
        Dim f = DynMode.Frequency
        Dim Lwr As Double = Fn_Lwr.Places3, Upr As Double = Fn_Upr.Places3
        If Upr <= Lwr Then Return New List(Of Double) From {f}
        Return Enumerable.Range(0, 11).Select(Function(i) f * (Lwr + (Upr - Lwr) * i / 10)).ToList
    End Function

    ''' <summary>
    ''' Peak dynamic amplification of the stack (main mass) of a two degree of freedom system under a
    ''' harmonic force, scanned over forcing ratios 0.5 to 1.5. fr = damper/stack frequency, μ = mass
    ''' ratio, ζs and ζa = stack and damper damping ratios.
    ''' </summary>
    Public Shared Function Calc_Amplification(fr As Double, Mu As Double, ZetaS As Double, ZetaA As Double) As Double
        Dim AMax As Double = 0
        For i = 0 To 1000
            Dim r = 0.5 + i / 1000.0
            Dim NumRe = fr ^ 2 - r ^ 2
            Dim NumIm = 2 * ZetaA * r * fr
            Dim DenRe = (1 - r ^ 2) * (fr ^ 2 - r ^ 2) - Mu * r ^ 2 * fr ^ 2 - 4 * ZetaS * ZetaA * r ^ 2 * fr
            Dim DenIm = 2 * ZetaA * r * fr * (1 - r ^ 2 - Mu * r ^ 2) + 2 * ZetaS * r * (fr ^ 2 - r ^ 2)
            Dim A = Math.Sqrt((NumRe ^ 2 + NumIm ^ 2) / (DenRe ^ 2 + DenIm ^ 2))
            If A > AMax Then AMax = A
        Next
        Return AMax
    End Function

    ''' <summary>
    ''' Equivalent damping of the stack with the damper, 1/(2•Amax), for each stack frequency in
    ''' ListF; Btmd is the smallest, so it holds over the whole band. The damper's own damping is
    ''' taken at the optimum ratio. With STS given, Out also compares Btmd with the damping STS-1
    ''' requires.
    ''' </summary>
    Public Sub Solve_TMD_Be(ListF As List(Of Double), STS As ClsVortex_STS16, DynMode As ClsDynMode, Out As ClsOutput_Collection)
        Dim fa = Calc_fa(DynMode)
        Dim ZetaA = Calc_Zeta_opt()
        Dim BeList = ListF.Select(Function(fs) If(fs > 0 AndAlso fa > 0, 1 / (2 * Calc_Amplification(fa / fs, MassRatio, Bstruc, ZetaA)), Bstruc)).ToList
        Btmd = If(BeList.Count > 0, BeList.Min, Bstruc)
        If Out Is Nothing Then Return
        Dim Table = New Reports.Add.ClsTableData(Me, 2, "Effective Damping over Frequency Band", Nothing, "", False, True, True)
        Table.Cols.AddDouble("Stack", "Frequency", Unit.Dynamic.Hz, ListF)
        Table.Cols.AddDouble("Effective", "Damping", Unit.None.Places4, BeList)
        Out.Add(Table.Output(Nothing, True))
        Out.Add(New Parameter(Html.Subscript("β", "tmd"), "Effective Damping with TMD (minimum over band)", Btmd, Unit.None.Places4, "ENGLISH"))
        If STS IsNot Nothing Then Out.Add(STS.Required_Damping())
    End Sub
#End Region

#Region "Geometry, weight and cost"
    Public Function Calc_Stack_OD(DynMode As ClsDynMode) As Double
        Return If(DynMode.RisElems.Count > 0, DynMode.RisElems.FindElem(Elevation).OD * 12, FindOD(Elevation).Inches.Value)
    End Function

    Public Function Calc_Stack_Thk(DynMode As ClsDynMode, Corroded As Boolean) As Double
        Return If(DynMode.RisElems.Count > 0, DynMode.RisElems.FindElem(Elevation).Thick(Corroded), FindThk(Elevation, Corroded).Inches.Value)
    End Function

    ''' <summary>Inner diameter of the mass ring: stack OD plus the clearance on both sides.</summary>
    Private Function Calc_Mass_ID(DynMode As ClsDynMode) As Double
        Return Calc_Stack_OD(DynMode) + 2 * Cutout_Width.Inches
    End Function

    ''' <summary>Outer diameter over the mass ring and its stiffening rings.</summary>
    Public Function Calc_Mass_OD(DynMode As ClsDynMode) As Double
        Return Calc_Mass_ID(DynMode) + 2 * (Tmass.Inches + Dstiff.Inches)
    End Function

    ''' <summary>
    ''' Height of the mass ring that gives the damper weight ma, after the Nstiff stiffening rings.
    ''' </summary>
    Public Function Calc_Mass_Ht(DynMode As ClsDynMode) As Double
        Dim Di = Calc_Mass_ID(DynMode)
        Dim Do1 = Di + 2 * Tmass.Inches
        Dim AShell = Math.PI / 4 * (Do1 ^ 2 - Di ^ 2)
        Dim WStiff = Nstiff * RhoSteel * Math.PI / 4 * ((Do1 + 2 * Dstiff.Inches) ^ 2 - Do1 ^ 2) * Tstiff.Inches
        Return If(AShell > 0, Math.Max(0.0, (Calc_ma(DynMode) - WStiff) / (RhoSteel * AShell)), 0.0)
    End Function

    ''' <summary>Radial reach of a support tube, from the stack to the outside of the mass.</summary>
    Private Function Calc_Reach(DynMode As ClsDynMode) As Double
        Return (Calc_Mass_OD(DynMode) - Calc_Stack_OD(DynMode)) / 2
    End Function

    ''' <summary>Weight (lb) of what is welded to the stack: a repad and a bracket angle per support.</summary>
    Private Function Calc_Wt_Stack_Attach() As Double
        Dim Repad = Repad_Wid.Inches ^ 2 * Repad_Thk.Inches
        Dim Angle = (2 * Langle.Inches - Tangle.Inches) * Tangle.Inches * Langle.Inches
        Return Nsup * (Repad + Angle) * RhoSteel
    End Function

    ''' <summary>
    ''' Weight of the supports: stack attachments, a rectangular tube outrigger and a block per
    ''' support, the hanger rods and the springs.
    ''' </summary>
    Public Function Calc_Wt_Sup(DynMode As ClsDynMode) As Double
        Dim Tube = 2 * (Dtube.Inches + Wtube.Inches - 2 * Ttube.Inches) * Ttube.Inches * Calc_Reach(DynMode)
        Dim Block = Tblock * Lblock * Lblock
        Dim Rods = Math.PI / 4 * Drod.Inches ^ 2 * Pend_Length.Inches
        Dim Spring = Math.PI / 4 * Drod.Inches ^ 2 * Math.PI * Dcoil.Inches * Ncoils.Places1
        Return Calc_Wt_Stack_Attach() + (Nsup * (Tube + Block + Rods) + Nsprings * Spring) * RhoSteel
    End Function

    Public Function Cost_Valretro() As Double
        Return Wt_Mass.Lb * ZCost_Mass.Places2 + (Wt_Tot.Lb - Wt_Mass.Lb) * ZCost_Sup.Places2
    End Function

    ''' <summary>Cost on the stack side: the attachments welded to the shell.</summary>
    Public Function Cost_Struc(DynMode As ClsDynMode) As Double
        Return Calc_Wt_Stack_Attach() * ZCost_Sup.Places2
    End Function

    Public Function Price_Tot(DynMode As ClsDynMode) As Double
        Return Cost_Valretro() * (1 + Profit_margin) + Cost_Struc(DynMode)
    End Function

    ''' <summary>
    ''' Updates the mass ring height and diameter and the weights for the mode.
    ''' </summary>
    Public Sub Update_Weights(DynMode As ClsDynMode)
        Mass_Ht.Inches.Value = Calc_Mass_Ht(DynMode)
        Mass_OD.Inches.Value = Calc_Mass_OD(DynMode)
        Wt_Mass.Lb.Value = Calc_ma(DynMode)
        Wt_Tot.Lb.Value = Wt_Mass.Lb + Calc_Wt_Sup(DynMode)
    End Sub

    ''' <summary>
    ''' Hanger rod tension per support: (Wt_Mass/Nsup)•Spfac.
    ''' </summary>
    Private Function Calc_Rod_Force() As Double
        Return If(Nsup > 0, Wt_Mass.Lb / Nsup * Spfac, 0.0)
    End Function

    ''' <summary>
    ''' Picks the smallest standard rod whose tension stress stays within 0.6•Fy_Rods, then retunes
    ''' the springs (the rod is also the spring wire).
    ''' </summary>
    Public Sub Size_Rods(DynMode As ClsDynMode)
        Wt_Mass.Lb.Value = Calc_ma(DynMode)
        Dim Sizes = {0.5, 0.625, 0.75, 0.875, 1.0, 1.25, 1.5}
        Dim Force = Calc_Rod_Force()
        Drod.Inches.Value = Sizes.FirstOrDefault(Function(d) Force / (Math.PI / 4 * d ^ 2) <= 0.6 * Fy_Rods, Sizes.Last)
        Ncoils.Places1.Value = Optimize_Ncoils(DynMode)
        Update_Weights(DynMode)
    End Sub
#End Region

    ''' <summary>
    ''' Design calculation of the damper for the mode: tuning, effective damping over the frequency
    ''' band, mass and support sizes, and the strength checks, which are returned in Worst.
    ''' </summary>
    Public Function TMD_Analysis(DynMode As ClsDynMode, STS As ClsVortex_STS16, ByRef Worst As ClsWorstCase_Collection) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        Worst = New ClsWorstCase_Collection
        Update_Weights(DynMode)

        Dim f = DynMode.Frequency
        Dim fOpt = Calc_f_opt(f)
        Dim fa = Calc_fa(DynMode)
        Out.AddHdr(1, $"Tuned Mass Damper: Mode {DynMode.ModeNum}", $"Tuned Mass Damper Design for Mode {DynMode.ModeNum}")
        Out.Add(New Parameter("f", "Natural Frequency of Stack", f, Unit.Dynamic.Hz, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("M", "red"), "Reduced (Modal) Mass of Stack", DynMode.ReducedMass, Unit.Weight.Lb_Kg.Places0, "ENGLISH"))
        Out.Add(New Parameter("μ", "Mass Ratio", MassRatio, Unit.None.Places3, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("m", "a"), "Damper Weight: μ•Mred", Calc_ma(DynMode), Unit.Weight.Lb_Kg.Places0, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("f", "opt"), "Optimum Damper Frequency: f/(1+μ)", fOpt, Unit.Dynamic.Hz, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("ζ", "opt"), "Optimum Damper Damping: √(3μ/(8(1+μ)³))", Calc_Zeta_opt(), Unit.None.Places4, "ENGLISH"))
        Out.Add(New Parameter("k", $"Spring Rate: G•{Html.Superscript("d", "4")}/(8•{Html.Superscript("D", "3")}•N), N = {Ncoils.Places1.Value}", Calc_k_spring(), Unit.None.Places2, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("f", "a"), $"Damper Frequency: √((ma/L + {Nsprings}•k)•g/ma)/(2π)", fa, Unit.Dynamic.Hz, "ENGLISH"))
        Out.AddBlank()
        Solve_TMD_Be(List_f(DynMode), STS, DynMode, Out)
        Out.AddBlank()
        Out.Add(New Parameter("H", "Mass Ring Height", Mass_Ht.Inches.Value, Unit.Length.In_mm, "ENGLISH"))
        Out.Add(New Parameter("OD", "Mass OD", Mass_OD.Inches.Value, Unit.Length.In_mm, "ENGLISH"))
        Out.Add(New Parameter(Html.Subscript("W", "tot"), "Total Damper Weight", Wt_Tot.Lb.Value, Unit.Weight.Lb_Kg.Places0, "ENGLISH"))
        If IsChainAbove Or IsChainBelow Then Out.AddLine($"Safety chains: {If(IsChainAbove, "above", "")}{If(IsChainAbove And IsChainBelow, " and ", "")}{If(IsChainBelow, "below", "")} the mass")

        Worst.AddRatioPlusMinus05("TMD Tuning: fa/fopt", If(fOpt > 0, fa / fOpt, 0.0))
        ' Hanger rods in tension.
        Dim RodArea = Math.PI / 4 * Drod.Inches ^ 2
        If RodArea > 0 Then Worst.AddMaxStress("TMD Hanger Rod Tension", Calc_Rod_Force() / RodArea, 0.6 * Fy_Rods, Unit.Stress.Psi_KPa)
        ' Mass bearing on the support block.
        Dim BlockArea = Tblock * Lblock
        If BlockArea > 0 Then Worst.AddMaxStress("TMD Mass Bearing on Block", Calc_Rod_Force() / BlockArea, 0.9 * Fy_Mass, Unit.Stress.Psi_KPa)
        ' Support tube as a cantilever over the reach.
        Dim b As Double = Wtube.Inches, d As Double = Dtube.Inches, t As Double = Ttube.Inches
        Dim STube = If(d > 0, (b * d ^ 3 - (b - 2 * t) * (d - 2 * t) ^ 3) / (6 * d), 0.0)
        Dim VSup = If(Nsup > 0, Wt_Tot.Lb / Nsup * Spfac, 0.0)
        If STube > 0 Then Worst.AddMaxStress("TMD Support Tube Bending", VSup * Calc_Reach(DynMode) / STube, 0.66 * Fy_Tube, Unit.Stress.Psi_KPa)
        ' Bracket angle leg bending under the tube reaction at half the leg.
        Dim SAngle = Tangle.Inches * Langle.Inches ^ 2 / 6
        If SAngle > 0 Then Worst.AddMaxStress("TMD Bracket Angle Bending", VSup * Langle.Inches / 2 / SAngle, 0.66 * Fy_Angle, Unit.Stress.Psi_KPa)
        Return Out
    End Function

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpText As New ClsOutput_Collection
            HelpText.AddLine("A Tuned Mass Damper (TMD) is a mass hung as a pendulum inside or around the top of the stack and tuned with springs to the stack's natural frequency, so that it adds damping to that mode and suppresses vortex shedding vibration.  One TMD may be entered per mode; the design (tuning, mass, supports) is made in the TMD design window and the resulting weight, mass size and effective damping are used in the stack analysis.", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            Return HelpBuilder.Standard(UIEntries, "Tuned Mass Damper", "Tuned Mass Damper", "", "", HelpText.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        If Included.Value AndAlso IsTMD() Then
            ValidateElevation(NameOf(Elevation), Elevation, Header)
            ValueMeets(NameOf(MassRatio), MassRatio, ">", 0, Unit.None.Places3, Header)
            Pend_Length.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            ValueMeets(NameOf(Nsup), Nsup, ">=", 3, Unit.Integer, Header)
        End If
        DisableValidation = False
    End Sub

    Public Sub New()
        Included = New Units.Boolean(Me, "Included", "TMD Included for this Mode", "Check to include a tuned mass damper for this mode.", NameOf(Included))
        Mode = New UIEntry(Me, NameOf(ModeNum), PublicConst.UITypes.Integer, Unit.Integer, "Mode", "Vibration mode the damper is tuned to.", NameOf(Mode)) With {.Description = "Mode Number"}
        Fn_Lwr = New Units.Dimensionless(Me, Html.Subscript("f", "n,lwr"), "Lower Bound of Stack Frequency (Fraction)", "The damper is checked over a band of stack frequencies, from this fraction of the computed frequency.", PublicConst.Sign.UnSigned, NameOf(Fn_Lwr))
        Fn_Upr = New Units.Dimensionless(Me, Html.Subscript("f", "n,upr"), "Upper Bound of Stack Frequency (Fraction)", "The damper is checked over a band of stack frequencies, up to this fraction of the computed frequency.", PublicConst.Sign.UnSigned, NameOf(Fn_Upr))
        IsChainAbove = New Units.Boolean(Me, "Chain Above", "Safety Chain Above the Mass", "", NameOf(IsChainAbove))
        IsChainBelow = New Units.Boolean(Me, "Chain Below", "Safety Chain Below the Mass", "", NameOf(IsChainBelow))
        Pend_Length = New Units.Length(Me, "Pendulum Length", "Pendulum Length", "Length of the hanger rods from the supports to the mass.", PublicConst.Sign.UnSigned, NameOf(Pend_Length))
        Dcoil = New Units.Length(Me, "Dcoil", "Mean Coil Diameter of Springs", "", PublicConst.Sign.UnSigned, NameOf(Dcoil))
        Ncoils = New Units.Dimensionless(Me, "Ncoils", "Number of Active Coils", "", PublicConst.Sign.UnSigned, NameOf(Ncoils))
        Drod = New Units.Length(Me, "Drod", "Rod Diameter", "", PublicConst.Sign.UnSigned, NameOf(Drod))
        Tmass = New Units.Length(Me, "Tmass", "Mass Ring Wall", "", PublicConst.Sign.UnSigned, NameOf(Tmass))
        Cutout_Width = New Units.Length(Me, "Cutout", "Clearance between Stack and Mass", "", PublicConst.Sign.UnSigned, NameOf(Cutout_Width))
        Dstiff = New Units.Length(Me, "Dstiff", "Mass Stiffening Ring Depth", "", PublicConst.Sign.UnSigned, NameOf(Dstiff))
        Tstiff = New Units.Length(Me, "Tstiff", "Mass Stiffening Ring Thickness", "", PublicConst.Sign.UnSigned, NameOf(Tstiff))
        Langle = New Units.Length(Me, "Langle", "Bracket Angle Leg", "", PublicConst.Sign.UnSigned, NameOf(Langle))
        Tangle = New Units.Length(Me, "Tangle", "Bracket Angle Thickness", "", PublicConst.Sign.UnSigned, NameOf(Tangle))
        Dtube = New Units.Length(Me, "Dtube", "Support Tube Depth", "", PublicConst.Sign.UnSigned, NameOf(Dtube))
        Wtube = New Units.Length(Me, "Wtube", "Support Tube Width", "", PublicConst.Sign.UnSigned, NameOf(Wtube))
        Ttube = New Units.Length(Me, "Ttube", "Support Tube Thickness", "", PublicConst.Sign.UnSigned, NameOf(Ttube))
        Repad_Wid = New Units.Length(Me, "Repad Width", "Repad Width", "", PublicConst.Sign.UnSigned, NameOf(Repad_Wid))
        Repad_Thk = New Units.Length(Me, "Repad Thk", "Repad Thickness", "", PublicConst.Sign.UnSigned, NameOf(Repad_Thk))
        ZCost_Mass = New Units.Dimensionless(Me, "Cost Mass", "Cost of the Mass ($/lb)", "", PublicConst.Sign.UnSigned, NameOf(ZCost_Mass))
        ZCost_Sup = New Units.Dimensionless(Me, "Cost Sup", "Cost of the Supports ($/lb)", "", PublicConst.Sign.UnSigned, NameOf(ZCost_Sup))
        Mass_Ht = New Units.Length(Me, "Mass Ht", "Height of Mass", "Height of the damper mass.", PublicConst.Sign.UnSigned, NameOf(Mass_Ht))
        Mass_OD = New Units.Length(Me, "Mass OD", "Outside Diameter of Mass", "Outside diameter of the damper mass.", PublicConst.Sign.UnSigned, NameOf(Mass_OD)) With {.SetDefaultFeetMeters = True}
        Wt_Mass = New Units.Weight(Me, "Wt Mass", "Weight of Mass", "Weight of the damper mass alone.", PublicConst.Sign.UnSigned, NameOf(Wt_Mass))
        Wt_Tot = New Units.Weight(Me, "Wt Total", "Total Weight of TMD", "Weight of the mass and its supports.", PublicConst.Sign.UnSigned, NameOf(Wt_Tot))
        BtmdUI = New UIEntry(Me, NameOf(Btmd), PublicConst.UITypes.DoubleU, Unit.None.Places4, Html.Subscript("β", "tmd"), "Effective structural damping of the mode with the TMD.", NameOf(BtmdUI)) With {.Description = "Effective Damping with TMD"}

        MassRatio = 0.02
        Nsprings = 4
        Nsup = 4
        Fn_Lwr.Places3.Value = 0.9
        Fn_Upr.Places3.Value = 1.1
        Bstruc = 0.002
        Pend_Length.Inches.Value = 48
        Dcoil.Inches.Value = 10
        Drod.Inches.Value = 0.5
        Tmass.Inches.Value = 1
        Cutout_Width.Inches.Value = 2
        Nstiff = 2
        Dstiff.Inches.Value = 4
        Tstiff.Inches.Value = 1
        Langle.Inches.Value = 4
        Tangle.Inches.Value = 0.375
        Spfac = 1.5
        Tblock = 1
        Lblock = 4
        Dtube.Inches.Value = 6
        Wtube.Inches.Value = 4
        Ttube.Inches.Value = 0.25
        Repad_Wid.Inches.Value = 8
        Repad_Thk.Inches.Value = 0.375
        Fy_Mass = 36000
        Fy_Angle = 36000
        Fy_Tube = 46000
        Fy_Rods = 36000
        ZCost_Mass.Places2.Value = 2.5
        ZCost_Sup.Places2.Value = 6
        Profit_margin = 0.25

        Header = "Tuned Mass Damper"
        ValidationClass.SetAll(Me, False)
    End Sub

    ''' <summary>
    ''' Keys are the prefix plus the names the file updater gives older files (u for MassRatio, Dr
    ''' for Drod, …); ModeType holds Included, lengths are in inches, weights in lb.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        Included.All.LineIO($"{prefix}ModeType", False)
        LineIO($"{prefix}Elev", Elevation, 0.0)
        LineIO($"{prefix}u", MassRatio, 0.02)
        LineIO($"{prefix}Nsp", Nsprings, 4)
        LineIO($"{prefix}Nsu", Nsup, 4)
        Fn_Lwr.Places3.LineIO($"{prefix}Fl", 0.9)
        Fn_Upr.Places3.LineIO($"{prefix}Fu", 1.1)
        LineIO($"{prefix}Bs", Bstruc, 0.002)
        IsChainAbove.All.LineIO($"{prefix}ChainAbove", False)
        IsChainBelow.All.LineIO($"{prefix}ChainBelow", False)
        Pend_Length.Inches.LineIO($"{prefix}Pend_Length", 48.0)
        Dcoil.Inches.LineIO($"{prefix}Dc", 10.0)
        Ncoils.Places1.LineIO($"{prefix}Nc", 0.0)
        Drod.Inches.LineIO($"{prefix}Dr", 0.5)
        Tmass.Inches.LineIO($"{prefix}Tm", 1.0)
        Cutout_Width.Inches.LineIO($"{prefix}CO", 2.0)
        LineIO($"{prefix}Ns", Nstiff, 2)
        Dstiff.Inches.LineIO($"{prefix}Ds", 4.0)
        Tstiff.Inches.LineIO($"{prefix}Ts", 1.0)
        Langle.Inches.LineIO($"{prefix}La", 4.0)
        Tangle.Inches.LineIO($"{prefix}Ta", 0.375)
        LineIO($"{prefix}S", Spfac, 1.5)
        LineIO($"{prefix}Tb", Tblock, 1.0)
        LineIO($"{prefix}Lb", Lblock, 4.0)
        Dtube.Inches.LineIO($"{prefix}Dtube", 6.0)
        Wtube.Inches.LineIO($"{prefix}Wtube", 4.0)
        Ttube.Inches.LineIO($"{prefix}Ttube", 0.25)
        Repad_Wid.Inches.LineIO($"{prefix}Rw", 8.0)
        Repad_Thk.Inches.LineIO($"{prefix}Rt", 0.375)
        LineIO($"{prefix}Fy_Mass", Fy_Mass, 36000.0)
        LineIO($"{prefix}Fy_Angle", Fy_Angle, 36000.0)
        LineIO($"{prefix}Fy_Tube", Fy_Tube, 46000.0)
        LineIO($"{prefix}Fy_Rods", Fy_Rods, 36000.0)
        ZCost_Mass.Places2.LineIO($"{prefix}Cm", 2.5)
        ZCost_Sup.Places2.LineIO($"{prefix}Cs", 6.0)
        LineIO($"{prefix}Profit_margin", Profit_margin, 0.25)
        Mass_Ht.Inches.LineIO($"{prefix}Mass_Ht", 0.0)
        Mass_OD.Inches.LineIO($"{prefix}Mass_OD", 0.0)
        Wt_Mass.Lb.LineIO($"{prefix}Wt_Mass", 0.0)
        Wt_Tot.Lb.LineIO($"{prefix}Wt_Tot", 0.0)
        LineIO($"{prefix}Bm", Btmd, 0.0)
    End Sub

    ''' <summary>
    ''' A deep copy, so the design window and its candidate designs never change the original.
    ''' </summary>
    Public Function Clone() As ClsTMD
        Dim NewTMD As ClsTMD = Extensions.Clone(Me)
        NewTMD.Parent = Parent
        Return NewTMD
    End Function

End Class
