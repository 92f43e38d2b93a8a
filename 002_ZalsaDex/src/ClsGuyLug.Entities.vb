' Builds the 3D solids of a guy lug attachment at this object's elevation and returns them as an
' Eyeshot EntityList, with the lug parts added under "Guy Lugs". It reads the guy system through
' Riser, finds the guy set at this elevation, and uses that set's DM set orientations to place one
' lug per guy around the shell. GuyLugType chooses between "Single" (ring connector, mounting band
' and one plate lug) and "Double" (two ring stiffeners with a lug between them). Cheek plates are
' added only when their diameter and thickness are both positive. Every plate is drawn as a flat
' profile in the X-Y plane, with X running out from the shell axis and Y vertical, then extruded
' along Z, raised by AnchDist and turned about Y.
Imports MathNet.Numerics
Imports devDept.Eyeshot.Translators

Partial Public Class ClsGuyLug : Inherits StackAttachDiscrete : Implements IUserInput

#Region "Entities Sub for Guy Lug Attachment"


    ''' <summary>
    ''' Any exception is caught, and the list is returned with whatever parts were added before it,
    ''' so a missing Riser gives an empty list. Plain Double members are in inches and are divided
    ''' by 12 to get feet; Units members give .Inches or .Feet directly.
    ''' </summary>
    Overrides Function Entities(Optional ByVal Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Dim ReturnValue As New devDept.Eyeshot.EntityList

        Try

            Dim GySys As ClsGuySys = Riser?.GuySys


            Dim Debug As Boolean = False

            ' Takes the first guy set whose elevation is within 0.01 of this lug's elevation. If
            ' none matches, a new ClsGuySet is used, so DM_Num then comes from that default
            ' object.
            Dim aGuySet As ClsGuySet = GySys.GuySets.FirstOrDefault(Function(x) x.Elevation.IsEqual(Me.Elevation, 0.01), New ClsGuySet)
            ' aDMSet(j - 1).Orientation is read below as each guy's direction in degrees, so this
            ' set must hold at least GuysPerSet entries.
            Dim aDMSet As ClsDMSet = GySys.DMSets(aGuySet.DM_Num)


            ' Base elevation for every part, in the same Y units as the profiles: this object's
            ' elevation plus the reference adjustment.
            Dim AnchDist As Double = If(Debug = True, 0, Me.Elevation + GlobalVars.RefElevs.Elev_Adj())

            ' OD is in feet and OD_Rad is half of it; both lug profiles start their X values from
            ' OD_Rad, which is the shell's outer face.
            Dim OD As CommonUnit = FindOD(Me.Elevation).Feet

            Dim OD_Rad As Double = OD / 2

            Dim Lug_Thk As Units.Length = FindThk(Me.Elevation, False)

            Dim StiffLg As Double

            'Create Temp Pipe to snap plates to
            If Debug Then
                Dim HtLoca As String = Me.GuyLugType

                Select Case HtLoca
                    Case "Single"
                        StiffLg = 3 * (Me.DistTopToHole_D.Inches + Me.Radius_R.Inches + Me.StiffThk_Rt + 2 * Me.BandExt_Rs) / 12
                    Case Else
                        StiffLg = 3 * Me.LugHt_H.Feet
                End Select


                ReturnValue.Add(Eyeshot_Methods.DrawCone(OD, OD, Lug_Thk.Feet, StiffLg, 0, AnchDist - StiffLg / 2, 0), "Stack Shell")
            End If

            ' Any other GuyLugType value adds no parts.
            Select Case Me.GuyLugType
                Case "Single"

                    'Create Ring Connector
                    Dim OSDia As Double
                    ' The connector's radial thickness reaches from the shell face out past the
                    ' hole by R: band, then distance to hole, then radius, all in inches converted
                    ' to feet.
                    Dim Thk As Double = (Me.BandThk_Rt1 + Me.RadialDistToHole_A + Me.Radius_R.Inches) / 12
                    OSDia = OD + 2 * Thk
                    Dim Ht As Double = Me.StiffThk_Rt / 12
                    If OSDia > 0 And Ht > 0 And Thk > 0 Then
                        ReturnValue.Add(Eyeshot_Methods.DrawCone(OSDia, OSDia, Thk, Ht, 0, AnchDist + (DistTopToHole_D.Inches) / 12, 0), "Guy Lugs")
                    End If

                    'Create Mounting Band
                    Thk = Me.BandThk_Rt1 / 12
                    OSDia = OD + 2 * Thk
                    ' The band height covers D + R + Rt plus Rs at both ends, and it is placed R +
                    ' Rs below AnchDist, which puts Rs of band below the lug's lowest point at -R.
                    Ht = (Me.DistTopToHole_D.Inches + Me.Radius_R.Inches + Me.StiffThk_Rt + Me.BandExt_Rs * 2) / 12
                    If OSDia > 0 And Thk > 0 Then
                        ReturnValue.Add(Eyeshot_Methods.DrawCone(OSDia, OSDia, Thk, Ht, 0, AnchDist - (Me.Radius_R.Inches + Me.BandExt_Rs) / 12, 0), "Guy Lugs")
                    End If

                    'Create Lug
                    Dim Num As Integer = GySys.GuysPerSet
                    ' One lug per guy, with j running from 1 to GuysPerSet. Arrays are indexed
                    ' from 1, so slot 0 is never filled.
                    For j = 1 To Num
                        Dim LugLin As Double() = New Double(20) {}
                        Dim LugElev As Double() = New Double(20) {}
                        Dim LugAng As Double() = New Double(20) {}

                        'Add origin point
                        Dim Origin As Double = 0
                        ' Point 1 sits on the band's outer face at height D above the hole center,
                        ' which is at Y = 0. Point 2 is at the same height, R beyond the hole
                        ' center. Example: OD_Rad = 2 ft, Rt1 = 0.5 in, A = 2 in, R = 1.5 in and D
                        ' = 3 in give P1 = (2.0417, 0.25) and P2 = (2.3333, 0.25).
                        LugLin(1) = OD_Rad + (Me.BandThk_Rt1) / 12
                        LugElev(1) = Origin + Me.DistTopToHole_D.Inches / 12
                        LugLin(2) = OD_Rad + (Me.BandThk_Rt1 + Me.RadialDistToHole_A + Me.Radius_R.Inches) / 12
                        LugElev(2) = LugElev(1)

                        LugLin(3) = LugLin(2)
                        ' Point 3 drops straight down from point 2 to the hole's level, which is Y
                        ' = 0 in the example above.
                        LugElev(3) = LugElev(2) - (Me.DistTopToHole_D.Inches) / 12
                        ' Point 4 is directly below the hole center at a distance R. Point 5 is
                        ' back on the band face at that same height. In the example these are
                        ' (2.2083, -0.125) and (2.0417, -0.125).
                        LugLin(4) = LugLin(3) - Me.Radius_R.Feet
                        LugElev(4) = LugElev(3) - Me.Radius_R.Feet
                        LugLin(5) = LugLin(4) - Me.RadialDistToHole_A / 12
                        LugElev(5) = LugElev(4)

                        ' Point 6 is the hole center, at (LugLin(4), 0). The arc and the hole
                        ' circle both use it.
                        LugLin(6) = LugLin(4)
                        LugElev(6) = LugElev(3)

                        'Add Circles
                        Dim HoleRad = If(Me.HoleDia_Hd > 0, Me.HoleDia_Hd / 12 / 2, 0.0001)

                        ' When HoleDia_Hd is not positive, the hole gets a tiny radius so the
                        ' Region still has a valid inner loop.
                        Dim Circ1 = New devDept.Eyeshot.Entities.Circle(LugLin(6), LugElev(6), 0, HoleRad)
                        Circ1.Reverse()

                        ' The outline runs P1 to P5 down the band face, across to P4, along a
                        ' quarter arc about the hole from straight below it (-90°) to straight out
                        ' (0°), which ends at P3, then up to P2 and back to P1.
                        Dim Line1 As New devDept.Eyeshot.Entities.Line(LugLin(1), LugElev(1), LugLin(5), LugElev(5))
                        Dim Line2 As New devDept.Eyeshot.Entities.Line(LugLin(5), LugElev(5), LugLin(4), LugElev(4))
                        Dim Arc2 = New devDept.Eyeshot.Entities.Arc(New devDept.Geometry.Point3D(LugLin(6), LugElev(6), 0), Me.Radius_R.Feet, -Math.PI / 2, 0)
                        Dim Line4 As New devDept.Eyeshot.Entities.Line(LugLin(3), LugElev(3), LugLin(2), LugElev(2))
                        Dim Line5 As New devDept.Eyeshot.Entities.Line(LugLin(2), LugElev(2), LugLin(1), LugElev(1))
                        Dim LugCrv As New devDept.Eyeshot.Entities.CompositeCurve(Line1, Line2, Arc2, Line4, Line5)

                        ' The outline is the outer boundary and the circle is a hole through it.
                        Dim aRegion As New devDept.Eyeshot.Entities.Region(LugCrv, Circ1)

                        If Me.LugThk_Bt > 0 Then
                            ' The profile is extruded by -Bt along Z and then shifted +Bt/2, so
                            ' the lug is centered on Z = 0 and raised to AnchDist.
                            Dim Lug As devDept.Eyeshot.Entities.Solid = aRegion.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, -(Me.LugThk_Bt) / 12), 0.01)
                            Lug.Translate(0, AnchDist, Me.LugThk_Bt / 12 / 2)
                            Dim Rot As Double
                            If Debug Then
                                Rot = aDMSet(j - 1).Orientation - aDMSet(0).Orientation
                            Else
                                Rot = aDMSet(j - 1).Orientation
                            End If
                            ' Orientation is in degrees. It is negated and turned into radians for
                            ' a turn about the vertical Y axis.
                            Lug.Rotate(-Rot * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)
                            ReturnValue.Add(Lug, "Guy Lugs")
                        End If
                    Next

                    'Create Cheek Plates
                    If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then
                        Num = GySys.GuysPerSet
                        For j = 1 To Num
                            ' An annulus centered on the lug hole, with outer diameter Pd and
                            ' inner diameter Hd.
                            Dim OuterCirc As New devDept.Eyeshot.Entities.CompositeCurve(New devDept.Eyeshot.Entities.Circle(OD_Rad + (BandThk_Rt1 + RadialDistToHole_A) / 12, 0, 0, CheekOD_Pd / 12 / 2))
                            OuterCirc.Reverse()

                            Dim InnerCirc As New devDept.Eyeshot.Entities.Circle(OD_Rad + (BandThk_Rt1 + RadialDistToHole_A) / 12, 0, 0, HoleDia_Hd / 12 / 2)

                            Dim CheekProf As New devDept.Eyeshot.Entities.Region(OuterCirc, InnerCirc)

                            Dim CheekPos1 As devDept.Eyeshot.Entities.Solid = CheekProf.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, (CheekThk_Tp / 12)), 0.01) 'Cheek plate above lug
                            ' Extruded +Tp and shifted +Bt/2, the first plate covers Z from Bt/2
                            ' to Bt/2 + Tp, which is flat on the lug's top face.
                            CheekPos1.Translate(0, AnchDist, LugThk_Bt / 12 / 2)

                            Dim CheekPos2 As devDept.Eyeshot.Entities.Solid = CheekPos1.Clone()
                            ' The clone is moved down by Bt + Tp, so it covers -Bt/2 - Tp to -Bt/2
                            ' under the lug. Cloning before the rotation lets both plates get the
                            ' same turn.
                            CheekPos2.Translate(0, 0, -LugThk_Bt / 12 - CheekThk_Tp / 12)  'Cheek plate below lug

                            Dim Rot As Double
                            If Debug Then
                                Rot = aDMSet(j - 1).Orientation - aDMSet(0).Orientation
                            Else
                                Rot = aDMSet(j - 1).Orientation
                            End If
                            CheekPos1.Rotate(-Rot * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)
                            CheekPos2.Rotate(-Rot * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)

                            ReturnValue.Add(CheekPos1, "Guy Lugs")
                            ReturnValue.Add(CheekPos2, "Guy Lugs")
                        Next
                    End If
                Case "Double"
                    'Create Stiffener
                    If StiffDepth_Hs > 0 And StiffThk_Ts > 0 Then
                        ' Two rings of depth Hs and height Ts: the first is placed Ts below H/2
                        ' above AnchDist, and the second H/2 below it. The lug fills the gap
                        ' between them.
                        ReturnValue.Add(Eyeshot_Methods.DrawCone(OD + 2 * Me.StiffDepth_Hs / 12, OD + 2 * Me.StiffDepth_Hs / 12, Me.StiffDepth_Hs / 12, Me.StiffThk_Ts / 12, 0, AnchDist + (Me.LugHt_H.Feet / 2 - Me.StiffThk_Ts / 12), 0), "Guy Lugs")
                        ReturnValue.Add(Eyeshot_Methods.DrawCone(OD + 2 * Me.StiffDepth_Hs / 12, OD + 2 * Me.StiffDepth_Hs / 12, Me.StiffDepth_Hs / 12, Me.StiffThk_Ts / 12, 0, AnchDist - (Me.LugHt_H.Feet / 2), 0), "Guy Lugs")
                    End If
                    'Create Lug
                    Dim Num As Integer = GySys.GuysPerSet
                    For j = 1 To Num
                        Dim LugLin As Double() = New Double(20) {}
                        Dim LugElev As Double() = New Double(20) {}
                        Dim LugAng As Double() = New Double(20) {}

                        'Add origin point
                        Dim Origin As Single = 0
                        ' Points 1 and 2 lie under the upper stiffener at height H/2 - Ts, on the
                        ' shell face and at the stiffener's outer edge. Points 11 and 12 mirror
                        ' them below. The hole center is point 4, at Hl beyond point 2 and at Y =
                        ' 0.
                        LugLin(1) = OD_Rad
                        LugElev(1) = Origin + (LugHt_H.Inches / 2 - Me.StiffThk_Ts) / 12
                        LugLin(2) = OD_Rad + Me.StiffDepth_Hs / 12
                        LugElev(2) = LugElev(1)

                        ' Example, in inches: H/2 - Ts = 3 and Hl = 4 give Hyp_a = 5, which is the
                        ' distance from point 2 to the hole center.
                        Dim Hyp_a As Double = Math.Pow(Math.Pow((LugHt_H.Inches / 2 - Me.StiffThk_Ts), 2) + ((Me.DistStiffToHole_Hl.Inches) ^ 2), 1 / 2) 'Hypotenuse from CL of hole to corner of lug
                        ' Length of the line from point 2 that touches the hole's R circle. With R
                        ' = 2.5 this gives sqrt(25 - 6.25) = 4.330.
                        Dim Hyp_b As Double = Math.Pow(Hyp_a ^ 2 - Me.Radius_R.Inches ^ 2, 1 / 2) 'Hypotenuse from tangent to arc to corner of lug
                        ' Angle from straight down to the line from point 2 to the hole center. In
                        ' the example, atan(4/3) = 53.13°.
                        Dim Alph_a As Double = Math.Atan(DistStiffToHole_Hl.Inches / (LugHt_H / 2 - StiffThk_Ts))
                        Dim Alph_b As Double = Math.Atan(Me.Radius_R.Inches / Hyp_b)
                        ' Adding the tangent's offset angle, atan(2.5/4.330) = 30°, gives 83.13°
                        ' from straight down to the tangent line.
                        Dim Alph_c As Double = Alph_a + Alph_b

                        Dim DegA As Single = Math.PI / 2 - Alph_a
                        Dim DegB As Single = Math.PI / 2 - Alph_b
                        Dim DegC As Single = Math.PI - (DegA + DegB)

                        ' Point 3 is the tangent point, 4.299 in out and 0.518 in down from point
                        ' 2. That puts it (0.299, 2.482) from the hole center, which is exactly
                        ' 2.5 in away.
                        LugLin(3) = LugLin(2) + (Hyp_b / 12) * Math.Sin(Alph_c)
                        LugElev(3) = LugElev(2) - (Hyp_b / 12) * Math.Cos(Alph_c)
                        LugLin(4) = OD_Rad + Me.StiffDepth_Hs / 12 + Me.DistStiffToHole_Hl.Feet
                        LugElev(4) = Origin
                        ' Point 13 mirrors point 3 below the hole's level, which makes the profile
                        ' symmetric about Y = 0.
                        LugLin(11) = LugLin(1)
                        LugElev(11) = Origin - (LugHt_H.Inches / 2 - Me.StiffThk_Ts) / 12
                        LugLin(12) = LugLin(2)
                        LugElev(12) = LugElev(11)

                        LugLin(13) = LugLin(3)
                        LugElev(13) = LugElev(12) + (Hyp_b / 12) * Math.Cos(Alph_c)

                        'Add Circles
                        Dim Circ1 = New devDept.Eyeshot.Entities.Circle(LugLin(4), LugElev(4), 0, HoleDia_Hd / 12 / 2)
                        ' Unlike the "Single" case, there is no small-radius fallback here, so the
                        ' hole size comes straight from HoleDia_Hd.
                        Circ1.Reverse()

                        Dim Curves As New List(Of devDept.Eyeshot.Entities.ICurve)
                        Dim Line1 As New devDept.Eyeshot.Entities.Line(LugLin(1), LugElev(1), LugLin(11), LugElev(11))
                        Dim Line2 As New devDept.Eyeshot.Entities.Line(LugLin(11), LugElev(11), LugLin(12), LugElev(12))
                        Dim Line3 As New devDept.Eyeshot.Entities.Line(LugLin(12), LugElev(12), LugLin(13), LugElev(13))
                        ' Both arcs are centered on the hole. Arc1 ends and Arc2 starts at the
                        ' point R straight out from it, so the outline runs on to point 3.
                        Dim Arc1 = New devDept.Eyeshot.Entities.Arc(New devDept.Geometry.Point3D(LugLin(4), LugElev(4), 0), New devDept.Geometry.Point3D(LugLin(13), LugElev(13), 0), New devDept.Geometry.Point3D(LugLin(4) + Me.Radius_R.Feet, LugElev(4), 0))
                        Dim Arc2 = New devDept.Eyeshot.Entities.Arc(New devDept.Geometry.Point3D(LugLin(4), LugElev(4), 0), New devDept.Geometry.Point3D(LugLin(4) + Me.Radius_R.Feet, LugElev(4), 0), New devDept.Geometry.Point3D(LugLin(3), LugElev(3), 0))
                        Dim Line4 As New devDept.Eyeshot.Entities.Line(LugLin(3), LugElev(3), LugLin(2), LugElev(2))
                        Dim Line5 As New devDept.Eyeshot.Entities.Line(LugLin(2), LugElev(2), LugLin(1), LugElev(1))
                        ' Outline order: down the shell face (P1 to P11), out under the lower
                        ' stiffener, up the lower tangent to P13, around the hole through the
                        ' point straight out from it to P3, in to P2, and back to P1.
                        Dim LugCrv As New devDept.Eyeshot.Entities.CompositeCurve(Line1, Line2, Line3, Arc1, Arc2, Line4, Line5)

                        Dim aRegion As New devDept.Eyeshot.Entities.Region(LugCrv, Circ1)
                        ' Extruded +Bt and shifted -Bt/2, so the lug is centered on Z = 0 just
                        ' like the "Single" lug.
                        Dim Lug As devDept.Eyeshot.Entities.Solid = aRegion.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, (Me.LugThk_Bt) / 12), 0.01)
                        Lug.Translate(0, AnchDist, -LugThk_Bt / 12 / 2)
                        Lug.Rotate(-aDMSet(j - 1).Orientation * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)
                        ReturnValue.Add(Lug, "Guy Lugs")
                    Next

                    'Create Cheek Plates
                    If CheekOD_Pd > 0 And CheekThk_Tp > 0 Then
                        Num = GySys.GuysPerSet
                        For j = 1 To Num
                            Dim OuterCirc As New devDept.Eyeshot.Entities.CompositeCurve(New devDept.Eyeshot.Entities.Circle(OD_Rad + (Me.DistStiffToHole_Hl.Inches + Me.StiffDepth_Hs) / 12, 0, 0, CheekOD_Pd / 12 / 2))
                            OuterCirc.Reverse()

                            Dim InnerCirc As New devDept.Eyeshot.Entities.Circle(OD_Rad + (Me.DistStiffToHole_Hl.Inches + Me.StiffDepth_Hs) / 12, 0, 0, HoleDia_Hd / 12 / 2)

                            Dim CheekProf As New devDept.Eyeshot.Entities.Region(OuterCirc, InnerCirc)

                            Dim CheekPos1 As devDept.Eyeshot.Entities.Solid = CheekProf.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, (-CheekThk_Tp / 12)), 0.01) 'Cheek plate above lug
                            ' Extruding -Tp and then shifting +Tp/2 centers the plate on Z = 0
                            ' before it is cloned. Each copy is then moved Bt/2 + Tp/2 up or down
                            ' so it lies flat on one lug face.
                            CheekPos1.Translate(0, 0, CheekThk_Tp / 12 / 2)

                            Dim CheekPos2 As devDept.Eyeshot.Entities.Solid = CheekPos1.Clone()
                            CheekPos1.Translate(0, AnchDist, LugThk_Bt / 12 / 2 + CheekThk_Tp / 12 / 2)
                            CheekPos2.Translate(0, AnchDist, -LugThk_Bt / 12 / 2 - CheekThk_Tp / 12 / 2) 'Cheek plate below lug

                            CheekPos1.Rotate(-aDMSet(j - 1).Orientation * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)
                            CheekPos2.Rotate(-aDMSet(j - 1).Orientation * Math.PI / 180, devDept.Geometry.Vector3D.AxisY)

                            ReturnValue.Add(CheekPos1, "Guy Lugs")
                            ReturnValue.Add(CheekPos2, "Guy Lugs")
                        Next
                    End If
            End Select

            ' When an adjust object is passed, all the parts go through its TranslateOrigin
            ' together. With Nothing, the parts keep the positions computed above.
            Adjust?.TranslateOrigin(ReturnValue)

        Catch ex As Exception

        End Try

        Return ReturnValue


    End Function


#End Region

End Class
