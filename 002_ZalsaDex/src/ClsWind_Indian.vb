' Computes wind loads on a stack modelled as a column of FEA riser elements, following IS 875 Part
' 3 for static pressure and IS 6533 Part 2 for the dynamic (along-wind) response. The inputs Vb,
' K1, K3, Terrain, LOC, Modes and UseTable25 are edited through UI entries, rechecked by Validate
' whenever a backed setter runs, and persisted by FileIO. Calc_Wind_Press is the entry point. It
' stores the riser, FEA and mode, clears the shared result lists, and then builds the static,
' dynamic and total reports in that order. The static pass fills the _PressuresStatic cache, which
' the per-mode dynamic pass and the final static-plus-SRSS total both reuse, and the total fills
' WindLoads.
Imports ZalsaDex.Reports.Add

<Serializable()>
Partial Public Class ClsWind_Indian
    Inherits WindBase
    Implements IStackWindStandard, IStackWindIndian

    ''' <summary>
    ''' Fills lookup tables shared by every instance. E1 interpolates E1Data by E0, reading the
    ''' Lined or UnLined column. V interpolates CoefficientVData by stack height in metres. Both
    ''' lookups interpolate between adjacent rows, so the rows must stay in ascending key order.
    ''' </summary>
    Shared Sub New()
        E1Data = New List(Of E1Structure) From {
            New E1Structure With {.E0 = 0, .Lined = 1.2, .UnLined = 1.3},
            New E1Structure With {.E0 = 0.025, .Lined = 1.7, .UnLined = 2.5},
            New E1Structure With {.E0 = 0.05, .Lined = 1.9, .UnLined = 3.1},
            New E1Structure With {.E0 = 0.075, .Lined = 2.1, .UnLined = 3.5},
            New E1Structure With {.E0 = 0.1, .Lined = 2.3, .UnLined = 3.75},
            New E1Structure With {.E0 = 0.125, .Lined = 2.45, .UnLined = 4.1},
            New E1Structure With {.E0 = 0.15, .Lined = 2.6, .UnLined = 4.3},
            New E1Structure With {.E0 = 0.175, .Lined = 2.7, .UnLined = 4.5},
            New E1Structure With {.E0 = 0.2, .Lined = 2.75, .UnLined = 4.7}}
        ' Each row gives, for height H in metres, the values that V assigns to the E0 breakpoints
        ' 0.05 (V1), 0.1 (V2) and 0.2 (V3).
        CoefficientVData = New List(Of CoefficientV) From {
            New CoefficientV With {.H = 45, .V1 = 0.7, .V2 = 0.75, .V3 = 0.75},
            New CoefficientV With {.H = 60, .V1 = 0.65, .V2 = 0.75, .V3 = 0.75},
            New CoefficientV With {.H = 120, .V1 = 0.6, .V2 = 0.65, .V3 = 0.75},
            New CoefficientV With {.H = 150, .V1 = 0.55, .V2 = 0.6, .V3 = 0.7},
            New CoefficientV With {.H = 300, .V1 = 0.45, .V2 = 0.5, .V3 = 0.6},
            New CoefficientV With {.H = 450, .V1 = 0.45, .V2 = 0.4, .V3 = 0.5}}
    End Sub

    Public Overridable Property Title As String
    Public Overridable Property TitleUI As UIEntry
    Public Property Vb As Units.Velocity Implements IStackWindIndian.Vb
    Public Property K1 As Units.Dimensionless Implements IStackWindIndian.K1
    Public Overridable Property K3 As Units.Dimensionless Implements IStackWindIndian.K3
    Public Overridable Property K4 As Units.Dimensionless
    Private _Terrain As String
    ''' <summary>
    ''' Holds one of the TerrainList entries. K2 uses it to pick the top level of K2Data unless a
    ''' caller passes OverrideTerrain. Each set reruns Validate.
    ''' </summary>
    Public Property Terrain() As String Implements IStackWindIndian.Terrain
        Get
            Return _Terrain
        End Get
        Set(value As String)
            _Terrain = value : Validate()
        End Set
    End Property
    ''' <summary>
    ''' Builds a new list on every read. TerrainUI binds to it by name through BindItemSource.
    ''' </summary>
    ReadOnly Property TerrainList As List(Of String)
        Get
            Return {"1", "2", "3", "4"}.ToList
        End Get
    End Property
    Property TerrainUI As UIDropDown Implements IStackWindIndian.TerrainUI
    Private _Modes As Integer
    ''' <summary>
    ''' 0 means every FEA mode, and n ≥ 1 means mode indices 0 to n−1 (see MaxMode). Calc_Wind_Press
    ''' may change it to 0 after asking the user. Each set reruns Validate.
    ''' </summary>
    Public Property Modes As Integer Implements IStackWind.Modes
        Get
            Return _Modes
        End Get
        Set(value As Integer)
            _Modes = value : Validate()
        End Set
    End Property
    Public Property ModesUI As UIEntry Implements IStackWind.ModesUI
    Private _LOC As String
    ''' <summary>
    ''' Chooses the _ElData column in Mk: "A" reads Item2 and any other value reads Item3. Mk
    ''' overwrites it when a LocOverride is given.
    ''' </summary>
    Public Property LOC() As String Implements IStackWindIndian.LOC
        Get
            Return _LOC
        End Get
        Set(value As String)
            _LOC = value : Validate()
        End Set
    End Property
    ReadOnly Property LOCList As List(Of String)
        Get
            Return {"A", "B"}.ToList
        End Get
    End Property
    Property LOCUI As UIDropDown Implements IStackWindIndian.LOCUI
    Property UseTable25 As Units.Boolean Implements IStackWindIndian.UseTable25

    ''' <summary>
    ''' Lists the entries exposed for editing. K4, Vcr and Modes' raw value are not included; Modes
    ''' is exposed through ModesUI.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, Vb, K1, K3, TerrainUI, ModesUI, LOCUI, UseTable25}
        End Get
    End Property

    ''' <summary>
    ''' Reports WindLoads, which only Calc_Wind_Press_Total fills, so it is meaningful only after
    ''' Calc_Wind_Press has run.
    ''' </summary>
    Public Overrides Function WindLoadsOutput(FEA As ClsRisFEA) As ClsOutput_Collection
        Return WindLoads.Generate_Output(FEA, RefElevs.Elev_Adj, "Wind Load: Total Applied to Model", "Total Wind Loads (Static + Dynamic) Applied to the Model", "")
    End Function
    ''' <summary>
    ''' Reports WindLoadsStatic, which the PressuresStatic getter fills when it rebuilds the static
    ''' cache.
    ''' </summary>
    Public Overrides Function WindLoadsStaticOutput(FEA As ClsRisFEA) As ClsOutput_Collection
        Return WindLoadsStatic.Generate_Output(FEA, RefElevs.Elev_Adj, "Wind Load: Static Applied to Model", "Static Wind Loads Applied to the Model", "Per IS 6533 Para 7.4, Deflection Limit only needs to be evaluated for Static Loads")
    End Function
    ''' <summary>
    ''' The setters of Terrain, Modes and LOC call this method. The DisableValidation flag stops
    ''' nested calls while a check is already running, and it is released on both exit paths.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub

        DisableValidation = True : ClearErrorsAll()
        ' When DisableLiftValidation is False, the errors are cleared, the guard is released and
        ' no checks run. The range checks below run only when it is True.
        If Not DisableLiftValidation Then
            DisableValidation = False
            Exit Sub
        End If

        ' Vb must be positive, K1 must equal 1, and K3 must lie in 0.67–1.4. The boolean arguments
        ' differ between the two K3 calls so that both bounds are applied to the same entry.
        Vb.mps.ValueMeets(">", 0, "", True, False, 0.01)
        K1.Places3.ValueMeets("=", 1, "", True, True, 0.01)
        K3.Places3.ValueMeets(">=", 0.67, "", True, True, 0.01)
        K3.Places3.ValueMeets("<=", 1.4, "", False, True, 0.01)

        ' StackHt is in feet, so 0.3048 converts it to metres. For example, a 300 ft stack is
        ' 91.44 m, which is at least 80, so Modes must be at least 3; a shorter stack needs only
        ' 1.
        Dim iMinValue As Integer = If(StackSys.StackHt() * 0.3048 >= 80, 3, 1)
        ValueMeets("Modes", Modes, ">=", iMinValue, Unit.None.Places0, Header, "", True, True, 0.01)

        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Built fresh on each read from the current Vb in mph, so it tracks later changes to Vb and to
    ''' the vortex swap done in Calc_Wind_Press.
    ''' </summary>
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion("IS 875 Part 3", Vb.mph, 3, 50, True)
        End Get
    End Property
    Public Property Vortex As Boolean Implements IWindVortex.Vortex
    ''' <summary>
    ''' In vortex mode it returns a new Velocity holding Vcr's value in m/s. Otherwise it returns
    ''' the Vb object itself, so callers see any change made to Vb.
    ''' </summary>
    Private Function Vused() As Units.Velocity
        If Vortex Then
            Vused = New Units.Velocity(Me, Vcr.Parameter, Vcr.Description, Nothing, Sign.Signed, NameOf(Vused))
            Vused.SetDefaultValue = Units.Velocity.From.MeterPerSec(Vcr.mps)
            Exit Function
        End If
        Vused = Vb
    End Function
    ''' <summary>
    ''' Used as the leading text of report section and table titles.
    ''' </summary>
    Private Function Prefix() As String Implements IWind.Prefix
        Return If(Vortex, "Along Wind ", "Wind Loads")
    End Function
    ''' <summary>
    ''' Selects the Lined or UnLined column of E1Data when E1 gets no OverrideLined.
    ''' </summary>
    Public Property Lined As Boolean Implements IWindVortex.Lined

    ''' <summary>
    ''' Builds the UI entries with their tooltips, the K2 and mk tables, and the label-only
    ''' parameters, then sets the defaults. The defaults on Terrain, Modes and LOC go through their
    ''' setters and therefore through Validate.
    ''' </summary>
    Public Sub New()
        Title = "Standard: IS 875: Part 3"
        TitleUI =
            New UIEntry(Me, NameOf(Title), UITypes.Title, Unit.String, Title,
                         "Indian IS 875 (Part 3): 1987 'Code of Practice for Design Loads for Buildings and Structures'", NameOf(TitleUI)) _
            With {.Description = Title}

        Vb = New Units.Velocity(Me, Html.Subscript("V", "b"), "Basic Wind Speed",
                          "Enter the basic wind speed, which is defined as the 3 sec gust 10 m above ground level with a 50 year return period. Refer to Fig 1 of IS 875(3) for a map of India with wind speeds.", Sign.UnSigned, NameOf(Vb))

        TT_K1 = MultiLine(
            {"Figure 1 gives basic wind speeds for terrain category 2 as applicable at 10 m above ",
             "ground level based on 50 years mean return period.  The suggested life period to be",
             "assumed in design and the corresponding k1 factors for different class of structures",
             "for the purpose of design are given in Table 1.  In the design of buildings and ",
             "structures for the purpose of design are given in Table 1.  In the design of buildings",
             "and structures, a regional basic wind speed having a mean return period of 50 years",
             "shall be used except as specified in the note of Table 1:",
             "",
             "Table 1 - Risk Coefficients 'K1' for different classes of structures and wind speeds",
             "",
             "                                                  ------Basic Wind Speed (m/s)------",
             "Class of Structure" & vbTab & vbTab & "Probability" & vbTab & "33" & vbTab & "39" & vbTab & "44" & vbTab & "47" & vbTab & "50" & vbTab & "55" & vbTab,
             "------------------" & vbTab & vbTab & "-----------" & vbTab & "----" & vbTab & "----" & vbTab & "----" & vbTab & "----" & vbTab & "----" & vbTab & "----" & vbTab,
             "General Structures" & vbTab & "    50 yrs" & vbTab & vbTab & "1.0" & vbTab & "1.0" & vbTab & "1.0" & vbTab & "1.0" & vbTab & "1.0" & vbTab & "1.0" & vbTab,
             "Temporary Structures" & vbTab & "      5 yrs" & vbTab & vbTab & "0.82" & vbTab & "0.76" & vbTab & "0.73" & vbTab & "0.71" & vbTab & "0.70" & vbTab & "0.67" & vbTab,
             "Low Hazard Structures" & vbTab & "    25 yrs" & vbTab & vbTab & "0.94" & vbTab & "0.92" & vbTab & "0.91" & vbTab & "0.90" & vbTab & "0.90" & vbTab & "0.89" & vbTab,
             "Important Structures" & vbTab & "  100 yrs" & vbTab & vbTab & "1.05" & vbTab & "1.06" & vbTab & "1.07" & vbTab & "1.07" & vbTab & "1.08" & vbTab & "1.08" & vbTab})

        K1 = New Units.Dimensionless(Me, Html.Subscript("K", "1"), $"Probability/Risk Factor [IS 875(3) {Ref.Sec}6.3.1]", TT_K1, Sign.UnSigned, NameOf(K1))
        K3 = New Units.Dimensionless(Me, Html.Subscript("K", "3"), "Probability Factor (Ref IS 875 Para 5.3.2)", "The probability factor taken from IS 875 Para 5.3.2", Sign.Signed, NameOf(K3))
        K4 = New Units.Dimensionless

        TT_Text =
            MultiLine({"Terrain Categories:",
              "Category 1 = Open country with no obstructions",
              "Category 2 = Open country with scattered windbreaks",
              "Category 3 = Country with many windbreaks",
              "Category 4 = Surface with large And frequent obstructions"
             })
        ' Assigned to the backing field so no validation runs before TerrainUI exists. The setter
        ' is applied later with the same value.
        _Terrain = "1"
        TerrainUI = New UIDropDown(Me, NameOf([Terrain]), "Terrain", TT_Text, NameOf([TerrainUI])) With {.Description = $"Terrain Category [IS 875(3) {Ref.Sec}6.3.2.1]", .BindItemSource = NameOf(TerrainList)}

        TT_Modes =
            MultiLine({"Enter the maximum number of modes that are be considered in the Along Wind Loads.",
              "Is 6533 Para 8.3.6 indicates that the first mode Is sufficient for most chimneys;",
              "however, higher modes should be considered when the chimney Is very tall (>= 80 m),",
              "Or when consideration of mass, stiffness And disposition of various loads acting on",
              "the chimney require a more thorough analysis",
              "If the user enters 0, then all of the modes will be considered.",
              "Entering any value >= 1 will use all modes up to And including the number entered."})

        ModesUI = New UIEntry(Me, NameOf(Modes), UITypes.Integer, Unit.Integer, "Modes", TT_Modes, NameOf(ModesUI)) _
                   With {.Description = "Number of Modes to be Considered in Dynamic Load Calculations"}

        TT_Mk =
            MultiLine({"Select type of terrain which is used for Coefficient of Pulsation of Speed Thrust",
             "parameter 'mk' per IS 6533 Table 6: ",
             "",
             "Type A: Relates to open locations (Steppe, desert, sea coast, lake, reservoir, etc..",
             "",
             "Type B: Relates to outskirts of town, widespread forest and its like, regular",
             "        obstacles of height more than 10 m"})
        LOCUI = New UIDropDown(Me, NameOf([LOC]), "LOC", TT_Mk, NameOf([LOCUI])) With {.Description = $"Location considered for mk coefficient [IS 6533(2) {Ref.Tbl} 6]", .BindItemSource = NameOf(LOCList)}

        tt_25 =
            MultiLine({
                      "IS 6533 Part 2 Section 8.2.3 indicates to use a shape factor of 0.7 for the stack",
                      "without strakes. There are shape factors provided in IS 875 Part 3 Table 25 that are",
                      "based upon the height to diameter ratio.  For most stacks, the Table 25 produces a ",
                      "smaller shape factor, since the maximum value in this table is 0.6.  By Enabling this",
                      "option, the user is using the generally lower values from table 25."
                      })
        UseTable25 = New Units.Boolean(Me, "Table25", $"Use IS 875(3) {Ref.Tbl} 25 for Shape Factor Determination", tt_25, NameOf([UseTable25]))

        DisplayIncreaseModes = True

        ' Indexed as terrain category (1–4), then structure class ("A"/"B"/"C" from StrucClass),
        ' then position 1–14. Position k pairs with ZValues(k−1) in K2. For example, terrain 2,
        ' class B, position 3 corresponds to 20 m and gives 1.05.
        K2Data = New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of Integer, Double))) From {
            {1, New Dictionary(Of String, Dictionary(Of Integer, Double)) From {    ' Type of terrain
                {"A", New Dictionary(Of Integer, Double) From {
                    {1, 1.05}, {2, 1.09}, {3, 1.12}, {4, 1.15}, {5, 1.2}, {6, 1.26}, {7, 1.3}, {8, 1.32}, {9, 1.34}, {10, 1.35}, {11, 1.37}, {12, 1.38},
                    {13, 1.39}, {14, 1.4}}},    ' Class of Structure
                {"B", New Dictionary(Of Integer, Double) From {
                    {1, 1.03}, {2, 1.07}, {3, 1.1}, {4, 1.13}, {5, 1.18}, {6, 1.24}, {7, 1.28}, {8, 1.3}, {9, 1.32}, {10, 1.34}, {11, 1.35}, {12, 1.36},
                    {13, 1.37}, {14, 1.38}}},    ' Class of Structure
                {"C", New Dictionary(Of Integer, Double) From {
                    {1, 0.99}, {2, 1.03}, {3, 1.06}, {4, 1.09}, {5, 1.14}, {6, 1.2}, {7, 1.24}, {8, 1.26}, {9, 1.28}, {10, 1.3}, {11, 1.31}, {12, 1.32},
                    {13, 1.33}, {14, 1.34}}}     ' Class of Structure
                }
            },
            {2, New Dictionary(Of String, Dictionary(Of Integer, Double)) From {
                {"A", New Dictionary(Of Integer, Double) From {
                    {1, 1.0}, {2, 1.05}, {3, 1.07}, {4, 1.12}, {5, 1.17}, {6, 1.24}, {7, 1.28}, {8, 1.3}, {9, 1.32}, {10, 1.34}, {11, 1.35}, {12, 1.35},
                    {13, 1.35}, {14, 1.35}}},
                {"B", New Dictionary(Of Integer, Double) From {
                    {1, 0.98}, {2, 1.02}, {3, 1.05}, {4, 1.1}, {5, 1.15}, {6, 1.22}, {7, 1.25}, {8, 1.28}, {9, 1.31}, {10, 1.34}, {11, 1.35}, {12, 1.35},
                    {13, 1.35}, {14, 1.35}}},
                {"C", New Dictionary(Of Integer, Double) From {
                    {1, 0.93}, {2, 0.97}, {3, 1.0}, {4, 1.04}, {5, 1.1}, {6, 1.17}, {7, 1.21}, {8, 1.24}, {9, 1.26}, {10, 1.28}, {11, 1.29}, {12, 1.3},
                    {13, 1.31}, {14, 1.32}}}
                }
            },
            {3, New Dictionary(Of String, Dictionary(Of Integer, Double)) From {
                {"A", New Dictionary(Of Integer, Double) From {
                    {1, 0.91}, {2, 0.97}, {3, 1.01}, {4, 1.06}, {5, 1.12}, {6, 1.2}, {7, 1.24}, {8, 1.27}, {9, 1.29}, {10, 1.31}, {11, 1.32}, {12, 1.34},
                    {13, 1.35}, {14, 1.36}}},
                {"B", New Dictionary(Of Integer, Double) From {
                    {1, 0.88}, {2, 0.94}, {3, 0.98}, {4, 1.03}, {5, 1.09}, {6, 1.17}, {7, 1.21}, {8, 1.24}, {9, 1.26}, {10, 1.28}, {11, 1.3}, {12, 1.31},
                    {13, 1.32}, {14, 1.33}}},
                {"C", New Dictionary(Of Integer, Double) From {
                    {1, 0.82}, {2, 0.87}, {3, 0.91}, {4, 0.96}, {5, 1.02}, {6, 1.1}, {7, 1.15}, {8, 1.18}, {9, 1.2}, {10, 1.22}, {11, 1.24}, {12, 1.25},
                    {13, 1.26}, {14, 1.28}}}
                }
            },
            {4, New Dictionary(Of String, Dictionary(Of Integer, Double)) From {
                {"A", New Dictionary(Of Integer, Double) From {
                    {1, 0.8}, {2, 0.8}, {3, 0.8}, {4, 0.97}, {5, 1.1}, {6, 1.2}, {7, 1.24}, {8, 1.27}, {9, 1.28}, {10, 1.3}, {11, 1.31}, {12, 1.32},
                    {13, 1.33}, {14, 1.34}}},
                {"B", New Dictionary(Of Integer, Double) From {
                    {1, 0.76}, {2, 0.76}, {3, 0.76}, {4, 0.93}, {5, 1.05}, {6, 1.2}, {7, 1.24}, {8, 1.27}, {9, 1.28}, {10, 1.3}, {11, 1.31}, {12, 1.32},
                    {13, 1.33}, {14, 1.34}}},
                {"C", New Dictionary(Of Integer, Double) From {
                    {1, 0.67}, {2, 0.67}, {3, 0.67}, {4, 0.83}, {5, 0.95}, {6, 1.05}, {7, 1.1}, {8, 1.13}, {9, 1.16}, {10, 1.17}, {11, 1.19}, {12, 1.2},
                    {13, 1.21}, {14, 1.22}}}
                }
            }
        }

        ' This local Lined constant shadows the Lined property inside this constructor only; it is
        ' a table value, not the lined flag.
        Const Lined As Double = 0.6
        Const Dyn_Rest As Double = 0.83
        Const IsoLined As Double = 0.75

        ' Each row is (elevation in m, mk for LOC "A", mk for LOC "B"), in ascending order. The
        ' huge last elevation makes every height above 350 m fall in a final interval whose values
        ' are constant. Mk interpolates within this table: at 30 m with LOC "A", the 40 m row
        ' gives slope (0.55−0.48)/(20−40) = −0.0035 and a result of −0.0035·(30−40)+0.48 = 0.515.
        _ElData = {
                       New Tuple(Of Double, Double, Double)(0, Lined, Dyn_Rest),
                       New Tuple(Of Double, Double, Double)(10, Lined, Dyn_Rest),
                       New Tuple(Of Double, Double, Double)(20, 0.55, IsoLined),
                       New Tuple(Of Double, Double, Double)(40, 0.48, 0.65),
                       New Tuple(Of Double, Double, Double)(60, 0.46, 0.6),
                       New Tuple(Of Double, Double, Double)(100, 0.42, 0.54),
                       New Tuple(Of Double, Double, Double)(200, 0.38, 0.46),
                       New Tuple(Of Double, Double, Double)(350, 0.35, 0.4),
                       New Tuple(Of Double, Double, Double)(9 * 10 ^ 99, 0.35, 0.4)}

        ' The critical speed used instead of Vb whenever Vortex is set, through Vused, Pz and the
        ' swap in Calc_Wind_Press.
        Vcr = New Units.Velocity(Me, Html.Subscript("V", "cr"), "Vortex Shedding Critical Wind Speed", Nothing, Sign.Signed, NameOf(Vcr)) With {.SetDefaultMPH_MeterPerSec = True}

        ' These parameters carry no values; they serve as table column headers and note
        ' definitions. The descriptions of num, n and Pdyn call Pst(0), Mk(0), E1() and V() while
        ' building their text, so those methods run during construction.
        A = New Parameter("A", "Effective Wind Area including Shape Factors")
        H = New Parameter("h", "Height of Element")
        mz = New Parameter(Html.Subscript("M", "z"), $"Mass Of Element [IS 6533 {Ref.Tbl} 6]")
        phi = New Parameter("φ", "Normalized Mode Shape")
        den = New Parameter("Den", $"{phi.Superscript("2")}•{mz} [IS 6533 {Ref.Sec}8.3.4]")
        num = New Parameter("Num", $"{phi}•{Pst(0)}•{Mk(0)} [IS 6533 {Ref.Sec}8.3.4]")
        n = New Parameter("η", $"Deduced Accel: {phi}•Σ{num}/Σ{den} [IS 6533 {Ref.Sec}8.3.4]")
        Pdyn = New Parameter(Html.Subscript("P", "dyn"), $"Dynamic Force: {mz}•{E1()}•{n}•{V()} [IS 6533 {Ref.Sec}8.3.2]")

        ' Starts empty rather than Nothing, so the PressuresStatic getter returns this empty
        ' collection until Calc_Wind_Press_Static resets it to Nothing.
        _PressuresStatic = New GenericCollection(Of PressureStatic)

        ' First mode index used by the dynamic, SRSS and total loops, which all start here and run
        ' to MaxMode.
        MinMode = 0
        ' These defaults match the defaults passed to LineIO in FileIO. Header is the error header
        ' that Validate uses for Modes.
        Vb.mps.Value = 30
        K1.Places3.Value = 1
        K3.Places3.Value = 1
        Terrain = "1"
        Modes = 1
        LOC = "A"
        UseTable25.Value = False
        Code_Wind = "Code_Wind_Indian"
        WindLoadsStatic = New ClsMembJointLoad_Collection
        Header = "Wind Indian"
    End Sub

    ''' <summary>
    ''' Starts from a fully constructed default instance and overwrites the user inputs. Unit
    ''' objects receive copies of their values, so the clone keeps its own objects. CloneBase then
    ''' copies the base-class state.
    ''' </summary>
    Function Clone() As ClsWind_Indian
        Clone = New ClsWind_Indian

        Clone.Title = Title
        Clone.Vb.Value = Vb.Value
        Clone.K1.Value = K1.Value
        Clone.K3.Value = K3.Value
        Clone.K4.Value = K4.Value
        Clone.Terrain = Terrain
        Clone.Modes = Modes
        Clone.LOC = LOC
        Clone.UseTable25.Value = UseTable25.Value
        Clone.Vortex = Vortex

        CloneBase(Clone.[With]())
        Return Clone.[With]()
    End Function


    ''' <summary>
    ''' Every key is namespaced with "INDIAN." after the caller's prefix, and each LineIO call
    ''' carries the same default as the constructor.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix = prefix & "INDIAN."

        Vb.mps.LineIO(prefix & "V", 30)

        K1.Places3.LineIO(prefix & "K1", 1)
        K3.Places3.LineIO(prefix & "K3", 1)

        ValretroFileIO.LineIO(prefix & "TERRAIN", Terrain, "1")
        ValretroFileIO.LineIO(prefix & "LOC", LOC, "A")

        ValretroFileIO.LineIO(prefix & "MODES", Modes, 1)
        UseTable25.All.LineIO(prefix & "USETABLE25", False)
    End Sub
#Region "IWind"

#Region "Wind Pressures"

#Region "Static"
#Region "Stat Params"

#Region "K2: Elevation factor"
    ''' <summary>
    ''' ZValues are elevations in metres that match the 14 positions of each K2Data row. Below 10 m
    ''' the first value is used, at or above 500 m the last, and in between the method interpolates
    ''' linearly between the bracketing positions. For example, at 25 m with terrain 1, class A, the
    ''' loop finds i = 2 (20–30 m) and interpolates 1.12 and 1.15 to 1.135. A class outside A/B/C
    ''' leaves the result at 0.
    ''' </summary>
    Protected Overridable Function K2(
    Optional Elev As Double = 0,        ' Elevation
    Optional OverrideTerrain As Integer = -1,
    Optional OverridesStrucClass As String = Nothing) As Parameter Implements IStackWind.K2
        Dim ZValues() As Double = {10, 15, 20, 30, 50, 100, 150, 200, 250, 300, 350, 400, 450, 500}
        ' Elevations used for K2 Calculation

        ' Convert StrucClass Contents to Integer

        Dim iIndex As Integer
        Dim dResult As Double
        Dim ClassDictionary As New Dictionary(Of String, Integer) From {
        {"A", 1},
        {"B", 2},
        {"C", 3}}
        ' An OverrideTerrain of −1 means no override; otherwise the given category replaces the
        ' Terrain input.
        Dim TerrainPtr = If(OverrideTerrain <> -1, OverrideTerrain, Terrain)

        Dim StrucClass_Str = If(OverridesStrucClass Is Nothing, StrucClass.Value, OverridesStrucClass)

        If ClassDictionary.TryGetValue(StrucClass_Str, iIndex) Then
            If Elev < ZValues(0) Then
                dResult = K2Data(TerrainPtr)(StrucClass_Str)(1)
            ElseIf Elev >= ZValues(13) Then
                dResult = K2Data(TerrainPtr)(StrucClass_Str)(14)
            Else
                For i As Integer = 0 To 12
                    If Elev >= ZValues(i) AndAlso Elev < ZValues(i + 1) Then
                        dResult =
                            Interpolate_LinLin(ZValues(i), Elev, ZValues(i + 1), K2Data(TerrainPtr)(StrucClass_Str)(i + 1),
                                               K2Data(TerrainPtr)(StrucClass_Str)(i + 2), True)
                    End If
                Next
            End If
        End If
        Return New Parameter(Html.Subscript("K", "2"), "Elevation factor", dResult, Unit.None.Places3, "ENGLISH")
    End Function
