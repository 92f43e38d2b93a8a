' Treats a list of rectangles as one built-up cross-section and computes its combined elastic and
' plastic properties. Rectangles come in through AddRect, either directly or through helpers that
' place strips, stiffeners, gussets or shell segments around a circle of given diameter. Those
' helpers add without analysing, so Analyze must run (directly, or through SectionProperties,
' Sect_Prop_Table or Create_Cylinder) before the Comb_ fields are current. Analyze fills
' per-rectangle lists, then derives the centroid, the parallel-axis inertias, the principal
' moments by eigen decomposition, the fibre distances with section moduli, and the plastic neutral
' axes by bisection. The results feed a property structure, a report table and an Eyeshot drawing.
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports MathNet.Numerics.LinearAlgebra
Imports System.Linq
Imports devDept.Eyeshot
Imports ZalsaDex.Reports


''' <summary>
''' The collection itself is the list of rectangles; the public Comb_ fields hold the results of the
''' last Analyze and are not updated when rectangles are added, moved or removed without analysis.
''' </summary>
<Serializable()>
Public Class ClsRectangle_Collection
    Inherits List(Of ClsRectangle)

    ' Used to store combined properties
    Public Comb_Area, Comb_Xc, Comb_Yc, Comb_Axc2, Comb_Ayc2, Comb_Axc, Comb_Ayc As Double
    ''' <summary>
    ''' Comb_J is set to Comb_Ix + Comb_Iy; OuterFiber_X and OuterFiber_Y are the farthest corner
    ''' distances used as divisors for Comb_Sy and Comb_Sx respectively.
    ''' </summary>
    Public Comb_Ix, Comb_Iy, Comb_J, Comb_Sx, Comb_Sy, OuterFiber_X, OuterFiber_Y, Comb_rx, Comb_ry As Double
    ''' <summary>
    ''' Both principal angles are in degrees; Comb_Ixy is the product of inertia about the combined
    ''' centroid.
    ''' </summary>
    Public Comb_rmin, Comb_Imin, Comb_Imax, Comb_Smin, Comb_Smax, Comb_PrincipalAngleWeak, Comb_PrincipalAngleStrong, Comb_Ixy As Double
    Public Comb_Zx, Comb_Zy, Comb_PNA_Zx, Comb_PNA_Zy As Double 'Note that Zx is the section modulus for the Y-neutral axis (Maximum X value) that the member would bend to, Zy is the section modulus for the X-neutral axis
    ''' <summary>
    ''' Design values set by SetGlobal and handed to each ClsRectangle as it is built, so they must
    ''' be set before rectangles are added.
    ''' </summary>
    Public Fyld, Fult, E, Lunbraced, Nd As Double

    'Used to store global properties for the combined object
    Private Property Desc As New List(Of Object)
    Private Property Num As New List(Of Object)
    ''' <summary>
    ''' Analyze fills these lists in collection order, so index i in each list always refers to the
    ''' i-th rectangle; UpdateTotalInertia and the report table rely on that alignment.
    ''' </summary>
    Private Property Dx As New List(Of Double)
    Private Property Dy As New List(Of Double)
    Private Property Area As New List(Of Double)
    Private Property Xc As New List(Of Double)
    Private Property Yc As New List(Of Double)
    Private Property Ix_loc As New List(Of Double)
    Private Property Iy_loc As New List(Of Double)
    Private Property Axc2 As New List(Of Double)
    Private Property Ayc2 As New List(Of Double)
    Private Property Ix_Tot As New List(Of Double)
    Private Property Iy_Tot As New List(Of Double)

