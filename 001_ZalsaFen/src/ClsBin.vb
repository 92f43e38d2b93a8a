' Models a cylindrical bin, silo or tank as a wind-load structure, with a roof that may be
' conical, domed or flat, and support either on the ground or on legs. Input objects and drop-down
' setters feed Validate, which checks ranges, adds spacing notes, then refreshes the criteria, the
' property bindings, the 3D view and the components and cladding diagram. Ht, Ht_Cyl_Top and
' Struc_Elev_List turn the inputs into heights in feet for the wind calculations. FileIO reads and
' writes the inputs under a prefix built from Name, and Panels rebuilds the 3D mesh from the same
' inputs.
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicConst
Imports ZalsaDex.Units
Imports System.Xml.Serialization
<Serializable>
Public Class ClsBin
    Inherits ClsStructureBase
    Implements IUserInput, IStructure

    'ASSOCIATED DECLARATIONS
    <XmlIgnore>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The order of this array sets the order of the entries on screen and in the help page
            ' built by Help.
            Return New IEntry() {HelpButtonUI,
                                 D_Dia, H_Solid_Cyl_Ht, EnclosureTypeUI,
                                 Roof_TypeUI, Roof_Ht, SlopeRoof, RoughnessUI,
                                 OnLegs, C_Clearance, N_Legs, W_Legs, Legs_Round,
                                 Group, Spacing}
        End Get
    End Property

    ''' <summary>
    ''' Backing fields for the drop-down selections; the setters below only store values found in
    ''' the matching list.
    ''' </summary>
    Private _enclosureType As String
    Protected _Roof_Type As String
    Private _Roughness As String

