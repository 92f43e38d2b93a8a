' Models a lug plate welded to the web of an I-beam and projecting past the beam's end, using the
' base class's plate-parallel analysis, welds and file routines. Validate runs the parent, base
' and plate-parallel checks first. It then tests whether the lug's width, offset and weld fit
' inside the clear web depth between the flanges, and attaches one suggestion message to the
' affected inputs. Entities draws the base lug, then places a bolted I-beam segment beside it.
' Stress checks are built once and then reused.
Imports System.Math
Imports ZalsaDex

<Serializable>
Public Class ClsConfig_IBeamEnd
    Inherits LugBase

    ''' <summary>
    ''' The hole-to-base distance is Hl, which is also the Y offset at which Entities starts the
    ''' beam solid.
    ''' </summary>
    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            Return Hl.Inches.Value
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' This flag set is identical to the one in ClsConfig_IBeamParLap, so both
            ' configurations show the same inputs.
            Return UIEntries_Builder(False, True, False, True, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property KeyDiagram As System.Windows.Media.ImageSource
        Get
            ' Each read creates a new BitmapImage from a WPF pack URI, so callers get a fresh
            ' object every time.
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
        End Get
    End Property
    Public Overrides ReadOnly Property KeyImage As String
        Get
            ' Bolted variants share the generic bolted parallel-plate key image instead of the
            ' I-beam end image.
            Return If(Not IsBolted, "Key_Lug_IBeam_End", "Key_Lug_Plate_Parallel_Bolted")
        End Get
    End Property


    Public Overrides Sub Validate()
        'To speed debugging...
        If DisableValidation = True Then Exit Sub
        ' The flag is set before the parent is validated, so any call back into this method
        ' returns at once until the flag is cleared at the end.
        DisableValidation = True

        ' Parent validation runs first, then the base checks, then the plate-parallel checks, so
        ' errors from this class are added after theirs.
        Parent?.Validate()
        MyBase.Validate()
        Validate_Lug_PltPar()

        ' The local D is the clear web height between the inner faces of the flanges, not the
        ' overall beam depth.
        Dim D = AttachBeam.D.Inches - AttachBeam.Tf.Inches * 2

        ' This is the largest W1 that fits with the current W2 and Twa. For example, D=5.5,
        ' |W2|=0.75 and Twa=0.25 give (2.75-1.0)*2=3.5.
        Dim W2Max = (D / 2 - Abs(W2.Inches.Value) - Twa.Inches) * 2

        Dim LugHalfDepth = W1.Inches.Value / 2 + Abs(W2.Inches.Value) + Twa.Inches.Value
        ' This is the room left for |W2| with the current W1 and Twa. A negative value means the
        ' lug does not fit even with W2=0.
        Dim W2OffsetAvail = D / 2 - W1.Inches.Value / 2 - Twa.Inches.Value
        ' This is the smallest overall beam depth that would fit, found by adding both flange
        ' thicknesses back to the required clear depth.
        Dim DReq = (W1.Inches.Value / 2 + Abs(W2.Inches.Value) + Twa.Inches.Value + AttachBeam.Tf.Inches.Value) * 2
        Dim Msg = $"The lug half depth (W1/2+Abs(W2) = {LugHalfDepth.ToString_Len}) is larger than half the beam half width ({(D / 2).ToString_Len}). {vbCrLf}" &
                $"Resolve by one or more of the following: {vbCrLf}" &
                $"Decrease width (W1 < {W2Max.ToString_Len}), {vbCrLf}" &
                $"Select beam with larger depth (D > {DReq.ToString_Len})"

        ' The offset suggestion is added only when reducing W2 could still make the lug fit.
        If W2OffsetAvail >= 0 Then Msg += $", {vbCrLf}Decrease Lug hole Offset (W2 < {W2OffsetAvail.ToString_Len})"


        ' The lug needs 2*(W1/2+Twa+|W2|) of clear depth. For example, W1=4, Twa=0.25 and
        ' |W2|=0.75 need 6.0, which exceeds D=5.5, so the errors are raised.
        If D < 2 * (W1.Inches.Value / 2 + Twa.Inches.Value + Abs(W2.Inches.Value)) Then
            AddError("Value", Msg, Header)
            ' W2 is flagged only when the available offset is strictly positive. At exactly zero,
            ' the message still suggests an offset but W2 carries no error.
            If W2OffsetAvail > 0 Then W2.AddError(Msg)
            AddError(NameOf(AttachBeamDesc), Msg, Header)
        End If
        ' The nearest ClsLug ancestor, if there is one, is asked to raise its key-diagram update,
        ' because KeyImage depends on IsBolted.
        Parents.GetParent(Of ClsLug)(Me)?.RaiseKeyDiagram()

        DisableValidation = False
    End Sub

    Default Public Overrides ReadOnly Property Welds_Lug(CenterPoint As devDept.Geometry.Point3D) As ClsSweep_Collection
        Get
            Return Welds_PltPar(CenterPoint)
        End Get
    End Property

    ''' <summary>
    ''' The Id is appended to the prefix, for example "X." becomes "X.Lug_IBeam_End.". The general,
    ''' plate-parallel and beam groups are then processed in that fixed order under it.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
        AttachBeam.FileIOLug(prefix)
    End Sub

    ''' <summary>
    ''' Identity and defaults are set here. Clearing DisableValidation last lets Validate run once
    ''' construction is complete.
    ''' </summary>
    Sub New()

        GridSelectItem = New GridSelectImageSettings With {
            .Text = "I-Beam End",
            .ToolTip = "Lug is welded to the web of the IBeam and oriented so that it extends beyond the end of the IBeam.",
            .ImageSource = "/Resources/Config/Lug_IBeam_End.png"
        }

        Id = "Lug_IBeam_End"
        SoloPostID = 12
        AnalysisType = LugAnalysisTypes.PltPar
        AttachmentType = "Beam"
        AttachBeam = New Stiffener("American", "IBEAM", "W6X15")
        IsLapTypeLug = True
        DisableValidation = False

    End Sub
    ''' <summary>
    ''' Adds an Hl dimension at the hole centre to the base dimensions. Any exception returns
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

        ' The plain And evaluates both sides, so Loads must not be Nothing even when IsLiftSys is
        ' True.
        If Not Loads.IsLoad And Not IsLiftSys Then
            Return New devDept.Eyeshot.EntityList
        End If


        '   Return a collection of entities to be shown in the viewport of the LugProperties UserControl and LiftEngr.vpLift
        Dim entLug As New devDept.Eyeshot.EntityList

        Try

            entLug.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))


            '   Attachment
            '   ========================================
            Dim g = ZalsaDex.Eyeshot_Methods.Create_Geometry_IBeam(D, Bf, Tf, Tw)
            Dim e = New devDept.Eyeshot.Entities.Region(New devDept.Eyeshot.Entities.CompositeCurve(g))
            ' The extrusion covers the part of the lug below the beam end plus 4 extra. For
            ' example, L1=6, L2=2 and Hl=3 give 9.
            Dim b = e.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, L1.Inches.Value + L2.Inches.Value - Hl.Inches.Value + 4), 0.01)
            ' The two quarter turns send the extrusion direction from +Z to -Y, so the beam runs
            ' away from the hole.
            b.Rotate(Math.PI / 2, devDept.Geometry.Vector3D.AxisX)
            b.Rotate(Math.PI / 2, devDept.Geometry.Vector3D.AxisY)

            ' Shifting by half the lug thickness plus half the web thickness sets the web face
            ' against the lug face.
            Dim OffSet1 = -(T.Inches.Value / 2 + Tw / 2)
            b.Translate(New devDept.Geometry.Vector3D(D / 2, -Hl.Inches.Value, OffSet1))

            ' Bolt holes are cut into the beam solid using Ta.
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
    ''' Built lazily on first access from the base list plus the local stress check, then the cached
    ''' list is returned on later reads.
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
