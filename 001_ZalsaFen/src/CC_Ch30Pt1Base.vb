' Computes the components-and-cladding design pressure for one element. It picks GCp by load
' direction and combines it with Qz and internal pressure through one of three formulas, chosen by
' standard edition and the tornado setting. Overhang elements are handed to PressureOverhang
' instead, so none of the formulas below apply to them.
Imports ZalsaDex

<Serializable> Public MustInherit Class CC_Ch30Pt1Base : Inherits CC_PartFigureBase : Implements ICC_LowRise

    'Pg 302 Eq 30.2-3
    Public Overridable Function Pressure(CC As ClsCC, IsUplift As Boolean) As Units.WindPress Implements ICC_LowRise.Pressure
        If CC.IsOverhang Then
            Return PressureOverhang(CC, IsUplift)
        Else
            ' Uplift uses GCpu and downward load uses GCpd. The GCpi call below receives the
            ' opposite flag (Not IsUplift), so the internal pressure is paired against the
            ' external one.
            Dim GCp As Units.Dimensionless = If(IsUplift, CC.GCpu, CC.GCpd)
            Dim Zone = CC.Zone
            Dim Qz = ASCE?.Standard?.Qz(True, 0, ASCE?.Standard.CodeNameShort.In({"ASCE 7-05", "ASCE 7-10"}), "")
            Dim Gcpi = ASCE?.Standard?.GCpi(Not IsUplift, True)

            ' When IsNotASCE722 is true the result is Qz·(GCp−GCpi) with no directionality factor.
            ' The other two branches bring in Kd, or the tornado factors KdT and KvT, as a
            ' multiplier.
            If IsNotASCE722() Then
                'EQ 30.2-1 & 30.2-2
                Return New Units.WindPress(Me, Html.Subscript("P", $"{If(IsUplift, "min", "max")}"), $"{Qz}•[{GCp}-{Gcpi}]  {GetReference(Ref.Ch30.Part1.Equation.Subscript(), Ref.Ch32.CCLowRise.Equation.Subscript())}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz * (GCp - Gcpi)), .SetDefaultPsfKPa = True}
                'EQ 30.2-3
            ElseIf UseTornadoLoads Then
                ' Zones 4 and 5, with or without the "_P" suffix, make QualifyT false; every other
                ' zone makes it true.
                Dim QualifyT As Boolean = Zone.NotIn({"4", "5", "4_P", "5_P"})
                ' A suction coefficient such as GCp = −1.2 gives Pif True, and any positive GCp
                ' gives False. Pif then selects which GCpiT is used.
                Dim Pif = If(GCp <= 0, True, False)
                Dim plus = Zone.Contains("_P")
                Dim GCpiT = ASCE?.Standard?.GCpiT(Pif, plus)
                Dim KdT = ASCE?.Standard?.KdT(ASCE?.Standard.Kd(True, ""), True, Zone)
                ' For floor elements the uplift flag passed to KvT is always False, whatever
                ' IsUplift is.
                Dim KvT = ASCE?.Standard?.KvT(QualifyT, If(CC.IsFloor, False, IsUplift), True, Zone, False)
                Return New Units.WindPress(Me, Html.Subscript("P", $"{If(IsUplift, "min", "max")}"), $"{Qz}•[{KdT}•{KvT}•{GCp}-{GCpiT} {GetReference(Ref.Ch30.Part1.Equation.Subscript(), Ref.Ch32.CCLowRise.Equation.Subscript())}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz.Value * (KdT.Value * KvT.Value * GCp.Value - GCpiT.Value)), .SetDefaultPsfKPa = True}
            Else
                'EQ 30.2-3
                Dim Kd = ASCE?.Standard?.Kd(True, Zone)
                Return New Units.WindPress(Me, Html.Subscript("P", $"{If(IsUplift, "min", "max")}"), $"{Qz}•{Kd}•[{GCp}-{Gcpi}]  {GetReference(Ref.Ch30.Part1.Equation.Subscript(), Ref.Ch32.CCLowRise.Equation.Subscript())}") With {.SetDefaultValue = Units.WindPress.From.Psf(Qz.Value * Kd.Value * (GCp.Value - Gcpi.Value)), .SetDefaultPsfKPa = True}
            End If

        End If
    End Function

End Class
