' Computes simplified wall and roof wind pressures for two wind directions from tabulated Ps30
' values, and turns them into report tables and 3D wind elements. The constructor loads a data set
' whose tables hold Ps30 values by wind-speed row and slope column, and it keeps an ascending list
' of the tabulated wind speeds. Generate_Output drives the work. For each direction it first runs
' Calc_Ps30, which fills Zone and the LC lists, and only then builds the pressure table and calls
' Cp_Roof_ParRidge. Cp_Roof_ParRidge in turn uses Determine_Roof_Cp_ParRidge, which reads those
' lists back through Get_Press. Building geometry, code edition, wind speed, height and exposure
' all come from the shared ASCE.Standard object, so the results follow whatever it holds when
' Generate_Output runs.
Imports System.Windows
Imports System.Windows.Media
Imports MathNet.Numerics.Statistics
Imports ZalsaDex

''' <summary>
''' Holds per-direction pressure lists between Calc_Ps30 and element generation. The LCA lists
''' belong to the Transverse direction and the LCB lists to Longitudinal, and each is indexed in the
''' same order as Zone.
''' </summary>
<Serializable> Public Class ClsMWFRSCh28Pt2
    ''' <summary>
    ''' Holds one table per zone. Rows are addressed by positions in WindSpeedList and columns by
    ''' the slope column indices chosen in Calc_Ps30.
    ''' </summary>
    Public Property XMLData As DataSet
    ''' <summary>
    ''' Set True by Calc_Ps30 when the roof slope is above 45 degrees. Generate_Output checks it
    ''' after the Transverse call and returns at once.
    ''' </summary>
    Private Property SimpError As Boolean
    ''' <summary>
    ''' Zone names A through H plus EOH and GOH. Get_Press finds a pressure by the position of its
    ''' zone name here, so position i of every Ps list must belong to Zone(i).
    ''' </summary>
    Private Property Zone As New List(Of String)
    ''' <summary>
    ''' Load Case 1 and 2 Ps30 values for Transverse. The Load Case 2 list holds only zeros unless
    ''' the roof slope is at least 25 degrees.
    ''' </summary>
    Public Property LCA1_Ps30 As New List(Of Double)
    Public Property LCA2_Ps30 As New List(Of Double)
    ''' <summary>
    ''' Longitudinal counterparts. These are always computed with slope 0, so the LCB2 lists hold
    ''' zeros.
    ''' </summary>
    Private Property LCB1_Ps30 As New List(Of Double)
    Private Property LCB2_Ps30 As New List(Of Double)

    'these will be different from the base values because they have been multipled by Lambda_AdjFactor()
    Private Property LCA1_Ps As New List(Of Double)
    Public Property LCA2_Ps As New List(Of Double)
    Private Property LCB1_Ps As New List(Of Double)
    Private Property LCB2_Ps As New List(Of Double)


    'these are the explicit values on the tables in the Exhibits
    Private Property WindSpeedList As List(Of Double)


    ''' <summary>
    ''' Loads the data set and keeps the wind speeds in ascending order, which the bracket search in
    ''' Calc_Ps30 relies on. At least two speeds are needed, because the out-of-range cases there
    ''' read two neighbouring entries.
    ''' </summary>
    Public Sub New(XMLFileName As String, _WindSpeedList As List(Of Double))
        XMLData = XMLResources.GetDataSet(XMLFileName)
        ' The caller's list object is sorted and then stored itself rather than copied, so later
        ' changes made by the caller are seen here.
        List_Sort_Ascending(_WindSpeedList)
        WindSpeedList = _WindSpeedList
    End Sub

    Private Sub Calc_Ps30(Wind_Direction As String, Slope_Deg As Double)
        ' qf is the load factor LF, which enters every Ps value.
        Dim qf = ASCE.Standard.LF

        Dim Windx, WindU, Slopell, Slopeul As Double
        Dim qh As Parameter
        Dim jWind_l, jSlope_l As Integer
        Dim jWind_u, jSlope_u As Integer
        Dim Ps30_Slopell As New List(Of Double)
        Dim Ps30_Slopeul As New List(Of Double)
        Dim Ps30 As New List(Of Double)
        Dim Ps30_OH As New List(Of Double)
        Dim Ps30_Zone As New List(Of Double)
        Dim Ps30_ZoneOH As New List(Of Double)
        Dim Ps_Zone As New List(Of Double)
        Dim Ps_ZoneOH As New List(Of Double)

        ' Reset on each call so that a slope failure from an earlier call does not carry over to a
        ' later direction.
        SimpError = False

        ' Picks the two tabulated speeds around V. Example: with speeds 85, 90 and 100 and V = 95,
        ' the loop stops at i = 1, giving rows 1 and 2 with bounds 90 and 100. Below the first
        ' speed or above the last one, the end pair is used, so the wind interpolation further
        ' down extrapolates from that pair.
        Select Case ASCE.Standard.V
            Case Is < WindSpeedList(0)
                jWind_l = 0
                Windx = WindSpeedList(0)
                jWind_u = 1
                WindU = WindSpeedList(1)
            Case Is > WindSpeedList(WindSpeedList.Count - 1)
                Dim iLast = WindSpeedList.Count - 1
                jWind_l = iLast - 1
                Windx = WindSpeedList(iLast - 1)
                jWind_u = iLast
                WindU = WindSpeedList(iLast)
            Case Else
                For i = 0 To WindSpeedList.Count - 2
                    ' When V equals a tabulated speed, the first matching pair is taken. For
                    ' example, V = 90 with speeds 85, 90 and 100 gives rows 0 and 1, with 90 as
                    ' the upper bound.
                    If ASCE.Standard.V.IsGreaterThanOrEqual(WindSpeedList(i)) And ASCE.Standard.V.IsLessThanOrEqual(WindSpeedList(i + 1)) Then
                        jWind_l = i
                        Windx = WindSpeedList(i)
                        jWind_u = i + 1
                        WindU = WindSpeedList(i + 1)
                        Exit For
                    End If
                Next
        End Select

        ' Maps the slope to bounding slope values and Load Case 1 column indices. Example: 12
        ' degrees gives bounds 10 and 15 with columns 1 and 2. At 5 degrees and below, both
        ' indices point to column 0, so both ends of the slope interpolation read the same column.
        Select Case Slope_Deg
            Case Is <= 5
                Slopell = 0
                jSlope_l = 0
                Slopeul = 5
                jSlope_u = 0
            Case Is <= 10
                Slopell = 5
                jSlope_l = 0
                Slopeul = 10
                jSlope_u = 1
            Case Is <= 15
                Slopell = 10
                jSlope_l = 1
                Slopeul = 15
                jSlope_u = 2
            Case Is <= 20
                Slopell = 15
                jSlope_l = 2
                Slopeul = 20
                jSlope_u = 3
            Case Is <= 25
                Slopell = 20
                jSlope_l = 3
                Slopeul = 25
                jSlope_u = 4
            Case Is <= 30
                Slopell = 25
                jSlope_l = 4
                Slopeul = 30
                jSlope_u = 6
            ' Between 30 and 45 degrees both indices are column 6, so both interpolation ends read
            ' that column whatever the slope is.
            Case Is <= 45
                Slopell = 30
                jSlope_l = 6
                Slopeul = 45
                jSlope_u = 6
            Case Else
                ' The message is shown and the method stops here. SimpError is the only record of
                ' the failure.
                SimpError = True
                ValretroBox.Show($"Theta(roof slope = {PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(Slope_Deg)} degrees) Is outside Of the range(0= <Theta<=45) for a Simplified Analysis per {Ref.Ch28.Pt2.Ref} in {Ref.Standard}.  The Analysis will not be able to complete the calculations until Theta is decreased(<= 45 degrees).", "Slope is Outside of Range")
                ' The assignments at the end of the method are skipped, so the LC lists keep their
                ' contents from any earlier call.
                Exit Sub
        End Select

        'Interpolate ps30 for interpolation values of Wind. This initial ps30 will be used when computing reactions.
        For i = 0 To XMLData.Tables.Count - 1
            Ps30_Slopell.Add(Interpolate_LinLin(Slopell, Slope_Deg, Slopeul,
                                                Convert.ToDouble(XMLData.Tables(i).Rows(jWind_l)(jSlope_l)), Convert.ToDouble(XMLData.Tables(i).Rows(jWind_l)(jSlope_u)), True))
        Next
        For i = 0 To XMLData.Tables.Count - 1
            Ps30_Slopeul.Add(Interpolate_LinLin(Slopell, Slope_Deg, Slopeul,
                                                Convert.ToDouble(XMLData.Tables(i).Rows(jWind_u)(jSlope_l)), Convert.ToDouble(XMLData.Tables(i).Rows(jWind_u)(jSlope_u)), True))
        Next
        'interpolate for Wind
        For i = 0 To XMLData.Tables.Count - 1
            Ps30.Add(Interpolate_LinLin(Windx, ASCE.Standard.V, WindU,
                                        Ps30_Slopell(i), Ps30_Slopeul(i), True))
        Next

        ' Kzt at the building height. Here qh holds the Kzt factor and qf the LF factor of the Ps
        ' formula printed in the report notes.
        qh = ASCE.Standard.Kzt(ASCE.Standard.Ht)
        ' Lambda_AdjFactor returns 0 for heights above 160 or for an exposure other than B, C or
        ' D. In those cases every Ps becomes zero while Ps30 stays filled.
        Dim L_AdjF As Double = Lambda_AdjFactor()
        Ps30_Zone.Clear()
        Ps30_ZoneOH.Clear()
        Ps_Zone.Clear()
        Ps_ZoneOH.Clear()
        Zone.Clear()
        ' This zone order must match the table order, because Get_Press and the report both pair
        ' Zone(i) with list entry i.
        Zone.AddRange({"A", "B", "C", "D", "E", "F", "G", "H", "EOH", "GOH"})
        For i = 0 To XMLData.Tables.Count - 1
            Ps30_Zone.Add(Ps30(i))
            Select Case ASCE.Standard.CodeNameLong
                Case "ASCE 7-05"
                    Ps_Zone.Add(Ps30(i) * L_AdjF * ASCE.Standard.Calc_I * qh * qf)
                Case Else
                    Ps_Zone.Add(Ps30(i) * L_AdjF * qh * qf)
            End Select
        Next


        'Additional values if Slope is between 25 and 45
        If Slope_Deg <= 25 Then
            'we have already computed Cp(p) when Slope <= 25
            Slopell = 0
            ' Load Case 2 reads a second set of columns: column 5 at 25 degrees and column 7 at 30
            ' and 45 degrees. For slopes below 25 these indices are set but not read, since the
            ' overhang list is then filled with zeros; they are read only when the slope is
            ' exactly 25.
            jSlope_l = 0
            Slopeul = 25
            jSlope_u = 5
        ElseIf Slope_Deg > 25 And Slope_Deg <= 30 Then
            Slopell = 25
            jSlope_l = 5
            Slopeul = 30
            jSlope_u = 7
        ElseIf Slope_Deg > 30 And Slope_Deg <= 45 Then
            ' From 30 to 45 degrees both indices are column 7, so both ends of the Load Case 2
            ' interpolation read that column.
            Slopell = 30
            jSlope_l = 7
            Slopeul = 45
            jSlope_u = 7
        End If

        Ps30_Slopell.Clear()
        Ps30_Slopeul.Clear()
        Ps30_OH.Clear()
        ' A slope of exactly 25 uses columns 0 and 5 with bounds 0 and 25, so the interpolation is
        ' evaluated at its upper bound, the column 5 value.
        If Slope_Deg >= 25 Then
            For i = 0 To XMLData.Tables.Count - 1
                'interpolate for Slope for Wind = L
                Ps30_Slopell.Add(Interpolate_LinLin(Slopell, Slope_Deg, Slopeul,
                                                    Convert.ToDouble(XMLData.Tables(i).Rows(jWind_l)(jSlope_l)), Convert.ToDouble(XMLData.Tables(i).Rows(jWind_l)(jSlope_u)), True))
            Next
            For i = 0 To XMLData.Tables.Count - 1
                'interpolate for Slope for Wind = U
                Ps30_Slopeul.Add(Interpolate_LinLin(Slopell, Slope_Deg, Slopeul,
                                                    Convert.ToDouble(XMLData.Tables(i).Rows(jWind_u)(jSlope_l)), Convert.ToDouble(XMLData.Tables(i).Rows(jWind_u)(jSlope_u)), True))
            Next
            'Interpolate for Wind value for Roof Slope
            For i = 0 To XMLData.Tables.Count - 1
                Ps30_OH.Add(Interpolate_LinLin(Windx, ASCE.Standard.V, WindU,
                                               Ps30_Slopell(i), Ps30_Slopeul(i), True))
            Next
        Else
            ' Below 25 degrees Load Case 2 is a list of zeros with the same length as Load Case 1.
            ' Generate_Output detects this through MaximumAbsolute and leaves the Load Case 2
            ' columns and exports out.
            For i = 0 To XMLData.Tables.Count - 1
                Ps30_OH.Add(0)
            Next
        End If


        ' Applies the same scaling as Load Case 1, so Ps is zero wherever the Load Case 2 Ps30 is
        ' zero.
        For i = 0 To XMLData.Tables.Count - 1
            Ps30_ZoneOH.Add(Ps30_OH(i))
            Select Case ASCE.Standard.CodeNameLong
                Case "ASCE 7-05"
                    Ps_ZoneOH.Add(Ps30_OH(i) * L_AdjF * qh * qf * ASCE.Standard.Calc_I)
                Case Else
                    Ps_ZoneOH.Add(Ps30_OH(i) * L_AdjF * qh * qf)
            End Select
        Next

        ' The property lists are replaced by these new list objects rather than cleared and
        ' refilled, so a reference taken before this call keeps the old values. A direction string
        ' other than the two handled here stores nothing.
        Select Case Wind_Direction
            Case "Transverse"
                LCA1_Ps30 = Ps30_Zone
                LCA1_Ps = Ps_Zone
                LCA2_Ps30 = Ps30_ZoneOH
                LCA2_Ps = Ps_ZoneOH
            Case "Longitudinal"
                LCB1_Ps30 = Ps30_Zone
                LCB1_Ps = Ps_Zone
                LCB2_Ps30 = Ps30_ZoneOH
                LCB2_Ps = Ps_ZoneOH

        End Select


    End Sub

    ''' <summary>
    ''' Returns the height and exposure adjustment factor from fixed point tables, using
    ''' ASCE.Standard.Ht as the height; the local named qh holds that height. One table set covers
    ''' heights up to 60 and another covers heights above 60 up to 160, where Exposure C is simply
    ''' 1. Above 160, or for an exposure other than B, C or D, the result stays at 0.
    ''' </summary>
    Public Function Lambda_AdjFactor() As Double
        Dim qh = ASCE.Standard.Ht
        Dim L_AdjF As Double

        ' Both limits are inclusive: a height of exactly 60 uses the first table set, and exactly
        ' 160 uses the second. In every table the points at 0 and 15 carry the same factor.
        If qh <= 60 Then
            Select Case ASCE.Standard.Exposure
                Case "B"
                    L_AdjF = InterpolateLinLin(qh, {(0, 1), (15, 1), (20, 1), (25, 1), (30, 1), (35, 1.05), (40, 1.09), (45, 1.12), (50, 1.16), (55, 1.19), (60, 1.22)})
                Case "C"
                    L_AdjF = InterpolateLinLin(qh, {(0, 1.21), (15, 1.21), (20, 1.29), (25, 1.35), (30, 1.4), (35, 1.45), (40, 1.49), (45, 1.53), (50, 1.56), (55, 1.59), (60, 1.62)})
                Case "D"
                    L_AdjF = InterpolateLinLin(qh, {(0, 1.47), (15, 1.47), (20, 1.55), (25, 1.61), (30, 1.66), (35, 1.7), (40, 1.74), (45, 1.78), (50, 1.81), (55, 1.84), (60, 1.87)})
            End Select
        ElseIf qh <= 160 Then
            Select Case ASCE.Standard.Exposure
                Case "B"
                    L_AdjF = InterpolateLinLin(qh, {(0, 0.677), (15, 0.677), (20, 0.692), (30, 0.713), (40, 0.729), (50, 0.741), (60, 0.751), (70, 0.76), (80, 0.768), (90, 0.775),
                                               (100, 0.781), (110, 0.786), (120, 0.792), (130, 0.796), (140, 0.801), (150, 0.805), (160, 0.809)})
                Case "C"
                    L_AdjF = 1
                Case "D"
                    L_AdjF = InterpolateLinLin(qh, {(0, 1.214), (15, 1.214), (20, 1.201), (30, 1.183), (40, 1.171), (50, 1.161), (60, 1.154), (70, 1.147), (80, 1.141), (90, 1.137),
                                               (100, 1.132), (110, 1.128), (120, 1.125), (130, 1.121), (140, 1.118), (150, 1.116), (160, 1.113)})
            End Select
        Else
            L_AdjF = 0
        End If

        Return L_AdjF
    End Function

    ''' <summary>
    ''' Finds the position of the zone name in Zone and reads the same position of the Load Case 1
    ''' or Load Case 2 Ps list for the direction. Any LC value other than 2 reads Load Case 1. An
    ''' empty Load Case 2 list, or a zone name not found in Zone, gives 0.0. It reads whatever
    ''' Calc_Ps30 stored last, so Calc_Ps30 must already have run for that direction.
    ''' </summary>
    Private Function Get_Press(Wind_Direction As String, _Zone As String, LC As Integer) As Double
        Dim Press_List As New List(Of Double)
        Dim Press_List2 As New List(Of Double)

        Select Case Wind_Direction
            Case "Transverse"
                Press_List = LCA1_Ps       'LC1
                Press_List2 = LCA2_Ps         'LC2
            Case "Longitudinal"
                Press_List = LCB1_Ps       'LC1
                Press_List2 = LCB2_Ps         'LC2
        End Select
        For i = 0 To Zone.Count - 1
            If Zone(i) = _Zone Then
                If LC = 2 Then
                    Return If(Press_List2.Count > 0, Press_List2(i), 0.0)
                Else
                    Return Press_List(i)
                End If
            End If
        Next
        Return 0.0
    End Function

    ''' <summary>
    ''' Runs Transverse first and then Longitudinal. For each direction it computes pressures, adds
    ''' a report table, builds wind elements into Model3D and sets up the 3D model, and exports
    ''' lists to CheckOut when one is present. A slope error on the Transverse pass returns the
    ''' output collected so far, before any element is created.
    ''' </summary>
    Public Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim Output = New ClsOutput_Collection

        ' A wind speed above the last tabulated value only adds a warning here. Calc_Ps30 still
        ' extrapolates from the last two rows.
        If ASCE.Standard.V > WindSpeedList.Last Then
            Output.AddLine($"Warning! The Wind speed specified is greater than the largest value provided in the ASCE 7 tables ({PublicUnits.Unit.Velocity.Mph_mPers.SendStrToForm(WindSpeedList.Last, True)}) and so the pressures are extrapolated from those provided.", Colors.Red, HorizontalAlignment.Left)
            Output.AddBlank()
        End If

        Dim Wind_Directions As New List(Of String) From {"Transverse", "Longitudinal"}
        For Each Wind_Direction In Wind_Directions
            ' Overhang Bottom panels are left out of the element generation for both directions.
            Dim Building_Panels = ASCE.Standard.Building.Panels.[NotIn]({"Overhang Bottom"})
            Dim WindElems As New ClsWindElementCollection

            Select Case Wind_Direction
                Case "Transverse"
                    ' This call uses the building roof slope, so only this pass can set SimpError.
                    Calc_Ps30(Wind_Direction, Building.Slope_Deg)
                    If SimpError Then Return Output

                    ' Zone labels the table rows, so it must already have been refilled by the
                    ' Calc_Ps30 call just above.
                    Dim t = New Reports.Add.ClsTableData(Me, , $"Wind Pressures {Brackets(Wind_Direction)}", $"Wind Pressures {Brackets(Wind_Direction)} (Case A)", ASCE.Standard.LoadFac_String)
                    t.Cols.AddStrings(Zone, "Zone")
                    t.Cols.AddDouble("Load Case 1", "Ps30", PublicUnits.Unit.WindPress.Psf_KPa, LCA1_Ps30)
                    t.Cols.AddDouble("Load Case 1", "Ps", PublicUnits.Unit.WindPress.Psf_KPa, LCA1_Ps)
                    ' The Load Case 2 columns and the matching note appear only if some Load Case
                    ' 2 Ps is nonzero. Calc_Ps30 produces that only for slopes of 25 degrees and
                    ' above with a nonzero Lambda factor.
                    If LCA2_Ps.MaximumAbsolute.IsNotZero Then
                        t.Cols.AddDouble("Load Case 2", "Ps30", PublicUnits.Unit.WindPress.Psf_KPa, LCA2_Ps30)
                        t.Cols.AddDouble("Load Case 2", "Ps", PublicUnits.Unit.WindPress.Psf_KPa, LCA2_Ps)
                    End If
                    Select Case ASCE.Standard.CodeNameLong
                        Case "ASCE 7-05"
                            t.Notes.AddLine($"Ps   = Combination of Windward and Leeward Pressures:  Lambda*Kzt*I*Ps30*LF {Ref.Ch28.TransverseFrames.Equation.Brackets}")
                        Case Else
                            t.Notes.AddLine($"Ps   = Combination of Windward and Leeward Pressures:  Lambda*Kzt*Ps30*LF {Ref.Ch28.TransverseFrames.Equation.Brackets}")
                    End Select
                    t.Notes.AddLine($"Ps30 = Simplified Pressure for Exp B @ h = 30 ft [9.1 m] from {Ref.Ch28.Pt2.Ref}")
                    t.Notes.AddLine("EOH and GOH are Overhang pressures on windward side,")
                    t.Notes.AddLine("  all other overhang pressures normal zone pressure")
                    If LCA2_Ps.MaximumAbsolute.IsNotZero Then
                        t.Notes.AddLine("Load Case 1 And Load Case 2 must be checked for 25 Deg < Roof Slope <= 45 Deg")
                    Else
                        t.Notes.AddLine("Only Load Case 1 need be considered since Roof Slope < 25 Deg ")
                    End If

                    Output.Add(t.Output)
                Case "Longitudinal"
                    ' Longitudinal pressures are taken with slope 0, so this pass never stops at
                    ' the slope check and its Load Case 2 is always zero.
                    Calc_Ps30(Wind_Direction, 0)

                    Dim t = New Reports.Add.ClsTableData(Me, , $"Wind Pressures {Brackets(Wind_Direction)}", $"Wind Pressures {Brackets(Wind_Direction)} (Case B) w/ Roof Slope = 0 Deg", ASCE.Standard.LoadFac_String)
                    t.Cols.AddStrings(Zone, "Zone")
                    t.Cols.AddDouble("Load Case 1", "Ps30", PublicUnits.Unit.WindPress.Psf_KPa, LCB1_Ps30)
                    t.Cols.AddDouble("Load Case 1", "Ps", PublicUnits.Unit.WindPress.Psf_KPa, LCB1_Ps)
                    If LCB2_Ps.MaximumAbsolute.IsNotZero Then
                        t.Cols.AddDouble("Load Case 2", "Ps30", PublicUnits.Unit.WindPress.Psf_KPa, LCB2_Ps30)
                        t.Cols.AddDouble("Load Case 2", "Ps", PublicUnits.Unit.WindPress.Psf_KPa, LCB2_Ps)
                    End If
                    Select Case ASCE.Standard.CodeNameLong
                        Case "ASCE 7-05"
                            t.Notes.AddLine($"Ps   = Combination of Windward and Leeward Pressures:  Lambda*Kzt*I*Ps30*LF {Ref.Ch28.TransverseFrames.Equation.Brackets}")
                        Case Else
                            t.Notes.AddLine($"Ps   = Combination of Windward and Leeward Pressures:  Lambda*Kzt*Ps30*LF {Ref.Ch28.TransverseFrames.Equation.Brackets}")
                    End Select
                    t.Notes.AddLine($"Ps30 = Simplified Pressure for Exp B @ h = 30 ft [9.1 m] from {Ref.Ch28.Pt2.Ref}")
                    t.Notes.AddLine("EOH and GOH are Overhang pressures on windward side,")
                    t.Notes.AddLine("  all other overhang pressures normal zone pressure")
                    If LCB2_Ps.MaximumAbsolute.IsNotZero Then
                        t.Notes.AddLine("Load Case 1 and Load Case 2 must be checked for 25 Deg < Roof Slope <= 45 Deg")
                    Else
                        t.Notes.AddLine("Only Load Case 1 need be considered since Roof Slope < 25 Deg ")
                    End If

                    Output.Add(t.Output)
            End Select

            Dim Roof_Panels = New ClsPanel_Collection
            Dim Wall_Panels = New ClsPanel_Collection
            Select Case Wind_Direction
                Case "Transverse", "Transverse Torsional"
                    Roof_Panels = Building_Panels.Find_Panels("Wall_-Y")
                    Wall_Panels = Building_Panels.Find_Panels("Wall_+Y")
                    Dim Side_Panels = Building_Panels.Find_Panels("Wall_+X")
                    Side_Panels.Add(Building_Panels.Find_Panels("Wall_-X"))
                Case "Longitudinal", "Longitudinal Torsional"
                    Wall_Panels = Building_Panels.Find_Panels("Wall_+Y")
                    Roof_Panels = Building_Panels.Find_Panels("Wall_-Y")
                    Dim Side_Panels = Building_Panels.Find_Panels("Wall_+X")
                    Side_Panels.Add(Building_Panels.Find_Panels("Wall_-X"))
            End Select


            ' This must follow Calc_Ps30 for the same direction, because every pressure in the
            ' collection is read from the LC lists through Get_Press.
            Cp_Roof_ParRidge(Wind_Direction, Building_Panels).Create_Elements_Ch28Pt1(Wind_Direction, WindElems, ASCE.Standard.MinimumPressure(True), ASCE.Standard.MinimumPressure())
            Model3D.WindElems.Add(WindElems)

            Model3D.Setup_3DModel(2, Wind_Direction, Output, ASCE.Standard.MWFRSType)

            ' Exports are optional. Load Case 1 is exported when its Ps30 list has entries, and
            ' Load Case 2 under the same nonzero rule used for the report columns.
            If ASCE.Standard.CheckOut IsNot Nothing Then
                Select Case Wind_Direction
                    Case "Transverse"
                        If LCA1_Ps30.Count > 0 Then
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC1|Ps30", Zone, LCA1_Ps30)
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC1|Ps", Zone, LCA1_Ps)
                        End If
                        If LCA2_Ps.MaximumAbsolute.IsNotZero Then
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC2|Ps30", Zone, LCA2_Ps30)
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC2|Ps", Zone, LCA2_Ps)
                        End If
                    Case "Longitudinal"
                        If LCB1_Ps30.Count > 0 Then
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC1|Ps30", Zone, LCB1_Ps30)
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC1|Ps", Zone, LCB1_Ps)
                        End If
                        If LCB2_Ps.MaximumAbsolute.IsNotZero Then
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC2|Ps30", Zone, LCB2_Ps30)
                            ASCE.Standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|LC2|Ps", Zone, LCB2_Ps)
                        End If
                End Select
            End If
        Next

        ' Reactions are summarised once, after both directions have been set up in Model3D.
        If ASCE.Settings.ShowReacs.[In]({"Detailed", "Summary"}) Then Model3D.ReactionSummary(Output)


        Return Output
    End Function
    ''' <summary>
    ''' Returns Nothing when ASCE or its Standard is Nothing.
    ''' </summary>
    Private Function Building() As ClsBuilding
        Return ASCE?.Standard?.Building
    End Function

    ''' <summary>
    ''' Looks an overhang up by key through Location1, giving Nothing when the building or its
    ''' overhang collection is Nothing.
    ''' </summary>
    Private ReadOnly Property OH_Find(OHType As String) As ClsOverhang
        Get
            Return Building?.Overhangs?.Location1(OHType)
        End Get
    End Property

    ''' <summary>
    ''' Builds the pressure collection for one direction by calling Determine_Roof_Cp_ParRidge for
    ''' each roof, overhang and wall panel group. Which roof groups are used depends on
    ''' Building.RoofType. A roof type other than Monoslope, Flat, Gabled, MultiGabled or Hipped
    ''' adds no roof or overhang entries, but the walls are still added for both directions.
    ''' Overhang entries are added together with the matching overhang's GCPI.
    ''' </summary>
    Private Function Cp_Roof_ParRidge(Wind_Direction As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim Cp_Roof_ParRidge_Collection = New ClsCp_Roof_Collection(Wind_Direction)
        Cp_Roof_ParRidge_Collection.UseParRidgeCriteria = True

        Dim Panels_for_Cp_OH As ClsPanel_Collection      'These panels are not divided into parallel to ridge direction
        Dim Panels_for_Cp_Roof As ClsPanel_Collection      'These panels are not divided into parallel to ridge direction
        Dim Roof_Types = Building.RoofType
        Select Case Roof_Types
            Case "Monoslope", "Flat"
                Dim Panels_YMax = Panels.Find_Panels("OH_+Y")
                Dim Panels_YMin = Panels.Find_Panels("OH_-Y")
                ' Monoslope and Flat use the keys OH_X and OH_Y, so both X sides share one
                ' overhang lookup and both Y sides share another. The gabled and hipped cases use
                ' signed keys instead.
                Dim OH_XMin = OH_Find("OH_X")
                Dim OH_YMin = OH_Find("OH_Y")
                Dim OH_XMax = OH_Find("OH_X")
                Dim OH_YMax = OH_Find("OH_Y")
                Panels_for_Cp_OH = Panels.Find_Panels(Functions_ZalsaFen.List_Roof)
                ' For Monoslope and Flat roofs, the roof and corner overhang panels come from
                ' Generate_Panels_RoofSplit rather than from the passed panels. The passed panels
                ' supply only the -Y and +Y overhang groups.
                Panels_for_Cp_Roof = Building.Flat.Generate_Panels_RoofSplit
                Dim Roof_Panels_YMin = Panels_for_Cp_Roof.Find_Panels("Roof_-Y")
                Dim Roof_Panels_YMax = Panels_for_Cp_Roof.Find_Panels("Roof_+Y")

                Dim OH_Panels_XMinYMin = Panels_for_Cp_Roof.Find_Panels("OH_-X-Y")
                Dim OH_Panels_XMinYMax = Panels_for_Cp_Roof.Find_Panels("OH_-X+Y")
                Dim OH_Panels_XMaxYMin = Panels_for_Cp_Roof.Find_Panels("OH_+X-Y")
                Dim OH_Panels_XMaxYMax = Panels_for_Cp_Roof.Find_Panels("OH_+X+Y")


                'Roof Top of OH Panels
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof", "All", Roof_Panels_YMin))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof", "All", Roof_Panels_YMax))
                'Overhang Top
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "-Y", Panels_YMin), OH_YMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "+Y", Panels_YMax), OH_YMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "-X-Y", OH_Panels_XMinYMin), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "-X+Y", OH_Panels_XMinYMax), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "+X-Y", OH_Panels_XMaxYMin), OH_XMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top", "+X+Y", OH_Panels_XMaxYMax), OH_XMax.GCPI)
            Case "Gabled", "MultiGabled"
                Dim Panels_YMax = Panels.Find_Panels("OH_+Y")
                Dim Panels_YMin = Panels.Find_Panels("OH_-Y")

                Dim Panels_for_Cp_OH_XMaxYMax = Panels.Find_Panels("OH_+X+Y")
                Dim Panels_for_Cp_OH_XMaxYMin = Panels.Find_Panels("OH_+X-Y")
                Dim Panels_for_Cp_OH_XMinYMax = Panels.Find_Panels("OH_-X+Y")
                Dim Panels_for_Cp_OH_XMinYMin = Panels.Find_Panels("OH_-X-Y")

                Dim OH_XMax = OH_Find("OH_+X")
                Dim OH_YMax = OH_Find("OH_+Y")
                Dim OH_XMin = OH_Find("OH_-X")
                Dim OH_YMin = OH_Find("OH_-Y")


                'Roof Top of OH Panels
                Dim Panels_for_Cp_Roof_YMin = Panels.Find_Panels("Roof_-Y")
                Dim Panels_for_Cp_Roof_YMax = Panels.Find_Panels("Roof_+Y")

                'Overhang Top
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+X+Y", Panels_for_Cp_OH_XMaxYMax), OH_XMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+X-Y", Panels_for_Cp_OH_XMaxYMin), OH_XMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-X+Y", Panels_for_Cp_OH_XMinYMax), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-X-Y", Panels_for_Cp_OH_XMinYMin), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-Y", Panels_YMin), OH_YMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+Y", Panels_YMax), OH_YMax.GCPI)
                'Roof Tops
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof ", "+Y", Panels_for_Cp_Roof_YMax))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof ", "-Y", Panels_for_Cp_Roof_YMin))
            Case "Hipped"
                Dim Panels_YMaxXMax = Panels.Find_Panels("OH_+Y+X")
                Dim Panels_YMaxXMin = Panels.Find_Panels("OH_+Y-X")
                Dim Panels_YMinXMax = Panels.Find_Panels("OH_-Y+X")
                Dim Panels_YMinXMin = Panels.Find_Panels("OH_-Y-X")

                Dim Panels_XMaxYMax = Panels.Find_Panels("OH_+X+Y")
                Dim Panels_XMaxYMin = Panels.Find_Panels("OH_+X-Y")
                Dim Panels_XMinYMax = Panels.Find_Panels("OH_-X+Y")
                Dim Panels_XMinYMin = Panels.Find_Panels("OH_-X-Y")

                Dim OH_XMax = OH_Find("OH_+X")
                Dim OH_YMax = OH_Find("OH_+Y")
                Dim OH_XMin = OH_Find("OH_-X")
                Dim OH_YMin = OH_Find("OH_-Y")

                'Roof Top of OH Panels
                Dim Panels_for_Cp_Roof_YMin = Panels.Find_Panels("Roof_-Y")
                Dim Panels_for_Cp_Roof_YMax = Panels.Find_Panels("Roof_+Y")
                Dim Panels_for_Cp_Roof_XMin = Panels.Find_Panels("Roof_-X")
                Dim Panels_for_Cp_Roof_XMax = Panels.Find_Panels("Roof_+X")

                ' Hipped roofs split each overhang side into two corner groups, which share that
                ' side's label and GCPI.
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+X", Panels_XMaxYMax), OH_XMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+X", Panels_XMaxYMin), OH_XMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-X", Panels_XMinYMax), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-X", Panels_XMinYMin), OH_XMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-Y", Panels_YMinXMax), OH_YMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "-Y", Panels_YMinXMin), OH_YMin.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+Y", Panels_YMaxXMax), OH_YMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "OH_Top", "Overhang Top ", "+Y", Panels_YMaxXMin), OH_YMax.GCPI)
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof ", "+Y", Panels_for_Cp_Roof_YMax))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Roof", "Roof ", "-Y", Panels_for_Cp_Roof_YMin))

                ' Hip end panels come from Generate_Panels_HipEnd and are added without a GCPI.
                Panels_for_Cp_Roof = Building.Hipped.Generate_Panels_HipEnd
                Dim Roof_Panels_XMinYMin = Panels_for_Cp_Roof.Find_Panels("Roof_-X-Y")
                Dim Roof_Panels_XMinYMax = Panels_for_Cp_Roof.Find_Panels("Roof_-X+Y")
                Dim Roof_Panels_XMaxYMin = Panels_for_Cp_Roof.Find_Panels("Roof_+X-Y")
                Dim Roof_Panels_XMaxYMax = Panels_for_Cp_Roof.Find_Panels("Roof_+X+Y")

                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Hip_End", "Hipped End ", "-X", Roof_Panels_XMinYMin))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Hip_End", "Hipped End ", "-X", Roof_Panels_XMinYMax))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Hip_End", "Hipped End ", "+X", Roof_Panels_XMaxYMin))
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Hip_End", "Hipped End ", "+X", Roof_Panels_XMaxYMax))
        End Select


        ' Wall roles follow the wind. Transverse has -Y windward, +X and -X as side walls and +Y
        ' leeward. Longitudinal has -X windward, +Y and -Y as side walls and +X leeward. The
        ' torsional direction names take the same walls as their base direction.
        Select Case Wind_Direction
            Case "Transverse", "Transverse Torsional"
                Dim Panels_for_Cp_Wall_YMin = Panels.Find_Panels("Wall_-Y")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Windward Wall", "Wall ", "-Y", Panels_for_Cp_Wall_YMin))

                Dim Panels_for_Cp_Wall_XMax = Panels.Find_Panels("Wall_+X")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Side Wall", "Wall ", "+X", Panels_for_Cp_Wall_XMax))
                Dim Panels_for_Cp_Wall_XMin = Panels.Find_Panels("Wall_-X")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Side Wall", "Wall ", "-X", Panels_for_Cp_Wall_XMin))

                Dim Panels_for_Cp_Wall_YMax = Panels.Find_Panels("Wall_+Y")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Leeward Wall", "Wall ", "+Y", Panels_for_Cp_Wall_YMax))
            Case "Longitudinal", "Longitudinal Torsional"
                Dim Panels_for_Cp_Wall_XMin = Panels.Find_Panels("Wall_-X")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Windward Wall", "Wall ", "-X", Panels_for_Cp_Wall_XMin))

                Dim Panels_for_Cp_Wall_YMax = Panels.Find_Panels("Wall_+Y")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Side Wall", "Wall ", "+Y", Panels_for_Cp_Wall_YMax))
                Dim Panels_for_Cp_Wall_YMin = Panels.Find_Panels("Wall_-Y")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Side Wall", "Wall ", "-Y", Panels_for_Cp_Wall_YMin))

                Dim Panels_for_Cp_Wall_XMax = Panels.Find_Panels("Wall_+X")
                Cp_Roof_ParRidge_Collection.Add(Determine_Roof_Cp_ParRidge(Wind_Direction, "Leeward Wall", "Wall ", "+X", Panels_for_Cp_Wall_XMax))
        End Select

        Return Cp_Roof_ParRidge_Collection
    End Function

    ''' <summary>
    ''' Splits each panel of a group into an end region from 0 to La and an interior region from La
    ''' to Lb, both measured from the edge of the group. It adds one entry per region holding the
    ''' Load Case 1 and 2 pressures of the zones that apply to that location and direction. A panel
    ''' that spans La yields two entries, and any part beyond Lb gets none.
    ''' </summary>
    Private Function Determine_Roof_Cp_ParRidge(Wind_Direction As String, Var As String, Desc As String, Loc As String,
                                                Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        ' OH_X and Overhang_X come from the same lookup, as do OH_Y and Overhang_Y. The X overhang
        ' width enters the region lengths, while the Y width enters only the side-wall offset.
        Dim OH_X = OH_Find("OH_X")          'OH is parallel to ridge line'
        Dim OH_Y = OH_Find("OH_Y")          'OH is normal to ridge line'
        Dim Overhang_X = OH_Find("OH_X")          'OH is parallel to ridge line'
        Dim Overhang_Y = OH_Find("OH_Y")          'OH is normal to ridge line'

        Dim L = Building.Length_Of_Ridge                     'parallel to ridge line'
        Dim Bnorm = Building.B_WidthNormToWind(Wind_Direction)       'normal to ridge line'
        Dim x_a, y_a As Double
        Dim x_b, y_b As Double
        Dim OH_x_a, OH_x_b, OH_y_a, OH_y_b As Double
        Dim La As Double
        Dim Lb As Double
        Dim La_Letter As String
        Dim Lb_Letter As String
        Dim CornerZone As Boolean = False
        Dim Cp_Roof_Collection_Par = New ClsCp_Roof_Collection(Wind_Direction)
        'Cycle through the panels and look for the ones that match the location

        For Each jRoof In Panels
            Select Case jRoof.Location
                ' Side walls Wall_-X and Wall_+X get an end region of a plus one X overhang width,
                ' with the interior running up to L. All other panels get 2a plus the overhang
                ' width, with the interior running up to L plus twice the X overhang width.
                ' Example: if Calc_a gives a = 5, with L = 100 and an overhang width of 2, a roof
                ' panel has La = 12 and Lb = 104.
                Case "Wall_-X", "Wall_+X"
                    La = ASCE.Standard.Calc_a.Value("a") + Overhang_X.Width
                    La_Letter = "a"
                    Lb = L
                    Lb_Letter = "L"
                Case Else
                    La = 2 * ASCE.Standard.Calc_a.Value("a") + Overhang_X.Width
                    La_Letter = "2a"
                    Lb = L + Overhang_X.Width + OH_X.Width
                    Lb_Letter = "L"
            End Select

            Dim Delta_x As Double
            Dim boundary_aMin, boundary_aMax As Double
            Dim Wind_Dir As String
            ' Delta_x shifts panel coordinates so that they are measured from the edge. Side walls
            ' use Y shifted by half the width normal to the ridge plus the Y overhang width; other
            ' panels use X shifted by L/2 plus the X overhang width. Continuing the example,
            ' Delta_x = 52, so a panel from X = -52 to -30 spans 0 to 22.
            Select Case jRoof.Location
                Case "Wall_+X", "Wall_-X"
                    Delta_x = Building.WidthNorm_To_Ridge / 2 + Overhang_Y.Width
                    boundary_aMin = jRoof.Y_min + Delta_x
                    boundary_aMax = jRoof.Y_max + Delta_x
                    Wind_Dir = "Transverse"
                Case Else
                    Delta_x = L / 2 + Overhang_X.Width
                    boundary_aMin = jRoof.X_min + Delta_x
                    boundary_aMax = jRoof.X_max + Delta_x
                    Wind_Dir = "Longitudinal"
            End Select

            ' x_a and x_b are the end-region pressures for Load Case 1 and 2, and y_a and y_b are
            ' the interior ones. OH_x and OH_y pick up extra B and D zone pressures only at the
            ' windward -Y roof and overhang locations on the Transverse pass.
            Select Case Wind_Direction
                Case "Transverse"
                    Select Case jRoof.Location
                        Case "Roof_-Y"
                            x_a = Get_Press(Wind_Direction, "E", 1)
                            x_b = Get_Press(Wind_Direction, "E", 2)
                            y_a = Get_Press(Wind_Direction, "G", 1)
                            y_b = Get_Press(Wind_Direction, "G", 2)
                            Get_Press(Wind_Direction, "G", 1)
                            Get_Press(Wind_Direction, "G", 2)
                            OH_x_a = Get_Press(Wind_Direction, "B", 1)
                            OH_x_b = Get_Press(Wind_Direction, "B", 2)
                            OH_y_a = Get_Press(Wind_Direction, "D", 1)
                            OH_y_b = Get_Press(Wind_Direction, "D", 2)
                            Get_Press(Wind_Direction, "D", 1)
                            Get_Press(Wind_Direction, "D", 2)
                        Case "Roof_-X-Y", "Roof_+X-Y"
                            x_a = Get_Press(Wind_Direction, "E", 1)
                            x_b = Get_Press(Wind_Direction, "E", 2)
                            y_a = Get_Press(Wind_Direction, "G", 1)
                            y_b = Get_Press(Wind_Direction, "G", 2)
                            Get_Press(Wind_Direction, "G", 1)
                            Get_Press(Wind_Direction, "G", 2)
                        Case "Roof_+Y", "Roof_-X+Y", "Roof_+X+Y"
                            x_a = Get_Press(Wind_Direction, "F", 1)
                            x_b = Get_Press(Wind_Direction, "F", 2)
                            y_a = Get_Press(Wind_Direction, "H", 1)
                            y_b = Get_Press(Wind_Direction, "H", 2)
                            Get_Press(Wind_Direction, "H", 1)
                            Get_Press(Wind_Direction, "H", 2)
                        Case "OH_-Y", "OH_-Y+X", "OH_-Y-X"
                            x_a = Get_Press(Wind_Direction, "EOH", 1)
                            x_b = Get_Press(Wind_Direction, "EOH", 2)
                            y_a = Get_Press(Wind_Direction, "GOH", 1)
                            y_b = Get_Press(Wind_Direction, "GOH", 2)
                            Get_Press(Wind_Direction, "GOH", 1)
                            Get_Press(Wind_Direction, "GOH", 2)
                            OH_x_a = Get_Press(Wind_Direction, "B", 1)
                            OH_x_b = Get_Press(Wind_Direction, "B", 2)
                            OH_y_a = Get_Press(Wind_Direction, "D", 1)
                            OH_y_b = Get_Press(Wind_Direction, "D", 2)
                            Get_Press(Wind_Direction, "D", 1)
                            Get_Press(Wind_Direction, "D", 2)
                        Case "OH_-X-Y", "OH_+X-Y"
                            x_a = Get_Press(Wind_Direction, "EOH", 1)
                            x_b = Get_Press(Wind_Direction, "EOH", 2)
                            y_a = Get_Press(Wind_Direction, "GOH", 1)
                            y_b = Get_Press(Wind_Direction, "GOH", 2)
                            Get_Press(Wind_Direction, "GOH", 1)
                            Get_Press(Wind_Direction, "GOH", 2)
                        Case "OH_+Y", "OH_+Y+X", "OH_+Y-X", "OH_+X+Y", "OH_-X+Y"
                            x_a = Get_Press(Wind_Direction, "F", 1)
                            x_b = Get_Press(Wind_Direction, "F", 2)
                            y_a = Get_Press(Wind_Direction, "H", 1)
                            y_b = Get_Press(Wind_Direction, "H", 2)
                            Get_Press(Wind_Direction, "H", 1)
                            Get_Press(Wind_Direction, "H", 2)
                        ' Wall_-Y is the Transverse windward wall and takes zones A and C. The
                        ' other walls listed next get zero.
                        Case "Wall_-Y"
                            x_a = Get_Press(Wind_Direction, "A", 1)
                            x_b = Get_Press(Wind_Direction, "A", 2)
                            y_a = Get_Press(Wind_Direction, "C", 1)
                            y_b = Get_Press(Wind_Direction, "C", 2)
                            Get_Press(Wind_Direction, "C", 1)
                            Get_Press(Wind_Direction, "C", 2)
                        Case "Wall_+Y", "Wall_-X", "Wall_+X"
                            'ps30 is zero for any other wall faces perpendicular to ridge
                            x_a = 0
                            x_b = 0
                            y_a = 0
                            y_b = 0
                    End Select
                Case "Longitudinal"
                    Select Case jRoof.Location
                        Case "Roof_-Y", "Roof_-X-Y", "Roof_+X-Y"
                            x_a = Get_Press(Wind_Direction, "E", 1)
                            x_b = Get_Press(Wind_Direction, "E", 2)
                            y_a = Get_Press(Wind_Direction, "G", 1)
                            y_b = Get_Press(Wind_Direction, "G", 2)
                            Get_Press(Wind_Direction, "G", 1)
                            Get_Press(Wind_Direction, "G", 2)
                        Case "Roof_+Y", "Roof_-X+Y", "Roof_+X+Y", "OH_+Y", "OH_+Y+X", "OH_+Y-X", "OH_-X+Y", "OH_+X+Y"
                            x_a = Get_Press(Wind_Direction, "F", 1)
                            x_b = Get_Press(Wind_Direction, "F", 2)
                            y_a = Get_Press(Wind_Direction, "H", 1)
                            y_b = Get_Press(Wind_Direction, "H", 2)
                            Get_Press(Wind_Direction, "H", 1)
                            Get_Press(Wind_Direction, "H", 2)
                        Case "OH_-Y", "OH_-Y-X", "OH_-Y+X", "OH_-X-Y", "OH_+X-Y"
                            x_a = Get_Press(Wind_Direction, "EOH", 1)
                            x_b = Get_Press(Wind_Direction, "EOH", 2)
                            y_a = Get_Press(Wind_Direction, "GOH", 1)
                            y_b = Get_Press(Wind_Direction, "GOH", 2)
                            Get_Press(Wind_Direction, "GOH", 1)
                            Get_Press(Wind_Direction, "GOH", 2)
                        Case "Wall_-Y", "Wall_+Y", "Wall_+X"
                            'ps30 is zero for any other wall faces perpendicular to ridge
                            x_a = 0
                            x_b = 0
                            y_a = 0
                            y_b = 0
                        ' Wall_-X is the Longitudinal windward wall and takes zones A and C.
                        Case "Wall_-X"
                            x_a = Get_Press(Wind_Direction, "A", 1)
                            x_b = Get_Press(Wind_Direction, "A", 2)
                            y_a = Get_Press(Wind_Direction, "C", 1)
                            y_b = Get_Press(Wind_Direction, "C", 2)
                            Get_Press(Wind_Direction, "C", 1)
                            Get_Press(Wind_Direction, "C", 2)
                    End Select

            End Select

            'Current Roof cp value are parallel to ridge
            'If the panel is at least partially between X = 0 and X = OH_X.Width + .5*B
            If boundary_aMin < La Then
                Dim yMin = Math.Max(0, boundary_aMin)
                Dim yMax = Math.Min(La, boundary_aMax)
                Dim En_Panels As ClsPanel_Collection = jRoof.Split_Panels_For_Range(Wind_Dir, yMin, yMax, Delta_x)
                Dim LocDesc = ""
                If CornerZone Then LocDesc = "**"

                Cp_Roof_Collection_Par.Add_Par(Var, $"{LocDesc}{Desc}", Loc, 0, "0", La, La_Letter, yMin, yMax, x_a, x_b, En_Panels)
                ' A second entry with the extra B zone pressure is added only when that pressure
                ' is nonzero.
                If OH_x_a.IsNotZero Then Cp_Roof_Collection_Par.Add_Par(Var, $"{LocDesc}{Desc}", Loc, 0, "0", La, La_Letter, yMin, yMax, OH_x_a, OH_x_b, En_Panels, Nothing, True)
            End If

            'If the panel is at least partially between X = 0 and X = OH_X.Width + .5*B
            If boundary_aMin < Lb And boundary_aMax > La Then
                Dim yMin = Math.Max(La, boundary_aMin)
                Dim yMax = Math.Min(Lb, boundary_aMax)
                Dim LocDesc = ""
                Dim En_Panels As ClsPanel_Collection = jRoof.Split_Panels_For_Range(Wind_Dir, yMin, yMax, Delta_x)
                Cp_Roof_Collection_Par.Add_Par(Var, Desc, Loc, La, La_Letter, Lb, Lb_Letter, yMin, yMax, y_a, y_b, En_Panels)
                ' The extra D zone pressure follows the same rule: its entry is added only when
                ' that pressure is nonzero.
                If OH_y_a.IsNotZero Then Cp_Roof_Collection_Par.Add_Par(Var, $"{LocDesc}{Desc}", Loc, La, La_Letter, Lb, Lb_Letter, yMin, yMax, OH_y_a, OH_y_b, En_Panels, Nothing, True)
            End If

        Next

        Return Cp_Roof_Collection_Par
    End Function

End Class
