' Holds one load combination for the stack analysis: a number, descriptions, stress and deflection
' flags, a stress factor, and one load factor for each primary load type. Each factor is stored
' twice. It is kept as display text in a private string field and as a number in the Load_Factors
' collection. The factor setters write through to that collection, and assigning a new collection
' reloads every string field from it. Which factor columns apply depends on the unique primary
' loads of StdLoadCombinations, and the UI entries combine that test with LoadComboEnabled to
' enable themselves. LoadMatrix multiplies the force vectors of PrimaryLoads by these factors and
' sums them into a single-column matrix.
Imports System.Windows
Imports System.Windows.Media
Imports MathNet.Numerics.LinearAlgebra.Double

<Serializable()> Public Class ClsLoadCombo
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' When False, most factor getters re-read their text from Load_Factors on every access instead
    ''' of returning what was typed. The setter runs Validate so that bound controls refresh their
    ''' enable state.
    ''' </summary>
    Private _LoadComboEnabled As Boolean
    Private _Number As Integer
    Private _Desc_Long As String
    Private _Desc_Short As String
    ''' <summary>
    ''' Each of these string fields holds display text for one factor. The text is either a number
    ''' formatted by GetFactor, an empty string for a zero factor, or whatever a setter last
    ''' received.
    ''' </summary>
    Private _Dead As String
    Private _Lining As String
    Private _Pretension As String
    Private _Live As String
    Private _Operating As String
    Private _ThermalHot As String
    Private _ThermalCold As String
    Private _Wind As String
    Private _Seismic As String
    Private _SeismicVertical As String
    Private _Vortex As String
    Private _VortexFatigue As String
    Private _Pressure As String
    ''' <summary>
    ''' Created lazily by the Load_Factors getter, so reads through the property never see Nothing.
    ''' </summary>
    Private _Load_Factors As ClsLoadFac_Collection
    ''' <summary>
    ''' Also created lazily by its getter. UniquePrimaryLoads reads through it, so every factor
    ''' getter depends on it.
    ''' </summary>
    Private _StdLoadCombinations As ClsLoadCombo_Collection
    ''' <summary>
    ''' LoadMatrix uses Direction from this object for directional loads, and SetStandard replaces
    ''' it with a new instance. It stays Nothing after the parameterless constructor until it is
    ''' assigned.
    ''' </summary>
    Private _Config As ClsConfig

    ' Public Definitions and SF
    Public Property LoadComboEnabled As Boolean
        Get
            Return _LoadComboEnabled
        End Get
        Set(value As Boolean)
            _LoadComboEnabled = value
            ' Validate ends by raising change notifications for all properties. That makes the
            ' SetEnable lambdas that test this flag re-evaluate, and the factor getters switch
            ' between cached text and text re-read from Load_Factors.
            Validate()
        End Set
    End Property
    Public Property Number As Integer
        Get
            Return _Number
        End Get
        Set(value As Integer)
            _Number = value
        End Set
    End Property
    ''' <summary>
    ''' Long Description (i.e. 1.0 D + 1.0 L + 1.0 W
    ''' </summary>
    ''' <returns></returns>
    ''' <value></value>
    Public Property Desc_Long As String
        Get
            Return _Desc_Long
        End Get
        Set(value As String)
            _Desc_Long = value
        End Set
    End Property
    ''' <summary>
    ''' Bound to Desc_Long by name, and editable only while the combination is enabled.
    ''' </summary>
    Public Property Desc_LongUI As UIString = New UIString(Me, NameOf(Desc_Long), "Description",
                                                           "The description used for the load combination.  If load combinations are automatic, then this is a short-hand description of the load combination written in algebraic form.  For example, a load combination with 100% dead load (D) and 50% Live load would be written as D+0.5L.",
                                                           NameOf(Desc_LongUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.LoadComboEnabled}

    ''' <summary>
    ''' Short Description of Load Combination ALRFD-1
    ''' </summary>
    ''' <returns></returns>
    ''' <value></value>
    Public Property Desc_Short As String
        Get
            Return _Desc_Short
        End Get
        Set(value As String)
            _Desc_Short = value
        End Set
    End Property
    ''' <summary>
    ''' Stress, Defl and SF are initialised with Me as owner and share the description's rule: they
    ''' are editable only while LoadComboEnabled is True. The Stress flag is set from the
    ''' constructors' _Active argument.
    ''' </summary>
    Public Property Stress As New Units.Boolean(Me, NameOf(Stress), "", "Check if the load combination is to be used to calcualte the stress on the riser.  If the load combination is not intended to be evaluated for stress, then uncheck.  An example of where this might be unchecked, is if the load case is being used to calculate deflections only.  For example, if a strength design is being performed then the deflections would be calculated for the service level loads without the high load factors applied.", NameOf(Stress)) With {.SetEnable = Function(x As ClsLoadCombo) x.LoadComboEnabled}
    Public Property Defl As New Units.Boolean(Me, "Deflection", "", "Check this for load cases where the deflection is intended to be calculated.  One example of a case where you might not include deflection is if a strength design was being performed, displaying deflections for the factored load combinations would give unrealistic deflections that never occur.", NameOf(Defl)) With {.SetEnable = Function(x As ClsLoadCombo) x.LoadComboEnabled}
    ''' <summary>
    ''' A signed dimensionless value. Both the constructor and SetStandard write it through
    ''' Places4.Value.
    ''' </summary>
    Public Property SF As New Units.Dimensionless(Me, $"Stress{Environment.NewLine}Factor", "", "This is the stress factor, and the permissible stress calculated will be divided by this factor.  Refer to the code being used to determine if it is applicable.  For example, in the ASME STS-1 standard there are Factors of safety provided in Table 4.4.6-1, based upon the load combination being used.  This stress factor is that 'Safety Factor' provide in ASME STS-1.  Refer to the allowable stress table in the output to determine how it is applied for codes other than ASME STS-1.", PublicConst.Sign.Signed, "SF") With {.SetEnable = Function(x As ClsLoadCombo) x.LoadComboEnabled}
    '------------------------------------------------------------------
    Public Property Dead As String
        Get
            ' Unlike most factors below, the dead getter does not re-read Load_Factors when the
            ' combination is disabled. It returns the cached text last written by the setter or by
            ' a Load_Factors assignment, or "N/A" when Dead is not a listed primary load.
            Return If(UniquePrimaryLoads.Contains("Dead"), _Dead, "N/A")
        End Get
        Set(value As String)
            _Dead = value
            ' The getter's result is forwarded, not value. So when Dead is not among the unique
            ' primary loads, Set_Factor receives "N/A" instead of the typed text.
            Load_Factors.Set_Factor("Dead", Dead)
        End Set
    End Property
    ''' <summary>
    ''' Each factor entry is enabled only when its load type appears in the unique primary loads and
    ''' the combination is enabled. The same rule repeats for every factor entry below.
    ''' </summary>
    Public Property DeadUI As UIEntry = New UIEntry(Me, NameOf(Dead), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Dead), "The dead load acting on the structure.  This would typically consist of the self-weight of the structure and is assumed to be mass that is always present.", NameOf(DeadUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Dead") AndAlso x.LoadComboEnabled}
    Public Property Lining As String
        Get
            ' Behaves like Dead: there is no refresh from Load_Factors while disabled, only the
            ' "N/A" test.
            Return If(UniquePrimaryLoads.Contains("Lining"), _Lining, "N/A")
        End Get
        Set(value As String)
            _Lining = value
            Load_Factors.Set_Factor("Lining", Lining)
        End Set
    End Property
    ''' <summary>
    ''' The entry is also visible only when the stack system's stress code is "INDIAN", which
    ''' matches LiningVisibility. Under any other code the column is hidden even when lining is a
    ''' listed primary load.
    ''' </summary>
    Public Property LiningUI As UIEntry = New UIEntry(Me, NameOf(Lining), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Lining), "The lining (Refractory and/or Insulation) load on the structure.  The Indian Standard (IS 6533) requires that the the lining weight not be considered as part of the dead load and is its own load case. THe lining weight is considered in the natural frequency calculation.", NameOf(LiningUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Lining") AndAlso x.LoadComboEnabled, .SetVisibility = Function(x As ClsLoadCombo) GlobalValretroStack.StackSys?.Codes.Code_Stress = "INDIAN"}
    Public Property Pretension As String
        Get
            If UniquePrimaryLoads.Contains("Pretension") Then
                ' While the combination is disabled, the cached text is overwritten from
                ' Load_Factors on every read, so the display follows the collection. For example,
                ' a stored factor of 1 reads back as "1.0" and a zero factor reads back as an
                ' empty string.
                If Not LoadComboEnabled Then _Pretension = GetFactor("Pretension")
                Return _Pretension
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Pretension = value
            ' As with every factor setter, the getter runs first. It yields "N/A" for an unlisted
            ' type, and while disabled it replaces the just-stored text with the collection's
            ' value before forwarding.
            Load_Factors.Set_Factor("Pretension", Pretension)
            ' Validate runs here, unlike most factor setters, so the pretension warning reflects
            ' the new value at once.
            Validate()
        End Set
    End Property
    Public Property PretensionUI As UIEntry = New UIEntry(Me, NameOf(Pretension), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Pretension), "This is for the pretension of the guy wires, and typically this would be 1.  If the stack has guy wires, then they are needed for lateral support and the guy wires will always require pretension.  Only in special cases would you reduce or remove pretension, because the system becomes unstable without considering it.  If there are no guy wires present, then the values will be 'N/A' = Not Applicable", NameOf(PretensionUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Pretension") AndAlso x.LoadComboEnabled}
    Public Property Live As String
        Get
            ' Same read pattern as Pretension: "N/A" when Live is not listed, otherwise the cached
            ' text, refreshed from Load_Factors while the combination is disabled.
            If UniquePrimaryLoads.Contains("Live") Then
                If Not LoadComboEnabled Then _Live = GetFactor("Live")
                Return _Live
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Live = value
            Load_Factors.Set_Factor("Live", Live)
        End Set
    End Property
    Public Property LiveUI As UIEntry = New UIEntry(Me, NameOf(Live), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Live), "This is the live load acting on the structure.  This is weight that is not always present, such as the weight of men and tools on a platform.  Most design codes have a designation for live load, and the factor that is to be used for live load in the individual load combinations.", NameOf(LiveUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Live") AndAlso x.LoadComboEnabled}
    Public Property Operating As String
        Get
            If UniquePrimaryLoads.Contains("Operating") Then
                If Not LoadComboEnabled Then _Operating = GetFactor("Operating")
                Return _Operating
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Operating = value
            Load_Factors.Set_Factor("Operating", Operating)
        End Set
    End Property
    Public Property OperatingUI As UIEntry = New UIEntry(Me, NameOf(Operating), PublicConst.UITypes.StringD, PublicUnits.Unit.String, "Oper", "The operating load is intended to be loads which are present only during certain operational events.  This might include thermal expansion acting on piping connected to the stack, or perhaps liquid that might accumulate in the base but is not necessarily not always present.  Not all design codes have consideration of 'Operating' loads, and so Valretro has made their own interpretations from code to code.  Typically they are treated the same as if they were live loads.", NameOf(OperatingUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Operating") AndAlso x.LoadComboEnabled}
    Public Property ThermalHot As String
        Get
            ' The key includes a space. It must equal the listed primary load text exactly,
            ' because List.Contains compares whole values.
            If UniquePrimaryLoads.Contains("Thermal Hot") Then
                If Not LoadComboEnabled Then _ThermalHot = GetFactor("Thermal Hot")
                Return _ThermalHot
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _ThermalHot = value
            Load_Factors.Set_Factor("Thermal Hot", ThermalHot)
        End Set
    End Property
    Public Property ThermalHotUI As UIEntry = New UIEntry(Me, NameOf(ThermalHot), PublicConst.UITypes.StringD, PublicUnits.Unit.String, $"Thermal{Environment.NewLine}Hot", "The thermal load represents the thermal expansion of the stack.  If a stack is self supported, then the thermal expansion is not resisted by anything since the stack is free to expand into the air.  For the self supported stack, this will be 'N/A' = Not applicable.  A guy wire stack has guy wires to resist the thermal expansion, and this can introduce very large forces into the stack, guy wires and foundation.  It is important that these loads not be ignored; however, consideration should be given to determine if it is possible that the thermal hot case will happen in conjunction with either wind or seismic.  For example, if a stack is designed for 400 Deg F [204 Deg C] and 120 mph [53.6 m/s], then in most cases cooing of the steel would be expected at such a high wind velocity.  Considering both to act simultaneously will be conservative, but might be overly conservative.  Each situation must be analyzed by the designer. ", NameOf(ThermalHotUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Thermal Hot") AndAlso x.LoadComboEnabled}
    Public Property ThermalCold As String
        Get
            If UniquePrimaryLoads.Contains("Thermal Cold") Then
                If Not LoadComboEnabled Then _ThermalCold = GetFactor("Thermal Cold")
                Return _ThermalCold
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _ThermalCold = value
            Load_Factors.Set_Factor("Thermal Cold", ThermalCold)
        End Set
    End Property
    Public Property ThermalColdUI As UIEntry = New UIEntry(Me, NameOf(ThermalCold), PublicConst.UITypes.StringD, PublicUnits.Unit.String, $"Thermal{Environment.NewLine}Cold", "When a self supported stack is design, this column will be 'N/A' = Not Applicable.  If a guy wire supported stack is being designed, then the thermal cold could be important.  In the thermal cold case, the stack is evaluated for contraction due to any temperature that might be below the installation temperature.  If the cold temperature is >= installation temperature, then the cold case is not important.  When there is a cold temperature < installation temperature then the stack will contract, and this contraction will result in a reduction in the guy wire loads.  When the guy wire loads decrease, then the cables will become more slack and allow more lateral deflection of the stack, which could cause stresses in the stack to increase.  Please note that this discussion of cold is isolated to cold cases for gas inside the stack only.  For the case of stacks installed in a cold climate, where both the guy wires and stack are cold, that is a different situation which is not covered by the thermal cold case.", NameOf(ThermalColdUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Thermal Cold") AndAlso x.LoadComboEnabled}
    Public Property Wind As String
        Get
            If UniquePrimaryLoads.Contains("Wind") Then
                ' Wind is one of the three load types that LoadMatrix resolves through
                ' Config.Direction. The factor stored here carries no direction itself.
                If Not LoadComboEnabled Then _Wind = GetFactor("Wind")
                Return _Wind
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Wind = value
            Load_Factors.Set_Factor("Wind", Wind)
        End Set
    End Property
    Public Property WindUI As UIEntry = New UIEntry(Me, NameOf(Wind), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Wind), "The wind loads being applied to the structure.  This represents the along wind loads, and not the across wind (vortex shedding) loads.  Wind load is the controlling design loading on many stacks.", NameOf(WindUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Wind") AndAlso x.LoadComboEnabled}
    Public Property Seismic As String
        Get
            If UniquePrimaryLoads.Contains("Seismic") Then
                If Not LoadComboEnabled Then _Seismic = GetFactor("Seismic")
                Return _Seismic
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Seismic = value
            Load_Factors.Set_Factor("Seismic", Seismic)
        End Set
    End Property
    Public Property SeismicUI As UIEntry = New UIEntry(Me, NameOf(Seismic), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Seismic), "The lateral seismic loads being applied to the structure. ", NameOf(SeismicUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Seismic") AndAlso x.LoadComboEnabled}
    Public Property SeismicVertical As String
        Get
            If UniquePrimaryLoads.Contains("Seismic Vertical") Then
                ' LoadMatrix's direction test matches "Seismic" exactly, so this vertical
                ' component is combined using its undirected Forces, unlike lateral seismic.
                If Not LoadComboEnabled Then _SeismicVertical = GetFactor("Seismic Vertical")
                Return _SeismicVertical
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _SeismicVertical = value
            Load_Factors.Set_Factor("Seismic Vertical", SeismicVertical)
        End Set
    End Property
    Public Property SeismicVerticalUI As UIEntry = New UIEntry(Me, NameOf(SeismicVertical), PublicConst.UITypes.StringD, PublicUnits.Unit.String, $"Seismic{Environment.NewLine}Vertical", "The vertical seismic loads being considered on the stack, if applicable.  Not all design codes consider the vertical component.  ", NameOf(SeismicVerticalUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Seismic Vertical") AndAlso x.LoadComboEnabled}
    Public Property Vortex As String
        Get
            If UniquePrimaryLoads.Contains("Vortex") Then
                If Not LoadComboEnabled Then _Vortex = GetFactor("Vortex")
                Return _Vortex
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Vortex = value
            Load_Factors.Set_Factor("Vortex", Vortex)
        End Set
    End Property
    Public ReadOnly Property ContainsVortex As Boolean
        Get
            ' Lower-cased substring test, so factors named "Vortex" and "Vortex Fatigue" both
            ' count, provided the factor is non-zero. For example, Wind 1.0 with Vortex Fatigue
            ' 0.5 returns True, and Vortex 0 alone returns False.
            Return Load_Factors.Any(Function(LoadFactor As ClsLoadFac) LoadFactor.LoadType.ToLower().Contains("vortex") AndAlso LoadFactor.Factor.IsNotZero)
        End Get
    End Property
    Public Property VortexUI As UIEntry = New UIEntry(Me, NameOf(Vortex), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Vortex), "The equivalent static loads acting on the structure which are to represent those forces expected during a vortex shedding event.  Not all codes calculate an equivalent static load, and so for those cases these factors will not be used. ", NameOf(VortexUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Vortex") AndAlso x.LoadComboEnabled}
    Public Property VortexFatigue As String
        Get
            If UniquePrimaryLoads.Contains("Vortex Fatigue") Then
                ' Vortex Fatigue also takes the undirected force path in LoadMatrix, because only
                ' the exact name "Vortex" is treated as directional.
                If Not LoadComboEnabled Then _VortexFatigue = GetFactor("Vortex Fatigue")
                Return _VortexFatigue
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _VortexFatigue = value
            Load_Factors.Set_Factor("Vortex Fatigue", VortexFatigue)
        End Set
    End Property
    Public Property VortexFatigueUI As UIEntry = New UIEntry(Me, NameOf(VortexFatigue), PublicConst.UITypes.StringD, PublicUnits.Unit.String, $"Vortex{Environment.NewLine}Fatigue", "The equivalent fatigue loads acting on the structure which are to represent those forces expected during a vortex shedding event for the purposes of fatigue analysis.  Not all codes calculate an equivalent fatigue load, and so for those cases these factors will not be used.", NameOf(VortexFatigueUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Vortex Fatigue") AndAlso x.LoadComboEnabled}
    Public Property Pressure As String
        Get
            If UniquePrimaryLoads.Contains("Pressure") Then
                ' Follows the shared pattern. Whether a non-zero factor affects the results
                ' depends on the pressure forces held in PrimaryLoads.
                If Not LoadComboEnabled Then _Pressure = GetFactor("Pressure")
                Return _Pressure
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            _Pressure = value
            Load_Factors.Set_Factor("Pressure", Pressure)
        End Set
    End Property
    Public Property PressureUI As UIEntry = New UIEntry(Me, NameOf(Pressure), PublicConst.UITypes.StringD, PublicUnits.Unit.String, NameOf(Pressure), "If internal pressure has been entered for the stack, then this is where the load factor for the pressure is specified.  If there is no internal pressure entered, then entering a value in for the load factor will have no impact on the analysis.", NameOf(PressureUI)) With {.SetEnable = Function(x As ClsLoadCombo) x.UniquePrimaryLoads.Contains("Pressure") AndAlso x.LoadComboEnabled}
    ''' <summary>
    ''' Supplies the force vectors for LoadMatrix. Its first item fixes the vector length, so it
    ''' must hold at least one load before LoadMatrix is called.
    ''' </summary>
    Public Property PrimaryLoads As New ClsLoadPrimary_Collection

    ''' <summary>
    ''' Set of unique Primary Loads that are used for the Factors
    ''' </summary>
    ''' <returns></returns>
    Private ReadOnly Property UniquePrimaryLoads As List(Of Object)
        Get
            ' Delegates to StdLoadCombinations, which is created empty on first access. With an
            ' empty list, every factor getter returns "N/A" and every factor entry is disabled.
            Return StdLoadCombinations.UniquePrimaryLoads
        End Get
    End Property
    Public Overrides Sub Validate()
        ' Errors are cleared first so that warnings from earlier runs do not accumulate.
        ClearErrorsAll()

        ' Val parses the leading number of the text. So "0.9" warns and "1.0" does not, while ""
        ' or "N/A" parse as 0 and warn whenever the pretension entry reports itself enabled.
        If PretensionUI.InternalEnable AndAlso Val(Pretension) < 1 Then AddWarning(NameOf(Pretension), "The pretension is normally 1, and should only be adjusted when the designer understand the risk.", "Load Combo")

        RaisePropertyChanged(NameOf(LoadComboEnabled))


        ' Refreshing every property makes each factor getter and SetEnable lambda re-evaluate
        ' after an enable or value change.
        Me.RaisePropertyChangedAll
    End Sub

    Public Property Load_Factors As ClsLoadFac_Collection
        Get
            ' Replaces Nothing with an empty collection, so callers and GetFactor can always
            ' enumerate it.
            If _Load_Factors Is Nothing Then _Load_Factors = New ClsLoadFac_Collection
            Return _Load_Factors
        End Get
        Set(value As ClsLoadFac_Collection)
            ' Stores the collection, then reloads all thirteen string fields directly from it.
            ' This bypasses the property setters, so nothing is written back through Set_Factor
            ' and Validate does not run.
            _Load_Factors = value
            ' If value is Nothing, this first GetFactor call goes through the getter, which
            ' substitutes an empty collection. Every field then becomes whatever GetFactor returns
            ' for that empty collection.
            _Dead = GetFactor("Dead")
            _Lining = GetFactor("Lining")
            _Pretension = GetFactor("Pretension")
            _Live = GetFactor("Live")
            _Operating = GetFactor("Operating")
            _ThermalCold = GetFactor("Thermal Cold")
            _ThermalHot = GetFactor("Thermal Hot")
            _Wind = GetFactor("Wind")
            _Seismic = GetFactor("Seismic")
            _SeismicVertical = GetFactor("Seismic Vertical")
            _Vortex = GetFactor("Vortex")
            _VortexFatigue = GetFactor("Vortex Fatigue")
            _Pressure = GetFactor("Pressure")
        End Set
    End Property
    Public Property StdLoadCombinations As ClsLoadCombo_Collection
        Get
            ' Lazily created, so UniquePrimaryLoads never reads from Nothing.
            If _StdLoadCombinations Is Nothing Then _StdLoadCombinations = New ClsLoadCombo_Collection
            Return _StdLoadCombinations
        End Get
        Set(value As ClsLoadCombo_Collection)
            _StdLoadCombinations = value
        End Set
    End Property

    Public ReadOnly Property LiningEnabled As Boolean
        Get
            ' Uses the same test as LiningUI.SetEnable, for bindings that read a property instead
            ' of the entry.
            Return (UniquePrimaryLoads.Contains("Lining") AndAlso LoadComboEnabled)
        End Get
    End Property
    Public ReadOnly Property LiningVisibility As Visibility
        Get
            ' The null-conditional allows this to be read before any stack system exists. Only the
            ' "INDIAN" stress code shows the lining column.
            Return If(GlobalValretroStack.StackSys?.Codes.Code_Stress = "INDIAN", Visibility.Visible, Visibility.Collapsed)
        End Get

    End Property

    Public Property Config As ClsConfig
        Get
            Return _Config
        End Get
        Set(value As ClsConfig)
            _Config = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves Config as Nothing and lets the collections be created on first use. Config must be
    ''' assigned before LoadMatrix combines any Wind, Seismic or Vortex factor.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(_Number As Integer, _Desc_Long As String, _Desc_Short As String, _Config As ClsConfig, _Active As Boolean,
                   _Defl As Boolean, _SF As Double, _Load_Factors As ClsLoadFac_Collection, _PrimaryLoads As ClsLoadPrimary_Collection)
        ' Values are assigned through their properties in this order. Assigning Load_Factors fills
        ' the cached factor text, and _Active becomes the Stress flag.
        Number = _Number
        Desc_Long = _Desc_Long
        Desc_Short = _Desc_Short
        Config = _Config
        Stress.Value = _Active
        Defl.Value = _Defl
        SF.Places4.Value = _SF
        ' The cached factor strings come only from this collection. PrimaryLoads, assigned next,
        ' has no effect on them.
        Load_Factors = _Load_Factors
        PrimaryLoads = _PrimaryLoads
    End Sub

    ''' <summary>
    ''' Sets the standard values 
    ''' </summary>
    ''' <param name="_Desc_Long"></param>
    ''' <param name="_Active"></param>
    ''' <param name="_Defl"></param>
    ''' <param name="_SF"></param>
    ''' <param name="_Load_Factors"></param>
    Public Sub SetStandard(_Desc_Long As String, _Active As Boolean,
                           _Defl As Boolean,
                           _IsHot As Boolean, _SF As Double, _Load_Factors As ClsLoadFac_Collection)
        ' Number, Desc_Short and PrimaryLoads are assigned to themselves and so keep their current
        ' values. Only the long description, the flags, the stress factor, the factors and Config
        ' change.
        Number = Number
        Desc_Long = _Desc_Long
        Desc_Short = Desc_Short
        Stress.Value = _Active
        Defl.Value = _Defl
        SF.Places4.Value = _SF
        ' Assigning through the property reloads every cached factor string from the new
        ' collection.
        Load_Factors = _Load_Factors
        PrimaryLoads = PrimaryLoads
        ' Config becomes a new instance with only IsHot set. Any other setting of the previous
        ' Config, such as Direction, is replaced by the new instance's defaults.
        Config = New ClsConfig With {.IsHot = _IsHot}
    End Sub

    Public Function LoadMatrix() As DenseMatrix
        ' The first primary load fixes the number of force components, so PrimaryLoads must not be
        ' empty here.
        Dim PL As ClsLoadPrimary = PrimaryLoads(0)

        ' The result is an n x 1 matrix whose single column is the combined force vector. The
        ' vector starts at zero.
        Dim LLM As New DenseMatrix(PL.Forces.Count, 1)
        Dim LLV As New DenseVector(PL.Forces.Count)
        For Each LF As ClsLoadFac In Load_Factors
            Dim LP As ClsLoadPrimary = PrimaryLoads.Find_LoadType(LF.LoadType)
            ' A factor whose load type has no matching primary load adds nothing.
            If LP Is Nothing Then Continue For
            ' Only the exact names "Wind", "Seismic" and "Vortex" use the force set for
            ' Config.Direction. All other types, including "Seismic Vertical" and "Vortex
            ' Fatigue", use the plain Forces.
            Dim LPV As DenseVector = If(LF.LoadType.In("Wind", "Seismic", "Vortex"),
                                      LP.Forces_Dir(Config.Direction), LP.Forces)
            Try
                ' Accumulates factor times force. For example, Dead 1.0 with D = (10, 0) and Wind
                ' 0.6 with W = (0, 5) gives (10, 3). A term whose Multiply or Add throws is left
                ' out, and the sum carries on with the next factor.
                LLV = LLV.Add(LPV.Multiply(LF.Factor))
            Catch ex As Exception

            End Try
        Next
        ' Copies the summed vector into the matrix's only column.
        LLM.SetColumn(0, LLV)

        Return LLM
    End Function
    Public Function FindLoadType(LoadType As String) As Boolean
        'if find is true, then it means that this load combination contains a load factor that is greater than zero for the
        'intended load type that is listed
        For Each x As ClsLoadFac In Load_Factors
            ' Compares whole load type strings, unlike ContainsVortex's substring test, and treats
            ' a zero factor as absent. VB's And evaluates both operands.
            If x.LoadType = LoadType And x.Factor.IsNotZero Then Return True
        Next
        Return False
    End Function


    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' This array order is also the order in which the entries are passed to
            ' HelpBuilder.Standard by Help.
            Return {Stress, Defl, Desc_LongUI, SF, DeadUI, LiningUI, PretensionUI, LiveUI, OperatingUI, ThermalHotUI, ThermalColdUI, WindUI, SeismicUI, SeismicVerticalUI, VortexUI, VortexFatigueUI, PressureUI}
        End Get
    End Property

    ''' <summary>
    ''' Each help string below is inserted as a paragraph by Help, under its own blue heading.
    ''' </summary>
    Public ReadOnly Property HelpLoadGeneration As String
        Get
            Return "Selecting automatic will apply the load combinations automatically based upon the design code selected.  If the user wants to override and use their own load combinations, the select manual to specify the load combinations manually.  "
        End Get
    End Property
    Public ReadOnly Property HelpStressBasis As String
        Get
            Return "Allowable Stress Design (ASD) is one option, and Load Resistance Factor Design (LFRD) also referred to as strength design.  If Automatic load combination generation is selected then this determination is automatically determined based upon the logic built into the software.  If the load combinations are manually specified by the user, then the user MUST also specify the stress design basis.  The load combinations entered must be compatible with the stress basis specified, otherwise the design could be could be unsafe.  It is a complicated and confusing subject.  Lets consider one example to illustrate, lets say we are using National Building Code of Canada for wind loads and want to use ASME STS-1 for the stress analysis.  If we use the load combinations from National Building Code from Canada, those are Strength loads, and so the stress basis would be specified as Strength.  Even though ASME STS-1 is based upon Allowable Stress Design (ASD), since we are entering wind loads on a strength basis then the Stress Basis should be strength.  The stress factor will need to be adjusted manually by the user to make sense based upon the loads being applied.  "
        End Get
    End Property
    Public ReadOnly Property HelpSave As String
        Get
            Return "If the combinations have been manually specified, then you might want to save those to a file for use on other stack designs.  This options allows you to save these load combinations to a file for future use.  Save it to a location on your computer or network that is meaningful to use, so that it is easier to find in the future.  The file extension will be *.MS_Comb."
        End Get
    End Property
    Public ReadOnly Property HelpCodeSummary As String
        Get
            Return "Click this button to see a summary of the design codes that are selected and some basis behind the automatic load combinations that are generated by the software."
        End Get
    End Property
    Public ReadOnly Property HelpLoad As String
        Get
            Return "If a load combination file has been saved, this button allows you to locate that file and open it for use on the current stack design.  The file extension is *.MS_Comb, find the file on your computer or network and then select that file in order to retrieve the combinations."
        End Get
    End Property
    ''' <summary>
    ''' Builds a fixed narrative with blue headings and left-aligned size-12 text, then passes it
    ''' with UserInput to HelpBuilder.Standard. TOCLevel and the header alignment are passed through
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Details As New ClsOutput_Collection

            ' This general introduction comes before the list of reasons to deviate and the
            ' cautions a) to c).
            Details.AddLineMulti("When the user selects the design code (ASME STS-1, CICIND, Euro, etc..) that standard specifies the load combinations that should be used.  The load combinations are an algebraic summation of all of the individual forces (Dead, Live, Wind, etc..) multiplied by some factor.  ValretroStack contains the standard recommendations of these codes, and those combinations are provided in this table; however, in some cases there are interpretations required because the code may not be clear, and Valretro has made those interpretations.  It is always a good idea for the Designer to review the combinations and make sure that they are in agreement.  ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddLineMulti("There are some special cases where the user may want to deviate from the automatic load combinations generated by ValretroStack:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddLineMulti("1) The designer doesn't agree with the ValretroStack interpretations", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddLineMulti("2) The client has a specification on exactly which load combinations are to be considered", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddLineMulti("Although the designer can deviate from the standard automatically generated values, there are certain special considerations that should be taken into account:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddLineMulti("a)  Stacks can experience wind induced vibration (Vortex shedding)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddLineMulti("b) Guy wires are non-linear and must have pretension present in order to have structural stability", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddLineMulti("c) A stack can experience significant thermal expansion, and that expansion is resisted by guy wires, which can introduce significant load.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            ' From here, each section pairs a blue heading with the matching Help property text,
            ' so editing those properties changes this output.
            Details.AddLineMulti("Load Combination Generation", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddLineMulti(HelpLoadGeneration, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddLine("Stress Analysis Basis", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Details.AddLineMulti(HelpStressBasis, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddBlank()
            Details.AddLine("Save Combinations to File", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Details.AddLineMulti(HelpSave, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Details.AddBlank()
            Details.AddLine("Load Combinations from File", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Details.AddLineMulti(HelpLoad, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            ' UserInput lets the builder document each entry alongside the narrative collected in
            ' Details.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Load Combinations Help", "Load Combinations Help", "", "", Details.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Produces the text form of a factor used by the string fields and the disabled-state getters.
    ''' </summary>
    Private Function GetFactor(LoadType As String) As String
        Dim F As Double = Load_Factors.Get_Factor(LoadType)
        ' Formats with at least one and at most four decimals: 1 gives "1.0", 1.25 gives "1.25",
        ' and 0.33333 gives "0.3333". A zero factor gives an empty string rather than "0.0".
        Return If(F.IsNotZero, Format(F, "0.0###"), "")
    End Function

End Class
