' Holds one material entry of a stack riser: the top elevation of a material range, a material
' specification, and density plus hot and cold properties (yield, modulus, allowable, thermal
' expansion, ultimate) at temperatures Th and Tc. Each *Value getter returns a user-entered
' backing field when Override is on. Otherwise it derives the value from the material database row
' at Th or Tc, scaling stresses by 1000 and optionally applying European reduction factors. Unit
' wrappers name those properties through BaseOverride, and UserInput lists them for the edit form,
' whose layout changes with DetailedEntry. FileIO reads or writes every value; after a read,
' VerifyMatlSpec compares the stored numbers with the database to decide the Override state.
Imports System.Windows
Imports System.Windows.Media
<Serializable>
Public Class ClsRisMatl
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput, IElevation

#Region " Constructors "
    ''' <summary>
    ''' Default entry: A-36 for both the lookup and override names, 350 °F hot and 70 °F cold, with
    ''' database values used because Override is off.
    ''' </summary>
    Public Sub New()
        MaterialSpecificationLookup = "A-36"
        MaterialSpecificationOverride = "A-36"
        Override.Value = False

        Th.Fahrenheit.Value = 350
        Tc.Fahrenheit.Value = 70

        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Override is cleared before the lookup name is assigned, so the lookup setter also copies the
    ''' name into MaterialSpecificationOverride.
    ''' </summary>
    Public Sub New(_MaterialSpec As String,
                     _HotTemp As Double, _ColdTemp As Double)
        Override.Value = False
        MaterialSpecificationLookup = _MaterialSpec

        Th.Fahrenheit.Value = _HotTemp
        Tc.Fahrenheit.Value = _ColdTemp

        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Restores a fully specified entry; the explicit property values only take effect through the
    ''' *Value getters when _Override is True, since otherwise the database row wins.
    ''' </summary>
    Public Sub New(_MaterialSpecLookup As String, _MaterialSpecificationOverride As String, _Override As Boolean, _Elev As Double, _Density As Double,
                         _Hot_Temp As Double, _Hot_Fy As Double, _Hot_E As Double, _Hot_Allow As Double, _Hot_Alpha As Double,
                         _Cold_Temp As Double, _Cold_Fy As Double, _Cold_E As Double, _Cold_Allow As Double, _Cold_Alpha As Double, _Hot_Tensile As Double, _Cold_Tensile As Double, Optional _MilTol As Double = 1)
        MaterialSpecificationLookup = _MaterialSpecLookup
        MaterialSpecificationOverride = _MaterialSpecificationOverride
        Override.Value = _Override

        Elevation = _Elev

        Density.LbPerCubicFt.Value = _Density

        Th.Fahrenheit.Value = _Hot_Temp
        Fyh.PSI.Value = _Hot_Fy
        Sah.PSI.Value = _Hot_Allow
        Eh.PSI.Value = _Hot_E
        Alphah.Fahrenheit.Value = _Hot_Alpha

        Tc.Fahrenheit.Value = _Cold_Temp
        Fyc.PSI.Value = _Cold_Fy
        Ec.PSI.Value = _Cold_E
        Sac.PSI.Value = _Cold_Allow
        Alphac.Fahrenheit.Value = _Cold_Alpha

        Fuh.PSI.Value = _Hot_Tensile
        Fuc.PSI.Value = _Cold_Tensile

        ' MilTol defaults to 1 here, while FileIO falls back to 0 when the key is absent.
        MilTol = _MilTol
        DisableValidation = False
    End Sub
#End Region

#Region " Properties "

