''' <summary>
''' Defines the inputs and calculations for seismic loads on a stack under IS 1893-2015, with one
''' set of inputs for standard design spectra and one for site-specific spectra. Every property
''' setter stores its value and then calls Validate, which clears and rechecks all errors and
''' refreshes the bound UI entries. Calculations must run first, because it stores the
''' finite-element model in FEA, and the private helper functions read that model. The helpers turn
''' zone, damping, soil, period, slenderness and foundation type into a horizontal coefficient Ah
''' and a vertical coefficient Av. Calculations then spreads these over each element as member loads
''' and builds a report table.
''' </summary>
<Serializable>
Public Class EQ_Indian2015
    Inherits EQBase
    Implements ISeismicStandard

    ''' <summary>
    ''' Table 15 multipliers for damping. Each key is a damping percentage and each value is the
    ''' factor applied to the zone factor. Lower damping gives a larger factor, and the key 5 pairs
    ''' with 1.0. ZoneFac sorts these keys itself, so the order of entries here does not matter.
    ''' </summary>
    Private Shared ReadOnly dampFactors As New Dictionary(Of Double, Double) From {
    {30, 0.5},
        {25, 0.55},
        {20, 0.6},
        {15, 0.7},
        {10, 0.8},
        {7, 0.9},
        {5, 1.0},
        {2, 1.4},
        {1, 1.6},
        {0.5, 1.9},
        {0.0, 3.2}}

    ''' <summary>
    ''' Cv against the slenderness K = h'/rg, with keys running from 5 to 50. Cv holds K values
    ''' outside that range to the end entries and uses neighbouring keys for values in between.
    ''' </summary>
    Private Shared ReadOnly CvData As New Dictionary(Of Double, Double) From {
    {5, 1.02},
        {10, 1.12},
        {15, 1.19},
        {20, 1.25},
        {25, 1.3},
        {30, 1.35},
        {35, 1.39},
        {40, 1.43},
        {45, 1.47},
        {50, 1.5}}

    '******************************************************************************************

#Region "Properties that Apply Across All Design Codes"
    Public Property Title As String
    Public Property TitleUI As UIEntry

    '**********************************************

    Public Property SiteSpecific As Units.Boolean
    ''' <summary>
    ''' Tooltip text for the site-specific checkbox. It is built in the constructor and passed to
    ''' the checkbox there, and likewise for each TT_ field below.
    ''' </summary>
    Private TT_SS As String

#End Region

    '*********************************************

#Region "Standard Specific Spectra Only"
    ''' <summary>
    ''' Each setter in this class, Zone included, runs the full Validate after storing the value. A
    ''' change to any one input therefore clears and re-reports every error.
    ''' </summary>
    Public Property Zone As String
        Get
            Return _Zone
        End Get
        Set(value As String)
            _Zone = value
            Validate()
        End Set
    End Property
    Private _Zone As String
    ''' <summary>
    ''' Values offered in the zone dropdown, which ZoneUI binds by name. Z maps "0", "II", "III" and
    ''' "IV" to their own factors, and every other string, "V" among them, gets 0.36.
    ''' </summary>
    Public ReadOnly Property ZoneList As IEnumerable(Of String)
        Get
            Return {"0", "If", "II", "III", "IV", "V"}
        End Get
    End Property
    Public Property ZoneUI As UIDropDown
    Private TT_Text_Cat As String

    '**
    Public Property Damp As Double
        Get
            Return _Damp
        End Get
        Set(value As Double)
            _Damp = value
            Validate()
        End Set
    End Property
    Private _Damp As Double
    Public Property DampUI As UIEntry
    Private TT_Damp As String

    '**
    Public Property SoilType As String
        Get
            Return _SoilType
        End Get
        Set(value As String)
            _SoilType = value
            Validate()
        End Set
    End Property
    Private _SoilType As String
    ''' <summary>
    ''' Soil choices for the dropdown. Sag has explicit cases for the medium and soft entries and
    ''' uses the rock curve for anything else.
    ''' </summary>
    Public ReadOnly Property SoilTypeList As List(Of String)
        Get
            Return {
                Code_Indian2016.EQ_IS2015_Soil_Rock,
                Code_Indian2016.EQ_IS2015_Soil_Med,
                Code_Indian2016.EQ_IS2015_Soil_Soft
            }.ToList()
        End Get
    End Property
    Public Property SoilTypeUI As UIDropDown
    Private TT_Soil As String
#End Region

    '****************************************************************

#Region "Not Site Specific"
    Public Property I As Double
        Get
            Return _I
        End Get
        Set(value As Double)
            _I = value
            Validate()
        End Set
    End Property
    Private _I As Double
    Public Property ImportanceUI As UIEntry
    Private TT_ImportanceFac As String

    '**
    Public Property R As Double
        Get
            Return _R
        End Get
        Set(value As Double)
            _R = value
            Validate()
        End Set
    End Property
    Private _R As Double
    Public Property RUI As UIEntry
    Private TT_R As String
#End Region

    '*************************************************************

#Region "Site Specific"
    ''' <summary>
    ''' Sa/g entered by the user. Sag returns it unchanged when SiteSpecific is set, and the zone,
    ''' damping and soil inputs are then bypassed.
    ''' </summary>
    Public Property SagSiteSpecific As Double
        Get
            Return _SagSiteSpecific
        End Get
        Set(value As Double)
            _SagSiteSpecific = value
            Validate()
        End Set
    End Property
    Private _SagSiteSpecific As Double
    Public Property SagSiteSpecificUI As UIEntry
    Private TT_Sag As String
#End Region

    '***************************************************************

    Public Property FoundType As String
        Get
            Return _FoundType
        End Get
        Set(value As String)
            _FoundType = value
            Validate()
        End Set
    End Property
    Private _FoundType As String
    ''' <summary>
    ''' Foundation choices. Dv picks its polynomial by matching FoundType against the first two
    ''' entries, and any other value falls to the third, pile formula.
    ''' </summary>
    Public ReadOnly Property FoundList As List(Of String)
        Get
            Return {
                Code_Indian2016.EQ_IS2015_Found_Fixed,
                Code_Indian2016.EQ_IS2016_Found_Raft,
                Code_Indian2016.EQ_IS2015_Found_Pile
            }.ToList()
        End Get
    End Property
    Public Property FoundTypeUI As UIDropDown
    Private TT_Found As String

    '*****************************************************************

    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            ' The fixed list of editable entries for this standard. Fac_Live and Fac_Oper come
            ' from the base class and are included so they appear with the standard-specific
            ' inputs.
            Return New IEntry() {TitleUI, SiteSpecific, ZoneUI, DampUI, SoilTypeUI, ImportanceUI, RUI, SagSiteSpecificUI, FoundTypeUI, Fac_Live, Fac_Oper}
        End Get
    End Property

    ''' <summary>
    ''' Rechecks every numeric input from a clean error state. The Boolean arguments and step value
    ''' are passed to ValueMeets as they stand.
    ''' </summary>
    Public Overrides Sub Validate()

        ' Errors are cleared first, so only the checks below remain reported after each call, and
        ' a value that becomes valid loses its old error.
        ClearErrorsAll()

        ValueMeets("I", I, ">=", 1.0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets("I", I, "<=", 1.5, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)
        ValueMeets("I", I, ">", 0, PublicUnits.Unit.None.Places3, Header, "", False, False, 0.01)

        ' Damping must be positive, because ZoneFac looks it up as a percentage in Table 15, where
        ' 0 is the lowest key.
        ValueMeets("Damp", Damp, ">", 0, PublicUnits.Unit.None.Places3, Header, "", True, False, 0.01)

        ' R is bounded to 1.0–2.0. It is a divisor in Ah, so the lower bound also keeps it away
        ' from zero.
        ValueMeets("R", R, ">=", 1.0, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets("R", R, "<=", 2.00, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)

        ' Raised after all checks so that bound UI entries re-read values and error states
        ' together.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    ''' <summary>
    ''' Builds the UI entries first and then assigns the default inputs through their setters, so
    ''' each default triggers Validate. Header is assigned last.
    ''' </summary>
    Public Sub New()
        '****** Define the Standard Specific Properties *************

        Title = "Standard: IS 1893-2015"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "IS:1893-2015 Criteria for Earthquake Resistant Design of Struc", "TitleUI") With {.Description = Title}


        TT_SS = MultiLine(
            {"Check this option if Site Specific Spectra are being used.  If this option",
             "is NOT checked, then that means that standard spectra are being used ",
             "following the criteria in Figure 1.  If this box is checked then you must",
             "also enter the Sag parameter.  The Horizontal Seismic Coefficient is then ",
             "calculated using:  Ah = Sag * I / R {Para 7.3.1}"})
        ' SiteSpecific is a Units.Boolean. Elsewhere it is used directly as a Boolean in If tests
        ' and visibility lambdas.
        SiteSpecific = New Units.Boolean(Me, "SiteSpec", "Use Site Specific Spectra", TT_SS, NameOf(SiteSpecific))

        '**
        TT_Text_Cat = MultiLine(
            {"Zone factor corresponding to each zone is as given in Table 14 (Zone Factors",
             "in important towns are also listed in Annex D.  This value is only applicable",
             "when Standard Specific Spectra are used, it is not used when Site specific",
             "Spectra are selected",
             "Zone 0 - Use this if there is no seismic to be considered",
             "Zone II  : Corresponds to Zone Factor of 0.10 at 5% damping",
             "Zone III : Corresponds to Zone Factor of 0.16 at 5% damping",
             "Zone IV  : Corresponds to Zone Factor of 0.24 at 5% damping",
             "Zone V   : Corresponds to Zone Factor of 0.36 at 5% damping"})
        ' Zone, damping and soil are shown only when SiteSpecific is off, and the Sa/g entry below
        ' is shown only when it is on. The two groups of inputs are therefore never visible
        ' together.
        ZoneUI = New UIDropDown(Me, NameOf(Zone), "Zone", TT_Text_Cat, NameOf(ZoneUI)) With {
        .Description = "Seismic Zone for (Standard Spectra Only)",
        .BindItemSource = NameOf(Me.ZoneList),
        .SetVisibility = Function(x As EQ_Indian2015) Not x.SiteSpecific
        }
        '**
        TT_Damp = MultiLine(
            {"The factor Z obtained based upon zone selected is for 5% damping.  " &
             "Enter the actual damping, and the software will calculate the zone " &
             "factor using this entered value and table 15.  The value of damping " &
             "is entered as a percentage, for example entering 5 is taken as 5%.  " &
             "This value is only used if Standard Specific Spectra are being used."})
        DampUI = New UIEntry(Me, NameOf(Damp), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Percentage, NameOf(Damp), TT_Damp, NameOf(DampUI)) With {
    .Description = "Damping Value Entered as Percentage (Standard Spectra Only)",
    .SetVisibility = Function(x As EQ_Indian2015) Not x.SiteSpecific
    }

        '**
        TT_Soil = MultiLine(
             {"Select the type of Soil which is most representative of the location",
              "where the stack will be located.  This option is ONLY used if Standard",
              "Site Spectra are being used, the soil selection will NOT be used if Site",
              "Specific Spectra are being followed for the design"})
        SoilTypeUI = New UIDropDown(Me, NameOf(SoilType), "Soil", TT_Soil, NameOf(SoilTypeUI)) With {
        .Description = "Soil Type (Standard Spectra Only)",
        .BindItemSource = NameOf(Me.SoilTypeList),
        .SetVisibility = Function(x As EQ_Indian2015) Not x.SiteSpecific
        }

        '**
        TT_ImportanceFac = MultiLine(
            {"Importance Factor per Table 9:",
             "",
             "Type of Structure                         Category     Imp Fac",
             "Reinforced Concrete ventilation stack       2.0         1.5",
             "Reinforced concrete chimneys                 2.0         1.5",
             "Reinforced brick mason chimney               2.0         1.5",
             "Un-reinforced brick masonry chimney           4.0         1.0",
             "Reinforced concrete TV tower                  2.0         1.5",
             "Electric/traffic light pole                  4.0         1.0",
             "Steel Stack                                  2.0         1.5 <===== Default",
             "Silos                                        2.0         1.5"})
        ImportanceUI = New UIEntry(Me, NameOf(I), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "I", TT_ImportanceFac, NameOf(ImportanceUI)) With {
            .Description = "Importance Class"
            }

        '**
        TT_R = MultiLine(
            {"Table 10: Reduction Factor (4) applicable to Stack Like Structures:",
             "",
             "Type of Structure                Reduction Factor (R)",
             "Reinforced concrete T.V. tower          1.5",
             "Reinforced concrete ventilation stack   1.5",
             "Reinforced concrete chimney             1.5",
             "Reinforced brick masonry chimney        1.25",
             "Steel Chimney                           2.0  <===== Default",
             "Steel refinery vessels                  2.0",
             "Un-reinforced brick masonry chimney     1.0",
             "Reinforced electric/traffic pole        2.0",
             "Silos                                   2.0"})
        RUI = New UIEntry(Me, NameOf(R), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "R", TT_R, NameOf(RUI)) With {
            .Description = "Response Factor"
            }


        '***

        TT_Sag = MultiLine(
            {"Spectral Response if Site Specific Spectra is being used.  Not used " &
             "if Standard Spectra is being used"})
        ' Unlike the other three visibility lambdas, this one reads SiteSpecific.Value, so it is
        ' the only entry shown when site-specific spectra are chosen.
        SagSiteSpecificUI = New UIEntry(Me, NameOf(SagSiteSpecific), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, $"{Html.Subscript("S", "a")}/g", TT_Sag, NameOf(SagSiteSpecificUI)) With {
            .Description = "Spectral Response (Site Specific Spectra Only)",
            .SetVisibility = Function(x As EQ_Indian2015) x.SiteSpecific.Value
            }

        '**
        TT_Found = MultiLine(
            {"The type of foundation system which is used to determine Dm and Dv per Table 11.  ",
             "Fixed Base:      Fixed base or raft on hard soil (based on N values)",
             "Raft:            Raft on soil (based on N values)",
             "Pile Foundation: Pile Foundation"})
        FoundTypeUI = New UIDropDown(Me, NameOf(FoundType), "FoundType", TT_Found, NameOf(FoundTypeUI)) With {
            .Description = "Foundation Type",
            .BindItemSource = NameOf(Me.FoundList)
            }


        '******** Set the Default Values ******************
        Zone = "V"

        ' These defaults match the fallback values in FileIO, so a key missing from a file
        ' restores the same state as a new instance.
        I = 1.5
        R = 2.0
        SoilType = Code_Indian2016.EQ_IS2015_Soil_Rock
        Damp = 5.0
        SagSiteSpecific = 1.0
        FoundType = Code_Indian2016.EQ_IS2015_Found_Fixed

        '*** Properties that apply to all codes
        Code_Seismic = "Code_Seismic_Indian2015"
        ' Header is the label passed to every ValueMeets call in Validate.
        Header = "Seismic Indian 2016"
    End Sub

    ''' <summary>
    ''' Copies the inputs onto a fresh instance through its setters, so the copy runs Validate once
    ''' per property. CloneBase then handles state kept by the base class.
    ''' </summary>
    Public Function Clone() As EQ_Indian2015
        Dim New_EQ_IS = New EQ_Indian2015
        With New_EQ_IS
            .Title = Me.Title
            .Zone = Me.Zone
            .Damp = Me.Damp
            .I = Me.I
            .R = Me.R
            .SoilType = Me.SoilType
            .SagSiteSpecific = Me.SagSiteSpecific
            .FoundType = Me.FoundType
            ' Copies only the flag value. The clone keeps its own Units.Boolean object, which was
            ' built by its constructor.
            .SiteSpecific.Value = Me.SiteSpecific.Value
        End With
        Me.CloneBase(New_EQ_IS.[With]())
        Return New_EQ_IS.[With]()
    End Function

    ''' <summary>
    ''' Reads or writes each input under a key formed from the caller's prefix. Each LineIO call
    ''' carries the same default that the constructor assigns.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements ISeismicStandard.FileIO

        ' Every key is namespaced under "INDIAN2016.", so these entries can share a file with
        ' other standards that use the same caller prefix.
        prefix = prefix & "INDIAN2016."

        LineIO(prefix & "ZONE", Zone, "V")
        LineIO(prefix & "DAMP", Damp, 5.0)
        LineIO(prefix & "I", I, 1.5)
        LineIO(prefix & "R", R, 2.0)
        LineIO(prefix & "SAG", SagSiteSpecific, 1.0)
        LineIO(prefix & "FOUNDTYPE", FoundType, Code_Indian2016.EQ_IS2015_Found_Fixed)

        ' SiteSpecific and the base-class factors use their own LineIO members rather than the
        ' class's LineIO helper.
        SiteSpecific.All.LineIO(prefix & "SITESPECIFIC", False)

        Fac_Live.Places3.LineIO(prefix & "FAC_LIVE", 0.6)
        Fac_Oper.Places3.LineIO(prefix & "FAC_OPER", 0.6)
    End Sub

    '****************************************************************************************************

    Private ReadOnly Property DynMode As ClsDynMode
        Get
            ' All seismic values take the mode with the lowest period among the first modes from
            ' the model stored in FEA. That is why Calculations must set FEA before any helper is
            ' called.
            Return FEA.DynModes.MinPeriodFirstMode
        End Get
    End Property
    ''' <summary>
    ''' Looks up the BsParam entry from the stack's damping criteria for the selected mode number.
    ''' </summary>
    Private Function Bs() As Parameter
        Return GlobalValretroStack.StackSys.DampCriteria.BsParam(DynMode.ModeNum)
    End Function
    ''' <summary>
    ''' Wraps the selected mode's frequency as a report parameter. It is recomputed on every call,
    ''' so it always reflects the current FEA.
    ''' </summary>
    Private Function N() As Parameter
        Return New Parameter("n", "Natural Frequency", DynMode.Frequency,
        PublicUnits.Unit.Dynamic.Hz, "ENGLISH")
    End Function
    ''' <summary>
    ''' The period of the selected mode. Sag calls this several times per branch, and each call
    ''' rebuilds the Parameter from the same mode.
    ''' </summary>
    Private Function T() As Parameter
        Return New Parameter("T", "Period of Vibration", DynMode.Period, PublicUnits.Unit.Dynamic.Period, "ENGLISH")
    End Function
    ''' <summary>
    ''' Effective zone factor Z = Z14 × Fac, where Fac is the damping multiplier from ZoneFac. For
    ''' example, zone "III" at a damping whose factor is 1.0 gives 0.16 × 1.0 = 0.16, and zone "0"
    ''' gives 0 whatever the damping.
    ''' </summary>
    Private Function Z() As Parameter
        Dim Z_14 As Double
        If Zone = "0" Then
            Z_14 = 0.0
        ElseIf Zone = "II" Then
            Z_14 = 0.1
        ElseIf Zone = "III" Then
            Z_14 = 0.16
        ElseIf Zone = "IV" Then
            Z_14 = 0.24
        Else
            Z_14 = 0.36
        End If
        Dim Z_14_Param = New Parameter($"{Html.Subscript("Z", "14")}", "Seismic Zone Factor per IS 1893 Table 14", Z_14, PublicUnits.Unit.None.Places2, "ENGLISH")
        Dim Factor = New Parameter("Fac", "Seismic Zone Factor per IS 1893 Table 14", ZoneFac, PublicUnits.Unit.None.Places2, "ENGLISH")
        ' The description embeds both factors so the report shows how Z was formed, not just its
        ' value.
        Dim Z_14_Times_Factor = New Parameter("Z", $"Effective Zone Factor based upon Damping: {Z_14_Param}•{Factor}", Z_14 * Factor, PublicUnits.Unit.None.Places3, "ENGLISH")
        Return Z_14_Times_Factor
    End Function
    ''' <summary>
    ''' Builds parallel key and value lists from dampFactors and hands them to List_Lookup with Damp
    ''' as the lookup value. For example, Damp = 5 corresponds to the key 5, whose factor is 1.0.
    ''' </summary>
    Private Function ZoneFac() As Double
        '** Per Table 15:  Multiplying Factors for the Design Spectra for Damping
        Dim keys = New List(Of Double)(dampFactors.Keys)
        ' Sorting and then reversing gives descending keys (30 down to 0.0). The values list is
        ' then built from these keys in the same order, so each factor stays paired with its key.
        keys.Sort()
        keys.Reverse()
        Dim values = keys.Select(Function(key) dampFactors(key)).ToList
        Dim Fac = List_Lookup(keys, values, Damp, True, True)
        Return Fac
    End Function
    Private Function Sag() As Parameter
        Dim RetParam As Parameter
        Dim Parameter = $"{Html.Subscript("S", "g")}/a"

        ' Site-specific spectra skip the soil and period logic entirely.
        If SiteSpecific Then
            Return New Parameter(Parameter, "Site Specific Spectra entered by User", SagSiteSpecific, PublicUnits.Unit.None.Places3, "ENGLISH")
        End If

        ' For example, with T = 0.05 s every soil gives 1 + 15 × 0.05 = 1.75. At T = 1.0 s, rock
        ' gives 1/1.0 = 1.0, medium 1.36 and soft 1.67.
        Select Case SoilType
            Case Code_Indian2016.EQ_IS2015_Soil_Med
                ' Medium soil keeps the 2.5 plateau up to 0.55 s. Just past the corner, 1.36/0.55
                ' ≈ 2.47.
                If T() <= 0.1 Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.1 s : 1+15•T  [Fig 1]", 1 + 15 * T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                ElseIf ((T() > 0.1) And (T() <= 0.55)) Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.55 s : 2.5 [Fig 1]", 2.5,
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                Else
                    RetParam = New Parameter(Parameter, "Since T > 0.55 s : 1.36/T  [Fig 1]", 1.36 / T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                End If
            ' Soft soil has the longest plateau, up to 0.67 s, after which the curve decays as
            ' 1.67/T.
            Case Code_Indian2016.EQ_IS2015_Soil_Soft
                If T() <= 0.1 Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.1 s : 1+15•T  [Fig 1]", 1 + 15 * T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                ElseIf ((T() > 0.1) And (T() <= 0.67)) Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.67 s : 2.5  [Fig 1]", 2.5,
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                Else
                    RetParam = New Parameter(Parameter, "Since T > 0.67 s : 1.67/T [Fig 1]", 1.67 / T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                End If
            ' Rock and any unmatched soil string share this branch. The plateau ends at 0.4 s,
            ' where 1/0.4 = 2.5, so the decay starts level with the plateau.
            Case Else
                If T() <= 0.1 Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.1 s : 1+15•T  [Fig 1]", 1 + 15 * T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                ElseIf ((T() > 0.1) And (T() <= 0.4)) Then
                    RetParam = New Parameter(Parameter, "Since T ≤ 0.4 s : 2.5  [Fig 1]", 2.5,
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                Else
                    RetParam = New Parameter(Parameter, "Since T > 0.4 s : 1/T  [Fig 1]", 1 / T(),
                                             PublicUnits.Unit.None.Places3, "ENGLISH")
                End If
        End Select
        Return RetParam
    End Function
    ''' <summary>
    ''' Returns Cv for the stack's slenderness, or for OverrideK when a caller passes one. Values
    ''' below the first key or above the last key are held at 1.02 or 1.5.
    ''' </summary>
    Private Function Cv(Optional OverrideK As Double = -1) As Parameter
        Dim keys = New List(Of Double)(CvData.Keys)
        keys.Sort()

        '** Set Range
        Dim _val As Double
        ' -1 acts as the "not given" marker and is compared within a 0.01 tolerance. Without an
        ' override, K is derived from H and Rg, which read the current model.
        Dim _K As Double = If(OverrideK.IsNotEqual(-1, 0.01), OverrideK, K.Value)

        If _K <= keys.First Then
            _val = CvData(keys.First)
        ElseIf _K >= keys.Last Then
            _val = CvData(keys.Last)
        Else
            ' Searches for the pair of sorted keys that brackets K. For example, K = 12 falls
            ' between 10 and 15, so 1.12 and 1.19 are passed to Interpolate_LinLin, and a
            ' straight-line blend gives about 1.148.
            For i As Integer = 0 To keys.Count - 2
                If _K >= keys(i) AndAlso _K <= keys(i + 1) Then
                    _val = Interpolate_LinLin(keys(i), _K, keys(i + 1), CvData(keys(i)),
                    CvData(keys(i + 1)), True)
                    Exit For
                End If
            Next i
        End If
        Return New Parameter(Html.Subscript("C", "v"), "Coefficient from Table 7", _val, PublicUnits.Unit.None.Places3, "NONE")
    End Function
    ''' <summary>
    ''' Shear distribution factor for a relative position x/h, with the polynomial chosen by
    ''' FoundType. Calculations passes x'/h', the distance from the top divided by the stack height,
    ''' so 0 is the top and 1 is the base.
    ''' </summary>
    Private Function Dv(_xh As Double) As Parameter
        Dim _xh_Param = New Parameter(Html.Subscript("x", "h"), "Ratio of distance along length to height:  x / h", _xh, PublicUnits.Unit.None.Places3, "ENGLISH")

        Select Case FoundType
            ' Fixed base: at x/h = 1 this gives 1.1 + 0.75 + 0.9 = 2.75. At x/h = 0.5 it gives
            ' about 0.778 + 0.375 + 0.056 ≈ 1.209, and at the top it is 0.
            Case Code_Indian2016.EQ_IS2015_Found_Fixed
                Return New Parameter(Html.Subscript("D", "v"), $"Shear Distribution Factor: 1.1•{_xh_Param.Superscript("0.5")}+0.75•{_xh_Param}+0.9•{_xh_Param.Superscript("4")} [{Ref.Tbl} 12]",
                                     1.1 * (_xh_Param ^ 0.5) + 0.75 * _xh_Param + 0.9 * _xh_Param ^ 4,
                                     PublicUnits.Unit.None.Places3, "ENGLISH")
            ' Raft: the middle term is subtracted, so at x/h = 1 this gives 1.1 − 0.75 + 0.65 =
            ' 1.0.
            Case Code_Indian2016.EQ_IS2016_Found_Raft
                Return New Parameter(Html.Subscript("D", "v"), $"Shear Distribution Factor: 1.1•{_xh_Param.Superscript("0.5")}-0.75•{_xh_Param}+0.65•{_xh_Param.Superscript("4")} [{Ref.Tbl} 12]",
                                     1.1 * _xh_Param ^ 0.5 - 0.75 * _xh_Param + 0.65 * _xh_Param ^ 4,
                                     PublicUnits.Unit.None.Places3, "ENGLISH")
            ' Pile, used for any other string: at x/h = 1 this gives 0.66 − 0.2 + 0.54 = 1.0.
            Case Else
                Return New Parameter(Html.Subscript("D", "v"), $"Shear Distribution Factor: 0.66•{_xh_Param.Superscript("0.5")}-0.2•{_xh_Param}+0.54•{_xh_Param.Superscript("4")} [{Ref.Tbl} 12]",
                                     0.66 * _xh_Param ^ 0.5 - 0.2 * _xh_Param + 0.54 * _xh_Param ^ 4,
                                     PublicUnits.Unit.None.Places3, "ENGLISH")
        End Select
    End Function
    ''' <summary>
    ''' Radius of gyration of the last element in FEA.RisElems, using the corroded or uncorroded
    ''' section according to FEA.Config.Corroded. This needs at least one element, which
    ''' Calculations checks before any call that reaches it.
    ''' </summary>
    Private Function Rg() As Parameter
        Dim TopElem As ClsRisElem = FEA.RisElems.Item(FEA.RisElems.Count - 1)
        ' The returned radius is in inches, so it is scaled by 25.4/1000 to give metres, matching
        ' the METRIC unit system of the returned parameter.
        Dim radGyr As Double = TopElem.RadOfGyration(FEA.Config.Corroded)
        Return New Parameter(Html.Subscript("r", "g"),
            "Radius of Gyration of Base Section",
                                 radGyr * 25.4 / 1000,
        PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function
    ''' <summary>
    ''' Stack height scaled by the same 0.304801 factor that K and Calculations apply. The
    ''' quantities compared against it are therefore in one consistent unit.
    ''' </summary>
    Private Function H() As Parameter
        Return New Parameter("h'",
            "Height of Stack",
            GlobalValretroStack.StackSys.StackHt() * 0.304801,
        PublicUnits.Unit.Elevation.Flex3, "METRIC")
    End Function
    ''' <summary>
    ''' Slenderness, the stack height divided by the radius of gyration. This value drives the Cv
    ''' lookup, so a change to either length's scaling changes Cv directly.
    ''' </summary>
    Private Function K() As Parameter
        Dim val As Double = GlobalValretroStack.StackSys.StackHt() * 0.304801 / Rg()
        Return New Parameter("K", $"{H()}/{Rg()}", val, PublicUnits.Unit.None.Places2, "ENGLISH")
    End Function
    ''' <summary>
    ''' With defaults in zone "V", rock, I = 1.5, R = 2.0 and a period on the plateau (Sag = 2.5),
    ''' and taking the damping factor at 5% as 1.0, the result is Ah = 0.36/2 × 2.5 × 0.75 = 0.3375.
    ''' </summary>
    Private Function Ah() As Parameter
        Dim strParam As String = Html.Subscript("A", "h")
        If SiteSpecific Then
            Return New Parameter(strParam, $"Horiz Seismic Coefficient: ({Sag()})•I/R [{Ref.Sec}7.3.1]",
            Sag() * I / R,
            PublicUnits.Unit.None.Places3, "ENGLISH")
        Else
            ' Only the standard-spectrum form halves Z. The site-specific form above uses the
            ' user's Sa/g with I/R alone.
            Return New Parameter(strParam, $"Horiz Seismic Coefficient: (Z/2)•({Sag()})•I/R [{Ref.Sec}7.3.1]",
            Z() / 2 * Sag() * (I / R),
            PublicUnits.Unit.None.Places3, "ENGLISH")
        End If
    End Function
    ''' <summary>
    ''' With the Ah of 0.3375 from the example above, the factor here gives Av = 0.225.
    ''' </summary>
    Private Function Av() As Parameter
        '** Vertical Seismic Coefficient taken as 2/3*Ah [7.4]
        Return New Parameter(Html.Subscript("A", "v"),
            $"Ver Seismic Coeffient: (2/3)•{Ah()}  [{Ref.Sec}7.4]",
                           2.0 / 3.0 * Ah(),
                           PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' Main entry point. It stores the model, clears earlier loads, writes the inputs and derived
    ''' coefficients to the report, and then loads each element. It returns the report collection,
    ''' and adds loads to SeismicLoads and SeismicLoadsVertical as side effects.
    ''' </summary>
    Public Function Calculations(_FEA As ClsRisFEA) _
        As ClsOutput_Collection Implements ISeismicStandard.Calculations

        ' Must come first, because DynMode, Rg, the element loop and every coefficient read this
        ' field.
        Me.FEA = _FEA
        Dim Output = New ClsOutput_Collection
        ' Clearing both load sets lets a repeated run replace the previous loads instead of adding
        ' to them.
        SeismicLoads.Clear()
        SeismicLoadsVertical.Clear()
        Output.AddHdr(0, "Seismic Loads Per IS 1893 - 2015",
                      "Seismic Loads Per IS 1893 - 2015",
                      "All seismic loads are based upon the lowest period calculated of First Mode.",
                      "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12.0, General.HTMLFontStyle.Bold)
        Output.AddBlank()
        Output.Add(InputEcho)

        Dim StackHtFt As Double = GlobalValretroStack.StackSys.StackHt() * 0.304801

#Region "If more than one Stack Section, Then use Segments"
        ' Frequency and period are reported even when there are no elements. The block below needs
        ' at least one element, because Rg reads the last one.
        Output.Add({N(), T()})

        If FEA.RisElems.Count > 0 Then
            Output.Add({H(), Rg(), K(), Cv(), Sag(), Z(), Ah(), Av()})

            Dim x_CalcElev As New List(Of Double)
            Dim y_W As New List(Of Double)
            Dim x_xh As New List(Of Double)
            Dim y_xh As New List(Of Double)
            Dim x_V As New List(Of Double)
            Dim y_Dv As New List(Of Double)
            Dim x_Avx = New List(Of Double)

            ' RisElems(i) is paired with Members(i) by index, so both collections must list the
            ' same elements in the same order.
            For i As Integer = 0 To FEA.RisElems.Count - 1
                Dim elem = FEA.RisElems(i)
                Dim ElTopFt = elem.Elevation * 0.304801
                Dim ElBotFt = FEA.RisElems.ElBot(elem) * 0.304801
                Dim CalcElevFt As Double = (ElTopFt + ElBotFt) / 2
                ' An element's mid-height is the average of its top elevation and the bottom
                ' elevation from ElBot, each scaled by the same 0.304801 factor.
                Dim memb As ClsMemb = FEA.Members(i)

                Dim WeightPer_Area As Double
                Dim w As Double

                ' Only cylinder member types get a weight here. Any other type keeps w at zero, so
                ' it receives zero horizontal and vertical load.
                If memb.MembType = "CYLINDER" Or memb.MembType = "MODIFIED CYLINDER" Then
                    WeightPer_Area = FEA.Masses.EffMembMass_lb_per_in(memb.Num, FEA.Members, FEA.Joints, True, True)
                    w = WeightPer_Area * memb.L.Inches
                End If

                ' x' is measured down from the top of the stack. Dividing by h' gives the
                ' 0-at-top, 1-at-base ratio that Dv expects.
                Dim x_prime As Double = (StackHtFt - CalcElevFt)
                Dim _Dv As Parameter = Dv(x_prime / H())
                ' Shear for the element is V = Cv × Ah × W × Dv. The same Cv and Ah apply to every
                ' element, and only W and Dv vary along the height.
                Dim V = Cv() * Ah() * w * _Dv

                ' The element's force is spread along its length in inches as a uniform load. The
                ' vertical force below is spread per foot instead.
                SeismicLoads.AddMembUni_lb_per_in("Seismic Load",
                    memb.Num, V / memb.L.Inches, "Seismic")

                '** Vertical Component
                Dim Fver = Av() * w
                ' Vertical force is Av × W for the element, independent of height. Each element's
                ' share depends only on its own weight.
                Dim FverPerFt = Fver / memb.L.Feet
                x_Avx.Add(Fver)

                SeismicLoadsVertical.AddMembUni_lb_per_ft(
                    $"Seismic Vertical Load Memb # {memb.Num.ToString}",
                    memb.Num, FverPerFt, "Seismic Vertical")

                x_CalcElev.Add(CalcElevFt)
                y_xh.Add(x_prime)
                y_W.Add(w)
                x_V.Add(V)
                x_xh.Add(x_prime / H())
                y_Dv.Add(_Dv)
            Next i

            ' Adding the sum turns the last entry of the W, V and Ver lists into a total row.
            ' Those columns therefore hold one more entry than Elev, x', x'/h' and Dv.
            y_W.Add(y_W.Sum)
            x_V.Add(x_V.Sum)
            x_Avx.Add(x_Avx.Sum)

            '** Table
            Dim Elev = New Parameter("Elev", "Elevation to mid-point of element")
            ' These parameters carry labels only. They are used in the table notes to explain each
            ' column's formula.
            Dim _xp = New Parameter("x'", $"Distance from top of stack:  {H()}-{Elev} [Table 11]")
            Dim _w = New Parameter("W", "Weight of Element")
            ' Dv(0) is called here only for its symbol and formula text. Its value at x/h = 0 is
            ' not used.
            Dim _V = New Parameter("V", $"Seismic Shear force:  {Cv()}•{Ah()}•{_w}•{Dv(0)} [{Ref.Sec}17.1]")
            Dim _Avx = New Parameter("Ver", $"Seismic Vertical Force: {Av()}•{_w}")

            With New Reports.Add.ClsTableData(Me, 1, "Seismic Loads", "Seismic Loads", "", True, False, True)
                .Cols.AddDouble("Elev", "", PublicUnits.Unit.Elevation.Places3, x_CalcElev, "METRIC", "METRIC")
                .Cols.AddDouble("x'", "", PublicUnits.Unit.Elevation.Places3, y_xh, "METRIC", "METRIC")
                .Cols.AddDouble("x'/h'", "", PublicUnits.Unit.None.Places3, x_xh, "NONE", "NONE")
                ' The Dv column title is taken from the Parameter symbol, so it always matches the
                ' symbol in the notes.
                .Cols.AddDouble(Dv(0.0).Parameter, "", PublicUnits.Unit.None.Places3, y_Dv, "NONE", "NONE")
                .Cols.AddDouble("W", "",
                                PublicUnits.Unit.Force.Lb_N, y_W, "ENGLISH", "METRIC")
                .Cols.AddDouble("V", "",
                              PublicUnits.Unit.Force.Lb_N, x_V, "ENGLISH", "METRIC")
                .Cols.AddDouble("Ver", "",
                              PublicUnits.Unit.Force.Lb_N, x_Avx, "ENGLISH", "METRIC")
                .Notes.Add2Col({Elev, _xp, _w, Dv(0.0), _V, _Avx})

                ' The finished table is appended after the coefficient rows, so the report reads
                ' inputs, then coefficients, then loads by element.
                Output.Add(.Output(Nothing, True))
            End With
        End If

#End Region

        ' When there are no elements, the report holds only the header, the inputs and the N and T
        ' rows, and no loads are added.
        Return Output

    End Function

    '********************************************************************

End Class
