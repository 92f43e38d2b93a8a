' Models one lifting lug for a structural check. It holds one configuration object per lug
' geometry in a selection list and routes loads, validation switches, check output and file data
' to the current one. The constructor builds a UI entry for each input, and each click handler
' opens an editor, then revalidates and raises change notifications. Validate gathers problems
' from the shackle, settings, material, loads and selected configuration, then drops the cached
' worst-case unity ratio so the next read recomputes it. Calculations hands a cloned,
' out-of-plane-adjusted copy of the loads to the configuration before building the report. Most
' members branch on whether a lift system (PublicConst.IsLiftSys) is active.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.Extensions

<Serializable>
Public Class ClsLug
    Inherits WPFNotificationsBase
    Implements IUserInput
    Implements ILug

    ''' <summary>
    ''' Entity changes for the main viewport; FileIOTop reads and writes them under the
    ''' MAINVIEWPORT_ENTITYCHG_ prefix.
    ''' </summary>
    Public Property Chg_MainViewport As New ClsEntityChange_Collection

#Region "Lug Type Selection Code"

    ''' <summary>
    ''' Converts between the current configuration and its Id string, and FileIO uses it as the
    ''' saved key for the lug type. Setting an Id that matches no configuration leaves the current
    ''' selection as it was.
    ''' </summary>
    Public Property SelectedID As String
        Get
            ' Relies on CurrentItem being set, which the constructor does by selecting the first
            ' configuration in the list.
            Return SelectionLugTypes.CurrentItem.Id
        End Get
        Set(value As String)
            Dim nextItem As ILugBase = SelectionLugTypes.FirstOrDefault(Function(lug) lug.Id = value)
            If nextItem IsNot Nothing Then
                SelectionLugTypes.CurrentItem = nextItem
            End If
        End Set
    End Property

    ''' <summary>
    ''' If nothing is current, the getter selects the first configuration and returns it. The setter
    ''' accepts only one of this lug's own configuration instances and ignores any other value.
    ''' </summary>
    Public Property SelectedLug As ILugBase Implements ILug.SelectedLug
        Get
            If SelectionLugTypes.CurrentItem Is Nothing Then
                SelectionLugTypes.CurrentItem = SelectionLugTypes.First
            End If
            Return SelectionLugTypes.CurrentItem
        End Get
        Set(value As ILugBase)
            If value.In(SelectionLugTypes) Then
                SelectionLugTypes.CurrentItem = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Caption for the lug type button: the selected configuration's grid text, or "Select Lug"
    ''' when that text is blank.
    ''' </summary>
    Public ReadOnly Property LugTypeButton As String
        Get
            Dim temp As String = "Select Lug"
            If Not ValretroFunctions.IsBlank(SelectedLug.GridSelectItem.Text) Then
                temp = SelectedLug.GridSelectItem.Text
            End If
            Return temp
        End Get
    End Property

    Public Property LugTypeUI As UIButton
    ''' <summary>
    ''' Opens the grid picker for the configuration list, owned by the lift form under the
    ''' lift-system UI and by the lug form otherwise; the rest runs only when the user confirms.
    ''' </summary>
    Private Sub LugTypeClick()
        Dim window As Object = If(Not PublicConst.IsLiftSysUI, FileMgmt.LugForm, FileMgmt.LiftForm)
        If SelectGridWindow.Edit(SelectionLugTypes, "Lug Types", window) Then
            UpdateLugSelection()
            ' Each configuration keeps its own Loads, so the newly chosen one is given this lug's
            ' loads; otherwise it would keep whatever loads it held before.
            SelectedLug.Loads = Loads
        End If
    End Sub

    ''' <summary>
    ''' Refreshes everything that depends on the lug type: the button caption, the model,
    ''' validation, then the key diagram and grid, so the redraws see the validated state. FileIOTop
    ''' also calls it after every read or write.
    ''' </summary>
    Public Sub UpdateLugSelection()
        RaisePropertyChanged("LugTypeButton")
        RaiseModelUpdated()
        Validate()
        RaiseKeyDiagram()
        RaiseGridUpdate()
    End Sub

    ''' <summary>
    ''' One instance per lug geometry. The constructor creates each one wired to this lug and adds
    ''' it to SelectionLugTypes, so switching type keeps each configuration's own inputs. FileIO
    ''' persists all of them, not only the selected one.
    ''' </summary>
    Property CylVer As ClsConfig_CylVer
    Property CylLong As ClsConfig_CylLong
    Property CylTran As ClsConfig_CylTran
    Property IBeamPar As ClsConfig_IBeamPar
    Property IBeamParLap As ClsConfig_IBeamParLap
    Property IBeamTran As ClsConfig_IBeamTran
    Property IBeamEnd As ClsConfig_IBeamEnd
    Property Chan As ClsConfig_Chan
    Property ChanEnd As ClsConfig_ChanEnd
    Property PltPar As ClsConfig_PltPar
    Property PltPer As ClsConfig_PltPer
    Property Stub As ClsConfig_Stub
    Property Trun As ClsConfig_Trun
    Property SelectionLugTypes As SelectionBase(Of ILugBase)

#End Region

#Region "Lug Type Settings"

    ''' <summary>
    ''' Tooltip text for the design category dropdown.
    ''' </summary>
    Private ReadOnly TTText As Object = "Category A Is used when magnitude and variation Of loads are predictable And the environmental conditions are accurately defined Or Not severe. Although BTH-1 doesn't use impact factors, this would be comparable to an impact factor of 1.5 if the impact factor approach were being used." & Environment.NewLine &
                   "Category B (Default) Designated When the magnitude And variation Of the loads applied are Not predictable, And the loading And environmental conditions are severe or  Not accurately defined. Although BTH-1 doesn't use impact factors, this would be comparable to an impact factor of 2.0 if the impact factor approach were being used." & Environment.NewLine &
                   "Category C Designated for the design of special-application lifting devices"

    ''' <summary>
    ''' Choices that CategoryUI binds to through BindItemSource.
    ''' </summary>
    Private _DDList As IEnumerable(Of String) = {"A", "B", "C"}
    Public ReadOnly Property DDList As IEnumerable(Of String)
        Get
            Return _DDList
        End Get
    End Property

    ''' <summary>
    ''' The constructor writes this field directly so that no validation runs while the object is
    ''' still being built.
    ''' </summary>
    Protected _Category As String
    Public Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            ' Assigning through the property always revalidates, so a category change immediately
            ' updates errors.
            _Category = value
            Validate()
        End Set
    End Property
    Public Property CategoryUI As UIDropDown

    Public Property Material As ClsMaterial
    ''' <summary>
    ''' Text shown on the material button and the key under which material errors are reported in
    ''' Validate.
    ''' </summary>
    Public ReadOnly Property MaterialSpec As String
        Get
            Return Material.MaterialSpecification
        End Get
    End Property
    Public Property MaterialUI As UIButton
    ''' <summary>
    ''' Opens the material editor with the same owner-window choice as LugTypeClick and revalidates
    ''' only if the edit is confirmed.
    ''' </summary>
    Private Sub MaterialClick()
        Dim window As Object = If(Not PublicConst.IsLiftSysUI, FileMgmt.LugForm, FileMgmt.LiftForm)
        If WPFUserInput.Edit(Material, "Material", , , , , , , , , , , window) Then
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Weld electrode strength. The constructor and FileIO both default it to 70000 psi, and
    ''' Validate requires it above 0 and warns outside 62000 to 120000.
    ''' </summary>
    Public Property Fexx As Units.Stress

#End Region

#Region "Lug Type Forcing Step 1"
    '**************Lug Type URs*******************
    Public Property UnityRatio As ClsWorstCase_Collection


#End Region 'Lug Type URs

#Region "Lug Type Loading Step 2"

    ''' <summary>
    ''' Reading this caption goes through URWorstCase, which may run the stress checks. For example,
    ''' a worst ratio of 0.8734 shows as "Max Unity Ratio = 0.873".
    ''' </summary>
    Public ReadOnly Property URText As String
        Get
            Dim temp As String
            If URWorstCase Is Nothing Then
                temp = "Unity Ratio"
            Else
                temp = $"Max Unity Ratio = {URMax.ToString("F3")}"
            End If
            Return temp
        End Get
    End Property
    ''' <summary>
    ''' Worst unity ratio, or 0 when no worst case was found. Validate warns when it exceeds 1.
    ''' </summary>
    Public ReadOnly Property URMax As Double
        Get
            Dim temp As Double
            If URWorstCase Is Nothing Then
                temp = 0
            Else
                temp = URWorstCase.Ratio
            End If
            Return temp
        End Get
    End Property
    ''' <summary>
    ''' Used as the unity ratio button's description. It names the controlling load number and its
    ''' description when a worst case exists.
    ''' </summary>
    Public ReadOnly Property URDescription As String
        Get
            Dim temp As String
            If URWorstCase Is Nothing Then
                temp = "Max Unity Stress Ratio"
            Else
                temp = $"Controlling Case (Load # {URWorstCase.LoadNum}):{Environment.NewLine}{URWorstCase.Description}"
            End If
            Return temp

        End Get
    End Property
    Public Property UnityRatiosUI As UIButton
    ''' <summary>
    ''' Shows the selected configuration's worst cases in a grid. The editor's result is not used,
    ''' and nothing is revalidated afterwards.
    ''' </summary>
    Private Sub URClick()
        With SelectedLug
            WPFUserInputDG.Edit(.WorstCases, "Unity Ratios", 500, 450, , , FileMgmt.LugForm)
        End With
    End Sub
    ''' <summary>
    ''' Lazily computed and cached worst case. It turns off the configuration's validation, clears
    ''' its worst cases, resets its stress checks and then searches them. Any exception leaves an
    ''' empty ClsWorstCase so the captions can still render, and Finally turns validation back on in
    ''' every case. Validate sets the cache to Nothing at its end, so the next caption read
    ''' recomputes it.
    ''' </summary>
    Private ReadOnly Property URWorstCase As ClsWorstCase
        Get
            If _URWorstCase Is Nothing Then
                Try
                    With SelectedLug
                        ' Turned off so that resetting the checks does not trigger the
                        ' configuration's own validation partway through the recalculation.
                        .SetDisableValidation(True)
                        .WorstCases.Clear()
                        .StressChecksReset()
                        _URWorstCase = .WorstCases.FindWorstCase()
                    End With
                Catch ex As Exception
                    _URWorstCase = New ClsWorstCase
                Finally
                    SelectedLug.SetDisableValidation(False)
                End Try
            End If
            Return _URWorstCase
        End Get
    End Property
    Private _URWorstCase As ClsWorstCase

    Private _Loads As New ClsPtLoad_Collection
    ''' <summary>
    ''' In a lift system whose type is not "Stack or Vessel", the getter refreshes loads before
    ''' returning. It walks every lift point that has lug forces and copies them into the lug whose
    ''' ID matches, which changes every lug in MainMenuGlobal.Lugs, not just this one.
    ''' </summary>
    Public Property Loads As ClsPtLoad_Collection
        Get
            If PublicConst.IsLiftSys AndAlso MainMenuGlobal.LiftSys.LiftTypeButton <> "Stack or Vessel" Then

                For Each liftPt As ClsLiftPt In MainMenuGlobal.LiftPts
                    'Has to have at least one lug on the lift point
                    If liftPt.LugForces Is Nothing Then Continue For
                    For Each lug As ClsLug In MainMenuGlobal.Lugs
                        ' ID comes from the lug's position in LiftSys.Lugs plus one. The lug at
                        ' index 2 therefore has ID 3 and takes the forces of the lift point whose
                        ' LugNum is 3.
                        If lug.ID IsNot Nothing AndAlso liftPt.LugNum = lug.ID.All Then
                            DisableValidation = True
                            ' Writes the backing field, not the property, so the matched lug's
                            ' loads are neither renumbered nor revalidated here. DisableValidation
                            ' is this object's flag.
                            lug._Loads = liftPt.LugForces.GetPtLoadCollection
                            DisableValidation = False
                            ' Only the first lug with a matching ID receives a lift point's
                            ' forces.
                            Exit For
                        End If
                    Next
                Next

            End If
            Return _Loads
        End Get
        Set(value As ClsPtLoad_Collection)
            _Loads = value
            ' The same collection is shared with the selected configuration, not copied.
            SelectedLug.Loads = value

            For Each Item In _Loads
                ' Numbers the loads from 1 by position; with three loads the third gets Num 3.
                ' Calculations and the shackle table use Num to identify each load.
                Item.Num = _Loads.IndexOf(Item) + 1
            Next

            Validate()
            RaiseModelUpdated()
        End Set
    End Property
    ''' <summary>
    ''' Summary text of the loads shown on the loads button.
    ''' </summary>
    Public ReadOnly Property LoadsDesc As String
        Get
            Return Loads.Description
        End Get
    End Property
    Public Property LoadsUI As UIButton
    ''' <summary>
    ''' After a confirmed edit, the loads go to the configuration and the shackle is checked against
    ''' them. The captions and the configuration's load flag are then refreshed before validation,
    ''' so validation sees the new loads.
    ''' </summary>
    Private Sub LoadsClick()
        If WPFUserInputDG.Edit(Loads, "Lug Loads", 500, 450, , PublicConst.IsLiftSys, FileMgmt.LugForm) Then
            SelectedLug.Loads = Loads
            AutoSizeShackle()
            RaisePropertyChanged("ShackleDesc")
            RaisePropertyChanged("LoadsDesc")
            SelectedLug.RaisePropertyIsLoad()
            Validate()
            RaiseModelUpdated()
        End If
    End Sub

    ''' <summary>
    ''' Fraction of the in-plane resultant added out of plane. CalculationSetup applies it to a
    ''' cloned load copy, and Validate warns above 0.1.
    ''' </summary>
    Public Property OutPlaneFactor As Units.Dimensionless

