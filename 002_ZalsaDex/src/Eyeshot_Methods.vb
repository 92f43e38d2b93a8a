Imports System
Imports System.Windows
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media
Imports devDept.Eyeshot.Translators

Public Module Eyeshot_Methods

#Region "Appearance"

    ''' <summary>
    ''' Convenience class to collect System.Windows.Media.Color background settings together from the local and user configuration files
    ''' </summary>
    Public Structure Backgrounds

        Private Shared ReadOnly Category As String = "BackgroundColors"

        Public Shared ReadOnly Top As New Setting(Category, "TopColor", "-6768178")
        Public Shared ReadOnly Intermediate As New Setting(Category, "IntColor", "-1")
        Public Shared ReadOnly Bottom As New Setting(Category, "BottomColor", "-6768178")
        Public Shared ReadOnly Position As New Setting(Category, "IntPosition", "0.2")

    End Structure

    Public Property ColorBackgroundTop As Color = Color.FromArgb(255, 152, 185, 206)
    Public Property ColorBackgroundBot As Color = Color.FromArgb(255, 255, 255, 255)
    Public Property ColorBackgroundInt As Color = Color.FromArgb(255, 152, 185, 206)

    ''' <summary>
    ''' Each read builds a new brush from the current colour.
    ''' </summary>
    Public ReadOnly Property BrushBackgroundTop As Brush
        Get
            Return WPFEyeShot.ToBrush(ColorBackgroundTop)
        End Get
    End Property

    Public ReadOnly Property BrushBackgroundBot As Brush
        Get
            Return WPFEyeShot.ToBrush(ColorBackgroundBot)
        End Get
    End Property

    Public ReadOnly Property BrushBackgroundInt As Brush
        Get
            Return WPFEyeShot.ToBrush(ColorBackgroundInt)
        End Get
    End Property

    Private _ColorBackgroundIntPos As Double = 0.2

    Public Property ColorBackgroundIntPos As Double
        Get
            Return _ColorBackgroundIntPos
        End Get
        Set(value As Double)
            ' Values outside 0 to 1 are ignored and the previous position is kept.
            If value >= 0 AndAlso value <= 1 Then
                _ColorBackgroundIntPos = value
            End If
        End Set
    End Property

    Public Sub SetBackgroundColors(vpd As Design)
        With vpd
            .ActiveViewport.Background.StyleMode = devDept.Graphics.backgroundStyleType.CubicGradient
            .ActiveViewport.Background.TopColor = BrushBackgroundTop
            .ActiveViewport.Background.BottomColor = BrushBackgroundBot
            .ActiveViewport.Background.IntermediateColor = BrushBackgroundInt
            .ActiveViewport.Background.IntermediateColorPosition = ColorBackgroundIntPos
            ' Recompiles the UI elements so the changed background takes effect.
            .CompileUserInterfaceElements()
        End With
    End Sub

#End Region 'Appearance

