Imports System.Windows.Documents
Imports System.Xml.Serialization
Imports MathNet.Numerics
Imports ZalsaDex.Module_StrucShapes
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Units

<Serializable> _
Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    Public Property TitlePrefix As String = Nothing ' MUST have this here...  Cannot remove as the serialization has it... 

    Public Sub New()
        ' Validation is switched back on only after DefaultValues has set every field.
        UseSummaryUI = True
        Title = "Stiffener Entry"
        DefaultValues()
        DisableValidation = False
    End Sub

    Public ReadOnly Property StiffTypeList As String() = New String() {"None", "Flat Bar(s)", "Structural Shape", "Custom"}
    ''' <summary>
    ''' This initializer reads StiffTypeList, so StiffTypeList must stay declared above it. Field
    ''' initializers run in declaration order, and if the list came later it would still be Nothing
    ''' here and FirstOrDefault would throw. The default type is "None".
    ''' </summary>
    Private _StiffType As String = StiffTypeList.FirstOrDefault
    ''' <summary>
    ''' The type can't be changed when StiffenerApplication is "LugAttachment", but the dropdown is
    ''' always shown.
    ''' </summary>
    Public ReadOnly Property StiffTypeUI As UIDropDown = New UIDropDown(Me, "StiffType", "StiffType", "Select the type of stiffener.", "StiffTypeUI") With {.Description = "Type of Stiffener to be used.", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}), .SetVisibility = Function(x As Stiffener) True, .BindItemSource = "StiffTypeList"}

    ''' <summary>
    ''' All visibility rules compare StiffType against literal strings that must match the
    ''' StiffTypeList entries exactly. If an entry is renamed without updating these lambdas, the
    ''' dependent fields quietly stay hidden.
    ''' </summary>
    Public ReadOnly Property CountryUI As UIDropDown = New UIDropDown(Me, "Country", "Country", "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", "CountryUI") With {.Description = "Country for Structural Shapes", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = "CountryList"}
    Public ReadOnly Property ShapeUI As UIDropDown = New UIDropDown(Me, "Shape", "Shape", "Select the structural shape from the dropdown list.", "ShapeUI") With {.Description = "Structural Shape", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}), .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = "ShapeList"}
    ''' <summary>
    ''' Size is hidden when the chosen shape is "FLAT", even though the other structural shape
    ''' fields stay visible.
    ''' </summary>
    Public ReadOnly Property SizeUI As UIDropDown = New UIDropDown(Me, "Size", "Size", "Select the member size from the available options.", "SizeUI") With {.Description = "Structural Member Size", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT", .BindItemSource = "SizeList"}
    Public ReadOnly Property ConfigUI As UIDropDown = New UIDropDown(Me, "Config", "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", "ConfigUI") With {.Description = "Configuration of Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = AddressOf IsConfigVisible, .BindItemSource = "ConfigList"}
    Public ReadOnly Property DimensionsButtonUI As UIButton = New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", "DimensionsButtonUI") With {.Description = "View Corroded Dimensions of Shape", .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType = "Structural Shape", .ClickMethod = AddressOf DimensionsButtonClick}
    Public ReadOnly Property CustomDescriptionUI As UIString = New UIString(Me, "CustomDescription", "Description", "Enter a description for the custom stiffener.", "CustomDescriptionUI") With {.Description = "Custom Stiffener Description", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"}
    Public ReadOnly Property CustomButtonUI As UIButton = New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", "CustomButtonUI") With {.Description = "Define Custom Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .ClickMethod = AddressOf CustomButtonClick}

    Public StiffenerCustomCol As New StiffenerCustomCol


    ''' <summary>
    ''' Custom shape equations default to the first entry of CustomShapeList, and are shown only for
    ''' the "Custom" type.
    ''' </summary>
    Private _CustomShape As String = CustomShapeList.FirstOrDefault
    Public ReadOnly Property CustomShapeUI As UIDropDown = New UIDropDown(Me, "CustomShape", "CustomShape", "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", "CustomShapeUI") With {.Description = "Custom Shape Equations to be used for Analysis", .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .BindItemSource = "CustomShapeList"}
    Private _Material As String = MaterialList.FirstOrDefault
    ''' <summary>
    ''' Material is hidden both for lug attachments and when no stiffener type is selected.
    ''' </summary>
    Public ReadOnly Property MaterialUI As UIDropDown = New UIDropDown(Me, "Material", "Material", "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", "MaterialUI") With {.Description = "Stiffener Material", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffenerApplication <> "LugAttachment" AndAlso x.StiffType <> "None", .BindItemSource = "MaterialList"}


    <HeaderAttribute("Flat Bar Stiffener Parameters")>
    Public WithEvents FlatThk As Length = New Length(Me, Html.Subscript("F", "t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", PublicConst.Sign.Signed, "FlatThk") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}
    Public WithEvents FlatDepth As Length = New Length(Me, Html.Subscript("F", "D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", PublicConst.Sign.Signed, "FlatDepth") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}
    ''' <summary>
    ''' The quantity is shown only for flat bars when FlatQtyValid is true. Its value comes through
    ''' FlatQtyOverrideGet rather than the stored base value.
    ''' </summary>
    Public WithEvents FlatQty As New Units.Integer(Me, Html.Subscript("F", "Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", PublicConst.Sign.Signed, "FlatQty") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid, .BaseOverrideGet = AddressOf FlatQtyOverrideGet}
    ''' <summary>
    ''' Spacing is asked for only when more than one flat bar is specified. A single bar has no
    ''' center to center distance.
    ''' </summary>
    Public WithEvents FlatSpacing As Length = New Length(Me, Html.Subscript("F", "s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", PublicConst.Sign.Signed, "FlatSpacing") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1}
    ''' <summary>
    ''' The value is always FlatDepth in inches plus StackThk. For example, a 4 in bar depth and a
    ''' StackThk of 0.375 give 4.375. The lambda casts its ClsMembAISC argument to Stiffener, so it
    ''' only works when the owner is a Stiffener. The label text reads FlatDepth once, when the
    ''' object is built, so it does not follow later edits.
    ''' </summary>
    Public WithEvents _br As New Length(Me, Html.Subscript("b", "r"), $"Eff Length: {FlatDepth}+ Stack Thk", Nothing, PublicConst.Sign.Signed, "br") With {.BaseOverrideGet = Function(x As ClsMembAISC) CType(CObj(x), Stiffener).FlatDepth.Inches + x.StackThk}

    ''' <summary>
    ''' Temperature is hidden both for lug attachments and when no stiffener type is selected.
    ''' </summary>
    Public WithEvents Temperature As New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", PublicConst.Sign.Signed, "Temperature") With {.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType <> "None", .Header = "Temperature"}
    ''' <summary>
    ''' The value is read through the CAValue override. It is shown only for flat bars and
    ''' structural shapes, never for custom shapes or lug attachments.
    ''' </summary>
    Public WithEvents CA As Length = New Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", PublicConst.Sign.Signed, "CA") With {.BaseOverride = "CAValue", .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType.In({"Flat Bar(s)", "Structural Shape"}), .Header = "Corrosion Allowance"}

    Public Elevations As New StiffeningRingElevations
    ''' <summary>
    ''' Elevations apply only when StiffenerApplication is "Stiffening Ring" and a stiffener type
    ''' other than "None" is chosen.
    ''' </summary>
    Public ReadOnly Property ElevationsButtonUI As UIButton = New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", "ElevationsButtonUI") With {.Description = "Elevations for Stiffening Ring", .SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring"}), .ClickMethod = AddressOf ElevationsButtonsClick}
    ''' <summary>
    ''' Inside or outside placement is offered for stiffening rings and vertical stiffeners only.
    ''' </summary>
    Public WithEvents IsInside As New Units.Boolean(Me, "Inside", "Is Stiffener Inside Cylinder",
                                        "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", "IsInside") With {.SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring", "Vertical Stiffener"})}

    Public WithEvents ShellWidthOverride As New Units.Boolean(Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, "ShellWidthOverride") With {.SetVisibility = AddressOf IsShellWidthOverrideVisible}
    ''' <summary>
    ''' The shell width entry appears only for a ring with the override checked. Otherwise the shell
    ''' width is not user-entered here.
    ''' </summary>
    Public ReadOnly Property ShellWidthUI As UIEntry = New UIEntry(Me, NameOf(ShellWidth), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, NameOf(ShellWidth), "The shell width to be used in the section properties calculation.", "ShellWidthUI") With {.Description = "Shell Width Considered", .SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride}

    Public ReadOnly Property DescriptionUI As UIButton = New UIButton(Me, "Description", "Stiffener Description", "Description of the stiffener that has been defined.", "DescriptionUI") With {.Description = "Stiffener Description", .SetVisibility = Function(x As Stiffener) True, .ClickMethod = AddressOf StiffenerDescriptionClick}


End Class
