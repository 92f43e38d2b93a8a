' Computes wind actions on a stack to EN 1991-1-4, optionally with the British National Annex, and
' turns them into uniform member loads for the FEA model. The constructor builds the input fields
' and UI descriptors. Their visibility, descriptions and derived values are lambdas that read NA,
' BSTerrain and Terrain, and the setters of those inputs call Validate. Calc_Wind_Press is the
' entry point: it stores the riser, FEA model and dynamic mode in inherited fields, then walks the
' elements three times, first to tabulate roughness and mean velocity, then to compute peak
' pressure and force, and last to set shape factors. The many small Parameter-returning functions
' build a new result on each call. They chain from basic velocity through roughness, turbulence
' and peak pressure to the structural factor, and the British-annex branches delegate to BSWind.
Imports ZalsaDex.Units
Imports ZalsaDex.UIType
Imports ZalsaDex.Reports

''' <summary>
''' Inherits the shared wind-standard behaviour from WindBase and fulfils IStackWindStandard through
''' FileIO and the overridden calculation members below.
''' </summary>
<Serializable>
Public Class Wind_Euro
    Inherits WindBase
    Implements IStackWindStandard


    ''' <summary>
    ''' Builds every input and UI descriptor first and assigns defaults only at the end. The lambdas
    ''' and tooltips created here read fields such as Distance, Vbo and CustomZo, so each field must
    ''' exist before its lambda is evaluated. Validation is switched on last.
    ''' </summary>
    Sub New()
        Title = "Standard: EN 1991-1-4"

        TitleUI = New UIEntry(Me,
                              "Title",
                              PublicConst.UITypes.Title,
                              PublicUnits.Unit.String,
                              Title,
                              "Eurocode: EN 1991-1-4:2005 'Actions on Structures'",
                              "TitleUI") With {.Description = Title}

        BSWind = New Wind_EuroBS()

        ' Writes the backing field rather than the NA property, so no Validate call runs while
        ' later UI objects are still unset. The property is assigned again near the end of the
        ' constructor.
        _NA = NAList.FirstOrDefault
        NAUI = New UIDropDown(Me,
                            "NA",
                            "NA",
                            "National Annex to be used. There are many National Annex and we have included the most commonly requested from users.",
                            "NAUI") With {.Description = "National Annex",
                                          .BindItemSource = "NAList"}

        ' Same pattern for BSTerrain: the backing field is written directly to the first list
        ' entry, "Sea", so no setter runs yet.
        _BSTerrain = BSTerrainList.FirstOrDefault
        BSTerrainUI = New UIDropDown(Me,
                                     "BSTerrain",
                                     "Terrain",
                                     "The Terrain as defined by the National Annex to BS EN 1991-1-4 Para NA.2.11. 'Sea' is Terrain category 0, 'Country' is terrain categories I and II, 'Town' is terrain categories III and IV.",
                                     "BSTerrainUI") With
                                    {
                                        .Description = "Terrain per National Annex",
                                        .SetVisibility = Function(x As Wind_Euro) x.NA.In("British"),
                                        .BindItemSource = "BSTerrainList"
                                        }

        ' Distance feeds every BSWind call in kilometres and is shown only for the British annex.
        ' For Sea terrain the getter override ignores the stored value and returns 0.1 km, and
        ' SetEnable greys the field out, so the user cannot change it.
        Distance = New Units.Length(Me,
                                    "Dist",
                                    "",
                                    "If terrain is 'Town' then it is the distance inside of the town terrain, otherwise for 'Sea' and 'Country' it is the distance upwind to the shoreline. For Sea terrain it is taken as 0.1 Km.",
                                    PublicConst.Sign.UnSigned,
                                    "Distance") With
                                    {
                                        .SetDescription = Function(x As Wind_Euro) If(x.BSTerrain.In("Sea", "Country"), "Distance upwind from the shoreline", "Distance inside the town terrain."),
                                        .SetDefaultMilesKilometers = True,
                                        .SetEnable = Function(x As Wind_Euro) x.BSTerrain.NotIn("Sea"),
                                        .SetVisibility = Function(x As Wind_Euro) x.NA.In("British"),
                                        .BaseOverrideGet = Function(x As Wind_Euro) As Double
                                                               If x.BSTerrain = "Sea" Then
                                                                   Return Units.Length.From.Kilometers(0.1)
                                                               Else
                                                                   Return Distance.NativeValue
                                                               End If
                                                           End Function
                                        }

        ' Map velocity used only under the British annex. The British branch of Vbo multiplies it
        ' by Calt, and Validate requires it to be positive when NA is British.
        Vbmap = New Units.Velocity(Me,
                                   Html.Subscript("V", "b,map"),
                                   "Basic Wind Velocity before Altitude Correction",
                                   "Fundamental basic wind velocity before the altitude correction is applied.",
                                   PublicConst.Sign.UnSigned,
                                   "Vbmap") With
                                   {
                                   .SetVisibility = Function(x As Wind_Euro) x.NA.In("British"),
                                   .DisplayUnitSystemOverride = "METRIC"
                                   }

        ' Vbo is shown only for NA = None. Under the British annex its getter derives the value as
        ' Vbmap in m/s × Calt × 3.2808 ft per m, giving feet per second to match the fps value Vb
        ' reads. For example, 22 m/s with Calt 1.1 gives 24.2 m/s, returned as about 79.4 ft/s.
        Vbo = New Units.Velocity(Me,
                                 Html.Subscript("V", "b,o"),
                                 "",
                                 "",
                                 PublicConst.Sign.UnSigned,
                                 "Vbo") With
                                 {
                                    .SetVisibility = Function(x As Wind_Euro) x.NA.In("None"),
                                    .SetDescription = Function(x As Wind_Euro) If(x.NA.In("British"), $"Basic Wind Velocity: {x.Vbmap}•{x.Calt()}", "Basic Wind Velocity (10 minute mean)"),
                                    .SetToolTip = Function(x As Wind_Euro) If(x.NA.In("British"), "The fundamental value of the basic wind velocity determined from Equan NA.1", "Wind Speed per eqn 4.1 (10 min mean velocity, 10m above ground in open country terrain)"),
                                    .BaseOverrideGet = Function(x As Wind_Euro) If(x.NA = "British", x.Vbmap.mps * Calt() * 3.280829131138021, Vbo.NativeValue)
                                }

        ' Cdir, Cseason and Ki are plain Double properties bound to these entries by name.
        ' Validate compares each against the recommended 1.0.
        CdirUI = New UIEntry(Me,
                             "Cdir",
                             PublicConst.UITypes.DoubleU,
                             PublicUnits.Unit.None.Places3,
                             Html.Subscript("C", "dir"),
                             "Directional Factor per eqn 4.1 (Reference National Annex), recommended value is 1.0",
                             "CdirUI"
                             ) With {.Description = "Directional Factor [Para 4.2]"}

        CseasonUI = New UIEntry(Me,
                                "Cseason",
                                PublicConst.UITypes.DoubleU,
                                PublicUnits.Unit.None.Places3,
                                Html.Subscript("C", "season"),
                                "Season factor per eqn 4.1 (Reference National Annex), recommended value is 1.0",
                                "CseasonUI") With {.Description = "Season factor [Para 4.2]"}

        KiUI = New UIEntry(Me,
                           "Ki",
                           PublicConst.UITypes.DoubleU,
                           PublicUnits.Unit.None.Places3,
                           Html.Subscript("K", "i"),
                           "Turbulence Factor per Eqn 4.6 (Reference National Annex), recommended value is 1.0",
                           "KiUI") With {.Description = "Turbulence Factor [Para 4.3.2]"}

        ' Tooltip for K. Its listed range of 0.002–2 mm is the same range Validate enforces on
        ' K.Millimeters.
        k_text = "k: Equivalent Surface Roughness used for shape factor calculation per Table 7.13 (mm) " & Environment.NewLine &
                            vbTab & "Type of Surface" & vbTab & vbTab & vbTab & vbTab & "k: Equivalent Roughness" & Environment.NewLine &
                            vbTab & "---------------" & vbTab & vbTab & vbTab & vbTab & "-----------------------" & Environment.NewLine &
                            vbTab & "Polished Metal" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.002 mm" & Environment.NewLine &
                            vbTab & "Fine Paint" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.006 mm" & Environment.NewLine &
                            vbTab & "Spray Paint" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.020 mm <-- Typical" & Environment.NewLine &
                            vbTab & "Bright Steel" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.050 mm" & Environment.NewLine &
                            vbTab & "Cast Iron" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "0.200 mm" & Environment.NewLine &
                            vbTab & "Galvanized Steel" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.200 mm" & Environment.NewLine &
                            vbTab & "Smooth Concrete" & vbTab & vbTab & vbTab & vbTab & vbTab & "0.200 mm" & Environment.NewLine &
                            vbTab & "Rust" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "2.000 mm"

        ' K is read in metres by Cfo for the roughness-over-width term. Display is forced to
        ' metric whatever the project unit system.
        K = New Units.Length(Me,
                             "K",
                             "Equivalent Surface Roughness [Table 7.13]",
                             k_text & "METRIC",
                             PublicConst.Sign.Signed,
                             "K") With {.DisplayUnitSystemOverride = "METRIC"}

        ' The button calls CoValuesClick to open the orography grid. The bound CoValues property
        ' only reports the entry count.
        CoValuesUI = New UIButton(Me, "CoValues", Html.Subscript("C", "o"), "Orography Factor (Reference National Annex)", "CoValuesUI") With {.Description = "Launch Orography Factor", .ClickMethod = AddressOf CoValuesClick}

        ' Terrain is still unset here, so Zo() and Zmin() fall into their Case Else branch.
        ' CustomZo and CustomZmin are not built yet, so the null-conditional reads yield 0.0
        ' instead of throwing.
        TTterrain = MultiLine(
                "Table 4.1",
                $"0 - Sea or coastal area exposed to the open sea ({Zo()} = 0.003 m, {Zmin()} = 1 m)",
                $"I - Lakes or flat and horizontal area with negligible vegetation and without obstacles ({Zo()} = 0.01 m, {Zmin()} = 1 m)",
                $"II - Area with low vegetation such as grass and isolated obstacles (trees, buildings) with separations of at least 20 obstacle heights ({Zo()} = 0.05 m, {Zmin()} = 2 m)",
                $"III - Area with regular cover of vegetation or buildings or with isolated obstacles with separations of maximum 20 obstacle heights (such as villages, suburban terrain, permanent forest) ({Zo()} = 0.3 m, {Zmin()} = 5 m)",
                $"IV - Area in which at least 15% of the surface is covered with buildings and their average height exceeds 15 m ({Zo()} = 1 m, {Zmin()} = 10 m)")

        ' The Table 4.1 category selector is hidden under the British annex, which uses BSTerrain
        ' and Distance instead.
        TerrainUI = New UIDropDown(Me, "Terrain", "Terrain", TTterrain, "TerrainUI") With
                                    {
                                        .Description = "Terrain Category [Table 4.1]",
                                        .BindItemSource = "TerrainList",
                                        .SetVisibility = Function(x As Wind_Euro) x.NA.NotIn("British")
                                        }

        ' Zo() reads CustomZo in metres, and Zmin() reads CustomZmin, whenever Terrain is not one
        ' of the five table categories. Both fields are visible only when Terrain is "Custom".
        CustomZo = New Units.Length(Me,
                                    Html.Subscript("Z", "o_man"),
                                    "Manually entered roughness length (Only used if Terrain=Custom)",
                                    $"Manually specify value for {Html.Subscript("Z", "o_man")}",
                                    PublicConst.Sign.Signed,
                                    "CustomZo") With
                                    {
                                        .SetVisibility = Function(x As Wind_Euro) x.Terrain.In("Custom"),
                                        .SetDefaultFeetMeters = True,
                                        .DisplayUnitSystemOverride = "METRIC"}

        CustomZmin = New Units.Length(Me,
                                      Html.Subscript("Z", "min_man"),
                                      "Manually entered minimum height (Only used if Terrain=Custom)",
                                      "Manually specify the value that is to be used in the analysis.",
                                      PublicConst.Sign.Signed,
                                      "CustomZmin") With
                                      {
                                        .SetVisibility = Function(x As Wind_Euro) x.Terrain.In("Custom"),
                                        .SetDefaultFeetMeters = True,
                                        .DisplayUnitSystemOverride = "METRIC"}

        ' Tooltip for Altitude stating the two Calt branches that Calt() implements with Zs as z.
        tt_alt = MultiLine(
                    $"This is the Altitude at the site above sea level.  It is used by some National Annex",
                    $"Such as BS EN 1991-1-4:2005 to calculate the Altitude Factor '{Html.Subscript("C", "alt")}'.  Per NA2.5",
                    $"    {Html.Subscript("C", "alt")} = 1 + 0.001•A    (for z <= 10 m)",
                    $"    {Html.Subscript("C", "alt")} = 1 + 0.001•A•{Html.Superscript("(10/z)", "0.2")}   for z > 10 m",
                    "",
                    $"If {Html.Subscript("C", "alt")} is not to be utilized then enter a value of 0, and {Html.Subscript("C", "alt")} will become 1.0"
                    )

        ' Altitude in metres drives Calt. An entry of 0 gives Calt = 1.0 in both branches.
        Altitude = New Units.Length(Me, "A", "Altitude of the site above sea level", tt_alt, PublicConst.Sign.Signed, "Altitude") With {
                .BindItemSource = "TerrainList",
                .SetDefaultFeetMeters = True,
                .DisplayUnitSystemOverride = "METRIC"}

        ' User-edited orography table. Co(Z) delegates to it, FileIO persists it under the same
        ' prefix, and Validate reports an error when it is empty.
        Orography = New ClsOrographyCollection()

        ' Vb is not stored: its getter returns Cdir × Cseason × Vbo in ft/s. With the defaults of
        ' 1.0, 1.0 and 30 m/s it equals 30 m/s. Later formulas read it through Vb.mps.
        Vb = New Units.Velocity(Me,
                                Html.Subscript("V", "b"),
                                $"Basic Wind Velocity: {CdirUI}•{CseasonUI}•{Vbo}  [Eqn 4.1]",
                                Nothing,
                                PublicConst.Sign.Signed,
                                "Vb") With
                                {
                                  .BaseOverrideGet = Function(x As Wind_Euro) x.Cdir * x.Cseason * x.Vbo.fps
                                    }

        ' Defaults: 30 m/s basic velocity, all three factors at the recommended 1.0, a roughness
        ' of 0.02 mm (the "typical" spray-paint row of the tooltip), terrain category 0 and zero
        ' altitude.
        Vbo.mps.Value = 30.0
        Cdir = 1.0
        Cseason = 1.0
        Ki = 1.0
        K.Millimeters.Value = 0.02
        Terrain = "0"
        Altitude.Meters.Value = 0.0

        Code_Wind = "Code_Wind_EURO"
        Header = "Wind Euro"
        NA = NAList.FirstOrDefault
        ' Validation is enabled only once every field holds its default, so later setter calls run
        ' Validate in full.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Creates a fresh instance, so its UI objects and lambdas are rebuilt bound to the copy, then
    ''' copies the user inputs across. BSWind and Orography go through their own Clone methods. Vb
    ''' is not copied because its getter derives it. CloneBase then copies the inherited WindBase
    ''' state.
    ''' </summary>
    Public Function Clone() As Wind_Euro
        Dim result As New Wind_Euro With
        {
            .Title = Title,
            .BSWind = BSWind?.Clone(),
            .Orography = Orography?.Clone(),
            .NA = NA,
            .BSTerrain = BSTerrain
        }
        result.Distance.Value = Distance.Value
        result.Vbmap.Value = Vbmap.Value
        result.Vbo.Value = Vbo.Value
        result.Cdir = Cdir
        result.Cseason = Cseason
        result.Ki = Ki
        result.K.Value = K.Value
        result.Terrain = Terrain
        result.CustomZo.Value = CustomZo.Value
        result.CustomZmin.Value = CustomZmin.Value
        result.Altitude.Value = Altitude.Value
        CloneBase(result.With())
        Return result.With()
    End Function


    ''' <summary>
    ''' Passes each input to LineIO under a key prefixed with "EURO.", together with a fallback
    ''' value. Velocities, lengths and roughness go through fixed unit accessors (m/s, mm, m, km),
    ''' so the stored numbers do not depend on the display unit system. Orography is handled last
    ''' with the same prefix.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix = prefix & "EURO."

        ValretroFileIO.LineIO(prefix & NameOf(NA), NA, "None")

        Vbmap.mps.LineIO(prefix & NameOf(Vbmap), 0.0)
        Vbo.mps.LineIO(prefix & NameOf(Vbo), 0.0)

        ValretroFileIO.LineIO(prefix & NameOf(Cdir), Cdir, 0.0)
        ValretroFileIO.LineIO(prefix & NameOf(Cseason), Cseason, 0.0)
        ValretroFileIO.LineIO(prefix & NameOf(Ki), Ki, 0.0)

        K.Millimeters.LineIO(prefix & NameOf(K), 0.0)

        ValretroFileIO.LineIO(prefix & NameOf(Terrain), Terrain, "A")

        CustomZo.Meters.LineIO(prefix & NameOf(CustomZo), 0.0)
        CustomZmin.Meters.LineIO(prefix & NameOf(CustomZmin), 0.0)

        Altitude.Meters.LineIO(prefix & NameOf(Altitude), 0.0)

        ValretroFileIO.LineIO(prefix & NameOf(BSTerrain), BSTerrain, "Country")
        Distance.Kilometers.LineIO(prefix & NameOf(Distance), 0.0)

        Orography.FileIO(prefix)

    End Sub

