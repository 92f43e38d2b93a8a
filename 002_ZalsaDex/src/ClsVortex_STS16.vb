' Runs the ASME STS-1-2016 vortex-shedding check for a stack, along with the related ovalling
' stiffening-ring check, and writes report output for each. The constructor binds every displayed
' entry either to a lambda or, by name, to a cached "…Value" property. Those values build a chain:
' S and Alpha feed C1 and Vc; the φ² integrals feed Cm and R; Mr and Bs feed A1, A2 and Am; Am
' then feeds Gh/Gs, Ah/Ass and the equivalent loads. Most cached values treat zero or Nothing as
' "not yet computed", so Initialize must run after any change to damping, range elevations or
' arrangement. Analysis → VortexAnalysis loops over stack arrangements. Each arrangement runs
' either VortexConstantDia directly, or VortexVariableDia over every FindElevationPairs range and
' then VortexConstantDia on the worst range.
Imports ZalsaDex.General
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Results

<Serializable()>
Public Class ClsVortex_STS16
    Inherits VortexBase
    Implements IVortexStandard
    ''' <summary>
    ''' TT_const and TT_AvgPhi keep the tooltip text built in the constructor. VzcrParam keeps the
    ''' subscripted symbol so the Vzcr and Vupr descriptions use the same text.
    ''' </summary>
    Private TT_const, TT_AvgPhi, VzcrParam As String
#Region " Properties "

    Public Overridable Property Title As String
    Public Overridable Property TitleUI As UIEntry

    Protected Overrides ReadOnly Property ArrangementToolTip As String
        Get
            ' The three names in this tooltip are the same literal strings tested by the Select
            ' Case blocks in Validate, S and Alpha. Renaming one here without changing those would
            ' not change the logic.
            Return MultiLine({"Single = A single Stack without any other tall structures within 15 Diameters",
                              "Group  = 2 or more identical stacks with <= 15 Diameter center to center spacing",
                              "Custom = Custom Group (Enter a Custom Strouhal number based upon experience and/or testing"})
        End Get
    End Property

    Public Overrides Property SpacingUI As UIEntry

    ''' <summary>
    ''' Used directly as a condition throughout the class. When true, every "IsVariable() And Not
    ''' Const_Dia" test takes the constant-diameter branch, so Dm, Zcr, R and the integrals all use
    ''' the whole-stack formulas.
    ''' </summary>
    Public Property Const_Dia() As Units.Boolean
    ''' <summary>
    ''' When true, the load loop uses the average of an element's mode shape and the next one's. The
    ''' same flag is passed to DynMode.Me, DynMode.Mred and the mass calculations in
    ''' Optimize_Damping.
    ''' </summary>
    Public Property UseAvgPhi() As Units.Boolean
    ''' <summary>
    ''' Only read in VortexConstantDia. When True, it stops the early return taken for Vc &gt;
    ''' 1.2•Vzcr, so the full load calculation still runs.
    ''' </summary>
    Public Property IsDampPadEstimate As Boolean

    Private _Cycles_Override As Double
    ''' <summary>
    ''' A value of zero means "compute automatically": GetNCycles only uses this value when it is
    ''' greater than zero.
    ''' </summary>
    Public Property Cycles_Override() As Double
        Get
            Return _Cycles_Override
        End Get
        Set(Value As Double)
            _Cycles_Override = Value
            ' Re-validates on each assignment; Validate returns at once while DisableValidation is
            ' set.
            Validate()
        End Set
    End Property
    Public Property Cycles_OverrideUI As UIEntry

    Public Property FileIOHeader As String
#End Region

