' Checks fracture along a single plane beyond the lug hole. The capacity Pb is built from Cr,
' Fult, Nd and the hole geometry and compared with the shear force Fshr. The constructor registers
' Fshr against Pb in kips, so Pb and its Cr are computed during construction.
Imports ZalsaDex
Imports ZalsaDex.General.IOutput
<Serializable>
Public Class ClsSinglePlaneFracture : Inherits ClsStressCheckBase
#Region "New"
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = "Single Plane Fracture Beyond Hole"
        Lug = _Lug
        MyBase.Load = _Load
        WorstCaseCol.AddMaxStress(TitleBase,
                                  Fshr.Kips,
                                  Pb.Kips,
                                  Unit.Force.Kip_KN,
                                  Load.Num,
                                  False, False, 0, True, "", Nothing, Nothing)
    End Sub
#End Region

#Region "Parameters"
    Private _Cr As Units.Dimensionless = Nothing
    Private Function Cr() As Units.Dimensionless
        If _Cr Is Nothing Then
            ' Cr comes from a separate tension-around-hole check given its own new worst-case
            ' collection, so anything that check records stays out of the caller's collection.
            Dim tensarh As New ClsTensionAroundHole(Lug, Load, New ClsWorstCase_Collection)
            _Cr = tensarh.Cr
        End If
        Return _Cr
    End Function
    Protected Function Pb() As Units.Force
        If _Pb Is Nothing Then
            ' Pb in kips, e.g. Cr 1, Fult 58 ksi, Nd 2, R 3 in, Dh 2 in, Be 2 in, T 1 in: 58/2.4 ≈
            ' 24.17, times (1.13·2 + 0.92·2/2 = 3.18), gives ≈ 76.85 kips.
            Dim _pb_ = Cr().Value * (Fult.KSI / (1.2 * Nd.Value)) * (1.13 * (R.Inches - Dh.Inches / 2) + 0.92 * Be.Inches / (1 + Be.Inches / Dh.Inches)) * T.Inches
            _Pb = New Units.Force(Me, Html.Subscript("P", "b"), $"{Cr()}•[{Fult}/(1.2•{Nd})]•(1.13•({R}-{Dh}/2)+(0.92{Be})/(1+{Be}/{Dh}))*{T} {RefEqn("3-49")}", Nothing, , "Pb") With {.SetDefaultValue = Units.Force.From.Kips(_pb_)}
        End If
        Return _Pb
    End Function
    Private _Pb As Units.Force = Nothing
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            ' Fshr over Pb in kips, e.g. 40/76.85 ≈ 0.520.
            If _UnityRatio Is Nothing Then _UnityRatio = New Units.Unity(Me, Html.Subscript("UR", "single"), $"Unity Ratio: {Fshr}/{Pb()}", Nothing, , "UnityRatio") With {.SetDefaultValue = Units.Unity.From.Places3(Fshr.Kips / Pb.Kips)}
            Return _UnityRatio
        End Get
    End Property
    Private _UnityRatio As Units.Unity = Nothing
#End Region

    Protected Overrides Function ParameterCol() As Entries
        If _ParameterCol Is Nothing Then
            ' Built once and cached, so later reads return the same list holding the values first
            ' computed.
            _ParameterCol = New Entries From {Fshr, Be, Cr, Pb, Blank, UnityRatio}
        End If

        Return _ParameterCol
    End Function
    Private _ParameterCol As Entries = Nothing
End Class
