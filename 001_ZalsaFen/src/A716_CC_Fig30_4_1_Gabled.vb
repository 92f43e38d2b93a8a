' Figure 30.4-1 entry for gabled roofs sloped above 7° and up to 45°. It covers zones 1 and the
' edge, interior and ridge variants of zones 2 and 3 on enclosed buildings within the height
' limits.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Gabled
    Inherits A716_CC_Fig30_3_2c

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Gabled"}
            .ValidZoneTypes = {"1", "2e", "2n", "2r", "3e", "3r"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

    End Sub

End Class