#Region " IEntries "

    ''' <summary>
    ''' The fixed set of entries exposed through the base class. Visibility is governed by each
    ''' entry's own rules, such as SpacingUI showing only for "Group".
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, ArrangementUI, SpacingUI, Custom_SUI, Const_Dia, UseAvgPhi, Cycles_OverrideUI, NumOfModes_VortexUI, ShowAllCases, Disable_Vortex}
        End Get
    End Property

    ''' <summary>
    ''' DisableValidation is raised before the property-change notifications go out. Any Validate
    ''' call they trigger then returns immediately instead of recursing, and the flag is lowered
    ''' only after all notifications are sent.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return

        DisableValidation = True
        ' Errors and warnings are cleared first, so only the conditions found in this pass remain
        ' attached to the entries.
        ClearErrorsAll()

        If Const_Dia Then Const_Dia.AddWarning($"{Header}: Constant diameter method should only be used when confident that it is more appropriate than the variable diameter criteria.")
        If Not UseAvgPhi Then UseAvgPhi.AddWarning($"{Header}: Using the average phi is typically the most accurate approach.")

        ' The number of vortex modes must be at least 2.
        ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, ">=", 2, Unit.None.Places0, Header, "", True, True, 0.01)
        If Disable_Vortex Then Disable_Vortex.AddWarning($"{Header}: The vortex shedding should only be disabled in special circumstances because it can be a dangerous omission.")

        ' Spacing must be positive for both Group and Custom. Custom also checks Custom_S against
        ' two pairs of bounds, 0.05–1 and 0.12–0.2.
        Select Case Arrangement
            Case "Group"
                ValueMeets("Spacing", Spacing, ">", 0, Unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
            Case "Custom"
                ValueMeets("Spacing", Spacing, ">", 0, Unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
                AcceptableRange("Custom_S", Custom_S, 0.05, 1, 0.12, 0.2, Unit.None.Places3, Header, ">=", "<=", ">=", "<=")
        End Select

        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False
    End Sub
#End Region

#Region " Parameters "

    Public Property DynModeCol As ClsDynMode_Collection

    ''' <summary>
    ''' Built fresh on every read from the current DynMode, so it always reflects the mode now
    ''' assigned. Because of this it is never cleared by Initialize.
    ''' </summary>
    Public ReadOnly Property Frequency As Parameter
        Get
            Return New Parameter("f", "Frequency for Mode # " + DynMode.ModeNum.ToString,
                                 DynMode.Frequency, Unit.Dynamic.Hz)
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go straight to DynMode.Bs. After a write, every cached value built from
    ''' damping (Mr•Bs, A1, A2, Am and so on) stays stale until Initialize runs.
    ''' </summary>
    Public Property Bs As Parameter
        Get
            Return New Parameter(Subscript("β", "s"), "Structural Damping",
                   DynMode.Bs, Unit.None.Places4)
        End Get
        Set(Being_Set As Parameter)
            DynMode.Bs = Being_Set
        End Set
    End Property

    ''' <summary>
    ''' ElevationTop and ElevationBottom bound the range under test for a variable stack; their
    ''' UnAdjusted feet values are overwritten before each range is evaluated. ElevationZero and
    ''' ElevationH bound the full-height integral used as the Cm and R denominator.
    ''' </summary>
    Public Property ElevationTop As Units.Elevation
    Public Property ElevationBottom As Units.Elevation
    Public Property ElevationZero As Units.Elevation
    Public Property ElevationH As Units.Elevation

    ''' <summary>
    ''' Builds a new elevation entry on each call, defaulting to the given feet. Zcr calls this and
    ''' Z2Elev only to embed their text in its description.
    ''' </summary>
    Public Function Z1Elev(Optional _z1Feet As Double = 0.0) As Units.Elevation
        Dim _z1 As New Units.Elevation(Me, Subscript("z", "2"), "Start of Range",,, NameOf(Z1Elev)) With {
            .SetDefaultValue = Units.Elevation.From.Feet(_z1Feet),
            .SetDefaultFeetMeters = True
        }

        Return _z1
    End Function

    Public Function Z2Elev(Optional _z2feet As Double = 0.0) As Units.Elevation
        Dim _z2 As New Units.Elevation(Me, Subscript("z", "2"), "Start of Range",,, NameOf(Z2Elev)) With {
            .SetDefaultValue = Units.Elevation.From.Feet(_z2feet),
            .SetDefaultFeetMeters = True
        }

        Return _z2
    End Function

    ''' <summary>
    ''' Wraps a plain number as a report parameter labelled "Elevation of" plus the given name,
    ''' using the flexible elevation unit.
    ''' </summary>
    Protected Function ZParam(ParamName As String, ParamValue As Double) As Parameter
        Return New Parameter(ParamName, "Elevation of " + ParamName, ParamValue, Unit.Elevation.Flex3)
    End Function

    Private _Dm As Parameter
    ''' <summary>
    ''' Cached in _Dm until Initialize clears it. For a variable stack without the constant-diameter
    ''' override, it averages WindOD over the current ElevationTop..ElevationBottom range. This
    ''' means the range must be set before the first read after Initialize. Otherwise it falls back
    ''' to the top-third average.
    ''' </summary>
    Public ReadOnly Property Dm As Parameter
        Get
            If _Dm IsNot Nothing Then
                Return _Dm
            End If

            If IsVariable() And Not Const_Dia AndAlso Riser IsNot Nothing Then
                _Dm = New Parameter("D", "Average Diameter", RisElems.AvgODRange(ElevationTop.UnAdjusted.Feet, ElevationBottom.UnAdjusted.Feet, "WindOD"), Unit.Length.Ft_m_3places)
            Else
                _Dm = DmTopThird()
            End If

            Return _Dm
        End Get
    End Property

    ''' <summary>
    ''' Averages WindOD from full height down to two thirds of it; for example, from 90 ft down to
    ''' 60 ft. If Riser or its element list is Nothing, the null-conditional chain yields Nothing
    ''' and the If falls back to 0.0.
    ''' </summary>
    Protected Function DmTopThird() As Parameter
        Return New Parameter("D", "Average OD Of top 1/3 Of Stack", If(Riser?.RisElems?.AvgODRange(StackHtGlobal, (2 * StackHtGlobal / 3), "WindOD"), 0.0),
                   Unit.Length.Ft_m_3places)
    End Function

    ''' <summary>
    ''' The Scruton number is 4π•Me•Bs/(ρ•D²), with ρ from the damping criteria. For example,
    ''' Me=100, Bs=0.002, ρ=0.00238 and D=5 give 2.513/0.0595 ≈ 42.2.
    ''' </summary>
    Public Function Calc_Sc() As Parameter
        Dim value As Double = 4 * Math.PI * DynMode.Me(True) * Bs / (GlobalValretroStack.StackSys.DampCriteria.Air_Dens * Dm ^ 2)
        Return New Parameter(Subscript("S", "c"), $"Scruton: 4•π•{DynMode.Me(True)}•{Bs}/(ρ•{Dm.Superscript("2")})",
                             value, Unit.None.Places4)
    End Function

#Region "Wind"

    ''' <summary>
    ''' Assigned by Analysis. V, I, Vr, Vzcr and Vupr all test it for Nothing and return 0 (or 1 for
    ''' I) until it is set.
    ''' </summary>
    Public Property Wind As IStackWindASCE
#End Region

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Order matters here: entries are created first because later descriptions interpolate earlier
    ''' entries. Defaults writes to entries such as Const_Dia and UseAvgPhi, so it must come after
    ''' they exist. DisableValidation is lowered last.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Title = "Standard: ASME STS-1-2016"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, Unit.String, Title, "ASME STS-1-2016 'Steel Stack Design'", NameOf(TitleUI)) With {.Description = Title}

        ' Shown only when the arrangement is "Group".
        SpacingUI = New UIEntry(Me, NameOf(Spacing), PublicConst.UITypes.DoubleU, Unit.Length.Ft_m_3places, "A", SpacingToolTip, NameOf(SpacingUI)) With {
            .Description = SpacingDesc,
            .SetVisibility = Function(x As ClsVortex_STS16) x.Arrangement = "Group"
        }

        TT_const = MultiLine({"By default, the software will check the stack to see if it is considered",
                              "a constant or variable diameter stack (per STS) and it follows the",
                              "appropriate criteria.  The variable diameter criteria can be somewhat",
                              "complicated, and so by checking this box the software will use the",
                              "constant diameter criteria.  It is not recommended that this be done",
                              "unless the user is experienced in vortex shedding analysis."})

        Const_Dia = New Units.Boolean(Me, Subscript("D", "const"), "Force the analysis to use Constant Diameter Equations.", TT_const, NameOf(Const_Dia))

        TT_AvgPhi = MultiLine({"ValretroStack v5295 and earlier used the maximum mode shape for each",
                               "element, and the new ValretroStack uses the average mode shape for each",
                               "element.  Selecting this option reverts back to the old method where",
                               "the maximum mode shape for each element is used.  This is useful when",
                               "trying to match results from an old analysis performed using v5295 or",
                               "earlier of MValretroStack."})

        UseAvgPhi = New Units.Boolean(Me, Subscript("Φ", "avg"), "Use the Average Mode Shape for each element", TT_AvgPhi, NameOf(UseAvgPhi))
        IsDampPadEstimate = False

        Cycles_OverrideUI = New UIEntry(Me, NameOf(Cycles_Override), PublicConst.UITypes.Integer, Unit.Integer, Subscript("N", "cycles"), "Manually enter the number of cycles to be considered for the fatigue.  Enter zero to have the number of cycles calculated automatically using the STS equation in Appendix E-3.3", NameOf(Cycles_OverrideUI)) With {
            .Description = "Override Number of Cycles (0 to calculate automatically)"
        }

        DynModeCol = New ClsDynMode_Collection
        ' Initial range defaults come from StackHtGlobal at construction time: the full height and
        ' two thirds of it, e.g. 90 ft and 60 ft. Each analysis later overwrites them.
        ElevationTop = New Units.Elevation(Me, Subscript("z", "2"), "Top of Range",,, NameOf(ElevationTop)) With {
            .SetDefaultValue = Units.Elevation.From.Feet(StackHtGlobal)
        }

        ElevationBottom = New Units.Elevation(Me, Subscript("z", "1"), "Bottom of Range",,, NameOf(ElevationBottom)) With {
            .SetDefaultValue = Units.Elevation.From.Feet(2 * StackHtGlobal / 3)
        }

        ElevationZero = New Units.Elevation(Me, "0", "Bottom of Range",,, NameOf(ElevationZero))

        ' Evaluated through the lambda on every read, so it follows the current stack height
        ' rather than a stored number.
        ElevationH = New Units.Elevation(Me, "H", "Top of Range",,, NameOf(ElevationH)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) x.StackHt() * 12
        }

        ' The wind speed in mph times 22/15 gives ft/s; for example, 100 mph becomes 146.67 ft/s.
        V = New Units.Velocity(Me, "V", "Design Wind Speed",,, NameOf(V)) With {
            .SetDefaultMPH_MeterPerSec = True,
            .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind Is Nothing, 0, x.Wind.Vparam.Value * 22 / 15)
        }

        ' Without a wind object the importance factor is 1, so Vr then equals V.
        I = New Units.Dimensionless(Me, "I", "Importance Factor",,, NameOf(I)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind Is Nothing, 1, x.Wind.ImportanceFactor.Value),
            .SetDefaultPlaces2 = True
        }

        Vr = New Units.Velocity(Me, Subscript("V", "r"), $"Ref Velocity: {V}•{I.SquareRoot}",,, NameOf(Vr)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind Is Nothing, 0, x.V.fps * x.I.Value ^ 0.5),
            .SetDefaultMPH_MeterPerSec = True
        }

        VzcrParam = Subscript("V", "zcr")
        ' A power-law mean speed at Zcr, referenced to 33 ft. For example, with Bmean=0.65,
        ' Amean=0.1538, Zcr=75 and Vr=157.3: (75/33)^0.1538 ≈ 1.135, so Vzcr ≈ 0.65×1.135×157.3 ≈
        ' 116 ft/s.
        Vzcr = New Units.Velocity(Me, VzcrParam, $"Mean Velocity @ {VzcrParam}",,, NameOf(Vzcr)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind Is Nothing, 0, x.Wind.Bmean.Value * (x.Zcr.Value / 33) ^ x.Wind.Amean.Value * x.Vr.fps),
            .SetDefaultMPH_MeterPerSec = True
        }

        ' 1.2•Vzcr is the same threshold the analysis routines compare Vc against before deciding
        ' to skip vortex loads.
        Vupr = New Units.Velocity(Me, Subscript("V", "upr"), $"Upper Limit where Vortex Shedding can be ignored: 1.2•{VzcrParam}",,, NameOf(Vupr)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) If(x.Wind Is Nothing, 0, 1.2 * x.Vzcr.fps),
            .SetDefaultMPH_MeterPerSec = True
        }

        ' Vc = f•D/S. For example, f=1 Hz, D=5 ft and S=0.2 give 25 ft/s.
        Vc = New Units.Velocity(Me, Subscript("V", "c"), $"Critical Wind Speed: {Frequency}•{Dm}/{S}",,, NameOf(Vc)) With {
            .SetDefaultMPH_MeterPerSec = True,
            .BaseOverrideGet = Function(x As ClsVortex_STS16) x.Frequency.Value * x.Dm.Value / x.S.Value
        }

        ' The description switches between the single-stack text and the α/(5S)² form to match the
        ' branch C1Value takes.
        C1 = New Units.Dimensionless(Me, Subscript("C", "1"), "Constant",,, NameOf(C1)) With {
            .BaseOverride = NameOf(C1Value),
            .SetDescription = Function(x As ClsVortex_STS16) If(x.Arrangement = "Single",
                                             "Constant grouped/isolated stacks",
                                     $"Constant for grouped/isolated stacks: 0.12•{Alpha}/(5•{S})" + Superscript("", "2")),
            .SetDefaultFlex3 = True
        }

        C2 = New Units.Dimensionless(Me, Subscript("C", "2"), "Constant: 0.6•R",,, NameOf(C2)) With {.BaseOverride = NameOf(C2Value), .SetDefaultFlex3 = True}

        ' H is read-only, so it is assigned through its backing field; _Phi_zm, _CmNum, _CmDen,
        ' _Cm and _R are set the same way.
        _H = New Units.Length(Me, "H", "Stack Height",,, NameOf(H)) With {
            .BaseOverrideGet = Function(x As ClsVortex_STS16) x.StackHt() * 12,
            .SetDefaultFeetMeters = True
        }

        Lambda = New Units.Dimensionless(Me, "λ", $"Aspect Ratio: {H}/{Dm}",,, NameOf(Lambda)) With {.BaseOverride = NameOf(LambdaValue), .SetDefaultFlex3 = True}

        ' Fixed at 1.0, so Cm uses a maximum mode-shape value of one.
        _Phi_zm = New Units.Dimensionless(Me, "φ(zm)", "Maximum value of φ(z)",,, NameOf(Phi_zm)) With {.BaseOverrideGet = Function(x As ClsVortex_STS16) 1.0, .SetDefaultFlex3 = True}

        _CmNum = New Units.Dimensionless(Me, Subscript("C", "mN"), $"(1/{H})*{Integral_Numerator.Description}",,, NameOf(CmNum)) With {.BaseOverride = NameOf(CmNumValue), .SetDefaultPlaces4 = True}
        _CmDen = New Units.Dimensionless(Me, Subscript("C", "mD"), $"(1/{H})*{Integral_Denominator.Description}",,, NameOf(CmDen)) With {.BaseOverride = NameOf(CmDenValue), .SetDefaultPlaces4 = True}
        _Cm = New Units.Dimensionless(Me, Subscript("C", "m"), $"Mode Shape: {Phi_zm}•({CmNum.SquareRoot}/{CmDen})",,, NameOf(Cm)) With {.BaseOverride = NameOf(CmValue), .SetDefaultFlex3 = True}

        ' The parameter name comes from a lambda. The description shows the integral ratio only
        ' when IsVariable is true and Const_Dia is false, matching RValue's branches.
        _R = New Units.Dimensionless(Me, "R", "",,, NameOf(R)) With {.BaseOverride = NameOf(RValue), .SetParameter = Function(x As ClsVortex_STS16) NameOf(R), .SetDefaultFlex3 = True,
                                                    .SetDescription = Function(x As ClsVortex_STS16) If(IsVariable()?.Value AndAlso Not Const_Dia?.Value,
                                                                                     $"{Integral_Numerator.Description} / {Integral_Denominator.Description}",
                                                                                     "Constant Diameter Stack")
        }

        A1 = New Units.Dimensionless(Me, Subscript("A", "1"), $"Constant:  {C1}•{Cm}/[{Mr}•({Bs}•{Lambda})" + Superscript("", "0.5") + "]",,, NameOf(A1)) With {.BaseOverride = NameOf(A1Value), .SetDefaultFlex5 = True}

        A2 = New Units.Dimensionless(Me, Subscript("A", "2"), "",,, NameOf(A2)) With {.BaseOverride = NameOf(A2Value), .SetDefaultFlex5 = True,
                                                 .SetDescription = Function(x As ClsVortex_STS16) $"Constant:  {x.C2}/({x.Mr}•{x.Bs})"}

        AmNum = New Units.Dimensionless(Me, Subscript("A", "mN"),
                                        $"-(1-{A2})" + Squared("") + $"+[(1-{A2.Squared})+16•{A1.Squared}•{A2}]" + Superscript("", "0.5"),,, NameOf(AmNum)
        ) With {.BaseOverride = NameOf(AmNumValue), .SetDefaultScientific3 = True}

        AmDen = New Units.Dimensionless(Me, Subscript("A", "mD"), $"8•{A2}",,, NameOf(AmDen)) With {.BaseOverride = NameOf(AmDenValue), .SetDefaultPlaces4 = True}

        Am = New Units.Length(Me, Subscript("A", "m"), $"RMS Disp: {Dm}•({AmNum.Parameter.SquareRoot}/{AmDen.Parameter}){Subscript(Ref.Eqn + "E-3.2")}",,, NameOf(Am)) With {.BaseOverride = NameOf(AmInch), .SetDefaultFeetMeters = True}

        MrBs = New Units.Dimensionless(Me, Subscript("m", "r") + Subscript("β", "s"), $"Calculated Parameter: {Subscript("m", "r")}•{Subscript("β", "s")}",,, NameOf(MrBs)) With {.BaseOverride = NameOf(MrBsValue), .SetDefaultFlex3 = True}

        ' These are the 0.8•R and 0.4•R bands that Mr•Bs is compared against in GhValue and
        ' GsValue. They are recomputed from RValue on every read.
        R8 = New Units.Dimensionless(Me, "0.8•R", $"{MrBs} Upper Limit",,, NameOf(R8)) With {.BaseOverrideGet = Function(x As ClsVortex_STS16) 0.8 * x.RValue, .SetDefaultFlex3 = True}
        R4 = New Units.Dimensionless(Me, "0.4•R", $"{MrBs} Lower Limit",,, NameOf(R4)) With {.BaseOverrideGet = Function(x As ClsVortex_STS16) 0.4 * x.RValue, .SetDefaultFlex3 = True}

        ' The descriptions mirror GhValue and GsValue: for each, one fixed value at or above 0.8R,
        ' another at or below 0.4R, and interpolation in between.
        Gh = New Units.Dimensionless(Me, Subscript("G", "h"), "",,, NameOf(Gh)) With {.SetDefaultFlex3 = True, .BaseOverride = NameOf(GhValue),
                                                                    .SetDescription = Function(x As ClsVortex_STS16) If(x.MrBsValue >= x.R8.Value, $"{x.MrBs}≥{x.R8}: 4",
                                                                                             If(x.MrBsValue <= x.R4.Value, $"{x.MrBs}≤{x.R4}: 1.6",
                                                                                                $"{x.R8}>{x.MrBs}>{x.R4}: Interpolate"))
        }

        Gs = New Units.Dimensionless(Me, Subscript("G", "s"), "",,, NameOf(Gs)) With {.SetDefaultFlex3 = True, .BaseOverride = NameOf(GsValue),
                                                                    .SetDescription = Function(x As ClsVortex_STS16) If(x.MrBsValue >= x.R8.Value, $"{x.MrBs}≥{x.R8}: 2",
                                                                                             If(x.MrBsValue <= x.R4.Value, $"{x.MrBs}≤{x.R4}: 1.5",
                                                                                                $"{x.R8}>{x.MrBs}>{x.R4}: Interpolate"))
        }

        Ah = New Units.Length(Me, Subscript("a", "h"), $"Max Static Amplitude: {Gh}•{Am}",,, NameOf(Ah)) With {.BaseOverride = NameOf(AhInch), .SetDefaultFeetMeters = True}
        Ass = New Units.Length(Me, Subscript("a", "s"), $"Max Fatigue Amplitude: {Gs}•{Am}",,, NameOf(Ass)) With {.BaseOverride = NameOf(AssValue), .SetDefaultFeetMeters = True}
        ' The displayed formula text uses DynMode.Me(True), while MrValue itself divides
        ' DynMode.Me1.
        Mr = New Units.Dimensionless(Me, Subscript("m", "r"), $"{DynMode.Me(True)}/(0.00238•{Superscript($"{Dm}", "2")}•32.2)",,, NameOf(Mr)) With {.BaseOverride = NameOf(MrValue), .SetDefaultFlex3 = True}

        Acceleration = New Units.Acceleration(Me, "a", $"Acceleration: {Am}•(2•π•{Frequency}){Superscript("", "2")}",,, NameOf(Acceleration)) With {.BaseOverride = NameOf(AccelerationValue)}

        ' Sets inputs to their defaults, then fixes the identifiers used for code selection,
        ' report headers and the FileIO key prefix.
        Defaults()
        Code_Vortex = "Code_Vortex_STS16"
        Header = "Vortex STS"
        FileIOHeader = "STS16"
        CodeDesc = "ASME STS-1-2016"

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Resets only user inputs. Cached computed values are cleared by Initialize, not here.
    ''' </summary>
    Public Sub Clear()
        Defaults()
    End Sub

    ''' <summary>
    ''' These values match the defaults passed to LineIO in FileIO, so a file that lacks a key gives
    ''' the same state as a new instance.
    ''' </summary>
    Private Sub Defaults()
        Arrangement = $"Single"
        Spacing = 10
        Const_Dia.Value = False
        UseAvgPhi.Value = True
        Custom_S = 0.2
        Cycles_Override = 0
        NumOfModes_Vortex = 2
        Disable_Vortex.Value = False
    End Sub

    ''' <summary>
    ''' Runs the parameterless constructor first so all entries exist, then overwrites the inputs
    ''' and attaches the dynamic mode, wind and FEA objects the calculations read.
    ''' </summary>
    Public Sub New(StackArrangement As String,
                   GroupSpacing As Double,
                   CustomStrouhal As Double,
                   ConstantDiameterCriteria As Boolean,
                   UseAveragePhi As Boolean,
                   FatigueCyclesOverride As Double,
                   NumberOfVortexModes As Integer,
                   DisableVortex As Boolean,
                   DynamicMode As ClsDynMode,
                   WindASCE705 As ClsWind_ASCE705,
                   RisFEA As ClsRisFEA)
        Me.New()

        Arrangement = StackArrangement
        Spacing = GroupSpacing
        Const_Dia.Value = ConstantDiameterCriteria
        UseAvgPhi.Value = UseAveragePhi
        Custom_S = CustomStrouhal
        Cycles_Override = FatigueCyclesOverride
        NumOfModes_Vortex = NumberOfVortexModes
        Disable_Vortex.Value = DisableVortex
        DynMode = DynamicMode
        Wind = WindASCE705
        FEA = RisFEA
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Only inputs and attached objects are copied here, the rest through CloneBase. The new
    ''' instance starts with empty caches, so it recomputes everything on first read.
    ''' </summary>
    Public Function Clone() As ClsVortex_STS16
        Dim newClone As New ClsVortex_STS16 With {
            .Cycles_Override = Cycles_Override,
            .FileIOHeader = FileIOHeader,
            .DynModeCol = DynModeCol?.Clone
        }
        newClone.ElevationTop.Value = ElevationTop.Value
        newClone.ElevationBottom.Value = ElevationBottom.Value
        newClone.Const_Dia.Value = Const_Dia.Value
        newClone.UseAvgPhi.Value = UseAvgPhi.Value
        newClone.Wind = Wind?.Clone

        CloneBase(newClone.[With]())
        Return newClone.[With]()
    End Function
