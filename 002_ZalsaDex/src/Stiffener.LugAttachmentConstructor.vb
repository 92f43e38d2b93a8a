' Builds a stiffener preset for a lug attachment from a given country, shape and size. It first
' creates the input controls, whose enable and visibility lambdas read the stiffener's current
' state, so each control shows or locks depending on StiffType, StiffenerApplication, Shape and
' the shell flags. It then assigns the defaults while UseSummaryUI is True and computes the
' section properties. For an angle with unequal legs it switches the configuration and computes
' them again. Its last step sets DisableValidation to False.
Imports DevDept.Eyeshot.Entities
Imports Devdept.Geometry
Imports Devdept.Eyeshot.Translators
Imports System.ComponentModel
Imports MathNet.Numerics.Integration
Imports System.Math
Imports DevDept.Eyeshot.Graph
Imports MathNet.Numerics
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
Imports ZalsaDex.Materials
Imports ZalsaDex.Module_StrucShapes
Imports ZalsaDex.PublicFunc


Partial Public Class Stiffener
	Inherits ShapeProperties
	Implements IUserInput

	''' <summary>
	''' CountryValue, ShapeValue and SizeValue are written straight to the backing fields rather
	''' than through their properties. ShapeValue alone decides the stiffener type: "FLAT" gives
	''' "Flat Bar(s)", and any other shape gives "Structural Shape".
	''' </summary>
	Sub New(CountryValue As String, ShapeValue As String, SizeValue As String)
		' The backing field gets a first value before any control lambda can read StiffType;
		' FirstOrDefault yields Nothing if the list is empty.
		_StiffType = StiffTypeList.FirstOrDefault


		' Because the constructor later sets StiffenerApplication to "LugAttachment", this
		' dropdown ends up disabled, so the type chosen from ShapeValue is fixed for the user.
		StiffTypeUI = New UIDropDown(Me, NameOf(StiffType), NameOf(StiffType), "Select the type of stiffener.", NameOf(StiffTypeUI)) With {
		.Description = "Type of Stiffener to be used.", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}),
		.SetVisibility = Function(x As Stiffener) True, .BindItemSource = NameOf(StiffTypeList)}
		' Country, Shape and Size are shown only while StiffType is "Structural Shape"; flat bars
		' and custom shapes hide them.
		CountryUI = New UIDropDown(Me, NameOf(Country), NameOf(Country), "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", NameOf(CountryUI)) With {
		.Description = "Country for Structural Shapes", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = NameOf(CountryList)}
		' Like the type dropdown, the shape is locked for lug attachments, while country and size
		' stay editable.
		ShapeUI = New UIDropDown(Me, NameOf(Shape), NameOf(Shape), "Select the structural shape from the dropdown list.", NameOf(ShapeUI)) With {
		.Description = "Structural Shape", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}), .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = NameOf(ShapeList)}
		' Size is hidden when Shape is "FLAT" even if StiffType is "Structural Shape", since that
		' shape takes no size from the list.
		SizeUI = New UIDropDown(Me, NameOf(Size), NameOf(Size), "Select the member size from the available options.", NameOf(SizeUI)) With {
		.Description = "Structural Member Size", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT", .BindItemSource = NameOf(SizeList)}
		' Visibility is delegated to ConfigVisibility, which receives the stiffener itself as its
		' argument.
		ConfigUI = New UIDropDown(Me, NameOf(Config), "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", NameOf(ConfigUI)) With {
		.Description = "Configuration of Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.ConfigVisibility(x), .BindItemSource = NameOf(ConfigList)}

		' This button is hidden for lug attachments, so it never appears for a stiffener built by
		' this constructor unless StiffenerApplication changes.
		DimensionsButtonUI = New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", NameOf(DimensionsButtonUI)) With {
		.Description = "View Corroded Dimensions of Shape", .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType = "Structural Shape", .ClickMethod = AddressOf DimensionsButtonClick}


		' The three custom-shape controls below are visible only when StiffType is "Custom".
		CustomDescriptionUI = New UIString(Me, NameOf(CustomDescription), "Description", "Enter a description for the custom stiffener.", NameOf(CustomDescriptionUI)) With {
		.Description = "Custom Stiffener Description", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"}

		CustomButtonUI = New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", NameOf(CustomButtonUI)) With {
		.Description = "Define Custom Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .ClickMethod = AddressOf CustomButtonClick}

		StiffenerCustomCol = New StiffenerCustomCol
		_CustomShape = CustomShapeList.FirstOrDefault
		' The default custom shape is taken from the list before this dropdown binds to it, so the
		' control opens on a valid entry when the list is not empty.
		CustomShapeUI = New UIDropDown(Me, NameOf(CustomShape), NameOf(CustomShape), "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", NameOf(CustomShapeUI)) With {
		.Description = "Custom Shape Equations to be used for Analysis", .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .BindItemSource = NameOf(CustomShapeList)}

		' This default from the list is later overwritten by the explicit "A-36" assignment.
		_Material = MaterialList.FirstOrDefault
		MaterialUI = New UIDropDown(Me, NameOf(Material), NameOf(Material), "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", NameOf(MaterialUI)) With {
		.Description = "Stiffener Material", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffenerApplication <> "LugAttachment" AndAlso x.StiffType <> "None", .BindItemSource = NameOf(MaterialList)}


		' The flat bar thickness, depth, quantity and spacing are visible only when StiffType is
		' "Flat Bar(s)".
		FlatThk = New Length(Me, "F".Subscript("t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", Sign.Signed, NameOf(FlatThk)) With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}
		FlatDepth = New Length(Me, "F".Subscript("D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", Sign.Signed, NameOf(FlatDepth)) With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}
		' The displayed quantity is read through FQGet rather than the stored value. The field
		' also stays hidden unless FlatQtyValid is true.
		FlatQty = New Units.[Integer](Me, "F".Subscript("Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", Sign.Signed, NameOf(FlatQty)) With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid, .BaseOverrideGet = Function(x As Stiffener) x.FQGet(x)}
		' Spacing appears only for more than one bar; for example, a quantity of 1 hides it and a
		' quantity of 2 shows it.
		FlatSpacing = New Length(Me, "F".Subscript("s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", Sign.Signed, NameOf(FlatSpacing)) With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1}
		' The effective length is computed on read as FlatDepth in inches plus StackThk; for
		' example, a 3 in depth with a StackThk of 0.5 gives 3.5. The interpolated label captures
		' FlatDepth's text once, at construction.
		_br = New Length(Me, "b".Subscript("r"), $"Eff Length: {FlatDepth}+ Stack Thk", Nothing, Sign.Signed, "br") With {.BaseOverrideGet = Function(x As Stiffener) x.FlatDepth.Inches + x.StackThk}
		' Temperature only selects material properties and is hidden for lug attachments and for
		' type "None".
		Temperature = New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", Sign.Signed, NameOf(Temperature)) With {.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType <> "None",
		.Header = "Temperature"}

		' The corrosion allowance value is stored through CAValue. It is shown only for non-lug
		' flat bars and structural shapes.
		CA = New Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", Sign.Signed, NameOf(CA)) With {.BaseOverride = NameOf(CAValue), .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType.In({"Flat Bar(s)", "Structural Shape"}),
		.Header = "Corrosion Allowance"}
		Elevations = New StiffeningRingElevations
		' Elevations apply only to the "Stiffening Ring" application with a type other than
		' "None".
		ElevationsButtonUI = New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", NameOf(ElevationsButtonUI)) With {
		.Description = "Elevations for Stiffening Ring", .SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring"}),
		.ClickMethod = AddressOf ElevationsButtonsClick}
		' The inside/outside choice is offered only for stiffening rings and vertical stiffeners.
		IsInside = New [Boolean](Me, "Inside", "Is Stiffener Inside Cylinder", "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", NameOf(IsInside)) With {.SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring", "Vertical Stiffener"})}
		ShellWidthOverride = New [Boolean](Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, "ShellWidthOverride") With {.SetVisibility = Function(x As Stiffener) Not x.IsSkirt}
		' The shell width entry needs both IsRing and the override flag. The non-short-circuit And
		' evaluates both operands every time.
		ShellWidthUI = New UIEntry(Me, NameOf(ShellWidth), UITypes.DoubleU, Unit.Length.In_mm, NameOf(ShellWidth), "The shell width to be used in the section properties calculation.", NameOf(ShellWidthUI)) With {
		.Description = "Shell Width Considered", .SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride}
		DescriptionUI = New UIButton(Me, NameOf(Description), "Stiffener Description",
							"Description of the stiffener that has been defined.", NameOf(DescriptionUI)) With {
							.Description = "Stiffener Description",
							.SetVisibility = Function(x As Stiffener) True,
							.ClickMethod = AddressOf StiffenerDescriptionClick}

		' The defaults below are assigned while UseSummaryUI is True; it is turned back off once
		' Material is set.
		UseSummaryUI = True
		Title = "Stiffener Entry"
		' The application is set before the type, so the lug-attachment conditions already hold
		' when StiffType is assigned.
		StiffenerApplication = "LugAttachment"
		' This assignment runs before _Shape is filled and is replaced below by the shape-based
		' choice; for example, ShapeValue "ANGLE" yields "Structural Shape".
		StiffType = "Structural Shape"
		_Country = CountryValue
		_Shape = ShapeValue
		_SizeString = SizeValue
		StiffType = If(_Shape.In({"FLAT"}), "Flat Bar(s)", "Structural Shape")

		' Reassigning the current backing value sends it through the Config property setter now
		' that country, shape and size are in place.
		Config = _Config
		' The lug default is outside the shell, with no corrosion allowance and A-36 material.
		IsInside.Value = False
		CAValue = 0
		Material = "A-36"

		UseSummaryUI = False

		' Section properties are computed once all inputs are set and before the angle check reads
		' Bf and D.
		UpdateSectionProperties(False)

		' Angles with legs more than 0.01 apart are treated as unequal with the long leg inward;
		' for example, Bf 4 and D 3 take this branch, while Bf 4 and D 4.005 keep the existing
		' configuration. The value goes through Config, and the section properties are then
		' recalculated.
		If _Shape.In({"ANGLE"}) AndAlso Bf.Value.IsNotEqual(D.Value, 0.01) Then
			Config = "Unequal Angle w/ Long Leg Inward"
			UpdateSectionProperties(False)
		End If
		' Validation is enabled only after every section property update, including the angle
		' recalculation, has finished.
		DisableValidation = False
	End Sub


End Class
