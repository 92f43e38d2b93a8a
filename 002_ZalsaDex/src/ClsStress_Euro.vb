' Implements the EN 1993-3-2 stress standard for a stack. It holds the standard's user settings,
' builds its load combinations, and turns FEA member end forces into shell buckling checks per
' element, with report tables. StdLoadCombinations fills the combination collection first.
' ActualStresses then walks each stress combination and each riser element, builds a
' ClsStress_Elem_Euro for each pair, keeps the worst result per element, and emits summary,
' secondary-moment, meridional and circumferential tables. StiffeningRingStatic separately checks
' ring section moduli against wind ovalling and, when there are no rings or a ring fails, whether
' beam theory may be used. The many Parameter fields carry only symbols and descriptions for table
' headings and notes, while Validate is guarded by DisableValidation so that setters calling it
' during validation do not recurse.
Imports ZalsaDex.Reports
Imports System.Math
Imports ZalsaDex.Units
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Partial Public Class ClsStress_Euro
    Inherits StressBase
    Implements IStressStandard

#Region "Constructors"
    ''' <summary>
    ''' Builds the UI entries, default settings and report Parameter labels. The Parameters must be
    ''' created in dependency order because many descriptions interpolate earlier Parameters: Lpq
    ''' embeds Aq, Sreqd embeds My and Fy, and Kx embeds Xx. Each referenced label therefore has to
    ''' exist before the one that uses it.
    ''' </summary>
    Public Sub New()
        Title = "Standard: EN 1993-3-2"
        ' The entry shows the short standard name as its value and the full Eurocode part title as
        ' its help text; the description repeats the short name.
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Eurocode 3 - Design of Steel structures:  Part 3-2: Towers, masts and chimneys", NameOf(TitleUI)) With {
            .Description = Title
        }


        ' Tooltip for the fabrication quality dropdown; MultiLine joins the class lines into one
        ' text.
        TT_Class = MultiLine({"Fabrication quality class: ",
                             "    A      Excellent",
                             "    B      High",
                             "    C      Normal"})
        ' The dropdown takes its items from Fab_ClassList, whose getter also forces an invalid
        ' Fab_Class back to "C" whenever the list is read.
        Fab_ClassUI = New UIDropDown(Me, NameOf(Fab_Class), "Class", TT_Class, NameOf(Fab_ClassUI)) With {
            .Description = "Fabrication Quality Class (A=Excellent, B=High, C=Normal)",
            .BindItemSource = NameOf(Fab_ClassList)
            }
        ' Tooltip for the bolt spacing multiple: 10 and 5 are the suggested limits, and 0 switches
        ' the maximum spacing check off.
        TT_Flg = MultiLine({"Recommended flange Ctr to Ctr bolt spacing per EN 13084 Para 6.4.2(4): ",
                           "    10 - 10*Bolt diameter is recommended as a maximum spacing",
                           "     5 - No more than 5*Bolt diameters is recommended if leakage is a concern",
                           "     0 - Do not perform any max bolt spacing check"})
        ' The multiple is dimensionless with two decimals; Validate flags any value above 10.
        FlangeMaxBoltSpacingUI = New UIEntry(Me, NameOf(FlangeMaxBoltSpacingMultiple), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places2, "Bspace",
                                            TT_Flg, NameOf(FlangeMaxBoltSpacingUI)) With {
            .Description = "Flange Max Bolt spacing in terms of # of bolt diameters"
            }

        ' When checked, hot properties are ambient database values times the EN 1993-1-2 reduction
        ' factor for the steel temperature, instead of the database's own elevated-temperature
        ' values.
        UseMatlReductionFactor = New Units.Boolean(Me, "RedFac",
                                             "Use Material Property reduction per EN 1993-1-2 Table 3.1 or Table C.1",
                                             "If checked the material properties at elevated temperatures are to follow the method in EN 1993-1-2:2005 for reducing properties, rather than using the properties in the ValretroStack database. The ambient properties are taken from the ValretroStack database and then multiplied by the reduction factor based upon carbon steel temperature from Table 3.1 or stainless steel from Table C.1",
                                             NameOf(UseMatlReductionFactor))

        ' Visible only while UseMatlReductionFactor is checked; Validate adds a warning every time
        ' it runs with this option on.
        UseYieldReduction = New Units.Boolean(Me, "UseYield", "Use Yield Stress Reduction per EN 1993-1-2 Table 3.1 or Table C.1",
                                        "If checked the yield stress reduction per EN 1993-1-2 Table 3.1 or Table C.1 for some stainless materials will use the Effective Yield Stress Reduction rather than the Proportional Limit. The yield stress reduction is less conservative and should only be used in special cases such as when there is a fire that will only occur for a short duration. It is recommended that this option be unchecked to be more conservative, unless the designer has a good basis for utilizing this less conservative approach.",
                                        NameOf(UseYieldReduction)) With {
            .SetVisibility = Function(x As ClsStress_Euro) x.UseMatlReductionFactor
            }

        ' From here the Parameters hold only a symbol and a description with an equation or table
        ' reference. They carry no numbers and serve as column headings and note lines in the
        ' report tables.
        Aq = New Parameter(Subscript("a", "q"), $"Param based on Fab Quality [{Ref.Tbl} D.5]")
        Lpq = New Parameter(Subscript("λ", "pq"), $"({Aq}/(1-B)){Superscript("", "0.5")} [{Ref.Eqn} 8.16]")
        Lqo = New Parameter(Subscript("λ", "qo"), $"0.4 [{Ref.Eqn} D.26]")
        Cxb = New Parameter(Subscript("C", "xb"), $"Meridional Param [{Ref.Tbl} D.1]")
        D = New Parameter("D", "Outer Diameter of Stack")
        Thk = New Parameter("t", "Corroded Thickness of shell")
        rm = New Parameter(Subscript("r", "m"), "Mean radius of shell")
        L = New Parameter("l", "Distance between stiffeners")
        Fyk = New Parameter(Subscript("f", "yk"), "Yield stress")
        We = New Parameter(Subscript("w", "e"), "Wind Pressure at Elevation")
        Ls = New Parameter(Subscript("L", "s"), "1/2 of distance each side of stiffener")
        ' Written as Me.My because My is also a Visual Basic keyword; the field is declared as
        ' [My].
        Me.My = New Parameter(Subscript("M", "y"), $"Moment: 0.5•{rm.Superscript("2")}•{We}•{Ls}")
        Fy = New Parameter(Subscript("F", "y"), "Yield Stress")

        ' M and V label the moment and vertical load columns of the buckling summary tables.
        M = New Parameter("M", "Moment at Elevation")
        V = New Parameter("V", "Vertical Load at Elevation")

        ' Sact and Sreqd label the ring section modulus columns in StiffeningRingStatic, where
        ' Sreqd is computed as 12·Mom/(yield/1.1).
        Sact = New Parameter(Subscript("S", "act"), "Actual Section Modulus of Ring+Shell")
        Sreqd = New Parameter(Subscript("S", "reqd"), $"{Me.My}/({Fy}/1.1)")

        ' Qs is described as a zero internal vacuum; the circumferential stress label FqEd uses
        ' (Qeq+Qs)·r/t.
        Qs = New Parameter(Subscript("q", "s"), $"Internal vacuum: 0 [{Ref.Eqn} D.30]")
        Cq = New Parameter(Subscript("C", "q"), $"Ext Buckling Fac Short Cyl [{Ref.Tbl} D.3]")
        W = New Parameter("w", $"Length Param: l/(r•t)^0.5 [{Ref.Eqn} D.1]")
        Kw = New Parameter(Subscript("K", "w"), $"0.46•(1+0.1•({Cq}*r/(w•t)){Superscript("", "0.5")} [{Ref.Eqn} D.29]")
        Qw_max = New Parameter(Subscript("q", "w_max"), $"Max Wind Pressure [{Ref.Eqn} D.28]")
        Qeq = New Parameter(Subscript("q", "eq"), $"{Kw}•{Qw_max} [{Ref.Eqn} D.28]")
        SqRcr = New Parameter(Subscript("σ", "qRcr"), $"Elas Crit Circ Bucklng Stress [{Ref.Eqn} D.1.3.1]")
        Lq = New Parameter(Subscript("λ", "q"), $"({Fyk}/{SqRcr}){Superscript("", "0.5")} [{Ref.Eqn}8.17]")
        FxEN = New Parameter(Subscript("f", "xEN"), $"Axial Stress: V/A [{Ref.Eqn} D.12]")
        FxEM = New Parameter(Subscript("f", "xEM"), $"Bending Stress: M / S [{Ref.Eqn} D.12]")
        FxEd = New Parameter(Subscript("f", "xEd"), $"Total Stress: {FxEN} + {FxEM} [{Ref.Eqn} D.12]")
        FqEd = New Parameter(Subscript("f", "qEd"), $"Circum Stress: ({Qeq}+{Qs})*(r/t) [{Ref.Eqn} D.30]")
        Xq = New Parameter(Subscript("Χ", "θ"), $"Buckling Red Fac's [{Ref.Eqn} 8.13-8.15]")
        SqRk = New Parameter(Subscript("σ", "qRk"), $"{Xq} • fyk [{Ref.Eqn} 8.12]")
        SqRd = New Parameter(Subscript("σ", "qRd"), $"Buckling Resistance: {SqRk}/SF [{Ref.Eqn} 8.11]")


        ' Meridional chain as labelled: Cx feeds SxRcr, which with Fyk gives slenderness Lx,
        ' reduction factor Xx, characteristic SxRk and design resistance SxRd = SxRk/SF.
        Cx = New Parameter(Subscript("C", "x"), $"Meridional Param: [{Ref.Eqn} D.2 to D.13]")
        SxRcr = New Parameter(Subscript("σ", "xRcr"), $"0.605•E•{Cx}•(t/r) [{Ref.Eqn} D.2]")
        Xx = New Parameter(Subscript("Χ", "x"), $"Buckling Red Fac's [{Ref.Eqn} 8.13-8.15]")
        SxRk = New Parameter(Subscript("σ", "xRk"), $"{Xx}•{Fyk} [{Ref.Eqn} 8.12]")
        SxRd = New Parameter(Subscript("σ", "xRd"), $"Buckling Resistance: {SxRk}/SF [{Ref.Eqn} 8.11]")
        SxEd = New Parameter(Subscript("σ", "xEd"), $"Meridional stress{Xx}•{Fyk} [{Ref.Eqn} 8.12]")
        SxEM = New Parameter(Subscript("σ", "xEM"), $"Tubular Global Bending [{Ref.Eqn} 8.12]")
        ' Kx, Kq and Ki are the exponents and coefficient shown in the UR2 interaction expression
        ' of Actual_Stress_Table.
        Kx = New Parameter(Subscript("k", "x"), $"Buckling Param: 1 + {Xx.Superscript("2")} [{Ref.Eqn} 8.20]")
        Kq = New Parameter(Subscript("k", "q"), $"Buckling Param: 1 + {Xq.Superscript("2")} [{Ref.Eqn} 8.21]")
        Ki = New Parameter(Subscript("k", "i"), $"Buckling Param: {Superscript($"({Xx}•{Xq})", "2")} [{Ref.Eqn} D.49]")
        ' Q(0) is called here only to build description text, so this note always shows a quality
        ' value of 0; the meridional table creates its own Q from the first element.
        Dwk = New Parameter(Subscript("D", "wk"), $"Imperfect Amp: (1/{Q(0)})•{Superscript("(r•t)", "0.5")} [{Ref.Eqn} D.15]")
        Ax = New Parameter(Subscript("a", "x"), $"0.83/[1+2.2•{Superscript($"({Dwk}/t)", ".88")}] [{Ref.Eqn} D.14a/b]")
        Lx = New Parameter(Subscript("L", "x"), $"({Fyk}/{SxRcr}){Superscript("", "0.5")} [{Ref.Eqn} 8.17]")
        Lpx = New Parameter(Subscript("Lp", "x"), $"({Ax}/(1-B))^0.5 [{Ref.Eqn} 8.16]")

        Lxo = New Parameter(Subscript("λ", "xo"), $"0.2+0.1•({SxEM}/{SxEd}) [{Ref.Eqn} D.17]")
        Cqs = New Parameter(Subscript("C", "qs"), $"Ext Buckling Fac Med Cyl [{Ref.Tbl} D.4]")

        ' Defaults are a maximum bolt spacing of 10 diameters, the spacing check enabled, and
        ' moment eccentricity included. Code_Stress "EURO" is also the key segment FileIO appends
        ' to its prefix.
        FlangeMaxBoltSpacingMultiple = 10
        DisableFlangeMaxBoltSpacing.Value = False
        InclMomEcc.Value = True
        Code_Stress = "EURO"
        Header = "Stress EN 1993-3-2"

        ' The reduction option starts off; UseYieldReduction keeps the default of its
        ' Units.Boolean.
        UseMatlReductionFactor.Value = False

        ' Validation is switched on only after all defaults above have been assigned.
        DisableValidation = False
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Backing field for Fab_Class, read directly by the getter so reads raise no events.
    ''' </summary>
    Private _Fab_Class As String
    ''' <summary>
    ''' Tooltip texts, built once in the constructor and passed to the UI entries.
    ''' </summary>
    Private TT_Class, TT_Flg As String
    ''' <summary>
    ''' Label-only report Parameters; see the constructor for the order in which they must be
    ''' created.
    ''' </summary>
    Public Aq, Lpq, Lqo, Cxb, D, Thk, rm, L, Fyk, We, Ls, [My], Fy, M, V, Sact, Sreqd, Qs, Cq, W, Kw, Qw_max, Qeq, SqRcr, Lq, FxEN, FxEM, FxEd, FqEd, Xq, SqRk, SqRd, Cx, SxRcr, Xx, SxRk, SxRd, SxEd, SxEM, Kx, Kq, Ki, Dwk, Ax, Lx, Lpx, Lxo, Cqs As Parameter
    Public Property Title As String
    Public Property TitleUI As UIEntry
    ''' <summary>
    ''' Each assignment notifies bindings and re-runs Validate, which returns at once while
    ''' DisableValidation is True.
    ''' </summary>
    Public Property Fab_Class As String
        Get
            Return _Fab_Class
        End Get
        Set(value As String)
            _Fab_Class = value
            RaisePropertyChanged("Fab_Class")
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The getter has a side effect. Any Fab_Class other than A, B or C, including Nothing, is
    ''' replaced by "C" through the setter, which raises PropertyChanged and calls Validate.
    ''' </summary>
    Public ReadOnly Property Fab_ClassList As List(Of String)
        Get
            Select Case Fab_Class
                Case "A", "B", "C"
                Case Else
                    Fab_Class = "C"
            End Select
            ' A new list is built on each read; the three classes and their order are fixed.
            Return New List(Of String) From {"A", "B", "C"}
        End Get
    End Property
    Public Property Fab_ClassUI As UIDropDown
    Public Property FlangeMaxBoltSpacingUI As UIEntry
    Public Property UseMatlReductionFactor As Units.Boolean
    Public Property UseYieldReduction As Units.Boolean
