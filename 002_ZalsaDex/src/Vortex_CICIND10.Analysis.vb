' Runs a vortex shedding check on a stack, checks it against a tip deflection limit and reports
' the results. Analysis is the entry point. It may first convert the basic wind speed, then runs
' Vortex_Full or Vortex_Reduced once for each stack arrangement and copies each run's output and
' loads onto that arrangement. Kao interpolates a two-way table over reduced velocity and
' turbulence intensity. Vzero scans that curve for the points where it crosses the horizontal line
' from Kao_line, and those crossings set the velocity band that Fat_Nn uses to count fatigue
' cycles. The crossings are cached in _Vzero after the first read.
Imports MathNet.Numerics.LinearAlgebra.[Double]
Imports System.Math
Partial Public Class Vortex_CICIND10
    Inherits VortexBase
    Implements IVortexStandard

    ''' <summary>
    ''' Interpolates in two steps. First it interpolates each Kao_table column along Vr_table to get
    ''' one value per turbulence column. Then it interpolates those values along the first row of
    ''' Iv_table at Iv. Turbulence intensity above 0.4 is clamped to 0.4 before lookup.
    ''' </summary>
    Private Function Kao(ByVal Vr As Double, ByVal Iv As Double) As Double
        If Iv > 0.4 Then Iv = 0.4
        Dim Kao_val As Double
        ' The valid Vr range is taken from rows 0 and 121 of Vr_table. A reduced velocity outside
        ' that range yields 0, not an extrapolated value.
        If Vr < Vr_table(0, 0) Or Vr > Vr_table(121, 0) Then Return 0
        ' Kao_pts is sized by Iv_table columns but filled by Kao_table columns, so both tables
        ' must have the same column count.
        Dim Kao_pts As New DenseMatrix(1, (Iv_table.ColumnCount)) ' array to hold the Kao values for interpolation
        For i = 0 To Kao_table.ColumnCount - 1
            ' The first section that contains Vr wins. A Vr equal to a table row value is
            ' therefore taken from the lower of the two sections.
            For j = 0 To Vr_table.RowCount - 2
                Dim K_pt1 As Double = Vr_table(j, 0)
                Dim K_pt2 As Double = Vr_table(j + 1, 0)
                If Vr >= K_pt1 And Vr <= K_pt2 Then ' found the correct section
                    Dim Kao_1 As Double = Kao_table(j, i)
                    Dim Kao_2 As Double = Kao_table(j + 1, i)
                    Kao_pts(0, i) = Interpolate_LinLin(K_pt1, Vr, K_pt2, Kao_1, Kao_2, True)
                    Exit For
                End If
            Next
        Next

        ' Because of the clamp above, only a negative Iv can reach this early return of 0.
        If Iv < 0.0 Or Iv > 0.4 Then Return 0
        For j = 0 To Iv_table.ColumnCount - 1
            Dim K_pt1 As Double = Iv_table(0, j)
            Dim K_pt2 As Double = Iv_table(0, j + 1)
            If Iv >= K_pt1 And Iv <= K_pt2 Then ' found the correct section
                Dim Kao_1 As Double = Kao_pts(0, j)
                Dim Kao_2 As Double = Kao_pts(0, j + 1)
                Kao_val = Interpolate_LinLin(K_pt1, Iv, K_pt2, Kao_1, Kao_2, True)
                Exit For
            End If
        Next
        ' If no Iv section matched, Kao_val keeps the Double default of 0.
        Return Kao_val
    End Function

#Region "Vzero"
    Private ReadOnly Property Vzero As DenseVector
        Get
            If _Vzero Is Nothing Then
                ' Despite its name, this is the step size of the reduced-velocity scan. The first
                ' interval checked is 0.50 to 0.51.
                Dim Num_Points As Double = 0.01
                Dim K_ao_z As Parameter = Kao_line()
                _Vzero = New DenseVector(3)
                Dim FoundLwr As Boolean = False
                Dim FoundUpr As Boolean = False
                Dim VzeroLwr As Double?
                Dim VzeroUpr As Double?

                ' Scans reduced velocities from 0.5 to 2.0 and checks each small interval for a
                ' crossing of the Kao curve, evaluated at IvTop, with the horizontal line.
                For K_v = 0.5 To 2.0 Step Num_Points
                    ' The scan stops as soon as both crossings have been found.
                    If FoundLwr AndAlso FoundUpr Then Exit For
                    Dim K_1 = K_v
                    Dim K_2 = K_v + Num_Points
                    Dim Kao_1 As Double = Kao(K_1, IvTop)
                    Dim Kao_2 As Double = Kao(K_2, IvTop)
                    ' Lower crossing: the curve rises through K_ao_z. The Kao values are passed as
                    ' the abscissa, so the result is a reduced velocity lying between K_1 and K_2.
                    If Not FoundLwr AndAlso Kao_1 <= K_ao_z AndAlso Kao_2 >= K_ao_z Then
                        VzeroLwr = Interpolate_LinLin(Kao_1, K_ao_z, Kao_2, K_1, K_2, True)
                        FoundLwr = True
                    End If
                    ' Upper crossing: the curve falls through K_ao_z. Only intervals starting at
                    ' 1.0 or above count, so a falling stretch below 1.0 is ignored.
                    If Not FoundUpr AndAlso Kao_1 >= K_ao_z AndAlso K_v >= 1.0 AndAlso Kao_2 <= K_ao_z Then
                        VzeroUpr = Interpolate_LinLin(Kao_1, K_ao_z, Kao_2, K_1, K_2, True)
                        FoundUpr = True
                    End If
                Next
                ' A crossing that was never found is stored as 0. Index 2 of the three-element
                ' vector is never set here.
                _Vzero.Item(0) = If(VzeroLwr, 0.0) 'Nothing-> 0.0
                _Vzero.Item(1) = If(VzeroUpr, 0.0) 'Nothing->0.0
            End If
            Return _Vzero
        End Get
    End Property
    Public Function Vzero_Lwr() As Double
        Return Vzero(0)
    End Function
    Public Function Vzero_Upr() As Double
        Return Vzero(1)
    End Function
#End Region
    Public Function Kao_line() As Parameter
        ' The horizontal line value is Scn/(4πKa_max_n). For example, Scn = 12.566 and Ka_max_n =
        ' 1 give about 1.0.
        Return New Parameter(Html.Subscript("K", "ao_z"), $"Horiz Line on Fig C3.3.4: {Scn}/(4•π•{Ka_max_n})", Scn / (4 * PI * Ka_max_n), PublicUnits.Unit.None.Places2(), "ENGLISH")
    End Function
    Public Function Bs() As Parameter
        ' Takes the damping ratio for the current mode number from DampCriteria. When DampCriteria
        ' is Nothing, it falls back to 0.001.
        Return New Parameter(Html.Subscript("β", "s"), $"Structural Damping Ratio ", If(DampCriteria IsNot Nothing, DampCriteria(DynMode.ModeNum), 0.001), PublicUnits.Unit.None.Places4, "ENGLISH")
    End Function

#Region "Fatigue"
    Private Function Fat_V0() As Double
        ' Reference speed for the fatigue count: 0.2 times the wind speed at the top of the stack.
        Return V(H()) * 0.2
    End Function
    Private Function Fat_V1() As Double
        ' The Vzero crossings are dimensionless reduced velocities. Multiplying them by Vcr turns
        ' them into the lower and upper wind speeds of the shedding band.
        Return Vzero_Lwr() * Vcr
    End Function
    Private Function Fat_V2() As Double
        Return Vzero_Upr() * Vcr
    End Function
    Private Function Fat_Nn() As Double
        Dim V0 = Fat_V0()
        Dim V1 = Fat_V1()
        Dim V2 = Fat_V2()
        ' Cycle count = 31,500,000 × life in years × Fn × [exp(-(V1/V0)²) − exp(-(V2/V0)²)]. If
        ' neither crossing was found, V1 = V2 = 0 and the bracket is 0.
        Dim _Nn = 31500000 * Codes.CurrentFatigue.TyrsLife * Fn * (Exp(-(V1 ^ 2) / (V0 ^ 2)) - Exp(-(V2 ^ 2) / (V0 ^ 2)))
        ' The count is passed through AtLeast with 200 times the life in years. A 50-year life
        ' gives 10,000.
        Return _Nn.AtLeast(200 * Codes.CurrentFatigue.TyrsLife)
    End Function

#End Region
    Public Function D1() As Parameter
        Return New Parameter(Html.Subscript("d", "1"), "Average outside diameter of top one third of stack", D_avg(), PublicUnits.Unit.Length.Ft_m_3places(), "METRIC")
    End Function
    ''' <summary>
    ''' Builds four parallel lists with one row per wind speed: Vb, then Vct only when Full is set,
    ''' then Vtop, Vupr and Vcr. Every row adds to all four lists, so the columns stay the same
    ''' length.
    ''' </summary>
    Private Function Velocity_Table(ByVal Full As Boolean) As ClsOutput_Collection

        Dim Vel_Descriptions As New List(Of Object)
        Dim Vel_FtPers_Imperial As New List(Of Double)
        Dim Vel_FtPers_Metric As New List(Of Double)
        Dim Vel_MiPhr_Imperial As New List(Of Double)
        Vel_Descriptions.Add($"{Html.Subscript("V", "b")}:     Basic Wind speed (10 min mean @ 10 m above grade)")
        ' The value read here is in mph. 22/15 converts mph to ft/s (60 mph = 88 ft/s), and
        ' m_per_ft (0.304801) converts ft/s to m/s.
        Dim ValFps As Double = Wind.Vb.Mph
        Vel_FtPers_Imperial.Add(ValFps * 22 / 15)
        Vel_FtPers_Metric.Add(ValFps * (22 / 15) * PublicUnits.m_per_ft)
        Vel_MiPhr_Imperial.Add(ValFps)
        Dim VelVal As Double
        If Full Then
            Vel_Descriptions.Add($"{Html.Subscript("V", "ct")}:     Speed @ top to produce {Vcr} at {Zcr}: {Vcr}/k(Zcr)")
            ' The later speeds come in metric. English_Per_Metric turns them into mph, and they
            ' are then converted the same way as Vb.
            VelVal = Wind.Calc_Vb(Vcr) * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric
            Vel_FtPers_Imperial.Add(VelVal * 22 / 15)
            Vel_FtPers_Metric.Add(VelVal * (22 / 15) * PublicUnits.m_per_ft)
            Vel_MiPhr_Imperial.Add(VelVal)
        End If

        Vel_Descriptions.Add($"{Html.Subscript("V", "top")}:   Wind Speed at Top of Stack: k(z)•{Html.Subscript("K", "t")}•{Html.Subscript("V", "b")} [Eqn 7.1]")
        VelVal = Wind.V(H) * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric
        Vel_FtPers_Imperial.Add(VelVal * 22 / 15)
        Vel_FtPers_Metric.Add(VelVal * (22 / 15) * PublicUnits.m_per_ft)
        Vel_MiPhr_Imperial.Add(VelVal)

        Vel_Descriptions.Add($"{Html.Subscript("V", "upr")}: Limit to Ignore Vortex Shedding: 1.25•{Html.Subscript("V", "top")} [Eqn 7.27]")
        VelVal = Vlimit * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric
        Vel_FtPers_Imperial.Add(VelVal * 22 / 15)
        Vel_FtPers_Metric.Add(VelVal * (22 / 15) * PublicUnits.m_per_ft)
        Vel_MiPhr_Imperial.Add(VelVal)

        Vel_Descriptions.Add($"{Vcr}:     Critical Wind Speed: {Fn}•{D1()}/{St} [Eqn 7.25]")
        VelVal = Vcr * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric
        Vel_FtPers_Imperial.Add(VelVal * 22 / 15)
        Vel_FtPers_Metric.Add(VelVal * (22 / 15) * PublicUnits.m_per_ft)
        Vel_MiPhr_Imperial.Add(VelVal)
        Dim td As New Reports.Add.ClsTableData(Me, 0, "", "Wind Velocities", "", False, False, True)
        td.Cols.AddCol("Wind Velocity", "", PublicUnits.Unit.String, 0, 0, Vel_Descriptions, "ENGLISH", "ENGLISH")
        ' The two Imperial columns show the same speed in ft/s and in mph. The Metric column shows
        ' m/s.
        td.Cols.AddDouble("Imperial", "", PublicUnits.Unit.Velocity.FtPers_mPers, Vel_FtPers_Imperial, "ENGLISH", "ENGLISH")
        td.Cols.AddDouble("Imperial", "", PublicUnits.Unit.Velocity.Mph_mPers, Vel_MiPhr_Imperial, "ENGLISH", "ENGLISH")
        td.Cols.AddDouble("Metric", "", PublicUnits.Unit.Velocity.FtPers_mPers, Vel_FtPers_Metric, "METRIC", "METRIC")
        Return td.Output(Nothing, True)
    End Function
    Public Function Analysis(ByVal _TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        Dim Op As New ClsOutput_Collection
        TOCLevel = _TOCLevel

        ' When the project wind code is not this one, the basic speed for this code is replaced by
        ' a converted speed in mph. The conversion's own output is written into Op ahead of the
        ' analysis.
        If Codes.Code_Wind <> "Code_Wind_CICIND10" Then
            With Codes.Wind_CICIND10
                .Vb = Units.Velocity.From.MilePerHour(Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_CICIND10.Basis, "ENGLISH", UnitsGlobal, Op, 0, "Vortex Shedding Wind Conversion"))
            End With
        End If


        ' Arrangements are built from the current Arrangement and DynMode. The loop then sets
        ' Arrangement to each one in turn, so Initialize and the analysis run against that
        ' arrangement.
        StackArrangements = New StackArrangementCollection(Arrangement, DynMode)
        Dim InitialArrangement = Arrangement
        For Each Arrange In StackArrangements
            Arrangement = Arrange.Arrangement
            Dim ThisAnalysis As New StackArrangement
            Wind.FEA = FEA
            ' The fatigue and static load collections are shared across passes. They are cleared
            ' here so one arrangement's loads do not add to the next one's.
            FatigueLoads.Clear()
            StaticLoads.Clear()
            Initialize() 'sets these values for this instance
            If Use_Full Then
                ThisAnalysis = Vortex_Full()
            Else
                ThisAnalysis = Vortex_Reduced()
            End If
            With Arrange
                ' Each arrangement keeps its own header and output. It also keeps Clone results of
                ' DynMode and of the load collections, which the next pass clears and refills.
                .Header = ThisAnalysis.Header
                .Output = ThisAnalysis.Output
                .DynMode = DynMode.Clone
                .StaticLoads = StaticLoads.Clone
                .FatigueLoads = FatigueLoads.Clone
                .AlongLoads = AlongLoads.Clone
            End With
        Next
        ' The starting arrangement is restored after the loop and passed in explicitly.
        Arrangement = InitialArrangement
        ' The arrangement output is appended after any wind conversion output already in Op.
        Op.Add(StackArrangementsOutput(InitialArrangement))
        Return Op

    End Function
    Public Function Vortex_Reduced() As StackArrangement
        Dim ThisAnalysis As New StackArrangement
        Dim Op As New ClsOutput_Collection
        Dim F1_val_list As New List(Of Double)
        Dim Fn_tot As Double = 0
        ''Loop over vortex risers, getting Fn, then totaling as needed
        For i = 0 To FEA.RisElems.Count - 1
            Dim elem As ClsRisElem = FEA.RisElems(i)
            Dim Fn_uni As Double = Force_n(i) * PublicUnits.Unit.UniformForce.Lb_ft.English_Per_Metric
            FatigueLoads.AddMembUni_lb_per_ft("Vortex Fatigue Load", elem.MembNum, Fn_uni, "Vortex Fatigue")
            Dim Fn_elem As Double = Fn_uni * FEA.RisElems.RisLen(elem)
            F1_val_list.Add(Fn_elem * PublicUnits.Unit.Force.Lb_N.English_Per_Metric)
            ' Fn_tot stays in pounds because it is passed to Units.Force.From.Pounds when the
            ' results are recorded.
            Fn_tot += Fn_uni * FEA.RisElems.RisLen(elem)
        Next
        F1_val_list.Add(Fn_tot * PublicUnits.Unit.Force.Lb_N.English_Per_Metric)
        ThisAnalysis.Header.AddHdr(TOCLevel, $"Vortex Shedding Analysis {DynMode.Description("")}", $"CICIND 2010 Vortex Shedding Analysis {DynMode.Description("")}", "Ref CICIND 2010 'Model Code for Steel Chimneys' Reduced Formulations per Para 7.2.4", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        ThisAnalysis.Header.AddBlank()
        If UnitsGlobal = "ENGLISH" Then  'most parameters are set as English, so if English show this line here...
            ThisAnalysis.Header.AddLine("Note: This analysis will show mostly metric units to be consistent with the CICIND formulas.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            ThisAnalysis.Header.AddBlank()
        End If
        Op.Add(PublicConst.Blank, H, Fn, F1, D1)
        Op.Add(Velocity_Table(False))
        Op.Add(St, Re, IvTop, Cln, Bv, Mon, AirDens, Integral_Un_Squared, Can, Ka_max_n, Kan, Bs, Scn, Aln, C1n, C2n, Kpn, Syn, PublicConst.Blank, Mred, Acceleration)
        Dim AnalysisPass As String = "FAIL" 'assume failure
        ' VortexAnalysisRequired also writes into Op. When no analysis is needed, results are
        ' recorded with zero deflection and a PASS status, and the deflection table is skipped.
        If Not VortexAnalysisRequired(Op) Then
            ThisAnalysis.Output = Op
            ' D1 and H are in metres, so they are converted to feet for the deflection limit.
            Dim tipDeflMax As Units.Length = Codes.Deflection.MaxTipDefl_Vortex(D1 * PublicUnits.ft_per_m, H * PublicUnits.ft_per_m) 'must be in feet
            DynMode.SetResults(Bs, Units.Length.From.Feet(0.0), tipDeflMax, "PASS", Units.Velocity.From.MeterPerSec(Vcr), Nothing, Nothing, Mred * PublicUnits.Unit.Weight.Lb_Kg.Places0.English_Per_Metric, "PASS")
            Return ThisAnalysis
        End If
        Dim Ymax As Parameter = Yn_max
        Op.AddBlank()
        ' With any lateral support, the reported deflections are labelled as self-supported
        ' values.
        If GlobalValretroStack.StackSys.AnyLateralSupport Then
            Op.AddLine("These values calculated as if the riser was self supported without any lateral restraints:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If
        Op.Add(Ymax)

        Dim z As New Parameter("z", "Elevation above base of stack")
        Dim un As New Parameter(Html.Subscript("u", "n") & "(z)", "Mode Shape for Stack")
        Dim Yn As New Parameter(Html.Subscript("y", "n") & "(z)", $"Estimated deflection of stack: {Kpn}•{Syn}•{un} [Eqn 7.28]")
        Dim MM As New Parameter("m(z)", "Average mass per unit length")
        Dim Fn_z As New Parameter(Html.Subscript("F", "n") & "(z)", "Uniform Force on Stack Element")
        Dim Fn_Tot_z As New Parameter(Html.Subscript("F", "n_tot") & "(z)", "Total Force on Stack Element")
        Dim Fn_Tot_col = Fn_Tot_list
        Dim z_col = Zelevs
        ' Elevation and total force each appear twice, once in metric and once in English display
        ' units.
        With New Reports.Add.ClsTableData(Me, TOCLevel + 1, "Vortex Shedding Loading Calculations", Nothing, "", True, True, True)
            .Cols.AddDouble(z.Parameter, "", PublicUnits.Unit.Elevation.Places3(), z_col, "METRIC", "METRIC")
            .Cols.AddDouble(z.Parameter, "", PublicUnits.Unit.Elevation.Places3(), z_col, "METRIC", "ENGLISH")
            .Cols.AddDouble(un.Parameter, "", PublicUnits.Unit.None.Places3(), Un_list, "NONE", "NONE")
            .Cols.AddDouble(Yn.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places(), Yn_list, "METRIC", "METRIC")
            .Cols.AddDouble(MM.Parameter, "", PublicUnits.Unit.Weight.LbPerFt_KgPerm(), MM_list, "METRIC", "METRIC")
            .Cols.AddCol(Fn_z.Parameter, "", PublicUnits.Unit.UniformForce.Lb_ft(), 2, 1, Fn_list, "METRIC", "METRIC")
            .Cols.AddCol(Fn_Tot_z.Parameter, "", PublicUnits.Unit.Force.Lb_N(), 2, 1, Fn_Tot_col, "METRIC", "ENGLISH")
            .Cols.AddCol(Fn_Tot_z.Parameter, "", PublicUnits.Unit.Force.Lb_N(), 2, 1, Fn_Tot_col, "METRIC", "METRIC")
            .Notes.Add(z, un, Yn, MM, Fn_z, Fn_Tot_z)
            Op.Add(.Output(Nothing, True))
        End With
        Dim tipDefl As Units.Length = Codes.Deflection.MaxTipDefl_Vortex(D1 * PublicUnits.ft_per_m, H * PublicUnits.ft_per_m) 'must be in feet
        ' Both values are in metres. For example, Ymax = 0.30 against an allowable 0.25 gives
        ' FAIL.
        Dim ChimAllow As String = If(Ymax > tipDefl.Meters, "FAIL", "Pass")
        ' Records the damping ratio, peak deflection, limit, critical speed, total force in pounds
        ' and fatigue cycle count on the current mode.
        DynMode.SetResults(Bs, Units.Length.From.Meters(Ymax), tipDefl, AnalysisPass, Units.Velocity.From.MeterPerSec(Vcr), Nothing, Units.Force.From.Pounds(Fn_tot), Fat_Nn, ChimAllow)
        ThisAnalysis.Output = Op
        Return ThisAnalysis
    End Function
End Class
