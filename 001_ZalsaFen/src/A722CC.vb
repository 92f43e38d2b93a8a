' Builds the pressure-zone rectangles and polygons for gabled, hipped, stepped and arched roofs,
' one ClsZoneGeometryCollection per zone label. Every builder that takes a CCFigureBase either
' assigns it to the shared CCFig before calling the parameterless base helpers (Xroof, Yroof, a(),
' RidgeOffset(), RoofCenter, H(), W1() and so on) or delegates to a builder that does. Each zone
' is laid out on one side or corner, then MirrorAboutX/MirrorAboutY or MirrorX/MirrorY produce the
' other sides about RoofCenter. The Gabled2B/Gabled2D wrappers copy a Zone builder's result into a
' fresh collection, and ZoneOverride lets callers relabel the same geometry.
Imports devDept.Geometry
Imports ZalsaDex

<Serializable>
Public Class A722CC
    Inherits A7CCBase

    '--------------------------------------------------------------------------
    '                              GABLED
    '                             FIGURE 7.22
    '--------------------------------------------------------------------------

    Public Shared Function Gabled2BZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        ' The wrapper does not set CCFig itself; GabledZone1 assigns it before any base helper is
        ' read.
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(GabledZone1(CCFigure))
        Return ZoneGeoList
    End Function
    Public Shared Function GabledZone1(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        ' CCFig is shared, so it must be set before a(), Xroof, RidgeOffset() and RoofCenter() are
        ' evaluated below; a builder called without this line would measure whichever figure was
        ' assigned last.
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' A null ZoneOverride keeps the default label; any other string, including an empty one,
        ' replaces it on every rectangle added here.
        Dim Zone As String = If(ZoneOverride, "1")
        ' RoofCenter lies on the ridge, with the eaves Yroof/2 + RidgeOffset and Yroof/2 -
        ' RidgeOffset away on either side. Example Xroof=30, Yroof=20, RidgeOffset=0, a=3: this
        ' rectangle is 24 by 7, anchored 3 in from the gable end and 3 off the ridge.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 2 + RidgeOffset() - a(), CCFigure.RoofCenter.AddRelative(Xroof / 2 - a, -a), ReferencePointTypes.TopRight, False, True)
        ' Same interior panel on the other side of the ridge, anchored at +a so it leaves an
        ' a-wide band along the ridge. Its depth uses Yroof/2 - RidgeOffset, so a non-zero offset
        ' gives the two panels unequal depths.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 2 - RidgeOffset() - a(), CCFigure.RoofCenter.AddRelative(Xroof / 2 - a, a), ReferencePointTypes.BottomRight, False, True)
        Return ZoneGeoList
    End Function

    Public Shared Function Gabled2BZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(GabledZone2(CCFigure))
        Return ZoneGeoList
    End Function
    Public Shared Function GabledZone2(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "2")
        ' Zone 2 end strips are a wide against the right gable end and run from a off the ridge to
        ' the eave, matching the zone 1 depths.
        ZoneGeoList.Add(Zone, a(), Yroof / 2 + RidgeOffset() - a(), RoofCenter().AddRelative(Xroof / 2, -a), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.Add(Zone, a(), Yroof / 2 - RidgeOffset() - a(), RoofCenter().AddRelative(Xroof / 2, a), ReferencePointTypes.BottomRight, False, True)
        ' Mirroring happens before the ridge strips are added, so only the end strips gain copies
        ' at the left gable end. Example 30 by 20 roof with a=3: four 3 by 7 strips here plus two
        ' 24 by 3 ridge strips give 228, and with zone 1 (336) and zone 3 (36) the roof area of
        ' 600 is fully covered.
        ZoneGeoList.MirrorAboutY(0, RoofCenter.X)
        ' These two strips are a deep on each side of the ridge line and span between the end
        ' strips. They already cover the full length, so they are added after the mirror.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), a(), CCFigure.RoofCenter.AddRelative(Xroof / 2 - a, 0), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), a(), CCFigure.RoofCenter.AddRelative(Xroof / 2 - a, 0), ReferencePointTypes.BottomRight, False, True)
        Return ZoneGeoList
    End Function

    Public Shared Function Gabled2BZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(GabledZone3(CCFigure))
        Return ZoneGeoList
    End Function

    Public Shared Function GabledZone3(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "3")
        ' An a by a square on each side of the ridge at the right gable end; the mirror adds the
        ' left end, giving four squares where the ridge band meets the end strips.
        ZoneGeoList.Add(Zone, a(), a(), RoofCenter().AddRelative(Xroof / 2, 0), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.Add(Zone, a(), a(), RoofCenter().AddRelative(Xroof / 2, 0), ReferencePointTypes.BottomRight, False, True)
        ZoneGeoList.MirrorAboutY(0, RoofCenter.X)
        Return ZoneGeoList
    End Function

    '--------------------------------------------------------------------------
    '                           GABLED 2D
    '                             FIGURE 7.22
    '                             AS8.6.6
    '--------------------------------------------------------------------------
    Public Shared Function Gabled2DZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(Zone1_2D(CCFigure))
        Return ZoneGeoList
    End Function

    Public Shared Function Zone1_2D(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "1")
        ' In the 2D layout zone 1 runs from the ridge all the way to each eave, so there is no
        ' ridge band and the depths are Yroof/2 plus or minus RidgeOffset without subtracting a.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 2 + RidgeOffset(), RoofCenter().AddRelative(Xroof / 2 - a, 0), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 2 - RidgeOffset(), RoofCenter().AddRelative(Xroof / 2 - a, 0), ReferencePointTypes.BottomRight, False, True)
        Return ZoneGeoList
    End Function

    Public Shared Function Gabled2DZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(Zone2_2D(CCFigure))
        Return ZoneGeoList
    End Function

    Public Shared Function Zone2_2D(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "2")
        ' Anchored on the ridge at the gable end, each strip stops a short of its eave, leaving
        ' room for the zone 3 corner squares.
        ZoneGeoList.Add(Zone, a(), Yroof / 2 + RidgeOffset() - a(), CCFigure.RoofCenter.AddRelative(Xroof / 2, 0), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.Add(Zone, a(), Yroof / 2 - RidgeOffset() - a(), CCFigure.RoofCenter.AddRelative(Xroof / 2, 0), ReferencePointTypes.BottomRight, False, True)
        ZoneGeoList.MirrorAboutY(0, RoofCenter.X)
        Return ZoneGeoList
    End Function

    Public Shared Function Gabled2DZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ZoneGeoList.AddRange(Zone3_2D(CCFigure))
        Return ZoneGeoList
    End Function

    Public Shared Function Zone3_2D(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "3")

        ' The anchors sit on the eave lines, at -(Yroof/2 + RidgeOffset) and Yroof/2 -
        ' RidgeOffset, so these squares fill the eave corners. Example 30 by 20, a=3: zone 1 gives
        ' 480, zone 2 gives 84, and these four squares give 36.
        ZoneGeoList.Add(Zone, a(), a(), RoofCenter().AddRelative(Xroof / 2, -Yroof / 2 - RidgeOffset), ReferencePointTypes.BottomRight, False, True)
        ZoneGeoList.Add(Zone, a(), a(), RoofCenter().AddRelative(Xroof / 2, Yroof / 2 - RidgeOffset), ReferencePointTypes.TopRight, False, True)
        ZoneGeoList.MirrorAboutY(0, RoofCenter.X)
        Return ZoneGeoList
    End Function

    '------------------------------------------------------
    '                         HIPPED
    '           Transmitant Wind from one Direction
    '------------------------------------------------------
    Public Shared Function Hipped2EZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' The hipped geometry comes from A716CC; this class only fixes the zone labels it passes
        ' in.
        ZoneGeoList.AddRange(A716CC.HippedZone2r(CCFigure, "2"))
        Return ZoneGeoList
    End Function
    Public Shared Function Hipped2EZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' Both A716CC pieces are labelled "3", so the returned collection mixes two shapes under
        ' one label.
        ZoneGeoList.AddRange(A716CC.Hipped2EZone3(CCFigure, "3"))
        ZoneGeoList.AddRange(A716CC.HippedZone2e(CCFigure, "3"))
        Return ZoneGeoList
    End Function
    Public Shared Function Hipped2FZone2_3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' Concatenates the zone 2 and zone 3 results; their labels are kept, so the caller
        ' receives both zones in one collection.
        ZoneGeoList.AddRange(Hipped2EZone2(CCFigure))
        ZoneGeoList.AddRange(Hipped2EZone3(CCFigure))
        Return ZoneGeoList
    End Function

    '------------------------------------------------------------------------
    '                              STEPPED ROOF
    '                             Figure 7.2(2G)
    '------------------------------------------------------------------------
    Public Shared Function SteppedZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        ' The stepped roof is laid out as a high roof at RoofCenter1 with width W1, a low roof at
        ' RoofCenter2 with width W2, and, in the else branch, a second high roof at RoofCenter3
        ' with width W3.
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        With ZoneGeoList
            .AddRange(SteppedHiZone1(RoofCenter1(), W1()))
            ' Nhi() is compared as a string; any value other than "1" selects the branch with
            ' RoofCenter3 and the Nhi2 helpers.
            If Nhi() = "1" Then
                .AddRange(SteppedLow_Nhi1_Zone1())
            Else
                .AddRange(SteppedHiZone1(RoofCenter3(), W3()))
                .AddRange(SteppedLow_Nhi2_Zone1())
            End If
        End With
        Return ZoneGeoList
    End Function

    Private Shared Function SteppedHiZone1(RoofCenter As Point2D, W As Double) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        With ZoneGeoList
            ' The inner panel is only added when the 0.6*H margin leaves some length. Example
            ' Xroof=20, H=10, W=15: margins of 6 in X and 6 in Y give an 8 by 3 rectangle centred
            ' on the roof. The Y margin is not tested here, so W <= 1.2*H yields a zero-height
            ' rectangle.
            If SteppedHiZone2X() < Xroof / 2 Then
                .Add("1", Xroof - 2 * SteppedHiZone2X(), W - 2 * SteppedHiZone2Y(W), RoofCenter, ReferencePointTypes.Center, False, True)
            End If
        End With
        Return ZoneGeoList
    End Function
    Private Shared Function SteppedHiZone2X() As Double
        Return Math.Min(Xroof / 2, 0.6 * H())
    End Function
    Private Shared Function SteppedHiZone2Y(W As Double) As Double
        Return Math.Min(W / 2, 0.6 * H())
    End Function

    Private Shared Function SteppedLow_Nhi1_Zone1() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        With ZoneGeoList
            ' First panel sits on the low roof's lower edge, inset 0.6*H from each end, with depth
            ' SteppedLow_Nhi1_Zone2A_Y.
            If SteppedLow_Nhi1_Zone2A_X() < Xroof / 2 Then
                .Add("1", Xroof - 2 * SteppedLow_Nhi1_Zone2A_X(), SteppedLow_Nhi1_Zone2A_Y(), RoofCenter2.AddRelative(0, -W2() / 2 + SteppedLow_Nhi1_Zone2A_Y() / 2), ReferencePointTypes.Center, False, True)
            End If

            ' When this test holds, Zone2B_Y equals 0.6*Hs2 and Zone2A_Y equals 1.5*Hs1, so the
            ' middle panel spans from 1.5*Hs1 above the lower edge to 0.6*Hs2 below the upper
            ' edge. Example W2=20, Hs1=4, Hs2=5: the panel is 11 deep, centred 1.5 above
            ' RoofCenter2.
            If SteppedLow_Nhi1_Zone2B_Y() < W2() - 1.5 * Hs1() Then
                ' Diff is the middle band's depth, used only to centre it. In this branch it
                ' equals the height passed to Add just below.
                Dim Diff As Double = (W2() - 1.5 * Hs1() - 0.6 * Hs2())
                .Add("1", Xroof - 2 * SteppedLow_Nhi1_Zone2B_X(), W2() - 1.5 * Hs1() - SteppedLow_Nhi1_Zone2B_Y(), RoofCenter2.AddRelative(0, -W2() / 2 + SteppedLow_Nhi1_Zone2A_Y() + Diff / 2), ReferencePointTypes.Center, False, True)
            End If
        End With
        Return ZoneGeoList
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone2A_X() As Double
        Return Math.Min(Xroof / 2, 0.6 * H())
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone2A_Y() As Double
        ' The lower band is capped at 1.5*Hs1 and never overlaps the Zone2B_Y band at the upper
        ' edge.
        Return Math.Min(W2() - SteppedLow_Nhi1_Zone2B_Y(), 1.5 * Hs1())
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone2B_X() As Double
        Return Math.Min(Xroof / 2, 0.6 * Hs2())
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone2B_Y() As Double
        Return Math.Min(W2(), 0.6 * Hs2())
    End Function

    Private Shared Function SteppedLow_Nhi2_Zone1() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim ListPoints As New List(Of Point2D)
        With ListPoints
            ' The outline starts on the lower edge of the low roof, inset Zone2A_X from the left
            ' end; each AddRelative step moves from the previous point.
            .Add(RoofCenter2.AddRelative(-Xroof / 2 + SteppedLow_Nhi2_Zone2A_X(), -W2() / 2))
            ' Zone2B_Y is W2 - 3*Hs1 when that is below W2/2, so it is zero or negative once W2 <=
            ' 3*Hs1, and the notch is then skipped, leaving a plain rectangle.
            If (SteppedLow_Nhi2_Zone2B_X() > 0 AndAlso SteppedLow_Nhi2_Zone2B_Y() > 0) Then
                .AddRelative(0, SteppedLow_Nhi2_Zone2A_Y())
                .AddRelative(-SteppedLow_Nhi2_Zone2A_X() + SteppedLow_Nhi2_Zone2B_X(), 0)
                .AddRelative(0, SteppedLow_Nhi2_Zone2B_Y())
                .AddRelative(SteppedLow_Nhi2_Zone2A_X() - SteppedLow_Nhi2_Zone2B_X(), 0)
            End If
            ' The top point is directly above the start, so the left side of the outline is
            ' vertical apart from the notch. Example W2=20, Hs1=4: the notch runs from 6 to 14
            ' above the lower edge.
            .Add(.Item(0).AddRelative(0, W2()))
            ' The mirror about the vertical line at X = 0 supplies the right half of the outline
            ' from the left half built above.
            .AddRange(.MirrorY(False, 0))
        End With

        ZoneGeoList.Add("1", ListPoints, True)

        Return ZoneGeoList
    End Function

    '------------------------ ZONE 2 ------------------------------------
    Public Shared Function SteppedZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        With ZoneGeoList
            .AddRange(SteppedHiZone2(RoofCenter1(), W1()))
            If Nhi() = "1" Then
                .AddRange(SteppedLow_Nhi1_Zone2())
            Else
                .AddRange(SteppedHiZone2(RoofCenter3(), W3()))
                .AddRange(SteppedLow_Nhi2_Zone2())
            End If
        End With
        Return ZoneGeoList
    End Function

    Private Shared Function SteppedHiZone2(CenterRoof As Point2D, W As Double) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' When 0.2*H exceeds half the roof width there is no room for a zone 2 ring, so an empty
        ' collection is returned.
        If (0.2 * H > W / 2) Then
            Return ZoneGeoList
        End If

        Dim ListPoints As New List(Of Point2D)
        Dim DX = Math.Min(0.6 * H(), Xroof / 2)
        Dim DY = Math.Min(0.6 * H(), W / 2)
        ' A side counts as stepped when the 0.6*H inset is smaller than half that side; otherwise
        ' the inset has been clamped to the half and the outline collapses on that axis.
        Dim IsDyStepped = (2 * DY < W)
        Dim IsDxStepped = (2 * DX < Xroof)

        With ListPoints
            ' The outline covers the half of the roof above CenterRoof.Y, starting at the left end
            ' on the centre line. Example Xroof=W=20, H=10: DX=DY=6, and the points run (-10,0),
            ' (-10,4), (-8,4), then (-8,8), (-4,8), (-4,10) relative to CenterRoof.
            If (IsDyStepped) Then
                .Add(CenterRoof.AddRelative(-Xroof / 2, 0))
                .AddRelative(0, W / 2 - DY)
                .AddRelative(0.2 * H, 0)
            Else
                .Add(CenterRoof.AddRelative(-Xroof / 2 + 0.2 * H, 0))
            End If

            If (IsDxStepped) Then
                .AddRelative(0, DY - 0.2 * H)
                .AddRelative(DX - 0.2 * H, 0)
                .AddRelative(0, 0.2 * H)
            Else
                .Add(CenterRoof.AddRelative(-Xroof / 2 + 0.2 * H, W / 2 - 0.2 * H))
            End If

            ' Mirroring about CenterRoof.X appends the right-hand counterpart, so only the left
            ' steps are written by hand.
            .AddRange(.MirrorY(False, CenterRoof.X))

            ' These moves trace the inner edge back along the zone 1 panel, 6 in from the ends and
            ' 6 below the edge in the example, closing the ring around the interior.
            If (IsDyStepped) Then
                .AddRelative(-DX, 0)
                .AddRelative(0, W / 2 - DY)
                .AddRelative(-Xroof + 2 * DX, 0)
                .AddRelative(0, -W / 2 + DY)
            End If
        End With

        With ZoneGeoList
            .Add("2", ListPoints, True)
            ' The half outline mirrored about CenterRoof.Y gives the lower half of the ring as a
            ' second polygon.
            .Add("2", ListPoints.MirrorX(False, CenterRoof.Y), True)
        End With

        Return ZoneGeoList
    End Function

    Private Shared Function SteppedLow_Nhi1_Zone2() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' DY is the depth of the middle band left between the lower band (Zone2A_Y) and the upper
        ' band (Zone2B_Y). Example W2=20, Hs1=4, Hs2=5: 20 - 6 - 3 = 11.
        Dim DY As Double = W2() - SteppedLow_Nhi1_Zone2A_Y() - SteppedLow_Nhi1_Zone2B_Y()
        With ZoneGeoList
            ' Corner block at the lower-left of the low roof, covering the end inset left out of
            ' the first zone 1 panel.
            .Add("2", SteppedLow_Nhi1_Zone2A_X(), SteppedLow_Nhi1_Zone2A_Y(), RoofCenter2.AddRelative(-(Xroof / 2 - SteppedLow_Nhi1_Zone2A_X() / 2), -W2() / 2 + SteppedLow_Nhi1_Zone2A_Y() / 2), ReferencePointTypes.Center, False, True)
            ' The upper strip exists only while 0.6*Hs2 is under half of Xroof; it lies between
            ' the zone 3 corners placed by SteppedLow_Nhi1_Zone3.
            If Xroof > 2 * SteppedLow_Nhi1_Zone3X() Then
                .Add("2", Xroof - 2 * SteppedLow_Nhi1_Zone3X(), SteppedLow_Nhi1_Zone2B_Y(), RoofCenter2.AddRelative(0, W2() / 2 - SteppedLow_Nhi1_Zone2B_Y / 2), ReferencePointTypes.Center, False, True)
            End If

            ' Mirrors the blocks added so far about RoofCenter.X, giving their counterparts at the
            ' right end.
            .MirrorAboutY(0, RoofCenter.X)

            Dim ListPoints As New List(Of Point2D)
            With ListPoints
                ' The L-shaped outline starts at the top of the middle band, 0.2*Hs2 in from the
                ' end. In the example it runs from y=7 up 2, right 2, then up 1 to the low roof's
                ' upper edge at y=10.
                .Add(RoofCenter2.AddRelative(-Xroof / 2 + 0.2 * Hs2(), -W2() / 2 + SteppedLow_Nhi1_Zone2A_Y() + DY))
                .AddRelative(0, 0.4 * Hs2())
                If (0.6 * Hs2() < Xroof / 2) Then
                    .AddRelative(0.4 * Hs2(), 0)
                    .AddRelative(0, 0.2 * Hs2())
                End If
                .AddRange(.MirrorY(False, 0))
            End With
            .Add("2", ListPoints, True)

            ' Same condition as the middle zone 1 panel: the end strips of depth DY appear exactly
            ' when that panel does.
            If SteppedLow_Nhi1_Zone2B_Y() < W2() - 1.5 * Hs1() Then
                .Add("2", SteppedLow_Nhi1_Zone2B_X(), DY, RoofCenter2.AddRelative(-(Xroof / 2 - SteppedLow_Nhi1_Zone2B_X / 2), -(W2() / 2 - 1.5 * Hs1() - DY / 2)), ReferencePointTypes.Center, False, True)
                .MirrorAboutY(1, RoofCenter.X)
            End If
        End With
        Return ZoneGeoList
    End Function

    Private Shared Function SteppedLow_Nhi2_Zone2() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim ListPoints As New List(Of Point2D)
        With ListPoints
            ' The outline starts at the lower-left corner and rises the full W2 before stepping in
            ' by Zone2A_X.
            .Add(RoofCenter2.AddRelative(-Xroof / 2, -W2() / 2))
            .AddRelative(0, W2())
            .AddRelative(SteppedLow_Nhi2_Zone2A_X, 0)
            If (SteppedLow_Nhi2_Zone2B_X() > 0 AndAlso SteppedLow_Nhi2_Zone2B_Y() > 0) Then
                .AddRelative(0, -SteppedLow_Nhi2_Zone2A_Y)
                .AddRelative(-SteppedLow_Nhi2_Zone2A_X() + SteppedLow_Nhi2_Zone2B_X(), 0)
                .AddRelative(0, -SteppedLow_Nhi2_Zone2B_Y())
                .AddRelative(SteppedLow_Nhi2_Zone2A_X() - SteppedLow_Nhi2_Zone2B_X(), 0)
            End If
            ' Closing point lies on the lower edge directly below the inner step, so this polygon
            ' fits against the notched zone 1 outline of SteppedLow_Nhi2_Zone1.
            .Add(.Item(0).AddRelative(SteppedLow_Nhi2_Zone2A_X(), 0))
        End With

        With ZoneGeoList
            .Add("2", ListPoints, True)
            .MirrorAboutY(0, RoofCenter.X)
        End With
        Return ZoneGeoList
    End Function
    Private Shared Function SteppedLow_Nhi2_Zone2A_X() As Double
        Return Math.Min(Xroof() / 2, 0.6 * H())
    End Function
    Private Shared Function SteppedLow_Nhi2_Zone2A_Y() As Double
        Return Math.Min(W2() / 2, 1.5 * Hs1())
    End Function
    Private Shared Function SteppedLow_Nhi2_Zone2B_X() As Double
        Return Math.Min(Xroof / 2, 0.6 * Hs2())
    End Function
    Private Shared Function SteppedLow_Nhi2_Zone2B_Y() As Double
        ' Can be zero or negative when W2 <= 3*Hs1; callers test it before drawing the notch.
        Return Math.Min(W2() / 2, W2() - 3 * Hs1())
    End Function

    '------------------------ ZONE 3 ------------------------------------

    Public Shared Function SteppedZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        With ZoneGeoList
            .AddRange(SteppedHiZone3(RoofCenter1(), W1()))
            If Nhi() = "1" Then
                .AddRange(SteppedLow_Nhi1_Zone3())
            Else
                ' This branch adds zone 3 only for the high roof at RoofCenter3; no zone 3
                ' geometry is produced for the low roof.
                .AddRange(SteppedHiZone3(RoofCenter3(), W3()))
            End If
        End With
        Return ZoneGeoList
    End Function

    Private Shared Function SteppedHiZone3(CenterRoof As Point2D, W As Double) As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection

        Dim DX = Math.Min(0.6 * H(), Xroof / 2)
        Dim DY = Math.Min(0.6 * H(), W / 2)
        Dim SX = Math.Min(DX, 0.2 * H())
        Dim SY = Math.Min(DY, 0.2 * H())

        ' A716CC.LPoints builds the corner outline from the insets DX, DY and the widths SX, SY,
        ' anchored at the lower-left corner offset (-Xroof/2, -W/2) from CenterRoof.
        Dim ListPoints As List(Of Point2D) = A716CC.LPoints(DX, DY, SX, SY, -Xroof / 2, -W / 2, CenterRoof)

        With ZoneGeoList
            .Add("3", ListPoints, True)
            ' The original and three mirrored copies place one zone 3 outline at each of the four
            ' corners of this roof.
            .Add("3", ListPoints.MirrorX(False, CenterRoof.Y), True)
            .Add("3", ListPoints.MirrorY(False, CenterRoof.X), True)
            .Add("3", ListPoints.MirrorY(False, CenterRoof.X).MirrorX(False, CenterRoof.Y), True)
        End With

        Return ZoneGeoList
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone3() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim DX = Math.Min(0.6 * Hs2(), Xroof / 2)
        Dim DY = SteppedLow_Nhi1_Zone2B_Y()
        Dim SX = Math.Min(DX, 0.2 * Hs2())
        Dim SY = Math.Min(DY, 0.2 * Hs2())
        ' The corner is anchored at (-Xroof/2, +W2/2), the upper-left of the low roof, and its
        ' depth matches the Zone2B_Y strip used by zones 1 and 2.
        Dim ListPoints As List(Of Point2D) = A716CC.LPoints(DX, DY, SX, SY, -Xroof / 2, W2() / 2, RoofCenter2)

        With ZoneGeoList
            .Add("3", ListPoints, True)
            ' The mirror about RoofCenter2.X adds the upper-right corner, so the low roof gets two
            ' zone 3 corners.
            .MirrorAboutY(0, RoofCenter2.X)
        End With
        Return ZoneGeoList
    End Function
    Private Shared Function SteppedLow_Nhi1_Zone3X()
        Return Math.Min(Xroof / 2, 0.6 * Hs2())
    End Function

    '------------------------------------------------------------------------
    '                              ARCHED ROOF
    '                             Figure 7.23
    '------------------------------------------------------------------------

    Public Shared Function ArchedZoneA(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "A")
        ' The band runs from a above the lower edge up to the quarter line. Example Yroof=40, a=4:
        ' height 6, centred 13 below RoofCenter, spanning -16 to -10; the mirror adds the matching
        ' band above.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 4 - a(), CCFigure.RoofCenter + New Point2D(0, -Yroof / 4 - (Yroof / 4 - a()) / 2), ReferencePointTypes.Center, False, True)
        ZoneGeoList.MirrorAboutX(0, RoofCenter.Y)
        Return ZoneGeoList
    End Function

    Public Shared Function ArchedZoneB(CCFigure As CCFigureBase, Optional ByVal ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim ZoneGeoList As New ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride, "B")

        ' Zone B is the central half of the depth, from -Yroof/4 to +Yroof/4, with a margin of a
        ' at each end.
        ZoneGeoList.Add(Zone, Xroof - 2 * a(), Yroof / 2, CCFigure.RoofCenter, ReferencePointTypes.Center, False, True)
        Return ZoneGeoList
    End Function

    Public Shared Function ArchedZoneC(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim ZoneGeoList As New ClsZoneGeometryCollection
        ' Zone C combines edge strips labelled "1", end strips labelled "2" and the a by a squares
        ' from Gabled2BZone3 labelled "3".
        ZoneGeoList.AddRange(ArchedZone1())
        ZoneGeoList.AddRange(ArchedZone2())
        ZoneGeoList.AddRange(Gabled2BZone3(CCFigure))
        Return ZoneGeoList
    End Function

    Private Shared Function ArchedZone2() As ClsZoneGeometryCollection
        ' One end strip at the lower-left, ArchedZoneCX wide and from the lower edge up to a below
        ' RoofCenter.Y; the two mirrors make four.
        Dim ZoneGeoList As New ClsZoneGeometryCollection From {
            {"2", ArchedZoneCX(), ArchedZone2Y(), RoofCenter.AddRelative(-Xroof / 2 + ArchedZoneCX() / 2, -Yroof / 2 + ArchedZone2Y() / 2), ReferencePointTypes.Center, False, True}
        }
        ZoneGeoList.MirrorAboutX(0, RoofCenter.Y)
        ZoneGeoList.MirrorAboutY(0, RoofCenter.X)
        Return ZoneGeoList
    End Function

    Private Shared Function ArchedZone1() As ClsZoneGeometryCollection
        Dim ZoneGeoList As New ClsZoneGeometryCollection From {
            {"1", Xroof - 2 * ArchedZoneCX(), ArchedZoneCY(), RoofCenter.AddRelative(0, -Yroof / 2 + ArchedZoneCY() / 2), ReferencePointTypes.Center, False, True}
        }

        ' Adds a mirrored copy of the first strip to the collection rather than mirroring the
        ' whole collection.
        ZoneGeoList.Add(ZoneGeoList.First.MirrorAboutX(0))
        Return ZoneGeoList
    End Function

    Private Shared Function ArchedZoneCX() As Double
        Return Math.Min(a(), Xroof / 2)
    End Function
    Private Shared Function ArchedZone2Y() As Double
        ' With a() non-negative this is always Yroof/2 - a(); the Min never selects Yroof/2 unless
        ' a() is negative.
        Return Math.Min(Yroof / 2, Yroof / 2 - a())
    End Function
    Private Shared Function ArchedZoneCY() As Double
        Return Math.Min(a(), Yroof / 2)
    End Function

End Class
