' Models a lug that stands vertically on the end of a cylinder, either inside or outside its wall,
' and turns that configuration into 3D drawing entities, dimensions and stress checks. The default
' Loc is "Inside". The lug sits at the origin, and the cylinder axis lies along Z at ZDist, the
' same offset Entities computes as distHole. A second lug is drawn LugSpacing further along Z,
' matching the two load points. Entities is the main drawing entry; it calls the weld,
' stiffener-ring and dimension builders at the shifted centre. StressChecks builds its list once
' and caches it in _StressChecks.
Imports ZalsaDex
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
<Serializable>
Public Class ClsConfig_CylVer
    Inherits LugBase

    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            Return Hl.Inches
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)

        Get
            Return UIEntries_Builder(True, True, True, True, False, True, False)
        End Get
    End Property


    ''' <summary>
    ''' Each setting is stored under the configuration Id, so two lug types sharing one file do not
    ''' collide; the Location entry defaults to "Inside" when absent.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
        Stiffeners.FileIO(prefix)
        AttachCylinder.FileIO(prefix)
        DisableRingCheck.All.LineIO(prefix & "DisableRingCheck", False)
        ValretroFileIO.LineIO(prefix & "Location", _Loc, "Inside")
    End Sub

    Public Overrides Sub Validate()
        ' DisableValidation acts as a re-entrancy guard, because the parent's Validate can call
        ' back into this lug; the flag is cleared only after the base validation finishes.
        If Not DisableValidation Then
            DisableValidation = True
            Parent?.Validate
            Validate_Lug_PltPar()
            MyBase.Validate()
            DisableValidation = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the welds from the parallel-plate lug model, which matches the analysis type set in
    ''' the constructor.
    ''' </summary>
    Public Overrides Default ReadOnly Property Welds_Lug(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Return Me.Welds_PltPar(CenterPoint)
        End Get
    End Property

    Public Sub New()
        GridSelectItem = New GridSelectImageSettings With {.Text = "Cylinder Vertical",
            .ToolTip = "Lug Oriented vertically and attached to the end of the cylinder and extending beyond the end of the cylinder.",
            .ImageSource = "/Resources/Config/Lug_Cylinder_Vertical.png"}
        Id = "Lug_Cylinder_Vertical"
        SoloPostID = 1
        AnalysisType = LugAnalysisTypes.PltPar
        AttachmentType = "Cylinder"
        AttachCylinder = New ClsAttachCylinder(False, False)

        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)
        IsLapTypeLug = True

        LocDesc = "Lug Location On Cylinder"

        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property Entities_Welds(CenterPoint As Point3D) As EntityList

        Get

            Dim entities As EntityList = New EntityList
            Try

                ' If any weld fails to build, the catch returns the welds already collected
                ' instead of raising an error.
                For Each Item As ClsSweep In Me.Welds_Lug(CenterPoint)
                    'All Welds on the Lug
                    For Each sweepItem In Item.SweepsList()


                        'Welds on the inside or outside of the lug:
                        If sweepItem.BoxMin.Z <= 0 AndAlso Loc = "Outside" Or (sweepItem.BoxMin.Z > 0 AndAlso Loc = "Inside") Then
                            'Mirror the weld across the plane through the center point normal to the Z-Axis
                            sweepItem = Eyeshot_Methods.MirrorEntity(New Plane(CenterPoint, Vector3D.AxisZ), sweepItem)

                        End If

                        entities.Add(sweepItem, "Welds")
                    Next
                Next
                Return entities
            Catch ex As Exception
                Return entities
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Outside, the second lug is one outer diameter plus one plate thickness away; for example,
    ''' Dcyl 20 and T 1 give 21, twice the 10.5 centre offset used by Entities. Inside, the spacing
    ''' starts from the inner diameter and subtracts twice ArcDrop for the half width and one plate
    ''' thickness.
    ''' </summary>
    Private ReadOnly Property LugSpacing() As Double
        Get
            If Loc = "Outside" Then
                Return Dcyl.Inches + T.Inches
            Else
                Dim Ipcyl As Double = (Dcyl.Inches - 2 * Tcyl.Inches)
                Return Ipcyl - ValretroFunctions.ArcDrop(Ipcyl, W1.Inches.Value / 2) * 2.0 - T.Inches
            End If
        End Get
    End Property
    Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double, Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D, LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList

        ' With no loads and no lifting system, nothing is drawn.
        If Not Loads.IsLoad And Not IsLiftSys Then Return New EntityList

        Dim result As EntityList = New EntityList

        Try
            Dim baseList As EntityList = MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions)
            result.AddRange(baseList)

            'Insert Cylinder
            Dim lstg As List(Of ICurve) = Eyeshot_Methods.Create_Geometry_Cylinder(Dcyl.Inches, Tcyl.Inches, Cyl_Len)
            ' The cylinder wall profile is revolved a full turn about Y, so the cylinder axis runs
            ' along Y before it is moved.
            Dim Sltg As Solid = New Region(New CompositeCurve(lstg)).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 100, 0.05)

            ' distHole is the Z distance from the lug to the cylinder axis. Outside, with Dcyl 20
            ' and T 1, it is 10 + 0.5 = 10.5. Inside, with Dcyl 20, Tcyl 1 and W1 8, R is 9, the
            ' chord half width is 4, sqrt(81 - 16) ≈ 8.062, and subtracting 0.5 gives about 7.562,
            ' the plate mid-plane where its corners meet the inner wall.
            Dim distHole As Double
            If Loc = "Outside" Then
                distHole = Dcyl.Inches / 2 + T.Inches / 2
            Else
                Dim R As Double = Dcyl.Inches / 2 - Tcyl.Inches
                Dim halfWidth As Double = W1.Inches.Value / 2
                distHole = Math.Pow(Math.Pow(R, 2) - Math.Pow(halfWidth, 2), 0.5) - T.Inches / 2
            End If
            ' The cylinder is dropped by Hl plus half its length, so its top end lies at the lug
            ' base below the hole, and it is shifted along Z onto its axis.
            Sltg.Translate(New Vector3D(0, -Hl.Inches - Cyl_Len() / 2, distHole))
            result.Add(Sltg, "Attachment")

            ' A clone is used so the shared HoleCenterPoint is not moved when the second lug's
            ' centre is offset.
            Dim ctr As Point3D = CType(HoleCenterPoint.Clone, Point3D)
            ctr.Z += LugSpacing
            result.AddRange(Entities_Lug(ctr), "Lug")
            result.AddRange(Entities_Welds(ctr), "Welds")
            result.AddRange(Entities_Shackle(ctr, 0), "Shackle")
            result.AddRange(Entities_Cheek(ctr), "Cheek Plates")
            ' Stiffener rings are centred on the cylinder axis at distHole, not at the shifted lug
            ' centre.
            result.AddRange(Me.EntitiesStiffenerRing(distHole), "Stiffeners")
            If ShowDimensions Then
                result.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))
            End If

            Return result
        Catch ex As Exception
            Return result
        End Try
    End Function

    ''' <summary>
    ''' Each stiffener rectangle with positive width and height is moved radially out by the
    ''' cylinder radius and revolved about Y into a full ring. On any exception an empty list is
    ''' returned, not a partial one.
    ''' </summary>
    Public Function EntitiesStiffenerRing(Dist As Double) As EntityList

        Try
            Dim entities As New EntityList()

            If IsStiff Then

                Dim LsLoc As Integer = 1
                Dim xcyl As Double = Dcyl.Inches / 2
                Dim rCol As ClsRectangle_Collection = Stiffeners.RectangleCol(False)
                Dim MaxX As Double = rCol.YList().Max
                For Each obj As ClsRectangle In rCol.Where(Function(x) x.Dx > 0 And x.Dy > 0)
                    Dim Pt1 As New Point3D(xcyl + LsLoc * (obj.Xc - obj.Dx / 2), obj.Yc - obj.Dy / 2, 0)
                    Dim Pt2 As New Point3D(xcyl + LsLoc * (obj.Xc + obj.Dx / 2), obj.Yc - obj.Dy / 2, 0)
                    Dim Pt3 As New Point3D(xcyl + LsLoc * (obj.Xc + obj.Dx / 2), obj.Yc + obj.Dy / 2, 0)
                    Dim Pt4 As New Point3D(xcyl + LsLoc * (obj.Xc - obj.Dx / 2), obj.Yc + obj.Dy / 2, 0)
                    Dim lp As LinearPath = New LinearPath(New Point3D() {Pt1, Pt2, Pt3, Pt4, Pt1})
                    Dim StiffenerSolid As Solid = New Region(lp).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
                    ' Rings drop below the lug base by Hl, then Ls, then the largest value in the
                    ' rectangle Y list, and are moved onto the cylinder axis at Dist.
                    StiffenerSolid.Translate(0, -Hl.Inches - Ls.Inches - MaxX, Dist)
                    entities.Add(StiffenerSolid, "Stiffeners")
                Next
            End If

            Return entities
        Catch ex As Exception
            Return New EntityList
        End Try
    End Function


    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As EntityList

        Dim entities As EntityList = New EntityList
        Try
            Dim LugShift_Temp = LugShiftRotate
            ' The dimension transform is pushed along Z by twice ZDist before the base and Hl
            ' dimensions are built.
            LugShift_Temp.Z += 2 * ZDist.Feet
            entities.AddRange(MyBase.Entities_Dimension(LugShift_Temp, Chg_vpLug, TextSize))
            entities.AddRange(Me.Entities_Dimension_Hl(Me.HoleCenterPoint, LugShift_Temp, TextSize), "Dimensions")

            Dim rCol As ClsRectangle_Collection = Stiffeners.RectangleCol(False)
            'Note: Dimensions are created from the location from the Lug, varies based on location of dimension
            Dim MaxX As Double = rCol.XList().Max
            Dim MinX As Double = rCol.XList().Min
            ' ExtWidth is the full X extent of the stiffener section; for example, MaxX 3 and MinX
            ' -2 give 5. It scales the dimension and note offsets.
            Dim ExtWidth As Double = MaxX + Math.Abs(MinX)

            If Stiffeners.IsStiff Then

                ' The reference point lies at the lug base (hole Y minus Hl) and at minus the
                ' midpoint between the two lugs in Z.
                Dim pt As New Point3D(HoleCenterPoint.X, HoleCenterPoint.Y - Hl.Inches, -(HoleCenterPoint.Z + LugSpacing / 2))
                entities.Add(DimensionVertical.Create(Plane.XY, New Point3D(pt.X + Dcyl.Inches / 2, pt.Y, pt.Z), New Point3D(pt.X + Dcyl.Inches / 2, pt.Y - Ls.Inches, pt.Z),
                                                      Ls.DisplayUnit, Unit.Length.In_mm, "Ls", LugShiftRotate, TextSize, ExtWidth * 5 / 1.5, False, True), "Dimensions")
                ' Only the three listed stiffener types get extra notes or dimensions; any other
                ' type gets just the Ls dimension.
                Select Case Stiffeners.StiffType
                    Case "Flat Bar(s)"

                        FlatThkDep(entities, pt, LugShiftRotate, TextSize)
                    Case "Structural Shape"
                        ShapeNotes(entities, TextSize, pt, ExtWidth)
                    Case "Custom"
                        CustomNotes(entities, TextSize, pt, ExtWidth)
                End Select
            End If

            Return entities
        Catch ex As Exception
            Return entities
        End Try
    End Function
    Private Sub CustomNotes(entityList As EntityList, TextSize As Single, CylinderCenter As Point3D, Depth As Double)
        ' Places the custom-shape label at the cylinder's outer radius, at Z equal to the lug
        ' spacing.
        Dim NotesText As String = String.Format("Stiffener is a Custom {0}", Stiffeners.CustomShape)
        Dim Txt As New devDept.Eyeshot.Entities.Text(Plane.XY, NotesText, TextSize, devDept.Eyeshot.Entities.Text.alignmentType.TopLeft) With {
                        .InsertionPoint = New Point3D(CylinderCenter.X + Dcyl.Inches / 2, CylinderCenter.Y, LugSpacing)}
        entityList.Add(Txt, "Dimensions")
    End Sub
    Private Sub ShapeNotes(entityList As EntityList, TextSize As Single, CylinderCenter As Point3D, Depth As Double)
        ' The label is offset one unit right of half the lug width and one unit up from the
        ' reference point.
        Dim NotesText As String = String.Format("Stiffener is a {0} {1}", Stiffeners.Size, Stiffeners.Shape)
        Dim Txt As New devDept.Eyeshot.Entities.Text(Plane.XY, NotesText, TextSize, devDept.Eyeshot.Entities.Text.alignmentType.TopLeft) With {
                        .InsertionPoint = New Point3D(CylinderCenter.X + W1.Inches / 2 + 1, CylinderCenter.Y + 1, LugSpacing)}
        entityList.Add(Txt, "Dimensions")
    End Sub
    Private Sub FlatThkDep(entityList As EntityList, CylinderCenter As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single)
        ' Ts is dimensioned at the cylinder's +X edge, directly below the Ls span. Ds is
        ' dimensioned outward from the -X edge at the bottom of the flat bar.
        entityList.Add(DimensionVertical.Create(Plane.XY, New Point3D(CylinderCenter.X + Dcyl.Inches / 2, CylinderCenter.Y - Ls.Inches, CylinderCenter.Z), New Point3D(CylinderCenter.X + Dcyl.Inches / 2, CylinderCenter.Y - Ls.Inches - Stiffeners.FlatThk.Inches, CylinderCenter.Z),
                                            CDbl(Stiffeners.FlatThk.Inches), Unit.Length.In_mm, "Ts", LugShiftRotate, CSng(TextSize), CDbl(Stiffeners.FlatDepth.Inches) * 3,
                                            False, True), "Dimensions")
        entityList.Add(DimensionHorizontal.Create(Plane.XY,
                                                  New Point3D(CylinderCenter.X - Dcyl.Inches / 2, CylinderCenter.Y - Ls.Inches - Stiffeners.FlatThk.Inches, CylinderCenter.Z),
                                                  New Point3D(CylinderCenter.X - Dcyl.Inches / 2 - Stiffeners.FlatDepth.Inches, CylinderCenter.Y - Ls.Inches - Stiffeners.FlatThk.Inches, CylinderCenter.Z),
                                                  CDbl(Stiffeners.FlatDepth.Inches),
                                                  Unit.Length.In_mm, "Ds",
                                                  LugShiftRotate, CSng(TextSize), CDbl(Stiffeners.FlatDepth.Inches) * 2, False, False, False, True),
                     "Dimensions")
    End Sub

    Public Overrides ReadOnly Property VectorOriginToCylinderCenterline As Vector3D
        Get
            Return New Vector3D(0, 0, ZDist.Inches())
        End Get
    End Property


    Public Overrides ReadOnly Property LoadPoints As IEnumerable(Of Point3D)
        Get
            ' There are two load points, one per lug; the second sits at twice ZDist, on the far
            ' side of the cylinder axis.
            Return New List(Of Point3D) From {New Point3D(0, 0, 0),
            New Point3D(0, 0, 2 * ZDist.Inches)}
        End Get
    End Property

    ''' <summary>
    ''' Uses the same formulas as distHole in Entities, but computes in feet and returns a length
    ''' object.
    ''' </summary>
    Private Function ZDist() As Units.Length
        If Loc = "Inside" Then
            Dim R1 As Double = (Dcyl.Feet - 2 * Tcyl.Feet) / 2
            Dim y As Double = W1.Feet * (1 / 2)
            Return Units.Length.From.Feet(Math.Pow(Math.Pow(R1, 2) - Math.Pow(y, 2), 0.5) - T.Feet / 2)
        Else
            Return Units.Length.From.Feet(Dcyl.Feet / 2 + T.Feet / 2)
        End If
    End Function
    Public Overrides ReadOnly Property StackRotation As Vector3D
        Get
            Return New Vector3D(0, 0, -90)
        End Get
    End Property

    ''' <summary>
    ''' Effective shell length over the ring: half of Le plus Ls, capped at half of Le. With Le 10,
    ''' an Ls of 3 gives 5 + 3 = 8, and an Ls of 8 gives 5 + 5 = 10. Without a stiffener, the full
    ''' Le is used.
    ''' </summary>
    Private Function Le1() As Units.Length

        'Length of the Shell over the Stiffener Ring.
        Le()
        If IsStiff Then
            Return New Units.Length(Me, Html.Subscript("L", "e1"), String.Format("{0}/2+Min({1}, {2}/2)", Le, Stiffeners.Ls, Le)) With {
                                    .SetDefaultValue = Units.Length.From.Inches(Le.Inches / 2 + Math.Min(Stiffeners.Ls.Inches, Le.Inches / 2))}
        Else
            Return New Units.Length(Me, Html.Subscript("L", "e1"), String.Format("No Stiff Ring so Use {0}", Le)) With {
                                    .SetDefaultValue = Units.Length.From.Inches(Le.Inches)}
        End If
    End Function
    Private Function RingRectangles() As ClsRectangle_Collection
        Dim r As New ClsRectangle_Collection
        'Use Shell Thickness for Ring length area
        r.AddRect("Shell", Tcyl.Inches, Le1.Inches, Tcyl / 2, -Le1.Inches() / 2, 0.0, True, 0.0)
        'Stiffener Rectangles
        If IsStiff Then r.AddRange(Stiffeners.RectangleCol(True))
        ' Analyze is called after every rectangle is added, so the result covers the combined
        ' shell-plus-stiffener section.
        r.Analyze()
        Return r

    End Function
    Private Function RingParameters() As Entries
        Dim r As New Entries
        r.Add(Le)
        r.Add(Le1)
        Return r
    End Function
    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            ' Checks are built only when the cache is empty; later calls return the same list.
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks

                If Not DisableRingCheck Then
                    Dim codaVert As New ClsStressCheckCollection
                    For Each beta As ClsPtLoad In Loads
                        ' The ring force is twice each load's Fx; for example, Fx of 5 kips gives
                        ' F of 10 kips, with one ring check per load.
                        Dim F As New Units.Force(Me, "F", String.Format("Ring Force: 2•{0}", beta.Fx)) With {
                            .SetDefaultValue = Units.Force.From.Kips(2 * beta.Fx.Kips), .SetDefaultKipKN = True}
                        codaVert.Add(New ClsRingTwoLoadsAtAngle(Me, beta, WorstCases, "Stiffening Ring Stress", F, RingRectangles, RingParameters))
                    Next
                    _StressChecks.Add(codaVert)
                End If

                ' Local stress checks are added last, after the optional ring checks.
                AddCheckLocalStress(_StressChecks)
            End If

            Return _StressChecks
        End Get
    End Property
End Class
