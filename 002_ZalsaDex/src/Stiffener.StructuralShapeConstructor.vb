' Builds every input control of the stiffener entry form and pairs each with lambdas that decide,
' from the stiffener handed to them, whether it is enabled or visible; dropdowns are bound to
' their list properties by name. Visibility turns mainly on StiffType and StiffenerApplication,
' with a lug attachment hiding or locking most controls. Only after all controls exist does the
' constructor store the passed values, because IsInside.Value is written through a control created
' earlier. StiffType is derived from the shape code, and validation is switched back on as the
' last step.
#Region "Imports"
Imports ZalsaDex.Utilities
Imports System.Xml.Serialization
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
#End Region

Partial Public Class Stiffener
    Inherits Module_StrucShapes.ShapeProperties
    Implements IUserInput

#Region "New"

    Public Sub New(_Country As String, _Shape As String, _Size As String, _
                    _Config As String, _InsideStack As Boolean, _
                    _CorrosionAllowance As Double, _StiffenerApplication As String)
        ' The base constructor runs first, so the controls below are attached to an already
        ' initialised shape object.
        MyBase.New()

        StiffTypeUI = New UIDropDown(Me, "StiffType", NameOf(StiffType), "Select the type of stiffener.", "StiffTypeUI") With {.Description = "Type of Stiffener to be used."}
        ' The lambda reads the stiffener it is given rather than capturing Me, so the type
        ' selector is locked for any stiffener whose application is "LugAttachment" and open
        ' otherwise.
        StiffTypeUI.SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"})
        StiffTypeUI.SetVisibility = Function(x As Stiffener) True
        ' The binding takes the list property's name, so NameOf keeps it in step if StiffTypeList
        ' is renamed.
        StiffTypeUI.BindItemSource = NameOf(StiffTypeList)

        CountryUI = New UIDropDown(Me, "Country", "Country", "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", "CountryUI") With {.Description = "Country for Structural Shapes"}
        CountryUI.SetEnable = Function(x As Stiffener) True
        ' The country stays enabled but is shown only for structural shapes; flat bars, custom and
        ' None hide it.
        CountryUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape"
        CountryUI.BindItemSource = NameOf(CountryList)

        ShapeUI = New UIDropDown(Me, "Shape", "Shape", "Select the structural shape from the dropdown list.", "ShapeUI") With {.Description = "Structural Shape"}
        ' Same lock as the type selector: with a lug attachment the shape is still shown for a
        ' structural shape but cannot be changed.
        ShapeUI.SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"})
        ShapeUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape"
        ShapeUI.BindItemSource = NameOf(ShapeList)

        SizeUI = New UIDropDown(Me, "Size", "Size", "Select the member size from the available options.", "SizeUI") With {.Description = "Structural Member Size"}
        SizeUI.SetEnable = Function(x As Stiffener) True
        ' A "FLAT" shape has no catalogue size, so the size list is hidden for it even while
        ' StiffType reads "Structural Shape".
        SizeUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT"
        SizeUI.BindItemSource = NameOf(SizeList)

        ConfigUI = New UIDropDown(Me, "Config", "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", "ConfigUI") With {.Description = "Configuration of Shape"}
        ConfigUI.SetEnable = Function(x As Stiffener) True
        ' The configuration list is shown only when ConfigList holds more than one configuration.
        ConfigUI.SetVisibility = Function(x As Stiffener) x.ConfigList.Count > 1
        ConfigUI.BindItemSource = NameOf(ConfigList)

        DimensionsButtonUI = New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", "DimensionsButtonUI") With {.Description = "View Corroded Dimensions of Shape"}
        ' No SetEnable is given here, only visibility: shown for structural shapes outside lug
        ' attachments, and DimensionsButtonClick handles the click.
        DimensionsButtonUI.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType = "Structural Shape"
        DimensionsButtonUI.ClickMethod = AddressOf DimensionsButtonClick

        CustomDescriptionUI = New UIString(Me, "CustomDescription", "Description", "Enter a description for the custom stiffener.", "CustomDescriptionUI") With {.Description = "Custom Stiffener Description"}
        CustomDescriptionUI.SetEnable = Function(x As Stiffener) True
        ' The custom description and custom button are reachable only when StiffType is "Custom",
        ' a value this constructor never sets itself.
        CustomDescriptionUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"

        CustomButtonUI = New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", "CustomButtonUI") With {.Description = "Define Custom Shape"}
        CustomButtonUI.SetEnable = Function(x As Stiffener) True
        CustomButtonUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"
        CustomButtonUI.ClickMethod = AddressOf CustomButtonClick

