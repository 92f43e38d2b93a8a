' Holds the inputs for populating component-and-cladding entries: width, span, the derived
' effective width and area, and the roof, wall and valid-zone flags. Each property is a unit-aware
' entry object built in the constructor, with lambdas that compute, redirect or restrict its
' value. EffectiveWidth and Area are read-only results recalculated from Width, Span and
' Area_Override. IncludeRoof keeps its value in a persisted setting shared across instances, and
' OnlyValid depends on Flags.Wind.CCGraphics. UIEntries supplies the entries that Help builds
' from, and the module at the end exposes one shared CCLocations instance.
Imports System.Windows
Imports MathNet.Numerics.Statistics
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.PublicConst

''' <summary>
''' Represents the possible C and C Wind Locations
''' </summary>
<Serializable> _
Public Class ClsCCEntryBase
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region " Variables "

    Public Property Description As String
    ''' <summary>
    ''' Binds to Description through NameOf, so the text entered here is written to and read from
    ''' that property; renaming Description keeps the link only because NameOf is used.
    ''' </summary>
    Public Overridable Property DescriptionUI As UIString = New UIString(Me, NameOf(Description), _
                            headerText:="Desc", toolTip:="Enter the Description to use for each entry.  If left empty then the default description will be 'Zone X', where 'X' is the zone number for that entry.", _
                            memberName:=NameOf(DescriptionUI)) With {.Description = "Override Default Description"}
    Public Property Width As Length

    Public Property EffectiveWidth As Length

    Public Property Span As Length

    Public Property Area_Override As Area

    Public Property Area As Area

    Public Property IncludeRoof As Units.Boolean
    Public Property IncludeWall As Units.Boolean

    Public Property OnlyValid As Units.Boolean
#End Region

#Region " Constructor "

    Public Sub New()
        
            Me.Width = New Length(Me, NameOf(Width), "Width of Component", "The width of the component. Click the Help button for some examples of typical situations.", Sign.Positive, "Width") With
        {.Header = NameOf(Width),
         .SetDefaultFeetMeters = True, .SetDefaultValue = Length.From.Feet(1)}

            ' The getter returns the larger of Width and one third of Span, in inches: Width 12 in
            ' and Span 72 in gives max(24, 12) = 24 in. SetEnable always returns False, so the
            ' field is display-only.
            Me.EffectiveWidth = New Length(Me, $"Effective{System.Environment.NewLine}Width", "Effective Width", "The effective width of the component.  The 1/3 rule states that the Width need not be less than 1/3 of the span length.  You enter your actual Width and then the software will automatically apply this rule whenever necessary.  As the area of the component and cladding increases, the pressure decreases; therefore, the 1/3 rule actually results in lower pressures (when it is applicable).", Sign.Positive, "EffectiveWidth") With
        {.SetEnable = Function(x As ClsCCEntryBase) False, .BaseOverrideGet = Function(x As ClsCCEntryBase) Statistics.Maximum(New Double() {x.Span.Inches.Value / 3, x.Width.Inches.Value}), .SetDefaultFeetMeters = True}

        Me.Span = New Length(Me, NameOf(Span), "Span of Component", "Enter the span of the component. Click the Help button for some examples of typical situations.", Sign.Positive, "Span") With
        {.Header = NameOf(Span),
         .SetDefaultFeetMeters = True, .SetDefaultValue = Length.From.Feet(1)}

        ' The default of -99 square inches is the "no override" marker; the Area getter compares
        ' against exactly this value.
        Me.Area_Override = New Area(Me, "Area Override", "Overrides the existing area calculation", Nothing, parameter:="Area_Override") With
        {.SetDefaultValue = Area.From.SquareInches(-99)}

        ' The override wins whenever it is not -99 square inches; otherwise effective width times
        ' span, e.g. 24 in × 72 in = 1728 sq in (12 sq ft). Like EffectiveWidth it is never
        ' editable.
        Me.Area = New Area(Me, NameOf(Area), "Span • Width", "The area of the component and cladding entry: Area = Effective Width x Span. The effective width is based upon the 1/3 rule and so if the area doesn't look as expected, please look at the help for further explanation of the 1/3 rule.", parameter:="Area") With
        {.BaseOverrideGet = Function(x As ClsCCEntryBase) If(x.Area_Override.SquareInches <> -99, x.Area_Override.SquareInches, x.EffectiveWidth.Inches * x.Span.Inches), .SetDefaultFeetMeters = True, .SetEnable = Function(x) False}

        ' No value is stored on the entry itself: the getter reads, and the setter writes,
        ' CCInformation.IncludeRoof, so every instance sees the same persisted choice.
        Me.IncludeRoof = New Units.Boolean(Me, "Roof", "Include Roof Zones", "Check to include the roof zones in the populated C&C.", "IncludeRoof") With
        {.BaseOverrideGet = _
     Function(x As ClsCCEntryBase) CBool(CCInformation.IncludeRoof.Value), .BaseOverrideSet = _
     Sub(x As ClsCCEntryBase, Value As Boolean)
         CCInformation.IncludeRoof.Value = Value
     End Sub}

        Me.IncludeWall = New Units.Boolean(Me, "Wall", "Include Wall Zones", "Check this box to include the wall zones in the Populate C&C", "IncludeWall") With {.SetDefaultValue = Units.Boolean.From.All(True)}

        ' Editable only while Flags.Wind.CCGraphics is set; the getter returns the stored native
        ' value only while that flag is off and otherwise reads False.
        Me.OnlyValid = New Units.Boolean(Me, NameOf(OnlyValid), "Only Show Valid Zones", "Check this box to include only the zones that are valid for the current building dimensions specified. For example, based upon some building dimensions certain zones may be physically impossible to achieve, and when checked those will not be populated with values", "OnlyValid") With
        {.SetEnable = _
         Function(x As ClsCCEntryBase) Flags.Wind.CCGraphics, .BaseOverrideGet = _
         Function(x As ClsCCEntryBase) Not Flags.Wind.CCGraphics AndAlso OnlyValid.NativeValue, .BaseOverrideSet = _
         Sub(x As ClsCCEntryBase, Value As Boolean)
             If Flags.Wind.CCGraphics Then Value = False
         End Sub}
    End Sub

#End Region

#Region " Configuration "

    ''' <summary>
    ''' Groups persisted settings under the category name "CCInformation"; IncludeRoof starts as
    ''' "True" and is converted with CBool when read.
    ''' </summary>
    Private Structure CCInformation
        Private Shared ReadOnly Category As String = NameOf(CCInformation)

        Public Shared ReadOnly IncludeRoof As New Setting(Category, NameOf(IncludeRoof), "True")
    End Structure

#End Region

#Region " Help "

    Public Overridable ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Components And Cladding Populate", "Components And Cladding Populate",
            Description:="The Populate tool is used to populate the C&C Entry table with every zone having the width and span specified on this window.", TOCLevel:=TOCLevel, HeaderTextHorizontalAlignment:=HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region " User Input "

    Public Overridable ReadOnly Property UIEntries As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order of this array is the order the entries are returned to callers of
            ' IUserInput.UserInput, including Help.
            Return {DescriptionUI, Width, EffectiveWidth, Span, Area, IncludeRoof, IncludeWall, OnlyValid}
        End Get
    End Property

#End Region

#Region " GUI "

    ''' <summary>
    ''' Raising PropertyChanged on the two derived entries makes bound views re-run their getters
    ''' after Width, Span or Area_Override change; the null checks skip entries not yet built.
    ''' </summary>
    Public Overrides Sub Validate()
        EffectiveWidth?.RaisePropertyChanged()
        Area?.RaisePropertyChanged()
    End Sub

#End Region

End Class

Public Module CC
    ''' <summary>
    ''' A single shared instance created by the property initializer; code reaching the locations
    ''' through CC uses this same object.
    ''' </summary>
    Public Property CCLocations As New ClsCCLocations
End Module
