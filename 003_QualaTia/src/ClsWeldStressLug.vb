' Checks the weld that attaches a lug and reports a unity ratio. The ratio comes from a weld
' stress built from three inputs: corrected weld loads, a weld line shape and the distance from
' the hole to the weld. LugAnalysisType chooses the loads, shape and geometry, and for parallel
' plates the Nw weld-pattern string chooses them as well. Each piece is built lazily on first call
' and cached in a private field: WeldStress pulls in WeldLoadsCorrected, LineModulus and eWeld,
' which in turn read dWeld and wWeld. Output drops the cached stress so that it is rebuilt with
' the new TOCLevel.
Option Explicit On

Imports System.CodeDom.Compiler
Imports ZalsaDex
Imports ZalsaDex.ClsFactoryOfSafety
Imports ZalsaDex.ClsGroupe
Imports ZalsaDex.ClsSubSection
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units

<Serializable>
Public Class ClsWeldStressLug
    Inherits QualaTia.ClsStressCheckBase
    Private Const DescriptionLong As String = "Lug Weld Stress"
    Private Const DescriptionShort As String = "Lug Weld"

    ''' <summary>
    ''' Lug and Load must be set before WorstCaseCol is used, because WeldStress reads both. When a
    ''' collection is given, the weld stress cached here carries whatever TOCLevel holds at
    ''' construction time. The worst-case entry is tagged with the load number of the corrected weld
    ''' load.
    ''' </summary>
    Public Sub New(ByVal _Lug As ILugBase, ByVal _Load As ClsPtLoad, Optional ByVal WorstCaseCol As ClsWorstCase_Collection = Nothing)
        TitleBase = DescriptionLong

        Lug = _Lug
        Load = _Load
        If WorstCaseCol IsNot Nothing Then WorstCaseCol.AddMaxStress(DescriptionShort, WeldStress.StressTot.KSI.Value, WeldStress.StressAllow.KSI.Value, Unit.Stress.Ksi_Mpa.Places2, WeldLoadsCorrected.Num, False)
    End Sub

    ''' <summary>
    ''' Cached on first call: the value is assigned once from Hl and dWeld, so later changes to
    ''' those are not reflected. Only PltPar gets a value; other analysis types return the length
    ''' with just its base description. Every pattern except Vertical Sides &amp; Bottom uses
    ''' Hl+D/2.
    ''' </summary>
    Private Function eWeld() As Length

        If _eWeld Is Nothing Then
            _eWeld = New Length(Me, Html.Subscript("e", "weld"), "Dist hole to weld: ")

            Select Case LugAnalysisType
                Case LugAnalysisTypes.PltPar
                    If Nw = "Vertical Sides" Then
                        With _eWeld
                            .Description &= $"{Hl}+({dWeld}•0.5)"
                            .Inches.Value = Hl.Inches + (dWeld.Inches * 0.5)
                        End With
                    ElseIf Nw = "Horizontal Sides" Then
                        With _eWeld
                            .Description &= $"{Hl}+({dWeld}•0.5)"
                            .Inches.Value = Hl.Inches + (dWeld.Inches * 0.5)
                        End With
                    ElseIf Nw = "Vertical Sides & Bottom" Then
                        With _eWeld
                            .Description &= $"{Hl}+{dWeld}-({ dWeld}{Html.Superscript("", "2")}/({wWeld}+2•{dWeld})"
                            ' For the three-sided pattern the distance is Hl+D-D²/(W+2D). Example:
                            ' Hl=2, D=4, W=6 gives 2+4-16/14 ≈ 4.86 in.
                            .Inches.Value = Hl.Inches + dWeld.Inches - (dWeld.Inches ^ 2) / (wWeld.Inches + 2 * dWeld.Inches)
                        End With
                    Else
                        With _eWeld
                            .Description &= $"{Hl}+({dWeld}•0.5)"
                            .Inches.Value = Hl.Inches + dWeld.Inches * 0.5
                        End With
                    End If
            End Select
        End If

        Return _eWeld
    End Function
    Private _eWeld As Length

    ''' <summary>
    ''' Unlike eWeld, the depth is given through BaseOverrideGet as a function of this check,
    ''' L1+L2-Hl, rather than as a stored number; e.g. L1=3, L2=2, Hl=1 gives D=4 in.
    ''' </summary>
    Private ReadOnly Property dWeld As Length
        Get
            If _dWeld Is Nothing Then
                _dWeld = New Length(Me, "D", $"Depth of weld: {L1}+{L2}-{Hl}") With {
                    .BaseOverrideGet = Function(x As ClsWeldStressLug) x.L1.Inches + x.L2.Inches - x.Hl.Inches}
            End If

            Return _dWeld
        End Get
    End Property
    Private _dWeld As Length

    ''' <summary>
    ''' The weld width is taken straight from W1 through the same override mechanism.
    ''' </summary>
    Private Function wWeld() As Length

        If _wWeld Is Nothing Then
            _wWeld = New Length(Me, "W", "Width of weld: W1") With {
                .BaseOverrideGet = Function(x As ClsWeldStressLug) x.W1.Inches}
        End If

        Return _wWeld
    End Function
    Private _wWeld As Length = Nothing

    ''' <summary>
    ''' For PltPar the shape chosen here follows the same Nw branches as eWeld, so the lever arm and
    ''' the section describe one weld pattern. Analysis types not listed leave the field Nothing, so
    ''' the method returns Nothing and tries again on every call.
    ''' </summary>
    Private Function LineModulus() As ClsLineModulus
        If _LineModulus Is Nothing Then
            Select Case LugAnalysisType
                Case LugAnalysisTypes.PltPar
                    If Nw = "Vertical Sides" Then
                        _LineModulus = New ClsLineModulus("Double Vertical", wWeld, dWeld, Twa)

                    ElseIf Nw = "Horizontal Sides" Then
                        _LineModulus = New ClsLineModulus("Double Horizontal", wWeld, dWeld, Twa)

                    ElseIf Nw = "Vertical Sides & Bottom" Then
                        _LineModulus = New ClsLineModulus("Channel Flanges Up", wWeld, dWeld, Twa)

                    Else
                        _LineModulus = New ClsLineModulus("Rectangle", wWeld, dWeld, Twa)

                    End If

                Case LugAnalysisTypes.PltPer
                    ' A longitudinal cylinder lug with a stiffening ring is checked as a channel
                    ' sized by L1 and W1, with a different axis order from the other plate cases.
                    If Lug.Id = "Lug_Cylinder_Longitudinal" AndAlso Lug.Stiffeners.StiffType = "Stiffening Ring" Then
                        _LineModulus = New ClsLineModulus("Channel Flanges Horizontal", L1, W1, Twa, Axes.Y, Axes.X, Axes.Z)
                    ElseIf Lug.IsStiff = True Then
                        ' The flange width adds both stiffener thicknesses to W1; e.g. W1=6 and
                        ' Ts=0.5 give 7 in.
                        _LineModulus = New ClsLineModulus("I Shape Double Flange Welds", Lug.Ws, Length.From.Inches(W1.Inches + 2 * Ts.Inches), T, Ts, Twa, Axes.Z, Axes.X, Axes.Y)
                    Else
                        _LineModulus = New ClsLineModulus("Double Vertical", T, W1, Twa, Axes.Z, Axes.X, Axes.Y)
                    End If

                Case LugAnalysisTypes.Pipe
                    _LineModulus = New ClsLineModulus("Circle", Lug.Dt, Twa, Axes.Z, Axes.Y, Axes.X)

            End Select
        End If

        Return _LineModulus
    End Function
    Private _LineModulus As ClsLineModulus = Nothing

    ''' <summary>
    ''' Rebuilds the moments at the weld from the applied forces. Only PltPar and Pipe results are
    ''' cached; other types return a fresh result on each call.
    ''' </summary>
    Public Function WeldLoadsCorrected() As ClsPtLoad
        If _WeldLoadsCorrected Is Nothing Then
            Select Case LugAnalysisType

                Case LugAnalysisTypes.PltPar
                    Dim LoadTemp = WeldLoad.Clone
                    With LoadTemp
                        ' The moment functions capture LoadTemp and work in pounds and feet.
                        ' Example: Fz=1000 lb, eWeld=2 ft, Fy=500 lb, T=0.5 ft gives
                        ' Mx=2000-125=1875 lb·ft.
                        .Mx = New Moment(Me, Html.Subscript("M", "x"), $"Moment about X: {.Fz}•{eWeld}-{LoadTemp.Fy}•{T}/2") With {
                        .BaseOverrideGet = Function(x As ClsWeldStressLug) LoadTemp.Fz.Pounds * x.eWeld.Feet - LoadTemp.Fy.Pounds * x.T.Feet / 2,
                        .SetDefaultKipIn_KNcm = True}

                        .My = New Moment(Me, Html.Subscript("M", "y"), $"Moment about Y: {.Fx}•{T}/2+{LoadTemp.Fz}•{W2}") With {
                        .BaseOverrideGet = Function(x As ClsWeldStressLug) LoadTemp.Fx.Pounds * x.T.Feet / 2 + LoadTemp.Fz.Pounds * x.W2.Feet,
                        .SetDefaultKipIn_KNcm = True}

                        .Mz = New Moment(Me, Html.Subscript("M", "z"), $"Moment about Z: {.Fy}•{W2}-{.Fx}•{eWeld}") With {
                        .BaseOverrideGet = Function(x As ClsWeldStressLug) LoadTemp.Fy.Pounds * x.W2.Feet - LoadTemp.Fx.Pounds * x.eWeld.Feet,
                        .SetDefaultKipIn_KNcm = True}
                    End With

                    _WeldLoadsCorrected = LoadTemp

                Case LugAnalysisTypes.Pipe
                    Dim LoadTemp = Load.Clone

                    ' Select Case True takes the first Lug.Id that matches; unmatched pipe lugs
                    ' keep the cloned applied load unchanged.
                    Select Case True
                        Case Lug.Id = "Lug_Cylinder_Stub"
                            ' Only the forces, load number and description are copied, so the
                            ' moments are set from scratch below.
                            Dim Fr As ClsPtLoad = New ClsPtLoad With {
                                .Fx = LoadTemp.Fx,
                                .Fy = LoadTemp.Fy,
                                .Fz = LoadTemp.Fz,
                                .Num = LoadTemp.Num,
                                .LugDescription = LoadTemp.LugDescription}

                            ' Mx is a friction torque: the resultant of Fy and Fz times the
                            ' friction coefficient times the pipe radius. Example: Fy=3 and Fz=4
                            ' kips, coefficient 0.3, Dt=10 in give 5·0.3·5 = 7.5 kip·in.
                            Fr.Mx.KipInch.Value = (Math.Pow(Fr.Fy.Kips ^ 2 + Fr.Fz.Kips ^ 2, 0.5)) * Lug.CoefOfFriction.Value * (Dt.Inches / 2)
                            ' The lever arm is the lug length less Tko; Fz and Fy produce My and
                            ' Mz with opposite signs.
                            Fr.My.KipInch.Value = -Fr.Fz.Kips * (Lug.Lt.Inches - Tko.Inches)
                            Fr.Mz.KipInch.Value = Fr.Fy.Kips * (Lug.Lt.Inches - Tko.Inches)

                            _WeldLoadsCorrected = Fr

                        Case Lug.Id = "Lug_Cylinder_Trunnion"
                            Dim Ld As ClsPtLoad = New ClsPtLoad With {
                                .Fx = LoadTemp.Fx,
                                .Fy = LoadTemp.Fy,
                                .Fz = LoadTemp.Fz,
                                .Num = LoadTemp.Num,
                                .LugDescription = LoadTemp.LugDescription}

                            ' For a trunnion, Lt-T/2 is the arm for My and for the Fy part of Mz,
                            ' while Hl is the arm for Mx and for the Fx part of Mz.
                            Ld.Mx.KipInch.Value = Ld.Fz.Kips * Hl.Inches
                            Ld.My.KipInch.Value = -Load.Fz.Kips * (Lug.Lt.Inches - T.Inches / 2)
                            Ld.Mz.KipInch.Value = -Ld.Fx.Kips * Hl.Inches + Ld.Fy.Kips * (Lug.Lt.Inches - T.Inches / 2)

                            _WeldLoadsCorrected = Ld

                        Case Else
                            _WeldLoadsCorrected = LoadTemp
                    End Select

                Case Else
                    ' With a stiffening ring, every force and moment is halved on a clone, so
                    ' WeldLoad itself is untouched; e.g. Fx=800 lb becomes 400 lb.
                    If Lug.Id = "Lug_Cylinder_Longitudinal" AndAlso Lug.Stiffeners.StiffType = "Stiffening Ring" Then
                        Dim LoadTemp = WeldLoad.Clone

                        With LoadTemp
                            .Fx.Pounds.Value *= 0.5
                            .Fy.Pounds.Value *= 0.5
                            .Fz.Pounds.Value *= 0.5
                            .Mx.PoundFoot.Value *= 0.5
                            .My.PoundFoot.Value *= 0.5
                            .Mz.PoundFoot.Value *= 0.5
                        End With

                        ' These returns bypass the cache, so _WeldLoadsCorrected stays Nothing for
                        ' these types.
                        Return LoadTemp
                    End If

                    Return WeldLoad
            End Select
        End If

        Return _WeldLoadsCorrected
    End Function
    Private _WeldLoadsCorrected As ClsPtLoad = Nothing

    ''' <summary>
    ''' Cached until Output clears it; building it also builds the corrected loads, the line modulus
    ''' and eWeld.
    ''' </summary>
    Private Function WeldStress() As ClsWeldStress
        If _WeldStress Is Nothing Then
            Dim Str = New ClsWeldStress(TOCLevel, WeldLoadsCorrected.LugLoadShort & DescriptionShort, "Weld Stress for Lug Attachment " & WeldLoadsCorrected.LoadLugLong, Fexx.PSI.Value, WeldLoadsCorrected, LineModulus, Tattach.Inches.Value, T.Inches.Value, Nd.Value, eWeld)
            _WeldStress = Str
        End If

        Return _WeldStress
    End Function
    Private _WeldStress As ClsWeldStress

    Public Overrides ReadOnly Property UnityRatio() As Unity
        Get
            Return WeldStress.UnityRatio
        End Get
    End Property

    Protected Overrides Function ParameterCol() As Entries
        ' Lists the three geometry lengths; calling them here builds any that are not yet cached.
        Return New Entries From {eWeld(), dWeld, wWeld()}
    End Function

    Public Overrides Function Output(ByVal zTOCLevel As Integer) As ClsOutput_Collection
        TOCLevel = zTOCLevel
        ' Clearing the cached stress makes it rebuild with the TOCLevel just set, since that level
        ' is passed into ClsWeldStress when it is built.
        _WeldStress = Nothing

        Dim Outputs As New ClsOutput_Collection From {
            UnityRatio}

        Outputs.AddBlank()

        Return Outputs.With
    End Function

End Class
