Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Media
Imports ZalsaDex.Units
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits
Imports MathNet.Numerics

<Serializable>
Public Class EQ_NBCC15
    Inherits EQ_NBCC10
    Implements ISeismicStandard
    ''' <summary>
    ''' Period that Ta uses in place of the FEA first-mode period when it is greater than zero;
    ''' after construction only Mv assigns it, and a call to Mv with no argument sets it back to 0.
    ''' </summary>
    Protected TaOverride As Double

    Public Overrides Property Title() As String
    Public Overrides Property TitleUI() As UIEntry

#Region " UI Entries "
    Public Overridable Property SA_50 As Units.Dimensionless
    Public Overridable Property SA_100 As Units.Dimensionless

    Dim _PGA As Double
    ''' <summary>
    ''' Setting PGA runs Validate at once, so the constructor's PGA = 0 already triggers a full
    ''' validation pass.
    ''' </summary>
    Public Property PGA As Double
        Get
            Return _PGA
        End Get
        Set(value As Double)
            _PGA = value
            Validate()
        End Set
    End Property
    Public Property PGAUI As UIEntry

    Private Property PGV As Double
#End Region


    ''' <summary>
    ''' The order of this array is the order of the inputs; the Sa entries run from 0.2 s up to 10.0
    ''' s, followed by PGA and the factors shared with the base class.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI,
                                 SA_02,
                                 SA_05,
                                 SA_10,
                                 SA_20,
                                 SA_50,
                                 SA_100,
                                 PGAUI,
                                 IEUI,
                                 SiteClassUI,
                                 RdUI,
                                 RoUI,
                                 Fac_Live,
                                 Fac_Oper}
        End Get
    End Property

    ''' <summary>
    ''' Clears every error first so that only failures from this pass remain, then adds checks that
    ''' Sa(5.0), Sa(10.0) and PGA are strictly positive on top of the base checks.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        MyBase.Validate()
        ' The ?. skips these checks while SA_50 or SA_100 is still Nothing, as happens if Validate
        ' runs before the constructor has created them.
        SA_50?.Places5.ValueMeets(">", 0)
        SA_100?.Places5.ValueMeets(">", 0)
        ValueMeets("PGA", PGA, ">", 0, PublicUnits.Unit.None.Places3, Header)

        RaisePropertyChangedAll()
    End Sub

    ''' <summary>
    ''' The defaults set here (IE 1.3, site class D, Rd and Ro 1) match the default values passed to
    ''' LineIO in FileIO.
    ''' </summary>
    Sub New()
        Title = "Standard: NBCC 2015"
        TitleUI = New UIEntry(Me, "Title", UITypes.Title, PublicUnits.Unit.String, Title, "National Building Code of Canada 2015", "TitleUI") With {.Description = Title}

        SA_50 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(5.0)", "Spectral Response Acceleration at 5.0 Sec Period", "Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", Sign.UnSigned, "SA_50")
        SA_100 = New Units.Dimensionless(Me, $"S{Html.Subscript("a")}(10.0)", "Spectral Response Acceleration at 10.0 Sec Period", "Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", Sign.UnSigned, "SA_100")

        PGAUI = New UIEntry(Me, "PGA", UITypes.DoubleU, PublicUnits.Unit.None.Places3, "PGA", "Values for Spectral response accelerations can be found in NBCC Table C-2 for various locations throughout Canada.", "PGAUI") With {.Description = "Peak Ground Accel Expressed as a ratio to Gravitational Accel"}
        ' A TaOverride of 0 means Ta takes its period from the FEA model.
        TaOverride = 0
        IE = 1.3
        SiteClass = "D"
        PGA = 0
        PGV = 0

        Rd = 1
        Ro = 1

        Code_Seismic = "Code_Seismic_NBCC15"
        Header = "Seismic NBCC 2015"
        FileIOHeader = "NBCC15."

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Copies the inputs one by one into a new instance; assigning EQ.PGA runs Validate on the
    ''' copy. TaOverride is not copied, so the copy's Ta starts from the FEA period.
    ''' </summary>
    Public Function Clone() As EQ_NBCC15
        Dim EQ As New EQ_NBCC15

        EQ.Title = Title

        EQ.SA_02.Value = SA_02.Value
        EQ.SA_05.Value = SA_05.Value
        EQ.SA_10.Value = SA_10.Value
        EQ.SA_20.Value = SA_20.Value
        EQ.SA_50.Value = SA_50.Value
        EQ.SA_100.Value = SA_100.Value

        EQ.SiteClass = SiteClass
        EQ.IE = IE
        EQ.Rd = Rd
        EQ.Ro = Ro

        EQ.PGA = PGA
        EQ.PGV = PGV

        CloneBase(EQ.With())
        Return EQ.With()
    End Function

    ''' <summary>
    ''' Each key is the caller's prefix plus FileIOHeader plus the field name, so a prefix of "EQ."
    ''' gives "EQ.NBCC15.SA_50"; the last argument of each LineIO call is its default value.
    ''' </summary>
    Overrides Sub FileIO(prefix As String)
        prefix = prefix & FileIOHeader

        SA_02.Places5.LineIO($"{prefix}SA_02", 0.0)
        SA_05.Places5.LineIO($"{prefix}SA_05", 0.0)
        SA_10.Places5.LineIO($"{prefix}SA_10", 0.0)
        SA_20.Places5.LineIO($"{prefix}SA_20", 0.0)
        SA_50.Places5.LineIO($"{prefix}SA_50", 0.0)
        SA_100.Places5.LineIO($"{prefix}SA_100", 0.0)

        LineIO($"{prefix}PGA", PGA, 0.0)

        LineIO($"{prefix}IE", IE, 1.3)
        LineIO($"{prefix}SITECLASS", SiteClass, "D")

        LineIO($"{prefix}Rd", Rd, 1.0)
        LineIO($"{prefix}Ro", Ro, 1.0)

        Fac_Live.Places3.LineIO($"{prefix}FAC_LIVE", 0.6)
        Fac_Oper.Places3.LineIO($"{prefix}FAC_OPER", 0.6)
    End Sub

    ''' <summary>
    ''' Piecewise-linear lookup on a PGAref grid that starts at lowerBound and steps by 0.1, with
    ''' values(k) at lowerBound + k·0.1; outside the bounds the end values are held. For example,
    ''' PGAref 0.25 gives index 1, so Site Class D in F02 interpolates between 1.09 at 0.2 and 1.00
    ''' at 0.3 and returns 1.045.
    ''' </summary>
    Private Function CalculateSiteCoefficient(PGAref As Double, lowerBound As Double, upperBound As Double, values() As Double) As Double
        Dim Fac As Double

        If PGAref <= lowerBound Then
            Fac = values(0)
        ElseIf PGAref >= upperBound Then
            Fac = values.Last()
        Else
            ' Math.Floor picks the grid point at or below PGAref; because PGAref is below
            ' upperBound on this branch, index + 1 is at most 4 and stays inside the five-value
            ' arrays the callers pass.
            Dim index As Integer = Math.Floor((PGAref - lowerBound) / 0.1)
            Dim lowerValue As Double = values(index)
            Dim upperValue As Double = values(index + 1)
            Fac = ValretroFunctions.Interpolate_LinLin(lowerBound + index * 0.1, PGAref, lowerBound + (index + 1) * 0.1, lowerValue, upperValue)
        End If

        Return Fac
    End Function

    ''' <summary>
    ''' Site coefficient for the 0.2 s period: classes A, B and C are constants, D and E are
    ''' interpolated on PGAref, and any other class, F included, gives 0. F05 through F100 follow
    ''' the same pattern with their own tables.
    ''' </summary>
    Private Function F02() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.69
            Case "B"
                Fac = 0.77
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.24, 1.09, 1, 0.94, 0.9})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.64, 1.24, 1.05, 0.93, 0.85})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(0.2)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.B]", Fac, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    Private Function F05() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.57
            Case "B"
                Fac = 0.65
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.47, 1.3, 1.2, 1.14, 1.1})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {2.47, 1.8, 1.48, 1.3, 1.17})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(0.5)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.C]", Fac, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    Private Function F10() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.57
            Case "B"
                Fac = 0.63
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.55, 1.39, 1.31, 1.25, 1.21})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {2.81, 2.08, 1.74, 1.53, 1.39})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(1.0)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.D]", Fac, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    Private Function F20() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.58
            Case "B"
                Fac = 0.63
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.57, 1.44, 1.36, 1.31, 1.27})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {2.9, 2.24, 1.92, 1.72, 1.58})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(2.0)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.E]", Fac, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    Private Function F50() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.61
            Case "B"
                Fac = 0.64
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.58, 1.48, 1.41, 1.37, 1.34})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {2.93, 2.4, 2.14, 1.96, 1.84})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(5.0)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.F]", Fac, "NONE", PublicUnits.Unit.None.Places2)
    End Function

    Private Function F100() As Parameter
        Dim Fac As Double

        Select Case SiteClass
            Case "A"
                Fac = 0.67
            Case "B"
                Fac = 0.69
            Case "C"
                Fac = 1
            Case "D"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {1.49, 1.41, 1.37, 1.34, 1.31})
            Case "E"
                Fac = CalculateSiteCoefficient(PGAref, 0.1, 0.5, {2.52, 2.18, 2.0, 1.88, 1.79})
            Case Else
                Fac = 0
        End Select

        Return New Parameter("F(10.0)", $"Site Coefficient based upon {PGAref()} [{Ref.Tbl} 4.1.8.4.G]", Fac, "NONE", PublicUnits.Unit.None.Places2)
    End Function

    ''' <summary>
    ''' Fa is the 0.2 s coefficient under another name; UseSimplified reads it for its first check.
    ''' </summary>
    Private Function Fa() As Parameter
        Return F02()
    End Function

    Private Function Fv() As Parameter
        Return F10()
    End Function

    ''' <summary>
    ''' StackHt is scaled by 0.304801 so the result can be compared with the 60 m limit in
    ''' UseSimplified.
    ''' </summary>
    Private Function H() As Double
        Return StackHt() * 0.304801
    End Function

    ' Return spectral acceleratio value using interpolation between periods.  
    Public Overrides Function S(T As Double) As Parameter
        ' Design spectrum F(T)·Sa(T) at the tabulated periods, resolved for T by List_Lookup. The
        ' 999 s point repeats the 10 s value and the 0 s point repeats the 0.2 s value, so periods
        ' beyond either end see a flat value. Rows are listed from the longest period down.
        Dim PeriodsList As New List(Of Object)
        Dim ValuesList As New List(Of Object)

        PeriodsList.Add(999)                : ValuesList.Add(F100() * SA_100.Places3.Value)
        PeriodsList.Add(10)                 : ValuesList.Add(F100() * SA_100.Places3.Value)
        PeriodsList.Add(5)                  : ValuesList.Add(F50() * SA_50.Places3.Value)
        PeriodsList.Add(2)                  : ValuesList.Add(F20() * SA_20.Places3.Value)
        PeriodsList.Add(1)                  : ValuesList.Add(F10() * SA_10.Places3.Value)
        PeriodsList.Add(0.5)                : ValuesList.Add(F05() * SA_05.Places3.Value)
        ' If F(0.2)·Sa(0.2) = 0.60 and F(0.5)·Sa(0.5) = 0.66, both the 0 s and 0.2 s points become
        ' 0.66.
        Dim SA_MaxVal As Double = Math.Max(F02() * SA_02.Places3.Value, F05() * SA_05.Places3.Value)
        PeriodsList.Add(0.2)                : ValuesList.Add(SA_MaxVal)
        PeriodsList.Add(0)                  : ValuesList.Add(SA_MaxVal)

        Dim Val As Double = ValretroFunctions.List_Lookup(PeriodsList.ToListOfDouble, ValuesList.ToListOfDouble, T)
        Return New Parameter($"S({Ta()})", $"Design Spectral acceleration values [{Ref.Sec}4.1.8.4(9)]", Val, "NONE", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' FEA must already be set unless TaOverride is positive, because otherwise the period comes
    ''' from the model's lowest first-mode period.
    ''' </summary>
    Protected Function Ta() As Parameter
        Return New Parameter(Html.Subscript("T", "a"), "Lowest period of First mode of vibration", If(TaOverride > 0, TaOverride, FEA.DynModes.MinPeriodFirstMode.Period), "NONE", PublicUnits.Unit.Dynamic.Period)
    End Function

    ''' <summary>
    ''' Picks the PGA used in the site coefficient tables: 0.8·PGA when Sa(0.2)/PGA is below 2,
    ''' otherwise PGA itself. For example, Sa(0.2) = 0.50 with PGA = 0.30 gives a ratio of 1.67, so
    ''' PGAref = 0.24.
    ''' </summary>
    Private Function PGAref() As Parameter
        If SA_02.Places5 / PGA < 2.0 Then
            Return New Parameter(Html.Subscript("PGA", "ref"), $"Used in Tables 4.1.8.4B-I, Since {SA_02}/PGA < 2 --> 0.8•PGA", 0.8 * PGA, PublicUnits.Unit.None.Places3, "ENGLISH")
        Else
            Return New Parameter(Html.Subscript("PGA", "ref"), $"Used in Tables 4.1.8.4B-I, Since {SA_02}/PGA >= 2 --> PGA", PGA, PublicUnits.Unit.None.Places3, "ENGLISH")
        End If
    End Function

    ''' <summary>
    ''' Higher mode factor chosen by the ratio Sa(0.2)/Sa(5.0): 1.0 at or below 5, the 65 curve at
    ''' or above 65, and linear interpolation between the curves for 5, 20, 40 and 65, each of which
    ''' depends on Ta. With a ratio of 30 and Ta = 2.5 s, Mv20 = 1.18 and Mv40 = 1.75, giving 1.18 +
    ''' 0.5·0.57 = 1.465.
    ''' </summary>
    Protected Overridable Function Mv(Optional _TaOverride As Double = 0) As Parameter
        ' Stored before any Ta() call below so the curves use the override; the default 0 clears
        ' any earlier override.
        TaOverride = _TaOverride

        '     Higher Mode Factor 
        Dim Mset As String = Html.Subscript("M", "v")
        Dim Ratio As New Parameter("Ratio", $"Ratio used for {Mset}: {SA_02}/{SA_50}", SA_02.Places5 / SA_50.Places5, PublicUnits.Unit.None.Places3, "ENGLISH")
        Dim Val As Double
        If Ratio <= 5.0 Then
            Val = 1.0
        ElseIf Ratio >= 65.0 Then
            Val = Mv65()
        Else    ' Between 5 and 65
            If Ratio <= 20.0 Then
                Val = ValretroFunctions.Interpolate_LinLin(5.0, Ratio, 20.0, Mv05, Mv20)
            ElseIf Ratio <= 40.0 Then
                Val = ValretroFunctions.Interpolate_LinLin(20.0, Ratio, 40.0, Mv20, Mv40)
            ElseIf Ratio <= 65.0 Then
                Val = ValretroFunctions.Interpolate_LinLin(40.0, Ratio, 65.0, Mv40, Mv65)
            End If
        End If

        ' The ratio is attached as OutputPre so that it travels with the returned factor into the
        ' report.
        Dim out As New ClsOutput_Collection
        out.Add(Ratio)

        Return New Parameter(Mset, "Higher Mode Factor  ['Other System' per Table 4.1.8.11]", Val, "NONE", PublicUnits.Unit.None.Places3) With {.OutputPre = out}
    End Function

    Private Function Mv05() As Double
        Return 1.0
    End Function

    ''' <summary>
    ''' Curve for a ratio of 20: 1.0 up to Ta = 1 s, 1.18 from 2 s, and linear in between (Ta = 1.5
    ''' s gives 1.09).
    ''' </summary>
    Private Function Mv20() As Double
        If Ta() >= 2.0 Then
            Return 1.18
        ElseIf Ta() <= 1.0 Then
            Return 1.0
        Else
            Return ValretroFunctions.Interpolate_LinLin(1.0, Ta(), 2.0, 1.0, 1.18)
        End If
    End Function

    ''' <summary>
    ''' Curve for a ratio of 40: 1.0 up to 0.5 s, rising to 1.19 at 1 s and to 1.75 at 2 s, constant
    ''' beyond that.
    ''' </summary>
    Private Function Mv40() As Double
        If Ta() >= 2.0 Then
            Return 1.75
        ElseIf Ta() <= 0.5 Then
            Return 1.0
        ElseIf Ta() <= 1.0 Then
            Return ValretroFunctions.Interpolate_LinLin(0.5, Ta(), 1.0, 1.0, 1.19)
        Else
            Return ValretroFunctions.Interpolate_LinLin(1.0, Ta(), 2.0, 1.19, 1.75)
        End If
    End Function


    ''' <summary>
    ''' Curve for a ratio of 65: same break points as Mv40 but reaching 1.55 at 1 s and 2.25 at 2 s;
    ''' Mv also uses it for every ratio above 65.
    ''' </summary>
    Private Function Mv65() As Double
        If Ta() >= 2.0 Then
            Return 2.25
        ElseIf Ta() <= 0.5 Then
            Return 1.0
        ElseIf Ta() <= 1.0 Then
            Return ValretroFunctions.Interpolate_LinLin(0.5, Ta(), 1.0, 1.0, 1.55)
        Else
            Return ValretroFunctions.Interpolate_LinLin(1.0, Ta(), 2.0, 1.55, 2.25)
        End If
    End Function

    ''' <summary>
    ''' True when IE·Fa·Sa(0.2) is below 0.35, or when the height is below 60 and Ta is below 2 s.
    ''' The explanation lines are always built, but they are copied into _Output only when the
    ''' caller passes a collection.
    ''' </summary>
    Protected Overridable Function UseSimplified(Optional ByRef _Output As ClsOutput_Collection = Nothing) As Boolean
        Dim Output As New ClsOutput_Collection
        Output.AddLine("Verify that Equivalent Static Force Procedure can be Used {4.1.8.11}")

        ' For example, IE 1.3, Fa 1.0 and Sa(0.2) 0.25 give 0.325, so Check1 passes.
        Dim Param1 As New Parameter("Param1", $"Parameter per 4.1.8.7(a)  IE•{Fa()}•{SA_02}", IE * Fa() * SA_02.Places5, PublicUnits.Unit.None.Places3, "NONE")
        Output.Add(Param1)

        Dim Chk1 As New Units.Boolean(Me, "Check1", "Is Param1 < 0.35  [Para 4.1.8.7(a)]", Nothing, "UseSimplified") With {.Value = Param1 < 0.35}
        ' VB's And evaluates both sides, so Ta(), and therefore FEA, is read even when the height
        ' check fails.
        Dim Chk2 As New Units.Boolean(Me, "Check2", $"Is h < 60 m And {Ta()} < 2 sec?", Nothing, "UseSimplified") With {.Value = H() < 60.0 And Ta() < 2.0}
        Output.Add(Chk1, Chk2)
        Output.AddBlank()

        Dim RtnValue As Boolean
        If Chk1 Or Chk2 Then
            Output.AddLine("Since either Check1 Or Check2 are true, the structure can be analyzed ", Colors.Green)
            Output.AddLine("using the equivalent Static Force procedure described in 4.1.8.11", Colors.Green)
            Output.AddBlank()
            RtnValue = True
        Else
            Output.AddLine("Since neither Check1 Or Check2 are true, the structure can Not be analyzed")
            Output.AddLine("using the simplified procedure.  A response spectrum analysis will be performed.")
            RtnValue = False
        End If

        If _Output IsNot Nothing Then _Output.Add(Output)

        Return RtnValue
    End Function

    ''' <summary>
    ''' _FEA is stored before UseSimplified runs because Ta, and so both checks, read FEA. The
    ''' echoed inputs and site coefficients are written before the branch, so they appear even for
    ''' Site Class F, where no loads are produced.
    ''' </summary>
    Public Overrides Function Calculations(_FEA As ClsRisFEA) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        FEA = _FEA

        Dim SimpleOutput As New ClsOutput_Collection
        Dim Simplified As Boolean = UseSimplified(SimpleOutput)

        Dim subHeader = Header.Replace("Seismic Loads", "").Trim()
        Dim OutputHdr = $"Seismic Loads per NBCC {subHeader}"
        Dim OutputTitle = $"National Building Code of Canada (NBCC) {subHeader} Seismic Analysis"
        Dim OutputNote = If(Simplified, "All seismic loads are based upon the lowest period calculated for Mode 1.", "")
        Output.AddHdr(0, OutputHdr, OutputTitle, OutputNote, "NEUTRAL")

        Output.AddBlank()

        Output.Add(InputEcho)
        Output.Add(Ta, PGAref, F02, F05, F10, F20, F50, F100)
        Output.AddBlank()
        Output.Add(SimpleOutput)

        ' Site Class F ends here with a message only; F02 through F100 return 0 for it.
        If SiteClass = "F" Then
            Output.AddLine("Site Class F requires a site-specific evaluation {Table 4.1.8.4.A}; the site coefficients are not defined here.", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
        ElseIf Simplified Then
            Output.Add(CalculationsSimplified(_FEA))
        Else
            Output.Add(CalculationsDetailed(_FEA))
        End If

        Return Output.With()
    End Function

    ''' <summary>
    ''' Equivalent static force procedure: collects the weight and mid-height of each cylinder
    ''' element, computes base shear V and top force Ft, then spreads V − Ft over those elements in
    ''' proportion to W·h and adds the loads to SeismicLoads.
    ''' </summary>
    Function CalculationsSimplified(_FEA As ClsRisFEA) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        FEA = _FEA

