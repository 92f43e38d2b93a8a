' Defines three stress checks for a lug under a point load, each deriving from ClsStressCheckBase
' and reporting its worst case to a shared ClsWorstCase_Collection as soon as it is constructed.
' The net-area tension check works out its own net area, actual stress, allowable stress and unity
' ratio, and caches each value on first use. The two weld checks turn the load into a corrected
' ClsPtLoad and pass it, with geometry and a line modulus, to ClsWeldStress, whose stresses and
' unity ratio they report. The cheek-plate check caches its intermediate objects, while the
' keeper-plate check rebuilds them on every access. Every constructor assigns Lug and Load before
' adding the worst-case entry, because that call triggers the calculations that read them.
Imports ZalsaDex
Imports ZalsaDex.Html
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units
<Serializable()>
Public Class ClsTensionOnNetArea
    Inherits ClsStressCheckBase

    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = "Tension on Net Area"
        Lug = _Lug
        Load = _Load
        ' Reading the stresses here computes and caches them at once, so the worst-case entry and
        ' the later parameter listing show the same values; later changes to Lug or Load are not
        ' picked up.
        WorstCaseCol.AddMaxStress(TitleBase, Me.ActualStress.KSI, Me.AllowStress.KSI, Unit.Stress.Ksi_Mpa.Places2, Load.Num)
    End Sub


    Private _ActualStress As Units.Stress
    Public Function ActualStress() As Units.Stress
        If _ActualStress Is Nothing Then
            ' Divides Fa in kips by An in square inches; for example, 10 kips over 2 in² gives 5
            ' ksi.
            _ActualStress = New Units.Stress(Me, Html.Subscript("f", "tn"), $"{Fa}/{An()}") With {.SetDefaultValue = Units.Stress.From.KSI(Fa.Kips / An.SquareInches)}
        End If
        Return _ActualStress
    End Function
    Private _An As Units.Area
    Private Function An() As Units.Area
        If _An Is Nothing Then
            ' The net section is a rectangle with one side equal to the lug width at the hole
            ' minus Dh and the other equal to T; a 4 in width, 1.5 in Dh and 0.5 in T give a 2.5
            ' by 0.5 rectangle.
            Dim R As ClsRectangle = New ClsRectangle(Me.LugWidthAtHole.Inches - Me.Dh.Inches, Me.T.Inches)
            _An = New Units.Area(Me, Html.Subscript("A", "n"), "Net Area") With {.SetDefaultValue = Units.Area.From.SquareInches(R.Sect_Area.SquareInches)}
        End If
        Return _An
    End Function

    Private _AllowStress As Units.Stress
    Public Function AllowStress() As Units.Stress
        If _AllowStress Is Nothing Then
            ' The allowable stress is Fult divided by 1.2 times Nd; with Fult 60 ksi and Nd 2 that
            ' is 60/2.4 = 25 ksi.
            _AllowStress = New Units.Stress(Me, Html.Subscript("F", "tn"), $"{Fult}/(1.2•{Nd}) {RefEqn("3-2")}") With {.SetDefaultValue = Units.Stress.From.KSI(Fult.KSI / (1.2 * Nd.Value))}
        End If
        Return _AllowStress
    End Function
    Private _UnityRatio As Units.Unity
    Public Overrides ReadOnly Property UnityRatio() As Units.Unity
        Get
            If _UnityRatio Is Nothing Then
                ' Actual over allowable stress, kept to three places; the 5 ksi and 25 ksi
                ' examples above give 0.200.
                _UnityRatio = New Units.Unity(Me, Html.Subscript("UR", "net"), $"Unity Ratio: {ActualStress()}/{AllowStress()}") With {.SetDefaultValue = Units.Unity.From.Places3(ActualStress().KSI / AllowStress().KSI)}
            End If
            Return _UnityRatio
        End Get
    End Property

    Private _ParameterCol As ZalsaDex.Entries
    Protected Overrides Function ParameterCol() As ZalsaDex.Entries
        If _ParameterCol Is Nothing Then
            _ParameterCol = New ZalsaDex.Entries
            _ParameterCol.Add(Me.An)
            _ParameterCol.Add(Me.Fa)
            _ParameterCol.Add(ActualStress)
            _ParameterCol.Add(AllowStress)
            _ParameterCol.Add(Blank)
            _ParameterCol.Add(UnityRatio)
        End If
        Return _ParameterCol
    End Function

