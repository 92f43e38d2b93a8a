' Models a lug in which a trunnion pipe of diameter Dt, wall Tt and length Lt projects from each
' side of an attachment cylinder and ends in a plate. The plate has a lifting hole Dh, an upper
' radius Radius and a lower radius Rlwr, with their centers Hl apart. The constructor sets
' starting dimensions, Validate checks Hl and Rlwr against Dt/2 and the weld sizes, and FileIO
' keys every parameter by Id. Entities builds one side's solids at +X, mirrors them across the YZ
' plane, adds the cylinder and shackles, transforms everything, and can append the entities from
' Entities_Dimension. LugSlope supplies the tangent angle shared by the plate outline and
' WidthLeft/WidthRight, and CantileverLength (Hl − Dt/2) feeds DistFromBase and Cheek_Width.
Imports devDept.Eyeshot.Entities
Imports ZalsaDex
Imports ZalsaDex.EnumExtensions
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units
Imports Eyeshot = devDept.Eyeshot.Entities
Imports EyeGeom = devDept.Geometry
''' <summary>
''' Class for the configuration of a Lug with an attachment type of Trunnion
''' </summary>
''' <remarks></remarks>
<Serializable> _
Public Class ClsConfig_Trun
    Inherits LugBase

#Region "Properties"

    ''' <summary>See Base class for comments.</summary>
    Public Overrides ReadOnly Property DistHoleToBase() As Double
        Get
            ' The distance runs from the hole center to the top of the pipe, so it is the same Hl
            ' − Dt/2 as CantileverLength and Lunbraced; with the constructor values 10 − 6.625/2 =
            ' 6.6875 in.
            Return Hl.Inches - Dt.Inches / 2
        End Get
    End Property


    ''' <summary>
    ''' See base class definition for comments.
    ''' </summary>
    ''' <remarks>
    ''' For Attachment cylinder configurations, the pipe cross-section is aligned with global y-axis at theta = 0
    ''' </remarks>
    Public Overrides ReadOnly Property StackRotation As EyeGeom.Vector3D
        Get
            ' A fixed rotation that does not depend on any dimension of this configuration.
            Return New EyeGeom.Vector3D(0, 90, -90)
        End Get
    End Property

    ''' <summary>Lower Radius of Lug:  Radius of circle that makes the lower portion of the attachment eye</summary>
    Protected _Rlwr As ZalsaDex.Units.Length
    ''' <summary>See ReadOnly _Rlwr.</summary>
    Public ReadOnly Property Rlwr() As ZalsaDex.Units.Length
        Get
            ' There is no setter, so callers change the value through the object's Inches member
            ' rather than replacing it.
            Return _Rlwr
        End Get
    End Property

    ''' <summary>
    ''' Backing field for Hl, filled through the property setter in the constructor.
    ''' </summary>
    Private _Hl As ZalsaDex.Units.Length
    ''' <summary>See Base class for comments.</summary>
    Public Overrides Property Hl() As ZalsaDex.Units.Length
        Set(ByVal Length As ZalsaDex.Units.Length)
            _Hl = Length
        End Set
        Get
            Return _Hl
        End Get
    End Property
#End Region

#Region "Constructors"

    ''' <summary>Define the parameters common to all Lugs.</summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of ZalsaDex.IEntry)
        Get
            ' A new array is built on every read, so it always lists the current Length objects,
            ' including Rlwr and Hl created in the constructor.
            Return {CheekPlateButtonUI, AttachCylinderUI, Dt, Rlwr, Tt, Lt, Radius, Dh, T, Hl,
                    Twa, AllowLocalStressOverride, AllowLocalStressUser, LocalStressBasisUI}
        End Get
    End Property

    ''' <summary>Create a new Lug configured as a trunnion.</summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The interpolated prompt text is built once, here, from Dt and Tw as they stand at
        ' construction. The visibility lambda reads x.Loads each time it runs, so it sees the
        ' collection assigned later in this constructor.
        _Rlwr = New ZalsaDex.Units.Length(Me, Html.Subscript("R", "lwr"), "Lower Radius of Lug",
                                                 $"Enter the Radius of the lower portion of the lug that attaches to the trunnion pipe.  This radius must be ≥ {Dt}/2+{Tw}",
                                                 PublicConst.Sign.Positive, "Rlwr") With {
                                                 .SetVisibility = Function(x As ClsConfig_Trun) PublicConst.IsLiftSys OrElse x.Loads.IsLoad}

        ' Goes through the Hl setter into _Hl, with the same visibility rule as Rlwr.
        Hl = New ZalsaDex.Units.Length(Me, Html.Subscript("H", "l"), "Dist from Hole Ctr to Pipe Ctr",
                                               "Enter the distance from the center of the lifting hole to the center of the trunnion pipe.",
                                               PublicConst.Sign.Positive, "Hl") With {
                                               .SetVisibility = Function(x As ClsConfig_Trun) PublicConst.IsLiftSys OrElse x.Loads.IsLoad}

        ' These two fields are what CylinderAxisWRC and AttachAxisWRC return: the cylinder axis
        ' along y and the attachment axis along x.
        _CylinderAxisWRC = Axes.y
        _AttachAxisWRC = Axes.x

        ' Define the Selection Information
        '------------------------------------------------------------
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "Trunnion",
            .ToolTip = "Trunnion pipes attached to the cylinder with end plates with an eye that allows a shackle to be attached.",
            .ImageSource = "/Resources/Config/Lug_Cylinder_Trunnion.png"}

        ' FileIO prefixes every key with this Id, so changing it would stop matching keys written
        ' under the old value.
        Id = "Lug_Cylinder_Trunnion" 'Trunnion
        SoloPostID = 14 'Solo Post ID used to uniquely identify the configuration

        '********************************************************************************************************
        '                               Define the Key Variables for the Lug Configuration
        '********************************************************************************************************
        AnalysisType = LugAnalysisTypes.Pipe

        ' Clear any loads from earlier 
        Loads = New ClsPtLoad_Collection


        AttachmentType = "Cylinder"

        AttachCylinder = New ClsAttachCylinder(True, True)

        ' Dt must be set before Rlwr, because Rlwr is derived from it: 6.625/2 + 1 = 4.3125 in.
        ' FileIO passes other literals (Dt 10.75, Rlwr 7, Lt 12, Hl 6).
        Lt.Inches.Value = 9
        Dt.Inches.Value = 6.625
        Tt.Inches.Value = 0.5
        Rlwr.Inches.Value = Dt.Inches / 2 + 1

        ' With these values Validate's Rlwr check needs 4.3125 > 3.3125 + Twa. The no-cheek Hl
        ' check needs 10 > 3.3125 + Dh/2 + Twa.
        Hl.Inches.Value = 10

        '***********************************************************************
        '                Initialize any variables
        '************************************************************************
        DisableValidation = False

    End Sub
#End Region

#Region "Analysis Results"

    ''' <summary>Text modified by the class to describe the Local Attachment Stress Calculation</summary>
    ''' <returns>Text identifying the local stress location</returns>
    ''' <remarks>This was implemented as a function because WRC-107 does not discuss a number of WRC-537 options</remarks>
    Public Overrides Function DescAttach() As String

        ' A fixed label; it does not change with LocalStressBasis.
        Return "Local Stress for Trunnion"

    End Function

    Public Overrides ReadOnly Property CalculateStressInStiffener As Boolean
        Get
            ' Stiffener stress is calculated for every stiffener type except "Stiffening Ring".
            Return Not Stiffeners.StiffType.In("Stiffening Ring")
        End Get
    End Property

    Protected Overrides ReadOnly Property IsLocalStressVisible As Boolean
        Get
            ' Local stress is always shown for this configuration, whatever the load state.
            Return True
        End Get
    End Property
