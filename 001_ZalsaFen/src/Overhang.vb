' Supplies shared overhang setup. One function builds six special criteria, and the other declares
' the same six overhang zone names as one zone group. The zone strings in both must stay identical
' for criteria to match zones.
Imports ZalsaDex

Module Overhang
    Public Function A722_OH_SpecialCriteria_Gabled(AddedClass As CCFigureBase) As List(Of CCSpecialCriteria)
        Dim _Col As New List(Of CCSpecialCriteria)
        ' One notes array is shared by all six entries. Each entry gets its own new Fig30_3_1 for
        ' zone 4, and AddedClass is the same caller-supplied figure in all of them.
        Dim notes = {"Overhang GCp determined from adding applicable roof GCp on top to applicable Wall GCp on bottom"}
        ' Each entry matches exactly one zone type, and the digit in that name picks AddedZone.
        ' For example, 2_OH and 2_OHS both add zone 2 of AddedClass to zone 4.
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"1_OH"}})
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "1", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"1_OHS"}})
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"2_OH"}})
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "2", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"2_OHS"}})
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"3_OH"}})
        _Col.Add(New CCSpecialCriteria With {.AlternateClass = New A722_CC_Fig30_3_1, .AlternateZone = "4", .AddedZone = "3", .AddedClass = AddedClass, .AlternateNotes = notes, .ValidPositive = False, .ValidZoneTypes = {"3_OHS"}})
        Return _Col
    End Function
    Public Function OH_Zones(_CCFigure As CCFigureBase) As List(Of CCZones)
        Dim _zones As New List(Of CCZones)
        ' A single CCZones groups all six names, and the positive and negative lines receive
        ' identical constructor arguments.
        _zones.Add(New CCZones(_CCFigure) With {.Zones = {"1_OH",
                                                             "1_OHS",
                                                             "2_OH",
                                                             "2_OHS",
                                                             "3_OH",
                                                             "3_OHS"},
                       .GCpPositive = New CCZoneLines(10, 100, 0, 0),
                       .GCpNegative = New CCZoneLines(10, 100, 0, 0)})
        Return _zones
    End Function
End Module
