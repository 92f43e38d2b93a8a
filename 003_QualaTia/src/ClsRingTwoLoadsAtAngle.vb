' Works out ring bending for a cylinder loaded at an angle θ. It fixes θ from the lug type and
' forms the load moment Ml and force Tl. The default M indexer then evaluates the bending moment
' at any angle, and whole degrees are scanned to find the largest magnitude. The moment found
' there becomes MMax, which the base class turns into fb and the unity ratio. The constructor sets
' the inputs, clears the cached terms and then registers fb against Fb_Allow, so the full chain is
' computed during construction.
Imports ZalsaDex
Imports ZalsaDex.CommonUnit
Imports ZalsaDex.Extensions
Imports ZalsaDex.General
Imports ZalsaDex.Units
Imports ZalsaDex.Unit
Imports System.Windows.Media

<Serializable>
Public Class ClsRingTwoLoadsAtAngle : Inherits ClsRingStressBase
#Region "New"
    Public Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection, _TitleBase As String, _F As Units.Force, _Rectangles As ClsRectangle_Collection, _ParametersRectangles As Entries)
        TitleBase = If(_TitleBase Is Nothing, "Ring Bending Stress", _TitleBase)
        Lug = _Lug
        MyBase.Load = _Load
        F = _F
        Rectangles = _Rectangles
        MyBase.ParametersRectangles = _ParametersRectangles
        ' Clearing the caches after setting F and Rectangles makes the terms below use these
        ' inputs rather than any earlier values.
        ResetBackingFields()

        ' Reading fb here evaluates AngleMax, MMax and the section terms, so the inputs above must
        ' already be set; the stresses are passed in ksi.
        WorstCaseCol.AddMaxStress(TitleBase, fb.KSI.Value, Fb_Allow.KSI.Value, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, WeldLoad.Num, False, False, 0, True, "", Nothing, Nothing)
    End Sub

#End Region

