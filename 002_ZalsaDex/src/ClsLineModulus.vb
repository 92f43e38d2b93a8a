''' <summary>
''' -Standard Line Vector Modulus Templates
''' -The line vector can be moved as long as it is parallel to it's base axis
''' -Ex (X axis cannot have none zero y or z coordinates) and the line is
''' </summary>
<Serializable>
Public Class ClsLineModulus

#Region "Contructors"
    ''' <summary>
    ''' Blank constructor
    ''' </summary>
    Public Sub New()
        ' The blank constructor builds every dimension object with this instance as owner, a
        ' display symbol, a description and a key name. Every shape constructor calls it first, so
        ' the setup routines can assign `.Inches.Value` and descriptions without checking for
        ' Nothing.
        TorsionRadius = New Units.Length(Me, Html.Subscript("R", "t"), "Torsional Radius", Nothing, PublicConst.Sign.Signed, "TorsionRadius")
        TorsionRadiusAngle = New Units.Angular(Me, Html.Subscript("θ", "rt"),
                                               "Horiz Angle to Max Stress Point", Nothing, PublicConst.Sign.Signed, "TorsionRadiusAngle")
        HorizontalCentroid = New Units.Length(Me, Html.Subscript("Y", "hor"), "Horizontal Centroid", Nothing, PublicConst.Sign.Signed, "HorizontalCentroid")
        VerticalCentroid = New Units.Length(Me, Html.Subscript("X", "ver"), "Vertical Centroid", Nothing, PublicConst.Sign.Signed, "VerticalCentroid")
        B = New Units.Length(Me, "B", "Width", Nothing, PublicConst.Sign.Signed, "B")
        D = New Units.Length(Me, "D", "Depth", Nothing, PublicConst.Sign.Signed, "D")
        Tw = New Units.Length(Me, Html.Subscript("T", "w"), "Web Thickness", Nothing, PublicConst.Sign.Signed, "Tw")
        Tf = New Units.Length(Me, Html.Subscript("T", "f"), "Flange Thickness", Nothing, PublicConst.Sign.Signed, "Tf")
        Twa = New Units.Length(Me, Html.Subscript("T", "wa"), "Weld Leg Size", Nothing, PublicConst.Sign.Signed, "Twa")
        ' Maps the integer value of an `Axes` argument to the axis letter stored in Axis_Strong,
        ' Axis_Weak and Axis_Polar. Only keys 0, 1 and 2 exist, so `DefinePropAxis` throws
        ' `KeyNotFoundException` for any other value.
        AxisDictionary = New Dictionary(Of Integer, String) From {
            {0, "X"},
            {1, "Y"},
            {2, "Z"}
        }
    End Sub
    ''' <summary>
    ''' Single Parameter Shapes
    ''' </summary>
    ''' <param name="_LineModulusType">Options: Circle, Single Vertical</param>
    ''' <param name="Dimension"></param>
    ''' <param name="WeldSize"></param>
    ''' <param name="AxisStrong">default X</param>
    ''' <param name="AxisWeak">default as Y</param>
    ''' <param name="AxisPolar">default as Z</param>
    Public Sub New(ByVal _LineModulusType As String, Dimension As Units.Length, WeldSize As Units.Length,
                   Optional AxisStrong As Axes = Axes.X,
                   Optional AxisWeak As Axes = Axes.Y,
                   Optional AxisPolar As Axes = Axes.Z)
        ' Runs the blank constructor first so that Twa, D and the centroid and torsion objects
        ' exist before `SetupSingle` writes into them. This overload copies only the inch values,
        ' so B, D and Twa keep the symbols given by the blank constructor.
        Me.New()
        SetupSingle(_LineModulusType, Dimension.Inches, WeldSize.Inches, AxisStrong, AxisWeak, AxisPolar)
    End Sub
    ''' <summary>
    ''' Routes one-dimension shapes. The axis letters are stored first, and the weld size and D are
    ''' set before the shape routine runs, because Circle and SingleVertical read D.Inches straight
    ''' away. A type string that matches no Case leaves LengthMod and every modulus property
    ''' Nothing, so later calls to Zx, Sx, Aw or Output fail on a null reference.
    ''' </summary>
    Private Sub SetupSingle(ByVal _LineModulusType As String,
                            ByVal _D As Double,
                            ByVal WeldSize As Double,
                            Optional AxisStrong As Axes = Axes.X,
                            Optional AxisWeak As Axes = Axes.Y,
                            Optional AxisPolar As Axes = Axes.Z)
        Call DefinePropAxis(AxisStrong, AxisWeak, AxisPolar)
        Twa.Inches.Value = WeldSize
        D.Inches.Value = _D
        Select Case _LineModulusType
            Case "Circle"
                ' For a circle the single dimension is the diameter, so only the description label
                ' changes. The value is already in D.
                D.Description = "Diameter"
                Call [Circle]()
            Case "Single Vertical"
                Call SingleVertical()
        End Select
    End Sub
    ''' <summary>
    ''' Two Parameters 
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Depth"></param>
    ''' <param name="AxisStrong">default X</param>
    ''' <param name="AxisWeak">default as Y</param>
    ''' <param name="AxisPolar">default as Z</param>
    Public Sub New(ByVal _LineModulusType As String,
                           Width As Units.Length,
                           Depth As Units.Length,
                           WeldSize As Units.Length,
                           Optional AxisStrong As Axes = Axes.X,
                           Optional AxisWeak As Axes = Axes.Y,
                           Optional AxisPolar As Axes = Axes.Z)
        ' The caller's symbols are copied onto B, D and Twa before the values are set. Formula
        ' strings built later from `{B}`, `{D}` and `{Twa}` then show the caller's parameter names
        ' instead of the defaults.
        Me.New()
        Me.B.Parameter = Width.Parameter
        Me.D.Parameter = Depth.Parameter
        Twa.Parameter = WeldSize.Parameter
        Call SetupTwoParameters(_LineModulusType, Width.Inches, Depth.Inches, WeldSize.Inches, AxisStrong, AxisWeak, AxisPolar)
    End Sub

    ''' <summary>
    ''' Routes the shapes that use a width and a depth. B, D and Twa must hold inch values before
    ''' the Select runs, because each shape routine computes its results straight from them. An
    ''' unmatched string leaves the results unset, as in SetupSingle.
    ''' </summary>
    Private Sub SetupTwoParameters(ByVal _LineModulusType As String,
                                   ByVal Width As Double,
                                   ByVal Depth As Double,
                                   ByVal WeldSize As Double,
                                   Optional AxisStrong As Axes = Axes.X,
                                   Optional AxisWeak As Axes = Axes.Y,
                                   Optional AxisPolar As Axes = Axes.Z)
        Call DefinePropAxis(AxisStrong, AxisWeak, AxisPolar)
        Twa.Inches.Value = WeldSize
        B.Inches.Value = Width
        D.Inches.Value = Depth

        Select Case _LineModulusType
            Case "Double Vertical"
                Call DoubleVertical()
            Case "Double Horizontal"
                Call DoubleHorizontal()
            ' The three channel orientations reuse the same B and D. C takes B as the flange
            ' length and D as the web. N and U are built from one set of formulas, and U then
            ' mirrors the vertical centroid.
            Case "Channel Flanges Horizontal"
                Call C()
            Case "Channel Flanges Down"
                Call N()
            Case "Channel Flanges Up"
                Call U()
            Case "Rectangle"
                Call Rectangle()
            Case "Angle Shape"
                Call Angle()
        End Select
    End Sub
    ''' <summary>
    ''' Three Parameter Shapes
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Depth"></param>
    ''' <param name="WebThickness"></param>
    ''' <param name="AxisStrong">default X</param>
    ''' <param name="AxisWeak">default as Y</param>
    ''' <param name="AxisPolar">default as Z</param>
    Public Sub New(ByVal _LineModulusType As String,
                           Width As Units.Length,
                           Depth As Units.Length,
                           WebThickness As Units.Length,
                           WeldSize As Units.Length,
                           Optional AxisStrong As Axes = Axes.X,
                           Optional AxisWeak As Axes = Axes.Y,
                           Optional AxisPolar As Axes = Axes.Z)
        ' Copies the caller's symbols for width, depth, web thickness and weld size, then hands
        ' the inch values to SetupTshape. Tf is left at its default because none of the three
        ' routed shapes reads it.
        Me.New()
        Me.B.Parameter = Width.Parameter
        Me.D.Parameter = Depth.Parameter
        Me.Tw.Parameter = WebThickness.Parameter
        Twa.Parameter = WeldSize.Parameter
        Call SetupTshape(_LineModulusType, Width.Inches, Depth.Inches, WebThickness.Inches, WeldSize.Inches,
                         AxisStrong, AxisWeak, AxisPolar)
    End Sub
    ''' <summary>
    ''' Routes the shapes that need a web thickness. Tw is used only in the weak-axis moduli of
    ''' these shapes. The I-shape single-flange case is also reachable through SetupIBeam, so either
    ''' constructor can build it.
    ''' </summary>
    Private Sub SetupTshape(ByVal _LineModulusType As String,
                                   ByVal Width As Double,
                                   ByVal Depth As Double,
                                   ByVal WebThickness As Double,
                                   ByVal WeldSize As Double,
                                   Optional AxisStrong As Axes = Axes.X,
                                   Optional AxisWeak As Axes = Axes.Y,
                                   Optional AxisPolar As Axes = Axes.Z)
        Call DefinePropAxis(AxisStrong, AxisWeak, AxisPolar)
        B.Inches.Value = Width
        D.Inches.Value = Depth
        Tw.Inches.Value = WebThickness
        Twa.Inches.Value = WeldSize

        Select Case _LineModulusType
            Case "T Shape Single Flange Weld"
                Call TFlangeSingle()
            Case "T Shape Double Flange Weld"
                Call TFlangeDouble()
            Case "I Shape Single Flange Welds"
                Call I_FlangeSingle()
        End Select
    End Sub
    ''' <summary>
    ''' Four Parameter Shapes
    ''' </summary>
    ''' <param name="Width"></param>
    ''' <param name="Depth"></param>
    ''' <param name="WebThickness"></param>
    ''' <param name="FlangeThickness"></param>
    ''' <param name="AxisStrong">default X</param>
    ''' <param name="AxisWeak">default as Y</param>
    ''' <param name="AxisPolar">default as Z</param>
    Public Sub New(ByVal _LineModulusType As String,
                           Width As Units.Length,
                           Depth As Units.Length,
                           WebThickness As Units.Length,
                           FlangeThickness As Units.Length,
                           WeldSize As Units.Length,
                           Optional AxisStrong As Axes = Axes.X,
                           Optional AxisWeak As Axes = Axes.Y,
                           Optional AxisPolar As Axes = Axes.Z)
        ' The four-parameter constructor is the only path that sets Tf. I_FlangeDouble needs Tf to
        ' derive the inside depth Di.
        Me.New()
        Me.B.Parameter = Width.Parameter
        Me.D.Parameter = Depth.Parameter
        Me.Tw.Parameter = WebThickness.Parameter
        Me.Tf.Parameter = FlangeThickness.Parameter
        Twa.Parameter = WeldSize.Parameter
        Call SetupIBeam(_LineModulusType, Width.Inches, Depth.Inches, WebThickness.Inches, FlangeThickness.Inches,
                       WeldSize.Inches, AxisStrong, AxisWeak, AxisPolar)
    End Sub
    Private Sub SetupIBeam(ByVal _LineModulusType As String,
                                   ByVal Width As Double,
                                   ByVal Depth As Double,
                                   ByVal WebThickness As Double,
                                   ByVal FlangeThickness As Double,
                                   ByVal WeldSize As Double,
                                   Optional AxisStrong As Axes = Axes.X,
                                   Optional AxisWeak As Axes = Axes.Y,
                                   Optional AxisPolar As Axes = Axes.Z)
        Call DefinePropAxis(AxisStrong, AxisWeak, AxisPolar)
        B.Inches.Value = Width
        D.Inches.Value = Depth
        Tw.Inches.Value = WebThickness
        Tf.Inches.Value = FlangeThickness
        Twa.Inches.Value = WeldSize

        Select Case _LineModulusType
            Case "I Shape Double Flange Welds"
                Call I_FlangeDouble()
            Case "I Shape Single Flange Welds"
                Call I_FlangeSingle()
        End Select
    End Sub
