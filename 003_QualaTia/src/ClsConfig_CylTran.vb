' Defines a lug configuration for a plate lug welded onto the outside of a cylinder, optionally
' with side stiffener plates and a reinforcing pad. The constructor fixes its identity, analysis
' type and cylinder attachment. Overridden properties derive the weld groups, footprints and
' checks from the lug dimensions (W1, W2, L1, L2, T, Radius), the stiffeners (Ts, Ws) and the pad
' (Rw, Rl, Rt, Rwld). The geometry members share the private Drop value so that the outline,
' welds, pad and cylinder solid meet on the same curved surface. Entities gathers all of these
' into one drawing list.
Imports System.ComponentModel
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.PublicUnits
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex.Utilities
Imports ZalsaDex.Enumerations
Imports devDept.Eyeshot.Translators
Imports ZalsaDex.Html
Imports System.Math

<Serializable>
Public Class ClsConfig_CylTran : Inherits LugBase
    Public Sub New()
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "Cylinder Transverse",
            .ToolTip = "Lug welded onto the Outer Diameter of the cylinder so that the mid-plane of the lug is perpendicular to the longitudinal axis of the cylinder.",
            .ImageSource = "/Resources/Config/Lug_Cylinder_Transverse.png"
        }

        Id = "Lug_Cylinder_Transverse"
        SoloPostID = 3

        AnalysisType = LugAnalysisTypes.PltPer
        AttachmentType = "Cylinder"
        AttachCylinder = New ClsAttachCylinder(True, False)
        ' Stiffeners is built from Id, so Id must be assigned before this line. DisableValidation
        ' ends False so that later Validate calls run.
        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)
        DisableValidation = False
    End Sub

#Region "Basic Variables"
#Region "Local Stress Stuff"
    Protected Overrides ReadOnly Property IsLocalStressVisible As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property LineModulusRepad As ClsLineModulus
        Get
            ' The pad weld group is a rectangle of Rw by Rl, with Rwld as the weld size.
            Return New ClsLineModulus("Rectangle", Rw, Rl, AttachCylinder.Rwld, Axes.Y, Axes.X, Axes.Z)
        End Get
    End Property

    Public Overrides ReadOnly Property LineModulusAttach As ClsLineModulus
        Get
            ' With stiffeners, the weld group is I-shaped, and its depth argument is W1 + 2·Ts,
            ' the lug plus both stiffener plates. For example, W1 = 6 and Ts = 0.5 give 7. Without
            ' stiffeners, only the two welds along the lug faces are used.
            If IsStiff Then
                Return New ClsLineModulus("I Shape Single Flange Welds", Ws, Length.From.Inches(W1.Inches + 2 * Ts.Inches), T, Ts, Twa, Axes.Y, Axes.X, Axes.Z)
            Else
                Return New ClsLineModulus("Double Vertical", T, W1, Twa, Axes.Y, Axes.X, Axes.Z)
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property CylinderAxisBednar As Axes = Axes.Y
    Public Overrides ReadOnly Property AttachAxisBednar As Axes = Axes.Z
    Public Overrides ReadOnly Property CylinderAxisWRC As Axes = Axes.Y