#Region " Higher Mode Factor "
        Output.Add(Mv)
#End Region

#Region " Process Structure Members "
        Dim Wtot_lb As Double = 0.0
        Dim Hx_in As New List(Of Double)
        Dim Wx_Hx_in_lb As New List(Of Double)
        Dim Wx_lb As New List(Of Double)
        Dim HTx_in As New List(Of Object)
        Dim MembIdx As New List(Of Integer)

        Dim W As Parameter

        ' FEA.Members(i) and FEA.RisElems(i) are paired by position.
        For i = 0 To FEA.RisElems.Count - 1
            Dim memb = FEA.Members(i)
            Dim ele = FEA.RisElems(i)
            Dim Ht_Top_in = ele.Elevation
            ' An element spans from the elevation given by ElBot up to its own Elevation; its
            ' weight is placed at the midpoint of that span.
            Dim Ht_Bot_in = FEA.RisElems.ElBot(ele)
            Dim Ht_Mid_in = 0.5 * (Ht_Top_in + Ht_Bot_in)
            Dim Len_in = Ht_Top_in - Ht_Bot_in

            ' Only CYLINDER and MODIFIED CYLINDER members contribute weight and receive loads; all
            ' other members are skipped.
            If memb.MembType = "CYLINDER" Or
               memb.MembType = "MODIFIED CYLINDER" Then
                ' Weight is the effective mass per inch times the member length in inches.
                Dim Wi_lb = FEA.Masses.EffMembMass_lb_per_in(memb.Num, FEA.Members, FEA.Joints) * memb.L.Inches
                Wtot_lb += Wi_lb

                Wx_lb.Add(Wi_lb)
                Hx_in.Add(Ht_Mid_in)
                Wx_Hx_in_lb.Add(Wi_lb * Ht_Mid_in)
                HTx_in.Add(Len_in)
                MembIdx.Add(i)
            End If
        Next

        W = New Parameter("W", "Total Weight of Structure", Wx_lb.Sum(), Unit.Force.Lb_N, "ENGLISH")
        Dim Vmin As Parameter
        ' V = S(Ta)·Mv·IE·W/(Rd·Ro); Vmin uses S(2.0) in place of S(Ta), and V below takes the
        ' larger. Each Mv() call here resets TaOverride to 0.
        Dim Base_Shear = New Parameter(Html.Subscript("V", "1"), $"Minimum Lateral Force: {S(Ta)}*{Mv()}*{IEUI}*{W}/({RdUI}*{RoUI}) [4.1.8.11(2)]", S(Ta).Value * Mv() * IE * W / (Rd * Ro), Unit.Force.Lb_N, "ENGLISH")
        Vmin = New Parameter(Html.Subscript("V", "min"), $"V not less than: S(2.0)*{Mv()}*{IEUI}*{W}/({RdUI}*{RoUI}) [4.1.8.11(2c)]", S(2.0).Value * Mv() * IE * W / (Rd * Ro), Unit.Force.Lb_N, "ENGLISH")

        Dim Vbase = New Parameter("V", $"The greater of {Base_Shear} or {Vmin}", Math.Max(Base_Shear.Value, Vmin.Value), Unit.Force.Lb_N, "ENGLISH")

        Dim Ft1 = New Parameter(Html.Subscript("F", "t1"), $"Force acting at the top of the structure: 0.07*{Ta()}*{Vbase}", 0.07 * Ta() * Vbase.Value, Unit.Force.Lb_N, "ENGLISH")
        Dim Ftmax = New Parameter(Html.Subscript("F", Html.Subscript("t", "max")), $"Ft need not exceed 0.25*V", 0.25 * Vbase.Value, Unit.Force.Lb_N, "ENGLISH")

        ' Ft is zero for Ta below 0.7 s; otherwise it is the smaller of 0.07·Ta·V and 0.25·V. For
        ' Ta = 1.0 s and V = 10000 lb, Ft1 = 700 and Ftmax = 2500, so Ft = 700 lb.
        Dim Ft = If(Ta() < 0.7,
                New Parameter(Html.Subscript("F", "t"), $"Since {Ta()} < 0.7 sec, then {Html.Subscript("F", "t")} can be taken as zero [4.1.8.11(7)]", 0.0, Unit.None.Places2, "ENGLISH"),
                New Parameter(Html.Subscript("F", "t"), $"The lessor of {Ft1} or {Ftmax}", Math.Min(Ft1, Ftmax), Unit.Force.Lb_N, "ENGLISH"))
        Output.Add(S(Ta), W, Base_Shear, Vmin, Vbase, Ft1, Ftmax, Ft)

        ' Ft is applied at the first joint in FEA.Joints, taken as the top of the structure.
        If Ft > 0 Then SeismicLoads.AddJointLd("Seismic Ft Load at top", FEA.Joints(0).Num, Ft, "Seismic")

        Dim SummWxHx_ = Wx_Hx_in_lb.Sum()
        Dim SummFx_ As New List(Of Double)
        For i = 0 To MembIdx.Count - 1
            Dim Wx_Hx = Wx_Hx_in_lb(i)

            ' Fx = (V − Ft)·Wx·hx/Σ(Wx·hx), so the Fx values add up to V − Ft; dividing by the
            ' element length turns each one into a uniform load along the element.
            Dim Fx_lb As Double = (Vbase - Ft) * Wx_Hx / SummWxHx_
            SummFx_.Add(Fx_lb)
            Dim Px_lb_per_ft As Double = Fx_lb / HTx_in(i)

            SeismicLoads.AddMembUni_lb_per_ft("Seismic Load", FEA.Members(MembIdx(i)).Num, Px_lb_per_ft, "Seismic")
        Next