#Region " Common "
    ''' <summary>
    ''' Description and tooltip text are concatenated into the ElevUI help text, separated by ". ".
    ''' </summary>
    Private ElevDesc As Object = "Top Elevation of Material Range"
    Private ElevToolTip As Object = "Enter the elevation for the top of the material range.  The material is specified from the Top of the stack down to the bottom of the stack.  It is a cascading input, meaning that the material will be as specified on this level, until you go down to the next material specified.  For example, entering the material:" & Environment.NewLine & Environment.NewLine & "100 ft   A-36" & Environment.NewLine & "50 ft   A-516-70" & Environment.NewLine & Environment.NewLine & "this will indicate that the A-36 material extends from 100 to 50, and then A-516-70 from 50 to the bottom of the stack."
    ''' <summary>
    ''' The elevation field is disabled when this entry's elevation equals, within 0.01, that of the
    ''' first entry in the parent ClsRisMatl_Collection; with no parent or no entries, the
    ''' comparison is against 0.
    ''' </summary>
    Public Property ElevUI As New UIEntry(Me, "Elevation", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Elevation.Flex3, "Elevation", ElevDesc & ". " & ElevToolTip, "ElevUI") With {.SetEnable = Function(x As ClsRisMatl) x.Elevation.IsNotEqual(If(Parents.GetParent(Of ClsRisMatl_Collection)(Me)?(0)?.Elevation, 0), 0.01), .Description = ElevDesc}
    Private _elevation As Double
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            ' The first entry is pinned to RiserHt on every read, so the top range always starts
            ' at the riser height and any stored value for it is replaced.
            If IsFirstItem Then _elevation = RiserHt
            Return _elevation
        End Get
        Set(Value As Double)
            _elevation = Value
            ' Validation runs on every assignment, including during construction and FileIO reads.
            Validate()
        End Set
    End Property
    Public Property Override As New Units.Boolean(Me, "Override", "Override Material Properties", MaterialHelp.MaterialHelpOverride, "Override")
    Public Property MatlSpecBtnUI As New UIButton(Me, "MatlSpec", "Material", "Click to select the material specification, or to manually specify your own material properties.", "MatlSpecBtnUI") With {.ClickMethod = AddressOf MatlSpecBtnClick, .Description = "Material Specification"}
    ''' <summary>
    ''' DetailedEntry switches UserInput to the spec dropdown, override text box and database button
    ''' while the dialog is open.
    ''' </summary>
    Private Sub MatlSpecBtnClick()
        DetailedEntry = True
        ' Validate runs only when the dialog returns True; DetailedEntry is reset on both paths,
        ' so the compact layout comes back even on cancel.
        If WPFUserInput.Edit(Me, "Material", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            DetailedEntry = False
            Validate()
        End If
        DetailedEntry = False
    End Sub
    ''' <summary>
    ''' True only when the exact spec string appears in the database list; the comparison follows
    ''' List.IndexOf equality.
    ''' </summary>
    Private Function MaterialExists(_MatlSpec As String) As Boolean
        Return (MaterialPropertiesMaster.List_All.IndexOf(_MatlSpec) >= 0)
    End Function
    ''' <summary>
    ''' Reads and writes whichever name is active: the override name when Override is on, the lookup
    ''' name otherwise.
    ''' </summary>
    Public Property MatlSpec As String
        Get
            If Override Then Return MaterialSpecificationOverride Else Return _materialSpecificationLookup
        End Get
        Set(Value As String)
            If Override Then MaterialSpecificationOverride = Value Else MaterialSpecificationLookup = Value
        End Set
    End Property
    Public ReadOnly Property MaterialSpecificationList As List(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property
    Private _materialSpecificationLookup As String
    Public Property MaterialSpecificationLookup As String
        Get
            Return _materialSpecificationLookup
        End Get
        Set(Value As String)
            _materialSpecificationLookup = Value
            ' While Override is off, the override name tracks the lookup name, so switching
            ' Override on starts from the currently selected material.
            If Not Override Then MaterialSpecificationOverride = Value
            Validate()
        End Set
    End Property
    Public Property MaterialSpecification As String
        Get
            If Override Then Return MaterialSpecificationOverride Else Return MaterialSpecificationLookup
        End Get
        Set(Value As String)
            If Override Then MaterialSpecificationOverride = Value Else MaterialSpecificationLookup = Value
        End Set
    End Property
    Public Property MaterialSpecificationLookupUI As New UIDropDown(Me, "MaterialSpecificationLookup", "Spec", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationLookupUI") With {.Description = "Material Specification", .BindItemSource = "MaterialSpecificationList", .SetVisibility = Function(x As ClsRisMatl) Not x.Override}
    ''' <summary>
    ''' Fetches the database entry for the lookup name on each access; nothing is cached, so a spec
    ''' change takes effect on the next read.
    ''' </summary>
    Private ReadOnly Property LookupMatl() As MaterialPropertiesStruc
        Get
            Return MaterialPropertiesMaster.GetMaterial(MaterialSpecificationLookup)
        End Get
    End Property
    ''' <summary>
    ''' Row for the hot temperature; used by every hot getter and, when European reduction is off,
    ''' by the hot yield and modulus.
    ''' </summary>
    Private ReadOnly Property LookupMatlHot() As MaterialPropertyRow
        Get
            Return LookupMatl.PropertiesAtTemperature(Th.Fahrenheit)
        End Get
    End Property
    ''' <summary>
    ''' Row for the cold temperature; the European branches also use it for the hot yield and
    ''' modulus before applying the reduction.
    ''' </summary>
    Private ReadOnly Property LookupMatlCold() As MaterialPropertyRow
        Get
            Return LookupMatl.PropertiesAtTemperature(Tc.Fahrenheit)
        End Get
    End Property
    Public Property MaterialSpecificationOverride As String
    ''' <summary>
    ''' Visible only when Override is on, the reverse of the lookup dropdown, so just one name input
    ''' shows at a time.
    ''' </summary>
    Public Property MaterialSpecificationOverrideUI As New UIString(Me, "MaterialSpecificationOverride", "SpecOverride", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationOverrideUI") With {.Description = "Material Specification", .BindItemSource = "MaterialSpecificationList", .SetVisibility = Function(x As ClsRisMatl) x.Override}

    Public Property MaterialDatabase As String = "Click for Database"
    Public Property MaterialDatabaseUI As New UIButton(Me, "MaterialDatabase", "Database", "Click to open the material database.  Use this if you want to take a more detailed look at the database or add a custom material to it.", "MaterialDatabaseUI") With {.Description = "Material Database", .ClickMethod = AddressOf MaterialDatabaseClick}
    Private Sub MaterialDatabaseClick()
        MaterialPropertiesMaster.EditDatabase()
    End Sub

    ''' <summary>
    ''' Appended to every property tooltip.
    ''' </summary>
    Private ReadOnly Property Suffix As String = "  Click the material specification button to change the properties."
#End Region

#Region " Density "
    Private DensityDesc As Object = "Material Density"
    Private _DensityValue As Double
    ''' <summary>
    ''' Returns the stored density only under Override; otherwise the database density is returned
    ''' and the stored value is kept but not shown.
    ''' </summary>
    Public Property DensityValue As Double
        Get
            If Override Then Return _DensityValue Else Return LookupMatl.Density
        End Get
        Set(Value As Double)
            _DensityValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Editable only under Override, matching the getter rule above.
    ''' </summary>
    Public Property Density As New Units.Density(Me, "Density", DensityDesc, Nothing, PublicConst.Sign.Signed, "Density") With {.BaseOverride = "DensityValue", .ToolTip = MaterialHelp.MaterialHelpDensity & Suffix, .SetEnable = Function(x As ClsRisMatl) x.Override}
#End Region

#Region " Hot "
#Region " Temperature - Hot "
    Private ThDesc As Object = "Hot Temperature"
    ''' <summary>
    ''' Hot-side entries are coloured red and cold-side entries light blue in the form.
    ''' </summary>
    Public Property Th As New Units.Temperature(Me, Html.Subscript("T", "h"), ThDesc, MaterialHelp.MaterialTooltip(ThDesc, MaterialHelp.MaterialHelpTempHot, Suffix), PublicConst.Sign.Signed, "Th") With {.HeaderColor = Brushes.Red, .Col0Color = Brushes.Red}
#End Region

#Region " Yield Stress - Hot "
    ''' <summary>
    ''' True only when the active stress code is "EURO" and the European stress settings ask for
    ''' material reduction factors.
    ''' </summary>
    Public ReadOnly Property UseEuroReduction As Boolean '  20170921
        Get
            Return GlobalValretroStack.StackSys?.Codes?.Code_Stress = "EURO" And GlobalValretroStack.StackSys?.Codes?.Stress_Euro?.UseMatlReductionFactor
        End Get
    End Property
    Public ReadOnly Property Euro As ClsStress_Elem_Euro  ' 20170921
        Get
            Return _Euro
        End Get
    End Property
    ''' <summary>
    ''' Parent is set to this entry so the reduction calculator can reach it.
    ''' </summary>
    Private _Euro As New ClsStress_Elem_Euro With {.Parent = Me}
    Private FyhDesc As Object = "Hot Yield Stress"
    Private _FyhValue As Double
    Public Property FyhValue() As Double
        Get
            If UseEuroReduction Then '  20170921
                ' 20240412 when we check this matrial's reduction factor we always want to check the Cold compare.
                Dim EuroRed As Parameter = If(GlobalValretroStack.StackSys.Codes.Stress_Euro.UseYieldReduction,
                    Euro.FyReduction(Th.Fahrenheit, MaterialSpecificationLookup),
                    Euro.FypReduction(Th.Fahrenheit, MaterialSpecificationLookup))
                ' Cold-row yield times 1000, times a factor at the hot temperature: FyReduction
                ' when UseYieldReduction is set, FypReduction otherwise. For example, a row yield
                ' of 36 gives 36000 psi before the factor.
                Return If(Override, _FyhValue, LookupMatlCold.YieldStress * 1000 * EuroRed)
            Else
                ' Without European reduction, the hot-row yield times 1000 gives psi, the same
                ' units the constructor writes through Fyh.PSI.
                Return If(Override, _FyhValue, LookupMatlHot.YieldStress * 1000)
            End If
        End Get
        Set(Value As Double)
            _FyhValue = Value
        End Set
    End Property
    Public Property Fyh As New Units.Stress(Me, Html.Subscript("F", "yh"), FyhDesc, Nothing, PublicConst.Sign.Signed, "Fyh") With {.BaseOverride = "FyhValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.Red, .Col0Color = Brushes.Red, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(FyhDesc, MaterialHelp.MaterialHelpYieldStress, Suffix)}
#End Region

#Region " Modulus of Elasticity - Hot "
    Private EhDesc As Object = "Hot Modulus of Elasticity"
    Private _EhValue As Double
    Public Property EhValue() As Double
        Get
            If Not Override Then ' 20170921
                If UseEuroReduction Then
                    ' Mirrors the yield rule: cold-row modulus scaled by 1000, times EReduction
                    ' evaluated at Th for the lookup material.
                    Return LookupMatlCold.ModulusOfElasticity * 1000 * Euro.EReduction(Th.Fahrenheit, MaterialSpecificationLookup)
                Else
                    Return LookupMatlHot.ModulusOfElasticity * 1000
                End If
            Else
                Return _EhValue
            End If
        End Get
        Set(Value As Double)
            _EhValue = Value
        End Set
    End Property
    Public Property Eh As New Units.Stress(Me, Html.Subscript("E", "h"), EhDesc, Nothing, PublicConst.Sign.Signed, "Eh") With {.BaseOverride = "EhValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.Red, .Col0Color = Brushes.Red, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(EhDesc, MaterialHelp.MaterialHelpModOfE, Suffix)}
#End Region

#Region " Allowable Tensile Stress - Hot "
    Private SahDesc As Object = "Hot Allowable Tensile Stress"
    Private _SahValue As Double
    ''' <summary>
    ''' The allowable stress has no European branch; it always comes from the hot row when not
    ''' overridden.
    ''' </summary>
    Public Property SahValue() As Double
        Get
            Return If(Override, _SahValue, LookupMatlHot.AllowTensileStress * 1000)
        End Get
        Set(Value As Double)
            _SahValue = Value
        End Set
    End Property
    Public Property Sah As New Units.Stress(Me, Html.Subscript("S", "ah"), SahDesc, Nothing, PublicConst.Sign.Signed, "Sah") With {.BaseOverride = "SahValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.Red, .Col0Color = Brushes.Red, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(SahDesc, MaterialHelp.MaterialHelpAllowableStress, Suffix)}
#End Region

#Region " Coeff of Thermal Expansion - Hot "
    Private AlphahDesc As Object = "Hot Coefficient of Thermal Expansion"
    Private _AlphahValue As Double
    Public Property AlphahValue() As Double
        Get
            ' Expansion coefficients come from the row unscaled, unlike the stresses.
            Return If(Override, _AlphahValue, LookupMatlHot.CoeffOfExpansion)
        End Get
        Set(Value As Double)
            _AlphahValue = Value
        End Set
    End Property
    Public Property Alphah As New Units.ThermalExpansion(Me, Html.Subscript("α", "h"), AlphahDesc, Nothing, PublicConst.Sign.Signed, "Alphah") With {.BaseOverride = "AlphahValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.Red, .Col0Color = Brushes.Red, .ToolTip = MaterialHelp.MaterialTooltip(AlphahDesc, MaterialHelp.MaterialHelpCoeffOfExp, Suffix)}
#End Region

#Region " Ultimate Strength - Hot "
    Private FuhDesc As Object = "Hot Ultimate Tensile Stress"
    Private _FuhValue As Double
    Public Property FuhValue() As Double
        Get
            ' Ultimate stress follows the same hot-row, times-1000 rule as the allowable.
            Return If(Override, _FuhValue, LookupMatlHot.UltTensileStress * 1000)
        End Get
        Set(Value As Double)
            _FuhValue = Value
        End Set
    End Property
    Public Property Fuh As New Units.Stress(Me, Html.Subscript("F", "uh"), FuhDesc, Nothing, PublicConst.Sign.Signed, "Fuh") With {.BaseOverride = "FuhValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.Red, .Col0Color = Brushes.Red, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(FuhDesc, MaterialHelp.MaterialHelpUltimateTensile, Suffix)}
#End Region
#End Region

#Region " Cold "
#Region " Temperature - Cold "
    Private TcDesc As Object = "Cold Temperature"
    ''' <summary>
    ''' Justify = 1 is set only on the cold-side entries.
    ''' </summary>
    Public Property Tc As New Units.Temperature(Me, Html.Subscript("T", "c"), TcDesc, MaterialHelp.MaterialTooltip(TcDesc, MaterialHelp.MaterialHelpTempCold, Suffix), PublicConst.Sign.Signed, "Tc") With {.HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .Justify = 1}
#End Region

#Region " Yield Stress - Cold "
    Private FycDesc As Object = "Cold Yield Stress"
    Private _FycValue As Double
    Public Property FycValue() As Double
        Get
            ' All cold getters read the Tc row directly; the European reduction applies to the hot
            ' yield and modulus only.
            Return If(Override, _FycValue, LookupMatlCold.YieldStress * 1000)
        End Get
        Set(Value As Double)
            _FycValue = Value
        End Set
    End Property
    Public Property Fyc As New Units.Stress(Me, Html.Subscript("F", "yc"), FycDesc, Nothing, PublicConst.Sign.Signed, "Fyc") With {.BaseOverride = "FycValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(FycDesc, MaterialHelp.MaterialHelpYieldStress, Suffix), .Justify = 1}
#End Region

#Region " Modulus of Elasticity - Cold "
    Private EcDesc As Object = "Cold Modulus of Elasticity"
    Private _EcValue As Double
    Public Property EcValue() As Double
        Get
            Return If(Override, _EcValue, LookupMatlCold.ModulusOfElasticity * 1000)
        End Get
        Set(Value As Double)
            _EcValue = Value
        End Set
    End Property
    Public Property Ec As New Units.Stress(Me, Html.Subscript("E", "c"), EcDesc, Nothing, PublicConst.Sign.Signed, "Ec") With {.BaseOverride = "EcValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(EcDesc, MaterialHelp.MaterialHelpModOfE, Suffix), .Justify = 1}
#End Region

#Region " Allowable Tensile Stress - Cold "
    Private SacDesc As Object = "Cold Allowable Tensile Stress"
    Private _SacValue As Double
    Public Property SacValue() As Double
        Get
            Return If(Override, _SacValue, LookupMatlCold.AllowTensileStress * 1000)
        End Get
        Set(Value As Double)
            _SacValue = Value
        End Set
    End Property
    Public Property Sac As New Units.Stress(Me, Html.Subscript("S", "ac"), SacDesc, Nothing, PublicConst.Sign.Signed, "Sac") With {.BaseOverride = "SacValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(SacDesc, MaterialHelp.MaterialHelpAllowableStress, Suffix), .Justify = 1}
#End Region

#Region " Coeff of Thermal Expansion - Cold "
    Private AlphacDesc As Object = "Cold Coefficient of Thermal Expansion"
    Private _AlphacValue As Double
    Public Property AlphacValue() As Double
        Get
            Return If(Override, _AlphacValue, LookupMatlCold.CoeffOfExpansion)
        End Get
        Set(Value As Double)
            _AlphacValue = Value
        End Set
    End Property
    Public Property Alphac As New Units.ThermalExpansion(Me, Html.Subscript("α", "c"), AlphacDesc, Nothing, PublicConst.Sign.Signed, "Alphac") With {.BaseOverride = "AlphacValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .ToolTip = MaterialHelp.MaterialTooltip(AlphacDesc, MaterialHelp.MaterialHelpCoeffOfExp, Suffix), .Justify = 1}
#End Region

#Region " Ultimate Tensile Stress - Cold "
    Private FucDesc As Object = "Cold Ultimate Tensile Stress"
    Private _FucValue As Double
    Public Property FucValue() As Double
        Get
            Return If(Override, _FucValue, LookupMatlCold.UltTensileStress * 1000)
        End Get
        Set(Value As Double)
            _FucValue = Value
        End Set
    End Property
    ''' <summary>
    ''' The literal description repeats FucDesc, while the tooltip uses FucDesc.
    ''' </summary>
    Public Property Fuc As New Units.Stress(Me, Html.Subscript("F", "uc"), "Cold Ultimate Tensile Stress", Nothing, PublicConst.Sign.Signed, "Fuc") With {.BaseOverride = "FucValue", .SetEnable = Function(x As ClsRisMatl) x.Override, .HeaderColor = Brushes.LightBlue, .Col0Color = Brushes.LightBlue, .SetDefaultPsiKPa = True, .ToolTip = MaterialHelp.MaterialTooltip(FucDesc, MaterialHelp.MaterialHelpUltimateTensile, Suffix), .Justify = 1}
#End Region
#End Region

    ''' <summary>
    ''' Builds a new list on each read, so the form reflects the current DetailedEntry state; cold
    ''' entries are listed before hot ones.
    ''' </summary>
    Public ReadOnly Property UserInput As System.Collections.Generic.IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Dim list As New List(Of IEntry)
            With list
                .Add(ElevUI)
                .Add(Override)

                ' In detailed mode both name inputs are added and their SetVisibility rules show
                ' one; in compact mode a single button opens the detailed dialog.
                If DetailedEntry Then
                    .Add(MaterialSpecificationLookupUI)
                    .Add(MaterialSpecificationOverrideUI)
                Else
                    .Add(MatlSpecBtnUI)
                End If

                .Add(Density)

                .Add(Tc)
                .Add(Fyc)
                .Add(Ec)
                .Add(Sac)
                .Add(Alphac)
                .Add(Fuc)

                .Add(Th)
                .Add(Fyh)
                .Add(Eh)
                .Add(Sah)
                .Add(Alphah)
                .Add(Fuh)

                ' The database editor button is only offered inside the detailed dialog.
                If DetailedEntry Then
                    .Add(MaterialDatabaseUI)
                End If
            End With
            Return list
        End Get
    End Property
    ''' <summary>
    ''' Adds introductory text and an article link to the help output, then passes it with the
    ''' UserInput entries to HelpBuilder.Standard under the "Stack Material" heading.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                          Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim OutputCol As New ClsOutput_Collection
            OutputCol.AddLineMulti("This form is used to enter the material for the stack.  Start at the top of the stack, and then work down.  The material at each level is assume to be the same from the elevation specified until the next material change or base is reached.  For example, entering the material:" & Environment.NewLine & Environment.NewLine & "100 ft   A-36" & Environment.NewLine & "50 ft   A-516-70" & Environment.NewLine & Environment.NewLine & "this will indicate that the A-36 material extends from 100 to 50, and then A-516-70 from 50 to the bottom of the stack.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            OutputCol.AddBlank()
            OutputCol.AddLineMulti("Here is an article related to materials that may be helpful if you are wanting to add custom materials that are not in the database:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            OutputCol.AddBlank()
            OutputCol.AddURL("", "https://helpdesk.example/a/solutions/articles/43000613080", "The Material I need is not in the Database", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            OutputCol.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Stack Material", "Stack Material", "", "",
                                                     OutputCol.With,
                                                     TOCLevel,
                                                     HeaderTextHorizontalAlignment)
        End Get
    End Property

#Region " Hidden Properties "
    ''' <summary>
    ''' Hand-set tolerance value stored with the entry; this class only stores it and reads or
    ''' writes it in FileIO.
    ''' </summary>
    Public Property MilTol As Double
    ''' <summary>
    ''' True only while the material dialog opened by MatlSpecBtnClick is active.
    ''' </summary>
    Private DetailedEntry As Boolean = False
    ''' <summary>
    ''' Accumulator for VerifyMatlSpec: reset to True, then set False by any CheckValue mismatch.
    ''' </summary>
    Private Match As Object = True
#End Region

#End Region

#Region " Methods "
    ''' <summary>
    ''' The same sequence of keys serves both reading and writing, so keys and order must stay in
    ''' step for older files to load.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        Dim _override As Boolean
        ValretroFileIO.LineIO(prefix & "LookupMatlSpec", MaterialSpecificationLookup, "A-36")
        ValretroFileIO.LineIO(prefix & "OverrideMatlSpec", MaterialSpecificationOverride, "Custom Matl")

        ' On read, the stored flag goes into a local, and Override is forced on so the *Value
        ' getters return the loaded backing fields rather than database values while
        ' VerifyMatlSpec compares them.
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ValretroFileIO.LineIO(prefix & "Override", _override, False)
            Override.Value = True
        Else
            ' On write, the Override wrapper saves its own value under the same key.
            Override.All.LineIO(prefix & "Override", False)
        End If

        ' Elevation is read through its property, so the setter runs Validate and the first entry
        ' is pinned to RiserHt on the next read.
        ValretroFileIO.LineIO(prefix & "Elev", Elevation, 0)
        ValretroFileIO.LineIO(prefix & "MilTol", MilTol, 0)

        Density.LbPerCubicFt.LineIO(prefix & "Density", 0)

        Th.Fahrenheit.LineIO(prefix & "Hot_Temp", 0)
        Fyh.PSI.LineIO(prefix & "Hot_Fy", 0)
        Eh.PSI.LineIO(prefix & "Hot_E", 0)
        Sah.PSI.LineIO(prefix & "Hot_Allow", 0)
        Alphah.Fahrenheit.LineIO(prefix & "Hot_Alpha", 0)
        Fuh.PSI.LineIO(prefix & "Hot_Tensile", 0)

        Tc.Fahrenheit.LineIO(prefix & "Cold_Temp", 0)
        Fyc.PSI.LineIO(prefix & "Cold_Fy", 0)
        Ec.PSI.LineIO(prefix & "Cold_E", 0)
        Sac.PSI.LineIO(prefix & "Cold_Allow", 0)
        Alphac.Fahrenheit.LineIO(prefix & "Cold_Alpha", 0)
        Fuc.PSI.LineIO(prefix & "Cold_Tensile", 0)

        ' After a read, the final Override state is set from whether the stored properties still
        ' match the database, not from the saved flag.
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ' If every property matches, Override is cleared so later database changes flow
            ' through. Any mismatch keeps Override on so the loaded values stay in use.
            If VerifyMatlSpec() Then
                Override.Value = False
            Else
                Override.Value = True
                ' When the file had not been overridden but the values differ, the lookup name is
                ' copied into the override name so the displayed spec stays the same.
                If Not _override Then MaterialSpecificationOverride = MaterialSpecificationLookup
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every lookup-derived value depends on the spec, the override state and both temperatures, so
    ''' all unit wrappers raise change notifications here to refresh bound views.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' Entries not attached to a riser only have their errors cleared; elevation and parent
        ' checks are skipped.
        If Not IsRiser() Then Exit Sub
        Header = "Stack Material"
        ValidateElevation("Elevation", Elevation, Header)
        ValidateParent()
        RaisePropertyChanged("MatlSpec")
        RaisePropertyChanged("Elevation")
        RaisePropertyChanged("IsNotFirstItem")
        Override.RaisePropertyChanged()
        Density.RaisePropertyChanged()
        Th.RaisePropertyChanged() : Tc.RaisePropertyChanged()
        Fyc.RaisePropertyChanged() : Fyh.RaisePropertyChanged()
        Ec.RaisePropertyChanged() : Eh.RaisePropertyChanged()
        Sac.RaisePropertyChanged() : Sah.RaisePropertyChanged()
        Fuh.RaisePropertyChanged() : Fuc.RaisePropertyChanged()
        Alphah.RaisePropertyChanged() : Alphac.RaisePropertyChanged()
        RaisePropertyChanged("MaterialSpecificationLookupUI")
        RaisePropertyChanged("MaterialSpecificationOverrideUI")
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub
    ''' <summary>
    ''' Takes the stored value ByRef. When IsMatch returns False for the pair and tolerance, Match
    ''' becomes False, and a stored value of zero or less is replaced by the lookup value. For
    ''' example, a stored 0 against a lookup 36000 records a mismatch and sets 36000.
    ''' </summary>
    Private Sub CheckValue(ByRef PropertyValue As Double, LookupValue As Double, ToleranceDifference As Double)
        If ValretroFunctions.IsMatch(PropertyValue, LookupValue, ToleranceDifference) = False Then
            Match = False
            If PropertyValue <= 0 Then PropertyValue = LookupValue
        End If
    End Sub
    ''' <summary>
    ''' Must run with Override on: the property arguments then resolve to their backing fields, and
    ''' VB writes any replaced value back through the setter after each call.
    ''' </summary>
    Private Function VerifyMatlSpec() As Boolean
        Match = True
        ' Density is compared with a tolerance of 10; stresses mostly 100, the cold modulus 1000,
        ' expansion 0.0000001.
        CheckValue(DensityValue, LookupMatl.Density, 10)
        ' The reference values are built the same way as the FyhValue and EhValue getters, with a
        ' factor of 1 when European reduction is off.
        Dim EuroRed As Parameter = If(UseEuroReduction, If(GlobalValretroStack.StackSys.Codes.Stress_Euro.UseYieldReduction,
                                                           Euro.FyReduction(Th.Fahrenheit, MaterialSpecificationLookup),
                                                           Euro.FypReduction(Th.Fahrenheit, MaterialSpecificationLookup)
                                                           ), New Parameter("", 1))
        Dim EuroModRed As Parameter = If(UseEuroReduction, Euro.EReduction(Th.Fahrenheit, MaterialSpecificationLookup),
                                         New Parameter("", 1))
        Dim _FyhValueX As Double = If(UseEuroReduction, LookupMatlCold.YieldStress * 1000, LookupMatlHot.YieldStress * 1000)
        Dim _EhValueX As Double = If(UseEuroReduction, LookupMatlCold.ModulusOfElasticity * 1000, LookupMatlHot.ModulusOfElasticity * 1000)
        ' The hot yield and modulus fields are passed directly, because their getters would
        ' include the European branch.
        CheckValue(_FyhValue, _FyhValueX * EuroRed, 100)
        CheckValue(_EhValue, _EhValueX * EuroModRed, 100)
        CheckValue(SahValue, LookupMatlHot.AllowTensileStress * 1000, 100)
        CheckValue(AlphahValue, LookupMatlHot.CoeffOfExpansion, 0.0000001)
        CheckValue(FuhValue, LookupMatlHot.UltTensileStress * 1000, 100)

        ' Cold properties are compared against the Tc row without any reduction, matching their
        ' getters.
        CheckValue(FycValue, LookupMatlCold.YieldStress * 1000, 100)
        CheckValue(EcValue, LookupMatlCold.ModulusOfElasticity * 1000, 1000)
        CheckValue(SacValue, LookupMatlCold.AllowTensileStress * 1000, 100)
        CheckValue(AlphacValue, LookupMatlCold.CoeffOfExpansion, 0.0000001)
        CheckValue(FucValue, LookupMatlCold.UltTensileStress * 1000, 100)
        ' A single mismatch anywhere makes the result False.
        Return Match
    End Function
#End Region

End Class
