Option Explicit On
Option Strict On
Option Infer Off

Imports ZalsaDex
Imports ZalsaDex.Units

''' <summary>
''' Computes the bending stress in a ring that carries one point load at its bottom and reports it
''' against an allowable stress. The constructor stores the inputs, clears cached values and reads
''' fb, which derives the ring chain and records stress, allowable and weld load in the caller's
''' worst-case collection. The maximum moment is the larger magnitude of a positive and a negative
''' moment formula, and only that result is cached here. ResetBackingFields clears the cache, and
''' Output later prints the same quantities as a report.
''' </summary>
<Serializable>
Public Class ClsRingOneLoadAtBottom
    Inherits ClsRingStressBase

    ''' <summary>
    ''' A Nothing title falls back to the default, but WorstCaseCol is called directly, so passing
    ''' Nothing for it throws during construction.
    ''' </summary>
    Sub New(ByVal _Lug As ILugBase,
            ByVal _Load As ClsPtLoad,
            ByVal WorstCaseCol As ClsWorstCase_Collection,
            ByVal _TitleBase As String,
            ByVal _F As Units.Force,
            ByVal _Rectangles As ClsRectangle_Collection,
            ByVal _ParametersRectangles As Entries)

        TitleBase = If(_TitleBase Is Nothing, "Ring Bending Stress", _TitleBase)
        Lug = _Lug
        Load = _Load
        F = _F
        Rectangles = _Rectangles
        ParametersRectangles = _ParametersRectangles
        ' Clearing the cached values before fb is read below means each intermediate is derived
        ' from the inputs just assigned.
        ResetBackingFields()

        ' Reading fb here computes the whole ring chain during construction, so every input must
        ' be assigned above this line.
        WorstCaseCol.AddMaxStress(TitleBase, fb.KSI.Value, Fb_Allow.KSI.Value, PublicUnits.Unit.Stress.Ksi_Mpa.Places2, WeldLoad.Num, False, False, 0, True, "", Nothing, Nothing)

    End Sub


    '**********************************
    ' Override Backing Files so that New CrossSection Properties Don't Accidentally Keep Backing Files
    'OutputSubclass (Only Backing Fields)
    '*********************************
    Protected Overrides Sub ResetBackingFields()
        ' The base class clears its own cache first. A new cached field added to this class also
        ' needs a line here, or its stale value would survive a change of inputs.
        MyBase.ResetBackingFields()
        _i = Nothing
        _s = Nothing
        _a = Nothing
        _w = Nothing
        _alpha = Nothing
        _k2 = Nothing
        _mmax = Nothing
        _fb = Nothing
        _fb_allow = Nothing
        _unityRatio = Nothing
    End Sub


    ''' <summary>
    ''' The sign depends on K2: while K2 is below 1.6508 the moment is negative, and above it the
    ''' value turns positive.
    ''' </summary>
    Private ReadOnly Property Mneg As Units.Moment
        Get
            ' The negative moment uses the coefficient (1.6508 − K2) with a leading minus.
            ' Example: w = 10 lb/in, Rm = 20 in, K2 = 1 gives −10•400•0.6508 = −2603.2 lb-in.
            Return New Units.Moment(Me, Html.Subscript("M", "-"),
                                    $"Max -Moment: -{w}•{Rm.Squared()}•(1.6508-{K2})") With {
                                    .SetDefaultValue = Units.Moment.From.PoundInch(-w.PoundPerInch *
                                                                                   Rm.Inches ^ 2 *
                                                                                   (1.6508 - K2.Value)),
                                    .SetDefaultKipIn_KNcm = True}
        End Get
    End Property

    Private ReadOnly Property Mpos As Units.Moment
        Get
            ' With the same w and Rm, this gives 1.5•10•400 = 6000 lb-in.
            Return New Units.Moment(Me, Html.Subscript("M", "+"),
                                    $"Max +Moment: (3/2)•{w}•{Rm.Squared()}") With {
                                    .SetDefaultValue = Units.Moment.From.PoundInch(1.5 * w.PoundPerInch *
                                                                                   (Rm.Inches ^ 2)),
                                    .SetDefaultKipIn_KNcm = True}
        End Get
    End Property
    Protected Overrides ReadOnly Property Mmax As Units.Moment
        Get
            ' Only Mmax is cached. Mpos and Mneg are rebuilt on every read, and ResetBackingFields
            ' clears _mmax.
            If _mmax Is Nothing Then
                ' Both moments are compared by absolute value, so the cached result is never
                ' negative. With the sample values, |6000| against |−2603.2| gives 6000 lb-in.
                _mmax = New Units.Moment(Me, Html.Subscript("M", "max"),
                                         $"Max Moment: Max(|{Mpos}|, |{Mneg}|)") With {
                                         .SetDefaultValue = Units.Moment.From.PoundInch(Math.Max(Math.Abs(CDbl(Mpos.PoundInch)),
                                                                                                 Math.Abs(CDbl(Mneg.PoundInch)))),
                                         .SetDefaultKipIn_KNcm = True}
            End If
            Return _mmax
        End Get
    End Property

#Region " Summary Outputs "


    Public Overrides Function Output(ByVal zTOCLevel As Integer) As ClsOutput_Collection
        ' TOCLevel is set first because the header added below uses it.
        TOCLevel = zTOCLevel

        Output = New ClsOutput_Collection

        ' Passing Result() here, and reading the entries further down, can trigger the cached
        ' calculations if they have not already run.
        Output.AddHdr(TOCLevel, TOC, Title, "", Result())

        Output.AddLine("Roark's 'Formulas for Stress and Strain' 7th Edition, Table 9.2 Case 15",
                            System.Windows.Media.Colors.Goldenrod)


        Dim Params As New Entries From {Dcyl, Rcyl, Tcyl, Dc, Rm, F}
        ' The rectangle parameters follow the fixed cylinder and load entries in the same
        ' two-column block.
        Params.AddRange(ParametersRectangles)
        Output.AddEntries2Col(Params)
        Output.Add(Rectangles.Sect_Prop_Table(True, True))

        Output.AddEntries2Col(New IEntry() {I, S, A, w, Alpha, K2})
        ' Moments and stress come after the section properties and coefficients they depend on.
        Output.AddEntries2Col(New IEntry() {Mneg, Mpos, Mmax, fb, Fb_Allow, UnityRatio})
        Output.AddBlank()

        Return Output.[With]()
    End Function

#End Region

End Class 'Ring
