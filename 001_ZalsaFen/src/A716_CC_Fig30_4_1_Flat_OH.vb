' Overhang version of the flat or low-slope figure. Both the _OH and _OHS spellings of each zone
' are accepted here, and Pnet30 folds them into one table name.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Flat_OH
    Inherits A716_CC_Fig30_3_2a_OH

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Gabled", "Flat", "Hipped"}
            .ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

        ' Offers the same extra effective area of 50 as the non-overhang flat figure.
        CustomAreas = {50}

    End Sub


End Class
