' Figure 30.4-1 entry for hipped roofs sloped above 7° and up to 45°. It covers zones 1, 2r, 2e
' and 3; Pnet30 blends two tables for slopes up to 20°.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Hipped
    Inherits A716_CC_Fig30_3_2e

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Hipped"}
            .ValidZoneTypes = {"1", "2r", "2e", "3"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

    End Sub

End Class
