' Computes net pressure coefficients and the resulting design pressures for component and cladding
' zones on the roof of an open building. Pressure asks Cn for a coefficient, and Cn calls
' Calc_Cn_fig once at each of the two table angles around the roof slope, then interpolates
' between them. Calc_Cn_fig picks the table for the current roof type and hands it to NPC. NPC
' sorts the effective area into one of three categories using the length from GetNotationA, then
' reads the row that matches the wind flow, angle and category. Every step reads shared state
' through the inherited ASCE object, and Cn reports out-of-range slopes through Warnings.
Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable>
Public MustInherit Class CC_Ch30Pt5Base : Inherits CC_PartFigureBase : Implements ICC_Open

#Region "Subroutines"

    ''' <summary>
    ''' True only when an ASCE object exists, its structure is named "Building" and the building
    ''' type is "Open"; Cn returns an empty coefficient otherwise.
    ''' </summary>
    Protected Function IsValid() As Boolean

        Return ASCE IsNot Nothing AndAlso ASCE.Structure.Name = "Building" AndAlso ASCE.Standard.Building.BuildingType = "Open"

    End Function

    ''' <summary>
    ''' IsUplift picks the minimum (uplift) coefficient and labels the result Pmin; otherwise it
    ''' uses the maximum (downward) coefficient and labels it Pmax. The description string repeats
    ''' each factor so the formula appears with the number.
    ''' </summary>
    Protected Overridable Function Pressure(CC As ClsCC, IsUplift As Boolean) As WindPress Implements ICC_Open.Pressure

        Dim Qh = ASCE?.Standard?.Qh(False)
        Dim G = ASCE?.Standard?.G("", 1)
        Dim Cn = Me.Cn(CC, IsUplift)
        Dim Name = Html.Subscript("P", $"{If(IsUplift, "min", "max")}")

        ' For any standard other than these two, the pressure is Qh·G·Cn. For "ASCE 7-22" and "FBC
        ' 2023", Kd is also multiplied in, and it appears in the description as well.
        If ASCE?.StandardName?.NotIn({"ASCE 7-22", "FBC 2023"}) Then

            Dim p As New WindPress(Me, Name, $"Pressure: {Qh}•{G}•{Cn}  {Ref.Ch30.Open.CCEqn.Subscript}")

            ' The product is taken as psf, so Qh must already be in psf for the value to be right.
            p.SetDefaultValue = WindPress.From.Psf(Qh.Value * G.Value * Cn.Value)
            p.SetDefaultPsfKPa = True

            Return p

        Else

            Dim Kd = ASCE?.Standard?.Kd(True, "")
            Dim p As New WindPress(Me, Name, $"Pressure: {Qh}•{G}•{Kd}•{Cn}  {Ref.Ch30.Open.CCEqn.Subscript}")

            p.SetDefaultValue = WindPress.From.Psf(Qh.Value * G.Value * Kd.Value * Cn.Value)
            p.SetDefaultPsfKPa = True

            Return p

        End If

    End Function

    ''' <summary>
    ''' Both Pressure and callers of the interface use this. The result is the coefficient for one
    ''' zone and area at the building's roof slope, linearly interpolated between the tabulated
    ''' slope angles.
    ''' </summary>
    Protected Overridable Function Cn(CC As ClsCC, IsUplift As Boolean) As Dimensionless Implements ICC_Open.Cn

        If Not IsValid() Then Return New Dimensionless

        Dim θ = ASCE.Standard.Building.Slope_Deg
        Dim Value As Double

        ' Above 45° there is no table row. A warning keyed by the figure reference is raised, and
        ' ±99 is returned in place of a real coefficient.
        If θ > 45 Then
            Warnings?.Add($"{Reference()} Slope > 45", $"θ > 45° which exceeds table limits", True)
            Value = If(IsUplift, -99, 99)
        Else

            ' These are the only angles the tables hold. θ1 and θ2 are the bracketing entries
            ' passed to the lookups below, so each lookup angle matches a row exactly.
            Dim θa() = {0, 7.5, 15, 30, 45}
            Dim θ1 = θa.ItemLower(θ)
            Dim θ2 = θa.ItemUpper(θ)
            Dim Min1, Max1, Min2, Max2 As Double

            ' Each call fills one angle's min/max pair through ByRef. Any zone other than "1", "2"
            ' or "3", or a missing row, leaves both at Double.MaxValue.
            Calc_Cn_fig(CC.Zone, CC.Area.SquareFeet, θ1, Min1, Max1)
            Calc_Cn_fig(CC.Zone, CC.Area.SquareFeet, θ2, Min2, Max2)

            ' Example: a Clear monoslope at θ = 20 in the first area category for zone "3" uses θ1
            ' = 15 and θ2 = 30. That gives vMax = 3.6 + (5/15)·(5.2 − 3.6) ≈ 4.133 and vMin = −3.8
            ' + (5/15)·(−5.0 + 3.8) = −4.2.
            Dim vMax = Interpolate_LinLin(θ1, θ, θ2, Max1, Max2, True)
            Dim vMin = Interpolate_LinLin(θ1, θ, θ2, Min1, Min2, True)

            Value = If(IsUplift, vMin, vMax)

        End If

        ' The label is Cnu for uplift or Cnd for downward, and the description carries the figure
        ' reference for the current roof type.
        Dim Result As New Dimensionless(Me, Html.Subscript("C", $"n{If(IsUplift, "u", "d")}"), $"Net {If(IsUplift, "Uplift", "Down")} Pressure Coefficient {Html.Subscript(Reference())}")

        ' The value is stored with three decimal places, matching SetDefaultPlaces3.
        Result.SetDefaultValue = Dimensionless.From.Places3(Value)
        Result.SetDefaultPlaces3 = True

        Return Result

    End Function

    ''' <summary>
    ''' This only chooses the table; the area category, wind-flow match and zone lookup all happen
    ''' in NPC. Any roof type name other than "Open Monoslope" or "Troughed" falls through to the
    ''' pitched table.
    ''' </summary>
    Protected Overridable Sub Calc_Cn_fig(Zone As String,
                                          Area As Double,
                                          Angle As Double,
                                          ByRef CnMin As Double,
                                          ByRef CnMax As Double)

        Select Case ASCE.Building.CurrentRoofType.RoofTypeName

            Case "Open Monoslope"

                ' Columns per row are: wind flow, angle, area category, zone 3 max/min, zone 2
                ' max/min and zone 1 max/min. In every table, zone 3 equals zone 2 in the Second
                ' category, and all three zones are equal in the Third category.
                NPC(Angle, Area, Zone, CnMin, CnMax,
                    {("Clear", 0, "First", 2.4, -3.3, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Second", 1.8, -1.7, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Third", 1.2, -1.1, 1.2, -1.1, 1.2, -1.1),
                     ("Clear", 7.5, "First", 3.2, -4.2, 2.4, -2.1, 1.6, -1.4),
                     ("Clear", 7.5, "Second", 2.4, -2.1, 2.4, -2.1, 1.6, -1.4),
                     ("Clear", 7.5, "Third", 1.6, -1.4, 1.6, -1.4, 1.6, -1.4),
                     ("Clear", 15, "First", 3.6, -3.8, 2.7, -2.9, 1.8, -1.9),
                     ("Clear", 15, "Second", 2.7, -2.9, 2.7, -2.9, 1.8, -1.9),
                     ("Clear", 15, "Third", 1.8, -1.9, 1.8, -1.9, 1.8, -1.9),
                     ("Clear", 30, "First", 5.2, -5.0, 3.9, -3.8, 2.6, -2.5),
                     ("Clear", 30, "Second", 3.9, -3.8, 3.9, -3.8, 2.6, -2.5),
                     ("Clear", 30, "Third", 2.6, -2.5, 2.6, -2.5, 2.6, -2.5),
                     ("Clear", 45, "First", 5.2, -4.6, 3.9, -3.5, 2.6, -2.3),
                     ("Clear", 45, "Second", 3.9, -3.5, 3.9, -3.5, 2.6, -2.3),
                     ("Clear", 45, "Third", 2.6, -2.3, 2.6, -2.3, 2.6, -2.3),
                     ("Obstructed", 0, "First", 1.0, -3.6, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2),
                     ("Obstructed", 7.5, "First", 1.6, -5.1, 1.2, -2.6, 0.8, -1.7),
                     ("Obstructed", 7.5, "Second", 1.2, -2.6, 1.2, -2.6, 0.8, -1.7),
                     ("Obstructed", 7.5, "Third", 0.8, -1.7, 0.8, -1.7, 0.8, -1.7),
                     ("Obstructed", 15, "First", 2.4, -4.2, 1.8, -3.2, 1.2, -2.1),
                     ("Obstructed", 15, "Second", 1.8, -3.2, 1.8, -3.2, 1.2, -2.1),
                     ("Obstructed", 15, "Third", 1.2, -2.1, 1.2, -2.1, 1.2, -2.1),
                     ("Obstructed", 30, "First", 3.2, -4.6, 2.4, -3.5, 1.6, -2.3),
                     ("Obstructed", 30, "Second", 2.4, -3.5, 2.4, -3.5, 1.6, -2.3),
                     ("Obstructed", 30, "Third", 1.6, -2.3, 1.6, -2.3, 1.6, -2.3),
                     ("Obstructed", 45, "First", 4.2, -3.8, 3.2, -2.9, 2.1, -1.9),
                     ("Obstructed", 45, "Second", 3.2, -2.9, 3.2, -2.9, 2.1, -1.9),
                     ("Obstructed", 45, "Third", 2.1, -1.9, 2.1, -1.9, 2.1, -1.9)})

            ' The troughed table has the same layout as the monoslope table. It shares identical
            ' Clear rows at 0° but differs at the other angles.
            Case "Troughed"

                NPC(Angle, Area, Zone, CnMin, CnMax,
                    {("Clear", 0, "First", 2.4, -3.3, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Second", 1.8, -1.7, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Third", 1.2, -1.1, 1.2, -1.1, 1.2, -1.1),
                     ("Clear", 7.5, "First", 2.4, -3.3, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 7.5, "Second", 1.8, -1.7, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 7.5, "Third", 1.2, -1.1, 1.2, -1.1, 1.2, -1.1),
                     ("Clear", 15, "First", 2.2, -2.2, 1.7, -1.7, 1.1, -1.1),
                     ("Clear", 15, "Second", 1.7, -1.7, 1.7, -1.7, 1.1, -1.1),
                     ("Clear", 15, "Third", 1.1, -1.1, 1.1, -1.1, 1.1, -1.1),
                     ("Clear", 30, "First", 1.8, -2.6, 1.4, -2.0, 0.9, -1.3),
                     ("Clear", 30, "Second", 1.4, -2.0, 1.4, -2.0, 0.9, -1.3),
                     ("Clear", 30, "Third", 0.9, -1.3, 0.9, -1.3, 0.9, -1.3),
                     ("Clear", 45, "First", 1.6, -2.2, 1.2, -1.7, 0.8, -1.1),
                     ("Clear", 45, "Second", 1.2, -1.7, 1.2, -1.7, 0.8, -1.1),
                     ("Clear", 45, "Third", 0.8, -1.1, 0.8, -1.1, 0.8, -1.1),
                     ("Obstructed", 0, "First", 1.0, -3.6, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2),
                     ("Obstructed", 7.5, "First", 1.0, -4.8, 0.8, -2.4, 0.5, -1.6),
                     ("Obstructed", 7.5, "Second", 0.8, -2.4, 0.8, -2.4, 0.5, -1.6),
                     ("Obstructed", 7.5, "Third", 0.5, -1.6, 0.5, -1.6, 0.5, -1.6),
                     ("Obstructed", 15, "First", 1.0, -2.4, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 15, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 15, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2),
                     ("Obstructed", 30, "First", 1.0, -2.8, 0.8, -2.1, 0.5, -1.4),
                     ("Obstructed", 30, "Second", 0.8, -2.1, 0.8, -2.1, 0.5, -1.4),
                     ("Obstructed", 30, "Third", 0.5, -1.4, 0.5, -1.4, 0.5, -1.4),
                     ("Obstructed", 45, "First", 1.0, -2.4, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 45, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 45, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2)})

            ' The pitched table, used as the fallback, has the same row layout as the two tables
            ' above.
            Case Else 'Pitched

                NPC(Angle, Area, Zone, CnMin, CnMax,
                    {("Clear", 0, "First", 2.4, -3.3, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Second", 1.8, -1.7, 1.8, -1.7, 1.2, -1.1),
                     ("Clear", 0, "Third", 1.2, -1.1, 1.2, -1.1, 1.2, -1.1),
                     ("Clear", 7.5, "First", 2.2, -3.6, 1.7, -1.8, 1.1, -1.2),
                     ("Clear", 7.5, "Second", 1.7, -1.8, 1.7, -1.8, 1.1, -1.2),
                     ("Clear", 7.5, "Third", 1.1, -1.2, 1.1, -1.2, 1.1, -1.2),
                     ("Clear", 15, "First", 2.2, -2.2, 1.7, -1.7, 1.1, -1.1),
                     ("Clear", 15, "Second", 1.7, -1.7, 1.7, -1.7, 1.1, -1.1),
                     ("Clear", 15, "Third", 1.1, -1.1, 1.1, -1.1, 1.1, -1.1),
                     ("Clear", 30, "First", 2.6, -1.8, 2.0, -1.4, 1.3, -0.9),
                     ("Clear", 30, "Second", 2.0, -1.4, 2.0, -1.4, 1.3, -0.9),
                     ("Clear", 30, "Third", 1.3, -0.9, 1.3, -0.9, 1.3, -0.9),
                     ("Clear", 45, "First", 2.2, -1.6, 1.7, -1.2, 1.1, -0.8),
                     ("Clear", 45, "Second", 1.7, -1.2, 1.7, -1.2, 1.1, -0.8),
                     ("Clear", 45, "Third", 1.1, -0.8, 1.1, -0.8, 1.1, -0.8),
                     ("Obstructed", 0, "First", 1.0, -3.6, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 0, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2),
                     ("Obstructed", 7.5, "First", 1.0, -5.1, 0.8, -2.6, 0.5, -1.7),
                     ("Obstructed", 7.5, "Second", 0.8, -2.6, 0.8, -2.6, 0.5, -1.7),
                     ("Obstructed", 7.5, "Third", 0.5, -1.7, 0.5, -1.7, 0.5, -1.7),
                     ("Obstructed", 15, "First", 1.0, -3.2, 0.8, -2.4, 0.5, -1.6),
                     ("Obstructed", 15, "Second", 0.8, -2.4, 0.8, -2.4, 0.5, -1.6),
                     ("Obstructed", 15, "Third", 0.5, -1.6, 0.5, -1.6, 0.5, -1.6),
                     ("Obstructed", 30, "First", 1.0, -2.4, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 30, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 30, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2),
                     ("Obstructed", 45, "First", 1.0, -2.4, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 45, "Second", 0.8, -1.8, 0.8, -1.8, 0.5, -1.2),
                     ("Obstructed", 45, "Third", 0.5, -1.2, 0.5, -1.2, 0.5, -1.2)})

        End Select

    End Sub

    ''' <summary>
    ''' Both outputs are ByRef and are always overwritten: they are either the matched row's values
    ''' or Double.MaxValue when nothing matches. The row is chosen by three keys (wind flow, angle
    ''' and area category), and zone then picks the column pair.
    ''' </summary>
    Protected Sub NPC(Angle As Double, area As Double, zone As String, ByRef CnMin As Double, ByRef CnMax As Double,
                      list As IEnumerable(Of (Condition As String, Angle As Double, AreaCat As String, CnMax As Double, CnMin As Double, Trough1 As Double, Trough2 As Double, RestMax As Double, RestMin As Double)))

        Dim EWA As Double, Fig As String
        Dim AreaCat As String

        ' DirectCast requires the current roof type to implement IRoofTypeOpen; otherwise it
        ' throws InvalidCastException. WindFlow must equal "Clear" or "Obstructed" exactly to
        ' match any row.
        Fig = DirectCast(ASCE.Standard.Building.CurrentRoofType, IRoofTypeOpen).WindFlow
        EWA = GetNotationA(ASCE.Standard.Building)

        ' Double.MaxValue serves as the no-match value for both bounds, including for zones
        ' outside "1" to "3".
        CnMax = Double.MaxValue
        CnMin = Double.MaxValue

        ' The boundaries compare area with a² and 4a². Example: with a = 3, area 9 is First, area
        ' 20 is Second (9 < 20 ≤ 36), and area 40 is Third.
        If area <= EWA ^ 2 Then

            AreaCat = EWAs.First

        ElseIf area > 4 * EWA ^ 2 Then

            AreaCat = EWAs.Third

        Else

            AreaCat = EWAs.Second

        End If

        ' The angle is compared with a 0.01 tolerance instead of exact equality. Wind flow and
        ' area category must match the row's strings exactly.
        Dim Match As Func(Of (Condition As String, Angle As Double, AreaCat As String, CnMax As Double, CnMin As Double, Trough1 As Double, Trough2 As Double, RestMax As Double, RestMin As Double), Boolean) =
            Function(x) x.Condition = Fig AndAlso x.Angle.IsEqual(Angle, 0.01) AndAlso x.AreaCat = AreaCat

        ' When several rows match, only the first one is used.
        If list.Any(Match) Then

            With list.First(Match)

                Select Case zone

                    Case "3"

                        CnMax = .CnMax
                        CnMin = .CnMin

                    Case "2"

                        CnMax = .Trough1
                        CnMin = .Trough2

                    Case "1"

                        CnMax = .RestMax
                        CnMin = .RestMin

                End Select

            End With

        End If

    End Sub

    ''' <summary>
    ''' The returned length is in the same units as the building dimensions. Cn passes the area in
    ''' square feet, and the floor of 3 is in feet. Example: least dimension 50 and height 20 give
    ''' min(5, 8) = 5, then max(5, 2, 3) = 5. Least dimension 20 and height 5 give min(2, 2) = 2,
    ''' raised to the floor of 3.
    ''' </summary>
    Protected Function GetNotationA(Building As ClsBuilding) As Double

        'a is taken as 10% of least horizontal dimension or 0.4h, whichever is smaller,
        'but not less than either 4% of least horizontal dimension or 3 ft (0.9 m).

        Return {{0.1 * Building.Least_Hor_Dim, 0.4 * Building.Ht(Nothing)}.Min, 0.04 * Building.Least_Hor_Dim, 3}.Max

    End Function

    ''' <summary>
    ''' This uses the same roof type split as Calc_Cn_fig, so the cited figure matches the table
    ''' that was used. Cn uses the string in its warning key and in the coefficient description.
    ''' </summary>
    Public Function Reference() As String Implements ICC_Open.Reference

        Select Case ASCE?.Building.CurrentRoofType.RoofTypeName

            Case "Open Monoslope"

                Return Ref.Ch30.Open.Monoslope

            Case "Troughed"

                Return Ref.Ch30.Open.Troughed

            Case Else

                Return Ref.Ch30.Open.Pitched

        End Select

    End Function

    ''' <summary>
    ''' These string values must match the third element of every table row exactly; NPC assigns one
    ''' of them as the area category.
    ''' </summary>
    Protected Structure EWAs
        Const First = "First"
        Const Second = "Second"
        Const Third = "Third"
    End Structure

#End Region

End Class
