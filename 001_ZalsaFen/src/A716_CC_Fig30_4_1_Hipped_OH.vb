' Overhang version of the hipped figure. It takes the same slope and height limits and accepts
' both _OH and _OHS spellings of zones 1, 2e, 2r and 3.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Hipped_OH
    Inherits A716_CC_Fig30_3_2f

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Hipped"}
            .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2r_OH", "2r_OHS", "3_OH", "3_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

    End Sub

End Class
