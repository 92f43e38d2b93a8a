' Models a lug plate lapped alongside an I-beam web, with part of its length below the hole
' overlapping the beam, using plate-parallel analysis. Validate checks that this overlap,
' L1+L2-Hl, fits within the beam depth less one flange, and reports the limit on each of L1, L2
' and Hl. Welds_Lug keeps the plate-parallel welds but replaces their vertical welds with a swept
' triangular fillet along the lug edge. Entities offsets a centred beam segment by the web and lug
' half-thicknesses and cuts bolt holes.
Imports ZalsaDex
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities

<Serializable>
Public Class ClsConfig_IBeamParLap
    Inherits LugBase

    '      ================================================================================================================================
    '                                                       LUG TO BE PARALLEL TO FACE OF BEAM
    '      ================================================================================================================================


    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            ' The hole-to-base distance is Hl, which is the Y offset of the beam top used in
            ' Entities.
            Return Hl.Inches.Value
        End Get
    End Property


    '   UI Forms
    '   ========================================
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return UIEntries_Builder(False, True, False, True, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property KeyDiagram As System.Windows.Media.ImageSource
        Get
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
        End Get
    End Property
    Public Overrides ReadOnly Property KeyImage As String
        Get
            ' Bolted variants share the generic bolted parallel-plate key image.
            Return If(Not IsBolted, "Key_Lug_IBeam_Lapped", "Key_Lug_Plate_Parallel_Bolted")
        End Get
    End Property

    Public Overrides Sub Validate()
        'To speed debugging...
        If DisableValidation = True Then Exit Sub
        ' Re-entrancy guard: any call back in from Parent.Validate exits at once until the flag is
        ' cleared.
        DisableValidation = True

        Parent?.Validate()
        MyBase.Validate()
        Validate_Lug_PltPar()


        ' This is the overlap length plus Twa when welds run down the vertical sides. For example,
        ' L1=6, L2=2, Hl=3, Twa=0.25 and "All Sides" give 5.25. It is used only in the message
        ' text.
        Dim ShortLengthHoleToBase = L1.Inches.Value + L2.Inches.Value - Hl.Inches.Value + If(Nw.In({"Vertical Sides & Bottom", "All Sides"}), Twa.Inches, 0)

        ' Only one flange is subtracted. For example, D=6 and Tf=0.25 give 5.75.
        Dim dBeam = AttachBeam.D.Inches.Value - AttachBeam.Tf.Inches.Value

        '   If Hl < L1 + L2 - dBeam then Lug doesn't fit within the I-Beam line thickness.
        Const MsgShort As String = "The lug portion overlapping with the beam (L1+L2-Hl = ({0}) is longer than the Beam depth ({1})"

        Dim Msg = String.Format(MsgShort, ShortLengthHoleToBase, dBeam)


        ' The three checks each express L1+L2-Hl <= dBeam, solved for a different input, so the
        ' message attaches to whichever one the user edits. For example, L1=6, L2=2 and dBeam=5.75
        ' require Hl >= 2.25.
        L1.Inches.ValueMeets("<=", (dBeam - L2.Inches.Value + Hl.Inches.Value), Msg, False, False, 0.01)

        L2.Inches.ValueMeets("<=", dBeam - L1.Inches.Value + +Hl.Inches.Value, Msg, False, False, 0.01)

        Hl.Inches.ValueMeets(">=", L1.Inches.Value + L2.Inches.Value - dBeam, Msg, False, False, 0.01)

        ' The lug ancestor, if there is one, is asked to refresh its key diagram, because KeyImage
        ' depends on IsBolted.
        Parents.GetParent(Of ClsLug)(Me)?.RaiseKeyDiagram()

        DisableValidation = False
    End Sub

    Default Public Overrides ReadOnly Property Welds_Lug(CenterPoint As devDept.Geometry.Point3D) As ClsSweep_Collection
        Get
            ' Starts from the plate-parallel weld set and swaps in this configuration's own
            ' vertical welds.
            Dim Welds = Welds_PltPar(CenterPoint)

            '   Remove vertical welds because will add in  below.
            Welds.DeleteKey("Verticals")

            Dim Side1 As New ClsLineClosedLoop
            With Side1
                ' The weld starts at the lug edge on its -Z face, one flange thickness below the
                ' beam top at -Hl.
                .Add(CenterPoint, -W1.Inches.Value / 2 - W2.Inches.Value, -Hl.Inches.Value - Tf, -T.Inches.Value / 2)
                ' Runs down the lug edge for the overlap minus the flange. For example, L1=6,
                ' L2=2, Hl=3 and Tf=0.25 give 4.75.
                .AddRelativeToLast(0, -(L1.Inches.Value + L2.Inches.Value - Hl.Inches.Value - Tf), 0)
            End With

            Dim Side2 As New ClsLineClosedLoop
            With Side2
                .Add(CenterPoint, -W1.Inches.Value / 2 - W2.Inches.Value, -Hl.Inches.Value - Tf, -T.Inches.Value / 2)
                ' These three points form a right triangle with legs Twa in -X and +Z, which is
                ' the fillet cross-section swept along Side1.
                .AddRelativeToLast(-Twa.Inches.Value, 0, 0)
                .AddRelativeToLast(Twa.Inches, 0, Twa.Inches)
            End With

            ' The new vertical weld is also mirrored about PlaneLugCenter so that it appears on
            ' the opposite side.
            Welds.Add(New ClsSweep("Verticals", Side1.ListICurve, Side2.ListICurve, Nothing, New List(Of devDept.Geometry.Plane) From {PlaneLugCenter}))

            ' For "All Sides", the top weld is also mirrored across the XY plane so that it is
            ' drawn on the other face.
            If Nw = "All Sides" Then Welds.FindKey("Top").MirroredClones = New List(Of devDept.Geometry.Plane) From {devDept.Geometry.Plane.XY}

            Return Welds

        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String)
        ' The Id is appended to the prefix, then the general, plate-parallel and beam groups are
        ' processed in that order.
        prefix &= Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
        AttachBeam.FileIOLug(prefix)
    End Sub

    Sub New()

        GridSelectItem = New GridSelectImageSettings With {
            .Text = "I-Beam Parallel Lapped",
            .ToolTip = "Lug is welded to the flange of the beam and the plane of the lug is aligned with the plane of the IBeam web.",
            .ImageSource = "/Resources/Config/Lug_IBeam_Lapped.png"
        }

        Id = "Lug_IBeam_Lapped"
        SoloPostID = 4
        AnalysisType = LugAnalysisTypes.PltPar
        AttachmentType = "Beam"
        AttachBeam = New Stiffener("American", "IBEAM", "W6X15")
        IsLapTypeLug = True
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' The beam segment is three lug widths long and is centred in Entities by a shift of half that
    ''' length.
    ''' </summary>
    Private Function LengthExtrusion() As Double

        Return 3 * W1.Inches.Value

    End Function
    ''' <summary>
    ''' Adds an Hl dimension at the hole centre to the base dimensions. An exception returns
    ''' whatever was collected before it.
    ''' </summary>
    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As devDept.Eyeshot.EntityList
        '   Returns vector graphic entities from Eyeshot that illustrate the dimensons the subject object. Dimensions are aligned thereofore the sub items such as width
        '   are labeled rather than the distance between points with measured at various angles.

        Dim entDimensions As New devDept.Eyeshot.EntityList

        Try

            entDimensions.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

            '   Lug From center
            entDimensions.AddRange(Entities_Dimension_Hl(HoleCenterPoint, LugShiftRotate, TextSize), "Dimensions")

            Return entDimensions

        Catch ex As Exception

            Return entDimensions

        End Try

    End Function
    Public Overrides Function Entities(
            X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double, Rotation_Angle As Double, Rotation_Vector As devDept.Geometry.Vector3D, Rotation_Pt As devDept.Geometry.Point3D,
            LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As devDept.Eyeshot.EntityList

        ' Both operands of the plain And are evaluated, so Loads must be set.
        If Not Loads.IsLoad And Not IsLiftSys Then
            Return New devDept.Eyeshot.EntityList
        End If

        '   Return a collection of entities to be shown in the viewport of the LugProperties UserControl and LiftEngr.vpPlate
        Dim entLug As New devDept.Eyeshot.EntityList

        Try

            entLug.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

            '   Attachment
            '   ========================================
            Dim g = ZalsaDex.Eyeshot_Methods.Create_Geometry_IBeam(D, Bf, Tf, Tw)
            Dim e = New devDept.Eyeshot.Entities.Region(New devDept.Eyeshot.Entities.CompositeCurve(g))
            Dim b = e.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, LengthExtrusion()), 0.01)
            ' A quarter turn about Y makes the beam run along X, across the lug.
            b.Rotate(Math.PI / 2, devDept.Geometry.Vector3D.AxisY)
            ' The Y shift of -Hl puts the beam top below the hole. The Z shift of half the web
            ' plus half the lug thickness sets the web face against the lug face.
            b.Translate(New devDept.Geometry.Vector3D(-LengthExtrusion() / 2, -Hl.Inches.Value, -Tw / 2 - T.Inches.Value / 2))
            Entities_AddBoltHoles(b, Ta)
            entLug.Add(b, "Attachment")

            '   Dimensions
            '   ========================================
            If ShowDimensions Then entLug.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

            Return entLug

        Catch ex As Exception

            Return entLug

        End Try

    End Function
    ''' <summary>
    ''' Lazily built once from the base list plus the local stress check, then the cached list is
    ''' reused.
    ''' </summary>
    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks
                AddCheckLocalStress(_StressChecks)
            End If
            Return _StressChecks
        End Get
    End Property


End Class
