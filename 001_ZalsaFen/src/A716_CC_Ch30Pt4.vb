' Computes component and cladding pressures for enclosed buildings under the "Ch 30 Pt 4" method.
' The constructor registers seven Table 30.6-2 figure objects and the method's eligibility
' criteria. GetZones lists zone names from the roof slope and roof type. CalculatePressures
' filters two shared load-case tables by roof and zone, then interpolates on height and V.
' ReductionFactor turns the letter from ReductionFactorLetter into a factor based on tributary
' area. Every method reads the building from MainMenuGlobal when it is called, so results follow
' whatever building is current at that time.
Imports ZalsaDex

<Serializable> _
Public Class A716_CC_Ch30Pt4
    Inherits CC_Ch30Pt4Base

#Region "Static Variables"
    ''' <summary>
    ''' Grid of V values passed to DoubleInterpolate in CalculatePressures for both tables; it is a
    ''' per-instance property even though it sits in this region.
    ''' </summary>
    Private Property WindSpeed As IEnumerable(Of Integer) = {110, 115, 120, 130, 140, 150, 160, 180, 200}

    ''' <summary>
    ''' Tbl30_6_2 (lc1) (ht vs. V)
    ''' </summary>
    Private Shared ReadOnly Property TableLC1 As DataTable = XMLResources.GetTable(My.Resources.A716_Table30_6_2LoadCase1, "Calc_Press")
    ''' <summary>
    ''' Tbl30_6_2 (lc2) (ht vs. V)
    ''' </summary>
    Private Shared ReadOnly Property TableLC2 As DataTable = XMLResources.GetTable(My.Resources.A716_Table30_6_2LoadCase2, "Calc_Press")
#End Region

#Region "Figures"
    ''' <summary>
    ''' Tbl 30.6-2 Walls
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Walls As New A716_CC_Tbl30_6_2_Walls

    ''' <summary>
    ''' Tbl 30.6-2 Flat Less 60
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Flat_Less60 As New A716_CC_Tbl30_6_2_Flat_Less60

    ''' <summary>
    ''' Tbl 30.6-2 Flat Greater 60
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Flat_Greater60 As New A716_CC_Tbl30_6_2_Flat_Greater60

    ''' <summary>
    ''' Tbl 30.6-2 Monoslope
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Monoslope As New A716_CC_Tbl30_6_2_Monoslope

    ''' <summary>
    ''' Tbl 30.6-2 Gabled
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Gabled As New A716_CC_Tbl30_6_2_Gabled

    ''' <summary>
    ''' Tbl 30.6-2 Hipped
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Hipped As New A716_CC_Tbl30_6_2_Hipped

    ''' <summary>
    ''' Tbl 30.6-2 Mansard
    ''' </summary>
    ''' <returns></returns>
    Private Property Tbl30_6_2_Mansard As New A716_CC_Tbl30_6_2_Mansard
