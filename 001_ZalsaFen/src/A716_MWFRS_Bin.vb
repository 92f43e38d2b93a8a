' Computes main wind-force-resisting-system loads on a cylindrical bin, which may be grouped or
' raised on legs, and writes them as report tables and check lists. Generate_Output drives the
' run. Validate flags geometry outside the procedure's limits, then CalculateRoof, CalculateFloor
' (legs only) and CalculateLateral each build their own output collection. Roof and floor vertical
' forces and moments are kept in shared instance lists and fields. CalculateLateral reads their
' last, total entries to form base reactions, and regenerates them if it is called first. Every
' surface pressure comes from CalcPressures, which combines qz, the gust factor G, an external
' coefficient and the internal coefficient GCPi of either sign.
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Ref.Ch26.C7US
Imports ZalsaDex.Ref.Ch27.Pt1
Imports ZalsaDex.Ref.Ch29
Imports ZalsaDex.Ref.Ch29.Bin
Imports ZalsaDex.Ref.Ch29.Chimney
Imports ZalsaDex.Reports.Add
Imports System.Windows.Media
<Serializable()> Public Class A716_MWFRS_Bin

#Region "Properties"
    ''' <summary>
    ''' The bin geometry that every calculation reads; a blank ClsBin is used until the one-argument
    ''' constructor replaces it.
    ''' </summary>
    Protected Property Bin As ClsBin = New ClsBin()

    ''' <summary>
    ''' Picks the internal pressure coefficient from the enclosure label. The open-top value falls
    ''' as H/D grows: H/D = 1 gives log10(1) = 0 and so −0.9, while H/D = 2 gives −0.9 − 0.35·0.301
    ''' ≈ −1.005. An unmatched label yields 0 with an error text rather than throwing. Each read
    ''' builds a new Parameter, so a caller may change its Value without affecting later reads.
    ''' </summary>
    Public ReadOnly Property GCPi As Parameter
        Get
            Select Case Bin.EnclosureType
                Case "Open Top"
                    Return New Parameter(-0.9 - 0.35 * Math.Log10(Bin.H_Solid_Cyl_Ht.Feet / Bin.D_Dia.Feet), Html.Subscript("GC", "pi"), $"Open top:  -0.9-0.35*Log10 (H/D)  [Eqn 30.12-5]", Unit.None.Places3, "ENGLISH", "±")
                Case "Enclosed", "Partially Open"
                    Return New Parameter(0.18, Html.Subscript("GC", "pi"), "Enclosed or Partially Open", Unit.None.Places3, "ENGLISH", "±")
                Case "Partially Enclosed"
                    Return New Parameter(0.55, Html.Subscript("GC", "pi"), "Partially Enclosed", Unit.None.Places3, "ENGLISH", "±")
                Case Else
                    Return New Parameter(0.0, Html.Subscript("GC", "pi"), "Error no case found", Unit.None.Places3, "ENGLISH", "±")
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Velocity pressure at the mean roof height from Ht(); CalculateLateral passes its value to
    ''' the leg and cylinder coefficient routines.
    ''' </summary>
    Protected ReadOnly Property Qh As Parameter
        Get
            Return ASCE.Standard.Qz(False, Ht())
        End Get
    End Property

    Protected ReadOnly Property G As Parameter
        Get
            Return ASCE.Standard.G()
        End Get
    End Property

    ''' <summary>
    ''' H/D based on the solid cylinder height, e.g. H = 30 ft and D = 20 ft give 1.5; it feeds
    ''' Calc_b, Validate and the report header.
    ''' </summary>
    Protected ReadOnly Property Hd_Ratio As Double
        Get
            Return Bin.H_Solid_Cyl_Ht.Feet / Bin.D_Dia.Feet
        End Get
    End Property

    ''' <summary>
    ''' Spacing-to-diameter ratio; it is reported, and checked by Validate, only when Bin.Group is
    ''' set.
    ''' </summary>
    Protected ReadOnly Property Sd_Ratio As Double
        Get
            Return Bin.Spacing.Feet / Bin.D_Dia.Feet
        End Get
    End Property

    ''' <summary>
    ''' Name of the current structure item from the shared standard, or an empty string when ASCE is
    ''' not set.
    ''' </summary>
    Protected ReadOnly Property OtherType As String
        Get
            If ASCE Is Nothing Then Return "" Else Return ASCE.Standard.Structures.CurrentItem.Name
        End Get
    End Property

    ''' <summary>
    ''' Horizontal footprint π(D/2)²; D = 20 ft gives 314.16 ft². CalculateFloor multiplies the
    ''' floor pressures by it.
    ''' </summary>
    Protected ReadOnly Property Area As Double
        Get
            Return Math.PI * (0.5 * Bin.D_Dia.Feet) ^ 2
        End Get
    End Property

    ''' <summary>
    ''' Header label for the lateral tables, naming the legs when the bin stands on them.
    ''' </summary>
    Protected ReadOnly Property Desc_Cyl As Object
        Get
            Return If(Bin.OnLegs, "Cylinder and Legs", "Cylinder")
        End Get
    End Property
    ''' <summary>
    ''' Label used in the roof table titles; CalculateRoof overwrites it in the domed, steep-slope
    ''' branch.
    ''' </summary>
    Protected Desc_Roof As Object = "Roof"

    ''' <summary>
    ''' Taken from the shared ASCE object when the instance is created. Besides feeding the domed
    ''' roof sections, CalculateLateral cuts the cylinder into strips between consecutive entries of
    ''' this list.
    ''' </summary>
    Protected ReadOnly Elev_List As List(Of Double) = ASCE.Elev_List ' USED ONLY TO Find ROOF Kz ELEVATION

    ''' <summary>
    ''' Roof vertical forces and moments for the +GCPi and −GCPi cases. CalculateRoof appends one
    ''' entry per zone and then a total, or a single zero for a steep domed roof. CalculateLateral
    ''' reads the last entry of each as the roof contribution to the base reactions. CalculateRoof
    ''' only ever appends to these lists.
    ''' </summary>
    Protected ReadOnly List_Fz_Pos As New List(Of Double)
    Protected ReadOnly List_My_Pos As New List(Of Double)
    Protected ReadOnly List_Fz_Neg As New List(Of Double)
    Protected ReadOnly List_My_Neg As New List(Of Double)
    ''' <summary>
    ''' Smaller and larger of the floor's two vertical forces for each GCPi sign. CalculateFloor
    ''' sets them and the on-legs reactions add them to the roof totals. They stay zero until
    ''' CalculateFloor runs, and CalculateLateral treats a zero as its cue to run it.
    ''' </summary>
    Protected Floor_Fz_Min_Pos As Double
    Protected Floor_Fz_Max_Pos As Double
    Protected Floor_Fz_Min_Neg As Double
    Protected Floor_Fz_Max_Neg As Double

#End Region 'Properties

#Region "Methods"

    ''' <summary>
    ''' Leaves Bin as the default blank ClsBin.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(_Bin As ClsBin)
        Bin = _Bin
    End Sub

    ''' <summary>
    ''' Returns the roof external pressure coefficient for Zone 1; any other zone number is treated
    ''' as Zone 2. The value is logged to Output when one is given. Grouped bins use table values
    ''' that depend on slope and on H/D from the solid cylinder height. Isolated bins use a fixed
    ''' −0.8 and −0.5 regardless of slope.
    ''' </summary>
    Protected Function Calc_Cp_Roof(Zone As Integer, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Hd As Double = Bin.H_Solid_Cyl_Ht.Feet / Bin.D_Dia.Feet
        Dim Theta As Double = Bin.SlopeRoof.Degrees
        Dim C_P = Html.Subscript("C", "p")

        If Bin.Group Then
            Dim Cp As Double
            If Theta <= 10 Then
                ' For grouped roofs up to 10° the coefficient blends linearly between its H/D =
                ' 0.5 and H/D = 1 values; Zone 1 at H/D = 0.75 lands halfway between −0.9 and
                ' −1.3, at −1.1.
                If Hd <= 0.5 Then Cp = If(Zone = 1, -0.9, -0.5) Else If Hd >= 1 Then Cp = If(Zone = 1, -1.3, -0.7) Else Cp = If(Zone = 1, Interpolate_LinLin(0.5, Hd, 1, -0.9, -1.3), Interpolate_LinLin(0.5, Hd, 1, -0.5, -0.7))
            Else
                ' Steeper grouped roofs ignore H/D entirely.
                Cp = If(Zone = 1, -1, -0.6)
            End If

            If Zone = 1 Then
                Output?.Add(Html.Subscript("C", "pR1"), $"{C_P} for Zone 1 of Roof per Fig 29.4-6", Cp, "ENGLISH", Unit.None.Places3)
            Else
                Output?.Add("CpR2", $"{C_P} for Zone 2 of Roof per Fig 29.4-6", Cp, "ENGLISH", Unit.None.Places3)
            End If
            Return Cp
        Else
            If Zone = 1 Then
                Dim Cp As Double = -0.8
                Output?.Add(Html.Subscript("C", "p1"), $"{C_P} for Zone " & Zone.ToString & " per 29.4-5", Cp, "ENGLISH", Unit.None.Places2)
                Return Cp
            Else
                Dim Cp As Double = -0.5
                Output?.Add(Html.Subscript("C", "p2"), $"{C_P} for Zone " & Zone.ToString & " per 29.4-5", Cp, "ENGLISH", Unit.None.Places2)
                Return Cp
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns two floor coefficients: index 0 is the negative (suction) value and index 1 the
    ''' positive one, an order that CalculateFloor depends on. Both take their full size when the
    ''' clearance c exceeds H/3.
    ''' </summary>
    Protected Function Calc_Cp_Floor(Optional Output As ClsOutput_Collection = Nothing) As List(Of Double)
        Dim Cp As New List(Of Double)
        Dim c = Bin.C_Clearance.Feet
        Dim H = Bin.H_Solid_Cyl_Ht.Feet
        ' A clearance greater than H still gets the full values; the only extra output is a red
        ' warning line.
        If c > H Then
            Output?.AddLine("Warning, The clearance C > H.  The calculates will Continue, but this ratio exceeds the basis For the procedure.", Colors.Red)

            Cp.Add(-0.6)
            Cp.Add(0.8)
        ElseIf c <= H And c > H / 3 Then
            Cp.Add(-0.6)
            Cp.Add(0.8)
        Else
            ' The interpolation runs from c/H = 1/3 down to c/H = 0, where both coefficients reach
            ' zero; c/H = 1/6 gives −0.3 and 0.4.
            Cp.Add(Interpolate_LinLin(1 / 3, (c / H), 0, -0.6, 0))
            Cp.Add(Interpolate_LinLin(1 / 3, (c / H), 0, 0.8, 0))
        End If
        Output?.Add("CpFN", $"Negative Cp For Floor per Para {ZalsaDex.Ref.Ch29.Bin.Floor}", Cp(0), "ENGLISH", Unit.None.Places2)
        Output?.Add("CpFP", $"Positive Cp For Floor per Para {ZalsaDex.Ref.Ch29.Bin.Floor}", Cp(1), "ENGLISH", Unit.None.Places2)
        Return Cp
    End Function

    ''' <summary>
    ''' Returns a two-item list of leg force coefficients. Round legs repeat the same value so that
    ''' callers can always read index 0 and index 1. Square legs give the wind-normal value first
    ''' and the diagonal value second. The qz argument only feeds the D·√qz line printed for round
    ''' legs, e.g. a 1 ft leg at qz = 25 gives 5.
    ''' </summary>
    Protected Function Calc_Cf_Legs(qz As Double, Optional Output As ClsOutput_Collection = Nothing) As List(Of Object)
        Dim Cf As New List(Of Object)
        Dim Round As Boolean = Bin.Legs_Round
        Dim D As Double = Bin.W_Legs.Feet
        Dim C As Double = Bin.C_Clearance.Feet
        Dim Dqz As Double = D * Math.Sqrt(qz)
        If Round Then
            Dim chim = New ClsChimney(C, 0, D, "Round Moderately Smooth")
            Dim Cf_Round = chim.Cf
            Cf.Add(Cf_Round)
            Cf.Add(Cf_Round)
            Output?.Add("Dqz", "Parameter: D•qz^0.5  {Imperial Units}", Dqz, "ENGLISH", Unit.None.Places2)
            Output?.Add("CfL", "Leg Shape Factor (Round Moderately Smooth) per Fig 29.4-1", Cf_Round, "ENGLISH", Unit.None.Places3)
        Else
            Dim chim_Normal = New ClsChimney(C, 0, D, "Square Wind Normal to Face")
            Dim chim_Diag = New ClsChimney(C, 0, D, "Square Wind on Diagonal")

            Dim Cf_Normal = chim_Normal.Cf
            Dim Cf_Diag = chim_Diag.Cf
            Cf.Add(Cf_Normal)
            Cf.Add(Cf_Diag)
            Output?.Add(Html.Subscript("C", "fLN"), "Leg Shape Factor (Square Wind Normal to Face) per Fig 29.4-1", Cf_Normal, "ENGLISH", Unit.None.Places3)
            Output?.Add(Html.Subscript("C", "fLD"), "Leg Shape Factor (Square Wind on Diagonal) per Fig 29.4-1", Cf_Diag, "ENGLISH", Unit.None.Places3)
        End If
        Return Cf
    End Function

    ''' <summary>
    ''' Cylinder force coefficient, with H/D here taken from the cylinder top height rather than the
    ''' solid height. Grouped bins use a piecewise table: 1.3 below H/D 1 and 1.0 above 4. Between
    ''' those it runs linearly from 1.3 to 1.1 over H/D 1 to 2 and from 1.1 to 1.0 over 2 to 4, so
    ''' H/D = 3 gives 1.05. Isolated bins take ClsChimney's Cf for the bin's roughness.
    ''' </summary>
    Protected Function Calc_Cf_Cyl(qz As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Hd = Bin.Ht_Cyl_Top / Bin.D_Dia.Feet
        Dim Dqz = Bin.D_Dia.Feet * qz
        Dim Cf As Double
        If Bin.Group Then
            If Hd < 1 Then Cf = 1.3 Else If Hd > 4 Then Cf = 1 Else If Hd >= 1 And Hd <= 2 Then Cf = Interpolate_LinLin(1, Hd, 2, 1.3, 1.1) Else Cf = Interpolate_LinLin(2, Hd, 4, 1.1, 1)
            Output?.Add("CfC", $"Cylinder Force Coefficient per Fig 29.4-6 For Grouped Bin'S", Cf, "ENGLISH", Unit.None.Places3)
        Else
            Dim chim_Cylinder = New ClsChimney(Bin.Ht_Cyl_Top, 0, Bin.D_Dia.Feet, Bin.Roughness)
            Cf = chim_Cylinder.Cf
            Output?.Add("CfC", $"Cylinder Shape Factor per {ZalsaDex.Ref.Ch29.Chimney.Ref} (Round Moderately Smooth)", Cf, "ENGLISH", Unit.None.Places3)
        End If

        Return Cf
    End Function

    ''' <summary>
    ''' Mean roof height as the bin reports it; used for Qh, Calc_b, the report header and the 120
    ''' ft check.
    ''' </summary>
    Protected Function Ht() As Double
        Return Bin.Ht()
    End Function

    ''' <summary>
    ''' Width of roof Zone 1. Zero is returned for slopes above 10° unless the roof is conical.
    ''' </summary>
    Protected Function Calc_b(Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim bob As Double
        Dim Hd As Double = Hd_Ratio
        Dim D As Double = Bin.D_Dia.Feet
        ' A slope of exactly 10° takes the flat branch here, as Calc_Cp_Roof also counts it as
        ' flat.
        If Not (Bin.SlopeRoof > 10) Then
            ' Zone 1 width is 0.2D at H/D ≤ 0.25 and 0.1h + 0.6D at H/D ≥ 1. Between those it
            ' blends linearly through 0.5D at H/D = 0.5. For D = 20 ft and H/D = 0.375, the first
            ' blend lands halfway from 4 ft to 10 ft, at 7 ft.
            If Hd <= 0.25 Then
                bob = 0.2 * D : Output?.Add("b", $"Width of Zone 1 per Fig 29.4-5 for H/d ≤ 0.25:  0.2•D", bob, "ENGLISH", Unit.Length.Ft_m_3places)
            ElseIf Hd >= 1 Then
                bob = 0.1 * Ht() + 0.6 * D : Output?.Add("b", $"Width of Zone 1 per Fig 29.4-5 for H/d ≥ 1:  0.1•h+0.6•D", bob, "ENGLISH", Unit.Length.Ft_m_3places)
            ElseIf Hd > 0.25 AndAlso Hd <= 0.5 Then
                bob = Interpolate_LinLin(0.25, Hd, 0.5, 0.2 * D, 0.5 * D) : Output?.Add("b", $"Width of Zone 1 per Fig 29.4-5 for 0.25 ≤ H/d ≤ 0.5", bob, "ENGLISH", Unit.Length.Ft_m_3places)
            Else
                bob = Interpolate_LinLin(0.5, Hd, 1, 0.5 * D, 0.1 * Ht() + 0.6 * D) : Output?.Add("b", $"Width of Zone 1 per Fig 29.4-5 for 0.5 ≤ H/d ≤ 1.0", bob, "ENGLISH", Unit.Length.Ft_m_3places)
            End If
        Else 'Slopes > 10 Deg
            If Bin.Roof_Type = "Conical" Then bob = 0.6 * D : Output?.Add("b", $"Width of Zone1 for Conical with Slope > 10°: 0.6•D", bob, "ENGLISH", Unit.Length.Ft_m_3places)
        End If
        Return bob
    End Function

    ''' <summary>
    ''' Builds the same internal coefficient Parameter as the GCPi property, for public callers.
    ''' </summary>
    Public Function Calc_GCPi() As Parameter
        Select Case Bin.EnclosureType
            Case "Open Top"
                Dim logHD = Math.Log10(Bin.H_Solid_Cyl_Ht.Feet / Bin.D_Dia.Feet)
                Return New Parameter(-0.9 - 0.35 * Math.Log10(Bin.H_Solid_Cyl_Ht.Feet / Bin.D_Dia.Feet), Html.Subscript("GC", "pi"), $"Open top:  -0.9-0.35*Log10 (H/D)  [Eqn 30.12-5]", Unit.None.Places3, "ENGLISH", "±")
            Case "Enclosed", "Partially Open"
                Return New Parameter(0.18, Html.Subscript("GC", "pi"), "Enclosed or Partially Open", Unit.None.Places3, "ENGLISH", "±")
            Case "Partially Enclosed"
                Return New Parameter(0.55, Html.Subscript("GC", "pi"), "Partially Enclosed", Unit.None.Places3, "ENGLISH", "±")
            Case Else
                Return New Parameter(0.0, Html.Subscript("GC", "pi"), "Error no case found", Unit.None.Places3, "ENGLISH", "±")
        End Select
    End Function

    ''' <summary>
    ''' Net pressure p = qz·(G·Cp − GCPi), with the arithmetic done by Parameter operators so the
    ''' result's description shows the filled-in formula. OverrideG replaces the standard gust
    ''' factor when it is given; every caller here passes the G property. For example, qz = 30, G =
    ''' 0.85, Cp = −0.8 and GCPi = 0.18 give 30·(−0.68 − 0.18) = −25.8 psf. With the sign of GCPi
    ''' flipped, the same inputs give −15 psf.
    ''' </summary>
    Protected Overridable Function CalcPressures(Cp As Parameter, NegativeGCPi As Boolean, IsRoof As Boolean, OverrideG As Object) As Parameter
        Dim Qz = ASCE.Standard.Qz(True)
        Dim G_Used As Parameter = If(OverrideG Is Nothing, ASCE.Standard.G, CType(OverrideG, Parameter))

        Dim GCPi = Me.GCPi
        ' GCPi is a fresh Parameter from the property, so flipping its sign here affects only this
        ' call.
        If NegativeGCPi Then GCPi.Value *= -1
        Dim _Pps = Qz * (G_Used * Cp - GCPi)
        Return New Parameter(_Pps, "p", $"{Qz}•({G_Used}•{Cp}-{GCPi})  {ZalsaDex.Ref.Ch29.Bin.Equation.Brackets}", Unit.WindPress.Psf_KPa)
    End Function

    ''' <summary>
    ''' Assembles the full report, with the validation messages first so limit warnings lead the
    ''' output. The roof runs before the lateral section, so the shared roof force lists are already
    ''' filled when CalculateLateral builds the base reactions.
    ''' </summary>
    Public Function Generate_Output() As ClsOutput_Collection
        Dim Output = New ClsOutput_Collection From {Validate()}

        If AnalysisMethods.ShowGraphics Then
            ' The figure shown depends on whether the bin is grouped.
            Dim Image_Name = If(Bin.Group, "A716_Fig29_4_6", "A716_Fig29_4_5")
            Output.AddImage(Image_Name, 400)
        End If

        Output.Add($"h", "Mean Roof Height", Ht(), Unit.Length.Ft_m_3places)
        Output.Add(ASCE.Standard.LF_Output)

        Output.Add($"H/D", "Ratio of H / D", Hd_Ratio, "ENGLISH", Unit.None.Places2)
        If Bin.Group Then Output.Add($"SD", "Ratio of S / D", Sd_Ratio, "ENGLISH", Unit.None.Places2)
        Output.Add(Bin.SlopeRoof)
        Output.AddBlank()

        ' The floor section is added only for bins on legs; CalculateFloor itself also returns an
        ' empty collection otherwise.
        Output.Add(CalculateRoof())
        If Bin.OnLegs Then
            Output.AddBlank()
            Output.Add(CalculateFloor())
        End If
        Output.Add(CalculateLateral())

        Return Output.With
    End Function

    ''' <summary>
    ''' Floor vertical forces for a bin on legs. Both floor coefficients are combined with +GCPi and
    ''' with −GCPi, giving two table rows. Each row holds a minimum and a maximum force equal to
    ''' pressure times the footprint Area. Besides the table, the method stores the ordered force
    ''' pair for each sign in the Floor_Fz fields for CalculateLateral.
    ''' </summary>
    Protected Function CalculateFloor() As ClsOutput_Collection

        Dim Output = New ClsOutput_Collection
        If Not Bin.OnLegs Then Return Output

        'LISTS 
        Dim Desc As New List(Of String)

        Dim Cp_Min As New List(Of Double)
        Dim Cp_Max As New List(Of Double)
        Dim GCPi As New List(Of Double)

        Dim Pmin As New List(Of Double)
        Dim Pmax As New List(Of Double)

        Dim A_Horz As New List(Of Double)
        Dim Fz_Min As New List(Of Double)
        Dim Fz_Max As New List(Of Double)

        Dim Cp = Calc_Cp_Floor()
        Dim Cp_Min1 = New Parameter(Cp(0), Html.Subscript("C", "pmin"), "Min External Pressure Coeff")
        Dim Cp_Max1 = New Parameter(Cp(1), Html.Subscript("C", "pmax"), "Max External Pressure Coeff")

        ' Four pressures: each coefficient with the property's GCPi and again with its sign
        ' flipped.
        Dim Pmin1 = CalcPressures(Cp_Min1, False, False, G)
        Dim Pmin1GCPi = CalcPressures(Cp_Min1, True, False, G)
        Dim Pmax1 = CalcPressures(Cp_Max1, False, False, G)
        Dim Pmax1GCPi = CalcPressures(Cp_Max1, True, False, G)

        'Add Values To the LISTS
        Desc.Add($"Floor (+GCPi)")
        Cp_Min.Add(Cp_Min1)
        Cp_Max.Add(Cp_Max1)
        GCPi.Add(Me.GCPi.Value)
        Pmin.Add(Pmin1)
        Pmax.Add(Pmax1)
        A_Horz.Add(Area)

        Fz_Min.Add(Pmin1 * Area)
        Fz_Max.Add(Pmax1 * Area)
        ' Taking Min and Max keeps the stored fields ordered by value whatever the signs of the
        ' two pressures.
        Floor_Fz_Min_Pos = Math.Min(Fz_Min(0), Fz_Max(0))
        Floor_Fz_Max_Pos = Math.Max(Fz_Min(0), Fz_Max(0))

        Desc.Add($"Floor (-GCPi)")
        Cp_Min.Add(Cp_Min1)
        Cp_Max.Add(Cp_Max1)
        GCPi.Add(-Me.GCPi.Value)
        Pmin.Add(Pmin1GCPi)
        Pmax.Add(Pmax1GCPi)
        A_Horz.Add(Area)

        Fz_Min.Add(Pmin1GCPi * Area)
        Fz_Max.Add(Pmax1GCPi * Area)
        Floor_Fz_Min_Neg = Math.Min(Fz_Min(1), Fz_Max(1))
        Floor_Fz_Max_Neg = Math.Max(Fz_Min(1), Fz_Max(1))

        Dim Table = New ClsTableData(Me, 1, $"{ASCE.Standard.WindLoadType} Press For Floor", $"{ASCE.Standard.WindLoadType} Pressures For Floor", LoadFac_String(ASCE.Standard.LF))
        Table.Cols.AddStrings(Desc, "Description")
        Table.Cols.AddDouble(Html.Subscript("C", "pMin"),, Unit.None.Places3, Cp_Min)
        Table.Cols.AddDouble(Html.Subscript("C", "pMax"),, Unit.None.Places3, Cp_Max)
        Table.Cols.AddDouble(Html.Subscript("GC", "Pi"),, Unit.None.Places3, GCPi)
        Table.Cols.AddDouble(Html.Subscript("A", "xy"),, Unit.Area.Ft_m_2place, A_Horz)
        Table.Cols.AddDouble(Html.Subscript("p", "min"), "Press", Unit.WindPress.Psf_KPa, Pmin)
        Table.Cols.AddDouble(Html.Subscript("p", "max"), "Press", Unit.WindPress.Psf_KPa, Pmax)
        Table.Cols.AddDouble(Html.Subscript("F", "zmin"),, Unit.Force.Lb_N, Fz_Min)
        Table.Cols.AddDouble(Html.Subscript("F", "zmax"),, Unit.Force.Lb_N, Fz_Max)
        ' Setting the symbols first lets the notes below print pmin and pmax inside the force
        ' formulas.
        Pmin1.Parameter = Html.Subscript("p", "min")
        Pmax1.Parameter = Html.Subscript("p", "max")
        Dim fz_min_note = New Parameter(Html.Subscript("F", "zmin"), $"Vertical Force:  {Pmin1}*A")
        Dim fz_max_note = New Parameter(Html.Subscript("F", "zmax"), $"Vertical Force:  {Pmax1}*A")

        Table.Notes.Add2Col(Cp_Min1, Cp_Max1, Pmin1, Pmax1, fz_min_note, fz_max_note)
        Table.Notes.AddLine({CStr(New Parameter(Html.Subscript("A", "xy"), "Horizontal Cross Sectional Area"))})
        Table.Notes.AddLine({"  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface"})
        Output.Add(Table.Output)
        Table = Nothing

        ' Records each table column, paired with its row labels, in the standard's CheckOut store
        ' under keys prefixed by ASCE.Standard.Tornado.
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}CpMin", Desc, Cp_Min)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}CpMax", Desc, Cp_Max)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}GCPi", Desc, GCPi)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Axy", Desc, A_Horz)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Pmin", Desc, Pmin)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Pmax", Desc, Pmax)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fzmin", Desc, Fz_Min)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fzmax", Desc, Fz_Max)

        Return Output
    End Function

    ''' <summary>
    ''' Roof vertical forces and eccentric moments. Domed roofs steeper than 10° are handed to the
    ''' domed-roof sections as load cases A and B and add zero to the force lists. Other roofs are
    ''' split into Zone 1 and Zone 2 by a chord at distance b from the windward edge. Each zone gets
    ''' its own area, centroid arm, coefficient and pressure for both GCPi signs.
    ''' </summary>
    Protected Function CalculateRoof() As ClsOutput_Collection

        'Lists
        Dim Output = New ClsOutput_Collection

        Dim Desc_Pos As New List(Of String)
        Dim Desc_Neg As New List(Of String)

        Dim Cp_Pos As New List(Of Object)   'External pressure coefficient
        Dim Cp_Neg As New List(Of Object)   'External pressure coefficient
        Dim GCPi_Pos As New List(Of Object)   'Internal pressure coefficient
        Dim GCPi_Neg As New List(Of Object)   'Internal pressure coefficient
        Dim Press_Pos As New List(Of Object)   'Net pressure on surface
        Dim Press_Neg As New List(Of Object)   'Net pressure on surface
        Dim Xc_Pos As New List(Of Object)   'Moment Arm from center
        Dim Xc_Neg As New List(Of Object)   'Moment Arm from center
        Dim A_pos As New List(Of Double)
        Dim A_neg As New List(Of Double)



        Output.AddHdr(1, $"MWFRS {ASCE.Standard.WindLoadType} on {Desc_Roof}", $"{ASCE.Standard.WindLoadType} Pressures acting on {Desc_Roof}:")

        ' Local footprint, the same value as the Area property.
        Dim Area As Double = Math.PI * (0.5 * Bin.D_Dia.Feet) ^ 2

        Output.Add($"{Html.Subscript("A", "xy")}", $"Area of Roof or Floor in Horizontal XY plane:  π•{Squared("(D/2)")}", Area, "ENGLISH", Unit.Area.Ft_m_2place)

        Dim Roof_Slope = Bin.SlopeRoof

        ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}hd_ratio", Hd_Ratio)
        ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}Sd", Sd_Ratio)
        ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}Theta", Roof_Slope)
        ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}Axy", Area)

        'Roof
        If Roof_Slope > 10 And Bin.Roof_Type = "Domed" Then  'Consider Dome (not done for Zone 1 and 2)
            Desc_Roof = "Floor"

            ' Both sections share one ClsBuilding set up as a domed roof with the bin's diameter,
            ' cylinder height and dome height; they differ only in the wind direction label.
            Dim Sections_Roof = New ClsMWFRSCh27Pt1Col()
            Dim Domed_MWFRS = New ClsMWFRSDomed(Bin.Roof_Ht.Feet, Bin.D_Dia.Feet, Bin.Ht_Cyl_Top)
            Dim Surf_Area_Dome As Double = Dome_Surf_Area(Bin.Roof_Ht.Feet, Bin.D_Dia.Feet)

            Dim Bldg As ClsBuilding = New ClsBuilding()
            Bldg.RoofType = "Domed"
            With Bldg.Domed
                .Cyl_Dia.Feet.Value = Bin.D_Dia.Feet
                .Cyl_Ht.Feet.Value = Bin.Ht_Cyl_Top()
                .D_Ht.Feet.Value = Bin.Roof_Ht.Feet
            End With
            Sections_Roof.Add($"MWFRS Domed Roof ({ASCE.Standard.WindLoadType} Load Case A)", Roof_Slope, Bin.D_Dia.Feet, Bin.D_Dia.Feet, Ht(), Surf_Area_Dome, "Normal to Ridge", Bldg, Elev_List, Domed_MWFRS)
            Sections_Roof.Add($"MWFRS Domed Roof ({ASCE.Standard.WindLoadType} Load Case B)", Roof_Slope, Bin.D_Dia.Feet, Bin.D_Dia.Feet, Ht(), Surf_Area_Dome, "Parallel to Ridge", Bldg, Elev_List, Domed_MWFRS)
            Dim Panels_Roof = New ClsPanel_Collection()

            Panels_Roof.Add_Domed(Bin.D_Dia.Feet, Bin.Roof_Ht.Feet, Bin.D_Dia.Feet, False, "Roof")

            Output.AddBlank()
            Output.AddLine($"Per {ZalsaDex.Ref.Ch29.Bin.Isolated.Ref} for Domed Roof w/ Slope > 10 Deg use {ZalsaDex.Ref.Ch27.Pt1.Ref} for Roof Pressures", Colors.DarkGreen)
            Output.AddBlank()

            ' Sets the shared standard's building type to Enclosed before the domed output is
            ' generated; the setting remains afterwards.
            ASCE.Standard.Building.BuildingType = "Enclosed"
            Output.Add(Sections_Roof.Generate_Output(Panels_Roof.Clone, ASCE.Standard.Model3D))


            ' One zero per list satisfies CalculateLateral's Count check and makes Last give zero
            ' roof force and moment in the reactions.
            List_Fz_Pos.Add(0) 'Add Zero as dome is consider load case A and B (MWFRS code)
            List_My_Pos.Add(0)
            List_Fz_Neg.Add(0)
            List_My_Neg.Add(0)
        Else
            Dim Cross_Sect_Area As Double = Area
            Dim b As Double = Calc_b(Output)
            ' Signed distance from the bin centre to the Zone 1 boundary chord, positive when the
            ' chord lies past the centre. q1 is half the central angle cut off by that chord, so Q
            ' is the angle of the leeward circular segment that forms Zone 2.
            Dim Zone1_Ht As Double = b - Bin.D_Dia.Feet / 2
            Dim q1 As Double = Math.Acos(Zone1_Ht / (Bin.D_Dia.Feet * 0.5))
            Dim Q As Double = q1 * 2
            ' Xc is half the chord length. AHd is the triangle between the centre and the chord
            ' ends, signed with Zone1_Ht, and AS is the sector of angle Q.
            Dim Xc As Double = (Bin.D_Dia.Feet * 0.5 * Math.Sin(q1))
            Dim Xc_C As Double = Bin.D_Dia.Feet / 2
            Dim AHd As Double = (2 * (0.5 * Zone1_Ht * Xc))
            Dim [AS] As Double = Q / (2 * Math.PI) * Cross_Sect_Area
            Dim XcB As Double
            Dim XcP As Double
            Dim A2 As Double
            Dim A1 As Double

            '---------------------------------------CALCULATE-------------------------------------------------------
            A2 = [AS] - AHd
            ' Sector minus triangle gives the Zone 2 segment area. This still holds when the chord
            ' falls before the centre, because the triangle term turns negative. Zone 1 is the
            ' rest of the circle. With D = 20 ft and b = 10 ft the chord passes through the
            ' centre, Q = π, and A1 = A2 = 157.08 ft².
            A1 = Cross_Sect_Area - A2
            ' Distance from the center to the centroid of a circular segment of angle Q,
            ' 4r•sin³(Q/2)/(3(Q - sin Q)).
            XcP = (4 * Xc_C / 3) * (Math.Sin(Q / 2) ^ 3) / (Q - Math.Sin(Q))
            ' The whole circle's first moment about its centre is zero, so Zone 1's centroid sits
            ' on the opposite side at −XcP·A2/A1. In the b = 10 ft example, XcP = (40/3)/π ≈ 4.244
            ' ft and XcB ≈ −4.244 ft.
            XcB = (-XcP * A2) / A1

            Output.Add($"{Html.Subscript("A", "xy1")}", $"Zone 1 Area of Roof in Horizontal XY plane", A1, "ENGLISH", Unit.Area.Ft_m_2place)
            Output.Add($"{Html.Subscript("A", "xy2")}", $"Zone 2 Area of Roof in Horizontal XY plane", A2, "ENGLISH", Unit.Area.Ft_m_2place)

            ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}Axy1", A1)
            ASCE.Standard.CheckOut.Add($"{ASCE.Standard.Tornado}Axy2", A2)

            Dim CpZ1 = New Parameter(Calc_Cp_Roof(1, Output), Html.Subscript("C", "p"), "External Pressure Coefficient")
            Dim CpZ2 = New Parameter(Calc_Cp_Roof(2, Output), Html.Subscript("C", "p"), "External Pressure Coefficient")

            ' The ASCE.Standard.KvT output is added only when tornado loads are enabled; if ASCE
            ' is not set, the null-conditional result counts as False.
            If ASCE?.Standard.UseTornadoLoads Then Output.Add(ASCE.Standard.KvT(True, True, False))
            Dim Pz1 = CalcPressures(CpZ1, False, False, G)
            Dim Pz1_negGCPi = CalcPressures(CpZ1, True, False, G)
            Dim Pz2 = CalcPressures(CpZ2, False, False, G)
            Dim Pz2_negGCPi = CalcPressures(CpZ2, True, False, G)

            '----ADD LISTS-----
            Output.AddBlank()
            'Add lists zone 1
            Desc_Pos.Add($"Roof Zone 1 (+GCPi)")
            Cp_Pos.Add(CpZ1)
            GCPi_Pos.Add(GCPi.Value)
            Press_Pos.Add(Pz1)
            A_pos.Add(A1)
            Xc_Pos.Add(XcB)

            ' Zone force is pressure times zone area. The moment uses each zone's centroid arm, so
            ' the Zone 1 and Zone 2 arms carry opposite signs.
            List_Fz_Pos.Add(Pz1 * A1)
            List_My_Pos.Add(Pz1 * A1 * XcB)

            Desc_Neg.Add($"Roof Zone 1 (-GCPi)")
            Cp_Neg.Add(CpZ1)
            GCPi_Neg.Add(-GCPi.Value)
            Press_Neg.Add(Pz1_negGCPi)
            A_neg.Add(A1)
            Xc_Neg.Add(XcB)

            List_Fz_Neg.Add(Pz1_negGCPi * A1)
            List_My_Neg.Add(Pz1_negGCPi * A1 * XcB)

            'ADD LISTS ZONE 2
            Desc_Pos.Add($"Roof Zone 2 (+GCPi)")
            Cp_Pos.Add(CpZ2)
            GCPi_Pos.Add(GCPi.Value)
            Press_Pos.Add(Pz2)
            A_pos.Add(A2)
            Xc_Pos.Add(XcP)

            List_Fz_Pos.Add(Pz2 * A2)
            List_My_Pos.Add(Pz2 * A2 * XcP)

            Desc_Neg.Add($"Roof Zone 2 (-GCPi)")
            Cp_Neg.Add(CpZ2)
            GCPi_Neg.Add(-GCPi.Value)
            Press_Neg.Add(Pz2_negGCPi)
            A_neg.Add(A2)
            Xc_Neg.Add(XcP)

            List_Fz_Neg.Add(Pz2_negGCPi * A2)
            List_My_Neg.Add(Pz2_negGCPi * A2 * XcP)
        End If

        ' Totals and tables are built only for the zoned roof; the domed branch has already
        ' written its own output.
        If Not (Roof_Slope > 10 And Bin.Roof_Type = "Domed") Then

            ' In the total row, blank strings keep the Object columns aligned with the
            ' descriptions. The sums are taken before the total is appended, so they cover only
            ' the zone rows.
            Desc_Pos.Add($"Total (+GCPi)")
            Cp_Pos.Add("")
            GCPi_Pos.Add("")
            A_pos.Add(A_pos.Sum)
            Press_Pos.Add("")
            Xc_Pos.Add("")
            List_Fz_Pos.Add(List_Fz_Pos.Sum)
            List_My_Pos.Add(List_My_Pos.Sum)

            Dim Table_Pos = New ClsTableData(Me, 2, $"{ASCE.Standard.WindLoadType} Press for {Desc_Roof} (+GCPi)", $"{ASCE.Standard.WindLoadType} Pressures for {Desc_Roof} (+GCPi)", LoadFac_String(ASCE.Standard.LF))

            Table_Pos.Cols.AddStrings(Desc_Pos, "Description")
            Table_Pos.Cols.AddCol("Cp",, Unit.None.Places3, 2, 1, Cp_Pos)
            Table_Pos.Cols.AddCol("GCPi",, Unit.None.Places3, 2, 1, GCPi_Pos)
            Table_Pos.Cols.AddDouble("Axy",, Unit.Area.Ft_m_2place, A_pos)
            Table_Pos.Cols.AddCol("Xc",, Unit.Length.Ft_m_3places, 2, 1, Xc_Pos)
            Table_Pos.Cols.AddCol("p", "Press", Unit.WindPress.Psf_KPa, 2, 1, Press_Pos)
            Table_Pos.Cols.AddDouble("Fz",, Unit.Force.Lb_N, List_Fz_Pos)
            Table_Pos.Cols.AddDouble("My",, Unit.Moment.Lbft_Nm, List_My_Pos)

            If Desc_Pos.Count > 0 Then
                Output.Add(Table_Pos.Output)
            End If
            Table_Pos = Nothing

            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Cp", Desc_Pos, Cp_Pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}GCPi", Desc_Pos, GCPi_Pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Axy", Desc_Pos, A_pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Xc", Desc_Pos, Xc_Pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}P", Desc_Pos, Press_Pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fz", Desc_Pos, List_Fz_Pos)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}My", Desc_Pos, List_My_Pos)

            Desc_Neg.Add($"Total (-GCPi)")
            Cp_Neg.Add("")
            GCPi_Neg.Add("")
            A_neg.Add(A_neg.Sum)
            Press_Neg.Add("")
            Xc_Neg.Add("")
            List_Fz_Neg.Add(List_Fz_Neg.Sum)
            List_My_Neg.Add(List_My_Neg.Sum)

            Dim Table_Neg = New ClsTableData(Me, 2, $"{ASCE.Standard.WindLoadType} Press for {Desc_Roof} (-GCPi)", , LoadFac_String(ASCE.Standard.LF))

            Table_Neg.Cols.AddStrings(Desc_Neg, "Description")
            Table_Neg.Cols.AddCol("Cp",, Unit.None.Places3, 2, 1, Cp_Neg)
            Table_Neg.Cols.AddCol("GCPi",, Unit.None.Places3, 2, 1, GCPi_Neg)
            Table_Neg.Cols.AddDouble("Axy",, Unit.Area.Ft_m_2place, A_neg)
            Table_Neg.Cols.AddCol("Xc",, Unit.Length.Ft_m_3places, 2, 1, Xc_Neg)
            Table_Neg.Cols.AddCol("p", "Press", Unit.WindPress.Psf_KPa, 2, 1, Press_Neg)
            Table_Neg.Cols.AddDouble("Fz",, Unit.Force.Lb_N, List_Fz_Neg)
            Table_Neg.Cols.AddDouble("My",, Unit.Moment.Lbft_Nm, List_My_Neg)

            ' These value-less Parameters only supply symbols and descriptions for the notes. p
            ' goes through CalcPressures so that its description shows the pressure formula.
            Dim Cp = New Parameter(Html.Subscript("C", "p"), "External Pressure Coefficient")
            Dim GCPi = New Parameter(Html.Subscript("GC", "pi"), "Internal Pressure Coefficient")
            Dim A = New Parameter(Html.Subscript("A", "xy"), "Horizontal Cross Sectional Area")
            Dim Xc = New Parameter(Html.Subscript("X", "c"), "Distance from Center to Force")
            Dim p = CalcPressures(Cp, False, False, G)
            Dim Fz = New Parameter(Html.Subscript("F", "z"), $"Vertical Force: {p}•{A}")
            Dim My = New Parameter(Html.Subscript("M", "y"), $"Moment due to Eccentricity: {Fz}•{Xc}")

            Table_Neg.Notes.Add2Col(Cp, GCPi)
            Table_Neg.Notes.Add2Col(A, Xc)
            Table_Neg.Notes.Add2Col(Fz, p)
            Table_Neg.Notes.Add(My)
            Table_Neg.Notes.AddLine({$"* X is direction of wind and Z is vertical"})
            Table_Neg.Notes.AddLine({$"* {"• Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface"}"})
            If Desc_Neg.Count > 0 Then
                Output.Add(Table_Neg.Output)
            End If
            Table_Neg = Nothing

            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Cp", Desc_Neg, Cp_Neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}GCPi", Desc_Neg, GCPi_Neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Axy", Desc_Neg, A_neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Xc", Desc_Neg, Xc_Neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}P", Desc_Neg, Press_Neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fz", Desc_Neg, List_Fz_Neg)
            ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}My", Desc_Neg, List_My_Neg)

        End If

        Return Output
    End Function

    ''' <summary>
    ''' Lateral wind forces on the roof projection, the cylinder strips and any legs, followed by
    ''' the base reactions. Each strip's force acts at its mid-height for the overturning moment.
    ''' The totals are combined with the shared roof and floor results.
    ''' </summary>
    Protected Function CalculateLateral() As ClsOutput_Collection


        'Generate Lists and Table
        Dim Output = New ClsOutput_Collection

        'Cylinder
        Dim Desc_Cyl As New List(Of String)

        Dim Elev_Top_Cyl As New List(Of Object)
        Dim Elev_Bot_Cyl As New List(Of Object)
        Dim Width_Cyl As New List(Of Object)
        Dim Cf_Cyl As New List(Of Object)
        Dim qz_Cyl As New List(Of Object)
        Dim Af_Cyl As New List(Of Double)
        Dim Fx_Cyl As New List(Of Double)
        Dim My_Cyl As New List(Of Double)

        ' Running these here lets CalculateLateral be called on its own. Their returned output is
        ' discarded and only the shared lists and fields are kept.
        If List_Fz_Pos.Count = 0 Then CalculateRoof()           ' Generate Roof Data
        If Floor_Fz_Max_Pos.IsZero(0.0001) Then CalculateFloor()           ' Generate Floor Data

        Output.AddHdr(1, $"{ASCE.Standard.WindLoadType} on {Me.Desc_Cyl}", $"{ASCE.Standard.WindLoadType} Pressures acting on {Me.Desc_Cyl}:")

        'Lists
        Dim Cf_List = Calc_Cf_Legs(Qh.Value, Output)
        Dim Cf1 As Double = Cf_List(0)
        Dim Cf2 As Double = Cf_List(1)
        Dim Cf_Cyl1 As Double = Calc_Cf_Cyl(Qh.Value, Output)     'Cylinder only no legs

        '___________________________BEGIN LEGS___________________________

        Dim C As Double
        ' C is the height at or below which strips are treated as legs; it is zero when there are
        ' no legs.
        If Bin.OnLegs Then
            C = Bin.C_Clearance.Feet
        Else
            C = 0.0
        End If

        ' Ht is the roof apex and Ht_Cyl the cylinder top, so the roof band exists only when the
        ' roof height is positive.
        Dim Ht As Double = Bin.Ht_Cyl_Top() + Bin.Roof_Ht.Feet
        Dim Ht_Cyl As Double = Ht - Bin.Roof_Ht.Feet
        '___________________________BEGIN CYLINDER (Zone: h>h>b)___________________________
        If Ht > Ht_Cyl Then
            Dim qz As Double = MainMenuGlobal.ASCE.Standard.Qz(, Ht)
            Dim Roof_Type As String = Bin.Roof_Type
            Dim Ac As Double      ' Area of the roof parallel to the ridge of the building
            ' Ac is the roof's vertical projected area facing the wind. A conical roof is a
            ' triangle ½·D·hroof; D = 20 ft with hroof = 5 ft gives 50 ft² and a listed width of
            ' 50/5 = 10 ft. A domed roof is a circular segment: the sector (q/2)·R² minus the
            ' triangle ½·D·X, where X is the distance from the arc centre to the chord. Other roof
            ' types leave Ac at zero.
            If Roof_Type = "Conical" Then
                ' ----Triangular roof with a center glr on Elevation h
                Ac = 0.5 * Bin.D_Dia.Feet * Bin.Roof_Ht.Feet
            ElseIf Roof_Type = "Domed" Then
                ' ----Circular segment roof with a center glr on Elevation h
                Dim R As Double = Calc_Arc_Radius(Bin.D_Dia.Feet, Bin.Roof_Ht.Feet)
                Dim q As Double = Calc_Arc_Total_Angle_Rad(Bin.D_Dia.Feet, R)
                Dim A1 As Double = (q / 2) * (R ^ 2)
                Dim X As Double = R * Math.Cos(q / 2)
                Ac = A1 - 0.5 * Bin.D_Dia.Feet * X
            ElseIf Roof_Type = "Flat" Then
                ' Flat = 0 force as Vertical Rigidity of the Membrane very low
                Ac = 0

            End If

            'Add To The LISTS
            Desc_Cyl.Add("Roof")
            Elev_Top_Cyl.Add(Ht)
            Elev_Bot_Cyl.Add(Ht_Cyl)
            Width_Cyl.Add(Ac / Bin.Roof_Ht.Feet)
            Cf_Cyl.Add(Cf_Cyl1)
            qz_Cyl.Add(qz)
            Af_Cyl.Add(Ac)
            ' Force is qz·G·Cf·Ac using the cylinder coefficient, with qz taken at the apex; the
            ' moment arm is the mid-height of the roof band.
            Fx_Cyl.Add(qz * G.Value * Cf_Cyl1 * Ac)
            My_Cyl.Add(Fx_Cyl.Last * 0.5 * (Elev_Top_Cyl.Last + Elev_Bot_Cyl.Last))

        End If


        ' Keeps elevations at or below the cylinder top within a 0.01 ft tolerance. The loop takes
        ' each entry as a strip top and the next as its bottom, so it needs Elev_List ordered from
        ' high to low. Fewer than two entries give no strips.
        Dim CylinderZone = Elev_List.Where(Function(x) x.IsLessThanOrEqual(Ht_Cyl, 0.01)).ToList


        'Cylinder Specifically For Cylinder (Zone: Ht_Cyl & Lower)
        'Between Elev Ht_Cyl and zero
        For I = 0 To CylinderZone.Count - 2
            Dim Elev_Top As Double = CylinderZone(I)
            Dim Elev_Bot As Double = CylinderZone(I + 1)
            Dim qz As Parameter = ASCE.Standard.Qz(, Elev_Top)
            ' A strip whose top is above the clearance counts as a full cylinder strip, D wide,
            ' with its force from ForceOther at the strip top.
            If Elev_Top > C Then ' --- Add To The LISTS
                Dim b As Double = Bin.D_Dia.Feet * (Elev_Top - Elev_Bot)
                Dim Fx As Double = MainMenuGlobal.ASCE.Standard.ForceOther(Elev_Top, Cf_Cyl1, b).Value
                Dim My As Double = Fx * (0.5 * (Elev_Top + Elev_Bot))

                Desc_Cyl.Add("Cylinder")
                Elev_Top_Cyl.Add(Elev_Top)
                Elev_Bot_Cyl.Add(Elev_Bot)
                Width_Cyl.Add(Bin.D_Dia.Feet.Value)
                Cf_Cyl.Add(Cf_Cyl1)
                qz_Cyl.Add(qz)
                Af_Cyl.Add(b)
                Fx_Cyl.Add(Fx)
                My_Cyl.Add(My)
            End If

            ' Strips at or below the clearance get one row per leg, at wind angles spaced 360/N
            ' apart. Angles that are multiples of 90° use the first leg coefficient and the others
            ' use the second. With 4 legs at 0, 90, 180 and 270, every leg uses Cf1. With 3 legs,
            ' 0° uses Cf1 while 120° and 240° use Cf2.
            If Bin.OnLegs And Elev_Top <= C Then       'Legs Add Section For (Between Elev Ht_Cyl and zero)
                Dim b As Double = Bin.W_Legs.Feet * (Elev_Top - Elev_Bot)
                For q As Double = 1 To Bin.N_Legs.All.Value
                    Dim Win_Dir As Double = (360 / Bin.N_Legs.All) * (q - 1)
                    Dim Cf As Double = If((Win_Dir / 90).IsEqual(Int(Win_Dir / 90), 0.01), Cf1, Cf2)
                    ' Leg force is qz·G·Cf times the leg width times the strip height, with qz at
                    ' the strip top.
                    Dim p As Double = qz * G.Value * Cf * b
                    Dim My = p * (0.5 * (Elev_Top + Elev_Bot))
                    Desc_Cyl.Add("Leg @ " & Win_Dir.ToString & " Deg")
                    '--True Value for element
                    Elev_Top_Cyl.Add(Elev_Top)
                    Elev_Bot_Cyl.Add(Elev_Bot)
                    Width_Cyl.Add(Bin.W_Legs.Feet.Value)
                    Cf_Cyl.Add(Cf)
                    qz_Cyl.Add(qz)
                    Af_Cyl.Add(b)
                    Fx_Cyl.Add(p)
                    My_Cyl.Add(My)
                Next
            End If
        Next

        'Total
        Desc_Cyl.Add("Total")
        ' Blank strings keep the descriptive columns aligned with the total row; the summed
        ' columns carry the totals that the reactions read through Last.
        Elev_Top_Cyl.Add("")
        Elev_Bot_Cyl.Add("")
        Width_Cyl.Add("")
        Cf_Cyl.Add("")
        qz_Cyl.Add("")
        'Addition
        Af_Cyl.Add(Af_Cyl.Sum)
        Fx_Cyl.Add(Fx_Cyl.Sum)
        My_Cyl.Add(My_Cyl.Sum)
        Dim Table_Pos = New ClsTableData(Me, 2, $"Lateral {ASCE.Standard.WindLoadType} Loads on {Me.Desc_Cyl}", Table_Title2:=LoadFac_String(ASCE.Standard.LF))
        Table_Pos.Cols.AddStrings(Desc_Cyl, "Description")
        Table_Pos.Cols.AddCol("Elev", "Top", Unit.Length.Ft_m_3places, 2, 1, Elev_Top_Cyl)
        Table_Pos.Cols.AddCol("Elev", "Bot", Unit.Length.Ft_m_3places, 2, 1, Elev_Bot_Cyl)
        Table_Pos.Cols.AddCol("Width",, Unit.Length.Ft_m_3places, 2, 1, Width_Cyl)
        Table_Pos.Cols.AddCol("qz",, Unit.WindPress.Psf_KPa, 2, 1, qz_Cyl)
        Table_Pos.Cols.AddCol("Cf",, Unit.None.Places3, 2, 1, Cf_Cyl)
        Table_Pos.Cols.AddDouble("Af",, Unit.Area.Ft_m_2place, Af_Cyl)
        Table_Pos.Cols.AddDouble(Html.Subscript("F", "x"),, Unit.Force.Lb_N, Fx_Cyl)
        Table_Pos.Cols.AddDouble(Html.Subscript("M", "y"),, Unit.Moment.Lbft_Nm, My_Cyl)

        Table_Pos.Notes.AddLine($"  Elev_Top = Top Elevation of Section         Elev_Bot = Bottom Elevation of Section")
        ' ForceOther is called with zeros only to print its formula description in the notes.
        Table_Pos.Notes.AddLine($"  Width    = Width of Member Exposed to Wind  Fx       = {ASCE.Standard.ForceOther(0, 0, 0).Description}")
        Table_Pos.Notes.AddLine("  Af       = Width * (Elev_Top-Elev_Bot)      My       = Fx * 0.5 * (Elev_Top + Elev_Bot)")
        ' The note about the 90° rule appears only for square legs, the one case with two
        ' different leg coefficients.
        If Bin.OnLegs And Not Bin.Legs_Round Then
            Table_Pos.Notes.AddLine("  Cf       = Force Coefficient, Legs use CfLN at 90 deg increments & CfLD elsewhere")
        Else
            Table_Pos.Notes.AddLine("  Cf       = Force Coefficient")
        End If
        Table_Pos.Notes.AddLine("  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")


        Output.Add(Table_Pos.Output)
        Table_Pos = Nothing

        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Elev_Top", Desc_Cyl, Elev_Top_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Elev_Bot", Desc_Cyl, Elev_Bot_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Width", Desc_Cyl, Width_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}qz", Desc_Cyl, qz_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Cf", Desc_Cyl, Cf_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Af", Desc_Cyl, Af_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fx", Desc_Cyl, Fx_Cyl)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}My", Desc_Cyl, My_Cyl)

        '____________________________________________________________________
        '                       REACTIONS
        'Now Compute(Add) The REACTIONs at base
        'Lists
        Dim Desc_Reaction As New List(Of String)
        Dim Fx_Reaction As New List(Of Double)
        Dim Fz_Reaction As New List(Of Double)
        Dim My_Reaction As New List(Of Double)

        ' Without legs there are two reaction rows, one per GCPi sign. Each row uses the same
        ' lateral total, and its moment is the roof moment plus the cylinder moment.
        If Not Bin.OnLegs Then 'Not on legs is MoreAccurate OF Force Distribution
            Desc_Reaction.Add("Reactions (+GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Pos.Last)
            My_Reaction.Add(List_My_Pos.Last + My_Cyl.Last)

            Desc_Reaction.Add("Reactions (-GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Neg.Last)
            My_Reaction.Add(List_My_Neg.Last + My_Cyl.Last)
        Else  'On legs is MoreAccurate OF Force Distribution if simplified  WE Add Cylinder Reactions to Floor Reactions
            ' With legs, each GCPi sign is paired with both the smaller and the larger floor
            ' force, giving four rows. The floor forces add to Fz only, not to My.
            Desc_Reaction.Add("Reactions (Floor CpMin & +GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Pos.Last + Floor_Fz_Min_Pos)
            My_Reaction.Add(List_My_Pos.Last + My_Cyl.Last)

            Desc_Reaction.Add("Reactions (Floor CpMax & +GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Pos.Last + Floor_Fz_Max_Pos)
            My_Reaction.Add(List_My_Pos.Last + My_Cyl.Last)

            Desc_Reaction.Add("Reactions (Floor CpMin & -GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Neg.Last + Floor_Fz_Min_Neg)
            My_Reaction.Add(List_My_Neg.Last + My_Cyl.Last)

            Desc_Reaction.Add("Reactions (Floor CpMax & -GCPi)")
            Fx_Reaction.Add(Fx_Cyl.Last)
            Fz_Reaction.Add(List_Fz_Neg.Last + Floor_Fz_Max_Neg)
            My_Reaction.Add(List_My_Neg.Last + My_Cyl.Last)
        End If

        ' One row per reaction case, each listing the lateral total, the vertical sum and the
        ' combined moment.
        Dim Table_Reaction = New ClsTableData(Me, 2, $"{ASCE.Standard.WindLoadType} Base Reactions for {Me.Desc_Cyl}", Table_Title2:=LoadFac_String(ASCE.Standard.LF))
        Table_Reaction.Cols.AddStrings(Desc_Reaction, "Description")
        Table_Reaction.Cols.AddDouble(Html.Subscript("F", "x"),, Unit.Force.Lb_N, Fx_Reaction)
        Table_Reaction.Cols.AddDouble("Fz",, Unit.Force.Lb_N, Fz_Reaction)
        Table_Reaction.Cols.AddDouble("My",, Unit.Moment.Lbft_Nm, My_Reaction)

        Table_Reaction.Notes.AddLine($"  Fx    = Lateral force on Cylinder")
        Table_Reaction.Notes.AddLine($"  Fz    = Vertical Force On Roof & Floor (If Applicable)")
        Table_Reaction.Notes.AddLine($"  My    = Combined overturning moment due To Roof/Floor And loads On cylinder")
        Table_Reaction.Notes.AddLine($"  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")

        Output.Add(Table_Reaction.Output)
        Table_Reaction = Nothing

        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fx", Desc_Reaction, Fx_Reaction)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fz", Desc_Reaction, Fz_Reaction)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}My", Desc_Reaction, My_Reaction)
        Return Output
    End Function


    ''' <summary>
    ''' Collects red FAIL headers for inputs outside the procedure's limits: mean height or diameter
    ''' above 120 ft, H/D outside 0.25 to 4, S/D above 1.25 for grouped bins, and a conical slope
    ''' above 30°. It only reports these; the calculation still runs.
    ''' </summary>
    Protected Function Validate() As ClsOutput_Collection

        Dim Output = New ClsOutput_Collection

        If Ht() > 120 Then
            Output.AddHdr(1, "Error H > 120 ft [36.5 m]", "Error: H > 120 ft [36.5 m] and so the limits of the procedure are exceeded", "The calculations will still be performed, but the designer should evaluate the applicability", "FAIL",, Colors.Red)
            Output.AddBlank()
        End If
        If Bin.D_Dia.Feet > 120 Then
            Output.AddHdr(1, "Error D > 120 ft [36.5 m]", "Error: D > 120 ft [36.5 m] and so the limits of the procedure are exceeded", "The calculations will still be performed, but the designer should evaluate the applicability", "FAIL",, Colors.Red)
            Output.AddBlank()
        End If
        If Hd_Ratio < 0.25 Or Hd_Ratio > 4 Then
            Output.AddHdr(1, "Error hd < 0.25 or hd > 4", "Error: hd < 0.25 OR hd > 4 and so the limits of the procedure are exceeded", "The calculations will still be performed, but the designer should evaluate the applicability", "FAIL",, Colors.Red)
            Output.AddBlank()
        End If
        If CBool(Bin.Group) AndAlso Sd_Ratio > 1.25 Then
            Output.AddHdr(1, "Error SD > 1.25", "Error: SD > 1.25 and so the limits of the procedure are exceeded", "The calculations will still be performed, but the designer should evaluate the applicability", "FAIL",, Colors.Red)
            Output.AddBlank()
        End If
        If Bin.Roof_Type = "Conical" And Bin.SlopeRoof.Value > 30 Then
            Output.AddHdr(1, "Error Slope > 30 Deg", "Error: Slope > 30 Deg and so the limits of the procedure are exceeded", "The calculations will still be performed, but the designer should evaluate the applicability", "FAIL",, Colors.Red)
            Output.AddBlank()
        End If

        Return Output.With

    End Function

#End Region 'Methods

End Class