End Class

<Serializable()>
Public Class ClsWeldStressCheek
    Inherits ClsStressCheckBase
    Private Const DescriptionLong As String = "Cheek Plate Weld Stress"
    Private Const DescriptionShort As String = "Cheek Plate Weld"

    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = DescriptionLong
        Lug = _Lug
        Load = _Load
        ' This entry uses the total and allowable weld stress from ClsWeldStress. Building
        ' WeldStress here also caches it with the TOCLevel in force at construction.
        WorstCaseCol.AddMaxStress(DescriptionShort, Me.WeldStress.StressTot.KSI.Value, Me.WeldStress.StressAllow.KSI.Value, Unit.Stress.Ksi_Mpa.Places2, Me.WeldLoad.Num)
    End Sub

    Private _eWeld As Units.Length
    Private Function eWeld() As Units.Length
        If _eWeld Is Nothing Then
            ' No default value is set here; the length is passed to ClsWeldStress and listed among
            ' the parameters.
            _eWeld = New Units.Length(Me, Html.Subscript("e", "weld"), "Dist hole to weld")
        End If
        Return _eWeld
    End Function
    Private _LineModulus As ClsLineModulus
    Private Function LineModulus() As ClsLineModulus
        ' Taken once from the lug's cheek plate and reused by every later WeldStress build.
        If _LineModulus Is Nothing Then _LineModulus = Lug.CheekPlate.LineModulus
        Return _LineModulus
    End Function
    Private _WeldLoadsCorrected As ClsPtLoad
    Private Function WeldLoadsCorrected() As ClsPtLoad
        If _WeldLoadsCorrected Is Nothing Then
            ' The clone is used only to copy the number and descriptions; the corrected load
            ' starts fresh and gets its forces below.
            Dim WeldCorrected As ClsPtLoad = Load.Clone
            _WeldLoadsCorrected = New ClsPtLoad With {.Num = WeldCorrected.Num,
                                                      .[Description] = WeldCorrected.[Description],
                                                      .LugDescription = WeldCorrected.LugDescription}
            ' Fs becomes the weld's Fx and Fa becomes its Fy; for each, both the value and the
            ' parameter description are copied, so the weld report names the source quantities.
            _WeldLoadsCorrected.Fx.Kips.Value = Me.Fs.Kips.Value
            _WeldLoadsCorrected.Fx.UpdateParameterAndDescription(Fs)
            _WeldLoadsCorrected.Fy.Kips.Value = Me.Fa.Kips.Value
            _WeldLoadsCorrected.Fy.UpdateParameterAndDescription(Fa)
        End If
        Return _WeldLoadsCorrected
    End Function
    Private _WeldStress As ClsWeldStress
    Private Function WeldStress() As ClsWeldStress
        If _WeldStress Is Nothing Then
            _WeldStress = New ClsWeldStress(Me.TOCLevel, WeldLoadsCorrected.LugLoadShort & Me.DescriptionShort, "Weld Stress for Cheek Plate " & WeldLoadsCorrected.LoadLugLong, Me.Fexx.PSI.Value, WeldLoadsCorrected, Me.LineModulus, Me.Tattach.Inches.Value, Me.T.Inches.Value, Me.Nd.Value, eWeld)
        End If
        Return _WeldStress
    End Function
    Public Overrides ReadOnly Property UnityRatio() As Unity
        Get
            Return WeldStress.UnityRatio
        End Get
    End Property
    Private _ParameterCol As ZalsaDex.Entries
    Protected Overrides Function ParameterCol() As ZalsaDex.Entries
        If _ParameterCol Is Nothing Then
            _ParameterCol = New ZalsaDex.Entries
            _ParameterCol.Add(eWeld)
            _ParameterCol.Add(UnityRatio)
        End If
        Return _ParameterCol
    End Function

    Private _Output As ClsOutput_Collection
    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        If _Output Is Nothing Then
            TOCLevel = zTOCLevel
            ' Clearing the cached weld stress makes UnityRatio rebuild it with the TOCLevel just
            ' set, since ClsWeldStress receives the level when it is constructed. Because _Output
            ' is cached, this happens only on the first call.
            _WeldStress = Nothing
            Dim tmpCol As New ClsOutput_Collection
            tmpCol.Add(UnityRatio)
            tmpCol.AddBlank()
            _Output = tmpCol.With
            tmpCol = Nothing
        End If
        Return _Output
    End Function

