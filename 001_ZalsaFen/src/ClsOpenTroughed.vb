' Models an open building with a troughed roof, high at RHt at both ends and low at Eht in the
' middle, the reverse of the pitched profile. Panels, ColumnHeight and the height dimensions all
' follow that valley shape. DimensionsEntities reads the plan length and width from the building's
' current roof type rather than from this instance.
Imports System.Diagnostics.CodeAnalysis
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Ref.Ch27
Imports devDept.Eyeshot
Imports devDept.Geometry
<Serializable>
Public Class ClsOpenTroughed
	Inherits OpenRoofTypeBase

	Public Sub New()
		Header = "Troughed Roof"
		RoofTypeName = "Troughed"
		WidthSlopeFac = 4
		CurrentMWFRSRef = ZalsaDex.Ref.Ch27.Open.Troughed
	End Sub

	Public Overrides Function Panels() As ClsPanel_Collection

		' No panels are returned once the slope reaches 90 degrees.
		If SlopeValue >= 90 Then Return New ClsPanel_Collection()
		' The heights RHt, Eht, RHt describe the valley, with both ends high and the middle low.
		Dim OBJ As New ClsPanel_Collection
		'Add Roof Panel
		OBJ.Add_Roof_Split(D.Feet, L.Feet, RHt, Eht, RHt)
		'Add Fascia Panel
		If IsFascia Then OBJ.Add_Fascia(FasciaHeight.Feet, D.Feet, L.Feet, RHt, Eht, RHt)
		'Add Columns
		OBJ.Add(PanelsColumns)

		Return OBJ
	End Function

	Public Overrides Function DimensionsEntities(TextSize As Double) As EntityList
		Dim R As New EntityList
		Dim T As New ClsEntityTransformation
		Dim L As Double = ASCE.Standard.Building.CurrentRoofType.Length_Of_Ridge
		Dim w As Double = ASCE.Standard.Building.CurrentRoofType.WidthNorm_To_Ridge

		R.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(-L / 2, -w / 2, 0), New Point3D(L / 2, -w / 2, 0), L, Unit.Length.Ft_m_3places, Me.L_Var, T, TextSize, -0.25 * w, , True, , True), "Dimensions")
		R.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(L / 2, -w / 2, 0), New Point3D(L / 2, w / 2, 0), w, Unit.Length.Ft_m_3places, Me.W_Var, T, TextSize, 0.25 * L, , True, True), "Dimensions")
		Dim E As Double = ASCE.Standard.Building.EHt
		Dim H As Double = ASCE.Standard.Building.RHt
		R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, w / 2, 0), New Point3D(L / 2, 0, E), E, Unit.Length.Ft_m_3places, "EHt", T, TextSize, 0.35 * w, , True), "Dimensions")
		' RHt gets its own dimension only when it exceeds Eht, so two coinciding height lines are
		' never drawn.
		If Eht < RHt Then R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, -w / 2, 0), New Point3D(L / 2, -w / 2, H), H, Unit.Length.Ft_m_3places, "RHt", T, TextSize, -0.15 * w, , True), "Dimensions")
		Return R

	End Function

	<SuppressMessage("Design", "CA1065:Éviter de lever des exceptions dans des emplacements inattendus")>
	Protected Overrides Function ColumnHeight(Y As Double) As Object
		' Height runs linearly from Eht at Y = 0 to RHt at |Y| = L/2, less the roof's rise over
		' half the column width: L 40, RHt 16, Eht 12 and Y 10 give 14 before that reduction.
		Return Interpolate_LinLin(L.Feet / 2, Math.Abs(Y), 0, RHt, Eht) - ColumnWidth.Feet * 0.5 * Math.Tan(Slope.Radians)
	End Function

End Class
