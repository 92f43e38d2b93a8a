Imports System.Windows.Media
Imports MathNet.Numerics.LinearAlgebra.Double
Imports ZalsaDex.Reports.Add

''' <summary>
''' Vortex Shedding Analysis for CICIND10 Code using ValretroStack 100 Element System
''' (Standard: Ref CICIND 2010 'Model Code for Steel Chimneys' Commentary 3)
''' 
''' This code is set up to create the following deflections:
'''    Yn_max = the max deflection of the Synchronization Vr region
'''    Yn_50y = the max deflection due the 50 year mean wind
'''    Yn_50y+Yn_max = required for ovalling an 100 year response
'''    Yn_10y = cyclic deflection caused by in-line alinging vortices
''' </summary>
''' <remarks></remarks>
Partial Public Class Vortex_CICIND10 : Inherits VortexBase : Implements IVortexStandard

#Region "CICIND10 Commentary"

    Public Function Vortex_Full() As StackArrangement
        'For a vertical riser, according to 7.2.4.1, Vortex Shedding doesn't need to be considered
        'if Vcr > Vlimit, however this may not be the max V at the sync range, so at top of stack,
        'it still may need to be calculated in the sync range.  How to deal with this?
        Dim RunSummary As New StackArrangement
        Dim Output As New ClsOutput_Collection
        Dim LoadsList_50y, LoadsList_50y_TotKips As New List(Of Double)
        Dim Pass As String

        For i = 0 To Rows() - 1
            Dim RisElem = FEA.RisElems(i)
            Dim RisLen = FEA.RisElems.RisLen(RisElem)

            If RisLen > 0 Then
                '50 Year Load and Deflection Calcs--------------------------
                Dim LoadAtNode_50y = Full_Fn.At(i, FullYnMaxCol)
                LoadsList_50y.Add(LoadAtNode_50y)
                ' Each stack element's total force is its uniform load times the element length
                ' times the fixed factor. Elements of zero length add a zero below, so this list
                ' is row-aligned with LoadsList_50y.
                LoadsList_50y_TotKips.Add(LoadAtNode_50y * RisLen * 0.304801)

                '------------------------------------------------------------
                'Note for Fatigue Only Vortex Shedding, we apply the load in lb/ft.
                'Saves it as lb/ft though for fatigue, not lb/in for stress cracking
                'which would be over 100, and for the total kips/25 +how to deal with Kao
                'limiting factor? ANSWER IN EXCEL SPREADSHEET THAT CALCULATES K=4,5,6
                '------------------------------------------------------------
                FatigueLoads.AddMembUni_lb_per_ft("Vortex Fatigue Load", RisElem.MembNum, LoadAtNode_50y * Unit.UniformForce.Lb_ft.English_Per_Metric,
                                                  "Vortex Fatigue")

            Else
                ' A zero is still added so that LoadsList_50y keeps one entry per row and lines up
                ' with Zelevs in the deflection table.
                LoadsList_50y.Add(0)  '0 Forces while merging anchor node w/ front of stack
                LoadsList_50y_TotKips.Add(0)
            End If
        Next

        ' The sum is appended as one extra last entry. The total-force table columns show it as a
        ' final row, and the call to DynMode.SetResults reads it back through .Last.
        LoadsList_50y_TotKips.Add(LoadsList_50y_TotKips.Sum)

        RunSummary.Header.AddBlank()
        RunSummary.Header.AddHdr(TOCLevel, $"Vortex Shedding Analysis {DynMode.Description()}",
                                 $"CICIND Commentary 3 Vortex Shedding Analysis {DynMode.Description()}", "Ref CICIND 2010 'Model Code for Steel Chimneys' Commentary 3",
                                 "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        RunSummary.Header.AddBlank()
        If UnitsGlobal = "ENGLISH" Then
            RunSummary.Header.AddLine("Note: This analysis will show mostly metric units to be consistent with the CICIND formulas.")
            RunSummary.Header.AddBlank()
        End If


        ' D1 and H are scaled by the same factor as in VortexAnalysisRequired, so every path
        ' compares against one tip deflection limit.
        Dim MaxTipDefl_Vortex As Units.Length = Codes.Deflection.MaxTipDefl_Vortex(D1 * PublicUnits.ft_per_m, H * PublicUnits.ft_per_m)

        Output.Add({Blank(), H, Fn, F1, D1})

        Output.Add(Velocity_Table(True))  'True is for CICIND only

        Output.Add({St, Re, IvTop, Cln, Bv, Mon, AirDens, Integral_Un_Squared, Ka_max_n, Bs, Scn, Aln, Zcr, Vc, Blank, Mred, Blank, Kao_line})

        ' This returns False when strakes are used or Vcr > Vlimit. In both cases
        ' VortexAnalysisRequired has already written its note and called DynMode.SetResults, so
        ' only the output is attached here.
        If Not VortexAnalysisRequired(Output) Then
            RunSummary.Output = Output
            Return RunSummary
        Else
            ' Both bounds at zero mean the Kao line found no intersection with Fig C3.3.4. The
            ' report then ends early with a zero deflection.
            If Vlwr.IsZero() And Vupr.IsZero() Then
                'Could this maybe occur for a real weird riser with humped mode shapes?
                '--------------------------------------------------------------------
                Output.AddBlank()
                Output.AddLine($"It was determined per Fig C3.3.4 that the line {Kao_line()} never intersects the curve and", Colors.Green)
                Output.AddLine("therefore there is no chance of lock-in & lock-out and so vortex shedding can be ignored.", Colors.Green)
                DynMode.SetResults(Bs, Units.Length.From.Feet(0), MaxTipDefl_Vortex, "PASS", Units.Velocity.From.MeterPerSec(Vcr),
                                   Nothing, Nothing, Nothing, "Kao_z doesn't intersect Fig C3.3.4")

                RunSummary.Output = Output
                Return RunSummary
            End If

            Output.Add({Vlwr, Vupr})
            Output.Add({Blank, Acceleration, Blank})

            ' This is only a note. The computed values are not adjusted for lateral supports.
            If GlobalValretroStack.StackSys.AnyLateralSupport Then
                Output.AddLine("These values calculated as if the riser was self supported without any lateral restraints:")
            End If


            ' Row 0 of Full_F holds the velocity factor for each column. A factor of 1.25 gives
            ' the label "1.25•Vc".
            Dim Yn_max_label = Format(Full_F.At(0, FullYnMaxCol), "0.00") & $"•{Html.Subscript("V", "c")}"
            Dim Vc_max = New Parameter($"{Html.Subscript("V", "c_max")}", $"Top Wind velocity that produces the largest defl: {Yn_max_label}",
                                       Full_V.At(FullYnMaxRow, FullYnMaxCol), Unit.Velocity.Mph_mPers, "METRIC")
            Dim Z_p3_max = New Parameter($"{Html.Subscript("z", "max")}", $"Elevation that produces the largest deflection",
                                       Zelevs.Item(FullYnMaxRow), Unit.Elevation.Places3, "ENGLISH")

            Output.Add(Yn_max)
            Output.Add({Vc_max, Z_p3_max, Blank})

            Dim TabHdr As New Parameter("z", "Elevation above base of stack")
            Dim TabUn As New Parameter($"{Html.Subscript("u", "n")}(z)", "Mode Shape for Stack")
            Dim TabYn As New Parameter($"{Html.Subscript("y", "n")}(z)", $"Estimated deflection of stack: {Kpn}•{Syn}•{TabUn} [Eqn 7.28]")
            Dim TabM As New Parameter("m(z)", "Average mass per unit length")
            Dim TabBz As New Parameter("B(z)", "Width of the lift spectrum [Eqn C3.3.4]")
            Dim TabIv As New Parameter($"{Html.Subscript("I", "v")}(z)", "Turbulence intensity [Eqn 7.3]")
            Dim TabFn As New Parameter($"{Html.Subscript("F", "n")}(z)", "Uniform Force on Stack Element")
            Dim TabFn_tot As New Parameter($"{Html.Subscript("F", "n_tot")}(z)", "Total Force on Stack Element")


            With New ClsTableData(Me, TOCLevel + 1, "Vortex Shedding Deflections", , , True, True, True)
                ' Elevation is listed twice, with the same values shown once in metric and once in
                ' English units.
                .Cols.AddDouble(TabHdr.Parameter, , Unit.Elevation.Places3, List_Clone(Zelevs), "METRIC", "METRIC")		    'Col 0
                .Cols.AddDouble(TabHdr.Parameter, , Unit.Elevation.Places3, List_Clone(Zelevs), "METRIC", "ENGLISH")		'Col 0

                .Cols.AddDouble(TabUn.Parameter, , Unit.None.Places3, List_Clone(Un_list), "NONE", "NONE")				 'Col1
                .Cols.AddDouble(TabM.Parameter, , Unit.Weight.LbPerFt_KgPerm, List_Clone(MM_list),
                                            "METRIC", "METRIC")			 'Col2
                .Cols.AddDouble(TabBz.Parameter, , Unit.None.Places3, MatrixColumnToList(Full_Bz, 0), "NONE", "NONE")	 'Col3
                .Cols.AddDouble(TabIv.Parameter, , Unit.None.Places3, MatrixColumnToList(Full_Iv, 0), "NONE", "NONE")	 'Col4
                .Cols.AddDouble(TabYn.Parameter, , Unit.Length.Ft_m_3places, MatrixColumnToList(Full_Yn, FullYnMaxCol),
                                                                         "METRIC", "METRIC") 'Col5
                .Cols.AddDouble(TabFn.Parameter, , Unit.UniformForce.Lb_ft, LoadsList_50y,
                                          "METRIC", UnitsGlobal)					 'Col6
                ' The total forces, including the summed last entry, are shown once as English and
                ' once as metric.
                .Cols.AddDouble(TabFn_tot.Parameter, , Unit.Force.Lb_N, LoadsList_50y_TotKips,
                                          "METRIC", "ENGLISH")					 'Col7
                .Cols.AddDouble(TabFn_tot.Parameter, , Unit.Force.Lb_N, LoadsList_50y_TotKips,
                                          "METRIC", "METRIC")					 'Col8
                .Notes.Add({TabHdr, TabUn, TabYn, TabM, TabBz, TabIv, TabFn, TabFn_tot})
                Output.Add(.Output)
            End With


            Output.Add(FullTable(TOCLevel + 1, $"•{Vcr}", "V: Wind Velocities", "V: Wind Velocities", Full_V, Unit.Velocity.Mph_mPers,
                                New List(Of String) From {$"Determine velocities (V) that will achieve 'Factor•{Vcr}' at elevation {Zcr}"}))


            Dim Vr As New Parameter($"{Html.Subscript("V", "r")}", $"Reduced Velocity: V/{Vcr}")
            Output.Add(FullTable(TOCLevel + 1, $"•{Vr}", $"{Vr}: Reduced Velocities", $"{Vr}: Reduced Velocities",
                                Full_Vr, Unit.None.Places2, New List(Of String) From {$"{Vr.Parameter} = {Vr.Description}"}))

            Dim KaoStr As String = Html.Subscript("K", "ao")
            Output.Add(FullTable(TOCLevel + 1, $"•{Vcr}", $"{KaoStr}: Turbulence Mean Aero Damp", $"{KaoStr}: Turbulence Mean Aerodynamic Parameter per Feigure C3.3.4",
                                Full_Kao, Unit.None.Places3, New List(Of String) From
                                {$"If {Vr}<{Vlwr} or {Vr}>{Vupr} then {KaoStr} = 0, since {KaoStr} is negative in Fig C3.3.4"}))

            Dim KanStr As String = Html.Subscript("K", "an")
            Output.Add(FullTable(TOCLevel + 1, $"•{Vcr}", $"{KanStr}: Aerodynamic Damping", $"{KanStr}: Aerodynamic Damping Parameter per Eqn C3.3.20",
                                Full_Kan, Unit.None.Places3, New List(Of String)))

            Dim fs_str = Html.Subscript("f", "s")
            Output.Add(FullTable(TOCLevel + 1, $"•{Vcr}", $"{fs_str}: Shedding Frequencies", $"{fs_str}: Shedding frequencies per Eqn 7.24:  {Vcr}• d/{St}",
                                Full_Fs, Unit.Dynamic.Hz, New List(Of String)))

            Output.Add(FullTableParams())

            Dim Yn_str = Html.Subscript("y", "n")
            Output.Add(FullTable(TOCLevel + 1, $"•{Vcr}", $"{Yn_str}: Standard Deviation", $"{Yn_str}: Standard deviation in meters of the maximal deflection per Eqn C3.3.12",
                                Full_Yn, Unit.None.Places3, New List(Of String) From {"All values are in units of meters."}))



            ' Yn_max is compared with the limit in meters. A deflection exactly equal to the limit
            ' passes.
            Pass = If(Yn_max > MaxTipDefl_Vortex.Meters, "FAIL", "PASS")
            ' The force passed here is the summed total, not a single element. CLng rounds the
            ' converted mass to the nearest whole number, with halves going to the even value.
            DynMode.SetResults(Bs, Units.Length.From.Meters(Yn_max.Value), MaxTipDefl_Vortex, Pass, Units.Velocity.From.MeterPerSec(Vcr),
                               Nothing, Units.Force.From.Newtons(LoadsList_50y_TotKips.Last),
                               CLng(Mred * Unit.Weight.Lb_Kg.Places0.English_Per_Metric), Pass)

            RunSummary.Output = Output
            Return RunSummary
        End If
    End Function

    Private Function FullTable(TOClevel As Integer, Header As String, TOCentry As String, Title As String, Values As DenseMatrix,
                         ValueUnit As ClsUnit, Notes As List(Of String)) As ClsOutput_Collection
        'Here I want to print the lookup table for this mode/wind
        TOCentry = TOCentry.Replace("<sub>", "")
        TOCentry = TOCentry.Replace("</sub>", "")
        With New ClsTableData(Me, TOClevel, TOCentry, Title, , False, True, True)
            .Cols.AddDouble("z", , Unit.Elevation.Places3, List_Clone(Zelevs), "METRIC", "METRIC")				'Col 0
            ' Each velocity factor in Full_F row 0 gets one column, headed by the factor to two
            ' decimals.
            For i = 0 To Cols() - 1
                .Cols.AddDouble(Format(Full_F.At(0, i), "0.00"), Header, ValueUnit, MatrixColumnToList(Values, i),
                                "METRIC", "METRIC")				'Col 1 thru n
            Next
            For Each nt In Notes
                .Notes.AddLine(nt)
            Next


            Return .Output
        End With
    End Function

    Private Function FullTableParams() As ClsOutput_Collection
        Dim Title = "Vortex Shedding Parameters"
        With New ClsTableData(Me, TOCLevel + 1, Title, "Parameters Calculated for Vortex Shedding Analysis", , False, True, True)
            Dim LookupVel As New List(Of Object)
            For i = 0 To Cols() - 1
                ' A factor of 1.1 is printed as "1.10 * Vcr".
                LookupVel.Add(Format(Full_F.At(0, i), "0.00") & " * Vcr")
            Next
            .Cols.AddCol("Velocity", , Unit.String, 0, 1, LookupVel, "NONE", "NONE")

            Dim boldKarn = "Eqn C3.3.5"
            ' Only row 0 of each parameter matrix is printed, giving one value per velocity
            ' column.
            .Cols.AddDouble(Html.Subscript("K", "arn"), boldKarn, Unit.None.Places4, MatrixRowToList(Full_Karn, 0), "NONE", "NONE")
            .Cols.AddDouble(Can.Parameter, "Eqn C3.3.9", Unit.Scientific.Places2, MatrixRowToList(Full_Can, 0), "NONE", "NONE")
            .Cols.AddDouble(C1n.Parameter, "Eqn C3.3.13", Unit.None.Places3, MatrixRowToList(Full_C1n, 0), "NONE", "NONE")
            .Cols.AddDouble(C2n.Parameter, "Eqn C3.3.14", Unit.Scientific.Places2, MatrixRowToList(Full_C2n, 0), "NONE", "NONE")
            .Cols.AddDouble(Kpn.Parameter, "Eqn C3.3.11", Unit.None.Places3, MatrixRowToList(Full_Kpn, 0), "NONE", "NONE")

            .Notes.AddLine("All values are dimensionless except Can which has the units of sq meters.")

            Return .Output
        End With
    End Function

    Private Function VortexAnalysisRequired(Output As ClsOutput_Collection) As Boolean
        Dim MaxTipDefl_Vortex As Units.Length = Codes.Deflection.MaxTipDefl_Vortex(D1 * PublicUnits.ft_per_m, H * PublicUnits.ft_per_m)	'1.25" for CICIND, it is 3/4" for all AISC and EuroNorms

        If DampCriteria.Vortex_Device = "Helical Strakes" Then
            'I used to want to at least deal, by for now we will just run a static analysis here and
            'assume that if the riser is already designed for HS full strength, then
            'we don't want strakes concentrated and so will just not design at all here.
            'Perhaps just increase the spot weld size underneath the HS to prevent fatigue failure.
            'So we should extend the extend of length of HS to be the length of the region Aln up to Acc
            'here we would just extend length of HS and not performing Aeolian calcs at all below the HS region
            Output.AddLine("Note: No further vortex shedding analysis is performed since strakes are used.")
            Output.AddLine("      It is up to the designer to determine if strakes are an acceptable ")
            Output.AddLine("      solution.  Please note, strakes should not be used where there are ")
            Output.AddLine("      possible interference effects from adjacent structures.")
            Output.AddBlank()

            DynMode.SetResults(Bs, Units.Length.From.Feet(0), MaxTipDefl_Vortex, "PASS", Units.Velocity.From.MeterPerSec(Vcr),
                               Nothing, Nothing, Nothing, "Strakes Used")

            Return False
        ElseIf Vcr > Vlimit Then
            Output.AddBlank()
            Output.AddLine($"Since {Vcr} > {Vlimit}, per section 7.2.4.1 vortex shedding can be ignored.")
            Output.AddBlank()

            ' This removes the fatigue loads that Vortex_Full added in its element loop before
            ' calling this check. The strakes branch above does not clear them.
            StaticLoads.Clear()
            FatigueLoads.Clear()

            DynMode.SetResults(Bs, Units.Length.From.Feet(0), MaxTipDefl_Vortex, "PASS", Units.Velocity.From.MeterPerSec(Vcr),
                               Nothing, Nothing, Nothing, $"{Vcr}>1.25•{V(H)}")

            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "Ovalling Commentary from CICIND10 for non AISI STS pipe"

    Private Function Oval_fo(d As Double, t As Double, E As Double, ps As Double) As Double
        ' Ovalling frequency is 0.5·t/d²·√(E/ps). With t = 0.01, d = 2, E = 2.1e11 and ps = 7850,
        ' this gives about 6.47.
        Return 0.5 * t / d ^ 2 * ((E / ps) ^ 0.5)
    End Function

    Private Function Oval_Vr(d As Double, t As Double, E As Double, ps As Double) As Double
        ' The ovalling frequency times d is divided by 2·St. Continuing the example with St = 0.2,
        ' this gives 6.47·2/0.4 ≈ 32.3.
        Return Oval_fo(d, t, E, ps) * d / (2 * St)
    End Function

    Private Function Oval_Dynamic_Lmax(OD As Double, Z As Double, Optional EMod As Double = 2.1 * 10 ^ 11, Optional Density As Double = 7580) As Double
        'For near ends of chimneys the modes are tip heavy with large Phi(z)
        'In the middle of the chimney Phi(z) is close to zero and thus the chimney is insensitive to ovality.

        Return Math.PI * OD / 4 * ((EMod / Density) ^ 0.5 / (2 * Math.PI * St * V(Z)) - 1) ^ 0.5

        'will ignore the length/diameter crieteria (L/d) as they only apply to adjacent ring stiffiners
    End Function

    Private Function Oval_Po(z As Double) As Double
        ' Pressure is 0.5·ρ·V². With ρ = 1.2 and V = 30, this gives 540.
        Return 0.5 * AirDens * V(z) ^ 2 'hmm this doesn't work for oval shapes, since F-->0 at 0 and 90
        'and F is max at 45 degrees where d=0.7107*D, really we should integrate F w.r.t. theta and then divide
        'by the surface area to get a mean pressure.
        'For a 100 m/s wind that means a 6kN/SQ M pressure which is huge.
    End Function

    Public Function Oval_ShellWidth(d As Double, t As Double) As Double
        ' Effective shell width is √(d·t). For d = 2 and t = 0.01, this is about 0.141.
        Return Math.Sqrt(d * t)
    End Function


#End Region

End Class
