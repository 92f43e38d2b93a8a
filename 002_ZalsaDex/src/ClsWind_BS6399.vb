' Holds the site inputs for one wind-load standard and turns them into per-member wind loads for a
' stack. Each input setter stores its value and reruns Validate, and FileIO and Clone carry the
' same nine inputs. Calc_Wind_Press drives the calculation. It sets the shared Riser, FEA and
' DynMode and settles Fac_BS4076 from the vortex code. It then builds the speed factors through
' Calc_Sa and Calc_Vs, reads Sc, St, Tc and tt from the height and sea-distance tables, and
' combines them with gt, Ca and a dynamic factor. Last, it walks FEA.RisElems to fill WindLoads,
' WindPress and a report table.
<Serializable()>
Partial Public Class ClsWind_BS6399
    Inherits WindBase
    Implements IStackWindStandard

    ''' <summary>
    ''' Backing fields for the numeric inputs. Each is written only through its property setter,
    ''' which calls Validate straight after the store, so the error list always matches the current
    ''' field values.
    ''' </summary>
    Private _Vb, _Ds, _Se, _s, _Ss, _Sp, _Kt, _Dist_To_Sea As Double
    ''' <summary>
    ''' Backing field for the terrain letter. Every branch in the class tests Terrain = "A" and
    ''' sends any other text down the town path, so an empty or unexpected string behaves like "B".
    ''' </summary>
    Private _Terrain As String
    ''' <summary>
    ''' Tooltip text for the terrain dropdown. The constructor builds it with MultiLine before
    ''' passing it to TerrainUI.
    ''' </summary>
    Private TT_Text As String

    ''' <summary>
    ''' Display title set in the constructor. Clone does not copy it and FileIO does not save it, so
    ''' it always comes back as the constructor's text.
    ''' </summary>
    Public Property Title As String
    ''' <summary>
    ''' Each UI entry is built with this object and a property name given as a string ("Title",
    ''' "Vb", and so on). Renaming a property without also changing that string breaks the link
    ''' between the entry and the value.
    ''' </summary>
    Public Property TitleUI As UIEntry
    ''' <summary>
    ''' Basic wind speed, kept in the English side of the Mph_mPers unit, as Vb_m_per_s multiplies
    ''' it by Metric_Per_English. Basis also passes it on unchanged.
    ''' </summary>
    Public Property Vb As Double
        Get
            Return _Vb
        End Get
        Set(value As Double)
            _Vb = value
            ' Validate runs after the field is written, so the range checks see the new value and
            ' not the old one.
            Validate()
        End Set
    End Property
    Public Property VbUI As UIEntry

    ''' <summary>
    ''' Metric form of Vb, got by multiplying by the unit's Metric_Per_English factor. Calc_Vs
    ''' builds Vs from this value, so Vs and every speed derived from it are metric.
    ''' </summary>
    Private ReadOnly Property Vb_m_per_s As Double
        Get
            Return Vb * PublicUnits.Unit.Velocity.Mph_mPers.Metric_Per_English
        End Get
    End Property

    ''' <summary>
    ''' Altitude input. It feeds Sa1 in Calc_Sa, where it is scaled by 0.001 before being added to
    ''' 1.
    ''' </summary>
    Public Property Ds As Double
        Get
            Return _Ds
        End Get
        Set(value As Double)
            _Ds = value
            ' Same store-then-validate order as the other setters.
            Validate()
        End Set
    End Property
    Public Property DsUI As UIEntry
    ''' <summary>
    ''' Effective slope input. Calc_Sa uses it in Sa2, and Calc_Wind_Press uses it to choose among
    ''' the three Sh cases at 0.05 and 0.3.
    ''' </summary>
    Public Property Se As Double
        Get
            Return _Se
        End Get
        Set(value As Double)
            _Se = value
            Validate()
        End Set
    End Property
    Public Property SeUI As UIEntry
    ''' <summary>
    ''' Topographic location factor input. It multiplies Se in Sa2 and sets the size of Sh in both
    ''' non-zero Sh cases.
    ''' </summary>
    Public Property S As Double
        Get
            Return _s
        End Get
        Set(value As Double)
            _s = value
            Validate()
        End Set
    End Property
    Public Property SUI As UIEntry
    ''' <summary>
    ''' Seasonal factor. Validate compares it to 1 with the "=" test, and Calc_Wind_Press replaces a
    ''' value within 0.0001 of zero by 1 before Vs is formed.
    ''' </summary>
    Public Property Ss As Double
        Get
            Return _Ss
        End Get
        Set(value As Double)
            _Ss = value
            Validate()
        End Set
    End Property
    Public Property SsUI As UIEntry
    ''' <summary>
    ''' Probability factor. It is treated the same as Ss: checked against 1 in Validate and raised
    ''' from zero to 1 in Calc_Wind_Press before it multiplies Vs.
    ''' </summary>
    Public Property Sp As Double
        Get
            Return _Sp
        End Get
        Set(value As Double)
            _Sp = value
            Validate()
        End Set
    End Property
    Public Property SpUI As UIEntry
    ''' <summary>
    ''' Terrain correction factor. Validate bounds it to 0.75 through 1.33, and Calc_Wind_Press
    ''' turns a zero into 1.33 before it scales KhxKb.
    ''' </summary>
    Public Property Kt As Double
        Get
            Return _Kt
        End Get
        Set(value As Double)
            _Kt = value
            Validate()
        End Set
    End Property
    Public Property KtUI As UIEntry
    ''' <summary>
    ''' Distance to the sea. Every table helper (Calc_Table22, Calc_Table23, Calc_Table4, Calc_Ca)
    ''' chooses its band from it, so one change shifts Sc, St, Tc, tt, Sb and Ca together.
    ''' </summary>
    Public Property Dist_To_Sea As Double
        Get
            Return _Dist_To_Sea
        End Get
        Set(value As Double)
            _Dist_To_Sea = value
            Validate()
        End Set
    End Property
    Public Property Dist_To_SeaUI As UIEntry
    ''' <summary>
    ''' Terrain letter chosen through the dropdown. It switches Sg, So, Sb, Calc_Table4 and Calc_Ca
    ''' between their country and town forms.
    ''' </summary>
    Public Property Terrain As String
        Get
            Return _Terrain
        End Get
        Set(value As String)
            _Terrain = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Dropdown choices. A new two-item list is built on each read, and TerrainUI finds this
    ''' property through the string "TerrainList" given as its BindItemSource.
    ''' </summary>
    Public ReadOnly Property TerrainList As List(Of String)
        Get
            Return New List(Of String) From {"A", "B"}
        End Get
    End Property
    ''' <summary>
    ''' Dropdown entry for Terrain. It is a UIDropDown and not a UIEntry, so it takes its list from
    ''' TerrainList.
    ''' </summary>
    Public Property TerrainUI As UIDropDown

    ''' <summary>
    ''' Returns the ten UI entries as one array, title first. An entry left out of this array is not
    ''' exposed through this property.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, VbUI, DsUI, SeUI, SUI, SsUI, SpUI, KtUI, Dist_To_SeaUI, TerrainUI}
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the error list from scratch. The setters call it on every change, so it runs many
    ''' times while Defaults and Clone assign their values.
    ''' </summary>
    Public Overrides Sub Validate()
        ' Clearing first means an error raised by an earlier value is dropped once that value
        ' changes.
        ClearErrorsAll()
        ' In a lift analysis the method stops after clearing, so no input errors are reported at
        ' all in that mode.
        If GlobalVars.IsLiftAnalysis Then Exit Sub

        ' Wind speed must be strictly positive. A zero Vb would give Vs = 0 and, through Ve, zero
        ' pressures on every member.
        ValueMeets("Vb", Vb, ">", 0, PublicUnits.Unit.Velocity.Mph_mPers, Header, "", True, False, 0.01)
        ' Ss and Sp are each checked with the "=" operator against 1. The same Header and
        ' tolerance argument are used as for Vb.
        ValueMeets("Ss", Ss, "=", 1, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets("Sp", Sp, "=", 1, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ' Kt is checked against both ends with a pair of calls, 0.75 with ">=" and 1.33 with "<=".
        ' The two calls differ in their first Boolean argument.
        ValueMeets("Kt", Kt, ">=", 0.75, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets("Kt", Kt, "<=", 1.33, PublicUnits.Unit.None.Places3, Header, "", False, True, 0.01)
    End Sub

    'Outputs - Fixed - dont change location
    Public Property Dt As Double
    ''' <summary>
    ''' Speed multiplier from the vortex analysis. Calc_Wind_Press sets it on every run, to the
    ''' vortex Along_Factor or to 1.0, before Calc_Vs reads it. It is not saved by FileIO or copied
    ''' by Clone.
    ''' </summary>
    Public Property Fac_BS4076 As Double

    ''' <summary>
    ''' Gets the vortex object from the Codes() dictionary by its fixed key. Both calls in
    ''' Calc_Wind_Press use this same key, so the analysis and the Along_Factor read come from the
    ''' same lookup.
    ''' </summary>
    Private Function VortexBS() As Vortex_BS4076
        Return Codes().DictionaryVortex("Code_Vortex_BS4076")
    End Function

    ''' <summary>
    ''' Describes this standard's speed basis for conversion. The 3600 and 50 passed here agree with
    ''' the Vb tooltip's mean-hourly, 50-year wording.
    ''' </summary>
    Public Overrides ReadOnly Property Basis() As ClsWindConversion
        Get
            Return New ClsWindConversion("BS 6399 Pt 2", Vb, 3600.0, 50, True)
        End Get
    End Property

#Region " Initialization "
    ''' <summary>
    ''' Builds every UI entry, then applies Defaults through the setters, then sets Code_Wind and
    ''' Header. Defaults runs before Header is assigned, so the Validate calls made during Defaults
    ''' pass whatever Header held at that point.
    ''' </summary>
    Public Sub New()
        Title = "Standard: BS 6399"
        ' The Title entry's Description is the same string as Title, so both show the same text.
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "British BS 6399 'Loading for Buildings'", "TitleUI") With {
            .Description = Title}
        ' Vb is entered through Mph_mPers. That matches Vb_m_per_s converting from the English
        ' side.
        VbUI = New UIEntry(Me, "Vb", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Velocity.Mph_mPers, "Vb", "Wind speed is mean hourly and based upon 50 yr recurrence (Ref Para 1.3.1.1)", "VbUI") With {
            .Description = "Basic Wind Speed"}
        ' Altitude is entered with a length unit at three places. Its value goes into Sa1 as Ds.
        DsUI = New UIEntry(Me, "Ds", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "Ds", "The altitude above the seas, the default is 0.  Refer to Para 2.2.2.2", "DsUI") With {
            .Description = "Attitude above Sea level (Ref Para 2.2.2.2)"}
        ' Se and S are plain numbers to three places. A zero in either removes the slope term
        ' 1.2*Se*S from Sa2.
        SeUI = New UIEntry(Me, "Se", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Se", "The effective slope of the topographic feature.  Enter 0 if not applicable. Refer to Para 2.2.2.2", "SeUI") With {
            .Description = "Effective slope of Topographic feature  (Para 2.2.2.2.3)"}
        SUI = New UIEntry(Me, "S", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "s", "The topographic location factor per Para 2.2.2.3.  Enter 0 if not applicable.", "SUI") With {
            .Description = "Topographic location factor (Ref Para 2.2.2.3)"}
        ' The tooltip text and Description here are for display only. Validate still requires Ss
        ' to equal 1.
        SsUI = New UIEntry(Me, "Ss", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Ss", "The seasonal factor Ss may be used to reduce the basic wind speed for, structures which are expected to be exposed to the wind for specific, subannual periods, in particular temporary structures during construction, For permanent structures exposed to wind for more than 6 months, a value, of Ss = 1.0 should be used.  (Ref 2.2.2.4)", "SsUI") With {
            .Description = "Seasonal Factor (Ref 2.2.2.4)"}
        SpUI = New UIEntry(Me, "Sp", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Sp", "A probability factor Sp may be used to change the risk of the basic wind, speed being exceeded from the standard value of Q = 0.02 annually, or the, stated subannual period is Ss is also used.  Default value is 1.0 (Ref 2.2.2.5)", "SpUI") With {
            .Description = "Probability Factor (Ref 2.2.2.5)"}
        ' The tooltip names the two Kt end values 1.33 and 0.75. Validate enforces exactly these
        ' two bounds.
        KtUI = New UIEntry(Me, "Kt", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Kt", "Terrain correction factor referenced in Eqn C.3, Kt = 1.33 at the sea coast, Kt = 0.75 at least 2 kim inside town terrain, Intermediate values of Kt could be obtained by interpolation, taking the variabiont of So as a guide.,Default is Kt = 1.33", "KtUI") With {
            .Description = "Terrain correction factor (Country=1.33,Town=0.75)"}
        ' The tooltip joins GlobalVars.UnitsGlobal at construction time. A later change of global
        ' units does not rewrite this text.
        Dist_To_SeaUI = New UIEntry(Me, "Dist_To_Sea", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Mile_km_3places, "Dist To Sea", "Default = 0 ," & GlobalVars.UnitsGlobal, "Dist_To_SeaUI") With {
            .Description = "Closest distance to the sea referenced in Eqn C.3"}
        ' Four lines joined by MultiLine into the dropdown tooltip.
        TT_Text = MultiLine({"Terrain Category per Table 4:",
                          "A = Site in Country",
                          "B = Site in Town extending >= 2 km upwind from the site",
                          "Default is 'A'"})
        ' Description and BindItemSource are set through an object initializer. BindItemSource
        ' must name the TerrainList property exactly.
        TerrainUI = New UIDropDown(Me, "Terrain", "Terrain", TT_Text, "TerrainUI") With {.Description = "Terrain referenced in Table 4 (A = Country, B = Town)", .BindItemSource = "TerrainList"}
        ' Defaults assigns each input through its setter, so Validate runs once per assignment
        ' here.
        Defaults()
        'Always use "Code_Wind_BS6399" to call this code standard
        Code_Wind = "Code_Wind_BS6399"
        Header = "Wind BS 6399"
    End Sub
    ''' <summary>
    ''' Starting values for a new object. Dt is set here and nowhere else, so it stays 0 and adds
    ''' nothing to Sa2 unless code outside this class changes it.
    ''' </summary>
    Private Sub Defaults()
        Vb = 30
        Ds = 0
        Dt = 0
        Se = 0
        S = 0
        Ss = 1
        Sp = 1
        Kt = 1.33
        ' The default distance is 1. In Calc_Table4 town rows this local value is raised to 2,
        ' while the property keeps 1.
        Dist_To_Sea = 1
        ' Country terrain is the default, matching the "Default is 'A'" line of the tooltip.
        Terrain = "A"
    End Sub

    ''' <summary>
    ''' Makes a new object with the same nine inputs and the base-class values. Dt, Title and
    ''' Fac_BS4076 are not copied, so the clone keeps its constructor values for them.
    ''' </summary>
    Public Function Clone() As ClsWind_BS6399
        ' The new object runs its constructor and Defaults first, and the assignments below then
        ' overwrite the inputs.
        Dim Ret As New ClsWind_BS6399
        ' Each copy goes through the clone's setter, so the clone's Validate runs nine more times
        ' here.
        Ret.Vb = Vb
        Ret.Ds = Ds
        Ret.Se = Se
        Ret.S = S
        Ret.Ss = Ss
        Ret.Sp = Sp
        Ret.Kt = Kt
        Ret.Dist_To_Sea = Dist_To_Sea
        Ret.Terrain = Terrain
        'now add the wind baseclass values
        CloneBase(DirectCast(Ret, WindBase))
        Return Ret
    End Function

