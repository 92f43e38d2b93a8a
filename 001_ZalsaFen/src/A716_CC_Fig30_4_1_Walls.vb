' Figure 30.4-1 entry for wall zones 4 and 5 on enclosed flat, gabled or hipped buildings. It sets
' no slope criteria, so the roof slope has no effect here.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Walls
    Inherits A716_CC_Fig30_3_1

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .ValidZoneTypes = {"4", "5"}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

    End Sub

End Class
