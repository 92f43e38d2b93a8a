' Computes wind pressures on rooftop solar panels for a report and picks one of two methods from
' the solar roof's Section value. Generate_Output sends control to Generate_Output_29_4_3 or
' Generate_Output_29_4_4. Each one adds parameter rows and records check values in
' ASCE.Standard.CheckOut. Each then builds a table with one row per zone for exposed panels and
' again for non-exposed panels, and returns an output collection. The 29.4.3 path gets nominal
' coefficients from the nominal area An through Calc_GCrn_Nom and scales them by γp, γc and γe.
' The 29.4.4 path takes zone coefficients from ClsCC objects, applies the equalization factor Ga,
' and reads its zone list through the shared ASCE.Standard.Building, which it sets first.
Imports System.ComponentModel
Imports ZalsaDex.Units
Imports ZalsaDex
Imports ZalsaDex.Reports

''' <summary>
''' With the parameterless constructor, Solar and Building are fresh default instances and A_dim is
''' zero, so Calc_2H yields a zero width for any roof outside the low-slope types it lists.
''' </summary>
<Serializable()> Public Class A716_MWFRS_Solar
    Protected Property Solar As New ClsSolarRoof
    Protected Property Building As New ClsBuilding
    ''' <summary>
    ''' Edge-zone width in inches. Calc_2H uses it whenever the roof is not Flat, Gabled, Hipped or
    ''' Monoslope below 7°.
    ''' </summary>
    Protected Property A_dim As Double
    ''' <summary>
    ''' Reads Building.Overhangs on every access, so it follows any Building assigned later.
    ''' </summary>
    Protected ReadOnly Property Overhangs As ClsOverhang_Collection
        Get
            Return Building.Overhangs
        End Get
    End Property
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Keeps the given objects as they are. Every later calculation reads through these references,
    ''' so changes made to them after construction show up in the output.
    ''' </summary>
    Public Sub New(ByVal solarRoof As ClsSolarRoof, ByVal _Building As ClsBuilding, ByVal _a_dim As Double)
        Solar = solarRoof
        Building = _Building
        A_dim = _a_dim
    End Sub

    ''' <summary>
    ''' γp = Min(1.2, 0.9 + hpt/Ht). For example, a ratio of 0.2 gives 1.1, and a ratio of 0.5 gives
    ''' 1.4, which is capped to 1.2. The value is rounded to three places.
    ''' </summary>
    Private Function Calc_Gp() As Dimensionless
        Calc_Gp = New Dimensionless(Me, Html.Subscript(Html.Greek.gamma, "p"),
                    $"Factor:  Min(1.2, 0.9 + {Solar.Calc_hpt()} / {H()})  {Ref.Ch29.Solar.GCRnEqn.Brackets}")
        Calc_Gp.SetDefaultValue = Dimensionless.From.Places3({1.2, 0.9 + Solar.Calc_hpt().Feet / Building.Ht}.Min())
    End Function
    ''' <summary>
    ''' γc = Max(0.6 + 0.06·Lp, 0.8) with Lp in feet. An Lp of 5 ft gives 0.9; an Lp of 2 ft gives
    ''' 0.72, which is raised to 0.8. The floor governs for any Lp below about 3.33 ft.
    ''' </summary>
    Private Function Calc_Gc() As Dimensionless
        Calc_Gc = New Dimensionless(Me, Html.Subscript(Html.Greek.gamma, "c"),
                    $"Factor:  Max(0.6 + 0.06•{Solar.Lp}, 0.8)  {Ref.Ch29.Solar.GCRnEqn.Brackets}")
        Calc_Gc.SetDefaultValue = Dimensionless.From.Places3({0.6 + 0.06 * Solar.Lp.Feet, 0.8}.Max())
    End Function
    ''' <summary>
    ''' Decides exposure only when d1 is more than half of Building.Ht. In that case the panel is
    ''' exposed if either Solar.Sc or Solar.Sr, in feet, exceeds dlimit. When Output is given, the
    ''' limit and the Yes/No result are added to it as report rows.
    ''' </summary>
    Private Function Is_Exposed_Panel(ByVal d1 As Double, ByVal dlimit As Double, Optional ByVal Output As ClsOutput_Collection = Nothing) As Boolean
        Dim Exposed As Boolean
        Dim H As Double = Building.Ht(Nothing)
        Dim _h2 As String = Html.Subscript("h", "2")
        If d1 > 0.5 * H Then
            Exposed = (Solar.Sc.Feet > dlimit) Or (Solar.Sr.Feet > dlimit)

            ' The null-conditional calls mean that, with no Output collection, the method only
            ' returns the Boolean.
            Output?.Add($"{dlimit}",
                                $"Limit used to determine Exposed: Max(4*{_h2}, 4 ft [1.2 m])",
                                dlimit, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
            Output?.Add("Exposed",
                                            $"If {Solar.Sc} > {dlimit} OR {Solar.Sr} > dlimit then Panel is Exposed",
                                            ValretroFunctions.Boolean_To_YesNo(Exposed), "ENGLISH", PublicUnits.Unit.String)
        Else
            ' If d1 is not greater than 0.5·H, the panel is never exposed, whatever Sc and Sr are.
            Exposed = False
            Output?.Add("Exposed",
                              $"{d1} < 0.5•h is not met",
                              ValretroFunctions.Boolean_To_YesNo(Exposed), "ENGLISH", PublicUnits.Unit.String)
        End If

        Return Exposed
    End Function

    ''' <summary>
    ''' Builds two nominal coefficients for the zone: s for panel tilts of 5° or less and e for
    ''' tilts of 15° or more. Each comes from a curve over nominal area: constant up to 1 sq ft,
    ''' then ChartVal between the values at 1 and 500 sq ft, then between the values at 500 and 5000
    ''' sq ft. The tilt then blends s and e.
    ''' </summary>
    Private Function Calc_GCrn_Nom(ByVal Zone As String, ByVal Anom As Double) As Double
        Dim s As Double
        Dim e As Double
        ' Only the strings "1", "2" and "3" are matched. Any other zone leaves s and e at their
        ' default of 0, so the result is 0.
        Select Case Zone
            Case "1"
                ' Zone 1 example: an Anom of 1 sq ft or less gives s = 1.5 and e = 2.0. At 500 sq
                ' ft both segments meet, at 0.35 for s and 0.56 for e.
                If Anom <= 1 Then
                    s = 1.5
                ElseIf Anom > 500 Then
                    s = ChartVal(500, Anom, 5000, 0.35, 0.1)
                Else
                    s = ChartVal(1, Anom, 500, 1.5, 0.35)
                End If


                If Anom <= 1 Then
                    e = 2.0
                ElseIf Anom > 500 Then
                    e = ChartVal(500, Anom, 5000, 0.56, 0.3)
                Else
                    e = ChartVal(1, Anom, 500, 2, 0.56)
                End If
            Case "2"
                If Anom <= 1 Then
                    s = 2
                ElseIf Anom > 500 Then
                    s = ChartVal(500, Anom, 5000, 0.45, 0.15)
                Else
                    s = ChartVal(1, Anom, 500, 2, 0.45)
                End If


                If Anom <= 1 Then
                    e = 2.9
                ElseIf Anom > 500 Then
                    e = ChartVal(500, Anom, 5000, 0.65, 0.4)
                Else
                    e = ChartVal(1, Anom, 500, 2.9, 0.65)
                End If
            Case "3"
                If Anom <= 1 Then
                    s = 2.3
                ElseIf Anom > 500 Then
                    s = ChartVal(500, Anom, 5000, 0.5, 0.15)
                Else
                    s = ChartVal(1, Anom, 500, 2.3, 0.5)
                End If


                If Anom <= 1 Then
                    e = 3.5
                ElseIf Anom > 500 Then
                    e = ChartVal(500, Anom, 5000, 0.8, 0.5)
                Else
                    e = ChartVal(1, Anom, 500, 3.5, 0.8)
                End If
        End Select

        ' Tilt w is in degrees. A zone 1 panel with Anom ≤ 1 and w = 10° lies halfway between 5°
        ' and 15°, so it gets (1.5 + 2.0)/2 = 1.75. A tilt of 3° returns s unchanged; a tilt of
        ' 20° returns e.
        Dim _w As Double = Solar.WPanelSlope.Degrees.Value
        If _w <= 5 Then
            Calc_GCrn_Nom = s
        ElseIf _w >= 15 Then
            Calc_GCrn_Nom = e

        Else
            Calc_GCrn_Nom = ValretroFunctions.Interpolate_LinLin(5, _w, 15, s, e)
        End If
    End Function
    ''' <summary>
    ''' Width of the edge band What_Zone uses for zones 2 and 3. For the four listed roof types
    ''' below 7°, it is 2·Building.Ht read as inches. For any other roof, it is the A_dim given at
    ''' construction.
    ''' </summary>
    Private Function Calc_2H() As Length
        If Building.RoofType.In({"Flat", "Gabled", "Hipped", "Monoslope"}) AndAlso Building.Slope_Deg() < 7 Then
            Calc_2H = New Length(Me, "2h", "Width for Zone 2 and 3 determination: 2•h")
            Calc_2H.SetDefaultValue = Length.From.Inches(2 * Building.Ht())
        Else
            Calc_2H = New Length(Me, "a", "Width for Zone 2 and 3 determination (Per C&C Figure)")
            Calc_2H.SetDefaultValue = Length.From.Inches(A_dim)
        End If
    End Function
    ''' <summary>
    ''' Classifies each corner of the panel against the edge and corner bands of the roof panel,
    ''' then returns one zone label for the whole panel. The labels depend on roof type, slope and
    ''' height, and gain an overhang suffix when a corner lies past the overhang limits.
    ''' </summary>
    Private Function What_Zone(ByVal Panel As ClsPanel) As String
        Dim _corners As List(Of devDept.Geometry.Point3D) = Panel.Points()
        Dim d As CommonUnit = Calc_2H.Feet
        Dim Roof As ClsPanel = Solar.Roof_Panel()
        ' The bands lie d feet in from the roof's lower-left and lower-right corners. ymax is set
        ' to -ymin, which assumes the roof is symmetric about the X axis, with the origin at the
        ' building centre as the table notes state.
        Dim xmin As Double = Roof.PtLwrLeft.X + d
        Dim xmax As Double = Roof.PtLwrRight.X - d
        Dim ymin As Double = Roof.PtLwrLeft.Y + d
        Dim ymax As Double = -ymin

        ' The overhang limits are inset by each side's overhang width, the same way the zone bands
        ' are inset by d. They only decide whether the suffix is added.
        Dim Xmin_OH As Double = Roof.PtLwrLeft.X + Overhangs.NegX.Width
        Dim Xmax_OH As Double = Roof.PtLwrRight.X - Overhangs.PosX.Width
        Dim Ymin_OH As Double = Roof.PtLwrLeft.Y + Overhangs.NegY.Width
        Dim Ymax_OH As Double = -Ymin_OH
        ' When the band width exceeds half the roof, xmin and xmax both become 0. Every corner
        ' with nonzero X then counts as outside the X band; the Y test works the same way.
        If xmin > xmax Then xmin = 0 : xmax = 0
        If ymin > ymax Then ymax = 0 : ymin = 0
        Dim _Z As New List(Of String)

        Dim Suffix As String = ""
        ' The suffix is "_OHS" with a soffit, "_OH" with an overhang only, and empty with neither.
        ' This means Add_Suffix has an effect only when the building has an overhang.
        If Building.Overhangs.Is_Overhang() Then
            Suffix = If(Building.Overhangs.Is_Soffit(), "_OHS", "_OH")
        End If

        For i As Integer = 0 To _corners.Count - 1
            Dim pt As devDept.Geometry.Point3D = _corners(i)
            Dim Add_Suffix As Boolean = False
            Dim SubZone As String = ""
            ' A corner outside both bands is a corner zone (3 variants). A corner outside only the
            ' X band is an edge zone (2 variants). A corner inside X but outside Y is also an edge
            ' zone. Anything else is zone 1.
            If (pt.X < xmin) Or (pt.X > xmax) Then
                If (pt.Y < ymin) Or (pt.Y > ymax) Then
                    Select Case Building.RoofType
                        Case "Gabled"
                            ' Gabled roofs of height 60 or less get "3e" for slopes above 7° up to
                            ' 45°, and "3" otherwise. Taller gabled roofs always get "3".
                            If Building.Ht <= 60 Then
                                Select Case Building.Slope_Deg()
                                    Case Is <= 7
                                        SubZone = "3"
                                    Case Is <= 20
                                        SubZone = "3e"
                                    Case Is <= 27
                                        SubZone = "3e"
                                    Case Is <= 45
                                        SubZone = "3e"
                                    Case Else
                                        SubZone = "3"
                                End Select
                            Else
                                'Reference to another section: of Code.  For now mark like gabled > 45 degrees
                                SubZone = "3"
                            End If
                        Case "Hipped"
                            Select Case Building.Slope_Deg()
                                Case Is <= 7
                                    SubZone = "3"
                                Case Is <= 20
                                    SubZone = "3"
                                Case Is <= 27
                                    SubZone = "3"
                                Case Is <= 45
                                    SubZone = "3"
                                Case Else
                                    SubZone = "3"
                            End Select
                        Case "Monoslope", "Flat"
                            If Building.Ht <= 60 Then
                                Select Case Building.Slope_Deg()
                                    Case Is <= 3
                                        SubZone = "3"
                                    Case Is <= 10
                                        SubZone = "3'"
                                    Case Is <= 30
                                        SubZone = "3"
                                    Case Else
                                        SubZone = "3"
                                End Select
                            Else
                                'Reference to another section: of Code.  For now mark like gabled > 45 degrees
                                SubZone = "3"
                            End If
                    End Select
                    ' A corner zone takes the suffix if the corner lies beyond the overhang limit
                    ' in either direction.
                    If (pt.Y < Ymin_OH) Or (pt.Y > Ymax_OH) Or (pt.X < Xmin_OH) Or (pt.X > Xmax_OH) Then
                        Add_Suffix = True
                    End If

                Else
                    Select Case Building.RoofType
                        Case "Gabled"
                            If Building.Ht <= 60 Then
                                Select Case Building.Slope_Deg()
                                    Case Is <= 7
                                        SubZone = "2"
                                    Case Is <= 20
                                        SubZone = "2n"
                                    Case Is <= 27
                                        SubZone = "2n"
                                    Case Is <= 45
                                        SubZone = "2n"
                                End Select
                            Else
                                SubZone = "2"
                            End If
                        ' For hipped roofs at 7° or less, and for slopes above 45°, no case
                        ' assigns a label, so SubZone stays empty.
                        Case "Hipped"
                            Select Case Building.Slope_Deg()
                                Case Is <= 7
                                Case Is <= 20
                                    SubZone = "2e"
                                Case Is <= 27
                                    SubZone = "2e"
                                Case Is <= 45
                                    SubZone = "2e"
                            End Select
                        Case "Monoslope", "Flat"
                            If Building.Ht <= 60 Then
                                Select Case Building.Slope_Deg()
                                    Case Is <= 3
                                        SubZone = "2"
                                    Case Is <= 10
                                        SubZone = "2'"
                                    Case Is <= 30
                                        SubZone = "2"
                                    Case Else
                                        SubZone = "3"
                                End Select
                            Else
                                SubZone = "2"
                            End If

                    End Select
                    ' In this branch only the X overhang limits are checked, because the corner
                    ' lies inside the Y band.
                    If (pt.X < Xmin_OH) Or (pt.X > Xmax_OH) Then
                        Add_Suffix = True
                    End If

                End If
            Else
                ' This Y test uses <= and >=, so a corner exactly on the Y band boundary counts as
                ' edge. The X test above is strict, so a corner exactly on an X boundary counts as
                ' inside.
                If (pt.Y <= ymin) Or (pt.Y >= ymax) Then
                    Select Case Building.RoofType
                        Case "Gabled"
                            If Building.Ht <= 60 Then
                                Select Case Building.Slope_Deg()
                                    Case Is <= 7
                                        SubZone = "2"
                                    Case Is <= 20
                                        SubZone = "2n"
                                    Case Is <= 27
                                        SubZone = "2n"
                                    Case Is <= 45
                                        SubZone = "2n"
                                End Select

                            Else
                                SubZone = "2"
                            End If
                        Case "Hipped"
                            Select Case Building.Slope_Deg()
                                Case Is <= 7
                                Case Is <= 20
                                    SubZone = "2e"
                                Case Is <= 27
                                    SubZone = "2e"
                                Case Is <= 45
                                    SubZone = "2e"
                            End Select
                        ' Monoslope, flat and any other roof type get no label here, so an edge
                        ' corner of that kind contributes an empty string.
                        Case Else
                            ' do nothing
                    End Select
                    If (pt.Y < Ymin_OH) Or (pt.Y > Ymax_OH) Then
                        Add_Suffix = True
                    End If
                Else
                    SubZone = "1"
                End If
            End If
            If Add_Suffix Then SubZone &= Suffix
            _Z.Add(SubZone)
        Next
        ' The labels are sorted with the default string comparison and the last one is returned.
        ' For plain digits the highest zone wins: corners {"1","1","2","3"} give "3". An empty
        ' label sorts first, so it wins only if every corner is empty.
        _Z.Sort()
        Return _Z(_Z.Count - 1)
    End Function
    Private Function Ws() As Length
        Ws = New Length(Me, Html.Subscript("W", "s"), "Width of building on shortest side")
        ' Ws and Wl come from the solar roof's own width calculations, read as inches.
        Ws.SetDefaultValue = Length.From.Inches(Solar.Calc_Ws())
    End Function
    Private Function Wl() As Length
        Wl = New Length(Me, Html.Subscript("W", "l"), "Width of building on longest side")
        Wl.SetDefaultValue = Length.From.Inches(Solar.Calc_Wl())
    End Function
    ''' <summary>
    ''' Lb = Min(0.4·√(h·Wl), h, Ws). With h = 30 ft, Wl = 100 ft and Ws = 50 ft, 0.4·√3000 ≈ 21.9
    ''' ft, which is below both 30 and 50, so Lb ≈ 21.9 ft. Working in inches gives the same result
    ''' because the root term scales linearly.
    ''' </summary>
    Private Function Lb() As Length
        Lb = New Length(Me, Html.Subscript("L", "b"), Html.Superscript($"Minimum[0.4•({H()}•{Wl()})", "0.5") &
                        $", h, Ws]          {Ref.Ch29.Solar.Slope0to7Fig.Brackets}")
        Lb.SetDefaultValue = Length.From.Inches({0.4 * (H().Inches.Value * Wl().Inches.Value) ^ 0.5,
                                                           H().Inches.Value, Ws.Inches.Value}.Min())
    End Function
    ''' <summary>
    ''' An = 1000/Max(Lb,15)²·A with Lb in feet. If Lb ≈ 21.9 ft and A = 15 sq ft, the factor is
    ''' 1000/479.6 ≈ 2.085, so An ≈ 31.3 sq ft. An Lb of 15 ft or less always uses a factor of
    ''' 1000/225 ≈ 4.444.
    ''' </summary>
    Private Function An() As Area
        Dim _Lb As Double = Math.Max(Lb.Feet.Value, 15)
        An = New Area(Me, Html.Subscript("A", "n"),
                      Html.Superscript($"Nominal Area (1000 / [Max({Lb()}, 15)", "2") & $"]) • A {Ref.Ch29.Solar.Slope0to7Fig.Brackets}")
        An.SetDefaultValue = Area.From.SquareInches(1000 / _Lb ^ 2 * A().SquareInches)
        An.SetDefaultImperial = "Square Feet"
        An.SetDefaultMetric = "Square Meters"
    End Function
    ''' <summary>
    ''' Reads ASCE.Standard.Building, not this class's Building. Its height picks the chart part:
    ''' above 60 uses "Ch 30 Pt 3", otherwise "Ch 30 Pt 1". Callers must set ASCE.Standard.Building
    ''' before calling.
    ''' </summary>
    Protected Overridable Function GetZones() As List(Of String)
        Dim ACC As New ClsA716_CC_Anal() With {.CCType = If(ASCE.Standard.Building.Ht > 60, "Ch 30 Pt 3", "Ch 30 Pt 1")}
        Return ACC.List_Zones(ASCE.Standard)
    End Function
    ''' <summary>
    ''' Ga depends on panel area in square feet. ChartVal reads it between 0.8 at 10 sq ft and 0.4
    ''' at 100 sq ft.
    ''' </summary>
    Protected Overridable Function Ga() As Dimensionless
        Dim _Area As Double = Solar.Lp.Feet * Solar.Wp.Feet
        Ga = New Dimensionless(Me, Html.Subscript(Html.Greek.gamma, "a"),
                               $"Solar Panel Press Equalization Factor [{Ref.Ch29.Solar.EqualizationFig}]")
        Ga.SetDefaultValue = Dimensionless.From.Places3(ChartVal(10, _Area, 100, 0.8, 0.4))
    End Function
    Private Function h2() As Length
        h2 = Solar.h2
    End Function

    ''' <summary>
    ''' d1 and d2 are created without a default value and serve only as labels in the exposure text.
    ''' </summary>
    Private Function d1() As Length
        d1 = New Length(Me, Html.Subscript("d", "1"), $"Distance to roof edge")
    End Function
    Private Function d2() As Length
        d2 = New Length(Me, Html.Subscript("d", "2"), $"Distance to adjacent panel")
    End Function

#Region "Parameters"
    ''' <summary>
    ''' Any Section other than "29.4.3" or "29.4.4" yields an empty output collection, not an error.
    ''' </summary>
    Public Function Generate_Output() As ClsOutput_Collection
        Select Case Solar.Section
            Case "29.4.3"
                Return Generate_Output_29_4_3()
            Case "29.4.4"
                Return Generate_Output_29_4_4()
            Case Else
                Return New ClsOutput_Collection
        End Select
    End Function
    ''' <summary>
    ''' Assigning to the function name makes that new collection the return value, so every later
    ''' Add call writes into the result.
    ''' </summary>
    Public Function Generate_Output_29_4_3() As ClsOutput_Collection
        Dim Standard As IWindStandard = ASCE.Standard
        Generate_Output_29_4_3 = New ClsOutput_Collection

        Generate_Output_29_4_3.AddHdr(0,
                $"{ASCE.Standard.WindLoadType} on Solar Panel(s) per {Ref.Ch29.Solar.Slope0to7Ref}",
                $"{ASCE.Standard.WindLoadType} Loads on Solar Panel(s) Per {Ref.Ch29.Solar.Slope0to7Ref}")

        Generate_Output_29_4_3.AddImage("A716_Fig29_4_7", 400)

        Dim Qh1 As Parameter = Standard.Qh1()
        ' The array order is the order of the report rows. Calc_2H here reflects the same
        ' roof-type and slope test that What_Zone uses.
        Generate_Output_29_4_3.Add({H, Calc_2H, HalfH, Solar.h1, h2, D1Limit, Solar.Calc_hpt, Solar.WPanelSlope, Lp_15, Qh1})

        Generate_Output_29_4_3.Add(Standard.LF_Output)

        Generate_Output_29_4_3.Add({Slope, A, Ws, Wl, Lb, An,
                                   Calc_Gp(), Calc_Gc()})

        Dim LoadFac As Double = Standard.LF

        Generate_Output_29_4_3.AddBlank()

        ' CheckOut receives scalar check values under fixed keys, mostly in feet, degrees or
        ' square feet. The γ factors are rounded to three places.
        Standard.CheckOut.Add("h", H.Feet.Value)
        Standard.CheckOut.Add("d1_limit", D1Limit.Feet.Value)
        Standard.CheckOut.Add("hpt", Solar.Calc_hpt.Feet.Value)
        Standard.CheckOut.Add("w", Solar.WPanelSlope.Degrees.Value)
        Standard.CheckOut.Add("Lp_15", Lp_15.Feet.Value)
        Standard.CheckOut.Add("Slope", Slope.Degrees.Value)
        Standard.CheckOut.Add("A", A.SquareFeet.Value)
        Standard.CheckOut.Add("Anom", An.SquareFeet.Value)
        Standard.CheckOut.Add("Gp", Calc_Gp.Places3.Value)
        Standard.CheckOut.Add("Gc", Calc_Gc.Places3.Value)

        Generate_Output_29_4_3.AddLine("Solar Panel Exposure Criteria:",
                                       Windows.Media.Colors.Blue, _TextSize:=12)
        Generate_Output_29_4_3.AddLineMulti("A panel is considered 'Exposed' if it meets the following criteria:")
        Generate_Output_29_4_3.AddLine($"   1) The distance to adjacent solar array or building edge {d1()} is > Max(4•{h2()}, 4 ft [1.2 m])")
        Generate_Output_29_4_3.AddLine($"   2) The distance to adjacent panel {d2()} > Max(4•{h2()}, 4 ft [1.2 m])")
        Generate_Output_29_4_3.AddBlank()

        Dim Nom_Pressure As New List(Of Double)
        Dim Exposed_Press_Neg As New List(Of Double)
        Dim Exposed_Press_Pos As New List(Of Double)
        Dim Zones As New List(Of String)

        Dim Qup1 As New List(Of Double)
        Dim Qup2 As New List(Of Double)
        Dim QDown As New List(Of Double)
        Dim Ge_Uplift As New List(Of Double)
        Dim Exposed As New List(Of String)

        ' This method always tabulates zones 1 to 3; it does not look up any panel's actual zone.
        Dim Zones_All As List(Of String) = (New String() {"1", "2", "3"}).ToList

        ' The outer pass i = 0 makes the exposed rows (γe up = 1.5) and i = 1 makes the
        ' non-exposed rows (γe up = 1). Row k = 3·i + j sits at the same index in every list, and
        ' the table columns depend on that alignment.
        For i As Integer = 0 To 1
            For j As Integer = 0 To Zones_All.Count - 1
                Exposed.Add(ValretroFunctions.Boolean_To_YesNo(i = 0))

                Dim _Zone As String = Zones_All(j)
                Zones.Add(_Zone)
                ' The down factor is always 1, so the down coefficient never depends on exposure.
                Dim Ge As Integer = 1
                QDown.Add(1)
                Dim Ge_Up As Double = If(i = 0, 1.5, 1)
                Ge_Uplift.Add(Ge_Up)

                Dim GCrn_Nom As Double = Calc_GCrn_Nom(_Zone, An.SquareFeet.Value)
                Nom_Pressure.Add(GCrn_Nom)

                ' Example: γp = 1.1, γc = 0.9 and GCrn = 1.5 give a down coefficient of 1.485. For
                ' an exposed panel the up coefficient is 1.485·1.5 = 2.2275.
                Dim Gc_Neg As Double = Calc_Gp.Places3.Value * Calc_Gc.Places3.Value * Ge * GCrn_Nom
                Exposed_Press_Neg.Add(Gc_Neg)

                Dim Gc_Pos As Double = Calc_Gp.Places3.Value * Calc_Gc.Places3.Value * Ge_Up * GCrn_Nom
                Exposed_Press_Pos.Add(Gc_Pos)
                ' Qup1 holds the pressure from the down coefficient and goes into the P_Down
                ' column. Qup2 holds the pressure from the up coefficient and goes into the P_Up
                ' column. Keep this mapping if the columns change.
                Qup1.Add(ASCE.Standard.PressSolar(True, Gc_Neg, True, 0.0, 0, Nothing, Nothing, Nothing, Nothing))
                Qup2.Add(ASCE.Standard.PressSolar(False, Gc_Pos, True, 0, 0, Nothing, Nothing, Nothing, Nothing))

            Next
        Next

        Dim Row As New Parameter("Row", "Row # 1 is Most -Y panel")
        Dim Col As New Parameter("Col", "Column # 1 is Most -X Panel")
        Dim Xcenter As New Parameter(Html.Subscript("X", "ctr"), "Panel Center X location")
        Dim Ycenter As New Parameter(Html.Subscript("Y", "ctr"), "Panel Center Y location")
        Dim ZoneParam As New Parameter("Zone", $"Zone per {Ref.Ch29.Solar.Slope0to7Fig}")
        Dim ExposedParam As New Parameter("Exposed", $"Exposed panel {Ref.Ch29.Solar.GCRnEqn.Brackets}")
        Dim Ge_p As New Parameter(Html.SubscriptDouble(Html.Greek.gamma, "e", "Up"), $"Uplift Factor per {Ref.Ch29.Solar.Equation}")
        Dim Ge_n As New Parameter(Html.SubscriptDouble(Html.Greek.gamma, "e", "Down"), $"Down force Factor per {Ref.Ch29.Solar.Equation}")
        Dim Gcrn As New Parameter(Html.SubscriptDouble("GC", "rn", "Nom"), $"Nominal press coeff per {Ref.Ch29.Solar.Slope0to7Fig}")
        Dim Gcrn_p As New Parameter(Html.SubscriptDouble("GC", "rn", "Up"), $"{Gcrn.Parameter}•{Calc_Gp.Parameter}•{Calc_Gc.Parameter}•{Ge_p.Parameter}")
        Dim Gcrn_n As New Parameter(Html.SubscriptDouble("GC", "rn", "Down"), $"{Gcrn.Parameter}•{Calc_Gp.Parameter}•{Calc_Gc.Parameter}•{Ge_n.Parameter} {Ref.Ch29.Solar.GCRnEqn.Brackets}")
        ' These PressSolar calls use zero values only to obtain the formula text from Description
        ' for the notes.
        Dim P_Up As New Parameter(Html.Subscript("P", "Up"), $"{ASCE.Standard.PressSolar(True, 0, True, 0, 0, "p", Gcrn_p.Parameter, Nothing, Nothing).Description}")
        Dim P_Down As New Parameter(Html.Subscript("P", "Down"), $"{ASCE.Standard.PressSolar(True, 0, True, 0, 0, "p", Gcrn_n.Parameter, Nothing, Nothing).Description}")
        Dim Area As New Parameter("Area", $"Zone Area based upon one panel: {A.SquareFeet}")

        Dim Table1 As New Add.ClsTableData(Me, 1, $"{ASCE.Standard.WindLoadType} Press for Solar Panel Sec 29.4.3",
                                            $"{ASCE.Standard.WindLoadType} Pressures for Solar Panel(s) per Sec 29.4.3",
                                            Functions_ZalsaFen.LoadFac_String(LoadFac), False, True, True)

        ' Each column list has one entry per row in the same order. Adding a row to one list
        ' without the others would misalign the table.
        Table1.Cols.AddStrings(Zones, ZoneParam.Parameter)
        Table1.Cols.AddStrings(Exposed, ExposedParam.Parameter)
        Table1.Cols.AddDouble(Ge_p.Parameter, "", PublicUnits.Unit.None.Places3, Ge_Uplift)
        Table1.Cols.AddDouble(Ge_n.Parameter, "", PublicUnits.Unit.None.Places3, QDown)
        Table1.Cols.AddDouble(Gcrn.Parameter, "", PublicUnits.Unit.None.Places3, Nom_Pressure)
        Table1.Cols.AddDouble(Gcrn_p.Parameter, "", PublicUnits.Unit.None.Places3, Exposed_Press_Pos)
        Table1.Cols.AddDouble(Gcrn_n.Parameter, "", PublicUnits.Unit.None.Places3, Exposed_Press_Neg)
        ' Exposed_Press_Pos fills the up-coefficient column and Exposed_Press_Neg fills the
        ' down-coefficient column, matching the Qup2/Qup1 pressure columns.
        Table1.Cols.AddDouble(P_Up.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Qup2)
        Table1.Cols.AddDouble(P_Down.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Qup1)
        Table1.Notes.AddLine("Notes:")

        Table1.Notes.Add2Col(Row, Col, Xcenter, Ycenter, ZoneParam, ExposedParam, Gcrn_p, Gcrn_n, Gcrn, Area, P_Up, P_Down)

        Table1.Notes.AddLine("• Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")
        Table1.Notes.AddLine("• Origin of X/Y system is at the geometric center of the building ")
        Table1.Notes.AddLine(" ")
        Table1.Notes.AddLine("• The roof shall be designed for both of the following:")
        Table1.Notes.AddLine("     1) The case where solar collectors are present.  Solar panel loads applied simultaneously")
        Table1.Notes.AddLine("        with roof wind pressures per normal roof design without those roof pressures applied")
        Table1.Notes.AddLine("        to sections of the roof where solar panels are not covering roof.")
        Table1.Notes.AddLine("     2) Case where solar arrays have been removed.")


        Generate_Output_29_4_3.Add(Table1.Output())

        ' The row keys read like "Zone=2Exposed" for exposed rows and "Zone=2" otherwise. They
        ' pair each check list value with its table row.
        Dim l3 As New List(Of String)
        For i As Integer = 0 To Zones.Count - 1
            l3.Add($"Zone={Zones(i)}{If(Exposed(i).ToLower = "yes", "Exposed", "")}")
        Next
        Standard.CheckOut.AddLists("Ge_Uplift", l3, Ge_Uplift)
        Standard.CheckOut.AddLists("Ge_Down", l3, QDown)
        Standard.CheckOut.AddLists("GCrn_Nom", l3, Nom_Pressure)
        Standard.CheckOut.AddLists("GCrn_UpLift", l3, Exposed_Press_Pos)
        Standard.CheckOut.AddLists("GCrn_Down", l3, Exposed_Press_Neg)
        Standard.CheckOut.AddLists("P_Uplift", l3, Qup2)
        Standard.CheckOut.AddLists("P_Down", l3, Qup1)
    End Function
    ''' <summary>
    ''' A new notes block is built on every read. It states the d1 &gt; 0.5h exposure test used by
    ''' the 29.4.4 output.
    ''' </summary>
    Protected Overridable ReadOnly Property NotesEqualizationFig As ClsOutput_Collection
        Get
            Dim d1_txt As String = Html.Subscript("d", "1")
            Dim d2_txt As String = Html.Subscript("d", "2")
            Dim Output As New ClsOutput_Collection()
            Output.AddLine("Solar Panel Exposure Criteria:",
                         Windows.Media.Colors.Blue, _TextSize:=12)
            Output.AddLineMulti("A panel is considered 'Exposed' if it meets the following criteria:")
            Output.AddLineMulti($"If {d1_txt} to the roof edge > 0.5h and any one of these are met:")
            Output.AddLine($"  1) The distance to adjacent solar array {d1_txt} is > 4 ft [1.2 m]")
            Output.AddLine($"  2) The distance to adjacent panel {d2_txt} > 4 ft [1.2 m]")
            Output.AddBlank()
            Return Output.[With]()
        End Get
    End Property

    ''' <summary>
    ''' Gap, GaGap and GaH2 return Nothing in this class. Generate_Output_29_4_4 passes whatever
    ''' they return into its parameter rows, so derived classes can supply real values.
    ''' </summary>
    Protected Overridable Function Gap() As Length
        Return Nothing
    End Function
    Protected Overridable Function GaGap() As Dimensionless
        Return Nothing
    End Function
    Protected Overridable Function GaH2() As Dimensionless
        Return Nothing
    End Function
    ''' <summary>
    ''' Building.Ht is read as inches here. HalfH, Lb and the 29.4.3 check values all go through
    ''' this method.
    ''' </summary>
    Protected Overridable Function H() As Length
        H = New Length(Me, "h", "Mean Roof Height")
        H.SetDefaultValue = Length.From.Inches(Building.Ht)
    End Function
    Protected Overridable Function HalfH() As Length
        HalfH = New Length(Me, $"{H()}/2", $"Width used to determine if Exposed:  {H()}/2")
        HalfH.SetDefaultValue = Length.From.Inches(H().Inches / 2)
    End Function
    ''' <summary>
    ''' Fixed at 48 inches (4 ft) whatever the building or panel size.
    ''' </summary>
    Protected Overridable Function D1Limit() As Length
        D1Limit = New Length(Me, Html.SubscriptDouble("d", "1", "limit"), $"{d1()} limit for adjacent panels:  4 ft [1.2 m]")
        D1Limit.SetDefaultValue = Length.From.Inches(4 * 12)
    End Function

    ''' <summary>
    ''' For example, a 5 ft panel length gives 7.5 ft.
    ''' </summary>
    Protected Overridable Function Lp_15() As Length
        Lp_15 = New Length(Me, $"1.5{Solar.Lp}", $"Distance from end considered exposed: 1.5•{Solar.Lp}")
        Lp_15.SetDefaultValue = Length.From.Inches(1.5 * Solar.Lp.Inches)
    End Function
    Protected Overridable Function Slope() As Angular
        Slope = New Angular(Me, "Θ", "Roof Slope")
        Slope.SetDefaultValue = Angular.From.Degrees(Building.Slope_Deg())
    End Function
    ''' <summary>
    ''' Area of one panel, Lp·Wp. For example, 5 ft × 3 ft = 15 sq ft. An and the table's Area note
    ''' use it.
    ''' </summary>
    Protected Overridable Function A() As Area
        A = New Area(Me, "A", $"Area of One Panel:  {Solar.Lp}•{Solar.Wp}")
        A.SetDefaultValue = Area.From.SquareInches(Solar.Lp.Inches * Solar.Wp.Inches)
        A.SetDefaultImperial = "Square Feet"
        A.SetDefaultMetric = "Square Meters"
    End Function
    ''' <summary>
    ''' Reports pressures using zone coefficients from the C&amp;C zone list. GetZones depends on
    ''' Standard.Building, so the code sets it before calling.
    ''' </summary>
    Public Function Generate_Output_29_4_4() As ClsOutput_Collection
        Dim Standard As IWindStandard = ASCE.Standard
        Dim Output As New ClsOutput_Collection

        Output.AddHdr(0, $"{ASCE.Standard.WindLoadType} on Solar Panel(s) per {Ref.Ch29.Solar.Ref}",
                      $"{ASCE.Standard.WindLoadType} Loads on Solar Panel(s) Per {Ref.Ch29.Solar.Ref}")

        Output.AddImage("A716_Fig29_4_7_Partial", 400)

        Dim Qh1 As Parameter = Standard.Qh1()
        ' Twice h2, shown in feet or meters. It appears in the placement line and in the table
        ' notes.
        Dim _2h2 As New Length(Me, $"2•{h2()}", "") With {.SetDefaultValue = Length.From.Inches(h2().Inches * 2), .SetDefaultFeetMeters = True}
        Output.Add({H, Calc_2H, HalfH, Solar.h1, h2, D1Limit, Solar.Calc_hpt, Solar.WPanelSlope, Lp_15, Qh1})

        Output.Add(Standard.LF_Output)

        ' The Gap entries may be Nothing when this class is not overridden.
        Output.Add({Slope, A, Gap, GaGap, GaH2, Ga})

        Dim LoadFac As Double = Standard.LF
        Output.AddLine($"The array shall be located 2•{h2()} ({_2h2.DisplayUnit}) from roof edge, a gable ridge, or a hip ridge.",
                     Windows.Media.Colors.Red, _TextSize:=12)

        Output.AddBlank()

        Standard.CheckOut.Add("d1_limit", D1Limit.Feet.Value)
        Standard.CheckOut.Add("hpt", Solar.Calc_hpt.Feet.Value)
        Standard.CheckOut.Add("w", Solar.WPanelSlope.Degrees.Value)
        Standard.CheckOut.Add("Lp_15", Lp_15.Feet.Value)
        Standard.CheckOut.Add("Slope", Slope.Degrees.Value)
        Standard.CheckOut.Add("A", A.SquareFeet.Value)
        Standard.CheckOut.Add("Ga", Ga.Places1.Value)
        Output.Add(NotesEqualizationFig)

        ' The C&C image is added only when graphics are enabled. The null-conditional chain skips
        ' a missing Standard or CCAnalysis.
        If AnalysisMethods.ShowGraphics Then
            Output.AddBlank()
            Output.AddImage(ASCE?.Standard?.CCAnalysis?.CC_Image, 450)
        End If

        Dim Zones_by_Fig As New List(Of String)
        Dim Exposed As New List(Of String)
        Dim Zones_By_Table As New List(Of String)
        Dim Nom_Pressure As New List(Of Double)
        Dim Exposed_Press_Neg As New List(Of Double)
        Dim Ge_Uplift As New List(Of Double)
        Dim Qup1 As New List(Of Double)
        Dim Qup2 As New List(Of Double)
        Dim QDown As New List(Of Double)
        Dim Warnings_Messages As New ClsWarning_Collection
        Dim Special_Notes As New List(Of String)

        ' Standard.Building must take the current solar roof's building before GetZones runs.
        ' Otherwise the zone list would come from whatever building the standard held before.
        Dim cc As ClsSolarRoof = Standard.Structures.CurrentItem
        Standard.Building = cc.Building
        Dim Zones As List(Of String) = GetZones()
        ' Zones "4", "5", "4_P" and "5_P" are always dropped from the solar table.
        Zones.RemoveAll(Function(x) x.In({"4", "5", "4_P", "5_P"}))
        ' Without an overhang or soffit, every zone whose name contains "H" in either case is
        ' removed as well.
        If Standard.Building.Overhangs.Is_Overhang_Or_Soffit = False Then
            Zones.RemoveAll(Function(x) x.ToUpper.Contains("H"))
        End If
        For i As Integer = 0 To 1
            For Each _Zone As String In Zones
                Exposed.Add(ValretroFunctions.Boolean_To_YesNo(i = 0))
                Zones_By_Table.Add(_Zone)
                QDown.Add(1)
                Dim Ge As Double = If(i = 0, 1.5, 1)
                Ge_Uplift.Add(Ge)
                ' Width is set to the panel area's numeric value in feet and Span to 1 ft. Width ×
                ' Span therefore equals one panel's area: for a 15 sq ft panel, 15 ft × 1 ft.
                Dim cc1 As New ClsCC With
                {
                    .Width = Length.From.Feet(CDbl(A.SquareFeet)),
                    .Span = Length.From.Feet(1),
                    .Zone = _Zone
                }

                ' GCpdValue fills the down-coefficient column (Nom_Pressure). GCpuValue fills the
                ' uplift column (Exposed_Press_Neg). The name of each list does not match its
                ' column.
                Nom_Pressure.Add(cc1.GCpdValue)
                Exposed_Press_Neg.Add(cc1.GCpuValue)
                Zones_by_Fig.Add(cc1.Reference)

                ' Down pressure uses γe = 1; uplift uses the row's γe, 1.5 when exposed and 1 when
                ' not. Both use Ga rounded to one place.
                Qup1.Add(ASCE.Standard.PressSolar(True, cc1.GCpdValue, False, 1, Ga.Places1.Value, Nothing, Nothing, Nothing, Nothing))
                Qup2.Add(ASCE.Standard.PressSolar(True, cc1.GCpuValue, False, Ge, Ga.Places1.Value, Nothing, Nothing, Nothing, Nothing))
            Next
        Next

        Dim ParamZone As New Parameter("Zone", $"Zone based upon 'GCP Fig'")
        Dim ParamExposed As New Parameter("Exposed", $"Exposed panel per {Ref.Ch29.Solar.Equation}")
        Dim ParamGe_Up As New Parameter(Html.SubscriptDouble(Html.Greek.gamma, "e", "Up"), $"Uplift Factor per {Ref.Ch29.Solar.Equation}")
        Dim ParamGe_Down As New Parameter(Html.SubscriptDouble(Html.Greek.gamma, "e", "Down"), $"Down force Factor per {Ref.Ch29.Solar.Equation}")
        Dim ParamGCp As New Parameter(Html.Subscript("GC", "p"), $"Nominal press coeff per 'GCP Fig'")
        Dim Param_Area As New Parameter("Area", $"Zone Area based upon one panel: {A.SquareFeet}")
        Dim ParamGCup As New Parameter(Html.SubscriptDouble("GC", "p", "Uplift"), $"")
        Dim ParamGCDn As New Parameter(Html.SubscriptDouble("GC", "p", "Down"), $"")
        Dim Param_p_UpLift As New Parameter(Html.Subscript("p", "Uplift"), $"{ASCE.Standard.PressSolar(True, 0, False, 0, 0, "p", ParamGCup, ParamGe_Up, "Ga").Description}")
        Dim Param_p_Down As New Parameter(Html.Subscript("p", "Down"), $"{ASCE.Standard.PressSolar(True, 0, False, 0, 0, "p", ParamGCDn, ParamGe_Down, "Ga").Description}")

        Dim Table1 As New Add.ClsTableData(Me, 1, $"{ASCE.Standard.WindLoadType} Press For Solar Panel {Ref.Ch29.Solar.Ref.Brackets}",
                                            $"{ASCE.Standard.WindLoadType} Pressures For Solar Panel(s) {Ref.Ch29.Solar.Ref.Brackets}",
                                            Functions_ZalsaFen.LoadFac_String(LoadFac), False, True, True)

        Table1.Cols.AddStrings(Zones_By_Table, ParamZone.Parameter)
        Table1.Cols.AddStrings(Exposed, ParamExposed.Parameter)
        Table1.Cols.AddDouble(ParamGe_Up.Parameter, "", PublicUnits.Unit.None.Places3, Ge_Uplift)
        Table1.Cols.AddDouble(ParamGe_Down.Parameter, "", PublicUnits.Unit.None.Places3, QDown)
        Table1.Cols.AddStrings(Zones_by_Fig, $"{ParamGCp.Parameter} Fig")
        ' Dividers span the current row count, which is twice the number of remaining zones.
        Table1.Cols.AddDivider(Zones_By_Table.Count)

        Table1.Cols.AddDouble(ParamGCup.Parameter, "", PublicUnits.Unit.None.Places3, Exposed_Press_Neg)
        Table1.Cols.AddDouble(ParamGCDn.Parameter, "", PublicUnits.Unit.None.Places3, Nom_Pressure)
        Table1.Cols.AddDivider(Zones_By_Table.Count)

        Table1.Cols.AddDouble(Param_p_UpLift.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Qup2)
        Table1.Cols.AddDouble(Param_p_Down.Parameter, "", PublicUnits.Unit.WindPress.Psf_KPa, Qup1)

        Table1.Notes.AddLine("Notes:")
        Table1.Notes.Add2Col(ParamZone, ParamExposed, ParamGe_Up, ParamGe_Down, ParamGCp, Param_p_UpLift, Param_p_Down, Param_Area)
        Table1.Notes.Add2Col(ASCE.Standard.PressureSignConvention)
        Table1.Notes.AddLine("")

        Table1.Notes.AddLine("• Origin of X/Y system is at the geometric center of the building ")
        Table1.Notes.AddLine($"• The array shall be located 2•{h2()} ({_2h2.DisplayUnit}) from roof edge, a gable ridge, or a hip ridge.")
        Table1.Notes.AddLine("• The roof shall be designed for both of the following:")
        Table1.Notes.AddLine("    1)  The case where solar collectors are present.  Solar panel loads applied simultaneously")
        Table1.Notes.AddLine("        with roof wind pressures per normal roof design without those roof pressures applied")
        Table1.Notes.AddLine("        to sections of the roof where solar panels are not covering roof.")
        Table1.Notes.AddLine("    2)  Case where solar arrays have been removed.")


        ' Warnings and special notes appear only when their collections hold items.
        If Warnings_Messages.HasItems Then
            Table1.Notes.AddLine(" ")
            Table1.Notes.AddLine("Warnings:")
            Table1.Notes.AddLine(Warnings_Messages.SelectMany(Function(x) x.Warnings))
        End If

        If Special_Notes.HasItems() Then
            Table1.Notes.AddLine(" ")
            Table1.Notes.AddLine("Special Notes:")
            Table1.Notes.AddLine(Special_Notes)
        End If


        Output.Add(Table1.Output())


        ' Check keys carry the Tornado prefix from the standard, so the same names can hold
        ' separate values for each load type.
        Dim l3 As New List(Of String)
        For i As Integer = 0 To Zones_By_Table.Count - 1
            l3.Add($"Zone={Zones_By_Table(i)}{If(Exposed(i).ToLower = "yes", "Exposed", "")}")
        Next
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Ge_Uplift", l3, Ge_Uplift)
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Ge_Down", l3, QDown)
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}GCp_UpLift", l3, Exposed_Press_Neg)
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}GCp_Down", l3, Nom_Pressure)
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}P_Uplift", l3, Qup2)
        Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}P_Down", l3, Qup1)

        ' The caller receives the assembled collection. Standard.Building keeps the building set
        ' above after this method returns.
        Return Output
    End Function

#End Region

End Class
