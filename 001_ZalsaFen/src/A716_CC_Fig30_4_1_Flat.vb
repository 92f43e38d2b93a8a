' Figure 30.4-1 entry for flat roofs, and for gabled or hipped roofs sloped 7° or less. It covers
' roof zones 1, 1', 2 and 3 on enclosed buildings no taller than 60 ft or their least horizontal
' dimension.
Imports ZalsaDex

<Serializable>
Public Class A716_CC_Fig30_4_1_Flat
    Inherits A716_CC_Fig30_3_2a

    Public Sub New()
        Reference = Ref.Fig & "30.4-1"

        ImageName = ""

        Dim _criteria As New ClsMethodCriteria
        With _criteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Gabled", "Flat", "Hipped"}
            .ValidZoneTypes = {"1", "1'", "2", "3"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Criteria = _criteria

        ' Adds 50 to the effective areas offered for this figure.
        CustomAreas = {50}

    End Sub


End Class
