' Defines the multi-gable roof figure for slopes above 30° up to 45°, the range left over by the
' 10 to 30° figure's criteria. Its three zones share one positive line. Unlike that figure, it
' sets no geometry delegates and adds no special criteria.
Imports ZalsaDex

<System.Serializable()> Public Class A716_CC_Fig30_3_4_30to45Deg
    Inherits CCFigureBase

    Public Sub New()
        Reference = Ref.Fig & "30.3-4"
        ImageName = "A716_Fig30_3_4"

        ' Zones 1, 2 and 3 all reuse this positive line; only their negative lines differ.
        Dim GCpPositive As New CCZoneLines(10, 100, 1.0, 0.8)


        'Add lower roof zone 1
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.0, -1.1)})

        'Add lower roof zone 2
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.5, -1.7)})

        'Add lower roof zone 3
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.6, -1.7)})


        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"MultiGabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 30), New ClsValueCriteria("<=", 45)}}
        CustomAreas = {20, 50}

    End Sub


End Class
