' Adapts existing figure classes to the 6-x figure labels. Each class calls its base constructor,
' then overwrites Reference (Ref.Fig plus a figure number) and sometimes ImageName. Several
' classes then clear the inherited SpecialCriteria or Warnings and add their own rules. Each rule
' redirects a zone, sign, slope or parapet case to a zone of this figure or of a freshly
' constructed A705 figure. Classes that set only Reference keep whatever special criteria and
' warnings their base constructor set up. The arched classes share one base and differ only in the
' slope band and figure passed to ArchModifications.
Imports ZalsaDex

#Region "Main Wall MWFRS Low Rise"
<Serializable()>
Public Class A705_CC_Fig6_11A : Inherits A710_CC_Fig30_4_1
    Sub New()
        MyBase.New()
        ' The base constructor has already run, so this replaces any Reference value it assigned.
        Reference = $"{Ref.Fig}6-11A"


    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_11B : Inherits A710_CC_Fig30_4_2a
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11B"
        ImageName = "A710_Fig30_4_2A"

        'Parapet at Roof Perimeter over Main Wall
        SpecialCriteria.Clear()
        ' SpecialCriteria was cleared just above, so only the four parapet rules added here apply,
        ' not the base ones.
        Dim SpecialNote5 As List(Of String) = ValretroFunctions.Split_Into_List("Figure 6-11B: Notes 5: Parapet ≥ 3 ft (0.9 m) & θ ≤ 7°, -GCp in Zone 3 shall be equal to those for Zone 2, and +GCp in Zones 2 and 3 shall be set equal to those for wall Zones 4 and 5, respectively, in Fig. 6-11A.", 130, " "c)
        ' This one collection object is shared by all four rules, and each rule depends on the
        ' parapet value passing the >= 3 check.
        Dim ParapetCriteria As New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3)}
        ' ValidPositive False limits these two rules to negative GCp. Zone 3 and 3_OH take Zone 2
        ' and 2_OH of this same figure, because AlternateClass is Me.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .AlternateNotes = SpecialNote5, .ValidZoneTypes = {"3"}, .ValidPositive = False, .ParapetCriteria = ParapetCriteria})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = SpecialNote5, .ValidZoneTypes = {"3_OH"}, .ValidPositive = False, .ParapetCriteria = ParapetCriteria})
        ' ValidNegative False limits these two rules to positive GCp. They take wall Zones 4 and 5
        ' from a separate new A705_CC_Fig6_11A built for each rule, not the instance held by
        ' A705_CC_Ch30Pt1.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A705_CC_Fig6_11A, .AlternateZone = "4", .AlternateNotes = SpecialNote5, .ValidZoneTypes = {"2"}, .ValidNegative = False, .ParapetCriteria = ParapetCriteria})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A705_CC_Fig6_11A, .AlternateZone = "5", .AlternateNotes = SpecialNote5, .ValidZoneTypes = {"3"}, .ValidNegative = False, .ParapetCriteria = ParapetCriteria})

    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_11B_OH : Inherits A710_CC_Fig30_4_2a_OH
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11B"
        ImageName = "A710_Fig30_4_2A"

        'Parapet at Roof Perimeter over Main Wall
        SpecialCriteria.Clear()
        Dim SpecialNote5 As List(Of String) = ValretroFunctions.Split_Into_List("Figure 6-11B: Notes 5: Parapet ≥ 3 ft (0.9 m) & θ ≤ 7°, -GCp in Zone 3 shall be equal to those for Zone 2, and +GCp in Zones 2 and 3 shall be set equal to those for wall Zones 4 and 5, respectively, in Fig. 6-11A.", 130, " "c)
        Dim ParapetCriteria As New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3)}
        ' The overhang class keeps only the negative Zone 3_OH to 2_OH rule. The positive
        ' wall-zone redirects of A705_CC_Fig6_11B are not added here.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = SpecialNote5, .ValidZoneTypes = {"3_OH"}, .ValidPositive = False, .ParapetCriteria = ParapetCriteria})

    End Sub
End Class


