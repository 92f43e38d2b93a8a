' Keeps the components-and-cladding (C&C) settings behind the C&C tab: which location is being
' edited, which analysis method is selected, summary and elevation options, and the buttons that
' populate entries, open the database and show zone graphics. The selected location lives in
' _CClocation, which several routines switch temporarily: UpdateCCLoc walks every active location,
' and IsCustomRoofWithDifferentFigures probes two roof locations. The CCLocationUpdate and
' DisableValidation flags suppress UI refreshes and re-entrant validation while those switches
' happen. Validate delegates to ValidateInternal, which clears errors, checks entries, validates
' each location and restores the selection before raising change notifications. ModelBuild draws
' into the 3D viewport, using Entities and ZoneGeometries to collect geometry from figures "1" and
' "4".
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports ZalsaDex

<Serializable>
Public Class ClsCCSettings
    Inherits WPFNotificationsBase
    Implements IUserInput, IModelBuild, IKeyDiagram

    ''' <summary>
    ''' Backing field for the selected location. It stays Nothing until a getter or setter picks a
    ''' value. UpdateCCLoc and ValidateInternal write it directly, which switches location without
    ''' the setter's refresh and validation.
    ''' </summary>
    Private _CClocation As String = Nothing
    ''' <summary>
    ''' When False, assigning CCLocation still stores the value but skips Uccc.UpdateCC and the
    ''' main-window diagram refresh. ValidateInternal, SetCCLocationWithoutValidation and
    ''' IsCustomRoofWithDifferentFigures clear it while switching location and set it back to True
    ''' afterwards.
    ''' </summary>
    Private Property CCLocationUpdate As Boolean = True
    ''' <summary>
    ''' The Uccc field is excluded from serialization of this Serializable class.
    ''' </summary>
    <NonSerialized>
    Public ReadOnly Uccc As UCCC
    ''' <summary>
    ''' Reads _CClocation directly rather than through the CCLocation getter, so a stale name is not
    ''' corrected here.
    ''' </summary>
    Public ReadOnly Property ActiveCC As ClsCC_Collection
        Get
            ' If the location list is missing or the lookup yields Nothing, a new empty collection
            ' is returned, so callers never receive Nothing. That fallback is a fresh instance on
            ' every call and is not kept by this class.
            Return If(CC.CCLocations?.ActiveLocations()?.GetCCLocation(_CClocation), New ClsCC_Collection)
        End Get
    End Property
    Public Property CCLocation As String
        Get
            ' The getter repairs the selection. If the field is Nothing or not in the list, it
            ' takes the first item and stores it; for example, a field of "Floor" with a list of
            ' {"Roof", "Wall"} becomes "Roof". With an empty list it returns whatever the field
            ' held, possibly Nothing.
            If _CClocation Is Nothing OrElse Not CCLocationList.Contains(_CClocation) Then
                If CCLocationList.HasItems() Then
                    _CClocation = CCLocationList.First
                End If
            End If
            Return _CClocation
        End Get
        Set(value As String)
            ' With an empty location list the whole setter does nothing: the value is dropped and
            ' no refresh or validation runs.
            If CCLocationList.HasItems Then
                ' Unknown names are replaced by the first list item rather than rejected. For
                ' example, setting "Floor" against {"Roof", "Wall"} stores "Roof".
                If CCLocationList.Contains(value) Then
                Else
                    value = CCLocationList.First
                End If
                _CClocation = value

                ' Skipped during internal location switches so that probing a location does not
                ' redraw the C&C diagram.
                If CCLocationUpdate Then
                    Uccc.UpdateCC
                    MainMenuGlobal.MainWindowCCDiagramUpdate()
                End If

                ' Validate returns at once when DisableValidation is set, so assignments made by
                ' SetCCLocationWithoutValidation do not validate.
                Validate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changes the location with validation and UI refresh both suppressed. Afterwards both flags
    ''' are set to their enabled state, whatever they were on entry.
    ''' </summary>
    Public Sub SetCCLocationWithoutValidation(NewCCLocation As String)
        Me.DisableValidation = True
        Me.CCLocationUpdate = False
        Me.CCLocation = NewCCLocation
        Me.CCLocationUpdate = True
        Me.DisableValidation = False
    End Sub
    ''' <summary>
    ''' Used both for the getter and setter membership checks and as the drop-down's item source
    ''' bound in the constructor.
    ''' </summary>
    Public ReadOnly Property CCLocationList As IEnumerable(Of String)
        Get
            Return CC.CCLocations.CCLocationList
        End Get
    End Property
    Public Property CCLocationUI As UIDropDown
    Public Property CCType As String
        Get
            ' A read normalises an empty method string to "None" by writing it back to the
            ' analysis object, so reading this property can change stored state.
            If MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType = "" Then MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType = "None"
            Return MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType
        End Get
        Set(value As String)
            ' Writes are ignored when no ASCE object exists.
            If MainMenuGlobal.ASCE Is Nothing Then Exit Property
            MainMenuGlobal.ASCE.Standard.CCAnalysis.CCType = value
        End Set
    End Property
    Public Property CCTypeUI As UIButton
    ''' <summary>
    ''' Opens the editor on the analysis method collection, then refreshes the main window and
    ''' revalidates, because the chosen method changes which errors and figures apply.
    ''' </summary>
    Public Sub CCTypeClick()
        WPFMethods.Edit(MainMenuGlobal.ASCE.Standard.CCAnalysis.MethodsCC)
        MainMenuGlobal.MainWindowUpdate()
        Validate()
    End Sub
    Public Property CCBasis As CCBases
        Get
            ' Maps the stored method string to a CCBases value, using a different label set for
            ' each family of standards. Any unrecognised string, including "None", maps to
            ' LowRise.
            Select Case MainMenuGlobal.ASCE?.StandardName
                Case "ASCE 7-05"
                    Select Case CCType
                        Case "Low Rise"
                            Return CCBases.LowRise
                        Case "Simplified"
                            Return CCBases.LowRiseSimplified
                        Case "Analytical"
                            Return CCBases.HiRise
                        Case "Alternative"
                            Return CCBases.HiRiseSpecial
                        Case "Open"
                            Return CCBases.Open
                        Case Else
                            Return CCBases.LowRise
                    End Select
                ' The same label can mean different bases in different families. For example, "Ch
                ' 30 Pt 3" is HiRise here but Open under the Case Else branch below.
                Case "ASCE 7-10", "ASCE 7-16", "FBC 2017", "FBC 2020"
                    Select Case CCType
                        Case "Ch 30 Pt 1"
                            Return CCBases.LowRise
                        Case "Ch 30 Pt 2"
                            Return CCBases.LowRiseSimplified
                        Case "Ch 30 Pt 3"
                            Return CCBases.HiRise
                        Case "Ch 30 Pt 3a"
                            Return CCBases.HiRiseSpecial
                        Case "Ch 30 Pt 4"
                            Return CCBases.HiRiseSimplified
                        Case "Ch 30 Pt 5"
                            Return CCBases.Open
                        Case "Ch 30 Pt 6"
                            Return CCBases.Appurtenance
                        Case "Ch 30 Pt 7"
                            Return CCBases.Other
                        Case "FBC 17 Alt"
                            Return CCBases.FBC17
                        Case Else
                            Return CCBases.LowRise
                    End Select
                ' Covers every standard name not listed above, including Nothing when ASCE is
                ' absent.
                Case Else
                    Select Case CCType
                        Case "Ch 30 Pt 1"
                            Return CCBases.LowRise
                        Case "Ch 30 Pt 2"
                            Return CCBases.HiRise
                        Case "Ch 30 Pt 2a"
                            Return CCBases.HiRiseSpecial
                        Case "Ch 30 Pt 3"
                            Return CCBases.Open
                        Case "Ch 30 Pt 4"
                            Return CCBases.Appurtenance
                        Case "Ch 30 Pt 4a"
                            Return CCBases.CanopyAlternate
                        Case "Ch 30 Pt 5"
                            Return CCBases.Other
                        Case Else
                            Return CCBases.LowRise
                    End Select
            End Select
        End Get
        Set(value As CCBases)
            ' Reverse mapping, written through the CCType setter. It is not an exact inverse:
            ' under ASCE 7-05, Appurtenance is stored as "Analytical", which reads back as HiRise.
            Select Case MainMenuGlobal.ASCE?.StandardName
                Case "ASCE 7-05"
                    Select Case value
                        Case CCBases.LowRise
                            CCType = "Low Rise"
                        Case CCBases.LowRiseSimplified
                            CCType = "Simplified"
                        Case CCBases.HiRise
                            CCType = "Analytical"
                        Case CCBases.HiRiseSpecial
                            CCType = "Alternative"
                        Case CCBases.Open
                            CCType = "Open"
                        Case CCBases.Appurtenance
                            CCType = "Analytical"
                        ' Bases with no label in this family, such as FBC17 or Other, fall back to
                        ' "None" after a message box.
                        Case Else
                            ValretroBox.Show("C&C was changed to None due to invalid CCBasis for ASCE705.")
                            CCType = "None"
                    End Select
                Case "ASCE 7-10", "ASCE 7-16", "FBC 2017", "FBC 2020"
                    Select Case value
                        Case CCBases.LowRise
                            CCType = "Ch 30 Pt 1"
                        Case CCBases.LowRiseSimplified
                            CCType = "Ch 30 Pt 2"
                        Case CCBases.HiRise
                            CCType = "Ch 30 Pt 3"
                        Case CCBases.HiRiseSpecial
                            CCType = "Ch 30 Pt 3a"
                        Case CCBases.HiRiseSimplified
                            CCType = "Ch 30 Pt 4"
                        Case CCBases.Open
                            CCType = "Ch 30 Pt 5"
                        Case CCBases.Appurtenance
                            CCType = "Ch 30 Pt 6"
                        Case CCBases.Other
                            CCType = "Ch 30 Pt 7"
                        Case CCBases.FBC17
                            CCType = "FBC 17 Alt"
                        Case Else
                            ValretroBox.Show("C&C was changed to None due to invalid CCBasis for ASCE710/ASCE716/FBC17.")
                            CCType = "None"
                    End Select
                Case Else
                    Select Case value
                        Case CCBases.LowRise
                            CCType = "Ch 30 Pt 1"
                        Case CCBases.HiRise
                            CCType = "Ch 30 Pt 2"
                        Case CCBases.HiRiseSpecial
                            CCType = "Ch 30 Pt 2a"
                        Case CCBases.Open
                            CCType = "Ch 30 Pt 3"
                        Case CCBases.Appurtenance
                            CCType = "Ch 30 Pt 4"
                        Case CCBases.CanopyAlternate
                            CCType = "Ch 30 Pt 4a"
                        Case CCBases.Other
                            CCType = "Ch 30 Pt 5"
                        ' In this family LowRiseSimplified, HiRiseSimplified and FBC17 have no
                        ' label, so they end up as "None".
                        Case Else
                            ValretroBox.Show("C&C was changed to None due to invalid CCBasis for ASCE722/FBC23.")
                            CCType = "None"
                    End Select
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The caption-returning properties such as this one exist so their UIButtons can bind to them
    ''' by name in the constructor.
    ''' </summary>
    Public ReadOnly Property Populate As String
        Get
            Return "Populate"
        End Get
    End Property
    Public Property PopulateUI As UIButton
    ''' <summary>
    ''' Resets the shared CCentry template to a 1 ft by 1 ft area before each edit. Other template
    ''' fields keep whatever values were entered on an earlier click.
    ''' </summary>
    Private Sub PopulateClick()
        PerformanceLogger.ResetAllMarkers()
        CCentry.Width.Feet.Value = 1
        CCentry.Span.Feet.Value = 1
        If WPFUserInput.Edit(CCentry, "Populate C&C") Then
            ' The custom button labels map onto the standard results: Overwrite is Yes, Append is
            ' No and Cancel is Cancel.
            Dim Result = ValretroBox.Show($"Overwrite existing data With Populated Data?{Environment.NewLine}  'Overwrite' to clear data and replace with Populate data{Environment.NewLine}  'Append' to leave existing data and Append the Populate data to the end of the existing data{Environment.NewLine}  'Cancel' to abort this process", "Overwrite Data?", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.None, "Overwrite", "Append", "Cancel")
            Select Case Result
                ' Cancel, or any other result, leaves the entries untouched. The performance
                ' markers are still displayed below.
                Case MessageBoxResult.Yes, MessageBoxResult.No
                    Dim Overwrite = Result = MessageBoxResult.Yes
                    ' Validation is suspended while PopulateCC adds entries, so one full Validate
                    ' runs at the end rather than one per added entry.
                    Me.DisableValidation = True
                    Me.ActiveCC.PopulateCC(CCentry, Overwrite)
                    Me.DisableValidation = False
                    Validate()
            End Select
        End If
        PerformanceLogger.DisplayAllMarkers()
    End Sub
    ''' <summary>
    ''' A persistent template reused across Populate clicks, so user changes other than width and
    ''' span carry over to the next click.
    ''' </summary>
    Private CCentry As New ClsCCEntryBase
    Public ReadOnly Property Database As String
        Get
            Return "Database"
        End Get
    End Property
    Public Property DatabaseUI As UIButton
    Private Sub DatabaseClick()
        ' Edits whatever ActiveCC returns, which may be the unstored empty fallback when there is
        ' no location.
        WPFCCDatabase.Edit(Me.ActiveCC)
    End Sub
    Public ReadOnly Property CCGraphic As String
        Get
            Return "C&C Graphic"
        End Get
    End Property
    Public ReadOnly Property CCGraphicVisible As Boolean
        Get
            ' True only for a Building whose roof type is not Domed and which passes
            ' IsValidCCGraphic. Every other structure returns False.
            If Not IsValidCCGraphic() Then Return False

            Select Case MainMenuGlobal.ASCE?.Standard?.Structure?.Name
                Case "Building"
                    Select Case MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofTypeName
                        Case "Domed"
                            Return False
                        Case Else
                            Return True
                    End Select
                Case "Canopy"
                    Return False
                Case "Bin", "Tank", "Silo", "Solar Panels on Ground"
                    Return False
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property CCGraphicUI As UIButton
    Private Sub CCGraphicClick()
        Dim Fig = MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure("1")
        Dim Res = MainMenuGlobal.ASCE.Standard.CCAnalysis.GetFigureResults("1")
        ' The figure is looked up null-safely. The editor opens only when a figure "1" exists and
        ' the roof check passes; otherwise the user is told no zone figure applies.
        If IsValidCCGraphic AndAlso Fig IsNot Nothing Then
            ' Validation is suspended for the duration of the graphics editor and resumed
            ' afterwards without a revalidation.
            Me.DisableValidation = True
            Dim retvalue = WPFUserInputEyeshot.Edit(Me, "C&C Zones",,,, "Parameters", "Description", "Value", False)
            Me.DisableValidation = False
        Else
            ValretroBox.Show("There is no C&C Zone Figure to display for the combination of options that you have selected. Please verify that a valid C&C Method has been selected and try again.")
        End If
    End Sub

    Private Function IsValidCCGraphic() As Boolean
        ' Arched roofs are valid for every standard except "ASCE 7-22". Any other roof type, or a
        ' missing building, counts as valid.
        Select Case MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.RoofTypeName
            Case "Arched"
                Return MainMenuGlobal.ASCE.StandardName.NotIn("ASCE 7-22")
            Case Else
                Return True
        End Select
    End Function
    Public ReadOnly Property FigureResults As String
        Get
            Return "Results"
        End Get
    End Property
    Public ReadOnly Property FigureResultsVisible As Boolean
        Get
            ' The Results button is shown only for the master-user account flag.
            Return Valretro_ApplicationInfo.ShowValretroMasterUser
        End Get
    End Property
    Public Property FigureResultsUI As UIButton
    Private Sub FigureResultsClick()
        ' Each result line for figure "1" is converted to its own small output collection and
        ' appended in order.
        Dim ReadData = MainMenuGlobal.ASCE.Standard.CCAnalysis.GetFigureResults("1")
        Dim WriteData As New ClsOutput_Collection
        For Each Line As String In ReadData
            WriteData.Add(ConvertToOutput(Line))
        Next
        WPFOutput.ViewRevisions(WriteData)
    End Sub
    Private Function ConvertToOutput(Result As String) As ClsOutput_Collection
        Dim WriteData As New ClsOutput_Collection
        ' Markers are found case-insensitively and removed case-insensitively through
        ' CompareMethod.Text. The green check comes first, so a line carrying both markers is
        ' drawn green with only its green marker removed. For example, "Zone 1 OK|GREEN" becomes
        ' "Zone 1 OK" in green, left aligned.
        If Result.ToLower.Contains("|green") Then
            WriteData.AddLine(Replace(Result, "|Green", "", Compare:=CompareMethod.Text), Colors.Green, HorizontalAlignment.Left)
        ElseIf Result.ToLower.Contains("|red") Then
            WriteData.AddLine(Replace(Result, "|Red", "", Compare:=CompareMethod.Text), Colors.Red, HorizontalAlignment.Left)
        ElseIf Result.IsBlank Then
            WriteData.AddBlank()
        Else
            ' A line with no colour marker that is not blank is written as a centred neutral
            ' header.
            WriteData.AddHdr(0, Result, Result, "", "NEUTRAL", HorizontalAlignment.Center)
        End If
        Return WriteData
    End Function

    ''' <summary>
    ''' Must stay declared above _ElevationControl, because field initializers run in declaration
    ''' order and the next line reads this list.
    ''' </summary>
    Public ReadOnly Property ElevationControlList As List(Of String) = New List(Of String) From {"Local", "Global"}
    Private _ElevationControl As String = ElevationControlList.First
    Public Property ElevationControl As String
        Get
            Return _ElevationControl
        End Get
        Set(value As String)
            ' Every assignment is passed through MustBeIn against the two allowed values before it
            ' is stored, then the settings revalidate.
            _ElevationControl = value.MustBeIn(ElevationControlList)
            Validate()
        End Set
    End Property
    Public Property ElevationControlUI As UIDropDown
    Public Property Elevs As ClsGenerate_Elevs
        Get
            Return _Elevs
        End Get
        Set(value As ClsGenerate_Elevs)
            _Elevs = value
            Validate()
        End Set
    End Property
    Private _Elevs As ClsGenerate_Elevs


    Public ReadOnly Property ElevationGlobal As String
        Get
            ' The button caption comes from the Elevs object's ElevType, so it is Nothing when
            ' Elevs is Nothing.
            Return Elevs?.ElevType
        End Get
    End Property
    Public Property ElevationGlobalUI As UIButton
    Private Sub ElevationGlobalClick()
        Dim NewForm As New WPFGenerateElevs
        ' The form receives the current Elevs object. Afterwards ElevationGlobal is raised so the
        ' button caption re-reads ElevType.
        NewForm.LaunchForm(Elevs, "Enter Elevations Globally for all C&C wall entries", True)
        RaisePropertyChanged("ElevationGlobal")
        Validate()
    End Sub

    Public ReadOnly Property CCSummaryVisible As Boolean
        Get
            Return True
        End Get
    End Property
    Public Property CCSummary As Units.Boolean
    Public ReadOnly Property CCSummaryOHVisible As Boolean
        Get
            ' Overhang summary is offered only for a non-Open Building that has an overhang or
            ' soffit. Even then it mirrors the Summary checkbox, so it hides whenever Summary is
            ' unchecked.
            Select Case MainMenuGlobal.ASCE?.Standard.Structure.Name
                Case "Building"
                    Select Case MainMenuGlobal.ASCE?.Standard.Building.BuildingType
                        Case "Open"
                            Return False
                        Case Else
                            If Not MainMenuGlobal.ASCE.Standard.Building.Overhangs.Is_Overhang_Or_Soffit Then Return False
                            Return CCSummary
                    End Select
                Case Else
                    Return False
            End Select
        End Get
    End Property
    Public Property CCSummaryOH As Units.Boolean

    Public Property UniqueAreas As New ClsCCUniqueArea_Collection
    Public ReadOnly Property UniqueAreasButtonText As String
        Get
            Return UniqueAreas.ButtonText
        End Get
    End Property
    Public Property UniqueAreasUI As UIButton
    Private Sub UniqueAreasClick()
        ' The settings revalidate only when the editor reports acceptance.
        If WPFUserInputDG.Edit(UniqueAreas, "Unique Areas") Then Validate()
    End Sub

    Public ReadOnly Property SlopeValue As Double
        Get
            ' Degrees of the roof's C&C slope for the active collection's building. Any missing
            ' link in the chain becomes 0 through GetValueOrDefault. The Slope entry displays this
            ' value through BaseOverride.
            Dim Result As Double? = Me.ActiveCC?.Building?.CurrentRoofType.SlopeCC().Degrees.Value
            Return Result.GetValueOrDefault
        End Get
    End Property
    Public Property Slope As Units.Angular
    Public ReadOnly Property CopyToDatabase As String
        Get
            Return "Copy to Database"
        End Get
    End Property
    Public Property CopyToDatabaseeUI As UIButton
    Private Sub CopyToDatabaseClick()
        ' Works only when the active location has entries. The entries are wrapped in a
        ' database-style copy so the user can tick rows without touching the live entries.
        If ActiveCC.HasItems Then
            Dim ExistingCopy As New ClsCCDatabase_Collection From {Me.ActiveCC}
            Dim Db As New ClsCCDatabase_Collection
            ' The existing custom database is read first, so selected rows are appended to it
            ' rather than replacing it on write.
            Db.FileIO("", "READ", "Custom")
            If WPFUserInputDG.Edit(ExistingCopy, "Copy Items to Database") Then
                Db.Add((From x As ClsCCDatabase In ExistingCopy Where x.SelectedRow))
                Db.FileIO("", "WRITE", "Custom")
            End If

            ' Runs whether or not the copy dialog was accepted. If the copy differs from the live
            ' entries, the user can push the edits back, after which the entry collection (not
            ' these settings) revalidates.
            If ExistingCopy.IsChanged(Me.ActiveCC) Then
                Select Case ValretroBox.Show("The entries have changed from those on your original entries, would you like to update the main C&C entry to match these modified entries?  If you select no, any items selected will still be added to the Database but your main form won't be updated to include any changes.", "Update C&C Entries?", MessageBoxButton.YesNo)
                    Case MessageBoxResult.Yes
                        ExistingCopy.ConvertToCC(Me.ActiveCC)
                        Me.ActiveCC.Validate()
                End Select
            End If
        Else
            ValretroBox.Show("Currently there are no valid C&C entries to copy to Database", "Copy C&C Entries to Database")
        End If
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order here sets the row order on the form, and it also feeds the help builder.
            Return {CCLocationUI, HelpCCUI, CCTypeUI, PopulateUI, Slope, ElevationControlUI, ElevationGlobalUI, CCGraphicUI, FigureResultsUI, DatabaseUI, CopyToDatabaseeUI, CCSummary, CCSummaryOH, UniqueAreasUI}
        End Get
    End Property

    Public ReadOnly Property HelpCC As String
        Get
            Return "Help"
        End Get
    End Property
    Public Property HelpCCUI As UIButton
    Private Sub HelpCCClick()
        WPFOutput.ViewHelp("Components & Cladding Help", Help)
    End Sub

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim WriteData As New ClsOutput_Collection

            WriteData.AddLineMulti("Components and Cladding (C&C) are defined as elements of the building envelope or elements of building appurtenances and rooftop structures and equipment that do not qualify as part of the Main Wind Force Resisting (MWFRS) system.  Typical C&C would be doors, windows, roof cladding, etc..  The user has a couple of different options that can be used to determine the C&C pressures.", TextIndent:=105)

            WriteData.AddBlank()

            WriteData.AddLine("1.  Summary", Colors.Goldenrod, HorizontalAlignment.Left)
            WriteData.AddLineMulti("This is the simplest option, the software automatically produces a table of C&C pressures for every zone.  Since the pressure is dependent upon effective area of the C&C, a table is generated for a range of typical areas. To use this option, check the CCSummary option.", TextIndent:=105)

            WriteData.AddBlank()

            WriteData.AddLine("2. C&C Entries", Colors.Goldenrod, HorizontalAlignment.Left)
            WriteData.AddLineMulti("With this option the user will define each C&C element in the table below.  This can be done through any combination of the following:", TextIndent:=105)
            WriteData.AddLineMulti("  a) Manually enter each C&C element", TextIndent:=105)
            WriteData.AddLineMulti("  b) Select the 'Populate' button and elements will be automatically generated for each zone.", TextIndent:=105)
            WriteData.AddLineMulti("  c) Use the C&C Database, and select elements which the user has saved in the database.", TextIndent:=105)
            WriteData.AddBlank()

            WriteData.AddVideo("T_gs9Kj70ro")
            WriteData.AddBlank()

            ' The generated section is driven by UserInput, so rows added there appear in help
            ' automatically. A blank ClsCC row then supplies help for the per-entry columns.
            WriteData.Add(HelpBuilders.HelpBuilder.Standard(Me.UserInput, "Components and Cladding Settings", "Components and Cladding Settings", , , WriteData, TOCLevel, HeaderTextHorizontalAlignment))

            Dim Row As New ClsCC
            WriteData.Add(Row.Help(TOCLevel, HorizontalAlignment.Center))
            WriteData.AddBlank()
            Return WriteData

        End Get
    End Property


    Public Overrides Sub Validate()
        ' Does nothing while DisableValidation is set. Otherwise the main window's C&C view and
        ' tab colour are refreshed after ValidateInternal, skipped when there is no main window.
        If Not Me.DisableValidation Then

            ValidateInternal()

            MainWindowMaster?.UpdateCC()
            MainWindowMaster?.TabCC.TabColor(Me)
        End If
    End Sub
    Public Sub UpdateCCLoc()
        ' Only the CCLocation error key is cleared here. ValidateInternal clears everything before
        ' calling this.
        ClearErrors("CCLocation")
        For Each Loc As ClsCC_Collection In CC.CCLocations.ActiveLocations
            ' Sets the field rather than the property, so each switch avoids the setter's UI
            ' refresh. RefreshCC recalculates against that location before its collection
            ' validates.
            _CClocation = Loc.CCLocation
            MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.RefreshCC()
            Loc.Validate()

            ' A location is flagged if the collection itself or any of its entries has an error.
            ' Warnings are reported only when no error was found for that location.
            Dim HasError = Loc.Any(Function(x) x.HasErrorType(Severity.Error)) OrElse Loc.HasErrorType(Severity.Error)
            Dim HasWarning = Loc.Any(Function(x) x.HasErrorType(Severity.Warning)) OrElse Loc.HasErrorType(Severity.Warning)

            If HasError Then
                AddError("CCLocation", "C&C Collection Error", Severity.Error)
            ElseIf HasWarning Then
                AddWarning("SaveEnabled", "C&C Collection Warning", Severity.Warning)
            End If
        Next
        ' The loop leaves _CClocation on the last active location. ValidateInternal saves and
        ' restores the selection around this call.
        RaisePropertyChanged("CCLocation")
    End Sub
    Public Sub ValidateInternal()
        If Not Me.DisableValidation Then
            ' Sets the flag itself so that setters triggered inside, such as CCLocation or Elevs,
            ' cannot re-enter validation.
            Me.DisableValidation = True

            ClearErrorsAll()
            If CCGraphicVisible AndAlso Flags.Wind.CCGraphics Then
                AddInfo("CCGraphic", "This is a Beta Feature.  If you see any issues please email support@example.com so we can address.", "C&C Graphics")
            End If

            ' With no ASCE object, or a method of "None", only the beta notice is kept. The flag
            ' must be reset before this early exit or later validation would stay blocked.
            If MainMenuGlobal.ASCE Is Nothing OrElse MainMenuGlobal.ASCE.Settings.CCType.In("None") Then
                Me.DisableValidation = False
                Exit Sub
            End If

            If MainMenuGlobal.ASCE IsNot Nothing AndAlso Not CCSummary Then
                'Check to ensure that if CC Table is empty, then CCType must equal "None", if not throw error and user must fix.
                Dim ActiveCC = CC.CCLocations.ActiveLocations()
                ' For example, a method of "Ch 30 Pt 1" with every active location empty and
                ' Summary unchecked raises this error, unless the structure is solar panels on a
                ' roof.
                If Not ActiveCC.Any(Function(x) x.HasItems()) AndAlso MainMenuGlobal.ASCE.CCSettings.CCType <> "None" AndAlso Not MainMenuGlobal.ASCE.Structure.Name.In("Solar Panels on Roof") Then
                    AddError("SaveEnabled", "A C&C Method has been selected but there are no C&C entries nor is the C&C Summary selected.  There are three options that can resolve this issue, follow at least one 1) Change C&C Method to None on the 'General' tab, 2) Go to the 'C&C' tab and add entries by clicking + in bottom left corner, or 3) Go to 'C&C' Tab and click the Summary Checkbox.", Severity.Error)
                End If
            End If

            ' Comparing with True treats a missing method entry, which yields Nothing, as not
            ' failing.
            If MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.MethodsCC?(CCType)?.IsFailing = True Then
                AddError(NameOf(CCType), "The criteria for the selected method is not being met.", Header)
            End If

            ' Preserves the user's selection across UpdateCCLoc, which walks every location.
            ' CCLocationUpdate is cleared for that walk.
            Dim ActiveLocation = _CClocation
            CCLocationUpdate = False
            UpdateCCLoc()
            _CClocation = ActiveLocation

            ' Recalculates again after the restore so the analysis reflects the selected location
            ' rather than the last one visited in the loop.
            MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.RefreshCC()
            ' Notifications make bound controls re-read derived values such as captions,
            ' visibility and slope after validation changed them.
            RaisePropertyChanged(NameOf(Elevs))
            RaisePropertyChanged(NameOf(CCType))
            CCSummary.RaisePropertyChanged()
            RaisePropertyChanged(NameOf(CCSummaryOH))
            RaisePropertyChanged(NameOf(ActiveCC))
            RaisePropertyChanged(NameOf(UniqueAreasButtonText))
            RaisePropertyChanged(NameOf(ElevationControl))
            RaisePropertyChanged(NameOf(ElevationGlobal))
            RaisePropertyChanged(NameOf(Slope))
            RaisePropertyChanged(NameOf(CCLocation))
            RaisePropertyChanged(NameOf(CCLocationList))

            CCGraphicUI.RaisePropertyChanged()
            FigureResultsUI.RaisePropertyChanged()
            UniqueAreasUI.RaisePropertyChanged()

            ' Both flags return to their enabled state only at the very end, after all
            ' notifications.
            CCLocationUpdate = True
            Me.DisableValidation = False
        End If
    End Sub

    ''' <summary>
    ''' Each UI wrapper is bound to a property by name, and its visibility and enable lambdas are
    ''' evaluated against this instance. For example, the areas button shows only while Summary is
    ''' checked, and the global elevation button only when wall elevations apply and control is
    ''' "Global".
    ''' </summary>
    Public Sub New()
        CCLocationUI = New UIDropDown(Me, NameOf(CCLocation), "Loc", "Location For Components And Cladding that Is To be modified. This Is used In L-Shaped buildings, where the C&C information could be different On Each End Of the L-shaped building, Or In a building that Is elevated above ground where the roof And floor are handled separately.", NameOf(CCLocationUI)) With {.Description = "C&C Location",
            .SetVisibility = Function(x As ClsCCSettings) x.CCLocationList.HasItems()}
        CCLocationUI.BindItemSource = NameOf(CCLocationList)

        CCTypeUI = New UIButton(Me, NameOf(CCType), "C&C", "Select the method (If any) that Is being followed For an Analysis Procedure being used For Components And Cladding calculations.", NameOf(CCTypeUI)) With {.Description = "Analysis Procedure being used For C&C", .ClickMethod = AddressOf CCTypeClick, .Col0Color = Brushes.Bisque}
        PopulateUI = New UIButton(Me, NameOf(Populate), NameOf(Populate), "Click To have the software automatically populate the table With an entry For every zone.  The area entered will be selected by the user, but will Default To a (1 ft x 1 ft) component And cladding element by Default, If Not overriden by the user.", NameOf(PopulateUI)) With {.Description = "Populate the C&C table For all Zones", .ClickMethod = AddressOf PopulateClick}
        DatabaseUI = New UIButton(Me, NameOf(Database), NameOf(Database), "The user can save components that are used frequently to a database, and these components can be retrieved and utilized on other projects.", NameOf(DatabaseUI)) With {.Description = "Components & Cladding Database", .ClickMethod = AddressOf DatabaseClick, .Col0Color = Brushes.LightBlue}
        CCGraphicUI = New UIButton(Me, NameOf(CCGraphic), "Graphic", $"Click to see a graphical representation of the graphics zones. If button is not visible then it is an indication that the graphical feature does not exist for your specific set of inputs.{vbCrLf}{vbCrLf}This is a ZalsaFen Ultimate Feature Only.", NameOf(CCGraphicUI)) With {.Description = "Components & Cladding Graphics", .ClickMethod = AddressOf CCGraphicClick, .Col0Color = Brushes.LightBlue, .SetVisibility = Function(x As ClsCCSettings) x.CCGraphicVisible, .SetEnable = Function(x As ClsCCSettings) Flags.Wind.CCGraphics}
        FigureResultsUI = New UIButton(Me, NameOf(FigureResults), "Results", "Click to view validation results for each figure in the Part selected", NameOf(FigureResultsUI)) With {.Description = "Figures Validation Results (ValretroMasterUser)", .ClickMethod = AddressOf FigureResultsClick, .Col0Color = Brushes.LightBlue, .SetVisibility = Function(x As ClsCCSettings) x.FigureResultsVisible}

        ElevationControlUI = New UIDropDown(Me, NameOf(ElevationControl), "ElevCtrl", "Will elevations for wall zones be specified 'Local' for each entry, or 'Global' where it is set one time and applies to all wall entries.", NameOf(ElevationControlUI)) With {.Description = "Elevation Control",
            .SetVisibility = Function(x As ClsCCSettings) MainMenuGlobal.ASCE?.Standard.CCAnalysis.UseElevationOnWalls()}
        ElevationControlUI.BindItemSource = NameOf(ElevationControlList)
        ElevationGlobalUI = New UIButton(Me, NameOf(ElevationGlobal), "ElevGlobal", "Specify the elevation to be used globally for all wall zone entries.", NameOf(ElevationGlobalUI)) With {.Description = "Global Elevations", .SetVisibility = Function(x As ClsCCSettings) MainMenuGlobal.ASCE?.Standard.CCAnalysis.UseElevationOnWalls AndAlso x.ElevationControl = "Global", .ClickMethod = AddressOf ElevationGlobalClick}

        CCSummary = New Units.Boolean(Me, "Summary", "Include pressures summary (zone & Area)", "Check this option to include a summary of Components and Cladding in the output.  A table will be generated which includes all zones and the pressure for all ranges of areas that are available.", NameOf(CCSummary)) With {.Col0Color = Brushes.Bisque, .SetVisibility = Function(x As ClsCCSettings) x.CCSummaryVisible}
        CCSummaryOH = New Units.Boolean(Me, "SummaryOH", "Include a summary of pressures for Overhang", False, NameOf(CCSummaryOH)) With {.SetVisibility = Function(x As ClsCCSettings) x.CCSummaryOHVisible, .Col0Color = Brushes.Bisque}
        UniqueAreasUI = New UIButton(Me, NameOf(UniqueAreasButtonText), "C&C Areas", "The software automatically determines the areas that are needed in order to give representation of the figure from the standard.  This is accomplished by including all areas where the C&C curve changes directions.  If the user would like to include ADDITIONAL areas that will be considered as well, those areas may be included here. The summary will only include those areas which are unique and not already being included in the summary table. ", NameOf(UniqueAreasUI)) With {.Description = "Additional C&C areas to be included", .ClickMethod = AddressOf UniqueAreasClick, .SetVisibility = Function(x As ClsCCSettings) x.CCSummary, .Col0Color = Brushes.Bisque}

        ' Slope is read-only (SetEnable is always False) and shown only for custom roof units. Its
        ' description names the current location.
        Slope = New Units.Angular(Me, "θ", "", , , NameOf(Slope)) With {.BaseOverride = NameOf(SlopeValue), .SetEnable = Function(x As ClsCCSettings) False, .SetVisibility = Function(x As ClsCCSettings) MainMenuGlobal.ASCE?.Building?.CurrentRoofType.IsCustomRoofUnits, .SetDescription = Function(x As ClsCCSettings) $"Slope of {CCLocation}"}
        CopyToDatabaseeUI = New UIButton(Me, NameOf(CopyToDatabase), "Copy", "If there are elements in the existing C&C entries below that you would like to copy to the database for future use, then click this option.", NameOf(CopyToDatabaseeUI)) With {.Description = "Copy C&C Entries to Database", .ClickMethod = AddressOf CopyToDatabaseClick, .Col0Color = Brushes.LightBlue}

        HelpCCUI = New UIButton(Me, NameOf(HelpCC), "Help", "Click to obtain help on how to enter components and cladding.", NameOf(HelpCCUI)) With {.Description = "Help on Components and Cladding", .ClickMethod = AddressOf HelpCCClick}

        ' Uccc and Elevs are created after all UI wrappers exist, so nothing they trigger finds an
        ' unset wrapper.
        Uccc = New UCCC(Me)
        Elevs = New ClsGenerate_Elevs

        Me.DisableValidation = False
    End Sub

    ''' <summary>
    ''' Never returns Nothing. On any exception the message is logged and the list is returned empty
    ''' or partly filled.
    ''' </summary>
    Public Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Dim newList As New EntityList

        Try
            ' When the two roof locations use different figure types, geometry is requested for
            ' the currently selected location only.
            If IsCustomRoofWithDifferentFigures() Then
                newList.AddRange(ZoneGeometries.Entities(MainMenuGlobal.ASCE.CCSettings.CCLocation))
            Else
                newList.AddRange(ZoneGeometries.Entities())
            End If
            Return newList
        Catch ex As Exception
            ValretroLog.ValretroLogAppend($"C&C Graphics (Exception): {ex.Message}")
        End Try

        Return newList
    End Function
    Private Function ZoneGeometries() As ClsZoneGeometryCollection
        Dim newList As New ClsZoneGeometryCollection
        ' Figure "1" geometries are always included. Figure "4" is added for every location except
        ' "Floor"; a missing location also counts as not "Floor" because VB string comparison
        ' treats Nothing as empty.
        newList.AddRange(MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure("1").ZoneGeometries)
        If MainMenuGlobal.ASCE?.CCSettings?.CCLocation <> "Floor" Then   'add all CC zones to including roof/wall
            newList.AddRange(MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure("4").ZoneGeometries)
        End If
        Return newList
    End Function

    Public Function IsCustomRoofWithDifferentFigures() As Boolean
        ' Applies only to custom roof units; every other roof returns False without touching the
        ' selection.
        If MainMenuGlobal.ASCE?.Building?.CurrentRoofType.IsCustomRoofUnits Then
            ' Probes "Roof -Y" and then "Roof +Y", reading figure "1" for each, then puts back the
            ' original location. Because the setter substitutes the first list item for unknown
            ' names, a missing location is probed as that item instead.
            Dim OldCClocation = MainMenuGlobal.ASCE.CCSettings.CCLocation
            MainMenuGlobal.ASCE.CCSettings.CCLocationUpdate = False
            MainMenuGlobal.ASCE.CCSettings.SetCCLocationWithoutValidation("Roof -Y")
            Dim RoofMincc = MainMenuGlobal.ASCE.Standard.CCAnalysis.GetFigure("1")
            MainMenuGlobal.ASCE.CCSettings.SetCCLocationWithoutValidation("Roof +Y")
            Dim RoofMaxcc = MainMenuGlobal.ASCE.Standard.CCAnalysis.GetFigure("1")
            MainMenuGlobal.ASCE.CCSettings.SetCCLocationWithoutValidation(OldCClocation)
            CCLocationUpdate = True
            ' Compares runtime types only: two figures of the same class count as the same even if
            ' their contents differ.
            Return Not RoofMincc.GetType Is RoofMaxcc.GetType
        Else
            Return False
        End If
    End Function

