Imports ZalsaDex

''' <summary>
''' Only the reference, image name and selection criteria are set here; everything else comes from
''' A716_CC_Fig30_3_2a.
''' </summary>
<Serializable>
Public Class A716_CC_Tbl30_6_2_Flat_Less60
    Inherits A716_CC_Fig30_3_2a
    Public Sub New()
        ' The base constructor runs before this body, so any Reference it set is overwritten with
        ' Ref.Tbl followed by the table number.
        Reference = $"{Ref.Tbl}30.6-2"

        ImageName = "A716_Table30_6_2_Flat_Less60"

        ' Covers roofs up to 7 degrees with h ≤ 60 ft. Flat_Greater60 takes 60 < h ≤ 160, so
        ' exactly 60 ft falls here.
        Dim methodCriteria As New ClsMethodCriteria With {
               .ValidStructureTypes = {"Building"},
                .ValidBuildingTypes = {"Enclosed"},
               .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope"},
               .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)},
               .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
               .MustNotBeCustomRoof = True
        }
        ' With these bounds, a 5-degree roof at 60 ft meets both value criteria, while one at 61
        ' ft fails the height test.
        Me.Criteria = methodCriteria
    End Sub
End Class
