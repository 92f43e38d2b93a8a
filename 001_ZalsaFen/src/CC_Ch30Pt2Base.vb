' Looks up simplified low-rise component-and-cladding net pressures from TablePressure by zone,
' roof slope, effective area and wind speed. Pnet30 fills the shared Pressures list with a "Max"
' lookup and then a "Min" lookup. Pdn30 and Pun30 take the largest and smallest of those entries.
' Pressure scales the chosen value by Lambda, Kzt and LF. Pnet30 must set AreaLocal and
' Interpolation before each BuildPressure call, because AddPressure reads both fields. The class
' also supplies figure images, warnings when the wind speed is outside the table range, and input
' echo values.
Imports System.Drawing
Imports ZalsaDex

<Serializable> Public Class CC_Ch30Pt2Base : Inherits CC_PartFigureBase : Implements ICC_LowRiseSimplified


    ''' <summary>
    ''' BuildPressure filters these rows on their Slope_Min, Slope_Max and Zone columns, and
    ''' AddPressure interpolates on an "Area" column.
    ''' </summary>
    Protected Property TablePressure As DataTable

    Public Sub New()
        ' Pressures is reused across calls, and Pnet30 clears it before each fill.
        Pressures = New List(Of Double)
    End Sub

#Region "Set up for Table Pressures"
    Protected Property Interpolation As String
    Protected Property WindSpeed As IEnumerable(Of Integer)
    Protected Property Pressures As List(Of Double)
    Protected Property AreaLocal As Units.Area

    ''' <summary>
    ''' True only when ASCE exists, its structure is named "Building" and the building type is not
    ''' "Open".
    ''' </summary>
    Protected Function IsValid() As Boolean
        Return ASCE IsNot Nothing AndAlso
              ASCE.Structure.Name = "Building" AndAlso
                 ASCE.Standard.Building.BuildingType.NotIn({"Open"})
    End Function
