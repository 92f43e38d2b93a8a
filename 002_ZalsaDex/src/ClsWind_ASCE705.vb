' Calculates stack wind loads under one wind standard and writes the report for them. It holds the
' user inputs (speed, exposure, category, Kd, Kzt and the STS and gust-factor switches) and checks
' them in Validate. Calc_Wind_Press is the entry point. It sets STS_Basis and Riser, then sends
' control either to Calc_Wind_Press_ASCE, which applies qz·G as a uniform load on each element, or
' to Calc_Wind_Press_STS, which first solves the FEA for the mean-load base moment and then adds a
' dynamic part. Both paths share the fields FEA, RisElems, DynMode, WindLoads and WindPress, and
' fill WindLoads that way. Kz, Qz, G, Beta and the exposure constants are rebuilt from the current
' inputs each time they are called. Because of this, a change to V, Exposure or DynMode shows up
' in the next calculation. The class also supplies the standard's ASD and strength load
' combinations and a speed back-calculation from a pressure.
Imports devDept.Eyeshot.Translators
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add
Imports devDept.Graphics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports ZalsaDex.General
Imports devDept.Data.Filters.SupportClasses
Imports PLUSManaged
Imports System.Windows

''' <summary>
''' Wind standard that both stack wind interfaces consume. Its state is the entered inputs plus the
''' FEA, riser and mode handed in by the calculation calls.
''' </summary>
<Serializable> Public Class ClsWind_ASCE705 : Inherits WindBase : Implements IStackWindStandard, IStackWindASCE
    Private _V As Double
    Private _Category As String
    Private _STS_Basis As Boolean

    Public Overridable Property Title As String = "Standard: ASCE 7-05"
    ''' <summary>
    ''' Title row shown at the top of the input grid. Its Description repeats the Title text.
    ''' </summary>
    Public Overridable Property TitleUI As UIEntry = New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "ASCE 7-05 'Minimum Design Loads for Buildings and Other Structures'", "TitleUI") With {.Description = Title}

    ''' <summary>
    ''' The code label shown in reports comes from Header with the word "Wind" removed. For example,
    ''' "ASCE 7-05 Wind" reads as "ASCE 7-05".
    ''' </summary>
    Protected Property WindCode As New Units.String(Me, "Code", "Wind Code", parameter:="WindCode") With {.BaseOverrideGet = Function(x As ClsWind_ASCE705) x.Header.Replace("Wind", "").Trim}

    ''' <summary>
    ''' Every write calls Validate, so setting V in a loop (as Equiv_Speed_ASCE705 does) re-runs the
    ''' checks on each pass.
    ''' </summary>
    Public Overridable Property V As Double
        Set(value As Double)
            _V = value
            Validate()
        End Set
        Get
            Return _V
        End Get
    End Property

    ''' <summary>
    ''' When the entered speed is ultimate, this divides it by √(1.6·I). Example: V = 160 with
    ''' Category II (I = 1.0) gives 160/1.265 ≈ 126.5. Category III (I = 1.15) gives 160/√1.84 ≈
    ''' 117.9. Otherwise it is V unchanged.
    ''' </summary>
    Public ReadOnly Property Vasd As Parameter
        Get
            Return New Parameter(Html.Subscript("V", "ASD"), $"ASD Speed: {Vult}/{Html.Superscript("(1.6•I)", "1/2")}{Html.Subscript($"{Ref.Eqn}4-5")}", If(EnteredUltimateWindSpeed, V / (1.6 * ImportanceFactor()) ^ 0.5, V), Unit.Velocity.Mph_mPers, "ENGLISH")
        End Get
    End Property

    ''' <summary>
    ''' Wraps the raw entered V with no conversion. It is used both as the ultimate figure in the
    ''' echo and as the working speed when no conversion applies.
    ''' </summary>
    Protected ReadOnly Property Vult As Parameter
        Get
            Return New Parameter(Html.Subscript("V", "ULT"), "Ultimate Wind Speed", V, Unit.Velocity.Mph_mPers, "ENGLISH")
        End Get
    End Property

    Public Overridable Property VUI As UIEntry = New UIEntry(Me, "V", PublicConst.UITypes.DoubleU, Unit.Velocity.Mph_mPers, "V", "Wind speed based upon 3 second gust at 33 ft [10 m]", "VUI") With {.Description = "Design Wind Speed"}


    ''' <summary>
    ''' The single speed that downstream formulas use (Vzm, Qz, WindInputEcho). Picking Vasd
    ''' whenever the entered speed is ultimate means every pressure is computed from the converted
    ''' speed.
    ''' </summary>
    Public Function Vparam() As Parameter Implements IStackWindASCE.Vparam
        Return If(EnteredUltimateWindSpeed, Vasd, Vult)
    End Function

    Private TT_Text10 As String = "ASME STS-1 is based upon ASCE 7-05, and so if you check this box the software will convert the ASCE 7-10 wind speed to an equivalent ASCE 7-05 wind speed when performing the calculations, per the formulas outlined in ASME STS-1.  The basis for wind is different in ASCE 7-10 than it was in ASCE 7-05, generally the wind speeds in ASCE 7-10 are much higher than ASCE 7-05; however, if consistent wind speeds are entered with each code then the wind pressures are very comparable between the codes. Please note that although STS hasn't been modified to include provisions for ASCE 7-16 We believe you could select this same option for ASCE 7-16, since it is very similar to ASCE 7-10 as far as stack design is concerned."

    Public Property EnteredUltimateWindSpeed As Units.Boolean = New Units.Boolean(Me, "ASCE 7-10", "Is the wind speed based upon ASCE 7-10?", TT_Text10, "EnteredUltimateWindSpeed")

    Public Property Exposures As ExposureTypes
    ''' <summary>
    ''' The setter uppercases the input and falls back to "C" for any name missing from Exposures,
    ''' then moves the list's selection. The getter returns the selected item's name, so Exposures
    ''' must already exist before this property is used.
    ''' </summary>
    Public Property Exposure As String
        Set(value As String)
            value = UCase(value)
            If Not value.In(Exposures.Select(Function(x) x.Name)) Then value = "C"
            Exposures.UpdateSelectedItem(value)
        End Set
        Get
            Return Exposures.CurrentItem.Name
        End Get
    End Property

    ''' <summary>
    ''' Separate read-only copy of Exposure used as the button's bound text. Validate raises a
    ''' change for it so the button label refreshes.
    ''' </summary>
    Public ReadOnly Property ExposureButton As String
        Get
            Return Exposure
        End Get
    End Property

    Public ReadOnly Property ExposureTT As String
        Get
            Return "Select the exposure of the structure which takes into account the upwind exposure based upon ground surface roughness that is determined from natural topography, vegetation, and constructed facilities."
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh ExposureTypes list on each read, so the help rows do not depend on the
    ''' current selection.
    ''' </summary>
    Public ReadOnly Property ExposureHelpSubItems As ClsOutput_Collection
        Get
            Dim Types As New ExposureTypes("ASCE 7-05")
            Return Types(2, HorizontalAlignment.Center)
        End Get
    End Property

    ''' <summary>
    ''' The button's click runs ExposureClick. Its label is bound to ExposureButton.
    ''' </summary>
    Public Property ExposureUI As UIButton = New UIButton(Me, "ExposureButton", "Exposure", ExposureTT, "ExposureUI") With {.Description = "Exposure Classification", .Col0Color = Media.Brushes.LightSeaGreen, .ClickMethod = New Action(AddressOf ExposureClick), .HelpSubItems = ExposureHelpSubItems}

    ''' <summary>
    ''' Validation runs only when the grid edit is accepted. Writing back through Exposure
    ''' re-applies the name check and the "C" fallback.
    ''' </summary>
    Private Sub ExposureClick()
        If SelectGridWindow.Edit(Of ExposureType)(Exposures, "Exposure") Then
            Exposure = Exposures.CurrentItem.Name
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Snapshot of the current exposure for the input echo, using the button's header and
    ''' description as its label.
    ''' </summary>
    Protected Function ExposureParam() As Units.String
        Return New Units.String(Me, ExposureUI.Header, ExposureUI.Description, , "ExposureParam") With {.Value = Exposure}
    End Function

    Public Property Category As String
        Set(value As String)
            ' Accepts upper-case Roman numerals, all-lower-case Roman numerals or the digits 1–4.
            ' Anything else, including mixed case such as "Iv", becomes "II". For example, "3" is
            ' stored as "III" and "V" as "II".
            Select Case value
                Case "I", "II", "III", "IV"
                    _Category = value
                Case "i", "ii", "iii", "iv"
                    _Category = value.ToUpper
                Case "1"
                    _Category = "I"
                Case "2"
                    _Category = "II"
                Case "3"
                    _Category = "III"
                Case "4"
                    _Category = "IV"
                Case Else
                    _Category = "II"
            End Select
            Validate()
        End Set
        Get
            Return _Category
        End Get
    End Property
    ''' <summary>
    ''' Item source for the category dropdown. It matches the four values the Category setter can
    ''' store.
    ''' </summary>
    Public ReadOnly Property CategoryList As IEnumerable(Of String)
        Get
            Return {"I", "II", "III", "IV"}
        End Get
    End Property

    Private TT_Text_Cat As String = MultiLine({"Category I:   Low Hazard to human life",
                                               "Category II:  All structures that are Not Category 1, 3 or 4",
                                               "Category III: Critical Structure",
                                               "Category IV:  Essential Structural such as a hospital or school"})

    ''' <summary>
    ''' Dropdown bound to Category through CategoryList.
    ''' </summary>
    Public Property CategoryUI As UIDropDown = New UIDropDown(Me, "Category", "Category", TT_Text_Cat, "CategoryUI") With {.Description = "Risk Category", .BindItemSource = "CategoryList"}

    ''' <summary>
    ''' Report entry carrying the stored category string.
    ''' </summary>
    Protected ReadOnly Property Cat As Units.String
        Get
            Return New Units.String(Me, "Cat", "Structure Category", , "Cat") With {.Value = Category}
        End Get
    End Property

    Public Overridable Property KdTT As String = MultiLine({"ASCE 7-05 Table 6-4 Recommends using a Kd of 0.95",
                                                            "ASME STS-1 recommends using a Kd = 1.0",
                                                            "It is worth noting that ASCE 7-16 Table 26.6-1 increased Kd to be 1.0",
                                                            "and added a note that indicates 'Directionality factor Kd = 0.95 shall",
                                                            "be permitted for round structures with non-axisymmetric structural systems.",
                                                            "Valretro's recommendation is to only use the 0.95 reduction if the stack has",
                                                            "ladders, piping or some other non-axisymmetric elements attached."})

    ''' <summary>
    ''' Directionality factor. It is multiplied into Qz through Places3, and Validate flags values
    ''' below 1.
    ''' </summary>
    Public Property Kd As Units.Dimensionless = New Units.Dimensionless(Me, Html.Subscript("K", "d"), "Wind Directionality Factor", KdTT, PublicConst.Sign.UnSigned, "Kd")

    ''' <summary>
    ''' Overridable hook that returns Nothing in this class.
    ''' </summary>
    Protected Overridable Function Ke() As Parameter
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports "ASME STS-1" unless STS wind is disabled, in which case the code label from WindCode
    ''' is shown.
    ''' </summary>
    Protected Function WindLoadBasis() As Units.String
        Return New Units.String(Me, "Basis", "Wind Load Application Basis", , "WindLoadBasis") With {.Value = If(Disable_STS_Wind, WindCode.Value, "ASME STS-1")}
    End Function

    ''' <summary>
    ''' The getter override reads true whenever DisableSTSWindValid is false. So the stored check
    ''' box only matters when the STS-controlled case applies; in every other case the ASCE path is
    ''' effectively forced.
    ''' </summary>
    Public Property Disable_STS_Wind As Units.Boolean = New Units.Boolean(Me, "DisableSTS", "Disable application of wind loads per ASME STS-1", "Checking the box will result Integer wind loads applied per ASCE 7-05, instead of ASME STS-1", "Disable_STS_Wind") With {.BaseOverrideGet = Function(x As ClsWind_ASCE705) Not x.DisableSTSWindValid() OrElse x.Disable_STS_Wind.NativeValue}

    Private Function DisableSTSWindValid() As Boolean
        ' True only when a non-custom standard is selected and the stress code is STS16 or STS21.
        ' If Codes() returns Nothing, the If(..., False) makes this false.
        Return Codes()?.Code_Standard <> "Code_Std_Custom" AndAlso If(Codes()?.Code_Stress.In({"STS16", "STS21"}), False)
    End Function

    Private TT_Gf As String = "ASCE 7 indicates that the flexible gust factor (Gf) is only to be used on flexible structures, which are structures with a fundamental frequency less than 1 Hz.  Consulting with the ASCE 7 committee, they have indicated that this 1 Hz threshold was intended for large structures like buildings.  Smaller structures (Stacks) are more susceptible to gust buffeting excitation, because at higher frequencies (> 1 Hz) the gust sizes are smaller, and more likely to engulf the structure whereas on large structures the gusts impact a smaller portion of the structure and tend to average out over the size of the structure. Valretro recommends that for stacks the flexible gust factor is always used, which would be accomplished by checking this option.  If it is unchecked, then the ASCE 7 criteria will be applied and the flexible gust factor will only be used on structures with a fundamental frequency < 1 Hz. Note: If STS is used for comprehensive design code, this box is not used since STS requires that The flexible gust factor is always used. "

    Public Property Always_Use_Flex_Gf As Units.Boolean = New Units.Boolean(Me, "Always_Gf", "Always use the flexible gust factor", TT_Gf, "Always_Use_Flex_Gf")

    ''' <summary>
    ''' A stored zero reads as 1.0, so an empty entry leaves pressures unscaled.
    ''' </summary>
    Public Property Kzt As Units.Dimensionless = New Units.Dimensionless(Me, Html.Subscript("K", "zt"), "Topographic Factor", "Topographic factor.  If there is no topographic feature then enter a value of 1", PublicConst.Sign.UnSigned, "Kzt") With {.BaseOverrideGet = Function(x As ClsWind_ASCE705) If(x.Kzt.NativeValue = 0.0, 1.0, x.Kzt.NativeValue)}

    ''' <summary>
    ''' Set by Calc_Wind_Press on each run. WindInputEcho, Calc_Wind_Press_ASCE and GroupFactor read
    ''' it to decide headers and STS-only factors.
    ''' </summary>
    Public Property STS_Basis As Boolean
        Get
            Return _STS_Basis
        End Get
        Set(value As Boolean)
            _STS_Basis = value
        End Set
    End Property

    Public Property F As Parameter
        Get
            ' A mode frequency of zero or less reads as 1.0 Hz. Because IsFlexible tests F < 1.0,
            ' an unset mode is therefore treated as rigid.
            Return New Parameter("f", "Natural Frequency", If(DynMode.Frequency <= 0, 1.0, DynMode.Frequency), Unit.Dynamic.Hz, "ENGLISH")
        End Get
        Set(value As Parameter)
            DynMode.Frequency = value
        End Set
    End Property

    Protected Function ModeNum() As Parameter
        Return New Parameter("M", "Mode Number", DynMode.ModeNum, Unit.Integer, "ENGLISH")
    End Function

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Order of the rows in the input grid.
            Return {TitleUI, VUI, EnteredUltimateWindSpeed, ExposureUI, CategoryUI, Kd, Kzt, Disable_STS_Wind, Always_Use_Flex_Gf}
        End Get
    End Property
    ''' <summary>
    ''' The field starts at 85, but both constructors run Defaults, which sets 70. The value in
    ''' effect after construction is therefore 70.
    ''' </summary>
    Public Property Vmin As Double = 85

    ''' <summary>
    ''' DisableValidation acts as a re-entry guard, because setters called during validation would
    ''' otherwise call Validate again. Every exit path resets it to False.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        ' During a lift analysis the errors are cleared and no checks are made.
        If GlobalVars.IsLiftAnalysis Then
            DisableValidation = False
            Exit Sub
        End If
        ' V is checked twice: first against zero, then against Vmin with extra arguments that
        ' ValueMeets interprets.
        ValueMeets(NameOf(V), V, ">", 0, Unit.Velocity.Mph_mPers, Header)
        ValueMeets(NameOf(V), V, ">=", Vmin, Unit.Velocity.Mph_mPers, Header, "", False, True)
        Kd.Places3.ValueMeets(">=", 1)
        ' The STS-versus-ASCE advice only applies when DisableSTSWindValid says the STS choice is
        ' live. A riser with more than one support, or a guyed riser, requires the box to be
        ' checked; a single-support stack gets a warning if it is checked.
        If DisableSTSWindValid() Then
            If GlobalValretroStack.StackSys IsNot Nothing AndAlso Riser IsNot Nothing AndAlso (Riser.Supports.Count > 1 Or Riser.IsGuyed) Then
                If Not Disable_STS_Wind Then Disable_STS_Wind.AddError("The DisableSTS must be checked, the STS method is intended for a self supported stack and you have a more complicated set of restraints.")
            Else
                If Disable_STS_Wind Then Disable_STS_Wind.AddWarning($"{Header}: Recommend applying wind loads using the STS method")
            End If
        End If
        ' Clearing the flexible-gust option only raises a warning; it does not stop the
        ' calculation.
        If Not Always_Use_Flex_Gf Then
            Always_Use_Flex_Gf.AddWarning($"{Header}: It is recommended to use the flexible gust factor for all designs.")
        End If
        ' Raises change notices so bound controls re-read the overridden Disable_STS_Wind getter
        ' and the exposure button text.
        Disable_STS_Wind.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(ExposureButton))
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Base moment from the mean along-wind load, in pound-inches. Calc_Wind_Press_STS writes it
    ''' and then reads it back.
    ''' </summary>
    Protected Property STSMo As Double
    Public Property Damping_Aero As Double
    Public Property FileIOPrefix As String
    Public Property DescriptionSTS As String

#Region "Atmospheric Exposure Constants, per Ch 26 Table 26-2 and Table 28.2-1 for Stress Calcs"
    ''' <summary>
    ''' Each exposure constant below is read from the currently selected item in Exposures, so
    ''' changing Exposure changes them all together.
    ''' </summary>
    Public Overridable Function Alpha() As Parameter
        Return Exposures.CurrentItem.Alpha
    End Function

    Public Overridable Function Zg() As Parameter
        Return Exposures.CurrentItem.Zg
    End Function

    Public Overridable Function Atri() As Parameter
        Return Exposures.CurrentItem.Atri
    End Function

    Public Overridable Function Btri() As Parameter
        Return Exposures.CurrentItem.Btri
    End Function

    Public Overridable Function Amean() As Parameter Implements IStackWindASCE.Amean
        Return Exposures.CurrentItem.Amean
    End Function

    Public Overridable Function Bmean() As Parameter Implements IStackWindASCE.Bmean
        Return Exposures.CurrentItem.Bmean
    End Function

    Public Overridable Function C() As Parameter
        Return Exposures.CurrentItem.C
    End Function

    Public Overridable Function Zmin() As Parameter
        Return Exposures.CurrentItem.Zmin
    End Function

    Public Overridable Function Eps() As Parameter
        Return Exposures.CurrentItem.Eps
    End Function

    Public Overridable Function Llwr() As Parameter
        Return Exposures.CurrentItem.Llwr
    End Function

    ''' <summary>
    ''' Gq and Gv come from the shared ASCE7Functions module, not from the exposure list.
    ''' </summary>
    Public Overridable Function Gq() As Parameter
        Return ASCE7Functions.Gq()
    End Function

    Public Overridable Function Gv() As Parameter
        Return ASCE7Functions.Gv()
    End Function

