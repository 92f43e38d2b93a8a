' Models an open building with a symmetric pitched roof, at Eht at both ends and at RHt in the
' middle, and allows transverse frames.
Imports System.Diagnostics.CodeAnalysis
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Ref.Ch27
<Serializable>
Public Class ClsOpenPitched
	Inherits OpenRoofTypeBase

	Public Sub New()
		Header = "Pitched Roof"
		RoofTypeName = "Pitched"
		WidthSlopeFac = 4
		CurrentMWFRSRef = ZalsaDex.Ref.Ch27.Open.Pitched
		TransverseFramesAllowed = True
	End Sub

	Public Overrides Function Panels() As ClsPanel_Collection

		If SlopeValue >= 90 Then Return New ClsPanel_Collection()
		Dim OBJ As New ClsPanel_Collection
		'Add Roof Panel
		OBJ.Add_Roof_Split(D.Feet, L.Feet, Eht, RHt, Eht)
		'Add Fascia Panel
		If IsFascia Then OBJ.Add_Fascia(FasciaHeight.Feet, D.Feet, L.Feet, Eht, RHt, Eht)
		'Add Columns
		OBJ.Add(PanelsColumns)

		Return OBJ
	End Function

	<SuppressMessage("Design", "CA1065:Éviter de lever des exceptions dans des emplacements inattendus")>
	Protected Overrides Function ColumnHeight(Y As Double) As Object
		' Height rises linearly from Eht at |Y| = L/2 to RHt at Y = 0, then drops by the roof's
		' rise over half the column width: L 40, RHt 16, Eht 12 and Y -10 give 14 before that
		' drop.
		Return Interpolate_LinLin(L.Feet / 2, Math.Abs(Y), 0, Eht, RHt) - ColumnWidth.Feet * 0.5 * Math.Tan(Slope.Radians)
	End Function

End Class
