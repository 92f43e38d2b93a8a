' Defines the monoslope roof figure for slopes above 3° up to 10°. Its five roof zones share one
' positive line, and each has its own negative line and geometry delegate. The ValidZoneTypes list
' in the criteria names exactly the five zones added. Slopes of 3° or less fall to the separate
' class built on Fig 30.3-2A.
Imports ZalsaDex

<System.Serializable()> Public Class A716_CC_Fig30_3_5a
    Inherits CCFigureBase

    Public Sub New()
        Reference = Ref.Fig & "30.3-5A"
        ImageName = "A716_Fig30_3_5A"

        ' All five zones reuse this line. Zone 1's negative line is flat at -1.1 at both ends, and
        ' the primed zones pass Nothing as the second geometry argument.
        Dim GCpPositive As New CCZoneLines(10, 100, 0.3, 0.2)


        'Add upper roof zone 1
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.1, -1.1), .DelegateGeometries = Function(x) A716CC.Monoslope5AZone1(x)})

        'Add upper roof zone 2
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.3, -1.2), .DelegateGeometries = Function(x) A716CC.Monoslope5AZone2(x)})

        'Add upper roof zone 2'
        Zones.Add(New CCZones(Me) With {.Zones = {"2'"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.6, -1.5), .DelegateGeometries = Function(x) A716CC.Monoslope5AZone2Prime(x, Nothing)})

        'Add upper roof zone 3
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.8, -1.2), .DelegateGeometries = Function(x) A716CC.Monoslope5AZone3(x)})

        'Add upper roof zone 3'
        Zones.Add(New CCZones(Me) With {.Zones = {"3'"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.6, -1.6), .DelegateGeometries = Function(x) A716CC.Monoslope5AZone3Prime(x, Nothing)})


        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}, .ValidRoofTypes = {"Monoslope"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 3), New ClsValueCriteria("<=", 10)}, .ValidZoneTypes = {"1", "2", "2'", "3", "3'"}}
        CustomAreas = {20, 50}

    End Sub


End Class