#Region "Add Shapes"

    ''' <summary>
    ''' A nonzero Braced_Length overrides the collection's Lunbraced for this rectangle only.
    ''' Analysis defaults to True, so each direct call reruns the full Analyze; the shape helpers
    ''' below pass False and leave analysis to the caller.
    ''' </summary>
    Public Sub AddRect(Desc As String, Length_X As Double, Length_Y As Double, Dx_Ctr As Double, Dy_Ctr As Double, Optional Angle_Deg As Double = 0, Optional Analysis As Boolean = True, Optional Braced_Length As Double = 0)
        'Define global parameters needed for the rectangle 
        Dim Rect As New ClsRectangle(Desc, Length_X, Length_Y, Dx_Ctr, Dy_Ctr, If(Braced_Length.IsNotZero, Braced_Length, Lunbraced), Fyld, Fult, E, Nd, "ENGLISH", Angle_Deg)
        Add(Rect)
        If Analysis Then Analyze()
    End Sub
    ''' <summary>
    ''' Lays a repad as two arcs of thin tangential rectangles, one on each side of a hole centred
    ''' at angle Orien on a stack of diameter StackOD_in. Each arc starts at the hole edge
    ''' (half-angle from asin of half the hole width over the radius) and spans the angle of the
    ''' repad width. Strips sit at mid-thickness outside the shell. If Repad_Wid exceeds the stack
    ''' diameter, asin gives NaN and nothing is added.
    ''' </summary>
    Public Sub Add_Repad(Hole_Wid As Double, Repad_Wid As Double, Repad_Thk As Double, Orien As Double, StackOD_in As Double)
        Dim Stack_Rad = StackOD_in * 0.5
        Dim rad_to_repad_ctr = Stack_Rad + Repad_Thk / 2.0
        Dim Angle_Hole = Math.Asin(Hole_Wid * 0.5 / Stack_Rad) * 180 / Math.PI
        Dim Angle_Repad = Math.Asin(Repad_Wid * 0.5 / Stack_Rad) * 180 / Math.PI
        If Not Double.IsNaN(Angle_Repad) Then
            Dim Angle_BegLeft = Orien - Angle_Hole - 2 * Angle_Repad
            Dim Angle_EndLeft = Orien - Angle_Hole
            Dim Angle_BegRight = Orien + Angle_Hole
            Const Angle_Increment = 0.25
            ' The strip count comes from the width in length units, one per 0.25. Example: StackOD
            ' 48, Repad_Wid 2, Repad_Thk 0.5 gives 8 strips, an Angle_Repad of 2.388° (a span of 4.776°),
            ' Angle_Change = 4.776/8 = 0.597°, and Length_Rect ≈ 0.253.
            Dim Num_Strips As Integer = Math.Round(Repad_Wid / Angle_Increment, 0)
            ' With Num_Strips rounding to 0 (Repad_Wid under 0.125, banker's rounding), this
            ' division gives infinity but both loops run zero times, so no strips are added.
            Dim Angle_Change = (Angle_EndLeft - Angle_BegLeft) / Num_Strips
            Dim Length_Rect = 2 * Math.PI * rad_to_repad_ctr * Angle_Change / 360

            'Below adds the left portion
            Dim Angle_Ctr_Rect_FromX, Angle_ctr_Radians As Double
            For I = 0 To Num_Strips - 1
                ' The left arc is walked from the hole edge outward, so I = 0 is the strip
                ' touching the hole; each centre is half a step inside its slice.
                Angle_Ctr_Rect_FromX = Angle_EndLeft - I * Angle_Change - Angle_Change / 2
                Angle_ctr_Radians = Angle_Ctr_Rect_FromX * Math.PI / 180
                ' The strip's local X is its thickness, and the rectangle is turned by its centre
                ' angle so that thickness points radially and Length_Rect runs along the arc.
                AddRect("Repad", Repad_Thk, Length_Rect, rad_to_repad_ctr * Math.Cos(Angle_ctr_Radians), rad_to_repad_ctr * Math.Sin(Angle_ctr_Radians), Angle_ctr_Radians * 180 / Math.PI, False)
            Next

            'Below adds the right portion
            For I = 0 To Num_Strips - 1
                ' The right arc mirrors the left about Orien, starting at the hole edge and
                ' stepping toward larger angles by the same Angle_Change.
                Angle_Ctr_Rect_FromX = Angle_BegRight + I * Angle_Change + Angle_Change / 2
                Angle_ctr_Radians = Angle_Ctr_Rect_FromX * Math.PI / 180
                AddRect("Repad", Repad_Thk, Length_Rect, rad_to_repad_ctr * Math.Cos(Angle_ctr_Radians), rad_to_repad_ctr * Math.Sin(Angle_ctr_Radians), Angle_ctr_Radians * 180 / Math.PI, False)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Places two square stiffeners, side √Stiff_Area, one on each side of a hole at Orien, built
    ''' from tangential strips like Add_Repad. Example: Stiff_Area 4 on StackOD 48 gives side 2, 8
    ''' strips, centre radius 25, Angle_Stiffener ≈ 2.388°, Angle_Change ≈ 0.597° and Length_Rect ≈
    ''' 0.2605.
    ''' </summary>
    Public Sub Add_Breach_Stiff(ByVal Hole_Wid As Double, ByVal Stiff_Area As Double, ByVal Orien As Double, ByVal StackOD_in As Double)
        Dim Stiffener_Plate_Thk As Double = Stiff_Area ^ 0.5
        Dim Stiffener_Plate_Wid As Double = Stiffener_Plate_Thk
        Dim Stack_Rad = StackOD_in * 0.5
        Dim rad_to_stiffener_ctr = Stack_Rad + Stiffener_Plate_Wid / 2.0
        Dim Angle_Hole = Math.Asin(Hole_Wid * 0.5 / Stack_Rad) * 180 / Math.PI
        Dim Angle_Stiffener = Math.Asin(Stiffener_Plate_Thk * 0.5 / Stack_Rad) * 180 / Math.PI

        Dim Angle_BegLeft = Orien - Angle_Hole - 2 * Angle_Stiffener
        Dim Angle_EndLeft = Orien - Angle_Hole
        Dim Angle_BegRight = Orien + Angle_Hole
        Const Angle_Increment = 0.25
        ' One strip per 0.25 of stiffener side, rounded to the nearest whole number.
        Dim Num_Strips As Integer = Math.Round(Stiffener_Plate_Thk / Angle_Increment, 0)
        Dim Angle_Change = (Angle_EndLeft - Angle_BegLeft) / Num_Strips
        Dim Length_Rect = 2 * Math.PI * rad_to_stiffener_ctr * Angle_Change / 360

        'Below adds the left portion
        Dim Angle_Ctr_Rect_FromX, Angle_ctr_Radians As Double
        For I = 0 To Num_Strips - 1
            Angle_Ctr_Rect_FromX = Angle_EndLeft - I * Angle_Change - Angle_Change / 2
            Angle_ctr_Radians = Angle_Ctr_Rect_FromX * Math.PI / 180
            ' Radial dimension is the stiffener side and the tangential dimension is one strip's
            ' arc length, rotated to the strip's centre angle.
            AddRect("Breach Stiff", Stiffener_Plate_Wid, Length_Rect, rad_to_stiffener_ctr * Math.Cos(Angle_ctr_Radians), rad_to_stiffener_ctr * Math.Sin(Angle_ctr_Radians), Angle_ctr_Radians * 180 / Math.PI, False)
        Next

        'Below adds the right portion
        For I = 0 To Num_Strips - 1
            Angle_Ctr_Rect_FromX = Angle_BegRight + I * Angle_Change + Angle_Change / 2
            Angle_ctr_Radians = Angle_Ctr_Rect_FromX * Math.PI / 180
            AddRect("Breach Stiff", Stiffener_Plate_Wid, Length_Rect, rad_to_stiffener_ctr * Math.Cos(Angle_ctr_Radians), rad_to_stiffener_ctr * Math.Sin(Angle_ctr_Radians), Angle_ctr_Radians * 180 / Math.PI, False)
        Next
    End Sub
    ''' <summary>
    ''' Adds Qty identical stiffeners evenly spaced around the stack, the first at Orien_Deg; each
    ''' has Depth radially and Width tangentially, centred Depth/2 outside the shell. Example: Qty 4
    ''' and Orien_Deg 45 place them at 45°, 135°, 225° and 315°. Qty 0 makes the increment infinite
    ''' and the loop adds nothing.
    ''' </summary>
    Public Sub Add_VerStiff(Depth As Double, Width As Double, Orien_Deg As Double, Qty As Integer, StackOD_in As Double)

        Dim Stack_Rad = StackOD_in * 0.5
        Dim rad_ctr_to_stiffener = Stack_Rad + Depth / 2.0
        Dim Angle_Increment = 360 / Qty
        For I = 0 To Qty - 1
            Dim Angle_for_Stiffener = Orien_Deg + I * Angle_Increment
            Dim Angle_radians = Angle_for_Stiffener * Math.PI / 180
            AddRect("Stiffener", Depth, Width, rad_ctr_to_stiffener * Math.Cos(Angle_radians), rad_ctr_to_stiffener * Math.Sin(Angle_radians), Angle_for_Stiffener, False)
        Next
    End Sub
    ''' <summary>
    ''' Adds Qty pairs of gusset plates (2·Qty rectangles) spaced 360/Qty apart. Each pair straddles
    ''' a gap of width Wgus: the plates' inner faces lie at ±Wgus/2 and their inner ends start on
    ''' the stack circle. Example: StackOD 48, Wgus 6 gives Large_Leg = √567 ≈ 23.81 and
    ''' First_Gus_Angle ≈ 7.18°, the same as asin(3/24).
    ''' </summary>
    Public Sub Add_BP_2Gus(Depth As Double, Thk As Double, Wgus As Double, Orien_First_Deg As Double, Qty As Integer, StackOD_in As Double)
        Dim Large_Leg As Double = ((StackOD_in * 0.5) ^ 2 - (Wgus * 0.5) ^ 2) ^ 0.5  'This is the connecting angled leg of the gusset triangle
        Dim First_Gus_Angle As Double = Math.Atan(Wgus * 0.5 / Large_Leg) * 180 / Math.PI
        Dim First_Gus_Angle_Rad As Double = First_Gus_Angle * Math.PI / 180
        Dim Stack_Rad As Double = StackOD_in * 0.5
        Dim Increment_Deg As Double = 360 / Qty

        ' The two points where the lines y = ±Wgus/2 meet the stack circle, worked out for the
        ' unrotated pair whose axis points along +X.
        Dim pt_Upper As New Point2D(Stack_Rad * Math.Cos(First_Gus_Angle_Rad), Stack_Rad * Math.Sin(First_Gus_Angle_Rad))
        Dim pt_Lower As New Point2D(Stack_Rad * Math.Cos(-First_Gus_Angle_Rad), Stack_Rad * Math.Sin(-First_Gus_Angle_Rad))

        For I = 0 To Qty - 1
            Dim Orien As Double = Orien_First_Deg + I * Increment_Deg

            ' The upper plate's centre is half a depth outward along X and half a thickness above
            ' its corner point; it is laid out unrotated, passed through Rotate_Pt2D with Orien,
            ' and the rectangle is given the same angle.
            Dim pt As Point2D = New Point2D(pt_Upper.X + 0.5 * Depth, pt_Upper.Y + 0.5 * Thk)
            Rotate_Pt2D(pt, New Point2D(0, 0), Orien)
            AddRect("Gusset", Depth, Thk, pt.X, pt.Y, Orien, False)

            ' The lower plate is offset half a thickness below its corner point, mirroring the
            ' upper plate across the pair's axis.
            Dim ptLow As Point2D = New Point2D(pt_Lower.X + 0.5 * Depth, pt_Lower.Y - 0.5 * Thk)
            Rotate_Pt2D(ptLow, New Point2D(0, 0), Orien)
            AddRect("Gusset", Depth, Thk, ptLow.X, ptLow.Y, Orien, False)
        Next
    End Sub

