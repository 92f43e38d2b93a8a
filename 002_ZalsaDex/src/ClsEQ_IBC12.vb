' Computes seismic base shear for a riser's FEA model under the IBC 2012 seismic standard, spreads
' it over the model's CYLINDER and MODIFIED CYLINDER members, and turns every step into report
' output. User inputs (risk category, site class, S1, Ss, Ra, Tl) give the site coefficients Fa
' and Fv from tables keyed by site class. Those coefficients give Sms and Sm1, then Sds and Sd1,
' which drive the response coefficient Cs (clamped between Csmin and Csmax) and the base shear V =
' Cs·Wt. Calculations must receive the FEA model first, because period, weights, heights and
' member loads all read the FEA field it sets. Csmax writes the shared T_Override field that T()
' reads, so an override period passed to Csmax changes later T() results until Csmax is called
' again.
Imports MathNet.Numerics.Distributions
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.PublicConst

<Serializable>
Public Class ClsEQ_IBC12
    Inherits EQBase
    Implements ISeismicStandard

    ''' <summary>
    ''' Set to "IBC12" in the constructor; FileIO inserts it between the caller's prefix and each
    ''' key, so this standard's settings get their own key names.
    ''' </summary>
    Property FilePrefix As String
    Dim TT_Text_Cat As String
    Dim TT_Text_SiteClass As String
    ''' <summary>
    ''' Ss breakpoints: each position matches the same position in the list rows of
    ''' FaSiteClassValues.
    ''' </summary>
    Protected FaColumnHeaders As List(Of Double)
    ''' <summary>
    ''' Values are mixed: a single Double for classes whose coefficient does not depend on Ss (A and
    ''' B), and a List(Of Double) with one entry per header for C, D and E. Fa tests the runtime
    ''' type to choose between them.
    ''' </summary>
    Protected FaSiteClassValues As Dictionary(Of String, Object)
    ''' <summary>
    ''' S1 breakpoints, paired by position with the list rows of FvSiteClassValues.
    ''' </summary>
    Protected FvColumnHeaders As List(Of Double)
    Protected FvSiteClassValues As Dictionary(Of String, Object)
    ''' <summary>
    ''' Written by every Csmax call (0 when no override is passed) and read by T(); a nonzero value
    ''' replaces the FEA first-mode period.
    ''' </summary>
    Dim T_Override As Double

#Region "User Input Parameters"

#Region "Title"
    Overridable Property Title As String
    Overridable Property TitleUI As UIEntry
#End Region

#Region "Risk Category"
    ''' <summary>
    ''' Every assignment runs Validate, including those made by Defaults, Clone and
    ''' CalculationHeader.
    ''' </summary>
    Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            _Category = value
            Validate()
        End Set
    End Property
    Dim _Category As String

    Public ReadOnly Property CategoryList As List(Of String)
        Get
            ' A new list is built on each read; Ie, CatShort and Cat1Sec compare Category against
            ' these same strings.
            Return New List(Of String) From {"I", "II", "III", "IV"}
        End Get
    End Property

    Public Property CategoryUI As UIDropDown
    ''' <summary>
    ''' Builds a new Units.String holding the Category value current at call time, so report output
    ''' is a snapshot rather than a live binding.
    ''' </summary>
    Protected Function CategoryParam() As Units.String
        Dim _CategoryParam = New Units.String(Me, CategoryUI.Header, CategoryUI.Description, Nothing, "CategoryParam")
        _CategoryParam.Value = Category

        Return _CategoryParam
    End Function

#End Region

#Region "Site Class"
    Property SiteClass As String
        Get
            Return _SiteClass
        End Get
        Set(value As String)
            ' Also the key into both coefficient tables, so a value outside their keys makes Fa
            ' and Fv return 0.
            _SiteClass = value
            Validate()
        End Set
    End Property
    Dim _SiteClass As String


    Public ReadOnly Property SiteClassList As List(Of String)
        Get
            ' These five choices are exactly the keys of FaSiteClassValues and FvSiteClassValues.
            Return New List(Of String) From {"A", "B", "C", "D", "E"}
        End Get
    End Property

    Public Property SiteClassUI As UIDropDown
    Protected Function SiteClassParam() As Units.String
        Dim _SiteClassParam = New Units.String(Me, SiteClassUI.Header, SiteClassUI.Description, Nothing, "SiteClassParam")
        _SiteClassParam.Value = SiteClass

        Return _SiteClassParam
    End Function

#End Region

#Region "Ground Acceleration S1, Ss"
    Overridable Property S1 As Units.Dimensionless
    Overridable Property Ss As Units.Dimensionless
#End Region

#Region "Response Modification Coefficients, Ra"
    Property Ra As Units.Dimensionless
#End Region

#Region "Long-period transition period, Tl"
    ''' <summary>
    ''' Compared against the structure period in Csmax to choose between the two upper-bound
    ''' formulas; the setter validates like Category and SiteClass.
    ''' </summary>
    Property Tl As Double
        Get
            Return _Tl
        End Get
        Set(value As Double)
            _Tl = value
            Validate()
        End Set
    End Property
    Dim _Tl As Double
    Property TlUI As UIEntry
#End Region

#Region "Use 2 Period Response Spectrum"
    Property Use2Period As Units.Boolean
#End Region

#End Region

    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            ' Use2Period is not in this list; it is read only by TlUI's visibility function.
            Dim ents = New IEntry() {TitleUI, CategoryUI, SiteClassUI, S1, Ss, Ra, TlUI, Fac_Live, Fac_Oper}
            Return ents
        End Get
    End Property

#Region "Validation"

    ''' <summary>
    ''' Setting DisableValidation before any other work makes nested calls return at once, for
    ''' example from setters fired while change notifications are raised. Errors are always cleared.
    ''' The range checks and RaisePropertyChangedAll run only when GlobalVars.DisableLiftValidation
    ''' is True.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        ClearErrorsAll()
        If Not GlobalVars.DisableLiftValidation Then
            DisableValidation = False
        Else
            ValidateBase()
            IEntryHelper.RaisePropertyChangedAll(Me)
            DisableValidation = False
        End If
    End Sub

    ''' <summary>
    ''' All three inputs must be greater than zero. Ra is then checked against the value recommended
    ''' for the stack type.
    ''' </summary>
    Protected Sub ValidateBase()
        ClearErrorsAll()
        S1.Places3.ValueMeets(">", 0, "", True, False, 0.01)
        Ss.Places3.ValueMeets(">", 0, "", True, False, 0.01)
        Ra.Places3.ValueMeets(">", 0, "", True, False, 0.01)
        ' When Riser is Nothing the null-conditional call yields Nothing, which VB treats as False
        ' in an If, so the self-supported check against 2 is applied.
        If Riser?.IsGuyed() Then
            Ra.Places3.ValueMeets("=", 3, "ASCE 7 recommends 3 for guy wire supported stacks", False, True, 0.01)
        Else
            Ra.Places3.ValueMeets("=", 2, "ASCE 7 recommends 2 for self supported stacks", False, True, 0.01)
        End If
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Construction order matters. The UI entries and S1, Ss and Ra must exist before Defaults
    ''' runs, because the Category and SiteClass setters call Validate and ValidateBase reads those
    ''' three entries.
    ''' </summary>
    Public Sub New()

        Title = "Standard: IBC 2012 (ASCE 7-10)"
        TitleUI = New UIEntry(Me, NameOf(Title),
                              UITypes.Title, PublicUnits.Unit.String,
                              Title, "IBC 2012 International Building Code", "TitleUI")
        TitleUI.Description = Title

        TT_Text_Cat = ValretroFunctions.MultiLine({"Category I:   Low Hazard to human life",
                                               "Category II:  All structures that are Not Category 1, 3 or 4",
                                               "Category III: Critical Structure",
                                               "Category IV:  Essential Structural such as a hospital or school"})
        CategoryUI = New UIDropDown(Me, NameOf(Category),
                                    "Category", TT_Text_Cat, "CategoryUI")
        CategoryUI.Description = "Occupancy Category"
        CategoryUI.BindItemSource = NameOf(CategoryList)

        TT_Text_SiteClass = ValretroFunctions.MultiLine({"Site Classification: ",
                                                     "A: Hard Rock ",
                                                     "B: Rock ",
                                                     "C: Very dense soil And soft rock ",
                                                     "D: Stiff Soil   (if unknown, use D) ",
                                                     "E: Soft Clay soil ",
                                                     "F: Soils requiring site response analysis "})
        SiteClassUI = New UIDropDown(Me, NameOf(SiteClass),
                                     "SiteClass", TT_Text_SiteClass, "SiteClassUI")
        SiteClassUI.Description = "Site Class"
        SiteClassUI.BindItemSource = NameOf(SiteClassList)

        S1 = New Units.Dimensionless(Me,
                                     Html.Subscript("S", "1"),
                                     "Spectral Acceleration for 1 sec. Period",
                                     "(Figs 1615.1(1) through(10))(i.e. 20% entered as 0.2)",
                                     PublicConst.Sign.UnSigned, "S1")
        S1.SetDefaultValue = Units.Dimensionless.From.Places3(0.6)
        Ss = New Units.Dimensionless(Me,
                                     Html.Subscript("S", "s"),
                                     "Spectral Acceleration for Short Period",
                                     "(Figs 1615.1(1) through(10))(i.e. 20% entered as 0.2)",
                                     PublicConst.Sign.Signed, "Ss")
        Ss.SetDefaultValue = Units.Dimensionless.From.Places3(1.57)

        Ra = New Units.Dimensionless(Me,
                                     Html.Subscript("R", "a"),
                                     "Response Modification Coefficient",
                                     "For self supported steel stacks recommend 2, and for guy wire supported stacks recommend 3.  The lower the value the more conservative the design.",
                                     PublicConst.Sign.UnSigned, "Ra")

        ' Assigned through the backing field, so the Tl setter's Validate call is skipped here.
        _Tl = 16
        TlUI = New UIEntry(Me, NameOf(Tl),
                           UITypes.DoubleU, PublicUnits.Unit.Time.Seconds,
                           Html.Subscript("T", "l"),
                           String.Format("This value can be lookup up for a specific location in the US using the ASCE Online hazard map. If the job site is  located outside of the US and your location is not included on these maps, then the most conservative option is to select a higher value for {0}. The equation being followed when T exceeds {1} produces a lower value limit, and so using a high value for {2} such as 16 is a conservative approach.", Html.Subscript("T", "L"), Html.Subscript("T", "L"), Html.Subscript("T", "L")),
                           "TlUI")
        TlUI.Description = "Long-period transition period"
        ' Tl is only shown when the two-period spectrum option is on.
        TlUI.SetVisibility = Function(x As ClsEQ_IBC12) x.Use2Period

        Use2Period = New Units.Boolean(Me, "Use2Period",
                      "Use Two Period Response Response Spectrum",
                      "ASCE 7 recommends that a multi-period design spectrum be used whenever possible, but if it is not available then a 2 period response spectrum can be used.",
                      "Use2Period")

        ' Clearing both caches means the first read of Sm1Input or SmsInput builds the entry and
        ' computes its default from the Fv·S1 or Fa·Ss values current at that moment.
        _Sm1Input = Nothing
        _SmsInput = Nothing

        ' Validation is enabled before Defaults, so the default Category and SiteClass assignments
        ' are validated.
        DisableValidation = False

        'Site Class Value Determination
        FaColumnHeaders = New List(Of Double) From {0.25, 0.5, 0.75, 1.0, 1.25}
        ' Example: site class D with Ss at the 0.5 header reads the paired entry 1.4. Class A
        ' always gives 0.8, whatever Ss is.
        FaSiteClassValues = New Dictionary(Of String, Object) From {
            {"A", 0.8},
            {"B", 1.0},
            {"C", New List(Of Double) From {1.2, 1.2, 1.1, 1.0, 1.0}},
            {"D", New List(Of Double) From {1.6, 1.4, 1.2, 1.1, 1.0}},
            {"E", New List(Of Double) From {2.5, 1.7, 1.2, 0.9, 0.9}}}

        'Site Class Value Determination
        FvColumnHeaders = New List(Of Double) From {0.1, 0.2, 0.3, 0.4, 0.5}
        FvSiteClassValues = New Dictionary(Of String, Object) From {
            {"A", 0.8},
            {"B", 1.0},
            {"C", New List(Of Double) From {1.7, 1.6, 1.5, 1.4, 1.3}},
            {"D", New List(Of Double) From {2.4, 2.0, 1.8, 1.6, 1.5}},
            {"E", New List(Of Double) From {3.5, 3.2, 2.8, 2.4, 2.4}}}

        ' Runs after both tables are built and after every entry ValidateBase touches has been
        ' created.
        Defaults()

        'For Code Defined Calculations

        CsMaxLessTlEqn = "Eqn 12.8-3"
        CsMaxGreaterTlEqn = "Eqn 12.8-4"

        Csmin_044Eqn = "Eqn 15.4-3"
        Csmin_S1Greater0_6Eqn = "Eqn 15.4-4"

        FilePrefix = "IBC12"

        MyBase.Code_Seismic = "Code_Seismic_IBC12"

        Header = "Seismic " & DescriptionShort

    End Sub

    ''' <summary>
    ''' Tl is not reset here, so Clear keeps whatever Tl was last set to.
    ''' </summary>
    Private Sub Defaults()

        Category = "III"
        SiteClass = "D"
        S1.Places3.Value = 0.5
        Ss.Places3.Value = 0.5
        Ra.Places3.Value = 2.0


        Use2Period.Value = True

    End Sub

    Public Sub Clear()
        Defaults()
    End Sub

#End Region

    ''' <summary>
    ''' Builds a fresh instance through the constructor, then overwrites the user inputs. The
    ''' Category and SiteClass assignments each run Validate on the copy.
    ''' </summary>
    Public Function Clone() As ClsEQ_IBC12
        Dim Sis As New ClsEQ_IBC12

        With Sis
            .Title = Title
            .Category = Category
            .SiteClass = SiteClass
            .S1.Value = S1.Value
            .Ss.Value = Ss.Value
            .Ra.Value = Ra.Value
            .Tl = Tl
            .Use2Period.Value = Use2Period.Value

            CloneBase(.With)
        End With

        Return Sis.With
    End Function

#Region "Coefficients of Site Class"

#Region "Fa and Fv"

    ''' <summary>
    ''' Looks up the short-period coefficient by SiteClass. Constant classes return their Double
    ''' directly. List classes are read against FaColumnHeaders using Ss, so with default inputs
    ''' (class D, Ss = 0.5) the result is the 0.5 column's 1.4.
    ''' </summary>
    Function Fa() As Parameter 'Site Coeff for short periods (Eqn 11.4-1)

        'Per Sec 11.4.3

        Dim faNum As Double

        If FaSiteClassValues.ContainsKey(SiteClass) Then
            Dim value As Object = FaSiteClassValues(SiteClass)

            If TypeOf value Is Double Then
                faNum = CType(value, Double)

            ElseIf TypeOf value Is List(Of Double) Then
                ' Interpolate_List receives the headers, the class row and Ss; its final argument
                ' is passed as False.
                faNum = Interpolate_List(FaColumnHeaders, CType(value, List(Of Double)), Ss.Places3, False)

            End If
        Else
            ' Any site class not among the keys, such as F, gives a coefficient of 0. That zero
            ' then carries into Sms and Sds defaults computed from Fa.
            faNum = 0
        End If

        Fa = New Parameter(faNum, Html.Subscript("F", "a"),
                           "Site Coefficient defined in Table 11.4-1",
                           PublicUnits.Unit.None.Places3)

        Exit Function
    End Function

    ''' <summary>
    ''' Mirrors Fa but uses S1 and the Fv table. With class D and S1 = 0.5 (the default), it reads
    ''' the 0.5 column's 1.5.
    ''' </summary>
    Function Fv() As Parameter
        'Per Sec 11.4.3
        Dim fvNum As Double

        If FvSiteClassValues.ContainsKey(SiteClass) Then
            Dim value As Object = FvSiteClassValues(SiteClass)

            If TypeOf value Is Double Then
                fvNum = CType(value, Double)

            ElseIf TypeOf value Is List(Of Double) Then
                fvNum = Interpolate_List(FvColumnHeaders, CType(value, List(Of Double)), S1.Places3, False)

            End If
        Else
            fvNum = 0
        End If

        Fv = New Parameter(fvNum, Html.Subscript("F", "v"),
                           "Site Coefficient defined in Table 11.4-2",
                           PublicUnits.Unit.None.Places3)

        Exit Function
    End Function

#End Region

#End Region

#Region "Coefficient of Importance element = Ie"

    Function Ie() As Parameter

        Dim ieVal As Double

        Select Case Category
            Case "I", "II"
                ieVal = 1.0
            Case "III"
                ieVal = 1.25
            Case Else
                ieVal = 1.5
        End Select

        Ie = New Parameter(ieVal, Html.Subscript("I", "e"), "Importance Factor based upon Category [Table 11.5-1]", PublicUnits.Unit.None.Places3)

        Exit Function
    End Function

#End Region

#Region "File I/O"

    Public Overrides Sub FileIO(ByVal prefix As String) Implements ISeismicStandard.FileIO
        ' With an incoming prefix "P." every key becomes "P.IBC12.<NAME>", for example
        ' "P.IBC12.S1". Each LineIO call pairs a key with a default value.
        prefix = prefix & FilePrefix & "."
        S1.Places3.LineIO(prefix & "S1", 0)
        Ss.Places3.LineIO(prefix & "SS", 0)
        ValretroFileIO.LineIO(prefix & "SITECLASS", SiteClass, "D")
        Ra.Places3.LineIO(prefix & "RA", 2.0)
        ValretroFileIO.LineIO(prefix & "TL", Tl, 16) 'Add these before Category so that the Category creates the error messages and not the S entries if changing from one standard to another
        ValretroFileIO.LineIO(prefix & "CATEGORY", Category, "III")

        Fac_Live.Places3.LineIO(prefix & "FAC_LIVE", 0.6)
        Fac_Oper.Places3.LineIO(prefix & "FAC_OPER", 0.6)

    End Sub

#End Region

#Region "Loads"

#Region "Unique To This Sub"

    ''' <summary>
    ''' Cs before clamping: Sds divided by Ra/Ie. Example: Sds 0.467, Ra 2 and Ie 1.25 give
    ''' 0.467/1.6 ≈ 0.292.
    ''' </summary>
    Protected Overridable Function CsCalc() As Parameter
        'Per 12.8-1
        Return New Parameter(Sds() / (Ra.Places3 / Ie()), Html.Subscript("C", "s_calc"), $"Seismic Response Coeff: {Sds()}/({Ra}/{Ie()}) [Eqn 12.8-2]", PublicUnits.Unit.None.Places3)
    End Function

    ''' <summary>
    ''' Clamps CsCalc between Csmin and Csmax. The upper bound is tested first, so if Csmin ever
    ''' exceeds Csmax, a value above both ends up at Csmax. Csmax is called here without arguments,
    ''' which resets T_Override to 0.
    ''' </summary>
    Protected Overridable Function Cs() As Parameter
        Dim CsVal As Double = CDbl(CsCalc())
        If CsVal > Csmax() Then
            CsVal = CDbl(Csmax())
        ElseIf CsVal < Csmin() Then
            CsVal = CDbl(Csmin())
        End If

        Return New Parameter(CsVal, Html.Subscript("C", "s"), $"{CsCalc()} except that {Csmin()} ≤ {CsCalc()} ≤ {Csmax()}", PublicUnits.Unit.None.Places3)
    End Function

    Protected Property CsMaxLessTlEqn As String
    Protected Property CsMaxGreaterTlEqn As String

    ''' <summary>
    ''' Upper bound on Cs. Either argument left at 0 falls back to the model value: T() for the
    ''' period and Sd1() for the spectral acceleration.
    ''' </summary>
    Protected Function Csmax(Optional _T_Override As Double = 0, Optional Sd1_Override As Double = 0) As Parameter
        'Per 12.8-2 to 12.8-4

        T_Override = _T_Override

        Dim T_Val As Double
        If T_Override.IsNotZero Then
            T_Val = T_Override
        Else
            T_Val = T.Value
        End If

        Dim Sd1_Val As Double

        If Sd1_Override.IsNotZero Then
            Sd1_Val = Sd1_Override
        Else
            Sd1_Val = Sd1.Value
        End If

        Dim CsMaxParam As Parameter
        ' At or below Tl: Sd1/((Ra/Ie)·T). Example: Sd1 0.4, Ra/Ie 1.6 and T 1 s give 0.25.
        If T_Val.IsLessThanOrEqual(Tl, 0.01) Then
            CsMaxParam = New Parameter(Sd1_Val / ((Ra.Places3 / Ie()) * T_Val), Html.Subscript("C", "s_max"),
                                  $"Since {T()} ≤ {TlUI.Parameter}: {Sd1()}/[({Ra}/{Ie()})*T]  {CsMaxLessTlEqn.Brackets()}", PublicUnits.Unit.None.Places3)
        Else
            ' Above Tl the bound falls with T². Example: Sd1 0.4, Tl 16, Ra/Ie 1.6 and T 20 s give
            ' 0.4·16/(1.6·400) = 0.01.
            CsMaxParam = New Parameter(Sd1_Val * Tl / ((Ra.Places3 / Ie()) * T_Val ^ 2), Html.Subscript("C", "s_max"),
                                  $"Since {T()} > {TlUI.Parameter}: {Sd1()}•{TlUI.Parameter}/[{Html.Superscript("T", "2")}•({Ra}/{Ie()})]  {CsMaxGreaterTlEqn.Brackets()}", PublicUnits.Unit.None.Places3)
        End If

        Return CsMaxParam

    End Function

    Protected Property Csmin_044Eqn As String
    Protected Property Csmin_S1Greater0_6Eqn As String

    ''' <summary>
    ''' Lower bound on Cs. A nonzero Sds_Override replaces Sds() in the first limit only; the label
    ''' text still shows Sds().
    ''' </summary>
    Protected Function Csmin(Optional Sds_Override As Double = 0) As Parameter
        'Per 12.8-5

        Dim Sds_Val As Double
        If Sds_Override.IsNotZero Then
            Sds_Val = Sds_Override
        Else
            Sds_Val = Sds.value
        End If

        ' Floor of 0.03. Example: Sds 0.467 and Ie 1.25 give 0.044·0.467·1.25 ≈ 0.026, so 0.03 is
        ' used.
        Dim CsMin1 As New Parameter(Math.Max(0.044 * Sds_Val * Ie(), 0.03), Html.Subscript("C", "s_min1"),
                                    $"Max[0.044•{Sds()}•{Ie()} , 0.03]  {Csmin_044Eqn.Brackets()}",
                                    PublicUnits.Unit.None.Places3)
        ' The second limit applies only for S1 of 0.6 or more. Example: S1 0.6, Ra 2 and Ie 1.25
        ' give 0.8·0.6/1.6 = 0.3, which then governs over 0.03.
        If S1.Places3 >= 0.6 Then
            Dim CsMin2 As New Parameter(0.8 * S1.Places3 / (Ra.Places3 / Ie()), Html.Subscript("C", "s_min2"),
                                        $"Since {S1} ≥ 0.6g: 0.8•{S1}/({Ra}/{Ie()}) {Csmin_S1Greater0_6Eqn.Brackets()}",
                                        PublicUnits.Unit.None.Places3)

            ' Both component limits are attached as pre-output so the report shows how the maximum
            ' was picked.
            Dim Opre As New ClsOutput_Collection
            Opre.Add(New IOutput() {CsMin1, CsMin2})
            Csmin = New Parameter(Math.Max(CDbl(CsMin1), CDbl(CsMin2)), Html.Subscript("C", "s_min"),
                                  $"Max({CsMin1}, {CsMin2})", PublicUnits.Unit.None.Places3)
            Csmin.OutputPre = Opre
        Else
            ' Below 0.6 the first limit is returned as is, with only its display label changed to
            ' the combined name.
            Csmin = CsMin1
            Csmin.Parameter = Html.Subscript("C", "s_min")
        End If

        Return Csmin
    End Function

#End Region

    'Elements from 11.4.4
    'In most cases instead of Sms and Sm1 the user will input the values of Ss and S1, but in some cases direct values will be input.  Here we will allow for that direct input of Sms and Sm1

#Region "Sms and Sm1"

#Region "Sm1"

    Private Property _Sm1Input As Units.Dimensionless
    ''' <summary>
    ''' Built on first read and then cached, so its default reflects Fv and S1 at that moment. A
    ''' later change to S1 or SiteClass does not recompute the default of the existing entry.
    ''' </summary>
    Public Overridable ReadOnly Property Sm1Input() As Units.Dimensionless
        Get
            If _Sm1Input Is Nothing Then
                _Sm1Input = New Units.Dimensionless(Me,
                                Html.Subscript("S", "M1"),
                                $"Site Coeff for 1 sec periods: {Fv()}•{S1} [Eqn 11.4-2]",
                                CStr(1), PublicConst.Sign.Signed, "Sm1Input")
                ' Example: Fv 1.5 and S1 0.5 give a default of 0.75.
                _Sm1Input.SetDefaultValue = Units.Dimensionless.From.Places3(Fv() * S1.Places3)  'This should be Eqn(11.4-2)
            End If

            Return _Sm1Input
        End Get
    End Property

#End Region

#Region "Sms"

    Private Property _SmsInput As Units.Dimensionless
    Public Overridable ReadOnly Property SmsInput() As Units.Dimensionless
        Get
            If _SmsInput Is Nothing Then
                ' Same lazy build as Sm1Input. With Fa 1.4 and Ss 0.5 the default is 0.7.
                _SmsInput = New Units.Dimensionless(Me,
                                Html.Subscript("S", "MS"),
                                $"Site Coeff for short periods: {Fa()}•{Ss} [Eqn 11.4-1] ",
                                Nothing, PublicConst.Sign.Signed, "SmsInput")
                _SmsInput.SetDefaultValue = Units.Dimensionless.From.Places3(Fa() * Ss.Places3)
            End If

            Return _SmsInput
        End Get
    End Property

#End Region

#End Region

#Region "Sds and Sm1"

    Protected Function Sds() As Parameter 'Eqns 11.4-3
        ' Two thirds of the SmsInput value. A value of 0.7 gives about 0.467, the figure the Cs
        ' examples above use.
        Sds = New Parameter(0.6666666666666666 * SmsInput.Places3, Html.Subscript("S", "DS"),
                            $"5% Damp Spectral Resp. Short: (2/3)•{SmsInput}  [Eqn 11.4-3]",
                            PublicUnits.Unit.None.Places3)
    End Function

    Protected Function Sd1() As Parameter 'Eqns 11.4-4
        ' Two thirds of the Sm1Input value. A value of 0.75 gives 0.5.
        Sd1 = New Parameter(0.6666666666666666 * Sm1Input.Places3, Html.Subscript("S", "D1"),
                            $"5% Damp Spectral Resp. 1 sec: (2/3)•{Sm1Input()}  [Eqn 11.4-4]",
                            PublicUnits.Unit.None.Places3)
    End Function

#End Region

#Region "Periods"

    Protected Function T() As Parameter 'Per 12.8-7
        ' The period is the reciprocal of the first mode's frequency unless T_Override is set. A 2
        ' Hz mode gives T = 0.5 s. It needs FEA, so it can only run after Calculations has
        ' assigned the model.
        Return New Parameter("T", "Period of Structure", If(T_Override.IsNotZero, T_Override, 1 / FEA.DynModes.MinPeriodFirstMode.Frequency), PublicUnits.Unit.Dynamic.Period, "ENGLISH")
    End Function

    ''' <summary>
    ''' Height-distribution exponent. Here an override counts only when positive, unlike the nonzero
    ''' test used in Csmax and T().
    ''' </summary>
    Protected Function Kfac(Optional _T_Override As Double = 0) As Parameter 'Per 12.8.3
        Dim T As Double
        If _T_Override > 0 Then
            T = _T_Override
        Else
            T = CDbl(Me.T())
        End If

        Dim Value As Double
        ' Periods of 0.5 s or less give 1 and periods of 2.5 s or more give 2. Values in between
        ' go to Interpolate_LinLin with the end points (0.5, 1) and (2.5, 2).
        If T <= 0.5 Then
            Value = 1
        ElseIf T >= 2.5 Then
            Value = 2
        Else
            Value = Interpolate_LinLin(0.5, T, 2.5, 1, 2, True)
        End If

        Return New Parameter(Value, "k", "Exponent Related to Structure Period", PublicUnits.Unit.None.Places3)
    End Function

#End Region

#Region "Seismic Design Category"

    ''' <summary>
    ''' Each Sds() comparison builds a fresh Parameter. Bands: below 0.167 gives A; 0.167 to 0.33
    ''' gives B; 0.33 to 0.5 gives C. Category IV moves the middle two bands up one letter. Example:
    ''' Sds 0.3 gives B, or C for Category IV.
    ''' </summary>
    Protected Function CatShort() As Units.String 'Per 11.6 Table 11.6-1
        Dim ChrName As String
        If Sds() < 0.167 Then
            'A
            ChrName = "A"
        ElseIf Sds() >= 0.167 And Sds() < 0.33 Then
            'B
            ChrName = If(Category = "IV", "C", "B")
        ElseIf Sds() >= 0.33 And Sds() < 0.5 Then
            'C
            ChrName = If(Category = "IV", "D", "C")
        Else
            ' Sds of 0.5 or more gives D for every category.
            ChrName = "D"
        End If

        Dim _CatShort As New Units.String(Me, Html.Subscript("Cat", "short"), "Seismic Design Category for Short Period Table 11.6-1", Nothing, "CatShort")
        _CatShort.Value = ChrName

        Return _CatShort
    End Function

    Protected Function Cat1Sec() As Units.String 'Per 11.6 Table 11.6-1
        'Per Table 11.6-2
        Dim ChrName As String = ""
        If S1.Places3 >= 0.75 Then
            'Per 11.6 If S1 >= 0.75, values definition changes
            Select Case Category
                Case "I", "II", "III"
                    ChrName = "E"
                Case "IV"
                    ChrName = "F"

            End Select

            Dim _Cat1Sec As New Units.String(Me, Html.Subscript("Cat", "1"),
                                             $"Seismic Design Category for 1 sec Period Per Para 11.6 {S1} ≥ 0.75", Nothing, "Cat1Sec")
            _Cat1Sec.Value = ChrName

            Return _Cat1Sec

        Else
            ' Same pattern as CatShort with lower cut points (0.067, 0.133, 0.2). Example: Sd1 0.5
            ' gives D.
            If Sd1() < 0.067 Then
                'A
                ChrName = "A"
            ElseIf Sd1() >= 0.067 And Sd1() < 0.133 Then
                'B
                ChrName = If(Category = "IV", "C", "B")
            ElseIf Sd1() >= 0.133 And Sd1() < 0.2 Then
                'C
                ChrName = If(Category = "IV", "D", "C")
            Else
                ChrName = "D"
            End If

            Dim _Cat1Sec As New Units.String(Me, Html.Subscript("Cat", "1sec"),
                                             "Seismic Design Category for 1 sec Period Table 11.6-2", Nothing, "Cat1Sec")
            _Cat1Sec.Value = ChrName

            Return _Cat1Sec
        End If

    End Function

#End Region

    ''' <summary>
    ''' One entry per CYLINDER or MODIFIED CYLINDER member, in member order. Each entry is the
    ''' member's effective mass per inch times its length in inches, so it is a per-member total
    ''' rather than a rate.
    ''' </summary>
    Protected Function RiserMasses() As List(Of Double)
        RiserMasses = New List(Of Double)
        For i = 0 To FEA.Members.Count - 1
            With FEA.Members(i)
                If .MembType = "CYLINDER" Or .MembType = "MODIFIED CYLINDER" Then
                    RiserMasses.Add(FEA.Masses.EffMembMass_lb_per_in(.Num, FEA.Members, FEA.Joints, True, True) * .L.Inches)
                End If
            End With
        Next
    End Function

    Protected Function Wt() As Parameter 'Press and Insulation are handled as masses within the Riser Program
        ' Total stack weight is the sum of the per-member masses. An empty model gives 0.
        Wt = New Parameter("Wt", "Weight of stack", RiserMasses.Sum, PublicUnits.Unit.Weight.Lb_Kg.Places0, "ENGLISH")

        ' In metric mode the same English-unit value is also attached as a force line.
        If GlobalVars.UnitsGlobal = "METRIC" Then
            Wt.OutputPre.Add("Wt", "Weight of stack", Wt.Value, "ENGLISH", PublicUnits.Unit.Force.Lb_N)
        End If

    End Function

    ''' <summary>
    ''' Base shear V = Cs·Wt, recomputed on each call.
    ''' </summary>
    Protected Function V() As Parameter 'Per 12.8.1

        Dim _Wt As Parameter = Wt()

        V = New Parameter("V", $"Seismic Base Shear: {Cs()}•{_Wt}  [Eqn 12.8-1]", Cs() * _Wt, PublicUnits.Unit.Force.Lb_N, "ENGLISH")

        'Per Sec 15.4.2 if T<0.06sec
        If T() < 0.06 Then
            Dim SdsVal As Parameter = Sds()
            Dim IeVal As Parameter = Ie()
            ' Short-period case: the Cs result is replaced. Example: Sds 0.467, Wt 10000 lb and Ie
            ' 1.25 give 0.3·0.467·10000·1.25 ≈ 1751 lb.
            V.Value = 0.3 * SdsVal * _Wt * IeVal
            V.Description = $"Since T<0.06: 0.3•{SdsVal}•Wt•{IeVal}  [15.4-5]"
            V.OutputPre.AddLine("Since T<0.06 sec then follow Sec 15.4.2 for V calculation:", System.Windows.Media.Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If

    End Function

    ''' <summary>
    ''' Dimensionless vertical factor, not a force; callers multiply it by weight. Sds at or below
    ''' 0.125 gives 0.
    ''' </summary>
    Protected Function Ev() As Parameter
        'Per Eqn 12.4.2.2  Taken as +/-
        If Sds() <= 0.125 Then
            'per 12.2.4.2 Ev calc not required
            Return New Parameter(0, Html.Subscript("E", "v"), $"Per 12.4.2.2 since {Sds()} ≤ 0.125, taken as 0", PublicUnits.Unit.None.Places3)
        Else
            ' Example: Sds 0.467 gives 0.2·0.467 ≈ 0.093.
            Return New Parameter(0.2 * Sds(), Html.Subscript("E", "v"), $"0.2•{Sds()}•Wt [Eqn 12.4-5]", PublicUnits.Unit.None.Places3)
        End If

    End Function

    ''' <summary>
    ''' Start-joint elevation in feet for each valid member, in member order, so entries line up
    ''' with Heights and RiserMasses.
    ''' </summary>
    Protected Function Elevations() As List(Of Double)

        Elevations = New List(Of Double)
        For i = 0 To FEA.Members.Count - 1
            With FEA.Members(i)
                If IsValidMemberType(FEA.Members(i)) Then
                    Dim stackDataJoint As ClsJoint = FEA.Joints.FindInst(.JointStart.Num)
                    Elevations.Add(CDbl(stackDataJoint.Y.Feet))
                End If
            End With
        Next


    End Function

    ''' <summary>
    ''' Converts each elevation into display text for the first table column; Calculations later
    ''' appends a "Total" label to it.
    ''' </summary>
    Protected Function ElevationsObj() As List(Of String)
        Dim elvs As List(Of Double) = Elevations()
        ElevationsObj = New List(Of String)
        For i = 0 To elvs.Count - 1
            ElevationsObj.Add(PublicUnits.Unit.Elevation.Places3.SendStrToForm(elvs(i), False, True))
        Next
    End Function


    Protected Function Heights() As List(Of Double)

        'Used to calculate the height assuming an element goes from the midpoint of one element to the midpoint of the next element

        Heights = New List(Of Double)
        ' Each height is the member's own midpoint, halfway between its end joints. Members run
        ' from the top down, so three 10 ft members under a 30 ft top give 25, 15 and 5 ft.
        For Each Memb In FEA.Members.Where(AddressOf IsValidMemberType)
            ' Midpoint Y is divided by 12, turning inches into feet.
            Heights.Add(Memb.MidPoint(FEA.Joints).Y / 12)
        Next

    End Function

    ''' <summary>
    ''' The single member filter shared by Elevations, Heights, Numerators and the load loop.
    ''' </summary>
    Private Function IsValidMemberType(Member As ClsMemb) As Boolean
        Return Member.MembType.In({"CYLINDER", "MODIFIED CYLINDER"})
    End Function

    ''' <summary>
    ''' Produces w·h^k per valid member, using the same effective-mass formula as RiserMasses and
    ''' the midpoint heights. Example: 1000 lb at 25 ft with k = 1 gives 25000.
    ''' </summary>
    Protected Function Numerators() As List(Of Double)

        'Numerators = mass(*){N}*ht of midpoint of segment

        Numerators = New List(Of Double)
        Dim HtMidPoint As List(Of Double) = Heights()
        Dim k As Parameter = Kfac()  'Must use ΣW*h since CyAnchorLT will be based upon the original loads so that the linear distribution remains the same for all discrete loads

        ' The loop runs over the height list's count, and its index is also used to read
        ' FEA.Members.
        For i As Integer = 0 To HtMidPoint.Count - 1
            With FEA.Members(i)
                If IsValidMemberType(FEA.Members(i)) Then
                    Dim _W = FEA.Masses.EffMembMass_lb_per_in(.Num, FEA.Members, FEA.Joints, True, True) * .L.Inches
                    Numerators.Add(_W * (HtMidPoint(i)) ^ k)  'Must use w since we are really interested in the loads at the Centroidal axis
                End If
            End With
        Next

    End Function

    ''' <summary>
    ''' Clears both load collections first, so a run that ends early leaves no loads from an earlier
    ''' run. An unrecognised SiteClass is forced to "D"; that assignment goes through the setter and
    ''' runs Validate.
    ''' </summary>
    Protected Function CalculationHeader() As ClsOutput_Collection

        'These are cleared here to ensure that they are blank in cases that return earlier in this code.
        'This also ensures that it's fresh each time that it's run for new calcs
        SeismicLoads.Clear()
        SeismicLoadsVertical.Clear()

        ' "F" passes this check even though neither coefficient table has an F key.
        If Not {"A", "B", "C", "D", "E", "F"}.Contains(SiteClass) Then
            SiteClass = "D"
        End If

        Dim HdrAbbr As String = "Seismic Loads per " & DescriptionShort
        Dim Hdr As String = HdrAbbr & " Seismic Analysis"

        Dim _CalculationHeader As New ClsOutput_Collection
        _CalculationHeader.AddHdr(0, HdrAbbr, Hdr,
                              "All seismic loads are based upon the lowest period calculated for Mode 1.",
                              "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        _CalculationHeader.AddBlank()

        'User Inputs
        _CalculationHeader.Add(New IOutput() {CategoryParam, SiteClassParam})

        'Predefined Inputs
        _CalculationHeader.Add(New IOutput() {T(), Ra, S1, Ss, Fac_Live, Fac_Oper, PublicConst.Blank, Ie()})

        Return _CalculationHeader.With
    End Function


    ''' <summary>
    ''' Order of report items. Csmax() is called with no arguments, which resets T_Override before
    ''' Cs() is evaluated. Kfac() is listed first, so it still sees whatever override was left from
    ''' an earlier call.
    ''' </summary>
    Public Overridable Function CalculationCs() As ClsOutput_Collection

        Dim _Calculations As New ClsOutput_Collection

        _Calculations.Add(New IOutput() {Fa(), Fv()})
        _Calculations.Add(New IOutput() {Kfac(), PublicConst.Blank, SmsInput, Sm1Input, Sds(), Sd1(), PublicConst.Blank})
        _Calculations.Add(New IOutput() {CatShort(), Cat1Sec()})
        _Calculations.Add(New IOutput() {PublicConst.Blank, CsCalc(), Csmin(), Csmax(), Cs(), PublicConst.Blank})

        Return _Calculations.With
    End Function

    Public Overridable Function Calculations(_FEA As ClsRisFEA) As ClsOutput_Collection Implements ISeismicStandard.Calculations
        ' Must be the first step: T(), Wt, Heights, Numerators and the load loop all read FEA.
        FEA = _FEA
        Dim _Calculations As ClsOutput_Collection = CalculationHeader()
        _Calculations.Add(CalculationCs())

        ' Per-member masses, used both as the wx table column and to scale the vertical load.
        Dim MassesPerUnitLength As List(Of Double) = RiserMasses()
        _Calculations.Add(New IOutput() {Wt(), V(), PublicConst.Blank})

        _Calculations.AddLine("Per Sec 15.6 the seismic vertical load effect should be considered per Sec 12.4.2", System.Windows.Media.Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        _Calculations.Add(Ev())

        ' Total vertical load: the Ev factor times total weight.
        Dim Ver As New Parameter("Ver", $"Total Vertical Load:  {Ev()}•{Wt()}  [Eqn 12.4-4]", Ev() * Wt(), PublicUnits.Unit.Force.Lb_N, "ENGLISH")
        _Calculations.Add(New IOutput() {Ver})

        Dim Numerator As List(Of Double) = Numerators()
        Dim Sum As Double = Numerator.Sum
        Dim ElevationsObject As List(Of String) = ElevationsObj()
        Dim HtMidPoint As List(Of Double) = Heights()

        Dim Cvx_Vals As New List(Of Double) 'Percentage
        Dim H_Seismic_Vals As New List(Of Double)
        Dim V_Seismic_Vals As New List(Of Double)

        ' Each valid member gets its share of V and a matching vertical load. With no valid
        ' members the loop adds nothing, and the table keeps only the Total row.
        For Membi As Integer = 0 To HtMidPoint.Count - 1
            Dim Memb As ClsMemb = FEA.Members(Membi)
            If IsValidMemberType(Memb) Then

                ' Share of the base shear. Example: numerators 100 and 300 give 0.25 and 0.75.
                Dim CvxVal As Double = Numerator(Membi) / Sum
                Cvx_Vals.Add(CvxVal)
                ' With V = 1000 lb, the shares above give 250 and 750 lb. On a 10 ft member, 250
                ' lb becomes 25 lb/ft for the distributed load.
                Dim H_Seismic As Double = CvxVal * V()
                Dim H_Seismic_Per_ft As Double = H_Seismic / Memb.L.Feet
                H_Seismic_Vals.Add(H_Seismic)

                SeismicLoads.AddMembUni_lb_per_ft("Seismic Load Memb # " & Memb.Num.ToString, Memb.Num, H_Seismic_Per_ft, "Seismic")

                ' Vertical load is the Ev factor times the member's mass, then spread per foot of
                ' length like the horizontal load.
                Dim V_Seismic As Double = Ev() * MassesPerUnitLength(Membi)
                Dim V_Seismic_Per_ft As Double = V_Seismic / Memb.L.Feet
                V_Seismic_Vals.Add(V_Seismic)

                SeismicLoadsVertical.AddMembUni_lb_per_ft("Seismic Vertical Load Memb # " & Memb.Num.ToString, Memb.Num, V_Seismic_Per_ft, "Seismic Vertical")

            End If
        Next

        ' Totals are appended only after the loop, because the loop reads the lists by member
        ' index. Every column then ends with a summary row matching the "Total" label.
        ElevationsObject.Add("Total")
        MassesPerUnitLength.Add(MassesPerUnitLength.Sum())
        Numerator.Add(Sum)
        Cvx_Vals.Add(Cvx_Vals.Sum())
        H_Seismic_Vals.Add(H_Seismic_Vals.Sum())
        V_Seismic_Vals.Add(V_Seismic_Vals.Sum())

        ' Label-only parameters used for column headings and table notes.
        Dim wx As New Parameter(Html.Subscript("w", "x"), "Mass of stack element per unit length")
        Dim hx As New Parameter(Html.Subscript("h", "x"), "Height to Mid-Point of Element")
        Dim wxhsubk As New Parameter($"{wx}•{hx.Superscript(CStr(Kfac()))}", "")
        Dim Cvx As New Parameter(Html.Subscript("C", "vx"), $"Percentage of Total Shear: {wxhsubk} / Σ{wxhsubk}")
        Dim Eh As New Parameter(Html.Subscript("E", "h"), $"Seismic Horizontal Load: {Cvx}•{V()}")


        'Setup the table to show the response spectrum
        Dim Ssvm As New ClsTableData(Me, 1, "Seismic Loads", Nothing, "", True, True, True)

        'setup columns
        'The data will be enetered based upon the first column data
        'There is no automatic update to the data when the data is changed on the table
        'To update the data will need to go through another step to "refresh"
        Ssvm.Cols.AddStrings(ElevationsObject, "Elev", "", System.Windows.HorizontalAlignment.Center)
        ' The data columns follow the order of the first column, so every list must keep member
        ' order and the same length.
        Ssvm.Cols.AddDouble(hx.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, HtMidPoint)
        Ssvm.Cols.AddDouble(wx.Parameter, "", PublicUnits.Unit.Force.Lb_N, MassesPerUnitLength)
        Ssvm.Cols.AddDouble(wxhsubk.Parameter, "", PublicUnits.Unit.None.Places1, Numerator)
        Ssvm.Cols.AddDouble(Cvx.Parameter, "", PublicUnits.Unit.None.Places3, Cvx_Vals)
        Ssvm.Cols.AddDouble(Eh.Parameter, "", PublicUnits.Unit.Force.Lb_N, H_Seismic_Vals)
        Ssvm.Cols.AddDouble(Ev.Parameter, "", PublicUnits.Unit.Force.Lb_N, V_Seismic_Vals)

        'Create the table.  Needs to be before the footnotes so that they can be included
        Ssvm.Notes.Add(New IEntry() {wx, hx, Cvx, Eh, Ev()})
        Ssvm.Notes.AddLine($"{Ev()} taken as positive, and then handled as +/- in load combinations to give worst case")
        ' The finished table is appended to the report, and the local reference is released
        ' afterwards.
        _Calculations.Add(Ssvm.Output(Nothing, True))
        Ssvm = Nothing

        Return _Calculations
    End Function

#End Region


End Class
