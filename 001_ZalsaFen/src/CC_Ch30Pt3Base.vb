' Computes component-and-cladding wind pressure on a surface, choosing one of three formula shapes
' by the active standard: a plain qh·GCp − qi·GCpi form, a tornado form with Kt, Kv and GCpit, and
' a form that applies Kd to both terms. Pressure reads the external velocity pressure, asks the qi
' property for the internal pressure, and picks the uplift or downward GCp of the element. The
' remaining overrides feed the report with warnings, a note and the echoed inputs.
Imports ZalsaDex

<Serializable> Public Class CC_Ch30Pt3Base : Inherits CC_PartFigureBase : Implements ICC_HiRise

    Public Overrides Function Figure() As String
        Return Ref.Ch30.Part3.Figure.Replace(String.Format("{0}", Ref.Fig), "")
    End Function

    Public Overridable Function Pressure(ByVal CC As ClsCC, ByVal IsUplift As Boolean, ByVal IsFloor As Boolean) As Units.WindPress Implements ICC_HiRise.Pressure

        ' True for every non-wall element and for walls only in the uplift case, so a wall checked
        ' for downward pressure gets the label q_z while every other case is labelled q_h.
        Dim IsValid As Boolean = Not CC.IsWall OrElse
                     (CC.IsWall AndAlso IsUplift)
        Dim qh As Parameter = ASCE?.Standard?.Qz(IsValid, CC.Elevation.Feet, ASCE?.Standard?.UseSpecialExposureBCriteria, "")
        qh.Parameter = Html.Subscript("q", $"{If(IsValid, "h", "z")}")

        ' The sign sense is inverted on purpose: an uplift case calls qi(False) and gets the "iu"
        ' internal pressure, a downward case gets "id".
        Dim qi As Units.WindPress = Me.qi(Not IsUplift)
        Dim GCpi As Parameter = ASCE?.Standard?.GCpi(Not IsUplift, False)
        Dim GCp As Units.Dimensionless = If(IsUplift, CC.GCpu, CC.GCpd)
        Dim MinOrMax As String = If(IsUplift, "min", "max")

        ' Standards other than the two listed use the unfactored form, whose value is computed on
        ' demand by the captured lambda; e.g. qh 30, GCp −1.4, qi 30, GCpi 0.18 gives −42 − 5.4 =
        ' −47.4 psf.
        If ASCE.StandardName.NotIn(
            "ASCE 7-22",
            "FBC 2023") Then

            Return New Units.WindPress(Me, Html.Subscript("P", MinOrMax), String.Format("{0}•{1}-{2}•{3} {4}", qh, GCp, qi, GCpi, Ref.Ch30.Part3.Equation.Subscript)) With {
                       .BaseOverrideGet = Function(x As CC_Ch30Pt3Base) qh.Value * GCp.Value - qi.Value * GCpi.Value,
                       .SetDefaultPsfKPa = True,
                       .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}
        ElseIf ASCE?.Standard.UseTornadoLoads Then
            ' GCpit takes its negative branch only for non-floor surfaces with negative GCp; zones
            ' whose name contains "_P" are treated as parapet or overhang.
            Dim IsNegativeGCPit As Boolean = (Not IsFloor) AndAlso GCp < 0
            Dim IsParapetOrOverhangs As Boolean = CC.Zone.Contains("_P")
            Dim GCpit As Parameter = ASCE?.Standard?.GCpit(IsNegativeGCPit, IsParapetOrOverhangs)
            Dim kt As Parameter = ASCE?.Standard?.KdT(ASCE?.Standard.Kd(True, ""), True, CC.Zone)
            Dim kv As Parameter = ASCE?.Standard?.KvT(IsUplift, True, CC.Zone, "", False)
            ' _Multiply only changes the displayed formula text; the value below is qh·Kt·Kv·GCp −
            ' qi·GCpit in both cases.
            Dim _Multiply As String = If(IsUplift, "-", "+")
            Return New Units.WindPress(Me, Html.Subscript("P", MinOrMax), String.Format("{0}•{1}•{2}•{3}{4}{5}•({6}) {7}", qh, kt, kv, GCp, _Multiply, qi, GCpit, Ref.Ch30.Part3.Equation.Subscript)) With {
                          .SetDefaultValue = Units.WindPress.From.Psf(qh * kt * kv * GCp - qi * GCpit),
                          .SetDefaultPsfKPa = True,
                          .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}
        Else
            ' Kd multiplies both terms; e.g. qh 30, Kd 0.85, GCp −1.4, qi 30, GCpi 0.18 gives
            ' −35.7 − 4.59 = −40.29 psf.
            Dim kd As Parameter = ASCE?.Standard?.Kd(True, "")
            Return New Units.WindPress(Me, Html.Subscript("P", MinOrMax), String.Format("{0}•{1}•{2}-{3}•{4}•{5} {6}",
                                   qh, kd, GCp, qi, kd, GCpi, Ref.Ch30.Part3.Equation.Subscript)) With {
                          .BaseOverrideGet = Function(x As CC_Ch30Pt3Base) qh.Value * kd.Value * GCp.Value - qi.Value * kd.Value * GCpi.Value,
                          .SetDefaultPsfKPa = True,
                          .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}
        End If
    End Function

    Public Overridable ReadOnly Property qi(ByVal NegativeGCPi As Boolean) As Units.WindPress Implements ICC_HiRise.qi
        Get
            ' Set only when positive internal pressure is requested for a partially enclosed
            ' building; it flips the first Qz argument and makes the note read "Use q_zi" instead
            ' of "Use q_h". The height is always the internal height setting.
            Dim RoofHeight As Boolean = NegativeGCPi = False AndAlso ASCE.Standard.Building.BuildingType.In("Partially Enclosed")
            Dim qInternal As Parameter = ASCE?.Standard?.Qz(Not RoofHeight, ASCE.Settings.Z_internal, ASCE?.Standard?.UseSpecialExposureBCriteria, "")
            qInternal.Parameter = Html.Subscript("q", $"i{If(NegativeGCPi, "d", "u")}")

            Dim qzi As String = Html.Subscript("q", "zi")
            Dim qh As String = Html.Subscript("q", "h")
            Return New Units.WindPress(Me, qInternal.Parameter, If(RoofHeight, $"Use {qzi}", $"Use {qh}"), "") With {.SetDefaultPsfKPa = True,
                                                                                                               .SetDefaultValue = Units.WindPress.From.Psf(qInternal.Value)}
        End Get
    End Property


