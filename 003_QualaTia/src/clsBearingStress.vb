' Computes the bearing stress on a lug's pin under one point load, its allowable value and their
' unity ratio, each built once on first request and cached in a private field. The constructor
' stores the lug and load, then passes both stresses to a worst-case collection when one is given.
' UnityRatio and ParameterCol build on ActualStress and AllowStress, so any of them may be called
' first.
Imports ZalsaDex

''' <summary>
''' Bearing stress check on pin
''' </summary>
<Serializable> Public Class ClsBearingStress
  Inherits ClsStressCheckBase

  Private _ActualStress As Units.Stress = Nothing
  Private _AllowStress As Units.Stress = Nothing
  Private _UnityRatio As Units.Unity = Nothing
  Private _ParameterCol As ZalsaDex.Entries = Nothing

  Public Sub New(_Lug As ILugBase, _Load As ZalsaDex.ClsPtLoad, Optional WorstCaseCol As ZalsaDex.ClsWorstCase_Collection = Nothing)
    MyBase.New()
    TitleBase = "Bearing Stress at Pin"
    Lug = _Lug
    Load = _Load

    If WorstCaseCol IsNot Nothing Then
      ' Reading the stresses here computes and caches them, so later calls reuse these values.
      WorstCaseCol.AddMaxStress(TitleBase, ActualStress.KSI, AllowStress.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num, False, False, 0, True, "", {"1", "2", "3"}, {"1"})
    End If
  End Sub

  Public Function ActualStress() As Units.Stress
    If _ActualStress Is Nothing Then
      Dim Fbr As Units.Force = Fshr
      Dim D As Units.Length = Dp
      Dim h As Units.Length = T
      Dim c As Units.Length = Tc

      'Clevis block
      Dim f As String = If(c.Inches > 0, $"{Fbr}/({D}•({h}+2•{c}))", $"{Fbr}/({D}•{h})")
      ' When c is above zero the bearing length is h plus 2c. For example, 10 kips with D = 1 in,
      ' h = 0.5 in and c = 0.25 in gives 10 ksi; with c = 0 it gives 20 ksi.
      Dim Fa As Double = If(c.Inches > 0, Fbr.Kips / (D.Inches * (h.Inches + 2 * c.Inches)), Fbr.Kips / (D.Inches * h.Inches))

      _ActualStress = New Units.Stress(Me, Html.Subscript("f", "br"), f) With {.SetDefaultValue = Units.Stress.From.KSI(Fa)}
    End If
    Return _ActualStress
  End Function

  Private Function AllowStress() As Units.Stress
    If _AllowStress Is Nothing Then
      Dim N As Units.Dimensionless = Nd
      Dim Fy As Units.Stress = Fyld
      ' For example, Fy = 36 ksi and N = 2 gives 1.25•36/2 = 22.5 ksi.
      _AllowStress = New Units.Stress(Me, Html.Subscript("F", "br"), $"Allow Bearing: 1.25•{Fy}/{N} {RefEqn("3-53")}") With {.SetDefaultValue = Units.Stress.From.KSI(1.25 * Fy.KSI / N.Value)}
    End If
    Return _AllowStress
  End Function

  Public Overrides ReadOnly Property UnityRatio As Units.Unity
    Get
      ' The ratio divides the two KSI values, for example 10/22.5 = 0.444.
      If _UnityRatio Is Nothing Then _UnityRatio = New Units.Unity(Me, Html.Subscript("UR", "br"), $"Unity Ratio: {ActualStress()}/{AllowStress()}") With {.SetDefaultValue =
          Units.Unity.From.Places3(ActualStress.KSI / AllowStress.KSI)}
      Return _UnityRatio
    End Get
  End Property

  Protected Overrides Function ParameterCol() As ZalsaDex.Entries
    If _ParameterCol Is Nothing Then
      ' Entries go in a fixed order: shear force, actual stress, allowable stress, then unity
      ' ratio.
      _ParameterCol = New ZalsaDex.Entries
      _ParameterCol.Add(Fshr)
      _ParameterCol.Add(ActualStress())
      _ParameterCol.Add(AllowStress())
      _ParameterCol.Add(UnityRatio)
    End If
    Return _ParameterCol
  End Function
End Class
