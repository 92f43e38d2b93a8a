' Builds the 3D model of a stack baseplate: the bottom plate with optional damper pad and leveling
' layers, chair or single gussets, plate and damper washers, segmented top plates, and the
' dimension annotations. Entities is the entry point. It computes the base elevation, layer
' thicknesses, stack radius and bolt spacing once and passes them to each builder. The gusset and
' top-plate builders check BaseplateType themselves and return an empty list when it does not
' match. Inch values are divided by 12 to get feet and diameters by 24 to get radii in feet; Y is
' vertical, and each bolt-pattern copy is made by rotating one solid about the Y axis through the
' origin.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex.ClsConst
Imports ZalsaDex.PublicUnits.Unit.Length

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput
    Implements IStackWeight
    Implements IWindArea
    Implements IInputEcho


    ''' <summary>
    ''' Stacks the flange-shaped layers bottom-up from BaseDist: leveling layer, then damper pad,
    ''' then base plate. Each layer is drawn with the same bolt circle and holes, so they line up
    ''' with each other.
    ''' </summary>
    Public Function EntityBottomPlateBoltHoles(BaseDist As Double, Pad_Thk As Double, Level_Thk As Double) As EntityList

        Dim RetList As New EntityList
        ' The base plate sits on top of both damper layers. With Pad_Thk = 1 and Level_Thk = 0.5
        ' inches, its bottom is at BaseDist + 0.125 ft.
        RetList.Add(DrawFlange(OD.Feet, ID.Feet, Dbc.Feet, CInt(Nbolt.All.Value), Dbh.Feet, Tb.Feet, 0, BaseDist + (Pad_Thk + Level_Thk) / 12, 0, StraddleCenterlines), "Baseplate")

        ' The leveling layer is drawn only inside this branch, so a leveling thickness with no pad
        ' thickness produces no leveling solid, though it still raises the base plate.
        If Pad_Thk > 0 Then
            RetList.Add(DrawFlange(OD.Feet, ID.Feet, Dbc.Feet, CInt(Nbolt.All.Value), Dbh.Feet, Pad_Thk / 12, 0, BaseDist + Level_Thk / 12, 0, StraddleCenterlines), "Dampers & Strakes")
            RetList.Add(DrawFlange(OD.Feet, ID.Feet, Dbc.Feet, CInt(Nbolt.All.Value), Dbh.Feet, Level_Thk / 12, 0, BaseDist, 0, StraddleCenterlines), "Baseplate")
        End If

        ' The continuous top ring runs from the stack diameter Dstk out to OD. Its bottom is
        ' placed TT below Hg, so Hg is measured from the bottom of the base plate to the top of
        ' the top plate.
        If BaseplateType = "Chair Continuous Plate" And TT.Inches.Value > 0 Then RetList.Add(DrawFlange(OD.Feet, Dstk.Feet, Dbc.Feet, CInt(Nbolt.All.Value), Dbh.Feet, TT.Feet, 0, BaseDist + (Hg.Inches.Value + Pad_Thk + Level_Thk - TT.Inches.Value) / 12, 0, StraddleCenterlines), "Baseplate")

        Return RetList
    End Function

    ''' <summary>
    ''' Draws the gusset profile in the XY plane (X radial, Y up) between the top of the base plate
    ''' and the bottom of the top plate, extrudes it by Tg, and copies it around the bolt circle.
    ''' </summary>
    Public Function EntityGussetsForChair(BoltAngle As Double, StackRad As Double,
                                          gussetNotch As Double, BaseDist As Double, Pad_Thk As Double, Level_Thk As Double) As EntityList

        Dim RetList As New EntityList

        Dim X(10) As Double
        Dim Y(10) As Double

        If (BaseplateType).In("Chair Continuous Plate", "Chair Segmented Plate") Then
            ' The clear gusset height Hg - TT - Tb must exceed the notch, and the plate radius
            ' OD/24 must exceed the stack radius; otherwise no gussets are drawn.
            If Hg.Inches.Value - TT.Inches.Value - Tb.Inches.Value - gussetNotch > 0 And OD.Inches.Value / 24 > StackRad Then
                ' Traces a hexagon whose two stack-side corners are cut by gussetNotch (inches).
                ' With Hg = 12, TT = 1, Tb = 1 and notch = 1, the top is at 10/12 ft and point 1
                ' is at 9/12 ft.
                X(1) = StackRad : Y(1) = (Hg.Inches.Value - TT.Inches.Value - Tb.Inches.Value - gussetNotch) / 12
                X(2) = X(1) : Y(2) = gussetNotch / 12
                X(3) = X(2) + gussetNotch / 12 : Y(3) = 0
                X(4) = OD.Inches.Value / 24 : Y(4) = 0
                X(5) = X(4) : Y(5) = (Hg.Inches.Value - TT.Inches.Value - Tb.Inches.Value) / 12
                X(6) = X(1) + gussetNotch / 12 : Y(6) = Y(5)

                Dim OO As New List(Of ICurve)
                For ii = 1 To 5 : OO.Add(New Line(X(ii), Y(ii), X(ii + 1), Y(ii + 1))) : Next
                OO.Add(New Line(X(6), Y(6), X(1), Y(1)))
                Dim cc As New CompositeCurve(OO)
                cc.Reverse()
                ' Lifts the profile onto the top of the base plate and shifts it by half the
                ' gusset thickness in Z, so the extrusion of -Tg below centres the solid on the XY
                ' plane.
                cc.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Tb.Inches.Value) / 12, Tg.Inches.Value / 24)
                Dim gdRegion As New Region(cc)
                ' A zero gusset thickness leaves oSV as Nothing, and then neither branch below
                ' adds anything.
                Dim oSV As Solid = If(Tg.Feet.IsNotZero, gdRegion.ExtrudeAsSolid(New Vector3D(0, 0, -Tg.Feet), 0.01), Nothing)

                If NumGusset = 1 AndAlso oSV IsNot Nothing Then
                    ' A single gusset lies midway between bolts. It is offset by half a bolt
                    ' spacing when bolts are on the centerlines; when bolts straddle them (washers
                    ' rotate by half a spacing) it stays at 0.
                    Dim RotAng = If(StraddleCenterlines, 0, 2 * Math.PI / (2 * Nbolt.All))
                    oSV.Rotate(RotAng, Vector3D.AxisY)
                    For jj = 0 To Nbolt.All - 1
                        Dim rSV As Entity = oSV.Clone
                        rSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
                    Next
                Else
                    If Tg.Inches.Value > 0 And Wg.Inches.Value > 0 Then
                        ' For a gusset pair, this copy moves +(Tg+Wg)/24 ft and the clone below
                        ' moves to -(Tg+Wg)/24 ft. This leaves a clear gap of Wg inches between
                        ' the inner faces, centred on the bolt.
                        oSV.Translate(0, 0, Tg.Inches.Value / 24 + Wg.Inches.Value / 24)
                        Dim sSV = CType(oSV.Clone, Solid)
                        sSV.Translate(0, 0, -(Wg.Inches.Value + Tg.Inches.Value) / 12)
                        ' In this branch the bolt angle is recomputed from Nbolt, replacing the
                        ' value passed in.
                        BoltAngle = 2 * Math.PI / Nbolt.All
                        ' The pair flanks a bolt, so it follows the bolt position: a half-spacing
                        ' turn when straddling, none otherwise.
                        Dim RotAng = If(StraddleCenterlines, 2 * Math.PI / (2 * Nbolt.All), 0)
                        oSV.Rotate(RotAng, Vector3D.AxisY)
                        sSV.Rotate(RotAng, Vector3D.AxisY)
                        ' The copies are rotated by BoltAngle·1 through BoltAngle·N, so with
                        ' BoltAngle = 2π/N the last copy lands back at the starting angle after a
                        ' full turn.
                        For jj = 0 To Nbolt.All - 1
                            Dim rSV As Entity = oSV.Clone
                            rSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
                            Dim rSSV As Entity = sSV.Clone
                            rSSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSSV, "Baseplate")
                        Next
                    End If
                End If

            End If
        End If

        Return RetList
    End Function




    ''' <summary>
    ''' Builds gussets for the single-plate type: height Hg above the top of the base plate, Fg tall
    ''' at the outer edge, and a sloped edge from the outer edge up to Fg beyond the stack wall.
    ''' </summary>
    Public Function EntityGussetsForSingleGus(BoltAngle As Double, StackRad As Double,
                                          gussetNotch As Double, BaseDist As Double, Pad_Thk As Double, Level_Thk As Double) As EntityList
        Dim RetList As New EntityList

        Dim X(10) As Double
        Dim Y(10) As Double
        If (BaseplateType).In("Single Baseplate with Gussets") Then
            If Hg.Inches.Value > 0 And OD.Inches.Value / 24 > StackRad Then
                If NumGusset = 1 Then
                    ' The single gusset lies on the centre plane, so its inner edge starts right
                    ' at the stack radius.
                    X(1) = StackRad : Y(1) = Hg.Feet
                    X(2) = X(1) : Y(2) = gussetNotch / 12
                    X(3) = X(2) + gussetNotch / 12 : Y(3) = 0
                    X(4) = OD.Inches.Value / 24 : Y(4) = 0
                    X(5) = X(4) : Y(5) = Fg.Feet
                    X(6) = X(1) + Fg.Feet : Y(6) = Y(1)
                ElseIf NumGusset = 2 Then
                    ' A paired gusset plane is offset Wg/2 ft from centre, so its edges start
                    ' where that offset line meets each circle, at x = √(R² − (Wg/2)²). For R = 2
                    ' and Wg = 1, X(1) = √3.75 ≈ 1.936 ft.
                    X(1) = (StackRad ^ 2 - (Wg.Feet / 2) ^ 2) ^ 0.5 : Y(1) = Hg.Feet
                    X(2) = X(1) : Y(2) = gussetNotch / 12
                    X(3) = X(2) + gussetNotch / 12 : Y(3) = 0
                    X(4) = ((OD.Inches.Value / 24) ^ 2 - (Wg.Feet / 2) ^ 2) ^ 0.5 : Y(4) = 0
                    X(5) = X(4) : Y(5) = Fg.Feet
                    X(6) = X(1) + Fg.Feet : Y(6) = Y(1)
                End If
                Dim OO As New List(Of ICurve)
                For ii = 1 To 5 : OO.Add(New Line(X(ii), Y(ii), X(ii + 1), Y(ii + 1))) : Next
                OO.Add(New Line(X(6), Y(6), X(1), Y(1)))
                Dim cc As New CompositeCurve(OO)
                cc.Reverse()
                ' Same placement as the chair gussets: on top of the base plate and centred in Z
                ' before extruding by -Tg.
                cc.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Tb.Inches.Value) / 12, Tg.Inches.Value / 24)
                Dim gdRegion As New Region(cc)
                If Tg.Inches.Value > 0 Then
                    Dim oSV = gdRegion.ExtrudeAsSolid(New Vector3D(0, 0, -Tg.Feet), 0.01)
                    If NumGusset = 1 Then
                        ' Gussets are placed around the bolt circle by the same rule as the chair
                        ' gussets: one between bolts, or a pair flanking each bolt.
                        Dim RotAng = If(StraddleCenterlines, 0, 2 * Math.PI / (2 * Nbolt.All))
                        oSV.Rotate(RotAng, Vector3D.AxisY)
                        For jj = 0 To Nbolt.All - 1
                            Dim rSV As Entity = oSV.Clone
                            rSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
                        Next
                    Else
                        oSV.Translate(0, 0, Tg.Inches.Value / 24 + Wg.Inches.Value / 24)
                        Dim sSV = CType(oSV.Clone, Solid)
                        sSV.Translate(0, 0, -(Wg.Inches.Value + Tg.Inches.Value) / 12)
                        Dim RotAng = If(StraddleCenterlines, 2 * Math.PI / (2 * Nbolt.All), 0)
                        oSV.Rotate(RotAng, Vector3D.AxisY)
                        sSV.Rotate(RotAng, Vector3D.AxisY)
                        For jj = 0 To Nbolt.All - 1
                            Dim rSV As Entity = oSV.Clone
                            rSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
                            Dim rSSV As Entity = sSV.Clone
                            rSSV.Rotate(BoltAngle * (jj + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSSV, "Baseplate")
                        Next
                    End If
                End If
            End If
        End If

        Return RetList
    End Function

    ''' <summary>
    ''' Places one plate washer per bolt at the bolt-circle radius. When a damper washer is used, a
    ''' second washer of thickness Wash_Thk is placed directly beneath each plate washer.
    ''' </summary>
    Public Function EntityPlateWashers(BaseDist As Double, Pad_Thk As Double, Level_Thk As Double, Wash_Thk As Double, BoltAngle As Double) As EntityList

        Dim RetList As New EntityList

        If Washer.IsWasher() Then
            Dim tSV As Solid = Washer.ModelSolid()
            ' Moves the washer out along X to the bolt-circle radius Dbc/24 ft before lifting and
            ' rotating it.
            tSV.Translate(Dbc.Inches.Value / 24, 0, 0)
            Select Case BaseplateType
                Case "Chair Continuous Plate", "Chair Segmented Plate"
                    ' Chairs carry the washers on the top plate at height Hg; other types carry
                    ' them on the base plate at Tb. Wash_Thk is added so the damper washer fits
                    ' underneath.
                    tSV.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Hg.Inches.Value + Wash_Thk) / 12, 0)
                Case Else
                    tSV.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Tb.Inches.Value + Wash_Thk) / 12, 0)
            End Select
            ' When bolts straddle the centerlines, the whole bolt pattern is turned by half a bolt
            ' spacing.
            If StraddleCenterlines Then tSV.Rotate(BoltAngle / 2, Vector3D.AxisY)

            ' dSV starts as an empty solid so it is defined when no damper washer is built; it is
            ' cloned only when IsDampWasher holds.
            Dim dSV As New Solid()
            If IsDampWasher() Then
                Dim DW As New ClsPlateWasher With {.WasherType = Washer.WasherType, .Width = Washer.Width, .Length = Washer.Length,
                                                   .Diameter = Washer.Diameter, .HoleDia = Washer.HoleDia}
                ' The damper washer copies the plate washer's shape but takes its thickness from
                ' the damper pad data.
                DW.Thickness.Inches.Value = Wash_Thk
                dSV = DW.ModelSolid()
                dSV.Translate(Dbc.Inches.Value / 24, 0, 0)
                Select Case BaseplateType
                    Case "Chair Continuous Plate", "Chair Segmented Plate"
                        ' The damper washer sits at the bearing surface (Hg or Tb), directly below
                        ' the plate washer.
                        dSV.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Hg.Inches.Value) / 12, 0)
                    Case Else
                        dSV.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Tb.Inches.Value) / 12, 0)
                End Select
                If StraddleCenterlines Then dSV.Rotate(BoltAngle / 2, Vector3D.AxisY)
            End If

            For ii = 0 To Nbolt.All - 1
                Dim rSV As Entity = tSV.Clone
                rSV.Rotate(BoltAngle * (ii + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
                If IsDampWasher() Then
                    Dim ddSV As Entity = dSV.Clone
                    ddSV.Rotate(BoltAngle * (ii + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(ddSV, "Dampers & Strakes")
                End If
            Next
        End If

        Return RetList
    End Function

    ''' <summary>
    ''' Builds one top-plate segment per bolt for segmented chairs. Each is a strip of width At
    ''' between the stack wall and the plate edge, with that bolt's hole cut through it.
    ''' </summary>
    Public Function EntitySegmentedTopPlate(BaseDist As Double, Pad_Thk As Double, Level_Thk As Double, StackRad As Double, BoltAngle As Double) As EntityList

        Dim RetList As New EntityList

        Dim X(10) As Double
        Dim Y(10) As Double
        If BaseplateType = "Chair Segmented Plate" Then
            X(1) = Dbc.Inches.Value / 24 : Y(1) = 0
            ' theta is the half-angle at which a chord of width At meets the outer circle, so Y(2)
            ' = At/24 ft is half the strip width.
            Dim theta = Math.Asin(At.Inches.Value / 2 / (OD.Inches.Value / 2))
            X(2) = OD.Inches.Value / 24 * Math.Cos(theta) : Y(2) = OD.Inches.Value / 24 * Math.Sin(theta)
            ' 12·StackRad converts the stack radius back to inches to match At. Y(3) equals Y(2),
            ' so the strip's straight sides run parallel to X.
            Dim Beta = Math.Asin(At.Inches.Value / 2 / (12 * StackRad))
            X(3) = StackRad * Math.Cos(Beta) : Y(3) = StackRad * Math.Sin(Beta)
            X(4) = X(3) : Y(4) = -Y(3)
            X(5) = X(2) : Y(5) = -Y(2)

            Dim OO As New List(Of ICurve)
            ' The bolt hole sits at the bolt-circle radius on the X axis, and Region uses it as an
            ' inner loop of the segment.
            Dim circ As New Circle(X(1), Y(1), 0, Dbh.Inches.Value / 24)
            OO.Add(New Line(X(2), Y(2), X(3), Y(3)))
            OO.Add(New Arc(0, 0, 0, StackRad, Beta, -Beta))
            OO.Add(New Line(X(4), Y(4), X(5), Y(5)))
            OO.Add(New Arc(0, 0, 0, OD.Inches.Value / 24, theta, -theta))
            Dim cc As New CompositeCurve(OO)
            cc.Reverse()
            Dim gdRegion As New Region(cc, circ)
            Dim oSV As Solid = gdRegion.ExtrudeAsSolid(New Vector3D(0, 0, TT.Feet), 0.01)
            ' Rotating −90° about X turns the Z extrusion into upward Y thickness and lays the
            ' plan profile flat.
            oSV.Rotate(-Math.PI / 2, Vector3D.AxisX)
            ' This uses the class's BoltAngleRad rather than the BoltAngle argument for the
            ' half-spacing straddle offset.
            oSV.Rotate(If(StraddleCenterlines, BoltAngleRad / 2, 0), Vector3D.AxisY)
            ' Puts the segment's bottom TT below Hg, matching the continuous top ring.
            oSV.Translate(0, BaseDist + (Pad_Thk + Level_Thk + Hg.Inches.Value - TT.Inches.Value) / 12, 0)
            For ii = 0 To Nbolt.All - 1
                Dim rSV As Entity = oSV.Clone
                rSV.Rotate(BoltAngle * (ii + 1), Vector3D.AxisY, Point3D.Origin) : RetList.Add(rSV, "Baseplate")
            Next
        End If

        Return RetList
    End Function

    ''' <summary>
    ''' The empty-list early return is for a baseplate type of None. Outside a local model, a
    ''' missing riser returns Nothing rather than an empty list.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Dim RetList As New EntityList

        Try

            If BaseplateType = "None" Then Return RetList
            If LocalModel = False Then If Not Riser.Dims.IsRiser Then Return Nothing

            ' A local model is drawn at elevation 0 with its support, centreline and dimensions.
            ' The global model uses the adjusted reference elevation and no dimensions.
            Dim BaseDist = If(LocalModel, 0, GlobalVars.RefElevs.Elev_Adj())
            Dim SupportOK = LocalModel
            Dim Center = LocalModel
            Dim RackHgt = If(LocalModel, 0.5, 0)

            ' Damper pad, washer and leveling thicknesses (inches) are zero unless a damper pad is
            ' used.
            Dim Pad_Thk = If(IsDampPad(), Riser.DampPad.Pad_Thk, 0)
            Dim Wash_Thk = If(IsDampPad(), Riser.DampPad.Wash_Thk, 0)
            Dim Level_Thk = If(IsDampPad(), Riser.DampPad.Level_Thk, 0)
            Dim StackRad = Dstk.Feet / 2
            ' Radians between adjacent bolts. All builders below share this spacing and rotate
            ' copies by multiples of it.
            Dim BoltAngle = 2 * Math.PI / Nbolt.All


            RetList.AddRange(DrawSmallSectionStack(SupportOK))
            RetList.AddRange(EntityBottomPlateBoltHoles(BaseDist, Pad_Thk, Level_Thk))

            ' Both gusset builders are always called; each draws only for its own baseplate type.
            ' The notch is 1 inch.
            RetList.AddRange(EntityGussetsForChair(BoltAngle, StackRad, gussetNotch:=1, BaseDist, Pad_Thk, Level_Thk))
            RetList.AddRange(EntityGussetsForSingleGus(BoltAngle, StackRad, gussetNotch:=1, BaseDist, Pad_Thk, Level_Thk))

            RetList.AddRange(EntityPlateWashers(BaseDist, Pad_Thk, Level_Thk, Wash_Thk, BoltAngle))

            RetList.AddRange(EntitySegmentedTopPlate(BaseDist, Pad_Thk, Level_Thk, StackRad, BoltAngle))

            If Center Then RetList.AddRange(EntitiesDimensions(RackHgt))

        Catch ex As Exception
            ' An exception is logged and the entities added before it are kept and still returned.
            ValretroLogAppend("BasePlate (Exception): " & ex.Message, False)
        End Try

        ' The origin adjustment applies on the normal and the exception path, but not to the early
        ' returns.
        If Adjust IsNot Nothing Then Adjust.TranslateOrigin(RetList)

        Return RetList
    End Function

    ''' <summary>
    ''' Adds two vertical dimensions for chairs: the full chair height Hg at XLoc, and the top plate
    ''' thickness TT at the outer radius.
    ''' </summary>
    Public Function EntityChairDimensions(XLoc As Double, Loc1 As Double, Loc2 As Double, Const5 As Double,
                                          BaseDist2 As Double, DimPlane As Plane, textSize As Double) As EntityList

        Dim EL As New EntityList

        ' setting the starting and ending point of dimensioning
        Dim ptDT = New Point3D(XLoc, BaseDist2 + Hg.Feet, 0)
        Dim ptDB = New Point3D(XLoc, BaseDist2, 0)
        ' The text is placed below the base at half of Const5·Hg, and BaseDist2 is not added to
        ' its Y.
        Dim ptTxt = New Point3D(Loc2, 0.5 * Const5 * (-Hg.Feet), 0)
        Dim L = New LinearDim(DimPlane, ptDT, ptDB, ptTxt, textSize) With
                {.TextOverride = "Chair Ht: " & In_mm.SendStrToForm(Hg.Inches.Value, True, False)}
        L.Alignment = Text.alignmentType.MiddleRight
        EL.Add(L, "Dimensions")

        ' setting the starting and ending point of dimensioning
        XLoc = OD.Feet / 2
        ' The top plate spans from Hg − TT to Hg, consistent with how the top ring and segments
        ' are placed.
        ptDB = New Point3D(XLoc, BaseDist2 + (Hg.Inches.Value - TT.Inches.Value) / 12, 0)
        ptDT = New Point3D(XLoc, BaseDist2 + Hg.Feet, 0)
        ptTxt = New Point3D(Loc1, BaseDist2 + Const5 * Hg.Feet, 0)
        L = New LinearDim(DimPlane, ptDT, ptDB, ptTxt, textSize) With
                {.TextOverride = "Top Plate: " & In_mm.SendStrToForm(TT.Inches.Value, True, False)}
        L.Alignment = Text.alignmentType.MiddleLeft
        EL.Add(L, "Dimensions")

        Return EL

    End Function

    ''' <summary>
    ''' Dimensions the gusset height Hg from the top of the base plate (Tb) at XLoc up to the stack
    ''' wall at Dstk/2.
    ''' </summary>
    Public Function EntitySingleGusDimensions(XLoc As Double, Loc2 As Double, Const5 As Double,
                                          BaseDist2 As Double, DimPlane As Plane, textSize As Double) As EntityList

        Dim EL As New EntityList
        ' setting the starting and ending point of dimensioning
        Dim ptDT = New Point3D(Dstk.Feet / 2, BaseDist2 + (Tb.Inches.Value + Hg.Inches.Value) / 12, 0)
        Dim ptDB = New Point3D(XLoc, BaseDist2 + Tb.Feet, 0)
        Dim ptTxt = New Point3D(Loc2, 0.5 * Const5 * (-Hg.Feet), 0)
        Dim L = New LinearDim(DimPlane, ptDT, ptDB, ptTxt, textSize) With
                {.TextOverride = "Gus Ht: " & In_mm.SendStrToForm(Hg.Inches.Value, True, False)}
        L.Alignment = Text.alignmentType.MiddleRight
        EL.Add(L, "Dimensions")

        Return EL

    End Function

    ''' <summary>
    ''' Ht is an inch height above BaseDist2 taken as the top of the plate washer. Pt is the plate
    ''' washer thickness subtracted from it.
    ''' </summary>
    Public Function EntityWasherDimensions(XLoc As Double, Loc2 As Double, Const5 As Double,
                                          BaseDist2 As Double, DimPlane As Plane, textSize As Double, Ht As Double, WashThk As Double) As EntityList

        Dim EL As New EntityList
        ' The plate-washer dimension is drawn only when a washer exists and Pt is positive.
        If Washer.IsWasher() And Pt > 0 Then
            XLoc = OD.Feet / 2
            ' Spans Pt inches downward from Ht at the outer radius. With Ht = 14 and Pt = 1, it
            ' runs from 13/12 to 14/12 ft above BaseDist2.
            Dim ptDB = New Point3D(XLoc, BaseDist2 + (Ht - Pt) / 12, 0)
            Dim ptDT = New Point3D(XLoc, BaseDist2 + Ht / 12, 0)
            Dim ptTxt = New Point3D(Loc2, BaseDist2 + Const5 * (Ht + WashThk + Pt) / 12, 0)
            Dim L = New LinearDim(DimPlane, ptDT, ptDB, ptTxt, textSize) With
                {.TextOverride = "Wash Plate: " & In_mm.SendStrToForm(Pt, True, False)}
            L.Alignment = Text.alignmentType.MiddleLeft
            EL.Add(L, "Dimensions")
        End If

        If Washer.IsWasher() And IsDampPad() Then
            XLoc = OD.Feet / 2
            ' The damper washer is dimensioned on the mirrored side (−XLoc), in the WashThk band
            ' directly below the plate washer.
            Dim ptDB = New Point3D(-XLoc, BaseDist2 + (Ht - Pt - WashThk) / 12, 0)
            Dim ptDT = New Point3D(-XLoc, BaseDist2 + (Ht - Pt) / 12, 0)
            Dim ptTxt = New Point3D(-Loc2, BaseDist2 + 2 * Ht / 12, 0)
            Dim L = New LinearDim(DimPlane, ptDT, ptDB, ptTxt, textSize) With
                {.TextOverride = "Damp Wash: " & In_mm.SendStrToForm(WashThk, False, False)}
            L.Alignment = Text.alignmentType.MiddleLeft
            EL.Add(L, "Dimensions")
        End If

        Return EL

    End Function


End Class