#End Region

        ' Add summation values to lists
        Wx_lb.Add(Wx_lb.Sum())
        ' The totals are appended only after the load loop has finished reading the lists, so they
        ' affect nothing except the last row of the table.
        SummFx_.Add(SummFx_.Sum())
        Wx_Hx_in_lb.Add(Wx_Hx_in_lb.Sum())

#Region "Output"
        Dim Hx = Html.Subscript("h", "x")
        Dim Wx = Html.Subscript("W", "x")
        Dim Fx = Html.Subscript("F", "x")
        Dim out As New Reports.Add.ClsTableData(Me, 1, "Seismic Load")

        out.Cols.AddDouble(Hx, , Unit.Elevation.Places3, Hx_in)
        out.Cols.AddDouble(Wx, , Unit.Force.Lb_N, Wx_lb)
        out.Cols.AddDouble($"{Wx}•{Hx}", , Unit.Moment.Lbft_Nm, Wx_Hx_in_lb)
        out.Cols.AddDouble(Fx, , Unit.Force.Lb_N, SummFx_)
        out.Notes.AddLine($"{Fx}  = ({Vbase}-{Ft})•{Wx}•{Hx} / (Summation({Wx}•{Hx}))  [4.1.8.11]")
        Output.Add(out.Output())
#End Region

        Return Output
    End Function

    ''' <summary>
    ''' Response spectrum procedure: tabulates F·Sa from 0 s upward, scales the modal response by
    ''' RdFac·IE/(Rd·Ro), and takes SeismicLoads from the response collection, replacing whatever it
    ''' held before.
    ''' </summary>
    Function CalculationsDetailed(_FEA As ClsRisFEA) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        FEA = _FEA

        Dim EqResp As New ClsEQ_Response_Collection

        With EqResp
            .Clear()

            ' The 0 s point repeats the 0.2 s value and the 9.0E+99 point repeats the 10 s value,
            ' which holds the spectrum flat at both ends. As in S(T), the 0.2 s point here is
            ' the greater of F(0.2)·Sa(0.2) and F(0.5)·Sa(0.5).
            Dim SA_MaxVal As Double = Math.Max(F02() * SA_02.Places5.Value, F05() * SA_05.Places5.Value)
            .Add(0.0, SA_MaxVal)
            .Add(0.2, SA_MaxVal)
            .Add(0.5, F05() * SA_05.Places5)
            .Add(1.0, F10() * SA_10.Places5)
            .Add(2.0, F20() * SA_20.Places5)
            .Add(5.0, F50() * SA_50.Places5)
            .Add(10.0, F100() * SA_100.Places5)
            .Add(9.0E+99, F100() * SA_100.Places5)

            Output.Add(.Generate_Output())

        End With

#Region "NBCC 15"

        Output.AddBlank()
        Output.AddLine("Determine Factor to be applied to response spectrum loads:")
        Dim Factor1 As Parameter
        ' With Rd at least 1.5, RdFac = max(min(1, 2·S(0.2)/(3·S(Ta))), min(1, S(0.5)/S(Ta))). For
        ' S(0.2) = 0.6, S(0.5) = 0.45 and S(Ta) = 0.5, Fac1 = 0.8 and Fac2 = 0.9, giving 0.9;
        ' otherwise RdFac is 1.
        If SiteClass <> "F" AndAlso Rd >= 1.5 Then
            Dim Fac1 = New Parameter("Fac1", "2•S(0.2) / [3•S(Ta)] <= 1", Math.Min(1.0, 2.0 * S(0.2) / (3 * S(Ta))), Unit.None.Places3, "ENGLISH")
            Dim Fac2 = New Parameter("Fac2", "S(0.5) / S(Ta) <= 1", Math.Min(1.0, S(0.5) / S(Ta)), Unit.None.Places3, "ENGLISH")
            Factor1 = New Parameter("RdFac", "Max(Fac1, Fac2) [4.1.8.12(6)]", Math.Max(Fac1, Fac2), Unit.None.Places3, "ENGLISH")

            Output.AddLine($"Since the Site Class is not F and {RdUI}≥1.5, then must multiply loads by factor.")
            Output.Add(Fac1, Fac2, Factor1)
        Else
            Factor1 = New Parameter("RdFac", $"Not Applicable  [4.1.8.12(6)]", 1.0, Unit.None.Places3, "ENGLISH")
            Output.Add(Factor1)
        End If

        ' Factor = RdFac·IE/(Rd·Ro); for example, RdFac 0.9, IE 1.3, Rd 2 and Ro 1.3 give 0.9·0.5
        ' = 0.45.
        Dim Factor2 = New Parameter("IeFac", $"{IE}/({RdUI}•{RoUI})  [4.1.8.12(7)]", IE / (Rd * Ro), Unit.None.Places3, "ENGLISH")
        Dim Factor = New Parameter("Factor", $"Factor for Response Spectrum Loads: {Factor1}•{Factor2}", Factor1 * Factor2, Unit.None.Places3, "ENGLISH")

        Output.Add(Factor2, Factor)
#End Region
        Output.AddBlank()
        Output.Add(EqResp.RespSpect(FEA, Factor))

        ' The loads built by RespSpect replace SeismicLoads outright, whereas the simplified path
        ' adds to it.
        SeismicLoads = EqResp.SeismicLoads

        Return Output
    End Function

End Class
