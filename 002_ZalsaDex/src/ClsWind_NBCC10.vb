' Computes NBCC 2010 wind pressures and member loads for a stack, and supplies a cylinder shape
' factor and an equivalent basic wind speed to the inherited wind framework. The user inputs are
' reference pressure q, importance factor Iw, exposure A or B, and an override of the dynamic
' criteria. Validate checks them each time Exposure is set, and FileIO reads or writes them.
' Calc_Wind_Press drives the work: given the riser, FEA model and a dynamic mode, it classifies
' the structure, builds the gust factor Cg from Calc_Ce, Calc_Turbulence, Calc_K and aerodynamic
' damping from a ClsWind_ASCE705 helper, then fills WindPress, List_qz and WindLoads and returns a
' report. Model heights are in feet and are converted to metres with 0.304801 before the metric
' formulas run.
Imports System.Windows
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add

<Serializable()> Public Class ClsWind_NBCC10
    Inherits WindBase
    Implements IStackWindStandard

    ''' <summary>
    ''' Backing field for Exposure; the property setter reruns Validate on every assignment,
    ''' including the reset made inside Calc_Ce.
    ''' </summary>
    Private _Exposure As String
    ''' <summary>
    ''' ASCE 7-05 helper; its V, Exposure, Category and Disable_STS_Wind are rewritten on every read
    ''' of the ASCE705 property.
    ''' </summary>
    Private _ASCE705 As ClsWind_ASCE705
    Private Imp_Text As String

    Public Overridable Property Title As String
    Public Overridable Property TitleUI As UIEntry
    Public Property Q As Units.WindPress
    Public Property Importance As Units.Dimensionless

    Public Property Exposure As String
        Get
            Return _Exposure
        End Get
        Set(value As String)
            _Exposure = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Only A and B are offered here, although Calc_Ce and Calc_K also handle C.
    ''' </summary>
    Public ReadOnly Property ExposureList As List(Of String)
        Get
            Return New List(Of String) From {"A", "B"}
        End Get
    End Property
    Public Property ExposureUI As UIDropDown

    Public Overridable ReadOnly Property DynamicCriteria As String
    Public Property Override_Flex_CriteriaValue As Boolean
    Public Property Override_Flex_Criteria As Units.Boolean
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, Q, Importance, ExposureUI, Override_Flex_Criteria}
        End Get
    End Property

    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' During lift analysis no checks run, so the errors cleared above stay cleared.
        If GlobalVars.IsLiftAnalysis Then Exit Sub
        Q.KPa.ValueMeets(">", 0, "", True, False, 0.01)
        Importance.Places3.ValueMeets(">=", 0.8, "", True, True, 0.01)
        Importance.Places3.ValueMeets("<=", 1.25, "", False, True, 0.01)
        If Override_Flex_Criteria Then
            Override_Flex_Criteria.AddWarning("This technically deviates from standard, designer must understand the risk.")
        End If
    End Sub


    ''' <summary>
    ''' V() in m/s is converted to mph and tagged with 3600 and 50, so callers such as ASCE705 and
    ''' Calc_Wind_Press can convert it to a 3-second, 50-year speed.
    ''' </summary>
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion("NBCC 2010", V() * Unit.Velocity.Mph_mPers.English_Per_Metric, 3600, 50, True)
        End Get
    End Property

    Public Property ASCE705 As ClsWind_ASCE705
        Get
            ' Recomputed on each read from the current q and exposure, so the helper follows the
            ' latest inputs; the other settings pin it to exposure C and category II with STS wind
            ' disabled.
            Dim v3 As Double = Basis.Convert_Wind_Speed(3, 50)
            With _ASCE705
                .V = v3
                .Exposure = "C"
                .Category = "II"
                .Disable_STS_Wind.Value = True
            End With
            Return _ASCE705
        End Get
        Set(value As ClsWind_ASCE705)
            _ASCE705 = value
        End Set
    End Property
    Public Property FileIOPrefix As String
    Public Property CodeName As String
    ''' <summary>
    ''' Order matters: Q, Importance and Override_Flex_Criteria must exist before Defaults runs,
    ''' because setting Exposure there calls Validate, which reads all three.
    ''' </summary>
    Public Sub New()
        Title = "Standard: NBCC 2010"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, Unit.String, Title, "National Building Code of Canada 2010", NameOf(TitleUI)) With {.Description = Title}
        Q = New Units.WindPress(Me, "q", "Wind Pressure", "Reference velocity pressure, based upon the probability of being exceeded in any one year of 1 in 50", PublicConst.Sign.UnSigned, NameOf(Q)) With {.DisplayUnitSystemOverride = "METRIC"}
        Imp_Text = MultiLine({
                             "Importance Factor for Wind Load per Table 4.1.7.1:",
                             "       Category                       Iw",
                             "       --------                      -----",
                             "         Low                          0.8",
                             "        Normal                        1.0",
                             "         High                         1.15",
                             "     Post-Disaster                    1.25"
                             })
        Importance = New Units.Dimensionless(Me, Html.Subscript("I", "w"), "Importance Factor", Imp_Text, PublicConst.Sign.UnSigned, NameOf(Importance))

        ExposureUI = New UIDropDown(Me, NameOf(Exposure), "Exposure", "A = Open Level, B = Suburban And Urban", NameOf(ExposureUI)) With {.Description = "Ground Roughness", .BindItemSource = NameOf(ExposureList)}

        ' Assigned through the backing field because DynamicCriteria is read-only; the text then
        ' becomes the override entry's description.
        _DynamicCriteria = "NBC Commentaries(Part 4 of Section B Figure I-1 indicates that if either H/w>4 **OR** 0.25Hz≤NF<1Hz **OR** H>60m then the structure is to follow the dynamic procedure. Since stacks are normally always slender, nearly every stack would meet the H/w>4 criteria and would be require to follow the dynamic procedure. Valretro has add this option so that when selected a structure is only considered dynamic when H/w>4 **AND** the Natural Frequency < 1 Hz.  Please note that there is no basis for this within the NBC code, the only basis is to be more similar to the criteria in ASCE 7."
        Override_Flex_Criteria = New Units.Boolean(Me, "Override", "Override Criteria that Structure is Dynamic if H/W>4 **OR** NF<1 Hz", DynamicCriteria, NameOf(Override_Flex_Criteria)) With {.BaseOverride = NameOf(Override_Flex_CriteriaValue)}
        _ASCE705 = New ClsWind_ASCE705 With {.Parent = Me}
        Defaults()
        Code_Wind = "Code_Wind_NBCC10"
        CodeName = "NBCC 2010"
        Header = "Wind NBCC 2010"
        FileIOPrefix = "NBCC10"
    End Sub

    ''' <summary>
    ''' Also run by the constructor; assigning Exposure here triggers Validate, so these values are
    ''' checked at once. q = 0.5 and Iw = 1.25 pass both range checks.
    ''' </summary>
    Public Sub Defaults()
        Q.KPa.Value = 0.5
        Importance.Places3.Value = 1.25
        Exposure = "A"
        Override_Flex_Criteria.Value = False
    End Sub

    ''' <summary>
    ''' The new instance has already applied Defaults, so only the inputs are overwritten before
    ''' CloneBase copies the inherited state. The override travels through its base value, and the
    ''' ASCE705 helper is created fresh rather than copied.
    ''' </summary>
    Public Function Clone() As ClsWind_NBCC10
        Dim NC As New ClsWind_NBCC10
        With NC
            .Title = Title
            .Q.Value = Q.Value
            .Importance.Value = Importance.Value
            .Exposure = Exposure
            .Override_Flex_CriteriaValue = Override_Flex_CriteriaValue
            CloneBase(NC)
            Return NC
        End With
    End Function

    ''' <summary>
    ''' Inverts q = 0.00065·V² to get a speed in m/s, then scales it by the square root of Ce at 10
    ''' m. Example: q = 0.5 kPa gives √769.2 ≈ 27.7 m/s; exposure A has Ce(10) = 1, so V ≈ 27.7,
    ''' while exposure B floors Ce(10) at 0.5, giving about 19.6 m/s.
    ''' </summary>
    Private Function V() As Double
        Return (Q.KPa / 0.00065) ^ 0.5 * Calc_Ce(10) ^ 0.5
    End Function


    ''' <summary>
    ''' Keys are the incoming prefix plus "NBCC10." plus the field name; the calls carry defaults of
    ''' 0, 0, "A" and False in turn.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix &= FileIOPrefix & "."
        Q.KPa.LineIO(prefix & "Q", 0)
        Importance.Places3.LineIO(prefix & "IMPORTANCE", 0)
        ValretroFileIO.LineIO(prefix & "EXPOSURE", Exposure, "A")
        Override_Flex_Criteria.All.LineIO(prefix & "OVERRIDE_FLEX_CRITERIA", False)
    End Sub

    ''' <summary>
    ''' Each terrain uses a power law floored at its value at that terrain's reference height: A is
    ''' (H/10)^0.28, floor 1.0; B is 0.5·(H/12.7)^0.5, floor 0.5; C is 0.4·(H/30)^0.72, floor 0.4.
    ''' Example: A at 60 m gives 6^0.28 ≈ 1.65, and B at 30 m gives 0.5·√2.36 ≈ 0.77.
    ''' </summary>
    Private Function Calc_Ce(H_m As Single) As Double
        'Reference: Fig I-17
        If Exposure <> "A" And Exposure <> "B" And Exposure <> "C" Then Exposure = "A"
        Dim Ce As Double
        Select Case Exposure
            Case "A"
                Ce = (H_m / 10) ^ 0.28
                If Ce < 1 Then Ce = 1
            Case "B"
                Ce = 0.5 * (H_m / 12.7) ^ 0.5
                If Ce < 0.5 Then Ce = 0.5
            Case "C"
                Ce = 0.4 * (H_m / 30) ^ 0.72
                If Ce < 0.4 Then Ce = 0.4
        End Select

        Return Ce
    End Function


    ''' <summary>
    ''' Integrates (4/3)·x/(1+x²)^(4/3), weighted by 1/(1+xH/457) and 1/(1+xW/122), from 0 to 914/H
    ''' by the trapezoid rule in about 1000 slices. Example: H = 100 m gives an upper limit of 9.14
    ''' and a slice width of 0.00914. Neither ByRef argument is changed.
    ''' </summary>
    Public Function Calc_Turbulence(ByRef H As Double, ByRef W As Double) As Double
        Dim B As Double
        Dim tot As Double = 0
        Dim X0 As Double = 914 / H
        Dim X1 As Double = 0
        Dim dx = (X0 - X1) / 1000

        ' The loop variable is Object, so the body's arithmetic is late bound; stopping at X0 - dx
        ' keeps x + dx within the upper limit.
        For x As Object = X1 To X0 - dx Step dx
            Dim Px0 = 4 / 3 * ((1 / (1 + (x * H) / 457)) * (1 / (1 + (x * W) / 122)) * (x / (1 + x ^ 2) ^ (4 / 3)))
            Dim Px1 = 4 / 3 * ((1 / (1 + ((x + dx) * H) / 457)) * (1 / (1 + ((x + dx) * W) / 122)) * ((x + dx) / (1 + (x + dx) ^ 2) ^ (4 / 3)))

            B = dx / 2 * (Px0 + Px1)
            tot += B
        Next

        Return tot
    End Function

    ''' <summary>
    ''' K is 0.08 for A, 0.10 for B and 0.14 for C; any other string leaves it at 0. When a
    ''' collection is passed, the value is also reported.
    ''' </summary>
    Private Function Calc_K(Optional ByRef Out As ClsOutput_Collection = Nothing) As Double
        Dim K As Double
        Select Case Exposure
            Case "A"
                K = 0.08
            Case "B"
                K = 0.1
            Case "C"
                K = 0.14
        End Select
        Out?.Add("K", "Surface Roughness Coefficient of Terrain", K, "NONE", Unit.None.Places3, "NONE")

        Return K
    End Function

    ''' <summary>
    ''' Converts feet to metres and delegates, using only the elevation and diameter; OverallHt_ft
    ''' is ignored. An omitted elevation becomes 0, which yields the floor value of Ce.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = Nothing, Optional WindElev_ft As Double = Nothing) As Parameter
        Return ShapeFactorCylinderMetric(WindElev_ft * 0.304801, OD_ft * 0.304801)
    End Function

    ''' <summary>
    ''' Param = D·√(Ce·q), with D in m and q in kPa. At or below 0.167, Cf is 1.2; above it, Cf
    ''' depends only on the stack's height-to-diameter ratio. Example: D = 0.2 m, Ce = 1 and q = 0.5
    ''' give Param ≈ 0.141, so Cf = 1.2; D = 1 m gives 0.707, so the ratio branch runs.
    ''' </summary>
    Private Function ShapeFactorCylinderMetric(Elev_m As Double, OD_m As Double) As Parameter

        Dim Ce = New Parameter(Html.Subscript("C", "e"), $"Exposure at Elevation {Unit.Elevation.Places3.SendStrToForm(Elev_m, "METRIC", True, False, "", False)}", Calc_Ce(Elev_m), Unit.None.Places3, "NONE")
        Dim Param = New Parameter("Param", $"Parameter:  D•({Q}•{Ce})" & Html.Superscript("", "0.5"), OD_m * (Ce * Q.KPa) ^ 0.5, Unit.None.Places3, "ENGLISH")

        Dim Cf As Parameter
        If Param <= 0.167 Then
            Cf = New Parameter(Html.Subscript("C", "f"), $"Shape factor for Param < 0.167 per {CodeName} Fig I-29", 1.2, Unit.None.Places3, "NONE")
        Else
            ' StackHt() is in feet and excludes Base_Dist, unlike H in Calc_Wind_Press.
            Dim Hs_m = StackHt() * 0.304801
            Dim L_D = Hs_m / OD_m
            Dim Value As Double
            ' Cf is 0.5 up to L/D = 1, rises linearly to 0.6 at 7 and to 0.7 at 25, and stays at
            ' 0.7 beyond. Example: L/D = 16 gives 0.6 + (9/18)·0.1 = 0.65.
            If L_D >= 25 Then
                Value = 0.7
            ElseIf L_D <= 1 Then
                Value = 0.5
            ElseIf L_D > 1 And L_D <= 7 Then
                Value = Interpolate_LinLin(1, L_D, 7, 0.5, 0.6, True)
            Else
                Value = Interpolate_LinLin(7, L_D, 25, 0.6, 0.7, True)
            End If
            Cf = New Parameter(Html.Subscript("C", "f"), $"Shape factor for Param > 0.167 per {CodeName} Fig I-25", Value, Unit.None.Places3, "NONE")
        End If

        ' Ce and Param are attached so the report shows them ahead of Cf.
        Cf.OutputPre.Add({Ce, Param})
        Return Cf
    End Function

    ''' <summary>
    ''' Averages each element's WindOD, weighted by its mid-height elevation, so higher elements
    ''' count more and one centred at 0 counts not at all. The foot result is converted to metres.
    ''' Example: centres at 5 and 15 ft with ODs of 4 and 2 ft give (20 + 30)/20 = 2.5 ft ≈ 0.762 m.
    ''' </summary>
    Public Function Calc_w() As Double
        Dim totArea_m As Double
        Dim totMoment_m As Double
        For I = 0 To FEA.RisElems.Count - 1
            Dim RE = FEA.RisElems(I)
            Dim El_Top = RE.Elevation
            Dim El_Bot = FEA.RisElems.ElBot(RE)
            Dim El_Ctr = 0.5 * (El_Top + El_Bot)

            totMoment_m += El_Ctr * RE.WindOD
            totArea_m += El_Ctr
        Next

        Dim w_m = totMoment_m * 0.304801 / totArea_m
        Calc_w = w_m

    End Function



    ''' <summary>
    ''' Stores the riser, model and mode for the inherited helpers and clears the earlier WindLoads
    ''' and WindPress, so each call replaces the previous results. Lined and Dummy are not read
    ''' here.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, Lined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection

        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode
        WindLoads.Clear()
        WindPress.Clear()
        Dim sHdr1 = "Wind Loads per National Building Code of Canada 2010 "
        Dim sHdr2 = "Pressures calculated based upon lowest natural frequency"
        Out.AddHdr(0, "Wind Pressures per NBCC 2010", sHdr1, sHdr2, "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Out.AddBlank()
        Out.Add(InputEcho)
        Out.AddBlank()

        ' Base_Dist is included so H matches the reference used for Ce_z in the element loop.
        Dim H_m = (StackHt() + GlobalVars.RefElevs.Base_Dist) * 0.304801
        Out.Add("H", "Overall Height of the Structure", H_m, "METRIC", Unit.Elevation.Places3)

        ' With no elements this returns Nothing rather than the partly filled report, which also
        ' keeps Calc_w from dividing 0 by 0.
        If FEA.RisElems.Count = 0 Then Return Nothing

        Dim w_m = Calc_w()
        Out.Add("W", "Effective Width of Structure (Ref Para 4.1.7.2.3)", w_m, "METRIC", Unit.Length.Ft_m_3places, "METRIC")

        Dim H_W = H_m / w_m
        Out.Add("H/W", "Aspect Ratio: H / W", H_W, "NONE", Unit.None.Places2, "NONE")

        Dim No = DynMode.Frequency
        Out.Add("No", "Natural Frequency of Structure for Mode # " & DynMode.ModeNum.ToString, No, "NONE", Unit.Dynamic.Hz, "NONE")

        Dim Dynamic As Boolean

        If Override_Flex_Criteria Then
            ' With the override, the structure is dynamic only when H/w > 4 and No < 1 Hz.
            If H_m / w_m > 4 And No < 1 Then
                Dynamic = True
                Dim sNote = MultiLine({
                                      "NBCC 2010 Commentaries (Part 4 of Section B) Figure I-1 indicates that if either H/w>4 **OR** NF < 1 Hz then" & vbCrLf &
                                      "                                            the structure is to follow the dynamic procedure.  Since stacks are normally always slender, nearly every stack would meet the" & vbCrLf &
                                      "                                            H/w > 4 criteria and would be required to follow the Dynamic Procedure.  The designer has elected to override this" & vbCrLf &
                                      "                                            criteria and so structures with H/w > 4 AND no < 1 Hz are considered to be flexible."})
                Out.AddBlank()
                Out.AddLine(sNote, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Out.AddBlank()
            Else
                Dynamic = False
            End If
            Out.Add("Dynamic", "Is H/w>4 and no < 1 Hz?", Boolean_To_String(Dynamic), "NONE", Unit.String, "NONE")
        Else
            ' Without the override, the structure is dynamic when No <= 1 Hz, H/w > 4 or H > 60 m.
            If No <= 1 Or H_m / w_m > 4 Or H_m > 60 Then
                ' The default test uses No <= 1 Hz, while the override uses strict No < 1 Hz, so
                ' exactly 1 Hz counts as dynamic only without the override.
                Dynamic = True
            Else
                Dynamic = False
            End If
            Out.Add("Dynamic", "Structure is considered dynamic if No <= 1 Hz or H / w > 4 or H > 60 m", Boolean_To_String(Dynamic), "NONE", Unit.String, "NONE")
        End If

        '------- Reference Fig I-17 
        Dim Ce_H = Calc_Ce(H_m)
        Out.Add("CeH", "Exposure at the top of the stack: Fig I-17", Ce_H, "NONE", Unit.None.Places3, "NONE")

        'Step One - Determination of Refence Pressure for Dynamic Buffeting
        '-------Reference to NBCC Appendix I pg I-38
        Dim Vref = 39.2 * (Importance.Places3 * Q.KPa) ^ 0.5
        ' Vref = 39.2·√(Iw·q) in m/s, and Vh scales it by √CeH. Example: Iw = 1.25 and q = 0.5
        ' give Vref ≈ 31.0 m/s; with CeH = 1.65, Vh ≈ 39.8 m/s.
        Dim Vh = Vref * (Ce_H) ^ 0.5
        ' V3 comes from Basis, which is built from V(), so it leaves out Iw and uses Ce at 10 m
        ' rather than at the top.
        Dim V3 = Basis.Convert_Wind_Speed(3, 50)

        Out.AddBlank()
        Out.Add("Vref", "Equivalent Wind Speed:  39.2 (Iw * q)^0.5  [14]", Vref, "METRIC", Unit.Velocity.Mph_mPers, "METRIC")
        Out.Add("Vh", "Mean Hourly Wind Speed at Top of Stack: Vref*(Ceh)^0.5  [13]", Vh, "METRIC", Unit.Velocity.Mph_mPers, "METRIC")
        Out.Add("V3", "Equivalent speed for 3 sec gust, 50 yr Recurrence", V3, "ENGLISH", Unit.Velocity.Mph_mPers, "METRIC")

        Out.AddBlank()
        ' The same speeds are listed again with the display system switched to ENGLISH, so both
        ' forms appear.
        Out.Add("Vref", "Equivalent Wind Speed:  39.2 (Iw * q)^0.5 [14]", Vref, "METRIC", Unit.Velocity.Mph_mPers, "ENGLISH")
        Out.Add("Vh", "Mean Hourly Wind Speed at Top of Stack: Vref*(Ceh)^0.5 [13]", Vh, "METRIC", Unit.Velocity.Mph_mPers, "ENGLISH")
        Out.Add("V3", "Equivalent speed for 3 sec gust, 50 yr Recurrence", V3, "ENGLISH", Unit.Velocity.Mph_mPers, "ENGLISH")
        Out.AddBlank()

        Dim Bs = DampCriteria(DynMode.ModeNum)
        Out.Add("Bs", $"Structural Damping for Mode # {DynMode.ModeNum.ToString}", Bs, "NONE", Unit.None.Places4, "NONE")


        ' Reading ASCE705 already pushes the converted speed; the explicit V and Riser assignments
        ' prepare the helper for Ba.
        ASCE705.V = V3
        ASCE705.Riser = Riser
        Dim Ba = ASCE705.Ba(_Riser, FEA, DynMode)
        Out.AddBlank()
        Out.AddLine("Calculate Aerodynamic Damping per ASCE 7-05:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)


        Out.Add({ASCE705.Rho, ASCE705.Dm, ASCE705.Cf, ASCE705.Ma, Ba})

        ' Beta feeds both v and COV; a larger Beta shrinks the resonant term S·F/Beta.
        Dim Beta = Bs + Ba.Value
        Out.AddBlank()
        Out.Add("Beta", "Total Damping:  Bs + Ba", Beta, "NONE", Unit.None.Places4, "NONE")
        Out.AddBlank()

        '------- REFERENCE Fig I-18
        Dim B = Calc_Turbulence(H_m, w_m)
        Out.Add("B", "Background Turbulence Factor (Fig I-18)", B, "NONE", Unit.None.Places3, "NONE")

        '------- Reference Table on Pg I and NBC
        Dim K = Calc_K(Out)

        '------- Reference Fig I-19
        Dim Ls_H As Single = 1 / (1 + 8 * No * (H_m) / (3 * Vh))
        ' Both reduction factors are held as Single. Example: No = 0.5 Hz, H = 60 m, W = 2 m and
        ' Vh = 39.8 m/s give 0.332 and 0.799, so S ≈ 1.047·0.332·0.799 ≈ 0.278.
        Dim Lw_H As Single = 1 / (1 + 10 * No * (w_m) / Vh)
        Dim S = (Math.PI / 3) * Ls_H * Lw_H
        Out.Add("S", "Size reduction factor (Fig I-19)", S, "NONE", Unit.None.Places3, "NONE")

        '------- Reference Fig I-20
        Dim xo = 1220 * No / Vh
        Out.Add("xo", "Parameter from Fig I-20 to calculate F", xo, "NONE", Unit.None.Places2, "NONE")

        ' With the same example, xo ≈ 610/39.8 ≈ 15.3, and F ≈ 234/235^(4/3) ≈ 0.16.
        Dim F = (xo ^ 2 / (1 + xo ^ 2) ^ (4 / 3))
        Out.Add("F", "Gust Energy Ratio (Fig I-20)", F, "NONE", Unit.None.Places3, "NONE")

        ' No is reduced by the share of the resonant term S·F in S·F + Beta·B.
        Dim v_value = No * ((S * F) / (S * F + Beta * B)) ^ 0.5

        Out.Add("v", "No * (s * F / (S * F + Beta * B))^0.5", v_value, "NONE", Unit.None.Places3, "NONE")

        Dim COV = ((K / Ce_H) * (B + S * F / Beta)) ^ 0.5

        Out.Add("COV", "((K / Ce) * (B + s * F / Beta))^0.5", COV, "NONE", Unit.None.Places3, "NONE")

        ' T is taken as 3600 s in gp = √(2 ln vT) + 0.577/√(2 ln vT). Example: v = 0.5 Hz gives ln
        ' 1800 ≈ 7.50 and √15.0 ≈ 3.87, so gp ≈ 4.02.
        Dim gp = (2 * Math.Log(v_value * 3600)) ^ 0.5 + 0.577 / (2 * Math.Log(v_value * 3600)) ^ 0.5

        Out.Add("gp", "Peak Factor of Loading Effect (Fig I-21)", gp, "NONE", Unit.None.Places3, "NONE")

        Dim Cg As Double
        ' The gust chain is always computed and reported, but only a dynamic structure uses it;
        ' otherwise Cg is fixed at 2. Example: gp = 4.02 and COV = 0.2 give Cg ≈ 1.80.
        If Dynamic = True Then
            Cg = 1 + gp * COV
            Out.Add("Cg", "Dynamic Structure: 1 + gp * COV", Cg, "NONE", Unit.None.Places3, "NONE")
        Else
            Cg = 2
            Out.Add("Cg", "Not a Dynamic Structure: 2", Cg, "NONE", Unit.None.Places3, "NONE")
        End If

        Dim dElev_m As New List(Of Object)
        Dim dCe As New List(Of Object)
        Dim dPress As New List(Of Object)
        Dim ElemHt_m As New List(Of Double)
        Dim ElemArea_m As New List(Of Double)
        Dim ElemTotArea_m As New List(Of Double)
        Dim ElemForce_N As New List(Of Double)

        ' Cleared together with WindPress, so after the loop both lists hold one psf pressure per
        ' element.
        List_qz.Clear()
        For I = 0 To FEA.RisElems.Count - 1
            Dim RE = FEA.RisElems(I)
            Dim El_Top_m = RE.Elevation
            Dim El_Bot_m = FEA.RisElems.ElBot(RE)
            ' Elevations and WindAreas.Total are in feet. Total is treated as a width that already
            ' includes the shape factor, so De_m·Area_m is the element's area in m².
            Dim De_m = (El_Top_m - El_Bot_m) * 0.304801
            Dim Area_m = RE.WindAreas.Total * 0.304801
            Dim TotArea_m = De_m * Area_m
            Dim Z_m = (El_Top_m + GlobalVars.RefElevs.Base_Dist) * 0.304801
            Dim Ce_z = Calc_Ce(Z_m)

            ' Iw·q·Ce_z·Cg gives kPa, and the 1000 below turns kPa·m² into newtons. Example:
            ' 1.25·0.5·1.2·1.8 = 1.35 kPa on 3 m² gives 4050 N.
            Dim q_Pa = Importance.Places3 * Q.KPa * Ce_z * Cg
            Dim F_N = 1000 * q_Pa * TotArea_m

            Dim q_psf = q_Pa * Unit.WindPress.Psf_KPa.English_Per_Metric
            WindPress.Add(q_psf)
            List_qz.Add(q_psf)

            dElev_m.Add(RE.Elevation)
            dCe.Add(Ce_z)
            ElemHt_m.Add(De_m)
            ElemArea_m.Add(Area_m)
            ElemTotArea_m.Add(TotArea_m)
            ElemForce_N.Add(F_N)
            dPress.Add(q_Pa)
            ' Force per metre of height becomes lb/ft by multiplying by 0.2248 lbf per N and
            ' dividing by 3.2808 ft per m. Example: 1000 N over 2 m is 500 N/m, about 34.3 lb/ft.
            WindLoads.AddMembUni_lb_per_ft("Wind Load", FEA.Members(I).Num, (F_N / De_m * 0.22480851934364907 / 3.280829131138021),
                                           "Wind")


        Next
        ' The appended sums form the table's total row; the elevation, Ce and pressure columns get
        ' no matching entry.
        ElemHt_m.Add(ElemHt_m.Sum)
        ElemTotArea_m.Add(ElemTotArea_m.Sum)
        ElemForce_N.Add(ElemForce_N.Sum)

        With New ClsTableData(Me, 0, "", Nothing, "", True, False, True)
            .Cols.AddCol("Elev", "", Unit.Elevation.Places3, 2, 1, dElev_m, "ENGLISH", "METRIC")
            .Cols.AddCol("Elev", "", Unit.Elevation.Places3, 2, 1, dElev_m, "ENGLISH", "ENGLISH")
            .Cols.AddDouble("Ht", "", Unit.Elevation.Places3, ElemHt_m, "METRIC", "METRIC")
            .Cols.AddDouble("Area", "", Unit.WindArea, ElemArea_m, "METRIC", "METRIC")
            .Cols.AddDouble("Total", "Area", Unit.Area.Ft_m_2place, ElemTotArea_m, "METRIC", "METRIC")
            .Cols.AddCol("Ce", "", Unit.None.Places3, 2, 1, dCe, "METRIC", "METRIC")
            .Cols.AddCol("Press", "", Unit.WindPress.Psf_KPa, 2, 1, dPress, "METRIC", "ENGLISH")
            .Cols.AddCol("Press", "", Unit.WindPress.Psf_KPa, 2, 1, dPress, "METRIC", "METRIC")
            .Cols.AddDouble("Force", "", Unit.Force.Lb_N, ElemForce_N, "METRIC", "ENGLISH")
            .Cols.AddDouble("Force", "", Unit.Force.Lb_N, ElemForce_N, "METRIC", "METRIC")
            .Notes.AddLine("Area       = Represents the effective width of each element incl shape factor")
            .Notes.AddLine("Total Area = Total wind area for each element:  Area * Ht")
            .Notes.AddLine("Ce         = Exposure factor based upon elevation per Fig I-17")
            .Notes.AddLine("Press      = Wind Pressure: q*Ce*Cg*Iw  (Shape factors incl in Wind Area) {Para 4.1.7.1}")
            .Notes.AddLine("Force      = Press * Total Area")
            Out.Add(.Output(Nothing, True))
        End With
        Return Out

    End Function
End Class
