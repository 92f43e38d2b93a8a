Imports ZalsaDex.PublicUnits

''' <summary>
''' Wind pressures and element loads per NBCC 2015. Only the title, the dynamic test and the
''' pressure calculation are redefined here; everything else comes from ClsWind_NBCC10.
''' </summary>
<Serializable>
Public Class ClsWind_NBCC15
    Inherits ZalsaDex.ClsWind_NBCC10

#Region "MAIN:"

    Public Overrides Property Title As String
        Get
            Return MyBase.Title
        End Get
        Set(value As String)
            MyBase.Title = value
        End Set
    End Property

    Public Overrides Property TitleUI As UIEntry
        Get
            Return MyBase.TitleUI
        End Get
        Set(value As UIEntry)
            MyBase.TitleUI = value
        End Set
    End Property

    ''' <summary>
    ''' Set only in the constructor. Printed in the report only when Override_Flex_Criteria is
    ''' selected.
    ''' </summary>
    Public Overrides ReadOnly Property DynamicCriteria As String

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order of this array is the order the entries are offered for input.
            Return New IEntry() {TitleUI, Q, Importance, ExposureUI, Override_Flex_Criteria}
        End Get
    End Property

    ' only defined to the NBCC10 objects can
    ' use the overridden UIEntries method
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            ' The speed passed is V at the 10 m reference height, in mph. Air density comes from
            ' the global stack system, not from this object's DampCriteria, and falls back to 0
            ' when no stack system exists.
            Return New ClsWindConversion("NBCC 2015", V(If(GlobalValretroStack.StackSys?.DampCriteria.Air_Dens, 0.0)) _
                                         * PublicUnits.Unit.Velocity.Mph_mPers.English_Per_Metric, 3600, 50, True)
        End Get
    End Property

#End Region

#Region "NEW:"

    ''' <summary>
    ''' Title is assigned before TitleUI is built, because TitleUI copies its current value.
    ''' </summary>
    Sub New()
        Title = "Standard: NBCC 2015"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "National Building Code of Canada 2015", NameOf(TitleUI)) With {.Description = Title}

        DynamicCriteria = "NBCC 2015 Commentaries(Part 4 of Section B Figure I-1 indicates that if either H/w>4 **OR** 0.25Hz<=NF<1Hz **OR** H>60m then the structure is to follow the dynamic procedure. Since stacks are normally always slender, nearly every stack would meet the H/w>4 criteria and would be require to follow the dynamic procedure. Valretro has add this option so that when selected a structure is only considered dynamic when H/w>4 **AND** the Natural Frequency < 1 Hz.  Please note that there is no basis for this within the NBCC code, the only basis is to be more similar to the criteria in ASCE 7."

        Defaults()

        Code_Wind = "Code_Wind_NBCC15"
        CodeName = "NBCC 2015"
        Header = "Wind NBCC 2015"

        ' file io
        FileIOPrefix = "NBCC15"

    End Sub

#End Region

#Region "CLONE:"

    ''' <summary>
    ''' Only the fields listed here are copied directly; everything else is copied by CloneBase.
    ''' </summary>
    Public Function Clone() As ClsWind_NBCC15

        Dim NewVals As New ClsWind_NBCC15

        With NewVals
            .Title = Title
            .Q.Value = Q.Value
            .Importance.Value = Importance.Value
            .Exposure = Exposure
            .Override_Flex_CriteriaValue = Override_Flex_CriteriaValue
        End With

        CloneBase(CType(NewVals, WindBase))

        Return NewVals

    End Function

#End Region

