' Defines the appurtenance method that applies to Canopy structures and registers its two figures.
' Appurtenance figures come from a Part 1 or a Part 2 instance, chosen by building height. Zones
' come from figure "1" only while this method is the active analysis type.
Imports ZalsaDex

<Serializable>
Public Class A722_CC_Ch30Pt4
	Inherits CC_Ch30Pt6Base

	Public Property Fig30_9_1AB As New A722_CC_Fig30_9_1AB
	Public Property Fig30_9_2AB As New A722_CC_Fig30_9_2AB

	Private ReadOnly A722CCCh30Pt1 As New A722_CC_Ch30Pt1
	Private ReadOnly A722CCCh30Pt2 As New A722_CC_Ch30Pt2

	Public Sub New()
		Figures.Add(Fig30_9_1AB)
		Figures.Add(Fig30_9_2AB)


		Dim _AppurtenanceCriteriaCollection As New ClsMethodCriteriaCollection From {
			New ClsMethodCriteria With {
			   .ValidStructureTypes = {"Canopy"}
			}
		}

		Method = New ClsMethod With {.Name = "Ch 30 Pt 4", .ToolTip = "Applies to building appurtenances such as roof overhangs, parapets and canopies.", .MethodCriteriaCol = _AppurtenanceCriteriaCollection}

		'A722 Removed this exception
		SpecialExposureBCriteria = False
	End Sub
	Public Overrides ReadOnly Property AppurtenanceFigures As CC_PartFigureBase
		Get
			' The comparison is inclusive, so a height of 60 uses Part 1 and a height of 60.5 uses
			' Part 2.
			If MainMenuGlobal.ASCE.Building.Ht <= 60 Then
				Return A722CCCh30Pt1
			Else
				Return A722CCCh30Pt2
			End If

		End Get
	End Property


	Public Overrides Function GetZones() As IEnumerable(Of String)


		' When another analysis type is active, its own zone list is returned instead.
		If MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType <> "Ch 30 Pt 4" Then Return MainMenuGlobal.ASCE.Standard.CCAnalysis.GetZones()

		Return CCHelper.GetCore(GetFigure("1")?.GetZones(), Nothing, True)

	End Function

End Class

''' <summary>
''' Keeps the inherited figure behaviour and changes only its reference label.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_9_1AB
	Inherits A716_CC_Fig30_11_1AB

	Public Sub New()
		Reference = $"{Ref.Fig}30.9-1A/B"
	End Sub
End Class
