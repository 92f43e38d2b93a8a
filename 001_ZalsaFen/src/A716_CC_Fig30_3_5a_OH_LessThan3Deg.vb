''' <summary>
''' Overhang counterpart of the low-slope monoslope class. It inherits the Fig 30.3-2A overhang
''' zones, adds the same Note 5 warning, and replaces the criteria so the _OH and _OHS names of
''' zones 1, 1', 2 and 3 qualify.
''' </summary>
<System.Serializable()> Public Class A716_CC_Fig30_3_5a_OH_LessThan3Deg
    Inherits A716_CC_Fig30_3_2a_OH

    Public Sub New()

        Warnings.Add("Slope<=3°", "Per Note 5 of Fig 30.3-5A for Slope <= 3° then Fig 30.3-2A shall be used.", False)

        'Add Criteria
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"}, .ValidRoofTypes = {"Monoslope"}, .ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 3)}}

    End Sub


End Class
