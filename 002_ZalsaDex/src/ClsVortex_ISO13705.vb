' Checks a stack against ISO 13705 (API-560) vortex-shedding limits for one dynamic mode. It also
' checks ovalling vibration and the stiffening rings that check calls for, and builds report
' output collections for both. The user picks the analysis basis in a dropdown bound to
' MethodList. Reading that list, or running Analysis, resets Method to "Allowable Stress" when it
' holds anything else, and every Method assignment revalidates. Analysis reads DynMode and
' DampCriteria, writes the pass/fail result and comment back to DynMode, and returns a headed
' collection. StiffeningRingDynamic first tabulates ovalling speeds over RisElems, and checks
' RiserStiffRings only when some element needs rings.
Imports System.Windows.Media
Imports PdfSharp.Pdf.Security
Imports System.Windows
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add
''' <summary>
''' Class to handle Vortex inputs for a standard
''' </summary>

<Serializable> Public Class ClsVortex_ISO13705
    Inherits VortexBase
    Implements IVortexStandard

    Public Property Title As String = "Standard: ISO 13705 (API-560)"
    ''' <summary>
    ''' Built during construction from the Title value at that moment, which also becomes its
    ''' description.
    ''' </summary>
    Public Property TitleUI As UIEntry = New UIEntry(Me, NameOf(Title), UITypes.Title, PublicUnits.Unit.String, Title, "ISO 13705 (API-560) 'Fired Heaters for General Refinery Service'", "TitleUI") With {.Description = Title}

    Private _Method As String
    ''' <summary>
    ''' Multi-line help text composed in the constructor and handed to the MethodUI dropdown.
    ''' </summary>
    Private TT_Method As String

    Public Property Method As String
        Get
            Return _Method
        End Get
        Set(ByVal Value As String)
            ' Every assignment stores the value, notifies bindings and reruns Validate, including
            ' the normalizing assignments made inside MethodList and Analysis.
            _Method = Value
            RaisePropertyChanged("Method")
            Validate()
        End Set
    End Property

    Public ReadOnly Property MethodList As List(Of String)
        Get
            ' Reading the list normalizes Method as a side effect. An empty or unrecognized value,
            ' such as one loaded from file, becomes "Allowable Stress" as soon as the bound
            ' dropdown reads its items, which also fires PropertyChanged and Validate.
            If Method <> "Allowable Stress" And Method <> "Limit State" Then Method = "Allowable Stress"
            Return New List(Of String) From {"Allowable Stress", "Limit State"}
        End Get
    End Property
    Public Property MethodUI As UIDropDown

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, MethodUI,
                NumOfModes_VortexUI
            }
        End Get
    End Property

    Public Overrides Sub Validate()
        ' All errors are cleared first and only the mode-count rule is re-added. Any error raised
        ' by other checks therefore disappears whenever Method changes.
        ClearErrorsAll()
        ' A NumOfModes_Vortex of 1 fails the ">= 2" test and is reported under Header; 2 or more
        ' passes.
        ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, ">=", 2, PublicUnits.Unit.None.Places0, Header)

    End Sub

    Private ReadOnly Property Wind As ClsWind_ASCE705
    Sub New()

        TT_Method = MultiLine("Select Basis to be followed in Analysis:", "Allowable Stress = API Allowable-Stress Method", "Limit State      = ISO Limit-State Method")
        ' BindItemSource names the MethodList property, so the dropdown's items come from that
        ' getter and reading them triggers its normalization.
        MethodUI = New UIDropDown(Me, NameOf(Method), "Method", TT_Method, "MethodUI") With {.Description = "Method to be used in Analysis", .BindItemSource = "MethodList"}

        ' The default of 2 matches both the FileIO default and the Validate minimum, so a fresh
        ' object starts without errors.
        NumOfModes_Vortex = 2
        Code_Vortex = "Code_Vortex_ISO13705"
        Header = "Vortex ISO 13705"
    End Sub
    Public Shadows Function Clone() As ClsVortex_ISO13705

        ' The With initializer sets Method through its setter, so the clone raises PropertyChanged
        ' and validates before CloneBase copies the base state onto it.
        Return New ClsVortex_ISO13705 With
            {
            .Method = Method
            }.With(Sub(x) CloneBase(x))

    End Function

    Public Overrides Sub FileIO(ByVal prefix As String) Implements IVortexStandard.FileIO
        ' The "API560." prefix is appended to the caller's prefix, so the keys become prefix +
        ' "API560.METHOD" and prefix + "API560.NUMOFMODES_VORTEX".
        prefix += "API560."
        ' The defaults passed here, "Allowable Stress" and 2, match the constructor and the
        ' MethodList fallback.
        LineIO(prefix + "METHOD", Method, "Allowable Stress")
        LineIO(prefix + "NUMOFMODES_VORTEX", NumOfModes_Vortex, 2)
    End Sub
    Public Overloads Function Analysis(ByVal _TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis
        ' Stored on the object so that the headers and tables built below, and in other methods,
        ' use this level.
        TOCLevel = _TOCLevel
        Dim Ful As New ClsOutput_Collection
        Dim ful1 As New ClsOutput_Collection
        ' Without a mode nothing is computed, no result is written back, and callers get Nothing
        ' instead of an empty collection.
        If DynMode Is Nothing Then Return Nothing

        ' The diameter is averaged over the top third of the stack's elements using their WindOD
        ' values.
        Dim D_av = New Parameter(Html.Subscript("D", "av"), "Average OD of top 1/3 of stack", FEA.RisElems.AvgOD("Top Third", "WindOD"), Unit.Length.Ft_m_3places, "ENGLISH")
        Dim St = New Parameter(Html.Strouhal, "Strouhal Number, equal to 0.2", 0.2, Unit.None.Places3, "NONE")
        Dim f = New Parameter(Html.f, "Frequency for Mode # " & DynMode.ModeNum.ToString, DynMode.Frequency, Unit.Dynamic.Hz, "NONE")

        ' f times D_av over St is scaled by 0.6818, so Vc is in the mph units its Parameter
        ' declares and the 15/30/60 thresholds below assume. Example: D_av 5 and f 1.0 give 5 × 1
        ' / 0.2 = 25, and × 0.6818 ≈ 17.05, which falls in the 15–30 band.
        Dim Vc = New Parameter(Html.Subscript("V", "c"), $"Critical Wind Velocity:  f•{D_av}/{St}   [{Ref.Eqn} H.11]", D_av * f / St * 0.6818, Unit.Velocity.Mph_mPers, "ENGLISH")

        Ful.Add(D_av, St, f, Vc, Blank)

        ' Bs is computed before the method branch. It is shown only in the Limit State output, but
        ' SetResults receives it for both methods.
        Dim Bs = New Parameter(Html.Subscript("β", "s"), "Structural Damping", DampCriteria.Calc_Bs(ModeNum:=DynMode.ModeNum), Unit.None.Places4, "NONE")

        ' This repeats the MethodList normalization so that Select Case always matches a branch,
        ' Vc and Bs always reach SetResults, and ful1 is never returned empty.
        If Method <> "Allowable Stress" And Method <> "Limit State" Then Method = "Allowable Stress"
        Select Case Method
            Case "Allowable Stress"

                ' Each band includes its lower bound: Vc of exactly 15 or 30 lands in the higher
                ' band, and exactly 60 passes.
                If Vc < 15 Then
                    DynMode.Result = Results.Pass
                    DynMode.Comment = $"{Vc} < 15 mph [25 kph] :Acceptable, but recommend checking fatigue"

                    Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                ElseIf Vc >= 15 And Vc < 30 Then
                    ' Only these four exact device strings count as mitigation. Any other value,
                    ' including an empty one, takes the Fail branch.
                    Select Case DampCriteria.Vortex_Device
                        Case "Tuned Mass Damper", "Tuned Liquid Damper", "Damping Pad", "Helical Strakes"
                            DynMode.Result = Results.Pass
                            DynMode.Comment = $"15 mph [25 kph] ≤ {Vc} < 30 mph [50 kph] :Acceptable if strakes or damper used"
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                            Ful.AddLine("Note that strakes are not effective when an interfering structure is nearby.", System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                        Case Else
                            DynMode.Result = Results.Fail
                            DynMode.Comment = $"15 mph [25 kph] ≤ {Vc} < 30 mph [50 kph] :Fail, need to use strakes or a damper"
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Red, HorizontalAlignment.Center)
                    End Select

                ElseIf Vc >= 30 And Vc < 60 Then
                    ' From 30 up to 60 the result fails whatever device is selected.
                    DynMode.Result = Results.Fail
                    DynMode.Comment = $"30 mph [50 kph] ≤ {Vc} < 60 mph [100 kph] :Fail, Change design or add Damper"
                    Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Red, HorizontalAlignment.Center)
                Else
                    DynMode.Result = Results.Pass
                    DynMode.Comment = $"{Vc} ≥ 60 mph [100 kph] :Pass"
                    Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                End If

                ' The header is added after the result is decided so it can carry the pass/fail
                ' status. The detail lines in Ful are then nested under it in ful1.
                ful1.AddHdr(TOCLevel, "Vortex Shedding per ISO 13705/API-560", "Vortex Shedding Analysis per ISO 13705 (API-560) API-Allowable Stress Method", "Ref ISO 13705 / API-560 'Fired Heaters for General Refinery Service' Para H.4", DynMode.Result)
                ful1.AddBlank()
                ful1.Add(Ful)
                ful1.AddBlank()

            Case "Limit State"
                ' Log decrement is 2π times Bs; for example Bs 0.004 gives 0.0251.
                Dim Del_S = New Parameter(Html.Subscript("δ", "s"), "Structural Log Decrement Damping: 2•π•Bs ", Bs * 2 * Math.PI, Unit.None.Places4, "NONE")
                Dim Rho = New Parameter(Html.Rho, "Air Density", DampCriteria.Air_Dens, Unit.Density.Pcf_kcm_4places, "ENGLISH")

                ' Calc_Me_Out writes its own lines into Ful before the damping parameters are
                ' appended, so they appear first in the report.
                Call DynMode.Calc_Me_Out(Out:=Ful, Units:="ENGLISH")
                ' Bs is stored on the mode before Calc_Sc runs, and Sc is read only after that
                ' assignment.
                DynMode.Bs = Bs

                Dim Sc = DynMode.Calc_Sc

                Ful.Add(Bs, Del_S, Rho, Sc, Blank)
                ' Above 15 the result passes whatever device is used. The 5–15 band includes both
                ' ends, so Sc of exactly 15 goes to the device check.
                If Sc > 15 Then
                    DynMode.Result = Results.Pass
                    DynMode.Comment = $"{Sc} > 15 :Across-wind oscillations negligible"

                    Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                ElseIf Sc >= 5 And Sc <= 15 Then
                    Select Case DampCriteria.Vortex_Device
                        Case "Tuned Mass Damper", "Tuned Liquid Damper", "Damping Pad", "Helical Strakes"
                            DynMode.Result = Results.Pass
                            DynMode.Comment = $"5 ≤ {Sc} ≤ 15 :Pass, Since {DampCriteria.Vortex_Device} used"
                            Ful.AddBlank()
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                        Case Else
                            DynMode.Result = Results.Fail
                            DynMode.Comment = $"5 ≤ {Sc} ≤ 15 :Fail, Add strakes or damper"
                            Ful.AddBlank()
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Red, HorizontalAlignment.Center)
                    End Select

                Else
                    ' Below 5 the warning lines are always printed, yet a listed device still
                    ' turns the result to Pass.
                    Ful.AddLine("Sc < 5", HorizontalAlignment:=HorizontalAlignment.Center)
                    Ful.AddLine("Cross-wind oscillations can be violent.  A redesign or the use of a tuned damping ", HorizontalAlignment:=HorizontalAlignment.Center)
                    Ful.AddLine("device is required in this case.", HorizontalAlignment:=HorizontalAlignment.Center)

                    Select Case DampCriteria.Vortex_Device
                        Case "Tuned Mass Damper", "Tuned Liquid Damper", "Damping Pad", "Helical Strakes"
                            DynMode.Result = Results.Pass
                            DynMode.Comment = $"{Sc} < 5 :Pass, since {DampCriteria.Vortex_Device} being used"
                            Ful.AddBlank()
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Green, HorizontalAlignment.Center)
                        Case Else
                            DynMode.Result = Results.Fail
                            DynMode.Comment = $"{Sc} < 5 :Fail, Add strakes or damper"
                            Ful.AddBlank()
                            Ful.AddLine(DynMode.Comment, System.Windows.Media.Colors.Red, HorizontalAlignment.Center)
                    End Select
                End If

                ful1.AddHdr(TOCLevel, "Vortex Shedding per ISO 13705/API-560", "Vortex Shedding Analysis per ISO 13705 (API-560) ISO-Limit State Method", "Ref ISO 13705 / API-560 'Fired Heaters for General Refinery Service' Para H.5", DynMode.Result)
                ful1.AddBlank()
                ful1.Add(Ful)
                ful1.AddBlank()
        End Select

        ' Both length arguments are zero feet, and Vc is wrapped as miles per hour, matching how
        ' it was scaled above.
        DynMode.SetResults(Bs.Value, Units.Length.From.Feet(0), Units.Length.From.Feet(0), DynMode.Result, Units.Velocity.From.MilePerHour(CDbl(Vc)), Nothing, Nothing, 0, DynMode.Comment)

        Return ful1

    End Function


    ''' <summary>
    ''' Returns the ovalling table and, when needed, the ring adequacy table, along with an overall
    ''' status. PF stays Pass when no element requires rings.
    ''' </summary>
    Public Overrides Function StiffeningRingDynamic(ByVal _TOCLevel As Integer) As OutputResult
        TOCLevel = _TOCLevel
        Dim Ful As New ClsOutput_Collection
        Dim PF As String = Results.Pass

        Dim Elev_T As New List(Of Object)
        Dim Elev_B As New List(Of Object)

        ' Computed once and used as the comparison speed and table value for every element row.
        Dim VzM50 = Codes.WindConversion.Convert_Wind_Speed(3600, 50)

        Dim thick As New List(Of Object)
        Dim OD As New List(Of Object)
        Dim fr As New List(Of Object)
        Dim S As New List(Of Object)
        Dim vco As New List(Of Object)
        Dim VzM As New List(Of Object)
        Dim Rings As New List(Of Object)
        Dim Rings_DCR As New List(Of Object)

        Dim Rings_Reqd As Boolean = False

        '*** Check Ovalling Vibration
        For Each El As ClsRisElem In RisElems

            ' Elements without a positive OD add no row, which also keeps the D squared
            ' denominator below from being zero.
            If El.OD <= 0 Then Continue For
            Dim Elev_top = El.Elevation
            Dim Elev_Bot = RisElems.ElBot(El)

            ' Modulus and thickness follow the IsHot and IsCorroded flags, so the same element can
            ' give different frequencies under different conditions.
            Dim E = El.E(IsHot)
            Dim thk = El.Thick(IsCorroded)
            Dim D = El.OD

            Dim fr_o As Double
            fr_o = 0.126 * thk * (E) ^ 0.5 / (D) ^ 2


            ' A new ClsVortex_STS16 is created for each element only to read its S value.
            Dim stroh = New ClsVortex_STS16
            ' Example: fr_o 2, D 10 and S 0.2 give vco_o = 2 × 10 / 0.4 = 50. If VzM50 were 60,
            ' this row would be marked "Yes" and Rings_Reqd set.
            Dim vco_o = fr_o * D / (2 * stroh.S.Value)
            If vco_o < VzM50 Then
                Rings.Add("Yes")
                Rings_Reqd = True
            Else
                Rings.Add("No")
            End If


            '*** Add Items to List
            Elev_T.Add(Elev_top)

            Elev_B.Add(Elev_Bot)
            thick.Add(thk)
            ' The table stores D multiplied by 12 for its In_mm column, while the calculations
            ' above use D unscaled.
            OD.Add(D * 12)

            Call fr.Add(fr_o)
            Call S.Add(stroh.S.Value)
            Call vco.Add(vco_o)
            Call VzM.Add(VzM50)

        Next


        ' RiserName is prepended directly to the title with no separator.
        Dim O1 = New ClsTableData(Me, TOCLevel, $"{RiserName}Ovalling Vibration per ISO 13705", "Summary of Ovalling Vibration per ISO 13705 Para H.5.8", "If vco < Vzm then Stiffening Rings Required")

        O1.Cols.AddCol("Elev", "Top", Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Elev_T)
        O1.Cols.AddCol("Elev", "Bot", Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Elev_B)

        O1.Cols.AddCol("D", "", Unit.Length.In_mm, Justify_Num:=2, Justify_Hdr:=1, Rows:=OD)
        O1.Cols.AddCol("t", "", Unit.Length.In_mm, Justify_Num:=2, Justify_Hdr:=1, Rows:=thick)
        O1.Cols.AddCol("S", "", Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=S)
        O1.Cols.AddCol("fr", "", Unit.Dynamic.Hz, Justify_Num:=2, Justify_Hdr:=1, Rows:=fr)
        O1.Cols.AddCol("vco", "", Unit.Velocity.FtPers_mPers, Justify_Num:=2, Justify_Hdr:=1, Rows:=vco)
        O1.Cols.AddCol("Vzm", "", Unit.Velocity.FtPers_mPers, Justify_Num:=2, Justify_Hdr:=1, Rows:=VzM)
        O1.Cols.AddCol("Rings", "Reqd?", Unit.String, Justify_Num:=1, Justify_Hdr:=1, Rows:=Rings)

        O1.Notes.AddLine({"D  = Outer Diameter     t = Thickness         S  = Strouhal Number"})
        O1.Notes.AddLine({"fr = Natural Frequency for Ovalling: 0.126 * t * E^0.5 / D^2  {Eqn H.26} "})
        O1.Notes.AddLine({"vco = Critical Wind Speed for Ovalling: fr * D / (2 * S)  {Eqn H.27} "})
        O1.Notes.AddLine({"Vzm = Mean hourly wind speed, 50 yr return period"})
        Ful.Add(O1.Output(, True))
        O1 = Nothing

        '*** Only Check Rings if Stiffening Rings are reqd
        If Rings_Reqd Then
            ' Reached only if at least one row above was marked "Yes".
            Ful.AddLine("Since one or more elevations required stiffening rings to address Ovalling vibration,")
            Ful.AddLine("ISO 13705 requires that stiffening rings be provided with a minimum section modulus")
            Ful.AddLine("per Equation H.28/H.29.")
            Ful.AddBlank()

            ' PF changes to FAIL here when rings are required but none exist, and below when a ring is inadequate.
            If RiserStiffRings.Count = 0 Then
                Ful.AddLine("The stack does not have any stiffening rings, and so the Minimum stiffener section")
                Ful.AddLine("modulus per Eqn H.28/H.29 can not be met.")

                Ful.AddHdr(TOCLevel, $"{RiserName}Ovalling Ring Check", $"{RiserName}Check Stiffening Ring Adequacy for Ovalling Vibrations per ISO 13705 Para H.5.8", "", Results.Fail)

                PF = Results.Fail
            Else
                Ful.AddBlank()

                '*** Check Ovalling Vibration
                Dim L_Top As New List(Of Double)
                Dim L_Stiff As New List(Of Integer)
                Dim Stiffid As New List(Of Object)
                Dim D_O As New List(Of Double)
                Dim t As New List(Of Double)
                Dim S_Strouh As New List(Of Double)
                Dim Sa As New List(Of Double)
                Dim fro As New List(Of Double)
                Dim vco_ring As New List(Of Double)
                Dim Sreqd As New List(Of Double)
                Dim Sact As New List(Of Double)
                Dim ratio As New List(Of Double)

                For L = 0 To RiserStiffRings.Count - 1
                    Dim ring = RiserStiffRings(L)
                    Dim Elev_Ring = ring.Elevation
                    ' The ring's diameter, thickness and Lsr come from the element found at the
                    ' ring's elevation, not from the ring itself.
                    Dim El = RisElems.FindElem(Elev_Ring)
                    Dim D_ring = El.OD
                    Dim t_ring = El.Thick(IsCorroded)
                    ' Every element gets the same S, so the first entry of the list serves each ring.
                    Dim S_ring = CDbl(S(0))

                    Dim Lsr = El.Lsr

                    ' This ring frequency uses the constant 680 rather than the 0.126·t·E^0.5
                    ' expression used for the element table.
                    Dim fr_ring = 680 * t_ring / (D_ring ^ 2)
                    Dim vco_ringing = fr_ring * D_ring / (2 * S_ring)
                    ' The ASD flag chooses 0.6 or 0.9 times yield; for example Fy 36000 gives Sa
                    ' 21600 under ASD.
                    Dim Sa_ring = If(ASD, 0.6 * El.Fy(IsHot), 0.9 * El.Fy(IsHot))
                    ' Example: vco 50, D 10, Lsr 5 and Sa 21600 give 0.00253 × 2500 × 100 × 5 /
                    ' 21600 ≈ 0.146.
                    Dim Sreqd_ring = 0.00253 * (vco_ringing ^ 2) * (D_ring ^ 2) * Lsr / Sa_ring


                    Rings_DCR.Add(Sreqd_ring)

                    'exporting stiffening ring properties
                    ring.Rectangles.Analyze()
                    ' Comb_Sy is read only after Analyze has been called on the ring's rectangles.
                    Dim Sact_ring = ring.Rectangles.Comb_Sy

                    L_Top.Add(Elev_Ring)
                    ' Ring numbers in the table are 1-based positions in RiserStiffRings.
                    L_Stiff.Add(L + 1)
                    Stiffid.Add(ring.Stiff_Ring_ID)
                    D_O.Add(D_ring)
                    t.Add(t_ring)
                    S_Strouh.Add(S_ring)
                    Sa.Add(Sa_ring)
                    fro.Add(fr_ring)
                    vco_ring.Add(vco_ringing)
                    Sreqd.Add(Sreqd_ring)
                    Sact.Add(Sact_ring)

                    ' Example: Sreqd 0.146 against Sact 0.5 gives 0.29 and passes. Any ratio above
                    ' 1 marks the whole check Fail.
                    ratio.Add(Sreqd_ring / Sact_ring)
                    If Sreqd_ring / Sact_ring > 1 Then PF = Results.Fail

                Next

                Dim O2 = New ClsTableData(Me, TOCLevel, $"{RiserName}Ovalling Ring Check", "Check Stiffening Rings Adequacy for Ovalling Vibrations", "per ISO 13705 Para H.5.8")

                O2.Cols.AddDouble("Elev", "", Unit.Elevation.Places3, L_Top)
                O2.Cols.AddInteger(L_Stiff, "Stiff", "Num")
                O2.Cols.AddCol("Stiff", "Type", Unit.String, Justify_Num:=1, Justify_Hdr:=1, Rows:=Stiffid)
                O2.Cols.AddDouble("D", "", Unit.Length.Ft_m_3places, D_O)
                O2.Cols.AddDouble("t", "", Unit.Length.In_mm, t)
                O2.Cols.AddDouble("S", "", Unit.None.Places3, S_Strouh)
                O2.Cols.AddDouble("fo", "", Unit.Dynamic.Hz, fro)
                O2.Cols.AddDouble("vco", "", Unit.Velocity.FtPers_mPers, vco_ring)


                O2.Cols.AddDouble("Sreqd", "", Unit.Volume.In_Cm, Sreqd)

                O2.Cols.AddDouble("Sact", "", Unit.Volume.In_Cm, Sact)
                O2.Cols.AddDouble("Ratio", "Sact/Ss", Unit.Unity.Places3, ratio)

                O2.Notes.AddLine({"Ss   = Req'd Min Sec Modulus of Stiffener:  2.53*10^-33 * vco^2 * D^2 * Hs / Sa  {Eqn H.26}"})
                ' The note follows the same ASD flag that chose Sa_ring, so the printed factor
                ' matches the one used.
                If ASD Then
                    O2.Notes.AddLine({"Sa   = Allowable bending stress for ASD:  0.6 * Fy"})
                Else
                    O2.Notes.AddLine({"Sa   = Allowable bending stress for Limit States:  0.9 * Fy"})
                End If


                O2.Notes.AddLine({"Sact = Actual Section modulus of the Stiffener"})
                Ful.Add(O2.Output(, True))

                O2 = Nothing

            End If
        End If

        ' PF is Fail when rings are required but none exist, or when any ring ratio exceeds 1.
        Return New OutputResult(Ful, PF)

    End Function
End Class
