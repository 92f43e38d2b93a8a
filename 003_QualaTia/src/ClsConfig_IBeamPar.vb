' Models a lug plate welded to an I-beam flange, lying in the plane of the web, with stiffeners
' and the perpendicular-plate analysis and welds. Validate chains parent and base checks, then
' requires the stiffener width to be less than the flange width. Entities draws the base lug and
' partial stiffeners, then adds a beam segment 3*W1 long centred under the lug at distance L1+L2
' below the hole. FileIO saves the stiffeners along with the general, lug and beam data.
Imports ZalsaDex
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities


<Serializable>
Public Class ClsConfig_IBeamPar
    Inherits LugBase


    '      ================================================================================================================================
    '                                                       LUG TO BE PARALLEL TO FACE OF BEAM
    '      ================================================================================================================================



    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            ' The hole sits L1+L2 above the base, which matches the -(L1+L2) Y shift applied to
            ' the beam in Entities.
            Return L1.Inches.Value + L2.Inches.Value
        End Get
    End Property


    '   UI Forms
    '   ========================================
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' This flag pattern differs from the end and lapped configurations, so a different set
            ' of inputs is shown.
            Return UIEntries_Builder(True, False, False, False, True, False, False)
        End Get
    End Property

    Public Overrides Sub Validate()
        'To speed debugging...
        If DisableValidation = True Then Exit Sub
        ' Re-entrancy guard: any call back in from Parent.Validate exits at once until the flag is
        ' cleared.
        DisableValidation = True

        'Parent validation if available.
        Parent?.Validate()
        MyBase.Validate()
        ' Uses the perpendicular-plate checks, consistent with AnalysisType PltPer and
        ' Welds_PltPer.
        Validate_Lug_PltPer()
        ' Equal widths also fail. For example, Bf=4 and Ws=4 raise the error. It is attached to
        ' both the stiffener and beam fields so that either input can be changed to resolve it.
        If Bf <= Ws.Inches.Value Then
            AddError(NameOf(StiffenersDesc), $"The stiffener width (Ws) ({Ws.DisplayValueFormatted}) is larger than the beam width ({Bf.ToString_Len})", Header)
            AddError(NameOf(AttachBeamDesc), $"The stiffener width (Ws) ({Ws.DisplayValueFormatted}) is larger than the beam width ({Bf.ToString_Len})", Header)
        End If

        ' Unlike the other I-beam configurations, no key-diagram refresh is requested here.
        DisableValidation = False

    End Sub

    Default Public Overrides ReadOnly Property Welds_Lug(CenterPoint As devDept.Geometry.Point3D) As ClsSweep_Collection
        Get
            Return Welds_PltPer(CenterPoint)
        End Get
    End Property

    ''' <summary>
    ''' Stiffeners are processed last, after the general, lug and beam groups, all under the prefix
    ''' extended by Id.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
        AttachBeam.FileIOLug(prefix)
        Stiffeners.FileIO(prefix)

    End Sub

    Sub New()

        GridSelectItem = New GridSelectImageSettings With {
            .Text = "I-Beam Parallel",
            .ToolTip = "Lug is welded to the flange of the beam and the plane of the lug is aligned with he plane of the IBeam web.",
            .ImageSource = "/Resources/Config/Lug_IBeam_Parallel.png"
        }

        Id = "Lug_IBeam_Parallel"
        SoloPostID = 5
        AnalysisType = LugAnalysisTypes.PltPer
        AttachmentType = "Beam"
        AttachBeam = New Stiffener("American", "IBEAM", "W6X15")
        ' The stiffener set is created with this configuration's Id.
        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' Exposes LunbracedBacking1 through CopyTo, keyed by this object and the property name.
    ''' </summary>
    Public Overrides ReadOnly Property Lunbraced As Units.Length
        Get
            'Return a backed properly valued (with user validation).
            Return LunbracedBacking1.CopyTo(Me, NameOf(Lunbraced))
        End Get
    End Property
    ''' <summary>
    ''' The beam segment drawn is three lug widths long. For example, W1=4 gives a 12 long segment,
    ''' which is centred by shifting it 6 in Entities.
    ''' </summary>
    Private Function LengthExtrusion() As Double

        Return 3 * W1.Inches.Value

    End Function
    ''' <summary>
    ''' Only the base dimensions are returned; no Hl dimension is added for this configuration.
    ''' </summary>
    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As devDept.Eyeshot.EntityList
        '   Returns vector graphic entities from Eyeshot that illustrate the dimensons the subject object. Dimensions are aligned thereofore the sub items such as width
        '   are labeled rather than the distance between points with measured at various angles.

        Dim entDimensions As New devDept.Eyeshot.EntityList

        Try

            entDimensions.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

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

            '   Lug (could be only some lug types)
            entLug.AddRange(Entities_PartialStiffeners(HoleCenterPoint), "Lug")

            '   Attachment
            '   ========================================
            Dim g = ZalsaDex.Eyeshot_Methods.Create_Geometry_IBeam(D, Bf, Tf, Tw)
            Dim e = New devDept.Eyeshot.Entities.Region(New devDept.Eyeshot.Entities.CompositeCurve(g))
            Dim b = e.ExtrudeAsSolid(New devDept.Geometry.Vector3D(0, 0, LengthExtrusion()), 0.01)
            ' A quarter turn about Y turns the extrusion from +Z to +X, so the beam runs across
            ' under the lug.
            b.Rotate(Math.PI / 2, devDept.Geometry.Vector3D.AxisY)
            ' The -L/2 shift in X centres the segment on the lug, and the -(L1+L2) shift in Y puts
            ' the beam at the lug base. No bolt holes are cut here.
            b.Translate(New devDept.Geometry.Vector3D(-LengthExtrusion() / 2, -L1.Inches.Value - L2.Inches.Value, 0))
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
    ''' Lazily built once from the base list plus the local stress check, then cached.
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