#End Region

#Region " FileIO "
    Public Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO
        ' Keys become prefix + "STS16." + name; for example, "VORTEX." becomes
        ' "VORTEX.STS16.GROUP". Each call pairs a property with its default.
        prefix &= FileIOHeader + "."
        ValretroFileIO.LineIO(prefix + "GROUP", Arrangement, "Single")
        ValretroFileIO.LineIO(prefix + "SPACING", Spacing, 10)
        Const_Dia.All.LineIO(prefix + "CONST_DIA")
        UseAvgPhi.All.LineIO(prefix + "USEAVGPHI", True)
        ValretroFileIO.LineIO(prefix + "CUSTOM_S", Custom_S, 0.2)
        ValretroFileIO.LineIO(prefix + "CYCLES_MANUAL", Cycles_Override, 0)
        ValretroFileIO.LineIO(prefix + "NUMOFMODES_VORTEX", NumOfModes_Vortex, 2)
        Disable_Vortex.All.LineIO(prefix + "DISABLE_VORTEX", False)
        ShowAllCases.All.LineIO(prefix + "SHOWALLCASES", False)
    End Sub
#End Region

#Region " Initialize "
    ''' <summary>
    ''' Resets every cache to Nothing or zero, which the getters read as "recompute". A side effect
    ''' is that a value which legitimately computes to zero is recomputed on every read. Callers run
    ''' this after changing DynMode.Bs, the range elevations or the arrangement.
    ''' </summary>
    Public Sub Initialize()
        _Zcr = Nothing
        _Zb = Nothing
        _S = Nothing
        _Alpha = Nothing

        CmValue = 0
        CmNumValue = 0
        CmDenValue = 0
        A1Value = 0
        A2Value = 0
        AmInch = 0
        AmNumValue = 0
        AmDenValue = 0
        MrBsValue = 0
        C1Value = 0
        C2Value = 0
        LambdaValue = 0
        GhValue = 0
        GsValue = 0
        AhInch = 0
        AssValue = 0
        MrValue = 0
        AccelerationValue = 0

        _IsVariable = Nothing
        _Vzm = Nothing
        _Vzm_asd = Nothing

        _Dm = Nothing
        _Integral_Numerator = Nothing
        _Integral_Denominator = Nothing

        RValue = 0
    End Sub
#End Region

#Region " Vortex "

#Region "Zcr"
    Private _Zcr As Parameter
    ''' <summary>
    ''' Rebuilt on every read rather than cached. Variable range: midpoint plus base distance; for
    ''' example, top 90, bottom 60 and base 5 give 80. Constant: (5/6)•(H + base), so 90 and 5 give
    ''' 79.17.
    ''' </summary>
    Public ReadOnly Property Zcr As Parameter
        Get
            If IsVariable() And Not Const_Dia Then
                _Zcr = New Parameter(Subscript("Z", "cr"), $"0.5•({Z1Elev()}+{Z2Elev()}) + BaseDist", (0.5 * (ElevationTop.Feet + ElevationBottom.Feet) + RefElevs.Base_Dist), Unit.Elevation.Flex3)
            Else
                _Zcr = New Parameter(Subscript("Z", "cr"), $"(5/6)•({H}+BaseDist)", (5 / 6) * (H.Feet + RefElevs.Base_Dist), Unit.Elevation.Flex3)
            End If

            Return _Zcr
        End Get
    End Property
#End Region

#Region " Vr "

    Public Overridable Property V As Units.Velocity
    Public ReadOnly Property I As Units.Dimensionless

    Protected _Vzm As Parameter
    Protected Overridable ReadOnly Property Vzm As Parameter
        Get
            ' Taken from the ASCE 7-05 wind object once and kept until Initialize clears it.
            If _Vzm Is Nothing Then _Vzm = Codes.Wind_ASCE705.Vzm
            Return _Vzm
        End Get
    End Property

    Protected _Vzm_asd As Parameter
    Protected Overridable ReadOnly Property Vzm_asd As Parameter
        Get
            ' Copies Vzm's value into a parameter labelled for service loads. The ovalling check
            ' compares critical ovalling speeds against Vzm.
            If _Vzm_asd Is Nothing Then _Vzm_asd = New Parameter(Subscript("V", "zm_asd"), $"Mean Hourly Wind Speed for Service Loads: {Vzm}", Vzm.Value, Unit.Velocity.Mph_mPers)
            Return _Vzm_asd
        End Get
    End Property

    Public Overridable Property Vr As Units.Velocity
#End Region

#Region " Vzcr "
    Public Property Vzcr As Units.Velocity
    Public Property Vupr As Units.Velocity
#End Region

#Region " Zb "
    Private _Zb As Parameter
    Public ReadOnly Property Zb As Parameter
        Get
            ' Zb = 0.6•(H + base); for example, H=90 and base=5 give 57. It is only listed among
            ' the report entries here.
            If _Zb Is Nothing Then _Zb = New Parameter(Subscript("Z", "b"), $"0.6•{H}+BaseDist", 0.6 * (H.Feet + RefElevs.Base_Dist), Unit.Elevation.Flex3)
            Return _Zb
        End Get
    End Property
#End Region

