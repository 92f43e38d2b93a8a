' Models a trunnion-stub lug on a cylinder: two pipe stubs on opposite sides of the shell, each
' carrying an outer and an inner keeper ring. The constructor sets default sizes, and FileIO
' stores those sizes under keys built from the caller's prefix plus Id. Entities builds one stub
' in a local frame (origin at the cylinder centre, cylinder along Y, stub along X), mirrors it
' across the YZ plane, appends dimensions and then moves everything with the same Entity_Adjust
' call. LoadOnPipeBase turns a point load into pipe moments, StressChecks picks the checks, and
' Validate uses DisableValidation as a guard while it validates the parent and the base before its
' own limits.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities


<Serializable()>
Public Class ClsConfig_Stub
    Inherits LugBase

#Region "Entry Variables"
    ''' <summary>
    ''' Reported as zero, so no hole-to-base distance is applied for this configuration.
    ''' </summary>
    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            Return 0.0
        End Get
    End Property
    ''' <summary>
    ''' Used in Entities, in Entities_Dimension and in Validate to set the inner keeper Wk + Tko
    ''' inboard of the stub tip.
    ''' </summary>
    Public Property Wk As Length

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The array order is the order of the entries; Wk sits between the keeper thicknesses
            ' and the weld entries.
            Return New IEntry() {AttachCylinderUI, Dt, Tt, CoefOfFriction, Lt, Dk, Tki, Tko, Wk, IsFPk, Twk, IsFP, Twa, AllowLocalStressOverride, AllowLocalStressUser, LocalStressBasisUI}
        End Get
    End Property
#End Region

#Region " Constructor "
    Public Sub New()

        ' Visible only for a lift system or when Loads.IsLoad is set, the same condition that lets
        ' Entities draw anything.
        Wk = New Length(Me, Html.Subscript("W", "k"), "Keeper Plate Inside Spacing", "Inside spacing between the inner and outer keeper plates.", , "Wk") With {
         .SetVisibility = Function(x As ClsConfig_Stub) (PublicConst.IsLiftSys OrElse x.Loads.IsLoad),
         .Col0Color = ColorKeeper}

        ' Backing fields of the read-only CylinderAxisWRC and AttachAxisWRC; Y and X match the
        ' frame Entities draws in, where the cylinder is extruded along Y and the stub along X.
        _CylinderAxisWRC = Axes.Y
        _AttachAxisWRC = Axes.X
        GridSelectItem = New GridSelectImageSettings With {
                    .Text = "Trunnion Stub",
                    .ToolTip = "Trunnion Stubs attached to the cylinder with end caps on the stubs so that a choker won't slide off the trunnion.",
                    .ImageSource = "/Resources/Config/Lug_Cylinder_Stub.png"}
        Id = "Lug_Cylinder_Stub"

        SoloPostID = 13

        AnalysisType = LugAnalysisTypes.Pipe

        AttachmentType = "Cylinder"

        AttachCylinder = New ClsAttachCylinder(True, True)

        Tki.Inches.Value = 3.0 / 8.0

        Tko.Inches.Value = 0.375
        Wk.Inches.Value = 2.0
        Lt.Inches.Value = 12.0
        Dt.Inches.Value = 10.75

        ' With Dt at 10.75 this gives 14.75, which meets the Dk >= Dt + 4 check in Validate
        ' exactly and equals the FileIO default for Dk.
        Dk.Inches.Value = Dt.Inches + 4

        Tt.Inches.Value = 0.5
        CoefOfFriction.Value = 0.4

        IsCheek = False
        HasShackle = False

        ' Cleared so that Validate is not skipped; Validate sets this flag while it runs.
        DisableValidation = False
    End Sub
#End Region

#Region " Properties "

    Protected Overrides ReadOnly Property IsLocalStressVisible As Boolean
        Get
            Return True
        End Get
    End Property


#End Region


#Region "Methods"


    Public Overrides Sub FileIO(prefix As String)
        ' Every key below becomes the caller's prefix, then Id, then the entry name, such as
        ' "Lug_Cylinder_Stub.Dt". Renaming a key changes which stored value is matched.
        prefix &= Id & "."
        Dt.Inches.LineIO(prefix & "Dt", 10.75)
        Tt.Inches.LineIO(prefix & "Tt", 0.375)
        CoefOfFriction.Places3.LineIO(prefix & "Coeff_of_Friction", 0.7)
        Lt.Inches.LineIO(prefix & "Lt", 12.0)
        Dk.Inches.LineIO(prefix & "Dk", 14.75)
        Tki.Inches.LineIO(prefix & "Tki", 0.375)
        Tko.Inches.LineIO(prefix & "Tko", 0.375)
        IsFPk.All.LineIO(prefix & "IsFPk", False)
        ' Twk is stored under the key "Twld", not "Twk".
        Twk.Inches.LineIO(prefix & "Twld", 0.125)
        Wk.Inches.LineIO(prefix & "Wk", 2.0)
        Twa.Inches.LineIO(prefix & "Twa", 0.125)
        ValretroFileIO.LineIO(prefix & "LocalStressBasis", LocalStressBasis, "WRC 537")
        AllowLocalStressOverride.All.LineIO(prefix & "LocalStressOverride", False)
        AllowLocalStressUser.PSI.LineIO(prefix & "AllowLocalStressUser", 0.0)
        ' AttachCylinder gets the extended prefix, so its keys nest under this configuration's Id.
        AttachCylinder.FileIO(prefix)
    End Sub
#End Region

#Region "Images"

    Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double, Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D, LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList
        ' Nothing is drawn unless the lug is loaded or part of a lift system; the empty list is
        ' returned before any geometry is built.
        If Not Loads.IsLoad And Not IsLiftSys Then Return New EntityList

        Dim LugAll As New EntityList
        ' Scratch points that are overwritten by the repad and keeper-weld profiles below.
        Dim Pt(20) As Point3D

        ' Stub tip at x = Dcyl/2 + Lt; for Dcyl 48 and Lt 12 that is x = 36.
        Dim PTempEnd As New Point3D(Dcyl.Inches / 2 + Lt.Inches, 0, 0)
        If Dk.Inches > 0 AndAlso Tko.Inches > 0 Then
            Dim LugCircle As New Entities.Circle(Plane.YZ, PTempEnd, Dk.Inches / 2)
            Dim LugComp As New CompositeCurve(LugCircle)
            ' The outer keeper is a disc of diameter Dk extruded inward by Tko, so its outer face
            ' is flush with the tip (35.625 to 36 with Tko 0.375).
            Dim LugSolid As Entities.Solid = New Region(LugComp).ExtrudeAsSolid(New Vector3D(-Tko.Inches, 0, 0), 0.01)
            LugAll.Add(LugSolid, "Lug")
            LugAll.Add(MirrorEntity(Plane.YZ, LugSolid))
        End If

        If Dk.Inches > 0 AndAlso Tki.Inches > 0 Then
            ' The inner keeper starts Wk + Tko inboard of the tip and is extruded Tki further in;
            ' with the defaults it spans 33.25 to 33.625.
            Dim PTempInner As Point3D = RelativePoint(PTempEnd, -Wk.Inches - Tko.Inches, 0, 0)
            Dim LugCircle As New Entities.Circle(Plane.YZ, PTempInner, Dk.Inches / 2)
            Dim LugComp As New CompositeCurve(LugCircle)
            Dim LugSolid As Entities.Solid = New Region(LugComp).ExtrudeAsSolid(New Vector3D(-Tki.Inches, 0, 0), 0.01)
            LugAll.Add(LugSolid, "Lug")
            LugAll.Add(MirrorEntity(Plane.YZ, LugSolid))
        End If
        'Following code creates the Lug Pipe
        Dim P1 As New Point3D(0, 0, 0)
        ' Uses non-short-circuit And, so all three comparisons are evaluated; the pipe is drawn
        ' only when all are positive.
        If Dt.Inches.Value > 0 And Lt.Inches > 0 And Tt.Inches > 0 Then
            Dim Cir1 As New Entities.Circle(Plane.YZ, P1, Dt.Inches / 2)
            ' Holds the bore radius, (Dt - 2·Tt)/2; it is clamped to a tiny positive value so the
            ' bore circle stays valid when the wall fills the whole section.
            Dim IInnerDiam As Double = (Dt.Inches - 2 * Tt.Inches) / 2
            If IInnerDiam <= 0 Then IInnerDiam = 1.0E-07
            Dim Cir2 As New Entities.Circle(Plane.YZ, P1, IInnerDiam)


            ' The pipe runs from the cylinder centre to the inner face of the outer keeper: 24 +
            ' 12 - 0.375 = 35.625 with the values above.
            Dim LugLen As Double = Dcyl.Inches / 2 + Lt.Inches - Tko.Inches
            Dim Lug As Entities.Solid = New Region(New CompositeCurve(Cir1)).ExtrudeAsSolid(New Vector3D(LugLen, 0, 0), 0.01)
            Dim Region2 As New Region(Cir2)

            ' Removes the bore along the same length, which leaves a tube.
            Lug.ExtrudeRemove(Region2, New Vector3D(LugLen, 0, 0), 0.01, True)

            'here we start to make it hollow
            Dim RadThru As Double = Dcyl.Inches / 2

            ' A circle of the cylinder's radius in the XZ plane, started at y = Dt/2 and cut
            ' through -Dt in Y, removes the part of the pipe inside the shell, so the tube ends on
            ' the shell surface.
            Dim CirThruSt As New Entities.Circle(Plane.XZ, New Point3D(0, Dt.Inches / 2, 0), RadThru)
            Dim RegionThruSt As New Region(New CompositeCurve(CirThruSt))

            Lug.ExtrudeRemove(RegionThruSt, New Vector3D(0, -Dt.Inches.Value, 0), 0.01, True)

            LugAll.Add(Lug, "Pipe")
            LugAll.Add(MirrorEntity(Plane.YZ, Lug))
        End If
        ' The repad is a shell band of thickness Rt around the cylinder that is trimmed in three
        ' cuts to a patch around the stub.
        If IsRepad Then
            ' For Dcyl 48, RadialWidth 2 and Dt 10.75: PadLen = 52 and PadWid = 16.75; the extra 2
            ' makes the band wider in Y than the disc kept later.
            Dim PadLen As Double = Dcyl.Inches + AttachCylinder.RadialWidth.Inches * 2
            Dim PadWid As Double = Dt.Inches.Value + AttachCylinder.RadialWidth.Inches * 2 + 2

            Dim Cylinder As Entities.Solid

            Dim PointCylinder As New Point3D(P1.X, P1.Y - PadWid / 2, P1.Z)
            Dim CircleCylinder As New Circle(Plane.XZ, PointCylinder, Dcyl.Inches / 2 + Rt.Inches)
            Dim CompositeCylinder As New CompositeCurve(CircleCylinder)
            Dim RegionCylinder As New Region(CompositeCylinder)
            Cylinder = RegionCylinder.ExtrudeAsSolid(New Vector3D(0, PadWid, 0), 0.01)
            Dim CircleCylinderIn As New Circle(Plane.XZ, PointCylinder, Dcyl.Inches / 2)
            Dim CompositeCylinderIn As New CompositeCurve(CircleCylinderIn)
            Dim RegionCylinderIn As New Region(CompositeCylinderIn)
            Cylinder.ExtrudeRemove(RegionCylinderIn, New Vector3D(0, PadWid, 0), 0.01, False)

            ' This rectangle covers x from -PadLen/2 to 0 and is swept through the band's Y width,
            ' so the half of the band with x < 0 is removed; the mirror supplies the other side.
            Pt(0) = New Point3D(0, P1.Y - PadWid / 2, PadLen / 2)
            Pt(1) = RelativePoint(Pt(0), -PadLen / 2, 0, 0)
            Pt(2) = RelativePoint(Pt(1), 0, 0, -PadLen)
            Pt(3) = RelativePoint(Pt(2), PadLen / 2, 0, 0)
            Dim lines As New List(Of ICurve) From {
                New Line(Pt(0), Pt(1)),
                New Line(Pt(1), Pt(2)),
                New Line(Pt(2), Pt(3)),
                New Line(Pt(3), Pt(0))
            }
            Dim CompositePlt As New CompositeCurve(lines)
            Dim RegionPlt As New Region(CompositePlt)
            Cylinder.ExtrudeRemove(RegionPlt, New Vector3D(0, PadWid, 0), 0.01, False)

            '   Next in internal side and diagonal cut
            Pt(0) = New Point3D(0, P1.Y - PadWid / 2, 0)             'first point on the plate.
            Pt(1) = RelativePoint(Pt(0), 0, 0, -PadLen / 2)             'Point on Z side
            Pt(2) = RelativePoint(Pt(1), 0, PadWid, 0)
            Pt(3) = RelativePoint(Pt(2), 0, 0, PadLen / 2)          'Point on internal side.
            Pt(4) = RelativePoint(P1, 0, Dt.Inches.Value / 2 + AttachCylinder.RadialWidth.Inches, 0)
            Pt(5) = RelativePoint(P1, 0, 0, -Dt.Inches.Value / 2 - AttachCylinder.RadialWidth.Inches)
            Pt(6) = RelativePoint(P1, 0, -Dt.Inches.Value / 2 - AttachCylinder.RadialWidth.Inches, 0)
            Dim linesInternal As New List(Of ICurve) From {
                New Line(Pt(0), Pt(1)),
                New Line(Pt(1), Pt(2)),
                New Line(Pt(2), Pt(3)),
                New Line(Pt(3), Pt(4)),
                New Arc(Pt(4), Pt(5), Pt(6), False),
                New Line(Pt(6), Pt(0))
            }
            Dim CompositePltInternal As New CompositeCurve(linesInternal)
            Dim RegionPltInternal As New Region(CompositePltInternal)
            ' Sweeping the profile along +X removes the band's material on the stub side that lies
            ' outside that semicircle for z < 0.
            Cylinder.ExtrudeRemove(RegionPltInternal, New Vector3D(PadLen / 2, 0, 0), 0.01, False)


            Dim RegionPltInternalX As Region = CType(RegionPltInternal.Clone, Region)
            ' Rotating by pi about Y through the origin flips the profile to z > 0. After both
            ' cuts, the pad seen along X is a disc of radius Dt/2 + RadialWidth around the stub.
            RegionPltInternalX.Rotate(Math.PI, Vector3D.AxisY, P1)
            Cylinder.ExtrudeRemove(RegionPltInternalX, New Vector3D(PadLen / 2, 0, 0), 0.01, False)
            LugAll.Add(Cylinder, "Repad")
            LugAll.Add(MirrorEntity(Plane.YZ, Cylinder))
        End If

        If Twk.Inches > 0 Then
            'keeper
            Dim lines2 As New List(Of ICurve)

            ' Triangle with legs Twk at the corner where the pipe's outer surface meets the
            ' inboard face of the outer keeper.
            Pt(0) = New Point3D(P1.X + Dcyl.Inches / 2 + Lt.Inches - Tko.Inches, P1.Y, -Dt.Inches / 2)
            Pt(1) = RelativePoint(Pt(0), 0, 0, -Twk.Inches)
            Pt(2) = RelativePoint(Pt(0), -Twk.Inches, 0, 0)
            With lines2
                .Clear()
                .Add(New Line(Pt(0), Pt(1)))
                .Add(New Line(Pt(1), Pt(2)))
                .Add(New Line(Pt(2), Pt(0)))
            End With
            Dim CompositePlt As New CompositeCurve(lines2)

            Dim KeepTemp As Entities.Solid
            Dim KeepTempY As Entities.Solid

            ' Revolving the triangle a full turn about X gives a ring fillet around the pipe.
            KeepTemp = New Region(CompositePlt).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisX, P1, 50, 0.05)

            KeepTempY = CType(KeepTemp.Clone, Solid)
            ' The copy is offset by -(Wk + Tki) in X. This moves it from the inboard face of the
            ' outer keeper to the inboard face of the inner keeper, the face at tip - Tko - Wk -
            ' Tki.
            Entity_Adjust(KeepTempY, -Wk.Inches - Tki.Inches, 0, 0, 0, 0, 0, Hole_Pt, 0, Vector3D.AxisX, Rotation_Pt)

            LugAll.Add(KeepTemp, "Welds")
            LugAll.Add(KeepTempY, "Welds")
            LugAll.Add(MirrorEntity(Plane.YZ, KeepTemp))
            LugAll.Add(MirrorEntity(Plane.YZ, KeepTempY))
        End If

        If Dcyl.Inches > 0 And Tcyl.Inches > 0 Then

            ' The shell length is the largest of 2·Dt, 2·Dk, 2·Dt + 2·RadialWidth and Dcyl; with
            ' Dt 10.75, Dk 14.75 and RadialWidth 2 that gives 29.5 unless Dcyl is larger.
            Dim PadLen As Double = {Dt.Inches * 2, Dk.Inches * 2, 2 * Dt.Inches + AttachCylinder.RadialWidth.Inches * 2, Dcyl.Inches}.Max

            'this length is for a local stress attachment cylinder
            If (PadLen).IsZero Then PadLen = 12

            Dim LngthAttach As Double = PadLen
            Dim PointCylinderAttach As New Point3D(P1.X, P1.Y - (LngthAttach) / 2, P1.Z)
            Dim CylinderAttach As Entities.Solid
            Dim CircleCylinderAttach As New Circle(Plane.XZ, PointCylinderAttach, Dcyl.Inches / 2)
            Dim CompositeCylinderAttach As New CompositeCurve(CircleCylinderAttach)
            Dim RegionCylinderAttach As New Region(CompositeCylinderAttach)
            ' The shell is centred on the origin along Y and hollowed by Tcyl. It is added once
            ' and not mirrored, because both stubs share it.
            CylinderAttach = RegionCylinderAttach.ExtrudeAsSolid(New Vector3D(0, (LngthAttach), 0), 0.01)

            Dim CircleCylinderAttachIn As New Circle(Plane.XZ, PointCylinderAttach, (Dcyl.Inches - 2 * Tcyl.Inches) / 2)
            Dim CompositeCylinderAttachIn As New CompositeCurve(CircleCylinderAttachIn)
            Dim RegionCylinderAttachIn As New Region(CompositeCylinderAttachIn)
            CylinderAttach.ExtrudeRemove(RegionCylinderAttachIn, New Vector3D(0, (LngthAttach), 0), 0.01, False)
            LugAll.Add(CylinderAttach, "Attachment")
        End If

        ' Dimensions are added before the loop so they get the same transform as the solids.
        If ShowDimensions Then LugAll.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, CType(TextSize, Single)))

        For Each ent As Entity In LugAll
            ' Every entity, mirrored copies and dimensions included, gets the same placement and
            ' rotation.
            Entity_Adjust(ent, X, Y, Z, rX, rY, rZ, Hole_Pt, Rotation_Angle, Rotation_Vector, Rotation_Pt)
        Next

        Return LugAll

    End Function

    ''' <summary>
    ''' Dimensions are built in the same local frame as Entities. If any call throws, the entities
    ''' already added are returned rather than the exception.
    ''' </summary>
    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As EntityList
        Dim colEnt As New EntityList
        Try

            ' The extra 0.001 places the diameter dimensions and section circles just beyond the
            ' outer keeper face.
            Dim offset As Double = Dcyl.Inches / 2 + Lt.Inches + 0.001

            'first lug
            Dim Break1 As New DimensionDiameter()
            colEnt.Add(Break1.Create(Plane.YZ, New Point3D(offset, 0, 0), Dk.Inches, PublicUnits.Unit.Length.In_mm, "Dk", False, 40, LugShiftRotate, TextSize, Dk.Inches * 1.00), "Dimensions")
            'The Following line sets up the Lt Dimension


            'The following dimension is for Lt.  Note that order of the reference point is OPPOSITE
            'the way it would normally be done (as you can see)
            'To make from index 0 to index 1 construct with 1 then 0
            Dim PT1 As New Point3D(Dcyl.Inches / 2, 0, 0)
            Dim PT2 As New Point3D(Dcyl.Inches / 2 + Lt.Inches, 0, 0)
            colEnt.Add(DimensionHorizontal.Create(Plane.XY, PT2, PT1, Lt.Inches, PublicUnits.Unit.Length.In_mm, "Lt", LugShiftRotate, TextSize, -Dk.Inches * 1.25, True, True, False, True), "Dimensions")

            PT1 = New Point3D(Dcyl.Inches / 2 + Lt.Inches - Tko.Inches, 0, 0)
            PT2 = New Point3D(Dcyl.Inches / 2 + Lt.Inches, 0, 0)


            colEnt.Add(DimensionHorizontal.Create(Plane.XY, PT1, PT2, Tko.Inches, PublicUnits.Unit.Length.In_mm, "Tko", LugShiftRotate, TextSize, -Dk.Inches * 1.00, True, True, False, True), "Dimensions")

            ' The Tki dimension spans tip - Tko - Wk - Tki to tip - Tko - Wk, matching where
            ' Entities places the inner keeper.
            PT2 = New Point3D(Dcyl.Inches / 2 + Lt.Inches - Tki.Inches - Tko.Inches - Wk.Inches, 0, 0)
            PT1 = New Point3D(Dcyl.Inches / 2 + Lt.Inches - Wk.Inches - Tko.Inches, 0, 0)
            colEnt.Add(DimensionHorizontal.Create(Plane.XY, PT1, PT2, Tki.Inches, PublicUnits.Unit.Length.In_mm, "Tki", LugShiftRotate, TextSize, Dk.Inches * 1.35, True, True, False, True), "Dimensions")

            ' The Wk dimension spans the gap between the two keepers.
            PT2 = New Point3D(Dcyl.Inches / 2 + Lt.Inches - Tko.Inches - Wk.Inches, 0, 0)
            PT1 = New Point3D(Dcyl.Inches / 2 + Lt.Inches - Tko.Inches, 0, 0)


            colEnt.Add(DimensionHorizontal.Create(Plane.XY, PT1, PT2, Wk.Inches, PublicUnits.Unit.Length.In_mm, "Wk", LugShiftRotate, TextSize, Dk.Inches * 0.75, True, True, False, True), "Dimensions")

            'Pipe b4 keeper plate(s)
            Dim Pb41 As New Circle(Plane.YZ, New Point3D(offset, 0, 0), Dt.Inches.Value / 2)
            Dim Pb42 As New Circle(Plane.YZ, New Point3D(offset, 0, 0), Dt.Inches.Value / 2 - Tt.Inches)
            colEnt.Add(Pb41, "Dimensions")
            colEnt.Add(Pb42, "Dimensions")

            Dim fb As New DimensionDiameter
            colEnt.Add(fb.Create(Plane.YZ, New Point3D(offset, 0, 0), Dt.Inches.Value, PublicUnits.Unit.Length.In_mm, "Dt", False, 10.00, LugShiftRotate, TextSize, Dt.Inches.Value * 0.75), "Dimensions")

            ' The Tt dimension runs on the -Z side, from the bore radius to the outer radius of
            ' the pipe.
            PT1 = New Point3D(offset, 0, -(0.5 * Dt.Inches - Tt.Inches))
            PT2 = New Point3D(offset, 0, -(0.5 * Dt.Inches))

            colEnt.Add(DimensionHorizontal.Create(Plane.YZ, PT1, PT2, Tt.Inches, PublicUnits.Unit.Length.In_mm, "Tt", LugShiftRotate, TextSize, -Dt.Inches * 1.25, True, True, False, True), "Dimensions")

            Return colEnt
        Catch ex As Exception
            Return colEnt
        End Try

    End Function

#End Region


#Region "Properties"
    'Element Lugs:  The strong access of an element Lug is Y
    'The strong axis of a Cheek Lug is Z (not typically used in WRC Bulletin)
    Public Overrides ReadOnly Property AxisAxial As Vector3D
        Get
            ' The axial axis is Y, the same axis the cylinder is extruded along in Entities.
            Return Vector3D.AxisY
        End Get
    End Property

    Public Overrides ReadOnly Property AxisWeak As Vector3D
        Get
            Return Vector3D.AxisX
        End Get
    End Property

    Public Overrides ReadOnly Property AxisStrong As Vector3D
        Get
            Return Vector3D.AxisZ
        End Get
    End Property


    Public Overrides ReadOnly Property StackRotation As Vector3D
        Get
            Return New Vector3D(0, 90, -90)
        End Get
    End Property

    Public Overrides Function DescAttach() As String

        Return "Local Stress for Trunnion"

    End Function

    Public Overrides ReadOnly Property LineModulusRepad As ClsLineModulus
        Get

            ' Line Load Calculations
            'LlRepad = 1 / (D1^2 / Aw + D1 ^ 3 / (6 Iw)) (Halphen and Eisenberg 3.2.3)
            '   D1 = diameter of the circle going through the centerline of the Repad
            '   Aw = area of Lug weld
            '   Iw = moment of inertia of Lug weld

            Dim Wrpd As Length = AttachCylinder.RadialWidth
            ' D = Dt + 2·RadialWidth, such as 10.75 + 2·2 = 14.75. It is paired with the repad
            ' weld AttachCylinder.Rwld.
            Dim D As New Length(Me, "D", $"Diameter: {Dt}+2•{Wrpd}", Nothing, Nothing) With {.SetDefaultValue = Length.From.Inches(Dt.Inches + 2 * Wrpd.Inches)}
            Return New ClsLineModulus("Circle", D, AttachCylinder.Rwld, Axes.Z, Axes.Y, Axes.X)
        End Get
    End Property

    Public Overrides ReadOnly Property LineModulusAttach As ClsLineModulus
        Get
            'LlAttach = 1/ (D ^ 2 / Aw + D ^ 3 / (6 Iw))  (Halphen and Eisenberg 3.2.3)

            Return New ClsLineModulus("Circle", Dt, Twa, Axes.Z, Axes.Y, Axes.X)
        End Get
    End Property

    ''' <summary>
    ''' Set through its backing field in the constructor.
    ''' </summary>
    Public Overrides ReadOnly Property CylinderAxisWRC As Axes

    Public Overrides ReadOnly Property AttachAxisWRC As Axes

    Public Overrides ReadOnly Property AttachCirc As Units.Length
        Get
            ' Both attachment sizes are Dt, because the pipe section is round; each copy carries
            ' its own name.
            Return CType(Dt.CopyTo(Me, "AttachCirc"), Units.Length)
        End Get
    End Property

    Public Overrides ReadOnly Property AttachLong As Units.Length
        Get
            Return CType(Dt.CopyTo(Me, "AttachLong"), Units.Length)
        End Get
    End Property
