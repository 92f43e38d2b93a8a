' Models a building for wind-load input by holding one instance of every roof-type object and
' passing most geometry queries to whichever one is current. BuildingType picks the allowed roof
' list (CurrentRoofTypes), and RoofType and CurrentRoofType choose within that list. Both getters
' fall back to the first allowed entry when the stored choice is no longer in it. Changes raise
' property notifications and call Validate, which checks the current roof and can copy its heights
' and plan sizes into the global floor object. For partially enclosed buildings, Vi and Aog feed
' the reduction factor Ri, and FileIO, Help and the ratio and elevation helpers build on the same
' delegated values.
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports ZalsaDex
Imports ZalsaFen.MainMenuGlobal
<Serializable>
Public Class ClsBuilding
    Inherits ClsStructureBase
    Implements IUserInput, IStructure

    ''' <summary>
    ''' The key diagram comes from the current roof type, so it changes whenever BuildingType or
    ''' RoofType changes.
    ''' </summary>
    Overrides ReadOnly Property KeyDiagram As ImageSource
        Get
            Return CurrentRoofType.KeyDiagram
        End Get
    End Property
    ''' <summary>
    ''' The UI controls are excluded from serialization, so after deserialization both caches are
    ''' Nothing and get rebuilt on first access.
    ''' </summary>
    <NonSerialized>
    Private _UserControlEnglish As Controls.UserControl
    <NonSerialized>
    Private _UserControlMetric As Controls.UserControl
    ''' <summary>
    ''' One control is cached per unit system, and each is created lazily on first request.
    ''' Switching GlobalVars.UnitsGlobal between "ENGLISH" and anything else returns a separate
    ''' UCBuildings instance rather than reusing one.
    ''' </summary>
    Public Overrides ReadOnly Property UserControl As Controls.UserControl


        Get

            If GlobalVars.UnitsGlobal = "ENGLISH" Then
                If _UserControlEnglish Is Nothing Then _UserControlEnglish = New UCBuildings
                Return _UserControlEnglish
            Else
                If _UserControlMetric Is Nothing Then _UserControlMetric = New UCBuildings
                Return _UserControlMetric

            End If

        End Get

    End Property

#Region "Properties Variables"

    ''' <summary>
    ''' The backing field starts as "Enclosed". CurrentRoofTypes reads this field directly, so it
    ''' sees the raw stored value without the correction done in the BuildingType getter.
    ''' </summary>
    Private _buildingType As String = "Enclosed"

    Public Property BuildingType As String
        Get
            ' This self-corrects when the allowed list has changed underneath the stored value.
            ' For example, if "Open" was stored and the structure becomes "Solar Panels on Roof",
            ' the list is {"Enclosed", "Partially Enclosed"}, so the value silently becomes
            ' "Enclosed".
            If _buildingType.NotIn(AllBuildingTypes) Then _buildingType = AllBuildingTypes.First
            Return _buildingType
        End Get
        Set(value As String)
            ' When "L Shaped" is chosen and the L-shape wind flag is off, a message box is shown
            ' unless tests suppress run-time messages. Whether the assignment below happens still
            ' depends only on membership in AllBuildingTypes.
            If value = "L Shaped" AndAlso Not Flags.Wind.LShape AndAlso Not Testing.DisableRunTimeMessagesForTesting Then ValretroBox.Show($"L-Shaped buildings are only supported in the Pro or Ultimate versions of ZalsaFen.  The building type has been changed to {_buildingType}.", "Pro/Ult Only Feature")

            ' An accepted value notifies every property whose result depends on the building type
            ' (the roof choice, the roof list and the roof-type visibility), then revalidates.
            If value.In(AllBuildingTypes) Then
                _buildingType = value
                RaisePropertyChanged(NameOf(BuildingType))
                RaisePropertyChanged(NameOf(CurrentRoofType))
                RaisePropertyChanged(NameOf(CurrentRoofTypes))
                RaisePropertyChanged(NameOf(CurrentRoofType))
                RaisePropertyChanged(NameOf(RoofTypeVisibility))
                Validate()
            Else
                ' A value outside the allowed list is ignored and the previous type is kept. Stop
                ' breaks into the debugger only for master users.
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
            End If
        End Set
    End Property

    Public ReadOnly Property AllBuildingTypes As IEnumerable(Of String)
        Get
            ' The "Solar Panels on Roof" structure limits the choice to the two enclosed
            ' classifications; every other structure uses the building types listed by the active
            ' standard.
            Return If(MainMenuGlobal.ASCE.Structure.Name.In("Solar Panels on Roof"),
                New String() {"Enclosed", "Partially Enclosed"},
                MainMenuGlobal.ASCE.Standard.AllBuildingTypes)
        End Get
    End Property


    ''' <summary>
    ''' Each roof-type object is created once and kept for the life of the building, so switching
    ''' roof types keeps the inputs entered for the others. FileIO writes each of these objects
    ''' except Floor.
    ''' </summary>
    <Validation.NoGlobalValidate>
    Public Property Arched As New ClsArched

    <Validation.NoGlobalValidate>
    Public Property Domed As New ClsDomed

    <Validation.NoGlobalValidate>
    Public Property Hipped As New ClsHipped

    <Validation.NoGlobalValidate>
    Public Property Mansard As New ClsMansard

    <Validation.NoGlobalValidate>
    Public Property LShaped As New ClsLShaped

    <Validation.NoGlobalValidate>
    Public Property Flat As New ClsFlat

    <Validation.NoGlobalValidate>
    Public Property Stepped As New ClsStepped

    <Validation.NoGlobalValidate>
    Public Property Gabled As New ClsGabled

    <Validation.NoGlobalValidate>
    Public Property GabledMultiSpan As New ClsMultiGabled

    <Validation.NoGlobalValidate>
    Public Property MonoSlope As New ClsMonoslope

    <Validation.NoGlobalValidate>
    Public Property Sawtooth As New ClsSawTooth

    <Validation.NoGlobalValidate>
    Public Property Floor As New ClsFloor

    <Validation.NoGlobalValidate>
    Public Property OpenMonoSlope As New ClsOpenMonoslope

    <Validation.NoGlobalValidate>
    Public Property OpenPitched As New ClsOpenPitched

    <Validation.NoGlobalValidate>
    Public Property OpenTroughed As New ClsOpenTroughed
    ''' <summary>
    ''' This maps the current roof-type name to the matching open-building object. It is Nothing for
    ''' any roof type not named "Pitched", "Troughed" or "Open Monoslope", so callers must check for
    ''' Nothing on enclosed buildings.
    ''' </summary>
    Public ReadOnly Property OpenBuilding As IRoofTypeOpen
        Get
            Select Case RoofType
                Case "Pitched"
                    Return OpenPitched
                Case "Troughed"
                    Return OpenTroughed
                Case "Open Monoslope"
                    Return OpenMonoSlope
                Case Else
                    Return Nothing
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Contains all roof types;  for passing the input to the Eyeshot edit.
    ''' </summary>
    Public Property AllRoofs As List(Of IRoofTypeBase) = New List(Of IRoofTypeBase) From
        {Arched, Domed, Hipped, Mansard, LShaped, Flat, Stepped, Gabled, GabledMultiSpan, MonoSlope, Sawtooth, Floor, OpenMonoSlope, OpenPitched, OpenTroughed}

    ''' <summary>
    ''' Returns the visibility depending on whether the building is L shaped.
    ''' </summary>
    Public ReadOnly Property RoofTypeVisibility As Visibility
        Get
            ' The roof-type selector is shown only when the building is not L shaped, because the
            ' L-shaped building offers a single roof entry.
            Return (Not BuildingType.In("L Shaped")).ToVisibility
        End Get
    End Property

    ''' <summary>
    ''' Roof type in the table; this is updated from the visual display.
    ''' The box form Is updated from the table data.  This Is confusing but it's a visual interaction.
    ''' </summary>
    Public Property RoofType As String
        Get
            ' The name is read back from the resolved CurrentRoofType, so it can differ from the
            ' last name set if that name was not allowed.
            Return CurrentRoofType.RoofTypeName

        End Get
        Set(RoofTypeName As String)

            If Valretro_ApplicationInfo.IsValretroMasterUser AndAlso RoofTypeName Is Nothing Then Stop
            ' A name that does not match any allowed roof falls back to the first allowed roof. If
            ' CurrentRoofTypes is empty (an unknown building type), First throws
            ' InvalidOperationException.
            CurrentRoofType = CurrentRoofTypes.FirstOrDefault(Function(x) x.RoofTypeName = RoofTypeName, CurrentRoofTypes.First)
            RaisePropertyChanged(NameOf(RoofType))
        End Set
    End Property
    ''' <summary>
    ''' The default is the MonoSlope instance, which is already constructed because it is declared
    ''' earlier in the class.
    ''' </summary>
    Private _CurrentRoofType As IRoofTypeBase = MonoSlope
    Public Property CurrentRoofType As IRoofTypeBase
        Get
            ' Re-checking on every read keeps the current roof consistent after BuildingType
            ' changes. For example, switching to "Open" turns a stored Gabled into OpenMonoSlope,
            ' the first of the open roofs.
            If _CurrentRoofType.NotIn(CurrentRoofTypes) Then _CurrentRoofType = CurrentRoofTypes.First
            Return _CurrentRoofType
        End Get
        Set(value As IRoofTypeBase)
            ' Roofs outside the allowed list are replaced by the first allowed roof rather than
            ' rejected.
            If value.NotIn(CurrentRoofTypes) Then value = CurrentRoofTypes.First
            ' Returning early for the same instance avoids redundant change notifications and a
            ' repeat Validate.
            If value Is _CurrentRoofType Then Exit Property
            _CurrentRoofType = value
            RaisePropertyChanged(NameOf(CurrentRoofType))
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' The current roof types for the building based on the building type.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CurrentRoofTypes As IEnumerable(Of IRoofTypeBase)
        Get
            ' With null-propagation, a missing ASCE or Structure makes this condition Nothing,
            ' which If treats as false, so the code falls through to the building-type switch.
            If ASCE?.Structure?.Name.In("Solar Panels on Roof", "Roof Pavers") Then Return New IRoofTypeBase() {Flat, Gabled, Hipped, MonoSlope}
            Select Case _buildingType
                ' These three enclosure classes share the full set of closed roofs. Each call
                ' builds a new array, so callers should not rely on getting the same collection
                ' instance twice.
                Case "Enclosed", "Partially Enclosed", "Partially Open"
                    Return New IRoofTypeBase() {Arched, Domed, Flat, Gabled, Hipped, Mansard, MonoSlope, GabledMultiSpan, Sawtooth, Stepped, Floor}
                Case "Open"
                    Return New IRoofTypeBase() {OpenMonoSlope, OpenPitched, OpenTroughed}
                Case "L Shaped"
                    Return {LShaped}
                Case Else
                    ' Unknown building types return an empty list, which makes the First calls in
                    ' CurrentRoofType and RoofType throw.
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                    Return New List(Of IRoofTypeBase)
            End Select
        End Get
    End Property

#End Region

#Region "Methods"

#Region "Height of Parapet"

    ''' <summary>
    ''' Returns the height to the top of the parapet if it exists, else the roof eave height.
    ''' </summary>
    Function HtParapet() As Parameter
        ' With a parapet, the height is the eave height plus the parapet height. For example, EHt
        ' 20 ft and Parapet_Ht 3 ft give 23 ft. Without one, the plain EHt is returned under a
        ' mean-roof-height label.
        If Parapet.IsParapet Then
            Return New Parameter(Html.Subscript("h", "p"), "Height To the top Of the Parapet", EHt() + If(Parapet.IsParapet, Parapet.Parapet_Ht, 0), PublicUnits.Unit.Length.Ft_m_3places)
        Else
            Return New Parameter(Html.Subscript("E", "ht"), "Mean Roof Height", EHt(), PublicUnits.Unit.Length.Ft_m_3places)
        End If

    End Function