#Region " S "
    Private _S As Parameter
    ''' <summary>
    ''' Cached until Initialize. Single gives 0.2, Custom gives Custom_S, and Group uses the
    ''' spacing-to-diameter ratio. Any other arrangement string leaves _S as Nothing.
    ''' </summary>
    Public ReadOnly Property S As Parameter
        Get
            If _S Is Nothing Then
                Select Case Arrangement
                    Case "Single"
                        _S = New Parameter("S", "Strouhal Number for Single Stack", 0.2, Unit.None.Places4)
                    Case "Group"
                        ' Dropping a cached zero diameter makes the next Dm read recompute it, so
                        ' the ratio is not divided by a stale zero.
                        If Dm.Value.IsZero() Then _Dm = Nothing

                        ' For example, spacing 30 ft and Dm 5 ft give a ratio of 6. That falls in
                        ' the 3–15 band, so S = 0.16 + 3/300 = 0.17 and α = 1.5 − 3/24 = 1.375.
                        Dim ratio = Spacing / Dm
                        Dim ratio_str = Unit.None.Places3.SendStrToForm(ratio)
                        Dim output, input As New ClsOutput_Collection
                        input.Add("A", "Horizontal Center to Center Spacing of Identical Stacks", Spacing, "ENGLISH", Unit.Length.Ft_m_3places)
                        input.Add("Ratio", "Ratio of stack spacing to stack diameter: Spacing / D", ratio, "ENGLISH", Unit.None.Places3)
                        output = input

                        If ratio < 3 Then
                            output.AddBlank()
                            output.AddLine($"Warning!  The Group Stack Spacing to Avg Diameter Ratio {Spacing}/{Dm}=({ratio_str}) is less than 3.")
                            output.AddLine("Interference Effects should be established by reference to model tests or")
                            output.AddLine("other studies of similar Groups (A/D < 3). The value of 0.016 will be used for now.")
                            output.AddBlank()

                            ' OutputPre attaches the spacing and ratio rows (and any warning) so
                            ' they are reported with S.
                            _S = New Parameter("S", $"Strouhal Number assumed to be 0.016", 0.16, Unit.None.Places4) With {.OutputPre = output}
                            ' Stores an α value on the S parameter under the name Alpha. The Alpha
                            ' property recomputes its own value from the ratio independently of
                            ' this.
                            _S.AddDictionaryValue(1, NameOf(Alpha))
                        ElseIf ratio < 15 Then
                            Dim groupAlpha = 1.5 - ((ratio - 3) / 24)
                            output.Add("α", "Amplification Factor (3 < Ratio < 15): 1.5 - (Ratio - 3) / 24", groupAlpha, "ENGLISH", Unit.None.Places4)

                            _S = New Parameter("S", "Strouhal Number (Ratio < 15): 0.16 + (1/300) * (Ratio - 3)", 0.16 + 1 / 300 * (ratio - 3), Unit.None.Places4) With {.OutputPre = output}
                            _S.AddDictionaryValue(groupAlpha, NameOf(Alpha))
                        Else
                            output.Add("α", "Amplification Factor (Ratio > 15): 1.0", 1.0, "ENGLISH", Unit.None.Places4)

                            _S = New Parameter("S", "Strouhal Number for Multiple Stacks (Ratio >= 15): 0.2", 0.2, Unit.None.Places4) With {.OutputPre = output}
                            _S.AddDictionaryValue(1.0, NameOf(Alpha))
                        End If
                    Case "Custom"
                        _S = New Parameter("S", "Custom Strouhal Number specified by User ", Custom_S, Unit.None.Places4)
                End Select
            End If

            Return _S
        End Get
    End Property

    Private _Alpha As Parameter
    ''' <summary>
    ''' Single gives 1.0. Every other arrangement, Custom included, uses the spacing ratio: below 3
    ''' gives 1.5, below 15 gives 1.5 − (r−3)/24, otherwise 1.0. For example, r=9 gives 1.25, and
    ''' r=15 gives exactly 1.0, so the bands meet.
    ''' </summary>
    Public ReadOnly Property Alpha As Parameter
        Get
            If _Alpha Is Nothing Then
                Select Case Arrangement
                    Case "Single"
                        _Alpha = New Parameter("α", "Amplification Factor for Single Stack (App E-2.1)", 1.0, Unit.None.Places4)
                    Case Else
                        Dim ratio = New Parameter($"{Spacing}/{Dm}", "Ratio", Spacing / Dm, Unit.None.Places3)
                        Dim input, output As New ClsOutput_Collection
                        input.Add(ratio)
                        output = input

                        If ratio < 3 Then
                            _Alpha = New Parameter("α", $"Amplification Factor: Since {ratio}<3 use 1.5 [App E-2.1]", 1.5, Unit.None.Places4) With {.OutputPre = output}
                        ElseIf ratio < 15 Then
                            _Alpha = New Parameter("α", $"Amplification Factor (App E-2.1): (3<{ratio}<15): 1.5-({ratio}-3)/24 [App E-2.1]", 1.5 - ((ratio - 3) / 24), Unit.None.Places4) With {.OutputPre = output}
                        Else
                            _Alpha = New Parameter("α", $"Amplification Factor-2.1): ({ratio}>15): 1.0 [App E-2.1]", 1.0, Unit.None.Places4) With {.OutputPre = output}
                        End If
                End Select
            End If

            Return _Alpha
        End Get
    End Property

#End Region

#Region " Vc "
    Public Property Vc As Units.Velocity
#End Region

#Region " C1/C2 "
    'C1 is dimensionless because C1=α/(5•s)^2, but this dimension should cancel with one from other equations
    Public Property C1 As Units.Dimensionless

    Private _C1Value As Double
    ''' <summary>
    ''' Single gives 0.12, which equals the general form with α=1 and S=0.2, since (5•0.2)²=1. For
    ''' example, α=1.375 and S=0.17 give 0.165/0.7225 ≈ 0.228.
    ''' </summary>
    Public Property C1Value As Double
        Get
            Using New PerformanceLogger.Scope("        C1")
                If _C1Value.IsZeroOrInvalid Then
                    If Arrangement = "Single" Then
                        _C1Value = 0.12
                    Else
                        _C1Value = 0.12 * Alpha / (5 * S) ^ 2
                    End If
                End If

                Return _C1Value
            End Using
        End Get
        Set(value As Double)
            _C1Value = value
        End Set
    End Property

    Public Property C2 As Units.Dimensionless

    Private _C2Value As Double
    Public Property C2Value As Double
        Get
            Using New PerformanceLogger.Scope("        C2")
                ' With a constant-diameter R of 1 this gives 0.6.
                If _C2Value.IsZeroOrInvalid Then _C2Value = 0.6 * RValue
                Return _C2Value
            End Using
        End Get
        Set(value As Double)
            _C2Value = value
        End Set
    End Property

#End Region

#Region " H "
    Public ReadOnly Property H As Units.Length
#End Region

#Region " Lambda "
    Public Property Lambda As Units.Dimensionless

    Private _LambdaValue As Double
    Public Property LambdaValue As Double
        Get
            Using New PerformanceLogger.Scope("        λ")
                ' Only computed when H and Dm are both nonzero; otherwise it stays 0 and is
                ' retried on the next read. For example, 90 ft over 5 ft gives 18.
                If _LambdaValue.IsZeroOrInvalid() AndAlso H.IsNotZero() AndAlso Dm.IsNotZero() Then _LambdaValue = H.Feet / Dm.Value
                Return _LambdaValue
            End Using
        End Get
        Set(value As Double)
            _LambdaValue = value
        End Set
    End Property

#End Region

#Region " Φ(z) & Integral Φ(z)^2 "
    Protected ReadOnly Property Phi_zm As Units.Dimensionless
    ''' <summary>
    ''' Integrates φ² between the two elevations' unadjusted feet through DynMode. The label is
    ''' built from the elevations' own symbols.
    ''' </summary>
    Protected Function IntegralPhiSquared(ParamName As String, Bot As Units.Elevation, Top As Units.Elevation) As Parameter
        Dim name As String = Subscript("", Bot.Parameter) + Superscript("∫", Top.Parameter) + " " + Superscript("φ(z)", "2") + " dz"
        Return New Parameter(ParamName, name, DynMode.Integral_Phi_Squared(Bot.UnAdjusted.Feet, Top.UnAdjusted.Feet), Unit.None.Places3)
    End Function
#End Region

#Region " Cm "
    Private _Integral_Numerator As Parameter
    Private ReadOnly Property Integral_Numerator As Parameter
        Get
            Using New PerformanceLogger.Scope("        Integral_Numerator")
                ' A variable range integrates only between the range elevations. The constant case
                ' integrates 0..H, which makes the numerator equal the denominator.
                If _Integral_Numerator Is Nothing OrElse _Integral_Numerator.IsZero() Then
                    If IsVariable() And Not Const_Dia Then
                        _Integral_Numerator = IntegralPhiSquared("Num", ElevationBottom, ElevationTop)
                    Else
                        _Integral_Numerator = IntegralPhiSquared("Num", ElevationZero, ElevationH)
                    End If
                End If

                Return _Integral_Numerator
            End Using
        End Get
    End Property

    Private _Integral_Denominator As Parameter
    Private ReadOnly Property Integral_Denominator As Parameter
        Get
            Using New PerformanceLogger.Scope("        Integral_Denominator")
                ' Always the full 0..H integral, regardless of range or arrangement.
                If _Integral_Denominator Is Nothing OrElse _Integral_Denominator.Value.IsZero() Then
                    _Integral_Denominator = IntegralPhiSquared("Den", ElevationZero, ElevationH)
                End If

                Return _Integral_Denominator
            End Using
        End Get
    End Property

    Public ReadOnly Property CmNum As Units.Dimensionless

    Private _CmNumValue As Double
    Public Property CmNumValue As Double
        Get
            If _CmNumValue.IsZeroOrInvalid Then
                ' Averages the integral over the stack height. Unlike most getters here, this one
                ' has no logging scope.
                _CmNumValue = 1 / H.Feet * Integral_Numerator.Value
            End If
            Return _CmNumValue
        End Get
        Set(value As Double)
            _CmNumValue = value
        End Set
    End Property

    Public ReadOnly Property CmDen As Units.Dimensionless

    Private _CmDenValue As Double
    Public Property CmDenValue As Double
        Get
            If _CmDenValue.IsZeroOrInvalid Then
                _CmDenValue = 1 / H.Feet * Integral_Denominator.Value
            End If
            Return _CmDenValue
        End Get
        Set(value As Double)
            _CmDenValue = value
        End Set
    End Property

    Public ReadOnly Property Cm As Units.Dimensionless

    Private _CmValue As Double
    Public Property CmValue As Double
        Get
            Using New PerformanceLogger.Scope("        Cm")
                ' Cm = φ(zm)•√CmNum/CmDen. In the constant case, numerator and denominator are
                ' equal, so Cm = 1/√CmDen; for example, 0.25 gives 0.5/0.25 = 2.
                If _CmValue.IsZeroOrInvalid Then _CmValue = Phi_zm.Value * CmNumValue ^ 0.5 / CmDenValue
                Return _CmValue
            End Using
        End Get
        Set(value As Double)
            _CmValue = value
        End Set
    End Property
#End Region

#Region " R "
    Public ReadOnly Property R As Units.Dimensionless

    Private _RValue As Double
    Public Property RValue As Double
        Get
            Using New PerformanceLogger.Scope("        R")
                If _RValue.IsZeroOrInvalid Then
                    ' A variable stack gives the ratio of the range integral to the full-height
                    ' integral; for example, 20/30 ≈ 0.667. A zero denominator yields 0, and this
                    ' is retried on the next read. Otherwise R is 1.
                    If IsVariable()?.Value AndAlso Not Const_Dia?.Value Then
                        Dim num = Integral_Numerator
                        Dim den = Integral_Denominator
                        If den IsNot Nothing AndAlso den.Value.IsNotZero Then
                            _RValue = num.Value / den.Value
                        Else
                            _RValue = 0.0
                        End If
                    Else
                        _RValue = 1.0
                    End If
                End If
            End Using
            Return _RValue
        End Get
        Set(value As Double)
            _RValue = value
        End Set
    End Property
#End Region

#Region " A1 "
    Public Property A1 As Units.Dimensionless

    Private _A1Value As Double
    Public Property A1Value As Double
        Get
            Using New PerformanceLogger.Scope("        A1")
                ' A1 = C1•Cm/(Mr•√(λ•Bs)). For example, C1=0.12, Cm=2, Mr=500, λ=18 and Bs=0.002
                ' give 0.24/(500×0.1897) ≈ 0.00253.
                If _A1Value.IsZeroOrInvalid Then _A1Value = C1Value * CmValue / (MrValue * (LambdaValue * DynMode.Bs) ^ 0.5)
                Return _A1Value
            End Using
        End Get
        Set(value As Double)
            _A1Value = value
        End Set
    End Property

    Public Property A2 As Units.Dimensionless

    Private _A2Value As Double
    Public Property A2Value As Double
        Get
            Using New PerformanceLogger.Scope("        A2")
                ' A2 = C2/(Mr•Bs); for example, 0.6/(500×0.002) = 0.6.
                If _A2Value.IsZeroOrInvalid Then _A2Value = C2Value / (MrValue * DynMode.Bs)
                Return _A2Value
            End Using
        End Get
        Set(value As Double)
            _A2Value = value
        End Set
    End Property
#End Region

#Region " Am "
    Public Property AmNum As Units.Dimensionless

    Private _AmNumValue As Double
    Public Property AmNumValue As Double
        Get
            ' With A1=0.00253 and A2=0.6: −0.4 + √(0.16 + 16×6.4e−6×0.6) ≈ −0.4 + 0.4000768 =
            ' 7.68e−5.
            If _AmNumValue.IsZeroOrInvalid Then _AmNumValue = -(1 - A2Value) + ((1 - A2Value) ^ 2 + 16 * A1Value ^ 2 * A2Value) ^ 0.5
            Return _AmNumValue
        End Get
        Set(value As Double)
            _AmNumValue = value
        End Set
    End Property

    Public Property AmDen As Units.Dimensionless

    Private _AmDenValue As Double
    Public Property AmDenValue As Double
        Get
            ' Continuing the example, 8×0.6 = 4.8.
            If _AmDenValue.IsZeroOrInvalid Then _AmDenValue = 8 * A2Value
            Return _AmDenValue
        End Get
        Set(value As Double)
            _AmDenValue = value
        End Set
    End Property

    Public Property Am As Units.Length

    Private _AmInch As Double
    Public Property AmInch As Double
        Get
            ' Stored in inches, hence the factor 12 on the diameter in feet. For example, D=5 and
            ' √(7.68e−5/4.8) = 0.004 give 12×5×0.004 = 0.24 in.
            If _AmInch.IsZeroOrInvalid Then _AmInch = 12 * Dm.Value * (AmNumValue / AmDenValue) ^ 0.5
            Return _AmInch
        End Get
        Set(value As Double)
            _AmInch = value
        End Set
    End Property

#End Region

#Region " MrBs "
    Public Property MrBs As Units.Dimensionless

    Private _MrBsValue As Double
    Public Property MrBsValue As Double
        Get
            Using New PerformanceLogger.Scope("        MrBs")
                ' Mr•Bs decides which Gh/Gs band applies; for example, 500×0.002 = 1.0.
                If _MrBsValue.IsZeroOrInvalid Then _MrBsValue = MrValue * DynMode.Bs
                Return _MrBsValue
            End Using
        End Get
        Set(value As Double)
            _MrBsValue = value
        End Set
    End Property

    Private Property R8 As Units.Dimensionless
    Private Property R4 As Units.Dimensionless

#End Region

#Region " Gh "
    Public Property Gh As Units.Dimensionless

    Private _GhValue As Double
    Public Property GhValue As Double
        Get
            Using New PerformanceLogger.Scope("        Gh")
                If _GhValue.IsZeroOrInvalid Then
                    ' Mr•Bs at or above 0.8R gives 4.0, and at or below 0.4R gives 1.6. Between
                    ' those it interpolates: with R=1 and Mr•Bs=0.6, −2.4/−0.4×(0.6−0.8)+4 = 2.8,
                    ' halfway between 1.6 and 4.
                    If MrBsValue >= R8.Value Then
                        _GhValue = 4.0
                    ElseIf MrBsValue <= R4.Value Then
                        _GhValue = 1.6
                    Else
                        _GhValue = -2.4 / (-0.4 * R) * (MrBsValue - R8.Value) + 4.0
                    End If
                End If

                Return _GhValue
            End Using
        End Get
        Set(value As Double)
            _GhValue = value
        End Set
    End Property

    Public Property Gs As Units.Dimensionless

    Private _GsValue As Double
    Public Property GsValue As Double
        Get
            Using New PerformanceLogger.Scope("        Gh")
                If _GsValue.IsZeroOrInvalid Then
                    ' The same bands as Gh with the values 2.0 and 1.5. With R=1 and Mr•Bs=0.6,
                    ' (−0.5/−0.4)×(−0.2)+2 = 1.75.
                    If MrBsValue >= R8.Value Then
                        _GsValue = 2.0
                    ElseIf MrBsValue <= R4.Value Then
                        _GsValue = 1.5
                    Else
                        _GsValue = (-0.5 / -R4.Value) * (MrBsValue - R8.Value) + 2.0
                    End If
                End If

                Return _GsValue
            End Using
        End Get
        Set(value As Double)
            _GsValue = value
        End Set
    End Property
#End Region

#Region " Ah "
    Public Property Ah As Units.Length

    Private _AhInch As Double
    Public Property AhInch As Double
        Get
            ' Peak static amplitude in inches; for example, Gh 4 × Am 0.24 in = 0.96 in.
            If _AhInch.IsZeroOrInvalid Then _AhInch = GhValue * AmInch
            Return _AhInch
        End Get
        Set(value As Double)
            _AhInch = value
        End Set
    End Property

    Public Property Ass As Units.Length

    Private _AssValue As Double
    Public Property AssValue As Double
        Get
            ' The fatigue amplitude, in inches like AmInch; for example, Gs 2 × 0.24 = 0.48.
            If _AssValue.IsZeroOrInvalid Then _AssValue = GsValue * AmInch
            Return _AssValue
        End Get
        Set(value As Double)
            _AssValue = value
        End Set
    End Property

#End Region

#Region " Mr "
    Public Property Mr As Units.Dimensionless

    Private _MrValue As Double
    Public Property MrValue As Double
        Get
            Using New PerformanceLogger.Scope("        Mr")
                ' For example, Me1 ≈ 957.9 with D=5 gives 957.9/(0.00238×25×32.2) ≈ 500.
                If _MrValue.IsZeroOrInvalid Then _MrValue = DynMode.Me1 / (0.00238 * Dm.Value ^ 2 * 32.2)
                Return _MrValue
            End Using
        End Get
        Set(value As Double)
            _MrValue = value
        End Set
    End Property
#End Region

#Region " Acceleration "
    Public Property Acceleration As Units.Acceleration

    Private _AccelerationValue As Double
    Public Property AccelerationValue As Double
        Get
            ' Am.Feet•(2πf)². For example, 0.02 ft at 1 Hz gives 0.02×39.48 ≈ 0.79. It is only
            ' computed when both entries exist.
            If _AccelerationValue.IsZeroOrInvalid AndAlso Am IsNot Nothing AndAlso Frequency IsNot Nothing Then _AccelerationValue = Am.Feet * (2 * Math.PI * Frequency) ^ 2
            Return _AccelerationValue
        End Get
        Set(value As Double)
            _AccelerationValue = value
        End Set
    End Property

#End Region

#Region " N Cycles "

    Public Overrides Function GetNCycles() As Parameter
        Using New PerformanceLogger.Scope("        Ncycles")
            ' A positive override is returned as entered; zero or a negative value falls through
            ' to the formula.
            If Cycles_Override > 0 Then Return New Parameter("N", "Number of Cycles manually entered by user", Cycles_Override, Unit.Scientific.Places2)

            ' The ratio uses mph on both sides, so the unit cancels.
            Dim VcVzcr As New Parameter($"[({Vc}•{I.Superscript("0.5")})/{Vzcr}]", "", Vc.mph * I ^ 0.5 / Vzcr.mph, Unit.None.Places3)
            ' N = f•(T/50)•10¹⁰•r²•e^(−15r²). For example, f=1, T=50 and r=1 give 10¹⁰×3.06e−7 ≈
            ' 3059. A NaN ratio, such as when Vzcr is 0, gives N=1.
            Dim ReportN As Double = If(Double.IsNaN(VcVzcr), 1, Frequency * (Codes.CurrentFatigue.TyrsLife / 50) * 10 ^ 10 * VcVzcr ^ 2 * Math.Exp(-15 * VcVzcr ^ 2))
            Return New Parameter("N", $"# Cycles: {Frequency}•(T/50)•{Superscript("10", "10")}•{VcVzcr.Superscript("2")}•{Superscript("e", $"-15•{Superscript(VcVzcr.Parameter, "2")}")} {Subscript("App E-3.3")}", ReportN, Unit.Scientific.Places2)
        End Using
    End Function
#End Region

#End Region

#Region " IsVariable "
    Private _IsVariable As Units.Boolean

    Public Function IsVariable() As Units.Boolean
        ' With no stack system it returns a new False each time and caches nothing.
        If GlobalValretroStack.StackSys Is Nothing Then
            Return Units.Boolean.From.All(False)
        Else
            If _IsVariable Is Nothing Then
                ' Cached until Initialize or VortexAnalysis clears it. True when any element above
                ' two thirds of the height has a WindOD more than 10% away from the top-third
                ' average; for example, 5.6 ft against 5.0 ft is 12%.
                _IsVariable = New Units.Boolean(Me, NameOf(IsVariable), $"Does OD in top 1/3 of stack vary by more than 10% from {DmTopThird()}",, NameOf(IsVariable)) With {
                    .Value = GlobalValretroStack.StackSys.Riser.RisElems.Any(Function(RisElem) RisElem.Elevation > (2 * StackHtGlobal / 3) AndAlso Math.Abs(RisElem.WindOD - DmTopThird()) / DmTopThird() > 0.1)}
            End If

            Return _IsVariable
        End If
    End Function

#End Region

#Region " Analysis "

    Public Overridable Function Analysis(_TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        Dim _Output = New ClsOutput_Collection
        TOCLevel = _TOCLevel

        ' When another wind code is active, the ASCE 7-05 object is set to exposure C and category
        ' II, or given the 7-10/7-16 category, and its speed is converted. Vortex formulas always
        ' read that object.
        If Codes.Code_Wind <> "Code_Wind_ASCE705" Then
            With Codes.Wind_ASCE705
                .Exposure = "C"
                .Category = "II"
                .EnteredUltimateWindSpeed.Value = False

                Select Case Codes.Code_Wind
                    Case "Code_Wind_ASCE710"
                        Codes.Wind_ASCE705.Category = Codes.Wind_ASCE710.Category
                    Case "Code_Wind_ASCE716"
                        Codes.Wind_ASCE705.Category = Codes.Wind_ASCE716.Category
                End Select

                .V = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_ASCE705.Basis, "ENGLISH", UnitsGlobal, _Output, TOCLevel, "Vortex Shedding Wind Conversion")
                _Output.Add(Codes.WindConversion.Output)
            End With
        End If

        ' Set before VortexAnalysis because every velocity entry reads Wind.
        Wind = Codes.Wind_ASCE705

        _Output.Add(VortexAnalysis())
        Return _Output
    End Function

#Region " Vortex Analysis "

    Public Function VortexAnalysis() As ClsOutput_Collection
        ' Validation is suppressed for the whole run, since the loop rewrites Arrangement and
        ' other inputs whose setters could re-validate.
        DisableValidation = True

        Dim _Output = New ClsOutput_Collection

        PerformanceLogger.StartMarker("    Vortex Analysis Arrangements")
        StackArrangements = New StackArrangementCollection(Arrangement, DynMode)
        Dim CurrentArrangement = Arrangement

        ' Cleared so the variable/constant decision is made fresh against the current stack.
        _IsVariable = Nothing

        For Each StackArrangement As StackArrangement In StackArrangements
            ' Arrangement is switched per loop pass, which changes S, Alpha and C1 for that pass.
            Arrangement = StackArrangement.Arrangement

            If Not IsVariable().Value Or Const_Dia Then
                StackArrangement.Header.AddHdr(TOCLevel, $"Vortex Shedding Analysis {StackArrangement.DynMode.Description}", $"ASME STS-1 Vortex Shedding Analysis {StackArrangement.DynMode.Description}", "Worst Case Analysis using Constant Diameter formulations")
                StackArrangement.Header.AddBlank()

                If Const_Dia And IsVariable() Then StackArrangement.Output.AddLine("Variable Stack, but User has elected to use constant diameter equations for the analysis.")

                StackArrangement.Output.AddBlank()
                StackArrangement.Output.Add(Dm)
                StackArrangement.Output.Add({IsVariable()})
                ' The two indices are passed along, but in this constant-diameter branch
                ' VortexConstantDia fixes the range at H and 2H/3 itself.
                StackArrangement.Output.Add(VortexConstantDia(TOCLevel, StackArrangement.DynMode, RisElems.FindElevIndex(StackHtGlobal), RisElems.FindElevIndex((2 * StackHtGlobal / 3))))
            Else
                ' Every qualifying top/bottom range is evaluated; the worst one is then rerun in
                ' full detail so its loads and results are reported.
                Dim elevation_list = FindElevationPairs()

                Dim VariableSTS_Collection = New ClsVariable_STS_Collection
                Using New PerformanceLogger.Scope("    Vortex Variable")
                    For Each elevation_pair In elevation_list
                        VariableSTS_Collection.Add(VortexVariableDia(elevation_pair.Item1, elevation_pair.Item2))
                    Next
                End Using

                StackArrangement.Output.Add(VariableSTS_Collection.TableCreate(VariableDescription(StackArrangement), Me))
                StackArrangement.Output.AddBlank()

                StackArrangement.Output.AddHdr(TOCLevel, $"Worst Case {VariableDescription(StackArrangement)}", $"Detailed Calculations for Worst Case {VariableDescription(StackArrangement)}")
                Dim WorstCase = VariableSTS_Collection.WorstCase
                StackArrangement.Output.Add(VortexConstantDia(TOCLevel + 1, StackArrangement.DynMode, WorstCase.Z1, WorstCase.Z2))
            End If

            ' Snapshots of the mode and the three load sets are kept per arrangement, because the
            ' next pass clears and refills the shared ones.
            StackArrangement.DynMode = DynMode.Clone
            StackArrangement.StaticLoads = StaticLoads.Clone
            StackArrangement.FatigueLoads = FatigueLoads.Clone
            StackArrangement.AlongLoads = AlongLoads.Clone
        Next

        ' The mode of whichever arrangement is the worst case becomes the class's mode after all
        ' passes.
        DynMode = StackArrangements.FindWorstCase.DynMode

        _Output.Add(StackArrangementsOutput(CurrentArrangement))

        PerformanceLogger.StopMarker("    Vortex Analysis Arrangements")
        DisableValidation = False
        Return _Output
    End Function

    Private Function VariableDescription(StackArrangement As StackArrangement) As String
        ' With a single arrangement, the arrangement name is left out of the description.
        Return If(StackArrangements.Count = 1, StackArrangement.DynMode.Description(""), $"{StackArrangement.DynMode.Description(StackArrangement.Arrangement)}")
    End Function

#Region " Variable Diameters "

    ''' <summary>
    ''' z1 is the index of the range top in ElevList and z2 the bottom, as produced by
    ''' FindElevationPairs. Static and fatigue loads are cleared at the start.
    ''' </summary>
    Public Function VortexVariableDia(Optional z1 As Integer = 0, Optional z2 As Integer = 0) As ClsVariable_STS
        Dim _Variable_Results As New ClsVariable_STS

        StaticLoads.Clear()
        FatigueLoads.Clear()

        ' Damping is set before Initialize so every cached value in this range uses it.
        DynMode.Bs = DampCriteria.Calc_Bs(DynMode.ModeNum, Nothing, UnitsGlobal)

        Dim ElevList = Me.ElevList()
        ' Given the ElevList example (90, 80, 70, 60, 50, 0), indices 0 and 3 set the range to
        ' 90..60 ft.
        ElevationTop.UnAdjusted.Feet.Value = If(IsVariable(), ElevList.Item(z1), H.Feet)
        ElevationBottom.UnAdjusted.Feet.Value = If(IsVariable(), ElevList.Item(z2), 0.6666666666666666 * H.Feet)
        Initialize()

        Dim _Vzcr As Double = Vzcr.Value

        ' With helical strakes, the deflection is zeroed and an empty result is returned without
        ' computing parameters.
        If DampCriteria.Vortex_Device = "Helical Strakes" Then
            DynMode.Deflection.Inches.Value = 0
            Return _Variable_Results
        End If

        Using New PerformanceLogger.Scope("      Calculate Parameters")
            ' A damping of −1 requests an estimate, but only for master users. The estimate is
            ' left in DynMode.Bs and copied into the mode's damping override; the mode list is
            ' indexed ModeNum−1.
            If IsMatch(DynMode.Bs, -1) AndAlso Valretro_ApplicationInfo.IsValretroMasterUser Then 'Bs<0 then user wants us to estimate damping value
                Optimize_Damping()

                DampCriteria.DampFreqCol.Item(DynMode.ModeNum - 1).OverrideDamping.Value = True
                DampCriteria.DampFreqCol.Item(DynMode.ModeNum - 1).Damping = DynMode.Bs
            End If
        End Using

        ' For example, Vc=150 ft/s against Vzcr=116 ft/s exceeds 139.2, so the range is recorded
        ' as ignored, with zero amplitudes and a passing tip deflection.
        If Vc.fps.Value > 1.2 * _Vzcr Then
            Using New PerformanceLogger.Scope("      Vc>1.2Vzcr - Tip Deflection")
                Dim TipDefl = Codes.Deflection.MaxTipDefl_Vortex(Dm, GlobalValretroStack.StackSys.StackHt)
                DynMode.SetResults(Bs,
                                   Units.Length.From.Feet(0),
                                   TipDefl,
                                   "PASS",
                                   Units.Velocity.From.FtPerSec(Vc.fps.Value),
                                   Nothing,
                                   Nothing,
                                   Nothing,
                                   $"{Vc}>1.2•{Vzcr}")

                _Variable_Results.SetAll(z1, z2, ElevationTop.UnAdjusted.Feet.Value, ElevationBottom.UnAdjusted.Feet.Value, Dm.Value, Mr.Value, MrBs.Value, C2.Value, Lambda.Value, R.Value, Cm, 0, Gh.Value, 0, A1.Value, A2.Value, $"Vortex Ignored: {Vc}>1.2•{Vzcr}")
                Return _Variable_Results
            End Using
        ElseIf _IsVariable Then
            Using New PerformanceLogger.Scope("      Set Variable Results1")
                _Variable_Results.SetAll(z1, z2, ElevationTop.UnAdjusted.Feet.Value,
                                         ElevationBottom.UnAdjusted.Feet.Value, Dm.Value,
                                         MrValue, MrBsValue, C2Value, LambdaValue, RValue, CmValue,
                                         AmInch / 12, GhValue, AhInch / 12, A1Value, A2Value, Blank())
            End Using
        End If


        Return _Variable_Results
    End Function

#End Region

#Region " Vortex Constant Dia "

    ''' <summary>
    ''' Computes one full case for the current mode: it sets the range, finds damping, reports the
    ''' velocities and cycles, and skips the rest when Vc &gt; 1.2•Vzcr. Otherwise it computes the
    ''' amplitudes and builds per-element equivalent static and fatigue loads, then stores results
    ''' on DynModeArrangement.
    ''' </summary>
    Public Function VortexConstantDia(TOCLevel As Integer, ByRef DynModeArrangement As ClsDynMode, Optional z1 As Integer = 0, Optional z2 As Integer = 0, Optional ByRef Variable_Results As ClsVariable_STS = Nothing) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection

        StaticLoads.Clear()
        FatigueLoads.Clear()

        ' Caches are cleared before the range is rewritten. Nothing cached is read between here
        ' and the second Initialize below, so Dm is not taken from the old range.
        Initialize()
        output.AddBlank()

        ' For a variable stack z1 and z2 index ElevList. For a constant stack the
        ' range is fixed at H down to 2H/3.
        If IsVariable() And Not Const_Dia Then
            ElevationTop.UnAdjusted.Feet.Value = ElevList().Item(z1)
            ElevationBottom.UnAdjusted.Feet.Value = ElevList().Item(z2)
        Else
            ElevationTop.UnAdjusted.Feet.Value = H.Feet
            ElevationBottom.UnAdjusted.Feet.Value = 0.6666666666666666 * H.Feet
        End If

        Dim ListEntry As New List(Of IEntry) From {ElevationTop, ElevationBottom, H, V, I, Zcr, Zb}
        Dim _Vzcr As Double = Vzcr.Value

        Dim reportOutput As New ClsOutput_Collection

        If DampCriteria.Vortex_Device = "Helical Strakes" Then
            output.AddBlank()
            output.Add(DampCriteria.Strake_Disclaimer())
            output.AddBlank()
            DynMode.Deflection.Inches.Value = 0
        Else
            With DynMode
                ListEntry.AddRange({Frequency, DampCriteria.BsParam(.ModeNum)})

                ' The same −1 estimation path as in VortexVariableDia, so the damping criteria
                ' hold the estimate when BsParam is read next.
                If IsMatch(Bs, -1) AndAlso Valretro_ApplicationInfo.IsValretroMasterUser Then 'Bs<0 then user wants us to estimate damping value
                    Optimize_Damping()

                    DampCriteria.DampFreqCol.Item(.ModeNum - 1).OverrideDamping.Value = True
                    DampCriteria.DampFreqCol.Item(.ModeNum - 1).Damping = DynMode.Bs
                End If

                Bs = DampCriteria.BsParam(.ModeNum)
                DynMode.Bs = Bs

                ' Required_Damping changes DynMode.Bs while it searches, so caches are cleared
                ' both before and after it. Later values then use the real damping.
                Initialize()
                Dim _Required_Damping = Required_Damping()
                Initialize()

                ListEntry.AddRange({DampCriteria.DampLogDec(.ModeNum), Dm, S})
                output.AddEntries2Col(ListEntry)
                output.Add(VelocityTable())
                output.Add(GetNCycles())
                output.AddBlank()

                output.AddEntries2Col({ .Me(UseAvgPhi),
                                         .Mred(UseAvgPhi),
                                         Mr,
                                         MrBs,
                                         Calc_Sc(),
                                         Blank()})

                ' This stays empty unless the early-return branch sets "PASS", so the final
                ' SetResults receives an empty status.
                Dim deflection_critera_str As String = ""
                Dim Fac As New Units.Dimensionless(Me, "Fac")

                ' Vortex shedding is skipped above 1.2•Vzcr unless IsDampPadEstimate is set.
                If Vc.fps.Value > 1.2 * _Vzcr AndAlso IsDampPadEstimate = False Then
                    output.AddBlank()
                    output.AddLine($"Since {Vc} > 1.2•{Vzcr}, per §5.2.2 vortex shedding can be ignored")
                    output.AddBlank()

                    deflection_critera_str = "PASS"

                    .SetResults(Bs,
                                Units.Length.From.Feet(0),
                                Codes.Deflection.MaxTipDefl_Vortex(Dm, GlobalValretroStack.StackSys.StackHt),
                                deflection_critera_str,
                                Units.Velocity.From.FtPerSec(Vc.fps.Value),,,,
                                $"{Vc}>1.2•{Vzcr}")

                    Return output
                End If

                ' Below Vzcr the factor is 1. Otherwise it is (Vzcr/Vc)²; for example, Vzcr=116
                ' and Vc=130 give 0.796.
                If Vc.fps.Value < _Vzcr Then
                    Fac.Value = 1
                    Fac.Description = $"Since {Vc}<{Vzcr}"
                Else
                    Fac.Value = Math.Pow((Vzcr.fps.Value / Vc.fps.Value), 2)
                    Fac.Description = $"{Vzcr}<{Vc}<1.2•{Vzcr}: ({Vzcr}/{Vc}){Superscript($"", "2")}"
                End If

                output.AddEntries2Col({Fac,
                                         R,
                                         Phi_zm,
                                         Lambda,
                                         A1,
                                         C1,
                                         A2,
                                         C2,
                                         Acceleration,
                                         _Required_Damping,
                                         CmNum,
                                         AmNum,
                                         CmDen,
                                         AmDen,
                                         Cm,
                                         Am
                                         })

                output.AddEntries2Col({Gh, Ah, Gs, Ass})
                output.AddBlank()

                Dim TipDefl = New Units.Length()
                Dim amSet = 0.0
                ' With no deflection criterion, the tip-deflection limit reported is zero;
                ' otherwise it comes from the deflection code.
                If Codes.Deflection.Vortex_Criteria = "None" Then
                    amSet = _Am.Feet
                    TipDefl.Feet.Value = 0
                Else
                    amSet = Am.Feet
                    TipDefl = Codes.Deflection.MaxTipDefl_Vortex(Dm, GlobalValretroStack.StackSys.StackHt)
                End If

                Using New PerformanceLogger.Scope("    Vortex Equivalent Loads")
                    Dim AccelerationList As New List(Of Object)
                    Dim AccelerationListFatigue As New List(Of Object)
                    Dim ForceList As New List(Of Double)
                    Dim ForceListFatigue As New List(Of Double)

                    Dim TopList As New List(Of Object)
                    Dim BotList As New List(Of Object)
                    Dim ModeShapeList As New List(Of Object)
                    Dim MassList As New List(Of Object)
                    Dim Rigid_ForceList As New List(Of Double)

                    Dim Total_Mass As New Parameter(Subscript("m", "tot"), "Total Mass for Riser Section")
                    Dim MassParam As New Parameter(Subscript("m", "z"), "Uniform Mass for Riser Section")
                    Dim PhiParam As New Parameter(Subscript("φ", "z"), "Average Mode Shape for Riser Section", 1, "NONE", Unit.None.Places3)
                    Dim _Sum = 0.0
                    Dim _Sum_Fatigue = 0.0

                    For elemIndex = 0 To DynMode.RisElems.Count - 1
                        Dim RisElems = DynMode.RisElems
                        Dim RisElem = RisElems.Item(elemIndex)
                        Dim NMS = DynMode.NormalizedModeShapeList(elemIndex)
                        ' The last element has no next shape, so 0 is used; averaging 0.8 with a
                        ' next value of 0.6 gives 0.7.
                        Dim NMS_plus1 = If(elemIndex + 1 > DynMode.NormalizedModeShapeList.Count - 1, 0.0, DynMode.NormalizedModeShapeList.Item(elemIndex + 1))
                        Dim Phi = If(UseAvgPhi, (NMS + NMS_plus1) * 0.5, NMS)
                        Dim Mass = FEA.RisMasses.Avg_Weight_of_RisElem(RisElem, RisElems, FEA.Config.Corroded)
                        ' Mass per foot times element length, totalled later in the "Total Mass"
                        ' column.
                        Dim RigidUniformLoad = Mass * (RisElem.Elevation - RisElems.ElBot(RisElem))
                        Rigid_ForceList.Add(RigidUniformLoad)
                        ' For example, Fac=1, Ah=0.08 ft, f=1 Hz, φ=0.7 and mass 200 give
                        ' 0.08×39.48×0.7×200/32.2 ≈ 13.7 lb/ft.
                        Dim AccelXFacXModeShape = Fac * Ah.Feet * (2 * Math.PI * Frequency) ^ 2 * Phi * Mass / 32.2
                        Dim AccelXFacXModeShape_Fatigue = Fac * Ass.Feet * (2 * Math.PI * Frequency) ^ 2 * Phi * Mass / 32.2

                        If Vc.fps.Value > _Vzcr And Vc.fps.Value < (1.2 * _Vzcr) Then AccelXFacXModeShape_Fatigue = 0 'since we are going to ignore vortex shedding per STS-1-2016, then we apparently are also going to ignore fatigue per STS 16 App E-3.6

                        TopList.Add(RisElem.Elevation)
                        BotList.Add(RisElems.ElBot(RisElem))
                        ModeShapeList.Add(Phi)
                        AccelerationList.Add(AccelXFacXModeShape)
                        AccelerationListFatigue.Add(AccelXFacXModeShape_Fatigue)
                        MassList.Add(Mass)

                        ' The uniform load times element length gives each element's force; the
                        ' running sums become the totals.
                        Dim Force = AccelXFacXModeShape * RisElems.RisLen(RisElem)   'F= ma (psf * # = plf)
                        Dim Force_Fatigue = AccelXFacXModeShape_Fatigue * RisElems.RisLen(RisElem)   'F= ma (psf * # = plf)
                        ForceList.Add(Force)
                        ForceListFatigue.Add(Force_Fatigue)

                        _Sum += Force
                        _Sum_Fatigue += Force_Fatigue

                        ' Member numbers are elemIndex+1, one per element, in the same order as
                        ' DynMode.RisElems.
                        StaticLoads.AddMembUni_lb_per_ft("Vortex Static Loads", elemIndex + 1, AccelXFacXModeShape, "Vortex")
                        FatigueLoads.AddMembUni_lb_per_ft("Vortex Fatigue Loads", elemIndex + 1, AccelXFacXModeShape_Fatigue, "Vortex")
                    Next

                    ' Placeholder cells keep every column one row longer than the element count,
                    ' so the totals row lines up.
                    TopList.Add("Total")
                    BotList.Add("")
                    ModeShapeList.Add("")
                    MassList.Add("")
                    AccelerationList.Add("")
                    AccelerationListFatigue.Add("")
                    ForceList.Add(_Sum)
                    ForceListFatigue.Add(_Sum_Fatigue)
                    Rigid_ForceList.Add(Rigid_ForceList.Sum)

                    Dim Equivalent_loads As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"Equivalent Loads {DynMode.Description}", $"Vortex Shedding Equivalent Loads {DynMode.Description}")
                    Equivalent_loads.Cols.AddCol("Top", "Elev", Unit.Elevation.Places3, 2, 1, TopList)
                    Equivalent_loads.Cols.AddCol("Bot", "Elev", Unit.Elevation.Places3, 2, 1, BotList)
                    Equivalent_loads.Cols.AddCol(PhiParam.Parameter, "", Unit.None.Places3, 2, 1, ModeShapeList)
                    Equivalent_loads.Cols.AddDouble(Total_Mass.Parameter, "", Unit.Weight.Lb_Kg.Places0, Rigid_ForceList)
                    Equivalent_loads.Cols.AddCol(MassParam.Parameter, "", Unit.Weight.LbPerFt_KgPerm, 2, 1, MassList)
                    Equivalent_loads.Cols.AddCol("Static Uni", "Loads", Unit.UniformForce.Lb_ft, 2, 1, AccelerationList)
                    Equivalent_loads.Cols.AddDouble("Static", "Loads", Unit.Force.Lb_N, ForceList)
                    Equivalent_loads.Cols.AddCol("Fatigue Uni", "Loads", Unit.UniformForce.Lb_ft, 2, 1, AccelerationListFatigue)
                    Equivalent_loads.Cols.AddDouble("Fatigue", "Loads", Unit.Force.Lb_N, ForceListFatigue)
                    Equivalent_loads.Notes.Add({PhiParam})
                    Equivalent_loads.Notes.Add({Total_Mass})
                    Equivalent_loads.Notes.Add({MassParam})
                    Equivalent_loads.Notes.Add({ValretroFunctions.GravityConversionImperial()})
                    Equivalent_loads.Notes.AddLine($"Static Uni    = Factor•{Ah}•(2•π•{Frequency}){Superscript($"", "2")}•{PhiParam}•{MassParam}/{ValretroFunctions.GravityConversionImperial}")
                    Equivalent_loads.Notes.AddLine($"Fatigue Uni   = Factor•{Ass}•(2•π•{Frequency}){Superscript($"", "2")}•{PhiParam}•{MassParam}/{ValretroFunctions.GravityConversionImperial}")
                    Equivalent_loads.Notes.AddLine("Static Loads  = Static Uni • (Top Elev - Bot Elev)")
                    Equivalent_loads.Notes.AddLine("Fatigue Loads = Fatigue Uni • (Top Elev - Bot Elev)")
                    If Vc.fps.Value > _Vzcr And Vc.fps.Value < (1.2 * Vzcr.fps) Then Equivalent_loads.Notes.AddLine($"Since {Vzcr} < {Vc} < 1.2•{Vzcr} then Per §5.2.2(a)(2) fatigue can be ignored, so Fatigue Loads = 0")

                    output.Add(Equivalent_loads.Output)

                    output.AddBlank()
                    ' ForceList.Last and ForceListFatigue.Last are the summed totals appended
                    ' above, not the last element's force.
                    DynModeArrangement.SetResults(Bs,
                                                  Units.Length.From.Feet(amSet),
                                                  TipDefl,
                                                  deflection_critera_str,
                                                  Units.Velocity.From.FtPerSec(Vc.fps.Value),
                                                  Units.Force.From.Pounds(ForceList.Last),
                                                  Units.Force.From.Pounds(ForceListFatigue.Last),
                                                  CLng(GetNCycles().Value),
                                                  deflection_critera_str)
                End Using

                ' Range results are written only for a variable stack analysed with variable
                ' criteria, and only when the caller supplied a holder.
                If IsVariable() And Not Const_Dia Then
                    If Variable_Results IsNot Nothing Then
                        Variable_Results.SetAll(z1, z2, ElevationTop.UnAdjusted.Feet.Value,
                                            ElevationBottom.UnAdjusted.Feet.Value, Dm.Value,
                                            Mr.Value, MrBs.Value, C2.Value, Lambda.Value, R.Value, Cm, Am.Feet,
                                            Gh.Value, Ah.Feet, A1.Value, A2.Value, "")
                    End If
                End If
            End With
        End If

        If reportOutput IsNot Nothing Then output.Add(reportOutput)

        Return output
    End Function

    Private Function ElevList() As List(Of Double)
        ' Elevations come in element order, with zero appended so the lowest range can end at the
        ' base.
        Dim ElevationList = RisElems.Select(Function(RisElem) RisElem.Elevation).ToList

        'add zero elevation for calculations (r_n must be 0 in calculations)
        ElevationList.Add(0)

        Return ElevationList
    End Function

    ''' <summary>
    ''' deltaR is one third of the top elevation. Each top index is paired with the first lower
    ''' index at least deltaR below it. For example, 90, 80, 70, 60, 50, 0 give (90,60), (80,50),
    ''' (70,0), (60,0) and (50,0); the final 0 has no pair.
    ''' </summary>
    Protected Function FindElevationPairs() As List(Of Tuple(Of Integer, Integer, Double, Double))
        Dim ElevationList = ElevList() 'From top to bottom
        Dim deltaR = ElevationList(0) / 3
        Dim elevation_sets As New List(Of Tuple(Of Integer, Integer, Double, Double))

        For topIndex = 0 To ElevationList.Count - 1
            For bottomIndex = topIndex + 1 To ElevationList.Count - 1
                If IsGreaterThanOrEqual((ElevationList(topIndex) - ElevationList(bottomIndex)), deltaR) Then
                    elevation_sets.Add(New Tuple(Of Integer, Integer, Double, Double)(topIndex, bottomIndex, ElevationList(topIndex), ElevationList(bottomIndex)))
                    Exit For
                End If
            Next
        Next

        Return elevation_sets
    End Function

