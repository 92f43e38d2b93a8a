' Works out wind loads on ground-mounted solar panel arrays for zones 1 and 2 and builds the
' report output. The constructor fixes the static and dynamic coefficient figures from the array's
' tilt and geometry. Static and dynamic coefficients are added for the normal force and the
' moment. These are then scaled by Qh, Kd, area and, for the moment, Lc. Generate_Output writes
' the inputs, each zone's results and design notes. It also logs key values to the standard's
' CheckOut for checking.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

Partial Public Class A722_MWFRS_SolarGround
    ''' <summary>
    ''' Both figure objects are built once from the SolarGround values at construction, so later
    ''' changes to W, N, Beta or Lc do not reach them. Dp, Mc and the notes read SolarGround.Lc
    ''' live.
    ''' </summary>
    Private ReadOnly FigStatic As A722_MWFRS_Fig29_4_10
    Private ReadOnly FigDynamic As A722_MWFRS_Fig29_4_11
    Private ReadOnly SolarGround As ClsSolarGround

    Public Sub New(_SolarGround As ClsSolarGround)
        SolarGround = _SolarGround
        FigStatic = New A722_MWFRS_Fig29_4_10(CDbl(_SolarGround.W.Degrees))
        FigDynamic = New A722_MWFRS_Fig29_4_11(CDbl(_SolarGround.W.Degrees), CDbl(_SolarGround.N.Places2), CDbl(_SolarGround.Beta.Places3), CDbl(_SolarGround.Lc.Feet))
    End Sub

    'dp: Figure 29.4-9
    Private Function Dp() As Parameter
        ' dp is twice Lc. For example, Lc = 10 ft gives dp = 20 ft.
        Return New Parameter(2 * SolarGround.Lc.Feet, Html.Subscript("d", "p"), "Horizontal Distance of Zone 2 from Row End", Unit.Length.Ft_m_3places)
    End Function

    '(GCgn)static (Fig 29.4-10)
    Private Function GCgnstatic(Zone As String, Area As Double) As Parameter
        Const Descr As String = "Static Net pressure coefficient"
        Return New Parameter(FigStatic.GCgn(Zone, Area), Html.Subscript("GC", Html.Subscript("gn", "static")), $"{Descr} {Ref.Ch29.Solar.Ground.StaticFig.Brackets()}", Unit.None.Places3)
    End Function

    '(GCgn)dynamic (Fig 29.4-11)
    Private Function GCgndynamic(Zone As String, Area As Double) As Parameter
        Const Descr As String = "Dynamic Net pressure coefficient"
        Return New Parameter(FigDynamic.GCgn(Zone, Area), Html.Subscript("GC", Html.Subscript("gn", "dyn")), $"{Descr} {Ref.Ch29.Solar.Ground.DynFig.Brackets()}", Unit.None.Places3)
    End Function

    'GCgn: (Eq 29.4-1)
    Private Function GCgn(Zone As String, Area As Double) As Parameter
        ' The net coefficient is the plain sum of the two magnitudes. The "±" text only marks the
        ' sign for the report.
        Dim StaticCoef As Parameter = Me.GCgnstatic(Zone, Area)
        Dim DynamicCoef As Parameter = Me.GCgndynamic(Zone, Area)
        Return New Parameter(StaticCoef + DynamicCoef, Html.Subscript("GC", "gn"), $"[±{StaticCoef}±{DynamicCoef}]  {Ref.Ch29.Solar.Ground.GCgnEqn.Brackets()}", Unit.None.Places3, "ENGLISH", "±")
    End Function

    'Fn: Figure 29.4-9
    Private Function Fn(Zone As String, Area As Double) As Parameter
        Dim GCgn As Parameter = Me.GCgn(Zone, Area)
        Dim Qh As Parameter = MainMenuGlobal.ASCE.Standard.Qh(False)
        ' Fn = Qh·Kd·GCgn·A. For example, Qh = 20 psf, Kd = 0.85, GCgn = 1.0 and A = 100 ft² give
        ' 1700 lb. Kd is fetched twice, once for the value and once for the text.
        Return New Parameter(Qh * MainMenuGlobal.ASCE.Standard.Kd(True, "") * GCgn * Area, Html.Subscript("F", "n"), $"Force on Panel: {Qh}•{MainMenuGlobal.ASCE.Standard.Kd(True, "")}•[±{GCgn}]•A  {Ref.Ch29.Solar.Ground.FnEqn.Brackets()}", Unit.Force.Lb_N, "ENGLISH", "±")
    End Function

    'Fh: Figure 29.4-9
    Private Function Fh(Zone As String, Area As Double) As Parameter
        Dim Fn As Parameter = Me.Fn(Zone, Area)
        ' The horizontal force is a tenth of Fn, so 1700 lb gives 170 lb.
        Return New Parameter(Fn * 0.1, Html.Subscript("F", "h"), $"Minimum Horizontal Force for Post/Foundation Design: {Fn}•0.1  {Ref.Ch29.Solar.Ground.HorizForceRef.Brackets()}", Unit.Force.Lb_N, "ENGLISH", "±")
    End Function

    '(GCgm)static (Fig 29.4-10)
    Private Function GCgmstatic(Zone As String, Area As Double) As Parameter
        Const Descr As String = "Static Moment pressure coefficient"
        Return New Parameter(FigStatic.GCgm(Zone, Area), Html.Subscript("GC", Html.Subscript("gm", "static")), $"{Descr} {Ref.Ch29.Solar.Ground.StaticFig.Brackets()}", Unit.None.Places3)
    End Function

    '(GCgm)dynamic (Fig 29.4-11)
    Private Function GCgmdynamic(Zone As String, Area As Double) As Parameter
        Const Descr As String = "Dynamic Moment pressure coefficient"
        Return New Parameter(FigDynamic.GCgm(Zone, Area), Html.Subscript("GC", Html.Subscript("gm", "dyn")), $"{Descr} {Ref.Ch29.Solar.Ground.DynFig.Brackets()}", Unit.None.Places3)
    End Function

    'GCgm: (Eq 29.4-1)
    Private Function GCgm(Zone As String, Area As Double) As Parameter
        ' This is the same static-plus-dynamic sum as GCgn, applied to the moment coefficients.
        Dim StaticCoef As Parameter = Me.GCgmstatic(Zone, Area)
        Dim DynamicCoef As Parameter = Me.GCgmdynamic(Zone, Area)
        Return New Parameter(StaticCoef + DynamicCoef, Html.Subscript("GC", "gm"), $"[±{StaticCoef}±{DynamicCoef}]  {Ref.Ch29.Solar.Ground.GCgnEqn.Brackets()}", Unit.None.Places3, "ENGLISH", "±")
    End Function

    'Mc - Moment about the Center of the Panel (Eq 29.4-2)
    Private Function Mc(Zone As String, Area As Double) As Parameter
        ' The local named GCgn holds the moment coefficient from GCgm.
        Dim GCgn As Parameter = Me.GCgm(Zone, Area)
        Dim Qh As Parameter = MainMenuGlobal.ASCE.Standard.Qh(False)
        ' Mc = Qh·Kd·GCgm·A·Lc. For example, 20·0.85·0.2·100·10 gives 3400 lb·ft.
        Return New Parameter(Qh * MainMenuGlobal.ASCE.Standard.Kd(True, "") * GCgn * Area * SolarGround.Lc.Feet, Html.Subscript("M", "c"), $"Moment about Panel Center: {Qh}•{MainMenuGlobal.ASCE.Standard.Kd(True, "")}•[±{GCgn}]•A•{SolarGround.Lc} {Ref.Ch29.Solar.Ground.McEqn.Brackets()}", Unit.Moment.Lbft_Nm, "ENGLISH", "±")
    End Function

    ''' <summary>
    ''' Builds the report in a fixed order: header and figure, inputs, zone 1, zone 2, notes, then
    ''' the CheckOut entries. Each zone is worked out with the array's full area in ft².
    ''' </summary>
    Public Function Generate_Output() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        With Output
            .AddBlank()
            .AddHdr(0, $"{MainMenuGlobal.ASCE.Standard.WindLoadType()} on Solar Panels on Ground per {Ref.Ch29.Solar.Ground.Ref}", $"{MainMenuGlobal.ASCE.Standard.WindLoadType()} Loads on Solar Panels on Ground Per {Ref.Ch29.Solar.Ground.Ref}", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            .AddImage("A722_Fig29_4_9", 550, HorizontalAlignment.Center)
            .Add("h", "Mean Roof Height", MainMenuGlobal.ASCE.Standard.Building.Ht(Nothing), "ENGLISH", Unit.Length.Ft_m_3places)
            .Add(MainMenuGlobal.ASCE.Standard.Qh(False))
            .Add(MainMenuGlobal.ASCE.Standard.Kd(True, ""))
            .Add(Dp)
            .Add(SolarGround.Area())
            .Add(FigDynamic.Ns)
            .Add(FigDynamic.A1)
            .Add(FigDynamic.A2)
            .AddBlank()
            .Add(CalculateZone("1", CDbl(SolarGround.Area().SquareFeet)))
            .Add(CalculateZone("2", CDbl(SolarGround.Area().SquareFeet)))

            ' Zone 1 forces only feed the text of the notes. They are not added to the output
            ' here.
            Dim Fn1 As Parameter = Fn("1", CDbl(SolarGround.Area().SquareFeet))
            Dim Mc1 As Parameter = Mc("1", CDbl(SolarGround.Area().SquareFeet))

            Dim Ds As String = Html.Subscript("d", "s")

            .AddLine("Notes:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            ' The blockage note's length is 4·Lc, converted to the active units.
            .AddLineMulti($"• The ratio of area blocked by support framing to total area below lowest edge of panels must be ≤ 8% over any length of {Unit.Length.Ft_m_Flex.SendStrToForm(4 * SolarGround.Lc.Feet, GlobalVars.UnitsGlobal, True, False, "", False)}", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            .AddLineMulti($"• Support posts & foundations shall be designed for the simultaneous application of {Fn1} & {Mc1}", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            ' Open-area limits are 0.25·Lc longitudinally and 2·S transversely.
            .AddLineMulti($"• Where an open area for access and/or clearance purposes exceeds a distance equal to {Unit.Length.Ft_m_Flex.SendStrToForm(0.25 * SolarGround.Lc.Feet, GlobalVars.UnitsGlobal, True, False, "", False)} in the longitudinal direction or {Unit.Length.Ft_m_Flex.SendStrToForm(2 * SolarGround.S, GlobalVars.UnitsGlobal, True, False, "", False)} in the transverse direction, a new Zone 2 is formed where the array meets it.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            .AddLineMulti($"• Where {Ds}>{Unit.Length.Ft_m_Flex.SendStrToForm(1.5 * SolarGround.Lc.Feet, True, False)}, the Zone 2 width shall be increased to {Ds} in the longitudinal direction", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            .AddLineMulti("• The Zone 2 width shall always be three rows in the transverse direction", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

            ' Logs the dynamic-figure values Ns, A1 and A2 under fixed keys. These are written
            ' each time the report is generated.
            With MainMenuGlobal.ASCE.Standard.CheckOut
                .Add("SolarGround.Ns", FigDynamic.Ns.Value)
                .Add("SolarGround.A1", FigDynamic.A1.Value)
                .Add("SolarGround.A2", FigDynamic.A2.Value)
            End With
        End With
        Return Output.With()
    End Function

    ''' <summary>
    ''' Writes one zone's coefficients, forces and moment. Each value is computed fresh, so the
    ''' CheckOut entries run every lookup again rather than reusing the lines above.
    ''' </summary>
    Private Function CalculateZone(Zone As String, Area As Double) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        With Output
            .AddLine($"Zone {Zone}: Interior of Panel array per {Ref.Ch29.Solar.Ground.Figure}", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            .Add(GCgnstatic(Zone, Area))
            .Add(GCgndynamic(Zone, Area))
            .Add(GCgn(Zone, Area))
            .AddBlank()
            .Add(Fn(Zone, Area))
            .Add(Fh(Zone, Area))
            .AddBlank()
            .Add(GCgmstatic(Zone, Area))
            .Add(GCgmdynamic(Zone, Area))
            .Add(GCgm(Zone, Area))
            .AddBlank()
            .Add(Mc(Zone, Area))
            .AddBlank()

            ' Keys carry the zone suffix, so zone 2 logs "SolarGround.Fn2" and the two zones do
            ' not collide.
            With MainMenuGlobal.ASCE.Standard.CheckOut
                .Add($"SolarGround.GCgn{Zone}", GCgn(Zone, Area).Value)
                .Add($"SolarGround.Fn{Zone}", Fn(Zone, Area).Value)
                .Add($"SolarGround.GCgm{Zone}", GCgm(Zone, Area).Value)
                .Add($"SolarGround.Mc{Zone}", Mc(Zone, Area).Value)
            End With
        End With
        Return Output.With()
    End Function
End Class
#Region "External Pressure Coefficients: Figure 29.4-10 (GCgn and GCgm)"
''' <summary>
''' Looks up static net-force and moment coefficients by tilt, zone and area. Slopes up to 5° use
''' one chart and slopes from 15° to 60° use another.
''' </summary>
Public Class A722_MWFRS_Fig29_4_10
    Public Property Reference As String
    Public Property Slope As Double

    ''' <summary>
    ''' Leaves Slope at 0, so lookups take the 0–5° branch, and Reference stays Nothing.
    ''' </summary>
    Public Sub New()
        '[empty]
    End Sub

    Public Sub New(_Slope As Double)
        Reference = "29.4-10"
        Slope = _Slope
    End Sub

