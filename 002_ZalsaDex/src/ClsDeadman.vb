Imports PLUSMaterials
Imports PLUSMaterials.PublicEnums

''' <summary>
''' A class that holds the deadman information at a given orientation and elevation
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class ClsDeadman : Inherits WPFNotificationsBaseRiser
    Implements IUserInput
    Implements ValretroFileIO.IFileIO

#Region "Variable Declarations"

    Private _elevation As Double = 2
    ''' <summary>
    ''' Gets/Sets the elevation of the deadman in its coordinate system
    ''' </summary>
    ''' <remarks>This value specifies the level of the deadman in its own coordinate system, it does not include the adjustment value for the support in general</remarks>
    Public Property Elevation() As Double
        Get
            Return _elevation
        End Get
        Set(value As Double)
            _elevation = value
            Validate()
        End Set
    End Property
    Public Property ElevationUI() As New UIEntry(Me, "Elevation", PublicConst.UITypes.Double, PublicUnits.Unit.Elevation.Flex3, "Elevation", "Elevation", "ElevationUI")
    ''' <summary>
    ''' Default radius is three quarters of the riser height, read when the deadman is created; a
    ''' 100 riser gives a radius of 75.
    ''' </summary>
    Private _radius As Double = RiserHt * 0.75
    ''' <summary>
    ''' Gets/Sets the Radius of the deadman 
    ''' </summary>
    Public Property Radius() As Double
        Get
            Return _radius
        End Get
        Set(value As Double)
            _radius = value
            Validate()
        End Set
    End Property
    Public Property RadiusUI() As New UIEntry(Me, "Radius", PublicConst.UITypes.Double, PublicUnits.Unit.Length.Ft_m_3places, "Radius", "Radius", "RadiusUI")
    Private _orientation As Double = 0
    ''' <summary>
    ''' Gets/Sets the orientation of where the deadman is located around the perimeter of the structure, in degrees
    ''' </summary>
    ''' <remarks>Orientation is clockwise starting at 0 degress which equates to the top of the tower in the plan view of the structure</remarks>
    Public Property Orientation() As Double
        Get
            Return _orientation
        End Get
        Set(value As Double)
            _orientation = value
            Validate()
        End Set
    End Property
    Public Property OrientationUI() As New UIEntry(Me, "Orientation", PublicConst.UITypes.Double, PublicUnits.Unit.Angular.Degrees.Places2, "Orientation", "Orientation", "OrientationUI")
    Private _Springs As New ClsSupportSpring With {
        .Parent = Me,
        .SupportType = "Deadman Spring(s)"
        }
    ''' <summary>
    ''' Gets/Sets the deadman support spring for this component
    ''' </summary>
    Public Property Springs As ClsSupportSpring
        Get
            ' When the parent set is marked symmetrical, the set's shared spring is returned and
            ' this deadman's own spring is ignored. The setter still writes only the deadman's own
            ' spring.
            Return If(CBool(Parent.Symmetrical.Value), Parent.Springs, _Springs)
        End Get
        Set(value As ClsSupportSpring)
            _Springs = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ButtonSpringsText As String
        Get
            Return Springs.ButtonText
        End Get
    End Property
    Public Property SpringsUI As New UIButton(Me, NameOf(ButtonSpringsText), "Springs", $"Click to specify the spring parameters which are used to simulate flexibility in the deadman supports.{vbCrLf}{vbCrLf}{GlobalValretroStack.ValretroStackUltimateNote}", "SpringsUI") With {
        .Description = "Springs",
        .ClickMethod = AddressOf SpringsClick,
        .ExcludedInputEcho = True,
        .SetEnable = Function(x As ClsDeadman) Flags.Stack.Springs
        }
    Protected Sub SpringsClick()
        ' The button text is refreshed only when the edit dialog reports a change.
        If WPFUserInput.Edit(Springs, "Spring Supports", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            RaisePropertyChanged(NameOf(ButtonSpringsText))
        End If
    End Sub

#End Region 'Variables

#Region "Methods"

    Public Sub New()
        Header = "Deadmen"
    End Sub

    ''' <summary>
    ''' Errors are cleared first so messages from earlier values do not remain.
    ''' </summary>
    Public Overrides Sub Validate()

        ClearErrorsAll()
        'Make sure the deadman is not higher than the riser ht
        If RiserHt > 0 Then ValueMeets(NameOf(Elevation), Elevation, "<=", RiserHt, PublicUnits.Unit.Elevation.Flex3, Header, "", True, False, 0.01)

        ' Validating the parent afterwards lets the set re-run its orientation order check
        ' whenever one deadman changes.
        RaisePropertyChanged(NameOf(ButtonSpringsText))
        ValidateParent

    End Sub

    ''' <summary>
    ''' The backing fields are read and written directly so the setters do not validate after each
    ''' field. Validation runs once after all three values are loaded.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        'Elevation
        ValretroFileIO.LineIO(prefix & "Elev", _elevation, 0)
        ValretroFileIO.LineIO(prefix & "Radius", _radius, 0)
        ValretroFileIO.LineIO(prefix & "Orien", _orientation, 0)
        Validate()

    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ElevationUI, RadiusUI, OrientationUI, SpringsUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Deadman", "Deadman", "", "Deadman", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region 'Methods

End Class
