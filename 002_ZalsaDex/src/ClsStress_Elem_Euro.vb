' Checks a riser element for shell buckling, turning its English-unit geometry and material data
' into metric values and combining them with the stored loads into unity ratios. The slenderness W
' = L/√(R·T) picks among short, medium and long formulas for the axial, circumferential and
' torsional critical stresses. Each critical stress gives a relative slenderness, which X maps
' through plastic, transition and elastic ranges to a reduction factor, then to characteristic
' strengths and to design strengths divided by Gama_M1. Nothing is cached: every property and
' function recomputes from RisElem, Corroded, Hot, Fab_Class and the load fields, so changing a
' field changes all later results. Separately, FyReduction, FypReduction and EReduction
' interpolate temperature reduction factors against a 13-point table converted to °F, using
' stainless rows for the grades in StainlessSteelList.
Imports MathNet.Numerics
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Media.Animation

<Serializable()> Public Class ClsStress_Elem_Euro : Inherits ClsStress_Base
    Public Property ElBot As Double
    Public Property LoadNum As Integer
    ''' <summary>
    ''' Defaults to an element built from the global stack's riser; the null-conditional passes
    ''' Nothing when StackSys is Nothing. The parameterless constructor keeps this default until
    ''' Clone or a caller overwrites it.
    ''' </summary>
    Private Property RisElem As ClsRisElem = New ClsRisElem(GlobalValretroStack.StackSys?.Riser)
    ''' <summary>
    ''' Selects corroded section values in every RisElem lookup: thickness, area, section modulus
    ''' and both moments of inertia.
    ''' </summary>
    Private Property Corroded As Boolean
    ''' <summary>
    ''' Selects the hot values of E and Fy from RisElem.
    ''' </summary>
    Private Property Hot As Boolean
    Private Property Fab_Class As String

    Private Property Gama_M1 As Double
    Public Property Vertical As Double
    Public Property Moment As Double
    Private Property Torsion As Double
    Public Property Qw_max As Double
    Private Property Qs As Double
    Private Property Case_Axial As Integer
    Private Property Case_Circ As Integer
    ''' <summary>
    ''' Not a constructor parameter, so it stays 0 unless Clone copies another value in.
    ''' </summary>
    Private Property Ps As Double = 0

    Private Property Pg As Double
    ''' <summary>
    ''' These 13 temperatures are the x-axis for every reduction list below; each list must keep 13
    ''' entries in the same order.
    ''' </summary>
    Private ReadOnly TempC As IEnumerable(Of Double) = {20, 100, 200, 300, 400, 500,
                                                      600, 700, 800, 900, 1000, 1100, 1200} '-- [°C]. EN 1993-1-2 Table 3.2.
    Public ReadOnly Property TempF As List(Of Double)
        Get
            ' Converted anew on each read, so the first point, 20 °C, becomes 68 °F.
            Return TempC.Select(Function(x) TemperatureConvert_CtoF(x)).ToList
        End Get

    End Property
    ''' <summary>
    ''' Membership here routes a grade to the stainless tables, matched by exact string. Every name
    ''' must also be a key in FyReducDict and FypReducDict in both constructors, or the dictionary
    ''' lookup throws KeyNotFoundException.
    ''' </summary>
    Private Property StainlessSteelList As IEnumerable(Of String) = {"304 SS", "304L SS", "316 SS", "316L SS", "Class A-2 Stainless"} 'Table C.1
    Private Property FyReducDict As Dictionary(Of String, List(Of Double))
    Private Property FypReducDict As Dictionary(Of String, List(Of Double))

    Private Function ReferenceReduction(ByVal MaterialSpec As String) As String
        ' Cites table C.1 for the listed stainless grades and 3.1 for everything else, matching
        ' the row choice made by the three reduction functions.
        Dim Results = CStr("EN 1993-1-2 " & Ref.Tbl &
                (If(StainlessSteelList.Contains(MaterialSpec), "C.1", "3.1")))
        Return Results
    End Function
    Public Function FyReduction(TemperatureF As Double, ByVal MaterialSpec As String) As Parameter
        '   -----------------------------------CARBON STEELS---------------------------------------------
        Dim Fy As List(Of Double) = {1.0, 1.0, 1.0, 1.0, 1.0, 0.78, 0.47, 0.23, 0.11, 0.06, 0.04, 0.02, 0.0}.ToListOfDouble '-- Table 3.1
        ' Stainless grades take their own row from the dictionary; any other spec, including
        ' Nothing, gets the carbon steel row.
        Dim FyList As List(Of Double) = If(StainlessSteelList.Contains(MaterialSpec), FyReducDict(MaterialSpec), Fy)
        ' Example: 932 °F is the 500 °C point, where the carbon row gives 0.78.
        Dim Result = New Parameter(TempF.Interpolate_List(FyList, TemperatureF, False),
                                   Html.Subscript("k", "yθ"),
                                   String.Format("Yield Reduction Factor {0}",
                                            Html.Subscript(ReferenceReduction(MaterialSpec))),
                                   PublicUnits.Unit.None.Places3)
        Return Result
    End Function
    Public Function FypReduction(TemperatureF As Double, ByVal MaterialSpec As String) As Parameter
        '   -----------------------------------CARBON STEELS---------------------------------------------
        Dim Fyp As List(Of Double) = {1.0, 1.0, 0.807, 0.613, 0.42, 0.36, 0.18, 0.075, 0.05, 0.0375, 0.025, 0.0125, 0.0}.ToListOfDouble '-- Table 3.1
        ' Same routing as FyReduction, but with the proportional-limit rows.
        Dim FypList As List(Of Double) = If(StainlessSteelList.Contains(MaterialSpec), FypReducDict(MaterialSpec), Fyp)
        Dim Result = New Parameter(TempF.Interpolate_List(FypList, TemperatureF, False),
                                   Html.Subscript("k", "pθ"),
                                   String.Format("Proportional Yield Reduction Factor {0}",
                                            Html.Subscript(ReferenceReduction(MaterialSpec))),
                                   PublicUnits.Unit.None.Places3)
        Return Result
    End Function
    Public Function EReduction(TemperatureF As Double, ByVal MaterialSpec As String) As Parameter
        Dim E As List(Of Double) = {1.0, 1.0, 0.9, 0.8, 0.7, 0.6, 0.31, 0.13, 0.09, 0.0675, 0.045, 0.0225, 0.0}.ToListOfDouble '-- Table 3.1
        ' All stainless grades share this one modulus row, while their yield rows differ by grade.
        Dim E_SS As List(Of Double) = {1.0, 0.96, 0.92, 0.88, 0.84, 0.8, 0.76, 0.71, 0.63, 0.45, 0.2, 0.1, 0.0}.ToListOfDouble  '-- Table C.1
        Dim EList As List(Of Double) = If(StainlessSteelList.Contains(MaterialSpec), E_SS, E)
        Dim Result = New Parameter(TempF.Interpolate_List(EList, TemperatureF, False),
                                   Html.Subscript("k", "Eθ"),
                                   String.Format("Modulus of Elasticity Reduction Fac {0}",
                                            Html.Subscript(ReferenceReduction(MaterialSpec))),
                                   PublicUnits.Unit.None.Places3)
        Return Result
    End Function
    ''' <summary>
    ''' Fills only the stainless dictionaries. Clone relies on this constructor and then sets the
    ''' fields.
    ''' </summary>
    Public Sub New()
        FyReducDict = New Dictionary(Of String, List(Of Double))
        FyReducDict.Add("304 SS", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)
        FyReducDict.Add("304L SS", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)
        FyReducDict.Add("316 SS", {1.0, 0.88, 0.76, 0.71, 0.66, 0.63, 0.61, 0.51, 0.4, 0.19, 0.1, 0.05, 0.0}.ToListOfDouble)
        FyReducDict.Add("316L SS", {1.0, 0.88, 0.76, 0.71, 0.66, 0.63, 0.61, 0.51, 0.4, 0.19, 0.1, 0.05, 0.0}.ToListOfDouble)
        FyReducDict.Add("Class A-2 Stainless", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)

        FypReducDict = New Dictionary(Of String, List(Of Double))
        FypReducDict.Add("304 SS", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
        FypReducDict.Add("304L SS", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
        FypReducDict.Add("316 SS", {1.0, 0.93, 0.87, 0.84, 0.83, 0.79, 0.72, 0.55, 0.34, 0.18, 0.09, 0.04, 0.0}.ToListOfDouble)
        FypReducDict.Add("316L SS", {1.0, 0.93, 0.87, 0.84, 0.83, 0.79, 0.72, 0.55, 0.34, 0.18, 0.09, 0.04, 0.0}.ToListOfDouble)
        FypReducDict.Add("Class A-2 Stainless", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
    End Sub
    Public Sub New(ByVal _ElBot As Double, ByVal _LoadNum As Integer,
                   ByVal _RisElem As ClsRisElem, ByVal _Corroded As Boolean,
                   ByVal _Hot As Boolean, ByVal _Fab_Class As String,
                   ByVal _Gama_M1 As Double, ByVal _Vertical As Double,
                   ByVal _Moment As Double, ByVal _Torsion As Double,
                   ByVal _qw_max As Double, ByVal _qs As Double, ByVal _pg As Double,
                   ByVal _Case_Axial As Integer, ByVal _Case_Circ As Integer)

        ' Builds the same dictionaries as the parameterless constructor, which it does not call,
        ' so a table change must be made in both places.
        FyReducDict = New Dictionary(Of String, List(Of Double))
        FyReducDict.Add("304 SS", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)
        FyReducDict.Add("304L SS", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)
        FyReducDict.Add("316 SS", {1.0, 0.88, 0.76, 0.71, 0.66, 0.63, 0.61, 0.51, 0.4, 0.19, 0.1, 0.05, 0.0}.ToListOfDouble)
        FyReducDict.Add("316L SS", {1.0, 0.88, 0.76, 0.71, 0.66, 0.63, 0.61, 0.51, 0.4, 0.19, 0.1, 0.05, 0.0}.ToListOfDouble)
        FyReducDict.Add("Class A-2 Stainless", {1.0, 0.82, 0.68, 0.64, 0.6, 0.54, 0.49, 0.4, 0.27, 0.14, 0.06, 0.03, 0.0}.ToListOfDouble)

        FypReducDict = New Dictionary(Of String, List(Of Double))
        FypReducDict.Add("304 SS", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
        FypReducDict.Add("304L SS", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
        FypReducDict.Add("316 SS", {1.0, 0.93, 0.87, 0.84, 0.83, 0.79, 0.72, 0.55, 0.34, 0.18, 0.09, 0.04, 0.0}.ToListOfDouble)
        FypReducDict.Add("316L SS", {1.0, 0.93, 0.87, 0.84, 0.83, 0.79, 0.72, 0.55, 0.34, 0.18, 0.09, 0.04, 0.0}.ToListOfDouble)
        FypReducDict.Add("Class A-2 Stainless", {1.0, 0.87, 0.77, 0.73, 0.72, 0.67, 0.58, 0.43, 0.27, 0.15, 0.07, 0.03, 0.0}.ToListOfDouble)
        Me.ElBot = _ElBot
        Me.LoadNum = _LoadNum
        Me.RisElem = _RisElem
        Me.Corroded = _Corroded

        Me.Hot = _Hot
        Me.Fab_Class = _Fab_Class
        Me.Gama_M1 = _Gama_M1
        Me.Vertical = _Vertical
        Me.Moment = _Moment

        Me.Torsion = _Torsion
        Me.Qw_max = _qw_max
        Me.Qs = _qs
        Me.Pg = _pg
        Me.Case_Axial = _Case_Axial
        Me.Case_Circ = _Case_Circ
    End Sub
    Public Function Clone() As ClsStress_Elem_Euro
        ' The object initializer runs the parameterless constructor first, so the copy gets fresh
        ' dictionaries. Ps is copied even though no constructor sets it.
        Dim NewStack = New ClsStress_Elem_Euro With {
            .ElBot = Me.ElBot,
            .LoadNum = Me.LoadNum,
            .RisElem = Me.RisElem,
            .Corroded = Me.Corroded,
            .Hot = Me.Hot,
            .Fab_Class = Me.Fab_Class,
            .Gama_M1 = Me.Gama_M1,
            .Vertical = Me.Vertical,
            .Moment = Me.Moment,
            .Torsion = Me.Torsion,
            .Qw_max = Me.Qw_max,
            .Qs = Me.Qs,
            .Ps = Me.Ps,
            .Pg = Me.Pg,
            .Case_Axial = Me.Case_Axial,
            .Case_Circ = Me.Case_Circ
        }
        Return NewStack
    End Function

    Private ReadOnly Property D As Double '--Outside Diameter [m]
        Get
            ' OD is in feet and is converted with the feet-to-metre factor.
            Return RisElem.OD * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
        End Get
    End Property
    Private ReadOnly Property T As Double '--Thickness [m]
        Get
            ' Thickness arrives in inches, so it is divided by 12 before the feet-to-metre factor.
            Return RisElem.Thick(Me.Corroded) / 12 * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
        End Get
    End Property
    Public ReadOnly Property L As Double '-- Length of Cylindrical [m]
        Get
            ' Lsr is in feet, converted like D.
            Return RisElem.Lsr * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
        End Get
    End Property

    Private ReadOnly Property E As Double '--Modulus of Elasticity [Pa N/m²]
        Get
            ' Hot picks the hot modulus; RisElem supplies it in ksi.
            Dim KSI As Double = RisElem.E(Hot)
            E = KSI * PublicUnits.Unit.Stress.Ksi_Mpa.Places2.Metric_Per_English * 1000
            Return E
        End Get
    End Property
    Public ReadOnly Property Fyk As Double '--Minimum Yield Strength [Pa N/m²]
        Get
            Dim Fy As Double = RisElem.Fy(Hot) '--User entered value by basepoint
            Fy = Fy * PublicUnits.Unit.Stress.Psi_KPa.Metric_Per_English * 1000
            Return Fy
        End Get
    End Property
    Public ReadOnly Property Q As Double '--Fabrication Tolerance Correction Fac at 10.4.2
        Get
            ' Only exact "A" and "B" get their own values; any other value, including Nothing,
            ' falls to 16. Q sets the imperfection Dwk.
            Select Case Fab_Class
                Case Is = "A"
                    Return 40
                Case Is = "B"
                    Return 25
                Case Else
                    Return 16
            End Select
        End Get
    End Property
    Public ReadOnly Property Aq As Double '--Fabrication Tolerance Correction Fac at 10.4.2
        Get
            ' Same class table as At; Aq feeds Xq and Lpq.
            Select Case Fab_Class
                Case Is = "A"
                    Return 0.75
                Case Is = "B"
                    Return 0.65
                Case Else
                    Return 0.5
            End Select
        End Get
    End Property
    Private ReadOnly Property At As Double '--Fabrication Tolerance Correction Fac at 10.4.2
        Get
            ' Same class table as Aq; At feeds Xt and Lpt.
            Select Case Fab_Class
                Case Is = "A"
                    Return 0.75
                Case Is = "B"
                    Return 0.65
                Case Else
                    Return 0.5
            End Select
        End Get
    End Property
    Private ReadOnly Property R As Double '--Mean Radius [m]
        Get
            Return D / 2
        End Get
    End Property
    Public ReadOnly Property W As Double '--Geometric Parameter L/sqrt(R*T)
        Get
            ' Example: L 3 m, R 0.25 m and T 0.02 m give √0.005 ≈ 0.0707 and W ≈ 42.4, with R/T
            ' 12.5.
            W = L / ((R * T) ^ 0.5)
            Return W
        End Get
    End Property
    Public Function Cxb() As Double '--Boundary Conditions for Axial Compression
        ' Case 3 and any unknown case both give 1.
        Select Case Case_Axial
            Case = 1
                Return 6
            Case = 2
                Return 3
            Case = 3
                Return 1
            Case Else
                Return 1
        End Select
    End Function
    Public Function Cq() As Double '--Boundary Conditions for Internal Pressure
        ' Case 5 and any unknown case give 0. With Cq 0, W/Cq in SS_qRcr is infinite, so the
        ' long-shell branch is taken.
        Select Case Case_Circ
            Case 1
                Return 1.5
            Case 2
                Return 1.25
            Case 3
                Return 1
            Case 4
                Return 0.6
            Case 5
                Return 0
            Case Else
                Return 0
        End Select
    End Function
    Public Function Cqs() As Double '--Boundary conditions for Pure Shear for internal pressure
        Select Case Case_Circ
            Case 1
                ' Example: case 3 with W 42.4 gives 1 + 3/157 ≈ 1.02.
                Return 1.5 + 10 / W ^ 2 - 5 / W ^ 3
            Case 2
                Return 1.25 + 8 / W ^ 2 - 4 / W ^ 3
            Case 3
                Return 1 + 3 / W ^ 1.35
            Case 4
                Return 0.6 + 1 / W ^ 2 - 0.3 / W ^ 3
            Case 5
                Return 0
            Case Else
                Return 0
        End Select
    End Function

    Private Function A() As Double '--Corroded Area of Pipe
        ' Square inches divided by 144 give square feet, and the factor turns those into square
        ' metres.
        Return RisElem.Area(Corroded) / 144 * 0.09290364960099999
    End Function
    Public Function S() As Double '-- Section Modulus of Beam with elastic section [m³]
        ' Cubic inches divided by 1728 give cubic feet, then cubic metres.
        Return RisElem.SecMod(Corroded) / 1728 * 0.0283171253020344
    End Function
    Public Function I() As Double '-- Moment of Inertia of Beam Section [m^4]
        ' Inches⁴ divided by 20736 give feet⁴, then metres⁴.
        Return RisElem.MomOfInertia(Corroded) / 20736 * 0.008631088109185387
    End Function
    Public Function F_xEM() As Double '--axial stress due to bending [Pa N/m²]
        ' Recomputes the same value as S() instead of calling it.
        Dim S As Double = RisElem.SecMod(Corroded) / 1728 * 0.0283171253020344
        Dim M As Double = Moment
        F_xEM = M / S
        F_xEM = F_xEM '--[KPa][N/m²]
        Return F_xEM
    End Function
    Public Function F_xEN() As Double '--axial stress due to normal loads in addition to wind and seismic [Pa N/m²]
        Dim Area As Double = RisElem.Area(Corroded) / 144 * 0.09290364960099999
        Dim Nb As Double = Me.Vertical
        F_xEN = Nb / Area
        Return F_xEN
    End Function
    Public Function F_xEd() As Double '--Axial Stress due to bending and normal forces.(E.2)
        ' Bending and normal stresses are added with their signs, so a moment of opposite sign to
        ' the vertical load lowers the total.
        F_xEd = F_xEN() + F_xEM()
        Return F_xEd
    End Function
    ''' <summary>
    ''' Three ranges of W: up to 1.7 is short, above 0.5·R/T is long, and anything between is medium
    ''' with Cx 1. The short test runs first, so it wins when both hold. Example: W 42.4, R/T 12.5
    ''' and Cxb 6 give 42.4 &gt; 6.25, and the multiplier 1 + 0.033·(1 − 6.78) ≈ 0.81 clears the 0.6
    ''' floor.
    ''' </summary>
    Public Function Cx() As Double '--Reduction Factor for Radius to thickness ratios
        '--Compression(80/5)

        If W <= 1.7 Then
            Cx = 1.36 - 1.83 / W + 2.07 / W ^ 2
        ElseIf W > 0.5 * R / T Then
            Dim Cxb As Double = Me.Cxb() '--Axial Compression Parameter
            Dim Cxb_Multiplier = 1 + 0.2 / Cxb * (1 - 2 * W * T / R)
            Cx = Math.Max(Cxb_Multiplier, 0.6)
            ' For R/T ≤ 150, W ≤ 6·R/T and E/Fyk from 500 to 1000, the bending share replaces the
            ' long-shell value. Pure bending gives 1.0 and pure normal load gives 0.6; the 0.6
            ' floor above does not apply to this result.
            If R / T <= 150 And W <= 6 * R / T Then
                If E / Fyk >= 500 And E / Fyk <= 1000 Then
                    Cx = 0.6 + 0.4 * F_xEM() / F_xEd()
                End If
            End If
        Else
            Cx = 1

        End If
        Return Cx
    End Function
    Public Function SS_xRcr() As Double '--Nominal Axial Critical Buckling Strenght [Pa N/m²]
        ' Depends on Cx, so the W range and the load mix feed into every axial result downstream.
        SS_xRcr = 0.605 * Me.E * Me.Cx * Me.T / Me.R
        Return SS_xRcr
    End Function
    Public Function Dwk() As Double '--Maximum Allowable Imperfection. E.4.2
        ' Example: class A (Q 40) with R·T 0.005 gives 0.0707/40 ≈ 0.00177 m, so Dwk/T ≈ 0.088 for
        ' T 0.02 m.
        Dwk = 1 / Me.Q * (Me.R * Me.T) ^ 0.5
        Return Dwk
    End Function
    Public Function Ax() As Double '--Empirical Reduction Factor for Diameter to thickness ratio(E.8.1.1)
        ' With Dwk/T 0.088 this gives 1/(1 + 2.2·0.118) ≈ 0.794, then 0.659 after the 0.83 factor.
        Ax = 1 / (1 + 2.2 * (Me.Dwk / Me.T) ^ 0.88)
        Ax = 0.83 * Ax
        Return Ax
    End Function
    Private Function B() As Double '--Empirical Parameter Axial Compression
        ' With Dwk/T 0.088, B ≈ 1 − 0.95/1.106 ≈ 0.141.
        B = 1 - 0.95 / (1 + 1.2 * (Me.Dwk / Me.T))
        Return B
    End Function
    Private Function N() As Double '--Empirical Parameter Axial Compression
        ' With Dwk/T 0.088, N ≈ 5.4/1.41 ≈ 3.84; it becomes the exponent Eta in X for axial
        ' stress.
        N = 5.4 / (1 + 4.6 * (Me.Dwk / Me.T))
        Return N
    End Function
    Public Function Lxo() As Double '--Limit of Relative Slenderness used for elastic buckling of DNV-OS-F101
        ' The base limit is 0.2. It is raised by the bending share under the same conditions as
        ' the Cx override, up to 0.3 for pure bending.
        Lxo = 0.2
        If R / T <= 150 And W <= 6 * R / T Then
            If E / Fyk >= 500 And E / Fyk <= 1000 Then
                Lxo = 0.2 + 0.1 * F_xEM() / F_xEd()

            End If
        End If
        Return Lxo
    End Function
    Public Function Check_Meridional_Buckling() As Boolean
        ' Depends only on geometry and material, not on loads; the two other checks below follow
        ' the same pattern.
        Return Me.R / T >= 0.03 * E / Fyk
    End Function
    Public Function SS_qRcr() As Double '--Nominal Net Pressure Critical Buckling Strength [Pa N/m²]
        ' W/Cq picks the range. From 20 to 1.63·R/T is medium and uses Cq, below 20 is short and
        ' uses the W-dependent Cqs, and anything above takes the long-shell formula.
        If (20 <= W / Cq) And (W / Cq <= 1.63 * R / T) Then
            Return 0.92 * E * (Cq() / W) * (T / R)
        ElseIf W / Cq() < 20 Then
            Return 0.92 * E * ((Cqs) / W) * (T / R)
        Else
            ' Inside this branch, the locals A and B hide the methods A() and B().
            Dim A = E * (T / R) ^ 2
            Cqs()
            ' Example: with Cq 0 the power term vanishes and B is 0.275, so the result is
            ' 0.275·E·(T/R)².
            Dim B As Double = 0.275 + 2.03 * ((Cq()) / W * (R / T)) ^ 4
            Return A * B
        End If
    End Function
    Public Function Lqo() As Double '--Limit of Relative slenderness ratio for Pressure loads
        Return 0.4
    End Function
    Public Function Check_Circ_Buckling() As Boolean '--Table 10.2
        Return R / T > (0.23 * (E / Fyk) ^ 0.5)
    End Function
    ''' <summary>
    ''' Clamped to 0.65–1.0. Example: Cq 1, ω 42.4 and R/T 50 give 0.46 · (1 + 0.1 · √1.18) ≈ 0.51,
    ''' which the clamp raises to 0.65.
    ''' </summary>
    Public Function Kw() As Double '--Buckling length Factor for Internal Pressure (Cl 10.4.4.3)
        Kw = 0.46 * (1 + 0.1 * (Me.Cq / Me.W * (Me.R / Me.T)) ^ 0.5)
        If Kw < 0.65 Then
            Kw = 0.65
        ElseIf Kw > 1 Then
            Kw = 1
        End If
        Return Kw
    End Function
    Public Function Qeq() As Double '--Equivalent Pressure Load for Internal Pressure 10.4.4.3
        ' Uses the clamped Kw, so Qeq lies between 0.65 and 1.0 times Qw_max.
        Return Me.Kw * Me.Qw_max
    End Function
    Public Function F_qEd() As Double '-- Design hoop stress due to equivalent load [Pa N/m²]
        Qeq()
        ' Qs is added without the Kw reduction that Qw_max gets.
        F_qEd = (Me.Qeq + Me.Qs) * (Me.R / Me.T) * 1000
        Return F_qEd
    End Function
    Private Function Lto() As Double '--Limit of Relative slendness ratio for Shear Loads
        Return 0.4
    End Function
    Private Function Ct() As Double '--Boundary Conditions for torsional moa onstant section
        ' Same three-range pattern as SS_qRcr. Medium W from 10 to 8.7·R/T gives 1. Short W below
        ' 10 rises with 1/W³, so W 5 gives √1.336 ≈ 1.156. Long W gives (1/3)·√(W·T/R).
        If (10 <= W) And (W <= 8.7 * R / T) Then
            Return 1
        ElseIf W < 10 Then
            Return (1 + (42 / W ^ 3)) ^ 0.5
        Else
            Ct = 1 / 3 * (W * T / R) ^ 0.5
            Return Ct
        End If
    End Function
    Private Function TT_xqRcr() As Double '--Critical Buckling Stress torsional shear stress
        ' The √(1/W) factor gives a longer shell a lower critical shear stress.
        TT_xqRcr = 0.75 * Me.E * (Me.Ct) * (1 / Me.W) ^ 0.5 * (Me.T / Me.R)
        Return TT_xqRcr
    End Function
    Public Function Check_Shear_Buckling() As Boolean
        Return R / T > (0.16 * (E / Fyk) ^ 0.67)
    End Function
    Private Function Psb() As Double
        Return Ps / SS_xRcr() * (R / T)
    End Function
    Public Function Axpe() As Double '--Empirical design reduction factor for discrete ring stiffeners 10.4.3
        ' Blends Ax toward 1 as Psb grows; with Ps at 0, Psb is 0 and the result equals Ax.
        Return Ax() + (1 - Ax()) * (Psb() / (Psb() + 0.3 / Ax() ^ 0.5))
    End Function
    ''' <summary>
    ''' Pg is scaled by R/T and divided by the critical axial stress; Axpp combines it with Lxo.
    ''' </summary>
    Private Function Pgb() As Double
        Return Pg / Me.SS_xRcr * (Me.R / Me.T)
    End Function
    Public Function Axpp() As Double '--Empirical Design reduction factor for plate boundaries

        ' Example: R/T 12.5 gives Ep 0.03125.
        Dim Ep As Double = 0.0025 * (R / T)

        Return (1 - ((Pgb() / Lxo() ^ 2) ^ 2)) * (1 - 1 / (1.12 + SS_xRcr() ^ 1.5)) *
                (SS_xRcr() ^ 2 + (1.21 * Lxo() ^ 2) / (Ep * (Ep + 1)))
    End Function
    Private Function F_xqEd() As Double '-- Design Shear stress due to shear load and torque [Pa N/m²]
        ' The polar moment is converted from inches⁴ as in I(), and the stress is the torque times
        ' the radius over it.
        Dim I As Double = RisElem.PolarMomofInertia(Corroded) / 20736 * 0.008631088109185387
        F_xqEd = Torsion * R / I
        Return F_xqEd
    End Function
    Private Function Lp(Alpha As Double, B As Double) As Double '--Relative slenderness at Elastic Limit Kx used in Alternative Formulation
        ' Example: Aq 0.65 with B 0.6 gives √(0.65/0.4) ≈ 1.275. B equal to 1 makes the
        ' denominator zero and the result infinite.
        Return (Alpha / (1 - B)) ^ 0.5
    End Function
    '--Tables from nominal critical load.
    Private Function Xh() As Parameter
        ' X uses this value in arithmetic, so it acts as 1.0 and the plastic branch returns
        ' exactly 1.
        Dim LowerLimit As New Parameter(1.0, Html.Subscript("χ", "h"), "Hardening Limit [Eqn E.11]", PublicUnits.Unit.None.Places3)
        Return LowerLimit
    End Function
    Private Function X(_L As Double, Lo As Double, Alpha As Double, B As Double, Eta As Double) As Double '--Buckling reduction factor for compressive and shear stresses.
        Dim LowerLimit As Double = Me.Lp(Alpha, B)
        ' Plastic up to Lo, elastic from Lp, and a power-law transition between. At Lp the elastic
        ' branch gives Alpha/Lp² = 1 − B, the same as the end of the transition, so the curve is
        ' continuous.
        If _L <= Lo Then
            Return Xh() - _L / Lo * (Xh() - 1)
        ElseIf _L >= LowerLimit Then
            Return Alpha / _L ^ 2
        Else
            ' Example for Xq: Lo 0.4, Lp 1.275 and L 0.8 give 0.4/0.875 ≈ 0.457 and 1 − 0.6·0.457
            ' ≈ 0.726.
            Return 1 - B * ((_L - Lo) / (LowerLimit - Lo)) ^ Eta
        End If
    End Function
    Public Function Lx() As Double '--Relative Slenderness atio for Meridional Compressive Stress
        ' Square root of yield over the critical stress. Lq follows the same pattern, and Lt uses
        ' the shear yield Fyk/√3.
        Return (Me.Fyk / Me.SS_xRcr) ^ 0.5
    End Function
    Public Function Lq() As Double '-- Relative Slenderness Ratio for Circumferential Stress
        Return (Me.Fyk / Me.SS_qRcr) ^ 0.5
    End Function
    Private Function Lt() As Double '--Relative Slenderness ratio for Shear Stress
        Return (Me.Fyk / Math.Sqrt(3) / Me.TT_xqRcr) ^ 0.5
    End Function
    Public Function Lpx() As Double '--Relative Slenderness at Elastic Limit Kx used in Alternative Formulation
        Return Lp(Ax, B)
    End Function
    Public Function Lpq() As Double '--Relative Slenderness at Elastic Limit Kx used in Alternative Formulation
        Return Lp(Aq, 0.6)
    End Function
    Public Function Lpt() As Double '--Relative Slenderness at Elastic Limit Kx used in Alternative Formulation
        Return Lp(At, 0.6)
    End Function
    Public Function Xx() As Double '--Buckling Reduction Factor for Axial Stress
        ' Axial buckling uses the imperfection-based Ax, B and N and the load-dependent Lxo; Xq
        ' and Xt use fixed 0.6 and 1.0.
        Return X(Lx(), Lxo(), Ax(), B(), N())
    End Function
    Private Function Xt() As Double '--Buckling Reduction Factor for Shear
        Return Me.X(Me.Lt, Me.Lto, At, 0.6, 1.0)
    End Function
    Public Function Xq() As Double '--Buckling Reduction Factor for Circumferential Stress
        Return X(Lq(), Lqo(), Aq, 0.6, 1.0)
    End Function
    Public Function Kx() As Double '--Interaction Factor for Axial Stress
        ' For X from 0 to 1, Kx and Kq range from 1.25 to 2.0, and Kt ranges from 1.75 to 2.0.
        Return 1.25 + 0.75 * Me.Xx
    End Function
    Public Function Kq() As Double '--Interaction Factor for Circumferential Stress
        Return 1.25 + 0.75 * Me.Xq
    End Function
    Private Function Kt() As Double '--Interaction Factor for Shear
        Return 1.75 + 0.25 * Me.Xt
    End Function
    Private Function Ki() As Double '--Interaction Factor
        ' Weights the axial-hoop cross term in Unity_Ratio2.
        Return (Me.Xx * Me.Xq) ^ 2
    End Function
    Public Function SS_xRk() As Double '--Characteristic Buckling Strength
        Return Me.Xx * Me.Fyk
    End Function
    Public Function SS_qRk() As Double '--Characteristic Buckling Strength
        Return Me.Xq * Me.Fyk
    End Function
    Private Function TT_xqRk() As Double '--Characteristic Buckling Strength
        Return Me.Xt * Me.Fyk / Math.Sqrt(3)
    End Function
    Public Function SS_xRd() As Double '--Design Buckling Strength
        ' Gama_M1 is set only through the parameterised constructor or Clone. Left at 0, it makes
        ' the design strengths infinite and the matching ratios 0.
        Return Me.SS_xRk() / Me.Gama_M1
    End Function
    Public Function SS_qRd() As Double '--Design Buckling Strength
        Return Me.SS_qRk() / Me.Gama_M1
    End Function
    Private Function TT_xqRd() As Double '--Design Buckling Strength
        Return Me.TT_xqRk() / Me.Gama_M1
    End Function
    ''' <summary>
    ''' Checks the axial and hoop ratios separately and returns the larger; torsion does not enter
    ''' this method.
    ''' </summary>
    Public Function Unity_Ratio1() As Double '--Unity Ratio Method 1
        Dim Fx As Double = F_xEd()
        Dim B = SS_xRd()
        Dim C = F_qEd()
        Dim Rq = SS_qRd()
        Dim Unity_Ratio As Double = Fx / B
        Dim Unity_Ratio2 As Double = C / Rq
        ' A NaN ratio, such as 0/0 when a stress and its strength are both zero, counts as 0
        ' before the Max.
        If Double.IsNaN(Unity_Ratio) Then
            Unity_Ratio = 0
        End If
        If Double.IsNaN(Unity_Ratio2) Then
            Unity_Ratio2 = 0
        End If
        Unity_Ratio = Math.Max(Unity_Ratio, Unity_Ratio2)
        Return Unity_Ratio
    End Function
    Public Function Unity_Ratio2() As Double '--Unity Ratio Method 2
        ' Interaction sum: axial and hoop terms raised to Kx and Kq, minus the Ki-weighted cross
        ' term, plus the shear term raised to Kt. VB's ^ gives NaN for a negative base with a
        ' fractional exponent, so a negative stress ratio makes the sum NaN, which is reported as
        ' 0 below.
        Dim Unity_Ratio As Double = (F_xEd() / SS_xRd()) ^ Kx() - Ki() * (F_xEd() / SS_xRd()) *
            (F_qEd() / SS_qRd()) +
            (F_qEd() / SS_qRd()) ^ Kq() +
            +(F_xqEd() / TT_xqRd()) ^ Kt()
        If Double.IsNaN(Unity_Ratio) Then
            Unity_Ratio = 0
        End If
        Return Unity_Ratio
    End Function
    Public Function Unity_Ratio() As Double
        ' Each call recomputes both methods from the current fields.
        Return Math.Max(Unity_Ratio1, Unity_Ratio2)
    End Function
    Public Function Nb() As Double
        Return Vertical
    End Function

    Public Function Ncrit() As Double
        ' Critical axial stress times the area in m², corroded or not as Corroded selects.
        Return SS_xRcr() * A()
    End Function
End Class
