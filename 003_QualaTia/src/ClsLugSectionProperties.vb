' Computes the section properties, load effects and stress checks at one cut through a lug, taken
' at DistFromHole from the hole centre. The cut is modelled as a collection of rectangles: lug
' plate strips left and right of the hole, up to four cheek plate strips, and two stiffener strips
' when the cut lies in the stiffened region. That collection is analysed to give area, inertias,
' section moduli, radius of gyration and centroid offset. Moments and stresses are derived from
' Fs, Fa and Fw, and allowables come from a single rectangle or an I-shape. Most results are
' cached on first read, so Lug, DistFromHole, Load and the overrides must be set before any
' derived value is read.
Imports ZalsaDex
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units

<Serializable>
Public Class ClsLugSectionProperties
  Inherits ClsStressCheckBase
  ''' <summary>
  ''' Distance from the hole centre to the cut, in inches. Every width, moment arm and the
  ''' base-distance test depends on it, so it must be set before any cached property is first read.
  ''' </summary>
  Public ReadOnly Property DistFromHole As New Length(Me, "Dist", "Distance From Hole", parameter:="DistFromHole")
  Public Sub New()
    _Rectangles = Nothing
  End Sub
  ''' <summary>
  ''' Normal constructor: the section geometry is derived from the lug on demand. Load may be left
  ''' out, but WeldLoadAtBase reads it.
  ''' </summary>
  Public Sub New(_Lug As ILugBase, _DistFromHole As Double, Optional _Load As ClsPtLoad = Nothing)
    Lug = _Lug
    DistFromHole.Inches.Value = _DistFromHole
    Load = _Load
    _Rectangles = Nothing
  End Sub
  ''' <summary>
  ''' Seeds the width overrides and the cached section properties directly from given values in
  ''' inches. Area, the inertias, the moduli, Rmin and Dxc then never fall back to Rectangles, whose
  ''' own setup still reads the lug for Lunbraced and the material.
  ''' </summary>
  Public Sub New(_Dist As Double, _WidthLeft As Double, _WidthRight As Double, _HoleWidth As Double, _CheekWidth As Double, _Area As Double, _Istrong As Double, _Sstrong As Double, _Iweak As Double, _Sweak As Double, _Rg As Double, _Dc As Double)
    DistFromHole.Inches.Value = _Dist
    WidthLeftOverride = Length.From.Inches(_WidthLeft)
    WidthRightOverride = Length.From.Inches(_WidthRight)
    WidthHoleOverride = Length.From.Inches(_HoleWidth)
    WidthCheekOverride = Length.From.Inches(_CheekWidth)
    Me._Area = Area.From.SquareInches(_Area)
    Me._Istrong = MomOfInertia.From.InchesToFourth(_Istrong)
    Me._Sstrong = Volume.From.CubicInches(_Sstrong)
    Me._Iweak = MomOfInertia.From.InchesToFourth(_Iweak)
    Me._Sweak = Volume.From.CubicInches(_Sweak)
    _Rmin = Length.From.Inches(_Rg)
    _Dxc = Length.From.Inches(_Dc)
    _Rectangles = Nothing
  End Sub
  ''' <summary>
  ''' Returns 0 when there is no lug, so a section without a lug has its cut at the base.
  ''' </summary>
  Private Function DistFromBase() As Double
    If Lug Is Nothing Then Return 0
    Return Lug.DistFromBase(DistFromHole)
  End Function
  ''' <summary>
  ''' When set, the override is returned as is and the width is not taken from the lug. The same
  ''' holds for the other three width overrides.
  ''' </summary>
  Public WidthLeftOverride As Length
  Public ReadOnly Property WidthLeft As Length
    Get
      If WidthLeftOverride IsNot Nothing Then Return WidthLeftOverride
      Return Lug.WidthLeft(DistFromHole).CopyTo(Me, "WidthLeft")
    End Get
  End Property
  Public WidthRightOverride As Length
  Public ReadOnly Property WidthRight As Length
    Get
      If WidthRightOverride IsNot Nothing Then Return WidthRightOverride
      Return Lug.WidthRight(DistFromHole).CopyTo(Me, "WidthRight")
    End Get
  End Property
  Public WidthCheekOverride As Length
  Public ReadOnly Property WidthCheek As Length
    Get
      If WidthCheekOverride IsNot Nothing Then Return WidthCheekOverride
      Dim Width As Double = 0
      ' A cheek plate cuts the section only while the cut lies within the plate's radius, Dc/2.
      ' Past that radius the width stays 0 and Rectangles adds no cheek strips.
      If Lug.IsCheek AndAlso DistFromHole.Inches <= Lug.CheekPlate.Dc.Inches / 2 Then
        ' Chord length of a circle at offset DistFromHole. For example, Dc = 4 and a cut 1 in from
        ' the hole give 2•√(2²−1²) = 3.464 in.
        Width = 2 * ((Lug.CheekPlate.Dc.Inches / 2) ^ 2 - DistFromHole.Inches ^ 2) ^ 0.5
      End If
      Return New Length(Me, Html.Subscript("W", "cheek"), "Width of Cheek Plate", parameter:="WidthCheek") With {.SetDefaultValue = Length.From.Inches(Width)}
    End Get
  End Property
  Public WidthHoleOverride As Length
  Public ReadOnly Property WidthHole As Length
    Get
      If WidthHoleOverride IsNot Nothing Then Return WidthHoleOverride
      Dim Width As Double = 0
      ' The hole removes material only while the cut lies within the hole radius. A nonzero width
      ' also switches Ft_Allow to the net-section value.
      If DistFromHole.Inches <= Dh.Inches / 2 Then
        ' A cut that IsEqual places at the hole edge, within 0.01 in, is given a width of 0.
        ' Otherwise the chord formula applies: Dh = 2 and a cut 0.5 in from the hole give
        ' 2•√(1−0.25) = 1.732 in.
        Width = If(IsEqual(Dh.Inches / 2, DistFromHole.Inches, 0.01), 0, 2 * ((Dh.Inches / 2) ^ 2 - DistFromHole.Inches ^ 2) ^ 0.5)
      End If
      Return New Length(Me, Html.Subscript("W", "hole"), "Width of Hole", parameter:="WidthHole") With {.SetDefaultValue = Length.From.Inches(Width)}
    End Get
  End Property
  Private _SingleRectangle As ClsRectangle
  ''' <summary>
  ''' Built once as a single plate of thickness T from W1 and W2, over Lunbraced, with the lug
  ''' material's Fy, Fu and E in ksi and Nd, in English units. It supplies the allowables, Cb and
  ''' Thk for non-I-beam sections, so Lug must be set before the first read.
  ''' </summary>
  Private Function SingleRectangle() As ClsRectangle
    If _SingleRectangle Is Nothing Then
      _SingleRectangle = New ZalsaDex.ClsRectangle("", T.Inches, W1.Inches, 0, W2.Inches, Lunbraced.Inches, Lug.Material.Fy.KSI, Lug.Material.Fu.KSI, Lug.Material.E.KSI, Nd.Value, "ENGLISH", 0)
    End If
    Return _SingleRectangle
  End Function
  Private _Lb As Length
  Public ReadOnly Property Lb As Length
    Get
      ' UseLb_Eqn is always True, so the first Case holds exactly when the lug's Id is one of the
      ' listed types.
      Dim UseLb_Eqn As Boolean = True '3-26, 3-29, 3-31, 3-32
      If _Lb Is Nothing Then
        _Lb = New Length(Me, Html.Subscript("L", "b"), "Unbraced Length", parameter:="Lb")
        Select Case True
          ' For the listed lug types, the unbraced length is Hl.
          Case UseLb_Eqn = (Lug.Id.[In]({"Lug_Cylinder_Vertical", "Lug_IBeam_Lapped", "Lug_IBeam_End", "Lug_Channel_Web", "Lug_Channel_End", "Lug_Plate_Perpendicular"}))
            _Lb.Description = $"Unbraced Length: {Hl}"
            _Lb.Inches.Value = Hl.Inches
          ' For other stiffened lugs, only L1 counts. Any remaining lug uses L1 + L2.
          Case Lug.IsStiff
            _Lb.Description = $"Unbraced Length: {L1}"
            _Lb.Inches.Value = L1.Inches
          Case Else
            _Lb.Description = $"Unbraced Length: {L1}+{L2}"
            _Lb.Inches.Value = L1.Inches + L2.Inches
        End Select
      End If
      Return _Lb
    End Get
  End Property
  Private _Ft_Allow As Stress
  Public ReadOnly Property Ft_Allow As Stress
    Get
      If _Ft_Allow Is Nothing Then
        ' Uses the net-section allowable when the hole cuts this section, and the gross-section
        ' allowable otherwise.
        _Ft_Allow = If(WidthHole.Inches > 0, SingleRectangle.Ftn_Allow, SingleRectangle.Ftg_Allow).MoveTo(Me, "Ft_Allow")
      End If
      Return _Ft_Allow
    End Get
  End Property
  Private _Fbw_Allow As Stress
  Public ReadOnly Property Fbw_Allow As Stress
    Get
      If _Fbw_Allow Is Nothing Then
        ' Below L1 on a stiffened lug, the I-shape supplies the weak-axis allowable. Elsewhere the
        ' single rectangle supplies it.
        _Fbw_Allow = If(IsIBeamSection, IShape.Fb_Weak, SingleRectangle.AllowWeakBendStress).MoveTo(Me, "Fbw_Allow")
      End If
      Return _Fbw_Allow
    End Get
  End Property
  Private _Fbs_Allow As Stress
  Public ReadOnly Property Fbs_Allow As Stress
    Get
      If _Fbs_Allow Is Nothing Then
        ' The I-shape value is used in the stiffened region. Elsewhere the rectangle formula
        ' chosen by Ratio is used.
        _Fbs_Allow = If(IsIBeamSection, IShape.Fb_Strong, Fbs_Allow_Rectangle).MoveTo(Me, "Fbs_Allow")
      End If
      Return _Fbs_Allow
    End Get
  End Property
  Private _Fbs_Allow_Rectangle As Stress
  ''' <summary>
  ''' Picks one of three equations by comparing Ratio with LimitLwr and LimitUpr, each rounded to
  ''' three places. EqnValue repeats the same choice for display. For example, E = 29000 ksi and
  ''' Fyld = 36 ksi give limits of 64.4 and 1530.6. A Ratio of 106.7 therefore falls under 3-22.
  ''' </summary>
  Public ReadOnly Property Fbs_Allow_Rectangle As Stress
    Get
      If _Fbs_Allow_Rectangle Is Nothing Then
        Dim New_Fbs_Allow As New Stress(Me, Html.Subscript("F", "bs"), "", parameter:="Fbs_Allow_Rectangle")
        Select Case True
          ' For short or stocky sections, the allowable is 1.25•Fyld/Nd.
          Case Ratio.Places3 <= LimitLwr.Places3 ' Eqn 3-20
            New_Fbs_Allow.KSI.Value = 1.25 * Fyld.KSI / Nd.Value
            New_Fbs_Allow.Description = $"Allow Strong Axis Bend: 1.25•{Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-20")}"
          ' In the middle range, the 3-22 value is computed first and then compared against the
          ' 3-20 cap.
          Case Ratio.Places3 > LimitLwr.Places3 And Ratio.Places3 <= LimitUpr.Places3 ' Eqn 3-22
            New_Fbs_Allow.KSI.Value = Cb.Places3 * (1.52 - 0.274 * Ratio.Places3 * Fyld.KSI / E.KSI) * Fyld.KSI / Nd.Value
            ' The allowable never exceeds 1.25•Fyld/Nd. When the formula gives more, the cap
            ' replaces it.
            If New_Fbs_Allow.KSI.Value > 1.25 * Fyld.KSI / Nd.Value Then ' Use EQN. 3.20
              New_Fbs_Allow.KSI.Value = 1.25 * Fyld.KSI / Nd.Value
              New_Fbs_Allow.Description = $"Allow Strong Axis Bend: 1.25•{Fyld}/{Nd} {Html.Subscript($"{Ref.Eqn}3-22")}"
            Else
              ' Below the cap, the value is recomputed with Lb•D/Thk² in place of Ratio, and Nd is
              ' used directly rather than through .Value.
              New_Fbs_Allow.KSI.Value = Cb.Places3 * (1.52 - 0.274 * (Lb.Inches * D.Inches / Thk.Inches ^ 2) * (Fyld.KSI / E.KSI)) * (Fyld.KSI / Nd)
              New_Fbs_Allow.Description = $"Allow Bend: {Cb}•[1.52-0.274•({Lb}•{D}/{Thk}{Html.Superscript("", "2")})•({Fyld}/{E})]•({Fyld}/{Nd}) {Html.Subscript($"{Ref.Eqn}3-22")}"
            End If
          ' Past LimitUpr, the allowable falls off inversely with Ratio: 1.9•E•Cb/(Nd•Ratio).
          Case Else ' EQN 3-24
            New_Fbs_Allow.KSI.Value = 1.9 * E.KSI * Cb.Places3 / (Nd.Value * Ratio.Places3)
            New_Fbs_Allow.Description = $"Allow Strong Bend: 1.9•E•{Cb}/[{Nd}•({Lb}•{D}/{Thk}{Html.Superscript("", "2")}) {Html.Subscript($"{Ref.Eqn}3-24")}"
        End Select
        _Fbs_Allow_Rectangle = New_Fbs_Allow
      End If
      Return _Fbs_Allow_Rectangle
    End Get
  End Property
  Private _Eqn3_20 As Dimensionless
  ''' <summary>
  ''' Equations 3-20, 3-22 and 3-24 are display-only labels whose descriptions interpolate the
  ''' current values. They are cached on first read, so they reflect the inputs as they stood at
  ''' that moment.
  ''' </summary>
  Public ReadOnly Property Eqn3_20 As Dimensionless
    Get
      If _Eqn3_20 Is Nothing Then
        _Eqn3_20 = New Dimensionless(Me, "E:3-20", $"Equation 3-20: {Ratio} ≤ {LimitLwr}       | {Fbs_Allow} = 1.25•{Fyld}/{Nd}", parameter:="Eqn3_20")
      End If
      Return _Eqn3_20
    End Get
  End Property
  Private _Eqn3_22 As Dimensionless
  Public ReadOnly Property Eqn3_22 As Dimensionless
    Get
      If _Eqn3_22 Is Nothing Then
        _Eqn3_22 = New Dimensionless(Me, "E:3-22", $"Equation 3-22: {LimitLwr} < {Ratio} ≤ {LimitUpr} | {Fbs_Allow} = {IShape.Cltb}•{Cb}•[1.52-0.274•{Ratio}•{Fyld}/{E}]•{Fyld}/{Nd} ≤ 1.25•{Fyld}/{Nd}", parameter:="Eqn3_22")
      End If
      Return _Eqn3_22
    End Get
  End Property
  Private _Eqn3_24 As Dimensionless
  Public ReadOnly Property Eqn3_24 As Dimensionless
    Get
      If _Eqn3_24 Is Nothing Then
        _Eqn3_24 = New Dimensionless(Me, "E:3-24", $"Equation 3-24: {Ratio} > {LimitUpr}       | {Fbs_Allow} = {IShape.Cltb}•1.9•{E}•{Cb}/({Nd}•{Ratio}) ≤ 1.25•{Fyld}/{Nd}", parameter:="Eqn3_24")
      End If
      Return _Eqn3_24
    End Get
  End Property
  Private _Area As Area
  Public ReadOnly Property Area As Area
    Get
      ' This property and the other section properties below take their default from the analysed
      ' Rectangles. The 12-argument constructor bypasses this by filling the backing field first.
      If _Area Is Nothing Then _Area = New Area(Me, "A", "Area", parameter:="Area") With {.SetDefaultValue = Area.From.SquareInches(Rectangles.Comb_Area), .SetDefaultInchCmPrecise = True}
      Return _Area
    End Get
  End Property
  Private _Istrong As MomOfInertia
  Public ReadOnly Property Istrong As MomOfInertia
    Get
      If _Istrong Is Nothing Then _Istrong = New MomOfInertia(Me, Html.Subscript("I", "s"), "Moment of Inertia Strong Axis", parameter:="Istrong") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Rectangles.Comb_Ix), .SetDefaultInCmPrecise = True}
      Return _Istrong
    End Get
  End Property
  Private _Sstrong As Volume
  Public ReadOnly Property Sstrong As Volume
    Get
      If _Sstrong Is Nothing Then _Sstrong = New Volume(Me, Html.Subscript("S", "s"), "Section Modulus Strong Axis", parameter:="Sstrong") With {.SetDefaultValue = Volume.From.CubicInches(Rectangles.Comb_Sx)}
      Return _Sstrong
    End Get
  End Property
  Private _Iweak As MomOfInertia
  Public ReadOnly Property Iweak As MomOfInertia
    Get
      If _Iweak Is Nothing Then _Iweak = New MomOfInertia(Me, Html.Subscript("I", "w"), "Moment of Inertia Weak Axis", parameter:="Iweak") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Rectangles.Comb_Iy), .SetDefaultInCmPrecise = True}
      Return _Iweak
    End Get
  End Property
  Private _Sweak As Volume
  Public ReadOnly Property Sweak As Volume
    Get
      If _Sweak Is Nothing Then _Sweak = New Volume(Me, Html.Subscript("S", "w"), "Section Modulus Weak Axis", parameter:="Sweak") With {.SetDefaultValue = Volume.From.CubicInches(Rectangles.Comb_Sy)}
      Return _Sweak
    End Get
  End Property
  Private _Rmin As Length
  Public ReadOnly Property Rmin As Length
    Get
      If _Rmin Is Nothing Then _Rmin = New Length(Me, Html.Subscript("R", "min"), "Radius of Gyration", parameter:="Rmin") With {.SetDefaultValue = Length.From.Inches(Rectangles.Comb_rmin)}
      Return _Rmin
    End Get
  End Property
  Private _Dxc As Length
  Public ReadOnly Property Dxc As Length
    Get
      ' The centroid offset is taken as an absolute value, so Ms adds Fa•Dxc regardless of which
      ' side the centroid shifts to.
      If _Dxc Is Nothing Then _Dxc = New Length(Me, Html.Subscript("D", "cs"), "Centroid Offset Strong Dir", parameter:="Dxc") With {.SetDefaultValue = Length.From.Inches(Abs(Rectangles.Comb_Yc))}
      Return _Dxc
    End Get
  End Property
  ''' <summary>
  ''' The default value follows IsIBeamSection.
  ''' </summary>
  Public ReadOnly Property IsStiffener As New ZalsaDex.Units.Boolean(Me, "Stif", "Stiffeners in this Region", parameter:="IsStiffener") With {.BaseOverrideGet = Function(x As ClsLugSectionProperties) x.IsIBeamSection}
  Private _D As Length
  Public ReadOnly Property D As Length
    Get
      ' In the stiffened region, the depth is 0 and the I-shape governs instead. Elsewhere the
      ' depth is the full width across the cut, hole included.
      If _D Is Nothing Then _D = New Length(Me, "d", $"Depth of Section: {WidthLeft}+{WidthRight}", parameter:="D") With {.SetDefaultValue = Length.From.Inches(If(IsIBeamSection, 0, WidthLeft.Inches + WidthRight.Inches))}
      Return _D
    End Get
  End Property
  Private _Thk As Length
  Public ReadOnly Property Thk As Length
    Get
      If _Thk Is Nothing Then
        ' Thk is 0 for I-beam sections. That is safe because Ratio is only formed for non-I-beam
        ' sections.
        _Thk = If(IsIBeamSection, Length.From.Inches(0), SingleRectangle.t).CopyTo(Me, "Thk")
      End If
      Return _Thk
    End Get
  End Property
  Private _Cb As Dimensionless
  Public ReadOnly Property Cb As Dimensionless
    Get
      If _Cb Is Nothing Then
        _Cb = If(IsIBeamSection, IShape.Cb, SingleRectangle.Cb).MoveTo(Me, "Cb")
      End If
      Return _Cb
    End Get
  End Property
  ''' <summary>
  ''' Reference suffix shared by the Ratio, LimitLwr and LimitUpr descriptions.
  ''' </summary>
  Private Eqn3_21 As String = Html.Subscript($"{Ref.Eqn}3-21")
  Private _Ratio As Dimensionless
  Public ReadOnly Property Ratio As Dimensionless
    Get
      If _Ratio Is Nothing Then
        If IsIBeamSection Then
          _Ratio = New Dimensionless
        Else
          ' Slenderness Lunbraced•D/Thk². For example, 10 in • 6 in / 0.75² = 106.7. For I-beam
          ' sections, Ratio, LimitLwr and LimitUpr are left as empty Dimensionless values.
          _Ratio = New Dimensionless(Me, "λ", $"Ratio: {Lunbraced}•{D}/{Thk}{Html.Superscript("", "2")} {Eqn3_21}", parameter:="Ratio") With {.BaseOverrideGet = Function(x As ClsLugSectionProperties) x.Lunbraced.Inches * x.D.Inches / x.Thk.Inches ^ 2, .SetDefaultPlaces1 = True}
        End If
      End If
      Return _Ratio
    End Get
  End Property
  Private _LimitLwr As Dimensionless
  Public ReadOnly Property LimitLwr As Dimensionless
    Get
      If _LimitLwr Is Nothing Then
        If IsIBeamSection Then
          _LimitLwr = New Dimensionless
        Else
          ' 0.08•E/Fy, taken in psi. Only the ratio of E to Fy matters here, so the unit does not
          ' change the result.
          _LimitLwr = New Dimensionless(Me, Html.Subscript("λ", "lwr"), $"Ratio Lower Limit: 0.08•{E}/{Fyld} {Eqn3_21}", parameter:="LimitLwr") With {.BaseOverrideGet = Function(x As ClsLugSectionProperties) 0.08 * x.E.PSI / x.Fyld.PSI, .SetDefaultPlaces1 = True}
        End If
      End If
      Return _LimitLwr
    End Get
  End Property
  Private _LimitUpr As Dimensionless
  Public ReadOnly Property LimitUpr As Dimensionless
    Get
      If _LimitUpr Is Nothing Then
        If IsIBeamSection Then
          _LimitUpr = New Dimensionless
        Else
          ' Upper slenderness limit 1.9•E/Fy. Above it, Fbs_Allow_Rectangle switches to Eqn 3-24.
          _LimitUpr = New Dimensionless(Me, Html.Subscript("λ", "upr"), $"Ratio Upper Limit: 1.9•{E}/{Fyld} {Eqn3_21}", parameter:="LimitUpr") With {.BaseOverrideGet = Function(x As ClsLugSectionProperties) 1.9 * x.E.PSI / x.Fyld.PSI, .SetDefaultPlaces1 = True}
        End If
      End If
      Return _LimitUpr
    End Get
  End Property
  Private _EqnValue As String
  Public ReadOnly Property EqnValue As String
    Get
      ' Mirrors the Select in Fbs_Allow_Rectangle, with the same three-place comparisons, so the
      ' reported equation matches the allowable used.
      If _EqnValue Is Nothing Then
        If IsIBeamSection Then
          _EqnValue = IShape.Eqn
        Else
          Select Case True
            Case Ratio.Places3 <= LimitLwr.Places3 : _EqnValue = "3-20"
            Case Ratio.Places3 > LimitLwr.Places3 AndAlso Ratio.Places3 <= LimitUpr.Places3 : _EqnValue = "3-22"
            Case Else : _EqnValue = "3-24"
          End Select
        End If
      End If
      Return _EqnValue
    End Get
  End Property
  Private _Fbs_Eqn As ZalsaDex.Units.String
  Public ReadOnly Property Fbs_Eqn As ZalsaDex.Units.String
    Get
      ' A display string whose value is taken from EqnValue.
      If _Fbs_Eqn Is Nothing Then _Fbs_Eqn = New ZalsaDex.Units.String(Me, "Eqn", $"{Fbs_Allow} Applicable Equation", "", "Fbs_Eqn") With {.BaseOverrideGet = Function(x As ClsLugSectionProperties) x.EqnValue, .Justify = 1}
      Return _Fbs_Eqn
    End Get
  End Property
  Private _Rectangles As ClsRectangle_Collection
  ''' <summary>
  ''' Builds and analyses the composite cut once. Widths, the hole width and the cheek width must be
  ''' final before the first call, because the result is cached.
  ''' </summary>
  Public Overridable Function Rectangles() As ClsRectangle_Collection
    If _Rectangles Is Nothing Then
      _Rectangles = New ClsRectangle_Collection
      ' With no unbraced length, an empty, unanalysed collection is returned and stays cached, so
      ' later calls do not build it.
      If Lunbraced Is Nothing Then Return _Rectangles
      With _Rectangles
        .SetGlobal(Lunbraced.Inches, Lug.Material.Hot_Fy / 1000, Lug.Material.Hot_Fu / 1000, Lug.Material.Hot_E, Nd.Value)
        ' Each lug strip runs from the hole edge to the outer edge, centred halfway. For example,
        ' WidthRight = 3 and WidthHole = 1 give W = 2.5, centred at 0.5 + 1.25 = 1.75.
        Dim W As Double = WidthRight.Inches.Value - WidthHole.Inches.Value / 2
        .AddRect("Lug Right", T.Inches, W, 0, WidthHole.Inches / 2 + W / 2, 0, True, Lb.Inches)
        W = WidthLeft.Inches - WidthHole.Inches / 2
        .AddRect("Lug Left", T.Inches, W, 0, -WidthHole.Inches / 2 - W / 2, 0, True, Lb.Inches)

        ' Adds cheek plates on both faces of the lug, offset by T/2 + Tc/2 through the thickness,
        ' with one strip on each side of the hole per face: four strips in all.
        If WidthCheek.Inches > 0 Then
          W = WidthCheek.Inches / 2 - WidthHole.Inches / 2
          .AddRect("Chk Right", Lug.CheekPlate.Tc.Inches, W, -T.Inches / 2 - Lug.CheekPlate.Tc.Inches / 2, WidthHole.Inches / 2 + W / 2, 0, True, Lb.Inches)
          .AddRect("Chk Right", Lug.CheekPlate.Tc.Inches, W, +T.Inches / 2 + Lug.CheekPlate.Tc.Inches / 2, WidthHole.Inches / 2 + W / 2, 0, True, Lb.Inches)
          .AddRect("Chk Left", Lug.CheekPlate.Tc.Inches, W, -T.Inches / 2 - Lug.CheekPlate.Tc.Inches / 2, -WidthHole.Inches / 2 - W / 2, 0, True, Lb.Inches)
          .AddRect("Chk Left", Lug.CheekPlate.Tc.Inches, W, +T.Inches / 2 + Lug.CheekPlate.Tc.Inches / 2, -WidthHole.Inches / 2 - W / 2, 0, True, Lb.Inches)
        End If
        ' In the stiffened region, one stiffener strip is added just outside each outer edge of
        ' the lug.
        If IsIBeamSection Then
          .AddRect("Stiff Left", Lug.Stiffeners.Ws.Inches, Lug.Stiffeners.Ts.Inches, 0, -(WidthLeft.Inches + Lug.Stiffeners.Ts.Inches / 2), 0, True, 0)
          .AddRect("Stiff Right", Lug.Stiffeners.Ws.Inches, Lug.Stiffeners.Ts.Inches, 0, WidthRight.Inches + Lug.Stiffeners.Ts.Inches / 2, 0, True, 0)
        End If
        ' Analyze must run after all strips are added, because the Comb_ totals read by the
        ' section properties come from it.
        .Analyze()
      End With
    End If
    Return _Rectangles
  End Function
  Public ReadOnly Property IsIBeamSection As Boolean
    Get
      ' True only for a stiffened lug whose cut is closer to the base than L1.
      Return Lug IsNot Nothing AndAlso Lug.IsStiff AndAlso DistFromBase() < L1.Inches
    End Get
  End Property
  Private _IShape As ClsIshape
  Private Function IShape() As ClsIshape
    ' Created lazily from the lug and reused for all I-beam allowables, Cb and the equation label.
    If _IShape Is Nothing Then _IShape = New ClsIshape(Lug)
    Return _IShape
  End Function
  Private _Ms As Moment
  Public ReadOnly Property Ms As Moment
    Get
      If _Ms Is Nothing Then
        If Lug Is Nothing Then
          _Ms = New Moment
        Else
          ' Strong-axis moment at the cut: −Fs•DistFromHole + Fa•Dxc. For example, Fs = 2 kip, a
          ' cut 3 in out, Fa = 5 kip and Dxc = 0.2 in give −6 + 1 = −5 kip-in. Fbs uses its
          ' absolute value.
          _Ms = New Moment(Me, Html.Subscript("M", "s"), $"Strong Moment: -{Fs}•{DistFromHole}+{Fa}•{Dxc}", parameter:="Ms") With {.SetDefaultValue = Moment.From.KipInch(-Fs.Kips * DistFromHole.Inches + Fa.Kips * Dxc.Inches), .SetDefaultKipIn_KNcm = True}
        End If
      End If
      Return _Ms
    End Get
  End Property
  Private _Mw As Moment
  Public ReadOnly Property Mw As Moment
    Get
      If _Mw Is Nothing Then
        If Lug Is Nothing Then
          _Mw = New Moment
        Else
          ' Lap-type lugs subtract the eccentric Fa•Thk/2 from Fw•DistFromHole.
          _Mw = New Moment(Me, Html.Subscript("M", "w"), $"Weak Moment: {Fw}•{DistFromHole}{If(Lug.IsLapTypeLug, $"-{Fa}•{Thk}/2", "")}", parameter:="Mw") With {.SetDefaultValue = Moment.From.KipInch(Fw.Kips * DistFromHole.Inches - If(Lug.IsLapTypeLug, Fa.Kips * Thk.Inches / 2, 0)), .SetDefaultKipIn_KNcm = True}
        End If
      End If
      Return _Mw
    End Get
  End Property
  Private _Mt As Moment
  Public ReadOnly Property Mt As Moment
    Get
      If _Mt Is Nothing Then
        If Lug Is Nothing Then
          _Mt = New Moment
        Else
          ' Lap-type lugs add Fs•Thk/2 and subtract Fw•Dxc. Other lugs use only Fw•Dxc.
          _Mt = New Moment(Me, Html.Subscript("M", "t"), $"Torsion Moment: {If(Lug.IsLapTypeLug, $"{Fs}•{Thk}/2-{Fw}•{Dxc}", $"{Fw}•{Dxc}")}", parameter:="Mt") With {.SetDefaultValue = Moment.From.KipInch(If(Lug.IsLapTypeLug, Fs.Kips * Thk.Inches / 2 - Fw.Kips * Dxc.Inches, Fw.Kips * Dxc.Inches)), .SetDefaultKipIn_KNcm = True}
        End If
      End If
      Return _Mt
    End Get
  End Property
  Private _WeldLoadAtBase As ClsPtLoad
  Public ReadOnly Property WeldLoadAtBase As ClsPtLoad
    Get
      If _WeldLoadAtBase Is Nothing Then
        ' Repackages the forces and moments at this cut as a point load for the weld check,
        ' mapping Fs to Fx, Fa to Fy, Fw to Fz, Mw to Mx, Mt to My and Ms to Mz. Load and Lug must
        ' both be set.
        _WeldLoadAtBase = New ClsPtLoad(Load.Num, Load.Description, Load.LugDescription, Fs.Kips.Value, Fa.Kips.Value, Fw.Kips.Value,
                                        Mw.KipInch, Mt.KipInch, Ms.KipInch, Lug.InPlane, Lug.OutPlaneFactor.Value)
        With _WeldLoadAtBase
          .Num = Load.Num
          ' Copies each component's parameter and description so the weld report shows where each
          ' value came from.
          .Fx.UpdateParameterAndDescription(Fs)
          .Fy.UpdateParameterAndDescription(Fa)
          .Fz.UpdateParameterAndDescription(Fw)
          .Mx.UpdateParameterAndDescription(Mw)
          .My.UpdateParameterAndDescription(Mt)
          .Mz.UpdateParameterAndDescription(Ms)
        End With
      End If
      Return _WeldLoadAtBase
    End Get
  End Property
  Private _Ft As Stress
  Public ReadOnly Property Ft As Stress
    Get
      ' Direct stress Fa/Area. Pounds per square inch gives psi.
      If _Ft Is Nothing Then _Ft = New Stress(Me, Html.Subscript("f", "t"), $"Tensile Stress: {Fa}/{Area}", parameter:="Ft") With {.SetDefaultValue = Stress.From.PSI(Fa.Pounds / Area.SquareInches)}
      Return _Ft
    End Get
  End Property
  Private _Fbs As Stress
  Public ReadOnly Property Fbs As Stress
    Get
      ' Absolute values make the bending stresses non-negative, so a negative Ms or Mw still adds
      ' to the unity ratios below.
      If _Fbs Is Nothing Then _Fbs = New Stress(Me, Html.Subscript("f", "bs"), $"Strong Axis Bending Stress: {Ms}/{Sstrong}", parameter:="Fbs") With {.SetDefaultValue = Stress.From.PSI(Math.Abs(Ms.PoundInch / Sstrong.CubicInches))}
      Return _Fbs
    End Get
  End Property
  Private _Fbw As Stress
  Public ReadOnly Property Fbw As Stress
    Get
      If _Fbw Is Nothing Then _Fbw = New Stress(Me, Html.Subscript("f", "bw"), $"Weak Axis Bending Stress: {Mw}/{Sweak}", parameter:="Fbw") With {.SetDefaultValue = Stress.From.PSI(Math.Abs(Mw.PoundInch / Sweak.CubicInches))}
      Return _Fbw
    End Get
  End Property
  Private _UnityRatioTensileAndBending As Unity
  Public ReadOnly Property UnityRatioTensileAndBending As Unity
    Get
      ' Sum of the tensile and both bending ratios, each taken in absolute value. For example, 0.2
      ' + 0.5 + 0.1 gives 0.800.
      If _UnityRatioTensileAndBending Is Nothing Then _UnityRatioTensileAndBending = New Unity(Me, Html.Subscript("UR", "comb"), $"Unity Ratio Combined Stress: {Ft}/{Ft_Allow}+{Fbs}/{Fbs_Allow}+{Fbw}/{Fbw_Allow}", parameter:="UnityRatioTensileAndBending") With {.SetDefaultValue = Unity.From.Places3(Abs(Ft.PSI.Value) / Ft_Allow.PSI + Abs(Fbs.PSI.Value) / Fbs_Allow.PSI + Abs(Fbw.PSI.Value) / Fbw_Allow.PSI)}
      Return _UnityRatioTensileAndBending
    End Get
  End Property
  Private _Fnx As Stress
  Public ReadOnly Property Fnx As Stress
    Get
      ' Always 0, so Fcr reduces to √(Fny² + 3•Fv²).
      If _Fnx Is Nothing Then _Fnx = New Stress(Me, Html.Subscript("f", "nx"), $"Normal Stress in X Direction {Html.Subscript($"{Ref.Sec}3.2-5")}", parameter:="Fnx") With {.SetDefaultValue = Stress.From.PSI(0)}
      Return _Fnx
    End Get
  End Property
  Private _Fny As Stress
  Public ReadOnly Property Fny As Stress
    Get
      If _Fny Is Nothing Then _Fny = New Stress(Me, Html.Subscript("f", "ny"), $"Normal Stress in Y: {Ft}+{Fbs}+{Fbw} {Html.Subscript($"{Ref.Sec}3.2-5")}", parameter:="Fny") With {.SetDefaultValue = Stress.From.PSI(Ft.PSI + Fbs.PSI + Fbw.PSI)}
      Return _Fny
    End Get
  End Property
  Private _a As Length
  Public ReadOnly Property a As Length
    Get
      ' Half of the full width across the cut, used with b as the half-dimensions of the rectangle
      ' in the torsion formula.
      If _a Is Nothing Then _a = New Length(Me, "a", $"{WidthLeft}+{WidthRight}", parameter:="a") With {.SetDefaultValue = Length.From.Inches((WidthLeft.Inches + WidthRight.Inches) / 2)}
      Return _a
    End Get
  End Property
  Private _b As Length
  Public ReadOnly Property b As Length
    Get
      ' Half of the lug thickness T.
      If _b Is Nothing Then _b = New Length(Me, "b", $"{T}/2", parameter:="b") With {.SetDefaultValue = Length.From.Inches(T.Inches / 2)}
      Return _b
    End Get
  End Property
  Private _Tmax As Stress
  Public ReadOnly Property Tmax As Stress
    Get
      ' Torsional shear stress from Mt on a rectangle with half-dimensions a and b, using the
      ' polynomial in b/a. Both a and b must be nonzero.
      If _Tmax Is Nothing Then _Tmax = New Stress(Me, Html.Subscript("τ", "max"), $"3{Mt}/(8•{a}•{b.Superscript("2")})•(1+0.6095•{b}/{a}+0.8865•({b}/{a}){Html.Superscript("", "2")}-1.8023•({b}/ {a}){Html.Superscript("", "3")}+0.91•({b}/{a.Superscript("4")}))", parameter:="Tmax") With {.SetDefaultValue = Stress.From.PSI(3 * Mt.PoundInch / (8 * a.Inches * (b.Inches ^ 2)) * (1 + 0.6095 * b.Inches / a.Inches + 0.8865 * (b.Inches / a.Inches) ^ 2 - 1.8023 * (b.Inches / a.Inches) ^ 3 + 0.91 * (b.Inches / a.Inches) ^ 4))}
      Return _Tmax
    End Get
  End Property
  Private _Fvx As Stress
  Public ReadOnly Property Fvx As Stress
    Get
      ' Strong-direction shear adds the average Fs shear to the full torsional stress.
      If _Fvx Is Nothing Then _Fvx = New Stress(Me, Html.Subscript("f", "vs"), $"Shear Stress Strong: {Fs}/{Area}+{Tmax}", parameter:="Fvx") With {.SetDefaultValue = Stress.From.PSI(Fs.Pounds / Area.SquareInches + Tmax.PSI)}
      Return _Fvx
    End Get
  End Property
  Private _Fvz As Stress
  Public ReadOnly Property Fvz As Stress
    Get
      If _Fvz Is Nothing Then _Fvz = New Stress(Me, Html.Subscript("f", "vw"), $"Shear Stress Weak: {Fw}/{Area}", parameter:="Fvz") With {.SetDefaultValue = Stress.From.PSI(Fw.Pounds / Area.SquareInches)}
      Return _Fvz
    End Get
  End Property
  Private _Fv As Stress
  Public ReadOnly Property Fv As Stress
    Get
      ' Vector sum of the two shear components. For example, 3 and 4 ksi give 5 ksi.
      If _Fv Is Nothing Then _Fv = New Stress(Me, Html.Subscript("f", "v"), $"Shear Stress: ({Fvx.Superscript("2")}+{Fvz.Superscript("2")}){Html.Superscript("", "0.5")}", parameter:="Fv") With {.SetDefaultValue = Stress.From.PSI((Fvx.PSI ^ 2 + Fvz.PSI ^ 2) ^ 0.5)}
      Return _Fv
    End Get
  End Property
  Private _Fcr As Stress
  Public ReadOnly Property Fcr As Stress
    Get
      ' Combined normal and shear stress. For example, Fny = 10 ksi and Fv = 5 ksi give √(100 +
      ' 75) = 13.23 ksi.
      If _Fcr Is Nothing Then _Fcr = New Stress(Me, Html.Subscript("f", "cr"), $"Combined: ({Fnx.Superscript("2")}-{Fnx}•{Fny}+{Fny.Superscript("2")}+3•{Fv.Superscript("2")}){Html.Superscript("", "0.5")}", parameter:="Fcr") With {.SetDefaultValue = Stress.From.PSI((Fnx.PSI ^ 2 - Fnx.PSI * Fny.PSI + Fny.PSI ^ 2 + 3 * Fv.PSI ^ 2) ^ 0.5)}
      Return _Fcr
    End Get
  End Property
  Private _Fcr_Allow As Stress
  Public ReadOnly Property Fcr_Allow As Stress
    Get
      ' Allowable for the combined stress, Fyld/Nd.
      If _Fcr_Allow Is Nothing Then _Fcr_Allow = New Stress(Me, Html.Subscript("f", "cr"), $"Allowable Critical Stress: {Fyld}/{Nd}", parameter:="Fcr_Allow") With {.SetDefaultValue = Stress.From.PSI(Fyld.PSI / Nd.Value)}
      Return _Fcr_Allow
    End Get
  End Property
  Private _UnityRatioNormalAndShear As Unity
  Public ReadOnly Property UnityRatioNormalAndShear As Unity
    Get
      ' Compares Fcr with Fyld/Nd, rounded to three places.
      If _UnityRatioNormalAndShear Is Nothing Then _UnityRatioNormalAndShear = New Unity(Me, Html.Subscript("UR", "shr"), $"Unity Ratio: {Fcr}/{Fcr_Allow}", parameter:="UnityRatioNormalAndShear") With {.SetDefaultValue = Unity.From.Places3(Fcr.PSI / Fcr_Allow.PSI)}
      Return _UnityRatioNormalAndShear
    End Get
  End Property
  Public Overrides ReadOnly Property UnityRatio As Unity
    Get
      ' Not cached: each read builds a new Unity from the larger of the two component ratios,
      ' which are themselves cached.
      Return New Unity(Me, Html.Subscript("UR", "max"), $"Unity Ratio: Max({UnityRatioTensileAndBending}, {UnityRatioNormalAndShear})", parameter:="UnityRatio") With {.SetDefaultValue = Unity.From.Places3(Math.Max(UnityRatioTensileAndBending.Value, UnityRatioNormalAndShear.Value))}
    End Get
  End Property
End Class
