''' <summary>
''' Applies Fig 30.3-2A, inherited whole from the base, to monoslope roofs of 3° or less. The
''' constructor adds a Note 5 warning and replaces the criteria so zones 1, 1', 2, 2' and 3 qualify.
''' </summary>
<System.Serializable()> Public Class A716_CC_Fig30_3_5a_LessThan3Deg
    Inherits A716_CC_Fig30_3_2a

    Public Sub New()

        Warnings.Add("Slope<=3°", "Per Note 5 of Fig 30.3-5A for Slope <= 3° then Fig 30.3-2A shall be used.", False)

        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}, .ValidRoofTypes = {"Monoslope"}, .ValidZoneTypes = {"1", "1'", "2", "2'", "3"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 3)}}

    End Sub


End Class