#End Region

#Region "Shackle"
    Public Property Shackle As ClsShackle
    Public ReadOnly Property ShackleDesc As String
        Get
            ' Caption of the shackle button and the key under which shackle errors are reported.
            Return Shackle.Description()
        End Get
    End Property
    Public Property ShackleUI As UIButton
    Private Sub ShackleClick()
        ' Parent is linked before each edit, as Validate also does, so the shackle always refers
        ' to this lug when it is edited or checked.
        Shackle.Parent = Me
        If WPFUserInput.Edit(Shackle, "Shackle", , , , , , , , , , , FileMgmt.LugForm) Then
            RaisePropertyChanged("ShackleDesc")
            Validate()
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the configuration uses a shackle, the shackle's reduced limit is below its
    ''' maximum resultant, the loads are real, and a lift system is active. Any answer except No
    ''' lets it resize the shackle.
    ''' </summary>
    Private Sub AutoSizeShackle()
        If SelectedLug.HasShackle() Then
            If Shackle Is Nothing OrElse Not Shackle.RWLL >= Shackle.MaxResultant Then
                If Loads.HasItems AndAlso Loads.IsLoad AndAlso PublicConst.IsLiftSys Then
                    Dim message As String = "The current shackle selection is inadequate to support the current loads." &
                            ControlChars.NewLine & ControlChars.NewLine &
                            "Do you want the application to automatically size it based upon the loads that have been entered?"
                    Dim result As MessageBoxResult = ValretroBox.Show(message, "Invalid Shackle", MessageBoxButton.YesNo)
                    If result <> MessageBoxResult.No Then
                        ' Sets a fixed model, then tries that model's capacities in list order and
                        ' keeps the first one whose RWLL covers MaxResultant. If none qualifies,
                        ' the shackle is left at the last capacity tried.
                        Shackle.Shackle_Model = "G-2130/S-2130"
                        For Each item As String In Shackle.CapacityList
                            Shackle.Capacity = item
                            If Shackle.RWLL >= Shackle.MaxResultant Then
                                ValretroBox.Show($"The shackle {Shackle.Description} was selected to adequately support the current loads.",
                                              "Successful Shackle Sizing")
                                Exit Sub
                            End If
                        Next
                        ValretroBox.Show("No valid shackle was found to support your current load configuration.",
                                      "Unsuccessful Shackle Sizing")
                    End If
                End If
            End If
        End If
    End Sub
#End Region 'Shackle

#Region "Settings"
    ''' <summary>
    ''' Analysis settings. Validate collects their errors under SettingsDesc.
    ''' </summary>
    Public Property Settings As ClsLugSettings
    Public ReadOnly Property SettingsDesc As String
        Get
            Return Settings.Description()
        End Get
    End Property
    Public Property SettingsUI As UIButton
    ''' <summary>
    ''' Same edit-then-refresh pattern as ShackleClick: the caption is updated and the lug
    ''' revalidated only on confirmation.
    ''' </summary>
    Private Sub SettingsClick()
        If WPFUserInput.Edit(Settings, "Lug Settings", , , , , , , , , , , FileMgmt.LugForm) Then
            RaisePropertyChanged("SettingsDesc")
            Validate()
        End If
    End Sub