#End Region

    ''' <summary>
    ''' Builds a five-row table (V, Vr, Vzcr, Vupr, Vc) in ft/s, mph and m/s. V is converted here
    ''' from mph, while the other rows read the entries' unit accessors.
    ''' </summary>
    Private Function VelocityTable() As ClsOutput_Collection
        Dim VelocityList As New List(Of Object)
        Dim fpsList As New List(Of Object)
        Dim mpsList As New List(Of Object)
        Dim mphList As New List(Of Object)

        VelocityList.Add("V:    Design Wind Speed: 3 sec Gust & 33 ft [10 m]")
        ' 22/15 converts mph to ft/s, as in the V entry.
        fpsList.Add(V.mph.Value * 22 / 15)
        mpsList.Add(V.mph.Value * (22 / 15) * 0.304801)
        mphList.Add(V.mph.Value)

        Dim _Vr = Vr.mph.Value

        VelocityList.Add($"{Vr.Parameter}:   {Vr.Description}")
        fpsList.Add(Vr.fps.Value)
        mpsList.Add(Vr.mps.Value)
        mphList.Add(Vr.mph.Value)

        VelocityList.Add($"{Vzcr.Parameter}: {Vzcr.Description}")
        fpsList.Add(Vzcr.fps.Value)
        mpsList.Add(Vzcr.mps.Value)
        mphList.Add(Vzcr.mph.Value)

        VelocityList.Add($"{Vupr.Parameter}: {Vupr.Description}")
        fpsList.Add(Vupr.fps.Value)
        mpsList.Add(Vupr.mps.Value)
        mphList.Add(Vupr.mph.Value)

        VelocityList.Add($"{Vc.Parameter}: {Vc.Description}")
        fpsList.Add(Vc.fps.Value)
        mpsList.Add(Vc.mps.Value)
        mphList.Add(Vc.mph.Value)

        Dim VortexVelocities As New Reports.Add.ClsTableData(Me, 0, "", "Wind Velocities", "", False, False)

        VortexVelocities.Cols.AddCol("Wind Velocity", "", Unit.String, 0, 0, VelocityList, "ENGLISH", "ENGLISH")
        VortexVelocities.Cols.AddCol("Imperial", "", Unit.Velocity.FtPers_mPers, 2, 1, fpsList, "ENGLISH", "ENGLISH")
        VortexVelocities.Cols.AddCol("Imperial", "", Unit.Velocity.Mph_mPers, 2, 1, mphList, "ENGLISH", "ENGLISH")
        VortexVelocities.Cols.AddCol("Metric", "", Unit.Velocity.FtPers_mPers, 2, 1, mpsList, "METRIC", "METRIC")

        Return VortexVelocities.Output
    End Function

