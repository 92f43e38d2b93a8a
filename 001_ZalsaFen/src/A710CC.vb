''' <summary>
''' Builds labelled rectangular roof zones 1, 2 and 3 for gabled, flat, hipped and mansard roofs and
''' returns each set as a ClsZoneGeometryCollection. Methods that compute geometry first store the
''' figure in the Shared CCFig, then call the inherited Xroof, Yroof, a, RidgeOffset and RoofCenter
''' helpers. The other methods pass the figure to A716CC builders and concatenate their results.
''' Because CCFig is Shared, a concurrent call for another figure can replace it mid-build.
''' </summary>
<Serializable>
Public Class A710CC
    Inherits A7CCBase

#Region "Methods"

#Region "A717Ch30Pt1"

    ''' <summary>
    ''' Two strips, each Xroof - 2a wide, meet at the centre line with sizes Yroof/2 ± RidgeOffset -
    ''' a, anchored TopRight and BottomRight at centre + (Xroof/2 - a, 0). For Xroof 100, Yroof 60,
    ''' a 10 and RidgeOffset 5 the strips are 80 by 25 and 80 by 15, anchored at centre + (40, 0).
    ''' </summary>
    Public Shared Function Gabled2AZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Return New ClsZoneGeometryCollection From {
                        {"1", Xroof() - 2 * a(), Yroof() / 2 + RidgeOffset() - a, RoofCenter.AddRelative(Xroof() / 2 - a(), 0), ReferencePointTypes.TopRight, False, True},
                        {"1", Xroof() - 2 * a(), Yroof() / 2 - RidgeOffset() - a, RoofCenter.AddRelative(Xroof() / 2 - a(), 0), ReferencePointTypes.BottomRight, False, True}}
    End Function

    Public Shared Function Gabled2AZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zones As New ClsZoneGeometryCollection From {
                        {"2", a(), Yroof() / 2 + RidgeOffset() - a, RoofCenter.AddRelative(Xroof() / 2, 0), ReferencePointTypes.TopRight, False, True},
                        {"2", a(), Yroof() / 2 - RidgeOffset() - a, RoofCenter.AddRelative(Xroof() / 2, 0), ReferencePointTypes.BottomRight, False, True}}
        ' The mirror runs before the two long strips are added, so only the right-edge strips are
        ' reflected across x = RoofCenter.X.
        Zones.MirrorAboutY(, RoofCenter.X)
        ' Long strips of height a run along the lower and upper edges; with Yroof 60 and
        ' RidgeOffset 5 their anchors sit at y -35 and +25 from centre.
        Zones.Add("2", Xroof() - 2 * a(), a, RoofCenter.AddRelative(Xroof() / 2 - a(), -Yroof() / 2 - RidgeOffset()), ReferencePointTypes.BottomRight, False, True)
        Zones.Add("2", Xroof() - 2 * a(), a, RoofCenter.AddRelative(Xroof() / 2 - a(), Yroof() / 2 - RidgeOffset()), ReferencePointTypes.TopRight, False, True)

        Return Zones
    End Function

    Public Shared Function Gabled2AZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        ' Right-edge corner squares of side a sit at the same y offsets as the long zone-2 strips
        ' and are then reflected to the left edge.
        Dim Zones = New ClsZoneGeometryCollection From {
                        {"3", a(), a(), RoofCenter.AddRelative(Xroof() / 2, -Yroof() / 2 - RidgeOffset()), ReferencePointTypes.BottomRight, False, True},
                        {"3", a(), a(), RoofCenter.AddRelative(Xroof() / 2, Yroof() / 2 - RidgeOffset()), ReferencePointTypes.TopRight, False, True}}
        Zones.MirrorAboutY(, RoofCenter.X)
        Return Zones
    End Function

#End Region

#Region "A717Ch30Pt2"

    Public Shared Function Gabled2BZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim Zones As New ClsZoneGeometryCollection
        ' If ASCE, Building or CurrentRoofType is Nothing, the ?. chain gives Nothing, which VB
        ' compares as an empty string. The test is then False, so the hipped builders are used.
        If MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.RoofTypeName = "Gabled" Then
            Zones.AddRange(A716CC.GabledZone1(CCFigure))
        Else
            Zones.AddRange(A716CC.HippedZone1(CCFigure))
        End If

        Return Zones
    End Function

    Public Shared Function Gabled2BZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim Zones As New ClsZoneGeometryCollection
        If MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.RoofTypeName = "Gabled" Then
            Zones.AddRange(A716CC.GabledZone2e(CCFigure, "2"))
            Zones.AddRange(A716CC.GabledZone2n(CCFigure, "2"))
            Zones.AddRange(A716CC.GabledZone2r(CCFigure, "2"))
        Else
            Zones.AddRange(A716CC.HippedZone2e(CCFigure, "2"))
            Zones.AddRange(A716CC.HippedZone2r(CCFigure, "2"))
        End If
        Return Zones
    End Function

    Public Shared Function Gabled2BZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        Dim Zones As New ClsZoneGeometryCollection

        If MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.RoofTypeName = "Gabled" Then
            Zones.AddRange(A716CC.GabledZone3e(CCFigure, "3"))
            Zones.AddRange(A716CC.GabledZone3r(CCFigure, "3"))
        Else
            Zones.AddRange(A716CC.Hipped2EZone3(CCFigure, "3"))
        End If
        Return Zones

    End Function

