' Runs a vortex-shedding check for a stack under CFE 2008 and turns the resulting cross-wind
' amplitude into equivalent static loads, fatigue cycles and report output. Analysis is the entry
' point: it may first convert the wind speed, then sets Arrangement for each stack arrangement in
' turn and calls Vortex_Method2. Vortex_Method2 sets the shared FEA and Wind state, then chains
' the helpers from Strouhal number through critical speed, Scruton and Reynolds numbers,
' aerodynamic factors and peak displacement to per-element loads. The inherited Vcrit field must
' be set by Vortex_Method2 before GetNCycles reads it, and GetNCycles stores the Vm field that
' Calc_Clat reads.
Imports System.Windows.Media

<Serializable> Public Class ClsVortex_CFE2008
    Inherits VortexBase
    Implements IVortexStandard
    ''' <summary>
    ''' Exposes the editable entries in display order, with the title first and ShowAllCases last.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI,
                                 ArrangementUI,
                                 SpacingUI,
                                 Custom_SUI,
                                 NumOfModes_VortexUI,
                                 ShowAllCases}
        End Get
    End Property

    Private _Title As String
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    Private _TitleUI As UIEntry
    Public Property TitleUI As UIEntry
        Get
            Return _TitleUI
        End Get
        Set(value As UIEntry)
            _TitleUI = value
        End Set
    End Property

    ''' <summary>
    ''' Clears earlier errors before any check runs, so only the current values are flagged.
    ''' Custom_S is held between 0.1 and 0.3. NumOfModes_Vortex is held between 0 and 3, so the
    ''' integer values 1 and 2 pass.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        Dim GT As Boolean = True
        Dim EqTo As Boolean = True
        ValueMeets("Custom_S", Custom_S, ">=", 0.1, PublicUnits.Unit.None.Places4, Header, "", GT, EqTo, 0.01)
        ValueMeets("Custom_S", Custom_S, "<=", 0.3, PublicUnits.Unit.None.Places4, Header, "", Not GT, EqTo, 0.01)
        ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, ">", 0, PublicUnits.Unit.Integer, Header, "", GT, Not EqTo, 0.01)
        ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, "<", 3, PublicUnits.Unit.Integer, Header, "", Not GT, EqTo, 0.01)
        ' Runs after every check, so change notifications go out only once the error list is
        ' complete.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    ''' <summary>
    ''' Replaced in Vortex_Method2 by the wind object passed in. Calc_S, Calc_Clat, GetNCycles and
    ''' Calc_f all read design speed or turbulence from it.
    ''' </summary>
    Private Property Wind As ClsWind_CFE2008
    ''' <summary>
    ''' Indexed by antinode position in Calc_Clat, so it must hold at least as many entries as the
    ''' antinode list it is given.
    ''' </summary>
    Private Property CorrelationLengths As CorrelationLengthCollection
    Private Property Simplified As Boolean
    ''' <summary>
    ''' Mean wind speed stored by GetNCycles. Calc_Clat reads this single field, so every
    ''' correlation length records the speed GetNCycles last stored.
    ''' </summary>
    Private Property Vm As Double

    ''' <summary>
    ''' Defaults: a single stack at zero spacing, Custom_S of 0.2 and two vortex modes. Header is
    ''' the text Validate attaches to its messages.
    ''' </summary>
    Public Sub New()
        Title = "Standard: CFE 2008"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Indian IS 875 (Part 3): 1987 'Code of Practice for Design Loads for Buildings and Structures'", "TitleUI") With {.Description = Title}
        Wind = New ClsWind_CFE2008
        CorrelationLengths = New CorrelationLengthCollection

        Arrangement = "Single"
        Spacing = 0
        Custom_S = 0.2
        Simplified = True
        NumOfModes_Vortex = 2
        Code_Vortex = "Code_Vortex_CFE2008"
        Header = "Vortex CFE 2008"
    End Sub

    ''' <summary>
    ''' Builds a fresh instance, so the constructor defaults and its own TitleUI exist before the
    ''' copied fields overwrite them. The null-conditional clones keep Nothing as Nothing for Wind
    ''' and CorrelationLengths. CloneBase then copies the base-class state.
    ''' </summary>
    Public Overloads Function Clone() As ClsVortex_CFE2008
        Dim retval As New ClsVortex_CFE2008
        retval.Title = Title
        retval.Wind = Wind?.Clone()
        retval.CorrelationLengths = CorrelationLengths?.Clone
        retval.Vm = Vm
        retval.Spacing = Spacing
        retval.Custom_S = Custom_S
        retval.Simplified = Simplified
        retval.NumOfModes_Vortex = NumOfModes_Vortex
        CloneBase(retval)
        Return retval
    End Function
    ''' <summary>
    ''' Each key gets the caller's prefix plus "CFE2008.", so a prefix of "VORTEX." yields
    ''' "VORTEX.CFE2008.SPACING". The last argument of each LineIO call is the fallback value.
    ''' Arrangement is stored under the GROUP key. Vm, Wind and CorrelationLengths are not written.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO
        prefix &= "CFE2008."
        LineIO(prefix & "GROUP", Arrangement, "Single")
        LineIO(prefix & "SPACING", Spacing, 0.0)
        LineIO(prefix & "CUSTOM_S", Custom_S, 0.2)
        LineIO(prefix & "Simplified", Simplified, False)
        LineIO(prefix & "NUMOFMODES_VORTEX", NumOfModes_Vortex, 2)
        ShowAllCases.All.LineIO(prefix & "SHOWALLCASES", False)
    End Sub

    ''' <summary>
    ''' Multiplies the damping value from DampCriteria by 2π, so 0.005 becomes about 0.0314. Falls
    ''' back to mode 1 when no dynamic mode is set.
    ''' </summary>
    Public Function Calc_Bs_LogDec(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim DynModeToUse As Integer = If(DynMode Is Nothing, 1, DynMode.ModeNum)
        Dim retval = DampCriteria.Calc_Bs(DynModeToUse, Nothing, "ENGLISH") * 2 * Math.PI
        Output?.Add("Bs", "Structural Log Decrement Damping", retval, "NONE", PublicUnits.Unit.None.Places4)
        Return retval
    End Function

    ''' <summary>
    ''' Converts the stack height from feet to metres with 0.304801, so 100 ft gives about 30.48 m.
    ''' All CFE equations here work in metres.
    ''' </summary>
    Private Function H() As Double
        Return StackHt() * 0.304801
    End Function

    ''' <summary>
    ''' Returns the Strouhal number: 0.18 for a single stack, or a spacing-dependent value for a
    ''' group. In the group branch the Clat steps are computed with St fixed at 0.2 and are only
    ''' written to Output; the return value depends on the spacing ratio alone. A ratio below 1 sets
    ''' Abort and returns 0.01, and Vortex_Method2 stops on that flag.
    ''' </summary>
    Private Function Calc_S(OD As Double, Units As String, Optional ByRef Abort As Boolean = False, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval As Double
        If Arrangement = "Group" Then
            Output?.AddLine("CFE 2008 doesn't have a method to estimate Strouhal number for grouped stacks, but since")
            Output?.AddLine("it is very similar to Euro EN 1991-1-4, the Euro method has been followed for St calc.")
            Output?.AddBlank()

            Output?.Add("A", "Horizontal Center to Center Spacing of Idential Stacks", Spacing, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
            Output?.Add("A/b", "Ratio of stack spacing to stack diameter", Spacing / OD, "ENGLISH", PublicUnits.Unit.None.Places2)
            Dim SD As Double = Spacing / OD

            Dim Vc As Double = Calc_Vc(OD, 0.2, Units, Nothing)
            Dim Vdp = Wind.Calc_Vdp(H(), Output)
            Dim Re As Double = Calc_Re(OD, 0.2, Units, Output)
            Dim Clat0 = Calc_Clat0(Re, Output)
            Dim Clat As Double
            ' Example: Vc = 6 and Vdp = 7.5 give a ratio of 0.8, which is at or below 0.83, so
            ' Clat equals Clat0.
            Dim Ratio = Vc / Vdp
            Output?.Add("Vcrit/Vdp", "Ratio of Vcrit / Vdp", Ratio, Units, PublicUnits.Unit.None.Places2)
            ' The middle formula joins the two outer bands: at 0.83 it gives about 1.0·Clat0, at
            ' 1.25 it gives 0, and a ratio of 1.0 gives 0.6·Clat0.
            If Ratio <= 0.83 Then
                Clat = Clat0
                Output?.Add("Clat", "Since Vcrit/Vdp <= 0.83 then equals Clat0", Clat, Units, PublicUnits.Unit.None.Places3)
            ElseIf Ratio >= 1.25 Then
                Clat = 0
                Output?.Add("Clat", "Since Vcrit/Vdp >= 1.25 then equals 0", Clat, Units, PublicUnits.Unit.None.Places3)
            Else
                Clat = (3 - 2.4 * Ratio) * Clat0
                Output?.Add("Clat", "Since 0.83 < Vcrit/Vdp < 1.25 then:    (3-2.4*(Vcrit/Vdp))*Clat0", Clat, Units, PublicUnits.Unit.None.Places3)
            End If

            ' Spacings closer than one diameter are not covered. The branch returns at once with
            ' Abort set, so no later steps run for this arrangement.
            If SD < 1 Then
                Dim SDText = PublicUnits.Unit.None.Places2.SendStrToForm(Spacing / OD, Units, True, False, "", False)
                Output?.AddLine("Warning! The group stack Spacing to Avg Diameter Ratio (" & SDText & ") Is less than 3.  Interence effects should be establed by reference to model tests Or other studies of similar arrangements (A/D < 1).")
                retval = 0.01
                Abort = True
                Return retval
            ElseIf SD >= 1 And SD <= 10 Then
                Clat *= 1.5
                Output?.Add("Clat", "Since 1 > Ratio >= 10 then: Clat = Clat * 1.5", Clat, Units, PublicUnits.Unit.None.Places3)
            ElseIf SD < 15 Then
                Clat = Interpolate_LinLin(10, SD, 15, 1.5 * Clat, Clat, True)
                Output?.Add("Clat", "Since 10 > Ratio >= 15 then Interpolate betwen Clat and 1.5*Clat", Clat, Units, PublicUnits.Unit.None.Places3)
            End If

            ' Example: Spacing 3 and OD 1 give a ratio of 3, so St = 0.1 + 0.085·log10(3) ≈ 0.141.
            ' A ratio of 20 falls to the else branch and gives 0.2.
            If SD >= 1 And SD <= 15 Then
                retval = 0.1 + 0.085 * Math.Log10(SD)
                Output?.Add("St", "Strouhal Number, Since 1 >= Ratio > 15 then:  0.1 + 0.085*Log10(Ratio)", retval, Units, PublicUnits.Unit.None.Places3)
            Else
                retval = 0.2
                Output?.Add("St", "Strouhal Number, Since Ratio < 1 or Ratio is > 15 then:  0.2", retval, Units, PublicUnits.Unit.None.Places3)
            End If
        Else
            retval = 0.18
            Output?.Add("St", "Strouhal number for a single stack", retval, Units, PublicUnits.Unit.None.Places3)
        End If

        Return retval
    End Function
    ''' <summary>
    ''' Critical speed is b·n/S. For example, b = 1.5 m, n = 0.8 Hz and S = 0.18 give about 6.67
    ''' m/s. DynMode must be set, because its frequency is read without a check.
    ''' </summary>
    Private Function Calc_Vc(OD As Double, S As Double, Optional Units As String = "METRIC", Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval = OD * DynMode.Frequency / S
        Output?.Add("Vc", "Critical Wind Speed:  b * n / S ", retval, Units, PublicUnits.Unit.Velocity.Mph_mPers)
        Return retval
    End Function
    Private Function Calc_Rho(Optional Output As ClsOutput_Collection = Nothing) As Double
        Return Calc_AirDensMetric(Output)
    End Function
    ''' <summary>
    ''' The result feeds kp in Vortex_Method2 through Sc/(4π·Ka). Calc_Rho is called without Output
    ''' so air density is not reported a second time; Vortex_Method2 has already written it.
    ''' </summary>
    Private Function Calc_Sc(OD As Double, Units As String, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim me1 As Double = DynMode.Me1 * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
        Dim bs As Double = DampCriteria(DynMode.ModeNum)
        Dim rho As Double = Calc_Rho()
        ' Mass per length is converted from lb/ft to kg/m to match Rho in kg/m^3 and OD in m.
        ' Example: me = 500, bs = 0.005, Rho = 1.225, b = 1.5 gives Sc ≈ 11.4.
        Dim retval = 2 * me1 * bs * 2 * Math.PI / (rho * OD ^ 2)
        Output?.Add("Sc", "Scruton Number: 2 * me * Bs * 2 * PI / (Rho * D1^2)", retval, Units, PublicUnits.Unit.None.Places2)
        Return retval
    End Function
    ''' <summary>
    ''' Piecewise in Re. The coefficient is 0.7 up to 3e5, then log-interpolated down to 0.2 at 5e5.
    ''' It stays at 0.2 up to 5e6, is log-interpolated up to 0.3 at 1e7, and is 0.3 above that.
    ''' </summary>
    Private Function Calc_Clat0(Re As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval As Double
        If Re <= 300000 Then
            retval = 0.7
        ElseIf Re > 300000 And Re <= 500000 Then
            retval = Interpolate_LogLin(300000, Re, 500000, 0.7, 0.2)
        ElseIf Re > 500000 And Re <= 5000000 Then
            retval = 0.2
        ElseIf Re > 5000000 And Re <= 10000000 Then
            retval = Interpolate_LogLin(5000000, Re, 10000000, 0.2, 0.3)
        Else
            retval = 0.3
        End If
        Output?.Add("Clat0", "Lateral Force Coefficient based upon Re (Figure E.2)", retval, "ENGLISH", PublicUnits.Unit.None.Places3)
        Return retval
    End Function
    ''' <summary>
    ''' For each antinode it works out St, Vcrit, Re and Clat0 from that correlation length's
    ''' average diameter, then applies the same 0.83/1.25 ratio bands as Calc_S. The Abort flag from
    ''' Calc_S is not kept here. It returns the largest Clat, and through the ByRef arguments the Vm
    ''' and Vcrit of the first entry whose Clat matches that maximum within 0.01.
    ''' </summary>
    Private Function Calc_Clat(AntiNodes As List(Of Object), ByRef Vcrit_Worst As Double, ByRef Vm_Worst As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval As Double
        Dim Clats As New List(Of Double)
        Dim Vcrits As New List(Of Object)


        Dim Vms As New List(Of Object)

        For i = 0 To AntiNodes.Count - 1
            Dim CorrLength = CorrelationLengths(i)
            Dim Avg_b As Parameter = CorrLength.B(False)
            Dim Local_Vdp As Double = Wind.Calc_Vdp(H(), Nothing)
            Dim St As Double = Calc_S(Avg_b, "ENGLISH", False)
            Dim Vcrit As Double = Calc_Vc(Avg_b, St)
            ' Reynolds number with kinematic viscosity 1.5e-5 m²/s. For example, Vcrit = 6 m/s and
            ' b = 1.5 m give 6e5.
            Dim Re As Double = Vcrit * Avg_b / 0.000015
            Dim Clat0 As Double = Calc_Clat0(Re)
            Vms.Add(Vm)
            Vcrits.Add(Vcrit)
            Dim Ratio = Vcrit / Vm
            ' Str puts a leading space before positive numbers, so Trim is needed to get labels
            ' such as "Clat1" rather than "Clat 1".
            Dim hdrID As String = Str(i + 1).Trim
            ' Holds the Clat line apart so it can be appended after the inputs that produce it.
            Dim tmpOutput As New ClsOutput_Collection
            If Ratio <= 0.83 Then
                retval = Clat0
                tmpOutput.Add("Clat" & hdrID, "Since Ratio <= 0.83: Clat0 {Table E.3}", retval, "NONE", PublicUnits.Unit.None.Places3)
            ElseIf Ratio >= 1.25 Then
                retval = 0
                tmpOutput.Add("Clat" & hdrID, "Since Ratio >= 1.25: 0   {Table E.3}", retval, "NONE", PublicUnits.Unit.None.Places3)
            Else
                retval = (3 - 2.4 * Ratio) * Clat0
                tmpOutput.Add("Clat" & hdrID, "0.83 <= Ratio <= 1.25: (3 - 2.4*Ratio) * Clat0   {Table E.3}", retval, "NONE", PublicUnits.Unit.None.Places3)
            End If
            Clats.Add(retval)

            Dim blbl = String.Format("b{0}", hdrID)
            Dim vcritlbl = String.Format("Vcrit{0}", hdrID)

            Dim vmlbl = String.Format("Vm{0}", hdrID)
            Output?.AddLine(String.Format("Clat Calculation for Correlation Length # {0}:", i + 1))
            Output?.Add(blbl, String.Format("Average diameter for correlation length # {0}", hdrID), Avg_b, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
            Output?.Add(vmlbl, String.Format("Mean wind speed for Correlation Length # {0} {{Eqn 4.3}}", hdrID), Vm, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
            Output?.Add(vcritlbl, String.Format("Critical Wind Speed:  {0} * n / St  {{Eqn E.2}}", blbl), Vcrit, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
            Output?.Add(String.Format("Re{0}", hdrID), String.Format("Reynolds Number:  {0} * {1} / (15*10^-6 m^2/2)   {{Eqn E.5}}", blbl, vcritlbl), Re, "NONE", PublicUnits.Unit.Scientific.Places2)
            Output?.Add(String.Format("Ratio{0}", hdrID), String.Format("Ratio:  {0} / {1}  {{Ref Table E.3}}", vcritlbl, vmlbl), Ratio, "NONE", PublicUnits.Unit.None.Places3)
            Output?.Add(String.Format("Clat0{0}", hdrID), "Basic lateral force coeffic for circular cylinders {Fig E.2}", Clat0, "NONE", PublicUnits.Unit.None.Places3)
            Output?.Add(tmpOutput)
            If Output IsNot Nothing Then Output.AddBlank()
        Next
        ' Max throws on an empty sequence, so at least one antinode is needed.
        Dim MaxClat As Double = Clats.Max
        For i = 0 To CorrelationLengths.Count - 1
            If IsMatch(MaxClat, Clats(i), 0.01) Then
                Vm_Worst = CDbl(Vms(i))
                Vcrit_Worst = CDbl(Vcrits(i))
                Exit For
            End If
        Next

        Output?.Add("Clat", "Maximum value of Clat from all considered correlation lengths", MaxClat, "NONE", PublicUnits.Unit.None.Places3)
        If Output IsNot Nothing Then Output.AddBlank()
        retval = MaxClat

        Return retval
    End Function

    ''' <summary>
    ''' N = max(1e4, 2·T·n·ε0·(Vcrit/V0)²·exp(−(Vcrit/V0)²)), with V0 = 0.2·Vm and T = years·3.2e7
    ''' s. Example: 20 years, n = 1 Hz and Vcrit/V0 = 1 give 2·6.4e8·0.15·0.368 ≈ 7.1e7. It reads
    ''' the Vcrit field, so Vortex_Method2 must store it first. The full working is attached to the
    ''' result as OutputPre.
    ''' </summary>
    Public Overrides Function GetNCycles() As Parameter
        Dim Output As New ClsOutput_Collection
        Output.AddLine("CFE 2008 doesn't have a method for estimating number of fatigue cycles, but since CFE is", Colors.Blue)
        Output.AddLine("similar to Euro EN 1991-1-4, the Euro calculation method has been followed:", Colors.Blue)

        Dim local_Vcrit As New Parameter(Html.Subscript("V", "crit"), "Critical Wind Speed corresponding to Clat calculation", Vcrit, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        ' Overwrites the shared Vm field with the design speed at the stack height, which
        ' Calc_Clat later reads.
        Vm = Wind.Calc_Vdp(H(), Nothing)
        Dim local_Vm As New Parameter(Html.Subscript("V", "m"), "Mean Wind Speed corresponding to Clat calculation", Vm, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        Dim local_Vo As New Parameter(Html.Subscript("V", "o"), String.Format("Weibull probability distribution: 0.2•{0}  [{1} E.10]", local_Vm, Ref.Eqn), local_Vm * 0.2, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        Dim local_TyrsLife As New Parameter(Html.Subscript("T", "yrs"), "Life Of Structure In Years", Codes.CurrentFatigue.TyrsLife, PublicUnits.Unit.Time.Years, "NONE")
        Dim local_T As New Parameter("T", String.Format("Life Of Structure In Seconds: 3.2•{0}•{1}", Html.Superscript("10", "7"), local_TyrsLife), local_TyrsLife * 3.2 * 10 ^ 7, PublicUnits.Unit.Scientific.Places2, "NONE")
        Dim Bandwidth = New Parameter(Html.Subscript("E", "0"), String.Format("Bandwidth factor: 0.15 [{0} E.10]", Ref.Eqn), 0.15, "NONE", PublicUnits.Unit.None.Places3)

        Dim local_NCalc As New Parameter(Html.Subscript("N", "calc"), String.Format("Num Cycles: 2•{0}•{1}•{2}•{3}•{4} [{5} E.10]", local_T, N(), Bandwidth, Html.Superscript(String.Format("({0}/{1})", local_Vcrit, local_Vo), "2"), Html.Superscript("e", Html.Superscript(String.Format("-({0}/{1})", local_Vcrit, local_Vo), "2")), Ref.Eqn), 2 * local_T * N() * Bandwidth * (Vcrit / local_Vo) ^ 2 * Math.Exp(-(Vcrit / local_Vo) ^ 2), PublicUnits.Unit.Scientific.Places3, "NONE")
        Output.Add(local_Vcrit, local_Vm, local_Vo, local_TyrsLife, N(), local_T, Bandwidth, local_NCalc)
        Dim retval As New Parameter("N", String.Format("Num Cycles: Max({0}, {1}) [{2} E.10 Note 1]", Html.Superscript("10", "4"), local_NCalc, Ref.Eqn), Math.Max(10000.0, CDbl(local_NCalc)), PublicUnits.Unit.Scientific.Places3, "NONE") With {.OutputPre = Output}
        Return retval
    End Function
    ''' <summary>
    ''' Returns the mode frequency parameter after labelling it with the mode number, for use in the
    ''' cycle formula and its report text.
    ''' </summary>
    Private Function N() As Parameter
        Dim retval = DynMode.FrequencyParam
        retval.Description = String.Format("Frequency for Mode # {0}", DynMode.ModeNum)
        Return retval
    End Function
    ''' <summary>
    ''' The value is 2 at Re ≤ 1e5 and 1 at Re ≥ 1e6, with a log-interpolated dip to 0.5 at 5e5. Re
    ''' of exactly 5e5 falls to the Else branch, which starts at 0.5.
    ''' </summary>
    Private Function Calc_Kamax(Re As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval As Double
        If Re <= 100000 Then
            retval = 2
        ElseIf Re >= 1000000 Then
            retval = 1
        ElseIf Re > 100000 And Re < 500000 Then
            retval = Interpolate_LogLin(100000, Re, 500000, 2, 0.5)
        Else
            retval = Interpolate_LogLin(500000, Re, 1000000, 0.5, 1)
        End If
        Output?.Add("Kamax", "Constant From Table 4.4.4", retval, "NONE", PublicUnits.Unit.None.Places3)
        Return retval
    End Function
    ''' <summary>
    ''' Same Re bands as Calc_Kamax. The value goes from 0.02 down to 0.005 at 5e5, then back up to
    ''' 0.01 at 1e6.
    ''' </summary>
    Private Function Calc_Ca(Re As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim retval As Double
        If Re <= 100000 Then
            retval = 0.02
        ElseIf Re >= 1000000 Then
            retval = 0.01
        ElseIf Re > 100000 And Re < 500000 Then
            retval = Interpolate_LogLin(100000, Re, 500000, 0.02, 0.005)
        Else
            retval = Interpolate_LogLin(500000, Re, 1000000, 0.005, 0.01)
        End If
        Output?.Add("Ca", "Constant taken from Table 4.4.4", retval, "NONE", PublicUnits.Unit.None.Places3)
        Return retval
    End Function

    ''' <summary>
    ''' Brings the CFE 2008 wind speed in line with the active wind code, then runs the method once
    ''' per stack arrangement. Each arrangement receives clones of the mode and load sets.
    ''' Vortex_Method2 clears and refills StaticLoads on every pass, so without the clones every
    ''' arrangement would share the last pass's loads.
    ''' </summary>
    Public Function Analysis(_TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        Dim Output As New ClsOutput_Collection
        TOCLevel = _TOCLevel
        ' The conversion runs only when another wind code is active; with CFE 2008 itself the
        ' entered speed is used as is.
        If Codes.Code_Wind <> "Code_Wind_CFE2008" Then
            With Codes.Wind_CFE2008
                .Vr.mps.Value = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_CFE2008.Basis, "ENGLISH", UnitsGlobal, Output, 0, "Vortex Shedding Wind Conversion")
                .Vr.mps.Value = .Vr.mps
            End With
        End If

        ' Returns before any arrangement is built, so callers get Nothing rather than an empty
        ' collection.
        If DynMode Is Nothing Then Return Nothing

        ' Arrangement is overwritten for each entry because Calc_S branches on it. The caller's
        ' value is kept in CurrentTempArrangement for the summary output, which restores it.
        StackArrangements = New StackArrangementCollection(Arrangement, DynMode)
        Dim CurrentTempArrangement As String = Arrangement
        For Each StackArrtmp In StackArrangements
            Arrangement = StackArrtmp.Arrangement
            Dim AddStackArr = Vortex_Method2(FEA, DynMode, Codes.Wind_CFE2008)
            With StackArrtmp
                .Header = AddStackArr.Header
                .Output = AddStackArr.Output
                .DynMode = DynMode.Clone
                .StaticLoads = StaticLoads.Clone
                .FatigueLoads = FatigueLoads.Clone
                .AlongLoads = AlongLoads.Clone
            End With
        Next
        Output.Add(StackArrangementsOutput(CurrentTempArrangement))
        Return Output
    End Function

    ''' <summary>
    ''' Returns early, with only part of the output, when the group spacing aborts or when Vdp is
    ''' below 0.8·Vcrit. In both cases StaticLoads has already been cleared and DynMode.SetResults
    ''' is not called.
    ''' </summary>
    Private Overloads Function Vortex_Method2(_FEA As ClsRisFEA, _DynMode As ClsDynMode, _Wind As ClsWind_CFE2008) As StackArrangement
        If _DynMode Is Nothing Then Return Nothing

        FEA = _FEA
        Wind = _Wind
        Wind.FEA = _FEA
        Dim retval As New StackArrangement

        Dim Me1 = DynMode.Calc_ReducedMass(True) * PublicUnits.Unit.Weight.Lb_Kg.Places0.Metric_Per_English
        ' Cleared first so loads from the previous arrangement do not pile up with this one's.
        StaticLoads.Clear()

        Dim Warning As String = ""
        'Header
        Dim HD0 = retval.Header
        HD0.AddHdr(TOCLevel, $"Vortex Shedding Analysis {DynMode.Description("")}",
                   $"CFE 2008 Vortex Shedding Analysis {DynMode.Description("")}",
                   "Ref Para 4.4.7.1 for calculation of cross wind amplitudes, Valid only for Mode 1",
                   "NEUTRAL", System.Windows.HorizontalAlignment.Center,
                   Nothing, 12, General.HTMLFontStyle.Bold)
        HD0.AddBlank()
        ' The method is applied to higher modes as well; the red note records that.
        If DynMode.ModeNum > 1 Then
            Dim O0 = retval.Output
            O0.AddLine("CFE 2008 Para 4.4.7.1 indicates it's valid for mode 1 only; however, since there is", Colors.Red)
            O0.AddLine("is no other method provided for higher modes, the same method is being applied", Colors.Red)
            O0.AddBlank()
        End If

        'Output
        Dim O = retval.Output
        O.AddBlank()

        'Input
        Dim Local_Mode = DynMode.ModeNum
        O.Add("Mode", "Mode Number", Local_Mode, "METRIC", PublicUnits.Unit.Integer)
        Dim fre1y As Double = DynMode.Frequency
        O.Add("n", "Natural Frequency of Mode # " & DynMode.ModeNum.ToString, fre1y, PublicUnits.Unit.Dynamic.Hz)

        Dim bs As Double = DampCriteria(DynMode.ModeNum)
        O.Add("Bs", "Structural Damping", bs, "METRIC", PublicUnits.Unit.None.Places3)

        Dim RefHt As Double = StackHt()
        Dim Weight = FEA.RisMasses.Avg_Weight_of_Range(RefHt, 2 / 3 * RefHt, FEA.Config.Corroded)
        Dim Strt = DynMode.ModeNum
        Dim StartIndex = DynMode.MaxMode_Y_Index
        ' Average OD of the top third, converted from feet to metres.
        Dim OD_Local = FEA.RisElems.AvgOD("Top Third", "WindOD") * 0.304801

        Dim Abort As Boolean = False
        Dim St As Double = Calc_S(OD_Local, UnitsGlobal, Abort, O)
        If Abort = True Then
            Warning = "Fail"
            Return retval
        End If
        ' Stored in the inherited field because GetNCycles and SetResults read it later.
        Vcrit = Calc_Vc(OD_Local, St, UnitsGlobal, O)
        O.Add("b", "Average Outer Diameter of top 1/3 of stack", OD_Local, PublicUnits.Unit.Length.Ft_m_3places)

        Dim Vdp As Double = Wind.Calc_Vdp(H(), O)
        ' Example: Vcrit = 10 m/s and Vdp = 7 m/s give 7 < 8, so the analysis stops and no vortex
        ' loads are added.
        If Vdp < 0.8 * Vcrit Then
            O.AddBlank()
            O.AddLine("Since Vdp < 0.8*Vcrit, per Para 4.4.7 vortex shedding can be ignored.")
            Warning = "Not Required"
            Return retval
        End If

        'Wind Properties
        Dim Rho As Double = Calc_AirDensMetric(O)
        Dim [me] As Double = DynMode.Me1 * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
        O.Add("me", "Equivalent mass per unit length", [me], "METRIC", PublicUnits.Unit.Weight.LbPerFt_KgPerm, "METRIC")
        Dim Sc As Double = Calc_Sc(OD_Local, UnitsGlobal, O)

        ' Calc_Re recomputes Vcrit from OD and St and writes it to the report again.
        Dim Re As Double = Calc_Re(OD_Local, St, UnitsGlobal, O)

        O.AddBlank()
        Dim Ca As Double = Calc_Ca(Re, O)
        Dim Kamax = Calc_Kamax(Re, O)
        Dim Iv As Double = Calc_f(O)
        ' Example: Re ≤ 1e5 gives Kamax = 2, and Iv = 0.1 gives f = 0.7, so Ka = 1.4.
        Dim Ka As Double = Kamax * Iv
        O.Add("Ka", "Aero Fac:  Kamax * f(Iv)  {Eqn 4.4.51}", Ka, "NONE", PublicUnits.Unit.None.Places3)
        Dim aL As Double = 0.4
        O.Add("aL", "Constant taken from Table 4.4.4", aL, "NONE", PublicUnits.Unit.None.Places3)

        ' For non-negative Sc the arctan term lies between 0 and π/2, so kp lies between √2 ≈ 1.41
        ' and √2·(1 + 1.2·π/2) ≈ 4.08.
        Dim kp As Double = 2 ^ 0.5 * (1.0 + 1.2 * Math.Atan(0.75 * (Sc / (4 * Math.PI * Ka)) ^ 4))
        O.Add("kp", "Peak: 2^0.5*{1+1.2*arctan(0.75*Bs*me/(Ka*Rho*b^2) {Eqn 4.4.53}", kp, "METRIC", PublicUnits.Unit.None.Places3)
        ' c1 turns negative when Bs·me exceeds Ka·ρ·b². Sa still stays real, because √(c1² + c2) ≥
        ' |c1| whenever c2 ≥ 0.
        Dim c1 As Double = (aL ^ 2 / 2) * (1 - (bs * [me] / (Ka * Rho * (OD_Local ^ 2))))
        O.Add("c1", "Constant: (aL^2/2)*(1 - (Bs*me)/(Ka*Rho*b^2)) {Eqn 4.4.47}", c1, "NONE", PublicUnits.Unit.Scientific.Places3)
        Dim c2 As Double = (aL ^ 2 / Ka) * (Rho * OD_Local ^ 2 / [me]) * (Ca ^ 2 / St ^ 4) * (OD_Local / H())
        O.Add("c2", "Constant: (al^2/Ka)*(Rho*b^2/me)*(Cc^2/St^4)*(b/h) {Eqn 4.4.48}", c2, "NONE", PublicUnits.Unit.Scientific.Places3)
        Dim Sa As Double = (c1 + (c1 ^ 2 + c2) ^ 0.5) ^ 0.5 * OD_Local 'm
        O.Add("Sy", "Std Deviation of Displ: b*(c1+(c1^2+c2)^0.5)^0.5 {Eqn 4.4.46}", Sa, "NONE", PublicUnits.Unit.None.Places4)
        Dim ymax As Double = Sa * kp
        O.Add("ymax", "Max Displacement if Self Supported:  Sy * kp  {Eqn 4.4.45}", ymax, "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")

        O.AddBlank()

        ' Must come after Vcrit is set above; the call also overwrites the Vm field.
        Dim N = GetNCycles()
        O.Add(N)

        ' Diam collects mass per unit length, which the table shows in its m column. Fw gets a
        ' running total appended after the loop.
        Dim BtmEl = New List(Of Object),
            Diam = New List(Of Object),
            Ht = New List(Of Object),
            Phi = New List(Of Object),
            forceWList = New List(Of Object),
            Fw = New List(Of Double),
            MtotList = New List(Of Double)
        ' Element i is paired with mode-shape entry i and member i, so the element list, the
        ' normalized mode shape and the member list must share one order and length.
        For i = 0 To FEA.RisElems.Count - 1
            Dim el = FEA.RisElems(i)
            Dim TopEl = el.Elevation * 0.304801
            Dim BotEl = FEA.RisElems.ElBot(el) * 0.304801
            Dim Ht_EL = TopEl - BotEl
            Dim m = FEA.RisMasses.Avg_Weight_of_RisElem(el, FEA.RisElems, FEA.Config.Corroded) * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
            Dim Mtot As Double = m * Ht_EL
            Dim Phi_EL = DynMode.NormalizedModeShapeList(i)
            ' Inertial load per unit length, m·(2πn)²·Φ·ymax. For example, m = 500 kg/m, n = 1 Hz,
            ' Φ = 1 and ymax = 0.1 m give about 1974 N/m.
            Dim Fw_El = m * (2 * Math.PI * fre1y) ^ 2 * Phi_EL * ymax  'Newtons
            Dim Fw_EL_Dist = Fw_El * Ht_EL 'Newtons
            ' Holds each element's top elevation shifted by the base distance, in metres.
            BtmEl.Add(TopEl + RefElevs.Base_Dist * 0.304801)
            Diam.Add(m)
            MtotList.Add(Mtot)
            Ht.Add(Ht_EL)
            Phi.Add(Phi_EL)
            forceWList.Add(Fw_El)
            Fw.Add(Fw_EL_Dist)
            ' The load per unit length is converted to lb/ft, because the load set is filled in
            ' English units.
            StaticLoads.AddMembUni_lb_per_ft("Vortex Loads", FEA.Members(i).Num, Fw_El * PublicUnits.Unit.UniformForce.Lb_ft.English_Per_Metric, "Vortex")
        Next
        ' The sums become the last row of the Fw and mtot columns, and Fw.Last then supplies the
        ' total force passed to SetResults.
        Fw.Add(Fw.Sum)
        MtotList.Add(MtotList.Sum)

        Dim tbl As New Reports.Add.ClsTableData(Me, TOCLevel + 1, "Static Equivalent Loads", Nothing, "", True, True, True)
        With tbl
            .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, BtmEl, "METRIC", "METRIC")
            .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, BtmEl, "METRIC", "ENGLISH")
            .Cols.AddDouble("mtot", "", PublicUnits.Unit.Weight.Lb_Kg.Places0, MtotList, "METRIC", "METRIC")
            .Cols.AddCol("m", "", PublicUnits.Unit.Weight.LbPerFt_KgPerm, 2, 1, Diam, "METRIC", "METRIC")
            .Cols.AddCol("Phi", "", PublicUnits.Unit.None.Places3, 2, 1, Phi)
            .Cols.AddCol("Ht", "", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, Ht, "METRIC", "METRIC")
            .Cols.AddCol("Fw", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, forceWList, "METRIC", "METRIC")
            .Cols.AddDouble("Fw", "Total", PublicUnits.Unit.Force.Lb_N, Fw, "METRIC", "ENGLISH")
            .Cols.AddDouble("Fw", "Total", PublicUnits.Unit.Force.Lb_N, Fw, "METRIC", "METRIC")
            .Notes.AddLine({"Fw  = (2•π*n)^2 * m * Phi * ymax   {Eqn 4.4.44}       m = Uniform mass    "})
            O.Add(.Output(Nothing, True))
        End With

        Dim TotDefl = Codes.Deflection.MaxTipDefl_Vortex(OD_Local, H())
        ' Results are converted from SI values into unit-typed quantities. The cycle count is
        ' rounded to a Long.
        DynMode.SetResults(bs,
                           Units.Length.From.Meters(ymax),
                           TotDefl,
                           Warning,
                           Units.Velocity.From.MeterPerSec(Vcrit),
                           Units.Force.From.Newtons(Fw.Last), Nothing, CLng(N.Value), "")

        Return retval
    End Function

    ''' <summary>
    ''' Calls Calc_Vc with the same Output, so the critical speed line is reported along with Re.
    ''' Example: b = 1.5 m and Vcrit = 6.67 m/s give Re ≈ 6.67e5.
    ''' </summary>
    Private Function Calc_Re(OD As Double, St As Double, Units As String, Optional Output As ClsOutput_Collection = Nothing) As Double

        Dim Vcrit = Calc_Vc(OD, St, Units, Output)
        Dim Re As Double = OD * Vcrit / 0.000015   'with Vcrit in mps, OD in m: nu = 1.5*10^-5 m^2/s
        Output?.Add("b", "Diameter used for Reynolds Number Calculation", OD, "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Output?.Add("Vcrit", "Critical Wind Speed:  b*n1y / St  {Eqn 4.4.43}", Vcrit, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        Output?.Add("Re", "Reynolds Number: b * Vcrit / 0.000015  {Eqn 4.4.50} ", Re, Units, PublicUnits.Unit.Scientific.Places2)

        Return Re
    End Function
    ''' <summary>
    ''' f is 1 − 3·Iv up to Iv = 0.25 and a flat 0.25 above it. The two branches meet at 0.25, and
    ''' Iv = 0.1 gives 0.7.
    ''' </summary>
    Private Function Calc_f(Optional Output As ClsOutput_Collection = Nothing) As Double
        'Spectrum shape factor defind in Para 4.4.6.2
        Dim Iv As Double = Wind.Calc_Iv(Output)
        Dim retval As Double
        If Iv > 0.25 Then
            retval = 0.25
            Output?.Add("f(Iv)", "Since Iv > 0.25 then use 0.25 {Eqn 4.4.52.b}", retval, "METRIC", PublicUnits.Unit.None.Places3)
        Else
            retval = 1 - 3 * Iv
            Output?.Add("f(Iv)", "Since 0<=Iv<=0.25 then 1-3*Iv  {Eqn 4.4.52.a}", retval, "METRIC", PublicUnits.Unit.None.Places3)
        End If
        Return retval
    End Function
    Private Function Calc_AirDensMetric(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Example: 0.0765 pcf × 16.0183 ≈ 1.225 kg/m³.
        Dim retval = DampCriteria.Air_Dens * 16.0183 'Convert pcf to kg/m^3
        Output?.Add("Rho", "Air Density", retval, "METRIC", PublicUnits.Unit.Density.Pcf_kcm_4places, "METRIC")
        Return retval
    End Function

End Class
