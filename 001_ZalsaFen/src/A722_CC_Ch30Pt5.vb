' Reuses the inherited part 7 figures under renumbered 30.10 references, then rebuilds the figure
' list with two added figures. It also widens the inherited method criteria with a roof-paver
' option. The constructor must read the inherited Method before replacing it, because the new
' criteria start as a clone of that collection.
Imports ZalsaDex.Extensions

<Serializable> _
Public Class A722_CC_Ch30Pt5
    Inherits A716_CC_Ch30Pt7
	
	Public Property Fig30_3_2a() As A722_CC_Fig30_3_2a = New A722_CC_Fig30_3_2a
    Public Property Fig30_4_1 As A722_CC_Fig30_4_1 = New A722_CC_Fig30_4_1
	
    Public Sub New()
        Fig30_12_2A.Reference = String.Format("{0}30.10-2 Curve A", Ref.Fig)
        Fig30_12_2B.Reference = String.Format("{0}30.10-2 Curve B", Ref.Fig)
        Fig30_12_3A.Reference = String.Format("{0}30.10-3 Curve A", Ref.Fig)
        Fig30_12_3B.Reference = String.Format("{0}30.10-3 Curve B", Ref.Fig)
        Fig30_12_4.Reference = String.Format("{0}30.10-4", Ref.Fig)
        Fig30_3_2a.Criteria.ValidRoofTypes = {}

        ' Clearing first drops any figures the base class added, so the list holds exactly these
        ' seven, in this order.
        Figures.Clear()
        Figures.Add(Fig30_12_2A)
        Figures.Add(Fig30_12_2B)
        Figures.Add(Fig30_12_3A)
        Figures.Add(Fig30_12_3B)
        Figures.Add(Fig30_12_4)
        Figures.Add(Fig30_3_2a)
        Figures.Add(Fig30_4_1)

        Dim CriteriaC = Method.MethodCriteriaCol.Clone

        With CriteriaC
			' The option number uses the count before this criterion is added. With two inherited
			' criteria, the text reads Option 3.
			.Add(New ClsMethodCriteria With
                {
                    .Description = $"Roof Pavers Option {CriteriaC.Count + 1} - Roof Pavers & θ ≤ 7°",
                    .ValidStructureTypes = {"Roof Pavers"},
                    .SlopeCriteria = New ClsValueCriteriaCollection From
                        {
                            New ClsValueCriteria("<=", 7)
                        }
                })
            ' Meeting any one criterion is enough. A roof-paver structure at 7° or less qualifies
            ' without meeting the inherited ones.
            .AllCriteriaMustBeMet = False
        End With

        Method = New ClsMethod With {
            .Name = "Ch 30 Pt 5",
            .ToolTip = "Circular Bins, Silos and Tanks with h<=120 ft [36.6 m].  Roof Pavers where Roof Slope ≤ 7°",
            .MethodCriteriaCol = CriteriaC}
    End Sub
End Class
