' Builds every user-facing input of an enclosed-building roof in the constructor of the abstract
' EnclosedRoofTypeBase. Each entry object is given Me and the name of the member it edits, so
' reads and writes go back to this instance's properties, or to the backing names given as
' BaseOverride. Visibility, enable state, tooltips and descriptions are mostly lambdas taking the
' instance, so they follow later toggles such as custom roof, multi-module, elevated and the
' override checkboxes. Some values are computed in getters instead of stored, such as the parapet
' height and the areas under an elevated building. Validation for all roof types is switched off
' while defaults go straight into backing fields, then switched back on through the property as
' the last step.
Imports ZalsaDex
Imports ZalsaDex.AECC
Imports System.Math
Imports System.ComponentModel
Imports ZalsaDex.ExtensionsVB
Imports ZalsaDex.Units
Imports ZalsaDex.Zalsafen
Imports System.Windows.Media

Partial Public MustInherit Class EnclosedRoofTypeBase
    Inherits RoofTypeBase
    Implements IRoofTypeBase, IUserInput

    ''' <summary>
    ''' Order matters here because interpolated strings are evaluated at once. ToolTipEHt, GCPi and
    ''' HelpText are assigned before the entries whose text embeds them. Nx, Wx, Ny, Wy and Helev
    ''' are created before the projected-area tooltips that interpolate them.
    ''' </summary>
    Public Sub New()
        ' RE names the pitch input. L_Var and W_Var hold the same symbols, "L" and "W", that are
        ' given to the L and W length entries further down.
        RE = "Pitch"
        L_Var = "L"
        W_Var = "W"

        _Pitch = 0
        ' PitchUI is bound by name to Pitch, whose backing field starts at 0 just above. It uses
        ' the Unit.Angular.Pitch unit, so per its tooltip a 3:12 roof is typed as 3. The entry is
        ' shown only while PitchVisible is true, and the check runs again for each display.
        PitchUI = New UIEntry(Me, NameOf(Pitch), UITypes.Number, Unit.Angular.Pitch, "Pitch", "Enter the pitch of the roof, and then the ridge height will be calculated automatically.   A 3:12 roof pitch is entered as 3.", NameOf(PitchUI)) With {.Description = "Pitch of Roof",
                                                                    .Col0Color = Brushes.Bisque,
                                                                    .SetVisibility = Function(x) x.PitchVisible}

        ' Slope reads and writes the SlopeValue backing value through BaseOverride rather than a
        ' member named Slope. It is shown only while SlopeVisible, so it can be hidden
        ' independently of the pitch entry.
        Slope_Validation = True
        _SlopeValue = 0
        Slope = New Angular(Me, "θ", "Slope of Roof", Nothing, PublicConst.Sign.Any, NameOf(Slope)) With {.BaseOverride = NameOf(SlopeValue),
                                                                                                    .Col0Color = Brushes.Bisque,
                                                                                                    .SetVisibility = Function(x) x.SlopeVisible}

        EHt_Validation = True
        ' The tooltip is built a single time here, and BetaWarning is interpolated into it now.
        ' Later changes to BetaWarning therefore do not reach the three eave-height entries that
        ' reuse this text.
        ToolTipEHt = $"Enter the eave height, which is the distance from the bottom of the building to the eave. If there is an overhang with a soffit, then the elevation is taken to the bottom of the soffit.  If there is an overhang without a soffit, or no overhang at all, then the eave is measured at the location where the roof intersects the wall.  Refer to the overhang sketch for more reference. If building is elevated above grade, use the bottom of the building as the lower reference point rather than grade.{BetaWarning}"

        ' EHtUI is hidden exactly when IsCustomRoof is true, and EHtNegY and EHtPosY are shown
        ' exactly then. A normal roof therefore shows one eave height, and a custom roof shows one
        ' eave height per side of the ridge.
        EHtUI = New UIEntry(Me, NameOf(Eht), UITypes.Number, Unit.Length.Ft_m_3places, Html.Subscript("E", "Ht"),
                                                            $"{ToolTipEHt}", NameOf(EhtUI)) With {.Description = "Eave Height",
                                                                                                  .Col0Color = Brushes.Bisque,
                                                                                                  .SetVisibility = Function(x As EnclosedRoofTypeBase) Not x.IsCustomRoof}
        ' The custom-roof flag starts off. The checkbox stores its value in IsCustomRoofVal, which
        ' is named by a literal string rather than NameOf, so the compiler will not catch a rename
        ' of that member.
        _IsCustomRoofVal = False
        ' The enable lambda ignores its x argument and reads only Flags.Wind.CustomRoof. Its
        ' tooltip is re-read from IsCustomRoofToolTip through SetToolTip each time, not fixed at
        ' construction.
        IsCustomRoofUnits = New Units.Boolean(Me, "IsCust", "Custom Roof", IsCustomRoofToolTip, NameOf(IsCustomRoofUnits)) With {.BaseOverride = "IsCustomRoofVal",
                                                                                                                             .SetEnable = Function(x As EnclosedRoofTypeBase) Flags.Wind.CustomRoof,
                                                                                                                             .SetToolTip = Function(x As EnclosedRoofTypeBase) x.IsCustomRoofToolTip}

        ' SlopePosY and PitchPosY both have SlopePosYVal as BaseOverride, so they edit one stored
        ' angle, and changing either changes the other. The pitch entry differs only by
        ' SetDefaultPitch and its symbol. Both are shown only for a custom roof.
        SlopePosY = New Angular(Me, Html.Subscript("θ", "+y"), "Roof Slope in +Y direction", Nothing, PublicConst.Sign.Any, NameOf(SlopePosY)) With {.BaseOverride = NameOf(SlopePosYVal),
                                                                                                                                                                                                     .ToolTip = "Slope of the roof on the +Y side of the ridge",
                                                                                                                                                                                                     .Col0Color = Brushes.LightGreen,
                                                                                                                                                                                                     .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof}


        ' PitchPosY shares the +Y backing value with SlopePosY. Like all +Y inputs it uses the
        ' LightGreen column colour, while -Y inputs use Bisque.
        PitchPosY = New Angular(Me, Html.Subscript("P", "+y"), "Roof Pitch in +Y direction", Nothing, PublicConst.Sign.Any, NameOf(PitchPosY)) With {.BaseOverride = NameOf(SlopePosYVal),
                                                                                                                                                                                                .ToolTip = "Pitch of the roof on the +Y side of the ridge",
                                                                                                                                                                                                .Col0Color = Brushes.LightGreen,
                                                                                                                                                                                                .SetDefaultPitch = True,
                                                                                                                                                                                                .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof}

        ' SlopeNegY and PitchNegY pair up on the -Y side through the shared SlopeNegYVal backing
        ' value, mirroring the +Y pair above.
        SlopeNegY = New Angular(Me, Html.Subscript("θ", "-y"), "Roof Slope in -Y direction", Nothing, PublicConst.Sign.Any, NameOf(SlopeNegY)) With {.BaseOverride = NameOf(SlopeNegYVal),
                                                                                                                                                                                               .ToolTip = "Slope of the roof on the -Y side of the ridge",
                                                                                                                                                                                               .Col0Color = Brushes.Bisque,
                                                                                                                                                                                               .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof}


        PitchNegY = New Angular(Me, Html.Subscript("P", "-y"), "Roof Pitch in -Y direction", Nothing, PublicConst.Sign.Any, NameOf(PitchNegY)) With {.BaseOverride = NameOf(SlopeNegYVal),
                                                                                                                                                                                          .ToolTip = "Pitch of the roof on the -Y side of the ridge",
                                                                                                                                                                                          .Col0Color = Brushes.Bisque,
                                                                                                                                                                                          .SetDefaultPitch = True,
                                                                                                                                                                                          .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof}

        ' RidgeOffset backs onto "Roff" by literal name, not NameOf. PublicConst.Sign.Any lets the
        ' ridge move to either side of the centre line. Like the per-side slopes, it is visible
        ' only for a custom roof.
        RidgeOffset = New Length(Me, Html.Subscript("R", "off"), "Ridge Offset", "Offset of the ridge from the center line. By default this would be zero, meaning that the roof is symmetrical and has the same slope on both sides of the ridge. If the ridge offset is non-zero then the roof slope could be different on each side of the ridge.", PublicConst.Sign.Any, NameOf(RidgeOffset)) With {.BaseOverride = "Roff",
                                                                                                                                                                                                                                                                                                                     .SetDefaultFeetMeters = True,
                                                                                                                                                                                                                                                                                                                     .Col0Color = Brushes.LightCyan,
                                                                                                                                                                                                                                                                                                                     .SetVisibility = Function(x) x.IsCustomRoof}


        ' EHtNegY and EHtPosY take their tooltip from ToolTipEHt and store their values under the
        ' literal names EHtNegYVal and EHtPosYVal. They show only for a custom roof, in place of
        ' EHtUI.
        EHtNegY = New Length(Me, Html.Subscript("E", "Ht-y"), "Eave Height on -Y Wall",$"{ToolTipEHt}", parameter:=NameOf(EHtNegY)) With {.Col0Color = Brushes.Bisque,
                                                                                                                                              .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof,
                                                                                                                                              .SetDefaultFeetMeters = True,
                                                                                                                                              .BaseOverride = "EHtNegYVal"}

        EHtPosY = New Length(Me, Html.Subscript("E", "Ht+y"), "Eave Height on +Y Wall",$"{ToolTipEHt}", parameter:=NameOf(EHtPosY)) With {.Col0Color = Brushes.LightGreen,
                                                                                                                                              .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsCustomRoof,
                                                                                                                                              .SetDefaultFeetMeters = True,
                                                                                                                                              .BaseOverride = "EHtPosYVal"}

        ' RHtUI has no visibility lambda, so the ridge-height entry stays on screen for both
        ' normal and custom roofs.
        RHt_Validation = True
        RHtUI = New UIEntry(Me, NameOf(RHt), UITypes.Number, Unit.Length.Ft_m_3places, Html.Subscript("R", "Ht"),
                                                            "Enter the height from the bottom of the building to the top of the ridge.  The roof slope will be calculated automatically. If building is elevated above grade, use the bottom of the building as the lower reference point rather than grade.", NameOf(RHtUI)) With {.Description = "Ridge Height",
                                                                                                                                                                                                                                                  .Col0Color = Brushes.Bisque}

        ' The flat-width entry has validation turned off and no visibility rule, so it is always
        ' listed.
        F_W_Validate = False
        F_W = New Length(Me, NameOf(F_W), "Flat Width of Roof", "The width of the flat section on the top of the roof.", parameter:=NameOf(F_W)) With {.Col0Color = Brushes.LightCyan,
                                                                                             .SetDefaultFeetMeters = True}

        ' W is disabled while IsMulti is true. Its tooltip is chosen on each call: a roof named
        ' MultiGabled or Stepped gets the "calculated automatically" text, and any other roof gets
        ' the entry instructions. Writes go through W_BaseOverrideSet, while reads use the normal
        ' path.
        W_Validation = True
        W = New Length(Me, "W", "Building Width", "", parameter:=NameOf(W)) With {.Col0Color = Brushes.LightCyan,
                                                                            .SetToolTip = Function(x As EnclosedRoofTypeBase) If(x.RoofTypeName.In({"MultiGabled", "Stepped"}), "The overall width of the building including all modules which is automatically calculated.", "Enter the width of the building, if there is a roof with a ridge then the width is the length perpendicular to the ridge."),
                                                                            .SetEnable = Function(x As EnclosedRoofTypeBase) Not x.IsMulti,
                                                                            .BaseOverrideSet = AddressOf W_BaseOverrideSet,
                                                                            .SetDefaultFeetMeters = True}


        ' Wmodule and Nmodule are visible only while IsMulti is true, the same condition that
        ' disables W. In multi-module mode the user edits the module width and count instead of
        ' the overall width.
        Wmodule = New Length(Me, Html.Subscript("W", "mod"), "Module Width", "Width of a single module in the direction perpendicular to the ridge.", parameter:=NameOf(Wmodule)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsMulti,
                                                                                                                                                       .Col0Color = Brushes.LightCyan,
                                                                                                                                                       .SetDefaultFeetMeters = True}


        Nmodule = New Units.Integer(Me, Html.Subscript("N", "mod"), "Number of Modules", "The building is comprised of two (2) or more repeating modules. Enter the number of modules to be considered.", parameter:=NameOf(Nmodule)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsMulti,
                                                                                                                                                              .Col0Color = Brushes.LightCyan}


        ' L has validation enabled and no visibility or enable rule, so the building length can
        ' always be edited.
        L_Validation = True
        L = New Length(Me, "L", "Building Length", "Enter the length of the building, if there is a roof with a ridge then the length is the length along the ridge.", parameter:=NameOf(L)) With {.Col0Color = Brushes.LightCyan,
                                                                                                         .SetDefaultFeetMeters = True}

        ' The overhang collection is created before the OH button, so the instance owns a
        ' collection from the start. OHUI holds no value of its own; clicking it runs OHClick.
        _Overhang_Col = New ClsOverhang_Collection
        OHUI = New UIButton(Me, "OH", "OH", "Click the button to select the type of roof to wall intersection, and the overhang (If applicable).", NameOf(OHUI)) With {.Description = "Overhang Configuration",
                                                                                                                                                 .ClickMethod = AddressOf OHClick}

        
        ' Parapet must exist before ParapetHt is used, because the ParapetHt getter and setter
        ' dereference x.Parapet. If Parapet were Nothing, those calls would throw a
        ' NullReferenceException.
        Parapet = new ClsParapet
        ParapetBtnUI = New UIButton(Me, "ParapetBtn", "Par", "Click the button to enter the parapet parameters, if applicable.", NameOf(ParapetBtnUI)) With {.Description = "Parapet",
                                                                                                                       .ClickMethod = AddressOf ParapetBtnClick,
                                                                                                                       .SetVisibility = Function(x As EnclosedRoofTypeBase) x.ParapetVisible}

        ' The base value is Parapet_Ht times 12, and writing divides by 12, so a round trip
        ' returns the same Parapet_Ht. For example, Parapet_Ht = 3 reads back as 36, and writing
        ' 36 stores 3. The entry shows while IsParapet is true, while the button above follows
        ' ParapetVisible.
        ParapetHt = New Length(Me, Html.Subscript("P", "ht"), "Parapet Height", "The height of the parapet, which is changed by clicking the Parapet button. The parapet height is measured relative to the eave height of the building, and should be tall enough that it is ≥ the ridge height of the roof.", PublicConst.Sign.Any, NameOf(ParapetHt)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsParapet,
                                                                                                                                                                                      .SetDefaultFeetMeters = True,
                                                                                                                                                                                      .BaseOverrideGet =  Function(x As EnclosedRoofTypeBase) x.Parapet.Parapet_Ht * 12,
                                                                                                                                                                                      .BaseOverrideSet =  Sub(x As EnclosedRoofTypeBase, value As Double) x.Parapet.Parapet_Ht = value / 12}

        ' Htover gates HtmanUI through CBool. When the box is unchecked, the manual mean-height
        ' entry stays visible but is disabled.
        Htover = New Units.Boolean(Me, Html.Subscript("HT", "over"), "Override Mean Roof Height", "Check this option to override the mean roof heights which are normally automatically calculated by the software.  When unchecked, the mean roof height is automatically calculated.", NameOf(Htover)) With {.Col0Color = Brushes.LightCoral}


        HtmanUI = New UIEntry(Me, NameOf(Htman), UITypes.Number, Unit.Length.Ft_m_3places, Html.Subscript("Ht", "man"),
                                                      "Only enter a value if you wish to override the mean roof height that is automatically calculated by the software.   This option would be used if the building is unique and the automatic mean height calculations doesn't accurately represent the building.  Enter 0 if the automatic calculation.", NameOf(HtmanUI)) With {.Description = "Mean Roof Height",
                                                                                                                                                                                                                                                                 .SetEnable = Function(x As EnclosedRoofTypeBase) CBool(x.Htover),
                                                                                                                                                                                                                                                                 .Col0Color = Brushes.LightCoral}

        ' RAover gates RAmanUI more strictly than Htover gates HtmanUI: the manual roof area is
        ' both disabled and hidden while the box is unchecked.
        RAover = New Units.Boolean(Me, Html.Subscript("RA", "over"), "Override Roof Area", "Check this option to override the roof area which are automatically calculated by the software.  When unchecked, the roof area is automatically calculated. This value is ONLY used for the reduction factor calculated in Ch 27 for MWFRS calculations.", NameOf(RAover)) With {.Col0Color = Brushes.LightGray}


        RAmanUI = New UIEntry(Me, NameOf(RAman), UITypes.Number, Unit.Area.Ft_m_2place, Html.Subscript("RA", "man"),
                                                        "Only enter a value if you wish to override the roof area that is automatically calculated.  Enter 0 to to use the automatically calculated value.", NameOf(RAmanUI)) With {.Description = "Manual Roof Area",
                                                                                                                                                                                                                                  .SetEnable = Function(x As EnclosedRoofTypeBase) CBool(x.RAover),
                                                                                                                                                                                                                                  .Col0Color = Brushes.LightGray,
                                                                                                                                                                                                                                  .SetVisibility = Function(x As EnclosedRoofTypeBase) CBool(x.RAover)}

        ' GCPi is assigned first because its text is interpolated into the symbols, descriptions
        ' and tooltips of both GCPi entries. Subscripting an empty base with "_o" or "_m" appends
        ' only the subscript.
        GCPi = Html.Subscript("GC", "pi")
        GCPiOverride = New Units.Boolean(Me, $"{GCPi}{Html.Subscript("", "_o")}", $"Override {GCPi} value", $"Check to override the automatically calculated value for {GCPi}.  Uncheck to use the value as determined by the ASCE 7 standard. The user is advised to only use this option if they are aware of the risks.", NameOf(GCPiOverride)) With {.Col0Color = Brushes.DarkOliveGreen}


        ' The manual GCPi entry appears only while GCPiOverride converts to True. It has no enable
        ' rule, so whenever it is shown it can be edited.
        GCPiManUI = New UIEntry(Me, NameOf(GCPiMan), UITypes.Number, Unit.None.Places3, $"{GCPi}{Html.Subscript("", "_m")}", $"Manually enter the value that is to be used for {GCPi}. The calculations will be performed for positive and negative values of the value entered.", NameOf(GCPiManUI)) With {.Description = $"Manually Entered {GCPi}",
                                                                                                                                                                                                                                                                                              .SetVisibility = Function(x As EnclosedRoofTypeBase) CBool(x.GCPiOverride),
                                                                                                                                                                                                                                                                                              .Col0Color = Brushes.DarkOliveGreen}

        ' Vi reads and writes ASCE.Standard.Building.Vi in cubic inches rather than a backing
        ' value of x, since the lambdas never use their x argument. It is shown only while
        ' PartiallyEnclosedVisibility is true, and displays in cubic feet or cubic meters by
        ' default.
        Vi = New Volume(Me, NameOf(Vi), "Unpartitioned Internal Volume", "The total unpartitioned volume of the building.", parameter:=NameOf(Vi)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.PartiallyEnclosedVisibility,
                                                                                                 .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) ASCE.Standard.Building.Vi.CubicInches,
                                                                                                 .BaseOverrideSet = Sub(x As EnclosedRoofTypeBase, value As Double) ASCE.Standard.Building.Vi.CubicInches.Value = value,
                                                                                                 .SetDefaultImperial = "Cubic Feet", .SetDefaultMetric = "Cubic Meters"}

        ' Aog keeps its value in ASCE.Standard.Building.Aog in square inches, the same way Vi
        ' does. It appears under the same partially-enclosed visibility rule.
        Aog = New Area(Me, NameOf(Aog), "Total Opening Area", "The total area of openings in the building envelope (Walls and Roof)", parameter:=NameOf(Aog)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.PartiallyEnclosedVisibility,
                                                                                                                .SetDefaultFeetMeters = True,
                                                                                                                .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) ASCE.Standard.Building.Aog.SquareInches,
                                                                                                                .BaseOverrideSet = Sub(x As EnclosedRoofTypeBase, value As Double) ASCE.Standard.Building.Aog.SquareInches.Value = value}

        ' RiUI is bound by name to Ri and shares the partially-enclosed visibility rule.
        RiUI = New UIEntry(Me, NameOf(Ri), UITypes.Number, Unit.None.Places3, NameOf(Ri), $"Reduction factor calculated from ASCE 7-16 Eqn 26.13-1", NameOf(RiUI)) With {.Description = "Reduction Factor",
                                                                                                                                                         .SetVisibility = Function(x As EnclosedRoofTypeBase) x.PartiallyEnclosedVisibility}

        ' Zi stores its value in ZiValue. Per its tooltip, entering 0 makes the software use the
        ' mean roof height instead.
        Zi = New Length(Me, Html.Subscript("z", "i"), "Highest Opening Elevation", "This is used to calculate qi (Internal pressure) for partially enclosed buildings, which is sometimes needed for the C&C pressure calculation.  Enter 0 in order to have the software conservatively use the mean roof height 'h'.", parameter:=NameOf(Zi)) With {.BaseOverride = NameOf(ZiValue),
                                                                                                                                                                                                                                                                                                     .SetDefaultFeetMeters = True}

        ' The building starts as not elevated. IsElevatedUI stores into IsElevated, which in turn
        ' controls whether Helev, the type dropdown and the stilt or area inputs are shown.
        _IsElevated = False
        IsElevatedUI = New Units.Boolean(Me, "IsElev", "Building is Elevated", "Check if the Building is Elevated above Grade, such as a building on stilts.", NameOf(IsElevatedUI)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevatedVisible,
                                                                                                                                                                        .BaseOverride = NameOf(IsElevated)}

        ' Helev is shown only while IsElevated is true and stores its value in Helev_Value. It is
        ' the height factor in every projected-area getter below.
        Helev = New Length(Me, Html.Subscript("H", "elev"), "Elevated Structure Height", "The height of the elevated structure. For example, if the floor of the building is 10 ft above grade then enter a value of 10 ft.", parameter:=NameOf(Helev)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated,
                                                                                                                                                                                                                                                                 .BaseOverride = NameOf(Helev_Value),
                                                                                                                                                                                                                                .SetDefaultImperial = "Feet",
                                                                                                                                                                                                                                .SetDefaultMetric = "Meters"}


        ' These two strings must match the literals compared below: "Stilts" in the area getters
        ' and descriptions, and "Manual" in their visibility rules. Any other value hides the
        ' manual area entries and makes each getter return its stored value.
        _ElevatedTypeList = {"Stilts", "Manual"}
        _ElevatedType = "Stilts"
        
        ' The dropdown takes its items from ElevatedTypeList by name and writes the chosen string
        ' to ElevatedType. It is shown only while the building is elevated.
        ElevatedTypeUI = new UIDropDown(Me, NameOf(ElevatedType),Html.Subscript("E", "Type"),"The type of elevated structure that is going to be defined. The designer can either enter 'Stilts' if the structure is elevated on stilts or piers, or the user can specify 'Manual' if they wish to manually specify the percentages of area blocked under the building.",NameOf(ElevatedTypeUI)) with {
            .Description = "Elevated Structure Type",
            .BindItemSource = nameof(ElevatedTypeList),
            .SetVisibility = function(x As EnclosedRoofTypeBase) x.IsElevated
        }

        ' Nx and Ny are stilt counts that allow any sign. Like Wx and Wy they are visible only
        ' while StiltsVisible is true, and they feed every Stilts-mode area product.
        Nx = New Units.Integer(Me, Html.Subscript("N", "x"), "# of Stilts Along Ridge", "The number of stilts along the ridge of the building, which would coincide with the 'X' direction in the graphical display.", PublicConst.Sign.Any, NameOf(Nx)) With {.SetVisibility =  Function(x As EnclosedRoofTypeBase) x.StiltsVisible}
        Ny = New Units.Integer(Me, Html.Subscript("N", "y"), "# of Stilts Normal to Ridge", "The number of stilts normal to the ridge of the building, which would coincide with the 'Y' direction in the graphical display.", PublicConst.Sign.Any, NameOf(Ny)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.StiltsVisible}

        Wx = New Length(Me, Html.Subscript("W", "x"), "Stilt Width Along Ridge", "The width of a single stilt in the direction along the ridge of the building, which would coincide with the 'X' direction in the graphical display.", parameter:=NameOf(Wx)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.StiltsVisible}

        Wy = New Length(Me, Html.Subscript("W", "y"), "Stilt Width Normal to Ridge", "The width of a single stilt in the direction normal to the ridge of the building, which would coincide with the 'Y' direction in the graphical display.", parameter:=NameOf(Wy)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.StiltsVisible}

        ' In Stilts mode on an elevated building, Ap is computed as Nx·Ny·Wx·Wy in square inches.
        ' For example, a 4×4 grid of 18 in stilts gives 16·18·18 = 5184 in² (36 ft²). Otherwise
        ' the getter returns Ap's own stored NativeValue. The entry is visible only for Manual, so
        ' computed values are never typed over.
        Ap = New Area(Me, Html.Subscript("A", "p"), "", "The sum of the cross-sectional areas of the supporting structural elements and any enclosed or parti" &
"ally enclosed spaces beneath the building, as seen in a horizontal cross-section through the space under the build" &
"ing. If the 'Stilts' option is selected, this is automatically calculated", parameter:=NameOf(Ap)) With {.SetDescription = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), $"Plan cross sectional area: {x.Nx}•{x.Ny}•{x.Wx}•{x.Wy}", "Plan cross sectional area"),
                                                                                                           .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated AndAlso  x.ElevatedType = "Manual",
                                                                                                           .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}) AndAlso x.IsElevated, x.Nx.All*x.Ny.All*x.Wx.Inches*x.Wy.Inches,x.Ap.NativeValue)}

        ' Unlike Ap, the Stilts branch here does not check IsElevated. Apxz is Nx·Wx·Helev: with
        ' the default 4 stilts of 18 in and Helev = 120 in, 4·18·120 = 8640 in² (60 ft²). The
        ' tooltip formula captures the current text of Nx, Wx and Helev at construction.
        Apxz = New Area(Me, Html.Subscript("A", "pxz"), "Proj Area Norm to Ridge", $"The sum of the areas of the supporting structural elements and any enclosed, partially enclosed or partially open spaces, as projected onto a vertical plane normal to the wind direction normal to the ridge (xz plane). If the 'Stilts' option is selected, this is automatically calculated as {Nx}•{Wx}•{Helev}", parameter:=NameOf(Apxz)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated AndAlso  x.ElevatedType = "Manual",
                                                                                                                                                                                                                                                                         .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), x.Nx.All*x.Wx.Inches*x.Helev.Inches,x.Apxz.NativeValue)}

        ' Apyz mirrors Apxz for wind along the ridge, using Ny and Wy. For example, with the
        ' defaults and Helev = 120 in, it is 4·18·120 = 8640 in².
        Apyz = New Area(Me, Html.Subscript("A", "pyz"), "Proj Area Along Ridge", $"The sum of the areas of the supporting structural elements and any enclosed, partially enclosed or partially open spaces, as projected onto a vertical plane normal to the wind direction along the ridge (yz plane). If the 'Stilts' option is selected, this is automatically calculated as {Ny}•{Wy}•{Helev}", parameter:=NameOf(Apyz)) With {.SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated AndAlso  x.ElevatedType = "Manual",
                                                                                                                                                                                                                                                                         .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), x.Ny.All*x.Wy.Inches*x.Helev.Inches,x.Apyz.NativeValue)}

        ' Asxz counts every stilt, not one row: Nx·Ny·Wx·Helev. With the defaults and Helev = 120
        ' in, that is 16·18·120 = 34560 in² (240 ft²). The description shows the formula only in
        ' Stilts mode.
        Asxz = New Area(Me, Html.Subscript("A", "sxz"), "", "The projected area of all structural elements below the elevated building perpendicular to the win" &
"d direction, neglecting potential shielding. If the 'Stilts' option is selected, this is automatically calculated",
                                               parameter:=NameOf(Asxz)) With {.SetDescription = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), $"Projected Area of Struc Elements: {x.Nx}•{x.Ny}•{x.Wx}•{x.Helev}", "Projected XZ Area of Struc Elements"),
                                                                                 .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated AndAlso  x.ElevatedType = "Manual",
                                                                                 .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), x.Nx.All*x.Ny.All*x.Wx.Inches*x.Helev.Inches,x.Asxz.NativeValue)}

        ' Asyz is the same product with Wy in place of Wx. The defaults give the same 34560 in²
        ' while Wx and Wy are both 18 in.
        Asyz = New Area(Me, Html.Subscript("A", "syz"), "", "The projected area of all structural elements below the elevated building perpendicular to the win" &
"d direction, neglecting potential shielding. If the 'Stilts' option is selected, this is automatically calculated",
                                               parameter:=NameOf(Asyz)) With {.SetDescription = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), $"Projected Area of Struc Elements: {x.Nx}•{x.Ny}•{x.Wy}•{x.Helev}", "Projected YZ Area of Struc Elements"),
                                                                                 .SetVisibility = Function(x As EnclosedRoofTypeBase) x.IsElevated AndAlso  x.ElevatedType = "Manual",
                                                                                 .BaseOverrideGet = Function(x As EnclosedRoofTypeBase) If(x.ElevatedType.In({"Stilts"}), x.Nx.All*x.Ny.All*x.Wy.Inches*x.Helev.Inches,x.Asyz.NativeValue)}

        ' HelpText is set before HelpButtonUI because the button's tooltip and description
        ' interpolate it at construction.
        HelpText = "Building Roof Type"
        HelpButtonUI = New UIButton(Me, "HelpButton", "Help", $"Click to obtain help on how to enter {HelpText}.", NameOf(HelpButtonUI)) With {.Description = $"Help on {HelpText}",
                                                                                                                             .ClickMethod = AddressOf HelpButtonClick}
        ' The field is written directly, bypassing the property, so validation across roof types
        ' is off while the defaults below are stored.
        _DisableValidationAllRoofTypes = True
    
        Header = "Enclosed Building Roof"
        TransverseFramesAllowed = true
        _ElevatedType = "Stilts"
        ' The stilt defaults write straight to the unit objects' backing values: a 4×4 grid of 18
        ' in by 18 in stilts. These feed the Stilts-mode area getters.
        _Nx.All.Value = 4
        _Ny.All.Value = 4
        _Wx.Inches.Value = 18
        _Wy.Inches.Value = 18
        ' Validation is re-enabled through the property rather than the field. This is the only
        ' one of the two assignments that runs the property setter, and it does so after all
        ' defaults are in place.
        DisableValidationAllRoofTypes = False
    End Sub
End Class