#End Region

    Public Overrides Function Figure() As String
        'Overrides the one in CC_PartFigureBase removing "Fig"
        Return Ref.Ch30.Part2.Figure.Replace($"{Ref.Fig}", "")
    End Function

    'EQ 30.2-1
    Public Overridable Function Lambda(Optional Ht_Override As Double = 0) As Units.Dimensionless Implements ICC_LowRiseSimplified.Lambda
        Dim lambdaValue As Double
        ' An override that is nonzero beyond a 0.0001 tolerance replaces the standard's height.
        ' Heights under 15 are raised to 15, so Ht = 10 reads the same factor as Ht = 15.
        Dim Ht = If(Not Ht_Override.IsZero(0.0001), Ht_Override, ASCE.Standard.Ht(Nothing))
        If Ht < 15 Then Ht = 15
        ' Heights above 60 fall outside the tables and return a flat 99 instead of a looked-up
        ' factor.
        If Ht > 60 Then
            Return Units.Dimensionless.From.Places2(99)
        Else
            ' Each exposure has its own table of height and factor pairs. An exposure other than
            ' B, C or D leaves lambdaValue at 0.
            Select Case ASCE.Standard.Exposure
                Case "B"
                    lambdaValue = InterpolateLinLin(Ht, {(0, 1), (15, 1), (20, 1), (25, 1), (30, 1), (35, 1.05), (40, 1.09), (45, 1.12), (50, 1.16), (55, 1.19), (60, 1.22)})
                Case "C"
                    lambdaValue = InterpolateLinLin(Ht, {(0, 1.21), (15, 1.21), (20, 1.29), (25, 1.35), (30, 1.4), (35, 1.45), (40, 1.49), (45, 1.53), (50, 1.56), (55, 1.59), (60, 1.62)})
                Case "D"
                    lambdaValue = InterpolateLinLin(Ht, {(0, 1.47), (15, 1.47), (20, 1.55), (25, 1.61), (30, 1.66), (35, 1.7), (40, 1.74), (45, 1.78), (50, 1.81), (55, 1.84), (60, 1.87)})
            End Select

            Return New Units.Dimensionless(Me, "λ", $"Ht & Exposure Adj Factor {Ref.Ch30.Part2.Figure.Subscript}") With {.SetDefaultValue = Units.Dimensionless.From.Places3(lambdaValue), .SetDefaultPlaces2 = True}
        End If
    End Function

    Public Overridable Function Pnet30(Zone As String, Area As Units.Area) As List(Of Double) Implements ICC_LowRiseSimplified.Pnet30
        ' The returned list is the shared Pressures field itself, so each call replaces the
        ' contents a previous caller received.
        Pressures.Clear()
        AreaLocal = Area

        Dim slope = ASCE.Standard.ActiveBuilding.Slope_Deg
        ' Slopes above 45° are read as 45°. Zones ending in "_OHS" use the "_OH" rows, so "3_OHS"
        ' becomes "3_OH".
        If slope > 45 Then slope = 45
        Zone = Zone.Replace("_OHS", "_OH")

        ' Zones 4 and 5 always use the zero-slope rows, whatever the roof slope.
        If Zone.In({"4", "5"}) Then slope = 0.0
        ' The base AddPressure adds one value per BuildPressure call, which gives a two-item list
        ' in Max, Min order.
        Interpolation = "Max"
        BuildPressure(slope, Zone)
        Interpolation = "Min"
        BuildPressure(slope, Zone)

        Return Pressures
    End Function

    Protected Sub BuildPressure(slope As Double, zone As String)

        ' A nonzero slope matches rows where Slope_Min < slope ≤ Slope_Max, so slope 7 picks a 0–7
        ' row rather than one starting at 7. A zero slope matches rows whose Slope_Min is zero.
        If slope.IsNotZero() Then
            Dim pressuresRows = From Temp As DataRow In TablePressure
                                Where Val(Temp.Item("Slope_Min")) < slope And Val(Temp.Item("Slope_Max")) >= slope And
                                    Temp.Item("Zone") = zone
            AddPressure(pressuresRows)
        Else
            Dim pressuresRows = From Temp As DataRow In TablePressure
                                Where Val(Temp.Item("Slope_Min")).IsZero(0.0001) And Val(Temp.Item("Slope_Max")) >= slope And
                                    Temp.Item("Zone") = zone

            AddPressure(pressuresRows)
        End If
    End Sub

    Protected Overridable Sub AddPressure(queryResults As EnumerableRowCollection(Of DataRow))
        ' Interpolates the matched rows on area in square feet and on the standard's V over the
        ' WindSpeed values. The lookup is prefixed with the current Interpolation text, "Max-" or
        ' "Min-".
        Pressures.Add(DoubleInterpolate(queryResults, "Area", CDbl(AreaLocal.SquareFeet), $"{Interpolation}-", ASCE.Standard.V, WindSpeed))
    End Sub

#Region "Figures and Tables"
    Public Overrides Function CC_Image() As Image

        ' Editions 7-05 and 7-10 use one image set and every other edition uses the second set.
        ' Gabled roofs switch to the steeper image above 7°.
        If ASCE?.Standard.CodeNameShort.In({"ASCE 7-05", "ASCE 7-10"}) Then
            Select Case ASCE.Building.CurrentRoofType.RoofTypeName
                Case "Flat"
                    Return My.Resources.A710_Fig30_5_1_Flat
                Case "Hipped"
                    Return My.Resources.A710_Fig30_5_1_Hipped
                Case "Gabled"
                    If ASCE.Building.Slope_Deg <= 7 Then
                        Return My.Resources.A710_Fig30_5_1_Gabled_Less7
                    Else
                        Return My.Resources.A710_Fig30_5_1_Gabled_Great7
                    End If
                Case Else
                    Return My.Resources.A710_Fig30_5_1_Gabled_Less7 'Doesn't really Happen
            End Select
        Else
            Select Case ASCE.Building.CurrentRoofType.RoofTypeName
                Case "Flat"
                    Return My.Resources.A716_Fig30_3_2A
                Case "Hipped"
                    Return My.Resources.A716_Fig30_4_1_Hipped
                Case "Gabled"
                    If ASCE.Building.Slope_Deg <= 7 Then
                        Return My.Resources.A716_Fig30_4_1_Gabled_Less7
                    Else
                        Return My.Resources.A716_Fig30_4_1_Gabled_Great7
                    End If
                Case Else
                    Return My.Resources.A716_Fig30_4_1_Gabled_Less7 'Doesn't really Happen
            End Select
        End If

    End Function

