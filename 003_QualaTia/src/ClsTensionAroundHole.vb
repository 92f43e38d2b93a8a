' Checks tension through a pin hole by comparing the axial force Fa with the capacity Pt =
' Cr•Fu•2•T•beff/(1.2•Nd). Cr, beff1, beff2, beff, Pt and the unity ratio are each computed once,
' on first request, and cached in fields, so later changes to the lug or load are not seen. The
' constructor sets the title, lug and load in that order. It then registers Fa against Pt with the
' worst-case collection, which already forces the whole chain to compute.
Imports ZalsaDex
Imports ValretroLib = ZalsaDex

<Serializable()> Public Class ClsTensionAroundHole
    Inherits ClsStressCheckBase

    Private _Beff1 As ValretroLib.Units.Length = Nothing
    Private _Beff2 As ValretroLib.Units.Length = Nothing
    Private _Beff As ValretroLib.Units.Length = Nothing
    Private _Cr As ValretroLib.Units.Dimensionless = Nothing
    Private _Pt As ValretroLib.Units.Force = Nothing
    Private _UnityRatio As ValretroLib.Units.Unity = Nothing
    Private _ParameterCol As ValretroLib.Entries = Nothing

    Sub New(ByVal _Lug As ILugBase, ByVal _Load As ValretroLib.ClsPtLoad, ByVal WorstCaseCol As ValretroLib.ClsWorstCase_Collection)

        MyBase.New()
        TitleBase = "Tension Through Hole"
        Lug = _Lug
        Load = _Load
        WorstCaseCol.AddMaxStress(TitleBase, Fa.Kips, Pt.Kips, ValretroLib.PublicUnits.Unit.Force.Kip_KN, Load.Num, 0,, 0)

    End Sub

    Private Function Beff1() As ValretroLib.Units.Length
        If _Beff1 Is Nothing Then
            _Beff1 = New ValretroLib.Units.Length(Me, Html.Subscript("b", "eff1"), $"{Be}•0.6•({Fult}/{Fyld})•({Dh}/{Be}){Html.Superscript("", "0.5")} {RefEqn("3-48")}")
            ' Example: Be = 2 in, Fu = 70 ksi, Fy = 50 ksi and Dh = 1 in give 2•0.6•1.4•√0.5 ≈
            ' 1.188 in.
            _Beff1.SetDefaultValue = ValretroLib.Units.Length.From.Inches(Be.Inches * 0.6 * (Fult.KSI / Fyld.KSI) * (Dh.Inches / Be.Inches) ^ 0.5)
        End If
        Return _Beff1
    End Function

    Private Function Beff2() As ValretroLib.Units.Length
        If _Beff2 Is Nothing Then
            _Beff2 = New ValretroLib.Units.Length(Me, Html.Subscript("b", "eff2"), $"4•T {RefEqn("3-47")}")
            _Beff2.SetDefaultValue = ValretroLib.Units.Length.From.Inches(4 * T.Inches)
        End If
        Return _Beff2
    End Function

    Private Function Beff() As ValretroLib.Units.Length
        If _Beff Is Nothing Then
            _Beff = New ValretroLib.Units.Length(Me, Html.Subscript("b", "eff"), $"Minimum({Be}, {Beff1()}, {Beff2()})  {RefEqn("3-47")}")
            ' Takes the smallest of Be, beff1 and beff2; with the example above and T = 0.5 in
            ' (beff2 = 2 in), it is 1.188 in.
            _Beff.SetDefaultValue = ValretroLib.Units.Length.From.Inches({Be.Inches.Value, Beff1().Inches.Value, Beff2().Inches.Value}.Min)
        End If
        Return _Beff
    End Function

    Public Function Cr() As ValretroLib.Units.Dimensionless
        If _Cr Is Nothing Then
            Dim CrCalc = 1 - 0.275 * (1 - Dp.Inches ^ 2 / Dh.Inches ^ 2) ^ 0.5
            ' CrCalc is found before the pin size is compared; when Dp > Dh the root of a negative
            ' number gives NaN, which is then replaced by 1.0. With Dp = 0.9 in and Dh = 1 in, Cr
            ' ≈ 1 − 0.275•0.436 ≈ 0.880; equal sizes give exactly 1.
            Dim IsPinLarger = Dp.Inches > Dh.Inches
            _Cr = New ValretroLib.Units.Dimensionless(Me, Html.Subscript("C", "r"), $"{If(IsPinLarger, "1.0", $"1-0.275•[1-({Dp.Superscript("2")})/({Dh.Superscript("2")})]{Html.Superscript("", "0.5")}")} {RefEqn("3-46")}")
            _Cr.SetDefaultValue = ValretroLib.Units.Dimensionless.From.Places3(If(IsPinLarger, 1.0, CrCalc))
        End If
        Return _Cr
    End Function

    Private Function Pt() As ValretroLib.Units.Force
        If _Pt Is Nothing Then
            ' With Cr = 1, Fu = 70 ksi, T = 0.5 in, beff = 1.188 in and Nd = 2, Pt ≈ 83.16/2.4 ≈
            ' 34.65 kips, so Fa = 20 kips gives a ratio of about 0.577.
            Dim PtCalc = Cr().Value * Fult.KSI * 2 * T.Inches * Beff().Inches / (1.2 * Nd.Value)
            _Pt = New ValretroLib.Units.Force(Me, Html.Subscript("P", "t"), $"{Cr()}•{Fult}•2•{T}•{Beff()}/(1.2•{Nd}) {RefEqn("3-45")}")
            _Pt.SetDefaultValue = ValretroLib.Units.Force.From.Kips(PtCalc)
            _Pt.SetDefaultKipKN = True
        End If
        Return _Pt
    End Function

    Public Overrides ReadOnly Property UnityRatio() As ValretroLib.Units.Unity
        Get
            If _UnityRatio Is Nothing Then
                _UnityRatio = New ValretroLib.Units.Unity(Me, Html.Subscript("UR", "t"), $"Unity Ratio: {Fa}/{Pt()}")
                _UnityRatio.SetDefaultValue = ValretroLib.Units.Unity.From.Places3(Fa.Kips / Pt().Kips)
            End If
            Return _UnityRatio
        End Get
    End Property

    Protected Overrides Function ParameterCol() As ValretroLib.Entries

        If _ParameterCol IsNot Nothing Then Return _ParameterCol

        Dim col = New ValretroLib.Entries
        col.Add(Fa)
        col.Add(Cr())
        col.Add(Be)
        col.Add(Beff1())
        col.Add(Beff2())
        col.Add(Beff())
        col.Add(Pt())
        col.Add(UnityRatio)

        _ParameterCol = col
        Return _ParameterCol
    End Function

End Class