<Serializable()>
Public Class A705_CC_Fig6_11C : Inherits A710_CC_Fig30_4_2b
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11C"
        ImageName = "A710_Fig30_4_2B_Gabled"

        SpecialCriteria.Clear()
        Dim SpecialNote7 As String() = {"FIGURE 6-11C: Notes 7: For hip roofs with slope <= 25°, Zone 3 shall be treated as Zone 2"}
        Dim SlopeCriteria As New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 25)}
        ' Unlike 6-11B, no sign flag is turned off here, and Zone 3 takes Zone 2 of this figure.
        ' This applies only to Hipped roofs whose slope passes <= 25, so a gabled roof at 20° does
        ' not match.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .AlternateNotes = SpecialNote7, .ValidZoneTypes = {"3"}, .SlopeCriteria = SlopeCriteria, .ValidRoofTypes = {"Hipped"}})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = SpecialNote7, .ValidZoneTypes = {"3_OH"}, .SlopeCriteria = SlopeCriteria, .ValidRoofTypes = {"Hipped"}})


    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_11C_OH : Inherits A710_CC_Fig30_4_2b_OH
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11C"
        ImageName = "A710_Fig30_4_2B_Gabled"

        SpecialCriteria.Clear()
        Dim SpecialNote7 As String() = {"FIGURE 6-11C: Notes 7: For hip roofs with slope <= 25°, Zone 3 shall be treated as Zone 2"}
        Dim SlopeCriteria As New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 25)}

        ' Only the overhang zone rule is added, with the same hip-roof slope limit.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = SpecialNote7, .ValidZoneTypes = {"3_OH"}, .SlopeCriteria = SlopeCriteria, .ValidRoofTypes = {"Hipped"}})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_11D : Inherits A710_CC_Fig30_4_2c
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11D"
        ImageName = "A710_Fig30_4_2C"

    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_11D_OH : Inherits A710_CC_Fig30_4_2c_OH
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-11D"
        ImageName = "A710_Fig30_4_2C"

    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_12 : Inherits A710_CC_Fig30_4_3
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-12"
        ImageName = "A716_Fig30_3_3"

        'Stepped Roof
        Warnings.Clear()
        ' Warnings was cleared just before, so this stepped-roof note is the only warning the
        ' figure carries.
        Warnings.Add("Stepped Roof", "Per Notes, Use Fig 6-11B except at roof-upper wall intersection(s), Zone 3 shall be treated as Zone 2 and Zone 2 shall be treated as Zone 1.  Positive values of (GCp) equal to those for walls in Fig 6-11A " &
                                     "shall apply on Zones 1L and 2L", False)

        SpecialCriteria.Clear()
        'Change zones from Zones1 and 2 to 1L and 2L
        'Change GCp of walls from negative to positive
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "1", .ValidZoneTypes = {"1L"}, .ValidPositive = False})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .ValidZoneTypes = {"2L"}, .ValidPositive = False})

        ' Positive GCp in 1L and 2L comes from wall Zones 4 and 5 of a new A705_CC_Fig6_11A, so
        ' each L zone has one rule per sign.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A705_CC_Fig6_11A, .AlternateZone = "4", .ValidZoneTypes = {"1L"}, .ValidNegative = False})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A705_CC_Fig6_11A, .AlternateZone = "5", .ValidZoneTypes = {"2L"}, .ValidNegative = False})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_13_10to30Deg : Inherits A716_CC_Fig30_3_4_10to30Deg
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-13"

        'Slope <= 10Deg Special Criteria to Enclosed or Partially Enclosed LowRise Buildings with Slope >= 10 Deg.
        'Use: Figure 6-11B
        SpecialCriteria.Clear()
        ' At 8° the slope check passes, and values come from a new A705_CC_Fig6_11B, which carries
        ' its own parapet rules. At 12° this rule does not match.
        Dim SpecialNote5 As String() = {"FIGURE 6-13: Notes 5: For θ ≤ 10°, values of (GCp) from Fig. 6-11 shall be used."}
        ' No AlternateZone or ValidZoneTypes is set. At 10° or less, A705_CC_Fig6_11B is used
        ' with no zone filter.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A705_CC_Fig6_11B, .AlternateNotes = SpecialNote5,
                                                        .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 10)}})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_13_30to45Deg : Inherits A716_CC_Fig30_3_4_30to45Deg
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-13"
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_14a : Inherits A716_CC_Fig30_3_5a
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-14A"
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_14a_LessThan3Deg : Inherits A705_CC_Fig6_11B
    Sub New()
        MyBase.New()
        Warnings.Clear()
        ' As a subclass of A705_CC_Fig6_11B, this figure keeps that figure's Reference, ImageName
        ' and parapet rules. Only the warning and the applicability criteria are replaced.
        Warnings.Add("Slope<=3°", "Per Note 5 of Fig 6-11A for Slope <= 3° then Fig 6-11B shall be used.", False)

        ' Only Monoslope roofs with height <= 60 and slope <= 3 match. A 2° monoslope 40 high
        ' qualifies, while a 4° slope or a Gabled roof does not.
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                               .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
                                               .ValidRoofTypes = {"Monoslope"},
                                               .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
                                               .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 3)}}
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_14b : Inherits A716_CC_Fig30_3_5b
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-14B"
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Fig6_15 : Inherits A716_CC_Fig30_3_6
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-15"

        ' Replaces the base's figure labels for the two gabled slope bands with the 6-11B and
        ' 6-11C numbers.
        RefGabled0to7Deg = "6-11B"
        RefGabled7to10Deg = "6-11C"

        ' Entries 0 and 1 must already exist from the base constructor. Entry 0 is paired with
        ' 6-11B and SpecialNote0to7, and entry 1 with 6-11C and SpecialNote7to10, so the base must
        ' keep that order.
        SpecialCriteria(0).AlternateClass = New A705_CC_Fig6_11B
        SpecialCriteria(0).AlternateNotes = SpecialNote0to7
        SpecialCriteria(1).AlternateClass = New A705_CC_Fig6_11C
        SpecialCriteria(1).AlternateNotes = SpecialNote7to10
    End Sub