#Region "Iwarning"

    Public Overrides Function GetWarnings() As ClsWarning_Collection
        Return Warnings
    End Function

    Public Overrides Function SpecialNotesIEntry() As IEnumerable(Of IEntry)
        Return New IEntry() {New Parameter("Use h", "Pressures Based upon Mean Building Height")}
    End Function

#End Region 'IWarning

#Region "Inputs"


    ''' <summary>
    ''' Echoes slope, the a-dimension entries and Kd; low-slope roofs add the h02 and h06 entries,
    ''' and partially enclosed buildings add Zi with q_zi evaluated at that height.
    ''' </summary>
    Protected Overrides Function InputEchoParameters() As Entries
        Dim Inputs As New Entries

        Inputs.Add(ActiveBuilding.Slope)
        Inputs.AddRange(ASCE?.Standard?.Calc_a(0))
        Inputs.Add(ASCE?.Standard?.Kd(True, ""))

        If IsLowSlopeRoof() Then Inputs.AddRange(New IEntry() {h02(), h06()})

        If ASCE?.Building?.BuildingType.In("Partially Enclosed") Then
            Inputs.Add(ASCE?.Building?.CurrentRoofType?.Zi)
            Inputs.Add(ASCE?.Standard.Qz(False, ASCE?.Building?.CurrentRoofType?.Zi.Feet.Value,
                   ASCE?.Standard?.UseSpecialExposureBCriteria, Html.Subscript("q", "zi")))
        End If
        Return Inputs
    End Function

#End Region 'Inputs

End Class
