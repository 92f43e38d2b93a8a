' Checks a pipe for combined axial and bending stress and reports a unity ratio. Construction
' stores the lug and load and at once evaluates UnityRatio, which pulls every other property in
' turn: the corrected pipe load feeds the resultant moment and axial force, the pipe geometry
' gives the area and section modulus, and the diameter-to-thickness ratio picks the allowable
' bending stress. The corrected load is built once and cached, while every other property rebuilds
' its value object on each read. ParameterCol lists the same values for display, ending with the
' unity ratio.
Option Strict On
Option Explicit On

Imports ZalsaDex
Imports ZalsaDex.Units

<Serializable>
Partial Public Class ClsPipeAxialBending
    Inherits ClsStressCheckBase
    ''' <summary>
    ''' Used as the report title; the short form below labels the ratio in the worst-case
    ''' collection.
    ''' </summary>
    Private Const DescriptionLong As String = "Pipe Axial and Bending Stress"
    Private Const DescriptionShort As String = "Pipe Axial & Bending"

    ''' <summary>
    ''' Lug and Load must be assigned before AddRatio runs, because reading UnityRatio there
    ''' evaluates the whole chain through PipeLoad.
    ''' </summary>
    Sub New(_Lug As ILugBase, _Load As ClsPtLoad, WorstCaseCol As ClsWorstCase_Collection)
        TitleBase = DescriptionLong
        Lug = _Lug
        Load = _Load
        ' Reports the ratio computed for the lug and load just assigned.
        WorstCaseCol.AddRatio(DescriptionShort, UnityRatio.Value, 1, WeldLoad.Num, False, False, 0, 0, False, "", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Diameter-to-thickness ratio, e.g. Dt 4.5 in and Tt 0.237 in give 18.987; it is compared with
    ''' the two limits below to choose the compactness case.
    ''' </summary>
    Private ReadOnly Property DtRatio As Units.Dimensionless
        Get
            DtRatio = New Units.Dimensionless(Me, "λ",
                    $"Compact Ratio: {Dt}/{Tt}") With {
                    .SetDefaultValue = Units.Dimensionless.From.Places3(Dt.Inches / Tt.Inches),
                    .SetDefaultFlex3 = True} ' Chapter 3  1.9.1 
        End Get
    End Property


    Private _PipeLoad As ClsPtLoad
    ''' <summary>
    ''' Builds the corrected pipe load once per instance from a weld stress helper for the current
    ''' lug and load; later changes to Lug or Load are not seen once it is cached.
    ''' </summary>
    Private Function PipeLoad() As ClsPtLoad

        If _PipeLoad Is Nothing Then
            Dim WSL As New ClsWeldStressLug(Lug, Load, Nothing)
            _PipeLoad = WSL.WeldLoadsCorrected()
        End If

        Return _PipeLoad

    End Function


    ''' <summary>
    ''' With E 29,000,000 psi and Fyld 36,000 psi this limit is 0.07•29,000,000/36,000 = 56.389.
    ''' </summary>
    Private ReadOnly Property RatioCompact As Units.Dimensionless
        Get
            RatioCompact = New Units.Dimensionless(Me, Html.Subscript("λ", "c"),
                                                   $"Compact Limit: 0.07•{E}/{Fyld}") With {
                                                   .SetDefaultValue = Units.Dimensionless.From.Places3(0.07 * E.PSI / Fyld.PSI),
                                                   .SetDefaultFlex3 = True} 'Chapter 3-9
        End Get
    End Property

    ''' <summary>
    ''' With the same E and Fyld this limit is 0.31•29,000,000/36,000 = 249.722.
    ''' </summary>
    Private ReadOnly Property RatioNonCompact As Units.Dimensionless
        Get
            RatioNonCompact = New Units.Dimensionless(Me, Html.Subscript("λ", "nc"),
                                                      $"Non-Compact Limit: 0.31•{E}/{Fyld}") With {
                                                      .SetDefaultValue = Units.Dimensionless.From.Places3(0.31 * E.PSI / Fyld.PSI),
                                                      .SetDefaultFlex3 = True} 'Chapter 3-9
        End Get
    End Property

    ''' <summary>
    ''' Uses the same three-way test as FbAllow, so the flag shown in the report matches the
    ''' allowable chosen.
    ''' </summary>
    Private ReadOnly Property IsCompact As Units.Boolean
        Get
            ' A ratio of 18.987 is below 56.389, so it takes the compact case.
            If DtRatio.Value < RatioCompact.Value Then
                IsCompact = New Units.Boolean(Me, "Comp", $"Is Compact? {DtRatio} < {RatioCompact}") With {
                                              .Value = True} 'Chapter 3-9
            ElseIf DtRatio.Value >= RatioCompact.Value AndAlso DtRatio.Value <= RatioNonCompact.Value Then
                ' The ratio lies between the two limits, including both end values, and is
                ' reported as non-compact.
                IsCompact = New Units.Boolean(Me, "Comp", $"Is Compact? {RatioCompact} ≤ {DtRatio} < {RatioNonCompact}") With {
                                             .Value = False} 'Chapter 3-9
            Else
                ' Above the non-compact limit the section is flagged as not compact and no case
                ' applies.
                IsCompact = New Units.Boolean(Me, "Comp", $"Is Compact? Not Defined for this {DtRatio}") With {
                                             .Value = False} 'Chapter 3-9
            End If
        End Get
    End Property

    Private ReadOnly Property FbAllow As Stress
        Get
            Dim Sub_b As String = Html.Subscript("F", "b")
            ' Compact case: with Fyld 36,000 psi and Nd 2 this gives 1.1•36,000/2 = 19,800 psi.
            If DtRatio.Value < RatioCompact.Value Then
                FbAllow = New Units.Stress(Me, Sub_b, $"Allow (Compact): 1.1•{Fyld}/{Nd} {Html.Subscript(Ref.Eqn & "3-6")}") With {
                   .SetDefaultValue = Units.Stress.From.PSI(1.1 * Fyld.PSI / Nd.Value),
                   .SetDefaultKsiMPa = True} ' Chapter 3-6 
            ElseIf DtRatio.Value >= RatioCompact.Value AndAlso DtRatio.Value <= RatioNonCompact.Value Then
                FbAllow = New Units.Stress(Me, Sub_b, $"Allow (Non-Compact): {Fyld}/{Nd} {Html.Subscript(Ref.Eqn & "3-9")}") With {
                   .SetDefaultValue = Units.Stress.From.PSI(Fyld.PSI / Nd.Value),
                   .SetDefaultKsiMPa = True} ' Chapter 3-9 
            Else
                ' Past the non-compact limit a fixed 1000 psi is used, so the unity ratio still
                ' yields a number.
                FbAllow = New Units.Stress(Me, Sub_b, $"Allow Bend Not Defined for this {DtRatio}") With {
                                           .SetDefaultValue = Units.Stress.From.PSI(1000),
                                           .SetDefaultKsiMPa = True} ' Chapter 3-9 
            End If
        End Get
    End Property

    ''' <summary>
    ''' Section modulus of a hollow round tube: Dt 4.5 in and Tt 0.237 in give an inner diameter of
    ''' 4.026 in and (π/144)•(410.063−262.722) ≈ 3.214 in³.
    ''' </summary>
    Private ReadOnly Property Sp() As Units.Volume
        Get
            Sp = New Units.Volume(Me, Html.Subscript("S", "p"),
                                 $"(π/(32•{Dt}))•({Dt.Superscript("4")}-({Dt}-2•{Tt}){Html.Superscript("", "4")})") With {
                                 .SetDefaultValue = Units.Volume.From.CubicInches(Math.PI / (32 * Dt.Inches) * (Dt.Inches ^ 4 - (Dt.Inches - (2 * Tt.Inches)) ^ 4))}
        End Get
    End Property


    ''' <summary>
    ''' Resultant of the two bending moments, e.g. My 3000 and Mz 4000 lb·in give 5000 lb·in; the
    ''' sign is lost, which suits the bending term.
    ''' </summary>
    Private ReadOnly Property M() As Units.Moment
        Get
            M = New Units.Moment(Me, "M", $"Moment  ({PipeLoad.My.Squared()}+{PipeLoad.Mz.Squared()}){Extensions.SquareRoot("")}") With {
                                 .SetDefaultValue = Units.Moment.From.PoundInch(Math.Sqrt((PipeLoad.My.PoundInch ^ 2) + (PipeLoad.Mz.PoundInch ^ 2))),
                                 .SetDefaultKipIn_KNcm = True}
        End Get
    End Property

    ''' <summary>
    ''' With M 5000 lb·in and Sp 3.214 in³ this is about 1556 psi.
    ''' </summary>
    Private ReadOnly Property Fb As Units.Stress
        Get
            Fb = New Units.Stress(Me, Html.Subscript("f", "b"), $"Bending Stress: {M}/{Sp}") With {
                                  .SetDefaultValue = Units.Stress.From.PSI(M.PoundInch / Sp.CubicInches),
                                  .SetDefaultKsiMPa = True} ' Chapter 3-6 
        End Get
    End Property

    ''' <summary>
    ''' Annular area, e.g. (π/4)•(20.25−16.209) ≈ 3.174 in² for the pipe above.
    ''' </summary>
    Private ReadOnly Property Ap() As Units.Area
        Get
            Ap = New Units.Area(Me, Html.Subscript("A", "p"),
                                 $"Area: (π/4)•({Dt.Superscript("2")}-({Dt}-2•{Tt}){Html.Superscript("", "2")})") With {
                                 .SetDefaultValue = Units.Area.From.SquareInches(Math.PI / 4 * ((Dt.Inches ^ 2) - (Dt.Inches - (2 * Tt.Inches)) ^ 2))}
        End Get
    End Property



    Private ReadOnly Property Fx As Units.Force
        Get
            ' The sign is kept. Compression gives a negative ft; the unity ratio uses its magnitude.
            Fx = New Units.Force(Me, Html.Subscript("F", "x"), "Pipe Tension (- is Compression)") With {
                                 .SetDefaultValue = Units.Force.From.Pounds(CDbl(PipeLoad.Fx.Pounds)),
                                 .SetDefaultKipKN = True}
        End Get
    End Property

    ''' <summary>
    ''' With Fx −10,000 lb and Ap 3.174 in² this is about −3151 psi.
    ''' </summary>
    Private ReadOnly Property Ft As Units.Stress
        Get
            Ft = New Units.Stress(Me, Html.Subscript("f", "t"), $"Tensile Stress: {Fx}/{Ap}") With {
                                  .SetDefaultValue = Units.Stress.From.PSI(Fx.Pounds / Ap.SquareInches),
                                  .SetDefaultKsiMPa = True} ' Chapter 3-7 
        End Get
    End Property
    ''' <summary>
    ''' The axial allowable does not depend on compactness: 36,000/2 = 18,000 psi for the values
    ''' above.
    ''' </summary>
    Private ReadOnly Property FtAllow As Units.Stress
        Get
            FtAllow = New Units.Stress(Me, Html.Subscript("F", "t"), $"Allow Tensile: {Fyld}/{Nd} {Html.Subscript(Ref.Eqn & "3-1")}") With {
                                       .SetDefaultValue = Units.Stress.From.PSI(Fyld.PSI / Nd.Value),
                                       .SetDefaultKsiMPa = True} ' Chapter 3-1    
        End Get
    End Property
    ''' <summary>
    ''' With the values above: 3151/18,000 + 1556/19,800 ≈ 0.175 + 0.079 = 0.254.
    ''' </summary>
    Public Overrides ReadOnly Property UnityRatio() As Units.Unity
        Get
            UnityRatio = New Units.Unity(Me, "UR", $"Unity Ratio: {Ft}/{FtAllow}+{Fb}/{FbAllow}") With {
                                           .SetDefaultValue = Units.Unity.From.Places3(Math.Abs(Ft.PSI) / FtAllow.PSI + Fb.PSI / FbAllow.PSI)}
        End Get
    End Property

    ''' <summary>
    ''' Entries are added in pairs that sit side by side in the report, so changing the order
    ''' changes the layout.
    ''' </summary>
    Protected Overrides Function ParameterCol() As Entries
        ' Pipe Axial Bending always have a Pipe
        ParameterCol = New Entries
        ParameterCol.Add(Fx)
        ParameterCol.Add(DtRatio)
        ParameterCol.Add(PipeLoad.My)
        ParameterCol.Add(RatioCompact)
        ParameterCol.Add(PipeLoad.Mz)
        ParameterCol.Add(RatioNonCompact)
        ParameterCol.Add(M)
        ParameterCol.Add(IsCompact)
        ParameterCol.Add(Ap)
        ParameterCol.Add(Sp)
        ParameterCol.Add(Ft)
        ParameterCol.Add(FtAllow)
        ParameterCol.Add(Fb)
        ParameterCol.Add(FbAllow)
        ParameterCol.Add(PublicConst.Blank)


        ' Pipe has Something Blank Between P and F

        ParameterCol.Add(UnityRatio)
        ' Each call builds a new collection and re-evaluates every property, apart from the cached
        ' pipe load.
        Return ParameterCol

    End Function


End Class
