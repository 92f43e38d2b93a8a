''' <summary>
''' A single row of a temperature-dependent material property table, holding temperature, modulus,
''' yield, ultimate, allowable stress and expansion coefficient. Each numeric property is paired
''' with a UIEntry that binds to it by name and takes its enabled state from EnableEdit. Every
''' setter stores its value and then calls Validate. Validate clears the row's errors, re-checks
''' ranges and the ordering between the three stresses, raises change notifications for the values
''' and their entries, and then asks the parent to validate. Help builds its section from the
''' UserInput sequence.
''' </summary>
<Serializable()>
Public Class MaterialPropertyRow
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' No property values are assigned here and Validate is not called, so a freshly made row
    ''' carries no errors until one of its setters runs.
    ''' </summary>
    Public Sub New()
        'Parameterless constructor for serialization
        Me.TemperatureUI = New UIEntry(Me, NameOf(Me.Temperature), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, "Temperature", "enter the temperature that corresponds to the material properties being entered on this row.", NameOf(Me.TemperatureUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.ModulusOfElasticityUI = New UIEntry(Me, NameOf(Me.ModulusOfElasticity), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Modulus of" + Environment.NewLine + "Elasticity", "Enter the Modulus of Elasticity that corresponds to the temperature specified.", NameOf(Me.ModulusOfElasticityUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.YieldStressUI = New UIEntry(Me, NameOf(Me.YieldStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Yield" + Environment.NewLine + "Stress", "Enter the Minimum Yield Stress that corresponds to the temperature specified.", NameOf(Me.YieldStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.CoeffOfExpansionUI = New UIEntry(Me, NameOf(Me.CoeffOfExpansion), PublicConst.UITypes.ScientificU, PublicUnits.Unit.ThermalExpansion,
            "Coefficient of" + Environment.NewLine + "Thermal Expansion", "Enter the Coefficient of Thermal Expansion that corresponds to the temperature specified.", NameOf(Me.CoeffOfExpansionUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.UltTensileStressUI = New UIEntry(Me, NameOf(Me.UltTensileStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Ultimate" + Environment.NewLine + "Tensile" + Environment.NewLine + "Stress", "Enter the Ultimate Tensile Stress that corresponds to the temperature specified.", NameOf(Me.UltTensileStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.AllowTensileStressUI = New UIEntry(Me, NameOf(Me.AllowTensileStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Allowable" + Environment.NewLine + "Tensile" + Environment.NewLine + "Stress",
            "Enter the Allowable Tensile Stress that corresponds to the temperature specified. This is only used to check stress due to pressure, if internal pressure is specified. It is typically taken from ASME Sec. II, and if the material is not in that code then it's the Ultimate Tensile Stress divided by a safety factor of 3.5", NameOf(Me.AllowTensileStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        ' Validation is left switched on so that later setter calls, such as those from bound
        ' controls, trigger Validate.
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' This builds the same six entries as the parameterless constructor, then assigns the values
    ''' through the properties instead of the fields.
    ''' </summary>
    Public Sub New(ByVal _Temperature As Double, ByVal E As Double, ByVal Fy As Double, ByVal Alpha As Double, ByVal Fu As Double, ByVal Sa As Double)
        Me.TemperatureUI = New UIEntry(Me, NameOf(Me.Temperature), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, "Temperature", "enter the temperature that corresponds to the material properties being entered on this row.", NameOf(Me.TemperatureUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.ModulusOfElasticityUI = New UIEntry(Me, NameOf(Me.ModulusOfElasticity), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Modulus of" + Environment.NewLine + "Elasticity", "Enter the Modulus of Elasticity that corresponds to the temperature specified.", NameOf(Me.ModulusOfElasticityUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.YieldStressUI = New UIEntry(Me, NameOf(Me.YieldStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Yield" + Environment.NewLine + "Stress", "Enter the Minimum Yield Stress that corresponds to the temperature specified.", NameOf(Me.YieldStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.CoeffOfExpansionUI = New UIEntry(Me, NameOf(Me.CoeffOfExpansion), PublicConst.UITypes.ScientificU, PublicUnits.Unit.ThermalExpansion,
            "Coefficient of" + Environment.NewLine + "Thermal Expansion", "Enter the Coefficient of Thermal Expansion that corresponds to the temperature specified.", NameOf(Me.CoeffOfExpansionUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.UltTensileStressUI = New UIEntry(Me, NameOf(Me.UltTensileStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Ultimate" + Environment.NewLine + "Tensile" + Environment.NewLine + "Stress", "Enter the Ultimate Tensile Stress that corresponds to the temperature specified.", NameOf(Me.UltTensileStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}
        Me.AllowTensileStressUI = New UIEntry(Me, NameOf(Me.AllowTensileStress), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places3,
            "Allowable" + Environment.NewLine + "Tensile" + Environment.NewLine + "Stress",
            "Enter the Allowable Tensile Stress that corresponds to the temperature specified. This is only used to check stress due to pressure, if internal pressure is specified. It is typically taken from ASME Sec. II, and if the material is not in that code then it's the Ultimate Tensile Stress divided by a safety factor of 3.5", NameOf(Me.AllowTensileStressUI)) With {.SetEnable = Function(x As MaterialPropertyRow) x.EnableEdit}

        ' Each assignment goes through its setter and so may call Validate. Cross-checks can then
        ' see a half-filled row, with the later properties still at zero. Only the final
        ' assignment to AllowTensileStress runs with all six values in place.
        Temperature = _Temperature
        ModulusOfElasticity = E
        YieldStress = Fy
        CoeffOfExpansion = Alpha
        UltTensileStress = Fu
        AllowTensileStress = Sa
        DisableValidation = False

    End Sub
    ''' <summary>
    ''' True by default; Validate raises a change for it so the bound SetEnable lambdas are
    ''' re-evaluated.
    ''' </summary>
    Public Property EnableEdit As Boolean = True
    Private _Temperature As Double
    Public Property Temperature As Double
        Get
            Return _Temperature
        End Get
        Set(value As Double)
            ' The setter does not compare old and new values, so assigning an unchanged value
            ' still runs a full validation pass.
            _Temperature = value
            Validate()
        End Set
    End Property
    Public Property TemperatureUI As UIEntry

    Private _ModulusOfElasticity As Double
    Public Property ModulusOfElasticity As Double
        Get
            Return _ModulusOfElasticity
        End Get
        Set(value As Double)
            _ModulusOfElasticity = value
            Validate()
        End Set
    End Property
    Public Property ModulusOfElasticityUI As UIEntry

    Private _YieldStress As Double
    Public Property YieldStress As Double
        Get
            Return _YieldStress
        End Get
        Set(value As Double)
            _YieldStress = value
            Validate()
        End Set
    End Property
    Public Property YieldStressUI As UIEntry


    Private _CoeffOfExpansion As Double
    Public Property CoeffOfExpansion As Double
        Get
            Return _CoeffOfExpansion
        End Get
        Set(value As Double)
            _CoeffOfExpansion = value
            Validate()
        End Set
    End Property
    Public Property CoeffOfExpansionUI As UIEntry

    Private _UltTensileStress As Double
    Public Property UltTensileStress As Double
        Get
            Return _UltTensileStress
        End Get
        Set(value As Double)
            _UltTensileStress = value
            Validate()
        End Set
    End Property
    Public Property UltTensileStressUI As UIEntry

    Private _AllowTensileStress As Double
    Public Property AllowTensileStress As Double
        Get
            Return _AllowTensileStress
        End Get
        Set(value As Double)
            _AllowTensileStress = value
            Validate()
        End Set
    End Property
    Public Property AllowTensileStressUI As UIEntry

    ''' <summary>
    ''' Help passes this sequence to the help builder, so its order decides the order of entries
    ''' there. It differs from the order in which the constructors create them, with the expansion
    ''' coefficient last.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {TemperatureUI, ModulusOfElasticityUI, YieldStressUI, UltTensileStressUI, AllowTensileStressUI, CoeffOfExpansionUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The blank argument and Nothing are passed straight through. TOCLevel and the header
            ' alignment come from the caller so the section can be nested in a larger help
            ' document.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Material Properties", "Material Properties", "", "The Material Properties to be used at a given temperature.", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Overrides Sub Validate()


        ' This works as a re-entry guard. While a pass is running, any setter reached, for example
        ' through a binding reacting to the notifications below, returns at once instead of
        ' recursing.
        If DisableValidation Then Return
        DisableValidation = True

        ' Errors are cleared before any check, so each pass reports only problems found with the
        ' current values.
        ClearErrorsAll()
        'always call this first one to clear all errors
        Header = "Material Properties"

        ' The limits pair with the operators in order, giving a wide band (above 0, at most
        ' 30000000) and a narrower band (at least 10000, at most 35000). For example, 29000 lies
        ' inside both, while 40000 passes the wide band but falls outside the narrow one.
        AcceptableRange(NameOf(ModulusOfElasticity), ModulusOfElasticity, 0, 30000000, 10000, 35000, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, ">", "<=", ">=", "<=")
        AcceptableRange(NameOf(YieldStress), YieldStress, 0, 150, 5, 50, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, ">", "<=", ">=", "<=")
        ' Each stress relation is checked from both sides and recorded under each property
        ' involved. With yield 60 and ultimate 50, this line flags YieldStress and the check on
        ' UltTensileStress flags that one too, so both input cells show the conflict.
        ValueMeets(NameOf(YieldStress), YieldStress, "<=", UltTensileStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Yield Stress should be less than the Ultimate Tensile Stress.", False, True, 0.01)
        ' This comparison is strict, so a yield stress equal to the allowable stress is reported
        ' here. The reverse check on AllowTensileStress uses "<=" and accepts equal values.
        ValueMeets(NameOf(YieldStress), YieldStress, ">", AllowTensileStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Yield Stress should be > Allow Tensile Stress.", False, True, 0.01)
        AcceptableRange(NameOf(UltTensileStress), UltTensileStress, 0, 150, 5, 120, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, ">", "<=", ">=", "<=")
        ValueMeets(NameOf(UltTensileStress), UltTensileStress, ">=", YieldStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Ultimate Tensile Stress should be >= Yield Stress", False, True, 0.01)
        ValueMeets(NameOf(UltTensileStress), UltTensileStress, ">=", AllowTensileStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Ultimate Tensile Stress should be >= Allow Tensile Stress", False, True, 0.01)
        ' The allowable-stress bands are much tighter than those for yield and ultimate. A value
        ' of 25 lies in the wide band (above 0, at most 40) but above the narrow band's upper
        ' limit of 20.
        AcceptableRange(NameOf(AllowTensileStress), AllowTensileStress, 0, 40, 1, 20, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, ">", "<=", ">=", "<=")
        ValueMeets(NameOf(AllowTensileStress), AllowTensileStress, "<=", YieldStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Allowable Tensile Stress should be <= Yield Stress", False, True, 0.01)
        ValueMeets(NameOf(AllowTensileStress), AllowTensileStress, "<=", UltTensileStress, PublicUnits.Unit.Stress.Ksi_Mpa.Places3, Header, "The Ultimate Tensile Stress should be >= Allowable Tensile Stress", False, True, 0.01)
        ' The expansion coefficient is tiny, around 6.5E-06, which is why its entry uses the
        ' scientific UI type. A value of 6.5E-06 lies inside both the 0 to 1.5E-05 band and the
        ' 5.0E-06 to 7.5E-06 band.
        AcceptableRange(NameOf(CoeffOfExpansion), CoeffOfExpansion, 0, 1.5E-05, 5.0E-06, 7.5E-06, PublicUnits.Unit.ThermalExpansion, Header, ">", "<=", ">=", "<=")


        ' Notifications are raised for both the values and their UIEntry objects, so the bound
        ' cells refresh their displayed numbers as well as any error state set during this pass.
        RaisePropertyChanged(NameOf(EnableEdit))
        RaisePropertyChanged(NameOf(ModulusOfElasticity))
        RaisePropertyChanged(NameOf(YieldStress))
        RaisePropertyChanged(NameOf(UltTensileStress))
        RaisePropertyChanged(NameOf(AllowTensileStress))
        RaisePropertyChanged(NameOf(CoeffOfExpansion))

        RaisePropertyChanged(NameOf(TemperatureUI))
        RaisePropertyChanged(NameOf(ModulusOfElasticityUI))
        RaisePropertyChanged(NameOf(YieldStressUI))
        RaisePropertyChanged(NameOf(UltTensileStressUI))
        RaisePropertyChanged(NameOf(AllowTensileStressUI))
        RaisePropertyChanged(NameOf(CoeffOfExpansionUI))

        ' The parent is validated while the guard is still set, so any property writes it makes
        ' back into this row do not start a nested pass.
        ValidateParent()
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' This adds an ordering error on Temperature only when no custom error is already stored under
    ''' that name, so repeated calls do not stack duplicate messages. Validate itself never checks
    ''' temperature order; this has to be called separately once the neighbouring rows are known.
    ''' </summary>
    Public Sub ValidateTemperatureAscending()
        If Not PropertyCustomErrors.ContainsKey(NameOf(Temperature)) Then
            AddError(NameOf(Temperature), "Temperatures must be in ascending order.", "Material Properties")
        End If

    End Sub
End Class
