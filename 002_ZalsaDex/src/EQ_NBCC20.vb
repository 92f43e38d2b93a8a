' Supplies the 2020 edition of the Canadian seismic standard on top of the 2015 class. It adds six
' spectral-acceleration inputs from 0.2 to 10 s, a button and help text pointing users to the
' national hazard lookup, range checks and new defaults. Calculations stores the model and asks
' UseSimplified whether the equivalent static procedure applies. It then writes a header, echoes
' the inputs and Ta, and hands off to the simplified or the detailed path of the base class.
' UseSimplified combines a seismic category, graded from IE times the 0.2 s and 1 s values, with a
' height-and-period test. S(T) interpolates the design spectrum between the six inputs, and Mv
' picks a higher-mode factor from the ratio of the 0.2 s value to the 5 s value.
Imports ZalsaDex.PublicUnits

''' <summary>
''' The NBCC2020 Standard
''' </summary>
<Serializable>
Public Class EQ_NBCC20
    Inherits EQ_NBCC15
    Implements IUserInput


    Public Overrides Property Title As String = "Standard: NBCC 2020"

    ''' <summary>
    ''' Initialized after Title's own initializer above, so the entry's caption and Description pick
    ''' up the overridden title text.
    ''' </summary>
    Public Overrides Property TitleUI As UIEntry = New UIEntry(Me, NameOf(Title), PublicConst.UITypes.Title, _
PublicUnits.Unit.String, Title, "National Building Code of Canada 2020", "TitleUI") With {.Description = Title}


    ''' <summary>
    ''' 	For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the
    '''Sa(T,X) at 0.2 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_02 As New Units.Dimensionless(Me, String.Format("S{0}(0.2,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 0.2 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 0.2 sec", PublicConst.Sign.UnSigned, NameOf(SA_02)) With {.SetDefaultFlex5 = True}


    ''' <summary>
    '''For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the
    '''Sa(T,X) at 0.5 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_05 As New Units.Dimensionless(Me, String.Format("S{0}(0.5,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 0.5 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 0.5 sec", PublicConst.Sign.UnSigned, NameOf(SA_05)) With {.SetDefaultFlex5 = True}


    ''' <summary>
    ''' For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3),  the
    '''Sa(T,X) at 1.0 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_10 As New Units.Dimensionless(Me, String.Format("S{0}(1,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 1 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 1 sec", PublicConst.Sign.UnSigned, NameOf(SA_10)) With {.SetDefaultFlex5 = True}


    ''' <summary>
    ''' For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3),  the
    '''Sa(T,X) at 2.0 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_20 As New Units.Dimensionless(Me, String.Format("S{0}(2,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 2 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 2 sec", PublicConst.Sign.UnSigned, NameOf(SA_20)) With {.SetDefaultFlex5 = True}


    ''' <summary>
    ''' For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3),  the
    '''Sa(T,X) at 5.0 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_50 As New Units.Dimensionless(Me, String.Format("S{0}(5,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 5 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 5 sec", PublicConst.Sign.UnSigned, NameOf(SA_50)) With {.SetDefaultFlex5 = True}


    ''' <summary>
    ''' For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3),  the
    '''Sa(T,X) at 10.0 sec period.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Property SA_100 As New Units.Dimensionless(Me, String.Format("S{0}(10,X)", Html.Subscript("a")),
"Spectral Response Acceleration at 10 Sec Period",
"For site designation X, as determined with sentence 4.1.8.4(2) and 4.1.8.4(3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X), at period T of 10 sec", PublicConst.Sign.UnSigned, NameOf(SA_100)) With {.SetDefaultFlex5 = True}

    ''KEEP THIS PROCEDURE BECAUSE THIS STRING WILL PUT THE BUTTON IN THE FORM
    Public ReadOnly Property NBCCWebsite As String
        Get
            Return "Visit Website"
        End Get
    End Property

    ''' <summary>
    ''' Binds to NBCCWebsite by name for its caption and routes clicks to NBCCWebsiteClick, which
    ''' hands the hazard lookup page address to Process.Start.
    ''' </summary>
    Public Property NBCCWebsiteUI As UIButton = New UIButton(Me, NameOf(NBCCWebsite), "Web", "Website link provided by Canada to lookup seismic values for specific locations.", NameOf(NBCCWebsiteUI)) With {.Description = "NBCC Seismic Hazard Tool", .ClickMethod = AddressOf NBCCWebsiteClick}

    Private Sub NBCCWebsiteClick()
        System.Diagnostics.Process.Start("https://earthquakescanada.nrcan.gc.ca/hazard-alea/interpolat/nbc2020-cnb2020-en.php")
    End Sub

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get

            Dim x As New ClsOutput_Collection

            x.AddLineMulti("The NBCC 20 criteria for seismic now requires that the user visit a website to obtain the values for the seismic analysis.  Para 4.1.8.4 indicates the following:", , , , , 105)
            x.AddLineMulti("For site designation X, as determined in accordance with Sentence (2) or (3), the peak ground acceleration, PGA(X), the peak ground velocity, PGV(X), and the 5%-damped spectral acceleration values, Sa(T,X) at periods T of 0.2 s, 0.5 s, 1.0 s, 2.0 s, 5.0 s and 10.0 s shall", , , , , 105)
            x.AddLineMulti("a) except as provided in Sentence (4) be determined in accordance with subsection 1.1.3, and", , , , , 105)
            x.AddLineMulti("b) except as provided in Article 4.1.8.23, correspond to a 2% probability of exceedance in 50 years", , , , , 105)

            x.AddBlank()

            x.AddLineMulti("Sentence (4) provides for site-specific geotechnical evaluation to obtain the values of Sa(T,X) for site designation X. For most users that don't have site specific data, the more common method is to look up the values for the site from the website provided by NBCC.", , , , , 105)

            x.AddBlank()

            x.AddURL("NBCC Site for Seismic Values", "https://earthquakescanada.nrcan.gc.ca/hazard-alea/interpolat/nbc2020-cnb2020-en.php", "NBCC Website Link")

            x.AddBlank()

            x.AddLineMulti("Using the website link, in most cases the user will select the option 'Site Class (Xs)', and then select the appropriate site class.  After entering the location, the seismic values will then be provided for Sa(T,X) for 0.2 s, 0.5 s, etc.. and entered into this form.", , , , , 105)

            ' Uses UIEntries rather than a separate list, so adding or removing an entry there
            ' also changes this help; the paragraphs collected in x are passed in alongside.
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, , , , , x, TOCLevel, HeaderTextHorizontalAlignment)

        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The array order sets the sequence in which entries are exposed. The six SA objects
            ' are entries themselves, while IE, site class, Rd and Ro appear through their UI
            ' wrappers, and the last two entries come from the base class.
            Return {TitleUI, NBCCWebsiteUI, SA_02, SA_05, SA_10, SA_20, SA_50, SA_100, IEUI, SiteClassUI, RdUI, RoUI, Fac_Live, Fac_Oper}
        End Get
    End Property

    Public Overrides Sub Validate()
        ' Starts from an empty error list, so only problems found by the checks below remain
        ' afterwards.
        ClearErrorsAll()
        ' Together with the next call this bounds IE to 0.8 through 1.5 inclusive; the default of
        ' 1.3 passes, while 1.6 fails the second check.
        ValueMeets(NameOf(IE), IE, ">=", 0.8, Unit.None.Places3, Header, "", True, True, 0.01)
        ValueMeets(NameOf(IE), IE, "<=", 1.5, Unit.None.Places3, Header, "", False, True, 0.01)
        ' The null-conditional skips any SA entry that is Nothing; SA_02 to SA_20 pass 0.00001 as
        ' the last argument, while SA_50 and SA_100 below pass 0.01.
        SA_02?.Places5.ValueMeets(">", 0.0, , True, False, 0.00001)
        SA_05?.Places5.ValueMeets(">", 0, , True, False, 0.00001)
        SA_10?.Places5.ValueMeets(">", 0.0, , True, False, 0.00001)
        SA_20?.Places5.ValueMeets(">", 0.0, , True, False, 0.00001)
        ' Rd and Ro must equal 1.0, the values the constructor sets, so editing either one away
        ' from 1 produces an error.
        ValueMeets(NameOf(Rd), Rd, "=", 1.0, Unit.None.Places3, Header, "", True, False, 0.01)
        ValueMeets(NameOf(Ro), Ro, "=", 1.0, Unit.None.Places3, Header, "", True, False, 0.01)
        SA_50?.Places5.ValueMeets(">", 0.0, , True, False, 0.01)
        SA_100?.Places5.ValueMeets(">", 0.0, , True, False, 0.01)



        ' Raised last, after the error list is rebuilt, so listeners re-read each entry against
        ' the final set of errors.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

    Sub New()
        ' Base construction runs first, and the assignments below then replace whatever defaults
        ' the 2015 class set for these members.
        MyBase.New()

        IE = 1.3
        SiteClass = "D"
        Rd = 1
        Ro = 1
        Code_Seismic = "Code_Seismic_NBCC20"
        Header = "Seismic NBCC 2020"
        FileIOHeader = "NBCC20."
    End Sub

    ''' <summary>
    ''' Declared Shadows rather than Overrides, so a call made through a base-class reference runs
    ''' the base Clone, not this one. Only the SA values are copied into the new instance's own
    ''' entry objects, and CloneBase handles the remaining state.
    ''' </summary>
    Public Shadows Function Clone() As EQ_NBCC20

        Dim x As New EQ_NBCC20
        x.Title = Title
        x.SA_02.Value = SA_02.Value
        x.SA_05.Value = SA_05.Value
        x.SA_10.Value = SA_10.Value
        x.SA_20.Value = SA_20.Value
        x.SA_50.Value = SA_50.Value
        x.SA_100.Value = SA_100.Value
        x.SiteClass = SiteClass
        x.IE = IE
        x.Rd = Rd
        x.Ro = Ro
        x.PGA = PGA
        CloneBase(x)
        Return x
    End Function

    Private Function H() As Double
        ' StackHt is scaled by 0.304801, close to the foot-to-metre factor, giving the h that
        ' UseSimplified compares with 60 m.
        Return StackHt() * 0.304801
    End Function

    ''' <summary>
    ''' Grades IE·Sa(0.2) and IE·Sa(1.0) separately into SC1 to SC4 and returns the higher grade.
    ''' Example: IE 1.3 with Sa(0.2) 0.5 gives 0.65, which is SC3; Sa(1.0) 0.1 gives 0.13, which is
    ''' SC2; the result is SC3.
    ''' </summary>
    Private Function SeismicCategory() As String

        Dim z As String
        ' The function name doubles as the local holding the 0.2 s grade; the limits are below
        ' 0.2, below 0.35, up to 0.75 inclusive, then above.
        Dim _SC02 = IE * SA_02.Places5
        If _SC02 < 0.2 Then
            SeismicCategory = "SC1"
        Else
            If _SC02 < 0.35 Then
                SeismicCategory = "SC2"
            Else
                If _SC02 <= 0.75 Then
                    SeismicCategory = "SC3"
                Else
                    SeismicCategory = "SC4"
                End If
            End If
        End If

        ' The 1 s grade uses lower limits: below 0.1, below 0.2, up to 0.3 inclusive, then above.
        Dim _SC10 = IE * SA_10.Places5
        If _SC10 < 0.1 Then
            z = "SC1"
        Else
            If _SC10 < 0.2 Then
                z = "SC2"
            Else
                If _SC10 <= 0.3 Then
                    z = "SC3"
                Else
                    z = "SC4"
                End If
            End If
        End If

        ' Compares the final digit as text, which orders correctly because the digits only run
        ' from 1 to 4; on a tie z is returned, and it holds the same grade.
        If Right(SeismicCategory, 1) > Right(z, 1) Then
            Return SeismicCategory
        Else
            Return z
        End If

    End Function

    Protected Overrides Function UseSimplified(Optional ByRef _Output As ClsOutput_Collection = Nothing) As Boolean
        ' The report is built in a local collection and copied to _Output only when the caller
        ' passed one, so a call with no argument just returns the verdict.
        Dim x As New ClsOutput_Collection

        x.AddLine($"Verify that Equivalent Static Force Procedure can be Used [{Ref.Sec}4.1.8.7]")

        Dim DefA = Html.Subscript("I", "e")
        Dim p1 = New Parameter("Param1", $"Parameter {DefA}•S(0.2) used for Table 4.1.8.5-B", IE * SA_02.Places5, Unit:=Unit.None.Places4)
        Dim p2 = New Parameter("Param2", $"Parameter {DefA}•S(1.0) used for Table 4.1.8.5-B", IE * SA_10.Places5, Unit:=Unit.None.Places4)
        x.Add(p1, p2)

        ' SeismicCategory is evaluated here and again in the Select below, and both calls give the
        ' same result for the same inputs.
        x.Add("SeisCat", $"Seismic Category per Table 4.1.8.5-B", SeismicCategory)

        Dim Check1
        Select Case SeismicCategory()
            ' Only SC1 and SC2 satisfy the first test; SC3 and SC4 fall to Case Else.
            Case "SC1", "SC2"
                Check1 = True
            Case Else
                Check1 = False
        End Select
        x.Add("Check1", $"Is Seismic Category SC1 or SC2  [{Ref.Sec}4.1.8.7(a)]", Boolean_To_String(Check1))

        ' VB's And does not short-circuit, so both H() and Ta() are evaluated, and both conditions
        ' must hold. For example, h of 45 m with Ta of 1.2 s passes, while Ta of 2.0 s fails.
        Dim Check2 As Boolean = H() < 60 And Ta() < 2
        x.Add("Check2", $"Is h < 60 m And {Ta()} < 2 sec?", Boolean_To_String(Check2))

        x.AddBlank()

        ' Either test alone allows the equivalent static procedure; only when both fail does
        ' Calculations take the detailed branch.
        If Check1 Or Check2 Then
            x.AddLine("Since either Check1 Or Check2 are true, the structure can be analyzed ", System.Windows.Media.Colors.Green)
            x.AddLine("using the equivalent Static Force procedure described in 4.1.8.11", System.Windows.Media.Colors.Green)
            x.AddBlank()
            UseSimplified = True
        Else
            x.AddLine("Since neither Check1 Or Check2 are true, the structure can Not be analyzed", System.Windows.Media.Colors.Red)
            x.AddLine("using the simplified procedure.  A response spectrum analysis will be performed.", System.Windows.Media.Colors.Red)
            UseSimplified = False
        End If

        _Output?.Add(x)

    End Function


    Public Overrides Function Calculations(_FEA As ClsRisFEA) As ClsOutput_Collection

        Dim x As New ClsOutput_Collection
        ' Stored on the instance before UseSimplified and either calculation branch runs.
        FEA = _FEA

        Dim a As New ClsOutput_Collection
        ' The verdict's report goes into a separate collection, so the verdict can shape HLine3
        ' while the report itself is placed after the input echo and Ta.
        Dim Check As Boolean = UseSimplified(a)
        ' With the constructor's Header of "Seismic NBCC 2020" nothing is removed, so HFac keeps
        ' that text and HLine1 reads "Seismic Loads per NBCC Seismic NBCC 2020".
        Dim HFac = Header.Replace("Seismic Loads", "").Trim
        Dim HLine1 = String.Format("{0}{1}", "Seismic Loads per NBCC ", HFac)
        Dim HLine2 = String.Format("{0}{1}", "National Building Code of Canada (NBCC) ", HFac & " Seismic Analysis")
        Dim HLine3 = If(Check, "All seismic loads are based upon the lowest period calculated for Mode 1.", "")
        x.AddHdr(0, HLine1, HLine2, HLine3, "NEUTRAL", System.Windows.HorizontalAlignment.Center, , , General.HTMLFontStyle.Bold)
        x.AddBlank()

        x.Add(InputEcho)
        x.Add(Ta())

        x.AddBlank()
        x.Add(a)


        ' Exactly one path is taken, and nothing from the other branch appears in the output.
        If Check Then
            x.Add(CalculationsSimplified(_FEA))
        Else
            x.Add(CalculationsDetailed(_FEA))
        End If

        Return x

    End Function

    ''' <summary>
    ''' Builds Sa(T) piecewise-linearly between the six inputs, using the larger of the 0.2 s and
    ''' 0.5 s values as a flat value up to 0.2 s.
    ''' </summary>
    Public Overrides Function S(T As Double) As Parameter

        Dim Sa As Double
        Select Case T
            Case Is <= 0.2
                ' Example: SA_02 of 0.8 and SA_05 of 0.9 give 0.9 for any T up to 0.2 s, and the
                ' 0.2 to 0.5 s segment then starts from 0.9.
                Sa = Math.Max(SA_02.Places5.Value, SA_05.Places5.Value)
            Case Is <= 0.5
                Sa = Interpolate_LinLin(0.2, T, 0.5, Math.Max(SA_02.Places5.Value, SA_05.Places5.Value), SA_05.Places5.Value, True)
            Case Is <= 1
                ' Example: SA_05 of 0.4, SA_10 of 0.2 and T of 0.75 s give 0.3, halfway along the
                ' segment.
                Sa = Interpolate_LinLin(0.5, T, 1, SA_05.Places5.Value, SA_10.Places5.Value, True)
            Case Is <= 2
                Sa = Interpolate_LinLin(1, T, 2, SA_10.Places5.Value, SA_20.Places5.Value, True)
            Case Is <= 5
                Sa = Interpolate_LinLin(2, T, 5, SA_20.Places5.Value, SA_50.Places5.Value, True)
            Case Else
                ' Every T above 5 s, including T beyond 10 s, lands in this case with the 5 s and
                ' 10 s values as end points.
                Sa = Interpolate_LinLin(5, T, 10, SA_50.Places5.Value, SA_100.Places5.Value, True)
        End Select

        Return New Parameter("S(T)", "Design Spectral Acceleration from Table 4.1.8.4-C", Sa, Unit.None.Places4)

    End Function

#Region "COMMENTARY"
    ''' <summary>
    ''' Higher mode factor, per Table 4.1.8.11.  For all values not contained within the table, they are interpolated per substandard JA
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function Mv(Optional _TaOverride As Double = 0) As Parameter


        ' Stored on the instance before the column helpers below call Ta().
        TaOverride = _TaOverride
        ' The ratio of the 0.2 s value to the 5 s value chooses the table column; for example, 0.6
        ' over 0.02 gives 30, which falls between the 20 and 40 columns.
        Dim _Test = SA_02.Places5 / SA_50.Places5

        Dim x As Double
        ' Ratios up to 5 give 1 and ratios of 70 or more take the 70 column. Anything in between
        ' is interpolated linearly between the neighbouring columns, each evaluated at the current
        ' Ta().
        If _Test <= 5 Then
            x = 1
        Else
            If _Test >= 70 Then
                x = Mv70()
            Else
                If _Test <= 20 Then   'Use =20
                    x = Interpolate_LinLin(5, _Test, 20, Mv05, Mv20, True)
                Else
                    If _Test <= 40 Then   'Use =40
                        ' Example: a ratio of 30 with Ta of 1.5 s, where Mv20 is 1.09 and Mv40 is
                        ' 1.5, gives 1.295.
                        x = Interpolate_LinLin(20, _Test, 40, Mv20, Mv40, True)
                    Else
                        If _Test <= 70 Then   'Use =70
                            x = Interpolate_LinLin(40, _Test, 70, Mv40, Mv70, True)
                        End If
                    End If
                End If
            End If
        End If

        Return New Parameter(Html.Subscript("M", "v"), "Higher Mode Factor   {'Other System per Table 4.1.8.11}", x, Unit:=Unit.None.Places3)

    End Function

    ''' <summary>
    ''' This is the column for a ratio of 5. It is constant at 1, so interpolation from the first
    ''' column starts from 1 at every Ta().
    ''' </summary>
    Private Function Mv05() As Double
        Return 1
    End Function

    ''' <summary>
    ''' Each of these functions is one column of the higher-mode table. It has a fixed value at Ta()
    ''' of 0.5 s or less and at 2 s or more, and otherwise interpolates against Ta() between the 0.5 s,
    ''' 1 s and 2 s values.
    ''' </summary>
    Private Function Mv20() As Double

        ' Stays at 1 up to Ta of 1 s, then rises linearly to 1.18 at 2 s; Ta of 1.5 s gives 1.09.
        If Ta() >= 2 Then
            Return 1.18
        ElseIf Ta() <= 1 Then
            Return 1
        Else
            Return Interpolate_LinLin(1, Ta(), 2, 1, 1.18, True)
        End If

    End Function

    Private Function Mv40() As Double

        ' Fixed at 1 up to 0.5 s and at 1.75 from 2 s; in between, the line from 1.25 at 1 s to
        ' 1.75 at 2 s is used, so Ta of 1.5 s gives 1.5.
        If Ta() >= 2 Then
            Return 1.75
        ElseIf Ta() <= 0.5 Then
            Return 1
        Else
            Return Interpolate_LinLin(1, Ta(), 2, 1.25, 1.75, True)
        End If

    End Function

    Private Function Mv70() As Double

        ' Uses two segments: from 1 to 1.37 between 0.5 s and 1 s, then from 1.37 to 2.3 up to 2
        ' s. Ta of 0.75 s gives 1.185 and Ta of 1.5 s gives 1.835.
        If Ta() >= 2 Then
            Return 2.3
        ElseIf Ta() <= 0.5 Then
            Return 1
        ElseIf Ta() <= 1 Then
            Return Interpolate_LinLin(0.5, Ta(), 1, 1, 1.37, True)
        Else
            Return Interpolate_LinLin(1, Ta(), 2, 1.37, 2.3, True)
        End If

    End Function

#End Region

End Class
