' ReSharper disable IntroduceOptionalParameters.Global

Imports devDept.Eyeshot.Entities
Imports System.Reflection


<Serializable()>
Partial Public Class ClsMemb : Inherits FEA_Base

    ''' <summary>
    ''' Free-text type tag; SetPropertiesFromRisElem sets it to "CYLINDER".
    ''' </summary>
    Public Property MembType As String

    ''' <summary>
    ''' Member number used in the drawing label, the member incidence and release strings, and the
    ''' header check in ConsoleWriteline.
    ''' </summary>
    Public Property Num As Integer

    Public Property Description As String = Nothing

    Private _JointStart As ClsJoint
    ''' <summary>
    ''' Each assignment re-runs UpdateLengths, so L, the projections and the direction cosines
    ''' follow the joints without a separate call. Nothing is recomputed until JointEnd is also set.
    ''' </summary>
    Public Property JointStart As ClsJoint
        Get
            Return _JointStart
        End Get
        Set(value As ClsJoint)
            _JointStart = value
            Me.UpdateLengths()
        End Set
    End Property

    Private _JointEnd As ClsJoint
    ''' <summary>
    ''' Setting the end joint after the start joint is the usual point where UpdateLengths first
    ''' gets both joints and fills in the geometry.
    ''' </summary>
    Public Property JointEnd As ClsJoint
        Get
            Return _JointEnd
        End Get
        Set(value As ClsJoint)
            _JointEnd = value
            Me.UpdateLengths()
        End Set
    End Property

    ''' <summary>
    ''' Each section and material quantity is a unit object owned by this member. The last
    ''' constructor argument repeats the property's name. Callers write through a unit view such as
    ''' SquareInches.Value, not by replacing the object.
    ''' </summary>
    Public Property Ax As New Units.Area(Me, Html.Subscript("A", "x"), "Cross Sectional Area", Nothing, PublicConst.Sign.Signed, "Ax")
    Public Property J As New Units.MomOfInertia(Me, "J", "Polar Moment of Inertia", Nothing, PublicConst.Sign.Signed, "J")
    Public Property Iy As New Units.MomOfInertia(Me, Html.Subscript("I", "y"), "Moment of Inertia about the Y Axis", Nothing, PublicConst.Sign.Signed, "Iy")
    Public Property Iz As New Units.MomOfInertia(Me, Html.Subscript("I", "z"), "Moment of Inertia about the Z Axis", Nothing, PublicConst.Sign.Signed, "Iz")
    Public Property R As New Units.Length(Me, "R", "Radius of Gyration", Nothing, PublicConst.Sign.Signed, "R")
    Public Property S As New Units.Volume(Me, "S", "Elastic Section Modulus", Nothing, PublicConst.Sign.Signed, "S")
    Public Property Z As New Units.Volume(Me, "Z", "Plastic Section Modulus", Nothing, PublicConst.Sign.Signed, "Z")
    Public Property E As New Units.Stress(Me, "E", "Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, "E")
    Public Property G As New Units.Stress(Me, "G", "Shear Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, "G")
    Public Property Fy As New Units.Stress(Me, Html.Subscript("F", "y"), "Yield Stress", Nothing, PublicConst.Sign.Signed, "Fy")
    Public Property Dens As New Units.Density(Me, "ρ", "Density", Nothing, PublicConst.Sign.Signed, "Dens")
    ''' <summary>
    ''' The default is given per degree Fahrenheit. SetPropertiesFromRisElem replaces it with the
    ''' hot or cold value of the riser element.
    ''' </summary>
    Public Property Alpha As New Units.ThermalExpansion(Me, "α", "Coefficient of Thermal Expansion", Nothing, PublicConst.Sign.Signed, "Alpha") With {
        .SetDefaultValue = Units.ThermalExpansion.From.Fahrenheit(0.0000067)
    }

    ''' <summary>
    ''' Member mass in pounds. Clone copies it, but none of the property-setting routines here
    ''' change it.
    ''' </summary>
    Public Property Mass As New Units.Weight(Me, "M", "Member Mass", Nothing, PublicConst.Sign.Signed, "Mass")

    'Cylinder Properties
    Public Property Cyl_OD As New Units.Length(Me, "OD", "Cylinder Outer Diameter", Nothing, PublicConst.Sign.Signed, "Cyl_OD")
    ''' <summary>
    ''' Note the mixed units on the cylinder: outer diameter is set in feet, thickness in inches.
    ''' </summary>
    Public Property Cyl_Thk As New Units.Length(Me, "Thk", "Cylinder Thickness", Nothing, PublicConst.Sign.Signed, "Cyl_Thk")

    Private _AEOLOverride As Units.UniformForce = Nothing  'This allows the setting of AxParamMemb.Value to be overridden by One
    ''' <summary>
    ''' When this is left as Nothing, AEOL is computed from Ax, E and L. When it is set, its
    ''' pound-per-foot value becomes AEOL's base value.
    ''' </summary>
    Public Property AEOLOverride As Units.UniformForce
        Get
            Return _AEOLOverride
        End Get
        Set(value As Units.UniformForce)
            _AEOLOverride = value
        End Set
    End Property
    ''' <summary>
    ''' The base value is Ax in square inches times E in psi divided by L in feet. For example, 10
    ''' in², 29,000,000 psi and 10 ft give 29,000,000. Local_Stiff_Matrix reads this through
    ''' PoundPerInch.
    ''' </summary>
    Private _AEOL As New Units.UniformForce(Me, $"{Ax}•{E}/{L}", $"Axial Stiffness: {Ax}•{E}/{L}", Nothing, PublicConst.Sign.Signed, "AEOL") With {
        .BaseOverrideGet = Function(x As ClsMemb) If(x.AEOLOverride Is Nothing, x.Ax.SquareInches * x.E.PSI / x.L.Feet, x.AEOLOverride.PoundPerFoot.Value)
    }
    Public ReadOnly Property AEOL As Units.UniformForce
        Get
            Return Me._AEOL
        End Get
    End Property


    ''' <summary>
    ''' When set, this moment replaces the computed torsional stiffness returned by GIOL.
    ''' </summary>
    Private _GIOLOverride As Units.Moment  'This allows the setting of JParamMemb.Value to be overridden by One. This is used for counterweights.
    Public Property GIOLOverride As Units.Moment
        Get
            Return _GIOLOverride
        End Get
        Set(value As Units.Moment)
            _GIOLOverride = value
        End Set
    End Property
    ''' <summary>
    ''' The base value is G (psi) × J (in⁴) / L (in) / 12. For example, G = 12,000,000, J = 2 and L
    ''' = 120 give 16,667. Local_Stiff_Matrix reads it through PoundInch for the torsion terms at
    ''' indices 3 and 9.
    ''' </summary>
    Private _GIOL As New Units.Moment(Me, $"{G}•{J}/{L}", $"Torsional Stiffness: {G}•{J}/{L}", Nothing, PublicConst.Sign.Signed, "GIOL") With {
        .BaseOverrideGet = Function(x As ClsMemb) If(x.GIOLOverride Is Nothing, x.G.PSI * x.J.InchesToFourth / x.L.Inches / 12, x.GIOLOverride)
    }
    Public ReadOnly Property GIOL As Units.Moment
        Get
            Return Me._GIOL
        End Get
    End Property

    ''' <summary>
    ''' Release flags per end for shear (Fy, Fz) and moment (My, Mz). They feed HasShearRelease,
    ''' HasMomentRelease and the StaadPro release strings. Local_Stiff_Matrix does not read them.
    ''' </summary>
    Public Property FyRelStart As Boolean
    Public Property FyRelEnd As Boolean
    Public Property FzRelStart As Boolean
    Public Property FzRelEnd As Boolean
    Public Property MyRelStart As Boolean
    Public Property MyRelEnd As Boolean
    Public Property MzRelStart As Boolean
    Public Property MzRelEnd As Boolean

    ''' <summary>
    ''' True when any of the four shear flags at either end is set.
    ''' </summary>
    Public Function HasShearRelease() As Boolean
        Return FyRelStart Or FyRelEnd Or FzRelStart Or FzRelEnd
    End Function
    Public Function HasMomentRelease() As Boolean
        Return MyRelStart Or MyRelEnd Or MzRelStart Or MzRelEnd
    End Function

    ''' <summary>
    ''' Builds the 12×12 local stiffness matrix of a space-frame element. Indices 0–5 belong to the
    ''' start joint and 6–11 to the end joint. Within each joint, axial comes at 0/6, the two
    ''' transverse and bending groups follow, and torsion is at 3/9. Entries not assigned below stay
    ''' zero.
    ''' </summary>
    Public Function Local_Stiff_Matrix() As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim Matrix As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(12, 12)

        ' Axial stiffness in lb/in. If AEOLOverride is set, the override is used instead of
        ' Ax·E/L.
        Dim AEOL_lbperin = Me.AEOL.PoundPerInch.Value
        ' The bending terms use the beam coefficients 12EI/L³, 6EI/L², 4EI/L and 2EI/L with L in
        ' inches. The terms named EIy use Iz, and those named EIx use Iy.
        Dim EIy_OverL_C = 12 * E.PSI * Iz.InchesToFourth / L.Inches ^ 3
        Dim EIx_OverL_C = 12 * E.PSI * Iy.InchesToFourth / L.Inches ^ 3
        Dim EIy_OverL_B = 6 * E.PSI * Iz.InchesToFourth / L.Inches ^ 2
        Dim EIx_OverL_B = 6 * E.PSI * Iy.InchesToFourth / L.Inches ^ 2
        Dim EIy_OverL_A = 4 * E.PSI * Iz.InchesToFourth / L.Inches
        Dim EIx_OverL_A = 4 * E.PSI * Iy.InchesToFourth / L.Inches
        Dim EIy_OverL_F = 2 * E.PSI * Iz.InchesToFourth / L.Inches
        Dim EIx_OverL_F = 2 * E.PSI * Iy.InchesToFourth / L.Inches
        Dim GIOL_lbinperin = Me.GIOL.PoundInch.Value

        ' A non-finite input is only logged, with a debugger break for the master user. The matrix
        ' is still built and returned, so a NaN propagates into the assembly.
        If AEOL_lbperin.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - AEOL_lbperin is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If E.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - E is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If Iz.Value.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - Iz is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If Iy.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - IY is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If L.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - L is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If GIOL.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - GIOL is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()

        '  First Row
        Matrix(0, 0) = AEOL_lbperin
        ' Rows 1, 5, 7 and 11 couple the Iz bending terms, and rows 2, 4, 8 and 10 couple the Iy
        ' terms. The sign pattern keeps the matrix symmetric; for example Matrix(1,5) equals
        ' Matrix(5,1).
        Matrix(0, 6) = -AEOL_lbperin

        '  Second Row
        Matrix(1, 1) = EIy_OverL_C
        Matrix(1, 5) = EIy_OverL_B
        Matrix(1, 7) = -EIy_OverL_C
        Matrix(1, 11) = EIy_OverL_B

        '  Third Row
        Matrix(2, 2) = EIx_OverL_C
        Matrix(2, 4) = -EIx_OverL_B
        Matrix(2, 8) = -EIx_OverL_C
        Matrix(2, 10) = -EIx_OverL_B

        '  Fourth Row
        Matrix(3, 3) = GIOL_lbinperin
        Matrix(3, 9) = -GIOL_lbinperin

        '  Fifth Row
        Matrix(4, 2) = -EIx_OverL_B
        Matrix(4, 4) = EIx_OverL_A
        Matrix(4, 8) = EIx_OverL_B
        Matrix(4, 10) = EIx_OverL_F

        '  Sixth Row
        Matrix(5, 1) = EIy_OverL_B
        Matrix(5, 5) = EIy_OverL_A
        Matrix(5, 7) = -EIy_OverL_B
        Matrix(5, 11) = EIy_OverL_F

        '  Seventh Row
        Matrix(6, 0) = -AEOL_lbperin
        Matrix(6, 6) = AEOL_lbperin

        '  Eighth Row
        Matrix(7, 1) = -EIy_OverL_C
        Matrix(7, 5) = -EIy_OverL_B
        Matrix(7, 7) = EIy_OverL_C
        Matrix(7, 11) = -EIy_OverL_B

        '  Ninth Row
        Matrix(8, 2) = -EIx_OverL_C
        Matrix(8, 4) = EIx_OverL_B
        Matrix(8, 8) = EIx_OverL_C
        Matrix(8, 10) = EIx_OverL_B

        '  Tenth Row
        Matrix(9, 3) = -GIOL_lbinperin
        Matrix(9, 9) = GIOL_lbinperin

        '  Eleventh Row
        Matrix(10, 2) = -EIx_OverL_B
        Matrix(10, 4) = EIx_OverL_F
        Matrix(10, 8) = EIx_OverL_B
        Matrix(10, 10) = EIx_OverL_A

        '  Twelfth Row
        Matrix(11, 1) = EIy_OverL_B
        Matrix(11, 5) = EIy_OverL_F
        Matrix(11, 7) = -EIy_OverL_B
        Matrix(11, 11) = EIy_OverL_A

        Return Matrix
    End Function

    ''' <summary>
    ''' Builds a 12×12 consistent mass matrix, with every entry scaled by MConst. The transverse and
    ''' rotational entries add Iy, Iz and J over Ax terms for rotary and torsional inertia. Each
    ''' lower-triangle entry is computed first and then copied to its mirror position.
    ''' </summary>
    Public Function Local_Mass_Matrix(ByVal MConst As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim Matrix As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(12, 12)

        ' A mass constant within 0.0001 of zero returns the all-zero matrix at once, before any
        ' finiteness checks.
        If MConst.IsZero(0.0001) Then Return Matrix

        ' As in Local_Stiff_Matrix, non-finite values are only logged and the calculation
        ' continues.
        If MConst.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - MConst is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If Ax.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - Ax is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If Iz.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - Iz is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If Iy.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - IY is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If L.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - L is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
        If J.IsNotFinite Then ValretroLog.ValretroLogAppend("Error ClsMemb.Local_Stiff_Matrix - J is not Finite", False) : If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()

        '  First Row
        Matrix(0, 0) = 1 / 3 * MConst

        '  Second Row
        Matrix(1, 1) = (13 / 35 + 6 * Iz.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        '  Third Row
        Matrix(2, 2) = (13 / 35 + 6 * Iy.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        '  Fourth Row
        Matrix(3, 3) = J.InchesToFourth / (3 * Ax.SquareInches) * MConst
        '  Fifth Row
        Matrix(4, 2) = (-11 * L.Inches / 210 - Iy.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        ' Matrix(2,4) is copied from Matrix(4,2) only after that entry has been assigned. Each
        ' later mirror copy likewise has to stay below the line that computes its source.
        Matrix(4, 4) = (L.Inches ^ 2 / 105 + 2 * Iy.InchesToFourth / (15 * Ax.SquareInches)) * MConst
        '  Sixth Row
        Matrix(2, 4) = Matrix(4, 2)

        ' With MConst = 1, L = 10 in and Iz = 0, this entry is 110/210 ≈ 0.524 and Matrix(5,5) is
        ' 100/105 ≈ 0.952.
        Matrix(5, 1) = (11 * L.Inches / 210 + Iz.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(5, 5) = (L.Inches ^ 2 / 105 + 2 * Iz.InchesToFourth / (15 * Ax.SquareInches)) * MConst
        '  Seventh Row
        Matrix(1, 5) = Matrix(5, 1)

        ' The axial entries use one third of MConst on the diagonal and one sixth off it.
        Matrix(6, 0) = 1 / 6 * MConst
        Matrix(6, 6) = 1 / 3 * MConst
        '      Eighth Row
        Matrix(0, 6) = Matrix(6, 0)

        ' The cross-joint translation entry: 9/70 minus the rotary-inertia correction.
        Matrix(7, 1) = (9 / 70 - 6 * Iz.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        Matrix(7, 5) = (13 * L.Inches / 420 - Iz.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(7, 7) = (13 / 35 + 6 * Iz.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        '   Ninth Row
        Matrix(5, 7) = Matrix(7, 5)
        Matrix(1, 7) = Matrix(7, 1)


        Matrix(8, 2) = (9 / 70 - 6 * Iy.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        Matrix(8, 4) = (-13 * L.Inches / 420 + Iy.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(8, 8) = (13 / 35 + 6 * Iy.InchesToFourth / (5 * Ax.SquareInches * L.Inches ^ 2)) * MConst
        '  Tenth Row
        Matrix(4, 8) = Matrix(8, 4)
        Matrix(2, 8) = Matrix(8, 2)

        Matrix(9, 3) = J.InchesToFourth / (6 * Ax.SquareInches) * MConst
        Matrix(9, 9) = J.InchesToFourth / (3 * Ax.SquareInches) * MConst
        '       Eleventh Row
        Matrix(3, 9) = Matrix(9, 3)

        Matrix(10, 2) = (13 * L.Inches / 420 - Iy.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(10, 4) = (-L.Inches ^ 2 / 140 - Iy.InchesToFourth / (30 * Ax.SquareInches)) * MConst
        Matrix(10, 8) = (11 * L.Inches / 210 + Iy.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(10, 10) = (L.Inches ^ 2 / 105 + 2 * Iy.InchesToFourth / (15 * Ax.SquareInches)) * MConst
        '      Twelfth Row
        Matrix(8, 10) = Matrix(10, 8)
        Matrix(4, 10) = Matrix(10, 4)
        Matrix(2, 10) = Matrix(10, 2)


        Matrix(11, 1) = (-13 * L.Inches / 420 + Iz.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(11, 5) = (-L.Inches ^ 2 / 140 - Iz.InchesToFourth / (30 * Ax.SquareInches)) * MConst
        Matrix(11, 7) = (-11 * L.Inches / 210 - Iz.InchesToFourth / (10 * Ax.SquareInches * L.Inches)) * MConst
        Matrix(11, 11) = (L.Inches ^ 2 / 105 + 2 * Iz.InchesToFourth / (15 * Ax.SquareInches)) * MConst

        Matrix(7, 11) = Matrix(11, 7)
        Matrix(5, 11) = Matrix(11, 5)
        Matrix(1, 11) = Matrix(11, 1)

        Return Matrix
    End Function

    ''' <summary>
    ''' Recomputes the projected lengths, the total length L and the direction cosines from the two
    ''' joints' inch coordinates. For example, a start at (0,0,0) and an end at (36,48,0) give Xl =
    ''' 36, Yl = 48, XZl = 36, L = 60, Cx = 0.6, Cy = 0.8, Cz = 0 and Cxz = 0.6. Coincident joints
    ''' make L zero, and the cosines become NaN.
    ''' </summary>
    Public Sub UpdateLengths()
        If JointStart IsNot Nothing AndAlso JointEnd IsNot Nothing Then
            Xl.Inches.Value = JointEnd.X.Inches - JointStart.X.Inches
            Yl.Inches.Value = JointEnd.Y.Inches - JointStart.Y.Inches
            Zl.Inches.Value = JointEnd.Z.Inches - JointStart.Z.Inches
            ' The length projected onto the horizontal XZ plane. Cxz comes from it and decides
            ' whether the member is treated as vertical.
            XZl.Inches.Value = (Xl.Inches ^ 2 + Zl.Inches ^ 2) ^ 0.5
            L.Inches.Value = (Xl.Inches ^ 2 + Yl.Inches ^ 2 + Zl.Inches ^ 2) ^ 0.5
            Cx = Xl.Inches / L.Inches
            Cy = Yl.Inches / L.Inches
            Cz = Zl.Inches / L.Inches
            Cxz = XZl.Inches / L.Inches

        End If
    End Sub

    ''' <summary>
    ''' The projected and total lengths are fixed unit objects, written only by UpdateLengths
    ''' through their Inches view.
    ''' </summary>
    Private ReadOnly _Xl As New Units.Length(Me, Html.Subscript("X", "l"), "Member Length Projected on X Axis", Nothing, PublicConst.Sign.Signed, "Xl")
    Public ReadOnly Property Xl As Units.Length
        Get
            Return _Xl
        End Get
    End Property
    Private ReadOnly _Yl As New Units.Length(Me, Html.Subscript("Y", "l"), "Member Length Projected on Y Axis", Nothing, PublicConst.Sign.Signed, "Yl")
    Public ReadOnly Property Yl As Units.Length
        Get
            Return _Yl
        End Get
    End Property
    Private ReadOnly _Zl As New Units.Length(Me, Html.Subscript("Z", "l"), "Member Length Projected on Z Axis", Nothing, PublicConst.Sign.Signed, "Zl")
    Public ReadOnly Property Zl As Units.Length
        Get
            Return _Zl
        End Get
    End Property
    Private ReadOnly _XZl As New Units.Length(Me, Html.Subscript("XZ", "l"), "Member Length Projected in XZ plane", Nothing, PublicConst.Sign.Signed, "XZl")
    Public ReadOnly Property XZl As Units.Length
        Get
            Return _XZl
        End Get
    End Property
    Private ReadOnly _L As New Units.Length(Me, "L", "Member Length", Nothing, PublicConst.Sign.Signed, "L")
    Public ReadOnly Property L As Units.Length
        Get
            Return _L
        End Get
    End Property

    ''' <summary>
    ''' Direction cosines set by UpdateLengths. They are also publicly settable and feed A1–A9.
    ''' </summary>
    Public Property Cx As Double
    Public Property Cy As Double
    Public Property Cz As Double
    Public Property Cxz As Double

    ''' <summary>
    ''' A member counts as vertical when its horizontal cosine is at most 1e-6. This keeps A4, A6,
    ''' A7 and A9 from dividing by a near-zero Cxz.
    ''' </summary>
    Private ReadOnly Property IsVertical As Boolean
        Get
            Return Cxz <= 0.000001    '1 millionth length of Y represented as Y
        End Get
    End Property
    ''' <summary>
    ''' A1–A9 form a 3×3 orientation matrix read row by row. For a non-vertical member the rows are
    ''' (Cx, Cy, Cz), (−CxCy/Cxz, Cxz, −CyCz/Cxz) and (−Cz/Cxz, 0, Cx/Cxz). For the example with
    ''' cosines 0.6, 0.8, 0 this gives (0.6, 0.8, 0), (−0.8, 0.6, 0) and (0, 0, 1).
    ''' </summary>
    Public ReadOnly Property A1 As Double
        Get
            Return If(IsVertical, 0.0, Cx)
        End Get
    End Property
    Public ReadOnly Property A2 As Double
        Get
            Return Cy
        End Get
    End Property
    Public ReadOnly Property A3 As Double
        Get
            Return If(IsVertical, 0.0, Cz)
        End Get
    End Property
    ''' <summary>
    ''' For the vertical case, fixed values are used instead of the quotient.
    ''' </summary>
    Public ReadOnly Property A4 As Double
        Get
            Return If(IsVertical, Cy, (-Cx * Cy / Cxz))
        End Get
    End Property
    Public ReadOnly Property A5 As Double
        Get
            Return If(IsVertical, 0.0, Cxz)
        End Get
    End Property
    Public ReadOnly Property A6 As Double
        Get
            Return If(IsVertical, 0.0, (-Cy * Cz / Cxz))
        End Get
    End Property
    Public ReadOnly Property A7 As Double
        Get
            Return If(IsVertical, 0.0, (-Cz / Cxz))
        End Get
    End Property
    Public ReadOnly Property A8 As Double
        Get
            Return 0.0
        End Get
    End Property
    Public ReadOnly Property A9 As Double
        Get
            ' A vertical member gets −1 here. Otherwise the value is Cx/Cxz, which is 1 for a
            ' member lying in the XY plane with a positive X projection.
            Return If(IsVertical, -1.0, Cx / Cxz)
        End Get
    End Property

    ''' <summary>
    ''' Unit vector along the member from start to end joint, rebuilt on each read from Xl, Yl, Zl
    ''' and L.
    ''' </summary>
    Public ReadOnly Property Vector As devDept.Geometry.Vector3D
        Get
            Dim VectorMemb = New devDept.Geometry.Vector3D(Xl.Inches / L.Inches, Yl.Inches / L.Inches, Zl.Inches / L.Inches)
            ' For one specific application name, a downward-pointing vector is flipped so that its
            ' Y component is not negative.
            If Valretro_ApplicationInfo.AppInfo.Name.ToLower = "qualatia" AndAlso VectorMemb.Y < 0 Then
                VectorMemb = VectorMemb * -1
            End If
            Return VectorMemb
        End Get
    End Property

    Public ReadOnly Property VectorDirection As String
        Get
            ' VectorDirection picks the axis with the largest absolute component. Values within
            ' 0.01 of the maximum count as a tie, and ties go to X before Y before Z. For example,
            ' (0.6, 0.8, 0) gives "Y", and (0.707, 0.705, 0) gives "X".
            Dim MaxDegree = Math.Max(Vector.X.Abs, Math.Max(Vector.Y.Abs, Vector.Z.Abs))
            If Vector.X.Abs.IsEqual(MaxDegree, 0.01) Then
                Return "X"
            ElseIf Vector.Y.Abs.IsEqual(MaxDegree, 0.01) Then
                Return "Y"
            Else
                Return "Z"
            End If
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Midpoint in inches. The joints are re-fetched by number from the given collection, so the
    ''' coordinates come from that collection rather than from the member's own joint references.
    ''' </summary>
    Public Function MidPoint(Joints As ClsJoint_Collection) As devDept.Geometry.Point3D
        Dim JointStartC As ClsJoint = Joints.FindInst(JointStart.Num)
        Dim JointEndC As ClsJoint = Joints.FindInst(JointEnd.Num)
        Dim XMemb = (JointStartC.X.Inches + JointEndC.X.Inches) / 2
        Dim YMemb = (JointStartC.Y.Inches + JointEndC.Y.Inches) / 2
        Dim ZMemb = (JointStartC.Z.Inches + JointEndC.Z.Inches) / 2
        Return New devDept.Geometry.Point3D With {.X = XMemb, .Y = YMemb, .Z = ZMemb}
    End Function

    ''' <summary>
    ''' Copies section and material data from a riser element. Corroded selects the
    ''' corrosion-reduced section, and Hot selects the hot E, Fy and thermal expansion values.
    ''' </summary>
    Public Sub SetPropertiesFromRisElem(RisElem As ClsRisElem, Corroded As Boolean, Hot As Boolean)
        Dim RisMemb = RisElem
        Me.Ax.SquareInches.Value = RisMemb.Area(Corroded)
        ' Iy and Iz both take the same moment of inertia from the element.
        Me.Iy.InchesToFourth.Value = RisMemb.MomOfInertia(Corroded)
        Me.Iz.InchesToFourth.Value = RisMemb.MomOfInertia(Corroded)
        Me.J.InchesToFourth.Value = RisMemb.PolarMomofInertia(Corroded)
        Me.S.CubicInches.Value = RisMemb.SecMod(Corroded)
        Me.Z.CubicInches.Value = RisMemb.Zplastic(Corroded)
        Me.R.Inches.Value = RisMemb.RadOfGyration(Corroded)
        Me.MembType = "CYLINDER"
        ' The element's outer diameter goes into the feet view. Thickness is reduced by the
        ' corrosion allowance and stored in inches.
        Me.Cyl_OD.Feet.Value = RisMemb.OD
        Me.Cyl_Thk.Inches.Value = RisElem.Thk - RisElem.Corrosion(Corroded)
        Me.E.PSI.Value = If(Hot, RisMemb.EH, RisMemb.EC)
        Me.Fy.PSI.Value = If(Hot, RisMemb.FyH, RisMemb.FyC)
        ' The shear modulus is fixed at 12,000,000 psi and is not taken from the element.
        Me.G.PSI.Value = 12000000
        Me.Dens.LbPerCubicFt.Value = RisMemb.Dens
        Me.Alpha.Fahrenheit.Value = If(Hot, RisElem.AlphaH, RisElem.AlphaC)

    End Sub

    ''' <summary>
    ''' Turns the member into a spring. It chooses Ax (and J) so that the axial stiffness Ax·E/L
    ''' equals half of the support's spring rate. For example, K = 1000 lb/in with L = 12 in and E =
    ''' 29,300,000 psi gives Ax ≈ 2.05e-4 in², and AE/L = 500 lb/in. The member's joints must
    ''' already be set, because VectorDirection and L depend on them.
    ''' </summary>
    Public Sub SpringProperties(Support As ClsSupport, SpringFactor As Double)
        'These values can be arbitrary because they will be scaled in later parts of code
        E.PSI.Value = 29300000
        Fy.PSI.Value = 36000
        G.PSI.Value = 12

        ' A zero factor is raised to 0.0001 so that deadman spring stiffness never becomes zero.
        ' The factor is used only in the deadman case.
        If SpringFactor.IsZero(0.0001) Then SpringFactor = 0.0001

        ' A support type not listed here leaves Ax and J unchanged, but the bending properties
        ' below are still zeroed.
        Select Case Support.SupportType
            Case "Fixed w/ Spring(s)"
                Select Case VectorDirection
                    Case "X", "Z"
                        ' Horizontal members use the lateral spring rate. When that spring is not
                        ' active, the very large value 1e10 makes the member effectively rigid in
                        ' that direction.
                        Ax.SquareInches.Value = If(Support.Springs.IsLateral, 0.5 * Support.Springs.Kx.PoundPerInch * L.Inches / E.PSI, 10000000000)
                        J.InchesToFourth.Value = If(Support.Springs.IsRotation, 0.5 * Support.Springs.Krx.PoundInchPerRadian * L.Inches / G.PSI, 10000000000)
                    Case "Y"
                        Ax.SquareInches.Value = If(Support.Springs.IsVertical, 0.5 * Support.Springs.Ky.PoundPerInch * L.Inches / E.PSI, 10000000000)
                        ' A vertical fixed-spring member is always torsionally rigid.
                        J.InchesToFourth.Value = 10000000000
                End Select
            Case "Deadman Spring(s)"
                Select Case VectorDirection
                    Case "X", "Z"
                        Ax.SquareInches.Value = If(Support.Springs.IsRadial, 0.5 * SpringFactor * Support.Springs.Krad.PoundPerInch * L.Inches / E.PSI, 10000000000)
                        ' Deadman springs get a nominal J of 1.
                        J.InchesToFourth.Value = 1
                    Case "Y"
                        Ax.SquareInches.Value = If(Support.Springs.IsVertical, 0.5 * SpringFactor * Support.Springs.Ky.PoundPerInch * L.Inches / E.PSI, 10000000000)
                        J.InchesToFourth.Value = 1
                End Select
            Case "Guide w/ Spring"
                Select Case VectorDirection
                    Case "X", "Z"
                        Ax.SquareInches.Value = If(Support.Springs.IsLateral, 0.5 * Support.Springs.Kx.PoundPerInch * L.Inches / E.PSI, 10000000000)
                        J.InchesToFourth.Value = 0
                    Case "Y"
                        ' A vertical guide member gets zero area and zero J, so it adds no axial
                        ' or torsional stiffness.
                        Ax.SquareInches.Value = 0
                        J.InchesToFourth.Value = 0
                End Select
        End Select

        ' Bending and section-modulus values are zeroed for every spring member, leaving only
        ' axial and torsional terms in its stiffness matrix.
        Iy.InchesToFourth.Value = 0
        Iz.InchesToFourth.Value = 0
        S.CubicInches.Value = 0
        Z.CubicInches.Value = 0
        R.Inches.Value = 0
    End Sub

    ''' <summary>
    ''' Gives the member very stiff properties. It uses the section of a riser element with OD 2 and
    ''' thickness 1 in the uncorroded state, with E and G set an order of magnitude above the values
    ''' used in SetAsRodProperties.
    ''' </summary>
    Public Sub Rigid_Props(Members As ClsMemb_Collection)
        Dim RigidElement As New ClsRisElem(Me) With {.OD = 2, .Thk = 1}
        Dim I_RigidMemb = RigidElement.MomOfInertia(False)
        Ax.SquareInches.Value = RigidElement.Area(False)
        J.InchesToFourth.Value = RigidElement.PolarMomofInertia(False)
        Iy.InchesToFourth.Value = I_RigidMemb
        Iz.InchesToFourth.Value = I_RigidMemb
        E.PSI.Value = 300000000
        G.PSI.Value = 120000000
        R.Inches.Value = RigidElement.RadOfGyration(False)
    End Sub

    ''' <summary>
    ''' Solid round bar of diameter Dinch in inches. For Dinch = 2: Ax = π ≈ 3.142, Iy = Iz = 0.785,
    ''' J = 1.571, S = 0.785, Z = 1.333 and R = 0.5.
    ''' </summary>
    Public Sub SetAsRodProperties(Dinch As Double)
        Ax.SquareInches.Value = System.Math.PI * (Dinch ^ 2) / 4.0
        Iy.InchesToFourth.Value = System.Math.PI * (Dinch ^ 4) / 64.0
        Iz.InchesToFourth.Value = System.Math.PI * (Dinch ^ 4) / 64.0
        J.InchesToFourth.Value = System.Math.PI * (Dinch ^ 4) / 32.0
        S.CubicInches.Value = System.Math.PI * Dinch ^ 3 / 32.0
        ' The plastic modulus of a solid circle is d³/6, and the radius of gyration is d/4.
        Z.CubicInches.Value = Dinch ^ 3 / 6.0
        R.Inches.Value = Dinch / 4.0
        'NOTE: 2.93e7,  36000, 1.2e7 are sames as the Solid Rod properties. They are used only if the code uses RisElem list, which is based on the Riser.xml file
        E.PSI.Value = 29300000
        Fy.PSI.Value = 36000
        G.PSI.Value = 12000000
    End Sub

#Region "Draw Functions"
    ''' <summary>
    ''' Builds the drawing entities in feet: the member line, small circles at both ends and a
    ''' "M{Num}" label at the midpoint. Joint coordinates are looked up by number in the given
    ''' collection.
    ''' </summary>
    Public Function Entities(Joints As ClsJoint_Collection, Eyeshot3D As UCEyeshot3D) As devDept.Eyeshot.EntityList
        Dim JointStartC As ClsJoint = Joints.FindInst(JointStart.Num)
        Dim JointEndC As ClsJoint = Joints.FindInst(JointEnd.Num)
        Dim StartPt As New devDept.Geometry.Point3D(JointStartC.X.Feet, JointStartC.Y.Feet, JointStartC.Z.Feet)
        Dim EndPt As New devDept.Geometry.Point3D(JointEndC.X.Feet, JointEndC.Y.Feet, JointEndC.Z.Feet)
        Dim MidPt As devDept.Geometry.Point3D = MidPoint(Joints)
        ' MidPoint returns inches, so it is divided by 12 to match the feet-based end points.
        MidPt.X /= 12
        MidPt.Y /= 12
        MidPt.Z /= 12

        Dim DrawList As New devDept.Eyeshot.EntityList()
        DrawList.Add(New Text(devDept.Geometry.Plane.XY, $"M{Me.Num}", Eyeshot3D.TextSize, CType(3, Text.alignmentType)) With {.InsertionPoint = MidPt})
        Dim EntityLine = New devDept.Eyeshot.Entities.Line(StartPt, EndPt)
        DrawList.Add(EntityLine)
        Dim Point1 = New devDept.Eyeshot.Entities.Circle(devDept.Geometry.Plane.XY, StartPt, 0.01)
        DrawList.Add(Point1)
        Dim Point2 = New devDept.Eyeshot.Entities.Circle(devDept.Geometry.Plane.XY, EndPt, 0.01)
        DrawList.Add(Point2)
        Return DrawList
    End Function

#End Region
    ''' <summary>
    ''' Blank tags and tags already in the list are ignored, so Tags holds no duplicates.
    ''' </summary>
    Public Sub AddUniqueTag(NewTag As String)
        If NewTag.IsNotBlank AndAlso Not Tags.Contains(NewTag) Then Tags.Add(NewTag)
    End Sub

    ''' <summary>
    ''' The first string returned by List_to_String for the tag list.
    ''' </summary>
    Public ReadOnly Property TagString As String
        Get
            Return List_to_String(Tags, 1000, True)(0)
        End Get
    End Property

    ''' <summary>
    ''' The member-incidence line is formatted from MemberFormat with the member number, start joint
    ''' number and end joint number. Both joints must be set.
    ''' </summary>
    Public Function StaadPro_MemberIncidence() As String
        Return String.Format(CStr(MemberFormat), Num, JointStart.Num, JointEnd.Num)
    End Function
    ''' <summary>
    ''' Gives a release line such as "5 START Fy Mz" in the order Fy, Fz, My, Mz, or Nothing when
    ''' the start end has no releases so the caller can skip it.
    ''' </summary>
    Public Function StaadPro_ReleasesStart() As String

        Dim Properties As New List(Of String)

        If FyRelStart Then Properties.Add("Fy")
        If FzRelStart Then Properties.Add("Fz")
        If MyRelStart Then Properties.Add("My")
        If MzRelStart Then Properties.Add("Mz")

        If Properties.Any Then
            Return $"{Num} START {String.Join(" ", Properties)}"
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' The end-joint counterpart of StaadPro_ReleasesStart, using the keyword "End".
    ''' </summary>
    Public Function StaadPro_ReleasesEnd() As String

        Dim Properties As New List(Of String)

        If FyRelEnd Then Properties.Add("Fy")
        If FzRelEnd Then Properties.Add("Fz")
        If MyRelEnd Then Properties.Add("My")
        If MzRelEnd Then Properties.Add("Mz")

        If Properties.Any Then
            Return $"{Num} End {String.Join(" ", Properties)}"
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Section and material values are copied through their numeric Value into the new member's own
    ''' unit objects, so those objects stay owned by the clone. Release flags, the AEOL and GIOL
    ''' overrides and the Hot, Corroded and Material properties are not copied.
    ''' </summary>
    Public Function Clone() As ClsMemb
        Dim NewMemb As New ClsMemb
        NewMemb.MembType = MembType
        NewMemb.Num = Num

        ' Assigning the joints through the properties also triggers UpdateLengths on the new
        ' member.
        NewMemb.JointStart = JointStart
        NewMemb.JointEnd = JointEnd

        NewMemb.Description = Description
        NewMemb.RiserName = RiserName
        NewMemb.Tags = Tags

        NewMemb.Ax.SquareInches.Value = Ax.SquareInches.Value
        NewMemb.Iy.InchesToFourth.Value = Iy.InchesToFourth.Value
        NewMemb.Iz.InchesToFourth.Value = Iz.InchesToFourth.Value
        NewMemb.J.InchesToFourth.Value = J.InchesToFourth.Value
        NewMemb.S.CubicInches.Value = S.CubicInches.Value
        NewMemb.Z.CubicInches.Value = Z.CubicInches.Value
        NewMemb.R.Inches.Value = R.Inches.Value
        NewMemb.E.PSI.Value = E.PSI.Value
        NewMemb.G.PSI.Value = G.PSI.Value
        NewMemb.Fy.PSI.Value = Fy.PSI.Value
        NewMemb.Dens.LbPerCubicFt.Value = Dens.LbPerCubicFt.Value
        NewMemb.Alpha.Fahrenheit.Value = Alpha.Fahrenheit.Value
        NewMemb.Mass.Lb.Value = Mass.Lb.Value

        NewMemb.Cyl_OD.Feet.Value = Cyl_OD.Feet.Value
        NewMemb.Cyl_Thk.Inches.Value = Cyl_Thk.Inches.Value

        NewMemb.UpdateLengths()

        Return NewMemb.With()
    End Function

    ''' <summary>
    ''' Material and state fields for the member. ConsoleWriteline takes its own Hot, Corroded and
    ''' Material arguments and does not read these.
    ''' </summary>
    Public Property Material As String

    Public Property Hot As Boolean
    Public Property Corroded As Boolean
    Public Property Alpha1 As Double

    ''' <summary>
    ''' Runs only for the master user. It assembles a CSV-style header (when Num is 1) and a row of
    ''' the unit quantities followed by the cosines and orientation values.
    ''' </summary>
    Public Sub ConsoleWriteline(Hot As Boolean, Corroded As Boolean, Material As String)
        If Valretro_ApplicationInfo.IsValretroMasterUser Then
            ' Collect properties through reflection or a predefined list of property names
            Dim propertyNames As IEnumerable(Of IEntry) = New IEntry() {Ax, Iy, Iz, J, S, Z, R, E, G, Fy, Dens, Alpha, Mass, Cyl_OD, Cyl_Thk, L, Xl, Yl, Zl, XZl}
            Dim propertyNamesCustom As IEnumerable(Of String) = New String() {"Cx", "Cy", "Cxz", "A1", "A2", "A3", "A4", "A5", "A6", "A7", "A8", "A9"}

            ' Build the header row
            If Num = 1 Then
                ' Parameter labels built with Html.Subscript carry subscript tags, which are
                ' removed for the column names.
                Dim headerRow As String = "Member #,Material,Hot,Corroded," & String.Join(",", propertyNames.Select(Function(p) p.Parameter.Replace("<sub>", "").Replace("</sub>", ""))) & "," & String.Join(",", propertyNamesCustom)
            End If

            ' Collect values from the specified properties
            Dim propertyValuesList As IEnumerable(Of String) = propertyNamesCustom.Select(Function(prop) GetPropertyValue(prop))
            Dim textOutput = $"{Num},{Material},{Hot.ToString},{Corroded.ToString}," & String.Join(Of Object)(",", propertyNames.Select(Function(p) p.GetPropertyValue(Me))) & "," & String.Join(",", propertyValuesList)
        End If
    End Sub

    ''' <summary>
    ''' Reads a public property of this member by name through reflection. A missing property or a
    ''' null value gives an empty string, Booleans give "TRUE" or "FALSE", and string sequences are
    ''' joined with ";".
    ''' </summary>
    Private Function GetPropertyValue(PropertyName As String) As String
        Dim propertyInfo As PropertyInfo = Me.GetType().GetProperty(PropertyName)
        If propertyInfo IsNot Nothing Then
            Dim value As Object = propertyInfo.GetValue(Me)

            ' Handle boolean values
            If TypeOf value Is Boolean Then
                Return If(CBool(value) = True, "TRUE", "FALSE")
            ElseIf TypeOf value Is IEnumerable(Of String) Then
                ' Join the IEnumerable(Of String) values with ";"
                Return String.Join(";", CType(value, IEnumerable(Of String)))
            ElseIf value Is Nothing Then
                Return ""
            End If

            ' Convert other types to string
            Return value.ToString()
        Else
            ' Return empty string or handle the case where the property doesn't exist
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Two members match when E, G, Ax, Iy, Iz and J each agree within a 0.01 tolerance. Geometry,
    ''' Fy, density and releases are not compared.
    ''' </summary>
    Public Function IsMatch(Memb As ClsMemb) As Boolean

        ' E and G are compared through their base Value, and the section properties through their
        ' inch-based views.
        If Not Memb.E.Value.IsEqual(E.Value, 0.01) Then Return False
        If Not Memb.G.Value.IsEqual(G.Value, 0.01) Then Return False
        If Not Memb.Ax.SquareInches.Value.IsEqual(Ax.SquareInches.Value, 0.01) Then Return False
        If Not Memb.Iy.InchesToFourth.Value.IsEqual(Iy.InchesToFourth.Value, 0.01) Then Return False
        If Not Memb.Iz.InchesToFourth.Value.IsEqual(Iz.InchesToFourth.Value, 0.01) Then Return False
        If Not Memb.J.InchesToFourth.Value.IsEqual(J.InchesToFourth.Value, 0.01) Then Return False
        Return True
    End Function

End Class
