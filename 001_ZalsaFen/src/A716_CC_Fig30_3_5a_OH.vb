' Builds the overhang version of the Fig 30.3-5A monoslope figure. Each roof zone appears under
' two names, _OH and _OHS, with the same GCp lines as the plain figure but no geometry delegates.
' Criteria and custom areas come from a fresh Fig 30.3-5A instance. Special criteria then pair
' each overhang name with wall zone 4 of Fig 30.3-1 plus the matching roof zone, and the notes
' describe this as adding roof and wall GCp.
Imports ZalsaDex

<System.Serializable()> Public Class A716_CC_Fig30_3_5a_OH
    Inherits CCFigureBase

    Public Sub New()
        Reference = Ref.Fig & "30.3-5A"
        ImageName = "A716_Fig30_3_5A"

        ' Each Zones entry lists both names, so for example 1_OH and 1_OHS resolve to the same GCp
        ' lines. All five entries reuse this positive line.
        Dim GCpPositive As New CCZoneLines(10, 100, 0.3, 0.2)


        'Add upper roof zone 1
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.1, -1.1)})

        'Add upper roof zone 2
        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.3, -1.2)})

        'Add upper roof zone 2'
        Zones.Add(New CCZones(Me) With {.Zones = {"2'_OH", "2'_OHS"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.6, -1.5)})

        'Add upper roof zone 3
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.8, -1.2)})

        'Add upper roof zone 3'
        Zones.Add(New CCZones(Me) With {.Zones = {"3'_OH", "3'_OHS"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.6, -1.6)})


        'Add Criteria
        Dim MonoSlope As New A716_CC_Fig30_3_5a()
        ' Borrowing the criteria keeps the slope, height and type limits in step with Fig 30.3-5A.
        ' The next line then swaps in the overhang names, which the borrowed zone list would not
        ' match.
        Criteria = MonoSlope.Criteria
        Criteria.ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "2'_OH", "2'_OHS", "3_OH", "3_OHS", "3'_OH", "3'_OHS"}
        CustomAreas = MonoSlope.CustomAreas

        'Add Special criteria that zone 4 should consider  gables
        Dim starterZones As A716_CC_Fig30_3_5a = New A716_CC_Fig30_3_5a()

        ' The single starterZones instance and this notes array are shared by all ten special
        ' criteria below.
        Dim starterNotes As String() = {"ASCE 7-16 is unclear for Monoslope roofs so ASCE 7-22 is followed", "Overhang GCp determined from adding applicable roof GCp on top to applicable Wall GCp on bottom"}

        'add a special circumstances criteria that if the user wants to consider a new or existing zone 4 we impliment the added zone
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"1_OH"}})
        ' Each entry holds one ValidZoneTypes value, so every overhang name needs its own entry.
        ' For example, 2'_OHS gets wall zone 4 of a new Fig 30.3-1 plus roof zone 2' of
        ' starterZones, whose negative line runs from -1.6 to -1.5. ValidPositive is off in every
        ' entry.
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"1_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"2_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"2_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2'", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"2'_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2'", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"2'_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"3_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"3_OHS"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3'", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"3'_OH"}})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3'", .AddedClass = starterZones, .AlternateNotes = starterNotes, .ValidPositive = False, .ValidZoneTypes = {"3'_OHS"}})
    End Sub


End Class
