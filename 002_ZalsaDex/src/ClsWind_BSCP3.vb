' Holds the BS CP 3 Ch V Pt II wind inputs for a stack (basic speed V, factors S1 and S3, a
' terrain category 1-4 and a BS 4076 switch) and turns them into per-element wind speeds,
' pressures and member loads. Setters of V, S1, S3 and Terrain rerun Validate, and the constructor
' builds the UI entries and tooltips before applying Defaults. Calc_Wind_Press walks FEA.RisElems
' and gets S2 from Calc_S2, which picks a structure class from stack height through
' Calc_StrucClass and reads the height, terrain and class table in Lookup_S2. Conversion fills the
' inputs from a BS 6399 object, and Calc_Shape_Fac picks a cylinder force coefficient from the
' same speed chain. Lengths arrive in feet and are multiplied by 0.304801 so the work is done in
' metres.
Imports devDept.Eyeshot.Entities
Imports MathNet.Numerics.LinearAlgebra
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Html

<Serializable>
Public Class ClsWind_BSCP3
    Inherits WindBase
    Implements IStackWindStandard

#Region "Properties"

    ''' <summary>
    ''' Basic wind speed in mph; V_m_per_s converts it before any formula uses it.
    ''' </summary>
    Private _V As Double
    Private _S1 As Double
    Private _S3 As Double
    ''' <summary>
    ''' Terrain category is held as text "1" to "4" to match the dropdown; Lookup_S2 uses it as the
    ''' first table index, so it must convert to an integer from 1 to 4.
    ''' </summary>
    Private _Terrain As String
    ''' <summary>
    ''' The TT_ fields hold tooltip text built in the constructor and handed to the UI entries.
    ''' </summary>
    Private TT_S1 As String
    Private TT_S3 As String
    Private TT_Text As String
    Private TT_BS4076 As String

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, VUI, S1UI, S3UI, TerrainUI, Use_BS4076}
        End Get
    End Property


    'TITLE
    Public Property Title As String
    Public Property TitleUI As UIEntry
    ''' <summary>
    ''' Speed multiplier set on each Calc_Wind_Press call: it takes the vortex Along_Factor when the
    ''' vortex code is BS 4076 and is 1 otherwise.
    ''' </summary>
    Public Property Fac_BS4076 As Double


    '''''V
    Public Property V As Double
        Get
            Return _V
        End Get
        Set(value As Double)
            _V = value
            ' Validate runs on every assignment, so the error list always reflects the latest
            ' value.
            Validate()
        End Set
    End Property
    Public Property VUI As UIEntry
    ''' <summary>
    ''' Converts V from mph to m/s; Calc_Vs, Calc_Shape_Fac and Calc_Wind_Press all start from this
    ''' value.
    ''' </summary>
    Private ReadOnly Property V_m_per_s As Double
        Get
            Return V * PublicUnits.Unit.Velocity.Mph_mPers.Metric_Per_English
        End Get
    End Property

    '''''S1
    Public Property S1 As Double
        Get
            Return _S1
        End Get
        Set(value As Double)
            _S1 = value
            Validate()
        End Set
    End Property
    Public Property S1UI As UIEntry

    '''''S3
    Public Property S3 As Double
        Get
            Return _S3
        End Get
        Set(value As Double)
            _S3 = value
            Validate()
        End Set
    End Property
    Public Property S3UI As UIEntry

    '''''Terrain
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
    ''' Item source for TerrainUI, bound by name; a new list is built on every read.
    ''' </summary>
    Public ReadOnly Property TerrainList As List(Of String)
        Get
            Return New List(Of String) From {"1", "2", "3", "4"}
        End Get
    End Property
    Public Property TerrainUI As UIDropDown

    ''' <summary>
    ''' Read as a plain Boolean in the If tests below. When it is on, it changes the structure class
    ''' rule, adds the S2 interpolation term, fixes the shape factor at 0.6 and adds two report
    ''' columns.
    ''' </summary>
    Public Property Use_BS4076 As Units.Boolean

#End Region

#Region "Methods"

    Public Overrides Sub Validate()
        ' Errors are cleared first so that a value corrected since the last call leaves no stale
        ' message; in lift analysis the method stops here with the list empty.
        Me.ClearErrorsAll()
        If GlobalVars.IsLiftAnalysis Then Exit Sub
        ' V must be above zero, while S1 and S3 are compared against 1, the value the tooltips
        ' give as normal.
        Me.ValueMeets("V", V, ">", 0.0, PublicUnits.Unit.Velocity.Mph_mPers, Header, "", True, False, 0.01)
        Me.ValueMeets("S1", S1, "=", 1, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
        Me.ValueMeets("S3", S3, "=", 1, PublicUnits.Unit.None.Places3, Header, "", True, True, 0.01)
    End Sub

    Public Overrides ReadOnly Property Basis() As ClsWindConversion
        Get
            ' The 3 and 50 match the 3 second gust and 50 year return stated for V. The speed is
            ' in mph, as every reader of the basis takes it.
            Return New ClsWindConversion("BS CP 3 Ch V Pt II", V, 3, 50, True)
        End Get
    End Property

    Private Function VortexBS() As Vortex_BS4076
        Return Codes.DictionaryVortex("Code_Vortex_BS4076")
    End Function

    ''' <summary>
    ''' The parameter names shadow the backing fields, so each right-hand side is the argument and
    ''' each assignment goes through a setter and its Validate. The Integer terrain is stored in its
    ''' string form.
    ''' </summary>
    Public Sub SetAll(_V As Double, _S1 As Double, _S3 As Double, _Terrain As Integer)
        V = _V
        S1 = _S1
        S3 = _S3
        Terrain = _Terrain
    End Sub

    Public Sub New()
        'TITLE
        Title = "Standard: BS CP 3 CH V"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title,
                    "British BS CP 3 Ch V Part 2 : 1972 'Wind Loads'", NameOf(TitleUI)) With {.Description = Title}

        'V
        VUI = New UIEntry(Me, NameOf(V), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Velocity.Mph_mPers, "V",
                    "Basic Wind Speed based upon 50 year return & 3 second gust {Para 5.2}", NameOf(VUI)) With {
                    .Description = "Basic Wind Speed"}

        'S1
        TT_S1 = MultiLine({
            "Topography factor taking into consideration topographic features such as hills,",
            "valleys, cliffs, escarpments or ridges, which can significantly affect the wind",
            "speed in their vicinity.  Where the average slope of the ground does not exceed",
            "0.05 within a kilometer radius of the site, the terrain may be taken as level ",
            "and the topography factor S1 should be taken as 1.0.  {Par 5.4}"
              })
        S1UI = New UIEntry(Me, NameOf(S1), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "S1", TT_S1, NameOf(S1UI)) With {
                    .Description = "Topography Factor  {Para 5.4}"}

        'S3
        TT_S3 = MultiLine({
            "The S3 factor is based upon statistical concepts, given in Appendix C, which",
            "take account of the degree of security required and the period of time in years",
            "during which there will be exposure to wind.  Whatever wind speed is adopted for",
            "design purposes, there is always a probability, however small, that it may be",
            "exceeded in a storm of exceptional violence; the greater the period of years over",
            "of years over which there will be exposure to the wind, the greater is this",
            "probability.  Fig 2 shows values of S3 equivalent to a period of exposure of 50 yrs",
            "plotted against this period of years.  Normally wind loads on completed structures",
            "should be calculated at S3 = 1 with the following exceptions:  1) Temporary structures",
            "2) Structures where a shorter period of exposure to wind may be expected, 3) Structures",
            "where a longer period of exposure to wind may be required, 4) structures where the",
            "greater than normal safety is required."
              })
        S3UI = New UIEntry(Me, NameOf(S3), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "S3", TT_S3, NameOf(S3UI)) With {
                    .Description = "Factor based upon Statistical Concepts {Para 5.6}"}

        'TERRAIN
        TT_Text = MultiLine({
            "Ground roughness, building size and height above ground Factor S2:",
            "1 = Open country with no obstructions",
            "2 = Open country with scattered windbreaks",
            "3 = Country with many windbreaks",
            "4 = Surface with large and frequent obstructions"})
        ' Binds to Terrain by name and draws its choices from TerrainList.
        TerrainUI = New UIDropDown(Me, NameOf(Terrain), NameOf(Terrain), TT_Text, NameOf(TerrainUI)) With {
                    .Description = "Ground Roughness as defined in Para 5.5.1",
                    .BindItemSource = NameOf(TerrainList)}


        Me.TT_BS4076 = MultiLine({
            "BS 4076 'Steel Chimneys' provides specific guidance as it relates to the ",
            "application of wind loads to a chimney. ",
            "Force Coefficient = 0.6 for cylinder with no ribs",
            "S3 factor whall not be taken as less than 1.0",
            "",
            "S2:  > 80 m S2 shall be taken from the Class C column",
            "",
            "     Between 10 m and 80 m, the Class C factor shall be increased by the",
            "     Difference between class B and C at the appropriate level, multiplied",
            "     by 80 minus the chimney height and divided by 70.  For exmample:",
            "           Add (BH - CH)*(80-h) / 70  ",
            "           BH = Class B Factor, CH = Class C Factor, h = Chimney Height",
            "     For chimneys less than 10 m high, values of Class B column shall be used"
        })
        ' This Units.Boolean is owned by this instance, which is why Clone copies only its Value
        ' into the copy's own object.
        Use_BS4076 = New Units.Boolean(Me, NameOf(Use_BS4076),
                                         "Apply the criteria from BS 4076 Para 4.1",
                                         Me.TT_BS4076, NameOf(Use_BS4076))

        'DEFAULTS
        Me.Defaults()
        Code_Wind = "Code_Wind_BSCP3"
        Header = "Wind BS CP3"
    End Sub


    Private Sub Defaults()
        ' The starting speed comes from the text "30" passed through the velocity unit's form
        ' parsing, so the stored value depends on that conversion.
        V = PublicUnits.Unit.Velocity.Mph_mPers.GetValFromForm("30", "METRIC", False)
        S1 = 1
        S3 = 1
        ' The Integer 1 is stored as "1".
        Terrain = 1
        Me.Use_BS4076.Value = True
    End Sub

    Public Function Clone() As ClsWind_BSCP3
        ' The new instance runs the full constructor, so its UI entries are bound to X; only
        ' values are copied across, and CloneBase then handles the base-class state.
        Dim X As New ClsWind_BSCP3
        X.V = Me.V
        X.S1 = Me.S1
        X.S3 = Me.S3
        X.Terrain = Me.Terrain
        X.Use_BS4076.Value = Me.Use_BS4076.Value
        Me.CloneBase(X.With())
        Return X.With()
    End Function

    Public Sub Conversion(ByVal OrigWindCode As String, ByVal _FEA As ClsRisFEA, Units As String, Optional ByVal _Output As ClsOutput_Collection = Nothing)
        Dim Output As New ClsOutput_Collection
        FEA = _FEA
        Dim Elev As Double, S2 As Double, Vs As Double

        Dim Wind_BSCP3_Code As String = "Code_Wind_BSCP3"
        Output.AddHdr(0, "Wind Conversion to BS CP3 Ch V Pt II",
            $"Wind Conversion from {OrigWindCode.Replace("Code_Wind_", "")} to {Wind_BSCP3_Code.Replace("Code_Wind_", "")}",
            $"A Code is being utilized in this analysis which is based upon {Wind_BSCP3_Code.Replace("Code_Wind_", "")}",
            "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Output.AddBlank()

        ' Only a BS 6399 source is handled. Any other OrigWindCode leaves all inputs unchanged,
        ' and the report holds just the header and blank lines.
        Select Case OrigWindCode
            Case Is = "Code_Wind_BS6399"
                Dim BS6399 As ClsWind_BS6399 = Codes.Wind_BS6399
                ' Re-expresses the BS 6399 speed on this code's Basis (3 second gust, 50 year
                ' return).
                V = Me.Basis.Vortex_Convert_Wind_Speed(BS6399.Basis, Me.Basis, "ENGLISH", "METRIC", Output, 0, "Vortex Shedding Wind Conversion")
                ' Terrain "A" maps to category 1, and every other BS 6399 terrain value maps to
                ' category 3.
                If BS6399.Terrain = "A" Then
                    Terrain = 1
                    Output.Add("Terrain", "BS 6399 'Site in Country' assumed equivalent to BS CP3 Terrain 1", Terrain, "NONE", PublicUnits.Unit.None.Places0)
                Else
                    Terrain = 3
                    Output.Add("Terrain", "BS 6399 'Site in Town' assumed equivalent to BS CP3 Terrain 3", Terrain, "NONE", PublicUnits.Unit.None.Places0)
                End If

                S1 = BS6399.Calc_Sa()
                Output.Add("S1", "Assumed to be equal to BS 6399 value for Sa", S1, "NONE", PublicUnits.Unit.None.Places3)

                ' Terrain is set before this point so that Lookup_S2 indexes with the converted
                ' category. Elev, S2 and Vs are kept only for the report lines.
                Elev = H()
                ' The literal 0 fills the ByRef Add_BS4076 slot, so the additive term is
                ' discarded.
                S2 = Calc_S2(Elev, 0, Output)
                S3 = BS6399.Sp
                Output.Add("S3", "Assumed to be equal to BS 6399 value for Sp", S3, "NONE", PublicUnits.Unit.None.Places3)

                ' S1 and S3 are already set, so the reported speed uses all of the converted
                ' factors.
                Vs = Calc_Vs(H(), Units, Output)

                BS6399 = Nothing

        End Select

        Output.AddBlank()
        ' The local report is merged into the caller's collection only when one is passed.
        If _Output IsNot Nothing Then _Output.Add(Output)

    End Sub

    ''' <summary>
    ''' Keys are grouped under the "BSCP3." prefix. Each LineIO call gets the key, the value and a
    ''' default as its last argument: 30, 1, 1, "1" and True.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix &= "BSCP3."
        ValretroFileIO.LineIO(prefix & "V", V, 30)
        ValretroFileIO.LineIO(prefix & "S1", S1, 1)
        ValretroFileIO.LineIO(prefix & "S3", S3, 1)
        ValretroFileIO.LineIO(prefix & "Terrain", Terrain, "1")
        Me.Use_BS4076.All.LineIO(prefix & "USE_BS4076", True)
    End Sub

#End Region

#Region "Supporting Methods"


    ''' <summary>
    ''' Stack height converted from feet to metres. Calc_StrucClass and Calc_S2 call this several
    ''' times in one pass.
    ''' </summary>
    Private Function H() As Double
        Return StackHt() * 0.304801
    End Function
    ''' <summary>
    ''' Stack height plus the reference base distance, both converted from feet.
    ''' </summary>
    Private Function H_adj() As Double 'with base increase
        Return H() + GlobalVars.RefElevs.Base_Dist * 0.304801
    End Function

    Private Function Calc_StrucClass(Optional Output As ClsOutput_Collection = Nothing) As Integer
        ' With BS 4076 on, a height of 80 m or more gives class C, a height between 10 and 80 m
        ' also gives class C (with the additive term applied in Calc_S2), and 10 m or less gives
        ' class B. A 45 m stack therefore gets 3. Class A (1) is never returned.
        If Use_BS4076 Then
            If H() >= 80 Then
                Output?.AddLine("BS 4076 Para 4.1(b) --> Since Stack Height >= 80 m (262.5 ft), use class C", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return 3
            ElseIf H() > 10 And H() < 80 Then
                Output?.AddLine("BS 4076 Para 4.1(b) --> Since Stack Ht > 10 m (32.8 ft) And < 80 m (262.5 ft)", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Output?.AddLine("                        Increase S2 for Class C by the term (S2b-S2c)*(80-h)/70", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Output?.AddLine("                        S2b = S2 for Class B, S2c = S2 for Class C, ", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Output?.AddLine("                        And H Is Stack Ht in Meters", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return 3
            Else
                Output?.AddLine("BS 4076 Para 4.1(b) --> Since Stack Height <= 10 m (32.8 ft) then Class B", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return 2
            End If
        Else
            ' Without BS 4076, the split is at 50 m: a 45 m stack gets class B (2) and a 60 m
            ' stack gets class C (3).
            If H() > 50 Then
                Output?.AddLine("Per Para 5.5.2, since h > 50 m the structure is Class C", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return 3 'Class C
            Else
                Output?.AddLine("Per Para 5.5.2, since h <= 50 m the structure is Class B", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return 2 'Class B
            End If
        End If

    End Function

    ''' <summary>
    ''' Elev chooses the table row, while the stack height H() chooses the branch. Add_BS4076
    ''' returns the interpolation term, or 0 outside the 10 to 80 m band.
    ''' </summary>
    Private Function Calc_S2(Elev As Double, ByRef Add_BS4076 As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Called without Output, so the class explanation lines never reach the report from here.
        Dim StrucClass As Integer = Calc_StrucClass()
        Dim S2 As Double
        If Use_BS4076 Then
            If H() >= 80 Then
                S2 = CDbl(Lookup_S2(Elev, StrucClass))
                Add_BS4076 = 0
            ElseIf H() > 10 And H() < 80 Then
                Dim B As Double = Lookup_S2(Elev, 2)
                ' Declared Single to match the return type of Lookup_S2.
                Dim C As Single = Lookup_S2(Elev, 3)
                ' Near 10 m the term approaches B - C, so S2 is close to class B; at 80 m it is 0,
                ' so S2 equals class C, which keeps S2 continuous with the outer branches.
                ' Example: terrain 1, Elev 20 m, H 45 m gives B = 1.01 and C = 0.96, so the term
                ' is 0.05 * 35 / 70 = 0.025 and S2 = 0.985.
                Add_BS4076 = (B - C) * (80 - H()) / 70
                S2 = C + Add_BS4076
            Else
                S2 = CDbl(Lookup_S2(Elev, StrucClass))
                Add_BS4076 = 0
            End If
        Else
            S2 = CDbl(Lookup_S2(Elev, StrucClass))
            Add_BS4076 = 0
        End If
        Output?.Add("S2", "Ground Roughness Factor per BS CP 3 Table 3", S2, "NONE", PublicUnits.Unit.None.Places3)
        Return S2
    End Function

    ''' <summary>
    ''' Design speed in m/s at a height in metres. S2 comes from Calc_S2 with no report, and the
    ''' value is echoed in the requested Units.
    ''' </summary>
    Public Function Calc_Vs(Elev As Double, Optional Units As String = "METRIC", Optional Output As ClsOutput_Collection = Nothing) As Double
        'ELEV and H Are In meters!
        Dim Add As Double = 0
        Dim S2 As Double = Calc_S2(Elev, Add)
        ' Product of the four factors. Unlike the per-element speed in Calc_Wind_Press, no
        ' Fac_BS4076 term enters here.
        Dim _Vs As Double = V_m_per_s * S1 * S2 * S3
        Output?.Add("Vs", "Design Wind Velocity:  V * S1 * S2 * S3 ", _Vs, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers, Units)
        Return _Vs
    End Function

    ''' <summary>
    ''' Rebuilds the whole table on every call and returns S2 for the current Terrain, the given
    ''' class and height.
    ''' </summary>
    Private Function Lookup_S2(ByRef Elev As Single, ByRef StrucClass As Short) As Single
        ' E holds the 16 table heights in metres. Ter stores values by terrain 1-4, class 1-3 (A
        ' to C) and height index 1-16; index 0 of each dimension is not used.
        Dim E(16) As Single
        Dim Ter(4, 3, 16) As Single

        '16 Elevations
        E(1) = 3
        Ter(1, 1, 1) = 0.83 'A
        Ter(1, 2, 1) = 0.78 'B
        Ter(1, 3, 1) = 0.73 'C
        Ter(2, 1, 1) = 0.72
        Ter(2, 2, 1) = 0.67
        Ter(2, 3, 1) = 0.63
        Ter(3, 1, 1) = 0.64
        Ter(3, 2, 1) = 0.6
        Ter(3, 3, 1) = 0.55
        Ter(4, 1, 1) = 0.56
        Ter(4, 2, 1) = 0.52
        Ter(4, 3, 1) = 0.47

        E(2) = 5
        Ter(1, 1, 2) = 0.88
        Ter(1, 2, 2) = 0.83
        Ter(1, 3, 2) = 0.78
        Ter(2, 1, 2) = 0.79
        Ter(2, 2, 2) = 0.74
        Ter(2, 3, 2) = 0.7
        Ter(3, 1, 2) = 0.7
        Ter(3, 2, 2) = 0.65
        Ter(3, 3, 2) = 0.6
        Ter(4, 1, 2) = 0.6
        Ter(4, 2, 2) = 0.55
        Ter(4, 3, 2) = 0.5
        E(3) = 10
        Ter(1, 1, 3) = 1
        Ter(1, 2, 3) = 0.95
        Ter(1, 3, 3) = 0.9
        Ter(2, 1, 3) = 0.93
        Ter(2, 2, 3) = 0.88
        Ter(2, 3, 3) = 0.83
        Ter(3, 1, 3) = 0.78
        Ter(3, 2, 3) = 0.74
        Ter(3, 3, 3) = 0.69
        Ter(4, 1, 3) = 0.67
        Ter(4, 2, 3) = 0.62
        Ter(4, 3, 3) = 0.58
        E(4) = 15
        Ter(1, 1, 4) = 1.03
        Ter(1, 2, 4) = 0.99
        Ter(1, 3, 4) = 0.94
        Ter(2, 1, 4) = 1
        Ter(2, 2, 4) = 0.95
        Ter(2, 3, 4) = 0.91
        Ter(3, 1, 4) = 0.88
        Ter(3, 2, 4) = 0.83
        Ter(3, 3, 4) = 0.78
        Ter(4, 1, 4) = 0.74
        Ter(4, 2, 4) = 0.69
        Ter(4, 3, 4) = 0.64
        E(5) = 20
        Ter(1, 1, 5) = 1.06
        Ter(1, 2, 5) = 1.01
        Ter(1, 3, 5) = 0.96
        Ter(2, 1, 5) = 1.03
        Ter(2, 2, 5) = 0.98
        Ter(2, 3, 5) = 0.94
        Ter(3, 1, 5) = 0.95
        Ter(3, 2, 5) = 0.9
        Ter(3, 3, 5) = 0.85
        Ter(4, 1, 5) = 0.79
        Ter(4, 2, 5) = 0.75
        Ter(4, 3, 5) = 0.7
        E(6) = 30
        Ter(1, 1, 6) = 1.09
        Ter(1, 2, 6) = 1.05
        Ter(1, 3, 6) = 1
        Ter(2, 1, 6) = 1.07
        Ter(2, 2, 6) = 1.03
        Ter(2, 3, 6) = 0.98
        Ter(3, 1, 6) = 1.01
        Ter(3, 2, 6) = 0.97
        Ter(3, 3, 6) = 0.92
        Ter(4, 1, 6) = 0.9
        Ter(4, 2, 6) = 0.85
        Ter(4, 3, 6) = 0.79
        E(7) = 40
        Ter(1, 1, 7) = 1.12
        Ter(1, 2, 7) = 1.08
        Ter(1, 3, 7) = 1.03
        Ter(2, 1, 7) = 1.1
        Ter(2, 2, 7) = 1.06
        Ter(2, 3, 7) = 1.01
        Ter(3, 1, 7) = 1.05
        Ter(3, 2, 7) = 1.01
        Ter(3, 3, 7) = 0.96
        Ter(4, 1, 7) = 0.97
        Ter(4, 2, 7) = 0.93
        Ter(4, 3, 7) = 0.89
        E(8) = 50
        Ter(1, 1, 8) = 1.14
        Ter(1, 2, 8) = 1.1
        Ter(1, 3, 8) = 1.06
        Ter(2, 1, 8) = 1.12
        Ter(2, 2, 8) = 1.08
        Ter(2, 3, 8) = 1.04
        Ter(3, 1, 8) = 1.08
        Ter(3, 2, 8) = 1.04
        Ter(3, 3, 8) = 1
        Ter(4, 1, 8) = 1.02
        Ter(4, 2, 8) = 0.98
        Ter(4, 3, 8) = 0.94
        E(9) = 60
        Ter(1, 1, 9) = 1.15
        Ter(1, 2, 9) = 1.12
        Ter(1, 3, 9) = 1.08
        Ter(2, 1, 9) = 1.14
        Ter(2, 2, 9) = 1.1
        Ter(2, 3, 9) = 1.06
        Ter(3, 1, 9) = 1.1
        Ter(3, 2, 9) = 1.06
        Ter(3, 3, 9) = 1.02
        Ter(4, 1, 9) = 1.05
        Ter(4, 2, 9) = 1.02
        Ter(4, 3, 9) = 0.98
        E(10) = 80
        Ter(1, 1, 10) = 1.18
        Ter(1, 2, 10) = 1.15
        Ter(1, 3, 10) = 1.11
        Ter(2, 1, 10) = 1.17
        Ter(2, 2, 10) = 1.13
        Ter(2, 3, 10) = 1.09
        Ter(3, 1, 10) = 1.13
        Ter(3, 2, 10) = 1.1
        Ter(3, 3, 10) = 1.06
        Ter(4, 1, 10) = 1.1
        Ter(4, 2, 10) = 1.07
        Ter(4, 3, 10) = 1.03
        E(11) = 100
        Ter(1, 1, 11) = 1.2
        Ter(1, 2, 11) = 1.17
        Ter(1, 3, 11) = 1.13
        Ter(2, 1, 11) = 1.19
        Ter(2, 2, 11) = 1.16
        Ter(2, 3, 11) = 1.12
        Ter(3, 1, 11) = 1.16
        Ter(3, 2, 11) = 1.12
        Ter(3, 3, 11) = 1.09
        Ter(4, 1, 11) = 1.13
        Ter(4, 2, 11) = 1.1
        Ter(4, 3, 11) = 1.07
        E(12) = 120
        Ter(1, 1, 12) = 1.22
        Ter(1, 2, 12) = 1.19
        Ter(1, 3, 12) = 1.15
        Ter(2, 1, 12) = 1.21
        Ter(2, 2, 12) = 1.18
        Ter(2, 3, 12) = 1.14
        Ter(3, 1, 12) = 1.18
        Ter(3, 2, 12) = 1.15
        Ter(3, 3, 12) = 1.11
        Ter(4, 1, 12) = 1.15
        Ter(4, 2, 12) = 1.13
        Ter(4, 3, 12) = 1.1
        E(13) = 140
        Ter(1, 1, 13) = 1.24
        Ter(1, 2, 13) = 1.2
        Ter(1, 3, 13) = 1.17
        Ter(2, 1, 13) = 1.22
        Ter(2, 2, 13) = 1.19
        Ter(2, 3, 13) = 1.16
        Ter(3, 1, 13) = 1.2
        Ter(3, 2, 13) = 1.17
        Ter(3, 3, 13) = 1.13
        Ter(4, 1, 13) = 1.17
        Ter(4, 2, 13) = 1.15
        Ter(4, 3, 13) = 1.12
        E(14) = 160
        Ter(1, 1, 14) = 1.25
        Ter(1, 2, 14) = 1.22
        Ter(1, 3, 14) = 1.19
        Ter(2, 1, 14) = 1.24
        Ter(2, 2, 14) = 1.21
        Ter(2, 3, 14) = 1.18
        Ter(3, 1, 14) = 1.21
        Ter(3, 2, 14) = 1.18
        Ter(3, 3, 14) = 1.15
        Ter(4, 1, 14) = 1.19
        Ter(4, 2, 14) = 1.17
        Ter(4, 3, 14) = 1.14
        E(15) = 180
        Ter(1, 1, 15) = 1.26
        Ter(1, 2, 15) = 1.23
        Ter(1, 3, 15) = 1.2
        Ter(2, 1, 15) = 1.25
        Ter(2, 2, 15) = 1.22
        Ter(2, 3, 15) = 1.19
        Ter(3, 1, 15) = 1.23
        Ter(3, 2, 15) = 1.2
        Ter(3, 3, 15) = 1.17
        Ter(4, 1, 15) = 1.2
        Ter(4, 2, 15) = 1.19
        Ter(4, 3, 15) = 1.16
        E(16) = 200
        Ter(1, 1, 16) = 1.27
        Ter(1, 2, 16) = 1.24
        Ter(1, 3, 16) = 1.21
        Ter(2, 1, 16) = 1.26
        Ter(2, 2, 16) = 1.24
        Ter(2, 3, 16) = 1.21
        Ter(3, 1, 16) = 1.24
        Ter(3, 2, 16) = 1.21
        Ter(3, 3, 16) = 1.18
        Ter(4, 1, 16) = 1.22
        Ter(4, 2, 16) = 1.21
        Ter(4, 3, 16) = 1.18

        ' Below 3 m the value is clamped to the first row, and at 200 m or more it is clamped to
        ' the last row.
        If Elev < E(1) Then
            Lookup_S2 = Ter(Terrain, StrucClass, 1)
        ElseIf Elev >= E(16) Then
            Lookup_S2 = Ter(Terrain, StrucClass, 16)
        Else
            ' Finds the bracketing pair of heights. Example: 25 m lies between row 5 (20 m) and
            ' row 6 (30 m), so with terrain 1 and class B the result falls between 1.01 and 1.05.
            For i As Short = 1 To 15
                If Elev >= E(i) And Elev < E(i + 1) Then
                    Lookup_S2 = Interpolate_LinLin(E(i), Elev, E(i + 1), Ter(Terrain, StrucClass, i), Ter(Terrain, StrucClass, i + 1), True)
                    Exit Function
                End If
            Next i
            ' Reached only when Elev fits no bracket, for example NaN, and yields 0.
            Lookup_S2 = Nothing
        End If

    End Function

    ''' <summary>
    ''' Converts the diameter and wind height from feet to metres; OverallHt_ft is not used.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        Return Calc_Shape_Fac(WindElev_ft * 0.304801, OD_ft * 0.304801)
    End Function

    Private Function Calc_Shape_Fac(Elev_m As Double, OD_m As Double) As Parameter
        'Approach to shape is based upon "Shape Effects and Wind Forces for Chimneys", Engrs Digest, April, 1955
        Dim FcStr = Subscript("C", "f")
        Dim ReStr = Subscript("R", "e")
        ' With BS 4076 on, the coefficient is a fixed 0.6 whatever the diameter or speed.
        If Me.Use_BS4076 Then
            Return New Parameter(FcStr, "Shape Factor on Cylinder [BS4076 Para 4.1(a)]", 0.6, PublicUnits.Unit.None.Places3, "ENGLISH")
        Else
            Dim VzS1S3 = V_m_per_s * S1
            ' The same speed chain as Calc_Vs, with S2 taken at the wind elevation and no report.
            Dim _Vs As Double = VzS1S3 * Calc_S2(Elev_m, 0) * S3
            ' Holds diameter (m) times speed (m/s). Below 6 the coefficient is 1.2, from 6 to 12
            ' it is 0.6, from 12 to 33 it is 0.7, and at 33 or more it is 0.8. Example: 0.5 m at
            ' 30 m/s gives 15, hence 0.7; 0.15 m at 30 m/s gives 4.5, hence 1.2.
            Dim Re As Double = OD_m * _Vs
            If Re < 6.0 Then 'E+05
                Return New Parameter(FcStr, $"Shape Factor on Cylinder: Sub-critical Flow {ReStr}<4.1E05 [Table 18]", 1.2, PublicUnits.Unit.None.Places3, "ENGLISH")
            ElseIf Re >= 33.0 Then 'E+05
                Return New Parameter(FcStr, $"Shape Factor on Cylinder: Super-critical Flow {ReStr}≥22.6E05 [Table 18]", 0.8, PublicUnits.Unit.None.Places3, "ENGLISH")
            ElseIf Re < 33.0 And Re >= 12.0 Then
                Return New Parameter(FcStr, "Shape Factor on Cylinder: Super-critical Flow [Table 18]", 0.7, PublicUnits.Unit.None.Places3, "ENGLISH")
            Else
                Return New Parameter(FcStr, "Shape Factor on Cylinder Flow [Table 18]", 0.6, PublicUnits.Unit.None.Places3, "ENGLISH")
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps 1, 2 and 3 to A, B and C; any other value also gives C.
    ''' </summary>
    Public Function StrucClass_Ltr(StrucClass As String) As String
        Select Case StrucClass
            Case Is = 1
                Return "A"
            Case Is = 2
                Return "B"
            Case Is = 3
                Return "C"
            Case Else
                Return "C"
        End Select
    End Function

#End Region

#Region "Calculate Applied Wind Pressures"

    ''' <summary>
    ''' Builds the full wind report for the current riser and FEA model and, as a side effect,
    ''' refills WindLoads and WindPress. Fac_BS4076 is settled first because every element's speed
    ''' is scaled by it.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser,
                                    _FEA As ClsRisFEA,
                                    Lined As Boolean,
                                    Dummy As Boolean,
                                    _DynMode As ClsDynMode) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Riser = _Riser
        FEA = _FEA
        DynMode = _DynMode
        ' When BS 4076 vortex checks are selected, the vortex report for the lowest-frequency mode
        ' is added first, and its along-wind factor then becomes Fac_BS4076.
        If Codes.Code_Vortex = "Code_Vortex_BS4076" Then
            Output.Add(VortexBS.Vortex(FEA, FEA.DynModes.MinFreqMode, Codes.Wind_BSCP3))
            Fac_BS4076 = VortexBS.Along_Factor
        Else
            Fac_BS4076 = 1
        End If
        ' Both collections are emptied so that a repeated call does not append to the loads from
        ' an earlier run.
        WindLoads.Clear()
        WindPress.Clear()
        Dim Title As String = "Wind Load Calculations"
        Dim SubTitle As String = "per BS CP 3: Chapter V Part II 1972"
        Output.AddHdr(0, "Wind Loads per BS CP3 Ch V Pt II", Title, SubTitle, "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Output.AddBlank()
        Output.Add(InputEcho)
        Output.AddBlank()

        ' Reported even when it is 1, so the table notes for Vs can always refer to it.
        Output.Add("Fac_BS4076", "Wind Speed Factor determined from BS 4076 Appendix B3.1", Fac_BS4076, "NONE", PublicUnits.Unit.None.Places3)
        Output.AddBlank()

        Dim Forces As New List(Of Double)
        Dim ElevationC2ft As New List(Of Object)
        Dim S2 As New List(Of Object)
        Dim Vs_ms As New List(Of Object)
        Dim WindPress_nsm As New List(Of Object)
        Dim WindArea_m2 As New List(Of Object)
        Dim WindLoads_Nm As New List(Of Object)

        Dim S2_ClassC As New List(Of Object)
        Dim S2_Add As New List(Of Object)

        For i As Integer = 0 To FEA.RisElems.Count - 1
            Dim RisElem As ClsRisElem = FEA.RisElems(i)

            ' Top (E2) and bottom (E1) elevations of the element, in metres and including the base
            ' distance; their difference is the element length used for the total force.
            Dim E2_Par As Double = (RisElem.Elevation + GlobalVars.RefElevs.Base_Dist) * 0.304801
            Dim E1_Par As Double = (FEA.RisElems.ElBot(RisElem) + GlobalVars.RefElevs.Base_Dist) * 0.304801
            Dim H_Par As Double = E2_Par - E1_Par
            ' Stores the raw elevation in feet without the base offset; the table converts it for
            ' display.
            ElevationC2ft.Add(RisElem.Elevation)

            Dim AddBS4076 As Double
            ' S2 is taken at the element top, so the whole element gets the factor of its highest
            ' point.
            Dim S2_Par As Double = Calc_S2(E2_Par, AddBS4076)
            Dim ClassC As Short = 3
            ' A class C lookup kept only for the report column; it is declared Short to match the
            ' ByRef Short parameter.
            Dim S2_Class_C As Double = Lookup_S2(E2_Par, ClassC)
            S2_ClassC.Add(S2_Class_C)
            S2_Add.Add(AddBS4076)
            S2.Add(S2_Par)

            ' Example: V_m_per_s = 40 with S1 = S3 = 1, S2 = 0.985 and Fac_BS4076 = 1 gives 39.4
            ' m/s.
            Dim _Vs As Double = V_m_per_s * S1 * S2_Par * S3 * Fac_BS4076
            Vs_ms.Add(_Vs)

            ' Dynamic pressure in N/m²: 40 m/s gives 0.613 * 1600 = 980.8 N/m², reported as 0.981
            ' kN/m².
            Dim q As Double = 0.613 * _Vs ^ 2
            WindPress_nsm.Add(q / 1000) 'N/sm --> kN/sm
            WindPress.Add(q / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric) 'N/sm --> psf

            ' Only a single feet-to-metres factor is applied. With WindLoad labelled N/m below,
            ' this value acts as projected area per metre of element.
            Dim AreaWind As Double = RisElem.WindAreas.Total * 0.304801 '^2
            WindArea_m2.Add(AreaWind)

            Dim WindLoad As Double = q * AreaWind 'N/m
            WindLoads_Nm.Add(WindLoad)
            ' Relies on FEA.Members(i) being the member that matches RisElems(i).
            WindLoads.AddMembUni_N_per_m("WindLoads", FEA.Members(i).Num, WindLoad, "Wind")

            ' Example: 1000 N/m over a 3 m element gives 3000 N.
            Dim WindForce As Double = WindLoad * H_Par 'N
            Forces.Add(WindForce)
        Next

        ' Pads every column with a blank so that the total row lines up; only Forces gets a value,
        ' the sum of all element forces.
        ElevationC2ft.Add("")
        S2_ClassC.Add("")
        S2_Add.Add("")
        S2.Add("")
        Vs_ms.Add("")
        WindPress_nsm.Add("")
        WindArea_m2.Add("")
        WindLoads_Nm.Add("")
        Forces.Add(Forces.Sum())

        'DETAILED CALCULATIONS
        Dim OfficeTable As New ClsTableData(Me, 0, "", Nothing, "", True, True, True)

        ' The same feet list is shown twice, once converted to metric and once in English units.
        OfficeTable.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevationC2ft, "ENGLISH", "METRIC")
        OfficeTable.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, ElevationC2ft, "ENGLISH", "ENGLISH")
        ' The class C and additive columns appear only when BS 4076 is applied, matching the notes
        ' added below.
        If Me.Use_BS4076 Then
            OfficeTable.Cols.AddCol("S2", "Class C", PublicUnits.Unit.None.Places3, 2, 1, S2_ClassC)
            OfficeTable.Cols.AddCol("S2", "Add", PublicUnits.Unit.None.Places3, 2, 1, S2_Add)
        End If
        OfficeTable.Cols.AddCol("S2", "", PublicUnits.Unit.None.Places3, 2, 1, S2)
        OfficeTable.Cols.AddCol("Vs", "", PublicUnits.Unit.Velocity.Mph_mPers, 2, 1, Vs_ms, "METRIC", "METRIC")
        OfficeTable.Cols.AddCol("q", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, WindPress_nsm, "METRIC", "METRIC")
        OfficeTable.Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 2, 1, WindArea_m2, "METRIC", "METRIC")
        OfficeTable.Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, WindLoads_Nm, "METRIC", "METRIC")
        ' The force total is listed in both English and metric units, from the same newton values.
        OfficeTable.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, Forces, "METRIC", "ENGLISH")
        OfficeTable.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, Forces, "METRIC", "METRIC")

        If Me.Use_BS4076 Then
            OfficeTable.Notes.AddLine({"S2_ClassC = S2 for Class C at Elevation {per BS4076 Para 4.1(b)}"})
            OfficeTable.Notes.AddLine({"S2_Add    = Additional amount added to S2 {per BS4076 Para 4.1(b)}"})
            OfficeTable.Notes.AddLine({"S2        = S2_ClassC + S2_Add  {per BS 4076 Para 4.1 (b)}"})
            OfficeTable.Notes.AddLine({"Vs        = V * S1 * S2 * S3 * Fac_BS4076    {Para 4.3 with Adjustment per BS 4076 App B.3.1}"})
        Else
            OfficeTable.Notes.AddLine({"S2        = Ground Roughness, building size and height above ground factor   {Table 3}"})
            OfficeTable.Notes.AddLine({"Vs        = V * S1 * S2 * S3    {Para 4.3}"})
        End If
        OfficeTable.Notes.AddLine({"q         = 0.613 * Vs^2        {Para 4.3}"})
        Output.Add(OfficeTable.Output(Nothing, True))
        OfficeTable = Nothing
        Return Output
    End Function

#End Region

End Class