#End Region
    ''' <summary>
    ''' The conversion basis is built from Vasd, so any conversion starts from the speed after the
    ''' ultimate-to-ASD step.
    ''' </summary>
    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion("ASCE 7-05", Vasd, 3.0, 50.0, True)
        End Get
    End Property

    ''' <summary>
    ''' Defaults must run first because it creates Exposures, which the Exposure setter needs. Each
    ''' later setter then validates against the filled-in state.
    ''' </summary>
    Public Sub New(_V As Double, _Exposure1 As String, _Category As String, Optional _Disable_STS_Wind As Boolean = False)
        'ASCE 7-05 code
        Defaults()
        V = _V
        Exposure = _Exposure1
        Category = _Category
        Disable_STS_Wind.Value = _Disable_STS_Wind
        Code_Wind = "Code_Wind_ASCE705"
    End Sub

    Public Sub New()
        'ASCE 7-05 code
        Defaults()
    End Sub

#Region "Housekeeping Functions (ie Defaults, Clone, etc)"


    Public Overridable Sub Clear()
        Defaults()
    End Sub

    ''' <summary>
    ''' Exposures is created before any setter that reads it. DisableValidation is cleared at the
    ''' end so that later edits validate normally.
    ''' </summary>
    Private Sub Defaults()
        Exposures = New ExposureTypes("ASCE 7-05")
        V = 120
        Vmin = 70
        Exposure = "C"
        Category = "III"
        STS_Basis = False
        Disable_STS_Wind.Value = False
        EnteredUltimateWindSpeed.Value = False
        Always_Use_Flex_Gf.Value = True
        Kd.Places3.Value = 1.0
        Kzt.Places3.Value = 1.0
        Code_Wind = "Code_Wind_ASCE705"
        FileIOPrefix = "ASCE705"
        Header = "ASCE 7-05 Wind"
        DescriptionSTS = "ASME STS-1-2016"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Activator.CreateInstance uses the runtime type's parameterless constructor, so a derived
    ''' class is cloned as itself with its own Defaults. Disable_STS_Wind copies NativeValue, the
    ''' stored box value, not the overridden getter, so a forced-true state is not frozen into the
    ''' clone.
    ''' </summary>
    Public Function Clone() As ClsWind_ASCE705 Implements IStackWindASCE.Clone
        Dim NewW As ClsWind_ASCE705 = Activator.CreateInstance(Me.GetType)
        With NewW
            .V = V
            .Exposure = Exposure
            .Category = Category
            .Disable_STS_Wind.Value = Disable_STS_Wind.NativeValue
            .EnteredUltimateWindSpeed.Value = EnteredUltimateWindSpeed.Value
            .Kd.Places3.Value = Kd.Places3.Value
            .Always_Use_Flex_Gf.Value = Always_Use_Flex_Gf.Value
            .Kzt.Places3.Value = Kzt.Places3.Value
            .STS_Basis = STS_Basis
            .RisElems = RisElems.Clone
            .Damping_Aero = Damping_Aero
            .FileIOPrefix = FileIOPrefix
            CloneBase(.With)
        End With
        Return NewW.With
    End Function

    ''' <summary>
    ''' Keys take the form prefix + FileIOPrefix + "." + name. For example, a prefix "WIND." gives
    ''' "WIND.ASCE705.V". The default values passed here match those in Defaults.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IStackWindStandard.FileIO
        prefix += FileIOPrefix & "."
        LineIO(prefix & "V", V, 120.0)
        LineIO(prefix & "EXPOSURE", Exposure, "C")
        LineIO(prefix & "CATEGORY", Category, "III")
        LineIO(prefix & "STS_BASIS", STS_Basis, False)
        Disable_STS_Wind.All.LineIO(prefix & "DISABLE_STS_WIND", False)
        EnteredUltimateWindSpeed.All.LineIO(prefix & "ENTERED_ASCE710_SPEED", False)
        Kd.Places3.LineIO(prefix & "KD", 1.0)
        Kzt.Places3.LineIO(prefix & "KZT", 1.0)
        Always_Use_Flex_Gf.All.LineIO(prefix & "ALWAYS_GF", True)
    End Sub
#End Region

    Public Overridable Function ImportanceFactor() As Parameter Implements IStackWindASCE.ImportanceFactor
        Dim result As Double
        If Category = "I" Then
            If EnteredUltimateWindSpeed Then
                result = 0.77
            Else
                If V > 100 Then result = 0.77 Else result = 0.87
            End If
        ElseIf Category = "II" Then
            result = 1.0
        ElseIf Category = "III" Then
            result = 1.15
        Else
            result = 1.15
        End If
        Return New Parameter("I", "Importance Factor", result, Unit.None.Places2, "ENGLISH")
    End Function

    ''' <summary>
    ''' The height used is the elevation plus the base distance, with a floor of 15. Example with
    ''' Alpha 9.5, Zg 900 and zero base distance: elevation 50 gives 2.01·(50/900)^0.2105 ≈ 1.094.
    ''' Elevation 5 is raised to 15 and gives ≈ 0.849.
    ''' </summary>
    Public Overridable Function Kz(Elev As Double) As Parameter
        Dim kzSymbol = Html.Subscript("K", "z")
        Dim formula As String = $"2/{Alpha()}"
        Dim Notation = Ref.Kz10.Ch27
        ' The 4.6 or 15 only appears in the formula text of the report.
        Dim ConstantVal As Double = If(GlobalVars.UnitsGlobal = "METRIC", 4.6, 15)
        Return New Parameter(2.01 * ((Math.Max(15.0, Elev + GlobalVars.RefElevs.Base_Dist) / Zg()) ^ (2 / Alpha())), kzSymbol, $"2.01•(Max({ConstantVal}, z)/{Zg()}){Html.Superscript(formula)} {Notation.Brackets}", Unit.None.Places3)
    End Function

    ''' <summary>
    ''' Returns 10 for metric units and 33 otherwise.
    ''' </summary>
    Private ReadOnly Property Constant() As Double
        Get
            Return If(GlobalVars.UnitsGlobal = "METRIC", 10, 33)
        End Get

    End Property

    ''' <summary>
    ''' Lzm, Izm and Vzm are all evaluated at the equivalent height Zm. Zm is derived from Zmin and
    ''' H, so these values follow both the exposure and the stack height.
    ''' </summary>
    Protected Function Lzm() As Parameter
        Return ASCE7Functions.Lzm(Llwr(), Zm(), Eps())
    End Function

    Protected Function Izm() As Parameter
        Return ASCE7Functions.Izm(C(), Zm())
    End Function
    Public Function Vzm() As Parameter
        Return ASCE7Functions.Vzm(Amean(), Bmean(), Zm(), Vparam())
    End Function

    Protected Function Zm() As Parameter
        Return ASCE7Functions.Zm(Zmin(), H())
    End Function

    Public Property Hoverride() As Double = 0
    ''' <summary>
    ''' A near-zero Hoverride means the stack height plus the base distance is used. Any other value
    ''' replaces that total outright.
    ''' </summary>
    Public Function H() As Parameter
        Return New Parameter("H", "Structure Height", If(Hoverride.IsZero(0.0001), GlobalValretroStack.StackSys.StackHt() + GlobalVars.RefElevs.Base_Dist, Hoverride), Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    ''' <summary>
    ''' Reads from Riser, so Riser must be set (by Calc_Wind_Press) before this is called.
    ''' </summary>
    Public Function Dm() As Parameter
        Return Riser.Dm
    End Function

    Public Function Ma() As Parameter
        Return ASCE7Functions.Ma(Riser, FEA)
    End Function
    Public Function Rho() As Parameter
        Return ASCE7Functions.Rho()
    End Function

    ''' <summary>
    ''' Aerodynamic damping. It also stores the given FEA and mode in the shared fields, so later
    ''' calls to F, Beta and similar read this mode. Calls made for reporting therefore update that
    ''' shared state too.
    ''' </summary>
    Public Overridable Function Ba(_Riser As ClsRiser, _FEA As ClsRisFEA, _DynMode As ClsDynMode) As Parameter

        FEA = _FEA
        DynMode = _DynMode
        Return ASCE7Functions.Ba(_Riser, FEA, F, H(), Vzm(), False, Qz(H()))

    End Function

    ''' <summary>
    ''' Returns 0.00256 for English units and 0.613 otherwise. Only the text of Qz uses it.
    ''' </summary>
    Protected Function QzConstant() As Double
        Dim result As Double
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            result = 0.00256
        Else
            result = 0.613
        End If
        Return result
    End Function

    ''' <summary>
    ''' The value is 0.00256·Kz(Elev)·Kd·Kzt·I·V², with V taken from Vparam. Example: Kz 1.0, Kd 1,
    ''' Kzt 1, I 1.15 and V 120 give 0.00256·1.15·14400 ≈ 42.39.
    ''' </summary>
    Public Overridable Function Qz(Elev As Double) As Parameter
        Return New Parameter(Html.Subscript("q", "z"), $"{QzConstant()}•{Kzt}•{Kz(H())}•{Kd}•{Vparam()}{Html.Superscript("", "2")}•{ImportanceFactor()} {Ref.Ch26.Qz.Brackets}", 0.00256 * Kz(Elev) * Kd.Places3 * Kzt.Places3 * ImportanceFactor() * Vparam().Value ^ 2, Unit.WindPress.Psf_KPa, "ENGLISH")
    End Function

    Public Property Doverride() As Double = 0
    Protected Function D() As Parameter
        ' A near-zero Doverride uses the average "WindOD" over the whole stack. With no elements
        ' loaded, it falls back to 1.0.
        Return New Parameter("D", "Structure Depth", If(Doverride.IsZero(0.0001), If(RisElems.Count > 0, RisElems.AvgOD("Whole Stack", "WindOD"), 1.0), Doverride), Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    ''' <summary>
    ''' B and L both equal D, because the section is treated as round.
    ''' </summary>
    Public Function B() As Parameter
        Return New Parameter("B", "Structure Width Normal to Wind", D().Value, Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    Protected Function L() As Parameter
        Return New Parameter("L", "Structure Width Parallel to Wind", D().Value, Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    Protected Function Q() As Parameter
        Return ASCE7Functions.Q(B(), H(), Lzm())
    End Function
    ''' <summary>
    ''' With no damping criteria it uses 0.002. Otherwise it adds structural damping for the current
    ''' mode to Ba, and that Ba call also resets FEA and DynMode from the current fields.
    ''' </summary>
    Protected ReadOnly Property Beta As Parameter 'Overall structure damping
        Get
            Dim Symbol = "β"
            Dim Descr = $"Total Along Wind Damping: {Html.Subscript("β", "s")} + {Html.Subscript("β", "a")}"
            Dim val As Double
            If DampCriteria Is Nothing Then
                val = 0.002
            Else
                val = DampCriteria.Calc_Bs(DynMode.ModeNum) + Ba(Riser, FEA, DynMode).Value
            End If

            Return New Parameter(Symbol, Descr, val, Unit.None.Places4)
        End Get
    End Property
    ''' <summary>
    ''' The rigid gust factor is the smaller of G1 and G2. The flexible one is G3, built from the
    ''' resonant response R, which uses the mode frequency, the mean speed Vzm, the sizes H, B and
    ''' L, and the damping Beta.
    ''' </summary>
    Public Function G() As Parameter
        Dim out As New ClsOutput_Collection
        ' The flexible path is taken when the option is on or when IsFlexible reports a frequency
        ' below 1 Hz (or an active STS standard).
        Dim IsFlex As Boolean = Always_Use_Flex_Gf Or IsFlexible()

        Dim IzmVal = Izm()
        Dim LzmVal = Lzm()
        Dim QVal = Q()
        Dim G1 = ASCE7Functions.G1()
        Dim g2 = ASCE7Functions.G2(IzmVal, QVal)
        ' The rigid case returns here with only G1 and G2 in its output. The flexible detail that
        ' follows is built only when IsFlex is true.
        If Not IsFlex Then
            out.Add({G1, g2})
            Return New Parameter("G", "Lessor of G1 Or G2", Math.Min(G1, g2), Unit.None.Places3, "ENGLISH") With {.OutputPre = out}
        End If
        Dim fT = F
        Dim VzmVal = Vzm()
        ' Each reduced frequency (N1, Nh, Nb, Nl) scales F by a length over Vzm. Each then feeds
        ' its own response term (Rn, Rh, Rb, Rl).
        Dim N1 = ASCE7Functions.N1(fT, LzmVal, VzmVal)
        Dim Rn = ASCE7Functions.Rn(N1)
        Dim Nh = ASCE7Functions.Nh(fT, H(), VzmVal)
        Dim Rh = ASCE7Functions.Rh(Nh)
        Dim Nb = ASCE7Functions.Nb(fT, B(), Vzm())
        Dim Rb = ASCE7Functions.Rb(Nb)
        Dim Nl = ASCE7Functions.Nl(fT, L(), Vzm())
        Dim Rl = ASCE7Functions.Rl(Nl)
        ' R combines the four response terms with the total damping Beta, so both the damping and
        ' the mode frequency affect G3.
        Dim R = ASCE7Functions.R(Beta, Rn, Rh, Rb, Rl)
        Dim gR = ASCE7Functions.Gr(F, N1)
        Dim GqVal = ASCE7Functions.Gq(), GvVal = ASCE7Functions.Gv()
        Dim g3 = ASCE7Functions.G3(Izm(), QVal, GqVal, gR, R, GvVal)
        out.AddLine("Gust Factor (Rigid):")
        out.Add({Zm(), Izm(), Lzm(), Q(), Vzm(), G1, g2})
        out.AddBlank()
        If IsFlex Then
            out.AddLine("Gust factor (Flexible Or Dynamically sensitive Structure):")
            out.AddEntries2Col({Nh, Rh, Nb, Rb, Nl, Rl})
            out.AddBlank()
            out.Add(N1)
            out.Add(Rn)
            out.Add(R)
            out.Add(gR)
            out.Add(g3)
            Return New Parameter("G", $"Gust Factor used for Analysis: {g3}", g3.Value, Unit.None.Places3, "ENGLISH") With {.OutputPre = out}
        Else
            Return New Parameter("G", $"Gust Factor used for Analysis: Min({G1},{g2})", Math.Min(G1, g2), Unit.None.Places3, "ENGLISH") With {.OutputPre = out}
        End If
    End Function
    ''' <summary>
    ''' Looks up the STS16 vortex settings in the code dictionary by key.
    ''' </summary>
    Private Function Vortex() As ClsVortex_STS16
        Return Codes.DictionaryVortex("Code_Vortex_STS16")
    End Function

    ''' <summary>
    ''' Returns 1.2 only when the STS basis is active, the vortex code is STS16, the arrangement is
    ''' Group or Custom, and spacing/D ≤ 3. Example: spacing 6 and D 2 give 3, so 1.2. Spacing 7
    ''' gives 3.5, so 1.0.
    ''' </summary>
    Public Function GroupFactor() As Parameter
        Dim result As Double = 1.0
        Dim out As New ClsOutput_Collection
        If STS_Basis And Codes.Code_Vortex = "Code_Vortex_STS16" Then
            If Vortex.Arrangement = "Group" Or Vortex.Arrangement = "Custom" Then
                Dim S = Vortex.Spacing
                If (S / D()) <= 3 Then
                    result = 1.2
                    out.Add("S", "Spacing of group of stacks", Vortex.Spacing, Unit.Length.Ft_m_3places)
                    out.Add("D", "Average OD over top 1/3 of stack", D().Value, Unit.Length.Ft_m_3places)
                    out.Add("S/D", "# of Diameters stacks are apart:  S / D", S / D(), Unit.None.Places2)
                    out.AddLine("Per ASME STS-1-2016 Para 4.3.3.8 increase wind forces by 20%")
                End If
            End If
        End If
        Return New Parameter("Fac_Group", "Group Factor", result, Unit.None.Places3) With {.OutputPre = out}
    End Function

    ''' <summary>
    ''' An STS16 standard with STS wind enabled always counts as flexible. Otherwise the frequency
    ''' decides: 0.8 Hz is flexible, while exactly 1.0 Hz, including the unset-mode default, is
    ''' rigid.
    ''' </summary>
    Public Overridable Function IsFlexible() As Units.Boolean
        If Not Disable_STS_Wind And Codes.Code_Standard = "Code_Std_STS16" Then
            Return New Units.Boolean(Me, "IsFlex", "Is Flexible Structure: STS always considers stacks flexible", , "IsFlexible") With {.Value = True}
        End If
        If F < 1.0 Then
            Return New Units.Boolean(Me, "IsFlex", $"Is Flexible Structure: Per ASCE 7 Flexible since {F}≤1 Hz", , "IsFlexible") With {.Value = True}
        Else
            Return New Units.Boolean(Me, "IsFlex", $"Is Flexible Structure: Per ASCE 7 Rigid since {F}>1 Hz", , "IsFlexible") With {.Value = False}
        End If
    End Function

    ''' <summary>
    ''' STS_Basis and Riser must be set here first, because the helper methods read them. A guyed
    ''' riser permanently sets the stored Disable_STS_Wind box before the path is chosen.
    ''' </summary>
    Public Overrides Function Calc_Wind_Press(_Riser As ClsRiser, _FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        ' The standard name is compared in lower case, so any standard containing "code_std_sts"
        ' counts. A model with more than one FEA restraint never uses the STS basis.
        STS_Basis = (Codes.Code_Standard.ToLower.Contains("code_std_sts") AndAlso Not _FEA.Restraints.Count > 1) ' Make sure there is only one restraint before we use the STS basis
        Riser = _Riser
        Dim OutStr As New ClsOutput_Collection
        If STS_Basis Then
            If Riser.IsGuyed Then Disable_STS_Wind.Value = True
            If Disable_STS_Wind Then
                OutStr.Add(Calc_Wind_Press_ASCE(_FEA, IsLined, False, _DynMode))
            Else
                OutStr.Add(Calc_Wind_Press_STS(_FEA, _DynMode))
            End If
        Else
            OutStr.Add(Calc_Wind_Press_ASCE(_FEA, IsLined, False, _DynMode))
        End If
        Return OutStr.With
    End Function

    ''' <summary>
    ''' Rebinds FEA, RisElems and DynMode to the inputs and clears WindLoads. Each call therefore
    ''' replaces the previous wind load set instead of adding to it.
    ''' </summary>
    Public Overridable Function Calc_Wind_Press_ASCE(_FEA As ClsRisFEA, IsLined As Boolean, Dummy As Boolean, _DynMode As ClsDynMode) As ClsOutput_Collection
        FEA = _FEA
        RisElems = FEA.RisElems
        DynMode = _DynMode
        Dim OutStr As New ClsOutput_Collection
        WindLoads.Clear()

        ' Under the STS basis with STS enabled, this section header is left out.
        If Disable_STS_Wind Or Not STS_Basis Then
            Dim Hdr = $"Wind Loads per {Header.Replace("Wind", "")}"
            OutStr.AddBlank()
            OutStr.AddHdr(0, Hdr, Hdr, "Pressures calculated based upon lowest natural frequency")
        End If
        OutStr.Add(WindInputEcho)
        OutStr.AddBlank()
        Dim zlst As New List(Of Object)
        Dim KzLst As New List(Of Object)
        Dim HLst As New List(Of Object)
        Dim ForceLst As New List(Of Object)
        Dim Area As New List(Of Double)
        Dim LoadLst As New List(Of Double)
        WindPress.Clear()
        List_qz.Clear()

        ' RisElems and FEA.Members are matched by index, so the element and member lists must be
        ' in the same order. Each element uses qz at its top elevation.
        For I = 0 To RisElems.Count - 1
            Dim Memb = RisElems.Item(I)
            Dim zTop = Memb.Elevation
            Dim zBot = RisElems.ElBot(Memb)
            zlst.Add(Memb.Elevation)
            KzLst.Add(Kz(zTop).Value)
            Dim qzVal = Qz(zTop).Value
            List_qz.Add(qzVal)
            ' Example: qz 42.39 with G 0.90 gives a pressure of about 38.15.
            Dim Press = qzVal * G().Value
            WindPress.Add(Press)
            HLst.Add(zBot)
            Area.Add(Memb.WindAreas.Total)
            ' WindAreas.Total is used as an area per unit length, so the product is a line load.
            ' Multiplying by the element length (zTop − zBot) gives its total force. Example:
            ' 38.15·3 ≈ 114.5 lb/ft over 10 ft ≈ 1145 lb.
            Dim Force = Press * Memb.WindAreas.Total
            ForceLst.Add(Force)
            LoadLst.Add(Force * (zTop - zBot))
            WindLoads.AddMembUni_lb_per_ft("Wind Load Uniform", FEA.Members(I).Num, Force, "Wind")
        Next
        ' Parameters built with Qz(0) and Kz(0) here only serve as column headers and notes; their
        ' values are not the ones tabulated.
        Dim Pz = New Parameter("p", $"Wind Pressure: {Qz(0)}•{G()}")
        Dim Table = New ClsTableData(Me, 2, "", Nothing, "", False, False, True)
        Table.Cols.AddCol(ZParam.Parameter, "", Unit.Elevation.Places3, , , zlst)
        Table.Cols.AddCol(Kz(0).Parameter, "", Unit.None.Places3, , , KzLst)
        Table.Cols.AddCol(Qz(0).Parameter, "", Unit.WindPress.Psf_KPa, , , List_qz)
        Table.Cols.AddCol(Pz.Parameter, "", Unit.WindPress.Psf_KPa, , , WindPress)
        Table.Notes.Add({ZParam(), Kz(0), Qz(0), Pz})
        OutStr.Add(Table.Output(, True))

        ' Only the elevation, area and total-load columns gain a "Total" row. The other columns
        ' stay one entry shorter.
        zlst.Add("Total")
        Area.AddSum()
        LoadLst.AddSum()

        Dim Table2 = New ClsTableData(Me, 0, "Wind Loads", "Wind Loads Applied to Stack", "", True, True, True)
        Table2.Cols.AddCol("Top", "Elev", Unit.Elevation.Places3, , , zlst)
        Table2.Cols.AddCol("Bot", "Elev", Unit.Elevation.Places3, , , HLst)
        Table2.Cols.AddCol("Wind", "Press", Unit.WindPress.Psf_KPa, , , WindPress)
        Table2.Cols.AddDouble("Wind", "Area", Unit.WindArea, Area)
        Table2.Cols.AddCol("Uniform", "Load", Unit.Weight.LbPerFt_KgPerm, , , ForceLst)
        Table2.Cols.AddDouble("Total", "Load", Unit.Force.Lb_N, LoadLst)
        OutStr.Add(Table2.Output(, True))
        Return OutStr
    End Function
    Protected Function ZParam() As Parameter
        Dim result = New Parameter("z", "Elevation above grade")
        Return result
    End Function
    ''' <summary>
    ''' The STS path first loads the FEA with the mean wind load alone to get the base moment. It
    ''' then records for each element the mean load plus a dynamic part that grows linearly with
    ''' elevation. Riser must already be set by Calc_Wind_Press.
    ''' </summary>
    Public Function Calc_Wind_Press_STS(_FEA As ClsRisFEA, _DynMode As ClsDynMode) As ClsOutput_Collection
        Dim OutStr As New ClsOutput_Collection
        FEA = _FEA
        RisElems = FEA.RisElems
        DynMode = _DynMode
        ' Only elements lying between the base (0) and the riser height are loaded or reported.
        Dim coll = Riser.RisElems.Where(Function(x) x.TopElev.ElevLessOrMatch(RiserHt) AndAlso x.ElevBot.ElevMoreOrMatch(0))
        Dim ForceVec As Vector(Of Double)
        WindLoads.Clear()

        'Output the Heading
        Dim Bullets = New List(Of Object)
        Dim Hdr = $"Wind Loads per {DescriptionSTS}"
        Dim Subtitle = "Pressures calculated based upon lowest natural frequency"
        OutStr.AddBlank()
        OutStr.AddHdr(0, Hdr, Hdr, Subtitle)
        OutStr.Add(WindInputEcho)

        ' Six load entries per joint, matching the FEA's degrees of freedom. Each element receives
        ' A·qz/(1+6.8·Izm)/12 along the first axis, which turns the per-foot load into a per-inch
        ' load.
        ForceVec = New DenseVector(FEA.Joints.Count * 6)
        WindPress.Clear()

        'Apply the mean along wind load to each element and solve for the moment about the base
        coll.ForEach(Sub(x) FEA.Apply_Memb_Uni_Force(x.IndexNumber - 1, Direction_Vector(1.0, 0.0, 0.0), ForceVec, x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value) / 12))
        ' Loads and LoadsBC get separate copies of the same vector, so a change to one does not
        ' alter the other.
        FEA.Loads = New DenseMatrix(ForceVec.Count, 1)
        FEA.Loads.SetColumn(0, ForceVec)
        FEA.LoadsBC = New DenseMatrix(ForceVec.Count, 1)
        FEA.LoadsBC.SetColumn(0, ForceVec.Clone)
        ' The solve fills FEA.Reactions, from which the base moment is taken.
        FEA.Solve_Linear()
        If FEA.Riser.Supports.TotalCount = 1 Then
            ' With the master-user flag set and a single "Fixed w/ Spring(s)" support, Mz is
            ' summed over all reactions. Otherwise only the first reaction's Mz is used. The
            ' result is always taken as positive.
            If Valretro_ApplicationInfo.IsValretroMasterUser AndAlso FEA.Riser.Supports(0).SupportType.In({"Fixed w/ Spring(s)"}) Then 'Sum the reactions for spring supports
                STSMo = FEA.Reactions.Sum(Function(x) x.Mz.PoundInch.Value).Abs()
            Else
                STSMo = Math.Abs(FEA.Reactions(0).Mz.PoundInch.Value)
            End If
        Else
            ' With more than one support the user is told, and only the header and echo output is
            ' returned. WindLoads stays empty because it was cleared above.
            ValretroBox.Show("There is more than one restraint in this model, and so we can not apply wind loads following the STS method. Please go to Design / Design Codes and select Wind and then check the box DisableSTS.", "")
            Return OutStr
        End If

        'At this point we have the reactions, and can apply the wind forces, 'Record the variables to the Combined Variable Collections
        coll.ForEach(Sub(x) WindPress.Add(Qz(x.Elevation).Value))
        ' Each element's line load is A·qz/(1+6.8·Izm) + 3·z·Mo·(G·(1+6.8·Izm)−1)/(H−base)³, with
        ' Mo in lb-ft (STSMo/12). Example: Mo 100,000, H−base 100, z 50, G 0.9 and Izm 0.2 give a
        ' dynamic term of 3·50·100000·1.124/10⁶ ≈ 16.9 lb/ft.
        coll.ForEach(Sub(x) WindLoads.AddMembUni_lb_per_ft("Wind Load Uniform", FEA.Members(x.IndexNumber - 1).Num, x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value) + 3 * x.Elevation * (STSMo / 12) * (G.Value * (1 + 6.8 * Izm.Value) - 1) / ((H.Value - GlobalVars.RefElevs.Base_Dist) ^ 3), "Wind"))

        'Total up the forces
        Dim SumForce = coll.Select(Function(x) (x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value) + 3 * x.Elevation * (STSMo / 12) * (G.Value * (1 + 6.8 * Izm.Value) - 1) / ((H.Value - GlobalVars.RefElevs.Base_Dist) ^ 3)) * RisElems.RisLen(x)).Sum

        ' Dividing by 12000 turns pound-inches into kip-feet for the label.
        Dim Mo As New Parameter(Html.Subscript("M", "o"), $"Moment due to Mean Along Wind Load @ Base = {Unit.Moment.Kft_KNm.SendStrToForm(STSMo / 12000, GlobalVars.UnitsGlobal)}")
        Dim A = New Parameter(Html.Subscript("A", "tot"), "Total Effective Wind Area taken from 'Wind Area Summary'")
        Dim Wm = New Parameter(Html.Subscript("w", "m"), $"{A}{Html.Superscript("", "*")}•{Qz(0)}/(1+6.8•{Izm()}) [STS Eq 4-2]")
        Dim Wd = New Parameter(Html.Subscript("w", "d"), $"(3•{ZParam()}•{Mo}/{H()}{Html.Superscript("", "3")})•[{G()}•(1+6.8•{Izm()})-1] [STS Eq 4-3]")
        Dim W = New Parameter("w", $"{Wm}+{Wd} [STS Eq 4-1]")
        Dim F = New Parameter("Force", $"Total Force: w•({Html.Subscript("z", "i")}-{Html.Subscript("z", "i+1")})")

        ' The table recomputes wm, wd and w per element with the same expressions used at the load
        ' step above. Any change to the formula must be made in all of those places together.
        Dim Table2 = New ClsTableData(Me, 2, "", Nothing, "", True, False, True)
        Table2.Cols.AddCol("z", "", Unit.Elevation.Places3, coll.Select(Function(x) Math.Round(x.Elevation, 3).ToString).Concat({"Total"}).ToList)
        Table2.Cols.AddCol(Kz(0).Parameter, "", Unit.None.Places3, coll.Select(Function(x) Kz(x.Elevation)).ToList)
        Table2.Cols.AddDouble(Qz(0).Parameter, "", Unit.WindPress.Psf_KPa, coll.Select(Function(x) Qz(x.Elevation).Value).ToList)
        Table2.Cols.AddDouble(A.Parameter, "", Unit.WindArea, coll.Select(Function(x) x.WindAreas.Total).ToList)
        Table2.Cols.AddDouble(Wm.Parameter, "", Unit.UniformForce.Lb_ft, coll.Select(Function(x) (x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value))).ToList)
        Table2.Cols.AddDouble(Wd.Parameter, "", Unit.UniformForce.Lb_ft, coll.Select(Function(x) (3 * x.Elevation * (STSMo / 12) * (G.Value * (1 + 6.8 * Izm.Value) - 1) / ((H.Value - GlobalVars.RefElevs.Base_Dist) ^ 3))).ToList)
        Table2.Cols.AddDouble(W.Parameter, "", Unit.UniformForce.Lb_ft, coll.Select(Function(x) (x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value) + 3 * x.Elevation * (STSMo / 12) * (G.Value * (1 + 6.8 * Izm.Value) - 1) / ((H.Value - GlobalVars.RefElevs.Base_Dist) ^ 3))).ToList)
        Table2.Cols.AddDouble("Total", "Force", Unit.Force.Lb_N, coll.Select(Function(x) (x.WindAreas.Total * Qz(x.Elevation).Value / (1 + 6.8 * Izm.Value) + 3 * x.Elevation * (STSMo / 12) * (G.Value * (1 + 6.8 * Izm.Value) - 1) / ((H.Value - GlobalVars.RefElevs.Base_Dist) ^ 3)) * RisElems.RisLen(x).ToString).Concat({SumForce}).ToList)
        Table2.Notes.Add({ZParam(), Kz(0), Qz(0), A})
        ' Footnote stating that the equation's Cf·D is replaced by the element's total wind area.
        Table2.Notes.AddLine($"{Html.Superscript("", "*")} STS Equation uses {Cf()}•{D()}, but we replace with {A} to account for external attachments")
        Table2.Notes.Add({Wm, Mo, Wd, W, F})
        OutStr.Add(Table2.Output(, True))
        Return OutStr
    End Function

    ''' <summary>
    ''' Both values are taken directly from the global reference elevations.
    ''' </summary>
    Protected Function Hd() As Parameter
        Return New Parameter(Html.Subscript("H", "d"), "Dist from Grade to Stack Bottom", GlobalVars.RefElevs.Base_Dist, Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    Protected Function Ls() As Parameter
        Return New Parameter(Html.Subscript("L", "s"), "Length Shielded from Wind", GlobalVars.RefElevs.Encl_Elev, Unit.Length.Ft_m_3places, "ENGLISH")
    End Function

    ''' <summary>
    ''' Echoes the inputs ahead of either load table. The header is only added off the STS basis,
    ''' because the STS path writes its own.
    ''' </summary>
    Public Overridable Function WindInputEcho() As ClsOutput_Collection
        Dim OutStr As New ClsOutput_Collection
        Dim Hdr = $"{Header} Pressures"
        ' The bullet depends on F and the flexible option. A frequency of 1 Hz or below always
        ' gets the lowest-frequency wording.
        Dim Bullets = If(F > 1.0, If(Always_Use_Flex_Gf, "Wind pressures always calculated using the Flexible Gust Factor", "The lowest nat freq for stack is > 1 Hz, so stack is not a flexible structure"), "Pressures calculated based upon lowest natural frequency")
        If Not STS_Basis Then OutStr.AddHdr(0, Hdr, Hdr, Bullets)
        OutStr.AddBlank()
        ' The ultimate-to-ASD lines appear only when Code_Wind is exactly this standard's value
        ' and the entered speed is ultimate.
        If Me.Code_Wind = "Code_Wind_ASCE705" And EnteredUltimateWindSpeed Then
            OutStr.AddLine("Wind speed basis is Ultimate, so speed must be converted to equivalent speed for ASCE 7-05 (ASD)")
            OutStr.Add(Vult)
            OutStr.Add(Vasd)
            OutStr.AddBlank()
        End If
        OutStr.AddEntries2Col({WindCode, WindLoadBasis()})
        OutStr.AddEntries2Col({Vparam(), ImportanceFactor()})
        OutStr.AddEntries2Col({Cat, ExposureParam()})
        OutStr.AddEntries2Col({F, ModeNum(), H(), D(), B(), Hd(), Ls(), Rho(), Dm(), Ma(), Cf(), Kd, Kzt})
        OutStr.AddBlank()
        OutStr.Add(WindInputEchoBase())
        Return OutStr.With
    End Function

    ''' <summary>
    ''' Calling Ba and Beta here also resets FEA and DynMode from the current fields before the
    ''' damping and G are reported.
    ''' </summary>
    Protected Function WindInputEchoBase() As ClsOutput_Collection
        Dim OutStr As New ClsOutput_Collection
        OutStr.AddLine($"Exposure Constants from {Ref.Ch26.ExpConst.ExpandRefs}:")
        OutStr.AddEntries2Col({Alpha(), Zg(), Atri(), Btri(), Amean(), Bmean(), C(), Llwr(), Eps(), Zmin(), Gq(), Gv()})
        OutStr.AddBlank()
        OutStr.AddLine("Damping for Along Wind:")
        OutStr.Add(Ba(Riser, FEA, DynMode).Output())
        OutStr.Add(GlobalValretroStack.StackSys.DampCriteria.BsParam(DynMode.ModeNum))
        OutStr.Add(Beta)
        OutStr.AddBlank()

        OutStr.Add(IsFlexible.Output())
        OutStr.AddBlank()
        OutStr.Add(G())
        Return OutStr.With
    End Function

    ''' <summary>
    ''' Returns Nothing unless the current vortex code is STS16 or STS21 and the arrangement is
    ''' "Group". In that case the factor is 1.2 when spacing/Dm ≤ 3 and 1.0 otherwise. Example: 6 ft
    ''' over Dm 2 gives 1.2.
    ''' </summary>
    Public Function Fint() As Units.Dimensionless
        Dim flg1 = Codes()?.CurrentVortex?.Code_Vortex.In({"Code_Vortex_STS16", "Code_Vortex_STS21"})
        If flg1 AndAlso If(Codes()?.CurrentVortex?.Arrangement.In({"Group"}), False) Then
            Dim D_Space = New Units.Length(Me, Html.Subscript("D", "space"), "Center to Center Spacing", Nothing, PublicConst.Sign.Signed, "Fint") With {.SetDefaultValue = Units.Length.From.Feet(Codes()?.CurrentVortex?.Spacing), .SetDefaultFeetMeters = True}
            Dim R_Int = New Units.Dimensionless(Me, Html.Subscript("R", "int"), $"Spacing Ratio: {D_Space}/{Dm()}", Nothing, PublicConst.Sign.Signed, "Fint") With {.SetDefaultValue = Units.Dimensionless.From.Places5(D_Space.Feet.Value / Dm().Value)}
            Dim F_Int = New Units.Dimensionless(Me, Html.Subscript("F", "int"), $"STS Interference Fac {Html.Subscript($"{Ref.Sec}4.3.3.8")}", Nothing, PublicConst.Sign.Signed, "Fint") With {.SetDefaultValue = Units.Dimensionless.From.Places3(If(R_Int.Value.IsLessThanOrEqual(3), 1.2, 1.0)), .EntriesPre = New Entries From {D_Space, R_Int}}
            Return F_Int
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Multiplies the base Cf by Fint when it exists. Example: Cf 0.70 with Fint 1.2 gives 0.84,
    ''' and the description notes the factor.
    ''' </summary>
    Public Function Cf() As Parameter
        Dim CfOut = ASCE7Functions.Cf(Riser, H(), Qz(H()))
        Dim F_Int = Fint()
        If F_Int IsNot Nothing Then
            CfOut.EntriesPre.Add(Fint)
            CfOut.Description &= $"(Incl {F_Int})"
            CfOut.Value *= F_Int.Value
        End If
        Return CfOut
    End Function

    ''' <summary>
    ''' Figure label shown in the shape factor's description. Being overridable lets a derived class
    ''' show its own figure.
    ''' </summary>
    Protected Overridable Property ShapeFactorFigureReference As String = "6-21"
    ''' <summary>
    ''' Applies the same Fint multiplier as Cf, using qz at the given elevation.
    ''' </summary>
    Public Overrides Function ShapeFactorCylinder(OD_ft As Double, Optional OverallHt_ft As Double = 0, Optional WindElev_ft As Double = 0) As Parameter
        Dim F_Int = Fint()
        Return New Parameter(Html.Subscript("C", "f"), $"Round Shape Factor{If(F_Int Is Nothing, "", $" (Incl {F_Int}) ")}{Html.Subscript($"{Ref.Fig}{ShapeFactorFigureReference}")}", ASCE7Functions.Calc_Shape_Factor_Round(Qz(WindElev_ft), OD_ft, OverallHt_ft) * If(F_Int Is Nothing, 1.0, F_Int.Value), Unit.None.Places3, "ENGLISH")
    End Function

    ''' <summary>
    ''' ASD adds three combinations and strength adds four. The last strength entry, D+W, is added
    ''' with the two flags reversed relative to the others.
    ''' </summary>
    Public Overridable Sub StdWindCombinations(ByRef Combos As ClsLoadCombo_Collection, Stress_ASD As Boolean, SF As Single, IsGuyed As Boolean)
        Dim LoadFacs As ClsLoadFac_Collection
        If Stress_ASD Then
            Combos.Description.Add("  Based upon ASCE 7-05 For ASD Loads (Section 2.4)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddWind(1.0)
            Combos.AddGuyorSelf("D+W", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddLive(0.75)
            LoadFacs.AddWind(0.75)
            Combos.AddGuyorSelf("D+0.75*L+0.75*W", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.6)
            LoadFacs.AddWind(1.0)
            Combos.AddGuyorSelf("0.6*D+W", True, False, SF, LoadFacs, IsGuyed)

        Else
            Combos.Description.Add("  Based upon ASCE 7-05 for Strength Loads (Section 2.3)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.2)
            LoadFacs.AddWind(0.8)
            Combos.AddGuyorSelf("1.2*D+0.8*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.2)
            LoadFacs.AddLive(1.0)
            LoadFacs.AddWind(1.6)
            Combos.AddGuyorSelf("1.2*D+1.0*L+1.6*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.9)
            LoadFacs.AddWind(1.6)
            Combos.AddGuyorSelf("0.9*D+1.6*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddWind(1.0)
            Combos.AddGuyorSelf("D+W", False, True, SF, LoadFacs, IsGuyed)
        End If
    End Sub

    ''' <summary>
    ''' Edition named in the combination descriptions, e.g. "ASCE 7-05", taken from the Header.
    ''' </summary>
    Protected Function Edition() As String
        Return Header.Replace("Wind", "").Trim
    End Function

    ''' <summary>
    ''' Does nothing when no seismic code is selected.
    ''' </summary>
    Public Overridable Sub StdSeismicCombinations(ByRef Combos As ClsLoadCombo_Collection, Stress_ASD As Boolean, SF As Single, IsGuyed As Boolean)
        If Codes.Code_Seismic = "Code_Seismic_None" Then Exit Sub
        Dim LoadFacs As ClsLoadFac_Collection
        Select Case Codes.SeismicDescriptions.Basis
            Case "ASD"
                ' SF is passed by value, so this division only changes the combinations added by
                ' this call. Example: 1.33/1.5 ≈ 0.887.
                SF = SF / 1.5
                Combos.Description.Add($"  Since {Edition()} is based upon Strength loads for seismic and the seismic criteria selected")
                Combos.Description.Add("  uses ASD loads, we adjust the Stress Factor by dividing it by 1.5.  SF = " & Format(SF, "#.###"))
            Case Else
        End Select
        ' The ASD set scales both horizontal and vertical seismic by 0.7. The third combination
        ' subtracts the vertical part.
        If Stress_ASD Then
            Combos.Description.Add($"  Based upon {Edition()} for ASD Loads (Sec 2.4)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddSeismic(0.7)
            LoadFacs.AddSeismicVer(0.7)
            Combos.AddGuyorSelf("D + 0.7*(Eh+Ev)", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddLive(0.75)
            LoadFacs.AddSeismic(0.7 * 0.75)
            LoadFacs.AddSeismicVer(0.7 * 0.75)
            Combos.AddGuyorSelf("D+0.75*L+0.75*0.7*(Eh+Ev)", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.6)
            LoadFacs.AddSeismic(0.7)
            LoadFacs.AddSeismicVer(-0.7)
            Combos.AddGuyorSelf("0.6*D+0.7*(Eh-Ev)", True, False, SF, LoadFacs, IsGuyed)

        Else
            ' The strength set uses full seismic factors. The final D+0.7·(Eh+Ev) entry is added
            ' with flags that differ from the other two.
            Combos.Description.Add($"  Based upon {Edition()} for Strength Loads (Sec 2.3)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.2)
            LoadFacs.AddLive(1.0)
            LoadFacs.AddSeismic(1.0)
            LoadFacs.AddSeismicVer(1.0)
            Combos.AddGuyorSelf("1.2*D+1.0*L+1.0*(Eh+Ev)", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.9)
            LoadFacs.AddSeismic(1.0)
            LoadFacs.AddSeismicVer(-1.0)
            Combos.AddGuyorSelf("0.9*D+1.0*(Eh-Ev)", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddSeismic(0.7)
            LoadFacs.AddSeismicVer(0.7)
            Combos.AddGuyorSelf("D+0.7*(Eh+Ev)", False, True, SF, LoadFacs, IsGuyed)
        End If
    End Sub

    ''' <summary>
    ''' Fixed-point iteration. Each pass guesses V, recomputes G (which depends on V through Vzm and
    ''' the damping), then solves Press = G·0.00256·Kz·I·V² for V. It stops when the change is under
    ''' 0.25 mph. Kd and Kzt are not part of this back-calculation. Each pass writes V, which runs
    ''' Validate, and V is restored to its entered value at the end.
    ''' </summary>
    Public Function Equiv_Speed_ASCE705(Elev As Double, Press As Double) As Double
        ' Kh and Ig are fixed at 1 here, so only Kz and the importance factor stay in the divisor.
        ' The first guess is 100.
        Dim Ig As Double = 1.0
        Dim Kh As Double = 1.0
        Dim OldSpeed As Double = 100
        Dim NewSpeed As Double
        Dim SavedV As Double = V
        ' Example: Press 38.15, G 0.90, Kz 1.0 and I 1.15 give qs ≈ 42.39 and a speed of
        ' √(42.39/0.002944) ≈ 120.
        Do
            V = OldSpeed
            Dim qs = Press / G().Value
            NewSpeed = (qs / (0.00256 * Kz(Elev) * Kh * Ig * ImportanceFactor())) ^ 0.5
            OldSpeed = NewSpeed
        Loop Until (Math.Abs(NewSpeed - V) < 0.25)
        ' Restoring the saved V runs Validate again, which brings the checks back in line with the
        ' entered speed.
        V = SavedV
        Return NewSpeed
    End Function
End Class
