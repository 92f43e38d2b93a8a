' Runs the CICIND 2010 steel-chimney checks as one stress standard. It builds the factored load
' combinations, tabulates permissible-stress values for each riser element, and checks each
' element under every stress combination. It also checks ovalling, either with stiffening rings or
' as an un-stiffened shell. The methods share state and must run in order: StiffeningRingStatic
' sets Result_Oval_Static_ISStiffened and fills Fo_list, AllowableStresses fills the hot and cold
' allowable collections, and ActualStresses reads both by riser element index to form unity
' ratios. Elements, FEA member end forces and combinations come from StressBase, and each method
' returns report tables.
Imports ZalsaDex.GenF
Imports ZalsaDex.Reports.Add
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex.General
Imports ZalsaDex.Stress

''' <summary>
''' The flags set on this class drive both the wind load factor in the combinations and the ring and
''' shell ovalling checks.
''' </summary>
<Serializable()>
Public Class ClsStress_CICIND10
    Inherits StressBase
    Implements IStressStandard


    ''' <summary>
    ''' Title serves as the report banner and as the value and description shown by TitleUI.
    ''' </summary>
    Public Property Title As String

    Public Property TitleUI As UIEntry

    ''' <summary>
    ''' CriticalChimney and TropicalZone are tested directly in If statements, so their Boolean
    ''' value picks the wind factor 1.4, 1.5 or 1.6. The same choice is made in StdLoadCombinations
    ''' and in Setup_Partial_SF.
    ''' </summary>
    Public Property CriticalChimney As Units.Boolean

    Public Property TropicalZone As Units.Boolean

    ''' <summary>
    ''' When set, the required ring inertia (eqn 7.49) and the ring bending moment are both scaled
    ''' by actual spacing over maximum spacing. For example, 5 m over 10 m halves them.
    ''' </summary>
    Public Property Modified_Ir As Units.Boolean

    'Class specific items
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The returned array lists the title, the three class flags, and the two StressBase
            ' entries, in that order.
            Return New IEntry() {TitleUI, CriticalChimney, TropicalZone, Modified_Ir, MyBase.InclMomEcc, MyBase.IsDetailedOutput}
        End Get
    End Property
    Public Overrides Sub Validate()

    End Sub

    'Flag indicate whether used Ovalling Stiffening checks to see if
    ' Stiffening Rings Met Allowable Stress and Ovalling Stiffness
    Private Property Result_Oval_Static_ISStiffened As Boolean

    ''' <summary>
    ''' The partial safety factors hold zero until Setup_Partial_SF runs. StiffeningRingStatic calls
    ''' that method before it reads them.
    ''' </summary>
    Private Property Partial_SF_Permanent As Double
    ''' <summary>
    ''' Partial_SF_Wind is the γ that multiplies the ring bending stress in the ring stress unity
    ''' ratio.
    ''' </summary>
    Private Property Partial_SF_Wind As Double
    Private Property Partial_SF_Guy As Double
    ''' <summary>
    ''' Fo_list holds one ovalling stress per riser element, in RisElems order, in the same units as
    ''' the normal and bending stresses. StiffeningRingStatic replaces it whenever the stack is not
    ''' stiffened. ActualStresses reads Fo_list(y) for wind combinations, so the ring check must run
    ''' before the stress check.
    ''' </summary>
    Private Property Fo_list As New List(Of Double)

    ''' <summary>
    ''' Both collections are cleared and refilled by AllowableStresses, one entry per riser element.
    ''' ActualStresses indexes them by the same element position y.
    ''' </summary>
    Private Property AllowablesHot As New ClsAllow_CICIND10_Collection
    Private Property AllowablesCold As New ClsAllow_CICIND10_Collection

    ''' <summary>
    ''' The indexed property maps True to the hot table and False to the cold table. ActualStresses
    ''' picks the table from each load combination's IsHot setting.
    ''' </summary>
    Private Property Allowables(IsHot As Boolean) As ClsAllow_CICIND10_Collection
        Get
            Select Case IsHot
                Case True
                    Return AllowablesHot
                Case False
                    Return AllowablesCold
                Case Else
            End Select
        End Get
        Set(value As ClsAllow_CICIND10_Collection)
            Select Case IsHot
                Case True
                    AllowablesHot = value
                Case False
                    AllowablesCold = value
                Case Else
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The CICIND wind object comes from the current codes. When Codes() returns Nothing, the
    ''' getter falls through and yields Nothing. The ovalling helpers and StiffeningRingStatic call
    ''' into it.
    ''' </summary>
    Public ReadOnly Property Wind As ClsWind_CICIND10
        Get
            Dim m_Codes As ClsCodes = Codes()
            If m_Codes IsNot Nothing Then
                Return m_Codes.Wind_CICIND10
            End If
        End Get
    End Property

    ''' <summary>
    ''' The defaults are critical and tropical, which gives a wind factor of 1.6. Modified Ir is
    ''' off, and the base moment-eccentricity option is on.
    ''' </summary>
    Public Sub New()

        'Set the MyBase banner
        Title = "Standard: CICIND 2010"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title,
                              "CICIND 2010 'Model Code for Steel Chimneys'", NameOf(TitleUI)) With {.Description = Title}
        CriticalChimney = New Units.Boolean(Me, "Chimney", "Chimney is considered to be Critical",
                        "If Unchecked then Chimney is considered Normal", NameOf(CriticalChimney))
        TropicalZone = New Units.Boolean(Me, "Zone", "Chimney is located in a Tropical Zone",
                        "Uncheck for temperate zone", NameOf(TropicalZone))
        Modified_Ir = New Units.Boolean(Me, "Mod_Ir", "Modify Eqn 7.49 when ring spacing is less than minimum",
                        "Eqn 7.49 calcualtes the required moment of inertia for a stiffening ring, but " &
                        "it does not," &
                        "consider the ring spacing in the equation.  Therefore if the minimum ring spacing " &
                        "is 10 m," &
                        "and the stack is designed to use 5 m, the required moment of inertia is identical " &
                        "for both," &
                        "cases.  This seems counter-intuitive, and so checking this option modifies the " &
                        "eqn 7.49 to," &
                        "to be multiplied by the ratio of the Ring Spacing to the Max Allowed ring spacing.  " &
                        "Unchecking," &
                        "the box will leave the equation 7.49 exactly as stated in CICIND 2010.",
                        NameOf(Modified_Ir))

        CriticalChimney.Value = True
        TropicalZone.Value = True
        Modified_Ir.Value = False
        MyBase.InclMomEcc.Value = True

        ' Code_Stress also becomes part of the key prefix used by FileIO.
        Me.Code_Stress = "CICIND10"
        Me.Header = "Stress CICIND 2010"
    End Sub

    ''' <summary>
    ''' Copies the three flag values and both allowable tables into a new instance, then lets the
    ''' base class copy its own members through CloneBase.
    ''' </summary>
    Public Function Clone() As ClsStress_CICIND10
        Clone = New ClsStress_CICIND10 With {.Title = Title}

        'cloning
        With Clone
            .CriticalChimney.Value = CriticalChimney.Value
            .TropicalZone.Value = TropicalZone.Value
            .Modified_Ir.Value = Modified_Ir.Value

            .AllowablesHot = AllowablesHot.Clone
            .AllowablesCold = AllowablesCold.Clone
        End With

        'Clone baseClass
        Me.CloneBase(Clone)

        Return Clone
    End Function
    ''' <summary>
    ''' The base items are written first under the caller's prefix. This class then appends
    ''' Code_Stress and a dot, so prefix "P." gives keys such as "P.CICIND10.CriticalChimney".
    ''' Modified_Ir is stored under the fixed key "MODIFIED_IR".
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStressStandard.FileIO
        'File IO on base elements
        MyBase.FileIOStressBase(prefix)

        'Add to existing prefix
        prefix &= Code_Stress & "."

        CriticalChimney.All.LineIO(prefix & NameOf(CriticalChimney))
        TropicalZone.All.LineIO(prefix & NameOf(TropicalZone))
        Modified_Ir.All.LineIO(prefix & "MODIFIED_IR", False)

    End Sub

    ''' <summary>
    ''' Builds the wind combinations (and seismic combinations when a seismic code is chosen) into
    ''' Combos, marked automatic and non-ASD. Each combination gets its factors and a stress factor,
    ''' and explanatory lines are added to Combos.Description. IsGuyed is passed through to
    ''' AddGuyorSelf for every combination.
    ''' </summary>
    Public Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean,
                                   IsHot As Boolean) Implements IStressStandard.StdLoadCombinations
        'Determine the load factors based on Stress Std settings
        Dim Factors As ClsLoadFac_Collection
        ' AddDisclaimer is set only on the two wind paths that mix CICIND combinations with a
        ' non-CICIND or ultimate wind basis. It is checked once at the end.
        Dim AddDisclaimer As Boolean = False
        Combos.ASD = False
        Combos.Automatic = True

        Dim Wind_Fac As Double
        Dim EQ_Fac As Double
        ' 1.1 is the stress factor for service-level (ASD) wind. The ultimate-wind branch below
        ' reduces it.
        Dim StressFac As Double = 1.1
        Combos.Description.Add("Wind Combinations:")

        ' Ultimate wind (ASD False) divides the factor by 1.5, giving 1.1 / 1.5 = 0.7333. ASD wind
        ' keeps 1.1 and only adds text, which differs depending on whether the wind code is the
        ' CICIND one.
        Select Case Codes().WindConversion.ASD
            Case False
                StressFac = 1.1 / 1.5
                Combos.Description.Add("  The wind criteria is based upon Ultimate loads, and CICIND assumes wind loads")
                Combos.Description.Add("  based upon ASD; therefore, since ultimate loads are generally 1.5 times higher")
                Combos.Description.Add("  the stress factor is taken to be 1.1 / 1.5 = 0.733")
                AddDisclaimer = True
            Case True
                If Codes().Code_Wind = "Code_Wind_CICIND10" Then
                    'Un modified combinations, proceed
                    Combos.Description.Add("  Use the standard load combinations referenced in CICIND.")
                Else
                    'If specified USER who deals with this, not an issue.
                    Combos.Description.Add("  A wind criteria other than CICIND has been specified.  Since the wind criteria")
                    Combos.Description.Add("  specified is based upon Service Loads (ASD), And CICIND wind loads have the")
                    Combos.Description.Add("  same basis, it Is deemed acceptable To use the same load combinations As those")
                    Combos.Description.Add("  specified In CICIND. ")
                    AddDisclaimer = True
                End If
        End Select

        'Combo Factors determiend based upon Critical Chimney and Tropical Zone inputs
        If CriticalChimney Then
            If TropicalZone Then
                Wind_Fac = 1.6
            Else
                Wind_Fac = 1.5
            End If
        Else
            If TropicalZone Then
                Wind_Fac = 1.5
            Else
                Wind_Fac = 1.4
            End If
        End If

        'CICIND does not say need to look at 1.2D + yW, but really need it for overturning.
        '  Since CoG it doesnt matter, so disable option to look at this combination.

        Factors = New ClsLoadFac_Collection
        ' With the default flags, this adds the combination "1.1*D+L+1.6W". The next one is the
        ' same without live load.
        Factors.AddDead(1.1)
        Factors.AddLive(1)
        Factors.AddWind(Wind_Fac)
        Combos.AddGuyorSelf("1.1*D+L+" & Wind_Fac.ToString & "W", True, False, StressFac, Factors, IsGuyed)

        Factors = New ClsLoadFac_Collection
        Factors.AddDead(1.1)
        Factors.AddWind(Wind_Fac)
        Combos.AddGuyorSelf("1.1*D+" & Wind_Fac.ToString & "W", True, False, StressFac, Factors, IsGuyed)

        ' The unfactored D+W combination uses stress factor 1.0 whatever the wind basis, and is
        ' added with the opposite pair of flags to the two factored combinations.
        StressFac = 1.0
        Factors = New ClsLoadFac_Collection
        Factors.AddDead(1.0)
        Factors.AddWind(1.0)
        Combos.AddGuyorSelf("D+W", False, True, StressFac, Factors, IsGuyed)

        'Seismic Combinations
        If Not Me.Codes().Code_Seismic = "Code_Seismic_None" Then 'Is seismic being considered
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            With Combos.Description
                .Add("  CICIND Para 7.3 states that wind usually controls, and provides little guidance")
                .Add("  on addressing seismic loads, so conservatively assume seismic factor of 1.6")
            End With
            ' The seismic factor is fixed at 1.6. Only the stress factor depends on the seismic
            ' basis.
            EQ_Fac = 1.6

            'Determine if seismic loads are ASD (Service) or Ultimate and setup Stress Factor accordingly 
            Select Case Me.Codes().SeismicDescriptions.Basis
                ' Only a basis string of exactly "ASD" keeps 1.1. Any other basis is treated as
                ' ultimate and gives 1.1 / 1.5 = 0.733.
                Case "ASD"
                    StressFac = 1.1
                    With Combos.Description
                        .Add($"  Seismic loads are service (ASD) and so use seismic factor of {EQ_Fac.ToString}")
                    End With
                Case Else
                    StressFac = 1.1 / 1.5
                    With Combos.Description
                        .Add("  Seismic loads are Ultimate, and since ultimate loads are generally 1.5 times")
                        .Add("  higher than service loads, the stress factor used is 1.1/1.5 = 0.73")
                    End With
            End Select

            Factors = New ClsLoadFac_Collection
            Factors.AddDead(1.1)
            Factors.AddLive(1)
            Factors.AddSeismic(EQ_Fac)
            Combos.AddGuyorSelf("1.1*D+L+" & EQ_Fac.ToString & "*E", True, False, StressFac, Factors, IsGuyed)

            Factors = New ClsLoadFac_Collection
            Factors.AddDead(1.1)
            Factors.AddSeismic(EQ_Fac)
            Combos.AddGuyorSelf("1.1*D+" & EQ_Fac.ToString & "*E", True, False, StressFac, Factors, IsGuyed)
            ' The stress factor is reset to 1.0 for the unfactored D+E combination, mirroring the
            ' D+W case.
            StressFac = 1.0

            Factors = New ClsLoadFac_Collection
            Factors.AddDead(1.0)
            Factors.AddSeismic(1.0)
            Combos.AddGuyorSelf("D+E", False, True, StressFac, Factors, IsGuyed) 'ACI318 Factors are same for ASD and Strength Design

        End If

        'Include the ASCE ultimate disclaimer if ultimate wind is being used
        If AddDisclaimer Then Combos.AddDisclaimer()

    End Sub

    ''' <summary>
    ''' Fills the partial safety factors: 1.1 for permanent loads, 1.2 for guys, and a wind factor
    ''' from the same critical/tropical table used in StdLoadCombinations. It only assigns
    ''' constants, so calling it repeatedly is harmless.
    ''' </summary>
    Private Sub Setup_Partial_SF()
        'CICIND seems to neglect the additional progressive stress term in the oval stress equation
        ' This causes the stress to be unconservative for non-symmetric load which is almost always the 
        ' case (ice buildup on one side)
        'Therefore have to set as necessary using simplified eqn (7.51)
        Partial_SF_Permanent = 1.1
        Partial_SF_Guy = 1.2

        If CriticalChimney Then
            If TropicalZone Then
                Partial_SF_Wind = 1.6
            Else
                Partial_SF_Wind = 1.5
            End If
        Else
            If TropicalZone Then
                Partial_SF_Wind = 1.5
            Else
                Partial_SF_Wind = 1.4
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the allowable tables and returns one report table per hot/cold pass. For each riser
    ''' element it derives the reduced yield, AlphaN, AlphaB, the critical elastic buckling stress
    ''' and the limit stress. ActualStresses later reads these by element index.
    ''' </summary>
    Public Overrides Function AllowableStresses(TOCLevel As Integer) As ClsOutput_Collection
        Dim TheseOuts As New ClsOutput_Collection

        Dim ElBot As New List(Of Double)
        Dim L As New List(Of Double)
        Dim tt As New List(Of Double)
        Dim r_t As New List(Of Double)
        Dim Fyld As New List(Of Double)
        Dim E As New List(Of Double)
        Dim AlphaN As New List(Of Double)
        Dim AlphaB As New List(Of Double)
        Dim Scr As New List(Of Double)
        Dim fk As New List(Of Double)

        'Check for Hot or Cold tables / computations
        Dim Has_Guyed As Boolean = MyBase.RiserSelected.GuySys.NumGuys > 0
        ' One pass runs when there are no guys, and two when there is at least one guy.
        For IsHot As Integer = 0 To If(Has_Guyed, 1, 0)
            ' Pass 0 is hot and pass 1 is cold, unless this is a lift analysis, in which case
            ' every pass uses the cold values.
            Dim ThisHot As Boolean = If(Not MyBase.IsLiftAnal AndAlso IsHot = 0, True, False)
            Dim ThisHotText As String = Extensions.ToString_IsHot(ThisHot)
            Dim ThisAllow As ClsAllow_CICIND10_Collection = If(ThisHot, AllowablesHot, AllowablesCold)

            ' Clearing first keeps exactly one entry per riser element, in element order, after
            ' each run.
            ThisAllow.Clear()


            'Create the allowable table values
            For ElemNum As Integer = 0 To MyBase.RisElems.Count - 1
                Dim ThisRisElem As ClsRisElem = MyBase.RisElems(ElemNum)
                'Determine allowable stresses per CICIND 2010
                Dim ElevBot As Double = MyBase.RisElems.ElBot(ThisRisElem)
                ' The element OD is in feet and is multiplied by 12 to inches. With thickness in
                ' inches, the radius below is the inner radius (D − 2t)/2 in inches.
                Dim Diameter As Double = ThisRisElem.OD * 12         'Ft to Inches
                Dim th As Double = ThisRisElem.Thick(MyBase.Config.Corroded)
                Dim Fy As Double = ThisRisElem.Fy(ThisHot)
                Dim Ee As Double = ThisRisElem.E(ThisHot)

                Dim ThisAllowable As New ClsAllow_CICIND10
                With ThisAllowable
                    'Radius
                    Dim r As Double = (Diameter - 2 * th) / 2

                    'find Yield Stress Values
                    Dim Fyld_Factor As Double
                    Dim Fyld_Value As Double
                    ' The yield reduction depends on yield strength band and thickness. Up to
                    ' 0.625 in the factor is 1.0. Between each pair of thickness bounds it runs
                    ' from the first to the second value passed, and past 4.0 in it stays at the
                    ' last value. For example, a 40–50 ksi-plus steel at 1.375 in gets 0.97.
                    If Fy < 36000 Then
                        If th <= 0.625 Then
                            Fyld_Factor = 1.0
                        ElseIf th > 0.625 And th <= 1.375 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(0.625, th, 1.375, 1.0, 0.96, True)
                        ElseIf th > 1.375 And th <= 2.5 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(1.375, th, 2.5, 0.96, 0.91, True)
                        ElseIf th > 2.5 And th <= 3.125 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(2.5, th, 3.125, 0.91, 0.87, True)
                        ElseIf th > 3.125 And th <= 4.0 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(3.125, th, 4.0, 0.87, 0.83, True)
                        Else
                            Fyld_Factor = 0.83
                        End If
                    ElseIf Fy > 36000 And Fy <= 40000 Then
                        If th <= 0.625 Then
                            Fyld_Factor = 1.0
                        ElseIf th > 0.625 And th <= 1.375 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(0.625, th, 1.375, 1.0, 0.96, True)
                        ElseIf th > 1.375 And th <= 2.5 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(1.375, th, 2.5, 0.96, 0.93, True)
                        ElseIf th > 2.5 And th <= 3.125 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(2.5, th, 3.125, 0.93, 0.89, True)
                        ElseIf th > 3.125 And th <= 4.0 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(3.125, th, 4.0, 0.89, 0.85, True)
                        Else
                            Fyld_Factor = 0.85
                        End If
                    ElseIf Fy > 40000 Then
                        If th <= 0.625 Then
                            Fyld_Factor = 1.0
                        ElseIf th > 0.625 And th <= 1.375 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(0.625, th, 1.375, 1.0, 0.97, True)
                        ElseIf th > 1.375 And th <= 2.5 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(1.375, th, 2.5, 0.97, 0.94, True)
                        ElseIf th > 2.5 And th <= 3.125 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(2.5, th, 3.125, 0.94, 0.92, True)
                        ElseIf th > 3.125 And th <= 4.0 Then
                            Fyld_Factor = ValretroFunctions.Interpolate_LinLin(3.125, th, 4.0, 0.92, 0.89, True)
                        Else
                            Fyld_Factor = 0.89
                        End If
                    Else
                        Fyld_Factor = 1.0
                    End If
                    ' Fyld is the yield stress reduced for thickness. It is also used unchanged as
                    ' the limit stress Fk.
                    Fyld_Value = Fyld_Factor * Fy

                    .Fyld = Fyld_Value

                    ' Because r is the inner radius, r/t here is inner radius over corroded
                    ' thickness.
                    Dim r_th As Double = r / th

                    'find AlphaN
                    If r_th <= 212 Then
                        ' The two branches meet at r/t = 212. The first gives 0.83 / √(1 + 2.12) ≈
                        ' 0.470 and the second 0.7 / √(0.1 + 2.12) ≈ 0.470. For r/t = 100, AlphaN
                        ' = 0.83 / √2 ≈ 0.587, and AlphaB below becomes 0.189 + 0.811 × 0.587 ≈
                        ' 0.665.
                        .AlphaN = 0.83 / ((1 + r / (100 * th)) ^ 0.5)
                    Else
                        .AlphaN = 0.7 / ((0.1 + r / (100 * th)) ^ 0.5)
                    End If

                    'find AlphaB
                    .AlphaB = 0.189 + 0.811 * .AlphaN

                    '7.1 ----find Scr
                    .Scr = 0.605 * Ee * th / r
                    .Fk = .Fyld    'SF is factored in at the unity ratio calc in Actual_Stresses Sub, and not needed here

                    ' The reference elevation adjustment is applied only to the reported
                    ' elevation, not to the stored allowable.
                    ElBot.Add(ElevBot + GlobalVars.RefElevs.Elev_Adj)
                    L.Add(r)
                    tt.Add(th)
                    r_t.Add(r / th)
                    ' Stresses are stored in psi on the allowable object and divided by 1000 only
                    ' for the ksi report columns.
                    Fyld.Add(.Fyld / 1000)
                    E.Add(Ee / 1000)
                    AlphaN.Add(.AlphaN)
                    AlphaB.Add(.AlphaB)
                    Scr.Add(.Scr / 1000)
                    fk.Add(.Fk / 1000)
                End With

                ' Entries are appended in RisElems order. This order is what lets ActualStresses
                ' fetch ThisAllowables(y) for element y.
                ThisAllow.Add(ThisAllowable)
            Next

            'Make the output table for this section of code
            Dim Txt_r As New Parameter("r", "Radius of Cylindrical Shell")
            Dim Txt_t As New Parameter("t", "Corroded Thickness of Stack Shell")
            Dim Txt_E As New Parameter("E", "Modulus of Elasticity")
            Dim Txt_Fy As New Parameter(Html.Subscript("F", "yld"), "Yield Stress based on 't' (Table 6.1)")
            Dim Txt_Scr As New Parameter(Html.Subscript("S", "cr"),
                                         $"Critical Elastic Buckling: .605•{Txt_E}•{Txt_t}/{Txt_r}")
            Dim Txt_aN As New Parameter(Html.Subscript("α", "N"), "Equations 8.9a and 8.9b")
            Dim Txt_aB As New Parameter(Html.Subscript("α", "B"), "Equation 8.9b")
            Dim Txt_fk As New Parameter(Html.Subscript("f", "k"),
                                        $"Limit Stress: {Txt_Fy} (Material Factor applied in each load case)")

            ' There is one table per hot/cold pass, labelled with the hot/cold text so the two
            ' passes can be told apart in the report.
            Dim Tables As New ClsTableData(Me, TOCLevel,
                                           $"{MyBase.RiserName}Permissible Stress CICIND 10 {ThisHotText}",
                                           $"{MyBase.RiserName}PERMISSIBLE STRESS SUMMARY FOR STACK PER CICIND 2010 MODEL CODE FOR STEEL CHIMNEYS " &
                                           $"{ThisHotText}",
                                           $"Values for each section of stack needed for Stability And Carrying Capacity checks")
            With Tables

                .Cols.AddDouble("Bot El", "", PublicUnits.Unit.Elevation.Places3, ElBot)
                .Cols.AddDouble(Txt_r.Parameter, "", PublicUnits.Unit.Length.In_mm, L)
                .Cols.AddDouble(Txt_t.Parameter, "", PublicUnits.Unit.Length.In_mm, tt)
                .Cols.AddDouble("r/t", "", PublicUnits.Unit.None.Places3, r_t)
                .Cols.AddDouble(Txt_Fy.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Fyld)
                .Cols.AddDouble(Txt_E.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, E)
                .Cols.AddDouble(Txt_aN.Parameter, "", PublicUnits.Unit.None.Places3, AlphaN)
                .Cols.AddDouble(Txt_aB.Parameter, "", PublicUnits.Unit.None.Places3, AlphaB)
                .Cols.AddDouble(Txt_Scr.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Scr)
                .Cols.AddDouble(Txt_fk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fk)

                .Notes.Add2Col(Txt_r, Txt_t, Txt_Fy, Txt_E, Txt_aN, Txt_aB, Txt_Scr, Txt_fk)

                TheseOuts.Add(.Output)
            End With
        Next

        Return TheseOuts
    End Function
    ''' <summary>
    ''' Keeps the entry with the larger WorstRatio. A tie keeps the earlier entry, so the first load
    ''' combination reaching a ratio stays recorded. The new entry is cloned, so later edits to the
    ''' per-combination object do not change the stored worst. Because the parameter is ByRef, the
    ''' caller's variable is updated too.
    ''' </summary>
    Private Function Find_Worst_Act_Stress(ByRef OldActStress As ClsActual_CICIND10,
                                           NewActStress As ClsActual_CICIND10) As ClsActual_CICIND10
        Dim UR_Old As Double = OldActStress.WorstRatio
        Dim UR_New As Double = NewActStress.WorstRatio

        If UR_New > UR_Old Then
            OldActStress = NewActStress.Clone
        End If

        Return OldActStress
    End Function

    ''' <summary>
    ''' For every combination flagged for stress, computes each element's normal, bending and
    ''' ovalling stresses from FEA member end forces. It forms three unity ratios against the
    ''' allowables and tracks the worst case per element. It returns per-combination tables, a
    ''' worst-case table, any pressure tables, and the collection's result.
    ''' </summary>
    Public Overrides Function ActualStresses(TOCLevel As Integer) As OutputResult
        Dim TheseOuts As New ClsOutput_Collection
        Dim Pressure_Outs As New ClsOutput_Collection

        'Compression check to be performed at all stiffening rings and at compression zone in chimney
        Dim WorstActStresses As New ClsActual_CICIND10_Collection
        ' Blank entries give Find_Worst_Act_Stress something to compare with for each element on
        ' the first stress combination.
        WorstActStresses.CreateBlanks(MyBase.RisElems.Count)
        'get a local copy of the corroded setting
        Dim Is_Corroded As Boolean = MyBase.Config.Corroded

        '--> Calculate demand stress
        For i As Integer = 0 To MyBase.ComboLoads.Count - 1
            ' Combinations are numbered after the primary loads: with 5 primary loads, the first
            ' combination (i = 0) is load "6". That string is also the key used to fetch FEA
            ' forces.
            Dim Ld As ClsLoadCombo = MyBase.ComboLoads(i)
            If Ld.Stress Then 'perform stress calculation for this load combonation
                ' The combination's safety factor is rounded to four places. A zero value falls
                ' back to 1.5 when the combination set is ASD, or 1 otherwise. Every allowable in
                ' the three cases is divided by this SF.
                Dim SF As Double = Ld.SF.Places4.Value
                If SF.IsZero Then SF = If(MyBase.ComboLoads.ASD, 1.5, 1)
                ' Actual_Stresses collects this combination's element results for its own table
                ' and for the pressure check.
                Dim Actual_Stresses As New ClsActual_CICIND10_Collection

                'Setup load case #
                Dim LoadNum As String = (MyBase.PrimaryLoads.Count + i + 1).ToString

                'Each Riser Element has a piece of pipe on which to run software
                For y As Integer = 0 To MyBase.RisElems.Count - 1
                    Dim RisElem As ClsRisElem = MyBase.RisElems(y)
                    'Chimney section Properties
                    Dim Top_Elev As Double = RisElem.Elevation
                    Dim Bot_Elev As Double = MyBase.RisElems.ElBot(RisElem)

                    'Corresponding member in mecastack
                    Dim ValretroStk_Elem As ClsMemb = MyBase.FEA.Members.GetMembNum(RisElem.MembNum)

                    'Actual stress object
                    Dim ActualStress As New ClsActual_CICIND10
                    ' The force set requested from the FEA differs between lift analysis (second
                    ' argument 1) and other analyses (2). The result is late-bound, so its
                    ' components are read by name.
                    Dim fea_Forces_load As Object
                    If MyBase.IsLiftAnal Then
                        fea_Forces_load = MyBase.FEA.MemberEndForces.GetForces(ValretroStk_Elem.Num, 1, LoadNum)
                    Else
                        fea_Forces_load = MyBase.FEA.MemberEndForces.GetForces(ValretroStk_Elem.Num, 2, LoadNum)
                    End If

                    'Assign Values to Stress Element
                    With ActualStress
                        .ElBot = Bot_Elev
                        ' Shear and moment are the vector resultants of the two transverse
                        ' components, so both come out non-negative.
                        .Shear = (fea_Forces_load.Fy ^ 2 + fea_Forces_load.Fz ^ 2) ^ 0.5
                        .Moment = (fea_Forces_load.My ^ 2 + fea_Forces_load.Mz ^ 2) ^ 0.5
                        .Vertical = fea_Forces_load.Fx

                        If MyBase.InclMomEcc Then

                            ' With moment eccentricity on, the vertical force times the centroid
                            ' offset is added to the moment's magnitude, keeping its sign.
                            Dim Dist_CenOfShaft_ToCentroid_Ft As Double = RisElem.Dist_Centroid(Is_Corroded)
                            Dim Force_Ecc_Meomentt As Double = -1 * .Vertical * Dist_CenOfShaft_ToCentroid_Ft

                            If ActualStress.Moment < 0 Then
                                .Moment -= System.Math.Abs(Force_Ecc_Meomentt)
                            Else
                                .Moment += System.Math.Abs(Force_Ecc_Meomentt)
                            End If

                        End If
                        ' Fn divides by area in square inches and Fb by section modulus in cubic
                        ' inches, so both are in psi. Negating Vertical makes a negative axial
                        ' force give a positive fn.
                        .Fn = -.Vertical / ValretroStk_Elem.Ax.SquareInches
                        .Fb = .Moment / ValretroStk_Elem.S.CubicInches

                        If MyBase.IsLiftAnal Or Not Ld.FindLoadType("Wind") Then
                            ' Ovalling stress is zero for lift analysis and for any combination
                            ' without a wind load type.
                            .Fo = 0
                        Else
                            ' A stiffened stack drops ovalling. Otherwise the element's value from
                            ' Fo_list is used, which StiffeningRingStatic must have filled.
                            .Fo = If(Result_Oval_Static_ISStiffened, 0, Fo_list(y))
                        End If
                        ' Fx is the combined longitudinal stress fn + fb, used in the biaxial
                        ' Case3 check.
                        .Fx = .Fn + .Fb
                        ' The hoop term takes the opposite sign to Fx, so the −Fx·Fy product in
                        ' Case3 adds. For example, Fx = 10 and Fo = 3 gives √(100 + 9 + 30) ≈ 11.8
                        ' rather than √79 ≈ 8.9.
                        .Fy = If(.Fx < 0, .Fo, -1 * .Fo)
                        .Tau = 0

                        'Allowable stress
                        Dim ThisAllowables As ClsAllow_CICIND10_Collection = Allowables(Ld.Config.IsHot)
                        ' Position y matches because the allowable tables were filled in the same
                        ' RisElems order.
                        Dim ThisAllowable As ClsAllow_CICIND10 = ThisAllowables(y)
                        ' Alpha is AlphaN and AlphaB weighted by their shares of fn and fb. With
                        ' only axial stress it equals AlphaN, and with only bending it equals
                        ' AlphaB.
                        .Alpha = (ThisAllowable.AlphaN * ActualStress.Fn + ThisAllowable.AlphaB * ActualStress.Fb) /
                                 (ActualStress.Fn + ActualStress.Fb)
                        ' Lambda is the relative slenderness √(Fyld / (Alpha·Scr)). A negative
                        ' Alpha sets it to 1 and skips the square-root value.
                        .Lambda = (ThisAllowable.Fyld / (.Alpha * ThisAllowable.Scr)) ^ 0.5
                        If .Alpha < 0 Then .Lambda = 1 'OK stay elastic

                        'from eqn 7.50 CICIND10 asd
                        If .Lambda <= 2 ^ 0.5 Then
                            ' The two branches meet at λ = √2. The first gives (1 − 0.412 × 2^0.6)
                            ' ≈ 0.376 Fyld and the second 0.75/2 = 0.375 Fyld. For example, λ = 1
                            ' gives Sk = 0.588 Fyld.
                            .Sk = (1 - (0.412 * .Lambda ^ 1.2)) * ThisAllowable.Fyld
                        Else
                            .Sk = 0.75 * ThisAllowable.Fyld / .Lambda ^ 2
                        End If

                        ' Case1 is the carrying capacity check and Case2 the stability check. Both
                        ' compare |fn + fb| against a limit divided by SF. Taking the absolute
                        ' value means tension and compression are rated alike.
                        .Case1 = Math.Abs((ActualStress.Fn + ActualStress.Fb) / (ThisAllowable.Fk / SF))
                        .Case2 = Math.Abs((ActualStress.Fn + ActualStress.Fb) / (.Sk / SF))
                        ' Case3 is the von Mises-style combination √(Fx² + Fy² − Fx·Fy + 3τ²) over
                        ' Fk/SF. Tau is set to zero above, so only the normal and hoop terms
                        ' count.
                        .Case3 = Math.Abs((((ActualStress.Fx ^ 2 + ActualStress.Fy ^ 2 -
                                           (ActualStress.Fx * ActualStress.Fy)) +
                                           (3 * ActualStress.Tau ^ 2)) ^ 0.5) /
                                           (ThisAllowable.Fk / SF))

                    End With

                    'Work out worst case across all load case for each member
                    ' and also worst case across all members for each load case
                    Dim RatioMetric As Double = ActualStress.WorstRatio
                    ' The per-element worst across all combinations is kept by replacing entry y
                    ' with the larger of the stored and the new result.
                    Dim WorstStress As ClsActual_CICIND10 = WorstActStresses(y)
                    WorstActStresses.SetItem(Find_Worst_Act_Stress(WorstStress, ActualStress), y)

                    Actual_Stresses.Add(ActualStress)

                    Dim WorstRisStress As New ClsWorstRisStress
                    ' This summary row feeds the riser-wide worst-stress record for element y,
                    ' with elevations, load number, description, ratio and controlling case.
                    With WorstRisStress
                        .ElTop.Feet.Value = Top_Elev
                        .ElBot.Feet.Value = Bot_Elev
                        .LoadNum.All.Value = LoadNum
                        .LoadCase = Ld.Desc_Long
                        .Ratio.Places3.Value = RatioMetric
                        .ControllingCase = ActualStress.Controlling_Case()
                    End With

                    ' CheckWorst on the base-class record compares the new row with what that
                    ' element already holds across standards and combinations.
                    Dim WorstRisStress_rd As ClsWorstRisStress = WorstRisStresses(y)
                    WorstRisStress_rd.CheckWorst(WorstRisStress)
                Next

                ' Lift analyses get titles that show the riser angle instead of a
                ' compressive-stress load label.
                Dim Title_Line1 As String = If(Not MyBase.IsLiftAnal,
                        $"{MyBase.RiserName}Compressive Stress, Load # {LoadNum}",
                        $"{MyBase.RiserName}Lifting Stress, Lift Angle = {MyBase.Config.RiserAngle} Deg")

                Dim Title_Line2 As String = If(Not MyBase.IsLiftAnal,
                        $"{MyBase.RiserName}Compressive Stresses per CICIND 10, Load # {LoadNum}",
                        $"{MyBase.RiserName}Lifting Stresses per CICIND 10, Load # {LoadNum}, Lift Angle = {MyBase.Config.RiserAngle} Deg")

                Dim Title_Line3 As String =
                        $"Load Combination #{LoadNum} {Ld.Desc_Long} ({Ld.Config.Description(False, False, GlobalValretroStack.StackSys.IsGap)}), FS = {Ld.SF.Places4}"

                ' Per-combination tables sit one TOC level below the worst-case table that is
                ' added later.
                TheseOuts.Add(Actual_Stress_Table(TOCLevel + 1, Title_Line1, Title_Line2, Title_Line3, Actual_Stresses,
                                                  MyBase.IsLiftAnal))

                ' The pressure check runs only when the combination has a non-zero pressure
                ' factor, the FEA includes pressure, and this is not a lift analysis. It reuses
                ' this combination's normal and bending stress lists.
                Dim PressureStress As Double = Ld.Load_Factors.Get_Factor("Pressure")
                If PressureStress.IsNotZero And MyBase.FEA.IsPressure And Not MyBase.IsLiftAnal Then
                    Pressure_Outs.Add(Riser.Pressures.PressureStress(TOCLevel, RiserType, MyBase.FEA, Ld,
                                      Actual_Stresses.List_fa, Actual_Stresses.List_fb, WorstRisStresses))
                End If

            End If
        Next


        'Create a table of results for each of the load cases
        Dim Title_WorstCase_Line1 As String = $"{MyBase.RiserName}Compressive Stress, Worst Case"
        Dim Title_WorstCase_Line2 As String = $"{MyBase.RiserName}Compressive Stresses Per CICIND 2010, Worst Case"
        Dim Title_WorstCase_Line3 As String = "Highest Unity ratios for each member and the load case that produces it."

        Dim TheseOuts2 As New ClsOutput_Collection

        ' A lift analysis returns only the per-combination tables. Otherwise the worst-case table
        ' comes first, then each combination, then the pressure tables.
        If MyBase.IsLiftAnal Then
            TheseOuts2.Add(TheseOuts)
        Else
            TheseOuts2.Add(Actual_Stress_Table(TOCLevel, Title_WorstCase_Line1,
                                               Title_WorstCase_Line2, Title_WorstCase_Line3, WorstActStresses,
                                               MyBase.IsLiftAnal))
            TheseOuts2.Add(TheseOuts)
            TheseOuts2.Add(Pressure_Outs)
        End If

        ' The returned result comes from the per-element worst-stress collection.
        Return New OutputResult(TheseOuts2, WorstActStresses.Result)

    End Function

    ''' <summary>
    ''' Turns a collection of actual stresses into one report table. Force and stress values are
    ''' divided by 1000 to kips and ksi, and the Max column repeats each entry's WorstRatio. The
    ''' three title parameters are passed straight to ClsTableData as TOC entry, title and subtitle.
    ''' </summary>
    Private Function Actual_Stress_Table(_TOCLevel As Integer, TOC_Entry As String, Title_Line1 As String,
                                         Title_Line2 As String,
                                         ActStress As ClsActual_CICIND10_Collection,
                                         LiftAnal As Boolean) As ClsOutput_Collection
        Dim ElBot As New List(Of Double)
        Dim Moments As New List(Of Double)
        Dim Vertical As New List(Of Double)

        Dim Shear As New List(Of Double)
        Dim fa As New List(Of Double)
        Dim fb As New List(Of Double)
        Dim fo As New List(Of Double)
        Dim alpha As New List(Of Double)
        Dim lambda As New List(Of Double)
        Dim sk As New List(Of Double)
        Dim Case1 As New List(Of Double)
        Dim Case2 As New List(Of Double)
        Dim Case3 As New List(Of Double)
        Dim Ratios As New List(Of Double)

        For Each ThisStress As ClsActual_CICIND10 In ActStress

            With ThisStress
                ElBot.Add(.ElBot)
                Shear.Add(.Shear / 1000)
                ' Moments are in pound-inches here, because Fb divides them by a section modulus
                ' in cubic inches. Dividing by 12000 gives kip-feet.
                Moments.Add(.Moment / 12000)
                Vertical.Add(.Vertical / 1000)

                fa.Add(.Fn / 1000)
                fb.Add(.Fb / 1000)
                fo.Add(.Fo / 1000)
                alpha.Add(.Alpha)
                lambda.Add(.Lambda)
                sk.Add(.Sk / 1000)
                Case1.Add(.Case1)
                Case2.Add(.Case2)
                Case3.Add(.Case3)

                Ratios.Add(.WorstRatio())
            End With

        Next

        Dim Tables As New ClsTableData(Me, _TOCLevel, TOC_Entry, Title_Line1, Title_Line2)
        With Tables

            ' Lift analysis labels the elevation column "Elev" instead of "Bot El". The values
            ' come from ElBot in both cases.
            If Not LiftAnal Then
                .Cols.AddDouble("Bot El", "", PublicUnits.Unit.Elevation.Places3, ElBot)
            Else
                .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, ElBot)
            End If

            .Cols.AddDouble(" Moment ", "", PublicUnits.Unit.Moment.Kft_KNm, Moments)
            .Cols.AddDouble("Vert", "", PublicUnits.Unit.Force.Kip_KN, Vertical)
            .Cols.AddDouble(" fn ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fa)
            .Cols.AddDouble(" fb ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fb)
            .Cols.AddDouble(" fo ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fo)
            .Cols.AddDouble("Alpha", "", PublicUnits.Unit.None.Places3, alpha)
            .Cols.AddDouble("Lambda", "", PublicUnits.Unit.None.Places3, lambda)
            .Cols.AddDouble(" Sk ", "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, sk)
            .Cols.AddDouble("Case1", "", PublicUnits.Unit.Unity.Places3, Case1)
            .Cols.AddDouble("Case2", "", PublicUnits.Unit.Unity.Places3, Case2)
            .Cols.AddDouble("Case3", "", PublicUnits.Unit.Unity.Places3, Case3)
            .Cols.AddDouble("Max", "", PublicUnits.Unit.Unity.Places3, Ratios)

            .Notes.AddLine("fn = Normal Stress    fb = Bending Stress   fo = Ovalling Stress     fk = Fyld / SF")
            .Notes.AddLine("Alpha  = (AlphaN*fn+AlphaB*fb)/(fn+fb)")
            .Notes.AddLine("Lambda = [fy/(Alpha*Scr)]^0.5")
            .Notes.AddLine("Case1  = Carrying Capacity Unity Ratio (fn+fb)/fk")
            .Notes.AddLine("Case2  = Stability Unity Ratio:  (fn+fb)/(Sk/SF)")
            .Notes.AddLine(
                "Case3  = Biaxial Stress: ((fn+fb)^2+fo^2-((fn+fb)*fc)+3tau^2)^0.5  / fk  ")
            .Notes.AddLine(
                "These parameters can be found in the Permissible Stress section: AlphaA, AlphaB, fk, Scr")

            ' Assigning to the function name sets its return value to the table's output
            ' collection.
            Actual_Stress_Table = .Output
        End With

    End Function

    ''' <summary>
    ''' Takes z in metres and applies the 1.4 gust multiplier to the wind speed at that height.
    ''' </summary>
    Private Function Oval_V5sec(ByVal z As Double) As Double
        Oval_V5sec = Wind.V(z) * 1.4        '5 sec gust speed after CICIND para 6.1.2
    End Function
    ''' <summary>
    ''' Gives the dynamic pressure 0.5·ρ·V² at height z from the wind object's air density and
    ''' speed. Callers pass SI values and treat the result as N/m².
    ''' </summary>
    Private Function Oval_Po(ByVal z As Double) As Double
        Dim Vo As Double = Wind.V(z)
        Oval_Po = 0.5 * Wind.AirDens() * Vo ^ 2
    End Function
    ''' <summary>
    ''' For OD = 3 m and t = 0.01 m, √300 ≈ 17.32, so Lmax ≈ 3 × 0.56 × 17.32 ≈ 29.1 m. Both inputs
    ''' must use the same length unit, and the result is in that unit.
    ''' </summary>
    Public Function Oval_Static_Lmax(ByVal OD As Double, ByVal Thk As Double) As Double
        Oval_Static_Lmax = OD * 0.56 * (OD / Thk) ^ 0.5
    End Function
    ''' <summary>
    ''' Required ring inertia from eqn 7.49 with consistent SI inputs: z in metres, OD, br and t in
    ''' metres, and E in Pa. The result is in m⁴ and the caller converts it to in⁴.
    ''' </summary>
    Public Function Oval_Ir(ByVal z As Double, ByVal OD As Double, ByVal br As Double, ByVal E As Double,
                            ByVal t As Double) As Double
        Dim po As Double = Oval_Po(z)
        Oval_Ir = 0.06 * po * OD ^ 4 * (OD + 6 * br) / (E * t)
    End Function

    ''' <summary>
    ''' With no rings, Result_Oval_Static_ISStiffened is set False, Status is "FAIL" and the
    ''' un-stiffened shell check below fills Fo_list.
    ''' </summary>
    Public Overrides Function StiffeningRingStatic(TOCLevel As Integer) As OutputResult
        'Check the Stiffening Ring Static sections, assuming the stack is 'stiffened'
        'Sets the following values:
        '  Result_Oval_Static_ISStiffened:  True if Rings have sufficient stiffness, 
        '                                   e.g The shell is considered stiffened 
        '  Fo_list:  ovaling stresses list - used in the stack analysis when the
        '                                    stack is not considered 'Stiffened'

        'Initialize the values
        Dim Status As String = ""
        Dim StatusStatic As String = ""
        Dim Rng As New List(Of Integer)
        Dim Rings As New List(Of Object)
        Dim Elevs As New List(Of Object)
        Dim Spacing As New List(Of Object)
        Dim Sect_Mod As New List(Of Object)
        Dim Ireqd_Simple As New List(Of Object)
        Dim thicks As New List(Of Object)
        Dim Lmaxs As New List(Of Double)
        Dim Ovalling_Stress_URatio As New List(Of Object)
        Dim diameters As New List(Of Double)
        Dim br_in As New List(Of Double)
        Dim Ls_lmaxs As New List(Of Double)
        Dim UR_Ir As New List(Of Double)
        Dim Mr As New List(Of Double)
        Dim fb_in As New List(Of Double)
        Dim Sy As New List(Of Double)
        Dim UR_f As New List(Of Double)
        Dim fb_f As New List(Of Double)
        Dim wo As New List(Of Double)
        Dim wov As New List(Of Double)

        ' Wind pressures are computed first so Wload5_List is populated. When it has items it is
        ' used; otherwise the current wind code's pressures are used. Either list is indexed by
        ' riser element position.
        Wind.Wind_Pressures(MyBase.FEA)
        Dim Winds As List(Of Object) =
                If(Wind.Wload5_List.HasItems, Wind.Wload5_List, Codes().CurrentWind.WindPress)
        Dim RingCount As Integer = MyBase.RiserStiffRings.Count
        ' Status tracks ring spacing and required inertia, and StatusStatic tracks ring bending
        ' stress. The stack counts as stiffened only when rings exist and both stay "PASS".
        Status = "PASS"
        StatusStatic = "PASS"
        Dim StatusBeamTheory As String

        'Create a table of values for the Oval static checks for ring spacing and ireq
        Dim ThisOuts As New ClsOutput_Collection
        Dim T_in As New Parameter("t", "Thickness of Shell")
        Dim Txt_Fyld As New Parameter(Html.Subscript("F", "yld"), "Yield Stress")
        Dim Txt_Fk As New Parameter(Html.Subscript("f", "k"), Txt_Fyld.ToString & " / 1.1")
        ' Runs before G1 is built so its description shows the actual wind partial factor rather
        ' than zero.
        Setup_Partial_SF()
        Dim G1 As New Parameter("γ", $"Partial Safety Factor {Partial_SF_Wind}")
        Dim Rho As New Parameter("ρ", "Density of Material")
        Dim Txt_lambda As New Parameter(Html.Subscript("V", "z"), "Wind Speed at Elevation")
        Dim Txt_br As New Parameter(Html.Subscript("b", "r"), "Radial Width of Stiffener")
        Dim D As New Parameter("d", "Diameter of Shell")
        Dim Txt_Ls As New Parameter(Html.Subscript("L", "s"), "1/2 of dist each side of stiff")
        Dim Txt_Lsmax As _
            New Parameter(Html.Subscript("L", "smax"), $"Max allowed stiff spacing {D}•0.56•{Html.Superscript($"({D}/{T_in})", "0.5")}")
        Dim Txt_po As New Parameter(Html.Subscript("p", "o"), $"Wind Press: 0.5•{Rho}•{Txt_lambda.Superscript("2")}")
        Dim Txt_V5sec As New Parameter(Html.Subscript("V", "5sec"), $"Velocity for 5 sec gust: 1.4•{Txt_lambda}")
        Dim Txt_wov As _
            New Parameter(Html.Subscript("w", "5sec"), $"Wind Press: 0.5•{Rho}•{Txt_V5sec.Superscript("2")}")
        Dim Ixs As New Parameter(Html.Subscript("S", "act"), "Section Modulus of Ring and Shell")
        Dim Iy As New Parameter(Html.Subscript("I", "act"), "Moment of Inertia of Ring and Shell")
        Dim Iyy_unit As _
            New Parameter(Html.Subscript("S", "act1"), $"Unit Section Modulus of Shell: {T_in.Superscript("2")}/6")
        Dim Ixx_unit As _
            New Parameter(Html.Subscript("I", "act1"), $"Unit Section Modulus of Shell: {T_in.Superscript("3")}/12")
        Dim Mom_unit As _
            New Parameter("M", $"Unit Moment on Shell: 0.08•{Txt_wov}•{D.Superscript("2")}")
        Dim Txt_fo As New Parameter(Html.Subscript("f", "o"), $"Ovalling Stress: M/{Ixs}")
        ' With Modified_Ir, this text inserts the "(Ls/Lsmax)•" multiplier into the Mr and Ireqd
        ' descriptions. Otherwise it adds nothing.
        Dim Ls_on_Lsmax As New Parameter(If(Modified_Ir,
                                            $"({Txt_Ls}/{Txt_Lsmax})•",
                                            ""), "")
        Dim Mr_Txt As New Parameter(Html.Subscript("M", "r"),
                                    $"Bend Moment: {Ls_on_Lsmax.Description}0.027•{Txt_wov}•{D.Superscript("2")}" &
                                    $"({D}+6•{Txt_br}){Html.Superscript($"({D}/{T_in})", "0.5")} [{Ref.Eqn} C3.5.10]")
        Dim Txt_Ireqd As _
            New Parameter(Html.Subscript("I", "reqd"),
                          $"Req'd Mom of Inertia: {Ls_on_Lsmax.Description}0.06•" &
                          $"{Txt_po}•{D.Superscript("4")}•({D}+6•{Txt_br})/(E*t) [{Ref.Eqn} 7.49]")
        Dim Txt_fb As _
            New Parameter(Html.Subscript("f", "b"), $"Bending Stress: {Mr_Txt}/{Ixs}")
        Dim UR_Lsmax As New Parameter(Html.Subscript("UR", "1"), $"Unity Ratio: {Txt_Ls}/{Txt_Lsmax}")
        Dim UR_Ireqd As New Parameter(Html.Subscript("UR", "2"), $"Unity Ratio: {Txt_Ireqd}/{Iy}")
        Dim UR_fo As New Parameter(Html.Subscript("UR", "3"), $"Unity Ratio: {G1}•{Txt_fb}/{Txt_fk}")
        Dim UR_fo_only As New Parameter(Html.Subscript("UR", "4"), $"Unity Ratio: {Txt_fo}/{Txt_fk}")

        ' With no rings, both ring tables are skipped and the un-stiffened shell check below
        ' always runs.
        If RingCount = 0 Then 'stack is not stiffened as there are no stiffening rings
            Status = "FAIL"
            Result_Oval_Static_ISStiffened = False
        Else
            'Write the details for each ring in the loop below
            For y As Integer = 0 To RingCount - 1
                'Reference the indexed stiffening ring
                Dim ThisStiffRing As RiserStiffeningRing = MyBase.RiserStiffRings(y)
                With ThisStiffRing
                    'Write Riser Details to the list
                    Rng.Add(y + 1)
                    Elevs.Add(.Elevation + GlobalVars.RefElevs.Elev_Adj)
                    Rings.Add(.Stiff_Ring_ID)
                    ' A negative ring elevation is clamped to zero on the ring object itself
                    ' before the containing element is looked up. The reported elevation was taken
                    ' before clamping.
                    If .Elevation < 0 Then .Elevation = 0
                    ' The ring is checked against the shell properties of the element that
                    ' contains its elevation.
                    Dim Elem As ClsRisElem = MyBase.RisElems.FindElem(.Elevation)

                    'Calculate Data required for table
                    Dim ElevBot As Double = Elem.Elevation      'Bottom Elevation of this pipe
                    Dim Diameter As Double = Elem.OD            'Nominal Diameter of shell
                    Dim Thick As Double = Elem.Thick(MyBase.Config.Corroded)    'Thickness of Shell
                    Dim Fy As Double = Elem.Fy(MyBase.Config.IsHot)           'Hot or Cold Yield stress of shell material
                    Dim E As Double = Elem.E(MyBase.Config.IsHot)            'Hot or Cold Modulus of Elasticity of shell material

                    diameters.Add(Diameter)
                    thicks.Add(Thick)
                    Spacing.Add(.Stiffener_Spacing)


                    'Convert variables to metric for the formula
                    Dim diameter_m As Double = Diameter * 0.3048
                    Dim thick_m As Double = Thick * 25.4 / 1000
                    Dim ElevBot_m As Double = ElevBot * 0.3048
                    ' Lmax is computed in metres and converted back to the English elevation unit,
                    ' matching the ring spacing it is compared with.
                    Dim _Lmax As Double = Oval_Static_Lmax(diameter_m, thick_m) *
                                          PublicUnits.Unit.Elevation.Flex3.English_Per_Metric
                    Lmaxs.Add(_Lmax)

                    ' A spacing-to-maximum ratio above 1 fails the spacing check. For example, 12
                    ' ft against a 10 ft maximum gives 1.2.
                    Dim Ls_act_Lsmax As Double = .Stiffener_Spacing / _Lmax

                    If Ls_act_Lsmax > 1.0 Then Status = "FAIL"
                    Ls_lmaxs.Add(Ls_act_Lsmax)

                    'Calculate the required moment of Inertia for eqn 7.49 then convert
                    ' to english to report
                    Dim _Iy_act As Double = .SectProp(True).Comb_Iy        'combined ring & shell
                    ' This list holds the combined ring-and-shell moment of inertia, despite its
                    ' name, and is reported as Iact.
                    Sect_Mod.Add(_Iy_act)
                    Dim b_r_m As Double = .CICIND_Br_RingWidth
                    br_in.Add(b_r_m * 1000 * 0.03937007874015748)
                    Dim E_Pa As Double = E * 6894.76
                    ' The ring width is already in metres, and E in psi is converted to Pa before
                    ' calling Oval_Ir. The m⁴ result is converted to in⁴ so it can be compared
                    ' with Iact.
                    Dim _Ix_reqd As Double = Oval_Ir(ElevBot_m, diameter_m, b_r_m, E_Pa, thick_m) *
                                             1.0E+12 * 2.4025096100288307E-06 '(Converting m^4 to in^4)
                    ' Scaling by spacing over Lmax lowers the requirement for closely spaced
                    ' rings. It raises the requirement when spacing exceeds Lmax, though that case
                    ' has already failed the spacing check.
                    If Modified_Ir Then _Ix_reqd = _Ix_reqd * .Stiffener_Spacing / _Lmax
                    Ireqd_Simple.Add(_Ix_reqd)

                    ' The inertia check fails when required over actual exceeds 1.
                    Dim ur_Ir_val As Double = _Ix_reqd / _Iy_act
                    If ur_Ir_val > 1.0 Then Status = "FAIL"
                    UR_Ir.Add(ur_Ir_val)
                    ' This column reports the mean-wind dynamic pressure at the element, while the
                    ' ring moment below uses the element's wind pressure from Winds.
                    Dim wov_v1 As Double = Oval_Po(ElevBot_m)
                    wov.Add(wov_v1 * 0.0208854)        'from metric n/m2 to US lb/ft^2

                    ' The wind pressure is taken from Winds at the element's position and
                    ' multiplied by 47.88 to get the SI value used in the moment. The unscaled
                    ' value is what gets reported.
                    Dim Wind_Pa As Object = Winds(MyBase.RisElems.IndexOf(Elem)) * 47.88
                    wo.Add(Wind_Pa / 47.88)

                    ' Ring bending moment 0.027·w·d²·(d + 6br)·√(d/t), all in SI. It is scaled by
                    ' spacing over Lmax when Modified_Ir is set, the same as Ireqd.
                    Dim Mr_Nm As Object = 0.027 * Wind_Pa * diameter_m ^ 2 * (diameter_m + 6 * b_r_m) *
                                          (diameter_m / thick_m) ^ 0.5
                    If Modified_Ir Then Mr_Nm = Mr_Nm * (.Stiffener_Spacing / _Lmax)

                    Mr.Add(Mr_Nm * 0.2247191011235955 * 3.280839895013123) '(N.m to lb.ft)

                    ' The combined ring-and-shell section modulus is converted from in³ to m³ so
                    ' the SI moment gives a stress in Pa.
                    Dim Sy1 As Double = .SectProp(True).Comb_Sy
                    Dim Sy1_m As Double = Sy1 * 16387.064 / 1000000000.0    'in^3 to m^3
                    Sy.Add(Sy1)
                    ' Ring bending stress in Pa. The fb column reports it in ksi.
                    Dim fb_Pa As Object = Mr_Nm / Sy1_m
                    fb_in.Add(fb_Pa * 0.000145038 / 1000)

                    'Compare factored member UR with factored allowable stress ratio
                    Setup_Partial_SF()
                    Dim Factor As Double = Partial_SF_Wind
                    ' The allowable is yield converted to Pa and divided by the 1.1 material
                    ' factor.
                    Dim Fk_Allow_Pa As Double = Fy * 6.89476 * 1000 / 1.1
                    ' The ring stress ratio applies the wind partial factor to the stress, not to
                    ' the allowable. With γ = 1.6, 50 MPa against an allowable of 200 MPa gives
                    ' 0.40.
                    Dim ur_fb As Object = fb_Pa * Factor / Fk_Allow_Pa
                    UR_f.Add(ur_fb)
                    fb_f.Add(Fk_Allow_Pa * 0.000001 * 0.14513788098693758)
                    If ur_fb > 1 Then StatusStatic = "FAIL"

                End With
            Next

            ' The header's status is Status, so this table reflects only spacing and inertia. Ring
            ' stress has its own status below.
            ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Ovalling Check Ring Spacing & Ireqd",
                            $"{MyBase.RiserName}Summary of Ovalling Check of Ring Spacing and {Txt_Ireqd}",
                            "Are Stiff Rings are Adequate to consider riser 'Stiffened' per CICIND 2010 Para 7.2.5.2 (Dynamic)",
                            Status)

            Dim Tables As New ClsTableData(Me, 0, "", Nothing, "", False, False, True)
            With Tables
                .Cols.AddInteger(Rng, "Ring", "Num")
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, Elevs)
                .Cols.AddDouble(Txt_br.Parameter, "", PublicUnits.Unit.Length.In_mm, br_in)
                .Cols.AddDouble(D.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, diameters)
                .Cols.AddCol(T_in.Parameter, "", PublicUnits.Unit.Length.In_mm, thicks)
                .Cols.AddDouble(Txt_po.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, wov)
                .Cols.AddCol(Txt_Ls.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Spacing)
                .Cols.AddDouble(Txt_Lsmax.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Lmaxs)
                .Cols.AddCol(Iy.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, Sect_Mod)
                .Cols.AddCol(Txt_Ireqd.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, Ireqd_Simple)
                .Cols.AddDouble(UR_Lsmax.Parameter, "", PublicUnits.Unit.Unity.Places3, Ls_lmaxs)
                .Cols.AddDouble(UR_Ireqd.Parameter, "", PublicUnits.Unit.Unity.Places3, UR_Ir)
                .Notes.Add2Col( _
                               Txt_br, _
                               D, _
                               T_in, _
                               Txt_po, _
                               Txt_Ls, _
                               Txt_Lsmax, _
                               Iy, _
                               Txt_Ireqd, _
                               UR_Lsmax, _
                               UR_Ireqd)

                ThisOuts.Add(.Output)
            End With


            ' The verdict line under the first table depends only on Status.
            If Status = "FAIL" Then
                ThisOuts.AddLine(
                                 "** The stiffening and/or spacing is inadequate, please revise **",
                                 Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            Else
                ThisOuts.AddLine(
                                 "** The stiffening rings are of adequate size and spacing **",
                                 Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
            End If

            ThisOuts.AddBlank()

            '-------------------------------
            'Stiffening ring stress
            ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Ovalling Check of Ring Stress",
                            $"{MyBase.RiserName}Summary of Ovalling Check of Stiffening Ring Stresses",
                            "Determine if Stiffening Ring Stress is Acceptable per CICIND 2010 Para 7.2.5.1 (Static)",
                            StatusStatic)

            Dim Tables2 As New ClsTableData(Me, 0, "", Nothing, "", False, False, True)
            With Tables2
                .Cols.AddInteger(Rng, "Ring", "Num")
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, Elevs)
                .Cols.AddDouble(Txt_br.Parameter, "", PublicUnits.Unit.Length.In_mm, br_in)
                .Cols.AddDouble(D.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, diameters)
                .Cols.AddCol(Txt_Ls.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Spacing)
                .Cols.AddDouble(Txt_Lsmax.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Lmaxs)
                .Cols.AddDouble(Txt_wov.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, wo)
                .Cols.AddDouble(Ixs.Parameter, "", PublicUnits.Unit.Volume.In_Cm, Sy)
                .Cols.AddDouble(Mr_Txt.Parameter, "", PublicUnits.Unit.Moment.Lbft_Nm, Mr)
                .Cols.AddDouble(Txt_fb.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fb_in)
                .Cols.AddDouble(Txt_fk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, fb_f)
                .Cols.AddDouble(UR_fo.Parameter, "", PublicUnits.Unit.Unity.Places3, UR_f)
                .Notes.Add2Col( _
                               Txt_br, _
                               D, _
                               Txt_wov, _
                               Ixs, _
                               Mr_Txt, _
                               Txt_fb, _
                               Txt_fk, _
                               G1, _
                               UR_fo)

                ThisOuts.Add(.Output)
            End With

            ' Failing either the spacing/inertia checks or the ring stress check marks the stack
            ' as not stiffened. ActualStresses then adds Fo_list ovalling stresses to wind
            ' combinations.
            If Status = "FAIL" Or StatusStatic = "FAIL" Then
                ThisOuts.AddLine("** Since one or more failures, this stack is not considered to be 'Stiffened' **",
                                 Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                ThisOuts.AddLine(
                                 $"** The Ovalling stresses '{Txt_fo}' will be calculated and included in the stack analysis **",
                                 Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                Result_Oval_Static_ISStiffened = False
            Else
                ThisOuts.AddLine(
                                 "==> All checks Passed, stack is considered 'Stiffened' and " &
                                 "No Further Checks Required <==", Colors.Green, HorizontalAlignment.Center, 12,
                                 General.HTMLFontStyle.Regular)
                Result_Oval_Static_ISStiffened = True
            End If

            ThisOuts.AddBlank()
        End If

        'Do a static ovalling stress check for Shell if required (stiffness check or stiffener check falied)
        If Status = "FAIL" Or Result_Oval_Static_ISStiffened = False Then
            'Add a check for the static ovalling stresses
            Dim StatusUnstiffened As String = "PASS"

            ' These lists collect the un-stiffened shell ovalling check per riser element. Elevs,
            ' Sect_Mod, the ratio list and diameters are cleared first so they can be reused.
            Dim T_2 As New List(Of Double)
            Dim Winds_Ovals_Static As New List(Of Double)
            Dim Ovalling_Static_V5sec As New List(Of Double)
            Dim Oval_Mom_2 As New List(Of Double)
            Dim Unit_Sect_Mod As New List(Of Double)
            Dim Oval_Stress_2 As New List(Of Double)
            Dim Oval_Stress_Ksi As New List(Of Double)
            Dim Ovalling_Stress As New List(Of Double)
            Elevs.Clear()
            Sect_Mod.Clear()
            Ovalling_Stress_URatio.Clear()
            diameters.Clear()

            ' The shell check runs per riser element, not per ring, so Fo_list ends up with one
            ' value per element.
            For ElemNum As Integer = 0 To MyBase.RisElems.Count - 1
                Dim RisElem As ClsRisElem = MyBase.RisElems(ElemNum)
                'Calculate Data required for table
                Dim ElevBot As Double = RisElem.Elevation       'Bottom Elevation of this pipe
                Dim Diameter As Double = RisElem.OD            'Nominal Diameter of shell
                Dim Thick As Double = RisElem.Thick(MyBase.Config.Corroded)    'Thickness of Shell
                Dim Fy As Double = RisElem.Fy(MyBase.Config.IsHot)           'Hot or Cold Yield stress of shell material
                'Static ovalling compression, wind profile is in metric n/m2
                'Convert everything to Metric prior to calc

                Dim diameter_m As Double = Diameter * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
                ' Thickness in inches is divided by 12 to feet and then converted to metres.
                Dim Thick_m As Double = Thick / 12 * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
                Dim ElevBot_m As Double = ElevBot * PublicUnits.Unit.Elevation.Flex3.Metric_Per_English

                Elevs.Add(ElevBot + GlobalVars.RefElevs.Elev_Adj)
                diameters.Add(diameter_m * PublicUnits.Unit.Length.Ft_m_3places.English_Per_Metric)
                T_2.Add(Thick_m * 12 * PublicUnits.Unit.Length.Ft_m_3places.English_Per_Metric)

                'Calculate Ovalling stress
                Dim L_v5_m As Double = Oval_V5sec(ElevBot_m)
                ' The 5-second gust speed is reported in mph. The moment below uses the element's
                ' wind pressure instead.
                Dim L_v5_Mph As Double = 2.23693 * L_v5_m
                Ovalling_Static_V5sec.Add(L_v5_Mph)
                ' The element position indexes the same Winds list used by the ring check. The
                ' reported value is the raw entry, and the next line scales it to SI.
                Dim wp As Double = Winds(ElemNum)
                Winds_Ovals_Static.Add(wp)
                wp = wp * 47.88033746061843              'Get SI value back

                ' Ovalling moment per unit height of shell is 0.08·w·d², in SI.
                Dim Oval_Mom As Double = 0.08 * wp * diameter_m ^ 2
                Oval_Mom_2.Add(Oval_Mom * PublicUnits.Unit.Force.Lb_N.English_Per_Metric)

                ' The unit-height shell inertia is t³/12, and the section modulus below is t²/6,
                ' both per metre of chimney height.
                Dim Ix As Double = (Thick_m ^ 3) / 12
                Sect_Mod.Add(Ix * 35.31466672148858 * 1728)

                ' Dividing Ix by t/2 gives Sx = t²/6 in m³ per metre of height.
                Dim Sx As Double = Ix / (Thick_m / 2)    'm^3 per m height of chimney
                Unit_Sect_Mod.Add(Sx * 10.76391041670972 * 144)

                ' Ovalling stress is M/Sx in Pa, converted to the value named psi. That value is
                ' stored for Fo_list and divided by 1000 for the ksi column.
                Dim Oval_Stress_Psi As Double = Oval_Mom / Sx / 1000 * 0.14513788098693758
                Oval_Stress_2.Add(Oval_Stress_Psi)
                Oval_Stress_Ksi.Add(Oval_Stress_Psi / 1000)

                'Compare factored member UR with factored allowable stress ratio
                Setup_Partial_SF()
                ' The shell allowable is yield divided by the 1.1 material factor, and no wind
                ' partial factor is applied in this check.
                Dim Wind_Allow As Double = Fy / 1.1
                Dim oval_allow_fac As Double = Oval_Stress_Psi / Wind_Allow
                Ovalling_Stress_URatio.Add(oval_allow_fac)
                Ovalling_Stress.Add(Wind_Allow / 1000)
                If oval_allow_fac > 1.0 Then StatusUnstiffened = "FAIL"

            Next

            'Assign values for the next loop
            Fo_list.Clear()
            ' Fo_list now refers to this run's ovalling stresses, one per element, for
            ' ActualStresses to read.
            Fo_list = Oval_Stress_2

            ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Ovalling Static Un-stiffened Shell",
                            $"{MyBase.RiserName}CALCULATION OF STATIC OVALLING STRESSES IN SHELL",
                            "Check Un-stiffened Shell Ovalling Stresses per CICIND 2010 Para 7.2.5.1 (Static)",
                            "NEUTRAL")

            Dim Tables3 As New ClsTableData(Me, 0, "", Nothing, "", False, False, True)
            With Tables3
                .Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, Elevs)
                .Cols.AddDouble(D.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, diameters)
                .Cols.AddDouble(T_in.Parameter, "", PublicUnits.Unit.Length.In_mm, T_2)
                .Cols.AddDouble(Txt_V5sec.Parameter, "", PublicUnits.Unit.Velocity.Mph_mPers, Ovalling_Static_V5sec)
                .Cols.AddDouble(Txt_wov.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Winds_Ovals_Static)
                .Cols.AddCol(Ixx_unit.Parameter, "", PublicUnits.Unit.Volume.In_mm, Sect_Mod)
                .Cols.AddDouble(Iyy_unit.Parameter, "", PublicUnits.Unit.Area.In_mm, Unit_Sect_Mod)
                .Cols.AddDouble(Mom_unit.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, Oval_Mom_2)
                .Cols.AddDouble(Txt_fo.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Oval_Stress_Ksi)
                .Cols.AddDouble(Txt_fk.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Ovalling_Stress)
                .Cols.AddCol(UR_fo_only.Parameter, "fo/fk", PublicUnits.Unit.Unity.Places3, Ovalling_Stress_URatio)

                .Notes.Add2Col( _
                               D, _
                               T_in, _
                               Txt_V5sec, _
                               Txt_wov, _
                               Ixx_unit, _
                               Iyy_unit, _
                               Mom_unit, _
                               Txt_fo, _
                               Txt_fk, _
                               UR_fo_only)

                ThisOuts.Add(.Output)
            End With

            ' Stack height and base radius are converted from feet to metres for the L/R test. The
            ' base element is found at elevation 0.
            Dim L_Total As Double = MyBase.StackHt * 0.304801
            Dim R_Total As Double = (MyBase.RisElems.FindElem_ElBot(0).OD / 2) * 0.304801
            ' For example, L = 60 m and R = 1.5 m give L/R = 40. That is below 50, so beam theory
            ' is rejected and the shell-theory ratio table is produced.
            Dim L_To_R_Ratio As Double = L_Total / R_Total

            ' Write values for L/R check
            If StatusUnstiffened = "PASS" Then
                ThisOuts.AddLine(
                                 "==> The stack was checked as an Un-stiffened stack And found to be acceptable.   " &
                                 "<==", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                ThisOuts.AddLine(
                                 "==> Any failures in the Ovalling Static Stiffening Ring check can be " &
                                 "disregarded <==", Colors.Green, HorizontalAlignment.Center, 12,
                                 General.HTMLFontStyle.Regular)
                ThisOuts.AddBlank()

                Dim ThisOuts_b As New ClsOutput_Collection
                With ThisOuts_b
                    .Add("L", "Overall height of Chimney", L_Total, "METRIC", PublicUnits.Unit.Elevation.Flex3, "METRIC")
                    .Add("R", "Radius of Chimney at base", R_Total, "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
                    .Add("L/R", "Ratio of Height to Radius for Chimney", L_To_R_Ratio, "NONE", PublicUnits.Unit.None.Places2)
                    .AddBlank()

                    ' This L/R branch is reached only when the un-stiffened check passed. Above
                    ' 50, beam theory is accepted with no further table.
                    If L_To_R_Ratio > 50 Then
                        'Beam theory can be used for the analysis
                        .AddLine("Since L/R > 50 & Stack is Stiffened then Beam Theory can Be used", Colors.Green,
                                 HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        StatusBeamTheory = "PASS"
                    Else
                        .AddLine("Since L/R < 50 & Stack is Un-Stiffened then Beam Theory Can't Be used", Colors.Red,
                                 HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "Either perform a Finite Element Analysis of the Chimney or " &
                                     "Add Stiffening Rings", Colors.Red, HorizontalAlignment.Center, 12,
                                     General.HTMLFontStyle.Regular)
                        .AddBlank()
                        .AddLine(
                                     "Finite Element Analysis will lead to reduction in compression stress at the " &
                                     "chimney base or", Colors.Red, HorizontalAlignment.Left, 12,
                                     General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "immediately above changes in diameter, but will increase compression " &
                                     "stresses elsewhere.", Colors.Red, HorizontalAlignment.Left, 12,
                                     General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "Similarly, this will lead to increases in tensile stresses at the base " &
                                     "and immediately above", Colors.Red, HorizontalAlignment.Left, 12,
                                     General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "changes in chimney diameter, which will be important in deriving bolt tensions.  " &
                                     "The increase", Colors.Red, HorizontalAlignment.Left, 12,
                                     General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "in tensile stress in these regions is approximated in the table below:",
                                     Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        .AddBlank()

                        StatusBeamTheory = "FAIL"

                        Dim Over_Elevs_3 As New List(Of Double)
                        Dim ChimneyRadius As New List(Of Double)
                        Dim DStack As New List(Of Double)
                        Dim RatioStress As New List(Of Double)
                        thicks.Clear()

                        ' Rows are produced only where the diameter changes at the next element or
                        ' at the top element. This matches the locations named in the text above.
                        For ElemNum As Integer = 0 To MyBase.RisElems.Count - 1
                            Dim RisElem As ClsRisElem = MyBase.RisElems(ElemNum)
                            ' The top element has no next element. Its own OD is then used as the
                            ' top diameter, and the Nothing test below still adds it.
                            Dim NextElem As ClsRisElem = If(ElemNum < MyBase.RisElems.Count - 1,
                                                            MyBase.RisElems(ElemNum + 1), Nothing)

                            'Calculate Data required for table
                            Dim ElevBot As Double = MyBase.RisElems.ElBot(RisElem) * 0.304801
                            Dim Diameter_Bot As Double = RisElem.OD * 0.304801
                            Dim Diameter_Top As Double = If(NextElem Is Nothing, RisElem.OD, NextElem.OD) * 0.304801

                            ' Diameters are compared with a 0.01 tolerance, so small rounding
                            ' differences between elements do not add rows.
                            If Diameter_Bot.IsNotEqual(Diameter_Top, 0.01) Or NextElem Is Nothing Then
                                Dim ChimneyRadius_t As Double = Diameter_Bot / 2      'Nominal Radius of shell
                                Dim Thick As Double = RisElem.Thick(Config.Corroded) * 25.4 'Thickness of Shell

                                ' Eqn 8.1 with R and L in metres and t in millimetres divided by
                                ' 1000. For R = 1.5 m, L = 60 m and t = 10 mm, the ratio is 1 +
                                ' 20.25/36 ≈ 1.56.
                                Dim RatioNormalizedStress As Double =
                                        1 + 6 * ChimneyRadius_t ^ 3 / (L_Total ^ 2 * (Thick / 1000))

                                'Establish chimney values for tables
                                Over_Elevs_3.Add(ElevBot)
                                thicks.Add(Thick)
                                ChimneyRadius.Add(ChimneyRadius_t)
                                DStack.Add(L_Total)
                                RatioStress.Add(RatioNormalizedStress)

                            End If
                        Next

                        Dim Tables4 As New ClsTableData(Me, TOCLevel + 1,
                                                        $"{MyBase.RiserName}Beam Theory Check",
                            $"{MyBase.RiserName}Calculated Ratio of Tensile stress per Shell Theory / Tensile Stress per Beam Theory",
                            "Ref Equation 8.1")
                        With Tables4
                            .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, Over_Elevs_3, "METRIC",
                                            "METRIC")
                            .Cols.AddDouble("L", "", PublicUnits.Unit.Length.Ft_m_3places, DStack, "METRIC", "METRIC")
                            .Cols.AddDouble("R", "", PublicUnits.Unit.Length.Ft_m_3places, ChimneyRadius, "METRIC",
                                            "METRIC")
                            .Cols.AddCol("t", "", PublicUnits.Unit.Length.In_mm, 2, 1, thicks, "METRIC", "METRIC")
                            .Cols.AddDouble("Ratio", "", PublicUnits.Unit.None.Places3, RatioStress, "METRIC",
                                            "METRIC")

                            .Notes.AddLine("Ratio : Tensile Stress Per Shell Theory/Tensile Stress per Beam Theory")
                            .Notes.AddLine("        1+6*R^3 / (L^2 * (t/1000))    {Equation 8.1}")

                            ThisOuts_b.Add(.Output)
                        End With
                    End If
                End With

                ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Verify Beam Theory Acceptable",
                                $"{MyBase.RiserName}Verify that Beam Theory can be Used per Para 8.2",
                                "For un-stiffened chimney need L/R > 50 to use Beam Theory",
                                StatusBeamTheory)
                ThisOuts.AddBlank()
                ThisOuts.Add(ThisOuts_b)

            Else
                ThisOuts.AddLine(
                                 "==> The stack was checked as an Un-stiffened stack And found to FAIL               <==",
                                 Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                ThisOuts.AddLine(
                                 "==> Please add stiffening rings to the stack to allow it be considered 'Stiffened'" &
                                 "<==", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
                ThisOuts.AddBlank()

                ' When the un-stiffened check fails, the L/R result is still reported with its own
                ' status. No shell-theory table is built on this path.
                If L_To_R_Ratio > 50 Then
                    StatusBeamTheory = "PASS"
                    ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Verify Beam Theory Can be Used",
                                    $"{MyBase.RiserName}Verify that Beam Theory can be Used per Para 8.2",
                                    "For un-stiffened chimney need L/R > 50 to use Beam Theory", StatusBeamTheory)
                    ThisOuts.AddBlank()

                    With ThisOuts
                        .AddLine(
                                     $"The chimney is un-stiffened and since L/r = " &
                                     $"{PublicUnits.Unit.None.Places2.SendStrToForm(L_To_R_Ratio, False, False)} >= 50 then Beam Theory is Acceptable.",
                                     Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "ValretroStack uses beam theory and therefore it is am acceptable tool for this stack.",
                                     Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    End With

                Else
                    StatusBeamTheory = "FAIL"
                    ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Verify Beam Theory Can be Used",
                                    $"{MyBase.RiserName}Verify that Beam Theory can be Used per Para 8.2",
                                    "For un-stiffened chimney need L/R > 50 to use Beam Theory", StatusBeamTheory)
                    ThisOuts.AddBlank()

                    With ThisOuts
                        .AddLine(
                                     $"The chimney is un-stiffened and since L/r = " &
                                     $"{PublicUnits.Unit.None.Places2.SendStrToForm(L_To_R_Ratio, False, False)} < 50 then Shell Theory or Finite Element",
                                     Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "must be used.  ValretroStack uses beam theory and it is not acceptable for this stack.",
                                     Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                        .AddLine(
                                     "Another option is to add stiffening rings so that the stack is considered 'Stiffened'.",
                                     Colors.Red, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    End With

                End If
            End If

            ThisOuts.AddBlank()
        Else
            ' Reached only when the rings passed every check, so beam theory is reported as
            ' acceptable without an L/R test.
            StatusBeamTheory = "PASS"
            ThisOuts.AddHdr(TOCLevel, $"{MyBase.RiserName}Verify Beam Theory Can be Used",
                            $"{MyBase.RiserName}Verify that Beam Theory can be Used per Para 8.2",
                            "", StatusBeamTheory)
            ThisOuts.AddBlank()
            ThisOuts.AddLine("Since the Chimney is considered to be Stiffened then Beam Theory can be used.",
                             Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            ThisOuts.AddBlank()
        End If

        ' The returned status reflects only ring spacing and inertia, or "FAIL" when there are no
        ' rings. Ring stress, un-stiffened shell and beam theory outcomes appear only in the
        ' report text.
        Return New OutputResult(ThisOuts, Status)

    End Function


End Class