#End Region

    ''' <summary>
    ''' Gives the footprint across the cylinder. It is W1 + 2·Ts with stiffeners, or W1 + 2·Twa
    ''' without them. For example, W1 = 6 and Twa = 0.25 give 6.5. The label text captures the
    ''' values at the moment of reading, while BaseOverrideGet computes the number from the lug
    ''' passed to it.
    ''' </summary>
    Public Overrides ReadOnly Property AttachCirc As Length
        Get
            With Me

                Dim NewLen As Length
                If IsStiff Then
                    NewLen = New Length(Me, Subscript("W", "ca"), $"Circumferential Width: {.W1}+2•{.Ts}")
                    NewLen.BaseOverrideGet = Function(x As ClsConfig_CylTran) x.W1.Inches + 2 * x.Ts.Inches
                Else
                    NewLen = New Length(Me, Subscript("W", "ca"), $"Circumferential Width: {.W1}+2•{.Twa}")
                    NewLen.BaseOverrideGet = Function(x As ClsConfig_CylTran) x.W1.Inches + 2 * x.Twa.Inches
                End If
                Return NewLen
            End With
        End Get
    End Property

    ''' <summary>
    ''' With stiffeners, the footprint along the cylinder is the stiffener length Ws, and the Ws
    ''' object itself is returned. Otherwise it is the lug thickness plus both weld legs, so T = 1
    ''' and Twa = 0.25 give 1.5.
    ''' </summary>
    Public Overrides ReadOnly Property AttachLong As Length
        Get
            With Me
                If IsStiff Then
                    Return .Ws
                Else
                    Dim NewLen As New Length(Me, Subscript("W", "la"), $"Longitudinal Width: {.T}+2•{.Twa}")
                    NewLen.BaseOverrideGet = Function(x As ClsConfig_CylTran) x.T.Inches + 2 * x.Twa.Inches
                    Return NewLen
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' Gives the height of the hole centre above the lug base. OutlineLug places the base L1 + L2
    ''' below the centre point.
    ''' </summary>
    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            Return L1.Inches + L2.Inches.Value
        End Get
    End Property
#End Region

#Region "Validation"

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return UIEntries_Builder(True, False, False, False, True, False, True)
        End Get
    End Property

    Public Overrides ReadOnly Property Lunbraced As Length
        Get
            ' Each read returns a copy of LunbracedBacking1 stored under the name "Lunbraced".
            Return DirectCast(LunbracedBacking1.CopyTo(Me, "Lunbraced"), Length)
        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String)
        ' Every key written by this lug is nested under its Id. For example, prefix "Lug." gives
        ' keys such as "Lug.Lug_Cylinder_Transverse.LocalStressBasis".
        prefix = prefix & Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPer(prefix)
        AttachCylinder.FileIO(prefix)
        ValretroFileIO.LineIO(prefix & "LocalStressBasis", LocalStressBasis, "WRC 537")
    End Sub

    ''' <summary>
    ''' Guards against re-entry. While this runs, DisableValidation is True, so a nested call back
    ''' into this lug, for example through Parent.Validate, returns at once.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ' The parent is validated before the lug's own rules. With no parent, this line is
        ' skipped.
        Parent?.Validate()

        Validate_Lug_PltPer()

        With Me
            If IsRepad Then
                ' The lug, both stiffener plates and both weld legs must fit within the pad
                ' width. For example, Rw = 10, Ts = 0.5 and Twa = 0.25 allow W1 up to 10 - 1 -
                ' 0.5 = 8.5.
                .W1.Inches.ValueMeets("<=", .Rw.Inches - 2 * .Ts.Inches - 2 * .Twa.Inches, AttachCylinder.ErrorLugFitOnRepadWidth)
                ' This is the same fit, solved for the stiffener thickness. With Rw = 10, W1 = 8
                ' and Twa = 0.25, Ts must stay below (10 - 8 - 0.5) / 2 = 0.75.
                .Ts.Inches.ValueMeets("<", (.Rw.Inches - .W1.Inches.Value - 2 * .Twa.Inches) / 2, AttachCylinder.ErrorLugFitOnRepadWidth)
                ' The stiffener length must not exceed the pad length along the cylinder.
                .Ws.Inches.ValueMeets("<=", .Rl.Inches, AttachCylinder.ErrorLugFitOnRepadLength)
            End If

            ' Checked with or without a pad: the lug, two stiffener thicknesses and two weld legs
            ' must be narrower than the cylinder diameter. Ts is subtracted even when there are no
            ' stiffeners. For example, Dcyl = 10, Ts = 0.5 and Twa = 0.25 allow W1 below 8.5.
            .W1.Inches.ValueMeets("<", .Dcyl.Inches - 2 * .Ts.Inches - 2 * .Twa.Inches, "Lug is too wide to fit on the cylinder.", False)
        End With
        ' The base checks run last, while the re-entry flag is still set.
        MyBase.Validate()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Gives the same quantity as AttachLong, as a plain number in inches.
    ''' </summary>
    Public Overrides ReadOnly Property LengthAlongCylAxis As Double
        Get
            With Me
                Return If(.IsStiff, .Ws.Inches.Value, .T.Inches + 2 * .Twa.Inches)
            End With
        End Get
    End Property

    ''' <summary>
    ''' Unlike AttachCirc, both weld legs are always added here. With W1 = 6, Ts = 0.5 and Twa =
    ''' 0.25 and stiffeners present, this gives 7.5, while AttachCirc gives 7.
    ''' </summary>
    Public Overrides ReadOnly Property WidthAcrossCylAxis As Double
        Get
            With Me
                Return .W1.Inches + If(.IsStiff, 2 * .Ts.Inches, 0) + 2 * .Twa.Inches
            End With
        End Get
    End Property
#End Region
#Region "Geometry"
    ''' <summary>
    ''' Builds weld sweeps: a profile swept along the curved base of the lug and, when the
    ''' stiffeners are valid, profiles along the inner and outer stiffener edges. All points are
    ''' offset from CenterPoint, the hole centre.
    ''' </summary>
    Public Overrides ReadOnly Property Welds_Lug(ByVal CenterPoint As Point3D) As ClsSweep_Collection
        Get
            With Me
                Dim returnList As New ClsSweep_Collection
                Dim centers(30) As Point3D

                ' This is the left base corner on the back face (z = -T/2). Point 16 is the right
                ' corner, W1 further along X.
                centers(15) = RelativePoint(CenterPoint, -.W1.Inches / 2 - .W2.Inches, -.L1.Inches - .L2.Inches, -.T.Inches / 2)

                centers(16) = RelativePoint(centers(15), .W1.Inches, 0, 0)

                ' The centre of the base arc sits the cylinder-plus-pad radius below the lug base,
                ' raised by Drop, on the lug's mid-line, which is shifted by -W2.
                centers(24) = RelativePoint(CenterPoint, -.W2.Inches, -.L1.Inches - .L2.Inches - .Dcyl.Inches / 2 - .Rt.Inches + .Drop, -.T.Inches / 2)

                Dim LeftSideArc As New List(Of ICurve) From {New Arc(centers(24), centers(15), centers(16))}

                Dim LeftSideWeld As New ClsLineClosedLoop
                LeftSideWeld.Add(CenterPoint, -.W1.Inches / 2 - .W2.Inches, -.L1.Inches - .L2.Inches, -.T.Inches / 2)
                ' Takes the angle of the line from the arc centre to the left corner, so the weld
                ' leg's sideways part follows the tilt of the curved surface there. Abs makes that
                ' part always point outward, to negative X.
                Dim LeftSideWeldDeltaX As Double = .Twa.Inches * Sin(ATan((centers(15).X - centers(24).X) / (centers(15).Y - centers(24).Y)))
                LeftSideWeld.AddRelativeToLast(-Abs(LeftSideWeldDeltaX), .Twa.Inches, 0)
                LeftSideWeld.AddRelativeToLast(LeftSideWeldDeltaX * 0, -.Twa.Inches, -.Twa.Inches)

                returnList.Add(New ClsSweep("Lug", LeftSideArc, LeftSideWeld.ListICurve, Nothing, New List(Of Plane) From {Plane.XY}))

                If .Stiffeners.IsStiffValid Then
                    Dim AttachInsideCircle As New ClsLineClosedLoop
                    AttachInsideCircle.Add(CenterPoint, -.W1.Inches / 2 - .W2.Inches, -.L1.Inches - .L2.Inches, -.T.Inches / 2)
                    ' The inner stiffener weld path runs along Z from the lug's back face (-T/2)
                    ' to the stiffener end at -Ws/2.
                    AttachInsideCircle.AddRelativeToLast(0, 0, -.Ws.Inches / 2 + .T.Inches / 2)

                    Dim AttachInsideProfile As New ClsLineClosedLoop
                    AttachInsideProfile.Add(CenterPoint, -.W1.Inches / 2 - .W2.Inches, -.L1.Inches - .L2.Inches, -.T.Inches / 2)
                    AttachInsideProfile.AddRelativeToLast(.Twa.Inches, 0, 0)
                    AttachInsideProfile.AddRelativeToLast(-.Twa.Inches, .Twa.Inches, 0)

                    returnList.Add(New ClsSweep("InsideStiff", AttachInsideCircle.ListICurve, AttachInsideProfile.ListICurve, Nothing, New List(Of Plane) From {PlaneLugCenter, Plane.XY}))

                    ' Gives the extra drop of the curved surface at the stiffener's outer face
                    ' (W1/2 + Ts from the mid-line) beyond the drop at the lug edge. The outer
                    ' weld starts that much lower.
                    Dim StiffDrop As Double = ValretroFunctions.ArcDrop(.Dcyl.Inches + 2 * .Rt.Inches, .W1.Inches / 2 + .Ts.Inches) - .Drop

                    Dim AttachOutsideCircle As New ClsLineClosedLoop
                    AttachOutsideCircle.Add(CenterPoint, -.W1.Inches / 2 - .W2.Inches - .Ts.Inches, -.L1.Inches - .L2.Inches - StiffDrop, -.Ws.Inches / 2)
                    ' The outer weld path covers the full stiffener length, from -Ws/2 to +Ws/2.
                    AttachOutsideCircle.AddRelativeToLast(0, 0, .Ws.Inches)

                    Dim AttachOutsideProfile As New ClsLineClosedLoop
                    AttachOutsideProfile.Add(CenterPoint, -.W1.Inches / 2 - .W2.Inches - .Ts.Inches, -.L1.Inches - .L2.Inches - StiffDrop, -.Ws.Inches / 2)
                    AttachOutsideProfile.AddRelativeToLast(-.Twa.Inches, 0, 0)
                    AttachOutsideProfile.AddRelativeToLast(.Twa.Inches, .Twa.Inches, 0)

                    returnList.Add(New ClsSweep("OutsideStiff", AttachOutsideCircle.ListICurve, AttachOutsideProfile.ListICurve, Nothing, New List(Of Plane) From {PlaneLugCenter}))
                End If

                Return returnList
            End With
        End Get
    End Property

    ''' <summary>
    ''' Builds the closed flat outline: the left edge, the top arc about the hole centre, the right
    ''' edge, and a base arc that follows the cylinder.
    ''' </summary>
    Public Overrides ReadOnly Property OutlineLug(CenterPoint As Point3D) As List(Of ICurve)
        Get
            Dim Pt(40) As Point3D

            ' Each side edge runs from the top of its straight part (height L1) to a tangent point
            ' on the Radius circle. This line is the distance from the left edge point to the hole
            ' centre, with offsets W1/2 + W2 across and L2 up.
            Dim HoleCornerRadius = (((W1.Inches.Value / 2) + W2.Inches.Value) ^ 2 + L2.Inches.Value ^ 2) ^ 0.5
            Dim phi As Double = Acos(Radius.Inches / HoleCornerRadius)
            Dim alpha As Double = Atan(L2.Inches.Value / ((W1.Inches.Value / 2) + W2.Inches.Value))
            ' phi is the angle between that line and the radius to the tangent point, and alpha is
            ' the line's slope, so beta places the tangent point. For example, W1 = 6, W2 = 0, L2
            ' = 4 and Radius = 3 give a distance of 5 and phi = alpha ≈ 53.13°. So beta = 0, and
            ' the edge meets the circle at its side, 3 left of the centre.
            Dim beta As Double = phi - alpha
            Dim FilletX As Double = L1.Inches + L2.Inches + Radius.Inches * Sin(beta)
            Dim FilletY As Double = -Radius.Inches * Cos(beta)

            ' The right edge uses the same construction with W1/2 - W2, because W2 shifts the lug
            ' body to the left of the hole.
            Dim CornerRadXHole = ((W1.Inches / 2 - W2.Inches) ^ 2 + L2.Inches ^ 2) ^ 0.5
            Dim CornerRadXphi As Double = Acos(Radius.Inches / CornerRadXHole)
            Dim CornerRadXalpha As Double = Atan(L2.Inches / (W1.Inches / 2 - W2.Inches))
            Dim CornerRadXbeta As Double = CornerRadXphi - CornerRadXalpha
            Dim CornerRadXFilletX As Double = L1.Inches + L2.Inches + Radius.Inches * Sin(CornerRadXbeta)
            Dim CornerRadXFilletY As Double = Radius.Inches * Cos(CornerRadXbeta)

            Dim LugCenter As New Point3D(CenterPoint.X, CenterPoint.Y - L1.Inches - L2.Inches, CenterPoint.Z)

            Pt(0) = RelativePoint(LugCenter, -W1.Inches / 2 - W2.Inches, 0, 0)
            Pt(1) = RelativePoint(LugCenter, -W1.Inches.Value / 2 - W2.Inches, L1.Inches, 0)
            ' The X and Y offsets are given as FilletY and FilletX. These names are swapped
            ' relative to their use.
            Pt(2) = RelativePoint(LugCenter, FilletY, FilletX, 0)
            Pt(3) = RelativePoint(LugCenter, CornerRadXFilletY, CornerRadXFilletX, 0)
            Pt(4) = RelativePoint(LugCenter, W1.Inches.Value / 2 - W2.Inches, L1.Inches, 0)
            Pt(5) = RelativePoint(LugCenter, W1.Inches.Value / 2 - W2.Inches, 0, 0)
            Pt(6) = RelativePoint(LugCenter, 0, L1.Inches + L2.Inches.Value, 0)

            Dim lstCurves As New List(Of ICurve)
            With lstCurves
                .Clear()

                ' With no straight part (L1 = 0), the side line runs directly from the base corner
                ' to the tangent point.
                If L1.Inches > 0 Then
                    .Add(New Line(Pt(0), Pt(1)))
                    .Add(New Line(Pt(1), Pt(2)))
                Else
                    .Add(New Line(Pt(0), Pt(2)))
                End If

                ' When the diameter matches W1 within 0.01, the top is drawn as an exact half
                ' circle about the hole centre, not as an arc through the computed tangent points.
                If Radius.Inches > 0 And W1.Inches.Value > 0 And IsMatch(Radius.Inches * 2, W1.Inches.Value, 0.01) Then
                    .Add(New Arc(Pt(6), Radius.Inches, 0, Math.PI))
                Else
                    .Add(New Arc(Pt(6), Pt(2), Pt(3)))
                End If

                If L1.Inches > 0 Then
                    .Add(New Line(Pt(3), Pt(4)))
                    .Add(New Line(Pt(4), Pt(5)))
                Else
                    .Add(New Line(Pt(3), Pt(5)))
                End If

                ' The base arc is centred on the cylinder (plus pad, if present) below the lug,
                ' matching the centre used for the welds and the cylinder solid.
                Dim OD_HoleFix As Double = Dcyl.Inches / 2 + If(IsRepad, Rt.Inches, 0)
                Dim PtCornerCenter As Point3D = RelativePoint(LugCenter, -W2.Inches, -OD_HoleFix + Drop, 0)
                .Add(New Arc(PtCornerCenter, Pt(0), Pt(5)))
            End With

            Return lstCurves

        End Get
    End Property

    ''' <summary>
    ''' Gives the drop of the cylinder-plus-pad surface over half the lug width. It is shared by the
    ''' welds, the outline and the cylinder placement.
    ''' </summary>
    Private ReadOnly Property Drop As Double
        Get
            Return ValretroFunctions.ArcDrop(Dcyl.Inches + 2 * Rt.Inches, W1.Inches / 2)
        End Get
    End Property
