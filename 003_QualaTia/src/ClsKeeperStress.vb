' Checks keeper-plate bending for one point load and reports it as a unity ratio. Each property
' builds a new unit object from the ones before it, so the chain Fx, Weff, Sk, Fb, Fb_allow,
' UnityRatio is recomputed on every read. ParameterCol lists that chain in the same order for
' output. The constructor must set Lug and Load before registering the worst case, because
' registering evaluates Fb, which depends on Load.
Imports ZalsaDex
Imports ZalsaDex.PublicFunctions
Imports ZalsaDex.PublicVariables
Imports ZalsaDex.Html
Imports ZalsaDex.Units
Imports System.Math

<Serializable()> Public Class ClsKeeperStress
Inherits ClsStressCheckBase
    Private Const DescriptionLong As String = "Keeper Plate Bending Stress"
    Private Const DescriptionShort As String = "Keeper Plate Bending"
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol AS ClsWorstCase_Collection)
        TitleBase = DescriptionLong
        Lug = _Lug
        Load = _Load
        ' Registers this check's bending stress and allowable with the worst-case collection under
        ' the short description, tagged with WeldLoad.Num.
        WorstCaseCol.AddMaxStress(DescriptionShort, Fb.KSI, Fb_allow.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2 , WeldLoad.Num)
    End Sub
    Private ReadOnly Property Fx As Force
        Get
            ' The keeper takes half of the load's Fx, so a 10 kip Fx gives 5 kips.
            Return New Force(Me, Subscript("F", "x"), "Force on Keeper",,, NameOf(Fx)) With {.SetDefaultValue = Force.From.Kips(Load.Fx.Kips/2)}
        End Get
    End Property
    Private ReadOnly Property Weff As Length
        Get
            Return New Length(Me, Subscript("W", "eff"), $"Effective Bend Width: π•{Dt}•0.5",,, NameOf(Weff)) With {.SetDefaultValue = Length.From.Inches(PI * Dt.Inches * 0.5)}
        End Get
    End Property
    Private ReadOnly Property Sk As Volume
        Get
            ' Rectangular section modulus b·t²/6 using the minimum keeper thickness. For example,
            ' Dt 2 in gives Weff π·2·0.5 ≈ 3.1416 in, and with Tkmin 0.5 in that gives
            ' 3.1416·0.25/6 ≈ 0.131 in³.
            Return New Volume(Me, Subscript("S", "k"), $"Section Modulus: {Weff}•({Tkmin.Squared})/6",,, NameOf(Sk)) With {.SetDefaultValue = Volume.From.CubicInches(Weff.Inches*Tkmin.Inches^2/6)}
        End Get
    End Property
    Private ReadOnly Property Fb As Stress
        Get
            ' The moment arm is Dk−Dt. With 5 kips, Dk 4 in, Dt 2 in and Sk 0.131 in³, fb ≈
            ' 5·2/0.131 ≈ 76 ksi.
            Return New Stress(Me, Subscript("f", "b"), $"Bending Stress: {Fx}•({Dk}-{Dt})/{sk}",,, NameOf(Fb)) With {.SetDefaultValue = Stress.From.KSI(Fx.Kips * (Dk.Inches - Dt.Inches) / Sk.CubicInches),.SetDefaultKsiMPa = True }
        End Get
    End Property
    Private ReadOnly Property Fb_allow As Stress
        Get
            Return New Stress(Me, Subscript("F", "b"), $"Allow Bend Stress: 1.1•{Fyld}/{Nd}",,, NameOf(Fb_allow)) With {.SetDefaultValue = Stress.From.KSI(1.1 * Fyld.KSI / Nd.Value), .SetDefaultKsiMPa = True }
        End Get
    End Property
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            ' Both stresses are read in PSI so the units cancel, and the ratio is rounded to three
            ' places. A value above 1 means fb exceeds the allowable.
            Return New Unity(Me, "UR", $"Unity Ratio: {Fb}/{Fb_allow}",,, NameOf(UnityRatio)) With {.SetDefaultValue = Unity.From.Places3(Fb.PSI / Fb_allow.PSI)}
        End Get
    End Property
    Protected Overrides Function ParameterCol() As Entries
        Dim T = New Entries
        T.Add(Fx)
        T.Add(Weff)
        T.Add(Sk)
        T.Add(Fb)
        T.Add(Fb_allow)
        T.Add(UnityRatio)
        Return T
    End Function
End Class