#Region "FUNCTIONS:"

    ' this function has the exact same equations as NBCC10 info
    ' see function in NBCC10 -- These functions are already updated to NBCC15
    Public Function V(AirDens As Double) As Double

        Dim Ce_root As Double
        Dim Vref_result As Double

        ' Ce is taken at 10 m. For exposure A that gives (10/10)^0.28 = 1, so V = Vref. For B or
        ' C, 0.5*(10/12.7)^0.5 = 0.44 is raised to the 0.5 floor, so V = 0.707*Vref.
        Ce_root = Calc_Ce(10, Exposure)
        Vref_result = Vref(AirDens)
        V = (Vref_result) * (Ce_root ^ 0.5)

    End Function

    Private Function Vref(AirDens As Double) As Double

        Dim AirDens_KgperCgm As Double

        AirDens_KgperCgm = AirDens * PublicUnits.Unit.Density.Pcf_kcm_4places.Metric_Per_English ' lb/ft^3 to kg/cm^3
        ' This is Vref = (2*I*q/ρ)^0.5, with q turned from kPa to Pa. Example: I = 1, q = 0.5 kPa,
        ' ρ = 1.2 gives (1000/1.2)^0.5 = 28.9 m/s.
        Vref = ((2 * CType(Importance, Parameter) * 1000 * Q.KPa) / AirDens_KgperCgm) ^ 0.5 ' KPa to Pa
    End Function

    ' this function has the exact same equations as NBCC10 info
    ' see function in NBCC10
    Private Function Calc_Ce(H As Single, _Exposure As String) As Single

        Const Heff As Single = 10 '' m

        Dim Alpha As Single

        'GLOBAL CONSTANT: EXPOSURE_OPEN = "A"
        '                 EXPOSURE_CLOSE = "B"

        If _Exposure <> "A" And _Exposure <> "B" And _Exposure <> "C" Then _Exposure = "A"

        ' Any exposure other than A, B or C has already been mapped to A, so one of these cases
        ' always assigns a value.
        Select Case _Exposure

            Case "A"
                ' Example: H = 30 m gives 3^0.28 = 1.36. The 2.5 cap is reached near H = 264 m,
                ' and anything below 10 m stays at 1.
                Calc_Ce = (H / Heff) ^ (0.28)
                If Calc_Ce < 1.0 Then Calc_Ce = 1
                If Calc_Ce > 2.5 Then Calc_Ce = 2.5

            Case "B", "C"

                ' Example: H = 50 m gives 0.5*(3.94)^0.5 = 0.99. The 0.5 floor holds up to 12.7 m
                ' and the 2.5 cap starts at 317.5 m.
                Alpha = 0.5 * (H / 12.7) ^ (0.5)
                Calc_Ce = Alpha
                If Calc_Ce < 0.5 Then Calc_Ce = 0.5
                If Calc_Ce > 2.5 Then Calc_Ce = 2.5

        End Select

    End Function

    ' this function has the exact same equations as NBCC10 info
    ' see function in NBCC10 - This function is already updated
    Private Function Calc_K(Optional ByRef Out As ClsOutput_Collection = Nothing) As Double

        ' declare here to avoid set but not used warning for ByRef Out
        Dim Alpha As Double
        'GLOBAL CONSTANT: EXPOSURE_OPEN = "A"
        '                 EXPOSURE_CLOSE = "B"


        Select Case Exposure
            Case "A"
                Alpha = 0.08
            Case "B", "C"
                Alpha = 0.1
        End Select

        ' When no collection is passed, K is returned without writing a report row.
        Out?.Add("K", "Surface Roughness Coefficient of Terrain", Alpha, "NONE", PublicUnits.Unit.None.Places3, "NONE")

        Return Alpha

    End Function

    ' this function has the exact same equations as NBCC10 info
    ' see function in NBCC10
    ' 1st call to pre-calc section of output builder - which goes to this function
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, Lined As Boolean, Dummy As Boolean _
                                             , _DynMode As ClsDynMode) As ClsOutput_Collection

        Dim Out As New ClsOutput_Collection

        ' Stored on the instance because the rest of the method reads the fields (FEA.RisElems,
        ' DynMode.ModeNum), not the parameters.
        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode

        ' 1ST OCCURENCE OF CALCULATION of wind pressures / loads
        WindLoads.Clear()
        ' Both lists are emptied on every call so that repeated runs do not append to earlier
        ' results.
        WindPress.Clear()

        Out.AddHdr(0, $"Wind Pressures per {CodeName}", $"Wind Loads per National Building Code of Canada ",
                   $"Pressures calculated based upon lowest natural frequency", "NEUTRAL")

        Out.AddBlank()
        Out.Add(InputEcho)

        Out.AddBlank()

        ' Par A: ***39-15: Calculate these initial values here, so they are run the 1st time 
        ' code reference = Para 4.1.7.3(11)
        Dim Para_Os As New Parameter("H", "Overall Height of the Structure", (StackHt() + GlobalVars.RefElevs.Base_Dist) _
                                * 0.304801, PublicUnits.Unit.Elevation.Places3, "METRIC")

        ' the wind calc uses the local elevation of the element as well as each section 
        ' of the stack that has different O.D when calculating the wind pressures 
        ' code reference = Para 4.1.7.3(12)
        If FEA.RisElems.Count = 0 Then Return Nothing
        ' This point is reached only when at least one element exists. With none, the method has
        ' already returned Nothing, leaving WindLoads and WindPress empty.
        Dim Para_Ws As New Parameter("W", $"Effective Width of Structure [{Ref.Sec}4.1.7.2.3]", Calc_w(), _
                                PublicUnits.Unit.Length.Ft_m_3places, "METRIC")

        ' Both values are in metres, and H includes the base distance. Example: 45 m / 3 m = 15,
        ' which is above 4.
        Dim Para_AsperW As New Parameter("H/W", $"Aspect Ratio: {Para_Os}/{Para_Ws}", Para_Os / Para_Ws, PublicUnits.Unit.None.Places2)

        ' Dynamic Modes
        Dim Para_NaturalFreq As New Parameter(Html.Subscript("N", "o"), "Natural Frequency of Structure for Mode # " _
                                         & DynMode.ModeNum.ToString(), DynMode.Frequency(), PublicUnits.Unit.Dynamic.Hz)

        'Code Ref = 4.17.7.3(12)
        'having issues with NBCCW2015V10 -- it calculates dynamic the same way NBCCW10 -- but commentary
        ' appears to call for a the and to an or due to calc fixes.  ASCE7 would require an and. -- This method
        ' is a 'half-way' fix -- which returns dynamic calculation if one of the following is true:
        ' f < 1 and H/w>4  '' '       2/14/20

        Out.Add({Para_Os, Para_Ws, Para_AsperW, Para_NaturalFreq})

        Dim flex_calc As Boolean

        ' Example: H = 45 m, W = 3 m, f = 1.5 Hz. The default rule makes this dynamic because H/W
        ' = 15 > 4. The override makes it static, because it also needs f < 1, and it ignores the
        ' 60 m height test entirely.
        If CBool(Override_Flex_Criteria) = True Then
            Out.AddBlank()
            Out.AddLineMulti(DynamicCriteria)
            Out.AddBlank()
            If Para_NaturalFreq < 1 And Para_Os / Para_Ws > 4 Then
                flex_calc = True
            Else
                flex_calc = False
            End If
            Out.Add("Dynamic", "Is H/W>4 and no < 1 Hz?", ValretroFunctions.Boolean_To_String(flex_calc), PublicUnits.Unit.String)
        Else
            'Par B
            If Para_NaturalFreq < 1 Or Para_Os / Para_Ws > 4 Or Para_Os > 60 Then
                flex_calc = True
            Else
                flex_calc = False
            End If
            Out.Add("Dynamic", "Structure is dynamic if No < 1 Hz OR  H/w>4 OR H>60 m", ValretroFunctions.Boolean_To_String(flex_calc), PublicUnits.Unit.String)
        End If


        'Par C
        ' This is done separately from the 1st time for each element since it requires the elevation of the element,
        ' but specific to top of structure 
        ' assuming top of structure is always the max elevation
        ' Code Ref = Para 4.1.7.8
        Dim Para_Cet As New Parameter(Html.Subscript("C", "eH"), "Exposure at the top of the stack: Para 4.1.7.8", _
                                      Calc_Ce(Para_Os.Value, Exposure), PublicUnits.Unit.None.Places3)


        Out.AddBlank()


        ' Air density is kept in lb/ft³ and converted to kg/m³ here so the speeds come out in m/s.
        Dim Para_AirDens As New Parameter("ρ", "Air density", DampCriteria.Air_Dens _
                                     * PublicUnits.Unit.Density.Pcf_kcm_4places.Metric_Per_English, PublicUnits.Unit.Density.Pcf_kcm_4places, "METRIC")
        ' Code Ref = Para 4.1.7.8
        Dim Para_Vref As New Parameter(Html.Subscript("V", "ref"), $"Equivalent Wind Speed: (2•{Importance}•{Q}/{Para_AirDens}){Html.Superscript("0.5")}  [4.1.7.8]", _
                       ((2 * Importance.Places3 * 1000 * Q.KPa) / Para_AirDens) ^ (0.5), Unit.Velocity.Mph_mPers, "METRIC")
        ' This equals Vref*(CeH)^0.5. Example: Vref = 28.9 m/s and CeH = 1.36 give Vh = 33.7 m/s.
        Dim Para_Vhx As New Parameter(Html.Subscript("V", "h"), $"Mean Hourly Wind Speed @ Top:(2•{Importance}•{Q}•{Para_Cet}/{Para_AirDens}){Html.Superscript("0.5")} [{Ref.Sec}4.1.7.8]", _
                       ((2 * Importance.Places3 * (Q.KPa * 1000) * Para_Cet) / Para_AirDens) ^ (0.5), PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")

        Dim Para_V3 As New Parameter(Html.Subscript("V", "3"), $"Equivalent speed for 3 sec gust, 50 yr Recurrence", _
                                     Me.Basis.Convert_Wind_Speed(3, 50), Unit.Velocity.Mph_mPers, "ENGLISH")

        Out.Add({Para_AirDens, Para_Vref, Para_Vhx, Para_V3})

        Out.AddBlank()

        ' In metric runs, the English equivalents of the same four values are listed as well.
        If GlobalVars.UnitsGlobal = "METRIC" Then
            Out.Add(Para_AirDens.Output("ENGLISH", True))
            Out.Add(Para_Vref.Output("ENGLISH", True))
            Out.Add(Para_Vhx.Output("ENGLISH", True))
            Out.Add(Para_V3.Output("ENGLISH", True))

            Out.AddBlank()
        End If

        ' BASIC WIND SPEED
        ASCE705.V = Para_V3
        ' V3 is assigned to ASCE705 before Ba, the damping added to the structural damping below,
        ' is taken from that object.
        Dim Para_Ba As Parameter = ASCE705.Ba(Riser, FEA, DynMode)

        ' Structural Damping
        Dim Para_Damp As New Parameter(Html.Subscript("β", "s"), "Structural Damping for Mode # " _
                             & DynMode.ModeNum.ToString(), DampCriteria(DynMode.ModeNum), PublicUnits.Unit.None.Places4)

        ' Total Damping Coefficient
        Dim Para_Beta As New Parameter("β", $"Total Damping: {Para_Damp}+{Para_Ba}", (Para_Damp + Para_Ba), PublicUnits.Unit.None.Places4)

        Out.Add({Para_Ba, Para_Damp, Para_Beta})

        Out.AddBlank()

        ' Code Ref = Para 4.1.7.8(4)
        Dim Para_Bz As New Parameter("B", _
                                             "Background Turbulence Factor [Para 4.1.7.8(4)]", Calc_Turbulence(Para_Os.Value, Para_Ws.Value), PublicUnits.Unit.None.Places3)

        Out.Add(Para_Bz)

        ' K is 0.08 for exposure A and 0.1 for B or C. This call also writes the K row into the
        ' report.
        Dim k As Double = Calc_K(Out)

        ' blocking terms, not replusive -- no apparent change to the natural frequency given this change in for NBCCW2015 V10
        ' code reference = 4.1.7.8.(4)
        Dim NF_Term1 As New Parameter("Term1", $"1/[1+(8•{Para_NaturalFreq}•{Para_Os}/(3•{Para_Vhx})]",
                      1 / (1 + 8 * Para_NaturalFreq * Para_Os / (3 * Para_Vhx)), PublicUnits.Unit.None.Places3, "ENGLISH")
        ' Example: f = 0.8 Hz, H = 45 m, W = 3 m, Vh = 30 m/s. Term1 = 1/(1+3.2) = 0.238 and Term2
        ' = 1/(1+0.8) = 0.556, so S = (π/3)*0.238*0.556 = 0.139.
        Dim NF_Term2 As New Parameter("Term2", $"1/[1+(10•{Para_NaturalFreq}•{Para_Ws}/{Para_Vhx})]",
                         1 / (1 + 10 * Para_NaturalFreq * Para_Ws / Para_Vhx), PublicUnits.Unit.None.Places3, "ENGLISH")

        ' Size reduction factor
        Dim Para_Size As New Parameter("S", $"Size Fac: (π/3)({NF_Term1.Description})({NF_Term2.Description}) [{Ref.Sec}4.1.7.8(4)]", _
                  (Math.PI / 3) * NF_Term1 * NF_Term2, PublicUnits.Unit.None.Places3)


        ' Gust Energy Ratio
        ' Code Ref = Para 4.1.7.8(4)
        ' denominator -- was missing a ^2 -- see NBCC2015W10 History V1.03
        Dim Para_Xo As New Parameter(Html.Subscript("x", "o"), $"Parameter to calculate F: 1220•{Para_NaturalFreq}/{Para_Vhx} [Para 4.1.7.8(4)]", _
                            ((1220 * Para_NaturalFreq) / Para_Vhx), PublicUnits.Unit.None.Places2)
        ' Code Ref = Para 4.1.7.8(4)
        ' denominator -- was missing a ^2 -- see NBCC2015W10 History V1.03
        Dim Para_Fz As New Parameter("F", $"Gust Energy Ratio: {Para_Xo.Superscript("2")}" & _
                       $"/(1+{Para_Xo.Superscript("2")}){Html.Superscript("4/3")}" & _
                       $" [{Ref.Sec}4.1.7.8(4)]", ((Para_Xo ^ 2) / ((1 + Para_Xo ^ 2) ^ (4 / 3))), PublicUnits.Unit.None.Places3)

        ' Code Ref = Para 4.1.7.8(4)
        ' numerator is squared ^2 in equation but not defined -- see NBCC2015W10 History V1.03
        Dim Para_Bmod As New Parameter("ν", $"{Para_NaturalFreq}" & _
                       $"•[{Para_Size}•{Para_Fz}/({Para_Size}•{Para_Fz}+{Para_Beta}" & _
        $"•{Para_Bz})]{Html.Superscript("0.5")}  [{Ref.Sec}4.1.7.8(4)]", ((Para_NaturalFreq * ((Para_Size * Para_Fz) _
                       / ((Para_Size * Para_Fz) + (Para_Beta * Para_Bz))) ^ 0.5)), PublicUnits.Unit.None.Places3)

        ' Example continued: xo = 1220*0.8/30 = 32.5, so F = 32.5²/(1+32.5²)^(4/3) = 0.098.
        Dim Para_COV As New Parameter("COV", $"[({k}/{Para_Cet})•({Para_Bz}+{Para_Size}" & _
          $"•{Para_Fz}/{Para_Beta})]{Html.Superscript("0.5")} [{Ref.Sec}4.1.7.8(4)]", _
             ((k / Para_Cet) * (Para_Bz + Para_Size * Para_Fz / Para_Beta)) ^ 0.5, PublicUnits.Unit.None.Places3)

        ' Code Ref = Para 4.1.7.8(4)
        Dim Para_gp As New Parameter(Html.Subscript("g", "p"), $"Peak Factor: [2•Log({Para_Bmod}•3600)]{Html.Superscript("0.5")}" & _
                    $"+0.577/[2•Log({Para_Bmod}•3600)]{Html.Superscript("0.5")}" & _
                    $" [{Ref.Sec}4.1.7.8(4)]", ((2 * Math.Log(Para_Bmod * 3600)) ^ 0.5 + 0.577 / (2 * Math.Log(Para_Bmod * 3600)) ^ 0.5), PublicUnits.Unit.None.Places3)


        ' COV and gp are always computed and reported, but they affect Cg only when flex_calc is
        ' True. gp uses the natural log and needs ν*3600 > 1 to be finite.
        Dim Para_Cg As Parameter

        If flex_calc = True Then
            ' Code Ref = Para 4.1.7.8(4)
            Para_Cg = New Parameter(Html.Subscript("C", "g"), $"Dynamic Structure: 1+{Para_gp}•{Para_COV}  [{Ref.Sec}4.1.7.8(4)]", _
                                        (1 + Para_gp * Para_COV), PublicUnits.Unit.None.Places3)

        Else

            ' Static structures use the fixed gust factor Cg = 2, whatever the values of gp and
            ' COV.
            Para_Cg = New Parameter(Html.Subscript("C", "g"), "Not a Dynamic Structure: 2", 2, PublicUnits.Unit.None.Places3)

        End If

        Out.Add({Para_Size, Para_Xo, Para_Fz, Para_Bmod, Para_COV, Para_gp, Para_Cg})

        ' 'Code Ref = Para 4.1.7.8(12)

        ' Lists required for the data tables
        Dim ElevList As New List(Of Object)
        Dim HtList As New List(Of Double)
        Dim CeList As New List(Of Object)
        Dim WindAreaList As New List(Of Object)
        Dim Qz_List As New List(Of Object)
        Dim ElemWindAreaList As New List(Of Double)
        Dim WindForceList As New List(Of Double)


        ' List_qz holds the same psf values as WindPress and is rebuilt on every call.
        List_qz.Clear()

        ' Zx also indexes FEA.Members, so Members must have at least as many entries as RisElems,
        ' in the same order.
        For Zx = 0 To FEA.RisElems.Count - 1

            Dim Cez As Double
            Dim qz As Double '' kpa
            Dim WindLoad As Double

            With FEA.RisElems(Zx)

                ' Code Ref = 4.1.7.8 - pertains to the overall height or top of the stack in equations (see defined section), 
                ' not each element 
                Dim Elevx As Double
                Dim ElemElevBot As Double
                Dim ElemLengthCm As Double
                Dim ElemArea_m2 As Double
                Dim Element_i_area_m2 As Double
                Dim Elev_m As Double


                ' element top elevation
                Elevx = .Elevation
                ' element bottom elevation
                ElemElevBot = FEA.RisElems.ElBot(FEA.RisElems(Zx))

                ' element length in meters
                ElemLengthCm = (Elevx - ElemElevBot) * 0.304801
                ' sum the wind areas with form factors: - Code Ref = Para 4.1.7.3(12)
                ElemArea_m2 = .WindAreas.Total * 0.304801

                ' do not need to multiply the element area by diameter - the wind area
                ' already includes the wind area multiplier
                Element_i_area_m2 = ElemArea_m2 * ElemLengthCm

                ' Measured from the same datum as the overall height (base distance included). Ce
                ' is taken at the element's top elevation.
                Elev_m = (Elevx + GlobalVars.RefElevs.Base_Dist) * 0.304801

                ' Code Ref = 4.1.7.8 - pertains to the overall height or top of the stack in equations (see defined section), 
                ' not each element 
                ' code reference = Para 4.1.7.8
                Cez = Calc_Ce(Elev_m, Exposure)
                ' exposure factor for each elevation along stack, not at the top of the stack.
                ' Code Ref = Para 4.1.7.8 
                qz = CType(Importance, Parameter) * Q.KPa * Cez * Para_Cg
                ' q in kPa times area in m² gives kN; the factor 1000 gives N, which is what the
                ' force column reads as metric.
                WindLoad = qz * 1000 * Element_i_area_m2 ' kpa *  m * m = KN
                ' WINDPRESS UNITS: kPa
                WindPress.Add(qz * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric)

                List_qz.Add(qz * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric)

                ' Build data tables list objects:
                ElevList.Add(Elevx)
                CeList.Add(Cez)
                HtList.Add(ElemLengthCm)
                WindAreaList.Add(ElemArea_m2)
                WindForceList.Add(WindLoad)
                Qz_List.Add(qz)
                ElemWindAreaList.Add(Element_i_area_m2)

                ' The load is converted from N per metre to lb per foot. Example: 1000 N over 2 m
                ' = 500 N/m = 112.4 lbf/m = 34.26 lb/ft.
                WindLoads.AddMembUni_lb_per_ft("Wind Load", FEA.Members(Zx).Num, WindLoad / ElemLengthCm _
                                                * 0.22480851934364907 _
                                                / 3.280829131138021, "Wind")
            End With
        Next

        ' Create Totals for lists 
        ElevList.Add("Total")
        ' Placeholders keep every list at element count + 1 so the totals row lines up across all
        ' columns.
        WindAreaList.Add("")
        CeList.Add("")
        Qz_List.Add("")
        HtList.Add(HtList.Sum())
        ElemWindAreaList.Add(ElemWindAreaList.Sum())
        WindForceList.Add(WindForceList.Sum())

        Dim Ref_Ht As New Parameter("Ht", "Height of Element")
        Dim Ref_ElemWindArea As New Parameter("Area", "Effective Width of Element incl Shape Factor")
        Dim Para_Ain As New Parameter(Html.Subscript("A", "tot"), $"Total wind area for each element: {Ref_ElemWindArea}•{Ref_Ht}")
        Dim Para_Cez As New Parameter(Html.Subscript("C", "e"), $"Exposure Factor @ Elevation [{Ref.Sec}4.1.7.8]")
        Dim Para_qz As New Parameter("P", $"Wind Pressure: {Q}•{Para_Cez}•{Para_Cg}•{Importance}  (Shape factors incl in Wind Area) [{Ref.Sec}4.1.7.3]")

        Dim Para_WindForce As New Parameter("F", $"Wind Force: {Para_qz}•{Para_Ain}")

        ' build table template for combined default and specificied message on lines below / bottom of the table
        Dim RT As New Reports.Add.ClsTableData(Me, 1, "Wind Pressures")

        With RT
            ' data table:  lists require object type
            .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevList, "ENGLISH", "METRIC")
            ' The first unit argument is the stored unit (elevations are in feet, the rest in
            ' metric); the second is the display unit. Paired columns show one list in both
            ' systems.
            .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevList, "ENGLISH", "ENGLISH")
            .Cols.AddDouble("Ht", "", PublicUnits.Unit.Elevation.Places3, HtList, "METRIC", "METRIC")
            .Cols.AddCol($"{Ref_ElemWindArea}", "", PublicUnits.Unit.WindArea, 2, 1, WindAreaList, "METRIC", "METRIC")
            .Cols.AddDouble($"{Para_Ain}", "", PublicUnits.Unit.Area.Ft_m_2place, ElemWindAreaList, "METRIC", "METRIC")
            .Cols.AddCol($"{Para_Cez}", "", PublicUnits.Unit.None.Places3, 2, 1, CeList, "METRIC", "METRIC")

            .Cols.AddCol($"{Para_qz}", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, Qz_List, "METRIC", "ENGLISH")
            .Cols.AddCol($"{Para_qz}", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, Qz_List, "METRIC", "METRIC")

            .Cols.AddDouble($"{Para_WindForce}", "", PublicUnits.Unit.Force.Lb_N, WindForceList, "METRIC", "ENGLISH")
            .Cols.AddDouble($"{Para_WindForce}", "", PublicUnits.Unit.Force.Lb_N, WindForceList, "METRIC", "METRIC")

            ' required when using cols add double or cold and add string functions
            .Notes.Add2Col(Ref_Ht, Ref_ElemWindArea, Para_Ain, Para_Cez, Para_qz, Para_WindForce)
        End With

        Out.Add(RT.Output)

        RT = Nothing

        Return Out

    End Function

#End Region

End Class