#Region "Shape Factor"

    'National Annex to BS EN 1991-1-4:2005(E)
    'NA.2.8 Size Effects
    '        NA.2.8.7  Force Coefficients
    '        NA.2.8.7.1 Circular Cylinders
    '            c.  Cross Flow Resonance (Oscillatory Lift)
    '                    ii. Limit of Vertical Re (Re_cr)
    'Eqn NA.10 is used to check for Vortex resonance
    'Re_Acrit(Z)  is calculated from Cfo(B,Z) Eqn 7.28, value 1.2 >  Cf(Z,L)
    'Cf(Z,L) calculated by Calc_Cf(Z, L)  Eqn 7.19
    '[Legacy]

    'Eqn 7.18 & Figure 7.18 https://www.steel-stra-eu.com/part15-7-4-en-1991-1-4.html
    Private Function Cfo(OD_m As Double, Z_m As Parameter) As Parameter
        ' Reynolds number is evaluated at Z with the given diameter as b. At or below 190,000 the
        ' coefficient is fixed at 1.2. Above it, the larger of the two curve terms is taken. For
        ' Re = 2×10^6, Cfo_1 = 0.11/2^1.4 ≈ 0.042, so Cfo_2 governs; that term uses K over the
        ' whole-stack average width B().
        Dim Cfo_1, Cfo_2 As Double
        Dim Re_B As Parameter = Re(Z_m, New Parameter("b", "Width", OD_m, PublicUnits.Unit.Length.Ft_m_3places, "METRIC"))
        If Re_B <= 190000.0 Then
            Return New Parameter(1.2, Html.Subscript("C", "f"), $"Since {Re_B} <= 190,000 then 1.2", PublicUnits.Unit.None.Places3)
        Else
            Cfo_1 = 0.11 / ((Re_B / (10 ^ 6)) ^ 1.4)
            Cfo_2 = 1.2 + (0.18 * Math.Log10(10.0 * K.Meters / B())) / (1.0 + 0.4 * Math.Log10(Re_B / (10 ^ 6)))

            Return New Parameter(Math.Max(Cfo_1, Cfo_2), Html.Subscript("C", "fo"), "Force Coeff for Cyl without Free End flow [Fig 7.28]", PublicUnits.Unit.None.Places3)
        End If
    End Function

    'Eqn 7.9,  Eqn 7.19  https://www.steel-stra-eu.com/part15-7-4-en-1991-1-4.html
    Private Function Calc_Cf(StackHt_m As Double, Z_m As Parameter, OD_m As Double) As Parameter
        ' Force coefficient = Cfo at Z × the end-effect factor Pl taken from the slenderness of a
        ' stack of this height and diameter. For example, Cfo 0.8 and Pl 0.78 give Cf ≈ 0.62.
        Dim Pl As Parameter = Calc_Pl(StackHt_m, OD_m)
        Dim CfoZ As Parameter = Cfo(OD_m, Z_m)
        Dim Cf As Double = CfoZ * Pl

        Return New Parameter(Cf, Html.Subscript("C", "f"), "Force coefficient for a cylinder [Eqn 7.19]", PublicUnits.Unit.None.Places3, "METRIC", "")
    End Function

    ' Eurocode:  EN 1991-1-4:2005
    '          Actions on Structures
    '          Part 1-4: General actions - Wind actions
    '
    '    Chapter 7 Structural Factor
    '        7.9  Calculation Method C:  Structural ally dynamic responses
    '        7.13  Resonant Response of Circular Cylindrical Structures

    '    Chapter 5 Calculation of Wind Loads
    '        5.3.2 Force Coefficients

    '    Chapter 7 Structural Factor
    '        7.4  Calculation of the Structural Factor cscd
    '            Table 7.16  Recommended Values for End Effect Factor Kp

    '    Chapter 7 Structural Factor
    '        7.4.4 Recommended Value for Structurally Dynamic Structures
    '            Figure 7.36  Effective Slenderness Ratio vs Useful Forces

    '    Chapter 8 Expressing the Effects of Wind Basic Flow
    '        8.1  General
    '        8.2 Effects of Along Wind Vibrations and Buffeting in Turbulence

    'Figure 7.36 Effective Slenderness Ratio vs Useful Forces Reduction Factors
    'https://www.steel-stra-eu.com/part15-7-4-en-1991-1-4.html

    'Eqn 5.1   https://www.steel-stra-eu.com/part15-5-4-en-1991-1-4.html
    'Eqn 7.9,  Eqn 7.11, Eqn 7.12 https://www.steel-stra-eu.com/part15-7-4-en-1991-1-4.html
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        ' Inputs arrive in feet and are converted with 0.304801 m per ft before the metric
        ' calculation. The wind elevation is wrapped as the Z parameter.
        Return Calc_Cf(OverallHt_ft * 0.304801, Zparam(WindElev_ft * 0.304801, "Z"), OD_ft * 0.304801)
    End Function

    'Eqn 7.16  There are two definitions of Slenderness Ratio in ENV 1991-2-4
    'OutputValue for Lambda is for 50m < L < 70m stacks
    Private Function Lambda(L As Double, b As Double) As Parameter
        Dim Output As Parameter
        ' Two candidate ratios, both capped at 70: 0.7·L/b for tall stacks and L/b for short ones.
        ' For L = 60 m and b = 2 m, λ1 = 21 and λ2 = 30; since L ≥ 50, the result is 21.
        Dim Lambda1 As Parameter = New Parameter(Math.Min(0.7 * L / b, 70), Html.Subscript("λ", "1"), "Min (0.7 * L / b, 70)", PublicUnits.Unit.None.Places3)
        Dim Lambda15 As Parameter = New Parameter(Math.Min(L / b, 70), Html.Subscript("λ", "2"), "Min (0.7 * L / b, 70)", PublicUnits.Unit.None.Places3)

        'When Plotting In Excel, use Poly Fit

        'Table 7.16  Recommended Values for the end-effect Factor Kp for Circular Cross-Sections
        If ElevMatch(L, 50) Then L = 50
        If ElevMatch(L, 15) Then L = 15

        'Eqn 7.17;  Table 7.16
        If L >= 50 Then
            Output = New Parameter(Lambda1.Value, "λ", $"Since L >= 50 then {Lambda1}  [Table 7.16]", PublicUnits.Unit.None.Places3)
        ElseIf L < 15 Then
            Output = New Parameter(Lambda15.Value, "λ", $"Since L < 15 then {Lambda15} [Table 7.16]", PublicUnits.Unit.None.Places3)
        Else
            ' Between the breakpoints the value comes from Interpolate_LinLin, given λ1 at 50 and
            ' λ2 at 15.
            Output = New Parameter(Interpolate_LinLin(50, L, 15, Lambda1, Lambda15, True), "λ", $"Since 15 < L <= 50 then Interpolate between {Lambda1} & {Lambda15} [Table 7.16]", PublicUnits.Unit.None.Places3)
        End If
        ' Both candidate ratios are attached as OutputPre, so the report shows how λ was reached.
        Output.OutputPre.Add(Lambda1)
        Output.OutputPre.Add(Lambda15)
        Return Output
    End Function

    Private Function Calc_Pl(Ht As Double, OD As Double) As Parameter
        ' Reads the end-effect factor from straight-line fits in log10(λ): 0.6 to 0.7 over λ 1–10,
        ' and 0.7 to 0.95 over λ 10–100. For λ = 5: 0.6 + 0.1·0.699 ≈ 0.670. For λ = 21: b = 0.25
        ' and c = 0.45, giving 0.45 + 0.25·1.322 ≈ 0.781.
        Dim Lam As Parameter = Lambda(Ht, OD)
        Dim a, b, c, Output As Double

        If Lam <= 10 Then
            b = (0.6 - 0.5) / (Math.Log10(10) - Math.Log10(1))
            c = 0.6
            Output = Math.Log10(Lam) * b + c
        ElseIf Lam > 10 Or Lam <= 100 Then
            b = (0.95 - 0.7) / (Math.Log10(100) - Math.Log10(10))
            c = 0.7 - b * Math.Log10(10)
            Output = Math.Log10(Lam) * b + c
        Else
            a = (0.9 - 0.85) / (Math.Log10(200) - Math.Log10(100))
            b = 0.95 - a * Math.Log10(100)
            Output = Math.Log10(Lam) * a + b
        End If
        Return New Parameter(Output, Html.Subscript("P", "l"), $"Lookup value based upon {Lam} [Fig 7.36]", PublicUnits.Unit.None.Places3)
    End Function
