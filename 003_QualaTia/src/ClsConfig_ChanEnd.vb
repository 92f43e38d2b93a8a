Imports System.Windows.Media
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.Parents
Imports ZalsaDex.Output

''' <summary>
''' Lug welded to a channel web and turned to extend past the channel end. Loc selects the outside
''' or inside face of the web.
''' </summary>
<Serializable>
Public Class ClsConfig_ChanEnd
	Inherits LugBase

#Region "Properties"

	Public Overrides ReadOnly Property DistHoleToBase As Double
		Get
			' The channel base sits Hl below the hole, matching the -Hl shift in Entities.
			Return Hl.Inches
		End Get
	End Property

#End Region

#Region "GridSelect"

	Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
		Get
			' The third flag is True here and False in the web configuration.
			Return UIEntries_Builder(False, True, True, True, True, False, False)
		End Get
	End Property

	Public Overrides ReadOnly Property KeyDiagram As ImageSource
		Get
			' KeyImage must name a resource under Resources/Key Config in QualaTia.
			Return New System.Windows.Media.Imaging.BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
		End Get
	End Property

	Public Overrides ReadOnly Property KeyImage As String
		Get
			Dim strKeyImage As String

			Select Case IsBolted
				Case False
					strKeyImage = "Key_Lug_Channel_End"
				Case Else
					' Bolted lugs share the plate-parallel bolted diagram.
					strKeyImage = "Key_Lug_Plate_Parallel_Bolted"
			End Select

			Return strKeyImage
		End Get
	End Property

#End Region

#Region "Validation"

	Public Overrides Sub Validate()
		If Me.DisableValidation Then Exit Sub
		' Set for the whole run so a nested call back into Validate returns at once.
		Me.DisableValidation = True

		'Call the parent's validation of the entry
		'https://stackoverflow.com/questions/938355/proper-way-to-call-parent-method-in-vb-net
		If Me.Parent Is Nothing Then
		Else
			' The parent is validated first so its values are current before the checks below.
			Me.Parent.Validate
		End If

		MyBase.Validate()

		Validate_Lug_PltPar()

		' Ataaches to end of beam.  Angled 15 degrees to avoid the beam end and allow for corner radius.
		' NON OOS lugs can attach to outside or inside of the channel.
		'The outside geometry of the lug must stream-line with the end of the beam.
		'The dimension of the lug is the width of the beam. 
		'It must also meet the weld.  15 degrees is needed to have room for the weld.
		'... The angle can vary on the radius of the beam.
		Dim LenOverlay = W1.Inches.Value + 2 * Twa.Inches

		' Inside, the lug sits between the flanges, so D - 2Tf is used, e.g. D = 8, Tf = 0.4 gives
		' 7.2. Any Loc other than "Inside" uses the full D.
		Dim WidthChannel As Double = If(Loc = "Inside",
						AttachBeam.D.Inches - AttachBeam.Tf.Inches * 2,
						CDbl(AttachBeam.D.Inches))

		Dim msgError As String =
			$"The lug width (including weld) ({LenOverlay.ToString_Len}) is larger than the beam depth ({WidthChannel.ToString_Len}). " &
				$"{vbCrLf}Resolve by one or more of the following: {vbCrLf}1) Decrease Lug Width (W1), {vbCrLf}2) Decrease weld size (Twa), {vbCrLf}3) Select beam with larger depth."

		' The lug plus a weld on each side must fit: W1 + 2Twa <= width. E.g. a width of 7.2 with
		' Twa = 0.5 allows W1 up to 6.2.
		W1.Inches.ValueMeets("<=", WidthChannel - 2 * Twa.Inches, msgError)

		' The same limit solved for Twa, checked only while Twa is shown. E.g. a width of 7.2 with
		' W1 = 6 allows Twa up to 0.6.
		If Twa.IsVisible Then Twa.Inches.ValueMeets("<=", (WidthChannel - W1.Inches) * 0.5, msgError)

		'-------------------------------------------
		Parents.GetParent(Of ClsLug)(Me)?.RaiseKeyDiagram()

		Me.DisableValidation = False
	End Sub
#End Region

