' Builds the lug's geometry in a frame with the hole centre at the origin: the lug base lies L1 +
' L2 below it along -Y, the lug centre line sits W2 to the left of the hole along X, and plate
' thickness runs along Z. Width queries turn a distance from the hole into the material width on
' each side of the hole: constant over the L1 base length, then tapering toward the hole over L2.
' The Entities_ members turn the same dimensions into Eyeshot solids and dimension annotations
' tagged with layer names. Most solid builders return an empty list on any exception, so a bad
' input drops only that part from the plot.
Imports System.Math
Imports ZalsaDex
Imports Units = ZalsaDex.Units
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput, ILugBase, IShackle

#Region "Axes"
    ''' <summary>
    ''' The base class returns a zero vector and fixed axes (axial Y, weak Z, strong X). These
    ''' members are Overridable, so a derived lug can reorient them; InPlane follows any override of
    ''' the axial and strong axes.
    ''' </summary>
    Public Overridable ReadOnly Property StackRotation As Vector3D Implements ILugBase.StackRotation
        Get
            Return New Vector3D
        End Get
    End Property

    Public Overridable ReadOnly Property AxisAxial As Vector3D Implements ILugBase.AxisAxial
        Get
            Return Vector3D.AxisY
        End Get
    End Property

    Public Overridable ReadOnly Property AxisWeak As Vector3D Implements ILugBase.AxisWeak
        Get
            Return Vector3D.AxisZ
        End Get
    End Property

    Public Overridable ReadOnly Property AxisStrong As Vector3D Implements ILugBase.AxisStrong
        Get
            Return Vector3D.AxisX
        End Get
    End Property

    ''' <summary>
    ''' The plane is spanned by the axial and strong axes through the origin. With the default axes
    ''' this is the XY plane, which holds the lug outline; the outline is then extruded along Z, the
    ''' weak axis.
    ''' </summary>
    Public ReadOnly Property InPlane As Plane Implements ILugBase.InPlane
        Get
            Return New Plane(Point3D.Origin, AxisAxial, AxisStrong)
        End Get
    End Property

    Public Overridable ReadOnly Property HoleCenterPoint As Point3D
        Get
            Return New Point3D
        End Get
    End Property
#End Region

