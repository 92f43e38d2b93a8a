' Models seismic design-load inputs and results for three building-code editions, each class
' inheriting the previous one and changing only its constructor defaults, labels, lookup tables
' and file prefix. The 2024 class adds a multi-period response spectrum, stored as period and
' acceleration pairs, and the Use2Period switch picks the route. When it is true, Sa, CsCalc, Cs
' and CalculationCs follow the two-period formulas and the base-class Cs limits. When it is false,
' Sa is read from the spectrum list and Cs gets only a lower limit. Validate uses the
' DisableValidation flag so that the property-change notifications it raises cannot start a nested
' validation.
Imports MathNet.Numerics
Imports PdfSharp
Imports System.Windows
Imports System.Windows.Documents
Imports ZalsaDex.General

<Serializable()>
Public Class ClsEQ_IBC15
    Inherits ClsEQ_IBC12

    Public Overrides Property Title As String
    Public Overrides Property TitleUI As UIEntry

    Public Sub New()
        Title = "Standard: IBC 2015 (ASCE 7-10)"
        ' Title is assigned first because its current value is passed into the UIEntry and copied
        ' to Description.
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "IBC 2015 International Building Code", NameOf(TitleUI)) With {.Description = Title}

        FilePrefix = "IBC15"
        Code_Seismic = "Code_Seismic_IBC15"
        Header = $"Seismic {DescriptionShort}"
    End Sub

    ''' <summary>
    ''' Declared Overloads, not Overrides, so which Clone runs depends on the declared type of the
    ''' reference it is called through.
    ''' </summary>
    Public Overloads Function Clone() As ClsEQ_IBC15

        Dim B As New ClsEQ_IBC15

        B.Title = Title
        B.Category = Category
        B.SiteClass = SiteClass
        ' Only the Value is copied into the new instance's own S1 object, so the clone and the
        ' source never share an input object.
        B.S1.Value = S1.Value
        B.Ss.Value = Ss.Value
        B.Ra.Value = Ra.Value
        B.Tl = Tl

        B.Use2Period.Value = Use2Period.Value

        ' CloneBase runs last and copies the remaining inherited state into B.
        CloneBase(B)

        Return B
    End Function

End Class

<Serializable()>
Public Class ClsEQ_IBC21
    Inherits ClsEQ_IBC15

    Public Overrides Property Title As String
    Public Overrides Property TitleUI As UIEntry

    Public Sub New()
        Title = "Standard: IBC 2021 (ASCE 7-16)"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "IBC 2021/2018 International Building Code", NameOf(TitleUI)) With {.Description = Title}

        ' These defaults replace the ones set by the inherited constructor, which has already run.
        Category = "III"
        SiteClass = "D"
        S1.Places3.Value = 0.5
        Ss.Places3.Value = 0.5
        Ra.Places3.Value = 2.0
        ' Each Fa or Fv column header lines up by index with one entry of a site class's list.
        FaColumnHeaders = New List(Of Double)({0.25, 0.5, 0.75, 1.0, 1.25, 1.5})
        ' A value is either one Double for the whole row or a List of six Doubles, so any code
        ' that reads it must handle both types.
        FaSiteClassValues = New Dictionary(Of String, Object) From {
            {"A", 0.8},
            {"B", 0.9},
            {"C", New List(Of Double)({1.3, 1.3, 1.2, 1.2, 1.2, 1.2})},
            {"D", New List(Of Double)({1.6, 1.4, 1.2, 1.1, 1.0, 1.0})},
            {"E", New List(Of Double)({2.4, 1.7, 1.3, 99, 99, 99})}
        }
        FvColumnHeaders = New List(Of Double)({0.1, 0.2, 0.3, 0.4, 0.5, 0.6})
        FvSiteClassValues = New Dictionary(Of String, Object) From {
            {"A", 0.8},
            {"B", 0.8},
            {"C", New List(Of Double)({1.5, 1.5, 1.5, 1.5, 1.5, 1.4})},
            {"D", New List(Of Double)({2.4, 2.2, 2.0, 1.9, 1.8, 1.7})},
            {"E", New List(Of Double)({4.2, 99, 99, 99, 99, 99})}
        }

        CsMaxLessTlEqn = "Eqn 12.8-3"
        CsMaxGreaterTlEqn = "Eqn 12.8-4"
        Csmin_044Eqn = "Eqn 15.4-1"
        Csmin_S1Greater0_6Eqn = "Eqn 15.4-2"

        FilePrefix = "IBC21"
        Code_Seismic = "Code_Seismic_IBC21"
        Header = $"Seismic {DescriptionShort}"
    End Sub

    Public Overloads Function Clone() As ClsEQ_IBC21

        Dim B As New ClsEQ_IBC21

        B.Title = Title
        B.Category = Category
        B.SiteClass = SiteClass
        B.S1.Value = S1.Value
        B.Ss.Value = Ss.Value
        B.Ra.Value = Ra.Value
        B.Tl = Tl

        B.Use2Period.Value = Use2Period.Value

        CloneBase(B)

        Return B
    End Function

