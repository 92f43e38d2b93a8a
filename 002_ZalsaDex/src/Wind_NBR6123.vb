<Serializable>
Public Class Wind_NBR6123
    Inherits WindBase
    Implements IStackWindStandard


    Public Property Title As String
    Public Property TitleUI As UIEntry


    ''' <summary>
    ''' Tooltip texts for the UI entries; they are filled and consumed only in the constructor.
    ''' </summary>
    Private TT_V As String
    Private _Vo As Double
    Public Property Vo As Double
        Get
            Return _Vo
        End Get
        Set
            _Vo = Value
            ' Each assignment clears and rebuilds every error through Validate, so an invalid Vo
            ' is flagged as soon as it is set.
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Vo is kept in English units and converted to m/s here for every formula. For the default Vo
    ''' of 50 mph this is about 22.35 m/s.
    ''' </summary>
    Private ReadOnly Property Vo_metric As Double
        Get
            Return PublicUnits.Unit.Velocity.Mph_mPers.Metric_Per_English * Vo
        End Get
    End Property

    Public Property VoUI As UIEntry


    Private TT_S1 As String
    Public Property S1 As Units.Dimensionless


    Private TT_S3 As String
    Public Property S3 As Units.Dimensionless


    Private TT_Text As String
    Private _Category As String
    Public Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            ' The setter does not check the value against CategoryList. Any string other than I,
            ' II, III or IV falls into the Case Else branches of Calc_S2, Calc_Dyn_b and
            ' Calc_Dyn_p, which use the Category V coefficients.
            _Category = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Item source for the category dropdown, bound by name in the constructor. A new list is built
    ''' on every read.
    ''' </summary>
    Public ReadOnly Property CategoryList As List(Of String)
        Get
            Return New List(Of String) From {"I", "II", "III", "IV", "V"}
        End Get
    End Property
    Public Property CategoryUI As UIDropDown


    Private TT_Dyn As String
    Public Property AlwaysDyn As Units.Boolean


    <NonSerialized> Private Riser As ClsRiser

    ''' <summary>
    ''' S1, S3 and AlwaysDyn are unit objects that act as their own entries, while Vo and Category
    ''' are exposed through VoUI and CategoryUI.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, VoUI, S1, S3, CategoryUI, AlwaysDyn}
        End Get
    End Property
    Public Overrides Sub Validate()
        ' Clears all errors first so each run reports only the current state. The checks then
        ' require Vo above zero, note any S1 other than 1, and hold S3 between 0.83 and 1.1.
        Me.ClearErrorsAll()
        ValueMeets("Vo", Vo, ">", 0, PublicUnits.Unit.Velocity.Mph_mPers, Header, "", True, False, 0.01)
        Me.S1.Places3.ValueMeets("=", 1.0, $"{S1} is typically 1 for relatively flat ground, just verify that you intended to use the value specified since it is not 1.", True, True, 0.01)
        Me.S3.Places3.ValueMeets(">=", 0.83, "", True, True, 0.01)
        Me.S3.Places3.ValueMeets("<=", 1.1, "", False, True, 0.01)

        ' An unchecked AlwaysDyn only produces this warning; Calc_Wind_Press then chooses the
        ' dynamic path from the frequency alone.
        If Not AlwaysDyn Then AlwaysDyn.AddWarning("Recommend that all stacks be treated as dynamic to be conservative.")

    End Sub


    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            ' Built fresh on each read from the current Vo. The 3 and 50 match the 3-second gust
            ' and 50-year recurrence stated in the Vo tooltip.
            Return New ClsWindConversion("NBR 6123 1988", Vo, 3, 50, True)
        End Get
    End Property


    ''' <summary>
    ''' Builds each tooltip, then the UI object that carries it, and assigns the defaults last.
    ''' </summary>
    Sub New()

        Title = "Standard: NBR 6123"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "v", NameOf(TitleUI)) With {.Description = Title}

        TT_V = ValretroFunctions.MultiLine({
            "The basic wind speed, Vo, and the speed is defined as a once in 50 year velocity, ",
            "that occurs over a 3 sec gust duration, at an elevation of 10 m above grade.",
            "Reference Para 5.1"})
        VoUI = New UIEntry(Me, NameOf(Vo), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Velocity.Mph_mPers, NameOf(Vo), TT_V, NameOf(VoUI)) With {.Description = "Basic Wind Speed"}

        TT_S1 = ValretroFunctions.MultiLine({
            "Topography factor taking into consideration topographic features such as hills,",
            "valleys, cliffs, escarpments or ridges, which can significantly affect the wind",
            "speed in their vicinity.  For flat or slightly rugged terrain use a value of 1.0.",
            "For slopes and elongated hills refer to Para 5.2 and Figure 2. "})
        S1 = New Units.Dimensionless(Me, Html.Subscript("S", "1"), "Topography Factor  {Para 5.2}", TT_S1, PublicConst.Sign.UnSigned, NameOf(S1))

        TT_S3 = ValretroFunctions.MultiLine({
            "The S3 factor is based upon statistics, explained in Para 5.4.  Here are some ",
            "typical Values based upon table 3.",
            "Group 1:  S3 = 1.1",
            "          Buildings whose total or partial ruin may affect the safety or distress",
            "          of people following a destructive storm (Hospitals, fire and security",
            "          barracks, communication centers, etc..)",
            "Group 2: S3 = 1.0",
            "          Buildings for hotels to residences. Commercial and industry buildings ",
            "          with high occupancy factor",
            "Gropu 3: S3 = 0.95",
            "          Buildings to industrial facilities such as the low occupation occupant ",
            "          (deposits, silos, rural buildings, etc.)",
            "Group 4: S3 = 0.88",
            "          Fences (Tiles, glass, panels, etc..)",
            "Group 5: S3 = 0.83",
            "          Temporary structures.  Structures of Group 1 & 3 during construction"})
        S3 = New Units.Dimensionless(Me, Html.Subscript("S", "3"), "Factor based upon Statistical Concepts {Para 5.4}", TT_S3, PublicConst.Sign.UnSigned, NameOf(S3))

        TT_Text = ValretroFunctions.MultiLine({
            "Terrain Roughness Categories (Para 5.3.1):",
            "I =   Open country with no obstructions",
            "      Large smooth surfaces of more than 5 km in length, measured in the direction",
            "      of the incident wind (Calm Seas, lakes, rivers, wetlands without vegitation)",
            "II =  Open country with scattered windbreaks",
            "      Open or level terrain with few isolated obstacles such as trees, low-rise",
            "      buildings.  ",
            "III = Country with many windbreaks",
            "      Flat or undulating terrain with obstakes such as hedges and walls, few tree",
            "      wind breaks, low and sparse buildings.  (Farms and cottages)",
            "IV  = Land covered by numerous and thinly spaced obstacles in forested, industrial,",
            "      or urbanized areas (park and wooded areas with many trees, small towns and",
            "      their surroundings, densely built suburbs of large cities, fully or partially",
            "      developed industrial areas)",
            "V   = Densly populated region, such as a town, city center or industrial complex"})
        CategoryUI = New UIDropDown(Me, NameOf(Category), "Category", TT_Text, NameOf(CategoryUI)) With {.Description = "Terrain Category as defined in Para 5.3.1", .BindItemSource = NameOf(CategoryList)}


        TT_Dyn = ValretroFunctions.MultiLine({
            "NBR 6123 states that the dynamic criteria is to be used when the period of",
            "the structure is greater than 1 sec (Freq < 1 Hz).  Valretro believes this criteria",
            "is based upon buildings, and given that most stacks are very dynamically ",
            "sensitive that all stacks should be designed using the dynamic criteria in order",
            "to be conservative.  If you DO NOT wish to always apply the dynamic criteria then",
            "Uncheck this option and then the dynamic criteria will only be applied when the ",
            "fundamental period is greater than 1 sec, as stated in NBR 6123"})
        AlwaysDyn = New Units.Boolean(Me, "Dyn", "Always use the Dynamic Load Calculation", TT_Dyn, NameOf(AlwaysDyn))


        ' The defaults must come after every UI object above exists, because the Vo and Category
        ' setters run Validate, which dereferences S1, S3 and AlwaysDyn.
        Vo = 50
        S1.Places3.Value = 1
        S3.Places3.Value = 1
        Category = "I"
        AlwaysDyn.Value = True
        Code_Wind = "Code_Wind_NBR6123"

        Header = "Wind NBR 6123"

    End Sub

    ''' <summary>
    ''' Copies only the five inputs; titles, tooltips and UI objects come from the new instance's
    ''' own constructor. Assigning Vo and Category on the copy runs Validate there.
    ''' </summary>
    Public Function Clone() As Wind_NBR6123
        Dim Temp As New Wind_NBR6123
        CloneBase(Temp.With())
        Temp.Vo = Vo
        Temp.S1.Value = S1.Value
        Temp.S3.Value = S3.Value
        Temp.Category = Category
        Temp.AlwaysDyn.Value = AlwaysDyn.Value
        Return Temp.With()
    End Function

    ''' <summary>
    ''' Each key is the caller's prefix plus "NBR6123." plus a short tag, and the default passed
    ''' with each key equals the constructor default. S1 and S3 go through their Places3 views and
    ''' AlwaysDyn through All.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO

        prefix &= "NBR6123."
        ValretroFileIO.LineIO(prefix & "V", Vo, 50.0)
        S1.Places3.LineIO(prefix & "S1", 1.0)
        S3.Places3.LineIO(prefix & "S3", 1.0)
        ValretroFileIO.LineIO(prefix & "Terrain", Category, "I")
        AlwaysDyn.All.LineIO(prefix & "AlwaysDyn", True)

    End Sub


    ''' <summary>
    ''' Overall height in metres, taken as stack height plus the base offset (both in feet) times
    ''' 0.304801; for example, 150 ft gives about 45.72 m. A new Parameter is built on every call,
    ''' and callers invoke H() repeatedly.
    ''' </summary>
    Private Function H() As Parameter
        Return New Parameter("h", "Overall height of structure", (StackHt() + RefElevs.Base_Dist) * 0.304801, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function
    ''' <summary>
    ''' Picks the class from overall height: above 50 m is C, above 20 m up to 50 m is B, and
    ''' anything else is A, so 45.72 m gives B. The chosen rule is echoed only when Output is given;
    ''' Calc_S2 calls this without Output, so nothing prints from there.
    ''' </summary>
    Private Function Calc_StrucClass(Optional Output As ClsOutput_Collection = Nothing) As String

        If H() > 50 Then
            Calc_StrucClass = "C"
            Output?.AddLine("Per Para 5.3.2, since h > 50 m the structure is Class C", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        ElseIf H() > 20 And H() <= 50 Then
            Calc_StrucClass = "B"
            Output?.AddLine("Per Para 5.3.2, since 20 m < h <= 50 m the structure is Class B", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        Else
            Calc_StrucClass = "A"
            Output?.AddLine("Per Para 5.3.2, since h <= 20 m the structure is Class A", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If

    End Function


    ''' <summary>
    ''' Calculates the Wind Terrain factor S2.  
    ''' </summary>
    ''' <param name="z_m">Elevation above grade under consederation in metric units (m)</param>
    ''' <param name="Output">An optional check to see if the calculation should echo a detailed solution and output</param>
    ''' <returns>The terrain factor S2 from NBR 6123</returns>
    Private Function Calc_S2(z_m As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim b, p, Fr As Double

        ' The class depends only on the overall height and not on z_m, so every elevation on one
        ' stack uses the same class.
        Dim TempClass As String = Calc_StrucClass()
        Select Case TempClass
            ' Fr depends on the class alone: 1.0, 0.98 or 0.95.
            Case "A" : Fr = 1.0
            Case "B" : Fr = 0.98
            Case Else : Fr = 0.95
        End Select

        ' b and p are chosen by category first and then by class.
        Select Case Category
            Case "I"
                Select Case TempClass
                    Case "A" : b = 1.1 : p = 0.06
                    Case "B" : b = 1.11 : p = 0.065
                    Case Else : b = 1.12 : p = 0.07
                End Select
            Case "II"
                Select Case TempClass
                    Case "A" : b = 1.0 : p = 0.085
                    Case "B" : b = 1.0 : p = 0.09
                    Case Else : b = 1.0 : p = 0.1
                End Select
            Case "III"
                Select Case TempClass
                    Case "A" : b = 0.94 : p = 0.1
                    Case "B" : b = 0.94 : p = 0.105
                    Case Else : b = 0.93 : p = 0.115
                End Select
            Case "IV"
                Select Case TempClass
                    Case "A" : b = 0.86 : p = 0.12
                    Case "B" : b = 0.85 : p = 0.125
                    Case Else : b = 0.84 : p = 0.135
                End Select
            Case Else
                Select Case TempClass
                    Case "A" : b = 0.74 : p = 0.15
                    Case "B" : b = 0.73 : p = 0.16
                    Case Else : b = 0.71 : p = 0.175
                End Select
        End Select


        ' Power-law profile relative to 10 m. For example, Category II and Class B give b = 1.0,
        ' Fr = 0.98 and p = 0.09, so at z = 30 m S2 = 0.98 × 3^0.09 ≈ 0.98 × 1.104 ≈ 1.082. A z_m
        ' of zero gives zero.
        Calc_S2 = b * Fr * (z_m / 10) ^ p

        ' Echoes the derivation only when an output collection is passed; the per-element loops
        ' pass none.
        Output?.Add("Class", "Class of Structure based upon Dimensions", TempClass, "ENGLISH", PublicUnits.Unit.String)
        Output?.Add("z", "Elevation above grade under consideration", z_m, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Output?.Add("b", "Parameter from Table 1", b, "ENGLISH", PublicUnits.Unit.None.Places2)
        Output?.Add("p", "Parameter from Table 1", p, "ENGLISH", PublicUnits.Unit.None.Places2)
        Output?.Add("Fr", "Parameter from Table 1 (Always based on Terrain Category II)", Fr, "ENGLISH", PublicUnits.Unit.None.Places2)
        Output?.Add("S2", "Terrain Factor:  b*Fr*(z/10)^p   {Para 5.3.3}", Calc_S2, "ENGLISH", PublicUnits.Unit.None.Places3)

    End Function


    ''' <summary>
    ''' Converts the diameter and wind elevation from feet to metres. Note that Calc_Shape_Fac takes
    ''' elevation first and diameter second.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        Return Calc_Shape_Fac(WindElev_ft * 0.304801, OD_ft * 0.304801)
    End Function
    ''' <summary>
    ''' Returns Ca with the intermediate parameters attached through OutputPre, so printing Ca also
    ''' prints its derivation.
    ''' </summary>
    Public Function Calc_Shape_Fac(Elev_m As Double, OD_m As Double) As Parameter


        'Calc the Reynolds Number
        Dim Vk As New Parameter(Html.Subscript("V", "k"), $"{VoUI.Parameter}•{S1}•{Html.Subscript("S", "2")}•{S3}", Vo_metric * S1.Places3 * Calc_S2(Elev_m) * S3.Places3, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        ' For example, Vk = 30 m/s and OD = 2 m give Re = 70000 × 30 × 2 = 4.2E6, which falls in
        ' the upper regime below.
        Dim Reynolds As New Parameter(Html.Subscript("R", "e"), "Reynolds Number: 70000*Vk*l1  [Table 10 note]", 70000.0 * Vk * OD_m, PublicUnits.Unit.Scientific.Places2, "METRIC")


        'Lookup the Values in Table 11, if between entries lerp
        Dim hlist As New List(Of Double) From {0.5, 1.0, 2.0, 5.0, 10.0, 20.0, 9.0E+99}
        Dim Cv_ge7_list As New List(Of Double) From {0.7, 0.7, 0.7, 0.8, 0.9, 1.0, 1.2}
        Dim Cv_lt7_list As New List(Of Double) From {0.5, 0.5, 0.5, 0.5, 0.5, 0.6, 0.6}
        Dim l1 As New Parameter(Html.Subscript("l", "1"), "Outer diameter of Cylinder", OD_m, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        ' The ratio is floored at 0.5, the first table key. For example, H = 40 m and OD = 2 m
        ' give 20.
        Dim h_l1 As New Parameter(Html.Subscript("h", "l"), $"Maximum({H()}/{l1}, 0.5)", Math.Max(0.5, H() / OD_m), PublicUnits.Unit.None.Places2, "METRIC")
        Dim Cv_ge7 As Double = ValretroFunctions.List_Lookup(hlist, Cv_ge7_list, h_l1, False, True)
        Dim Cv_lt7 As Double = ValretroFunctions.List_Lookup(hlist, Cv_lt7_list, h_l1, False, True)
        Dim Cv As Double
        ' Re up to 3.5E5 uses the first list, Re of 4.2E5 and above uses the second, and values in
        ' between are interpolated linearly. For h/l1 = 20 the lists give 1.0 and 0.6, so Re =
        ' 3.85E5, midway, gives 0.8.
        If Reynolds <= 350000.0 Then
            Cv = Cv_ge7
        ElseIf Reynolds >= 420000.0 Then
            Cv = Cv_lt7
        Else
            Cv = ValretroFunctions.Interpolate_LinLin(350000.0, Reynolds, 420000.0, Cv_ge7, Cv_lt7, True)
        End If


        Dim z As New Parameter("z", "Elevation under consideration", Elev_m, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        ' Recomputes S2 at the same elevation for display; this gives the same value that went
        ' into Vk.
        Dim S2 As New Parameter(Html.Subscript("S", "2"), "Factor", Calc_S2(Elev_m), PublicUnits.Unit.None.Places3, "METRIC")
        Dim Ca_lwr As New Parameter(Html.Subscript("C", "a_lwr"), $"Shape factor interpolated from Table 10 ({Reynolds}≤3.5E5)", Cv_ge7, PublicUnits.Unit.None.Places3, "METRIC")
        Dim Ca_upr As New Parameter(Html.Subscript("C", "a_upr"), $"Shape factor interpolated from Table 10 ({Reynolds}>=4.2E5)", Cv_lt7, PublicUnits.Unit.None.Places3, "METRIC")

        Dim Ca As New Parameter(Html.Subscript("C", "a"), "Shape factor interpolated from Table 10", Cv, PublicUnits.Unit.None.Places3, "METRIC")
        Ca.OutputPre.Add(New IOutput() {Vk, Reynolds, l1, h_l1, z, S2, Ca_lwr, Ca_upr})

        Return Ca

    End Function


    ''' <summary>
    ''' Builds the amplification-factor curve family. Each row gives five amplification values at
    ''' the five Dcrit abscissas, keyed by category and three further numbers. Calc_AmpFac is later
    ''' queried with category, OD/H ratio, damping, height and Vp/(f·L). A new collection is built
    ''' on each call.
    ''' </summary>
    Private Function Setup_Amplification_Factors() As ClsNBR_AmpFac_Collection
        Dim Fam As New ClsNBR_AmpFac_Collection
        Dim Dcrit As New List(Of Double)
        ' The five abscissas shared by every row added below.
        Dcrit.AddRange({0, 0.025, 0.05, 0.075, 0.1})

        With Fam

            'Set the Values for Category I
            .Add("I", 0.01, 0.0, 100, Dcrit, New List(Of Double) From {0.84, 1.35, 1.63, 1.82, 1.93})
            .Add("I", 0.01, 0.0, 300, Dcrit, New List(Of Double) From {0.48, 0.79, 0.98, 1.1, 1.18})
            .Add("I", 0.02, 0.0, 25, Dcrit, New List(Of Double) From {1.25, 1.63, 1.92, 2.1, 2.19})
            .Add("I", 0.02, 0.0, 100, Dcrit, New List(Of Double) From {0.84, 1.17, 1.43, 1.6, 1.73})
            .Add("I", 0.02, 0.0, 300, Dcrit, New List(Of Double) From {0.48, 0.68, 0.81, 0.88, 0.93})
            .Add("I", 0.01, 0.2, 25, Dcrit, New List(Of Double) From {1.12, 1.54, 1.83, 2.05, 2.231})
            .Add("I", 0.01, 0.2, 100, Dcrit, New List(Of Double) From {0.65, 1.02, 1.24, 1.39, 1.462})
            .Add("I", 0.01, 0.2, 300, Dcrit, New List(Of Double) From {0.35, 0.57, 0.73, 0.834, 0.905})
            .Add("I", 0.02, 0.2, 25, Dcrit, New List(Of Double) From {1.12, 1.43, 1.64, 1.82, 1.94})
            .Add("I", 0.02, 0.2, 100, Dcrit, New List(Of Double) From {0.65, 0.87, 1.04, 1.17, 1.25})
            .Add("I", 0.02, 0.2, 300, Dcrit, New List(Of Double) From {0.35, 0.46, 0.53, 0.58, 0.9})

            'Set the Values for Category II
            .Add("II", 0.01, 0.0, 25, Dcrit, New List(Of Double) From {1.264, 1.871, 2.227, 2.405, 2.472})
            .Add("II", 0.01, 0.0, 100, Dcrit, New List(Of Double) From {0.865, 1.386, 1.963, 2.153, 1.994})
            .Add("II", 0.01, 0.0, 300, Dcrit, New List(Of Double) From {0.491, 0.798, 1.025, 1.129, 1.196})
            .Add("II", 0.02, 0.0, 25, Dcrit, New List(Of Double) From {1.264, 1.681, 1.963, 2.153, 2.239})
            .Add("II", 0.02, 0.0, 100, Dcrit, New List(Of Double) From {0.865, 1.221, 1.472, 1.662, 1.748})
            .Add("II", 0.02, 0.0, 300, Dcrit, New List(Of Double) From {0.491, 0.681, 0.834, 0.939, 1.0})
            .Add("II", 0.01, 0.2, 25, Dcrit, New List(Of Double) From {1.184, 1.595, 1.939, 2.166, 2.319})
            .Add("II", 0.01, 0.2, 100, Dcrit, New List(Of Double) From {0.705, 1.08, 1.301, 1.454, 1.552})
            .Add("II", 0.01, 0.2, 300, Dcrit, New List(Of Double) From {0.374, 0.613, 0.785, 0.871, 0.939})
            .Add("II", 0.02, 0.2, 25, Dcrit, New List(Of Double) From {1.184, 1.448, 1.656, 1.834, 1.932})
            .Add("II", 0.02, 0.2, 100, Dcrit, New List(Of Double) From {0.705, 0.927, 1.123, 1.258, 1.331})
            .Add("II", 0.02, 0.2, 300, Dcrit, New List(Of Double) From {0.374, 0.473, 0.546, 0.607, 0.626})


            'Set the Values for Category III
            .Add("III", 0.01, 0.0, 25, Dcrit, New List(Of Double) From {1.39, 1.962, 2.314, 2.571, 2.766})
            .Add("III", 0.01, 0.0, 100, Dcrit, New List(Of Double) From {0.956, 1.457, 1.787, 1.981, 2.094})
            .Add("III", 0.01, 0.0, 300, Dcrit, New List(Of Double) From {0.543, 0.857, 1.095, 1.241, 1.307})
            .Add("III", 0.02, 0.0, 25, Dcrit, New List(Of Double) From {1.39, 1.768, 2.051, 2.241, 2.4})
            .Add("III", 0.02, 0.0, 100, Dcrit, New List(Of Double) From {0.956, 1.336, 1.575, 1.743, 1.842})
            .Add("III", 0.02, 0.0, 300, Dcrit, New List(Of Double) From {0.543, 0.759, 0.927, 1.019, 1.042})
            .Add("III", 0.01, 0.2, 25, Dcrit, New List(Of Double) From {1.28, 1.668, 2.02, 2.267, 2.432})
            .Add("III", 0.01, 0.2, 100, Dcrit, New List(Of Double) From {0.786, 1.143, 1.408, 1.559, 1.641})
            .Add("III", 0.01, 0.2, 300, Dcrit, New List(Of Double) From {0.421, 0.613, 0.782, 0.923, 0.997})
            .Add("III", 0.02, 0.2, 25, Dcrit, New List(Of Double) From {1.28, 1.518, 1.714, 1.888, 1.97})
            .Add("III", 0.02, 0.2, 100, Dcrit, New List(Of Double) From {0.786, 0.987, 1.17, 1.333, 1.413})
            .Add("III", 0.02, 0.2, 300, Dcrit, New List(Of Double) From {0.421, 0.512, 0.603, 0.667, 0.695})

            'Set the Values for Category IV
            .Add("IV", 0.01, 0.0, 25, Dcrit, New List(Of Double) From {1.491, 2.041, 2.436, 2.793, 3.0})
            .Add("IV", 0.01, 0.0, 100, Dcrit, New List(Of Double) From {1.014, 1.505, 1.835, 2.073, 2.22})
            .Add("IV", 0.01, 0.0, 300, Dcrit, New List(Of Double) From {0.495, 0.807, 1.009, 1.115, 1.183})
            .Add("IV", 0.02, 0.0, 25, Dcrit, New List(Of Double) From {1.491, 1.844, 2.138, 2.349, 2.5})
            .Add("IV", 0.02, 0.0, 100, Dcrit, New List(Of Double) From {1.014, 1.321, 1.582, 2.073, 1.982})
            .Add("IV", 0.02, 0.0, 300, Dcrit, New List(Of Double) From {0.495, 0.706, 0.853, 0.936, 0.982})
            .Add("IV", 0.01, 0.2, 25, Dcrit, New List(Of Double) From {1.349, 1.752, 2.1, 2.362, 2.504})
            .Add("IV", 0.01, 0.2, 100, Dcrit, New List(Of Double) From {0.849, 1.243, 1.5, 1.66, 1.771})
            .Add("IV", 0.01, 0.2, 300, Dcrit, New List(Of Double) From {0.436, 0.683, 0.881, 0.977, 1.041})
            .Add("IV", 0.02, 0.2, 25, Dcrit, New List(Of Double) From {1.349, 1.592, 1.78, 1.94, 2.055})
            .Add("IV", 0.02, 0.2, 100, Dcrit, New List(Of Double) From {0.849, 1.083, 1.261, 1.422, 1.505})
            .Add("IV", 0.02, 0.2, 300, Dcrit, New List(Of Double) From {0.436, 0.578, 0.683, 0.738, 0.798})

            'Set the Values for Category V
            .Add("V", 0.01, 0.0, 25, Dcrit, New List(Of Double) From {1.617, 2.186, 2.599, 2.887, 3.247})
            .Add("V", 0.01, 0.0, 100, Dcrit, New List(Of Double) From {1.078, 1.629, 2.018, 2.251, 2.425})
            .Add("V", 0.01, 0.0, 300, Dcrit, New List(Of Double) From {0.569, 0.982, 1.246, 1.425, 1.545})
            .Add("V", 0.02, 0.0, 25, Dcrit, New List(Of Double) From {1.617, 1.976, 2.245, 2.485, 2.683})
            .Add("V", 0.02, 0.0, 100, Dcrit, New List(Of Double) From {1.078, 1.437, 1.707, 1.916, 2.06})
            .Add("V", 0.02, 0.0, 300, Dcrit, New List(Of Double) From {0.569, 0.856, 1.054, 1.186, 1.251})
            .Add("V", 0.01, 0.2, 25, Dcrit, New List(Of Double) From {1.515, 1.934, 2.287, 2.551, 2.719})
            .Add("V", 0.01, 0.2, 100, Dcrit, New List(Of Double) From {0.928, 1.347, 1.934, 1.886, 2.0})
            .Add("V", 0.01, 0.2, 300, Dcrit, New List(Of Double) From {0.497, 0.76, 0.952, 1.06, 1.126})
            .Add("V", 0.02, 0.2, 25, Dcrit, New List(Of Double) From {1.515, 1.772, 1.934, 2.084, 2.174})
            .Add("V", 0.02, 0.2, 100, Dcrit, New List(Of Double) From {0.928, 1.192, 1.395, 1.539, 1.641})
            .Add("V", 0.02, 0.2, 300, Dcrit, New List(Of Double) From {0.497, 0.659, 0.76, 0.832, 0.88})

        End With

        Return Fam

    End Function


    ''' <summary>
    ''' Main load calculation. Riser, FEA and DynMode are stored in members before anything else so
    ''' the rest of the method works on this model and mode. FEA.RisElems and FEA.Members are
    ''' indexed together, so they must hold the same count in the same order.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection
        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode

        'Setup the Variables  
        Dim f As Double = DynMode.Frequency
        Dim T As Double = DynMode.Period


        Dim WantsDyn As Boolean
        Dim AmpFam As New ClsNBR_AmpFac_Collection
        ' The dynamic path is chosen when the fundamental frequency is 1 Hz or less, or when
        ' AlwaysDyn is set. For example, 1.2 Hz with AlwaysDyn unchecked takes the static path.
        If DynMode.Frequency <= 1.0 Or AlwaysDyn Then
            WantsDyn = True
            ' The amplification family is only built for the dynamic path; the static path never
            ' reads AmpFam.
            AmpFam = Setup_Amplification_Factors()
        Else
            WantsDyn = False
        End If

        'Clear the Wind Press and Set Header
        WindLoads.Clear()
        WindPress.Clear()
        Output.AddHdr(0, "Wind Loads per NBR 6123", "Wind Load Calculations", "per NBR 6123 (1988)", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Output.AddBlank()


        'Input Values
        Output.Add(InputEcho)
        Output.Add("H", "Overall height of stack above grade", H(), "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Output.Add("f", "Fundamental natural frequency of Structure", f, "ENGLISH", PublicUnits.Unit.Dynamic.Hz)
        Output.Add("T", "Fundamental period of structure", T, "ENGLISH", PublicUnits.Unit.Time.Seconds)
        ' Damping for the current mode; the same value is passed to Calc_AmpFac later.
        Output.Add("Bs", "Structural Damping", DampCriteria(DynMode.ModeNum), "METRIC", PublicUnits.Unit.None.Places3)


        'Structure Class 
        Output.AddBlank()
        ' Passing Output makes the class rule appear in the report.
        Dim StrucClass As String = Calc_StrucClass(Output)
        Output.AddBlank()


        'Table 20
        If Not WantsDyn Then
            Output.AddLine("Example S2 calculation based upon the elevation at the top of the stack:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            ' The returned S2 is discarded; this call only prints a sample derivation at the top
            ' of the stack.
            Calc_S2(H(), Output)
        Else
            ' On the dynamic path the Table 20 b and p constants are printed instead, since S2 is
            ' not used there.
            Output.Add("b", "Dynamic parameter from Table 20", Calc_Dyn_b(), "METRIC", PublicUnits.Unit.None.Places2)
            Output.Add("p", "Dynamic parameter from Table 20", Calc_Dyn_p(), "METRIC", PublicUnits.Unit.None.Places2)
        End If


        '------------------------------------------------------------------------------------------
        '---------------------------- Below is the Ouput Table ------------------------------------
        '------------------------------------------------------------------------------------------

        Output.AddBlank()

        Dim List_Elev, List_S2, List_Vk, List_AmpFac, List_Vp, List_Vp_f_L, List_q, List_Area,
            List_qo, List_Force As New List(Of Object)
        ' Holds one total force per element, then a final grand-total entry.
        Dim F_Sum As New List(Of Double)

        If WantsDyn = False Then


            For i As Integer = 0 To FEA.RisElems.Count - 1

                Dim Rel = FEA.RisElems(i)

                '----------------------------------- Setup the Relative Variables for this RisElem in m, as the report will be printed in metric
                Dim Elev As Double = (Rel.Elevation + RefElevs.Base_Dist) * 0.304801
                Dim ElevBot As Double = (FEA.RisElems.ElBot(Rel) + RefElevs.Base_Dist) * 0.304801
                ' Element length in metres, used later to turn force per metre into a total force.
                Dim Ht As Double = Elev - ElevBot
                Dim z As Double = Elev


                '----------------------------------- Setup the Column Values for the Output Chart
                'Elev
                List_Elev.Add(Rel.Elevation)

                'S2
                Dim S2 As Double = Calc_S2(Elev)
                List_S2.Add(S2)

                'Vk
                Dim Vk As Double = Vo_metric * S1.Places3 * S2 * S3.Places3
                List_Vk.Add(Vk)

                'q
                Dim q As Double = 0.613 * Vk ^ 2  '[N/m^2]
                List_q.Add(q / 1000)                              '[kN/m^2]
                ' WindPress and List_qz receive psf, while the report list holds kN/m².
                Dim q_psf As Double = q / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric  '[psf]
                WindPress.Add(q_psf)                       '[psf]
                List_qz.Add(q_psf)                        '[psf] for RisElem Spreadsheet

                'Area
                Dim Awind As Double = Rel.WindAreas.Total * 0.304801
                List_Area.Add(Awind)


                'Force
                Dim UniForce As Double = q * Awind   '[N/m]
                List_Force.Add(UniForce)
                ' Applies the uniform load to the FEA member with the same index as this element.
                WindLoads.AddMembUni_N_per_m("WindLoads", FEA.Members(i).Num, UniForce, "Wind")


                'Add The Total Force for the RisElem for the Summ Row.  
                Dim Force As Double = UniForce * Ht             '[N]
                F_Sum.Add(Force)

            Next

            ' Pads each column with a blank so it lines up with the grand-total row added to
            ' F_Sum.
            List_Elev.Add("") : List_S2.Add("") : List_Vk.Add("") : List_q.Add("") : List_Area.Add("") : List_Force.Add("")
            ' The sum is evaluated before the Add, so the total covers only the per-element
            ' forces.
            F_Sum.Add(System.Linq.Enumerable.Sum(F_Sum))


            'Now Print the Report

            With New Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, True, True)

                ' Elevation appears twice, once in metric and once in English.
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "METRIC")
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "ENGLISH")
                .Cols.AddCol("S2", "", PublicUnits.Unit.None.Places3, 2, 1, List_S2)
                .Cols.AddCol("Vk", "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, List_Vk, "METRIC", "METRIC")
                .Cols.AddCol("q", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_q, "METRIC", "METRIC")
                .Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 2, 1, List_Area, "METRIC", "METRIC")
                .Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, List_Force, "METRIC", "METRIC")
                .Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, F_Sum, "METRIC", "ENGLISH")
                .Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, F_Sum, "METRIC", "METRIC")

                .Notes.AddLine("S2   = Terrain factor calculated using the equation in Para 5.3.3")
                .Notes.AddLine("Vk   = Vo * S1 * S2 * S3    {Para 4.2(b)}")
                .Notes.AddLine("q    = 0.613 * Vs^2        {Para 4.2(c)}")
                Output.Add(.Output(Nothing, True))

            End With

        Else

            ' Dynamic path. Each element gets the Para 9.3.1 pressure, built from the 10 m
            ' reference pressure, the Table 20 b and p, and an amplification factor.
            For i As Integer = 0 To FEA.RisElems.Count - 1

                Dim Rel = FEA.RisElems(i)

                '----------------------------------- Setup the Relative Variables for this RisElem in m, as the report will be printed in metric
                Dim Elev As Double = (Rel.Elevation + RefElevs.Base_Dist) * 0.304801
                Dim ElevBot As Double = (FEA.RisElems.ElBot(Rel) + RefElevs.Base_Dist) * 0.304801
                ' Element outside diameter in metres, used for the OD/H ratio.
                Dim OD As Double = Rel.OD * 0.304801
                Dim Ht As Double = Elev - ElevBot
                Dim z As Double = Elev


                '----------------------------------- Setup the Column Values for the Output Chart Below
                'Elev
                List_Elev.Add(Rel.Elevation)

                'Vp
                Dim Vp As Double = 0.69 * Vo_metric * S1.Places3 * S3.Places3
                List_Vp.Add(Vp)

                'Vp_f_L
                Dim Vp_f_L As Double = Vp / (1800 * f)
                List_Vp_f_L.Add(Vp_f_L)

                'a_b_ratio
                Dim ab_ratio As Double = OD / H()

                'q0
                Dim qo As Double = 0.613 * Vp ^ 2  '[N/m^2] is @ elev 10m
                List_qo.Add(qo / 1000)                              '[kN/m^2]

                'Amp factors
                Dim AmpFac As Double = AmpFam.Calc_AmpFac(Category, ab_ratio, DampCriteria(DynMode.ModeNum), Me.H, Vp_f_L)
                List_AmpFac.Add(AmpFac) 'Store for the Sum Chart

                Dim bb As Double = Calc_Dyn_b()
                Dim pp As Double = Calc_Dyn_p()

                'q
                Dim q As Double = qo * bb ^ 2 * ((z / 10) ^ (2 * pp) + (H() / 10) ^ pp * (z / H()) ^ 1.7 * (4.4 / (2.7 + pp)) * AmpFac)  '[N/m^2]
                List_q.Add(q / 1000)                              '[kN/m^2]
                Dim q_psf As Double = q / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric  '[psf]
                WindPress.Add(q_psf)                       '[psf]
                List_qz.Add(q_psf)                        '[psf] for RisElem Spreadsheet


                'Area
                Dim Awind As Double = Rel.WindAreas.Total * 0.304801
                List_Area.Add(Awind)


                'Force
                Dim UniForce As Double = q * Awind   '[N/m]
                List_Force.Add(UniForce)
                WindLoads.AddMembUni_N_per_m("WindLoads", FEA.Members(i).Num, UniForce, "Wind")


                'Add The Total Force for the RisElem for the Summ Row.  
                Dim Force As Double = UniForce * Ht             '[N]
                F_Sum.Add(Force)

            Next

            ' Blank entries keep every column the same length as F_Sum once the total row is
            ' added.
            List_Elev.Add("")       'Blank Row
            List_S2.Add("")         'Blank Row
            List_Vk.Add("")         'Blank Row
            List_Vp.Add("")         'Blank Row
            List_q.Add("")          'Blank Row
            List_qo.Add("")
            List_Vp_f_L.Add("")    'Blank Row
            List_Area.Add("")       'Blank Row
            List_AmpFac.Add("")       'Blank Row
            List_Force.Add("")      'Blank Row
            ' The sum is taken before the Add, so the grand total excludes itself.
            F_Sum.Add(System.Linq.Enumerable.Sum(F_Sum))        'Total Column

            With New Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, True, True)

                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "METRIC")
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "ENGLISH")

                .Cols.AddCol("Vp", "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, List_Vp, "METRIC", "METRIC")
                .Cols.AddCol("Vp/(f*L)", "", PublicUnits.Unit.None.Places3, 2, 1, List_Vp_f_L, "METRIC", "METRIC")
                .Cols.AddCol("AmpFac", "", PublicUnits.Unit.None.Places3, 2, 1, List_AmpFac, "METRIC", "METRIC")

                .Cols.AddCol("qo", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_qo, "METRIC", UnitsGlobal)
                .Cols.AddCol("qz", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_q, "METRIC", "METRIC")
                .Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 2, 1, List_Area, "METRIC", "METRIC")
                .Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, List_Force, "METRIC", "METRIC")
                .Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, F_Sum, "METRIC", "ENGLISH")
                .Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, F_Sum, "METRIC", "METRIC")


                .Notes.AddLine("Vp/(f*L) = Ratio for Amplification Factor:  f is frequency, L is 1800 m ")
                .Notes.AddLine("AmpFacs  = Dynamic Amplification factor taken from Figures 14 through 18")

                .Notes.AddLine("Vp       = 0.69 * Vo * S1 * S3                                           {Para 9.2.1}")
                .Notes.AddLine("qo       = 0.613*Vp^2                                                    {Para 9.3.1}")
                .Notes.AddLine("q        = qo*b^2*[(z/10)^(2p) + (h/10)^p *(z/h)^1.7 * (4.4 / (2.7+p))]  {Para 9.3.1}")

                Output.Add(.Output(Nothing, True))
            End With
        End If

        Return Output

    End Function


    Private Function Calc_Dyn_p() As Double

        Select Case Category
            Case "I" : Return 0.095
            Case "II" : Return 0.15
            Case "III" : Return 0.185
            Case "IV" : Return 0.23
            Case Else : Return 0.31
        End Select

    End Function

    ''' <summary>
    ''' Multiplier b for the dynamic profile, by category. It is squared in the pressure formula, so
    ''' Category V's 0.5 cuts the pressure to a quarter of the Category II value.
    ''' </summary>
    Private Function Calc_Dyn_b() As Double

        Select Case Category
            Case "I" : Return 1.23
            Case "II" : Return 1.0
            Case "III" : Return 0.86
            Case "IV" : Return 0.71
            Case Else : Return 0.5
        End Select

    End Function

End Class
