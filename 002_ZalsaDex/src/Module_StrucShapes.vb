' Holds the section properties of one structural shape as unit values, each built with this object
' as owner plus an HTML-subscripted symbol and a description. Backing fields and unit values hold
' assigned data, while many properties compute a replacement on read. Flat bars derive area,
' inertia, moduli, radii and centroid from FlatDepth and FlatThk. Angles derive principal-axis
' values from Ix, Iy and Ixy. Outside the "American" country, Cw, E0, H, R0 and Rts come from
' formulas rather than stored fields. Country, Shape, Size, Config, CAValue and FlatIncludeShell
' each call Validate after storing, and derived values are re-read on every access.
Imports System.Math
Imports System.Web
Imports PdfSharp
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.RtfRendering
Imports MigraDoc.Rendering
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.DocumentObjectModel.Styles
Imports MigraDoc.Rendering.Extensions
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex.Units
Imports System.Reflection
Imports MathNet.Numerics.Integration
Imports ZalsaDex.Ref
Partial Public Module Module_StrucShapes
    <Serializable>
    Partial Public Class ShapeProperties : Inherits WPFNotificationsBaseRiser
        'Cross Sectional Area of Column
        Public Property A As Units.Area = New Units.Area(Me, Html.Subscript("A", "g"), "Cross Sectional Area") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatDepth.Inches * x.FlatThk.Inches, x.A.NativeValue)
        }

        'Column flange width
        Public Property Bf As Length = New Length(Me, Html.Subscript("B", "f"), "Flange Width")
        ''' <summary>
        ''' Must stay below Bf, because field initialisers run in declaration order and Bf would
        ''' still be Nothing here otherwise. The string is built once at construction and serves as
        ''' both the symbol and part of the description of Bf_2Tf.
        ''' </summary>
        Protected Bf2TfStr As String = $"{Bf}/(2•{Html.Subscript("T", "f")})"
        ''' <summary>
        ''' Computed from the current Bf and Tf on every read; for example Bf 8 in and Tf 0.5 in
        ''' give 8 / (2 • 0.5) = 8.
        ''' </summary>
        Public Property Bf_2Tf As Dimensionless = New Dimensionless(Me, Bf2TfStr, $"Ratio: {Bf2TfStr}") With {
            .BaseOverrideGet = Function(x As ShapeProperties) x.Bf.Inches / (2 * x.Tf.Inches)
        }

        ''' <summary>
        ''' The value is tied by name to the BwValue property, so renaming that property must keep
        ''' this string in step.
        ''' </summary>
        Public Property Bw As Length = New Length(Me, Html.Subscript("B", "w"), "Section Prop for Unequal Angle") With {.BaseOverride = "BwValue"}

        Public ReadOnly Property BwValue As Double
            Get
                ' A missing or non-positive dimension or inertia gives 0 instead of running the
                ' trigonometry on meaningless data.
                If Bf.Inches <= 0 OrElse D.Inches <= 0 OrElse T.Inches <= 0 OrElse Ix.InchesToFourth <= 0 OrElse Iy.InchesToFourth <= 0 Then
                    Return 0
                End If

                ' Calculate K
                Dim K As Double = ((Bf.Inches - T.Inches) * Bf.Inches * (D.Inches - T.Inches) * D.Inches * T.Inches) / (4 * (Bf.Inches + (D.Inches - T.Inches)))
                ' K drops to zero when Bf equals T or D equals T, and the result is then 0.
                If K = 0 Then Return 0

                ' Calculate theta
                Dim det As Double = Iy.InchesToFourth - Ix.InchesToFourth
                ' Equal Ix and Iy would divide by zero in the angle below, so 0 is returned
                ' instead.
                If det = 0 Then Return 0
                ' Half of an arctangent, in radians, so the rotation stays between −π/4 and π/4.
                Dim angle As Double = Atan(2 * K / det) / 2.0

                ' Calc Iw
                Dim cosT As Double = Cos(angle)
                Dim sinT As Double = Sin(angle)
                ' Inertia about the rotated axis; it is the divisor in Beta, so a non-positive
                ' value returns 0.
                Dim Iw As Double = Ix.InchesToFourth * cosT ^ 2 + Iy.InchesToFourth * sinT ^ 2 - K * Sin(2 * angle)
                If Iw <= 0 Then Return 0

                ' Calc Integral
                Dim Zo As Double = -sinT * (T.Inches / 2 - Xc.Inches) + cosT * (T.Inches / 2 - Yc.Inches)
                ' Grows with the fifth power of the thickness, multiplied by a sine/cosine
                ' combination of the rotation angle.
                Dim B12 As Double = (T.Inches ^ (5) / 5) * (sinT ^ 3 - sinT ^ 2 * cosT + sinT * cosT ^ 2 - cosT ^ 3)

                ' Calc Beta
                Dim Beta As Double = (B12 / (12 * Iw)) - 2 * Zo
                Console.WriteLine($"K={K}, Theta={angle}, Iw={Iw}, Zo={Zo}, B12={B12}, BetaW={Beta}")
                ' A negative Beta is clamped to 0, so callers never see a negative Bw.
                Return Math.Max(Beta, 0)
            End Get
        End Property
        'reflects Tube Rectangular OD-Term
        Public Property D As Length = New Length(Me, "D", "Depth")

        ''' <summary>
        ''' American shapes keep the assigned value. Other countries use Iy•ho²/4, for example Iy 10
        ''' in⁴ and ho 8 in give 10 • 64 / 4 = 160 in⁶.
        ''' </summary>
        Public Property CwValue As Double
            Get
                If IsAmerican() Then Return _CwValue

                Return Iy.InchesToFourth * ho.Inches ^ 2 / 4
            End Get
            Set(value As Double)
                _CwValue = value
            End Set
        End Property

        ''' <summary>
        ''' The formula is appended to the description only when the value is computed, which
        ''' matches the branch in CwValue.
        ''' </summary>
        Public Property Cw As LengthToSixth = New LengthToSixth(Me, Html.Subscript("C", "w"), "Warping Constant") With {
            .BaseOverride = "CwValue",
            .SetDescription = Function(x As ShapeProperties) $"Warping Const{If(x.IsAmerican(), "", $": {x.Iy}•{x.ho.Squared()}/4")}"
        }

        ''' <summary>
        ''' The value comes from E0Inches, named in BaseOverride.
        ''' </summary>
        Public Property E0 As Length = New Length(Me, Html.Subscript("e", "0"), "Shear Center") With {.BaseOverride = "E0Inches"}

        ''' <summary>
        ''' June 9, 2023 changed because Angles were using E0 incorrectly 
        ''' </summary>
        Public Property E0Inches As Double
            Get
                ' Before a country is chosen, the stored value is returned unchanged.
                If Country Is Nothing Then Return _E0Inches
                If IsAmerican() AndAlso IsChannel() Then Return _E0Inches
                ' Non-channel shapes get 0 here, not the stored value.
                If Not IsChannel() Then Return 0

                ' Temporary units supply b = Bf − Tw/2 and the height D − Tf, together with
                ' descriptions for display.
                Dim b = New Length(Me, "b", $"Width to Shear Ctr: {Bf}-{Tw}/2") With {.SetDefaultValue = Length.From.Inches(Bf.Inches - Tw.Inches / 2)}
                Dim hgt = New Length(Me, _H, $"Height to Shear Ctr: {D}-{Tf}") With {.SetDefaultValue = Length.From.Inches(D - Tf)}

                ' Example: b 2.5 in, height 5.5 in, T 0.3 in, Ix 20 in⁴ and Tw 0.3 in give 6.25 •
                ' 30.25 • 0.3 / 80 − 0.15 ≈ 0.56 in.
                Return b.Inches ^ 2 * hgt.Inches ^ 2 * T.Inches / (4 * Ix.InchesToFourth) - Tw.Inches / 2
            End Get
            Set(value As Double)
                _E0Inches = value
            End Set
        End Property
        'Flexural Constant
        Public Property H As Dimensionless = New Dimensionless(Me, "H", "Flexural Constant") With {.BaseOverride = "HInches"}

        ''' <summary>
        ''' H = 1 − (xo² + yo²)/r0². For example xo 1 in, yo 0 and r0 2 in give 1 − 1/4 = 0.75.
        ''' </summary>
        Public Property HInches As Double
            Get
                ' With no country chosen, the stored value is returned before any geometry is
                ' read.
                If Country Is Nothing Then Return _HInches

                ' Evaluated before the American-channel test, so xo, yo and R0 are read even when
                ' the stored value is what gets returned.
                Dim Val = 1 - (xo.Inches ^ 2 + yo.Inches ^ 2) / R0.Inches ^ 2

                ' American channels keep the assigned value; every other case returns the computed
                ' one.
                If IsAmerican() AndAlso IsChannel() Then Return _HInches
                Return Val
            End Get
            Set(value As Double)
                _HInches = value
            End Set
        End Property
        'Ratio web to flange
        Protected HTwStr As String = $"{_H}/{Html.Subscript("T", "w")}"
        ''' <summary>
        ''' There is no override, so this ratio is only what gets assigned. Its symbol comes from
        ''' HTwStr, built at construction.
        ''' </summary>
        Public Property H_tw As Dimensionless = New Dimensionless(Me, HTwStr, $"Ratio: {HTwStr}")
        'Moment of Inertia
        Public Property Ix As MomOfInertia = New MomOfInertia(Me, Html.Subscript("I", "x"), "X Moment of Inertia") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatThk.Inches * x.FlatDepth.Inches ^ 3 / 12, x.Ix.NativeValue)
        }
        ''' <summary>
        ''' For flats, Ix uses thk•depth³/12 and Iy uses depth•thk³/12. A 4 × 0.5 in bar gives Ix
        ''' 2.667 in⁴ and Iy 0.0417 in⁴.
        ''' </summary>
        Public Property Iy As MomOfInertia = New MomOfInertia(Me, Html.Subscript("I", "y"), "Y Moment of Inertia") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatDepth.Inches * x.FlatThk.Inches ^ 3 / 12, x.Iy.NativeValue)
        }
        'Note: This value is confirmed in AISC Design Guide 9.  Pg 35
        Public Property J As MomOfInertia = New MomOfInertia(Me, "J", "Torsional Moment of Inertia") With {.SetDefaultInCmPrecise = True, .BaseOverride = "JInchesToFourth"}

        ''' <summary>
        ''' An assigned non-zero J takes priority; otherwise J is computed from the shape on every
        ''' read.
        ''' </summary>
        Public Property JInchesToFourth As Double
            Get
                If _JInchesToFourth.IsNotZero Then Return _JInchesToFourth
                Dim Result As Double

                Select Case Shape
                    Case "TUBE RECT"
                        ' Bf and D within 0.01 in count as a square tube, with J = T•b³. For
                        ' example 4 × 4 × 0.25 in gives 16 in⁴.
                        If Bf.Inches.IsEqual(D.Inches, 0.01) Then
                            Result = T.Inches * Bf.Inches ^ 3
                            Exit Select
                        End If

                        ' OD and ID are just the larger and smaller outer dimensions fed into the
                        ' closed-section formula.
                        Dim OD As Double = Max(D.Inches, Bf.Inches)
                        Dim ID As Double = Min(D.Inches, Bf.Inches)
                        ' Equivalent to 2•T•ID²•OD²/(ID + OD); D 6 in, Bf 4 in and T 0.25 in give
                        ' 2 • 0.0625 • 16 • 36 / 2.5 = 28.8 in⁴.
                        Result = 2 * T.Inches * T.Inches * ID ^ 2 * OD ^ 2 / (ID * T.Inches + OD * T.Inches)
                    Case "FLAT"
                        ' A flat bar takes its polar moment Ix + Iy.
                        Result = Ix.InchesToFourth + Iy.InchesToFourth
                    Case Else
                        ' Other shapes build a Stiffener from the current Country, Shape, Size and
                        ' Config and take the open-shape constant from its rectangle collection.
                        Dim Stiff As New Stiffener(Country, Shape, Size, Config, False, 0, "Vertical Stiffener")
                        Result = Stiff.RectangleCol(True).AISCTorsionalConstantJforOpenShapes()
                End Select

                Return Result
            End Get
            Set(value As Double)
                _JInchesToFourth = value
            End Set
        End Property

        'Shape Parameter
        Public Property K1 As Length = New Length(Me, Html.Subscript("K", "1"), "Shape Parameter")
        ''' <summary>
        ''' The collection is fetched from StrucShapeSimple on every access rather than cached.
        ''' </summary>
        Private ReadOnly Property RectangleCol As ClsRectangle_Collection
            Get
                Return StrucShapeSimple.RectangleCol(Me)
            End Get
        End Property

        ''' <summary>
        ''' A NaN from the rectangle collection is reported as 0.
        ''' </summary>
        Public Property Ixy As MomOfInertia = New MomOfInertia(Me, Html.Subscript("I", "xy"), $"Product of Inertia: {A}•{Html.Subscript("X", "c")}•{Html.Subscript("Y", "c")}") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(Double.IsNaN(x.RectangleCol?.Comb_Ixy), 0, x.RectangleCol?.Comb_Ixy)
        }

        ''' <summary>
        ''' Mohr's-circle maximum for angles. Ix 10, Iy 4 and Ixy 4 in⁴ give 7 + √(9 + 16) = 12 in⁴;
        ''' other shapes reuse Ix.
        ''' </summary>
        Public Property Iu As MomOfInertia = New MomOfInertia(Me, Html.Subscript("I", "u"), "Principal Major Mom of Inertia") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(IsAngle(), (x.Ix.InchesToFourth + x.Iy.InchesToFourth) / 2 + Sqrt(((x.Ix.InchesToFourth - x.Iy.InchesToFourth) / 2) ^ 2 + x.Ixy.InchesToFourth ^ 2), Ix.InchesToFourth)
        }
        ''' <summary>
        ''' Same circle with the root subtracted, so Iu + Iv equals Ix + Iy. The example above gives
        ''' 2 in⁴; other shapes reuse Iy.
        ''' </summary>
        Public Property Iv As MomOfInertia = New MomOfInertia(Me, Html.Subscript("I", "v"), "Principal Minor Mom of Inertia") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(IsAngle(), (x.Ix.InchesToFourth + x.Iy.InchesToFourth) / 2 - Sqrt(((x.Ix.InchesToFourth - x.Iy.InchesToFourth) / 2) ^ 2 + x.Ixy.InchesToFourth ^ 2), Iy.InchesToFourth)
        }
        'Principal axis rotation
        Public Property Theta As Angular = New Angular(Me, "θ", "Principal Axis Rotation") With {
            .BaseOverrideGet = Function(x As ShapeProperties) 0.5 * Atan2(2 * x.Ixy.InchesToFourth, x.Ix.InchesToFourth - x.Iy.InchesToFourth) * (180 / PI)
        }
        ''' <summary>
        ''' Theta is ½•atan2(2Ixy, Ix − Iy) in degrees, which is 26.57° for the example above.
        ''' Angles divide Iu by the outer-fiber distance about that rotated axis, and other shapes
        ''' use Ix/(D/2).
        ''' </summary>
        Public Property Su As Volume = New Volume(Me, Html.Subscript("S", "u"), "Principal Major Elastic Section Modulus") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(IsAngle(), x.Iu.InchesToFourth.Value / x.RectangleCol.OuterFiber(x.Theta, True), x.Ix.InchesToFourth / (x.D.Inches / 2))
        }
        ''' <summary>
        ''' Angles use Iv over the minor-axis outer fiber; other shapes use Iy/(Bf/2).
        ''' </summary>
        Public Property Sv As Volume = New Volume(Me, Html.Subscript("S", "v"), "Principal Minor Elastic Section Modulus") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(IsAngle(), x.Iv.InchesToFourth.Value / x.RectangleCol.OuterFiber(x.Theta, False), x.Iy.InchesToFourth / (x.Bf.Inches / 2))
        }
        ''' <summary>
        ''' Zx and Zy are projected onto the rotated axis; with Theta 0, Zu equals Zx and Zv equals
        ''' Zy.
        ''' </summary>
        Public Property Zu As Volume = New Volume(Me, Html.Subscript("Z", "u"), "Principal Major Plastic Section Modulus") With {
            .BaseOverrideGet = Function(x As ShapeProperties) x.Zx.CubicInches * Cos(x.Theta.Radians) + x.Zy.CubicInches * Sin(x.Theta.Radians)
        }
        Public Property Zv As Volume = New Volume(Me, Html.Subscript("Z", "v"), "Principal Minor Plastic Section Modulus") With {
            .BaseOverrideGet = Function(x As ShapeProperties) x.Zx.CubicInches * Sin(x.Theta.Radians) + x.Zy.CubicInches * Cos(x.Theta.Radians)
        }

        ''' <summary>
        ''' Zero or negative area gives 0 instead of dividing. For example Iu 12 in⁴ and A 3 in²
        ''' give 2 in.
        ''' </summary>
        Public Property Ru As Length = New Length(Me, Html.Subscript("r", "u"), $"Principal Major Radius of Gyration") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.A.SquareInches > 0, Math.Sqrt(x.Iu.InchesToFourth / x.A.SquareInches), 0)
        }
        Public Property Rv As Length = New Length(Me, Html.Subscript("r", "v"), $"Principal Minor Radius of Gyration") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.A.SquareInches > 0, Math.Sqrt(x.Iv.InchesToFourth / x.A.SquareInches), 0)
        }

        'Column distance from web face to shear center taken at midheight of section
        Public ReadOnly Property xo As Length
            Get
                ' A new Length is built on every read, so its description and value always follow
                ' the current shape.
                Dim Rnam As New Length(Me, Html.Subscript("x", "o"), "X Dist to Shear Ctr")
                Select Case _Shape
                    Case "CHANNEL"
                        Rnam.Description += $": {E0}+{Xc}"
                        ' Channel: E0 plus Xc.
                        Rnam.Inches.Value = E0.Inches + Xc.Inches
                    Case "ANGLE"
                        Rnam.Description += $": [{Ix}/({Ix}+{Iy})]•{Xc}"
                        ' Angle: Xc weighted by Ix/(Ix + Iy). For example Ix 10, Iy 4 and Xc 1.4
                        ' in give 1.0 in.
                        Rnam.Inches.Value = Ix.InchesToFourth / (Ix.InchesToFourth + Iy.InchesToFourth) * Xc.Inches
                    Case Else
                        ' Other shapes have no offset, so R0 reduces to the centroidal polar
                        ' radius.
                        Rnam.Inches.Value = 0
                End Select
                Return Rnam
            End Get
        End Property
        'Column distance from the flange midthickness to shear center taken at midheight of the section
        Public ReadOnly Property yo As Length
            Get
                Dim Rnam As New Length(Me, Html.Subscript("y", "o"), "Y Dist to Shear Ctr")
                Select Case _Shape
                    Case "TEE"
                        Rnam.Description += $": {Yc} - {Tf} / 2"
                        ' Tee: the centroid distance less half the flange thickness.
                        Rnam.Inches.Value = Yc.Inches - Tf.Inches / 2
                    Case "ANGLE"
                        Rnam.Description += $": [{Iy}/({Ix}+{Iy})]•{Yc}"
                        ' Angle: Yc weighted by Iy/(Ix + Iy).
                        Rnam.Inches.Value = Iy.InchesToFourth / (Ix.InchesToFourth + Iy.InchesToFourth) * Yc.Inches
                    Case Else
                        Rnam.Inches.Value = 0
                End Select
                Return Rnam
            End Get
        End Property
        Public Property R0 As Length = New Length(Me, Html.Subscript("r", "o"), "Polar Rad of Gyr @ Shr Ctr") With {.BaseOverride = "R0Inches"}

        ''' <summary>
        ''' r0 = √(xo² + yo² + (Ix + Iy)/A). For example xo 1 in, yo 0, Ix + Iy 14 in⁴ and A 3.5 in²
        ''' give √5 ≈ 2.24 in.
        ''' </summary>
        Public Property R0Inches As Double
            Get
                ' With no country chosen, the stored value is used.
                If Country Is Nothing Then Return _R0Inches
                If IsAmerican() Then
                    Select Case _Shape
                        Case "CHANNEL"
                            ' Only American channels keep the assigned value; American
                            ' non-channels use the same formula as other countries.
                            Return _R0Inches
                        Case Else
                            Return (xo.Inches ^ 2 + yo.Inches ^ 2 + (Ix.InchesToFourth + Iy.InchesToFourth) / A.SquareInches) ^ 0.5
                    End Select
                End If

                Return (xo.Inches ^ 2 + yo.Inches ^ 2 + (Ix.InchesToFourth + Iy.InchesToFourth) / A.SquareInches) ^ 0.5
            End Get
            Set(value As Double)
                _R0Inches = value
            End Set
        End Property
        ''' <summary>
        ''' American shapes return the assigned value. Otherwise rts = √(√(Iy•Cw)/Sx); Iy 10 in⁴, Cw
        ''' 160 in⁶ and Sx 10 in³ give √(40/10) = 2 in.
        ''' </summary>
        Public Property RtsValue As Double
            Get
                If _Country.In({"American"}) Then Return _RtsValue

                Dim SqVar As Double = Iy.InchesToFourth * Cw.InchesToSixth
                Return (SqVar ^ 0.5 / Sx.CubicInches) ^ 0.5
            End Get
            Set(value As Double)
                _RtsValue = value
            End Set
        End Property
        Public ReadOnly Property RtsDescription As String
            Get
                If _Country.In({"American"}) Then Return $"Eff Lateral Torsional Buckling"
                ' The description shows the formula only when RtsValue computes it.
                Return $"[({Iy}•{Cw}){SquareRoot("")}/{Sx.SquareRoot()}] {Html.Subscript($"{Ref.Eqn}F2-7")}"

            End Get
        End Property
        ''' <summary>
        ''' The value and description are tied by name and delegate to RtsValue and RtsDescription.
        ''' </summary>
        Public Property Rts As Length = New Length(Me, Html.Subscript("r", "ts"), "Eff Lateral Torsional Buckling") With {
            .BaseOverride = "RtsValue",
            .SetDescription = Function(x As ShapeProperties) x.RtsDescription
        }

        ''' <summary>
        ''' For a flat bar, A = depth•thk, so Rx works out to depth/√12 and Ry to thk/√12.
        ''' </summary>
        Public Property Rx As Length = New Length(Me, Html.Subscript("r", "x"), "X Radius of Gyration") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), (x.Ix.InchesToFourth / x.A.SquareInches) ^ 0.5, x.Rx.NativeValue)
        }
        Public Property Ry As Length = New Length(Me, Html.Subscript("r", "y"), "Y Radius of Gyration") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), (x.Iy.InchesToFourth / x.A.SquareInches) ^ 0.5, x.Ry.NativeValue)
        }
        Public Property Rz As Length = New Length(Me, Html.Subscript("r", "z"), "Z Radius of Gyration")
        ''' <summary>
        ''' Angles take the smaller principal radius; other shapes take the smaller of Rx and Ry.
        ''' </summary>
        Public Property Rmin As Length = New Length(Me, Html.Subscript("r", "min"), "Min Radius of Gyration") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(IsAngle(), Extensions.Min(x.Ru.Inches, x.Rv.Inches), Extensions.Min(x.Rx.Inches, x.Ry.Inches))
        }
        ''' <summary>
        ''' Flat bars use thk•depth²/6 and Zx uses thk•depth²/4, a ratio of 1.5. A 4 × 0.5 in bar
        ''' gives Sx 1.333 in³ and Zx 2 in³.
        ''' </summary>
        Public Property Sx As Volume = New Volume(Me, Html.Subscript("S", "x"), "X Elastic Section Modulus") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatThk.Inches * x.FlatDepth.Inches ^ 2 / 6, x.Sx.NativeValue)
        }
        Public Property Sy As Volume = New Volume(Me, Html.Subscript("S", "y"), "Y Elastic Section Modulus") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatDepth.Inches * x.FlatThk.Inches ^ 2 / 6, x.Sy.NativeValue)
        }
        Public Property Zx As Volume = New Volume(Me, Html.Subscript("Z", "x"), "X Plastic Section Modulus") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatThk.Inches * x.FlatDepth.Inches ^ 2 / 4, x.Zx.NativeValue)
        }
        Public Property Zy As Volume = New Volume(Me, Html.Subscript("Z", "y"), "Y Plastic Section Modulus") With {
            .SetDefaultInCmPrecise = True,
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), x.FlatDepth.Inches * x.FlatThk.Inches ^ 2 / 4, x.Zy.NativeValue)
        }
        Public Property T As Length = New Length(Me, "T", "Thickness")
        'Thickness of column flange
        Public Property Tf As Length = New Length(Me, Html.Subscript("T", "f"), "Flange Thickness") With {.BaseOverride = "TfInches"}

        ''' <summary>
        ''' An angle has a single leg thickness, so T is returned and any stored flange value is
        ''' ignored.
        ''' </summary>
        Public Property TfInches As Double
            Get
                If _Shape = "ANGLE" Then Return T.Inches.Value
                Return _TfInches
            End Get
            Set(value As Double)
                _TfInches = value
            End Set
        End Property
        'Thickness of column web
        Public Property Tw As Length = New Length(Me, Html.Subscript("T", "w"), "Web Thickness") With {.BaseOverride = "TwInches"}

        ''' <summary>
        ''' Same rule for the web: angles report T.
        ''' </summary>
        Public Property TwInches As Double
            Get
                If _Shape = "ANGLE" Then Return T.Inches.Value
                Return _TwInches
            End Get
            Set(value As Double)
                _TwInches = value
            End Set
        End Property
        ''' <summary>
        ''' True only for the two long-leg configurations. Short-leg and equal-angle configurations
        ''' fall to the other branch.
        ''' </summary>
        Private Function IsLongLegRadial() As Boolean
            'JUN 2022
            'Added Radii for weight calcs, not really for deflection calc
            Return _Config.In({"Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Long Leg Outward"})
        End Function

        ''' <summary>
        ''' Legs within 0.01 in of each other count as equal.
        ''' </summary>
        Protected Function IsEqualLegAngle() As Boolean
            Return _Shape.In({"ANGLE"}) AndAlso Bf.Inches.Value.IsEqual(D.Inches.Value, 0.01)
        End Function
        'June 2022 Used in the Inertia Calc of Angles

#Region "Note the Unequal Angle Shapes will Use Indicated Axis.  Equal Angles use Radius and Tangent"
        ''' <summary>
        ''' Each accessor here picks the x- or y-based unit from IsLongLegRadial and returns a copy
        ''' renamed for the radial or tangent direction. Every pair swaps together, so lengths,
        ''' inertias, moduli and radii stay consistent.
        ''' </summary>
        Public ReadOnly Property Lradial As Length
            Get
                Return CType(If(IsLongLegRadial(), D, Bf).CopyTo(Me, "Lradial"), Length)
            End Get
        End Property
        Public ReadOnly Property LTangent As Length
            Get
                Return CType(If(IsLongLegRadial(), Bf, D).CopyTo(Me, "LTangent"), Length)
            End Get
        End Property
        Public ReadOnly Property IRadial As MomOfInertia
            Get
                Return CType(If(IsLongLegRadial(), Iy, Ix).CopyTo(Me, "IRadial"), MomOfInertia)
            End Get
        End Property
        Public ReadOnly Property ITangent As MomOfInertia
            Get
                Return CType(If(IsLongLegRadial(), Ix, Iy).CopyTo(Me, "ITangent"), MomOfInertia)
            End Get
        End Property
        Public ReadOnly Property SRadial As Volume
            Get
                Return CType(If(IsLongLegRadial(), Sy, Sx).CopyTo(Me, "SRadial"), Volume)
            End Get
        End Property
        Public ReadOnly Property STangent As Volume
            Get
                Return CType(If(IsLongLegRadial(), Sx, Sy).CopyTo(Me, "STangent"), Volume)
            End Get
        End Property

        Public ReadOnly Property ZRadial As Volume
            Get
                Return CType(If(IsLongLegRadial(), Zy, Zx).CopyTo(Me, "ZRadial"), Volume)
            End Get
        End Property
        Public ReadOnly Property ZTangent As Volume
            Get
                Return CType(If(IsLongLegRadial(), Zx, Zy).CopyTo(Me, "ZTangent"), Volume)
            End Get
        End Property
        Public ReadOnly Property RRadial As Length
            Get
                Return CType(If(IsLongLegRadial(), Ry, Rx).CopyTo(Me, "RRadial"), Length)
            End Get
        End Property
        Public ReadOnly Property RTangent As Length
            Get
                Return CType(If(IsLongLegRadial(), Rx, Ry).CopyTo(Me, "RTangent"), Length)
            End Get
        End Property

