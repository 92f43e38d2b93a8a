' Covers figure 30.3-5A. The plain and overhang classes reuse their A716 bases, and the overhang
' class overwrites the notes of every inherited special criterion. The two low-slope classes reuse
' the 30.3-2A figures, replace their criteria with monoslope roofs of slope 3 or less, and add a
' warning pointing to that figure.
Imports ZalsaDex
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_5a
    Inherits A716_CC_Fig30_3_5a
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5a_OH

    Inherits A716_CC_Fig30_3_5a_OH

    Sub New()
        ' One array instance is assigned to every special criterion, so all of them share the same
        ' notes object.
        Dim note As String() = {"Overhang GCp determined from adding applicable roof GCp on top to applicable Wall GCp on bottom"}
        For Each SpecCriteria In Me.SpecialCriteria
            SpecCriteria.AlternateNotes = note
        Next
    End Sub

End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5a_LessThan3Deg
    Inherits A722_CC_Fig30_3_2a

    Sub New()
        ' Criteria is replaced wholesale, which discards what the 30.3-2A base set, so zone types
        ' are listed again; a slope of exactly 3 still qualifies.
        Me.Warnings.Add("Slope<=3°", "Per Note 5 of Fig 30.3-5A for Slope <= 3° then Fig 30.3-2A shall be used.", False)
        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Monoslope"},
            .ValidZoneTypes = {"1", "1'", "2", "3"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .SlopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 3)
            }
        }
    End Sub

End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5a_OH_LessThan3Deg
    Inherits A722_CC_Fig30_3_2a_OH

    Sub New()
        Me.Warnings.Add("Slope<=3°", "Per Note 5 of Fig 30.3-5A for Slope <= 3° then Fig 30.3-2A shall be used.", False)
        ' Matches the non-overhang class, with the _OH and _OHS zone names in place of the plain
        ' ones.
        Me.Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Monoslope"},
            .ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .SlopeCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 3)
            }
        }
    End Sub

End Class
