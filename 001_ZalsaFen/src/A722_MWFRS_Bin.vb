' Computes wind pressures for one bin under the main wind-force-resisting system, overriding the
' inherited pressure routine. Qz, Kd, G and GCPi come from the global standard and are combined
' into a Parameter that carries its own formula text. When tornado loads are switched on, K_vT is
' added and Kd moves inside the bracket.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

<Serializable>
Public Class A722_MWFRS_Bin : Inherits A716_MWFRS_Bin

    Public Sub New()
        MyBase.New
    End Sub

    Public Sub New(_Bin As ClsBin)
        MyBase.New
        Bin = _Bin
    End Sub

    Protected ReadOnly Property Kd As Double
        Get
            Dim KdParam As Parameter = MainMenuGlobal.ASCE?.Standard?.Kd(True, "")
            ' Falls back to 1 when no standard is loaded or Kd yields Nothing, giving a neutral
            ' multiplier.
            If KdParam Is Nothing Then Return 1
            Return CDbl(KdParam)
        End Get
    End Property

    Protected Overrides Function CalcPressures(Cp As Parameter, NegativeGCPi As Boolean, IsRoof As Boolean, OverrideG As Object) As Parameter
        Dim Qz As Parameter = MainMenuGlobal.ASCE.Standard.Qz(True, 0, False, "")
        ' This local hides the Kd property, so the method reads the standard directly and skips
        ' the fallback to 1.
        Dim Kd As Parameter = MainMenuGlobal.ASCE.Standard.Kd(True, "")
        ' A non-Nothing OverrideG must be a Parameter, or CType throws.
        Dim G As Parameter = If(OverrideG Is Nothing, MainMenuGlobal.ASCE.Standard.G("", 1), CType(OverrideG, Parameter))
        Dim GCPi As Parameter = Me.GCPi
        If NegativeGCPi Then GCPi.Value *= -1
        If MainMenuGlobal.ASCE.Standard.UseTornadoLoads Then
            Dim K_vT As Parameter = MainMenuGlobal.ASCE.Standard.KvT(IsRoof, IsRoof, False, "", False)
            'p = qz * (G * Kd * K(vT) * Cp - GCPi)
            Return New Parameter(Qz * (G * Kd * K_vT * Cp - GCPi), "p", $"{Qz}•({G}•{Kd}•{K_vT}•{Cp}-{GCPi})  {Ref.Ch32.BinEqn.Brackets()}", Unit.WindPress.Psf_KPa)
        Else
            ' Non-tornado form: p = qz·Kd·(G·Cp − GCPi).
            Return New Parameter(Qz * Kd * (G * Cp - GCPi), "p", $"{Qz}•{Kd}•({G}•{Cp}-{GCPi})  {Ref.Ch29.Bin.Equation.Brackets()}", Unit.WindPress.Psf_KPa)
        End If
    End Function
End Class
