' Builds the stepped-roof components-and-cladding figure by reworking the Fig 30.3-2A zones it
' inherits. The base constructor runs before this body, so Zones and Warnings already hold the
' base data. The body then drops the first 1' zone, gives zones 1, 2 and 3 stepped geometry
' delegates, adds low-roof zones 1L and 2L, and replaces the criteria. Special criteria then tie
' 1L and 2L to this figure's zones 1 and 2 and to wall zones 4 and 5 of Fig 30.3-1.
Imports ZalsaDex

<System.Serializable()> Public Class A716_CC_Fig30_3_3
    Inherits A716_CC_Fig30_3_2a

    Public Sub New()
        Reference = Ref.Fig & "30.3-3"
        ImageName = "A716_Fig30_3_3"

        'Add Warning that a stepped roof cannot be used for this criteria.
        Warnings.Add("Stepped Roof", "Per Notes, Use Fig 30.3-2A except at roof-upper wall intersection(s), Zone 3 shall be treated as Zone 2 and Zone 2 shall be treated as Zone 1.  Positive values of (GCp) equal to those for walls in Fig 30.3-1 shall apply on Zones 1L and 2L", False)

        'Remove Zone 1 Prime because it isn't used for monoslopes
        For Each _Zone In Zones.Where(Function(z) z.Zones.Contains("1'"))
            Zones.RemoveAt(Zones.IndexOf(_Zone))
            ' Exit For ends the loop right after the removal. Only the first matching zone is
            ' removed, and the Where query is not advanced over a list that has just changed.
            Exit For
        Next

        Dim Zone As CCZones


        'Modify zone 1
        Zone = GetZone(Zones, "1")
        ' GetZone can return Nothing, and the check skips the delegate swap for any zone the base
        ' did not provide.
        If Zone IsNot Nothing Then
            Zone.DelegateGeometries = Function(x) A716CC.SteppedZone1(x)
        End If

        'Modify zone 2
        Zone = GetZone(Zones, "2")
        If Zone IsNot Nothing Then
            Zone.DelegateGeometries = Function(x) A716CC.SteppedZone2(x)
        End If

        'Modify zone 3
        Zone = GetZone(Zones, "3")
        If Zone IsNot Nothing Then
            Zone.DelegateGeometries = Function(x) A716CC.SteppedZone3(x)
        End If


        'Add Zone 1L
        Zones.Add(New CCZones(Me) With {.Zones = {"1L"}, .GCpPositive = New CCZoneLines(10, 500, 0.9, 0.63), .GCpNegative = New CCZoneLines(10, 500, -1.7, -1.0), .DelegateGeometries = Function(x) A716CC.SteppedLow_Zone1L(x)})

        'Add Zone 2L
        Zones.Add(New CCZones(Me) With {.Zones = {"2L"}, .GCpPositive = New CCZoneLines(10, 500, 0.9, 0.63), .GCpNegative = New CCZoneLines(10, 500, -3.2, -1.4), .DelegateGeometries = Function(x) A716CC.SteppedLow_Zone2L(x)})

        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Stepped"}, .ValidZoneTypes = {"1", "1L", "2", "2L", "3"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}}

        'Add Special Criteria
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = Me, .AlternateZone = " 1", .ValidZoneTypes = {" 1L"}, .ValidPositive = False})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = Me, .AlternateZone = " 2", .ValidZoneTypes = {" 2L"}, .ValidPositive = False})
        ' These two entries take wall zones 4 and 5 from a new Fig 30.3-1 for 1L and 2L with
        ' ValidNegative off. The two entries above use this figure's zones 1 and 2 with
        ' ValidPositive off.
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = " 4", .ValidZoneTypes = {" 1L"}, .ValidNegative = False})
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = New A716_CC_Fig30_3_1, .AlternateZone = " 5", .ValidZoneTypes = {" 2L"}, .ValidNegative = False})


    End Sub


End Class
