' Checks axial tension on the gross section at the hole: Fa divided by the rectangle
' LugWidthAtHole × T, against an allowable stress of Fy/Nd. The area, both stresses and the ratio
' are cached on first use, and the constructor's worst-case registration already triggers them.
Imports ZalsaDex
Imports ValretroLib = ZalsaDex

<Serializable()> Public Class ClsTensionOnGrossArea
    Inherits ClsStressCheckBase

    Private m_Area As ValretroLib.Units.Area = Nothing
    Private m_ActualStress As ValretroLib.Units.Stress = Nothing
    Private m_AllowStress As ValretroLib.Units.Stress = Nothing
    Private m_UnityRatio As ValretroLib.Units.Unity = Nothing
    Private m_ParameterCol As ValretroLib.Entries = Nothing

#Region "Constructors"
    ''' <summary>
    ''' Leaves the lug, load and title unset, and the calculations below need all three.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal _Lug As ILugBase, ByVal _Load As ValretroLib.ClsPtLoad, ByVal WorstCaseCol As ValretroLib.ClsWorstCase_Collection)

        MyBase.New()
        TitleBase = "Tension on Gross Area"
        Lug = _Lug
        Load = _Load
        WorstCaseCol.AddMaxStress(TitleBase, ActualStress.KSI, AllowStress.KSI, ValretroLib.PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num, 0,, 0)

    End Sub
#End Region

#Region "Parameters"
    Private Function Area() As ValretroLib.Units.Area
        If m_Area Is Nothing Then
            ' Example: a width of 3 in at the hole and T = 0.5 in give 1.5 in², so Fa = 20 kips
            ' gives 13.33 ksi.
            Dim Rect = New ValretroLib.ClsRectangle(LugWidthAtHole.Inches, T.Inches)
            m_Area = Rect.Sect_Area
        End If
        Return m_Area
    End Function
    Public Function ActualStress() As ValretroLib.Units.Stress
        If m_ActualStress Is Nothing Then
            m_ActualStress = New ValretroLib.Units.Stress(Me, Html.Subscript("f", "tg"), $"{Fa}/{Area()}")
            m_ActualStress.SetDefaultValue = ValretroLib.Units.Stress.From.KSI(Fa.Kips / Area().SquareInches)
        End If
        Return m_ActualStress
    End Function
    Public Function AllowStress() As ValretroLib.Units.Stress
        If m_AllowStress Is Nothing Then
            m_AllowStress = New ValretroLib.Units.Stress(Me, Html.Subscript("F", "tg"), $"{Fyld}/{Nd} {RefEqn("3-1")}")
            ' With Fy = 50 ksi and Nd = 2 the allowable is 25 ksi, so the example's ratio is
            ' 13.33/25 ≈ 0.533.
            m_AllowStress.SetDefaultValue = ValretroLib.Units.Stress.From.KSI(Fyld.KSI / Nd.Value)
        End If
        Return m_AllowStress
    End Function

    Public Overrides ReadOnly Property UnityRatio() As ValretroLib.Units.Unity
        Get
            If m_UnityRatio IsNot Nothing Then Return m_UnityRatio
            Dim UR = ActualStress() / AllowStress()

            m_UnityRatio = New ValretroLib.Units.Unity(Me, Html.Subscript("UR", "tg"), $"Unity Ratio: {ActualStress()}/{AllowStress()}")
            ' Taking the ratio in PSI gives the same number as in KSI, since the units cancel.
            m_UnityRatio.SetDefaultValue = ValretroLib.Units.Unity.From.Places3(ActualStress().PSI / AllowStress().PSI)
            Return m_UnityRatio
        End Get
    End Property
#End Region

#Region "Methods"
    Protected Overrides Function ParameterCol() As ValretroLib.Entries

        ' Cached after the first build, so repeated Output calls list the same entries; the blank
        ' entry separates the stresses from the ratio.
        If m_ParameterCol IsNot Nothing Then Return m_ParameterCol

        Dim col = New ValretroLib.Entries
        col.Add(Area())
        col.Add(Fa)
        col.Add(ActualStress())
        col.Add(AllowStress())
        col.Add(ValretroLib.PublicConst.Blank)
        col.Add(UnityRatio)

        m_ParameterCol = col
        Return m_ParameterCol
    End Function

#End Region
End Class
