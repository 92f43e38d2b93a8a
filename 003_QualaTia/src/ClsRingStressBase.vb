' Supplies the shared ring-bending check for a cylinder. Section terms come from a combined
' rectangle collection, and the load F is spread as a uniform line load. A maximum moment supplied
' by a derived class is turned into a bending stress and compared with an allowable. Each term is
' built on first read and cached in a backing field, and later terms read earlier ones, so reading
' UnityRatio pulls in the whole chain. A derived class must set F and Rectangles and call
' ResetBackingFields before reading any term, and must provide MMax.
Imports ZalsaDex
<Serializable>
Public MustInherit Class ClsRingStressBase
    Inherits ClsStressCheckBase
#Region "New"

    ''' <summary>
    ''' Protected and empty, so only derived classes create instances, and they set the inputs
    ''' themselves.
    ''' </summary>
    Protected Sub New()
    End Sub

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Extra rectangle entries kept only for listing with the other parameters; nothing in this
    ''' class reads them.
    ''' </summary>
    Protected Property ParametersRectangles As Entries

    ''' <summary>
    ''' Clears every cached term so that the next read recomputes it from the current F, Rectangles
    ''' and inherited inputs; overrides call this base version so the shared terms are cleared too.
    ''' </summary>
    Protected Overridable Sub ResetBackingFields()
        _dc = Nothing
        _rm = Nothing
        _Rcyl = Nothing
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

#End Region

