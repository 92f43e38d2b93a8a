' Builds the Eyeshot dimension and text entities that annotate a baseplate drawing, exchanges
' baseplate settings through FileIO, and raises property-change notifications. EntitiesDimensions
' is the entry point. It derives offsets from the stack diameter, damp-pad heights and bolt
' angles, calls the per-part helpers (damp pad, bottom plate, gusset flat, washers, gussets), and
' merges their EntityLists. Lengths are held in inches and divided by 12 to give model-space feet.
' Several helpers recompute positions from the class's own fields (OD, Tb, Hg, Dbc and others) and
' overwrite some of the arguments passed in.
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Public Class ClsBaseplate : Inherits ClsSupportBase : Implements IUserInput, IStackWeight, IWindArea, IInputEcho


#Region "EyeShot Drawings"

#Region "Dimensions"
    ''' <summary>
    ''' Adds two stacked vertical dimensions at the left edge (x = -OD/2), only for damp-pad
    ''' designs. The first is the level plate, from y = 0 up to LvlThk/12. The second is the damp
    ''' pad, rising PadThk/12 from there. The XLoc argument is replaced by OD/2, and Loc1 and Loc2
    ''' set how far left each dimension line sits, so the two labels stay apart. Without a damp pad
    ''' the list is empty.
    ''' </summary>
    Public Overloads Function EntityDampPadDimensions(XLoc As Double, Loc1 As Double, Loc2 As Double, LvlThk As Double, textSize As Double, DimPlane As Plane, PadThk As Double) As EntityList
        Dim eDimList As New EntityList, Pt1 As Point3D, Pt2 As Point3D, Pt3 As Point3D
        Dim Dim1 As LinearDim

        If IsDampPad() Then
            XLoc = OD.Feet / 2
            Pt1 = New Point3D(-XLoc, 0.0, 0.0)
            Pt2 = New Point3D(-XLoc, LvlThk / 12, 0.0)
            Pt3 = New Point3D(-Loc1, -0.5, 0.0)
            ' Extension points are passed top first, then bottom; a 0.5 in level plate spans y 0
            ' to about 0.0417 ft.
            Dim1 = New LinearDim(DimPlane, Pt2, Pt1, Pt3, textSize)
            Dim1.TextOverride = "Level Plate: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(LvlThk, True, False)
            Dim1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleRight
            eDimList.Add(Dim1, "Dimensions")
        End If
        If IsDampPad() Then
            XLoc = OD.Feet / 2
            Pt2 = New Point3D(-XLoc, LvlThk / 12, 0.0)
            ' The pad sits directly on the level plate: with LvlThk 0.5 in and PadThk 0.25 in this
            ' spans y 0.0417 to 0.0625 ft.
            Pt1 = New Point3D(-XLoc, (LvlThk + PadThk) / 12, 0.0)
            Pt3 = New Point3D(-Loc2, -0.5, 0.0)
            Dim1 = New LinearDim(DimPlane, Pt1, Pt2, Pt3, textSize)
            Dim1.TextOverride = "Damp Pad: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(PadThk, True, False)
            Dim1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleRight
            eDimList.Add(Dim1, "Dimensions")
        End If

        Return eDimList

    End Function
    ''' <summary>
    ''' Always adds one dimension on the right edge (x = +OD/2) spanning the bottom plate thickness
    ''' Tb. It starts at BaseDist2, which the caller passes as the damp-pad height in feet, so the
    ''' plate is measured from the top of any pad. XLoc is overwritten; Loc1 places the dimension
    ''' line.
    ''' </summary>
    Public Overloads Function EntityBottomPlateDimensions(XLoc As Double, Loc1 As Double, BaseDist2 As Double, textSize As Double, DimPlane As Plane) As EntityList
        Dim eDimList As New EntityList

        XLoc = OD.Feet / 2
        Dim Pt1 = New Point3D(XLoc, BaseDist2, 0.0)
        Dim Pt2 = New Point3D(XLoc, BaseDist2 + Tb.Feet, 0.0)
        Dim Pt3 = New Point3D(Loc1, BaseDist2 - 0.5, 0.0)
        Dim Dim1 = New LinearDim(DimPlane, Pt2, Pt1, Pt3, textSize)
        Dim1.TextOverride = "Bot Plate: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Tb.Inches.Value, True, False)
        Dim1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleRight
        eDimList.Add(Dim1, "Dimensions")

        Return eDimList

    End Function
    ''' <summary>
    ''' Only for the single-baseplate-with-gussets type, dimensions the gusset flat Fg twice. One is
    ''' vertical on the left, from the top of the bottom plate to BaseDist2 + (Tb + Fg)/12. The
    ''' other runs outward by Fg from the stack wall at -Dstk/2. All other types get an empty list.
    ''' </summary>
    Public Overloads Function EntitySingleGussetFgDimensions(XLoc As Double, Loc1 As Double, BaseDist2 As Double, textSize As Double, DimPlane As Plane) As EntityList
        Dim eDimList As New EntityList

        If BaseplateType = "Single Baseplate with Gussets" Then
            XLoc = OD.Feet / 2
            Dim Pt1 = New Point3D(-XLoc, BaseDist2 + Tb.Feet, 0.0)
            Dim Pt2 = New Point3D(-XLoc, BaseDist2 + (Tb.Inches.Value + Fg.Inches.Value) / 12.0, 0.0)
            Dim Pt3 = New Point3D(-Loc1, BaseDist2 - 0.5, 0.0)
            Dim Dim1 = New LinearDim(DimPlane, Pt2, Pt1, Pt3, textSize)
            Dim1.TextOverride = "Gusset Flat: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Fg.Inches.Value, True, False)
            Dim1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleRight
            eDimList.Add(Dim1, "Dimensions")

            'Bottom Dimension
            Pt1 = New Point3D(-Dstk.Feet / 2.0, BaseDist2 + (Tb + Hg.Inches.Value) / 12.0, 0.0)
            Pt2 = New Point3D(-Dstk.Feet / 2.0 - Fg.Feet, BaseDist2 + (Tb + Hg.Inches.Value) / 12.0, 0.0)
            ' The horizontal dimension is measured at gusset height above the plate, and its
            ' dimension line sits higher, at 1.2 × Hg. It is built on Plane.XY rather than
            ' DimPlane.
            Pt3 = New Point3D(-Loc1, BaseDist2 + (Tb + Hg.Inches.Value * 1.2) / 12.0, 0.0)
            Dim1 = New LinearDim(Plane.XY, Pt2, Pt1, Pt3, textSize)
            Dim1.TextOverride = "Gusset Flat: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Fg.Inches.Value, True, False)
            Dim1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleRight
            eDimList.Add(Dim1, "Dimensions")
        End If

        Return eDimList

    End Function
    ''' <summary>
    ''' Only when Washer.IsWasher(), adds washer hole, length and width dimensions at one bolt
    ''' position. BaseDist2 is the damp-pad offset in feet and Ht the seating height in inches.
    ''' BoltAngle1, ExtPt1, ExtPt2, DimPt and Rad are all recomputed here, so the caller's values
    ''' for them have no effect.
    ''' </summary>
    Public Overloads Function EntityTopBottomWasherDimensions(BaseDist2 As Double, WashThk As Double, BoltAngle1 As Double, ExtPt1 As Point3D, ExtPt2 As Point3D, DimPlane1 As Plane, DimPt As Point3D, textSize As Double, Rad As Double, Ht As Double) As EntityList
        Dim eDimList As New EntityList

        If Washer.IsWasher() Then
            ' Val1 is the washer top in feet. The chair continuous type stacks Hg, washer and Pt
            ' on the pad offset; every other type uses Tb in place of Hg. For example, Tb 1,
            ' WashThk 0.5 and Pt 0.75 in with no pad give 2.25/12 = 0.1875 ft.
            Dim Val1 = If(BaseplateType = "Chair Continuous Plate", BaseDist2 + (Hg.Inches.Value + WashThk + Pt) / 12.0, BaseDist2 + (Tb.Inches.Value + WashThk + Pt) / 12.0)
            ' The extra 0.001 ft places the hole dimension just above the surface at Ht + Pt.
            Dim Val2 = Ht / 12.0 + Pt / 12.0 + 0.001
            ' Picks a bolt about a quarter of the way round. Convert.ToInt16 rounds halves to
            ' even, so 8 bolts give index 2, 6 give 2 and 10 give 2. Straddled centerlines add
            ' half a pitch, so 8 bolts give 2.5 × BoltAngleRad.
            BoltAngle1 = If(CBool(StraddleCenterlines),
            (Convert.ToInt16(Nbolt.All / 4.0) + 0.5) * BoltAngleRad, Convert.ToInt16(Nbolt.All / 4.0) * BoltAngleRad)
            ' The bolt centre on the bolt circle is X = R sin θ, Z = R cos θ. The extension points
            ' sit ±Pdh/24 ft in Z, the hole radius converted from inches.
            ExtPt1 = New Point3D((Dbc.Feet / 2.0) * Math.Sin(BoltAngle1), Val2, (Dbc.Feet / 2) * Math.Cos(BoltAngle1) + Pdh / 24.0)
            ExtPt2 = New Point3D((Dbc.Feet / 2.0) * Math.Sin(BoltAngle1), Val2, (Dbc.Feet / 2) * Math.Cos(BoltAngle1) - Pdh / 24.0)
            DimPt = New Point3D(ExtPt2.X + 4 * Pw / 12.0, Val2, ExtPt2.Z + 4 * Pw / 12.0)
            Dim dimWD As New LinearDim(DimPlane1, ExtPt1, ExtPt2, DimPt, textSize)
            dimWD.TextOverride = "Washer Hole OD: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Pdh, True, False)
            dimWD.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleLeft
            eDimList.Add(dimWD, "Dimensions")

            ' The length dimension is built unrotated at x = Dbc/2 + Pw/24, spanning ±Pl/24 in Z.
            ' It is then rotated about Y by the bolt angle so it lands on the chosen bolt.
            Rad = Dbc.Feet / 2.0 + Pw / 24.0
            ExtPt2 = New Point3D(Rad, Val1, Pl / 24.0)
            ExtPt1 = New Point3D(Rad, Val1, -Pl / 24.0)
            DimPt = New Point3D(ExtPt1.X + 2 * Pl / 12.0, 0.0, -Val1)
            Dim dimWL As New LinearDim(DimPlane1, ExtPt1, ExtPt2, DimPt, textSize)
            dimWL.TextOverride = "Washer Length: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Pl, True, False)
            dimWL.Rotate(BoltAngle1, Vector3D.AxisY)
            eDimList.Add(dimWL, "Dimensions")


            ' Reuses the length extension points with the dimension point moved to +Val1 in Z, and
            ' applies the same rotation.
            DimPt = New Point3D(ExtPt1.X + 2 * Pl / 12.0, 0.0, Val1)
            Dim dimWW As New LinearDim(DimPlane1, ExtPt1, ExtPt2, DimPt, textSize)
            dimWW.TextOverride = "Washer Width: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Pw, True, False)
            dimWW.Rotate(BoltAngle1, Vector3D.AxisY)
            eDimList.Add(dimWW, "Dimensions")
        End If

        Return eDimList

    End Function
    ''' <summary>
    ''' Dimensions gusset plates at mid-height, BaseDist2 + Hg/2. For one gusset it adds a thickness
    ''' across ±Tg/2 at radius OD/2, with the line pushed out by hsDim. For two gussets it adds a
    ''' width across ±Wg/2 and a thickness from Wg/2 to Wg/2 + Tg on the left, with lines at
    ''' -Const1·hsDim and -const2·hsDim. Any other NumGusset gives an empty list.
    ''' </summary>
    Public Overloads Function EntityGussetDimensions(DimPt As Point3D, textSize As Double,
                                                     DimPlane1 As Plane, Rad As Double,
                                                     BaseDist2 As Double,
                                                     Const1 As Double, hsDim As Double,
                                                     const2 As Double,
                                                     ExtPt1 As Point3D,
                                                     ExtPt2 As Point3D,
                                                     BoltAngle As Double) As EntityList
        Dim eDimList As New EntityList

        If NumGusset = 1 Then
            Rad = OD.Feet / 2.0
            Dim Pt1 = New Point3D(Rad, BaseDist2 + Hg.Feet / 2.0, Tg.Feet / 2)
            Dim Pt2 = New Point3D(Rad, BaseDist2 + Hg.Feet / 2.0, -Tg.Feet / 2)
            Dim Pt3 = New Point3D(Rad + 1 * hsDim, BaseDist2 + Hg.Feet / 2.0, 0.0)
            Dim dimG1 = New LinearDim(DimPlane1, Pt2, Pt1, Pt3, textSize)
            ' The caller passes the bolt pitch 2π/N as BoltAngle, so this turns the dimension back
            ' half a pitch. The following rotation turns it forward by half of BoltAngleRad only
            ' when centerlines straddle.
            dimG1.Rotate(-BoltAngle / 2.0, Vector3D.AxisY)
            dimG1.TextOverride = "Gus Thk: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Tg.Inches.Value, True, False)
            dimG1.Rotate(If(CBool(StraddleCenterlines), BoltAngleRad / 2.0, 0.0), Vector3D.AxisY)

            eDimList.Add(dimG1, "Dimensions")

        ElseIf NumGusset = 2 Then

            'Width
            Rad = OD.Feet / 2.0
            Dim Pt1 = New Point3D(-Rad, BaseDist2 + Hg.Feet / 2.0, Wg.Feet / 2)
            Dim Pt2 = New Point3D(-Rad, BaseDist2 + Hg.Feet / 2.0, -Wg.Feet / 2)
            Dim Pt3 = New Point3D(-Const1 * hsDim, BaseDist2 + Hg.Feet / 2.0, 0.0)
            Dim dimG As New LinearDim(DimPlane1, Pt2, Pt1, Pt3, textSize)
            dimG.TextOverride = "Gus Width: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Wg.Inches.Value, True, False)
            ' With straddled centerlines both two-gusset dimensions turn half a bolt pitch about Y
            ' to stay on the gusset.
            dimG.Rotate(If(CBool(StraddleCenterlines), BoltAngleRad / 2.0, 0.0), Vector3D.AxisY)

            eDimList.Add(dimG, "Dimensions")

            'Thickness
            Rad = OD.Feet / 2.0
            Pt1 = New Point3D(-Rad, BaseDist2 + Hg.Feet / 2.0, Wg.Feet / 2)
            Pt2 = New Point3D(-Rad, BaseDist2 + Hg.Feet / 2.0, Wg.Feet / 2 + Tg.Feet)
            Pt3 = New Point3D(-const2 * hsDim, BaseDist2 + Hg.Feet / 2.0, Wg.Feet / 2 + Tg.Feet)
            dimG = New LinearDim(DimPlane1, Pt2, Pt1, Pt3, textSize)
            dimG.TextOverride = "Gus Thk: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Tg.Inches.Value, True, False)
            dimG.Rotate(If(CBool(StraddleCenterlines), BoltAngleRad / 2.0, 0.0), Vector3D.AxisY)

            eDimList.Add(dimG, "Dimensions")
        End If

        Return eDimList

    End Function

    ''' <summary>
    ''' Assembles the full annotation set. If an exception is raised, it returns what was collected
    ''' so far: entities from earlier helpers are kept, and the failing step and all later ones are
    ''' dropped.
    ''' </summary>
    Private Function EntitiesDimensions(textSize As Double) As EntityList
        Dim rad As Double
        Dim eDimList As New EntityList
        Try
            ' The three scale factors come from the stack diameter in feet through
            ' Interpolate_LinLin, so offsets track the stack size. hsDim and const3_hs scale
            ' const1 and const2 by the same fixed factor used throughout this method.
            Dim const1 = ValretroFunctions.Interpolate_LinLin(15, Dstk.Feet, 2.7, 1.5, 0.3, True)
            Dim const2 = ValretroFunctions.Interpolate_LinLin(15, Dstk.Feet, 2.7, 1.65, 0.4, True)
            Dim const3 = ValretroFunctions.Interpolate_LinLin(15, Dstk.Feet, 2.7, 2, 1.2, True)

            Dim AffectedRadiusSTSdim As Double = (Dstk.Feet / 2)
            Dim hsDim = const1 * 6.666666666666667

            Dim const3_hs = const2 * 6.666666666666667

            ' Damp-pad thicknesses stay zero unless the design is a damp pad and Riser.DampPad
            ' exists, so the arithmetic below never reads a missing object.
            Dim padthk As Double = If(IsDampPad() AndAlso Riser.DampPad IsNot Nothing, Riser.DampPad.Pad_Thk, 0)
            Dim padlvl As Double = If(IsDampPad() AndAlso Riser.DampPad IsNot Nothing, Riser.DampPad.Level_Thk, 0)
            Dim washThk As Double = If(IsDampPad() AndAlso Riser.DampPad IsNot Nothing, Riser.DampPad.Wash_Thk, 0)

            Call eDimList.AddRange(DimFlange(OD.Feet, ID.Feet, Dbc.Feet, (padlvl + padthk) / 12, textSize, Riser))

            ' dampPadAdj is the pad stack height in feet; level 0.5 in plus pad 0.25 in gives
            ' 0.0625 ft. Helpers receive it as their base height, so parts above the pad are
            ' dimensioned from its top.
            Dim dampPadAdj = If(IsDampPad(), (padlvl + padthk) / 12, 0)
            ' DimPlane is YX turned half a turn about X and carries the vertical dimensions.
            ' myPlane is ZX; for damp pads it is raised by gusset height, plate and washer
            ' thickness so hole dimensions sit at that level.
            Dim DimPlane = Plane.YX
            DimPlane.Rotate(PI, Vector3D.AxisX)
            Dim myPlane As Plane = Plane.ZX
            If IsDampPad() Then
                myPlane.Translate(0, 0 + (Hg.Inches.Value + Pt + washThk) / 12.0, 0)
            End If

            Select Case BaseplateType
                Case "Chair Continuous Plate", "Chair Segmented Plate"
                    Call eDimList.AddRange(EntityChairDimensions(AffectedRadiusSTSdim, hsDim, const3_hs, const3, dampPadAdj, DimPlane, textSize))
                Case "Single Baseplate with Gussets"
                    Call eDimList.AddRange(EntitySingleGusDimensions(AffectedRadiusSTSdim, const3_hs, const3, dampPadAdj, DimPlane, textSize))
            End Select
            'Washer Dim
            Dim BaseDist2 = If(
    BaseplateType.In({"Chair Continuous Plate", "Chair Segmented Plate"}),
    (Hg.Inches.Value + Pt + washThk),
    Tb.Inches.Value)
            ' Unlike the feet-valued base heights passed elsewhere, BaseDist2 is in inches: Hg +
            ' Pt + washThk for chair types, Tb for all others.
            Call eDimList.AddRange(EntityWasherDimensions(AffectedRadiusSTSdim, const3_hs, const3, dampPadAdj, DimPlane, textSize, BaseDist2, washThk))

            'Damp Pad
            Call eDimList.AddRange(EntityDampPadDimensions(AffectedRadiusSTSdim, hsDim, const3_hs, padlvl, textSize, DimPlane, padthk))

            Call eDimList.AddRange(EntityBottomPlateDimensions(AffectedRadiusSTSdim, hsDim, dampPadAdj, textSize, DimPlane))

            Call eDimList.AddRange(EntitySingleGussetFgDimensions(AffectedRadiusSTSdim, hsDim, dampPadAdj, textSize, DimPlane))

            'Top, Bottom Hole Dimension
            Dim OrientBolt = 2 * PI / Nbolt.All
            ' Straddled centerlines move the dimensioned hole half a pitch off +Z; with 8 bolts
            ' OrientBolt is π/4 and OrientBolt3 is π/8. Otherwise the hole sits at angle 0.
            Dim OrientBolt3 = If(CBool(StraddleCenterlines), OrientBolt / 2.0, 0)
            Dim ext_pt_1 = New Point3D((Dbc.Feet / 2.0) * Math.Sin(OrientBolt3), BaseDist2 / 12.0 + 0.001, (Dbc.Feet / 2.0) * Math.Cos(OrientBolt3) + Dbh.Feet / 2.0)
            Dim ext_pt_2 = New Point3D((Dbc.Feet / 2.0) * Math.Sin(OrientBolt3), BaseDist2 / 12.0 + 0.001, (Dbc.Feet / 2.0) * Math.Cos(OrientBolt3) - Dbh.Feet / 2.0)

            Dim dimBolt1 = New LinearDim(myPlane, ext_pt_1, ext_pt_2, New Point3D((Dbc.Feet / 2.0) * Math.Cos(OrientBolt3) + 0.75 * const2 * 6.666666666666667, BaseDist2 / 12.0 + 0.001, -(Dbc.Feet / 2.0) * Math.Sin(OrientBolt3)), textSize)
            ' The chair continuous type labels the dimension as covering both top and bottom
            ' holes; the other types label a single bolt hole.
            dimBolt1.TextOverride = If(BaseplateType = "Chair Continuous Plate", "Bot & Top Hole OD: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Dbh.Inches.Value, True, False),
                                       "Bolt Hole OD: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Dbh.Inches.Value, True, False))
            dimBolt1.Alignment = devDept.Eyeshot.Entities.Text.alignmentType.MiddleLeft
            eDimList.Add(dimBolt1, "Dimensions")

            ' Passes dampPadAdj as the base, BaseDist2 as the seating height in inches, and rad
            ' while it is still zero. The helper recomputes its own angle and points.
            Call eDimList.AddRange(EntityTopBottomWasherDimensions(dampPadAdj, washThk, OrientBolt3, ext_pt_1, ext_pt_2, myPlane, New Point3D((Dbc.Feet / 2.0) * Math.Cos(OrientBolt3) + 0.75 * const2 * 6.666666666666667, BaseDist2 / 12.0 + 0.001, -(Dbc.Feet / 2.0) * Math.Sin(OrientBolt3)), textSize, rad, BaseDist2))

            Select Case BaseplateType
                ' Gusset dimensions are drawn only for the two chair types and the single
                ' baseplate with gussets.
                Case "Chair Continuous Plate", "Chair Segmented Plate", "Single Baseplate with Gussets"
                    'Gusset
                    Call eDimList.AddRange(EntityGussetDimensions(New Point3D((Dbc.Feet / 2.0) * Math.Cos(OrientBolt3) + 0.75 * const2 * 6.666666666666667, BaseDist2 / 12.0 + 0.001, -(Dbc.Feet / 2.0) * Math.Sin(OrientBolt3)),
                                                                  textSize, myPlane, rad, dampPadAdj, const1, 6.666666666666667, const2, ext_pt_1,
                                                                  ext_pt_2, OrientBolt))
            End Select

            Dim nBolts = Nbolt.All
            Dim dispText As String = $"Use ({nBolts}) {Dbolt.DisplayUnit} Dia {MaterialBolt} Bolts"

            ' The bolt note is centred below the origin, offset by the same scaled const2 as the
            ' hole dimension line.
            Dim Text = New devDept.Eyeshot.Entities.Text(Plane.XY, dispText, textSize, devDept.Eyeshot.Entities.Text.alignmentType.MiddleCenter)
            Text.InsertionPoint = New Point3D(0.0, -const2 * 6.666666666666667, 0.0)
            eDimList.Add(Text, "Dimensions")

            ' The weld note is added only for a nonzero fillet weld size and sits one text height
            ' below the bolt note.
            If Fw.Inches.Value.IsNotZero Then
                Dim dispText2 = "All fillet welds " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Fw.Inches.Value, True, False)
                Dim Text2 = New devDept.Eyeshot.Entities.Text(Plane.XY, dispText2, textSize, devDept.Eyeshot.Entities.Text.alignmentType.MiddleCenter)
                Text2.InsertionPoint = New Point3D(0.0, -const2 * 6.666666666666667 - textSize * 1.0, 0.0)
                eDimList.Add(Text2, "Dimensions")
            End If

            Return eDimList
        Catch ex As Exception
            Return eDimList
        End Try
    End Function
#End Region

#End Region

#Region "File IO"
    ''' <summary>
    ''' When lift extraction is active and the gusset height is below the extraction bottom, the
    ''' type is forced to "None" before it is exchanged.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)
        If LiftExtraction.Extract AndAlso Hg.Feet < LiftExtraction.Bottom Then BaseplateType = "None"
        ' Prefix is passed ByVal, so this suffix reaches only the keys used here and the base,
        ' washer and viewport calls, not the caller's string.
        Prefix += "_Baseplate_"
        ' Each LineIO call pairs a key built from the prefix with a default value; renaming a key
        ' changes which stored entry it matches.
        ValretroFileIO.LineIO(Prefix & "Type", BaseplateType, "None")
        MyBase.FileIO(Prefix)
        Washer.FileIO(Prefix)

        OD.Inches.LineIO(Prefix & "Do", 0.0)
        ID.Inches.LineIO(Prefix & "Di", 0.0)
        StraddleCenterlines.All.LineIO(Prefix & "StraddleCenterlines", False)
        Hg.Inches.LineIO(Prefix & "Hg", 9.0)
        Fg.Inches.LineIO(Prefix & "Fg", 1.0)
        At.Inches.LineIO(Prefix & "At", 6.0)
        ValretroFileIO.LineIO(Prefix & "TensionSTS", BasisTension, "Brownell & Young")
        Chg_Viewport.FileIO(Prefix)

    End Sub
#End Region

#Region "RaiseProperty Subs"

    ''' <summary>
    ''' Raises change notifications for the type, concrete and washer properties. Washer errors are
    ''' gathered under ButtonWasherText before the washer properties are raised. IEntryHelper then
    ''' notifies every entry, and RaiseModelUpdated runs last.
    ''' </summary>
    Private Sub RaiseProperties()
        RaisePropertyChanged("BaseplateType")
        RaisePropertyChanged("SupportChairType")
        RaisePropertyChanged("SupportType")

        RaisePropertyChanged("Concrete")
        RaisePropertyChanged("ConcreteUI")
        GetErrors(Washer, "ButtonWasherText", Header, True)
        RaisePropertyChanged("Washer")
        RaisePropertyChanged("WasherVisible")
        RaisePropertyChanged("ButtonWasherText")
        RaisePropertyChanged("ImgKeyDiagramSource")
        RaisePropertyChanged("ImgKeyDiagramVisible")

        IEntryHelper.RaisePropertyChangedAll(Me)

        RaiseModelUpdated()

    End Sub
#End Region

End Class
