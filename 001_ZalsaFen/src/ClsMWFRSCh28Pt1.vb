' Computes wind pressures on building surfaces from two coefficient tables, one per load case, and
' turns them into report tables and 3D wind elements. Calc_GCp must run first. It fills parallel
' per-surface lists of coefficients, internal-pressure entries and positive/negative pressures for
' both load cases, and every later lookup (Get_GCpf, Get_Press, Special_Zone2_Neg) reads those
' lists. Generate_Output drives the whole path: it calls Calc_GCp and writes one table for the
' transverse direction (load case A) and one for the longitudinal direction (load case B). Then,
' for all four directions including the torsional ones, it cuts building panels into zones through
' Cp_Roof_ParRidge and Determine_Roof_Cp_ParRidge and adds the resulting elements to the model.
' Building data, code edition, qh, qz and GCpi all come from the global standard object at the
' moment each method runs.
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.ValretroFunctions

<Serializable()>
Public Class ClsMWFRSCh28Pt1

#Region "Constructors"
    ''' <summary>
    ''' Leaves both coefficient tables and both surface lists unset. Calc_GCp and Calc_GCp_LCB index
    ''' into the tables, so instances built this way have nothing for them to read.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' XMLResourceString names a dataset resource, and the two table names pick the load case A and
    ''' B tables from it. Each surface name must match a column of its table once prefixed with
    ''' "Surf", so surface "2E" reads column "Surf2E". Each table also needs a numeric "RoofAngle"
    ''' column in ascending order, so that adjacent rows can bracket a slope.
    ''' </summary>
    Public Sub New(ByVal XMLResourceString As String, LoadCaseATableString As String, LoadCaseBTableString As String,
                   _LoadCaseA_Surfaces As List(Of String), _LoadCaseB_Surfaces As List(Of String))
        ' The dataset is held as Object, so the Tables lookups below are resolved late-bound at
        ' run time.
        Dim oDRes As Object = XMLResources.GetDataSet(XMLResourceString)
        dtLCAData = oDRes.Tables(LoadCaseATableString)
        dtLCBData = oDRes.Tables(LoadCaseBTableString)
        ' The string lists are converted to Object lists so they match the type of the per-surface
        ' result lists that Calc_GCp builds from them.
        LoadCaseA_Surfaces = _LoadCaseA_Surfaces.ToListOfObject()
        LoadCaseB_Surfaces = _LoadCaseB_Surfaces.ToListOfObject()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Load case A coefficient table: one row per tabulated roof angle, a RoofAngle column and one
    ''' Surf-prefixed column per surface.
    ''' </summary>
    Private ReadOnly dtLCAData As DataTable
    Private ReadOnly dtLCBData As DataTable

#Region "Load Case A"

    ''' <summary>
    ''' Base surface names for load case A as given to the constructor. Calc_GCp starts LCA_Surf
    ''' from this list on every run, so appended parapet, torsional and overhang rows do not
    ''' accumulate here.
    ''' </summary>
    Private Property LoadCaseA_Surfaces As List(Of Object)

    ''' <summary>
    ''' The five LCA_ lists are parallel: index i in each describes the same surface row, so every
    ''' step that adds to one of them adds to all five in the same order. LCA_GCPi mixes numeric
    ''' values with preformatted ± text, which is why the lists hold Object.
    ''' </summary>
    Private Property LCA_Surf As New List(Of Object)
    Private Property LCA_GCpf As New List(Of Object)
    Private Property LCA_Ppos As New List(Of Object)
    Private Property LCA_Pneg As New List(Of Object)
    Private Property LCA_GCPi As New List(Of Object)

#End Region

#Region "Load Case B"

    ''' <summary>
    ''' Load case B counterparts of the lists above. Generate_Output and Get_Press use them for the
    ''' longitudinal directions, and the same parallel-index rule applies.
    ''' </summary>
    Private Property LoadCaseB_Surfaces As List(Of Object)

    Private Property LCB_Surf As New List(Of Object)
    Private Property LCB_GCpf As New List(Of Object)
    Private Property LCB_Ppos As New List(Of Object)
    Private Property LCB_Pneg As New List(Of Object)
    Private Property LCB_GCPi As New List(Of Object)

#End Region

    ''' <summary>
    ''' Re-reads the building from the global standard on each call, so every calculation here uses
    ''' the current building rather than one captured at construction.
    ''' </summary>
    Private Function Building() As ClsBuilding
        Return MainMenuGlobal.ASCE.Standard.Building
    End Function

    ''' <summary>
    ''' Shortcut to the current building's overhang collection, read fresh on each access.
    ''' </summary>
    Private ReadOnly Property Overhangs As ClsOverhang_Collection
        Get
            Return Building().Overhangs
        End Get
    End Property

    ''' <summary>
    ''' Returns the first GCpf stored for a surface name in the chosen load case, matched exactly
    ''' and case-sensitively, or 0 when the name is absent. It reads the lists Calc_GCp is still
    ''' filling, so it can only find surfaces already added. Torsional rows call it after the base
    ''' coefficients are in place.
    ''' </summary>
    Private Function Get_GCpf(Surf As String, LC As String) As Double
        Try

            ' Under the ASCE 7-05 edition every lookup goes to load case A, even when "B" is
            ' requested. If the global ASCE object is Nothing, the comparison is false and LC
            ' stays as passed.
            If MainMenuGlobal.ASCE?.Standard.CodeNameLong = "ASCE 7-05" Then LC = "A"

            Select Case LC
                Case = "A"
                    For i As Integer = 0 To LCA_Surf.Count - 1
                        Dim LCSurf As String = LCA_Surf(i)
                        If Surf = LCSurf Then Return LCA_GCpf(i)
                    Next
                    Return 0
                ' Any LC other than "A" reads load case B.
                Case Else
                    For i As Integer = 0 To LCB_Surf.Count - 1
                        Dim LCSurf As String = LCB_Surf(i)
                        If Surf = LCSurf Then Return LCB_GCpf(i)
                    Next
                    Return 0
            End Select

        Catch ex As Exception
            ' The handler rethrows the exception unchanged, so a list entry that cannot convert to
            ' a string or a Double surfaces to the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Direction passed to the most recent Cp_Roof_ParRidge call.
    ''' </summary>
    Private WindDirection As String

    ''' <summary>
    ''' Fills all ten per-surface lists for both load cases. The order matters: base surfaces first,
    ''' then parapets, then torsional copies, which look up base coefficients through Get_GCpf.
    ''' Pressures are then computed for every row so far, and overhang rows come last with their own
    ''' pressures because they use a different internal coefficient. Every list except the surface
    ''' list is cleared before refilling, and the surface list is reassigned, so repeated calls
    ''' rebuild the lists rather than append to them.
    ''' </summary>
    Private Sub Calc_GCp()

        ' Parapet rows are appended after the table surfaces. The PARAPET test below sends them to
        ' the parapet coefficients instead of a table column lookup.
        LCA_Surf = LoadCaseA_Surfaces.Clone
        If Building().Parapet.IsParapet Then
            LCA_Surf.AddRange({"Parapet Windward", "Parapet Leeward"})
        End If

        LCA_GCpf.Clear()
        ' Load case A is read at the building's actual roof slope in degrees; load case B is later
        ' read at zero.
        Dim Slope As Double = MainMenuGlobal.ASCE.Standard.Building.Slope_Deg
        ' GCpi for the building enclosure. It is stored against every wall and roof row, while
        ' parapet rows get zero instead.
        Dim GCPi_OC As Parameter = MainMenuGlobal.ASCE.Standard.GCpi(False, False)

        Dim GCpf_Index_Lo As Integer
        Dim GCpf_Index_Hi As Integer

        Dim Angle_Lo As Double
        Dim Angle_Hi As Double

        ' Finds the first adjacent pair of rows whose RoofAngle values bracket the slope,
        ' inclusive at both ends. With rows at 0, 5 and 20 and a slope of 20, the pair 5–20
        ' matches. If no pair brackets the slope, both indices keep their default of 0, so both
        ' coefficients below come from the first row. The upper bound stops one row short because
        ' each step reads row i+1.
        For i As Integer = 0 To dtLCAData.Rows.Count - 2
            Angle_Lo = dtLCAData.Rows(i).Item("RoofAngle")
            Angle_Hi = dtLCAData.Rows(i + 1).Item("RoofAngle")
            If Slope >= Angle_Lo And Slope <= Angle_Hi Then
                GCpf_Index_Lo = i
                GCpf_Index_Hi = i + 1
                Exit For
            End If
        Next

        LCA_GCPi.Clear()
        For Each LCA_Surface As String In LCA_Surf
            If Not UCase(LCA_Surface).Contains("PARAPET") Then
                ' The column name is "Surf" plus the surface name, so surface "3" reads column
                ' "Surf3" in both bracketing rows.
                Dim GCpf_Angle_Lo As Double = dtLCAData.Rows(GCpf_Index_Lo)("Surf" & LCA_Surface)
                Dim GCpf_Angle_Hi As Double = dtLCAData.Rows(GCpf_Index_Hi)("Surf" & LCA_Surface)
                ' Blends the two row coefficients by where the slope sits between the two angles.
                ' For angles 15 and 20, coefficients −0.5 and −0.3 and a slope of 17.5, a linear
                ' blend gives −0.4.
                Dim GCpf As Double = Interpolate_LinLin(Angle_Lo, Slope, Angle_Hi, GCpf_Angle_Lo, GCpf_Angle_Hi)
                LCA_GCpf.Add(GCpf)
                LCA_GCPi.Add(GCPi_OC.Value)
            Else
                ' Parapets take the windward or leeward net coefficient from the building's
                ' parapet object and get zero internal pressure, which matches the parapet form
                ' used in P.
                Dim GCpf_Parapet As Parameter = Nothing
                If UCase(LCA_Surface).Contains("WINDWARD") Then
                    GCpf_Parapet = Building().Parapet.A710_Ch27Pt1_GCpn_WW
                Else
                    GCpf_Parapet = Building().Parapet.A710_Ch27Pt1_GCpn_LW
                End If
                LCA_GCpf.Add(GCpf_Parapet.Value)
                LCA_GCPi.Add(0.0)
            End If
        Next

        ' The loop iterates Surf_New rather than LCA_Surf, because it appends to LCA_Surf. A
        ' List(Of T) enumerator throws if its own list grows during For Each.
        Dim Surf_New As List(Of Object) = List_Clone(LCA_Surf)
        If MainMenuGlobal.ASCE.Standard.Show_Torsional_Cases Then
            For Each Surf As String In Surf_New
                ' Torsional rows are made only for surfaces that are neither edge zones nor
                ' parapets. The case-sensitive "E" test skips names such as "2E" and "3E". Each
                ' new row gets a "T" suffix and a quarter of the base coefficient, so GCpf −0.69
                ' for surface "2" gives "2T" at −0.1725.
                If Not Surf.Contains("E") And Not UCase(Surf).Contains("PARAPET") Then
                    Dim Surf_T As String = Surf & "T"
                    LCA_Surf.Add(Surf_T)
                    LCA_GCpf.Add(Get_GCpf(Surf, "A") * 0.25)
                    LCA_GCPi.Add(GCPi_OC.Value)
                End If
            Next
        End If

        ' Pressures are computed only once all coefficients, torsional rows included, are in
        ' place. Row i of Ppos and Pneg pairs with row i of LCA_Surf and LCA_GCpf.
        LCA_Ppos.Clear()
        LCA_Pneg.Clear()
        For i As Integer = 0 To LCA_Surf.Count - 1
            Dim Surface As String = LCA_Surf(i)
            Dim GCpf As Double = LCA_GCpf(i)
            ' The flags passed to P choose the parapet or wall/roof form and the sign of GCpi:
            ' Ppos takes +GCpi and Pneg takes −GCpi.
            If Surface.ToUpper.Contains("PARAPET") Then
                LCA_Ppos.Add(P(GCpf, True, False).Value)
                LCA_Pneg.Add(P(GCpf, True, True).Value)
            Else
                LCA_Ppos.Add(P(GCpf, False, False).Value)
                LCA_Pneg.Add(P(GCpf, False, True).Value)
            End If
        Next

        ' Overhang rows are derived from every row whose name contains "2" or "3", torsional rows
        ' included. The For upper bound is evaluated once, so rows appended here are never
        ' revisited, even though names like "2_OH_End" contain a "2".
        If Building().Overhangs.Is_Overhang_Or_Soffit Then

            Dim Type As String = ""
            For i As Integer = 0 To LCA_Surf.Count - 1
                Type = LCA_Surf(i)
                If Type.Contains("2") Or Type.Contains("3") Then
                    Dim GCpf As Double = LCA_GCpf(i)
                    ' The end overhang uses the building GCpi only when the X overhang's GCPI
                    ' matches −1.0; otherwise it uses zero. That value goes to P as an override,
                    ' so it replaces the building GCpi for these rows and still flips sign for the
                    ' negative case.
                    Dim GCPiOV As Double = If(IsMatch(Overhangs.X.GCPI, -1.0), GCPi_OC.Value, 0.0)
                    Dim POH As Double = P(GCpf, False, False, GCPiOV)
                    Dim POH_Neg As Double = P(GCpf, False, True, GCPiOV)
                    LCA_Surf.Add(Type & "_OH_End")
                    LCA_GCpf.Add(GCpf)
                    LCA_GCPi.Add(GCPiOV.PlusOrMinus())
                    LCA_Ppos.Add(POH)
                    LCA_Pneg.Add(POH_Neg)
                    ' Bottom-of-overhang rows are added for "2", "2E" and "2T" (compared in
                    ' lowercase) and for any name containing uppercase "3E". They use a fixed
                    ' coefficient of 0.7 and zero internal pressure. Names such as "3" or "3T" get
                    ' no bottom row.
                    If Type.ToLower = "2" Or Type.ToLower = "2e" Or Type.ToLower = "2t" Or Type.Contains("3E") Then
                        POH = P(0.7, False, False, 0)
                        POH_Neg = P(0.7, False, True, 0)
                        LCA_Surf.Add(Type & "_OH_End_Bottom")
                        LCA_GCpf.Add(0.7)
                        Dim zz As Double = 0.0
                        LCA_GCPi.Add(zz.PlusOrMinus())
                        LCA_Ppos.Add(POH)
                        LCA_Pneg.Add(POH_Neg)
                    End If
                    ' The side overhang repeats the end-overhang pattern, with the Y overhang's
                    ' GCPI deciding whether the building GCpi or zero is used.
                    GCPiOV = If(IsMatch(Overhangs.Y.GCPI, -1.0), GCPi_OC.Value, 0.0)
                    POH = P(GCpf, False, False, GCPiOV)
                    POH_Neg = P(GCpf, False, True, GCPiOV)
                    LCA_Surf.Add(Type & "_OH_Side")
                    LCA_GCpf.Add(GCpf)
                    LCA_GCPi.Add(GCPiOV.PlusOrMinus)
                    LCA_Ppos.Add(POH)
                    LCA_Pneg.Add(POH_Neg)
                    If Type.ToLower = "2" Or Type.ToLower = "2e" Or Type.ToLower = "2t" Or Type.Contains("3E") Then
                        POH = P(0.7, False, False, 0)
                        POH_Neg = P(0.7, False, True, 0)
                        LCA_Surf.Add(Type & "_OH_Side_Bottom")
                        LCA_GCpf.Add(0.7)
                        ' The bottom row's internal entry is stored as literal "±0.00" text rather
                        ' than a number.
                        LCA_GCPi.Add("±" & Format(0.0, "0.00"))
                        LCA_Ppos.Add(POH)
                        LCA_Pneg.Add(POH_Neg)
                    End If
                End If
            Next
        End If

        ' Load case B coefficients are read at a roof angle of zero whatever the building slope,
        ' so the bracket search below takes the first pair whose range includes 0.
        Slope = 0

        ' Same order as load case A: table surfaces first, then parapet rows when the building has
        ' a parapet.
        LCB_Surf = LoadCaseB_Surfaces.Clone
        With LCB_Surf
            If Building().Parapet.IsParapet Then
                .Add("Parapet Windward")
                .Add("Parapet Leeward")
            End If
        End With

        ' Same bracket search as for load case A. A table with a single row gives no iterations,
        ' so the indices and angles keep the values found for load case A.
        For i As Integer = 0 To dtLCBData.Rows.Count - 2
            Angle_Lo = dtLCBData.Rows(i).Item("RoofAngle")
            Angle_Hi = dtLCBData.Rows(i + 1).Item("RoofAngle")
            If Slope >= Angle_Lo And Slope <= Angle_Hi Then
                GCpf_Index_Lo = i
                GCpf_Index_Hi = i + 1
                Exit For
            End If
        Next

        LCB_GCpf.Clear()
        LCB_GCPi.Clear()
        For Each Surface As String In LCB_Surf
            If Not (UCase(Surface).Contains("PARAPET")) Then
                Dim GCpf_Angle_Lo As Double = dtLCBData.Rows(GCpf_Index_Lo)("Surf" & Surface)
                ' When the table has only one row, the high coefficient falls back to the low one,
                ' so both ends of the blend carry the same value.
                Dim GCpf_Angle_Hi As Double = If(dtLCBData.Rows.Count > 1, dtLCBData.Rows(GCpf_Index_Hi)("Surf" & Surface), GCpf_Angle_Lo)
                Dim GCpf As Double = Interpolate_LinLin(Angle_Lo, Slope, Angle_Hi, GCpf_Angle_Lo, GCpf_Angle_Hi)
                LCB_GCpf.Add(GCpf)
                LCB_GCPi.Add(GCPi_OC.Value)
            Else
                Dim GCpf_Parapet As Parameter = Nothing
                If UCase(Surface).Contains("WINDWARD") Then
                    GCpf_Parapet = Building().Parapet.A710_Ch27Pt1_GCpn_WW
                Else
                    GCpf_Parapet = Building().Parapet.A710_Ch27Pt1_GCpn_LW
                End If
                LCB_GCpf.Add(GCpf_Parapet.Value)
                ' Parapet rows in load case B store the literal "±0.00" text as their internal
                ' entry.
                LCB_GCPi.Add("±" & Format(0.0, "0.00"))
            End If

        Next

        ' Surf_New is iterated instead of LCB_Surf for the same reason as in load case A: the loop
        ' appends to LCB_Surf.
        Surf_New = List_Clone(LCB_Surf)
        LCB_Ppos.Clear()
        LCB_Pneg.Clear()
        If MainMenuGlobal.ASCE.Standard.Show_Torsional_Cases Then
            For Each Surf As String In Surf_New
                If Not Surf.Contains("E") And Not UCase(Surf).Contains("PARAPET") Then
                    Dim Surf_T As String = Surf & "T"
                    LCB_Surf.Add(Surf_T)
                    ' Load case B is requested here, but under ASCE 7-05 Get_GCpf reads load case
                    ' A instead.
                    LCB_GCpf.Add(Get_GCpf(Surf, "B") * 0.25)
                    LCB_GCPi.Add(GCPi_OC.Value)
                End If
            Next
        End If


        ' The loop runs over LCB_GCpf's count, which equals LCB_Surf's count at this point because
        ' every surface added so far also added a coefficient.
        For i As Integer = 0 To LCB_GCpf.Count - 1
            Dim GCpf As Double = LCB_GCpf(i)
            If UCase(LCB_Surf(i)).Contains("PARAPET") Then
                LCB_Ppos.Add(P(GCpf, True, False).Value)
                LCB_Pneg.Add(P(GCpf, True, True).Value)
            Else
                LCB_Ppos.Add(P(GCpf, False, False).Value)
                LCB_Pneg.Add(P(GCpf, False, True).Value)
            End If
        Next

        ' Overhang rows for load case B are built exactly as for load case A, but the two overhang
        ' objects are read into locals first.
        If Building().Overhangs.Is_Overhang_Or_Soffit Then

            Dim OH_Y As ClsOverhang = Building().Overhangs.Y
            Dim OH_X As ClsOverhang = Building().Overhangs.X

            Dim Type As String = ""
            For i As Integer = 0 To LCB_Surf.Count - 1
                Type = LCB_Surf(i)
                If Type.Contains("2") Or Type.Contains("3") Then
                    Dim GCpf As Double = LCB_GCpf(i)
                    Dim GCPiOV As Double = If(IsMatch(OH_X.GCPI, -1.0), GCPi_OC.Value, 0.0)

                    Dim POH As Double = P(GCpf, False, False, GCPiOV)
                    Dim POH_Neg As Double = P(GCpf, False, True, GCPiOV)
                    LCB_Surf.Add(Type & "_OH_End")
                    LCB_GCpf.Add(GCpf)
                    LCB_GCPi.Add(GCPiOV.PlusOrMinus())
                    LCB_Ppos.Add(POH)
                    LCB_Pneg.Add(POH_Neg)
                    If Type.ToLower = "2" Or Type.ToLower = "2e" Or Type.ToLower = "2t" Or Type.Contains("3E") Then
                        POH = P(0.7, False, False, 0)
                        POH_Neg = P(0.7, False, True, 0)
                        LCB_Surf.Add(Type & "_OH_End_Bottom")
                        LCB_GCpf.Add(0.7)
                        LCB_GCPi.Add("±" & Format(0.0, "0.00"))
                        LCB_Ppos.Add(POH)
                        LCB_Pneg.Add(POH_Neg)
                    End If

                    GCPiOV = If(IsMatch(OH_Y.GCPI, -1.0), GCPi_OC.Value, 0.0)

                    POH = P(GCpf, False, False, GCPiOV)
                    POH_Neg = P(GCpf, False, True, GCPiOV)
                    LCB_Surf.Add(Type & "_OH_Side")
                    LCB_GCpf.Add(GCpf)
                    LCB_GCPi.Add(GCPiOV.PlusOrMinus())
                    LCB_Ppos.Add(POH)
                    LCB_Pneg.Add(POH_Neg)
                    If Type.ToLower = "2" Or Type.ToLower = "2e" Or Type.ToLower = "2t" Or Type.Contains("3E") Then
                        POH = P(0.7, False, False, 0)
                        POH_Neg = P(0.7, False, True, 0)
                        LCB_Surf.Add(Type & "_OH_Side_Bottom")
                        LCB_GCpf.Add(0.7)
                        LCB_GCPi.Add("±" & Format(0.0, "0.00"))
                        LCB_Ppos.Add(POH)
                        LCB_Pneg.Add(POH_Neg)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns the load case B coefficient for one zone from the table's first row only, with no
    ''' slope interpolation, and optionally logs it to Output. Zone must match a Surf-prefixed
    ''' column. VarName defaults to "GCpf" for the output line.
    ''' </summary>
    Public Function Calc_GCp_LCB(ByVal Zone As String, Optional Output As ClsOutput_Collection = Nothing,
                                 Optional ByVal VarName As String = "") As Double
        Dim GCpf As Double = dtLCBData.Rows(0).Item("Surf" & Zone)
        If VarName = "" Then VarName = "GCpf"
        If Output IsNot Nothing Then
            Output.Add(VarName, $"GCpf for Zone {Zone} and Load Case B per {Ref.Ch28.Pt1.Ref}", GCpf, "ENGLISH", PublicUnits.Unit.None.Places3)
        End If
        Return GCpf
    End Function

    ''' <summary>
    ''' Builds the zone collection for one wind direction. By roof type it adds overhang-top rows,
    ''' windward bottom or soffit rows and roof rows, then adds windward, side and leeward walls.
    ''' Each panel group goes through Determine_Roof_Cp_ParRidge, which reads pressures from the
    ''' lists Calc_GCp filled, so Calc_GCp must already have run.
    ''' </summary>
    Private Function Cp_Roof_ParRidge(_WindDirection As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection

        Dim Cp_RoofLong As New ClsCp_Roof_Collection(_WindDirection) With {.UseParRidgeCriteria = True}

        Me.WindDirection = _WindDirection

        Dim GCpi_OC As Parameter = MainMenuGlobal.ASCE.Standard.GCpi(False, False)
        Dim qh_OC As Parameter = MainMenuGlobal.ASCE.Standard.Qh(True)

        ' Fixed-coefficient pressures for overhang bottoms and soffits, all with coefficient 0.7.
        ' Zone2 subtracts GCpi, Zone2_Neg adds it and Zone2_2E omits it. With qh = 25 psf and GCpi
        ' = 0.18 they are 13.0, 22.0 and 17.5 psf.
        Dim Zone2 As Double = (0.7 - GCpi_OC.Value) * qh_OC
        Dim Zone2_Neg As Double = (0.7 + GCpi_OC.Value) * qh_OC
        Dim Zone2_2E As Double = 0.7 * qh_OC
        Dim RoofType As String = Building().RoofType

        ' The roof type decides which panel locations and overhang keys exist. Monoslope and flat
        ' roofs look overhangs up by "OH_X"/"OH_Y", while the other roof types use signed keys
        ' such as "OH_+X".
        Select Case RoofType
            Case "Monoslope", "Flat"

                Dim Panels_OH_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")
                Dim Panels_OH_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")
                Dim OH_WW As ClsOverhang = Me.OH_Find("OH_X")
                Dim OH_LW As ClsOverhang = Me.OH_Find("OH_Y")

                Dim OH_Pos_X As ClsOverhang = Me.OH_Find("OH_X")
                Dim OH_Pos_Y As ClsOverhang = Me.OH_Find("OH_Y")

                Dim Panels_Roof As ClsPanel_Collection = Panels.Find_Panels(List_Roof)

                ' Monoslope and flat roofs take their roof and corner overhang-top panels from a
                ' split generated by the flat-roof geometry rather than from the Panels argument.
                ' Only the -Y and +Y overhang strips come from Panels.
                Dim Roof_Panels As ClsPanel_Collection =
                    Building().Flat.Generate_Panels_RoofSplit
                Dim Panels_Roof_Neg_Y As ClsPanel_Collection = Roof_Panels.Find_Panels("Roof_-Y")
                Dim Panels_Roof_Pos_Y As ClsPanel_Collection = Roof_Panels.Find_Panels("Roof_+Y")

                Dim Panels_OH_Top_Neg_X As ClsPanel_Collection = Roof_Panels.Find_Panels("OH_-X-Y")
                Dim Panels_OH_Top_Neg_X_Pos_Y As ClsPanel_Collection = Roof_Panels.Find_Panels("OH_-X+Y")
                Dim Panels_OH_Top_Pos_X_Neg_Y As ClsPanel_Collection = Roof_Panels.Find_Panels("OH_+X-Y")
                Dim Panels_OH_Top_Pos_X As ClsPanel_Collection = Roof_Panels.Find_Panels("OH_+X+Y")

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof", "All", Panels_Roof_Neg_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof", "All", Panels_Roof_Pos_Y))

                ' Each overhang top passes its overhang's GCPI as a second argument to Add; roof
                ' and wall rows pass none.
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "-Y", Panels_OH_Neg_Y), OH_Pos_Y.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "+Y", Panels_OH_Pos_Y), OH_LW.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "-X-Y", Panels_OH_Top_Neg_X), OH_Pos_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "-X+Y", Panels_OH_Top_Neg_X_Pos_Y), OH_Pos_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "+X-Y", Panels_OH_Top_Pos_X_Neg_Y), OH_WW.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top", "+X+Y", Panels_OH_Top_Pos_X), OH_WW.GCPI)

                ' Bottom or soffit rows are added only on the windward face: -X for longitudinal
                ' directions and -Y for transverse ones. An overhang uses Zone2_2E for both signs
                ' and no internal coefficient. A soffit uses Zone2/Zone2_Neg and passes its own
                ' GCPI.
                Select Case _WindDirection
                    Case "Longitudinal", "Longitudinal Torsional"
                        Select Case OH_Pos_X.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot_-X-Y",
                                                     "Overhang Bottom -X (Windward Face Only)", 0, OH_Pos_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot_-X+Y",
                                                     "Overhang Bottom -X (Windward Face Only)", 0, OH_Pos_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X_Pos_Y, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("Soffit_-X-Y",
                                                     "Soffit -X (Windward Face only)", 0, OH_Pos_X.Width, Zone2, Zone2_Neg, Panels_OH_Top_Neg_X, OH_Pos_X.GCPI, "", False)
                                Cp_RoofLong.Add_Norm("Soffit_-X+Y",
                                                     "Soffit -X (Windward Face only)", 0, OH_Pos_X.Width, Zone2, Zone2_Neg, Panels_OH_Top_Neg_X_Pos_Y, OH_Pos_X.GCPI, "", False)
                        End Select
                    Case "Transverse", "Transverse Torsional"
                        Select Case OH_Pos_Y.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot_-Y",
                                                     "Overhang Bottom -Y (Windward Face Only)", 0, OH_Pos_Y.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_Y, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("Soffit_-Y",
                                                     "Soffit -Y (Windward Face only)", 0, OH_Pos_Y.Width, Zone2, Zone2_Neg, Panels_OH_Neg_Y, OH_Pos_Y.GCPI, "", False)
                        End Select
                End Select

            ' Gabled roofs read all overhang and roof panels from the Panels argument, with a
            ' separate overhang object for each signed side.
            Case "Gabled", "MultiGabled"
                Dim Panels_OH_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")
                Dim Panels_OH_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")

                Dim Panels_OH_Top_Pos_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y")
                Dim Panels_OH_Top_Pos_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y")

                Dim Panels_OH_Top_Neg_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y")
                Dim Panels_OH_Top_Neg_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y")

                Dim OH_Pos_X As ClsOverhang = Me.OH_Find("OH_+X")
                Dim OH_Pos_Y As ClsOverhang = Me.OH_Find("OH_+Y")

                Dim OH_Neg_X As ClsOverhang = Me.OH_Find("OH_-X")
                Dim OH_Neg_Y As ClsOverhang = Me.OH_Find("OH_-Y")

                Dim Panels_Roof_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y")
                Dim Panels_Roof_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y")

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+X+Y", Panels_OH_Top_Pos_X_Pos_Y), OH_Pos_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+X-Y", Panels_OH_Top_Pos_X_Neg_Y), OH_Pos_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-X+Y", Panels_OH_Top_Neg_X_Pos_Y), OH_Neg_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-X-Y", Panels_OH_Top_Neg_X_Neg_Y), OH_Neg_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-Y", Panels_OH_Neg_Y), OH_Neg_Y.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+Y", Panels_OH_Pos_Y), OH_Pos_Y.GCPI)

                ' On gabled roofs, both -X corner strips get an overhang-bottom row in the
                ' longitudinal directions, while the transverse directions use the -Y strip.
                Select Case _WindDirection
                    Case "Longitudinal", "Longitudinal Torsional"

                        Select Case OH_Neg_X.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X_Pos_Y, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X_Neg_Y, 0, "", False)
                            Case "Soffit"
                        End Select

                    Case "Transverse", "Transverse Torsional"
                        Select Case OH_Neg_Y.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_Y.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_Y, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("Soffit",
                                                     "Soffit (Windward Face only)", 0, OH_Neg_Y.Width, Zone2, Zone2_Neg, Panels_OH_Neg_Y, OH_Neg_Y.GCPI,
                                                     "", False)
                        End Select
                End Select

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "+Y", Panels_Roof_Pos_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "-Y", Panels_Roof_Neg_Y))
            ' Hipped roofs have overhang strips along all four sides, each in two halves, plus
            ' hip-end roof faces generated from the hipped geometry.
            Case "Hipped"

                Dim Panels_OH_Top_Pos_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y")
                Dim Panels_OH_Top_Pos_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y")
                Dim Panels_OH_Top_Neg_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y")
                Dim Panels_OH_Top_Neg_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y")

                Dim Panels_OH_Top_Pos_Y_Pos_X As ClsPanel_Collection = Panels.Find_Panels("OH_+Y+X")
                Dim Panels_OH_Top_Pos_Y_Neg_X As ClsPanel_Collection = Panels.Find_Panels("OH_+Y-X")
                Dim Panels_OH_Top_Neg_Y_Pos_X As ClsPanel_Collection = Panels.Find_Panels("OH_-Y+X")
                Dim Panels_OH_Top_Neg_Y_Neg_X As ClsPanel_Collection = Panels.Find_Panels("OH_-Y-X")

                Dim Panels_Soffit_Neg_X As ClsPanel_Collection = Panels.Find_Panels("Soffit_-X")
                Dim Panels_Soffit_Neg_y As ClsPanel_Collection = Panels.Find_Panels("Soffit_-Y")

                Dim OH_Pos_X As ClsOverhang = Me.OH_Find("OH_+X")
                Dim OH_Pos_Y As ClsOverhang = Me.OH_Find("OH_+Y")

                Dim OH_Neg_X As ClsOverhang = Me.OH_Find("OH_-X")
                Dim OH_Neg_Y As ClsOverhang = Me.OH_Find("OH_-Y")

                Dim Panels_Roof_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y")
                Dim Panels_Roof_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y")

                Dim Panels_Roof_Neg_Y_Neg_X As ClsPanel_Collection = Panels.Find_Panels("Roof_-X")
                Dim Panels_Roof_Neg_Y_Pos_X As ClsPanel_Collection = Panels.Find_Panels("Roof_+X")

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "+X", Panels_OH_Top_Pos_X_Pos_Y), OH_Pos_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "+X", Panels_OH_Top_Pos_X_Neg_Y), OH_Pos_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "-X", Panels_OH_Top_Neg_X_Pos_Y), OH_Neg_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "-X", Panels_OH_Top_Neg_X_Neg_Y), OH_Neg_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "+Y", Panels_OH_Top_Pos_Y_Pos_X), OH_Pos_Y.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "+Y", Panels_OH_Top_Pos_Y_Neg_X), OH_Pos_Y.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "-Y", Panels_OH_Top_Neg_Y_Pos_X), OH_Neg_Y.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection, "OH_Top",
                                                           "Overhang Top ", "-Y", Panels_OH_Top_Neg_Y_Neg_X), OH_Neg_Y.GCPI)

                ' Only the two non-torsional directions add bottom or soffit rows here; the
                ' torsional directions add none. Soffits use the dedicated Soffit_-X and Soffit_-Y
                ' panel groups.
                Select Case _WindDirection
                    Case "Longitudinal"
                        Select Case OH_Neg_X.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X_Pos_Y, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_X_Neg_Y, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Soffit (Windward Face Only)", 0, OH_Neg_X.Width, Zone2, Zone2_Neg,
                                                     Panels_Soffit_Neg_X, OH_Neg_X.GCPI, "", False)
                        End Select
                    Case "Transverse"
                        Select Case OH_Neg_Y.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_Y.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_Y_Pos_X, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_Y.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Top_Neg_Y_Neg_X, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("Soffit",
                                                     "Soffit (Windward Face only)", 0, OH_Neg_Y.Width, Zone2, Zone2_Neg,
                                                     Panels_Soffit_Neg_y, OH_Neg_Y.GCPI, "", False)
                        End Select

                End Select

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "+Y", Panels_Roof_Pos_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "-Y", Panels_Roof_Neg_Y))

                ' Hip-end roof faces come from the hipped geometry's own panel generator and are
                ' labelled Hip_End, one row per quarter.
                Dim RoofPanels As ClsPanel_Collection = Building().Hipped.Generate_Panels_HipEnd()
                Dim Panels_Roof_Neg_X_Neg_Y As ClsPanel_Collection = RoofPanels.Find_Panels("Roof_-X-Y")
                Dim Panels_Roof_Neg_X_Pos_Y As ClsPanel_Collection = RoofPanels.Find_Panels("Roof_-X+Y")

                Dim Panels_Roof_Pos_X_Neg_Y As ClsPanel_Collection = RoofPanels.Find_Panels("Roof_+X-Y")
                Dim Panels_Roof_Pos_X_Pos_Y As ClsPanel_Collection = RoofPanels.Find_Panels("Roof_+X+Y")

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Hip_End", "Hipped End ", "-X", Panels_Roof_Neg_X_Neg_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Hip_End", "Hipped End ", "-X", Panels_Roof_Neg_X_Pos_Y))

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Hip_End", "Hipped End ", "+X", Panels_Roof_Pos_X_Neg_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Hip_End", "Hipped End ", "+X", Panels_Roof_Pos_X_Pos_Y))


            ' Mansard roofs add overhang tops on all four sides and corners, and a flat roof row
            ' beside the two sloped sides.
            Case "Mansard"

                Dim Panels_OH_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")
                Dim Panels_OH_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")
                Dim Panels_OH_Pos_X As ClsPanel_Collection = Panels.Find_Panels("OH_+X")
                Dim Panels_OH_Neg_X As ClsPanel_Collection = Panels.Find_Panels("OH_-X")
                Dim Panels_OH_Pos_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y")
                Dim Panels_OH_Pos_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y")
                Dim Panels_OH_Neg_X_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y")
                Dim Panels_OH_Neg_X_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y")
                Dim OH_Pos_X As ClsOverhang = Me.OH_Find("OH_+X")
                Dim OH_Pos_Y As ClsOverhang = Me.OH_Find("OH_+Y")
                Dim OH_Neg_X As ClsOverhang = Me.OH_Find("OH_-X")
                Dim OH_Neg_Y As ClsOverhang = Me.OH_Find("OH_-Y")
                Dim Panels_Roof_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y")
                Dim Panels_Roof_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y")
                Dim Panels_Roof As ClsPanel_Collection = Panels.Find_Panels("RoofLocations.Flat")

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+Y", Panels_OH_Pos_Y), OH_Pos_Y.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-Y", Panels_OH_Neg_Y), OH_Neg_Y.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+X", Panels_OH_Pos_X), OH_Pos_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-X", Panels_OH_Neg_X), OH_Neg_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+X-Y", Panels_OH_Pos_X_Neg_Y), OH_Pos_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "+X+Y", Panels_OH_Pos_X_Pos_Y), OH_Pos_X.GCPI)

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-X+Y", Panels_OH_Neg_X_Pos_Y), OH_Neg_X.GCPI)
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "OH_Top", "Overhang Top ", "-X-Y", Panels_OH_Neg_X_Neg_Y), OH_Neg_X.GCPI)

                Select Case _WindDirection
                    Case "Longitudinal", "Longitudinal Torsional"
                        Select Case OH_Neg_X.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_X, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_X_Neg_Y, 0, "", False)
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_X.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_X_Pos_Y, 0, "", False)
                            Case "Soffit"
                        End Select

                    Case "Transverse", "Transverse Torsional"
                        Select Case OH_Neg_Y.OverhangType
                            Case "Overhang"
                                Cp_RoofLong.Add_Norm("OH_Bot",
                                                     "Overhang Bottom (Windward Face Only)", 0, OH_Neg_Y.Width, Zone2_2E, Zone2_2E,
                                                     Panels_OH_Neg_Y, 0, "", False)
                            Case "Soffit"
                                Cp_RoofLong.Add_Norm("Soffit",
                                                     "Soffit (Windward Face only)", 0, OH_Neg_Y.Width, Zone2, Zone2_Neg, Panels_OH_Neg_Y, OH_Neg_Y.GCPI,
                                                     "", False)
                        End Select
                End Select

                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "+Y", Panels_Roof_Pos_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "-Y", Panels_Roof_Neg_Y))
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Roof", "Roof ", "Flat", Panels_Roof))
        End Select

        ' Walls are added for every roof type. The windward wall is -Y for transverse directions
        ' and -X for longitudinal ones, the opposite face is leeward, and the remaining two faces
        ' are side walls.
        Select Case _WindDirection
            Case "Transverse", "Transverse Torsional"
                Dim Panels_Wall_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("Wall_-Y")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Windward Wall", "Wall ", "-Y", Panels_Wall_Neg_Y))
                Dim Panels_Wall_Pos_X As ClsPanel_Collection = Panels.Find_Panels("Wall_+X")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Side Wall", "Wall ", "+X", Panels_Wall_Pos_X))
                Dim Panels_Wall_Neg_X As ClsPanel_Collection = Panels.Find_Panels("Wall_-X")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Side Wall", "Wall ", "-X", Panels_Wall_Neg_X))
                Dim Panels_Wall_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("Wall_+Y")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Leeward Wall", "Wall ", "+Y", Panels_Wall_Pos_Y))
            Case "Longitudinal", "Longitudinal Torsional"
                Dim Panels_Wall_Neg_X As ClsPanel_Collection = Panels.Find_Panels("Wall_-X")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Windward Wall", "Wall ", "-X", Panels_Wall_Neg_X))
                Dim Panels_Wall_Pos_Y As ClsPanel_Collection = Panels.Find_Panels("Wall_+Y")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Side Wall", "Wall ", "+Y", Panels_Wall_Pos_Y))
                Dim Panels_Wall_Neg_Y As ClsPanel_Collection = Panels.Find_Panels("Wall_-Y")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Side Wall", "Wall ", "-Y", Panels_Wall_Neg_Y))
                Dim Panels_Wall_Pos_X As ClsPanel_Collection = Panels.Find_Panels("Wall_+X")
                Cp_RoofLong.Add(Determine_Roof_Cp_ParRidge(_WindDirection,
                                                           "Leeward Wall", "Wall ", "+X", Panels_Wall_Pos_X))
        End Select

        Return Cp_RoofLong

    End Function

    ''' <summary>
    ''' Cuts each panel into up to three bands measured along it from the outer edge of the
    ''' overhang: an end band up to BOH, a middle band up to OH and a far band beyond. Each band
    ''' gets a positive/negative pressure pair. Pressures come from Get_Press by panel location and
    ''' direction, so which zone rows are read depends on both. Roof panels on the -Y side can also
    ''' be split across the wind when Special_Zone2_Neg returns a nonzero length.
    ''' </summary>
    Private Function Determine_Roof_Cp_ParRidge(ByVal Wind_Direction As String, ByVal Var As String, ByVal Desc As String, ByVal Loc As String, ByVal Panels As ClsPanel_Collection) As ClsCp_Roof_Collection

        ' L, the ridge length, sets where the middle band ends.
        Dim L As Double = Building().Length_Of_Ridge
        Dim B As Double = Building().B_WidthNormToWind(Wind_Direction)

        ' Overhang widths are added to every band limit, so distances are measured from the
        ' overhang edge rather than from the wall line.
        Dim OH_X As ClsOverhang = Me.OH_Find("OH_X")
        Dim OH_Y As ClsOverhang = Me.OH_Find("OH_Y")

        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction)

        Dim DoSoffit_Neg_X As Boolean = False

        Dim Surf_WinW As ClsOverhang = Me.OH_Find("OH_X")
        Dim Surf_WinL As ClsOverhang = Me.OH_Find("OH_Y")

        For Each Pnl As ClsPanel In Panels
            Dim BOH As Double
            Dim At_Scale_IfReq As String
            Dim OH As Double
            Dim OH_Scale As Double
            Dim OH_AtScale_IfReq As String
            Dim OH_MinScale As Double
            Dim OH_MinIndex As Double
            Dim Dir As String
            Select Case Pnl.Location
                Case "Wall_-X", "Wall_+X"
                    ' End walls use a band of width a and measure along Y, offset by half the
                    ' width normal to the ridge. Every other panel uses a band of 2a and measures
                    ' along X, offset by half the ridge length.
                    BOH = MainMenuGlobal.ASCE.Standard.Calc_a(0).Value("a") + OH_X.Width
                    At_Scale_IfReq = "a"
                    If Wind_Direction = "Transverse Torsional" Then
                        ' For Transverse Torsional the middle band stops at L/2, so the far half
                        ' takes the torsional pair. In the other directions it runs to L, so the
                        ' far band starts only at the far edge.
                        OH = L / 2 + OH_X.Width
                        OH_AtScale_IfReq = "L/2"
                    Else
                        OH = L + OH_X.Width
                        OH_AtScale_IfReq = "L"
                    End If
                    OH_Scale = Building().WidthNorm_To_Ridge() / 2 + OH_X.Width
                    OH_MinScale = Pnl.Y_min + OH_Scale
                    OH_MinIndex = Pnl.Y_max + OH_Scale
                    Dir = "Transverse"
                Case Else
                    BOH = 2 * MainMenuGlobal.ASCE.Standard.Calc_a(0).Value("a") + OH_Y.Width
                    At_Scale_IfReq = "2a"
                    If Wind_Direction = "Transverse Torsional" Then
                        OH = L / 2 + OH_Y.Width
                        OH_AtScale_IfReq = "L/2"
                    Else
                        OH = L + OH_Y.Width
                        OH_AtScale_IfReq = "L"
                    End If
                    OH_Scale = L / 2 + OH_Y.Width
                    ' Example: a = 5, Y overhang width 2, L = 100, Transverse Torsional, and a
                    ' roof panel with X from −50 to 50. Then BOH = 12, OH = 52 and OH_Scale = 52,
                    ' so the panel spans 2 to 102. The end band covers 2–12, the middle band 12–52
                    ' and the far band 52–102. In a non-torsional direction OH is 102, and the far
                    ' band's range becomes 102–102.
                    OH_MinScale = Pnl.X_min + OH_Scale
                    OH_MinIndex = Pnl.X_max + OH_Scale
                    Dir = "Longitudinal"
            End Select

            ' Each GCpf_ variable holds a pressure from Get_Press, not a coefficient. The 2E pair
            ' feeds the end band, the 2 pair the middle band and the 2T pair the far band. The 3E
            ' and 3 pairs replace 2E and 2 on the ridge side of split -Y roof panels.
            Dim GCpf_2E As Double
            Dim GCpf_2E_Neg As Double
            Dim GCpf_2 As Double
            Dim GCpf_2_Neg As Double
            Dim GCpf_2T As Double
            Dim GCpf_2T_Neg As Double
            Dim GCpf_3 As Double
            Dim GCpf_3_Neg As Double
            Dim GCpf_3E As Double
            Dim GCpf_3E_Neg As Double

            ' Location picks the table zone for each slot. -Y roof panels read zones 2/2E and +Y
            ' roof panels read 3/3E. Overhang strips read the matching _OH_Side rows, the windward
            ' wall reads 1/1E and the leeward wall reads 4/4E.
            Select Case Wind_Direction
                Case "Transverse"

                    Select Case Pnl.Location
                        Case "Roof_-Y", "Roof_-X-Y", "Roof_+X-Y"
                            GCpf_2E = Get_Press("2E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                            GCpf_3 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_3_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                            GCpf_3E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_3E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                        Case "Roof_+Y", "Roof_-X+Y", "Roof_+X+Y"
                            GCpf_2E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                        Case "OH_-Y", "OH_-Y-X", "OH_-Y+X", "OH_+X-Y", "OH_-X-Y"
                            GCpf_2E = Get_Press("2E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                        Case "OH_+Y", "OH_+Y-X", "OH_+Y+X", "OH_+X+Y", "OH_-X+Y"
                            GCpf_2E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                        Case "Wall_-Y"
                            GCpf_2E = Get_Press("1E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("1E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                        Case "Wall_+Y"
                            GCpf_2E = Get_Press("4E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("4E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                        ' Side walls get zero pressure in the transverse direction.
                        Case "Wall_-X", "Wall_+X"
                            GCpf_2E = 0
                            GCpf_2E_Neg = 0
                            GCpf_2 = 0
                            GCpf_2_Neg = 0
                            GCpf_2T = 0
                            GCpf_2T_Neg = 0

                    End Select
                ' Same mapping as Transverse, plus end-wall zones 5/5E for the -X wall and 6/6E
                ' for the +X wall.
                Case "Longitudinal"
                    Select Case Pnl.Location
                        Case "Roof_-Y", "Roof_-X-Y", "Roof_+X-Y"
                            GCpf_2E = Get_Press("2E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                        Case "Roof_+Y", "Roof_-X+Y", "Roof_+X+Y"
                            GCpf_2E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                        Case "OH_-Y", "OH_-Y-X", "OH_-Y+X", "OH_+X-Y", "OH_-X-Y"
                            GCpf_2E = Get_Press("2E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                        Case "OH_+Y", "OH_+Y-X", "OH_+Y+X", "OH_+X+Y", "OH_-X+Y"
                            GCpf_2E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                        Case "Wall_-Y"
                            GCpf_2E = Get_Press("1E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("1E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                        Case "Wall_+Y"
                            GCpf_2E = Get_Press("4E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("4E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                        Case "Wall_-X"
                            GCpf_2E = Get_Press("5E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("5E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("5", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("5", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("5", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("5", Wind_Direction, "-GCPi")
                        Case "Wall_+X"
                            GCpf_2E = Get_Press("6E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("6E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("6", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("6", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("6", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("6", Wind_Direction, "-GCPi")
                    End Select
                ' Transverse Torsional fills the far-band slot from the T rows (2T, 3T, 1T, 4T and
                ' their _OH_Side forms) for roof, overhangs and long walls. Only the -X corner
                ' roof quarters are matched here alongside the full -Y and +Y roof panels.
                Case "Transverse Torsional"
                    Select Case Pnl.Location
                        Case "Roof_-Y", "Roof_-X-Y"
                            GCpf_2E = Get_Press("2E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2T", Wind_Direction, "-GCPi")
                            GCpf_3E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_3E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                            GCpf_3 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_3_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                        Case "Roof_+Y", "Roof_-X+Y"
                            GCpf_2E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3T", Wind_Direction, "-GCPi")
                        Case "OH_-Y", "OH_-Y-X", "OH_-Y+X", "OH_+X-Y", "OH_-X-Y"
                            GCpf_2E = Get_Press("2E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2T_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2T_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_3E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_3E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                        Case "OH_+Y", "OH_+Y-X", "OH_+Y+X", "OH_+X+Y", "OH_-X+Y"
                            GCpf_2E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3T_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3T_OH_Side", Wind_Direction, "-GCPi")
                        Case "Wall_-Y"
                            GCpf_2E = Get_Press("1E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("1E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("1T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("1T", Wind_Direction, "-GCPi")
                        Case "Wall_+Y"
                            GCpf_2E = Get_Press("4E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("4E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("4T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("4T", Wind_Direction, "-GCPi")
                        Case "Wall_-X", "Wall_+X"
                            GCpf_2E = 0
                            GCpf_2E_Neg = 0
                            GCpf_2 = 0
                            GCpf_2_Neg = 0
                            GCpf_2T = 0
                            GCpf_2T_Neg = 0
                    End Select
                ' Longitudinal Torsional keeps the non-torsional rows on roof, overhangs and long
                ' walls. It uses 5T and 6T only in the far band of the end walls.
                Case "Longitudinal Torsional"
                    Select Case Pnl.Location
                        Case "Roof_-Y", "Roof_-X-Y"
                            GCpf_2E = Get_Press("2E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2", Wind_Direction, "-GCPi")
                        Case "Roof_+Y", "Roof_-X+Y"
                            GCpf_2E = Get_Press("3E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3", Wind_Direction, "-GCPi")
                        Case "OH_-Y", "OH_-Y-X", "OH_-Y+X", "OH_+X-Y", "OH_-X-Y"
                            GCpf_2E = Get_Press("2E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("2E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("2_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("2_OH_Side", Wind_Direction, "-GCPi")
                        Case "OH_+Y", "OH_+Y-X", "OH_+Y+X", "OH_+X+Y", "OH_-X+Y"
                            GCpf_2E = Get_Press("3E_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("3E_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("3_OH_Side", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("3_OH_Side", Wind_Direction, "-GCPi")
                        Case "Wall_-Y"
                            GCpf_2E = Get_Press("1E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("1E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("1", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("1", Wind_Direction, "-GCPi")
                        Case "Wall_+Y"
                            GCpf_2E = Get_Press("4E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("4E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("4", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("4", Wind_Direction, "-GCPi")
                        Case "Wall_-X"
                            GCpf_2E = Get_Press("5E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("5E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("5", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("5", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("5T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("5T", Wind_Direction, "-GCPi")
                        Case "Wall_+X"
                            GCpf_2E = Get_Press("6E", Wind_Direction, "+GCPi")
                            GCpf_2E_Neg = Get_Press("6E", Wind_Direction, "-GCPi")
                            GCpf_2 = Get_Press("6", Wind_Direction, "+GCPi")
                            GCpf_2_Neg = Get_Press("6", Wind_Direction, "-GCPi")
                            GCpf_2T = Get_Press("6T", Wind_Direction, "+GCPi")
                            GCpf_2T_Neg = Get_Press("6T", Wind_Direction, "-GCPi")
                    End Select
            End Select

            ' Computed once per panel. It is nonzero only for transverse directions when zones 2
            ' and 2E are both negative in load case A.
            Dim Zone_2_Neg As Double = Special_Zone2_Neg(Wind_Direction)

            ' End band: applies only if the panel starts before BOH. ScaleFrom is clamped at 0 and
            ' ScaleTo at BOH, and the panel is cut to that range along Dir.
            If OH_MinScale < BOH Then
                Dim ScaleFrom As Double = Math.Max(0, OH_MinScale)
                Dim ScaleTo As Double = Math.Min(BOH, OH_MinIndex)
                Dim Panels1_m1 As ClsPanel_Collection = Pnl.Split_Panels_For_Range(Dir, ScaleFrom, ScaleTo, OH_Scale)
                Dim Notes As String = ""
                If DoSoffit_Neg_X Then
                    Notes = "**"
                End If
                ' For -Y roof panels with a nonzero zone-2 length, each cut piece is split again
                ' across the wind. The part from 0 to Zone_2_Neg keeps the 2E pair, and the part
                ' from Zone_2_Neg to half the width normal to the ridge takes the 3E pair. With a
                ' width of 80 and Zone_2_Neg of 30, the parts are 0–30 and 30–40.
                If Zone_2_Neg > 0 And (Pnl.Location = "Roof_-Y" Or Pnl.Location = "Roof_-X-Y") Then
                    For Each p1 As ClsPanel In Panels1_m1
                        p1.Check_Orientation()
                        Dim Panels1_m2 As ClsPanel_Collection = p1.Split_Panels_For_Range(Wind_Direction, 0.0, Zone_2_Neg, Building().WidthNorm_To_Ridge / 2.0)
                        For Each p2 As ClsPanel In Panels1_m2
                            Cp_Roof.Add_Par(Var, Notes & Desc, Loc, 0.0, "0", BOH, At_Scale_IfReq, ScaleFrom, ScaleTo, GCpf_2E, GCpf_2E_Neg, New ClsPanel_Collection From {p2})
                        Next
                    Next
                    For Each p1 As ClsPanel In Panels1_m1
                        Dim Panels1_m3 As ClsPanel_Collection = p1.Split_Panels_For_Range(Wind_Direction, Zone_2_Neg, Building().WidthNorm_To_Ridge / 2.0, Building().WidthNorm_To_Ridge / 2.0)
                        For Each p3 As ClsPanel In Panels1_m3
                            Cp_Roof.Add_Par(Var, Notes & Desc, Loc, 0.0, "0", BOH, At_Scale_IfReq, ScaleFrom, ScaleTo, GCpf_3E, GCpf_3E_Neg, New ClsPanel_Collection From {p3})
                        Next
                    Next
                Else
                    ' Without the across-wind split, the whole cut piece gets one row labelled
                    ' from 0 to BOH.
                    Cp_Roof.Add_Par(Var, Notes & Desc, Loc, 0.0, "0", BOH, At_Scale_IfReq, ScaleFrom, ScaleTo, GCpf_2E, GCpf_2E_Neg, Panels1_m1)
                End If

            End If
            ' Middle band: the panel must start before OH and end at or beyond BOH. It is cut to
            ' the overlap of the panel with BOH..OH.
            If OH_MinScale < OH And OH_MinIndex >= BOH Then
                Dim ScaleFrom As Double = Math.Max(BOH, OH_MinScale)
                Dim ScaleTo As Double = Math.Min(OH, OH_MinIndex)
                Dim Notes As String = ""
                Dim Panels2_m1 As ClsPanel_Collection = Pnl.Split_Panels_For_Range(Dir, ScaleFrom, ScaleTo, OH_Scale)
                ' The same across-wind split as the end band, using the 2 pair near the edge and
                ' the 3 pair toward the ridge.
                If Zone_2_Neg > 0 And (Pnl.Location = "Roof_-Y" Or Pnl.Location = "Roof_-X-Y") Then
                    For Each p1 As ClsPanel In Panels2_m1
                        Dim Panels2_m2 As ClsPanel_Collection = p1.Split_Panels_For_Range(Wind_Direction, 0.0, Zone_2_Neg, Building().WidthNorm_To_Ridge / 2.0)
                        For Each p2 As ClsPanel In Panels2_m2
                            Cp_Roof.Add_Par(Var, Notes & Desc, Loc, BOH, At_Scale_IfReq, OH, OH_AtScale_IfReq, ScaleFrom, ScaleTo, GCpf_2, GCpf_2_Neg, New ClsPanel_Collection From {p2})
                        Next
                    Next
                    For Each p1 As ClsPanel In Panels2_m1
                        Dim Panels2_m3 As ClsPanel_Collection = p1.Split_Panels_For_Range(Wind_Direction, Zone_2_Neg, Building().WidthNorm_To_Ridge / 2.0, Building().WidthNorm_To_Ridge / 2.0)
                        For Each p3 As ClsPanel In Panels2_m3
                            Cp_Roof.Add_Par(Var, Notes & Desc, Loc, BOH, At_Scale_IfReq, OH, OH_AtScale_IfReq, ScaleFrom, ScaleTo, GCpf_3, GCpf_3_Neg, New ClsPanel_Collection From {p3})
                        Next
                    Next
                Else
                    ' Unsplit panels get the 2 pair over the range BOH to OH.
                    Cp_Roof.Add_Par(Var, Desc, Loc, BOH, At_Scale_IfReq, OH, OH_AtScale_IfReq, ScaleFrom, ScaleTo, GCpf_2, GCpf_2_Neg, Panels2_m1)
                End If

            End If
            ' Far band: runs from OH, or from the panel start if that is later, to the panel end,
            ' and uses the 2T pair.
            If OH_MinIndex >= OH Then
                Dim ScaleFrom As Double = Math.Max(OH, OH_MinScale)
                Dim ScaleTo As Double = OH_MinIndex
                Dim Panels2_m1 As ClsPanel_Collection = Pnl.Split_Panels_For_Range(Dir, ScaleFrom, ScaleTo, OH_Scale)
                ' The row is labelled as running from OH to L.
                Cp_Roof.Add_Par(Var, Desc, Loc, OH, OH_AtScale_IfReq, L, "L", ScaleFrom, ScaleTo, GCpf_2T, GCpf_2T_Neg, Panels2_m1)
            End If
        Next

        Return Cp_Roof

    End Function

    ''' <summary>
    ''' Net pressure for one surface. Walls and roof use qh·(GCpf − GCpi). Parapets use qz·GCpn,
    ''' with qz taken at building height plus parapet height and no internal term. NegativeGCPi
    ''' flips the sign of GCpi. A GCPiOverride replaces the value, and NegativeGCPi flips its sign
    ''' too. Example: qh = 25 psf, GCpf = 0.56 and GCpi = 0.18 give 9.5 psf, or 18.5 psf with −GCpi.
    ''' </summary>
    Public Overridable Function P(ByVal GCp As Double, ByVal IsParapet As Boolean, ByVal NegativeGCPi As Boolean, Optional GCPiOverride As Object = Nothing) As Parameter

        ' qh is used for walls and roof, and qz at building height plus parapet height for
        ' parapets. Both are fetched on every call, although each call uses only one of them.
        Dim qh_OC As Parameter = MainMenuGlobal.ASCE.Standard.Qh(True)
        Dim qz_OC As Parameter = MainMenuGlobal.ASCE.Standard.Qz(False, MainMenuGlobal.ASCE.Standard.Building.Ht() + MainMenuGlobal.ASCE.Standard.Building.Parapet.Parapet_Ht, True, Html.Subscript("q", "p"))
        Dim GCPi_OC As Parameter = MainMenuGlobal.ASCE.Standard.GCpi(False, False)
        ' GCpi comes from the standard, and its Value is negated on the returned parameter for the
        ' negative case.
        If NegativeGCPi Then
            GCPi_OC.Value *= -1
        End If
        ' An override still follows NegativeGCPi: an override of 0.18 with NegativeGCPi gives
        ' −0.18, and an override of 0 gives 0 either way. The override arrives as Object and must
        ' convert to Double.
        If GCPiOverride IsNot Nothing Then
            GCPi_OC.Value = Convert.ToDouble(GCPiOverride) * If(NegativeGCPi, -1, 1)
        End If

        ' The symbol is a subscripted p for parapets and a plain p otherwise. The description
        ' string built below is what Generate_Output prints in its table notes.
        Dim Letter As String = If(IsParapet, Html.Subscript("p", "p"), "p")
        ' Both coefficient parameters carry the same value and differ only in symbol; IsParapet
        ' decides which one enters the result.
        Dim GCPf_OC As New Parameter(GCp, Html.Subscript("GC", "pf"), "External pressure Coefficient " & Ref.Ch28.Pt1.Figure.Brackets, PublicUnits.Unit.None.Places3)
        Dim GCpn_OC As New Parameter(GCp, Html.Subscript("GC", "pn"), "External pressure Coefficient " & Ref.Ch28.Pt1.Figure.Brackets, PublicUnits.Unit.None.Places3)
        If IsParapet Then
            ' Parapet pressure has no internal term, so NegativeGCPi and any override leave it
            ' unchanged. For example, qz = 30 psf and GCpn = 1.5 give 45 psf for both signs.
            Return New Parameter(qz_OC * GCpn_OC, Letter, $"{qz_OC}•({GCpn_OC})  {Ref.Ch28.Pt1.WallsRoofEqn.Brackets}", PublicUnits.Unit.WindPress.Psf_KPa)
        Else
            ' Because GCPi_OC was negated for the negative case, subtracting it yields qh·(GCpf +
            ' GCpi) there when GCpi is positive.
            Return New Parameter(qh_OC * (GCPf_OC - GCPi_OC), Letter, $"{qh_OC}•({GCPf_OC}-{GCPi_OC})  {Ref.Ch28.Pt1.ParapetEqn.Brackets}", PublicUnits.Unit.WindPress.Psf_KPa)
        End If

    End Function

    ''' <summary>
    ''' Adds the load-case figure for the direction: the transverse image for Transverse and the
    ''' other image for every other direction. The width is 600 when torsional cases are shown and
    ''' 350 otherwise.
    ''' </summary>
    Protected Overridable Sub GetImage(Wind_Direction As String, Output As ClsOutput_Collection)
        Select Case Wind_Direction

            Case "Transverse"
                If MainMenuGlobal.ASCE.Standard.Show_Torsional_Cases = True Then
                    Output.AddImage("A722_Fig28_3_1_LC1and3", 600)
                Else
                    Output.AddImage("A722_Fig28_3_1_LC1", 350)
                End If
            Case Else
                If MainMenuGlobal.ASCE.Standard.Show_Torsional_Cases = True Then
                    Output.AddImage("A722_Fig28_3_1_LC2and4", 600)
                Else
                    Output.AddImage("A722_Fig28_3_1_LC2", 350)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A parameter with no value, used only for its subscripted symbol and description in column
    ''' headers and notes.
    ''' </summary>
    Private Function GCPf() As Parameter
        Return New Parameter(Html.Subscript("GC", "pf"), "External Pressure coefficient from " & Ref.Ch28.Pt1.Ref)
    End Function

    ''' <summary>
    ''' Model3d receives one element collection per direction and is set up after each one. Output
    ''' collects the tables, zone notes, figures and, when enabled, a reaction summary.
    ''' </summary>
    Public Function Generate_Output(ByRef Model3d As ClsModel3D) As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        ' Must run before anything below: the tables, Get_Press and Special_Zone2_Neg all read the
        ' lists it fills.
        Calc_GCp()

        Dim Directions_Only As New List(Of String)
        Dim Parapet As ClsParapet = Building().Parapet

        ' Tables are written only for the first two directions, while all four directions generate
        ' model elements.
        With Directions_Only
            .Add("Transverse")
            .Add("Longitudinal")
            .Add("Transverse Torsional")
            .Add("Longitudinal Torsional")
        End With

        ' Like GCPf, this has no value and only supplies the internal-pressure symbol for headers
        ' and notes.
        Dim GCPi_OC As Parameter = New Parameter(Html.Subscript("GC", "pi"), "Internal Building Pressure")

        For Each Wind_Direction As String In Directions_Only

            If Wind_Direction = "Transverse" Or Wind_Direction = "Longitudinal" Then

                ' Transverse uses load case A and Longitudinal uses load case B. All five lists
                ' are chosen together so that the table columns stay aligned row by row.
                Dim LCSurf As List(Of Object) = If(Wind_Direction = "Transverse", LCA_Surf, LCB_Surf)
                Dim LCGCpf As List(Of Object) = If(Wind_Direction = "Transverse", LCA_GCpf, LCB_GCpf)
                Dim LCGCPi As List(Of Object) = If(Wind_Direction = "Transverse", LCA_GCPi, LCB_GCPi)
                Dim LCPPos As List(Of Object) = If(Wind_Direction = "Transverse", LCA_Ppos, LCB_Ppos)
                Dim LCPNeg As List(Of Object) = If(Wind_Direction = "Transverse", LCA_Pneg, LCB_Pneg)

                GetImage(Wind_Direction, Output)

                Dim td As New Reports.Add.ClsTableData(Me, 1, $"Wind Pressures {Wind_Direction.Brackets()}",
                                                       $"Wind Pressures per {Ref.Ch28.Pt1.Ref} {Wind_Direction.Brackets()}",
                                                       MainMenuGlobal.ASCE.Standard.LoadFac_String, False)
                With td
                    .Cols.AddCol("Building", "Surface", PublicUnits.Unit.String, 0, 1, LCSurf)
                    ' Columns are built from the parallel lists, so row i of every column
                    ' describes the same surface.
                    .Cols.AddOldColIEntry(GCPf, LCGCpf, PublicUnits.Unit.None.Places3, 2)
                    .Cols.AddOldColIEntry(GCPi_OC, LCGCPi, PublicUnits.Unit.None.Places3, 2, "±")
                    .Cols.AddCol("p", $"+{GCPi_OC}", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, LCPPos)
                    .Cols.AddCol("p", $"-{GCPi_OC}", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, LCPNeg)

                    ' These zero-coefficient pressures are computed only for their description
                    ' strings, which show the formula for walls/roof and for parapets in the
                    ' notes.
                    Dim P_Neg_Zone1 As Parameter = P(0.0, False, True)
                    Dim P_Neg_Parapet As Parameter = P(0.0, True, True)

                    .Notes.AddLine("Notes:")
                    .Notes.AddLine($"p    = [Walls and Roof] {P_Neg_Zone1.Description}")
                    .Notes.AddLine($"       [Parapet]        {P_Neg_Parapet.Description}")
                    .Notes.Add({GCPi_OC, GCPf})

                    ' The overhang legend is added only when the building has an overhang or
                    ' soffit, since only then do _OH_ rows exist.
                    If Building().Overhangs.Is_Overhang_Or_Soffit Then
                        .Notes.AddLine("")
                        .Notes.AddLine("OH = Overhang, End = End of Building, Side = Side of Building, Bottom = Bottom of Overhang")
                        .Notes.AddLine("Per Section 28.3.3 the pressure on 'Bottom' is combined with Pressure on Top of Overhang")
                    End If

                    ' When torsional cases are hidden, the notes state the conditions under which
                    ' the 'T' cases may be skipped.
                    If MainMenuGlobal.ASCE.Standard.Show_Torsional_Cases = False Then
                        .Notes.AddLine(" ")
                        .Notes.AddLine("Torsional load cases with 'T' need not be considered if Either of following are met:")
                        .Notes.AddLine("*  One Story buildings with h <= 30 ft [9.1 m] ")
                        .Notes.AddLine("*  2 stories or less framed with light frame construction and Flexible Diaphragm")
                    End If

                End With
                Output.Add(td.Output)

                Dim Out As New ClsOutput_Collection
                ' Special_Zone2_Neg is called here only for its explanatory output. Its returned
                ' length is discarded and computed again per panel later.
                Special_Zone2_Neg(Wind_Direction, Out)
                Out.AddBlank()
                Output.Add(Out)

                ' Each surface row is also published to the standard's CheckOut store under keys
                ' such as MWFRS|Transverse|Wall|2E|GCPf. Publishing is skipped when CheckOut is
                ' Nothing.
                For i As Integer = 0 To LCSurf.Count - 1
                    If MainMenuGlobal.ASCE.Standard.CheckOut IsNot Nothing Then
                        MainMenuGlobal.ASCE.Standard.CheckOut.Add("MWFRS|" + Wind_Direction + "|Wall|" + LCSurf(i) + "|GCPf", LCGCpf(i))
                        MainMenuGlobal.ASCE.Standard.CheckOut.Add("MWFRS|" + Wind_Direction + "|Wall|" + LCSurf(i) + "|GCPi", LCGCPi(i))
                        MainMenuGlobal.ASCE.Standard.CheckOut.Add("MWFRS|" + Wind_Direction + "|Wall|" + LCSurf(i) + "|P|-GCPi", LCPNeg(i))
                        MainMenuGlobal.ASCE.Standard.CheckOut.Add("MWFRS|" + Wind_Direction + "|Wall|" + LCSurf(i) + "|P|+GCPi", LCPPos(i))
                    End If
                Next
            End If

            ' Panels whose MWFRSComponent is "Overhang Bottom" are excluded. Bottom and soffit
            ' rows are instead added from overhang-top panels inside Cp_Roof_ParRidge.
            Dim Pnls As ClsPanel_Collection = New ClsPanel_Collection(MainMenuGlobal.ASCE.Standard.Building.Panels.Where(Function(x) x.MWFRSComponent.NotIn({"Overhang Bottom"})))
            Dim WE As New ClsWindElementCollection
            Dim Panels_Windward_Roof As New ClsPanel_Collection
            Dim Panels_Leeward_Roof As New ClsPanel_Collection
            Dim Panels_Side_Roof As New ClsPanel_Collection
            Dim Panels_Windward_Wall1 As New ClsPanel_Collection
            Dim Panels_Leeward_Wall As New ClsPanel_Collection
            Dim Panels_Side_Walls As New ClsPanel_Collection
            Select Case Wind_Direction
                Case "Transverse", "Transverse Torsional"
                    Pnls.Find_Panels("Wall_-Y")
                    Pnls.Find_Panels("Wall_+Y")
                    Pnls.Find_Panels("Wall_+X").Add(Pnls.Find_Panels("Wall_-X"))
                    ' Parapet panels are grouped by face: windward is -Y for transverse and -X for
                    ' longitudinal, leeward is the opposite face, and both remaining faces are
                    ' side parapets.
                    If Parapet.IsParapet Then
                        Panels_Windward_Wall1.Add(Pnls.Find_Panels("Parapet_-Y"))
                        Panels_Leeward_Wall.Add(Pnls.Find_Panels("Parapet_+Y"))
                        Panels_Side_Walls.Add(Pnls.Find_Panels("Parapet_-X"))
                        Panels_Side_Walls.Add(Pnls.Find_Panels("Parapet_+X"))
                    End If
                Case "Longitudinal", "Longitudinal Torsional"
                    Pnls.Find_Panels("Wall_+Y")
                    Pnls.Find_Panels("Wall_-Y")
                    Pnls.Find_Panels("Wall_+X").Add(Pnls.Find_Panels("Wall_-X"))
                    If Parapet.IsParapet Then
                        Panels_Windward_Wall1.Add(Pnls.Find_Panels("Parapet_-X"))
                        Panels_Leeward_Wall.Add(Pnls.Find_Panels("Parapet_+X"))
                        Panels_Side_Walls.Add(Pnls.Find_Panels("Parapet_-Y"))
                        Panels_Side_Walls.Add(Pnls.Find_Panels("Parapet_+Y"))
                    End If
            End Select

            ' The zone collection for this direction turns itself into wind elements in WE, with
            ' the standard's two MinimumPressure values passed in.
            Cp_Roof_ParRidge(Wind_Direction, Pnls).Create_Elements_Ch28Pt1(Wind_Direction, WE, MainMenuGlobal.ASCE.Standard.MinimumPressure(True), MainMenuGlobal.ASCE.Standard.MinimumPressure(False))

            If Parapet.IsParapet Then

                ' Parapet elements use qp times the parapet's GCpn, with the same value for both
                ' signs, while side parapets get zero. For example, qp = 30 psf and GCpn = 1.5
                ' give 45 psf.
                Dim qp_oc As Parameter = MainMenuGlobal.ASCE.Standard.Qp(True)
                Dim GCpn_WW As Double = Parapet.A710_Ch27Pt1_GCpn_WW
                Dim GCpn_LW As Double = Parapet.A710_Ch27Pt1_GCpn_LW
                Dim PWindwardParapet As Double = qp_oc * GCpn_WW
                Dim PLeewardParapet As Double = qp_oc * GCpn_LW

                Panels_Windward_Wall1.Create_Elements("Windward Parapet", PWindwardParapet, PWindwardParapet, MainMenuGlobal.ASCE.Standard.MinimumPressure(False), Wind_Direction, WE, False)
                Panels_Side_Walls.Create_Elements("Side Parapet", 0.0, 0.0, MainMenuGlobal.ASCE.Standard.MinimumPressure(False), Wind_Direction, WE, False)
                Panels_Leeward_Wall.Create_Elements("Leeward Parapet", PLeewardParapet, PLeewardParapet, MainMenuGlobal.ASCE.Standard.MinimumPressure(False), Wind_Direction, WE, False)
            End If

            ' Editions other than ASCE 7-05 and 7-10 also get a transverse frame calculation,
            ' added once during the Longitudinal pass.
            Dim Standard_Name As String = MainMenuGlobal.ASCE.StandardName
            Select Case Standard_Name
                Case "ASCE 7-05", "ASCE 7-10"
                Case Else
                    If Wind_Direction = "Longitudinal" Then
                        Output.Add(MainMenuGlobal.ASCE.Standard.CalcTransverseFrame(Wind_Direction))
                    End If
            End Select

            ' Elements are added to the model before it is set up for this direction.
            Model3d.WindElems.Add(WE)
            Model3d.Setup_3DModel(2, Wind_Direction, Output, MainMenuGlobal.ASCE.Standard.MWFRSType)

        Next

        If MainMenuGlobal.ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then
            Model3d.ReactionSummary(Output)
        End If

        Return Output

    End Function

    ''' <summary>
    ''' Returns the stored pressure for a surface name, matched case-insensitively. Transverse
    ''' directions read load case A and longitudinal ones read load case B. The loop has no early
    ''' exit, so the last matching row wins, and no match or any other direction gives 0. Any GCPi
    ''' text other than "+GCPi" selects the negative-GCpi pressure.
    ''' </summary>
    Private Function Get_Press(ByVal Surface As String, ByVal Wind_Direction As String, ByVal GCPi As String) As Double

        Get_Press = 0.0

        Select Case Wind_Direction
            Case "Transverse", "Transverse Torsional"
                For i As Integer = 0 To LCA_Surf.Count - 1
                    If LCA_Surf(i).tolower = Surface.ToLower Then
                        Get_Press = If(GCPi = "+GCPi", LCA_Ppos(i), LCA_Pneg(i))
                    End If
                Next
            Case "Longitudinal", "Longitudinal Torsional"
                For i As Integer = 0 To LCB_Surf.Count - 1
                    If LCB_Surf(i).tolower = Surface.ToLower Then
                        Get_Press = If(GCPi = "+GCPi", LCB_Ppos(i), LCB_Pneg(i))
                    End If
                Next
        End Select

    End Function

    ''' <summary>
    ''' Looks up an overhang by location key in the current building's overhang collection.
    ''' </summary>
    Private ReadOnly Property OH_Find(ByVal OHType As String) As ClsOverhang
        Get
            Return Building().Overhangs.Location1(OHType)
        End Get
    End Property

    ''' <summary>
    ''' Returns the distance from the roof edge over which zones 2/2E apply, or 0 when that rule
    ''' does not apply. Whatever the direction, it reads zones "2" and "2E" from load case A with
    ''' exact, case-sensitive names. A missing zone stays at 0, which fails the negativity test.
    ''' Output, when given, receives the explanation; the returned length is the same either way.
    ''' </summary>
    Private Function Special_Zone2_Neg(ByVal Wind_Direction As String, Optional Output As ClsOutput_Collection = Nothing) As Double

        Dim GCpf_2 As Double
        Dim GCpf_2E As Double

        For i As Integer = 0 To LCA_Surf.Count - 1
            Select Case LCA_Surf(i)
                Case "2"
                    GCpf_2 = LCA_GCpf(i)
                Case "2E"
                    GCpf_2E = LCA_GCpf(i)
            End Select
        Next

        ' The special length applies only when both coefficients are strictly negative.
        If GCpf_2 < 0 And GCpf_2E < 0 Then

            Dim L21 As Double = Building().L_WidthParToWind(Wind_Direction) * 0.5
            Dim L22 As Double = Building().EHt() * 2.5

            Select Case Wind_Direction
                Case "Transverse", "Transverse Torsional"
                    Dim L1a As String = Html.Subscript("L", "1a")
                    Dim L1b As String = Html.Subscript("L", "1b")
                    Dim L2 As String = Html.Subscript("L", "2")
                    ' The length is the lesser of half the length parallel to the wind and 2.5
                    ' times EHt. For example, 60 ft and 20 ft give 30 and 50, so the length is 30
                    ' ft.
                    Special_Zone2_Neg = Math.Min(L21, L22)
                    Output?.AddLine($"Since {GCPf()} for Zone 2 and 2E are both negative, follow note in " & Ref.Ch28.Pt1.Ref & ":")
                    Output?.Add("L", "Length Parallel to Wind", Building().L_WidthParToWind(Wind_Direction), "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                    Output?.Add(L1a, "0.5•L", L21, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                    Output?.Add(L1b, "2.5•EHt", L22, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                    Output?.Add(L2, $"Lessor of {L1a} or {L1b}", Special_Zone2_Neg, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                    If Output IsNot Nothing Then
                        Output.AddLine("Zone 2/2E to extend a distance 'L2' from Roof Edge and the remainder to Ridge is Zone 3/3E")
                    End If
                Case "Longitudinal", "Longitudinal Torsional"
                    ' Longitudinal directions return 0 and only write an explanatory note, so no
                    ' across-wind split happens for them.
                    Special_Zone2_Neg = 0
                    Output?.AddBlank()
                    Output?.AddLine("Since GCPf for Zone 2 and 2E are both negative, then the Note in " & Ref.Ch28.Pt1.Ref & " is applicable;")
                    Output?.AddLine("however, it is unclear how it would be applied in the longitudinal case.  Valretro has reviewed")
                    Output?.AddLine("the code and in ASCE 7 Zones 2/2E were configured differently, and the note was logical in ")
                    Output?.AddLine("the layout of these zones.  Valretro believes the note is no longer applicable to the longitudinal")
                    Output?.AddLine("case in ASCE 7, and so it has not been applied.")
            End Select
        Else
            ' Returns 0 when either zone coefficient is zero or positive, and in that case nothing
            ' is written to Output.
            Return 0.0
        End If

    End Function
#End Region

End Class