#Region "IKeyDiagram"

    Public ReadOnly Property ImgKeyDiagramSource As ImageSource Implements IKeyDiagram.ImgKeyDiagramSource
        Get
            ' The key diagram is the analysis object's C&C image converted to a WPF bitmap. The
            ' diagram is always visible.
            Return WPF.ToBitmapImage(MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CC_Image)
        End Get
    End Property

    Public ReadOnly Property ImgKeyDiagramVisible As Visibility Implements IKeyDiagram.ImgKeyDiagramVisible
        Get
            Return True.ToVisibility
        End Get
    End Property

#End Region 'IKeyDiagram

#Region "ModelBuild"

    Public Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True) Implements IModelBuild.ModelBuild
        ' Nothing is drawn until the design viewport is loaded.
        If Eyeshot3D.VPDesign.IsLoaded Then
            Try
                ' Overhang zones, whose names contain "_OH", are left out. The two dimension
                ' layers are added only when at least one other zone layer exists.
                Dim Layers = MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.List_Zones(MainMenuGlobal.ASCE.Standard)?.Filtered(Function(x) (x.Contains("_OH") = False))
                If Layers.HasItems Then
                    Layers.Add("Roof Dimensions")
                    Layers.Add("Wall Dimensions")
                    Eyeshot3D.BuildLayers(Layers.ToArray)
                    ' Entities runs on the calling thread, because the location switching in
                    ' IsCustomRoofWithDifferentFigures changes shared state that the UI reads.
                    Dim AllEntities As EntityList = Me.Entities()
                    If AllEntities Is Nothing Then Exit Sub

                    Eyeshot3D.SetViewToUpAxisZ()
                    Eyeshot3D.VPDesign.Entities.AddRange(AllEntities)
                    Eyeshot3D.Update(UpdateTextArrowSliders)
                End If
            Catch ex As Exception
                ' Errors are shown only to the master user; for everyone else they are silently
                ' dropped and the view is left as built so far.
                If Valretro_ApplicationInfo.IsValretroMasterUser Then ValretroBox.Show(ex.Message)
            End Try
        End If
    End Sub

#End Region 'Model Build
End Class
