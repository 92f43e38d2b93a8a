Imports System.Drawing
Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable()>
Public Class A710_CC_Ch30Pt4
    Inherits CC_Ch30Pt4Base
    Private Property Tbl30_7_2_Walls As New A710_CC_Tbl30_7_2_Walls
    Private Property Tbl30_7_2_Flat As New A710_CC_Tbl30_7_2_Flat
    Private Property Tbl30_7_2_Gabled As New A710_CC_Tbl30_7_2_Gabled
    Private Property Tbl30_7_2_Monoslope As New A710_CC_Tbl30_7_2_Monoslope
    Private Property Tbl30_7_2_Hipped As New A710_CC_Tbl30_7_2_Hipped
    Private Property Tbl30_7_2_Mansard As New A710_CC_Tbl30_7_2_Mansard
    ''' <summary>
    ''' Both load-case tables are shared by every instance and read once from embedded resources;
    ''' CalculatePressures filters them by the "Roof" and "Zone" columns and interpolates on the
    ''' "ht" and "V" columns.
    ''' </summary>
    Private Shared ReadOnly Property TableLC1 As DataTable = XMLResources.GetTable(My.Resources.A710_Table30_7_2LoadCase1, "Calc_Press")
    Private Shared ReadOnly Property TableLC2 As DataTable = XMLResources.GetTable(My.Resources.A710_Table30_7_2LoadCase2, "Calc_Press")

    Public Sub New()

        ' The six Table 30.7-2 figures held in the fields above are registered here, one per roof
        ' shape plus walls.
        Figures.Add(Tbl30_7_2_Walls)
        Figures.Add(Tbl30_7_2_Flat)
        Figures.Add(Tbl30_7_2_Gabled)
        Figures.Add(Tbl30_7_2_Monoslope)
        Figures.Add(Tbl30_7_2_Hipped)
        Figures.Add(Tbl30_7_2_Mansard)
        ' The method is offered only for enclosed buildings with one of the five listed roof
        ' types, and its height criterion caps the height at 160.
        Method = New ClsMethod With {
            .Name = "Ch 30 Pt 4",
            .ToolTip = $"Applies to an enclosed building that has a mean roof height 60 ft [18.3 m] < h <= 160 ft [48.8 m] " &
                    "with roof type of flat roof, gable roof, hip roof, monoslope roof, or mansard roof. ",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection() From
            {
                    New ClsMethodCriteria With
                    {
                        .ValidStructureTypes = {"Building"},
                        .ValidBuildingTypes = {"Enclosed"},
                        .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Mansard"},
                        .HtCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria("<=", 160)}
            }
            }
        }
    End Sub

    ''' <summary>
    ''' Picks a reduction-factor letter for the zone from the roof type and the zone's first
    ''' character. It keeps one letter for uplift (U) and one for downward pressure (D), then
    ''' returns the one chosen by IsUplift. ReductionFactor turns the letter into a number.
    ''' </summary>
    Public Overrides Function ReductionFactorLetter(PressureSubscript As String, Zone As String, IsUplift As Boolean) As Units.String
        Dim U = "N/A"
        Dim D = "N/A"

        Dim ZoneNumber = Left(Zone, 1)
        ' A missing zone gives "N/A" straight away. The label is built the same way as in the
        ' normal return below.
        If Zone Is Nothing Then Return New Units.String(Me, $"{RF($"{PressureSubscript}Ltr")}", $"Reduction Factor Letter {Ref.Ch30.Part4.Table.Subscript}", Nothing, NameOf(ReductionFactorLetter)) With {.Value = "N/A"}
        ' Zones without "OH" are mapped by roof type and by the zone's first character. Overhang
        ' zones go to the Else branch.
        If Not Zone.Contains("OH") Then
            Select Case MainMenuGlobal.ASCE.Standard.Building.RoofType
                Case "Flat"
                    Select Case ZoneNumber
                        Case "1"
                            U = "D"
                            D = "N/A"
                        Case "2"
                            U = "D"
                            D = "N/A"
                        Case "3"
                            U = "D"
                            D = "N/A"
                        Case "4"
                            U = "C"
                            D = "D"
                        Case "5"
                            U = "E"
                            D = "D"
                    End Select
                Case "Monoslope"
                    Select Case ZoneNumber
                        Case "1"
                            U = "C"
                            D = "A"
                        Case "2"
                            U = "C"
                            D = "B"
                        Case "3"
                            U = "C"
                            D = "D"
                        Case "4"
                            U = "D"
                            D = "C"
                        Case "5"
                            U = "D"
                            D = "E"
                    End Select
                Case "Gabled", "Mansard", "Hipped"
                    Select Case ZoneNumber
                        Case "1"
                            U = "B"
                            D = "B"
                        Case "2"
                            U = "C"
                            D = "B"
                        Case "3"
                            U = "C"
                            D = "B"
                        Case "4"
                            U = "C"
                            D = "D"
                        Case "5"
                            U = "E"
                            D = "D"
                    End Select
                ' Other roof types, and zone numbers outside 1 to 5, leave both letters as "N/A".
                Case Else

            End Select
        Else
            ' Overhang zones are matched by the first digit found in this order (1, 2, 3, 4, 5).
            ' For example, "OH3" gives "B" both ways, and zones 4 and 5 give "N/A".
            If Zone.Contains("1") Then
                U = "A"
                D = "A"
            ElseIf Zone.Contains("2") Then
                U = "A"
                D = "A"
            ElseIf Zone.Contains("3") Then
                U = "B"
                D = "B"
            ElseIf Zone.Contains("4") Then
                U = "N/A"
                D = "N/A"
            ElseIf Zone.Contains("5") Then
                U = "N/A"
                D = "N/A"
            End If
        End If
        ' Worked example: on a flat roof, zone "4" returns "C" when IsUplift is True and "D" when
        ' it is False.
        Return New Units.String(Me, $"{RF($"{PressureSubscript}Ltr")}", $"Reduction Factor Letter {Ref.Ch30.Part4.Table.Subscript}", Nothing, NameOf(ReductionFactorLetter)) With {.Value = If(IsUplift, U, D)}
    End Function

    ''' <summary>
    ''' Converts the letter from ReductionFactorLetter into a factor. Letters B to E call ChartVal
    ''' with the area in square feet, the bounds 10 and 500, and the values 1.0 and 0.9, 0.8, 0.7 or
    ''' 0.6.
    ''' </summary>
    Public Overrides Function ReductionFactor(PressureSubscript As String, Zone As String, Area As Area, IsUplift As Boolean) As Dimensionless
        Dim Factor As Double

        ' "A", "N/A" and any unknown letter all fall to a factor of 1.
        Select Case ReductionFactorLetter(PressureSubscript, Zone, IsUplift).Value
            Case "A"
                Factor = 1
            Case "B"
                Factor = ChartVal(10, Area.SquareFeet, 500, 1.0, 0.9)
            Case "C"
                Factor = ChartVal(10, Area.SquareFeet, 500, 1.0, 0.8)
            Case "D"
                Factor = ChartVal(10, Area.SquareFeet, 500, 1.0, 0.7)
            Case "E"
                Factor = ChartVal(10, Area.SquareFeet, 500, 1.0, 0.6)
            Case Else
                Factor = 1.0
        End Select
        ' The factor becomes the default value through Dimensionless.From.Places3, with
        ' three-place display turned on. The name uses the pressure subscript.
        Return New Dimensionless(Me, $"{RF(PressureSubscript)}", $"Reduction Factor for {Html.Subscript("P", PressureSubscript)}", Nothing) With {.SetDefaultValue = Dimensionless.From.Places3(Factor), .SetDefaultPlaces3 = True}
    End Function

    ''' <summary>
    ''' These are the wind-speed values passed to DoubleInterpolate as the grid for the "V" column.
    ''' </summary>
    Private Property WindSpeed As IEnumerable(Of Integer) = {110, 115, 120, 130, 140, 150, 160, 180, 200}

    ''' <summary>
    ''' Returns exactly two pressures for the zone: load case 1 first, then load case 2. Each one is
    ''' interpolated at height Ht and the standard's wind speed V.
    ''' </summary>
    Protected Overrides Function CalculatePressures(Zone As String, Optional Ht As Double = Nothing) As List(Of Double)
        ' An omitted Ht arrives as 0.0, because Nothing for a Double is zero. In that case the
        ' parapet height is used.
        If Ht.IsZero Then Ht = MainMenuGlobal.ASCE.Standard.Building.HtParapet
        Dim sRoof = ""
        ' Below 10 degrees every roof type uses the "MONOSLOPE/FLAT" rows. At 10 degrees or more
        ' the roof type decides. A type not listed, such as "Flat", leaves sRoof empty, so neither
        ' filter selects any rows.
        If (MainMenuGlobal.ASCE.Standard.Building.Slope_Deg < 10) Then
            sRoof = "MONOSLOPE/FLAT"
        ElseIf MainMenuGlobal.ASCE.Standard.Building.Slope_Deg >= 10 Then
            Select Case MainMenuGlobal.ASCE.Standard.Building.RoofType
                Case "Monoslope"
                    sRoof = "MONOSLOPE"
                Case "Gabled", "Mansard"
                    sRoof = "GABLED/MANSARD"
                Case "Hipped"
                    sRoof = "HIPPED"
            End Select
        End If
        ' Only the zone's first character is compared, so zone "2'" reads the same rows as zone
        ' "2".
        Dim rowsLC1 = From row In TableLC1 Where row("Roof") = sRoof AndAlso row("Zone") = Left(Zone, 1)
        Dim rowsLC2 = From row In TableLC2 Where row("Roof") = sRoof AndAlso row("Zone") = Left(Zone, 1)
        Return {
            DoubleInterpolate(rowsLC1, "ht", Ht, "V", MainMenuGlobal.ASCE.Standard.V, WindSpeed),
            DoubleInterpolate(rowsLC2, "ht", Ht, "V", MainMenuGlobal.ASCE.Standard.V, WindSpeed)
        }.ToList
    End Function