#Region "Roof Structual Information"
    ''' <summary>
    ''' These structural queries pass straight through to the current roof type, so their results
    ''' follow BuildingType and RoofType.
    ''' </summary>
    Function HtWall(WindDirection As String) As Double
        Return CurrentRoofType.HtWall(WindDirection)
    End Function
    Function Struc_Elev_List() As IEnumerable(Of Double) Implements IStructure.Struc_Elev_List
        Return CurrentRoofType.Struc_Elev_List
    End Function
    Function RHt() As Double
        Return CurrentRoofType.RHt
    End Function

#End Region
#End Region

#Region "Partially Open Volume Function"

    ''' <summary>
    ''' These are user inputs for the partially enclosed reduction factor. Vi has cubic-foot and
    ''' cubic-meter defaults, and Aog has feet/meters defaults.
    ''' </summary>
    Property Vi As New Units.Volume(Me, "Vi", "Unpartitioned Internal Volume", "The total unpartitioned volume of the building.") With {
            .SetDefaultImperial = "Cubic Feet", .SetDefaultMetric = "Cubic Meters"
            }
    Property Aog As New Units.Area(Me, "Aog", "Total Opening Area", "The total area of openings in the building envelope (Walls and Roof)") With {
            .SetDefaultFeetMeters = True
            }

    ''' <summary>
    ''' Ri = 0.5·(1 + 1/√(1 + Vi/(22800·Aog))), clamped to 1. It applies only to partially enclosed
    ''' buildings with positive Vi and Aog; otherwise Ri is 1. For example, Vi = 228000 ft³ and Aog
    ''' = 10 ft² give a ratio of 1, 1/√2 ≈ 0.707, and Ri ≈ 0.854. The setter stores nothing, so Ri
    ''' is always recomputed.
    ''' </summary>
    Property Ri As Double
        Get
            Dim RiTemp As Double = 1
            If BuildingType = "Partially Enclosed" AndAlso Vi.CubicFeet > 0 AndAlso Aog.SquareFeet > 0 Then
                Dim GammaI = 22800 * Aog.SquareFeet
                Dim Rvi = Vi.CubicFeet / GammaI
                Dim RviP1 = 1 + Rvi
                Dim Ri1 = 1 / RviP1 ^ 0.5
                RiTemp = 1 / 2 * (1 + 1 / (1 + Vi.CubicFeet / (22800 * Aog.SquareFeet)) ^ 0.5)
            End If
            If RiTemp > 1 Then RiTemp = 1
            Return RiTemp
        End Get
        Set(value As Double)

        End Set
    End Property
    ''' <summary>
    ''' This exposes Ri to the UI as a read-only output. SetEnable always returns False, so the
    ''' field cannot be edited.
    ''' </summary>
    Property RiUI As New UIEntry(Me, NameOf(Ri), PublicConst.UITypes.Output, PublicUnits.Unit.None.Places3, "Ri", "Reduction factor calculated from ASCE 7-16 Eqn 26.13-1") With {
        .Description = "Reduction Factor",
        .SetEnable = New Entry(Of String).DelegateFunctionBoolean(Function() False)}

    ''' <summary>
    ''' These are the entries shown for the building itself, in display order: help button, opening
    ''' area, volume, then the reduction factor.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {HelpButtonUI, Aog, Vi, RiUI}
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Builds the help text from enclosure definitions followed by the help of each roof type,
    ''' using the roof objects on the global standard rather than this instance.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddHdr(TOCLevel, $"Building", "Building")
            Output.AddBlank()
            Output.AddLineMulti("ASCE 7 has provisions for calculating wind load on a building structure with various Enclosure Classifications and roof types.")

            Output.AddBlank()
            ' The two AddVideo calls embed videos by the identifiers given.
            Output.AddVideo("AvvE92nItyo")
            Output.AddBlank()
            Output.AddVideo("qSi4zfKd0lU")

            Output.AddBlank()
            ' The HTML subscript and superscript fragments are built once and reused in the
            ' equations below. The local Aog here is display text that shadows the Aog area
            ' property inside this getter.
            Dim GCpi = Html.Subscript("GC", "pi")
            Dim Aog = Html.Subscript("A", "o")
            Dim Aoi = Html.Subscript("A", "oi")
            Dim Ag = Html.Subscript("A", "g")
            Dim Agi = Html.Subscript("A", "gi")
            Dim ft2 = Html.Superscript("ft", "2")
            Dim m2 = Html.Superscript("m", "2")

            Output.AddHdr(TOCLevel + 1, "Enclosure Classification", "Enclosure Classification:")
            Output.AddLineMulti($"For the purpose of determining internal pressure coefficients, buildings and other structures for which internal pressure coefficients ({GCpi}) apply shall be classified as 'enclosed', 'partially enclosed' or 'open'.  Starting with ASCE 7-16 a new enclosure type was added, 'partially open'. If a building or other structure satisfies both the 'open' and 'partially enclosed' enclosure classification definitions, it shall be classified as a 'partially open' building or other structure.")
            Output.AddBlank()
            Output.AddHdr(TOCLevel + 2, "Enclosed Building", "Enclosed Building")
            Output.AddLineMulti($"A building that has the total area of openings in each wall, that receives positive external pressure, less than or equal to 4 {ft2} or 1% of the area of that wall, whichever is smaller. This condition is expressed for each wall by the following equation:")
            Output.AddBlank()
            Output.AddLineMulti($"{Aog} < 0.01 • {Ag}, or 4 {ft2} (0.3 {m2}), whichever is smaller,")
            Output.AddLineMulti($"where {Aog} and {Ag} are as defined for Open buildings")
            Output.AddBlank()

            Output.AddHdr(TOCLevel + 2, "Open Building", "Open Building")
            Output.AddLineMulti($"A building that has each wall at least 80% open. This condition is expressed for each wall by the equation {Aog} ≥ 0.8 • {Ag}, where")
            Output.AddLineMulti($"{Aog}: Total area of openings in a wall that receives positive external pressure, in {ft2} ({m2})")
            Output.AddLineMulti($"{Ag}: the gross area of that wall in which {Aog} is identified, in {ft2} ({m2})")
            Output.AddBlank()
            Output.AddHdr(TOCLevel + 2, "Partially Enclosed Building", "Partially Enclosed Building")
            Output.AddLineMulti("A building that complies with both of the following conditions:")
            Output.AddBlank()
            Output.AddLineMulti("1.  The total area of openings in a wall that receives positive external pressure exceeds the sum of the areas of openings in the balance of the building envelope (walls and roof) by more than 10%.")
            Output.AddLineMulti($"{Aog} > 1.1 • {Aoi}")
            Output.AddBlank()
            Output.AddLineMulti($"2. The total area of openings in a wall that receives positive external pressure exceeds 4 {ft2} (0.37 {m2}) or 1% of the area of that wall, whichever is smaller, and the percentage of openings in the balance of the building envelope does not exceed 20%.")
            Output.AddBlank()
            Output.AddLineMulti($"{Aog} > 4 {ft2} (0.37 {m2}) or > 0.01 • {Ag}, whichever is smaller, and {Aoi}/{Agi} ≤ 0.2")
            Output.AddBlank()
            Output.AddLineMulti($"{Aoi} = sum of the areas of openings in the building envelope (walls and roof) not including {Aog}, in {ft2} ({m2})")
            Output.AddLineMulti($"{Agi} = sum of the gross surface areas of the building envelope (walls and roof) not including {Ag}, in {ft2} ({m2})")
            Output.AddBlank()
            Output.AddHdr(TOCLevel + 2, "Partially Open Building", "Partially Open Building")
            Output.AddLineMulti($"A building that does not comply with the requirements for open, partially enclosed or enclosed buildings. This classification was introduced in ASCE 7-16.")
            Output.AddBlank()

            ' Roof-type sections sit one TOC level below the enclosure section. Open and custom
            ' roof groups add a further level, which is why those calls pass TOCLevel + 3.
            Output.AddHdr(TOCLevel + 1, "Roof Types", "Building Roof Types", "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Arched.Help(TOCLevel + 2, HorizontalAlignment.Left))

            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Domed.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Flat.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Gabled.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Hipped.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Mansard.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.MonoSlope.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Stepped.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.GabledMultiSpan.Help(TOCLevel + 2, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.Sawtooth.Help(TOCLevel + 2, HorizontalAlignment.Left))

            Output.AddHdr(TOCLevel + 2, "Open Roof Types", "Open Building Roof Types", "", "NEUTRAL", HorizontalAlignment.Center)

            Output.AddBlank()
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.OpenMonoSlope.Help(TOCLevel + 3, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.OpenPitched.Help(TOCLevel + 3, HorizontalAlignment.Left))
            Output.Add(MainMenuGlobal.ASCE.Standard.Building.OpenTroughed.Help(TOCLevel + 3, HorizontalAlignment.Left))

            Output.AddHdr(TOCLevel + 2, "Custom Roof Types", "Custom Roof Types", "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()

            Output.Add(MainMenuGlobal.ASCE.Standard.Building.LShaped.Help(TOCLevel + 3, HorizontalAlignment.Left))

            Return Output.With()
        End Get
    End Property
#Region "Retrieve Roof Properties/Methods"

    ''' <summary>
    ''' Writes overhang information to the passed roof type.
    ''' </summary>
    ''' <returns></returns>
    Property Overhangs As ClsOverhang_Collection
        Get
            ' Reading or writing overhangs acts on whichever roof type is current at that moment,
            ' so setting them before changing RoofType leaves them on the old roof.
            Return CurrentRoofType.Overhangs
        End Get
        Set(value As ClsOverhang_Collection)
            CurrentRoofType.Overhangs = value
        End Set
    End Property


    ''' <summary>
    ''' The parapet belongs to the current roof type and is not shared, so each roof type keeps its
    ''' own parapet settings.
    ''' </summary>
    Property Parapet As ClsParapet
        Get
            Return CurrentRoofType.Parapet
        End Get
        Set(value As ClsParapet)
            CurrentRoofType.Parapet = value
        End Set
    End Property
    ReadOnly Property IsParapet As Boolean
        Get
            ' "Open".In(BuildingType) checks whether the building type is "Open", so an open
            ' building reports no parapet even if its roof has one configured.
            Return Not "Open".In(BuildingType) AndAlso Parapet.IsParapet
        End Get
    End Property
    ''' <summary>
    ''' Returns the solar panels that are on the roof.
    ''' </summary>
    ''' <returns></returns>
    Function Panels() As ClsPanel_Collection Implements IStructure.Panels
        Return CurrentRoofType.Panels
    End Function
#End Region

#Region "IStructure"

    ''' <summary>
    ''' The dimensions of the object to be drawn on the display
    ''' </summary>
    Overrides Function DimensionsEntities(TextSize As Double) As EntityList
        Return CurrentRoofType.DimensionsEntities(TextSize)
    End Function
#End Region

#End Region

#Region "Constructors"
    ''' <summary>
    ''' The constructor sets the grid entry's text, tooltip and icon from the name and tooltip.
    ''' Turning DisableValidation off last lets later property changes trigger Validate.
    ''' </summary>
    Sub New()
        MyBase.New
        Name = "Building"
        TTip = ValretroFunctions.MultiLine("A building which could be a house, commercial building, or other similar structure.")
        GridSelectItem.Text = Name
        GridSelectItem.ToolTip = TTip
        GridSelectItem.ImageSource = "/Resources/General/Wizard/Structures/Building.png"
        Header = "Building"
        DisableValidation = False
    End Sub

#End Region
    ''' <summary>
    ''' Layers come from the building on the global standard, not from this instance's
    ''' CurrentRoofType.
    ''' </summary>
    Public Overrides Function GetLayers() As String()
        Return ASCE.Standard.Building.CurrentRoofType.GetLayers
    End Function

    ''' <summary>
    ''' Writes the input and output information, in FileIO format
    ''' </summary>
    ''' <param name="prefix"></param>
    Public Overrides Sub FileIO(prefix As String) Implements IStructure.FileIO
        ' Every key is prefixed with the header, as in "Building.BuildingType", and each roof type
        ' gets its own nested prefix.
        prefix &= $"{Header}."
        LineIO(prefix & NameOf(BuildingType), BuildingType, "Enclosed")
        ' RoofType is written after BuildingType because the RoofType setter only accepts names
        ' allowed for the current building type.
        LineIO(prefix & NameOf(RoofType), RoofType, "Monoslope")

        Flat.FileIO(prefix & $"{NameOf(Flat)}.")
        MonoSlope.FileIO(prefix & $"{NameOf(MonoSlope)}.")
        Gabled.FileIO(prefix & $"{NameOf(Gabled)}.")
        Arched.FileIO(prefix & $"{NameOf(Arched)}.")
        Domed.FileIO(prefix & $"{NameOf(Domed)}.")
        Hipped.FileIO(prefix & $"{NameOf(Hipped)}.")
        Mansard.FileIO(prefix & $"{NameOf(Mansard)}.")

        GabledMultiSpan.FileIO(prefix & $"{NameOf(GabledMultiSpan)}.")
        Sawtooth.FileIO(prefix & $"{NameOf(Sawtooth)}.")
        Stepped.FileIO(prefix & $"{NameOf(Stepped)}.")
        ' This key is spelled "OpenMonoslope." as a literal, which differs in case from
        ' NameOf(OpenMonoSlope). Changing it would change the key used in saved files.
        OpenMonoSlope.FileIO(prefix & "OpenMonoslope.")
        OpenPitched.FileIO(prefix & $"{NameOf(OpenPitched)}.")
        OpenTroughed.FileIO(prefix & $"{NameOf(OpenTroughed)}.")

        LShaped.FileIO(prefix & $"{NameOf(LShaped)}.")

        ' Vi and Aog are stored in cubic feet and square feet whatever the display units are.
        Vi.CubicFeet.LineIO(prefix & NameOf(Vi))
        Aog.SquareFeet.LineIO(prefix & NameOf(Aog))

    End Sub

    ''' <summary>
    ''' Echo the input parameters
    ''' </summary>
    ''' <returns></returns>
    Function InputEcho() As ClsOutput_Collection Implements IStructure.InputEcho
        ' The echo shows the current roof's inputs, plus the opening area and volume only when
        ' they affect Ri, that is for partially enclosed buildings.
        Dim Output As New ClsOutput_Collection
        Output.Add(CurrentRoofType.InputEcho())
        If BuildingType = "Partially Enclosed" Then Output.AddEntries2Col(Aog, Vi)
        Return Output
    End Function

#Region "Eyeshot Methods"


    ''' <summary>
    ''' Calculates the reduction factor based on the  volume of the building
    ''' </summary>
    ''' <returns></returns>
    Function RiFunction(Optional Output As ClsOutput_Collection = Nothing) As Double

        ' This gives the same value as the Ri property, but it can also write a labelled Ri line
        ' into Output when one is passed. Output is optional and skipped when Nothing.
        If BuildingType = "Partially Enclosed" Then
            If Vi.CubicFeet > 0 And Aog.SquareFeet > 0 Then
                Dim GammaI = 22800 * Aog.SquareFeet
                Dim Rvi = Vi.CubicFeet / GammaI
                Dim RviP1 = 1 + Rvi
                Dim Ri1 = 1 / RviP1 ^ 0.5
                Dim Riform = 1 / 2 * (1 + 1 / (1 + Vi.CubicFeet / (22800 * Aog.SquareFeet)) ^ 0.5)
                If Riform > 1 Then Riform = 1
                Output?.Add($"Ri", $"Reduction Factor: 0.5*(1 + 1/(1+Vi/(22.8*Aog))^0.5) < 1", Riform, "ENGLISH", PublicUnits.Unit.None.Places3)
                Return Riform
            Else
                ' With zero or negative volume or opening area, the factor is 1, and it is still
                ' reported so the output shows it.
                Dim Riform As Double = 1
                Output?.Add($"Ri", $"Reduction Factor for Partially Enclosed Large Volume Buildings ", Riform, "ENGLISH", PublicUnits.Unit.None.Places3)
                Return Riform
            End If
        Else
            ' Non-partially-enclosed buildings return 1 without writing any output line.
            Return 1
        End If
    End Function
#End Region

#Region "Accessor Functions"
    ''' <summary>
    ''' Returns the building dimension L in Feet parallel to the wind
    ''' </summary>
    ''' <returns></returns>
    Shadows Function L_WidthParToWind(Wind_Direction As String) As Double
        ' Shadows hides the base-class member of the same name, so calls through a base-class
        ' reference do not reach this delegation.
        Return CurrentRoofType.L_WidthParToWind(Wind_Direction)
    End Function
    ''' <summary>
    ''' Returns the building dimension B in Feet normal to the wind
    ''' </summary>
    ''' <returns></returns>
    Shadows Function B_WidthNormToWind(Wind_Direction As String) As Double
        Return CurrentRoofType.B_WidthNormToWind(Wind_Direction)
    End Function

    ''' <summary>
    ''' Returns the Length of ridge of monoslope along the ridge. For the monoslope the apex is along the narrowest span of the monoslope roof.
    ''' </summary>
    ''' <returns></returns>
    Function Length_Of_Ridge() As Double
        Return CurrentRoofType.Length_Of_Ridge
    End Function

    Function WidthNorm_To_Ridge() As Double
        Return CurrentRoofType.WidthNorm_To_Ridge
    End Function


#Region "Validation, Boolean Checks"

    ''' <summary>
    ''' The tab colour reflects the current roof type's error state.
    ''' </summary>
    Overrides Function ErrorColor() As Brush
        Return GetTabColor(CurrentRoofType)
    End Function

    ''' <summary>
    ''' DisableValidation doubles as a re-entrancy guard. Setters run during validation call
    ''' Validate again and exit at once, which stops recursion.
    ''' </summary>
    Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        ' When a master validation pass is running, the roof type is not validated from here.
        If Not ValidationClass.ValidatingMaster Then CurrentRoofType.Validate()

        'If a building of an elevated type, override any currently elevated roof type.
        If ASCE?.BuildingFloor?.IsElevated Then UpdateFloor()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' RoofType is set to "Floor" first so that CurrentRoofType below is the floor object. Its eave
    ''' and ridge heights both take the elevation height Helev, and its plan sizes and elevated flag
    ''' are copied from this building's current roof.
    ''' </summary>
    Private Sub UpdateFloor()
        'Updates the floor based on the current roof type, if the floor is the currently elevated roof type.
        ASCE.BuildingFloor.RoofType = "Floor"
        With ASCE.BuildingFloor.CurrentRoofType
            .Eht = CurrentRoofType.Helev.Feet.Value
            .RHt = CurrentRoofType.Helev.Feet.Value
            .W.Feet.Value = CurrentRoofType.W.Feet
            .L.Feet.Value = CurrentRoofType.L.Feet
            .IsElevated = IsElevated()
        End With
    End Sub

    ''' <summary>
    ''' Returns the slope of the roof in degrees
    ''' </summary>
    ''' <returns></returns>
    Function Slope_Deg() As Double
        Return CurrentRoofType.SlopeValue
    End Function

    ''' <summary>
    ''' Returns the slope of the roof in Degrees
    ''' </summary>
    ''' <returns></returns>
    Function Slope() As Units.Angular
        Return CurrentRoofType.Slope
    End Function


    ''' <summary>
    ''' Returns the height of the building at the eave in Feet, not counting the false elevation.
    ''' </summary>
    Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        Return CurrentRoofType.Ht(Output)
    End Function


    Overrides Function HtAboveGrade() As Units.Length
        Return CurrentRoofType.HtAboveGrade
    End Function

    ''' <summary>
    ''' Returns the height of the bottom of the bottom of the building in feet, top of the surface
    ''' </summary>
    ''' <returns></returns>
    Function HtBldgBottom() As Double
        ' The bottom is the height above grade minus the building height. For example, 30 ft above
        ' grade with Ht 20 ft gives 10 ft.
        Return HtAboveGrade.Feet - Ht()
    End Function
    ''' <summary>
    ''' Returns the eave height top of roof eave or top of parapet if applicable in Feet including elevation height.
    ''' </summary>
    Function EHt() As Double
        Return CurrentRoofType.Eht
    End Function
    Function Helev() As Units.Length
        Return CurrentRoofType.Helev
    End Function

    ''' <summary>
    ''' Is the building elevated
    ''' </summary>
    ''' <returns></returns>
    Function IsElevated() As Boolean
        Return CurrentRoofType.IsElevated
    End Function
    ''' <summary>
    ''' Is the elevated building on stilts, i.e. open below
    ''' </summary>
    ''' <returns></returns>
    Function IsStilts() As Boolean
        ' Stilts is detected by comparing the current roof's elevated-type text with "Stilts"
        ' exactly.
        Return CurrentRoofType.ElevatedType.Value = "Stilts"

    End Function
#End Region

#Region "Properties Getters"

    ''' <summary>
    ''' Returns the smaller of B and L based on the roof type.
    ''' </summary>
    ''' <returns></returns>
    Function Least_Hor_Dim() As Double
        ' L-shaped buildings use the L-shape's own rule, and open buildings take the smaller plan
        ' size. For example, a 60 ft ridge length and 40 ft width give 40 ft. All other types
        ' defer to the current roof.
        If BuildingType = "L Shaped" Then
            Return LShaped.Least_Hor_Dim
        ElseIf BuildingType = "Open" Then
            Return Math.Min(Length_Of_Ridge, WidthNorm_To_Ridge)
        End If
        Return CurrentRoofType.Least_Hor_Dim
    End Function

    Function ArchRiseToSpan() As Double
        Return CurrentRoofType.ArchRiseToSpan
    End Function
    ReadOnly Property ArchElevated As Boolean
        Get
            Return CurrentRoofType.ArchElevated
        End Get
    End Property

#Region "Trace Function"

    ''' <summary>
    ''' Horiz distance from windward roof edge to ridge line. Also equals to half horz extend of roof H/2 for E-W wind direction
    ''' Used to calculate distance to the sloped roof
    ''' Same as halfway from leeward side to windward side for Arched and Dome Roofs
    ''' </summary>
    Private Function Dist_To_Ridge() As Double

        ' Names are compared in lower case, so differences in casing do not matter. Single-slope
        ' and flat-type roofs return the full width, ridge-centred roofs return half of it, and
        ' any other type, such as Domed or an open roof, returns 0.
        Select Case RoofType.ToLower
            Case "Flat".ToLower, "Monoslope".ToLower, "Sawtooth".ToLower, "Stepped".ToLower
                Return WidthNorm_To_Ridge()
            Case "Gabled".ToLower, "MultiGabled".ToLower, "Hipped".ToLower, "Mansard".ToLower, "Arched".ToLower
                Return WidthNorm_To_Ridge() / 2
            Case Else
                Return 0
        End Select

    End Function

#End Region

#End Region

#End Region

#Region "RISA"

    ''' <summary>
    ''' mean roof height Eq. 26.2-2
    ''' </summary>
    ''' <returns></returns>
    Function h() As Units.Length
        ' The closure multiplies the feet height by 12 each time the value is read, so h follows
        ' the current height instead of being fixed when created.
        Return New Units.Length(Me, "h", "Mean Roof Height") With {.BaseOverrideGet = Function() Ht() * 12, .SetDefaultFeetMeters = True}
    End Function
    ''' <summary>
    ''' Normal to wind 
    ''' </summary>
    ''' <returns></returns>
    Function W() As Units.Length
        ' Each call builds a new Length whose default comes from the current width, so values set
        ' on a returned object are not kept by the building.
        Return New Units.Length(Me, "W", "Building Width Normal to Wind") With {.SetDefaultValue = Units.Length.From.Feet(WidthNorm_To_Ridge), .SetDefaultFeetMeters = True}
    End Function
    ''' <summary>
    ''' Parallel to Wind
    ''' </summary>
    ''' <returns></returns>
    Function L() As Units.Length
        Return New Units.Length(Me, "L", "Ridge Length") With {.SetDefaultValue = Units.Length.From.Feet(Length_Of_Ridge), .SetDefaultFeetMeters = True}
    End Function
    ''' <summary>
    ''' Least horizontal dimension
    ''' </summary>
    ''' <returns></returns>
    Function B() As Units.Length
        Return New Units.Length(Me, "B", "Least Horizontal Dimension") With {
            .SetDefaultValue = Units.Length.From.Feet(Least_Hor_Dim), .SetDefaultFeetMeters = True}
    End Function

    Function HWRatio() As Units.Dimensionless
        ' These ratios divide by the current plan sizes. A zero width, length or least dimension
        ' gives Infinity or NaN as a Double rather than throwing.
        Return New Units.Dimensionless(Me, "h/W", "Ratio: h/W") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Ht() / (WidthNorm_To_Ridge))}
    End Function


    Function HLRatio() As Units.Dimensionless
        Return New Units.Dimensionless(Me, "h/L", "Ratio: h/L") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Ht() / Length_Of_Ridge)}
    End Function

    Function HBRatio() As Units.Dimensionless
        Return New Units.Dimensionless(Me, "h/B", "Ratio: h/B") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Ht() / Least_Hor_Dim)}
    End Function

    ''' <summary>
    ''' Keeps only the elevations between 0 and the governing height for the given wind direction
    ''' and roof. A parapet, when present, replaces the eave or ridge height. For example, {5, 15,
    ''' 25, 35} with a governing height of 22 ft gives {5, 15}.
    ''' </summary>
    Function Elev_List_Dir(Elev_List As List(Of Double), Wind_Direction As String) As List(Of Double)
        Select Case BuildingType
            Case "Enclosed", "Partially Enclosed"
                Dim Elev As Double
                Select Case RoofType.ToLower
                    ' For monoslope and sawtooth roofs, wind normal to the ridge uses the ridge
                    ' height and wind normal to the eave uses the eave height. The differing
                    ' heights reflect which face receives the wind.
                    Case "Monoslope".ToLower, "Sawtooth".ToLower
                        Select Case Wind_Direction
                            Case "Normal to Ridge", "Wind Dir +Y"
                                Elev = If(Parapet.IsParapet, HtParapet, RHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case "Normal to Eave", "Wind Dir -Y"
                                Elev = If(Parapet.IsParapet, HtParapet, EHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case "Parallel to Ridge", "Parallel to Ridge -X", "Wind Dir +X", "Wind Dir -X"
                                Elev = If(Parapet.IsParapet, HtParapet, RHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case Else
                                ' Unrecognised wind-direction strings return Nothing here and in
                                ' each branch below, so callers must handle Nothing.
                                Return Nothing
                        End Select
                    ' Gabled-type roofs use the eave height for both normal directions and the
                    ' ridge height for parallel wind.
                    Case "Gabled".ToLower, "MultiGabled".ToLower, "Hipped".ToLower, "Arched".ToLower
                        Select Case Wind_Direction
                            Case "Normal to Ridge", "Wind Dir +Y", "Normal to Eave", "Wind Dir -Y"
                                Elev = If(Parapet.IsParapet, HtParapet, EHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case "Parallel to Ridge", "Parallel to Ridge -X", "Wind Dir +X", "Wind Dir -X"
                                Elev = If(Parapet.IsParapet, HtParapet, RHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case Else
                                Return Nothing
                        End Select
                    Case Else
                        Select Case Wind_Direction
                            Case "Normal to Ridge", "Wind Dir +Y", "Normal to Eave", "Wind Dir -Y"
                                Elev = If(Parapet.IsParapet, HtParapet, EHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case "Parallel to Ridge", "Parallel to Ridge -X", "Wind Dir +X", "Wind Dir -X"
                                Elev = If(Parapet.IsParapet, HtParapet, RHt())
                                Return List_InRange(Elev_List, 0, Elev)
                            Case Else
                                Return Nothing
                        End Select
                End Select
            ' Open buildings never use the parapet height and cap the list at the eave or ridge
            ' height only.
            Case "Open"
                Select Case Wind_Direction
                    Case "Normal to Ridge", "Wind Dir +Y", "Normal to Eave", "Wind Dir -Y"
                        Return List_InRange(Elev_List, 0, EHt())

                    Case "Parallel to Ridge", "Parallel to Ridge -X", "Wind Dir +X", "Wind Dir -X"
                        Return List_InRange(Elev_List, 0, RHt())
                    Case Else
                        Return Nothing
                End Select
            Case "L Shaped"
                Select Case Wind_Direction
                    Case "Normal to Ridge", "Wind Dir +Y"

                        ' For an L-shaped building, each positive direction checks the roof type
                        ' of one wing: RoofType2 for +Y and RoofType1 for +X. A gabled wing uses
                        ' the ridge height, and the negative directions always use the eave
                        ' height.
                        Return If(LShaped.RoofType2 = "Gabled", ValretroFunctions.List_InRange(Elev_List, 0, RHt()), ValretroFunctions.List_InRange(Elev_List, 0, EHt()))
                    Case "Normal to Eave", "Wind Dir -Y"
                        Return ValretroFunctions.List_InRange(Elev_List, 0, EHt())
                    Case "Parallel to Ridge", "Wind Dir +X"
                        Return If(LShaped.RoofType1 = "Gabled", ValretroFunctions.List_InRange(Elev_List, 0, RHt()), ValretroFunctions.List_InRange(Elev_List, 0, EHt()))
                    Case "Parallel to Ridge -X", "Wind Dir -X"
                        Return ValretroFunctions.List_InRange(Elev_List, 0, EHt())
                    Case Else
                        Return Nothing
                End Select
            Case Else
                ' Any other building type caps the list at the ridge height for every wind
                ' direction.
                Return List_InRange(Elev_List, 0, RHt())
        End Select
    End Function

#End Region
End Class
