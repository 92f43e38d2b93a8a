' Computes a UBC 1997 static seismic base shear for the model and turns it into member and joint
' loads. The input properties (zone, R, soil, importance, source type and distance) are bound to
' UI entries, and FileIO maps them to prefixed keys. Calculations must be called with the model
' first: it stores it in FEA, which Calc_Ta then reads for the period. It derives Na/Nv and Ca/Cv,
' clamps the base shear between the code limits, and spreads it over the cylinder members by
' weight times height. It clears and refills SeismicLoads and writes report rows into a new output
' collection.
Imports Ookii.Dialogs.Wpf
Imports ZalsaDex.General
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
Imports ZalsaDex.BaseClasses

<Serializable> Public Class ClsEQ_UBC97
    Inherits EQBase
    Implements ISeismicStandard

    Public Property Title As String = "Standard: UBC 1997"
    Public Property TitleUI As New UIEntry(Me, NameOf(Title), UITypes.Title, Unit.String, Title, "Uniform Building Code 1997") With {.Description = Title}

    Private _Zone As String
    ''' <summary>
    ''' Zone is kept as text because it is matched against "1", "2A", "2B", "3" and "4" in
    ''' Calculations and against "4" in the visibility rules. Any other value, "0" included, leaves
    ''' Z at zero there.
    ''' </summary>
    Public Property Zone() As String
        Get
            Return _Zone
        End Get
        Set(ByVal value As String)
            _Zone = value
            ' Every input setter reruns Validate, so the error flags follow each edit. This
            ' includes the assignments made in the constructor.
            Me.Validate()
        End Set
    End Property
    Public ReadOnly Property ZoneList As IEnumerable(Of String)
        Get
            Return {"0", "1", "2A", "2B", "3", "4"}
        End Get
    End Property
    ''' <summary>
    ''' BindItemSource names the list property by string, so renaming ZoneList would break the
    ''' binding without a compile error.
    ''' </summary>
    Public Property ZoneUI As New UIDropDown(Me, NameOf(Zone), "Zone", "Select the seismic zone, higher is more severe.") With {.Description = "Seismic Zone", .BindItemSource = "ZoneList"}

    Private _R As Double
    Public Property R() As Double
        Get
            Return _R
        End Get
        Set(ByVal value As Double)
            _R = value
            Me.Validate()
        End Set
    End Property
    ''' <summary>
    ''' Validate flags any R other than 2.9, which is the Table 16-P value quoted in this tooltip.
    ''' </summary>
    Public Property RUI As New UIEntry(Me, NameOf(R), UITypes.DoubleU, Unit.None.Places3, "r",
                                       "Numerical coefficient representative of the inherent overstrength and global ductility capacity of lateral force-resisting systems, as set forth in Table 16-N or 16-P.  " &
                                       "In Table 16-P there is a line item for 'Distributed mass cantilever structures such as stacks, chimneys, silos and skirt-supported vertical vessels, and a value of R = 2.9 is recommended.") With {.Description = "R factor representing inherent overstrength and ductility"}

    Private ReadOnly TT_Site As String = MultiLine("Site Classification for Seismic Site Response per Table 4.1.8.4.A:", " ", "Site Class  ", "-----------------------------------", "A = Hard Rock",
                                                   "B = Rock", "C = Very Dense Soil and Soft Rock", "D = Stiff Soil", "E = Soft Soil")
    Private _Soil As String
    Public Property Soil() As String
        Get
            Return _Soil
        End Get
        Set(ByVal value As String)
            _Soil = value
            Me.Validate()
        End Set
    End Property
    ''' <summary>
    ''' Only A to E are offered here, but Calculations also accepts the "SA" to "SF" forms that
    ''' FileIO's default produces, and it handles F.
    ''' </summary>
    Public ReadOnly Property SoilList As List(Of String)
        Get
            Return New List(Of String) From {"A", "B", "C", "D", "E"}
        End Get
    End Property
    Public Property SoilUI As New UIDropDown(Me, NameOf(Soil), "Soil", TT_Site) With {.Description = "Site Conditions", .BindItemSource = "SoilList"}

    Private ReadOnly ITT As String = MultiLine("Importance factor given in Table 16-K.", "",
                                     "Occupancy                   Occupancy or Functions of Structure           I",
                                     "-----------------------     -----------------------------------------   ------",
                                     "1. Essential Facilities     Emergency structures, Fire & Police          1.25",
                                     "                            Standby power-generating equipment", "",
                                     "2. Hazardous Facilities     Structures supporting toxic or explosive     1.25",
                                     "                            chemicals.  ", "",
                                     "3. Special Occupancy        Structures with occupancy > 5,000 persons    1.00",
                                     "                            Strucs & Equip in power-generating stations  ",
                                     "                            not Essential or Hazardous classification", "",
                                     "4. Standard Occupancy       All structures not 1, 2 or 3                 1.00", "",
                                     "5. Miscellaneous Strucs     Group U Occupancies except for towers        1.00")
    Private _I As Double
    Public Property I() As Double
        Get
            Return _I
        End Get
        Set(ByVal value As Double)
            _I = value
            Me.Validate()
        End Set
    End Property
    Public Property IUI As New UIEntry(Me, NameOf(I), UITypes.DoubleU, Unit.None.Places3, "I", ITT) With {.Description = "Importance Factor for Earthquake Loads"}

    Private _Source As String
    Public Property Source() As String
        Get
            Return _Source
        End Get
        Set(ByVal value As String)
            _Source = value
            Me.Validate()
        End Set
    End Property
    Public ReadOnly Property SouceList As List(Of String)
        Get
            Return New List(Of String) From {"A", "B", "C"}
        End Get
    End Property
    ''' <summary>
    ''' The binding string must match the property name exactly as it is spelled, "SouceList". The
    ''' entry is shown only for zone "4", the only zone in which Calculations reads Source.
    ''' </summary>
    Public Property SourceUI As New UIDropDown(Me, NameOf(Source), "Source", "Seismic Source type: A: High Rate of Seismic Activity, B: All faults other than A or B, C: Low Risk of Seismic Activity") With {.Description = "Seismic Source Type (Only req'd if Zone = 4)", .BindItemSource = "SouceList", .SetVisibility = Function(x As ClsEQ_UBC97) x.Zone = "4"}

    ''' <summary>
    ''' Calculations compares this length in kilometres against the 2, 5, 10 and 15 km brackets.
    ''' Like Source, it is visible only for zone "4".
    ''' </summary>
    Public Property Distance As New Length(Me, NameOf(Distance), "Closest Distance to Known Seismic Source",
    "Enter the closest distance to known seismic sources.  The location and type of seismic sources to be used for design shall be established based upon approved geo-technical data (e.g., most recent mapping of active faults by the United States Geological Survey or the California Division of Mines and Geology.  " &
    "The closest distance to seismic source shall be taken as the minimum distance between the site and the area described by the vertical projection of the source on the surface (i.e. surface projection of fault plane).  The surface projection need not include portions of the source at depths of 10 km or greater.  " &
    "The largest value of the near-source factor considering all sources shall be used for design.  This is only specified for Zone 4.",
    Sign.UnSigned,
    NameOf(Distance)) With {.SetVisibility = Function(x As ClsEQ_UBC97) x.Zone = "4", .SetDefaultMilesKilometers = True}

    ''' <summary>
    ''' The entries exposed for this standard include Fac_Live and Fac_Oper, which are not declared
    ''' in this class.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {ZoneUI, RUI, SoilUI, IUI, SourceUI, Distance, Fac_Live, Fac_Oper}
        End Get
    End Property
    Public Overrides Sub Validate()
        Me.ClearErrorsAll()
        ' Errors are cleared before this early return, so a lift analysis shows no limit errors at
        ' all.
        If GlobalVars.IsLiftAnalysis Then Return

        Me.ValueMeets(NameOf(R), R, "=", 2.9, Unit.None.Places3, Header, "", True, True, 0.01)
        Me.ValueMeets(NameOf(I), I, ">=", 1, Unit.None.Places3, Header, "", True, True, 0.01)
        Me.ValueMeets(NameOf(I), I, "<=", 1.25, Unit.None.Places3, Header, "", False, True, 0.01)
    End Sub


    Public Sub New()
        ' The integer 4 becomes the string "4" through VB's implicit conversion. Each assignment
        ' here runs Validate before Header is set on the last line.
        Zone = 4
        R = 2.9
        Source = "A"
        I = 1.25
        Soil = "D"
        Distance.Kilometers.Value = 0
        Code_Seismic = "Code_Seismic_UBC"
        Header = "Seismic UBC-97"
    End Sub
    Public Function Clone() As ClsEQ_UBC97
        ' Rebuilds the clone through the public setters, so each copied value runs the clone's
        ' Validate. Distance is copied separately because it is an object member.
        Clone = New ClsEQ_UBC97 With {.Zone = Zone, .R = R, .Source = Source, .I = I, .Soil = Soil}
        Clone.Distance.Value = Distance.Value
        ' Members other than the five inputs and Distance are left to CloneBase.
        CloneBase(Extensions.[With](Clone))
        Return Extensions.[With](Clone)
    End Function

    Public Overrides Sub FileIO(ByVal prefix As String) Implements ISeismicStandard.FileIO
        prefix &= "UBC97."
        ' An unset soil becomes the prefixed form "SD", which the Select Case in Calculations
        ' treats the same as "D".
        If Me.Soil = Nothing Then Me.Soil = "SD"
        ' Each LineIO pairs a key under the "UBC97." prefix with a member and a default. The
        ' defaults here differ from the constructor's in places: R is 3 here, Distance is 1 km,
        ' and Soil is "SD".
        LineIO(prefix & "Zone", Zone, "4")
        LineIO(prefix & "I", I, 1.25)
        LineIO(prefix & "SoilType", Soil, "SD")
        LineIO(prefix & "r", R, 3)
        LineIO(prefix & "SST", Source, "A")
        ' Distance is keyed in kilometres, matching the unit that Calculations brackets on.
        Distance.Kilometers.LineIO(prefix & "Distance", 1)
        Fac_Live.Places3.LineIO(prefix & "FAC_LIVE", 0.6)
        Fac_Oper.Places3.LineIO(prefix & "FAC_OPER", 0.6)
    End Sub

    ''' <summary>
    ''' Needs FEA to be set first, which Calculations does before it calls this. When Output is
    ''' given, the period is also added as a report row.
    ''' </summary>
    Private Function Calc_Ta(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        'use Period 1 as a given
        Dim Ta As Double

        ' Takes the period of the mode returned by MinPeriodFirstMode as the fundamental period T.
        Dim ModeShape As ClsDynMode = FEA.DynModes.MinPeriodFirstMode 'almost always mode 1
        Ta = ModeShape.Period

        If Output IsNot Nothing Then Output.Add("Ta", "Lowest period of First mode of vibration", Ta, "NONE", Unit.Dynamic.Period)
        Return Ta
    End Function

    ''' <summary>
    ''' Results are returned in a fresh collection, while the loads go into SeismicLoads, which is
    ''' cleared at the start. A second run therefore replaces the loads rather than adding to them.
    ''' </summary>
    Public Function Calculations(ByVal _FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
        Dim Output As New ClsOutput_Collection

        SeismicLoads.Clear()
        FEA = _FEA

        Output.AddHdr(0, "Seismic Loads per UBC 1997", "UBC 1997 Seismic Analysis", "All seismic loads are based upon the lowest period calculated for Mode 1.")
        Output.AddBlank()
        Output.Add(InputEcho)

        ' Declared (5, 5), so the indices run 0 to 5. Row 0 and column 0 are never filled and stay
        ' zero, which is what an unmatched soil or zone lands on.
        Dim CaTable(5, 5) As Double
        Dim CvTable(5, 5) As Double

        Dim Nv, Na, Z, SeisReqdCapOper As Double
        Dim SiteType As Double
        ' Column index 1 to 5 follows the zone order 1, 2A, 2B, 3, 4. A zone of "0" or any other
        ' text leaves both Z and the column at 0, so Ca, Cv and every limit come out zero.
        Select Case Zone
            Case "1" : Z = 0.075 : SeisReqdCapOper = 1
            Case "2A" : Z = 0.15 : SeisReqdCapOper = 2
            Case "2B" : Z = 0.2 : SeisReqdCapOper = 3
            Case "3" : Z = 0.3 : SeisReqdCapOper = 4
            Case "4" : Z = 0.4 : SeisReqdCapOper = 5
        End Select

        ' The near-source factors exist only for zone 4. In other zones Na and Nv stay 0, which
        ' matters only in column 5, and only zone 4 uses that column.
        If ValretroFunctions.IsMatch(Z, 0.4) Then
            Dim ss As Double
            Dim sd As Double
            ' ss is 1, 2 or 3 for Source A, B or C; the prefixed "SA" style, as saved by files
            ' read with the old default, counts too. A Source not found in "ABC" gives 0, which
            ' matches no branch below, so Na and Nv stay 0.
            ss = InStr("ABC", Strings.Right(Source, 1))

            ' Brackets: up to 2 km uses fixed values, 2 to 5 and 5 to 10 km interpolate between
            ' the bracket ends, and 10 km and beyond sets Na to 1.
            If Distance.Kilometers <= 2 Then
                If ValretroFunctions.IsMatch(ss, 1) Then  'Type A
                    Na = 1.5
                    Nv = 2
                ElseIf ValretroFunctions.IsMatch(ss, 2) Then 'Type B
                    Na = 1.3
                    Nv = 1.6
                ElseIf ValretroFunctions.IsMatch(ss, 3) Then  'Type C
                    Na = 1
                    Nv = 1
                End If
            ElseIf Distance.Kilometers > 2 And Distance.Kilometers <= 5 Then
                If ValretroFunctions.IsMatch(ss, 1) Then
                    ' Example, treating the interpolation as linear between its end points: Source
                    ' A at 3.5 km gives Na = 1.5 + (1.5/3)(1.2 - 1.5) = 1.35 and Nv = 2.0 +
                    ' 0.5(1.6 - 2.0) = 1.8. Each result is passed through FmtStr and CSng before
                    ' it is stored.
                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 1.5, 1.2, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 2.0, 1.6, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                ElseIf ValretroFunctions.IsMatch(ss, 2) Then 'Type B
                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 1.3, 1.0, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 1.6, 1.2, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                ElseIf ValretroFunctions.IsMatch(ss, 3) Then  'Type C
                    ' For type C both ends are 1.0, so these interpolations always give 1.
                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 1.0, 1.0, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(2, Distance.Kilometers, 5, 1.0, 1.0, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                End If
            ElseIf Distance.Kilometers > 5 And Distance.Kilometers < 10 Then
                If ValretroFunctions.IsMatch(ss, 1) Then
                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.2, 1.0, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.6, 1.2, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                ElseIf ValretroFunctions.IsMatch(ss, 2) Then 'Type B
                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.0, 1.0, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.2, 1.0, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                ElseIf ValretroFunctions.IsMatch(ss, 3) Then  'Type C
                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.0, 1.0, True)
                    Na = CSng(ValretroRTB.FmtStr(sd, 1, 2))

                    sd = ValretroFunctions.Interpolate_LinLin(5, Distance.Kilometers, 10, 1.0, 1.0, True)
                    Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                End If
            ElseIf Distance.Kilometers >= 10 Then
                ' Past 10 km only Nv still varies. For Source A it falls from 1.2 at 10 km to 1.0
                ' at 15 km, and from 15 km on it is 1.
                If ValretroFunctions.IsMatch(ss, 1) Then
                    Na = 1
                    If Distance.Kilometers >= 10 And Distance.Kilometers < 15 Then sd = ValretroFunctions.Interpolate_LinLin(10, Distance.Kilometers, 15, 1.2, 1.0, True) : Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                    If Distance.Kilometers >= 15 Then Nv = 1
                ElseIf ValretroFunctions.IsMatch(ss, 2) Then 'Type B
                    Na = 1
                    If Distance.Kilometers >= 10 And Distance.Kilometers < 15 Then sd = ValretroFunctions.Interpolate_LinLin(10, Distance.Kilometers, 15, 1.0, 1.0, True) : Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                    If Distance.Kilometers >= 15 Then Nv = 1
                ElseIf ValretroFunctions.IsMatch(ss, 3) Then  'Type C
                    Na = 1
                    If Distance.Kilometers >= 10 And Distance.Kilometers < 15 Then sd = ValretroFunctions.Interpolate_LinLin(10, Distance.Kilometers, 15, 1.0, 1.0, True) : Nv = CSng(ValretroRTB.FmtStr(sd, 1, 2))
                    If Distance.Kilometers >= 15 Then Nv = 1
                End If
            End If
        End If
        ' Ca rows are soils A to E and columns are zones 1 to 4. Only the zone 4 column scales
        ' with Na, so soil D in zone 4 with Na = 1.5 gives Ca = 0.44 × 1.5 = 0.66.
        CaTable(1, 1) = 0.06 : CaTable(1, 2) = 0.12 : CaTable(1, 3) = 0.16 : CaTable(1, 4) = 0.24 : CaTable(1, 5) = 0.32 * Na
        CaTable(2, 1) = 0.08 : CaTable(2, 2) = 0.15 : CaTable(2, 3) = 0.2 : CaTable(2, 4) = 0.3 : CaTable(2, 5) = 0.4 * Na
        CaTable(3, 1) = 0.09 : CaTable(3, 2) = 0.18 : CaTable(3, 3) = 0.24 : CaTable(3, 4) = 0.33 : CaTable(3, 5) = 0.4 * Na
        CaTable(4, 1) = 0.12 : CaTable(4, 2) = 0.22 : CaTable(4, 3) = 0.28 : CaTable(4, 4) = 0.36 : CaTable(4, 5) = 0.44 * Na
        CaTable(5, 1) = 0.19 : CaTable(5, 2) = 0.3 : CaTable(5, 3) = 0.34 : CaTable(5, 4) = 0.36 : CaTable(5, 5) = 0.36 * Na

        ' Cv follows the same layout, with the zone 4 column scaled by Nv. Soil D in zone 4 with
        ' Nv = 2 gives Cv = 0.64 × 2 = 1.28.
        CvTable(1, 1) = 0.06 : CvTable(1, 2) = 0.12 : CvTable(1, 3) = 0.16 : CvTable(1, 4) = 0.24 : CvTable(1, 5) = 0.32 * Nv
        CvTable(2, 1) = 0.08 : CvTable(2, 2) = 0.15 : CvTable(2, 3) = 0.2 : CvTable(2, 4) = 0.3 : CvTable(2, 5) = 0.4 * Nv
        CvTable(3, 1) = 0.13 : CvTable(3, 2) = 0.25 : CvTable(3, 3) = 0.32 : CvTable(3, 4) = 0.45 : CvTable(3, 5) = 0.56 * Nv
        CvTable(4, 1) = 0.18 : CvTable(4, 2) = 0.32 : CvTable(4, 3) = 0.4 : CvTable(4, 4) = 0.54 : CvTable(4, 5) = 0.64 * Nv
        CvTable(5, 1) = 0.26 : CvTable(5, 2) = 0.5 : CvTable(5, 3) = 0.64 : CvTable(5, 4) = 0.84 : CvTable(5, 5) = 0.96 * Nv


        ' Soil text that matches no case leaves SiteType at 0, which points at the unfilled row 0
        ' and gives zero coefficients.
        Select Case Soil
            Case "A", "SA" : SiteType = 1
            Case "B", "SB" : SiteType = 2
            Case "C", "SC" : SiteType = 3
            Case "D", "SD" : SiteType = 4
            Case "E", "SE" : SiteType = 5
            Case "F", "SF"
                ' Soil type F has no row in the tables above; its coefficients need a site study.
                Output.AddLine("Soil Profile Type SF requires a site-specific evaluation {Tables 16-Q and 16-R}; the seismic coefficients Ca and Cv are not defined here.", Windows.Media.Colors.Red, Windows.HorizontalAlignment.Center)
                Return Output
        End Select

        ' Wtot is accumulated below, but W is reported and used from the sum of WxTable, which
        ' holds the same values.
        Dim T, Vb, Ft, Wtot, FxMax, FxMin As Double

        Wtot = 0
        Dim WxTable As New List(Of Double)
        Dim hxTable As New List(Of Double)
        Dim wxhxTable As New List(Of Double)
        Dim ArrH_Wx As New List(Of Object)
        Dim m As Integer
        ' Members and RisElems are read with the same index m, so the loop relies on the two
        ' collections being in the same order.
        For m = 0 To FEA.RisElems.Count - 1
            Dim mbr As ClsMemb = FEA.Members(m)
            Dim re As ClsRisElem = FEA.RisElems(m)
            Dim el2 As Double = re.Elevation
            Dim el1 As Double = FEA.RisElems.ElBot(re)
            ' elA is the mid-height of the element and serves as hx. H is the element's height and
            ' later converts the element's force into a load per unit length.
            Dim elA As Double = (el2 + el1) / 2
            Dim H As Double = el2 - el1
            ' Only cylinder members add rows. The distribution loop below skips the same members
            ' and reads these lists with its own row counter.
            If mbr.MembType = "CYLINDER" Or mbr.MembType = "MODIFIED CYLINDER" Then
                ' The mass per inch is multiplied by the member length in inches to give the
                ' member's weight.
                Dim mass As Double = FEA.Masses.EffMembMass_lb_per_in(mbr.Num, FEA.Members, FEA.Joints) * mbr.L.Inches

                Wtot += mass
                WxTable.Add(mass)
                hxTable.Add(elA)
                wxhxTable.Add(mass * elA)
                ArrH_Wx.Add(H)
            End If
        Next

        Dim Wx As Double = System.Linq.Enumerable.Sum(WxTable)

        Output.Add("W", "Total Weight of Structure", Wx, "ENGLISH", Unit.Force.Lb_N)


        Output.AddLine("Static Force Procedure (Full Method):")
        Output.Add("Z", "Zone coefficient", Z, "ENGLISH", Unit.None.Places3)
        ' Both tables are indexed (SiteType, zone column). The blank lines added outside zone 4
        ' keep the report layout the same as in zone 4.
        Output.Add("Ca", "Seismic Coefficient ", CaTable(SiteType, SeisReqdCapOper), "ENGLISH", Unit.None.Places3)
        If ValretroFunctions.IsMatch(Z, 0.4) Then
            Output.Add("Na", "Coefficient", Na, "ENGLISH", Unit.None.Places3)
        Else
            Output.AddBlank()
        End If

        Output.Add("Cv", "Seismic Coefficient", CvTable(SiteType, SeisReqdCapOper), "ENGLISH", Unit.None.Places3)
        If ValretroFunctions.IsMatch(Z, 0.4) Then
            Output.Add("Nv", "Coefficient", Nv, "ENGLISH", Unit.None.Places3)
        Else
            Output.AddBlank()
        End If

        ' Called without the output collection, so T is reported only by the line below.
        T = Calc_Ta()
        Output.Add("T", "Period of Vibration", T, "ENGLISH", Unit.Dynamic.Period)


        Output.AddBlank()
        ' Example with soil D, zone 4, Source A at 0 km, I = 1.25, R = 2.9, W = 10,000 lb and T =
        ' 0.5 s: V = 1.28 × 1.25 × 10,000 / 1.45 ≈ 11,034 lb. With T = 0 this Double division
        ' gives infinity, which the Vmax cap below then replaces.
        Vb = CvTable(SiteType, SeisReqdCapOper) * I * Wx / (R * T)           '(UBC 30-4)
        FxMax = 2.5 * CaTable(SiteType, SeisReqdCapOper) * I * Wx / R '  (UBC30-5)
        FxMin = 0.11 * CaTable(SiteType, SeisReqdCapOper) * I * Wx     '  (UBC30-6)
        Output.Add("V", "(Cv * I * W)/(R * T)      [Eqn 30-4]", Vb, "ENGLISH", Unit.Force.Lb_N)
        Output.Add("Vmax", "2.5 * Ca * I * W / R   [Eqn 30-5]", FxMax, "ENGLISH", Unit.Force.Lb_N)
        Output.Add("Vmin", "0.11 * Ca * I * W      [Eqn 30-6]", FxMin, "ENGLISH", Unit.Force.Lb_N)

        ' In the example, the zone 4 floor is 0.8 × 0.4 × 2 × 1.25 × 10,000 / 2.9 ≈ 2,759 lb,
        ' below V, so V is unchanged.
        If ValretroFunctions.IsMatch(Z, 0.4) Then
            Dim FxMinz4 As Double
            FxMinz4 = 0.8 * Z * Nv * I * Wx / R                             '  (UBC30-7)
            Output.Add("Vminz4", "0.8 * Z * Nv * I * W / R   [Eqn 30-7]", FxMinz4, "ENGLISH", Unit.Force.Lb_N)
            If Vb < FxMinz4 Then Vb = FxMinz4
        End If


        Output.AddBlank()
        ' The cap applies before the floors that follow. In the example, V drops to Vmax ≈ 7,112
        ' lb, clears 0.11Ca floor of 907.5 lb, and stays there.
        If Vb > FxMax Then Vb = FxMax
        If Vb < FxMin Then Vb = FxMin

        ' FxMin is reused for the non-building floors, and these come after the Vmax cap, so the
        ' final V can exceed Vmax. In the example, 0.56 × 0.66 × 1.25 × 10,000 = 4,620 lb, which
        ' is below 7,112.
        FxMin = 0.56 * CaTable(SiteType, SeisReqdCapOper) * I * Wx       '  (UBC 34-2)
        Output.AddLine("Correction for Non-Building Structures :")
        Output.Add("Vmin", "0.56 * Ca * I * W    [Eqn 34-2]", FxMin, "ENGLISH", Unit.Force.Lb_N)
        Output.AddBlank()
        If Vb < FxMin Then Vb = FxMin

        ' In the example, the zone 4 floor is 1.6 × 0.4 × 2 × 1.25 × 10,000 / 2.9 ≈ 5,517 lb, so
        ' the final V stays at about 7,112 lb.
        If Z >= 0.4 Then
            FxMin = 1.6 * Z * Nv * I * Wx / R                       ' (UBC 34-3)
            Output.AddLine("Additional Correction for Non-Building Structures With Zone 4 :")
            Output.Add("Vmin", "1.6 * Z * Nv * I * W / R    [Eqn 34-3]", FxMin, "ENGLISH", Unit.Force.Lb_N)
            Output.AddBlank()
            If Vb < FxMin Then Vb = FxMin
        End If


        Output.Add("V", "Final Base Shear", Vb, "ENGLISH", Unit.Force.Lb_N)
        Output.AddBlank()

        ' Ft is zero up to 0.7 s. Above that it is 0.07TV, and the 0.25V limit takes over once T
        ' exceeds 0.25/0.07, about 3.57 s.
        If T <= 0.7 Then
            Ft = 0
            Output.Add("Ft", "Since T <= 0.7 ,    Ft ", Ft, "ENGLISH", Unit.Force.Lb_N)
            Output.AddBlank()
        Else
            Ft = 0.07 * T * Vb
            Output.Add("Ft", "0.07 * T * V ", Ft, "ENGLISH", Unit.Force.Lb_N)
            If Ft > (0.25 * Vb) Then
                Ft = (0.25 * Vb)
                Output.Add("Ft", "> 0.25 * V ==> Ft = ", Ft, "ENGLISH", Unit.Force.Lb_N)
                Output.AddBlank()
            Else
                Output.AddBlank()
            End If
        End If

        ' Ft is applied as a single joint load at the first joint in FEA.Joints, and only when it
        ' is nonzero.
        If Ft > 0 Then SeismicLoads.AddJointLd("Seismic Ft Load at top", FEA.Joints.Item(0).Num, Ft, "Seismic")

        Dim Total_Moment As Double


        ' Sum of Wx times hx over the cylinder members, the denominator of Eqn 30-8.
        Total_Moment = System.Linq.Enumerable.Sum(wxhxTable)


        Dim Fx As Double
        Dim FxTable As New List(Of Double)
        Dim k As Integer = 0
        ' k advances only for the members kept by the weight loop, so it stays aligned with
        ' wxhxTable and ArrH_Wx because both loops use the same member-type test.
        For m = 0 To FEA.RisElems.Count - 1
            Dim re As ClsRisElem = FEA.RisElems(m)
            If Not (FEA.Members(m).MembType = "CYLINDER" Or FEA.Members(m).MembType = "MODIFIED CYLINDER") Then Continue For
            Dim wxhx As Double = wxhxTable(k)

            ' Each member's share is wxhx / Total_Moment, and the shares add up to 1. The Fx
            ' column therefore totals V - Ft, and adding Ft restores V.
            Fx = (Vb - Ft) * wxhx / Total_Moment                                ' (30-8)
            FxTable.Add(Fx)


            ' Dividing the element force by its height H spreads it as a uniform load along the
            ' member.
            Dim UniValue As Object = Fx / ArrH_Wx(k)

            SeismicLoads.AddMembUni_lb_per_ft("Seismic Load", FEA.Members(m).Num, UniValue, "Seismic")
            k += 1
        Next
        ' A total row is appended to the Wx, Fx and Wx*hx columns. hxTable gets no total, so that
        ' column is one entry shorter.
        WxTable.Add(System.Linq.Enumerable.Sum(WxTable))
        FxTable.Add(System.Linq.Enumerable.Sum(FxTable))
        wxhxTable.Add(System.Linq.Enumerable.Sum(wxhxTable))


        ' The table reports the per-member distribution, with the appended totals, beneath the
        ' base shear rows.
        Dim TableData As New Reports.Add.ClsTableData(Me, 1, "Seismic Loads")

        TableData.Cols.AddDouble("hx", , Unit.Elevation.Places3, hxTable)
        TableData.Cols.AddDouble("Wx", , Unit.Force.Lb_N, WxTable)
        TableData.Cols.AddDouble("Wx*hx", , Unit.Moment.Lbft_Nm, wxhxTable)
        TableData.Cols.AddDouble(Html.Subscript("F", "x"), , Unit.Force.Lb_N, FxTable)

        TableData.Notes.AddLine("Fx  = (V - Ft) * Wx * hx / (Summation(Wx*hx))  {4.1.8.11}")
        Output.Add(TableData.Output())

        Return Output

    End Function

End Class
