Imports System.Math
Imports System.Windows

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry

Partial Public Class ClsStrucFlange

#Region "Model Build"
    ''' <summary>
    ''' An Async Sub returns to its caller at the first Await. The entities are built on a worker
    ''' thread and added to the viewport afterwards. If Entities1 returns Nothing, the view is left
    ''' unchanged.
    ''' </summary>
    Public Async Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True) Implements IModelBuild.ModelBuild
        If Eyeshot3D.IsLoaded Then
            ValretroLog.ValretroLogAppend("Start Panels.Model3d Method.")
            Dim still() As String = {"Stack", "Structural Flange", "Dimensions"}
            Eyeshot3D.BuildLayers(still)
            Dim Body = Await Task.Run(Of EntityList)(Function() Entities1(0, 0.5, True, True, True))
            If Body Is Nothing Then Return
            With Eyeshot3D.VPDesign
                .Entities.AddRange(Body)
                Eyeshot3D.Update(UpdateTextArrowSliders)
                ValretroLog.ValretroLogAppend("End Panels.Model3d Method.")
            End With
        End If
    End Sub


    ''' <summary>
    ''' 3D Entities to display stack and flange.  Either toplevel or bottom level.
    ''' </summary>
    ''' <param name="BaseDist">Distance to next flange if both are to be shown one atop the other</param>
    ''' <param name="TextSize"></param>
    ''' <param name="DisplayDimension">Display Dimensions</param>
    ''' <param name="DisplayStack">Display Stack</param>
    ''' <param name="Mate"></param>
    ''' <returns>Entities for the stack and flange</returns>
    Public Function Entities1(BaseDist As Double, TextSize As Double, DisplayDimension As Boolean, DisplayStack As Boolean, Mate As Boolean) As EntityList
        Dim EntList As New EntityList
        Try
            'Stack is not modeled at the linked elevation, but slightly above or below to find the OD
            Dim Ds_ft = FindOD(Elevation, 3).Feet
            Dim Ts_ft = FindThk(Elevation, False, 0.25).Feet

            Dim rs_ft = Ds_ft / 2

            Dim FOD As Double = FlangeOD.Inches.Value
            Dim FBC As Double = FlangeBCD.Inches.Value
            ' Returns Nothing rather than an empty list when the OD or bolt circle is not
            ' positive; ModelBuild tests for Nothing.
            If FOD <= 0 Or FBC <= 0 Then Return Nothing

            'If Mate = false then hide the flange if it's elevation is not the same as the elevation (to mate a full pen / socket, the elevation is the bottom of the upper flange or the top of the lower flange, but not the top of the upper shell. The elevation is in the middle of the full pen shells
            Dim HideFlange As Boolean = Not Mate And Elevation.IsEqual(RiserHt)

            'Draw Stack if option is chosen
            If DisplayStack Then
                ' The stack is drawn upward from the flange over HalfHeightStack, and Mate adds
                ' the same length below.
                Dim Stack = DrawCone(Ds_ft, Ds_ft, Ts_ft, HalfHeightStack, 0,
                                     BaseDist, 0)
                EntList.Add(Stack, "Stack")
                If Mate Then
                    Dim FStack = DrawCone(Ds_ft, Ds_ft, Ts_ft, -HalfHeightStack, 0,
                                          BaseDist, 0)
                    EntList.Add(FStack, "Stack")
                End If
            End If

            ' With the stack shown, the flange sits at the local origin. Otherwise it is placed at
            ' its elevation plus BaseDist.
            Dim newbase As Double = If(DisplayStack, 0, Elevation + BaseDist)
            Dim FlangeSolid As Solid
            ' Compares inches with feet times 12. Outside, the flange runs from the stack OD to
            ' FOD; inside, from the stack ID in to FOD. Holes are drawn 1/8 in over the bolt.
            If FOD > Ds_ft * 12 Then
                FlangeSolid = DrawFlange(FOD / 12, Ds_ft, FBC / 12, NboltValue, (Dbolt.Inches + 0.125) / 12, Tf.Feet,
                                         0, newbase, 0, StraddleCenterlines)
            Else
                FlangeSolid = DrawFlange(Ds_ft - 2 * Ts_ft, FOD / 12, FBC / 12, NboltValue, (Dbolt.Inches + 0.125) / 12,
                                         Tf.Feet, 0, newbase, 0, StraddleCenterlines)
            End If

            'Translate if need a mating flange
            If HideFlange Then FlangeSolid.Translate(0, -Tf.Feet, 0)

            'Draw flange
            EntList.Add(FlangeSolid, "Structural Flange")
            If Mate Then
                If FlangeSolid.BoxSize IsNot Nothing Then
                    ' The mating flange is a copy one thickness below. It is skipped when the
                    ' solid has no bounding box.
                    Dim FlangeClone As Solid = CType(FlangeSolid.Clone, Solid)
                    FlangeClone.Translate(0, -Tf.Feet, 0)
                    EntList.Add(FlangeClone, "Structural Flange")
                End If
            End If

            If IsAngle Then
                'Stiffener angle around the edge (Uses Tf since the angle is the same thickness as the flange
                Dim TfAngle As CommonUnit = Tf.Feet
                ' Inside, the angle sits at the stack ID. Outside, its diameter is the stack OD
                ' plus two angle thicknesses.
                Dim DAngle As Double = If(IsInsideStack, Ds_ft - 2 * Ts_ft, Ds_ft + 2 * TfAngle)
                Dim HAngle As Double = Angle.Feet - Tf.Feet
                Dim zCenter As Double = BaseDist + 0.5 * HAngle + TfAngle
                zCenter = TfAngle
                EntList.Add(DrawCone(DAngle, DAngle, TfAngle, HAngle, 0,
                                     newbase + zCenter, 0), "Structural Flange")
                If Mate Then
                    EntList.Add(DrawCone(DAngle, DAngle, TfAngle, -HAngle, 0,
                                         newbase - zCenter, 0), "Structural Flange")
                End If
            End If

            'Bolt hole angle
            Dim BoltAngle = 2 * Math.PI / NboltValue

            'Draw Gussets
            If IsGusset And Tg.Inches > 0 AndAlso Hg.Inches > 0 Then
                'User has specified to support with gussets and gussets have dimensions
                'Basically create a region and then extrude it and rotate to get the gusset.
                'Check if Angle is tall enough or the top of the angle needs to be rotated/rounded
                'If so, then gusset top will be extended to the angle top and to the outside of the angle to
                'keep it from bucking.
                'First, draw outline of gussets
                'Left side of x axis
                Dim xold1
                ' If the gusset is taller than the angle, its outline starts at the shell face so
                ' it reaches past the angle. Otherwise it starts at the angle's outer face.
                If IsInsideStack Then
                    xold1 = If(IsAngle, If(Hg.Inches > Angle.Inches, rs_ft - Ts_ft, rs_ft - Ts_ft - Tf.Feet), rs_ft - Ts_ft)
                Else
                    xold1 = If(IsAngle, If(Hg.Inches > Angle.Inches, rs_ft, rs_ft + Tf.Feet), rs_ft)
                End If
                Dim xold2
                If IsInsideStack Then
                    xold2 = If(IsAngle, rs_ft - Ts_ft - Tf.Feet, rs_ft - Ts_ft)
                Else
                    xold2 = If(IsAngle, rs_ft + Tf.Feet, rs_ft)
                End If
                Dim XList As New List(Of Double)
                Dim ZList As New List(Of Double)
                XList.Add(xold1)
                ZList.Add(Hg.Feet) 'Ord2

                'Check if top of gusset is above the top of the angle
                If IsAngle And Hg.Inches > Angle.Inches Then
                    ' These two extra points step the outline over the top of the angle.
                    XList.Add(xold1)
                    ZList.Add(Angle.Feet - Tf.Feet) 'Ord2
                    XList.Add(xold2)
                    ZList.Add(Angle.Feet - Tf.Feet) 'Ord2
                End If

                'Bottom Flange
                XList.Add(xold2)
                ' These two points cut a 0.5 in corner off the gusset where it meets the shell and
                ' flange.
                ZList.Add(0.5 / 12)
                XList.Add(xold2 + (If(IsInsideStack, -1, 1) * 0.5 / 12))
                ZList.Add(0)

                'Middle of Flange
                XList.Add(FOD / 24)
                ZList.Add(0)
                ' Repeats the last x, FOD/24, which is the flange radius in feet, so the outline
                ' rises by SFlat at the outer edge.
                XList.Add(XList(XList.Count - 1))
                ZList.Add(SFlat.Feet)
                XList.Add(xold1 + If(IsInsideStack, -1, 1) * SFlat.Feet)
                ZList.Add(ZList(0))

                Dim TList = CreateICurveList(XList.ToArray, ZList.ToArray, 0, XList.Count - 1)

                Dim newloop = New CompositeCurve(TList)
                newloop.Reverse()
                ' Lifts the outline by one flange thickness. The Tg/2 offset together with the -Tg
                ' extrusion centers the plate on its plane.
                newloop.Translate(0, Tf.Feet, Tg.Feet / 2)
                Dim reg As New Region(newloop) 'NOTE: A region is different than a flange plate region.  I guess a region is a collection of enclosed lines in a specific plane.
                'Extrude region, stored the polyface solid and distance to flange bolt centerline.
                Dim FlangeGusset = reg.ExtrudeAsSolid(New Vector3D(0, 0, -Tg.Feet), 0.01)
                If HideFlange Then FlangeGusset.Rotate(PI, Vector3D.AxisX)

                'Create mirror solid and rotate
                Dim FlangeGusset2 As Solid = CType(FlangeGusset.Clone, Solid)
                ' Mirrored copy for the mating flange below.
                FlangeGusset2.Rotate(PI, Vector3D.AxisX)

                'Move to flange liftoff elevation
                FlangeGusset.Translate(0, newbase, 0)
                ' When bolts are on the centerlines, the gussets are turned half a bolt pitch.
                Dim RotateDist = If(StraddleCenterlines, 0, BoltAngleRad / 2)
                FlangeGusset.Rotate(RotateDist, Vector3D.AxisY)
                EntList.Add(FlangeGusset, "Structural Flange")
                FlangeGusset2.Translate(0, newbase, 0)
                FlangeGusset2.Rotate(RotateDist, Vector3D.AxisY)
                If Mate Then EntList.Add(FlangeGusset2, "Structural Flange")
                'Rotate around flange and translate
                For i = 0 To NboltValue - 2
                    Dim newgusset As Entity = CType(FlangeGusset.Clone(), Entity)
                    ' Each copy is turned by a further bolt pitch about the vertical axis.
                    newgusset.Rotate(BoltAngle * (i + 1), Vector3D.AxisY, Point3D.Origin)
                    EntList.Add(newgusset, "Structural Flange")
                    If Mate Then
                        Dim newgusset2 As Entity = CType(FlangeGusset2.Clone(), Entity)
                        newgusset2.Rotate(BoltAngle * (i + 1), Vector3D.AxisY, Point3D.Origin)
                        EntList.Add(newgusset2, "Structural Flange")
                    End If
                Next
            End If
            If DisplayDimension Then
                EntList.AddRange(EntitiesDimensions(TextSize))
            End If
        Catch ex As Exception
            ' Any error is logged, and the entities built so far are returned.
            ValretroLog.ValretroLogAppend("StrucFlange (Exception): " & ex.Message)
        End Try
        Return EntList
    End Function

    ''' <summary>
    ''' Flange Dimensions based upon current StrucFlange selection
    ''' </summary>
    ''' <param name="textSize"></param>
    ''' <returns></returns>
    Private Function EntitiesDimensions(textSize As Double) As EntityList
        Dim ReturnList As New EntityList
        Dim Ds_ft As CommonUnit = FindOD(Elevation, 3).Feet
        Dim arrowsize As Double = ValretroFunctions.Interpolate_LinLin(15, Ds_ft, 2.7, 1.5, 0.3, True)
        Dim ArrowSize2 As Double = ValretroFunctions.Interpolate_LinLin(15, Ds_ft, 2.7, 1.65, 0.4, True)

        Dim ftscalefactor As Double = arrowsize * (2 / 0.3) 'test value
        Dim ftscalefactor2 As Double = ArrowSize2 * (2 / 0.3) 'test value

        'Stack is modeled at the elevation in the middle of the shell
        With ReturnList
            .AddRange(DimFlange(FlangeOD.Inches / 12, Ds_ft, FlangeBCD.Inches / 12, 0, textSize, Riser), "Dimensions")
        End With

        'Cross Section
        Dim VPPlane As Plane = Plane.ZX
        VPPlane.Rotate(PI, Vector3D.AxisZ)
        Dim FrontPlane As Plane = Plane.XY
        FrontPlane.Translate(0, 0, 0 + Hg.Feet)
        FrontPlane.Rotate(PI / 2, Vector3D.AxisZ)

        'Flange OD
        Dim rFOD As Double = 1 * FlangeOD.Inches / 12 / 2
        Dim pFOD2 As New Point3D(rFOD, 0, 0)
        Dim pFOD1 = New Point3D(rFOD, 0 + Tf.Feet, 0)
        Dim pFODtxt = New Point3D(ftscalefactor * 1.1, -0.5, 0)
        Dim lineartFOD = New LinearDim(Plane.YX, pFOD1, pFOD2, pFODtxt, textSize) With {.TextOverride = $"Flange Thk: {Tf.DisplayUnit}"}
        With lineartFOD
            .Rotate(PI, Vector3D.AxisX)
            .Translate(New Vector3D(0, Tf.Feet(), 0))
            .Alignment = Text.alignmentType.MiddleRight
            ReturnList.Add(lineartFOD, "Dimensions")
        End With

        'Bolt Circle Height
        Dim StraddleRoationAngle = If(StraddleCenterlines, BoltAngleRad / 2, 0)
        Dim AngleBetweenBolts = 2 * PI / NboltValue 'rad
        Dim rBCpH As Double = FlangeBCD.Inches() / 24 + ((Dbolt.Inches + 0.125) / 24)
        Dim rBCmH As Double = FlangeBCD.Inches() / 24 - ((Dbolt.Inches + 0.125) / 24)
        Dim pBCpH = New Point3D(rBCpH * Math.Sin(StraddleRoationAngle), 0 + Tf.Feet, rBCpH * Math.Cos(StraddleRoationAngle))
        Dim pBCmH = New Point3D(rBCmH * Math.Sin(StraddleRoationAngle), 0 + Tf.Feet, rBCmH * Math.Cos(StraddleRoationAngle))
        pFODtxt = New Point3D(rBCmH * Math.Sin(StraddleRoationAngle) + 0.25 * ArrowSize2 * 6.666666666666667, 0 + Tf.Feet, 1.05 * rBCmH * Math.Cos(StraddleRoationAngle))
        lineartFOD = New LinearDim(Plane.ZX, pBCmH, pBCpH, pFODtxt, textSize) With {.TextOverride = $"Bot Hole OD: {Dbolt.DisplayUnit}"}
        With lineartFOD
            .Rotate(PI / 2, Vector3D.AxisY)
            .Alignment = Text.alignmentType.MiddleLeft
            ReturnList.Add(lineartFOD, "Dimensions")
        End With

        If IsGusset Then
            'Gusset Height
            pFOD1 = New Point3D(-rFOD, 0 + Tf.Feet + Hg.Feet, 0)
            pFOD2 = New Point3D(-rFOD, 0 + Tf.Feet, 0)
            pFODtxt = New Point3D(-ftscalefactor2, 0 + Hg.Feet / 2, 0)
            lineartFOD = New LinearDim(Plane.YX, pFOD1, pFOD2, pFODtxt, textSize) With {.TextOverride = $"Gus Ht: {Hg.DisplayUnit}"}
            With lineartFOD
                .Rotate(PI, Vector3D.AxisX)
                .Translate(0, 2 * Tf.Feet + Hg.Feet, 0)
                ReturnList.Add(lineartFOD, "Dimensions")
            End With

            'Gusset Thickness (add half of the strag rotation angle and angle between bolts (multiply by the number of bolts that are divisble by 4, and add another half rotation for the gusset thickness). For bolts straddling this works.
            Dim x_gus = FlangeOD.Inches / 24
            pFOD1 = New Point3D(x_gus, 0 + Hg.Feet / 2, Tg.Feet / 2)
            pFOD2 = New Point3D(x_gus, 0 + Hg.Feet / 2, -Tg.Feet / 2)
            pFODtxt = New Point3D(ftscalefactor, 0 + Hg.Feet / 2, 0)

            lineartFOD = New LinearDim(Plane.ZX, pFOD2, pFOD1, pFODtxt, textSize)
            ' Convert.ToInt16 rounds halves to even, so 10 bolts (2.5) give 2, as 8 bolts do. With
            ' straddling and 8 bolts, the dimension turns 90°.
            Dim angletxt As Double = If(StraddleCenterlines, Convert.ToInt16(NboltValue / 4) * AngleBetweenBolts, (Convert.ToInt16(NboltValue / 4) + 0.5) * AngleBetweenBolts)
            lineartFOD.Rotate(angletxt, Vector3D.AxisY)
            lineartFOD.TextOverride = $"Gus Thk: {Tg.DisplayUnit}"
            ReturnList.Add(lineartFOD, "Dimensions")
        End If
        'Number of Bolts
        Dim strText As New String(CType($"Elevation {Unit.Elevation.Flex3.SendStrToForm(Elevation, True, False)} Use ({Str(NboltValue)}) {Dbolt.DisplayUnit} Dia {Matl_Bolt.MatlSpec} Bolts", Char()))
        Dim txtBolts As New Text(Plane.XY, strText, textSize, Text.alignmentType.MiddleCenter) With {.InsertionPoint = New Point3D(0, -HalfHeightStack() * 1.2, 0)}
        ReturnList.Add(txtBolts, "Dimensions")

        'Weld Size
        Dim strText2 As New String(CType($"All fillet welds {Twi.DisplayUnit}", Char()))
        Dim txtWeldSize As New Text(Plane.XY, strText2, textSize, Text.alignmentType.MiddleCenter) With {.InsertionPoint = New Point3D(0, -HalfHeightStack() * 1.2 - textSize * 0.5, 0)}
        ReturnList.Add(txtWeldSize, "Dimensions")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Twice the gusset height in feet, or 1 ft without gussets. It also places the note text below
    ''' the stack.
    ''' </summary>
    Private Function HalfHeightStack() As Double
        Return If(_Hg.Feet > 0, 2 * _Hg.Feet, 1)
    End Function

#End Region

#Region "Save/Retrieve"
    ''' <summary>
    ''' FlangeOD and FlangeBCD are not written. They are rebuilt from the saved radial distances and
    ''' the stack OD.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        StandardFlange.FileIO(prefix)
        ' Key names are the prefix plus a fixed name, so each flange's values are told apart by
        ' its prefix.
        ValretroFileIO.LineIO(prefix & "ELEV", Elevation, 0)
        ValretroFileIO.LineIO(prefix & "NBOLT", _nboltValue, 8)

        Dbolt.Inches.LineIO(prefix & "DBOLT", 0.75)
        Tf.Inches.LineIO(prefix & "TF", 1.0)
        Twi.Inches.LineIO(prefix & "TWINSIDE", 0.25)
        Two.Inches.LineIO(prefix & "TWOUTSIDE", 0.25)
        RadialDistBC.Inches.LineIO(prefix & "RADIALDISTBC", 3)
        RadialDistOD.Inches.LineIO(prefix & "RADIALDISTOD", 3)
        IsInsideStack.All.LineIO(prefix & "IsInsideStack", False)

        IsGusset.All.LineIO(prefix & "GUSSETS", False)
        Hg.Inches.LineIO(prefix & "HG", 6)
        Tg.Inches.LineIO(prefix & "TG", 1)
        SFlat.Inches.LineIO(prefix & "SG", 1)

        Fw.PSI.LineIO(prefix & "FW", 70000)

        ValretroFileIO.LineIO(prefix & "FP", _fpValue, 0.7)
        ValretroFileIO.LineIO(prefix & "K", _kValue, 0.2)

        StraddleCenterlines.All.LineIO(prefix & "StraddleCenterlines", False)
        IsAngle.All.LineIO(prefix & "IsAngle", False)

        Angle.Inches.LineIO(prefix & "Angle", 2)

        Material.FileIO(prefix & "MATL_FLANGE_")
        Matl_Bolt.FileIO(prefix & "MATL_BOLT_")

        Chg_Viewport.FileIO(prefix)
    End Sub
#End Region

#Region "Input Echo"
    Public Function InputEcho(TOCLevel As Integer, Prefix As String, FlgNo As Integer) As ClsOutput_Collection
        'Write out the Flange dimensions
        Dim NewOP As New ClsOutput_Collection

        'Header
        Dim str_Header As String = $"{Prefix}Structural Flange at Elevation {Unit.Elevation.Flex3.SendStrToForm(Elevation, True, True)}"
        NewOP.AddHdr(TOCLevel, str_Header, str_Header, "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        NewOP.AddBlank()

        NewOP.Add(InputEchoBase)

        Return NewOP.With
    End Function
    ''' <summary>
    ''' The image choice matches the key diagram shown on the input form.
    ''' </summary>
    Private Function InputEchoBase() As ClsOutput_Collection
        Dim NewOP As New ClsOutput_Collection
        If IsGusset Then
            If IsAngle Then
                NewOP.AddImage("SF_Side_Gus_Angle", 350, HorizontalAlignment.Center)
            Else
                NewOP.AddImage("SF_Side_Gus", 350, HorizontalAlignment.Center)
            End If
        Else
            If IsAngle Then
                NewOP.AddImage("SF_Side_Angle", 350, HorizontalAlignment.Center)
            Else
                NewOP.AddImage("SF_Side", 350, HorizontalAlignment.Center)
            End If
        End If

        Dim Str_Header As String = $"(Specification = {StandardBtn}, {If(IsGusset, "Gussets", "No Gussets")}, Flange Inside Stack={IsInsideStack.Value})"

        NewOP.AddLine($"Flange Parameters: {Str_Header}", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)

        NewOP.AddEntries2Col({FlangeOD, RadialDistOD, FlangeBCD, Tf, Fyf, Ef})
        NewOP.AddEntries2Col({MatlFlange})
        NewOP.AddBlank()

        If IsGusset Then
            NewOP.AddLine("Gussets:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            NewOP.AddEntries2Col({Hg, Tg, SFlat})
            NewOP.AddBlank()
        End If

        'Bolt Stuff
        NewOP.AddLine($"Bolts: {If(StraddleCenterlines, "(Bolts Straddle Center lines)", "(Bolts on Center Lines)")}", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
        NewOP.AddEntries2Col({Dbolt, Nbolt, Fu, Fby, Fp, Eb, Fw})
        NewOP.AddEntries2Col({MatlBoltParam})
        NewOP.Add({PublicConst.Blank})


        'Weld info
        NewOP.AddLine("Welds:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
        NewOP.AddEntries2Col({Twi, Two, Fw})
        NewOP.Add({PublicConst.Blank})

        Return NewOP.With
    End Function

#End Region

End Class
