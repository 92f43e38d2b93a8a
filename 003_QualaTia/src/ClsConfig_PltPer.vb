' Models a lug welded upright on a plate, with the lug plane perpendicular to the plate. The
' constructor sets the identity, a plate-perpendicular analysis type, an attach plate and a
' stiffener set keyed by `Id`. `Validate` runs parent, base and plate-perpendicular checks under a
' re-entry flag. `Entities` combines the base lug, partial stiffeners, repad and an La × Wa × Ta
' base plate placed under the lug at Y = −(L1 + L2), then adds dimensions. `OutlineStiffener`
' gives a rectangular stiffener outline when the stiffeners are valid.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.ComponentModel
Imports ZalsaDex
''' <summary>
''' Plate Perpendicular configuration
''' </summary>
<Serializable>
Public Class ClsConfig_PltPer : Inherits LugBase

    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            ' The lug base sits L1 + L2 below the hole centre; the plate and its dimensions are
            ' placed at this same offset.
            Return L1.Inches + L2.Inches.Value
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return UIEntries_Builder(True, False, False, False, True, False, False)
        End Get
    End Property

    Public Overrides Sub FileIO(ByVal prefix As String)
        prefix = prefix & Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPer(prefix)
    End Sub

    Public Sub New()
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "Plate Perpendicular",
            .ToolTip = "Lug is welded to the plate so that the plane of the lug is perpendicular with the plane of the plate.",
            .ImageSource = "/Resources/Config/Lug_Plate_Perpendicular.png"
            }
        Id = "Lug_Plate_Perpendicular"
        SoloPostID = 9
        AnalysisType = LugAnalysisTypes.PltPer
        AttachmentType = "Plate"
        AttachPlate = New ClsAttachPlate
        ' `Id` must be set first, because the stiffener set is keyed by it.
        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)
        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property Lunbraced As Units.Length
        Get
            Return CType(LunbracedBacking1.CopyTo(Me), Units.Length)
        End Get
    End Property

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True

        Parent?.Validate()

        MyBase.Validate()
        Validate_Lug_PltPer()
        ' The flag is reset only after all checks, so later edits can validate again.
        DisableValidation = False
    End Sub
    Public Overrides ReadOnly Property Welds_Lug(ByVal CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Return Welds_PltPer(CenterPoint)
        End Get
    End Property

#Region "Stiffeners"

    Public Overrides ReadOnly Property OutlineStiffener(ByVal CenterPoint As Point3D) As List(Of ICurve)
        Get
            ' Returns Nothing when the stiffeners are invalid or L1 is not positive, so callers
            ' must handle a missing outline.
            If Stiffeners.IsStiffValid AndAlso L1.Inches > 0.0 Then
                Dim entLine As New ClsLineClosedLoop
                ' The loop starts beside the lug at X = −(W1/2 + W2 + Ts), for example −2.5 for W1
                ' = 4, W2 = 0 and Ts = 0.5, at the lug base Y = −L2 and at Z = −Ws/2. It then goes
                ' down L1, across Ws and back up L1, and the closed loop supplies the last side.
                entLine.Add(CenterPoint, X:=-W1.Inches / 2 - W2.Inches - Ts.Inches, Y:=-L2.Inches, Z:=-Ws.Inches / 2)
                entLine.AddRelativeToLast(0.0, -L1.Inches, 0.0)
                entLine.AddRelativeToLast(0.0, 0.0, Ws.Inches)
                entLine.AddRelativeToLast(0.0, L1.Inches, 0.0)
                Return entLine.ListICurve
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

    Public Overrides Function Entities_Dimension(ByVal LugShiftRotate As ClsEntityTransformation, ByVal Chg_vpLug As ClsEntityChange_Collection, ByVal TextSize As Single) As EntityList
        Dim entArrow As New EntityList

        Try

            'Call Dimensions from Base Class
            entArrow.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

            'Base Plate La Wa
            entArrow.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(-La.Inches / 2, -L1.Inches - L2.Inches, Wa.Inches / 2), New Point3D(La.Inches / 2, -L1.Inches - L2.Inches, Wa.Inches / 2), La.Inches.Value, PublicUnits.Unit.Length.In_mm, "La", LugShiftRotate, CDbl(TextSize), 4 * Ta.Inches, True, False, False, True), "Dimensions")
            ' The Wa dimension runs across the plate in the YZ plane at X = +La/2.
            entArrow.Add(DimensionHorizontal.Create(Plane.YZ, New Point3D(La.Inches / 2, -L1.Inches - L2.Inches, -Wa.Inches / 2), New Point3D(La.Inches / 2, -L1.Inches - L2.Inches, Wa.Inches / 2), Wa.Inches.Value, PublicUnits.Unit.Length.In_mm, "Wa", LugShiftRotate, CDbl(TextSize), Ta.Inches * 4, True, False, False, True), "Dimensions")
            'Plate Thickness Parameter
            Dim pDimPt2 As New Point3D(-La.Inches / 2, -L1.Inches - L2.Inches, Wa.Inches / 2)
            ' This point is one thickness Ta below the top face, matching the plate extruded along
            ' −Y.
            Dim pDimPt3 As New Point3D(-La.Inches / 2, -L1.Inches - L2.Inches - Ta.Inches, Wa.Inches / 2)
            entArrow.Add(DimensionVertical.Create(Plane.XY, pDimPt2, pDimPt3, Ta.Inches.Value, PublicUnits.Unit.Length.In_mm, "Ta", LugShiftRotate, CDbl(TextSize), -4 * Ta.Inches, True, True), "Dimensions")

            Return entArrow
        Catch ex As Exception
            ' Dimensions built before a failure are still returned.
            Return entArrow
        End Try
    End Function

    Public Overrides Function Entities(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal rX As Double, ByVal rY As Double, ByVal rZ As Double, ByVal Rotation_Angle As Double, ByVal Rotation_Vector As Vector3D, ByVal Rotation_Pt As Point3D, ByVal LugShiftRotate As ClsEntityTransformation, ByVal Chg_vpLug As ClsEntityChange_Collection, ByVal TextSize As Double, ByVal IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList

        ' Nothing is drawn when there is no load and the lug is not part of a lift system.
        If Not Loads.IsLoad And Not IsLiftSys Then Return New EntityList

        Dim mEntities As New EntityList
        Try
            'Generate lug entities
            mEntities.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

            'Create Welds
            mEntities.AddRange(Entities_PartialStiffeners(HoleCenterPoint), "Welds")

            'Create Repad
            mEntities.AddRange(Entities_Repad(HoleCenterPoint), "Attachment")

            'Create attachment base plate
            Dim profilePlatePerp As List(Of ICurve) = Create_Geometry_FltPer(La.Inches, Wa.Inches)

            ' The plate is skipped unless La, Wa and Ta are all positive, so an unsized plate
            ' draws nothing.
            If La.Inches > 0.0 And Wa.Inches > 0.0 And Ta.Inches > 0.0 Then
                ' Extruding along −Y places the plate under the lug base, not through it.
                Dim solidPlatePerp As Solid = New Region(New CompositeCurve(profilePlatePerp)).ExtrudeAsSolid(New Vector3D(0, -Ta.Inches, 0), 0.01)

                'Translate based on origin of lug
                solidPlatePerp.Translate(0, -L1.Inches - L2.Inches, 0)

                ' The plate, like the repad, goes on the "Attachment" layer.
                mEntities.Add(solidPlatePerp, "Attachment")
            End If
            If ShowDimensions Then mEntities.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, CSng(TextSize)))

            Return mEntities
        Catch ex As Exception
            Return mEntities
        End Try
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
