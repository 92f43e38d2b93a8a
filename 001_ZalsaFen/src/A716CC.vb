' Builds labelled zone outlines for walls and roofs of several roof shapes. Each result is a
' ClsZoneGeometryCollection of rectangles, polylines and polygons laid out in plan around a roof
' centre. Every public builder takes a CCFigureBase, stores it in the shared CCFig and reads sizes
' such as Xroof(), Yroof(), RoofCenter, a and H through inherited members; it then places one
' corner, edge or half and copies it with mirror calls. Combined builders join single-zone results
' with AddRange, and an optional override string relabels a zone without changing its shape. Size
' helpers cap strips with Min and Max, and a failed validity check gives an empty collection.
Imports System.Math
Imports devDept.Geometry
Imports ZalsaDex

''' <summary>
''' Holds no instance state: every builder is Shared and works through inherited shared members, so
''' each call's result depends on the figure assigned to CCFig at its start.
''' </summary>
<Serializable>
Public Class A716CC
    Inherits A7CCBase
    Public Sub New()
    End Sub

#Region "Component & Cladding"

#Region "Main"

#Region "Zone 4 & 5"
    ''' <summary>
    ''' True when the current roof type name is MultiGabled or Sawtooth; the wall builders then use
    ''' the roof type's Wmodule as the distance between the two long walls instead of the building
    ''' W.
    ''' </summary>
    Private Shared Function IsMultiSpan() As Boolean
        Return Building()?.CurrentRoofType?.RoofTypeName.In({"MultiGabled", "Sawtooth"})
    End Function

    ''' <summary>
    ''' Wall zone 4 lines are a segment along each long wall, inset by a from both ends, plus
    ''' segments on the x = -HalfWidth end wall that a mirror call copies to the other end. Example:
    ''' L = 100, WMod = 60, a = 10 and RidgeOffset = 0 give long-wall segments from x = -40 to 40 at
    ''' y = ±30, and end-wall pieces from y = -20 to 0 and from 0 to 20 at x = ±50.
    ''' </summary>
    Public Shared Function WallsZone4(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        ' HalfWidth is half of L in feet, so the long walls run from x = -HalfWidth to +HalfWidth.
        Dim HalfWidth As Double = Building.L.Feet.Value / 2
        Dim WMod As Double = If(IsMultiSpan, Building.CurrentRoofType.Wmodule, Building.W.Feet.Value)

        Dim TmpWallZone4 As New ClsZoneGeometryCollection

        ' Stepped roofs are built per sub-roof, each with its own Z override, by
        ' SteppedWallsZone4; the collection created above is not used on this path.
        If RoofType = "Stepped" Then
            WallsZone4 = SteppedWallsZone4()
            Return WallsZone4
        End If

        With TmpWallZone4
            ' Skips the long-wall segment when a reaches half the length, because the inset start
            ' and end would meet or cross.
            If A7CCBase.a < HalfWidth Then
                .Add("4",
                     New List(Of Point2D) From {New Point2D With {.X = -HalfWidth + A7CCBase.a, .Y = -WMod / 2},
                                                New Point2D With {.X = +HalfWidth - A7CCBase.a, .Y = -WMod / 2}}, False)
                ' Copies the segment on y = -WMod/2 to the opposite long wall.
                .Add(TmpWallZone4.Last.MirrorAboutX(0))
            End If

            ' Mansard end walls are cut at ±F_W/2 into three pieces; other roof types are cut at
            ' RidgeOffset into two.
            Select Case RoofType()
                Case "Mansard"
                    .Add("4",
                         New List(Of Point2D) From {New Point2D With {.X = -HalfWidth, .Y = -WMod / 2 + A7CCBase.a},
                                                    New Point2D With {.X = -HalfWidth, .Y = -A7CCBase.F_W / 2}}, False)
                    .Add("4",
                         New List(Of Point2D) From {New Point2D With {.X = -HalfWidth, .Y = -A7CCBase.F_W / 2},
                                                    New Point2D With {.X = -HalfWidth, .Y = +A7CCBase.F_W / 2}}, False)
                    .Add("4",
                         New List(Of Point2D) From {New Point2D With {.X = -HalfWidth, .Y = +A7CCBase.F_W / 2},
                                                    New Point2D With {.X = -HalfWidth, .Y = WMod / 2 - A7CCBase.a}}, False)
                    ' Copies the three end-wall pieces at x = -HalfWidth to the other end.
                    .MirrorAboutY(3)
                Case Else
                    ' End-wall pieces are added only when the inset a leaves a positive height;
                    ' otherwise no pieces are added and no mirror is made.
                    If A7CCBase.a < WMod / 2 Then
                        .Add("4",
                             New List(Of Point2D) From {New Point2D With {.X = -HalfWidth, .Y = -WMod / 2 + A7CCBase.a},
                                                        New Point2D With {.X = -HalfWidth, .Y = A7CCBase.RidgeOffset}}, False)
                        .Add("4",
                             New List(Of Point2D) From {New Point2D With {.X = -HalfWidth, .Y = A7CCBase.RidgeOffset},
                                                        New Point2D With {.X = -HalfWidth, .Y = +WMod / 2 - A7CCBase.a}}, False)
                        ' Copies both end-wall pieces to the +HalfWidth end.
                        .MirrorAboutY(2)
                    End If
            End Select
        End With

        WallsZone4 = TmpWallZone4

    End Function

    ''' <summary>
    ''' Wall zone 5 lines are the eight corner pieces of the plan rectangle, two at each corner,
    ''' each running a from the corner along one wall. Example: L = 100, WMod = 60 and a = 10 give
    ''' pieces from x = -50 to -40 at y = -30 and from y = -30 to -20 at x = -50, repeated at the
    ''' other three corners.
    ''' </summary>
    Public Shared Function WallsZone5(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        ' Here HalfWidth holds the full L, so -HalfWidth / 2 below is the -X end wall.
        Dim HalfWidth = Building.L.Feet
        Dim WMod = If(IsMultiSpan, Building.CurrentRoofType.Wmodule, Building.W.Feet)
        If RoofType = "Stepped" Then
            WallsZone5 = SteppedWallsZone5()
            Return WallsZone5
        End If
        Dim TmpWallZone5 As New ClsZoneGeometryCollection

        ' Caps each corner piece at half the wall length so pieces from opposite corners never
        ' overlap; with L = 15 and a = 10, HalfWidthCapped is 7.5.
        Dim HalfWidthCapped = Min(A7CCBase.a, HalfWidth / 2)
        Dim XMod = Min(A7CCBase.a, WMod / 2)

        With TmpWallZone5
            .Add("5", New List(Of Point2D) From {New Point2D With {.X = -HalfWidth / 2, .Y = -WMod / 2},
                                                 New Point2D With {.X = (-HalfWidth / 2 + HalfWidthCapped), .Y = -WMod / 2}}, False)
            ' Mirror chain for the long walls: the last piece mirrored about Y gives the +X end of
            ' the -Y wall, that piece mirrored about X gives the +Y wall's +X end, and the first
            ' piece mirrored about X gives the +Y wall's -X end.
            .Add(.Last.MirrorAboutY)
            .Add(.Last.MirrorAboutX)
            .Add(.First.MirrorAboutX)
            .Add("5", New List(Of Point2D) From {New Point2D With {.X = -HalfWidth / 2, .Y = -WMod / 2},
                                                 New Point2D With {.X = -HalfWidth / 2, .Y = (-WMod / 2 + XMod)}}, False)
            .Add(.Last.MirrorAboutY)
            .Add(.Last.MirrorAboutX)
            ' At this point the collection holds items 0 to 6, so Count - 3 is item 4, the -X
            ' end-wall piece; its X mirror completes the fourth corner.
            .Add(.Item(.Count - 3).MirrorAboutX)
        End With

        WallsZone5 = TmpWallZone5
    End Function
#End Region

#Region "Gabled"

    ''' <summary>
    ''' Zone 1' is a central rectangle Zone1PrimeX wide and Yroof - 2.4 H tall in total, built as
    ''' the half above RoofCenter.Y and mirrored below. Example: Xroof = 100, Yroof = 80 and H = 20
    ''' give 52 by 16 centred 8 above the centre, and the mirror adds the lower 16; this matches the
    ''' inner loop traced by Gabled2AZone1.
    ''' </summary>
    Public Shared Function Gabled2AZone1Prime(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        ' An invalid size returns an empty collection rather than a rectangle with zero or
        ' negative extent.
        If IsZone1PrimeValid() = False Then
            Gabled2AZone1Prime = New ClsZoneGeometryCollection
            Return Gabled2AZone1Prime
        End If
        With New ClsZoneGeometryCollection
            ' The reference point is moved up by half the height so the rectangle's lower edge
            ' sits on RoofCenter.Y.
            .Add("1'", Zone1PrimeX(), Zone1PrimeY(), RoofCenter.AddRelative(0, Zone1PrimeY() / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            Gabled2AZone1Prime = .Self
        End With
    End Function

    ''' <summary>
    ''' Half of the zone 1' height, because each half is placed separately; Max(0, ...) turns a roof
    ''' narrower than 2.4 H into zero.
    ''' </summary>
    Private Shared Function Zone1PrimeY() As Double
        Return Max(0, (Yroof() - 2.4 * H()) / 2)
    End Function

    Private Shared Function Zone1PrimeX() As Double
        Return Max(0, Xroof() - 2.4 * H())
    End Function

    ''' <summary>
    ''' Requires both zone 1' sizes to be positive and the smaller plan size to exceed 0.6 H; with
    ''' the example above, min(100, 80) = 80 &gt; 12.
    ''' </summary>
    Private Shared Function IsZone1PrimeValid() As Boolean
        Return Zone1PrimeY() * Zone1PrimeX() > 0 AndAlso Min(Xroof(), Yroof()) > 0.6 * H()
    End Function


    ''' <summary>
    ''' Zone 1 for this gabled case is traced as one closed outline per half. The outer boundary is
    ''' inset 0.6 H from the ends and the eave; when zone 1' exists, an inner loop around the zone
    ''' 1' rectangle follows. Example: Xroof = 100, Yroof = 80 and H = 20 give an outer box x =
    ''' -38..38, y = 0..28 and an inner loop x = -26..26, y = 0..16, relative to the centre.
    ''' </summary>
    Public Shared Function Gabled2AZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        If IsZone1Valid() = False Then
            Gabled2AZone1 = New ClsZoneGeometryCollection
            Return Gabled2AZone1
        End If

        With New ClsZoneGeometryCollection
            Dim ThisHalfSpan As New List(Of Point2D)
            With ThisHalfSpan
                ' Starts on RoofCenter.Y, 0.6 H in from the -X edge; the next three steps go up,
                ' across and back down to the centre line.
                .AddAbsolute(-Xroof() / 2 + 0.6 * H() + RoofCenter.X, RoofCenter.Y)
                .AddRelative(0, Yroof() / 2 - 0.6 * H())
                .AddRelative(Xroof() - 1.2 * H(), 0)
                .AddRelative(0, -Yroof() / 2 + 0.6 * H())
                ' The inner loop is appended only when zone 1' is valid and Yroof exceeds 1.2 H;
                ' in the example it lands on the same 52 by 16 area that Gabled2AZone1Prime fills.
                If IsZone1PrimeValid() AndAlso Yroof() > 1.2 * H AndAlso Xroof() > Xroof() - 1.2 * H() Then
                    Dim HalfXCapped = Min(0.6 * H, Xroof() / 2 - 0.6 * H())
                    Dim HalfYCapped = Min(0.6 * H, Yroof() / 2 - 0.6 * H)

                    ' Each cap keeps the inner loop inside the outer box, since HalfXCapped is at
                    ' most half the outer box's width. The steps walk left, up, across and down,
                    ' ending back on the centre line.
                    .AddRelative(-HalfXCapped, 0)
                    .AddRelative(0, Yroof() / 2 - 0.6 * H() - HalfYCapped)
                    .AddRelative(-Xroof() + 1.2 * H() + 2 * HalfXCapped, 0)
                    .AddRelative(0, -Yroof() / 2 + 0.6 * H() + HalfYCapped)
                End If
            End With
            .Add("1", ThisHalfSpan, True)

            ' Copies the upper-half outline below RoofCenter.Y.
            .MirrorAboutX(1, RoofCenter.Y)
            Gabled2AZone1 = .Self
        End With


    End Function

    ''' <summary>
    ''' Full zone 1 extents after removing 0.6 H from each side; Max(0, ...) makes a roof no wider
    ''' than 1.2 H report zero.
    ''' </summary>
    Private Shared Function Zone1Y() As Double
        Return Max(0, Yroof() - 1.2 * H())
    End Function

    Private Shared Function Zone1X() As Double
        Return Max(0, Xroof() - 1.2 * H())
    End Function

    ''' <summary>
    ''' A product above zero means both extents are positive, since neither can be negative after
    ''' the Max.
    ''' </summary>
    Private Shared Function IsZone1Valid() As Boolean
        Return Zone1X() * Zone1Y() > 0
    End Function

    ''' <summary>
    ''' Zone 2 for this gabled case is one closed outline per half. It covers the edge band 0.6 H
    ''' deep along the -X end, the eave and the +X end, with 0.2 H steps cut out at the corners
    ''' where Gabled2AZone3 puts its L shapes; when zone 1 exists it adds an inner loop around zone
    ''' 1. Example: Xroof = 100, Yroof = 80 and H = 20 walk (-50,0), (-50,28), (-46,28), (-46,36),
    ''' (-38,36), (-38,40), which is the inner edge of that corner's zone 3 L.
    ''' </summary>
    Public Shared Function Gabled2AZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim ThisHalfSpan As New List(Of Point2D)
            ' Caps keep each band no deeper than half the roof, so bands from opposite sides meet
            ' instead of crossing.
            Dim YCapped = Min(0.6 * H, Yroof() / 2)
            Dim XCapped = Min(0.6 * H, Xroof() / 2)

            With ThisHalfSpan
                ' When the band does not fill the half, the outline starts on the -X edge and
                ' climbs to the band's inner edge before stepping 0.2 H inward; otherwise it
                ' starts 0.2 H in, on the centre line.
                If YCapped * 2 < Yroof() Then
                    .AddAbsolute(-Xroof() / 2 + RoofCenter.X, RoofCenter.Y)
                    .AddRelative(0, Yroof() / 2 - YCapped)
                    .AddRelative(0.2 * H)
                Else
                    .AddAbsolute(-Xroof() / 2 + 0.2 * H + RoofCenter.X, RoofCenter.Y)
                End If

                ' Either branch reaches 0.2 H below the eave here: in the example 28 + 8 = 36 = 40
                ' - 4.
                .AddRelative(0, YCapped - 0.2 * H)

                ' When the end bands do not meet, the outline steps along the eave side of the
                ' zone 3 corner and then up to the eave.
                If XCapped * 2 < Xroof() Then
                    .AddRelative(XCapped - 0.2 * H)
                    .AddRelative(0, 0.2 * H)
                End If

                ' Appends the mirror, across RoofCenter.X, of the points gathered so far, which
                ' forms the band along the +X end.
                .AddRange(MirrorY(ThisHalfSpan, , RoofCenter.X))

                ' The inner loop traces zone 1 so that area is left out of zone 2; its offsets use
                ' the same XCapped and YCapped as the band.
                If IsZone1Valid Then
                    .AddRelative(-XCapped)
                    .AddRelative(0, Yroof() / 2 - YCapped)
                    .AddRelative(-Xroof() + 2 * XCapped)
                    .AddRelative(0, -Yroof() / 2 + YCapped)
                End If

            End With

            .Add("2", ThisHalfSpan, True)

            .MirrorAboutX(1, RoofCenter.Y)
            Gabled2AZone2 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 3 is an L shape in each roof corner, with legs XCapped and YCapped and thickness
    ''' HalfXCapped and HalfYCapped. Example: Xroof = 100, Yroof = 80 and H = 20 give legs of 12 and
    ''' a thickness of 4, which match the notches cut from zone 2.
    ''' </summary>
    Public Shared Function Gabled2AZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim YCapped = Min(0.6 * H, Yroof() / 2)
            Dim XCapped = Min(0.6 * H, Xroof() / 2)

            ' Caps the thickness at the leg length so the L never folds back on itself.
            Dim HalfYCapped As Double = Min(0.2 * H, YCapped)
            Dim HalfXCapped As Double = Min(0.2 * H, XCapped)

            ' XCorner and YCorner already include RoofCenter, so an origin point is passed as the
            ' base.
            .Add("3", LPoints(XCapped, YCapped, HalfXCapped, HalfYCapped, -Xroof() / 2 + RoofCenter.X, -Yroof() / 2 + RoofCenter.Y, New Point2D), True)
            ' The first L mirrored about X gives the -X,+Y corner, that one mirrored about Y gives
            ' +X,+Y, and the first mirrored about Y gives +X,-Y.
            .Add(.First.MirrorAboutX(RoofCenter.Y))
            .Add(.Last.MirrorAboutY(RoofCenter.X))
            .Add(.First.MirrorAboutY(RoofCenter.X))
            Gabled2AZone3 = .Self
        End With

    End Function

    ''' <summary>
    ''' Builds the six points of an L. It starts at the corner (XCorner, YCorner) offset from
    ''' RoofCenter, walks along the X leg, in by the Y thickness, back, along the Y leg and back to
    ''' the edge. Example: XCorner = -50, YCorner = -40, legs 12 and thickness 4 give (-50,-40),
    ''' (-38,-40), (-38,-36), (-46,-36), (-46,-28), (-50,-28).
    ''' </summary>
    Public Shared Function LPoints(XLeg As Double, YLeg As Double, XThk As Double, YThk As Double, XCorner As Double, YCorner As Double, RoofCenter As Point2D) As List(Of Point2D)
        ' The signs point the legs toward the roof interior. A corner at positive X walks in -X,
        ' and a corner at zero or negative Y walks in +Y because the Y steps are negated; a corner
        ' at exactly X = 0 walks in +X.
        Dim SignX = If(XCorner > 0, -1, 1)
        Dim SignY = If(YCorner > 0, +1, -1)

        With New List(Of Point2D)
            .Add(RoofCenter.AddRelative(XCorner, YCorner))
            .AddRelative(XLeg * SignX)
            .AddRelative(0, -YThk * SignY)
            .AddRelative(-(XLeg - XThk) * SignX)
            .AddRelative(0, -(YLeg - YThk) * SignY)
            .AddRelative(-XThk * SignX)
            LPoints = .Self
        End With

    End Function


    ''' <summary>
    ''' Zones 1 and 2e together; each callee sets CCFig itself, so this wrapper does not.
    ''' </summary>
    Public Shared Function GabledZones1_2e(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            .AddRange(GabledZone1(CCFigure))
            .AddRange(GabledZone2e(CCFigure))
            GabledZones1_2e = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 1 as two rectangles, one on each side of a 2a-deep band centred on RoofCenter.Y, inset
    ''' a from the ends and the eaves. The eaves lie at RoofCenter.Y - Yroof/2 - RidgeOffset and
    ''' RoofCenter.Y + Yroof/2 - RidgeOffset. Example: Yroof = 80, RidgeOffset = 5 and a = 10 give y
    ''' = -35..-10 and 10..25.
    ''' </summary>
    Public Shared Function GabledZone1(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            ' ZoneOverride relabels the same rectangles; Nothing keeps the default label.
            Dim Zone As String = If(ZoneOverride Is Nothing, "1", ZoneOverride)
            .Add(Zone, Xroof() - a * 2, Yroof() / 2 + RidgeOffset() - a * 2, RoofCenter.AddRelative(-Xroof() / 2 + a, -a), ReferencePointTypes.TopLeft)
            .Add(Zone, Xroof() - a * 2, Yroof() / 2 - RidgeOffset() - a * 2, RoofCenter.AddRelative(-Xroof() / 2 + a, a), ReferencePointTypes.BottomLeft)

            GabledZone1 = .Self
        End With
    End Function

    Public Shared Function GabledZone2e(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone As String = If(ZoneOverride Is Nothing, "2e", ZoneOverride)

            ' Eave strips a deep, inset a from each end, on the same shifted eave lines as zone 1;
            ' in the example above they span y = -45..-35 and 25..35.
            .Add(Zone, Xroof() - a * 2, a, RoofCenter.AddRelative(Xroof() / 2 - a, -Yroof() / 2 - RidgeOffset()), ReferencePointTypes.BottomRight)
            .Add(Zone, Xroof() - a * 2, a, RoofCenter.AddRelative(Xroof() / 2 - a, Yroof() / 2 - RidgeOffset()), ReferencePointTypes.TopRight)
            GabledZone2e = .Self
        End With

    End Function

    ''' <summary>
    ''' Corner, end, ridge-end and ridge zones in one collection, in the order 3e, 2n, 3r, 2r.
    ''' </summary>
    Public Shared Function GabledZones2n_2r_3e_3r(CCFigure As CCFigureBase) As ClsZoneGeometryCollection

        With New ClsZoneGeometryCollection
            .AddRange(GabledZone3e(CCFigure))
            .AddRange(GabledZone2n(CCFigure))
            .AddRange(GabledZone3r(CCFigure))
            .AddRange(GabledZone2r(CCFigure))
            GabledZones2n_2r_3e_3r = .Self
        End With
    End Function

    Public Shared Function GabledZones2n_3r(CCFigure As CCFigureBase) As ClsZoneGeometryCollection

        With New ClsZoneGeometryCollection
            .AddRange(GabledZone2n(CCFigure))
            .AddRange(GabledZone3r(CCFigure))
            GabledZones2n_3r = .Self
        End With
    End Function

    ''' <summary>
    ''' End strips a wide between the eave strips and the centre band, placed on the +X end and
    ''' copied to -X; their heights match GabledZone1.
    ''' </summary>
    Public Shared Function GabledZone2n(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone = If(ZoneOverride Is Nothing, "2n", ZoneOverride)

            .Add(Zone, a, Yroof() / 2 + RidgeOffset() - a * 2, RoofCenter().AddRelative(Xroof() / 2, -a), ReferencePointTypes.TopRight)
            .Add(Zone, a, Yroof() / 2 - RidgeOffset() - a * 2, RoofCenter().AddRelative(Xroof() / 2, a), ReferencePointTypes.BottomRight)

            .MirrorAboutY(0, RoofCenter.X)
            GabledZone2n = .Self
        End With

    End Function

    ''' <summary>
    ''' Centre band as two strips a deep, one on each side of RoofCenter.Y, spanning the same length
    ''' as zone 1; in the example they cover y = -10..10.
    ''' </summary>
    Public Shared Function GabledZone2r(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone = If(ZoneOverride Is Nothing, "2r", ZoneOverride)

            .Add(Zone, Xroof() - a * 2, a, RoofCenter.AddRelative(0, -a / 2), ReferencePointTypes.Center)
            .Add(Zone, Xroof() - a * 2, a, RoofCenter.AddRelative(0, a / 2), ReferencePointTypes.Center)

            GabledZone2r = .Self
        End With

    End Function

    ''' <summary>
    ''' a by a squares at the four eave corners, placed on the +X end and copied to -X.
    ''' </summary>
    Public Shared Function GabledZone3e(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone = If(ZoneOverride Is Nothing, "3e", ZoneOverride)

            .Add(Zone, a, a, RoofCenter.AddRelative(Xroof() / 2, -Yroof() / 2 - RidgeOffset()), ReferencePointTypes.BottomRight)
            .Add(Zone, a, a, RoofCenter.AddRelative(Xroof() / 2, Yroof() / 2 - RidgeOffset()), ReferencePointTypes.TopRight)

            .MirrorAboutY(0, RoofCenter.X)
            GabledZone3e = .Self
        End With
    End Function

    ''' <summary>
    ''' a by a squares at both ends of the centre band, one on each side of RoofCenter.Y, centred
    ''' a/2 in from the +X edge and copied to -X.
    ''' </summary>
    Public Shared Function GabledZone3r(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone = If(ZoneOverride Is Nothing, "3r", ZoneOverride)
            .Add(Zone, a, a, RoofCenter.AddRelative(Xroof() / 2 - a / 2, -a / 2), ReferencePointTypes.Center)
            .Add(Zone, a, a, RoofCenter.AddRelative(Xroof() / 2 - a / 2, a / 2), ReferencePointTypes.Center)

            .MirrorAboutY(0, RoofCenter.X)
            GabledZone3r = .Self
        End With
    End Function

    Public Shared Function GabledZones1_2e_2r(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            .AddRange(GabledZone1(CCFigure))
            .AddRange(GabledZone2e(CCFigure))
            .AddRange(GabledZone2r(CCFigure))
            GabledZones1_2e_2r = .Self
        End With
    End Function

#End Region

#Region "Openmonoslope"
    ''' <summary>
    ''' Zone 1 inset 2a from each end, a from the +Y edge and 2a from the -Y edge. Example: Xroof =
    ''' 100, Yroof = 60 and a = 5 give x = -40..40, y = -20..25.
    ''' </summary>
    Public Shared Function Monoslope5AZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("1", Xroof() - 4 * a, Yroof() - 3 * a, RoofCenter().AddRelative(Xroof() / 2 - 2 * a, Yroof() / 2 - a), ReferencePointTypes.TopRight, False, False)
            Monoslope5AZone1 = .Self
        End With
    End Function

    ''' <summary>
    ''' Strip a deep along the +Y edge between the two 2a-wide squares of Monoslope5AZone3; in the
    ''' example it spans x = -40..40, y = 25..30.
    ''' </summary>
    Public Shared Function Monoslope5AZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        With New ClsZoneGeometryCollection
            .Add("2", Xroof() - a * 4, a, RoofCenter.AddRelative(Xroof() / 2 - 2 * a, Yroof() / 2), ReferencePointTypes.TopRight, False, False)
            Monoslope5AZone2 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 2' is a strip 2a deep along the -Y edge between the 4a-wide zone 3' blocks, plus a
    ''' 2a-wide strip on each end between zone 3 and zone 3'. In the example the -Y strip spans x =
    ''' -30..30, y = -30..-20, and the end strips span y = -20..20.
    ''' </summary>
    Public Shared Function Monoslope5AZone2Prime(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone As String = If(OverrideZone Is Nothing, "2'", OverrideZone)

            .Add(Zone, Xroof() - (a * 8), a * 2, RoofCenter.AddRelative(Xroof() / 2 - 4 * a, -Yroof() / 2), ReferencePointTypes.BottomRight)
            .Add(Zone, a * 2, Yroof() - a * 4, RoofCenter.AddRelative(Xroof() / 2, Yroof() / 2 - 2 * a), ReferencePointTypes.TopRight, False, False)

            ' Only the end strip is mirrored; the -Y strip is already centred on RoofCenter.X.
            .Add(.Last.MirrorAboutY(RoofCenter.X))
            Monoslope5AZone2Prime = .Self
        End With

    End Function

    ''' <summary>
    ''' 2a by 2a squares at the two +Y corners.
    ''' </summary>
    Public Shared Function Monoslope5AZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("3", 2 * a, 2 * a, RoofCenter.AddRelative(Xroof() / 2, Yroof() / 2), ReferencePointTypes.TopRight, False, False)
            .Add(.First.MirrorAboutY(RoofCenter.X))
            Monoslope5AZone3 = .Self
        End With
    End Function


    ''' <summary>
    ''' 4a by 2a blocks at the two -Y corners.
    ''' </summary>
    Public Shared Function Monoslope5AZone3Prime(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim Zone As String = If(OverrideZone Is Nothing, "3'", OverrideZone)
            .Add(Zone, 4 * a, 2 * a, RoofCenter.AddRelative(Xroof() / 2, -Yroof() / 2), ReferencePointTypes.BottomRight, False, False)
            .Add(.First.MirrorAboutY(RoofCenter.X))
            Monoslope5AZone3Prime = .Self
        End With
    End Function


    ''' <summary>
    ''' Variant B zone 1, inset a from each end and from the +Y edge and 2a from the -Y edge; its
    ''' reference point is absolute, so it is centred on the origin.
    ''' </summary>
    Public Shared Function Monoslope5BZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("1", Xroof() - a * 2, Yroof() - a * 3, New Point2D With {.X = Xroof() / 2 - a, .Y = -Yroof() / 2 + 2 * a}, ReferencePointTypes.BottomRight, False, False)
            Monoslope5BZone1 = .Self
        End With
    End Function


    ''' <summary>
    ''' Variant B zone 2 has three parts: a -Y strip 2a deep between the zone 3 blocks, a +Y strip a
    ''' deep running the full length less a at each end, and end strips a wide from 2a above the -Y
    ''' edge up to the +Y edge. Example: Xroof = 100, Yroof = 60 and a = 5 give x = -30..30 at y =
    ''' -30..-20, x = -45..45 at y = 25..30, and x = 45..50 at y = -20..30.
    ''' </summary>
    Public Shared Function Monoslope5BZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("2", Xroof() - (a * 8), a * 2, New Point2D With {.X = Xroof() / 2 - a * 4, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight)
            .Add("2", Xroof() - a * 2, a * 1, New Point2D With {.X = Xroof() / 2 - a, .Y = Yroof() / 2}, ReferencePointTypes.TopRight)
            .Add("2", a * 1, Yroof() - a * 2, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2 + a * 2}, ReferencePointTypes.BottomRight, False, False)
            ' Only the end strip needs a copy; the other two strips are already centred.
            .Add(.Last.MirrorAboutY(RoofCenter.X))
            Monoslope5BZone2 = .Self
        End With
    End Function


    ''' <summary>
    ''' 4a by 2a blocks at the two -Y corners, the same as Monoslope5AZone3Prime but always labelled
    ''' "3".
    ''' </summary>
    Public Shared Function Monoslope5BZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("3", a * 4, a * 2, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight, False, False)
            .Add(.First.MirrorAboutY(RoofCenter.X))
            Monoslope5BZone3 = .Self
        End With
    End Function

#End Region

#Region "Hip"
    ''' <summary>
    ''' Angle, measured from the Y axis, of the line from a roof corner to the nearer end of the top
    ''' ridge; its tangent is ((Xroof - HipLength)/2) / (Yroof/2). Example: Xroof = 100, HipLength =
    ''' 40 and Yroof = 60 give Atan(1) = 45 degrees.
    ''' </summary>
    Private Shared Function HipPlanAngle() As Double
        Return Atan((Xroof() - HipLength()) / Yroof())
    End Function

    ''' <summary>
    ''' Point on that line through the -X,-Y roof corner where the line first reaches an a-inset
    ''' edge. Past 45 degrees it reaches x = -Xroof/2 + a first, otherwise y = -Yroof/2 + a.
    ''' Example: a = 10 and tan = 2 give (-Xroof/2 + 10, -Yroof/2 + 5).
    ''' </summary>
    Private Shared Function HipLowerLeftCornerPoint() As Point2D
        If HipPlanAngle.ToDegrees > 45 Then
            HipLowerLeftCornerPoint = New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2 + a / Tan(HipPlanAngle())}
        Else
            HipLowerLeftCornerPoint = New Point2D With {.X = -Xroof() / 2 + a * Tan(HipPlanAngle()), .Y = -Yroof() / 2 + a}
        End If
    End Function

    ''' <summary>
    ''' The other three corner points are reflections of the lower-left one about the origin's axes,
    ''' not about RoofCenter.
    ''' </summary>
    Private Shared Function HipUpperLeftCornerPoint() As Point2D
        Return HipLowerLeftCornerPoint.MirrorX
    End Function

    Private Shared Function HipUpperRightCornerPoint() As Point2D
        Return HipUpperLeftCornerPoint.MirrorY
    End Function

    Private Shared Function HipLowerRightCornerPoint() As Point2D
        Return HipLowerLeftCornerPoint.MirrorY
    End Function

    ''' <summary>
    ''' At 45 degrees, within 0.01, the point is a in from both edges; otherwise one coordinate is a
    ''' from an edge and the other is a times the tangent. With a = 10 and tan = 2, the over-45 case
    ''' gives (-Xroof/2 + 20, -Yroof/2 + 10).
    ''' </summary>
    Private Shared Function HipLowerLeftEdgePoint() As Point2D
        If HipPlanAngle.ToDegrees.IsEqual(45, 0.01) Then
            HipLowerLeftEdgePoint = New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2 + a}
        ElseIf HipPlanAngle.ToDegrees > 45 Then
            HipLowerLeftEdgePoint = New Point2D With {.X = -Xroof() / 2 + a * Tan(HipPlanAngle()), .Y = -Yroof() / 2 + a}
        Else
            HipLowerLeftEdgePoint = New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2 + a * Tan(HipPlanAngle())}
        End If
    End Function

    Private Shared Function HipLowerRightEdgePoint() As Point2D
        Return HipLowerLeftEdgePoint.MirrorY
    End Function

    Private Shared Function HipUpperLeftEdgePoint() As Point2D
        Return HipLowerLeftEdgePoint.MirrorX
    End Function

    ''' <summary>
    ''' Hip line from the lower-left edge point up to the -X end of the top ridge on y = 0.
    ''' </summary>
    Private Shared Function HipLineDiagonalRidge() As Line2D
        Return New Line2D(HipLowerLeftEdgePoint(), New Point2D(-(HipLength() / 2), 0))
    End Function

    Private Shared Function HipLineDiagonalRidgeMirrorY() As Line2D
        Return New Line2D(HipLowerLeftEdgePoint().MirrorY, New Point2D(HipLength() / 2, 0))
    End Function

    ''' <summary>
    ''' Parallel copies of the hip line at -a and +a; the -a copy is crossed with horizontal lines,
    ''' the +a copy with the -X inset line and the ridge.
    ''' </summary>
    Private Shared Function HipLineDiagonalRidgeOffsetY() As Line2D
        Return HipLineDiagonalRidge().Offset(-a)
    End Function

    Private Shared Function HipLineDiagonalRidgeOffsetX() As Line2D
        Return HipLineDiagonalRidge().Offset(+a)
    End Function

    ''' <summary>
    ''' Top ridge along y = 0 from -HipLength/2 to +HipLength/2; the offset copy below lies on y =
    ''' -a.
    ''' </summary>
    Private Shared Function HipLineTopRidge() As Line2D
        Return New Line2D(New Point2D(-HipLength() / 2, 0), New Point2D(+HipLength() / 2, 0))
    End Function

    Private Shared Function HipLineTopRidgeOffset() As Line2D
        Return New Line2D(New Point2D(-HipLength() / 2, -a), New Point2D(+HipLength() / 2, -a))
    End Function

    ''' <summary>
    ''' Horizontal line a above the -Y edge, spanning the full roof length.
    ''' </summary>
    Private Shared Function HipLineLowerEdgeY() As Line2D
        Return New Line2D(New Point2D(-Xroof() / 2, -Yroof() / 2 + a), New Point2D(Xroof() / 2, -Yroof() / 2 + a))

    End Function

    ''' <summary>
    ''' Vertical line a in from the -X edge, spanning the full roof width.
    ''' </summary>
    Private Shared Function HipLineLowerEdgeX() As Line2D
        Return New Line2D(New Point2D(-Xroof() / 2 + a, -Yroof() / 2), New Point2D(-Xroof() / 2 + a, Yroof() / 2))
    End Function

    ''' <summary>
    ''' Overhang widths are read through a null-conditional chain, so a missing link gives Nothing;
    ''' the local H is the overhang width and hides the shared H() used elsewhere in the class.
    ''' </summary>
    Private Shared Function HipLineOverhangNegY() As Line2D
        Dim H = MainMenuGlobal.ASCE?.Building?.Overhangs?.NegY?.Width
        Return New Line2D(-Xroof() / 2, -Yroof() / 2 + H, +Xroof() / 2, -Yroof() / 2 + H)
    End Function

    Private Shared Function HipLineOverhangPosY() As Line2D
        Dim H = MainMenuGlobal.ASCE?.Building?.Overhangs?.PosY?.Width
        Return New Line2D(-Xroof() / 2, +Yroof() / 2 - H, +Xroof() / 2, +Yroof() / 2 - H)
    End Function

    Private Shared Function HipLineOverhangNegX() As Line2D
        Dim H = MainMenuGlobal.ASCE?.Building?.Overhangs?.NegX?.Width
        Return New Line2D(-Xroof() / 2 + H, -Yroof() / 2, -Xroof() / 2 + H, -Yroof() / 2)
    End Function

    Private Shared Function HipLineOverhangPosX() As Line2D
        Dim H = MainMenuGlobal.ASCE?.Building?.Overhangs?.PosX?.Width
        Return New Line2D(+Xroof() / 2 - H, -Yroof() / 2, +Xroof() / 2 - H, -Yroof() / 2)
    End Function


    ''' <summary>
    ''' The four overhang lines in one list, in the order -Y, +Y, -X, +X.
    ''' </summary>
    Private Shared Function LinesOverhang() As List(Of Line2D)
        Dim NegY = MainMenuGlobal.ASCE?.Building?.Overhangs?.NegY?.Width
        Dim PosY = MainMenuGlobal.ASCE?.Building?.Overhangs?.PosY?.Width
        Dim NegX = MainMenuGlobal.ASCE?.Building?.Overhangs?.NegX?.Width
        Dim PosX = MainMenuGlobal.ASCE?.Building?.Overhangs?.PosX?.Width

        Return New List(Of Line2D) From {
            New Line2D(-Xroof() / 2, -Yroof() / 2 + NegY, +Xroof() / 2, -Yroof() / 2 + NegY),
            New Line2D(-Xroof() / 2, +Yroof() / 2 - PosY, +Xroof() / 2, +Yroof() / 2 - PosY),
            New Line2D(-Xroof() / 2 + NegX, -Yroof() / 2, -Xroof() / 2 + NegX, -Yroof() / 2),
            New Line2D(+Xroof() / 2 - PosX, -Yroof() / 2, +Xroof() / 2 - PosX, -Yroof() / 2)
        }

    End Function

    ''' <summary>
    ''' Zone 1 on a hip roof. On each long side it is a trapezoid bounded by the -a hip offsets, the
    ''' eave inset line and the line a below the ridge; when there is room, a triangle is added at
    ''' each hip end between the +a offset, the -X inset line and the ridge. Returns an empty
    ''' collection when the offset hip line does not meet the line below the ridge.
    ''' </summary>
    Public Shared Function HippedZone1(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        Dim Zone = If(ZoneOverride Is Nothing, "1", ZoneOverride)
        CCFig = CCFigure

        With New ClsZoneGeometryCollection

            Dim TopHalfSpan As List(Of Point2D)
            TopHalfSpan = New List(Of Point2D)
            With TopHalfSpan
                ' Lower-left corner of the trapezoid, where the offset hip line crosses y =
                ' -Yroof/2 + a.
                .Add(HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineLowerEdgeY))
                ' t1 is the upper-left corner and t2 the same crossing reflected to +X.
                Dim t1 = HipLineDiagonalRidgeOffsetY?.FindIntersection(HipLineTopRidgeOffset)
                Dim t2 = HipLineDiagonalRidgeOffsetY?.FindIntersection(HipLineTopRidgeOffset)?.MirrorY
                If t1 Is Nothing OrElse t2 Is Nothing Then
                    HippedZone1 = New ClsZoneGeometryCollection
                    Return HippedZone1
                End If
                ' If t1 lies to the right of its reflection, the two offset lines cross before
                ' reaching the line below the ridge, so a single midpoint replaces them and the
                ' shape becomes a triangle; e.g. t1.X = 3 and t2.X = -3 give one point at x = 0.
                If t1?.X > t2?.X Then
                    .Add(New Point2D((t1.X + t2.X) * 0.5, t1.Y))
                Else
                    .Add(t1) : .Add(t2)
                End If
                .Add(HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineLowerEdgeY)?.MirrorY)
            End With
            ' Open outline on the -Y side, then its copy on the +Y side.
            .Add(Zone, TopHalfSpan, False)
            .Add(.First.MirrorAboutX(0))

            ' Hip-end triangle: its base lies on the -X inset line between the two crossings of
            ' the +a offset line, and its apex is where that offset line meets the ridge.
            Dim TopQuadrant As New List(Of Point2D)
            TopQuadrant.Add(HipLineDiagonalRidgeOffsetX.FindIntersection(HipLineLowerEdgeX))
            TopQuadrant.Add(HipLineDiagonalRidgeOffsetX.FindIntersection(HipLineTopRidge))
            TopQuadrant.Add(HipLineDiagonalRidgeOffsetX.FindIntersection(HipLineLowerEdgeX)?.MirrorX)
            ' Added only when the apex lies to the right of the base, meaning the offset line
            ' reaches the ridge inside the roof; otherwise the triangle would be inverted.
            If TopQuadrant(1).X > TopQuadrant(0).X Then
                .Add(Zone, TopQuadrant, False)
                .Add(.Last.MirrorAboutY)
            End If

            HippedZone1 = .Self
        End With
    End Function

#Region "Zone2e_2r_3"
    ''' <summary>
    ''' Zone 2r on a hip roof. On each long side it is the band between the hip and ridge lines and
    ''' their -a offsets; at each hip end it is the region between the hip lines and their +a
    ''' offsets. The outline depends on whether the plan angle is at least 45 degrees and, below
    ''' that, on whether the hip line reaches the eave inset line y = -Yroof/2 + a.
    ''' </summary>
    Public Shared Function HippedZone2r(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        Dim Zone As String = If(ZoneOverride Is Nothing, "2r", ZoneOverride)
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim TopHalfSpan As New List(Of Point2D)
            ' At 45 degrees or more the side outline runs along the hip line, the ridge and the
            ' mirrored hip line, then back along their offsets and closes at the first point.
            If HipPlanAngle.ToDegrees.IsGreaterThanOrEqual(45, 0.01) Then
                With TopHalfSpan
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidge))
                    .Add(HipLineTopRidge.StartPoint)
                    .Add(HipLineTopRidge.EndPoint)
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidge).MirrorY)
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidgeOffsetY).MirrorY)

                    ' Start is the reflected crossing and End the original one; if Start lies left
                    ' of End the offsets have crossed and one midpoint replaces them. Returns
                    ' empty when the offset line misses the ridge offset line.
                    Dim vTopRidgeYStart = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset)?.MirrorY
                    Dim vTopRidgeYEnd = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset)
                    If vTopRidgeYEnd Is Nothing Then
                        HippedZone2r = New ClsZoneGeometryCollection
                        Return HippedZone2r
                    End If

                    If vTopRidgeYStart.X < vTopRidgeYEnd.X Then
                        .Add(New Point2D((vTopRidgeYStart.X + vTopRidgeYEnd.X) * 0.5, vTopRidgeYStart.Y))
                    Else
                        .Add(vTopRidgeYStart)
                        .Add(vTopRidgeYEnd)
                    End If
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidgeOffsetY))
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidge))
                End With
            Else
                ' Below 45 degrees, when the hip line crosses y = -Yroof/2 + a, the band is traced
                ' the same way, but a crossed pair is replaced by a point at x = 0, which is where
                ' the midpoint of a reflected pair lies.
                If HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY) IsNot Nothing Then

                    With TopHalfSpan
                        .Add(HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY))
                        .Add(HipLineTopRidge.StartPoint)
                        .Add(HipLineTopRidge.EndPoint)
                        .Add(HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY)?.MirrorY)
                        .Add(HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineLowerEdgeY)?.MirrorY)
                        Dim vTopRidgeYStart = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset)?.MirrorY
                        Dim vTopRidgeYEnd = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset)
                        If vTopRidgeYStart.X > vTopRidgeYEnd.X Then
                            .Add(vTopRidgeYStart)
                            .Add(vTopRidgeYEnd)
                        Else
                            .Add(New Point2D(0, vTopRidgeYStart.Y))
                        End If
                        .Add(HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineLowerEdgeY))
                    End With

                Else
                    ' Otherwise the hip line meets the -X inset line first, so the outline also
                    ' passes through the inset corner (-Xroof/2 + a, -Yroof/2 + a) and its
                    ' reflection.
                    With TopHalfSpan
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidge))
                        .Add(HipLineTopRidge.StartPoint)
                        .Add(HipLineTopRidge.EndPoint)
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidge).MirrorY)
                        .Add(HipLineLowerEdgeY.FindIntersection(HipLineLowerEdgeX).MirrorY)
                        .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidgeOffsetY).MirrorY)

                        Dim vTopRidgeYStart = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset).MirrorY
                        Dim vTopRidgeYEnd = HipLineDiagonalRidgeOffsetY.FindIntersection(HipLineTopRidgeOffset)
                        If vTopRidgeYStart.X < vTopRidgeYEnd.X Then
                            .Add(New Point2D((vTopRidgeYStart.X + vTopRidgeYEnd.X) * 0.5, vTopRidgeYStart.Y))
                        Else
                            .Add(vTopRidgeYStart)
                            .Add(vTopRidgeYEnd)
                        End If
                        .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidgeOffsetY))
                        .Add(HipLineLowerEdgeY.FindIntersection(HipLineLowerEdgeX))
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidge))
                    End With
                End If
            End If

            ' The -Y side outline is added and then copied to +Y.
            .Add(Zone, TopHalfSpan, False)
            .Add(.Last.MirrorAboutX)

            Dim TopQuadrant As New List(Of Point2D)

            ' Below 45 degrees the end region is an outer pentagon or triangle followed by the
            ' inner triangle from the +a offset line, all in one point list.
            If HipPlanAngle.ToDegrees < 45 Then
                If HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY) IsNot Nothing Then
                    With TopQuadrant
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineLowerEdgeY))
                        .Add(HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY))
                        .Add(HipLineTopRidge.StartPoint)
                        .Add(HipLineDiagonalRidge.FindIntersection(HipLineLowerEdgeY)?.MirrorX)
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineLowerEdgeY)?.MirrorX)
                    End With
                Else
                    With TopQuadrant
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidge))
                        .Add(HipLineTopRidge.StartPoint)
                        .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidge).MirrorX)
                    End With
                End If

                ' The inner triangle uses the same construction as zone 1's hip-end triangle and
                ' is appended only when its apex lies right of its base, so an inverted triangle
                ' is never traced.
                Dim hole As New List(Of Point2D)
                hole.Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidgeOffsetX).MirrorX)
                hole.Add(HipLineTopRidge.FindIntersection(HipLineDiagonalRidgeOffsetX))
                hole.Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidgeOffsetX))

                If hole(1).X > hole(0).X Then
                    TopQuadrant.AddRange(hole)
                End If
            Else
                ' At 45 degrees or more, the outer shape and the inner triangle are listed
                ' together without the apex check.
                With TopQuadrant
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidge))
                    .Add(HipLineTopRidge.StartPoint)
                    .Add(HipLineLowerEdgeY.FindIntersection(HipLineDiagonalRidge).MirrorX)
                    .Add(HipLineLowerEdgeX.FindIntersection(HipLineLowerEdgeY).MirrorX)
                    .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidgeOffsetX).MirrorX)
                    .Add(HipLineTopRidge.FindIntersection(HipLineDiagonalRidgeOffsetX))
                    .Add(HipLineLowerEdgeX.FindIntersection(HipLineDiagonalRidgeOffsetX))
                    .Add(HipLineLowerEdgeX.FindIntersection(HipLineLowerEdgeY))
                End With
            End If

            ' The -X end outline is added and then copied to +X.
            .Add(Zone, TopQuadrant, False)
            .Add(.Last.MirrorAboutY(0))

            HippedZone2r = .Self
        End With
    End Function

    ''' <summary>
    ''' Zones 2e and 3 together; each override name is passed to the matching builder.
    ''' </summary>
    Public Shared Function HippedZone2e_3(CCFigure As CCFigureBase, Optional Zone2eOverride As String = Nothing, Optional Zone3Override As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .AddRange(HippedZone2e(CCFigure, Zone2eOverride))
            .AddRange(Hipped2EZone3(CCFigure, Zone3Override))
            HippedZone2e_3 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 2e on a hip roof, handled for the ends and for the eaves separately. It is a plain
    ''' strip a deep when the plan angle is on that side of 45 degrees. On the other side, the strip
    ''' narrows to the distance to the hip corner point, and the rest of the a-deep band is filled
    ''' by a quadrilateral and corner triangles whose slanted edges follow the hip direction. At 45
    ''' degrees, within 0.01, both checks pass and both directions use plain strips.
    ''' </summary>
    Public Shared Function HippedZone2e(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(ZoneOverride Is Nothing, "2e", ZoneOverride)
        With New ClsZoneGeometryCollection
            If HipPlanAngle.ToDegrees.IsGreaterThanOrEqual(45, 0.01) Then
                .Add(Zone, a, Yroof() - a * 2, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2 + a}, ReferencePointTypes.BottomRight)
                .Add(.Last.MirrorAboutY)
            Else
                ' Below 45 degrees the corner point is a times tan in from the -X edge, so the end
                ' strip is that narrow. Example: a = 10 and tan = 0.5 give SideXCapped = 5,
                ' RectangleDeltaX = 5 and RectangleDeltaY = 10.
                Dim SideXCapped = Xroof() / 2 - HipLowerLeftCornerPoint.X.Abs
                .Add(Zone, SideXCapped, Yroof() - a * 2, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2 + a}, ReferencePointTypes.BottomRight)
                .Add(.Last.MirrorAboutY)

                Dim RectangleDeltaX = a - SideXCapped
                Dim RectangleDeltaY = RectangleDeltaX / Tan(HipPlanAngle)

                ' In the example this quadrilateral lies between x = -Xroof/2 + 5 and -Xroof/2 +
                ' 10. It runs from (-Xroof/2 + 5, Yroof/2 - 10) down the slant to (-Xroof/2 + 10,
                ' Yroof/2 - 20), then to the reflected point near -Y, and back to the lower corner
                ' point.
                Dim MainShape As New List(Of Point2D)
                MainShape.Add(HipUpperLeftCornerPoint())
                MainShape.Add(HipUpperLeftCornerPoint() + New Point2D With {.X = RectangleDeltaX, .Y = -RectangleDeltaY})
                MainShape.Add(MainShape.Last.MirrorX)
                MainShape.Add(HipLowerLeftCornerPoint)

                .Add(Zone, MainShape, False)
                .Add(.Last.MirrorAboutY)
                ' Corner triangle between the upper corner point, the point RectangleDeltaX to its
                ' right and the slanted end of the quadrilateral.
                Dim SecondShape As New List(Of Point2D)
                SecondShape.Add(HipUpperLeftCornerPoint())
                SecondShape.AddRelative(RectangleDeltaX)
                SecondShape.Add(HipUpperLeftCornerPoint() + New Point2D With {.X = RectangleDeltaX, .Y = -RectangleDeltaY})
                .Add(Zone, SecondShape, False)
                .Add(.Last.MirrorAboutX)
                ' After the triangle and its X copy, Count - 2 is the original triangle; its Y
                ' copy and that copy's X copy fill the +X end.
                .Add(.Item(.Count - 2).MirrorAboutY)
                .Add(.Last.MirrorAboutX)

            End If

            If HipPlanAngle.ToDegrees.IsLessThanOrEqual(45, 0.01) Then
                .Add(Zone, Xroof() - 2 * a, a, New Point2D With {.X = Xroof() / 2 - a, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight)
                .Add(.Last.MirrorAboutX)
            Else
                ' Above 45 degrees the eave strips shrink to the corner point's distance from the
                ' eave, a/tan; e.g. a = 10 and tan = 2 give SideYCapped = 5, RectangleDeltaY = 5
                ' and RectangleDeltaX = 10.
                Dim SideYCapped = Yroof() / 2 - HipLowerLeftCornerPoint.Y.Abs
                .Add(Zone, Xroof() - 2 * a, SideYCapped, New Point2D With {.X = Xroof() / 2 - a, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight)
                .Add(.Last.MirrorAboutX)
                Dim RectangleDeltaY = a - SideYCapped
                Dim RectangleDeltaX = RectangleDeltaY * Tan(HipPlanAngle)

                Dim MainShape As New List(Of Point2D)
                MainShape.Add(HipLowerLeftCornerPoint())
                MainShape.Add(HipLowerLeftCornerPoint() + New Point2D With {.X = RectangleDeltaX, .Y = RectangleDeltaY})
                MainShape.Add(MainShape.Last.MirrorY)
                MainShape.Add(HipLowerRightCornerPoint)

                .Add(Zone, MainShape, False)
                .Add(.Last.MirrorAboutX)

                Dim SecondShape As New List(Of Point2D)

                SecondShape.Add(HipLowerLeftCornerPoint())
                SecondShape.AddRelative(0, RectangleDeltaY)
                SecondShape.Add(HipLowerLeftCornerPoint() + New Point2D With {.X = RectangleDeltaX, .Y = RectangleDeltaY})
                .Add(Zone, SecondShape, False)
                .Add(.Last.MirrorAboutX)
                ' As on the end side, Count - 2 selects the original triangle before the last two
                ' copies.
                .Add(.Item(.Count - 2).MirrorAboutY)
                .Add(.Last.MirrorAboutX)

            End If


            HippedZone2e = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 3 as two shapes, A1 and A2, that split the a by a square at the -X,-Y corner along the
    ''' line from the roof corner through the hip corner point; each shape is then copied to all
    ''' four corners. At 45 degrees the split is the square's diagonal.
    ''' </summary>
    Public Shared Function Hipped2EZone3(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zone = If(ZoneOverride Is Nothing, "3", ZoneOverride)

        With New ClsZoneGeometryCollection
            Dim A1 As New List(Of Point2D)
            Dim A2 As New List(Of Point2D)

            If HipPlanAngle.ToDegrees.IsEqual(45, 0.01) Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a) : A1.AddRelative(a)
                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.AddRelative(a, a)
                A2.AddRelative(0, -a)
            ElseIf HipPlanAngle.ToDegrees > 45 Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a)
                A1.AddRelative(a)
                A1.Add(HipLowerLeftCornerPoint)
                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.Add(HipLowerLeftCornerPoint)
                A2.Add(New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2})
            ElseIf HipPlanAngle.ToDegrees < 45 Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a)
                A1.Add(HipLowerLeftCornerPoint)

                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.Add(HipLowerLeftCornerPoint)
                A2.Add(New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2 + a})
                A2.AddRelative(0, -a)

            End If

            ' Copy order: the last shape mirrored about Y, that copy mirrored about X, then Count
            ' - 3 (the shape just added) mirrored about X, which gives all four corners.
            .Add(Zone, A1, False)
            If .Count > 0 Then
                .Add(.Last.MirrorAboutY)
                .Add(.Last.MirrorAboutX)
                .Add(.Item(.Count - 3).MirrorAboutX)
            End If

            .Add(Zone, A2, False)
            If .Count > 0 Then
                .Add(.Last.MirrorAboutY)
                .Add(.Last.MirrorAboutX)
                .Add(.Item(.Count - 3).MirrorAboutX)
            End If


            Hipped2EZone3 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zones 2e, 3 and 2r together; the 2r part receives the Zone3Override value as its label
    ''' override.
    ''' </summary>
    Public Shared Function HippedZone2e_2r_3(CCFigure As CCFigureBase, Optional Zone2eOverride As String = Nothing, Optional Zone3Override As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .AddRange(HippedZone2e(CCFigure, Zone2eOverride))
            .AddRange(HippedZone3(CCFigure, Zone3Override))
            .AddRange(HippedZone2r(CCFigure, Zone3Override))
            HippedZone2e_2r_3 = .Self
        End With
    End Function

    ''' <summary>
    ''' Same split of each corner square as Hipped2EZone3, without the Count checks before copying.
    ''' </summary>
    Public Shared Function HippedZone3(CCFigure As CCFigureBase, Optional ZoneOverride As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(ZoneOverride Is Nothing, "3", ZoneOverride)

        With New ClsZoneGeometryCollection
            Dim A1 As New List(Of Point2D)
            Dim A2 As New List(Of Point2D)

            If HipPlanAngle.ToDegrees.IsEqual(45, 0.01) Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a) : A1.AddRelative(a)

                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.AddRelative(a, a)
                A2.AddRelative(0, -a)

            ElseIf HipPlanAngle.ToDegrees > 45 Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a)
                A1.AddRelative(a)
                A1.Add(HipLowerLeftCornerPoint)

                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.Add(HipLowerLeftCornerPoint)
                A2.Add(New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2})

            ElseIf HipPlanAngle.ToDegrees < 45 Then
                A1.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A1.AddRelative(0, a)
                A1.Add(HipLowerLeftCornerPoint)

                A2.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
                A2.Add(HipLowerLeftCornerPoint)
                A2.Add(New Point2D With {.X = -Xroof() / 2 + a, .Y = -Yroof() / 2 + a})
                A2.AddRelative(0, -a)

            End If
            .Add(Zone, A1, False)
            .Add(.Last.MirrorAboutY)
            .Add(.Last.MirrorAboutX)
            .Add(.Item(.Count - 3).MirrorAboutX)

            .Add(Zone, A2, False)
            .Add(.Last.MirrorAboutY)
            .Add(.Last.MirrorAboutX)
            .Add(.Item(.Count - 3).MirrorAboutX)

            HippedZone3 = .Self
        End With
    End Function

