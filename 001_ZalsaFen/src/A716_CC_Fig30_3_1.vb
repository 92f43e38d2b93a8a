' Defines one figure: its reference text and image name, the two wall zones 4 and 5 with their
' positive and negative coefficient lines, the height and type criteria, and the custom areas,
' while GetGCp scales the base lookup according to Slope.
Imports ZalsaDex

<Serializable()> Public Class A716_CC_Fig30_3_1
    Inherits CCFigureBase

    Public Sub New()

        Me.Reference = String.Format("{0}30.3-1", ZalsaDex.Ref.Fig)
        Me.ImageName = "A716_Fig30_3_1"

        ' Zones 4 and 5 both receive this same CCZoneLines instance as their positive line, so a
        ' change to it affects both zones; only their negative lines differ.
        Dim GCpPos = New CCZoneLines(10, 500, 1, 0.7)
        Me.Zones.Add(New CCZones(Me) With {.Zones = {"4"}, .GCpPositive = GCpPos,
                                           .GCpNegative = New CCZoneLines(10, 500, -1.1, -0.8), .DelegateGeometries = AddressOf A716CC.WallsZone4})
        Me.Zones.Add(New CCZones(Me) With {.Zones = {"5"}, .GCpPositive = GCpPos,
                                           .GCpNegative = New CCZoneLines(10, 500, -1.4, -0.8), .DelegateGeometries = AddressOf A716CC.WallsZone5})

        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof", "Solid Sign", "Freestanding Wall"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = WindConst.RoofTypesAllEnclosed, .ValidZoneTypes = {"4", "5"},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 60)
            }
        }

        Me.CustomAreas = {20, 50, 100, 200}

    End Sub

    Public Overrides Function GetGCp(zone As String, area As Double, positive As Boolean) As Double

        ' Multiplies whatever the base returns by 0.9 when Slope.IsLessThanOrEqual(10, 0.01)
        ' holds, for either sign and either zone; for example, a base value of -1.4 becomes -1.26,
        ' and otherwise the base value is returned unchanged.
        Return MyBase.GetGCp(zone, area, positive) * If(Me.Slope.IsLessThanOrEqual(10, 0.01), 0.9, 1)

    End Function

End Class
