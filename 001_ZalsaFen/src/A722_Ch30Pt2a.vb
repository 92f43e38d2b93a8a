''' <summary>
''' Defines the Ch 30 Pt 2a components-and-cladding method as a set of figure objects plus the
''' criteria that decide when the method applies. Each figure property holds a subclass of a base
''' figure, and that subclass's constructor calls Pt2a_NewConstructor on top of the base figure's
''' setup. The method's constructor registers those instances in the inherited Figures list. It then
''' builds Method with its name, tooltip and a single criteria entry covering structure type,
''' building type, roof type, height and height-to-width ratio.
''' </summary>
<Serializable>
Public Class A722_CC_Ch30Pt2a
	Inherits CC_Ch30Pt3aBase

	''' <summary>
	''' Figures with overhangs have a separate _OH class. 2e and 5a also carry a low-slope variant
	''' that has no _OH counterpart.
	''' </summary>
	Public Property Fig30_3_1_Pt2a As New A722_CC_Fig30_3_1_Pt2a
	''' <summary>
	''' Each property is created by its own As New initializer, so every A722_CC_Ch30Pt2a instance
	''' holds its own figure objects rather than sharing them with other instances.
	''' </summary>
	Public Property Fig30_3_2a_Pt2a As New A722_CC_Fig30_3_2a_Pt2a
	Public Property Fig30_3_2a_Pt2a_OH As New A722_CC_Fig30_3_2a_Pt2a_OH
	Public Property Fig30_3_2b_Pt2a As New A722_CC_Fig30_3_2b_Pt2a
	Public Property Fig30_3_2b_Pt2a_OH As New A722_CC_Fig30_3_2b_Pt2a_OH
	Public Property Fig30_3_2c_Pt2a As New A722_CC_Fig30_3_2c_Pt2a
	Public Property Fig30_3_2c_Pt2a_OH As New A722_CC_Fig30_3_2c_Pt2a_OH
	Public Property Fig30_3_2d_Pt2a As New A722_CC_Fig30_3_2d_Pt2a
	Public Property Fig30_3_2d_Pt2a_OH As New A722_CC_Fig30_3_2d_Pt2a_OH
	Public Property Fig30_3_2e_Pt2a As New A722_CC_Fig30_3_2e_Pt2a
	Public Property Fig30_3_2e_Pt2a_OH As New A722_CC_Fig30_3_2e_Pt2a_OH
	Public Property Fig30_3_2e_LessThan7Deg_Pt2a As New A722_CC_Fig30_3_2e_LessThan7Deg_Pt2a
	Public Property Fig30_3_2f_Pt2a As New A722_CC_Fig30_3_2f_Pt2a
	Public Property Fig30_3_2f_Pt2a_OH As New A722_CC_Fig30_3_2f_Pt2a_OH
	Public Property Fig30_3_2g_Pt2a As New A722_CC_Fig30_3_2g_Pt2a
	Public Property Fig30_3_2g_Pt2a_OH As New A722_CC_Fig30_3_2g_Pt2a_OH
	Public Property Fig30_3_3_Pt2a As New A722_CC_Fig30_3_3_Pt2a
	''' <summary>
	''' Figure 30_3_4 is split into two slope ranges, each a separate object with its own entry in
	''' Figures, and neither range has an _OH variant.
	''' </summary>
	Public Property Fig30_3_4_10to30Deg_Pt2a As New A722_CC_Fig30_3_4_10to30Deg_Pt2a
	Public Property Fig30_3_4_30to45Deg_Pt2a As New A722_CC_Fig30_3_4_30to45Deg_Pt2a
	Public Property Fig30_3_5a_Pt2a As New A722_CC_Fig30_3_5a_Pt2a
	Public Property Fig30_3_5a_LessThan3Deg_Pt2a As New A722_CC_Fig30_3_5a_LessThan3Deg_Pt2a
	Public Property Fig30_3_5b_Pt2a As New A722_CC_Fig30_3_5b_Pt2a
	Public Property Fig30_3_6_Pt2a As New A722_CC_Fig30_3_6_Pt2a

	''' <summary>
	''' Declaring a property does not make it part of the method. A figure is used only once it is
	''' also added to Figures below.
	''' </summary>
	Public Sub New()

		' The As New initializers above run after the implicit base constructor call and before
		' this body, so each Add receives a constructed figure rather than Nothing.
		Figures.Add(Fig30_3_1_Pt2a)
		Figures.Add(Fig30_3_2a_Pt2a)
		Figures.Add(Fig30_3_2a_Pt2a_OH)
		Figures.Add(Fig30_3_2b_Pt2a)
		Figures.Add(Fig30_3_2b_Pt2a_OH)
		Figures.Add(Fig30_3_2c_Pt2a)
		Figures.Add(Fig30_3_2c_Pt2a_OH)
		Figures.Add(Fig30_3_2d_Pt2a)
		Figures.Add(Fig30_3_2d_Pt2a_OH)
		Figures.Add(Fig30_3_2e_Pt2a)
		Figures.Add(Fig30_3_2e_Pt2a_OH)
		' The low-slope 2e variant is registered alongside the regular and overhang 2e figures, so
		' all three are part of the method.
		Figures.Add(Fig30_3_2e_LessThan7Deg_Pt2a)
		Figures.Add(Fig30_3_2f_Pt2a)
		Figures.Add(Fig30_3_2f_Pt2a_OH)
		Figures.Add(Fig30_3_2g_Pt2a)
		Figures.Add(Fig30_3_2g_Pt2a_OH)
		Figures.Add(Fig30_3_3_Pt2a)
		Figures.Add(Fig30_3_4_10to30Deg_Pt2a)
		Figures.Add(Fig30_3_4_30to45Deg_Pt2a)
		Figures.Add(Fig30_3_5a_Pt2a)
		' As with 2e, the low-slope 5a figure is a separate registered entry, next to the regular
		' 5a figure.
		Figures.Add(Fig30_3_5a_LessThan3Deg_Pt2a)
		Figures.Add(Fig30_3_5b_Pt2a)
		' All 23 declared figures are added, one Add each, in the same order as their
		' declarations.
		Figures.Add(Fig30_3_6_Pt2a)


		' Both height bounds are exclusive, so h = 60 or h = 90 fails HtCriteria. The
		' height-to-width ratio may equal 1. Custom roofs are rejected even when the roof type is
		' listed.
		Dim Pt3CriteriaCollection As New ClsMethodCriteriaCollection From {
			New ClsMethodCriteria With {
				.ValidStructureTypes = {"Building"},
				.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
				.ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Mansard", "Arched", "Domed", "Stepped", "MultiGabled", "Sawtooth", "L-Shaped"},
				.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60, "<", 90)},
				.HeightToWidthCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 1)},
				.MustNotBeCustomRoof = True
			}
		}

		' Name is matched as a plain string elsewhere, for example CCType <> "Ch 30 Pt 4".
		' Renaming it changes which analysis the matching code selects.
		Method = New ClsMethod With {.Name = "Ch 30 Pt 2a", .ToolTip = "A special exception to Ch 30 Pt 3 that applies to buildings with a mean roof height 60 ft [18.3m] <= h <= 90 ft [27.4 m], and the height to width ratio is 1.0 or less.", .MethodCriteriaCol = Pt3CriteriaCollection}
	End Sub