End Class

<Serializable()>
Public Class ClsWeldStressKeeper
    Inherits ClsStressCheckBase
    Private Const DescriptionLong As String = "Keeper Plate Weld Stress"
    Private Const DescriptionShort As String = "Keeper Plate Weld"

    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = DescriptionLong
        Lug = _Lug
        Load = _Load
        ' WeldStress is called twice here, so the total and allowable stresses come from two
        ' separate ClsWeldStress objects built from the same inputs.
        WorstCaseCol.AddMaxStress(DescriptionShort, Me.WeldStress.StressTot.KSI.Value, Me.WeldStress.StressAllow.KSI.Value, Unit.Stress.Ksi_Mpa.Places2, Me.WeldLoad.Num)
    End Sub

    Private Function LineModulus() As ClsLineModulus
        ' Only a lug whose Id is exactly Lug_Cylinder_Stub gets a circular line modulus built from
        ' Dt and Twk; every other lug uses a default ClsLineModulus.
        Return If(Lug.Id = "Lug_Cylinder_Stub", New ClsLineModulus("Circle", Lug.Dt, Lug.Twk, Axes.X, Axes.x_, Axes.Y), New ClsLineModulus)
    End Function
    Private _eWeld As Units.Length
    Private Function eWeld() As Units.Length
        If _eWeld Is Nothing Then _eWeld = New Units.Length(Me, Html.Subscript("e", "weld"), "Dist hole to weld")
        Return _eWeld
    End Function
    Private Function WeldLoadsCorrected() As ClsPtLoad
        ' Only Fx is set, taken from Fw, so the keeper weld sees a single force component; Fy
        ' keeps whatever a new ClsPtLoad starts with.
        Return New ClsPtLoad With {
            .Fx = Me.Fw,
            .Num = Load.Num,
            .LugDescription = Load.LugDescription}.With
    End Function
    ''' <summary>
    ''' Only eWeld is cached in the keeper check, so each access rebuilds the load and the weld stress.
    ''' </summary>
    Private Function WeldStress() As ClsWeldStress
        Return New ClsWeldStress(Me.TOCLevel, WeldLoadsCorrected.LugLoadShort & Me.DescriptionShort, "Weld Stress for Keeper Plate " & WeldLoadsCorrected.LoadLugLong, Me.Fexx.PSI.Value, WeldLoadsCorrected, LineModulus, Me.Tattach.Inches.Value, Me.T.Inches.Value, Me.Nd.Value, eWeld)
    End Function
    Public Overrides ReadOnly Property UnityRatio() As Unity
        Get
            Return WeldStress.UnityRatio
        End Get
    End Property
    Protected Overrides Function ParameterCol() As ZalsaDex.Entries
        ' A new list is returned on every call, so its unity ratio reflects a fresh weld stress
        ' build.
        Return New ZalsaDex.Entries From {eWeld, UnityRatio}
    End Function

    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        ' TOCLevel is set before UnityRatio is read, so the weld stress built for it carries the
        ' requested level; nothing is cached, so every call repeats the build.
        TOCLevel = zTOCLevel
        Dim tmpCol As New ClsOutput_Collection From {UnityRatio}
        tmpCol.AddBlank()
        Return tmpCol.With
    End Function

End Class
