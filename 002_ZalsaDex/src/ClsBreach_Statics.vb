' Computes section properties and stresses for a hollow circular stack wall with a breach opening,
' using inputs (diameter, thickness, opening half-angle, force, moment) read from the parent
' ClsBreach. Annular circular sectors are the building block: the gross ring minus the bore minus
' the opening gives the reduced section's area, centroid and inertia. From these the neutral-axis
' offset Yc is found, and the ring is split at that axis into a compression sector and a tension
' sector, whose statical moments and inertias give Phi and N. Lazily cached values live in
' underscore fields and are cleared by ResetBackingFields, which Solve_Neutral_Axis calls before
' it chooses among the all-tension, all-compression and split cases.
Imports ZalsaDex.Html
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
Imports Sign = ZalsaDex.PublicConst.Sign

''' <summary>
''' Values are built on demand from the parent breach's inputs, and some are cached per instance, so
''' a caller must clear the caches before it reads results after those inputs change.
''' </summary>
<Serializable>
Public Class ClsBreach_Statics
    Inherits UniversalParent

    ''' <summary>
    ''' Used only as display text in Beta's formula label, where it renders as an inverse sine.
    ''' </summary>
    Private ArcSin As Object = Superscript("Sin", "-1")

    ''' <summary>
    ''' Resolves the owning ClsBreach; when it returns Nothing, Alpha, V, M, Ds and Tc fall back to
    ''' blank unit objects.
    ''' </summary>
    <Parents.NoParent>
    Public ReadOnly Property Breach As ClsBreach
        Get
            Return Parents.GetParent(Of ClsBreach)(Me)
        End Get
    End Property

    ''' <summary>
    ''' Each underscore field caches its public property's object, which is built on first read and
    ''' rebuilt only after ResetBackingFields sets it back to Nothing.
    ''' </summary>
    Private Property _R As Units.Length
    Public ReadOnly Property R As Units.Length
        Get
            ' Outer radius is half the stack diameter: for Ds = 24 in, R = 12 in.
            If _R Is Nothing Then _R = New Length(Me, "r", $"Stack Outside Radius: {Ds}/2", Nothing, Sign.Signed, "R") With {.SetDefaultValue = Length.From.Inches(Ds.Inches / 2)}
            Return _R
        End Get
    End Property

    Private Property _R1 As Units.Length
    Public ReadOnly Property R1 As Units.Length
        Get
            ' Inner radius subtracts the wall: Ds = 24 in and Tc = 0.25 in give R1 = 12 - 0.25 =
            ' 11.75 in.
            If _R1 Is Nothing Then _R1 = New Length(Me, Subscript("r", "1"), $"Stack Inside Radius: {Ds}/2-{Tc}", Nothing, Sign.Signed, "R1") With {.SetDefaultValue = Length.From.Inches(Ds.Inches / 2 - Tc.Inches)}
            Return _R1
        End Get
    End Property

    Private Property _Dm As Units.Length
    Public ReadOnly Property Dm As Units.Length
        Get
            ' 2•(R+R1)/2 reduces to R+R1, which is twice the mean radius: 12 + 11.75 gives Dm =
            ' 23.75 in.
            If _Dm Is Nothing Then _Dm = New Length(Me, Subscript("D", "m"), $"Mean Diameter: 2•({R}+{R1})/2", Nothing, Sign.Signed, "Dm") With {.SetDefaultValue = Length.From.Inches(2 * (R.Inches + R1.Inches) / 2)}
            Return _Dm
        End Get
    End Property

    Public ReadOnly Property Alpha As Units.Angular
        Get
            ' Reads the opening half-angle from the parent through MoveTo; without a parent the
            ' angle is a new blank Angular.
            Return If(Me.Breach IsNot Nothing, Me.Breach.Alpha.MoveTo(Me, NameOf(Alpha)), New Angular(Me, "α", "", Nothing, Sign.Signed, "Alpha"))
        End Get
    End Property

    Private Property _Yc As Units.Length
    Public ReadOnly Property Yc As Units.Length
        Get
            If _Yc Is Nothing Then
                ' Offset from the centre line to the zero-stress line under combined axial V and
                ' moment M: YbarCenterLine + V•I/(Ared•(M + V•YbarCenterLine)). When V is zero the
                ' first term vanishes and Yc equals YbarCenterLine. When M + V•YbarCenterLine is
                ' zero the division has no finite result.
                _Yc = New Length(Me, Subscript("Y", "c"), "Dist to Elastic Neutral Axis", Nothing, Sign.Signed, "Yc") With {.SetDefaultValue = Length.From.Inches(V.Pounds * Reduced_Iybar.InchesToFourth / (Ared.SquareInches * (M.PoundInch + V.Pounds * YbarCenterLine.Inches)) + YbarCenterLine.Inches)}
            End If
            Return _Yc
        End Get
    End Property

    Private Property _Beta As Units.Angular
    Public ReadOnly Property Beta As Units.Angular
        Get
            ' Angle whose sine is Yc/R, so the neutral axis cuts the outer circle at this angle.
            ' For Yc = 6 in and R = 12 in, β = asin(0.5) = 30°. When |Yc| exceeds R, Math.Asin
            ' returns NaN.
            If _Beta Is Nothing Then _Beta = New Angular(Me, "β", $"Neutral Axis Angle: {ArcSin}({Yc}/{R})", Nothing, Sign.Signed, "Beta") With {.SetDefaultValue = Angular.From.Degrees((Math.Asin(Yc.Inches / R.Inches)).ToDegrees), .SetDefaultRadians = True}
            Return _Beta
        End Get
    End Property

    Private Property _Gamma1 As Units.Angular
    Public ReadOnly Property Gamma1 As Units.Angular
        Get
            ' Half of the arc that lies between the opening edge and the neutral axis on one side.
            ' For α = 30° and β = 10°: (90 - 30 + 10)/2 = 35°.
            If _Gamma1 Is Nothing Then _Gamma1 = New Angular(Me, Subscript("γ", "1"), $"(π/2-{Alpha}+{Beta})/2", Nothing, Sign.Signed, "Gamma1") With {.SetDefaultValue = Angular.From.Degrees(((Math.PI / 2 - Alpha.Radians + Beta.Radians) * 0.5).ToDegrees), .SetDefaultRadians = True}
            Return _Gamma1
        End Get
    End Property

    Private Property _Gamma2 As Units.Angular
    Public ReadOnly Property Gamma2 As Units.Angular
        Get
            ' Mirror of Gamma1 with β subtracted. For α = 30° and β = 10°: (90 - 30 - 10)/2 = 25°.
            If _Gamma2 Is Nothing Then _Gamma2 = New Angular(Me, Subscript("γ", "2"), $"(π/2-{Alpha}-{Beta})/2", Nothing, Sign.Signed, "Gamma2") With {.SetDefaultValue = Angular.From.Degrees(((Math.PI / 2 - Alpha.Radians - Beta.Radians) * 0.5).ToDegrees), .SetDefaultRadians = True}
            Return _Gamma2
        End Get
    End Property

    'Statically Indeterminate Ck
    'https://www.tms.org/Volume01/Stress%20in%20a%20hollow%20circular%20cylindrical%20shell%20subjected%20to%20bending_Faruqi.pdf

    Private Function Sector_Area(Radius As Double, HalfAngle As Double) As Units.Area
        ' Circular sector of half-angle θ in radians has area θ•r². HalfAngle must be in radians.
        Dim Sector As New Units.Area(Me, "Sector Area", "", Nothing, Sign.Signed, "Sector_Area")
        Sector.SquareInches.Value = HalfAngle * Radius ^ 2
        Return Sector
    End Function

    Private Function Sector_Centroid(Radius As Double, HalfAngle As Double) As Units.Length
        Dim Sector As New Units.Length(Me, "Sector Centroid", "", Nothing, Sign.Signed, "Sector_Centroid")
        ' Distance from the circle centre to the sector's centroid, 2r•sinθ/(3θ). For r = 12 and θ
        ' = π/6 this is 12/1.5708 ≈ 7.64 in. A zero half-angle divides by zero.
        Sector.Inches.Value = 2 * Radius * Math.Sin(HalfAngle) / (3 * HalfAngle)
        Return Sector
    End Function

    Private Function Sector_MomentInertia(Radius As Double, HalfAngle As Double) As Units.MomOfInertia
        Dim Sector As New Units.MomOfInertia(Me, "Sector MomentOfInertia", "", Nothing, Sign.Signed, "Sector_MomentInertia")
        ' Inertia about the axis through the centre, r⁴/4•(θ + sin2θ/2), minus A•ȳ² = θr²•(2r
        ' sinθ/(3θ))² = 4r⁴sin²θ/(9θ). This moves the inertia to the sector's own centroid, so
        ' callers add their own parallel-axis terms.
        Sector.InchesToFourth.Value = Radius ^ 4 / 4 * (HalfAngle + Math.Sin(2 * HalfAngle) / 2) - 4 * Radius ^ 4 / (9 * HalfAngle) * Math.Sin(HalfAngle) ^ 2
        Return Sector
    End Function

    ''' <summary>
    ''' The breach is treated as an annular sector spanning ±α. Its outer part uses R: for R = 12
    ''' and α = π/6 the area is ≈ 75.40 in².
    ''' </summary>
    Private ReadOnly Property Aout As Area = New Area(Me, Subscript("A", "out"), "Opening Outer Area", Nothing, Sign.Signed, "Aout") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R.Inches, x.Alpha.Radians)}
    Private ReadOnly Property Ain As Area = New Area(Me, Subscript("A", "in"), "Opening Inner Area", Nothing, Sign.Signed, "Ain") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R1.Inches, x.Alpha.Radians)}
    ''' <summary>
    ''' Annular opening area is outer sector minus inner sector: 75.40 - 72.29 ≈ 3.11 in² for the
    ''' sample ring with α = 30°.
    ''' </summary>
    Private ReadOnly Property Aopen As Area = New Area(Me, Subscript("A", "open"), "Opening Area", Nothing, Sign.Signed, "Aopen") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Aout.SquareInches - x.Ain.SquareInches}

    ''' <summary>
    ''' Centroid distances from the circle centre for the outer and inner sectors. They are combined
    ''' by area moments in Opening_Ybar.
    ''' </summary>
    Private ReadOnly Property YcOut As Length = New Length(Me, Subscript("Yc", "out"), "Opening Outer Yc", Nothing, Sign.Signed, "YcOut") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R.Inches, x.Alpha.Radians)}
    Private ReadOnly Property YcIn As Length = New Length(Me, Subscript("Yc", "in"), "Opening Inner Yc", Nothing, Sign.Signed, "YcIn") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R1.Inches, x.Alpha.Radians)}

    Private ReadOnly Property Opening_Ybar As Units.Length
        'Reference the Seismic Design of Welded Unreinforced T-Bracing Connections to Thin-Wall Pipe Members AISC 
        Get
            ' Composite centroid of the annular opening: (Aout•YcOut - Ain•YcIn)/Aopen, measured
            ' from the circle centre. A new Length is built on every read, so no result is cached.
            Dim Moment_Outer As Double = Aout.SquareInches * YcOut.Inches
            Dim Moment_Inner As Double = Ain.SquareInches * YcIn.Inches
            Dim Moment_Reduced As Double = Moment_Outer - Moment_Inner
            ' The lambda captures the local moment computed above, so the numerator is fixed at
            ' the time this getter ran.
            Return New Length(Me, Subscript("Y", "bOpen"), "", Nothing, Sign.Signed, "Opening_Ybar") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) Moment_Reduced / Aopen.SquareInches}
        End Get
    End Property
    Private ReadOnly Property Opening_Iybar As MomOfInertia
        Get
            ' Parallel-axis shifts of each sector's area to the opening centroid. Added to the
            ' sectors' own centroidal inertias, they give the opening's inertia about its
            ' centroid.
            Dim Outer_d As Double = YcOut.Inches - Opening_Ybar.Inches
            Dim Inner_d As Double = YcIn.Inches - Opening_Ybar.Inches
            Dim Total_Outer_Inertia As Double = Aout.SquareInches * Outer_d ^ 2
            Dim Total_Inner_Inertia As Double = Ain.SquareInches * Inner_d ^ 2
            Dim Outer_Segment_Properties As MomOfInertia = Sector_MomentInertia(R.Inches, Alpha.Radians)
            Dim Inner_Segment_Properties As MomOfInertia = Sector_MomentInertia(R1.Inches, Alpha.Radians)

            Dim Total_Area_Inertia As Double = Total_Outer_Inertia - Total_Inner_Inertia
            Dim Total_Segment_Inertia As Double = Outer_Segment_Properties - Inner_Segment_Properties

            Return New MomOfInertia(Me, Subscript("I", "yb_open"), "Moment of Inertia about Centroid", Nothing, Sign.Signed, "Opening_Iybar") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Total_Segment_Inertia + Total_Area_Inertia)}

        End Get
    End Property
    ''' <summary>
    ''' Gross circle area from the outer diameter: π/4•24² ≈ 452.39 in² for Ds = 24 in.
    ''' </summary>
    Private ReadOnly Property Aod As Area = New Area(Me, Subscript("A", "OD"), $"Area OD: (π/4)•{Ds.Squared}", Nothing, Sign.Signed, "Aod") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) (Math.PI / 4) * x.Ds.Inches ^ 2} 'Retrieve Area of Gross Section
    Private ReadOnly Property Aid As Area = New Area(Me, Subscript("A", "ID"), $"Area ID: (π/4)•({Ds}-2•{Tc}){"".Squared}", Nothing, Sign.Signed, "Aid") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) (Math.PI / 4) * (x.Ds.Inches - 2 * x.Tc.Inches) ^ 2}  'Retrieve Area of Ductwork
    ''' <summary>
    ''' Net wall area is gross minus bore minus opening. For the sample ring: 452.39 - 433.74 - 3.11
    ''' ≈ 15.54 in². Ybar, Yc and the stresses all divide by this value.
    ''' </summary>
    Private ReadOnly Property Ared As Area = New Area(Me, Subscript("A", "red"), $"Reduced Area: (π/4)•({Ds}-2•{Tc}){"".Squared}", Nothing, Sign.Signed, "Ared") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Aod.SquareInches - x.Aid.SquareInches - x.Aopen.SquareInches}
    Private ReadOnly Property OD_Yc As Length = New Length(Me, Subscript("Y", "c_OD"), $"{Ds}/2", Nothing, Sign.Signed, "OD_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Ds.Inches / 2}
    ''' <summary>
    ''' The bore is concentric with the outer circle, so its centroid lies at Ds/2 from the outer
    ''' face. The Tc term is multiplied by zero.
    ''' </summary>
    Private ReadOnly Property ID_Yc As Length = New Length(Me, Subscript("Y", "c_ID"), $"{Ds}/2-{Tc}", Nothing, Sign.Signed, "ID_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Ds.Inches / 2 - 0 * x.Tc.Inches}
    ''' <summary>
    ''' Places the opening centroid on the same measuring line as OD_Yc and ID_Yc by adding its
    ''' offset from the circle centre to Ds/2.
    ''' </summary>
    Private ReadOnly Property Opening_Yc As Length = New Length(Me, Subscript("Y", "c_Open"), $"{Ds}/2+{Opening_Ybar}", Nothing, Sign.Signed, "Opening_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Ds.Inches / 2 + Opening_Ybar}
    Public ReadOnly Property Ybar As Length
        Get
            ' Area-moment balance of gross circle minus bore minus opening gives the reduced
            ' section's centroid, measured from the outer face. The value is rebuilt on every
            ' read.
            Dim Moment_OD As Double = Aod.SquareInches * OD_Yc.Inches
            Dim Moment_ID As Double = Aid.SquareInches * ID_Yc.Inches
            Dim Moment_Open As Double = Aopen.SquareInches * Opening_Yc.Inches
            Dim Moment_Reduced As Double = Moment_OD - Moment_ID - Moment_Open

            Return New Length(Me, Subscript("Y", "b"), "Centroid from OD of Stack", Nothing, Sign.Signed, "Ybar") With {.SetDefaultValue = Length.From.Inches(Moment_Reduced / Ared.SquareInches)}
        End Get
    End Property

    ''' <summary>
    ''' Offset of the reduced centroid from the centre line: R - Ybar. It is zero without an opening
    ''' because both circle centroids sit at R.
    ''' </summary>
    Public ReadOnly Property YbarCenterLine As Length = New Length(Me, Subscript("Y", "bc"), "Dist Ctr Line to Centroid", Nothing, Sign.Signed, "YbarCenterLine") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.R.Inches - x.Ybar.Inches}
    Private ReadOnly Property Reduced_Iybar As Units.MomOfInertia
        Get
            ' Parallel-axis terms move the gross circle, bore and opening to the reduced centroid
            ' Ybar. The opening's area and inertia are subtracted, as the bore's are.
            Dim d_OD As Double = OD_Yc.Inches - Ybar.Inches
            Dim d_ID As Double = ID_Yc.Inches - Ybar.Inches
            Dim d_Open As Double = Opening_Yc.Inches - Ybar.Inches
            Dim Total_OD_Inertia As Double = Aod.SquareInches * d_OD ^ 2
            Dim Total_ID_Inertia As Double = Aid.SquareInches * d_ID ^ 2
            Dim Total_Open_Inertia As Double = Aopen.SquareInches * d_Open ^ 2
            Dim Total_Area_Inertia As Double = Total_OD_Inertia - Total_ID_Inertia - Total_Open_Inertia

            ' Full-circle centroidal inertias πD⁴/64 for outer and bore diameters. The opening's
            ' own centroidal inertia is taken from Opening_Iybar.
            Dim Total_OD_Inertia1 As Double = Math.PI / 64 * Ds.Inches ^ 4
            Dim Total_ID_Inertia2 As Double = Math.PI / 64 * (Ds.Inches - 2 * Tc.Inches) ^ 4
            Dim Total_Segment_Inertia As Double = Total_OD_Inertia1 - Total_ID_Inertia2 - Opening_Iybar.InchesToFourth

            Return New MomOfInertia(Me, Subscript("I", "yc"), "Mom of Inertia Centroid", Nothing, Sign.Signed, "Reduced_Iybar") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Total_Segment_Inertia + Total_Area_Inertia)}

        End Get
    End Property

    ''' <summary>
    ''' Clears every lazily cached value, so that the next reads rebuild them from the current
    ''' parent inputs. Values built fresh on each read need no clearing.
    ''' </summary>
    Private Sub ResetBackingFields()
        _R = Nothing
        _R1 = Nothing
        _Dm = Nothing
        _Yc = Nothing
        _Beta = Nothing
        _Gamma1 = Nothing
        _Gamma2 = Nothing

        _Sc = Nothing
        _St = Nothing
        _Ic = Nothing
        _It = Nothing
        _Phi = Nothing
        _N = Nothing
        _TotalStressRAlpha = Nothing
        _TotalStressR = Nothing
    End Sub


    ''' <summary>
    ''' Compression half-angle 2γ1 + α, which simplifies to 90° + β. For β = 10° it is 100°, and
    ''' with Tens_HalfAngle = 90° - β = 80° the two sectors together span the full 180° each side.
    ''' </summary>
    Private ReadOnly Property Comp_HalfAngle As Units.Angular = New Units.Angular(Me, Subscript("HalfAngle", "Comp"), "", Nothing, Sign.Signed, "Comp_HalfAngle") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Gamma1.Degrees * 2 + x.Alpha.Degrees}
    Private ReadOnly Property Comp_Outer_Area As Units.Area = New Area(Me, Subscript("Aout", "Comp"), "", Nothing, Sign.Signed, "Comp_Outer_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R.Inches, x.Comp_HalfAngle.Radians)}
    Private ReadOnly Property Comp_Inner_Area As Units.Area = New Area(Me, Subscript("Ainner", "Comp"), "", Nothing, Sign.Signed, "Comp_Inner_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R1.Inches, x.Comp_HalfAngle.Radians)}
    ''' <summary>
    ''' Compression sector ring area minus the opening, since the breach lies within the compression
    ''' sector.
    ''' </summary>
    Private ReadOnly Property Comp_Area As Units.Area = New Area(Me, Subscript("Area", "Comp"), "", Nothing, Sign.Signed, "Comp_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Comp_Outer_Area.SquareInches - x.Comp_Inner_Area.SquareInches - x.Aopen.SquareInches}
    Private ReadOnly Property Comp_Outer_Yc As Units.Length = New Length(Me, Subscript("YcOut", "Comp"), "", Nothing, Sign.Signed, "Comp_Outer_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R.Inches, x.Comp_HalfAngle.Radians)}
    Private ReadOnly Property Comp_Inner_Yc As Units.Length = New Length(Me, Subscript("YcInner", "Comp"), "", Nothing, Sign.Signed, "Comp_Inner_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R1.Inches, x.Comp_HalfAngle.Radians)}
    Private ReadOnly Property Comp_Ybar As Units.Length = New Length(Me, Subscript("Ybar", "Comp"), "", Nothing, Sign.Signed, "Comp_Ybar") With {.BaseOverrideGet = Function(x As ClsBreach_Statics)
                                                                                                                                                                          Dim Moment_Outer As Double = x.Comp_Outer_Area.SquareInches * x.Comp_Outer_Yc
                                                                                                                                                                          Dim Moment_Inner As Double = x.Comp_Inner_Area.SquareInches * x.Comp_Inner_Yc
                                                                                                                                                                          ' Subtracts the opening's area moment, about the
                                                                                                                                                                          ' circle centre, from the compression ring's moment
                                                                                                                                                                          ' before dividing by the net compression area.
                                                                                                                                                                          Dim Moment_Reduced As Double = Moment_Outer - Moment_Inner - x.Aopen.SquareInches * x.Opening_Ybar.Inches
                                                                                                                                                                          Return Moment_Reduced / x.Comp_Area.SquareInches
                                                                                                                                                                      End Function}
    ''' <summary>
    ''' Distance of the compression centroid from the neutral axis: centroid offset plus Yc.
    ''' </summary>
    Private ReadOnly Property Comp_yNA As Units.Length = New Length(Me, Subscript("yNA", "Comp"), "", Nothing, Sign.Signed, "Comp_yNA") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Comp_Ybar.Inches + x.Yc.Inches}
    Private ReadOnly Property Comp_Iybar As Units.MomOfInertia
        Get
            ' Parallel-axis shifts of outer, inner and opening parts to the compression centroid.
            ' The opening's centroidal inertia is subtracted after that.
            Dim Outer_d As Double = Comp_Outer_Yc.Inches - Comp_Ybar.Inches
            Dim Inner_d As Double = Comp_Inner_Yc.Inches - Comp_Ybar.Inches
            Dim Opening_d As Double = Opening_Ybar.Inches - Comp_Ybar.Inches
            Dim Total_Outer_Inertia As Double = Comp_Outer_Area.SquareInches * Outer_d ^ 2
            Dim Total_Inner_Inertia As Double = Comp_Inner_Area.SquareInches * Inner_d ^ 2
            Dim Total_Opening_Inertia As Double = Aopen.SquareInches * Opening_d ^ 2
            Dim Total_Area_Inertia As Double = Total_Outer_Inertia - Total_Inner_Inertia - Total_Opening_Inertia

            Dim Outer_Segment_Properties As MomOfInertia = Sector_MomentInertia(R.Inches, Comp_HalfAngle.Radians)
            Dim Inner_Segment_Properties As MomOfInertia = Sector_MomentInertia(R1.Inches, Comp_HalfAngle.Radians)

            Dim Inertia As Double = Outer_Segment_Properties - Inner_Segment_Properties - Opening_Iybar.InchesToFourth

            Return New MomOfInertia(Me, Subscript("I", "yb_comp"), "Moment of Inertia about Centroid", Nothing, Sign.Signed, "Comp_Iybar") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Inertia + Total_Area_Inertia)}
        End Get
    End Property


    ''' <summary>
    ''' Tension side spans the rest of the circle, 90° - β each side. For β = 10° that is 80°, and
    ''' it has no opening to subtract.
    ''' </summary>
    Private ReadOnly Property Tens_HalfAngle As Units.Angular = New Units.Angular(Me, Subscript("HalfAngle", "Tens"), "", Nothing, Sign.Signed, "Tens_HalfAngle") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) (Math.PI / 2 - x.Beta.Radians).ToDegrees}
    Private ReadOnly Property Tens_Outer_Area As Units.Area = New Area(Me, Subscript("Aout", "Tens"), "", Nothing, Sign.Signed, "Tens_Outer_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R.Inches, x.Tens_HalfAngle.Radians)}
    Private ReadOnly Property Tens_Inner_Area As Units.Area = New Area(Me, Subscript("Ainner", "Tens"), "", Nothing, Sign.Signed, "Tens_Inner_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Area(x.R1.Inches, x.Tens_HalfAngle.Radians)}
    Private ReadOnly Property Tens_Area As Units.Area = New Area(Me, Subscript("Area", "Tens"), "", Nothing, Sign.Signed, "Tens_Area") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Tens_Outer_Area.SquareInches - x.Tens_Inner_Area.SquareInches}
    Private ReadOnly Property Tens_Outer_Yc As Units.Length = New Length(Me, Subscript("YcOut", "Tens"), "", Nothing, Sign.Signed, "Tens_Outer_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R.Inches, x.Tens_HalfAngle.Radians)}
    Private ReadOnly Property Tens_Inner_Yc As Units.Length = New Length(Me, Subscript("YcInner", "Tens"), "", Nothing, Sign.Signed, "Tens_Inner_Yc") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Sector_Centroid(x.R1.Inches, x.Tens_HalfAngle.Radians)}
    Private ReadOnly Property Tens_Ybar As Units.Length = New Length(Me, Subscript("Ybar", "Tens"), "", Nothing, Sign.Signed, "Tens_Ybar") With {.BaseOverrideGet = Function(x As ClsBreach_Statics)
                                                                                                                                                                          Dim Moment_Outer As Double = x.Tens_Outer_Area.SquareInches * x.Tens_Outer_Yc.Inches
                                                                                                                                                                          Dim Moment_Inner As Double = x.Tens_Inner_Area.SquareInches * x.Tens_Inner_Yc.Inches
                                                                                                                                                                          Dim Moment_Reduced As Double = Moment_Outer - Moment_Inner
                                                                                                                                                                          Return Moment_Reduced / x.Tens_Area.SquareInches
                                                                                                                                                                      End Function}
    ''' <summary>
    ''' Tension centroid is measured on the opposite side, so Yc is subtracted here while it is
    ''' added for compression.
    ''' </summary>
    Private ReadOnly Property Tens_yNA As Units.Length = New Length(Me, Subscript("yNA", "Tens"), "", Nothing, Sign.Signed, "Tens_yNA") With {.BaseOverrideGet = Function(x As ClsBreach_Statics) x.Tens_Ybar.Inches - x.Yc.Inches}
    Private ReadOnly Property Tens_Iybar As Units.MomOfInertia = New MomOfInertia(Me, Subscript("Iybar", "Tens"), "", Nothing, Sign.Signed, "Tens_Iybar") With {.BaseOverrideGet = Function(x As ClsBreach_Statics)
                                                                                                                                                                                      ' Same parallel-axis method as Comp_Iybar, without
                                                                                                                                                                                      ' an opening term, giving the tension ring's inertia
                                                                                                                                                                                      ' about its own centroid.
                                                                                                                                                                                      Dim Outer_d As Double = Tens_Outer_Yc.Inches - Tens_Ybar.Inches
                                                                                                                                                                                      Dim Inner_d As Double = Tens_Inner_Yc.Inches - Tens_Ybar.Inches
                                                                                                                                                                                      Dim Total_Outer_Inertia As Double = Tens_Outer_Area.SquareInches * Outer_d ^ 2
                                                                                                                                                                                      Dim Total_Inner_Inertia As Double = Tens_Inner_Area.SquareInches * Inner_d ^ 2
                                                                                                                                                                                      Dim Total_Area_Inertia As Double = Total_Outer_Inertia - Total_Inner_Inertia
                                                                                                                                                                                      Dim Outer_Segment_Properties As MomOfInertia = Sector_MomentInertia(R.Inches, Tens_HalfAngle.Radians)
                                                                                                                                                                                      Dim Inner_Segment_Properties As MomOfInertia = Sector_MomentInertia(R1.Inches, Tens_HalfAngle.Radians)
                                                                                                                                                                                      Dim Total_Segment_Inertia As Double = Outer_Segment_Properties - Inner_Segment_Properties
                                                                                                                                                                                      Return Total_Segment_Inertia + Total_Area_Inertia
                                                                                                                                                                                  End Function}

    Private ReadOnly Property V As Units.Force
        Get
            ' V and M are copied from the parent on each read; without a parent they are new
            ' default units.
            Return If(Me.Breach IsNot Nothing, Me.Breach.V.CopyTo(Me, NameOf(V)), New Units.Force)
        End Get
    End Property
    Private ReadOnly Property M As Units.Moment
        Get
            Return If(Me.Breach IsNot Nothing, Me.Breach.M.CopyTo(Me, NameOf(M)), New Units.Moment)
        End Get
    End Property
    ''' <summary>
    ''' Assignments are discarded. The getter always returns the parent's value, or a new blank
    ''' length when there is no parent.
    ''' </summary>
    Public Property Ds As Units.Length
        Get
            Return If(Me.Breach IsNot Nothing, Me.Breach.Ds.CopyTo(Me, NameOf(Ds)), New Units.Length(Me, Subscript("D", "s"), "", Nothing, Sign.Signed, "Ds"))
        End Get
        Set(value As Units.Length)
        End Set
    End Property
    Public Property Tc As Units.Length
        Get
            Return If(Me.Breach IsNot Nothing, Me.Breach.Tc.CopyTo(Me, NameOf(Tc)), New Units.Length(Me, Subscript("T", "c"), "", Nothing, Sign.Signed, "Tc"))
        End Get
        Set(value As Units.Length)
        End Set
    End Property

    Private Property _Sc As Units.Volume
    Public ReadOnly Property Sc As Units.Volume
        Get
            ' Statical moment of the compression area about the neutral axis: Comp_Area•Comp_yNA.
            If _Sc Is Nothing Then _Sc = New Volume(Me, Subscript("S", "c"), "Compressive Statical Moment", Nothing, Sign.Signed, "Sc") With {.SetDefaultValue = Volume.From.CubicInches(Comp_Area.SquareInches * Comp_yNA.Inches)}
            Return _Sc
        End Get
    End Property

    Private Property _St As Units.Volume
    Public ReadOnly Property St As Units.Volume
        Get
            ' Statical moment of the tension area about the neutral axis. N uses the difference Sc
            ' - St.
            If _St Is Nothing Then _St = New Volume(Me, Subscript("S", "t"), "Tensile Statical Moment", Nothing, Sign.Signed, "St") With {.SetDefaultValue = Volume.From.CubicInches(Tens_Area.SquareInches * Tens_yNA.Inches)}
            Return _St
        End Get
    End Property

    Private _Ic As Units.MomOfInertia
    Public ReadOnly Property Ic As Units.MomOfInertia
        Get
            If _Ic Is Nothing Then
                ' Parallel-axis transfer of the compression inertia from its centroid to the
                ' neutral axis: Iybar + A•yNA².
                _Ic = New MomOfInertia(Me, Subscript("I", "c"), "Compression Moment of Inertia", Nothing, Sign.Signed, "Ic") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Comp_Iybar.InchesToFourth + (Comp_Area.SquareInches * Comp_yNA.Inches ^ 2))}
            End If
            Return _Ic
        End Get
    End Property

    Private Property _It As Units.MomOfInertia
    Public ReadOnly Property It As Units.MomOfInertia
        Get
            If _It Is Nothing Then _It = New MomOfInertia(Me, Subscript("I", "t"), "Tension Moment of Inertia", Nothing, Sign.Signed, "It") With {.SetDefaultValue = MomOfInertia.From.InchesToFourth(Tens_Iybar.InchesToFourth + (Tens_Area.SquareInches * Tens_yNA.Inches ^ 2))}
            Return _It
        End Get
    End Property

    Private Property _Phi As Units.ForcePerVolume
    Public ReadOnly Property Phi As Units.ForcePerVolume
        Get
            ' Stress per unit distance from the neutral axis. The moment about the neutral axis, M
            ' + V•Yc, is divided by the combined inertia Ic + It.
            If _Phi Is Nothing Then _Phi = New ForcePerVolume(Me, "φ", $"(Mom + Ver•{Yc}) / ({Ic}+{It})", "Phi") With {.SetDefaultValue = ForcePerVolume.From.PoundPerCubicInches((M.PoundInch + V.Pounds * Yc.Inches) / (Ic.InchesToFourth + It.InchesToFourth)), .SetDefaultKipKN = True}

            Return _Phi
        End Get
    End Property
    Private Property _N As Units.Force
    Public ReadOnly Property N As Units.Force
        Get
            ' Resultant axial force implied by Phi acting on the compression and tension statical
            ' moments. The magnitude of N shows how well the chosen neutral axis balances the
            ' section.
            If _N Is Nothing Then _N = New Force(Me, "N", $"{Phi}•({Sc}-{St})", Nothing, Sign.Signed, "N") With {.SetDefaultValue = Force.From.Pounds(Phi.PoundPerCubicInches * (Sc.CubicInches - St.CubicInches)), .SetDefaultKipKN = True}
            ' Rounds to five decimals on every read, which trims floating noise. Once rounded,
            ' further reads leave the value unchanged.
            _N.Pounds.Value = Math.Round(_N.Pounds.Value, 5)
            Return _N
        End Get
    End Property

    Function Fmax(Centroid As Units.Length) As Units.Stress
        Try
            ' Uses the mean radius at the opening edge: for R = 12, R1 = 11.75 and α = 30°, r̄ =
            ' 11.875 and d = 11.875•cos30° ≈ 10.28 in, which Centroid then extends to y.
            Dim r_bar As Double = (R.Inches + R1.Inches) / 2
            Dim d As Double = r_bar * Math.Cos(Alpha.Radians)
            Dim y As New Units.Length(Me, "y", "Dist Centroid to Breach Mid-Shell", Nothing, Sign.Signed, "Fmax") With {.SetDefaultValue = Length.From.Inches(d + Centroid)}
            Dim FA As New Units.Stress(Me, Subscript("f", "a"), $"Axial Stress: {V}/{Ared}", Nothing, Sign.Signed, "Fmax") With {.SetDefaultValue = Stress.From.KSI(V.Kips / Ared.SquareInches)}
            Dim fb As New Units.Stress(Me, Subscript("f", "b"), $"Bending Stress: {M}•{y}/{Reduced_Iybar}", Nothing, Sign.Signed, "Fmax") With {.SetDefaultValue = Stress.From.KSI(M.KipInch * y.Inches / Reduced_Iybar.InchesToFourth)}
            Dim fe As Units.Stress = New Units.Stress(Me, Subscript("f", "eb"), $"Eccentric Bending: {V}•{y}•{Centroid}/{Reduced_Iybar}", Nothing, Sign.Signed, "Fmax") With {.SetDefaultValue = Stress.From.KSI(V.Kips * y.Inches * Centroid / Reduced_Iybar.InchesToFourth)}
            ' Sums axial, bending and eccentric-bending stresses in ksi. Ared, y, inertia,
            ' centroid and the three components are listed before the result for display.
            Return New Units.Stress(Me, Subscript("f", "max"), $"Max Comp Stress: {FA}+{fb}+{fe}", Nothing, Sign.Signed, "Fmax") With {.SetDefaultValue = Stress.From.KSI(FA.KSI + fb.KSI + fe.KSI), .SetDefaultKsiMPa = True, .EntriesPre = New Entries From {Ared, y, Reduced_Iybar, Centroid, FA, fb, fe}, .TwoColumns = True}
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Function TotalStress(X As Double) As Units.Stress
        ' YNA is the negated centroid offset, so POI2 = X - YNA = X + YbarCenterLine converts a
        ' position measured from the centre line to one measured from the reduced centroid.
        Dim YNA As Length = YbarCenterLine.CopyTo(Me, "TotalStress")
        YNA.Value *= -1
        Dim POI As Length = New Length(Me, Subscript("X", "POI"), "Dist from Centroid to POI", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Length.From.Inches(X)}
        Dim POI2 As Length = New Length(Me, Subscript("Y", "POI"), "Dist from Centroid to POI", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Length.From.Inches(POI.Inches - YNA.Inches)}
        ' Signs are flipped so that compression comes out negative, which AllComp and AllTens rely
        ' on.
        Dim FA As New Units.Stress(Me, Subscript("f", "a"), $"Axial Stress: {V}/{Ared}", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Stress.From.PSI(-V.Pounds / Ared.SquareInches)}
        Dim fb As New Units.Stress(Me, Subscript("f", "b"), $"Bending Stress: {M}•{POI2}/{Reduced_Iybar}", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Stress.From.PSI(-M.PoundInch * POI2.Inches / Reduced_Iybar.InchesToFourth)}
        ' V•YbarCenterLine is the extra moment from the axial force acting off the reduced
        ' centroid. It is applied at POI2 with the same inertia as fb.
        Dim fe As Units.Stress = New Units.Stress(Me, Subscript("f", "eb"), $"Eccentric Bending Stress: {V}•-{YNA}•{POI2}/{Reduced_Iybar}", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Stress.From.PSI(-(V.Pounds * -YNA) * POI2.Inches / Reduced_Iybar.InchesToFourth)}
        Return New Units.Stress(Me, Subscript("f", "tot"), "Total Stress", Nothing, Sign.Signed, "TotalStress") With {.SetDefaultValue = Stress.From.PSI(FA.PSI + fb.PSI + fe.PSI), .EntriesPre = New Entries From {POI, POI2, YNA, FA, fb, fe}}
    End Function

    Private _TotalStressRAlpha As Units.Stress
    Private ReadOnly Property TotalStressRAlpha As Units.Stress
        Get
            ' Stress at the opening edge projected onto the bending axis, X = R•cosα. This value
            ' is cached until the next reset.
            If _TotalStressRAlpha Is Nothing Then _TotalStressRAlpha = TotalStress(R.Inches * Math.Cos(Alpha.Radians)).MoveTo(Me, NameOf(TotalStressRAlpha))
            Return _TotalStressRAlpha
        End Get
    End Property
    Private _TotalStressR As Units.Stress
    Private ReadOnly Property TotalStressR As Units.Stress
        Get
            ' Stress at the opposite extreme fibre, X = -R. Together with the opening-edge stress
            ' it brackets the section.
            If _TotalStressR Is Nothing Then _TotalStressR = TotalStress(-R.Inches).MoveTo(Me, NameOf(TotalStressR))
            Return _TotalStressR
        End Get
    End Property
    Public Function AllComp() As Boolean
        ' Both checkpoints must be strictly negative. A zero stress at either point counts as
        ' neither all compression nor all tension.
        Return TotalStressRAlpha.PSI < 0 AndAlso TotalStressR.PSI < 0
    End Function
    Public Function AllTens() As Boolean
        Return TotalStressRAlpha.PSI > 0 AndAlso TotalStressR.PSI > 0
    End Function
    Public Function Solve_Neutral_Axis() As ClsOutput_Collection
        ' Clears the caches first so that every output reflects the current parent inputs. The
        ' tension test runs before the compression test and fills the TotalStress caches.
        ResetBackingFields()
        Dim OC As New ClsOutput_Collection()
        OC.AddEntries2Col(Yc, R, R1, Dm, Alpha)
        ' When both checkpoints are in tension, only the message is added. No neutral-axis
        ' quantities are listed.
        If AllTens() Then
            OC.AddBlank()
            OC.AddLineMulti("The entire section is in tension, and so the normal laws of statics apply. The section is checked in section properties based off the reduced cross-sectional properties, but we recommend performing a more rigorous study externally to ensure structural integrity.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic, 105)
            OC.AddBlank()
        ElseIf AllComp() Then
            OC.AddBlank()
            OC.AddLine("The entire section is in compression, and so the normal laws of statics apply.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic)
            OC.AddBlank()
            ' Clearing again yields a fresh Yc whose value is overwritten with the centroid
            ' offset, so Fmax measures from the reduced centroid and not from the neutral-axis
            ' formula.
            ResetBackingFields()
            Yc.Inches.Value = YbarCenterLine.Inches
            OC.Add(Fmax(Yc))
        Else
            ' Mixed case: the neutral axis cuts the section, so the split-sector results Beta
            ' through N are listed.
            OC.AddEntries2Col(Beta, Gamma1, Gamma2, Sc, St, Ic, It, Phi, N)
        End If
        OC.AddBlank()
        Return OC.With
    End Function
End Class