#Region "Common Terms"

    Protected Property Rectangles As ClsRectangle_Collection

    Protected Property F As Units.Force
    Private _dc As Units.Length
    Protected ReadOnly Property Dc As Units.Length
        Get
            If _dc Is Nothing Then _dc = New Units.Length(Me, Html.Subscript("D", "c"), "Dist from Cyl OD to Centroid", Nothing, , "Dc") With {.SetDefaultValue = Units.Length.From.Inches(Rectangles.Comb_Xc)}
            Return _dc
        End Get
    End Property

    Private _rm As Units.Length
    Protected ReadOnly Property Rm As Units.Length
        Get
            ' Rm adds Dc to Rcyl, e.g. Rcyl 24 in and Dc 2 in give Rm 26 in.
            If _rm Is Nothing Then _rm = New Units.Length(Me, Html.Subscript("R", "m"), $"Radius to Ring Centroid: {Rcyl}+{Dc}", Nothing, , "Rm") With {.SetDefaultValue = Units.Length.From.Inches(Rcyl.Inches + Dc.Inches)}
            Return _rm
        End Get
    End Property

    Private _Rcyl As Units.Length
    Protected ReadOnly Property Rcyl As Units.Length
        Get
            ' Half of Dcyl, e.g. 48 in gives 24 in; Rm and w are both based on this radius.
            If _Rcyl Is Nothing Then _Rcyl = New Units.Length(Me, Html.Subscript("R", "cyl"), $"Radius: {Dcyl}/2", Nothing, , "Rcyl") With {.SetDefaultValue = Units.Length.From.Inches(Dcyl.Inches / 2)}
            Return _Rcyl
        End Get
    End Property

    Protected _a As Units.Area
    Protected ReadOnly Property A As Units.Area
        Get
            If _a Is Nothing Then _a = New Units.Area(Me, "A", "Area of Ring", Nothing, , "A") With {.SetDefaultValue = Units.Area.From.SquareInches(Rectangles.Comb_Area), .SetDefaultInchCmPrecise = True}
            Return _a
        End Get
    End Property

    Protected _i As Units.MomOfInertia
    Protected ReadOnly Property I As Units.MomOfInertia
        Get
            If _i Is Nothing Then _i = New Units.MomOfInertia(Me, "I", "Moment of Inertia", Nothing, , "I") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Rectangles.Comb_Iy), .SetDefaultInCmPrecise = True}
            Return _i
        End Get
    End Property

    Protected _s As Units.Volume
    Protected ReadOnly Property S As Units.Volume
        Get
            If _s Is Nothing Then _s = New Units.Volume(Me, "S", "Section Modulus of Ring", Nothing, , "S") With {.SetDefaultValue = Units.Volume.From.CubicInches(Rectangles.Comb_Sy), .SetDefaultInCmPrecise = True}
            Return _s
        End Get
    End Property

    Protected _alpha As Units.Dimensionless
    Protected ReadOnly Property Alpha As Units.Dimensionless
        Get
            ' Alpha = I/(A·Rm²), e.g. I 10 in⁴, A 5 in² and Rm 26 in give 10/(5·676) ≈ 0.00296.
            If _alpha Is Nothing Then _alpha = New Units.Dimensionless(Me, "α", $"Hoop Deformation Fac: {I}/({A}•{Rm.Superscript("2")})", Nothing, , "Alpha") With {.SetDefaultValue = Units.Dimensionless.From.Places5(I.InchesToFourth / (A.SquareInches * Rm.Inches ^ 2)), .SetDefaultScientific3 = True}
            Return _alpha
        End Get
    End Property

    Protected _k2 As Units.Dimensionless
    Protected ReadOnly Property K2 As Units.Dimensionless
        Get
            ' K2 is 1 minus Alpha, so the example above gives about 0.99704.
            If _k2 Is Nothing Then _k2 = New Units.Dimensionless(Me, Html.Subscript("K", "2"), $"Parameter:  {1}-{Alpha}", Nothing, , "K2") With {.SetDefaultValue = Units.Dimensionless.From.Places5(1 - Alpha.Value)}
            Return _k2
        End Get
    End Property

    Protected _w As Units.UniformForce
    Protected ReadOnly Property w As Units.UniformForce
        Get
            ' F is spread evenly over the circumference, e.g. 1000 lb on Rcyl 24 in gives
            ' 1000/(2π·24) ≈ 6.63 lb/in.
            If _w Is Nothing Then _w = New Units.UniformForce(Me, "w", $"Uniform Load: {F}/(2•π•{Rcyl})", Nothing, , "w") With {.SetDefaultValue = Units.UniformForce.From.PoundPerInch(F.Pounds / (2 * Math.PI * Rcyl.Inches)), .SetDefaultLbPerIn_NPerCm = True}
            Return _w
        End Get
    End Property

    ''' <summary>
    ''' Backing field that derived MMax overrides cache into, so it is cleared along with the other
    ''' terms.
    ''' </summary>
    Protected _mmax As Units.Moment
    Protected MustOverride ReadOnly Property MMax As Units.Moment
    Protected _fb As Units.Stress
    Protected ReadOnly Property fb As Units.Stress
        Get
            ' fb uses the magnitude of MMax, so fb and the unity ratio are never negative.
            If _fb Is Nothing Then _fb = New Units.Stress(Me, Html.Subscript("f", "b"), $"Bending Stress: {MMax}/{S}", Nothing, , "fb") With {.SetDefaultValue = Units.Stress.From.PSI(Math.Abs(MMax.PoundInch) / S.CubicInches)}
            Return _fb
        End Get
    End Property

    Protected _fb_allow As Units.Stress
    Protected ReadOnly Property Fb_Allow As Units.Stress
        Get
            ' Allowable is 1.25·Fyld/Nd, e.g. 36000 psi with Nd 2 gives 22500 psi.
            If _fb_allow Is Nothing Then _fb_allow = New Units.Stress(Me, Html.Subscript("F", "b"), $"Allow Bending: 1.25•{Fyld}/ {Nd} {Html.Subscript($"{Ref.Eqn}3-20")}", Nothing, , "Fb_Allow") With {.SetDefaultValue = Units.Stress.From.PSI((1.25 * Fyld.PSI) / Nd.Value)}
            Return _fb_allow
        End Get
    End Property

    Protected _unityRatio As Units.Unity
    Public Overrides ReadOnly Property UnityRatio As Units.Unity
        Get
            ' Ratio of fb to Fb_Allow, e.g. 15000/22500 gives 0.667; reading it forces MMax and
            ' the whole section chain.
            If _unityRatio Is Nothing Then _unityRatio = New Units.Unity(Me, Html.Subscript("UR", "ring"), $"Unity Ratio: {fb}/{Fb_Allow}", Nothing, , "UnityRatio") With {.SetDefaultValue = Units.Unity.From.Places3(fb.PSI / Fb_Allow.PSI)}
            Return _unityRatio
        End Get
    End Property
#End Region
End Class