#End Region

#Region "Methods"
    ''' <summary>
    ''' Copies the Euro-specific settings and then lets CloneBase copy the StressBase state into the
    ''' new object. Assigning cs.Fab_Class also runs Validate on the copy.
    ''' </summary>
    Public Function Clone() As ClsStress_Euro
        Dim cs = New ClsStress_Euro()
        cs.Title = Title
        cs.Fab_Class = Fab_Class
        cs.UseMatlReductionFactor.Value = UseMatlReductionFactor.Value
        cs.UseYieldReduction.Value = UseYieldReduction.Value
        CloneBase(cs)
        Return cs
    End Function
    ''' <summary>
    ''' The entries offered for editing, returned in this order; the Parameter labels are never part
    ''' of this list.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, Fab_ClassUI,
                FlangeMaxBoltSpacingUI,
                InclMomEcc, UseMatlReductionFactor, UseYieldReduction,
                IsDetailedOutput}
        End Get
    End Property

    ''' <summary>
    ''' Re-entrancy guard: DisableValidation is set True on entry, so Validate calls triggered by
    ''' setters or RaisePropertyChangedAll return immediately; it is set False again at the end.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        Header = "Euro Stress"

        ValidateBase()
        ' Flags FlangeMaxBoltSpacingMultiple when it exceeds 10; both 0 (no check) and 5 meet the
        ' limit.
        ValueMeets(NameOf(FlangeMaxBoltSpacingMultiple), FlangeMaxBoltSpacingMultiple, "<=", 10.0, PublicUnits.Unit.None.Places2, Header, "", True, True, 0.01)

        ' The Units.Boolean is tested directly as a condition; the advisory warning is added on
        ' every validation while the option is checked.
        If UseYieldReduction Then UseYieldReduction.AddWarning("It is recommended to only use the yield stress reduction in special circumstances, it's more conservative to use the proportional limit")

        ' All properties are notified once at the end rather than after each individual change.
        RaisePropertyChangedAll()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Base fields are handled first, then the Euro fields under the prefix plus Code_Stress and a
    ''' dot. For example, prefix "STRESS." gives the key "STRESS.EURO.FAB_CLASS". Defaults are "C"
    ''' for the class and False for both options.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStressStandard.FileIO
        FileIOStressBase(prefix)
        prefix += Code_Stress & "."
        LineIO(prefix & "FAB_CLASS", Fab_Class, "C")


        UseMatlReductionFactor.All.LineIO(prefix & NameOf(UseMatlReductionFactor), False)
        UseYieldReduction.All.LineIO(prefix & NameOf(UseYieldReduction), False)
    End Sub
    ''' <summary>
    ''' Fills Combos with service-load combinations in EN 1990 Annex A style. Every combination uses
    ''' acceptance 1.1 and passes IsGuyed through to AddGuyorSelf. Combos.ASD is set False and
    ''' Automatic True before any combination is added. Seismic combinations follow only when a
    ''' seismic code is selected.
    ''' </summary>
    Public Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean, IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        Dim addEC As Boolean = True
        Dim LoadFacs As ClsLoadFac_Collection
        Dim acceptance As Double = 1.1

        'We're using Service Loads in this method so use ASD combos, ASD and WSD combos have equal start but then are different, so AllSvcCombos contains all combos for either one
        Dim AddDisc = False
        Combos.ASD = False
        Combos.Automatic = True


        '*** WIND COMBINATIONS ***
        Combos.Description.Add("Wind Combinations:")
        ' svcConvFac divides the wind, live and operating factors of the second set A combination
        ' only. With ultimate wind it is 1.5, so wind becomes 1.5/1.5 = 1.0 and live 0.9/1.5 =
        ' 0.6. With service wind it is 1.0 and the factors stay 1.5 and 0.9.
        Dim svcConvFac As Double = 0
        Dim IsASD As Boolean = Codes.WindConversion.ASD
        Select Case IsASD
            Case False
                Combos.Description.Add("  Ultimate wind loads specified, Since EN 1990 Appendix A combinations are based upon Service Loads we need to divide the wind loads by 1.5 to get them to a comparable Service Load basis.")
                svcConvFac = 1.5
            Case True
                Combos.Description.Add("  Service wind loads specified, use combos per EN 1990 Appendix A")
                svcConvFac = 1.0
        End Select

        ' Set A dead-only combination with a dead factor of 0.9.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(0.9)
        ' The label is the factor collection's text with the set prefix. The two flags are True,
        ' False for strength combinations and False, True for the serviceability ones.
        Combos.AddGuyorSelf(LoadFacs.Combo_String("A: "), True, False, acceptance, LoadFacs, IsGuyed)


        ' Set A with wind: dead 1.1, and wind, live and operating factors scaled by svcConvFac.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(1.1)
        LoadFacs.AddWind(1.5 / svcConvFac)
        LoadFacs.AddLive(1.5 * 0.6 / svcConvFac)
        LoadFacs.AddOper(1.5 * 0.6 / svcConvFac)
        Combos.AddGuyorSelf(LoadFacs.Combo_String("A: "), True, False, acceptance, LoadFacs, IsGuyed)

        ' Set B uses fixed factors and does not use svcConvFac: dead 1.35, wind 1.5, and live and
        ' operating 0.9.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(1.35)
        LoadFacs.AddWind(1.5)
        LoadFacs.AddLive(1.5 * 0.6)
        LoadFacs.AddOper(1.5 * 0.6)
        Combos.AddGuyorSelf(LoadFacs.Combo_String("B: "), True, False, acceptance, LoadFacs, IsGuyed)

        ' Set B dead-only combination at factor 1.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(1)
        Combos.AddGuyorSelf(LoadFacs.Combo_String("B: "), True, False, acceptance, LoadFacs, IsGuyed)

        ' Set C: unit dead, wind 1.3, and live and operating at 0.78.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(1)
        LoadFacs.AddWind(1.3)
        LoadFacs.AddLive(1 * 0.78)
        LoadFacs.AddOper(1 * 0.78)
        Combos.AddGuyorSelf(LoadFacs.Combo_String("C: "), True, False, acceptance, LoadFacs, IsGuyed)

        ' Serviceability combination: unfactored dead plus wind.
        LoadFacs = New ClsLoadFac_Collection()
        LoadFacs.AddDead(1)
        LoadFacs.AddWind(1)
        Combos.AddGuyorSelf(LoadFacs.Combo_String("Serviceability: "), False, True, acceptance, LoadFacs, IsGuyed)


        '*** SEISMIC COMBINATIONS ***
        If Codes.Code_Seismic <> "Code_Seismic_None" Then
            ' This block runs only when Codes.Code_Seismic is anything other than
            ' "Code_Seismic_None".
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            Dim svcConvFSeismic As Double
            ' A seismic basis of "ASD" multiplies the seismic factor by 1.5; any other basis value
            ' uses 1.0.
            Select Case Codes.SeismicDescriptions.Basis
                Case "ASD"
                    Combos.Description.Add("   Seismic code are based upon service loads, and EN 1990 Table A1.3 combinations")
                    Combos.Description.Add("   assume ultimate loads, so we multiply loads by 1.5 to simulate ultimate loads")
                    svcConvFSeismic = 1.5
                Case Else
                    Combos.Description.Add("   Seismic code is based upon ultimate loads, and so are the EN 1990 Table A1.3 combinations,")
                    Combos.Description.Add("   so we use the factors from that table")
                    svcConvFSeismic = 1.0
            End Select


            ' Dead, live and operating at 1.0 with the scaled seismic factor; both strength
            ' seismic combinations use an empty label prefix.
            LoadFacs = New ClsLoadFac_Collection()
            LoadFacs.AddDead(1)
            LoadFacs.AddSeismic(1 * svcConvFSeismic)
            LoadFacs.AddLive(1)
            LoadFacs.AddOper(1)
            Combos.AddGuyorSelf(LoadFacs.Combo_String(""), True, False, acceptance, LoadFacs, IsGuyed)

            ' Dead plus scaled seismic, without live or operating loads.
            LoadFacs = New ClsLoadFac_Collection()
            LoadFacs.AddDead(1)
            LoadFacs.AddSeismic(1 * svcConvFSeismic)
            Combos.AddGuyorSelf(LoadFacs.Combo_String(""), True, False, acceptance, LoadFacs, IsGuyed)

            ' The serviceability seismic combination uses factor 1 whatever the seismic basis.
            LoadFacs = New ClsLoadFac_Collection()
            LoadFacs.AddDead(1)
            LoadFacs.AddSeismic(1)
            Combos.AddGuyorSelf(LoadFacs.Combo_String("Serviceability: "), False, True, acceptance, LoadFacs, IsGuyed)

        End If
        ' The disclaimer is added only when AddDisc is True.
        If AddDisc Then Combos.AddDisclaimer()
    End Sub
    ''' <summary>
    ''' For each combination flagged Stress, builds one element stress per riser element and updates
    ''' both the per-element worst set and the elevation worst records. It then appends a buckling
    ''' summary, a secondary-moment check, and meridional and circumferential tables for that
    ''' combination. Non-lift runs put a worst-case summary over all combinations before these.
    ''' Returns the output with ElemStress.Result.
    ''' </summary>
    Public Overrides Function ActualStresses(TOCLevel As Integer) As OutputResult
        'Build the output headings based upon the PrimaryLoads and ComboLoads
        'There will be different headings for the primary and secondary loads and different values used
        Dim output As New ClsOutput_Collection
        ' Element index j is used to line up RisElems with WindPress, ElemStress and
        ' WorstRisStresses, so all of these must follow the same element order.
        Dim RisElems As ClsRisElem_Collection = RiserSelected.RisElems
        Dim r As String = RiserSelected.Name
        Dim config As ClsConfig = FEA.Config

        Dim ElemStress As New ClsStress_Elem_Euro_Collection
        ' One blank slot per element, so worst results can be replaced by index as combinations
        ' are processed.
        ElemStress.CreateBlanks(RisElems.Count)

        Dim corroded As Boolean = FEA.Config.Corroded
        Dim VertBase As Double
        Dim VertCritBase As Double

        For i = 0 To ComboLoads.Count - 1

            Dim Combo As ClsLoadCombo = ComboLoads(i)


            ' Combinations not flagged Stress produce no rows, worst records or tables.
            If Combo.Stress Then

                'Get Safety factor for this combo
                Dim SafetyFactor As Double = Combo.SF.Places4.Value
                ' A safety factor within 0.0001 of zero falls back to 1.5 when the combination
                ' collection is ASD, and to 1 otherwise.
                If SafetyFactor.IsZero(0.0001) Then SafetyFactor = If(ComboLoads.ASD, 1.5, 1)
                Dim isHot As Boolean = Combo.Config.IsHot

                'Create a temporary Elem Stress collection
                Dim combElemStress As New ClsStress_Elem_Euro_Collection

                'Load # - Primary Load includes case and direction, so add Primary + combo # to get Load # for this particular combo
                Dim LoadNum As Integer = PrimaryLoads.Count + i
                ' Load numbers follow the primary loads. With 4 primary loads and i = 2, LoadNum
                ' is 6 and the 1-based LoadNumS is "7", which is the load number passed to
                ' GetForces.
                Dim LoadNumS As String = (LoadNum + 1).ToString
                For j = 0 To RisElems.Count - 1
                    Dim RisElem As ClsRisElem = RisElems(j)

                    'Get Elevation which may need to be translated for Lift analysis
                    Dim RisElev As Double = RisElem.Elevation
                    ' Bottom elevation of the element's member, used for the non-lift elevation
                    ' and for the ElBot of the worst record.
                    Dim memberBot As Double = RisElems.ElBot(RisElem)
                    Dim member As ClsMemb = FEA.Members.GetMembNum(RisElem.MembNum)
                    Dim EndForce As ClsMembEndForce
                    ' A lift analysis reads end forces with second argument 1 and other analyses
                    ' with 2; the remaining arguments are identical.
                    If IsLiftAnal Then
                        EndForce = FEA.MemberEndForces.GetForces(member.Num, 1, CInt(LoadNumS), 0)
                    Else
                        EndForce = FEA.MemberEndForces.GetForces(member.Num, 2, CInt(LoadNumS), 0)
                    End If

                    ' A lift analysis uses the element elevation, other analyses use the member
                    ' bottom; both are shifted by Elev_Adj.
                    Dim Elev As Double = If(IsLiftAnal, RisElev + RisElems.Elev_Adj, memberBot + RisElems.Elev_Adj)
                    ' Resultant of the two bending components; for example, My = 3 and Mz = 4 give
                    ' a moment of 5.
                    Dim Mom As Double = (EndForce.My ^ 2 + EndForce.Mz ^ 2) ^ 0.5
                    ' The vertical load is the negated axial force, so compression at the member
                    ' bottom is positive.
                    Dim Vert As Double = -EndForce.Fx 'Vertical needs to have the opposite sign of Axial Load on the bottom of the member

                    'Moment Eccentricity
                    If InclMomEcc Then
                        ' The element centroid offset for the corroded or uncorroded state is
                        ' applied through the vertical load, adding |Vert·e| to the moment
                        ' magnitude.
                        Dim e As Double = RisElem.Dist_Centroid(corroded)
                        Dim Mom_ecc As Double = Abs(Vert * e)
                        Mom += If(Mom < 0, -Mom_ecc, Mom_ecc) 'Add if the moment is positive, subtract if moment is negative - this will result in the highest moment 
                    End If

                    'WindPress
                    Dim wp As Double = If(WindPress IsNot Nothing, If(WindPress.Count > 0, WindPress(j), 0.0), 0.0)

                    ' The wind pressure read just above is 0 when WindPress is Nothing or empty,
                    ' and otherwise WindPress(j). Inputs go in metric: vertical load times 4.44823
                    ' newtons per pound-force, and the pound-inch moment times 4.44823 and
                    ' 0.304801/12 (0.0254 m per inch) to N•m. Wind pressure and internal pressure
                    ' are converted to kPa.
                    Dim act_stress As New ClsStress_Elem_Euro(Elev, CInt(LoadNumS), RisElem, corroded, isHot, Fab_Class, SafetyFactor,
                                                              Vert * 4.44823,
                                                              Mom * 4.44823 * 0.304801 / 12,
                                                              0, wp * PublicUnits.Unit.WindPress.Psf_KPa.Metric_Per_English, 0,
                                                              RisElem.Press * PublicUnits.Unit.Stress.Psi_KPa.Metric_Per_English, 4, 3)

                    'Critical Force
                    If j = RisElems.Count - 1 Then
                        ' Only the last element (j = Count - 1) supplies the base vertical load
                        ' and the critical load Ncrit used in the secondary-moment check after the
                        ' element loop.
                        VertBase = Vert * 4.44823
                        VertCritBase = act_stress.Ncrit
                    End If

                    ' Unity_Ratio drives both the per-element worst selection and the elevation
                    ' worst record.
                    Dim Unity As Double = act_stress.Unity_Ratio

                    'Keep the worst stress of all combinations for this element
                    Dim oldStress As ClsStress_Elem_Euro = ElemStress(j)
                    ' Slot j keeps whichever of the stored and new stress has the larger
                    ' Unity_Ratio; a tie keeps the stored one.
                    ElemStress.SetItem(Find_Worst_Act_Stress(oldStress, act_stress), j)

                    ' The per-combination collection keeps every element, so this combination's
                    ' tables show all rows and not just the worst ones.
                    combElemStress.Add(act_stress)

                    'Add to worst stress for elevation overall worst stresses
                    Dim wrs As New ClsWorstRisStress
                    ' The elevation worst record always names Buckling as the controlling case and
                    ' carries this combination's unity ratio and long description.
                    With wrs
                        .ElTop.Feet.Value = RisElev
                        .ElBot.Feet.Value = memberBot
                        .LoadNum.All.Value = CDbl(LoadNumS)
                        .LoadCase = Combo.Desc_Long
                        .ControllingCase = "Buckling"
                        .Ratio.Places3.Value = Unity
                    End With
                    ' CheckWorst on element j's record decides whether this entry replaces the one
                    ' already stored there.
                    WorstRisStresses(j).CheckWorst(wrs)
                Next

                ' Heading suffixes add the lift angle in a lift analysis; AddLoad1 also cites EN
                ' 1993-1-6.
                Dim AllLoadDesc As String = If(IsLiftAnal, $", Ld # {LoadNumS}, Angle = {config.RiserAngle} Deg", $", Load # {LoadNumS}")
                Dim AddLoad1 As String = If(IsLiftAnal, $" Per EN 1993-1-6:2007, Load # {LoadNumS}, Lift Angle = {config.RiserAngle} Deg", $" Per EN 1993-1-6:2007, Load # {LoadNumS}")

                'Now build the Report Table for this load combination
                output.Add(Actual_Stress_Table(TOCLevel + 1, $"{r}Buckling Summary{AllLoadDesc}", $"{r}Buckling Summary{AddLoad1}",
                                 $"Load Combination #{LoadNumS} {Combo.Desc_Long} ({Combo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Combo.SF.Places4}", combElemStress, IsLiftAnal, False))

                'Now I need to Determine if Secondary Moments need to be Considered
                Dim VertM As New Parameter(Subscript("N", "b"), $"Design Value of Total Vertical Load at Base [{Ref.Eqn} 5.5]", VertBase / 1000, "METRIC", PublicUnits.Unit.Force.Kip_KN)
                ' The base vertical load and its critical value, both in newtons, are divided by
                ' 1000 to kN before their ratio is formed.
                Dim VertCrit As New Parameter(Subscript("N", "crit"), $"Elastic Critical Value for Failure at Base: {SxRcr}•A [{Ref.Eqn} 5.5]", VertCritBase / 1000, "METRIC", PublicUnits.Unit.Force.Kip_KN)
                ' Example: Nb = 500 kN and Ncrit = 4000 kN give a ratio of 0.125, which is above
                ' 0.1.
                Dim n As New Parameter(Subscript("N", "ratio"), $"Ratio: {VertM}/{VertCrit} [{Ref.Eqn} 5.3]", (VertM / VertCrit), PublicUnits.Unit.None.Places4, "ENGLISH")


                Dim s2ndaryOutput As New ClsOutput_Collection
                Dim Status As String
                ' A ratio above 0.1 passes only when the global settings record a nonlinear
                ' analysis; otherwise the status is FAIL with a request to rerun. A ratio of 0.1
                ' or less always passes.
                If n > 0.1 Then
                    If GlobalValretroStack.StackSys.Settings.Nonlinear Then
                        s2ndaryOutput.AddLine($"Since {n} > 0.1 then Secondary Moments Must be considered, but since a non-linear analysis", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        s2ndaryOutput.AddLine($"has been performed then the consideration of secondary moments has already been addressed.", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        Status = "PASS"
                    Else
                        s2ndaryOutput.AddLine($"Since {n} > 0.1 then Secondary Moments must be considered.  Please re-run and perform", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        s2ndaryOutput.AddLine($"a non-linear analysis so that Secondary moments will be considered in the analysis.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        Status = "FAIL"
                    End If
                Else
                    Status = "PASS"
                    s2ndaryOutput.AddLine($"Since {n} ≤ 0.1 then Secondary Moments need not be considered.", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                End If
                ' This header's status reflects only the secondary-moment outcome; the returned
                ' result comes from ElemStress alone.
                output.AddHdr(2, $"Secondary Moments{AllLoadDesc}", $"Check to see if Secondary Moments need to be Considered{AllLoadDesc}", $"Per EN 1993-3-2: Para 5.2.3", Status, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                output.AddBlank()
                output.Add({VertM, VertCrit, n})
                output.AddBlank()
                output.Add(s2ndaryOutput)

                ' The meridional and circumferential detail tables use this combination's
                ' elements, not the worst-case set.
                output.Add(Actual_Stress_Meridional_Table($"Meridional Buckling{AllLoadDesc}", $"Meridional Buckling{AddLoad1}",
                                                          $"Load Combination #{LoadNumS} {Combo.Desc_Long} ({Combo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Combo.SF.Places4}",
                                                                                          combElemStress, IsLiftAnal))

                output.Add(Actual_Stress_Circum_Table($"Circumferential Buckling{AllLoadDesc}", $"Circumferential Buckling{AddLoad1}",
                                                      $"Load Combination #{LoadNumS} {Combo.Desc_Long} ({Combo.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Combo.SF.Places4}",
                                                                                 combElemStress, IsLiftAnal))
            End If
        Next

        ' A lift analysis returns only the per-combination output. Otherwise the worst-case
        ' summary over all combinations, with a Load Case column, comes first.
        Dim final As New ClsOutput_Collection
        If IsLiftAnal Then
            final.Add(output)
        Else
            final.Add(Actual_Stress_Table(TOCLevel, $"{r}Compressive Stress Summary", $"{r}Compressive Stresses per EN 1991-1-6, Worst Case",
                                          "Highest Unity ratios for each member and the load case that produces it.", ElemStress, IsLiftAnal, True))
            final.Add(output)
        End If

        ' The result comes from ElemStress, so it reflects the worst stress per element across
        ' every stress combination.
        Return New OutputResult(final, ElemStress.Result)
    End Function
    ''' <summary>
    ''' Builds a label-only Parameter whose description shows the given quality value; no value is
    ''' stored in it.
    ''' </summary>
    Private Function Q(Optional Quality As Double = 0) As Parameter
        Return New Parameter("Q", $"Quality Parameter: {Quality} [{Ref.Tbl} D.2]")
    End Function
    ''' <summary>
    ''' Turns each element stress into table columns. Moments, forces and stresses stored in N•m, N
    ''' and Pa are divided down to kN•m, kN and MPa. ShowLoadcase adds the Load Case column used by
    ''' the worst-case summary.
    ''' </summary>
    Private Function Actual_Stress_Table(_TOCLevel As Integer, TOC_Entry As String, Title_Line1 As String, Title_Line2 As String, ElemStress As ClsStress_Elem_Euro_Collection, LiftAnal As Boolean, ShowLoadcase As Boolean) _
                                        As ClsOutput_Collection
        Dim out_elev As New List(Of Double)
        Dim out_moment As New List(Of Double)
        Dim out_vert As New List(Of Double)
        Dim out_actFxEN As New List(Of Double)
        Dim out_actFxEM As New List(Of Double)
        Dim out_actFxEd As New List(Of Double)
        Dim out_actFqEd As New List(Of Double)
        Dim out_actSxRd As New List(Of Double)
        Dim out_actSqRd As New List(Of Double)
        Dim out_Kx As New List(Of Double)
        Dim out_Kq As New List(Of Double)
        Dim out_UR_Buckling As New List(Of Double)
        Dim out_UR1 As New List(Of Double)
        Dim out_UR2 As New List(Of Double)
        Dim out_Lnum As New List(Of Integer)

        For Each AStress In ElemStress
            With AStress
                out_elev.Add(.ElBot) 'Value can change if using lift analysis
                out_moment.Add(.Moment / 1000) 'convert N•m to kN•m
                out_vert.Add(.Vertical / 1000) 'convert N to kN
                out_actFxEN.Add(.F_xEN / 1000000.0) ' Pa to Mpa
                out_actFxEM.Add(.F_xEM / 1000000.0) ' Pa to Mpa
                out_actFxEd.Add(.F_xEd / 1000000.0) ' Pa to Mpa
                out_actFqEd.Add(.F_qEd / 1000000.0) ' Pa to Mpa
                out_actSxRd.Add(.SS_xRd / 1000000.0) ' Pa to Mpa
                out_actSqRd.Add(.SS_qRd / 1000000.0) ' Pa to Mpa
                out_Kx.Add(.Kx)
                out_Kq.Add(.Kq)
                ' The list names differ from the columns they feed: Unity_Ratio1 goes to UR1,
                ' Unity_Ratio2 to UR2, and Unity_Ratio to URMax.
                out_UR_Buckling.Add(.Unity_Ratio1)
                out_UR1.Add(.Unity_Ratio2)
                out_UR2.Add(.Unity_Ratio)

                out_Lnum.Add(.LoadNum)
            End With
        Next
        ' UR1 is the larger of the meridional and circumferential stress ratios, UR2 is the
        ' interaction expression using Kx, Kq and Ki, and URMax is the larger of the two.
        Dim UR1 As New Parameter(Subscript("UR", "1"), $"Max[({FxEd}/{SxRd}), ({FqEd}/{SqRd})]   [{Ref.Eqn} 8.18])")
        Dim UR2 As New Parameter(Subscript("UR", "2"), $"({FxEd}/{SxRd}){Superscript("", $"{Kx}")}-{Ki}({FxEd}/{SxRd})•({FqEd}/{SqRd})+({FqEd}/{SqRd}){Superscript("", $"{Kq}")}  [{Ref.Eqn} 8.19]")
        Dim UR As New Parameter(Subscript("UR", "Max"), $"Max({UR1},{UR2})")

        ' The table is placed at _TOCLevel, so the worst summary sits one level above the
        ' per-combination summaries, which get TOCLevel + 1.
        Dim td As New Add.ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        ' A lift analysis labels the elevation column Elev, other analyses Bot Elev.
        If LiftAnal Then
            td.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, out_elev)
        Else
            td.Cols.AddDouble("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, out_elev)
        End If
        td.Cols.AddDouble(M.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, out_moment, "METRIC")
        td.Cols.AddDouble(V.Parameter, "", PublicUnits.Unit.Force.Kip_KN, out_vert, "METRIC")
        td.Cols.AddDouble(FxEN.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actFxEN, "METRIC")
        td.Cols.AddDouble(FxEM.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actFxEM, "METRIC")
        td.Cols.AddDouble(FxEd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actFxEd, "METRIC")
        td.Cols.AddDouble(FqEd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actFqEd, "METRIC")
        td.Cols.AddDouble(SxRd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actSxRd, "METRIC")
        td.Cols.AddDouble(SqRd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_actSqRd, "METRIC")
        td.Cols.AddDouble(Kx.Parameter, "", PublicUnits.Unit.None.Places3, out_Kx)
        td.Cols.AddDouble(Kq.Parameter, "", PublicUnits.Unit.None.Places3, out_Kq)
        td.Cols.AddDouble(UR1.Parameter, "", PublicUnits.Unit.Unity.Places3, out_UR_Buckling)
        td.Cols.AddDouble(UR2.Parameter, "", PublicUnits.Unit.Unity.Places3, out_UR1)
        td.Cols.AddDouble(UR.Parameter, "", PublicUnits.Unit.Unity.Places3, out_UR2)
        If ShowLoadcase Then td.Cols.AddInteger(out_Lnum, "Load", "Case")


        ' The notes give the symbol and description for each column label.
        td.Notes.Add2Col({M, V, FxEN, FxEM, FxEd, FqEd, SxRd, SqRd, Kx, Kq, UR1, UR, UR2})

        Return td.Output(Nothing, True)
    End Function

    ''' <summary>
    ''' Meridional buckling details for one combination, always placed at contents level 2.
    ''' </summary>
    Private Function Actual_Stress_Meridional_Table(TOC_Entry As String, Title_Line1 As String, Title_Line2 As String,
                                                    ElemStress As ClsStress_Elem_Euro_Collection, LiftAnal As Boolean) As ClsOutput_Collection
        'We need to create a series of lists with 1st column being element names then sets of columns for each load case
        Dim Act_Elev As New List(Of Double)
        Dim out_w As New List(Of Double)
        Dim out_Lstiff As New List(Of Double)
        Dim out_Cxb As New List(Of Double)
        Dim out_Cx As New List(Of Double)
        Dim out_SxRcr As New List(Of Double)
        Dim out_Q As New List(Of Double)
        Dim out_Dwk As New List(Of Double)
        Dim out_Ax As New List(Of Double)
        Dim out_fy As New List(Of Double)
        Dim out_Lxo As New List(Of Double)
        Dim out_Lpx As New List(Of Double)
        Dim out_Lx As New List(Of Double)
        Dim out_Xx As New List(Of Double)
        Dim out_SxRk As New List(Of Double)
        Dim out_SxRd As New List(Of Double)

        For i = 0 To ElemStress.Count - 1
            Dim ares = ElemStress(i)
            With ares
                Act_Elev.Add(.ElBot)
                out_w.Add(.W)
                out_Lstiff.Add(.L)
                out_Cxb.Add(.Cxb)
                out_Cx.Add(.Cx)
                ' SS_xRcr, Fyk, SS_xRk and SS_xRd are held in Pa and shown in MPa; Dwk is held in
                ' metres and shown in mm.
                out_SxRcr.Add(.SS_xRcr() / 1000000.0) ' Pa to Mpa
                out_Q.Add(.Q)
                out_Dwk.Add(.Dwk() * 1000) 'm to mm
                out_Ax.Add(.Ax)
                out_fy.Add(.Fyk / 1000000.0) ' Pa to Mpa
                out_Lxo.Add(.Lxo)
                out_Lpx.Add(.Lpx)
                out_Lx.Add(.Lx)
                out_Xx.Add(.Xx)
                out_SxRk.Add(.SS_xRk / 1000000.0) ' Pa to Mpa
                out_SxRd.Add(.SS_xRd / 1000000.0) ' Pa to Mpa
            End With
        Next

        'Actual_Stress_Meridional_Table
        Dim td As New Add.ClsTableData(Me, 2, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        If LiftAnal Then
            td.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, Act_Elev)
        Else
            td.Cols.AddDouble("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, Act_Elev)
        End If
        td.Cols.AddDouble(W.Parameter, "", PublicUnits.Unit.None.Places1, out_w, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(L.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, out_Lstiff, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Cxb.Parameter, "", PublicUnits.Unit.None.Places1, out_Cxb, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Cx.Parameter, "", PublicUnits.Unit.None.Places2, out_Cx, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Dwk.Parameter, "", PublicUnits.Unit.Length.In_mm, out_Dwk, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Ax.Parameter, "", PublicUnits.Unit.None.Places3, out_Ax, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Fyk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_fy, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Lxo.Parameter, "", PublicUnits.Unit.None.Places3, out_Lxo, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Lpx.Parameter, "", PublicUnits.Unit.None.Places3, out_Lpx, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Lx.Parameter, "", PublicUnits.Unit.None.Places3, out_Lx, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Xx.Parameter, "", PublicUnits.Unit.None.Places3, out_Xx, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SxRcr.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SxRcr, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SxRk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SxRk, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SxRd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SxRd, "METRIC", GlobalVars.UnitsGlobal)

        ' The Q note is built from the first element's Q, so the collection must hold at least one
        ' element, and Q values of the other elements do not appear in the note.
        td.Notes.Add2Col({Ax, Q(ElemStress(0).Q), W, Dwk, Cx, Cxb, Lpx, Lx, Lxo, SxRcr, SxRk, SxRd, Xx, Fyk, L})

        Return td.Output(Nothing, True)
    End Function

    ''' <summary>
    ''' Circumferential buckling details for one combination, always placed at contents level 2.
    ''' </summary>
    Private Function Actual_Stress_Circum_Table(TOC_Entry As String, Title_Line1 As String, Title_Line2 As String,
                                                ElemStress As ClsStress_Elem_Euro_Collection, LiftAnal As Boolean) As ClsOutput_Collection
        'We need to create a series of lists with 1st column being element names then sets of columns for each load case
        Dim Act_Elev As New List(Of Double)
        Dim out_Cq As New List(Of Double)
        Dim out_Cqs As New List(Of Double)
        Dim out_SqRcr As New List(Of Double)
        Dim out_Aq As New List(Of Double)
        Dim out_Lq As New List(Of Double)
        Dim out_Lpq As New List(Of Double)
        Dim out_Lqo As New List(Of Double)
        Dim out_Xq As New List(Of Double)
        Dim out_Kw As New List(Of Double)
        Dim out_FqEd As New List(Of Double)
        Dim out_Qw As New List(Of Double)
        Dim out_Qeq As New List(Of Double)
        Dim out_SqRk As New List(Of Double)
        Dim out_SqRd As New List(Of Double)

        For i = 0 To ElemStress.Count - 1
            Dim ares = ElemStress(i)
            With ares
                Act_Elev.Add(.ElBot)
                out_Cq.Add(.Cq)
                out_Cqs.Add(.Cqs)
                ' Stresses are divided by 1,000,000 from Pa to MPa; the dimensionless factors are
                ' copied unchanged.
                out_SqRcr.Add(.SS_qRcr / 1000000.0) ' Pa to Mpa
                out_Aq.Add(.Aq)
                out_Lq.Add(.Lq)
                out_Lpq.Add(.Lpq)
                out_Lqo.Add(.Lqo)
                out_Xq.Add(.Xq)
                out_Kw.Add(.Kw)
                out_FqEd.Add(.F_qEd / 1000000.0) ' Pa to Mpa
                ' Qw_max and Qeq are added without scaling and displayed through a wind pressure
                ' unit column.
                out_Qw.Add(.Qw_max)
                out_Qeq.Add(.Qeq)
                out_SqRk.Add(.SS_qRk / 1000000.0) ' Pa to Mpa
                out_SqRd.Add(.SS_qRd / 1000000.0) ' Pa to Mpa
            End With
        Next

        'Actual_Stress_Circum_Table
        Dim td As New Add.ClsTableData(Me, 2, TOC_Entry, Title_Line1, Title_Line2, False, True, True)
        If LiftAnal Then
            td.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, Act_Elev)
        Else
            td.Cols.AddDouble("Bot", "Elev", PublicUnits.Unit.Elevation.Places3, Act_Elev)
        End If
        td.Cols.AddDouble(Cq.Parameter, "", PublicUnits.Unit.None.Places2, out_Cq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Cqs.Parameter, "", PublicUnits.Unit.None.Places2, out_Cqs, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Aq.Parameter, "", PublicUnits.Unit.None.Places3, out_Aq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Lq.Parameter, "", PublicUnits.Unit.None.Places3, out_Lq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Lpq.Parameter, "", PublicUnits.Unit.None.Places3, out_Lpq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Kw.Parameter, "", PublicUnits.Unit.None.Places3, out_Kw, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Qw_max.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, out_Qw, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Qeq.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, out_Qeq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(Xq.Parameter, "", PublicUnits.Unit.None.Places4, out_Xq, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(FqEd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_FqEd, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SqRcr.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SqRcr, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SqRk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SqRk, "METRIC", GlobalVars.UnitsGlobal)
        td.Cols.AddDouble(SqRd.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, out_SqRd, "METRIC", GlobalVars.UnitsGlobal)

        td.Notes.Add2Col({Cq, Cqs, Aq, Lq, Lpq, Lqo, SqRk, FqEd, SqRcr, SqRd, Qeq, Qs, Kw, Qw_max})

        Return td.Output(Nothing, True)
    End Function


    ''' <summary>
    ''' Returns the stored stress when its unity ratio is greater or equal, otherwise
    ''' NewActStress.Clone. Because OldActStress is ByRef, the caller's variable also ends up
    ''' holding the returned object.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsStress_Elem_Euro, NewActStress As ClsStress_Elem_Euro) As ClsStress_Elem_Euro
        'Take two actual stresses and return the one with the highest stress, assume both have only axial (vert) stress
        Dim Unity1 As Double = OldActStress.Unity_Ratio
        Dim Unity2 As Double = NewActStress.Unity_Ratio
        If Unity2 > Unity1 Then OldActStress = NewActStress.Clone 'return newactstress if it has a higher unity ratio
        Return OldActStress
    End Function
#End Region

#Region "Reports"
    ''' <summary>
    ''' Checks each stiffening ring's section modulus against the ring moment from wind ovalling,
    ''' then decides whether beam theory applies. The result is FAIL if any ring ratio exceeds 1, or
    ''' if beam theory cannot be used. Element diameters and spacings are in feet and thicknesses in
    ''' inches.
    ''' </summary>
    Public Overrides Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult
        'Setup variables
        Dim results As String = ""

        Dim id_ As New List(Of Object)
        Dim elev_ As New List(Of Object)
        Dim space_ As New List(Of Object)
        Dim secmod_ As New List(Of Object)
        Dim thick_ As New List(Of Object)
        Dim RingNum As New List(Of Integer)
        Dim di As New List(Of Double)
        Dim ri As New List(Of Double)
        Dim ShellWid_Eff As New List(Of Double)
        Dim unity As New List(Of Double)

        Dim Pe_ As New List(Of Double)
        Dim M__ As New List(Of Double)
        Dim Sreqd__ As New List(Of Double)


        Dim Pass As Boolean = True

        ' The ring count decides the branch: zero rings go straight to the beam-theory check.
        Dim NumStiffRings As Integer = RiserStiffRings.Count


        results = "PASS"
        Dim beamResults As String
        Dim output As New ClsOutput_Collection
        ' With no rings the ring table is skipped. Pass = False sends the
        ' run to the beam-theory check below.
        If NumStiffRings = 0 Then
            Pass = False
            'Tests determined that not having rings at the top and bottom of the chimney does not make much difference.  In fact it may
            'increase buckling where the height of the chimney is > 15m
        Else
            ' One ring-table row per ring, in the order of RiserStiffRings.
            For i = 0 To NumStiffRings - 1
                Dim stiffRingLocation As RiserStiffeningRing = RiserStiffRings(i)
                With stiffRingLocation
                    RingNum.Add(i + 1)
                    elev_.Add(.Elevation)
                    id_.Add(.Stiff_Ring_ID)

                    ' A negative ring elevation is clamped to 0 on the ring object itself before
                    ' the element lookup; elev_ has already recorded the original value.
                    If .Elevation < 0 Then .Elevation = 0
                    Dim e2 = RisElems.FindElem(.Elevation)
                    Dim Elev As Double = e2.Elevation

                    'Get OD, vert Tank Fy
                    Dim elDi = e2.OD
                    ' Corroded thickness in inches when Config.Corroded is set.
                    Dim elThk = e2.Thick(Config.Corroded)


                    'Get Radius at shell centerline
                    Dim shellc As Double = (elDi - elThk / 12) / 2
                    ri.Add(shellc)

                    ' The hot yield stress is used when the configuration is hot.
                    Dim ElFy As Double = e2.Fy(Config.IsHot)


                    'Populate OD, Corroded Thickness, stiffener spacing and the Ring Table Entry
                    di.Add(elDi)
                    thick_.Add(elThk)
                    space_.Add(.Stiffener_Spacing)


                    'Get Section Modulus and other properties needed for Eq D.1.3.6(d)
                    .RectangleCol(True, True)
                    ' Comb_Sy is the ring-plus-shell section modulus that Sreqd is compared
                    ' against.
                    Dim Sy As Double = .SectProp(True).Comb_Sy
                    secmod_.Add(Sy)


                    Dim EffShellWid As Double = .Effective_Shell_Width
                    'Effective Shell Width for Stiffening Ring
                    ShellWid_Eff.Add(EffShellWid * 12)


                    ' The allowable stress is the element yield divided by 1.1, matching the Sreqd
                    ' label.
                    Dim Fy As Double = ElFy / 1.1

                    'Determine Wind Pressure

                    Dim index = RisElems.FindElevIndex(Elev)
                    'Need to get wind pressure at Ring Elevation
                    Dim Pe As Double = WindPress(index) 'WindPress at the base of the elem

                    ' Pe is WindPress at the element index found for the ring elevation, so
                    ' WindPress must be populated for that index here.
                    Pe_.Add(Pe)

                    'Need to get moment at elevation - super smear
                    Dim Mom As Double = 1 / 2 * (shellc ^ 2) * Pe * .Stiffener_Spacing
                    M__.Add(Mom)

                    ' With r = 5 ft, Pe = 30 and a spacing of 10 ft, Mom = 0.5·25·30·10 = 3750. A
                    ' yield of 36000 gives Fy = 32727, so Sreqd = 12·3750/32727 = 1.375, where the
                    ' factor 12 turns the foot-based moment into inches.
                    Dim Sreqd As Double = 12 * Mom / Fy
                    Sreqd__.Add(Sreqd)

                    'Get Unity Ratio
                    Dim ratio As Double = (Sreqd / Sy)
                    ' Any ring ratio above 1 sets FAIL and clears Pass; a ratio of exactly 1
                    ' passes.
                    If ratio > 1 Then
                        Pass = False
                        results = "FAIL"
                    End If
                    unity.Add(ratio)

                End With

            Next

            ' The header status is the ring result collected over all rings.
            output.AddHdr(TOCLevel, $"{RiserName}Stiffening Ring Summary", $"{RiserName}Summary of Stiffening Ring Check for Static Ovalling",
                        $"Are Stiff Rings are Adequate to consider riser 'Stiffened'", results, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            ' A local unity label for the ring table, separate from the unity ratios in the
            ' buckling tables.
            Dim UR As New Parameter("Unity", $"Unity Ratio: {Sreqd}/{Sact}")
            Dim r As New Add.ClsTableData(Me, 0, "", Nothing, "", False, False, True)
            r.Cols.AddInteger(RingNum, "Ring", "Num")
            r.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, elev_)
            r.Cols.AddDouble(D.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, di)
            r.Cols.AddCol(Thk.Parameter, "", PublicUnits.Unit.Length.In_mm, thick_)
            r.Cols.AddDouble(rm.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, ri)
            r.Cols.AddDouble(We.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Pe_)
            r.Cols.AddCol(Ls.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, space_)
            r.Cols.AddDouble(Me.My.Parameter, "", PublicUnits.Unit.Moment.Lbft_Nm, M__)
            r.Cols.AddCol(Sact.Parameter, "", PublicUnits.Unit.Volume.In_Cm, secmod_)
            r.Cols.AddDouble(Sreqd.Parameter, "", PublicUnits.Unit.Volume.In_Cm, Sreqd__)
            r.Cols.AddDouble(UR.Parameter, "", PublicUnits.Unit.Unity.Places3, unity)

            ' The notes explain each ring-table column symbol.
            r.Notes.Add2Col({D, Thk, Ls, Sact, Me.My, We, Sreqd, UR})
            output.Add(r.Output(Nothing, True))

        End If

        ' Beam-theory inputs: total stack height and the base element's OD/2 in feet, and the base
        ' element thickness in inches, read through Units so they can be used in metres.
        Dim Lh As New Units.Length(Me, "L", "Overall height of Chimney", Nothing, PublicConst.Sign.Signed, "StiffeningRingStatic") With {
            .SetDefaultValue = Units.Length.From.Feet(StackHt()),
            .SetDefaultFeetMeters = True
        }
        Dim rmBase As New Units.Length(Me, Subscript("r", "m"), "Mean Radius of Chimney at Base", Nothing, PublicConst.Sign.Signed, "StiffeningRingStatic") With {
            .SetDefaultValue = Units.Length.From.Feet(RisElems.FindElem_ElBot(0).OD / 2),
            .SetDefaultFeetMeters = True
        }
        Dim tBase As New Units.Length(Me, "t", "Thickness of shell", Nothing, PublicConst.Sign.Signed, "StiffeningRingStatic") With {
            .SetDefaultValue = Units.Length.From.Inches(RisElems.FindElem_ElBot(0).Thk)
        }
        ' Height to radius ratio, computed in metres; for example, 40 m over 1.5 m gives 26.7.
        Dim LstarCalc As New Units.Dimensionless(Me, $"L/{rm}", $"Ratio of Height to Radius for Chimney: {Lh}/{rm}", Nothing, PublicConst.Sign.Signed, "StiffeningRingStatic") With {
                .SetDefaultValue = Units.Dimensionless.From.All(Lh.Meters / rmBase.Meters),
            .SetDefaultPlaces3 = True
        }
        ' LRmin = 0.14·r/t + 10. With r = 1.5 m and t = 0.01 m it is 31, so a 40 m stack with a
        ' ratio of 26.7 fails.
        Dim LRmin As New Units.Dimensionless(Me, Subscript("LR", "min"), $"Minimum Ratio of {LstarCalc}: 0.14•{rmBase}/{tBase}+10", Nothing, PublicConst.Sign.Signed, "StiffeningRingStatic") With {
            .SetDefaultValue = Units.Dimensionless.From.All(0.14 * rmBase.Meters / tBase.Meters + 10),
            .SetDefaultPlaces2 = True
        }
        ' Reached when there are no rings or any ring ratio exceeds 1; a stack whose rings all
        ' pass skips the ratio check.
        If Not Pass Then 'Earlier determined that not needing to consider top + bottom ring causes higher compression to occur 
            Dim outs As New ClsOutput_Collection
            outs.Add(Lh)
            outs.Add(rmBase)
            outs.Add(tBase)
            outs.Add(LstarCalc)
            outs.Add(LRmin)

            With outs
                .AddBlank()
                ' A ratio equal to LRmin passes.
                If LstarCalc.Value >= LRmin.Value Then
                    .AddLine($"Since {LstarCalc} ≥ {LRmin} then Beam Theory can Be used [EN 1993-3-2 5.1]", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    beamResults = "PASS"
                Else
                    .AddLine($"Since {LstarCalc} < {LRmin} & Stack is Un-Stiffened then Beam Theory Can't Be used", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    .AddLine("Either perform a Finite Element Analysis of the Chimney or Add Stiffening Rings", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                    .AddBlank()
                    .AddLine("Finite Element Analysis will lead to reduction in compression stress at the chimney base or", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("immediately above changes in diameter, but will increase compression stresses elsewhere.", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("Similarly, this will lead to increases in tensile stresses at the base and immediately above", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("changes in chimney diameter, which will be important in deriving bolt tensions.  The increase", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("in tensile stress in these regions is approximated in the table below (Ref CICIND 2010):", Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddBlank()
                    beamResults = "FAIL"

                    Dim outElev As New List(Of Double) 'We only need elevation at bottom of elem for all elements except when el bot = el top, in that case we include both elevs
                    Dim outR As New List(Of Double)
                    Dim outL As New List(Of Double)
                    Dim outRatio As New List(Of Double)

                    ' thick_ is reused for the tension table's thickness in millimetres, since the
                    ' ring table has already been output.
                    thick_.Clear()
                    'Need list of el bot, r, t, l, and tensile stress ratio
                    For k = 0 To RisElems.Count - 1
                        Dim e As ClsRisElem = RisElems(k)
                        ' eNext is Nothing only for the last element.
                        Dim eNext As ClsRisElem = If(k < RisElems.Count - 1, RisElems(k + 1), Nothing)
                        ' Feet are converted to metres with 0.304801.
                        Dim elBot As Double = RisElems.ElBot(e) * 0.304801
                        Dim diBot As Double = (e.OD * 0.304801)
                        Dim diTop As Double = If(eNext Is Nothing, e.OD, eNext.OD) * 0.304801
                        ' A row is written only where the OD differs from the next element's
                        ' beyond the 0.01 tolerance, plus one row for the last element.
                        If diBot.IsNotEqual(diTop, 0.01) Or eNext Is Nothing Then
                            Dim rt = diBot / 2
                            Dim thk = e.Thick(Config.Corroded) * 25.4
                            ' Ratio = 1 + 6·r³/(L²·t), with r and L in metres and t converted from
                            ' mm to m. For example, r = 1 m, L = 30 m and t = 10 mm give 1 + 6/9 =
                            ' 1.667.
                            Dim ratio = 1 + 6 * rt ^ 3 / (Lh.Meters ^ 2 * (thk / 1000))
                            If eNext Is Nothing Then
                                ' The last element takes its elevation from RisElems.El(0) instead
                                ' of its bottom elevation.
                                outElev.Add(RisElems.El(0) * 0.304801)
                            Else
                                outElev.Add(elBot)
                            End If
                            thick_.Add(thk)
                            outR.Add(rt)
                            outL.Add(Lh)
                            outRatio.Add(ratio)
                        End If
                    Next
                    ' The tension ratio table is appended only when beam theory cannot be used.
                    Dim r As New Add.ClsTableData(Me, 0, "", "Calculated Ratio of Tensile stress per Shell Theory / Tensile Stress per Beam Theory", "Ref Equation 8.1", False, True, True)
                    r.Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, outElev, "METRIC", "METRIC")
                    r.Cols.AddDouble("L", "", PublicUnits.Unit.Length.Ft_m_3places, outL, "METRIC", "METRIC")
                    r.Cols.AddDouble("R", "", PublicUnits.Unit.Length.Ft_m_3places, outR, "METRIC", "METRIC")
                    r.Cols.AddCol("t", "", PublicUnits.Unit.Length.In_mm, 2, 1, thick_, "METRIC", "METRIC")
                    r.Cols.AddDouble("Ratio", "", PublicUnits.Unit.None.Places3, outRatio, "METRIC", "METRIC")
                    r.Notes.AddLine(New String() {"Ratio : Tensile Stress Per Shell Theory/Tensile Stress per Beam Theory"})
                    r.Notes.AddLine(New String() {$"        1+6•{Subscript("R", "3")}/({Subscript("L", "2")}•(t/1000))    [CICIND 2010 Equation 8.1]"})
                    outs.Add(r.Output(Nothing, True))
                End If
            End With
            'Report Output - # of UnStiffened Cases - Flagged
            output.AddHdr(TOCLevel, $"{RiserName}Verify Beam Theory Acceptable", $"{RiserName}Verify that Beam Theory can be Used per EN 1993-3-2 [5.1]",
                          $"For un-stiffened chimney need {LstarCalc} ≥ {LRmin} to use Beam Theory", beamResults, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            output.AddBlank()
            output.Add(outs)
        Else
            ' Stacks whose rings all pass are reported as passing beam theory without computing
            ' the ratio.
            beamResults = "PASS"
            output.AddHdr(TOCLevel, $"{RiserName}Verify Beam Theory Can be Used", $"{RiserName}Verify that Beam Theory can be Used per EN 1993-3-2 [5.1]", "", beamResults, HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            output.AddBlank()
            output.AddLine($"Since the Chimney is considered to be Stiffened then Beam Theory can be used.", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            output.AddBlank()
        End If

        ' results carries the ring outcome and also fails when beam theory cannot be used.
        If beamResults = "FAIL" Then results = "FAIL"
        ' The returned result is FAIL when either the ring check or the beam-theory check failed.
        Return New OutputResult(output, results)
    End Function
#End Region


End Class