#End Region '  Settings

#Region "Where Lug is Used on the Lift Point"

    ''' <summary>
    ''' Always true outside a lift system. In a lift system it is true only when this exact instance
    ''' is in the selected lift's lug selections. Validate uses it to decide whether description and
    ''' configuration problems are errors or warnings.
    ''' </summary>
    Public ReadOnly Property LugInUse As Boolean
        Get
            Return If(PublicConst.IsLiftSys, MainMenuGlobal.LiftSys.SelectedLift.LugSelections.Contains(Me), True)
        End Get
    End Property

    ''' <summary>
    ''' Lists where the selected lift uses this lug. In the stack wizard, a lug filling both slots
    ''' gives "LiftLug," and "TailLug" on two lines, and a lug in neither slot gives an empty
    ''' string. Otherwise it collects the slot numbers 1 to 4 and returns the first string produced
    ''' by List_to_String.
    ''' </summary>
    Public ReadOnly Property WhereLugUsed As String
        Get
            Dim temp As String
            If MainMenuGlobal.LiftSys.Wiz_Selected = "Wiz_Lift_Stack" Then
                Dim temp2 As New List(Of String)
                If MainMenuGlobal.LiftSys.SelectedLift.Lug1Selected Is Me Then temp2.Add("LiftLug")
                If MainMenuGlobal.LiftSys.SelectedLift.Lug2Selected Is Me Then temp2.Add("TailLug")
                temp = String.Join($",{Environment.NewLine}", temp2)
            Else
                Dim temp2 As New List(Of String)
                If MainMenuGlobal.LiftSys.SelectedLift.Lug1Selected Is Me Then temp2.Add("1")
                If MainMenuGlobal.LiftSys.SelectedLift.Lug2Selected Is Me Then temp2.Add("2")
                If MainMenuGlobal.LiftSys.SelectedLift.Lug3Selected Is Me Then temp2.Add("3")
                If MainMenuGlobal.LiftSys.SelectedLift.Lug4Selected Is Me Then temp2.Add("4")
                temp = List_to_String(temp2, 10)(0)
            End If
            Return temp
        End Get
    End Property

    Public Property LugAnalyzedUsedUI As UIString
#End Region

#Region "Edit Lug Settings"
    ''' <summary>
    ''' Fixed caption for the Edit button.
    ''' </summary>
    Public ReadOnly Property EditText As String
        Get
            Return "Edit"
        End Get
    End Property
    Public Property EditButtonUI As UIButton

    ''' <summary>
    ''' Computes the lift's angles and forces only when the selected lift has no errors; otherwise
    ''' it tells the user. Either way it then opens the lug form for this lug, and any exception is
    ''' shown to the user rather than rethrown.
    ''' </summary>
    Private Sub EditLug()
        Try
            If Not MainMenuGlobal.LiftSys.SelectedLift.HasErrors Then
                MainMenuGlobal.LiftSys.FEAAnalysisAngles()
            Else
                ValretroBox.Show("Since the lift doesn't have all points using a lug, loads can't be calculated for this lug being edited")
            End If

            ' Makes bindings read Loads again, and that getter pulls the freshly computed
            ' lift-point forces into the lugs.
            RaisePropertyChanged("Loads")
            FileMgmt.LugForm.LaunchFormFromLift(Me)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

#End Region

#Region "Lug Identification"

    ''' <summary>
    ''' Lookup key such as "Lug# 3 - Top Lug", built from the position-based ID and the description.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return $"Lug# {ID.All} - {Description}"
        End Get
    End Property
    Protected _Description As String
    ''' <summary>
    ''' Setting the description revalidates, because a blank description is an error in a lift
    ''' system when the lug is in use.
    ''' </summary>
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property LugNo As String
        Get
            Return $"Lug #{ID.All} "
        End Get
    End Property
    ''' <summary>
    ''' Falls back to "Lug # 3" style text when the description is blank.
    ''' </summary>
    Public ReadOnly Property LugNoDesc As String
        Get
            If Not IsBlank(Description) Then
                Return Description
            Else
                Return $"Lug # {ID.All}"
            End If
        End Get
    End Property

    Public Property DescriptionUI As UIString

    ''' <summary>
    ''' Its value comes from the BaseOverrideGet set in the constructor, not from stored input.
    ''' </summary>
    Public Property ID As Units.Integer

#End Region

#Region "General Input"

    ''' <summary>
    ''' The order of this array sets the order of the input columns. The lift-system UI shows a
    ''' shorter set, and the stand-alone UI adds category, loads, out-of-plane factor, shackle,
    ''' unity ratio and settings.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            If PublicConst.IsLiftSysUI Then
                Return {ID, DescriptionUI, LugTypeUI, MaterialUI, Fexx, LugAnalyzedUsedUI, EditButtonUI}
            Else
                Return {ID, DescriptionUI, LugTypeUI, CategoryUI, MaterialUI, Fexx, LoadsUI, OutPlaneFactor, ShackleUI, UnityRatiosUI, SettingsUI}
            End If
        End Get
    End Property

#End Region

#Region "Output"

    ''' <summary>
    ''' Delegates to the selected configuration, so the help content changes with the lug type.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return SelectedLug.Help(TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Stored on the selected configuration, so changing the lug type also changes which checkout
    ''' collection is read and written.
    ''' </summary>
    Public Property CheckOut As ClsCheckOutput_Collection
        Get
            Return SelectedLug?.CheckOut
        End Get
        Set(value As ClsCheckOutput_Collection)
            If SelectedLug IsNot Nothing Then SelectedLug.CheckOut = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Order matters here. The configurations must exist before they are added to the list, and the
    ''' list must be filled before CurrentItem is set to its first entry. The Set* functions on the
    ''' UI entries are evaluated later against this lug, not while the constructor runs.
    ''' </summary>
    Sub New()
        LugTypeUI = New UIButton(Me, NameOf(LugTypeButton), "Lug Type", "Select the Lug Type that most closely matches that situation which you are attempting to design or analyze.", NameOf(LugTypeUI)) With {
            .Description = "Select the Lug Type",
            .Col0Color = Brushes.LightSeaGreen,
            .ClickMethod = AddressOf LugTypeClick
        }

        ' Each configuration gets this lug's RaiseModelUpdated and a Parent link, so its own edits
        ' update this lug's model.
        CylVer = New ClsConfig_CylVer With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        CylLong = New ClsConfig_CylLong With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        CylTran = New ClsConfig_CylTran With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        IBeamPar = New ClsConfig_IBeamPar With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        IBeamParLap = New ClsConfig_IBeamParLap With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        IBeamTran = New ClsConfig_IBeamTran With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        IBeamEnd = New ClsConfig_IBeamEnd With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        Chan = New ClsConfig_Chan With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        ChanEnd = New ClsConfig_ChanEnd With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        PltPar = New ClsConfig_PltPar With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        PltPer = New ClsConfig_PltPer With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        Stub = New ClsConfig_Stub With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}
        Trun = New ClsConfig_Trun With {.ParentRaiseModelUpdated = AddressOf RaiseModelUpdated, .Parent = Me}


        ' The order of the Add calls sets the list order shown in the picker, and the first entry
        ' added becomes the default type.
        Dim types As New SelectionBase(Of ILugBase)
        types.Add(CylVer)
        types.Add(CylLong)
        types.Add(CylTran)
        types.Add(IBeamPar)
        types.Add(IBeamParLap)
        types.Add(IBeamTran)
        types.Add(IBeamEnd)
        types.Add(Chan)
        types.Add(ChanEnd)
        types.Add(PltPar)
        types.Add(PltPer)
        types.Add(Stub)
        types.Add(Trun)
        SelectionLugTypes = types
        ' Category is editable only outside a lift system; in a lift system the constructor copies
        ' it from the lift.
        CategoryUI = New UIDropDown(Me, NameOf(Category), "Category", TTText, NameOf(CategoryUI)) With {
            .Description = "Design Category",
            .BindItemSource = NameOf(DDList),
            .Col0Color = Brushes.LightYellow,
            .SetEnable = Function(x As ClsLug) Not PublicConst.IsLiftSys
        }
        Material = New ClsMaterial()
        MaterialUI = New UIButton(Me, NameOf(MaterialSpec), "Matl", "Click to Select the Lug Material", NameOf(MaterialUI)) With {
            .Description = "Lug Material",
            .ClickMethod = AddressOf MaterialClick,
            .Col0Color = Brushes.LightYellow
            }
        Fexx = New Units.Stress(Me, NameOf(Fexx), "Weld Electrode Classification", "Enter the welding electrode classification, usually 60,0 Or 70,0 psi", , NameOf(Fexx)) With {
            .Col0Color = Brushes.LightYellow
        }
        UnityRatio = New ClsWorstCase_Collection()

        ' The description is computed on each read through URDescription, so displaying this
        ' button can trigger the lazy worst-case calculation.
        UnityRatiosUI = New UIButton(Me, NameOf(URText), Html.Subscript("UR", "max"), "Click here to display current Unity Ratios for the lug.", NameOf(UnityRatiosUI)) With {
            .SetDescription = Function(x As ClsLug) x.URDescription,
            .ClickMethod = AddressOf URClick,
            .Col0Color = Brushes.LightBlue
            }




        LoadsUI = New UIButton(Me, NameOf(LoadsDesc), "Loads", "Click to enter the loads to be considered in the analysis. If there is more than one lug, then the loads being entered on the loads acting on a single lug.", NameOf(LoadsUI)) With {
            .Description = "Loads acting on Each Lug",
            .ClickMethod = AddressOf LoadsClick,
            .Col0Color = Brushes.LightBlue
            }
        ' Only positive values are accepted, and the value is shown as a percentage by default.
        OutPlaneFactor = New Units.Dimensionless(Me, "OPF", "Out-of-Plane Factor",
                                                     "Enter the out-of-plane load factor that will be multiplied " &
                                                         "by the in-plane resultant load.  For example, if your " &
                                                         "in-plane load is 1,000 and you specify 5% out-of-plane then " &
                                                         "0.05*1,000 = 50 will be ADDED to the out-of-plane.  If the " &
                                                         "lug is a flat plate lug and it's in the X-Y plane, then the " &
                                                         "out of plane would be applied in the Z direction, which is " &
                                                         "considered the 'weak' direction. This is added to whatever " &
                                                         "force had already been specified or calculated for the lug " &
                                                         "in the out-of-plane direction.", PublicConst.Sign.Positive, NameOf(OutPlaneFactor)) With {.SetDefaultPercentage = True, .Col0Color = Brushes.LightBlue}

        Shackle = New ClsShackle

        ' Shown only when the configuration uses a shackle and either a lift system is active or
        ' real loads exist.
        ShackleUI = New UIButton(Me, NameOf(ShackleDesc), "Shackle", "Click to Select the Shackle to Use for the Lug.", NameOf(ShackleUI)) With {
            .Description = "Shackle",
            .ClickMethod = AddressOf ShackleClick,
            .Col0Color = Brushes.LightBlue,
            .SetVisibility = Function(x As ClsLug) x.SelectedLug.HasShackle AndAlso (PublicConst.IsLiftSys OrElse x.Loads.IsLoad)
        }
        Settings = New ClsLugSettings
        SettingsUI = New UIButton(Me, NameOf(SettingsDesc), "Settings", "Click to change settings for the lug analysis.", NameOf(SettingsUI)) With {
            .Description = "Settings",
            .ClickMethod = AddressOf SettingsClick,
            .Col0Color = Brushes.LightBlue,
            .SetVisibility = Function(x As ClsLug) Not PublicConst.IsLiftSys
        }
        LugAnalyzedUsedUI = New UIString(Me, NameOf(WhereLugUsed), $"Lift{Environment.NewLine}Points", "Indicates the lift points where the lug is utilized. If lug is not used then field will be blank, if it is being used then the location where it is being used will be shown.", NameOf(LugAnalyzedUsedUI)) With {
                .Description = "Lift Points",
                .SetVisibility = Function(x As ClsLug) PublicConst.IsLiftSys
                }

        EditButtonUI = New UIButton(Me, NameOf(EditText), "Edit", "Use to Edit Lug Settings", NameOf(EditButtonUI)) With {
                .Description = "Edit",
                .ClickMethod = AddressOf EditLug,
                .SetVisibility = Function(x As ClsLug) PublicConst.IsLiftSys
                }

        DescriptionUI = New UIString(Me, NameOf(Description), "Description",
                                    "Enter a unique description of the lug.  " &
                                        "This description is used to reference " &
                                        "the lug in the output and so a clear " &
                                        "and unique description will help produce " &
                                        "an output that is easier to understand.", NameOf(DescriptionUI)) With {
            .Description = "Lug Description",
            .SetVisibility = Function(x As ClsLug) PublicConst.IsLiftSys,
            .Justify = 1
            }
        ' Position in LiftSys.Lugs plus one, so the first lug gets 1. When there is no lift system
        ' or this lug is not in the list, it gives -1 + 1 = 0.
        ID = New Units.Integer(Me, NameOf(ID), "Lug ID Number", "Lug Identification Number", , NameOf(ID)) With {
            .BaseOverrideGet = Function(x As ClsLug) If(MainMenuGlobal.LiftSys?.Lugs?.Contains(x), MainMenuGlobal.LiftSys?.Lugs.IndexOf(x), -1) + 1,
            .SetVisibility = Function(x As ClsLug) PublicConst.IsLiftSys
            }
        SelectionLugTypes.CurrentItem = SelectionLugTypes.First
        ' Matches the 70000 default that FileIO uses when a file has no Fexx entry.
        Fexx.PSI.Value = 70000
        ' Assigned to the field so that no validation runs here. A lift system supplies its own
        ' category, and otherwise the default is "B".
        _Category = If(PublicConst.IsLiftSys, MainMenuGlobal.LiftSys.Category, "B")
        DisableValidation = False 'This is needed since all listeners were set to disabled after the model update.
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Works on a clone, so the out-of-plane factor is not added again to the user's loads on every
    ''' run. Afterwards the configuration holds adjusted loads that differ from Loads until
    ''' something assigns Loads to it again, as LoadsClick and FileIO do.
    ''' </summary>
    Private Sub CalculationSetup()
        DisableValidation = True
        Dim temp As ClsPtLoad_Collection = Loads.Clone()
        'Out of plane factor is incorporated into the loads
        temp.UpdateOutPlaneFactor(OutPlaneFactor)
        With SelectedLug
            .SetDisableValidation(True)
            .Loads = temp
            .WorstCases.Clear()
            .StressChecksReset()
            .SetDisableValidation(False)
        End With
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds the report in a fixed order: header, setup, input echo, per-load or worst-case
    ''' checks, summary table, then the checkout entries. Validation of the configuration stays off
    ''' from start to finish so that the staged loads are not disturbed.
    ''' </summary>
    Public Function Calculations(TOCLevel As Integer, Prefix As String) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection

        SelectedLug.SetDisableValidation(True)
        ' Clears the selected configuration's checkout, because the CheckOut property delegates to
        ' it.
        CheckOut.Clear()
        If Not PublicConst.IsLiftSys Then output.AddReportHeader("per ASME BTH-1 2023")
        ' Must run before InputEcho so that the echo and stress checks use the adjusted loads.
        CalculationSetup()
        SelectedLug.Prefix = Prefix
        output.Add(SelectedLug.InputEcho(TOCLevel, Prefix, CheckOut))
        If Not SelectedLug.DetailedOutput Then
            output.Add(ModuleStressCheck.OutputWorstCase(SelectedLug.StressChecks, TOCLevel))
        Else
            Dim stressChecks = SelectedLug.StressChecks
            For Each Load As ClsPtLoad In SelectedLug.Loads
                Dim Index = SelectedLug.Loads.IndexOf(Load)
                ' A load that matches an earlier one gets only its header, its data and a
                ' reference to the earlier result, instead of repeating its stress checks.
                If CBool(Loads.IsPreviousMatchingLoad(Index).All) Then 'Has a previous one
                    output.AddBlank()
                    output.AddHdr(TOCLevel, Load.LoadCaseDescription(), Load.LoadCaseDescription())
                    output.Add(Load.Load_Output)
                    DuplicateLoadFix(Index, output)
                Else
                    ' The status is FAIL if any stress check reports "FAIL" for this load's Num.
                    ' For example, one failing weld check on load 2 marks load 2's header FAIL
                    ' even when every other check passes.
                    Dim pass As String = If(stressChecks.Any(Function(Check) Check.Result(Load.Num) = "FAIL"), "FAIL", "PASS")
                    output.AddBlank()
                    output.AddHdr(TOCLevel, Load.LoadCaseDescription(), Load.LoadCaseDescription(), "", pass)
                    output.Add(Load.Load_Output)
                    output.Add(ModuleStressCheck.OutputLoad(stressChecks, TOCLevel + 1, Load))
                End If

            Next
        End If


        ' Summarizes the worst cases by description into one table, titled with the
        ' configuration's prefix.
        Dim table = SelectedLug.WorstCases.Summarize_Worst_by_Desc.Create_Table(TOCLevel, $"{SelectedLug.Prefix}Worst Case Summary", $"{SelectedLug.Prefix}Worst Case Summary", "")
        output.AddBlank()
        output.AddTable(table)


        ' Checkout keys are "CheckOut|" plus the trimmed prefix, so a prefix of " Lug 1 " gives
        ' "CheckOut|Lug 1".
        SelectedLug.WorstCases.CheckOut($"CheckOut|{Prefix.Trim}", CheckOut)

        'IF this is NOT a lift system then it is this entire calculation output
        If Not PublicConst.IsLiftSys Then CheckOut.Add("Finished", True) 'Make sure this is after the summarization of the UR.
        SelectedLug.SetDisableValidation(False)
        Return output
    End Function

    ''' <summary>
    ''' Puts the matching earlier load's output between blank lines in place of a repeated set of
    ''' checks.
    ''' </summary>
    Protected Sub DuplicateLoadFix(LoadIndex As Integer, Output As ClsOutput_Collection)
        Output.AddBlank()
        Output.Add(Loads.IsPreviousMatchingLoad(LoadIndex).OutputPre)
        Output.AddBlank()
    End Sub
    ''' <summary>
    ''' Rebuilds all errors and warnings from scratch, then clears the worst-case cache and raises
    ''' change notifications for every entry.
    ''' </summary>
    Public Overrides Sub Validate()

        ' Guards against re-entry, because the property notifications raised later in this method
        ' can call Validate again while it is running.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' Old errors are cleared first so that only problems found in this pass remain.
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        Loads.ClearErrorsAll()

        If PublicConst.IsLiftSys AndAlso IsBlank(Description) Then
            If LugInUse Then
                AddError("Description", "A clear and unique description needs to be entered since it is used to reference the lug in the output report.", Header)
            Else
                AddWarning("Description", "The lug does not have a description but since the lug is not being used anywhere this is a warning rather than an error.", Header)
            End If

        End If

        ' HasShackle is read through ?., so a missing configuration counts as having no shackle.
        If SelectedLug?.HasShackle Then
            Shackle.Parent = Me
            GetErrors(Shackle, NameOf(ShackleDesc), Header, True)
            RaisePropertyChanged("ShackleDesc")
        End If
        GetErrors(Settings, NameOf(SettingsDesc), Header, True)

        ' Compares the factor with 0.1 and attaches the "10% or less" note when it is higher; for
        ' example, 0.15 fails this test.
        OutPlaneFactor.Places2.ValueMeets("<=", 0.1, "Typically this value would be 10% or less", True, True, 0.01)

        ' Outside a lift system, a lug with no real loads is an error.
        If Not PublicConst.IsLiftSys AndAlso Loads IsNot Nothing AndAlso Not Loads.IsLoad Then AddError(NameOf(LoadsDesc), "There are no loads entered.", Header)

        If GlobalVars.IsLiftAnalysis Then
            GetErrors(Loads, NameOf(LoadsDesc), Header, True)
        End If

        'This makes sure that if there is only one bolt, then the only loads allowed are perpendicular to the pin.
        If SelectedLug.IsBolted AndAlso (SelectedLug.Nrow.Value * SelectedLug.Ncol.Value).IsEqual(1, 0.01) Then
            For Each load As ClsPtLoad In Loads
                If load.Fx.Pounds.IsNotZero OrElse load.Fz.Pounds.IsNotZero Then
                    AddError(NameOf(LoadsDesc), $"Only {load.Fy} loads can be specified when a Lug is bolted and there is only one (1) bolt.", Header)
                End If
            Next
        End If

        ' The material validates itself first, and its errors are then copied under the
        ' MaterialSpec key.
        Material.Validate()
        GetErrors(Material, NameOf(MaterialSpec), Header, True)
        RaisePropertyChanged(NameOf(MaterialSpec))

        ' For example, 60000 psi passes the greater-than-zero test but gets the "would be higher"
        ' note.
        Fexx.PSI.ValueMeets($">", 0, "", True, False, 0.01)
        Fexx.PSI.ValueMeets(">=", 62000, "Typical weld electrode classification would be higher.", False, True, 0.01)
        Fexx.PSI.ValueMeets("<=", 120000, "Typical weld electrode classification would be lower.", False, True, 0.01)

        ' The Edit button being disabled is reported as a warning, never as an error.
        If Not EditButtonUI.InternalEnable Then AddWarning(NameOf(EditText), "This is disabled because the lug is not selected on the lift point", Header)

        SelectedLug.RaisePropertyIsLoad()
        ' This direct cast requires every configuration in the list to derive from LugBase;
        ' otherwise it throws InvalidCastException.
        Dim lug = CType(SelectedLug, LugBase)
        lug.Validate()
        ' An in-use lug whose configuration has errors becomes an error here. Every other case
        ' becomes a warning: an in-use lug with only warnings, or a lug that is not in use.
        If LugInUse And lug.HasErrorType(Severity.Error) Then
            AddError(NameOf(EditText), "Lug in use and has Errors.", Header)
        ElseIf LugInUse AndAlso lug.HasErrors Then
            AddWarning(NameOf(EditText), "Lug in use and has Warnings.", Header)
        ElseIf Not LugInUse And lug.HasErrorType(Severity.Error) Then
            AddWarning(NameOf(EditText), "Lug not in use but has Errors.", Header)
        ElseIf Not LugInUse AndAlso lug.HasErrors Then
            AddWarning(NameOf(EditText), "Lug not in use but has Warnings.", Header)
        End If

        If Not PublicConst.IsLiftSysUI Then
            ' Reading URMax here runs the lazy worst-case calculation on the configuration that
            ' was just validated.
            If URMax > 1 Then AddWarning(NameOf(URText), "A Unity Ratio exceeds the 1 which means one ore more stress checks are failing.", "")
        End If

        'Whenever we validate the lug panel analysis button needs to be updated.
        FileMgmt.LugPanelAnalysis?.AnalyzeLugEnabled(SaveEnabled)

        'Need to reset the variable so that it's always fresh and un-set. 
        _URWorstCase = Nothing

        ' Shackle visibility depends on the lug type and the loads, so its bindings are refreshed
        ' on every validation.
        RaisePropertyChanged("ShackleUI")
        RaisePropertyChanged("Shackle")
        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False

    End Sub

