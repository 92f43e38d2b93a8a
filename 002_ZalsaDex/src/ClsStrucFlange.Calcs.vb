' Structural checks for a bolted stack flange splice, together with its constructor and input
' validation. The constructor builds every input entry (header, tooltip, enable rules, linked
' diameters), applies unit-system defaults and runs Validate, which cross-checks bolt spacing,
' weld sizes and the margins around bolt holes. Calculations first stores the riser elements,
' configuration, member end forces, load combination and ASD flag it is given. It then calls a
' chain of small functions for each result: loads per bolt, preload, bolt tension and shear, weld
' stress, required flange thickness (prying or gusset method), gusset buckling and shell local
' stress. Most of these functions cache their result in an underscore field, so Initialize must
' clear those fields and the context must be set before any of them runs. Each unity ratio is also
' recorded in the worst-case collection while the report is built.
Imports System.Math
Imports System.Windows
Imports System.Windows.Media

Imports ZalsaDex.General.CollectionExtensions

Partial Public Class ClsStrucFlange

    ''' <summary>
    ''' Symbol for the required flange thickness, built once in the constructor so that Treqd,
    ''' Treqd_pry and the Alphap description all show the same subscripted name.
    ''' </summary>
    Private TreqdName As String

    ''' <summary>
    ''' Each underscore field below caches the object built by the function of the same name;
    ''' Nothing means "not yet computed for this load case". Initialize sets them all back to
    ''' Nothing, so a field left out of Initialize would carry the previous load case's value into
    ''' the next one.
    ''' </summary>
    Private _S As Units.Force
    Private _V As Units.Force
    Private _M As Units.Moment
    Private _P As Units.Force
    Private _Tr As Units.Moment
    Private _Fyf As Units.Stress
    Private _Ef As Units.Stress
    Private _Fbwp As Units.Stress
    Private _Fbsp As Units.Stress
    Private _Fby As Units.Stress
    Private _Fu As Units.Stress
    Private _Eb As Units.Stress
    Private _Abolt As Units.Area
    Private _Aroot As Units.Area
    Private _Bolt As ClsBolt
    ''' <summary>
    ''' The preload, prying and alpha-prime caches are also cleared in the constructor, before
    ''' Initialize has ever run.
    ''' </summary>
    Private _Fmin As Parameter
    Private _Fact As Units.Force
    Private _URPreload As Parameter
    Private _Fb As Units.Force
    Private _Fballow As Units.Force
    Private _Ft As Units.Stress
    Private _URtens As Parameter
    Private _Fi As Units.Force
    Private _Tb As Parameter
    Private _Sh As Units.Force
    Private _Fv As Units.Stress
    Private _frv As Units.Stress
    Private _Sallow As Units.Force
    Private _URshear As Parameter
    Private _Fys As Units.Stress
    Private _Km As Units.UniformForce
    Private _Kb As Units.UniformForce
    Private _CC As Parameter
    Private _Ln As Units.Length
    Private _Lg As Units.Length
    Private _Delta As Parameter
    Private _Bp As Units.Length
    Private _Rho As Parameter
    Private _Beta As Parameter
    Private _Alphap As Parameter
    Private _Tc As Units.Length
    Private _Alpha As Parameter
    Private _Q As Units.Force
    Private _Theta As Units.Angular
    Private _Phi As Units.Angular
    Private _Gamma As Units.Angular
    Private _C As Units.Length
    Private _Wg As Units.Length
    Private _Ag As Units.Area
    Private _Sg As Units.Volume
    Private _Ig As Units.MomOfInertia
    Private _Lgus As Units.Length
    Private _rg As Units.Length
    Private _es As Units.Length
    Private _ecc As Units.Length
    Private _Slend As Units.Dimensionless
    Private _Force As Units.Force
    Private _fga As Units.Stress
    Private _Faallow As Units.Stress
    Private _fgb As Units.Stress
    Private _Tg_reqd As Units.Length
    Private _URgus As Parameter
    Private _B As Units.Length
    Private _Pgus As Units.Force
    Private _Prad As Units.Force
    Private _Sgus As Units.Length
    Private _Srad As Units.Length

    ''' <summary>
    ''' Riser elements directly above and below the flange. Ts takes the thinner wall of the two and
    ''' Fys the lower hot yield stress, so both must be assigned (Calculations does this) before
    ''' those values are read.
    ''' </summary>
    Private Property RisElem_Above As ClsRisElem
    Private Property RisElem_Below As ClsRisElem
    Public Property RisMatls As ClsRisMatl_Collection
    Public Property Config As ClsConfig
    Public Property Chg_Viewport As ClsEntityChange_Collection

    ''' <summary>
    ''' Stack outside diameter found at the flange elevation and copied with this flange as parent
    ''' under the name "Dstack". Validate, NewFlange and UpdateStandardFlange all size the flange
    ''' from it.
    ''' </summary>
    Public ReadOnly Property Dstack() As Units.Length
        Get
            Return CType(FindOD(Elevation, 0).CopyTo(Me, "Dstack"), Units.Length)
        End Get
    End Property
    ''' <summary>
    ''' Stack wall thickness at the flange elevation, found the same way as Dstack; the inside-weld
    ''' checks in Validate are bounded by it.
    ''' </summary>
    Public ReadOnly Property Tstack() As Units.Length
        Get
            Return CType(FindThk(Elevation, False, 0).CopyTo(Me, "Tstack"), Units.Length)
        End Get
    End Property

    ''' <summary>
    ''' Builds every input entry with its header, tooltip and enable/visibility rules, then sets
    ''' unit-system defaults and validates once. FlangeOD and FlangeBCD are not stored directly:
    ''' each is derived from a radial distance, so they follow changes to the stack diameter.
    ''' </summary>
    Public Sub New()
        ' The standard-flange helper is given this flange as its parent before it is exposed
        ' through StandardFlange.
        Dim Fl As New ClsFlange
        Fl.Parent = Me
        StandardFlange = Fl

        StandardUI = New UIButton(_ParentUserInput:=Me,
                                  sourceProperty:=NameOf(StandardBtn),
                                  headerText:="Standard",
                                  toolTip:="Click to select a standard flange.  The plate flange are standard dimensions based upon the bolt diameter, and the other ANSI flanges standards are looked up from the selected standard. Please note that the data entered into this form is a 'snapshot' of the data in the flange selection, it doesn't dynamically update both sets of data to be identical.",
                                  memberName:=NameOf(StandardUI)) With
                                  {.Description = "Standard",
                                  .ClickMethod = AddressOf StandardClick,
                                  .SetEnable = Function(x As ClsStrucFlange) Not x.IsInsideStack}

        ElevUI = New UIEntry(_ParentUserInput:=Me,
                             sourceProperty:=NameOf(Elevation),
                             uiType:=PublicConst.UITypes.DoubleU,
                             unitType:=Unit.Elevation.Flex3,
                             headerText:=NameOf(Elevation),
                             toolTip:="Enter the elevation of the flange.  The reference point on the flange is the midpoint between the flange mating surfaces.",
                             memberName:=NameOf(ElevUI)) With
                                  {.Description = NameOf(Elevation)}

        ' FlangeOD is stored as an offset from the bolt circle. Setting it writes (Value - BCD)/2
        ' into RadialDistOD, and reading it returns 2·RadialDistOD + BCD. Example: BCD 30 in and
        ' OD 34 in store RadialDistOD = 2 in, and reading gives 2·2 + 30 = 34. A negative
        ' RadialDistOD (inside flange) gives an edge diameter smaller than the BCD.
        FlangeOD = New Units.Length(Me, Html.Subscript("D", "f"), "Flange Diameter", "If flange is Inside the stack, then specify the Flange Inside Diameter.  If the flange is outside of the stack then specify the Flange Outside Diameter.", PublicConst.Sign.UnSigned, NameOf(FlangeOD)) With
            {.HeaderColor = Brushes.LightSkyBlue,
             .Header = $"Flange{Environment.NewLine}Dia",
             .BaseOverrideSet = Sub(x As ClsStrucFlange, Value As Double)
                                    x.RadialDistOD.Inches.Value = (Value - x.FlangeBCD.Inches.Value) / 2
                                End Sub,
             .BaseOverrideGet = Function(x As ClsStrucFlange) x.RadialDistOD.Inches.Value * 2 + x.FlangeBCD.Inches.Value
            }

        ' Signed value: positive puts the flange edge outside the bolt circle, negative puts it
        ' inside. The header and description switch between OD and ID with IsInsideStack.
        RadialDistOD = New Units.Length(Me, Html.Subscript("R", "OD"), $"Radial Edge Dist: 0.5•({Html.Subscript("D", "o")}-{Html.Subscript("D", "BC")})", "Radial distance from Bolt Circle Diameter to the Edge (Inner or Outer) Diameter of Flange.", PublicConst.Sign.Signed, NameOf(RadialDistOD)) With
            {.HeaderColor = Brushes.LightSkyBlue,
             .SetHeader = Function(x As ClsStrucFlange) $"Radial Dist{Environment.NewLine}Bolt Circle{Environment.NewLine}To Flange {If(x.IsInsideStack, "ID", "OD")}",
             .SetDescription = Function(x As ClsStrucFlange) $"Radial Dist: BCD to Flange {If(x.IsInsideStack, "ID", "OD")}"
        }

        ' FlangeBCD is stored as an offset from the stack OD: RadialDistBC = (BCD - StackOD)/2.
        ' Example: StackOD 24 in and BCD 30 in store 3 in. Because FlangeOD is in turn built on
        ' the BCD, a change to the stack OD moves both diameters while the two radial distances
        ' stay fixed.
        FlangeBCD = New Units.Length(Me, Html.Subscript("D", "BC"), "Bolt Circle Diameter", "Bolt Circle Diameter of Flange.", PublicConst.Sign.UnSigned, NameOf(FlangeBCD)) With
            {.HeaderColor = Brushes.Bisque,
             .Header = $"Bolt{Environment.NewLine}Circle{Environment.NewLine}Dia",
             .BaseOverrideSet = Sub(x As ClsStrucFlange, Value As Double)
                                    x.RadialDistBC.Inches.Value = (Value - x.StackOD.Inches) / 2
                                End Sub,
             .BaseOverrideGet = Function(x As ClsStrucFlange) x.RadialDistBC.Inches.Value * 2 + x.StackOD.Inches
            }

        ' Read-only stack diameter taken from the riser dimensions at this elevation; it falls
        ' back to 0 when the riser or its dimensions are missing.
        Ds = New Units.Length(parent:=Me, Symbol:=Html.Subscript("D", "s"), Description:="Outer Diameter of Stack", parameter:="Ds") With
        {.BaseOverrideGet = Function(x As ClsStrucFlange) If(x.Riser?.Dims?.FindOD(Elevation, 0).Inches.Value, 0)
        }

        ' Governing shell thickness: the thinner of the elements above and below, using the
        ' corroded thickness when Config.Corroded is set. Config and both riser elements must be
        ' assigned before this is read.
        Ts = New Units.Length(parent:=Me, Symbol:=Html.Subscript("T", "s"), Description:="Thickness of Cylindrical Shell", parameter:="Ts") With
            {.BaseOverrideGet = Function(x As ClsStrucFlange) Math.Min(x._RisElem_Above.Thick(x.Config.Corroded), x._RisElem_Below.Thick(x.Config.Corroded))}

        ' Signed like RadialDistOD: positive places the bolt circle outside the stack OD, negative
        ' inside the stack.
        RadialDistBC = New Units.Length(Me, Html.Subscript("R", "BC"), "", "Radial distance from Bolt Circle Diameter to the (Inner or Outer) Diameter of Stack.", PublicConst.Sign.Signed, "RadialDistBC") With
            {.HeaderColor = Brushes.Bisque,
             .SetHeader = Function(x As ClsStrucFlange) $"Radial Dist{Environment.NewLine}Stack {If(x.IsInsideStack, "ID", "OD")} to{Environment.NewLine}Bolt Circle Dia",
             .SetDescription = Function(x As ClsStrucFlange) $"Radial Distance: Stack {If(x.IsInsideStack, "ID", "OD")} to Bolt Circle Dia"
        }

        ' Angle flag: it enables the Angle leg entry and, in Validate and WtFlange, adds the angle
        ' leg (one flange thickness) to the diameter and weight.
        IsAngle = New Units.Boolean(Me, "Angle", "Is Flange an Angle",
            "Check if the flange is being constructed from a structural angle member. This affects the weight calculated and the graphical representation of the flange.", "IsAngle")

        Angle = New Units.Length(Me, $"Angle{Environment.NewLine}Leg", "Vertical Angle Length",
         "The vertical leg dimension for the angle, which is the length of the angle attached to the cylindrical shell. The horizontal length is determined based upon the OD of the flange specified, with the length being (Flange OD - Stack OD)*0.5. This field is only entered when the Angle checkbox is checked.", PublicConst.Sign.UnSigned, "Angle") With
            {.Header = $"Angle{Environment.NewLine}Leg",
             .SetEnable = Function(x As ClsStrucFlange) x.IsAngle.Value
        }

        ' Flange thickness, used as the plate thickness in every thickness check and doubled as
        ' the bolt grip length in Kb and Km.
        Tf = New Units.Length(Me,
                              Html.Subscript("T", "f"),
                              "Flange Thickness",
                              "The thickness of the flange.  If a forged flange is being used then this is just the minimum thickness of the flange without any raised face or hub being considered.",
                              PublicConst.Sign.UnSigned,
                              "Tf") With
        {.Header = $"Flange{Environment.NewLine}Thk",
         .HeaderColor = Brushes.LightSkyBlue
        }

        ' Inside weld size. Validate keeps it between the lesser of 0.25 in and the stack
        ' thickness and the stack thickness itself. It also widens the keep-out zone around the
        ' bolt holes.
        Twi = New Units.Length(Me, Html.Subscript("T", "wi"), "Inside Fillet Weld Size", "Enter the size of the fillet weld on the inside of the flange.  This assumes a plate flange or slip-on flange is being used.  If a weld neck flange is used, then enter the thickness of the stack shell, since a full penetration weld is being used. The rules of ASME B31.3 Fig 328.5.2B are followed, which recommends that the inside weld be the lesser of the Stack wall thickness or 0.25 in [6 mm].", PublicConst.Sign.UnSigned, "Twi") With
            {.Header = "Inside" & Environment.NewLine & "Fillet" & Environment.NewLine & "Weld" & Environment.NewLine & "Size",
             .HeaderColor = Brushes.LightGoldenrodYellow
        }

        ' Outside fillet weld leg. Iw, Jw and Aw treat it as a ring at the weld diameter Dw.
        Two = New Units.Length(Me, Html.Subscript("T", "wo"), "Outside Fillet Weld Size", "Enter the size of the fillet weld on the Outside of the flange.  This assumes a plate flange or slip-on flange is being used.  If a weld neck flange is used, then enter the thickness of the stack shell, since a full penetration weld is being used. The rules of ASME B31.3 Fig 328.5.2B are followed, which recommends that the Outside weld be 1.4•Stack Wall Thickness", PublicConst.Sign.Signed, "Two") With
            {.Header = "Outside" & Environment.NewLine & "Fillet" & Environment.NewLine & "Weld" & Environment.NewLine & "Size",
             .HeaderColor = Brushes.LightGoldenrodYellow
        }

        Fw = New Units.Stress(Me, Html.Subscript("F", "w"), "Weld Ultimate Tensile Stress", "The ultimate tensile stress of the weld electrode.", PublicConst.Sign.UnSigned, "Fw") With
            {.HeaderColor = Brushes.LightGoldenrodYellow,
             .Header = "Weld" & Environment.NewLine & "Tensile" & Environment.NewLine & "Stress",
             .SetDefaultImperial = "KSI"
        }

        'Materials
        Matl_Flange = New ClsRisMatl

        MatlBtnUI = New UIButton(Me, "MaterialSpec", "Material" & Environment.NewLine & "Lookup",
                                 "Click to select the material for the flange from the material database.  If the material is not in the database, then the values can be manually entered on this screen.", "MatlBtnUI") With
                {.Description = "Material Lookup",
                 .ClickMethod = AddressOf MaterialClick}

        MatlBoltBtnUI = New UIButton(Me, "MatlBoltBtn", "Bolt" & Environment.NewLine & "Material" & Environment.NewLine & "Lookup",
                                     "Click to select the bolt material from the Material database.  If the desired bolt material is not in the Valretro database, then the properties of the bolt material can be entered manually.", "MatlBoltBtnUI") With
                {.Description = "Bolt Material Lookup",
                 .ClickMethod = AddressOf MatlBoltBtnClick,
                 .HeaderColor = Brushes.PaleTurquoise}

        ' The entry is bound to NboltValue, whose setter runs Validate on each change.
        NboltUI = New UIEntry(_ParentUserInput:=Me, sourceProperty:=NameOf(NboltValue), uiType:=PublicConst.UITypes.Integer, unitType:=Unit.Integer, headerText:="Number" & Environment.NewLine & "of Bolts",
                          toolTip:="Enter the number of bolts, which are typically a multiple of 4.", memberName:="NboltUI") With
            {.Description = "Number of Bolts",
             .HeaderColor = Brushes.PaleTurquoise}

        Dbolt = New Units.Length(Me, Html.Subscript("D", "bolt"), "Bolt Diameter", "Nominal bolt diameter.", PublicConst.Sign.UnSigned, NameOf(Dbolt)) With
                 {.Header = $"Bolt{Environment.NewLine}Dia",
                  .SetDefaultValue = Units.Length.From.Inches(0.75),
                  .HeaderColor = Brushes.PaleTurquoise
                 }

        ' Preload is entered as a percentage (75, not 0.75). Fi and Fact divide it by 100, and
        ' Validate flags values below 1.
        FpUI = New UIEntry(Me, NameOf(FpValue), PublicConst.UITypes.DoubleU, Unit.Percentage, "Bolt" & Environment.NewLine & "Pre-" & Environment.NewLine & "Load",
                                           "Enter the bolt pre-load, which Is entered As a percentage Of the proof stress.  A typical value Is 75% Of the proof stress, which would be entered As 75.  The pre-load serves the purpose Of reducing the cyclic load on the bolt And helps the bolt from a fatigue standpoint.  This method Is taken from Shigley Equation 8-18.", "FpUI") With
                 {.Description = "Bolt Pre-Load",
                  .HeaderColor = Brushes.PaleTurquoise}

        ' Thread friction factor; it is passed only to the bolt torque calculation in Tb.
        KUI = New UIEntry(Me, NameOf(KValue), PublicConst.UITypes.DoubleU, Unit.None.Places3, "K",
                                           "Coefficient Of friction For threads used To estimate the torque required To produce the desired bolt pre-load.  Some typical values are Non-plated black finish 0.3, Zinc-plated 0.2, Lubricated 0.18, Cadium-Plated 0.16, With Bowman Anti-seize 0.12, With Bowman-grip nuts 0.09.  In light Of better information, a value Of 0.2 Is typical.", "KUI") With
                 {.Description = "Bolt Thread Coefficient Of Friction",
                  .HeaderColor = Brushes.PaleTurquoise
                 }

        StraddleCenterlines = New Units.Boolean(Me, "Straddle", "Bolt Holes Straddle Centerlines",
                                                "Check To have the bolt holes straddle center lines (2 Hole), If unchecked holes will be On the centerline (1 Hole). This has no impact On the calculations, it's only used for the graphical representation.", "StraddleCenterlines") With
                     {.HeaderColor = Brushes.PaleTurquoise}

        ' Gusset flag. It switches the flange thickness method, drops the prying force Q from the
        ' bolt load, and enables the gusset dimension entries.
        IsGusset = New Units.Boolean(Me, "Gussets", "Are there Gussets?", "Check if there are gussets on the flange.", "IsGusset") With
            {.HeaderColor = Brushes.LightSalmon}

        Tg = New Units.Length(Me, Html.Subscript("T", "g"), "Gusset Thickness", "If there are gussets then this is the thickness of the gussets being used.", PublicConst.Sign.UnSigned, "Tg") With
        {.Header = "Gusset" & Environment.NewLine & "Thk",
         .SetEnable = Function(x As ClsStrucFlange) CBool(x.IsGusset),
         .SetDefaultValue = Units.Length.From.Inches(0),
         .HeaderColor = Brushes.LightSalmon
        }

        Hg = New Units.Length(Me, Html.Subscript("H", "g"), "Gusset Height", "If there are gussets then this is the thickness of the gussets being used.", PublicConst.Sign.UnSigned, "Hg") With
        {.Header = "Gusset" & Environment.NewLine & "Height",
         .SetEnable = Function(x As ClsStrucFlange) x.IsGusset.Value,
         .SetDefaultValue = Units.Length.From.Inches(0),
         .HeaderColor = Brushes.LightSalmon
        }

        ' Width of the flats at the top and bottom of the gusset. Theta, Phi and C use it to find
        ' the gusset's effective buckling width; zero gives a plain triangle.
        SFlat = New Units.Length(Me, Html.Subscript("S", "flat"), "Gusset Flat Width",
            "The width of the gusset flat that occurs at the top and bottom of the triangular gusset.  If the gusset has no flats, then enter zero.  ", PublicConst.Sign.Signed, "SFlat") With
        {.Header = "Gusset" & Environment.NewLine & "Flat" & Environment.NewLine & "Width",
         .SetEnable = Function(x As ClsStrucFlange) CBool(x.IsGusset),
         .SetDefaultValue = Units.Length.From.Inches(0),
         .HeaderColor = Brushes.LightSalmon
        }

        ' Switching sides flips the sign of both radial distances, so the bolt circle and flange
        ' edge move to the opposite side of the stack wall. The early return stops a repeated set
        ' from flipping them back. Example: StackOD 24 in, RadialDistBC 3 in gives BCD 30 outside;
        ' after switching inside it is -3 and the BCD becomes 18. Going inside also clears any
        ' standard flange specification.
        IsInsideStack = New Units.Boolean(Me, "Inside" & Environment.NewLine & "Stack", "Is Flange Inside Stack?", "Check this box if the flange is located on the inside of the stack rather than the outside.", "IsInsideStack") With {
            .BaseOverrideSet = Sub(x As ClsStrucFlange, Value As Boolean)
                                   If Value = x.IsInsideStack.NativeValue Then Return
                                   If Value Then
                                       If x.StandardFlange.Specification <> "None" Then x.StandardFlange.Specification = "None"
                                       If x.RadialDistBC.Inches.Value > 0 Then x.RadialDistBC.Inches.Value *= -1
                                       If x.RadialDistOD.Inches.Value > 0 Then x.RadialDistOD.Inches.Value *= -1
                                   Else
                                       If x.RadialDistBC.Inches.Value < 0 Then x.RadialDistBC.Inches.Value *= -1
                                       If x.RadialDistOD.Inches.Value < 0 Then x.RadialDistOD.Inches.Value *= -1
                                   End If
                               End Sub
        }

        FlangeDetailBtnVisible = Visibility.Visible
        FlangeDetailBtnUI = New UIButton(Me, NameOf(FlangeDetailBtn), "3D" & Environment.NewLine & "Model",
            "Click to view this flange in a detailed window with a 3D representation of the flange which can be viewed and/or printed/saved.", NameOf(FlangeDetailBtnUI)) With
                {.ClickMethod = AddressOf FlangeDetailBtnClick,
                 .HeaderColor = Brushes.PaleTurquoise,
                 .SetVisibility = Function(x As ClsStrucFlange) False
        }

        ' Stack OD read again from the current elevation on every access; the FlangeBCD getter
        ' builds on it, so elevation changes carry through to the flange diameters.
        StackOD = New Units.Length(Me, Html.Subscript("Stack", "OD"), "Stack Outside Diameter", "The outside diameter of the stack cylinder.", PublicConst.Sign.UnSigned, "StackOD") With
            {.BaseOverrideGet = Function(x As ClsStrucFlange) CType(FindOD(x.Elevation, 0), Parameter)}

        ' The weight, bolt-weight, gusset-weight and quantity entries are bound to read-only
        ' computed properties and only display them.
        WtFlangeUI = New UIEntry(Me, NameOf(WtFlange), PublicConst.UITypes.DoubleU,
            Unit.Weight.Lb_Kg.Places0, "Flange" & Environment.NewLine & "Weight", "", "WtFlangeUI") With {.Description = ""}
        WtBoltsUI = New UIEntry(Me, NameOf(WtBolts), PublicConst.UITypes.DoubleU,
            Unit.Weight.Lb_Kg.Places0, "Bolt" & Environment.NewLine & "Weight", "", "WtBoltsUI") With {.Description = ""}
        WtGussetsUI = New UIEntry(Me, NameOf(WtGussets), PublicConst.UITypes.DoubleU,
            Unit.Weight.Lb_Kg.Places0, "Gussets" & Environment.NewLine & "Weight", "", "WtGussetsUI") With {.Description = ""}
        FlangeQtyUI = New UIEntry(Me, NameOf(FlangeQty), PublicConst.UITypes.Integer,
            Unit.Integer, "Flange" & Environment.NewLine & "Quantity", "", "FlangeQtyUI") With {.Description = ""}

        ' Placeholder riser elements so Ts and Fys have objects to read before Calculations
        ' supplies the real ones.
        RisElem_Above = New ClsRisElem(Me)
        RisElem_Below = New ClsRisElem(Me)
        Chg_Viewport = New ClsEntityChange_Collection

        _Fmin = Nothing
        _Fact = Nothing
        _URPreload = Nothing
        _Alphap = Nothing
        _Q = Nothing

        TreqdName = Html.Subscript("T", "reqd")
        ' The default is evaluated once here from Wg and Tg at construction time. Initialize does
        ' not clear Ag1, so later calculations use their own cached Ag instead.
        Ag1 = New Units.Area(Me, Html.Subscript("A", "g"), $"Eff Area of Gusset: {Wg()}•{Tg}", parameter:="Ag1") With
            {.SetDefaultValue = Units.Area.From.SquareInches(Wg.Inches * Tg.Inches)}
        ' Effective shell height: 1.5 times the gusset height. Example: Hg 6 in gives Hge 9 in,
        ' which Treqdlo uses as the shell length that resists the gusset load.
        Hge = New Units.Length(Me, Html.Subscript("H", "ge"), $"Effective Gusset Height: 1.5•{Hg}", "If there are gussets then this is the thickness of the gussets being used.", PublicConst.Sign.UnSigned, "Hge") With
        {.Header = "Gusset" & Environment.NewLine & "Height",
         .SetEnable = Function(x As ClsStrucFlange) x.IsGusset.Value,
         .BaseOverrideGet = Function(x As ClsStrucFlange) x.Hg.Inches * 1.5,
         .HeaderColor = Brushes.LightSalmon
        }

        ' A new flange starts at the riser mid-height, truncated to a whole number. Example:
        ' RiserHt 101 gives elevation 50.
        Elevation = Int(RiserHt * 0.5)

        'Material
        Material = New ClsMaterial With {.Parent = Nothing}

        ' Defaults depend on the global unit setting; the metric branch still sets the weld
        ' electrode strength in psi.
        If UnitsGlobal = "ENGLISH" Then
            Dbolt.Inches.Value = 1
            Tf.Inches.Value = 1
            Twi.Inches.Value = 0
            Two.Inches.Value = 0.25
            Fw.PSI.Value = 60000
            Hg.Inches.Value = 6
            Tg.Inches.Value = 0.375
            SFlat.Inches.Value = 1
        Else
            Dbolt.Millimeters.Value = 25
            Fw.PSI.Value = 60000
            Tf.Millimeters.Value = 25
            Twi.Millimeters.Value = 0
            Two.Millimeters.Value = 6
            Hg.Millimeters.Value = 150
            Tg.Millimeters.Value = 10
            SFlat.Millimeters.Value = 25
        End If
        ' The property setter runs Validate, so the preload is the last default assigned before
        ' the validation state is set and Validate is called explicitly.
        FpValue = 75
        DisableValidation = False
        LayerElevation = "Elevations Struc Flanges"
        Validate()
    End Sub

    'Because flange size is not automatic it must be manually updated
    Public Sub NewFlange()
        ' Sizes a plate flange from the current stack diameter, stack thickness, inside weld and
        ' bolt diameter. The BCD is copied before the OD because the OD is stored relative to the
        ' BCD; in the other order the OD would shift when the BCD changed. Assigning NboltValue
        ' triggers Validate through its setter.
        Dim Flg As New ClsFlange("Plate Flange", Dstack.Inches, Tstack.Inches, Twi.Inches, Dbolt.Inches)
        FlangeBCD.Inches.Value = Flg.BCD.Inches
        FlangeOD.Inches.Value = Flg.OD.Inches
        Tf.Inches.Value = Flg.T.Inches
        NboltValue = CInt(Flg.NumBolts.Value)
        'Gussets
        IsGusset.Value = False
    End Sub

    ''' <summary>
    ''' Must run at the start of each Calculations call so every cached intermediate value is
    ''' rebuilt from that load case's forces and combination.
    ''' </summary>
    Private Sub Initialize()
        'Clear out variables that have no definition or that are intermediate calculated values
        _Wg = Nothing
        _Ag = Nothing 'Reset
        _Sg = Nothing
        _Ig = Nothing
        _Lgus = Nothing
        _rg = Nothing
        _Theta = Nothing
        _Phi = Nothing
        _Gamma = Nothing
        _C = Nothing
        _B = Nothing
        _es = Nothing
        _ecc = Nothing
        _Slend = Nothing
        _Force = Nothing
        _fga = Nothing
        _Faallow = Nothing
        _fgb = Nothing
        _Tg_reqd = Nothing
        _URgus = Nothing
        _Q = Nothing
        _Fmin = Nothing
        _Fact = Nothing
        _URPreload = Nothing
        _Alphap = Nothing
        _Tc = Nothing
        _Alpha = Nothing
        _Beta = Nothing
        _Rho = Nothing
        _Bp = Nothing
        _Delta = Nothing
        _Lg = Nothing
        _Ln = Nothing
        _CC = Nothing
        _Kb = Nothing
        _Km = Nothing
        _S = Nothing
        _V = Nothing
        _M = Nothing
        _P = Nothing
        _Pgus = Nothing
        _Prad = Nothing
        _Sgus = Nothing
        _Srad = Nothing
        _Tr = Nothing
        _Fyf = Nothing
        _Ef = Nothing
        _Fbwp = Nothing
        _Fbsp = Nothing
        _Fby = Nothing
        _Fu = Nothing
        _Eb = Nothing
        _Abolt = Nothing
        _Aroot = Nothing
        _Bolt = Nothing
        _Fb = Nothing
        _Fballow = Nothing
        _Ft = Nothing
        _URtens = Nothing
        _Fi = Nothing
        _Tb = Nothing
        _Sh = Nothing
        _Fv = Nothing
        _frv = Nothing
        _Sallow = Nothing
        _URshear = Nothing
        _Fys = Nothing

    End Sub

    ''' <summary>
    ''' DisableValidation is set on entry so that property setters which call Validate (bolt count,
    ''' preload, friction factor) return at once while this pass runs. It is released only at the
    ''' end.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Return
        DisableValidation = True
        Header = "Structural Flange"
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        ' The standard flange's own errors are merged under the Standard button only when
        ' ValidationGlobal is off.
        If Not ValidationGlobal Then GetErrors(StandardFlange, NameOf(StandardBtn), Header)

        'Basic dimension checks
        If IsGusset Then
            Tg.Inches.ValueMeets(">")
            Hg.Inches.ValueMeets(">")
            ' A gusset flat cannot be wider than the gusset height or the flange's radial
            ' projection beyond the stack. Example: Hg 6 in, FlangeOD 34 in, Dstack 24 in gives
            ' min(6, 5) = 5 in.
            Dim SFlatMax = Math.Min(_Hg.Inches, (FlangeOD.Inches - Dstack.Inches) * 0.5)
            SFlat.Inches.ValueMeets("<=", SFlatMax)
            SFlat.Inches.ValueMeets(">=")
            SFlat.Inches.ValueMeets(">=")
            'Validate gusset height
            If IsAngle Then Hg.Inches.ValueMeets("<=", Angle.Inches - Tf.Inches, "Ideally the gusset should be no higher than the top of the angle", True, True, 0.01)
        End If


        ' The preload is a percentage, so a fraction such as 0.75 fails this check.
        If _fpValue < 1 Then
            AddError(NameOf(FpValue), "The pre-load should be >= 1.  A typical value would be 75%, and that would be specified by entering '75' int his field. ", Header)
        End If
        Dbolt.Inches.AcceptableRange(0, 6, 0.5, 3)
        ' At least four bolts are required.
        ValueMeets(NameOf(NboltValue), NboltValue, ">=", 4, Unit.None.Places4, Header, "", True, False, 0.01)
        ' Divisibility test: NboltValue/4 is compared with its whole part within 0.01. Example: 12
        ' bolts give 3 against 3 and pass; 10 bolts give 2.5 against 2 and raise a warning.
        If Not ValretroFunctions.IsMatch(NboltValue / 4, Int(NboltValue / 4), 0.01) Then
            AddWarning(NameOf(NboltValue), "Typically number of bolts are divisible by 4", "")
        End If
        AcceptableRange(NameOf(KValue), KValue, 0, 1, 0.005, 0.8, Unit.None.Places3, Header, ">=", "<=", ">=", "<=")
        Twi.Inches.ValueMeets(">")
        ' The weld bounds apply only when both stack and flange thickness are positive. Example:
        ' Tstack 0.1875 in makes the lower bound min(0.25, 0.1875) = 0.1875, equal to the upper
        ' bound, so Twi must be 0.1875 in within tolerance.
        If Tstack.Inches > 0 AndAlso Tf.Inches > 0 Then
            Twi.Inches.ValueMeets(">=", Math.Min(0.25, Tstack.Inches), "Per ASME B31.3, it is recommended that the inside weld be the lesser of the stack thickness or 0.25 in [6 mm]", True, True, 0.01)
            Twi.Inches.ValueMeets("<=", Tstack.Inches, "Inside fillet can not be greater than the stack thickness or it will not fit.", True, True, 0.01)
        End If
        If IsAngle Then Angle.Inches.AcceptableRange(0, 20, 2, 8)
        Fw.PSI.ValueMeets(">")
        ' Under the listed stress codes the weld electrode strength is compared with 70,000 psi.
        If Codes() IsNot Nothing AndAlso Codes().Code_Stress.In({"STS21", "STS16"}) Then Fw.PSI.ValueMeets("=", 70000, $"ASME STS-1 references {Units.Stress.From.KSI(70).DisplayUnit} weld electrodes.", False, True, 5)

        'Other validations, especially cross checks that compare values.
        Tf.Inches.ValueMeets(">")
        ' Inside the stack the bolt circle must clear the stack wall, the inside weld and a margin
        ' plus half a hole on each side. Example: Dstack 24, Tstack 0.25, Dbolt 0.75 (hole
        ' 0.8125), Twi 0.25 give 24 - 0.5 - ((0.25 + 0.40625)·2 + 0.25) = 21.9375 in as the
        ' largest allowed BCD.
        If IsInsideStack Then
            ' Inside the stack, an angle leg takes up two flange thicknesses of diameter.
            Dim sstack = If(IsAngle, Dstack.Inches - 2 * Tf.Inches, Dstack.Inches) 'Stack Diameter available for flange BCD
            Dim AvailForBoltHoles = sstack - 2 * Tstack.Inches - ((MinMargin + 0.5 * Dhole) * 2 + Twi.Inches) 'Flange BCD must be less than this number given the minimum margin required and the weld size keep out
            If FlangeBCD.Inches > AvailForBoltHoles Then
                FlangeBCD.AddError($"In order to maintain a distance of {MinMarginStr} from toe of weld to edge of bolt hole then flange Bolt Circle Diameter must be <= {Units.Length.From.Inches(AvailForBoltHoles).DisplayUnit}")
                RadialDistBC.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the Radial Distance to OD must be <= {Units.Length.From.Inches(((sstack - AvailForBoltHoles) * 0.5)).DisplayUnit}")
            End If
            'Flange OD must be less than this number given the minimum margin required
            Dim FlangeODMax = If(FlangeBCD.Inches.Value > AvailForBoltHoles, AvailForBoltHoles - ((MinMargin + 0.5 * Dhole) * 2), FlangeBCD.Inches.Value - ((MinMargin + 0.5 * Dhole) * 2))
            ' The flange inner edge must sit one margin plus half a hole inside the bolt circle.
            ' When the BCD is already too large, the limit is measured from the available diameter
            ' instead. Example: BCD 21 in gives a limit of 21 - 1.3125 = 19.6875 in.
            If FlangeOD.Inches > FlangeODMax Then
                FlangeOD.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the flange OD must be <= " & Unit.Length.In_mm.SendStrToForm(FlangeODMax, True, False))
                RadialDistOD.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the Radial Distance to OD must be <= " & Unit.Length.In_mm.SendStrToForm(((FlangeBCD.Inches - FlangeODMax) * 0.5), True, False))
            End If
        Else
            ' Outside the stack an angle leg adds one flange thickness on each side. The smallest
            ' BCD is that diameter plus the inside weld plus a margin and half a hole on each
            ' side. Example: Dstack 24, Twi 0.25, hole 0.8125 give 24 + 0.25 + 1.3125 = 25.5625
            ' in, or 27.5625 in with an angle and Tf = 1 in.
            Dim s_stack = If(IsAngle, Dstack.Inches + 2 * Tf.Inches, Dstack.Inches)
            Dim AvailForBoltHoles = (MinMargin + 0.5 * Dhole) * 2 + s_stack + Twi.Inches 'Flange BCD must be less than this number given the minimum margin required and the weld size keep out
            If FlangeBCD.Inches < AvailForBoltHoles Then
                FlangeBCD.AddError($"1In order to maintain a distance of {MinMarginStr} from toe of weld to edge of bolt hole then flange Bolt Circle Diameter must be >= {Unit.Length.In_mm.SendStrToForm(AvailForBoltHoles, True, False)}")
                RadialDistBC.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the Radial Distance to OD must be >= {Unit.Length.In_mm.SendStrToForm(((AvailForBoltHoles - Dstack.Inches) * 0.5), True, False)}")
            End If
            'Flange OD must be less than this number given the minimum margin required
            Dim FlangeODMin = (MinMargin + 0.5 * Dhole) * 2 + FlangeBCD.Inches
            ' The flange OD must extend one margin plus half a hole beyond the bolt circle.
            ' Example: BCD 30 in gives 30 + 1.3125 = 31.3125 in.
            If FlangeOD.Inches < FlangeODMin Then
                FlangeOD.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the flange OD must be >= " & Unit.Length.In_mm.SendStrToForm(FlangeODMin, True, False))
                RadialDistOD.AddError($"In order to maintain a margin of {MinMarginStr} outside of bolt holes the Radial Distance to OD must be >= " & Unit.Length.In_mm.SendStrToForm(((FlangeODMin - FlangeBCD.Inches) * 0.5), True, False))
            End If
        End If

        're-check the bolt spacing
        Dim s As Double = FlangeBCD.Inches * PI / NboltValue
        ' Arc spacing along the bolt circle is π·BCD/N. Example: BCD 30 in and 12 bolts give 7.85
        ' in, over 6 in. The checks then ask for round(π·30/6) = 16 bolts, or a BCD of at most
        ' 6·12/π = 22.9 in.
        If Codes?.Code_Stress = "STS16" AndAlso s > 6 Then
            Dim MsgSTS As String = "STS requires bolt spacing to not exceed 6 inch [152.4 mm], this can be achieved by decreasing the bolt circle diameter or increasing the number of bolts. The theoretical bolt circle diameter required to meet this criteria will be shown here, and this value may more may not be realistic based upon the Stack OD.  The number of bolts required to meet this criteria can be seen by hovering over the warning on the Number of Bolts field."
            ValueMeets(NameOf(NboltValue), NboltValue, ">=", Math.Round(PI * FlangeBCD.Inches / 6, 0), Unit.None.Places0, Header, MsgSTS, True, True, 0.01)
            FlangeBCD.ValueMeets("<=", Units.Length.From.Inches(6 * NboltValue / PI), MsgSTS, True, True, 0.01)
        End If

        ' After all checks the parent is validated, every entry raises property change, and the
        ' model-updated event fires before the validation guard is released.
        ValidateElevation(NameOf(Elevation), Elevation, Header)

        ValidateParent()
        IEntryHelper.RaisePropertyChangedAll(Me)
        RaiseModelUpdated()
        DisableValidation = False
    End Sub


    ''' <summary>
    ''' Member end forces for the current load case, set by Calculations. S, V and M read Fx as
    ''' axial load, Fy/Fz as shear components and My/Mz as moment components.
    ''' </summary>
    Private Property Forces As ClsMembEndForce
    ''' <summary>
    ''' Resultant shear from the two transverse components. Example: Fy 3000 lb and Fz 4000 lb give
    ''' 5000 lb.
    ''' </summary>
    Private Function S() As Units.Force
        If _S Is Nothing Then
            _S = New Units.Force(Me, "S", "Shear Load on Flange", parameter:="S") With
                 {.SetDefaultValue = Units.Force.From.Pounds((Forces.Fy ^ 2 + Forces.Fz ^ 2) ^ 0.5)}
        End If
        Return _S
    End Function
    ''' <summary>
    ''' Axial load with its sign kept. A negative value lowers the bolt tension in P and can clip it
    ''' to zero.
    ''' </summary>
    Private Function V() As Units.Force
        If _V Is Nothing Then
            _V = New Units.Force(Me, "V", "Vertical Load (- is compression)", parameter:="V") With
                 {.SetDefaultValue = Units.Force.From.Pounds(Forces.Fx)}
        End If
        Return _V
    End Function
    ''' <summary>
    ''' Resultant of the two bending components, divided by 12 before it is stored in pound-feet; P
    ''' and Fba then read it back in pound-inches. Example: My 120,000 and Mz 0 give 10,000 lb-ft,
    ''' read back as 120,000 lb-in.
    ''' </summary>
    Private Function M() As Units.Moment
        If _M Is Nothing Then
            _M = New Units.Moment(Me, "M", "Moment on Flange", parameter:="M") With
                 {.SetDefaultValue = Units.Moment.From.PoundFoot((Forces.My ^ 2 + Forces.Mz ^ 2) ^ 0.5 / 12)}
        End If
        Return _M
    End Function
    ''' <summary>
    ''' Tension in the most-loaded bolt: 4M/(N·BCD) + V/N, floored at zero. Example: M 120,000
    ''' lb-in, 12 bolts, BCD 30 in, V -6000 lb give 1333.3 - 500 = 833.3 lb. With V = -20,000 lb the
    ''' sum is negative and P becomes 0.
    ''' </summary>
    Private Function P() As Units.Force
        If _P Is Nothing Then
            _P = New Units.Force(Me, "P", $"Bolt Tensile Load: 4•{M()}/({Nbolt()}•{FlangeBCD})+{V()}/{Nbolt()}", parameter:="P") With
                 {.SetDefaultValue = Units.Force.From.Pounds(Math.Max(0, 4 * M.PoundInch / (Nbolt() * FlangeBCD.Inches) + V.Pounds / Nbolt()))}
        End If
        Return _P
    End Function
    ''' <summary>
    ''' The torque on the flange is always zero here; Sh keeps the torque term in its formula, where
    ''' it adds nothing.
    ''' </summary>
    Private Function Tr() As Units.Moment
        If _Tr Is Nothing Then
            _Tr = New Units.Moment(Me, Html.Subscript("T", "r"), "Torque on Flange", parameter:="Tr") With
                  {.SetDefaultValue = Units.Moment.From.PoundFoot(0)}
        End If
        Return _Tr
    End Function

    Private Property Combo As ClsLoadCombo
    Private Property ASD As Boolean
    ''' <summary>
    ''' Built fresh on each call from the combination's safety factor through the current stress
    ''' code; Faallow and Treqdlo multiply their allowables by it.
    ''' </summary>
    Private Function StressAdjustmentFactor() As Units.Dimensionless
        'Adjust stress allowable if this is a service stress case for piping v. primary stress case
        Return New Units.Dimensionless(Me, Html.Subscript("F", "stress"), "Stress Adjustment Factor", parameter:="StressAdjustmentFactor") With
            {.SetDefaultValue = Codes.CurrentStress.StressFactor(Combo.SF.Places4)}
    End Function

    Private Property BoltSpacingMultiple As Double
    Private Property BoltSpacing As Double
    ''' <summary>
    ''' Center-to-center arc spacing. Example: BCD 30 in with 12 bolts gives 7.854 in.
    ''' </summary>
    Private Function Sp() As Units.Length
        Return New Units.Length(Me, Html.Subscript("S", "p"), $"Center to Center Bolt Spacing: {FlangeBCD}•π/{Nbolt()}", parameter:="Sp") With
            {.SetDefaultValue = Units.Length.From.Inches(FlangeBCD.Inches * PI / Nbolt())}
    End Function
    ''' <summary>
    ''' An explicit spacing limit wins when positive; otherwise the limit is the multiple times the
    ''' bolt diameter. Example: multiple 8 with a 0.75 in bolt gives 6 in.
    ''' </summary>
    Private Function Spmax() As Units.Length
        Return New Units.Length(Me, Html.Subscript("S", "p_max"), "Maximum bolt spacing", parameter:="Spmax") With
            {.SetDefaultValue = Units.Length.From.Inches(If(BoltSpacing > 0, BoltSpacing, BoltSpacingMultiple * Dbolt.Inches))}
    End Function
    ''' <summary>
    ''' Example: 7.854/6 = 1.309, which exceeds unity.
    ''' </summary>
    Private Function URspace() As Parameter
        Return New Parameter(Html.Subscript("UR", "space"), $"Unity Ratio for Spacing: {Sp()}/{Spmax()}", Sp() / Spmax(), Unit:=Unit.Unity.Places3)
    End Function

    Private Function Bspace() As Units.Dimensionless
        Return New Units.Dimensionless(Me, Html.Subscript("B", "space"), "Max bolt spacing in terms of # of bolt diameters", parameter:="Bspace") With
            {.SetDefaultValue = Units.Dimensionless.From.Places3(BoltSpacingMultiple)}
    End Function

    ''' <summary>
    ''' Flange yield stress at temperature, taken from the flange material.
    ''' </summary>
    Public Function Fyf() As Units.Stress
        If _Fyf Is Nothing Then
            _Fyf = New Units.Stress(Me, Html.Subscript("F", "yf"), "Flange Yield Stress", parameter:="Fyf") With
               {.SetDefaultValue = Units.Stress.From.PSI(Material.Hot_Fy)}
        End If
        Return _Fyf
    End Function
    Private Function Ef() As Units.Stress 'Modulus of Elasticity
        If _Ef Is Nothing Then
            _Ef = New Units.Stress(Me, Html.Subscript("E", "f"), "Flange Modulus of Elasticity", parameter:="Ef") With
               {.SetDefaultValue = Units.Stress.From.PSI(Material.Hot_E)}
        End If
        Return _Ef
    End Function
    ''' <summary>
    ''' Weak-axis plate bending allowable from Fyf, the ASD flag and the combination's safety
    ''' factor. It governs every flange thickness formula.
    ''' </summary>
    Private Function Fbwp() As Units.Stress
        If _Fbwp Is Nothing Then _Fbwp = Codes.CurrentStress.PlateWeakBendingAllow(Fyf.PSI, ASD, Combo.SF.Places4, Html.Subscript("F", "bwp"))
        Return _Fbwp
    End Function
    ''' <summary>
    ''' Strong-axis plate bending allowable; used only for the gusset bending term in URgus.
    ''' </summary>
    Private Function Fbsp() As Units.Stress
        If _Fbsp Is Nothing Then _Fbsp = Codes.CurrentStress.PlateStrongBendingAllow(Fyf.PSI, ASD, Combo.SF.Places4, Html.Subscript("F", "bsp"))
        Return _Fbsp
    End Function

    ''' <summary>
    ''' Bolt yield stress; Fi uses it only to label the proof stress when it equals 85 percent of
    ''' yield.
    ''' </summary>
    Private Function Fby() As Units.Stress
        If _Fby Is Nothing Then
            _Fby = New Units.Stress(Me, Html.Subscript("F", "by"), "Bolt Yield Stress", parameter:="Fby") With
                   {.SetDefaultValue = Units.Stress.From.PSI(Matl_Bolt.YieldStress)}
        End If
        Return _Fby
    End Function
    Public Function Fu() As Units.Stress
        If _Fu Is Nothing Then
            _Fu = New Units.Stress(Me, Html.Subscript("F", "u"), "Ultimate Bolt Tensile Stress", parameter:="Fu") With
                  {.SetDefaultValue = Units.Stress.From.PSI(Matl_Bolt.UltimateStress)}
        End If
        Return _Fu
    End Function
    Public Function Eb() As Units.Stress 'Modulus of elasticity
        If _Eb Is Nothing Then
            _Eb = New Units.Stress(Me, Html.Subscript("E", "b"), "Modulus Of Elasticity Of Bolt", parameter:="Eb") With
                  {.SetDefaultValue = Units.Stress.From.PSI(Matl_Bolt.ModulusOfElasticity)}
        End If
        Return _Eb
    End Function
    ''' <summary>
    ''' Gross bolt area from the nominal diameter. Example: 0.75 in gives 0.4418 in². Tension and
    ''' shear checks use it; the preload uses the root area instead.
    ''' </summary>
    Private Function Abolt() As Units.Area
        If _Abolt Is Nothing Then
            _Abolt = New Units.Area(Me, Html.Subscript("A", "bolt"), $"Nominal Area of Bolt: π•{Dbolt}{Html.Superscript("", "2")}/4", parameter:="Abolt") With
                     {.SetDefaultValue = Units.Area.From.SquareInches(PI * Dbolt.Inches ^ 2 / 4)}
        End If
        Return _Abolt
    End Function
    ''' <summary>
    ''' Root (minor-diameter) area from the bolt's thread data, printed after the pitch and minor
    ''' diameter lines. Only the preload Fi uses it.
    ''' </summary>
    Private Function Aroot() As Units.Area
        If _Aroot Is Nothing Then
            Dim A_temp = Bolt.Bolt_Area("Minor Area", Html.Subscript("A", "root"))
            _Aroot = New Units.Area(Me, A_temp.Parameter, A_temp.Description, parameter:="Aroot") With
                     {.SetDefaultValue = Units.Area.From.SquareInches(A_temp.Value),
                      .OutputPre = New ClsOutput_Collection From {Bolt.Pitch, Bolt.Dbolt_Minor}}
        End If
        Return _Aroot
    End Function

    ''' <summary>
    ''' Coarse-thread bolt built from the bolt material, diameter and ultimate stress. It is cached
    ''' so Aroot and Tb share the same thread geometry.
    ''' </summary>
    Private Function Bolt() As ClsBolt
        If _Bolt Is Nothing Then
            _Bolt = New ClsBolt(Matl_Bolt.MatlSpec, Dbolt.Inches, Fu.PSI, Matl_Bolt.YieldStress, 0, "COARSE", "Cast-in Hooked Anchor", True)
        End If
        Return _Bolt
    End Function

    ''' <summary>
    ''' Compressive force needed to keep the joint closed: 1.1·(P + Q)·(1 - Cc), with Q left out
    ''' when gussets are present. Example: P 833.3 lb, Q 0, Cc 0.174 give 1.1·833.3·0.826 = 757 lb.
    ''' Only the chosen branch of If runs, so Q is never computed here for gusseted flanges.
    ''' </summary>
    Private Function Fmin() As Parameter
        If _Fmin Is Nothing Then
            Dim PQCc = If(IsGusset, New Parameter($"1.1•{P()}•(1-{CC()})", "", 1.1 * P.Pounds * (1 - CC), Unit:=Unit.Force.Lb_N),
                          New Parameter($"1.1•({P()}+{Q()})•(1-{CC()})", "", 1.1 * (P.Pounds + Q().Pounds) * (1 - CC), Unit:=Unit.Force.Lb_N))
            _Fmin = New Parameter(Html.Subscript("F", "min"), $"Min. Force to keep Flange in Compression: {PQCc.Parameter}", PQCc.Value, Unit:=Unit.Force.Lb_N)
        End If
        Return _Fmin
    End Function
    ''' <summary>
    ''' Preload actually available: Fp percent of Ft times the gross area. Example: 75, 40,000 psi
    ''' and 0.4418 in² give 13,254 lb.
    ''' </summary>
    Private Function Fact() As Units.Force
        If _Fact Is Nothing Then
            Return New Units.Force(Me, Html.Subscript("F", "act"), $"Actual Bolt Force: {Fp()}•{Ft()}•{Abolt()}", parameter:="Fact") With
                {.SetDefaultValue = Units.Force.From.Pounds(FpValue / 100 * Ft.PSI * Abolt.SquareInches)}
        Else
            Return _Fact
        End If
    End Function
    ''' <summary>
    ''' Example: 757/13,254 = 0.057, well below unity.
    ''' </summary>
    Private Function URpreload() As Parameter
        If _URPreload Is Nothing Then _URPreload = New Parameter(Html.Subscript("UR", "preload"), $"Enough Pre-load to keep Joint in Compression: {Fmin()}/{Fact()}", Fmin() / Fact(), Unit:=Unit.Unity.Places3)
        Return _URPreload
    End Function

    ''' <summary>
    ''' Share of the external load taken by the bolt, Cc times the load: P + Q without gussets, P
    ''' alone with them. The preload is not added. Example: Cc 0.174 and a load of 833.3 lb give 145
    ''' lb.
    ''' </summary>
    Private Function Fb() As Units.Force
        If _Fb Is Nothing Then
            Dim PQ As Units.Force = If(Not IsGusset,
                New Units.Force(Me, $"({P()}+{Q()})", "", parameter:="Fb") With {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds + Q.Pounds)},
                New Units.Force(Me, $"{P()}", "", parameter:="Fb") With {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds)})
            _Fb = New Units.Force(Me, Html.Subscript("F", "b"), $"Actual Resultant Bolt Tensile Load: {Kb()}•{PQ}/({Kb()}+{Km()}){Html.Superscript("", "*")}", parameter:="Fb") With
            {.SetDefaultValue = Units.Force.From.Pounds(Kb.PoundPerInch * PQ.Pounds / (Kb.PoundPerInch + Km.PoundPerInch))}
            Dim Note As New ClsOutput_Collection
            Note.AddLine($"{Html.Superscript("", "*")}Per AISC 360-16 Commentary CJ3.6, the preload is not included in the tension calculation.", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic)
            _Fb.OutputPost = Note
        End If
        Return _Fb
    End Function
    Private Function Fballow() As Units.Force
        If _Fballow Is Nothing Then
            _Fballow = New Units.Force(Me, Html.Subscript("F", "b_allow"), $"Allowable Bolt Tensile Load: {Ft()}•{Abolt()}", parameter:="Fballow") With
                {.SetDefaultValue = Units.Force.From.Pounds(Ft.PSI * Abolt.SquareInches)}
        End If
        Return _Fballow
    End Function
    ''' <summary>
    ''' Tension allowable reduced for the concurrent shear stress. Reading it pulls in frv and Sh,
    ''' so the shear chain is computed first.
    ''' </summary>
    Private Function Ft() As Units.Stress
        If _Ft Is Nothing Then _Ft = Codes.CurrentStress.BoltCombinedTensionShearAllow(Fu.PSI, frv.PSI, ASD, Combo.SF.Places4, "Fntp", Sh().Parameter)
        Return _Ft
    End Function
    ''' <summary>
    ''' Unity ratio of the bolt's share of tension to its allowable tension load.
    ''' </summary>
    Private Function URtens() As Parameter
        If _URtens Is Nothing Then _URtens = New Parameter(Html.Subscript("UR", "tens"), $"Unity Ratio for Tension: {Fb()}/{Fballow()}", Fb.Pounds / Fballow.Pounds, Unit:=Unit.Unity.Places3)
        Return _URtens
    End Function

    ''' <summary>
    ''' Preload = proof stress × root area × Fp/100. Example: 85,000 psi, 0.30 in² and 75 give
    ''' 19,125 lb. The proof stress label reads 0.85·Fby only when the material's proof stress
    ''' equals that value.
    ''' </summary>
    Private Function Fi() As Units.Force
        If _Fi Is Nothing Then
            Dim ProofDesc As String = If(Matl_Bolt.ProofStress.IsEqual(0.85 * Matl_Bolt.YieldStress), $"(0.85•{Fby()})", "(User Specified)")
            Dim ProofStress = New Units.Stress(Me, Html.Subscript("F", "proof"), "Bolt Proof Stress: " & ProofDesc, parameter:="Fi") With
            {
            .SetDefaultValue = Units.Stress.From.PSI(Matl_Bolt.ProofStress)
            }
            Dim OP As New ClsOutput_Collection
            OP.Add({ProofStress, Aroot})
            _Fi = New Units.Force(Me, Html.Subscript("F", "i"), $"Bolt Preload: {ProofStress}•{Aroot()}•{Fp()} [Shigley Eqn 8-19]", parameter:="Fi") With
            {
                .SetDefaultValue = Units.Force.From.Pounds(Matl_Bolt.ProofStress * Aroot.SquareInches * (Fp() / 100)),
                .OutputPre = OP
            }
        End If
        Return _Fi
    End Function
    ''' <summary>
    ''' Installation torque from the cached bolt, using the preload Fi and the thread friction
    ''' factor.
    ''' </summary>
    Private Function Tb() As Parameter
        If _Tb Is Nothing Then _Tb = Bolt.Torque(Fi, KValue, Html.Subscript("T", "b"))
        Return _Tb
    End Function

    ''' <summary>
    ''' Shear per bolt: S/(N + 2Tr/(BCD·N)). Tr is zero, so this reduces to S/N. Example: 5000 lb
    ''' over 12 bolts gives 416.7 lb.
    ''' </summary>
    Private Function Sh() As Units.Force
        If _Sh Is Nothing Then
            _Sh = New Units.Force(Me, Html.Subscript("S", "h"), $"Shear on Bolt: {S()}/[{Nbolt()}+2•{Tr()}/({FlangeBCD}•{Nbolt()})]", parameter:="Sh") With
                {.SetDefaultValue = Units.Force.From.Pounds(S.Pounds / (Nbolt() + 2 * Tr.PoundInch / (FlangeBCD.Inches * Nbolt())))}
        End If
        Return _Sh
    End Function
    Private Function Fv() As Units.Stress 'Allowable bolt shear load
        If _Fv Is Nothing Then _Fv = Codes.CurrentStress.BoltShearAllow(Fu.PSI, ASD, Combo.SF.Places4, "Fv") 'Divide Fu by SF AND reduce loading based on other loads on the bolt.
        Return _Fv
    End Function
    ''' <summary>
    ''' Example: 416.7/0.4418 = 943 psi. Ft reads this value, so a large bolt shear lowers the
    ''' tension allowable.
    ''' </summary>
    Private Function frv() As Units.Stress 'Stress of bolt shear
        If _frv Is Nothing Then
            _frv = New Units.Stress(Me, Html.Subscript("f", "rv"), $"Bolt Shear Stress: {Sh()}/{Abolt()}", parameter:="frv") With
            {.SetDefaultValue = Units.Stress.From.PSI(Sh.Pounds / Abolt.SquareInches)}
        End If
        Return _frv
    End Function
    ''' <summary>
    ''' Allowable shear load per bolt: shear allowable stress times gross area.
    ''' </summary>
    Private Function Sallow() As Units.Force
        If _Sallow Is Nothing Then
            _Sallow = New Units.Force(Me, Html.Subscript("S", "allow"), $"Bolt Allowable Shear Load: {Fv()}*{Abolt()}", parameter:="Sallow") With
            {.SetDefaultValue = Units.Force.From.Pounds(Fv.PSI * Abolt.SquareInches)}
        End If
        Return _Sallow
    End Function
    ''' <summary>
    ''' Calculations prints a warning when this exceeds 1, because the tension allowable then has no
    ''' capacity left.
    ''' </summary>
    Private Function URshear() As Parameter
        If _URshear Is Nothing Then _URshear = New Parameter(Html.Subscript("UR", "shear"), $"Unity Ratio Shear: {Sh()}/{Sallow()}", Sh.Pounds / Sallow.Pounds, Unit:=Unit.Unity.Places3)
        Return _URshear
    End Function

    ''' <summary>
    ''' Lower of the hot yield stresses of the two adjoining shell elements.
    ''' </summary>
    Public Function Fys() As Units.Stress
        If _Fys Is Nothing Then
            _Fys = New Units.Stress(Me, Html.Subscript("F", "ys"), "Yield Stress of Shell", parameter:="Fys") With
               {.SetDefaultValue = Units.Stress.From.PSI(Math.Min(RisElem_Above.FyH, RisElem_Below.FyH))}
        End If
        Return _Fys
    End Function
    ''' <summary>
    ''' Stiffness of the clamped plates: π·Ef·d/(2·ln(5·(2Tf + 0.5d)/(2Tf + 2.5d))), with two flange
    ''' thicknesses as the grip. Example: Tf 1 in, d 0.75 in, Ef 29,000 ksi give a factor of 0.613,
    ''' ln(3.065) = 1.120, and about 30,500 kip/in.
    ''' </summary>
    Private Function Km() As Units.UniformForce
        If _Km Is Nothing Then
            Dim Km_Text As String = Html.Subscript("K", "m")
            Dim KmFac As Double = (2 * Tf.Inches + 0.5 * Dbolt) / (2 * Tf.Inches + 2.5 * Dbolt.Inches) 'Shigley
            Dim KmFacU = New Parameter(Html.Subscript("K", "mfac"), $"Factor for {Km_Text} calculation: (2•{Tf}+0.5•{Dbolt})/(2•{Tf}+2.5•{Dbolt})", KmFac, Unit:=Unit.None.Places3)
            _Km = New Units.UniformForce(Me, Km_Text, $"Stiffness of Material: π•{Ef()}•{Dbolt}/(2•ln(5•{KmFacU}))", parameter:="Km") With
                {.SetDefaultValue = Units.UniformForce.From.KipPerInch(PI * Ef.KSI * Dbolt.Inches / (2 * Math.Log(5 * KmFac))), .SetDefaultImperial = "KipPerInch", .SetDefaultMetric = "KiloNewtonPerMillimeter"}
        End If
        Return _Km
    End Function

    ''' <summary>
    ''' Bolt stiffness over a grip of two flange thicknesses: π·d²·Eb/(8·Tf). Example: d 0.75 in, Eb
    ''' 29,000 ksi, Tf 1 in give about 6,406 kip/in.
    ''' </summary>
    Private Function Kb() As Units.UniformForce
        If _Kb Is Nothing Then
            _Kb = New Units.UniformForce(Me, Html.Subscript("K", "b"), $"Stiffness of Bolt: π•{Dbolt}²•{Eb()}/(8•{Tf})", parameter:="Kb") With
                {.SetDefaultValue = Units.UniformForce.From.KipPerInch(PI * Dbolt.Inches ^ 2 * Eb.KSI / (8 * Tf.Inches)), .SetDefaultImperial = "KipPerInch", .SetDefaultMetric = "KiloNewtonPerMillimeter"}
        End If
        Return _Kb
    End Function
    ''' <summary>
    ''' Fraction of external load carried by the bolt. Example: 6,406/(6,406 + 30,500) = 0.174.
    ''' </summary>
    Private Function CC() As Parameter
        If _CC Is Nothing Then _CC = New Parameter(Html.Subscript("C", "c"), $"Ratio of Bolt to Total Stiffness: {Kb()}/({Kb()}+{Km()})", Kb.KipPerInch / (Kb.KipPerInch + Km.KipPerInch), Unit:=Unit.None.Places3)
        Return _CC
    End Function
    ''' <summary>
    ''' Net flange length per bolt along the bolt circle: the arc spacing less the hole (d + 1/8).
    ''' Example: 7.854 - 0.875 = 6.979 in.
    ''' </summary>
    Private Function Ln() As Units.Length
        If _Ln Is Nothing Then
            _Ln = New Units.Length(Me, Html.Subscript("L", "n"), $"Net flange area at each bolt: π•{FlangeBCD}/{Nbolt()}-({Dbolt} + {Unit.Length.In_mm.SendStrToForm((1 / 8), True, False)})", parameter:="Ln") With
                {.SetDefaultValue = Units.Length.From.Inches(PI * FlangeBCD.Inches / Nbolt() - (Dbolt.Inches + (1 / 8)))}
        End If
        Return _Ln
    End Function
    ''' <summary>
    ''' Gross flange length per bolt. It divides by the raw bolt count rather than the Nbolt
    ''' parameter; both hold the same number.
    ''' </summary>
    Private Function Lg() As Units.Length
        If _Lg Is Nothing Then
            _Lg = New Units.Length(Me, Html.Subscript("L", "g"), $"Gross flange area for each bolt: π•{FlangeBCD}/{Nbolt()}", parameter:="Lg") With
                {.SetDefaultValue = Units.Length.From.Inches(PI * FlangeBCD.Inches / NboltValue)}
        End If
        Return _Lg
    End Function
    ''' <summary>
    ''' Example: 6.979/7.854 = 0.889.
    ''' </summary>
    Private Function Delta() As Parameter
        If _Delta Is Nothing Then _Delta = New Parameter("Δ", $"Ratio of net area @ bolt line to gross area: {Ln()}/{Lg()}", Ln.Inches / Lg.Inches, Unit:=Unit.None.Places3)
        Return _Delta
    End Function

    ''' <summary>
    ''' Distance from the weld line to the bolt hole edge: Bf - d/2. Example: BCD 30, Dw 24 give Bf
    ''' 3 and Bp 2.625 in.
    ''' </summary>
    Private Function Bp() As Units.Length 'Distance from the OD to center of bolt line
        If _Bp Is Nothing Then
            _Bp = New Units.Length(Me, "B'", $"Distance from Pipe OD to edge of Bolt Hole: {Bf()}-{Dbolt}/2", parameter:="Bp") With
                {.SetDefaultValue = Units.Length.From.Inches(Bf.Inches - Dbolt.Inches / 2)}
        End If
        Return _Bp
    End Function
    ''' <summary>
    ''' Example: with Ap = (34 - 30)/2 - (0.375 + 0.0625) = 1.5625 in, ρ = 2.625/1.5625 = 1.68.
    ''' </summary>
    Private Function Rho() As Parameter
        If _Rho Is Nothing Then _Rho = New Parameter("ρ", $"Calculated Parameter: {Bp()}/{Ap()}", Bp.Inches / Ap.Inches, Unit:=Unit.None.Places4)
        Return _Rho
    End Function

    ''' <summary>
    ''' β = (1/ρ)·(Ft·Abolt/P - 1), floored at 0, and 0 when the load is not positive. The result is
    ''' cached, so the load passed on the first call fixes it until Initialize. Example:
    ''' 17,672/833.3 - 1 = 20.21, divided by 1.68 gives 12.03.
    ''' </summary>
    Private Function Beta(Optional _P As Units.Force = Nothing) As Parameter
        If _Beta Is Nothing Then
            If _P Is Nothing Then _P = P()
            Dim BVal As Double = If(_P.Pounds > 0, Math.Max(0, 1 / Rho.Value * (Ft.PSI * Abolt.SquareInches / _P.Pounds - 1)), 0)
            _Beta = New Parameter("β", $"Calculated Parameter: {If(_P.Pounds > 0, $"(1/{Rho()})•[({Ft()}*{Abolt()}/{_P})-1] ≥ 0", $"Sinc {_P} ≤ 0 use 0")}", BVal, Unit:=Unit.None.Places3)
        End If
        Return _Beta
    End Function
    ''' <summary>
    ''' When β ≥ 1 there is no prying and α' = 1. Otherwise α' = (1/δ)·β/(1 - β), capped at 1.
    ''' Example: β 0.3, δ 0.889 give 0.482; β 0.5 gives 1.125, which is capped to 1. Cached like
    ''' Beta, so the first load passed wins.
    ''' </summary>
    Private Function Alphap(Optional _P As Units.Force = Nothing) As Parameter
        If _Alphap Is Nothing Then
            If _P Is Nothing Then _P = P()
            Dim Ap As Parameter
            If Beta(_P) >= 1 Then
                Ap = New Parameter("1", "", 1, Unit:=Unit.None.Places3) 'No prying when beta >= 1
            Else
                Dim AlphaPrime = New Parameter($"1/{Delta()}•({Beta(_P)}/(1-{Beta(_P)}))", "", 1 / Delta() * (Beta(_P) / (1 - Beta(_P))), Unit:=Unit.None.Places3)
                Ap = New Parameter($"{If(AlphaPrime <= 1, AlphaPrime, 1)}", "", If(AlphaPrime <= 1, AlphaPrime.Value, 1), Unit:=Unit.None.Places3)
            End If
            _Alphap = New Parameter("α'", $"α where {TreqdName} is minimum: {Ap}", Ap, Unit:=Unit.None.Places4)
        End If
        Return _Alphap
    End Function
    ''' <summary>
    ''' Thickness that carries the load with no prying: √(8·P·Bp/(Lg·Fyf)). Example: P 833.3, Bp
    ''' 2.625, Lg 7.854, Fyf 36,000 give √0.0619 = 0.249 in. Cached on first call.
    ''' </summary>
    Private Function Tc(Optional _P As Units.Force = Nothing) As Units.Length
        If _Tc Is Nothing Then
            If _P Is Nothing Then _P = P()
            _Tc = New Units.Length(Me, Html.Subscript("T", "c"), $"Required thickness to develop load w/no prying: [8•{_P}•{Bp()}/({Lg()}•{Fyf()})]{Html.Superscript("", "0.5")}", parameter:="Tc") With
                {.SetDefaultValue = Units.Length.From.Inches((8 * _P.Pounds * Bp.Inches / (Lg.Inches * Fyf.PSI)) ^ 0.5)}
        End If
        Return _Tc
    End Function
    ''' <summary>
    ''' α = (1/δ)·[P/(Ft·Abolt)/(Tf/Tc)² - 1], floored at 0, and 0 for a non-positive load. Example:
    ''' 833.3/17,672 = 0.0472 divided by (1/0.249)² = 16.1 is far below 1, so α = 0.
    ''' </summary>
    Private Function Alpha(Optional _P As Units.Force = Nothing) As Parameter
        If _Alpha Is Nothing Then
            Dim AlphaVal As Double = 0
            If _P Is Nothing Then _P = P()
            If _P.Pounds > 0 Then
                AlphaVal = 1 / Delta() * (_P.Pounds / (Ft.PSI * Abolt.SquareInches) / (Tf.Inches / Tc.Inches) ^ 2 - 1)
                If AlphaVal < 0 Then AlphaVal = 0
            End If
            _Alpha = New Parameter("α", $"Ratio mom @ BL to Mom @ stem line: (1/{Delta()})•[{_P}/({Ft()}•{Abolt()})/({Tf}/{Tc()}){Extensions.Squared("")}-1]", AlphaVal, Unit:=Unit.None.Places4)
        End If
        Return _Alpha
    End Function
    ''' <summary>
    ''' Prying force per bolt: Ft·Abolt·δ·α·ρ·(Tf/Tc)², 0 for a non-positive load. Its inner Alpha()
    ''' and Tc() calls pass no load, so they return values already cached or fall back to P. A zero
    ''' α gives Q = 0.
    ''' </summary>
    Private Function Q(Optional _P As Units.Force = Nothing) As Units.Force
        If _Q Is Nothing Then
            If _P Is Nothing Then _P = P()
            _Q = New Units.Force(Me, "Q", "Prying Force per bolt", parameter:="Q") With
            {.SetDefaultValue = Units.Force.From.Pounds(If(_P.Pounds.Value.IsLessThanOrEqual(0), 0, Math.Max(0, Ft.PSI * Abolt.SquareInches * Delta() * Alpha() * Rho() * (Tf.Inches / Tc.Inches) ^ 2)))}
        End If
        Return _Q
    End Function

    ''' <summary>
    ''' With gussets the larger of the radial-prying and between-gusset requirements governs;
    ''' without them the full bolt load goes through the prying formula.
    ''' </summary>
    Private Function Treqd() As Units.Length
        If IsGusset Then
            Return New Units.Length(Me, TreqdName, $"Required Flange Thickness: Max({Treqd_Radial()}, {Treqd_BetweenGussets()})", parameter:="Treqd") With
                {.SetDefaultValue = Units.Length.From.Inches(Math.Max(Treqd_BetweenGussets.Inches, Treqd_Radial.Inches))} 'Sets value from Prying
        Else
            Return Treqd_pry(P())
        End If
    End Function
    ''' <summary>
    ''' Plate strip between gussets loaded by Mgus: √(6·Mgus/(b·Fbwp)), with Mgus read back in
    ''' pound-inches.
    ''' </summary>
    Private Function Treqd_BetweenGussets() As Units.Length
        Return New Units.Length(Me, Html.Subscript("T", "reqd_gus"), $"Req'd Thk Between Gussets: [6•{Mgus()}/({b()}•{Fbwp()})]{Html.Superscript("", "0.5")}", parameter:="Treqd_BetweenGussets") With
            {.SetDefaultValue = Units.Length.From.Inches((6 * Mgus.PoundInch / (b.Inches * Fbwp.PSI)) ^ 0.5)}
    End Function
    ''' <summary>
    ''' Reuses the prying formula with only the radial share of the load, then relabels the result.
    ''' </summary>
    Private Function Treqd_Radial() As Units.Length
        Dim l = Treqd_pry(Prad)
        l.Description = l.Description.Replace("Required Flange Thickness", "Reqd Thk for Radial Load")
        l.Parameter = Html.Subscript("T", "reqd_rad")
        Return l
    End Function
    ''' <summary>
    ''' Prying thickness √(8·P·Bp/(Lg·Fbwp·(1 + δ·α'))). Example: P 833.3, Fbwp 27,000, δ 0.889, α'
    ''' 1 give √0.0437 = 0.209 in. Its Alphap call reuses any cached value regardless of the load
    ''' passed.
    ''' </summary>
    Private Function Treqd_pry(_P As Units.Force) As Units.Length
        Return New Units.Length(Me, TreqdName, $"Required Flange Thickness: (8•{_P}•{Bp()}/[{Lg()}•{Fbwp()}•(1+{Delta()}*{Alphap(_P)})])", parameter:="Treqd_pry") With
            {.SetDefaultValue = Units.Length.From.Inches((8 * _P.Pounds * (Bp.Inches) / (Lg.Inches * Fbwp.PSI * (1 + Delta() * Alphap(_P)))) ^ 0.5)}
    End Function

    ''' <summary>
    ''' Plate moment between adjacent gussets: Pgus·Sgus/8, with the spacing in feet so the moment
    ''' comes out in pound-feet. Example: 230 lb over 0.6545 ft gives 18.8 lb-ft.
    ''' </summary>
    Private Function Mgus() As Units.Moment
        Return New Units.Moment(Me, Html.Subscript("M", "gus"), $"Flange Mom between Gussets: {Pgus()}•{Sgus()}/8", parameter:="Mgus") With
            {.SetDefaultValue = Units.Moment.From.PoundFoot(Pgus.Pounds * Sgus.Feet / 8)}
    End Function
    ''' <summary>
    ''' Required thickness over the actual flange thickness; for gusseted flanges it is also
    ''' recorded as the flange thickness ratio.
    ''' </summary>
    Private Function URthk() As Parameter
        Return New Parameter(Html.Subscript("UR", "thk"), $"Unity Ratio Thickness: {Treqd()}/{Tf}", Treqd() / Tf, Unit:=Unit.Unity.Places3)
    End Function

    ''' <summary>
    ''' Radial width between the flange edge and the weld diameter, taken in whichever direction is
    ''' positive, so inside flanges also get a positive width. Example: OD 34 in, Dw 24 in give 5
    ''' in.
    ''' </summary>
    Private Function Wflg() As Units.Length
        If FlangeOD.Inches > Dw.Inches Then
            Return New Units.Length(Me, Html.Subscript("W", "flg"), $"Width of Flange: ({FlangeOD}-{Dw()})/2", parameter:="Wflg") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeOD.Inches - Dw.Inches) / 2)}
        Else
            Return New Units.Length(Me, Html.Subscript("W", "flg"), $"Width of Flange: ({Dw()}-{FlangeOD})/2", parameter:="Wflg") With
                {.SetDefaultValue = Units.Length.From.Inches((Dw.Inches - FlangeOD.Inches) / 2)}
        End If
    End Function
    Private Function FilletWeldAllow() As Units.Stress
        Return Codes.CurrentStress.FilletWeldAllow(Fw.PSI.Value, ASD, Combo.SF.Places4, Html.Subscript("S", "w"), Fw.Parameter)
    End Function
    ''' <summary>
    ''' The weld is treated as thin rings at the weld diameter. Example: Dw 24 in and Two 0.25 in
    ''' give 2π·12³·0.707·0.25 = 1,919 in⁴.
    ''' </summary>
    Private Function Iw() As Units.MomOfInertia
        Return New Units.MomOfInertia(Me, Html.Subscript("I", "w"), $"Bending Moment of Inertia for Weld: 2•π•({Dw()}/2){Html.Superscript("", "3")}•0.707•{Two}", parameter:="Iw") With
        {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(2 * PI * (Dw.Inches / 2) ^ 3 * 0.707 * Two.Inches)}
    End Function
    ''' <summary>
    ''' Twice the bending value: about 3,838 in⁴ for the same example. It is printed but no stress
    ''' is computed from it.
    ''' </summary>
    Private Function Jw() As Units.MomOfInertia
        Return New Units.MomOfInertia(Me, Html.Subscript("J", "w"), $"Polar Moment of Inertia for Weld: 2•π•({Dw()}/2){Html.Superscript("", "3")}•2•0.707•{Two}", parameter:="Jw") With
        {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(2 * PI * (Dw.Inches / 2) ^ 3 * 2 * 0.707 * Two.Inches)}
    End Function
    ''' <summary>
    ''' Example: 2π·0.707·0.25·24 = 26.65 in².
    ''' </summary>
    Private Function Aw() As Units.Area
        Return New Units.Area(Me, Html.Subscript("A", "w"), $"Area of Weld: 2•π•0.707•{Two}•{Dw()}", parameter:="Aw") With
            {.SetDefaultValue = Units.Area.From.SquareInches(2 * PI * 0.707 * Two.Inches * Dw.Inches)}
    End Function
    ''' <summary>
    ''' Bending and axial stresses are added as absolute values. Example: 120,000·12/1,919 = 750 psi
    ''' plus 6,000/26.65 = 225 psi gives 975 psi.
    ''' </summary>
    Private Function Fba() As Units.Stress 'Stress in weld due to Axial and Bending resultant
        Return New Units.Stress(Me, Html.Subscript("F", "ba"), $"Weld Stress due to Axial & Bending: |{M()}|•({Dw()}/2)/{Iw()}+|{V()}/{Aw()}|", parameter:="Fba") With
        {.SetDefaultValue = Units.Stress.From.PSI(Math.Abs(M.PoundInch * (Dw.Inches / 2) / Iw.InchesToFourth) + Math.Abs(V.Pounds / Aw.SquareInches))}
    End Function
    Private Function Sw() As Units.Stress 'Allowable Stress for weld
        Return FilletWeldAllow()
    End Function
    ''' <summary>
    ''' Weld stress over the fillet weld allowable returned by Sw.
    ''' </summary>
    Private Function URweld() As Parameter 'Unity Ratio for Weld
        Return New Parameter(Html.Subscript("UR", "weld"), $"Unit Ratio Weld: {Fba()}/{Sw()}", Fba.PSI / Sw.PSI, Unit:=Unit.Unity.Places3)
    End Function

    'Gussets
    Private Function Theta() As Units.Angular
        ' Slope of the gusset's sloping edge between the flats. Example: Hg 6, SFlat 1, Wflg 5
        ' give atan(5/4) = 51.3°.
        If _Theta Is Nothing Then
            _Theta = New Units.Angular(Me, "θ", $"Slope of Gusset: Arctan[({Hg}-{SFlat})/({Wflg()}-{SFlat})", parameter:="Theta") With
                 {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan((Hg.Inches - SFlat.Inches) / (Wflg() - SFlat.Inches))), .SetDefaultImperial = "Deg"}
        End If
        Return _Theta
    End Function
    ''' <summary>
    ''' Example: atan(1/5) = 11.3°.
    ''' </summary>
    Private Function Phi() As Units.Angular
        If _Phi Is Nothing Then
            _Phi = New Units.Angular(Me, "φ", $"Angle from Inside Corner to Edge of Lower Flat: Arctan({SFlat}/{Wflg()})", parameter:="Phi") With
                 {.SetDefaultValue = Units.Angular.From.Radians(Math.Atan(SFlat.Inches / Wflg())), .SetDefaultImperial = "Deg"}
        End If
        Return _Phi
    End Function
    ''' <summary>
    ''' Example: 51.3° + 11.3° = 62.6°.
    ''' </summary>
    Private Function Gamma() As Units.Angular
        If _Gamma Is Nothing Then
            _Gamma = New Units.Angular(Me, "γ", $"Angle to Perpendicular Line that Represents Buckling Area: {Theta()}+{Phi()}", parameter:="Gamma") With
                {.SetDefaultValue = Units.Angular.From.Radians(Theta.Radians + Phi.Radians), .SetDefaultImperial = "Deg"}
        End If
        Return _Gamma
    End Function
    ''' <summary>
    ''' Example: √(25 + 1) = 5.099 in.
    ''' </summary>
    Private Function C() As Units.Length
        If _C Is Nothing Then
            _C = New Units.Length(Me, "C", $"Length running from inside corner to lower flat edge: ({Wflg().Superscript("2")}+{SFlat.Superscript("2")}){Html.Superscript("", "0.5")}", parameter:="C") With
                        {.SetDefaultValue = Units.Length.From.Inches(((Wflg() ^ 2 + SFlat.Inches ^ 2) ^ 0.5))}
        End If
        Return _C
    End Function
    ''' <summary>
    ''' Width of the gusset section perpendicular to its sloping edge. Example: 5.099·sin(62.6°) =
    ''' 4.528 in. Ag, Sg, Ig and ecc all depend on it.
    ''' </summary>
    Private Function Wg() As Units.Length
        If _Wg Is Nothing Then
            _Wg = New Units.Length(Me, Html.Subscript("W", "g"), $"Eff Buckling width of Gusset: {C()}•Sin({Gamma()})", parameter:="Wg") With
                {.SetDefaultValue = Units.Length.From.Inches(C() * Math.Sin(Gamma.Radians))}
        End If
        Return _Wg
    End Function
    ''' <summary>
    ''' Example: 4.528·0.375 = 1.698 in².
    ''' </summary>
    Private Function Ag() As Units.Area 'Eff Area of Gusset
        If _Ag Is Nothing Then
            _Ag = New Units.Area(Me, Html.Subscript("A", "g"), $"Eff Area of Gusset: {Wg()}•{Tg}", parameter:="Ag") With
                {.SetDefaultValue = Units.Area.From.SquareInches(Wg.Inches * Tg.Inches)}
        End If
        Return _Ag
    End Function
    Public Property Ag1 As Units.Area 'Eff area of gusset specified by user
    ''' <summary>
    ''' Example: 0.375·4.528²/6 = 1.281 in³.
    ''' </summary>
    Private Function Sg() As Units.Volume
        If _Sg Is Nothing Then
            _Sg = New Units.Volume(Me, Html.Subscript("S", "g"), $"Sec Mod of Gusset: {Tg}•{Wg()}{Html.Superscript("", "2")}/6", parameter:="Sg") With
                {.SetDefaultValue = Units.Volume.From.CubicInches(Tg.Inches * Wg.Inches ^ 2 / 6)}
        End If
        Return _Sg
    End Function
    ''' <summary>
    ''' Example: 0.375·4.528³/12 = 2.901 in⁴.
    ''' </summary>
    Private Function Ig() As Units.MomOfInertia
        If _Ig Is Nothing Then
            _Ig = New Units.MomOfInertia(Me, Html.Subscript("I", "g"), $"Moment of Inertia of Gusset: {Tg}•{Wg()}{Html.Superscript("", "3")}/12", parameter:="Ig") With
                {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Tg.Inches * Wg.Inches ^ 3 / 12)}
        End If
        Return _Ig
    End Function
    ''' <summary>
    ''' Effective column length along the gusset. Example: tan(51.3°)·3 = 3.75 in.
    ''' </summary>
    Private Function Lgus() As Units.Length
        If _Lgus Is Nothing Then
            _Lgus = New Units.Length(Me, Html.Subscript("L", "gus"), $"Eff Length of Gusset: Tan({Theta()})•{es()}", parameter:="Lgus") With
                {.SetDefaultValue = Units.Length.From.Inches(Math.Tan(Theta.Radians) * es.Inches)}
        End If
        Return _Lgus
    End Function
    ''' <summary>
    ''' For a rectangle this equals Wg/√12. Example: √(2.901/1.698) = 1.307 in.
    ''' </summary>
    Private Function rg() As Units.Length
        If _rg Is Nothing Then
            _rg = New Units.Length(Me, Html.Subscript("r", "g"), $"Radius of gyration of Gusset: ({Ig()}/{Ag()}){Html.Superscript("", "0.5")}", parameter:="rg") With
                {.SetDefaultValue = Units.Length.From.Inches((Ig.InchesToFourth / Ag.SquareInches) ^ 0.5)}
        End If
        Return _rg
    End Function
    ''' <summary>
    ''' Distance from the weld diameter to the bolt circle, measured outward or inward to match the
    ''' flange side. Example: (30 - 24)/2 = 3 in.
    ''' </summary>
    Private Function es() As Units.Length
        If _es Is Nothing Then
            Dim esval As Double = If(FlangeOD.Inches > Dw.Inches, (FlangeBCD.Inches - Dw.Inches) / 2, (Dw.Inches - FlangeBCD.Inches) / 2)
            _es = New Units.Length(Me, Html.Subscript("e", "s"), $"Dist to bolt hole: {If(FlangeOD.Inches > Dw.Inches, $"0.5•({FlangeBCD}-{Dw()})", $"0.5•({Dw()}-{FlangeBCD})")}", parameter:="es") With
                {.SetDefaultValue = Units.Length.From.Inches(esval)}
        End If
        Return _es
    End Function
    ''' <summary>
    ''' Offset of the bolt load from the gusset section's centroid. Example: 3·0.781 - 2.264 = 0.079
    ''' in. A negative result is kept and becomes an absolute value in URgus.
    ''' </summary>
    Private Function ecc() As Units.Length
        If _ecc Is Nothing Then
            _ecc = New Units.Length(Me, "ecc", $"Eccentricity of load: {es()}•Sin({Theta()})-{Wg()}/2", parameter:="ecc") With
                {.SetDefaultValue = Units.Length.From.Inches(es.Inches * Math.Sin(Theta.Radians) - Wg.Inches / 2)}
        End If
        Return _ecc
    End Function
    ''' <summary>
    ''' Example: 3.75/1.307 = 2.87.
    ''' </summary>
    Private Function Slend() As Units.Dimensionless
        If _Slend Is Nothing Then
            _Slend = New Units.Dimensionless(Me, "λ", $"Slenderness Ratio: {Lgus()}/{rg()}", parameter:="Slend") With
                {.SetDefaultValue = Units.Dimensionless.From.Places3(Lgus.Inches / rg.Inches)}
        End If
        Return _Slend
    End Function
    ''' <summary>
    ''' Bolt load resolved along the sloping edge. Example: 833.3/0.781 = 1,067 lb. It uses the full
    ''' P, not the gusset share Pgus.
    ''' </summary>
    Private Function Force() As Units.Force
        If _Force Is Nothing Then
            _Force = New Units.Force(Me, Html.Subscript("F", "g"), $"Force acting along gusset: {P()}/Sin({Theta()})", parameter:="Force") With
                {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds / Math.Sin(Theta.Radians))}
        End If
        Return _Force
    End Function
    ''' <summary>
    ''' Example: 1,067/1.698 = 628 psi.
    ''' </summary>
    Private Function fga() As Units.Stress
        If _fga Is Nothing Then
            _fga = New Units.Stress(Me, Html.Subscript("f", "ga"), $"Axial Stress: {Force()}/{Ag()}", parameter:="fga") With
                {.SetDefaultValue = Units.Stress.From.PSI(Force.Pounds / Ag.SquareInches)}
        End If
        Return _fga
    End Function
    ''' <summary>
    ''' Column allowable from flange yield, modulus and slenderness, scaled by the combination's
    ''' stress adjustment factor.
    ''' </summary>
    Private Function Faallow() As Units.Stress
        If _Faallow Is Nothing Then
            _Faallow = New Units.Stress(Me, Html.Subscript("F", "a_allow"), "Allow Axial Stress per AISC", parameter:="Faallow") With
                {.SetDefaultValue = Units.Stress.From.PSI(AISCAllowAxial(Fyf(), Ef().PSI, Slend()) * StressAdjustmentFactor())}
        End If
        Return _Faallow
    End Function
    ''' <summary>
    ''' Example: 1,067·0.079/1.281 = 66 psi.
    ''' </summary>
    Private Function fgb() As Units.Stress
        If _fgb Is Nothing Then
            _fgb = New Units.Stress(Me, Html.Subscript("f", "gb"), $"Bending Stress: {Force()}•{ecc()}/{Sg()}", parameter:="fgb") With
                {.SetDefaultValue = Units.Stress.From.PSI(Force.Pounds * ecc.Inches / Sg.CubicInches)}
        End If
        Return _fgb
    End Function
    ''' <summary>
    ''' Scales the present gusset thickness by the unity ratio, so a ratio of 1.2 with Tg 0.375 in
    ''' gives 0.45 in.
    ''' </summary>
    Private Function Tg_reqd() As Units.Length
        If _Tg_reqd Is Nothing Then
            _Tg_reqd = New Units.Length(Me, Html.Subscript("T", "g_reqd"), "Required Thickness of Gusset", parameter:="Tg_reqd") With
                {.SetDefaultValue = Units.Length.From.Inches(URgus() * Tg.Inches)}
        End If
        Return _Tg_reqd
    End Function

    ''' <summary>
    ''' Axial and bending ratios are added as absolute values, so a negative eccentricity still adds
    ''' to the ratio.
    ''' </summary>
    Private Function URgus() As Parameter
        If _URgus Is Nothing Then _URgus = New Parameter(Html.Subscript("UR", "gus"), $"Unity Ratio Gusset: {fga()}/{Faallow()}+{fgb()}/{Fbsp()}", Math.Abs(fga.PSI / Faallow.PSI) + Math.Abs(fgb.PSI / Fbsp.PSI), Unit:=Unit.Unity.Places3)
        Return _URgus
    End Function

    ''' <summary>
    ''' Radial width outward from the weld diameter for outside flanges and inward for inside ones;
    ''' cached for the load case.
    ''' </summary>
    Private Function b() As Units.Length
        If _B Is Nothing Then
            If Not IsInsideStack Then
                _B = New Units.Length(Me, "b", $"Radial Gusset Width: ({FlangeOD}-{Dw()})/2", parameter:="b") With
                    {.SetDefaultValue = Units.Length.From.Inches(0.5 * (FlangeOD.Inches - Dw.Inches))}
            Else
                _B = New Units.Length(Me, "b", $"Radial Gusset Width: ({Dw()}-{FlangeOD})/2", parameter:="b") With
                    {.SetDefaultValue = Units.Length.From.Inches(0.5 * (Dw.Inches - FlangeOD.Inches))}
            End If
        End If
        Return _B
    End Function

    ''' <summary>
    ''' The bolt load is split between gussets and shell in inverse proportion to their distances
    ''' from the bolt. Example: Sgus 7.854 and Srad 3 give 833.3·3/10.854 = 230.3 lb to the gussets.
    ''' Pgus and Prad always add up to P.
    ''' </summary>
    Private Function Pgus() As Units.Force 'The load going to the gusset
        If _Pgus Is Nothing Then
            _Pgus = New Units.Force(Me, Html.Subscript("P", "gus"), $"Load to Gussets: {P()}*{Srad()}/({Sgus()}+{Srad()})", parameter:="Pgus") With
                {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds * Srad.Inches / (Sgus.Inches + Srad.Inches))}
        End If
        Return _Pgus
    End Function
    ''' <summary>
    ''' Example from the same split: 833.3·7.854/10.854 = 603.0 lb goes radially to the shell.
    ''' </summary>
    Private Function Prad() As Units.Force 'The load radially without gussets
        If _Prad Is Nothing Then
            _Prad = New Units.Force(Me, Html.Subscript("P", "rad"), $"Load Radially to Shell: {P()}*{Sgus()}/({Sgus()}+{Srad()})", parameter:="Prad") With
                {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds * Sgus.Inches / (Sgus.Inches + Srad.Inches))}
        End If
        Return _Prad
    End Function

    ''' <summary>
    ''' Modifies shell to accommodate gusset local stress
    ''' </summary>
    ''' <returns></returns>
    Public Property Hge As Units.Length 'Gusset height used to account for shell area
    ''' <summary>
    ''' One gusset per bolt, so the gusset spacing equals the arc spacing of the bolts.
    ''' </summary>
    Private Function Sgus() As Units.Length
        If _Sgus Is Nothing Then
            _Sgus = New Units.Length(Me, Html.Subscript("s", "gus"), $"Gusset Spacing: π•{FlangeBCD}/{Nbolt()}", parameter:="Sgus") With
                {.SetDefaultValue = Units.Length.From.Inches(PI * FlangeBCD.Inches / Nbolt.Value)}
        End If
        Return _Sgus
    End Function
    ''' <summary>
    ''' Uses the stack diameter Ds, not the weld diameter. Example: (30 - 24)/2 = 3 in.
    ''' </summary>
    Private Function Srad() As Units.Length
        If _Srad Is Nothing Then
            _Srad = New Units.Length(Me, Html.Subscript("s", "rad"), $"Radial Bolt Dist: 0.5•({FlangeBCD}-{Ds})", parameter:="Srad") With
                {.SetDefaultValue = Units.Length.From.Inches(0.5 * (FlangeBCD.Inches - Ds.Inches))}
        End If
        Return _Srad
    End Function
    ''' <summary>
    ''' Shell thickness needed for the local gusset load: √(1.5·Pgus·b/(π·Fys·F·Hge)), where F is
    ''' the stress adjustment factor and Hge is 1.5 times the gusset height.
    ''' </summary>
    Private Function Treqdlo() As Units.Length 'Shell thickness required for local discontinuity stress due to gusset load
        Return New Units.Length(Me, Html.Subscript("T", "s_reqd"), $"Shell Thk req'd for Local Stress:[1.5•{Pgus()}•{b()}/(π•{Fys()}•{StressAdjustmentFactor()}•{Hge})]{Html.Superscript("", "0.5")}", parameter:="Treqdlo") With
            {.SetDefaultValue = Units.Length.From.Inches((1.5 * Pgus.Pounds * b.Inches / (PI * Fys.PSI * StressAdjustmentFactor() * Hge.Inches)) ^ 0.5)}
    End Function
    ''' <summary>
    ''' Required shell thickness over the thinner adjoining wall.
    ''' </summary>
    Private Function URshell() As Parameter 'Unity Ratio for Shell
        Return New Parameter(Html.Subscript("UR", "shell"), $"Unity Ratio Shell: {Treqdlo()}/{Ts}", Treqdlo() / Ts.Inches, Unit:=Unit.Unity.Places3)
    End Function

    ''' <summary>
    ''' Runs one load case. It clears the caches, stores the context, then builds the report. Each
    ''' result is computed on first use, so the order of the Add calls fixes which load reaches the
    ''' cached prying functions first.
    ''' </summary>
    Public Function Calculations(_RisElem_Above As ClsRisElem, _RisElem_Below As ClsRisElem, _Config As ClsConfig, _ASD As Boolean, LoadNum As Integer, LoadDesc As String, _Forces As ClsMembEndForce, SFWorstCase As ClsWorstCase_Collection, _BoltSpacingMultiple As Double, _BoltSpacing As Double, _Combo As ClsLoadCombo) As ClsOutput_Collection

        'Initializes all "private" variables that are holding values, from the previous calculation (zero's out old values)
        Initialize()

        'The purpose of the DisableValidation and Validate section is so that the user can obtain the calculation results without formally triggering the validation. This allows values to be updated and results calculated and shared
        'without forcing the user to clear the errors out.  It also ensures the same value is input on every sheet in the input screen.
        DisableValidation = True
        ' These assignments must come before any cached function is read, because Ts, Fys, the
        ' loads and every allowable depend on them.
        RisElem_Above = _RisElem_Above
        RisElem_Below = _RisElem_Below
        Config = _Config
        Forces = _Forces
        Combo = _Combo
        ASD = _ASD
        BoltSpacingMultiple = _BoltSpacingMultiple
        BoltSpacing = _BoltSpacing

        ' The report opens with the input echo so the dimensions precede the results.
        Dim Local = New ClsOutput_Collection From {
            InputEchoBase()
            }
        With Local
            .AddLine("Stack Shell:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            .AddEntries2Col({Ds, Ts, Fys})
            .AddBlank()
            .AddLine("Flange Loads:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            .Add({M, V, S, Tr})
            .Add({PublicConst.Blank})
            ' The spacing check appears only when a limit was supplied; an explicit spacing skips
            ' the multiple line. In both cases the same ratio goes into the worst-case list.
            If _BoltSpacingMultiple > 0 Or _BoltSpacing > 0 Then
                .AddLine("Check Bolt Spacing:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
                If _BoltSpacing > 0 Then
                    .Add({Sp, Spmax, URspace, PublicConst.Blank})
                    SFWorstCase.AddRatio("Max Bolt Spacing", URspace.Value, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
                Else
                    .Add({Sp, Bspace, Spmax, URspace, PublicConst.Blank})
                    SFWorstCase.AddRatio("Max Bolt Spacing", URspace.Value, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
                End If
            End If
            .AddLine("Bolt Pre-Load:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            ' In the no-gusset case Fmin reaches Q, and through it Alpha and Tc with the full bolt
            ' load P, so those caches are fixed here before the flange section.
            .Add({P, Abolt, Km, Kb, CC, Fi, Tb, Fmin, Fact, URpreload, PublicConst.Blank})
            SFWorstCase.AddRatio("Bolt Tension", URtens.Value, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
            ' The preload ratio is recorded only when this load case is currently the worst one
            ' for bolt tension.
            If SFWorstCase.FindWorst_LoadNum("Bolt Tension") = LoadNum Then
                SFWorstCase.AddRatio("Bolt Preload", Fmin / Fact, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
            End If
            .AddLine("Bolt Tension:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            .Add({Fb, frv, Ft, Fballow, URtens, PublicConst.Blank})
            .AddLine("Bolt Shear:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            .Add({Sh, Fv, Sallow, URshear, PublicConst.Blank})
            ' Shown when the bolt shear alone exceeds its allowable; later results may be
            ' infinite.
            If URshear > 1 Then .AddLine($"Since {URshear()}>1 there is no excess capacity in the bolt for tension and so {Ft()}=0 and many of the equations will become infinity. The bolting overload must be addressed before the remaining results will be meaningful.", Colors.Red, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold) : .AddBlank()
            SFWorstCase.AddRatio("Bolt Shear", URshear.Value, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
            .AddLine("Welding:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            .Add({Dw, Iw, Jw, Aw, Fba, Sw, URweld})
            SFWorstCase.AddRatio("Weld Stress", URweld, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)

            .AddBlank()
            .AddLine($"Design Flange {If(IsGusset, "with Gussets", "without Gussets")}:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
            ' Gusseted flanges split the bolt load into a between-gusset part and a radial prying
            ' part; plain flanges go through the full prying method with the prying force Q.
            If IsGusset Then
                .Add({Fbwp, b, PublicConst.Blank})

                .AddLine("Determine Portion of Bolt Load going to Gussets and Radially to Shell:", Colors.Goldenrod, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Regular)
                .Add({Sgus, Srad, Pgus, Prad, PublicConst.Blank})
                .AddLine("Flange Required Thickness Based Upon Load Going to Gussets:", Colors.Goldenrod, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Regular)
                .Add({Mgus, Treqd_BetweenGussets, PublicConst.Blank})
                .AddLine("Flange Required Thickness Based Upon Load Going Radially to Shell (AISC Prying Method):", Colors.Goldenrod, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Regular)
                ' In the gusset branch these are the first calls to reach the cached prying
                ' functions, so Alphap, Tc and Alpha hold values for the radial load Prad, which
                ' Treqd_Radial then reuses.
                .Add({Bp, Ln, Lg, Delta, Alphap(Prad), Tc(Prad), Alpha(Prad), Treqd_Radial(), PublicConst.Blank})
                .AddLine("Flange Required Thickness Based upon Worst Case:", Colors.Goldenrod, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Regular)
                .Add({Treqd, URthk, PublicConst.Blank})
                .AddLine("Local Stress in Shell Due to Gussets:", Colors.Goldenrod, HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Regular)
                .Add({Hge, StressAdjustmentFactor, Treqdlo, Ts, URshell})
                .AddBlank()
                .AddLine("Gusset Calculations:", HorizontalAlignment:=HorizontalAlignment.Left, FontStyle:=General.HTMLFontStyle.Bold)
                .Add({Hg, Tg, SFlat, Wflg, C, Theta, Phi, Gamma, Wg, Ag, Sg, Lgus, rg, es, ecc, Slend, Force, fga, Faallow, fgb, Fbsp, URgus})
                .AddBlank()
                SFWorstCase.AddRatio("Flange Thk", URthk, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
                SFWorstCase.AddRatio("Shell Thk", URshell, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
            Else
                .Add({Fbwp, Ln, Lg, Delta, Ap, Bf, Af})
                .Add({Bp, Rho, Beta(), Alphap(), Tc(), Alpha(), Q(), Treqd, URthk})
                SFWorstCase.AddRatio("Flange Thk", URthk, 1, LoadNum, Config.IsHot, Config.Corroded, 0, 0, False, LoadDesc)
            End If
            .AddBlank()
        End With
        ' Validation is released only after every result has been read.
        DisableValidation = False

        Return Local.With
    End Function

End Class
