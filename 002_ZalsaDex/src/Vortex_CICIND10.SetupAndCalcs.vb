#Region "Imports"

Imports MathNet.Numerics.LinearAlgebra

#End Region ' Imports

#Region "Vortex Shedding"

''' <summary>
''' CICIND 2010 Model Code for Steel Chimneys.
''' </summary>
Partial Public Class Vortex_CICIND10
    Inherits VortexBase
    Implements IVortexStandard

#Region "Properties"

    ''' <summary>
    ''' Return number of rows in matrices.
    ''' </summary>
    ''' <returns></returns>
    Public Function Rows() As Integer
        ' One row per stack node, equal to the count of elevations.
        Return Zelevs.Count
    End Function

    ''' <summary>
    ''' Return number of columns in matrices.
    ''' </summary>
    ''' <returns></returns>
    Private Function Cols() As Integer
        Return Full_F.ColumnCount
    End Function

    ''' <summary>
    ''' Simple access to Wind properties.
    ''' </summary>
    Public ReadOnly Property Wind As ClsWind_CICIND10
        Get
            Return Codes()?.Wind_CICIND10
        End Get
    End Property

#End Region ' Properties

#Region "Fields"

    ''' <summary>
    ''' Mode (normalized) Response to unit-wind at each elevation on stack.
    ''' </summary>
    Private Property Un_list As List(Of Double) = New List(Of Double)

    ''' <summary>
    ''' Elemental Outer-Diameter at each elevation on stack.
    ''' </summary>
    Private Property D_list As List(Of Double) = New List(Of Double)

    ''' <summary>
    ''' Elemental mass/unit-length at each elevation on stack.
    ''' </summary>
    Private Property MM_list As List(Of Double) = New List(Of Double)

    ''' <summary>
    ''' Elevation at each elemental stack node.
    ''' </summary>
    Private Property Zelevs As List(Of Double) = New List(Of Double)

#End Region ' Fields

