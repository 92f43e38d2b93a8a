' Declares the entry controls of the Stiffener class: dropdowns, buttons, a text box and
' unit-bearing values that a form binds to by the property name each one is given. Every control
' is built with the Stiffener as owner, followed by a property name, a label, tooltip text and its
' own UI name. Its SetEnable and SetVisibility functions receive the Stiffener and decide, from
' StiffType, StiffenerApplication, Shape, FlatQty and similar state, whether the control is
' editable or shown. Each dropdown takes its items from the member named in BindItemSource, and
' each button runs the method given as ClickMethod. Some values read through BaseOverrideGet: br
' is computed as FlatDepth in inches plus StackThk, so 4 plus 0.5 gives 4.5. The constructor
' builds a custom stiffener around a rectangle collection that the caller supplies.
Option Strict Off
Imports System.ComponentModel
Imports ZalsaDex.Module_General
Imports ZalsaDex.Module_StrucShapes
Imports ZalsaDex.Module_ConstantsEnumerations
Imports ZalsaDex.ClsColumnPropertyAttribute
Imports ZalsaDex.Units
''' <summary>
''' Defines the Stiffener Class Object (variables and methods)
''' </summary>
Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

#Region "User Entry List"
#Region "Shape Variables"

    ''' <summary>
    ''' Builds a Stiffener whose shape is a caller-supplied set of rectangles. The application
    ''' string passed in decides which entries later appear: "LugAttachment" disables the type and
    ''' shape dropdowns and hides the material, temperature, corrosion and dimensions entries.
    ''' "Stiffening Ring" shows the elevations button, and both "Stiffening Ring" and "Vertical
    ''' Stiffener" show the inside/outside checkbox.
    ''' </summary>
    Public Sub New(_CustomRectangleCol As ClsRectangle_Collection, _StiffenerApplication As String)
        ' In VB the base constructor runs first and the field initializers of this class run right
        ' after it, before the statements below. This means StiffenerCustomCol and every UI field
        ' already exist when the body assigns to them.
        MyBase.New()

        ' Sets the summary-UI flag and the form title on the inherited object before any stiffener
        ' data is filled in.
        UseSummaryUI = True
        Title = "Stiffener Entry"
        ' DefaultValues must run before the three assignments that follow. Anything it sets for
        ' StiffenerApplication, StiffType or the custom collection is then overwritten, and the
        ' constructor's arguments win.
        Call DefaultValues()
        ' Store the application before anything reads it, because several SetEnable and
        ' SetVisibility functions call StiffenerApplication.In(...) on it.
        Me.StiffenerApplication = _StiffenerApplication
        ' The exact string "Custom" is what the custom description, custom button and custom shape
        ' entries compare against, so those three become visible. The country, shape, size and
        ' dimensions entries test for "Structural Shape" and stay hidden.
        Me.StiffType = "Custom"
        ' StiffenerCustomCol is read-only, so its reference cannot be swapped. Only its
        ' RectangleCol member is replaced, here with the collection passed in.
        Me.StiffenerCustomCol.RectangleCol = _CustomRectangleCol
        ' Validation is switched back on only as the last step, after type, application and
        ' rectangles have all been assigned.
        DisableValidation = False
    End Sub

#Region "Stiffener Parameters"

#Region "Stiffener Type"


    ''' <summary>
    ''' The type dropdown is always visible but is greyed out when the application is
    ''' "LugAttachment". In that case the user sees the type and cannot change it. For any other
    ''' application, for example "Stiffening Ring", it is editable.
    ''' </summary>
    Public StiffTypeUI As New UIDropDown(Me, "StiffType", "StiffType", "Select the type of stiffener.", "StiffTypeUI") With {
        .Description = "Type of Stiffener to be used.",
        .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment"),
        .SetVisibility = Function(x As Stiffener) True,
        .BindItemSource = "StiffTypeList"}

#End Region 'Stiffener Type

#Region "Shape"
    ''' <summary>
    ''' The country selection is always editable but appears only when StiffType is exactly
    ''' "Structural Shape". It is hidden for "Custom", "Flat Bar(s)" and "None".
    ''' </summary>
    Public CountryUI As New UIDropDown(Me, "Country", "Country", "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", "CountryUI") With {
        .Description = "Country for Structural Shapes",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape",
        .BindItemSource = "CountryList"}

    ''' <summary>
    ''' Shares the country entry's visibility rule. Like the type dropdown, it is disabled under
    ''' "LugAttachment", so a lug attachment shows its shape without letting the user change it.
    ''' </summary>
    Public ShapeUI As New UIDropDown(Me, "Shape", "Shape", "Select the structural shape from the dropdown list.", "ShapeUI") With {
        .Description = "Structural Shape",
        .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment"),
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape",
        .BindItemSource = "ShapeList"}

#End Region 'Shape

#Region "Size"
    ''' <summary>
    ''' Needs two conditions to show: StiffType must be "Structural Shape" and Shape must not be
    ''' "FLAT". For example, with a structural shape and a Shape other than "FLAT" the size list
    ''' shows, but switching Shape to "FLAT" hides it while Country and Shape stay visible.
    ''' </summary>
    Public SizeUI As New UIDropDown(Me, "Size", "Size", "Select the member size from the available options.", "SizeUI") With {
        .Description = "Structural Member Size",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT",
        .BindItemSource = "SizeList"}

