' Computes simplified high-rise component-and-cladding pressures: a tabulated pressure is scaled
' by an exposure adjustment factor, a subclass-supplied reduction factor, Kzt, the overhang factor
' and LF, then held to the standard's minimum pressure. Use_Fig30_4_1 is the switch that makes
' Ptable, Pressures, EAF and Reference draw either on the low-rise simplified analysis or on the
' high-rise tabulated pressures, so these members stay consistent with each other. Subclasses must
' supply the reduction factor, its letter and CalculatePressures; the private interface members
' only forward to the protected ones. When IsValid fails, the pressure methods return an empty
' WindPress.
Imports ZalsaDex
Imports ZalsaDex.XMLResources
<Serializable> Public MustInherit Class CC_Ch30Pt4Base : Inherits CC_PartFigureBase : Implements ICC_HiRiseSimplified

#Region "Properties"


    ''' <summary>
    ''' Loaded once for all instances from the embedded resource and read by EAF_Fig30_4_1, which
    ''' interpolates on the "h" column within the exposure column.
    ''' </summary>
    Protected Shared ReadOnly Property DtLambda As DataTable = GetTable(My.Resources.A716_Table30_6_2_Lambda, "Row") 'Table 30-6.2
    ''' <summary>
    ''' True only for a structure named "Building" whose type is not "Open"; the null check on ASCE
    ''' short-circuits before any member access.
    ''' </summary>
    Protected Function IsValid() As Boolean

        Return ASCE IsNot Nothing AndAlso ASCE.Structure.Name = "Building" AndAlso ASCE.Standard.Building.BuildingType.NotIn("Open")
    End Function
    Public Overrides Function GetWarnings() As ClsWarning_Collection
        Return Warnings
    End Function
    Public MustOverride Function ReductionFactor(ByVal PressureSubscript As String, ByVal Zone As String, ByVal Area As Units.Area, ByVal IsUplift As Boolean) As Units.Dimensionless Implements ICC_HiRiseSimplified.ReductionFactor
    Public MustOverride Function ReductionFactorLetter(ByVal PressureSubscript As String, ByVal Zone As String, ByVal IsUplift As Boolean) As Units.String Implements ICC_HiRiseSimplified.ReductionFactorLetter
    Protected MustOverride Function CalculatePressures(Zone As String, Optional Ht As Double = 0) As List(Of Double)
    ''' <summary>
    ''' Explicit interface members forward to the protected methods, so callers through
    ''' ICC_HiRiseSimplified reach the subclass override.
    ''' </summary>
    Private Function ICC_HiRiseSimplified_CalculatePressures(Zone As String, Optional Ht As Double = 0) As List(Of Double) Implements ICC_HiRiseSimplified.CalculatePressures
        Return CalculatePressures(Zone, Ht)
    End Function
    Public Overrides Function SpecialNotesIEntry() As IEnumerable(Of IEntry)
        Dim SpecialNotes As New List(Of IEntry)
        With SpecialNotes
            ' Notes appear only for buildings with overhangs; at 60 ft or below the zone comes
            ' from the table and the pressure from the figure, above it both come from the table,
            ' with F_OH explained.
            If ActiveBuilding.Overhangs.Is_Overhang Then
                If ActiveBuilding.Ht <= 60 Then
                    .Add(New Parameter($"{Ref.Ch30.Part4.Section}", $"Overhang Use Zone in {Ref.Ch30.Part4.Table} & press from {Ref.Ch30.Part4.Figure}"))
                Else
                    .Add(New Parameter($"{Ref.Ch30.Part4.Section}", $"Overhangs Zone & Press from {Ref.Ch30.Part4.Table}"))
                    .Add(New Parameter($"{Html.Subscript("F", "OH")}", "Overhang Zones 1 & 2 multiplied by 1.0 & Zone 3 by 1.15"))
                End If
            End If
        End With
        Return SpecialNotes
    End Function
#End Region 'Properties

#Region "Inputs"

    ''' <summary>
    ''' EAF is echoed with IsParapet False, i.e. at building height, even though Pressure may use
    ''' parapet height.
    ''' </summary>
    Protected Overrides Function InputEchoParameters() As Entries
        Dim Inputs As New Entries
        With Inputs
            .AddRange(New IEntry() {
                      ActiveBuilding.Slope,
                      EAF(False)})
            .AddRange(ASCE?.Standard?.Calc_a(0))

            If IsLowSlopeRoof() Then .AddRange(New IEntry() {h02(), h06()})

            If ASCE?.Building?.BuildingType.In("Partially Enclosed") Then
                .Add(ASCE?.Building?.CurrentRoofType?.Zi)
                .Add(ASCE?.Standard.Qz(False, ASCE?.Building?.CurrentRoofType?.Zi.Feet.Value,
                      ASCE?.Standard?.UseSpecialExposureBCriteria, Html.Subscript("q", "zi")))
            End If
        End With
        Return Inputs
    End Function
#End Region 'Inputs

#Region "Calculations"

