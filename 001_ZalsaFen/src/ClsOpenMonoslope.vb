' Models an open building whose roof is a single plane falling from RHt at one end of the
' ridge-length axis to Eht at the other. Panels builds the roof, optional fascia and column panels
' along that profile. DimensionsEntities draws the plan and height dimensions. ColumnHeight places
' each column top on the same sloping line.
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.CompilerServices
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Ref.Ch27
Imports MwindFunctions
Imports devDept.Eyeshot
Imports devDept.Geometry
<Serializable>
Public Class ClsOpenMonoslope
	Inherits OpenRoofTypeBase

	Public Sub New()
		Header = "Monoslope Roof"
		RoofTypeName = "Open Monoslope"
		WidthSlopeFac = 2
		CurrentMWFRSRef = ZalsaDex.Ref.Ch27.Open.Monoslope
	End Sub

	Public Overrides Function Panels() As ClsPanel_Collection

		' A slope of 90 degrees or more yields an empty collection, so no roof, fascia or columns
		' are produced.
		If SlopeValue >= 90 Then Return New ClsPanel_Collection()
		' The roof heights go RHt, their mean, then Eht, so both halves of the split stay in one
		' plane: RHt 20 and Eht 12 give 16 in the middle.
		Dim OBJ As New ClsPanel_Collection
		'Add Roof Panel
		OBJ.Add_Roof_Split(D.Feet, L.Feet, RHt, (RHt + Eht) / 2, Eht)
		'Add Fascia Panel
		If IsFascia Then OBJ.Add_Fascia(FasciaHeight.Feet, D.Feet, L.Feet, RHt, Ht, Eht)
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
		R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, w / 2, 0), New Point3D(L / 2, w / 2, E), E, Unit.Length.Ft_m_3places, "EHt", T, TextSize, 0.25 * w, , True), "Dimensions")
		' RHt is dimensioned only when it is above Eht; when they are equal, the EHt line already
		' shows that height.
		If Eht < RHt Then R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, -w / 2, 0), New Point3D(L / 2, -w / 2, H), H, Unit.Length.Ft_m_3places, "RHt", T, TextSize, -0.5 * w, , True), "Dimensions")
		Return R

	End Function

	<SuppressMessage("Design", "CA1065:Éviter de lever des exceptions dans des emplacements inattendus")>
	Protected Overrides Function ColumnHeight(Y As Double) As Object
		' Interpolates linearly from RHt at Y = -L/2 to Eht at Y = L/2: with L 40, RHt 20 and Eht
		' 12, a column at Y 10 gets 20 - 8 × 30/40 = 14.
		Return Interpolate_LinLin(-L.Feet / 2, Y, L.Feet / 2, RHt, Eht) - 0 * ColumnWidth.Feet * 0.5 * Math.Tan(Slope.Radians)
	End Function

End Class