#End Region

#Region " File_IO "
    ''' <summary>
    ''' Exchanges the nine inputs under keys built from the caller's prefix plus "BS6399." and an
    ''' upper-case name. Values not listed, such as Dt and Fac_BS4076, are not handled here.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        ' Adding the standard's own tag keeps these keys apart from other standards that share the
        ' same prefix.
        prefix = prefix & "BS6399."
        ' Numeric inputs are passed with 0 as the third argument. Note that Defaults uses 1 for
        ' Ss, Sp and Dist_To_Sea and 1.33 for Kt.
        LineIO(prefix & "VB", Vb, 0)
        LineIO(prefix & "DS", Ds, 0)
        LineIO(prefix & "SE", Se, 0)
        LineIO(prefix & "S", S, 0)
        LineIO(prefix & "SS", Ss, 0)
        LineIO(prefix & "SP", Sp, 0)
        LineIO(prefix & "KT", Kt, 0)
        LineIO(prefix & "DIST_TO_SEA", Dist_To_Sea, 0)
        ' The terrain key passes "A" as its third argument, the same letter Defaults uses.
        LineIO(prefix & "TERRAIN", Terrain, "A")
    End Sub
#End Region

#Region "  Outputs "
    ''' <summary>
    ''' Stack height from StackHt(), scaled by the foot-to-metre factor 0.304801. It is recomputed
    ''' on each call, and the table helpers call it many times.
    ''' </summary>
    Private Function H() As Double
        Return StackHt() * 0.304801
    End Function
    ''' <summary>
    ''' Metric stack height plus the reference base distance, both scaled by the same foot-to-metre
    ''' factor. It is used only when forming the diagonal a.
    ''' </summary>
    Private Function H_adj() As Double
        Return H() + GlobalVars.RefElevs.Base_Dist * 0.304801
    End Function
    ''' <summary>
    ''' Natural frequency of the current mode. DynMode must already be set, which Calc_Wind_Press
    ''' does before its first use.
    ''' </summary>
    Private Function N() As Double
        Return DynMode.Frequency
    End Function
    ''' <summary>
    ''' Structural damping from DampCriteria for the current mode number, requested with "ENGLISH".
    ''' It divides the speed term in KhxKb, so a zero would make KhxKb unbounded.
    ''' </summary>
    Private Function Bs() As Double
        Return DampCriteria.Calc_Bs(DynMode.ModeNum, Nothing, "ENGLISH")
    End Function
    ''' <summary>
    ''' Altitude factor as the larger of two forms. When a collection is passed by reference, the
    ''' three lines Sa1, Sa2 and Sa are appended to it. Example: Ds 100, Dt 0, Se 0.1, S 0.5 gives
    ''' Sa1 1.1 and Sa2 1.06, so Sa is 1.1.
    ''' </summary>
    Public Function Calc_Sa(Optional ByRef _Output As ClsOutput_Collection = Nothing) As Double
        Dim BS6399 As New ClsOutput_Collection
        ' Sa1 grows by 0.001 per unit of Ds, so Ds 0 gives exactly 1.
        Dim Sa1 As Double = 1.0 + (0.001 * Ds)
        BS6399.Add("Sa1", "1 + 0.001 * Ds    {Eqn 9}", Sa1, PublicUnits.Unit.None.Places3)
        ' Sa2 adds Dt and the slope term. With Dt fixed at 0 and Se or S at 0, Sa2 is 1.
        Dim Sa2 As Double = 1.0 + (0.001 * Dt) + (1.2 * Se * S)
        BS6399.Add("Sa2", "1 + 0.001 * Dt + 1.2 * Se * s     {Eqn 10}", Sa2, PublicUnits.Unit.None.Places3)
        Dim Sa As Double
        ' Strict greater-than, so on a tie Sa2 is taken, which has the same value.
        If (Sa1 > Sa2) Then
            Sa = Sa1
        Else
            Sa = Sa2
        End If
        BS6399.Add("Sa", "Greater of Sa1 or Sa2", Sa, PublicUnits.Unit.None.Places3)
        ' The caller's collection receives the lines only when one is passed. Calc_Vs calls
        ' without one, so its repeat call adds nothing to the report.
        If Not (_Output Is Nothing) Then _Output.Add(BS6399)
        BS6399 = Nothing
        Return Sa
    End Function

    ''' <summary>
    ''' Design wind speed in m/s from Vb_m_per_s times Sa, Ss and Sp, multiplied by Fac_BS4076 when
    ''' that factor is above 1. Its report lines go to the optional collection.
    ''' </summary>
    Private Function Calc_Vs(Optional _Output As ClsOutput_Collection = Nothing, Optional Consider_BS4076 As Boolean = True) As Double
        Dim Vs_Output As New ClsOutput_Collection
        Dim Vs As Double
        ' Sa is recomputed here without output. Calc_Wind_Press has already reported it through
        ' its own Calc_Sa call.
        Dim Sa As Double = Calc_Sa()
        ' The vortex factor is used only when it exceeds 1 and the caller allows it. A factor of
        ' exactly 1.0, set when no vortex code is active, takes the plain branch.
        If Fac_BS4076 > 1 And Consider_BS4076 Then
            Vs_Output.AddBlank()
            Vs_Output.AddLine("BS 4076 is being used, and as a result of the vortex shedding analysis per", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Vs_Output.AddLine("Appendix B, a factor must be multiplied by the wind speed in the Along Wind Analysis.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Vs_Output.AddBlank()
            Vs_Output.Add("Fac_BS4076", "Factor multiplied by wind speed per BS 4076 Appendix B", Fac_BS4076, "NONE", PublicUnits.Unit.None.Places3)
            ' Example: Vb_m_per_s 25, Sa 1.1, Ss and Sp 1, Fac_BS4076 1.2 gives Vs 33.
            Vs = Vb_m_per_s * Sa * 1.0 * Ss * Sp * Fac_BS4076
            Vs_Output.Add("Vs", "Vb * Sa * Sd * Ss * Sp * Fac_BS4076 {Modified Eqn 8 per BS4076}", Vs, PublicUnits.Unit.Velocity.Mph_mPers)
        Else
            ' Without the vortex factor, the same inputs give Vs = 25 * 1.1 = 27.5.
            Vs = Vb_m_per_s * Sa * 1.0 * Ss * Sp
            Vs_Output.Add("Vs", "Vb * Sa * Sd * Ss * Sp      {Eqn 8}", Vs, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        End If
        If Not (_Output Is Nothing) Then _Output.Add(Vs_Output)
        Return Vs
    End Function
    ''' <summary>
    ''' Main entry. It stores the riser, FEA model and mode, works out every factor, writes one
    ''' uniform load per member into WindLoads and one pressure into WindPress, and returns the
    ''' report. The Lined and Dummy arguments are not read here.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, Lined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        Dim Press_BS6399 As New ClsOutput_Collection
        ' Riser and FEA are stored on the base before anything else, because the vortex branch and
        ' the element loop read FEA.
        Riser = _Riser
        FEA = _FEA
        ' The vortex factor depends on which vortex code is selected. With the BS4076 code, a
        ' BSCP3 object is prepared and its conversion output is added to the report first.
        If Codes().Code_Vortex = "Code_Vortex_BS4076" Then
            Dim BSCP3 As New ClsWind_BSCP3
            ' The conversion writes its lines straight into Press_BS6399, so they come before the
            ' vortex results and before the header below.
            BSCP3.Conversion("Code_Wind_BS6399", FEA, GlobalVars.UnitsGlobal, Press_BS6399)
            'now call the vortex analysis per BS4076
            Press_BS6399.Add(VortexBS().Vortex(FEA, FEA.DynModes.MinFreqMode, BSCP3))
            'now place the BS4076 amplification factor to use in the Along Wind Analysis Class in the Wind folder.
            Fac_BS4076 = VortexBS().Along_Factor
        Else
            'pass factor of 1.0 for all conditions
            Fac_BS4076 = 1.0
        End If


        ' DynMode must be set before Bs() and N() are first called, which happens in the report
        ' lines below.
        DynMode = _DynMode
        ' Both lists are cleared on every run, so loads from an earlier call never remain. A model
        ' with no elements leaves them empty after the early return.
        WindLoads.Clear()
        WindPress.Clear()

        ' The header and the echo of the inputs go into the report after any vortex lines.
        Press_BS6399.AddHdr(0, "Wind Loads per BS6399", "BS 6399: Part 2-97 Wind Loads - Standard Method", "Pressures calculated based upon lowest natural frequency", "NEUTRAL", Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Press_BS6399.AddBlank()
        Press_BS6399.Add(InputEcho)

        Press_BS6399.AddBlank()
        ' The reported effective height is H(), the stack height alone, without the base distance
        ' that H_adj adds.
        Press_BS6399.Add("He", "Effective Height of structure", H(), "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Press_BS6399.Add("Bs", "Structural Damping", Bs(), PublicUnits.Unit.None.Places4)
        Press_BS6399.Add("NF", "Natural Frequency", N(), PublicUnits.Unit.Dynamic.Hz)
        'Basic wind speed (Vs)
        Dim Sa As Double = Calc_Sa(Press_BS6399)
        ' A zero factor is replaced by 1 through the setter, which also reruns Validate. This must
        ' happen before Calc_Vs, which multiplies by Ss and Sp.
        If Ss.IsZero(0.0001) Then Ss = 1
        If Sp.IsZero(0.0001) Then Sp = 1
        Press_BS6399.Add("Ss", "Seasonal Factor (See 2.2.2.4)", Ss, "NONE", PublicUnits.Unit.None.Places3)
        Press_BS6399.Add("Sp", "Probability Factor (See 2.2.2.5)", Sp, "NONE", PublicUnits.Unit.None.Places3)

        ' Vs is formed after Ss and Sp are settled, with the vortex factor allowed.
        Dim Vs As Double = Calc_Vs(Press_BS6399, True)
        Press_BS6399.AddBlank()
        Dim Sc As Double
        Dim St As Double
        ' Sc and St are Double locals passed to ByRef Single parameters. They come back rounded to
        ' single precision, and they stay 0 when H() is above 300 because no height band then
        ' assigns them.
        Calc_Table22(Sc, St)
        Press_BS6399.Add("Sc", "Fetch factor per Table 22", Sc, PublicUnits.Unit.None.Places3)
        Press_BS6399.Add("St", "Turbulence factor per Table 22", St, PublicUnits.Unit.None.Places3)

        Dim Tc As Double
        Dim tt As Double
        ' Tc and tt come back the same way from Table 23. They only enter Sg and So on the town
        ' path.
        Calc_Table23(Tc, tt)
        Press_BS6399.Add("Tc", "Fetch adjustment factor per Table 23", Tc, PublicUnits.Unit.None.Places3)
        Press_BS6399.Add("Tt", "Turbulence factor per Table 23", tt, PublicUnits.Unit.None.Places3)

        Dim Sh As Double
        ' Three slope cases. Se 0.04 gives Sh 0. Se 0.2 with S 0.5 gives Sh = 2*0.2*0.5 = 0.2. Se
        ' 0.4 with S 0.5 gives Sh = 0.6*0.5 = 0.3.
        If Se <= 0.05 Then
            Sh = 0 'below 0.05 no topographic increment is needed.
        ElseIf Se > 0.05 And Se <= 0.3 Then
            Sh = 2 * Se * S 'Eqn. 11 [3]
        Else
            Sh = 0.6 * S 'Abrupt Topography scenario. Eqn 11 [3]  Case B
        End If
        Press_BS6399.Add("Sh", "Topographic Increment (per Table 25)", Sh, PublicUnits.Unit.None.Places3)

        ' This gt feeds only Sg and, through Sg, Ct and DynFac. The loop below overwrites the
        ' variable. The diagonal a is taken as the stack height, as the report line says.
        Dim gt As Double = Calc_gt(H(), H())
        ' The report shows this first gt, computed with a equal to the stack height. The loop
        ' later prints nothing for gt, which goes only into an unshown list.
        Press_BS6399.Add("gt", "Gust peak factor (a = Stack Ht)", gt, PublicUnits.Unit.None.Places3)

        Dim Sg As Double
        ' Country and town differ only by the tt factor. Example: gt 3.0 and St 0.12 give Sg 1.36
        ' for Terrain "A", and with tt 1.5 give 1.54 otherwise.
        If Terrain = "A" Then
            Sg = 1 + gt * St
        Else
            Sg = 1 + gt * St * tt
        End If
        If Terrain = "A" Then
            ' The report formula matches the branch that set Sg.
            Press_BS6399.Add("Sg", "Gust Factor (1+gt*St) [Annex C.1.2]", Sg, PublicUnits.Unit.None.Places3)
        Else
            Press_BS6399.Add("Sg", "Gust Factor (1+gt*St*Tt) [Annex C.1.2]", Sg, PublicUnits.Unit.None.Places3)
        End If
        Dim So As Double
        ' Example: Sc 1.2 and Sh 0.1 give So 1.32 in country. With Tc 0.9 in town, So is 1.188.
        If Terrain = "A" Then
            'Eqn C.3
            So = Sc * (1 + Sh)
            Press_BS6399.Add("So", "Sc * (1 + Sh)", So, PublicUnits.Unit.None.Places3)
        Else
            'Eqn C.3
            So = Sc * Tc * (1 + Sh)
            Press_BS6399.Add("So", "Sc * Tc * (1 + Sh)", So, PublicUnits.Unit.None.Places3)
        End If

        '(4) [BS6399 B2.1(5)]
        If FEA.RisElems.Count = 0 Then
            ' With no riser elements there is nothing to load, so the report so far is returned.
            ' WindLoads and WindPress stay empty.
            Return Press_BS6399
        End If
        ' The first element's OD, in metres, sets the single a used for Ca and KhxKb.
        Dim ODa_m As Double = FEA.RisElems(0).WindOD * 0.304801
        Dim ODb_m As Double = ODa_m
        ' With both ODs equal, the second term is OD squared, so a = sqrt(H_adj^2 + OD^2).
        ' Example: H_adj 30 m and OD 2 m give a of about 30.07 m.
        Dim aa_m As Double = (H_adj() ^ 2 + (ODa_m / 2 + ODb_m / 2) ^ 2) ^ 0.5  'Calculating "a"
        Press_BS6399.Add("a", "Diagonal dimension for entire stack height", aa_m, "METRIC", PublicUnits.Unit.Length.Ft_m_3places, "METRIC")

        '(2) Ca is based upon the equiv height and does not change with elevation.
        Dim Ca As Double = Calc_Ca(H(), aa_m)
        ' Calc_Ca took aa_m as a ByRef Single. aa_m has been rounded to single precision by that
        ' call before it is reported and used in KhxKb.
        Press_BS6399.Add("Ca", "Size effect factor from Table 4 ", Ca, "NONE", PublicUnits.Unit.None.Places3)


        ' A zero Kt becomes 1.33 through the setter, which reruns Validate, so KhxKb never drops
        ' to zero from an empty entry.
        If Kt.IsZero(0.0001) Then Kt = 1.33
        ' Example: Kt 1.33, So 1.2, N 1 Hz, a 30 m, Vs 25 m/s, Bs 0.05. First, 20*1.2/30 = 0.8,
        ' and 0.8^(2/3) is about 0.862. Then 25/(24*0.05) is about 20.8. The product gives KhxKb
        ' of about 23.9.
        Dim KhxKb As Double = Kt * ((20.0 * So / ((N() ^ 2) * aa_m)) ^ (2 / 3)) * (Vs / (24.0 * Bs()))
        Press_BS6399.Add("KhxKb", "(Kt*(20*So/(NF^2)*a)^0.667)*(Vs / (24*Bs))", KhxKb, PublicUnits.Unit.None.Places2)

        ' Continuing the example with Sg 1.36: (1 - 1/1.36^2) is about 0.459, and (sqrt(1 +
        ' 23.9/60) - 1) is about 0.182. So Ct is about 0.084.
        Dim Ct As Double = (1.0 - 1.0 / Sg ^ 2) * ((1.0 + KhxKb / 60.0) ^ 0.5 - 1.0)  '(1)
        Press_BS6399.Add("Ct", "Dynamic Augmentation Factor     {Eqn C.1}", Ct, PublicUnits.Unit.None.Places3)
        Press_BS6399.AddBlank()
        Dim DynFac As Double
        ' Either test sends the run to the rigid branch. Ct 0.084 with H 40 m gives DynFac 1.084,
        ' while Ct 0.3 or H 320 m gives DynFac 1.
        If Ct > 0.25 Or H() > 300 Then
            Press_BS6399.AddLine("      The Ct value has exceeded 0.25 or h > 300m, so the structure is", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      more than mildly dynamic, and simply applying the factor (1+Ct)", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      is overly conservative and less accurate.  BS6399 Para C1.3", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      and Fig 1 recommends following references [1] through [4] for ", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      dynamic structures.  No factors will be applied to the loads in", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      ValretroStack, if a factor is to be applied please include that factor", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("      by manually adjusting the load factor in the load combinations.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddBlank()
            Press_BS6399.Add("DynFac", "Struc is dynamic, more rigorous calc's needed, use 1.0", 1, "NONE", PublicUnits.Unit.None.Places3)
            Press_BS6399.AddBlank()
            ' In this branch no augmentation is applied, and the printed lines tell the user to
            ' adjust load factors themselves.
            DynFac = 1.0
        Else
            Press_BS6399.AddLine("Since Cr < 0.25 and H < 300 m then the dynamic augmentation is applicable,", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("since the structure is mildly dynamic.  THe factor of (1+Ct) will be ", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddLine("multiplied by the loads calculated below. (Ref C1.2)", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Press_BS6399.AddBlank()
            ' Mildly dynamic case: every member load below is multiplied by 1 + Ct.
            DynFac = (1.0 + Ct)
            Press_BS6399.Add("DynFac", "Ratio of Peak deflection to static deflection: 1 + Ct", DynFac, "NONE", PublicUnits.Unit.None.Places3)
            Press_BS6399.AddBlank()
        End If
        ' The report lists hold Object so that a blank "" entry can be appended after the loop,
        ' giving an empty last row beside the total force.
        Dim Elev_ft As New List(Of Object)
        Dim Elev_m As New List(Of Object)
        Dim OD_m As New List(Of Object)
        Dim a_m As New List(Of Object)
        Dim gt_List As New List(Of Object)
        Dim Sb As New List(Of Object)
        Dim Ca_List As New List(Of Object)
        Dim Ve As New List(Of Object)
        Dim Pd_N_Per_m2 As New List(Of Object)
        Dim Area_m2 As New List(Of Object)
        Dim Fu_N_per_m As New List(Of Object)
        Dim Deltal_m As New List(Of Object)
        Dim LCpe As New List(Of Object)
        ' Force_Tot holds Double so that its Sum can be appended as the total row.
        Dim Force_Tot As New List(Of Double)


        ' Element i is paired with FEA.Members(i), so the element and member collections must stay
        ' in the same order and have at least as many members as elements.
        For i = 0 To FEA.RisElems.Count - 1
            Dim RisElem As ClsRisElem = FEA.RisElems(i)
            Dim Elev_i As Double = RisElem.Elevation
            ' The element's bottom elevation from the collection, used to get the element length
            ' in feet.
            Dim Elev_Bot_i As Double = FEA.RisElems.ElBot(RisElem)
            Dim OD_i As Double = RisElem.WindOD * 0.304801
            ' The wind area total is scaled once by the foot-to-metre factor, not squared. It is
            ' then used as a width per unit length, so Force_Uniform comes out per metre.
            Dim Area_i As Double = RisElem.WindAreas.Total * 0.304801
            ' Element length in feet. It is converted to metres only when Force_Total is formed.
            Dim deltal_i As Double = Elev_i - Elev_Bot_i
            ' Element top elevation in metres. Calc_Table4 uses it as the height, and Calc_Cpe
            ' uses it for the H/D ratio.
            Dim lzs_i As Double = (Elev_i * 0.304801)
            'C1.2 and Annex C.1.2, Annex C.1.3

            'assemble the lists for the tables.
            Elev_ft.Add(Elev_i)
            Deltal_m.Add(deltal_i)

            ' Each element's own OD replaces the first element's OD. H_adj is the same for every
            ' element, so a changes here only through OD.
            ODa_m = OD_i
            ODb_m = OD_i
            aa_m = (H_adj() ^ 2 + (ODa_m / 2 + ODb_m / 2) ^ 2) ^ 0.5  'Calculating "a"
            ' The Double value of a is listed before Calc_gt takes aa_m by reference, so the list
            ' keeps full precision while aa_m itself is rounded by that call.
            a_m.Add(aa_m)

            ' gt is recomputed per element with that element's a. This overwrites the value used
            ' for Sg, Ct and DynFac, which stay as computed before the loop.
            gt = Calc_gt(H(), aa_m)
            gt_List.Add(gt)

            Dim _l As Double = lzs_i + Ds
            Dim Sbval As Double
            ' For stacks up to 100 m, Sb is read from Table 4 at the element's own height. Above
            ' 100 m, it is built from the stack-wide Sc, St, Tc, tt and Sh, so it varies between
            ' elements only through gt.
            If H() <= 100 Then
                Sbval = Calc_Table4(lzs_i)
            Else
                If Terrain = "A" Then
                    ' Example: Sc 1.5, gt 2.5, St 0.09 and Sh 0 give Sb = 1.5 * 1.225, which is
                    ' about 1.84.
                    Sbval = Sc * (1.0 + gt * St + Sh)
                Else
                    Sbval = Sc * Tc * (1.0 + gt * St * tt + Sh)
                End If
            End If
            Sb.Add(Sbval)

            ' Effective speed is the design speed scaled by the element's Sb. Example: Vs 27.5
            ' with Sb 1.09 gives Ve of about 30 m/s.
            Dim Veval As Double = Vs * Sbval
            Ve.Add(Veval)
            ' Dynamic pressure in N/m2. Example: Ve 30 gives 0.613 * 900, which is 551.7.
            Dim qsNperm2 As Double = 0.613 * Veval ^ 2
            ' The list named Pd_N_Per_m2 actually receives kPa, which is why the qs column uses
            ' the Psf_KPa unit.
            Dim qsNperm2_kPa As Double = qsNperm2 / 1000.0
            Pd_N_Per_m2.Add(qsNperm2_kPa)
            ' Line load in N/m. Example: qs 551.7, Ca 0.9, DynFac 1.08 and Area 2 give about 1072
            ' N/m.
            Dim Force_Uniform As Double = qsNperm2 * 1.0 * Ca * DynFac * Area_i
            Fu_N_per_m.Add(Force_Uniform)
            Dim PressureN_Per_m2 As Double = qsNperm2 * 1.0 * Ca * DynFac
            ' WindPress receives the same pressure without Area, converted from kPa to the English
            ' pressure unit with Psf_KPa's English_Per_Metric factor.
            WindPress.Add(PressureN_Per_m2 / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric)
            Area_m2.Add(Area_i)

            'New Method Cpe
            Dim _Cpe As Double = Calc_Cpe(lzs_i, ODa_m)
            ' Cpe feeds only the Cpe column. Force_Uniform does not multiply by it, since the
            ' table note says the shape factor is part of the wind area.
            LCpe.Add(_Cpe)

            ' Total force over the element length in metres. Example: 1072 N/m over 10 ft (3.048
            ' m) gives about 3268 N.
            Dim Force_Total As Double = Force_Uniform * (deltal_i * 0.304801)
            Force_Tot.Add(Force_Total)
            ' One uniform wind load per member, under the "Wind Loads" title and "Wind" case name,
            ' in N/m as the method name states.
            WindLoads.AddMembUni_N_per_m("Wind Loads", FEA.Members(i).Num, Force_Uniform, "Wind")
        Next

        ' One blank entry per report list makes the last table row empty except for the summed
        ' force.
        Elev_ft.Add("")
        Sb.Add("")
        Ve.Add("")
        Pd_N_Per_m2.Add("")
        LCpe.Add("")
        Area_m2.Add("")
        Fu_N_per_m.Add("")
        ' The appended sum is the total wind force on the stack, shown in both Force Total
        ' columns.
        Force_Tot.Add(Force_Tot.Sum)

        'Write the Table
        Dim Table As New Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, True, True)

        ' Paired columns show the same Elev_ft data and differ only in their last unit argument,
        ' "METRIC" then "ENGLISH".
        Table.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elev_ft, "ENGLISH", "METRIC")
        Table.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elev_ft, "ENGLISH", "ENGLISH")
        Table.Cols.AddCol("Sb", "", PublicUnits.Unit.None.Places3, 2, 1, Sb, "METRIC", "METRIC")
        Table.Cols.AddCol("Ve", "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, Ve, "METRIC", "METRIC")
        ' qs uses the pressure unit with the data flagged metric, which matches the kPa values
        ' stored above.
        Table.Cols.AddCol("qs", "", PublicUnits.Unit.WindPress.Psf_KPa, 1, 1, Pd_N_Per_m2, "METRIC", "METRIC")
        Table.Cols.AddCol("Cpe", "", PublicUnits.Unit.None.Places3, 2, 1, LCpe)
        Table.Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 1, 1, Area_m2, "METRIC", "METRIC")
        ' The uniform line loads are shown with the Lb_ft unit from metric data.
        Table.Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, Fu_N_per_m, "METRIC", "METRIC")
        ' AddDouble takes the Double list that holds the per-element totals plus the final sum.
        ' The two calls differ in their last unit argument.
        Table.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, Force_Tot, "METRIC", "ENGLISH")
        Table.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, Force_Tot, "METRIC", "METRIC")

        ' The note picks the same Sb description as the branch used in the loop, switching on H()
        ' at 100 m.
        If H() <= 100 Then
            Table.Notes.AddLine("Sb    = Terrain and Building Factor per Table 4")
        Else
            If Terrain = "A" Then
                Table.Notes.AddLine("Sb    = Terrain & Bldg Factor: Sc * (1 + gt * St) + Sh ")
            Else
                Table.Notes.AddLine("Sb    = Terrain & Bldg Factor: Sc * Tc * (1 + 9 gt * St * Tt) + Sh")
            End If
        End If
        ' The note mirrors the Calc_Vs branch. Calc_Wind_Press passed Consider_BS4076 as True, so
        ' only the factor decides.
        If Fac_BS4076 > 1 Then
            Table.Notes.AddLine("Fac_BS4076 = Factor multiplied by wind speed per BS 4076 Appendix B = " & PublicUnits.Unit.None.Places3.SendStrToForm(Fac_BS4076, "NONE", False, False, "", False))
            Table.Notes.AddLine("Vs         = Vb * Sa * Sd * Ss * Sp * Fac_BS4076  {Modified Eqn 8 per BS 4076}")
        Else
            Table.Notes.AddLine("Vs         = Vb * Sa * Sd * Ss * Sp      {Eqn 8}")
        End If
        Table.Notes.AddLine("Ve         = Vs * Sb")
        Table.Notes.AddLine("qs         = (0.613*Ve^2)")
        Table.Notes.AddLine("Cpe        = Summation Of Cpe values In table 7 (D > 1 m) Or Fig 25 (D <= 1m)")
        Table.Notes.AddLine("Force Uniform = qs * Ca  * DynFac * Area  {Shape Factor incl In Wind Area Calculation}")
        Table.Notes.AddLine("Force Total   = Press * Ht")
        ' The finished table is appended as one block after all factor lines.
        Press_BS6399.Add(Table.Output(Nothing, True))
        Table = Nothing

        Return Press_BS6399
    End Function
    ''' <summary>
    ''' Table 22 lookup of Sc and St from H() and Dist_To_Sea. Within each height band, each
    ''' distance band gives values at the lower and upper band heights, which are then blended by
    ''' H(). For H() above 300, no branch assigns, and the caller's values are left unchanged.
    ''' </summary>
    Private Sub Calc_Table22(ByRef Sc As Single, ByRef St As Single)
        '----------------------------------------------------------------------------------------------------------
        'From Figure 22...Maximum value of Sc and St for wind blowing onshore at sea level.
        '----------------------------------------------------------------------------------------------------------
        If H() <= 2 Then
            ' Distance bands are closed at the top: 0.1 falls in the first band and 0.3 in the
            ' second. The same pattern runs through every height band.
            If Dist_To_Sea <= 0.1 Then
                Sc = 0.873
                St = 0.203
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                ' Argument order for every Interpolate_LinLin call here is: lower x, x, upper x,
                ' value at lower x, value at upper x.
                Sc = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.873, 0.84, True)
                St = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.203, 0.215, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.84, 0.812, True)
                ' St is the same at both band ends, 0.215, so this interpolation returns that
                ' figure for every distance in the band.
                St = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.215, 0.215, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.812, 0.792, True)
                St = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.215, 0.215, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.792, 0.774, True)
                St = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.215, 0.215, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.774, 0.761, True)
                St = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.215, 0.215, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.761, 0.723, True)
                St = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.215, 0.215, True)
            Else
                ' Beyond 100, the last column values are used with no further change.
                Sc = 0.723
                St = 0.215
            End If
        ElseIf H() > 2 And H() <= 5 Then
            ' ha is the lower band height and hb the upper; the inner lookup fills the values at
            ' each of them.
            Dim ha As Single = 2
            Dim hb As Single = 5
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            'Take Sc_ha for ha = 2m for the lookup of allowable dis_to_sea.
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 0.873
                Sc_hb = 1.06
                S_ha = 0.203
                S_hb = 0.161
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.873, 0.84, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.06, 1.02, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.203, 0.215, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.161, 0.179, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.84, 0.812, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.02, 0.99, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.215, 0.215, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.179, 0.192, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.812, 0.792, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.99, 0.966, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.215, 0.215, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.192, 0.192, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.792, 0.774, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.966, 0.944, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.215, 0.215, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.192, 0.192, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.774, 0.761, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.944, 0.928, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.215, 0.215, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.192, 0.192, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.761, 0.723, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.928, 0.882, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.215, 0.215, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.192, 0.192, True)
            Else
                Sc_ha = 0.723
                Sc_hb = 0.882
                S_ha = 0.215
                S_hb = 0.192
            End If
            ' Height blend between the 2 m and 5 m values. Example: H() exactly 2 is handled by
            ' the first branch, which gives 0.873 for Dist_To_Sea up to 0.1.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 5 And H() <= 10 Then
            Dim ha As Single = 5
            Dim hb As Single = 10
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            'Take Sc_ha for ha = 5m for the lookup of allowable dis_to_sea
            If Dist_To_Sea <= 0.1 Then
                ' The values at 5 m (1.06 and 0.161) equal the 5 m end of the previous band, so
                ' the two bands agree at the shared height.
                Sc_ha = 1.06
                Sc_hb = 1.21
                S_ha = 0.161
                S_hb = 0.137
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.06, 1.02, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.21, 1.17, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.161, 0.179, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.137, 0.154, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.02, 0.99, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.17, 1.13, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.179, 0.192, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.154, 0.169, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.99, 0.966, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.13, 1.1, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.192, 0.192, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.169, 0.175, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.966, 0.944, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.1, 1.07, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.192, 0.192, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.175, 0.178, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.944, 0.928, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.07, 1.06, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.192, 0.192, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.178, 0.178, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.928, 0.882, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.06, 1.0, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.192, 0.192, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.178, 0.178, True)
            Else
                Sc_ha = 0.882
                Sc_hb = 1.0
                S_ha = 0.192
                S_hb = 0.178
            End If
            ' Blend between the 5 m and 10 m values at the current H().
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 10 And H() <= 15 Then
            Dim ha As Single = 10
            Dim hb As Single = 15
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                ' The 10 m values again repeat the upper end of the 5 to 10 m band, which keeps Sc
                ' and St continuous across 10 m.
                Sc_ha = 1.21
                Sc_hb = 1.28
                S_ha = 0.137
                S_hb = 0.131
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.21, 1.17, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.28, 1.25, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.137, 0.154, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.131, 0.141, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.17, 1.13, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.25, 1.21, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.154, 0.169, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.141, 0.156, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.13, 1.1, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.21, 1.18, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.169, 0.175, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.156, 0.167, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.1, 1.07, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.18, 1.15, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.175, 0.178, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.167, 0.171, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.07, 1.06, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.15, 1.13, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.178, 0.178, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.171, 0.171, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.06, 1.0, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.13, 1.08, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.178, 0.178, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.171, 0.171, True)
            Else
                Sc_ha = 1.0
                Sc_hb = 1.08
                S_ha = 0.178
                S_hb = 0.171
            End If
            ' Blend between the 10 m and 15 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 15 And H() <= 20 Then
            Dim ha As Single = 15
            Dim hb As Single = 20
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                ' Continuity holds at 15 m as well: 1.28 and 0.131 match the previous band's upper
                ' values.
                Sc_ha = 1.28
                Sc_hb = 1.32
                S_ha = 0.131
                S_hb = 0.127
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.28, 1.25, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.32, 1.31, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.131, 0.141, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.127, 0.132, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.25, 1.21, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.31, 1.27, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.141, 0.156, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.132, 0.145, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.21, 1.18, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.27, 1.23, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.156, 0.167, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.145, 0.157, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.18, 1.15, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.23, 1.21, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.167, 0.171, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.157, 0.163, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.15, 1.13, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.21, 1.19, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.171, 0.171, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.163, 0.164, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.13, 1.08, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.19, 1.13, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.171, 0.171, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.164, 0.166, True)
            Else
                Sc_ha = 1.08
                Sc_hb = 1.13
                S_ha = 0.171
                S_hb = 0.166
            End If
            ' Blend between the 15 m and 20 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 20 And H() <= 30 Then
            Dim ha As Single = 20
            Dim hb As Single = 30
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 1.32
                Sc_hb = 1.39
                S_ha = 0.127
                S_hb = 0.12
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.32, 1.31, True)
                ' At 30 m, Sc stays 1.39 across the first two distance bands, so near the sea it
                ' only starts to fall beyond 0.3.
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.39, 1.39, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.127, 0.132, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.12, 0.122, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.31, 1.27, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.39, 1.35, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.132, 0.145, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.122, 0.132, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.27, 1.23, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.35, 1.31, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.145, 0.157, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.132, 0.145, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.23, 1.21, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.31, 1.28, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.157, 0.163, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.145, 0.155, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.21, 1.19, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.28, 1.26, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.163, 0.164, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.155, 0.159, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.19, 1.13, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.26, 1.2, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.164, 0.166, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.159, 0.159, True)
            Else
                Sc_ha = 1.13
                Sc_hb = 1.2
                S_ha = 0.166
                S_hb = 0.159
            End If
            ' Blend between the 20 m and 30 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 30 And H() <= 50 Then
            Dim ha As Single = 30
            Dim hb As Single = 50
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 1.39
                Sc_hb = 1.47
                S_ha = 0.12
                S_hb = 0.112
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                ' Both Sc ends are flat here, so for 30 to 50 m Sc does not change between 0.1 and
                ' 0.3.
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.39, 1.39, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.47, 1.47, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.12, 0.122, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.112, 0.113, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.39, 1.35, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.47, 1.46, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.122, 0.132, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.113, 0.117, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.35, 1.31, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.46, 1.42, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.132, 0.145, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.117, 0.125, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.31, 1.28, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.42, 1.39, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.145, 0.155, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.125, 0.135, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.28, 1.26, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.39, 1.36, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.155, 0.159, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.135, 0.145, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.26, 1.2, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.36, 1.3, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.159, 0.159, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.145, 0.149, True)
            Else
                Sc_ha = 1.2
                Sc_hb = 1.3
                S_ha = 0.159
                S_hb = 0.149
            End If
            ' Blend between the 30 m and 50 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 50 And H() <= 100 Then
            Dim ha As Single = 50
            Dim hb As Single = 100
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 1.47
                Sc_hb = 1.59
                S_ha = 0.112
                S_hb = 0.097
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                ' Sc is flat here too, and St moves only from 0.112 to 0.113 across this distance
                ' band.
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.47, 1.47, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.59, 1.59, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.112, 0.113, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.097, 0.1, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.47, 1.46, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.59, 1.59, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.113, 0.117, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.1, 0.1, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.46, 1.42, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.59, 1.57, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.117, 0.125, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.1, 0.1, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.42, 1.39, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.57, 1.54, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.125, 0.135, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.1, 0.11, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.39, 1.36, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.54, 1.51, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.135, 0.145, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.11, 0.12, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.36, 1.3, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.51, 1.43, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.145, 0.149, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.12, 0.132, True)
            Else
                Sc_ha = 1.3
                Sc_hb = 1.43
                S_ha = 0.149
                S_hb = 0.132
            End If
            ' Blend between the 50 m and 100 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 100 And H() <= 200 Then
            ' Heights above 100 m still use this table, while Calc_Table4 is used only for stacks
            ' up to 100 m.
            Dim ha As Single = 100
            Dim hb As Single = 200
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 1.59
                Sc_hb = 1.74
                S_ha = 0.097
                S_hb = 0.075
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.59, 1.59, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.74, 1.74, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.097, 0.1, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.075, 0.075, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                ' For 100 to 200 m, Sc and St are flat from 0.1 out to 1, so only distances beyond
                ' 1 change them.
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.59, 1.59, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.74, 1.74, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.1, 0.1, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.075, 0.075, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.59, 1.57, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.74, 1.73, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.1, 0.1, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.075, 0.078, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.57, 1.54, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.73, 1.7, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.1, 0.11, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.078, 0.083, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.54, 1.51, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.7, 1.67, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.11, 0.12, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.083, 0.093, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.51, 1.43, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.67, 1.59, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.12, 0.132, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.093, 0.111, True)
            Else
                Sc_ha = 1.43
                Sc_hb = 1.59
                S_ha = 0.132
                S_hb = 0.111
            End If
            ' Blend between the 100 m and 200 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        ElseIf H() > 200 And H() <= 300 Then
            ' Last band. Heights above 300 m match no branch, so Sc and St come back unchanged.
            Dim ha As Single = 200
            Dim hb As Single = 300
            Dim Sc_ha As Single, Sc_hb As Single, S_ha As Single, S_hb As Single
            If Dist_To_Sea <= 0.1 Then
                Sc_ha = 1.74
                Sc_hb = 1.84
                S_ha = 0.075
                S_hb = 0.065
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                ' All four values are flat up to a distance of 1 in this band.
                Sc_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.74, 1.74, True)
                Sc_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.84, 1.84, True)
                S_ha = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.075, 0.075, True)
                S_hb = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.065, 0.065, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Sc_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.74, 1.74, True)
                Sc_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.84, 1.84, True)
                S_ha = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.075, 0.075, True)
                S_hb = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.065, 0.065, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Sc_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.74, 1.73, True)
                Sc_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.84, 1.83, True)
                S_ha = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.075, 0.078, True)
                S_hb = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.065, 0.067, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Sc_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.73, 1.7, True)
                Sc_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.83, 1.82, True)
                S_ha = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.078, 0.083, True)
                S_hb = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.067, 0.068, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Sc_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.7, 1.67, True)
                Sc_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.82, 1.78, True)
                S_ha = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.083, 0.093, True)
                S_hb = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.068, 0.08, True)
            ElseIf Dist_To_Sea > 30 And Dist_To_Sea <= 100 Then
                Sc_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.67, 1.59, True)
                Sc_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 1.78, 1.7, True)
                S_ha = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.093, 0.111, True)
                S_hb = Interpolate_LinLin(30.0, Dist_To_Sea, 100.0, 0.08, 0.092, True)
            Else
                Sc_ha = 1.59
                Sc_hb = 1.7
                S_ha = 0.111
                S_hb = 0.092
            End If
            ' Blend between the 200 m and 300 m values.
            Sc = Interpolate_LinLin(ha, H(), hb, Sc_ha, Sc_hb, True)
            St = Interpolate_LinLin(ha, H(), hb, S_ha, S_hb, True)
        End If
    End Sub
    ''' <summary>
    ''' Table 4 lookup of Sb at one height in metres, for country or town. Each height row sets a
    ''' lower height Hb and an upper height Ha, finds Sc at both for the sea distance, then blends
    ''' by zsl_m.
    ''' </summary>
    Private Function Calc_Table4(zsl_m As Double) As Single
        Dim Ha As Single
        Dim Hb As Single
        Dim Sc As Single
        Dim Sc_a As Single
        Dim Sc_b As Single
        'Terrain in Country---------------------------------------------------------------------------------------------------
        If Terrain = "A" Then
            ' Row 1 needs no height blend, so the distance lookup gives the final value.
            If zsl_m <= 2 Then
                '[Row 1]
                If (Dist_To_Sea <= 2) Then
                    ' Country distances start at 0 in this table, unlike Tables 22 and 23, whose
                    ' first band is fixed up to 0.1.
                    Sc = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.48, 1.4, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.4, 1.35, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    ' The upper bound is strict, so a distance of exactly 100 goes to the Else
                    ' branch, which uses the same end value, 1.26.
                    Sc = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.35, 1.26, True)
                Else
                    Sc = 1.26
                End If
                ' Both ends are given the same Sc and the same height, so the blend after the If
                ' chain works on equal values.
                Sc_a = Sc
                Hb = zsl_m
                Sc_b = Sc
                Ha = zsl_m
            ElseIf zsl_m > 2 And zsl_m <= 5 Then       '[Row 2]
                ' In this method Hb is the lower height and Ha the upper, the reverse of the ha
                ' and hb naming in Calc_Table22.
                Hb = 2
                Ha = 5  'Difference in h
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.48, 1.4, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.65, 1.62, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.4, 1.35, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.62, 1.57, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.35, 1.26, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.57, 1.45, True)
                Else
                    Sc_a = 1.26
                    Sc_b = 1.45
                End If
            ElseIf zsl_m > 5 And zsl_m <= 10 Then       '[Row 3]
                Hb = 5
                Ha = 10 'Difference in h
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.65, 1.62, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.78, 1.78, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.62, 1.57, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.78, 1.73, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.57, 1.45, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.73, 1.62, True)
                Else
                    Sc_a = 1.45
                    Sc_b = 1.62
                End If
            ElseIf zsl_m > 10 And zsl_m <= 15 Then       '[Row 4]
                Hb = 10
                Ha = 15
                If Dist_To_Sea <= 2 Then
                    ' From 10 m up, the 0 to 2 column is flat, so distances up to 2 give the same
                    ' Sc.
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.78, 1.78, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.85, 1.85, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.78, 1.73, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.85, 1.82, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.73, 1.62, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.82, 1.71, True)
                Else
                    Sc_a = 1.62
                    Sc_b = 1.71
                End If
            ElseIf zsl_m > 15 And zsl_m <= 20 Then       '[Row 5]
                Hb = 15
                Ha = 20
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.85, 1.85, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.9, 1.9, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.85, 1.82, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.9, 1.89, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.82, 1.71, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.89, 1.77, True)
                Else
                    Sc_a = 1.71
                    Sc_b = 1.77
                End If
            ElseIf zsl_m > 20 And zsl_m <= 30 Then       '[Row 6]
                Hb = 20
                Ha = 30
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.9, 1.9, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.96, 1.96, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.9, 1.89, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.96, 1.96, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.89, 1.77, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.96, 1.85, True)
                Else
                    Sc_a = 1.77
                    Sc_b = 1.85
                End If
            ElseIf zsl_m > 30 And zsl_m <= 50 Then       '[Row 7]
                Hb = 30
                Ha = 50
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 1.96, 1.96, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 2.04, 2.04, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    ' At 30 m and above, Sc is flat out to 10 and changes only in the 10 to 100
                    ' band.
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.96, 1.96, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.04, 2.04, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.96, 1.85, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.04, 1.95, True)
                Else
                    Sc_a = 1.85
                    Sc_b = 1.95
                End If
            ElseIf zsl_m > 50 And zsl_m <= 100 Then       '[Row 8]
                Hb = 50
                Ha = 100
                If Dist_To_Sea <= 2 Then
                    Sc_a = Interpolate_LinLin(0, Dist_To_Sea, 2, 2.04, 2.04, True)
                    Sc_b = Interpolate_LinLin(0, Dist_To_Sea, 2, 2.12, 2.12, True)
                ElseIf Dist_To_Sea > 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.04, 2.04, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.12, 2.12, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.04, 1.95, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.12, 2.07, True)
                Else
                    Sc_a = 1.95
                    Sc_b = 2.07
                End If
            End If
            ' Height blend for the country rows, with Hb as the lower end and Ha as the upper end.
            Sc = Interpolate_LinLin(Hb, zsl_m, Ha, Sc_a, Sc_b, True)
            'Terrain in Town---------------------------------------------------------------------------------------------------
        Else
            ' The town rows below begin at 2, so a smaller distance is raised to 2 in this local
            ' copy; the user's Dist_To_Sea, which is saved and read by the other tables, is left as
            ' entered.
            Dim Dist_To_Sea As Double = Me.Dist_To_Sea
            If Dist_To_Sea < 2 Then Dist_To_Sea = 2          'Force dist_to_sea to 2 since the site is in town.
            If zsl_m <= 2 Then   '[Row 1]
                ' After raising the local copy to 2, this test covers every distance up to 10.
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.18, 1.15, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.15, 1.07, True)
                Else
                    ' Beyond 100, the town row 1 value is fixed at 1.07.
                    Sc = 1.07
                End If
                Sc_a = Sc
                Hb = zsl_m
                Sc_b = Sc
                ' As in the country rows, row 1 sets equal ends and the same height for the blend.
                Ha = zsl_m
            ElseIf zsl_m > 2 And zsl_m <= 5 Then   '[Row 2]
                Hb = 2
                Ha = 5
                'Take Sc_ha for ha = 2m for the lookup of allowable sea distance.
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.18, 1.15, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.5, 1.45, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.15, 1.07, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.45, 1.36, True)
                Else
                    Sc_a = 1.07
                    Sc_b = 1.36
                End If
            ElseIf zsl_m > 5 And zsl_m <= 10 Then   '[Row 3]
                Hb = 5
                Ha = 10
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.5, 1.45, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.73, 1.69, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.45, 1.36, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.69, 1.58, True)
                Else
                    Sc_a = 1.36
                    Sc_b = 1.58
                End If
            ElseIf zsl_m > 10 And zsl_m <= 15 Then   '[Row 4]
                Hb = 10
                Ha = 15
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.73, 1.69, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.85, 1.82, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.69, 1.58, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.82, 1.71, True)
                Else
                    Sc_a = 1.58
                    Sc_b = 1.71
                End If
            ElseIf zsl_m > 15 And zsl_m <= 20 Then   '[Row 5]
                Hb = 15
                Ha = 20
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    ' From 15 m up, the town values equal the country values of the same row, so
                    ' Terrain only changes Sb for lower heights.
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.85, 1.82, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.9, 1.89, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.82, 1.71, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.89, 1.77, True)
                Else
                    Sc_a = 1.71
                    Sc_b = 1.77
                End If
            ElseIf zsl_m > 20 And zsl_m <= 30 Then   '[Row 6]
                Hb = 20
                Ha = 30
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.9, 1.89, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.96, 1.96, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.89, 1.77, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.96, 1.85, True)
                Else
                    Sc_a = 1.77
                    Sc_b = 1.85
                End If
            ElseIf zsl_m > 30 And zsl_m <= 50 Then   '[Row 7]
                Hb = 30
                Ha = 50
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 1.96, 1.96, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.04, 2.04, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 1.96, 1.85, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.04, 1.95, True)
                Else
                    Sc_a = 1.85
                    Sc_b = 1.95
                End If
            ElseIf zsl_m > 50 And zsl_m <= 100 Then
                Hb = 50
                Ha = 100
                If Dist_To_Sea >= 2 And Dist_To_Sea <= 10 Then
                    Sc_a = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.04, 2.04, True)
                    Sc_b = Interpolate_LinLin(2, Dist_To_Sea, 10, 2.12, 2.12, True)
                ElseIf Dist_To_Sea > 10 And Dist_To_Sea < 100 Then
                    Sc_a = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.04, 1.95, True)
                    Sc_b = Interpolate_LinLin(10, Dist_To_Sea, 100, 2.12, 2.07, True)
                Else
                    Sc_a = 1.95
                    Sc_b = 2.07
                End If
            End If
            ' Height blend for the town rows, worked out from the distance copy clamped at 2.
            Sc = Interpolate_LinLin(Hb, zsl_m, Ha, Sc_a, Sc_b, True)
        End If
        ' The result is returned as a Single and is widened to Double when stored in Sbval.
        Return Sc
    End Function
    ''' <summary>
    ''' Table 23 lookup of Tc and tt, with the same band-then-blend pattern as Calc_Table22. The
    ''' distance bands end at 30, and any greater distance uses the last column. Both values come
    ''' back through ByRef Single, and H() above 300 leaves them unassigned.
    ''' </summary>
    Private Sub Calc_Table23(ByRef Tc As Single, ByRef tt As Single)
        Dim thb As Single 'Table 22 (height below)
        Dim tha As Single 'Table 22 (height above)
        Dim tc_a As Single
        Dim tc_b As Single
        Dim tt_a As Single
        Dim tt_b As Single
        ' H() is read once and narrowed to Single here, unlike Calc_Table22, which calls H()
        ' repeatedly.
        Dim h_m As Single = CSng(H())
        ' Heights up to 2 m need no height blend, so the distance lookup sets Tc and tt directly.
        If h_m <= 2 Then  'c8 (see H() above)
            If Dist_To_Sea <= 0.1 Then
                Tc = 0.695
                tt = 1.92
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                Tc = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.695, 0.653, True)
                tt = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.92, 1.93, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                Tc = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.653, 0.619, True)
                tt = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.93, 1.93, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                Tc = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.619, 0.596, True)
                tt = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.93, 1.93, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                Tc = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.596, 0.576, True)
                tt = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.93, 1.93, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                Tc = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.576, 0.562, True)
                tt = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.93, 1.93, True)
            Else
                ' Any distance above 30 takes these fixed values. This table has no 30 to 100
                ' band.
                Tc = 0.562
                tt = 1.93
            End If
        ElseIf h_m > 2 And h_m <= 5 Then
            ' thb is the lower table height and tha the upper, used in that order in the blends at
            ' the end of the band.
            thb = 2
            tha = 5
            'Height 2m and 5m - values between 2 and 5 should be used for Tables 23 to Tables 28
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.695
                tc_b = 0.846
                tt_a = 1.92
                tt_b = 1.41
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.695, 0.653, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.846, 0.795, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.92, 1.93, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.41, 1.6, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.653, 0.619, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.795, 0.754, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.93, 1.93, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.6, 1.63, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.619, 0.596, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.754, 0.725, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.93, 1.93, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.63, 1.63, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.596, 0.576, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.725, 0.701, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.93, 1.93, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.63, 1.63, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.576, 0.562, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.701, 0.684, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.93, 1.93, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.63, 1.63, True)
            Else
                tc_a = 0.562
                tc_b = 0.684
                tt_a = 1.93
                tt_b = 1.63
            End If
            ' Height blend between the 2 m and 5 m values of Tc and tt.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 5 And h_m <= 10 Then  'Height 5m and 10m
            thb = 5
            tha = 10
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.846
                tc_b = 0.929
                tt_a = 1.41
                tt_b = 1.16
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.846, 0.795, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.929, 0.873, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.41, 1.6, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.16, 1.34, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.795, 0.754, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.873, 0.828, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.6, 1.63, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.34, 1.5, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.754, 0.725, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.828, 0.796, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.63, 1.63, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.5, 1.52, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.725, 0.701, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.796, 0.77, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.63, 1.63, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.52, 1.52, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.701, 0.684, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.77, 0.751, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.63, 1.63, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.52, 1.52, True)
            Else
                tc_a = 0.684
                tc_b = 0.751
                tt_a = 1.63
                tt_b = 1.52
            End If
            ' Height blend between the 5 m and 10 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 10 And h_m <= 15 Then      'height 10m and 15m
            thb = 10
            tha = 15
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.929
                tc_b = 0.969
                tt_a = 1.16
                tt_b = 1.04
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.929, 0.873, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.969, 0.911, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.16, 1.34, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.04, 1.22, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.873, 0.828, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.911, 0.863, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.34, 1.5, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.22, 1.38, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.828, 0.796, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.863, 0.831, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.5, 1.52, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.38, 1.47, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.796, 0.77, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.831, 0.803, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.52, 1.52, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.47, 1.47, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.77, 0.751, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.803, 0.783, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.52, 1.52, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.47, 1.47, True)
            Else
                tc_a = 0.751
                tc_b = 0.783
                tt_a = 1.52
                tt_b = 1.47
            End If
            ' Height blend between the 10 m and 15 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 15 And h_m <= 20 Then  'height between 15m and 20m
            thb = 15
            tha = 20
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.969
                tc_b = 0.984
                tt_a = 1.04
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.969, 0.911, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.935, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.04, 1.22, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.17, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.911, 0.863, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.935, 0.886, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.22, 1.38, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.17, 1.35, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.863, 0.831, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.886, 0.853, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.38, 1.47, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.35, 1.44, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.831, 0.803, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.853, 0.824, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.47, 1.47, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.44, 1.45, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.803, 0.783, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.824, 0.804, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.47, 1.47, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.45, 1.45, True)
            Else
                tc_a = 0.783
                tc_b = 0.804
                tt_a = 1.47
                tt_b = 1.45
            End If
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 20 And h_m <= 30 Then  'height between 20m and 30m
            thb = 20
            tha = 30
            If Dist_To_Sea <= 0.1 Then
                ' Near the sea, Tc is 0.984 and tt is 1.0 at both 20 m and 30 m, so the town
                ' correction flattens with height close to the coast.
                tc_a = 0.984
                tc_b = 0.984
                tt_a = 1.0
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.935, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.965, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.17, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.06, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.935, 0.886, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.965, 0.915, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.17, 1.35, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.06, 1.21, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.886, 0.853, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.915, 0.88, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.35, 1.44, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.21, 1.33, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.853, 0.824, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.88, 0.851, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.44, 1.45, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.33, 1.43, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.824, 0.804, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.851, 0.83, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.45, 1.45, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.43, 1.43, True)
            Else
                tc_a = 0.804
                tc_b = 0.83
                tt_a = 1.45
                tt_b = 1.43
            End If
            ' Height blend between the 20 m and 30 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 30 And h_m <= 50 Then  'height between 30m and 50m
            thb = 30
            tha = 50
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.984
                tc_b = 0.984
                tt_a = 1.0
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.965, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.06, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.965, 0.915, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.947, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.06, 1.21, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.12, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.915, 0.88, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.947, 0.912, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.21, 1.33, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.12, 1.24, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.88, 0.851, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.912, 0.881, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.33, 1.43, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.24, 1.38, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.851, 0.83, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.881, 0.859, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.43, 1.43, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.38, 1.42, True)
            Else
                tc_a = 0.83
                tc_b = 0.859
                tt_a = 1.43
                tt_b = 1.42
            End If
            ' Height blend between the 30 m and 50 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 50 And h_m <= 100 Then 'height between 50m and 100m
            thb = 50
            tha = 100
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.984
                tc_b = 0.984
                tt_a = 1.0
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                ' Up to a distance of 0.3 all four values are flat, so Tc is 0.984 and tt is 1.0
                ' for every height from 50 to 100 m.
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.947, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.12, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.947, 0.912, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.984, 0.948, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.12, 1.24, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.0, 1.14, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.912, 0.881, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.948, 0.917, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.24, 1.38, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.14, 1.28, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.881, 0.859, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.917, 0.894, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.38, 1.42, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.28, 1.38, True)
            Else
                tc_a = 0.859
                tc_b = 0.894
                tt_a = 1.42
                tt_b = 1.38
            End If
            ' Height blend between the 50 m and 100 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 100 And h_m <= 200 Then
            thb = 100
            tha = 200
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.984
                tc_b = 0.984
                tt_a = 1.0
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                ' From 100 to 200 m, Tc and tt stay at 0.984 and 1.0 for every distance up to 1.
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.984, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.0, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.984, 0.948, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.984, 0.98, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.0, 1.14, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.0, 1.07, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.948, 0.917, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.98, 0.947, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.14, 1.28, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.07, 1.19, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.917, 0.894, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.947, 0.924, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.28, 1.38, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.19, 1.31, True)
            Else
                tc_a = 0.894
                tc_b = 0.924
                tt_a = 1.38
                tt_b = 1.31
            End If
            ' Height blend between the 100 m and 200 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        ElseIf h_m > 200 And h_m <= 300 Then
            ' Last band. Above 300 m no branch runs, so Tc and tt are not assigned.
            thb = 200
            tha = 300
            If Dist_To_Sea <= 0.1 Then
                tc_a = 0.984
                tc_b = 0.984
                tt_a = 1.0
                tt_b = 1.0
            ElseIf Dist_To_Sea > 0.1 And Dist_To_Sea <= 0.3 Then
                tc_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tc_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
                tt_b = Interpolate_LinLin(0.1, Dist_To_Sea, 0.3, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 0.3 And Dist_To_Sea <= 1 Then
                tc_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.984, True)
                tc_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.0, True)
                tt_b = Interpolate_LinLin(0.3, Dist_To_Sea, 1.0, 1.0, 1.0, True)
            ElseIf Dist_To_Sea > 1 And Dist_To_Sea <= 3 Then
                tc_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.984, 0.98, True)
                tc_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 0.984, 0.984, True)
                tt_a = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.0, 1.07, True)
                tt_b = Interpolate_LinLin(1.0, Dist_To_Sea, 3.0, 1.0, 1.04, True)
            ElseIf Dist_To_Sea > 3 And Dist_To_Sea <= 10 Then
                tc_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.98, 0.947, True)
                tc_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 0.984, 0.964, True)
                tt_a = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.07, 1.19, True)
                tt_b = Interpolate_LinLin(3.0, Dist_To_Sea, 10.0, 1.04, 1.14, True)
            ElseIf Dist_To_Sea > 10 And Dist_To_Sea <= 30 Then
                tc_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.947, 0.924, True)
                tc_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 0.964, 0.94, True)
                tt_a = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.19, 1.31, True)
                tt_b = Interpolate_LinLin(10.0, Dist_To_Sea, 30.0, 1.14, 1.24, True)
            Else
                tc_a = 0.924
                tc_b = 0.94
                tt_a = 1.31
                tt_b = 1.24
            End If
            ' Height blend between the 200 m and 300 m values.
            Tc = Interpolate_LinLin(thb, h_m, tha, tc_a, tc_b, True)
            tt = Interpolate_LinLin(thb, h_m, tha, tt_a, tt_b, True)
        End If
    End Sub
    ''' <summary>
    ''' Both parameters are ByRef Single. A Double variable passed in, such as aa_m, goes
    ''' through a Single temporary and is copied back, so after the call the caller's variable holds
    ''' a single-precision rounded value. The arguments are never assigned inside, so nothing else
    ''' changes.
    ''' </summary>
    Private Function Calc_gt(ByRef H As Single, ByRef BSa As Single) As Single
        ' For heights up to 10 m, a single column is read, with no height blend.
        If H <= 10 Then
            If BSa <= 5 Then
                ' A diagonal up to 5 gives 3.44 at every height, since each height band below also
                ' starts at 3.44.
                Return 3.44 'gt = 3.44 (most common)
            ElseIf BSa > 5 And BSa <= 10 Then
                ' The diagonal bands are closed at the top, so a = 10 uses this band and lands on
                ' its upper value, 3.19.
                Return Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.19, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                Return Interpolate_LinLin(10.0, BSa, 20.0, 3.19, 2.9, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                Return Interpolate_LinLin(20.0, BSa, 40.0, 2.9, 2.62, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                Return Interpolate_LinLin(40.0, BSa, 100.0, 2.62, 2.23, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                Return Interpolate_LinLin(100.0, BSa, 200.0, 2.23, 1.97, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                Return Interpolate_LinLin(200.0, BSa, 300.0, 1.97, 1.77, True)
            Else
                ' A diagonal above 300 takes the last value for heights up to 10 m.
                Return 1.77
            End If
        ElseIf H > 10 And H <= 20 Then
            ' hb is the lower height and ha the upper here, and they are passed in that order to
            ' the final blend.
            Dim hb As Single = 10
            Dim ha As Single = 20
            Dim gt_a As Single
            Dim gt_b As Single
            ' Both height ends are 3.44, so small diagonals give 3.44 whatever the height in this
            ' band.
            If BSa <= 5 Then
                gt_a = 3.44
                gt_b = 3.44
            ElseIf BSa > 5 And BSa <= 10 Then
                gt_a = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.19, True)
                gt_b = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.24, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                gt_a = Interpolate_LinLin(10.0, BSa, 20.0, 3.19, 2.9, True)
                gt_b = Interpolate_LinLin(10.0, BSa, 20.0, 3.24, 2.98, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                gt_a = Interpolate_LinLin(20.0, BSa, 40.0, 2.9, 2.62, True)
                gt_b = Interpolate_LinLin(20.0, BSa, 40.0, 2.98, 2.69, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                gt_a = Interpolate_LinLin(40.0, BSa, 100.0, 2.62, 2.23, True)
                gt_b = Interpolate_LinLin(40.0, BSa, 100.0, 2.69, 2.27, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                gt_a = Interpolate_LinLin(100.0, BSa, 200.0, 2.23, 1.97, True)
                gt_b = Interpolate_LinLin(100.0, BSa, 200.0, 2.27, 2.04, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                gt_a = Interpolate_LinLin(200.0, BSa, 300.0, 1.97, 1.77, True)
                gt_b = Interpolate_LinLin(200.0, BSa, 300.0, 2.04, 1.83, True)
            Else
                gt_a = 1.77
                gt_b = 1.83
            End If
            ' Height blend between the 10 m and 20 m gt values.
            Return Interpolate_LinLin(hb, H, ha, gt_a, gt_b, True)
        ElseIf H > 20 And H <= 50 Then
            Dim hb As Single = 20
            Dim ha As Single = 50
            Dim gt_a As Single
            Dim gt_b As Single
            If BSa <= 5 Then
                gt_a = 3.44
                gt_b = 3.44
            ElseIf BSa > 5 And BSa <= 10 Then
                ' The lower end of each band repeats the 20 m values used as the upper end of the
                ' previous band, so gt does not jump at 20 m.
                gt_a = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.24, True)
                gt_b = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.3, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                gt_a = Interpolate_LinLin(10.0, BSa, 20.0, 3.24, 2.98, True)
                gt_b = Interpolate_LinLin(10.0, BSa, 20.0, 3.3, 3.02, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                gt_a = Interpolate_LinLin(20.0, BSa, 40.0, 2.98, 2.69, True)
                gt_b = Interpolate_LinLin(20.0, BSa, 40.0, 3.02, 2.75, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                gt_a = Interpolate_LinLin(40.0, BSa, 100.0, 2.69, 2.27, True)
                gt_b = Interpolate_LinLin(40.0, BSa, 100.0, 2.75, 2.36, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                gt_a = Interpolate_LinLin(100.0, BSa, 200.0, 2.27, 2.04, True)
                gt_b = Interpolate_LinLin(100.0, BSa, 200.0, 2.36, 2.1, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                gt_a = Interpolate_LinLin(200.0, BSa, 300.0, 2.04, 1.83, True)
                gt_b = Interpolate_LinLin(200.0, BSa, 300.0, 2.1, 1.89, True)
            Else
                gt_a = 1.83
                gt_b = 1.89
            End If
            ' Height blend between the 20 m and 50 m gt values.
            Return Interpolate_LinLin(hb, H, ha, gt_a, gt_b, True)
        ElseIf H > 50 And H <= 100 Then
            Dim hb As Single = 50
            Dim ha As Single = 100
            Dim gt_a As Single
            Dim gt_b As Single
            If BSa <= 5 Then
                gt_a = 3.44
                gt_b = 3.44
            ElseIf BSa > 5 And BSa <= 10 Then
                gt_a = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.3, True)
                gt_b = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.33, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                gt_a = Interpolate_LinLin(10.0, BSa, 20.0, 3.3, 3.02, True)
                gt_b = Interpolate_LinLin(10.0, BSa, 20.0, 3.33, 3.07, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                gt_a = Interpolate_LinLin(20.0, BSa, 40.0, 3.02, 2.75, True)
                gt_b = Interpolate_LinLin(20.0, BSa, 40.0, 3.07, 2.79, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                gt_a = Interpolate_LinLin(40.0, BSa, 100.0, 2.75, 2.36, True)
                gt_b = Interpolate_LinLin(40.0, BSa, 100.0, 2.79, 2.4, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                gt_a = Interpolate_LinLin(100.0, BSa, 200.0, 2.36, 2.1, True)
                gt_b = Interpolate_LinLin(100.0, BSa, 200.0, 2.4, 2.14, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                gt_a = Interpolate_LinLin(200.0, BSa, 300.0, 2.1, 1.89, True)
                gt_b = Interpolate_LinLin(200.0, BSa, 300.0, 2.14, 1.95, True)
            Else
                gt_a = 1.89
                gt_b = 1.95
            End If
            ' Height blend between the 50 m and 100 m gt values.
            Return Interpolate_LinLin(hb, H, ha, gt_a, gt_b, True)
        ElseIf H > 100 And H <= 200 Then
            Dim hb As Single = 100
            Dim ha As Single = 200
            Dim gt_a As Single
            Dim gt_b As Single
            If BSa <= 5 Then
                gt_a = 3.44
                gt_b = 3.44
            ElseIf BSa > 5 And BSa <= 10 Then
                gt_a = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.33, True)
                gt_b = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.4, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                gt_a = Interpolate_LinLin(10.0, BSa, 20.0, 3.33, 3.07, True)
                gt_b = Interpolate_LinLin(10.0, BSa, 20.0, 3.4, 3.13, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                gt_a = Interpolate_LinLin(20.0, BSa, 40.0, 3.07, 2.79, True)
                gt_b = Interpolate_LinLin(20.0, BSa, 40.0, 3.13, 2.84, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                gt_a = Interpolate_LinLin(40.0, BSa, 100.0, 2.79, 2.4, True)
                gt_b = Interpolate_LinLin(40.0, BSa, 100.0, 2.84, 2.47, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                gt_a = Interpolate_LinLin(100.0, BSa, 200.0, 2.4, 2.14, True)
                gt_b = Interpolate_LinLin(100.0, BSa, 200.0, 2.47, 2.18, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                gt_a = Interpolate_LinLin(200.0, BSa, 300.0, 2.14, 1.95, True)
                gt_b = Interpolate_LinLin(200.0, BSa, 300.0, 2.18, 2.01, True)
            Else
                gt_a = 1.95
                gt_b = 2.01
            End If
            ' Height blend between the 100 m and 200 m gt values.
            Return Interpolate_LinLin(hb, H, ha, gt_a, gt_b, True)
        ElseIf H > 200 And H <= 300 Then
            Dim hb As Single = 200
            Dim ha As Single = 300
            Dim gt_a As Single
            Dim gt_b As Single
            If BSa <= 5 Then
                gt_a = 3.44
                gt_b = 3.44
            ElseIf BSa > 5 And BSa <= 10 Then
                gt_a = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.4, True)
                ' At 300 m, gt stays 3.44 for diagonals up to 10.
                gt_b = Interpolate_LinLin(5.0, BSa, 10.0, 3.44, 3.44, True)
            ElseIf BSa > 10 And BSa <= 20 Then
                gt_a = Interpolate_LinLin(10.0, BSa, 20.0, 3.4, 3.13, True)
                gt_b = Interpolate_LinLin(10.0, BSa, 20.0, 3.44, 3.17, True)
            ElseIf BSa > 20 And BSa <= 40 Then
                gt_a = Interpolate_LinLin(20.0, BSa, 40.0, 3.13, 2.84, True)
                gt_b = Interpolate_LinLin(20.0, BSa, 40.0, 3.17, 2.86, True)
            ElseIf BSa > 40 And BSa <= 100 Then
                gt_a = Interpolate_LinLin(40.0, BSa, 100.0, 2.84, 2.47, True)
                gt_b = Interpolate_LinLin(40.0, BSa, 100.0, 2.86, 2.49, True)
            ElseIf BSa > 100 And BSa <= 200 Then
                gt_a = Interpolate_LinLin(100.0, BSa, 200.0, 2.47, 2.18, True)
                gt_b = Interpolate_LinLin(100.0, BSa, 200.0, 2.49, 2.21, True)
            ElseIf BSa > 200 And BSa <= 300 Then
                gt_a = Interpolate_LinLin(200.0, BSa, 300.0, 2.18, 2.01, True)
                gt_b = Interpolate_LinLin(200.0, BSa, 300.0, 2.21, 2.04, True)
            Else
                gt_a = 2.01
                gt_b = 2.04
            End If
            ' Height blend between the 200 m and 300 m gt values.
            Return Interpolate_LinLin(hb, H, ha, gt_a, gt_b, True)
        Else
            ' Heights above 300 m return 3.44 whatever the diagonal. Heights at or below zero fall
            ' into the first branch.
            Return 3.44
        End If
    End Function
    ''' <summary>
    ''' Size effect factor Ca from the diagonal a, as A + B*log10(a). A and B depend on a column
    ''' letter chosen from Terrain, height and Dist_To_Sea. Both parameters are ByRef Single, so a
    ''' Double variable passed in comes back rounded.
    ''' </summary>
    Private Function Calc_Ca(ByRef H As Single, ByRef BSa As Single) As Single
        Dim Ca_a As Single
        Dim Terrain_Default As String
        ' Country picks column A or B. The height splits are at 5 m and 20 m, with distance
        ' cut-offs of 2, 10 and 100.
        If Terrain = "A" Then  'H() in meters here to divy up correctly
            If H <= 5 Then
                ' This test is inclusive at 2, while the later distance tests are strict, so a
                ' distance of exactly 10 or 100 takes column B.
                If Dist_To_Sea <= 2 Then
                    'H() <=5 and sealevel A
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "B"
                End If
            ElseIf H > 5 And H <= 20 Then
                If Dist_To_Sea < 10 Then
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "B"
                End If
            Else
                If Dist_To_Sea < 100 Then
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "B"
                End If
            End If
        Else
            ' Town adds column C for low heights and for 5 to 10 m sites at distances of 10 or
            ' more.
            If H <= 5 Then
                Terrain_Default = "C"
            ElseIf H > 5 And H <= 10 Then
                If Dist_To_Sea < 10 Then
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "C"
                End If
            ElseIf H > 10 And H <= 20 Then
                If Dist_To_Sea < 10 Then
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "B"
                End If
            Else
                If Dist_To_Sea < 100 Then
                    Terrain_Default = "A"
                Else
                    Terrain_Default = "B"
                End If
            End If
        End If
        If Terrain_Default <> "A" And Terrain_Default <> "B" And Terrain_Default <> "C" Then Terrain_Default = "A" 'Default
        Dim A As Single
        Dim B As Single
        ' Each letter has its own pair. A larger B in magnitude makes Ca fall faster as a grows.
        If Terrain_Default = "A" Then
            A = 1.117
            B = -0.149
        ElseIf Terrain_Default = "B" Then
            A = 1.138
            B = -0.178
        ElseIf Terrain_Default = "C" Then
            A = 1.167
            B = -0.214
        End If
        ' Example: column A with a of about 30.07 m gives 1.117 - 0.149*1.478, which is about
        ' 0.897. An a of 1 gives exactly A, and a must be above zero for the log.
        Ca_a = A + B * Math.Log10(BSa)
        Return Ca_a
    End Function

    ''' <summary>
    ''' Converts the elevation and diameter from feet to metres and wraps Calc_Cpe's result as a
    ''' Parameter shown in English units. With the default WindElev_ft of 0, H/D is 0, so the 2.5
    ''' column is used.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        Return New Parameter(Html.Subscript("C", "pe"), "Shape Factor on Cylinder [Table 7]", Calc_Cpe(WindElev_ft * 0.304801, OD_ft * 0.304801), PublicUnits.Unit.None.Places3, "ENGLISH")  'Defaulting to the ENGLISH units
    End Function

    ''' <summary>
    ''' Net along-wind pressure coefficient around a circular section. It adds Cpe times cos(angle)
    ''' over each angle slice from 0 to 180 degrees, then scales by 2/D. D_m must be non-zero, since
    ''' it divides both the ratio and the result.
    ''' </summary>
    Public Function Calc_Cpe(H_m As Double, D_m As Double) As Double
        ' Arrays are sized to 21, but only indices 1 to 15 are filled, and the loop reads just
        ' those.
        Dim Phi(20) As Double 'degs
        Dim Cpe_Hd10(20) As Double
        Dim Cpe_Hd2_5(20) As Double
        Dim ValuesAboveAllUsed As Boolean = False
        ' Each group sets one angle and its Cpe for H/D of 10 or more and for H/D of 2.5 or less.
        Phi(1) = 0
        Cpe_Hd10(1) = 1
        Cpe_Hd2_5(1) = 1
        Phi(2) = 10
        Cpe_Hd10(2) = 0.9
        Cpe_Hd2_5(2) = 0.9
        Phi(3) = 20
        Cpe_Hd10(3) = 0.7
        Cpe_Hd2_5(3) = 0.7
        Phi(4) = 30
        Cpe_Hd10(4) = 0.35
        Cpe_Hd2_5(4) = 0.35
        Phi(5) = 40
        ' At 40 degrees both columns are 0, marking the change from positive to negative Cpe.
        Cpe_Hd10(5) = 0
        Cpe_Hd2_5(5) = 0
        Phi(6) = 50
        ' From 50 degrees the two columns differ, so H/D only matters from there on.
        Cpe_Hd10(6) = -0.7
        Cpe_Hd2_5(6) = -0.5
        Phi(7) = 60
        Cpe_Hd10(7) = -1.2
        Cpe_Hd2_5(7) = -1.05
        Phi(8) = 70
        Cpe_Hd10(8) = -1.4
        Cpe_Hd2_5(8) = -1.25
        Phi(9) = 80
        Cpe_Hd10(9) = -1.45
        Cpe_Hd2_5(9) = -1.3
        Phi(10) = 90
        Cpe_Hd10(10) = -1.4
        Cpe_Hd2_5(10) = -1.2
        Phi(11) = 100
        Cpe_Hd10(11) = -1.1
        Cpe_Hd2_5(11) = -0.85
        Phi(12) = 120
        Cpe_Hd10(12) = -0.6
        Cpe_Hd2_5(12) = -0.4
        Phi(13) = 140
        Cpe_Hd10(13) = -0.35
        Cpe_Hd2_5(13) = -0.25
        Phi(14) = 160
        Cpe_Hd10(14) = -0.35
        Cpe_Hd2_5(14) = -0.25
        ' Values from 140 to 180 degrees are equal, so the last slices add a fixed negative share.
        Phi(15) = 180
        Cpe_Hd10(15) = -0.35
        Cpe_Hd2_5(15) = -0.25

        'New Method Cpe (8/5/08)
        Dim SumLCpe As Double = 0
        ' Fourteen slices between the fifteen angles, each using the Cpe at its lower angle.
        For i As Integer = 1 To 14
            ' Slice width in degrees. It is 10 up to 100 degrees and 20 from 100 to 180.
            Dim deltaPhi As Double = (Phi(i + 1) - Phi(i)) 'delta(a)
            Dim PhiCentroid As Double = (Phi(i) + Phi(i + 1)) / 2
            Dim LCpe As Double 'Lcpe
            ' The ratio chooses the column. At 10 or more the Hd10 column is used, at 2.5 or less
            ' the Hd2_5 column, and between the two the call blends them with 10 as the first end
            ' and 2.5 as the second.
            If H_m / D_m >= 10 Then
                LCpe = Cpe_Hd10(i)
            ElseIf H_m / D_m <= 2.5 Then
                LCpe = Cpe_Hd2_5(i)
            Else
                LCpe = Interpolate_LinLin(10, H_m / D_m, 2.5, Cpe_Hd10(i), Cpe_Hd2_5(i), True)  'H/d = 10 uses Cpe_Hd10; H/d = 2.5 uses Cpe_Hd2_5
            End If
            ' Arc length of the slice on a circle of diameter D. Example: D = 1 m and a 10 degree
            ' slice give about 0.0873 m.
            Dim deltaL As Double = Math.PI * D_m * deltaPhi / 360  'Calculating L for per degree increment
            ' The cosine of the slice's middle angle keeps only the part of the pressure acting
            ' along the wind, so slices near 90 degrees add little.
            SumLCpe += (Math.Cos(PhiCentroid * Math.PI / 180) * LCpe) * deltaL
        Next
        ' Twice the sum over the diameter gives the coefficient for the whole section. Example:
        ' for H/D of 10 or more, the first slice alone adds cos(5 deg)*1*0.0873*D*2/D, which is
        ' about 0.174.
        Return (SumLCpe * 2 / D_m)

    End Function

#End Region

End Class