#Region "Pressure"

    Public Overridable Function Pressure(ByVal PressureSubscript As String, ByVal Zone As String, ByVal Area As Units.Area, ByVal IsUplift As Boolean, ByVal IsParapet As Boolean, Optional ByVal PressureVariable As String = Nothing) As Units.WindPress Implements ICC_HiRiseSimplified.Pressure
        If IsValid() = False Then
            Return New Units.WindPress
        End If
        Dim Ptable = Me.Ptable(PressureSubscript, Zone, Area, IsUplift, IsParapet)
        Dim RF As Units.Dimensionless = ReductionFactor(PressureSubscript, Zone, Area, IsUplift)
        Dim Kzt As Parameter = ASCE?.Standard?.Kzt(Ht(IsParapet:=IsParapet))
        Dim EAF = Me.EAF(IsParapet:=IsParapet)
        Dim LF As Double = ASCE.Standard.LF
        Dim FOH As Units.Dimensionless = Me.FOH(Zone)
        ' FOH enters through its two-place value; e.g. Ptable −50, EAF 0.751, RF 0.9, Kzt 1.0, FOH
        ' 1.0, LF 1.0 gives −33.795 psf.
        Dim Unit_Press As Double = Ptable.Psf.Value * EAF.Value * RF.Value * Kzt.Value * FOH.Places2 * LF
        ' Uplift keeps the more negative of the result and −minimum, other cases the larger of the
        ' result and +minimum; with a minimum of 16, −12 becomes −16 while −33.795 is kept.
        Dim Unit_Pressure As Double = If(IsUplift, {Unit_Press, -ASCE.Standard.MinimumPressCC.Value}.Min, {Unit_Press, ASCE.Standard.MinimumPressCC.Value}.Max)

        ' A non-Nothing PressureVariable replaces the default P label.
        Return New Units.WindPress(Me, If(PressureVariable, Html.Subscript("P", PressureSubscript)), String.Format("{0}•{1}•{2}•{3}•{4}•LF {5}", Ptable, EAF, RF, Kzt, FOH, Ref.Ch30.Part4.Equation.Subscript)) With {
                       .SetDefaultValue = Units.WindPress.From.Psf(Unit_Pressure),
                       .SetDefaultPsfKPa = True,
                       .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}
    End Function

    Protected Function Ptable(ByVal PressureSubscript As String, ByVal Zone As String, ByVal Area As Units.Area, ByVal IsUplift As Boolean, ByVal IsParapet As Boolean) As Units.WindPress
        If IsValid() = False Then
            Return New Units.WindPress
        End If
        ' Uplift takes the smallest candidate pressure for the zone and area, other cases the
        ' largest; the description names the same source that Reference returns.
        Return New Units.WindPress(Me, Html.Subscript("P", $"T{PressureSubscript}"), $"{If(IsUplift, "Min", "Max")} Pressure from {If(Use_Fig30_4_1(), Ref.Ch30.Part2.Figure, Ref.Ch30.Part4.Table)}") With {
                               .SetDefaultValue = Units.WindPress.From.Psf(If(IsUplift, Pressures(Zone, Area, IsParapet).Min, Pressures(Zone, Area, IsParapet).Max))}
    End Function
    Private Function ICC_HiRiseSimplified_Ptable(ByVal PressureSubscript As String, ByVal Zone As String, ByVal Area As Units.Area, ByVal IsUplift As Boolean, ByVal IsParapet As Boolean) As Units.WindPress Implements ICC_HiRiseSimplified.Ptable
        Return Ptable(PressureSubscript, Zone, Area, IsUplift, IsParapet)
    End Function

    ''' <summary>
    ''' The high-rise path ignores Area and uses only zone and height, while the low-rise path looks
    ''' up Pnet30 by zone and area.
    ''' </summary>
    Protected Function Pressures(ByVal Zone As String, ByVal Area As Units.Area, ByVal IsParapet As Boolean) As IEnumerable(Of Double)
        If Use_Fig30_4_1() = False Then
            Return ASCE?.Standard?.CCAnalysis?.CCHiRiseSimplified.CalculatePressures(Zone, Ht(IsParapet))
        End If
        Return ASCE?.Standard?.CCAnalysis?.CCLowRiseSimplified.Pnet30(Zone, Area)
    End Function

    Protected Function Ht(ByVal IsParapet As Boolean) As Double
        ' Parapet checks use the parapet height; everything else uses the building height.
        If IsParapet = False Then Return ASCE.Standard.Building.Ht Else Return ASCE.Standard.Building.HtParapet.Value
    End Function

    ''' <summary>
    ''' Only under ASCE 7-16 can this be true: height at or below 60 ft (0.01 tolerance) gives True;
    ''' above that, slopes of 7° or less give False and steeper roofs True. For example, 80 ft with
    ''' a 5° slope uses the high-rise tables.
    ''' </summary>
    Protected Overridable Function Use_Fig30_4_1() As Boolean
        If ASCE?.StandardName.NotIn("ASCE 7-16") Then
            Return False
        Else
            If ASCE?.Building.Ht.IsLessThanOrEqual(60, 0.01) Then
                Return True
            ElseIf ActiveBuilding.Slope_Deg <= 7 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function
    Private Function ICC_HiRiseSimplified_Use_Fig30_4_1() As Boolean Implements ICC_HiRiseSimplified.Use_Fig30_4_1
        Return Use_Fig30_4_1()
    End Function
    Protected Function EAF(ByVal IsParapet As Boolean) As Units.Dimensionless
        If Use_Fig30_4_1() Then
            Return EAF_Fig30_4_1(IsParapet)
        Else
            Return EAFSimplified(IsParapet)
        End If
    End Function
    Private Function ICC_HiRiseSimplified_EAF(ByVal IsParapet As Boolean) As Units.Dimensionless Implements ICC_HiRiseSimplified.EAF
        Return EAF(IsParapet)
    End Function

    ''' <summary>
    ''' Reached from EAF only when Use_Fig30_4_1 is False, so that path always interpolates;
    ''' exposures B and D interpolate on building height and any other exposure gives 1.0. For
    ''' example, exposure B at 65 ft lies between 0.751 and 0.76, giving 0.7555 before the
    ''' three-place setting.
    ''' </summary>
    Protected Function EAFSimplified(ByVal IsParapet As Boolean) As Units.Dimensionless
        If Use_Fig30_4_1() Then
            Return ASCE.Standard.CCAnalysis.CCLowRiseSimplified.Lambda(Ht(IsParapet))
        Else
            Dim EAF As Double
            Select Case ASCE.Standard.Exposure
                Case "B"
                    EAF = ValretroFunctions.InterpolateLinLin(ASCE.Standard.Building.Ht, {(0, 0.677), (15, 0.677), (20, 0.692), (30, 0.713), (40, 0.729), (50, 0.741), (60, 0.751),
                               (70, 0.76), (80, 0.768), (90, 0.775), (100, 0.781), (110, 0.786), (120, 0.792), (130, 0.796),
                               (140, 0.801), (150, 0.805), (160, 0.809)})
                Case "D"
                    EAF = ValretroFunctions.InterpolateLinLin(ASCE.Standard.Building.Ht, {(0, 1.214), (15, 1.214), (20, 1.201), (30, 1.183), (40, 1.171), (50, 1.161), (60, 1.154),
                               (70, 1.147), (80, 1.141), (90, 1.137), (100, 1.132), (110, 1.128), (120, 1.125), (130, 1.121),
                               (140, 1.118), (150, 1.116), (160, 1.113)})
                Case Else
                    EAF = 1.0
            End Select
            Return New Units.Dimensionless(Me, "EAF", $"Exposure Adjustment Fac {Ref.Ch30.Part4.Table.Subscript}") With {
                                   .SetDefaultValue = Units.Dimensionless.From.Places3(EAF),
                                   .SetDefaultPlaces3 = True}
        End If
    End Function


    ''' <summary>
    ''' Interpolates the shared lambda table at the chosen height within the column named by the
    ''' exposure letter.
    ''' </summary>
    Protected Function EAF_Fig30_4_1(ByVal IsParapet As Boolean) As Units.Dimensionless
        Dim EAF As Double = DtLambda.Interpolate("h", ASCE.Standard.Exposure, Ht(IsParapet))
        Return New Units.Dimensionless(Me, "EAF", $"Exposure Adjustment Fac {Ref.Ch30.Part4.Table.Subscript}") With {
                                   .SetDefaultValue = Units.Dimensionless.From.Places3(EAF),
                                   .SetDefaultPlaces3 = True}
    End Function

    Protected Function RF(ByVal PressureSubscript As String) As String
        Return $"{Html.Subscript("RF", PressureSubscript)}"
    End Function

    Public Overridable Function Reference() As String Implements ICC_HiRiseSimplified.Reference
        Return CStr(If(Use_Fig30_4_1(), Ref.Ch30.Part2.Figure, Ref.Ch30.Part4.Table))
    End Function

    Public Overrides Function GetZones() As IEnumerable(Of String)
        ' The core zones are "1", "2" and "3"; how the flag and Nothing argument shape the list is
        ' decided by CCHelper.
        Return CCHelper.GetCore({"1", "2", "3"}, Nothing, True)
    End Function


    ''' <summary>
    ''' Only the exact zone name "3_OH" gets 1.15; every other zone, including other overhang zones,
    ''' gets 1.0.
    ''' </summary>
    Public Overridable Function FOH(ByVal Zone As String) As Units.Dimensionless Implements ICC_HiRiseSimplified.FOH
        Return New Units.Dimensionless(Me, Html.Subscript("F", "OH"), "Overhang Factor: 1.15 for Zone 3_OH, 1.0 for all others") With {
                               .SetDefaultValue = Units.Dimensionless.From.Places2(If(Zone = "3_OH", 1.15, 1.0)),
                               .SetDefaultPlaces2 = True}
    End Function
#End Region 'pressure

#End Region 'Calc
End Class