#End Region
#End Region

#End Region

#Region "Stepped"

    ''' <summary>
    ''' Stepped roof zone 1 covers the first high roof, the low roof and, when Nhi is "2", a second
    ''' high roof. The private helpers do not set CCFig, so it is assigned here before they run.
    ''' </summary>
    Public Shared Function SteppedZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(SteppedHiZone1(RoofCenter1, W1))
                .AddRange(SteppedLow_Zone1)
                If Nhi = "2" Then
                    .AddRange(SteppedHiZone1(RoofCenter3, W3))
                End If
            End With
            SteppedZone1 = .Self
        End With
    End Function

    ''' <summary>
    ''' The inset rectangle Xroof - 2a by W - 2a has positive size only when both tests pass; e.g.
    ''' Xroof = 100, W = 30 and a = 10 give 80 by 10, while W = 20 gives nothing.
    ''' </summary>
    Private Shared Function IsSteppedHiZone1(W As Double) As Boolean
        IsSteppedHiZone1 = 2 * a < Xroof() AndAlso 2 * a < W
    End Function

    ''' <summary>
    ''' With Nhi "1" the low-roof height W2 - a - b must be positive; otherwise the test is 2a &lt;
    ''' W2.
    ''' </summary>
    Private Shared Function IsSteppedLowZone1() As Boolean
        If Nhi = "1" Then
            IsSteppedLowZone1 = 2 * a < Xroof() AndAlso a + b() < W2()
        Else
            IsSteppedLowZone1 = 2 * a < Xroof() AndAlso 2 * a < W2()
        End If

    End Function

    ''' <summary>
    ''' The rectangle is centred on the given sub-roof centre; the parameter RoofCenter hides the
    ''' inherited one inside this function.
    ''' </summary>
    Private Shared Function SteppedHiZone1(RoofCenter As Point2D, W As Double) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                If IsSteppedHiZone1(W) Then
                    .Add("1", Xroof() - 2 * a, W - 2 * a, RoofCenter, ReferencePointTypes.Center)
                End If
            End With
            SteppedHiZone1 = .Self
        End With
    End Function

    ''' <summary>
    ''' With Nhi "1" the height is W2 - a - b and the centre moves (b - a)/2 toward +Y, so the -Y
    ''' inset is b and the +Y inset is a; e.g. W2 = 40, a = 5 and b = 10 give y = -10..15 around
    ''' RoofCenter2. With Nhi "2" the rectangle is inset by SteppedLowZone2SideX at the ends and by
    ''' SteppedLowZone2LBotY on both long sides.
    ''' </summary>
    Private Shared Function SteppedLow_Zone1() As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                If Nhi = "1" Then
                    If IsSteppedLowZone1() Then
                        .Add("1", Xroof() - 2 * a, W2() - a - b, RoofCenter2.AddRelative(0, (b - a) / 2), ReferencePointTypes.Center)
                    End If
                Else
                    If IsSteppedLowZone1() Then
                        .Add("1", Xroof() - 2 * SteppedLowZone2SideX, W2() - 2 * SteppedLowZone2LBotY(),
                              RoofCenter2, ReferencePointTypes.Center)
                    End If
                End If
            End With
            SteppedLow_Zone1 = .Self
        End With
    End Function
    ''' <summary>
    ''' Zone 1L is a strip BotY deep along the -Y side of the low roof, inset SteppedLowZone2SideX
    ''' at the ends; with Nhi "2" it is copied to the +Y side about RoofCenter2.Y. In the example
    ''' above BotY = min(35, 10) = 10, so the strip covers y = -20..-10.
    ''' </summary>
    Public Shared Function SteppedLow_Zone1L(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                If 2 * a < Xroof() AndAlso a + b() < W2() Then
                    .Add("1L", Xroof() - 2 * SteppedLowZone2SideX, SteppedLowZone2BotY(),
                              RoofCenter2.AddRelative(0, -W2() / 2 + SteppedLowZone2BotY() / 2), ReferencePointTypes.Center)
                    If Nhi = "2" Then
                        .MirrorAboutX(1, RoofCenter2.Y)
                    End If
                End If

            End With
            SteppedLow_Zone1L = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 2L is a BotX by LBotY block at the -X,-Y corner of the low roof, copied to +X about
    ''' RoofCenter.X; with Nhi "2" it is also copied about RoofCenter2's axes.
    ''' </summary>
    Public Shared Function SteppedLow_Zone2L(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .Add("2L", SteppedLowZone2BotX, SteppedLowZone2LBotY,
                     RoofCenter2.AddRelative(-Xroof() / 2 + SteppedLowZone2BotX() / 2, -W2() / 2 + SteppedLowZone2LBotY() / 2),
                     ReferencePointTypes.Center)
                .MirrorAboutY(0, RoofCenter.X)
                If Nhi = "2" Then
                    .MirrorAboutX(1, RoofCenter2.Y)
                    .MirrorAboutY(1, RoofCenter2.X)
                End If
            End With
            SteppedLow_Zone2L = .Self
        End With
    End Function

    ''' <summary>
    ''' Depth of the low roof's -Y band: with Nhi "1" it leaves at least a for the +Y side, and with
    ''' "2" it is at most half the roof so the two bands do not overlap.
    ''' </summary>
    Private Shared Function SteppedLowZone2LBotY() As Double
        If Nhi = "1" Then
            SteppedLowZone2LBotY = Min(W2() - a, b())
        Else
            SteppedLowZone2LBotY = Min(W2() / 2, b())
        End If
    End Function

    ''' <summary>
    ''' Stepped roof zone 2, assembled the same way as SteppedZone1.
    ''' </summary>
    Public Shared Function SteppedZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(SteppedHiZone2(RoofCenter1, W1))
                .AddRange(SteppedLow_Zone2)
                If Nhi = "2" Then
                    .AddRange(SteppedHiZone2(RoofCenter3, W3))
                End If
            End With
            SteppedZone2 = .Self
        End With
    End Function

    ''' <summary>
    ''' High-roof zone 2: strips min(W/2, a) deep along both long sides, inset a at the ends, then
    ''' a-wide strips on both ends between them. The parameter RoofCenter hides the inherited one,
    ''' so both mirrors use this sub-roof's own centre.
    ''' </summary>
    Private Shared Function SteppedHiZone2(RoofCenter As Point2D, W As Double) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                If 2 * a < Xroof() Then
                    .Add("2", Xroof() - 2 * a, Min(W / 2, a), RoofCenter.AddRelative(0, -W / 2 + SteppedHiZone2TopY(W) / 2), ReferencePointTypes.Center)
                    ' The +Y strip is a copy of the first strip's outer curve, reflected across
                    ' the sub-roof's centre line and added as a closed shape.
                    Dim theResult = .Item(0).OuterCurve.Clone.MirrorX(False, RoofCenter.Y)
                    .Add("2", theResult, True)
                End If
                ' End strips are added only when the long-side strips leave height between them.
                If 2 * a < W Then
                    .Add("2", a, W - 2 * a, RoofCenter.AddRelative(Xroof() / 2 - SteppedHiZone2SideX() / 2, 0), ReferencePointTypes.Center)
                    .MirrorAboutY(0, RoofCenter.X)
                End If

            End With
            SteppedHiZone2 = .Self
        End With
    End Function

    ''' <summary>
    ''' Capped at half the roof length so the two end strips meet at most at the centre.
    ''' </summary>
    Private Shared Function SteppedHiZone2SideX() As Double
        Return Min(Xroof() / 2, a)
    End Function

    Private Shared Function SteppedHiZone2TopY(W As Double) As Double
        Return Min(W / 2, a)
    End Function

    ''' <summary>
    ''' Low-roof zone 2. With Nhi "1" it is a +Y strip TopY deep, inset SideX at the ends, plus end
    ''' strips between the -Y band (BotY deep) and that strip, copied to the other end. Example: W2
    ''' = 40, a = 5 and b = 10 give TopY = 5 and BotY = 10, so the end strips are 25 high, centred
    ''' 2.5 above RoofCenter2.Y, covering y = -10..15. With Nhi "2" it is an end block
    ''' SteppedLowZone2SideY high and its copy.
    ''' </summary>
    Private Shared Function SteppedLow_Zone2() As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                If Nhi = "1" Then
                    If 2 * a < Xroof() AndAlso a + b() < W2() Then
                        .Add("2", Xroof() - 2 * SteppedLowZone2SideX, SteppedLowZone2TopY,
                          RoofCenter2.AddRelative(0, W2() / 2 - SteppedLowZone2TopY() / 2), ReferencePointTypes.Center)
                    End If
                    If a + b() < W2() Then
                        .Add("2", SteppedLowZone2SideX, W2() - SteppedLowZone2TopY() - SteppedLowZone2BotY, RoofCenter2.AddRelative(Xroof() / 2 - SteppedLowZone2SideX() / 2, (SteppedLowZone2BotY() - SteppedLowZone2TopY()) / 2),
                              ReferencePointTypes.Center)
                        .MirrorAboutY(1, RoofCenter.X)
                    End If

                Else  'Nhi =2
                    If 2 * a < Xroof() AndAlso 2 * a < W2() Then
                        .Add("2", SteppedLowZone2BotX, SteppedLowZone2SideY,
                            RoofCenter2.AddRelative(Xroof() / 2 - SteppedLowZone2SideX() / 2, 0),
                              ReferencePointTypes.Center)
                        .MirrorAboutY(1, RoofCenter.X)
                    End If
                End If
            End With
            SteppedLow_Zone2 = .Self
        End With
    End Function

    Private Shared Function SteppedLowZone2SideX() As Double
        Return Min(Xroof() / 2, a)
    End Function

    ''' <summary>
    ''' Height left between the long-side bands: W2 - a - b for Nhi "1" and W2 - 2b for "2", never
    ''' below zero.
    ''' </summary>
    Private Shared Function SteppedLowZone2SideY() As Double
        If Nhi = "1" Then
            SteppedLowZone2SideY = Max(W2() - a - b, 0)
        Else
            SteppedLowZone2SideY = Max(W2() - 2 * b, 0)
        End If
    End Function

    ''' <summary>
    ''' Depth of the +Y band, capped so b remains for the -Y band; e.g. W2 = 12, b = 10 and a = 5
    ''' give 2.
    ''' </summary>
    Private Shared Function SteppedLowZone2TopY() As Double
        Return Min(W2() - b, a)
    End Function

    Private Shared Function SteppedLowZone2BotY() As Double
        Return Min(W2() - a, b())
    End Function

    Private Shared Function SteppedLowZone2BotX() As Double
        Return Min(Xroof() / 2, a)
    End Function

    ''' <summary>
    ''' Stepped roof zone 3, assembled the same way as SteppedZone1.
    ''' </summary>
    Public Shared Function SteppedZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(SteppedHiZone3(RoofCenter1, W1))
                .AddRange(SteppedLowZone3)
                If Nhi = "2" Then
                    .AddRange(SteppedHiZone3(RoofCenter3, W3))
                End If
            End With
            SteppedZone3 = .Self
        End With
    End Function
    ''' <summary>
    ''' Corner blocks SideX by min(W/2, a) at each corner of a high roof. The first is placed at the
    ''' +X,-Y corner, and the two mirrors about this sub-roof's own centre make four.
    ''' </summary>
    Private Shared Function SteppedHiZone3(RoofCenter As Point2D, W As Double) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            .Add("3", SteppedHiZone2SideX, SteppedHiZone2TopY(W), RoofCenter.AddRelative(Xroof() / 2 - SteppedHiZone2SideX() / 2, -W / 2 + SteppedHiZone2TopY(W) / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            .MirrorAboutY(0, RoofCenter.X)
            SteppedHiZone3 = .Self
        End With

    End Function

    ''' <summary>
    ''' Low-roof corners exist only for Nhi "1": blocks at the two +Y corners, matching the +Y band
    ''' depth TopY.
    ''' </summary>
    Private Shared Function SteppedLowZone3() As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                If Nhi = "1" Then
                    .Add("3", SteppedLowZone2SideX, SteppedLowZone2TopY, RoofCenter2.AddRelative(Xroof() / 2 - SteppedLowZone2SideX() / 2, W2() / 2 - SteppedLowZone2TopY() / 2), ReferencePointTypes.Center)
                    .MirrorAboutY(0, RoofCenter.X)
                End If
            End With
            SteppedLowZone3 = .Self
        End With
    End Function

    ''' <summary>
    ''' Wall zone 4 for stepped roofs. Each high roof gets both long walls, raised to Hs1() + Hs2();
    ''' the low roof never gets its -Y wall, gets its +Y wall only for Nhi "1", and is raised to
    ''' Hs2().
    ''' </summary>
    Private Shared Function SteppedWallsZone4() As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(SteppedWallZone4(RoofCenter1, W1, True, True, Hs1() + Hs2()))
                .AddRange(SteppedWallZone4(RoofCenter2, W2, False, Nhi = "1", Hs2()))
                If Nhi = "2" Then
                    .AddRange(SteppedWallZone4(RoofCenter3, W3, True, True, Hs1() + Hs2()))
                End If
            End With
            SteppedWallsZone4 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 4 lines of one sub-roof: long-wall segments inset a from each end and one end-wall
    ''' segment inset a from each long side, copied to the other end. HalfWidth here holds the full
    ''' L.
    ''' </summary>
    Private Shared Function SteppedWallZone4(CenterRoof As Point2D, Wy As Double,
                                             Optional IncludeNegYWall As Boolean = True,
                                             Optional IncludePosYWall As Boolean = True,
                                             Optional OverrideH As Object = Nothing) _
                                           As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            Dim HalfWidth = Building.L.Feet
            With .Self
                Dim TheShape As New List(Of Point2D)
                ' Starts a in from the -X end on the sub-roof's -Y side and runs HalfWidth - 2a,
                ' the full length less both insets.
                TheShape.Add(CenterRoof.AddRelative(-HalfWidth / 2 + a, -Wy / 2))
                TheShape.AddRelative(HalfWidth - 2 * a)
                If IncludeNegYWall Then .Add("4", TheShape, False)
                ' The +Y wall is the -Y segment reflected across this sub-roof's centre line.
                If IncludePosYWall Then .Add("4", TheShape.MirrorX(False, CenterRoof.Y), False)

                Dim RightSideYShape As New List(Of Point2D)
                ' End-wall piece at x = CenterRoof.X - L/2, inset a from both long sides.
                RightSideYShape.Add(CenterRoof.AddRelative(-HalfWidth / 2, -Wy / 2 + a))
                RightSideYShape.AddRelative(0, Wy - 2 * a)
                .Add("4", RightSideYShape, False)

                ' The end copy is taken about the inherited RoofCenter.X rather than CenterRoof.X.
                .MirrorAboutY(1, RoofCenter.X)

            End With
            SteppedWallZone4 = .Self
            ' OverrideH is an Object so Nothing can mean no override; otherwise the collection's Z
            ' is overridden with it after conversion to Double.
            If OverrideH IsNot Nothing Then
                SteppedWallZone4.OverrideZ(Convert.ToDouble(OverrideH))
            End If
        End With
    End Function

    Private Shared Function SteppedWallsZone5() As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(SteppedWallZone5(RoofCenter1, W1, True, True, Hs1() + Hs2()))
                .AddRange(SteppedWallZone5(RoofCenter2, W2, False, Nhi = "1", Hs2()))
                If Nhi = "2" Then
                    .AddRange(SteppedWallZone5(RoofCenter3, W3, True, True, Hs1() + Hs2()))
                End If
            End With
            SteppedWallsZone5 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 5 lines of one sub-roof: at each corner, one piece a long along the long wall and one a
    ''' long up the end wall. The long-wall pieces follow the Include flags, while the end-wall
    ''' pieces are always added at both long sides.
    ''' </summary>
    Private Shared Function SteppedWallZone5(CenterRoof As Point2D, Wy As Double,
                                             Optional IncludeNegYWall As Boolean = True,
                                             Optional IncludePosYWall As Boolean = True,
                                             Optional OverrideH As Object = Nothing) _
      As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            Dim HalfWidth = Building.L.Feet
            With .Self
                Dim TheShape As New List(Of Point2D)
                TheShape.Add(CenterRoof.AddRelative(-HalfWidth / 2, -Wy / 2))
                TheShape.AddRelative(a)
                If IncludeNegYWall Then .Add("5", TheShape, False)
                If IncludePosYWall Then .Add("5", TheShape.MirrorX(False, CenterRoof.Y), False)

                Dim RightSideYShape As New List(Of Point2D)
                RightSideYShape.Add(CenterRoof.AddRelative(-HalfWidth / 2, -Wy / 2))
                RightSideYShape.AddRelative(0, a)
                .Add("5", RightSideYShape, False)
                ' The +Y end-wall piece is the -Y one reflected across this sub-roof's centre
                ' line; the final mirror copies all pieces to the +X end.
                .Add("5", RightSideYShape.MirrorX(False, CenterRoof.Y), False)
                .MirrorAboutY(0, RoofCenter.X)
            End With
            SteppedWallZone5 = .Self
            If OverrideH IsNot Nothing Then
                SteppedWallZone5.OverrideZ(Convert.ToDouble(OverrideH))
            End If
        End With
    End Function

#End Region

#Region "SawTooth"
    ''' <summary>
    ''' Sawtooth zone 1 is delegated to the private Zone1, which sets CCFig.
    ''' </summary>
    Public Shared Function SawToothZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection

        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(Zone1(CCFigure))
                SawToothZone1 = .Self
            End With
        End With

    End Function

    ''' <summary>
    ''' Rectangle inset a on all sides, centred on RoofCenter, followed by a mirror copy of it.
    ''' </summary>
    Private Shared Function Zone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .Add("1", Xroof() - a * 2, Yroof() - a * 2, RoofCenter, ReferencePointTypes.Center)
                .Add(.First.MirrorAboutX(0))
                Zone1 = .Self
            End With
        End With

    End Function

    Public Shared Function SawToothZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(Zone2(CCFigure))
                SawToothZone2 = .Self
            End With
        End With
    End Function

    ''' <summary>
    ''' Sawtooth zone 2 has three parts: end strips a wide from a above the -Y edge to a below the
    ''' +Y edge, a -Y strip between the 2a-wide zone 3A blocks, and a +Y strip between the a-wide
    ''' zone 3BCD squares. Example: Xroof = 100, Yroof = 60 and a = 5 give ends at x = 45..50, y =
    ''' -25..25, the -Y strip at x = -40..40, y = -30..-25, and the +Y strip at x = -45..45, y =
    ''' 25..30. Positions are absolute, centred on the origin.
    ''' </summary>
    Private Shared Function Zone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .Add("2", a, Yroof() - a * 2, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2 + a}, ReferencePointTypes.BottomRight)
                .Add(.First.MirrorAboutY)
                .Add("2", Xroof() - a * 4, a, New Point2D With {.X = Xroof() / 2 - a * 2, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight)
                .Add("2", Xroof() - a * 2, a, New Point2D With {.X = Xroof() / 2 - a, .Y = Yroof() / 2}, ReferencePointTypes.TopRight)
                Zone2 = .Self
            End With
        End With
    End Function

    Public Shared Function SawToothZone3a(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(Zone3A(CCFigure))
                SawToothZone3a = .Self
            End With
        End With
    End Function

    ''' <summary>
    ''' 2a by a blocks at the two -Y corners.
    ''' </summary>
    Private Shared Function Zone3A(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        With New ClsZoneGeometryCollection
            With .Self
                .Add("3A", a * 2, a, New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2}, ReferencePointTypes.BottomRight)
                .Add(.First.MirrorAboutY)
                Zone3A = .Self
            End With
        End With
    End Function

    Public Shared Function SawToothZone3BCD(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(Zone3BCD(CCFigure))
                SawToothZone3BCD = .Self
            End With
        End With
    End Function

    ''' <summary>
    ''' a by a squares at the two +Y corners.
    ''' </summary>
    Private Shared Function Zone3BCD(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        With New ClsZoneGeometryCollection()
            With .Self
                .Add("3BCD", a, a, New Point2D With {.X = Xroof() / 2, .Y = Yroof() / 2}, ReferencePointTypes.TopRight)
                .Add(.Last.MirrorAboutY)
                Zone3BCD = .Self
            End With
        End With
    End Function
#End Region

#Region "Multi"
    Public Shared Function MultiGableZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(MultiZone1(CCFigure))
                MultiGableZone1 = .Self
            End With
        End With
    End Function

    ''' <summary>
    ''' Two rectangles, inset a from the ends and the outer edges, that meet on RoofCenter.Y with no
    ''' band between them; e.g. Yroof = 60 and a = 5 give y = -25..0 and 0..25.
    ''' </summary>
    Private Shared Function MultiZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .Add("1", Xroof() - 2 * a, (Yroof() / 2 - a), RoofCenter.AddRelative(0, -(Yroof() / 2 - a) / 2), ReferencePointTypes.Center)
                .Add("1", Xroof() - 2 * a, (Yroof() / 2 - a), RoofCenter.AddRelative(0, +(Yroof() / 2 - a) / 2), ReferencePointTypes.Center)

                MultiZone1 = .Self
            End With
        End With
    End Function

    Public Shared Function MultiGableZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(MultiZone2(CCFigure))
                MultiGableZone2 = .Self
            End With
        End With

    End Function

    ''' <summary>
    ''' Multi-gable zone 2: strips a deep along both long edges, inset a at the ends, and end strips
    ''' a wide on each side of RoofCenter.Y between them, copied to the -X end.
    ''' </summary>
    Private Shared Function MultiZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            With .Self
                .Add("2", Xroof() - 2 * a, a, RoofCenter.AddRelative(Xroof() / 2 - a, Yroof() / 2), ReferencePointTypes.TopRight)

                .Add(.First.MirrorAboutX)
                .Add("2", a, Yroof() / 2 - a, RoofCenter.AddRelative(Xroof() / 2 - a / 2, -(Yroof() / 2 - a) / 2), ReferencePointTypes.Center)
                .Add("2", a, Yroof() / 2 - a, RoofCenter.AddRelative(Xroof() / 2 - a / 2, +(Yroof() / 2 - a) / 2), ReferencePointTypes.Center)
                .MirrorAboutY(2, RoofCenter.X)

                MultiZone2 = .Self
            End With
        End With

    End Function

    Public Shared Function MultiGableZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            With .Self
                .AddRange(MultiZone3(CCFigure))
                MultiGableZone3 = .Self
            End With
        End With
    End Function

    ''' <summary>
    ''' a by a corner squares placed by a chain of mirrors: +X,-Y first, then -X,-Y, then -X,+Y,
    ''' then +X,+Y.
    ''' </summary>
    Private Shared Function MultiZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        With New ClsZoneGeometryCollection
            With .Self
                .Add("3", a, a, RoofCenter.AddRelative(Xroof() / 2, -Yroof() / 2), ReferencePointTypes.BottomRight)
                .Add(.Last.MirrorAboutY)
                .Add(.Last.MirrorAboutX)
                .Add(.Last.MirrorAboutY)
                MultiZone3 = .Self
            End With
        End With

    End Function
#End Region

#Region "High Rise"
    ''' <summary>
    ''' High-rise zone 1, inset a on all sides.
    ''' </summary>
    Public Shared Function HighRiseZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("1", Xroof() - a * 2, Yroof() - a * 2, RoofCenter, ReferencePointTypes.Center)
            HighRiseZone1 = .Self
        End With
    End Function

    Public Shared Function HighRiseZone2Geometries(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            .AddRange(HighRiseZone2(CCFigure))
            HighRiseZone2Geometries = .Self
        End With
    End Function

    ''' <summary>
    ''' End strips a wide that leave 2a at each end for the zone 3 L shapes, and long-side strips a
    ''' deep between those L shapes, each copied to the opposite side. Example: Xroof = 100, Yroof =
    ''' 60 and a = 5 give end strips over y = -20..20 and long-side strips over x = -40..40.
    ''' </summary>
    Private Shared Function HighRiseZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            .Add("2", a, Yroof() - 4 * a, RoofCenter.AddRelative(Xroof() / 2, -Yroof() / 2 + 2 * a), ReferencePointTypes.BottomRight)
            .Add(.First.MirrorAboutY)
            .Add("2", Xroof() - a * 4, a, RoofCenter.AddRelative(Xroof() / 2 - a * 2, -Yroof() / 2), ReferencePointTypes.BottomRight)
            .Add(.Last.MirrorAboutX)
            HighRiseZone2 = .Self
        End With
    End Function

    Public Shared Function HighRiseZone3Geometries(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        With New ClsZoneGeometryCollection
            .AddRange(HighRiseZone3(CCFigure))
            HighRiseZone3Geometries = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 3 L shapes with legs 2a and thickness a at each corner. From (Xroof/2, -Yroof/2) the
    ''' outline goes up 2a, left a, down a, left a and down a back to the edge; the -X corner is the
    ''' same walk toward +X. Both are added open and copied to +Y, then added again as closed
    ''' shapes.
    ''' </summary>
    Private Shared Function HighRiseZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            Dim RightCorner As New List(Of Point2D)
            Dim LeftCorner As New List(Of Point2D)

            RightCorner.Add(New Point2D With {.X = Xroof() / 2, .Y = -Yroof() / 2})
            RightCorner.AddRelative(0, a * 2)
            RightCorner.AddRelative(-a)
            RightCorner.AddRelative(0, -a)
            RightCorner.AddRelative(-a)
            RightCorner.AddRelative(0, -a)

            LeftCorner.Add(New Point2D With {.X = -Xroof() / 2, .Y = -Yroof() / 2})
            LeftCorner.AddRelative(0, a * 2)
            LeftCorner.AddRelative(a)
            LeftCorner.AddRelative(0, -a)
            LeftCorner.AddRelative(a)
            LeftCorner.AddRelative(0, -a)

            .Add("3", LeftCorner, False)
            .Add(.Last.MirrorAboutX)
            .Add("3", RightCorner, False)
            .Add(.Last.MirrorAboutX)
            .Add("3", RightCorner, True)
            .Add("3", LeftCorner, True)
            HighRiseZone3 = .Self
        End With
    End Function
#End Region

#Region "Part 4"
    ''' <summary>
    ''' Mansard zone 1 is one band per side between y = ±F_W/2 and ±(F_W/2 + MansardWidth), inset a.
    ''' Example: F_W = 40, MansardWidth = 20 and a = 5 give y = -35..-25 and its copy 25..35.
    ''' </summary>
    Public Shared Function Part4MansardZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        With New ClsZoneGeometryCollection
            .Add("1", Xroof() - 2 * a, MansardWidth() - 2 * a, RoofCenter.AddRelative(0, -F_W() / 2 - MansardWidth() / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            Part4MansardZone1 = .Self
        End With
    End Function

    ''' <summary>
    ''' Zone 1' covers the part between y = -F_W/2 and +F_W/2, inset a; with the example values it
    ''' spans y = -15..15.
    ''' </summary>
    Public Shared Function Part4MansardZone1Prime(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zone = If(OverrideZone Is Nothing, "1'", OverrideZone)
        With New ClsZoneGeometryCollection
            .Add(Zone, Xroof() - 2 * a, F_W() - 2 * a, RoofCenter, ReferencePointTypes.Center)
            Part4MansardZone1Prime = .Self
        End With
    End Function

    ''' <summary>
    ''' Outer-edge strips a deep at y = -F_W/2 - MansardWidth and its copy; in the example y =
    ''' -40..-35.
    ''' </summary>
    Public Shared Function Part4MansardZone2e(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(OverrideZone Is Nothing, "2e", OverrideZone)
        With New ClsZoneGeometryCollection
            .Add(Zone, Xroof() - 2 * a, a, RoofCenter.AddRelative(0, -F_W() / 2 - MansardWidth() + a / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            Part4MansardZone2e = .Self
        End With
    End Function

    ''' <summary>
    ''' End strips a wide for the middle part and for each outer band, each added only when its band
    ''' is more than 2a wide so the strip height stays positive.
    ''' </summary>
    Public Shared Function Part4MansardZone2n(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zone = If(OverrideZone Is Nothing, "2n", OverrideZone)
        With New ClsZoneGeometryCollection
            If F_W() > 2 * a Then .Add(Zone, a, F_W() - 2 * a, RoofCenter.AddRelative(-Xroof() / 2 + a / 2, 0), ReferencePointTypes.Center)
            If MansardWidth() > 2 * a Then .Add(Zone, a, MansardWidth() - 2 * a, RoofCenter.AddRelative(-Xroof() / 2 + a / 2, -F_W() / 2 - MansardWidth() / 2), ReferencePointTypes.Center)
            .MirrorAboutX(1, RoofCenter.Y)
            .MirrorAboutY(0, RoofCenter.X)
            Part4MansardZone2n = .Self
        End With
    End Function

    ''' <summary>
    ''' Strips a deep on both sides of the line y = -F_W/2 and their copies; in the example y =
    ''' -25..-20 and -20..-15.
    ''' </summary>
    Public Shared Function Part4MansardZone2r(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(OverrideZone Is Nothing, "2r", OverrideZone)
        With New ClsZoneGeometryCollection
            .Add(Zone, Xroof() - 2 * a, a, RoofCenter.AddRelative(0, -F_W() / 2 + a / 2), ReferencePointTypes.Center)
            .Add(Zone, Xroof() - 2 * a, a, RoofCenter.AddRelative(0, -F_W() / 2 - a / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            Part4MansardZone2r = .Self
        End With
    End Function

    ''' <summary>
    ''' a by a squares at the four outer corners.
    ''' </summary>
    Public Shared Function Part4MansardZone3e(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(OverrideZone Is Nothing, "3e", OverrideZone)
        With New ClsZoneGeometryCollection
            .Add(Zone, a, a, RoofCenter.AddRelative(-Xroof() / 2 + a / 2, -F_W() / 2 - MansardWidth() + a / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            .MirrorAboutY(0, RoofCenter.X)
            Part4MansardZone3e = .Self
        End With
    End Function

    ''' <summary>
    ''' a by a squares on both sides of y = ±F_W/2, at both ends.
    ''' </summary>
    Public Shared Function Part4MansardZone3r(CCFigure As CCFigureBase, Optional OverrideZone As String = Nothing) As ClsZoneGeometryCollection
        CCFig = CCFigure

        Dim Zone = If(OverrideZone Is Nothing, "3r", OverrideZone)
        With New ClsZoneGeometryCollection
            .Add(Zone, a, a, RoofCenter.AddRelative(-Xroof() / 2 + a / 2, -F_W() / 2 - a / 2), ReferencePointTypes.Center)
            .Add(Zone, a, a, RoofCenter.AddRelative(-Xroof() / 2 + a / 2, -F_W() / 2 + a / 2), ReferencePointTypes.Center)
            .MirrorAboutX(0, RoofCenter.Y)
            .MirrorAboutY(0, RoofCenter.X)
            Part4MansardZone3r = .Self
        End With
    End Function

#End Region

#Region "Open Monoslope"
    ''' <summary>
    ''' Open monoslope zone 1 is a rectangle inset 2a on every side, or empty when the smaller roof
    ''' size is 4a or less. Example: Xroof = 60, Yroof = 40 and a = 5 give 40 by 20.
    ''' </summary>
    Public Shared Function OpenMonoslopeZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection

            If IsOpenMonoslopeZone1Valid() = False Then
                OpenMonoslopeZone1 = New ClsZoneGeometryCollection
                Return OpenMonoslopeZone1
            End If
            .Add("1", OpenMonoslopeZone1X(), OpenMonoslopeZone1Y(), RoofCenter, ReferencePointTypes.Center)
            OpenMonoslopeZone1 = .Self
        End With
    End Function

    ''' <summary>
    ''' Both plan sizes must exceed 4a so the inset rectangle has positive extent.
    ''' </summary>
    Private Shared Function IsOpenMonoslopeZone1Valid() As Boolean
        IsOpenMonoslopeZone1Valid = Math.Min(Xroof(), Yroof()) > 4 * a
    End Function

    ''' <summary>
    ''' Min(Xroof, Xroof - 4a) equals Xroof - 4a for any non-negative a.
    ''' </summary>
    Private Shared Function OpenMonoslopeZone1X() As Double
        Return Min(Xroof(), Xroof() - 4 * a)
    End Function

    Private Shared Function OpenMonoslopeZone1Y() As Double
        Return Min(Yroof(), Yroof() - 4 * a)
    End Function
    ''' <summary>
    ''' Zone 2 is the band between the roof inset a and the zone 1 rectangle when zone 1 exists,
    ''' otherwise the whole inset rectangle. With the example values it is a 50 by 30 band around
    ''' the 40 by 20 zone 1; with Yroof = 18 it is a solid 50 by 8 rectangle.
    ''' </summary>
    Public Shared Function OpenMonoslopeZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            If IsOpenMonoslopeZone2Valid() = False Then
                OpenMonoslopeZone2 = New ClsZoneGeometryCollection
                Return OpenMonoslopeZone2
            End If

            ' Zone 1's rectangle is passed as the inner size with the same centre, so the band is
            ' a wide on every side.
            If IsOpenMonoslopeZone1Valid() Then
                .Add("2", OpenMonoslopeZone2X(), OpenMonoslopeZone2Y(), RoofCenter,
                     OpenMonoslopeZone1X(), OpenMonoslopeZone1Y(), RoofCenter, ReferencePointTypes.Center, True)
            Else
                .Add("2", OpenMonoslopeZone2X(), OpenMonoslopeZone2Y(), RoofCenter, ReferencePointTypes.Center)
            End If
            OpenMonoslopeZone2 = .Self
        End With
    End Function
    ''' <summary>
    ''' Both plan sizes must exceed 2a so the inset rectangle has positive extent.
    ''' </summary>
    Private Shared Function IsOpenMonoslopeZone2Valid() As Boolean
        IsOpenMonoslopeZone2Valid = Math.Min(Xroof(), Yroof()) > 2 * a
    End Function

    Private Shared Function OpenMonoslopeZone2X() As Double
        Return Min(Xroof(), Xroof() - 2 * a)
    End Function

    Private Shared Function OpenMonoslopeZone2Y() As Double
        Return Min(Yroof(), Yroof() - 2 * a)
    End Function

    ''' <summary>
    ''' Zone 3 is the full roof with the zone 2 rectangle removed when zone 2 exists, otherwise the
    ''' full roof.
    ''' </summary>
    Public Shared Function OpenMonoslopeZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        With New ClsZoneGeometryCollection
            If IsOpenMonoslopeZone2Valid() Then
                ' The inner size is zone 2's outer rectangle, so zones 1, 2 and 3 nest without
                ' overlap.
                .Add("3", Xroof(), Yroof(), RoofCenter, OpenMonoslopeZone2X(), OpenMonoslopeZone2Y(), RoofCenter, ReferencePointTypes.Center, True)
            Else
                .Add("3", Xroof(), Yroof(), RoofCenter, ReferencePointTypes.Center)
            End If
            OpenMonoslopeZone3 = .Self
        End With

    End Function

#End Region
#Region "Open Pitched"
    ''' <summary>
    ''' When Slope() is below 10 the monoslope builder is used instead. Otherwise each half of the
    ''' roof on either side of RoofCenter.Y is handled on its own: the rectangle is placed in the +Y
    ''' half, centred Yroof/4 above RoofCenter, and copied to the -Y half.
    ''' </summary>
    Public Shared Function OpenPitchedZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        If Slope() < 10 Then
            OpenPitchedZone1 = OpenMonoslopeZone1(CCFigure)
            Return OpenPitchedZone1
        End If

        With New ClsZoneGeometryCollection

            If IsOpenPitchedZone1Valid() = False Then
                OpenPitchedZone1 = New ClsZoneGeometryCollection
                Return OpenPitchedZone1
            End If

            .Add("1", OpenPitchedZone1X(), OpenPitchedZone1Y(), RoofCenter.AddRelative(0, Yroof() / 4), ReferencePointTypes.Center)
            ' Copies the +Y half rectangle across RoofCenter.Y.
            .MirrorAboutX(0, RoofCenter.Y)
            OpenPitchedZone1 = .Self
        End With
    End Function
    ''' <summary>
    ''' Validity is tested against one half, so Yroof/2 must exceed 4a.
    ''' </summary>
    Private Shared Function IsOpenPitchedZone1Valid() As Boolean
        IsOpenPitchedZone1Valid = Xroof() > 4 * a AndAlso Yroof() / 2 > 4 * a
    End Function

    Private Shared Function OpenPitchedZone1X() As Double
        Return Min(Xroof(), Xroof() - 4 * a)
    End Function

    ''' <summary>
    ''' Example: Xroof = 60, Yroof = 60 and a = 5 give a half 30 deep, so zone 1 is 40 by 10,
    ''' centred at y = 15 and covering 10..20, with its copy at -20..-10.
    ''' </summary>
    Private Shared Function OpenPitchedZone1Y() As Double
        Return Min(Yroof() / 2, Yroof() / 2 - 4 * a)
    End Function
    ''' <summary>
    ''' Pitched zone 2 per half is the half inset a all round, with zone 1 removed when it exists;
    ''' in the example it is 50 by 20, covering y = 5..25 around zone 1.
    ''' </summary>
    Public Shared Function OpenPitchedZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        If Slope() < 10 Then
            OpenPitchedZone2 = OpenMonoslopeZone2(CCFigure)
            Return OpenPitchedZone2
        End If

        With New ClsZoneGeometryCollection

            If IsOpenPitchedZone2Valid() = False Then
                OpenPitchedZone2 = New ClsZoneGeometryCollection
                Return OpenPitchedZone2
            End If

            ' RC is the centre of the +Y half; it serves as the centre of both the outer and the
            ' inner rectangle, so the band is even on all sides.
            Dim RC As Point2D = RoofCenter.AddRelative(0, Yroof() / 4)

            If IsOpenPitchedZone1Valid() Then
                .Add("2", OpenPitchedZone2X(), OpenPitchedZone2Y(),
                     RC, OpenPitchedZone1X(), OpenPitchedZone1Y(), RC, ReferencePointTypes.Center, False)

            Else
                .Add("2", OpenPitchedZone2X(), OpenPitchedZone2Y(), RC, ReferencePointTypes.Center, False, True)

            End If

            .MirrorAboutX(0, RoofCenter.Y)
            OpenPitchedZone2 = .Self
        End With
    End Function
    ''' <summary>
    ''' Both Xroof and the half depth Yroof/2 must exceed 2a.
    ''' </summary>
    Private Shared Function IsOpenPitchedZone2Valid() As Boolean
        IsOpenPitchedZone2Valid = Xroof() > 2 * a AndAlso Yroof() / 2 > 2 * a
    End Function

    Private Shared Function OpenPitchedZone2X() As Double
        Return Min(Xroof(), Xroof() - 2 * a)
    End Function

    Private Shared Function OpenPitchedZone2Y() As Double
        Return Min(Yroof() / 2, Yroof() / 2 - 2 * a)
    End Function

    ''' <summary>
    ''' Pitched zone 3 per half is the full half, 60 by 30 in the example, with the zone 2 rectangle
    ''' removed when zone 2 exists.
    ''' </summary>
    Public Shared Function OpenPitchedZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        If Slope() < 10 Then
            OpenPitchedZone3 = OpenMonoslopeZone3(CCFigure)
            Return OpenPitchedZone3
        End If

        With New ClsZoneGeometryCollection

            Dim RC As Point2D = RoofCenter.AddRelative(0, Yroof() / 4)
            If IsOpenPitchedZone2Valid() Then
                .Add("3", Xroof(), Yroof() / 2, RC,
                     OpenPitchedZone2X(), OpenPitchedZone2Y(), RC, ReferencePointTypes.Center, False)
            Else
                .Add("3", Xroof(), Yroof() / 2, RC, ReferencePointTypes.Center, False, True)
            End If
            .MirrorAboutX(0, RoofCenter.Y)
            OpenPitchedZone3 = .Self
        End With
    End Function
#End Region
#End Region
End Class
