''' <summary>
''' Models one refractory or insulation lining on a stack, with its elevation span, radial
''' thickness, density, inside or outside location and support type, and presents these as UI grid
''' entries. Thickness is divided by 12 wherever it is added to an elevation. Every property setter
''' calls Validate, which uses the DisableValidation flag so that its own writes cannot start it
''' again. Checking Floor takes over the derived values: the top elevation becomes bottom plus
''' thickness, the location becomes Internal and the support becomes Bottom. FileIO moves the
''' backing fields and then validates once, and FloorWt and Elev_COG_Floor give a floor layer's
''' weight and centre of gravity.
''' </summary>
<Serializable>
Public Class ClsRefractory
    Inherits StackAttachRangeDouble
    Implements IUserInput, ValretroFileIO.IFileIO


    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            ' The lining is treated as a uniform load along the stack, whatever the Support
            ' setting.
            Return "Uniform"
        End Get
    End Property

    '----------------------
    'Input Requirements (UI)
    '-----------------------
    'Desription
    Public Overrides Property DescriptionUI As UIString
    'Top Elevation
    Public Overrides Property TopElev As Double
        Get
            Return _ElevTop
        End Get
        Set(value As Double)
            ' For a floor the incoming value is ignored and the top is derived, so with ElevBot 10
            ' and Thickness 6 the top becomes 10 + 6/12 = 10.5.
            _ElevTop = If(IsFloor, ElevBot + Thickness / 12, value)
            Validate()
        End Set
    End Property
    Public Overrides Property TopElevUI As UIEntry
    'Bottom Elevation
    Public Overrides Property ElevBot As Double
        Get
            Return _ElevBot
        End Get
        Set(value As Double)
            ' Writing the backing field directly avoids going through TopElev, and Validate then
            ' re-derives the floor top from this new bottom.
            _ElevBot = value
            Validate()
        End Set
    End Property
    Public Overrides Property BotElevUI As UIEntry
    'Floor
    Public Property IsFloor As Units.Boolean
    'Thickness
    Public Property Thickness As Double
        Get
            Return _Thickness
        End Get
        Set(value As Double)
            _Thickness = value
            Validate()
        End Set
    End Property
    Private _Thickness As Double
    Public Property ThicknessUi As UIEntry
    'Density
    Public Property Density As Double
        Get
            Return _Density
        End Get
        Set(value As Double)
            _Density = value
            Validate()
        End Set
    End Property
    Private _Density As Double
    Public Property DensityUi As UIEntry
    'Location
    Public ReadOnly Property LocationDropdown As List(Of Object)
        Get
            Return New List(Of Object) From {
                "Internal",
                "External"
            }
        End Get
    End Property
    Public Property Location As String
        Get
            ' This overwrites the stored choice, so an earlier 'External' is lost once Floor is
            ' checked and stays 'Internal' after it is unchecked.
            If IsFloor Then _Location = "Internal"
            Return _Location
        End Get
        Set(value As String)
            _Location = value
            Validate()
        End Set
    End Property
    Private _Location As String
    Public Property LocationUi As UIDropDown
    'Bottom or linear support
    Public ReadOnly Property SupportDropdown As List(Of String)
        Get
            Return New String() {"Linear", "Bottom"}.ToList
        End Get
    End Property
    ''' <summary> If the refractory is a floor, then it's always 'Bottom' loaded because all support is at the bottom </summary>
    Public Property Support As String
        Get
            ' Unlike Location, the stored _Support is left alone, so unchecking Floor brings back
            ' the user's earlier Linear or Bottom choice.
            Return If(IsFloor, "Bottom", _Support)
        End Get
        Set(value As String)
            ' This setter does not call Validate, unlike the other input setters.
            _Support = value
        End Set
    End Property
    Private _Support As String
    Public Property SupportUi As UIDropDown

    Public Overrides Property LoadType As String
        Get
            ' The value is chosen from the global stress code: "INDIAN" gives "Lining" and every
            ' other code gives "Dead".
            Select Case GlobalValretroStack.StackSys.Codes.Code_Stress
                Case "INDIAN"
                    Return "Lining"
                Case Else
                    Return "Dead"
            End Select
        End Get
        Set
        End Set
    End Property

    'Input Requirements (UI)
    '-----------------------
    'Validation
    Public Overrides Sub Validate()
        ' The guard stops recursion when Validate triggers property writes or notifications that
        ' lead back to a setter.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ValidationDescription("Description", Description, Header)
        ' The backing field is set instead of TopElev so the setter is not re-entered, which keeps
        ' the floor top consistent after thickness or bottom edits.
        If IsFloor Then _ElevTop = _ElevBot + Thickness / 12
        ValidationElevationRange("ElevTop", TopElev, "ElevBot", ElevBot, Header)
        ' Going by the messages, thickness must be greater than 0, while values above 12 only draw
        ' a "value appears to be high" note.
        ValueMeets("Thickness", Thickness, ">", 0, PublicUnits.Unit.Length.In_mm, Header, "", True, False, 0.01)
        ValueMeets("Thickness", Thickness, "<=", 12, PublicUnits.Unit.Length.In_mm, Header, Header & " value appears to be high.", False, True, 0.01)
        ' Density follows the same pattern: it must be positive, and anything above 200 is flagged
        ' as high.
        ValueMeets("Density", Density, ">", 0, PublicUnits.Unit.Density.Pcf_kcm_1place, Header, "", True, False, 0.01)
        ValueMeets("Density", Density, "<=", 200, PublicUnits.Unit.Density.Pcf_kcm_1place, Header, Header & " Value appears to be high.", False, True, 0.01)

        ValidateParent()
        If Riser?.Floor.IsFloor Then
            ' The check is >= floor elevation, though the message asks for an exact match, so a
            ' lining placed above the floor passes.
            ValueMeets("ElevBot", ElevBot, ">=", Riser.Floor.Elevation, PublicUnits.Unit.Elevation.Flex3, Header, "Refractory bottom elevation should match the floor elevation.", True, True, 0.01)
            ' This only adds a warning to the Floor cell; it does not clear the Floor flag on a
            ' non-flat floor.
            If Riser?.Floor.IsFlat = False Then IsFloor.AddWarning("Refractory on the floor is normally associated with flat or inclined floor, but a head has been specified.")
        End If

        'Update dropdown options
        RaisePropertyChanged("Support")
        ' These getters can change without their setters running (Floor forces Location, and
        ' Validate rewrites _ElevTop), so bound cells must be told to refresh.
        RaisePropertyChanged("Location")
        RaisePropertyChanged("ElevTop")

        IEntryHelper.RaisePropertyChangedAll(Me)

        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            ' UIEntries supplies the fields documented in the help page, and Output is a new empty
            ' collection for the builder to fill.
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Refractory and Insulation", "Refractory and Insulation", "", "Refractory and/or Insulation could be installed on the inside or outside of stack.  Neither provides any structural stiffness to the stack, but they do add weight that needs to be considered, and in the case of external refractory/insultion then wind area is also added.  This window allows you to specify the insulation and refractory that is to be considered.", Output, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order here is the order in which entries are handed to the UI and to the help
            ' builder.
            Return {
                DescriptionUI,
                TopElevUI,
                BotElevUI,
                ThicknessUi,
                DensityUi,
                LocationUi,
                SupportUi,
                IsFloor,
                LoadTypeUI
            }
        End Get
    End Property

    '-----------------------
    'UI Setup
    '-----------------------
    ''' <summary> Setup the UI Elements </summary>
    Sub New()
        ' The UI entries are created before Defaults() runs, because the setters called from
        ' Defaults run Validate, which raises change notifications on them.
        DescriptionUI = New UIString(Me, NameOf(Description), "Description", "Enter a description of the Insulation or Refractory.  Try to keep the description fairly short because a long description makes grid wider on this window and on the output report.", "DescriptionUi")

        TopElevUI = New UIEntry(Me, "ElevTop", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Top{Environment.NewLine}Elevation", "Enter the Top Elevation for the Refractory, which should never be higher than the top of the stack.  If the 'Floor' cell is checked, then this field is not used.", NameOf(TopElevUI)) With {.SetEnable = Function(x As ClsRefractory) Not x.IsFloor}
        BotElevUI = New UIEntry(Me, NameOf(ElevBot), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, $"Bottom{Environment.NewLine}Elevation", "Enter the Bottom Elevation for the Refractory, which should never be lower than the bottom of the stack.  If the 'Floor' cell is checked, the elevation entered here would be the bottom of the refractory.  If it's an inclined floor then recommend entering the mid-elevation of the top of floor.", NameOf(BotElevUI))
        ' When Floor is checked, the override sets _ElevTop right away through the backing field,
        ' without waiting for the next Validate.
        IsFloor = New Units.Boolean(Me, "Floor", "", "Check this box if the refractory being entered is for refractory being installed on a floor.  If a floor is specified then the Top Elevation is not entered, and the bottom of the refractory floor is entered in the Bottom Elevation.  If it is a sloped floor then enter the lowest point for the top of the inclined floor.  The thickness for the refractory is the thickness of the refractory floor.  If there is more than one refractory layer, then enter each layer as it's own entry.  For each layer, the bottom elevation for that layer should be entered.", NameOf(IsFloor)) With {.BaseOverrideSet = Sub(x As ClsRefractory, value As Boolean) If value Then x._ElevTop = x._ElevBot + x.Thickness / 12}
        ThicknessUi = New UIEntry(Me, NameOf(Thickness), PublicConst.UITypes.Double, PublicUnits.Unit.Length.In_mm, NameOf(Thickness), "The radial thickness of the refractory or insulation.", NameOf(ThicknessUi))
        DensityUi = New UIEntry(Me, NameOf(Density), PublicConst.UITypes.Double, PublicUnits.Unit.Density.Pcf_kcm_1place, NameOf(Density), "Enter the density of the insulation or refractory.  If the insulation is indicated to be 'Exterior' then the software will automatically add 80% to the insulation weight to account for jacketing and moisture in the insulation.", NameOf(DensityUi))
        LocationUi = New UIDropDown(Me, NameOf(Location), "Location", "Enter the location for the insulation.  Internal indicates that the insulation/refractory is installed on the inner diameter of the stack.  External indicates that the insulation (Refractory not normally installed on exterior) is installed on the outside of the stack, such as would be used for containing heat in the stack or personnel protection.  When external is selected, the weight is calculated using the thickness and density specified, and then this weight is increased by 80% to account for the ra and moisture in the insulation.", NameOf(LocationUi)) With {.BindItemSource = NameOf(LocationDropdown), .SetEnable = Function(x As ClsRefractory) Not x.IsFloor}
        SupportUi = New UIDropDown(Me, NameOf(Support), "Support Location", $"Specify the location where the support is provided to the refractory.  This is the location where the vertical support is provided to the refractory.{Environment.NewLine}  'Linear' - Uniform linear support, such as insulation/refractory being supported with anchors attached to the wall of the stack.{Environment.NewLine}  'Bottom' - All support is provided at the bottom of the refractory/insulation.  In the case of the floor, it is always supported at the bottom.", NameOf(SupportUi)) With {.SetEnable = Function(x As ClsRefractory) Not x.IsFloor, .BindItemSource = NameOf(SupportDropdown)}

        ' Defaults assigns through the setters, so each assignment also runs Validate.
        Defaults()

    End Sub

    Private Sub Defaults()
        Thickness = 2
        Support = "Linear"
        ' The default top is the riser height, so a new lining spans from elevation 0 to the top
        ' of the riser.
        TopElev = RiserHt
        ElevBot = 0
        Density = 8
        Location = "Internal"
        IsFloor.Value = False
        ' The flag is cleared explicitly so later edits always validate, whatever state the
        ' defaults left it in.
        DisableValidation = False
        Header = "Refractory"
    End Sub

    Public Function Elev_COG_Floor() As Double
        If IsFloor Then
            ' Thickness/24 is half the thickness in elevation units, so with ElevBot 10 and
            ' Thickness 6 the centre is 10 + 0.25 = 10.25; a lining that is not a floor returns 0.
            Return ElevBot + Thickness / 24
        Else
            Return 0
        End If
    End Function

    Public Overrides Sub FileIO(prefix As String)
        ' Backing fields are used so the setters and their Validate calls are skipped while values
        ' are moved; the third argument pairs each key with its fallback value.
        ValretroFileIO.LineIO(prefix & "DESCRIPTION", _Description, "Lining")
        ValretroFileIO.LineIO(prefix & "TOP_ELEV", _ElevTop, 0)
        ValretroFileIO.LineIO(prefix & "BOT_ELEV", _ElevBot, 0)
        ValretroFileIO.LineIO(prefix & "THICKNESS", _Thickness, 0)
        ValretroFileIO.LineIO(prefix & "DENSITY", _Density, 0)
        ValretroFileIO.LineIO(prefix & "LOCATION", _Location, "Internal")
        ValretroFileIO.LineIO(prefix & "SUPPORT", _Support, "Linear")
        ' Floor is stored under the key suffix "Floor" with a fallback of False.
        IsFloor.All.LineIO(prefix & "Floor", False)
        ' One validation pass runs after all fields are in place, which also re-derives the floor
        ' top from the bottom and thickness that were loaded.
        Validate()
    End Sub


    Public Function FloorWt() As Double
        If IsFloor Then
            ' The inside diameter at the floor elevation is the stack's outside diameter minus two
            ' wall thicknesses, all in feet.
            Dim R_ID As Double = FindOD(ElevBot).Feet - 2 * FindThk(ElevBot, False).Feet
            ' When the riser has a floor, its long inside dimension replaces the second diameter;
            ' otherwise both diameters are the same and the plan area is circular.
            Dim R_ID2 As Double = If(Riser?.Floor.IsFloor, Riser.Floor.StackIDLong.Feet, R_ID)
            ' This is an ellipse area times thickness times density, so a 10 ft inside diameter
            ' with Thickness 6 and Density 100 gives pi/4 × 10 × 10 × 100 × 0.5 ≈ 3927.
            Return Math.PI / 4 * R_ID * R_ID2 * Density * (Thickness / 12)
        Else
            Return 0
        End If


    End Function
End Class