#End Region


    Public Overrides Function Cyl_Len() As Double
        ' Gives the drawn cylinder length, the largest of these values. For example, Rl = 0, Ws =
        ' 4 and Dcyl = 10 give 12. The 0.1 floor keeps it positive when all the values are zero.
        Return {3 * Rl.Inches, 3 * Ws.Inches, 0.5 * Dcyl.Inches, 0.1}.Max
    End Function

#Region "Plotting Entities"
    Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double, Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D, LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList
        ' Nothing is drawn unless there are loads or the lug is part of a lift system.
        If Not (Loads.IsLoad Or IsLiftSys) Then Return New EntityList

        Dim ents As New EntityList
        ' If any step throws, the empty Catch lets the entities added so far be returned.
        Try

#Region "Generate Entities"
            ents.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))
            ents.AddRange(Entities_PartialStiffeners(HoleCenterPoint), "Stiffeners")
            ents.AddRange(Entities_Repad(HoleCenterPoint), "Repad")

            '==== Create Attachment Cylinder ====
            Dim AttachCylinder_Semicircle_Plan As List(Of ICurve) = Create_Geometry_Cylinder(Dcyl.Inches, Tcyl.Inches, Cyl_Len)
            Dim AttachCylinder_Semicircle_Solid As Solid = New Region(New CompositeCurve(AttachCylinder_Semicircle_Plan)).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY)
            ' The two quarter turns carry the revolve axis from Y to X and then to Z. The drawn
            ' cylinder therefore runs along Z, normal to the XY plane of the lug outline.
            AttachCylinder_Semicircle_Solid.Rotate(-Math.PI / 2, Vector3D.AxisZ)
            AttachCylinder_Semicircle_Solid.Rotate(-Math.PI / 2, Vector3D.AxisY)
            ' Moves the cylinder centre to the same point as the base-arc centre in OutlineLug.
            AttachCylinder_Semicircle_Solid.Translate(New Vector3D(-W2.Inches, -L1.Inches - L2.Inches.Value - Dcyl.Inches / 2 - Rt.Inches + Drop, 0))
            ents.Add(AttachCylinder_Semicircle_Solid, "Attachment")

            If ShowDimensions Then
                ents.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))
            End If