#Region "Parameters"
    ''' <summary>
    ''' Adds this class's own cached terms to the base reset.
    ''' </summary>
    Protected Overrides Sub ResetBackingFields()
        MyBase.ResetBackingFields()
        _CosTheta = Nothing
        _SinTheta = Nothing
        _Ml = Nothing
        _Tl = Nothing
        _AngleMax = Nothing
    End Sub
#End Region

#Region "Common Terms"

    Protected ReadOnly Property Theta As Units.Angular
        Get
            ' Theta is not cached and is rebuilt on each read from Lug.Id. Only the longitudinal
            ' cylinder lug uses PairAngle, e.g. 60° gives 180−30 = 150°; any other Id gives 90°.
            Select Case Lug.Id
                Case "Lug_Cylinder_Longitudinal"
                    Dim _theta As New Units.Angular(Me, "θ", $"Angle from Bottom: 180-{Lug.PairAngle}/2", Nothing, , "Theta") With {.SetDefaultValue = Units.Angular.From.Degrees(180 - Lug.PairAngle.Degrees / 2)}
                    Return _theta
                Case Else
                    Dim loadAtVert As New Units.Angular(Me, "θ", $"Angle of Load off of vertical axis", Nothing, , "Theta") With {.SetDefaultValue = Units.Angular.From.Degrees(90)}
                    Return loadAtVert
            End Select
        End Get
    End Property
    Private _CosTheta As Units.Dimensionless
    Private ReadOnly Property CosTheta As Units.Dimensionless
        Get
            ' Cos and sin of θ are cached, so they keep the θ of their first read until the next
            ' reset.
            If _CosTheta Is Nothing Then _CosTheta = New Units.Dimensionless(Me, $"Cos({Theta})", "", Nothing, , "CosTheta") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Math.Cos(Theta.Radians.Value))}
            Return _CosTheta
        End Get
    End Property
    Private _SinTheta As Units.Dimensionless
    Private ReadOnly Property SinTheta As Units.Dimensionless
        Get
            If _SinTheta Is Nothing Then _SinTheta = New Units.Dimensionless(Me, $"Sin({Theta})", "", Nothing, , "SinTheta") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Math.Sin(Theta.Radians.Value))}
            Return _SinTheta
        End Get
    End Property

    Private _Ml As Units.Moment
    Private ReadOnly Property Ml As Units.Moment
        Get
            ' Ml = w·R²·(1/2 + cosθ + θ·sinθ − π·sinθ + sin²θ) with θ in radians; for θ 90° this
            ' is w·R²·(1.5 − π/2) ≈ −0.0708·w·R², so Ml can be negative.
            If _Ml Is Nothing Then _Ml = New Units.Moment(Me, Html.Subscript("M", "l"), $"Moment due to Load: {w}•{Rcyl.Squared}•(1/2+{CosTheta}+{Theta}•{SinTheta}-π•{SinTheta}+{SinTheta.Squared}", Nothing, , "Ml") With {.SetDefaultValue = Units.Moment.From.PoundInch(w.PoundPerInch * Rcyl.Inches ^ 2 * (1 / 2 + CosTheta.Value + Theta.Radians * SinTheta.Value - Math.PI * SinTheta.Value + SinTheta.Value ^ 2)), .SetDefaultKipIn_KNcm = True}
            Return _Ml
        End Get
    End Property

    Private _Tl As Units.Force
    Private ReadOnly Property Tl As Units.Force
        Get
            ' Tl = w·R·(sin²θ − 1/2), e.g. θ 90° gives 0.5·w·R and θ 150° gives −0.25·w·R.
            If _Tl Is Nothing Then _Tl = New Units.Force(Me, Html.Subscript("T", "l"), $"Force due to Load: {w}•{Rcyl}•({SinTheta.Squared}-1/2)", Nothing, , "Tl") With {.SetDefaultValue = Units.Force.From.Pounds(w.PoundPerInch * Rcyl.Inches * (SinTheta.Value ^ 2 - 1 / 2))}
            Return _Tl
        End Get
    End Property

    Private _AngleMax As Units.Angular
    Private ReadOnly Property AngleMax As Units.Angular
        Get
            ' Scans every whole degree from 0 to 180 and keeps the angle with the largest |M|. The
            ' strict comparison keeps the first angle on ties, and the start value lies below any
            ' magnitude, so 0° is taken first.
            If _AngleMax Is Nothing Then
                Dim Mmax_ As Double = Double.MinValue
                For degree As Integer = 0 To 180
                    Dim _Angle As New Units.Angular(Me, Html.Subscript("α", "max"), "Angle at Max Stress Location", Nothing, , "AngleMax") With {.SetDefaultValue = Units.Angular.From.Degrees(degree)}
                    Dim _M As Units.Moment = Me(_Angle)
                    If Extensions.Abs(_M.PoundInch.Value) > Mmax_ Then
                        _AngleMax = _Angle
                        Mmax_ = Extensions.Abs(_M.PoundInch.Value)
                    End If
                Next
            End If
            Return _AngleMax
        End Get
    End Property

    Default Protected ReadOnly Property M(Angle As Units.Angular) As Units.Moment
        Get
            ' A missing angle gives a default Moment rather than an error.
            If Angle Is Nothing Then Return New Units.Moment
            Dim SinAngle As New Units.Dimensionless(Me, $"Sin({Angle})", "", Nothing, , "M") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Math.Sin(Angle.Radians.Value))}
            Dim _cosAngle As New Units.Dimensionless(Me, $"Cos({Angle})", "", Nothing, , "M") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Math.Cos(Angle.Radians.Value))}
            ' Angles below θ use the first expression; at 0° every term but Ml vanishes, so M(0)
            ' equals Ml.
            If Angle.Degrees < Theta.Degrees Then
                Dim _M As New Units.Moment(Me, Html.Subscript("M", "max"), $"Moment @ {Angle}", Nothing, , "M") With {.SetDefaultValue = Units.Moment.From.PoundInch(Ml.PoundInch - Tl.Pounds * Rcyl.Inches * (1 - _cosAngle.Value) + w.PoundPerInch * Rcyl.Inches ^ 2 * (Angle.Radians * SinAngle.Value + _cosAngle.Value - 1)), .SetDefaultKipIn_KNcm = True}
                Return _M
            Else
                ' From θ on, the extra π·(sinθ − sin x) term is added, which is zero at x = θ, so
                ' the two branches meet there.
                Dim _M As New Units.Moment(Me, Html.Subscript("M", "max"), $"Moment @ {Angle}", Nothing, , "M") With {.SetDefaultValue = Units.Moment.From.PoundInch(Ml.PoundInch - Tl.Pounds * Rcyl.Inches * (1 - _cosAngle.Value) + w.PoundPerInch * Rcyl.Inches ^ 2 * (Angle.Radians * SinAngle.Value + _cosAngle.Value - 1 - Math.PI * SinAngle.Value + Math.PI * SinTheta.Value)), .SetDefaultKipIn_KNcm = True}
                Return _M
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property MMax As Units.Moment
        Get
            ' MMax keeps its sign; the base fb takes its magnitude.
            If _mmax Is Nothing Then _mmax = M(AngleMax)
            Return _mmax
        End Get
    End Property

#End Region

#Region "Output"

    Public Overrides Function Output(zTOCLevel As Integer) As ClsOutput_Collection
        ' TOCLevel is set first so that the header and TOC entry use the level passed in.
        TOCLevel = zTOCLevel
        Dim retcol As New ClsOutput_Collection
        retcol.AddHdr(TOCLevel, TOC, Title, , Result())
        retcol.AddLine("Roark's 'Formulas for Stress and Strain' 4th Edition, Table 8 Case 19", Colors.Goldenrod)
        Dim paramCol As New Entries From {Dcyl, Rcyl, Tcyl, Dc, Rm, F}
        ' Rectangle entries go straight after the cylinder inputs in the same two-column block,
        ' and the computed terms then follow in chain order.
        paramCol.AddRange(ParametersRectangles)
        retcol.AddEntries2Col(paramCol)
        retcol.Add(Rectangles.Sect_Prop_Table(True, True))
        retcol.AddEntries2Col(New IEntry() {I, S, A, w, Theta, Alpha, K2, AngleMax, MMax, fb, Fb_Allow, UnityRatio})
        retcol.AddBlank()

        Return retcol.With()
    End Function


#End Region


End Class