#End Region 'Size

#Region "Configuration"
    ''' <summary>
    ''' Unlike its neighbours, the configuration dropdown gets its visibility from the
    ''' ConfigVisibility method passed by AddressOf rather than from an inline function. Its enable
    ''' state is always true.
    ''' </summary>
    Public ConfigUI As New UIDropDown(Me, "Config", "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", "ConfigUI") With {
        .Description = "Configuration of Shape",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = AddressOf ConfigVisibility,
        .BindItemSource = "ConfigList"}

#End Region 'Configuration

#Region "Dimensions Button"
    ''' <summary>
    ''' User button to perform a calculation
    ''' </summary>
    <Category("User Button")>
    <Description("Click to view the dimensions the rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be corroded dimensions")>
    Public DimensionsButtonUI As New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", "DimensionsButtonUI") With {
        .Description = "View Corroded Dimensions of Shape",
        .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType = "Structural Shape",
        .ClickMethod = AddressOf DimensionsButtonClick}
#End Region 'Dimensions Button

#Region "Custom Description"
    ''' <summary>
    ''' Free-text description, shown only while StiffType is "Custom". It sits beside the Custom
    ''' button that defines the rectangles, which is also shown only for "Custom".
    ''' </summary>
    Public CustomDescriptionUI As New UIString(Me, "CustomDescription", "Description", "Enter a description for the custom stiffener.", "CustomDescriptionUI") With {
        .Description = "Custom Stiffener Description",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"}

#End Region 'Custom Description


#Region "Custom Button"
    ''' <summary>
    ''' User button to perform a calculation
    ''' </summary>
    <Category("User Button")>
    <Description("Click to specify the Custom Shape")>
    Public CustomButtonUI As New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", "CustomButtonUI") With {
        .Description = "Define Custom Shape",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom",
        .ClickMethod = AddressOf CustomButtonClick}

    ''' <summary>
    ''' Created once per Stiffener by its initializer, so it is never Nothing when the constructor
    ''' or the custom button's click handler reaches it. Callers can change its contents but cannot
    ''' replace the object itself.
    ''' </summary>
    ReadOnly Property StiffenerCustomCol As New StiffenerCustomCol


#End Region 'Custom Button


#Region "Custom Shape"

    ''' <summary>
    ''' Only visible for "Custom", and its list comes from CustomShapeList. As the tooltip says, the
    ''' choice picks which shape-based equations the analysis uses, since a custom rectangle set
    ''' matches no standard shape. No SetEnable function is set here.
    ''' </summary>
    Public CustomShapeUI As New UIDropDown(Me, "CustomShape", "CustomShape", "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", "CustomShapeUI") With {
        .Description = "Custom Shape Equations to be used for Analysis",
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom",
        .BindItemSource = "CustomShapeList"}

#End Region 'Custom Shape


    ''' <summary>
    ''' Hidden when the application is "LugAttachment" or when StiffType is "None", using a plain
    ''' &lt;&gt; comparison instead of In. For example, a "Vertical Stiffener" with "Flat Bar(s)"
    ''' shows the material list, while the same stiffener set to "None" hides it. Temperature
    ''' further down uses the same pair of conditions.
    ''' </summary>
    Public MaterialUI As New UIDropDown(Me, "Material", "Material", "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", "MaterialUI") With {
        .Description = "Stiffener Material",
        .SetEnable = Function(x As Stiffener) True,
        .SetVisibility = Function(x As Stiffener) x.StiffenerApplication <> "LugAttachment" AndAlso x.StiffType <> "None",
        .BindItemSource = "MaterialList"}

#Region "Flat Bars"

    <HeaderAttribute("Flat Bar Stiffener Parameters")>
    <Category("Flat Bars")>
    <Description("Enter the thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If
    specifying a Vertical Stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.")>
    <DisplayName("Thickness of Flat Bar")>
    Public Overrides Property FlatThk() As New Length(Me, Html.Subscript("F", "t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", PublicConst.Sign.Signed, "FlatThk") With {
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}

    <Category("Flat Bars")>
    <Description("Enter the depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to Grade).
    If specifying a Vertical Stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.")>
    <DisplayName("Depth of Flat Bar")>
    Public Overrides Property FlatDepth() As New Length(Me, Html.Subscript("F", "D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", PublicConst.Sign.Signed, "FlatDepth") With {
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}


    ''' <summary>
    ''' Shown only for "Flat Bar(s)" when FlatQtyValid is true. Reads of the value go through
    ''' FQGet. FlatSpacing below appears only when FlatQty.All is greater than 1, so one bar
    ''' needs no spacing. For example, 3 bars show the spacing entry and 1 bar hides it.
    ''' </summary>
    <Category("Flat Bars")>
    <Description("Enter the quantity of flat bars.")>
    <DisplayName("Quantity of Flat Bars")>
    Public Overrides Property FlatQty() As New Units.Integer(Me, Html.Subscript("F", "Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", PublicConst.Sign.Signed, "FlatQty") With {
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid,
        .BaseOverrideGet = AddressOf FQGet}


    <Category("Flat Bars")>
    <Description("Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, the Center to Center
                  spacing of all flat bars has to be locked.  Calculate and enter the Center to Center spacing of the flat bars in this field")>
    <DisplayName("Flat Bar Spacing")>
    Public Overrides Property FlatSpacing() As New Length(Me, Html.Subscript("F", "s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", PublicConst.Sign.Signed, "FlatSpacing") With {
        .SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1}

    <Category("Flat Bars")>
    <Description("Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, the Center to Center
                  spacing of all flat bars has to be locked.  Calculate and enter the Center to Center spacing of the flat bars in this field")>
    <DisplayName("Effective Length")>
    Public Shadows Property br As New Length(Me, Html.Subscript("b", "r"), String.Format("Eff Length: {0}+ Stack Thk", FlatDepth), Nothing, PublicConst.Sign.Signed, "br") With {
        .BaseOverrideGet = Function(x As ClsMembAISC) CType(x, Stiffener).FlatDepth.Inches + x.StackThk}

#End Region 'Flat Bars


#Region "Common Stiffener Config"

    ''' <summary>
    ''' Pipe Temperature for Stiffener
    ''' </summary>
    <Category(PublicConst.Category.Material)>
    <DisplayName("Material Property Temperature")>
    <Description("Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.")>
    Public Property Temperature() As New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", PublicConst.Sign.Signed, "Temperature") With {
        .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType <> "None",
        .Header = "Temperature"}


    ''' <summary>
    ''' Corrosion allowance of the stiffener. The BaseOverride sets up the child so that it represents the CA as it is known to the parent.
    ''' </summary>
    <Category(PublicConst.Category.Stiffener)>
    <DisplayName("Corrosion Allowance")>
    Public Property CA() As New Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", PublicConst.Sign.Signed, "CA") With {
        .BaseOverride = "CAValue",
        .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In("LugAttachment") AndAlso x.StiffType.In("Flat Bar(s)", "Structural Shape"),
        .Header = "Corrosion Allowance"}

    ''' <summary>
    ''' List of steel elevations that are required for the stiffening ring.  This item represents the elevations along the cylinder length were the stiffening ring resides. 
    ''' </summary>
    Public Property Elevations() As New StiffeningRingElevations


    ''' <summary>
    ''' User button to perform a calculation
    ''' </summary>
    <Category(PublicConst.Category.Userbutton)>
    <Description("Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.")>
    Public ElevationsButtonUI As New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", "ElevationsButtonUI") With {
        .Description = "Elevations for Stiffening Ring",
        .SetVisibility = Function(x As Stiffener) Not x.StiffType.In("None") AndAlso x.StiffenerApplication.In("Stiffening Ring"),
        .ClickMethod = AddressOf ElevationsButtonsClick}


    ''' <summary>
    ''' Option to select if the Stiffener Ring is on the Inside of the Cylinder or Outisde of the cylinder.
    ''' </summary>
    <Category(PublicConst.Category.Stiffener)>
    <DisplayName("Is Stiffener Inside Cylinder?")>
    <Description("Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside.  Typically stiffeners are on the outside, but in some rare instances they may be inside")>
    Public Property IsInside As New Units.Boolean(Me, "Inside", "Is Stiffener Inside Cylinder", "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", "IsInside") With {
        .SetVisibility = Function(x As Stiffener) Not x.StiffType.In("None") AndAlso x.StiffenerApplication.In("Stiffening Ring", "Vertical Stiffener")}


    ''' <summary>
    ''' Shell width to be used in calculation of section properties.
    ''' </summary>
    Public ShellWidthUI As New UIEntry(Me, "ShellWidth", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "ShellWidth", "The shell width to be used in the section properties calculation.", "ShellWidthUI") With {
        .Description = "Shell Width Considered",
        .SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride}

    ''' <summary>
    ''' User button to show the description of the stiffener
    ''' </summary>
    <Category(PublicConst.Category.Userbutton)>
    <Description("Description of the stiffener that has been defined.")>
    Public DescriptionUI As New UIButton(Me, "Description", "Stiffener Description", "Description of the stiffener that has been defined.", "DescriptionUI") With {
        .Description = "Stiffener Description",
        .SetVisibility = Function(x As Stiffener) True,
        .ClickMethod = AddressOf StiffenerDescriptionClick}
#End Region 'Common Stiffener Config

#End Region 'Stiffener Parameters

#End Region 'Shape Variables

#End Region 'User Entry List

End Class