#End Region

#Region "Lug Geometry"

    Public Overrides ReadOnly Property LineModulusRepad As ClsLineModulus
        Get
            ' The repad section is a circle whose diameter is Dt plus the repad's radial width on
            ' both sides. For example, Dt 6.625 and width 2 give 10.625 in. It is paired with the
            ' repad weld Rwld.
            Dim Factor As Length = AttachCylinder.RadialWidth
            Dim Dx As New Length(Me, "D", $"Diameter: {Dt}+2•{Factor}", Nothing, PublicConst.Sign.Any, "LineModulusRepad") With {
                .SetDefaultValue = Length.[From].Inches(Dt.Inches + 2 * Factor.Inches)}
            Return New ClsLineModulus("Circle", Dx, AttachCylinder.Rwld, Axes.z, Axes.y, Axes.x)
        End Get
    End Property

    Public Overrides ReadOnly Property LineModulusAttach As ClsLineModulus
        Get
            ' The attachment section is the bare pipe circle of diameter Dt with weld Twa, using
            ' the same axis order as the repad modulus.
            Return New ClsLineModulus("Circle", Dt, Twa, Axes.z, Axes.y, Axes.x)
        End Get
    End Property

    Public Overrides ReadOnly Property CylinderAxisWRC() As Axes
        Get
            ' Set once in the constructor.
            Return _CylinderAxisWRC
        End Get
    End Property

    Public Overrides ReadOnly Property AttachAxisWRC() As Axes
        Get
            ' Set once in the constructor.
            Return _AttachAxisWRC
        End Get
    End Property

    ''' <summary>
    ''' The pipe axis is global Y. The weak and strong axes below are X and Z, matching the way
    ''' Entities builds the pipe along X and the plate in the YZ plane.
    ''' </summary>
    Public Overrides ReadOnly Property AxisAxial() As EyeGeom.Vector3D
        Get
            Return EyeGeom.Vector3D.AxisY
        End Get
    End Property

    Public Overrides ReadOnly Property AxisWeak() As EyeGeom.Vector3D
        Get
            Return EyeGeom.Vector3D.AxisX
        End Get
    End Property

    Public Overrides ReadOnly Property AxisStrong() As EyeGeom.Vector3D
        Get
            Return EyeGeom.Vector3D.AxisZ
        End Get
    End Property

    ''' <summary>Length used for both sides of the attachment when calculating the attachment</summary>
    Public Overrides ReadOnly Property AttachCirc As Length
        Get
            ' AttachCirc and AttachLong both use the pipe diameter Dt, each under its own name.
            Return Dt.CopyTo(Me, "AttachCirc")
        End Get
    End Property

    ''' <summary>Length used when calculating out of plane buckling of the supported pipe (axial-strong direction)</summary>
    Public Overrides ReadOnly Property AttachLong As Length
        Get
            Return Dt.CopyTo(Me, "AttachLong")
        End Get
    End Property

    ''' <summary>
    ''' See base class definition for comments.
    ''' </summary>
    ''' <remarks>Length is measured from outside edge of hole to centerline of trunnion.</remarks>
    Public Overrides ReadOnly Property Lunbraced() As Length
        Get
            ' A new Length is built on each read with default Hl − Dt/2, the same value as
            ' CantileverLength. For example, 10 − 3.3125 = 6.6875 in.
            Dim Unbraced _
                = New Length(Me, Html.Subscript("L", "unb"), $"Unbraced Length: {Hl}-{Dt.Inches}/2", Nothing,
                             PublicConst.Sign.Any, "Lunbraced") With {
                             .SetDefaultValue = Length.[From].Inches(Hl.Inches - Dt.Inches / 2)}
            Return Unbraced
        End Get
    End Property

    ''' <summary>See base class definition for comments.</summary>
    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation,
                                                 Chg_vpLug As ClsEntityChange_Collection,
                                                 TextSize As Single) As devDept.Eyeshot.EntityList
        ' Created outside the Try so that, if a step throws, the caller still gets the dimensions
        ' built so far.
        Dim L As New devDept.Eyeshot.EntityList

        Try
            Dim X As Double

            ' All dimensions sit in a YZ plane just outside the plate. The plate's outer face is
            ' at Dcyl/2 + Lt, and TcValue plus 0.001 is added to that. For example, Dcyl 48 and Lt
            ' 9 give 33 + TcValue + 0.001.
            X = Dcyl.Inches / 2 + Lt.Inches + TcValue + 0.001

            ' The Radius and Dh dimensions are drawn at the hole center (y = 0).
            L.Add(ZalsaDex.DimensionRadius.Create(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, 0, 0), Radius.Inches,
                                                       PublicUnits.Unit.Length.In_mm, "R", False, 225,
                                                       LugShiftRotate, TextSize,
                                                       Radius.Inches * 2), "Dimensions")

            Dim d As New DimensionDiameter
            L.Add(d.Create(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, 0, 0), Dh.Inches, PublicUnits.Unit.Length.In_mm, "Dh", False,
                           245,
                           LugShiftRotate, TextSize,
                           Radius.Inches * 2), "Dimensions")

            ' The Rlwr and Dt dimensions are drawn at the pipe center, Hl below the hole.
            L.Add(ZalsaDex.DimensionRadius.Create(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, -Hl.Inches, 0),
                                                       Rlwr.Inches,
                                                       PublicUnits.Unit.Length.In_mm, "Rlwr", False, 25, LugShiftRotate,
                                                       TextSize,
                                                       Rlwr.Inches * 1.5), "Dimensions")

            Dim dd As New DimensionDiameter
            L.Add(dd.Create(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, -Hl.Inches, 0), Dt.Inches, PublicUnits.Unit.Length.In_mm,
                            "Dt",
                            False, 40,
                            LugShiftRotate, TextSize,
                            Rlwr.Inches * 1.5), "Dimensions")

            ' The vertical Hl dimension spans from the hole center down to the pipe center.
            Dim H1Pt1 = New EyeGeom.Point3D(X, 0, 0)
            Dim H1Pt2 = New EyeGeom.Point3D(X, -Hl.Inches, 0)

            L.Add(ZalsaDex.DimensionVertical.Create(EyeGeom.Plane.YZ, H1Pt1, H1Pt2, Hl.Inches, PublicUnits.Unit.Length.In_mm, "Hl",
                                                         LugShiftRotate, TextSize, 1.5 * Rlwr.Inches, True, True), "Dimensions")

            ' The two points straddle the pipe wall at its lowest z. With Dt 6.625 and Tt 0.5 they
            ' sit at z = −2.8125 and −3.3125.
            Dim l1ePt1 = New EyeGeom.Point3D(X, -Hl.Inches, -(0.5 * Dt.Inches.Value - Tt.Inches))
            Dim l1ePt2 = New EyeGeom.Point3D(X, -Hl.Inches, -0.5 * Dt.Inches.Value)

            L.Add(ZalsaDex.DimensionHorizontal.Create(EyeGeom.Plane.YZ, l1ePt2, l1ePt1, Tt.Inches, PublicUnits.Unit.Length.In_mm, "Tt",
                                                           LugShiftRotate, TextSize, -Dt.Inches.Value * 0.75, True, True, False, True), "Dimensions")

            ' The outer and inner pipe circles are placed on the dimension layer so the wall that
            ' Tt measures is visible.
            Dim cir1e = New Circle(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, -Hl.Inches.Value, 0), Dt.Inches.Value / 2)
            Dim cir2e = New Circle(EyeGeom.Plane.YZ, New EyeGeom.Point3D(X, -Hl.Inches.Value, 0),
                                   Dt.Inches.Value / 2 - Tt.Inches)
            L.Add(cir1e, "Dimensions")
            L.Add(cir2e, "Dimensions")

            ' Lt is drawn in the XY plane, from the cylinder surface at Dcyl/2 out to the plate's
            ' outer face.
            Dim l1Pt1 = New EyeGeom.Point3D(Dcyl.Inches / 2, -Hl.Inches, 0)
            Dim l1Pt2 = New EyeGeom.Point3D(Dcyl.Inches / 2 + Lt.Inches, -Hl.Inches, 0)

            L.Add(ZalsaDex.DimensionHorizontal.Create(EyeGeom.Plane.XY, l1Pt2, l1Pt1, Lt.Inches, PublicUnits.Unit.Length.In_mm, "Lt",
                                                           LugShiftRotate, TextSize, -Dt.Inches * 1.35, True, True, False, True), "Dimensions")

            ' T spans the plate from its inner face (outer face − T) to the outer face.
            Dim l2Pt1 = New EyeGeom.Point3D(Dcyl.Inches / 2 + Lt.Inches - T.Inches, -Hl.Inches, 0)
            Dim l2Pt2 = New EyeGeom.Point3D(Dcyl.Inches / 2 + Lt.Inches, -Hl.Inches, 0)

            L.Add(ZalsaDex.DimensionHorizontal.Create(EyeGeom.Plane.XY, l2Pt1, l2Pt2, T.Inches, PublicUnits.Unit.Length.In_mm, "T",
                                                           LugShiftRotate, TextSize, -Dt.Inches * 1, True, True, False, True), "Dimensions")

            Entities_Dimension = L
        Catch ex As Exception

            ' Any exception is swallowed and the partial list is returned.
            Entities_Dimension = L

        End Try

    End Function

    ''' <summary>See base class definition for comments.</summary>
    Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double,
                                       Rotation_Angle As Double, Rotation_Vector As EyeGeom.Vector3D, Rotation_Pt As EyeGeom.Point3D,
                                       LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection,
                                       TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As devDept.Eyeshot.EntityList
        ' Nothing is drawn unless the lug carries loads or this is a lift system. In that case an
        ' empty list is returned.
        If Not (Loads.IsLoad) And Not (IsLiftSys) Then Return New devDept.Eyeshot.EntityList
        ' A shared scratch array: each section below overwrites the entries it needs, so values do
        ' not carry over between sections.
        Dim arrpoint(0 To 20) As EyeGeom.Point3D
        Dim LugProfile As New devDept.Eyeshot.EntityList
        Try
            ' The hole center on the plate's outer face. The plate then extrudes back by T toward
            ' the cylinder.
            Dim l1Ptb As New EyeGeom.Point3D(Dcyl.Inches / 2 + Lt.Inches, 0, 0)
            Dim lugSloper = LugSlope()
            ' LugSlope is NaN when |Rlwr − Radius| > Hl, because no tangent line exists. This
            ' method then returns Nothing, not an empty list.
            If Double.IsNaN(lugSloper) Then Return Nothing

            Dim sinTheta = Math.Sin(lugSloper)
            Dim cosTheta = Math.Cos(lugSloper)

            ' The pipe center, Hl below the hole center in −Y.
            Dim l1ctr As EyeGeom.Point3D = l1Ptb + (New EyeGeom.Point3D(0, -Hl.Inches, 0))
            ' Points 0 and 1 and points 2 and 4 are where the two common tangent lines touch the
            ' hole circle and the lower circle; point 3 is the bottom of the lower circle. With
            ' Radius 2, Rlwr 4.3125 and Hl 10, the hole-side touch points sit at y = +0.4625 and z
            ' = ±1.946 from the hole center.
            arrpoint(0) = RelativePoint(l1Ptb, 0, Radius.Inches.Value * sinTheta, Radius.Inches.Value * cosTheta)
            arrpoint(1) = RelativePoint(l1Ptb, 0, Radius.Inches.Value * sinTheta, -Radius.Inches.Value * cosTheta)
            arrpoint(2) = RelativePoint(l1ctr, 0, Rlwr.Inches * sinTheta, -Rlwr.Inches * cosTheta)
            arrpoint(3) = RelativePoint(l1ctr, 0, -Rlwr.Inches, 0)
            arrpoint(4) = RelativePoint(l1ctr, 0, Rlwr.Inches * sinTheta, Rlwr.Inches * cosTheta)

            ' The outline is closed in order: arc about the hole from point 0 to point 1, tangent
            ' line down, three-point arc under the pipe, and tangent line back to point 0.
            Dim l1eArc As New List(Of ICurve) From {
                New Eyeshot.Arc(l1Ptb, arrpoint(0), arrpoint(1)),
                New Eyeshot.Line(arrpoint(1), arrpoint(2)),
                New Eyeshot.Arc(arrpoint(2), arrpoint(3), arrpoint(4), False),
                New Eyeshot.Line(arrpoint(4), arrpoint(0))}

            Dim l1eCur As New Eyeshot.CompositeCurve(l1eArc)
            ' Extruding along −X gives the plate its thickness from the outer face inward.
            Dim l1eSol As Solid = New Eyeshot.Region(l1eCur).ExtrudeAsSolid(New EyeGeom.Vector3D(-T.Inches, 0, 0), 0.01)

            Dim l1eCir As New Eyeshot.Circle(EyeGeom.Plane.YZ, l1Ptb, Dh.Inches / 2)
            Dim l1eReg As New Eyeshot.Region(l1eCir)
            ' The lifting hole is cut through the full plate thickness.
            l1eSol.ExtrudeRemove(l1eReg, New EyeGeom.Vector3D(-T.Inches, 0, 0), 0.01, True)
            LugProfile.Add(l1eSol, "Lug")

            ' These start as empty solids so the mirror steps later always have an object to work
            ' with, even when no cheek plates or welds are built.
            Dim c1eSol1 As Solid = New Solid
            Dim c1eSol2 As Solid = New Solid
            Dim wldSol1 As Solid = New Solid
            Dim wldSol2 As Solid = New Solid

            If IsCheekValid() Then ' Cheek plates defined
                ' Build Cheek plates
                '-------------------
                Dim c1Circ As New Eyeshot.Circle(EyeGeom.Plane.YZ, l1Ptb, CheekPlate.Dc.Inches / 2)
                ' The first cheek plate is a disk of diameter Dc extruded outward by Tc from the
                ' outer face, with the same Dh hole removed.
                Dim c1eCur1 As New Eyeshot.CompositeCurve(c1Circ)
                c1eSol1 = New Eyeshot.Region(c1eCur1).ExtrudeAsSolid(New EyeGeom.Vector3D(CheekPlate.Tc.Inches, 0, 0), 0.01)
                Dim l1ePipe As New Eyeshot.Region(l1eCir)
                c1eSol1.ExtrudeRemove(l1ePipe, New EyeGeom.Vector3D(CheekPlate.Tc.Inches, 0, 0), 0.01, True)

                ' The clone is shifted by −(T + Tc) so it sits against the inner face. For
                ' example, T 0.5 and Tc 0.5 move it 1.0 in.
                c1eSol2 = c1eSol1.Clone
                c1eSol2.Translate(-T.Inches - CheekPlate.Tc.Inches, 0, 0)

                LugProfile.Add(c1eSol1, "Cheek Plates")
                LugProfile.Add(c1eSol2, "Cheek Plates")

                ' Build Cheek Weld
                '------------------------------
                If CheekPlate.Twc.Inches > 0 Then

                    ' Define the points which mark the sides of the welds
                    arrpoint(11) = RelativePoint(l1Ptb, 0, 0, CheekPlate.Dc.Inches / 2)
                    ' The triangle has one leg of Twc up the plate face and one of Twc along the
                    ' cheek rim, starting at the cheek edge. Revolving it about the hole axis
                    ' gives a fillet around the cheek plate.
                    arrpoint(12) = RelativePoint(arrpoint(11), 0, 0, CheekPlate.Twc.Inches)
                    arrpoint(13) = RelativePoint(arrpoint(11), CheekPlate.Twc.Inches, 0, 0)

                    ' Create the curves which bound the weld
                    Dim c1aCurves As New List(Of ICurve)
                    With c1aCurves
                        .Clear()
                        .Add(New Eyeshot.Line(arrpoint(11), arrpoint(12)))
                        .Add(New Eyeshot.Line(arrpoint(12), arrpoint(13)))
                        .Add(New Eyeshot.Line(arrpoint(13), arrpoint(11)))
                    End With
                    Dim c1aCur As New Eyeshot.CompositeCurve(c1aCurves)
                    wldSol1 = New Eyeshot.Region(c1aCur).RevolveAsSolid(0, 2 * Math.PI, EyeGeom.Vector3D.AxisX, l1Ptb,
                                                                        50, 0.05)

                    ' Rotating half a turn about Y through the plate's mid-thickness carries the
                    ' weld to the inner cheek plate. The revolved ring is symmetric in z, so the
                    ' flip in z has no effect.
                    wldSol2 = wldSol1.Clone
                    Dim l1eaCenter As New EyeGeom.Point3D(l1Ptb.X - T.Inches / 2, l1Ptb.Y, l1Ptb.Z)
                    wldSol2.Rotate(Math.PI, EyeGeom.Vector3D.AxisY, l1eaCenter)

                    LugProfile.Add(wldSol1, "Welds")
                    LugProfile.Add(wldSol2, "Welds")
                End If
            End If

            ' Build Cylinder
            '----------------
            Dim cylSol As New Solid
            ' The pipe starts on the cylinder axis (x = 0), level with the pipe center.
            Dim cyl1Center As New EyeGeom.Point3D(0, -Hl.Inches, 0)
            ' The circle is only used inside the next block, which also requires Dt > 0.
            Dim cy1Circ As Eyeshot.Circle = If(Dt.Inches.Value > 0, New Eyeshot.Circle(EyeGeom.Plane.YZ, cyl1Center, Dt.Inches.Value / 2), Nothing)
            If Dt.Inches.Value > 0 And Lt.Inches > 0 And Tt.Inches > 0 Then
                ' The tube runs from x = 0 to the plate's inner face with bore Dt − 2Tt. With Dcyl
                ' 48, Lt 9, T 0.5 and Dt 6.625, it runs to x = 32.5 with a 5.625 in bore.
                Dim cylDt = Dt.Inches.Value - 2 * Tt.Inches
                Dim cylDx = Dcyl.Inches / 2 + Lt.Inches - T.Inches
                Dim cy1Header As New Eyeshot.CompositeCurve(cy1Circ)
                cylSol = New Eyeshot.Region(cy1Header).ExtrudeAsSolid(New EyeGeom.Vector3D(cylDx, 0, 0), 0.01)
                Dim CylDt2 As New Circle(EyeGeom.Plane.YZ, cyl1Center, cylDt / 2)
                Dim reg3e1 As New Eyeshot.Region(CylDt2)
                cylSol.ExtrudeRemove(reg3e1, New EyeGeom.Vector3D(cylDx, 0, 0), 0.01, True)

                ' Trim the pipe end to the outside of the attachment cylinder
                Dim cylCutRadius As Double = Dcyl.Inches / 2
                ' A cylinder of the attachment's outer radius, with its axis along Y and extruded
                ' across the pipe's full height Dt, removes the pipe portion inside the shell.
                ' This leaves the pipe end shaped to the cylinder surface.
                Dim cylCutCirc As New Circle(EyeGeom.Plane.XZ, New EyeGeom.Point3D(0, -Hl.Inches + Dt.Inches / 2, 0), cylCutRadius)
                Dim cylCutCur As New Eyeshot.CompositeCurve(cylCutCirc)
                Dim cylCutReg As New Eyeshot.Region(cylCutCur)
                cylSol.ExtrudeRemove(cylCutReg, New EyeGeom.Vector3D(0, -Dt.Inches, 0), 0.01, True)
                LugProfile.Add(cylSol, "Pipe")
            End If

            ' Build Repad
            '------------
            Dim repadWidth As CommonUnit = AttachCylinder.RadialWidth.Inches
            Dim attachWldSol As New Solid
            Dim repadSol As New Solid
            ' The repad is only built when a repad is set, Dt is positive and the radial width is
            ' positive.
            If IsRepad And Dt.Inches > 0 And repadWidth > 0 Then
                ' With Dcyl 48, width 2 and Dt 6.625, the span is 52 and the length is 12.625. The
                ' extra 2 in makes the ring reach 1 in past the patch on each side, so the trim
                ' below sets the ends.
                Dim repadSpan As Double = Dcyl.Inches + repadWidth * 2
                Dim repadLength As Double = Dt.Inches.Value + repadWidth * 2 + 2
                Dim repadStart As New EyeGeom.Point3D(cyl1Center.X, cyl1Center.Y - repadLength / 2, cyl1Center.Z)
                ' The repad starts as a ring of thickness Rt around the outer surface of the
                ' cylinder, centered in Y on the pipe.
                Dim repadOuterCirc As New Eyeshot.Circle(EyeGeom.Plane.XZ, repadStart, Dcyl.Inches / 2 + Rt.Inches)
                Dim repadOuterCur As New Eyeshot.CompositeCurve(repadOuterCirc)
                repadSol = New Eyeshot.Region(repadOuterCur).ExtrudeAsSolid(New EyeGeom.Vector3D(0, repadLength, 0), 0.01)
                Dim repadInnerCirc As New Eyeshot.Circle(EyeGeom.Plane.XZ, repadStart, Dcyl.Inches / 2)
                Dim repadInnerCur As New Eyeshot.CompositeCurve(repadInnerCirc)
                Dim repadInnerReg As New Eyeshot.Region(repadInnerCur)
                repadSol.ExtrudeRemove(repadInnerReg, New EyeGeom.Vector3D(0, repadLength, 0), 0.01, False)

                ' Remove the half of the ring that is away from the trunnion
                arrpoint(0) = New EyeGeom.Point3D(0, cyl1Center.Y - repadLength / 2, repadSpan / 2)
                arrpoint(1) = RelativePoint(arrpoint(0), -repadSpan / 2, 0, 0)
                arrpoint(2) = RelativePoint(arrpoint(1), 0, 0, -repadSpan)
                arrpoint(3) = RelativePoint(arrpoint(2), repadSpan / 2, 0, 0)
                Dim repadHalfCurves As New List(Of ICurve) From {
                    New Eyeshot.Line(arrpoint(0), arrpoint(1)),
                    New Eyeshot.Line(arrpoint(1), arrpoint(2)),
                    New Eyeshot.Line(arrpoint(2), arrpoint(3)),
                    New Eyeshot.Line(arrpoint(3), arrpoint(0))}
                Dim repadHalfCur As New Eyeshot.CompositeCurve(repadHalfCurves)
                Dim repadHalfReg As New Eyeshot.Region(repadHalfCur)
                repadSol.ExtrudeRemove(repadHalfReg, New EyeGeom.Vector3D(0, repadLength, 0), 0.01, False)

                ' Shape the ends of the repad around the pipe
                arrpoint(0) = New EyeGeom.Point3D(0, cyl1Center.Y - repadLength / 2, 0)
                arrpoint(1) = RelativePoint(arrpoint(0), 0, 0, -repadSpan / 2)
                arrpoint(2) = RelativePoint(arrpoint(1), 0, repadLength, 0)
                arrpoint(3) = RelativePoint(arrpoint(2), 0, 0, repadSpan / 2)
                arrpoint(4) = RelativePoint(cyl1Center, 0, Dt.Inches.Value / 2 + repadWidth, 0)
                arrpoint(5) = RelativePoint(cyl1Center, 0, 0, -Dt.Inches.Value / 2 - repadWidth)
                arrpoint(6) = RelativePoint(cyl1Center, 0, -Dt.Inches.Value / 2 - repadWidth, 0)
                Dim repadEndCurves As New List(Of ICurve) From {
                    New Eyeshot.Line(arrpoint(0), arrpoint(1)),
                    New Eyeshot.Line(arrpoint(1), arrpoint(2)),
                    New Eyeshot.Line(arrpoint(2), arrpoint(3)),
                    New Eyeshot.Line(arrpoint(3), arrpoint(4)),
                    New Eyeshot.Arc(arrpoint(4), arrpoint(5), arrpoint(6), False),
                    New Eyeshot.Line(arrpoint(6), arrpoint(0))}
                Dim repadEndCur As New Eyeshot.CompositeCurve(repadEndCurves)
                Dim repadEndReg As New Eyeshot.Region(repadEndCur)
                repadSol.ExtrudeRemove(repadEndReg, New EyeGeom.Vector3D(repadSpan / 2, 0, 0), 0.01, False)
                Dim repadEndReg2 As Eyeshot.Region = repadEndReg.Clone
                repadEndReg2.Rotate(Math.PI, EyeGeom.Vector3D.AxisY, cyl1Center)
                repadSol.ExtrudeRemove(repadEndReg2, New EyeGeom.Vector3D(repadSpan / 2, 0, 0), 0.01, False)

                ' Remove the pipe opening
                Dim repadPipeCirc As New Eyeshot.Circle(EyeGeom.Plane.YZ, cyl1Center, Dt.Inches.Value / 2)
                Dim repadPipeCur As New Eyeshot.CompositeCurve(repadPipeCirc)
                Dim repadPipeReg As New Eyeshot.Region(repadPipeCur)
                repadSol.ExtrudeRemove(repadPipeReg, New EyeGeom.Vector3D(repadSpan / 2, 0, 0), 0.01, False)
                LugProfile.Add(repadSol, "Repad")
            End If

            ' Build Attachment Weld
            '----------------------
            If Twa.Inches.Value > 0 Then
                Dim wldSize As Double = CDbl(Twa.Inches)
                Dim attachWldCurves As New List(Of ICurve)
                ' The fillet triangle sits where the pipe surface (z = −Dt/2) meets the plate's
                ' inner face, with legs Twa outward and along the pipe. Revolving it about the
                ' pipe axis makes a full ring.
                arrpoint(0) = New EyeGeom.Point3D(cyl1Center.X + Dcyl.Inches / 2 + Lt.Inches - T.Inches, cyl1Center.Y, -Dt.Inches / 2)
                arrpoint(1) = RelativePoint(arrpoint(0), 0, 0, -wldSize)
                arrpoint(2) = RelativePoint(arrpoint(0), -wldSize, 0, 0)
                With attachWldCurves
                    .Clear()
                    .Add(New Eyeshot.Line(arrpoint(0), arrpoint(1)))
                    .Add(New Eyeshot.Line(arrpoint(1), arrpoint(2)))
                    .Add(New Eyeshot.Line(arrpoint(2), arrpoint(0)))
                End With
                Dim attachWldCur As New Eyeshot.CompositeCurve(attachWldCurves)
                attachWldSol = New Eyeshot.Region(attachWldCur).RevolveAsSolid(0, 2 * Math.PI, EyeGeom.Vector3D.AxisX, cyl1Center, 50, 0.05)
                LugProfile.Add(attachWldSol, "Welds")
            End If

            ' Mirror the trunnion to the opposite side
            '-----------------------------------------
            Dim cylSolMirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, cylSol)
            LugProfile.Add(cylSolMirror, "Pipe")
            If Twa.Inches > 0 Then
                Dim attachWldMirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, attachWldSol)
                LugProfile.Add(attachWldMirror, "Welds")
            End If
            If IsRepad Then
                Dim repadMirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, repadSol)
                LugProfile.Add(repadMirror, "Repad")
            End If
            Dim l1eSolMirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, l1eSol)
            LugProfile.Add(l1eSolMirror, "Lug")
            If IsCheekValid() Then
                Dim c1eSol1Mirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, c1eSol1)
                LugProfile.Add(c1eSol1Mirror, "Cheek Plates")
                Dim c1eSol2Mirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, c1eSol2)
                LugProfile.Add(c1eSol2Mirror, "Cheek Plates")
            End If
            If IsCheekValid() And CheekPlate.Twc.Inches > 0 Then
                Dim wldSol1Mirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, wldSol1)
                LugProfile.Add(wldSol1Mirror, "Welds")
                Dim wldSol2Mirror As Solid = MirrorEntity(Of Solid)(EyeGeom.Plane.YZ, wldSol2)
                LugProfile.Add(wldSol2Mirror, "Welds")
            End If

            ' Build Attachment Cylinder
            '--------------------------
            If Dcyl.Inches > 0 And Tcyl.Inches > 0 Then
                ' The cylinder segment is twice the repad patch diameter. For example, (6.625 +
                ' 2×2) × 2 = 21.25. It is built after the mirror step because it is centered on x
                ' = 0 and must not be duplicated.
                Dim attachLen As Double = If(Dt.Inches.Value > 0, (Dt.Inches.Value + 2 * repadWidth) * 2, 4 * Dt.Inches.Value)
                ' When Dt is 0 the length formula gives 0, so a 12 in segment is used instead.
                If attachLen.IsZero(0.0001) Then
                    attachLen = 12
                End If
                Dim attachStart As New EyeGeom.Point3D(cyl1Center.X, cyl1Center.Y - attachLen / 2, cyl1Center.Z)
                Dim attachOuterCirc As New Eyeshot.Circle(EyeGeom.Plane.XZ, attachStart, Dcyl.Inches / 2)
                Dim attachOuterCur As New Eyeshot.CompositeCurve(attachOuterCirc)
                Dim attachSol As Solid = New Eyeshot.Region(attachOuterCur).ExtrudeAsSolid(New EyeGeom.Vector3D(0, attachLen, 0), 0.01)
                Dim attachInnerCirc As New Eyeshot.Circle(EyeGeom.Plane.XZ, attachStart, (Dcyl.Inches - 2 * Tcyl.Inches) / 2)
                Dim attachInnerCur As New Eyeshot.CompositeCurve(attachInnerCirc)
                Dim attachInnerReg As New Eyeshot.Region(attachInnerCur)
                attachSol.ExtrudeRemove(attachInnerReg, New EyeGeom.Vector3D(0, attachLen, 0), 0.01, False)
                LugProfile.Add(attachSol, "Attachment")
            End If

            ' Build Welds
            '------------
            Dim l1Ptu0 As New EyeGeom.Point3D(0, 0, 0)
            ' The shackle pin sits at the plate's mid-thickness, the same x that LoadPoints
            ' reports.
            Dim l1PtuWldPipe As New EyeGeom.Point3D(l1Ptu0.X + Dcyl.Inches / 2 + Lt.Inches - T.Inches / 2, l1Ptu0.Y, l1Ptu0.Z)
            Dim l1PtuWldPipe2 As New EyeGeom.Point3D(l1PtuWldPipe.X + 1, l1PtuWldPipe.Y, l1PtuWldPipe.Z)
            ' The direction is taken from the +X point before l1PtuWldPipe is reassigned to the −X
            ' side below. Changing this order would change the vector.
            Dim l1PntuWld1Vec As New EyeGeom.Vector3D(l1PtuWldPipe, l1PtuWldPipe2)

            ' The shackle geometry comes from the shackle table, looked up by the selected
            ' capacity and model.
            Dim ShackleEntry As ClsShackleEntry = ShackleData.FindShackle(Shackle.Capacity, Shackle.Shackle_Model)
            Dim l1PtuWldNorm1 As New EyeGeom.Vector3D(0, 0, -1)


            l1PtuWldPipe = New EyeGeom.Point3D(l1Ptu0.X - Dcyl.Inches / 2 - Lt.Inches + T.Inches / 2, l1Ptu0.Y,
                                               l1Ptu0.Z)
            Dim l1PntuWldPipeM As New EyeGeom.Point3D(-l1PtuWldPipe.X, l1PtuWldPipe.Y, l1PtuWldPipe.Z)

            ' Lift systems orient the shackles along −Z; otherwise the normal is +Y.
            If IsLiftSys Then
                l1PtuWldNorm1 = New EyeGeom.Vector3D(0, 0, -1)
            Else
                l1PtuWldNorm1 = New EyeGeom.Vector3D(0, 1, 0)
            End If

            ' The repad for the trunnion is rectangular so we are always putting the hole in the center
            'Shackle Front 
            Dim l1PtuSHFront As devDept.Eyeshot.EntityList = ShackleData.Entities_Shackle(l1PtuWldPipe, l1PntuWld1Vec, l1PtuWldNorm1,
                                                                                          ShackleEntry,
                                                                                          0, 0)

            ' Shackle Back
            Dim l1PtuSHBack As devDept.Eyeshot.EntityList = ShackleData.Entities_Shackle(l1PntuWldPipeM, l1PntuWld1Vec, l1PtuWldNorm1,
                                                                                         ShackleEntry,
                                                                                         0, 0)

            ' Both shackle lists are added to the profile. The lift-system step later adjusts
            ' these same entities again through the two lists.
            For Each i As Eyeshot.Entity In l1PtuSHFront
                LugProfile.Add(i, "Shackle")
            Next
            For Each i As Eyeshot.Entity In l1PtuSHBack
                LugProfile.Add(i, "Shackle")
            Next

            ' Rotate the  Entities  to the proper location
            '-------------------------------------------------------------------------------------------------
            For Each lug As Eyeshot.Entity In LugProfile
                ' Every entity built so far, shackles included, gets the placement translation and
                ' rotations. Dimensions are added after this loop and are placed through
                ' LugShiftRotate instead.
                Entity_Adjust(lug, X, Y, Z, rX, rY, rZ, Hole_Pt, Rotation_Angle, Rotation_Vector, Rotation_Pt)
            Next

            ' The assembly's placement point is rotated, and then the opposite angle is applied
            ' about it to the shackles. This cancels the assembly rotation for them alone.
            If IsLiftSys Then 'Rotate shackle entity so it is always pointing down
                Dim l2hCtr As New EyeGeom.Point3D(X, Y, Z)
                l2hCtr = Rotate_Pt(l2hCtr, Rotation_Angle, Rotation_Vector, Rotation_Pt)
                For Each shackleEnt As Entity In l1PtuSHFront
                    Entity_Adjust(shackleEnt, 0, 0, 0, 0, 0, 0, Hole_Pt, -Rotation_Angle, Rotation_Vector, l2hCtr)
                Next
                For Each shackleEnt As Entity In l1PtuSHBack
                    Entity_Adjust(shackleEnt, 0, 0, 0, 0, 0, 0, Hole_Pt, -Rotation_Angle, Rotation_Vector, l2hCtr)
                Next
            End If

            ' Add (If specified) the dimensions
            '-------------------------------------------------------------------------------------------------
            If ShowDimensions Then
                ' TextSize is narrowed to Single for Entities_Dimension.
                LugProfile.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, CType(TextSize, Single)))
            End If


            Entities = LugProfile
        Catch ex As Exception

            ' On any exception, whatever was built so far is returned.
            Entities = LugProfile

        End Try

    End Function

    ''' <summary>Is the Lug a plate with a hole (no radius) or have a radius?</summary>
    ''' <returns>TRUE - Lug has a radius; FALSE - Lug is straight. </returns>
    ''' <remarks></remarks>
    Public Overrides Function IsLugSloped() As Boolean

        ' The plate is treated as straight when Radius and Rlwr are within 0.01 in of each other.
        Return Radius.Inches.IsNotEqual(Rlwr.Inches, 0.01)

    End Function

    ''' <summary>
    ''' Calculating the Slope of the line
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LugSlope() As Double
        ' This is the angle of the common external tangents between the hole circle and the lower
        ' circle: asin((Rlwr − Radius)/Hl). For example, (4.3125 − 2)/10 = 0.23125 gives about
        ' 0.233 rad. It is NaN when the ratio is outside ±1.
        Return Math.Asin((Rlwr.Inches - Radius.Inches) / Hl.Inches)
    End Function

    ''' <summary>Define the cantilever length for the Lug</summary>
    ''' <returns>Unbraced Length of Pipe</returns>
    Public Overrides Function CantileverLength() As Double

        ' The lever from the hole center to the top of the pipe, Dt/2 below the pipe center.
        Return Hl.Inches - Dt.Inches / 2.0#

    End Function

    Public Overrides Function DistFromBase(_DistFromHole As Length) As Double

        Dim _Dist_From_Base As Double

        ' Distances are measured from the hole toward the pipe. For example, 6.6875 − 2 = 4.6875
        ' in from the base.
        _Dist_From_Base = CantileverLength() - _DistFromHole.Inches

        Return _Dist_From_Base

    End Function

    ''' <summary>See base class definition.</summary>
    Public Overrides Function WidthLeft(Dist_From_Hole As Length) As Length

        ' Returns an empty Length when the tangent angle does not exist.
        Dim lugSloper = LugSlope()
        If Double.IsNaN(lugSloper) Then Return New Length

        ' These are the tangent-line end points from Entities, with the hole at 0 and the pipe at
        ' −Hl along the axis. With the example values: (0.4625, 1.946) and (−9.003, 4.196).
        Dim pt2x = Radius.Inches * Math.Sin(lugSloper)
        Dim pt2y = Radius.Inches * Math.Cos(lugSloper)
        Dim pt3x = (-Hl.Inches) + (Rlwr.Inches * Math.Sin(lugSloper))
        Dim pt3y As Double = Rlwr.Inches * Math.Cos(lugSloper)

        ' The distance is negated to match that axis, since the pipe lies in the negative
        ' direction.
        Dim l1aWidth = Interpolate_LinLin(pt2x, -Dist_From_Hole, pt3x, pt2y, pt3y, True)

        Dim Width As New Length(Me, Html.Subscript("W", "left"), "Width Left of Hole", Nothing, PublicConst.Sign.Any, "WidthLeft") With {
            .SetDefaultValue = Length.[From].Inches(l1aWidth)}

        Return Width

    End Function

    ''' <summary>See base class definition.</summary>
    Public Overrides Function WidthRight(Dist_From_Hole As Length) As Length

        ' The outline is symmetric about the hole-to-pipe line, so the right width is the left
        ' width under another name.
        Dim Width As New Length(Me, Html.Subscript("W", "right"), "Width Right of Hole", Nothing, PublicConst.Sign.Any, "WidthRight") With {
            .SetDefaultValue = Length.[From].Inches(CDbl(WidthLeft(Dist_From_Hole)))}
        Return Width

    End Function

    ''' <summary>See base class definition.</summary>
    Public Overrides Function Cheek_Width(Dist_From_Base As Double) As Double

        ' A non-zero width is only returned within Dc/2 on either side of the hole center, which
        ' lies CantileverLength from the base.
        If IsCheek AndAlso Dist_From_Base >= CantileverLength() - CheekPlate.Dc.Inches / 2.0 AndAlso
                Dist_From_Base <= CantileverLength() + CheekPlate.Dc.Inches / 2.0 Then
            ' l is the offset from the hole center, and the chord width of a circle of diameter Dc
            ' at that offset is returned. For example, Dc 4 and l 1 give 2√(4 − 1) ≈ 3.464.
            Dim l As Double = CantileverLength() - Dist_From_Base
            'Calculates the chord width of the cheek plate given the distance from the back of the cylinder
            Cheek_Width = 2.0 * ((CheekPlate.Dc.Inches / 2.0) ^ 2.0 - l ^ 2.0) ^ 0.5
        Else
            Cheek_Width = 0
        End If

    End Function

    ''' <summary>Given the load specified by the asserted moment, what are the forces/moments on the pipe in BOSS_ ref 3 p.Loads.Mz?</summary>
    ''' <param name="Load"></param>
    ''' <returns>The Forces at Recorded Load and those forces at the end of the pipe.</returns>
    ''' <remarks>Forces/Moments at the end of the pipe are carried through just like (a cantilever system)</remarks>
    Public Function LoadOnPipeEnd(Load As ClsPtLoad) As ClsPtLoad
        ' A new load is built and the input load is not modified.
        Dim LoadPtr As New ClsPtLoad

        With LoadPtr
            .Fx = Load.Fx
            .Fy = Load.Fy
            .Fz = Load.Fz
            ' The moments read the forces just assigned to LoadPtr, so the forces must be set
            ' first. For example, Fy 10, Fz 2, Hl 10 and T 0.5 give Mx 20, My −0.5 and Mz 2.5
            ' kip-in.
            .Mx.KipInch.Value = .Fz.Kips * Hl.Inches
            .My.KipInch.Value = (-Load.Fz.Kips) * T.Inches / 2
            .Mz.KipInch.Value = (-.Fx.Kips * Hl.Inches) + (.Fy.Kips * (T.Inches / 2))
            .Num = Load.Num
            .LugDescription = Load.LugDescription
        End With
        LoadOnPipeEnd = LoadPtr
    End Function

    ''' <summary>Given the load specified by the asserted moment, what are the forces/moments on the pipe in BOSS_ ref 3 p.Loads.Mz?</summary>
    ''' <param name="Load"></param>
    ''' <returns>The Forces at Recorded Load and those forces at the end of the pipe.</returns>
    ''' <remarks>Forces/Moments at the end of the pipe are carried through in the weaker direction (e.g. the base of the assembly)</remarks>
    Public Function LoadOnPipeBase(Load As ClsPtLoad) As ClsPtLoad

        Dim LoadPtr As New ClsPtLoad

        With LoadPtr
            .Fx = Load.Fx
            .Fy = Load.Fy
            .Fz = Load.Fz
            ' Same as LoadOnPipeEnd except that the lever along the pipe is Lt − T/2. For example,
            ' Lt 9 and T 0.5 give 8.75, so Fy 10 gives Mz 87.5.
            .Mx.KipInch.Value = .Fz.Kips * Hl.Inches
            .My.KipInch.Value = (-.Fz.Kips) * (Lt.Inches - (T.Inches / 2))
            .Mz.KipInch.Value = ((-.Fx.Kips) * Hl.Inches) + (.Fy.Kips * (Lt.Inches - (T.Inches / 2)))
            .Num = Load.Num
            .LugDescription = Load.LugDescription
        End With

        LoadOnPipeBase = LoadPtr

    End Function

    ''' <summary>Validate Lug Geometry</summary>
    ''' <remarks></remarks>
    Public Overrides Sub Validate()

        ' Any call back into Validate while the flag is set returns at once. This covers calls
        ' reached from the parent or the base class.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' The parent is validated before this lug's own limits.
        Parent?.Validate()

        ' Base checks run first, then the trunnion limits below. Hl must clear Dt/2 plus either
        ' the cheek radius and its weld or the hole radius and Twa. Rlwr must exceed Dt/2 + Twa.
        ' Both allow a 0.01 tolerance.
        MyBase.Validate()

        ' Is Hl Proportioned Correctly?
        Hl.Inches.ValueMeets(">", (Dt.Inches * 0.5) + If(IsCheek, CheekPlate.Dc.Inches / 2 + CheekPlate.Twc.Inches, Dh.Inches / 2 + Twa.Inches), "", True, False, 0.01)

        ' Is radius of the arms sufficient at the pipe
        Rlwr.Inches.ValueMeets(">", (Dt.Inches * 0.5) + Twa.Inches, "", True, False, 0.01)

        ' The flag is cleared only after both checks have run.
        DisableValidation = False
    End Sub