#Region " Required Damping "

    ''' <summary>
    ''' Clears only the A1, A2 and Mr•Bs caches, unlike the full Initialize.
    ''' </summary>
    Private Sub InitializeRequiredDamping()
        _A1Value = 0.0
        _A2Value = 0.0
        _MrBsValue = 0.0
    End Sub

    ''' <summary>
    ''' Steps β from 0.001 by 0.0005 until Am ≤ 0.01•D; for example, D=5 ft gives a limit of 0.05
    ''' ft. The original damping is restored before returning. If nothing up to 1.0 meets the limit,
    ''' 1.0 is returned, and any exception returns Nothing.
    ''' </summary>
    Public Function Required_Damping() As Units.Dimensionless
        Try
            Using New PerformanceLogger.Scope("      Required Damping")
                Dim Am_limit As Double = 0.01   'Amplitude Limit*Dm
                Dim Am_str As String = $"Req'd Damping: {Am} ≤ {Am_limit:#.###}•D"
                Dim CurrentDamping = DynMode.Bs
                Dim CurrentBeta As Double = 0.001
                Do
                    DynMode.Bs = CurrentBeta
                    ' Each trial needs a full cache reset so Am is rebuilt from the trial damping.
                    Initialize()
                    If Am.Feet <= Am_limit * Dm Then
                        DynMode.Bs = CurrentDamping
                        Initialize()
                        Return New Units.Dimensionless(Me, Subscript("β", "reqd"), Am_str) With {.SetDefaultValue = Units.Dimensionless.From.Places3(CurrentBeta)}
                    Else
                        CurrentBeta += 0.0005
                    End If
                Loop Until CurrentBeta > 1.0

                DynMode.Bs = CurrentDamping
                InitializeRequiredDamping()
                Return New Units.Dimensionless(Me, Subscript("β", "reqd"), Am_str) With {.SetDefaultValue = Units.Dimensionless.From.Places3(1.0)}
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region


    Public Overrides Function StiffeningRingDynamic(_TOCLevel As Integer) As OutputResult
        Dim result As String = ""
        Dim _Output As New ClsOutput_Collection
        Dim ElevTopList As New List(Of Object)
        Dim ElevBotList As New List(Of Object)
        Dim L_total As New List(Of Object)
        Dim LinedList As New List(Of Object)
        Dim tList As New List(Of Object)
        Dim ODList As New List(Of Object)
        Dim fo_List As New List(Of Object)
        Dim sList As New List(Of Object)
        Dim vco_List As New List(Of Object)
        Dim Vzm_asdList As New List(Of Object)
        Dim LinedList2 As New List(Of Object)
        Dim StiffenReqd As Boolean = False

        ' Vzm and its service-load copy head the output.
        _Output.Add({Vzm, Vzm_asd})

        Dim fo As New Parameter(Subscript("f", "o"), $"Natural Frequency for Ovalling: 680 •t/{Superscript("D", "2")} [Eqn 5-5] D in ft, and t in inches")
        Dim vco As New Parameter(Subscript("v", "co"), $"Critical Wind Speed for Ovalling: {fo}•D/(2•S)  [Eqn 5-6] D In ft")
        Dim Sp As New Parameter("S", "Strouhal Number")
        Dim D As New Parameter("D", "Outer Diameter of Stack Shell")
        Dim t As New Parameter("t", "Thickness of Stack Shell")

        For elemIndex = 0 To RisElems.Count - 1
            Dim RisElem = RisElems.Item(elemIndex)
            Dim elevTop = RisElem.Elevation
            Dim ElevBot = RisElems.ElBot(RisElem)

            ' Only elements with a positive OD are checked. Each gets fo = 680•t/D² and vco =
            ' fo•D/(2S); for example, t=0.25 in, D=5 ft and S=0.2 give fo=6.8 Hz and vco=85.
            If RisElem.OD > 0 Then   'Only check the shell elements NOT the ladder elements
                Dim _t = RisElem.Thick(IsCorroded)
                Dim _D = RisElem.OD
                Dim _fo = 680 * _t / _D ^ 2
                Dim _Vco = _fo * _D / (2 * S.Value)

                ' A lined element never needs rings. For an unlined one, rings are flagged when
                ' vco is below Vzm.
                If RisElem.Lined Then
                    LinedList2.Add("No")
                    LinedList.Add("Yes")
                Else
                    LinedList.Add("No")
                    If _Vco < Vzm.Value Then
                        LinedList2.Add("Yes")
                        StiffenReqd = True
                    Else
                        LinedList2.Add("No")
                    End If
                End If

                ElevTopList.Add(elevTop)
                ElevBotList.Add(ElevBot)
                tList.Add(_t)
                ODList.Add(_D * 12)
                fo_List.Add(_fo)
                sList.Add(S.Value)
                vco_List.Add(_Vco)
                Vzm_asdList.Add(Vzm_asd.Value)
            End If
        Next

        Dim Ovalling_Results As New Reports.Add.ClsTableData(Me, _TOCLevel, $"{RiserName}Ovalling Vibration", $"{RiserName}Summary Of Ovalling Vibration per {CodeDesc}", $"Per Para 5.2.2(b), If Unlined And {vco} < {Vzm_asd} Then Stiffening Rings Required", False)
        Ovalling_Results.Cols.AddCol("Elev", "Top", Unit.Elevation.Places3, 2, 1, ElevTopList)
        Ovalling_Results.Cols.AddCol("Elev", "Bot", Unit.Elevation.Places3, 2, 1, ElevBotList)
        Ovalling_Results.Cols.AddCol(D.Parameter, "", Unit.Length.In_mm, 2, 1, ODList)
        Ovalling_Results.Cols.AddCol(t.Parameter, "", Unit.Length.In_mm, 2, 1, tList)
        Ovalling_Results.Cols.AddCol("Lined", "", Unit.String, 1, 1, LinedList)
        Ovalling_Results.Cols.AddCol(Sp.Parameter, "", Unit.None.Places3, 2, 1, sList)
        Ovalling_Results.Cols.AddCol(fo.Parameter, "", Unit.Dynamic.Hz, 2, 1, fo_List)
        Ovalling_Results.Cols.AddCol(vco.Parameter, "", Unit.Velocity.FtPers_mPers, 2, 1, vco_List)
        Ovalling_Results.Cols.AddCol(Vzm_asd.Parameter, "", Unit.Velocity.FtPers_mPers, 2, 1, Vzm_asdList)
        Ovalling_Results.Cols.AddCol("Rings", "Reqd?", Unit.String, 1, 1, LinedList2)
        Ovalling_Results.Notes.Add({D, t, Sp, fo, vco, Vzm_asd})
        _Output.Add(Ovalling_Results.Output)

        _Output.AddBlank()
        If StiffenReqd Then
            _Output.AddLine("Since one Or more elevations required stiffening rings To address Ovalling vibration, ")
            _Output.AddLine("ASME STS-1 requires that stiffening rings be added which meet the requirements Of")
            _Output.AddLine("Table 4.4.7, which has been checked in another section of this report.  ")

            _Output.AddBlank()
            ' When rings are needed but the riser has none, the check fails.
            If RiserSelected.RiserStiffRings.Count = 0 Then
                result = "FAIL"
                _Output.AddHdr(_TOCLevel, $"{RiserName}Ovalling Ring Check", $"{RiserName}Check Stiffening Ring Adequacy for Ovalling Vibrations", $"Per {CodeDesc} Para 5.2.2(b)", result)

                _Output.AddBlank()
                _Output.AddLine("The stack does Not have any stiffening rings, And so the Minimum stiffener section")
                _Output.AddLine("modulus per Eqn 5-7 can Not be met.")

                _Output.AddBlank()
                _Output.AddLine("FAIL, Stiffening rings Not adequate to resist ovalling vibrations", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Center)
                _Output.AddBlank()
            Else
                ' The summary table built above is discarded; only the ring-by-ring check is
                ' reported.
                _Output.Clear()
                _Output.AddLine("The following assumes that the Table 4.4.7 criteria has been met, And checks the")
                _Output.AddLine("stiffening rings to verify that they meet the minimum section modulus requirements")
                _Output.AddLine("of Equation 5-7.  ")

                _Output.AddBlank()
                Dim StiffenElev As New List(Of Object)
                Dim tList2 As New List(Of Object)
                Dim ODList2 As New List(Of Object)
                Dim sList2 As New List(Of Object)
                Dim StallowList As New List(Of Object)
                Dim FoList As New List(Of Object)
                Dim vcrList As New List(Of Object)
                Dim StiffenT As New List(Of Object)
                Dim Sact_list As New List(Of Object)
                Dim ratio_list As New List(Of Object)
                Dim StiffRings As New List(Of Object)
                Dim LatopList As New List(Of Object)
                Dim ListT As New List(Of Object)
                Dim StiffenEntries As New List(Of Integer)
                Vzm_asdList.Clear()
                ' Forces S to be recomputed for the current Arrangement before the ring checks
                ' read it.
                _S = Nothing

                For ringIndex = 0 To RiserSelected.RiserStiffRings.Count - 1
                    Dim RiserStiffenRing As RiserStiffeningRing = RiserSelected.RiserStiffRings.Item(ringIndex)
                    Dim StiffenElev2 As Double = RiserStiffenRing.Elevation
                    ' If no element is found at the ring elevation, the last element is used.
                    Dim StiffenRisElem As ClsRisElem = If(RisElems.FindElem(StiffenElev2), RisElems.Item(RisElems.Count - 1))
                    Dim OD = StiffenRisElem.OD
                    Dim t1 = StiffenRisElem.Thick(IsCorroded)
                    Dim L_tot = RiserStiffenRing.Stiffener_Spacing
                    Dim La = RiserStiffenRing.Stiffener_Spacing_Above
                    Dim Lb = RiserStiffenRing.Stiffener_Spacing_Below
                    Dim FoSub = 680 * t1 / OD ^ 2
                    Dim VcoSub = FoSub * OD / (2 * S.Value)
                    ' ASD selects 0.6•Fy; otherwise 0.9•Fy, both at hot temperature.
                    Dim Sa1 = If(ASD, 0.6 * StiffenRisElem.Fy(IsHot), 0.9 * StiffenRisElem.Fy(IsHot))
                    ' For example, vco=85, D=5, L=10 and Sa=21.6 give 0.00252×7225×25×10/21.6 ≈
                    ' 210.7.
                    Dim Sp_Reqd = 0.00252 * VcoSub ^ 2 * OD ^ 2 * L_tot / Sa1
                    Dim Sact = RiserStiffenRing.SectProp(False).Comb_Sy

                    StiffenElev.Add(StiffenElev2)
                    StiffenEntries.Add(ringIndex + 1)
                    StiffRings.Add(RiserStiffenRing.Stiff_Ring_ID)
                    ODList2.Add(OD)
                    tList2.Add(t1)
                    sList2.Add(S.Value)
                    StallowList.Add(Sa1)
                    FoList.Add(FoSub)
                    vcrList.Add(VcoSub)
                    Vzm_asdList.Add(Vzm_asd.Value)
                    L_total.Add(L_tot)
                    LatopList.Add(La)
                    ListT.Add(Lb)
                    StiffenT.Add(Sp_Reqd)
                    Sact_list.Add(Sact)

                    ' A ratio is recorded only where vco is below Vzm; other rings get 0.
                    If VcoSub < Vzm.Value Then
                        ratio_list.Add(Sp_Reqd / Sact)
                    Else
                        ratio_list.Add(0)
                    End If
                Next

                Dim Sa As New Parameter(Subscript("S", "a"), $"Allowable tensile stress: {If(ASD, 0.6, 0.9)}•{Subscript("F", "yld")} (Hot)")
                Dim S_act As New Parameter(Subscript("S", "act"), $"Actual section modulus of the stiffener")
                Dim La_param As New Parameter(Subscript("L", "a"), $"Distance above stiffener that is tributary to this stiffener")
                Dim Lb_param As New Parameter(Subscript("L", "b"), $"Distance below stiffener that is tributary to this stiffener")
                Dim L_Sum As New Parameter(Subscript("L", "s"), $"Total length tributary to this stiffener: {La_param}+{Lb_param}")
                Dim S_reqd As New Parameter(Subscript("S", "s"), $"Req'd Min Sec Modulus of Stiffener:  2.52•10^3•{vco.Superscript("2")}•{Superscript("D", "2")}•{L_Sum}/{Sa}  [{Ref.Eqn} 5-7]")

                Dim Stiffen_Reqd = New Reports.Add.ClsTableData(Me, _TOCLevel, $"{RiserName}Ovalling Ring Check", $"{RiserName}Check Stiffening Rings Adequacy for Ovalling Vibrations", $"per {CodeDesc} Para 5.2.2(b).", False)
                Stiffen_Reqd.Cols.AddCol("Elev", "", Unit.Elevation.Places3, 2, 1, StiffenElev)
                Stiffen_Reqd.Cols.AddInteger(StiffenEntries, "Stiff", "Num")
                Stiffen_Reqd.Cols.AddCol("Stiff", "Type", Unit.String, 1, 1, StiffRings)
                Stiffen_Reqd.Cols.AddCol(D.Parameter, "", Unit.Length.Ft_m_Flex, 2, 1, ODList2)
                Stiffen_Reqd.Cols.AddCol(t.Parameter, "", Unit.Length.In_mm, 2, 1, tList2)
                Stiffen_Reqd.Cols.AddCol(La_param.Parameter, "", Unit.Length.Ft_m_Flex, 2, 1, LatopList)
                Stiffen_Reqd.Cols.AddCol(Lb_param.Parameter, "", Unit.Length.Ft_m_Flex, 2, 1, ListT)
                Stiffen_Reqd.Cols.AddCol(L_Sum.Parameter, "", Unit.Length.Ft_m_Flex, 2, 1, L_total)
                Stiffen_Reqd.Cols.AddCol(Sp.Parameter, "", Unit.None.Places3, 2, 1, sList2)
                Stiffen_Reqd.Cols.AddCol(fo.Parameter, "", Unit.Dynamic.Hz, 2, 1, FoList)
                Stiffen_Reqd.Cols.AddCol(vco.Parameter, "", Unit.Velocity.FtPers_mPers, 2, 1, vcrList)
                Stiffen_Reqd.Cols.AddCol(Vzm_asd.Parameter, "", Unit.Velocity.FtPers_mPers, 2, 1, Vzm_asdList)
                Stiffen_Reqd.Cols.AddCol(S_reqd.Parameter, "", Unit.Volume.In_Cm, 2, 1, StiffenT)
                Stiffen_Reqd.Cols.AddCol(S_act.Parameter, "", Unit.Volume.In_Cm, 2, 1, Sact_list)
                Stiffen_Reqd.Cols.AddCol("Ratio", $"{S_act}/{S_reqd}", Unit.Unity.Places3, 2, 1, ratio_list)
                Stiffen_Reqd.Notes.Add({D, t, Sp, La_param, Lb_param, L_Sum, Sp, fo, vco, Vzm_asd, S_reqd, S_act})
                _Output.Add(Stiffen_Reqd.Output)

                ' The overall result comes from the ring ratios. When no rings are required,
                ' result keeps its initial value.
                result = ratio_list.ToListOfDouble.ToResult
            End If
        End If

        Return New OutputResult(_Output, result)
    End Function


    ''' <summary>
    ''' Sweeps β from 0.002 to 8 in steps of 0.001 and leaves DynMode.Bs at the last value tried,
    ''' which callers copy into the damping override. It stops once Am meets the tip-deflection
    ''' limit. With no limit, it stops once Am drops by 0.25/12 or less between steps.
    ''' </summary>
    Public Sub Optimize_Damping()
        Dim Beta_List As New List(Of Object)
        Dim Am_List As New List(Of Object)
        Dim AmDeltaList As New List(Of Object)
        Dim output As New ClsOutput_Collection

        Dim _Dm = DynMode.RisElems.AvgOD("Top Third", "WindOD")
        ' Effective and reduced mass are computed first so Mr is available for each trial.
        DynMode.Calc_Me_Out(output, UnitsGlobal, UseAvgPhi)
        DynMode.Calc_ReducedMass_Out(UseAvgPhi, output)

        Dim TipDefl As Units.Length
        If Codes.Deflection.Vortex_Criteria = "None" Then
            TipDefl = Units.Length.From.Feet(0)
        Else
            TipDefl = Codes.Deflection.MaxTipDefl_Vortex(_Dm, H)
        End If

        For Beta = 0.002 To 8 Step 0.001
            DynMode.Bs = Beta
            ' Each trial damping needs a full cache reset before Cm, C1, C2, λ, A1 and A2 are
            ' read.
            Initialize()
            output.Add(Cm.Output)
            output.Add(C1.Output)
            output.Add(C2.Output)
            output.Add(Lambda.Output)
            output.Add(A1.Output)
            output.Add(A2.Output)

            Beta_List.Add(Bs)
            Am_List.Add(Am.Value)

            If Beta_List.Count > 1 Then
                Dim m = Beta_List.Count - 1
                Dim n = m - 1
                Dim AmLast As Double = CDbl(Am_List(n))
                Dim deltaX = AmLast - Am.Value
                AmDeltaList.Add(Math.Abs(AmLast - Am.Feet))

                If TipDefl.Feet > 0 Then
                    If Am.Feet <= TipDefl.Feet Then
                        Exit For
                    End If
                Else
                    If deltaX <= 0.25 / 12 Then
                        Exit For
                    End If
                End If
            End If
        Next

        ' The last β tried is reported as the estimate.
        Dim Bs_optimum As Double = CDbl(Beta_List.Item(Beta_List.Count - 1))

        ValretroBox.Show($"The required damping for {DynMode.Config.Desc} is estimated to be {Bs_optimum} in order to get the deflection less than {TipDefl.Feet}.  If no defl limit was specified then we go until the change in estimated tip deflection is less than 1/4 in (Where curve should be relatively flat) And then provide that damping value.", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub

#End Region

#End Region

End Class