End Class


<Serializable()>
Public Class A705_CC_Fig6_16 : Inherits A716_CC_Fig30_3_7
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-16"
    End Sub
End Class

''' <summary>
''' Common base for the arched figures. Each subclass below sets the same Reference again and then
''' applies its own slope band.
''' </summary>
<Serializable()>
Public Class A705_CC_Arched : Inherits A722_CC_Fig30_3_8
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-8"
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Arched_LessThan7Deg : Inherits A705_CC_Arched
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-8"
        ImageName = "A705_Fig6_8_LessThan7Deg"
        ' ArchModifications receives a new A705_CC_Fig6_11B and the band 0 to 7. The zone arrays
        ' are identical in all four arched classes, so only the figure and the band differ.
        ArchModifications(New A705_CC_Fig6_11B, 0, 7, {"2", "3"}, {""}, {"1"})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Arched_7to27Deg : Inherits A705_CC_Arched
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-8"
        ImageName = "A705_Fig6_8_7to45Deg"
        ' The 7 to 27 band uses 6-11C. The upper bound of each band is the lower bound of the next
        ' (7, 27, 45).
        ArchModifications(New A705_CC_Fig6_11C, 7, 27, {"2", "3"}, {""}, {"1"})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Arched_27to45Deg : Inherits A705_CC_Arched
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-8"
        ImageName = "A705_Fig6_8_7to45Deg"
        ' The 27 to 45 band and the 45 to 90 band below both use 6-11D and the same image as 7 to
        ' 27.
        ArchModifications(New A705_CC_Fig6_11D, 27, 45, {"2", "3"}, {""}, {"1"})
    End Sub
End Class

<Serializable()>
Public Class A705_CC_Arched_45to90Deg : Inherits A705_CC_Arched
    Sub New()
        MyBase.New()
        Reference = $"{Ref.Fig}6-8"
        ImageName = "A705_Fig6_8_7to45Deg"
        ArchModifications(New A705_CC_Fig6_11D, 45, 90, {"2", "3"}, {""}, {"1"})
    End Sub
End Class
#End Region