#Region "Welds"

	Public Overrides Default ReadOnly Property Welds_Lug(CenterPoint As Point3D) As ClsSweep_Collection
		Get
			Return Welds_PltPar(CenterPoint)
		End Get
	End Property

#End Region

#Region "Load"

	Public Overrides Sub FileIO(prefix As String)
		prefix &= Id & "."

		FileIOGeneral(prefix)
		FileIOLugPltPar(prefix)
		AttachBeam.FileIOLug(prefix)
		' Loc is saved only by this configuration, under "<prefix><Id>.Loc".
		ValretroFileIO.LineIO(prefix & "Loc", _Loc, "Outside")
	End Sub

#End Region

	Public Sub New()
		GridSelectItem = New GridSelectImageSettings With {
			.Text = "Channel End",
			.ToolTip = "Lug is welded to web of the channel and rotated so that is extending beyond the end of the channel.",
			.ImageSource = "/Resources/Config/Lug_Channel_End.png"}
		' Id is part of every FileIO key, so changing it moves where values are stored and read.
		Me.Id = "Lug_Channel_End"

		Me.SoloPostID = 11
		Me.AnalysisType = LugAnalysisTypes.PltPar
		Me.AttachmentType = "Beam"
		Me.AttachBeam = New Stiffener("American", "CHANNEL", "C8X11.5")

		'Attachment location
		Me.IsLapTypeLug = True
		Me.LocDesc = "Lug Location On Channel"

		' Cleared last, once all defaults above are in place.
		DisableValidation = False
	End Sub

#Region "Entities"


	Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As devDept.Eyeshot.EntityList
		Dim EntColl = New devDept.Eyeshot.EntityList

		Try
			EntColl.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

			EntColl.AddRange(Entities_Dimension_Hl(HoleCenterPoint, LugShiftRotate, TextSize), "Dimensions")

			Return EntColl

		Catch ex As Exception
			' On any exception this returns the partial list, as the web configuration does.
			Return EntColl
		End Try
	End Function

	Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double,
				 Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D,
			 LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Double,
			  IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As devDept.Eyeshot.EntityList
		'ICommand_Execute all entities and then add the dimensions.

		If Not Loads.IsLoad And Not IsLiftSys Then
			' Nothing is drawn for a lug with no load unless it is part of a lift system.
			Return New devDept.Eyeshot.EntityList
		End If

		Dim EntColl As New devDept.Eyeshot.EntityList

		Try
			'lug location on attachment
			EntColl.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt,
												 LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))

			'create attachment using points from select flanges and length of channel
			Dim geom = ZalsaDex.Eyeshot_Methods.Create_Geometry_Channel(D, Bf, Tf, Tw)
			' The channel length is the lug overlap L1+L2-Hl plus 4, e.g. L1 = 3, L2 = 4, Hl = 1
			' gives 10.
			Dim sldChannel = New Region(New CompositeCurve(geom)).ExtrudeAsSolid(New Vector3D(0, 0, L1.Inches + L2.Inches - Hl.Inches + 4), 0.01)
			' Rotating +90 degrees about X sends the +Z extrusion along -Y.
			sldChannel.Rotate(Math.PI / 2, Vector3D.AxisX)

			Dim TranslateZ As Double

			' Any Loc other than "Outside" is drawn as inside.
			If Loc = "Outside" Then
				TranslateZ = -T.Inches / 2
				sldChannel.Rotate(-Math.PI / 2, Vector3D.AxisY)
				sldChannel.Translate(New Vector3D(-D / 2, -Hl.Inches, TranslateZ))
			Else
				' The inside case sits a further web thickness Tw back in Z. The section also
				' turns the other way about Y and shifts +D/2 rather than -D/2 in X.
				TranslateZ = -T.Inches / 2 - Tw
				sldChannel.Rotate(Math.PI / 2, Vector3D.AxisY)
				sldChannel.Translate(New Vector3D(D / 2, -Hl.Inches, TranslateZ))
			End If

			Entities_AddBoltHoles(sldChannel, Ta)
			EntColl.Add(sldChannel, "Attachment")

			' Dimensions are added after the channel solid here.
			If ShowDimensions Then EntColl.AddRange(Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))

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
				AddCheckLocalStress(_StressChecks)
			End If

			Return _StressChecks
		End Get
	End Property

#End Region

End Class