#Region "Methods"

    ''' <summary>
    ''' Accessor method for the stress formulations.
    ''' </summary>
    Private ReadOnly Property Stress_CICIND10 As ClsStress_CICIND10
        Get
            Return Codes.Stress_CICIND10
        End Get
    End Property

    ''' <summary>
    ''' Finish Initializing upon setting new FEA.
    ''' </summary>
    Private Sub Initialize()

        ' Every calculated property caches its first result in these fields, and only this method
        ' clears them. After any change to the FEA, mode, arrangement or spacing, call Initialize
        ' before reading results, or earlier values are returned.
        _Yn_List = Nothing
        _Fn_List = Nothing
        _Fn_Tot_List = Nothing

        _Vc = Nothing
        _Vcr = Nothing
        _St = Nothing
        _FullF = Nothing

        _FullVb = Nothing
        _FullBz = Nothing
        _FullVr = Nothing
        _Full_V = Nothing
        _FullIv = Nothing
        _FullKao = Nothing
        _FullKan = Nothing
        _FullKarnNum = Nothing
        _FullKarnDen = Nothing
        _FullKarn = Nothing
        _FullFs = Nothing
        _IntegralMUnSquared = Nothing

        _IntegralUnSquared = Nothing
        _FullCan = Nothing
        _FullC1n = Nothing
        _FullC2n = Nothing
        _FullKpn = Nothing
        _FullYn = Nothing
        _FullFn = Nothing
        _Vlimit = Nothing
        _Vlwr = Nothing
        _Vupr = Nothing
        _St = Nothing
        _Cln = Nothing
        _C1n = Nothing
        _C2n = Nothing
        _Acceleration = Nothing
        _DynMode1 = Nothing
        _Mon = Nothing
        _Mred = Nothing
        _AirDens = Nothing
        _Zcr = Nothing
        _Can = Nothing
        _KaMaxN = Nothing
        _Kan = Nothing
        _Scn = Nothing
        _Aln = Nothing
        _Kpn = Nothing
        _FullC2n = Nothing
        _Syn = Nothing
        _Fn = Nothing
        _F1 = Nothing
        _Vzero = Nothing
        _Re = Nothing
        _IvTop = Nothing

        ' -1 marks that no maximum deflection has been located yet.
        _FullYnMaxCol = -1
        _FullYnMaxRow = -1
        _FullYnMaxVal = -1.0

        Un_list.Clear()
        D_list.Clear()
        MM_list.Clear()
        Zelevs.Clear()

        ' With no mode, FEA.DynModes is replaced by an empty collection and a mode with an
        ' all-zero shape, one entry per element. This lets the loop below still fill Un_list.
        If DynMode Is Nothing Then

            ' Normalized Mode Shape set to zero
            FEA.DynModes = New ClsDynMode_Collection
            DynMode = New ClsDynMode With {
                .NormalizedModeShapeList = List_Create(0.0, FEA.RisElems.Count)
            }

        End If

        ' Lists are filled in element order, one index per node, converted to metric: elevations
        ' and diameters in metres, mass in kg/m. All later loops pair entries across the lists by
        ' this index.
        For i = 0 To If(FEA?.RisElems, New ClsRisElem_Collection).Count - 1

            ' Current Element
            Dim rise = FEA.RisElems(i)

            ' elevations
            Zelevs.Add(rise.Elevation * Unit.Elevation.Flex3.Metric_Per_English)

            ' unit-mode
            If DynMode.NormalizedModeShapeList.Count > i Then
                Un_list.Add(DynMode.NormalizedModeShapeList(i))
            End If

            ' rise diameters
            Dim dd = rise.WindOD * Unit.Length.Ft_m_3places.Metric_Per_English
            D_list.Add(dd)

            ' mass per unit length of deflection shape
            Dim mm = FEA.RisMasses.Avg_Weight_of_RisElem(rise, FEA.RisElems, FEA.Config.Corroded) * Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
            MM_list.Add(mm)

        Next ' rise

    End Sub

    ''' <summary>
    ''' Identifies which SubClass Setting to use in the data file.
    ''' </summary>
    Public Sub New()

        Title = "Standard: CICIND 2010"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "CICIND 2010 'Model Code for Steel Chimneys'", "TitleUI") With {
            .Description = Title
        }
        Use_Full = New Units.Boolean(Me, "Full", "Use full formulations per Commentary 3", "If unchecked then reduced formulations per para 7.2.4 will be used, which are only applicable for mode 1", "Use_Full")

        Arrangement = "Single"
        Spacing = 0.0
        ' Only read when Arrangement is neither "Single" nor "Group".
        Custom_S = 0.2
        Use_Full.Value = True
        NumOfModes_Vortex = 2
        Code_Vortex = "Code_Vortex_CICIND10"

        Header = "Vortex CICIND 2010"

    End Sub

    ''' <summary>
    ''' Clone from elsewhere
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Function Clone() As Vortex_CICIND10

        Dim props As New Vortex_CICIND10

        With props

            .Title = Title
            .Use_Full.Value = Use_Full.Value

            ' No Initialize for the Protected variables

            ' No FEA either

            CloneBase(.[With]())

        End With

        ' The copy holds settings only. Its cached results and FEA start empty, so it needs
        ' Initialize once an FEA is assigned.
        Return props.[With]()

    End Function

    ''' <summary>
    ''' Custom serialization.
    ''' </summary>
    ''' <param name="prefix"></param>
    Public Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO

        ' Keys carry the "CICIND10." prefix, keeping these settings apart from other standards in
        ' the same file. Each default matches the constructor.
        prefix = prefix & "CICIND10."

        ' [Description, Variable Help]
        LineIO(prefix & "VIB_GROUP", Arrangement, "Single")
        LineIO(prefix & "CUSTOM_S", Custom_S, 0.2)
        LineIO(prefix & "VIB_SPACING", Spacing, 0.0)

        Use_Full.All.LineIO(prefix & "USE_FULL", True)

        LineIO(prefix & "NUMOFMODES_VORTEX", NumOfModes_Vortex, 2)

        ShowAllCases.All.LineIO(prefix & "SHOWALLCASES", False)

    End Sub

#End Region ' Methods

#Region "Calcs"

#Region "Singles (Scopped to only this class)"

    ''' <summary>
    ''' Dimensionless Strouhal Number for the Top Diameter.
    ''' </summary>
    Public ReadOnly Property St As Parameter
        Get
            If _St Is Nothing Then

                Dim ss As Double

                Select Case Arrangement

                    Case "Single"

                        ss = 0.2

                    Case "Group"

                        Dim pp As New Parameter($"A/{D1()}",
                                                "Ratio of stack spacing to stack diameter",
                                                Spacing / D1(),
                                                Unit.None.Places3,
                                                "ENGLISH")

                        ' Group arrangements take St from the spacing-to-diameter ratio A/D in
                        ' piecewise-linear bands: 0.114 at or below 1.6, and 0.2 above 16.6.
                        ' Example: A/D = 3 gives 0.0016·3 + 0.13745 = 0.14225.
                        If pp.Value <= 1.6 Then
                            ss = 0.114
                        ElseIf pp.Value > 1.6 AndAlso pp <= 5.0 Then
                            ss = 0.0016 * pp + 0.13745
                        ElseIf pp.Value > 5.0 AndAlso pp <= 10.0 Then
                            ss = 0.0062 * pp + 0.1147
                        ElseIf pp.Value > 10.0 AndAlso pp <= 15.0 Then
                            ss = 0.003 * pp + 0.1463
                        ElseIf pp.Value > 15.0 AndAlso pp <= 16.6 Then
                            ss = 0.0022 * pp + 0.165755
                        Else
                            ss = 0.2
                        End If

                    ' Any arrangement other than "Single" or "Group" uses the user value Custom_S.
                    Case Else

                        ss = Custom_S

                End Select

                _St = New Parameter(Subscript("S", "t"),
                                "Calculated Strouhal Number",
                                ss,
                                Unit.None.Places3,
                                "ENGLISH")

            End If

            Return _St

        End Get
    End Property

    ''' <summary>
    ''' Wind speed at the top of the stack which produces the critical wind speed at Zcr.
    ''' </summary>
    Private ReadOnly Property Vc As Parameter
        Get
            If _Vc Is Nothing Then
                _Vc = New Parameter(Subscript("V", "c"),
                                    $"Wind speed @ Top to produce {Vcr} at {Zcr}:  {Vcr}/K({Zcr})",
                                    Wind.Calc_Vb(CDbl(Vcr)),
                                    Unit.Velocity.Mph_mPers,
                                    "METRIC")
            End If
            Return _Vc
        End Get
    End Property

    ''' <summary>
    ''' Critical Wind Speed at mid-point elevation where wind hits critical frequency.
    ''' </summary>
    Public ReadOnly Property Vcr As Parameter
        Get
            If _Vcr Is Nothing Then
                ' Vcr = fn·D/St. Example: 0.5 Hz, 2 m and St 0.2 give 5 m/s.
                _Vcr = New Parameter(Subscript("V", "cr"),
                                    $"Critical Wind Speed: {Fn.Value}•{D1().Value}/{St.Value}",
                                    Fn.Value * D1().Value / St.Value,
                                    Unit.Velocity.Mph_mPers,
                                    "METRIC")
            End If
            Return _Vcr
        End Get
    End Property

    ''' <summary>
    ''' Gets the wind speed at the given elevation Z
    ''' </summary>
    ''' <param name="z">Elevation (m)</param>
    ''' <returns>Parameter containing value and always in Meters/Second</returns>
    Private Function V(z As Double) As Parameter
        Return Wind.V(z)
    End Function

    ''' <summary>
    ''' Maximum wind speed permited for vortex shedding to occur
    ''' </summary>
    Private ReadOnly Property Vlimit As Parameter
        Get
            If _Vlimit Is Nothing Then
                ' Shedding is only considered up to 1.25 times the wind speed at the top. Example:
                ' 40 m/s at H gives 50 m/s.
                _Vlimit = New Parameter(Subscript("V", "limit"),
                                        $"Upper Limit for Vortex Shedding: 1.25•{V(H).Value}",
                                        1.25 * V(H).Value,
                                        Unit.Velocity.Mph_mPers,
                                        "METRIC")
            End If
            Return _Vlimit
        End Get
    End Property

    ''' <summary>
    ''' Lower V-Zero wind speed which intersects Kao line.
    ''' </summary>
    Private ReadOnly Property Vlwr As Parameter
        Get
            If _Vlwr Is Nothing Then
                _Vlwr = New Parameter(Subscript("V", "lwr"),
                                      $"Lower Reduced Velocity which intersects {Kao_line()} [Fig C3.3.4]",
                                      Vzero_Lwr,
                                      Unit.Velocity.Mph_mPers,
                                      "METRIC")
            End If
            Return _Vlwr
        End Get
    End Property

    ''' <summary>
    ''' Upper V-Zero wind speed which intersects Kao line.
    ''' </summary>
    Private ReadOnly Property Vupr As Parameter
        Get
            If _vupr Is Nothing Then
                _vupr = New Parameter(Subscript("V", "upr"),
                                      $"Upper Reduced Velocity which intersects {Kao_line()} [Fig C3.3.4]",
                                      Vzero_Upr,
                                      Unit.Velocity.Mph_mPers,
                                      "METRIC")
            End If
            Return _vupr
        End Get
    End Property

    ''' <summary>
    ''' Std Dev Acceleration at Top of Stack
    ''' </summary>
    Private ReadOnly Property Acceleration As Parameter
        Get
            If _Acceleration Is Nothing Then
                ' Example: Syn 0.05 m at 1 Hz gives 0.05·(2π)² ≈ 1.97 m/s².
                _Acceleration = New Parameter(Subscript("A", "top"),
                                              $"Acceleration at Top of Stack: {Syn}•(2•π•{Fn}){Superscript("", "2")}",
                                              Syn * (2.0 * Math.PI * Fn) ^ 2.0,
                                              Unit.Acceleration.FtPerS2_mPerS2,
                                              "METRIC")
            End If
            Return _Acceleration
        End Get
    End Property

    ''' <summary>
    ''' Displays Dimension-less Reynolds Number at Crossings
    ''' </summary>
    Private ReadOnly Property Re As Parameter
        Get
            If _Re Is Nothing Then
                ' Example: 5 m/s and 2 m give 67000·5·2 = 6.7E5. That is past 5E5, so Cln becomes
                ' 0.2 and Ka_max becomes 0.9.
                _Re = New Parameter(Subscript("Re", "n"),
                                    $"Reynolds Number: {Superscript("6.67x10", "4")}•{Vcr}•{D1()} [Eqn 7.38]",
                                    67000.0 * Vcr * D1(),
                                    Unit.Scientific.Places3,
                                    "ENGLISH")
            End If
            Return _Re
        End Get
    End Property

    ''' <summary>
    ''' Gets the first mode shape from the FEA
    ''' </summary>
    Private ReadOnly Property DynMode1 As ClsDynMode
        Get
            If _DynMode1 Is Nothing Then
                ' With no modes from the FEA a new empty mode is used, and F1 reads its frequency.
                _DynMode1 = If(FEA.DynModes.Count > 0, FEA.DynModes(0), New ClsDynMode)
            End If
            Return _DynMode1
        End Get
    End Property

    ''' <summary>
    ''' Std Dev of Turbulence Intensity at top of Stack
    ''' </summary>
    Private ReadOnly Property IvTop As Parameter
        Get
            If _IvTop Is Nothing Then _IvTop = Iv(H)
            Return _IvTop
        End Get
    End Property

    ''' <summary>
    ''' Gets the Standard Deviation of the Turbulence Intensity at elevation Z
    ''' </summary>
    ''' <param name="z">Elevation (m)</param>
    ''' <returns>Parameter Containing value and always in Meters/Second</returns>
    Private Function Iv(z As Double) As Parameter
        Return Wind.Iv(z)
    End Function

    ''' <summary>
    ''' RMS Lift Drag Coefficient [Eqn 7.41]
    ''' </summary>
    Private ReadOnly Property Cln As Parameter
        Get
            If _Cln Is Nothing Then

                Dim dbl As Double
                ' Both ends are fixed values; only Re between 2E5 and 5E5 is interpolated.
                If Re <= 2.0 * 10 ^ 5 Then
                    dbl = 0.7
                ElseIf Re >= 5.0 * 10 ^ 5 Then
                    dbl = 0.2
                Else
                    dbl = Interpolate_LogLin(2.0 * 10 ^ 5, Re, 5.0 * 10 ^ 5, 0.7, 0.2)
                End If

                _Cln = New Parameter(Subscript("C", "ln"),
                                     $"RMS Lift Coefficient: 0.7 for {Re} ≤ 2E5 and 0.2 for {Re} ≥ 5E5    [Eqn 7.41]",
                                     dbl,
                                     Unit.None.Places3,
                                     "ENGLISH")
            End If
            Return _Cln
        End Get
    End Property

    ''' <summary>
    ''' Gets the Width of the Lift Spectrum
    ''' </summary>
    Private Function Bv() As Parameter
        ' Not cached; recomputed on every call. Example: IvTop 0.3 would give 0.4, capped at 0.35.
        Return New Parameter(Subscript("B"),
                             $"Width of Lift Spectrum: Min(0.1+{IvTop}, 0.35) [Eqn 7.40]",
                             Math.Min(0.1 + IvTop, 0.35),
                             Unit.None.Places3,
                             "ENGLISH")
    End Function

    ''' <summary>
    ''' Integrates the product of un^2 * dz from 0 to h
    ''' </summary>
    Private ReadOnly Property Integral_Un_Squared As Parameter
        Get
            If _IntegralUnSquared Is Nothing Then

                Dim dblTot As Double = 0.0

                For i = 0 To Zelevs.Count - 2

                    Dim z1 = Zelevs(i)                                  ' elevation at top seg

                    Dim z2 = Zelevs(i + 1)                              ' elevation at bot seg

                    Dim u1 = If(Un_list.Count > i, Un_list(i), 0.0)     ' normalized mode shape at top

                    Dim u2 = If(Un_list.Count > i + 1, Un_list(i + 1), 0.0)     ' normalized mode shape at bot

                    ' Trapezoidal rule per segment. Zelevs runs from the top down, so z1 - z2 is
                    ' positive. Example: u = 1.0 at 10 m and 0.5 at 8 m add 0.5·(1 + 0.25)·2 =
                    ' 1.25.
                    Dim dUn2 = 0.5 * (u1 ^ 2 + u2 ^ 2) * (z1 - z2)      ' change in ∫un^2

                    dblTot += dUn2

                Next ' i

                _IntegralUnSquared = New Parameter($"{Subscript("∫u", "n")}{Superscript("", "2")}",
                                                   $"∫un^2 dz from 0 to h",
                                                   dblTot,
                                                   Unit.None.Places2,
                                                   "ENGLISH")

            End If

            Return _IntegralUnSquared

        End Get
    End Property

    ''' <summary>
    ''' Integrates the product of Mn * un^2 * dz from 0 to h
    ''' </summary>
    Private ReadOnly Property Integral_M_Un_Squared As Double
        Get
            If _IntegralMUnSquared Is Nothing Then

                Dim dblTot As Double = 0.0

                For i = 0 To Zelevs.Count - 2

                    Dim z1 = Zelevs(i)                                  ' elevation at top seg

                    Dim z2 = Zelevs(i + 1)                              ' elevation at bot seg

                    Dim u1 = If(Un_list.Count > i, Un_list(i) ^ 2, 0.0)     ' normalized mode shape squared at top

                    Dim u2 = If(Un_list.Count > i + 1, Un_list(i + 1) ^ 2, 0.0)     ' normalized mode shape squared at bot

                    Dim M1 = MM_list(i)                                 ' mass at top seg

                    Dim m2 = MM_list(i + 1)                             ' mass at bot seg

                    ' Uses the segment's average mass times its average un². Example: 100 and 200
                    ' kg/m with un² of 1 and 0.25 over 2 m add 150·0.625·2 = 187.5. MM_list is
                    ' indexed directly, so it needs one entry per elevation, which Initialize
                    ' provides.
                    Dim dMUn2 = 0.5 * (M1 + m2) * (0.5 * (u1 + u2)) * (z1 - z2)   ' change in Mn * ∫un^2

                    dblTot += dMUn2

                Next ' i

                _IntegralMUnSquared = dblTot

            End If

            Return _IntegralMUnSquared.Value

        End Get
    End Property

    ''' <summary>
    ''' Mode shape correction factor.  Equal to 1 for now.
    ''' </summary>
    ''' <returns></returns>
    Private Function Lambda() As Double
        Return 1.0
    End Function

    ''' <summary>
    ''' Effective Cross Sectional Modal Mass of the Structure
    ''' </summary>
    Public ReadOnly Property Mon As Parameter
        Get
            If _Mon Is Nothing Then
                ' Ratio of ∫m·un² to ∫un², so a uniform mass per length comes back unchanged. When
                ' every mode value is zero, both integrals are zero.
                _Mon = New Parameter(Subscript("M", "on"),
                                    $"Equiv mass per unit length  [Eqn 7.35]",
                                    Integral_M_Un_Squared / Integral_Un_Squared,
                                    Unit.Weight.LbPerFt_KgPerm,
                                    "METRIC")
            End If
            Return _Mon
        End Get
    End Property

    ''' <summary>
    ''' Reduced mass M1 at top of stack
    ''' </summary>
    Private ReadOnly Property Mred As Parameter
        Get
            If _Mred Is Nothing Then
                ' 0 without a mode; otherwise the reduced mass converted from lb to kg.
                Dim dbl = If(DynMode Is Nothing, 0.0, DynMode.Calc_ReducedMass(True) * Unit.Weight.Lb_Kg.Places0.Metric_Per_English)
                _Mred = New Parameter(Subscript("M", "red"),
                                      $"Reduced Mass at top of Stack",
                                      dbl,
                                      Unit.Weight.Lb_Kg.Places0,
                                      "METRIC")

            End If
            Return _Mred
        End Get
    End Property

    ''' <summary>
    ''' Air Density
    ''' </summary>
    Public ReadOnly Property AirDens As Parameter
        Get
            If _AirDens Is Nothing Then
                _AirDens = New Parameter(Subscript("ρ", "a"),
                                        "Air Density",
                                        Wind.AirDens(),
                                        Unit.Density.Pcf_kcm_4places,
                                        "METRIC")
            End If
            Return _AirDens
        End Get
    End Property

    ''' <summary>
    ''' Returns the elevation of the mid-point where vortex shedding occurs
    ''' </summary>
    Public ReadOnly Property Zcr As Parameter
        Get
            If _Zcr Is Nothing Then
                _Zcr = New Parameter(Subscript("Z", "cr"),
                                    "Elevation of mid-point where vortex shedding occurs",
                                    Wind.Calc_Zcr,
                                    Unit.Elevation.Flex3,
                                    "METRIC")
            End If
            Return _Zcr
        End Get
    End Property

    ''' <summary>
    ''' Aerodynamic damping parameter [Eqn 7.39]
    ''' </summary>
    Private ReadOnly Property Can As Parameter
        Get
            If _Can Is Nothing Then
                ' Lambda is fixed at 1 and leaves Can unchanged. The diameter enters cubed through
                ' D_avg, so doubling it multiplies Can by 8.
                Dim dbl = 0.000142 * AirDens * Lambda() * D_avg() ^ 3.0 * Cln ^ 2.0 / (St ^ 4.0 * Mon * Bv() * Integral_Un_Squared)
                _Can = New Parameter(Subscript("C", "an"),
                                     $"{Subscript("1.42x10", "-4")}•{Lambda()}•{D1()}{Superscript("", "3")}•{Cln}{Superscript("", "2")}/[{St}{Superscript("", "4")}•{Mon}•{Bv()}•{Integral_Un_Squared}] [Eqn 7.39]",
                                     dbl,
                                     Unit.Scientific.Places2,
                                     "ENGLISH")
            End If
            Return _Can
        End Get
    End Property

    ''' <summary>
    ''' Aerodynamic damping parameter [Eqn 7.37]
    ''' </summary>
    Private ReadOnly Property Ka_max_n As Parameter
        Get
            If _KaMaxN Is Nothing Then
                If Re <= 2.0 * 10 ^ 5 Then
                    _KaMaxN = New Parameter(Subscript("K", "a_max"),
                                            $"Factor: 2.8 since {Re} ≤ 2E5 [Eqn 7.37]",
                                            2.8,
                                            Unit.None.Places3,
                                            "ENGLISH")
                ElseIf Re >= 5.0 * 10 ^ 5 Then
                    _KaMaxN = New Parameter(Subscript("K", "a_max"),
                                            $"Factor: 0.9 since {Re} ≥ 5E5 [Eqn 7.37]",
                                            0.9,
                                            Unit.None.Places3,
                                            "ENGLISH")
                Else
                    Dim dbl = Interpolate_LogLin(2.0 * 10 ^ 5, Re, 5.0 * 10 ^ 5, 2.8, 0.9)
                    _KaMaxN = New Parameter(Subscript("K", "a_max"),
                                            $"Factor: Interpolate between 2.8 & 0.9 since 2E5 ≤ {Re} ≤ 5E5 [Eqn 7.37]",
                                            dbl,
                                            Unit.None.Places3,
                                            "ENGLISH")
                End If
            End If
            Return _KaMaxN
        End Get
    End Property

    ''' <summary>
    ''' Aerodynamic damping parameter [Eqn 7.36]
    ''' </summary>
    Private ReadOnly Property Kan As Parameter
        Get
            If _Kan Is Nothing Then
                ' At IvTop = 0.25 both branches agree, since 1 - 3·0.25 = 0.25, so Kan is
                ' continuous. Example: IvTop 0.1 gives 0.7·Ka_max.
                Dim dbl = If(IvTop > 0.25, Ka_max_n * 0.25, Ka_max_n * (1.0 - 3.0 * IvTop))
                _Kan = New Parameter(Subscript("K", "an"),
                                     $"Aerodynamic damping parameter [Eqn 7.36]",
                                     dbl,
                                     Unit.None.Places3,
                                     "ENGLISH")
            End If
            Return _Kan
        End Get
    End Property

    ''' <summary>
    ''' Scruton Number [Eqn 7.34]
    ''' </summary>
    Public ReadOnly Property Scn As Parameter
        Get
            If _Scn Is Nothing Then
                ' Mon and D_avg read the per-node lists, so these are built here if still empty.
                ' Initialize also clears every cached result.
                If Zelevs.Count = 0 Then Initialize()
                Dim dbl = 4.0 * Math.PI * Mon * Bs() / (AirDens * D1() ^ 2.0)
                _Scn = New Parameter(Subscript("S", "cn"),
                                     $"Scruton Number:  4•π*{Mon}•{Bs()}/({AirDens}•{D1()}{Superscript("", "2")})   [Eqn 7.34]",
                                     dbl,
                                     Unit.None.Places3,
                                     "ENGLISH")
            End If
            Return _Scn
        End Get
    End Property

    ''' <summary>
    ''' Mode Response Formulation [7.6] Recommends a value of 0.4 for all modes.
    ''' </summary>
    Private ReadOnly Property Aln As Parameter
        Get
            If _Aln Is Nothing Then
                ' When the mode under consideration is the first, Fn equals F1 and this is 0.4.
                ' Higher modes shrink it: F1 0.5 Hz and Fn 3 Hz give about 0.067.
                Dim dbl = 0.4 * F1 / Fn
                _Aln = New Parameter(Subscript("a", "ln"),
                                     $"0.4•{F1}/{Fn}   [Eqn 7.33]",
                                     dbl,
                                     Unit.None.Places3,
                                     "ENGLISH")
            End If
            Return _Aln
        End Get
    End Property

    ''' <summary>
    ''' Non-Dimensional Displ due to Buffetting Forces
    ''' </summary>
    Private ReadOnly Property C1n As Parameter
        Get
            If _C1n Is Nothing Then
                ' C1n is negative once Scn exceeds 4π·Kan. Syn still stays real as long as C2n is
                ' not negative.
                Dim dbl = 0.5 * Aln ^ 2.0 * (1.0 - Scn / (4.0 * Math.PI * Kan))
                _C1n = New Parameter(Subscript("c", "1n"),
                                     $"0.5•{Aln}{Superscript("", "2")}•(1-{Scn}/(4•π•{Kan}))   [Eqn 7.31]",
                                     dbl,
                                     Unit.Scientific.Places2,
                                     "ENGLISH")
            End If
            Return _C1n
        End Get
    End Property

    ''' <summary>
    ''' Non-Dimensional Displ due to Vortex Shedding
    ''' </summary>
    Private ReadOnly Property C2n As Parameter
        Get
            If _C2n Is Nothing Then
                Dim dbl = (Aln ^ 2.0) * Can / Kan
                _C2n = New Parameter(Subscript("c", "2n"),
                                     $"{Aln}{Superscript("", "2")} •{Can}/{Kan} [Eqn 7.32]",
                                     dbl,
                                     Unit.Scientific.Places2,
                                     "ENGLISH")
            End If
            Return _C2n
        End Get
    End Property

    ''' <summary>
    ''' Peak Factor for Lift Force.
    ''' </summary>
    Private ReadOnly Property Kpn As Parameter
        Get
            If _Kpn Is Nothing Then
                ' Ranges from √2 when Scn is small to about √2·(1 + 1.2·π/2) ≈ 4.08 when Scn is
                ' large against 4π·Kan.
                Dim dbl = Math.Sqrt(2.0) * (1.0 + 1.2 * Math.Atan(0.75 * (Scn / (4.0 * Math.PI * Kan)) ^ 4.0))
                _Kpn = New Parameter(Subscript("K", "pn"),
                                     $"Peak: {Superscript("2", "0.5")}•(1+1.2•Arctan(0.75•({Scn}/(4•π•{Kan})){Superscript("", "4")}) [Eqn 7.30]",
                                     dbl,
                                     Unit.None.Places3,
                                     "ENGLISH")
            End If
            Return _Kpn
        End Get
    End Property

    ''' <summary>
    ''' Vortex Shedding Response Formulation
    ''' </summary>
    Private Function C2nFull(kk As Integer) As Parameter

        ' THIS IS NOT PER EN 1991-1-4 and is to be avoided.
        Dim dbl = If(Full_Karn(0, kk) <= 0, 0.0, (Aln ^ 2.0) * Full_Can(0, kk) / (Full_Karn(0, kk) * D1() ^ 2.0))
        ' Returns 0 when Full_Karn for column kk is zero or negative, so it is never divided by.
        Return New Parameter(Subscript("c", "2n"),
                             $"{Aln}{Superscript("", "2")} •{Can}/{Kan} [Eqn 7.32]",
                             dbl,
                             Unit.Scientific.Places2,
                             "ENGLISH")

    End Function

    ''' <summary>
    ''' Max Deflection of Nth Mode.
    ''' </summary>
    Private Function Yn(Index As Integer) As Double
        ' Peak factor times standard deviation times the mode value at this node. The sign follows
        ' the mode shape.
        Return Kpn * Syn * Un_list(Index)
    End Function

    ''' <summary>
    ''' Lift Load by Mode
    ''' </summary>
    Private Function Force_n(Index As Integer) As Double
        ' Inertial lift load per unit length, (2π·fn)²·m·y. Example: 0.5 Hz, 500 kg/m and 0.1 m
        ' give about 9.87·500·0.1 ≈ 493 N/m.
        Return (2.0 * Math.PI * Fn) ^ 2.0 * MM_list(Index) * Yn_list(Index)
    End Function

    ''' <summary>
    ''' Std Dev of the Deflection due to Vortex shedding
    ''' </summary>
    Public ReadOnly Property Syn As Parameter
        Get
            If _Syn Is Nothing Then
                ' Example: C1n = -0.01 and C2n = 1E-4 give √0.0002 ≈ 0.0141, then √0.0041 ≈ 0.064
                ' times D.
                _Syn = New Parameter(Subscript("S", "yn"),
                                     $"Std Deviation of Defl: {D1()}•[{C1n}+({C1n}{Superscript("", "2")}+{C2n}){Superscript("", "0.5")}]{Superscript("", "0.5")} [Eqn 7.29]",
                                     D1() * Math.Sqrt(C1n + Math.Sqrt(C1n ^ 2.0 + C2n)),
                                     "METRIC",
                                     Unit.Length.Ft_m_3places)
            End If
            Return _Syn
        End Get
    End Property

    ''' <summary>
    ''' Max Std Dev of Nth Mode.
    ''' </summary>
    Private ReadOnly Property Yn_max As Parameter
        Get

            ' Uses absolute values, so a negative mode value can set the maximum; an empty list
            ' gives 0. Not cached; rebuilt from the cached Yn_list on each read.
            Dim dbl = Yn_list.Select(Function(yn) Math.Abs(yn)).DefaultIfEmpty(0.0).Max
            Return New Parameter(Subscript("y", "n_max"),
                                 "Max standard deviation of the maximal deflection [Eqn C3.3.12]",
                                 dbl,
                                 Unit.Length.Ft_m_3places,
                                 "METRIC")

        End Get
    End Property

    Public ReadOnly Property Fn As Parameter
        Get
            If _Fn Is Nothing Then
                _Fn = New Parameter(Subscript("f", "n"),
                                    $"Natural Frequency of Mode under Consideration  ",
                                    DynMode.Frequency,
                                    Unit.Dynamic.Hz,
                                    "ENGLISH")
            End If
            Return _Fn
        End Get
    End Property

    ''' <summary>
    ''' Fundamental frequency if stack
    ''' </summary>
    Private ReadOnly Property F1 As Parameter
        Get
            If _F1 Is Nothing Then
                _F1 = New Parameter(Subscript("f", "1"),
                                    $"Natural Frequency of first Mode ",
                                    If(DynMode1 IsNot Nothing, DynMode1.Frequency, 0.0),
                                    Unit.Dynamic.Hz,
                                    "ENGLISH")
            End If
            Return _F1
        End Get
    End Property

    Private _Yn_List As List(Of Double)

    ''' <summary>
    ''' Calculates the Std Dev of the Deflection due to Vortex Shedding for the Nth Mode
    ''' </summary>
    ''' <returns></returns>
    Private ReadOnly Property Yn_list As List(Of Double)
        Get
            If _Yn_List Is Nothing Then

                ' create new list
                _Yn_List = New List(Of Double)

                For i = 0 To Un_list.Count - 1

                    _Yn_List.Add(Yn(i))

                Next

            End If

            Return _Yn_List

        End Get
    End Property

#End Region ' Singles (Scopped to only this class)

#Region "Singles (Not Scopped to only this class)"

    ''' <summary>
    ''' Fn for each Elevation.
    ''' </summary>
    Private _Fn_List As List(Of Object)
    Private ReadOnly Property Fn_list As List(Of Object)
        Get
            If _Fn_List Is Nothing Then

                ' create new list
                _Fn_List = New List(Of Object)

                For i = 0 To Un_list.Count - 1

                    _Fn_List.Add(Force_n(i))

                Next

            End If

            Return _Fn_List

        End Get
    End Property

    ''' <summary>
    ''' Fn accumulated from Top to each Elevation.
    ''' </summary>
    Private _Fn_Tot_List As List(Of Object)
    Private ReadOnly Property Fn_Tot_list As List(Of Object)
        Get
            If _Fn_Tot_List Is Nothing Then

                ' create new list
                _Fn_Tot_List = New List(Of Object)

                Dim dblTot As Double = 0.0

                For i = 0 To Un_list.Count - 1

                    Dim z1 = Zelevs(i)
                    Dim z2 = If(i = Un_list.Count - 1, 0.0, Zelevs(i + 1))

                    ' Each entry is the load over one segment, load per length times segment
                    ' length. The last node's segment reaches down to elevation 0.
                    Dim dFn = Fn_list(i) * (z1 - z2)

                    dblTot += dFn

                    _Fn_Tot_List.Add(dFn)

                Next

                ' One extra entry after the per-segment loads holds their total, so this list is
                ' one longer than Un_list.
                _Fn_Tot_List.Add(dblTot)

            End If

            Return _Fn_Tot_List

        End Get
    End Property

    ''' <summary>
    ''' find the element bound by elevation Zcr
    ''' </summary>
    Private Function Calc_Zcr_row() As Integer

        ' searching elevs, find Elem at the Crossing Elev
        If DynMode.ModeNum = 1 Then

            For i = 0 To Rows() - 2

                Dim z1 = Zelevs(i)      ' elevation at top of segment
                Dim z2 = Zelevs(i + 1)  ' elevation at bottom of segment

                ' Mode 1 takes the segment with z2 < Zcr <= z1, while other modes need a node
                ' within 0.01 of Zcr. Without a match the function falls through and returns 0,
                ' the top row.
                If (Zcr <= z1 And Zcr > z2) Then
                    Return i
                End If

            Next

        Else

            Dim dblZcr As Double = Zcr

            For i = 0 To Zelevs.Count - 1

                Dim zi = Zelevs(i)

                If IsMatch(dblZcr, zi, 0.01) Then
                    Return i
                End If

            Next

        End If

    End Function

    ''' <summary>
    ''' Overall Height of the Stack
    ''' </summary>
    ''' <returns></returns>
    Private Function H() As Parameter
        ' Converted with the same factor as Zelevs, so H compares directly with node elevations.
        Return New Parameter("h",
                             "Overall Height of Stack",
                             StackHt() * Unit.Elevation.Flex3.Metric_Per_English,
                             Unit.Elevation.Places3,
                             "METRIC")
    End Function

    ''' <summary>
    ''' Calculates the average outer-diameter for the mode under consideration.
    ''' </summary>
    Private Function D_avg() As Double

        ' Before the lists are built this returns 0, which makes Can zero.
        If Not D_list.HasItems Then Return 0.0

        If DynMode.ModeNum = 1 Then

            ' Mode 1 averages the outer diameter over the top third of the stack, from H down to
            ' 2H/3, weighted by segment length.
            Dim z23 = 2.0 * H() / 3.0

            ' index to element bound by Z23
            Dim row23 As Integer

            ' Zelevs runs from the top down, so the first segment with z2 < z23 <= z1 holds the
            ' 2/3 point. If no segment matches, row23 stays 0.
            For i = 0 To Zelevs.Count - 2

                ' Elevations [(i) bigger, (i+1) smaller]
                Dim z1 = Zelevs(i)
                Dim z2 = Zelevs(i + 1)

                ' check to make sure z23 is not exact at an elevation
                If z1.ElevMatch(z23) Then z1 = z23
                If z2.ElevMatch(z23) Then z2 = z23

                ' identify which segment contains 2/3 height
                If z23 <= z1 And z23 > z2 Then
                    row23 = i
                    Exit For
                End If

            Next

            ' iterate thru the elements from top down to z23 calculating the moment of area
            Dim region As Double
            For i = 0 To row23

                Dim dd = D_list(i)
                Dim z1 = Zelevs(i)
                ' For the last row z2 is set to that row's own top elevation, so its length is
                ' zero. The sum therefore covers rows 0 to row23-1 and ends exactly at node row23,
                ' which matches the divisor H minus Zelevs(row23). Example: nodes at 30, 25, 20
                ' and 15 m with H = 30 give z23 = 20, row23 = 2, and (5·D0 + 5·D1)/10.
                Dim z2 = If(i = row23, Zelevs(row23), Zelevs(i + 1))
                Dim current_area = dd * (z1 - z2)
                region += current_area

            Next

            ' Straight-line approximation
            Return region / (H() - Zelevs(row23))

        Else

            ' If Zcr = H() Then no shaft, then just integrate from Zcr = H() down 6d
            If CDbl(Zcr).ElevMatch(H()) Then

                Dim diam = D_list(0)
                Dim zt As Single = H().Value                        ' Top integration point
                ' When Zcr is at the top, the average runs over six top diameters below H, using
                ' D_list(0). Example: H = 30 m and a 2 m top diameter integrate from 30 m down to
                ' 18 m.
                Dim zb As Single = H() - 6.0 * diam                 ' Bottom integration point

                '   search list to find the index of the top and bottom integration points.
                Dim indexTopZt, indexBotZb As Integer

                For i = 0 To Zelevs.Count - 2

                    Dim z1 = Zelevs(i)                  ' elevation at segment’s top
                    Dim z2 = Zelevs(i + 1)              ' elevation at segment’s bottom

                    ' ZT at and ZB within same seg
                    If zt < z1 And zt >= z2 Then indexTopZt = i

                    ' index to bound ZB
                    If zb <= z1 And zb > z2 Then
                        indexBotZb = i
                        Exit For
                    End If

                Next ' i

                ' DT & DB at Zcr = H()
                Dim regionTotal As Double = 0.0

                ' Sums diameter times length over whole segments from node indexTopZt down to node
                ' indexBotZb. It then divides by the span between those two nodes, giving a
                ' length-weighted mean diameter.
                For i = indexTopZt To indexBotZb - 1

                    Dim dd = D_list(i)
                    regionTotal += dd * (Zelevs(i) - Zelevs(i + 1))

                Next ' i

                Return regionTotal / (Zelevs(indexTopZt) - Zelevs(indexBotZb))

            End If

            ' If Zcr < H() then integrate from Zcr+3d to Zcr-3d

            ' find the Zcr element
            Dim indexZcr As Integer
            For i = 0 To Zelevs.Count - 1

                Dim z1 = Zelevs(i)      ' elevation at segment's top
                Dim z2 = If(i = Zelevs.Count - 1, 0.0, Zelevs(i + 1))      ' elevation at segment’s bottom

                Dim dblZcr As Double = Zcr

                ' A node within 0.01 of Zcr takes that row; otherwise it is the row whose segment
                ' strictly brackets Zcr. The last node's segment runs down to elevation 0.
                If IsMatch(z1, dblZcr, 0.01) Then
                    indexZcr = i
                    Exit For
                ElseIf z1 > dblZcr And z2 < dblZcr Then
                    indexZcr = i
                    Exit For
                End If

            Next

            ' Diameter at Zcr
            Dim diam2 = D_list(indexZcr)

            ' Integrate over the interval of 6d diameters centered at Zcr.
            Dim zz1 As Single = Zcr + 3.0 * diam2
            ' Window of six diameters centred on Zcr, using the diameter of the element that holds
            ' Zcr. Example: Zcr = 40 m and d = 2 m give 46 m down to 34 m.
            Dim zz2 As Single = Zcr - 3.0 * diam2

            ' index to bounding elements by Zt and Zb
            Dim indexZt, indexZb As Integer
            For i = 0 To Zelevs.Count - 2

                ' z1 = elevation at segment’s top
                Dim z1 As Double = Zelevs(i)
                ' z2 = elevation at segment’s bottom
                Dim z2 As Double = Zelevs(i + 1)

                ' ZT at and ZB within same seg
                If zz1 < z1 And zz1 >= z2 Then indexZt = i

                ' index to bound ZB
                If zz2 <= z1 And zz2 > z2 Then
                    indexZb = i
                    Exit For
                End If

            Next ' i

            ' DT & DB averaged by elevation from ZT to ZB
            Dim regionTotal2 As Double = 0.0
            For i = indexZt To indexZb - 1

                Dim dd = D_list(i)
                regionTotal2 += dd * (Zelevs(i) - Zelevs(i + 1))

            Next ' i

            Return regionTotal2 / (Zelevs(indexZt) - Zelevs(indexZb))

        End If

    End Function ' D_avg

#End Region ' Singles (Not Scopped to only this class)

#End Region ' Calcs

End Class
#End Region ' Vortex Shedding