#End Region

#Region "A717Part2Flat"

    Public Shared Function Part2FlatZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure

        ' Interior rectangle inset by a on every side: a 100 by 60 roof with a = 10 gives 80 by
        ' 40.
        Dim Zones As New ClsZoneGeometryCollection From {
                        {"1", Xroof() - 2 * a(), Yroof() - 2 * a(), CCFigure.RoofCenter(), ReferencePointTypes.Center, False, True}}

        Return Zones
    End Function

    Public Shared Function Part2FlatZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        ' Right-edge strip, a by Yroof - 2a, centred at x offset Xroof/2 - a/2 (45 in the
        ' example), reflected before the bottom strip exists.
        Dim Zones As New ClsZoneGeometryCollection From {
                        {"2", a(), Yroof() - 2 * a(), CCFigure.RoofCenter() + New devDept.Geometry.Point2D(Xroof() / 2 - a() / 2, 0), ReferencePointTypes.Center, False, True}}
        Zones.MirrorAboutY(, RoofCenter.X)
        ' Bottom strip centred at y offset -Yroof/2 + a/2 (-25 in the example); MirrorAboutX is
        ' given 1 as its first argument.
        Zones.Add("2", Xroof() - 2 * a(), a(), CCFigure.RoofCenter() + New devDept.Geometry.Point2D(0, -Yroof() / 2 + a() / 2), ReferencePointTypes.Center, False, True)
        Zones.MirrorAboutX(1, RoofCenter.Y)
        Return Zones
    End Function

    Public Shared Function Part2FlatZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        ' Bottom-left corner square centred at offset (-45, -25) in the example, reflected across
        ' the vertical and then the horizontal centre line.
        Dim Zones As New ClsZoneGeometryCollection From {
                        {"3", a(), a(), CCFigure.RoofCenter() + New devDept.Geometry.Point2D(-Xroof() / 2 + a() / 2, -Yroof() / 2 + a() / 2), ReferencePointTypes.Center, False, True}}
        Zones.MirrorAboutY(, RoofCenter.X)
        Zones.MirrorAboutX(, RoofCenter.Y)
        Return Zones
    End Function

#End Region

#Region "A717Part2Hipped"

    Public Shared Function Part2HippedZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        ' CCFig is set, but the zones come wholly from the A716CC hipped zone-2 builders.
        CCFig = CCFigure
        Dim Zones As New ClsZoneGeometryCollection
        Zones.AddRange(A716CC.HippedZone2e(CCFigure, "2"))
        Zones.AddRange(A716CC.HippedZone2r(CCFigure, "2"))
        Return Zones
    End Function

#End Region

#Region "A717Part4Both"

    Public Shared Function Part4MansardZone1(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zones As New ClsZoneGeometryCollection
        Zones.AddRange(A716CC.Part4MansardZone1(CCFigure))
        ' The primed builder receives label 1 explicitly; the plain one takes no label.
        Zones.AddRange(A716CC.Part4MansardZone1Prime(CCFigure, "1"))
        Return Zones
    End Function

    Public Shared Function Part4MansardZone2(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zones As New ClsZoneGeometryCollection
        Zones.AddRange(A716CC.Part4MansardZone2e(CCFigure, "2"))
        Zones.AddRange(A716CC.Part4MansardZone2n(CCFigure, "2"))
        Zones.AddRange(A716CC.Part4MansardZone2r(CCFigure, "2"))
        Return Zones
    End Function

    Public Shared Function Part4MansardZone3(CCFigure As CCFigureBase) As ClsZoneGeometryCollection
        CCFig = CCFigure
        Dim Zones As New ClsZoneGeometryCollection
        Zones.AddRange(A716CC.Part4MansardZone3e(CCFigure, "3"))
        Zones.AddRange(A716CC.Part4MansardZone3r(CCFigure, "3"))
        Return Zones
    End Function

#End Region

#End Region

End Class