#End Region 'Constructors

#Region "Internal Geometry Elements"
    ''' <summary>
    ''' Set by whichever shape routine ran, and printed as the heading of Output. It stays Nothing
    ''' if the constructor's type string matched no shape.
    ''' </summary>
    Public Property LineModulusType As String
    ''' <summary>
    ''' Axis letter ("X", "Y" or "Z") chosen through AxisDictionary. Zgeneric, Sgeneric,
    ''' AxisSubscript and AxisDesc compare requested axes against Axis_Strong, Axis_Weak and
    ''' Axis_Polar to decide which modulus to report.
    ''' </summary>
    Public Property Axis_Strong As String
    ''' <summary>
    ''' Strong Bending Line Modulus: Zsx
    ''' </summary>
    ''' <returns></returns>
    Public Property LineModStrong As Units.Area
    Public Property Axis_Weak As String
    Public Property LineModWeak As Units.Area
    Public Property Axis_Polar As String
    ''' <summary>
    ''' Polar modulus divided by TorsionRadius, in square inches. Zgeneric returns it for any axis
    ''' that is neither the strong nor the weak one.
    ''' </summary>
    Public Property LineModPolarWTorsionRad As Units.Area
    ''' <summary>
    ''' Polar modulus before division by the torsion radius, in cubic inches. Each shape sets it,
    ''' but Output does not list it.
    ''' </summary>
    Public Property LineModPolar As Units.Volume
    ''' <summary>
    ''' Length of the Weld
    ''' </summary>
    ''' <returns></returns>
    Public Property LengthMod As Units.Length
    ''' <summary>
    ''' Each shape routine appends the dimensions it uses, and C, N and Angle may append derived
    ''' values. Output prints this list first, so its order is the display order.
    ''' </summary>
    Private Property InputParameters As Entries = New Entries
    ''' <summary>
    ''' Torsion Radius
    ''' </summary>
    ''' <returns></returns>
    Public Property TorsionRadius As Units.Length
    Public Property TorsionRadiusAngle As Units.Angular
    Public Property HorizontalCentroid As Units.Length
    Public Property VerticalCentroid As Units.Length
    ''' <summary>
    ''' B, D, Tw and Tf are private working dimensions in inches. Only the constructors and setup
    ''' routines write them, and the shape formulas read them.
    ''' </summary>
    Private Property B As Units.Length
    Private Property D As Units.Length
    Private Property Tw As Units.Length
    Private Property Tf As Units.Length
    ''' <summary>
    ''' Weld leg size, set by every setup routine. Aw and Sgeneric multiply by it, so it must hold a
    ''' value before either is read.
    ''' </summary>
    Public Property Twa As Units.Length
    Private AxisDictionary As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Builds a new Area object on every read as 0.707·Twa·LengthMod. The result reflects the
    ''' current weld size and length but is never cached. For example, Twa = 0.25 and LengthMod = 20
    ''' give 0.707·0.25·20 = 3.535 in². LengthMod is Nothing until a shape routine has run.
    ''' </summary>
    Public ReadOnly Property Aw As Units.Area
        Get
            Dim Weld As New Units.Area(Me, Html.Subscript("A", "w"), String.Format("Weld Area: 0.707•{0}•{1}",
                                                                              Twa, LengthMod), Nothing, PublicConst.Sign.Signed, "Aw") With {
                .SetDefaultValue = Units.Area.From.SquareInches(0.707 * Twa.Inches * LengthMod.Inches)
            }
            Return Weld
        End Get
    End Property
    ''' <summary>
    ''' Shared body of Zx, Zy and Zz. The axis letter is upper-cased and compared with the stored
    ''' axes. The strong and weak axes return their line moduli, and anything else falls through to
    ''' the polar modulus divided by the torsion radius. Zx() on an axis setup of X strong, Y weak,
    ''' Z polar therefore returns LineModStrong.
    ''' </summary>
    Private Function Zgeneric(Axis As String) As Units.Area
        Dim Z As String
        ' Only the label used in the temporary description changes here: "Polar" for the polar
        ' axis and "Line" otherwise.
        If Axis_Polar = Axis.ToUpper Then Z = "Polar" Else Z = "Line"
        ' The starting description and the zero default are placeholders. The With block below
        ' overwrites both the value and the description with those of the selected stored modulus,
        ' so the returned object shows that modulus's own formula text.
        Dim mSec As New Units.Area(Me, Html.Subscript("Z", AxisSubscript(Axis)), $"{Z} Modulus about {AxisDesc(Axis)}: ",
                                   Nothing, PublicConst.Sign.Signed, "Zgeneric") _
            With {.SetDefaultValue = Units.Area.From.SquareInches(0)}
        With mSec
            If Me.Axis_Strong = Axis.ToUpper Then
                .SquareInches.Value = LineModStrong.SquareInches
                .Description = LineModStrong.Description
            ElseIf Me.Axis_Weak = Axis.ToUpper Then
                .SquareInches.Value = LineModWeak.SquareInches
                .Description = LineModWeak.Description
            Else
                .SquareInches.Value = LineModPolarWTorsionRad.SquareInches
                .Description = LineModPolarWTorsionRad.Description
            End If
        End With
        Return mSec
    End Function
    ''' <summary>
    ''' Zx, Zy and Zz ask for the modulus about the fixed global axes X, Y and Z. Which stored
    ''' modulus each returns depends on how the constructor assigned strong, weak and polar to those
    ''' letters.
    ''' </summary>
    Public Function Zx() As Units.Area
        Return Zgeneric("X")
    End Function
    Public Function Zy() As Units.Area
        Return Zgeneric("Y")
    End Function
    Public Function Zz() As Units.Area
        Return Zgeneric("Z")
    End Function

    ''' <summary>
    ''' Gives the subscript letter ("s", "w" or "p") for the role the axis plays, or an empty string
    ''' if it matches none. The match is on the string as passed, without the upper-casing Zgeneric
    ''' applies. The return type is left untyped, so the result is an Object holding a String.
    ''' </summary>
    Private Function AxisSubscript(Axis As String)
        Select Case Axis
            Case Axis_Strong
                Return "s"
            Case Axis_Weak
                Return "w"
            Case Axis_Polar
                Return "p"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Same role lookup as AxisSubscript, but returns the words "Strong", "Weak" or "Polar" for use
    ''' in descriptions.
    ''' </summary>
    Private Function AxisDesc(Axis As String)
        Select Case Axis
            Case Axis_Strong
                Return "Strong"
            Case Axis_Weak
                Return "Weak"
            Case Axis_Polar
                Return "Polar"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Turns a line modulus into a weld section modulus as 0.707·Z·Twa, in cubic inches. For the
    ''' polar axis the word "Sec" is dropped from the label. Zgeneric is called twice, once for the
    ''' formula text and once for the value, so each call builds a fresh Area.
    ''' </summary>
    Private Function Sgeneric(Axis As String) As Units.Volume
        Dim xPolar As String
        If Axis_Polar = Axis.ToUpper Then xPolar = "" Else xPolar = "Sec"
        Dim mSec As New Units.Volume(Me, Html.Subscript("S", AxisSubscript(Axis)),
                                     String.Format("{0} {1} Modulus: 0.707•{2}•{3}", AxisDesc(Axis), xPolar,
                                                   Zgeneric(Axis), Twa), Nothing, PublicConst.Sign.Signed, "Sgeneric") _
                  With {.SetDefaultValue = Units.Volume.From.CubicInches(0.707 * Zgeneric(Axis).SquareInches * Twa.Inches)}
        Return mSec
    End Function
    Public Function Sx() As Units.Volume
        Return Sgeneric("X")
    End Function
    Public Function Sy() As Units.Volume
        Return Sgeneric("Y")
    End Function
    Public Function Sz() As Units.Volume
        Return Sgeneric("Z")
    End Function
#End Region 'Variables

#Region "Shape Specific Geometry"
    ''' <summary>
    ''' Converts the three `Axes` arguments to their integer values and then to letters. Every setup
    ''' routine calls it before any shape routine, so Zgeneric and the axis lookups always have
    ''' roles to compare against once construction succeeds. Passing the same axis twice is not
    ''' rejected, and the first matching branch in Zgeneric then wins.
    ''' </summary>
    Private Sub DefinePropAxis(ByVal AxisStrong As Integer, AxisWeak As Integer, AxisPolar As Integer)
        Me.Axis_Strong = AxisDictionary(AxisStrong)
        Me.Axis_Weak = AxisDictionary(AxisWeak)
        Me.Axis_Polar = AxisDictionary(AxisPolar)
    End Sub
    ''' <summary>
    ''' The GetLineMod… helpers wrap a computed number and its human-readable formula into a unit
    ''' object. The description is the text shown in Output, so the numeric expression and the
    ''' formula string passed in should describe the same calculation.
    ''' </summary>
    Private Function GetLineModStrong(ByVal SecMod As Double, Formula As String) As Units.Area
        Dim Z As New Units.Area(Me, Html.Subscript("S", "sw"), String.Format("Strong Line Mod: {0}", Formula),
                                Nothing, PublicConst.Sign.Signed, "GetLineModStrong") _
            With {.SetDefaultValue = Units.Area.From.SquareInches(SecMod)}
        Return Z
    End Function
    Private Function GetLineModWeak(ByVal SecMod As Double, Formula As String) As Units.Area
        Dim Z As New Units.Area(Me, Html.Subscript("S", "ww"), String.Format("Weak Line Mod: {0}", Formula),
                                Nothing, PublicConst.Sign.Signed, "GetLineModWeak") _
            With {.SetDefaultValue = Units.Area.From.SquareInches(SecMod)}
        Return Z
    End Function
    ''' <summary>
    ''' Same wrapper for the polar modulus already divided by the torsion radius. Its unit is area,
    ''' while GetLineModPolar uses volume.
    ''' </summary>
    Private Function GetLineModPolarWTorsionRad(ByVal PolarMod As Double, Formula As String) As Units.Area
        Dim J As New Units.Area(Me, Html.Subscript("J", "pw"), String.Format("Polar Line Mod: {0}", Formula),
                                Nothing, PublicConst.Sign.Signed, "GetLineModPolarWTorsionRad") _
            With {.SetDefaultValue = Units.Area.From.SquareInches(PolarMod)}
        Return J
    End Function
    Private Function GetLineModPolar(ByVal PolarMod As Double, Formula As String) As Units.Volume
        Dim J As New Units.Volume(Me, Html.Subscript("J", "pw"), String.Format("Polar Line Mod: {0}", Formula),
                                  Nothing, PublicConst.Sign.Signed, "GetLineModPolar") _
            With {.SetDefaultValue = Units.Volume.From.CubicInches(PolarMod)}
        Return J
    End Function
    ''' <summary>
    ''' Wraps the total weld length. Aw depends on it, and so do several Output lines.
    ''' </summary>
    Private Function GetLengthMod(ByVal LenMod As Double, formula As String) As Units.Length
        Dim Lw As New Units.Length(Me, Html.Subscript("L", "l"), "Length of Weld: " & formula,
                                   Nothing, PublicConst.Sign.Signed, "GetLengthMod") _
            With {.SetDefaultValue = Units.Length.From.Inches(LenMod)}
        Return Lw
    End Function
    ''' <summary>
    ''' Circle of diameter D welded all round. The centroid is at the centre (D/2, D/2) and the
    ''' torsion radius is D/2. For D = 4: length π·4 ≈ 12.566, strong and weak moduli π·16/4 ≈
    ''' 12.566, polar π·64/4 ≈ 50.27, and polar divided by the radius 2 ≈ 25.13.
    ''' </summary>
    Private Sub [Circle]()
        LineModulusType = "Circle"
        Me.InputParameters.Add(D)
        HorizontalCentroid.Inches.Value = D.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = D.Inches / 2
        TorsionRadius.Description = $"Torsion Rad: {D}/2"
        ' A circle has the same radius in every direction, so the angle to the point of maximum
        ' stress is fixed at 0 degrees.
        TorsionRadiusAngle.Degrees.Value = 0
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(Math.PI * D.Inches, $"π•{D}")
        Me.LineModStrong = GetLineModStrong((Math.PI * D.Inches ^ 2) / 4, $"π•{D.Superscript("2")}/4")
        Me.LineModWeak = GetLineModWeak((Math.PI * D.Inches ^ 2) / 4, $"π•{D.Superscript("2")}/4")
        ' TorsionRadius must be set before this line because the polar modulus is divided by it.
        ' Moving these statements around would divide by the zero or stale value left in the
        ' object.
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad((Math.PI * D.Inches ^ 3) / (4 * TorsionRadius.Inches),
                                                                $"π•{D.Superscript("3")}/(4•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar((Math.PI * D.Inches ^ 3) / 4, $"π•{D.Superscript("3")}/4")
    End Sub
    ''' <summary>
    ''' One vertical line of length D. It has no extent across the weak axis, so the weak modulus is
    ''' 0 and the torsion radius is the half-length at 90 degrees. For D = 6: length 6, strong 36/6
    ''' = 6, polar 216/12 = 18, radius 3, polar over radius 18/3 = 6.
    ''' </summary>
    Private Sub SingleVertical()
        LineModulusType = "Single Vertical"
        Me.InputParameters.Add(D)
        HorizontalCentroid.Inches.Value = 0
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = D.Inches / 2
        TorsionRadius.Description = $"Torsion Rad: {D}/2"
        TorsionRadiusAngle.Degrees.Value = 90
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(D.Inches, $"{D}")
        Me.LineModStrong = GetLineModStrong(D.Inches ^ 2 / 6, $"{D.Superscript("2")}/6")
        Me.LineModWeak = GetLineModWeak(0, "0")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(D.Inches ^ 3 / (12 * TorsionRadius.Inches),
                                                                $"{D.Superscript("3")}/(12•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar(D.Inches ^ 3 / 12, $"{D.Superscript("3")}/(12)")
    End Sub
    ''' <summary>
    ''' Two vertical lines of length D spaced B apart. The centroid is at the middle (B/2, D/2), and
    ''' the torsion radius reaches a line end, √((B/2)² + (D/2)²). For B = 4, D = 6: radius √13 ≈
    ''' 3.606, angle atan(3/2) ≈ 56.3°, length 12, strong 36/3 = 12, weak 24, polar (216 + 288)/6 =
    ''' 84.
    ''' </summary>
    Private Sub DoubleVertical()
        LineModulusType = "Double Vertical"
        Me.InputParameters.AddRange({D, B})
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = (((B.Inches / 2) ^ 2) + ((D.Inches / 2) ^ 2)) ^ 0.5
        TorsionRadius.Description = $"Torsion Rad:[({B}/2){Html.Superscript("", "2")}+({D}/2){Html.Superscript("", "2")}]{Html.Superscript("", "0.5")}"
        TorsionRadiusAngle.Radians.Value = Math.Atan((D.Inches / 2) / (B.Inches / 2))
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({D}/{B})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(D.Inches * 2, $"2•{D}")
        Me.LineModStrong = GetLineModStrong(D.Inches ^ 2 / 3, $"{D.Superscript("2")}/3")
        Me.LineModWeak = GetLineModWeak(D.Inches * B.Inches, $"{D}•{B}")
        ' The polar expression (D³ + 3·B²·D)/6 is computed twice, once divided by 6·TorsionRadius
        ' and once by 6 alone. The two results differ only by the factor TorsionRadius.
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad((D.Inches ^ 3 + 3 * B.Inches ^ 2 * D.Inches) / (6 * TorsionRadius.Inches),
                                                                $"{D.Superscript("3")}+3•{D}•{B.Superscript("2")}/(6•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar((D.Inches ^ 3 + 3 * B.Inches ^ 2 * D.Inches) / 6,
                                          $"{D.Superscript("3")}+3•{D}•{B.Superscript("2")}/(6)")
    End Sub
    ''' <summary>
    ''' Two horizontal lines of length B spaced D apart, the transpose of DoubleVertical. The weak
    ''' modulus takes B²/3, the strong modulus takes D·B, and the weld length is 2·B.
    ''' </summary>
    Private Sub DoubleHorizontal()
        LineModulusType = "Double Horizontal"
        Me.InputParameters.AddRange({D, B})
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = (((D.Inches / 2) ^ 2) + ((B.Inches / 2) ^ 2)) ^ 0.5
        TorsionRadius.Description = $"Torsion Rad:[({D}/2){Html.Superscript("", "2")}+({B}/2){Html.Superscript("", "2")}]{Html.Superscript("", "0.5")}"
        ' The angle is taken from atan of (B/2) over the full D. For B = 4, D = 6 that is
        ' atan(2/6) ≈ 18.4°.
        TorsionRadiusAngle.Radians.Value = Math.Atan((B.Inches / 2) / D.Inches)
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({B}/{D})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(B.Inches * 2, $"2•{B}")
        Me.LineModWeak = GetLineModWeak(B.Inches ^ 2 / 3, $"{B.Superscript("2")}/3")
        Me.LineModStrong = GetLineModStrong(D.Inches * B.Inches, $"{D}•{B}")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad((B.Inches ^ 3 + 3 * D.Inches ^ 2 * B.Inches) / (6 * TorsionRadius.Inches),
                                                                $"{B.Superscript("3")}+3•{B}•{D.Superscript("2")}/(6•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar((B.Inches ^ 3 + 3 * D.Inches ^ 2 * B.Inches) / 6,
                                          $"{B.Superscript("3")}+3•{B}•{D.Superscript("2")}/(6)")
    End Sub
    ''' <summary>
    ''' Channel made of two horizontal flanges of length B joined by a vertical web D, welded on all
    ''' three sides. The horizontal centroid sits B²/(2B + D) from the web. For B = 2, D = 6 that is
    ''' 4/10 = 0.4. The weak modulus is the smaller of the two fibre-side values Sb and Sd.
    ''' </summary>
    Private Sub C()
        LineModulusType = "Channel Flanges Horizontal"
        ' Sb and Sd are the moduli to the web side and to the flange tips. For B = 2, D = 6: Sb =
        ' (24 + 4)/3 ≈ 9.333 and Sd = 4·14/24 ≈ 2.333. Math.Min below picks Sd, and Fsb picks the
        ' matching formula text with the same comparison.
        Dim Sb As Double = (2 * B.Inches * D.Inches + B.Inches ^ 2) / 3
        Dim Sd As Double = B.Inches ^ 2 * (2 * D.Inches + B.Inches) / (3 * (B.Inches + D.Inches))
        Dim Fsb As String = If(Sb < Sd,
                               $"{Html.Superscript($"(2•{B}•{D}+{B}", "2")}/3",
                               $"{Html.Superscript($"(({B}", "2")})•(2•{D}+{B})/(3•({B}+{D}))")

        HorizontalCentroid.Inches.Value = B.Inches ^ 2 / (2 * B.Inches + D.Inches)
        VerticalCentroid.Inches.Value = D.Inches / 2
        ' This With block only groups the locals. Nothing inside uses the leading-dot shorthand,
        ' so the explicit references to HorizontalCentroid inside it are what is actually read.
        With HorizontalCentroid
            ' r1 runs to a flange tip and r2 to the flange–web corner, both from the centroid. For
            ' B = 2, D = 6: r1 = √(9 + 1.6²) = 3.4 and r2 = √(9 + 0.16) ≈ 3.027. The torsion
            ' radius is r1.
            Dim r1 As New Units.Length(Me, Html.Subscript("r", "1"),
                                       $"Radius to Pt 1: [({D}/2)^2+({B}-{HorizontalCentroid})^2]^0.5",
                                       Nothing, PublicConst.Sign.Signed, "C") _
                With {.SetDefaultValue = Units.Length.From.Inches(((D.Inches / 2) ^ 2 + (B.Inches - HorizontalCentroid.Inches) ^ 2) ^ 0.5)}
            ' The tip lies on the far side of the centroid from the web, so its angle is π minus
            ' the acute atan value. For B = 2, D = 6 that is π − atan(3/1.6) ≈ 2.061 rad, about
            ' 118.1°.
            Dim a1 As New Units.Angular(Me, Html.Subscript("α", "1"),
                                        $"π-Atan[({D}/2)/({B}-{HorizontalCentroid})]",
                                        Nothing, PublicConst.Sign.Signed, "C") _
                With {.SetDefaultValue = Units.Angular.From.Radians(Math.PI - Math.Atan((D.Inches / 2) / (B.Inches - HorizontalCentroid)))}
            Dim r2 As New Units.Length(Me, Html.Subscript("r", "2"),
                                       $"Radius to Pt 2: [({D}/2)^2+{HorizontalCentroid}^2]^0.5",
                                       Nothing, PublicConst.Sign.Signed, "C") _
                With {.SetDefaultValue = Units.Length.From.Inches(((D.Inches / 2) ^ 2 + HorizontalCentroid ^ 2) ^ 0.5)}
            Dim a2 As New Units.Angular(Me, Html.Subscript("α", "2"),
                                        $"Atan[({D}/2/{HorizontalCentroid}]",
                                        Nothing, PublicConst.Sign.Signed, "C") _
                With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan((D.Inches / 2) / HorizontalCentroid))}
            ' Collects the centroid and both radius/angle pairs so they are printed ahead of
            ' TorsionRadius through its OutputPre. This shows how the maximum was chosen.
            Dim TorsionLines As New ClsOutput_Collection
            TorsionLines.Add({HorizontalCentroid, r1, a1, r2, a2})
            TorsionRadius.Inches.Value = Math.Max(CDbl(r1), CDbl(r2))
            TorsionRadius.Description = $"Torsion Rad: Max({r1},{r2})"
            TorsionRadius.OutputPre = TorsionLines
            ' Replaces the angle object made in the constructor with whichever candidate produced
            ' the larger radius. On a tie a1 is used. The parameter symbol is then reset, because
            ' the candidate carries its own α₁ or α₂.
            TorsionRadiusAngle = If(TorsionRadius.Inches = r1.Inches, a1, a2)
            TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        End With
        Me.LengthMod = GetLengthMod(2 * B.Inches + D.Inches, $"2•{B}+{D}")
        Me.LineModStrong = GetLineModStrong(B.Inches * D.Inches + D.Inches ^ 2 / 6,
                                            $"{Html.Superscript($"{B}•{D}+{D}", "2")}/6")
        Me.LineModWeak = GetLineModWeak(Math.Min(Sb, Sd), Fsb)
        ' The polar term (2B + D)³/12 − B²(B + D)²/(2B + D) is written out twice, here divided by
        ' TorsionRadius and below without. For B = 2, D = 6: 1000/12 − 4·64/10 ≈ 57.73, and
        ' dividing by 3.4 gives about 16.98.
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            ((2 * B.Inches + D.Inches) ^ 3 / 12 - B.Inches ^ 2 * (B.Inches + D.Inches) ^
             2 / (2 * B.Inches + D.Inches)) / TorsionRadius.Inches,
                $"{Html.Superscript($"[((2•{B}+{D})", "3")}{Html.Superscript($")/12-({B}+{D})", "2")}{Html.Superscript($"•({B}", "2")})/({B}+2•{D})]/{TorsionRadius}")

        Me.LineModPolar = GetLineModPolar(
            (2 * B.Inches + D.Inches) ^ 3 / 12 - B.Inches ^ 2 * (B.Inches + D.Inches) ^ 2 / (2 * B.Inches + D.Inches),
                $"{Html.Superscript($"[((2•{B}+{D})", "3")}{Html.Superscript($")/12-({B}+{D})", "2")}{Html.Superscript($"•({B}", "2")})/({B}+2•{D})]")

        ' The dimensions are appended only after the torsion collection is built, so in Output
        ' they follow its lines. They come in D, B order.
        Me.InputParameters.AddRange({D, B})
    End Sub
    ''' <summary>
    ''' Channel with a horizontal flange B and two legs D hanging down, welded on three sides. The
    ''' horizontal centroid is 0, which puts the origin on the symmetry line. The vertical centroid
    ''' is D²/(B + 2D) from the flange line. For B = 4, D = 2 that is 4/8 = 0.5.
    ''' </summary>
    Private Sub N()
        LineModulusType = "Channel Flanges Down"
        Me.InputParameters.AddRange({D, B})

        ' Strong-axis fibre moduli on the two sides. For B = 4, D = 2: Sb = (16 + 4)/3 ≈ 6.667 and
        ' Sd = 4·10/18 ≈ 2.222. Math.Min later picks Sd for LineModStrong.
        Dim Sb As Double = (2 * B.Inches * D.Inches + D.Inches ^ 2) / 3
        Dim Sd As Double = D.Inches ^ 2 * (2 * B.Inches + D.Inches) / (3 * (B.Inches + D.Inches))

        HorizontalCentroid.Inches.Value = 0
        VerticalCentroid.Inches.Value = D.Inches ^ 2 / (B.Inches + 2 * D.Inches)
        ' Inside this block the leading-dot assignment renames the vertical centroid's symbol. The
        ' later formula strings that embed VerticalCentroid then display it under that symbol.
        With VerticalCentroid
            .Parameter = Html.Subscript("d", "c")
            ' r1 runs to a leg tip at (B/2, D − dc) and r2 to a flange corner at (B/2, dc). For B
            ' = 4, D = 2, dc = 0.5: r1 = √(4 + 2.25) = 2.5 and r2 = √(4 + 0.25) ≈ 2.062. The
            ' torsion radius is r1.
            Dim r1 As New Units.Length(Me, Html.Subscript("r", "1"),
                                       $"Pt 1 Radius: [{$"({B}/2)".ToPower(2)}+{$"({D}-{VerticalCentroid})".ToPower(2)}]{Html.Superscript("", "0.5")}",
                                       Nothing, PublicConst.Sign.Signed, "N") _
                With {.SetDefaultValue = Units.Length.From.Inches(((B.Inches / 2) ^ 2 + (D.Inches - VerticalCentroid.Inches) ^ 2) ^ 0.5)}
            Dim a1 As New Units.Angular(Me, Html.Subscript("α", "1"),
                                        $"Pt 1 Angle: Atan[({D}-{VerticalCentroid})/({B}/2)]",
                                        Nothing, PublicConst.Sign.Signed, "N") _
                With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan((D.Inches - VerticalCentroid.Inches) / (B.Inches / 2)))}
            Dim r2 As New Units.Length(Me, Html.Subscript("r", "2"),
                                       $"Pt 2 Radius: [{$"({B}/2)".ToPower(2)}+{$"{VerticalCentroid}".ToPower(2)}]{Html.Superscript("", "0.5")}",
                                       Nothing, PublicConst.Sign.Signed, "N") _
                With {.SetDefaultValue = Units.Length.From.Inches(((B.Inches / 2) ^ 2 + VerticalCentroid.Inches ^ 2) ^ 0.5)}
            Dim a2 As New Units.Angular(Me, Html.Subscript("α", "2"),
                                        $"Pt 2 Angle: Atan[({B}/2/{VerticalCentroid}]",
                                        Nothing, PublicConst.Sign.Signed, "N") _
                With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan(B.Inches / 2 / VerticalCentroid))}
            Dim TorsionLines As New ClsOutput_Collection
            TorsionLines.Add({VerticalCentroid, r1, r2})
            ' Unlike C, the centroid and both radii also go into InputParameters. Output therefore
            ' lists them in the entry table as well as in the torsion pre-lines.
            Me.InputParameters.AddRange({VerticalCentroid, r1, r2})
            TorsionRadius.Inches.Value = Math.Max(r1.Inches, r2.Inches)
            TorsionRadius.Description = $"Torsion Rad: Max({r1}, {r2})"
            TorsionRadius.OutputPre = TorsionLines
            TorsionRadiusAngle = If(TorsionRadius.Inches = r1.Inches, a1, a2)
            TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        End With
        Me.LengthMod = GetLengthMod(2 * D.Inches + B.Inches, $"2•{D}+{B}")
        Me.LineModStrong = GetLineModStrong(Math.Min(Sb, Sd), If(Sb < Sd,
                                                               $"{Html.Superscript($"(2•{B}•{D}+{D}", "2")})/3",
                                                               $"{Html.Superscript($"{D}", "2")}•(2•{B}+{D})/(3•{B}+{D})"))
        Me.LineModWeak = GetLineModWeak(D.Inches * B.Inches + B.Inches ^ 2 / 6,
                                            $"{Html.Superscript($"{D}•{B}+{B}", "2")}/6")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            ((2 * D.Inches + B.Inches) ^ 3 / 12 - D.Inches ^ 2 * (B.Inches + D.Inches) ^
             2 / (B.Inches + 2 * D.Inches)) / TorsionRadius.Inches,
                $"{Html.Superscript($"[({B}+2•{D})", "3")}{Html.Superscript($"/12-{D}", "2")}{Html.Superscript($"•({B}+{D})", "2")}/({B}+2•{D})]/{TorsionRadius}")

        Me.LineModPolar = GetLineModPolar(
            (2 * D.Inches + B.Inches) ^ 3 / 12 - D.Inches ^ 2 * (B.Inches + D.Inches) ^ 2 / (B.Inches + 2 * D.Inches),
                $"{Html.Superscript($"[({B}+2•{D})", "3")}{Html.Superscript($"/12-{D}", "2")}{Html.Superscript($"•({B}+{D})", "2")}/({B}+2•{D})]")
    End Sub
    ''' <summary>
    ''' Flanges-up is the same shape flipped vertically, so it reuses all of N's moduli, radii and
    ''' lengths. Only the type name changes, and the vertical centroid is measured from the other
    ''' edge. For B = 4, D = 2 the centroid moves from 0.5 to 2 − 0.5 = 1.5. N must run first
    ''' because this line reads the centroid N set.
    ''' </summary>
    Private Sub U()
        N()
        LineModulusType = "Channel Flanges Up"
        VerticalCentroid.Inches.Value = D.Inches - VerticalCentroid.Inches
    End Sub
    ''' <summary>
    ''' Rectangle welded all round, with the centroid at the centre. For B = 4, D = 6: radius √13 ≈
    ''' 3.606, length 20, strong 24 + 36/3 = 36, weak 24 + 16/3 ≈ 29.33, polar 1000/6 ≈ 166.7, and
    ''' polar over radius ≈ 46.22.
    ''' </summary>
    Private Sub Rectangle()
        LineModulusType = "Rectangle"
        Me.InputParameters.AddRange({D, B})
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = ((B.Inches / 2) ^ 2 + (D.Inches / 2) ^ 2) ^ 0.5
        TorsionRadius.Description = $"{Html.Superscript($"Torsion Rad:[({B}/2)", "2")}{Html.Superscript($"+({D}/2)", "2")}{Html.Superscript($"]", "0.5")}"
        TorsionRadiusAngle.Radians.Value = Math.Atan(D.Inches / B.Inches)
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({D}/{B})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(2 * (B.Inches + D.Inches), $"2•({B}+{D})")
        Me.LineModStrong = GetLineModStrong(B.Inches * D.Inches + D.Inches ^ 2 / 3,
                                            $"{Html.Superscript($"{B}•{D}+{D}", "2")}/3")
        Me.LineModWeak = GetLineModWeak(B.Inches * D.Inches + B.Inches ^ 2 / 3,
                                            $"{Html.Superscript($"{B}•{D}+{B}", "2")}/3")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad((B.Inches + D.Inches) ^ 3 / (6 * TorsionRadius.Inches),
                                                                $"{Html.Superscript($"({B}+{D})", "3")}/(6•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar((B.Inches + D.Inches) ^ 3 / 6,
                                          $"{Html.Superscript($"({B}+{D})", "3")}/(6)")
    End Sub


    ''' <summary>
    ''' T shape: a flange B welded on one side plus two web welds of length D, giving a weld length
    ''' of B + 2D. The strong modulus is the smaller side value. For B = 4, D = 6: Sb = 84/3 = 28
    ''' and Sd = 36·14/30 = 16.8, so 16.8 is used. The vertical centroid is 6 − 36/16 = 3.75. Tw
    ''' enters only the weak modulus as D·Tw.
    ''' </summary>
    Private Sub TFlangeSingle()
        LineModulusType = "T Shape Single Flange Weld"
        Me.InputParameters.AddRange({B, D, Tw})
        Dim Sb As Double = (2 * B.Inches * D.Inches + D.Inches ^ 2) / 3
        Dim Sd As Double = D.Inches ^ 2 * (2 * B.Inches + D.Inches) / (3 * (B.Inches + D.Inches))
        Dim Fsb As String = If(Sb < Sd,
                               $"{Html.Subscript($"(2•{B}•{D}+{D}", "2")})/3",
                               $"{Html.Subscript($"(({D}", "2")})•(2•{B}+{D}))/(3•{B}+{D})")
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches - D.Inches ^ 2 / (B.Inches + 2 * D.Inches)
        ' The torsion radius is taken to the corner of the B-by-D box, √((B/2)² + (D/2)²). This
        ' routine does not set a radius description, so it keeps the default from the blank
        ' constructor.
        TorsionRadius.Inches.Value = ((B.Inches / 2) ^ 2 + (D.Inches / 2) ^ 2) ^ 0.5
        TorsionRadiusAngle.Radians.Value = Math.Atan((D.Inches / 2) / (B.Inches / 2))
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({D}/{B})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(B.Inches + D.Inches * 2, $"{B}+2•{D}")
        Me.LineModStrong = GetLineModStrong(
            Math.Min(Sb, Sd), Fsb)
        Me.LineModWeak = GetLineModWeak(B.Inches ^ 2 / 6 + D.Inches * Tw.Inches,
                                        $"{Html.Superscript($"{B}", "2")}/6+{D}•{Tw}")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            (B.Inches + 2 * D.Inches) ^ 3 / (12 * TorsionRadius.Inches) -
            D.Inches ^ 2 * (B.Inches + D.Inches) ^ 2 / ((B.Inches + 2 * D.Inches) * TorsionRadius.Inches),
                                                                $"{Html.Superscript($"(({B}+2•{D})", "3")}{Html.Superscript($")/(12•{TorsionRadius})-({D}", "2")}{Html.Superscript($"•({B}+{D})", "2")})/(({B}+2•{D})•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar((B.Inches + 2 * D.Inches) ^ 3 / 12 -
                                          D.Inches ^ 2 * (B.Inches + D.Inches) ^ 2 /
                                          (B.Inches + 2 * D.Inches),
                                          $"{Html.Superscript($"(({B}+2•{D})", "3")}{Html.Superscript($")/(12)-({D}", "2")}{Html.Superscript($"•({B}+{D})", "2")})/(({B}+2•{D})•)")
    End Sub
    ''' <summary>
    ''' T shape with both flange faces welded, giving a length of 2B + 2D. For B = 4, D = 6: Sb =
    ''' (96 + 36)/3 = 44 and Sd = (576 + 216)/42 ≈ 18.857, so the strong modulus is 18.857. The
    ''' vertical centroid is 6 − 36/20 = 4.2.
    ''' </summary>
    Private Sub TFlangeDouble()
        LineModulusType = "T Shape Double Flange Weld"
        Me.InputParameters.AddRange({B, D, Tw})

        Dim Sb As Double = (4 * B.Inches * D.Inches + D.Inches ^ 2) / 3
        Dim Sd As Double = (4 * B.Inches * D.Inches ^ 2 + D.Inches ^ 3) / (6 * B.Inches + 3 * D.Inches)
        Dim Fsb As String = If(Sb < Sd,
                               $"{Html.Superscript($"4•{B}•{D}+{D}", "2")}/3",
                               $"{Html.Superscript($"(4•{B}•({D}", "2")}{Html.Superscript($")+{D}", "3")})/(6•{B}+3•{D})")
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches - D.Inches ^ 2 / (2 * (B.Inches + D.Inches))
        TorsionRadius.Inches.Value = ((B.Inches / 2) ^ 2 + (D.Inches / 2) ^ 2) ^ 0.5
        TorsionRadiusAngle.Radians.Value = Math.Atan((D.Inches / 2) / (B.Inches / 2))
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({D}/{B})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(2 * B.Inches + D.Inches * 2, $"2•{B}+2•{D}")
        Me.LineModStrong = GetLineModStrong(Math.Min(Sb, Sd), Fsb)
        Me.LineModWeak = GetLineModWeak(B.Inches ^ 2 / 3 + D.Inches * Tw.Inches,
                                        $"{Html.Superscript($"{B}", "2")}/3+{D}•{Tw}")
        ' The polar value adds a web part D³(4B + D)/(6(B + D)) and a flange part B³/6. Both parts
        ' are divided by TorsionRadius, which this routine sets a few lines above.
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            D.Inches ^ 3 * (4 * B.Inches + D.Inches) / (6 * (B.Inches + D.Inches) * TorsionRadius.Inches) +
            B.Inches ^ 3 / (6 * TorsionRadius.Inches),
                                                                $"{Html.Superscript($"(({D}", "3")}{Html.Superscript($")•(4•{B}+{D})/(6•({B}+{D})•{TorsionRadius}) + {B}", "3")})/(6•{TorsionRadius})")

        Me.LineModPolar = GetLineModPolar(
            D.Inches ^ 3 * (4 * B.Inches + D.Inches) / (6 * (B.Inches + D.Inches)) + B.Inches ^ 3 / 6,
                                          $"{Html.Superscript($"(({D}", "3")}{Html.Superscript($")•(4•{B}+{D})/(6•({B}+{D})) + {B}", "3")})/(6)")
    End Sub
    Private Sub I_FlangeSingle()
        LineModulusType = "I Shape Single Flange Welds"
        Me.InputParameters.AddRange({D, B, Tw})
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = ((D.Inches / 2) ^ 2 + (B.Inches / 2) ^ 2) ^ 0.5
        TorsionRadius.Description =
            $"{Html.Superscript($"Torsion Rad:[({D}/2)", "2")}{Html.Superscript($"+({B}/2)", "2")}{Html.Superscript($"]", "0.5")}"
        TorsionRadiusAngle.Radians.Value = Math.Atan((B.Inches / 2) / D.Inches)
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({B}/{D})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(2 * B.Inches + D.Inches * 2, $"2•{B}+2•{D}")
        Me.LineModStrong = GetLineModStrong(B.Inches * D.Inches + D.Inches ^ 2 / 3,
                                            $"{Html.Superscript($"{B}•{D}+{D}", "2")}/3")
        Me.LineModWeak = GetLineModWeak(B.Inches ^ 2 / 3 + D.Inches * Tw.Inches,
                                        $"{Html.Superscript($"{B}", "2")}/3+{D}•{Tw}")

        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            (B.Inches ^ 3 + 3 * B.Inches * D.Inches ^ 2 + D.Inches ^ 3) / (6 * TorsionRadius.Inches),
                                                                $"{Html.Superscript($"(({B}", "3")}{Html.Superscript($")+3•{B}•{D}", "2")}{Html.Superscript($"{D}", "3")})/(6•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar(
            (B.Inches ^ 3 + 3 * B.Inches * D.Inches ^ 2 + D.Inches ^ 3) / 6,
                                          $"{Html.Superscript($"(({B}", "3")}{Html.Superscript($")+3•{B}•{D}", "2")}{Html.Superscript($"{D}", "3")})/(6)")
    End Sub
    Private Sub I_FlangeDouble()
        LineModulusType = "I Shape Double Flange Welds"
        Dim Di As New Units.Length(Me, Html.Subscript("D", "i"),
                                   $"Inside Depth: {D}-2•{Tf}", Nothing, PublicConst.Sign.Signed, "I_FlangeDouble") With {.SetDefaultValue = Units.Length.From.Inches(D.Inches - 2 * Tf.Inches)}
        Dim Bi As New Units.Length(Me, Html.Subscript("B", "i"),
                                   $"Inside Width: {B}-{Tw}", Nothing, PublicConst.Sign.Signed, "I_FlangeDouble") With {.SetDefaultValue = Units.Length.From.Inches(B.Inches - Tw.Inches)}
        ' Di and Bi are local objects but go into InputParameters, so Output lists them among the
        ' inputs even though the caller never supplied them.
        Me.InputParameters.AddRange({D, Di, B, Bi, Tw, Tf})
        HorizontalCentroid.Inches.Value = B.Inches / 2
        VerticalCentroid.Inches.Value = D.Inches / 2
        TorsionRadius.Inches.Value = ((B.Inches / 2) ^ 2 + (D.Inches / 2) ^ 2) ^ 0.5
        TorsionRadius.Description =
            $"{Html.Superscript($"Torsion Rad: [({B}/2)", "2")}{Html.Superscript($"+({D}/2)", "2")}{Html.Superscript($"]", "0.5")}"
        TorsionRadiusAngle.Radians.Value = Math.Atan((B.Inches / 2) / D.Inches)
        TorsionRadiusAngle.Description = $"{TorsionRadius} Angle: Atan({B}/{D})"
        TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
        Me.LengthMod = GetLengthMod(2 * (B.Inches + Bi.Inches + Di.Inches),
                                    $"2•({B}+{Bi}+{Di})")
        Me.LineModStrong = GetLineModStrong(Di.Inches ^ 2 / 3 + B.Inches * D.Inches + Bi.Inches * Di.Inches,
                                            $"{Di.Superscript("2")}/3+{B}•{D}+{Bi}•{Di}")
        Me.LineModWeak = GetLineModWeak(Di.Inches * Tw.Inches + 2 * B.Inches ^ 2 / 3 - Tw.Inches ^ 2 / 3,
                                        $"{Di}•{Tw}+2•{B.Superscript("2")}/3-{Tw.Superscript("2")}/3")
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            (2 * B.Inches ^ 3 + 3 * B.Inches * D.Inches ^ 2 + 2 * Bi.Inches ^ 3 + 3 * Bi.Inches * Di.Inches ^ 2 +
             3 * Di.Inches * Tw.Inches ^ 2) / (6 * TorsionRadius.Inches),
                                                                $"(2•{B.Superscript("3")}+3•{B}•{D.Superscript("2")}+2•{Bi.Superscript("3")}+3•{Bi}•{Di.Superscript("2")}+3•{Di}•{Tw.Superscript("2")})/(6•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar(
            (2 * B.Inches ^ 3 + 3 * B.Inches * D.Inches ^ 2 + 2 * Bi.Inches ^ 3 + 3 * Bi.Inches * Di.Inches ^ 2 +
             3 * Di.Inches * Tw.Inches ^ 2) / 6,
                                          $"(2•{B.Superscript("3")}+3•{B}•{D.Superscript("2")}+2•{Bi.Superscript("3")}+3•{Bi}•{Di.Superscript("2")}+3•{Di}•{Tw.Superscript("2")})/(6)")
    End Sub
    ''' <summary>
    ''' Angle made of a horizontal leg B and a vertical leg D meeting at a corner, with total weld
    ''' length B + D. The centroid is at B²/(2(B + D)) horizontally and D²/(2(B + D)) vertically.
    ''' For B = 4, D = 2 that is 16/12 ≈ 1.333 and 4/12 ≈ 0.333.
    ''' </summary>
    Private Sub Angle()
        LineModulusType = "Angle Shape"
        Me.InputParameters.AddRange({B, D})

        ' Sb and Sd give the strong modulus, and Sb2 and Sd2 repeat the same formulas with B and D
        ' swapped for the weak modulus. In each pair the smaller value is kept.
        Dim Sb As Double = (4 * B.Inches * D.Inches + D.Inches ^ 2) / 6
        Dim Sd As Double = D.Inches ^ 2 * (4 * B.Inches + D.Inches) / (6 * (2 * B.Inches + D.Inches))

        Dim Sb2 As Double = (4 * D.Inches * B.Inches + B.Inches ^ 2) / 6
        Dim Sd2 As Double = B.Inches ^ 2 * (4 * D.Inches + B.Inches) / (6 * (2 * D.Inches + B.Inches))

        HorizontalCentroid.Inches.Value = B.Inches ^ 2 / (2 * (B.Inches + D.Inches))
        VerticalCentroid.Inches.Value = D.Inches ^ 2 / (2 * (B.Inches + D.Inches))
        With HorizontalCentroid
            With VerticalCentroid

                ' Three candidate far points: r1 to the end of leg B, r2 to the corner, and r3 to
                ' the end of leg D. For B = 4, D = 2: r1 = √(2.667² + 0.333²) ≈ 2.687, r2 ≈ 1.374
                ' and r3 = √(1.778 + 2.778) ≈ 2.134, so r1 becomes the torsion radius.
                Dim r1 As New Units.Length(Me, Html.Subscript("r", "1"),
                                           $"Radius to Point 1: [({B}-{HorizontalCentroid})^2 + {VerticalCentroid}^2]^0.5",
                                           Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Length.From.Inches(((B.Inches - HorizontalCentroid.Inches) ^ 2 + VerticalCentroid.Inches ^ 2) ^ 0.5)}
                Dim a1 As New Units.Angular(Me, Html.Subscript("α", "1"),
                                            $"Angle to Point 1: Atan[{VerticalCentroid}/{B}-{HorizontalCentroid}]",
                                            Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan(VerticalCentroid.Inches / (B.Inches - HorizontalCentroid.Inches)))}
                Dim r2 As New Units.Length(Me, Html.Subscript("r", "2"),
                                           $"Radius to Point 2: [{HorizontalCentroid}^2+{VerticalCentroid}^2]^0.5",
                                           Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Length.From.Inches(((HorizontalCentroid.Inches ^ 2 + VerticalCentroid.Inches ^ 2) ^ 0.5))}
                Dim a2 As New Units.Angular(Me, Html.Subscript("α", "2"),
                                           $"Angle to Point 2: Atan[{VerticalCentroid}/{HorizontalCentroid}]",
                                           Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan(VerticalCentroid.Inches / HorizontalCentroid.Inches))}
                Dim r3 As New Units.Length(Me, Html.Subscript("r", "3"),
                                           $"Radius to Point 3: [{HorizontalCentroid}^2+({D}-{VerticalCentroid})^2]^0.5",
                                           Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Length.From.Inches((HorizontalCentroid.Inches ^ 2 + (D.Inches - VerticalCentroid.Inches) ^ 2) ^ 0.5)}
                Dim a3 As New Units.Angular(Me, Html.Subscript("α", "3"),
                                           $"Angle to Point 3: Atan[({D}-{VerticalCentroid})/{HorizontalCentroid}]",
                                           Nothing, PublicConst.Sign.Signed, "Angle") _
                    With {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan((D.Inches - VerticalCentroid.Inches) / HorizontalCentroid.Inches))}
                Dim TorsionLines As New ClsOutput_Collection
                TorsionLines.Add({HorizontalCentroid, VerticalCentroid, r1, a1, r2, a2, r3, a3})
                TorsionRadius.Inches.Value = Math.Max(r1.Inches, Math.Max(r2.Inches, r3.Inches))
                TorsionRadius.Description = $"Torsion Rad: Max({r1}, {r2}, {r3})"
                TorsionRadius.OutputPre = TorsionLines
                ' The angle is taken from the candidate whose radius equals the maximum. Ties go
                ' to the earlier point, first r1 and then r2.
                TorsionRadiusAngle = If(
                TorsionRadius.Inches = r1.Inches, a1, If(TorsionRadius.Inches = r2.Inches, a2, a3))
                TorsionRadiusAngle.Parameter = Html.Subscript("α", "rt")
            End With
        End With
        Me.LengthMod = GetLengthMod(B.Inches + D.Inches, $"{B}+{D}")
        Me.LineModStrong = GetLineModStrong(Math.Min(Sb, Sd),
            Html.Superscript($"Min[(4•{B}•{D}+{D}", "2") & Html.Superscript(")/6, ({Dl}", "2") & $"•(4•{B}+{D})/(6•(2•{B}+{D}))]")
        Me.LineModWeak = GetLineModWeak(Math.Min(Sb2, Sd2),
            Html.Superscript($"Min[(4•{D}•{B}+{B}", "2") & Html.Superscript(")/6, ({Bl}", "2") & $"•(4•{D}+{B})/(6•(2•{D}+{B}))]")
        ' The polar term ((B + D)⁴ − 6B²D²)/(12(B + D)) uses TorsionRadius set just above. For B =
        ' 4, D = 2: (1296 − 384)/72 ≈ 12.67, and dividing by 2.687 gives about 4.71.
        Me.LineModPolarWTorsionRad = GetLineModPolarWTorsionRad(
            ((B.Inches + D.Inches) ^ 4 - 6 * B.Inches ^ 2 * D.Inches ^ 2) / (12 * (B.Inches + D.Inches) * TorsionRadius.Inches),
                                                                $"{Html.Superscript($"(({B}+{D})", "4")}{Html.Superscript($"-6•{B}", "2")}{Html.Superscript($"•{D}", "2")})/(12({B}+{D})•{TorsionRadius})")
        Me.LineModPolar = GetLineModPolar(
            ((B.Inches + D.Inches) ^ 4 - 6 * B.Inches ^ 2 * D.Inches ^ 2) / (12 * (B.Inches + D.Inches)),
                                          $"{Html.Superscript($"(({B}+{D})", "4")}{Html.Superscript($"-6•{B}", "2")}{Html.Superscript($"•{D}", "2")})/(12({B}+{D}))")
    End Sub
#End Region 'Geometry

#Region "Output"
    '    Complete Line Modulus Analysis to include the following:
    '.. - Line Modulus Geometry
    '   - All Section & Line Modulus Properties 	
    Public Function Output() As ClsOutput_Collection
        ' Output assembles a report in a fixed order: a bold heading with the type name, then a
        ' two-column table of the inputs followed by length, torsion radius and angle, weld size
        ' and weld area, then the six moduli. It needs a shape to have been built, because Aw, Zx
        ' and Sx read the stored results.
        Dim OutputLines = New ClsOutput_Collection
        OutputLines.AddLine($"Line Modulus Type: {Me.LineModulusType}", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Dim Ents As New Entries
        Ents.AddRange(Me.InputParameters)
        Ents.AddRange({Me.LengthMod, Me.TorsionRadius, Me.TorsionRadiusAngle, Me.Twa, Me.Aw})
        OutputLines.AddEntries2Col(Ents)
        OutputLines.AddBlank()
        ' Zx through Sz each build new unit objects, so this list holds fresh snapshots of the
        ' moduli taken in X, Y, Z order.
        Dim lst = New List(Of Parameter) From {Me.Zx, Me.Sx, Me.Zy, Me.Sy, Me.Zz, Me.Sz}
        ' The null-conditional step measures each description with its sub- and superscripts
        ' stripped. If the longest is at most 33 characters the six moduli fit the two-column
        ' layout. Otherwise they are listed one per line, with a blank between the line moduli and
        ' the section moduli.
        If lst.Max(Function(x) x?.Description.RemoveSubscriptsSuperscripts.Length) <= 33 Then
            OutputLines.AddEntries2Col(lst)
        Else
            ' In this branch Zx through Sz are called again, so the objects added are new
            ' instances rather than the ones measured above. They hold the same values, since
            ' nothing changed in between.
            OutputLines.Add({Zx(), Zy(), Zz(), PublicConst.Blank(), Sx(), Sy(), Sz()})
        End If
        OutputLines.AddBlank()
        Return OutputLines
    End Function
#End Region 'Output

End Class
