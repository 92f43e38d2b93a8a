' Evaluates local shell stress at a lug attachment by passing geometry and loads to
' ClsBednarLocalStress. When the lug has a repad, it also checks stress at the repad edge. Teff
' and Rm describe the shell as the attachment sees it, thickened by the repad when present, while
' the repad check uses the bare shell thickness and Rmr. Each ClsBednarLocalStress object is
' created on first read and then kept, so it holds the inputs as they were at that moment.
' UnityRatio takes the larger of the two ratios, and Output writes the attachment block followed
' by the repad block.
Imports ZalsaDex
Imports ZalsaDex.PublicVariables
Imports ZalsaDex.PublicFunctions
Imports Math = System.Math
Imports MathNet.Numerics.Distributions.Bernoulli
Imports ZalsaDex.Units
Imports ZalsaDex.Html
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Extensions
Imports System.Math
Imports ZalsaDex.General

<Serializable()> Public Class ClsLocalStressBednar
Inherits ClsStressCheckBase
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, _WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = "Local Stress"
        Lug = _Lug
        Load = _Load
        ' Only the attachment stress is registered as a worst case here. Reading it triggers the
        ' lazy creation of LocalStressAttach.
        _WorstCaseCol.AddMaxStress(TitleBase, LocalStressAttach.Stot.KSI, AllowLocalStress.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num)
    End Sub
    Private ReadOnly Property Teff As Length
        Get
            If Lug.IsRepad Then
                ' Combines repad and shell thickness as a root sum of squares: Rt 0.5 in and Tcyl
                ' 0.375 in give √0.390625 = 0.625 in.
                Return New Length(Me, Subscript("T", "eff"), $"Effective Thick: ({Lug.Rt.Squared}+{Lug.Tcyl.Squared}){SquareRoot("")}",,, NameOf(Teff)) _
                                                                            With {.SetDefaultValue = Length.From.Inches(Math.Sqrt(Lug.Rt.Inches ^ 2 + Lug.Tcyl.Inches ^ 2))}
            Else
                Return New Length(Me, Subscript("T", "eff"), $"Effective Thickness: {Lug.Tcyl}",,, NameOf(Teff)) _
                                                                            With {.SetDefaultValue = Length.From.Inches(Lug.Tcyl.Inches)}
            End If
        End Get
    End Property
    Private ReadOnly Property Rm As Length
        Get
            If Lug.IsRepad Then
                ' With a repad, the mean radius moves outward by half the repad thickness. Dcyl 24
                ' in, Rt 0.5 in and Tcyl 0.375 in give 0.5·24.125 = 12.0625 in.
                Return New Length(Me, Subscript("R", "m"), $"Mean Radius: 0.5•({Lug.Dcyl}+{Lug.Rt}-{Lug.Tcyl})",,, NameOf(Rm)) With {.SetDefaultValue = Length.From.Inches(0.5 * (Lug.Dcyl.Inches + Lug.Rt.Inches - Lug.Tcyl.Inches))}
            Else
                Return New Length(Me, Subscript("R", "m"), $"Mean Radius: 0.5•({Lug.Dcyl}-{Lug.Tcyl})",,, NameOf(Rm)) With {.SetDefaultValue = Length.From.Inches(0.5 * (Lug.Dcyl.Inches - Lug.Tcyl.Inches))}
            End If
        End Get
    End Property
    Private ReadOnly Property Rmr As Length
        Get
            ' Bare-shell mean radius, used for the repad-edge check whatever the value of IsRepad.
            ' The same inputs give 11.8125 in.
            Return New Length(Me, Subscript("R", "mr"), $"Mean Radius: 0.5•({Lug.Dcyl}-{Lug.Tcyl})",,, NameOf(Rmr)) With {.SetDefaultValue = Length.From.Inches(0.5 * (Lug.Dcyl.Inches - Lug.Tcyl.Inches))}
        End Get
    End Property
    Private ReadOnly Property AllowLocalStress As Stress
        Get
            ' A user-supplied allowable replaces the computed one only when the override flag is
            ' set.
            If AllowLocalStressOverride = False Then
                Return ZalsaDex.AllowLocalStress.AllowLocalStressBTH(Me, Fyld, Fult, Sa, Nd)
            Else
                Return AllowLocalStressUser
            End If
        End Get
    End Property
    Private _LocalStressAttach As ClsBednarLocalStress = Nothing
    Private ReadOnly Property LocalStressAttach As ClsBednarLocalStress
        Get
            If _LocalStressAttach Is Nothing Then
                _LocalStressAttach = New ClsBednarLocalStress("Local Stress for Lug", $"Load # {Load.Num}", AllowLocalStress, Lug.LineModulusAttach, Teff, Rm, Load.Num, WeldLoad,
                                                              Lug.CylinderAxisBednar, Lug.AttachAxisBednar, 0)
            End If
            Return _LocalStressAttach
        End Get
    End Property
    Private _LocalStressRepad As ClsBednarLocalStress = Nothing
    Private ReadOnly Property LocalStressRepad As ClsBednarLocalStress
        Get
            ' Stays Nothing when the lug has no repad, so it and UnityRatioRepad are read only
            ' inside IsRepad branches.
            If _LocalStressRepad Is Nothing AndAlso Lug.IsRepad Then
                _LocalStressRepad = New ClsBednarLocalStress("Local Stress for Repad", $"Load # {Load.Num}", AllowLocalStress, Lug.LineModulusRepad, Lug.Tcyl, Rmr, Load.Num, WeldLoad,
                                                              Lug.CylinderAxisBednar, Lug.AttachAxisBednar, 0)
            End If
            Return _LocalStressRepad
        End Get
    End Property
    Private ReadOnly Property UnityRatioAttach As Units.Unity
        Get
            ' Copies the attachment ratio onto this object and relabels it, so both ratios can be
            ' shown side by side.
            Dim T = LocalStressAttach.UnityRatio.CopyTo(Me)
            T.Parameter = Subscript("UR", "a")
            Return T
        End Get
    End Property
    Private ReadOnly Property UnityRatioRepad As Units.Unity
        Get
            Dim T = LocalStressRepad.UnityRatio.CopyTo(Me)
            T.Parameter = Subscript("UR", "r")
            Return T
        End Get
    End Property
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            If Lug.IsRepad Then
                Dim T = New ClsOutput_Collection()
                T.Add(UnityRatioAttach)
                T.Add(UnityRatioRepad)
                ' OutputPre carries both sub-ratios so the report shows them together with the
                ' governing maximum.
                Return New Unity(Me, "UR", $"Unity Ratio: Max({UnityRatioAttach}, {UnityRatioRepad})",,, NameOf(UnityRatio)) With {.SetDefaultValue = Unity.From.Places3(Math.Max(UnityRatioAttach.Value, UnityRatioRepad.Value)), .OutputPre = T}
            Else
                Return LocalStressAttach.UnityRatio
            End If
        End Get
    End Property
    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        ' The stored level is passed to both sub-reports so they share the caller's TOC level.
        TOCLevel = zTOCLevel
        Dim T = New ClsOutput_Collection()
        T.Add(LocalStressAttach.Output(TOCLevel))
        If Lug.IsRepad Then T.Add(LocalStressRepad.Output(TOCLevel))
        T.AddBlank()
        Return T.With
    End Function
End Class