#Region "Section 1: Inputs"
    'SECTION 1: INPUTS
    'INPUT 1.01
    Public Property D_Dia As New Length(Me, "D", "Outer Diameter", "Outer Diameter of the Equipment.", Sign.Positive, NameOf(D_Dia)) With {.SetDefaultFeetMeters = True}
    ''' <summary>
    ''' A circle looks the same from every direction, so the wind direction is ignored and both plan
    ''' widths equal the outer diameter.
    ''' </summary>
    Public Function Width(WindDirection As String) As Double
        Return D_Dia.Feet.Value
    End Function
    Private Function B_WidthNormToWind(WindDirection As String) As Double Implements IStructureBase.B_WidthNormToWind
        Return Width(WindDirection)
    End Function
    Private Function L_WidthParToWind(WindDirection As String) As Double Implements IStructureBase.L_WidthParToWind
        Return Width(WindDirection)
    End Function

    'INPUT 1.02
    Public Property H_Solid_Cyl_Ht As New Length(Me, "H", "Solid Cylinder Height", "Enter the solid height of the cylinder, not including legs (if applicable) or the height of the roof/head.", Sign.Positive, NameOf(H_Solid_Cyl_Ht)) With {.SetDefaultFeetMeters = True}

    Public ReadOnly Property EnclosureTypeList As IEnumerable(Of String) = {"Enclosed", "Partially Enclosed", "Partially Open", "Open", "Open Top"}
    Public Property EnclosureType As String 'Possible values: Enclosed, Partially Enclosed, Partially Open, Open, Open Top
        Get
            Return _enclosureType
        End Get
        Set(Value As String)
            ' An unknown value falls back to the first list entry, "Enclosed", and every accepted
            ' change runs Validate.
            If Not Value.In(EnclosureTypeList) Then
                Value = EnclosureTypeList(0)
            End If
            _enclosureType = Value
            Validate()
        End Set
    End Property
    Public Property EnclosureTypeUI As New UIDropDown(Me, "EnclosureType", "ET", "Specify the type of enclosure to be considered.  This is used to determine the appropriate internal pressure coefficient GCPi.", NameOf(EnclosureTypeUI)) With {.Description = "Enclosure Type", .BindItemSource = NameOf(EnclosureTypeList)}

    'Input 1.04
    Public ReadOnly Property RoofTypeList As IEnumerable(Of String) = {"Conical", "Domed", "Flat"}
    Public Property Roof_Type As String
        Get
            Return _Roof_Type
        End Get
        Set(Value As String)
            ' An unknown roof name becomes "Conical", the first entry in RoofTypeList.
            If Not Value.In(RoofTypeList) Then
                Value = RoofTypeList(0)
            End If
            _Roof_Type = Value
            Validate()
        End Set
    End Property
    Public Property Roof_TypeUI As New UIDropDown(Me, "Roof_Type", "Roof", "Select the roof type.", NameOf(Roof_TypeUI)) With {.Description = "Roof Type", .BindItemSource = NameOf(RoofTypeList)}
    ''' <summary>
    ''' Hidden for a flat roof, since Ht and SlopeRoofValue then ignore the roof height.
    ''' </summary>
    Public Property Roof_Ht As New Length(Me, Html.Subscript("H", "roof"), "Roof Height", "Enter the height of the roof from the top of cylinder to the top of the head.  If the roof is flat then this dimension is zero.", Sign.Positive, NameOf(Roof_Ht)) With {.BindItemSource = NameOf(RoofTypeList), .SetVisibility = Function(x As ClsBin) x.Roof_Type.NotIn({"Flat"}), .SetDefaultFeetMeters = True}
    Function SlopeRoofValue() As Double
        Select Case Roof_Type
            Case "Flat"
                Return 0
            Case "Conical"
                ' Slope in degrees from the rise over the radius; with the defaults of 4 ft height
                ' and 10 ft diameter, Atan(4/5) gives about 38.66°. A domed roof falls to Case
                ' Else and reports 0.
                Return System.Math.Atan(Roof_Ht.Feet / (0.5 * D_Dia.Feet)) * 180 / Math.PI
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Read-only on screen: BaseOverrideGet always returns SlopeRoofValue, so the value follows the
    ''' roof inputs.
    ''' </summary>
    Public Property SlopeRoof As Angular = New Angular(Me, "θ", "Roof Slope", "This is automatically calculated based upon the input and is used for the purposes of determining which Components and Cladding Figures, if any, are valid.", Sign.Positive, NameOf(SlopeRoof)) With {.BaseOverrideGet = Function(x) x.SlopeRoofValue(), .SetEnable = Function(x) False}
    Public Function Slenderness() As Dimensionless
        ' Rounded to 2 places; the defaults of 20 ft height and 10 ft diameter give 2.00.
        Return New Dimensionless(Me, "H/D", "Slenderness: H/D") With {.SetDefaultValue = Dimensionless.From.Places2(H_Solid_Cyl_Ht.Feet / D_Dia.Feet), .SetDefaultPlaces3 = True}
    End Function

    'Input 1.05
    Public Property OnLegs As New Units.Boolean(Me, "Legs", "On Legs", "Check if the  Equipment is supported on legs/ columns,  Uncheck if the Equipment is supported on the ground.", NameOf(OnLegs))
    Public Property C_Clearance As New Length(Me, Html.Subscript("H", "clear"), "Clearance Height", "Enter the clearance height, which is the open space from the ground to the bottom of the Equipment.", Sign.Positive, NameOf(C_Clearance)) With {.SetVisibility = Function(x As ClsBin) x.OnLegs, .SetDefaultFeetMeters = True}
    Public Property N_Legs As New [Integer](Me, Html.Subscript("N", "Legs"), "Number of Legs", "Enter the number of legs supporting the equipment, which should be a minimum of 3.", Sign.Positive, NameOf(N_Legs)) With {.SetVisibility = Function(x As ClsBin) x.OnLegs}
    Public Property W_Legs As New Length(Me, Html.Subscript("W", "Legs"), "Width of Legs", "Enter the width of the member for wind projection.  If it's a round member enter the diameter, or if it's a structural member then enter the width of the largest plan dimension.  This value is used to calculate the wind load acting on the legs.", Sign.Positive, NameOf(W_Legs)) With {.SetVisibility = Function(x As ClsBin) x.OnLegs, .SetDefaultFeetMeters = True}
    Public Property Legs_Round As New Units.Boolean(Me, "Rnd", "Round Legs", "Check if the legs/columns are round members, otherwise for other non-round members then leave the box unchecked.  This is used for determining the shape factor for the wind load applied to the legs/columns.", NameOf(Legs_Round)) With {.SetVisibility = Function(x As ClsBin) x.OnLegs}

    'Input 1.06
    Public Property Group As New Units.Boolean(Me, "Group", "Group of 3 or more", "Check if there is a group of 3 or more.  If checked the spacing must also be specified.  No guidance is given in ASCE 7 regarding whether the equipment and spacing must be identical, and so the designer must use their own judgment for these special circumstances.  The Group and spacing are used to determine the shape factor for the calculations.", NameOf(Group))
    Public Function IsIsolated() As Boolean
        ' A bin counts as isolated when it is not in a group, or when the center-to-center spacing
        ' is more than twice the diameter; for example, 50 ft spacing with a 10 ft diameter gives
        ' 50 > 20, so it is isolated.
        Return Not Group OrElse (Group And Spacing.Feet > 2 * D_Dia.Feet)
    End Function
    Public Property Spacing As New Length(Me, "S", "Center to Center Spacing", "The Center to Center spacing between the equipment.  No guidance is provided by ASCE 7 on how to handle when the spacing varies; however, the most conservative approach is to enter the smallest spacing since that leads to the highest force coefficient.", Sign.Positive, NameOf(Spacing)) With {.SetVisibility = Function(x As ClsBin) x.Group, .SetDefaultFeetMeters = True}
    Public Function SpacingRatio() As Dimensionless
        ' The symbol text is built from the Spacing and D_Dia objects, and the value is S/D
        ' rounded to 3 places; Validate uses it for the 1.25 to 2 interpolation band.
        Return New Dimensionless(Me, $"{Spacing}/{D_Dia}", "Center to Center Spacing Ratio") With {.SetDefaultValue = Dimensionless.From.Places3(Spacing.Feet / D_Dia.Feet), .SetDefaultPlaces3 = True}
    End Function

    'WIND ROUGHNESS IS DEFINED IN 1.08
    Public ReadOnly Property RoughnessList As IEnumerable(Of String) = {"Round Moderately Smooth", "Round Rough", "Round Very Rough"}
    Public Property Roughness() As String
        Get
            Return _Roughness
        End Get
        Set(value As String)
            ' An unlisted roughness becomes "Round Moderately Smooth".
            If Not value.In(RoughnessList) Then
                value = RoughnessList(0)
            End If
            _Roughness = value
            Validate()
        End Set
    End Property
    Public Property RoughnessUI As New UIDropDown(Me, "Roughness", "Rough", "The roughness in terms of any protruding elements on the cylinder.  D' is defined as the protruding element such as ribs and spoilers, and D is the diameter of the cylinder.  Moderately smooth (D'/D<0.02), Rough (0.02 ≤ D'/D < 0.08), Very Rough (D'/D=0.08).", NameOf(RoughnessUI)) With {.Description = "Cross Section Shape", .BindItemSource = NameOf(RoughnessList)}
#End Region

    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Only conical and domed roofs add height, and Ht counts half of that roof height.
        Dim head_ht = If(Roof_Type.In({"Conical", "Domed"}), Roof_Ht.Feet.Value, 0)
        ' Mean height from grade; for example, 5 ft of clearance on legs, a 20 ft cylinder and a 4
        ' ft conical roof give 25 + 2 = 27 ft.
        Dim _Ht = Ht_Cyl_Top() + head_ht / 2
        Output?.Add("h", "Overall height of structure above grade", _Ht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
        Return _Ht
    End Function
    Function Ht_Cyl_Top() As Double
        ' Elevation of the top of the cylinder: the cylinder height alone on the ground, or that
        ' height plus the clearance on legs.
        Return If(Not OnLegs, H_Solid_Cyl_Ht.Feet.Value, C_Clearance.Feet.Value + H_Solid_Cyl_Ht.Feet.Value)
    End Function

    Public Overrides Sub Validate()
        ' The flag blocks nested runs, because the checks and refresh calls below may set
        ' properties whose setters call Validate again.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        D_Dia.Feet.ValueMeets(">", 0)
        H_Solid_Cyl_Ht.Feet.ValueMeets(">", 0)
        If OnLegs Then
            C_Clearance.Feet.ValueMeets(">", 0)
            N_Legs.All.ValueMeets(">=", 3)
            W_Legs.Feet.ValueMeets(">", 0)
        End If
        ' A positive roof height is required for any roof other than flat.
        If Roof_Type <> "Flat" Then Roof_Ht.Feet.ValueMeets(">", 0)
        If Group Then
            ' In a group the spacing must exceed one diameter; past two diameters a note says the
            ' bin is isolated, which matches IsIsolated.
            Spacing.Feet.ValueMeets(">", D_Dia.Feet)
            If Spacing.Feet > 2 * D_Dia.Feet Then
                Spacing.AddError($"Due to the spacing being > 2•D the {Name} is considered isolated.")
            ElseIf SpacingRatio.Value.IsLessThanOrEqual(2) AndAlso SpacingRatio.Value.IsGreaterThanOrEqual(1.25) Then
                Spacing.AddError($"Since 1.25•D ≤ Spacing ≤ 2•D the standard indicates that the user can interpolate between Isolated and Group pressures. Recommend running analysis at Spacing < 1.25•D and again at Spacing = 2•D and then manually interpolating between the values.")
            End If
        End If
        ' After the checks, the global criteria are revalidated, then the bound properties, the 3D
        ' view and the C&C diagram are refreshed, in that order.
        If MainMenuGlobal.ASCE IsNot Nothing Then MainMenuGlobal.ASCE.Settings.ValidateCriteria()
        IEntryHelper.RaisePropertyChangedAll(Me)
        EyeShotWind1.UpdateEyeshot()
        MainMenuGlobal.MainWindowCCDiagramUpdate() 'Added to update the figures when changes at main window happens.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Sets the default inputs through the properties; the setters for Roof_Type, EnclosureType and
    ''' Roughness call Validate as well as storing the value.
    ''' </summary>
    Public Sub New()
        C_Clearance.Feet.Value = 5
        D_Dia.Feet.Value = 10
        H_Solid_Cyl_Ht.Feet.Value = 20
        Roof_Type = "Conical"
        Roof_Ht.Feet.Value = 4
        OnLegs.Value = False
        W_Legs.Feet.Value = 0.5
        N_Legs.All.Value = 4
        Legs_Round.Value = False
        Group.Value = False
        Spacing.Feet.Value = 50
        EnclosureType = "Enclosed"
        Roughness = "Round Moderately Smooth"
        Name = "Bin"
        TTip = ValretroFunctions.MultiLine({Name & " Structure, which ASCE 7 considers as an 'Other' Structure.  ASCE 7 follows the same calculation procedure for a Bin, Silo or Tank."})
        GridSelectItem = New GridSelectImageSettings With {.Text = Name, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Structures/Bins.png"}
        Header = Name
        UpdateHelp(Name)
        ' Clearing the flag here lets later input changes reach the body of Validate.
        DisableValidation = False
    End Sub

    <XmlIgnore>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddLineMulti("The method allows for a few different top roof types, and also the equipment being elevated above grade on legs/columns or supported directly on the foundation. Note that the entry and calculations are identical for the Bin, Silo and Tank options.", Nothing, Windows.HorizontalAlignment.Left, 12, , 105)
            Output.AddBlank()
            Output.AddImage("A716_Fig29_4_4", 350, HorizontalAlignment.Center)
            Output.AddBlank()
            Output.AddVideo("xKPb_8LpSfE")
            Output.AddBlank()
            ' The intro text, image and video above go into the standard help layout along with
            ' the UIEntries list.
            Return HelpBuilder.Standard(UIEntries, Name, Name, , , Output.With(), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
        ' Keys take the form prefix + Name without spaces + ".", then the member name; for "Bin"
        ' each key gets "Bin." added to the prefix.
        prefix += $"{Name.Replace(" ", "")}."

        C_Clearance.Feet.LineIO(prefix & NameOf(C_Clearance), 5)
        D_Dia.Feet.LineIO(prefix + NameOf(D_Dia), 10)
        ' A diameter or cylinder height of zero or less is reset to its default, which keeps the
        ' later divisions by the diameter away from zero.
        If _D_Dia.Feet <= 0 Then _D_Dia.Feet.Value = 10
        H_Solid_Cyl_Ht.Feet.LineIO(prefix + NameOf(H_Solid_Cyl_Ht), 20)
        If H_Solid_Cyl_Ht.Feet <= 0 Then H_Solid_Cyl_Ht.Feet.Value = 20

        ' The roof type is stored under the key "Head_Type", and the enclosure under
        ' "BuildingType"; a blank value or "0" resets it to the default.
        ValretroFileIO.LineIO(prefix & "Head_Type", Roof_Type, "Conical")
        If ValretroFunctions.IsBlank(Roof_Type) OrElse Roof_Type = "0" Then Roof_Type = "Conical"

        Roof_Ht.Feet.LineIO(prefix + NameOf(Roof_Ht), 5)
        ' A roof height of zero or less becomes 5 ft.
        If _Roof_Ht.Feet <= 0 Then _Roof_Ht.Feet.Value = 5

        OnLegs.All.LineIO(prefix + NameOf(OnLegs), False)
        W_Legs.Feet.LineIO(prefix & NameOf(W_Legs), 8)
        N_Legs.All.LineIO(prefix & NameOf(N_Legs), 3)
        Legs_Round.All.LineIO(prefix & NameOf(Legs_Round), False)
        Group.All.LineIO(prefix & NameOf(Group), False)
        Spacing.Feet.LineIO(prefix & NameOf(Spacing), 50)

        ValretroFileIO.LineIO(prefix + "BuildingType", EnclosureType, "Enclosed")
        If ValretroFunctions.IsBlank(EnclosureType) OrElse EnclosureType = "0" Then EnclosureType = "Enclosed"

        ' The roughness is read straight into _Roughness, so the list check and Validate in the
        ' Roughness setter do not run for it.
        ValretroFileIO.LineIO(prefix + NameOf(Roughness), _Roughness, "Round Moderately Smooth")
    End Sub

    Public Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        ' On the ground there is one elevation, the cylinder height. On legs there are two, the
        ' top and the bottom of the cylinder: for example, 25 ft and 5 ft for a 20 ft cylinder on
        ' 5 ft legs.
        If Not OnLegs Then
            Return {H_Solid_Cyl_Ht.Feet}
        Else
            Return {H_Solid_Cyl_Ht.Feet + C_Clearance.Feet, C_Clearance.Feet}
        End If
    End Function
    Public Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        Return InputEchoBuilder.Standard(Me, , $"{Name} Inputs", $"{Name} Inputs:", , , True)
    End Function
#Region "3D GRAPHICS"
    Public Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        Dim _Return As New ClsPanel_Collection
        ' The wall is drawn as 36 flat panels, each covering 10° of arc.
        Dim _numpanels As Integer = 36
        Dim _TotalArcAngDegrees = 360 'Total Arc angle to sweep the panels to form the Cylinder or the Chimney
        Dim _PanelArcAng = _TotalArcAngDegrees / _numpanels  'Arc angle to sweep the panels to form the Cylinder or the Chimney

        'Segment the Cylinder into panels that can subsequently rotated - The vector between the WLB and WRB is +ve X axis
        Dim x As Double = (D_Dia.Feet / 2) * Math.Cos(ValretroFunctions.DegToRad(_PanelArcAng / 2))
        ' Each panel is a chord across its 10° arc at the radius, centered on the +X axis; a 10 ft
        ' diameter gives x = 5·cos 5° ≈ 4.981 and y = 5·sin 5° ≈ 0.436.
        Dim y As Double = (D_Dia.Feet / 2) * Math.Sin(ValretroFunctions.DegToRad(_PanelArcAng / 2))
        ' The wall starts at the clearance height on legs and at 0 on the ground.
        Dim _Zbase As Double = Ht_Cyl_Top() - H_Solid_Cyl_Ht.Feet.Value
        For i As Integer = 1 To _numpanels
            Dim panel As New ClsPanel With {.PtLwrLeft = New Point3D(x, -y, _Zbase), .PtLwrRight = New Point3D(x, y, _Zbase), .PtUprLeft = New Point3D(x, -y, Ht_Cyl_Top()), .PtUprRight = New Point3D(x, y, Ht_Cyl_Top()), .Shape = "Trapezoid", .Location = "Chimney", .Desc = "Chimney"}
            ' Panel i is turned about Z by 10°·(i − 1), so the 36 panels close the full circle.
            panel.Rotate(Vector3D.AxisZ, ValretroFunctions.DegToRad(_PanelArcAng * (i - 1)))
            _Return.Add(panel)
        Next

        ' Each roof type adds its own top at the cylinder top; a flat roof is a cone of zero
        ' height.
        If Roof_Type = "Domed" Then _Return.Add_Domed(D_Dia.Feet, Roof_Ht.Feet, Ht_Cyl_Top(), , "Chimney")
        If Roof_Type = "Conical" Then _Return.Add_Cone(0.01, D_Dia.Feet, Roof_Ht.Feet, Ht_Cyl_Top(), "Chimney")
        If Roof_Type = "Flat" Then _Return.Add_Cone(0.01, D_Dia.Feet, 0, Ht_Cyl_Top(), "Chimney")

        If OnLegs Then 'INPUT 1.02 TRUE = Supported on Legs/ Columns; FALSE = Suported Continuously at ground 
            For i As Double = 1 To N_Legs.All.Value
                Dim r As Double = D_Dia.Feet / 2
                ' Legs are spaced evenly on the wall radius; for example, 4 legs sit at 0°, 90°,
                ' 180° and 270°.
                Dim theta As Double = 2 * Math.PI / N_Legs.All * (i - 1)
                Dim pt As New Point3D(r * Math.Cos(theta), r * Math.Sin(theta), 0)
                Dim legPanels As New ClsPanel_Collection
                If Legs_Round Then
                    ' Round legs are drawn as 16-sided prisms and other legs as 4-sided prisms,
                    ' each as wide as W_Legs and as tall as the clearance.
                    legPanels.Add_Polygon_Zaxis(W_Legs.Feet, C_Clearance.Feet, 16, pt, theta)
                Else
                    legPanels.Add_Polygon_Zaxis(W_Legs.Feet, C_Clearance.Feet, 4, pt, theta)
                End If
                _Return.Add(legPanels)
            Next

            ' A zero-height cone at the clearance height closes the bottom of the raised cylinder.
            _Return.Add_Cone(0.01, D_Dia.Feet, 0, C_Clearance.Feet, "Chimney")
        End If
        Return _Return
    End Function
#End Region
End Class
