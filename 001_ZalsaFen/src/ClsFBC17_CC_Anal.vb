' Registers an alternative wind-pressure method. The constructor states which buildings qualify
' and adds the method to MethodsCC. UpdateZones supplies the zone lists, and the CCFBC17 property
' hands back the shared calculator from the CCFBC17 module.
Imports ZalsaDex
<System.Serializable()>
Public Class ClsFBC17_CC_Anal
	Inherits ClsA710_CC_Anal


	Sub New()
		MyBase.New()

		Dim CriteriaBuilding = New ClsMethodCriteria
		With CriteriaBuilding
			.Description = "FBC 17 Section 1609 Building Criteria"
			.ValidStructureTypes = {"Building"}
			.ValidBuildingTypes = {"Enclosed", "L Shaped", "Partially Enclosed"}
			.ValidRoofTypes = {"Flat", "Monoslope", "Gabled", "Hipped", "Mansard", "Arched", "L-Shaped"}
			.RigidStructureOnly = True
			.MustBeSimpleDiaphragm = True
			.ChannelingAllowed = False
			' Height must be at most 75 and no more than the least horizontal dimension, and slope
			' must be strictly below 45 degrees.
			.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 75), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
			.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 45)}
		End With

		Dim CriteriaCol = New ClsMethodCriteriaCollection From {CriteriaBuilding}
		' Meeting the building criteria set is enough to offer the method.
		CriteriaCol.AllCriteriaMustBeMet = False

		' The tooltip spells out the conditions for users, while MethodCriteriaCol carries the
		' checks.
		MethodsCC.Add(New ClsMethod With {
			.Name = "FBC 17 Alt",
			.ToolTip = "Alternative to ASCE 7 When h<= 75 ft [22.86 m], h/W <= 4 and Nat Freq <= 1 Hz.  Building Not sensitive to dynamic effects.  Building Not on a site for which channeling effects Or buffeting in the wake of upwind obstructions warrant special consideration.  Simple Diaphragm building.  Is Not open building, multi-span gable roof, stepped roof, sawtooth roof, domed roof, roof with slopes > 45 Deg, solid free-standing walls And solid signs, And rooftop equipment.",
		   .MethodCriteriaCol = CriteriaCol})
	End Sub

	Protected Overrides Sub UpdateZones(Building As ClsBuilding)
		AddCore({"1", "2", "3"}, {"2", "3"})
	End Sub


	''' <summary>
	''' Every instance returns the same module-level object, so any state on it is shared across
	''' analyses.
	''' </summary>
	Public Overrides ReadOnly Property CCFBC17 As ICC_FBC17
		Get
			Return ZalsaFen.CCFBC17.FBC17
		End Get
	End Property
End Class
