' Models a lug welded flat against a plate, with an optional bolted variant. The constructor sets
' the identity, a plate-parallel analysis type, an attach plate and the lap-type flag. `Entities`
' draws the base lug, then a backing plate of thickness Ta, then cuts bolt holes.
' `Entities_Dimension` adds the Hl dimension to the base dimensions. `KeyImage` picks its picture
' from `IsBolted`, and `Validate` asks the parent lug to refresh the key diagram so the picture
' follows that choice.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports ZalsaDex
''' <summary>
''' Plate Parallel configuration
''' </summary>
<Serializable>
Public Class ClsConfig_PltPar : Inherits LugBase

    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            ' Here the hole-to-base distance is Hl, not L1 + L2 as in the perpendicular
            ' configurations.
            Return Hl.Inches
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return UIEntries_Builder(False, True, False, True, True, False, False)
        End Get
    End Property

    Public Overrides Sub FileIO(ByVal prefix As String)
        prefix = prefix & Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPar(prefix)
    End Sub

    Public Overrides ReadOnly Property KeyDiagram As ImageSource
        Get
            ' The resource path depends on `KeyImage`, so the image changes when `IsBolted`
            ' changes.
            Return New BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
        End Get
    End Property

    Public Overrides ReadOnly Property KeyImage As String
        Get
            If IsBolted Then
                Return "Key_Lug_Plate_Parallel_Bolted"
            Else
                Return "Key_Lug_Plate_Parallel"
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Welds_Lug(ByVal CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Return Welds_PltPar(CenterPoint)
        End Get
    End Property

    Public Sub New()
        GridSelectItem = New GridSelectImageSettings With {
            .Text = "Plate Parallel",
            .ToolTip = "Lug is welded to a plate so that the plane of the lug is parallel with the plane of the plate.",
            .ImageSource = "/Resources/Config/Lug_Plate_Parallel.png"
        }
        Id = "Lug_Plate_Parallel"
        SoloPostID = 8
        AnalysisType = LugAnalysisTypes.PltPar
        AttachmentType = "Plate"
        AttachPlate = New ClsAttachPlate
        ' Marks this as a lap-type lug, unlike the perpendicular configurations.
        IsLapTypeLug = True
        DisableValidation = False
    End Sub

    Public Overrides Function Entities_Dimension(ByVal LugShiftRotate As ClsEntityTransformation, ByVal Chg_vpLug As ClsEntityChange_Collection, ByVal TextSize As Single) As EntityList
        Dim entArrow As New EntityList
        ' If any step fails, the dimensions collected so far are returned instead of an exception.
        Try
            'Call Dimensions from Base Class
            entArrow.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, CSng(TextSize)))


            entArrow.AddRange(Entities_Dimension_Hl(HoleCenterPoint, LugShiftRotate, CSng(TextSize)), "Dimensions")

            Return entArrow
        Catch ex As Exception
            Return entArrow
        End Try
    End Function

    '   --- lLug_Plate_Parallel_Bolted ---
    Public Overrides Function Entities(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal rX As Double, ByVal rY As Double, ByVal rZ As Double, ByVal Rotation_Angle As Double, ByVal Rotation_Vector As Vector3D, ByVal Rotation_Pt As Point3D, ByVal LugShiftRotate As ClsEntityTransformation, ByVal Chg_vpLug As ClsEntityChange_Collection, ByVal TextSize As Double, ByVal IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList

        If Not Loads.IsLoad And Not IsLiftSys Then Return New EntityList

        Dim mEntities As New EntityList
        Try
            'Generate lug entities
            mEntities.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

            '--- Lug_Plate_Parallel_Bolted ---

            Dim solid As Solid = New Region(New CompositeCurve(Create_Geometry_FlatPlt(L1.Inches.Value + L2.Inches.Value + Hl.Inches.Value + 2 * T.Inches, 1.5 * W1.Inches))).ExtrudeAsSolid(New Vector3D(0, 0, -Ta.Inches), 0.01)

            ' The plate is L1 + L2 + Hl + 2T long and 1.5·W1 wide; for example, L1 = 2, L2 = 1, Hl
            ' = 3, T = 0.5 and W1 = 4 give 7 × 6. It is extruded by Ta along −Z, then moved by −W2
            ' and −Hl and by half the lug thickness, so it sits behind the lug face.
            solid.Translate(-W2.Inches, -Hl.Inches, -T.Inches / 2)

            ' Bolt holes are cut through the full plate thickness Ta.
            Entities_AddBoltHoles(solid, Ta)

            mEntities.Add(solid, "Attachment")

            If ShowDimensions Then mEntities.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, CSng(TextSize)))

            Return mEntities
        Catch ex As Exception
            ' Geometry built before a failure is still returned.
            Return mEntities
        End Try
    End Function

#Region "Property Validation"

#Region "Check Calculations"
    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks
                AddCheckLocalStress(_StressChecks)
            End If
            Return _StressChecks
        End Get
    End Property
#End Region

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' The parent is validated first, and the re-entry flag blocks it from calling back into
        ' this method.
        Parent?.Validate()
        MyBase.Validate()
        Validate_Lug_PltPar()

        ' The key picture depends on `IsBolted`, so the owning lug, if any, is told to redraw it.
        GetParent(Of ClsLug)(Me)?.RaiseKeyDiagram()
        DisableValidation = False
    End Sub
#End Region


End Class
