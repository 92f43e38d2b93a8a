' Holds conversion factors between US customary and metric units, .NET numeric format strings,
' unit-category names and a catalogue of ready-made ClsUnit objects grouped by category under
' Unit. Every ClsUnit here takes the same arguments in order: a category name, a US label, a
' metric label, a factor, a US format, a metric format and a Boolean flag. Many factors and some
' formats come from the constants and Formats strings declared above them, so editing one of those
' changes every unit built from it. UnityNames is filled from the Unit.Unity members and
' Unit.Result when the module initialises, which also forces Unit's shared properties to be
' created at that point.
Imports ZalsaDex.PublicUnits

''' <summary>
''' Most standard engineering units are covered here along with unit conversions and formatting information.
''' </summary>
Public Module PublicUnits

    'members
#Region "Conversions"
    ''' <summary>
    ''' The foot is taken as 0.304801 m, so ft_per_m ≈ 3.2808291. m_per_ft inverts it back to
    ''' 0.304801, and every ft-based factor below inherits this value, including the squared, cubed
    ''' and fourth-power terms.
    ''' </summary>
    Public Const ft_per_m = 1.0 / 0.304801 '3.280829131138021
    ''' <summary>
    ''' 1/4.44823 ≈ 0.22481 lb per N. A kip is 1000 lb and a kN is 1000 N, so the scale cancels and
    ''' the same ratio is the kip-per-kN factor used by Force.Kip_KN.
    ''' </summary>
    Public Const lb_per_N = 1 / 4.44823 '0.22480851934364907 lb (US pound)
    ''' <summary>
    ''' This is an Integer constant, but kip_per_lb = 1 / lb_per_kip is still 0.001, because VB's
    ''' "/" always produces a Double; integer division would need "\".
    ''' </summary>
    Public Const lb_per_kip = 1000
    Public Const lb_per_kg = 2.20462

    Public Const N_per_KN = 1000.0
    ''' <summary>
    ''' 1/25.4 ≈ 0.0393701 in per mm. mm_per_in inverts it back to 25.4, and squaring, cubing or
    ''' raising it to the fourth power gives the Area, Volume and MomOfInertia factors.
    ''' </summary>
    Public Const in_per_mm = 1 / 25.4 '0.03937007874015748
    Public Const in_per_ft = 12.0
    Public Const in_per_cm = 1 / 2.54
    Public Const in_per_m = 1 / 0.0254
    ''' <summary>
    ''' 1/2.23693 ≈ 0.44704 m/s in one mph. mph_per_mps inverts it back to 2.23693.
    ''' </summary>
    Public Const mps_per_mph = 1.0 / 2.23693 '0.4470412574376489

    Public Const km_per_m = 1 / 1000.0
    Public Const ft_per_in = 0.0833333
    Public Const ft_per_mile = 5280.0
    Public Const m_per_km = 1000.0
    Public Const m_per_ft = 1.0 / ft_per_m
    ''' <summary>
    ''' This line refers to mm_per_m, which is declared on the next line. VB evaluates constant
    ''' expressions regardless of declaration order, and "/" keeps the result at 0.001 rather than
    ''' truncating to 0.
    ''' </summary>
    Public Const m_per_mm = 1 / mm_per_m '0.001
    Public Const mm_per_m = 1000
    Public Const cm_per_m = 100
    Public Const m_per_cm = 1 / cm_per_m
    Public Const mm_per_in = 1 / in_per_mm
    Public Const cm_per_in = 1 / in_per_cm
    Public Const m_per_in = 1 / in_per_m
    ''' <summary>
    ''' 1/5280 ≈ 0.000189394 miles per foot, the inverse of ft_per_mile.
    ''' </summary>
    Public Const mile_per_ft = 1.0 / 5280.0

    Public Const N_per_lb = 1 / lb_per_N
    Public Const kg_per_lb = 1 / lb_per_kg
    Public Const kip_per_lb = 1 / lb_per_kip
    Public Const KN_per_N = 1 / 1000.0
    Public Const mph_per_mps = 1.0 / mps_per_mph '2.23693

    ''' <summary>
    ''' Typing these as Integer makes sec_per_hr the compile-time Integer 3600. hr_per_sec then uses
    ''' "/", so it becomes the Double ≈ 0.000277778 instead of 0.
    ''' </summary>
    Public Const sec_per_min As Integer = 60
    Public Const min_per_hr As Integer = 60
    Public Const sec_per_hr As Integer = sec_per_min * min_per_hr '3600
    Public Const hr_per_sec = 1 / sec_per_hr

    'Geometry related
    Public Const PI As Double = 3.141592653589793

#End Region


#Region "Default format"

#End Region

    'Label formats
    Public Structure Formats
        ''' <summary>
        ''' These formats show fixed decimals with thousands grouping, and the "0" before the point
        ''' forces a leading digit. For example, 1234.56 gives "1,235" with Place0 and "1,234.56"
        ''' with Place2, while 0.5 with Place2 gives "0.50".
        ''' </summary>
        Structure Places
            Public Const Place0 As String = "#,##0"
            Public Const Place1 As String = "#,##0.0"
            Public Const Place2 As String = "#,##0.00"
            Public Const Place3 As String = "#,##0.000"
            Public Const Place4 As String = "#,##0.0000"
            Public Const Place5 As String = "#,##0.00000"
            Public Const Place6 As String = "#,##0.000000"
            Public Const Place7 As String = "#,##0.0000000"
        End Structure
        ''' <summary>
        ''' The "#" placeholders after the point drop trailing zeros. For example, 1234.5 with Flex3
        ''' gives "1,234.5" and 2.0 gives "2", where Places.Place3 would give "1,234.500" and
        ''' "2.000".
        ''' </summary>
        Structure Flexs
            Public Const Flex0 = "#,##0"
            Public Const Flex1 = "#,##0.#"
            Public Const Flex2 = "#,##0.##"
            Public Const Flex3 = "#,##0.###"
            Public Const Flex4 = "#,##0.####"
            Public Const Flex5 = "#,##0.#####"
            Public Const Flex6 = "#,##0.######"
            Public Const Flex7 = "#,##0.#######"
        End Structure

        ''' <summary>
        ''' The ± sign is a literal character copied into the output, so 0.25 renders as "±0.25".
        ''' </summary>
        Public Const PlusOrMinus = "±0.00"

        ''' <summary>
        ''' Places3, PlusOrMinus05 and PlusOrMinus10 hold the identical pattern "0.000", so they
        ''' render the same text. None of these use grouping, so 1234.5 gives "1234.500".
        ''' </summary>
        Structure Unity
            Public Const Places0 As String = "0"
            Public Const Places3 As String = "0.000"
            Public Const PlusOrMinus05 As String = "0.000"
            Public Const PlusOrMinus10 As String = "0.000"
        End Structure
        ''' <summary>
        ''' This format uses a two-digit minimum exponent with an explicit sign. For example, 12345
        ''' gives "1.23E+04" and 0.00012 gives "1.20E-04".
        ''' </summary>
        Public Const SN = "0.00E+00"
        ''' <summary>
        ''' These use a one-digit minimum exponent, so 12345 with Place2 gives "1.23E+4" rather than
        ''' SN's "1.23E+04". The Flex variants drop trailing mantissa zeros, so 20000 with Flex2
        ''' gives "2E+4".
        ''' </summary>
        Structure Scientific
            Public Const Place0 = "0E+0"
            Public Const Place1 = "0.0E+0"
            Public Const Place2 = "0.00E+0"
            Public Const Place3 = "0.000E+0"
            Public Const Place4 = "0.0000E+0"
            Public Const Flex0 = "0E+0"
            Public Const Flex1 = "0.#E+0"
            Public Const Flex2 = "0.##E+0"
            Public Const Flex3 = "0.###E+0"
            Public Const Flex4 = "0.####E+0"

        End Structure
    End Structure

    'Unit lists
    Public Structure UnitTypes
        ''' <summary>
        ''' These are the category strings passed as the first ClsUnit argument. UniformForce and
        ''' ThermalExpansion hold values containing a space ("Uniform Force", "Thermal Expansion"),
        ''' so code comparing categories must use these constants rather than the member names.
        ''' </summary>
        Public Const Length = "Length"
        Public Const Area = "Area"
        Public Const Volume = "Volume"
        Public Const MomOfInertia = "MomOfInertia"
        Public Const Stress = "Stress"
        Public Const None = "None"
        ''' <summary>
        ''' The square brackets only escape the VB keywords Integer, String and Boolean as member
        ''' names; the values are plain text.
        ''' </summary>
        Public Const [Integer] = "Integer"
        Public Const [String] = "String"
        Public Const [Boolean] = "Boolean"
        Public Const Temperature = "Temperature"
        Public Const Density = "Density"
        Public Const Unity = "Unity"
        Public Const WindArea = "WindArea"
        Public Const Viscosity = "Viscosity"
        Public Const WindPress = "WindPress"
        Public Const Velocity = "Velocity"
        Public Const Acceleration = "Acceleration"
        Public Const Force = "Force"
        Public Const UniformForce = "Uniform Force"
        Public Const Moment = "Moment"
        Public Const Weight = "Weight"
        Public Const Angular = "Angular"
        Public Const Scientific = "Scientific"
        Public Const Time = "Time"
        Public Const Dynamic = "Dynamic"
        Public Const Elevation = "Elevation"
        Public Const Result = "Result"
        Public Const ThermalExpansion = "Thermal Expansion"
        Public Const Percentage = "Percentage"
    End Structure

