' Holds the general wind-analysis inputs that the user edits in a WPF input grid. Each input is a
' descriptor object (button, drop-down, entry or unit-typed value) that names a property of this
' class by string and carries lambdas for visibility, enablement and tooltip, which are evaluated
' against this instance. Many properties store nothing themselves but read and write through the
' global ASCE object's current standard, structure, elevations and topography. Click handlers open
' a selection or edit window, copy the choice back into the standard only when the window reports
' confirmation, then call Validate and often MainWindowUpdate so dependent inputs refresh.
' UserInput fixes the display order, FileIO persists each value under a "Setting" key prefix, and
' Help and InputEcho build output collections from the same descriptors.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex

''' <summary>
''' Marked Serializable; the IUserInput contract is met by the UserInput property, whose array sets
''' which descriptors appear and in what order.
''' </summary>
<Serializable> Public Class ClsSettings
    Inherits WPFNotificationsBase
    Implements IUserInput
    ''' <summary>
    ''' The getter has a side effect: before returning the text it re-selects, in the Standards
    ''' collection, the item matching the active standard's short code name, so the button always
    ''' shows the standard actually in use.
    ''' </summary>
    Public ReadOnly Property StandardButton As String
        Get
            ASCE.Standards.UpdateSelectedItem(ASCE.Standard.CodeNameShort)
            Return ASCE.Standards.GetButtonText
        End Get
    End Property

    ''' <summary>
    ''' The second argument is the name of the property the button displays, so it must match
    ''' StandardButton exactly; the last argument repeats this descriptor's own property name.
    ''' </summary>
    Public Property StandardUI As UIButton = New UIButton(Me, "StandardButton", "Standard", "Select the design standard to be used for the analysis.  Some of the other inputs (Roof type, building type, etc...) are only available in certain standards, and so it is possible that changing the standard selected could affect the validity of other inputs.", "StandardUI") With {
        .Description = "Wind Load Standard",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf StandardClick}

    ''' <summary>
    ''' Changing the standard can swap the analysis objects, so the C&amp;C type and basis, MWFRS
    ''' type and basis, and the selected structure are snapshotted first and compared afterwards.
    ''' </summary>
    Sub StandardClick()
        ' These get assigned so as to see if something has changed as a result of
        ' the StandardSelection
        Dim CCType As String = ASCE.Standard.CCAnalysis.CCType
        Dim CCBasis As CCBases = ASCE.Standard.CCSettings.CCBasis
        Dim MWFRS As String = ASCE.Standard.MWFRSType
        Dim MWFRSBasis As MWFRSBases = ASCE.Standard.MWFRSBasis

        Dim SelectedStruct As IStructure = ASCE.Structure

        ' Edit returns True only when the user confirms a choice; on cancel nothing below runs and
        ' the snapshots are discarded.
        If SelectGridWindow.Edit(ASCE.Standards, "Standard") Then

            ' Global validation is switched off while values are copied into the newly selected
            ' standard, so half-updated states raise no errors; the saved flag is put back before
            ' the explicit validation at the end.
            Dim SaveGlobal As Boolean = ValidationClass.DisableGlobalValidation
            ValidationClass.DisableGlobalValidation = True

            ' Only need to set the values if they are not equal; otherwise they will be inadvertantly changed & the change tracking thinks item is changed.
            If ASCE.Standard.CCAnalysis.CCType <> CCType Then ASCE.Standards.CurrentItem.CCSettings.CCBasis = CCBasis
            ' Same rule for MWFRS: the earlier MWFRS basis is written only when the MWFRS type now
            ' differs from the snapshot.
            If ASCE.Standards.CurrentItem.MWFRSType <> MWFRS Then ASCE.Standards.CurrentItem.MWFRSBasis = MWFRSBasis
            ' A different structure object after the edit means the selection followed the
            ' standard; the earlier structure's name is re-selected, but only when the new
            ' standard's Structures collection contains it.
            If Not ReferenceEquals(ASCE.Structure, SelectedStruct) Then
                If SelectedStruct.In(ASCE.Standard.Structures) Then
                    ASCE.Standard.Structures.UpdateSelectedItem(SelectedStruct.Name)
                End If
            End If

            ' The main window is refreshed while validation is still off, then the flag is
            ' restored, so the Validate calls below run once against the final state.
            MainMenuGlobal.MainWindowUpdate()
            ValidationClass.DisableGlobalValidation = SaveGlobal
            ' This is neeed just in case the StructType or Risk are forced to different values
            ' due to the Standard change. Need to make sure this is applied.
            Validate()
            ASCE.Standard.CCSettings.Validate()
            RefreshCC()
        End If
    End Sub

    ''' <summary>
    ''' Holder that carries the basic wind speed while its edit dialog is open and produces the text
    ''' shown on the wind speed button.
    ''' </summary>
    Public Property WindSpeedHelp As ClsWindSpeedHelp = New ClsWindSpeedHelp

    Public ReadOnly Property WindSpeed As String
        Get
            ' The guard lets the grid read the button text before a standard exists; otherwise V
            ' is copied in on every read, so any value a cancelled edit left in the helper is
            ' overwritten here.
            If ASCE IsNot Nothing AndAlso ASCE.Standard IsNot Nothing Then WindSpeedHelp.WindSpeed = ASCE?.Standard.V
            Return WindSpeedHelp.WindSpeedButtonText
        End Get
    End Property

    ''' <summary>
    ''' Loads the current V into the helper, opens the dialog, and writes the helper's value back to
    ''' the standard only when the dialog is confirmed.
    ''' </summary>
    Private Sub WindSpeedClick()
        WindSpeedHelp.WindSpeed = ASCE.Standard.V
        If WPFUserInput.Edit(WindSpeedHelp, "Wind Speed") Then
            ASCE.Standard.V = WindSpeedHelp.WindSpeed
            Validate()
        End If
    End Sub

    Property WindSpeedUI As UIButton = New UIButton(Me, "WindSpeed", "V", "Basic Wind Speed which is defined As the 3 sec gust speed at 33 ft (10 m) above the ground In Exposure Category C.", "WindSpeedUI") With {
        .Description = "Basic Wind Speed",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf WindSpeedClick}
    ' -------------------- Location
    Public ReadOnly Property ExposureButton As String
        Get
            ' Shows the exposure name stored on the standard; ExposureClick is the only place in
            ' this class that sets it.
            Return ASCE.Standard.Exposure
        End Get
    End Property

    ''' <summary>
    ''' Always builds the help from an ExposureTypes created for "ASCE 7-05" at level 2, whichever
    ''' standard is selected; it is read once, when the ExposureUI initializer runs during
    ''' construction.
    ''' </summary>
    Public ReadOnly Property ExposureHelpSubItems As ClsOutput_Collection
        Get
            Dim eTypes As ExposureTypes = New ExposureTypes("ASCE 7-05")
            Return eTypes.Help(2)
        End Get
    End Property
    ''' <summary>
    ''' The tooltip lambda appends a note when LicenseLevel is "Demo", and SetEnable turns the
    ''' button off for that level, so the exposure cannot be changed there.
    ''' </summary>
    Public Property ExposureUI As UIButton = New UIButton(Me, "ExposureButton", "Exposure", "", "ExposureUI") With {
        .Description = "Exposure Classification",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf ExposureClick,
        .SetToolTip = Function(x As ClsSettings) String.Format("Select the exposure of the building which takes into account the upwind exposure based upon ground surface roughness that is determined from natural topography, vegetation, and constructed facilities. {0}", If(SecurityLibrary.LicenseLevel = "Demo", " The demo version is limited to Exposure B.", "")),
        .SetEnable = Function(x As ClsSettings) SecurityLibrary.LicenseLevel <> "Demo",
        .HelpSubItems = ExposureHelpSubItems}
    ''' <summary>
    ''' On confirmation only the Name of the chosen item is copied into the standard's Exposure
    ''' string, and then the inputs are validated again.
    ''' </summary>
    Private Sub ExposureClick()
        If SelectGridWindow.Edit(ASCE.Standard.Exposures, "Exposure") Then
            ASCE.Standard.Exposure = ASCE.Standard.Exposures.CurrentItem.Name
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Displays the risk category name stored on the standard; RiskClick sets it from the
    ''' Categories selection.
    ''' </summary>
    Public ReadOnly Property RiskButton As String
        Get
            Return ASCE.Standard.Category
        End Get
    End Property
    ''' <summary>
    ''' Same licence handling as ExposureUI: demo level gets the extra tooltip sentence and a
    ''' disabled button.
    ''' </summary>
    Public Property RiskUI As UIButton = New UIButton(Me, "RiskButton", "Risk", "", "RiskUI") With {
        .Description = "Risk Category",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf RiskClick,
        .SetToolTip = Function(x As ClsSettings) String.Format("Select the Risk Category for the Structure.  In ASCE 7-05 the risk category determined the importance factor, but in all other versions of ASCE 7 and FBC the wind speed is dependent upon the category; therefore, although the category is selected here it is only for reference and doesn't have any impact on the results, unless ASCE 7-05 is being utilized as the design standard. {0}", If(SecurityLibrary.LicenseLevel = "Demo", " The demo version is limited to Category IV.", "")),
        .SetEnable = Function(x As ClsSettings) SecurityLibrary.LicenseLevel <> "Demo"}
    ''' <summary>
    ''' On confirmation the chosen category's Name becomes the standard's Category, which
    ''' IsTornadoApplicable and EssentialFacilityVisibility test.
    ''' </summary>
    Private Sub RiskClick()
        If SelectGridWindow.Edit(ASCE.Standard.Categories, "Risk Category") Then
            ASCE.Standard.Category = ASCE.Standard.Categories.CurrentItem.Name
            Validate()
        End If
    End Sub


    ' -------------------- STRUCTURE TYPE
    Public Property StrucType As String
        Get
            ' Returns Nothing instead of throwing when ASCE, the standard, its Structures
            ' collection or the current item is missing, such as during construction or file
            ' loading.
            Return ASCE?.Standard?.Structures?.CurrentItem?.Name
        End Get
        Set
            ' Validate runs first, while the old structure is still selected; then the item is
            ' re-selected by name and the main window is redrawn.
            Validate()
            ASCE.Standard.Structures.UpdateSelectedItem(Value)
            MainWindowUpdate()
        End Set
    End Property

    ''' <summary>
    ''' Bound to StrucType by name; choosing a structure can change which other inputs are visible.
    ''' </summary>
    Public Property StructureTypeUI As UIButton = New UIButton(Me, "StrucType", "StrucType", "Select the type of structure that is being analyzed.  The selection of this field may affect which options are displayed in subsequent user entry fields.", "StructureTypeUI") With {
        .Description = "Structure Type",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf StrucTypeClick}
    ''' <summary>
    ''' After a new structure type is confirmed, the C&amp;C type is reset to "None" so a method
    ''' chosen for the previous structure is not carried over; the window, validation and C&amp;C
    ''' view are then refreshed in that order.
    ''' </summary>
    Private Sub StrucTypeClick()
        If SelectGridWindow.Edit(ASCE.Standard.Structures, "Structure Type") Then
            ASCE.Standard.CCAnalysis.CCType = "None"
            MainMenuGlobal.MainWindowUpdate()
            Validate()
            RefreshCC()
        End If
    End Sub

    ' -------------------- WIND BASIS (ASD/LRFD) (Only included in the Ultimate Version)*******************
    Private _WindBasis As String
    ''' <summary>
    ''' Backed by _WindBasis; the setter validates on every assignment, while the constructor and
    ''' FileIO write the field directly.
    ''' </summary>
    Public Property WindBasis As String
        Get
            Return _WindBasis
        End Get
        Set
            _WindBasis = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The two choices offered by WindBasisUI through BindItemSource; the constructor starts at
    ''' "ASD".
    ''' </summary>
    Public ReadOnly Property WindBasisList As IEnumerable(Of String) = New String() {"ASD", "LRFD"}
    ''' <summary>
    ''' MultiLine joins the description and the small load-factor table into one tooltip string.
    ''' </summary>
    Private ReadOnly WindBasisTT As Object =
       MultiLine("Select the basis for presenting wind pressures.  Select either Allowable Stress Design (ASD) or Load and Resistance Factor Design (LRFD).  When an ASCE 7 standard is selected, the appropriate load factor is included in the wind pressures presented in the output.  When Florida Building codes are selected, the wind velocity is converted to the basis selected", "",
        "Standard                     ASD                LRFD",
        "----------------         ---------------    ---------------",
        "ASCE 7-05                Load Factor 1.0    Load Factor 1.6",
        "ASCE 7-10/16/22          Load Factor 0.6    Load Factor 1.0",
        "FBC 17/20                Vult*(0.6^0.5)*    Vult* ", "",
        "* Florida Building Code (FBC) converts the wind speed from Vult to Vasd.")
    ''' <summary>
    ''' The drop-down binds its value to WindBasis and its items to WindBasisList, both by property
    ''' name.
    ''' </summary>
    Public Property WindBasisUI As UIDropDown = New UIDropDown(Me, "WindBasis", "Basis", CStr(WindBasisTT), "WindBasisUI") With {
        .Description = "Basis for Wind Pressures",
        .BindItemSource = "WindBasisList",
        .Col0Color = Brushes.LightSeaGreen}
    ' -------------------- TORNADO CHECK (Only included in the Ultimate Version)*******************
    Public ReadOnly Property TornadoCheckToolTip As String
        Get
            Dim Str As String
            ' When the tornado feature flag is off, the upgrade message is returned at once, so
            ' applicability is never consulted; otherwise the text depends on IsTornadoApplicable.
            If Flags.Wind.Tornado = False Then Return "Tornado loads are required to be evaluated for this structure, but this version of ZalsaFen must be upgrade to ZalsaFen Ultimate in order to analyze Tornado loads. Tornado loads were introduced in ASCE 7-22 and only applies to Category III and IV structures. "
            If IsTornadoApplicable = True Then
                Str = "Check this box to check the structure for Tornado loads. "
            Else
                Str = "Tornado loads are not required to be evaluated for this structure. "
            End If
            Return Str
        End Get
    End Property
    ''' <summary>
    ''' BaseOverrideGet returns the stored checkbox value only while the tornado flag is on; with
    ''' the flag off the check reads False even if a loaded file stored True. Visibility follows
    ''' IsTornadoApplicable and enablement follows the flag.
    ''' </summary>
    Public Property TornadoCheck As Units.Boolean = New Units.Boolean(Me, "Tornado", "Calculate Tornado Loads on Structure", "The option to calculate Tornado loads is only available in the Ultimate version of the software.", "TornadoCheck") With {
        .SetEnable = Function(x As ClsSettings) Flags.Wind.Tornado,
        .SetToolTip = Function(x As ClsSettings) x.TornadoCheckToolTip,
        .SetVisibility = Function(x As ClsSettings) x.IsTornadoApplicable,
        .Col0Color = Brushes.LightPink,
        .BaseOverrideGet = Function(x As ClsSettings) Flags.Wind.Tornado AndAlso x.TornadoCheck.NativeValue}

    ' -------------------- VT Tornado Wind Speed
    Public Property VtHelp As ClsWindSpeedHelp = New ClsWindSpeedHelp
    ''' <summary>
    ''' Like WindSpeed, copies the standard's VT into VtHelp on each read before formatting the
    ''' button text; it is skipped when no standard is loaded.
    ''' </summary>
    Public ReadOnly Property VtButton As String
        Get
            If ASCE?.Standard IsNot Nothing Then VtHelp.WindSpeed = ASCE.Standard.VT
            Return VtHelp.WindSpeedButtonText
        End Get
    End Property
    ''' <summary>
    ''' Visible only when TornadoVisibility holds, meaning tornado loads apply and the tornado check
    ''' is on.
    ''' </summary>
    Public Property VtUI As UIButton = New UIButton(Me, "VtButton", Html.Subscript("V", "T"), "Tornado Wind Speed determined from the ASCE 7 hazard tool which correspond to a 3 sec gust speed at 33 ft [10 m] above ground. Enter a wind speed of 0 mph if no Tornado is to be checked.", "VtUI") With {
        .Description = "Tornado Wind Speed",
        .Col0Color = Brushes.LightPink,
        .ClickMethod = AddressOf VtClick,
        .SetVisibility = Function(x As ClsSettings) x.TornadoVisibility}
    ''' <summary>
    ''' Loads VT into the helper, opens the dialog, and writes the helper's value back to VT only on
    ''' confirmation.
    ''' </summary>
    Private Sub VtClick()
        VtHelp.WindSpeed = ASCE.Standard.VT
        If WPFUserInput.Edit(VtHelp, "Tornado Wind Speed") Then
            ASCE.Standard.VT = VtHelp.WindSpeed
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' All three gates must pass: the standard must be ASCE 7-22 or FBC 2023, the category III or
    ''' IV, and the structure type one in the list. For example, ASCE 7-22 with Category II returns
    ''' False at the second test.
    ''' </summary>
    Public ReadOnly Property IsTornadoApplicable As Boolean
        Get
            If ASCE.StandardName.NotIn({"ASCE 7-22", "FBC 2023"}) Then Return False
            If ASCE.Standard.Category.NotIn({"III", "IV"}) Then Return False
            If ASCE.Settings.StrucType.NotIn({"Building", "Canopy", "Bin", "Tank", "Silo",
                 "Open Sign", "Freestanding Wall", "Solid Sign",
                 "Freestanding Wall", "Rooftop Equipment", "Solar Panels on Roof", "Trussed Tower", "Chimney", "Rigid Tile"}) Then Return False
            Return True
        End Get
    End Property
    Public ReadOnly Property TornadoVisibility As Boolean
        Get
            ' Requires both applicability and the tornado check; the check goes through
            ' BaseOverrideGet, so it also needs the tornado feature flag.
            Return IsTornadoApplicable And TornadoCheck
        End Get
    End Property
    Public ReadOnly Property EssentialFacilityVisibility As Boolean
        Get
            ' The testing switch forces the field visible. Otherwise it needs the tornado flag,
            ' tornado applicability and Category IV alone, which is narrower than the III/IV test
            ' in IsTornadoApplicable.
            If Testing.DisableRunTimeMessagesForTesting Then Return True
            If Flags.Wind.Tornado = False Then Return False
            If IsTornadoApplicable = False Then Return False
            If ASCE.Standard.Category.NotIn({"IV"}) Then Return False
            Return True
        End Get
    End Property

    ' -------------------- ESSENTIAL FACILITY
    Public Property EssentialFacility As Units.Boolean = New Units.Boolean(Me, "Essential", "Structure is Essential", "Check if this is an Essential facility or a building or other structure that required to maintain the functionality of Essential Facilities. This field is only utilized when the Risk category is IV, because that risk category includes Essential facilities.", "EssentialFacility") With {
        .SetVisibility = Function(x As ClsSettings) x.EssentialFacilityVisibility,
        .Col0Color = Brushes.LightPink,
        .BaseOverrideGet = Function(x As ClsSettings) x.EssentialFacilityVisibility AndAlso x.EssentialFacility.NativeValue}

    '-------------------- Enclosure Classification
    Private _EnclosureClassification As String

    ''' <summary>
    ''' For a Building the value comes from the building's BuildingType and the stored field is
    ''' ignored. The setter always writes the field, so setting "Open" on a Building still reads
    ''' back the BuildingType.
    ''' </summary>
    Public Property EnclosureClassification As String
        Get
            Select Case StrucType
                Case "Building"
                    Return ASCE.Building.BuildingType
                Case Else
                    Return _EnclosureClassification
            End Select
        End Get
        Set
            _EnclosureClassification = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' The choices offered by EnclosureClassificationUI; FileIO uses "Enclosed" as the default of
    ''' the stored field.
    ''' </summary>
    Public ReadOnly Property EnclosureClassificationList As IEnumerable(Of String) = New String() {"Enclosed", "Partially Enclosed",
                                                                                                   "Partially Open", "Open", "Sealed"}
    ''' <summary>
    ''' Shown only for non-building structures, and only when tornado inputs are visible, because a
    ''' Building takes its classification from BuildingType.
    ''' </summary>
    Public Property EnclosureClassificationUI As UIDropDown = New UIDropDown(Me, "EnclosureClassification", "EC", "Enclosure Classification for Other Structure", "EnclosureClassificationUI") With {
        .SetToolTip = Function(x As ClsSettings) Ref.Ch26.GCpiToolTip,
        .Description = "Enclosure Classification",
        .Col0Color = Brushes.LightPink,
        .BindItemSource = "EnclosureClassificationList",
        .SetVisibility = Function(x As ClsSettings) x.StrucType.NotIn({"Building"}) AndAlso TornadoVisibility}

    ' -------------------- DYNAMIC TYPE
    Private _DynType As String
    ''' <summary>
    ''' Setting the type revalidates; NF, NFUI and DampStruc all switch on whether this equals
    ''' "Flexible".
    ''' </summary>
    Public Property DynType As String
        Get
            Return _DynType
        End Get
        Set
            _DynType = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Indices {0} and {1} each insert a line break before the numbered conditions.
    ''' </summary>
    Public ReadOnly Property TT_Dyn As Object = String.Format("The dynamic type Of the building Is used To calculate the gust factor.  Most buildings are considered Rigid, unless are very tall And slender.  A general rule Of thumb Is that a building Is rigid When the ratio Of it's height to least horizontal dimension is 4 or greater.  Any structure with the natural frequency < 1 Hz is considered to be flexible. Tall structures such as stacks, chimneys, poles, or tall slender buildings are considered to be flexible.  Clicking the NatFreq Calculator button below allows the user to use some standard formulas to determine natural frequency, when the following conditions are met: {0}  1.  The building height <= 300 ft (91 m){1}  2.  The building height Is less than 4 times it's effective Length", Environment.NewLine, Environment.NewLine)
    ''' <summary>
    ''' Choices for DynTypeUI; DynType starts as "Rigid" in the constructor and in the FileIO
    ''' default.
    ''' </summary>
    Public ReadOnly Property DynTypeList As IEnumerable(Of String) = {"Rigid", "Flexible"}


    ''' <summary>
    ''' True only when the current structure is a Chimney and the standard's first chimney
    ''' collection reports IsAlwaysFlexGust.
    ''' </summary>
    Public ReadOnly Property AlwaysFlexible As Boolean
        Get
            Dim IsChimney As Boolean = ASCE?.Structure.Name = "Chimney"
            Return IsChimney And ASCE?.Standard.Structures.First(Of ClsChimney_Collection)().IsAlwaysFlexGust
        End Get
    End Property
    Public Property DynTypeUI As UIDropDown = New UIDropDown(Me, "DynType", "DynType", CStr(TT_Dyn), "DynTypeUI") With {
        .Description = "Dynamic Type of Structure",
        .BindItemSource = "DynTypeList",
        .Col0Color = Brushes.LightSkyBlue}


    ''' <summary>
    ''' A Rigid structure always reports 5 whatever is stored; a Flexible one reports the
    ''' estimator's frequency, and a stored zero is replaced by 1 and written back, so reading NF
    ''' can change NFEstimation. For example, Flexible with 0 stored returns 1 and leaves 1 stored.
    ''' </summary>
    Public Property NF As Double
        Get
            If DynType = "Flexible" Then
                If NFEstimation.NaturalFrequency.IsZero Then NFEstimation.NaturalFrequency = 1      ' (Added 3/27/17) Setting > So that results won't change which could be confusing

                Return NFEstimation.NaturalFrequency
            Else
                Return 5
            End If
        End Get
        Set
            ' The setter writes straight into the estimator whether or not the type is Flexible.
            NFEstimation.NaturalFrequency = Value
        End Set
    End Property
    Public ReadOnly Property NFText As String
        Get
            ' Formats NF through the Hz unit to give the text shown on NFUI.
            Return Unit.Dynamic.Hz.SendStrToForm(NF)
        End Get
    End Property
    ''' <summary>
    ''' Visible only for Flexible structures, the only case where NF is taken from the estimator.
    ''' </summary>
    Public Property NFUI As UIButton = New UIButton(Me, "NFText", "NF", "The natural frequency of the structure. This can be determined in an approximate way using one of the simplistic rules provided by clicking this button.  A more accurate natural frequency could be obtained by creating a computer model of the structure representing the mass and stiffness of the structure (i.e. StaadPro, Risa3D, Finite Element Analysis, etc...).  The natural frequency is used to determine the flexible gust factor, but is only used when the frequency is less than 1 Hz (ASCE 7 defines a flexible structure as one with Natural Frequency < 1 Hz).", "NFUI") With {
        .Description = "Natural Frequency of Structure,",
        .ClickMethod = AddressOf NFClick,
        .SetVisibility = Function(x As ClsSettings) x.DynType.InAny({"Flexible"}),
        .Col0Color = Brushes.LightSkyBlue}
    ''' <summary>
    ''' Owns the natural frequency value; NF reads and writes it, and FileIO persists it under the
    ''' Setting prefix.
    ''' </summary>
    Public Property NFEstimation As ClsNaturalFrequencyEstimation = New ClsNaturalFrequencyEstimation
    ''' <summary>
    ''' The dialog edits NFEstimation in place, so nothing is copied back; only validation depends
    ''' on confirmation.
    ''' </summary>
    Sub NFClick()
        If WPFUserInput.Edit(NFEstimation, "Natural Frequency Estimation") Then
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Format slots {0} to {5} each take a line break from the array, and the Building row is added
    ''' after the formatted text.
    ''' </summary>
    Private ReadOnly TT_StrucDamp As Object = String.Format("This field is only utilized if the building/structure is classified as 'Flexible'. The structural damping is the percent critical damping for a structure.  The lower the value used, the more conservative the results will be when calculating the gust factor. The actual value of damping is difficult to determine, because it is depending upon the structure, soil and foundation system.  Here are some conservative values that are common in practice:{0}{1}   Stack/Chimney Unlined And Uninsulated         0.002{2}   Stack/Chimney Externally Insulated            0.003{3}   Stack/Chimney Lined With Refractory           0.005{4}   Stack/Chimney Guy Wire Supported              0.006{5}   Trussed Tower (Bolted)                        0.010", {Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine}) & Environment.NewLine & "   Building                                      0.020"
    ''' <summary>
    ''' Positive-only dimensionless input shown only for Flexible structures; the constructor gives
    ''' its Places4 value 0.01.
    ''' </summary>
    Public Property DampStruc As Units.Dimensionless = New Units.Dimensionless(Me, Html.Subscript("β", "s"), "Structural Damping", CStr(TT_StrucDamp), PublicConst.Sign.Positive, "DampStruc") With {
        .SetVisibility = Function(x As ClsSettings) x.DynType.InAny({"Flexible"}),
        .Col0Color = Brushes.LightSkyBlue}

    ' -------------------- MWFRS TYPE
    Public ReadOnly Property MWFRSType As String
        Get
            ' Read from the standard's MWFRS methods collection, so the value follows whatever
            ' method the methods editor last selected.
            Return ASCE.Standard.MethodsMWFRS.GetMethodSelectedName
        End Get
    End Property
    Public Property MWFRSTypeUI As UIButton = New UIButton(Me, "MWFRSType", "MWFRS", "Select the method (if any) that is being followed for the MWFRS calculations. if No MWFRS analysis is being performed then select none.", "MWFRSTypeUI") With {
        .Description = "MWFRS Analysis Method",
        .ClickMethod = AddressOf MWFRSTypeClick,
        .Col0Color = Brushes.Bisque}
    ''' <summary>
    ''' The editor's result is not tested, so the window refresh and validation run whether or not
    ''' the user changed anything.
    ''' </summary>
    Sub MWFRSTypeClick()
        WPFMethods.Edit(ASCE.Standard.MethodsMWFRS)
        MainMenuGlobal.MainWindowUpdate()
        Validate()
    End Sub
    ' -------------------- C&C TYPE
    Public ReadOnly Property CCType As String
        Get
            ' An empty C&C type is turned into "None" and stored back, so ValidateCriteria's
            ' "None" comparison and the method lookup by name never see an empty string.
            If ASCE.Standard.CCAnalysis.CCType = "" Then ASCE.Standard.CCAnalysis.CCType = "None"
            Return ASCE.Standard.CCAnalysis.CCType
        End Get
    End Property
    Public Property CCTypeUI As UIButton = New UIButton(Me, "CCType", "C&C", "Select the method (if any) that is being followed for an Analysis Procedure being used for Components and Cladding calculations.", "CCTypeUI") With {
        .Description = "C&C Analysis Method",
        .ClickMethod = AddressOf CCTypeClick,
        .Col0Color = Brushes.Bisque}
    ''' <summary>
    ''' Like MWFRSTypeClick, refreshes and validates after the methods editor closes whatever its
    ''' outcome.
    ''' </summary>
    Sub CCTypeClick()
        WPFMethods.Edit(ASCE.Standard.CCAnalysis.MethodsCC)
        MainMenuGlobal.MainWindowUpdate()
        Validate()
    End Sub

    ''' <summary>
    ''' True only while every advanced option is at its default; any changed value returns False,
    ''' which disables the Options checkbox so a changed value cannot be hidden. Altitude and base
    ''' distance are compared within 0.01, so an altitude of 500 returns False at the second test.
    ''' </summary>
    Public ReadOnly Property ShowOptionsEnable As Boolean
        Get
            If SimpleDiaphragm = True Then Return False
            If AltAboveSea.IsEqual(0, 0.01) = False Then Return False
            If Base_Dist.Feet.IsZero(0.01) = False Then Return False
            If ElevType <> ElevTypeDefault Then Return False

            If ShowReacs <> "None" Then Return False
            If SelectedTopography <> "None" Then Return False


            If Kdover = True Then Return False
            If Gover = True Then Return False
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Enablement comes from ShowOptionsEnable; the constructor starts it unchecked.
    ''' </summary>
    Public Property ShowOptions As Units.Boolean = New Units.Boolean(Me, "Options", "Advanced Options", "Check to show the advanced options. The advanced options are those that are not as commonly used, but may be required when wanting more control over the calculations. If this option is disabled to where it can not be unchecked, it is because one or more parameters have been changed and are no longer the default value.", "ShowOptions") With {
        .SetEnable = Function(x As ClsSettings) x.ShowOptionsEnable}

    ''' <summary>
    ''' Constant caption for the reset button; the descriptor binds to this property by name.
    ''' </summary>
    Public ReadOnly Property DefaultOptions As String
        Get
            Return "Defaults"
        End Get
    End Property
    ''' <summary>
    ''' Visible only while options are shown and enabled only while some option differs from its
    ''' default, the inverse of ShowOptionsEnable; ExcludedInputEcho leaves it out of the input
    ''' echo.
    ''' </summary>
    Public Property DefaultOptionsUI As UIButton = New UIButton(Me, "DefaultOptions", "Defaults", "Click to set all Advanced Options to the default value, which will allow the Options to be hidden if desired. If button is disabled it's because all values are already set to the defaults.", "DefaultOptionsUI") With {
        .Description = "Reset to Default",
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions),
        .ClickMethod = AddressOf DefaultOptionsClick,
        .SetEnable = Function(x As ClsSettings) Not x.ShowOptionsEnable,
        .ExcludedInputEcho = True}
    ''' <summary>
    ''' Resets exactly the values ShowOptionsEnable tests, so after this runs the Options checkbox
    ''' can be cleared again; a new advanced option needs a check there and a reset here.
    ''' </summary>
    Private Sub DefaultOptionsClick()
        SimpleDiaphragm.Value = False
        AltAboveSea = AltAboveSeaDefault
        Base_Dist.Feet.Value = Base_DistDefault
        ElevType = ElevTypeDefault
        ShowReacs = "None"
        SelectedTopography = "None"
        Kdover.Value = False
        Gover.Value = False
        Validate()
    End Sub
    ''' <summary>
    ''' Integer constant used both for the reset and as the FileIO default of the Double altitude.
    ''' </summary>
    Const AltAboveSeaDefault As Integer = 0
    ' -------------------- ALTITUDE ABOVE SEA LEVEL
    Private _AltAboveSea As Double = 0
    ''' <summary>
    ''' Ground elevation used by AirDens and the altitude entries; each assignment revalidates.
    ''' </summary>
    Public Property AltAboveSea As Double
        Get
            Return _AltAboveSea
        End Get
        Set
            _AltAboveSea = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Multi-line tooltip used by the older-standard altitude entry.
    ''' </summary>
    Private ReadOnly AltTT05 As Object = MultiLine("ASCE 7-05/10 Para C6.5.10 provides a means by which to take the Altitude (Ground Elevation) above Sea Level ", "into account when calculation of the wind pressures.  Since air is thinner at higher altitudes, the pressure", "due to wind can be reduced when a structure is located at higher altitudes.  The altitude entered here will", "be used in Table C6-13 to take the Average Ambient Air Density, and then that value will be used in the wind", "pressure calculation as follows.", "", "       Constant = 1/2 [(Air Density lbm/ft^3) / (32.2 ft/s^2)] x [(mi/h)(5280 ft/mi)x(1 hr/3600 s)]^2 = 0.00256 (Std Value)", "       Constant = 1/2 [(Air Density Kg/m^3)   / (1.225 kg/m^3)/(9.81 m/s^2)]x[(m/s)]^2 [9.81 N/kg] = 0.613 (Std Value)", "", "If the Altitude is unknown, then a value of 0 should be entered to be conservative.")
    Private ReadOnly AltTT16 As Object = "ASCE 7-16 Para 26.9 has a Ground Elevation Factor 'Ke' that takes into account the Altitude (Ground Elevation) above Sea Level.  Since the air is thinner at higher altitudes, the Ke factor allows the designer to reduce the wind pressures when the Altitude is known.  The Altitudes entered is used in Table 26.91- in order to determine the appropriate Ke factor."
    Private ReadOnly AltDesc As Object = "Altitude above Sea Level"
    ''' <summary>
    ''' Two entries bind the same AltAboveSea property: this one for ASCE 7-05, ASCE 7-10 and FBC
    ''' 2017, shown even when options are hidden; other standard names outside both lists show
    ''' neither entry.
    ''' </summary>
    Public Property AltAboveSea10UI As UIEntry = New UIEntry(Me, "AltAboveSea", PublicConst.UITypes.Number, Unit.Length.Ft_m_3places, "Alt", CStr(AltTT05), "AltAboveSea10UI") With {
        .Description = CStr(AltDesc),
        .Col0Color = Brushes.LightGoldenrodYellow,
        .SetVisibility = Function(x As ClsSettings) ASCE.StandardName.In({"ASCE 7-05", "ASCE 7-10", "FBC 2017"})}
    ''' <summary>
    ''' The entry for ASCE 7-16 and FBC 2020, shown only when advanced options are on.
    ''' </summary>
    Public Property AltAboveSeaUI As UIEntry = New UIEntry(Me, "AltAboveSea", PublicConst.UITypes.Number, Unit.Length.Ft_m_3places, Html.Subscript("Z", "g"), CStr(AltTT16), "AltAboveSeaUI") With {
        .Description = CStr(AltDesc),
        .Col0Color = Brushes.LightGoldenrodYellow,
        .SetVisibility = Function(x As ClsSettings) ASCE.StandardName.In({"ASCE 7-16", "FBC 2020"}) And x.ShowOptions}

    ' -------------------- BASE  DISTANCE
    Const Base_DistDefault As Integer = 0
    Private ReadOnly TT_Bdist As Object = "Enter the elevation of the Base of the structure relative to grade.  The purpose of this input is to analyze a structure that is mounted on top of another structure.  Entering a value greater than zero will cause the Kz exposure factor to be increased based upon the higher elevation.  An example of where this might be used is if you have a 10 ft tall tank sitting on a the roof of a 40 ft tall building, then you would enter the value of 40 ft in this field to get the higher Kz factor that would be expected due to the elevation of the tank being higher than grade. Enter a value of zero if the structure is supported at or near grade. This option is not visible when a building is selected, because the building has the option of being elevated in ASCE 7-22 and later."
    ''' <summary>
    ''' The value lives in RefElevs.Base_Dist with a factor of 12 between the stored and unit
    ''' values: a stored 40 reads as 480, and setting 480 stores 40. When ShowBaseDist is False it
    ''' reads 0 whatever is stored.
    ''' </summary>
    Public Property Base_Dist As Units.Length = New Units.Length(Me, Html.Subscript("B", "dist"), "Base Elevation Of Structure", CStr(TT_Bdist), PublicConst.Sign.Positive, "Base_Dist") With {
        .Col0Color = Brushes.LightGoldenrodYellow,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions) AndAlso x.ShowBaseDist(),
        .SetDefaultFeetMeters = True,
        .BaseOverrideGet = Function(x As ClsSettings) If(Not x.ShowBaseDist(), 0.0, RefElevs.Base_Dist * 12),
        .BaseOverrideSet = Sub(x As ClsSettings, Value As Double) RefElevs.Base_Dist = Value / 12}
    ''' <summary>
    ''' Any non-building structure may have a base elevation; a Building hides it for ASCE 7-22 and
    ''' FBC 2023.
    ''' </summary>
    Private Function ShowBaseDist() As Boolean
        If ASCE?.Standard.Structure.Name <> "Building" Then Return True
        Return ASCE.StandardName.NotIn({"ASCE 7-22", "FBC 2023"})
    End Function


    ''' <summary>
    ''' Value the reset restores and ShowOptionsEnable compares against.
    ''' </summary>
    Const ElevTypeDefault As String = "Mean Ht"
    ''' <summary>
    ''' Forwards to Elevs.ElevType, and the setter revalidates.
    ''' </summary>
    Public Property ElevType As String
        Get
            Return Elevs.ElevType
        End Get
        Set(ByVal Value As String)
            Elevs.ElevType = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Shown only with advanced options, since ElevType takes part in the default check.
    ''' </summary>
    Public Property ElevTypeUI As UIButton = New UIButton(Me, "ElevType", "GenElev", "Specify the Elevations where you wish To obtain wind pressure values.", "ElevTypeUI") With {
        .Description = "MWFRS Pressure Elevations",
        .ClickMethod = AddressOf ElevTypeClick,
        .Col0Color = Brushes.LightGoldenrodYellow,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions)}
    ''' <summary>
    ''' This field instance is the one Help queries for the elevation help section.
    ''' </summary>
    Private ReadOnly GenElevs As WPFGenerateElevs = New WPFGenerateElevs
    ''' <summary>
    ''' Opens a new generator form that edits Elevs directly, then validates after it closes.
    ''' </summary>
    Sub ElevTypeClick()
        Dim GenElevs As New WPFGenerateElevs
        GenElevs.LaunchForm(Elevs, "Enter Elevations for MWFRS Windward Wall", False)
        Validate()
    End Sub
    Const SelectedTopographyDefault As String = "None"
    ''' <summary>
    ''' Format slots {0} to {5} each take a line break, and condition 5 is added after the formatted
    ''' text.
    ''' </summary>
    Private ReadOnly TT_Topo As String = String.Format("Wind speed-up effects at isolated hills, ridges And escarpments constituting abrupt changes in the general topography, located In any exposure category, shall be included In the design When buildings And other site conditions And locations Of structures meet all Of the following Conditions:{0}{1}  1.  The hill ridge Or escarpment Is isolated And unobstructed upwind by other similar topographic features of comparable height for 100 times the height of the topographic feature Or 2 miles (3.22 km), whichever Is less.  This distance shall be measured horizontally from the point at which the height H of the hill, ridge, Or escarpment Is determined.{2}{3}2.  The hill, ridge, Or escarpment protrudes above the height of upwind terrain features within a 2 mil (3.22 km) radius in any quadrant by a factor of 2 Or more.{4}3.  The structure Is located as shown in Fig 26.8-1 in the upper 1/2 of a hill Or ridge Or near the crest of an escarpment.{5}4.  H/Lh ≥ 0.2", {Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine, Environment.NewLine}) & Environment.NewLine & "5.  H ≥ 15 ft (4.5 m) for Exposure C And D And 60 ft (18 m ) for Exposure B."
    ''' <summary>
    ''' Forwards to Topographic.SelectedTopography; "None" is the default the reset and InputEcho
    ''' compare against.
    ''' </summary>
    Public Property SelectedTopography As String
        Get
            Return Topographic.SelectedTopography
        End Get
        Set(ByVal Value As String)
            Topographic.SelectedTopography = Value
            Validate()
        End Set
    End Property
    Public Property SelectedTopographyUI As UIButton = New UIButton(Me, "SelectedTopography", "Topo", TT_Topo, "SelectedTopographyUI") With {
        .Description = "Topographic Effects",
        .ClickMethod = AddressOf SelectedTopographyClick,
        .Col0Color = Brushes.LightGoldenrodYellow,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions)}
    ''' <summary>
    ''' The topographic form edits Topographic in place and is given the help section built from
    ''' SelectedTopographyUI at level 0; validation runs when it closes.
    ''' </summary>
    Public Sub SelectedTopographyClick()
        Dim Topo1 As WPFTopoMenu = New WPFTopoMenu
        Topo1.LaunchForm(Topographic, HelpStd(0, SelectedTopographyUI))
        Validate()
    End Sub
    ''' <summary>
    ''' Slot {0} inserts a line break between the question and the definition.
    ''' </summary>
    Private ReadOnly TT_SD As Object = String.Format("Is this a Simple Diaphragm Building?  By checking this box you are indicating that the building is a simple diaphragm building, which is one of the conditions required to use the Envelope procedure and other simplified methods.{0}Simple Diaphragm Building - A building in which both windward and leeward wind loads are transmitted by roof and vertically spanning wall assemblies, through continuous floor and roof diaphragms, to the Main Wind-Force Resisting (MWFRS) system.", Environment.NewLine)
    ''' <summary>
    ''' The value is stored on ASCE.Standard.SimpleDiaphragm, not in this class, and the box is
    ''' shown only for a Building with options on.
    ''' </summary>
    Public Property SimpleDiaphragm As Units.Boolean = New Units.Boolean(Me, "SDB", "Simple Diaphragm Building", CStr(TT_SD), "SimpleDiaphragm") With {
        .SetVisibility = Function(x As ClsSettings) x.StrucType.In({"Building"}) And x.ShowOptions,
        .BaseOverrideGet = Function(x As ClsSettings) ASCE?.Standard.SimpleDiaphragm,
        .BaseOverrideSet = Sub(x As ClsSettings, Value As Boolean) ASCE.Standard.SimpleDiaphragm = Value}

    ' -------------------- HEIGHT
    Public Property Z_internal As Double

    Const ShowReacsDefault As String = "None"
    ''' <summary>
    ''' Starts at "None" so the getter never returns Nothing before a value is set.
    ''' </summary>
    Private _ShowReacs As String = "None"
    Public Property ShowReacs As String
        ' Stop null values being assigned
        Get
            Return _ShowReacs
        End Get
        Set
            ' This is needed in case they change the Input file in odd ways
            ' Return to the default value which is None
            If Flags.Wind.BaseReactions = False Then Value = "None"
            ' An unknown value such as "Full" becomes "None", and when the base reactions feature
            ' flag is off every value becomes "None", even "Detailed".
            If Value.NotIn(ShowReacsList) Then Value = "None"
            _ShowReacs = Value
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' The only accepted values; the setter checks membership in this list.
    ''' </summary>
    Public ReadOnly Property ShowReacsList As IEnumerable(Of String) = New String() {"None", "Summary", "Detailed"}
    ''' <summary>
    ''' Visible only when the base reactions flag is on and options are shown.
    ''' </summary>
    Public Property ShowReacsUI As UIDropDown = New UIDropDown(Me, "ShowReacs", "ShowReacs", String.Format("Show the reactions at the base of the building.  '{0}' means that no reactions will be shown in output, '{1}' provides a brief summary of overall reactions and '{2}' shows the detailed basis for the reactions as well as the summary.  ", "None", "Summary", "Detailed"), "ShowReacsUI") With {
        .Description = "Base Reactions Output Type",
        .SetVisibility = Function(x As ClsSettings) Flags.Wind.BaseReactions And x.ShowOptions,
        .BindItemSource = "ShowReacsList"}
    ''' <summary>
    ''' Visible only for FBC 2017 and FBC 2020 with options on.
    ''' </summary>
    Public Property IsChanneling As Units.Boolean = New Units.Boolean(Me, "Chan", "Site subject to channeling Or buffeting", "Is located on a site for which channeling effects or buffeting in the wake of upwind obstructions warrant special consideration.", "IsChanneling") With {
        .SetVisibility = Function(x As ClsSettings) ASCE.StandardName.In({"FBC 2017", "FBC 2020"}) And x.ShowOptions}

    Private _kdman As Double
    Private ReadOnly kdparam As Object = Html.Subscript("K", "d")
    ''' <summary>
    ''' While the override is off, every read copies the standard's Kd into _kdman, so turning the
    ''' override on starts from the standard value; while it is on, the last entered value is kept.
    ''' </summary>
    Public Property Kdman As Double
        Get
            If Kdover = False Then _kdman = MainMenuGlobal.ASCE.Standard.Kd
            Return _kdman
        End Get
        Set(ByVal Value As Double)
            _kdman = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Shown only when options are visible and Kdover is checked.
    ''' </summary>
    Public Property KdmanUI As UIEntry = New UIEntry(Me, "Kdman", PublicConst.UITypes.Number, Unit.None.Places4, Html.Subscript("K", "d_man"), String.Format("The directionality factor {0} taken from {1}. If you enter a value here, Then that value will override the standard value from {2}", kdparam, Ref.Ch26.Kd, Ref.Ch26.Kd), "KdmanUI") With {
        .Description = "Manual - Directionality Factor",
        .Col0Color = Brushes.LightPink,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions) AndAlso CBool(x.Kdover)}
    Const KdoverDefault As Boolean = False
    ''' <summary>
    ''' Part of the default check: a checked override disables the Options checkbox until reset.
    ''' </summary>
    Public Property Kdover As Units.Boolean = New Units.Boolean(Me, Html.Subscript("K", "d_over"), "Override Directionality Factor", String.Format("Manually override the Wind Directionality factor {0} with a specified value.", kdparam), "Kdover") With {
        .Col0Color = Brushes.LightPink,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions)}

    ''' <summary>
    ''' Shown only while Gover is checked and options are visible; FileIO uses 0.85 as its default.
    ''' </summary>
    Public Property Gman As Units.Dimensionless = New Units.Dimensionless(Me, Html.Subscript("G", "man"), "Manual - Gust Factor", "The gust factor 'G' that is calculated per ASCE 7, unless it has been manually overriden to use a specified value.", PublicConst.Sign.Positive, "Gman") With {
        .Col0Color = Brushes.LightGray,
        .SetVisibility = Function(x As ClsSettings) x.Gover And x.ShowOptions}

    Const GoverDefault As Boolean = False
    ''' <summary>
    ''' Checking it makes ShowOptionsEnable False, which keeps the advanced options shown.
    ''' </summary>
    Public Property Gover As Units.Boolean = New Units.Boolean(Me, Html.Subscript("G", "over"), "Override Gust Factor", "Manually override the calculated gust factor with a specified value.", "Gover") With {
        .Col0Color = Brushes.LightGray,
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions)}

    ' ------------------------------ NUMBER OF STORIES
    Private _Num_Stories As Integer
    ''' <summary>
    ''' The setter caps values at 3, so 5 is stored as 3; values below 3 are stored unchanged.
    ''' </summary>
    Public Property Num_Stories As Integer
        '  The NumStoriesList is limited between 0-3
        '  0 is Shed Building
        '  1 is 1 story building
        '  2 is 2 story building
        '  3 is 3+ story building  (this is limited in ASCE to max of 3)
        Get
            Return _Num_Stories
        End Get
        Set(value As Integer)
            If value >= 3 Then value = 3
            _Num_Stories = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the stored count to the drop-down text: 0 shows as "1", 1 and 2 as digits, 3 as "3 or
    ''' More". The setter turns "3 or More" into 3 and parses any other text with CInt, which throws
    ''' on non-numeric text.
    ''' </summary>
    Public Property NumStoriesStr As String
        Get
            If Num_Stories = 0 Then
                Return "1"
            ElseIf Num_Stories <= 2 Then
                Return Num_Stories.ToString
            Else
                Return "3 or More"
            End If
        End Get
        Set(value As String)
            Num_Stories = If(value = "3 or More", 3, CInt(value))
        End Set
    End Property
    ''' <summary>
    ''' With options shown it requires a standard other than ASCE 7-05, MWFRS type "Ch 28" or "Ch 28
    ''' Pt 1", and a Building; with options hidden it returns ShowOptions itself, which is False.
    ''' </summary>
    Public ReadOnly Property SpecialCh28Pt1Criteria As Boolean
        Get
            If ShowOptions = True Then Return Not ASCE.StandardName.In({"ASCE 7-05"}) AndAlso ASCE.Standard.MWFRSType.In({"Ch 28", "Ch 28 Pt 1"}) AndAlso ASCE.Standard.Structure.Name.In({"Building"})
            Return ShowOptions
        End Get
    End Property


    ''' <summary>
    ''' The drop-down choices, which match the strings NumStoriesStr produces and parses.
    ''' </summary>
    Public ReadOnly Property NumStoriesList As IEnumerable(Of String) = New String() {"1", "2", "3 or More"}
    ''' <summary>
    ''' Bound to NumStoriesStr rather than Num_Stories so the stored count is shown and parsed as
    ''' text.
    ''' </summary>
    Public Property Num_StoriesUI As UIDropDown = New UIDropDown(Me, "NumStoriesStr", "Num", "This method requires the number of stories for the building.  Anything 3+ stories is treated the same.    This is used to determine if torsional cases are needed for the C&C method selected.", "Num_StoriesUI") With {
        .Description = "Number of Stories for Building",
        .BindItemSource = "NumStoriesList",
        .SetVisibility = Function(x As ClsSettings) x.SpecialCh28Pt1Criteria,
        .Col0Color = Brushes.LightGreen}
    ''' <summary>
    ''' Shares SpecialCh28Pt1Criteria visibility with the stories and light-frame inputs.
    ''' </summary>
    Public Property Flexible_Diaphragm As Units.Boolean = New Units.Boolean(Me, "FD", "Does Building have a flexible diaphragm", "This method requires that the user indicate if the diaphragm is considered flexible.  This is used to determine if torsional cases are needed for the C&C method selected.", "Flexible_Diaphragm") With {
        .SetVisibility = Function(x As ClsSettings) x.SpecialCh28Pt1Criteria,
        .Col0Color = Brushes.LightGreen}
    ''' <summary>
    ''' Shown under the same criteria as the other two Chapter 28 questions.
    ''' </summary>
    Public Property Light_Frame As Units.Boolean = New Units.Boolean(Me, "Light", "Building is Light Frame Construction", "This method requires that the user indicate if this is light frame construction.    This is used to determine if torsional cases are needed for the C&C method selected.", "Light_Frame") With {
        .SetVisibility = Function(x As ClsSettings) x.SpecialCh28Pt1Criteria,
        .Col0Color = Brushes.LightGreen}

    ' Theoretically the UI Input should be Psf (for display)
    Public Property Pmin As Units.WindPress = New Units.WindPress(Me, Html.Subscript("P", "min_man"), "Manual - Minimum Pressure", "Manually Entered Minimum Pressure. The value entered should be consistent with the 'Basis' selected by the user. For example, a typical value for ASD would be 9.6 psf [0.46 kPa] and LRFD would be 16 psf [0.77 kPa].", PublicConst.Sign.Positive, "Pmin") With {
        .SetVisibility = Function(x As ClsSettings) x.ShowOptions And x.OverridePmin,
        .Col0Color = Brushes.LightGreen}
    ''' <summary>
    ''' Only shown with advanced options; Pmin is visible only while this is checked.
    ''' </summary>
    Public Property OverridePmin As Units.Boolean = New Units.Boolean(Me, Html.Subscript("P", "min_over"), "Override Minimum Pressure", "Manually override the automatically calculated minimum pressure. The wind standards dictate a minimum pressure that should be applied to the structure and this is automatically calculated based upon the standard selected. There might be instances where you would want to override this and use your own minimum pressure. One example would be if you were following the Florida Residential code, which is not a standard followed by ZalsaFen. That standard specified 10 psf as an Allowable Stress Design (ASD) minimum pressure, whereas if you used ASCE 7 it would typically use 16 psf * 0.6 = 9.6 psf [0.46 kPa].  In that situation you would check this box and then manually enter 10 psf [0.48 kPa] as the minimum pressure.", "OverridePmin") With {
        .SetVisibility = Function(x As ClsSettings) CBool(x.ShowOptions),
        .Col0Color = Brushes.LightGreen}

    ''' <summary>
    ''' Array order is the display order; AltAboveSea appears through two entries whose visibility
    ''' depends on the standard, so at most one is shown.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return New IEntry() {HelpButtonUI, StandardUI, WindSpeedUI, ExposureUI, RiskUI, StructureTypeUI, WindBasisUI, TornadoCheck, VtUI, EssentialFacility, EnclosureClassificationUI, MWFRSTypeUI, CCTypeUI, DynTypeUI, NFUI, DampStruc, ShowOptions, DefaultOptionsUI, SimpleDiaphragm, ShowReacsUI, AltAboveSea10UI, AltAboveSeaUI, Base_Dist, ElevTypeUI, SelectedTopographyUI, Kdover, KdmanUI, Gover, Gman, OverridePmin, Pmin, IsChanneling, Num_StoriesUI, Flexible_Diaphragm, Light_Frame}
        End Get
    End Property


    ''' <summary>
    ''' The descriptor initializers that pass Me have already run when this body starts. WindBasis
    ''' is set on its field, so no validation runs, while DynType goes through its setter and
    ''' validates.
    ''' </summary>
    Public Sub New()
        DisableValidation = False
        _WindBasis = "ASD"
        DynType = "Rigid"
        ShowOptions.Value = False
        DampStruc.Places4.Value = 0.01        ' used in the natural frequency calculations
    End Sub

    ''' <summary>
    ''' For Building or Roof Pavers the current structure is cast to ClsBuilding, and CType throws
    ''' if it is another type; every other structure gets an empty string.
    ''' </summary>
    Public Function StrucSubType() As String    '             ' If the structure is a building or roof mounted equipment, then find out what the selection was
        Select Case StrucType
            Case "Building", "Roof Pavers"
                Return CType(MainMenuGlobal.ASCE.Structure, ClsBuilding).BuildingType
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Returns the label "Building Type" for the building-related structure types, including Solar
    ''' Panels on Roof, and an empty string for the rest.
    ''' </summary>
    Public Function StrucSubDesc() As String
        Select Case StrucType
            Case "Building", "Roof Pavers", "Solar Panels on Roof"
                Return "Building Type"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Linearly interpolates air density from the altitude table; for example 1500 lies halfway
    ''' between 1000 and 2000 and gives 0.0742 + 0.5 × (0.0720 − 0.0742) = 0.0731.
    ''' </summary>
    Public Function AirDens() As Double                      ' Computes the Density of Air
        ' Interpolation between points
        ' *** BEWARE ***  ALT. BELOW IS GROUND ELEVATION ABOVE SEA LEVEL, NOT SEA LEVEL ELVATION ABOVE GROUND
        Return InterpolateLinLin(AltAboveSea, {(0, 0.0765), (1000, 0.0742), (2000, 0.072),
                                     (3000, 0.0699), (3281, 0.0693), (4000, 0.0678), (5000, 0.0659),
                                     (6000, 0.0639), (6562, 0.0629), (7000, 0.0620), (8000, 0.0602),
                                     (9000, 0.0584), (9843, 0.0569), (10000, 0.0567)})
    End Function

    ''' <summary>
    ''' Writes the general header, the abbreviations line and two-column description/value rows for
    ''' this object; the topographic calculations are added only when a topography is selected.
    ''' </summary>
    Public Function InputEcho() As ClsOutput_Collection
        ' Used to output data to the input echo file
        Dim Out As New ClsOutput_Collection
        Out.AddHdr(0, "General", "General:", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        Out.AddLine(Ref.Abbreviations, Colors.DarkGreen)
        Out.AddDescVal2Col(Me)
        Out.AddBlank
        If SelectedTopography <> "None" Then
            Out.Add(ASCE.Standard.TopographicCalculations)

        End If
        Return Out.With
    End Function
    ''' <summary>
    ''' Each LineIO pairs a key under the prefix plus "Setting" with a value and, in most calls, a
    ''' default; the key strings identify values in saved input files, so renaming one detaches
    ''' existing data.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        prefix += "Setting"
        LineIO(prefix & ".WindBasis", _WindBasis, "ASD")

        ' RefElevs gets an empty prefix, unlike Elevs, Topographic and NFEstimation, which are
        ' keyed under the Setting prefix.
        RefElevs.FileIO("")
        Elevs.FileIO(prefix)
        LineIO(prefix & ".AltAboveSea", _AltAboveSea, AltAboveSeaDefault)
        ' StrucType is a property whose getter reads the standard's current structure; "Building"
        ' is its default.
        LineIO(prefix & ".StrucType", StrucType, "Building")
        LineIO(prefix & ".DynType", _DynType, "Rigid")
        DampStruc.Places4.LineIO(prefix & ".DampStruc", 0.002)
        ShowOptions.All.LineIO(prefix & ".ShowOptions")
        SimpleDiaphragm.All.LineIO(prefix & ".Simple_Diaphragm_Bldg")
        Kdover.All.LineIO(prefix & ".OverrideKd")
        LineIO(prefix & ".Kd", Kdman)
        Gover.All.LineIO(prefix & ".OverrideG")
        Gman.Places4.LineIO(prefix & ".G", 0.85)
        OverridePmin.All.LineIO(prefix & ".OverridePmin")
        Pmin.Psf.LineIO(prefix & ".Pmin", 0)

        ' _Z_internal is the implicit backing field of the auto-implemented Z_internal property.
        LineIO(prefix & ".Z_internal", _Z_internal, 0)
        LineIO(prefix & ".ShowReacs", _ShowReacs, "None")
        IsChanneling.All.LineIO(prefix & ".IsChanneling")
        LineIO(prefix & ".NUM_STORIES", _Num_Stories, 1)
        Flexible_Diaphragm.All.LineIO(prefix & ".FLEXIBLE_DIAPHRAGM", False)
        Light_Frame.All.LineIO(prefix & ".LIGHT_FRAME", False)
        TornadoCheck.All.LineIO(prefix & ".TornadoCheck")
        EssentialFacility.All.LineIO(prefix & ".EssentialFacility")
        LineIO(prefix & ".EnclosureClassification", _EnclosureClassification, "Enclosed")

        Topographic.FileIO(prefix)
        NFEstimation.FileIO(prefix)

    End Sub
    ' *********************************** HELP INFORMATION FOR THESE INPUTS *******************************************
    Protected Property HelpText As String = "Settings"
    Public ReadOnly Property HelpButton As String
        Get
            Return "Help"
        End Get
    End Property
    ''' <summary>
    ''' Excluded from the input echo; the click opens the help built by the Help property.
    ''' </summary>
    Public Property HelpButtonUI As UIButton = New UIButton(Me, "HelpButton", "Help", String.Format("Click to obtain help on how to modify {0}.", HelpText), "HelpButtonUI") With {
        .Description = String.Format("Help on modifying {0}", HelpText),
        .ClickMethod = AddressOf HelpButtonClick,
        .ExcludedInputEcho = True}
    ''' <summary>
    ''' Shows the full Help collection in a viewer titled from HelpText.
    ''' </summary>
    Private Sub HelpButtonClick()
        WPFOutput.ViewHelp($"{HelpText} Help", Help)
    End Sub
    ''' <summary>
    ''' Strips sub tags from the header to form the table-of-contents name while the shown header
    ''' keeps the markup, so "V&lt;sub&gt;T&lt;/sub&gt;" is listed as "VT"; the descriptor's tooltip
    ''' becomes the body text.
    ''' </summary>
    Private Function HelpStd(TOCLevel As Integer, UI As IEntry) As ClsOutput_Collection
        Dim ItemName As String = UI.Header.Replace("<sub>", "")
        ItemName = ItemName.Replace("</sub>", "")
        Dim Out As New ClsOutput_Collection
        Out.AddHdr(TOCLevel, ItemName, UI.Header & ": " & UI.Description, "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, General.HTMLFontStyle.Bold)
        Out.AddLineMulti(UI.ToolTip, Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
        Out.AddBlank
        Return Out.With
    End Function

    ''' <summary>
    ''' Builds the General tab help in roughly display order, with each input at TOCLevel + 1 and
    ''' its details at TOCLevel + 2, so the caller's level shifts the whole tree.
    ''' </summary>
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IHelp.Help
        Get
            Dim Out As New ClsOutput_Collection
            Dim ItemName As String ' This is needed due to the subscripts
            Out.AddHdr(TOCLevel, "General Tab", "General Tab", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            Out.AddLineMulti("The General tab is the window where the designer specifies all of the general wind parameters that will be used to perform the analysis. The design wind parameters for the job site are specified as well as overall general parameters that are used to define the characteristics of the structure.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()

            Out.AddVideo("ffX_NGr49IQ")


            Out.AddBlank()
            ' **************************************  WIND STANDARD
            Out.Add(HelpStd(TOCLevel + 1, StandardUI))
            ' One subsection per supported standard, each at the level below the standard input.
            Out.AddHdr(TOCLevel + 2, "ASCE 7-05", "ASCE 7-05", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti("The ASCE 7 standard published in 2005. It is important to note that this standard used wind speeds that were based upon Service loads, which means the wind speeds were lower and consistent with an Allowable Stress Design (ASD). This version of the standard also used importance factor 'I' to account for the risk category of the structure.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()
            Out.AddHdr(TOCLevel + 2, "ASCE 7-10", "ASCE 7-10", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti("The ASCE 7 standard published in 2010. This is the first ASCE 7 standard that utilized Ultimate wind speeds rather than service wind speeds. Also, it removed the use of Importance Factor 'I' and defined a different wind speed map for each risk category.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddHdr(TOCLevel + 2, "ASCE 7-16", "ASCE 7-16", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti("The ASCE 7 standard published in 2016. This is the first standard that introduced the Ground Elevation factor 'Ke' to account for reduced wind pressures at higher altitudes.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)

            Out.AddBlank()
            ' Subscripted symbols are built first so they can be embedded in the ASCE 7-22
            ' description.
            ItemName = Html.Subscript("K", "d")
            Dim ItemName2 As String = Html.Subscript("q", "z")

            Out.AddHdr(TOCLevel + 2, "ASCE 7-22", "ASCE 7-22", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti($"The ASCE 7 standard published in 2022. The version moved the Directionalty Factor {ItemName} from the {ItemName2} equation to each pressure and force equation.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()
            Out.AddHdr(TOCLevel + 2, "FBC 17", "Florida Building Code (FBC) 6th Edition 2017", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti("The Florida Building Code (FBC) published in 2017. This standard is largely based upon ASCE 7-10, with some special provisions provided in a couple of areas. ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()
            Out.AddHdr(TOCLevel + 2, "FBC 20", "Florida Building Code (FBC) 7th Edition 2020", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Normal)
            Out.AddLineMulti("The Florida Building Code (FBC) published in 2020. This standard is largely based upon ASCE 7-16, with some special provisions provided in a couple of areas. ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()

            ' **************************************  WIND SPEED
            Out.Add(HelpStd(TOCLevel + 1, WindSpeedUI))
            ' The wind speed helper supplies its own help block after the standard input text.
            Out.Add(WindSpeedHelp.HelpVConsistent)
            Out.AddBlank()
            Out.AddLine("ASCE 7-10 and Later Risk Category Wind Speed basis:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            Out.AddBlank()
            Out.AddLineMulti("Category I - Wind Speeds correspond to approximately a 15% probability of exceedance in 50 years (Annual Exceedance Probability = 0.00333, MRI = 300 Years)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()
            Out.AddLineMulti("Category II - Wind Speeds correspond to approximately a 7% probability of exceedance in 50 years (Annual Exceedance Probability = 0.00143, MRI = 700 Years)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Out.AddBlank()
            Out.AddLineMulti("Category III & IV - Wind Speeds correspond to approximately a 3% probability of exceedance in 50 years (Annual Exceedance Probability = 0.00588, MRI = 1700 Years)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)


            ' **************************************  EXPOSURE
            Out.AddBlank()
            Out.Add(HelpStd(TOCLevel + 1, ExposureUI))
            ' The selected standard's exposure collection supplies the exposure details at the
            ' next level.
            Out.Add(ASCE.Standard.Exposures.Help(TOCLevel + 2))

            ' **************************************  RISK CATEGORY
            Out.AddBlank()
            Out.Add(HelpStd(TOCLevel + 1, RiskUI))
            ' The categories collection's default indexed member returns the risk-category help
            ' for the given level and alignment.
            Out.Add(ASCE.Standard.Categories(TOCLevel + 2, HorizontalAlignment.Center))
            Out.AddBlank()
            ' **************************************   STRUCTURE TYPE
            Out.Add(HelpStd(TOCLevel + 1, StructureTypeUI))
            Out.AddLineMulti("All structure types are not available in every year of the standard published, but below is a comprehensive list of ALL of the structure types available in at least one of the standards:")
            Out.AddBlank()
            ' Lists every name from a new ClsStructureTypesA722 instance, whatever standard is
            ' currently selected.
            For Each Entry In New ClsStructureTypesA722
                Out.AddLine($"• {Entry.Name}")
            Next
            Out.AddBlank()
            Out.Add(HelpStd(TOCLevel + 1, WindBasisUI))
            Out.Add(HelpStd(TOCLevel + 1, DynTypeUI))
            Out.AddBlank()

            ' **************************************  GUST FACTOR
            ' **************************************  FLEX GUST 
            Out.AddVideo("eCy2je_PhwU")
            Out.AddBlank()
            Out.Add(HelpStd(TOCLevel + 1, NFUI))
            Out.Add(HelpStd(TOCLevel + 1, DampStruc))

            ' **************************************   ADVANCED OPTIONS
            Out.Add(HelpStd(TOCLevel + 1, ShowOptions))
            Out.AddBlank()

            Out.AddVideo("632KoTKxxSM")
            Out.AddBlank()

            Out.Add(HelpStd(TOCLevel + 1, SimpleDiaphragm))

            ' **************************************   MWFRS METHOD
            Out.Add(HelpStd(TOCLevel + 1, MWFRSTypeUI))

            Out.AddLineMulti("There are several Methods to select from in each standard, and the user must meet all of the criteria in that section in order to use the method. ASCE 7 does change the method references from time to time, and so here is a cross reference for the MWFRS methods in each standard.")
            Out.AddBlank()
            Out.AddImage("MWFRSCrossRef", 500, HorizontalAlignment.Center)

            Out.AddBlank()

            Out.AddVideo("XBtqptZ8Cuk")

            Out.AddBlank()


            ' **************************************   C&C METHOD
            Out.Add(HelpStd(TOCLevel + 1, CCTypeUI))
            Out.AddLineMulti("There are several Methods to select from in each standard, and the user must meet all of the criteria in that section in order to use the method. ASCE 7 does change the method references from time to time, and so here is a cross reference for the C&C methods in each standard.")
            Out.AddBlank()
            Out.AddImage("CCCrossRef", 550, HorizontalAlignment.Center)

            Out.AddBlank()

            Out.AddVideo("vPo1DnWu2Ig")

            Out.AddBlank()

            ' **************************************  GROUND ELEV
            Out.Add(HelpStd(TOCLevel + 1, AltAboveSeaUI))
            ' **************************************   BASE DISTANCE               
            Out.Add(HelpStd(TOCLevel + 1, Base_Dist))
            ' **************************************  GENERATE ELEVATIONS       
            Out.Add(HelpStd(TOCLevel + 1, ElevTypeUI))
            ' Uses the GenElevs field at fixed level 1, not a level relative to TOCLevel.
            Out.Add(GenElevs(1, True))
            ' **************************************  TOPOGRAPHIC EFFECTS
            Out.Add(HelpStd(TOCLevel + 1, SelectedTopographyUI))
            ' **************************************  SHOW REACTIONS
            Out.Add(HelpStd(TOCLevel + 1, ShowReacsUI))
            ' **************************************  DIRECTIONAL FACTOR OVERRIDE
            Out.Add(HelpStd(TOCLevel + 1, Kdover))
            Out.Add(HelpStd(TOCLevel + 1, KdmanUI))

            ' **************************************  GUST FACTOR OVERRIDE         
            Out.Add(HelpStd(TOCLevel + 1, Gover))
            Return Out.With
        End Get

    End Property


    ''' <summary>
    ''' Errors on both method keys are cleared first so stale messages do not remain. A failing
    ''' method adds an error to its own key, and when both types are "None" each key gets the same
    ''' error. With ASCE missing, the null-conditional chains produce Nothing, so the first two
    ''' tests add nothing.
    ''' </summary>
    Public Sub ValidateCriteria()
        ClearErrors(NameOf(MWFRSType))
        ClearErrors(NameOf(CCType))
        If MainMenuGlobal.ASCE?.Standard.MethodsMWFRS(MWFRSType).IsFailing = True Then AddError(NameOf(MWFRSType), "The criteria for the selected method is not being met.", Header)
        If MainMenuGlobal.ASCE?.Standard.CCAnalysis.MethodsCC(CCType).IsFailing = True Then AddError(NameOf(CCType), "The criteria for the selected method is not being met.", Header)
        If MainMenuGlobal.ASCE IsNot Nothing Then
            If MWFRSType = "None" AndAlso CCType = "None" Then
                AddError(NameOf(MWFRSType), "Must specify either a MWFRS Method or C&C Method, but can not leave both set to 'None'.", Header)
                AddError(NameOf(CCType), "Must specify either a MWFRS Method or C&C Method, but can not leave both set to 'None'.", Header)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Elevation settings owned here; ElevType forwards to it and FileIO saves it.
    ''' </summary>
    Public Property Elevs As ClsGenerate_Elevs = New ClsGenerate_Elevs
    ''' <summary>
    ''' Topographic settings owned here; SelectedTopography forwards to it, the topography form
    ''' edits it, and FileIO saves it.
    ''' </summary>
    Public Property Topographic As ClsTopographic = New ClsTopographic

End Class
