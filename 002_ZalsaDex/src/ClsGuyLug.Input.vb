' Defines the input screen for a guy lug welded to a stack. Each input is a UI object that binds
' by name string to a member and decides its own visibility and enabled state through lambdas that
' receive this instance. GuyLugType is the main switch: "None" hides almost every input, "Single"
' shows the radial distance, top-to-hole distance, ring and band inputs, and "Double" shows the
' overall height, stiffener depth and stiffener thickness inputs. Elevation and guy wire diameter
' are shown read-only, and the hardware pin and jaw sizes become editable only once
' HardwareOverride is checked.
Imports ZalsaDex.Units
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.Windows
Imports ZalsaDex.Utility.Entry

Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput

    ''' <summary>
    ''' VB runs instance field initializers before the constructor body, so Defaults runs after
    ''' every UI object below has been built and can set values through them.
    ''' </summary>
    Public Sub New()
        Defaults()
    End Sub

    '   *******************************   Input   **************************
    Public Chg_Viewport As New ClsEntityChange_Collection
    Public Chg_Viewport_DrawPart As New ClsEntityChange_Collection

#Region "Input"
    ''' <summary>
    ''' Starts at "None", so a new lug shows almost no inputs. The visibility lambdas below test
    ''' these exact literals, so any value stored here must be spelled exactly as in GuyLugTypeList,
    ''' or every type-dependent input stays hidden.
    ''' </summary>
    Private _GuyLugType As String = "None"

    Public ReadOnly Property GuyLugTypeList() As List(Of String)
        Get
            ' Builds a new list on each read. Its three strings are the same literals that the
            ' SetVisibility lambdas compare against.
            Return New List(Of String)({"None", "Single", "Double"})
        End Get
    End Property
    ''' <summary>
    ''' The dropdown finds its choices through BindItemSource, which names GuyLugTypeList by string.
    ''' Renaming that property means updating the string here as well.
    ''' </summary>
    Public Property GuyLugTypeUi As UIDropDown = New UIDropDown(Me, "GuyLugType", "Type", "Select the Type of Guy Lug.  A 'Single' is a guy lug with a single stiffening ring at the top and Double is a ring with stiffening rings above and below the lug.  Generally if the loads are high, or the shell diameter is large and thickness small, then the double is more common.  If you do not intend to use stiffening rings, or in the case of the single guy lug a reinforcement band, then select the style of lug you want and then enter zero for the components you don't want (i.e. Stiffening ring).  When you perform the analysis you will then be able to determine if you can make the design work with the removed components by looking at the stress results. ", "GuyLugTypeUi") With {.Description = "Guy Lug Type", .BindItemSource = "GuyLugTypeList"}

    ''' <summary>
    ''' Hidden only when the type is "None". Unlike the inputs that follow, the type does not choose
    ''' between "Single" and "Double" here.
    ''' </summary>
    Public Property GuyTypeUi As UIString = New UIString(Me, "GuyType", "GuyType", "Type of guy wire being used, 'Rope' (Wire Rope) or 'Strand' (Structural Bridge Strand).  The spelter dimensions are different for a 'Rope' than they are for 'Strand'", "GuyTypeUi") With {.Description = "Type of Guy Wire", .SetVisibility = Function(x) x.GuyLugType <> "None"}

    ''' <summary>
    ''' SetEnable always returns False, so the elevation is display-only on this screen. The value
    ''' comes from the "Elevation" member that this override binds to.
    ''' </summary>
    Public Overrides Property ElevUI As UIEntry = New UIEntry(Me, "Elevation", UITypes.DoubleU, Unit.Elevation.Flex3, "El", "Elevation of guy lug.  The elevation is based upon the elevations as defined in the Reference Elevations section.  The elevation is the elevation to the centerline of the lug hole.  This value can not be changed on this screen, it is defined on the guy wire screen.", "ElevUI") With {.Description = "Elevation of Guy Lug", .SetEnable = Function(x) False, .SetVisibility = Function(x) x.GuyLugType <> "None"} 'Elevation to Ctr of Hole from Atttach Point

    ''' <summary>
    ''' BaseOverrideGet looks up the parent ClsGuySet and reads its cable diameter in inches. The
    ''' null-conditional chain falls back to 0 when there is no parent or no cable, so a lug without
    ''' a guy set shows a zero diameter instead of failing.
    ''' </summary>
    Public Property GuyWireDia As New Length(Me, "Dia", "Diameter of Guy Wire", "Diameter of Guy Wire.  This value can not be changed on this screen, it is defined on the guy wire screen.", Sign.UnSigned, "GuyWireDia") With {.SetEnable = Function(x) False, .SetVisibility = Function(x) x.GuyLugType <> "None", .BaseOverrideGet = Function(x) If(Parents.GetParent(Of ClsGuySet)(x)?.Cable.Diameter_Inch, 0)} 'Diameter of Guy Wire

    ''' <summary>
    ''' Shared brush that tints the first column of the override checkbox and the three hardware
    ''' rows, so they read as one group.
    ''' </summary>
    Public ColorHardware As System.Windows.Media.Brush = System.Windows.Media.Brushes.LightCoral

    ''' <summary>
    ''' If GuyHardware is Nothing, the ?. result is Nothing, and VB string comparison treats Nothing
    ''' as an empty string. The check against "Custom" is then True, so the checkbox stays visible
    ''' for any type other than "None".
    ''' </summary>
    Public Property HardwareOverride As New [Boolean](Me, "Override", "Override Hardware Dimensions", "Check to override the hardware dimensions and enter dimensions that should be considered. This would be used when hardware is being used which does not match the dimensions of Crosby hardware.", "HardwareOverride") With {.SetVisibility = Function(x) x.GuyHardware?.StackTermination <> "Custom" AndAlso x.GuyLugType <> "None", .Col0Color = ColorHardware}

    ''' <summary>
    ''' This row, JawWidth and JawDepth share the same visibility rule as the override checkbox.
    ''' They are editable only while HardwareOverride is true, and BaseOverride names, by string,
    ''' the member that supplies the base value.
    ''' </summary>
    Public Property PinDia As New Length(Me, "PinDia", "Hardware Pin Diameter", "The pin diameter for the hardware connecting the guy wire to the guy lug.  The hole must be larger than this pin diameter, within the tolerance specified by the user.", Sign.UnSigned, "PinDia") With {.SetEnable = Function(x) x.HardwareOverride, .SetVisibility = Function(x) x.GuyHardware?.StackTermination <> "Custom" AndAlso x.GuyLugType <> "None", .Col0Color = ColorHardware, .BaseOverride = "PinDiaBaseValue"}
    ''' <summary>
    ''' Same enable and visibility rules as PinDia. The base value is named JawWidthBaseValue.
    ''' </summary>
    Public Property JawWidth As New Length(Me, "JawWidth", "Hardware Jaw Width", "The jaw width of the hardware, which is the spacing of the clevis which fits over the lug.", Sign.UnSigned, "JawWidth") With {.SetEnable = Function(x) x.HardwareOverride, .SetVisibility = Function(x) x.GuyHardware?.StackTermination <> "Custom" AndAlso x.GuyLugType <> "None", .Col0Color = ColorHardware, .BaseOverride = "JawWidthBaseValue"}
    ''' <summary>
    ''' Same enable and visibility rules as PinDia. The base value is named JawDepthBaseValue.
    ''' </summary>
    Public Property JawDepth As New Length(Me, "JawDepth", "Hardware Jaw Depth", "The jaw depth of the hardware attached to the guy lug, which is used to check the lug radius to make sure there is clearance.", Sign.UnSigned, "JawDepth") With {.SetEnable = Function(x) x.HardwareOverride, .SetVisibility = Function(x) x.GuyHardware?.StackTermination <> "Custom" AndAlso x.GuyLugType <> "None", .Col0Color = ColorHardware, .BaseOverride = "JawDepthBaseValue"}

    ''' <summary>
    ''' Caption text for the button below, which binds to this field by the name "StandardText".
    ''' </summary>
    Public StandardText As String = "Standard"
    ''' <summary>
    ''' A click runs GetStandard. The button is hidden when the type is "None", because there is
    ''' then no lug to size.
    ''' </summary>
    Public Property StandardUI As UIButton = New UIButton(Me, "StandardText", "Standard", "Load the standard values for the lug dimensions based upon the guy wire type and guy wire diameter.  These are just standard dimensions that may need modifications based upon the stresses that are calculated.", "StandardUI") With {.ClickMethod = AddressOf GetStandard, .Description = "Click Button to Retrieve Standard Dimensions", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}

    Public GuySettingsBtn As String = "Settings"
    ''' <summary>
    ''' A click runs GuySettingsBtnMethod. The caption binds to GuySettingsBtn by name, and the
    ''' button has the same Single/Double visibility as the Standard button.
    ''' </summary>
    Public Property GuySettingsBtnUI As UIButton = New UIButton(Me, "GuySettingsBtn", "Settings", "Settings used for checking guy wires and hardware.  The parameters used in the dimensional checks to make sure the hardware will fit on the guy lug are included in this form.", "GuySettingsBtnUI") With {.ClickMethod = AddressOf GuySettingsBtnMethod, .Description = "Click Button to Retrieve Settings", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}

    ''' <summary>
    ''' This row and the next are shown only for "Double". The "Single" lug uses A and D for the
    ''' equivalent hole position instead.
    ''' </summary>
    Public LugHt_H As New Length(Me, "H", "Overall Height of Lug", "Overall height of lug including the top and bottom stiffening rings.", Sign.UnSigned, "LugHt_H") With {.SetVisibility = Function(x) x.GuyLugType = "Double"}
    Public DistStiffToHole_Hl As New Length(Me, "HL", "Dist from Edge of Stiffener to Ctr of Hole", "Distance from OD of stiffening ring to the centerline of the hole.", Sign.UnSigned, "DistStiffToHole_Hl") With {.SetVisibility = Function(x) x.GuyLugType = "Double"}
    ''' <summary>
    ''' The symbol comes from RadiusVariable and is not a literal. BaseOverride names
    ''' Radius_RBaseValue as the source of the base value.
    ''' </summary>
    Public Property Radius_R As New Length(Me, RadiusVariable, "Lug Radius", "Radius of Lug from the center of the hole to the edge of the lug curvature.", Sign.UnSigned, "Radius_R") With {.SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"}), .BaseOverride = "Radius_RBaseValue"}

    ''' <summary>
    ''' This entry and the ones that follow bind to members named by string, such as "LugThk_Bt",
    ''' and take input in inches or millimetres through Unit.Length.In_mm.
    ''' </summary>
    Public LugThkUi As UIEntry = New UIEntry(Me, "LugThk_Bt", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("B", "t"), "The thickness of the lug.  No corrosion is applied to the lug, if it is decided to consider corrosion then the corroded thickness should be specified; however, it is not common to consider corrosion on a guy lug.", "LugThkUi") With {.Description = "Thickness of Lug", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}
    Public HoleDiaUi As UIEntry = New UIEntry(Me, "HoleDia_Hd", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("H", "d"), "The hole diameter, which is typically at least 0.0625 in [1.6 mm] larger than the pin diameter which is attached to the lug.", "HoleDiaUi") With {.Description = "Hole Diameter", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}
    Public CheekThkUi As UIEntry = New UIEntry(Me, "CheekThk_Tp", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("T", "p"), "The thickness of each cheek plate.  The Cheek plates are on each side of the lug, similar to 'cheeks' on a persons face.  The cheek plates serve two purposes.  They should be sufficient thickness to fill up the space inside of the spelter or shackle jaw to keep it centered on the lug.  The secondary benefit is that the cheek plates help reduce the bearing stress.", "CheekThkUi") With {.Description = "Thickness of each Cheek Plate", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}
    Public CheekODUi As UIEntry = New UIEntry(Me, "CheekOD_Pd", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("P", "d"), $"Outer Diameter of the Cheek plate.  The ID is assumed to match the Hole Diameter '{Html.Subscript("H", "d")}'.", "CheekODUi") With {.Description = "Outer Diameter of Cheek Plate", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}
    ''' <summary>
    ''' Stiffener depth and thickness appear only for "Double". The "Single" lug has its own ring
    ''' thickness entry, StiffThkRtUi, bound to a different member.
    ''' </summary>
    Public StiffDepthUi As UIEntry = New UIEntry(Me, "StiffDepth_Hs", UITypes.DoubleU, Unit.Length.In_mm, "Hs", "The radial depth of the stiffening ring from the Outer Diameter of the Stack Shell to the Outer Diameter of the Stiffening Ring.  Enter 0 if there is are stiffening rings.", "StiffDepthUi") With {.Description = "Depth of Stiffeners", .SetVisibility = Function(x) x.GuyLugType = "Double"}
    Public StiffThkTsUi As UIEntry = New UIEntry(Me, "StiffThk_Ts", UITypes.DoubleU, Unit.Length.In_mm, "Ts", "Thickness of the stiffening ring.  If 0 is entered for either the thickness 'TS' or Depth 'HS' then no stiffening rings will be considered.", "StiffThkTsUi") With {.Description = "Thickness of Stiffeners", .SetVisibility = Function(x) x.GuyLugType = "Double"}
    Public WeldUi As UIEntry = New UIEntry(Me, "Weld_Tw", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("T", "w"), "Fillet weld leg size for the welds on the guy lug to stack, and stiffener to stack connections.  Recommend a minimum of 0.25 in [6 mm] welds for most stacks.  If full penetration welds are being utilized, then enter 0.  When full penetration welds are used, then there are not any weld stress calculations performed since it is assumed that the weld has at least as much strength as the base material.", "WeldUi") With {.Description = "Fillet Weld Leg Size", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}

    ''' <summary>
    ''' Shown only for "Single". For this type, the hole position is set by A (radial) and D
    ''' (vertical), not by H and HL.
    ''' </summary>
    Public RadialDistToHoleUi As UIEntry = New UIEntry(Me, "RadialDistToHole_A", UITypes.DoubleU, Unit.Length.In_mm, "A", "Distance from the Outer Diameter of the Reinforcing band (If applicable), or Stack Outer Diameter if a Reinforcement pad is not present, to the centerline of the hole.  This dimension needs to be adequate for any clearance needed for the hardware attaching the guy wire to the lug, such as a spelter socket or shackle. ", "RadialDistToHoleUi") With {.Description = "Radial Dist from OD of Repad to Ctr of Hole", .SetVisibility = Function(x) x.GuyLugType = "Single"}
    ''' <summary>
    ''' SetDefaultValue converts the DistTopToHoleD value from inches to a Length, so D starts at
    ''' that distance until the user changes it.
    ''' </summary>
    Public Property DistTopToHole_D As New Length(Me, "D", "Dist from Lug Top to Hole Ctr", "Distance from the bottom side of stiffening ring (If applicable) to the center of the hole.", Sign.UnSigned, "DistTopToHole_D") With {.SetVisibility = Function(x) x.GuyLugType = "Single" AndAlso x.GuyLugType <> "None", .SetDefaultValue = Length.From.Inches(DistTopToHoleD)}
    ''' <summary>
    ''' A single top ring, shown only for "Single". Its bound member StiffThk_Rt is separate from
    ''' StiffThk_Ts, which the "Double" type uses.
    ''' </summary>
    Public StiffThkRtUi As UIEntry = New UIEntry(Me, "StiffThk_Rt", UITypes.DoubleU, Unit.Length.In_mm, "Rt", "Thickness of the stiffening ring.  If 0 is entered then no stiffening ring will be considered.", "StiffThkRtUi") With {.Description = "Thickness of Stiffening Ring", .SetVisibility = Function(x) x.GuyLugType = "Single"}
    Public BandThkUi As UIEntry = New UIEntry(Me, "BandThk_Rt1", UITypes.DoubleU, Unit.Length.In_mm, Html.SubscriptDouble("R", "t", "1"), "Thickness of the reinforcement band that is wrapped around stack.  If 0 is entered then no reinforcement band will be considered.", "BandThkUi") With {.Description = "Reinforcement Band Thickness", .SetVisibility = Function(x) x.GuyLugType = "Single"}
    ''' <summary>
    ''' Band extension is shown whenever the type is "Single", even when the band thickness is 0.
    ''' </summary>
    Public BandExtUi As UIEntry = New UIEntry(Me, "BandExt_Rs", UITypes.DoubleU, Unit.Length.In_mm, Html.Subscript("R", "s"), "The distance that the reinforcement band extends both above and below the top and bottom of the lug respectively.  Typically a value of 1 in [25 mm] is used.  If no reinforcement band is being utilized, then this entry is not used.", "BandExtUi") With {.Description = "Reinforcement Band Extension Above/Below", .SetVisibility = Function(x) x.GuyLugType = "Single"}

    ''' <summary>
    ''' Public backing value for the material dropdown, which binds to the name "Material". It
    ''' starts as "A-36".
    ''' </summary>
    Public _Material As String = "A-36"
    ''' <summary>
    ''' The list is built once per instance, when this property is initialized, from
    ''' MaterialPropertiesMaster.List_All. It is converted to a list of objects so the dropdown can
    ''' bind to it through BindItemSource.
    ''' </summary>
    Public Property MaterialList() As List(Of Object) = MaterialPropertiesMaster.List_All.ToListOfObject
    Public MaterialUi As UIDropDown = New UIDropDown(Me, "Material", "Material", "Select the material used for the fabrication of the lug and stiffening rings.  Typically this would be the same material as the stack shell to which it is attached.", "MaterialUi") With {.Description = "Guy Lug Material", .BindItemSource = "MaterialList", .SetVisibility = Function(x) x.GuyLugType.In({"Single", "Double"})}

    ''' <summary>
    ''' SetDefaultKsiMPa is set so the stress uses the ksi/MPa pair for display. The entry is shown
    ''' for both lug types.
    ''' </summary>
    Public Fuw As New Stress(Me, Html.Subscript("F", "wu"), "Weld Ultimate Tensile Stress", "The ultimate tensile strength of weld, typically 70,000 psi [482.63 MPa]", Sign.UnSigned, "Fuw") With {.SetDefaultKsiMPa = True, .SetVisibility = Function(x) x.GuyLugType <> "None"}

    ''' <summary>
    ''' Kept as a plain Double, not a UI object, so it does not appear on this screen.
    ''' </summary>
    Public GuysPerSet As Double = 3.0 'Number of guy wires per set used for determining loads.  Typically three wires per set as each set is concurrent 120deg including the plane of the StackBase.

#End Region

    Public worstcase As New ClsWorstCase_Collection

End Class