#End Region


#Region "LoadOnPipe"

    ''' <summary>
    ''' In OrientForces, it is assumed that the only the bending moment changes due to an offset.
    ''' </summary>
    ''' <param name="Load">The Load on the Lug.  Fx is the longitudinal of the Lug.
    '''                                          Fy is the component perpendicular to Dt and the yr axis.
    '''                                          Fz is the component perpendicular to Dt and the zr axis.
    ''' </param>
    ''' <returns>The load on the attachment.  Ft is tangential to Dt. when yo on the centerline for the lug.
    '''                                       Qs is perpendicular to Dt.and quasi horizontal when 0 clocking </returns>
    ''' <remarks></remarks>
    Public Function LoadOnPipeBase(Load As ClsPtLoad) As ClsPtLoad
        ' The forces pass through unchanged; only the moments are derived here.
        Dim LoadPipe As New ClsPtLoad
        With LoadPipe
            .Fx = Load.Fx
            .Fy = Load.Fy

            .Fz = Load.Fz

            ' Torque from friction is the transverse resultant × CoefOfFriction × Dt/2. For Fy 3,
            ' Fz 4, μ 0.4 and Dt 10.75: 5 × 0.4 × 5.375 = 10.75 kip-in.
            .Mx.KipInch.Value = ((.Fy.Kips ^ 2 + .Fz.Kips ^ 2) ^ 0.5) * CoefOfFriction.Value * (Dt.Inches.Value / 2)
            'Since the pipe trunnion is smaller than the diameter
            .My.KipInch.Value = -.Fz.Kips * (Lt.Inches - Tko.Inches)
            ' With the same arm, Fy 3 gives Mz = 34.875 kip-in.
            .Mz.KipInch.Value = (.Fy.Kips) * (Lt.Inches - Tko.Inches)

            ' Num and LugDescription are copied so that results stay tied to the source load.
            .Num = Load.Num
            .LugDescription = Load.LugDescription
        End With

        Return LoadPipe

    End Function


