' Adapts the 30.3-2A figure for stepped roofs. It replaces the criteria with stepped-roof limits
' up to height 60, removes the first inherited zone whose names include 1', and then points zones
' 1, 2 and 3 at stepped-roof geometry delegates.
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_3
    Inherits A722_CC_Fig30_3_2a

    Sub New()
        Me.Reference = $"{ZalsaDex.Ref.Fig}30.3-3"
        Me.ImageName = "A722_Fig30_3_3"

        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Stepped"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        }

        'Remove Zone 1' from base class
        For Each zone As CCZones In Me.Zones.Where(Function(_Zone) _Zone.Zones.Contains("1'"))
            ' Exit For ends the loop right after the removal, so the changed collection is not
            ' enumerated any further and only one matching zone is removed.
            Me.Zones.RemoveAt(Me.Zones.IndexOf(zone))
            Exit For
        Next

        Dim z1 As CCZones = Me.Zones.GetZone("1")
        If Not z1 Is Nothing Then
            z1.DelegateGeometries = AddressOf A722CC.SteppedZone1
        End If

        Dim z2 As CCZones = Me.Zones.GetZone("2")
        If Not z2 Is Nothing Then
            z2.DelegateGeometries = AddressOf A722CC.SteppedZone2
        End If

        Dim z3 As CCZones = Me.Zones.GetZone("3")
        If Not z3 Is Nothing Then
            z3.DelegateGeometries = AddressOf A722CC.SteppedZone3
        End If

    End Sub

End Class