#End Region

    ''' <summary>
    ''' Scans _ElData from the highest row down and stops at the first interval that brackets Elev.
    ''' At an exact breakpoint the upper interval wins, which yields that row's value either way. A
    ''' LocOverride changes LOC permanently, through its setter.
    ''' </summary>
    Protected Function Mk(Elev As Double, Optional LocOverride As String = Nothing) As Parameter
        If LocOverride IsNot Nothing Then LOC = LocOverride.ToUpper

        Dim dResult As Double
        For i As Integer = _ElData.Length - 1 To 0 Step -1
            If Elev <= _ElData(i).Item1 And Elev >= _ElData(i - 1).Item1 Then
                If LOC = "A" Then
                    Dim Slope = (_ElData(i - 1).Item2 - _ElData(i).Item2) / (_ElData(i - 1).Item1 - _ElData(i).Item1)
                    dResult = Slope * (Elev - _ElData(i).Item1) + _ElData(i).Item2
                Else
                    Dim Slope = (_ElData(i - 1).Item3 - _ElData(i).Item3) / (_ElData(i - 1).Item1 - _ElData(i).Item1)
                    dResult = Slope * (Elev - _ElData(i).Item1) + _ElData(i).Item3
                End If
                Exit For
            End If
        Next
        Return New Parameter(Html.Subscript("m", "k"), $"Coefficient of Pulsation [IS 6533 {Ref.Tbl} 6]", dResult, Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' When UseTable25 is off, a fixed 0.7 is returned without looking at geometry. Otherwise a
    ''' zero height falls back to StackHt and a zero OD to the FEA's outer diameter, floored at
    ''' 0.001 so that h/d never divides by zero.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(
    OD_ft As Double,
    Optional OverallHt_ft As Double = 0,
    Optional WindElev_ft As Double = 0) As Parameter Implements IStackWind.ShapeFactorCylinder
        Dim sName As String = Html.Subscript("C", "f")

        If (Not UseTable25) Then ' IS6533(2):8.2.3
            Return New Parameter(sName, $"Stack without strakes [IS 6533(2) {Ref.Sec}8.2.3]", 0.7, Unit.None.Places3, "ENGLISH")
        End If

        OverallHt_ft = If(OverallHt_ft.IsZero(0.0001), StackHt(), OverallHt_ft)
        If OD_ft.IsZero(0.0001) Then
            OD_ft = FEA.RisElems.Find_OD(0, False)
            OD_ft = If(OD_ft <= 0, 0.001, OD_ft)
        End If
        Dim hd_Ratio As Double = OverallHt_ft / OD_ft

        Dim HtToDiaRatio As New List(Of Double)
        Dim Cf As New List(Of Double)
        ' Vb·d in m²/s selects the table: below 6 the first row set applies, otherwise the second.
        ' For example, 30 m/s with a 5 ft (1.524 m) OD gives 45.7, so the second set applies, and
        ' h/d = 20 gives 0.6 from List_Lookup.
        For Each Row As (HRatio As Double, Cf As Double) In If((Vb.mps * (OD_ft * 0.3048)) < 6,
                    {(0.0, 0.7), (0.5, 0.7), (1.0, 0.7), (2.0, 0.7), (5.0, 0.8), (10.0, 0.9), (20.0, 1.0),
                     (1000000.0, 1.2)},
                    {(0.0, 0.5), (0.5, 0.5), (1.0, 0.5), (2.0, 0.5), (5.0, 0.5), (10.0, 0.5), (20.0, 0.6),
                     (1000000.0, 0.6)})
            HtToDiaRatio.Add(Row.HRatio)
            Cf.Add(Row.Cf)
        Next

        Return New Parameter(sName, $"Shape factor based h/d = {hd_Ratio:#.###} [IS 875(3) {Ref.Tbl} 25]", List_Lookup(HtToDiaRatio, Cf, hd_Ratio, False, True), Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' An OverrideE0 within 0.01 of −1 counts as no override, so E0() is used. E0 is clamped to
    ''' 0–0.2, the range of E1Data, so some interval always brackets it.
    ''' </summary>
    Protected Function E1(
                       Optional OverrideE0 As Double = -1,
                       Optional OverrideLined As Object = Nothing) As Parameter Implements IWindVortex.E1
        Dim dE0 As Double = If(OverrideE0.IsNotEqual(-1, 0.01),  ' E0: Dynamic Coefficient (Fig 6)
        OverrideE0, CDbl(E0()))
        If dE0 < 0 Then
            dE0 = 0
        ElseIf dE0 > 0.2 Then
            dE0 = 0.2
        End If

        Dim bLined As Boolean = If(OverrideLined IsNot Nothing, CBool(OverrideLined), Me.Lined)

        Dim dResult As Double

        ' There is no Exit For, so at a breakpoint the lower interval assigns last; both intervals
        ' give the same value there. For example, lined with E0 = 0.06 falls between 0.05 (1.9)
        ' and 0.075 (2.1) and gives 1.98.
        For i As Integer = E1Data.Count - 1 To 1 Step -1
            If dE0 <= E1Data(i).E0 And dE0 >= E1Data(i - 1).E0 Then
                If bLined Then
                    dResult = Interpolate_LinLin(E1Data(i - 1).E0, dE0, E1Data(i).E0, E1Data(i - 1).Lined, E1Data(i).Lined, True)
                Else
                    dResult = Interpolate_LinLin(E1Data(i - 1).E0, dE0, E1Data(i).E0, E1Data(i - 1).UnLined, E1Data(i).UnLined, True)
                End If
            End If
        Next

        Return New Parameter(Html.Subscript("ξ", "1"), $"Coefficient of Dynamic Influence [IS 6533(2) {Ref.Tbl} 5]", dResult, Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' The value is T times Vb in m/s divided by 1200. For example, T = 1.5 s with Vb = 30 gives
    ''' 0.0375. During a vortex run Vb already holds Vcr because of the swap in Calc_Wind_Press.
    ''' </summary>
    Protected Function E0() As Parameter
        Return New Parameter(Html.Subscript("ξ", "0"), $"Dynamic Coefficient: {T()}•{Vused()}/1200 [IS 6533 {Ref.Tbl} 5]", T() * Vb.mps / 1200, Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' F and T read the DynMode field that Calc_Wind_Press stores, so E0, E1 and V follow that
    ''' stored mode rather than the mode passed to PressuresDynamic.
    ''' </summary>
    Protected Function F() As Parameter  ' Frequency of Cantilevered Chimney
        Return DynMode.FrequencyParam
    End Function

    Protected Function T() As Parameter  ' Period of Cantilevered Chimney
        Return DynMode.PeriodParam()
    End Function


    ''' <summary>
    ''' A read-only auto-property whose backing field _ElData is filled in the constructor; Mk reads
    ''' that field directly.
    ''' </summary>
    Private ReadOnly Property ElData As Tuple(Of Double, Double, Double)()

    Public Property Vcr As Units.Velocity Implements IWindVortex.Vcr
    ''' <summary>
    ''' A zero OverrideStackHtMeters means using StackHt converted to metres. Heights outside 45–450
    ''' m take the end row. Inside that range each V column is interpolated between the bracketing
    ''' rows. For example, 90 m lies between 60 and 120, giving V1 = 0.625, V2 = 0.7 and V3 = 0.75.
    ''' </summary>
    Protected Function V(
                          Optional OverrideE0 As Double = -1,
                          Optional OverrideStackHtMeters As Double = 0) As Parameter
        Dim CoefsV As New CoefficientV
        OverrideStackHtMeters = If(OverrideStackHtMeters.IsNotZero, OverrideStackHtMeters,
                                   StackHt() * 0.304801)
        If OverrideStackHtMeters >= CoefficientVData.Last.H Then
            CoefsV = CoefficientVData.Last
        ElseIf OverrideStackHtMeters <= CoefficientVData.First.H Then
            CoefsV = CoefficientVData.First
        Else
            For i As Integer = CoefficientVData.Count - 1 To 0 Step -1
                If OverrideStackHtMeters <= CoefficientVData(i).H And
                   OverrideStackHtMeters >= CoefficientVData(i - 1).H Then
                    Dim dSlope As Double = (CoefficientVData(i - 1).V1 - CoefficientVData(i).V1) /
                                           (CoefficientVData(i - 1).H - CoefficientVData(i).H)
                    CoefsV.V1 = dSlope * (OverrideStackHtMeters - CoefficientVData(i).H) + CoefficientVData(i).V1
                    dSlope = (CoefficientVData(i - 1).V2 - CoefficientVData(i).V2) /
                             (CoefficientVData(i - 1).H - CoefficientVData(i).H)
                    CoefsV.V2 = dSlope * (OverrideStackHtMeters - CoefficientVData(i).H) + CoefficientVData(i).V2
                    dSlope = (CoefficientVData(i - 1).V3 - CoefficientVData(i).V3) /
                             (CoefficientVData(i - 1).H - CoefficientVData(i).H)
                    CoefsV.V3 = dSlope * (OverrideStackHtMeters - CoefficientVData(i).H) + CoefficientVData(i).V3
                    Exit For
                End If
            Next
        End If

        Dim DynamicCoef As Double = If(OverrideE0.IsNotEqual(-1, 0.01), OverrideE0, E0().Value)

        Dim dResult As Double

        ' The three columns are spread over E0 breakpoints 0.05, 0.1 and 0.2, and E0 values
        ' outside that span are clamped to the end columns. For example, with the 90 m row and E0
        ' = 0.075, interpolating between V1 and V2 gives 0.6625.
        If DynamicCoef <= 0.05 Then
            dResult = CoefsV.V1
        ElseIf DynamicCoef >= 0.2 Then
            dResult = CoefsV.V3
        Else
            If DynamicCoef > 0.05 And DynamicCoef <= 0.1 Then
                dResult = Interpolate_LinLin(0.05, DynamicCoef, 0.1, CoefsV.V1, CoefsV.V2, True)
            Else
                dResult = Interpolate_LinLin(0.1, DynamicCoef, 0.2, CoefsV.V2, CoefsV.V3, True)
            End If
        End If

        Return New Parameter("ν", $"Coefficient Of Space Correlation [IS 6533(2) {Ref.Tbl} 7]", dResult, Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' Without vortex, the value is Vused·K1·K2(z)·K3 with z in metres; for example, 30·1·1.135·1 =
    ''' 34.05. With vortex, the value is Vused in m/s, which is Vcr's value.
    ''' </summary>
    Public Overridable Function Vz(Optional z As Double = 0) As Units.Velocity Implements IWind.Vz
        If Vortex Then
            Vz = New Units.Velocity(Me, Html.Subscript("V", "cr"), $"{Vused().Squared()}/16", Nothing, Sign.Signed, NameOf(Vz))
            Vz.SetDefaultValue = Units.Velocity.From.MeterPerSec(Vused().mps)
            Exit Function
        End If

        Vz = New Units.Velocity(Me, Html.Subscript("V", "z"), $"{Vused()}•{K1}•{K2(z)}•{K3} [IS 875(3) {Ref.Sec}6.3]", Nothing, Sign.Signed, NameOf(Vz))
        Vz.SetDefaultValue = Units.Velocity.From.MeterPerSec(Vused().mps * K1.Places3 * K2(z) * K3.Places3)
    End Function

    ''' <summary>
    ''' Without vortex, the value is 0.6·Vz(z)² (34.05 gives 695.6). With vortex, the value is Vcr²
    ''' divided by 16, independent of z (20 gives 25). The value is stored through the KPa unit.
    ''' </summary>
    Protected Function Pz(Optional z As Double = 0) As Units.WindPress Implements IWind.Pz
        If Vortex Then
            Pz = New Units.WindPress(Me, Html.Subscript("q", "cr"), $"{Vb.Squared()}/16 [IS 875(3) {Ref.Sec}7.2]", Nothing, Sign.Signed, NameOf(Pz))
            Pz.SetDefaultValue = Units.WindPress.From.KPa(Vcr.mps ^ 2 / 16)
            Exit Function
        End If

        Pz = New Units.WindPress(Me, Html.Subscript("p", "z"), $"Wind Pressure: 0.6•{Vz(0).Squared()} [IS 875(3) {Ref.Sec}7.2]", Nothing, Sign.Signed, NameOf(Pz))
        Pz.SetDefaultValue = Units.WindPress.From.KPa(0.6 * Vz(z).mps ^ 2)
    End Function

    ''' <summary>
    ''' Carries only a label and formula text, used as a header and note. The numeric static forces
    ''' live in PressureStatic.Pst.
    ''' </summary>
    Protected Function Pst(Optional z As Double = 0) As Parameter Implements IStackWind.Pst
        Return New Parameter(Html.Subscript("P", "st"), $"Static Force: {A}•{Pz(z)} [IS 6533 {Ref.Sec}8.2.3)")
    End Function

    ''' <summary>
    ''' Converts the stack height in feet to metres. Above 50 m gives "C", 20–50 m gives "B", and
    ''' anything else gives "A"; for example, 100 ft is 30.48 m, which gives "B". K2 uses this class
    ''' to choose its K2Data row.
    ''' </summary>
    Private Function StrucClass() As Units.String
        Dim HtM As Double = StackHt() * 0.304801

        If HtM > 50.0 Then
            Return New Units.String(Me, "Class", "Stack Height is greater than 50 m (165 ft)", Nothing, NameOf(StrucClass)) With {.Value = "C"}
        ElseIf HtM >= 20.0 And HtM <= 50.0 Then
            Return New Units.String(Me, "Class", "Stack Height is between 20 m and 50 m", Nothing, NameOf(StrucClass)) With {.Value = "B"}
        Else
            Return New Units.String(Me, "Class", "Stack Height is less than 20 m", Nothing, NameOf(StrucClass)) With {.Value = "A"}
        End If
    End Function

#End Region    '----------------- End Stat Params

#End Region

#Region "Private Subs"

    ''' <summary>
    ''' Stores the context that all later calculations read, then clears the shared result lists.
    ''' Clearing here keeps repeated runs from appending to the previous results.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, _Lined As Boolean, _Vortex As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection Implements IWindVortex.Calc_Wind_Press
        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode
        Vortex = _Vortex
        Lined = _Lined
        WindPress.Clear()
        List_qz.Clear()
        WindLoads.Clear()
        WindLoadsStatic.Clear()
        ' The prompt appears at most once per instance, because either answer clears
        ' DisplayIncreaseModes. Answering Yes sets Modes to 0 so that every mode is used.
        If StackSys.StackHt() * 0.304801 >= 80 And Modes = 1 And DisplayIncreaseModes Then
            If ValretroBox.Show("This stack ≥ 80 m, And IS 6533 Para 8.3.6 recommends that more than the first mode be considered When calculating dynamic wind loads.  Would you Like For the # Of modes To be increased?", "Increase Modes", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel") = System.Windows.MessageBoxResult.Yes Then
                Modes = 0
                DisplayIncreaseModes = False
            Else
                DisplayIncreaseModes = False
            End If
        End If

        ' In a vortex run, tmpVb keeps the original basic speed while Vb.mph temporarily holds
        ' Vcr, so every formula reading Vb uses the critical speed. Afterwards Vb is replaced by
        ' the tmpVb object itself.
        Dim tmpVb As Units.Velocity = New Units.Velocity
        If Vortex Then
            tmpVb = New Units.Velocity(Me, Vb.Parameter, Vb.Description, Nothing, Sign.Signed, NameOf(Calc_Wind_Press))
            tmpVb.SetDefaultValue = Units.Velocity.From.MilePerHour(Vb.mph)
            Vb.mph.Value = Vcr.mph
        End If

        ' The order matters. The static pass rebuilds the cache, the dynamic pass reads it and
        ' fills PressuresDynamicAllModes, and the total pass reads both.
        Dim output As ClsOutput_Collection = New ClsOutput_Collection
        output.Add(Calc_Wind_Press_Static())
        output.Add(Calc_Wind_Press_Dynamic())
        output.Add(Calc_Wind_Press_Total())

        If Vortex Then Vb = tmpVb

        Return output
    End Function
#End Region  '--------------- End Private Subs

#Region "Private Subs"
    ''' <summary>
    ''' Built lazily and only when the cache is Nothing. All quantities are metric: H is the element
    ''' length (top minus bottom elevation), Elev is the elevation plus the base distance, A is the
    ''' wind area per length times H, and M is the average mass per length times H.
    ''' </summary>
    Protected ReadOnly Property PressuresStatic() As GenericCollection(Of PressureStatic)
        Get
            If _PressuresStatic Is Nothing Then
                _PressuresStatic = New GenericCollection(Of PressureStatic)
                WindLoadsStatic.Clear()
                For Each re As ClsRisElem In FEA.RisElems
                    Dim p As New PressureStatic With {
                        .H = re.Elevation * Unit.Elevation.Flex3.Metric_Per_English - FEA.RisElems.ElBot(re) * Unit.Elevation.Flex3.Metric_Per_English,
                        .Elev = re.Elevation * Unit.Elevation.Flex3.Metric_Per_English +
                                    RefElevs.Base_Dist * Unit.Elevation.Flex3.Metric_Per_English
                    }
                    p.A = re.WindAreas.Total * Unit.Length.Ft_m_3places.Metric_Per_English * p.H
                    p.Muni = FEA.RisMasses.Avg_Weight_of_RisElem(re, RisElems, FEA.Config.Corroded) * Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
                    p.M = p.Muni * p.H

                    p.Pz.KPa.Value = Pz(p.Elev).KPa.Value
                    p.Pst = p.A * p.Pz.KPa
                    p.Mk = Mk(p.Elev).Value
                    p.K2 = K2(p.Elev)
                    p.Vz.mps.Value = Vz(p.Elev).mps.Value
                    Dim Idx As Integer = FEA.RisElems.IndexOf(re)
                    ' Pst/H is the force per unit length, converted to lb/ft for the member load.
                    ' List_qz receives that load divided by the element's wind area, or 0 when the
                    ' area is 0.
                    Dim WindLoad As Double = p.Pst / p.H * Unit.UniformForce.Lb_ft.English_Per_Metric
                    Dim WindArea As Double = re.WindAreas.Total
                    Dim WindPressure As Double = If(WindArea > 0, WindLoad / WindArea, 0)

                    WindLoadsStatic.AddMembUni_lb_per_ft("Static Wind Load Memb # " & Idx.ToString, FEA.Members(Idx).Num,
                                                      WindLoad, "Vortex")

                    List_qz.Add(WindPressure)
                    _PressuresStatic.Add(p)
                Next
            End If

            Return _PressuresStatic
        End Get
    End Property

    ''' <summary>
    ''' The default property that Calc_Wind_Press_Dynamic invokes as Me(CurMode). It is rebuilt on
    ''' every call and needs at least one mode-shape entry per element. For each element it computes
    ''' η = φ·Σnum/Σden, or 0 when Σden is 0, and then Pdyn = M·E1·η·V.
    ''' </summary>
    Protected Default ReadOnly Property PressuresDynamic(_DynMode As ClsDynMode) As GenericCollection(Of PressureDynamic)
        Get
            Dim Result As New GenericCollection(Of PressureDynamic)
            For i As Integer = 0 To FEA.RisElems.Count - 1
                Dim p = PressuresStatic.Items(i)
                Result.Add(New PressureDynamic(_DynMode.NormalizedModeShapeList(i), p.Pst, p.Mk, p.M))
            Next

            Dim iSum As Double = Result.GetListOfDouble(Function(x) x.Numerator, False).Sum
            Dim iSumDen As Double = Result.GetListOfDouble(Function(x) x.Denominator, False).Sum
            For i As Integer = 0 To FEA.RisElems.Count - 1
                With Result.Items(i)
                    .n = If(iSumDen <> 0, .Phi * iSum / iSumDen, 0)
                    .Pdyn = .M * E1() * .n * V()
                End With
            Next
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' Resetting the cache forces PressuresStatic to rebuild from the current inputs, which also
    ''' clears and refills WindLoadsStatic.
    ''' </summary>
    Protected Function Calc_Wind_Press_Static() As ClsOutput_Collection
        _PressuresStatic = Nothing

        Dim Elev_US = PressuresStatic.GetListOfObject(Function(x) x.Elev, "Total")
        Dim Elev_Metric = PressuresStatic.GetListOfObject(Function(x) x.Elev, "")
        Dim val_K2 = PressuresStatic.GetListOfDouble(Function(x) x.K2, False)
        Dim val_Pz = PressuresStatic.GetListOfDouble(Function(x) x.Pz.KPa, False)
        Dim val_H = PressuresStatic.GetListOfDouble(Function(x) x.H, True)
        Dim val_Vz = PressuresStatic.GetListOfDouble(Function(x) x.Vz.mps, False)
        Dim val_A = PressuresStatic.GetListOfDouble(Function(x) x.A, True)
        Dim val_Pst = PressuresStatic.GetListOfDouble(Function(x) x.Pst, True)

        Dim output As ClsOutput_Collection = New ClsOutput_Collection
        Dim HdrStr As String
        Dim HdrStr3 As String
        If Vortex Then
            HdrStr = $"Along Wind Loads @ {Vcr} Acting During Vortex Shedding"
            HdrStr3 = "Along Wind Loads For Vortex Shedding"
        Else
            HdrStr = "Wind Loadings  per Indian Standards (Design Wind Speed)"
            HdrStr3 = "Wind Loads Per Indian Code"
        End If


        output.AddHdr(0, HdrStr3, HdrStr, "Ref IS 875 (Part 3) 2015 And IS 6533 Part 2: 1989", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        output.AddBlank()
        If Vortex Then
            output.AddLine($"Set {Vb} = {Vcr} for the along wind load analysis with Vortex Shedding.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            output.AddBlank()
        End If
        output.Add(InputEcho)
        output.AddBlank()

        Dim Title1 As String
        If Vortex Then
            Title1 = $"Static Wind Load (Critical Wind Speed {Vcr})"
        Else
            Title1 = $"Static Wind Load (Design Wind Speed {Vb})"
        End If

        Dim Table1 = New ClsTableData(Me, 1, Prefix() & "Static Wind", Title1, "", True, True, True)
        Table1.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_US, "METRIC", "METRIC")
        Table1.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_Metric, "METRIC", "ENGLISH")

        Table1.Cols.AddDouble(H.Parameter, "", Unit.Length.Ft_m_3places, val_H, "METRIC", "METRIC")
        Table1.Cols.AddDouble(K2().Parameter, "", Unit.None.Places3, val_K2, "METRIC", "METRIC")
        Table1.Cols.AddDouble(Vz().Parameter, "", Unit.Velocity.Mph_mPers, val_Vz, "METRIC", "METRIC")
        Table1.Cols.AddDouble(Pz().Parameter, "", Unit.WindPress.Psf_KPa, val_Pz, "METRIC", "METRIC")
        Table1.Cols.AddDouble(A.Parameter, "", Unit.Area.Ft_m_2place, val_A, "METRIC", "METRIC")
        Table1.Cols.AddDouble(Pst().Parameter, "", Unit.Force.Lb_N, val_Pst, "METRIC", "ENGLISH")
        Table1.Cols.AddDouble(Pst().Parameter, "", Unit.Force.Lb_N, val_Pst, "METRIC", "METRIC")

        Table1.Notes.Add2Col(H, K1, K2(), K3, K4,
                          Vz(), Pz(), A, Pst())

        output.Add(Table1.Output(Nothing, True))
        Return output
    End Function

    ''' <summary>
    ''' Returns the last mode index to process. A vortex run uses only mode index 0, Modes = 0 means
    ''' every FEA mode, and otherwise the value is Modes − 1 (Modes 3 gives indices 0–2).
    ''' </summary>
    Protected Function MaxMode() As Double
        If Not Vortex Then
            If Modes = 0 Then
                Return FEA.DynModes.Count - 1
            Else
                Return Modes - 1
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Each processed mode adds one collection to PressuresDynamicAllModes, whether or not its
    ''' period passes the 0.25 s check, so the SRSS total includes every mode. If a mode is missing,
    ''' everything built so far is dropped and an empty collection is returned.
    ''' </summary>
    Protected Function Calc_Wind_Press_Dynamic() As ClsOutput_Collection
        Dim output As ClsOutput_Collection = New ClsOutput_Collection

        PressuresDynamicAllModes = New List(Of GenericCollection(Of PressureDynamic))

        For i As Integer = MinMode To Math.Min(MaxMode(), FEA.DynModes.Count - 1)
            If FEA.DynModes.Count > 0 AndAlso FEA.DynModes(i) IsNot Nothing Then
                Dim CurMode As ClsDynMode = FEA.DynModes(i)
                If CurMode Is Nothing Then
                    CurMode = New ClsDynMode(FEA.RisElems.Count)
                Else
                    ' A mode with no shape gets a zero shape of element length, so every φ is 0,
                    ' every η is 0, and every Pdyn is 0.
                    If CurMode.NormalizedModeShapeList.Count = 0 Then
                        CurMode.NormalizedModeShapeList = List_Create(0.0, FEA.RisElems.Count)
                    End If
                End If

                Dim PressuresDynamic As GenericCollection(Of PressureDynamic) = Me(CurMode)
                PressuresDynamicAllModes.Add(PressuresDynamic)

                ' 1/Frequency is the period. For example, 2 Hz gives 0.5 s, which exceeds 0.25 s,
                ' so the full dynamic table is produced; shorter periods get only a note.
                If 1 / CurMode.Frequency > 0.25 Then    'Runs Along Wind Loading
                    Dim Elev_US = PressuresStatic.GetListOfObject(Function(x) x.Elev, "Total")
                    Dim Elev_Metric = PressuresStatic.GetListOfObject(Function(x) x.Elev, "")
                    Dim val_Pst = PressuresStatic.GetListOfDouble(Function(x) x.Pst, True)
                    Dim val_M = PressuresStatic.GetListOfDouble(Function(x) x.M, True)
                    Dim val_Mk = PressuresStatic.GetListOfDouble(Function(x) x.Mk, False)

                    Dim val_Phi = PressuresDynamic.GetListOfDouble(Function(x) x.Phi, False)
                    Dim val_Num = PressuresDynamic.GetListOfDouble(Function(x) x.Numerator, True)
                    Dim val_Den = PressuresDynamic.GetListOfDouble(Function(x) x.Denominator, True)
                    Dim val_eta = PressuresDynamic.GetListOfDouble(Function(x) x.n, False)
                    Dim val_Pdyn = PressuresDynamic.GetListOfDouble(Function(x) x.Pdyn, True)

                    Dim HdrStr As String
                    HdrStr = $"Dynamic Wind Loading for Mode # {CurMode.ModeNum} (Wind Speed {Vused()})"
                    output.AddHdr(1, Prefix() & "Dynamic Mode # " & CurMode.ModeNum.ToString, HdrStr, "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                    output.AddBlank()
                    output.Add(New IOutput() {F(), T(), E0(), E1(), V()})

                    Dim Table1 = New ClsTableData(Me, 1, "", Nothing, "", True, False, True)
                    Table1.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_US, "METRIC", "METRIC")
                    Table1.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_Metric, "METRIC", "ENGLISH")
                    Table1.Cols.AddDouble(Pst().Parameter, "", Unit.Force.Lb_N, val_Pst, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(phi.Parameter, "", Unit.None.Places3, val_Phi, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(mz.Parameter, "", Unit.Weight.Lb_Kg.Places0, val_M, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(Mk(0).Parameter, "", Unit.None.Places3, val_Mk, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(num.Parameter, "", Unit.Force.Lb_N, val_Num, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(den.Parameter, "", Unit.Weight.Lb_Kg.Places0, val_Den, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(n.Parameter, "", Unit.Acceleration.FtPerS2_mPerS2, val_eta, "METRIC", "METRIC")
                    Table1.Cols.AddDouble(Pdyn.Parameter, "", Unit.Force.Lb_N, val_Pdyn, "METRIC", "ENGLISH")
                    Table1.Cols.AddDouble(Pdyn.Parameter, "", Unit.Force.Lb_N, val_Pdyn, "METRIC", "METRIC")

                    Table1.Notes.Add2Col(mz, Mk(0), num, den, phi, Pst(), n, Pdyn)
                    output.Add(Table1.Output(Nothing, True))
                Else
                    Dim HdrStr As String = $"Dynamic Wind Loading for Mode # {CurMode.ModeNum} (Design Wind Speed {Vused()})"
                    output.AddHdr(1, Prefix() & "Dynamic Mode # " & CurMode.ModeNum.ToString & " Wind", HdrStr, "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                    output.AddBlank()
                    output.Add(New IOutput() {F(), T()})
                    output.AddLine($"Since {T()} <= 0.25 sec per IS 6533 Para 8.3.1 dynamic effect for this mode need not be considered", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    output.AddBlank()
                End If
            Else
                Return New ClsOutput_Collection
            End If
        Next
        Return output
    End Function

    ''' <summary>
    ''' Sums Pdyn² at one element over the stored modes. This relies on list positions matching mode
    ''' indices starting at MinMode.
    ''' </summary>
    Protected Function PdynSummationSquared(Index As Integer) As Double
        PdynSummationSquared = 0
        For j = MinMode To Math.Min(MaxMode(), PressuresDynamicAllModes.Count - 1)
            PdynSummationSquared += If(
                PressuresDynamicAllModes.Count = 0, 0, (PressuresDynamicAllModes(j).Items(Index)).Pdyn ^ 2)
        Next
    End Function

    ''' <summary>
    ''' Each element's total is Pst + √ΣPdyn²; for example, a Pst of 10 with Pdyn values of 3 and 4
    ''' gives 15. The total is converted to lb/ft and added to WindLoads, and its per-area value
    ''' goes to WindPress.
    ''' </summary>
    Protected Function Calc_Wind_Press_Total() As ClsOutput_Collection
        Dim val_WindPressTot As New List(Of Double)

        For i As Integer = 0 To FEA.RisElems.Count - 1
            Dim p As PressureStatic = PressuresStatic.Items(i)
            Dim val_PsTot = p.Pst + PdynSummationSquared(i) ^ 0.5
            val_WindPressTot.Add(val_PsTot)

            Dim WindLoad As Double = val_PsTot / p.H * Unit.UniformForce.Lb_ft.English_Per_Metric
            Dim WindArea As Double = FEA.RisElems(i).WindAreas.Total
            Dim WindPressure As Double = If(WindArea > 0, WindLoad / WindArea, 0)

            WindLoads.AddMembUni_lb_per_ft("Total Wind Load Memb # " & i.ToString, FEA.Members(i).Num, WindLoad, "Wind")

            WindPress.Add(WindPressure)
        Next
        ' Appends the sum of all element totals after the per-element values, as the last entry of
        ' the total column.
        val_WindPressTot.Add(val_WindPressTot.Sum)

        Dim strTitle As String
        If Vortex Then
            strTitle = $"Total Static + Dynamic Wind Load (Critical Wind Speed {Vcr})"
        Else
            strTitle = $"Total Static + Dynamic Wind Load (Design Wind Speed {Vb})"
        End If

        ' WindLoads and WindPress are already filled at this point, so with no FEA modes the loads
        ' still apply but no table is returned.
        If Not FEA.DynModes.HasItems Then Return New ClsOutput_Collection

        Dim Pdyn_Tot = New Parameter(Html.Subscript("P", "tot"),
                                     $"{Pst()} + Σ({Pdyn.Superscript("2")}){Html.Superscript("", "0.5")}  [IS 6533 {Ref.Sec}8.3.7]")

        Dim Elev_US = PressuresStatic.GetListOfObject(Function(x) x.Elev, "Total")
        Dim Elev_Metric = PressuresStatic.GetListOfObject(Function(x) x.Elev, "")
        Dim val_Pst = PressuresStatic.GetListOfDouble(Function(x) x.Pst, True)

        Dim Table8 = New ClsTableData(Me, 1, Prefix() & "Total Static + Dynamic", strTitle, "", True, True, True)
        Table8.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_US, "METRIC", "METRIC")
        Table8.Cols.AddCol("z", "", Unit.Elevation.Places3, 2, 1, Elev_Metric, "METRIC", "ENGLISH")
        Table8.Cols.AddDouble(Pst().Parameter, "All Modes", Unit.Force.Lb_N, val_Pst, "METRIC", "METRIC")
        ' Adds one Pdyn column per mode, reading PressuresDynamicAllModes by mode index, which
        ' assumes it holds every mode from MinMode onward.
        For Mode As Integer = MinMode To Math.Min(MaxMode(), FEA.DynModes.Count - 1)
            Dim sTitle As String = FEA.DynModes(Mode).ModeNum.ToString
            Dim PdynValues = PressuresDynamicAllModes(Mode).GetListOfDouble(Function(x) x.Pdyn, True)
            Table8.Cols.AddDouble(Pdyn.Parameter, $"Mode # {sTitle}", Unit.Force.Lb_N, PdynValues, "METRIC", "METRIC")
        Next
        Table8.Cols.AddDouble(Pdyn_Tot.Parameter, "", Unit.Force.Lb_N, val_WindPressTot, "METRIC", "ENGLISH")
        Table8.Cols.AddDouble(Pdyn_Tot.Parameter, "", Unit.Force.Lb_N, val_WindPressTot, "METRIC", "METRIC")

        Table8.Notes.Add2Col(Pst(), Pdyn)
        Table8.Notes.Add(New IEntry() {Pdyn_Tot})
        Return Table8.Output(Nothing, True)
    End Function
#End Region  '--------------- End Private Subs

#End Region '----------------- End of Wind Pressures

#End Region '----------------- End of IWind

End Class