#Region "Lug Geometry"
    Public Overridable Function IsLugSloped() As Boolean Implements ILugBase.IsLugSloped
        ' A taper needs a cantilever length L2 beyond 0.01 in, and either an offset hole (W2 > 0)
        ' or a base wider than the hole diameter. For example, W1 = 4, Radius = 1 and W2 = 0
        ' counts as sloped when L2 > 0.01.
        Return Not L2.Inches.IsZero(0.01) AndAlso (W2.Inches > 0 OrElse W1.Inches > 2 * Radius.Inches)
    End Function

    Public Overridable Function CantileverLength() As Double Implements ILugBase.CantileverLength
        Return L2.Inches
    End Function

    ''' <summary>
    ''' Converts a distance measured from the hole into a distance measured up from the base. The
    ''' base is L1 + L2 from the hole, so a value of 0 means the hole centre.
    ''' </summary>
    Public Overridable Function DistFromBase(_DistFromHole As Units.Length) As Double Implements ILugBase.DistFromBase
        Return L1.Inches + L2.Inches - _DistFromHole.Inches
    End Function

    Public Overridable Function WidthLeft(DistFromHole As Units.Length) As Units.Length Implements ILugBase.WidthLeft
        Dim width As Double
        ' Within the first L1 above the base the edge is straight, so the width is the left
        ' half-width plus the hole offset. Above that, the edge is the line from the base corner
        ' that is tangent to the hole circle of Radius. slantAngle is the angle of the
        ' corner-to-centre line, and tangentAngle is the extra angle up to the tangent point.
        ' Example: W1 = 4, W2 = 0, L2 = 3, R = 1 gives baseWidth 2, slant √13, angles 56.3° +
        ' 16.1°, so 1 in above L1 the width is 2 − 1/3.15 ≈ 1.68. If the slant is shorter than
        ' Radius, the square root yields NaN.
        If DistFromBase(DistFromHole) < L1.Inches Then
            width = W1.Inches / 2 + W2.Inches
        Else
            Dim baseWidth As Double = W1.Inches / 2 + W2.Inches
            Dim slant As Double = (baseWidth ^ 2 + L2.Inches ^ 2) ^ 0.5
            Dim slantAngle As Double = Atan(L2.Inches / baseWidth)
            Dim tangentLength As Double = (slant ^ 2 - Radius.Inches ^ 2) ^ 0.5
            Dim tangentAngle As Double = Atan(Radius.Inches / tangentLength)
            width = baseWidth - (DistFromBase(DistFromHole) - L1.Inches) / Tan(slantAngle + tangentAngle)
        End If
        ' The result is a Units.Length owned by this lug, with Sign.Any, so negative widths pass
        ' through. The computed inches become its default value.
        Dim result As New Units.Length(Me, Html.Subscript("W", "left"), "Width Left of Hole", Nothing, PublicConst.Sign.Any, "WidthLeft")
        result.SetDefaultValue = Units.Length.From.Inches(width)
        Return result
    End Function

    Public Overridable Function WidthRight(DistFromHole As Units.Length) As Units.Length Implements ILugBase.WidthRight
        Dim width As Double
        ' This mirrors WidthLeft on the right side, where the hole offset W2 narrows the
        ' half-width instead of widening it. The tangent construction is the same.
        If DistFromBase(DistFromHole) < L1.Inches Then
            width = W1.Inches / 2 - W2.Inches
        Else
            Dim slant As Double = ((W1.Inches / 2 - W2.Inches) ^ 2 + L2.Inches ^ 2) ^ 0.5
            Dim slantAngle As Double = Atan(L2.Inches / (W1.Inches / 2 - W2.Inches))
            Dim tangentLength As Double = (slant ^ 2 - Radius.Inches ^ 2) ^ 0.5
            Dim tangentAngle As Double = Atan(Radius.Inches / tangentLength)
            width = W1.Inches / 2 - W2.Inches - (DistFromBase(DistFromHole) - L1.Inches) / Tan(slantAngle + tangentAngle)
        End If
        Dim result As New Units.Length(Me, Html.Subscript("W", "right"), "Width Right of Hole", Nothing, PublicConst.Sign.Any, "WidthRight")
        result.SetDefaultValue = Units.Length.From.Inches(width)
        Return result
    End Function

    Public ReadOnly Property PlaneLugCenter As Plane
        Get
            ' The plane has its normal along X and passes through x = -W2, the lug's centre line.
            ' The repad welds are mirrored across this same position through MirrorPlaneLugCenter.
            Return New Plane(New Point3D(-W2, 0, 0), Vector3D.AxisX)
        End Get
    End Property
#End Region