#End Region


            Return ents


        Catch ex As Exception
        End Try

        Return ents
    End Function

    Public Overrides ReadOnly Property Entities_Repad(CenterPoint As Point3D) As EntityList
        Get
            Dim returnList As New EntityList

            If IsRepad Then
                ' theta is the half-angle the pad width takes up on the cylinder. For example, Rw
                ' = 5 and Dcyl = 10 give 30°, so the pad spans 60°.
                Dim theta As Double = ASin(Rw.Inches / 2 / (Dcyl.Inches / 2))
                Dim y1Neg As Double = ((0.5 * Dcyl.Inches + Rt.Inches) ^ 2 - (0.5 * W1.Inches) ^ 2) ^ 0.5
                ' y1Neg is the vertical distance from the cylinder centre to the lug base corners,
                ' so PtRepad0 is the cylinder centre.
                Dim PtRepad0 As Point3D = RelativePoint(CenterPoint, -W2.Inches, -L1.Inches - L2.Inches - y1Neg, 0)

                '==== Create Solid Repad ====
                Dim plRepad As New ClsLineClosedLoop
                plRepad.Add(PtRepad0, 0, Dcyl.Inches / 2, -Rl.Inches / 2)
                plRepad.AddRelativeToLast(0, Rt.Inches, 0)
                plRepad.AddRelativeToLast(0, 0, Rl.Inches)
                plRepad.AddRelativeToLast(0, -Rt.Inches, 0)
                ' The profile is turned by theta, in degrees here, and then revolved through
                ' -2·theta, in radians, so the pad spans ±theta about the lug.
                plRepad.Rotate(PtRepad0, Vector3D.AxisZ, theta * (180 / Math.PI))

                Dim Repad_Solid = New Region(New CompositeCurve(plRepad.ListICurve)).RevolveAsSolid(0, -theta * 2, Vector3D.AxisZ, PtRepad0)
                returnList.Add(Repad_Solid, "Repad")
                '==== End Solid Repad ====

                '==== Create Attachment-Repad Welds ====

                '==== Create Right Weld ====
                If Rwld.Inches > 0 Then
                    Dim plWeld As New ClsLineClosedLoop
                    plWeld.Add(PtRepad0, 0, 0, 0)
                    plWeld.AddRelativeToLast(0, Rwld.Inches, 0)
                    plWeld.AddRelativeToLast(-Rwld.Inches, -Rwld.Inches, 0)
                    plWeld.Translate(0, Dcyl.Inches / 2, -Rl.Inches / 2)
                    plWeld.Rotate(PtRepad0, Vector3D.AxisZ, theta * (180 / Math.PI))

                    Dim Weld_Solid = New Region(New CompositeCurve(plWeld.ListICurve)).ExtrudeAsSolid(New Vector3D(0, 0, Rl.Inches))
                    returnList.Add(Weld_Solid, "Welds")

                    Dim planeMirror As New Plane(PtRepad0, Vector3D.AxisX)
                    returnList.Add(MirrorEntity(planeMirror, Weld_Solid), "Welds")

                    '==== Create Left Weld ====
                    Dim plWeldLeft As New ClsLineClosedLoop
                    plWeldLeft.Add(PtRepad0, 0, 0, 0)
                    plWeldLeft.AddRelativeToLast(0, Rwld.Inches, 0)
                    plWeldLeft.AddRelativeToLast(0, -Rwld.Inches, Rwld.Inches)
                    plWeldLeft.Translate(0, Dcyl.Inches / 2, Rl.Inches / 2)
                    plWeldLeft.Rotate(PtRepad0, Vector3D.AxisZ, theta * (180 / Math.PI))

                    Dim Weld_SolidLeft = New Region(New CompositeCurve(plWeldLeft.ListICurve)).RevolveAsSolid(0, -theta * 2, Vector3D.AxisZ, PtRepad0)
                    returnList.Add(Weld_SolidLeft, "Welds")

                    returnList.Add(MirrorEntity(Plane.XY, Weld_SolidLeft), "Welds")
                End If
            End If

            ' This call is also made when there is no pad, but in that case
            ' Entities_Dimension_Repad returns an empty list.
            returnList.AddRange(Entities_Dimension_Repad(CenterPoint, New ClsEntityTransformation, 1))
            Return returnList
        End Get
    End Property

    Public Overrides Function Entities_Dimension_Repad(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ents As New EntityList

        If Not IsRepad Then Return ents

        ' This local Drop uses the bare cylinder diameter and hides the property of the same name.
        Dim Drop As Double = ValretroFunctions.ArcDrop(Dcyl.Inches, W1.Inches / 2)
        Dim PtStart As New Point3D(CenterPoint.X, CenterPoint.Y - (L1.Inches.Value + L2.Inches.Value) + Drop, CenterPoint.Z - Rl.Inches / 2)
        Dim PtEnd As New Point3D(CenterPoint.X, CenterPoint.Y - (L1.Inches.Value + L2.Inches.Value + Rt.Inches) + Drop, CenterPoint.Z - Rl.Inches / 2)
        ents.Add(DimensionVertical.Create(Plane.YZ, PtStart, PtEnd, Rt.Inches, Unit.Length.In_mm, "Rt", LugShiftRotate, TextSize, -Rl.Inches / 2, True, True), "Dimensions")

        PtStart = New Point3D(CenterPoint.X + Rw.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value + Rt.Inches), CenterPoint.Z + Rl.Inches / 2)
        PtEnd = New Point3D(CenterPoint.X + Rw.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value + Rt.Inches), CenterPoint.Z - Rl.Inches / 2)
        ents.Add(DimensionHorizontal.Create(Plane.ZX, PtStart, PtEnd, Rl.Inches, Unit.Length.In_mm, "Rl", LugShiftRotate, TextSize, Rl.Inches / 2, False, True, False, True), "Dimensions")

        PtStart = New Point3D(CenterPoint.X - Rw.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value - Rt.Inches), CenterPoint.Z - Rw.Inches / 2)
        PtEnd = New Point3D(CenterPoint.X + Rw.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value - Rt.Inches), CenterPoint.Z - Rw.Inches / 2)
        ents.Add(DimensionHorizontal.Create(Plane.XZ, PtStart, PtEnd, Rw.Inches, Unit.Length.In_mm, "Rw", LugShiftRotate, TextSize, 1.5 * Rl.Inches, True, True, True, True), "Dimensions")

        Return ents
    End Function
#End Region

#Region "FEA Settings"
    Protected Overrides ReadOnly Property StressChecks() As List(Of ClsStressCheckCollection)
        Get
            ' The check list is built once and cached in _StressChecks. The base checks come
            ' first, then the pad weld and local stress checks are appended. Later reads return
            ' the same list.
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks

                AddCheckWeldRepad(_StressChecks)

                AddCheckLocalStress(_StressChecks)
            End If

            Return _StressChecks
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property StackRotation As Vector3D
        Get
            Return New Vector3D(0, -90, 0)
        End Get
    End Property
End Class
