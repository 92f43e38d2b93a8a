' Holds one material choice for a component and supplies its properties at a design temperature,
' either read from the material database or typed in by the user. The Override flag picks the
' source. When it is off, the Value properties read the row that MaterialPropertiesMaster gives
' for the lookup spec at the current Fahrenheit temperature; stresses are scaled to psi and, under
' the European stress code, reduced by Euro factors. When it is on, they return stored fields
' instead. The unit entries built in the constructors are bound to those Value properties and feed
' the input form, the input echo and the Hot_ accessors. On file read, FileIO restores the stored
' values, compares them with the database and sets Override from the result.
Imports ZalsaDex.Units
Imports ZalsaDex.PublicUnits.Unit
Imports ZalsaDex.General
Imports ZalsaDex.HTML

<Serializable>
Public Class ClsMaterial
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Material Lookup Index Into Database"

    ''' <summary>
    ''' Named as the BindItemSource of both spec entries, so it fills the lookup drop-down with the
    ''' full name list from the master database.
    ''' </summary>
    Public ReadOnly Property MaterialSpecificationList As List(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property

    ''' <summary>
    ''' Material that is being looked up from database.
    ''' </summary>
    Public Property MaterialSpecificationLookup As String
        Get
            Return _MaterialSpecLookup
        End Get
        Set
            ' The field is stored first so that Validate, called below, already sees the new spec.
            _MaterialSpecLookup = Value

            ' While lookup mode is on, the override name follows the lookup name. Turning Override
            ' on therefore starts from the same spec instead of a stale or empty name.
            If Not Override Then MaterialSpecificationOverride = Value
            ' Validate runs on every set and touches Temperature and the other unit entries. Those
            ' entries must therefore exist before this setter is first used, which is why both
            ' constructors build them before assigning a spec.
            Validate()
        End Set
    End Property
    Dim _MaterialSpecLookup As String

    ''' <summary>
    ''' Actual material selection.  This could be the lookup or custom based on the Custom property.
    ''' </summary>
    Public Property MaterialSpecification As String
        Get
            ' Override is a Units.Boolean used here, and throughout the class, as a plain Boolean,
            ' so every getter follows its current value.
            Return If(Override, MaterialSpecificationOverride, MaterialSpecificationLookup)
        End Get
        Set
            ' Only the lookup branch triggers Validate; MaterialSpecificationOverride is an auto
            ' property, so setting it does no validation or notification.
            If Override Then
                MaterialSpecificationOverride = Value
            Else
                MaterialSpecificationLookup = Value
            End If

        End Set
    End Property

    Public Property MaterialSpecificationLookupUI As UIDropDown

    Private Function MaterialExists(_MatlSpec As String) As Boolean
        Return MaterialPropertiesMaster.List_All.IndexOf(_MatlSpec) >= 0
    End Function

    ''' <summary>
    ''' The material that would be looked up from the database.
    ''' </summary>
    ''' <returns></returns>
    Private ReadOnly Property LookupMatl As MaterialPropertiesStruc
        Get
            ' Nothing is cached: every lookup-mode property read fetches the material again by its
            ' current spec name.
            Return MaterialPropertiesMaster.GetMaterial(MaterialSpecificationLookup)
        End Get
    End Property


    ''' <summary>
    ''' The material property row correspoding to the material that would be looked up from the database
    ''' and the given temperature.
    ''' </summary>
    ''' <returns></returns>
    Private ReadOnly Property LookupMatlProps As MaterialPropertyRow
        Get
            ' The row is chosen by the Fahrenheit temperature, so changing Temperature moves every
            ' looked-up property to another row.
            Return LookupMatl.PropertiesAtTemperature(Temperature.Fahrenheit.Value)
        End Get
    End Property


#End Region


#Region "Euro"
    Public ReadOnly Property UseEuroReduction As Boolean
        Get
            ' True only when the active stress code is "EURO" and its European settings also ask
            ' for the material reduction factor; otherwise no Euro factor is applied anywhere in
            ' the class.
            Return GlobalValretroStack.StackSys?.Codes?.Code_Stress = "EURO" _
                And GlobalValretroStack.StackSys?.Codes?.Stress_Euro?.UseMatlReductionFactor
        End Get
    End Property

    ''' <summary>
    ''' Built at field initialisation with this object as Parent, so it exists before any
    ''' constructor body runs and can be used by the Value getters.
    ''' </summary>
    Public ReadOnly Property Euro As ClsStress_Elem_Euro = New ClsStress_Elem_Euro With {.Parent = Me}
#End Region

#Region "Material Override"


    ''' <summary>
    ''' User can force a material property manually.
    ''' </summary>
    Public Property MaterialSpecificationOverride As String

    Public Property MaterialSpecificationOverrideUI As UIString

    ''' <summary>
    ''' Used for Piping Material Override
    ''' </summary>
    ''' <remarks>Note, Override was the unfortunate name of this property in the kendo stuff.
    ''' This is a reserved word in C#, and so AD parses the property in this application as _Override.  For now I should just not use the C#
    ''' reserved name parameters... unless I fix the kendo editor so that they can come in as UIMaterialOverride.</remarks>
    Public Property [Override] As Units.Boolean

    ''' <summary>
    ''' Appended to the help text of the density and stress entries, telling the user how to unlock
    ''' those fields.
    ''' </summary>
    Private ReadOnly Property Suffix As String = "Click the material specification button to change the properties."

#End Region

#Region "Density Functions"
    ''' <summary>
    ''' Density of material that could either be overridden or looked up from database, depending on Custom flag.
    ''' </summary>
    ''' <returns></returns>
    Public Property DensityValue As Double
        Get
            ' Density is neither scaled nor reduced by Euro factors. In lookup mode the stored
            ' field is ignored, so a value set while Override is off only appears once Override is
            ' turned on.
            Return If(Override, _DensityValue, LookupMatl.Density)
        End Get
        Set(value As Double)
            _DensityValue = value
            Validate()
        End Set
    End Property
    Private _DensityValue As Double

    Public Property Density As Units.Density

    Public Property Temperature As Units.Temperature

#Region "Stress Temp Functions"


    Public Property FyValue As Double
        Get
            ' Row stresses are in thousands of psi. For example, a yield of 36 is returned as
            ' 36000 psi in lookup mode.
            If Not UseEuroReduction Then
                Return If(Override, _FyValue, LookupMatlProps.YieldStress * 1000 _
                       )
            Else
                ' UseYieldReduction selects which of the two Euro factor methods applies. Both
                ' receive the temperature and the spec name that MaterialSpecification currently
                ' gives. This factor is computed before the Override test, so the Euro methods run
                ' even when the stored value is returned.
                Dim param As Parameter = If(GlobalValretroStack.StackSys.Codes.Stress_Euro.UseYieldReduction,
                         Euro.FyReduction(Temperature.Fahrenheit, MaterialSpecification),
                         Euro.FypReduction(Temperature.Fahrenheit, MaterialSpecification))

                ' Example: a row yield of 36 with a Euro factor of 0.8 gives 36 × 1000 × 0.8 =
                ' 28800 psi.
                Return If(Override, _FyValue, LookupMatlProps.YieldStress * 1000 * param)
            End If

        End Get
        Set(value As Double)
            ' Only the stored field changes. In lookup mode the getter keeps returning the
            ' database value, so this value matters only under Override.
            _FyValue = value
            Validate()
        End Set
    End Property
    Private _FyValue As Double
    Public Property Fy As Units.Stress

    Public Property EValue As Double
        Get
            If Not UseEuroReduction Then
                Return If(Override, _EValue, LookupMatlProps.ModulusOfElasticity * 1000 _
                       )
            Else
                ' E follows the same pattern as Fy: the row value is scaled by 1000 and then
                ' multiplied by the Euro EReduction factor for the current temperature and spec.
                Return If(Override, _EValue, LookupMatlProps.ModulusOfElasticity * 1000 * Euro.EReduction(Temperature.Fahrenheit, MaterialSpecification))
            End If

        End Get
        Set(value As Double)
            _EValue = value
            Validate()
        End Set
    End Property
    Private _EValue As Double
    Public Property E As Units.Stress

    Public Property SaValue As Double
        Get
            ' Unlike Fy, E and density, this getter copies the looked-up value into the field on
            ' each lookup-mode read. Turning Override on therefore keeps the last looked-up Sa as
            ' the starting custom value.
            If Not Override Then
                _SaValue = LookupMatlProps.AllowTensileStress * 1000
            End If
            Return _SaValue
        End Get
        Set(value As Double)
            _SaValue = value
            Validate()
        End Set
    End Property
    Private _SaValue As Double
    Public Property Sa As Units.Stress

    Public Property AlphaValue As Double
        Get
            If Not [Override] Then
                ' Alpha is taken straight from the row, with no ×1000 scaling and no Euro factor;
                ' like Sa, it refreshes its stored field on each lookup-mode read.
                _AlphaValue = LookupMatlProps.CoeffOfExpansion
            End If
            Return _AlphaValue
        End Get
        Set(value As Double)
            _AlphaValue = value
            Validate()
        End Set
    End Property
    Private _AlphaValue As Double
    Public Property Alpha As Units.ThermalExpansion

    Public Property FuValue As Double
        Get
            If Not Override Then
                ' Ultimate stress follows the same pattern as Sa: it is scaled from thousands of
                ' psi and copied into the field while lookup mode is on.
                _FuValue = LookupMatlProps.UltTensileStress * 1000
            End If
            Return _FuValue
        End Get
        Set(value As Double)
            _FuValue = value
            Validate()
        End Set
    End Property
    Private _FuValue As Double
    Public Property Fu As Units.Stress

#End Region

#End Region

#Region "Material Database"
    ''' <summary>
    ''' Bound by name as the property of MaterialDatabaseUI, so this text appears on the database
    ''' button.
    ''' </summary>
    Public Property MaterialDatabase As String = "Click for Database"

    Public Property MaterialDatabaseUI As UIButton

    Private Sub MaterialDatabaseClick()
        ' Hooked to MaterialDatabaseUI as its ClickMethod; this is how the form opens the database
        ' editor.
        MaterialPropertiesMaster.EditDatabase()
    End Sub

#End Region

#Region "Hot Stress Code Interface"
    ''' <summary>
    ''' The Hot_ accessors pass straight through to the Value properties. Reads therefore follow the
    ''' Override and Euro rules, and writes run Validate through the Value setters. Density has no
    ''' Hot_ counterpart.
    ''' </summary>
    Public Property Hot_Fy As Double
        Get
            Return FyValue
        End Get
        Set(value As Double)
            FyValue = value
        End Set
    End Property
    Public Property Hot_Fu As Double
        Get
            Return FuValue
        End Get
        Set(value As Double)
            FuValue = value
        End Set
    End Property
    Public Property Hot_E As Double
        Get
            Return EValue
        End Get
        Set(value As Double)
            EValue = value
        End Set
    End Property
    Public Property Hot_Sa As Double
        Get
            Return SaValue
        End Get
        Set(value As Double)
            SaValue = value
        End Set
    End Property
    Public Property Hot_Alpha As Double
        Get
            Return AlphaValue
        End Get
        Set(value As Double)
            AlphaValue = value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' When set, this replaces the whole default entry list shown by UserInput.
    ''' </summary>
    Public Property UIEntriesOverride As IEnumerable(Of IEntry)

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput

        Get
            If UIEntriesOverride Is Nothing Then
                ' Default form order, with Override first. Both spec entries are listed, and their
                ' visibility rules show only the drop-down or only the text box at any time.
                Return New IEntry() {[Override], MaterialSpecificationLookupUI, MaterialSpecificationOverrideUI, Temperature, Fy, E, Sa, Fu, Density, Alpha, MaterialDatabaseUI}
            Else
                Return UIEntriesOverride
            End If
        End Get
    End Property


    Public ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            Dim Ech = New ClsOutput_Collection
            ' The heading names whichever spec is active and says where its properties came from.
            If [Override] Then
                Ech.AddLine($"Material: {MaterialSpecification} (Properties specified by user)", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Else
                Ech.AddLine($"Material: {MaterialSpecification} (Properties looked up from database)", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            End If

            ' Temporary entries tagged "InputEcho" carry the current values into the echo table in
            ' imperial units. Density and temperature are always listed; each entry is built from
            ' the Value property that matches its label.
            Dim _Density As New Units.Density(Me, "ρ", "Material Density", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Density.From.LbPerCubicFtPlaces4(DensityValue)}
            Dim _Temperature As New Units.Temperature(Me, "T", "Design Temperature", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Temperature.From.Fahrenheit(Temperature.Fahrenheit.Value)}
            Dim _Fy As New Units.Stress(Me, Subscript("F", "y"), "Minimum Yield Stress", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Stress.From.PSI(FyValue)}
            Dim _Fu As New Units.Stress(Me, Subscript("F", "u"), "Ultimate Tensile Stress", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Stress.From.PSI(FuValue)}
            Dim _Sa As New Units.Stress(Me, Subscript("S", "a"), "Allowable Tensile Stress", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Stress.From.PSI(SaValue)}
            Dim _E As New Units.Stress(Me, "E", "Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.Stress.From.PSI(EValue)}
            Dim _Alpha As New Units.ThermalExpansion(Me, "α", "Coefficient of Thermal Expansion", Nothing, PublicConst.Sign.Signed, "InputEcho") With {.SetDefaultValue = Units.ThermalExpansion.From.Fahrenheit(AlphaValue)}
            Dim ents = New Entries From {_Density, _Temperature}
            ' Properties at zero or below are left out of the echo. For example, an Sa of 0
            ' produces no Sa row, while density and temperature rows appear regardless of their
            ' value.
            If FyValue > 0 Then ents.Add(_Fy)
            If FuValue > 0 Then ents.Add(_Fu)
            If SaValue > 0 Then ents.Add(_Sa)
            If EValue > 0 Then ents.Add(_E)
            If AlphaValue > 0 Then ents.Add(_Alpha)
            Ech.AddEntries2Col(ents)
            Ech.AddBlank()

            Return Extensions.[With](Ech)
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Hlp = New ClsOutput_Collection
            ' The help text is wrapped at a width of 105 by AddLineMulti.
            Hlp.AddLineMulti("This form is used to specify the material.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Hlp.AddBlank()
            Hlp.AddLineMulti("Here is an article related to materials that may be helpful if you are wanting to add custom materials that are not in the database:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Hlp.AddBlank()
            Hlp.AddURL("", "https://support.example/solutions/articles/material-not-in-database", "The Material I need is not in the Database", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Hlp.AddBlank()
            ' Wraps the collected text in the standard help layout, titled "Material". It passes a
            ' new ClsRisMatl and the caller's TOC level and header alignment.
            Return HelpBuilders.HelpBuilder.Standard(New ClsRisMatl(), "Material", "Material", "", "", Extensions.[With](Hlp), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property



#Region "Constructors"

    ''' <summary>
    ''' Flag shared by VerifyMatlSpec and CheckValue. It is reset to True at the start of each check
    ''' and cleared by any property that fails its comparison; it is typed Object but only ever
    ''' given Boolean values here.
    ''' </summary>
    Private Match As Object

    Public Sub New()
        ' All UI entries are created before any spec or temperature is assigned, because the spec
        ' setter calls Validate, which uses them.
        MaterialSpecificationLookupUI = New UIDropDown(Me, "MaterialSpecificationLookup", "Spec", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationLookupUI") With {
            .Description = "Material Specification",
            .BindItemSource = "MaterialSpecificationList",
            .SetVisibility = Function(x As ClsMaterial) Not x.Override
            }

        ' The free-text spec entry is visible only with Override on, and the drop-down only with
        ' it off. The user edits exactly one of the two names at a time.
        MaterialSpecificationOverrideUI = New UIString(Me, "MaterialSpecificationOverride", "SpecOverride", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationOverrideUI") With {
          .Description = "Material Specification",
          .BindItemSource = "MaterialSpecificationList",
          .SetVisibility = Function(x As ClsMaterial) x.Override
          }
        [Override] = New Units.Boolean(Me, "Over", "Override Material Properties", MaterialHelp.MaterialHelpMaterial, "Override")


        ' BaseOverride names the Value property the entry is bound to. SetEnable makes density,
        ' and each stress entry below, editable only when Override is on; otherwise the entries
        ' display database values.
        Density = New Units.Density(Me, "ρ", "Material Density", MaterialHelp.MaterialHelpDensity & Suffix, PublicConst.Sign.UnSigned, "Density") With {
            .BaseOverride = "DensityValue",
            .SetEnable = Function(x As ClsMaterial) x.Override
                }

        ' Temperature stays visible and editable in both modes, because it selects the database
        ' row in lookup mode.
        Temperature = New Units.Temperature(Me, "Temp", "Material Temperature", "Specify the design temperature to be used for the properties.  Typically this would be the highest expected ambient temperature, unless conditions dictate that the component can be subjected to the loading while at an elevated temperature.", PublicConst.Sign.UnSigned, "Temperature") With {
        .SetVisibility = Function(x) True
        }

        Fy = New Units.Stress(Me, Subscript("F", "y"), "Minimum Yield Stress", MaterialHelp.MaterialHelpYieldStress & Suffix, PublicConst.Sign.UnSigned, "Fy") With {
            .BaseOverride = "FyValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }


        E = New Units.Stress(Me, "E", "Modulus of Elasticity", MaterialHelp.MaterialHelpModOfE & Suffix, PublicConst.Sign.UnSigned, "E") With {
            .BaseOverride = "EValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }
        Sa = New Units.Stress(Me, Subscript("S", "a"), "Allowable Tensile Stress", MaterialHelp.MaterialHelpAllowableStress & Suffix, PublicConst.Sign.UnSigned, "Sa") With {
            .BaseOverride = "SaValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }

        ' Alpha uses the ScientificU sign format for its small values and is the only property
        ' entry without an explicit SetVisibility.
        Alpha = New Units.ThermalExpansion(Me, "α", "Coeff of Thermal Expansion", MaterialHelp.MaterialHelpCoeffOfExp & Suffix, PublicConst.Sign.ScientificU, "Alpha") With {
          .BaseOverride = "AlphaValue",
          .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red
          }
        Fu = New Units.Stress(Me, Subscript("F", "u"), "Ultimate Tensile Stress", MaterialHelp.MaterialHelpUltimateTensile & Suffix, PublicConst.Sign.UnSigned, "Fu") With {
            .BaseOverride = "FuValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }
        ' The database button opens the editor through MaterialDatabaseClick and is kept out of
        ' the input echo.
        MaterialDatabaseUI = New UIButton(Me, "MaterialDatabase", "Database", "Click to open the material database.  Use this if you want to take a more detailed look at the database or add a custom material to it.", "MaterialDatabaseUI") With {
         .Description = "Material Database",
         .ClickMethod = AddressOf MaterialDatabaseClick,
         .ExcludedInputEcho = True
      }
        ' Match is initialised here because VerifyMatlSpec and CheckValue read and write it.
        Match = True
        ' Because Override has not yet been set, the setter's copy into the override name and its
        ' Validate call both run against the freshly built entries.
        MaterialSpecificationLookup = "A-36" 'Default to A-36 unless instantiated otherwise.  Use setter.
        MaterialSpecificationOverride = "A-36" 'Changing from lookup to Override should produce same input echo, and AD will not overwrite the strings
        [Override].Value = False 'False is default.
        Temperature.Fahrenheit.Value = 100 'Applies to both metric and imperial materials.

    End Sub

    ''' <summary>
    ''' Same entry setup as the default constructor, followed by a caller-given spec and temperature
    ''' in °F. The override name is not assigned directly; it comes from the lookup setter's copy
    ''' when Override reads false at that moment.
    ''' </summary>
    Public Sub New(ByVal _MaterialSpecLookup As String, ByVal _Temperature_DegF As Double)
        MaterialSpecificationLookupUI = New UIDropDown(Me, "MaterialSpecificationLookup", "Spec", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationLookupUI") With {
            .Description = "Material Specification",
            .BindItemSource = "MaterialSpecificationList",
            .SetVisibility = Function(x As ClsMaterial) Not x.Override
            }

        MaterialSpecificationOverrideUI = New UIString(Me, "MaterialSpecificationOverride", "SpecOverride", MaterialHelp.MaterialHelpMaterial, "MaterialSpecificationOverrideUI") With {
          .Description = "Material Specification",
          .BindItemSource = "MaterialSpecificationList",
          .SetVisibility = Function(x As ClsMaterial) x.Override
          }
        [Override] = New Units.Boolean(Me, "Over", "Override Material Properties", MaterialHelp.MaterialHelpMaterial, "Override")


        Density = New Units.Density(Me, "ρ", "Material Density", MaterialHelp.MaterialHelpDensity & Suffix, PublicConst.Sign.UnSigned, "Density") With {
        .BaseOverride = "DensityValue",
        .SetEnable = Function(x As ClsMaterial) x.Override
        }

        Temperature = New Units.Temperature(Me, "Temp", "Material Temperature", "Specify the design temperature to be used for the properties.  Typically this would be the highest expected ambient temperature, unless conditions dictate that the component can be subjected to the loading while at an elevated temperature.", PublicConst.Sign.UnSigned, "Temperature") With {
        .SetVisibility = Function(x) True
        }

        Fy = New Units.Stress(Me, Subscript("F", "y"), "Minimum Yield Stress", MaterialHelp.MaterialHelpYieldStress & Suffix, PublicConst.Sign.UnSigned, "Fy") With {
            .BaseOverride = "FyValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }

        E = New Units.Stress(Me, "E", "Modulus of Elasticity", MaterialHelp.MaterialHelpModOfE & Suffix, PublicConst.Sign.UnSigned, "E") With {
                .BaseOverride = "EValue",
                .SetEnable = Function(x As ClsMaterial) x.Override,
                .HeaderColor = System.Windows.Media.Brushes.Red,
               .SetVisibility = Function(x) True
                }
        Sa = New Units.Stress(Me, Subscript("S", "a"), "Allowable Tensile Stress", MaterialHelp.MaterialHelpAllowableStress & Suffix, PublicConst.Sign.UnSigned, "Sa") With {
                .BaseOverride = "SaValue",
                .SetEnable = Function(x As ClsMaterial) x.Override,
                .HeaderColor = System.Windows.Media.Brushes.Red,
               .SetVisibility = Function(x) True
                }

        Alpha = New Units.ThermalExpansion(Me, "α", "Coeff of Thermal Expansion", MaterialHelp.MaterialHelpCoeffOfExp & Suffix, PublicConst.Sign.ScientificU, "Alpha") With {
           .BaseOverride = "AlphaValue",
           .SetEnable = Function(x As ClsMaterial) x.Override,
                .HeaderColor = System.Windows.Media.Brushes.Red
           }
        Fu = New Units.Stress(Me, Subscript("F", "u"), "Ultimate Tensile Stress", MaterialHelp.MaterialHelpUltimateTensile & Suffix, PublicConst.Sign.UnSigned, "Fu") With {
            .BaseOverride = "FuValue",
            .SetEnable = Function(x As ClsMaterial) x.Override,
            .HeaderColor = System.Windows.Media.Brushes.Red,
           .SetVisibility = Function(x) True
            }
        MaterialDatabaseUI = New UIButton(Me, "MaterialDatabase", "Database", "Click to open the material database.  Use this if you want to take a more detailed look at the database or add a custom material to it.", "MaterialDatabaseUI") With {
         .Description = "Material Database",
         .ClickMethod = AddressOf MaterialDatabaseClick,
         .ExcludedInputEcho = True
      }
        Match = True
        ' Validate runs inside this setter before the temperature below is assigned, so the first
        ' check sees the entry's initial temperature.
        MaterialSpecificationLookup = _MaterialSpecLookup
        [Override].Value = False 'False is default.
        ' The row used for all lookups is chosen from this Fahrenheit value.
        Temperature.Fahrenheit.Value = _Temperature_DegF

    End Sub

    ''' <summary>
    ''' The prefix keys every line, so several materials can share one file. The same calls serve
    ''' both reading and writing, depending on ValretroFileIO.ReadOrWrite.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String)

        ' Holds only the Override flag as read from the file. It never goes into the Override
        ' entry directly; it only decides whether the override name is replaced further down.
        Dim IsOverriden As Boolean = False

        ' Both spec names are stored; a missing line falls back to "A-36" for the lookup name and
        ' "Custom Matl" for the override name.
        ValretroFileIO.LineIO(prefix & "LookupMatlSpec", MaterialSpecificationLookup, "A-36")
        ValretroFileIO.LineIO(prefix & "OverrideMatlSpec", MaterialSpecificationOverride, "Custom Matl")
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ValretroFileIO.LineIO(prefix & "Override", IsOverriden, False)
            ' Override is forced on before the property lines are read. The Value getters then
            ' return the stored fields rather than database values, so VerifyMatlSpec compares
            ' what the file held.
            [Override].Value = True
        Else
            ' When writing, the live Override entry is saved under the same key that the read
            ' branch loads into IsOverriden.
            [Override].All.LineIO(prefix & "Override", False)
        End If

        ' Every property is stored in imperial units: lb/ft³, °F and psi. Absent lines read as
        ' 0.0, which VerifyMatlSpec later fills from the database when they fail the match.
        Density.LbPerCubicFt.LineIO(prefix & "Density", 0.0)
        Temperature.Fahrenheit.LineIO(prefix & "Temperature", 0.0)
        Fy.PSI.LineIO(prefix & "Fy", 0.0)
        E.PSI.LineIO(prefix & "E", 0.0)
        Sa.PSI.LineIO(prefix & "Sa", 0.0)
        Alpha.Fahrenheit.LineIO(prefix & "Alpha", 0.0)
        Fu.PSI.LineIO(prefix & "Fu", 0.0)
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ' The final Override state depends on the comparison alone. A file saved with Override
            ' on reopens in lookup mode if its values still match the database, and a lookup-mode
            ' file whose values drifted reopens overridden.
            If VerifyMatlSpec() Then
                [Override].Value = False
            Else
                [Override].Value = True
                ' When the file was saved in lookup mode but no longer matches, the override takes
                ' the lookup spec's name, so the echo keeps showing the same material.
                If Not IsOverriden Then MaterialSpecificationOverride = MaterialSpecificationLookup
            End If
        End If

    End Sub

    ''' <summary>
    ''' Properties passed to a ByRef parameter in VB are copied back through their setters after the
    ''' call. Each check therefore writes the value back and runs Validate. Only a failed match
    ''' clears Match, and only a non-positive failed value is replaced by the lookup value.
    ''' </summary>
    Private Sub CheckValue(ByRef PropertyValue As Double, LookupValue As Double, ToleranceDifference As Double)
        If Not ValretroFunctions.IsMatch(PropertyValue, LookupValue, ToleranceDifference) Then
            Match = False
            If PropertyValue <= 0 Then
                PropertyValue = LookupValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called from FileIO while Override is forced on, so FyValue and the other properties return
    ''' their stored fields here.
    ''' </summary>
    Private Function VerifyMatlSpec() As Boolean
        'Compare the material spec from cache (which in this constructor is passed in as values), and determine if it matches the
        'material properties as it was originally conceived.  If not, then there was either a change by the user as to T&P requirement,
        'or a change was made to the database.  Either way, we'll switch to override as a flag to let the user know that we'll no longer
        'be managing the lookup values.
        Match = True
        ' Lookup stresses are stored in thousands of psi. For example, a row value of 36 is
        ' compared as 36000 psi.
        ' With the European reduction on, Fy and E were saved already reduced, so the lookup is
        ' reduced the same way before comparing.
        Dim FyLookup As Double = LookupMatlProps.YieldStress * 1000
        Dim ELookup As Double = LookupMatlProps.ModulusOfElasticity * 1000
        If UseEuroReduction Then
            Dim param As Parameter = If(GlobalValretroStack.StackSys.Codes.Stress_Euro.UseYieldReduction,
                     Euro.FyReduction(Temperature.Fahrenheit, MaterialSpecificationLookup),
                     Euro.FypReduction(Temperature.Fahrenheit, MaterialSpecificationLookup))
            FyLookup = LookupMatlProps.YieldStress * 1000 * param
            ELookup = LookupMatlProps.ModulusOfElasticity * 1000 * Euro.EReduction(Temperature.Fahrenheit, MaterialSpecificationLookup)
        End If
        ' Tolerances are 100 psi for Fy, Sa and Fu, 1000 psi for E, 1e-7 for alpha and 10 for
        ' density. Each is handed to ValretroFunctions.IsMatch. For example, a zero Fy that fails
        ' against a 36000 lookup clears Match and becomes 36000.
        CheckValue(FyValue, FyLookup, 100)
        CheckValue(EValue, ELookup, 1000)
        CheckValue(SaValue, LookupMatlProps.AllowTensileStress * 1000, 100)
        CheckValue(AlphaValue, LookupMatlProps.CoeffOfExpansion, 0.0000001)
        CheckValue(FuValue, LookupMatlProps.UltTensileStress * 1000, 100)
        ' When every stress matched but density was saved as zero, density is filled from the
        ' database first. The density check then cannot be the only cause that forces Override on.
        If Match AndAlso DensityValue = 0 Then DensityValue = LookupMatl.Density
        CheckValue(DensityValue, LookupMatl.Density, 10)

        Return Match

    End Function

    ''' <summary>
    ''' Called from every property setter and the spec setter. It rebuilds all errors from scratch
    ''' and then refreshes the bindings.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()
        Header = "Material"

        ' Temperature limits apply only in lookup mode, where the temperature must select an
        ' existing database row; overridden properties do not depend on it.
        If Not Override Then
            Temperature.Fahrenheit.ValueMeets(">=", 0, "Software has no capability of evaluating brittle fracture for extreme cold temperatures.  Enter highest ambient temperature which would typically be 70 Deg F [21 C] or greater.", False, False, 0.01)

            'Validations related to the selection of the material.  Just checking the highest temp in case the temp they enter is beyond limit.
            Temperature.Fahrenheit.ValueMeets("<=", LookupMatl.HighestTemperature, $"Temperature exceeds the highest temperature ({LookupMatl.HighestTemperature.ToString_Temperature}) for the database for this material, and so the properties are not available.", False, False, 0.01)
        End If

        ' Each property gets two pairs of bounds with the listed operators. For Fy these are 0 to
        ' 200000 psi and 15000 to 120000 psi, reported in psi or kPa under the "Material" header.
        AcceptableRange(NameOf(FyValue), FyValue, 0, 200000.0, 15000, 120000.0, PublicUnits.Unit.Stress.Psi_KPa, Header, ">=", "<=", ">=", "<=")
        AcceptableRange(NameOf(EValue), EValue, 0, 100000000.0, 15000000.0, 35000000.0, PublicUnits.Unit.Stress.Psi_KPa, Header, ">=", "<=", ">=", "<=")
        AcceptableRange(NameOf(FuValue), FuValue, 0, 200000.0, 40000, 120000.0, PublicUnits.Unit.Stress.Psi_KPa, Header, ">=", "<=", ">=", "<=")
        AcceptableRange(NameOf(SaValue), SaValue, 0, 70000.0, 10000, 30000.0, PublicUnits.Unit.Stress.Psi_KPa, Header, ">=", "<=", ">=", "<=")
        AcceptableRange(NameOf(AlphaValue), AlphaValue, 0, 0.000015, 0.000004, 0.00001, PublicUnits.Unit.ThermalExpansion, Header, ">=", "<=", ">=", "<=")
        AcceptableRange(NameOf(DensityValue), DensityValue, 0, 1000.0, 450, 550, PublicUnits.Unit.Density.Pcf_kcm_1place, Header, ">=", "<=", ">=", "<=")

        ' Notifications cover the spec, the Override flag and every Value property, so the form
        ' re-reads them after any change to the source or the temperature.
        RaisePropertyChanged(NameOf(MaterialSpecification))
        RaisePropertyChanged(NameOf(MaterialSpecificationOverride))
        RaisePropertyChanged(NameOf([Override]))
        RaisePropertyChanged(NameOf(DensityValue))
        RaisePropertyChanged(NameOf(FyValue))
        Temperature.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(EValue))
        RaisePropertyChanged(NameOf(FuValue))
        RaisePropertyChanged(NameOf(SaValue))
        RaisePropertyChanged(NameOf(AlphaValue))

        ' Finally, every IEntry on this object is told to refresh, so that enable and visibility
        ' rules tied to Override are evaluated again.
        IEntryHelper.RaisePropertyChangedAll(Me)
    End Sub

#End Region

End Class
