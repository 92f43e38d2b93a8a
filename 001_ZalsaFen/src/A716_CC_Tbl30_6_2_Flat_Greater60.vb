' Reuses the inherited figure's behavior but points it at the Table 30.6-2 low-slope image and
' reference.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Tbl30_6_2_Flat_Greater60
    Inherits A716_CC_Fig30_5_1
    Public Sub New()
        Reference = $"{Ref.Tbl}30.6-2"

        ImageName = "A716_Table30_6_2_Flat_Great60"

        ' Applies only to non-custom enclosed buildings with a slope of at most 7° and a height
        ' above 60 up to 160.
        Dim methodCriteria As New ClsMethodCriteria With {
               .ValidStructureTypes = {"Building"},
                .ValidBuildingTypes = {"Enclosed"},
               .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope"},
               .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)},
               .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160), New ClsValueCriteria(">", 60)},
               .MustNotBeCustomRoof = True
        }
        Me.Criteria = methodCriteria
    End Sub
End Class
