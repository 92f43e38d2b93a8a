' Holds one lifting system: the chosen lift template, its lugs, lift points and cranes, the design
' category and the lug settings. It also drives the system's file input/output, help text, 3D
' drawing and calculation report. A calculation run goes through Calculations and then
' FEAAnalysisAngles, which for each angle in LiftAngleList rebuilds a rigid-body finite-element
' model in FEASetup, loads the centre of gravity with the weight, solves it, and stores crane
' reactions and cable tensions. The per-angle results then become each used lug's loads before the
' report tables and lug checks are written. FEA, StrucRotationAngleDeg and TailPointInches are
' shared state set by that loop and read by the rotate, restraint and equilibrium helpers, so
' those helpers only make sense during it. Only the stack template sweeps 0 to 90 degrees about
' RotationAxis; every other template is analysed at angle 0 alone.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports ZalsaDex
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Templates

<Serializable()> Public Class ClsLiftSys
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "1. Constructors"
    ''' <summary>
    ''' Property initializers, including the seven lift templates and SelectionLiftTypes, have
    ''' already run when this body executes, so the selection can be pointed at the two-point
    ''' single-crane template here. Category is written to the backing field, which skips the
    ''' setter's lug propagation and change notification while Lugs is still empty.
    ''' </summary>
    Public Sub New()
        SelectionLiftTypes.UpdateSelectedItemByKey("Wiz_Lift2_Crane1Point")
        _Category = "B"
        ' An increment of 10 gives the stack lift the angles 0, 10, …, 90 (ten analyses);
        ' non-rotating lifts still analyse only 0.
        Me.LiftAngleIncrement = 10
        Me.RotationAxis = Vector3D.AxisZ
    End Sub

    ''' <summary>
    ''' The collections are emptied in place rather than replaced. Wt becomes 0 (Nothing for a
    ''' Double), so Create_LiftSys stops copying it into the template. Wiz_Selected returns to the
    ''' default template and raises the button and grid updates if a different template was
    ''' selected.
    ''' </summary>
    Public Sub Clear()
        Me.Lugs.Clear()
        Me.LiftPts.Clear()
        Me.Cranes.Clear()
        Me.EntityChg.Clear()
        Me.CheckOut.Clear()
        WtCog.Clear()
        Wt = Nothing
        Wiz_Selected = "Wiz_Lift2_Crane1Point"
    End Sub
#End Region

#Region "2. Variables - Getter/Setter"
    ''' <summary>
    ''' Every lug defined for the system, whether or not a lift point uses it; LugsUsed narrows this
    ''' to the lugs referenced by LiftPts.
    ''' </summary>
    Public Property Lugs As ClsLug_Collection = New ClsLug_Collection
    ''' <summary>
    ''' Each lift point contributes a lift-point joint, one joint per load point and cable members
    ''' to crane points, and receives one LugForces entry per analysed angle.
    ''' </summary>
    Public Property LiftPts As New ClsLiftPtCollection
    ''' <summary>
    ''' Each crane gets one reactions entry per analysed angle in Reactions_Col; FEAAnalysisAngles
    ''' clears these before a new sweep.
    ''' </summary>
    Public Property Cranes As New ClsCrane_Collection
    ''' <summary>
    ''' Weight and centre of gravity; its point becomes the COG joint of the model and its weight is
    ''' the only applied load.
    ''' </summary>
    Public Property WtCog As New ClsWtCog
    Public Property EntityChg As New ClsEntityChange_Collection
    ''' <summary>
    ''' Fallback weight that Create_LiftSys copies into the selected template when that template's
    ''' weight is zero.
    ''' </summary>
    Private Property Wt As Double
    ''' <summary>
    ''' Collects named check values (cable tensions, lug checks and a final "Finished" entry) during
    ''' Calculations; it is cleared at the start of each run.
    ''' </summary>
    Public Property CheckOut As ClsCheckOutput_Collection = New ClsCheckOutput_Collection
#End Region

#Region "3. Lift Tabs"
    ''' <summary>
    ''' Each template is created once with Parent = Me and kept for the object's life. Switching
    ''' templates only moves the selection, so each template keeps its own inputs.
    ''' </summary>
    Public Property Lift2_Crane1Point As New ClsLift_Lift2_Crane1Point With {.Parent = Me}
    Public Property Lift2_Crane1Spreader As New ClsLift_Lift2_Crane1Spreader With {.Parent = Me}
    Public Property Lift2_Crane1Point_Asymmetric As New ClsLift_Lift2_Crane1Point_Assymetric With {.Parent = Me}
    Public Property Lift4_Crane1Point As New ClsLift_Lift4_Crane1Point With {.Parent = Me}
    Public Property Lift4_Crane2Point As New ClsLift_Lift4_Crane2Point With {.Parent = Me}
    Public Property Lift4_Crane2Spreader As New ClsLift_Lift4_Crane2Spreader With {.Parent = Me}
    Public Property Lift_Stack As New ClsLift_Stack With {.Parent = Me}

    ''' <summary>
    ''' Declared after the seven template properties because initializers run in declaration order;
    ''' if it were declared earlier, the From list would hold Nothing entries.
    ''' </summary>
    Public Property SelectionLiftTypes As SelectionBase(Of ILift) = New SelectionBase(Of ILift) From {Lift2_Crane1Point, Lift2_Crane1Spreader, Lift2_Crane1Point_Asymmetric, Lift4_Crane1Point, Lift4_Crane2Point, Lift4_Crane2Spreader, Lift_Stack}

    ''' <summary>
    ''' The selected template is identified by its grid key, e.g. "Wiz_Lift_Stack". This string is
    ''' what the file stores under Config_Selected and what IsRotatingSystem and
    ''' RotateSystemToEquilibrium test.
    ''' </summary>
    Public Property Wiz_Selected As String
        Get
            Return SelectionLiftTypes.CurrentItem.GridSelectItem.Key
        End Get
        Set(value As String)
            ' Only a real change updates the selection and raises notifications, so assigning the
            ' current key again causes no UI refresh.
            If value <> SelectionLiftTypes.CurrentItem.GridSelectItem.Key Then
                Me.SelectionLiftTypes.UpdateSelectedItemByKey(value)
                Me.RaisePropertyChanged(NameOf(Me.LiftTypeButton))
                RaiseGridUpdate()
            End If

        End Set
    End Property
    Public ReadOnly Property SelectedLift As ILift
        Get
            Return Me.SelectionLiftTypes.CurrentItem
        End Get
    End Property

    Public Property Rotation_Pt As Point3D
    Private _RotationAxis As Vector3D
    ''' <summary>
    ''' Non-rotating templates always get the global Z axis, whatever was stored; the stored axis
    ''' matters only for the stack lift, in Rotate, the restraint helpers and LiftPts.MaxDim.
    ''' </summary>
    Public Property RotationAxis() As Vector3D
        Get
            If Not IsRotatingSystem() Then
                Return Vector3D.AxisZ
            End If
            Return _RotationAxis
        End Get
        Set(ByVal value As Vector3D)
            _RotationAxis = value
        End Set
    End Property
    Public ReadOnly Property IsRotatingSystem As Boolean
        Get
            ' Reads the selection of the application-wide MainMenuGlobal.LiftSys, not of Me, so
            ' the answer follows whichever lifting system is held there.
            Return MainMenuGlobal.LiftSys?.Wiz_Selected.In({"Wiz_Lift_Stack"})
        End Get
    End Property

    Private Const LiftAngleStart As Double = 0
    ''' <summary>
    ''' Upper bound of the angle sweep: 90 for the stack lift and 0 otherwise, so non-rotating lifts
    ''' get a single analysis at angle 0.
    ''' </summary>
    Private ReadOnly Property LiftAngleEnd As Double
        Get
            Return If(IsRotatingSystem, 90, 0)
        End Get
    End Property
    Private _LiftAngleIncrement
    Public Property LiftAngleIncrement As Double
        Get
            Return _LiftAngleIncrement
        End Get
        Set(value As Double)
            _LiftAngleIncrement = value
        End Set
    End Property
    ''' <summary>
    ''' Maps an angle to its step in the sweep by truncation; with an increment of 10, angle 35
    ''' gives Int(3.5) = 3 and angle 90 gives 9.
    ''' </summary>
    Public Function LiftIndex(angle As Double) As Integer
        Return Int((angle - LiftAngleStart) / LiftAngleIncrement)
    End Function
    ''' <summary>
    ''' Builds the sweep from LiftAngleStart towards LiftAngleEnd in steps of LiftAngleIncrement,
    ''' including the end when a step lands on it. A zero increment yields just {0}, so the loop
    ''' cannot run forever. A negative increment walks downwards: with an end of 90 the first test 0
    ''' &gt;= 90 fails and the list is empty, while with an end of 0 the result is {0}.
    ''' </summary>
    Public ReadOnly Property LiftAngleList As List(Of Double)
        Get
            Dim Out As New List(Of Double)
            If LiftAngleIncrement.IsZero() Then
                Out.Add(0)
            Else
                Dim At As Double = LiftAngleEnd

                Dim Inc As Double = LiftAngleIncrement
                Dim x As Double = LiftAngleStart
                Dim bIncreasing As Boolean = Inc >= 0
                ' Example: an increment of 25 with an end of 90 gives 0, 25, 50, 75; the next
                ' value, 100, exceeds 90, so 90 itself is not analysed.
                Do While If(bIncreasing, x <= At, x >= At)
                    Out.Add(x)
                    x += Inc
                Loop
            End If
            Return Out
        End Get
    End Property
    ''' <summary>
    ''' Caption of the lift-type button; it falls back to "Select Lift" when the selected template
    ''' has no text.
    ''' </summary>
    Public ReadOnly Property LiftTypeButton As String
        Get
            If Not IsBlank(SelectedLift.GridSelectItem.Text) Then Return SelectedLift.GridSelectItem.Text
            Return "Select Lift"
        End Get
    End Property

    ''' <summary>
    ''' ClickMethod wires the button to LiftTypeClick, which opens the template picker over
    ''' SelectionLiftTypes.
    ''' </summary>
    Public Property LiftTypeUI As UIButton = New UIButton(Me, NameOf(LiftTypeButton), "Lift Type", "Select the Lift Type that most closely matches that situation which you are attempting to design or analyze.", "LiftTypeUI") With {
        .Description = "Select the Lift Type",
        .Col0Color = Brushes.LightSeaGreen,
        .ClickMethod = AddressOf LiftTypeClick
    }
    Private Sub LiftTypeClick()
        ' Only an accepted dialog triggers revalidation and redraw; cancelling leaves everything
        ' untouched.
        If SelectGridWindow.Edit(SelectionLiftTypes, "Lift Types", FileMgmt.LiftForm) Then
            UpdateLugSelection()
        End If
    End Sub
    ''' <summary>
    ''' Validation runs first, then the button, grid and 3D model are told to refresh, so the
    ''' refreshed views see the validated state.
    ''' </summary>
    Public Sub UpdateLugSelection()
        Validate()
        RaisePropertyChanged(NameOf(LiftTypeButton))
        RaiseGridUpdate()
        RaiseModelUpdated()
    End Sub

#End Region

#Region "4. Lug Type (Category)"

    ''' <summary>
    ''' Tooltip for the category drop-down; HelpLiftMenu reuses it as the Category help text through
    ''' CategoryUI.ToolTip.
    ''' </summary>
    Private ReadOnly TTText = "Category A Is used when magnitude and variation Of loads are predictable And the environmental conditions are accurately defined Or Not severe. Although BTH-1 doesn't use impact factors, this would be comparable to an impact factor of 1.5 if the impact factor approach were being used." & Environment.NewLine & "Category B (Default) Designated When the magnitude And variation Of the loads applied are Not predictable, And the loading And environmental conditions are severe or  Not accurately defined. Although BTH-1 doesn't use impact factors, this would be comparable to an impact factor of 2.0 if the impact factor approach were being used." & Environment.NewLine & "Category C Designated for the design of special-application lifting devices"
    ''' <summary>
    ''' The categories that CategoryUI offers through BindItemSource = DDList.
    ''' </summary>
    Private _DDList As IEnumerable(Of String) = {"A", "B", "C"}
    Public ReadOnly Property DDList As IEnumerable(Of String)
        Get
            Return _DDList
        End Get
    End Property

    Protected _Category As String
    ''' <summary>
    ''' Setting the system category pushes it to every current lug whose category differs, so those
    ''' lugs share the system's design category; lugs added later are not reached by this setter.
    ''' </summary>
    Public Property Category As String
        Get
            Return _Category
        End Get
        Set(value As String)
            _Category = value
            For Each CurrentLug In Lugs.Where(Function(x) x.Category <> value)
                CurrentLug.Category = value
            Next
            RaisePropertyChanged(NameOf(Category))
        End Set
    End Property
    Public Property CategoryUI As UIDropDown = New UIDropDown(Me, NameOf(Category), "Category", TTText, "CategoryUI") With {
        .Description = "Design Category",
        .BindItemSource = NameOf(DDList),
        .Col0Color = Brushes.LightYellow
    }
#End Region

#Region "5. Lug Settings"
    ''' <summary>
    ''' One settings object for the whole system; its Description is the text SettingsUI shows.
    ''' </summary>
    Public Property Settings As New ClsLugSettings
    Public ReadOnly Property SettingsDesc As String
        Get
            Return Settings.Description
        End Get
    End Property
    Public Property SettingsUI As New UIButton(Me, NameOf(SettingsDesc), "Settings", "Click to change settings for the lug analysis. These settings will apply to all lugs within this lifting system.", "SettingsUI") With {
        .Description = "Settings",
        .ClickMethod = AddressOf SettingsClick,
        .Col0Color = Brushes.LightBlue
        }
    Private Sub SettingsClick()
        ' When the edit is accepted, the button caption is refreshed and the system revalidated; a
        ' cancelled edit does neither.
        If WPFUserInput.Edit(Me.Settings, "Lug Settings", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, FileMgmt.LiftForm) Then
            RaisePropertyChanged(NameOf(Me.SettingsDesc))
            Validate()
        End If
    End Sub
#End Region

#Region "IUserInput"
    ''' <summary>
    ''' The three inputs of the lifting tab, in display order: lift type, category, settings.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {LiftTypeUI, CategoryUI, SettingsUI}
        End Get
    End Property
#End Region

#Region "Generate Output"
    ''' <summary>
    ''' Help for the lifting tab is the selected template's help, so it changes with Wiz_Selected.
    ''' </summary>
    Public Overloads ReadOnly Property Help(Optional ByVal TOCLevel As Integer = Nothing, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return Me.SelectedLift.Help(TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Assembles the full application help: general sections from the shared help library, the
    ''' graphics panel, then the selection, lift and lug menu sections, and shows the result in the
    ''' help viewer.
    ''' </summary>
    Public Sub DisplayHelp()
        Dim Output As New ClsOutput_Collection
        Output.Add(ZalsaDex.Help.HelpApplication)

        Output.AddHdr(1, "Demo Limitations", "Demo Limitations", "", "NEUTRAL", HorizontalAlignment.Left)
        Output.AddURL("When in Demo mode the Following Limitations will be Applied: ", "https://support.example/solutions/articles/43000500987", "Click to View Limitations", Nothing, HorizontalAlignment.Left)
        Output.AddBlank()

        Output.AddHdr(0, "Menu Controls", "Menu Controls", "Common controls for Lifting Menu and Lifting Lug Menu", "NEUTRAL", HorizontalAlignment.Left)
        Output.AddBlank()
        Output.AddLineMulti("The Lifting Menu and Lifting Lug menu's are laid out very similar.  The menu across the top, toolbar and graphics are the same, and so this is a common help section that covers these common controls. ", Align:=HorizontalAlignment.Left)
        Output.Add(ZalsaDex.Help.HelpFileMenu(1))
        Output.Add(ZalsaDex.Help.HelpMenu(1))
        Output.AddHdr(1, "Units", "Units", "", 0, HorizontalAlignment.Center)
        Output.AddBlank()
        Output.AddLineMulti("Select the units as either Imperial (English) or Metric.  When the units are toggled, the graphics and all inputs are automatically toggled to the units selected.", Align:=HorizontalAlignment.Left)
        Output.AddBlank()
        Output.AddVideo("bF1ja-m5f0w")
        Output.AddBlank()
        Output.Add(ZalsaDex.Help.HelpToolBoxAll(1))


        Output.AddHdr(1, "3D Graphics Panel", "3D Graphics Panel", HeaderTextHorizontalAlignment:=HorizontalAlignment.Center)
        Output.AddImage("PanelStack", 100, HorizontalAlignment.Left)
        Output.AddLineMulti("The panel on the right side of the screen is used to control the 3D Graphics and at the bottom of the panel is an option to Perform Analysis.", Align:=HorizontalAlignment.Left)
        Output.AddBlank()
        Output.Add(ZalsaDex.Help.HelpEyeshotStackPanel(2))
        Output.AddBlank()

        Output.AddHdr(1, "Exit to Menu", "Exit to Menu", "", "NEUTRAL", HorizontalAlignment.Left)
        Output.AddLineMulti("Exit from current menu and return to the main Selection Menu", Align:=HorizontalAlignment.Left)
        Output.AddBlank()

        Output.AddHdr(1, "Perform Analysis", "Perform Analysis", "", "NEUTRAL", HorizontalAlignment.Left)
        Output.AddLineMulti("Perform an analysis of the current lifting system and selected lifting lugs (if applicable).  If there are errors in the current inputs then this button will be red and disabled until those errors are addressed.", Align:=HorizontalAlignment.Left)
        Output.AddBlank()

        ' The selection, lift and lug menu sections are built at TOC level 0, their default.
        Output.Add(HelpSelectionMenu())
        Output.Add(HelpLiftMenu())
        Output.Add(HelpLugMenu)

        WPFOutput.ViewHelp(NameOf(QualaTia), Output.With)
    End Sub
    ''' <summary>
    ''' TOClevel defaults to 0 (Nothing for an Integer), so the sub-headings here land at level 1.
    ''' </summary>
    Public ReadOnly Property HelpSelectionMenu(Optional ByVal TOClevel As Integer = Nothing) As ClsOutput_Collection
        Get
            ' Shared by the "Open (Selection Menu)" and "Open Lift or Lug File" sections, so both
            ' show identical text.
            Dim FileMenu_Open As String = "This option allows the user to read in either type of file that is recognized by QualaTia, a lift (*.lft) or a lug (*.lug) file.  A lift file (*.lft) is one that is used to defined a Lifting System, while a Lug file (*.lug) is one that is used to define a single lifting lug."
            Dim Output As New ClsOutput_Collection
            Output.AddHdr(TOClevel, "Selection Menu", "Selection Menu", "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()
            Output.AddLineMulti("The first menu that is launched when the application starts is the 'Selection Menu', which is shown below. On the selection menu the user selects which type of analysis is being performed.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddImage("SelectionMenu", 500, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "File Menu (Selection Menu)", "File Menu (Selection Menu)", "File Menu for the Selection Menu", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Open (Selection Menu)", "Open (Selection Menu)", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
            Output.AddLineMulti(FileMenu_Open, Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Recent Lift Files", "Recent Lift Files", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
            Output.AddLineMulti("Shows a list of the most recently utilized Lifting System Files.  Clicking a file will open the Lifting System file and launch the Lifting System menu.  Pleases note that if the file is renamed or relocated, then it will not be found when the link is clicked.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Recent Lug Files", "Recent Lug Files", "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue)
            Output.AddLineMulti("Shows a list of the most recently utilized Lifting Lug Files.  Clicking a file will open the Lifting Lug file and launch the Lifting Lug Menu.  Pleases note that if the file is renamed or relocated, then it will not be found when the link is clicked.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Lifting System", "Lifting System", "Only Available with a Pro License", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("Use the 'Lifting System' option when the designer wants to analyze an entire lifting system.  Some common templates are provided for lifting systems and when selected the application will calculate the forces acting on each cable within the lifting system.  These forces are then used to design the lifting lug at each point within the system. ", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Import a ValretroStack File", "Import a ValretroStack File", "Only Available with a Pro License", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("Valretro has developed an application called 'ValretroStack', which is used to design and analyze steel stacks/chimneys.  ValretroStack will perform some lifting analysis of the stack as a whole, it will calculate the bending and axial stress in the stack itself due to a two point lift; however, in order to design the actual lifting points then QualaTia would need to be utilized. This import option will open a ValretroStack input file (*.stk) and import the parameters that can be utilized in order to get started with the QualaTia analysis.  Please note that the designer doesn't need to import a ValretroStack file in order to design lifting components for a stack in QualaTia; however, this option is intended to make the process a little faster and smoother since it utilizes some of the work that has already been determined in ValretroStack.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Lifting Lug", "Lifting Lug", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("The lifting lug option is used when the user wants to design a single lifting lug.  In this case the user will manually enter the load(s) which are to be considered in the lifting lug design.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 1, "Open Lift or Lug File", "Open Lift or Lug File", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti(FileMenu_Open, Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Return Output.With
        End Get
    End Property
    Public ReadOnly Property HelpLiftMenu(Optional ByVal TOClevel As Integer = Nothing) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddHdr(TOClevel, "Lifting System Menu", "Lifting System Menu", "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()
            Output.AddLineMulti("The Lifting System menu is where a user will specify all of the parameters necessary to analyze the Lifting System. Here the user can specify the parameters of the lifting system itself, and also select the lugs that will be used within that lifting system.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddImage("LiftMenu", 550, HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddHdr(TOClevel + 1, "Lifting Tab", "Lifting Tab", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("The left middle of the screen is the region where the user enters data.  There are tabs at the top of this panel, and one is the 'Lifting Tab'.  The Lifting tab is where the user selects the type of lifting system and enter all associated parameters.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 2, "Lift Type", "Lift Type", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("Select from the available lifting types that most closely matches the situation which is being analyzed. If none of the available types are good fits for the situation being modeled, then the user will need to determine the forces acting on the lug manually (Not using the Lifting System option) and then analyze the Lifting Lug using the lifting Lug menu and entering loads manually.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddImage("LiftTypes", 550, HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddHdr(TOClevel + 2, "Category", "Design Category", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti(CategoryUI.ToolTip, Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            ' One section per template, each built from the template's own inputs by
            ' HelpBuilder.Standard, with its image keyed by the template's grid key.
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift2_Crane1Point, Lift2_Crane1Point.GridSelectItem.Text, Lift2_Crane1Point.GridSelectItem.ToolTip, "Wiz_Lift2_Crane1Point"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift2_Crane1Point_Asymmetric, Lift2_Crane1Point_Asymmetric.GridSelectItem.Text, Lift2_Crane1Point_Asymmetric.GridSelectItem.ToolTip, "Wiz_Lift2_Crane1Point_Assymetric"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift2_Crane1Spreader, Lift2_Crane1Spreader.GridSelectItem.Text, Lift2_Crane1Spreader.GridSelectItem.ToolTip, "Wiz_Lift2_Crane1Spreader"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift4_Crane1Point, Lift4_Crane1Point.GridSelectItem.Text, Lift4_Crane1Point.GridSelectItem.ToolTip, "Wiz_Lift4_Crane1Point"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift4_Crane2Point, Lift4_Crane2Point.GridSelectItem.Text, Lift4_Crane2Point.GridSelectItem.ToolTip, "Wiz_Lift4_Crane2Point"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift4_Crane2Spreader, Lift4_Crane2Spreader.GridSelectItem.Text, Lift4_Crane2Spreader.GridSelectItem.ToolTip, "Wiz_Lift4_Crane2Spreader"))
            Output.AddRange(HelpLiftSystem(TOClevel + 2, Lift_Stack, Lift_Stack.GridSelectItem.Text, Lift_Stack.GridSelectItem.ToolTip, "Wiz_Lift_Stack"))

            Dim OutputLugTab As New ClsOutput_Collection
            OutputLugTab.AddLineMulti("The left middle of the screen is the region where the user enters data.  There are tabs at the top of this panel, and one is the 'Lugs Tab'.  The Lugs tab is where the user selects the types of lugs that are going to be used in the lifting system.  There isn't a limit to the number of lugs that can be defined, but all lugs do not necessarily have to be used in the current lifting system.", Align:=HorizontalAlignment.Left)
            OutputLugTab.AddBlank()
            OutputLugTab.AddImage("LiftMenu1", 550, HorizontalAlignment.Left)
            OutputLugTab.AddBlank()
            ' IsLiftSysUI is a global switch. It is saved, forced True while the lug inputs are
            ' turned into help, and then put back, so the lugs tab help is built in lift-system
            ' mode.
            Dim iu As Boolean = PublicConst.IsLiftSysUI
            PublicConst.IsLiftSysUI = True
            Output.AddRange(HelpBuilder.Standard(EyeshotLug.Lug.UserInput, "Lugs Tab", "Lugs Tab", "", "", OutputLugTab, TOClevel + 1, HorizontalAlignment.Center))
            PublicConst.IsLiftSysUI = iu

            Return Output.With
        End Get
    End Property
    ''' <summary>
    ''' Wraps a description and one image into the body that HelpBuilder.Standard places under the
    ''' heading TOCDescription, together with Class1's inputs.
    ''' </summary>
    Private Function HelpLiftSystem(ByVal TOClevel As Integer, ByVal Class1 As IUserInput, ByVal TOCDescription As String, ByVal Description As String, ByVal ImageString As String) As ClsOutput_Collection
        Dim O As New ClsOutput_Collection
        O.AddBlank()
        O.AddLineMulti(Description, Align:=HorizontalAlignment.Left)
        O.AddBlank()
        O.AddImage(ImageString, 350, HorizontalAlignment.Left)
        Return HelpBuilder.Standard(Class1, TOCDescription, TOCDescription, "", "", O.With, TOClevel, HorizontalAlignment.Center)
    End Function
    ''' <summary>
    ''' Multi-image variant: each image is preceded by the description at the same position, found
    ''' with IndexOf; e.g. {"Key_Lug_IBeam_Lapped", "Key_Lug_Plate_Parallel_Bolted"} pairs with
    ''' {"Welded Lug", "Bolted Lug"}. ImageDescriptions must be at least as long as ImageStrings,
    ''' and a repeated image key reuses the description of its first occurrence.
    ''' </summary>
    Private Function HelpLiftSystem(ByVal TOClevel As Integer, ByVal Class1 As IUserInput, ByVal TOCDescription As String, ByVal Description As String, ByVal ImageStrings As List(Of String), ByVal ImageDescriptions As List(Of String)) As ClsOutput_Collection
        Dim O As New ClsOutput_Collection
        O.AddBlank()
        O.AddLineMulti(Description, Align:=HorizontalAlignment.Left)
        O.AddBlank()
        For Each ImageString In ImageStrings
            O.AddLineMulti(ImageDescriptions.Item(ImageStrings.IndexOf(ImageString)), Align:=HorizontalAlignment.Left)
            O.AddImage(ImageString, 350, HorizontalAlignment.Left)
        Next
        Return HelpBuilder.Standard(Class1, TOCDescription, TOCDescription, "", "", O.With, TOClevel, HorizontalAlignment.Center)
    End Function

    ''' <summary>
    ''' Builds the lug menu help: the lug design inputs rendered with IsLiftSysUI False, then one
    ''' section per lug configuration.
    ''' </summary>
    Public ReadOnly Property HelpLugMenu(Optional ByVal TOClevel As Integer = Nothing) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            Output.AddHdr(TOClevel, "Lifting Lug Menu", "Lifting Lug Menu", "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()
            Output.AddLineMulti("The Lifting Lug menu is where a user will specify all of the parameters necessary to analyze the Lifting Lug. ", Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddImage("LugMenu", 500, HorizontalAlignment.Left)
            Output.AddBlank()

            Dim CLCPT As ClsOutput_Collection
            CLCPT = New ClsOutput_Collection
            CLCPT.AddBlank()
            ' Same save, force and restore pattern as HelpLiftMenu, but forced False so the inputs
            ' appear as they do in the standalone lug menu.
            Dim iu As Boolean = PublicConst.IsLiftSysUI
            PublicConst.IsLiftSysUI = False
            Output.AddRange(HelpBuilder.Standard(EyeshotLug.Lug.UserInput, "Design Inputs", "Design Inputs", "", "", CLCPT, TOClevel + 1, HorizontalAlignment.Center))
            PublicConst.IsLiftSysUI = iu

            Output.AddHdr(TOClevel + 1, "Lug Types", "Lug Types", "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("Choose from the following Lug types.", Align:=HorizontalAlignment.Left)
            Output.AddBlank()
            Output.AddImage("LugTypes", 550, HorizontalAlignment.Left)
            Output.AddBlank()


            ' Each configuration is created only to read its grid text, tooltip and inputs for the
            ' help; these instances are not kept.
            Dim CVer As New ClsConfig_CylVer
            Output.AddRange(HelpLiftSystem(TOClevel + 2, CVer, CVer.GridSelectItem.Text, CVer.GridSelectItem.ToolTip, "Key_Lug_Cylinder_Vertical"))

            ' The longitudinal cylinder configuration has six variants, so its section is built by
            ' hand with one sub-heading and image per variant, and its inputs are appended through
            ' HelpBuilder.Body instead of HelpLiftSystem.
            Dim cle As ClsConfig_CylLong = New ClsConfig_CylLong
            Output.AddHdr(TOClevel + 2, cle.GridSelectItem.Text, cle.GridSelectItem.Text, "", "NEUTRAL", HorizontalAlignment.Center)
            Output.AddBlank()
            Output.AddLineMulti(cle.GridSelectItem.ToolTip, Align:=HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Single Lug with Stiffening Rings:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A single lug that is on top of the cylinder and has a stiffening ring above and below the lug.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Ring_Single", 350, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Single Lug with Partial Stiffeners:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A single lug that is on top of the cylinder and has a partial stiffener above and below the lug.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Partial_Single", 350, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Pair of Radial Lugs with Partial Stiffeners:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A pair of radial lugs that are offset from the center line of the cylinder and have partial stiffeners above and below the lugs.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Partial_Radial", 350, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Pair of Non-Radial (Tangential) Lugs with Partial Stiffeners:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A pair of non-radial (Tangential) lugs that are offset from the center line of the cylinder and have partial stiffeners above and below the lugs.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Partial_Tangential", 350, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Pair of Radial Lugs with Stiffening Rings:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A pair of radial lugs that are offset from the center line of the cylinder and have stiffening rings above and below the lugs.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Ring_Radial", 350, HorizontalAlignment.Left)
            Output.AddBlank()

            Output.AddHdr(TOClevel + 3, "Pair of Non-Radial (Tangential) Lugs with Stiffening Rings:", Nothing, "", "NEUTRAL", HorizontalAlignment.Left)
            Output.AddLineMulti("A pair of non-radial (Tangential) lugs that are offset from the center line of the cylinder and have stiffening rings above and below the lugs.", Align:=HorizontalAlignment.Left)
            Output.AddImage("Key_Lug_Cylinder_Longitudinal_Ring_Tangential", 350, HorizontalAlignment.Left)

            Output.AddRange(HelpBuilder.Body(New ClsOutput_Collection, cle.UIEntries))
            Output.AddBlank()

            Dim cct As New ClsConfig_CylTran
            Output.AddRange(HelpLiftSystem(TOClevel + 2, cct, cct.GridSelectItem.Text, cct.GridSelectItem.ToolTip, "Key_Lug_Cylinder_Transverse"))
            Dim IP As New ClsConfig_IBeamPar
            Output.AddRange(HelpLiftSystem(TOClevel + 2, IP, IP.GridSelectItem.Text, IP.GridSelectItem.ToolTip, "Key_Lug_IBeam_Parallel"))
            Dim ipl As New ClsConfig_IBeamParLap
            Output.AddRange(HelpLiftSystem(TOClevel + 2, ipl, ipl.GridSelectItem.Text, ipl.GridSelectItem.ToolTip,
                                           New List(Of String) From {"Key_Lug_IBeam_Lapped", "Key_Lug_Plate_Parallel_Bolted"},
                                           New List(Of String) From {"Welded Lug", "Bolted Lug"}))
            Dim ibt As New ClsConfig_IBeamTran
            Output.AddRange(HelpLiftSystem(TOClevel + 2, ibt, ibt.GridSelectItem.Text, ibt.GridSelectItem.ToolTip, "Key_Lug_IBeam_Transverse"))
            Dim ibe As New ClsConfig_IBeamEnd
            Output.AddRange(HelpLiftSystem(TOClevel + 2, ibe, ibe.GridSelectItem.Text, ibe.GridSelectItem.ToolTip,
                                           New List(Of String) From {"Key_Lug_IBeam_End", "Key_Lug_Plate_Parallel_Bolted"},
                                           New List(Of String) From {"Welded Lug", "Bolted Lug"}))
            Dim CHP As New ClsConfig_Chan
            Output.AddRange(HelpLiftSystem(TOClevel + 2, CHP, CHP.GridSelectItem.Text, CHP.GridSelectItem.ToolTip,
                                           New List(Of String) From {"Key_Lug_Channel_Web", "Key_Lug_Plate_Parallel_Bolted"},
                                           New List(Of String) From {"Welded Lug", "Bolted Lug"}))
            Dim che As New ClsConfig_ChanEnd
            Output.AddRange(HelpLiftSystem(TOClevel + 2, che, che.GridSelectItem.Text, che.GridSelectItem.ToolTip,
                                           New List(Of String) From {"Key_Lug_Channel_End", "Key_Lug_Plate_Parallel_Bolted"},
                                           New List(Of String) From {"Welded Lug", "Bolted Lug"}))
            Dim pp As New ClsConfig_PltPar
            Output.AddRange(HelpLiftSystem(TOClevel + 2, pp, pp.GridSelectItem.Text, pp.GridSelectItem.ToolTip,
                                           New List(Of String) From {"Key_Lug_Plate_Parallel", "Key_Lug_Plate_Parallel_Bolted"},
                                           New List(Of String) From {"Welded Lug", "Bolted Lug"}))
            Dim pper As New ClsConfig_PltPer
            Output.AddRange(HelpLiftSystem(TOClevel + 2, pper, pper.GridSelectItem.Text, pper.GridSelectItem.ToolTip, "Key_Lug_Plate_Perpendicular"))
            Dim CS As New ClsConfig_Stub
            Output.AddRange(HelpLiftSystem(TOClevel + 2, CS, CS.GridSelectItem.Text, CS.GridSelectItem.ToolTip, "Key_Lug_Cylinder_Stub"))
            Dim CT As New ClsConfig_Trun
            Output.AddRange(HelpLiftSystem(TOClevel + 2, CT, CT.GridSelectItem.Text, CT.GridSelectItem.ToolTip, "Key_Lug_Cylinder_Trunnion"))

            Return Output.With
        End Get
    End Property
#End Region

#Region "Create_LiftSys, IO, Eyeshot, and STAAD - Push/Pull Public help relevant data to List of Type"
    ''' <summary>
    ''' Copies the fallback weight into the selected template only when the template's weight is
    ''' below 0.01 lb and Wt is not about zero, then hands the build to the template.
    ''' </summary>
    Public Sub Create_LiftSys()
        If SelectedLift Is Nothing Then Exit Sub
        If SelectedLift.Wt.Lb.IsZero(0.01) AndAlso Not Wt.IsZero(0.0001) Then SelectedLift.Wt.Lb.Value = Wt
        SelectedLift.Create_LiftSys()
    End Sub

    ''' <summary>
    ''' ReadOrWrite1 is "WRITE" for saving; any other value is handled as a read, and the final
    ''' validation checks for "READ". Global validation stays off for the whole exchange and is
    ''' switched back on in the last Finally, even when an exception escapes.
    ''' </summary>
    Public Sub FileIOTop(ByVal ReadOrWrite1 As String)
        ValidationClass.DisableGlobalValidation = True

        ValretroFileIO.ReadOrWrite = ReadOrWrite1
        Dim Version As String = ""
        Dim FileNum As Integer
        Try
            ' For reads, the file is opened and its first two fields, a version string and a build
            ' string, are read. Any error in this block is swallowed, so a malformed header does
            ' not stop the read.
            If ValretroFileIO.ReadOrWrite <> "WRITE" Then
                FileNum = FreeFile()
                FileOpen(FileNum, ZalsaDex.FileMgmt.CurrentFileName, OpenMode.Input, OpenAccess.Read)
                Seek(FileNum, 1)
                Dim BuildDate As String = ""
                FileSystem.Input(FileNum, Version)
                FileSystem.Input(FileNum, BuildDate)

                Version = Trim(UCase(Version))
                If Not Version.Contains("VERSION") Or BuildDate >= "1.0.0.0" Then
                    FileClose(FileNum)
                End If
            End If
        Catch ex As Exception
        Finally
            ' The header handle is closed here, before ValretroFileIO.ReadFile opens the same file
            ' again.
            FileClose(FileNum)
        End Try


        ' Writes start from an empty writer list that the keyed calls below fill. Reads first run
        ' FileIOUpdater.LiftListUpdate and then load the file before those keyed calls run.
        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroFileIO.FileIOWriterList.Clear()
        Else

            FileIOUpdater.LiftListUpdate()
            ValretroFileIO.ReadFile(ZalsaDex.FileMgmt.CurrentFileName, True)
        End If

        Try
            Dim Loc As String = ""

            ' One keyed sequence serves both directions, selected by ValretroFileIO.ReadOrWrite.
            ' Keep Config_Selected ahead of SelectedLift.FileIO, because SelectedLift is whatever
            ' Wiz_Selected names when that later line runs.
            ValretroFileIO.LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.CurrentVersionString, "")
            ValretroFileIO.LineIO("Units", GlobalVars.UnitsGlobal, "ENGLISH")
            ValretroFileIO.LineIO("Config_Selected", Wiz_Selected, "Wiz_Lift2_Crane1Point")
            MiscInfo.ProjectInfo.FileIO(Loc)
            ValretroFileIO.LineIO(Loc & "Category", Category, "B")
            Me.Settings.FileIO(Loc)
            ' Settings may have changed during a read, so the settings caption is refreshed here.
            RaisePropertyChanged(NameOf(SettingsDesc))

            ' Loc is the empty key prefix passed to every nested FileIO call.
            Me.Lugs.FileIO(Loc)
            Me.SelectedLift.FileIO(Loc)
            Me.LiftPts.FileIO(Loc)

            ' Entity changes use their own key prefix instead of Loc.
            EntityChg.FileIO("LIFTSYS_ENTITYCHG_")
            ' CheckOut is only ever written, never read back, and for a master user only when it
            ' holds items.
            If Not Valretro_ApplicationInfo.IsValretroMasterUser OrElse CheckOut.HasItems OrElse ValretroFileIO.ReadOrWrite <> "WRITE" Then
                If CheckOut IsNot Nothing And ValretroFileIO.ReadOrWrite = "WRITE" Then CheckOut.FileIO(Loc)
            End If
            TreeViewModel.FileIO()
            ' For writes, nothing reaches the disk until this call writes the collected lines to
            ' CurrentFileName.
            If ValretroFileIO.ReadOrWrite = "WRITE" Then ValretroFileIO.FileIOWriter(ZalsaDex.FileMgmt.CurrentFileName)

            ' The lift is rebuilt after every read or write so the model matches the inputs just
            ' exchanged.
            Create_LiftSys()

        Catch ex As Exception
            Throw
        Finally
            FileClose(FileNum)
            ValidationClass.DisableGlobalValidation = False
        End Try

        ' A full validation pass follows a read, except during batch processing.
        If ValretroFileIO.ReadOrWrite = "READ" AndAlso BatchTools.IsBatchProcess = False Then
            ValidationClass.ValidateMaster(New IValidation() {Me})
        End If
    End Sub


    ''' <summary>
    ''' Builds the 3D view. The weight/COG symbol is sized from the lift points' extent at the
    ''' selected angle. Then, for each lift point, come the crane restraint lines (goldenrod, tagged
    ''' "Cable"), the cables and the lift-point dimensions, followed by the template's dimensions.
    ''' An error stops adding entities; what was added so far is still returned, and the error is
    ''' shown to master users and logged for everyone else.
    ''' </summary>
    Public Function Entities(ByVal TextSize As Double) As EyeshotItems
        Dim out As New EyeshotItems()
        Try
            ' TailPointInches is the pivot left by the last FEAAnalysisAngles run.
            out.EntityList.AddRange(MainMenuGlobal.LiftSys.WtCog.Entities(LiftPts.MaxDim(PublicConst.Selected_Angle, RotationAxis, TailPointInches, Me)).EntityList)

            ' BEGIN_TAG(LINEE_LIFT_CABLES)
            For Each lp In LiftPts
                WPFEyeShot.AddRange(out.EntityList, lp.EntitiesCraneRestraint(), "Cable", Colors.Goldenrod)
                out.EntityList.AddRange(lp.EntitiesLiftCables(), "Cable")
                out.EntityList.AddRange(lp.EntitiesLiftPoint(), "Dimensions")
            Next
            ' END_TAG(LINEE_LIFT_CABLES)

            out.EntityList.AddRange(SelectedLift.Entities_Dimensions(3), "Dimensions")
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                WPFError.ShowMessage(ex)
            Else
                ValretroLog.ValretroLogAppend($"Error drawing lift:{vbNewLine}{ex.Message}", False)
            End If
        End Try

        Return out
    End Function

#End Region

#Region "STAAD.Pro Output"
    ''' <summary>
    ''' Writes a text analysis deck for the solved model FEA: header, joints, members, constants,
    ''' properties, supports, the dead load case, the analysis command and parameters. It then saves
    ''' the deck beside the current file and returns the same text. Units switch between lb-ft and
    ''' lb-in blocks, so each value must be formatted in the units of the block it sits in.
    ''' </summary>
    Private Function StaadPro_Geometry(ByVal FEA As ClsRisFEA, ByVal Rotation_Angle As Double, ByVal Rotation_Vector As Vector3D, ByVal Rotation_Pt As Point3D, ByVal JtNumCOG As Integer) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        ' Rotating systems tag the file name with the angle, so each angle gets its own file.
        Dim Angle As String = If(IsRotatingSystem(), $"_{Rotation_Angle}", "")
        Dim FileNameStaad As String
        FileNameStaad = ZalsaDex.FileMgmt.CurrentFileName
        If FileNameStaad = "" Then FileNameStaad = "Temp.lug"
        ' Drops the four-character extension and appends the angle tag and the fixed suffix:
        ' "job.lft" at 30° gives a name beginning "job_30", and with no current file "Temp.lug" is
        ' used as the base.
        FileNameStaad = Left(FileNameStaad, Len(FileNameStaad) - 4) & Angle & "_STAADPRO.std"
        Dim Joints As ClsJoint_Collection = FEA.Joints
        Dim Members As ClsMemb_Collection = FEA.Members
        Dim Restraints As ClsJointRestraint_Collection = FEA.Restraints
        Out.AddHdr(0, "STAAD SPACE", "STAAD SPACE", "", "NEUTRAL", HorizontalAlignment.Center)
        Out.AddLine("INPUT WIDTH 72")
        Out.Add(StaadPro_Units_lbft_kgm())
        Out.AddBlank()

        Out.AddLine("JOINT COORDINATES")
        Dim JtNumList As List(Of Integer) = New List(Of Integer)
        Dim JX As List(Of Object) = New List(Of Object)
        Dim JY As List(Of Object) = New List(Of Object)
        Dim JZ As List(Of Object) = New List(Of Object)
        ' Joint numbers and coordinates go into parallel lists, and the table writer lines them up
        ' by position.
        For J As Integer = 0 To Joints.Count - 1
            Dim jt As ClsJoint = Joints(J)
            JtNumList.Add(jt.Num)
            JX.Add(jt.X.DisplayUnit)
            ' Y is written from feet through the elevation formatter, while X and Z use their
            ' display units.
            JY.Add(Unit.Elevation.Flex3.SendStrToForm(jt.Y.Feet, False, True))
            JZ.Add(jt.Z.DisplayUnit)
        Next
        Dim td As ClsTableData = New ClsTableData(Me, 2, "", Nothing, "", False, True, True)
        td.Cols.AddInteger(JtNumList, "*Joint", "")
        td.Cols.AddCol("*X", "", Unit.Length.Ft_m_3places, 2, 1, JX)
        td.Cols.AddCol("*Y", "", Unit.Length.Ft_m_3places, 2, 1, JY)
        td.Cols.AddCol("*Z", "", Unit.Length.Ft_m_3places, 2, 1, JZ)
        Out.Add(td.Output(Nothing, True))
        Out.AddLine("*")

        Out.AddLine("MEMBER INCIDENCES")
        Dim MembNumList As List(Of Integer) = New List(Of Integer)
        Dim MembJtStart As List(Of Integer) = New List(Of Integer)
        Dim MembJtEnd As List(Of Integer) = New List(Of Integer)
        ' Each member is listed with its start and end joint numbers, in the order of FEA.Members.
        For M As Integer = 0 To Members.Count - 1
            Dim memb As ClsMemb = Members(M)
            MembNumList.Add(memb.Num)
            MembJtStart.Add(memb.JointStart.Num)
            MembJtEnd.Add(memb.JointEnd.Num)
        Next
        td = New ClsTableData(Me, 2, "", Nothing, "", False, True, True)
        td.Cols.AddInteger(MembNumList, "*Memb #", "")
        td.Cols.AddInteger(MembJtStart, "*Start Joint", "")
        td.Cols.AddInteger(MembJtEnd, "*End Joint", "")
        Out.Add(td.Output(Nothing, True))

        Dim MembPropaxrx As List(Of Object) = New List(Of Object)
        Dim MembProps As List(Of Object) = New List(Of Object)
        Dim MembE As List(Of Object) = New List(Of Object)
        Dim MembPois As List(Of Object) = New List(Of Object)
        Dim MembDens As List(Of Object) = New List(Of Object)
        Dim MembFY As List(Of Object) = New List(Of Object)
        For M As Integer = 0 To Members.Count - 1
            Dim memb As ClsMemb = Members(M)

            Dim prop As String = ""
            ' Cylinders are written as pipe sections whose inside diameter is OD − 2·thickness,
            ' e.g. OD 10 in with a 0.5 in wall gives ID 9 in. Other members are written as
            ' prismatic sections with area, the torsion constant J written under "Ix", and Iy and
            ' Iz.
            If memb.MembType = "CYLINDER" Then
                prop &= " TA ST PIPE OD " & Unit.Length.In_mm.SendStrToForm(memb.Cyl_OD.Inches)
                prop &= " ID " & Unit.Length.In_mm.SendStrToForm(memb.Cyl_OD.Inches - 2 * memb.Cyl_Thk.Inches)
            Else
                prop = prop & "PRIS AX "
                prop = prop & Unit.Area.In_mm.SendStrToForm(memb.Ax.SquareInches) & " "
                prop = prop & " Ix " & Unit.MomOfInertia.In_mm.SendStrToForm(memb.J.InchesToFourth) & " "
                prop = prop & " Iy " & Unit.MomOfInertia.In_mm.SendStrToForm(memb.Iy) & " "
                prop = prop & " Iz " & Unit.MomOfInertia.In_mm.SendStrToForm(memb.Iz)
            End If
            MembProps.Add(prop)
            ' MembPropaxrx holds member numbers in step with the per-member lists, and
            ' StaadPro_Consolidate receives both together.
            MembPropaxrx.Add(memb.Num)

            'E Modulus of Elasticity - Psi
            Dim member_x As String = "E " & Unit.Stress.Psi_MPa.SendStrToForm(memb.E.PSI) & " MEMB "
            MembE.Add(member_x)
            Dim member_y As String = "FYLD " & Unit.Stress.Psi_MPa.SendStrToForm(memb.Fy.PSI) & " MEMB "
            MembFY.Add(member_y)
            Dim member_z As String = "DENS " & Unit.Density.Pcf_kcm_1place.SendStrToForm(memb.Dens.LbPerCubicFt) & " MEMB "
            MembDens.Add(member_z)
            ' Poisson's ratio is written as 0.3 for every member.
            Dim member_x_poi As String = "POIS 0.3" & " MEMB "
            MembPois.Add(member_x_poi)
        Next


        ' E and Poisson's ratio go in the lb-in block; density follows after the switch to lb-ft
        ' because it is formatted in lb/ft³.
        Out.AddLine("*")
        Out.Add(StaadPro_Units_lbin_Nmms())
        Out.AddLine("CONSTANTS")
        Dim ConsolidateConstants As List(Of Object) = StaadPro_Consolidate(MembPropaxrx, MembE, Nothing, 1, False)
        For I As Integer = 0 To ConsolidateConstants.Count - 1
            Out.AddLine(ConsolidateConstants.Item(I))
        Next
        Dim ConsolidateConstants2 As List(Of Object) = StaadPro_Consolidate(MembPropaxrx, MembPois, Nothing, 1, False)
        For I As Integer = 0 To ConsolidateConstants2.Count - 1
            Out.AddLine(ConsolidateConstants2.Item(I))
        Next
        Out.Add(StaadPro_Units_lbft_kgm())
        Dim ConsolidateConstants4 As List(Of Object) = StaadPro_Consolidate(MembPropaxrx, MembDens, Nothing, 1, False)
        For I As Integer = 0 To ConsolidateConstants4.Count - 1
            Out.AddLine(ConsolidateConstants4.Item(I))
        Next

        Out.AddLine("*")
        Out.Add(StaadPro_Units_lbin_Nmms())
        Out.AddLine("*")
        Out.AddLine("MEMBER PROPERTIES")
        Dim ConsolidatedMembers As List(Of Object) = StaadPro_Consolidate(MembPropaxrx, MembProps, Nothing, 1, True)
        For Each item In ConsolidatedMembers
            Out.AddLine(item)
        Next

        Out.AddLine("*")
        Out.AddLine("SUPPORTS")
        ' Support codes: all six restraint flags set gives FIXED; only Fx, Fy and Fz set gives
        ' PINNED; anything else gives FIXED BUT followed by the released components, e.g. only Fx
        ' and Fz set gives "FIXED BUT FY MX MY MZ".
        For M As Integer = 0 To Restraints.Count - 1
            Dim restraint As ClsJointRestraint = Restraints(M)
            Dim num As Integer = restraint.JointNum
            Dim strs As String = num.ToString & "  "
            If restraint.Fx And restraint.Fy And restraint.Fz And restraint.Mx And restraint.My And restraint.Mz Then
                strs &= "FIXED"
            ElseIf restraint.Fx And restraint.Fy And restraint.Fz And Not restraint.Mx And Not restraint.My And Not restraint.Mz Then
                strs &= "PINNED"
            Else
                strs &= "FIXED BUT "
                If Not restraint.Fx Then strs &= "FX "
                If Not restraint.Fy Then strs &= "FY "
                If Not restraint.Fz Then strs &= "FZ "
                If Not restraint.Mx Then strs &= "MX "
                If Not restraint.My Then strs &= "MY "
                If Not restraint.Mz Then strs &= "MZ "
            End If
            Out.AddLine(strs)
        Next
        Out.AddBlank()
        Out.Add(StaadPro_Loads(1, "Dead Load", Rotation_Angle, Rotation_Vector, Rotation_Pt, JtNumCOG))
        Out.AddLine("*")

        Out.AddLine("PERFORM ANALYSIS")
        Out.AddLine("*")

        Out.AddLine("PARAMETERS")
        Out.Add(StaadPro_Units_lbin_Nmms())

        ' Yield stress per member goes in the parameters block in lb-in units.
        Dim ConsolidateLimitDisp As List(Of Object) = StaadPro_Consolidate(MembPropaxrx, MembFY, Nothing, 1, False)
        For Each limitDisp In ConsolidateLimitDisp
            Out.AddLine(limitDisp)
        Next
        Out.AddLine("FINISH")
        ZalsaDex.ValretroRTB.SaveRTBFile(Out, FileNameStaad)
        Return Out
    End Function

    ''' <summary>
    ''' Writes one joint load case: a "LOAD n desc" header when n &gt; 0, then the weight applied at
    ''' COG joint JtNumCOG as a negative FY, so 5000 lb is written as −5000 in the force display
    ''' unit.
    ''' </summary>
    Private Function StaadPro_Loads(ByVal Load_Case_Num As Integer, ByVal Load_Case_Desc As String, ByVal Rotation_Angle As Double, ByVal Rotation_Vector As Vector3D, ByVal Rotation_Pt As Point3D, ByVal JtNumCOG As Integer) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        Out.AddLine("*")
        Out.Add(StaadPro_Units_lbft_kgm())
        Out.AddLine("*")
        If Load_Case_Num > 0 Then
            Out.AddLine("LOAD " & Load_Case_Num.ToString & "  " & Load_Case_Desc)
            Out.AddLine("*")
        End If

        'Rotate Feet for STAAD RIS
        Rotate_Pt(WtCog.PointFeet, Rotation_Angle, Rotation_Vector, Rotation_Pt / 12)
        Out.AddLine("*")

        Out.AddLine("JOINT LOAD")
        Out.AddLine(JtNumCOG.ToString & " FY " & Unit.Force.Lb_N.SendStrToForm(-WtCog.Wt.Lb.Value))

        Out.AddLine("*")
        Return Out.With
    End Function

#End Region

#Region "Rotated Equilibrium System - FEA"
    ''' <summary>
    ''' Joints, Members and Restraints forward to the current FEA model, which FEAAnalysis replaces
    ''' for every angle, so a reference taken in one angle's analysis does not point at the next
    ''' angle's model.
    ''' </summary>
    Private Property Joints As ClsJoint_Collection
        Get
            Return FEA.Joints
        End Get
        Set(value As ClsJoint_Collection)
            FEA.Joints = value
        End Set
    End Property
    Private Property Members As ClsMemb_Collection
        Get
            Return FEA.Members
        End Get
        Set(value As ClsMemb_Collection)
            FEA.Members = value
        End Set
    End Property
    Private Property Restraints As ClsJointRestraint_Collection
        Get
            Return FEA.Restraints
        End Get
        Set(value As ClsJointRestraint_Collection)
            FEA.Restraints = value
        End Set
    End Property
    ''' <summary>
    ''' A tag joins the enum name and an identifier, e.g. CranePoint with "1-0" gives
    ''' "CranePoint1-0". Joints and members are found again through GetTag using these strings.
    ''' </summary>
    Private Shared Function JointTag(ByVal _JointTag As PublicConst.JointTags, Optional identifier As String = "") As String
        Return $"{_JointTag}{identifier}"
    End Function
    ''' <summary>
    ''' Identifies load point LoadPointIndex of lift point LiftPointIndex, e.g. (2, 1) gives "2-1".
    ''' </summary>
    Private Shared Function LoadIdentifier(ByVal LiftPointIndex As Integer, ByVal LoadPointIndex As Integer) As String
        Return $"{LiftPointIndex}-{LoadPointIndex}"
    End Function
    Private Shared Function MemberTag(ByVal _MemberTag As PublicConst.MemberTags, Optional identifier As String = "") As String
        Return $"{_MemberTag}{identifier}"
    End Function
    ''' <summary>
    ''' Returns a blank joint instead of Nothing when the model has no joints yet.
    ''' </summary>
    Private Function JointCOG() As ClsJoint
        If Not FEA.Joints.HasItems Then Return New ClsJoint
        Return FEA.Joints.GetTag(PublicConst.JointTags.CenterOfGravity.ToString)
    End Function
    ''' <summary>
    ''' Needs at least one lift point, each with at least one load point, because GetTailPoint reads
    ''' LoadPoints(0). Reactions and lug forces are cleared once, then each angle's FEAAnalysis
    ''' appends one entry to every crane and lift point, so entry i of those lists belongs to
    ''' LiftAngleList(i).
    ''' </summary>
    Public Sub FEAAnalysisAngles()
        If LiftPts.Count = 0 Then Return
        TailPointInches = GetTailPoint()
        Cranes.ClearReactions()
        LiftPts.ClearLugForces()
        'Rotate
        For Each ang In LiftAngleList
            ' FEASetup, Rotate, EnsureJointRestraint and the result readers all read this field
            ' for the current angle.
            StrucRotationAngleDeg = ang
            FEAAnalysis()
        Next
        _LugsUsed = Nothing
        ' Each lift point hands its forces to the first used lug with its LugNum. A lug shared by
        ' several lift points keeps the forces of the last of them in LiftPts order.
        For Each liftPoint In LiftPts
            ' LugsUsed() is cached, so the cache is reset above and this loop uses a list built
            ' from the current lift points.
            For Each lug As ClsLug In LugsUsed()
                If liftPoint.LugNum = lug.ID.All Then
                    ' Validation is suspended while Loads is replaced.
                    lug.DisableValidation = True
                    lug.Loads = liftPoint.LugForces.GetPtLoadCollection()
                    lug.DisableValidation = False
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Pivot of the rotation: the first load point with the smallest X across all lift points, with
    ''' ties keeping the earlier lift point. For example, first load points at X = 40 and X = −12
    ''' give the −12 point.
    ''' </summary>
    Private Function GetTailPoint() As Point3D
        Dim Out As Point3D = LiftPts(0).LoadPoints(0)
        For Idx = 1 To LiftPts.Count - 1
            Dim LP As ClsLiftPt = LiftPts(Idx)
            Dim p As Point3D = LP.LoadPoints(0)
            If p.X < Out.X Then Out = p
        Next
        Return Out
    End Function
    ''' <summary>
    ''' Rotates about TailPointInches by the current sweep angle around RotationAxis.
    ''' </summary>
    Private Function Rotate(Point As Point3D) As Point3D
        Return Point.Rotate(StrucRotationAngleDeg, TailPointInches, RotationAxis)
    End Function
    Private Function Rotate(Points As IEnumerable(Of Point3D)) As IEnumerable(Of Point3D)
        Dim Out As New List(Of Point3D)
        For Each point In Points
            Out.Add(Rotate(point))
        Next
        Return Out
    End Function
    ''' <summary>
    ''' Applies the structure rotation, then rotates the result by −StrucRotationAngleDeg about the
    ''' rotated load point. The two rotations cancel in orientation, so the point keeps the offset
    ''' from its load point that it had before rotating, and a crane point above its load point
    ''' stays above it.
    ''' </summary>
    Private Function RotateButDirectlyAboveLoadPoint(Point As Point3D, LoadPointRotated As Point3D) As Point3D
        Dim PointRotated = Rotate(Point)
        PointRotated.Rotate(LoadPointRotated, RotationAxis, -StrucRotationAngleDeg)
        Return PointRotated
    End Function
    ''' <summary>
    ''' Angle used when rotating the joints to bring the crane restraint in line with the COG; it is
    ''' set to 0 when they already line up.
    ''' </summary>
    Public Property Equilibrium_Angle_Deg As Double

    ''' <summary>
    ''' Model for the current angle; FEAAnalysis creates a new one each time.
    ''' </summary>
    Private FEA As ClsRisFEA
    Private StrucRotationAngleDeg As Double

    ''' <summary>
    ''' Builds, loads and solves the model for StrucRotationAngleDeg, then records crane reactions
    ''' and cable tensions. The returned collection stays empty; the results live on Cranes and
    ''' LiftPts.
    ''' </summary>
    Private Function FEAAnalysis() As ClsOutput_Collection
        FEA = New ClsRisFEA
        Dim Out As New ClsOutput_Collection
        Try
            'Setup Joint_Collection
            Dim Joints As ClsJoint_Collection = FEA.Joints
            FEA.Reactions.Clear()
            FEA.MemberEndForces.Clear()
            FEASetup()

            'Apply Loads - Primary Load Vector
            ' BEGIN_TAG(FEA_APPLY_LOADS)
            Dim MjLd As New ClsMembJointLoad_Collection
            ' The only load is the weight at the COG joint, and its index in the joint list places
            ' it in the load vector.
            Dim idxCOG As Integer = Joints.IndexOf(JointCOG())
            MjLd.AddJointLd("Weight", idxCOG, WtCog.Wt.Lb.Value, "Dead")
            Dim dir As DenseVector = Direction_Vector(0, -1, 0) 'Force is GLobal and is -y
            Dim PrimaryLoadVector As DenseVector = FEA.Create_Load_Vector(MjLd, dir, 1)
            Dim LdPriCol As New ClsLoadPrimary_Collection
            LdPriCol.Add("Dead", "D", "Dead", PrimaryLoadVector, Nothing)
            ' One primary case and no combinations, so the load matrix has a single column with
            ' Joints.Count × 6 rows.
            FEA.Loads = Create_Load_Matrix(FEA.Joints, LdPriCol, Nothing, FEA.LoadInfo)
            ' END_TAG(FEA_APPLY_LOADS)

            'Solve  - Linear is True
            FEA.Solve_Linear()

            'Get Reactions
            SetupReactions()

            'Get Cable Tensions
            SetupTensionsAndForces()

        Catch ex As Exception
            Throw
        End Try

        Return Out
    End Function

    ''' <summary>
    ''' Builds the chain for lift point i and load point j: COG to LiftPoint i (rigid), to LoadPoint
    ''' i-j (rigid), to CranePoint i-j (cable), to CraneRestraint i (rigid), with the restraint at
    ''' CraneRestraint i. Every position passes through Rotate, so the model is built at the current
    ''' angle.
    ''' </summary>
    Private Sub FEASetup()
        'Setup Joints
        Joints.Clear()
        Members.Clear()
        Restraints.Clear()

        'Add Rigid Body Mass
        Dim tag As String = JointTag(PublicConst.JointTags.CenterOfGravity)
        Joints.AddUnique(Nothing, Rotate(WtCog.PointInches), tag)
        ' For the stack lift, the COG joint gets a partial restraint in the rotating model.
        If IsRotatingSystem() Then
            FEA.Restraints.Add(JointCOG().Num, "COG Stability Restraint", True, False, True, True, False, False, 0, 0)
        End If

        'Add members for each of the lugs
        For Each liftPt In LiftPts
            Dim liftPtIndex = LiftPts.IndexOf(liftPt)

            'Lift Point at Top of Riser
            Dim liftPointTag = JointTag(PublicConst.JointTags.LiftPoint, liftPtIndex)
            Joints.AddUnique(Nothing, Rotate(liftPt.PointInches), liftPointTag)
            Dim JtLiftPoint As ClsJoint = Joints.GetTag(liftPointTag)

            'Member from COG to Lift Point
            Dim liftPointMemberTag = MemberTag(PublicConst.MemberTags.MemberStack, liftPtIndex)
            ' Members get the riser name when a stack system is loaded, and Nothing otherwise
            ' through the null-conditional chain.
            Members.Add(GlobalValretroStack.StackSys?.Riser?.Name, JointCOG(), JtLiftPoint, "RIGID", liftPointMemberTag, 0)
            'Lift and Load Points 
            For Each loadPoint In liftPt.LoadPoints
                Dim LoadIdx As Integer = liftPt.LoadPoints.ToList().IndexOf(loadPoint)
                Dim loadId As String = LoadIdentifier(liftPtIndex, LoadIdx)
                Dim PtLoadRotated As Point3D = Rotate(loadPoint)

                'Add Joint for each load point
                Dim loadTag = JointTag(PublicConst.JointTags.LoadPoint, loadId)
                Joints.AddUnique(Nothing, PtLoadRotated, loadTag)
                Dim JtLoadPoint As ClsJoint = Joints.GetTag(loadTag)
                Dim LoadMemberTag = MemberTag(PublicConst.MemberTags.MemberRigid, loadId)
                Members.Add(GlobalValretroStack.StackSys?.Riser?.Name, JtLiftPoint, JtLoadPoint, "RIGID", LoadMemberTag, 0)

                'Restraint / Lug
                Dim CranePointTag = JointTag(PublicConst.JointTags.CranePoint, loadId)

                ' A lift point with fewer crane points than load points passes Nothing here
                ' through ElementAtOrDefault.
                Joints.AddUnique(Nothing, RotateButDirectlyAboveLoadPoint(liftPt.CranePoints.ElementAtOrDefault(LoadIdx), PtLoadRotated), CranePointTag)
                Dim JtCraneRestraint As ClsJoint = Joints.GetTag(CranePointTag)
                ' BEGIN_TAG(FEA_MAKE_MEMBERS_BCC_LINEAR)
                Dim MemCraneRestraintTag = MemberTag(PublicConst.MemberTags.MemberCableFromPtToCrane, loadId)
                Members.Add(GlobalValretroStack.StackSys?.Riser?.Name, JtLoadPoint, JtCraneRestraint, "RIGID", MemCraneRestraintTag, 0)

                AddCableProperties(Members.Last())

                ' Tagged by lift-point index rather than load identifier, so every load point of
                ' lift point i refers to the same CraneRestraint i tag.
                Dim CranePointTopTag = JointTag(PublicConst.JointTags.CraneRestraint, liftPtIndex)
                Joints.AddUnique(Nothing, RotateButDirectlyAboveLoadPoint(liftPt.CraneRestraintPoint, PtLoadRotated), CranePointTopTag)

                Dim JtCraneTopRestraint As ClsJoint = Joints.GetTag(CranePointTopTag)

                'Member for Member Stack to the Crane Point
                Dim MemCraneRestraintTopTag = MemberTag(PublicConst.MemberTags.MemberVerticalStack, LoadIdx)
                Members.Add(GlobalValretroStack.StackSys?.Riser?.Name, JtCraneRestraint, JtCraneTopRestraint, "RIGID", MemCraneRestraintTopTag, 0)
                ' END_TAG(FEA_MAKE_MEMBERS_BCC_LINEAR)

                EnsureJointRestraint(JtCraneTopRestraint, liftPt)

            Next
        Next

        RotateSystemToEquilibrium()
    End Sub

    ''' <summary>
    ''' Gives the cable member small torsion and bending properties (J 0.1 in⁴, Iy and Iz 0.01 in⁴,
    ''' plus the GIOL override), although it is typed RIGID; SetupTensionsAndForces reads its end
    ''' force Fx as the tension.
    ''' </summary>
    Private Sub AddCableProperties(ByRef Member As ClsMemb)
        With Member
            .J.InchesToFourth.Value = 0.1
            .Iz.InchesToFourth.Value = 0.01
            .Iy.InchesToFourth.Value = 0.01
            .GIOLOverride = Units.Moment.From.PoundInch(0.1)
        End With
    End Sub

    ''' <summary>
    ''' Adds at most one restraint per joint number. Non-rotating lifts restrain all six components.
    ''' Rotating lifts restrain translations only, and the tail lift point at 90° also passes False
    ''' for the second flag.
    ''' </summary>
    Private Sub EnsureJointRestraint(jointRestraint As ClsJoint, liftPoint As ClsLiftPt)
        If jointRestraint Is Nothing Then Return
        If FEA.Restraints.Any(Function(restraint) restraint.JointNum = jointRestraint.Num) Then Return
        Dim Rotating As Boolean = MainMenuGlobal.LiftSys.IsRotatingSystem
        If Not Rotating Then
            FEA.Restraints.Add(If(jointRestraint Is Nothing, 1, jointRestraint.Num), liftPoint.Crane.Description, True, True, True, True, True, True, 0, 0)
            Exit Sub
        End If
        ' Coordinates are compared, not object identity. This branch matches only when the lift
        ' point's first load point lies at TailPointInches, and only at 90° within 0.01.
        If liftPoint.LoadPoints(0).DistanceTo(TailPointInches).IsZero(0.0001) AndAlso StrucRotationAngleDeg.IsEqual(90, 0.01) Then
            FEA.Restraints.Add(jointRestraint.Num, liftPoint.Crane.Description, True, False, True, False, False, False, 0, 0)
        Else
            FEA.Restraints.Add(jointRestraint.Num, liftPoint.Crane.Description, True, True, True, False, False, False, 0, 0)
        End If

    End Sub
    ''' <summary>
    ''' Tag CraneRestraint0 belongs to the first lift point. Stack lifts skip this step; two-crane
    ''' lifts rotate to match in Z only; other lifts rotate until the crane restraint and COG share
    ''' X and Z, or set the angle to 0 when they already do.
    ''' </summary>
    Private Sub RotateSystemToEquilibrium()
        If Not Cranes.HasItems Then Exit Sub
        'Crane Restraint Joint for Crane Number 0
        Dim JtCraneTopRestraint As ClsJoint = Joints.GetTag(JointTag(PublicConst.JointTags.CraneRestraint, 0))
        Select Case Wiz_Selected
            Case "Wiz_Lift_Stack"


            Case "Wiz_Lift4_Crane2Point", "Wiz_Lift4_Crane2Spreader"

                'Must match in the Z direction - Angle about which the lifting pieces should be rotated for equilibrium 
                Joints.Rotate_Jts_About_Pt_To_Match_XandZ(JtCraneTopRestraint, JointCOG(), Equilibrium_Angle_Deg, "Z")
            Case Else
                'Match in en X and Z directions - Angle to achieve equilibrium 
                If ElevMatch(JointCOG().X.Inches, JtCraneTopRestraint.X.Inches) AndAlso ElevMatch(JointCOG().Z.Inches, JtCraneTopRestraint.Z.Inches) Then
                    Equilibrium_Angle_Deg = 0
                Else
                    Joints.Rotate_Jts_About_Pt_To_Match_XandZ(JtCraneTopRestraint, JointCOG(), Equilibrium_Angle_Deg, "")
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Reaction joints are looked up through the first lift point hanging from crane C, because
    ''' FEASetup tags CraneRestraint joints by lift-point index.
    ''' </summary>
    Private Sub SetupReactions()
        For C = 0 To Cranes.Count - 1
            ' Example: cranes 1 and 2 with lift points on cranes [1, 1, 2, 2] read CraneRestraint0
            ' and CraneRestraint2; a crane with no lift point falls back to index C.
            Dim LPIdx As Integer = LiftPts.ToList().FindIndex(Function(LP) LP.CraneNum = Cranes(C).CraneNo)
            Dim jt As ClsJoint = FEA.Joints.GetTag(JointTag(PublicConst.JointTags.CraneRestraint, If(LPIdx < 0, C, LPIdx)))
            Dim RList As ClsReactions = FEA.Reactions.Find_Reactions(jt.Num, 1, 0)
            ' The label ties each reaction set to its angle, e.g. "Lift Angle 30°".
            RList.Description = $"Lift Angle {StrucRotationAngleDeg}°"
            Cranes(C).Reactions_Col.Add(RList)
        Next
    End Sub
    ''' <summary>
    ''' Only the cable of load point 0 is read for each lift point. Its end-force Fx is negated into
    ''' the stored tension, and CableTensions adds a note when a lift point has more load points
    ''' than that one cable.
    ''' </summary>
    Private Sub SetupTensionsAndForces()
        For LP = 0 To LiftPts.Count - 1
            Dim liftPt As ClsLiftPt = LiftPts(LP)
            Dim mbrCable As ClsMemb = FEA.Members.GetTag(MemberTag(PublicConst.MemberTags.MemberCableFromPtToCrane, LoadIdentifier(LP, 0)))
            Dim CEF = FEA.MemberEndForces.GetForces(mbrCable.Num, 1, 1, 0)
            liftPt.LugForces.Add(liftPt, StrucRotationAngleDeg, -CEF.Fx, LiftPts(LP).VectorLiftCable.ElementAtOrDefault(0))
        Next
    End Sub
    ''' <summary>
    ''' Rows are six degrees of freedom per joint; columns are the primaries followed by the combos.
    ''' With one primary and two combos the matrix has three columns, the combos land in columns 1
    ''' and 2, and LoadInfo numbers them 2 and 3.
    ''' </summary>
    Private Function Create_Load_Matrix(ByVal Joints As ClsJoint_Collection, ByVal PrimaryLoads As ClsLoadPrimary_Collection, ByVal ComboLoads As ClsLoadCombo_Collection, ByRef LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim NumPrimaryLoads As Integer = If(PrimaryLoads Is Nothing, 0, PrimaryLoads.Count)
        Dim NumLoadCombos As Integer = If(ComboLoads Is Nothing, 0, ComboLoads.Count)
        Dim Out As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(Joints.Count * 6, NumPrimaryLoads + NumLoadCombos)
        For P = 0 To PrimaryLoads.Count - 1
            Dim PL As ClsLoadPrimary = PrimaryLoads(P)
            'Grab the primary force and substitute the sign associated with the direction of the load
            Out.SetColumn(P, PL.Forces)
            LoadInfo.Add(P + 1, PL.Desc_Long, 0, P, True)
        Next
        ' Starts one before the first combo column so the increment inside the loop lands on it.
        Dim FirstComboLoad As Integer = NumPrimaryLoads - 1
        If Not ComboLoads Is Nothing Then


            For C = 0 To ComboLoads.Count - 1

                Dim cl As ClsLoadCombo = ComboLoads(C)
                Dim ComboMatrix As DenseMatrix = cl.LoadMatrix
                FirstComboLoad += 1
                Out.SetColumn(FirstComboLoad, ComboMatrix.Column(0))
                LoadInfo.Add(FirstComboLoad + 1, cl.Desc_Long, cl.Config.Direction, C, False)
            Next
        End If


        Return Out

    End Function



#End Region


#Region "6. Calculations"
    ''' <summary>
    ''' Runs the analysis sweep, then writes the report in this order: header, template image and
    ''' parameters, used lugs, lift points, cranes, cable tensions, cable loads and lug
    ''' calculations. The LugsUsed cache is reset first so the lug table reflects the current lift
    ''' points.
    ''' </summary>
    Public Sub Calculations(ByVal Output As ClsOutput_Collection)
        CheckOut.Clear()
        FEAAnalysisAngles()
        Output.AddReportHeader("Reference ASME-BTH-1-2023")
        Output.AddImage(SelectedLift.LiftImage, 450, HorizontalAlignment.Center)

        Output.AddBlank()
        Output.AddHdr(0, "Lifting System Parameters", "Lifting System Parameters", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left, PublicConst.ColorHdr)
        Output.AddBlank()
        Output.Add(SelectedLift.Generate_Output)

        Output.AddBlank()
        _LugsUsed = Nothing
        Output.Add(LugsUsed().BuildTable(0))
        Output.Add(LiftPts.BuildTable(0))
        Output.Add(Cranes.BuildTable(0))
        Output.Add(Me.CableTensions)
        Output.Add(Me.LiftPts.BuildTableCableLoads(1))
        Output.Add(Me.LugCalculations())


        ' Marks a completed run in CheckOut.
        Me.CheckOut.Add("Finished", True)
    End Sub
    ''' <summary>
    ''' Writes one column per lift point, grouped by crane, plus a leading angle column on each
    ''' table; a table is closed after nine cable columns. For example, 12 lift points give table 1
    ''' with nine cables and table 2 with three.
    ''' </summary>
    Public Function CableTensions() As ClsOutput_Collection
        Dim Cols As Integer = 0
        Dim Page As Integer = 1
        Dim TD As New ClsTableData(Me, 0, "Cable Tension Summary (Table # 1)", Nothing, "", False, True, True)
        Dim CraneNos As New List(Of Integer)
        Dim Out As New ClsOutput_Collection
        Dim FirstCable As New List(Of String)
        For Each Crane In Me.Cranes
            Dim LPList = (From LP In LiftPts Where LP.CraneNum = Crane.CraneNo)
            For Each LP In LPList
                Cols += 1
                'Add Lift Angle
                If Cols = 1 Then
                    TD.Cols.AddDouble("Lift", "Angle", Unit.Angular.Degrees.Places2, LiftAngleList)
                End If
                Dim AddCdisp As Boolean = False
                ' Only the first lift point of each crane records its tensions in CheckOut.
                If Not CraneNos.Contains(Crane.CraneNo) Then
                    CraneNos.Add(Crane.CraneNo)
                    AddCdisp = True
                End If
                ' Cable labels join the crane number and lift-point number, e.g. "Cable 2-3".
                Dim LP_Num As Double = LP.LiftPtNum.Value
                Dim Cable As String = $"Cable {Crane.CraneNo}-{LP_Num}"
                Dim LpDescrip As String = Crane.Description
                Dim TByAngle As New List(Of Double)
                ' With several load points only one cable's tension is tabulated, so a note
                ' records how many cables share the load.
                If LP.LoadPoints.Count > 1 Then
                    FirstCable.Add($"{Cable} indicates tension for 1 cable, but there are {LP.LoadPoints.Count} cables with this load")
                End If
                For Each D As Double In LiftAngleList

                    Dim AngleIndex As Integer = LiftAngleList.IndexOf(D)
                    ' Skips angles for which the lift point holds no force entry, which leaves
                    ' that column shorter than the angle column.
                    If AngleIndex < LP.LugForces.Count Then
                        Dim TanAngle As Double = LP.LugForces(AngleIndex).CableTension.Pounds.Value
                        TByAngle.Add(TanAngle)
                        ' Check keys take the form "CheckOut|Cable 1-2 Angle 30", with the value
                        ' rounded to 0.0001.
                        If AddCdisp Then CheckOut.Add($"CheckOut|{Cable} Angle {D}", Round_Precision(TanAngle, 0.0001))
                    End If

                Next

                TD.Cols.AddDouble(Cable, LpDescrip, Unit.Force.Lb_N, TByAngle)

                ' Cols counts cable columns only, so the table is flushed after the ninth cable,
                ' with the designation note added before flushing.
                If Cols >= 9 Then
                    TD.Notes.AddLine(New String() {"Cable designation:  Cable {Crane #}-{Lift Pt #}"})
                    Out.AddTable(TD, True)
                    Cols = 0
                    Page += 1
                    TD = New ClsTableData(Me, 0, $"Cable Tension Summary (Table # {Page})", Nothing, "", False, True, True)
                End If

            Next
        Next

        If Cols > 0 Then
            ' Only when everything fits in one table does the title lose its "(Table # 1)" suffix;
            ' later tables keep their numbered titles.
            If Page = 1 Then TD.TOCentry = "Cable Tension Summary" : TD.Title1 = "Cable Tension Summary"
            TD.Notes.AddLine(New String() {"Cable designation:  Cable {Crane #}-{Lift Pt #}"})
            For Each addline In FirstCable
                TD.Notes.AddLine(New String() {addline})
            Next
            Out.AddTable(TD, True)
        End If

        Return Out
    End Function
    ''' <summary>
    ''' For each lift point, reports the first used lug whose ID matches its LugNum. Headings use
    ''' the crane description when present: crane "North" at point 3 gives TOC "North-3: …" and
    ''' heading "North - Lift Point 3: …", while a blank description gives "Lift Point 3: …". A lug
    ''' shared by several lift points is reported once per point, and each lug's checks are added to
    ''' CheckOut.
    ''' </summary>
    Public Function LugCalculations() As ClsOutput_Collection
        Dim Out As ClsOutput_Collection = New ClsOutput_Collection
        For Each LP As ClsLiftPt In LiftPts
            For Each lug As ClsLug In LugsUsed()
                If LP.LugNum = lug.ID.All Then
                    lug.DisableValidation = True
                    Dim HdrTOC As String = $"{If(IsBlank(LP.Crane.Description), $"Lift Point {LP.LiftPtNum.All}", $"{LP.Crane.Description}-{LP.LiftPtNum.All}")}: {lug.LugNoDesc}"
                    Dim Hdr As String = $"{If(IsBlank(LP.Crane.Description), $"Lift Point {LP.LiftPtNum.All}", $"{LP.Crane.Description} - Lift Point {LP.LiftPtNum.All}")}: {lug.LugNoDesc}"

                    Out.AddHdr(0, HdrTOC, Hdr, "", "NEUTRAL", HorizontalAlignment.Center)
                    Out.AddBlank()
                    Out.Add(lug.Calculations(1, $"Lift Point {LP.LiftPtNum.All} - {lug.LugNo}"))
                    Me.CheckOut.AddRange(lug.CheckOut)
                    lug.DisableValidation = False
                    Exit For
                End If
            Next
        Next
        Return Out
    End Function
#End Region

#Region "Lugs Used"
    Private _LugsUsed As ClsLug_Collection

    ''' <summary>
    ''' Cached subset of Lugs that some lift point references, kept in Lugs order. It is built on
    ''' the first call and stays until _LugsUsed is set back to Nothing, which FEAAnalysisAngles and
    ''' Calculations both do; validation is suspended while the list is filled.
    ''' </summary>
    Public Function LugsUsed() As ClsLug_Collection
        If _LugsUsed Is Nothing Then
            _LugsUsed = New ClsLug_Collection
            _LugsUsed.DisableValidation = True
            _LugsUsed.ListChangeValidating = True
            Dim LupUsed As List(Of ClsLug) = (From currentLug In Lugs Where LiftPts.Any(Function(LiftPt) LiftPt.LugNum = currentLug.ID.All)).ToList
            For Each clug In LupUsed
                _LugsUsed.Add(clug)
            Next
            _LugsUsed.ListChangeValidating = False
            _LugsUsed.DisableValidation = False
        End If
        Return _LugsUsed
    End Function



#End Region

#Region "Properties"
    ''' <summary>
    ''' Pivot set by FEAAnalysisAngles and read by Rotate, EnsureJointRestraint and Entities.
    ''' </summary>
    Public Property TailPointInches As Point3D

#End Region
End Class