#End Region


#Region "Basic Wind Velocity"
    ''' <summary>
    ''' Derived basic wind velocity, whose getter is defined in the constructor.
    ''' </summary>
    Public Property Vb As Units.Velocity

    Private Function Calt() As Parameter
        ' Altitude factor from Altitude in metres, with Zs in metres as z. Up to 10 m it is 1 +
        ' 0.001·A. Above 10 m the altitude term is scaled by (10/Zs)^0.2. For A = 100 m this gives
        ' 1.100 when Zs ≤ 10 m, and 1 + 0.1·0.871 ≈ 1.087 when Zs = 20 m.
        If Zs() <= 10 Then
            Return New Parameter(
                                    Html.Subscript("C", "alt"),
                                    $"1 + 0.001•A  (Since {Zs()} <= 10 m) [Eqn NA.2a]",
                                    (1.0 + 0.001 * Altitude.Meters),
                                    PublicUnits.Unit.None.Places3,
                                    "ENGLISH") With {.OutputPre = Zs().Output(, True)
                                    }
        Else
            Return New Parameter(
                                    Html.Subscript("C", "alt"),
                                    $"1 + 0.001•A•{Html.Superscript($"(10/{Zs()})", "0.2")}   (Since z > 10 m) [Eqn NA.2b]",
                                   (1.0 + 0.001 * Altitude.Meters * ((10.0 / Zs()) ^ 0.2)),
                                    PublicUnits.Unit.None.Places3,
                                    "ENGLISH") With {.OutputPre = Zs().Output(, True)
                                    }
        End If
    End Function

    'Eqn NA.1
    Private Function Zo() As Parameter
        Dim Value As Double

        ' Roughness length in metres per terrain category; category II gives 0.05 m. Any other
        ' Terrain string, not only "Custom", takes CustomZo. The second Select only chooses the
        ' description text.
        Select Case Terrain
            Case "0"
                Value = 0.003
            Case "I"
                Value = 0.01
            Case "II"
                Value = 0.05
            Case "III"
                Value = 0.3
            Case "IV"
                Value = 1.0
            Case Else
                Value = If(CustomZo?.Meters.Value, 0.0)
        End Select

        Select Case Terrain
            Case "0", "I", "II", "III", "IV"
                Return New Parameter(Html.Subscript("Z", "o"), $"Terrain Categories and parameters [Table 4.1]", Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            Case Else
                Return New Parameter(Html.Subscript("Z", "o"), $"Terrain Categories and parameters (User Entered)", Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        End Select
    End Function

    'Eqn NA.1
    Private Function Zmin() As Parameter
        Dim Value As Double

        ' Minimum height in metres per category, with the same fallback to CustomZmin for any
        ' unlisted Terrain string. It is used as the floor in Cr0, Iv and Lzs.
        Select Case Terrain
            Case "0"
                Value = 1.0
            Case "I"
                Value = 1.0
            Case "II"
                Value = 2.0
            Case "III"
                Value = 5.0
            Case "IV"
                Value = 10.0
            Case Else
                Value = If(CustomZmin?.Meters.Value, 0.0)
        End Select

        Select Case Terrain
            Case "0", "I", "II", "III", "IV"
                Return New Parameter(Html.Subscript("Z", "min"), $"Terrain Categories and parameters [Table 4.1]", Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            Case Else
                Return New Parameter(Html.Subscript("Z", "min"), $"Terrain Categories and parameters (User Entered)", Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        End Select
    End Function

    'Eqn 4.5
    Private Function Kr() As Parameter
        ' 0.19·(Zo/0.05)^0.07. Category II (0.05 m) gives exactly 0.19, and category 0 (0.003 m)
        ' gives about 0.156.
        Return New Parameter(Html.Subscript("K", "r"), $"0.19•{Html.Superscript($"({Zo()}/0.05)", "0.07")}   [Eqn 4.5]", (0.19 * (Zo() / 0.05) ^ 0.07), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'Orography Factor is constant unless entered in the App by the user
    Public Function Co(Z As Parameter) As Parameter
        ' The orography factor comes entirely from the user table, evaluated at Z.
        Return Orography.Calc_Co(Z)
    End Function

    'Eqn 4.3
    Public Function Vm(Z As Parameter) As Parameter
        ' Mean velocity in m/s as Cr·Co·Vb at Z. A result within 0.0001 of zero is replaced by
        ' 0.01, which keeps the later divisions by Vm in Iv and Fl finite. A Nothing Z only blanks
        ' the label, since Cr reads Z.Value.
        Dim strZ = If(Z Is Nothing, "", $"({Z})")
        Dim Value As Double = (Cr(Z) * Co(Z) * Vb.mps)

        Return New Parameter($"{Html.Subscript("V", "m")}{strZ}",
                             $"Mean Velocity: {Cr(Z)}•{Co(Z)}•{Vb} [Eqn 4.3]",
                             If(Value.IsZero(0.0001), 0.01, Value),
                             PublicUnits.Unit.Velocity.Mph_mPers,
                             "METRIC")
    End Function

    'Eqn 4.4 Roughness parameter (standard)
    Public Function Cr(Z As Parameter) As Parameter
        ' Dispatches on the annex. For British Town it multiplies BSWind.Cr by the town correction
        ' BSWind.Crt, both at Distance in km and Z in metres. For British Sea or Country it uses
        ' Cr0, which also delegates to BSWind.Cr, and only renames the label. Otherwise it uses
        ' Eqn 4.4 through Cr0.
        If NA = "British" Then
            Dim strZ As String = If(Z Is Nothing, "", $"({Z})")
            If BSTerrain = "Town" Then
                Dim CrtZ As Parameter = BSWind.Crt(Distance.Kilometers, Z.Value)
                Dim CrZ As Parameter = BSWind.Cr(Distance.Kilometers, Z.Value)
                Dim value As New Parameter(Html.Subscript("C", "r") & strZ, $"For Town Terrain: {CrZ}•{CrtZ} [Para NA.2.11]", CrtZ.Value * CrZ.Value, PublicUnits.Unit.None.Places3, "ENGLISH")
                value.OutputPre.Add(CrtZ.Output(, True))
                value.OutputPre.Add(CrZ.Output(, True))
                Return value
            Else
                Dim value As Parameter = Cr0(Z)
                value.Parameter = Html.Subscript("C", "r") & strZ
                Return value
            End If
        Else
            Return Cr0(Z)
        End If
    End Function

    ''' <summary>
    ''' Assigning to the function name sets the return value, and the label then gets the Z suffix.
    ''' It calls BSWind whatever NA is, which lets Calc_Wind_Press fill this column for every annex.
    ''' </summary>
    Private Function Crt(Z As Parameter) As Parameter
        Dim strZ = If(Z Is Nothing, "", $"({Z})")
        Crt = BSWind.Crt(Distance.Kilometers, Z.Value)
        Crt.Parameter &= strZ
    End Function

    ''' <summary>
    ''' Under the British annex this returns BSWind.Cr directly; Exit Function returns the value
    ''' already assigned to Cr0.
    ''' </summary>
    Private Function Cr0(Z As Parameter) As Parameter
        Dim strZ = If(Z Is Nothing, "", $"({Z})")
        Dim Hdr = $"{Html.Subscript("C", "r")}{strZ}"

        If NA = "British" Then
            Cr0 = BSWind.Cr(Distance.Kilometers, Z.Value)
            Cr0.Parameter &= strZ
            Exit Function
        End If

        ' A Z within ElevMatch tolerance of Zmin has its Value overwritten with Zmin, so the
        ' comparison below treats it as the floor.
        If ElevMatch(Z.Value, Zmin()) Then Z.Value = Zmin()
        ' Above Zmin the result is Kr·ln(Z/Zo); at or below, Zmin is used in place of Z. For
        ' category II with Kr = 0.19, Z = 20 m gives 0.19·ln 400 ≈ 1.138, and Z = 1 m uses Zmin =
        ' 2 m, giving 0.19·ln 40 ≈ 0.701.
        If Z > Zmin() Then
            Return New Parameter(Hdr, $"Roughness:  {Kr()}•ln({Z}/{Zo()})  [Eqn 4.4]", (Kr() * Math.Log(Z / Zo())), PublicUnits.Unit.None.Places3, "METRIC")
        Else
            Return New Parameter(Hdr, $"Roughness:  {Kr()}•ln({Zmin()}/{Zo()})  [Eqn 4.4]", (Kr() * Math.Log(Zmin() / Zo())), PublicUnits.Unit.None.Places3, "METRIC")
        End If
    End Function

    ''' <summary>
    ''' Riser height converted from the inherited English value into metres. It reads RiserHt, so
    ''' the riser must be set first.
    ''' </summary>
    Private Function H() As Parameter
        Return New Parameter("H", "Distance from Bottom of Stack to Top of Stack", RiserHt * PublicUnits.Unit.Elevation.Flex3.Metric_Per_English, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function

    ''' <summary>
    ''' Average wind OD over the whole stack in metres, taken from the riser set by Calc_Wind_Press.
    ''' Many of the dynamic factors below use this single width.
    ''' </summary>
    Private Function B() As Parameter
        Return New Parameter("b", "Average Wind OD for entire Stack", Riser.RisElems.AvgOD("Whole Stack", "WindOD") * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function

    'Eqn 4.6
    'Terrain turbulence standard deviation
    Public Function Sy() As Parameter      'Per National Annex
        ' Turbulence standard deviation Kr·Vb·Ki in m/s; it gives the same value as Sv.
        Return New Parameter(Html.Subscript("S", "y"), $"Wind Turbulence: {Kr()} * {Vb} * {Ki} [Eqn 4.6]", (Kr() * Vb.mps * Ki), PublicUnits.Unit.None.Places2, "METRIC")
    End Function
#End Region


#Region "Structure Logarithmic Decrement Damping"
    'Log Decrement Damping is in Mode_Stack

    'Aeroelastic Log Decrement Damping
    'Annex F.1.5    b.   Aerodynamic Log Decrement, Eqn F.18
    'Assumes time probe ONLY to ride height
    Private Function Ba() As Parameter
        ' Aerodynamic log decrement at Zs: Cf from Cfo(B, Zs)·Pl(H, B), times air density, average
        ' width and mean velocity, divided by 2·n·me. For Cf 0.7, ρ 1.25, b 2 m, Vm 25 m/s, n 1 Hz
        ' and me 1000 kg/m, the result is 43.75/2000 ≈ 0.022. It reads DynMode and the riser.
        Dim OutputWind As New ClsOutput_Collection
        Dim Qbase As Parameter = Qp(Zs())

        Dim ReZs As Parameter = Re(Zs(), B())
        OutputWind.Add(ReZs)
        Dim CfoZs As Parameter = Cfo(B(), Zs())
        OutputWind.Add(CfoZs)
        Dim Lamb As Parameter = Lambda(H(), B())
        OutputWind?.Add("λ", "Effective Slenderness Ratio [Table 7.16]", Lamb.Value, "METRIC", PublicUnits.Unit.None.Places3)
        Dim Pl As Parameter = Calc_Pl(H(), B())

        Dim CfL As Parameter = New Parameter(Html.Subscript("C", "f"), "", (CfoZs * Pl), PublicUnits.Unit.None.Places4, "ENGLISH")
        Dim Rho As New Parameter("ρ", "Air Density", GlobalValretroStack.StackSys.DampCriteria.Air_Dens * PublicUnits.Unit.Density.Pcf_kcm_4places.Metric_Per_English, PublicUnits.Unit.Density.Pcf_kcm_4places, "METRIC")
        ' Equivalent mass per length from the current mode, converted from lb/ft to kg/m. It is
        ' used in the divisor.
        Dim Mass As Double = (DynMode.Me1 * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English)
        Dim Me1 As New Parameter(Html.Subscript("m", "e"), $"Equivalent mass per unit length  [F.14]", Mass, PublicUnits.Unit.Weight.LbPerFt_KgPerm, "METRIC")

        'Eqn F.18
        Dim Out As Double = CfL * Rho * B() * Vm(Zs()) / (2.0 * N() * Mass)
        Return New Parameter(Html.Subscript("β", "a"), $"Aero Log Decrement Damping:  {CfL}•{Rho}*{B()}*{Vm(Zs())}/(2•{N()}*{Me1})  [F.18]", Out, PublicUnits.Unit.None.Places4, "METRIC")
    End Function

    'Eqn F.17
    Private Function Bs() As Parameter
        ' The structural damping value stored for the current mode number, times 2π. For example,
        ' 0.005 gives about 0.0314.
        Return New Parameter(Html.Subscript("β", "s"), $"Structural Log Decrement Damping", DampCriteria(DynMode.ModeNum) * 2.0 * Math.PI, PublicUnits.Unit.None.Places4, "ENGLISH")
    End Function

    'Eqn F.15  Total Log Decrement Damping
    Private Function Bt() As Parameter
        ' Total log decrement δ = βs + βa. It is the damping that R2 divides by.
        Dim Beta_a As Parameter = Ba()
        Dim Beta_s As Parameter = Bs()
        Return New Parameter("δ", $"Total Log Decrement Damping: ({Beta_s}+{Beta_a})  [Eqn F.15]", (Beta_a + Beta_s), PublicUnits.Unit.None.Places4, "METRIC")
    End Function
#End Region

    'GlobalService.RefElevs.Base_Dist = F.3 (from AS-4100 Wind Input Screen)
    Private Function Zbase() As Parameter
        ' Base distance from grade to the stack bottom. It is reported in English units, while Zs
        ' and Zcr add the same distance converted to metres.
        Return New Parameter(Html.Subscript("z", "base"), "Distance from Grade to Bottom of Stack", RefElevs.Base_Dist, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    'Eqn F.1  'Default elev of Stack Dyn Section is 0.6×h
    Private Function Zs() As Parameter
        ' 0.6·H plus the base distance converted from feet, in metres; H = 50 m with no base
        ' distance gives 30 m. Most of the dynamic factors below are evaluated at this single
        ' height.
        Return New Parameter(0.6 * H() + RefElevs.Base_Dist * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English, Html.Subscript("Z", "s"), $"0.6*H + {Zbase()}  [Fig 6.1]", PublicUnits.Unit.Length.Ft_m_3places, "METRIC", "")
    End Function

    'Eqn B.1  Reference height provided in Annex B.1
    Private Function Zt() As Parameter
        ' Fixed reference height of 200, used only by Lzs together with Lt.
        Return New Parameter(Html.Subscript("Z", "t"), "Reference height provided in Annex B.1", 200.0, PublicUnits.Unit.None.Places2, "METRIC")
    End Function

    'Eqn B.1  Reference Length provided in Annexes B.1
    Private Function Lt() As Parameter
        ' Fixed reference length of 300, scaled by (z/Zt)^α in Lzs.
        Return New Parameter(Html.Subscript("L", "t"), "Reference length scale provided in Annex B.1", 300.0, PublicUnits.Unit.None.Places2, "METRIC")
    End Function

    'Eqn B.1  'Reference value of α given in Annex B.1
    Private Function Alpha() As Parameter
        ' Exponent from roughness. For category II: 0.67 + 0.05·ln 0.05 ≈ 0.520. Zo must be
        ' positive for the logarithm to be finite.
        Return New Parameter("α", $"0.67+0.05•Ln({Zo()})  [Eqn B.1]", (0.67 + 0.05 * Math.Log(Zo())), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    'Eqn B.1
    'Length Scale of the turbulence
    Private Function Lzs() As Parameter
        ' Heights below Zmin are lifted to Zmin before scaling. For Zs = 30 m in category II:
        ' 300·(30/200)^0.52 ≈ 112 m.
        Dim tempZs = If(Zs() < Zmin(), Zmin(), Zs())

        Return New Parameter($"L({Zs()})", $"{Lt()}•{Html.Superscript($"({tempZs}/{Zt()})", $"{Alpha()}")}   [Eqn B.1]", (Lt() * (tempZs / Zt()) ^ Alpha()), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    'Eqn F.14  Natural Frequency
    Private Function N() As Parameter
        ' Natural frequency of the current dynamic mode.
        Return New Parameter("n", "Natural Frequency", DynMode.Frequency, PublicUnits.Unit.Dynamic.Hz, "ENGLISH")
    End Function

    'Eqn B.2  Dimensionless Frequency
    Private Function Fl() As Parameter
        ' Dimensionless frequency n·L(Zs)/Vm(Zs). For 1 Hz, 112 m and 25 m/s it is about 4.5.
        Dim temp As Parameter = Lzs()
        Dim tempVm As Parameter = Vm(Zs())

        Return New Parameter($"{Html.Subscript("F", "l")}({Html.Subscript("Z", "s")})", $"{N()}•{temp}/{tempVm}  [Eqn B.2]", (N() * temp / tempVm), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'Eqn B.2  Spectral Density
    Private Function Sl() As Parameter
        ' 6.8·FL/(1 + 10.2·FL)^(5/3). For FL = 0.1 this is 0.68/2.02^(5/3) ≈ 0.211.
        Dim FlZs As Parameter = Fl()

        Return New Parameter($"{Html.Subscript("S", "l")}({Html.Subscript("Z", "s")})", $"Spectral: 6.8*{FlZs}/{Html.Superscript($"(1+10.2*{FlZs})", "5/3")}  [Eqn B.2]", (6.8 * FlZs / (1.0 + 10.2 * FlZs) ^ (5.0 / 3.0)), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'EqnB.3  Quasi-static response factor
    Private Function B2() As Parameter
        ' Background response from width plus height over the turbulence length. With b = 2, h =
        ' 50 and L = 112: (52/112)^0.63 ≈ 0.62, so B² ≈ 1/(1 + 0.56) ≈ 0.64.
        Return New Parameter(Html.Superscript("B", "2"), $"Background: 1/(1+0.9*{Html.Superscript($"[({B()}+{H()})/{Lzs()}]", "0.63")})  [Eqn B.3]", (1.0 / (1.0 + 0.9 * ((B() + H()) / Lzs()) ^ 0.63)), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'Eqn B.8
    Private Function Nh() As Parameter
        ' 4.6·h·FL/L(Zs), the height argument for Rh.
        Return New Parameter(Html.Subscript("η", "h"), $"4.6•{H()}•{Fl()}/{Lzs()}  [Eqn B.8]", 4.6 * H() * Fl() / Lzs(), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'Eqn B.8
    Private Function Nb() As Parameter
        ' 4.6·b·FL/L(Zs), the width argument for Rb.
        Return New Parameter(Html.Subscript("η", "b"), $"4.6•{B()}•{Fl()}/{Lzs()}  [Eqn B.8]", 4.6 * B() * Fl() / Lzs(), PublicUnits.Unit.None.Places3, "METRIC")
    End Function

    'Eqn B.7  Aerodynamic admittance function (height)
    Private Function Rh() As Parameter
        ' A zero η returns the limit 1.0 so there is no division by zero. Otherwise the result is
        ' 1/η − (1 − e^(−2η))/(2η²); η = 1 gives 1 − 0.432 ≈ 0.568.
        If Nh().IsZero() Then
            Return New Parameter(Html.Subscript("R", "h"), $"Since {Nh()} = 0 use 1.0  [Eqn B.7]", 1.0, PublicUnits.Unit.None.Places3, "METRIC")
        Else
            Dim Numerator As String = $"(1-{Html.Superscript("e", $"-2•{Nh()}")})"
            Dim Denominator As String = $"(2•{Nh().Superscript("2")})"
            Return New Parameter(Html.Subscript("R", "h"), $"1/{Nh()}-{Numerator}/{Denominator}  [Eqn B.7]", 1.0 / Nh() - 1.0 * (1.0 - Math.Pow(Math.E, -2.0 * Nh())) / (2.0 * Nh() ^ 2), PublicUnits.Unit.None.Places3, "METRIC")
        End If
    End Function

    'Eqn B.8  Aerodynamic admittance function (width)
    Private Function Rb() As Parameter
        ' Same admittance formula as Rh, applied to ηb.
        If Nb().IsZero() Then
            Return New Parameter(Html.Subscript("R", "b"), $"Since {Nb()} = 0 use 1.0  [Eqn B.8]", 1.0, "METRIC", PublicUnits.Unit.None.Places3)
        Else
            Dim Numerator As String = $"(1-{Html.Superscript("e", $"-2•{Nb()}")})"
            Dim Denominator As String = $"(2•{Nb().Superscript("2")})"
            Return New Parameter(Html.Subscript("R", "b"), $"1/{Nb()}-{Numerator}/{Denominator}  [Eqn B.8]", 1.0 / Nb() - 1.0 * (1.0 - Math.Pow(Math.E, -2.0 * Nb())) / (2.0 * Nb() ^ 2), "METRIC", PublicUnits.Unit.None.Places3)
        End If
    End Function

    'Eqn B.6  Resonant response factor
    Private Function R2() As Parameter
        ' Resonant response π²/(2δ)·SL·Rh·Rb, all at Zs. Through Bt, it depends on damping and
        ' mass as well as wind.
        Dim BtZs As Parameter = Bt()
        Dim SlZs As Parameter = Sl()
        Dim RhZs As Parameter = Rh()
        Dim RbZs As Parameter = Rb()
        Return New Parameter(Html.Superscript("R", "2"), $"[({Html.Superscript("π", "2")}/(2•{BtZs})]•{SlZs}•{RhZs}•{RbZs}   [Eqn B.6]", Math.Pow(Math.PI, 2) / (2.0 * BtZs) * SlZs * RhZs * RbZs, "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    'Eqn B.5  Up-crossing frequency
    Private Function V() As Parameter
        ' Up-crossing frequency n·√(R²/(B² + R²)), floored at 0.08 with the description rewritten.
        ' For n = 1 Hz, R² = 0.36 and B² = 0.64 it gives 0.6. This argument-less V() is a
        ' different overload from the peak velocity V(Z).
        Dim R2Zs As Parameter = R2()
        Dim B2Zs As Parameter = B2()
        Dim Value As Double = N() * Math.Pow(R2Zs / (B2Zs + R2Zs), 0.5)
        Dim Output As New Parameter("ν", $"{N()}•{Html.Superscript($"[{R2Zs}/({B2Zs}+{R2Zs})]", "0.5")}  [Eqn B.5]", Value, "METRIC", PublicUnits.Unit.None.Places3)
        If Value < 0.08 Then
            Output.Description = $"Since ν ({PublicUnits.Unit.None.Places3.SendStrToForm(Value, False, False)}) < 0.08 then ν becomes 0.08"
            Output.Value = 0.08
        End If
        Return Output
    End Function

    'Eqn B.4  Peak factor
    Private Function Kp() As Parameter
        ' Peak factor √(2 ln(600ν)) + 0.6/√(2 ln(600ν)), floored at 3. For ν = 0.08: ln 48 ≈
        ' 3.871, the root is ≈ 2.782 and the total ≈ 2.998, so 3 is used. For ν = 0.6 the total is
        ' ≈ 3.606.
        Dim VZs As Parameter = V()
        Dim Value As Double = Math.Pow(2.0 * Math.Log(VZs * 600.0), 0.5) + 0.6 / Math.Pow(2.0 * Math.Log(VZs * 600.0), 0.5)
        Dim Param As String = Html.Subscript("k", "p")
        Dim Output As New Parameter(Param, $"{Html.Superscript($"[2•ln({VZs}•600)]", "0.5")}+0.6/{Html.Superscript($"[2•ln({VZs}*600)]", "0.5")}  [Eqn B4]", Value, "METRIC", PublicUnits.Unit.None.Places3)
        If Value < 3.0 Then
            Output.Description = $"Since {Param} < 3 then {Param} becomes 3"
            Output.Value = 3.0
        End If
        Return Output
    End Function

    'Eqn 4.6
    Private Function Ivs() As Parameter
        ' Shorthand wrappers that evaluate the height-dependent functions at Zs for the report and
        ' for the structural factors.
        Return Iv(Zs())
    End Function

    Private Function Crs() As Parameter
        Return Cr(Zs())
    End Function

    Private Function Cos() As Parameter
        Return Co(Zs())
    End Function

    Private Function Vms() As Parameter
        Return Vm(Zs())
    End Function

    ''' <summary>
    ''' Size factor (1 + 7·Iv·√B²)/(1 + 7·Iv). Its numerator equals Cd's denominator, so Cs·Cd
    ''' reduces to the CsCd expression; Calc_Wind_Press multiplies cs_ and cd_ directly.
    ''' </summary>
    Public Function Cs() As Parameter
        Dim IvZs As Parameter = Ivs()
        Dim B2Zs As Parameter = B2()
        Return New Parameter(Html.Subscript("C", "s"), $"(1+7•{IvZs}•{B2Zs})/(1+7•{IvZs})  [Eqn 6.2]", ((1.0 + 7.0 * IvZs * B2Zs ^ 0.5) / (1.0 + 7.0 * IvZs)), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    'Eqn 6.3
    Public Function Cd() As Parameter
        ' Dynamic factor (1 + 2·kp·Iv·√(B² + R²))/(1 + 7·Iv·√B²), evaluated with turbulence
        ' intensity at Zs.
        Dim KpZs As Parameter = Kp()
        Dim IvZs As Parameter = Ivs()
        Dim B2Zs As Parameter = B2()
        Dim R2Zs As Parameter = R2()

        Return New Parameter(Html.Subscript("C", "d"), $"(1+2*{KpZs}•{IvZs}•{Html.Superscript($"({B2Zs}+{R2Zs})", "0.5")})/(1+7•{IvZs}•{B2Zs}) {Html.Subscript($"{Ref.Eqn} 6.3")}", ((1.0 + 2.0 * KpZs * IvZs * (B2Zs + R2Zs) ^ 0.5) / (1.0 + 7.0 * IvZs * B2Zs ^ 0.5)), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    'Eqn 6.1
    Private Function CsCd() As Parameter
        ' Combined structural factor. For kp 3, Iv 0.2, B² 0.64 and R² 0.36: (1 + 1.2·1)/2.4 ≈
        ' 0.917. The label is built from the Cs and Cd parameters.
        Dim KpZs As Parameter = Kp()
        Dim IvZs As Parameter = Ivs()
        Dim B2Zs As Parameter = B2()
        Dim R2Zs As Parameter = R2()
        Dim CsZs As Parameter = Cs()
        Dim CdZs As Parameter = Cd()

        Return New Parameter($"{CsZs}{CdZs}", $"[1+2•{KpZs}*{IvZs}•{Html.Superscript($"({B2Zs}+{R2Zs})", "0.5")}]/(1+7•{IvZs})  {Html.Subscript($"{Ref.Eqn} 6.1")}", ((1.0 + 2.0 * KpZs * IvZs * (B2Zs + R2Zs) ^ 0.5) / (1.0 + 7.0 * IvZs)), "METRIC", PublicUnits.Unit.None.Places3)
    End Function

    'Eqn 4.6
    'Sigma v= Terrain turbulence standard deviation
    Private Function Sv() As Parameter       'Per National Annex
        ' Kr·Vb·Ki in m/s; Iv divides this by Vm. For Kr 0.19, Vb 30 m/s and Ki 1 it is 5.7 m/s.
        Return New Parameter(Html.Subscript("σ", "v"), $"Wind Turbulence: {Kr()}•{Vb}•{KiUI} [Eqn 4.6]", (Kr() * Vb.mps * Ki), PublicUnits.Unit.None.Places2, "METRIC")
    End Function

    Public Function AirDensMetric() As Parameter
        ' Converts DampCriteria.Air_Dens from lb/ft³ to kg/m³ with 16.0183; 0.0765 gives about
        ' 1.225.
        Return New Parameter("ρ", "Air Density", DampCriteria.Air_Dens * 16.0183, PublicUnits.Unit.Density.Pcf_kcm_4places, "METRIC")
    End Function

    'Eqn 4.10
    Public Function Qb() As Parameter
        ' Basic velocity pressure 0.5·ρ·Vb² in Pa. For ρ 1.225 and Vb 30 m/s it is about 551 Pa.
        Return New Parameter(Html.Subscript("q", "b"), $"0.5•{AirDensMetric()}•{Html.Superscript($"{Vb}", "2")}  [Eqn 4.10] ", (0.5 * AirDensMetric() * Vb.mps ^ 2), PublicUnits.Unit.WindPress.Psf_Pa, "METRIC")
    End Function

    'Eqn 4.7
    'Turbulence Intensity
    Private Function Iv(Z As Parameter) As Parameter
        ' Below Zmin, both the label and the divisor use Vm at Zmin, so intensity is constant
        ' under Zmin. For σv 5.7 m/s and Vm 25 m/s it is 0.228.
        Dim strZ As String = $"{Html.Subscript("I", "v")}({Z})"

        If Z < Zmin() Then
            Return New Parameter($"{strZ}", $"{Sv()}/{Vm(Zmin())}  [Eqn 4.7]", Sv() / Vm(Zmin()), PublicUnits.Unit.None.Places3, "METRIC")
        Else
            Return New Parameter($"{strZ}", $"{Sv()}/{Vm(Z)}  [Eqn 4.7]", Sv() / Vm(Z), PublicUnits.Unit.None.Places3, "METRIC")
        End If
    End Function

    'Eqn 4.8
    Public Function Qp(Z As Parameter) As Parameter
        'Find the Peak Velocity Pressure, which is a function of Vm(Z)
        Dim HdrUS As String = $"{Html.Subscript("q", "p")}"

        ' Under the British annex the result is the exposure factor Ce from BSWind times qb, with
        ' the town correction Cet as an extra factor for Town. Otherwise it is (1 +
        ' 7·Iv)·0.5·ρ·Vm²; for Iv 0.2, ρ 1.25 and Vm 25 m/s that is 2.4·390.6 ≈ 937.5 Pa. Ce calls
        ' Qp only outside the British branch, so the two never recurse.
        Select Case NA
            Case "British"
                Dim CeZ As Parameter = Ce(Z)
                Dim QbZ As Parameter = Qb()

                Select Case BSTerrain
                    Case "Town"
                        Dim CetZ = Cet(Z)
                        Return New Parameter(HdrUS, $"{CeZ}•{CetZ}•{QbZ}  [Eqn NA.3b]", (CeZ * CetZ * QbZ), PublicUnits.Unit.WindPress.Psf_KPa, "METRIC")
                    Case Else
                        Return New Parameter(HdrUS, $"{CeZ}•{QbZ}  [Eqn NA.3b]", (CeZ * QbZ), PublicUnits.Unit.WindPress.Psf_KPa, "METRIC")
                End Select
            Case Else
                Return New Parameter(HdrUS, $"[1 + 7•{Iv(Z)}]•0.5•{AirDensMetric()}•{Html.Superscript($"{Vm(Z)}", "2")}  [Eqn 4.8]", ((1.0 + 7.0 * Iv(Z)) * 0.5 * AirDensMetric() * Vm(Z) ^ 2), PublicUnits.Unit.WindPress.Psf_KPa, "METRIC")
        End Select
    End Function

    'EquaNA.7 & NA.5.2.(5)  Transition Factor
    Public Function Cet(Z As Parameter) As Parameter
        ' Town-terrain correction from BSWind at Distance in km and Z in metres. Qp uses it only
        ' for British Town.
        Return BSWind.Cet(Distance.Kilometers, Z.Value)
    End Function


    'Eqn NA.6
    'Eqn NA.10, peak pressure = Ce * base pressure
    Public Function Ce(Z As Parameter) As Parameter
        ' Outside the British annex, Ce is back-computed as qp/qb; for example, 937.5/551 ≈ 1.70.
        If NA = "British" Then
            Return BSWind.Ce(Distance.Kilometers, Z.Value)
        Else
            Return New Parameter(Html.Subscript("C", "e"), $"{Qp(Z)}/{Qb()}  [Eqn 4.9] ", (Qp(Z) / Qb()), PublicUnits.Unit.None.Places3, "METRIC")
        End If
    End Function

    Public Function AirViscosity() As Parameter
        ' Fixed kinematic viscosity of 1.5×10⁻⁵ m²/s, used as the Reynolds divisor.
        Return New Parameter("ν", $"Air Viscosity:  {Html.Superscript("15x10", "-6")} m^2/s", 0.000015, PublicUnits.Unit.Viscosity, "METRIC")
    End Function

    'Section 7.9.1    Eqn 7.8, 7.9, Eqn 7.10  https://www.steel-stra-eu.com/part15-7-4-en-1991-1-4.html
    'Modified for Turbulent Flow, Re >= 3.5 x 10^5
    Public Function Re(Z As Parameter, b As Parameter) As Parameter
        ' b·V(Z)/ν, using the peak velocity V(Z) derived from qp rather than Vm. For b = 2 m and V
        ' = 30 m/s it gives 4×10⁶. The diameter, velocity and viscosity are collected into
        ' OutputPre for the report.
        Dim OutVm As ClsOutput_Collection       'Calc of Re uses V(Z), so override of Output
        Dim OutputWind As New ClsOutput_Collection

        OutputWind.Add($"{b}", "Diameter used for Reynolds Number Calculation", b.Value, "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        OutputWind.Add($"{V(Z)}", $"{V(Z)} used for Reynolds Number Calculation", V(Z).Value, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        OutputWind.Add(AirViscosity())

        OutVm = OutputWind
        Re = New Parameter(b * V(Z) / AirViscosity(), Html.Subscript("R", "e"), $"Reynolds Number: {b}•{V(Z)}/{AirViscosity()}  [{Ref.Eqn} 7.15]", PublicUnits.Unit.Scientific.Places2) With
        {
            .OutputPre = OutVm
       }
    End Function


    'Eqn 7.15,  Calculated using Output from Re function
    'Section 7.9.1 
    Public Function V(Z As Parameter) As Parameter
        ' Peak velocity √(2·qp/ρ). For qp 937.5 Pa and ρ 1.25 it is about 38.7 m/s.
        Return New Parameter($"V({Z})", $"Peak Velocity:{Html.Superscript($"(2•{Qp(Z)}/{AirDensMetric()})", "0.5")} [Fig 7.27 Note 2]", (2.0 * Qp(Z) / AirDensMetric()) ^ 0.5, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
    End Function

    'Vortex Shedding calculated here
    '7.9.2 Condition for Vortex Excitation
    '    (1)  Requires that Eqn 7.11 be met
    Public Function Zcr() As Parameter
        ' Height of five-sixths of H plus the converted base distance, in metres. For H = 60 m
        ' with no base distance it is 50 m.
        Return New Parameter(Html.Subscript("Z", "cr"), $"(5/6)•{H()}+{Zbase()}", (5.0 / 6.0 * H() + RefElevs.Base_Dist * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English), PublicUnits.Unit.Elevation.Places3, "METRIC")
    End Function

    'Eqn 4.5
    Public Function Zparam(Elev As Double, Optional Param As String = "Z") As Parameter
        ' Wraps a number as the Z parameter without converting it, so callers must pass metres.
        Return New Parameter($"{Param}", "Elevation under consideration", Elev, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function

    'http://www.eurocode-online.com/Wind-Loading-to-EN-1991-Part-1-4-with-UK-NA.php
    'Calculates Pds for a complete stack
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, Lined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        ' The riser, FEA model and dynamic mode must be stored first, because H, B, N, Ba and the
        ' element loops read them. WindLoads and WindPress are cleared so each run replaces the
        ' earlier loads instead of adding to them.
        Dim Out As New ClsOutput_Collection
        Riser = _Riser : FEA = _FEA : DynMode = _DynMode

        WindLoads.Clear()

        'HEADER
        Out.AddHdr(0, "Wind Loads per EN 1991-1-4:2005", "Wind Loads per Eurocode - EN 1991-1-4:2005(E)", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

        Out.AddBlank()
        'CALCS
        Out.Add(InputEcho)
        Out.AddBlank()

        ' Echoes the user orography table, with elevations and Co values straight from the
        ' collection.
        Dim Oro As New Reports.Add.ClsTableData(Me, 1, "Orography Factors", "Orography Factors {Ref Para 4.3.1}", "", False, True, True)
        Oro.Cols.AddDouble("Z", "", PublicUnits.Unit.Elevation.Places3, Orography.List_Elev, "ENGLISH", "METRIC")
        Oro.Cols.AddDouble(Html.Subscript("C", "o"), "", PublicUnits.Unit.None.Places3, Orography.List_Co, "METRIC", "METRIC")
        Out.Add(Oro.Output(Nothing, True))

        Out.Add(H(), Zbase(), B())
        ' Calt is reported only for the British annex, the only case where Vbo's getter uses it.
        If NA = "British" Then Out.Add(Calt())
        Out.Add(Vbo, Vb, Zo(), Zmin(), Kr(), Sv())

        'Wind Direction Uncertainty
        '1991-1-4:2005 Para 7.4.3 indicates that it is OK to generate loads considering the wind hitting from any direction
        'In other words the 'Worst Case Horiz Loading'.  Therefore in EuroCodes there is NO Wind Direction Uncertainty.

        Dim List_Elev As New List(Of Object)
        Dim List_Cr_1 As New List(Of Object)
        Dim List_Cr_2 As New List(Of Object)
        Dim List_Cr_3 As New List(Of Object)
        Dim List_Co As New List(Of Object)
        Dim List_Vm As New List(Of Object)
        Dim List_Iv As New List(Of Object)
        Dim List_Ce As New List(Of Object)
        Dim List_qp As New List(Of Object)
        Dim List_Beta_v As New List(Of Double)
        Dim List_Cftest As New List(Of Double)
        Dim List_Cf As New List(Of Double)
        Dim List_OD2 As New List(Of Double)
        ' Element elevations are relative to the stack bottom, in feet. Adding the base distance
        ' and multiplying by 0.304801 gives the metric height above grade that every wind function
        ' expects. List_Elev keeps the raw feet value for the Z column.
        For dIndex As Integer = 0 To FEA.RisElems.Count - 1
            Dim E As ClsRisElem = FEA.RisElems(dIndex)
            Dim ZMetric As Double = (E.Elevation + RefElevs.Base_Dist) * 0.304801
            List_Elev.Add(E.Elevation)
            List_Cr_1.Add(Cr0(Zparam(ZMetric, "Z")).Value)
            ' All three roughness variants are collected for every element. The Cr0 and Crt
            ' columns appear in the table only for British Town.
            List_Cr_2.Add(Crt(Zparam(ZMetric, "Z")).Value)
            List_Cr_3.Add(Cr(Zparam(ZMetric, "Z")).Value)
            List_Co.Add(Co(Zparam(ZMetric, "Z")).Value)
            List_Vm.Add(Vm(Zparam(ZMetric, "Z")).Value)
        Next

        Out.AddBlank()
        ' Report block of the dynamic calculation, ordered from turbulence length, through damping
        ' and admittances, to the structural factors.
        Out?.Add(Zt(), Lt(), Alpha(), N(), AirDensMetric())
        Out?.AddBlank()
        Out?.Add(Zs(), Lzs(), Crs(), Cos(), Vms(), Fl(), Sl(), Ivs())
        Out?.AddBlank()
        Out?.Add(Ba(), Bs(), Bt())
        Out?.AddBlank()
        Out?.Add(Nh(), Nb(), Rb(), Rh(), B2(), R2(), V(), Kp(), CsCd(), Cs(), Cd(), Qb())
        Out.AddBlank()

        Dim List_Area As New List(Of Object)
        Dim List_TotArea As New List(Of Double)
        Dim List_WindForce As New List(Of Double)
        WindPress.Clear()

        ' Cs, Cd and CsCd depend only on Zs-based values, so they are computed once and reused for
        ' every element.
        Dim cs_ As Parameter = Cs()
        Dim cd_ As Parameter = Cd()
        Dim cscd_ As Parameter = CsCd()

        ' Each element's length ZElem is its height minus the height from ElBot, in metres. The
        ' total area is the linear wind area converted from feet, times ZElem.
        For dIndex As Integer = 0 To FEA.RisElems.Count - 1
            Dim E As ClsRisElem = FEA.RisElems(dIndex)
            Dim ZMetric As Double = (E.Elevation + RefElevs.Base_Dist) * 0.304801
            Dim ZMetric_Bot As Double = (FEA.RisElems.ElBot(E) + RefElevs.Base_Dist) * 0.304801

            Dim ZElem As Double = ZMetric - ZMetric_Bot
            Dim Z As New Parameter("Z", "Elevation under consideration", ZMetric, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")

            List_Iv.Add(Iv(Z).Value)
            Dim qp_ As Parameter = Qp(Z)
            ' qp in Pa is divided by 1000 for the kPa table column. WindPress gets the same value
            ' converted with English_Per_Metric.
            List_qp.Add(qp_ / 1000)
            WindPress.Add(qp_ * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric / 1000)
            List_Ce.Add(Ce(Z).Value)
            Dim Area As Double = E.WindAreas.Total() * 0.304801
            Dim TotArea As Double = Area * ZElem
            List_Area.Add(Area)
            List_TotArea.Add(TotArea)

            ' Force in N = qp·Cs·Cd·area. It is spread along the member by converting N to lbf
            ' with 0.2248 and metres to feet with 3.2808; for example, 1000 N over 2 m gives
            ' 224.8/6.562 ≈ 34.3 lb/ft. ZElem must be nonzero for the division.
            Dim FWind As Double = qp_ * cs_ * cd_ * TotArea
            List_WindForce.Add(FWind)
            Dim FwindMbrUnif As Double = FWind * 0.22480851934364907 / (ZElem * 3.280829131138021)

            ' The member index matches the element index, so each uniform load goes on the member
            ' belonging to this element.
            WindLoads.AddMembUni_lb_per_ft("Wind Load", FEA.Members(dIndex).Num, FwindMbrUnif, "Wind")   'Add Wind Load
        Next
        ' Each column list gets one more entry so they all line up with the "Total" row added to
        ' List_Elev later. Only area and force get sums.
        List_Cr_1.Add("")
        List_Cr_2.Add("")
        List_Cr_3.Add("")
        List_Co.Add("")
        List_Vm.Add("")
        List_Iv.Add("")
        List_qp.Add("")
        List_Ce.Add("")
        List_Area.Add("")
        List_TotArea.Add(List_TotArea.Sum)
        List_WindForce.Add(List_WindForce.Sum)

        'Calculate Shape Factor

        Dim List_V As New List(Of Double)
        Dim List_Lambda As New List(Of Double)
        Dim List_Pl As New List(Of Double)

        ' Unit-width versions evaluated at height H only seed the Parameter objects. The loop
        ' below overwrites them per element.
        Dim BWidth = New Parameter("b", "Width", 1.0, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Dim Z1 = Zparam(H(), "Z")

        Dim Re1 = Re(Z1, BWidth)
        Dim Lam1 = Lambda(H(), BWidth)
        Dim Pl1 = Calc_Pl(H(), 1.0)
        Dim Cfo1 = Cfo(1, Z1)
        Dim Cf1 = New Parameter(Cfo1 * Pl1, Html.Subscript("C", "f"), "Force Coefficient [Eqn 7.19]", PublicUnits.Unit.None.Places3)

        For dIndex As Integer = 0 To FEA.RisElems.Count - 1
            Dim E As ClsRisElem = FEA.RisElems(dIndex)

            ' Zparam does not convert, so the feet elevation is scaled to metres in place.
            Z1 = Zparam(E.Elevation + RefElevs.Base_Dist, "Z")
            Z1.Value *= 0.304801

            Dim b_ As Double = FEA.RisElems(dIndex).OD * 0.304801
            BWidth.Value = b_
            List_OD2.Add(b_)
            List_V.Add(V(Z1))
            List_Beta_v.Add(Re(Z1, BWidth))
            Lam1 = Lambda(H(), b_)
            List_Lambda.Add(Lam1.Value)
            Cfo1 = Cfo(b_, Z1)
            List_Cftest.Add(Cfo1.Value)
            Pl1 = Calc_Pl(H(), b_)
            List_Pl.Add(Pl1.Value)
            Cf1.Value = Cfo1 * Pl1
            List_Cf.Add(Cf1.Value)
            ' Stores the element's force coefficient on its wind areas for use outside this
            ' method.
            E.WindAreas.Cf_Riser = Cf1  'Add Shape Factor
        Next

        ' Column headings and notes use the Z1, Lam1, Pl1, Cfo1 and Cf1 objects as they stand
        ' after the last element.
        Dim Lcr = New Reports.Add.ClsTableData(Me, 1, "Shape Factors", "Calculate Riser Shape Factors", "", False, True, True)
        Lcr.Cols.AddCol("Z", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "METRIC")
        Lcr.Cols.AddDouble("D", "", PublicUnits.Unit.Length.Ft_m_2places, List_OD2, "METRIC", "METRIC")
        Lcr.Cols.AddCol($"{Qp(Z1)}", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_qp, "METRIC", "METRIC")
        Lcr.Cols.AddDouble($"{V(Zparam(0, "Z")).Parameter}", "", PublicUnits.Unit.Velocity.Mph_mPers, List_V, "METRIC", "METRIC")
        Lcr.Cols.AddDouble($"{Re1}", "", PublicUnits.Unit.Scientific.Places2, List_Beta_v, "METRIC", "METRIC")
        Lcr.Cols.AddDouble($"{Lam1}", "", PublicUnits.Unit.None.Places3, List_Lambda)
        Lcr.Cols.AddDouble($"{Pl1}", "", PublicUnits.Unit.None.Places2, List_Pl)
        Lcr.Cols.AddDouble($"{Cfo1}", "", PublicUnits.Unit.None.Places3, List_Cftest)
        Lcr.Cols.AddDouble($"{Cf1}", "", PublicUnits.Unit.None.Places3, List_Cf)

        Lcr.Notes.Add2Col(Re1, AirViscosity())
        Lcr.Notes.Add2Col(New Parameter(Lam1.Parameter, $"Eff Slenderness Ratio [Table 7.16]"), Pl1)
        Lcr.Notes.Add2Col(Cfo1, Cf1)
        Lcr.Notes.Add2Col(V(Z1), Qp(Z1))
        Out.Add(Lcr.Output(Nothing, True))

        ' Xaxis is taken from List_Elev before "Total" is appended, and gets a blank in that row
        ' instead.
        Dim Xaxis = List_Elev.Clone()
        List_Elev.Add("Total")
        Xaxis.Add("")

        Dim Pds = New Reports.Add.ClsTableData(Me, 1, "Wind Pressures and Forces", Nothing, "", True, True, True)
        Pds.Cols.AddCol("Z", "", PublicUnits.Unit.Elevation.Places3, 2, 1, List_Elev, "ENGLISH", "METRIC")
        Pds.Cols.AddCol("Z", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Xaxis, "ENGLISH", "ENGLISH")
        ' The Cr0 and Crt columns appear only when the town product is in use. The Iv column
        ' appears only outside the British annex, whose qp does not use Iv.
        If NA = "British" Then
            If BSTerrain = "Town" Then
                Pds.Cols.AddCol($"{Cr0(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Cr_1, "METRIC", "METRIC")
                Pds.Cols.AddCol($"{Crt(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Cr_2, "METRIC", "METRIC")
            End If
        End If

        Pds.Cols.AddCol($"{Cr(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Cr_3, "METRIC", "METRIC")
        Pds.Cols.AddCol($"{Co(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Co, "METRIC", "METRIC")
        Pds.Cols.AddCol($"{Vm(Z1)}", "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, List_Vm, "METRIC", "METRIC")
        If NA <> "British" Then
            Pds.Cols.AddCol($"{Iv(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Iv, "METRIC", "METRIC")
        End If
        Pds.Cols.AddCol($"{Ce(Z1)}", "", PublicUnits.Unit.None.Places3, 2, 1, List_Ce, "METRIC", "METRIC")
        Pds.Cols.AddCol("Linear", "Area", PublicUnits.Unit.WindArea, 2, 1, List_Area, "METRIC", "METRIC")
        Pds.Cols.AddDouble("Total", "Area", PublicUnits.Unit.Area.Ft_m_2place, List_TotArea, "METRIC", "METRIC")  'Riser Area
        Pds.Cols.AddCol($"{Qp(Z1)}", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_qp, "METRIC", "METRIC")
        ' The two force columns differ only in the unit system passed last.
        Pds.Cols.AddDouble(Html.Subscript("F", "w"), "", PublicUnits.Unit.Force.Lb_N, List_WindForce, "METRIC", "ENGLISH")
        Pds.Cols.AddDouble(Html.Subscript("F", "w"), "", PublicUnits.Unit.Force.Lb_N, List_WindForce, "METRIC", "METRIC")

        If NA = "British" Then
            If BSTerrain = "Town" Then Pds.Notes.Add2Col(Cr0(Z1), Crt(Z1))
        End If
        Pds.Notes.Add2Col(Cr(Z1), Co(Z1))
        Pds.Notes.Add2Col(Ce(Z1), Qp(Z1))
        ' Description-only parameter used as a note giving the force formula.
        Dim FwAuto As New Parameter(Html.Subscript("F", "w"), $"Force: {Qp(Z1)}•{CsCd()}•(Total Area) [Eqn 5.3]")
        If NA = "British" Then
            Pds.Notes.Add2Col(Vm(Z1), FwAuto)
        Else
            Pds.Notes.Add2Col(Vm(Z1), Iv(Z1))
            Pds.Notes.Add2Col(FwAuto)
        End If

        Out.Add(Pds.Output(Nothing, True))

        Return Out
    End Function

#Region "UI Entries"

    Public Property Title As String
    Public Property TitleUI As UIEntry

    Public Property BSWind As Wind_EuroBS

    Private _NA As String
    ''' <summary>
    ''' Any value outside NAList is replaced by "None", the first entry, and each assignment re-runs
    ''' Validate.
    ''' </summary>
    Public Property NA As String
        Get
            Return _NA
        End Get
        Set(value As String)
            If value.NotIn(NAList) Then value = NAList.FirstOrDefault
            _NA = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' The order matters: FirstOrDefault on this list supplies the default in the constructor and
    ''' in the NA setter.
    ''' </summary>
    Public ReadOnly Property NAList As IEnumerable(Of String)
        Get
            Return {"None", "British"}
        End Get
    End Property

    Public Property NAUI As UIDropDown

    Private _BSTerrain As String
    ''' <summary>
    ''' Values are checked against BSTerrainList through MustBeIn with Nothing as the fallback
    ''' argument. Each assignment re-runs Validate.
    ''' </summary>
    Public Property BSTerrain As String
        Get
            Return _BSTerrain
        End Get
        Set(value As String)
            _BSTerrain = value.MustBeIn(BSTerrainList, Nothing)
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' "Sea" is first and becomes the constructor default. Only "Town" adds Crt and Cet, and only
    ''' "Sea" locks Distance to 0.1 km.
    ''' </summary>
    Public ReadOnly Property BSTerrainList As IEnumerable(Of String)
        Get
            Return {"Sea", "Country", "Town"}
        End Get
    End Property

    Public Property BSTerrainUI As UIDropDown

    Public Property Distance As Units.Length

    '    4.1.3 Basic Wind velocities
    '(2)  The basic wind velocity, Vb is represented by the values of Vb = Cdir•Cseason•Vb,0

    Public Property Vbmap As Units.Velocity
    Public Property Vbo As Units.Velocity

    Private _Cdir As Double
    ''' <summary>
    ''' Setting a factor re-runs Validate, so the recommended-value check updates immediately.
    ''' </summary>
    Public Property Cdir As Double
        Get
            Return _Cdir
        End Get
        Set(value As Double)
            _Cdir = value
            Validate()
        End Set
    End Property
    Public Property CdirUI As UIEntry

    Private _Cseason As Double
    Public Property Cseason As Double
        Get
            Return _Cseason
        End Get
        Set(value As Double)
            _Cseason = value
            Validate()
        End Set
    End Property
    Public Property CseasonUI As UIEntry

    Private _Ki As Double
    Public Property Ki As Double
        Get
            Return _Ki
        End Get
        Set(value As Double)
            _Ki = value
            Validate()
        End Set
    End Property
    Public Property KiUI As UIEntry

    ''' <summary>
    ''' Tooltip text built in the constructor for K.
    ''' </summary>
    Dim k_text As String
    Public Property K As Units.Length

    ''' <summary>
    ''' Opens the orography grid for editing, then revalidates so the empty-table error updates.
    ''' </summary>
    Public Sub CoValuesClick()
        WPFUserInputDG.Edit(Orography, "Enter Orography Factor", 200, 450, True, False, Nothing)
        Validate()
    End Sub
    ''' <summary>
    ''' Display-only: the getter shows the entry count and the setter just revalidates.
    ''' </summary>
    Public Property CoValues As String
        Get
            Return $"{Orography.Count} Entries"
        End Get
        Set(value As String)
            Validate()
        End Set
    End Property

    Public Property CoValuesUI As UIButton

    Private _Terrain As String
    ''' <summary>
    ''' There is no check against TerrainList. Any string outside the five categories makes Zo and
    ''' Zmin use the custom values.
    ''' </summary>
    Public Property Terrain As String 'Bound ComboBox
        Get
            Return _Terrain
        End Get
        Set(value As String)
            _Terrain = value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Source for the terrain dropdown. "Custom" is the only entry that makes the custom length
    ''' fields visible.
    ''' </summary>
    Public ReadOnly Property TerrainList As IEnumerable(Of String)
        Get
            Return {"0", "I", "II", "III", "IV", "Custom"}
        End Get
    End Property

    Public Property TerrainUI As UIDropDown

    Private TTterrain As String 'ToolTip
    Public Property CustomZo As Units.Length
    Public Property CustomZmin As Units.Length

    Private tt_alt As String
    Public Property Altitude As Units.Length
#End Region

#Region "Validation"
    ''' <summary>
    ''' Setting DisableValidation for the duration makes nested calls from setters exit immediately.
    ''' It is cleared at the end, and the constructor relies on it to defer checks.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        ' Only the velocity input that the chosen annex actually uses is required to be positive.
        Select Case NA
            Case "British"
                Vbmap.mps.ValueMeets(">", 0, "", True, False, 0.01)
            Case "None"
                Vbo.mph.ValueMeets(">", 0, "", True, False, 0.01)
        End Select

        ' Cdir, Cseason and Ki are each compared against the recommended value of 1.0.
        ValueMeets(NameOf(Cdir), Cdir, "=", 1.0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets(NameOf(Cseason), Cseason, "=", 1.0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets(NameOf(Ki), Ki, "=", 1.0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)

        ' Roughness must lie between 0.002 and 2 mm, the span of the roughness table in the K
        ' tooltip.
        K.Millimeters.ValueMeets(">=", 0.002, "", True, True, 0.01)
        K.Millimeters.ValueMeets("<=", 2.0, "", False, True, 0.01)

        ' An empty orography table is reported under the CoValues entry. Errors from the
        ' collection's own entries are gathered under the same name.
        If Not Orography.HasItems Then AddError("CoValues", $"No Orography Values Entered", Header)
        GetErrors(Orography, "CoValues", Header, True)

        IEntryHelper.RaisePropertyChangedAll(Me)

        DisableValidation = False
    End Sub
#End Region


    ''' <summary>
    ''' Conversion descriptor built from the standard's name and the basic velocity in mph.
    ''' </summary>
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion("EN 1991-1-4:2005(E)", Vbo.mph, 600, 50, True)
        End Get
    End Property

    ''' <summary>
    ''' UI entries in display-list order, covering both annexes. The visibility lambdas set in the
    ''' constructor decide which ones show.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {
                    TitleUI,
                    NAUI,
                    BSTerrainUI,
                    Distance,
                    Vbmap,
                    Vbo,
                    CdirUI,
                    CseasonUI,
                    KiUI,
                    K,
                    TerrainUI,
                    CustomZo,
                    CustomZmin,
                    Altitude,
                    CoValuesUI}
        End Get
    End Property

    ''' <summary>
    ''' Orography table shared by Co, FileIO, Clone and Validate. The constructor replaces it with
    ''' an empty collection.
    ''' </summary>
    Public Property Orography As ClsOrographyCollection
End Class
