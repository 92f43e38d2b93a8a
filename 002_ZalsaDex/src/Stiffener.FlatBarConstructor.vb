' Builds the stiffener's entry form and then loads it with one flat-bar stiffener from the
' caller's arguments. Each control gets this object, the property it binds to, a label, a tooltip
' and lambdas that work out enable and visibility from the object's current state. Most of these
' lambdas test StiffType and StiffenerApplication, so changing either one shows or hides whole
' groups: flat-bar fields for "Flat Bar(s)", country/shape/size for "Structural Shape", and the
' custom controls for "Custom". Controls are created first, then DefaultValues runs, and only
' after that are the arguments assigned, so the caller's geometry, material and temperature
' replace any defaults.
Imports System.Xml.Serialization
Imports ZalsaDex.Module_StrucShapes
Imports ZalsaDex.WPFMgmt
Imports ZalsaDex.Units

Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    '! This is the constructor of the attachment object.  This is where the UserInputs are setup.
    Public Sub New(_FlatDepthInch As Double, _FlatThkInch As Double, _Material As String, _TemperatureF As Double, _StiffenerApplication As String)

        _TitlePrefix = Nothing
        ' Each instance gets its own empty change collection, so no viewport changes are shared
        ' between stiffeners.
        ChgViewport = New ClsEntityChange_Collection()

        ' The list order matters: the first entry, "None", becomes the starting type through
        ' FirstOrDefault on the next line. The backing fields are set here rather than the
        ' properties.
        _StiffTypeList = {"None", "Flat Bar(s)", "Structural Shape", "Custom"}
        _StiffType = StiffTypeList.FirstOrDefault()
        ' The item list is bound by property name as a string, so renaming StiffTypeList must also
        ' change this text. The type can't be changed when StiffenerApplication is
        ' "LugAttachment", but the dropdown stays visible.
        StiffTypeUI = New UIDropDown(Me, "StiffType", "StiffType", "Select the type of stiffener.", "StiffTypeUI") With {
            .Description = "Type of Stiffener to be used.",
            .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment"),
            .SetVisibility = Function(x As Stiffener) True,
            .BindItemSource = "StiffTypeList"
        }

        ' No enable rule ties this to the application, unlike the shape dropdown. It is shown only
        ' for "Structural Shape".
        CountryUI = New UIDropDown(Me, "Country", "Country", "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", "CountryUI") With {
            .Description = "Country for Structural Shapes",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape",
            .BindItemSource = "CountryList"
        }
        ' Like the type dropdown, this is locked for "LugAttachment" but still shown.
        ShapeUI = New UIDropDown(Me, "Shape", "Shape", "Select the structural shape from the dropdown list.", "ShapeUI") With {
            .Description = "Structural Shape",
            .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment"),
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape",
            .BindItemSource = "ShapeList"
        }
        ' Hidden when Shape is "FLAT" even for a structural shape. The constructor later sets
        ' Shape to "FLAT", so this dropdown starts hidden.
        SizeUI = New UIDropDown(Me, "Size", "Size", "Select the member size from the available options.", "SizeUI") With {
            .Description = "Structural Member Size",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT",
            .BindItemSource = "SizeList"
        }

        ' The visibility rule is handed to ConfigVisibility, which receives the object itself as
        ' its argument.
        ConfigUI = New UIDropDown(Me, "Config", "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", "ConfigUI") With {
            .Description = "Configuration of Shape",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.ConfigVisibility(x),
            .BindItemSource = "ConfigList"
        }

        ' No SetEnable is given here, only visibility: it is shown for "Structural Shape" and
        ' hidden for lug attachments.
        DimensionsButtonUI = New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", "DimensionsButtonUI") With {
            .Description = "View Corroded Dimensions of Shape",
            .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType = "Structural Shape",
            .ClickMethod = AddressOf DimensionsButtonClick
        }

        ' This text box and the next two controls share the same rule and are visible only while
        ' StiffType is "Custom".
        CustomDescriptionUI = New UIString(Me, "CustomDescription", "Description", "Enter a description for the custom stiffener.", "CustomDescriptionUI") With {
            .Description = "Custom Stiffener Description",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"
        }
        CustomButtonUI = New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", "CustomButtonUI") With {
            .Description = "Define Custom Shape",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom",
            .ClickMethod = AddressOf CustomButtonClick
        }

        ' A new custom-shape collection is made for each instance before the custom shape default
        ' is read from CustomShapeList.
        StiffenerCustomCol = New StiffenerCustomCol()
        _CustomShape = CustomShapeList.FirstOrDefault()
        ' No enable rule is set, so only visibility is controlled, and the starting value is the
        ' first entry of CustomShapeList.
        CustomShapeUI = New UIDropDown(Me, "CustomShape", "CustomShape", "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", "CustomShapeUI") With {
            .Description = "Custom Shape Equations to be used for Analysis",
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom",
            .BindItemSource = "CustomShapeList"
        }

        Me._Material = MaterialList.FirstOrDefault()
        ' Hidden both for lug attachments and when StiffType is "None". Here the test uses <>
        ' rather than In, which gives the same result for one value.
        MaterialUI = New UIDropDown(Me, "Material", "Material", "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", "MaterialUI") With {
            .Description = "Stiffener Material",
            .SetEnable = Function(x As Stiffener) True,
            .SetVisibility = Function(x As Stiffener) x.StiffenerApplication <> "LugAttachment" AndAlso x.StiffType <> "None",
            .BindItemSource = "MaterialList"
        }

        ' Thickness and depth appear only for "Flat Bar(s)". Their meaning changes with the
        ' application, as the tooltips explain for rings versus vertical stiffeners.
        FlatThk = New Length(Me, Html.Subscript("F", "t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", PublicConst.Sign.Signed, "FlatThk") With {
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"
        }
        FlatDepth = New Length(Me, Html.Subscript("F", "D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", PublicConst.Sign.Signed, "FlatDepth") With {
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"
        }
        ' The shown quantity comes from FQGet rather than from a stored value. The field is
        ' visible only while FlatQtyValid holds.
        FlatQty = New Units.Integer(Me, Html.Subscript("F", "Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", PublicConst.Sign.Signed, "FlatQty") With {
              .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid,
              .BaseOverrideGet = Function(x As Stiffener) x.FQGet(x)
          }
        ' Spacing only matters with more than one bar. With the quantity of 1 set at the end of
        ' the constructor, it starts hidden. Entering 3 shows it.
        FlatSpacing = New Length(Me, Html.Subscript("F", "s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", PublicConst.Sign.Signed, "FlatSpacing") With {
            .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1
        }
        ' The effective length is worked out on each read and is not stored: flat depth in inches
        ' plus StackThk. For example, a 4 in depth and a 0.25 in stack thickness give 4.25. The
        ' lambda gets the object as ClsMembAISC, reads StackThk there and casts to Stiffener for
        ' FlatDepth. The label text inserts FlatDepth once, when the label is built here.
        _br = New Length(Me, Html.Subscript("b", "r"), $"Eff Length: {FlatDepth}+ Stack Thk", Nothing, PublicConst.Sign.Signed, "br") With {
            .BaseOverrideGet = Function(x As ClsMembAISC) CType(x, Stiffener).FlatDepth.Inches + x.StackThk
        }

        'Temperature and Corrosion
        Temperature = New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", PublicConst.Sign.Signed, "Temperature") With {
            .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType <> "None",
            .Header = "Temperature"
        }
        ' BaseOverride points the value at the property named "CAValue" instead of the field's own
        ' storage. The field is shown only for flat bars or structural shapes and never for lug
        ' attachments.
        CA = New Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", PublicConst.Sign.Signed, "CA") With {
            .BaseOverride = "CAValue",
            .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType.In("Flat Bar(s)", "Structural Shape"),
            .Header = "Corrosion Allowance"
        }

        'Elevations for Stiffening Ring
        Elevations = New StiffeningRingElevations()
        ' Elevations only apply to the "Stiffening Ring" application, and the button is hidden
        ' when StiffType is "None".
        ElevationsButtonUI = New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", "ElevationsButtonUI") With {
            .Description = "Elevations for Stiffening Ring",
            .SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring"}),
            .ClickMethod = AddressOf ElevationsButtonsClick
        }

        ' The inside/outside choice is offered only for stiffening rings and vertical stiffeners
        ' that have a type other than "None".
        IsInside = New Units.Boolean(Me, "Inside", "Is Stiffener Inside Cylinder", "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", "IsInside") With {
            .SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring", "Vertical Stiffener"})
        }

        ' Always visible. It acts as the switch that reveals the shell width entry below.
        ShellWidthOverride = New Units.Boolean(Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, "ShellWidthOverride") With {
                    .SetVisibility = Function(x As Stiffener) True
               }
        ' The width entry needs both IsRing and the override checkbox. The non-short-circuit And
        ' evaluates both sides every time.
        ShellWidthUI = New UIEntry(Me, "ShellWidth", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "ShellWidth", "The shell width to be used in the section properties calculation.", "ShellWidthUI") With {
            .Description = "Shell Width Considered",
            .SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride
        }

        ' Always visible, whatever the type or application, and it opens the stiffener description
        ' through StiffenerDescriptionClick.
        DescriptionUI = New UIButton(Me, "Description", "Stiffener Description", "Description of the stiffener that has been defined.", "DescriptionUI") With {
           .Description = "Stiffener Description",
           .SetVisibility = Function(x As Stiffener) True,
           .ClickMethod = AddressOf StiffenerDescriptionClick
       }
        UseSummaryUI = True

        Title = "Stiffener Entry"
        ' Runs after every control exists, so defaults can reach them, and before the arguments
        ' are assigned, so the caller's values win.
        DefaultValues()

        ' The application is set through the property here, after the controls are built. The
        ' visibility and enable lambdas read it whenever they are evaluated.
        StiffenerApplication = _StiffenerApplication
        ' Replaces the starting "None" with "Flat Bar(s)", so the flat-bar fields are visible.
        ' Setting Shape to "FLAT" also keeps the size dropdown hidden.
        StiffType = "Flat Bar(s)"
        Shape = "FLAT"
        ' The arguments are written into the inch scale of each length, so the caller must pass
        ' inches whatever display unit is chosen.
        FlatDepth.Inches.Value = _FlatDepthInch
        FlatThk.Inches.Value = _FlatThkInch
        Material = _Material
        ' The temperature is written into the Fahrenheit scale, so the argument is taken as
        ' degrees F.
        Temperature.Fahrenheit.Value = _TemperatureF
        ' A starting quantity of one means a single bar, which also keeps the spacing field
        ' hidden.
        FlatQty.All.Value = 1
        ' Validation is set to False only here, after all the assignments above have been made.
        DisableValidation = False

    End Sub


End Class
