Imports System.Windows.Media
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.Parents
Imports ZalsaDex.Output

''' <summary>
''' Lug welded to a channel web so it extends past the flange. It is analysed as a plate-parallel
''' lug on a C-shape attachment.
''' </summary>
<Serializable>
Public Class ClsConfig_Chan
	Inherits LugBase

#Region "Properties"

	Public Overrides ReadOnly Property DistHoleToBase As Double
		Get
			' The channel base sits Hl below the hole. Entities shifts the channel by -Hl to
			' match.
			Return Hl.Inches
		End Get
	End Property

#End Region

#Region "Grid_Selection"

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' Differs from the channel end configuration only in the third flag.
			Return UIEntries_Builder(False, True, False, True, True, False, False)
		End Get
	End Property

	Public Overrides ReadOnly Property KeyDiagram As ImageSource
		Get
			' The image named by KeyImage must exist in the QualaTia assembly under Resources/Key
			' Config, or the pack URI does not resolve.
			Return New System.Windows.Media.Imaging.BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
		End Get
	End Property

	Public Overrides ReadOnly Property KeyImage As String
		Get
			Dim strKeyImage As String

			Select Case IsBolted
				Case False
					strKeyImage = "Key_Lug_Channel_Web"
				Case Else
					' Bolted lugs use the shared plate-parallel bolted diagram, not a channel one.
					strKeyImage = "Key_Lug_Plate_Parallel_Bolted"
			End Select

			Return strKeyImage
		End Get
	End Property
#End Region

#Region "Constructors"
	Public Sub New()
		GridSelectItem = New GridSelectImageSettings With {
			.Text = "Channel Web",
			.ToolTip = "Lug is welded to web of the channel and oriented so that the lug extends beyond the flange of the channel.",
			.ImageSource = "/Resources/Config/Lug_Channel_Web.png"}
		' Id is part of every FileIO key, so changing it moves where values are stored and read.
		Me.Id = "Lug_Channel_Web"

		Me.SoloPostID = 7
		Me.AnalysisType = LugAnalysisTypes.PltPar
		Me.AttachmentType = "Beam"
		' The default attachment is a C8X11.5 channel. Its depth D bounds L1+L2-Hl in Validate.
		Me.AttachBeam = New Stiffener("American", "CHANNEL", "C8X11.5")

		Me.Loads = New ClsPtLoad_Collection

		'The lug is a pad that wraps around the attachment/stiffener on two sides.
		Me.IsLapTypeLug = True

		' Cleared last, once all defaults above are in place.
		Me.DisableValidation = False
	End Sub
#End Region

#Region "Validation"
	Public Overrides Sub Validate()
		' The flag stays set for the whole run, so a nested call back into Validate returns at
		' once.
		If Me.DisableValidation Then Exit Sub
		Me.DisableValidation = True

		'https://stackoverflow.com/questions/938355/proper-way-to-call-parent-method-in-vb-net
		'Call the parent's validation of the entry
		If Me.Parent Is Nothing Then
		Else
			' The parent is validated first so its values are current before this lug's checks.
			Me.Parent.Validate
		End If

		MyBase.Validate()
		Validate_Lug_PltPar()

		'L1+L2 = beam depth, which means the lug makes the lug slip fit between two flanges.
		'More narrowly, assume that part of the lug is in a gap between the two flanges similar to cantilever condition,
		'For the current lug analysis, as above, the shear force is taken by bearing on the bottom of the gap and the moment is taken by tension at 
		'    the top face of the lug.  This analysis essentailly assumes a point factor for the shear force at the top of the lug.
		'... When there are welds on the face of the lug and there is a lot of cantilever dimension beyond the gap.
		'... A different analysis is required.  However, the likely analysis is to look at a equivalent square of the lug.  For example, MEcalc's methods. (possible future enhancement.)

		Dim LenOverlay As Double = L1.Inches + L2.Inches - Hl.Inches

		Dim DepthChannel As Double = AttachBeam.D.Inches.Value

		Dim msgError As String =
			$"The lug portion overlapping with the beam (L1+L2-Hl = {LenOverlay.ToString_Len}) is longer than the Beam depth ({DepthChannel.ToString_Len}). " &
				$"{vbCrLf}Resolve by one or more of the following: {vbCrLf}1) Decrease L1, {vbCrLf}2) Decrease L2, {vbCrLf}3) Increase Hl, {vbCrLf}4) Select beam with larger depth."

		' The same limit, L1 + L2 - Hl <= D, is checked on each of L1, L2 and Hl. E.g. D = 8, Hl =
		' 1: L1 = 3, L2 = 6 gives 8 and passes; L2 = 7 gives 9 and fails.
		L1.Inches.ValueMeets("<=", DepthChannel - L2.Inches.Value + Hl.Inches.Value, msgError)
		L2.Inches.ValueMeets("<=", DepthChannel - L1.Inches + Hl.Inches, msgError)
		Hl.Inches.ValueMeets(">=", L1.Inches + L2.Inches.Value - DepthChannel, msgError)

		'-------------------------------------------
		Parents.GetParent(Of ClsLug)(Me)?.RaiseKeyDiagram()

		Me.DisableValidation = False
	End Sub