#Region "GCgn"
    'GCgn: [CURRENT][Fig29.4-10] 
    Public Function GCgn(Zone As String, Area As Double) As Double
        ' Cases are checked in order, so negative slopes fall into the ≤5 branch.
        Select Case Slope
            Case Is <= 5 : Return GCgn0to5(Zone, Area)
            ' Between 5° and 15°, the result is interpolated from the two chart values, with 5 and
            ' 15 as the bounds. A slope of 10° sits halfway between them.
            Case Is < 15 : Return ValretroFunctions.Interpolate_LinLin(5, Slope, 15, GCgn0to5(Zone, Area), GCgn15to60(Zone, Area), True)
            Case Is <= 60 : Return GCgn15to60(Zone, Area)
        End Select
        ' Slopes above 60° fall through and give 0.
        Return 0
    End Function

    'GCgn: [0 to 5 deg][Fig29.4-10]
    Private Shared Function GCgn0to5(Zone As String, Area As Double) As Double
        ' Each zone passes an area range of 10 to 5000 with its own pair of chart values to
        ' ChartVal.
        Select Case Zone
            Case "1" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 1.5, 0.8)
            Case "2" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 2.5, 1.5)
        End Select
        ' Any zone other than "1" or "2" returns 0.
        Return 0
    End Function

    'GCgn: [15 to 60 deg][Fig29.4-10]
    Private Shared Function GCgn15to60(Zone As String, Area As Double) As Double
        Select Case Zone
            Case "1" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 3, 1)
            Case "2" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 5, 1.5)
        End Select
        Return 0
    End Function
