' Models a lug welded to an I-beam flange, with the lug plane perpendicular to the beam web. The
' constructor sets the identity, a plate-perpendicular analysis type, a default W6X15 beam and a
' stiffener set keyed by `Id`. `Validate` validates the parent first, then the base and
' plate-perpendicular rules, then checks that the lug footprint fits on the flange. `Entities`
' combines the base lug geometry, partial stiffeners and an extruded I-beam shifted below the lug
' base. `StressChecks` is built once and then reused.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.ComponentModel
Imports ZalsaDex
Imports ZalsaDex.Extensions
''' <summary>
''' Transverse I-Beam configuration
''' </summary>
<Serializable>
Public Class ClsConfig_IBeamTran : Inherits LugBase

    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            ' The hole sits L1 + L2 above the base, the same as in the plate-perpendicular
            ' configuration.
            Return L1.Inches + L2.Inches.Value
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Uses the same builder flags as the plate-perpendicular configuration.
            Return UIEntries_Builder(True, False, False, False, True, False, False)
        End Get
    End Property

    Public Sub New()

        GridSelectItem = New GridSelectImageSettings With {
                .Text = "I-Beam Transverse",
                .ToolTip = "Lug is welded to the flange of the beam and it the plane of the lug is perpendicular with the plane of the beam web.",
                .ImageSource = "/Resources/Config/Lug_IBeam_Transverse.png"
            }
        Id = "Lug_IBeam_Transverse"
        SoloPostID = 6
        AnalysisType = LugAnalysisTypes.PltPer
        AttachmentType = "Beam"
        AttachBeam = New Stiffener("American", "IBEAM", "W6X15")
        ' `Id` must already be assigned, because the stiffener set is created from it.
        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)
        DisableValidation = False
    End Sub

    Public Overrides Sub Validate()

        ' The flag stops re-entry while `Parent?.Validate()` or the base validation calls back
        ' into this method.
        If DisableValidation Then Exit Sub
        DisableValidation = True


        Parent?.Validate()


        MyBase.Validate()
        Validate_Lug_PltPer()

        ' Worked example: with Bf = 6, Ts = 0.5 and W2 = 0.25, W1Max = (3 − 0.5 − 0.25) × 2 = 4.5.
        Dim W1Max As Double = (Bf / 2 - Ts.Inches - Math.Abs(W2.Inches.Value)) * 2
        Dim HsMax As Double = W1.Inches / 2 + Ts.Inches + Math.Abs(W2.Inches.Value)
        Dim TsMax As Double = Bf / 2 - W1.Inches / 2 - Math.Abs(W2.Inches.Value)
        Dim W2Max As Double = Bf / 2 - W1.Inches / 2 - Ts.Inches 'Workbook.xlsm errors if W2 = (Bf - W1)/2 - Ts
        Dim vMaxSide As Double = W1.Inches / 2 + Ts.Inches + Math.Abs(W2.Inches.Value)

        Dim Msg As String = $"The lug half depth (W1/2+Ts+Abs(W2) = {HsMax.ToString_Len}) is larger than half the beam half width ({(Bf / 2).ToString_Len}). {vbCrLf}Resolve by one or more of the following: {vbCrLf}Decrease width (W1 < {W1Max.ToString_Len}), {vbCrLf}Select beam with larger width (Bf > {vMaxSide.ToString_Len})"
        ' A thinner stiffener is suggested only when some stiffener thickness could still fit.
        If TsMax > 0.0 Then
            Msg &= $", {vbCrLf}Decrease Stiffener Thickness (Ts < {TsMax.ToString_Len})"
        End If
        If W2Max >= 0.0 Then
            Msg &= $", {vbCrLf}Decrease Lug hole Offset (W2 < {W2Max.ToString_Len})"
        End If

        ' The lug fails to fit when W1/2 + Ts + |W2| on each side exceeds the flange. With Bf = 6,
        ' Ts = 0.5 and W2 = 0.25, W1 = 4 needs 5.5 and passes, while W1 = 5 needs 6.5 and is
        ' flagged. The message is built every time but used only here.
        If (Bf < 2 * (W1.Inches / 2 + Ts.Inches + Math.Abs(W2.Inches.Value))) Then
            W1.AddError(Msg)
            W2.AddError(Msg)
            ' The same message is attached to W1, W2 and the beam and stiffener descriptions, so
            ' each related input shows it.
            Me.AddError(NameOf(AttachBeamDesc), Msg, Header)
            Me.AddError(NameOf(Me.StiffenersDesc), Msg, Header)
        End If

        ' Reset only after all checks, so later edits can trigger validation again.
        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property Welds_Lug(ByVal CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Return Welds_PltPer(CenterPoint)
        End Get
    End Property

    Public Overrides Sub FileIO(ByVal prefix As String)
        ' Keys are scoped per configuration; for example, prefix "A." becomes
        ' "A.Lug_IBeam_Transverse.". General data is read or written first, then lug data, beam
        ' and stiffeners.
        prefix = prefix & Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
        AttachBeam.FileIOLug(prefix)
        Stiffeners.FileIO(prefix)
    End Sub

    Public Overrides ReadOnly Property Lunbraced As Units.Length
        Get
            Return CType(LunbracedBacking1.CopyTo(Me), Units.Length)
        End Get
    End Property

    Public Overrides Function Entities(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal rX As Double, ByVal rY As Double, ByVal rZ As Double, ByVal Rotation_Angle As Double, ByVal Rotation_Vector As Vector3D, ByVal Rotation_Pt As Point3D, ByVal LugShiftRotate As ClsEntityTransformation, ByVal Chg_vpLug As ClsEntityChange_Collection, ByVal TextSize As Double, ByVal IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList

        ' Nothing is drawn when there is no load and the lug is not part of a lift system.
        If Not Loads.IsLoad And Not IsLiftSys Then Return New EntityList

        Dim mEntities As New EntityList
        'Generate lug entities
        mEntities.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

        'Create Stiffeners
        mEntities.AddRange(Entities_PartialStiffeners(HoleCenterPoint), "Lug")


        'Create beam model by setting an origin
        Dim profile_IBeam As List(Of ICurve) = Create_Geometry_IBeam(D, Bf, Tf, Tw)
        ' The beam length along Z comes from `LengthExtrusion`, and 0.01 is the extrusion
        ' tolerance.
        Dim solid As Solid = New Region(New CompositeCurve(profile_IBeam)).ExtrudeAsSolid(New Vector3D(0, 0, LengthExtrusion), 0.01)

        'I-beam flipped
        solid.Translate(0, -L1.Inches - L2.Inches, -LengthExtrusion() / 2)

        ' The beam goes on the "Attachment" layer, separate from the "Lug" layer.
        mEntities.Add(solid, "Attachment")

        If ShowDimensions Then mEntities.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, CSng(TextSize)))

        Return mEntities
    End Function

    ''' <summary>
    ''' With W1 = 4 the beam is 8 long. The translate above shifts it by −4 in Z, which centres it
    ''' on the lug.
    ''' </summary>
    Private Function LengthExtrusion() As Double
        'beam webs are rotated so the plane of the web is perpendicular to the plane of the lug base plate
        Return 2 * W1.Inches
    End Function

#Region "Check Calculations"
    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            ' Built on first access: the base checks plus the local stress check. Later calls
            ' return the cached list.
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks
                AddCheckLocalStress(_StressChecks)
            End If
            Return _StressChecks
        End Get
    End Property
#End Region

End Class