#Region "Unit Definitions"
    ''' <summary>
    ''' The list holds seven strings: the Name of each of the six Unit.Unity units, then
    ''' Unit.Result. It reads the names once at module initialisation, so later reassigning one of
    ''' those shared properties leaves the list unchanged.
    ''' </summary>
    Public UnityNames As New List(Of String) From {Unit.Unity.Places0.Name, Unit.Unity.Places3.Name, Unit.Unity.PlusOrMinus05.Name, Unit.Unity.PlusOrMinus10.Name, Unit.Unity.Scientific.Name, Unit.Unity.Difference.Name, Unit.Result.Name}

    ''' <summary>
    ''' Each member is a public read-write auto-implemented Shared property, created once by its New
    ''' initialiser. Assigning a different ClsUnit replaces it for every later reader. The factor
    ''' argument is the number of US units equal to one metric unit. For example, Length.In_mm
    ''' passes in_per_mm ≈ 0.03937 in per mm, and Moment.Kft_KNm passes ≈ 0.7376 kip·ft per kN·m.
    ''' </summary>
    Public Structure Unit
        'Misc
        Public Shared Property [String] As New ClsUnit(UnitTypes.String, "", "", 1.0, "", "", True)
        Public Shared Property [Boolean] As New ClsUnit(UnitTypes.Boolean, "", "", 1.0, "", "", True)
        Public Shared Property Temperature As New ClsUnit(UnitTypes.Temperature, "°F", "°C", 1.0, "0.00", "0.00", False)
        Public Shared Property [Integer] As New ClsUnit(UnitTypes.Integer, "", "", 1.0, "0", "0", True)

        'merged Unit classes
        Public Shared Property WindArea As New ClsUnit(UnitTypes.WindArea, Html.Superscript("ft", "2") + "/ft", Html.Superscript("m", "2") + "/m", ft_per_m, "#,##0.00", "#,##0.000", False)
        ''' <summary>
        ''' This is area per second, so the length factor is squared: ft_per_m² ≈ 10.764 ft²/s per
        ''' m²/s. Both sides use a two-digit exponent format.
        ''' </summary>
        Public Shared Property Viscosity As New ClsUnit(UnitTypes.Viscosity, String.Format("{0}/s", Html.Superscript("ft", "2")), String.Format("{0}/s", Html.Superscript("m", "2")), ft_per_m * ft_per_m, "0.00E+00", "0.00E+00", False)

        Public Shared Property Percentage As New ClsUnit(UnitTypes.Percentage, "%", "%", 1.0, "0.00", "0.00", True)
        Public Shared Property Result As New ClsUnit(UnitTypes.Result, "", "", 1.0, "", "", True)

        ''' <summary>
        ''' One Celsius degree spans 9/5 Fahrenheit degrees, so a per-degree ratio shrinks by 5/9.
        ''' As a result, 1 mm/mm/°C equals about 0.5556 in/in/°F.
        ''' </summary>
        Public Shared Property ThermalExpansion As New ClsUnit(UnitTypes.ThermalExpansion, "in/in/°F", "mm/mm/°C", 5.0 / 9.0, "0.00E+00", "0.00E+00", False)

        ''' <summary>
        ''' Within each group, the variants share one factor and differ only in their format
        ''' strings. The US and metric sides can show different decimals; for example, Ft_m_3places
        ''' gives feet three places and metres four.
        ''' </summary>
        Public Structure Length
            Public Shared Property In_mm As New ClsUnit(UnitTypes.Length, "in", "mm", in_per_mm, "#,##0.0000", "#,##0.0", False)
            Public Shared Property In_mm_7places As New ClsUnit(UnitTypes.Length, "in", "mm", in_per_mm, "#,##0.0000000", "#,##0.0000", False)
            ''' <summary>
            ''' "#,###.####" has no required integer digit, so 0.25 renders as ".25".
            ''' </summary>
            Public Shared Property In_mm_Flex As New ClsUnit(UnitTypes.Length, "in", "mm", in_per_mm, "#,###.####", "#,###.#", False)
            Public Shared Property Ft_m_0places As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0", "#,##0", False)
            Public Shared Property Ft_m_1place As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.0", "#,##0.0", False)
            Public Shared Property Ft_m_2places As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.00", "#,##0.00", False)
            Public Shared Property Ft_m_3places As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.000", "#,##0.0000", False)
            Public Shared Property Ft_m_4places As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.0000", "#,##0.0000", False)
            Public Shared Property Ft_m_5places As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.00000", "#,##0.00000", False)
            Public Shared Property Ft_m_Flex As New ClsUnit(UnitTypes.Length, "ft", "m", ft_per_m, "#,##0.0##", "#,##0.###", False)
            ''' <summary>
            ''' This factor is a literal, 0.62137 miles per km, rather than a value derived from the
            ''' constants above, and its metric label is written "Km".
            ''' </summary>
            Public Shared Property Mile_km_3places As New ClsUnit(UnitTypes.Length, "mile", "Km", 0.6213688756330196, "#,##0.000", "#,##0.0000", False)
        End Structure

        Public Structure Area
            ''' <summary>
            ''' Square factors: in_per_mm² ≈ 0.00155 in² per mm², in_per_cm² ≈ 0.155 in² per cm²,
            ''' and ft_per_m² ≈ 10.764 ft² per m².
            ''' </summary>
            Public Shared Property In_mm As New ClsUnit(UnitTypes.Area, Html.Superscript("in", "2"), Html.Superscript("mm", "2"), in_per_mm * in_per_mm, "#,##0.00", "#,##0.00", False)
            Public Shared Property In_Cm As New ClsUnit(UnitTypes.Area, Html.Superscript("in", "2"), Html.Superscript("cm", "2"), in_per_cm * in_per_cm, "#,##0.000", "#,##0.000", False)
            Public Shared Property Ft_m_0place As New ClsUnit(UnitTypes.Area, Html.Superscript("ft", "2"), Html.Superscript("m", "2"), ft_per_m * ft_per_m, "#,##00", "#,##0.0", False)
            Public Shared Property Ft_m_2place As New ClsUnit(UnitTypes.Area, Html.Superscript("ft", "2"), Html.Superscript("m", "2"), ft_per_m * ft_per_m, "#,##0.00", "#,##0.000", False)
            Public Shared Property Ft_m_2Flex As New ClsUnit(UnitTypes.Area, Html.Superscript("ft", "2"), Html.Superscript("m", "2"), ft_per_m * ft_per_m, "#,###.##", "#,###.###", False)
            Public Shared Property In_mm_2places As New ClsUnit(UnitTypes.Area, Html.Superscript("in", "2"), Html.Superscript("mm", "2"), in_per_mm * in_per_mm, "#,##0.00", "#,##0.00", False)
        End Structure
        Public Structure Volume
            ''' <summary>
            ''' Cubic factors: in_per_mm³ ≈ 6.1024e-5 in³ per mm³. Ft_m_2places instead uses the
            ''' literal 35.3143, which is ft_per_m cubed.
            ''' </summary>
            Public Shared Property In_mm As New ClsUnit(UnitTypes.Volume, Html.Superscript("in", "3"), Html.Superscript("mm", "3"), (in_per_mm * in_per_mm * in_per_mm), "#,##0.00", "#,##0.0", False)
            Public Shared Property In_Cm As New ClsUnit(UnitTypes.Volume, Html.Superscript("in", "3"), Html.Superscript("cm", "3"), (in_per_cm * in_per_cm * in_per_cm), "#,##0.00", "#,##0.0", False)
            Public Shared Property Ft_m_2places As New ClsUnit(UnitTypes.Volume, Html.Superscript("ft", "3"), Html.Superscript("m", "3"), (35.31431913846694), "#,##0.00", "#,##0.0", False)
            Public Shared Property In_mm_2places As New ClsUnit(UnitTypes.Volume, Html.Superscript("in", "3"), Html.Superscript("mm", "3"), (in_per_mm * in_per_mm * in_per_mm), "#,##0.00", "#,##0.0", False)
        End Structure
        Public Structure MomOfInertia
            ''' <summary>
            ''' These factors are fourth powers written as literals: (1/25.4)⁴ ≈ 2.4025e-6 for mm,
            ''' (1/2.54)⁴ ≈ 0.024025 for cm, and 3.28083⁴ ≈ 115.86 for m.
            ''' </summary>
            Public Shared Property In_mm As New ClsUnit(UnitTypes.MomOfInertia, Html.Superscript("in", "4"), Html.Superscript("mm", "4"), 2.40250961002883E-06, "#,##0.000", "#,##0.0", False)
            Public Shared Property In_Cm As New ClsUnit(UnitTypes.MomOfInertia, Html.Superscript("in", "4"), Html.Superscript("cm", "4"), 0.024025096100288294, "#,##0.000", "#,##0.000", False)
            Public Shared Property Ft_m_Sci As New ClsUnit(UnitTypes.MomOfInertia, Html.Superscript("ft", "4"), Html.Superscript("m", "4"), 115.86024697578729, "0.00E+00", "0.00E+00", False)
            Public Shared Property In_mm_2places As New ClsUnit(UnitTypes.MomOfInertia, Html.Superscript("in", "4"), Html.Superscript("mm", "4"), 2.40250961002883E-06, "#,##0.00", "#,##0.0", False)
        End Structure

        Public Structure Stress
            ''' <summary>
            ''' 0.14504 psi per kPa. An MPa is 1000 kPa, so Psi_MPa uses about 145.04. The ksi–MPa
            ''' units reuse 0.14504 because ksi is also 1000 times psi, so the scale cancels.
            ''' </summary>
            Public Shared Property Psi_KPa As New ClsUnit(UnitTypes.Stress, "psi", "KPa", 0.14503773773, "#,##0.0", "#,##0.0", False)
            Public Shared Property Psi_MPa As New ClsUnit(UnitTypes.Stress, "psi", "MPa", 145.0378911490627, "#,##0.0", "#,##0.0", False)
            Public Structure Ksi_Mpa
                Public Shared Property Places0 As New ClsUnit(UnitTypes.Stress, "ksi", "MPa", 0.14503773773, "#,##0", "#,##0", False)
                Public Shared Property Places1 As New ClsUnit(UnitTypes.Stress, "ksi", "MPa", 0.14503773773, "#,##0.0", "#,##0.0", False)
                Public Shared Property Places2 As New ClsUnit(UnitTypes.Stress, "ksi", "MPa", 0.14503773773, "#,##0.00", "#,##0.00", False)
                Public Shared Property Places3 As New ClsUnit(UnitTypes.Stress, "ksi", "MPa", 0.14503773773, "#,##0.000", "#,##0.0000", False)
                Public Shared Property Places4 As New ClsUnit(UnitTypes.Stress, "ksi", "MPa", 0.14503773773, "#,##0.0000", "#,##0.0000", False)
            End Structure
        End Structure
        Public Structure None
            ''' <summary>
            ''' These use factor 1 and empty labels. The Flex variants drop trailing zeros, so 1.5
            ''' gives "1.5" with Flex3 but "1.500" with Places3.
            ''' </summary>
            Public Shared Property Flex3 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.###", "0.###", True)
            Public Shared Property Flex4 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.####", "0.####", True)
            Public Shared Property Places0 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0", "0", True)
            Public Shared Property Places1 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.0", "0.0", True)
            Public Shared Property Places2 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.00", "0.00", True)
            Public Shared Property Places3 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.000", "0.000", True)
            Public Shared Property Places4 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.0000", "0.0000", True)
            Public Shared Property Places5 As New ClsUnit(UnitTypes.None, "", "", 1.0, "0.00000", "0.00000", True)
        End Structure
        Public Structure Density
            ''' <summary>
            ''' 2.20462 lb per kg divided by 35.314 ft³ per m³ gives ≈ 0.062429 lb/ft³ per kg/m³.
            ''' Tcf_tcm keeps the same mass unit on both sides, so only the volume changes:
            ''' 1/35.3147 ≈ 0.028317 t/ft³ per t/m³.
            ''' </summary>
            Public Shared Property Pcf_kcm_1place As New ClsUnit(UnitTypes.Density, Html.Superscript("lb/ft", "3"), Html.Superscript("Kg/m", "3"), 0.06242859729184745, "#,##0.0", "#,##0", False)
            Public Shared Property Pcf_kcm_4places As New ClsUnit(UnitTypes.Density, Html.Superscript("lb/ft", "3"), Html.Superscript("Kg/m", "3"), 0.06242859729184745, "#,##0.0000", "#,##0.000", False)
            Public Shared Property Tcf_tcm As New ClsUnit(UnitTypes.Density, Html.Superscript("t/ft", "3"), Html.Superscript("t/m", "3"), 0.028316846592000004, "#,##0.00", "#,##0.00", False)
        End Structure
        Public Structure WindPress
            ''' <summary>
            ''' About 20.8855 psf equals one kPa. Pa is a thousand times smaller, so Psf_Pa uses ≈
            ''' 0.0208855.
            ''' </summary>
            Public Shared Property Psf_KPa As New ClsUnit(UnitTypes.WindPress, "psf", "kPa", 20.885531908422006, "#,##0.00", "#,##0.000", False)
            Public Shared Property Psf_Pa As New ClsUnit(UnitTypes.WindPress, "psf", "Pa", 0.020885531908422007, "#,##0.00", "#,##0.000", False)
        End Structure
        Public Structure Velocity
            ''' <summary>
            ''' 1/0.44704 ≈ 2.23694 mph per m/s, and Mph_Kph uses 0.62137 mph per kph. RadPerSec has
            ''' the same label on both sides with factor 1, so values pass through unscaled.
            ''' </summary>
            Public Shared Property Mph_mPers As New ClsUnit(UnitTypes.Velocity, "mph", "m/s", 1.0 / 0.44704, "#,##0.0", "#,##0.00", False)
            Public Shared Property Mph_Kph As New ClsUnit(UnitTypes.Velocity, "mph", "kph", 0.6213727366498067, "#,##0.0", "#,##0.0", False)
            Public Shared Property FtPers_mPers As New ClsUnit(UnitTypes.Velocity, "ft/s", "m/s", PublicUnits.ft_per_m, "#,##0.0", "#,##0.00", False)
            Public Shared Property RadPerSec As New ClsUnit(UnitTypes.Velocity, "rad/sec", "rad/sec", 1.0, "0.000", "0.000", True)
        End Structure
        Public Structure Force
            ''' <summary>
            ''' All three share lb_per_N ≈ 0.2248 because the kip/kN pair scales both sides by 1000.
            ''' Lb_N shows whole numbers with grouping and no decimals.
            ''' </summary>
            Public Shared Property Lb_N As New ClsUnit(UnitTypes.Force, "lb", "N", PublicUnits.lb_per_N, "#,###,##0.", "#,###,##0.", False)
            Public Shared Property Kip_KN As New ClsUnit(UnitTypes.Force, "Kip", "KN", PublicUnits.lb_per_N, "#,##0.00", "#,##0.00", False)
            Public Shared Property Kip_KN3 As New ClsUnit(UnitTypes.Force, "Kip", "KN", PublicUnits.lb_per_N, "#,##0.000", "#,##0.000", False)
        End Structure
        Public Structure UniformForce
            ''' <summary>
            ''' Lb_ft divides force by length: 0.2248 / 3.2808 ≈ 0.06852 lb/ft per N/m. Kip_in and
            ''' Lb_in share 5.7101 (0.2248 lb over 0.03937 in), because both force and length units
            ''' scale by 1000 together.
            ''' </summary>
            Public Shared Property Lb_ft As New ClsUnit(UnitTypes.UniformForce, "lb/ft", "N/m", PublicUnits.lb_per_N / PublicUnits.ft_per_m, "#,###,##0.00", "#,###,##0.0", False)
            Public Shared Property Kip_in As New ClsUnit(UnitTypes.UniformForce, "kip/in", "KN/mm", 5.710136391328686, "#,##0.000", "#,##0.000", False)
            Public Shared Property Lb_in As New ClsUnit(UnitTypes.UniformForce, "lb/in", "N/mm", 5.710136391328686, "#,##0.00", "#,##0.00", False)
        End Structure
        Public Structure Moment
            ''' <summary>
            ''' Force times length gives 0.2248 × 3.2808 ≈ 0.73756 lb·ft per N·m, and Kft_KNm
            ''' repeats this value as a literal. The inch–centimetre moments use 0.2248 × 0.3937 ≈
            ''' 0.088507. In LbInPerIn_Nmperm the lengths cancel on both sides, leaving plain
            ''' lb_per_N.
            ''' </summary>
            Public Shared Property Lbft_Nm As New ClsUnit(UnitTypes.Moment, "lb•ft", "N•m", PublicUnits.lb_per_N * PublicUnits.ft_per_m, "#,##0.00", "#,##0.00", False)
            Public Shared Property Lbft_Nm_Places0 As New ClsUnit(UnitTypes.Moment, "lb•ft", "N•m", PublicUnits.lb_per_N * PublicUnits.ft_per_m, "#,##0", "#,##0", False)
            Public Shared Property Kft_KNm As New ClsUnit(UnitTypes.Moment, "k•ft", "KN•m", 0.7375583391906492, "#,##0.00", "#,##0.00", False)
            Public Shared Property KIn_KNcm As New ClsUnit(UnitTypes.Moment, "K•in", "KN•cm", 0.08850729108017678, "#,##0.00", "#,##0.00", False)
            Public Shared Property LbIn_Ncm As New ClsUnit(UnitTypes.Moment, "lb•in", "N•cm", 0.08850729108017678, "#,##0.00", "#,##0.00", False)
            Public Shared Property LbInPerIn_Nmperm As New ClsUnit(UnitTypes.Moment, "lb•in/in", "N•m/m", PublicUnits.lb_per_N, "#,##0.00", "#,##0.00", False)
        End Structure
        Public Structure Scientific
            ''' <summary>
            ''' Places1 reuses Formats.Scientific.Place1, which has a one-digit exponent, while
            ''' Places2 and Places3 spell out two-digit exponents. So 12345 gives "1.2E+4" with
            ''' Places1 but "1.23E+04" with Places2.
            ''' </summary>
            Public Shared Property Places1 As New ClsUnit(UnitTypes.Scientific, "", "", 1.0, Formats.Scientific.Place1, Formats.Scientific.Place1, True)
            Public Shared Property Places2 As New ClsUnit(UnitTypes.Scientific, "", "", 1.0, "0.00E+00", "0.00E+00", True)
            Public Shared Property Places3 As New ClsUnit(UnitTypes.Scientific, "", "", 1.0, "0.000E+00", "0.000E+00", True)
        End Structure

        Public Structure Time
            ''' <summary>
            ''' Each of these has the same label on both sides and factor 1.0, so values are not
            ''' scaled.
            ''' </summary>
            Public Shared Property Years As New ClsUnit(UnitTypes.Time, "Years", "Years", 1.0, "0.0", "0.0", True)
            Public Shared Property Seconds As New ClsUnit(UnitTypes.Time, "Sec", "Sec", 1.0, "0.000", "0.000", True)
        End Structure

        Public Structure Dynamic
            ''' <summary>
            ''' "0.0##" shows at least one and at most three decimals, so 2 gives "2.0" and 0.12345
            ''' gives "0.123".
            ''' </summary>
            Public Shared Property Period As New ClsUnit(UnitTypes.Dynamic, "s", "s", 1.0, "0.0##", "0.0##", True)
            Public Shared Property Hz As New ClsUnit(UnitTypes.Dynamic, "Hz", "Hz", 1.0, "0.000", "0.000", True)
            Public Shared Property Mode As New ClsUnit(UnitTypes.Dynamic, "Normalized", "Normalized", 1.0, "0.000", "0.000", True)
        End Structure

        Public Structure Elevation
            ''' <summary>
            ''' These use the same ft/m factor as Length, but the object initialiser sets
            ''' UseReferenceElevation to True after the constructor runs. They are the only units in
            ''' this module with that property set.
            ''' </summary>
            Public Shared Property Flex3 As New ClsUnit(UnitTypes.Elevation, "ft", "m", ft_per_m, "#,##0.0##", "#,##0.0##", False) With {.UseReferenceElevation = True}
            Public Shared Property Places2 As New ClsUnit(UnitTypes.Elevation, "ft", "m", ft_per_m, Formats.Places.Place2, Formats.Places.Place2, False) With {.UseReferenceElevation = True}
            Public Shared Property Places3 As New ClsUnit(UnitTypes.Elevation, "ft", "m", ft_per_m, Formats.Places.Place3, Formats.Places.Place3, False) With {.UseReferenceElevation = True}
        End Structure

        Structure Unity
            ''' <summary>
            ''' The first argument here is a literal such as "Unity.Places0" rather than a UnitTypes
            ''' constant. "#0" renders like "0", with one required integer digit. Difference is the
            ''' only member with real labels, the in_per_mm factor and a False flag.
            ''' </summary>
            Public Shared Property Places0 As New ClsUnit("Unity.Places0", "", "", 1.0, "#0", "#0", True)
            Public Shared Property Places3 As New ClsUnit("Unity.Places3", "", "", 1.0, "#0.000", "#0.000", True)
            Public Shared Property PlusOrMinus05 As New ClsUnit("Unity.PlusOrMinus05", "", "", 1.0, "#0.000", "#0.000", True)
            Public Shared Property PlusOrMinus10 As New ClsUnit("Unity.PlusOrMinus10", "", "", 1.0, "#0.000", "#0.000", True)
            Public Shared Property Scientific As New ClsUnit("Unity.Scientific", "", "", 1.0, "0.00E+00", "0.00E+00", True)
            Public Shared Property Difference As New ClsUnit("Unity.Difference", "in", "mm", in_per_mm, "#,##0.0000", "#,##0.0", False)
        End Structure

        Public Structure Acceleration
            ''' <summary>
            ''' Per-second-squared cancels on both sides, so the factor is ft_per_m. Gs uses the
            ''' same label with factor 1.0.
            ''' </summary>
            Public Shared Property FtPerS2_mPerS2 As New ClsUnit(UnitTypes.Acceleration, Html.Superscript("ft/s", "2"), Html.Superscript("m/s", "2"), ft_per_m, "#,##0.0", "#,##0.00", False)
            Public Shared Property Gs As New ClsUnit(UnitTypes.Acceleration, "g's", "g's", 1.0, "#,##0.00", "#,##0.00", False)
        End Structure

        Public Structure Weight
            ''' <summary>
            ''' 2.20462 / 3.28083 ≈ 0.67197 lb/ft per kg/m. Dividing by the area factor instead,
            ''' 2.20462 / 10.7639 ≈ 0.20482 lb/ft² per kg/m².
            ''' </summary>
            Public Shared Property LbPerFt_KgPerm As New ClsUnit(UnitTypes.Weight, "lb/ft", "kg/m", 0.6719703806199999, Formats.Places.Place2, Formats.Places.Place2, False)
            Public Shared Property LbPerFt2_KgPerm2 As New ClsUnit(UnitTypes.Weight, Html.Superscript("lb/ft", "2"), Html.Superscript("kg/m", "2"), 0.20481724398335663, "0.00", "0.00", False)
            Public Structure Lb_Kg
                ''' <summary>
                ''' Both variants use lb_per_kg = 2.20462. Places0 shows no decimals on the US side
                ''' but one decimal on the kg side.
                ''' </summary>
                Public Shared Property Places0 As New ClsUnit(UnitTypes.Weight, "lb", "kg", lb_per_kg, "#,##0.", "#,##0.0", False)
                Public Shared Property Places2 As New ClsUnit(UnitTypes.Weight, "lb", "kg", lb_per_kg, "#,##0.00", "#,##0.00", False)
            End Structure
        End Structure

        Public Structure Angular
            ''' <summary>
            ''' Every angular unit uses factor 1.0 and the same label on both sides, so only the
            ''' display differs. "0.000#" shows three or four decimals, and Pitch is labelled ":12".
            ''' </summary>
            Public Shared Property Radians As New ClsUnit(UnitTypes.Angular, "rads", "rads", 1.0, "0.000#", "0.000#", False)
            Public Shared Property Pitch As New ClsUnit(UnitTypes.Angular, ":12", ":12", 1.0, "0.0#", "0.0#", False)
            Public Structure Degrees
                Public Shared Property Flex2 As New ClsUnit(UnitTypes.Angular, "°", "°", 1.0, "0.##", "0.##", False)
                Public Shared Property Places3 As New ClsUnit(UnitTypes.Angular, "°", "°", 1.0, "0.0##", "0.0##", False)
                Public Shared Property Places2 As New ClsUnit(UnitTypes.Angular, "°", "°", 1.0, "0.0#", "0.0#", False)
                Public Shared Property Places0 As New ClsUnit(UnitTypes.Angular, "°", "°", 1.0, "0", "0", False)
            End Structure
        End Structure
    End Structure
#End Region
End Module
