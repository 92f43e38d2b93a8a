' Collects the inputs for adding a material to the custom database and, for master users, builds a
' temperature-dependent properties table from them. Every input property setter stores its value
' and then calls Validate, which checks the specification name against the existing specifications
' and raises change notifications so the bound UI entries refresh their visibility and item lists.
' The UI entry objects bind to properties by name and mostly use visibility lambdas keyed on
' Basis. CreateMaterial turns the temperature range and the per-property basis choices into one
' row per temperature, with notes that describe each calculation.
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class MaterialAddNew
    Inherits WPFNotificationsBase
    Implements IUserInput
    ''' <summary>
    ''' Assign this before the form is used. Validate reads SpecificationListAll from it without a
    ''' null check, and CopyMaterialList returns Nothing while it is unassigned.
    ''' </summary>
    Public Property MaterialMaster As MaterialPropertiesMaster

    Public Property Specification As String
        Get
            Return _Specification
        End Get
        Set(value As String)
            ' The value is stored before Validate runs, so the duplicate and blank checks always
            ' see the new name.
            _Specification = value
            Validate()
        End Set
    End Property
    Private _Specification As String
    ''' <summary>
    ''' The entry binds to Specification by name, so any rename must keep NameOf in step. The errors
    ''' Validate adds under NameOf(Specification) appear on this entry.
    ''' </summary>
    Public Property SpecificationUI As New UIString(Me, NameOf(Specification), "Specification", "Enter the Material Specification name, this can not match any other name that is currently in the material database.", NameOf(SpecificationUI)) With {
        .Description = "Material Specification"
    }

    '___________________________________________________________________________
    '275  Basis                                                                  275
    Public Property Basis As String
        Get
            Return _Basis
        End Get
        Set(value As String)
            ' The incoming value is passed through MustBeIn against BasisList. The stored basis is
            ' therefore tied to the options offered to the current user kind.
            _Basis = value.MustBeIn(BasisList, Nothing)
            _CopyMaterial.MustBeIn(CopyMaterialList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body. The default is
    ''' therefore "Manual", the first entry for both kinds of user.
    ''' </summary>
    Private _Basis As String = BasisList.FirstOrDefault
    Public ReadOnly Property BasisList As IEnumerable(Of String)
        Get
            ' Only master users get the third option. ValretroBasis compares against that exact
            ' text, so only master users can reveal the temperature and property-basis entries.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Return {"Manual", "Copy Existing Material", "Valretro Custom Addition"}
            Return {"Manual", "Copy Existing Material"}
        End Get
    End Property
    Public Property BasisUI As New UIDropDown(Me, NameOf(Basis), "Basis", "Select the bassis for setting up the new material. Manual will allow you to completely set up everything manually.  'Copy Existing Material' will allow you to select an existing material in the database and copy it so that you can then modify those values to suite your needs.", NameOf(BasisUI)) With {
        .Description = "Basis for New Material",
        .BindItemSource = NameOf(BasisList)}

    Public Property CopyMaterial As String
        Get
            Return _CopyMaterial
        End Get
        Set(value As String)
            ' Checked against CopyMaterialList, which depends on MaterialMaster. Setting this
            ' before MaterialMaster is assigned checks against a Nothing list.
            _CopyMaterial = value.MustBeIn(CopyMaterialList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' This runs during construction, while MaterialMaster still holds its default Nothing. The
    ''' null-conditional makes the initial copy selection Nothing instead of throwing.
    ''' </summary>
    Private _CopyMaterial As String = CopyMaterialList?.FirstOrDefault
    Public ReadOnly Property CopyMaterialList As IEnumerable(Of String)
        Get
            ' The null-conditional returns Nothing when no master has been assigned yet.
            Return MaterialMaster?.SpecificationListAll
        End Get
    End Property
    Public Property CopyMaterialUI As New UIDropDown(Me, NameOf(CopyMaterial), "CopyMatl", "Select the existing material from the database that is going to be copied.", NameOf(CopyMaterialUI)) With {
        .Description = "Material to be Copied",
        .SetVisibility = Function(x As MaterialAddNew) x.Basis.ToLower.Contains("copy"),
        .BindItemSource = NameOf(CopyMaterialList)}

    Public ReadOnly Property ValretroBasis As Boolean
        Get
            ' This is an exact, case-sensitive match. Every custom-property entry's visibility
            ' lambda depends on it.
            Return Basis = "Valretro Custom Addition"
        End Get
    End Property

    '___________________________________________________________________________
    '85    Temp list                                                            85
    Private Function Temperatures() As List(Of Double)
        ' Builds the table temperatures from TempMin upward in steps of TempInc, then makes sure
        ' TempMax closes the list. With the defaults 70, 600 and 100, the loop gives 70, 170, 270,
        ' 370, 470 and 570, and 600 is appended, for seven rows.
        Dim Temps As New List(Of Double)
        ' A Step of 0 would never advance the loop variable and would loop forever. A zero
        ' increment therefore skips the loop and yields only TempMax.
        If TempInc <> 0 Then
            For Tempx As Double = TempMin To TempMax Step TempInc
                Temps.Add(Tempx)
            Next
        End If
        ' This covers the ragged final step and every case where the loop adds nothing. Such cases
        ' include a zero increment, TempMin above TempMax with a positive step, and a negative
        ' step with TempMin below TempMax. Each of those produces the single row [TempMax].
        If Temps.Count = 0 OrElse Temps.Last < TempMax Then Temps.Add(TempMax)
        Return Temps
    End Function

    Public Property TempMin As Double
        Get
            Return _TempMin
        End Get
        Set(value As Double)
            ' Like every other input setter, this triggers Validate, which also re-raises change
            ' notifications for the whole form.
            _TempMin = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Shown only for the custom-addition basis. The entry uses the temperature unit type, and
    ''' CreateMaterial passes this value unchanged into the table.
    ''' </summary>
    Public Property TempMinUI As New UIEntry(Me, NameOf(TempMin), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, NameOf(TempMin), "Minimum temperature to start material properties table.", NameOf(TempMinUI)) With {
        .Description = "Minimum Temperature for Properties",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.Red
        }

    Public Property TempMax As Double
        Get
            Return _TempMax
        End Get
        Set(value As Double)
            _TempMax = value
            Validate()
        End Set
    End Property
    Public Property TempMaxUI As New UIEntry(Me, NameOf(TempMax), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, NameOf(TempMax), "Maximum temperature to generate material properties table.", NameOf(TempMaxUI)) With {
        .Description = "Maximum Temperature for Properties",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.Red
        }

    Public Property TempInc As Double
        Get
            Return _TempInc
        End Get
        Set(value As Double)
            _TempInc = value
            Validate()
        End Set
    End Property
    Public Property TempIncUI As New UIEntry(Me, NameOf(TempInc), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Temperature, NameOf(TempInc), "Temperature Increment to generate properties", NameOf(TempIncUI)) With {
        .Description = "Temperature Increment for Properties",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.Red
        }

    '___________________________________________________________________________
    '240   Euro reductions                                                      240
    Public Similar As Object = "Similar Material"
    ''' <summary>
    ''' Supplies the reduction factors for the Euro branches of yield, tensile and modulus.
    ''' Coefficient of expansion never uses it.
    ''' </summary>
    Private ReadOnly Property Euro As New ClsStress_Elem_Euro()

    '___________________________________________________________________________
    '180   Yield Stress                                                         180
    'Function to calculate the Yield stress reductions at a temperature
    Private Function YieldStress(TemperatureF As Double) As Double
        ' Any basis value other than the one held in Similar, including "Euro", falls to the Euro
        ' branch.
        Select Case YieldBasis
            ' Matches when YieldBasis equals the text held in Similar, which is the second entry
            ' of YieldBasisList.
            Case Similar
                ' The reference material's value at temperature 0 is the divisor. The ambient
                ' value is scaled by how the reference changes from 0 to the requested
                ' temperature. For example, a reference of 30 at 0 and 24 at the row temperature
                ' turns an ambient 36 into 36 * 24 / 30 = 28.8.
                Dim N0 As Double = MaterialPropertiesMaster.GetMaterial(YieldMatl).PropertiesAtTemperature(0).YieldStress
                Dim Ni As Double = MaterialPropertiesMaster.GetMaterial(YieldMatl).PropertiesAtTemperature(TemperatureF).YieldStress
                ' The ratio is a Double division. A zero reference value at 0 therefore gives an
                ' infinite or NaN result rather than an exception.
                Return (YieldAmbient * Ni / N0)
            Case Else
                ' Multiplies the ambient value by the factor ClsStress_Elem_Euro returns for this
                ' temperature and the selected reference material.
                Return YieldAmbient * Euro.FypReduction(TemperatureF, YieldMatl)
        End Select
    End Function
    ''' <summary>
    ''' Must use the same Select Case as YieldStress so that the note describes the branch that
    ''' produced the numbers.
    ''' </summary>
    Private Function YieldStressNote() As String
        Select Case YieldBasis
            Case Similar
                Return $"Took ambient Yield Stress and then reduced at same rate as {YieldMatl} decreases with temperature"
            Case Else
                Return "Multiplied ambient Yield Stress by reduction factor obtained from EN 1993-1-2 Table 3.1 for Proportional Limit."
        End Select
    End Function

    Public ReadOnly Property YieldBasisList As IEnumerable(Of String)
        Get
            ' "Euro" comes first, so it is the initial yield basis.
            Return {"Euro", Similar}
        End Get
    End Property
    Public Property YieldBasis As String
        Get
            Return _YieldBasis
        End Get
        Set(value As String)
            ' Restricted to YieldBasisList through MustBeIn, then revalidated.
            _YieldBasis = value.MustBeIn(YieldBasisList, Nothing)
            Validate()
        End Set
    End Property
    Private _YieldBasis As String = YieldBasisList.FirstOrDefault
    Public Property YieldBasisUI As New UIDropDown(Me, NameOf(YieldBasis), "YieldBasis", "The Basis for the yield stress reduction with temperature. 'Euro' uses the EN 1993-1-2 Table 3.1 Reduction factor for Proportional Limit, and 'Scale' will take the ambient Yield stress and then scale according to the comparable material which you select..", NameOf(YieldBasisUI)) With {
        .Description = "Basis for the Yield Stress Reduction",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .BindItemSource = NameOf(YieldBasisList),
        .Col0Color = Brushes.LightBlue
        }

    Public Property YieldAmbient As Double
        Get
            Return _YieldAmbient
        End Get
        Set(value As Double)
            _YieldAmbient = value
            Validate()
        End Set
    End Property
    Public Property YieldAmbientUI As New UIEntry(Me, NameOf(YieldAmbient), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places4, NameOf(YieldAmbient), "Yield stress at ambient temperature.", NameOf(YieldAmbientUI)) With {
        .Description = "Yield Stress at Ambient Temperature",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightBlue
        }

    Public Property YieldMatl As String
        Get
            Return _YieldMatl
        End Get
        Set(value As String)
            ' Restricted to the shared List_All of all materials. Unlike CopyMaterial, this does
            ' not depend on MaterialMaster being assigned.
            _YieldMatl = value.MustBeIn(YieldMatlList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' List_All is called through the type, so it is available during construction. The first
    ''' material in it becomes the default reference.
    ''' </summary>
    Private _YieldMatl As String = YieldMatlList.FirstOrDefault
    Public ReadOnly Property YieldMatlList As IEnumerable(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property
    ''' <summary>
    ''' Shown only when the custom basis is active and the yield basis text contains "Similar". That
    ''' is the only case where YieldMatl feeds the scaling ratio.
    ''' </summary>
    Public Property YieldMatlUI As New UIDropDown(Me, NameOf(YieldMatl), "YieldMatl", "Select material to use as a basis.  The ambient ", NameOf(YieldMatlUI)) With {.Description = "Yield Stress Material Reference",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis AndAlso x.YieldBasis.Contains("Similar"),
        .BindItemSource = NameOf(YieldMatlList),
        .Col0Color = Brushes.LightBlue
        }

    '___________________________________________________________________________
    '180   Ult Tensile Stress                                                  180
    Private Function UltTensileStress(TemperatureF As Double) As Double
        ' Follows the same two branches as YieldStress, with TensileMatl as the reference
        ' material.
        Select Case TensileBasis
            Case Similar
                ' Scales TensileAmbient by the reference material's ultimate tensile ratio between
                ' temperature 0 and the row temperature.
                Dim N0 As Double = MaterialPropertiesMaster.GetMaterial(TensileMatl).PropertiesAtTemperature(0).UltTensileStress
                Dim Ni As Double = MaterialPropertiesMaster.GetMaterial(TensileMatl).PropertiesAtTemperature(TemperatureF).UltTensileStress
                Return TensileAmbient * Ni / N0
            Case Else
                ' This branch calls the same FypReduction factor that YieldStress uses, passing
                ' TensileMatl as the material.
                Return TensileAmbient * Euro.FypReduction(TemperatureF, TensileMatl)
        End Select
    End Function
    ''' <summary>
    ''' Kept in step with the branch chosen in UltTensileStress.
    ''' </summary>
    Private Function UltTensileStressNote() As String
        Select Case TensileBasis
            Case Similar
                Return $"Took ambient Ultimate Tensile Stress and then reduced at same rate as {TensileMatl} decreases with temperature"
            Case Else
                Return "Multiplied ambient Ultimate Tensile Stress by reduction factor obtained from EN 1993-1-2 Table 3.1 for Proportional Limit."
        End Select
    End Function

    Public ReadOnly Property TensileBasisList As IEnumerable(Of String)
        Get
            ' This literal is the same text held in Similar, so Case Similar in UltTensileStress
            ' matches the second entry.
            Return {"Euro", "Similar Material"}
        End Get
    End Property
    Public Property TensileBasis As String
        Get
            Return _TensileBasis
        End Get
        Set(value As String)
            _TensileBasis = value.MustBeIn(TensileBasisList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The default is "Euro", the first list entry.
    ''' </summary>
    Private _TensileBasis As String = TensileBasisList.FirstOrDefault
    Public Property TensileBasisUI As New UIDropDown(Me, NameOf(TensileBasis), "TensileBasis", "The Basis for the Tensile stress reduction with temperature. 'Euro' uses the EN 1993-1-2 Table 3.1 Reduction factor for Proportional Limit, and 'Scale' will take the ambient Tensile stress and then scale according to the comparable material which you select..", NameOf(TensileBasisUI)) With {
        .Description = "Basis for the Tensile Stress Reduction",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .BindItemSource = NameOf(TensileBasisList),
        .Col0Color = Brushes.LightSalmon
        }

    Public Property TensileAmbient As Double
        Get
            Return _TensileAmbient
        End Get
        Set(value As Double)
            _TensileAmbient = value
            Validate()
        End Set
    End Property
    Public Property TensileAmbientUI As New UIEntry(Me, NameOf(TensileAmbient), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places4, NameOf(TensileAmbient), "Tensile stress at ambient temperature.", NameOf(TensileAmbientUI)) With {
        .Description = "Tensile Stress at Ambient Temperature",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightSalmon
        }

    Public Property TensileMatl As String
        Get
            Return _TensileMatl
        End Get
        Set(value As String)
            ' Restricted to the shared list of all materials.
            _TensileMatl = value.MustBeIn(TensileMatlList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The default reference is the first entry of the shared material list.
    ''' </summary>
    Private _TensileMatl As String = TensileMatlList.FirstOrDefault
    Public ReadOnly Property TensileMatlList As IEnumerable(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property
    ''' <summary>
    ''' Shown only for the custom basis and when the tensile basis text contains "Similar".
    ''' </summary>
    Public Property TensileMatlUI As New UIDropDown(Me, NameOf(TensileMatl), "TensileMatl", "Select material to use as a basis.  The ambient ", NameOf(TensileMatlUI)) With {
        .Description = "Ultimate Tensile Stress Material Reference",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis AndAlso TensileBasis.Contains("Similar"),
        .BindItemSource = NameOf(TensileMatlList),
        .Col0Color = Brushes.LightSalmon
        }

    '___________________________________________________________________________
    '180   Mod of Elasticity                                                   180
    Private Function ModOfElasticity(TemperatureF As Double) As Double
        ' Follows the same structure as YieldStress, using the ModulusOfElasticity column of the
        ' reference and the E-specific Euro factor.
        Select Case ModOfElasBasis
            Case Similar
                Dim N0 As Double = MaterialPropertiesMaster.GetMaterial(ModOfElasMatl).PropertiesAtTemperature(0).ModulusOfElasticity
                Dim Ni As Double = MaterialPropertiesMaster.GetMaterial(ModOfElasMatl).PropertiesAtTemperature(TemperatureF).ModulusOfElasticity
                Return (ModOfElasAmbient * Ni / N0)
            Case Else
                ' Uses EReduction rather than FypReduction, so the modulus follows its own
                ' reduction factor.
                Return ModOfElasAmbient * Euro.EReduction(TemperatureF, ModOfElasMatl)
        End Select
    End Function
    Private Function ModOfElasticityNote() As String
        Select Case ModOfElasBasis
            Case Similar
                Return $"Took ambient Modulus of Elasticity and then reduced at same rate as {ModOfElasMatl} decreases with temperature"
            Case Else
                Return "Multiplied ambient Modulus of Elasticity by reduction factor obtained from EN 1993-1-2 Table 3.1 for Modulus of Elasticity."
        End Select
    End Function

    Public ReadOnly Property ModOfElasBasisList As IEnumerable(Of String)
        Get
            ' The second entry equals the text in Similar, so the Similar branch in
            ' ModOfElasticity matches it.
            Return {"Euro", "Similar Material"}
        End Get
    End Property
    Public Property ModOfElasBasis As String
        Get
            Return _ModOfElasBasis
        End Get
        Set(value As String)
            _ModOfElasBasis = value.MustBeIn(ModOfElasBasisList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The default is "Euro".
    ''' </summary>
    Private _ModOfElasBasis As String = ModOfElasBasisList.FirstOrDefault
    Public Property ModOfElasBasisUI As New UIDropDown(Me, NameOf(ModOfElasBasis), "EBasis", "The Basis for the Modulus of Elasticity reduction with temperature. 'Euro' uses the EN 1993-1-2 Table 3.1 Reduction factor for Proportional Limit, and 'Scale' will take the ambient Modulus of Elasticity and then scale according to the comparable material which you select..", NameOf(ModOfElasBasisUI)) With {
        .Description = "Basis for the Modulus of Elasticity Reduction",
        .BindItemSource = NameOf(ModOfElasBasisList),
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightGoldenrodYellow
        }

    Public Property ModOfElasAmbient As Double
        Get
            Return _ModOfElasAmbient
        End Get
        Set(value As Double)
            _ModOfElasAmbient = value
            Validate()
        End Set
    End Property
    Public Property ModOfElasAmbientUI As New UIEntry(Me, NameOf(ModOfElasAmbient), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Stress.Ksi_Mpa.Places4, "EAmbient", "Modulus of Elasticity at ambient temperature.", NameOf(ModOfElasAmbientUI)) With {
        .Description = "Modulus of Elasticity at Ambient Temperature",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightGoldenrodYellow
        }

    Public Property ModOfElasMatl As String
        Get
            Return _ModOfElasMatl
        End Get
        Set(value As String)
            _ModOfElasMatl = value.MustBeIn(ModOfElasMatlList, Nothing)
            Validate()
        End Set
    End Property
    Private _ModOfElasMatl As String = ModOfElasMatlList.FirstOrDefault
    Public ReadOnly Property ModOfElasMatlList As IEnumerable(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property
    ''' <summary>
    ''' Shown only when the custom basis is active and the modulus basis contains "Similar".
    ''' </summary>
    Public Property ModOfElasMatlUI As New UIDropDown(Me, NameOf(ModOfElasMatl), "EMatl", "Select material to use as a basis.", NameOf(ModOfElasMatlUI)) With {
        .Description = "Modulus of Elasticity Material Reference",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis AndAlso x.ModOfElasBasis.Contains("Similar"),
        .BindItemSource = NameOf(ModOfElasMatlList),
        .Col0Color = Brushes.LightGoldenrodYellow
        }

    '___________________________________________________________________________
    '180   Allowable                                                         180
    Private Function AllowTensileStress(TemperatureF As Double) As Double
        ' Recomputes the ultimate value for the same temperature and divides it by AllowSF. For
        ' example, at a row where the ultimate is 58 and the default factor is 3.5, the allowable
        ' is about 16.571.
        Return UltTensileStress(TemperatureF) / AllowSF
    End Function
    Private Function AllowTensileStressNote() As String
        ' The note embeds the safety factor in effect when CreateMaterial runs.
        Return $"Calculated by dividing the Ultimate Tensile Stess by the safety factor of {AllowSF}"
    End Function

    Public Property AllowSF As Double
        Get
            Return _AllowSF
        End Get
        Set(value As Double)
            ' The value is stored as entered and then revalidated. Validate only checks the
            ' specification name.
            _AllowSF = value
            Validate()
        End Set
    End Property
    Public Property AllowSFUI As New UIEntry(Me, NameOf(AllowSF), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "AllowSF", "Allowable Tensile Stress Safety Factor. Divides the Ultimate Tensile Stress by the AllowSF.", NameOf(AllowSFUI)) With {
        .Description = "Safety Factor to Calculate Allow Stress",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightGray
        }

    '___________________________________________________________________________
    '264   Coefficient of Expansion                                            264
    'Returns the Coefficient of Thermal Expansion at a TemperatureF
    'Should be in F
    Private Function CoefOfExpansion(TemperatureF As Double) As Double
        ' Unlike the other properties, expansion has no Euro option and always scales by a
        ' reference material. The ratio compares ExpMatl's coefficient at temperature 0 with its
        ' coefficient at the row temperature.
        Dim C0 As Double = MaterialPropertiesMaster.GetMaterial(ExpMatl).PropertiesAtTemperature(0).CoeffOfExpansion
        Dim Ci As Double = MaterialPropertiesMaster.GetMaterial(ExpMatl).PropertiesAtTemperature(TemperatureF).CoeffOfExpansion
        ' For example, a reference coefficient that rises from 6 to 7 units takes the default
        ' ambient 0.0000073 to 0.0000073 * 7 / 6.
        Return ExpAmbient * Ci / C0
    End Function
    Private Function CoefOfExpansionNote() As String
        Return $"Took ambient Coefficient of Expansion and then reduced at same rate as {ExpMatl} decreases with temperature"
    End Function

    Public Property ExpMatl As String
        Get
            Return _ExpMatl
        End Get
        Set(value As String)
            ' Restricted to the shared list of all materials.
            _ExpMatl = value.MustBeIn(ExpMatlList, Nothing)
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The default reference is the first material in the shared list.
    ''' </summary>
    Private _ExpMatl As String = ExpMatlList.FirstOrDefault
    Public ReadOnly Property ExpMatlList As IEnumerable(Of String)
        Get
            Return MaterialPropertiesMaster.List_All
        End Get
    End Property
    Public Property ExpMatlUI As New UIDropDown(Me, NameOf(ExpMatl), "ExpMatl", "Material to use as a basis for the Coefficient of Thermal Expansion.", NameOf(ExpMatlUI)) With {
        .Description = "Material to use for Coeff of Expansion",
        .BindItemSource = NameOf(ExpMatlList),
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightSkyBlue
        }

    Public Property ExpAmbient As Double
        Get
            Return _ExpAmbient
        End Get
        Set(value As Double)
            _ExpAmbient = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Uses the scientific entry type, which suits a value as small as the default coefficient
    ''' below.
    ''' </summary>
    Public Property ExpAmbientUI As New UIEntry(Me, NameOf(ExpAmbient), PublicConst.UITypes.ScientificU, PublicUnits.Unit.ThermalExpansion, NameOf(ExpAmbient), "Coefficient of Expansion at ambient temperature.", NameOf(ExpAmbientUI)) With {
        .Description = "Coefficient of Expansion at Ambient",
        .SetVisibility = Function(x As MaterialAddNew) x.ValretroBasis,
        .Col0Color = Brushes.LightSkyBlue
        }

    ''' <summary>
    ''' These are the starting values of the custom inputs. They are applied by field initializers
    ''' during construction, so no setter or Validate call is involved.
    ''' </summary>
    Private _TempMin As Double = 70 'Ambient temperature at which to start properties table
    Private _TempMax As Double = 600 'Highest temperature to be included in the Material Properties Table
    Private _TempInc As Double = 100 'Temperature increment to generate material properties
    Private _YieldAmbient As Double = 36 'Displayed in current units
    Private _TensileAmbient As Double = 58
    Private _ModOfElasAmbient As Double = 29300
    Private _ExpAmbient As Double = 0.0000073
    Private _AllowSF As Double = 3.5

    Public Sub New()
        ' After construction, this allows later setter calls to reach Validate's body. Validate
        ' also uses the flag as its re-entrancy guard.
        DisableValidation = False
    End Sub

    '___________________________________________________________________________
    '180   Create Material                                                     180
    'Takes all the information coming into the form and creates a material based on how the user values are entered
    Public Function CreateMaterial() As MaterialPropertiesStruc
        ' The notes start with a fixed header followed by one line per property, in the same order
        ' as the row fields below. Each line comes from the note function that matches the basis
        ' in use.
        Dim Notes As String = "Since no elevated properties available, this is the basis for the values used."
        Notes &= Environment.NewLine & YieldStressNote()
        Notes &= Environment.NewLine & UltTensileStressNote()
        Notes &= Environment.NewLine & AllowTensileStressNote()
        Notes &= Environment.NewLine & ModOfElasticityNote()
        Notes &= Environment.NewLine & CoefOfExpansionNote()

        ' The table is built from the temperature and property-basis inputs whatever Basis is set
        ' to. HighestTemperature is TempMax, which is also always the last row temperature
        ' produced by Temperatures.
        Dim NewMaterial As New MaterialPropertiesStruc With {
            .HighestTemperature = TempMax,
            .Density = 490,
            .ProductForm = "All",
            .Notes = Notes
            }
        ' Empties any rows the new structure starts with, so the table holds exactly one row per
        ' temperature from Temperatures.
        NewMaterial.MaterialProperties.Clear()

        ' Temperatures always returns at least one value, so the table is never empty.
        For Each Temp As Double In Temperatures()
            ' Every column of a row is evaluated at the same temperature. The allowable column
            ' calls UltTensileStress a second time rather than reusing the tensile column.
            Dim Row As New MaterialPropertyRow With {
                .Temperature = Temp,
                .YieldStress = YieldStress(Temp),
                .UltTensileStress = UltTensileStress(Temp),
                .AllowTensileStress = AllowTensileStress(Temp),
                .ModulusOfElasticity = ModOfElasticity(Temp),
                .CoeffOfExpansion = CoefOfExpansion(Temp)
            }
            NewMaterial.MaterialProperties.Add(Row)
        Next
        Return NewMaterial
    End Function
    '180   User Input, Help, Validate                                           180
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Master users get all 18 entries, in form order. The same sequence is passed to the
            ' help builder.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                Return {SpecificationUI, BasisUI, CopyMaterialUI, TempMinUI, TempMaxUI, TempIncUI, YieldBasisUI, YieldAmbientUI, YieldMatlUI, TensileBasisUI, TensileAmbientUI, TensileMatlUI, ModOfElasBasisUI, ModOfElasAmbientUI, ModOfElasMatlUI, ExpAmbientUI, ExpMatlUI, AllowSFUI}
            Else
                ' Other users see only the name, the basis and the copy selection. Their basis
                ' list also lacks the custom option, so the hidden entries could not become
                ' visible anyway.
                Return {SpecificationUI, BasisUI, CopyMaterialUI}
            End If

        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Extra help content is a knowledge-base link, appended after the standard section
            ' built from the current input entries.
            Dim Remainder As New ClsOutput_Collection
            Remainder.AddURL("Knowledge Base", "https://helpdesk.example/a/solutions/articles/1000000001/edit", "Article on Adding Material to Database", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            ' Passes UserInput, so the help lists only the entries this user kind can see.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Add New Material", "Add New Material", "", "Add a New Material to the Custom Database", Remainder, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' Validate raises notifications for every property below, and that can lead back into
        ' setters. The flag makes those nested calls return immediately.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ' Errors are cleared before the global check, so a globally disabled validation still
        ' leaves the form with no errors.
        ClearErrorsAll()
        ' The flag must be reset before exiting early, or no later setter could run validation
        ' again.
        If ZalsaDex.Validation.ValidationGlobal Then
            DisableValidation = False
            Exit Sub
        End If

        Header = "Add New Material"
        ' The duplicate check runs first. A name found in the existing specification list
        ' therefore gets only the duplicate message, and the blank message appears only for blank
        ' names that are not in that list.
        If Specification.In(MaterialMaster.SpecificationListAll) Then
            AddError(NameOf(Specification), "This Material Specification has already been used, please change the name to a unique name that has not been used.", Header)
        ElseIf IsBlank(Specification) Then
            AddError(NameOf(Specification), "Must Enter a Specification, it can not be blank", Header)
        End If
        ' Raised explicitly in addition to the refresh below.
        RaisePropertyChanged(NameOf(CopyMaterial))
        ' The full refresh re-evaluates every entry's visibility lambda and bound item list after
        ' Basis or the reference choices change.
        Me.RaisePropertyChangedAll()
        ' Re-enabled only after all notifications have finished, so changes fired by them cannot
        ' start a nested validation.
        DisableValidation = False
    End Sub

End Class