#End Region

#Region "Welds"
	Public Overrides Default ReadOnly Property Welds_Lug(CenterPoint As Point3D) As ClsSweep_Collection
		Get
			' Plate-parallel welds, matching AnalysisType PltPar.
			Return Welds_PltPar(CenterPoint)
		End Get
	End Property
#End Region

#Region "Load"

	Public Overrides Sub FileIO(prefix As String)
		' Keys become "<prefix><Id>.<name>", which keeps this configuration's values apart from
		' other lug configurations in the same file.
		prefix &= Id & "."

		FileIOGeneral(prefix)
		FileIOLugPltPar(prefix)
		' The channel section is saved with the lug so the selected shape comes back on load.
		AttachBeam.FileIOLug(prefix)
	End Sub

#End Region

#Region "Entities"


	Private Function LengthExtrusion() As Double
		' The channel is drawn twice the lug width, e.g. W1 = 4 gives a channel 8 long.
		Return W1.Inches.Value * 2
	End Function

	Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As devDept.Eyeshot.EntityList
		Dim EntColl = New devDept.Eyeshot.EntityList

		Try
			' On any exception the list keeps whatever was added before the failure.
			EntColl.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

			EntColl.AddRange(Entities_Dimension_Hl(HoleCenterPoint, LugShiftRotate, TextSize), "Dimensions")

			Return EntColl

		Catch ex As Exception
			Return EntColl
		End Try
	End Function


	Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double,
				 Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D,
		LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double,
			  IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As devDept.Eyeshot.EntityList
		'ICommand_Execute all entities and then add the dimensions.

		If Not Loads.IsLoad And Not IsLiftSys Then
			' Nothing is drawn for a lug with no load unless it is part of a lift system. Loads
			' must be set; the constructor sets it.
			Return New devDept.Eyeshot.EntityList
		End If

		Dim EntColl As New devDept.Eyeshot.EntityList

		Try
			'lug location on attachment
			EntColl.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt,
				LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

			If ShowDimensions Then EntColl.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

			'create attachment using points from select flanges and length of channel
			Dim geom = ZalsaDex.Eyeshot_Methods.Create_Geometry_Channel(D, Bf, Tf, Tw)
			Dim sldChannel = New Region(New CompositeCurve(geom)).ExtrudeAsSolid(New Vector3D(0, 0, LengthExtrusion), 0.01)
			' Rotating -90 degrees about Y turns the +Z extrusion of length L into X = -L..0.
			sldChannel.Rotate(-Math.PI / 2, Vector3D.AxisY)

			' The +L/2 shift centres the channel on X = 0, e.g. W1 = 4 gives X = -4..4. The -Hl
			' shift drops it Hl below the hole, and -T/2 moves it back half the lug thickness.
			sldChannel.Translate(New Vector3D(LengthExtrusion / 2, -Hl.Inches, -T.Inches / 2))
			' Bolt holes are cut before the solid goes into the list.
			Entities_AddBoltHoles(sldChannel, Ta)
			EntColl.Add(sldChannel, "Attachment")

			Return EntColl

		Catch ex As Exception
			Return EntColl
		End Try
	End Function

#End Region

#Region "Stress Analysis"

	Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
		Get
			' Built once on first access and reused until StressChecksReset clears the field.
			If _StressChecks Is Nothing Then
				_StressChecks = MyBase.StressChecks
				' Adds the local stress check to the base checks.
				AddCheckLocalStress(_StressChecks)
			End If

			Return _StressChecks
		End Get
	End Property

#End Region

End Class