#Region "EntityAdjustment"

    ''' <summary>
    ''' Adjust an entity function using defined point3D translation values and rotation information
    ''' </summary>
    ''' <param name="Ent">Entity to adjust</param>
    ''' <param name="X">x translation from input point</param>
    ''' <param name="Y">y translation from input point</param>
    ''' <param name="Z">z translation from input point</param>
    ''' <param name="rX">x rotation from input point</param>
    ''' <param name="rY">y rotation from input point</param>
    ''' <param name="rZ">z rotation from input point</param>
    ''' <param name="Local_Rotate_Point">location to use as the base for the translation/rotation planes, allows for items to be rotated even if the base location is not zeroed out</param>
    ''' <param name="Rotate_Angle">angle to rotate the item in current position by</param>
    ''' <param name="Rotate_Vector">vector to use as the base of the Rotate_Angle</param>
    ''' <param name="Rotation_Pt">location to use as the base of the Rotate vector rotation</param>
    Public Sub Entity_Adjust(ByRef Ent As Entity, X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double, Local_Rotate_Point As Point3D, Rotate_Angle As Double, Rotate_Vector As Vector3D, Rotation_Pt As Point3D)
        Dim AdjFlag As Boolean = False
        If X.IsNotZero Then
            AdjFlag = True
        End If
        If Y.IsNotZero Then
            AdjFlag = True
        End If
        If Z.IsNotZero Then
            AdjFlag = True
        End If
        If rX.IsNotZero Then
            AdjFlag = True
        End If
        If rY.IsNotZero Then
            AdjFlag = True
        End If
        If rZ.IsNotZero Then
            AdjFlag = True
        End If
        If Rotate_Angle.IsNotZero Then
            AdjFlag = True
        End If

        ' Transforms are applied only when at least one value is non-zero. The order is X, Y, Z
        ' rotations about Local_Rotate_Point, then the translation in world axes, then
        ' Rotate_Angle about Rotation_Pt. Changing the order moves the result.
        If AdjFlag Then
            Ent.Rotate(rX * Math.PI / 180, Vector3D.AxisX, Local_Rotate_Point)
            Ent.Rotate(rY * Math.PI / 180, Vector3D.AxisY, Local_Rotate_Point)
            Ent.Rotate(rZ * Math.PI / 180, Vector3D.AxisZ, Local_Rotate_Point)
            Ent.Translate(X, Y, Z)
            Ent.Rotate(ValretroFunctions.DegToRad(Rotate_Angle), Rotate_Vector, Rotation_Pt)
        End If
    End Sub

    ''' <summary>
    ''' Adjust an entity using a transformation that has items X, Y, Z, RX, RY, and RZ and a direct vector and angle
    ''' </summary>
    ''' <param name="Ent">Entity to adjust</param>
    ''' <param name="Transformation">Transformation data for the object</param>
    ''' <param name="Rotate_Angle">angle to rotate the item in current position by</param>
    ''' <param name="Rotate_Vector">vector to use as the base of the Rotate_Angle</param>
    Public Sub Entity_Adjust(ByRef Ent As Entity, Transformation As ClsEntityTransformation,
                         Rotate_Angle As Double, Rotate_Vector As Vector3D)

        Dim AdjFlag As Boolean = False
        With Transformation
            If .X.IsNotZero Then
                AdjFlag = True
            End If
            If .Y.IsNotZero Then
                AdjFlag = True
            End If
            If .Z.IsNotZero Then
                AdjFlag = True
            End If
            If .RX.IsNotZero Then
                AdjFlag = True
            End If
            If .RY.IsNotZero Then
                AdjFlag = True
            End If
            If .RZ.IsNotZero Then
                AdjFlag = True
            End If

            ' Rotations here have no centre, so they turn about the origin. Rotate_Angle does not
            ' set AdjFlag, so an angle alone on a zero transformation leaves the entity unchanged.
            If AdjFlag Then
                Ent.Rotate(.RX * Math.PI / 180, Vector3D.AxisX)
                Ent.Rotate(.RY * Math.PI / 180, Vector3D.AxisY)
                Ent.Rotate(.RZ * Math.PI / 180, Vector3D.AxisZ)
                Ent.Translate(.X, .Y, .Z)
                ' The extra rotation is skipped when the vector is Nothing or the angle is zero.
                If Rotate_Angle.IsNotZero And Rotate_Vector IsNot Nothing Then
                    Ent.Rotate(ValretroFunctions.DegToRad(Rotate_Angle), Rotate_Vector)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' creates a mirror of a surface or solid entity
    ''' </summary>
    ''' <param name="plane">the mirror plane to use for the geometry</param>
    ''' <param name="ent">the entity to mirror</param>
    ''' <returns>an entity that is a mirror of the input entity, or NOTHING if the input entity is not a Surface or Solid</returns>
    Public Function MirrorEntity(Of T As Entity)(plane As Plane, ent As T) As T
        ' Returns Nothing when plane is Nothing or the entity is neither a Surface nor a Solid.
        If plane Is Nothing OrElse Not ent.IsType(Of Surface, Solid) Then Return Nothing

        Dim mirror As New Mirror(plane)
        ' The clone is mirrored, so the input entity keeps its position.
        Dim mirrorEnt As T = DirectCast(ent.Clone, T)
        mirrorEnt.TransformBy(mirror)
        Return mirrorEnt
    End Function

    Public Sub MirrorEntities(plane As Plane, entList As IList(Of Entity))
        Try
            If entList Is Nothing Then Return
            entList.Where(Function(entity) entity.IsType(Of Surface, Solid)).ToList.ForEach(
                Sub(entity)
                    ' Each mirrored copy is added to the same list that holds the originals.
                    entList.Add(Eyeshot_Methods.MirrorEntity(plane, entity))
                End Sub)
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"MirrorEntities Error: {ex.Message}", False)
        End Try
    End Sub
#End Region 'Entity Adjustment

#Region "File_Methods"

    Public Sub Export3DModel(ByVal vpd As Design)
        Try
            Dim saveFile As New SaveFileDialog
            With saveFile
                .Filter = "WaveFront OBJ (*.obj)|*.obj|Stereolithography (*.stl)|*.stl|WebGL (*.html)|*.html|STandard for the Exchange of Product (*.step)|*.step|Initial Graphics Exchange Specification (*.iges)|*.iges"
                .FilterIndex = 1
                .AddExtension = True
                .CheckPathExists = True
            End With
            Dim saveAnswer As DialogResult = saveFile.ShowDialog()

            If saveAnswer = Windows.Forms.DialogResult.OK Then
                Dim writeTask As WriteFileAsync

                ' The writer is chosen from the typed extension, not the filter index. Any other
                ' extension shows a message and writes nothing.
                Select Case System.IO.Path.GetExtension(saveFile.FileName).ToUpper
                    Case Is = ".OBJ"
                        Dim writeParam As New WriteParamsWithMaterials(vpd, False, False)
                        writeTask = New WriteOBJ(writeParam, saveFile.FileName)
                    Case Is = ".STL"
                        ' STL, WebGL, STEP and IGES are written in feet.
                        Dim writeParam As New WriteParamsWithUnits(vpd.Entities, vpd.Layers, Nothing, linearUnitsType.Feet, False)
                        writeTask = New WriteSTL(writeParam, saveFile.FileName, False)
                    Case Is = ".HTML"
                        Dim writeParam As New WriteParamsWithMaterials(vpd.Entities, vpd.Layers, Nothing, Nothing, linearUnitsType.Feet, False)
                        writeTask = New WriteWebGL(writeParam, saveFile.FileName, False, Nothing, Nothing)
                    Case Is = ".STEP"
                        Dim writeParam As New WriteParamsWithUnits(vpd.Entities, vpd.Layers, Nothing, linearUnitsType.Feet, False)
                        writeTask = New WriteSTEP(writeParam, saveFile.FileName)
                    Case Is = ".IGES"
                        Dim writeParam As New WriteParamsWithUnits(vpd.Entities, vpd.Layers, Nothing, linearUnitsType.Feet, False)
                        writeTask = New WriteIGES(writeParam, saveFile.FileName)
                    Case Else
                        ValretroBox.Show("A valid export type was not selected, no export file was created.  Please try again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                        Return
                End Select

                ' StartWork runs the writer on the design. The catch below covers only the dialog
                ' and writer setup.
                vpd.StartWork(writeTask)
            End If
        Catch ex As Exception
            ValretroBox.Show("Failed to Save File.  Please try again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

#End Region 'File_Methods

#Region "Generate_Image"
    Sub SaveEyeshotToImage(ByVal vpd As Design)
        Try
            Dim saveFileDialog1 As New SaveFileDialog()

            saveFileDialog1.InitialDirectory = "."
            saveFileDialog1.Filter = "Bitmap (*.bmp)|*.bmp|Portable Network Graphics (*.png)|*.png|Windows metafile (*.wmf)|*.wmf|Enhanced Windows Metafile (*.emf)|*.emf"
            ' Filter index 2 makes PNG the default type.
            saveFileDialog1.FilterIndex = 2
            saveFileDialog1.AddExtension = True
            saveFileDialog1.CheckPathExists = True

            If (saveFileDialog1.ShowDialog() = DialogResult.OK) Then
                Select Case System.IO.Path.GetExtension(saveFileDialog1.FileName).ToUpper
                    Case Is = ".BMP"
                        vpd.WriteToFileRaster(2, saveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                    Case Is = ".PNG"
                        vpd.WriteToFileRaster(2, saveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Png)
                    Case Is = ".WMF"
                        vpd.WriteToFileRaster(2, saveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Wmf)
                    Case Is = ".EMF"
                        vpd.WriteToFileRaster(2, saveFileDialog1.FileName, System.Drawing.Imaging.ImageFormat.Emf)
                    Case Else
                        ValretroBox.Show("A valid image type was not selected, no image file was created.  Please try again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                End Select
            End If
        Catch ex As Exception
            ValretroBox.Show("Failed to Save File.  Please try again.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
        End Try
    End Sub

#End Region 'Generate_Image

#Region "Geometry_Calculations"

    Public Function EyeshotModelMaxDim(vpd As Design, Axis As String, ExcludedLayers As IEnumerable(Of String)) As Double
        If Not vpd.IsLoaded Then
            ' Before the design is loaded there is no geometry to measure, so a fixed 10 is
            ' returned.
            Return 10
        End If
        ' Only layers that are visible and named in ExcludedLayers are hidden, so the bounding box
        ' ignores them. The same list is shown again afterwards, and layers that were already
        ' hidden stay hidden.
        Dim allLayers = vpd.Layers.Where(Function(x) x.Visible AndAlso x.Name.In(ExcludedLayers)).ToList
        allLayers.ForEach(Sub(x) x.Visible = False)
        vpd.UpdateBoundingBox()
        Dim MaxDim As Double
        With vpd.Entities.BoxSize
            ' Any axis other than x, y or z, case-insensitive, gives the largest box side.
            Select Case Axis.ToLower
                Case "y"
                    MaxDim = vpd.Entities.BoxSize.Y
                Case "z"
                    MaxDim = vpd.Entities.BoxSize.Z
                Case "x"
                    MaxDim = vpd.Entities.BoxSize.X
                Case Else
                    MaxDim = vpd.Entities.BoxSize.Max
            End Select
        End With
        allLayers.ForEach(Sub(x) x.Visible = True)
        vpd.UpdateBoundingBox()

        ' An infinite box size is reported as 1 so callers get a finite value.
        If Double.IsInfinity(MaxDim) Then Return 1
        Return MaxDim
    End Function

    ''' <summary>
    ''' Every breach and nozzle whose elevation falls in range and whose size values are all
    ''' non-zero is cut from e. Any separate pieces the cut returns go back through this method, so
    ''' each piece is checked against every opening, and each piece adds itself to EntList.
    ''' </summary>
    Public Sub AddButRemoveBreachAndNozzle(e As Entities.Solid, EntList As EntityList, Breach_Col As ClsBreach_Collection, Noz_Col As ClsNozzle_Collection, Elev_Bot As Double, Elev_Top As Double, layerName As String, Optional Adjust As ClsEntitiesAdjust = Nothing)
        'Remove the nozzles/breaches if any:
        If Breach_Col IsNot Nothing Then
            For Each Breach In Breach_Col.Where(Function(x) x.In_Elev_Range(Elev_Bot, Elev_Top) And x.Width.IsNotZero And x.Height.IsNotZero And x.Projection.IsNotZero And x.Thickness.IsNotZero)
                If Adjust IsNot Nothing Then
                    Breach.LinerIndex = Adjust.Index
                End If

                Dim breachRegion As Region

                If Breach.IsRound Then
                    breachRegion = Region.CreateCircle(Breach.Width.Feet / 2)
                Else
                    breachRegion = Region.CreateRectangle(Breach.Width.Feet, Breach.Height.Feet, True)
                End If

                ' Each opening is drawn in the XY plane at the origin. It is tilted about X, then
                ' turned about Y by its orientation plus a quarter turn, and finally raised to its
                ' elevation plus RefElevs.Elev_Adj. This order must stay as it is, because the
                ' rotations do not commute.
                breachRegion.Rotate(Breach.Tilt.Radians, Vector3D.AxisX)
                breachRegion.Rotate(Math.PI / 2 + Breach.Orientation.Radians, Vector3D.AxisY)
                breachRegion.Translate(0, Breach.Elevation + RefElevs.Elev_Adj, 0)
                Dim NewSolids(-1) As Solid

                e.ExtrudeRemove(breachRegion, Breach.Projection_CtrLine, 0.001, NewSolids)
                If NewSolids IsNot Nothing Then
                    For Each sld As Solid In NewSolids
                        ' The recursive calls pass no Adjust, so LinerIndex is only assigned on
                        ' the first pass.
                        AddButRemoveBreachAndNozzle(sld, EntList, Breach_Col, Noz_Col, Elev_Bot, Elev_Top, layerName)
                    Next
                End If
            Next
        End If
        If Noz_Col IsNot Nothing Then
            For Each Nozzle In Noz_Col.Where(Function(x) x.In_Elev_Range(Elev_Bot, Elev_Top) And x.T.Inches > 0 And x.Dact.Inches > 0 And x.Projection.Inches > 0)
                If Adjust IsNot Nothing Then
                    Nozzle.LinerIndex = Adjust.Index
                End If

                Dim noz As Region = Region.CreateCircle(Nozzle.Dact.Feet / 2)
                noz.Rotate(Nozzle.Tilt.Radians, Vector3D.AxisX)
                noz.Rotate(Math.PI / 2 + Nozzle.Orientation.Radians, Vector3D.AxisY)
                noz.Translate(0, Nozzle.Elevation + RefElevs.Elev_Adj, 0)
                Dim NewSolids(-1) As Solid
                e.ExtrudeRemove(noz, Nozzle.Projection_CtrLine, 0.001, NewSolids)
                If NewSolids IsNot Nothing Then
                    For Each sld As Solid In NewSolids
                        AddButRemoveBreachAndNozzle(sld, EntList, Breach_Col, Noz_Col, Elev_Bot, Elev_Top, layerName)
                    Next
                End If
            Next
        End If
        ' e is added only after every cut has been applied to it, so the list holds the opened
        ' solid.
        EntList.Add(e, layerName)
    End Sub

    ''' <summary>
    ''' Use Eyeshot to generate a 3D solid cone section with the nozzles and breaches removed
    ''' </summary>
    ''' <returns>Entity list holding the cone</returns>
    Public Function DrawCone(ODtop_ft As Double, ODbot_ft As Double, Thk_ft As Double, Ht_ft As Double, dx_ft As Double, dy_ft As Double, dz_ft As Double,
                             Elev_Adj As Double, Breach_Col As ClsBreach_Collection, Noz_Col As ClsNozzle_Collection, LayerName As String, Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Try
            Dim EntList As New EntityList
            ' A near-zero thickness becomes 1/48 ft (0.25 in) so the profile does not collapse
            ' into a line.
            If Thk_ft.IsZero(0.0001) Then
                Thk_ft = 0.020833333333333332
            End If

            ' The wall profile is a closed quadrilateral on the -X side, with thickness measured
            ' horizontally. It is revolved a full turn about Y. Example: ODbot 10, ODtop 6, Thk
            ' 0.5, Ht 4 gives (-5,0), (-3,4), (-2.5,4), (-4.5,0).
            Dim ConeSide As New LinearPath(New Point3D() {New Point3D(-ODbot_ft / 2, 0, 0), New Point3D(-ODtop_ft / 2, Ht_ft, 0),
                                                               New Point3D(-ODtop_ft / 2 + Thk_ft, Ht_ft, 0), New Point3D(-ODbot_ft / 2 + Thk_ft, 0, 0),
                                                               New Point3D(-ODbot_ft / 2, 0, 0)})

            Dim Con As New Region(ConeSide)
            Dim cone As Solid = Con.RevolveAsSolid(0, Math.PI * 2, Vector3D.AxisY, Point3D.Origin, 100, 0.01)

            If Not dx_ft.IsZero(0.0001) Or Not dy_ft.IsZero(0.0001) Or Not dz_ft.IsZero(0.0001) Or Not Elev_Adj.IsZero(0.0001) Then
                cone.Translate(dx_ft, dy_ft + Elev_Adj, dz_ft)
            End If

            ' The elevation window uses dy_ft without Elev_Adj because opening elevations are also
            ' stored without it. The offset is added only when each opening is positioned.
            Dim BaseElev = dy_ft
            Dim TopElev = dy_ft + Ht_ft

            'Remove the nozzles/breaches if any:
            AddButRemoveBreachAndNozzle(cone, EntList, Breach_Col, Noz_Col, BaseElev, TopElev, LayerName, Adjust)
            Return EntList
        Catch ex As Exception
            ' Any failure returns Nothing, so callers must check the result before using it.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Use Eyeshot to generate a 3D solid cone section
    ''' </summary>
    ''' <returns>Solid cone</returns>
    Public Function DrawCone(ODtop As Double, ODbot As Double, Thk As Double, Ht As Double, dx As Double, dy As Double, dz As Double) As Entity

        ' If any size is near zero, a placeholder solid is returned in place of a degenerate
        ' revolve.
        If ODtop.IsZero(0.0001) Or ODbot.IsZero(0.0001) Or Ht.IsZero(0.0001) Or Thk.IsZero(0.0001) Then

            Return DummySolid()
        End If

        If Thk.IsZero(0.0001) Then
            Thk = 0.020833333333333332
        End If

        Dim ConeSide As New LinearPath(New Point3D() {New Point3D(-ODbot / 2, 0, 0), New Point3D(-ODtop / 2, Ht, 0),
                                                               New Point3D(-ODtop / 2 + Thk, Ht, 0), New Point3D(-ODbot / 2 + Thk, 0, 0),
                                                               New Point3D(-ODbot / 2, 0, 0)})

        Dim Con As New Region(ConeSide)
        Dim cone As Solid = Con.RevolveAsSolid(0, Math.PI * 2, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
        If dx.IsNotZero Or dy.IsNotZero Or dz.IsNotZero Then
            cone.Translate(dx, dy, dz)
        End If
        Return cone
    End Function

    ''' <summary>
    ''' Used to generate a point relative to the input reference point using the x,y,z offsets.
    ''' </summary>
    Public Function RelativePoint(RefPt As Point3D, X As Double, Y As Double, Z As Double) As Point3D
        Return New Point3D(RefPt.X + X, RefPt.Y + Y, RefPt.Z + Z)
    End Function

    Public Function CreateLinearPath(x() As Double, y() As Double, first As Integer, last As Integer) As LinearPath
        Dim pointList As New List(Of Point3D)
        ' Points first through last - 1 are used and then the path is closed back to first, so
        ' x(last) is never included. Example: first 0 and last 3 give points 0, 1, 2, 0.
        For i As Integer = first To last - 1
            pointList.Add(New Point3D(x(i), y(i)))
        Next
        pointList.Add(New Point3D(x(first), y(first)))
        Return New LinearPath(pointList)
    End Function

    Public Function CreateICurveList(pointList As IEnumerable(Of Point3D)) As List(Of ICurve)
        Dim curveList As New List(Of ICurve)
        ' Consecutive points are joined and a final line closes the loop. A single point yields
        ' one zero-length line, and an empty sequence throws on Last.
        For index As Integer = 0 To pointList.Count - 2
            curveList.Add(New Line(pointList(index), pointList(index + 1)))
        Next
        curveList.Add(New Line(pointList.Last, pointList.First))

        Return curveList
    End Function

    Public Function CreateICurveList(x() As Double, y() As Double, first As Integer, last As Integer) As List(Of ICurve)
        Dim curveList As New List(Of ICurve)
        ' Unlike CreateLinearPath, point last is included here. Lines run first to last, and one
        ' more line closes last back to first.
        For i As Integer = first To last - 1
            curveList.Add(New Line(x(i), y(i), x(i + 1), y(i + 1)))
        Next
        curveList.Add(New Line(x(last), y(last), x(first), y(first)))
        Return curveList
    End Function

    Public Function Create_Geometry_Cylinder(OD As Double, Thk As Double, Len As Double) As List(Of ICurve)
        Dim ro, ri As Double

        'outer &inner radius of the canvas

        ro = OD / 2
        ' The result is a rectangle from ri to ro in X and from -Len/2 to +Len/2 in Y. Example: OD
        ' 2 and Thk 0.25 give ro 1 and ri 0.75.
        ri = OD / 2 - Thk

        Return CreateICurveList({New Point3D(ro, Len / 2, 0), New Point3D(ro, -Len / 2, 0), New Point3D(ri, -Len / 2, 0), New Point3D(ri, Len / 2, 0)})

    End Function

    Public Function Create_Geometry_FlatPlt(Height As Double, Width As Double) As List(Of ICurve)
        ' The top edge sits on y = 0 and the plate hangs down to -Height, centred on x = 0.
        Return CreateICurveList({New Point3D(-Width / 2, 0, 0), New Point3D(Width / 2, 0, 0), New Point3D(Width / 2, -Height, 0), New Point3D(-Width / 2, -Height, 0)})
    End Function

    Public Function Create_Geometry_FltPer(Length As Double, Width As Double) As List(Of ICurve)
        ' This outline lies in the XZ plane at y = 0, centred on the origin.
        Return CreateICurveList({New Point3D(-Length / 2, 0, -Width / 2), New Point3D(Length / 2, 0, -Width / 2), New Point3D(Length / 2, 0, Width / 2), New Point3D(-Length / 2, 0, Width / 2)})
    End Function

    Public Function Create_Geometry_IBeam(Depth As Double, Width As Double, Tflg As Double, Tweb As Double) As List(Of ICurve)
        ' The top flange face is on y = 0, the section extends down to -Depth, and it is symmetric
        ' about x = 0.
        Return CreateICurveList({New Point3D(-Width / 2, 0, 0), New Point3D(Width / 2, 0, 0), New Point3D(Width / 2, -Tflg, 0), New Point3D(Tweb / 2, -Tflg, 0), New Point3D(Tweb / 2, -Depth + Tflg, 0), New Point3D(Width / 2, -Depth + Tflg, 0), New Point3D(Width / 2, -Depth, 0), New Point3D(-Width / 2, -Depth, 0), New Point3D(-Width / 2, -Depth + Tflg, 0), New Point3D(-Tweb / 2, -Depth + Tflg, 0), New Point3D(-Tweb / 2, -Tflg, 0), New Point3D(-Width / 2, -Tflg, 0)})
    End Function

    Public Function Create_Geometry_Channel(Depth As Double, Width As Double, Tflg As Double, Tweb As Double) As List(Of ICurve)
        ' The back of the web lies on x = 0, and the flanges reach toward -X to -Width/2.
        Return CreateICurveList({New Point3D(-Width / 2, 0, 0), New Point3D(0, 0, 0), New Point3D(0, -Depth, 0), New Point3D(-Width / 2, -Depth, 0), New Point3D(-Width / 2, -Depth + Tflg, 0), New Point3D(-Tweb, -Depth + Tflg, 0), New Point3D(-Tweb, -Tflg, 0), New Point3D(-Width / 2, -Tflg, 0)})
    End Function

    Public Function DummySolid(Optional dx As Double = 0, Optional dy As Double = 0, Optional dz As Double = 0) As Solid
        'Does not exist solid to add
        Dim C As New CompositeCurve(New Circle(dx, dy, dz, 0.001))
        ' This is a 0.001-radius disc, a near-invisible placeholder used wherever a real solid
        ' cannot be built.
        Dim R As New Region(C, Plane.XZ)
        Dim d As Solid = R.ConvertToSolid(0.01)
        Return d
    End Function

    ' Draws a new flange from the origin, this flange lies flat in the horizontal/Z plane, monitor view.
    ' This flange is drawn using the leftmost ring and from there extends out to the width and inside radius given in the input.
    ' the holes are drilled into the flange based on the input number and bolt circle, for now it is assumed each hole is evenly spaced
    ' Therefore to have symetrical and most consistent appearance the number of bolts should be 2x, 4x, 8x, 16x, etc...
    '(otherwise there will be a large gap where to holes are drilled past the seam)
    Public Function DrawFlange(OD As Double, ID As Double, BCD As Double, Nbolts As Integer, HoleOD As Double,
                               Thk As Double, dx As Double, dy As Double, dz As Double, StraddleCenterlines As Boolean) As Entities.Solid

        'make sure the flange will make sense before trying to draw it. if nonsense simply add "fake" flange 
        'this happens in the case of the bolt layer where the riser might exist but the flange information is missing.
        If Thk <= 0 OrElse OD <= 0 OrElse ID >= OD Then
            'This condition indicates there is no flange on the nozzle.
            Return DummySolid(dx, dy, dz)
        End If

        ' A zero or negative ID is replaced by a tiny bore so the region always has an inner
        ' contour.
        If ID <= 0 Then
            ID = 0.001
        End If

        'outer &inner radius of the flange
        Try
            Dim cc As CompositeCurve = New CompositeCurve(New Circle(0, 0, 0, OD / 2))
            Dim ci As CompositeCurve = New CompositeCurve(New Circle(0, 0, 0, ID / 2))
            Dim r As Region = New Region(cc, ci)

            'Create Solid Flange from Region
            Dim f As Entities.Solid = r.ExtrudeAsSolid(New Vector3D(0, 0, -Thk), 0.01)

            If Nbolts > 0 AndAlso BCD > 0 AndAlso HoleOD > 0 Then
                Dim r2 As Region = New Region
                For i As Integer = 1 To Nbolts
                    'initially the first hole is drilled straight down the +z axis
                    'if the boolean is true this tells whether to shift the first bolt drilled by 1/2 of the spacing in order to  straddle the centerlines
                    Dim shift As Double = If(StraddleCenterlines, (2 * Math.PI) / Nbolts * 0.5, 0)
                    Dim radians As Double = (i / Nbolts) * 2 * Math.PI + shift
                    r2.ContourList.Add(New Circle(BCD * 0.5 * Math.Cos(radians), BCD * 0.5 * Math.Sin(radians), 0, HoleOD / 2))
                Next
                'Apply contour list to solid flange to drill holes

                f.ExtrudeRemove(r2, New Vector3D(0, 0, -Thk), PublicConst.DwgTol * 10, False)
            End If
            ' The flange is extruded toward -Z in the XY plane. A quarter turn about X carries -Z
            ' onto +Y, so after the move the flange lies flat and spans dy to dy + Thk.
            f.Rotate(Math.PI / 2, Vector3D.AxisX)
            f.Translate(dx, dy, dz)
            Return f
        Catch ex As Exception
            ' Any failure while building still yields a placeholder solid, so callers always
            ' receive a Solid and never Nothing.
            Return DummySolid(dx, dy, dz)
        End Try
    End Function

    ''' <summary>
    ''' Updated Dimensioning information
    ''' </summary>
    Public Function DimFlange(OD As Double, ID As Double, BCD As Double, BaseDist As Double, textSize As Double, Riser As ClsRiser) As EntityList

        Dim EntList As New EntityList
        Dim pl As Plane = Plane.XZ
        ' The XZ plane is flipped half a turn about X, and all three dimensions are laid out in it
        ' at height BaseDist.
        pl.Rotate(Math.PI, Vector3D.AxisX)

        ' Flg_OD is the larger of the flange OD and the riser OD at 0, both in feet. Riser must
        ' not be Nothing.
        Dim Flg_OD = {OD, Riser.Dims.FindOD(0, 0).Feet.Value}.Max

        ' The ID dimension is drawn only when 0 < ID < OD. BCD is drawn only between ID and OD.
        If ID > 0 And ID < OD Then
            Dim IDbase = BaseDist
            Dim IDFactor = ValretroFunctions.Interpolate_LinLin(15, Flg_OD, 2.7, 1.5, 0.3, True)
            Dim IDDisp = IDFactor * 6.666666666666667

            Dim IDDim As New LinearDim(pl, New Point3D(ID / 2, IDbase, 0), New Point3D(-ID / 2, IDbase, 0), New Point3D(0, IDbase, IDDisp), textSize)
            ' Sizes are in feet, and the ×12 passes inches to the formatter. Example: ID 1.5 ft is
            ' sent as 18.
            IDDim.TextOverride = "ID = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(ID * 12, True, False)

            EntList.Add(IDDim, "Dimensions")
        End If

        If BCD > 0 And BCD > ID And BCD < OD Then
            Dim BCDbase = BaseDist
            Dim BCDFactor = ValretroFunctions.Interpolate_LinLin(15, Flg_OD, 2.7, 1.65, 0.4, True)
            Dim BCDDisp = BCDFactor * 6.666666666666667

            Dim BCDDim As New LinearDim(pl, New Point3D(BCD / 2, BCDbase, 0), New Point3D(-BCD / 2, BCDbase, 0), New Point3D(0, BCDbase, BCDDisp), textSize)
            BCDDim.TextOverride = "BCD = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(BCD * 12, True, False)


            EntList.Add(BCDDim, "Dimensions")
        End If

        If OD > 0 And ID < OD Then
            Dim ODbase = BaseDist
            Dim ODFactor = ValretroFunctions.Interpolate_LinLin(15, Flg_OD, 2.7, 1.8, 0.5, True)
            Dim ODDisp = ODFactor * 6.666666666666667

            Dim ODdim As New LinearDim(pl, New Point3D(OD / 2, ODbase, 0), New Point3D(-OD / 2, ODbase, 0), New Point3D(0, ODbase, ODDisp), textSize)
            ODdim.TextOverride = "OD = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(OD * 12, True, False)

            EntList.Add(ODdim, "Dimensions")
        End If
        Return EntList
    End Function

#End Region 'Geometry_Calculations

#Region "Printing"


    ''' <summary>
    ''' Scales an image to fit into a given rectangle on a page. The ScaledSize is based either on the height or the width.
    ''' It is a ratio to scale the image based on either the height or width and see which one is the limiting factor.
    ''' </summary>
    ''' <param name="printRect">Print rectangle to fit the image into.</param>
    ''' <param name="imageSize">The size of the image to print.</param>
    ''' <param name="scaledSize">The calculated size of the scaled image.</param>
    ''' <param name="Scale_Height">Flag that the Height is the limiting factor in fitting the image into the print area.</param>
    Public Sub ScaleImageSizeToPrintRect(ByVal printRect As System.Drawing.RectangleF, ByVal imageSize As System.Windows.Size, ByRef scaledSize As System.Windows.Size, Optional Scale_Height As Boolean = True)

        ' Initial the scale factor based on the height or the width
        Dim scaleFactor As Double

        ' if the scale factor is height based (limiting factor is the height) then set it accordingly
        If Scale_Height Then
            ' The first pass fits the chosen side. If the other side then overflows, both are
            ' shrunk again. Example: rect 400×600, image 400×400, height-based gives 600×600. The
            ' width exceeds 400, so both are scaled by 400/600 to give 400×400.
            scaleFactor = printRect.Height / imageSize.Height
        Else
            scaleFactor = printRect.Width / imageSize.Width
        End If


        ' the scaled size is based off the scale factor for both width and height
        Dim sizeWidth As Double = imageSize.Width * scaleFactor
        Dim sizeHeight As Double = imageSize.Height * scaleFactor

        ' If we are height based
        If Scale_Height Then

            ' If the new width is greater than the printable width, we need to resize to the width
            If sizeWidth > printRect.Width Then

                ' recalculate the scale factor to base on the width
                scaleFactor = printRect.Width / sizeWidth

                ' recalculate the width from the new scale factor
                sizeWidth *= scaleFactor

                ' recalculate the height based on the width
                sizeHeight *= scaleFactor

            End If
        Else

            ' if we are width based and the height is greater than the printable height resize to the height
            If sizeHeight > printRect.Height Then

                ' recalculate the scale factor to base on the height
                scaleFactor = printRect.Height / sizeHeight

                ' calculate the width from the new scale factor
                sizeWidth *= scaleFactor

                ' calculate the height based on the new scale factor
                sizeHeight *= scaleFactor

            End If
        End If

        ' Set the new image size
        scaledSize = New System.Windows.Size(CInt(Fix(sizeWidth)), CInt(Fix(sizeHeight)))
    End Sub

    Sub PrintEyeshotForm(ownerWindow As Window, vpd As Design, pictureBox As System.Windows.Controls.Image, eyeshotHost As UIElement)
        Try
            If vpd IsNot Nothing AndAlso vpd.Entities.Count > 0 Then
                vpd.Entities.Regen(Nothing)
                vpd.CompileUserInterfaceElements()
                Dim dpi As Integer = 300
                Dim dpi_int As Double = 96
                ' WPF sizes are in 96-per-inch units, so rendering at 300 dpi scales by 3.125.
                ' Example: an 800×600 viewport gives a 2500×1875 bitmap.
                Dim scale As Double = dpi / dpi_int
                Dim width = CInt(vpd.ActualWidth * scale)
                Dim height = CInt(vpd.ActualHeight * scale)
                Using bitmap As System.Drawing.Bitmap = vpd.RenderToBitmap(New System.Drawing.Size(width, height), False, True)
                    bitmap.SetResolution(dpi, dpi)
                    pictureBox.Source = bitmap.ToBitmapImage()
                End Using
            End If
            ' The snapshot image stands in for the viewport while the window is printed. The
            ' Finally block restores the viewport whether the print succeeds, is cancelled or
            ' fails.
            pictureBox.Visibility = Visibility.Visible
            eyeshotHost.Visibility = Visibility.Collapsed

            Dim printDlg As New System.Windows.Controls.PrintDialog()
            If printDlg.ShowDialog() = True Then

                'Get width and height of printable area
                Dim pageWidth As Double = printDlg.PrintableAreaWidth
                Dim pageHeight As Double = printDlg.PrintableAreaHeight

                'Store original Layouttransform before printing
                Dim originalLayoutTransform As Transform = ownerWindow.LayoutTransform
                'Scale the window to fit the printable area
                Dim scaleFactor As Double = Math.Min(pageWidth / ownerWindow.ActualWidth, pageHeight / ownerWindow.ActualHeight)
                ownerWindow.LayoutTransform = New ScaleTransform(scaleFactor, scaleFactor)
                Try

                'Create a new size.  This will be determining how big the actual print area is on the page
                Dim printSize As New System.Windows.Size(ownerWindow.ActualWidth, ownerWindow.ActualHeight)

                'Need to call measure and arrange on the parent container with the new size so that the size calculated will be passed down
                ownerWindow.Measure(printSize)
                ' Measure and Arrange must run after the new LayoutTransform so the scaled size
                ' reaches child elements before PrintVisual.
                ownerWindow.Arrange(New Rect(New System.Windows.Point(0, 0), printSize))

                'Finally print the page.
                printDlg.PrintVisual(ownerWindow, "Eyeshot Snapshot")

                Finally
                'Change layouttransform back to original setting after printing
                ownerWindow.LayoutTransform = originalLayoutTransform
                End Try
            End If
        Catch ex As Exception
            ' Errors whose message contains "derive" get the open-PDF hint. All other errors go to
            ' the general error window.
            If ex.Message.Contains("derive") Then
                ValretroBox.Show("An error occurred, if printing to a pdf please verify that the pdf file name selected is not already open in another application.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Else
                WPFError.ShowMessage(ex)
            End If
        Finally
            pictureBox.Visibility = Visibility.Collapsed
            eyeshotHost.Visibility = Visibility.Visible
        End Try
    End Sub

#End Region

#Region "Layers"

    Public Property LayersChecked As New Dictionary(Of String, Boolean)

    Public Sub BuildLayers(vpd As Design, layers As String())
        Try
            vpd.Layers.Clear()

            For Each layer In layers
                ' The first name renames layer 0, which the code expects to remain after Clear. A
                ' later repeat of that name takes this branch too. The first name must be a key in
                ' LayerColors; otherwise the lookup throws, the catch below ends the build, and
                ' later layers are not added.
                If layer = layers(0) Then
                    vpd.Layers(0).Name = layer
                    vpd.Layers(0).Color = Eyeshot3D.LayerColors(layer).ToDrawingColor
                Else
                    ' Names without an entry in LayerColors are skipped. Layers already present
                    ' are not added again.
                    If Not Eyeshot3D.LayerColors.ContainsKey(layer) Then Continue For
                    If Not vpd.Layers.Contains(layer) Then vpd.Layers.Add(layer, Eyeshot3D.LayerColors(layer).ToDrawingColor)
                End If
                ' A stored checkbox state restores each layer's visibility. If LayersChecked is
                ' Nothing, the condition is treated as false.
                If LayersChecked?.ContainsKey(layer) Then
                    vpd.Layers(layer).Visible = LayersChecked(layer)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub LayerDraw(vpd As Design, layerName As String, entities As EntityList, emptyLayer As Boolean, Optional drawFlag As Boolean = True)
        If layerName Is Nothing Then Return
        LayerDraw(vpd, {layerName}, entities, emptyLayer, drawFlag)
    End Sub

    Public Sub LayerDraw(vpd As Design, layerNames As String(), entities As EntityList, emptyLayer As Boolean, Optional drawFlag As Boolean = True)
        If vpd Is Nothing OrElse entities Is Nothing OrElse layerNames Is Nothing Then Return
        ' With drawFlag False the layers are not emptied either.
        If Not drawFlag Then Return

        For Each layerName In layerNames
            ValretroLog.ValretroLogAppend("ValretroStack.ClsRiser.Stackdrawing Start: " & layerName, False)
            If emptyLayer Then
                If vpd.Layers.Contains(layerName) Then vpd.Layers.Empty(layerName)
            End If
            ValretroLog.ValretroLogAppend("ValretroStack.ClsRiser.Stackdrawing Done : " & layerName, False)
        Next

        For Each item In entities
            ' If any entity names a layer the design lacks, nothing is added. Layers already
            ' emptied above stay empty.
            If Not vpd.Layers.Contains(item.LayerName) Then Return
        Next

        vpd.Entities.AddRange(entities)
        ValretroLog.ValretroLogAppend("ValretroStack.ClsRiser.Stackdrawing Finish", False)
    End Sub
#End Region

    Public Interface IEntities
        Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
    End Interface
    ''' <summary>
    ''' Each item's Entities is called without an Adjust, and the results are merged into one list.
    ''' </summary>
    Public Function Entities(Of T As IEntities)(entitiesCollection As IEnumerable(Of T)) As EntityList
        Dim entList As New EntityList
        entList.AddRange(entitiesCollection.SelectMany(Function(x) x.Entities()))
        Return entList
    End Function
End Module
