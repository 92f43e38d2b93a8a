' Draws a 2D guy-lug elevation into an Eyeshot Design viewport, in either a "Single" or a "Double"
' layout chosen by GuyLugType. Plate outlines are built as regions on the "Guy Lugs" layer.
' Linear, diametric and radial dimensions are first gathered in three local collections and only
' pushed to the "Dimensions" layer after all geometry is built. A final viewport update and
' invalidate make the new entities show. Any exception is caught inside the method, so callers
' never see a failure.
Imports devDept
Imports devDept.Eyeshot.Control
Imports devDept.Geometry

''' <summary>
''' Guy Lug
''' </summary>
Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput

#Region "2D Viewports"

    ''' <summary>
    ''' Adds entities to the viewport passed in and never clears it, so repeated calls stack new
    ''' copies on what is already there. Shape values come from the class's own lug properties.
    ''' </summary>
    Public Sub Entities2D(ByRef vpd As Design)

        ' Dimensions go into these collections instead of straight into the viewport, so both
        ' branches can share one final loop that adds them.
        Dim tLinDs As New ClsLinearDimCollection
        Dim tDiaDs As New ClsDiametricDim_Collection
        Dim tRadDs As New ClsRadialDim_Collection

        ' Returns at once, adding nothing, when the viewport's layer collection has no items.
        If vpd.Layers.HasItems = False Then Exit Sub

        ' Makes sure both target layers exist before any entity is added by name to "Guy Lugs" or
        ' "Dimensions".
        Eyeshot_Methods.BuildLayers(vpd, New String() {"Guy Lugs", "Dimensions"})

        Try
            ' The type text must match exactly. Any other value falls through to the empty Else,
            ' and only the empty dimension loops and the viewport refresh run.
            If GuyLugType = "Single" Then

                ' tH is the stiffener length, from the band face out to the far edge of the radius
                ' around the hole (A + R).
                Dim tH As Double = RadialDistToHole_A + Radius_R.Inches
                Dim tThk_Tst As Double = StiffThk_Rt
                Dim tThk_Tpl As Double = BandThk_Rt1
                Dim tDist_Ts As CommonUnit = DistTopToHole_D.Inches
                ' Arrow size scales with the lug length: with A = 4 and R = 2, tl_arw = 0.25 * 6 /
                ' 5 = 0.3.
                Dim tl_arw As Double = 0.25 * ((RadialDistToHole_A + Radius_R.Inches) / 5)

                ' Leaves before anything is drawn if A, R, D or the hole diameter is about zero,
                ' so none of the later steps run with a degenerate shape.
                If IsZero(RadialDistToHole_A, 0.0001) = True Or IsZero(Radius_R.Inches, 0.01) = True Or
               IsZero(DistTopToHole_D.Inches, 0.01) = True Or IsZero(HoleDia_Hd, 0.0001) = True Then Exit Sub

                '________________________________________________________________________________________       

                If tH > 0 And tThk_Tst > 0 Then

                    ' The stiffener is a strip of thickness Rt sitting on top of the lug plate (y
                    ' from D to D + Rt), starting at the band face x = Rt1.
                    Dim rect = Eyeshot.Entities.Region.CreateRectangle(tThk_Tpl, tDist_Ts, tH, tThk_Tst, 0, False)
                    vpd.Entities.Add(rect, "Guy Lugs")

                    ' lin dim
                    Dim linX As New ClsLinearDim(Plane.XY,
                                              New Point3D(tThk_Tpl + RadialDistToHole_A + Radius_R.Inches, DistTopToHole_D.Inches + StiffThk_Rt, 0),
                                              New Point3D(tThk_Tpl, DistTopToHole_D.Inches + StiffThk_Rt, 0),
                                              New Point3D(tThk_Tpl + 0.5 * (RadialDistToHole_A + Radius_R.Inches), DistTopToHole_D.Inches + StiffThk_Rt + DistTopToHole_D.Inches / 2, 0),
                                              PublicUnits.Unit.Length.In_mm.SendStrToForm(RadialDistToHole_A + Radius_R.Inches, True, False), "Dimensions", tl_arw)

                    ' The stiffener thickness dimension is placed at the lug's outer x edge and
                    ' spans y from D to D + Rt.
                    Dim linY As New ClsLinearDim(Plane.XY,
                                              New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches, DistTopToHole_D.Inches + StiffThk_Rt, 0),
                                              New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches, DistTopToHole_D.Inches, 0),
                                              New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches + 0.5 * Radius_R.Inches, DistTopToHole_D.Inches + StiffThk_Rt / 2, 0),
                                              PublicUnits.Unit.Length.In_mm.SendStrToForm(StiffThk_Rt, True, False), "Dimensions", tl_arw)

                    ' Dimensions are kept only when the stiffener rectangle was drawn.
                    tLinDs.Add(linX)
                    tLinDs.Add(linY)

                End If

                If BandThk_Rt1 > 0 Then

                    ' The band is a vertical strip from x = 0 to Rt1. It runs from R + Rs below
                    ' the hole centre line to D + Rt + Rs above it, so it reaches Rs past both the
                    ' lug bottom and the stiffener top.
                    Dim rect = Eyeshot.Entities.Region.CreateRectangle(0, -Radius_R.Inches - BandExt_Rs, BandThk_Rt1, Radius_R.Inches + DistTopToHole_D.Inches + BandExt_Rs * 2 + StiffThk_Rt, 0, False)
                    vpd.Entities.Add(rect, "Guy Lugs")

                    ' lin dim
                    Dim linX As New ClsLinearDim(Plane.XY,
                                              New Point3D(0, -Radius_R.Inches - BandExt_Rs, 0),
                                              New Point3D(0, DistTopToHole_D.Inches + StiffThk_Rt + BandExt_Rs, 0),
                                              New Point3D(-RadialDistToHole_A / 2, 0, 0),
                                              PublicUnits.Unit.Length.In_mm.SendStrToForm(2 * BandExt_Rs + Radius_R.Inches + DistTopToHole_D.Inches + StiffThk_Rt, True, False), "Dimensions", tl_arw)

                    Dim linY As New ClsLinearDim(Plane.XY,
                                               New Point3D(0, DistTopToHole_D.Inches + StiffThk_Rt + BandExt_Rs, 0),
                                               New Point3D(BandThk_Rt1, DistTopToHole_D.Inches + StiffThk_Rt + BandExt_Rs, 0),
                                               New Point3D(-BandThk_Rt1, DistTopToHole_D.Inches + StiffThk_Rt + BandExt_Rs + 0.25 * DistTopToHole_D.Inches, 0),
                                               PublicUnits.Unit.Length.In_mm.SendStrToForm(BandThk_Rt1, True, False), "Dimensions", tl_arw)

                    ' Both extension dimensions are built whatever Rs is, but are only added to
                    ' the collection below when the extension is positive.
                    Dim linXext As New ClsLinearDim(Plane.XY,
                                               New Point3D(0, DistTopToHole_D.Inches + StiffThk_Rt + BandExt_Rs, 0),
                                               New Point3D(0, DistTopToHole_D.Inches + StiffThk_Rt, 0),
                                               New Point3D(-0.25 * RadialDistToHole_A, DistTopToHole_D.Inches + StiffThk_Rt + 0.5 * StiffThk_Rt, 0),
                                               PublicUnits.Unit.Length.In_mm.SendStrToForm(BandExt_Rs, True, False), "Dimensions", tl_arw)

                    Dim linYext As New ClsLinearDim(Plane.XY,
                                               New Point3D(0, -Radius_R.Inches, 0),
                                               New Point3D(0, -Radius_R.Inches - BandExt_Rs, 0),
                                               New Point3D(-0.25 * RadialDistToHole_A, -Radius_R.Inches - 0.5 * BandExt_Rs, 0),
                                               PublicUnits.Unit.Length.In_mm.SendStrToForm(BandExt_Rs, True, False), "Dimensions", tl_arw)

                    tLinDs.Add(linX)
                    tLinDs.Add(linY)

                    If BandExt_Rs > 0 Then
                        tLinDs.Add(linXext)
                        tLinDs.Add(linYext)
                    End If

                End If

                ' Arrays are sized 0..6 and index 0 stays unused, so points 1 to 6 match the
                ' outline's corner numbering.
                Dim tX(6) As Double
                Dim tY(6) As Double

                ' Traced with Rt1 = 1, A = 4, R = 2, D = 3: P1(1,3), P2(7,3), P3(7,0), P4(5,-2),
                ' P5(1,-2). The hole centre is P6(5,0).
                tX(1) = tThk_Tpl
                tY(1) = DistTopToHole_D.Inches
                tX(2) = tThk_Tpl + RadialDistToHole_A + Radius_R.Inches
                tY(2) = tY(1)
                tX(3) = tX(2)
                tY(3) = tY(2) - DistTopToHole_D.Inches
                tX(4) = tX(3) - Radius_R.Inches
                tY(4) = tY(3) - Radius_R.Inches
                tX(5) = tX(4) - RadialDistToHole_A
                tY(5) = tY(4)
                tX(6) = tX(4)
                tY(6) = tY(3)

                ' The hole circle is reversed so its direction runs opposite to the outer loop,
                ' which makes the region treat it as a cut-out.
                Dim circHole As Eyeshot.Entities.Circle = New Eyeshot.Entities.Circle(tX(6), tY(6), 0, HoleDia_Hd / 2)
                circHole.Reverse()

                ' The outer loop runs P1 down the band face to P5, across to P4, then around the
                ' quarter arc to P3. It then goes up to P2 and back to P1, so it closes on its
                ' start point.
                Dim l_rd As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(1), tY(1), tX(5), tY(5))
                Dim l_up As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(5), tY(5), tX(4), tY(4))

                Dim axRad As Point2D = New Point2D(tX(6), tY(6))
                ' The arc runs from -π/2 to 0 about the hole centre with radius R. This takes it
                ' from P4 (directly below the centre) to P3 (directly right of it).
                Dim A_ur As Eyeshot.Entities.Arc = New Eyeshot.Entities.Arc(Plane.XY, axRad, Radius_R.Inches, -Math.PI / 2, 0)

                Dim L_uf As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(3), tY(3), tX(2), tY(2))
                Dim l_lm As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(2), tY(2), tX(1), tY(1))

                Dim compoShape As New Eyeshot.Entities.CompositeCurve(New Eyeshot.Entities.ICurve() {
                                                                      l_rd, l_up, A_ur, L_uf, l_lm})
                ' The first curve is the outer boundary and the reversed circle is the inner loop,
                ' giving a plate with a hole.
                Dim regShape As New Eyeshot.Entities.Region(New Eyeshot.Entities.ICurve() {compoShape, circHole})
                vpd.Entities.Add(regShape, "Guy Lugs")

                ' The cheek plate is a solid disc centred on the hole, drawn only when both its
                ' diameter and its thickness are positive.
                If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then

                    ' add cheek
                    Dim rect = Eyeshot.Entities.Region.CreateCircle(axRad.X, axRad.Y, CheekOD_Pd / 2)
                    vpd.Entities.Add(rect, "Guy Lugs")

                End If

                ' The dimension for A runs along y = -R from the band face to the hole centre,
                ' with its text placed a further R below.
                Dim linR As New ClsLinearDim(Plane.XY,
                                            New Point3D(BandThk_Rt1, -Radius_R.Inches, 0),
                                            New Point3D(BandThk_Rt1 + RadialDistToHole_A, -Radius_R.Inches, 0),
                                            New Point3D(BandThk_Rt1 + 0.5 * RadialDistToHole_A, -Radius_R.Inches - 1 * Radius_R.Inches, 0),
                                           PublicUnits.Unit.Length.In_mm.SendStrToForm(RadialDistToHole_A, True, False), "Dimensions", tl_arw)


                ' The radial and diametric dimensions all start at the hole centre, raised to z =
                ' 0.1. Their distinct angles (-60, -40, -20) keep the three leaders apart.
                Dim radS As New ClsRadialDim(Plane.XY, New Point3D(BandThk_Rt1 + RadialDistToHole_A, 0, 0.1),
                                             Radius_R.Inches, 1.75 * Radius_R.Inches, -60,
                                             PublicUnits.Unit.Length.In_mm.SendStrToForm(Radius_R.Inches.Value, True, False), "Dimensions", tl_arw, False)

                ' This label uses D's own display text instead of a string built from its inch
                ' value like the other labels.
                Dim linS As New ClsLinearDim(Plane.XY,
                                            New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches, 0, 0),
                                            New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches, DistTopToHole_D.Inches, 0),
                                            New Point3D(BandThk_Rt1 + RadialDistToHole_A + Radius_R.Inches + 1 * Radius_R.Inches, 0.5 * DistTopToHole_D.Inches, 0),
                                           DistTopToHole_D.DisplayUnit, "Dimensions", tl_arw)

                ' diaCheek is only created and collected when a cheek is drawn.
                Dim diaCheek As ClsDiametricDim
                If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then
                    diaCheek = New ClsDiametricDim(Plane.XY, New Point3D(BandThk_Rt1 + RadialDistToHole_A, 0, 0.1),
                                                   CheekOD_Pd, 1.75 * Radius_R.Inches, -40, PublicUnits.Unit.Length.In_mm.SendStrToForm(CheekOD_Pd, True, False),
                                                   "Dimensions", tl_arw, False)
                    tDiaDs.Add(diaCheek)
                End If

                Dim diaHole = New ClsDiametricDim(Plane.XY, New Point3D(BandThk_Rt1 + RadialDistToHole_A, 0, 0.1),
                                                  HoleDia_Hd, 1.75 * Radius_R.Inches, -20, PublicUnits.Unit.Length.In_mm.SendStrToForm(HoleDia_Hd, True, False),
                                                  "Dimensions", tl_arw, False)

                ' The rest of the Single dimensions are collected here, whatever the band and
                ' stiffener checks decided.
                tLinDs.Add(linR)
                tLinDs.Add(linS)
                tDiaDs.Add(diaHole)
                tRadDs.Add(radS)

            ElseIf GuyLugType = "Double" Then

                ' tH is the web height between the top and bottom stiffeners, so the overall lug
                ' height is tH + 2 * Ts. The whole shape is centred on y = 0.
                Dim tH As Double = LugHt_H.Inches - 2 * StiffThk_Ts

                '________________________________________________________________________________________

                If StiffDepth_Hs > 0 And StiffThk_Ts > 0 Then

                    ' The upper stiffener spans y from tH/2 to tH/2 + Ts. The lower one mirrors it
                    ' from -tH/2 - Ts to -tH/2, and both run x from 0 to Hs.
                    Dim rectUp = Eyeshot.Entities.Region.CreateRectangle(0, tH / 2, StiffDepth_Hs, StiffThk_Ts, 0, False)
                    vpd.Entities.Add(rectUp, "Guy Lugs")

                    Dim rectDn = Eyeshot.Entities.Region.CreateRectangle(0, -tH / 2 - StiffThk_Ts, StiffDepth_Hs, StiffThk_Ts, 0, False)
                    vpd.Entities.Add(rectDn, "Guy Lugs")

                End If

                ' lower

                Dim tX(7) As Double
                Dim tY(7) As Double

                ' Point 5 is the hole centre at (Hs + Hl, 0). Point 4 is where a line from the
                ' stiffener's upper corner (point 3) touches the circle of radius R around that
                ' centre, and point 6 is its mirror below.
                tX(1) = 0
                tY(1) = -tH / 2
                tX(2) = 0
                tY(2) = tH / 2
                tX(3) = StiffDepth_Hs
                tY(3) = tY(2)
                ' tRadius is the distance from point 3 to the hole centre. tx2 is the tangent
                ' length from point 3 to the circle of radius R.
                Dim tRadius As Double = (DistStiffToHole_Hl.Inches ^ 2 + (tH / 2) ^ 2) ^ 0.5
                Dim tx2 As Double = (tRadius ^ 2 - (Radius_R.Inches ^ 2)) ^ 0.5
                ' θ1 is the angle of the line from point 3 to the centre, measured from straight
                ' down. Adding θ2, the angle between that line and the tangent, turns the
                ' direction up to the upper tangent point.
                Dim tThetax1 As Double = Math.Atan(DistStiffToHole_Hl.Inches / (tH / 2))
                Dim tThetax2 As Double = Math.Atan((Radius_R.Inches / tx2))
                Dim tThetax3 As Double = tThetax1 + tThetax2
                ' With Hl = 4, tH = 6 and R = 2: tRadius = 5, tx2 ≈ 4.583, θ3 ≈ 76.7°. This gives
                ' P4 ≈ (Hs + 4.46, 1.95), which lies 2 from the centre (Hs + 4, 0).
                tX(4) = tX(3) + tx2 * Math.Sin(tThetax3)
                tY(4) = tY(3) - tx2 * Math.Cos(tThetax3)

                ' When R exceeds tRadius, the square root of a negative number gives NaN. Point 4
                ' then falls back to one unit right of point 3, at the same height.
                If Double.IsNaN(tX(4)) = True Then
                    tX(4) = tX(3) + 1
                End If
                If Double.IsNaN(tY(4)) = True Then
                    tY(4) = tY(3)
                End If

                tX(5) = DistStiffToHole_Hl.Inches + StiffDepth_Hs
                tY(5) = 0
                ' Point 6 mirrors point 4 across y = 0, which keeps the outline symmetric about
                ' the hole's centre line.
                tX(6) = tX(4)
                tY(6) = -tY(4)
                tX(7) = StiffDepth_Hs
                tY(7) = -tH / 2

                Dim l_lm As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(1), tY(1), tX(2), tY(2))
                Dim l_uf As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(2), tY(2), tX(3), tY(3))
                Dim l_ur As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(3), tY(3), tX(4), tY(4))

                Dim axRad As New Point2D(tX(5), tY(5))
                Dim cntPt As New Point2D(tX(4), tY(4))
                Dim endPt As New Point2D(tX(6), tY(6))

                ' With a positive R, the closing segment is an arc about the hole centre through
                ' points 6 and 4. With no radius it becomes a straight line from point 4 to point
                ' 6.
                Dim S_rd = If(Radius_R.Inches > 0, New Eyeshot.Entities.Arc(Plane.XY, axRad, endPt, cntPt), CType(New Eyeshot.Entities.Line(tX(4), tY(4), tX(6), tY(6)), Object))
                Dim l_rd As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(6), tY(6), tX(7), tY(7))
                Dim l_lw As Eyeshot.Entities.Line = New Eyeshot.Entities.Line(tX(7), tY(7), tX(1), tY(1))


                ' The loop goes P1 up the left edge to P2, right to P3, along the tangent to P4,
                ' around the end to P6, back to P7, then left to P1.
                Dim compoShape As New Eyeshot.Entities.CompositeCurve(New Eyeshot.Entities.ICurve() {
                                                                  l_lm, l_uf, l_ur, S_rd, l_rd, l_lw})

                ' The hole is cut only for a positive diameter. Otherwise the region is the
                ' outline alone.
                If HoleDia_Hd > 0 Then

                    ' add hole
                    Dim circX As New Eyeshot.Entities.Circle(Plane.XY, New Point2D(tX(5), tY(5)), HoleDia_Hd / 2)
                    circX.Reverse()
                    Dim region = New Eyeshot.Entities.Region(New Eyeshot.Entities.ICurve() {
                                                               compoShape,
                                                               circX
                                                               })
                    vpd.Entities.Add(region, "Guy Lugs")

                Else

                    Dim region = New Eyeshot.Entities.Region(New Eyeshot.Entities.ICurve() {compoShape})
                    vpd.Entities.Add(region, "Guy Lugs")

                End If

                '_____________________________________________________________________________________

                If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then
                    ' add cheek
                    Dim rect = Eyeshot.Entities.Region.CreateCircle(axRad.X, axRad.Y, CheekOD_Pd / 2)
                    vpd.Entities.Add(rect, "Guy Lugs")
                End If

                ' The Double arrow size scales with lug height: H = 10 gives tl = 0.5.
                Dim tl As Double = 0.25 * (LugHt_H.Inches / 5)
                '----

                ' set dims 
                Dim xLtoHole As Double = -(StiffDepth_Hs + DistStiffToHole_Hl.Inches) / 2
                ' Both values are negative, so the vertical dimensions sit left of the lug. With
                ' Hs = 2 and Hl = 4, the height dimension sits at x = -3 and the stiffener
                ' thickness dimensions at x = -1.5.
                Dim xLtoStiffProp As Double = -(StiffDepth_Hs + DistStiffToHole_Hl.Inches) / 4

                ' The full height dimension spans ±H/2, which includes both stiffeners, and is
                ' measured along x = -0.25.
                If LugHt_H.IsNotZero(0.0001) = True Then
                    Dim linLugThk As New ClsLinearDim(Plane.XY,
                                                New Point3D(-0.25, -LugHt_H.Inches / 2, 0),
                                                New Point3D(-0.25, LugHt_H.Inches / 2, 0),
                                                New Point3D(xLtoHole, 0, 0),
                                                LugHt_H.DisplayUnit, "Dimensions", tl)
                    tLinDs.Add(linLugThk)
                End If

                ' Two thickness dimensions are added, one for each stiffener. Each text is offset
                ' 0.5 inward from the inner face of its stiffener.
                If StiffThk_Ts > 0 Then
                    Dim linStiffThk_Ts As New ClsLinearDim(Plane.XY,
                                                        New Point3D(-0.25, LugHt_H.Inches / 2 - StiffThk_Ts, 0),
                                                        New Point3D(-0.25, LugHt_H.Inches / 2, 0),
                                                        New Point3D(xLtoStiffProp, LugHt_H.Inches / 2 - StiffThk_Ts - 0.5, 0),
                                               PublicUnits.Unit.Length.In_mm.SendStrToForm(StiffThk_Ts, True, False), "Dimensions", tl)

                    Dim linStifTh_dw As New ClsLinearDim(Plane.XY,
                                                        New Point3D(-0.25, -LugHt_H.Inches / 2 + StiffThk_Ts, 0),
                                                        New Point3D(-0.25, -LugHt_H.Inches / 2, 0),
                                                        New Point3D(xLtoStiffProp, -LugHt_H.Inches / 2 + StiffThk_Ts + 0.5, 0),
                                               PublicUnits.Unit.Length.In_mm.SendStrToForm(StiffThk_Ts, True, False), "Dimensions", tl)

                    tLinDs.Add(linStiffThk_Ts)
                    tLinDs.Add(linStifTh_dw)
                End If

                '----
                Dim yUp_dist As Double = LugHt_H.Inches / 2 * 1.5
                ' The horizontal dimensions are placed above and below the lug: at 0.75 * H for
                ' stiffener depth and at -0.65 * H for the distance to the hole.
                Dim yDwn_dist As Double = -(LugHt_H.Inches / 2) * 1.3

                If StiffDepth_Hs > 0 Then
                    Dim linStiffD = New ClsLinearDim(Plane.XY,
                                                    New Point3D(0, LugHt_H.Inches / 2 + 0.25, 0),
                                                    New Point3D(StiffDepth_Hs, LugHt_H.Inches / 2 + 0.25, 0),
                                                    New Point3D(0.4 * StiffDepth_Hs, yUp_dist, 0),
                                                    PublicUnits.Unit.Length.In_mm.SendStrToForm(StiffDepth_Hs, True, False), "Dimensions", tl)
                    tLinDs.Add(linStiffD)
                End If

                ' Distance from the stiffener edge to the hole centre, measured along y = -0.5.
                If DistStiffToHole_Hl.IsNotZero(0.0001) = True Then
                    Dim linStiffDistToHole = New ClsLinearDim(Plane.XY,
                                                            New Point3D(StiffDepth_Hs, -0.5, 0),
                                                            New Point3D(StiffDepth_Hs + DistStiffToHole_Hl, -0.5, 0),
                                                            New Point3D(StiffDepth_Hs + 0.4 * DistStiffToHole_Hl.Inches, yDwn_dist, 0),
                                                            DistStiffToHole_Hl.DisplayUnit, "Dimensions", tl)
                    tLinDs.Add(linStiffDistToHole)
                End If

                ' The hole diameter and cheek dimensions share the hole centre and leader length
                ' 1.75 * R. Angles of 30 and -30 put them on opposite sides, with the radius
                ' dimension at 0 between them.
                If HoleDia_Hd > 0 Then
                    Dim radHole = New ClsDiametricDim(Plane.XY, New Point3D(StiffDepth_Hs + DistStiffToHole_Hl.Inches, 0, 0.1),
                                                      HoleDia_Hd, 1.75 * Radius_R.Inches, 30, PublicUnits.Unit.Length.In_mm.SendStrToForm(HoleDia_Hd, True, False),
                                                     "Dimensions", tl, False)
                    tDiaDs.Add(radHole)
                End If

                If Radius_R.Inches > 0 Then
                    Dim radR = New ClsRadialDim(Plane.XY, New Point3D(DistStiffToHole_Hl.Inches + StiffDepth_Hs, 0, 0.1),
                                                Radius_R.Inches, 1.75 * Radius_R.Inches, 0, PublicUnits.Unit.Length.In_mm.SendStrToForm(Radius_R.Inches.Value, True, False),
                                                "Dimensions", tl, False)
                    tRadDs.Add(radR)
                End If

                If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then
                    Dim eccCheek = New ClsDiametricDim(Plane.XY, New Point3D(StiffDepth_Hs + DistStiffToHole_Hl.Inches, 0, 0.1),
                                                       CheekOD_Pd, 1.75 * Radius_R.Inches, -30, PublicUnits.Unit.Length.In_mm.SendStrToForm(CheekOD_Pd, True, False),
                                                       "Dimensions", tl, False)
                    tDiaDs.Add(eccCheek)
                End If

            Else
            End If

            ' Only now are the collected dimensions turned into viewport entities. Each one places
            ' itself on the layer name it was given.
            For Each ent In tLinDs
                ent.AddToViewport(vpd, Nothing)
            Next

            For Each ent In tDiaDs
                ent.AddToViewport(vpd)
            Next

            For Each ent In tRadDs
                ent.AddToViewport(vpd)
            Next

            ' The shared viewport update runs before Invalidate, so the redraw includes all the
            ' entities and dimensions just added.
            Chg_Viewport.Update_All_Changes(vpd)

            vpd.Invalidate()

        Catch ex As Exception
            ' The error message is shown only to a master user. For everyone else the exception is
            ' dropped, and whatever was added before it stays in the viewport.
            If Valretro_ApplicationInfo.IsValretroMasterUser = True Then
                ValretroBox.Show(ex.Message, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        End Try

    End Sub


#End Region


End Class