#End Region

#Region "Modification Functions"

    ''' <summary>
    ''' The centroids and rotation angles are negated, and no analysis is rerun; the Comb_ values
    ''' stay as before until Analyze is called.
    ''' </summary>
    Public Sub Mirror_About_Xaxis()
        ForEach(Sub(rectangle)
                    rectangle.Yc *= -1
                    rectangle.Angle_Deg *= -1
                End Sub)
    End Sub
    Public Sub Mirror_About_Yaxis()
        ForEach(Sub(rectangle)
                    rectangle.Mirror_About_Yaxis()
                End Sub)
    End Sub
    ''' <summary>
    ''' Shift and Rotate delegate to each rectangle and, like the mirror methods, leave the Comb_
    ''' results as they were until Analyze runs again.
    ''' </summary>
    Public Sub Shift(Shift_x As Double, Shift_y As Double)
        ForEach(Sub(rectangle)
                    rectangle.Shift(Shift_x, Shift_y)
                End Sub)
    End Sub
    Public Sub Rotate(Rotate_Deg As Double, Optional Pt_Center As Point2D = Nothing)
        ' With no centre given, rotation is about the global origin, not about the combined
        ' centroid.
        If Pt_Center Is Nothing Then Pt_Center = Point2D.Origin
        ForEach(Sub(rectangle)
                    rectangle.Rotate(Pt_Center, Rotate_Deg)
                End Sub)
    End Sub

