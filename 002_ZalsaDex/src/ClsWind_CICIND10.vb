' Computes along-wind design loads on a steel chimney under the CICIND 2010 model code from a
' basic wind speed, a topographic factor and a terrain category. Calc_Wind_Press is the entry
' point. It stores the riser, FEA model and dynamic mode, then Wind_Pressures runs Initialize to
' rebuild each element's elevation, height and wind area. It then fills parallel lists of height
' factor, mean speed, mean load, gust load and pressure. The gust terms rest on a chain of cached
' coefficients (terrain factors, peak factor g, gust factor G, mean-load integral) that Initialize
' clears, so they follow the category and geometry of the latest run. Results go to WindPress and
' WindLoads for use elsewhere and to a report table.
Imports System.Windows.Controls

''' <summary>
''' The user edits Vb, Kt and Category, which UIEntries lists. The rest comes from Riser geometry,
''' DampCriteria, GlobalVars and the FEA model.
''' </summary>
<Serializable()> Public Class ClsWind_CICIND10
    Inherits WindBase
    Implements IStackWindStandard
    'Define the variables associated with this standard and set their properties
    Public Property Title As String = "Standard: CICIND 2010"
    Public Property TitleUI As New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "CICIND 2010 'Model Code for Steel Chimneys'", "TitleUI") With {.Description = Title}

    Public Property Vb As New Units.Velocity(Me, Html.Subscript("V", "b"), "Basic 10 minute Mean Wind Speed", "Basic 10 minute mean wind speed", PublicConst.Sign.UnSigned, "Vb") With {.SetDefaultImperial = "mph"}

    Public Property Kt As New Units.Dimensionless(Me, Html.Subscript("K", "t"), "Topographical Factor", "Topographical Factor (See 7.2.2.3)", PublicConst.Sign.UnSigned, "Kt")

    Private _Category As String
    ''' <summary>
    ''' Setting the category re-runs Validate at once. The cached terrain coefficients (_Beta
    ''' through _C) keep their old values until Initialize resets them.
    ''' </summary>
    Public Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            _Category = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' A new list is built on each read. The coefficient getters recognise only these three
    ''' strings: any other string gives 0 for β, Zo, a, b and c, and 8 for Zmin.
    ''' </summary>
    Public ReadOnly Property CategoryList As List(Of String)
        Get
            Return New List(Of String) From {"I", "II", "III"}
        End Get
    End Property

    Public Property CategoryUI As New UIDropDown(Me, NameOf(Category), "Category", "I:Sea, Lakes Or Flat Area, II: Low vegitation, isolated obstacles, III: Industrial area, suburban, forest", "CategoryUI") With {.Description = "Terrain Exposure", .BindItemSource = NameOf(CategoryList)}

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, Vb, Kt, CategoryUI}
        End Get
    End Property

    ''' <summary>
    ''' Errors are cleared first so an earlier failure does not linger, and a lift analysis skips
    ''' the wind checks. Vb in m/s must be above zero, and Kt is checked against 1.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        If GlobalVars.IsLiftAnalysis Then Exit Sub
        Vb.mps.ValueMeets(">", 0, "", True, False, 0.01)
        Kt.Places3.ValueMeets("=", 1, "", True, True, 0.01)
    End Sub

    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion("CICIND 2010",
                    Vb.mph, 600, 50, True)
        End Get
    End Property

    ''' <summary>
    ''' Parallel per-element result lists, filled by Wind_Pressures in riser-element order. They are
    ''' typed as Object so an empty string can be appended as a blank final report row.
    ''' </summary>
    Private Property Z1_List As New List(Of Object)
    Private Property Kz_List As New List(Of Object)
    Private Property Vz_List As New List(Of Object)
    Private Property Wg_List As New List(Of Object)
    Private Property Wm_List As New List(Of Object)

    Private Property W_List As New List(Of Object)
    Private Property W_English_List As New List(Of Object)
    Private Property Wg5_list As New List(Of Object)
    Private Property Wm5_list As New List(Of Object)
    Public Property Wload5_List As New List(Of Object)
    Private Property Zelevs As New List(Of Double)
    Private Property EffWindArea As New List(Of Object)
    Private Property Zelevs_ft As New List(Of Double)
    Private Property H_list As New List(Of Double)
    Private Property TotLoad_List As New List(Of Double)

    ''' <summary>
    ''' Lazily built terrain coefficients. Each getter fills its field from Category on first read,
    ''' and Initialize resets them to Nothing.
    ''' </summary>
    Private _Beta As Parameter
    Private _Zo As Parameter
    Private _Zmin As Parameter
    Private _A As Parameter
    Private _B As Parameter
    Private _C As Parameter
    Private _DynMode As ClsDynMode

#Region "Constructors"
    ''' <summary>
    ''' Defaults are 30 m/s basic speed, Kt of 1 and category I. Assigning Category here also runs
    ''' Validate.
    ''' </summary>
    Sub New()
        Vb.mps.Value = 30
        Kt.Places3.Value = 1.0
        Category = "I"
        Code_Wind = "Code_Wind_CICIND10"
        Header = "Wind CICIND 2010"
    End Sub
    ''' <summary>
    ''' Copies the inputs and each result list into a new instance, and CloneBase handles the
    ''' inherited state. Cached coefficients are not copied, so the clone rebuilds them from its own
    ''' Category on first use.
    ''' </summary>
    Public Overloads Function Clone() As ClsWind_CICIND10
        Dim Newbie As New ClsWind_CICIND10
        With Newbie
            .Parent = Parent
            .Vb.Value = Vb.Value
            .Kt.Value = Kt.Value
            .Category = Category
            .Z1_List = Z1_List?.Clone
            .Kz_List = Kz_List?.Clone
            .Vz_List = Vz_List?.Clone
            .Wg_List = Wg_List?.Clone
            .Wm_List = Wm_List.Clone
            .W_List = W_List?.Clone
            .W_English_List = W_English_List?.Clone
            .Wg5_list = Wg5_list?.Clone
            .Wm5_list = Wm5_list?.Clone
            .Wload5_List = Wload5_List?.Clone
            .Zelevs = Zelevs?.Clone
            .EffWindArea = EffWindArea?.Clone
            .Zelevs_ft = Zelevs_ft?.Clone
            .H_list = H_list?.Clone
            .TotLoad_List = TotLoad_List?.Clone
        End With
        CloneBase(Newbie.[With]())
        Return Newbie.[With]()
    End Function

    ''' <summary>
    ''' Keys take the prefix "CICIND10.". Vb is stored in mph with default 67.1 rather than in m/s,
    ''' Kt defaults to 1.0 and Category to "I".
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix &= "CICIND10" & "."
        Vb.mph.LineIO(prefix & "VB", 67.1)
        Kt.Places3.LineIO(prefix & "KT", 1.0)
        ValretroFileIO.LineIO(prefix & "CATEGORY", Category, "I")
    End Sub
#End Region

    Private ReadOnly Property Beta As Parameter    'GOOD
        Get
            If _Beta Is Nothing Then
                Dim _Value As Double = 0.0
                Select Case Category
                    Case "I"
                        _Value = 0.13
                    Case "II"
                        _Value = 0.26
                    Case "III"
                        _Value = 0.37
                End Select
                _Beta = New Parameter("β", "Terrain Category Factor [Table 7.4]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _Beta
        End Get
    End Property


    ''' <summary>
    ''' Roughness length, shown in the report with a, b, c, β and Zmin.
    ''' </summary>
    Private ReadOnly Property Zo As Parameter  'GOOD
        Get
            If _Zo Is Nothing Then
                Dim _Value As Double = 0
                Select Case Category
                    Case "I"
                        _Value = 0.01
                    Case "II"
                        _Value = 0.05
                    Case "III"
                        _Value = 0.3
                End Select
                _Zo = New Parameter("Zo", "Terrain Category Value [Table 7.1]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _Zo
        End Get
    End Property


    ''' <summary>
    ''' Floor height in metres: K, Iv, L, Wm and Wm5 each lift any lower elevation to Zmin, so the
    ''' wind speed is constant beneath it. Unlike the other tables, an unknown category falls back
    ''' to 8, the category III value.
    ''' </summary>
    Private ReadOnly Property Zmin As Parameter
        Get
            If _Zmin Is Nothing Then
                Dim _Value As Object
                Select Case Category
                    Case "I"
                        _Value = 2
                    Case "II"
                        _Value = 4
                    Case "III"
                        _Value = 8
                    Case Else
                        _Value = 8
                End Select
                _Zmin = New Parameter(Html.Subscript("Z", "min"), "Height below which the wind speed is the same [Table 7.1]", _Value, "METRIC", PublicUnits.Unit.Elevation.Places3)
            End If
            Return _Zmin
        End Get
    End Property


    ''' <summary>
    ''' a, b and c feed the height factor K = a·(z/10)^b and the turbulence intensity Iv =
    ''' c·(z/10)^−b.
    ''' </summary>
    Private ReadOnly Property A As Parameter
        Get
            If _A Is Nothing Then
                Dim _Value As Double = 0.0
                Select Case Category
                    Case "I"
                        _Value = 1.18
                    Case "II"
                        _Value = 1
                    Case "III"
                        _Value = 0.77
                End Select
                _A = New Parameter("a", "Terrain Category Factor [Table 7.2]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _A
        End Get
    End Property


    Private ReadOnly Property B As Parameter
        Get
            If _B Is Nothing Then
                Dim _Value As Double = 0
                Select Case Category
                    Case "I"
                        _Value = 0.12
                    Case "II"
                        _Value = 0.16
                    Case "III"
                        _Value = 0.22
                End Select
                _B = New Parameter("b", "Terrain Category Factor [Table 7.2]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _B
        End Get
    End Property


    Private ReadOnly Property C As Parameter
        Get
            If _C Is Nothing Then
                Dim _Value As Double = 0
                Select Case Category
                    Case "I"
                        _Value = 0.14
                    Case "II"
                        _Value = 0.19
                    Case "III"
                        _Value = 0.28
                End Select
                _C = New Parameter("c", "Terrain Category Factor [Table 7.2]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _C
        End Get
    End Property

    Private Function L(Z As Double) As Parameter   'GOOD
        Return New Parameter($"L({Zs()})", $"300•{Html.Superscript("(Z/300)", CType(Beta, String))} if Z<{Zmin} then Z={Zmin} [Eqn 7.21]", If(Z < Zmin, 300 * ((Zmin / 300) ^ Beta), 300 * ((Z / 300) ^ Beta)), "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
    End Function

    ''' <summary>
    ''' Adds the stack base distance above grade (feet converted to metres) to Z, then applies the
    ''' Zmin floor. Example, category II, Z = 20 m, base 0: 1·(20/10)^0.16 ≈ 1.117.
    ''' </summary>
    Public Function K(Z As Double) As Parameter   'GOOD
        Dim Z1 As Double = Math.Max(Zmin, Z + GlobalVars.RefElevs.Base_Dist * PublicUnits.Unit.Elevation.Flex3.Metric_Per_English)
        Return New Parameter(Html.Subscript("K", "z"), $"Height Factor: {A}*{Html.Superscript("(z1/10)", "b")} where z1=Max(z, {Zmin})  [Eqn 7.2]", A * ((Z1 / 10) ^ B), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' Mean speed in m/s. Continuing the K example with Vb = 30 m/s and Kt = 1 gives about 33.5
    ''' m/s.
    ''' </summary>
    Public Function V(Z As Double) As Parameter   'GOOD
        Return New Parameter($"{Html.Subscript("V", "z")}", $"10-min mean design wind speed at elevation: {K(Z)}•{Vb}•{Kt}", K(Z) * Vb.mps * Kt.Places3, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers)
    End Function

    ''' <summary>
    ''' Reference height 0.6·h in metres, at which L, V and Iv are taken for the dynamic factors.
    ''' </summary>
    Private Function Zs() As Parameter
        Dim zs_ As Double = 0.6 * H
        Return New Parameter(Html.Subscript("Z", "s"), $"0.6•{H} [Para 7.2.3.3.2]", zs_, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
    End Function

    ''' <summary>
    ''' Non-dimensional frequency fL. It drives Sl directly and drives Rh and Rd through Nx.
    ''' </summary>
    Private Function Fl() As Parameter   'GOOD
        Return New Parameter(Html.Subscript("f", "L"), $"{F1()}•{L(Zs())}/{V(Zs())} [Eqn 7.20]", F1() * L(Zs()) / V(Zs()), "NONE", PublicUnits.Unit.Dynamic.Hz)
    End Function

    ''' <summary>
    ''' η for a dimension x in metres, either diameter or height. It grows with f1 and x and shrinks
    ''' as L(Zs) grows.
    ''' </summary>
    Private Function Nx(x As Parameter) As Parameter  'GOOD
        Return New Parameter(Html.Subscript("η", x), $"4.6•{Fl()}•{x}/{L(Zs())} [Eqn 7.23]", 4.6 * Fl() * x / L(Zs()), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    Private Function Nd() As Parameter  'GOOD
        Return Nx(Davg)
    End Function

    ''' <summary>
    ''' Rebuilt on each read from StackHt(), converted from feet to metres.
    ''' </summary>
    Private ReadOnly Property H As Parameter   'GOOD
        Get
            Return New Parameter("h", "Height from Grade to Top of Chimney", StackHt() * PublicUnits.Unit.Elevation.Flex3.Metric_Per_English, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        End Get
    End Property

    Private Function Nh() As Parameter   'GOOD
        Return Nx(H)
    End Function

    ''' <summary>
    ''' R = 1/η − (1 − e^(−2η))/(2η²). Example η = 1: 1 − 0.5·(1 − 0.135) ≈ 0.568.
    ''' </summary>
    Private Function Rx(x As Parameter) As Parameter  'GOOD
        Dim _Value As Double = 1 / Nx(x) - 1 / (2 * Nx(x) ^ 2) * (1 - Math.Exp(-2 * Nx(x)))
        Dim e = $"-2•{Nx(x)}"
        Return New Parameter(Html.Subscript("R", x), $"1/{Nx(x)}- [1/(2•{Nx(x).Superscript("2")})]•[1-{Html.Superscript("e", e)}] [Eqn 7.22]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    Private Function Rd() As Parameter  'GOOD
        Return Rx(Davg)
    End Function

    Private Function Rh() As Parameter  'GOOD
        Return Rx(H)
    End Function

    ''' <summary>
    ''' Example fL = 0.1: 0.68/(2.02)^(5/3) ≈ 0.68/3.23 ≈ 0.21.
    ''' </summary>
    Private Function Sl() As Parameter  'GOOD
        Return New Parameter(Html.Subscript("S", "l"), $"Power Spectral Density: 6.8•{Fl()}/(1+10.2•{Fl()}){Html.Superscript("", "5/3")} [Eqn 7.19]", 6.8 * Fl() / (1 + 10.2 * Fl()) ^ (5 / 3), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' ξ comes from Btot, so lower damping raises R², and through it VT, g and G.
    ''' </summary>
    Private Function RR() As Parameter    'GOOD
        Return New Parameter(Html.Superscript("R", "2"), $"Resonance Response Factor: (π/(4•{Btot()}))•{Sl()}•{Rx(H)}•{Rx(Davg)} [Eqn 7.18]", Math.PI * Sl() * Rx(H) * Rx(Davg) / (4 * Btot()), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' Example (D+h)/L = 0.5: 0.5^0.63 ≈ 0.646, giving 1/1.581 ≈ 0.632.
    ''' </summary>
    Private Function BB() As Parameter    'GOOD
        Dim _Value As Double = 1 / (1 + 0.9 * (((Davg() + H) / L(Zs())) ^ 0.63))
        Return New Parameter(Html.Superscript("B", "2"), $"Background Factor: 1/(1+0.9•({Davg()}+{H}/{L(Zs())}){Html.Superscript("", "0.63")}) [Eqn 7.17]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' The getter returns the FEA model's minimum-frequency mode, so FEA must be assigned before
    ''' F1, Bs or any dynamic factor is read.
    ''' </summary>
    Public Overrides Property DynMode As ClsDynMode           'GOOD
        Get
            Return FEA.DynModes.MinFreqMode
        End Get
        Set
            _DynMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Lowest natural frequency in Hz, taken from DynMode.
    ''' </summary>
    Private Function F1() As Parameter
        Return New Parameter(Html.Subscript("f", "1"), "Minimum Natural Frequency", DynMode.Frequency, "NONE", PublicUnits.Unit.Dynamic.Hz)
    End Function

    Public Function AirDens() As Double
        ' A stored density of zero or less is replaced by ValretroFunctions.AirDensity(0.0) before
        ' conversion to metric.
        AirDens = DampCriteria.Air_Dens
        If AirDens <= 0 Then
            AirDens = ValretroFunctions.AirDensity(0.0)
        End If
        AirDens *= PublicUnits.Unit.Density.Pcf_kcm_4places.Metric_Per_English
    End Function

    ''' <summary>
    ''' Average wind outer diameter over the whole stack, converted from feet to metres.
    ''' </summary>
    Private Function Davg() As Parameter
        Return New Parameter("D", "Average Diameter", Riser.RisElems.AvgOD("Whole Stack", "WindOD") * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
    End Function

    ''' <summary>
    ''' Average thickness over the whole stack, using the corroded setting from FEA.Config,
    ''' converted from inches to millimetres. Ba divides it by 1000 to get metres.
    ''' </summary>
    Private Function Tavg() As Parameter
        Return New Parameter("T", "Average Thickness", Riser.RisElems.AvgThk("Whole Stack", FEA.Config.Corroded) * 25.4, "METRIC", PublicUnits.Unit.Length.In_mm)
    End Function

    ''' <summary>
    ''' Feeds the peak factor g. The floor of 48 keeps ln ν above zero there. Example f1 = 0.5 Hz
    ''' with R² = B²: 300·0.707 ≈ 212. A small R² drives the value down to 48.
    ''' </summary>
    Private Function VT() As Parameter     'GOOD
        Dim _Value As Double = 600 * F1() * Math.Sqrt(RR() / (BB() + RR()))
        If _Value < 48 Then _Value = 48
        Return New Parameter(Html.Subscript("v", "T"), $"600•{F1()}•({RR()} / ({BB()} + {RR()})){Html.Superscript("", "1/2")} ≥ 48 [Eqn 7.16]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' Unlike K, no base distance is added. Example category III, Z = 20 m: 0.28·2^−0.22 ≈ 0.240.
    ''' </summary>
    Public Function Iv(Z As Double) As Parameter   'GOOD
        If Z <= Zmin Then Z = Zmin
        Return New Parameter(Html.Subscript("I", "v"), $"Turbulence Intensity: c • {Html.Superscript($"(Max({Zmin}, z)/10)", $"-{B}")}", C * (Z / 10) ^ -B, PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' Uses the natural log. Example ν = 48: √7.74 ≈ 2.78, plus 0.577/2.78 ≈ 0.207, gives g ≈ 2.99.
    ''' The value is cached until Initialize.
    ''' </summary>
    Private _G As Parameter
    Public ReadOnly Property G As Parameter   'GOOD
        Get
            If _G Is Nothing Then
                _G = New Parameter("g", $"Peak Factor: [2•Log({VT()})+0.577/(2*Log({VT()}))]{Html.Superscript("", "0.5")}  [Eqn 7.15]", Math.Sqrt(2 * Math.Log(VT)) + 0.577 / Math.Sqrt(2 * Math.Log(VT)), "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _G
        End Get
    End Property

    ''' <summary>
    ''' Example g = 3, Iv = 0.2, B²+R² = 0.64: 1 + 2·3·0.2·0.8 = 1.96. Cached like g and cleared by
    ''' Initialize.
    ''' </summary>
    Private _Gust As Parameter
    Public ReadOnly Property Gust As Parameter 'GOOD
        Get
            If _Gust Is Nothing Then
                _Gust = New Parameter("G", $"Gust Factor: 1+2*{G}*{Iv(Zs)}*({BB()}+{RR()}){Html.Superscript("")} [Eqn 7.14]", 1 + 2 * G * Iv(Zs) * Math.Sqrt(BB() + RR()), "METRIC", PublicUnits.Unit.None.Places3)
            End If
            Return _Gust
        End Get
    End Property

    ''' <summary>
    ''' The two log formulas meet near 0.70 at h/D = 6 and reach about 1.0 at h/D = 20. h/D below 1
    ''' or above 20 gives 1.0. Example h/D = 10: 0.7 + 0.574·0.222 ≈ 0.827.
    ''' </summary>
    Private Function Ka() As Parameter
        Dim _Value As Double
        Dim H_D As Double = H / Davg()
        If H_D >= 1 And H_D <= 6 Then 'interpolate between H/D = 1 and 6
            _Value = 0.6 + 0.129 * Math.Log10(H_D)
        ElseIf H_D > 6 And H_D <= 20 Then
            _Value = 0.7 + 0.574 * (Math.Log10(H_D) - 0.778)
        Else
            _Value = 1.0
        End If
        Return New Parameter(Html.Subscript("K", "a"), "End Effect Factor [Eqn 7.12]", _Value, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' z and d are in metres. The value is rounded to three significant figures by formatting as
    ''' 0.00E0 and parsing back. Example V = 30 m/s, d = 2 m: 4,140,000 becomes 4.14E6.
    ''' </summary>
    Private Function Re(z As Double, d As Double) As Parameter
        Return New Parameter("Re", $"Reynolds Number: 6.9•10{Html.Superscript("", "4")}•{Vtop()}•D [Eqn 7.11]", CDbl(LTrim(Format(69000 * V(z) * d, "0.00E0"))), "METRIC", PublicUnits.Unit.String)
    End Function

    ''' <summary>
    ''' Feet are converted to metres. The result varies with WindElev_ft and OD_ft through Re, while
    ''' Ka uses the whole stack's h and D.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        Return Cd(WindElev_ft * 0.304801, OD_ft * 0.304801)
    End Function

    ''' <summary>
    ''' Ki is fixed at 1, so Cd is Ka times the base coefficient.
    ''' </summary>
    Private Function Cd(z_m As Double, d_m As Double) As Parameter   'GOOD
        Cd = New Parameter(Html.Subscript("C", "d"), $"Shape factor on cylinder [Eqn 7.9]", Ki() * Ka() * Cdo(z_m, d_m), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function
    ''' <summary>
    ''' Between the two Re limits the log-linear blend gives about 1.21 and 0.71 at the ends.
    ''' Example Re = 3E5: 1.2 − 3.42·0.077 ≈ 0.936.
    ''' </summary>
    Private Function Cdo(z_m As Double, d_m As Double) As Double   'GOOD
        If Re(z_m, d_m) < 250000 Then
            Cdo = 1.2
        ElseIf Re(z_m, d_m) > 350000 Then
            Cdo = 0.7
        Else
            Cdo = 1.2 - 3.42 * (Math.Log10(Re(z_m, d_m)) - 5.4)
        End If

    End Function

    Private Function Ki() As Parameter
        Return New Parameter(Html.Subscript("K", "i"), $"Interference Factor (Taken as 1 per Para 7.2.6)", 1, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' Trapezoidal sum of Wm·z over consecutive element elevations. Its sign follows z1 − z2, so it
    ''' is positive when Zelevs runs top to bottom. Example z = 20 and 10 m with Wm = 600 and 400:
    ''' 500·15·10 = 75,000. It reads EffWindArea, so Initialize must run first, and it stays cached
    ''' for the run.
    ''' </summary>
    Private _Integral_Wmz As Double?
    Private ReadOnly Property Integral_Wmz As Double
        Get
            If Not _Integral_Wmz.HasValue Then
                Dim _Value As Double = 0.0
                For i As Integer = 0 To Zelevs.Count - 2
                    Dim z1 As Double = Zelevs(i)
                    Dim z2 As Double = Zelevs(i + 1)
                    Dim Wm1 As Double = Wm(z1, EffWindArea(i))
                    Dim Wm2 As Double = Wm(z2, EffWindArea(i + 1))
                    Dim avg_Wmz As Double = 0.5 * (Wm1 + Wm2)
                    Dim dz As Double = avg_Wmz * (0.5 * (z1 + z2)) * (z1 - z2)

                    _Value += dz
                Next
                _Integral_Wmz = _Value
            End If
            Return _Integral_Wmz.Value
        End Get
    End Property

    ''' <summary>
    ''' Gust load per unit height, linear in Z. Example G = 2, h = 50 m, Z = 50 m, integral 75,000:
    ''' 3/2500·1·75,000 = 90.
    ''' </summary>
    Private Function Wg(Z As Double) As Double    'GOOD
        Wg = 3 * (Gust - 1) / (H ^ 2) * (Z / H) * Integral_Wmz
    End Function

    ''' <summary>
    ''' ρ comes from AirDens in metric, and EffArea is the element's effective wind area per unit
    ''' length. Example ρ = 1.2, V = 30 m/s, area 1 m: 540.
    ''' </summary>
    Private Function Wm(Z As Double, EffArea As Double) As Double     '1/19
        If Z <= Zmin Then Z = Zmin
        Dim air As Double = AirDens()
        Dim V2 As Double = V(Z)
        Wm = 0.5 * AirDens() * V(Z) ^ 2 * EffArea
    End Function
    ''' <summary>
    ''' The speed is scaled by 1.4, so the load is 1.96 times Wm; the 540 example becomes about
    ''' 1058.
    ''' </summary>
    Private Function Wm5(Z As Double, EffArea As Double) As Double     '1/19
        If Z <= Zmin Then Z = Zmin
        Wm5 = 0.5 * AirDens() * (1.4 * V(Z)) ^ 2 * EffArea
    End Function

    Private Function W(Z As Double, EffArea As Double) As Double
        Dim W_ As Double = Wm(Z, EffArea) + Wg(Z)
        W = W_

    End Function

    ''' <summary>
    ''' Same form as Wg but uses the 1.4-speed integral; G is shared with Wg.
    ''' </summary>
    Private Function Wg5(Z As Double) As Double   'GOOD
        Wg5 = 3 * (Gust - 1) / (H ^ 2) * (Z / H) * Integral_wmz5()
    End Function

    ''' <summary>
    ''' Same trapezoidal sum as Integral_Wmz but over Wm5. It is not cached, so each Wg5 call walks
    ''' all elements again.
    ''' </summary>
    Private Function Integral_wmz5() As Double
        Dim _Value As Double = 0.0
        For i As Integer = 0 To Zelevs.Count - 2
            Dim z1 As Double = Zelevs(i)
            Dim z2 As Double = Zelevs(i + 1)
            Dim Wm1 As Double = EffWindArea(i)
            Dim Wm2 As Double = EffWindArea(i + 1)
            Dim Wm_1 As Double = Wm5(z1, Wm1)
            Dim Wm_2 As Double = Wm5(z2, Wm2)
            Dim avg_Wmz As Double = 0.5 * (Wm_1 + Wm_2)
            Dim dz As Double = avg_Wmz * (0.5 * (z1 + z2)) * (z1 - z2)

            _Value += dz
        Next
        Return _Value
    End Function

    ''' <summary>
    ''' Must run before any load is computed. It empties every result list, including the inherited
    ''' WindPress and WindLoads. It also drops all cached coefficients, so a changed Category or
    ''' geometry is picked up.
    ''' </summary>
    Private Sub Initialize()
        Dim _RisElems = Riser.RisElems
        Zelevs.Clear()
        Zelevs_ft.Clear()
        H_list.Clear()
        EffWindArea.Clear()

        Z1_List.Clear()
        Kz_List.Clear()
        Vz_List.Clear()
        Wm_List.Clear()
        Wg_List.Clear()
        TotLoad_List.Clear()

        Wm5_list.Clear()
        Wg5_list.Clear()
        W_List.Clear()
        W_English_List.Clear()
        WindPress.Clear()
        Wload5_List.Clear()
        WindLoads.Clear()

        _G = Nothing
        _Gust = Nothing
        _Beta = Nothing
        _Zo = Nothing
        _Zmin = Nothing
        _A = Nothing
        _B = Nothing
        _C = Nothing

        _Integral_Wmz = Nothing

        ' One entry per riser element in RisElems order; each element's own elevation is treated
        ' as its top.
        For i = 0 To _RisElems.Count - 1
            'Get the corresponding elevation(metric) and height from either end of the element
            Dim _Rod As ClsRisElem = _RisElems.Item(i)
            Dim _TopEl As Double = _Rod.Elevation * 0.304801
            Dim _BotEl As Double = _RisElems.ElBot(_Rod) * 0.304801
            'Store element height in list H_list, converted from ft to m
            Dim Height As Double = _TopEl - _BotEl
            H_list.Add(Height)

            Dim el As Double = _Rod.Elevation * PublicUnits.Unit.Elevation.Flex3.Metric_Per_English
            Zelevs.Add(el)
            Zelevs_ft.Add(_Rod.Elevation)
            ' WindAreas.Total is area per unit length, so it converts with the length factor from
            ' feet to metres.
            EffWindArea.Add(_Rod.WindAreas.Total * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English)

        Next
    End Sub

    ''' <summary>
    ''' Fills the result lists element by element from the metric inputs. W_English_List and the
    ''' pressures are scaled by fixed factors into English units.
    ''' </summary>
    Sub Wind_Pressures(_FEA As ClsRisFEA)
        FEA = _FEA

        Initialize()
        For i As Integer = 0 To Zelevs.Count - 1

            Dim Z As New Parameter("z", "Stack Elevation", Zelevs(i), "METRIC", PublicUnits.Unit.Elevation.Flex3)

            Dim _EffWindArea As Double = EffWindArea(i)

            Z1_List.Add(Z.Value)
            'Store values in the appropriate lists
            Kz_List.Add(K(Z).Value)
            Vz_List.Add(V(Z).Value)
            Wm_List.Add(Wm(Z, _EffWindArea))
            Wg_List.Add(Wg(Z))
            Dim M5 As Double = Wm5(Z, _EffWindArea)
            Dim G5 As Double = Wg5(Z)
            Wm5_list.Add(M5)
            Wg5_list.Add(G5)
            Dim _W As Double = W(Z, _EffWindArea)
            W_List.Add(_W)
            W_English_List.Add(_W * 0.06852459690405871)
            ' An element with no wind area gets zero pressure and no member load, and adds nothing
            ' to TotLoad_List, so that list can be shorter than the others.
            If _EffWindArea > 0.0 Then
                ' Load per unit height divided by area per unit length gives a pressure. It is
                ' stored in the English unit that Wload_Units_List treats as its base.
                Dim _WindPress As Double = _W / _EffWindArea * 0.020885547201336674
                WindPress.Add(_WindPress)
                Wload5_List.Add(M5 / _EffWindArea * 0.020885547201336674)
                ' Pressure times the area per unit length in feet gives the uniform member load
                ' sent to the FEA model.
                Dim L As Object = _WindPress * (EffWindArea(i) * PublicUnits.Unit.Length.Ft_m_3places.English_Per_Metric)
                ' Index i is taken to match FEA member i, so members must be in the same order as
                ' RisElems.
                Dim MemNum As Integer = FEA.Members.Item(i).Num
                ' Metric pressure times area per unit length times element height, times 1000,
                ' gives the element's total wind force for the report.
                Dim MemLoad As Double = Wload_Units_List("METRIC")(i) * EffWindArea(i) * H_list(i) * 1000
                TotLoad_List.Add(MemLoad)
                WindLoads.AddMembUni_lb_per_ft("Wind Load Uniform", MemNum, L, "Wind")
            Else
                WindPress.Add(0)
                Wload5_List.Add(0)
            End If
        Next

        ' Each display list gets an empty final row, and TotLoad_List gets the sum of the element
        ' forces as its total row.
        Z1_List.Add("")
        Kz_List.Add("")
        Vz_List.Add("")
        Wm_List.Add("")
        Wg_List.Add("")
        EffWindArea.Add("")
        W_List.Add("")
        Wm5_list.Add("")
        Wg5_list.Add("")
        TotLoad_List.Add(TotLoad_List.Sum)
    End Sub


#Region "Reporting"
    ''' <summary>
    ''' Riser, FEA and DynMode are set before Wind_Pressures because Initialize reads Riser.RisElems
    ''' and the dynamic factors read FEA.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, Lined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        Dim Coll As New ClsOutput_Collection
        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode
        Wind_Pressures(FEA)
        Dim Kz As String = Html.Subscript("K", "z")
        Dim Rho_a As New Parameter(Html.Subscript("ρ", "a"), "Air Density", AirDens(), "METRIC", PublicUnits.Unit.Density.Pcf_kcm_4places)
        Dim ZB As New Parameter(Html.Subscript("z", "b"), $"Stack Base Elev above Grade (for {Kz} adjustment)", GlobalVars.RefElevs.Base_Dist, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Dim ZE As New Parameter(Html.Subscript("z", "e"), $"Stack Enclosed below this Elevation", GlobalVars.RefElevs.Encl_Elev, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        With Coll
            .AddBlank()
            .AddHdr(0, "Wind Pressures per CICIND 2010", "CICIND 2010 Wind Loadings", "Pressures calculated based upon lowest natural frequency", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            .AddBlank()
            .Add({Vb, H, Davg(), Tavg(), F1()})
            .AddBlank()
            .Add({Vtop(), Bs(), Ba(), Btot()})
            .AddBlank()
            .Add({ZB, ZE, Kt})
            .AddBlank()
            .Add(CategoryUI)
            .Add({A, B, C, Beta, Zo, Zmin})
            .AddBlank()
            .Add({Zs(), L(Zs()), Fl(), Nd(), Nh(), Rd(), Rh(), Sl(), BB(), RR(), Rho_a, VT(), G, Gust})
            .AddBlank()
            .Add({Ki(), Ka(), Re(H, Davg()), PublicConst.Blank()})
        End With

        ' These parameters carry only names and formula text. They serve as column headers and
        ' table notes, while the numbers come from the lists filled by Wind_Pressures.
        Dim Z As New Parameter("z", $"Elevation above grade: z + {ZB}")
        Dim Kz_ As Parameter = K(Z)
        Dim Vz As New Parameter(Html.Subscript("V", "z"), $"10 Min mean design wind speed @ Elev {Z}:  {Kz_}•{Kt}•{Vb}")
        Dim Aw As New Parameter(Html.Subscript("A", "w"), $"Total effective wind area, refer to 'Wind Area Summary' for details.  Area includes shape factors and units are Area per Unit Length. ")
        Dim Wm As New Parameter(Html.Subscript("W", "m"), $"10 Min mean wind load per unit height: 0.5•{Rho_a}•{V(Z).Superscript("2")}•{Aw} [Eqn 7.6]")
        Dim Wg As New Parameter(Html.Subscript("W", "g"), $"Wind Gust: (3*({G}-1)/{H})*(z/{H})*∫{Html.Subscript("", "0")}{Html.Superscript("", "h")} [{Wm}•z dz] [Eqn 7.13]")
        Dim W As New Parameter("W", $"Design wind load per unit height: {Wm} + {Wg}   [Eqn 7.5]")
        Dim Pe As New Parameter(Html.Subscript("P", "e"), $"Equiv Press (Used elsewhere in analysis):  {W}/{Aw}")

        With New Reports.Add.ClsTableData(Me, 1, "Wind Loading Summary", Nothing, "", True, True, True)
            ' Elevation and force each appear twice, once per unit system, all from metric source
            ' lists.
            .Cols.AddCol(Z.Parameter, "", PublicUnits.Unit.Elevation.Places3, 2, 1, Z1_List, "METRIC", "METRIC")
            .Cols.AddCol(Z.Parameter, "", PublicUnits.Unit.Elevation.Places3, 2, 1, Z1_List, "METRIC", "ENGLISH")
            .Cols.AddCol(Kz_.Parameter, "", PublicUnits.Unit.None.Places3, 2, 1, Kz_List, "METRIC", "METRIC")
            .Cols.AddCol(Vz.Parameter, "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, Vz_List, "METRIC", "METRIC")
            .Cols.AddCol(Aw.Parameter, "", PublicUnits.Unit.WindArea, 2, 1, EffWindArea, "METRIC", "METRIC")
            .Cols.AddCol(Wm.Parameter, "", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, Wm_List, "METRIC", "METRIC")
            .Cols.AddCol(Wg.Parameter, "", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, Wg_List, "METRIC", "METRIC")
            .Cols.AddCol(W.Parameter, "", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, W_List, "METRIC", "METRIC")
            .Cols.AddDouble(Pe.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Wload_Units_List("METRIC"), "METRIC", "METRIC")
            .Cols.AddDouble("Force", "", PublicUnits.Unit.Force.Lb_N, TotLoad_List, "METRIC", "ENGLISH")
            .Cols.AddDouble("Force", "", PublicUnits.Unit.Force.Lb_N, TotLoad_List, "METRIC", "METRIC")
            .Notes.Add({Z, Kz_, Vz, Aw, Wm, Wg, W, Pe})
            Coll.Add(.Output(Nothing, True))
        End With

        Return Coll
    End Function

    ''' <summary>
    ''' Mean speed at the stack top, V(h).
    ''' </summary>
    Private Function Vtop() As Parameter
        Return New Parameter(Html.Subscript("V", "top"), $"Velocity at top of Chimney/Stack: {K(H)}•{Vb}•{Kt}", V(H), "METRIC", PublicUnits.Unit.Velocity.Mph_mPers)
    End Function

    ''' <summary>
    ''' Structural damping from DampCriteria for the current mode number.
    ''' </summary>
    Private Function Bs() As Parameter
        Return New Parameter(Html.Subscript("ξ", "s"), "Structural Damping Ratio [Table 7.5]", DampCriteria.Calc_Bs(DynMode.ModeNum, Nothing, "ENGLISH"), "NONE", PublicUnits.Unit.None.Places4)
    End Function

    ''' <summary>
    ''' T is turned from mm into m. Example Vtop = 40 m/s, f1 = 0.5 Hz, T = 10 mm: 1.08E−4/0.005 ≈
    ''' 0.0216.
    ''' </summary>
    Private Function Ba() As Parameter
        Return New Parameter(Html.Subscript("ξ", "a"), $"Aerodynamic Damping Ratio: {Html.Superscript("2.7x10", "-6")}•{Vtop()}/({F1()}•{Tavg()}/1000) [Eqn 7.51]", 0.0000027 * Vtop() / (F1() * Tavg() / 1000), PublicUnits.Unit.None.Places4, "ENGLISH")
    End Function

    Private Function Btot() As Parameter
        Return New Parameter("ξ", $"Total Along Wind Damping Ratio ({Ba()} + {Bs()})", Ba() + Bs(), "NONE", PublicUnits.Unit.None.Places4)
    End Function
#End Region

    ''' <summary>
    ''' Builds a fresh list from WindPress. Values are returned as stored when UnitsGlobal is
    ''' "ENGLISH" in any letter case, and converted to metric otherwise.
    ''' </summary>
    Private Function Wload_Units_List(UnitsGlobal As String) As List(Of Double)
        'set up the appropriate units;
        Dim _Wload_Units As New List(Of Double)
        For i = 0 To WindPress.Count - 1
            If UCase(UnitsGlobal) = "ENGLISH" Then
                _Wload_Units.Add(WindPress(i))
            Else
                _Wload_Units.Add(WindPress(i) * PublicUnits.Unit.WindPress.Psf_KPa.Metric_Per_English)
            End If
        Next
        Return _Wload_Units
    End Function

    ''' <summary>
    ''' Reference height of 5/6 of h, in metres.
    ''' </summary>
    Public Function Calc_Zcr() As Double   'GOOD
        Return 0.8333333333333334 * H
    End Function

    ''' <summary>
    ''' Inverts V = K·Vb·Kt at that height to recover a basic speed from a design speed, with K
    ''' including the base distance. Example V = 40, K = 1.2, Kt = 1: about 33.3.
    ''' </summary>
    Public Function Calc_Vb(V As Double) As Double   'GOOD
        Return V / (K(Calc_Zcr()) * Kt.Places3)
    End Function

End Class