#Region "Eyeshot Plot Properties"
    Public Function Entities_Cheek(CenterPoint As Point3D) As EntityList
        Try
            Dim list As New EntityList
            ' Each cheek disc has diameter Dc and is bored with the hole outline. One disc is
            ' moved onto the lug's top face at +T/2. The clone is moved to end at the bottom face,
            ' at −T/2 − Tc.
            If IsCheekValid() Then
                Dim cheekCircle As Circle = If(IsCheekValid(), New Circle(CenterPoint, CheekPlate.Dc.Inches / 2), Nothing)
                Dim cheekOutline As New CompositeCurve(cheekCircle)
                Dim cheek As Solid = New Region(cheekOutline).ExtrudeAsSolid(New Vector3D(0, 0, CheekPlate.Tc.Inches), 0.01)
                Dim hole As New Region(HoleOutline(CenterPoint))
                cheek.ExtrudeRemove(hole, New Vector3D(0, 0, CheekPlate.Tc.Inches), 0.01, True)
                Dim cheekOpposite = cheek.Clone()
                cheek.Translate(0, 0, T.Inches / 2)
                cheekOpposite.Translate(0, 0, -T.Inches / 2 - CheekPlate.Tc.Inches)
                list.Add(cheek, "Cheek Plates")
                list.Add(cheekOpposite, "Cheek Plates")
                ' The weld profile is raised to the top face and revolved a full turn about Z
                ' through the hole centre. Its copy is turned 180° about Y through the same point,
                ' which puts it against the lower cheek. Welds are added only when Twc is
                ' positive.
                Dim weldPath As New CompositeCurve(CheekWeldPath(CenterPoint))
                weldPath.Translate(0, 0, T.Inches / 2)
                If CheekPlate.Twc.Inches > 0 Then
                    Dim weld As Solid = New Region(weldPath).RevolveAsSolid(0, 2 * PI, Vector3D.AxisZ, CenterPoint, 50, 0.05)
                    Dim weldOpposite = weld.Clone()
                    weldOpposite.Rotate(PI, Vector3D.AxisY, CenterPoint)
                    list.Add(weld, "Welds")
                    list.Add(weldOpposite, "Welds")
                End If
            End If
            Return list
        Catch ex As Exception
            Return New EntityList
        End Try
    End Function

    Public ReadOnly Property Entities_Lug(CenterPoint As Point3D) As EntityList
        Get
            Try
                ' The outline is extruded from its plane by T, then the hole and bolt holes are
                ' cut. Last, the solid is shifted down by T/2, so the plate is centred on the
                ' outline plane, matching the cheeks at ±T/2. A zero or negative T gives an empty
                ' list.
                If T.Inches > 0 Then
                    Dim lug As Solid = New Region(New CompositeCurve(OutlineLug(CenterPoint))).ExtrudeAsSolid(New Vector3D(0, 0, T.Inches), 0.01)
                    lug.ExtrudeRemove(New Region(HoleOutline(CenterPoint)), New Vector3D(0, 0, T.Inches), 0.01, True)
                    Entities_AddBoltHoles(lug, T)
                    lug.Translate(0, 0, -T.Inches / 2)
                    Return New EntityList From {lug}
                End If
                Return New EntityList
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    Public ReadOnly Property Entities_Shackle(CenterPoint As Point3D, RotationAngle As Double) As EntityList
        Get
            Try
                Dim list As New EntityList
                ' Only catalogue shackles are drawn; a manual shackle gives an empty list. The
                ' looked-up entities are added to the list and then adjusted in place when
                ' IsLiftSys is set. Because they are the same objects, the adjustment also applies
                ' to the returned list.
                If Not Shackle.Manual Then
                    Dim entry As ClsShackleEntry = ShackleData.FindShackle(Shackle.Capacity, Shackle.Shackle_Model)
                    Dim shackleEntities As EntityList = ShackleData.Entities_Shackle(CenterPoint, Vector3D.AxisZ, Vector3D.AxisY, entry, 0, 0)
                    For Each shackleEntity As Entity In shackleEntities
                        list.Add(shackleEntity, "Shackle")
                    Next
                    If PublicConst.IsLiftSys Then
                        Dim rotatedCenter As Point3D = ValretroFunctions.Rotate_Pt(CenterPoint, RotationAngle, MainMenuGlobal.RotationAxis, CenterPoint)
                        For Each adjustEntity As Entity In shackleEntities
                            Eyeshot_Methods.Entity_Adjust(adjustEntity, 0, 0, 0, 0, 0, 0, Hole_Pt, -RotationAngle, MainMenuGlobal.RotationAxis, rotatedCenter)
                        Next
                    End If
                End If
                Return list
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    Public Overridable ReadOnly Property Entities_Welds(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim list As New EntityList
                ' Full-penetration welds get no solids. Otherwise, every solid from every lug weld
                ' sweep goes on the "Welds" layer.
                If IsFPWeld Then
                    Return list
                End If
                For Each sweep As ClsSweep In Welds_Lug(CenterPoint)
                    For Each weld As Solid In sweep.SweepsList()
                        list.Add(weld, "Welds")
                    Next
                Next
                Return list
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    Public Overridable ReadOnly Property Entities_PartialStiffeners(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim list As New EntityList
                ' The stiffener outline is extruded +Ts along X, and a clone is moved by W1 + Ts.
                ' If the left one spans x0 to x0 + Ts, the right one starts at x0 + Ts + W1,
                ' leaving exactly W1 between their inner faces. Stiffeners are skipped when L1 is
                ' zero or negative.
                If Stiffeners.IsStiffValid AndAlso L1.Inches > 0 Then
                    Dim outline As New CompositeCurve(OutlineStiffener(CenterPoint))
                    Dim stiffenerLeft As Solid = New Region(outline).ExtrudeAsSolid(New Vector3D(Ts.Inches, 0, 0), 0.01)
                    Dim stiffenerRight As Solid = CType(stiffenerLeft.Clone(), Solid)
                    stiffenerRight.Translate(W1.Inches + Ts.Inches, 0, 0)
                    list.Add(stiffenerLeft, "Stiffeners")
                    list.Add(stiffenerRight, "Stiffeners")
                    Return list
                End If
                Return list
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    Public ReadOnly Property Entities_Cylinder(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim list As New EntityList
                If Dcyl.Inches > 0 AndAlso Tcyl.Inches > 0 AndAlso Cyl_Len() > 0 Then
                    ' The profile is revolved about Y with 500 segments, then rotated −90° about
                    ' Z, which turns its axis onto X, parallel to the lug width. It is then moved
                    ' to the lug centre line at x = −W2, with its axis half of AttachmentDiameter
                    ' below the base at y = −(L1 + L2).
                    Dim cylinder As Solid = New Region(New CompositeCurve(Eyeshot_Methods.Create_Geometry_Cylinder(Dcyl.Inches, Tcyl.Inches, Cyl_Len()))).RevolveAsSolid(0, 2 * PI, Vector3D.AxisY, Point3D.Origin, 500, 0.05)
                    cylinder.Rotate(-PI / 2, Vector3D.AxisZ)
                    cylinder.Translate(New Vector3D(-W2.Inches.Value, -L1.Inches.Value - L2.Inches.Value - AttachmentDiameter / 2, 0))
                    list.Add(cylinder, "Attachment")
                End If
                Return list
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    '''<summary>Mirror Plane of Lug Center</summary>
    Public ReadOnly Property MirrorPlaneLugCenter As Plane
        Get
            Return New Plane(New Point3D(-W2.Inches.Value, 0, 0), Vector3D.AxisX)
        End Get
    End Property

    Public Overridable ReadOnly Property Entities_Repad(CenterPoint As Point3D) As EntityList
        Get
            ' Unlike the solid builders above, this property has no Try block, so geometry
            ' exceptions reach the caller.
            Dim list As New EntityList
            If IsRepad Then
                ' basePoint is on the lug centre line, Rt below the base. The loop traces an Rl by
                ' Rt rectangle from there up to the base line, so the pad lies between the
                ' cylinder surface and the lug.
                Dim basePoint As Point3D = Eyeshot_Methods.RelativePoint(CenterPoint, -W2.Inches, -L1.Inches - L2.Inches - Rt.Inches, 0)
                Dim padLoop As New ClsLineClosedLoop
                padLoop.Add(basePoint, -Rl.Inches / 2, 0, 0)
                padLoop.AddRelativeToLast(0, Rt.Inches, 0)
                padLoop.AddRelativeToLast(Rl.Inches, 0, 0)
                padLoop.AddRelativeToLast(0, -Rt.Inches, 0)
                Dim padRegion As New Region(New CompositeCurve(padLoop.ListICurve))
                ' The sweep half-angle makes the pad's chord at its outer radius equal Rw. For
                ' example, Rw = 10, Dcyl = 20, Rt = 0.5 gives asin(5 / 10.5) ≈ 0.496 rad. The
                ' revolve pivot lies Dcyl/2 below basePoint, on the cylinder axis. If Rw/2 exceeds
                ' the outer radius, Asin returns NaN.
                Dim halfAngle As Single = CSng(Asin(Rw.Inches / 2 / (Dcyl.Inches / 2 + Rt.Inches)))
                Dim pad As Solid = padRegion.RevolveAsSolid(-halfAngle, 2 * halfAngle, Vector3D.AxisX, New Point3D(basePoint.X, basePoint.Y - Dcyl.Inches / 2, basePoint.Z), 50, 0.05)
                list.Add(pad, "Repad")
                ' The side weld is a right triangle with Rwld legs at the pad's +X end. It is
                ' revolved over the same arc, then mirrored across the lug centre line to the −X
                ' end.
                If Rwld.Inches > 0 Then
                    Dim sideWeldLoop As New ClsLineClosedLoop
                    sideWeldLoop.Add(basePoint, Rl.Inches / 2, 0, 0)
                    sideWeldLoop.AddRelativeToLast(Rwld.Inches, 0, 0)
                    sideWeldLoop.AddRelativeToLast(-Rwld.Inches, Rwld.Inches, 0)
                    Dim sideWeld As Solid = New Region(New CompositeCurve(sideWeldLoop.ListICurve)).RevolveAsSolid(-halfAngle, 2 * halfAngle, Vector3D.AxisX, Eyeshot_Methods.RelativePoint(basePoint, 0, -Dcyl.Inches / 2, 0), 50, 0.05)
                    list.Add(sideWeld, "Welds")
                    list.Add(Eyeshot_Methods.MirrorEntity(MirrorPlaneLugCenter, sideWeld), "Welds")
                    ' The end weld is a triangle in the YZ plane, extruded back across the full
                    ' pad length Rl. It is turned by halfAngle onto one curved edge of the pad,
                    ' and mirrored in the XY plane for the opposite edge.
                    Dim endWeldLoop As New ClsLineClosedLoop
                    endWeldLoop.Add(basePoint, Rl.Inches / 2, 0, 0)
                    endWeldLoop.AddRelativeToLast(0, Rwld.Inches, 0)
                    endWeldLoop.AddRelativeToLast(0, -Rwld.Inches, Rwld.Inches)
                    Dim endWeld As Solid = New Region(New CompositeCurve(endWeldLoop.ListICurve)).ExtrudeAsSolid(New Vector3D(-Rl.Inches, 0, 0), 0.01)
                    endWeld.Rotate(halfAngle, Vector3D.AxisX, Eyeshot_Methods.RelativePoint(basePoint, 0, -Dcyl.Inches / 2, 0))
                    list.Add(endWeld, "Welds")
                    list.Add(Eyeshot_Methods.MirrorEntity(Plane.XY, endWeld), "Welds")
                End If
            End If
            Return list
        End Get
    End Property

    Public Sub Entities_AddBoltHoles(ByRef BaseSolid As Solid, Thk As Units.Length)
        ' The grid starts at BoltUpperLeft, with columns stepping +Scol in X and rows stepping
        ' −Srow in Y. A zero Nrow or Ncol runs no iterations. When Dbh is not positive, a
        ' near-zero radius still yields a valid circle for the cut.
        If Not IsBolt Then Exit Sub
        With BaseSolid
            For row As Double = 0 To Nrow.Value - 1
                For col As Double = 0 To Ncol.Value - 1
                    Dim holePoint As Point3D = BoltUpperLeft().AddRelative(col * Scol.Inches.Value, -row * Srow.Inches.Value, 0)
                    Dim holeCircle As New Circle(holePoint, If(Dbh.Inches > 0, Dbh.Inches / 2, 0.0000001))
                    ' The solid is passed ByRef and changed in place. Each hole is cut 5 × Thk in
                    ' both Z directions, so it passes through whichever side of the circle's plane
                    ' the solid lies on. Entities_Lug calls this before its −T/2 shift.
                    .ExtrudeRemove(New Region(holeCircle), New Vector3D(0, 0, 5 * Thk.Inches), 0.01, True)
                    .ExtrudeRemove(New Region(holeCircle), New Vector3D(0, 0, -5 * Thk.Inches), 0.01, True)
                Next
            Next
        End With
    End Sub
#End Region

#Region "Dimensions"
    Public Function Entities_Dimension_R(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        ' The dimension is raised to the top of the lug plus TcValue, so it sits above the cheek
        ' plate rather than inside it.
        Return New EntityList From {{DimensionRadius.Create(Plane.XY, New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z + T.Inches / 2 + TcValue), Radius.Inches, PublicUnits.Unit.Length.In_mm, "R", False, 45, LugShiftRotate, TextSize, Radius.Inches * 4), "Dimensions"}}
    End Function

    Public Function Entities_Dimension_Dh(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim dimension As New DimensionDiameter
        Return New EntityList From {{dimension.Create(Plane.XY, New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z + T.Inches / 2 + TcValue), Dh.Inches, PublicUnits.Unit.Length.In_mm, "Dh", False, 25, LugShiftRotate, TextSize, Radius.Inches * 3), "Dimensions"}}
    End Function

    Public Overridable Function Entities_Dimension_Cheek(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim list As New EntityList
        If IsCheek Then
            list = New EntityList
            Dim dimension As New DimensionDiameter
            ' The extra 0.01 lifts the Dc dimension just above the others at the same height. The
            ' Tc dimension runs in the YZ plane at the cheek's rim, from the lug face to the cheek
            ' top.
            list.Add(dimension.Create(Plane.XY, New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z + T.Inches / 2 + TcValue + 0.01), CheekPlate.Dc, PublicUnits.Unit.Length.In_mm, "Dc", False, 5, LugShiftRotate, TextSize, Radius.Inches * 3), "Dimensions")
            Dim startPoint As New Point3D(CenterPoint.X, CenterPoint.Y + CheekPlate.Dc.Inches / 2, CenterPoint.Z + T.Inches / 2)
            Dim endPoint As New Point3D(CenterPoint.X, CenterPoint.Y + CheekPlate.Dc.Inches / 2, CenterPoint.Z + T.Inches / 2 + CheekPlate.Tc.Inches)
            list.Add(DimensionHorizontal.Create(Plane.YZ, startPoint, endPoint, CheekPlate.Tc.Inches, PublicUnits.Unit.Length.In_mm, "Tc", LugShiftRotate, TextSize, Radius.Inches * 1.5, True, True, False, True), "Dimensions")
        End If
        Return list
    End Function

    Public Function Entities_Dimension_W1(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim list As New EntityList
        ' Both ends lie at y = −L2 from the hole, where the straight base section meets the taper.
        ' They are shifted by −W2 so they land on the actual lug edges rather than on edges
        ' centred under the hole.
        Dim leftPoint As New Point3D(CenterPoint.X - W1.Inches.Value / 2 - W2.Inches.Value, CenterPoint.Y - L2.Inches.Value, CenterPoint.Z)
        Dim rightPoint As New Point3D(CenterPoint.X + W1.Inches.Value / 2 - W2.Inches.Value, CenterPoint.Y - L2.Inches.Value, CenterPoint.Z)
        list.Add(DimensionHorizontal.Create(Plane.XY, leftPoint, rightPoint, W1.Inches.Value, PublicUnits.Unit.Length.In_mm, "W1", LugShiftRotate, TextSize, L2.Inches.Value + Radius.Inches.Value * 4, False, True, False, True), "Dimensions")
        Return list
    End Function
#End Region

End Class