#End Region

    Public Sub FileIO(prefix As String)
        ValretroFileIO.FileIOCollection(Of ClsRectangle)(Me, prefix & "Custom_", "Count", "_", 0)
    End Sub

    'Sets design internls: Unbraced length of the stiffener combined, Fy, Fu, E, and Nd factor
    Public Sub SetGlobal(_Lunbraced As Double, Yield_Stress As Double, Ult_Stress As Double, Modulus As Double, Nd_Factor As Double)
        ' These are copied into each ClsRectangle only as it is built by AddRect, so changing them
        ' here does not alter rectangles already in the collection.
        Lunbraced = _Lunbraced
        Fyld = Yield_Stress
        Fult = Ult_Stress
        E = Modulus
        Nd = Nd_Factor
    End Sub

    ''' <summary>
    ''' The order of steps matters: the centroid must exist before the parallel-axis inertias, those
    ''' before the eigen solution, and the principal angle and Imin before the section moduli. The
    ''' plastic step then runs on the per-rectangle lists.
    ''' </summary>
    Public Sub Analyze()
        'Clear all lists if they exist
        ClearPreviousValues()

        ' Loop over all rectangles and update the combined properties
        For i As Integer = 0 To Me.Count - 1
            UpdatePropertiesFromRectangle(Me(i))
        Next

        UpdateTotalInertia()
        DeterminePrincipalMoments()
        CalculateSectionModuliAndRadius()

        'Below is additional code to calculate the plastic section modulus
        Comb_PNA_Zx = FindPNA(Area, Yc, Dy)
        Comb_PNA_Zy = FindPNA(Area, Xc, Dx)
        Comb_Zx = PlasticSectionModulus(Area, Yc, Dy)
        Comb_Zy = PlasticSectionModulus(Area, Xc, Dx)
    End Sub

    ' Clear previous values in the lists and combined properties
    Private Sub ClearPreviousValues()
        ' The lists are only appended to and Comb_Ix and Comb_Iy are accumulated with +=, so
        ' without this reset a second Analyze would double the totals and misalign indexes.
        Num.Clear()
        Area.Clear()
        Dx.Clear()
        Dy.Clear()
        Xc.Clear()
        Yc.Clear()
        Ix_loc.Clear()
        Iy_loc.Clear()
        Ix_Tot.Clear()
        Iy_Tot.Clear()
        Axc2.Clear()
        Ayc2.Clear()
        Desc.Clear()
        Comb_Area = 0
        Comb_Xc = 0
        Comb_Yc = 0
        Comb_Axc = 0
        Comb_Ayc = 0
        Comb_Axc2 = 0
        Comb_Ayc2 = 0
        Comb_Ix = 0
        Comb_Iy = 0
    End Sub

    ' Update properties based on the provided rectangle
    Private Sub UpdatePropertiesFromRectangle(Rect As ClsRectangle)
        Desc.Add(Rect.Desc)
        Dx.Add(Rect.Dx)
        Dy.Add(Rect.Dy)
        ' Area and local inertias are read in inch units from the rectangle's own section
        ' properties, so all Comb_ results are in inches.
        Area.Add(Rect.Sect_Area.SquareInches.Value)
        Xc.Add(Rect.Xc)
        Yc.Add(Rect.Yc)
        Ix_loc.Add(Rect.Sect_Ix.InchesToFourth.Value)
        Iy_loc.Add(Rect.Sect_Iy.InchesToFourth.Value)
        ' Comb_Axc and Comb_Ayc are first moments of area, later divided by Comb_Area to give the
        ' centroid.
        Comb_Area += Area.Last()
        Comb_Axc += Area.Last() * Xc.Last()
        Comb_Ayc += Area.Last() * Yc.Last()
    End Sub

    ' Update properties when combined into the full group of ClsRectangles
    Private Sub UpdateTotalInertia()
        ' If rectangles exist but their total area is zero, 0/0 gives NaN here, and NaN spreads
        ' into Comb_Ix, Comb_Iy and Comb_Ixy, which DeterminePrincipalMoments tests for.
        Comb_Xc = Comb_Axc / Comb_Area
        Comb_Yc = Comb_Ayc / Comb_Area
        Comb_Ixy = 0
        For I As Integer = 0 To Me.Count - 1
            Dim Xdist As Double = Xc.Item(I) - Comb_Xc
            Dim Ydist As Double = Yc.Item(I) - Comb_Yc
            ' Parallel-axis transfer to the combined centroid. Example: two 1×1 squares at Yc 0
            ' and 2 give Comb_Yc 1, each Ix_Tot = 1/12 + 1·1² ≈ 1.083, so Comb_Ix ≈ 2.167.
            Ix_Tot.Add(Ix_loc.Item(I) + Area.Item(I) * Ydist ^ 2)
            Iy_Tot.Add(Iy_loc.Item(I) + Area.Item(I) * Xdist ^ 2)
            ' Only the transfer terms A·dx·dy are summed into Comb_Ixy; no per-rectangle product
            ' term is added.
            Comb_Ixy += Area.Item(I) * Xdist * Ydist
            Comb_Ix += Ix_Tot(I)
            Comb_Iy += Iy_Tot(I)
        Next

        Comb_J = Comb_Ix + Comb_Iy
    End Sub

    ' Determining the principal moment of inertia using Math.Net Numerics
    Private Sub DeterminePrincipalMoments()
        ' In the NaN case the angles fall back to 0 and 90, and Comb_Imin and Comb_Imax keep
        ' whatever the previous run left in them.
        If Double.IsNaN(Comb_Ix) Or Double.IsNaN(Comb_Ixy) Or Double.IsNaN(Comb_Iy) Then
            Comb_PrincipalAngleStrong = 0
            Comb_PrincipalAngleWeak = 90
            Return
        End If

        ' The symmetric inertia tensor [[Ix, −Ixy], [−Ixy, Iy]]; its eigenvalues are the principal
        ' moments and its eigenvectors the principal directions. Example: Ix 10, Iy 4, Ixy 0 gives
        ' eigenvalues 10 and 4, with the strong axis at 0° and the weak axis at 90°.
        Dim inertiaMatrix As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(2, 2)
        inertiaMatrix(0, 0) = Comb_Ix
        inertiaMatrix(0, 1) = -Comb_Ixy
        inertiaMatrix(1, 0) = -Comb_Ixy
        inertiaMatrix(1, 1) = Comb_Iy

        'Solves for eigenvalues and eigenvectors.
        Dim eigen As Factorization.Evd(Of Double) = inertiaMatrix.Evd(Symmetricity.Unknown)
        Dim EigenValue1 As Double = eigen.EigenValues(0).Real
        Dim EigenValue2 As Double = eigen.EigenValues(1).Real
        Dim EigenVector1 As Vector(Of Double) = eigen.EigenVectors.Column(0)
        Dim EigenVector2 As Vector(Of Double) = eigen.EigenVectors.Column(1)
        ' Each eigenvector's direction is turned into an angle in degrees from its Y and X
        ' components through ArcTan.
        Dim Eig1 As CommonUnit = ArcTan(EigenVector1(1), EigenVector1(0)).Degrees
        Dim Eig2 As CommonUnit = ArcTan(EigenVector2(1), EigenVector2(0)).Degrees

        'Comb_PrincipalAngleStrong and Comb_PrincipalAngleWeak in degrees
        Comb_PrincipalAngleStrong = If(EigenValue1 > EigenValue2, Eig1, Eig2)
        Comb_PrincipalAngleWeak = If(EigenValue1 > EigenValue2, Eig2, Eig1)

        Comb_Imin = Math.Min(EigenValue1, EigenValue2)
        Comb_Imax = Math.Max(EigenValue1, EigenValue2)
    End Sub

    ' Calculate section moduli and radii of gyration
    Private Sub CalculateSectionModuliAndRadius()
        ' When Ixy is near zero and Ix ≈ Iy, every axis through the centroid is principal, so the
        ' eigenvector angles carry no meaning and the fibre distances are found by scanning
        ' instead.
        Dim M As Double = 0.5 * (Comb_Ix - Comb_Iy)
        'If the IxY < 0.01 and Ix = Iy then the shape is symmetrical about both axis
        If Math.Abs(Comb_Ixy) < 0.01 And Math.Abs(M) < 0.0001 Then
            DetermineSymmetricalOuterFibers()
        Else
            ' Outer_Fiber at 0° is used as the fibre distance along X, dividing Iy; at 90° it is
            ' the distance along Y, dividing Ix.
            OuterFiber_X = Outer_Fiber(0, Comb_Xc, Comb_Yc)
            OuterFiber_Y = Outer_Fiber(90, Comb_Xc, Comb_Yc)
        End If

        Comb_Sy = Comb_Iy / OuterFiber_X
        Comb_Sx = Comb_Ix / OuterFiber_Y

        ' Radius of gyration √(I/A). For the two-square example, Comb_rx = √(2.167/2) ≈ 1.04.
        Comb_rx = (Comb_Ix / Comb_Area) ^ 0.5
        Comb_ry = (Comb_Iy / Comb_Area) ^ 0.5

        ' Comb_Smin divides the minimum principal moment by the fibre distance measured at the
        ' strong principal angle.
        Dim Princ_C As Double = Outer_Fiber(Comb_PrincipalAngleStrong, Comb_Xc, Comb_Yc)
        Comb_Smin = Comb_Imin / Princ_C
        Comb_rmin = (Comb_Imin / Comb_Area) ^ 0.5
    End Sub

    ''' <summary>
    ''' Scans 91 angles from 0° to 90° in 1° steps, keeps the largest fibre distance and records its
    ''' angle in Comb_PrincipalAngleWeak, replacing the eigen result. Strict &gt; keeps the first
    ''' angle on ties. Example: a 2×2 square centred on its centroid gives 1 at 0° and √2 ≈ 1.414 at
    ''' 45°, so both fibres become 1.414 and the weak angle becomes 45.
    ''' </summary>
    Private Sub DetermineSymmetricalOuterFibers()
        OuterFiber_X = 0
        OuterFiber_Y = 0
        Dim Angle As Double = 0
        Do
            Dim IXY_OuterFiber As Double = Outer_Fiber(Angle, Comb_Xc, Comb_Yc)
            If IXY_OuterFiber > OuterFiber_X Then
                OuterFiber_X = IXY_OuterFiber
                Comb_PrincipalAngleWeak = Angle
            End If
            Angle += 1
        Loop Until Angle > 90
        ' The Y fibre is measured at 90° from the chosen angle, so the two distances belong to
        ' perpendicular directions.
        OuterFiber_Y = Outer_Fiber(Comb_PrincipalAngleWeak + 90, Comb_Xc, Comb_Yc)
    End Sub

    ' Used for the plastic section modulus determination, this routine places a neutral axis in the ClsRectangle_Collection and determines the areas above and below it
    Private Function RectangleAreasRelativePNA(ByVal RectCentroid As Double, ByVal Height As Double, ByVal RectArea As Double, ByVal PNA As Double) As RectangleAboveBelow
        ' Each rectangle is treated as spanning Centroid ± Height/2 along the axis, with its area
        ' spread evenly over that height.
        Dim TopY As Double = RectCentroid + Height * 0.5
        Dim BottomY As Double = RectCentroid - Height * 0.5
        Dim RectSections As New RectangleAboveBelow
        'Determine the areas of the rectangle above and below the PNA and their centroids
        If TopY > PNA AndAlso BottomY.IsGreaterThanOrEqual(PNA, 0.01) Then
            'The total area is above the PNA, assign all area to the area above and centroid will be the midpoint
            RectSections.AreaAbove = RectArea
            ' Fully above (bottom at or above the PNA within the 0.01 tolerance given to
            ' IsGreaterThanOrEqual): all area goes above, centred at mid-height.
            RectSections.CentroidAbove = (TopY + BottomY) * 0.5
        ElseIf TopY < PNA Then
            'The total area is below the PNA, assign all area to the area below and centroid will be the midpoint
            RectSections.AreaBelow = RectArea
            RectSections.CentroidBelow = (TopY + BottomY) * 0.5
        Else
            'The area goes both above and below the PNA, break it up into two areas
            RectSections.AreaAbove = RectArea * (TopY - PNA) / (TopY - BottomY)
            RectSections.CentroidAbove = (TopY + PNA) * 0.5
            RectSections.AreaBelow = RectArea * (PNA - BottomY) / (TopY - BottomY)
            RectSections.CentroidBelow = (PNA + BottomY) * 0.5
        End If
        Return RectSections
    End Function

    ''' <summary>
    ''' Returns 0 when any list is empty. Otherwise it bisects between the lowest and highest
    ''' rectangle centroid (not edge) until the areas on each side differ by at most 0.0001, or
    ''' until 1000 passes have run.
    ''' </summary>
    Private Function FindPNA(areas As List(Of Double), CentroidValues As List(Of Double), Heights As List(Of Double)) As Double
        'Function below finds the Y position for the plastic neutral axis for list that will be passed
        If Not (areas.HasItems AndAlso CentroidValues.HasItems) OrElse Not Heights.HasItems Then
            Return 0
        End If
        Dim CurrentPNA, AreaAbovePNA, AreaBelowNPA, UpperPNALimit, LowerPNALimit As Double
        Dim RectI_Abv_Bel As RectangleAboveBelow
        Dim Counter As Double = 0
        'Set the UpperYLimit and LowerYLimit starting positions
        LowerPNALimit = CentroidValues.Min
        UpperPNALimit = CentroidValues.Max
        Do
            CurrentPNA = (LowerPNALimit + UpperPNALimit) / 2  'Calculate the next PNA based on the bounds
            AreaAbovePNA = 0
            AreaBelowNPA = 0
            For I = 0 To areas.Count - 1
                RectI_Abv_Bel = Me.RectangleAreasRelativePNA(CentroidValues(I), Heights(I), areas(I), CurrentPNA)
                AreaAbovePNA += RectI_Abv_Bel.AreaAbove
                AreaBelowNPA += RectI_Abv_Bel.AreaBelow
            Next I
            ' More area above means the axis must rise, so the lower bound moves up; otherwise the
            ' upper bound comes down. Example: area 2 at 0 (height 1) and area 1 at 3 (height 1)
            ' converge on 0.25, where 0.5 + 1 = 1.5 lies on each side.
            If AreaAbovePNA > AreaBelowNPA Then
                LowerPNALimit = CurrentPNA
            Else
                UpperPNALimit = CurrentPNA
            End If
            Counter += 1
        Loop While (Math.Abs(AreaAbovePNA - AreaBelowNPA) > 0.0001 AndAlso Counter < 1000)
        Return CurrentPNA
    End Function

    ''' <summary>
    ''' Z = Σ A·|centroid − PNA| over each rectangle's parts above and below the axis. For the
    ''' example in FindPNA: 0.5·0.125 + 1.5·0.375 + 1·2.75 = 3.375.
    ''' </summary>
    Private Function PlasticSectionModulus(areas As List(Of Double), CentroidValues As List(Of Double), Heights As List(Of Double)) As Double
        Dim Zx As Double = 0
        Dim PNA As Double = FindPNA(areas, CentroidValues, Heights)
        Dim AboveBelow As RectangleAboveBelow
        For I = 0 To areas.Count - 1
            AboveBelow = Me.RectangleAreasRelativePNA(CentroidValues(I), Heights(I), areas(I), PNA)
            With AboveBelow
                Zx += .AreaAbove * Math.Abs(.CentroidAbove - PNA)
                Zx += .AreaBelow * Math.Abs(.CentroidBelow - PNA)
            End With
        Next
        Return Zx
    End Function

