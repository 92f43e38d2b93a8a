' Computes the double-plane shear allowable for the material beyond the hole and the unity ratio
' of the applied shear against it. Each derived value is built on first call, cached in its
' private field, and carries both a display equation string and a numeric default. A and Phi feed
' Av, Av feeds Pv, and Pv with Fshr feeds UnityRatio. The constructor assigns Lug and Load before
' AddMaxStress because that call evaluates Fshr and Pv, so the cached Pv keeps the value computed
' at construction.
Imports ZalsaDex

<Serializable> Public Class ClsDoublePlaneFracture
    Inherits ClsStressCheckBase

#Region "Constructor"

    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)

        TitleBase = "Double Plane Shear Beyond Hole"
        Lug = _Lug
        Load = _Load


        WorstCaseCol.AddMaxStress(TitleBase, Fshr.Kips, Pv.Kips, PublicUnits.Unit.Force.Kip_KN, Load.Num, False, False, 0, True, "", Nothing, Nothing)

    End Sub

#End Region

#Region "Parameters"

    Private _A As Units.Length = Nothing
    Private _Phi As Units.Angular = Nothing
    Private _Av As Units.Length = Nothing
    Private _Pv As Units.Force = Nothing

    Private Function A() As Units.Length
        If _A Is Nothing Then
            ' Edge distance minus half the hole diameter, in inches; for example R = 2 and Dh =
            ' 1.5 give 1.25.
            _A = New Units.Length(Me, "A", $"{R}-{Dh}/2") : _A.SetDefaultValue = Units.Length.From.Inches(R.Inches - Dh.Inches / 2)
        End If : Return _A
    End Function

    Private Function Phi() As Units.Angular
        If _Phi Is Nothing Then
            ' The angle is 55 degrees scaled by Dp/Dh; for example Dp = 1.4 and Dh = 1.5 give
            ' about 51.33 degrees, and Av below takes its cosine in radians.
            _Phi = New Units.Angular(Me, "φ", $"55•{Dp}/{Dh}") : _Phi.SetDefaultValue = Units.Angular.From.Degrees(55 * Dp.Inches / Dh.Inches)
        End If : Return _Phi
    End Function

    Private Function Av() As Units.Length
        If _Av Is Nothing Then
            ' Two shear planes, each of length A + Dp/2·(1−cos φ), times T; with A = 1.25, Dp =
            ' 1.4, cos φ ≈ 0.625 and T = 0.5 this gives 2·(1.25 + 0.2625)·0.5 ≈ 1.51.
            _Av = New Units.Length(Me, Html.Subscript("A", "v"), $"2•[{A()}+{Dp}/2 •(1-Cos{Phi()})]•{T}") : _Av.SetDefaultValue = Units.Length.From.Inches(2 * (A.Inches + (Dp.Inches / 2 * (1 - Math.Cos(Phi.Radians)))) * T.Inches)
        End If : Return _Av
    End Function

    Private Function Pv() As Units.Force
        If _Pv Is Nothing Then
            ' Fult is read in ksi and Av in inches, so the result is in kips; for example Fult =
            ' 58, Av = 1.5125 and Nd = 2 give 0.7·58·1.5125/2.4 ≈ 25.6 kips.
            _Pv = New Units.Force(Me, Html.Subscript("P", "v"), $"0.7•{Fult}•{Av()}/(1.2•{Nd})  {RefEqn("3-50")}") : _Pv.SetDefaultValue = Units.Force.From.Kips(0.7 * Fult.KSI * Av.Inches / (1.2 * Nd.Value)) : _Pv.SetDefaultKipKN = True
        End If : Return _Pv
    End Function

    Private _UnityRatio As Units.Unity = Nothing
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            If _UnityRatio Is Nothing Then
                ' Applied shear over allowable, both in kips, stored through Places3.
                _UnityRatio = New Units.Unity(Me, Html.Subscript("UR", "dbl"), $"Unity Ratio: {Fshr}/{Pv()}") : _UnityRatio.SetDefaultValue = Units.Unity.From.Places3(Fshr.Kips / Pv.Kips)
            End If : Return _UnityRatio
        End Get
    End Property

    Private _ParameterCol As Entries = Nothing
    Protected Overrides Function ParameterCol() As Entries
        If _ParameterCol Is Nothing Then
            _ParameterCol = New Entries
            With _ParameterCol
                ' The order of the Add calls is the order in which the parameters are listed.
                .Add(Fshr) : .Add(R) : .Add(Dp) : .Add(A) : .Add(Phi) : .Add(Av) : .Add(Pv) : .Add(UnityRatio)
            End With
        End If : Return _ParameterCol
    End Function

#End Region

End Class
