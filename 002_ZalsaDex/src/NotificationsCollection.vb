' Keeps a riser's stack materials, ordered by elevation from the top of the stack down, together
' with the riser's wind shape-factor settings. The material collection builds entries from file
' data, picks the entry that covers a given elevation, and writes a report table with one hot row
' and one cold row per material. Its InsertItem override sets the elevation of the entry at index
' 0 to RiserHt and swaps in a copy of the last entry when an added entry has elevation zero. The
' shape-factor class pairs two override checkboxes with a ladder and platform value and a manual
' riser table. When reading or writing a file it handles each flag before the values that depend
' on it.
Imports System.Windows
Imports System.Windows.Media

<Serializable>
Public Class ClsRisMatl_Collection : Inherits WPFNotificationsCollectionBaseRiser(Of ClsRisMatl) : Implements IUserInputs, IInputEcho

#Region "UserInput"
    Public Overrides Function Edit() As Boolean
        ' The data-grid editor works through IUserInputs, so the collection is passed through that
        ' interface; the editor's result is returned unchanged.
        Dim Entry As IUserInputs = Me
        Edit = WPFUserInputDG.Edit(Entry, "Stack Material")
    End Function
#End Region

#Region "FileIO"
    Public Sub FileIO(prefix As String)
        ' Only reads of documents older than version 5553 take this branch, which rebuilds entries
        ' from one keyed line per field. Writes, and reads of newer documents, go to the generic
        ' collection routine in the Else branch.
        If ValretroFileIO.ReadOrWrite = "READ" And Valretro_ApplicationInfo.AppInfo.DocumentVersion < 5553 Then
            ' The constructor always adds a default A-36 entry, so the list is emptied first and
            ' ends up holding only what the file lists.
            Me.Clear()
            Dim Num = 0
            ' Keys are the prefix plus "_RisMatl" plus a field name, e.g. prefix "R" gives
            ' "R_RisMatl_Count" and "R_RisMatl_Spec_0". Count is passed a default of 0, so with no
            ' count line the loop runs zero times and the collection stays empty.
            prefix &= "_RisMatl" : ValretroFileIO.LineIO(prefix & "_Count", Num, 0)
            For ndx = 0 To Num - 1
                Dim MatSpec = ""
                Dim Elev As Double
                Dim Dens = 0.0
                Dim Tol = 1.0
                Dim TempHot As Double
                Dim FyHot As Double
                Dim EHot As Double
                Dim SaHot As Double
                Dim AlphaHot As Double
                Dim TempCold As Double
                Dim FyCold As Double
                Dim ECold As Double
                Dim SaCold As Double
                Dim AlphaCold As Double
                Dim FuHot As Double
                Dim FuCold As Double
                ' Each field key ends in "_{ndx}", so the entry index is part of every key; spec
                ' falls back to "A-36" and numbers to 0.0 as their defaults.
                ValretroFileIO.LineIO(prefix & $"_Spec_{ndx}", MatSpec, "A-36")
                ValretroFileIO.LineIO(prefix & $"_Elev_{ndx}", Elev, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Density_{ndx}", Dens, 0.0)
                ValretroFileIO.LineIO(prefix & $"_MilTol_{ndx}", Tol, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_Temp_{ndx}", TempHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_Fy_{ndx}", FyHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_E_{ndx}", EHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_Allow_{ndx}", SaHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_Alpha_{ndx}", AlphaHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_Temp_{ndx}", TempCold, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_Fy_{ndx}", FyCold, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_E_{ndx}", ECold, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_Allow_{ndx}", SaCold, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_Alpha_{ndx}", AlphaCold, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Hot_Tensile_{ndx}", FuHot, 0.0)
                ValretroFileIO.LineIO(prefix & $"_Cold_Tensile_{ndx}", FuCold, 0.0)

                Dim UseOverride As Boolean
                ' Only a spec found in the plate or pipe list can be checked against the master
                ' table; any other spec keeps its file values as an override.
                If MaterialPropertiesMaster.List_Plate.IndexOf(MatSpec) >= 0 Or MaterialPropertiesMaster.List_Pipe.IndexOf(MatSpec) >= 0 Then
                    Dim ClearMatl As Boolean = True
                    ' ClearMatl starts True and any single property outside its tolerance turns it
                    ' False, so all eleven checks must pass for the entry to follow the table.
                    Dim MatlData = MaterialPropertiesMaster.GetMaterial(MatSpec)

                    ' The hot properties are looked up at the file's own hot temperature. Stresses
                    ' and modulus from the table are multiplied by 1000 before comparison, e.g. a
                    ' table yield of 36 becomes 36000 and is checked against FyHot with a
                    ' tolerance of 100. Density uses a tolerance of 10, modulus 1000 and expansion
                    ' 0.0000001.
                    Dim PropHot = MatlData.PropertiesAtTemperature(TempHot)
                    If Not IsMatch(Dens, MatlData.Density, 10.0) Then ClearMatl = False
                    If Not IsMatch(FyHot, PropHot.YieldStress * 1000, 100) Then ClearMatl = False
                    If Not IsMatch(EHot, PropHot.ModulusOfElasticity * 1000, 1000) Then ClearMatl = False
                    If Not IsMatch(SaHot, PropHot.AllowTensileStress * 1000, 100) Then ClearMatl = False
                    If Not IsMatch(AlphaHot, PropHot.CoeffOfExpansion, 0.0000001) Then ClearMatl = False
                    If Not IsMatch(FuHot, PropHot.UltTensileStress * 1000, 100) Then ClearMatl = False

                    ' Density has one value per material, so the cold set checks only the five
                    ' temperature-dependent properties, looked up at the cold temperature.
                    Dim PropCold = MatlData.PropertiesAtTemperature(TempCold)
                    If Not IsMatch(FyCold, PropCold.YieldStress * 1000, 100) Then ClearMatl = False
                    If Not IsMatch(ECold, PropCold.ModulusOfElasticity * 1000, 1000) Then ClearMatl = False
                    If Not IsMatch(SaCold, PropCold.AllowTensileStress * 1000, 100) Then ClearMatl = False
                    If Not IsMatch(AlphaCold, PropCold.CoeffOfExpansion, 0.0000001) Then ClearMatl = False
                    If Not IsMatch(FuCold, PropCold.UltTensileStress * 1000, 100) Then ClearMatl = False

                    ' When every value agrees, the table values replace the file values and
                    ' UseOverride is False, so the entry is driven by the master table.
                    If ClearMatl Then
                        UseOverride = False
                        'If not, we might as well use the ASCII table value and get away from the original numeric value.
                        Dens = MatlData.Density
                        FyHot = PropHot.YieldStress * 1000
                        EHot = PropHot.ModulusOfElasticity * 1000
                        SaHot = PropHot.AllowTensileStress * 1000
                        AlphaHot = PropHot.CoeffOfExpansion
                        FuHot = PropHot.UltTensileStress * 1000
                        FyCold = PropCold.YieldStress * 1000
                        ECold = PropCold.ModulusOfElasticity * 1000
                        SaCold = PropCold.AllowTensileStress * 1000
                        AlphaCold = PropCold.CoeffOfExpansion
                        FuCold = PropCold.UltTensileStress * 1000
                    Else
                        UseOverride = True
                    End If
                Else
                    UseOverride = True
                End If

                ' Add passes through InsertItem. The first entry read is placed at index 0, so its
                ' file elevation is replaced by RiserHt. A later entry with elevation within 0.01
                ' of zero is swapped for a copy of the previous entry at elevation 0, and its file
                ' properties are dropped.
                Me.Add(New ClsRisMatl(MatSpec, MatSpec, UseOverride, Elev,
                                      Dens, TempHot, FyHot, EHot, SaHot, AlphaHot,
                                      TempCold, FyCold, ECold, SaCold, AlphaCold,
                                      FuHot, FuCold, Tol))
            Next
        Else
            ValretroFileIO.FileIOExtractionRangeSingle(Me)
            ' The collection key is the prefix plus "_RisMatl_", e.g. "R_RisMatl_Count".
            ValretroFileIO.FileIOCollection(Me, prefix & "_RisMatl_", "Count")
        End If
    End Sub
#End Region

#Region "Input"
    ''' <summary>
    ''' Walks the entries from the top down and returns the first one that matches Elev or whose
    ''' span contains it. Example with entries at 100 and 60: for Elev 80, the first entry does not
    ''' match 100, 80 is below 100, and 80 is checked with ElevMore against 60, so the first entry
    ''' is returned when that holds.
    ''' </summary>
    Function FindMatl(Elev As Double) As ClsRisMatl
        For Each CurrMatl In Me
            Dim ThisElev As Double = CurrMatl.Elevation
            ' Me.Next yields Nothing after the last entry, so the null-conditional gives 0 and the
            ' last entry's span runs down to grade.
            Dim LastElev As Double = If(Me.Next(CurrMatl)?.Elevation, 0)
            If ElevMatch(Elev, ThisElev) Then
                'Matching elevations
                FindMatl = CurrMatl
                Exit Function
            ElseIf Elev < ThisElev AndAlso ElevMore(Elev, LastElev) Then
                'Other elevation is within the material range
                FindMatl = CurrMatl
                Exit Function
            ElseIf Elev.IsZero AndAlso LastElev.IsZero Then
                FindMatl = CurrMatl
                Exit Function
            End If
        Next CurrMatl
        ' When nothing matches, a new default entry is returned instead of Nothing, so callers
        ' always get an object.
        Return New ClsRisMatl()
    End Function
#End Region

#Region "Output"
    ''' <summary>
    ''' Input Echo Output
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        ' Parallel lists, one per report column. Each material adds exactly two items to every
        ' list, a hot row and then a cold row, so row indices stay aligned across all columns.
        Dim ElevData = New List(Of Object)
        Dim MatlData = New List(Of Object)
        Dim TempData = New List(Of Object)
        Dim FyData = New List(Of Object)
        Dim FypData = New List(Of Object)
        Dim EData = New List(Of Object)
        Dim EpData = New List(Of Object)
        Dim SaData = New List(Of Object)
        Dim AlphaData = New List(Of Object)
        Dim DensityData = New List(Of Object)
        Dim FuData = New List(Of Object)
        Dim ColdTempFlag = False
        ' The Euro switch and the parameters in the note header come from the first entry only and
        ' are evaluated at temperature 0.
        Dim UseEuroReduction = Item(0)?.UseEuroReduction
        ' The same UseYieldReduction switch picks between FyReduction and FypReduction here and in
        ' both per-row calls below, so the header parameter and the column values come from the
        ' same method.
        Dim FypParameter = If(StackSys.Codes.Stress_Euro.UseYieldReduction,
                            Item(0)?.Euro.FyReduction(0, Item(0)?.MaterialSpecificationLookup), Item(0)?.Euro.FypReduction(0, Item(0)?.MaterialSpecificationLookup))
        Dim EpParameter = Item(0)?.Euro.EReduction(0, Item(0)?.MaterialSpecificationLookup)

        For Each CurrMatl In Me
            With CurrMatl
                ' Both unit branches compare the cold temperature in Fahrenheit against 32, so the
                ' cold-temperature note depends only on that value.
                Dim Tc_F = .Tc.Fahrenheit
                If UnitsGlobal = "ENGLISH" Then
                    If Tc_F < 32 Then ColdTempFlag = True
                Else
                    If Tc_F < 32 Then ColdTempFlag = True
                End If

                ElevData.Add(Unit.Elevation.Flex3.SendStrToForm(.Elevation))
                ' The material spec is cut to 15 characters for the table column.
                Dim MatlSpec = Left(.MatlSpec, 15)
                MatlData.Add(MatlSpec)
                TempData.Add(.Th.Fahrenheit.Value)
                FyData.Add(.Fyh.KSI.Value)
                EData.Add(.Eh.KSI.Value)
                SaData.Add(.Sah.KSI.Value)
                AlphaData.Add(.AlphahValue)
                DensityData.Add(.Density)
                FuData.Add(.Fuh.KSI.Value)
                FypData.Add(If(StackSys.Codes.Stress_Euro.UseYieldReduction,
                            .Euro.FyReduction(.Th.Fahrenheit, .MaterialSpecificationLookup),
                            .Euro.FypReduction(.Th.Fahrenheit, .MaterialSpecificationLookup)))
                EpData.Add(.Euro.EReduction(.Th.Fahrenheit, .MaterialSpecificationLookup))

                ' The cold row leaves elevation and material blank so they print only once per
                ' material, on its hot row.
                ElevData.Add("")
                MatlData.Add("")
                TempData.Add(Val(Tc_F))
                FyData.Add(.Fyc.KSI.Value)
                EData.Add(.Ec.KSI.Value)
                SaData.Add(.Sac.KSI.Value)
                AlphaData.Add(.Alphac.Fahrenheit.Value)
                DensityData.Add(.Density)
                FuData.Add(.Fuc.KSI.Value)
                FypData.Add(If(StackSys.Codes.Stress_Euro.UseYieldReduction,
                            .Euro.FyReduction(.Tc.Fahrenheit, .MaterialSpecificationLookup),
                            .Euro.FypReduction(.Tc.Fahrenheit, .MaterialSpecificationLookup)))
                EpData.Add(.Euro.EReduction(.Tc.Fahrenheit, .MaterialSpecificationLookup))
            End With
        Next CurrMatl

        Dim PprmE = New Parameter("E", "Modulus of Elasticity")
        Dim PprmFy = New Parameter(Html.Subscript("F", "y"), "Yield Stress")
        ' The string forms of PprmFy and FypParameter are built into this parameter's description.
        Dim PprmFyp = New Parameter(Html.Subscript("F", "yt"), $"({PprmFy} @ Ambient)•{FypParameter}")
        Dim PprmEp = New Parameter(Html.Subscript("E", "t"), $"({PprmE} @ Ambient)•{EpParameter}")
        Dim PprmAlpha = New Parameter("α", "Coefficient of Thermal Expansion")
        Dim PprmSa = New Parameter(Html.Subscript("S", "a"), "Allowable Tensile Stress [ASME Sec.VIII, Div.1]")
        Dim PprmFu = New Parameter(Html.Subscript("F", "t"), "Ultimate Tensile Stress")
        Dim PprmDensity = New Parameter("ρ", "Density of Material")

        ' The table title is prefixed with the riser type.
        Dim Tbl As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Materials", , , , True, True)
        Tbl.Cols.AddCol("Elev", , Unit.Elevation.Places3, 2,, ElevData)
        Tbl.Cols.AddCol("Material", , Unit.String, 0,, MatlData)
        Tbl.Cols.AddCol("Temperature", , Unit.Temperature, 2,, TempData)
        ' The reduction columns are added only when the first entry uses the Euro reduction, each
        ' placed just before the stress or modulus column it scales.
        If UseEuroReduction Then Tbl.Cols.AddCol(FypParameter.Parameter, , Unit.None.Places3, 2,, FypData)
        Tbl.Cols.AddCol(PprmFy.Parameter, , Unit.Stress.KSI_MPa.Places3, 2,, FyData)
        If UseEuroReduction Then Tbl.Cols.AddCol(EpParameter.Parameter, , Unit.None.Places3, 2,, EpData)
        Tbl.Cols.AddCol(PprmE.Parameter, , Unit.Stress.KSI_MPa.Places2, 2,, EData)
        Tbl.Cols.AddCol(PprmAlpha.Parameter, , Unit.ThermalExpansion, 2,, AlphaData)
        Tbl.Cols.AddCol(PprmSa.Parameter, , Unit.Stress.KSI_MPa.Places3, 2,, SaData)
        Tbl.Cols.AddCol(PprmDensity.Parameter, , Unit.Density.PCF_KCM_1Place, 2,, DensityData)
        Tbl.Cols.AddCol(PprmFu.Parameter, , Unit.Stress.KSI_Mpa.Places3, 2,, FuData)
        Tbl.Notes.Add2Col(PprmE, PprmFy, PprmAlpha, PprmSa, PprmFu, PprmDensity)
        If UseEuroReduction Then
            ' The reduction notes and the EN 1993-1-2 line appear only when the reduction columns
            ' are shown.
            Tbl.Notes.Add2Col(PprmFyp, FypParameter, PprmEp, EpParameter)
            Tbl.Notes.AddLine("* Properties for Yield Stress and Modulus of Elasticity calculated using method from EN 1993-1-2")
        End If
        ' The cold-temperature warning is added once, when any material's cold temperature is
        ' below 32 °F.
        If ColdTempFlag Then
            Tbl.Notes.AddLine("Please note that this program does not have the capability to determine if the")
            Tbl.Notes.AddLine("materials selected are suitable For the cold temperature.  It Is recommended ")
            Tbl.Notes.AddLine("that the designer confirm the materials have suitable brittle fracture resistance")
            Tbl.Notes.AddLine("Using A reference such As ASME Sec. VIII, Div. 1 (Fig UCS 66).")
        End If

        Return Tbl.Output
    End Function
#End Region

#Region "FEACalcs"
    ''' <summary>
    ''' Compares each entry's hot temperature in Fahrenheit with the ambient value through ElevMore;
    ''' an empty collection gives False.
    ''' </summary>
    Function AnyHot(AmbientTemp As Double) As Boolean
        Return Me.Any(Function(x) ElevMore(x.Th.Fahrenheit, AmbientTemp))
    End Function
#End Region

#Region "CTOR"
    ''' <summary>
    ''' A new collection starts with one A-36 entry whose Parent is set before Add. Index 0 places
    ''' it at RiserHt, so Validate's empty-list error does not appear by default.
    ''' </summary>
    Sub New()
        Dim Matl = New ClsRisMatl
        Matl.Elevation = RiserHt
        Matl.MaterialSpecificationLookup = "A-36"
        Matl.Parent = Me
        Add(Matl)
        Layer = "Material"
        ' Validation is enabled only after the default entry and layer are in place.
        DisableValidation = False
    End Sub
#End Region

#Region "Validate"
    ''' <summary>
    ''' Add another item so that it doesn't have a divide by zero exception.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As ClsRisMatl)
        'Check to prevent inserting items with 0 length.
        If Me.Count > 0 AndAlso IsMatch(item.Elevation, 0, 0.01) Then
            ' Example: the list holds one entry at 100 and an entry at 0.005 is added; 0.005 is
            ' within 0.01 of zero, so a copy of the entry at 100 goes in with elevation 0. This
            ' check needs at least one existing entry, so the first entry is never swapped.
            item = Items.Last.Clone
            item.Elevation = 0
        End If

        'We always want to start at the top of the stack, so set it to RiserHt
        If index = 0 Then item.Elevation = RiserHt
        MyBase.InsertItem(index, item)
    End Sub
    ''' <summary>
    ''' DisableValidation doubles as a re-entry guard: it is set while errors are rebuilt and
    ''' cleared at the end. The only rule checked is that the list is not empty.
    ''' </summary>
    Public Overrides Sub Validate()
        'Wasn't compiled for valid results.  Don't validate
        If DisableValidation OrElse IsRiser() = False Then Return
        DisableValidation = True

        ClearErrorsAll()
        'At least one item must be entered.  There is no number.
        If Me.HasItems = False Then
            AddError("SaveEnabled", "Material has not been entered.")
        End If

        DisableValidation = False
    End Sub

#End Region
End Class


<Serializable>
Public Class ClsShapeFactors : Inherits WPFNotificationsBase : Implements IUserInput
    ''' <summary>
    ''' Backing value for LandP; it holds the user's value only while the override is on.
    ''' </summary>
    Private _LandP As Double
    Property Override_LandP As Units.Boolean
    Property LandP As Double
        Get
            ' Each read resets the value to 2 when the override is off. A value set while the
            ' override is off is therefore lost at the next read, e.g. setting 1.5 and then
            ' reading gives 2.
            If Not Override_LandP Then _LandP = 2
            Return _LandP
        End Get
        Set(value As Double)
            _LandP = value
            ' The setter validates at once, which checks the range and raises change notifications
            ' for all four bindings.
            Validate()
        End Set
    End Property
    Public Property LandPUI As UIEntry
    Property Override_Riser As Units.Boolean
    Property ShapeFactorCol As ClsShapeFactorManual_Collection
    ''' <summary>
    ''' These three entries form the parameter part of the edit form; the manual riser table is
    ''' edited separately through Edit.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Override_LandP, LandPUI, Override_Riser}
        End Get
    End Property
    Public Overrides Sub Validate()
        ClearErrorsAll()
        ' LandP is read through its getter, so the range is checked on the effective value, which
        ' is 2 whenever the override is off.
        AcceptableRange(NameOf(LandP), LandP, 0, 9.0E+99, 2, 2, Unit.None.Places2, "Shape Factors", ">=", "<=")
        ' Notifications go out for both flags and the entry so that bindings such as LandPUI's
        ' SetEnable, which depends on Override_LandP, are re-evaluated.
        RaisePropertyChanged(NameOf(Override_LandP))
        RaisePropertyChanged(NameOf(Override_Riser))
        RaisePropertyChanged(NameOf(LandP))
        RaisePropertyChanged(NameOf(LandPUI))
    End Sub
    ''' <summary>
    ''' Builds the help text and two article links, adds the manual table's help one TOC level
    ''' deeper, then wraps it all with the standard builder around UserInput.
    ''' </summary>
    ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Out = New ClsOutput_Collection
            Out.AddLineMulti("The shape factors is an aerodynamic drag factor that is used to determine the area on which the wind acts.  For example, a typical stack riser shape factor might be in the range of 0.7 since a cylinder has a favorable aerodynamic shape while a flat plate might have a shape factor of about 2.  This form is used to determine whether the user is going to use the recommended default values or if custom values are going to be used.  The shape factors can have a major impact on the loads calculated for the stack, and so the values should not be changed unless the designer understands the consequences.  If you wish to override shape factors on Piping then that is handled on the piping entry screen.   If strakes are entered then the shape factor will automatically be used for the strakes portion.  For example, if you have strakes from 100 ft to 67 ft then the shape factor would be automatically be taken as the default value of 1.4, even if you specified a different shape factor manually on this screen.  Below 67 ft any shape factor entered on this screen would be applied.  For more information on shape factors for strakes, please refer to this article:")
            Out.AddURL("", "https://support.example/a/solutions/articles/43000117472", "How does ValretroStack handle Helical Strakes")
            Out.AddBlank()
            Out.AddLine("Ladder and Platform Shape Factor", Colors.Blue)
            Out.AddBlank()
            Out.AddLineMulti("More details on the basis for the wind areas used by default by ValretroStack can be found in this article:")
            Out.AddURL("", "https://support.example/a/solutions/articles/43000117592", "How does ValretroStack handle Ladders and Platforms")
            Out.AddBlank()
            Out.AddLine("Riser Manual Entry", Colors.Blue)
            Out.AddLineMulti(HelpRiserManual)
            Out.AddBlank()
            Out.AddLineMulti(HelpManual)
            Out.AddBlank()

            Out.Add(HelpBuilders.Help(ShapeFactorCol, TOCLevel + 1))
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Shape Factors", "Shape Factor Help", , , Out.[With](), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ReadOnly Property HelpRiserManual As String
        Get
            Return "Manually specify the shape factor that is to be used when calculating the wind load on the riser (stack cylinder).  This option would typically be used when the designer is attempting to model a complicated or unique situation that is not adequately handled by the standard Automatic generation of riser shape factors."
        End Get
    End Property
    ReadOnly Property HelpManual As String
        Get
            Return $"When specifying the shape factors manually, the user should enter the elevations starting at the top of the stack and working downward.  The shape factor is entered as a decimal value, for example a a drag factor that is 70% would be entered as 0.7.  For example, if a user had a 100 ft tall stack and wanted to use a shape factor of 1.4 for the top 33 ft and then 0.7 for the remainder, it would be entered as follows:{Environment.NewLine}{Environment.NewLine}100 ft    1.4{Environment.NewLine}67 ft     0.7"
        End Get
    End Property

    Public Overrides Function Edit() As Boolean
        Dim Entry As IUserInput = Me
        Dim Table As IUserInputs = ShapeFactorCol
        ' Shows the parameter entries and the manual table in one form, with the given column
        ' headers.
        Edit = WPFUserInputAndDG.Edit(Entry, Table, "Shape Factors",,,, "Parameters", "Description", "Value", "Units")
        ' Whatever the Table variable holds after editing is cast back and stored in
        ' ShapeFactorCol.
        ShapeFactorCol = CType(Table, ClsShapeFactorManual_Collection)
    End Function
    Sub New()
        ' The ladder and platform override is created before LandPUI, whose SetEnable reads it.
        Override_LandP = New Units.Boolean(Me, "OLP", "Manually Specify Ladder and Platform Shape Factor", "Check to override the default value (2) for the ladder and platform shape factor.", NameOf(Override_LandP))
        ' LandPUI is enabled only while Override_LandP is checked.
        LandPUI = New UIEntry(Me, NameOf(LandP), UITypes.DoubleU, Unit.None.Places4, NameOf(LandP),
                          "Enter the shape factor that is to be used for Ladders and Platforms.  The default value is 2.0, which is the value recommended in 'Wind Loads for Petrochemical and Other Industrial Facilities by Task Committee on Wind-Induced forces ASCE'.  If you wish to override the default value and use your own value then check the 'override' box and then enter the desired value.",
                          NameOf(LandPUI)) With {.Description = "Ladder and Platform Shape Factor", .SetEnable = Function(x As ClsShapeFactors) x.Override_LandP.Value}
        Override_Riser = New Units.Boolean(Me, Html.Subscript("O", "Ris"),
                                 "Manually Specify Riser Shape Factors",
                                 "If this is checked then the user will manually specify the shape factor to be used over the height of the stack.  If unchecked, then the riser shape factor is taken into account automatically using the wind code that is specified by the user.  When manually specified, the entire range of the stack must be considered, which means the shape factor must be specified from the top of the stack down to grade.", NameOf(Override_Riser)) With {.BaseOverrideSet = Sub(x As ClsShapeFactors, Value As Boolean)
                                                                                                                                                                                                                                                                                                                                                                                                                                          x.ShapeFactorCol.ShowUC = Value
                                                                                                                                                                                                                                                                                                                                                                                                                                          x.ShapeFactorCol.RaiseVisibilityChanged()
                                                                                                                                                                                                                                                                                                                                                                                                                                      End Sub}

        ' The manual table's Parent is set before it is stored.
        Dim NewCol = New ClsShapeFactorManual_Collection
        NewCol.Parent = Me
        ShapeFactorCol = NewCol
    End Sub
    Function IsEntered() As Boolean
        ' True when either override is checked.
        Return Override_Riser Or Override_LandP
    End Function

    Public Overrides Sub FileIO(prefix As String)
        ' Keys for the flags and LandP use prefix + "_ShapeFactor_0_", e.g.
        ' "S_ShapeFactor_0_Override_LandP". The manual table receives the bare prefix.
        Dim PrefixMain As String = prefix & "_ShapeFactor_0_"
        Override_LandP.All.LineIO(PrefixMain & NameOf(Override_LandP))
        ' Each flag is handled before its value, so on a read the flag is known before deciding
        ' whether a value follows. When the override is off, LandP is not stored and reads as 2.
        If Override_LandP Then ValretroFileIO.LineIO(PrefixMain & NameOf(LandP), LandP)
        Override_Riser.All.LineIO(PrefixMain & NameOf(Override_Riser))
        ' The manual table is read or written only while the riser override is set.
        If Override_Riser Then ShapeFactorCol.FileIO(prefix)
    End Sub
    Function Find_Riser_Shape_Fac(Elev As Double) As Double
        ' Passes the manual table's elevation and shape-factor lists to List_Lookup together with
        ' the requested elevation.
        Find_Riser_Shape_Fac = List_Lookup(ShapeFactorCol.List_Elev, ShapeFactorCol.List_ShapeFac, Elev, False)
    End Function
End Class
