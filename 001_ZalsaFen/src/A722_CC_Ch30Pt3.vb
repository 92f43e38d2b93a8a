''' <summary>
''' Registers three figure objects in the inherited Figures list and defines when this method
''' applies: a building of type Open, not elevated, with a Troughed, Pitched or Open Monoslope roof.
''' CC_Image returns a diagram chosen by the active building's roof type name.
''' </summary>
<Serializable>
Public Class A722_CC_Ch30Pt3
	Inherits CC_Ch30Pt5Base

	Private ReadOnly Fig30_5_1 As New A716_CC_Fig30_7_1
	Private ReadOnly Fig30_5_2 As New A716_CC_Fig30_7_2
	Private ReadOnly Fig30_5_3 As New A716_CC_Fig30_7_3

	Public Sub New()
		Figures.Add(Fig30_5_1)
		Figures.Add(Fig30_5_2)
		Figures.Add(Fig30_5_3)


		Dim _Pt5CriteriaCollection As New ClsMethodCriteriaCollection From {
			New ClsMethodCriteria With {
				.ValidStructureTypes = {"Building"},
				.ValidBuildingTypes = {"Open"},
				.MustNotBeElevated = True,
				.ValidRoofTypes = {"Troughed", "Pitched", "Open Monoslope"}
			}
		}

		Method = New ClsMethod With {.Name = "Ch 30 Pt 3", .ToolTip = "Applies to Open buildings of all heights that has a pitched free roof, monoslope free roof or troughed free roof.", .MethodCriteriaCol = _Pt5CriteriaCollection}
	End Sub

	Public Overrides Function CC_Image() As System.Drawing.Image
		' Any roof name other than Troughed or Pitched, including Open Monoslope, falls through to
		' the Fig30_8_1 image.
		Select Case ActiveBuilding.CurrentRoofType.RoofTypeName
			Case "Troughed"
				Return My.Resources.A710_Fig30_8_3
			Case "Pitched"
				Return My.Resources.A710_Fig30_8_2
			Case Else
				Return My.Resources.A710_Fig30_8_1
		End Select

	End Function
End Class