#Region "Outputs"

    'Sub updates the properties of the CS_Channel
    Public Sub SectionProperties(ByRef ShapeProps As Module_StrucShapes.ShapeProperties)
        ' Reanalyses first so the copied values match the current rectangles; Rz receives the
        ' minimum principal radius of gyration.
        Analyze()
        With ShapeProps
            'Assign
            .A.SquareInches.Value = Comb_Area
            .Ix.InchesToFourth.Value = Comb_Ix
            .Iy.InchesToFourth.Value = Comb_Iy
            .Sx.CubicInches.Value = Comb_Sx
            .Sy.CubicInches.Value = Comb_Sy
            .Rx.Inches.Value = Comb_rx
            .Ry.Inches.Value = Comb_ry
            .Rz.Inches.Value = Comb_rmin
            .Xc.Inches.Value = Comb_Xc
            .Yc.Inches.Value = Comb_Yc
            .Zx.CubicInches.Value = Comb_Zx
            .Zy.CubicInches.Value = Comb_Zy
        End With
    End Sub

    Public Function Sect_Prop_Table(Optional Show_X_Props As Boolean = True,
                                    Optional Show_Y_Props As Boolean = True) As ClsOutput_Collection
        ' These Parameter objects supply both the column headers and the formula notes printed
        ' under the table.
        Dim Par_Area As New Parameter("A", "Cross Sectional Area")
        Dim TotDX As New Parameter(Html.Subscript("D", "x"), "Dimension of the rectangle in X Dir")
        Dim TotDY As New Parameter(Html.Subscript("D", "y"), "Dimension of the rectangle in Y Dir")
        Dim TotXc As New Parameter(Html.Subscript("X", "c"), "Centroid of Rectangle in X Dir")
        Dim TotYc As New Parameter(Html.Subscript("Y", "c"), "Centroid of Rectangle in Y Dir")
        Dim Tot_Xc As New Parameter(Html.SubscriptDouble("X", "c", "Tot"), "Combined Centroid of Rectangle in X Dir")
        Dim Tot_Yc As New Parameter(Html.SubscriptDouble("Y", "c", "Tot"), "Combined Centroid of Rectangle in Y Dir")
        Dim Par_IxLoc As New Parameter(Html.SubscriptDouble("I", "x", "Loc"), $"Local X Axis Mom of Inertia: {TotDX}•{TotDY.Superscript("3")}/12")
        Dim Par_IyLoc As New Parameter(Html.SubscriptDouble("I", "y", "Loc"), $"Local Y Axis Mom of Inertia: {TotDY}•{TotDX.Superscript("3")}/12")
        Dim Par_IxTot As New Parameter(Html.SubscriptDouble("I", "x", "Tot"), $"Total X Axis Mom of Inertia: {Par_IxLoc}+{Par_Area}•({TotYc}-{Tot_Yc}){Html.Superscript("", "2")}")
        Dim Par_IyTot As New Parameter(Html.SubscriptDouble("I", "y", "Tot"), $"Total Y Axis Mom of Inertia: {Par_IyLoc}+{Par_Area}•({TotXc}-{Tot_Xc}){Html.Superscript("", "2")}")
        Dim TotSx As New Parameter(Html.SubscriptDouble("S", "x", "Tot"), $"Section Modulus: {PublicUnits.Unit.Volume.In_Cm.SendStrToForm(Comb_Sx, True, False)}")
        Dim TotSy As New Parameter(Html.SubscriptDouble("S", "y", "Tot"), $"Section Modulus: {PublicUnits.Unit.Volume.In_Cm.SendStrToForm(Comb_Sy, True, False)}")

        'Add the total parameters
        Dim DxList = Dx.ToListOfObject
        Dim DyList = Dy.ToListOfObject
        Dim XcList = Xc.ToListOfObject
        Dim YcList = Yc.ToListOfObject
        Dim IxList = Ix_loc.ToListOfObject
        Dim IyList = Iy_loc.ToListOfObject
        Dim IxTotList = Ix_Tot.ToListOfObject
        Dim IyTotList = Iy_Tot.ToListOfObject
        Dim AreaList = Area.ToListOfObject
        Dim DescList As New List(Of Object)(Desc)

        ' The Total row leaves dimension and local-inertia cells blank and fills in the combined
        ' centroid, area and total inertias.
        DescList.Add("Total")
        DxList.Add("")
        DyList.Add("")
        XcList.Add(Comb_Xc)
        YcList.Add(Comb_Yc)
        IxList.Add("")
        IyList.Add("")
        IxTotList.Add(Comb_Ix)
        IyTotList.Add(Comb_Iy)
        AreaList.Add(Comb_Area)

        ' The note for the section modulus follows the X properties when they are shown and
        ' otherwise the Y properties.
        Dim tot_Mid_Table As Parameter = If(Show_X_Props, TotSx, TotSy)
        Analyze()
        Dim Table As New Reports.Add.ClsTableData(Me, 0, "", Nothing, "", True, False, True)
        Table.Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, DescList)
        Table.Cols.AddCol(TotDX.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, DxList)
        Table.Cols.AddCol(TotDY.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, DyList)
        Table.Cols.AddCol(TotXc.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, XcList)
        Table.Cols.AddCol(TotYc.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, YcList)
        Table.Cols.AddCol(Par_Area.Parameter, "", PublicUnits.Unit.Area.In_Cm, 2, 1, AreaList)
        If Show_X_Props Then
            Table.Cols.AddCol(Par_IxLoc.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, IxList)
            Table.Cols.AddCol(Par_IxTot.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, IxTotList)
        End If
        If Show_Y_Props Then
            Table.Cols.AddCol(Par_IyLoc.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, IyList)
            Table.Cols.AddCol(Par_IyTot.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, IyTotList)
        End If

        Table.Notes.Add2Col(Par_Area, TotDX, TotDY, TotXc, TotYc, Par_IxLoc, Par_IyLoc, Par_IxTot, Par_IyTot, tot_Mid_Table)
        Table.Notes.AddLine("X & Y axis are local used for this calculation & may not correspond to global X & Y.")
        Table.Notes.AddLine("If a corrosion allowance specified it is applied to all exposed surfaces of the stiffener.")
        Return Table.Output(Nothing, True)
    End Function