#Region "File IO"

    ''' <summary>
    ''' The routine handles the Input and Output to the text files that are created
    ''' for each session of this program.  These text files will contain all
    ''' of the information that is required for this application.  When running in READ
    ''' then the CurrentFileName will be used.  When running in WRITE mode, then a 
    ''' Temp FileName will be created and returned.
    ''' </summary>
    ''' <param name="ReadOrWrite1"></param>
    ''' <remarks></remarks>
    Public Sub FileIOTop(ReadOrWrite1 As String)
        ' Global validation stays off for the whole read or write. It is turned back on when the
        ' user declines, when an exception occurs, and in the final Finally.
        ValidationClass.DisableGlobalValidation = True
        ValretroFileIO.ReadOrWrite = ReadOrWrite1
        ' Upper-casing lets callers pass "read" or "Read".
        ValretroFileIO.ReadOrWrite = UCase(ValretroFileIO.ReadOrWrite)
        Dim FileNumber As Integer
        Try

            If ValretroFileIO.ReadOrWrite = "READ" Then
                'See if it is necessary to print a warning about reading files
                'from older versions
                FileNumber = FreeFile()
                ' Reads the first two comma-separated fields of the current file to find the
                ' version header.
                FileOpen(FileNumber, ZalsaDex.FileMgmt.CurrentFileName, OpenMode.Input, OpenAccess.Read)
                Seek(FileNumber, 1)
                Dim VersionStr As String = ""
                Dim TextStr As String = ""
                FileSystem.Input(FileNumber, TextStr)
                FileSystem.Input(FileNumber, VersionStr)

                FileClose(FileNumber)
                TextStr = Trim(UCase(TextStr))
                If (TextStr.Contains("VERSION") And VersionStr < "1.0.0.0") Then
                    Dim result As MessageBoxResult =
                        ValretroBox.Show($"This file was created in earlier of the software.  Since the formatting of the input file has changed somewhat, we recommend changing the name so that the original file will not be altered.{Environment.NewLine}{Environment.NewLine} Would you like to proceed with saving the file with the new name?", , MessageBoxButton.YesNo, MessageBoxImage.Asterisk)
                    If result = MessageBoxResult.No Then
                        ValidationClass.DisableGlobalValidation = False
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            ValidationClass.DisableGlobalValidation = False
            Throw
        Finally
            FileClose(FileNumber)
        End Try


        ' Writing starts from an empty writer list. Reading first updates the lug list, then
        ' parses the file so that the LineIO calls below pull values out of it.
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroFileIO.FileIOWriterList.Clear()
        Else    'READ
            FileIOUpdater.LugListUpdate()
            ValretroFileIO.ReadFile(ZalsaDex.FileMgmt.CurrentFileName)
        End If

        Try
            Dim prefix As String = ""
            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                ' The version is only written; on read this entry is not requested.
                ValretroFileIO.LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.CurrentVersionString)
            End If
            ' Units default to ENGLISH when the file has no Units entry.
            ValretroFileIO.LineIO("Units", GlobalVars.UnitsGlobal, "ENGLISH")
            MiscInfo.ProjectInfo.FileIO(prefix)
            FileIO(prefix)
            Chg_MainViewport.FileIO("MAINVIEWPORT_ENTITYCHG_")
            'Checkout
            If Not Valretro_ApplicationInfo.IsValretroMasterUser OrElse HasItems(CheckOut) OrElse ValretroFileIO.ReadOrWrite <> "WRITE" Then
                ' CheckOut is persisted only when writing, so reading never restores it here.
                If CheckOut IsNot Nothing And ValretroFileIO.ReadOrWrite = "WRITE" Then CheckOut.FileIO("CheckOut")
            End If


            TreeViewModel.FileIO()

            If ValretroFileIO.ReadOrWrite = "WRITE" Then
                ' Writes out everything the LineIO calls collected above.
                ValretroFileIO.FileIOWriter(ZalsaDex.FileMgmt.CurrentFileName)
            End If

            ' Refreshes the dependents so the UI reflects what was just read or written.
            UpdateLugSelection()

        Catch ex As Exception
            Throw
        Finally
            FileClose(FileNumber)
            ValidationClass.DisableGlobalValidation = False
        End Try
    End Sub

    ''' <summary>
    ''' Each LineIO call either writes the value or reads it back into the target, depending on
    ''' ValretroFileIO.ReadOrWrite, and falls back to the given default when the key is missing.
    ''' Every key starts with prefix, so several lugs can share one file.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        ' On read, this passes through the SelectedID setter, which selects the matching
        ' configuration.
        ValretroFileIO.LineIO($"{prefix}ID", SelectedID, SelectedID)
        ValretroFileIO.LineIO($"{prefix}Description", Description)
        Fexx.PSI.LineIO($"{prefix}Fexx", 70000)
        If Not PublicConst.IsLiftSys Then
            ValretroFileIO.LineIO($"{prefix}Category", _Category, "B")
            Settings.FileIO(prefix)
            Loads.FileIO(prefix)
            OutPlaneFactor.Places2.LineIO($"{prefix}OutPlaneFactor", 0)
            ' After reading, the configuration is given the freshly read loads.
            SelectedLug.Loads = Loads
        Else
            Debugger.Break() 'Shouldn't be in this code if we have a lift system
        End If
        Shackle.FileIO(prefix) 'The clsshackle routine will verify that it is needed (G2130/S2130
        Material.FileIO($"{prefix}Material.")

        ' Every configuration saves or restores its own inputs, not only the selected one.
        For Each lug As ILugBase In SelectionLugTypes
            lug.FileIO(prefix)
        Next


    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Builds the shackle check table with one row per load and returns empty output when there are
    ''' no loads. Notes and formulas are added below the table.
    ''' </summary>
    Public ReadOnly Property ShackleCapacityCheck(TOCLevel As Integer, Prefix As String) As ClsOutput_Collection
        Get
            If Loads.HasNoItems Then Return New ClsOutput_Collection

            Dim LoadNums As New List(Of Integer)
            Dim FxLoads As New List(Of Double)
            Dim FyLoads As New List(Of Double)
            Dim FzLoads As New List(Of Double)
            Dim InLine As New List(Of Double)
            Dim Side As New List(Of Double)
            Dim Resultant As New List(Of Double)
            Dim InPlaneAngle As New List(Of Double)
            Dim SideLoadRed As New List(Of Double)
            Dim FWLL As New List(Of Double)
            Dim RWLL As New List(Of Double)
            Dim Unity As New List(Of Double)
            Dim InLineNote As String = ""
            Dim OutOfLine As String = ""
            Dim Special As String = ""
            For Each load As ClsPtLoad In Loads
                LoadNums.Add(load.Num)
                FxLoads.Add(load.Fx.Kips.Value)
                FyLoads.Add(load.Fy.Kips.Value)
                FzLoads.Add(load.Fz.Kips.Value)
                Dim Fx As Units.Force = load.Fin
                Dim Fy As Units.Force = load.Fout
                InLine.Add(load.Fin.Kips)
                ' Both note strings are overwritten on each pass, so only the last load's force
                ' descriptions appear in the table notes.
                InLineNote = $"InLine Load = Load acting Perpendicular to Pin: {Fx.Description}"
                Side.Add(load.Fout.Kips)
                OutOfLine = $"Side Load = Load acting Parallel to Pin: {Fy.Description}"
                Resultant.Add(load.Fres.Kips)
                Dim SideReductionLoad = Shackle.SideLoadReduction(InLine.Last, Side.Last)
                ' Angle in degrees: an in-line load of 10 with a side load of 10 gives 45. With a
                ' zero in-line load and a nonzero side load, the division is infinite and Atan
                ' gives 90.
                InPlaneAngle.Add(System.Math.Atan(Side.Last / InLine.Last) * 180 / Math.PI)
                Dim SideLoadReduction As Double = SideReductionLoad.Places3
                ' For either listed model, any positive reduction is raised to 100%. That makes
                ' the reduced limit 0, so the unity ratio for a load with a nonzero resultant
                ' becomes infinite.
                If Shackle.Shackle_Model.In({"G-213/S-213", "G-215/S-215"}) And SideLoadReduction > 0 Then
                    SideLoadReduction = 100
                    Special = $"Shackle {Shackle.Shackle_Model} does not support any side loads"
                End If
                SideLoadRed.Add(SideLoadReduction)
                FWLL.Add(Shackle.FWLL.Kips)
                ' For example, a full limit of 17 kips with a 30% reduction gives 17 × 0.7 = 11.9
                ' kips.
                RWLL.Add(Shackle.FWLL.Kips * (1 - SideLoadRed.Last / 100))
                ' For example, a resultant of 10 kips against 11.9 kips gives 0.840.
                Unity.Add(Resultant.Last / RWLL.Last)
            Next
            ' The title and TOC entry include the prefix, so each lug's table is labeled
            ' separately.
            Dim TableData As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Prefix}Shackle Capacity Check", $"Shackle Capacity Check{Prefix.ColonFront}", , , True, True)
            TableData.Cols.AddInteger(LoadNums, "Load", "Num")
            TableData.Cols.AddDivider(Side.Count)
            TableData.Cols.AddDouble("InLine", "Load", PublicUnits.Unit.Force.Kip_KN, InLine)
            TableData.Cols.AddDouble("Side", "Load", PublicUnits.Unit.Force.Kip_KN, Side)
            TableData.Cols.AddDouble("Resultant", "Load", PublicUnits.Unit.Force.Kip_KN, Resultant)
            TableData.Cols.AddDivider(Side.Count)
            TableData.Cols.AddDouble("Load", "Angle", PublicUnits.Unit.Angular.Degrees.Places2, InPlaneAngle)
            TableData.Cols.AddDouble("Side Load", "Reduction", PublicUnits.Unit.Percentage, SideLoadRed)
            TableData.Cols.AddDivider(Side.Count)
            TableData.Cols.AddDouble("Full Working", "Load Limit", PublicUnits.Unit.Force.Kip_KN, FWLL)
            TableData.Cols.AddDouble("Reduced Working", "Load Limit", PublicUnits.Unit.Force.Kip_KN, RWLL)
            TableData.Cols.AddDivider(Side.Count)
            TableData.Cols.AddDouble("Unity", "Ratio", PublicUnits.Unit.Unity.Places3, Unity)
            TableData.Notes.AddLine(InLineNote)
            TableData.Notes.AddLine(OutOfLine)
            TableData.Notes.AddLine(Special)
            TableData.Notes.AddLine($"Resultant Load = [(Inline Load)^2 + (Side Load)^2]^0.5")
            TableData.Notes.AddLine($"Load Angle = Atan[(Side Load)/(InLine Load)]  {"{"}0 Deg = In-Line Load, 90 Deg = Side Load{"}"}")
            TableData.Notes.AddLine($"Side Load Reduction = Taken from Crosby Catalog recommendation for side load reduction")
            TableData.Notes.AddLine($"Reduced Working Load Limit = Working Load Limit * (1-Side Load Reduction/100)")
            TableData.Notes.AddLine($"Unity Ratio = Resultant Load / Reduced Working Load Limit")
            Return TableData.Output()
        End Get
    End Property

    ''' <summary>
    ''' Returns this same instance, not a copy, so changes through the result also change this lug.
    ''' </summary>
    Function Clone() As ClsLug
        Return Me
    End Function
End Class