End Class

''' <summary>
''' Each Pt2a figure differs from its base figure only by the Pt2a_NewConstructor call. The implicit
''' base constructor runs first, so that call sees the fully built base figure.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_1_Pt2a
	Inherits A722_CC_Fig30_3_1
	''' <summary>
	''' Pt2a_NewConstructor is inherited, so this same call adapts whichever base figure each
	''' subclass extends.
	''' </summary>
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub

End Class

''' <summary>
''' Serializable is not inherited in .NET, so each figure subclass carries its own attribute.
''' Without it, serializing an A722_CC_Ch30Pt2a that holds this figure would fail.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_2a_Pt2a
	Inherits A722_CC_Fig30_3_2a
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

''' <summary>
''' The _OH subclasses extend the overhang base figures, so overhang handling comes from the base,
''' and Pt2a_NewConstructor is applied on top of it.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_2a_Pt2a_OH
	Inherits A722_CC_Fig30_3_2a_OH
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2b_Pt2a
	Inherits A722_CC_Fig30_3_2b

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2b_Pt2a_OH
	Inherits A722_CC_Fig30_3_2b_OH

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2c_Pt2a
	Inherits A722_CC_Fig30_3_2c

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2c_Pt2a_OH
	Inherits A722_CC_Fig30_3_2c_OH

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2d_Pt2a
	Inherits A722_CC_Fig30_3_2d

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2d_Pt2a_OH
	Inherits A722_CC_Fig30_3_2d_OH

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub

End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2e_Pt2a
	Inherits A722_CC_Fig30_3_2e
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2e_Pt2a_OH
	Inherits A722_CC_Fig30_3_2e_OH
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

''' <summary>
''' Extends the low-slope 2e base rather than the regular 2e base, so it is a separate entry in
''' Figures, not a mode of Fig30_3_2e_Pt2a.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_2e_LessThan7Deg_Pt2a
	Inherits A722_CC_Fig30_3_2e_LessThan7Deg

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2f_Pt2a
	Inherits A722_CC_Fig30_3_2f
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2f_Pt2a_OH
	Inherits A722_CC_Fig30_3_2f_OH
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2g_Pt2a
	Inherits A722_CC_Fig30_3_2g
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_2g_Pt2a_OH
	Inherits A722_CC_Fig30_3_2g_OH
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_3_Pt2a
	Inherits A722_CC_Fig30_3_3
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_4_10to30Deg_Pt2a
	Inherits A722_CC_Fig30_3_4_10to30Deg
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

''' <summary>
''' Pairs with the 10to30Deg class above. Each extends a different base, so the Pt2a adjustment is
''' applied to two separate setups.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_4_30to45Deg_Pt2a
	Inherits A722_CC_Fig30_3_4_30to45Deg
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5a_Pt2a
	Inherits A722_CC_Fig30_3_5a
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

''' <summary>
''' Like the 2e low-slope class, this extends its own low-slope base and needs its own property and
''' Figures entry.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_5a_LessThan3Deg_Pt2a
	Inherits A722_CC_Fig30_3_5a_LessThan3Deg
	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

<Serializable()>
Public Class A722_CC_Fig30_3_5b_Pt2a
	Inherits A722_CC_Fig30_3_5b

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class

''' <summary>
''' To add a figure, define a subclass like this one, declare a property for it in A722_CC_Ch30Pt2a
''' and add it to Figures in that constructor. All three steps are needed for the figure to be used.
''' </summary>
<Serializable()>
Public Class A722_CC_Fig30_3_6_Pt2a
	Inherits A722_CC_Fig30_3_6

	Public Sub New()
		Pt2a_NewConstructor()
	End Sub
End Class
