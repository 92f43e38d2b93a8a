' Runs the BS 4076 Appendix B check for wind-excited oscillation of a stack and holds its two user
' inputs: the construction factor K, kept to 2.5–3.5, and the town/open location flag. FileIO
' persists these inputs, and Clone copies them. Vortex compares the critical Strouhal velocity
' with the wind speed Vs. When oscillation is possible, it loads a cloned FEA model with a uniform
' unit load to get a deflection, then derives C and grades it against location-dependent bands.
' Each branch records PASS or FAIL and overwrites the shared Along_Factor, which stays 1 unless an
' unfitted stack falls in the middle band.
Imports System.Windows.Media.TextFormatting
Imports MathNet.Numerics.LinearAlgebra
<Serializable>
Public Class Vortex_BS4076
    Inherits VortexBase
    Implements IVortexStandard


#Region "Objects"
    Public Property Title As String = "Standard: BS 4076"
    Public Property TitleUI As New UIEntry(Me, NameOf(Title), UITypes.Title, Unit.String, Title,
        "British Standard BS 4076: 1989 'Specification for Steel Chimneys'", "TitleUI") With {.Description = Title}
    Private Property Wind As New ClsWind_BSCP3

    Public Property Along_Factor As Double

    Private _K As Double
    ''' <summary>
    ''' The setter calls Validate, so every assignment, including the constructor's and Clone's,
    ''' re-runs the range checks.
    ''' </summary>
    Public Property K As Double  'Para B.3.2.4 Table 4 'B.3.2.4 Value of K for Different Classes of Construction
        Get
            Return _K
        End Get
        Set(value As Double)
            _K = value
            Validate()
        End Set
    End Property
    Private TT_Text01 As String = MultiLine(
            {" Table 4 -Values Of K For different types Of construction", " All Welded K = 3.5",
             " Welded With flanged And bolted joints K = 3.0", " Bolted riveted Or all riveted K= 2.5"})
    Public Property KUI As New UIEntry(Me, NameOf(K), UITypes.DoubleU, Unit.None.Places3, "K", TT_Text01, "KUI") With {.Description = "Factor based upon type Of construction"}

    Private TT_Text02 As String = MultiLine({" Stack In Extensive Town Or IndustrialArea Or",
        " Stack near sea, lake, flat country, Or On Exposed rounded summits"})
    ''' <summary>
    ''' Selects the C bands used in Vortex: town uses 1.0 and 1.3, open country uses 0.9 and 1.2.
    ''' </summary>
    Public Property Located_In_Town As New Units.Boolean(Me, "In_Town", "Is Stack Located In Town?",
        TT_Text02, NameOf(Located_In_Town))
#End Region

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Along_Factor is not listed because Vortex computes it rather than the user entering
            ' it.
            Return New IEntry() {TitleUI, KUI, Located_In_Town}
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Clearing first stops errors raised for an earlier K from lingering after a valid value
        ' is set; the two checks below bound K to 2.5 through 3.5.
        ClearErrorsAll()
        ValueMeets(NameOf(K), K, ">=", 2.5, Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets(NameOf(K), K, "<=", 3.5, Unit.None.Places3, Header, "", False, True, 0.01)
    End Sub

    Sub New()
        ' Defaults match the all-welded case of Table 4 and open-country grading.
        K = 3.5
        Located_In_Town.Value = False
        Along_Factor = 1
        Code_Vortex = "Code_Vortex_BS4076"
        Header = "Vortex BS 4076"
    End Sub

    ''' <summary>
    ''' Located_In_Town is copied by value into the clone's own Units.Boolean instance built in New,
    ''' so the two objects do not share the flag; a Nothing Wind stays Nothing through the
    ''' null-conditional call.
    ''' </summary>
    Public Overloads Function Clone() As Vortex_BS4076
        Dim NewClone As New Vortex_BS4076 With {
            .Title = Title,
            .Wind = Wind?.Clone(), .Along_Factor = Along_Factor,
            .K = K}
        NewClone.Located_In_Town.Value = Located_In_Town.Value
        CloneBase(NewClone.With)
        Return NewClone.With

    End Function

    Public Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO
        ' Keys become prefix & "BS4076.K" and prefix & "BS4076.LOCATED_IN_TOWN"; the defaults
        ' passed match the constructor's.
        prefix &= "BS4076."
        Located_In_Town.All.LineIO(prefix & "LOCATED_IN_TOWN", False)
        LineIO(prefix & NameOf(K), K, 3.5)
    End Sub