#End Region

#Region "Weld Stress Calcs"

    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            Dim Checks As New List(Of ClsStressCheckCollection)


            ' The lug weld check is dropped when IsFP is set, and the keeper weld check when IsFPk
            ' is set; the remaining checks are always added in this order.
            If Not IsFP Then AddCheckWeldLug(Checks)
            If Not IsFPk Then AddCheckWeldKeeper(Checks)

            AddCheckWeldRepad(Checks)

            AddCheckPipeStress(Checks)

            AddCheckKeeper(Checks)

            AddCheckLocalStress(Checks)
            Return Checks
        End Get
    End Property
#End Region

#Region "Validation"

    Public Overrides Sub Validate()
        ' Re-entry guard: a parent that validates back into this lug returns here at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        'If the lug is part of a vessel, make sure the vessel is validated too
        Dim ParentVessel = Parent
        If ParentVessel Is Nothing Then
        Else
            ' The parent is validated before this lug's own checks.
            ParentVessel.Validate
        End If

        MyBase.Validate()
        Dim MaxTh As Double, Value As Double


        Dim Check As Double
        'Keeper
        'Dk Keeper ID (needs to be large enough to fit around Dt and the cheek plate.
        Check = Dt.Inches.Value + 2 * Twa.Inches
        With Dk
            .Inches.ValueMeets(">", Check, , , , 0.01)

            ' Upper limit on Dk: Dt + 12.
            Check = Dt.Inches.Value + 12.0
            .Inches.ValueMeets("<=", Check, , , , -1.0)

            Check = Dt.Inches.Value + 4.0   'This is configuration dependent.
            .Inches.ValueMeets(">=", Check, , False, True, 0.01)

        End With

        With Dt
            ' MaxTh = Dcyl·cos(2·RadialWidth/Dcyl); for Dcyl 48 and RadialWidth 2 this is about
            ' 47.83, the limit for Dt.
            MaxTh = AttachCylinder.Dcyl.Inches * Math.Sin(Math.PI / 2 - 2 * AttachCylinder.RadialWidth.Inches / AttachCylinder.Dcyl.Inches)
            .Inches.ValueMeets("<=", MaxTh, , , , 0.01)

            ' For Dcyl 48, Dt 10.75 and Dk 14.75: asin(0.7288) = 0.8172, and 48 × (1.5708 -
            ' 0.8172)/2 ≈ 18.09. The Rmax check runs only when this value is positive.
            Value = AttachCylinder.Dcyl.Inches * (Math.PI / 2 - Math.Asin(Dt.Inches.Value / Dk.Inches.Value)) / 2
            If Value > 0 Then MyBase.ValueMeets("Rmax", Value, "<=", Value, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)
        End With

        With Lt
            ' The stub must be longer than Tw plus both keeper thicknesses and the gap Wk between
            ' the keepers.
            .Inches.ValueMeets(">", Tw + Tko.Inches + Tki.Inches + Wk.Inches, , , , 0.01)

            Check = 6   '6 inches This is configuration dependent.
            .Inches.ValueMeets(">=", Check, "Typically a trunnion is >= 6 in [150 mm]", False, True, 0.01)
        End With

        With Wk
            ' Wk must be at least 2·Tw.
            .Inches.ValueMeets(">=", 2 * Tw, , , , 0.01)

            .Inches.ValueMeets(">=", 2, "Recommended spacing to allow a sling to fit.", False, True, 0.01)
        End With

        With CoefOfFriction
            .Places3.ValueMeets(">", 0, "A typical coefficient of friction is 0.4 or greater.", False, True, 0.01)

        End With

        With Twk
            ' Weld checks run only when Twk is shown.
            If Twk.IsVisible Then
                .Inches.ValueMeets(">", 0, "Weld size must be > 0")
                .Inches.ValueMeets(">=", 0.25, "Keeper plates are typically ≥ 0.25 in [6 mm].", False, True, 0.01)
            End If

        End With

        'Pipe
        'Dt And Tt
        With Dt
            .Inches.ValueMeets(">", 0)
            ' Dt > 2·Tt keeps the bore positive; Entities would otherwise clamp it.
            .Inches.ValueMeets(">", 2 * Tt.Inches)
        End With
        With Tt
            .Inches.ValueMeets(">", 0)
        End With


        ' Cleared at the end so that the next call runs.
        DisableValidation = False
    End Sub

#End Region

    'Applies to all lugs
    Public Overrides ReadOnly Property LoadPoints As IEnumerable(Of Point3D)
        Get
            'Following works for both stubs and trunnions
            Dim Len As Double = (Dcyl.Inches / 2) + Lt.Inches - T.Inches / 2
            ' One load point per stub, at ±(Dcyl/2 + Lt - T/2) on X, mirroring the two stubs drawn
            ' in Entities.
            Dim Pts As New List(Of Point3D)
            Pts.Add(New Point3D(-Len, 0, 0))
            Pts.Add(New Point3D(Len, 0, 0))
            Return Pts
        End Get
    End Property

End Class