#End Region

#Region "File IO"

    ''' <summary>
    ''' Input/Output LUG Parameters to a file (used to read/write the starting point parameters).
    ''' </summary>
    ''' <param name="prefix">Prefix used to uniquely identify values in binary file</param>
    ''' <remarks></remarks>
    Public Overrides Sub FileIO(prefix As String)
        ' Keys take the form "Lug_Cylinder_Trunnion.Dt" and so on.
        prefix += $"{Id}."

        ' Write the Trunnion Pipe Parameters
        Dt.Inches.LineIO(prefix & "Dt", 10.75)
        Rlwr.Inches.LineIO(prefix & "Rlwr", 7)

        Tt.Inches.LineIO(prefix & "Tt", 0.5)
        Lt.Inches.LineIO(prefix & "Lt", 12)

        ' Write the Top Arm Parameters
        Radius.Inches.LineIO(prefix & "R", 2)
        Dh.Inches.LineIO(prefix & "Dh", 1.5)
        T.Inches.LineIO(prefix & "T", 0.5)
        Hl.Inches.LineIO(prefix & "Hl", 6)


        ' Write the Attachment Weld Variables
        Twa.Inches.LineIO(prefix & "Twa", 0.125)

        ' Local Stress Information
        '--------------------------
        ValretroFileIO.LineIO(prefix & "LocalStressBasis", LocalStressBasis, "WRC 537")
        ' The override flag is stored through its All member and the user allowable in PSI.
        AllowLocalStressOverride.All.LineIO(prefix & "LocalStressOverride", False)
        AllowLocalStressUser.PSI.LineIO(prefix & "AllowLocalStressUser", 0)

        ' Cheek Plates and Attachment Cylinder
        '-------------------------------------
        CheekPlate.FileIO(prefix)
        AttachCylinder.FileIO(prefix)

    End Sub

#End Region

#Region "Stress Checks"
    'Stores the stress checks associated with this configuration
    Protected Overrides ReadOnly Property StressChecks() As List(Of ClsStressCheckCollection)
        Get
            ' Built on first read and cached: the base checks come first, then the repad weld,
            ' pipe stress and local stress checks are appended in that order.
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks

                AddCheckWeldRepad(_StressChecks)
                AddCheckPipeStress(_StressChecks)
                AddCheckLocalStress(_StressChecks)
            End If

            Return _StressChecks
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property LoadPoints As IEnumerable(Of EyeGeom.Point3D)
        Get
            ' Load points sit at each lug mid-thickness on both sides. Example: Dcyl 48,
            ' Lt 9, T 0.5 gives Ox = 32.75.
            Dim Ox As Double = Dcyl.Inches / 2 + Lt.Inches - T.Inches / 2
            ' One point for each trunnion, at the same mid-thickness x as the shackles in
            ' Entities.
            Return {New EyeGeom.Point3D(-Ox, 0, 0), New EyeGeom.Point3D(Ox, 0, 0)}
        End Get
    End Property

End Class