#Region "Setting up CustomShapeUI"
        ' No SetEnable is given; the custom shape list is shown only alongside the other custom
        ' controls.
        CustomShapeUI = New UIDropDown(Me, "CustomShape", "CustomShape", "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", "CustomShapeUI") With {.Description = "Custom Shape Equations to be used for Analysis"}

        CustomShapeUI.SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"

        CustomShapeUI.BindItemSource = NameOf(CustomShapeList)

#End Region

#Region "Setting up MaterialUI"
        MaterialUI = New UIDropDown(Me, "Material", "Material", "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", "MaterialUI") With {.Description = "Stiffener Material"}
        MaterialUI.SetEnable = Function(x As Stiffener) True
        ' Material is hidden for lug attachments and when no stiffener is chosen; plain inequality
        ' is used here where other controls use In.
        MaterialUI.SetVisibility = Function(x As Stiffener) x.StiffenerApplication <> "LugAttachment" AndAlso x.StiffType <> "None"
        MaterialUI.BindItemSource = NameOf(MaterialList)
#End Region

#Region "Setting up FlatThk"

        FlatThk = New Units.Length(Me, Html.Subscript("F", "t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", PublicConst.Sign.Signed, "FlatThk")
        ' Thickness and depth of the flat bar are shown only for "Flat Bar(s)".
        FlatThk.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"

#End Region

#Region "Setting up FlatDepth"
        FlatDepth = New Units.Length(Me, Html.Subscript("F", "D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", PublicConst.Sign.Signed, "FlatDepth")
        FlatDepth.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"

#End Region

#Region "Setting up FlatQty"
        FlatQty = New Units.Integer(Me, Html.Subscript("F", "Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", PublicConst.Sign.Signed, "FlatQty")
        ' The quantity needs FlatQtyValid as well as the flat bar type before it is shown.
        FlatQty.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid
#End Region

#Region "Setting FlatSpacing"
        FlatSpacing = New Units.Length(Me, Html.Subscript("F", "s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", PublicConst.Sign.Signed, "FlatSpacing")
        ' Spacing only matters between several bars: a quantity of 2 shows it, a quantity of 1
        ' keeps it hidden.
        FlatSpacing.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1

#End Region

#Region "Setting up br"
        ' The label text is interpolated from FlatDepth once, here, so it does not follow later
        ' changes to the depth.
        _br = New Units.Length(Me, Html.Subscript("b", "r"), $"Eff Length: {FlatDepth}+ Stack Thk", Nothing, PublicConst.Sign.Signed, "br")
        ' The effective length adds StackThk to the flat depth in inches, so a 4 in depth with
        ' StackThk 0.25 gives 4.25; the lambda casts its argument to Stiffener, so it only suits
        ' Stiffener instances.
        _br.BaseOverrideGet = Function(x As ClsMembAISC) CType(x, Stiffener).FlatDepth.Inches + x.StackThk

#End Region

#Region "Setting up Temperature"

        Temperature = New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", PublicConst.Sign.Signed, "Temperature")
        ' Temperature is used for material properties, so it is hidden wherever material is
        ' hidden: lug attachments and None.
        Temperature.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType <> "None"
        Temperature.Header = "Temperature"

#End Region

#Region "Setting up CA"

        CA = New Units.Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", PublicConst.Sign.Signed, "CA")
        ' The control's value is backed by the CAValue property by name, which is why the
        ' constructor later writes CAValue instead of CA.
        CA.BaseOverride = NameOf(Stiffener.CAValue)
        ' Corrosion allowance applies only to flat bars and structural shapes, and never in a lug
        ' attachment.
        CA.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso (x.StiffType.In({"Flat Bar(s)", "Structural Shape"}))
        CA.Header = "Corrosion Allowance"

#End Region

#Region "Setting up Elevations"
        ElevationsButtonUI = New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", "ElevationsButtonUI") With {.Description = "Elevations for Stiffening Ring"}
        ' Elevations belong to rings only, so the button needs the "Stiffening Ring" application
        ' and a real stiffener type.
        ElevationsButtonUI.SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso _
                                                       x.StiffenerApplication.In({"Stiffening Ring"})
        ElevationsButtonUI.ClickMethod = AddressOf ElevationsButtonsClick

#End Region

#Region "Setting up IsInside"
        IsInside = New Units.Boolean(Me, "Inside", "Is Stiffener Inside Cylinder", "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", NameOf(Stiffener.IsInside))
        ' Inside or outside placement is offered for rings and vertical stiffeners, not for other
        ' applications or when StiffType is None.
        IsInside.SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso
                                             x.StiffenerApplication.In({"Stiffening Ring", "Vertical Stiffener"})

#End Region

#Region "Setting up ShellWidth"

        ShellWidthOverride = New Units.Boolean(Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, NameOf(Stiffener.ShellWidthOverride))
        ' The override checkbox appears only for rings.
        ShellWidthOverride.SetVisibility = Function(x As Stiffener) x.IsRing
        ShellWidthUI = New UIEntry(Me, NameOf(ShellWidth), UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, NameOf(Stiffener.ShellWidth), "The shell width to be used in the section properties calculation.", NameOf(ShellWidthUI)) With {.Description = "Shell Width Considered"}
        ' The width entry needs both a ring and a checked override; it is in inches or
        ' millimetres, and And evaluates both sides.
        ShellWidthUI.SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride
#End Region

#Region "Summary UI"
        DescriptionUI = New UIButton(Me, NameOf(Description), "Stiffener Description", "Description of the stiffener that has been defined.", "DescriptionUI") With {.Description = "Stiffener Description"}
        ' The summary description button is always visible and opens StiffenerDescriptionClick.
        DescriptionUI.SetVisibility = Function(x As Stiffener) True
        DescriptionUI.ClickMethod = AddressOf StiffenerDescriptionClick

#End Region

#Region "Setting Properties"
        ' The summary view is on by default and turned off again below for lug attachments.
        UseSummaryUI = True
        Title = "Stiffener Entry"
        ' The application is stored first, since the visibility and enable rules above all depend
        ' on it.
        Me.StiffenerApplication = _StiffenerApplication
        ' The shape code decides the type: "FLAT" gives "Flat Bar(s)", "NONE" gives "None", and
        ' any other code, even an empty one, gives "Structural Shape".
        Select Case _Shape
            Case "FLAT"
                StiffType = "Flat Bar(s)"
            Case "NONE"
                StiffType = "None"
            Case Else
                StiffType = "Structural Shape"
        End Select
        ' Country, shape, size and configuration are stored after StiffType, and the raw shape
        ' code is kept even when it is "FLAT" or "NONE".
        Me.Country = _Country
        Me.Shape = _Shape
        Me.Size = _Size
        Me.Config = _Config

        ' IsInside was created above, so its value can be set directly from the inside-stack flag.
        IsInside.Value = _InsideStack

        ' Goes through CAValue, the property the CA control is bound to.
        Me.CAValue = _CorrosionAllowance

        ' Only a lug attachment changes anything here, by dropping the summary view; every other
        ' application keeps it on.
        Select Case _StiffenerApplication
            Case "LugAttachment"
                Me.UseSummaryUI = False
        End Select

        ' Validation is switched on only after every value has been assigned.
        Me.DisableValidation = False
#End Region


    End Sub


#End Region

End Class