#End Region

#Region "Find Min & Max Values"

    ''' <summary>
    ''' Returns the largest single-rectangle height (|low − high| = Dy), not the top Y coordinate,
    ''' using each rectangle's unrotated Dx and Dy; 0 is passed as the second argument to
    ''' MaxAtLeast.
    ''' </summary>
    Private Function Max_Y_Dim() As Double
        Return Me.MaxAtLeast(Function(x)
                                 Dim LowY As Double = x.Yc - x.Dy / 2
                                 Dim HighY As Double = x.Yc + x.Dy / 2
                                 Return Math.Abs(LowY - HighY)
                             End Function, 0)
    End Function

    ''' <summary>
    ''' Unlike Max_Y_Dim, this returns the highest top edge Yc + Dy/2 over all rectangles.
    ''' </summary>
    Public Function Max_Y_Dim1() As Double
        Return Me.MaxAtLeast(Function(x)
                                 Return x.Yc + x.Dy / 2
                             End Function, 0)
    End Function

    Public Function Min_Y_Dim() As Double
        Return Me.MinOrDefault(Function(x)
                                   Return x.Yc - x.Dy / 2
                               End Function, 0)
    End Function

    ''' <summary>
    ''' Largest single-rectangle width Dx, worked the same way as Max_Y_Dim.
    ''' </summary>
    Public Function Max_X_Dim() As Double
        Return Me.MaxAtLeast(Function(x)
                                 Dim LowX As Double = x.Xc - x.Dx / 2
                                 Dim HighX As Double = x.Xc + x.Dx / 2
                                 Return Math.Abs(LowX - HighX)
                             End Function, 0)
    End Function

    Public Function XList() As List(Of Double)
        Dim xValuesList As New List(Of Double)
        ' The first Count entries are the left edges and the next Count are the right edges, in
        ' collection order.
        xValuesList.AddRange(Me.Select(Function(Rect) Rect.Xc - Rect.Dx / 2))  'Add all low values
        xValuesList.AddRange(Me.Select(Function(Rect) Rect.Xc + Rect.Dx / 2))  'Add all high values
        Return xValuesList
    End Function

    Public Function YList() As List(Of Double)
        Dim yValuesList As New List(Of Double)
        yValuesList.AddRange(Me.Select(Function(Rect) Rect.Yc - Rect.Dy / 2))  'Add all low values
        yValuesList.AddRange(Me.Select(Function(Rect) Rect.Yc + Rect.Dy / 2))  'Add all high values
        Return yValuesList
    End Function

    ''' <summary>
    ''' Example: rectangles of 2×6 and 4×1 give Max_X_Dim 4 and Max_Y_Dim 6, so 6.
    ''' </summary>
    Public Function Max_Dim() As Double
        Return Math.Max(Max_X_Dim(), Max_Y_Dim())
    End Function