#End Region

    'EQ 30.2-2 Down is +
    Private Function Pdn30Value(CC As ClsCC) As Double
        Dim Pnet30 = Me.Pnet30(CC.Zone, CC.Area)
        ' An empty list returns 0 rather than calling Max on it.
        Return If(Pnet30.HasItems, Pnet30.Max, 0)
    End Function

    Public Overridable Function Pdn30(CC As ClsCC) As Units.WindPress Implements ICC_LowRiseSimplified.Pdn30
        ' The value comes through BaseOverrideGet, which calls Pdn30Value with this element's CC
        ' on the instance it receives.
        Return New Units.WindPress(Me, Html.Subscript("P", "dn30"), $"Down Press for Exp B @ 30 ft {Ref.Ch30.Part2.Figure.Subscript}") With {.BaseOverrideGet = Function(x As CC_Ch30Pt2Base) x.Pdn30Value(CC), .ToolTip = "Net pressure acting down based upon Exposure B at an elevation of 30 ft"}
    End Function

    'EQ 30.2-2 Up is -
    Private Function Pun30Value(CC As ClsCC) As Double
        Dim Pnet30 = Me.Pnet30(CC.Zone, CC.Area)
        Return If(Pnet30.HasItems, Pnet30.Min, 0)
    End Function

    Public Overridable Function Pun30(CC As ClsCC) As Units.WindPress Implements ICC_LowRiseSimplified.Pun30
        Return New Units.WindPress(Me, Html.Subscript("P", "un30"), $"Uplift Press for Exp B @ 30 ft {Ref.Ch30.Part2.Figure.Subscript}") With {.BaseOverrideGet = Function(x As CC_Ch30Pt2Base) x.Pun30Value(CC), .ToolTip = "Net pressure acting upward based upon Exposure B at an elevation of 30 ft"}
    End Function

    Protected Overridable Function Kzt() As Parameter
        ' Kzt is evaluated at 0.33 times the height Ht.
        Return ASCE.Standard.Kzt(0.33 * ASCE.Standard.Ht(Nothing))
    End Function

    Public Overridable Function Pressure(CC As ClsCC, IsUplift As Boolean) As Units.WindPress Implements ICC_LowRiseSimplified.Pressure
        ' Despite its name, this local holds the downward Pdn30 value when IsUplift is False.
        Dim Pun30 = If(IsUplift, Me.Pun30(CC), Me.Pdn30(CC))
        ' The result is λ·Kzt·P30·LF. For example, λ 1.21, Kzt 1.0, P30 −20 and LF 1.0 give −24.2.
        Return New Units.WindPress(Me, Html.Subscript("P", If(IsUplift, "min", "max")), $"{Lambda()}•{Kzt()}•{Pun30}•{LF()} {Ref.Ch30.Part2.Equation.Subscript}") With {.BaseOverrideGet = Function(x As CC_Ch30Pt2Base) x.Lambda().Value * x.Kzt().Value * Pun30.Value * x.LF().Value, .SetDefaultPsfKPa = True, .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}

    End Function

#Region "Warnings"

    Public Overrides Function GetWarnings() As ClsWarning_Collection
        Dim speed = ASCE?.Standard.V
        ' Compares V with the largest and smallest WindSpeed entries, and adds at most one
        ' extrapolation warning to the shared Warnings collection before returning it.
        If speed > WindSpeed.Max Then
            Warnings.Add($"V>{WindSpeed.Max} mph", $"Wind speed > {WindSpeed.Max} mph, Values Extrapolated from Figure {Figure()}", True)
        ElseIf speed < WindSpeed.Min Then
            Warnings.Add($"V<{WindSpeed.Min} mph", $"Wind speed < {WindSpeed.Min} mph, Values Are Extrapolated from Figure {Figure()}", True)
        End If
        Return Warnings
    End Function

#End Region

    Protected Overrides Function InputEchoParameters() As Entries
        Dim IEs As New Entries
        ' Echoes slope, λ and Kzt, then the entries from Calc_a(0), plus h02 and h06 when the roof
        ' is low-slope.
        IEs.AddRange({ActiveBuilding.Slope, Lambda(), Kzt()})
        IEs.AddRange(ASCE?.Standard?.Calc_a(0))
        If IsLowSlopeRoof() Then IEs.AddRange({h02, h06})
        Return IEs
    End Function

End Class
