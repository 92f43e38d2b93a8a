Option Explicit On
Option Strict On
Imports ZalsaDex

''' <summary>
''' Monoslope Roofs, 0.25 ≤ h/L ≤ 2.5, 0 ≤ L/B ≤ 1
''' From ASCE 7-16 Figure 30.3-5B
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_5b
    Inherits CCFigureBase

    ''' <summary>
    ''' Monoslope Roofs, 0.25 ≤ h/L ≤ 2.5, 0 ≤ L/B ≤ 1
    ''' From ASCE 7-16 Figure 30.3-5B
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}30.3-5B"
        ImageName = "A716_Fig30_3_5B"
        'at zones of common edges (e.g used for A,B, and 1/h ratio ZoneGCpsPos), use biggest number in since it would be most conservative. Easier to leave alone than to combine into boxes like in excel sometimes.
        'Do as one line and re-use where possible
        Dim PosLineAll = New CCZoneLines(10, 100, 0.4, 0.3)
        ' The three zones share PosLineAll, so changing its values changes the positive GCp of
        ' zones 1, 2 and 3 together. Each line takes area breakpoints, then the coefficients at
        ' them. For example, zone 1 negative is -1.3 at 10 and -1.1 at 100.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = PosLineAll,
                .GCpNegative = New CCZoneLines(10, 100, -1.3, -1.1), .DelegateGeometries = AddressOf A716CC.Monoslope5BZone1})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = PosLineAll,
                .GCpNegative = New CCZoneLines(10, 100, -1.6, -1.2), .DelegateGeometries = AddressOf A716CC.Monoslope5BZone2})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = PosLineAll,
                .GCpNegative = New CCZoneLines(10, 100, -2.9, -2), .DelegateGeometries = AddressOf A716CC.Monoslope5BZone3})

        'Define Building Criteria for Method
        Dim MethodCriteria As New ClsMethodCriteria 'value of entire for this figure
        MethodCriteria.ValidStructureTypes = {"Building", "Solar Panels on Roof"}
        MethodCriteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}
        MethodCriteria.ValidRoofTypes = {"Monoslope"} 'h/L .25 to 2.5
        MethodCriteria.HtCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria("<=", 60)} 'less than min case in code is 60 ft, so no need for warning valid for all heights
        ' A slope of exactly 10 is rejected and exactly 30 is accepted; the open-building class
        ' below uses the same bounds, so keep the two in step.
        MethodCriteria.SlopeCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria(">", 10), New ClsValueCriteria("<=", 30)}
        ' Keep this list in step with the zone names added above.
        MethodCriteria.ValidZoneTypes = {"1", "2", "3"}
        Criteria = MethodCriteria

        CustomAreas = {20, 50}
    End Sub
End Class

''' <summary>
''' Monoslope Roofs, 0.25 ≤ h/L ≤ 2.5, 0 ≤ L/B ≤ 1, Open Buildings w/ Monoslope Canopies
''' From ASCE 7-16 Figure 30.3-5B open buildings.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_5b_OH
    Inherits CCFigureBase

    ''' <summary>
    ''' Monoslope Roofs, 0.25 ≤ h/L ≤ 2.5, 0 ≤ L/B ≤ 1, Open Buildings w/ Monoslope Canopies
    ''' From ASCE 7-16 Figure 30.3-5B open buildings.
    ''' </summary>
    Public Sub New()

        Reference = $"{Ref.Fig}30.3-5B"
        ImageName = "A716_Fig30_3_5B"
        'at zones of common edges (e.g used for A,B, and 1/h ratio ZoneGCpsPos), use biggest number in since it would be most conservative. Easier to leave alone than to combine into boxes like in excel sometimes.
        'Do as one line and re-use where possible
        Dim PosLineAll = New CCZoneLines(10, 100, 0.4, 0.3)
        ' Each zone covers both the _OH and _OHS names with the same coefficients as the closed
        ' figure, and no geometry delegate is set.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"},
                .GCpPositive = PosLineAll, .GCpNegative = New CCZoneLines(10, 100, -1.3, -1.1)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"},
                .GCpPositive = PosLineAll, .GCpNegative = New CCZoneLines(10, 100, -1.6, -1.2)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"},
                .GCpPositive = PosLineAll, .GCpNegative = New CCZoneLines(10, 100, -2.9, -2)})

        'Define Building Criteria for Method
        Dim MethodCriteria As New ClsMethodCriteria 'value of entire for this figure
        MethodCriteria.ValidStructureTypes = {"Building", "Solar Panels on Roof"}
        ' Unlike the closed figure, "Partially Open" is not listed here.
        MethodCriteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed"}
        MethodCriteria.ValidRoofTypes = {"Monoslope"}
        MethodCriteria.HtCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria("<=", 60)} 'less than min case in code is 60 ft, so no need for warning valid for all heights
        MethodCriteria.SlopeCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria(">", 10), New ClsValueCriteria("<=", 30)}
        MethodCriteria.ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}
        Criteria = MethodCriteria

        CustomAreas = {20, 50}

        ' One roof instance is shared as AddedClass by all six special criteria below.
        Dim RoofClass = New A716_CC_Fig30_3_5b()
        Dim NoteList = {"ASCE 7-16  Para 30.9is unclear for Monoslope roofs so ASCE 7-22 approach is being followed.",
            "Overhang GCp determined from adding applicable roof GCp on top to applicable Wall GCp on bottom"}
        ' There is one entry per zone name. The overhang GCp is wall zone 4 of Fig. 30.3-1 plus
        ' the matching roof zone 1, 2 or 3 of this figure, as the second note states. The _OH and
        ' _OHS entries differ only in ValidZoneTypes, so a new zone name needs its own entry.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"1_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"1_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"2_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"2_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"3_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3",
            .AddedClass = RoofClass, .AlternateNotes = NoteList, .ValidPositive = False, .ValidZoneTypes = {"3_OHS"}})


    End Sub


End Class
