' Reuses the inherited gabled figure for Table 30.6-2 with its own image.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Tbl30_6_2_Gabled
    Inherits A716_CC_Fig30_3_2b
    Public Sub New()
        Reference = $"{Ref.Tbl}30.6-2"

        ImageName = "A716_Table30_6_2_Gabled"

        ' The slope must be above 7° and at most 45°; a 7° roof is handled by the flat table
        ' instead.
        Dim methodCriteria As New ClsMethodCriteria With {
        .ValidStructureTypes = {"Building"},
        .ValidBuildingTypes = {"Enclosed"},
        .ValidRoofTypes = {"Gabled"},
        .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
        .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 45), New ClsValueCriteria(">", 7)},
        .MustNotBeCustomRoof = True
        }
        Me.Criteria = methodCriteria

    End Sub
End Class
