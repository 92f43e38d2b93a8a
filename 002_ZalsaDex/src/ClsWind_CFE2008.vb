''' <summary>
''' Holds the inputs for one wind-load standard and turns them into per-element wind pressures and
''' uniform member loads for a stack. Every setter of Ft, Category and Group reruns Validate, and
''' the constructor builds all unit entries before Defaults assigns values. Calc_Wind_Press is the
''' entry point. It stores FEA, Riser and DynMode in inherited state, then picks a static or a
''' dynamic path from h/D and the period. It then fills WindLoads, WindPress and List_qz element by
''' element and builds a report table. The Calc_ helpers are category lookups and formulas that call
''' each other again rather than caching, so all of them depend on that stored state and on
''' Category.
''' </summary>
<Serializable> Public Class ClsWind_CFE2008
    Inherits WindBase
    Implements IStackWindStandard

    ''' <summary>
    ''' Tooltip texts built in the constructor and used only as the help text handed to the matching
    ''' UI entries.
    ''' </summary>
    Private TT_Ft, TT_Terrain, TT_Group, TT_hr As String

    Public Property Title As String
    Public Property TitleUI As UIEntry
    ''' <summary>
    ''' Read everywhere through Vr.mps. Validate requires it to be greater than zero.
    ''' </summary>
    Public Property Vr As Units.Velocity        'The "Regional Velocity" of the site where the structure is being built.

    ''' <summary>
    ''' Each assignment runs Validate, which reads Vr, Hr and Altitude. Setting Ft before those
    ''' objects exist would fail on a null reference, which is why the constructor creates them
    ''' before Defaults runs.
    ''' </summary>
    Public Property Ft() As Double
        Get
            Return _Ft
        End Get
        Set(ByVal value As Double)
            _Ft = value
            Validate()
        End Set
    End Property
    Private _Ft As Double
    Public Property FtUI As UIEntry
    ''' <summary>
    ''' Bound to CategoryUI by name through BindItemSource. The string items "1" to "4" are the same
    ''' keys the Calc_ lookups switch on.
    ''' </summary>
    Public Property List_Terrain As List(Of Object)

    ''' <summary>
    ''' Stored as a string. Every table lookup below treats any value other than "1", "2" or "3" as
    ''' the last category through Case Else.
    ''' </summary>
    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
            Validate()
        End Set
    End Property
    Private _Category As String
    Public Property CategoryUI As UIDropDown

    ''' <summary>
    ''' Read only by Basis in this class, where "A", "B" and anything else map to three different
    ''' numbers.
    ''' </summary>
    Public Property Group() As String
        Get
            Return _Group
        End Get
        Set(ByVal value As String)
            _Group = value
            Validate()
        End Set
    End Property
    Private _Group As String
    Public Property List_Group As List(Of Object)
    Public Property GroupUI As UIDropDown
    Public Property Hr As Units.Length
    Public Property Tamb As Units.Temperature
    Public Property Altitude As Units.Length
    Public Property AlwaysDyn As Units.Boolean


    ''' <summary>
    ''' Vr, Hr, Tamb, Altitude and AlwaysDyn are unit objects passed directly as entries. Title, Ft,
    ''' Category and Group go through their UI wrappers. A new array is built on every read.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, Vr, FtUI, CategoryUI, GroupUI, Hr, Tamb, Altitude, AlwaysDyn}
        End Get
    End Property

    ''' <summary>
    ''' Clears all errors first, so each run reports only the current state. The limits checked are
    ''' Vr above zero, Ft from 0.9 to 1.0, Hr from 0.0015 to 2.5 mm and altitude at most 3500 m,
    ''' which is also the top of the Calc_Omega table.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' Leaving here also skips RaisePropertyChangedAll, so in a lift analysis the errors are
        ' cleared and no change notification is sent.
        If GlobalVars.IsLiftAnalysis Then Exit Sub
        Vr.mps.ValueMeets(">", 0, Header, True, False, 0.01)
        ValueMeets("Ft", Ft, ">=", 0.9, PublicUnits.Unit.Velocity.Mph_Kph, Header, "", True, True, 0.01)
        ValueMeets("Ft", Ft, "<=", 1.0, PublicUnits.Unit.Velocity.Mph_Kph, Header, "", False, True, 0.01)
        Hr.Millimeters.ValueMeets(">=", 0.0015, "", True, True, 0.0001)
        Hr.Millimeters.ValueMeets("<=", 2.5, "", False, True, 0.01)
        Altitude.Meters.ValueMeets("<=", 3500, "", True, False, 0.01)
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    ''' <summary>
    ''' Builds every entry object before calling Defaults, because the property setters that
    ''' Defaults triggers run Validate against those objects.
    ''' </summary>
    Public Sub New()
        Title = "Standard: CFE 2008"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "Mexican CFE 2008", "TitleUI") With {.Description = Title}
        Vr = New Units.Velocity(Me, Html.Subscript("V", "r"), "Regional Velocity", "The regional burst speed corresponding to the site where the structure will be built.", PublicConst.Sign.Signed, "Vr") With {.SetDefaultMPH_MeterPerSec = True, .DisplayUnitSystemOverride = "METRIC"}

        TT_Ft = ValretroFunctions.MultiLine("Topography factor taking into consideration topographic features such as hills,",
        "valleys, cliffs, escarpments or ridges, which can significantly affect the wind",
        "speed in their vicinity.  Refer to para 4.2.4 for more details.",
        "For slopes and elongated hills refer to Para 4.2.4: ",
        "   Closed Valleys            :  0.9",
        "   Normal Flat Terrain       :  1.0",
        "   Mountains & Hills         : Ref Para 4.2.6 and 4.2.8")
        FtUI = New UIEntry(Me, "Ft", PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "Ft", TT_Ft, "FtUI") With {.Description = "Topograpy Factor {Para 4.2.4}"}

        List_Terrain = New List(Of Object) : List_Terrain.Add("1") : List_Terrain.Add("2") : List_Terrain.Add("3") : List_Terrain.Add("4")
        TT_Terrain = ValretroFunctions.MultiLine("Terrain Roughness Categories (Para 5.3.1):",
         "1 =  Open country with no obstructions (Costal, swamp, lake or grass or farm lands)",
         "2 =  Flat or unulating terrain with few obstructions (Crops or farm land)",
         "3 =  Terrain covered by many narrowly spaced obstructions (Suburban, urban or forest)",
         "4 =  Terrain with numerous obstructions (Large city center, industrial complex)")
        CategoryUI = New UIDropDown(Me, "Category", "Category", TT_Terrain, "CategoryUI") With {.Description = "Terrain Category as defined in Table 4.2.1", .BindItemSource = "List_Terrain"}


        List_Group = New List(Of Object) : List_Group.Add("A") : List_Group.Add("B") : List_Group.Add("C")
        TT_Group = ValretroFunctions.MultiLine("Group Classification of Structure (Para 4.1.3):",
     "A =  Structures with a high degree of safety.  Electric plants, nuclear, museums, temples ",
     "     stadiums, hydrocarbon distribution terminals, hospitals, chimneys & Elect Substations",
     "B =  Moderate degree of safety.  Industrial plants, electrical substations of less importance",
     "     than Group A, Warehouses, gas stations, restaurants, houses, apartment buildings",
     "     offices, hotels, fences whose height is > 2.5 m",
     "C =  Structures with low degree of safety.  Failure does not imply serious consequences, or cause",
     "     damage to Group A or B structures.  Temporary structures or elements with useful life of",
     "     less than 3 months.  Provisional warehouses, isolated walls or fences < 2.5 m in height")
        GroupUI = New UIDropDown(Me, "Group", "Group", TT_Group, "GroupUI") With {.Description = "Group classification of structure (Para 4.1.3)", .BindItemSource = "List_Group"}

        TT_hr = ValretroFunctions.MultiLine("Average height of surface roughness in mm (Ref CFE 2008 Table 4.3.22):",
        "Plastic and Glass:          0.0015 mm",
        "Steel Galvanized:           0.15 mm",
        "Steel Light:                2.5 mm",
        "Steel Heavy:                1.5 mm",
        "Concrete New & Smooth:      0.06 mm",
        "Concrete New & Rough:      1.00 mm",
        "Painted Metal:              0.003 to 0.03 mm")
        Hr = New Units.Length(Me, Html.Subscript("h", "r"), "Average height of surface roughness", TT_hr, PublicConst.Sign.UnSigned, "Hr")

        Tamb = New Units.Temperature(Me, "Tamb", "Ambient Temperature", "Enter the ambient temperature for this site, this is used to calculate the factor G per equation 4.2.10.", PublicConst.Sign.UnSigned, "Tamb")
        Altitude = New Units.Length(Me, "Alt", "Altitude above sea level", "Enter the altitude of the structure above sea level.  This is used to calculate the factor G per equation 4.2.10.  To be conservative you can enter a value of 0 if the altitude is unknown.", PublicConst.Sign.Signed, "Altitude") With {.SetDefaultFeetMeters = True, .DisplayUnitSystemOverride = "METRIC"}
        AlwaysDyn = New Units.Boolean(Me, "Dyn", "Always use the Dynamic Load Calculation", "CFE indicates that the structure is 'Type 1' if H/D<=5 AND the fundamental period of the structure is <= 1 sec.  If the structure is Type 1 then only a static analysis need be performed.  Since stacks/chimney's are often sensitive to wind and dynamic by nature, then this option is added so that the user can force the software to ALWAYS perform a dynamic analysis, even if the type 1 criteria is met.  If you want to ALWAYS use a dynamic analysis, check this box.  The default will be to follow the CFE criteria and leave this unchecked.", "AlwaysDyn")
        Defaults()                  'Go ahead and set the defaults have the form gets displayed and the object is called to the screen.
        ' Code_Wind and Header are assigned after Defaults, so the Validate calls made during
        ' Defaults see Header as it stood before this line.
        Code_Wind = "Code_Wind_CFE2008"
        Header = "Wind CFE 2008"
    End Sub

    ''' <summary>
    ''' Except for Hr, each value here equals the fallback that FileIO passes for the same key.
    ''' Setting Ft, Category and Group here runs Validate three times.
    ''' </summary>
    Private Sub Defaults()
        With Me
            .Vr.mps.Value = 170
            .Ft = 1.0
            .Category = "1"
            .Group = "A"
            .Altitude.Meters.Value = 0
            .Tamb.Celsius.Value = 20
            .AlwaysDyn.Value = True
            .Hr.Millimeters.Value = 0.15
        End With
    End Sub

    ''' <summary>
    ''' The new instance starts from Defaults, and each input is then overwritten from this one. The
    ''' clone keeps its own unit objects, which are owned by the clone, and only their values are
    ''' copied in. Ft, Group and Category go through the setters, so Validate runs again on the
    ''' clone. Inherited state is handed to CloneBase last.
    ''' </summary>
    Public Function Clone() As ClsWind_CFE2008
        Clone = New ClsWind_CFE2008
        With Clone
            .Vr.Value = Me.Vr.Value
            .Ft = Me.Ft
            .Group = Me.Group
            .Category = Me.Category
            .Hr.Value = Me.Hr.Value
            .Tamb.Value = Me.Tamb.Value
            .Altitude.Value = Me.Altitude.Value
            .AlwaysDyn.Value = Me.AlwaysDyn.Value
            CloneBase(CType(Clone, WindBase))
        End With
    End Function

    ''' <summary>
    ''' Maps Group to a single number handed to ClsWindConversion together with Vr.mps. "A" gives
    ''' 200 and "B" gives 50, while "C" and any unrecognised group give 10. A new object is built on
    ''' every read.
    ''' </summary>
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Dim y As Double
            Select Case Me.Group
                Case "A"
                    y = 200
                Case "B"
                    y = 50
                Case Else
                    y = 10
            End Select
            Basis = New ClsWindConversion("Mexican CFE 2008", Vr.mps, 3, y, True)
        End Get
    End Property

    ''' <summary>
    ''' Appends "CFE2008." to the caller's prefix, so a prefix "Job." yields keys such as
    ''' "Job.CFE2008.V". Each LineIO call pairs a key with the fallback value given as its last
    ''' argument.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix = prefix & "CFE2008."
        Vr.mps.LineIO(prefix & "V", 170)
        ValretroFileIO.LineIO((prefix & "Ft"), Ft, 1)
        ValretroFileIO.LineIO((prefix & "Group"), Group, "A")
        ValretroFileIO.LineIO(prefix & "Category", Category, "1")
        ' Hr is keyed through its inch view, while the rest of this class reads it in millimetres.
        Hr.Inches.LineIO(prefix & "hr", 0.03)
        Tamb.Celsius.LineIO(prefix & "Tamb", 20)
        Altitude.Meters.LineIO(prefix & "Altitude", 0)
        AlwaysDyn.All.LineIO(prefix & "AlwaysDyn", True)
    End Sub

    ''' <summary>
    ''' Stack height in metres, computed again from StackHt() on every call. For example, 100 ft
    ''' gives 30.4801 m.
    ''' </summary>
    Private Function H() As Double                              'CFE in Metric 
        Return StackHt() * 0.304801
    End Function

    ''' <summary>
    ''' Adds the base distance, converted by the same factor, to H(). For example, a 30.48 m stack
    ''' raised 3 ft gives about 31.39 m.
    ''' </summary>
    Private Function H_adj() As Double                              'The height from grade to the TOP of the whole stack position
        Return H() + GlobalVars.RefElevs.Base_Dist * 0.304801
    End Function

    ''' <summary>
    ''' Class by height with strict upper comparisons. An H of 35 m gives "B", exactly 50 m still
    ''' gives "B", and 50.01 m gives "C".
    ''' </summary>
    Private Function Calc_StrucClass(Optional Output As ClsOutput_Collection = Nothing) As String
        If H() > 50 Then
            Output?.AddLine("Per Para 5.3.2, since h > 50 m the structure is Class C")
            Return "C"
        ElseIf H() > 20 Then
            Output?.AddLine("Per Para 5.3.2, since 20 m < h <= 50 m the structure is Class B")
            Return "B"
        Else
            Output?.AddLine("Per Para 5.3.2, since h <= 20 m the structure is Class A")
            Return "A"
        End If
    End Function

    ''' <summary>
    ''' Average wind OD over the whole stack, converted with the unit library's factor rather than
    ''' the 0.304801 constant. It echoes to the report only when an output collection is passed.
    ''' </summary>
    Private Function Calc_D(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim x As Double = FEA.RisElems.AvgOD("Whole Stack", "WindOD") * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English      'Get the average OD over the whole stack, converting to meters
        output?.Add("D", "Average Outer Diameter over entire Height", x, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Return x
    End Function

    ''' <summary>
    ''' Stores FEA, Riser and DynMode first because every Calc_ helper below reads them from the
    ''' instance. Calling those helpers before this method has set them has no data to work on.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        Try
            Dim output As New ClsOutput_Collection
            FEA = _FEA
            Riser = _Riser
            DynMode = _DynMode
            Dim Freq As Double = DynMode.Frequency
            Dim T As Double = DynMode.Period
            ' Height of the stack base above ground in metres, checked below against the 100 m
            ' limit.
            Dim h1 As Double = GlobalVars.RefElevs.Base_Dist * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
            Dim D As Double = Calc_D()

            Dim UseDyn As Boolean
            Dim Type As Integer
            Dim sType As String = ""
            ' Type 1 needs both conditions to hold. For example, H = 20 m with D = 5 m gives 4,
            ' and with T = 0.8 s the structure is Type 1. A zero D makes H/D infinite, or NaN when
            ' H is also zero, and both fail the test, so the structure becomes Type 3. With
            ' AlwaysDyn set, which is the default, Type 1 is also promoted to the dynamic path.
            If (H() / D <= 5 And T <= 1.0) Then           'Per Fig 4.1.1, criteria under which the structure is "Type 1", so only static analysis performed.
                If CBool(AlwaysDyn) Then
                    sType = "h/D <= 5 and T<=1, but the user has specified to always follow dynamic calcualtion"
                    Type = 3
                    UseDyn = True
                Else
                    sType = "h/D <= 5 and T<=1, per Fig 4.1.1 the structure is Type 1"
                    Type = 1
                    UseDyn = False
                End If
            Else
                sType = "Since the following is not met (h/D<=5 and T<=1 sec) the structure is Type 3"
                Type = 3
                UseDyn = True
            End If

            ' The shared result collections are emptied before the range checks, so an aborted run
            ' leaves them empty instead of holding the previous results.
            WindLoads.Clear() : WindPress.Clear() : List_qz.Clear()

            Dim s1 As String = "Wind Load Calculations"
            Dim s2 As String = "per Mexican Wind CFE 2008"
            output.AddHdr(0, "Wind Loads per CFE 2008", s1, s2)
            output.AddBlank()
            ' Each limit failure shows a message and returns Nothing instead of a report, so
            ' callers must handle a Nothing result.
            If h1 > 100 Then
                output.AddLine("Error!! Per Fig 4.1.1 the h1 must not be > 100 m or an expert must be involved.  ")
                ValretroBox.Show("Error!!  Per Fig 4.1.1 the h1 must by < 100 m, or an expect must be involved.  Aborting analysis.", "")
                Return Nothing
            End If
            If H() > 200 Then
                output.AddLine("Error!! Per Fig 4.1.1 the n must not be > 200 m or an expert must be involved.  ")
                ValretroBox.Show("Error!!  Per Fig 4.1.1 h must by <= 200 m, or an expect must be involved.  Aborting analysis.", "")
                Return Nothing
            End If

            output.Add(InputEcho)
            output.Add("H", "Overall height of stack above grade", H(), "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
            output.Add("h1", "Distance from ground to bottom of stack", h1, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
            Calc_D(output)
            output.Add("n1x", "Fundamental natural frequency of Structure", Freq, "ENGLISH", PublicUnits.Unit.Dynamic.Hz)
            output.Add("Bs", "Structural Damping", DampCriteria(DynMode.ModeNum), "METRIC", PublicUnits.Unit.None.Places3)
            ' Called here to echo Omega and G in the report. Each Calc_qz call in the loops
            ' recomputes G itself.
            Dim Vbr As Double = Calc_G(output)

            output.AddBlank()
            output.AddLine(sType & ":")
            output.Add("T", "Fundamental period of structure", T, "ENGLISH", PublicUnits.Unit.Time.Seconds)
            output.Add("h/D", "Ratio of height to average diameter", H() / D, "ENGLISH", PublicUnits.Unit.None.Places2)
            output.Add("Type", "Structure Type {Para 4.1.4}", Type, "METRIC", PublicUnits.Unit.Integer)
            output.AddBlank()


            ' Parallel column lists with one entry per RisElem plus a closing row. They are typed
            ' as Object so that the closing row can hold "" while ForceTot holds the sum.
            Dim zstat As New List(Of Object) : Dim Vzstat As New List(Of Object) : Dim Frzstat As New List(Of Object)
            Dim Aream As New List(Of Object) : Dim Fzstat As New List(Of Object) : Dim ForceTot As New List(Of Double)


            ' The locals computed in this block mainly serve to write each factor to the report.
            ' Calc_Fad recomputes Kp, Iv, B2 and R2 internally from the same state, so the printed
            ' values and the values used agree.
            If UseDyn Then          'Perform a DYNAMIC analysis
                Dim bmean As Double = Calc_bmean(output)        '(From Table 4.4.1)
                Dim AlphaPrime As Double = Calc_AlphaPrime(output)          '(From Table 4.4.1)
                Dim AlphaM As Double = Calc_AlphaMean(output)
                Dim cc = Calc_c(output)
                Dim Delta = Calc_Delta(output)
                Dim Alpha = Calc_Alpha(output)
                output.AddBlank()
                output.Add(Calc_Ba.OutputPre)               'Added OutputPre since Output includes TheLastOutput from "Calc_Btot" and if added would instead display input values from that rather than input for Calc_Ba 
                Dim Btot = Calc_Btot(output)

                output.AddBlank()
                output.AddLine("Dynamic Amplification Factor per Para 4.4.4.2:")
                Dim Zs = Calc_Zs(output)
                Dim zmin = Calc_zmin(output)
                Dim L = Calc_L(output)
                Dim B2 = Calc_B2(output)
                Dim R2 = Calc_R2(output)
                Dim Iv = Calc_Iv(output)
                Dim Frzp = Calc_Frzp(Zs, output)                  '(Article 4.4.2.1 of CFE Code, pg 40 and 43-44)
                Dim Vdp = Calc_Vdp(Zs, output)
                Dim Ks = Calc_Ks(output)
                Dim Sl = Calc_Sl(output)
                Dim Kp = Calc_kp(output)

                Dim Fad = Calc_Fad(output)
                ' Assumes FEA.Members(i) is the member that matches RisElems(i), since loads are
                ' assigned by the same index. Pressure is taken at the element's top elevation
                ' without the base distance. For example, qz = 1200 Pa, Area = 1.5 and Fad = 1.1
                ' give 1980 for the member's uniform load, and a 3 m element adds 5940 to
                ' ForceTot.
                For i = 0 To FEA.RisElems.Count - 1         'Loop through all of the RisElems in the FEA and calculate the associated wind pressures
                    Dim r = FEA.RisElems(i)                 'Create a reference to the element i
                    Dim ri_Elev As Double = r.Elevation * 0.304801      'Get the elevation (z) of the top of the flange in Metric
                    Dim rbot_Elev As Double = FEA.RisElems.ElBot(r) * 0.304801
                    Dim htw As Double = ri_Elev - rbot_Elev     'Height of this "stack element for total loading
                    Dim hadj As Double = ri_Elev                                'Height off grade, for determining press
                    ' In this path zstat holds elevations in feet, which is why the first two
                    ' table columns below declare their input as ENGLISH.
                    zstat.Add(r.Elevation)                          'Add the dynamic elevation, used for result display purposes
                    Dim _Frz As Double = Calc_Frz(hadj)
                    Frzstat.Add(_Frz)
                    Dim _Vd As Double = Calc_Vd(hadj)
                    Vzstat.Add(_Vd)
                    Dim qz As Double = Calc_qz(hadj)
                    ' List_qz holds kPa, which is qz divided by 1000. WindPress holds the same
                    ' value converted to the English pressure unit.
                    List_qz.Add(qz / 1000)
                    WindPress.Add(qz / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric)
                    Dim AreaSum As Double = r.WindAreas.Total() * 0.304801
                    Aream.Add(AreaSum)
                    Dim Fzstati As Double = qz * AreaSum * Fad
                    Fzstat.Add(Fzstati)
                    WindLoads.AddMembUni_N_per_m("WindLoads", FEA.Members(i).Num, Fzstati, "Wind")
                    Dim FtotPer As Double = Fzstati * htw
                    ForceTot.Add(FtotPer)
                Next
                ' Pads every column with a blank so that it lines up with the total row appended
                ' to ForceTot.
                zstat.Add("") : Vzstat.Add("") : List_qz.Add("") : Frzstat.Add("") : Aream.Add("") : Fzstat.Add("")
                ForceTot.Add(ForceTot.Sum)

                Dim Tbl As New ZalsaDex.Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, True, True)                              'Set a table to capture input data

                Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, zstat, "ENGLISH", "METRIC")
                Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, zstat, "ENGLISH", "ENGLISH")
                Tbl.Cols.AddCol("Frz'", "", PublicUnits.Unit.None.Places3, 2, 1, Frzstat, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Vd", "", PublicUnits.Unit.Velocity.Mph_Kph, 2, 1, Vzstat, "METRIC", "METRIC")
                Tbl.Cols.AddCol("qz", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_qz, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 2, 1, Aream, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, Fzstat, "METRIC", "METRIC")
                ' ForceTot is added twice so that the total row shows once in English units and
                ' once in metric units.
                Tbl.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, ForceTot, "METRIC", "ENGLISH")
                Tbl.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, ForceTot, "METRIC", "METRIC")

                Tbl.Notes.AddLine("Frz  = Exposure Factor per Para 4.4.2.1")
                Tbl.Notes.AddLine("Vd   = Basic Velocity: Ft*Frz*Vr   {Eqn 4.2.1}")
                Tbl.Notes.AddLine("qz   = Dynamic Base Press: 0.047*G*Vd^2 {Eqn 4.2.9}")
                Tbl.Notes.AddLine("Force Uniform = qz * Area * Fad  {Eqn 4.4.4}")
                output.Add(Tbl.Output(Nothing, True))
                Tbl = Nothing
            Else                            'Performing a STATIC analysis
                Dim bmean As Double = Calc_bmean(output)        '(From Table 4.4.1)
                Dim AlphaPrime As Double = Calc_AlphaPrime(output)          '(From Table 4.4.1)
                Dim Kre As Double = Calc_Kre(H() / D, output)        '(Sec 4.3.2.4-iv pg 27)

                For i = 0 To FEA.RisElems.Count - 1
                    Dim r = FEA.RisElems(i)
                    Dim ri_Elev As Double = r.Elevation * 0.304801
                    Dim rbot_Elev As Double = FEA.RisElems.ElBot(r) * 0.304801
                    Dim ri_OD As Double = r.OD * 0.304801
                    Dim htw As Double = ri_Elev - rbot_Elev
                    Dim hadj As Double = ri_Elev
                    ' z includes the base distance and is used only for display, in metres. Frz,
                    ' Vd and qz below still use hadj, measured from the stack base.
                    Dim z As Double = hadj + GlobalVars.RefElevs.Base_Dist * 0.304801             'Elevation above ground

                    zstat.Add(z)
                    Dim _Frz As Double = Calc_Frz(hadj)                  '(Article 4.2.3 of CFE Code, pg 19)
                    Frzstat.Add(_Frz)
                    '//z shound be either distance to ground z = hadj + h1 OR distance to grade at point in the ris element i.e. z = hadj
                    '//The code later on .... Check article (4.2.3 of CFE) says that the base of the structure should have the same pressure as the element base.  So until 10 meters
                    '//Same pressure aka _Frz and _Vd must be used
                    '//Abobve 10 meters, you can use _Frzp and _Vdp (Dynamic Velocity)
                    '//However the code is not making full use of that
                    '//These calculations may have to be modified
                    Dim _Vd As Double = Calc_Vd(hadj)
                    Vzstat.Add(_Vd)
                    Dim qz As Double = Calc_qz(hadj)
                    List_qz.Add(qz / 1000)
                    WindPress.Add(qz / 1000 * PublicUnits.Unit.WindPress.Psf_KPa.English_Per_Metric)
                    Dim AreaSum As Double = r.WindAreas.Total() * 0.304801
                    Aream.Add(AreaSum)
                    ' The static uniform load is scaled by the aspect-ratio factor Kre in place of
                    ' the dynamic factor Fad.
                    Dim Fzstati As Double = qz * AreaSum * Kre
                    Fzstat.Add(Fzstati)
                    WindLoads.AddMembUni_N_per_m("WindLoads", FEA.Members(i).Num, Fzstati, "Wind")
                    Dim FtotPer As Double = Fzstati * htw
                    ForceTot.Add(FtotPer)
                Next
                zstat.Add("") : Vzstat.Add("") : Frzstat.Add("") : List_qz.Add("") : Aream.Add("") : Fzstat.Add("")
                ForceTot.Add(ForceTot.Sum)

                Dim Tbl As New ZalsaDex.Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, True, True)                               'Set a table to capture input data

                ' Here zstat already holds metres, so both elevation columns declare METRIC input,
                ' unlike the dynamic table.
                Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, zstat, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, zstat, "METRIC", "ENGLISH")
                Tbl.Cols.AddCol("Frz", "", PublicUnits.Unit.None.Places3, 2, 1, Frzstat, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Vd", "", PublicUnits.Unit.Velocity.Mph_Kph, 2, 1, Vzstat, "METRIC", "METRIC")
                Tbl.Cols.AddCol("qz", "", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, List_qz, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Area", "", PublicUnits.Unit.WindArea, 2, 1, Aream, "METRIC", "METRIC")
                Tbl.Cols.AddCol("Force", "Uniform", PublicUnits.Unit.UniformForce.Lb_ft, 2, 1, Fzstat, "METRIC", "METRIC")
                Tbl.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, ForceTot, "METRIC", "ENGLISH")
                Tbl.Cols.AddDouble("Force", "Total", PublicUnits.Unit.Force.Lb_N, ForceTot, "METRIC", "METRIC")

                Tbl.Notes.AddLine("Frz  = Exposure Factor per Para 4.2.3 ")
                Tbl.Notes.AddLine("Vd   = Basic Velocity: Ft*Frz*Vr   {Eqn 4.2.1}")
                Tbl.Notes.AddLine("qz   = Dynamic Base Press: 0.047*G*Vd^2 {Eqn 4.2.9}")
                Tbl.Notes.AddLine("Force Uniform = Kre * qz  {Eqn 4.3.18}")
                output.Add(Tbl.Output(Nothing, True))
                Tbl = Nothing
            End If
            Return output
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Exponent by terrain category: 0.099, 0.128 and 0.156 for categories 1 to 3, and 0.17 for
    ''' anything else.
    ''' </summary>
    Private Function Calc_Alpha(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 0.099
            Case 2
                y = 0.128
            Case "3"
                y = 0.156
            Case Else
                y = 0.17
        End Select
        Output?.Add("Alpha", "Parameter from Table 4.2.3", y, "METRIC", PublicUnits.Unit.None.Places3)
        Return y
    End Function

    ''' <summary>
    ''' Height in metres above which Frz stops growing: 245, 315 and 390 m for categories 1 to 3,
    ''' and 455 m otherwise.
    ''' </summary>
    Private Function Calc_Delta(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 245
            Case "2"
                y = 315
            Case "3"
                y = 390
            Case Else
                y = 455
        End Select
        Output?.Add("Delta", "Parameter from Table 4.2.3", y, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Return y
    End Function

    ''' <summary>
    ''' Frz multiplier by category. It is the whole of Frz at or below 10 m.
    ''' </summary>
    Private Function Calc_c(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 1.137
            Case "2"
                y = 1.0
            Case "3"
                y = 0.881
            Case Else
                y = 0.815
        End Select
        Output?.Add("c", "Parameter from Table 4.2.3", y, "METRIC", PublicUnits.Unit.None.Places3)
        Return y
    End Function

    ''' <summary>
    ''' Multiplier for Frzp by category. Its table column is shared with AlphaPrime.
    ''' </summary>
    Private Function Calc_bmean(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 1.17
            Case "2"
                y = 1.0
            Case "3"
                y = 0.77
            Case Else
                y = 0.55
        End Select
        Output?.Add("bm", "Parameter from Table 4.4.1", y, "METRIC", PublicUnits.Unit.None.Places2)
        Return y
    End Function

    ''' <summary>
    ''' Exponent for Frzp, and the negative exponent in Iv, by category.
    ''' </summary>
    Private Function Calc_AlphaPrime(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double    'As per CFE-2008, from Table 4.4.1
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 0.12
            Case "2"
                y = 0.16
            Case "3"
                y = 0.21
            Case Else
                y = 0.29
        End Select
        Output?.Add("Ap", "Parameter from Table 4.4.1", y, "METRIC", PublicUnits.Unit.None.Places2)
        Return y
    End Function

    ''' <summary>
    ''' Turbulence multiplier used by Iv when Zs exceeds zmin.
    ''' </summary>
    Private Function Calc_dmean() As Double
        Select Case Me.Category
            Case "1"
                Return 0.15
            Case "2"
                Return 0.19
            Case "3"
                Return 0.29
            Case Else
                Return 0.43
        End Select
    End Function

    ''' <summary>
    ''' Roughness length in metres used by Iv when Zs equals zmin. Because zmin is always larger
    ''' than zo in these tables, the logarithm there is positive.
    ''' </summary>
    Private Function Calc_zo() As Double
        Select Case Me.Category
            Case "1"
                Return 0.01
            Case "2"
                Return 0.05
            Case "3"
                Return 0.3
            Case Else
                Return 1.0
        End Select
    End Function

    ''' <summary>
    ''' Floor in metres for Zs, and the reference height for Iv and L.
    ''' </summary>
    Private Function Calc_zmin(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 1.0
            Case "2"
                y = 2.0
            Case "3"
                y = 5.0
            Case Else
                y = 10.0
        End Select
        Output?.Add("zmin", "Constant from Table 4.4.2", y, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Return y
    End Function

    ''' <summary>
    ''' Exponent for the turbulence scale L by category.
    ''' </summary>
    Private Function Calc_AlphaMean(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim y As Double

        Select Case Me.Category
            Case "1"
                y = 0.44
            Case "2"
                y = 0.52
            Case "3"
                y = 0.61
            Case Else
                y = 0.67
        End Select
        Output?.Add("Am", "Constant from Tabe 4.4.2", y, "METRIC", PublicUnits.Unit.None.Places2)
        Return y
    End Function

    ''' <summary>
    ''' Piecewise in z (metres), with the z &lt;= 10 test checked first. For category 1 and z = 30 m
    ''' this gives 1.137*3^0.099 ≈ 1.268, and any z from 245 m up is capped at about 1.561. The
    ''' summary is always built but reaches the report only when Output is passed.
    ''' </summary>
    Private Function Calc_Frz(ByVal z As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double '(Article 4.2.3 of CFE Code, pg 19)
        Dim Summary As New ClsOutput_Collection

        Dim Delta = Calc_Delta()
        Dim c = Calc_c()
        Dim Alpha = Calc_Alpha()

        Summary.Add("c", "Parameter from Table 4.2.3", c, "METRIC", PublicUnits.Unit.None.Places3)
        Summary.Add("Delta", "Parameter from Table 4.2.3", Delta, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Summary.Add("Alpha", "Parameter from Table 4.2.3", Alpha, "METRIC", PublicUnits.Unit.None.Places3)

        Dim Frz As Double
        Select Case True
            Case z <= 10
                Frz = c
                Summary.Add("Frz(zs)", "Since z <= 10 m : c", Frz, "METRIC", PublicUnits.Unit.None.Places3)
            Case z >= Delta
                Frz = c * (Delta / 10.0) ^ Alpha
                Summary.Add("Frz(zs)", "Since z >= Delta : c*(Delta/10)^Apha", Frz, "METRIC", PublicUnits.Unit.None.Places3)
            Case Else
                Frz = c * (z / 10.0) ^ Alpha
                Summary.Add("Frz(zs)", "10 < z < Delta : c*(z/10)^Apha", Frz, "METRIC", PublicUnits.Unit.None.Places3)
        End Select
        Output?.Add(Summary)
        Return Frz
    End Function

    ''' <summary>
    ''' Piecewise in z. For category 2 and z = 20 m this gives 0.702*1.0*2^0.16 ≈ 0.784. Above 200 m
    ''' the formula still returns a value, and the warning lines appear only when Output is passed.
    ''' </summary>
    Private Function Calc_Frzp(ByVal z As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim Frzp As Double

        Dim bmean = Calc_bmean()                         'Para 4.4.2.1, since bm and Ap are dimensionless, their values should be the same both in metric as well as in English Unit. 
        Dim AlphaP = Calc_AlphaPrime()                   'Therefore in below code English Equivalent of bm and Ap are not being calculated 
        Output?.Add("bm", "Parameter from Table 4.4.1", bmean, "METRIC", PublicUnits.Unit.None.Places3)
        Output?.Add("Ap", "Parameter from Table 4.4.1", AlphaP, "METRIC", PublicUnits.Unit.None.Places3)

        Select Case True
            Case z <= 10                                 'Article 4.4.2, Eqn 4.4.2(a)
                Frzp = 0.702 * bmean
                Output?.Add("Frzp", "Since z <= 10 m : 0.702*bmean {Eqn 4.4.2.a}", Frzp, "METRIC", PublicUnits.Unit.None.Places3)
            Case Else                                    'Article 4.4.2, Eqn 4.4.2(b)
                Frzp = 0.702 * bmean * (z / 10.0) ^ AlphaP    'As per article 4.4.2 pg 44 of CFE, for "z > 200", the analysis has to be done by an expert. 
                Output?.Add("Frzp", "10<z<200 m : bm*(z/10)^Ap {Eqn 4.4.2.b}", Frzp, "METRIC", PublicUnits.Unit.None.Places3)
                If z > 200 Then
                    Output?.AddLine("Error! z > 200 m and Code indicates that an expert must be used to analyze", System.Windows.Media.Colors.Red)
                    Output?.AddLine("the structure.  The formala for Frz' of 4.4.2b was used, but please consult", System.Windows.Media.Colors.Red)
                    Output?.AddLine("an expert to determine a more apprpriate value", System.Windows.Media.Colors.Red)
                End If
        End Select
        Return Frzp
    End Function

    ''' <summary>
    ''' Later code treats Vd as km/h and divides by 3.6 for m/s. For example, Ft = 1, Frz = 1.268
    ''' and Vr = 170 give about 215.6.
    ''' </summary>
    Private Function Calc_Vd(ByVal z As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        'Article 4.2.3 of CFE Code, pg 19
        Dim Frz = Calc_Frz(z)
        Dim Vd = Ft * Frz * Vr.mps
        Output?.Add("Vd", "Basic Velocity: Ft*Frz*Vr  {Eqn 4.2.1}", Vd, "METRIC", PublicUnits.Unit.Velocity.Mph_Kph)
        Return Vd
    End Function

    ''' <summary>
    ''' Uses Frzp instead of Frz and divides by 3.6. For example, Ft = 1, Frzp = 0.784 and Vr = 170
    ''' give about 37.0.
    ''' </summary>
    Public Function Calc_Vdp(ByVal z As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim Frzp As Double = Calc_Frzp(z)
        Dim Vdp As Double = (Ft * Frzp * Vr.mps) / 3.6       'For n>=0.25 Hz, U is dynamic velocity, which refers to speed as being mean hourly speed averaged over a 10-minute               
        Output?.Add("Vdp", "Avg speed over 10 minutes:  Ft*Frz'*Vr / 3.6  {Eqn 4.4.1}", Vdp, "METRIC", PublicUnits.Unit.Velocity.Mph_mPers)
        Return Vdp
    End Function
    ''' <summary>
    ''' Clamping keeps the key inside the table, so -50 m reads as 0 m (760) and 4000 m reads as
    ''' 3500 m (495). Values between rows are resolved by List_Lookup.
    ''' </summary>
    Private Function Calc_Omega(ByVal Altitude_m As Double) As Double
        'As per Table 4.2.5 pg 24 of CFE
        Dim List_Alt_m As New List(Of Double) From {0, 500, 1000, 1500, 2000, 2500, 3000, 3500}
        Dim List_Pressure_mmHg As New List(Of Double) From {760, 720, 675, 635, 600, 565, 530, 495}
        If Altitude_m < 0 Then                                                                        'Seting up Alt Height constraint
            Altitude_m = 0
        ElseIf Altitude_m > 3500 Then
            Altitude_m = 3500
        End If
        Calc_Omega = ValretroFunctions.List_Lookup(List_Alt_m, List_Pressure_mmHg, Altitude_m, False, True)
        Calc_Omega = Calc_Omega
    End Function

    ''' <summary>
    ''' At sea level and 20 °C this gives 0.392*760/293 ≈ 1.017. An ambient temperature of -273 °C
    ''' would divide by zero.
    ''' </summary>
    Private Function Calc_G(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        Dim Omega As Double = Calc_Omega(Altitude.Meters)           'As per Table 4.2.5 pg 24 of CFE
        Dim G As Double = 0.392 * Omega / (273 + Tamb.Celsius)    'As per Eqn 4.11 pg 23 of CFE
        Output?.Add("Omega", "Barometric pressure per Table 4.2.5 (mm de Hg)", Omega, "METRIC", PublicUnits.Unit.None.Places2)
        Output?.Add("G", "Correction factor: 0.392*Omega/(273+T) {Eqn 4.2.10}", G, "METRIC", PublicUnits.Unit.None.Places2)
        Return G
    End Function

    ''' <summary>
    ''' Passes Output down so that Vd and G echo only when a collection is given, and the
    ''' per-element loops pass none. For example, G = 1.017 and Vd = 215.6 give about 2221, stored
    ''' in List_qz as 2.221 after the division by 1000.
    ''' </summary>
    Private Function Calc_qz(ByVal z As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double    'Article 4.2.5, pg 23 of CFE Code
        Dim Vd = Calc_Vd(z, Output)
        Dim G = Calc_G(Output)
        Dim qz = 0.047 * G * Vd ^ 2
        Output?.Add("qz", "Dynamic base pressure: 0.047*G*Vd^2  {Eqn 4.2.9}", qz, "METRIC", PublicUnits.Unit.WindPress.Psf_KPa)
        Return qz
    End Function

    ''' <summary>
    ''' Converts the elevation from feet to metres and the OD from feet to millimetres before
    ''' calling the metric routine. The result is returned as a Parameter for display.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter       'Compmute Cylindrical Shape Factor [Table 4.3.22]
        Return New Parameter(Html.Subscript("C", "a"), "Cylindrical Shape Factor [Table 4.3.22]", ShapeFactorCylinderMetric(WindElev_ft * 0.304801, OD_ft * 0.304801 * 1000), PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function

    'Cylindrical Shape Factor [Table 4.3.22], UNITS: METRIC
    Private Function ShapeFactorCylinderMetric(ByVal z_m As Double, ByVal b_mm As Double) As Double
        ' Vd taken as km/h is converted to m/s, and the diameter times the speed gives the value
        ' compared against 4 and 10 below.
        Dim v As Double = Calc_Vd(z_m) / 3.6                'Should be doing everything in Base SI units 3.6 conversion factor from Kph to m/sec               (m / s)
        Dim dot As Double = (b_mm / 1000.0) * v             'This is now the metric Re for the wind (m^2 / s)
        Dim kka As Double = 1.2

        'Table 4.3.19 
        Dim kkb As Double
        ' A relative roughness at or below 0.00002 uses a fixed 0.5. Otherwise, for example, Hr =
        ' 0.15 mm on a 1000 mm diameter gives 1.6 + 0.105*ln(0.00015) ≈ 0.676.
        If Hr.Millimeters / b_mm <= 0.00002 Then
            kkb = 0.5
        Else
            kkb = 1.6 + 0.105 * Math.Log(Hr.Millimeters / b_mm)
        End If

        ' Below 4 the factor is 1.2 and above 10 it is the roughness value, with a linear blend in
        ' between. For example, b = 1 m and v = 59.9 m/s give about 59.9, so the roughness value
        ' is used.
        If dot < 4 Then
            Return kka
        ElseIf dot > 10 Then
            Return kkb
        Else
            Return ValretroFunctions.Interpolate_LinLin(4, dot, 10, kka, kkb, True)
        End If
    End Function
    ''' <summary>
    ''' Table of h/D against Kre. It is 0.7 up to 8, then 0.8 at 13, 0.9 at 30 and 1.0 from 40. The
    ''' huge last key keeps any larger ratio inside the table.
    ''' </summary>
    Private Function Calc_Kre(Leb As Double, Optional Output As ClsOutput_Collection = Nothing) As Double        'Leb is H/D ratio (Ht / ris width)
        Dim List_AspRatio As New List(Of Double) From {0.0, 8.0, 13.0, 30.0, 40.0, 9.0 * 10 ^ 99}
        Dim List_Kre As New List(Of Double) From {0.7, 0.7, 0.8, 0.9, 1.0, 1.0}

        Dim _Kre As Double = ValretroFunctions.List_Lookup(List_AspRatio, List_Kre, Leb, False, True)
        Output?.Add("Le/b", "Aspect Ratio:  h / D", Leb, "METRIC", PublicUnits.Unit.None.Places3)
        Output?.Add("Kre", "Correction Factor for Aspect Ratio {Table A.4}", _Kre, "METRIC", PublicUnits.Unit.None.Places3)
        Return _Kre
    End Function

    ''' <summary>
    ''' Effective height in metres, never below zmin. Without a base offset, H = 40 m in category 3
    ''' gives max(5, 24) = 24. With h1 = 3 m it gives max(5, 23) = 23. The zero test is made on
    ''' Base_Dist before any unit conversion.
    ''' </summary>
    Private Function Calc_Zs(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        'Para 4.4.2
        Dim zmin = Calc_zmin()
        Output?.Add("h", "Height of Stack", H(), "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Output?.Add("Zmin", "Constant from Table 4.4.2", zmin, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)

        Dim y As Double
        If Extensions.IsZero(GlobalVars.RefElevs.Base_Dist, 0.0001) Then                    'Protects against h1 = 0
            y = Math.Max(zmin, 0.6 * H())
            Output?.Add("0.6h", "Parameter:  0.6 * h", 0.6 * H(), "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
            Output?.Add("Zs", "Max (Zmin, 0.6*h)", y, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        Else
            Dim h1 As Double = GlobalVars.RefElevs.Base_Dist * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English
            y = Math.Max(zmin, 0.5 * H() + h1)
            Output?.Add("h1", "Distance from Ground to Base of Stack", h1, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
            Output?.Add("Zs", "Max (Zmin, 0.5*h + h1)", y, "METRIC", PublicUnits.Unit.Length.Ft_m_3places)
        End If
        Return y
    End Function

    ''' <summary>
    ''' A new helper object computes the aerodynamic damping on every call. Its report lines are
    ''' stored in OutputPre instead of being added, because Calc_Btot, which calls this, runs many
    ''' times.
    ''' </summary>
    Private Function Calc_Ba() As Parameter
        Dim STS_PER714 As New ClsWind_ASCE710 With {.FEA = FEA, .RisElems = FEA.RisElems}
        Dim O As New ClsOutput_Collection
        O.AddLine("Since Mexican Code doesn't give equation for Aerodynamic Damping, use ASME STS-1:")
        Dim _Ba = STS_PER714.Ba(Riser, FEA, DynMode)
        O.Add(_Ba.Output(Nothing, True))
        Return New Parameter(Html.Subscript("B", "a"), _Ba.Value) With {.OutputPre = O}
    End Function

    ''' <summary>
    ''' Since Calc_Zs never returns less than zmin, the first branch runs only when zmin won the
    ''' max. For category 3 and Zs = 24 m this gives 0.29*2.4^-0.21 ≈ 0.241.
    ''' </summary>
    Public Function Calc_Iv(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double        'Para 4.4.2.3
        Dim Zs = Calc_Zs()
        Dim _Zmin = Calc_zmin()
        Dim _Zo = Calc_zo()
        Dim dmean = Calc_dmean()
        Dim AlphaP = Calc_AlphaPrime()
        Dim _Iv As Double

        If Zs <= _Zmin Then
            _Iv = 1 / Math.Log(_Zmin / _Zo)                         'Eqn 4.4.6.b
            Output?.Add("Iv(zs)", "Turbulence Intensity Factor:  1/ln(zmin/zo) {Eqn 4.4.6.b}", _Iv, "METRIC", PublicUnits.Unit.None.Places2)
        Else
            _Iv = dmean * (Zs / 10) ^ (-AlphaP)                     'Eqn 4.4.6.a
            Output?.Add("Iv(zs)", "Turbulence Intensity Factor:  dm*(zs/10)^-Ap {Eqn 4.4.6.a}", _Iv, "METRIC", PublicUnits.Unit.None.Places2)
        End If
        Return _Iv
    End Function

    ''' <summary>
    ''' For category 3 and Zs = 24 m this gives 300*(0.12)^0.61 ≈ 82.3 m.
    ''' </summary>
    Private Function Calc_L(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double        'Para 4.4.2.4, Defines the size of prevailing turbulence Reference: ESDU-74031
        'Para 4.4.2
        Dim Zs = Calc_Zs()                                      '"Zs" depends on "h", "h1", "zmin" and the selected "Category"
        Dim _Zmin = Calc_zmin()                                      'The value of zmin to be picked from Table 4.4.2 depending on the "Category" chosen
        Dim AlphaM As Double = Calc_AlphaMean()
        Dim _L As Double

        If Zs >= _Zmin Then
            _L = 300 * (Zs / 200) ^ AlphaM
            Output?.Add("L(zs)", "Turbulence Scale Factor:  300*(zs/200)^Am {Eqn 4.4.8}", _L, "METRIC", PublicUnits.Unit.None.Places2)
        Else
            _L = 300 * (_Zmin / 200) ^ AlphaM       'If only the second column from table 4.4.2 is picked, then it becomes z~mean
            Output?.Add("L(zs)", "Turbulence Scale Factor:  300*(zmin/200)^Am {Eqn 4.4.8}", _L, "METRIC", PublicUnits.Unit.None.Places2)
        End If
        Return _L
    End Function

    ''' <summary>
    ''' Uses D and H in metres and Vdp at Zs. A zero frequency gives Ks = 1, and larger frequencies
    ''' or sizes drive it toward zero.
    ''' </summary>
    Private Function Calc_Ks(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Fn = DynMode.Frequency
        Dim D = Calc_D()
        Dim Zs = Calc_Zs()
        Dim Vdp = Calc_Vdp(Zs)
        Dim CalcKs As Double = 1 / (1 + ((5.75 * D * Fn / Vdp) ^ 2 + (3.19 * H() * Fn / Vdp) ^ 2 + (11.69 * Fn ^ 2 * D * H() / (Vdp ^ 2)) ^ 2) ^ 0.5)
        output?.Add("Ks", "Size Reduction Factor per Eqn 4.4.19", CalcKs, "METRIC", PublicUnits.Unit.None.Places3)
        Return CalcKs
    End Function

    ''' <summary>
    ''' Uses the reduced frequency x = Fn*L/Vdp. For example, x = 0.5 gives 3.4/6.1^(5/3) ≈ 0.167.
    ''' </summary>
    Private Function Calc_Sl(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Fn = DynMode.Frequency
        Dim D = FEA.RisElems.AvgOD("Whole Stack", "WindOD")
        Dim Zs = Calc_Zs()
        Dim Vdp = Calc_Vdp(Zs)
        Dim L = Calc_L()
        Dim Sl As Double = (6.8 * (Fn * L / Vdp)) / (1 + 10.2 * (Fn * L / Vdp)) ^ (5 / 3)               'Where Fn*L/Vdp is the reduced frequency ratio
        output?.Add("Sl", "Dens Fac: 6.8*(n1*L/Vdp)/(1+10.2*(n1*L/Vdp))^(5/3) {Eqn 4.4.10}", Sl, "METRIC", PublicUnits.Unit.None.Places3)
        Return Sl
    End Function

    ''' <summary>
    ''' Inversely proportional to total damping, so a zero Btot makes R2 infinite. For example, Btot
    ''' = 0.02, Sl = 0.167 and Ks = 0.3 give about 1.97.
    ''' </summary>
    Private Function Calc_R2(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Fn = DynMode.Frequency
        Dim D = FEA.RisElems.AvgOD("Whole Stack", "WindOD")
        Dim Zs = Calc_Zs()
        Dim Btot = Calc_Btot()                          '4.4.4.2, pgs 46-47         'Btot corresponds to "Beta_s" for english system
        Dim Sl = Calc_Sl()
        Dim Ks = Calc_Ks()

        Dim R2 As Double = (Math.PI / (4 * Btot)) * Sl * Ks             'In the CFE Code, R^2 corresponds to "Reso2" which is dimensionless.  It is NOT R^2.   
        output?.Add("R^2", "Resonance Factor: (PI/(4*Btot))*Sl*Ks {Eqn 4.4.18}", R2, "METRIC", PublicUnits.Unit.None.Places3)
        Return R2
    End Function

    ''' <summary>
    ''' Aerodynamic damping from Calc_Ba plus structural damping for the current mode number. Each
    ''' call builds a new Calc_Ba result.
    ''' </summary>
    Private Function Calc_Btot(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        'Per Para 4.4.2.3 + 4.4.2.7, pg 40 + pg 46-47
        'Btot stands for the total damping (from aerodynamic and struct  damping, Btot = Beta_a + Beta_s.
        Dim _Ba = Calc_Ba()
        Dim _Bt As Double = _Ba.Value + DampCriteria(DynMode.ModeNum)
        Output?.Add("Btot", "Total Structural Damping: Bs + Ba", _Bt, "METRIC", PublicUnits.Unit.None.Places3)
        Return _Bt
    End Function

    ''' <summary>
    ''' Only D, H and L enter the formula. For example, D = 2, H = 40 and L = 82.3 m give about
    ''' 0.578.
    ''' </summary>
    Private Function Calc_B2(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Fn = DynMode.Frequency
        Dim D = Calc_D()
        Dim Zs = Calc_Zs()
        Dim Btot = Calc_Btot()
        Dim L = Calc_L()

        Dim B2 As Double = 1 / (1 + 1.5 * ((D / L) ^ 2 + (H() / L) ^ 2 + ((D * H()) / L ^ 2) ^ 2) ^ (1 / 2))             'Reference: ESDU-85020
        output?.Add("B^2", "Background Resonance Factor per Eqn 4.4.17", B2, "METRIC", PublicUnits.Unit.None.Places3)
        Return B2
    End Function

    ''' <summary>
    ''' The floor of 0.08 on v keeps v*T at 48 or more, so the logarithm stays positive and the
    ''' square roots are real. For example, Fn = 1, R2 = 1.97 and B2 = 0.578 give v ≈ 0.879 and kp ≈
    ''' 3.71.
    ''' </summary>
    Private Function Calc_kp(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Fn = DynMode.Frequency
        Dim D = FEA.RisElems.AvgOD("Whole Stack", "WindOD")
        Dim Zs = Calc_Zs()
        Dim R2 = Calc_R2()                          'Eqn 4.4.13
        Dim B2 = Calc_B2()

        Dim v1 As Double = Fn * (R2 / (B2 + R2)) ^ 0.5         'Eqn 4.4.15          'We are using the value of "v" directly from Eqn 4.4.15, for using Eqn 4.4.14
        Dim v2 As Double = 0.08

        Dim v = Math.Max(v1, v2)

        Dim T As Double = 600                       '(s)
        Dim Kp1 As Double = (2 * Math.Log(v * T)) ^ 0.5 + 0.6 / (2 * Math.Log(v * T)) ^ 0.5             'Use Eqn 4.4.14 in CFE Code for the value of "Kp=3"
        Dim Kp2 As Double = 0.08           'Not given in the CFE code, hence used ASCE-7-93 value
        Dim Kp = Math.Max(Kp1, Kp2)

        output?.Add("v1", "n1*[R^2 / (B^2 + R^2)]^0.5  {Eqn 4.4.15}", v1, "METRIC", PublicUnits.Unit.None.Places3)
        output?.Add("v2", "0.08  {Eqn 4.4.15}", v2, "METRIC", PublicUnits.Unit.None.Places3)
        output?.Add("v", "Max(v1, v2)  {Eqn 4.4.15}", v, "METRIC", PublicUnits.Unit.None.Places3)
        output?.Add("T", "Time interval for which max response is calculated: 600 s", T, "METRIC", PublicUnits.Unit.Time.Seconds)
        output?.Add("kp1", "Peak Factor: (2*ln(v*T))^0.5 + 0.6/(2*ln(v*T))^0.5 {Eqn 4.4.14}", Kp1, "METRIC", PublicUnits.Unit.None.Places3)
        output?.Add("kp2", "0.08 (ASCE-7-93 value)", Kp2, "METRIC", PublicUnits.Unit.None.Places3)
        output?.Add("kp", "Max(kp1, kp2)  {Eqn 4.4.14}", Kp, "METRIC", PublicUnits.Unit.None.Places3)

        Return Kp
    End Function

    ''' <summary>
    ''' Recomputes every factor without output, so each call repeats the whole dynamic chain. For
    ''' example, kp = 3.71, Iv = 0.241 and B2 + R2 = 2.545 give about 3.856/2.689 ≈ 1.43.
    ''' </summary>
    Private Function Calc_Fad(Optional ByVal output As ClsOutput_Collection = Nothing) As Double
        Dim Kp = Calc_kp()
        Dim Iv = Calc_Iv()
        Dim B2 = Calc_B2()
        Dim R2 = Calc_R2()
        Dim Fad As Double = (1.0 + 2.0 * Kp * Iv * (B2 + R2) ^ 0.5) / (1.0 + 7.0 * Iv)
        output?.Add("Fad", "Dynamic Amp Fac: (1+2*Kp*Iv*(B^2+R^2))/(1+7*Iv) {Eqn 4.4.16}", Fad, "METRIC", PublicUnits.Unit.None.Places3)
        Return Fad
    End Function
    ''' <summary>
    ''' Adds three combinations for allowable-stress design or four for strength design. Each
    ''' combination gets its own factor collection, and the two Boolean flags passed to AddGuyorSelf
    ''' differ between them. Combos is only added to, never replaced.
    ''' </summary>
    Public Overridable Sub StdWindCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal Stress_ASD As Boolean, SF As Single, IsGuyed As Boolean)
        If Stress_ASD Then
            Combos.Description.Add("  Based upon ASCE 7-05 for ASD Loads (Section 2.4)")
            Dim Facs1 As New ClsLoadFac_Collection
            Facs1.AddDead(1.0) : Facs1.AddWind(1.0)
            Combos.AddGuyorSelf("D+W", True, True, SF, Facs1, IsGuyed)
            Dim Facs As New ClsLoadFac_Collection
            Facs.AddDead(1.0) : Facs.AddLive(0.75) : Facs.AddWind(0.75)
            Combos.AddGuyorSelf("D+0.75*L+0.75*W", True, True, SF, Facs, IsGuyed)
            Dim Facs2 As New ClsLoadFac_Collection
            Facs2.AddDead(0.6) : Facs2.AddWind(1.0)
            Combos.AddGuyorSelf("0.6*D+W", True, False, SF, Facs2, IsGuyed)
        Else
            Combos.Description.Add("  Based upon ASCE 7-05 for Strength Loads (Section 2.3)")
            Dim Facs1 As New ClsLoadFac_Collection
            Facs1.AddDead(1.2) : Facs1.AddWind(0.8)
            Combos.AddGuyorSelf("1.2*D+0.8*W", True, False, SF, Facs1, IsGuyed)
            Dim Facs4 As New ClsLoadFac_Collection
            Facs4.AddDead(1.2) : Facs4.AddLive(1.0) : Facs4.AddWind(1.6)
            Combos.AddGuyorSelf("1.2*D+1.0*L+1.6*W", True, False, SF, Facs4, IsGuyed)
            Dim Facs7 As New ClsLoadFac_Collection
            Facs7.AddDead(0.9) : Facs7.AddWind(1.6)
            Combos.AddGuyorSelf("0.9*D+1.6*W", True, False, SF, Facs7, IsGuyed)
            Dim Facs2 As New ClsLoadFac_Collection
            Facs2.AddDead(1.0) : Facs2.AddWind(1.0)
            Combos.AddGuyorSelf("D+W", False, True, SF, Facs2, IsGuyed)
        End If
    End Sub
End Class