End Class

''' <summary>
''' The wall figure covers zones 4 and 5 on all five roof types. It has no image name.
''' </summary>
<Serializable()>
Public Class A710_CC_Tbl30_7_2_Walls
    Inherits A710_CC_Fig30_4_1
    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = ""
        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope"},
            .ValidZoneTypes = {"4", "5"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True}
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Tbl30_7_2_Flat
    Inherits A710_CC_Fig30_6_1

    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = "A710_Table30_7_2_Flat"
        ' The flat figure applies to any of the five roof types when the slope is under 10
        ' degrees. This matches the "MONOSLOPE/FLAT" rows chosen in CalculatePressures.
        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope"},
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 10)},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True
    }
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Tbl30_7_2_Gabled
    Inherits A710_CC_Fig30_4_2b

    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = "A710_Table30_7_2_Gabled"
        ' The gabled figure is limited to gabled roofs up to a height of 160. Its zones come from
        ' A710_CC_Fig30_4_2b.
        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Gabled"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True
    }
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Tbl30_7_2_Monoslope
    Inherits A710_CC_Fig30_4_5a
    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = "A710_Table30_7_2_Monoslope"

        ' The inherited 2' and 3' zones have their geometry replaced with A716CC monoslope
        ' functions, which are passed "2" and "3". GetZone can return Nothing, so each replacement
        ' is guarded.
        Dim Zone2prime As CCZones = GetZone(Zones, "2'")
        If Zone2prime IsNot Nothing Then Zone2prime.DelegateGeometries = Function(x) A716CC.Monoslope5AZone2Prime(x, "2")

        Dim Zone3prime As CCZones = GetZone(Zones, "3'")
        If Zone3prime IsNot Nothing Then Zone3prime.DelegateGeometries = Function(x) A716CC.Monoslope5AZone3Prime(x, "3")

        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Monoslope"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True
    }
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Tbl30_7_2_Hipped
    Inherits A710_CC_Fig30_4_2b_Hipped27to45

    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = "A710_Table30_7_2_Hipped"
        ' The hipped figure reuses the zones of A710_CC_Fig30_4_2b_Hipped27to45 and only narrows
        ' the roof type to "Hipped".
        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Hipped"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True
    }
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Tbl30_7_2_Mansard
    Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Tbl}30.7-2"
        ImageName = "A710_Table30_7_2_Mansard"

        ' CCFigureBase supplies no zones here, so the mansard figure adds its own zones 1, 2 and
        ' 3. Each one draws its geometry with an A710CC Part4 mansard function.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = Function(x) A710CC.Part4MansardZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = Function(x) A710CC.Part4MansardZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = Function(x) A710CC.Part4MansardZone3(x)})


        Criteria = New ClsMethodCriteria With
        {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .ValidRoofTypes = {"Mansard"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
            .MustNotBeCustomRoof = True}
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Ch30Pt5
    Inherits CC_Ch30Pt5Base

    ''' <summary>
    ''' Part 5 registers these three A716 figures in its constructor. Its zone list is fixed and
    ''' does not depend on them.
    ''' </summary>
    Private Fig30_7_1 As New A716_CC_Fig30_7_1

    Private Fig30_7_2 As New A716_CC_Fig30_7_2

    Private Fig30_7_3 As New A716_CC_Fig30_7_3

    Public Sub New()

        Figures.Add(Fig30_7_1)

        Figures.Add(Fig30_7_2)

        Figures.Add(Fig30_7_3)

    End Sub

    Public Overrides Function GetZones() As IEnumerable(Of String)
        Return {"1", "2", "3"}
    End Function

    ''' <summary>
    ''' The picture depends on the current roof type name. "Troughed" and "Pitched" each have their
    ''' own image, and every other name falls back to Fig30_8_1.
    ''' </summary>
    Public Overrides Function CC_Image() As Image
        Select Case MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.RoofTypeName
            Case "Troughed"
                Return My.Resources.A710_Fig30_8_3
            Case "Pitched"
                Return My.Resources.A710_Fig30_8_2
            Case Else
                Return My.Resources.A710_Fig30_8_1
        End Select

    End Function

End Class

<Serializable()>
Public Class A710_CC_Ch30Pt6
    Inherits CC_Ch30Pt6Base

    ''' <summary>
    ''' Both part objects are built up front. AppurtenanceFigures hands out one of them depending on
    ''' the current height.
    ''' </summary>
    Private ReadOnly A710CCCh30Pt1 As New A710_CC_Ch30Pt1

    Private ReadOnly A710CCCh30Pt3 As New A710_CC_Ch30Pt3

    Public Overrides ReadOnly Property AppurtenanceFigures As CC_PartFigureBase
        Get
            ' The boundary at 60 is inclusive. For example, a height of 60 uses Part 1 figures and
            ' 61 uses Part 3 figures.
            If MainMenuGlobal.ASCE.Building.Ht <= 60 Then Return A710CCCh30Pt1 Else Return A710CCCh30Pt3
        End Get
    End Property

    Public Sub New()

        ' Selection here checks only the structure type: rooftop equipment or canopy.
        Method = New ClsMethod With {
            .Name = "Ch 30 Pt 6",
            .ToolTip = $"Applies to building appurtenances such as roof overhangs and parapets.",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection() From
             {
                                New ClsMethodCriteria With
                                    {
                                        .ValidStructureTypes = {"Rooftop Equipment", "Canopy"}
                                     }
             }
         }

    End Sub

    ''' <summary>
    ''' The zone list follows AppurtenanceFigures, so it changes when the building height crosses
    ''' 60.
    ''' </summary>
    Public Overrides Function GetZones() As IEnumerable(Of String)
        Return AppurtenanceFigures.GetZones()

    End Function

End Class