#End Region

    ' Calculates the maximum distance from the respective axis for each point in the list of corner points
    Private Function Outer_Fiber(ByVal Axis_Angle As Double, ByVal Comb_Xc As Double, ByVal Comb_Yc As Double) As Double
        'Build list of all four corners of the rectangle
        Dim ListPts As New List(Of Point2D)

        ' Every corner is shifted so the combined centroid becomes the origin; a clone of each
        ' shifted point goes into the list.
        For Each Col In Me.SelectMany(Function(rectangle) rectangle.Corner_Pts(), Function(rectangle, point1) point1)
            Col.X -= Comb_Xc
            Col.Y -= Comb_Yc
            ListPts.Add(Col.Clone)
        Next

        ' Rotate the shape relative to the shape's centroid
        ' The +/- 90 below is to give the x axis perpendecular rather than tangent to the circle top of the circle associated with the end of the axis
        Rotate_Pt2D_List(ListPts, New Point2D(0, 0), 90 - Axis_Angle)

        Return Extremes_Y_Pt2d_List(ListPts).Max
    End Function

    Public Sub Draw(ByRef vpd As Design, Optional Show_Princ_Axis As Boolean = True)
        vpd.Entities.Clear()
        If Me Is Nothing Then
            Exit Sub
        End If
        ' Only rectangles with positive Dx and Dy are drawn, each as a region rotated by its own
        ' angle.
        For Each rectangle As ClsRectangle In Me.Where(Function(rect) rect.Dx > 0 And rect.Dy > 0)
            Dim Reg As Region = Region.CreateRectangle(Plane.XY, rectangle.Xc, rectangle.Yc, rectangle.Dx, rectangle.Dy, rectangle.Angle_Rad, True)
            vpd.Entities.Add(Reg, "Default")
        Next

        If Show_Princ_Axis Then
            'Below is code to show that principal axis
            Dim MaxLength As Double = Outer_Fiber(Comb_PrincipalAngleWeak, Comb_Xc, Comb_Yc)
            Dim PrincipalAngleRad As Double = Comb_PrincipalAngleWeak * Math.PI / 180
            Dim pt1 = New Point2D(Comb_Xc + 1.2 * MaxLength * Math.Cos(PrincipalAngleRad), Comb_Yc + 1.2 * MaxLength * Math.Sin(PrincipalAngleRad))
            Dim pt2 = New Point2D(Comb_Xc - 1.2 * MaxLength * Math.Cos(PrincipalAngleRad), Comb_Yc - 1.2 * MaxLength * Math.Sin(PrincipalAngleRad))
            Dim PrincipalLine As New Line(Plane.XY, pt1, pt2)
            vpd.Entities.Add(PrincipalLine)
        End If

        vpd.ZoomFit()
        vpd.Invalidate()
    End Sub

    ' The routine ConsoleWriteline below is for test purposes only in order to see the calculation for each ClsRectangle_Collection object    
    Private Sub ConsoleWriteline(Optional Units As String = "ENGLISH")
        For I = 0 To Me.Count - 1
            With Me(I)
                Dim str_Index As String = "Index = " & I.ToString
                Dim str_A1 As String = " Dx = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(.Dx, Units, False, False, "", False)
                Dim str_B1 As String = " Dy = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(.Dy, Units, False, False, "", False)
                Dim str_Xc1 As String = " Xc = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(.Xc, Units, False, False, "", False)
                Dim str_Yc1 As String = " Yc = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(.Yc, Units, False, False, "", False)
            End With
        Next
    End Sub

    'This adds shell sections to create a cylinder
    Public Sub Create_Cylinder(OD As Double, t As Double, Incl_Shell As List(Of Object))
        Dim Num As Integer = Incl_Shell.Count
        Dim Ang_Inc As Double = 360 / Num
        Dim rad As Double = (OD / 2) - t / 2
        Dim Lngth As Double = 2 * Math.PI * rad / Num
        For I As Integer = 0 To Num - 1
            If CBool(Incl_Shell(I)) Then
                Dim Ang_Cur As Double = I * Ang_Inc + Ang_Inc / 2
                Dim Ang_Rad = ToRadians(Ang_Cur)
                Dim Desc As String = $"Cyl @ {Ang_Cur} Deg"
                ' cos(−a) and −sin(−a) reduce to cos a and sin a, so the centre sits at angle
                ' Ang_Cur on the mid-thickness circle.
                AddRect(Desc, t, Lngth, rad * Math.Cos(-Ang_Rad), -rad * Math.Sin(-Ang_Rad), Ang_Cur, False)
            End If
        Next
        Analyze()
    End Sub

    ''' <summary>
    ''' Each rectangle contributes b·t³/3, with t its smaller side and b its larger. Example: 6 ×
    ''' 0.5 gives 6·0.125/3 = 0.25.
    ''' </summary>
    Public Function AISCTorsionalConstantJforOpenShapes() As Double
        Return (From Rect In Me
                Let t = Math.Min(Rect.Dx, Rect.Dy)
                Let b = Math.Max(Rect.Dx, Rect.Dy)
                Select b * t ^ 3 / 3).Sum()     'Calculate aisc simplified j calc J = [1/3]∑bt^3
    End Function

    Public Function Corner_Pts() As IEnumerable(Of Point2D)
        Return Me.SelectMany(Function(Rect)
                                 Return Rect.Corner_Pts()
                             End Function)
    End Function

    ''' <summary>
    ''' Each corner's distance from the combined centroid times |cos(angle difference)|. With
    ''' IsMajor it is the projection onto the PrincipalAngle direction; otherwise 90° is added,
    ''' giving the projection onto the perpendicular. Example: angle 0 and a corner at (3, 4) from
    ''' the centroid give 3 when IsMajor and 4 otherwise. It uses the centroid from the last
    ''' Analyze.
    ''' </summary>
    Public Function OuterFiber(PrincipalAngle As Units.Angular, IsMajor As Boolean)    ' Returns outer fiber value for the section based on the provided angle
        'Build a list of Point2D for each item in the collection
        Dim Pt2D_List As IEnumerable(Of Point2D) = Corner_Pts()
        Dim OuterFiberList As New List(Of Double)
        For Each Pt As Point2D In Pt2D_List    'Calculate the distance of each point
            Dim delX As Double = Pt.X - Comb_Xc
            Dim delY As Double = Pt.Y - Comb_Yc
            Dim AngleC As Double = Math.Atan2(delY, delX)
            Dim AngleAdjust As Double = If(IsMajor, 0, Math.PI / 2)
            OuterFiberList.Add(((delX ^ 2 + delY ^ 2) ^ 0.5) * Abs(Math.Cos(PrincipalAngle.Radians.Value - AngleC + AngleAdjust)))
        Next
        'Find the maximum outer fiber value
        Return OuterFiberList.Max
    End Function
End Class
