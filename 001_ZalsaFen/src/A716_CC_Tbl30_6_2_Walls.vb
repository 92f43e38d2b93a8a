' Reuses the inherited wall figure as Table 30.6-2 wall entries with no image.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Tbl30_6_2_Walls
    Inherits A716_CC_Fig30_3_1
    Public Sub New()
        Reference = $"{Ref.Tbl}30.6-2"

        ImageName = ""

        ' Only the wall zones "4" and "5" qualify, with heights up to 160 and any listed roof
        ' type.
        Dim methodCriteria As New ClsMethodCriteria With {
           .ValidStructureTypes = {"Building"},
           .ValidBuildingTypes = {"Enclosed"},
           .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope"},
           .ValidZoneTypes = {"4", "5"},
           .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
           .MustNotBeCustomRoof = True
        }
        Me.Criteria = methodCriteria
    End Sub

End Class