#End Region

#Region "GCgm"
    'GCgm: [CURRENT][Fig29.4-10] 
    Public Function GCgm(Zone As String, Area As Double) As Double
        ' Uses the same slope banding and 5–15° interpolation as GCgn, but with the moment charts.
        Select Case Slope
            Case Is <= 5 : Return GCgm0to5(Zone, Area)
            Case Is < 15 : Return ValretroFunctions.Interpolate_LinLin(5, Slope, 15, GCgm0to5(Zone, Area), GCgm15to60(Zone, Area), True)
            Case Is <= 60 : Return GCgm15to60(Zone, Area)
        End Select
        Return 0
    End Function

    'GCgm: [0 to 5 deg][Fig29.4-10]
    Private Shared Function GCgm0to5(Zone As String, Area As Double) As Double
        Select Case Zone
            Case "1" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 0.2, 0.1)
            Case "2" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 0.3, 0.2)
        End Select
        Return 0
    End Function

    'GCgm: [15 to 60 deg][Fig29.4-10]
    Private Shared Function GCgm15to60(Zone As String, Area As Double) As Double
        ' Only zones "1" and "2" have moment values, and any other zone gives 0.
        Select Case Zone
            Case "1" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 0.45, 0.15)
            Case "2" : Return Functions_ZalsaFen.ChartVal(10, Area, 5000, 0.7, 0.2)
        End Select
        Return 0
    End Function
#End Region

End Class

#End Region
