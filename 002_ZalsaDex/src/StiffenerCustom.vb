Imports devDept.Eyeshot.Entities
''' <Summary>
''' This stiffener is a customized stiffener that can be used to create an arbitrarily shaped stiffener. The geometry is represented by rectangles, and so all elements
''' need to be described by height and width. The xc and yc distance values are the distance from the origin to the center of the element. At lease one of the
''' stiffener values most be 0, otherwise a value error will be given, since a structure must be connected to a y axis. If the user enters Xc then the application will
''' automatically calculate Xll, and the same for entering the Yc values. This choice is entirely up to the user.
''' </Summary>
<Serializable>
Public Class StiffenerCustom
    Inherits WPFNotificationsBase
    Implements IUserInput

    Sub New()
        DisableValidation = False
        ModelUpdateOnAllPropertyChanges = True
    End Sub
    ''' <Summary>
    ''' This stiffener is a customized stiffener that can be used to create an arbitrarily shaped stiffener. The geometry is represented by rectangles, and so all elements
    ''' need to be described by height and width. The xc and yc distance values are the distance from the origin to the center of the element. At lease one of the
    ''' stiffener values most be 0, otherwise a value error will be given, since a structure must be connected to a y axis. If the user enters Xc then the application will
    ''' automatically calculate Xll, and the same for entering the Yc values. This choice is entirely up to the user.
    ''' </Summary>
    Public Sub New(_Desc As String, _Dx As Double, _Dy As Double, _Xc As Double, _Yc As Double)
        Description = _Desc
        Dx = _Dx
        Dy = _Dy
        Xc = _Xc
        Yc = _Yc
        ' The setters above run Validate before this line, so they follow whatever
        ' DisableValidation held on entry.
        DisableValidation = False
        ModelUpdateOnAllPropertyChanges = True
    End Sub

    Public Property EnableEdit As Boolean = True
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Validate()
        End Set
    End Property
    Dim _Description As String
    Public Property DescriptionUI As UIString = New UIString(Me, "Description", "Description", "Enter a description of the element.", "DescriptionUI") With {
        .Description = "Description of Element",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}

    Public Property Dx As Double
        Get
            Return _Dx
        End Get
        Set(value As Double)
            ' Changing the width keeps Xc fixed, so Xll moves by half the change. With Xc = 10,
            ' going from Dx = 4 to Dx = 6 moves Xll from 8 to 7.
            _Dx = value
            Validate()
        End Set
    End Property
    Dim _Dx As Double
    Public Property DxUI As UIEntry = New UIEntry(Me, "Dx", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, String.Format("Width in{0}X Direction", Environment.NewLine), "Width of the rectangular element in the X direction", "DxUI") With {
        .Description = "Width of Element in X Direction",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}

    Public Property Dy As Double
        Get
            Return _Dy
        End Get
        Set(value As Double)
            _Dy = value
            Validate()
        End Set
    End Property
    Dim _Dy As Double
    Public Property DyUI As UIEntry = New UIEntry(Me, "Dy", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, String.Format("Width in{0}Y Direction", Environment.NewLine), "Width of the rectangular element in the y direction", "DyUI") With {
        .Description = "Width of Element in Y Direction",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}

    Public Property Xc As Double
        Get
            Return _Xc
        End Get
        Set(value As Double)
            _Xc = value
            Validate()
        End Set
    End Property
    Public Property XcUI As UIEntry = New UIEntry(Me, "Xc", PublicConst.UITypes.Double, PublicUnits.Unit.Length.In_mm, String.Format("X Dist{0}to Centroid", Environment.NewLine), "Distance from the origin to the centroid of the element in the X direction. The Distance to lower left corner is automatically updated when Xc is modified.", "XcUI") With {
        .Description = "Centroid X Distance",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}
    Dim _Xc As Double
    Public Property Yc As Double
        Get
            Return _yc
        End Get
        Set(value As Double)
            _yc = value
            Validate()
        End Set
    End Property
    Public Property YcUI As UIEntry = New UIEntry(Me, "Yc", PublicConst.UITypes.Double, PublicUnits.Unit.Length.In_mm, String.Format("Y Dist{0}to Centroid", Environment.NewLine), "Distance from the origin to the centroid of the element in the Y direction. The Distance to lower left corner is automatically updated when Yc is modified.", "YcUI") With {
        .Description = "Centroid Y Distance",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}
    Dim _yc As Double

    ''' <summary>
    ''' Xll has no field of its own: it is derived from the stored centre as Xc - Dx / 2. For
    ''' example, Xc = 10 and Dx = 4 give Xll = 8.
    ''' </summary>
    Public Property Xll As Double
        Get
            Return _Xc - _Dx / 2
        End Get
        Set(value As Double)
            ' Setting Xll stores the centre instead: Xll = 8 with Dx = 4 sets Xc = 10. Set Dx
            ' before Xll, because a later change to Dx keeps Xc and moves the corner.
            _Xc = value + _Dx / 2
            Validate()
        End Set
    End Property
    Public Property XllUI As UIEntry = New UIEntry(Me, "Xll", PublicConst.UITypes.Double, PublicUnits.Unit.Length.In_mm, String.Format("X Dist To The{0}Lower Left Corner", Environment.NewLine), "The distance from the origin to the lower left corner of the rectangle. The distance to the centroid, Xc, is automatically updated when Xll is modified.", "XllUI") With {
        .Description = "X Distance to the Lower Left Corner",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}

    ''' <summary>
    ''' Yll works like Xll along Y: Yc = 5 and Dy = 2 give Yll = 4, and setting Yll = 4 stores Yc =
    ''' 5.
    ''' </summary>
    Public Property Yll As Double
        Get
            Return _yc - _Dy / 2
        End Get
        Set(value As Double)
            _yc = value + _Dy / 2
            Validate()
        End Set
    End Property
    Public Property YllUI As UIEntry = New UIEntry(Me, "Yll", PublicConst.UITypes.Double, PublicUnits.Unit.Length.In_mm, String.Format("Y Dist To The{0}Lower Left Corner", Environment.NewLine), "The distance from the origin to the lower left corner of the rectangle. The distance to the centroid, Yc, is automatically updated when Yll is modified.", "YllUI") With {
        .Description = "Y Distance to the Lower Left Corner",
        .SetEnable = Function(x As StiffenerCustom) x.EnableEdit,
        .SetVisibility = Function(x As StiffenerCustom) True}

    ''' <summary>
    ''' This order is the order the entries are handed to the help builder, with each centre entry
    ''' next to its corner entry.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {DescriptionUI, DxUI, DyUI, XcUI, XllUI, YcUI, YllUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim output As New ClsOutput_Collection
            output.AddLineMulti("This window is used to model a unique custom shape that is being used as a stiffener. The stiffener is mounted to a plate, " &
                    "and the plate is assumed to exist on the Y-axis as shown in the graphic. Since the stiffener is assumed to be welded to the Y axis, then " &
                    "at least one of the Xll values must be 0. The user may enter the distance from the original to the centroid (Xc, Yc), or the distance from " &
                    "the origin to the lower left corner (Xll, Yll). If the user specifies Xc then Xll will be automatically calculated, and the reverse is true " &
                    "as well. The same is true if Yc is entered, the Yll is updated automatically. Here is an example of a custom shape and how the parameters are " &
                    "entered into the grid.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            output.AddBlank()
            output.AddImage("CustomStiffenerDiagram", 350, System.Windows.HorizontalAlignment.Center)
            output.AddBlank()
            output.AddLineMulti("The application will calculate the section properties based upon teh rectangles entered, even if it is an illogical shape. " &
                   "The burden is completely upon the user to ensure that a valid geometric composite is specified because this tool is not sophisticated enough " &
                   "to verify the integrity of the shape, other than to make sure that all Xll values are > 0 and at least one is equal to 0.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            output.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Custom Stiffener", "Custom Stiffener", "", "", Extensions.[With](output), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Passing True suppresses every Validate call, including those from the property setters,
    ''' until False is passed again.
    ''' </summary>
    Public Sub GlobalDisableValidation(Value As Boolean)
        DisableValidation = Value
    End Sub
    Public Property NoElementOnYAxis As Boolean
        Get
            Return _NoElementOnYAxis
        End Get
        Set(value As Boolean)
            _NoElementOnYAxis = value
            Validate()
        End Set
    End Property
    Dim _NoElementOnYAxis As Boolean = False
    ''' <summary>
    ''' DisableValidation is set at the start so that setters and change notifications raised inside
    ''' this method cannot call it again recursively. Every exit path must set it back to False, or
    ''' all later validation stays switched off.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        ' When global validation is active, the errors are cleared and the flag is restored before
        ' returning, so no per-field checks run.
        If ZalsaDex.Validation.ValidationGlobal = True Then DisableValidation = False : Exit Sub
        ' Header must be set before the checks below, which report under it.
        Header = "Custom Stiffener"
        ValueMeets("Dx", Dx, ">", 0, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)
        ValueMeets("Dy", Dy, ">", 0, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)
        ' Only the lower left corner is checked here, so a rectangle may start on the Y axis but
        ' must not cross it.
        ValueMeets("Xll", Xll, ">=", 0, PublicUnits.Unit.Length.In_mm, Header, "The surface that the stiffener is welded to is represented by the Y axis, and so the Xll value can not be < 0.", True, False, 0.01)
        If IsBlank(Description) = True Then
            AddWarning("Description", "A description is recommended to make output more readable.", "")
        End If
        ' Xc and Xll, and Yc and Yll, are two views of the same stored value. All four are raised
        ' so the grid refreshes whichever one, or whichever width, was edited.
        RaisePropertyChanged("Xc")
        RaisePropertyChanged("Yc")
        RaisePropertyChanged("Xll")
        RaisePropertyChanged("Yll")
        IEntryHelper.RaisePropertyChangedAll(Me)
        ' Runs after this element's own checks, so the parent sees the updated errors.
        ValidateParent()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' The rectangle is placed from the centre values Xc and Yc, not from Xll and Yll.
    ''' </summary>
    Public Function Entity2D() As Entity
        Return Region.CreateRectangle(Xc, Yc, Dx, Dy, 0, True)
    End Function
End Class
