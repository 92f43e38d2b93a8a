Imports Ookii.Dialogs.Wpf

<Serializable()>
Partial Public Class Stiffener
    Inherits ShapeProperties
    Implements IUserInput

    Public Property TitlePrefix As String = Nothing

    Public Property ChgViewport As New ClsEntityChange_Collection

    ''' <summary>
    ''' There are diagrams on 20230706 of these 4 different types of stiffeners.
    ''' </summary>
    Public ReadOnly Property StiffTypeList As String() = {"None", "Flat Bar(s)", "Structural Shape", "Custom"}


    ''' <summary>
    ''' Defaults to "None", the first entry of StiffTypeList.
    ''' </summary>
    Public Property StiffType As String = StiffTypeList.FirstOrDefault

    ''' <summary>
    ''' The dropdown stays visible for lug attachments but is disabled, so the type cannot be
    ''' changed there.
    ''' </summary>
    Public Property StiffTypeUI As UIDropDown = New UIDropDown(Me, "StiffType", "StiffType", "Select the type of stiffener.", "StiffTypeUI") With {.Description = "Type of Stiffener to be used.", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}), .SetVisibility = Function(x As Stiffener) True, .BindItemSource = "StiffTypeList"}

    ''' <summary>
    ''' Country that will be utilized when displaying a list of shapes in US (AISC) units of PSI, or European units in MPa or N/mm2
    ''' </summary>
    Public Property CountryUI As UIDropDown = New UIDropDown(Me, "Country", "Country", "Select the country on which the structural shapes will be selected. The application has many of he major countries structural shape databases built in.", "CountryUI") With {.Description = "Country for Structural Shapes", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = "CountryList"}

    ''' <summary>
    ''' Disabled for lug attachments in the same way as the type dropdown, and shown only for
    ''' structural shapes.
    ''' </summary>
    Public Property ShapeUI As UIDropDown = New UIDropDown(Me, "Shape", "Shape", "Select the structural shape from the dropdown list.", "ShapeUI") With {.Description = "Structural Shape", .SetEnable = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}), .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape", .BindItemSource = "ShapeList"}

    ''' <summary>
    ''' A structural shape of FLAT hides the size list.
    ''' </summary>
    Public Property SizeUI As UIDropDown = New UIDropDown(Me, "Size", "Size", "Select the member size from the available options.", "SizeUI") With {.Description = "Structural Member Size", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Structural Shape" AndAlso x.Shape <> "FLAT", .BindItemSource = "SizeList"}

    Public Property ConfigUI As UIDropDown = New UIDropDown(Me, "Config", "Configuration", "Select the configuration of the stiffener with respect to the component to which it is attached.", "ConfigUI") With {.Description = "Configuration of Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) ConfigVisibility(x), .BindItemSource = "ConfigList"}


    ''' <summary>
    ''' Shown only for structural shapes outside lug attachments. The tooltip states that the listed
    ''' dimensions are the corroded ones.
    ''' </summary>
    Public Property DimensionsButtonUI As UIButton = New UIButton(Me, "DimensionsButton", "Dimensions", "Click to view the dimensions of rectangles that make up the shape selected. If a Corrosion Allowance is specified then the dimensions are going to be the corroded dimensions.", "DimensionsButtonUI") With {.Description = "View Corroded Dimensions of Shape", .SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType = "Structural Shape", .ClickMethod = AddressOf DimensionsButtonClick}

    ''' <summary>
    ''' Structural Shape for a stiffening ring that is not one of the 'standard' structural shapes. There is no structural data base, and the user needs to be able to specify the thicknesses for the weld attachment. In the past the selection by the user was limited to I-Beam, U-Beam or an Axisymmetric structural shape; however, it is possible to utilize any of the possible options.
    ''' </summary>
    Public Property CustomDescriptionUI As UIString = New UIString(Me, "CustomDescription", "Description", "Enter a description for the custom stiffener.", "CustomDescriptionUI") With {.Description = "Custom Stiffener Description", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom"}
    ''' <summary>
    ''' Structural Shape for a stiffening ring that is not one of the 'standard' structural shapes. There is no structural data base, and the user needs to be able to specify the thicknesses for the weld attachment. In the past the selection by the user was limited to I-Beam, U-Beam or an Axisymmetric structural shape; however, it is possible to utilize any of the possible options.
    ''' </summary>
    Public Property CustomButtonUI As UIButton = New UIButton(Me, "CustomButton", "Custom", "Click to specify the custom shape.", "CustomButtonUI") With {.Description = "Define Custom Shape", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .ClickMethod = AddressOf CustomButtonClick}

    ''' <summary>
    ''' Shows the Configuration dropdown for a stiffening ring unless the type is Custom, and for a
    ''' vertical stiffener unless the custom shape is a bar pivot type. Any other application hides
    ''' it. The result comes from this instance's fields, not from the argument. It returns True or
    ''' False and never Nothing.
    ''' </summary>
    Public Function ConfigVisibility(s As Stiffener) As Boolean?
        Select Case StiffenerApplication
            Case "Stiffening Ring"
                If StiffType = "Custom" Then
                    Return False
                Else
                    Return True
                End If

            Case "Vertical Stiffener"
                ' For vertical stiffeners only CustomShape is checked, whatever StiffType is.
                Return Not {"Bar Pivot", "Pad Eye Bar Pivot"}.Contains(CustomShape)

            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' DefaultValues runs before the arguments are stored, so any value it sets for
    ''' StiffenerApplication or TitlePrefix is replaced by the arguments.
    ''' </summary>
    Public Sub New(_StiffenerApplication As String, Optional _TitlePrefix As String = Nothing, Optional Elev As Double = 0)

        'This sets up default values.
        DefaultValues()
        StiffenerApplication = _StiffenerApplication
        TitlePrefix = _TitlePrefix
        ' This replaces the collection made by the property initializer, so each stiffener built
        ' here starts with a freshly constructed StiffenerCustomCol.
        Me.StiffenerCustomCol = New StiffenerCustomCol
        ' Validation is switched on only after the application, prefix and custom collection above
        ' have been set.
        DisableValidation = False

    End Sub

    Public Property StiffenerCustomCol As New StiffenerCustomCol

    ''' <summary>
    ''' FirstOrDefault leaves this as Nothing if CustomShapeList is empty.
    ''' </summary>
    Public Property CustomShape As String = CustomShapeList.FirstOrDefault

    ''' <summary>
    ''' This is for custom shapes (ie StiffenerType = 1). When creating a stiffener of a custom
    ''' shape, AISC may have equations for a similar shape (ie more generic versions) of the shape.
    ''' The user will need to define the shape that is the most cosest to be able to have calcsheets and ability
    ''' to perform the life assessments.
    ''' </summary>
    Public Property CustomShapeUI As UIDropDown = New UIDropDown(Me, "CustomShape", "CustomShape", "AISC has equations based upon the shape being utilized. Since this is a custom shape the designer will need to select the shape that is most similar to the custom shape which is being modelled.", "CustomShapeUI") With {.Description = "Custom Shape Equations to be used for Analysis", .SetVisibility = Function(x As Stiffener) x.StiffType = "Custom", .BindItemSource = "CustomShapeList"}

    ''' <summary>
    ''' FirstOrDefault leaves this as Nothing if MaterialList is empty.
    ''' </summary>
    Public Property Material As String = MaterialList.FirstOrDefault

    ''' <summary>
    ''' Hidden for lug attachments and when the type is None.
    ''' </summary>
    Public Property MaterialUI As UIDropDown = New UIDropDown(Me, "Material", "Material", "Select the material for the stiffener from the dropdown list, and if you need to add a custom material then please go to the ", "MaterialUI") With {.Description = "Stiffener Material", .SetEnable = Function(x As Stiffener) True, .SetVisibility = Function(x As Stiffener) (x.StiffenerApplication <> "LugAttachment") AndAlso (x.StiffType <> "None"), .BindItemSource = "MaterialList"}

    Public Property ConfigList As String()

    Public Overrides Property FlatThk As Units.Length = New Units.Length(Me, Html.Subscript("F", "t"), "Thickness of Flat Bar", "The thickness of the flat bar stiffener.  If specifying a stiffening ring, the thickness would be the dimension of the flat bar that is in the vertical direction.  If specifying a vertical stiffener the thickness is the dimension of the flat bar that is Tangent to the cylindrical shell.", PublicConst.Sign.Signed, "FlatThk") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}

    Public Overrides Property FlatDepth As Units.Length = New Units.Length(Me, Html.Subscript("F", "D"), "Depth of Flat Bar", "The depth of the flat bar stiffener.  If specifying a stiffening ring, the depth would be the dimension of the flat bar that is in the horizontal direction (Parallel to grade).  If specifying a vertical stiffener the depth is the dimension of the flat bar that is Perpendicular to the cylindrical shell.", PublicConst.Sign.Signed, "FlatDepth") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)"}


    ''' <summary>
    ''' This quantity is limited to 1 when user selects a stiffening ring
    ''' </summary>
    Public Overrides Property FlatQty As Units.Integer = New Units.Integer(Me, Html.Subscript("F", "Q"), "Quantity of Flat Bars", "Enter the quantity of flat bars.", PublicConst.Sign.Signed, "FlatQty") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQtyValid, .BaseOverrideGet = Function(x As Stiffener) FQGet(x)}

    ''' <summary>
    ''' True only for the lug attachment and stiffening ring applications, the same two that FQGet
    ''' fixes at one bar.
    ''' </summary>
    Public ReadOnly Property FlatQtyValid As Boolean
        Get
            Dim t As Boolean = {FAWP_Stiffener.StiffenerApplicationEnum.LugAttachment, FAWP_Stiffener.StiffenerApplicationEnum.StiffeningRing}.ToList.Contains(StiffenerApplication)
            Return t
        End Get
    End Property

    ''' <summary>
    ''' Spacing is centre to centre between bars, so it is shown only for flat bars with a quantity
    ''' above one.
    ''' </summary>
    Public Overrides Property FlatSpacing As Units.Length = New Units.Length(Me, Html.Subscript("F", "s"), "Flat Bar Spacing", "Only applicable to stiffening rings and also when a quantity of flat bars greater than one (1) has been specified.  When there are multiple identical flat bars, enter the center to center spacing of the flat bars in this field.", PublicConst.Sign.Signed, "FlatSpacing") With {.SetVisibility = Function(x As Stiffener) x.StiffType = "Flat Bar(s)" AndAlso x.FlatQty.All > 1.0}

    ''' <summary>
    ''' Supplies the flat bar quantity override. A lug attachment or stiffening ring always gets 1,
    ''' and any other application gets NaN.
    ''' </summary>
    Public Function FQGet(x As Stiffener) As Double
        Select Case StiffenerApplication
            Case FAWP_Stiffener.StiffenerApplicationEnum.LugAttachment
                Return 1
            Case FAWP_Stiffener.StiffenerApplicationEnum.StiffeningRing
                Return 1
            Case Else
                Return Double.NaN
        End Select
    End Function

    ''' <summary>
    ''' This is the strip in the shell that creates the effective length. When a finite element
    ''' analysis is performed for a saddle location of a horizonal tank then there is a strip that is used to
    ''' calculate the effective length calculcation for this region of the cylindrical shell.
    ''' </summary>
    Public ReadOnly Property br As Units.Length = New Units.Length(Me, Html.Subscript("b", "r"), $"Eff Length: {FlatDepth}+ Stack Thk", Nothing, PublicConst.Sign.Signed, "br") With {.BaseOverrideGet = Function(x As ClsMembAISC) DirectCast(x, Stiffener).FlatDepth.Inches + x.StackThk}

    ''' <summary>
    ''' Hidden for lug attachments and for type None. The tooltip limits its use to material
    ''' property lookup.
    ''' </summary>
    Public Property Temperature As Units.Temperature = New Units.Temperature(Me, "Temp", "Material Property Temperature", "Enter the Temperature that is to be used when retrieving the material properties from the database.  Please note that this is only used to determine mechanical properties of the material, it is not used for any type of differential thermal expansion evaluation (the software does not perform this type of analysis).  Conservatively the user can enter the same 'Hot' design temperature that is used for the stack itself.", PublicConst.Sign.Signed, "Temperature") With {.SetVisibility = Function(x As Stiffener) Not x.StiffenerApplication.In({"LugAttachment"}) AndAlso x.StiffType <> "None", .Header = "Temperature"}

    ''' <summary>
    ''' Shown only for flat bars and structural shapes outside lug attachments, so Custom stiffeners
    ''' never show a corrosion allowance. The stored value is routed through CAValue.
    ''' </summary>
    Public Property CA As Units.Length = New Units.Length(Me, "CA", "Corrosion Allowance", "Enter the corrosion allowance to be considered on the stiffener. This value is assumed to be removed from all 'exposed' surfaces of the stiffener. For example, a flat bar stiffener will have one edge welded to the stack, and that welded edge will not be corroded; however, all 3 other surfaces would have the corrosion allowance removed. The maximum corrosion must be less than the thinnest part divided by two. The image shown in the graphics window represents the corroded stiffener. The weight is calculated in the un-corroded condition but the stress analysis is performed assuming corroded stiffeners.", PublicConst.Sign.Signed, "CA") With {.BaseOverride = "CAValue", .SetVisibility = Function(x As Stiffener) (Not x.StiffenerApplication.In({"LugAttachment"})) AndAlso x.StiffType.In({"Flat Bar(s)", "Structural Shape"}), .Header = "Corrosion Allowance"}

    ''' <summary>
    ''' Instance of the class that is used to specify the stiffening elevations.
    ''' </summary>
    Public Property Elevations As New StiffeningRingElevations

    ''' <summary>
    ''' Shown only for stiffening rings whose type is not None.
    ''' </summary>
    Public Property ElevationsButtonUI As UIButton = New UIButton(Me, "ElevationsButtonText", "Elevations", "Click to enter the elevations where this stiffening ring will be utilized.  The elevation take into account reference elevations entered by the user, if applicable.", "ElevationsButtonUI") With {.Description = "Elevations for Stiffening Ring", .SetVisibility = Function(x As Stiffener) Not x.StiffType.In({"None"}) AndAlso x.StiffenerApplication.In({"Stiffening Ring"}), .ClickMethod = AddressOf ElevationsButtonsClick}

    ''' <summary>
    ''' Controls the plotting of eyeshot objects and the analysis.
    ''' </summary>
    Public Property IsInside As Units.Boolean = New Units.Boolean(Me, "Inside", "Is Stiffener Inside Cylinder", "Check if the stiffener is inside of the cylindrical shell, and uncheck if it is outside. Typically stiffeners are on the outside, but in some rare instances they may be inside.", "IsInside") With {.SetVisibility = Function(x As Stiffener) (Not x.StiffType.In({"None"})) AndAlso x.StiffenerApplication.In({"Stiffening Ring", "Vertical Stiffener"})}

    ''' <summary>
    ''' Shown only for stiffening rings. The shell width entry below depends on it.
    ''' </summary>
    Public Property ShellWidthOverride As Units.Boolean = New Units.Boolean(Me, "WidthOverride", "Shell Width Override", ShellWidthOverrideTT, "ShellWidthOverride") With {.SetVisibility = Function(x As Stiffener) x.StiffenerApplication = "Stiffening Ring"}

    ''' <summary>
    ''' Shown only when IsRing and ShellWidthOverride are both true.
    ''' </summary>
    Public Property ShellWidthUI As UIEntry = New UIEntry(Me, "ShellWidth", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "ShellWidth", "The shell width to be used in the section properties calculation.", "ShellWidthUI") With {.Description = "Shell Width Considered", .SetVisibility = Function(x As Stiffener) x.IsRing And x.ShellWidthOverride}

    Public Property DescriptionUI As UIButton = New UIButton(Me, "Description", "Stiffener Description", "Description of the stiffener that has been defined.", "DescriptionUI") With {.Description = "Stiffener Description", .SetVisibility = Function(x As Stiffener) True, .ClickMethod = AddressOf StiffenerDescriptionClick}

    Public Property UseSummaryUI As Boolean = True
    Public Property Title As String = "Stiffener Entry"

End Class
