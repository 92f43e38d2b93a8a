' Overhang version of the steep gabled figure. It uses the same slope and height limits and
' accepts both _OH and _OHS spellings of every gabled zone.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Gabled_OH
    Inherits A716_CC_Fig30_3_2c_OH

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Gabled"}
            .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2n_OH", "2n_OHS", "2r_OH", "2r_OHS", "3e_OH", "3e_OHS", "3r_OH", "3r_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

    End Sub

End Class
