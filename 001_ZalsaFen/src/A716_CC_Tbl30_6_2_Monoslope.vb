Imports ZalsaDex

<Serializable>
Public Class A716_CC_Tbl30_6_2_Monoslope
    Inherits A716_CC_Fig30_3_5a
    ''' <summary>
    ''' The base A716_CC_Fig30_3_5a constructor runs before this body, so Zones already holds its
    ''' entries when they are searched here.
    ''' </summary>
    Public Sub New()
        Reference = $"{Ref.Tbl}30.6-2"

        ImageName = "A716_Table30_6_2_Monoslope"

        'Set GetZoneGeometries Callbacks for zones 2' and 3'
        Zones.FirstOrDefault(Function(zone) zone.Zones.Contains("2'")).DelegateGeometries = Function(x As CCFigureBase) A716CC.Monoslope5AZone2Prime(x, "2")
        ' If no zone lists 2' or 3', FirstOrDefault returns Nothing and the assignment throws.
        ' Each callback is passed "2" or "3" without the prime mark.
        Zones.FirstOrDefault(Function(zone) zone.Zones.Contains("3'")).DelegateGeometries = Function(x As CCFigureBase) A716CC.Monoslope5AZone3Prime(x, "3")

        ' Covers 7 < slope ≤ 30 degrees; monoslope roofs at 7 degrees or less go to the flat
        ' tables.
        Dim methodCriteria As New ClsMethodCriteria With {
               .ValidStructureTypes = {"Building"},
                .ValidBuildingTypes = {"Enclosed"},
                .ValidRoofTypes = {"Monoslope"},
                .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 30), New ClsValueCriteria(">", 7)},
                .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
                .MustNotBeCustomRoof = True
        }
        ' The two slope entries together give 7 < slope ≤ 30. A slope of 7 fails ">", 20 passes
        ' both entries and 31 fails "<=".
        Me.Criteria = methodCriteria

    End Sub

End Class