End Class

<Serializable()>
Public Class ClsEQ_IBC24
    Inherits ClsEQ_IBC21

    ''' <summary>
    ''' Holds the spectrum points used by Sa whenever Use2Period is false.
    ''' </summary>
    Public Property EQResponseList As ClsEQ_Response_Collection
    ''' <summary>
    ''' Exposes only an item count for display, and reports "0 Entries" when HasItems is false.
    ''' </summary>
    Public Property EQResponse As String
        Get
            If EQResponseList.HasItems Then
                Return $"{EQResponseList.Count} Entries"
            Else
                Return $"0 Entries"
            End If
        End Get
        Set(value As String)
            ' The assigned value is discarded; setting the property only raises a change notice so
            ' bound views refresh the count.
            RaisePropertyChanged(NameOf(EQResponse))
        End Set
    End Property
    Public Property EQResponseUI As UIButton
    Public Sub EQResponseClick()
        ' Validate runs after the editor closes, so the errors and the count reflect the edited
        ' list.
        WPFUserInputDG.Edit(EQResponseList, "Response Spectrum", 950, 450, False, False, Nothing)
        Validate()
    End Sub
    Public Overrides Property S1 As Units.Dimensionless
    Public Overrides Property Ss As Units.Dimensionless
    ''' <summary>
    ''' Read-only, yet the Units objects behind it are created in the constructor and their Value
    ''' stays settable, which Clone and FileIO rely on.
    ''' </summary>
    Public Overrides ReadOnly Property Sm1Input As Units.Dimensionless 'Entered from ASCE 7 Online Hazards tool
    Public Overrides ReadOnly Property SmsInput As Units.Dimensionless

    Public Overrides Property Title As String
    Public Overrides Property TitleUI As UIEntry

    Public Sub New()

        ' The default spectrum has 22 points, with periods rising from 0 to 10 seconds.
        EQResponseList = New ClsEQ_Response_Collection(False, True) From {
            New ClsEQ_Response(0.0, 0.47, False),
            New ClsEQ_Response(0.01, 0.48, False),
            New ClsEQ_Response(0.02, 0.48, False),
            New ClsEQ_Response(0.03, 0.48, False),
            New ClsEQ_Response(0.05, 0.53, False),
            New ClsEQ_Response(0.075, 0.65, False),
            New ClsEQ_Response(0.1, 0.74, False),
            New ClsEQ_Response(0.15, 0.87, False),
            New ClsEQ_Response(0.2, 0.99, False),
            New ClsEQ_Response(0.25, 1.11, False),
            New ClsEQ_Response(0.3, 1.22, False),
            New ClsEQ_Response(0.4, 1.29, False),
            New ClsEQ_Response(0.5, 1.26, False),
            New ClsEQ_Response(0.75, 1.08, False),
            New ClsEQ_Response(1.0, 0.93, False),
            New ClsEQ_Response(1.5, 0.73, False),
            New ClsEQ_Response(2.0, 0.59, False),
            New ClsEQ_Response(3.0, 0.42, False),
            New ClsEQ_Response(4.0, 0.32, False),
            New ClsEQ_Response(5.0, 0.26, False),
            New ClsEQ_Response(7.5, 0.15, False),
            New ClsEQ_Response(10.0, 0.094, False)
        }
        EQResponseUI = New UIButton(Me, NameOf(EQResponse), "Design Spectrum", $"Enter the design response spectrum spectrum. ASCE 7 defines the design response spectrum as 2/3 of the Multi-period 5% damped {Subscript("MCE", "r")} spectrum.", NameOf(EQResponseUI)) With {.Description = "Multi-Period Design Spectrum"}
        With EQResponseUI
            .ClickMethod = AddressOf EQResponseClick
            ' The button is shown only in multi-period mode, when Use2Period is false.
            .SetVisibility = Function(x As ClsEQ_IBC24) Not x.Use2Period
        End With

        S1 = New Units.Dimensionless(Me, Subscript("S", "1"), "Spectral Acceleration for 1 sec. Period", "(Figs 1615.1(1) through(10))(i.e. 20% entered as 0.2)", PublicConst.Sign.UnSigned, NameOf(S1))
        Ss = New Units.Dimensionless(Me, Subscript("S", "s"), "Spectral Acceleration for Short Period", "(Figs 1615.1(1) through(10))(i.e. 20% entered as 0.2)", PublicConst.Sign.UnSigned, NameOf(Ss))
        ' Both MCE inputs start at a default of 1.75 through Places3.
        _Sm1Input = New Units.Dimensionless(Me, Subscript("S", "M1"), "Spectral Response acceleration at 1 sec period", $"{Subscript("MCE", "R")}, 5% damped, spectral response acceleration parameter at a period of 1 sec adjusted for site class effects.  This value is obtained from the ASCE 7 Online Hazards tool.", PublicConst.Sign.UnSigned, NameOf(Sm1Input)) With {.SetDefaultValue = Units.Dimensionless.From.Places3(1.75)}
        _SmsInput = New Units.Dimensionless(Me, Subscript("S", "MS"), "Spectral Response acceleration short periods", $"{Subscript("MCE", "R")}, 5% damped, spectral response acceleration parameter at short periods adjusted for site class effects.  This value is obtained from the ASCE 7 Online Hazards tool.", PublicConst.Sign.UnSigned, NameOf(SmsInput)) With {.SetDefaultValue = Units.Dimensionless.From.Places3(1.75)}

        Title = "Standard: IBC 2024 (ASCE 7-22)"
        TitleUI = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, PublicUnits.Unit.String, Title, "IBC 2024 International Building Code", NameOf(TitleUI)) With {.Description = Title}

        ' Validation is enabled here so later Validate calls are not skipped.
        DisableValidation = False
        Category = "III"
        SiteClass = "D"
        S1.Places3.Value = 0.5
        Ss.Places3.Value = 0.5
        Ra.Places3.Value = 2.0
        ' New instances start in multi-period mode.
        Use2Period.Value = False

        CsMaxLessTlEqn = "Eqn 12.8-4"
        CsMaxGreaterTlEqn = "Eqn 12.8-5"
        Csmin_044Eqn = "Eqn 15.4-1"
        Csmin_S1Greater0_6Eqn = "15.4-2"

        FilePrefix = "IBC24"
        Code_Seismic = "Code_Seismic_IBC24"
        Header = $"Seismic {DescriptionShort}"
    End Sub

    Public Overloads Function Clone() As ClsEQ_IBC24

        Dim B As New ClsEQ_IBC24

        B.Title = Title
        ' The null-conditional call leaves B's list as Nothing when this list is Nothing, and
        ' otherwise replaces the default list made by B's constructor.
        B.EQResponseList = EQResponseList?.Clone
        B.Category = Category
        B.SiteClass = SiteClass
        B.S1.Value = S1.Value
        B.Ss.Value = Ss.Value
        B.Sm1Input.Value = Sm1Input.Value
        B.SmsInput.Value = SmsInput.Value
        B.Ra.Value = Ra.Value
        B.Tl = Tl

        B.Use2Period.Value = Use2Period.Value

        CloneBase(B)

        Return B
    End Function

    Public Overrides ReadOnly Property UserInput As IEnumerable(Of IEntry)
        Get
            ' This array sets which entries appear in the input form and their order.
            Return {TitleUI, CategoryUI, SiteClassUI, Use2Period, S1, Ss, Sm1Input, SmsInput, EQResponseUI, Ra, TlUI, Fac_Live, Fac_Oper}
        End Get
    End Property

    Public Overrides Sub Validate()
        ' A call made while validation is already running returns at once, so notifications raised
        ' below cannot recurse into Validate.
        If DisableValidation Then Exit Sub

        DisableValidation = True

        ClearErrorsAll()
        ValidateBase()

        ' The spectrum list is checked only in multi-period mode, the only mode that reads it.
        If Not Use2Period Then
            GetErrors(EQResponseList, NameOf(EQResponse), Header, True)
            RaisePropertyChanged(NameOf(EQResponse))
        End If

        Me.RaisePropertyChangedAll()

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' For example, Sd1 0.6 and Sds 1.0 give To = 0.2 × 0.6 / 1.0 = 0.12 s. A zero Sds gives an
    ''' infinite or NaN Double rather than an exception.
    ''' </summary>
    Protected Function [To]() As Parameter
        Return New Parameter(Subscript("T", "o"), $"0.2•{Sd1()}/{Sds()}", 0.2 * Sd1().Value / Sds().Value, PublicUnits.Unit.Time.Seconds, "ENGLISH")
    End Function
    ''' <summary>
    ''' With the same numbers, Ts = 0.6 / 1.0 = 0.6 s.
    ''' </summary>
    Protected Function Ts() As Parameter
        Return New Parameter(Subscript("T", "s"), $"{Sd1()}/{Sds()}", Sd1().Value / Sds().Value, PublicUnits.Unit.Time.Seconds, "ENGLISH")
    End Function

    Protected Function Sa() As Parameter
        If Use2Period Then
            ' Select Case takes the first matching branch, so the T > Tl test wins over the
            ' plateau range whenever Tl is below Ts.
            Select Case T.Value
                Case < [To].Value
                    ' Example: Sds 1.0, T 0.06 and To 0.12 give 1.0 × (0.4 + 0.6 × 0.5) = 0.7.
                    Return New Parameter(Subscript("S", "a"), $"{Sds}•(0.4+0.6•{T}/{[To]} [Eqn 11.4-3]", Sds * (0.4 + 0.6 * T / [To]), PublicUnits.Unit.None.Places3, "ENGLISH") 'Eqn 11.4-3
                Case > Tl
                    ' Example: Sd1 0.6, Tl 8 and T 10 give 0.6 × 8 / 100 = 0.048.
                    Return New Parameter(Subscript("S", "a"), $"{Sd1}•{TlUI.Parameter}/{T.Superscript("2")} [Eqn 11.4-5]", Sd1().Value * Tl / T().Value ^ 2, PublicUnits.Unit.None.Places3, "ENGLISH") 'Eqn 11.4-5
                Case [To].Value To Ts().Value
                    Return New Parameter(Subscript("S", "a"), $"{Sds} [{Ref.Sec} 11.4.5.2(2)]", Sds.Value, PublicUnits.Unit.None.Places3, "ENGLISH")
                Case Else
                    ' Reached for Ts < T ≤ Tl. For example, Sd1 0.6 and T 1.0 give 0.6.
                    Return New Parameter(Subscript("S", "a"), $"{Sd1}/{T} [Eqn 11.4-4]", Sd1() / T, PublicUnits.Unit.None.Places3, "ENGLISH") 'Eqn 11.4-4
            End Select
        Else 'T1>10 then 10 sec is used.
            ' Periods above 10 s are looked up at 10 s, the last period in the default list.
            Return New Parameter(Subscript("S", "a"), $"Lookup from Multi-Period Response Spectrum", If(T.Value > 10, EQResponseList.FindResponse(10.0F), EQResponseList.FindResponse(T.Value)), PublicUnits.Unit.None.Places3, "ENGLISH")
        End If
    End Function

    Protected Overrides Function CsCalc() As Parameter
        ' Two-period mode keeps the inherited calculation unchanged.
        If Use2Period Then Return MyBase.CsCalc()

        ' Example: Sa 1.26, Ra 2.0 and Ie 1.25 give 1.26 / (2.0 / 1.25) = 0.7875.
        Return New Parameter(Sa() / (Ra.Places3 / Ie), Subscript("C", "s_calc"), $"Seismic Response Coeff: {Sa()}/({Ra}/{Ie()}) [Eqn 12.8-2]", PublicUnits.Unit.None.Places3)
    End Function

    Protected Overrides Function Cs() As Parameter
        ' Takes the numeric value of CsCalc so it can be limited below before being wrapped in a
        ' new Parameter.
        Dim val As Double = CsCalc()

        If Use2Period Then
            ' The upper limit is tested first, so a value above Csmax never reaches the Csmin
            ' check.
            If val > Csmax(0, 0) Then
                val = Csmax(0, 0)
            ElseIf val < Csmin(0) Then
                val = Csmin(0)
            End If

            Return New Parameter(val, Subscript("C", "s"), $"{CsCalc()} except that {Csmin(0)} ≤ {CsCalc()} ≤ {Csmax(0, 0)}", PublicUnits.Unit.None.Places3)
        Else
            ' Multi-period mode applies only the Csmin floor and has no Csmax cap.
            If val < Csmin(0) Then val = Csmin(0)

            Return New Parameter(val, Subscript("C", "s"), $"{CsCalc()} except that {CsCalc()} ≥ {Csmin(0)}", PublicUnits.Unit.None.Places3)
        End If
    End Function

    ''' <summary>
    ''' Builds the Cs report in the order used by Cs: inputs, optional spectrum table, category
    ''' rows, then CsCalc, limits and the final Cs.
    ''' </summary>
    Public Overrides Function CalculationCs() As ClsOutput_Collection

        CalculationCs = New ClsOutput_Collection
        CalculationCs.Add({Kfac(0), PublicConst.Blank()})
        CalculationCs.Add({SmsInput, Sm1Input, Sds(), Sd1(), PublicConst.Blank()})

        If Not Use2Period Then
            CalculationCs.AddLine("Multi-Period Response Spectrum:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            CalculationCs.Add(EQResponseList.Generate_Output())
        End If

        CalculationCs.Add({CatShort(), Cat1Sec()})
        CalculationCs.AddBlank()

        CalculationCs.Add({CsCalc(), Csmin(0)})

        ' Csmax is printed only when Cs applied it, which matches the branch taken in Cs.
        If Use2Period Then CalculationCs.Add({Csmax(0, 0)})

        CalculationCs.Add({Cs(), PublicConst.Blank()})
    End Function

    Public Overrides Sub FileIO(prefix As String)

        'Calls calculation version specific module FileIO(prefix)

        prefix = prefix & FilePrefix & "." 'Add standard identifier to prefix

        ' The base class gets the already-extended prefix, so its keys are also grouped under this
        ' standard's prefix.
        MyBase.FileIO(prefix)

        ' Each LineIO call gets a key and a default of False or 0.
        Use2Period.All.LineIO(prefix & NameOf(Use2Period), False)
        Sm1Input.Places3.LineIO(prefix & NameOf(Sm1Input), 0)
        SmsInput.Places3.LineIO(prefix & NameOf(SmsInput), 0)

        ' The spectrum list handles its own entries under a key built from the same prefix.
        EQResponseList.FileIO(prefix & NameOf(EQResponseList))
    End Sub
End Class