#Region "Vortex Shedding Analysis"
    Private Function H() As Double
        ' Multiplying by 0.304801 converts the height from feet to meters, e.g. 100 ft gives about
        ' 30.48 m.
        Return StackHt() * 0.304801  ' stack height in meters
    End Function

    Public Function Analysis(_TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis

        ' Only the TOC level is stored here; Vortex reads TOCLevel when it builds its report
        ' header.
        TOCLevel = _TOCLevel

        Return New ClsOutput_Collection

    End Function
    ''' <summary>
    ''' Do vortex shedding load analysis per BS 4076
    ''' </summary>
    Public Function Vortex(_FEA As ClsRisFEA, _DynMode As ClsDynMode, _Wind As ClsWind_BSCP3) As ClsOutput_Collection

        FEA = _FEA
        DynMode = _DynMode
        Wind = _Wind

        ' The unit-load solve runs on this copy, so the caller's FEA model keeps its own loads.
        Dim fea2 As ClsRisFEA = FEA.Clone

        Dim Out As New ClsOutput_Collection
        Out.Add(InputEcho)
        Dim pass As String

        ' H() is converted back to feet to pick the range from the top down to two thirds of the
        ' height, e.g. H = 30 m spans about 98.4 ft to 65.6 ft; the lb/ft average is then
        ' converted to kg/m.
        Dim W As Double = FEA.RisMasses.Avg_Weight_of_Range(H() * 3.280829131138021,
                                                            2 / 3 * H() * 3.280829131138021, FEA.Config.Corroded) * Unit.Weight.LbPerFt_KgPerm.Metric_Per_English

        Out.Add("W", "Average uniform mass Of top 1/3 Of stack", W, "METRIC",
                Unit.Weight.LbPerFt_KgPerm, "METRIC")

        Dim Rho As Double = DampCriteria.Air_Dens * Unit.Density.Pcf_kcm_4places.Metric_Per_English
        Out.Add("Rho", "Air density", Rho, "METRIC", Unit.Density.Pcf_kcm_4places, "METRIC")

        ' Averages the element WindOD over the top third and converts feet to meters.
        Dim Dt As Double = FEA.RisElems.AvgOD("Top Third", "WindOD") * 0.304801
        Out.Add("Dt", "Average OD Of top 1/3 Of stack", Dt, "METRIC", Unit.Length.Ft_m_3places, "METRIC")


        Dim f As Double = DynMode.Frequency
        Out.Add("f", "Natural Frequency Of Mode # " & DynMode.ModeNum.ToString, f, "NONE", Unit.Dynamic.Hz)

        ' Example: Dt = 1.5 m and f = 2 Hz give Vcrit = 15 m/s.
        Dim Vcrit As Double = 5 * Dt * f
        Out.Add("Vcrit", "Critical Strouhal Velocity:  5 * Dt * f  {Para B.3.1}", Vcrit, "METRIC", Unit.Velocity.Mph_mPers, "METRIC")
        ' The same value is added twice so that both metric and English figures appear in the
        ' report.
        Out.Add("Vcrit", "Critical Strouhal Velocity:  5 * Dt * f  {Para B.3.1}", Vcrit, "METRIC", Unit.Velocity.Mph_mPers, "ENGLISH")

        ' Calc_Vs also writes its own working lines into Out before the comparison below.
        Dim Vs As Double = Wind.Calc_Vs(H(), "METRIC", Out)

        Out.AddBlank()
        Dim Damped As Boolean
        ' Only these four device strings count as damped; any other value, including an empty one,
        ' leaves the stack undamped.
        Select Case DampCriteria.Vortex_Device
            Case "Tuned Mass Damper", "Tuned Liquid Damper", "Damping Pad", "Helical Strakes"
                Damped = True
            Case Else
                Damped = False
        End Select

        ' The test is strict, so Vcrit equal to Vs continues on to the C calculation.
        If Vcrit > Vs Then
            Out.AddLine("Vcrit > Vs, Severe Oscillation Unlikely and no further Calculation Required",
                        HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
            Along_Factor = 1

            pass = "PASS"
            GoTo Skip_Next_Part
        End If

        Out.AddLine("Vcrit <= Vs, the tendency to oscillate may be estimated by C",
                    HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)

        Out.AddBlank()


        'First we create all the joint loads due to the uniformly applied load.
        Dim Loads2 As New ClsMembJointLoad_Collection
        ' Each member gets a uniform line load of 1000 times its wind diameter in meters, e.g. a
        ' 1.5 m OD gives 1500 N/m, labelled as a 1 kN/m^2 pressure.
        For i As Integer = 0 To fea2.RisElems.Count - 1
            Dim re As ClsRisElem = FEA.RisElems(i)
            Dim W_KPa As Double = 1000 'dont know what to put here but I assume that it will factor out in the C
            Dim mDia As Double = re.WindOD * 0.304801
            Dim Force_per_Length As Double = W_KPa * mDia
            Loads2.AddMembUni_N_per_m("Unit Load 1 KN/m^2", fea2.Members(i).Num, Force_per_Length, "Vortex")
        Next
        'Now we create a vector of joint loads.
        Dim unit_Q As Vector(Of Double) = fea2.Create_Load_Vector(Loads2, Direction_Vector(1, 0, 0), 1)  ' create the load vector of global joing loads

        ' A single-column load matrix replaces the clone's loads so that the solve sees only the
        ' unit case.
        fea2.Loads = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(unit_Q.Count, 1)
        fea2.Loads.SetColumn(0, unit_Q) 'finally new global joint loads are 
        fea2.Solve_Linear()  'Solve for joint deflections and forces

        'Deflection of stack due to 1 KN/m^2 along uniform length.
        Dim RssJtDef_1pa As Double = fea2.JointDeflections.DresMax.Meters.Value
        fea2.Loads.Clear()

        Out.Add("Defl", "Deflection resulting from 1 KN/m^2 applied to the stack", RssJtDef_1pa, "METRIC", Unit.Length.Ft_m_3places, "METRIC")

        ' Example: K = 3.5, Dt = 1.5 m, W = 400 kg/m and Defl = 0.01 m give 0.6 + 3.5 × (0.05625 +
        ' 0.01) ≈ 0.832, which passes in either location.
        Dim C As Double = 0.6 + K * (10 * Dt ^ 2 / W + 1.5 * RssJtDef_1pa / Dt)
        Out.Add("C", "0.6 + K * (10 * Dt^2 / W  + 1.5 * Defl / Dt)    {Para B.3.3", C, "NONE", Unit.None.Places3)

        Out.AddBlank()
        ' Band edges are inclusive on the middle band: C = 1.0 or 1.3 in town lands in the
        ' wind-multiplier case.
        If CBool(Located_In_Town) Then
            If C < 1 Then
                Out.AddLine("Since C < 1.0 & Stack in Urban Location --> Oscillations are Unlikely",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Along_Factor = 1

                pass = "PASS"

            ElseIf C >= 1 And C <= 1.3 Then
                Out.AddLine("Since 1.0 < C < 1.3 & stack in urban area",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddLine("Multiply Wind Velocity by C when calculating wind loads",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)

                Out.AddBlank()
                ' The wind multiplier is C itself, e.g. 1.15.
                Along_Factor = C

                pass = "PASS"
            Else
                Out.AddLine("Since C > 1.3 And the stack Is in an Urban area",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddLine("Add A Damper Or Helical Strakes",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddBlank()
                Along_Factor = 1
                ' Above the upper band, a recognised damper turns FAIL into PASS, and the factor
                ' stays 1 either way.
                If Damped = True Then
                    Out.AddLine("--> Since a " + DampCriteria.Vortex_Device + " Is used no further analysis Is required", Colors.Green, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "PASS"
                    Along_Factor = 1
                Else
                    Out.AddLine("--> Since the stack Is Not fitted with a Damper Or Strakes the Vortex Shedding Is Failing", Colors.Red, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "FAIL"

                    Along_Factor = 1
                End If
            End If

        Else
            ' Open-country bands sit 0.1 lower than the town bands; C = 0.9 or 1.2 falls in the
            ' middle case.
            If C < 0.9 Then
                Out.AddLine("Since C < 0.9 And the stack Is in an Open area --> Oscillations are Unlikely",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddBlank()
                Along_Factor = 1

                pass = "PASS"

            ElseIf C >= 0.9 And C <= 1.2 Then

                Out.AddLine("Since 0.9 < C < 1.2 & stack Not in Urban Area",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddLine("Wind velocity to be multiplied by (C+.1) when calculating wind loads",
                            HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddBlank()

                ' A damper skips the multiplier; without one the factor is C + 0.1, e.g. C = 1.0
                ' gives 1.1.
                If Damped = True Then
                    Out.AddLine("--> Since a " + DampCriteria.Vortex_Device + " Is used no further analysis Is required", Colors.Green, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "PASS"
                    Along_Factor = 1
                Else
                    Out.AddLine("--> The Static Vortex Shedding Loads are the Along wind loads multiplied by (C+0.1) = " & ValretroRTB.FmtStr(C + 0.1, 1, 3), Colors.Green, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "PASS"
                    Along_Factor = C + 0.1
                End If
            Else
                Out.AddLine("Since C > 1.2 And the stack Is in an Open area --> Use a Damper Or Helical Strakes",
                           HorizontalAlignment:=HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                Out.AddBlank()
                If Damped = True Then
                    Out.AddLine("--> Since a " + DampCriteria.Vortex_Device + " Is used no further analysis Is required", Colors.Green, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "PASS"
                    Along_Factor = 1
                Else
                    Out.AddLine("--> Since the stack Is Not fitted with a Damper Or Strakes the Vortex Shedding Is Failing", Colors.Red, HorizontalAlignment.Center, FontStyle:=General.HTMLFontStyle.Regular)
                    pass = "FAIL"
                    Along_Factor = 1
                End If
            End If
        End If
' Both the early exit and every C branch have assigned pass before reaching here.
Skip_Next_Part:
        Out.AddBlank()

        Dim dr As New ClsOutput_Collection

        ' The header sits one level above TOCLevel and carries the pass/fail status, with all
        ' calculation output nested beneath it.
        dr.AddHdr(TOCLevel - 1, "Vortex Shedding per " + "BS 4076", "Vortex Shedding Analysis per " + "BS 4076 : 1989", "Ref Appendix B 'Wind-excited Oscillations'",
                  pass, HeaderTextHorizontalAlignment:=HorizontalAlignment.Center, DefaultHTMLFontStyle:=General.HTMLFontStyle.Bold)
        dr.AddBlank()
        dr.Add(Out)

        Return dr.With
    End Function
#End Region
End Class