#End Region
        'Centroid Location of (+) X Axis Orientation
        Public Property Xc As Length = New Length(Me, Html.Subscript("X", "c"), "X Dist to Centroid") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), (x.FlatDepth.Inches) / 2, x.Xc.NativeValue)
        }
        'Centroid Location of (+) Y Axis Orientation
        Public Property Yc As Length = New Length(Me, Html.Subscript("Y", "c"), "Y Dist to Centroid") With {
            .BaseOverrideGet = Function(x As ShapeProperties) If(x.IsFlat(), (x.FlatThk.Inches) / 2, x.Yc.NativeValue)
        }
        'Distance between flange centroids
        Public Property ho As Length = New Length(Me, Html.Subscript("h", "o"), $"Flange Centroids Dist:  {D}-{Tf}") With {
            .BaseOverrideGet = Function(x As ShapeProperties) x.D.Inches - x.Tf.Inches
        }
        ''' <summary>
        ''' An IBEAM gives 1 directly. For non-American shapes, Cw = Iy•ho²/4 makes this expression
        ''' 1 as well; for example ho 8, Iy 10 and Cw 160 give 4 • √(10/160) = 1. American shapes
        ''' use their assigned Cw and may differ.
        ''' </summary>
        Public ReadOnly Property CValue As Double
            Get
                If _Shape = "IBEAM" Then Return 1
                Return ho.Inches / 2 * (Iy.InchesToFourth / Cw.InchesToSixth) ^ 0.5
            End Get
        End Property
        Public ReadOnly Property CDescription() As String
            Get
                If _Shape = "IBEAM" Then Return $"Doubly Symmetric I-Shape {Html.Subscript("F2-8a")}"
                Return $"Coef: ({ho}/2)•({Iy}/{Cw}){SquareRoot("")}"
            End Get
        End Property
        ''' <summary>
        ''' The value and description are tied by name to CValue and CDescription.
        ''' </summary>
        Public Property C As Dimensionless = New Dimensionless(Me, "c", "") With {
            .BaseOverride = "CValue",
            .SetDescription = Function(x As ShapeProperties) x.CDescription
        }


        ''' <summary>
        ''' When Zx equals Zy, Zmin returns Zy and Zmax returns Zx.
        ''' </summary>
        Public ReadOnly Property Zmin As Volume
            Get
                Return CType(If(Zx.CubicInches < Zy.CubicInches, Zx, Zy).CopyTo(Me, "Zmin"), Volume)
            End Get
        End Property
        Public ReadOnly Property Zmax As Volume
            Get
                Return CType(If(Zx.CubicInches < Zy.CubicInches, Zy, Zx).CopyTo(Me, "Zmax"), Volume)
            End Get
        End Property
        'Yield Stress
        Protected Property Fy As Stress = New Stress(Me, Html.Subscript("F", "y"), "Yield Stress")

        'Modulus of Elasticity
        Protected Property E As Stress = New Stress(Me, "E", "Modulus of Elasticity")

        ''' <summary>
        ''' The default shear modulus is 11,200,000 psi unless assigned.
        ''' </summary>
        Protected Property G As Stress = New Stress(Me, "G", "Shear Modulus of Elasticity") With {
            .SetDefaultValue = Stress.From.PSI(11200000.0)
            }

        ''' <summary>
        ''' _Country is still Nothing here, so ShapeList falls back to "American". _Config must come
        ''' after _Shape because ConfigList reads it, along with D and Bf declared above.
        ''' </summary>
        Protected _Shape As String = ShapeList.FirstOrDefault()
        Protected _Config As String = ConfigList.FirstOrDefault()
        Protected _Country, _SizeString As String
        ''' <summary>
        ''' These backing fields hold assigned values that the matching properties return when they
        ''' do not compute a result.
        ''' </summary>
        Protected _CwValue, _E0Inches, _HInches, _JInchesToFourth, _R0Inches, _RtsValue, _TfInches, _TwInches, _caValue As Double
        Protected _FlatIncludeShell As Boolean

        ''' <summary>
        ''' The value is passed through MustBeIn against CountryList before Validate runs.
        ''' </summary>
        Public Property Country As String
            Get
                Return _Country
            End Get
            Set(value As String)
                _Country = value.MustBeIn(CountryList, Nothing)
                Validate()
            End Set
        End Property

        Public ReadOnly Property CountryList As IEnumerable(Of String)
            Get
                Return StrucShapeSimple.CountryList
            End Get
        End Property

        Public Overridable Property Shape As String
            Get
                Return _Shape
            End Get
            Set(value As String)
                _Shape = value.MustBeIn(ShapeList, Nothing)
                Validate()
            End Set
        End Property

        Public ReadOnly Property ShapeList As IEnumerable(Of String)
            Get
                ' With no country, the "American" list is used. "FLAT" is appended to whatever
                ' list comes back.
                Dim Shapes As List(Of String) = StrucShapeSimple.ShapeList(If(_Country, "American"))
                Return Shapes.Concat({"FLAT"}).ToList()
            End Get
        End Property

        Public Overridable Property Size As String
            Get
                Return _SizeString
            End Get
            Set(value As String)
                _SizeString = value.MustBeIn(SizeList, Nothing)
                Validate()
            End Set
        End Property

        Public ReadOnly Property SizeList As IEnumerable(Of String)
            Get
                ' Depends on both country and shape, so changing either can leave Size outside
                ' this list.
                Return StrucShapeSimple.SizeList(_Country, _Shape).ToListOfString()
            End Get
        End Property

        Public Overridable Property Config As String
            Get
                Return _Config
            End Get
            Set(value As String)
                ' Unlike Country, Shape and Size, Config is stored without checking ConfigList.
                _Config = value
                Validate()
            End Set
        End Property

        Public ReadOnly Property ConfigList As IEnumerable(Of String)
            Get
                Dim Configs As New List(Of String)
                If _Shape = "ANGLE" Then
                    ' Legs matching within 0.01 in give the two equal-angle options; otherwise
                    ' four unequal-angle options are offered.
                    If ValretroFunctions.IsMatch(D.Inches, Bf.Inches, 0.01) Then
                        Configs.Add("Equal Angle w/ Leg Inward")
                        Configs.Add("Equal Angle w/ Leg Outward")
                    Else
                        Configs.Add("Unequal Angle w/ Long Leg Inward")
                        Configs.Add("Unequal Angle w/ Long Leg Outward")
                        Configs.Add("Unequal Angle w/ Short Leg Inward")
                        Configs.Add("Unequal Angle w/ Short Leg Outward")
                    End If
                ElseIf _Shape = "CHANNEL" Then
                    Configs.Add("Channel in Strong Direction")
                    Configs.Add("Channel in Weak Direction with web Welded")
                    Configs.Add("Channel in Weak Direction with Flanges Welded")
                ElseIf _Shape = "IBEAM" Then
                    Configs.Add("IBeam Strong Direction")
                    Configs.Add("IBeam Weak Direction")
                ElseIf _Shape = "TEE" Then
                    Configs.Add("Tee with the Web Directed Inward")
                    Configs.Add("Tee with the Web Directed Outward")
                End If
                ' Shapes not listed above, including FLAT and TUBE RECT, get an empty list.
                Return Configs
            End Get
        End Property

        Public Property CAValue As Double
            Get
                Return _caValue
            End Get
            Set(value As Double)
                _caValue = value
                Validate()
            End Set
        End Property

        ''' <summary>
        ''' False here; the property is Overridable so derived classes can change it.
        ''' </summary>
        Public Overridable ReadOnly Property IsVerStiff As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' These drive every flat-bar branch above and are read only when Shape is "FLAT".
        ''' </summary>
        Public Overridable Property FlatDepth As Length = New Length()
        Public Overridable Property FlatThk As Length = New Length()
        Public Overridable Property FlatQty As Units.[Integer] = New Units.[Integer]()
        Public Overridable Property FlatSpacing As Length = New Length()

        Public Property FlatIncludeShell As Boolean
            Get
                Return _FlatIncludeShell
            End Get
            Set(value As Boolean)
                _FlatIncludeShell = value
                Validate()
            End Set
        End Property

        Public Property StackOD As Double = 0
        Public Property StackThk As Double = 0

        Protected Function IsAmerican() As Boolean
            Return _Country.In({"American"})
        End Function

        Protected Function IsChannel() As Boolean
            Return _Shape = "CHANNEL"
        End Function

        Protected Function IsAngle() As Boolean
            Return _Shape = "ANGLE"
        End Function

        Protected Function IsTee() As Boolean
            Return _Shape = "TEE"
        End Function

        Protected Function IsIBeam() As Boolean
            Return _Shape = "IBEAM"
        End Function

        ''' <summary>
        ''' Every flat-bar branch in the override lambdas keys on this test.
        ''' </summary>
        Protected Function IsFlat() As Boolean
            Return _Shape = "FLAT"
        End Function

    End Class
End Module
