' Holds a bolt material choice and its stress properties, either looked up from the material
' database by specification name or entered by hand when Override is set. Each numeric getter
' branches on Override: with it off, the value comes from the looked-up material's first
' temperature row, multiplied by 1000; with it on, the private backing field is returned. Most
' setters store into a backing field and then call Validate. Validate checks ranges, raises change
' notifications and uses DisableValidation to block re-entry. The UI entries built in the
' constructors bind to these properties by name and show or enable themselves from Override, while
' FileIO reads and writes the state with per-field defaults.
Imports System.Windows

<Serializable()> Public Class ClsBoltMatl
    Inherits WPFNotificationsBase

    Implements IUserInput

#Region "Setup"
    ''' <summary>
    ''' Builds the UI descriptors first, so later setter calls find them in place. It then picks a
    ''' lookup spec through CheckMatlExists. Because _LookupMatlSpec has not been assigned yet, the
    ''' argument is Nothing, so the list check normally falls back to the default spec for the
    ''' current unit system.
    ''' </summary>
    Public Sub New()
        Override = New Units.Boolean(Me, $"Over", $"Manually Specify Material",
          $"If the desired material is not in the Valretro Database, and the user wants to manually specify the properties, then check this box and manually enter the material specification and properties.  ", NameOf(Override))

        ' The dropdown fills its items from BoltMaterialList by name and is shown only while
        ' Override is off.
        LookupMatlSpecUI = New UIDropDown(Me, NameOf(LookupMatlSpec), "Matl",
                                               $"Select the material from the list to automatically retrieve the properties from the database.  If the desired material is not found in the list, then find material that is similar and then select the 'Manually Specify Material' checkbox.", NameOf(LookupMatlSpecUI)) With {.Description = $"Bolt Material Specification", .BindItemSource = NameOf(BoltMaterialList),
                .SetVisibility = Function(x As ClsBoltMatl) Not x.Override}

        ' The visibility rule is the opposite of the dropdown's, so only one of the two
        ' specification fields shows at a time.
        OverrideMatlSpecUI = New UIString(Me, NameOf(OverrideMatlSpec), "Matl",
                                               $"If the 'Manually Specify Material' option is checked, then the material specification is entered in this field.", NameOf(OverrideMatlSpecUI)) With {.Description = $"Bolt Material Specification",
            .SetVisibility = Function(x As ClsBoltMatl) x.Override}

        ' The stress entries can be edited only under Override. Otherwise they display the
        ' database-derived values the getters return.
        UltimateStressUI = New UIEntry(Me, NameOf(UltimateStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
            Html.Subscript("F", "u"),
             $"The ultimate tensile stress for the bolt.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(UltimateStressUI)) With
            {.Description = $"Ultimate Tensile Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        YieldStressUI = New UIEntry(Me, NameOf(YieldStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                Html.Subscript("F", "y"),
                $"Minimum Yield Stress for the bolt.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(YieldStressUI)) With
                {.Description = $"Yield Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        ProofStressUI = New UIEntry(Me, NameOf(ProofStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                Html.Subscript("F", "proof"),
                $"The proof load is the limit of elastic range of the bolt.  Once a bolt exceeds the yield stress it has permanent deformation and is no longer useable.  The proof load is taken as 85% of the yield stress, to ensure that the bolt will never enter this non-elastic range and experience permanent deformation. If the designer wishes to specify some other value for proof load, then select the override and enter manually.  The proof load is used for calculating pretension in bolts.",
                NameOf(ProofStressUI)) With
                {.Description = $"Proof Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        ' Modulus is entered in the same stress unit pair as the stresses.
        ModulusOfElasticityUI = New UIEntry(Me, NameOf(ModulusOfElasticity), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                Html.Subscript("E", "b"),
                $"Bolt Circle Diameter of Flange.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(ModulusOfElasticityUI)) With
                {.Description = $"Modulus of Elasticity", .SetEnable = Function(x As ClsBoltMatl) x.Override}


        'Lookup material sepcification and get propeties. 
        LookupMatlSpec = CheckMatlExists(LookupMatlSpec)

        'Setup Override Material
        OverrideMatlSpec = $"Custom Matl"
        ' These seed the manual backing fields, which the getters ignore until Override is turned
        ' on. _ProofStress is left at zero here, so the first read of ProofStress fills it with
        ' 85% of the database yield.
        UltimateStress = 58000
        YieldStress = 36000
        ModulusOfElasticity = 29400000

        ' From here on, setter calls reach the body of Validate, provided a Parent is set.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Takes the material spec as given, without CheckMatlExists, so a name missing from the list
    ''' is kept. The manual stress backing fields are left at zero.
    ''' </summary>
    Public Sub New(_MaterialSpec As String)

        Override = New Units.Boolean(Me, $"Over", $"Manually Specify Material",
          $"If the desired material is not in the Valretro Database, and the user wants to manually specify the properties, then check this box and manually enter the material specification and properties.  ", NameOf(Override))

        LookupMatlSpecUI = New UIDropDown(Me, NameOf(LookupMatlSpec), "Matl",
                                               $"Select the material from the list to automatically retrieve the properties from the database.  If the desired material is not found in the list, then find material that is similar and then select the 'Manually Specify Material' checkbox.", NameOf(LookupMatlSpecUI)) With {.Description = $"Bolt Material Specification", .BindItemSource = NameOf(BoltMaterialList),
                .SetVisibility = Function(x As ClsBoltMatl) Not x.Override}

        OverrideMatlSpecUI = New UIString(Me, NameOf(OverrideMatlSpec), "Matl",
                                               $"If the 'Manually Specify Material' option is checked, then the material specification is entered in this field.", NameOf(OverrideMatlSpecUI)) With {.Description = $"Bolt Material Specification",
            .SetVisibility = Function(x As ClsBoltMatl) x.Override}

        UltimateStressUI = New UIEntry(Me, NameOf(UltimateStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                                            Html.Subscript("F", "u"),
                                            $"The ultimate tensile stress for the bolt.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(UltimateStressUI)) With
            {.Description = $"Ultimate Tensile Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        YieldStressUI = New UIEntry(Me, NameOf(YieldStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                                         Html.Subscript("F", "y"),
                                         $"Minimum Yield Stress for the bolt.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(YieldStressUI)) With
                {.Description = $"Yield Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        ProofStressUI = New UIEntry(Me, NameOf(ProofStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                                         Html.Subscript("F", "proof"),
                                         $"The proof load is the limit of elastic range of the bolt.  Once a bolt exceeds the yield stress it has permanent deformation and is no longer useable.  The proof load is taken as 85% of the yield stress, to ensure that the bolt will never enter this non-elastic range and experience permanent deformation. If the designer wishes to specify some other value for proof load, then select the override and enter manually.  The proof load is used for calculating pretension in bolts.",
                                         NameOf(ProofStressUI)) With
                {.Description = $"Proof Stress", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        ModulusOfElasticityUI = New UIEntry(Me, NameOf(ModulusOfElasticity), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Psi_KPa,
                                                 Html.Subscript("E", "b"),
                                                 $"Bolt Circle Diameter of Flange.  If the 'Manually Specify Material' checkbox is checked, then this value is manually specified by the user, otherwise it is automatically retrieved from the Valretro materials database.", NameOf(ModulusOfElasticityUI)) With
                {.Description = $"Modulus of Elasticity", .SetEnable = Function(x As ClsBoltMatl) x.Override}

        LookupMatlSpec = _MaterialSpec
        ' Forcing Override off makes every stress getter read from the database row for
        ' _MaterialSpec.
        Override.Value = False

        DisableValidation = False
    End Sub


#End Region

#Region "Properties"

    ''' <summary>
    ''' Reads or writes whichever spec is active under Override. The setter writes the backing field
    ''' directly and does not call Validate.
    ''' </summary>
    Public Property MatlSpec() As String
        Get
            Dim _MatlSpec = If(Override, _OverrideMatlSpec, _LookupMatlSpec)
            ' A blank active spec reads as "Custom". For example, Override on with an empty
            ' override spec returns "Custom" rather than the empty text.
            Return If(IsBlank(_MatlSpec), "Custom", _MatlSpec)
        End Get
        Set(value As String)
            If Override Then
                _OverrideMatlSpec = value
            Else
                _LookupMatlSpec = value
            End If
        End Set
    End Property

    Public Property Override As Units.Boolean
    Public Property LookupMatlSpec As String
        Get
            Return _LookupMatlSpec
        End Get
        Set(ByVal value As String)
            _LookupMatlSpec = value
            Validate()
        End Set
    End Property
    Public Property LookupMatlSpecUI As UIDropDown

    ''' <summary>
    ''' Mirrors the SetVisibility rule of OverrideMatlSpecUI for bindings that use a Visibility
    ''' value.
    ''' </summary>
    Public ReadOnly Property OverrideMatlSpecVisible As Visibility
        Get
            Return If(Override, Visibility.Visible, Visibility.Collapsed)
        End Get
    End Property
    Public Property OverrideMatlSpec As String
        Get
            Return _OverrideMatlSpec
        End Get
        Set(ByVal value As String)
            ' Unlike the numeric setters, this one does not call Validate.
            _OverrideMatlSpec = value
        End Set
    End Property
    Public Property OverrideMatlSpecUI As UIString

    Public Property UltimateStress As Double
        Get
            ' Database values are multiplied by 1000. For example, a stored UltTensileStress of 58
            ' reads as 58000, the same scale as the 58000 default and the validation minimum.
            Return If(Override, _UltimateStress, MatlProps.UltTensileStress * 1000)
        End Get
        Set(ByVal value As Double)
            _UltimateStress = value
            Validate()
        End Set
    End Property
    Public Property UltimateStressUI As UIEntry

    Public Property YieldStress() As Double
        Get
            ' Same switch and scaling as UltimateStress. A database yield of 36 reads as 36000.
            Return If(Override, _YieldStress, MatlProps.YieldStress * 1000)
        End Get
        Set(ByVal value As Double)
            _YieldStress = value
            Validate()
        End Set
    End Property
    Public Property YieldStressUI As UIEntry

    Public Property ProofStress() As Double
        Get
            ' Lazy seed: a backing value within 0.0001 of zero is replaced by 85% of the database
            ' yield, scaled by 1000, even when Override is off. For example, a yield of 36 stores
            ' 30600, so turning Override on later starts from that figure instead of zero.
            If _ProofStress.IsZero(0.0001) Then _ProofStress = MatlProps.YieldStress * 1000 * 0.85
            ' Without Override, the value is always recomputed from the database yield, so a
            ' stored manual value has no effect.
            Return If(Override, _ProofStress, MatlProps.YieldStress * 1000 * 0.85)
        End Get
        Set(ByVal value As Double)
            _ProofStress = value
            Validate()
        End Set
    End Property
    Public Property ProofStressUI As UIEntry


    Public Property ModulusOfElasticity As Double
        Get
            ' Uses the same factor of 1000 as the stresses. A database modulus of 29400 reads as
            ' 29400000, matching the manual default.
            Return If(Override, _ModulusOfElasticity, MatlProps.ModulusOfElasticity * 1000)
        End Get
        Set(ByVal value As Double)
            _ModulusOfElasticity = value
            Validate()
        End Set
    End Property
    Public Property ModulusOfElasticityUI As UIEntry


    Public ReadOnly Property BoltMaterialList() As List(Of String)
        Get
            ' Queried again on every read. The dropdown binding and CheckMatlExists both depend on
            ' it.
            Return MaterialPropertiesMaster.List_BoltMatl()
        End Get
    End Property


    Private ReadOnly Property MatlProps As MaterialPropertyRow
        Get
            ' Always looks up by LookupMatlSpec, even when Override is on, and takes the row at
            ' index 0. Every non-override getter and the proof-stress seed go through here.
            Return MaterialPropertiesMaster.GetMaterial(LookupMatlSpec).PropertiesAtTemperature(0)
        End Get
    End Property
#End Region

#Region "Methods"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Lists the entries that form the user input for this object. Help builds its text
            ' from this same list.
            Return New IEntry() {Override, OverrideMatlSpecUI, LookupMatlSpecUI, UltimateStressUI, YieldStressUI, ProofStressUI, ModulusOfElasticityUI}
        End Get
    End Property

    Public ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            ' Produces the standard input echo for this object under a bold "Bolt Material:"
            ' heading.
            Return InputEchoBuilder.Standard(Me, 0, "", $"Bolt Material:", "", "", True, Nothing, 12.0F, General.HTMLFontStyle.Bold, False)
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Builds the help section from UserInput, so entries added there also appear in the
            ' help.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, $"Bolt Material Lookup", $"Bolt Material Lookup", "",
                $"This is a lookup tool that allows the user to select a bolt material from the Valretro database.  If the material does not exist in the database, then the user can find a 'similar' material and then select the option to 'Manually Specify Material' and enter the material description and properties manually.",
                Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Validation code for the material
    ''' </summary>
    Public Overrides Sub Validate()
        ' While no Parent is attached, such as during construction, setters can call this without
        ' effect.
        If Parent Is Nothing Then Exit Sub
        If DisableValidation Then Exit Sub
        ' Raised before any checks so that notifications or setters triggered below cannot
        ' re-enter. Every exit after this point must clear it again.
        DisableValidation = True
        Dim ValidateSection = $"Bolt Material"
        ' Earlier errors are cleared first, so the baseplate early exit below leaves this object
        ' with no reported errors.
        ClearErrorsAll()

        'If object is part of the baseplate class
        'baseplate has special requirements because the baseplate could also be a post, and it can allow various bolt materials.
        If Parent.GetType() = GetType(ClsBaseplate) Then
            ' Parent is checked only for its type, so BaseplateType is resolved late-bound. A
            ' baseplate type of "None" skips all material checks.
            If Parent.BaseplateType = "None" Then
                DisableValidation = False
                Exit Sub
            End If
        End If

        'Do Generic Check
        ValueMeets(NameOf(UltimateStress), UltimateStress, ">", 0, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", True, False, 0.01)
        ' The minimum check runs only for positive values, so a zero or negative stress reports
        ' just the positivity failure and not both failures.
        If UltimateStress > 0 Then ValueMeets(NameOf(UltimateStress), UltimateStress, ">=", 58000, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", False, True, 0.01)

        ValueMeets(NameOf(YieldStress), YieldStress, ">", 0, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", True, False, 0.01)
        ' Same two-step pattern as above, with a yield minimum of 36000.
        If YieldStress > 0 Then ValueMeets(NameOf(YieldStress), YieldStress, ">=", 36000, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", False, True, 0.01)

        ValueMeets(NameOf(ModulusOfElasticity), ModulusOfElasticity, ">", 0, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", True, False, 0.01)
        ' The modulus minimum is 25000000, below the 29400000 manual default.
        If ModulusOfElasticity > 0 Then ValueMeets(NameOf(ModulusOfElasticity), ModulusOfElasticity, ">=", 25000000, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, "", False,
                                                   True, 0.01)

        ' Proof stress must lie between 0 and the yield, with 75% to 85% of yield as the expected
        ' band. For example, a yield of 36000 gives a band from 27000 to 30600, and the automatic
        ' 85% value sits on its upper edge.
        AcceptableRange(NameOf(ProofStress), ProofStress, 0, YieldStress, 0.75 * YieldStress, 0.85 * YieldStress, PublicUnits.Unit.Stress.Psi_KPa, ValidateSection, ">=", "<=", ">=", "<=")

        ' All four getters depend on Override and the lookup spec, so bound views are refreshed
        ' after each validation.
        RaisePropertyChanged(NameOf(UltimateStress))
        RaisePropertyChanged(NameOf(YieldStress))
        RaisePropertyChanged(NameOf(ModulusOfElasticity))
        RaisePropertyChanged(NameOf(ProofStress))
        Override.RaisePropertyChanged()
        IEntryHelper.RaisePropertyChangedAll(Me)
        ' Re-enables validation only after all notifications have fired, so handlers running
        ' inside them cannot start a second pass.
        DisableValidation = False
    End Sub


    Private ReadOnly Property CheckMatlExists(MaterialCheck As String) As String
        Get
            ' The default spec depends on UnitsGlobal: metric uses "Gr 8 (US)", and any other
            ' setting uses "A-325 (0.5 to 1)".
            Dim _DefaultBoltMatlSpec = If(UnitsGlobal = "METRIC", "Gr 8 (US)", "A-325 (0.5 to 1)")
            ' Returns the input when the bolt list contains it. Otherwise, for example with
            ' Nothing or a misspelled name, it returns the default.
            Return If(BoltMaterialList.Contains(MaterialCheck), MaterialCheck, _DefaultBoltMatlSpec)
        End Get
    End Property


    ''' <summary>
    ''' 'Method used to read / write code to or from a flat text file.  Can be used for 1) reading / writing to a text file for debug and verification, 2) reading and writing input and output files for the program
    ''' </summary>
    ''' <param name="prefix">'Prefix is that start of the line of code.  This is setup so that the Read/Write can be read alongside other identifiers for multiple instances</param>
    Public Overrides Sub FileIO(prefix As String)

        ' The lookup spec's fallback comes from CheckMatlExists, so it follows the current unit
        ' system.
        LineIO(prefix & "LookupMatlSpec", LookupMatlSpec, CheckMatlExists(""))
        LineIO(prefix & "OverrideMatlSpec", OverrideMatlSpec, $"Custom Matl")

        ' Override is handled before the stress lines, and those lines go through getters that
        ' branch on it.
        Override.All.LineIO(prefix & "Override", False)

        ' Ultimate stress goes through its backing field, while yield, proof and modulus go
        ' through their properties. Those properties return database values when Override is off.
        LineIO(prefix & "UltimateStress", _UltimateStress, 58000)
        LineIO(prefix & "YieldStress", YieldStress, 36000)
        ' The proof default is computed from the current YieldStress, at the same 85% ratio as the
        ' getter's seed.
        LineIO(prefix & "ProofStress", ProofStress, YieldStress * 0.85)
        LineIO(prefix & "ModulusOfElasticity", ModulusOfElasticity, 29400000)

    End Sub

#End Region

#Region "Fields"

    ''' <summary>
    ''' The lookup and override specs are kept separately, so switching Override keeps both names.
    ''' </summary>
    Private _LookupMatlSpec As String

    Private _OverrideMatlSpec As String

    ''' <summary>
    ''' These hold the manual values, which are read only while Override is set. _ProofStress may
    ''' also be seeded from the database yield on first read.
    ''' </summary>
    Private _UltimateStress As Double

    Private _YieldStress As Double

    Private _ProofStress As Double

    Private _ModulusOfElasticity As Double

#End Region

End Class
