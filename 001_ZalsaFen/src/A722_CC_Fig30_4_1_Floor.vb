' Defines zone 4* pressure coefficients for floors, with positive and negative GCp lines, and
' limits the figure to non-open buildings taller than 60.
Imports ZalsaDex

<Serializable>
Public Class A722_CC_Fig30_4_1_Floor
	Inherits A722_CC_Fig30_4_1

	Public Sub New()
		Reference = $"{Ref.Fig}30.4-1"
		ImageName = $"A716_Fig30_5_1"

		Dim Zone4CriteriaPositive As New CCZoneLines(20, 500, 0.9, 0.6)

		' Only zone 4* is given coefficient lines here, although zones 1 to 3 are also listed as
		' valid below.
		Zones.Add(New CCZones(Me) With {
				   .Zones = {"4*"},
				   .GCpPositive = Zone4CriteriaPositive,
				   .GCpNegative = New CCZoneLines(20, 500, -0.9, -0.7)
				   })

		Dim _criteria = New ClsMethodCriteria With {
			.ValidStructureTypes = {"Building"},
			.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"},
			.ValidRoofTypes = {"Floor"},
			.ValidZoneTypes = {"1", "2", "3", "4*"},
			.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60)}
		}

		Criteria = _criteria
	End Sub

End Class