#End Region

    ''' <summary>
    ''' Adds the figures in a fixed order and then attaches the method definition. The only height
    ''' test in these criteria is h ≤ 160 ft, and custom roofs are rejected.
    ''' </summary>
    Public Sub New()
        Figures.Add(Tbl30_6_2_Walls)
        Figures.Add(Tbl30_6_2_Flat_Less60)
        Figures.Add(Tbl30_6_2_Flat_Greater60)
        Figures.Add(Tbl30_6_2_Monoslope)
        Figures.Add(Tbl30_6_2_Gabled)
        Figures.Add(Tbl30_6_2_Hipped)
        Figures.Add(Tbl30_6_2_Mansard)

        '7) Check Height of Building based upon Structure Type
        Dim Criteria As New ClsMethodCriteriaCollection From {
            New ClsMethodCriteria With { _
               .ValidStructureTypes = {"Building"},
               .ValidBuildingTypes = {"Enclosed"},
               .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Mansard", "L-Shaped"},
               .HtCriteria = New ClsValueCriteriaCollection From {
                   New ClsValueCriteria("<=", 160)
               },
               .MustNotBeCustomRoof = True
            }
       }

        'Check Method Criteria
        Method = New ClsMethod With {
            .Name = "Ch 30 Pt 4",
            .ToolTip = "Applies to an enclosed building that has a mean roof height 60 ft [18.3 m] < h ≤ 160 ft [48.8 m] with roof type of flat roof, gable roof, hip roof, monoslope roof, or mansard roof. If h ≤ 60 ft [18.3 m] then roof pressures shall be obtained from Part 2 and Fig 30.4-1.",
            .MethodCriteriaCol = Criteria
        }
    End Sub

    ''' <summary>
    ''' Get list of Zone Names.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function GetZones() As IEnumerable(Of String)
        ' Any roof at 7° or less uses the flat zone set, whatever its roof type. Above 7°, Flat
        ' and L-Shaped roofs fall to Case Else and get a single empty zone name.
        If MainMenuGlobal.ASCE.Standard.Building.Slope_Deg() <= 7 Then
            Return CCHelper.GetCore({"1", "1'", "2", "3"})
        Else
            Select Case MainMenuGlobal.ASCE.Standard.Building.RoofType
                Case "Gabled"
                    Return CCHelper.GetCore({"1", "2e", "2n", "2r", "3e", "3r"})

                Case "Mansard"
                    Return CCHelper.GetCore({"1", "1'", "2e", "2n", "2r", "3e", "3r"})

                Case "Hipped"
                    Return CCHelper.GetCore({"1", "2e", "2r", "3"})

                Case "Monoslope"
                    Return CCHelper.GetCore({"1", "2", "3"})

                Case Else
                    Return {""}
            End Select
        End If
    End Function

    ''' <summary>
    ''' Reduction Factor Letter used to determine Reduction Factor
    ''' </summary>
    ''' <param name="PressureSubscript"></param>
    ''' <param name="Zone"></param>
    ''' <param name="IsUplift"></param>
    ''' <returns></returns>
    Public Overrides Function ReductionFactorLetter(PressureSubscript As String, Zone As String, IsUplift As Boolean) As Units.String
        ' Both letters default to "N/A". A slope above 7° on a zone without "OH" matches neither
        ' branch, so it keeps "N/A". Zone "4" on a 5° Flat roof gives uplift "C" and downward "D".
        Dim sUplift = "N/A"
        Dim sDown = "N/A"
        ' Only the first character selects the case, so "1'" maps like "1", and "2e", "2n" and
        ' "2r" map like "2".
        Dim z = Left(Zone, 1)
        If Zone IsNot Nothing Then
            ' Overhang zones are matched by the first digit they contain, checked in the order 1
            ' to 5, whatever the slope; "OH3" gives "B" for both directions.
            If Not Zone.Contains("OH") Then
                If MainMenuGlobal.ASCE.Standard.Building.Slope_Deg() <= 7 And MainMenuGlobal.ASCE.Standard.Building.RoofType.In({"Flat", "Gabled", "Hipped", "Mansard"}) Then
                    Select Case z
                        Case "1"
                            sUplift = "D"
                            sDown = "N/A"
                        Case "2"
                            sUplift = "D"
                            sDown = "N/A"
                        Case "3"
                            sUplift = "D"
                            sDown = "N/A"
                        Case "4"
                            sUplift = "C"
                            sDown = "D"
                        Case "5"
                            sUplift = "E"
                            sDown = "D"
                    End Select
                ElseIf MainMenuGlobal.ASCE.Standard.Building.Slope_Deg() <= 7 And MainMenuGlobal.ASCE.Standard.Building.RoofType.In({"Monoslope"}) Then
                    Select Case z
                        Case "1"
                            sUplift = "C"
                            sDown = "A"
                        Case "2"
                            sUplift = "C"
                            sDown = "B"
                        Case "3"
                            sUplift = "C"
                            sDown = "D"
                        Case "4"
                            sUplift = "D"
                            sDown = "C"
                        Case "5"
                            sUplift = "D"
                            sDown = "E"
                    End Select
                End If
            Else
                If Zone.Contains("1") Then
                    sUplift = "A"
                    sDown = "A"
                ElseIf Zone.Contains("2") Then
                    sUplift = "A"
                    sDown = "A"
                ElseIf Zone.Contains("3") Then
                    sUplift = "B"
                    sDown = "B"
                ElseIf Zone.Contains("4") Then
                    sUplift = "N/A"
                    sDown = "N/A"
                ElseIf Zone.Contains("5") Then
                    sUplift = "N/A"
                    sDown = "N/A"
                End If
            End If
        End If

        ' When Use_Fig30_4_1 returns True, it overrides every zone so that both letters become
        ' "N/A".
        If Use_Fig30_4_1() Then
            sUplift = "N/A"
            sDown = "N/A"
        End If

        ' The label comes from RF with the subscript plus "Ltr". Value takes the uplift or
        ' downward letter depending on IsUplift.
        Return New Units.String(
            Me,
            $"{RF($"{PressureSubscript}Ltr")}",
            $"Reduction Factor Letter {Ref.Ch30.Part4.Table.Subscript()}"
        ) With {.Value = If(IsUplift, sUplift, sDown)}
    End Function

    ''' <summary>
    ''' Reduction Factor for cases with Pl &lt; 16sf.
    ''' </summary>
    ''' <param name="PressureSubscript"></param>
    ''' <param name="Zone">Zone Number used to determine Reduction Factor (Nominal Area).</param>
    ''' <param name="Area"></param>
    ''' <param name="IsUplift"></param>
    ''' <returns>Reduction Factor.</returns>
    Public Overrides Function ReductionFactor(PressureSubscript As String, Zone As String, Area As Units.Area, IsUplift As Boolean) As Units.Dimensionless
        Dim factor As Double = 1

        ' Letters B to E call ChartVal with an area span of 10 to 500 sq ft. The factor runs from
        ' 1 down to the letter's end value: B 0.9, C 0.8, D 0.7, E 0.6. "A", "N/A" and any other
        ' letter keep 1.
        Select Case ReductionFactorLetter(PressureSubscript, Zone, IsUplift).Value
            Case "A"
                factor = 1
            Case "B"
                factor = ChartVal(10, Area.SquareFeet, 500, 1, 0.9)
            Case "C"
                factor = ChartVal(10, Area.SquareFeet, 500, 1, 0.8)
            Case "D"
                factor = ChartVal(10, Area.SquareFeet, 500, 1, 0.7)
            Case "E"
                factor = ChartVal(10, Area.SquareFeet, 500, 1, 0.6)
            Case Else
                factor = 1
        End Select

        ' This repeats the Figure 30.4-1 override so that the factor stays at 1 even if the letter
        ' logic changes.
        If Use_Fig30_4_1() Then factor = 1

        ' The factor is stored through Places3 as the default value and labeled with the pressure
        ' subscript.
        Return New Units.Dimensionless(
            Me,
            RF(PressureSubscript),
            $"Reduction Factor for {Html.Subscript("P", PressureSubscript)}"
        ) With {
            .SetDefaultValue = Units.Dimensionless.From.Places3(factor),
            .SetDefaultPlaces3 = True
        }
    End Function

    ''' <summary>
    ''' Calculate Pressures at Roof and Side Wall Zone for given a Zone Value.
    ''' </summary>
    ''' <param name="Zone"></param>
    ''' <returns></returns>
    Protected Overrides Function CalculatePressures(Zone As String, Optional Ht As Double = 0) As List(Of Double)
        ' A height of zero means "not supplied", so the current building's mean height is used in
        ' its place.
        If Ht.IsZero() Then Ht = MainMenuGlobal.ASCE.Standard.Building.Ht()
        Dim roofType = MainMenuGlobal.ASCE.Standard.Building.RoofType
        ' Gabled, hipped and mansard roofs at 7° or less read the table rows labeled "Flat". Both
        ' operands of And are evaluated.
        If roofType.In({"Gabled", "Hipped", "Mansard"}) And MainMenuGlobal.ASCE.Standard.Building.Slope_Deg() <= 7 Then
            roofType = "Flat"
        End If

        ' Rows are matched on the zone's first character, so primed and lettered zones share rows
        ' with their base digit.
        Dim nonPressureCol = TableLC1.AsEnumerable.Where(Function(row) row("Roof") = roofType AndAlso row("Zone") = Left(Zone, 1))
        Dim pressureCol = TableLC2.AsEnumerable.Where(Function(row) row("Roof") = roofType AndAlso row("Zone") = Left(Zone, 1))

        ' The list always has two entries: the first comes from TableLC1 and the second from
        ' TableLC2. Each is interpolated across "ht" at Ht and across "V" at the standard's V over
        ' the WindSpeed grid.
        Return {
                ValretroFunctions.DoubleInterpolate(nonPressureCol, "ht", Ht, "V", MainMenuGlobal.ASCE.Standard.V, WindSpeed),
                ValretroFunctions.DoubleInterpolate(pressureCol, "ht", Ht, "V", MainMenuGlobal.ASCE.Standard.V, WindSpeed)
                }.ToList
    End Function

    Public Overrides Function SpecialNotesIEntry() As IEnumerable(Of IEntry)
        Dim returnList As New List(Of IEntry)
        With returnList
            ' The overhang note is added only when the height is at most 60. This check reads
            ' MainMenuGlobal.ASCE.Building, unlike the other methods, which read
            ' ASCE.Standard.Building.
            If MainMenuGlobal.ASCE.Building.Ht().IsLessThanOrEqual(60) Then
                .Add(New Parameter("Overhang", $"Overhangs follow {Ref.Ch30.Overhang.Ref}"))
            End If
            ' This note is always added, so the list is never empty.
            .Add(New Parameter("Use h", "Pressures Based upon Mean Building Height"))
        End With
        Return returnList
    End Function

End Class
