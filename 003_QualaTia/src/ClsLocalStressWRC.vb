' Evaluates local shell stress at an attachment with a ClsWRC537 model, choosing how to set up the
' model from the lug's configuration type. Stub and trunnion configurations use a pipe-style model
' with corrected weld loads. Cylinder-transverse lugs have their load axes swapped, and all other
' types use a lug-style model with the weld load unchanged. The model is built on the first read
' of WRCStress, which happens in the constructor, and is then reused for the unity ratio and the
' output.
Imports ZalsaDex
Imports ZalsaDex.PublicVariables
Imports ZalsaDex.PublicFunctions
Imports ZalsaDex.Units
Imports ZalsaDex.Extensions
Imports ZalsaDex.Html

<Serializable()> Public Class ClsLocalStressWRC
Inherits ClsStressCheckBase
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = "Local Stress"
        Lug = _Lug
        Load = _Load
        WorstCaseCol.AddMaxStress(Lug.DescAttach, WRCStress.StressMaxAttach.KSI, AllowLocalStress.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num)
        ' The repad stress is registered separately, under its own description, only when a repad
        ' is present.
        If Lug.IsRepad Then WorstCaseCol.AddMaxStress("Local Stress for Repad", WRCStress.StressMaxRepad.KSI, AllowLocalStress.KSI, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, Load.Num)
    End Sub
    Private ReadOnly Property AllowLocalStress As Stress
        Get
            Return If(AllowLocalStressOverride,
                      AllowLocalStressUser,
                      ZalsaDex.AllowLocalStress.AllowLocalStressBTH(Me, Fyld, Fult, Sa, Nd).UpdateParameter(Subscript("σ", "allow")))
        End Get
    End Property
    Private Function WeldLoadCorrected() As ClsPtLoad
        ' Stub and trunnion lugs take the corrected weld loads from ClsWeldStressLug, and every
        ' other type uses WeldLoad. A new ClsWeldStressLug is built on each call.
        If Lug.GetType().In({GetType(ClsConfig_Stub), GetType(ClsConfig_Trun)}) Then
            Dim T As New ClsWeldStressLug(Lug, Load)
            Return T.WeldLoadsCorrected
        End If
        Return WeldLoad
    End Function
    Private _LocalStressAttach As NameSpaceWRC.ClsWRC537 = Nothing
    Private ReadOnly Property WRCStress As NameSpaceWRC.ClsWRC537
        Get
            If _LocalStressAttach Is Nothing Then
                If Lug.GetType().In({GetType(ClsConfig_Stub), GetType(ClsConfig_Trun)}) Then
                    ' The effective repad width adds Rwld to the radial width, so 2 in plus 0.25
                    ' in gives 2.25 in.
                    Dim RW As Length = New Length(Me, Subscript("R", "w1"), $"Eff Repad Width: {Lug.AttachCylinder.RadialWidth}+{Lug.AttachCylinder.Rwld}",,, NameOf(WRCStress)) _
                                            With {.SetDefaultValue = Length.From.Inches(Lug.AttachCylinder.RadialWidth.Inches + Lug.AttachCylinder.Rwld.Inches)}
                    _LocalStressAttach =
                        New NameSpaceWRC.ClsWRC537(TOCLevel, "Pipe", WeldLoadCorrected, Lug.CylinderAxisWRC, Lug.AttachAxisWRC, Lug.Dcyl, Lug.Tcyl,
                        Lug.AttachCirc, Lug.Tt, AllowLocalStress,,
                        Lug.IsRepad, Lug.Rt, RW)
                ElseIf Lug.GetType().In({GetType(ClsConfig_CylTran)}) Then
                    ' The x and z components of force and moment swap while y stays the same, so a
                    ' weld-load Fz of 3 kips becomes an Fx of 3 kips here.
                    Dim LoadTemp = New ClsPtLoad With {
                        .Fx = CType(WeldLoadCorrected.Fz, Force).CopyTo(Me),
                        .Fy = CType(WeldLoadCorrected.Fy, Force).CopyTo(Me),
                        .Fz = CType(WeldLoadCorrected.Fx, Force).CopyTo(Me),
                        .Mx = CType(WeldLoadCorrected.Mz, Moment).CopyTo(Me),
                        .My = CType(WeldLoadCorrected.My, Moment).CopyTo(Me),
                        .Mz = CType(WeldLoadCorrected.Mx, Moment).CopyTo(Me)
                                        }
                    _LocalStressAttach =
                      New NameSpaceWRC.ClsWRC537(TOCLevel, "Lug", LoadTemp, Lug.Dcyl, Lug.Tcyl,
                        Lug.AttachCirc, Lug.AttachLong, AllowLocalStress,,
                        Lug.IsRepad, Lug.Rt, Lug.Rw, Lug.Rl)
                Else
                    _LocalStressAttach =
                        New NameSpaceWRC.ClsWRC537(TOCLevel, "Lug", WeldLoadCorrected, Lug.Dcyl, Lug.Tcyl,
                        Lug.AttachCirc, Lug.AttachLong, AllowLocalStress,,
                        Lug.IsRepad, Lug.Rt, Lug.Rw, Lug.Rl)
                End If
            End If
            Return _LocalStressAttach
        End Get
    End Property
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            Return WRCStress.UnityRatio
        End Get
    End Property
    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        TOCLevel = zTOCLevel
        ' Title and TOC are passed along with the level just stored.
        Return WRCStress.Output(TOCLevel, TOC, Title)
    End Function
End Class
