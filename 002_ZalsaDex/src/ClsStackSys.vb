' Holds every input and result of a stack design (a main riser plus an optional liner) and drives
' the analyses, the project file reading and writing, and the 3D drawing built from them.
' AnalysisMain runs the main pipeline in a fixed order: configurations, riser sequencing, input
' echo, modal analysis over Configs_NF into FEA_Dynamic, a static model from Configs(0), primary
' loads, combinations multiplied over Configs, the load matrix, a linear or non-linear solve, and
' then the stress, deflection, detail and reaction reports. Much state passes between these steps
' through fields such as Riser, Configs, FEA_Dynamic, DynMode_Vortex, DynModeCol, ComboLoads,
' WorstRisStresses and CheckOut, and through the current wind, seismic and vortex code objects
' held by Codes. AnalysisLift and AnalysisRetirement reuse the same pieces, with lift angles or
' with repeated corrosion estimates. FileIOTop reads or writes every section of the project file
' and validates the project after a read.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Math
Imports System.Web
Imports System.Windows
Imports System.Windows.Media
Imports ClosedXML.Excel
Imports devDept.Eyeshot
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports ZalsaDex.Reports

''' <summary>
''' Class used for Stack Design inputs
''' </summary>
''' <remarks>
''' This class contains all of the inputs required to do stack design as well as all outputs from the stack design
''' </remarks>
<Serializable> Public Class ClsStackSys
    Inherits WPFNotificationsBase
    Implements IUserInput

    ''' <summary>
    ''' The riser is created with its Parent already pointing back to this object, so code that
    ''' walks from the riser up to the stack system works before any setter call.
    ''' </summary>
    Private _Riser As New RiserSys() With {.Parent = Me}
    Public Property Riser As RiserSys
        Get
            Return _Riser
        End Get
        Set(value As RiserSys)
            _Riser = value
            ' Parent is re-pointed on every assignment. This keeps the back-reference correct when
            ' a riser built or loaded elsewhere is attached, including the one made by the second
            ' constructor.
            _Riser.Parent = Me
        End Set
    End Property
    ''' <summary>
    ''' The guy count comes straight from the riser's guy system. Loads_Combo turns it into a
    ''' Boolean with CBool, so any non-zero count counts as guyed there, while InputEcho and
    ''' AnalysisReactions use it as a number.
    ''' </summary>
    Public ReadOnly Property NumGuys As Integer
        Get
            Return Riser.GuySys.NumGuys
        End Get
    End Property
    ''' <summary>
    ''' The main riser comes first and the liner second, and the liner appears only when its Include
    ''' flag is set. A count above one therefore means a liner is part of the model, and
    ''' AnalysisMain and InputEcho rely on this order and count.
    ''' </summary>
    Public ReadOnly Property RiserNames As IEnumerable(Of String)
        Get
            Dim g As New List(Of String) From {Riser.Name} 'Main Stack Name will always be added
            If Riser.Liner.Include Then 'Liner is included, so add the name
                g.Add(Riser.Liner.Name)
            End If
            Return g
        End Get
    End Property
    ''' <summary>
    ''' The dictionary is rebuilt on every read, using the same rule as RiserNames. Dictionary.Add
    ''' rejects duplicate keys, so a liner that carries the same name as the main riser makes this
    ''' getter throw.
    ''' </summary>
    Private ReadOnly Property RiserDictionary As Dictionary(Of String, ClsRiser)
        Get
            Dim g As New Dictionary(Of String, ClsRiser) From {{Riser.Name, Riser}}
            If Riser.Liner.Include Then 'Liner is included, so add the name
                g.Add(Riser.Liner.Name, Riser.Liner)
            End If
            Return g
        End Get
    End Property

    ''' <summary>
    ''' A Nothing name, or a name that is not one of the included risers, yields Nothing instead of
    ''' an exception, so callers must check the result.
    ''' </summary>
    Public Function GetRiser(RiserName As String) As ClsRiser
        Return If(RiserName Is Nothing OrElse Not RiserDictionary.ContainsKey(RiserName), Nothing, RiserDictionary.Item(RiserName))
    End Function
    ''' <summary>
    ''' Only a tag equal to the liner's RiserType selects the liner elements. Every other tag,
    ''' including one for the main stack or an unknown string, falls back to the main riser's
    ''' elements.
    ''' </summary>
    Public Function RisElemsForTag(Tag As String) As ClsRisElem_Collection
        Select Case Tag
            Case Riser.Liner.RiserType
                Return Riser.Liner.RisElems
            Case Else
                Return Riser.RisElems
        End Select
    End Function
    ''' <summary>
    ''' Guy wires count as lateral support on their own; otherwise any support whose type is one of
    ''' the four guide variants does.
    ''' </summary>
    Public ReadOnly Property AnyLateralSupport As Boolean
        Get
            If IsGuyed() Then Return True
            Return Riser.Supports.Any(Function(Support) Support.SupportType.In("Guide", "Guide w/ Gap", "Guide w/ Displacement", "Guide w/ Spring"))
        End Get
    End Property

    ''' <summary>
    ''' CheckOut gathers pass/fail items from every analysis step. AnalysisMain and AnalysisLift
    ''' clear it at their start, and AnalysisMain adds a closing "Finished" entry.
    ''' </summary>
    Public Property CheckOut As New ClsCheckOutput_Collection 'Create a collection to hold all of the data that needs to be checked.
    Public Property OutputRisers As New ClsOutput_Collection 'Holds the input echo details of the risers
    ''' <summary>
    ''' Only a guide-with-gap support whose gap differs from zero by more than 0.0001 counts, so a
    ''' zero gap behaves like a plain guide. A true result doubles the modal configurations, forces
    ''' the non-linear solver and limits that solver to one load step.
    ''' </summary>
    Public Function IsGap() As Boolean
        Return Riser.Supports.Any(Function(Support) Support.SupportType = "Guide w/ Gap" AndAlso Support.Gap.IsNotZero(0.0001))
    End Function

    ''' <summary>
    ''' Builds the natural frequency configurations, all with direction 0 and riser angle 90, from
    ''' the corrosion and hot flags. Without gaps the loop runs once; with gaps it runs twice,
    ''' closed first and then open. Example: a hot, corroded stack with a gap gives eight
    ''' configurations: Hot &amp; Corroded, Hot &amp; UnCorroded, Cold &amp; Corroded and Cold &amp;
    ''' Uncorroded, each once with "&amp; Closed Gaps" and once with "&amp; Open Gaps". A cold,
    ''' uncorroded stack without a gap gives only "Cold &amp; Uncorroded".
    ''' </summary>
    Public ReadOnly Property Configs_NF As ClsConfig_Collection
        Get
            Dim GapIndex As Integer
            Dim Config_NF As New ClsConfig_Collection

            Dim Corroded = IsCorroded()
            Dim Hot = IsHot()
            Dim NumGaps As Integer = If(IsGap(), 1, 0)
            For GapIndex = 0 To NumGaps
                ' The first pass (GapIndex 0) models the gaps as closed and the second models them
                ' as open.
                Dim IsClosed = GapIndex = 0
                ' When there are no gaps the suffix is empty, so the descriptions stay plain.
                Dim GapDescription = If(IsGap(), $"& {If(IsClosed, "Closed Gaps", "Open Gaps")}", "")
                If Corroded = False Then
                    ' A hot but uncorroded stack adds only the hot case here. A cold, uncorroded
                    ' stack adds nothing in this branch and relies on the baseline added after the
                    ' branches.
                    If Hot = False Then
                    ElseIf Hot = True Then
                        Config_NF.Add(True, False, 0.0, 90.0, $"Hot & UnCorroded{GapDescription}", IsClosed)
                    End If
                ElseIf Corroded = True Then
                    If Hot = False Then
                        Config_NF.Add(False, True, 0.0, 90.0, $"Cold & Corroded{GapDescription}", IsClosed)
                    ElseIf Hot = True Then
                        Config_NF.Add(True, True, 0.0, 90.0, $"Hot & Corroded{GapDescription}", IsClosed)
                        Config_NF.Add(True, False, 0.0, 90.0, $"Hot & UnCorroded{GapDescription}", IsClosed)
                        Config_NF.Add(False, True, 0.0, 90.0, $"Cold & Corroded{GapDescription}", IsClosed)
                    End If
                End If
                ' The cold, uncorroded baseline is added on every pass whatever the flags, so the
                ' returned collection is never empty.
                Config_NF.Add(False, False, 0.0, 90.0, $"Cold & Uncorroded{GapDescription}", IsClosed)
            Next
            Return Config_NF
        End Get
    End Property

    ''' <summary>
    ''' Passed ByRef through Loads_Primary to the vortex routines, which replace it with the
    ''' governing mode that the vortex analysis finds.
    ''' </summary>
    Public Property DynMode_Vortex As New ClsDynMode 'Dynamic Mode to be analyzed for Vortex Shedding
    ''' <summary>
    ''' Cleared and refilled by Load_Vortex and VortexSimplified, with one entry per analysed mode
    ''' and model, ordered mode by mode.
    ''' </summary>
    Public Property DynModeCol As New ClsDynMode_Collection 'col of dynamic modes
    Public Property DampCriteria As New ClsDamp_Criteria With {.Parent = Me} 'Structural Damping for all mode shapes
    ''' <summary>
    ''' Holds the results of the dynamic analysis of the structure
    ''' </summary>
    ''' <remarks>
    ''' The Collection is populated with a FEA object for each individual cond This is the max of the cond on each side.
    ''' </remarks>
    Public Property FEA_Dynamic As New ClsRisFEA_Collection
    ''' <summary>
    ''' Codes to be used to design the stack
    ''' </summary>
    Public Property Codes As New ClsCodes With {.Parent = Me}
    ''' <summary>
    ''' Holds all of the configurations to be analyzed
    ''' </summary>
    Public Property Configs As New ClsConfig_Collection
    ''' <summary>
    ''' Holds the load factors for all of the different combinations
    ''' </summary>
    Public Property LoadCombos As New ClsLoadCombo_Collection With {.Parent = Me}

    ''' <summary>
    ''' Both lists are replaced from the current wind code object in CreateWindVector.
    ''' AnalysisRiserStress converts them to Double lists for the stress checks.
    ''' </summary>
    Public Property List_WindPress As New List(Of Object) 'holds wind pressures by direction
    Public Property List_qz As New List(Of Object) 'profiling load qz by direction

    ''' <summary>
    ''' Lift for Lifting Analysis
    ''' </summary>
    Public Property Lift As New ClsLift(Me)

    ''' <summary>
    ''' Holds the default settings
    ''' </summary>
    Public Property Settings As New ClsSettings_Analysis()
    ''' <summary>
    ''' Quote Details
    ''' </summary>
    Public Property Quote As New ClsQuote
    ''' <summary>
    ''' Sized to the riser element count at the start of AnalysisMain. AnalysisMain sets it to
    ''' Nothing at the end unless it was called for retirement, in which case AnalysisRetirement
    ''' reads and clones it after each run.
    ''' </summary>
    Public Property WorstRisStresses As New ClsWorstRisStress_Collection

    ''' <summary>
    ''' Keeps the riser created by the field initializer, and default objects for every other
    ''' property.
    ''' </summary>
    Public Sub New()
        'Left empty on purpose
    End Sub

    ''' <summary>
    ''' The Riser setter runs here, so the new riser's Parent is set again even though the riser's
    ''' constructor also receives Me.
    ''' </summary>
    Public Sub New(StackHt As Double, OD As Double, Thk As Double, CA As Double, Matl As String)
        Riser = New RiserSys(StackHt, OD, Thk, CA, Matl, Me)
    End Sub

    ''' <summary>
    ''' True when any corrosion entry exceeds zero; an empty corrosion list counts as uncorroded.
    ''' </summary>
    Public Function IsCorroded() As Boolean
        Return Riser.Dims.CorrosionCol.Any(Function(corrosion) corrosion.Corrosion > 0)
    End Function

    ''' <summary>
    ''' True when any pressure entry exceeds zero. The result is passed on to combination generation
    ''' and to the combination output.
    ''' </summary>
    Public Function IsPressure() As Boolean
        Return Riser.Pressures.Any(Function(pressure) pressure.Pressure > 0)
    End Function

    ''' <summary>
    ''' Guyed means at least one guy set exists, whatever the number of guys per set.
    ''' </summary>
    Public Function IsGuyed() As Boolean
        Return Riser.GuySys.GuySets.Count > 0
    End Function

    Public Function IsLined() As Boolean
        Return Riser.IsLined
    End Function

    ''' <summary>
    ''' Hot is judged from the riser materials against the installation temperature in Settings, so
    ''' changing that setting can change both the configurations and the combinations.
    ''' </summary>
    Public Function IsHot() As Boolean
        Return Riser.RisMatls.AnyHot(Settings.InstallationTemperature)
    End Function

#Region "File IO"
    ''' <summary>
    ''' This class exposes no user-input entries or help of its own. Both interface members return
    ''' Nothing, so callers must handle a Nothing result.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Reads or writes the whole project file through shared file-IO state. ReadOrWrite1 selects
    ''' the direction and is upper-cased, so "read" and "Read" both work. Global validation is
    ''' switched off while objects are only partly loaded and switched back on at the end, and a
    ''' read is then followed by a full validation.
    ''' </summary>
    Sub FileIOTop(ReadOrWrite1 As String)
        ValidationClass.DisableGlobalValidation = True

        Dim junk As String = ""
        ValretroFileIO.ReadOrWrite = ReadOrWrite1
        Dim V As String = ""
        ValretroFileIO.ReadOrWrite = UCase(ValretroFileIO.ReadOrWrite)
        ' An empty name or the "*.stk" pattern means the project has never been saved under a real
        ' name, so nothing is read or written.
        If (Len(FileMgmt.CurrentFileName) = 0 Or FileMgmt.CurrentFileName = "*.stk") Then
            ValretroBox.Show("You must select 'File-Save As' on the main menu to save the file.  Caution file is not saved.")
            Return
        End If
        'Check version level of the file being read 
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ' A file in the older layout starts with a "= VERSION" token followed by its version
            ' number. Such files are rejected with a message. Any other first token rewinds the
            ' file to its start, so the normal reader below sees the whole file.
            Dim Num As Integer = FreeFile()
            Try
                FileOpen(Num, FileMgmt.CurrentFileName, OpenMode.Input, OpenAccess.Read) 'Open Read File

                FileSystem.Input(Num, V)
                If Trim(UCase(V)) = "= VERSION" Then
                    FileSystem.Input(Num, V)
                    Dim Ver As Integer = Int(V)

                    FileClose(Num)
                    ValretroBox.Show("The file(" + FileMgmt.CurrentFileName + ") is version " + Ver.ToString + "." + Environment.NewLine + Environment.NewLine +
                                 "It is not able to be imported into the current version of ValretroStack due to significant changes to the structure of input files." +
                                 Environment.NewLine + Environment.NewLine +
                                 $"Please see the Knowledge Base Article https://support.example/a/solutions/articles/43000640581<title>Opening%20ValretroStack%20v5295%20Or%20Earlier%20Files to assist with resolving this issue.",
                                 "Invalid ValretroStack File Version")
                    Return
                Else
                    ' VB file positions start at 1, so seeking to 1 puts the pointer back at the
                    ' first byte.
                    Seek(Num, 1) 'Reset the File Pointer to the start of the file
                    Seek(Num, 1)
                End If
            Catch ex As Exception
                Throw
            Finally
                ' The Finally block closes the handle on every path, including the early Return
                ' after the version message and any exception rethrown above.
                FileClose(Num)
            End Try

        End If

        If (Len(FileMgmt.CurrentFileName) = 0 Or FileMgmt.CurrentFileName = "*.stk") Then
            ValretroBox.Show("You must Do a 'Save As', file not yet saved")
            Return
        End If

        If ValretroFileIO.ReadOrWrite = "WRITE" Then
            ' Before writing, a code-access permission check for write access to the target file
            ' is made. When access is refused the user is told to save elsewhere, and nothing is
            ' written.
            Dim per As New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.Write, FileMgmt.CurrentFileName)
            If Not System.Security.SecurityManager.IsGranted(per) Then
                ValretroBox.Show($"Permission denied to write to {FileMgmt.CurrentFileName}.{vbCrLf}" +
                    "You must do a 'Save As' to write to another location.", "Permission Denied")
                Return
            End If

            ' The writer list is emptied so this save starts from a fresh set of lines. The LineIO
            ' and FileIO calls below fill it, and FileIOWriter at the end is called only when
            ' writing.
            FileIOWriterList.Clear()
        Else
            ' On a read the whole file is loaded first, so the LineIO and FileIO calls below pull
            ' values from it instead of writing.
            ValretroFileIO.ReadFile(FileMgmt.CurrentFileName, True)
        End If

        ' The same key carries different data in each direction: a read stores the file's version
        ' in DocumentVersion, and a write records the running version.
        If ValretroFileIO.ReadOrWrite = "READ" Then
            LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.DocumentVersion, 0)
        Else
            LineIO("VersionNum", Valretro_ApplicationInfo.AppInfo.CurrentVersion, 0)
        End If

        ' For an interactive read of a file saved by an older version, a copy goes to an Archive
        ' folder under the application path before anything changes. Example: "Tank.stk" at
        ' document version 4200 is copied as "Archive\Tank_v4200.stk". A name that already
        ' contains "_v" and ends with those four characters keeps its name. Copy failures are
        ' swallowed, so loading continues.
        If BatchTools.IsBatchProcess = False And ValretroFileIO.ReadOrWrite = "READ" Then

            If Valretro_ApplicationInfo.AppInfo.CurrentVersion > Valretro_ApplicationInfo.AppInfo.DocumentVersion Then
                Dim BackUp As String = IO.Path.GetFileNameWithoutExtension(FileMgmt.CurrentFileName)
                If BackUp.Contains("_v") And Right(BackUp, 4) = Valretro_ApplicationInfo.AppInfo.DocumentVersion.ToString Then
                    BackUp += ".stk"
                Else
                    BackUp += $"_v{Valretro_ApplicationInfo.AppInfo.DocumentVersion}.stk"
                End If
                Dim ArchiveDirectory As String = Valretro_ApplicationInfo.AppInfo.AppPath + "\Archive"
                IO.Directory.CreateDirectory(ArchiveDirectory)
                BackUp = ArchiveDirectory + "\" + BackUp
                Try
                    FileCopy(FileMgmt.CurrentFileName, BackUp)
                Catch ex As Exception

                End Try
            End If
        End If

        LineIO("Units", UnitsGlobal, "ENGLISH")

        ProjectInfo.FileIO(junk)


        Const str_Num_Risers As String = "Num_Risers"
        Dim NumRisers As Integer = 1
        ' FileIORiser below is handed 0 on every pass, so each pass uses the R0 and R0_LINER
        ' prefixes.
        LineIO(str_Num_Risers, NumRisers, 1) '# of risers, currently assume only 1

        ' Read and write run through the same calls in the same sequence, so one line added here
        ' makes a section both saved and loaded.
        DampCriteria.FileIO("")
        Settings.FileIO()
        Lift.FileIO(junk)
        Codes.FileIO(junk)

        For RiserNum As Integer = 0 To NumRisers - 1
            FileIORiser(0)
        Next

        ValretroLogAppend("ValretroStack.ClsRiser_Collection.FileIO LoadCombos")
        LoadCombos.FileIO(junk)
        ' Stiffening rings are set up only after the codes and risers are read, because Setup
        ' takes the stress code chosen in Codes.
        Riser.RiserStiffRings.Setup(Codes.Code_Stress, True)
        ValretroLogAppend("ValretroStack.ClsRiser_Collection.FileIO RefElevs")
        RefElevs.FileIO(junk)

        TreeViewModel.FileIO()
        Quote.FileIO(junk)
        ' A master user with an empty check-out list skips writing it; otherwise the list is
        ' written on every save. The check-out list is not read back in this routine.
        If IsValretroMasterUser AndAlso Not CheckOut.HasItems AndAlso ValretroFileIO.ReadOrWrite = "WRITE" Then
            'Do nothing.  This allows a dummy check out list to be saved with the file
        ElseIf CheckOut IsNot Nothing And ValretroFileIO.ReadOrWrite = "WRITE" Then
            ValretroLogAppend("ValretroStack.ClsRiser_Collection.FileIO CheckOut")
            CheckOut?.FileIO("CheckOut")
        End If

        ValretroLogAppend("ValretroStack.ClsRiser_Collection.FileIO Close")
        ' Buffered lines reach the disk only on a write.
        If ValretroFileIO.ReadOrWrite = "WRITE" Then FileIOWriter(FileMgmt.CurrentFileName)

        ' Validation is switched back on before ValidateMaster runs, so a freshly read project is
        ' checked against its codes once all its sections are loaded.
        ValidationClass.DisableGlobalValidation = False
        If ValretroFileIO.ReadOrWrite = "READ" Then
            ValidationClass.ValidateMaster(Me, Codes)
        End If
    End Sub
    ''' <summary>
    ''' Each riser is stored under "R" plus its number, and its liner under the same prefix with
    ''' "_LINER"; for example, 0 gives "R0" and "R0_LINER". The liner section is handled even when
    ''' the liner is not included.
    ''' </summary>
    Private Sub FileIORiser(RiserNum As Integer)
        Dim RiserName As String = $"R{RiserNum}"
        ValretroLogAppend($"ValretroStack.ClsRiser {RiserNum} FileIO")
        Riser.FileIO(RiserName)
        Riser.Liner.FileIO(RiserName + "_LINER")
    End Sub

#End Region
#Region "Analysis"

    ''' <summary>
    ''' Holds the start time for the linear and non-linear analysis
    ''' </summary>
    Private Time_Start As DateTime

    ''' <summary>
    ''' Works as a lap timer. Each read returns the seconds since the previous read (or since
    ''' Time_Start was set) and restarts the clock, so a load case's progress line shows the time
    ''' spent on the case before it. Reading it anywhere else shifts that measurement.
    ''' </summary>
    Private ReadOnly Property Time As Double
        Get
            Dim ElapseTime As TimeSpan = Date.Now - Time_Start
            Time_Start = Date.Now
            Return ElapseTime.TotalSeconds
        End Get
    End Property

#Region "Solvers"
    ''' <summary>
    ''' Non-linear P-Delta solve. For each load column the guy tensions are initialised and the load
    ''' is split into equal steps. Each step is solved on geometry deformed by the steps before it,
    ''' with gap supports iterated until stable and guy tensions updated after the step. Per-step
    ''' member forces, reactions and deflections are then combined per load number into the model's
    ''' results, and pretension effects are removed from the primary cases at the end.
    ''' </summary>
    Private Sub Solve_NonLinear(FEA As ClsRisFEA, LoadsCombo As ClsLoadCombo_Collection, LoadsPrimary As ClsLoadPrimary_Collection, IsGuyed As Boolean, _GuySys As ClsGuySys, LoadSteps As Integer, Optional ProgressSuffix As String = "")
        Try

            Const MainHeader As String = "  Solve_Nonlinear: "
            ' The guy system passed in replaces the riser's own, so later calls that read
            ' Riser.GuySys see it.
            Riser.GuySys = _GuySys
            ' Snapshots of the undeformed joints and the original restraints let each load case
            ' start from the same geometry and supports. Restraints are restored before each case
            ' and joints after it.
            Dim Joints_Orig As ClsJoint_Collection = FEA.Joints.Clone
            Dim Restraints_Orig As ClsJointRestraint_Collection = FEA.Restraints.Clone


            Time_Start = Date.Now

            ' With active gaps the full load is applied in one step, whatever step count was
            ' requested.
            If IsGap() Then LoadSteps = 1

            PerformanceLogger.ToggleMarker($"{MainHeader}")
            ' The columns follow Create_Load_Matrix: primary loads first, then combinations.
            For i As Integer = 0 To FEA.Loads.ColumnCount - 1

                Dim LoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(i)
                WPFProgress.Update($"   Load Case # {i + 1}, {LoadInfo.LoadDesc_Long} {ProgressSuffix} ({Format(Time, "0.00")} sec)")

                ' Initial guy tensions are set for each load case from its load information and
                ' the combinations before any step runs.
                If IsGuyed Then Riser.GuySys.Set_Initial_Tensions(LoadInfo, LoadsCombo, FEA.GuyTensions)

                ' Example: a column with 100 units of force at one freedom and 4 load steps gives
                ' 25 per step.
                Dim JointForces_Orig As DenseMatrix = SetupJointVector(i, FEA, LoadSteps)

                Dim MembEndForce_Collection As New ClsMembEndForce_Collection
                Dim JntDeflColRSS As New ClsJointDefl_Collection
                Dim ReactionColRSS As New ClsReactions_Collection
                FEA.Restraints = Restraints_Orig.Clone
                ' Each step's deflections are passed into the next and returned with that step
                ' added. JntDeflColRSS therefore holds the running total used to deform the
                ' geometry.
                For LoadStep As Integer = 1 To LoadSteps
                    Dim JointForcesBC_Orig As DenseMatrix
                    Dim LastStep As Boolean = False

                    ' The increment is cloned per step because the vector handed on may receive
                    ' cable preload forces on step 1 and is then used for member forces. The
                    ' original increment stays unchanged for later steps.
                    JointForcesBC_Orig = JointForces_Orig.Clone

                    Using New PerformanceLogger.Scope($"{MainHeader} Deflections")
                        JntDeflColRSS = DeflectionsForGapIterations(FEA, i, LoadStep, FEA.Restraints.AnyGap, Joints_Orig, JointForcesBC_Orig, JntDeflColRSS, False)
                    End Using

                    Using New PerformanceLogger.Scope($"{MainHeader} Member Forces and Reactions")
                        FEA.Calc_MembForces_Reactions(MembEndForce_Collection, ReactionColRSS, JointForcesBC_Orig, LoadStep)
                    End Using

                    Using New PerformanceLogger.Scope($"{MainHeader} Cable Tensions")
                        ' New guy tensions follow each step's member forces, so the next step's
                        ' cable properties reflect them.
                        Riser.GuySys.Calc_New_Tensions(LoadInfo.LoadNum, MembEndForce_Collection, FEA.Joints, FEA.GuyTensions, LoadInfo.PrimaryLoad)
                    End Using


                Next LoadStep

                Using New PerformanceLogger.Scope($"{MainHeader} Load Case Post Processing")
                    ' Results from all steps are combined per load number before they are stored.
                    ' Reaction signs are flipped before that combination.
                    FEA.MemberEndForces.Add(MembEndForce_Collection.Add_All_Iterations(LoadInfo.LoadNum), 0)
                    FEA.Flip_All_Signs(ReactionColRSS)
                    Dim ReactionColAddIterations As ClsReactions_Collection = ReactionColRSS.Add_All_Iterations(LoadInfo.LoadNum)

                    FEA.Reactions.AddRange(ReactionColAddIterations)

                    FEA.JointDeflections.Add(JntDeflColRSS, 0, "")
                    ' Joints are reset to the undeformed snapshot, so the next load case does not
                    ' start from this one's deflected shape.
                    FEA.Joints = Joints_Orig.Clone
                End Using

            Next i


            PerformanceLogger.ToggleMarker($"{MainHeader}")
            ' Runs once after all cases, because it needs the Pretension case results to subtract
            ' from the other primary cases.
            RemovePretensionFromPrimaryLoadCases(LoadsPrimary, FEA)

        Catch ex As Exception
            ' Master users break into the debugger, and the exception then propagates to the
            ' caller.
            If IsValretroMasterUser Then Stop
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Turns the solved displacement matrix into per-joint deflections for one load. Each joint's
    ''' six values occupy rows Index to Index+5, starting at MatrixRow(JointNum, 1). A single-column
    ''' Defl, as left by the non-linear path, is read from column 0 for any LoadIndex (LoadIndex 5
    ''' reads column 0); otherwise column LoadIndex is read. A restraint with a non-zero prescribed
    ''' displacement overrides the solved value: Dz for vortex loads and Dx for all other loads.
    ''' </summary>
    Private Function GetDeflections(FEA As ClsRisFEA, LoadIndex As Integer, IsVortexLoad As Boolean) As ClsJointDefl_Collection
        'Build the deflection response
        Dim JointDeflection_Collection As New ClsJointDefl_Collection
        Dim LoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(LoadIndex)
        Dim LoadIndex1 As Integer = If(FEA.Defl.ColumnCount = 1, 0, LoadIndex)

        For JointNum As Integer = 0 To FEA.Joints.Count - 1
            Dim Index As Integer = FEA.MatrixRow(JointNum, 1)
            Dim Joint As ClsJoint = FEA.Joints(JointNum)
            Dim Restraint As ClsJointRestraint = FEA.Restraints.FindRestraint(Joint.Num)
            Dim JointTags As List(Of String) = FEA.Joints(JointNum).Tags

            If IsVortexLoad Then
                Dim Dz As Double
                If Restraint IsNot Nothing AndAlso Restraint.Dz.IsNotZero Then
                    Dz = Restraint.Dz
                Else
                    Dz = FEA.Defl(Index + 2, LoadIndex1)
                End If
                With FEA.Defl
                    JointDeflection_Collection.Add(Joint,
                                               LoadInfo.LoadNum, LoadInfo.LoadDesc_Long,
                                               .Item(Index + 0, LoadIndex1), .Item(Index + 1, LoadIndex1), Dz,
                                               .Item(Index + 3, LoadIndex1), .Item(Index + 4, LoadIndex1), .Item(Index + 5, LoadIndex1))
                End With
            Else

                Dim Dx As Double
                If Restraint IsNot Nothing AndAlso Restraint.Dx.IsNotZero Then
                    Dx = Restraint.Dx
                Else
                    Dx = FEA.Defl(Index + 0, LoadIndex1)
                End If
                With FEA.Defl
                    JointDeflection_Collection.Add(Joint,
                            LoadInfo.LoadNum, LoadInfo.LoadDesc_Long,
                            Dx, .Item(Index + 1, LoadIndex1), .Item(Index + 2, LoadIndex1),
                            .Item(Index + 3, LoadIndex1), .Item(Index + 4, LoadIndex1), .Item(Index + 5, LoadIndex1))
                End With
            End If
        Next JointNum

        Return JointDeflection_Collection
    End Function
    ''' <summary>
    ''' For guyed stacks with a Pretension primary load, subtracts the Pretension case's reactions
    ''' and guy tensions from every other primary case, so those cases report only their own effect.
    ''' Combination cases and the Pretension case itself are left unchanged.
    ''' </summary>
    Private Sub RemovePretensionFromPrimaryLoadCases(LoadsPrimary As ClsLoadPrimary_Collection, FEA As ClsRisFEA)
        'Get Pretension Load
        Dim LoadPrimaryPretension As ClsLoadPrimary = LoadsPrimary.Find_LoadType("Pretension")
        If Not IsGuyed() OrElse LoadPrimaryPretension Is Nothing Then Exit Sub

        Dim PretensionLoadNum As Integer = LoadPrimaryPretension.Number

        For Each Item As FEA_LoadInfo.ClsLoadInfo In FEA.LoadInfo
            ' A case qualifies only when it is a primary load and is not the Pretension case; the
            ' factor stays 1.0 in both branches.
            Dim IsPrimaryLoad As Boolean = True
            Dim FacPretension As Double = 1.0
            If Item.LoadNum = PretensionLoadNum Then
                IsPrimaryLoad = False
                FacPretension = 1.0
            End If
            If Not Item.PrimaryLoad Then IsPrimaryLoad = False
            If IsPrimaryLoad Then
                For Each Restraint In FEA.Restraints
                    ' NoPretensionReaction holds the Pretension case's reaction and
                    ' PretensionReaction holds the current case's. The current case's reaction is
                    ' reduced in place.
                    Dim NoPretensionReaction As ClsReactions = FEA.Reactions.Find_Reactions(Restraint.JointNum, PretensionLoadNum, 0)
                    Dim PretensionReaction As ClsReactions = FEA.Reactions.Find_Reactions(Restraint.JointNum, Item.LoadNum, 0)
                    PretensionReaction.Subtract(NoPretensionReaction)
                Next Restraint

                For GuySetIndex As Integer = 0 To Riser.GuySys.GuySets.Count - 1
                    For GuyIndex As Integer = 0 To Riser.GuySys.GuysPerSet - 1
                        Dim GuyTension As ClsGuyTension = FEA.GuyTensions.LastIteration(GuySetIndex, GuyIndex, Item.LoadNum)
                        Dim Preload As Double = GuyTension.Tension
                        ' Example: a guy at 1200 under the wind case and at 1000 under Pretension
                        ' gets a new wind-case entry of 200, which keeps the wind case's actual
                        ' length.
                        Dim PreTension_NoPretens As Double = FacPretension * FEA.GuyTensions.LastIteration(GuySetIndex, GuyIndex, PretensionLoadNum).Tension
                        Dim Tension_AtGiven_Load As Double = Preload - PreTension_NoPretens
                        FEA.GuyTensions.Add(GuySetIndex, GuyIndex, Item.LoadNum, Tension_AtGiven_Load, GuyTension.ActualLength)
                    Next GuyIndex
                Next GuySetIndex
            End If

        Next Item

    End Sub
    ''' <summary>
    ''' Solves one load step, repeating the solve while gap supports change state. Each pass
    ''' rebuilds the geometry from the original joints plus the deflections accumulated so far,
    ''' refreshes the members and guy properties, applies boundary conditions, then inverts the
    ''' stiffness matrix and multiplies it by the forces. The returned collection already includes
    ''' the earlier deflections passed in, so callers treat it as the new running total.
    ''' </summary>
    Private Function DeflectionsForGapIterations(FEA As ClsRisFEA, LoadIndex As Integer, LoadStep As Integer, AnyGap As Boolean, Joints_Orig As ClsJoint_Collection, JointForces_NoBC As DenseMatrix, DeflectionsForLoad As ClsJointDefl_Collection, WriteData As Boolean) As ClsJointDefl_Collection

        Dim JointDeflectionsForLoad_SingleStep As ClsJointDefl_Collection
        Dim LoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(LoadIndex)

        ' A load counts as vortex when its lower-cased description contains "vortex", or when it
        ' is a combination whose lower-cased description contains the letter "v" anywhere, such as
        ' "D + V". Vortex loads switch the matrix setup and take the prescribed Dz instead of Dx.
        Dim IsVortexLoad = LoadInfo.LoadDesc_Long.ToLower.Contains("vortex") Or (LoadInfo.PrimaryLoad = False AndAlso LoadInfo.LoadDesc_Long.ToLower.Contains("v"))

        Const MainHeader2 As String = "    Deflections: "

        Dim DoNewAnal As Boolean = False
        Dim IterationNumber As Integer = 1
        Do
            'Next Iteration and setup the values to be used for the next iteration of the analysis
            Dim MainHeader3 As String = $"  GapIteration = {IterationNumber}, IsVortexLoad = {IsVortexLoad}"
            If WriteData AndAlso DeflectionsForLoad.Count > 0 Then DeflectionsForLoad.ConsoleWriteLine(FEA.Restraints, "    ")

            Using New PerformanceLogger.Scope($"{MainHeader2}Set Gap To Zero")
                ' Gaps are reset to zero only on the first pass; later passes keep the restraint
                ' state that the engagement check left.
                If IterationNumber = 1 AndAlso AnyGap Then
                    FEA.Restraints.SetGapToZero()
                End If
            End Using

            'add in the deflections angles and properties associated with the next iteration
            Dim Joints As ClsJoint_Collection
            Using New PerformanceLogger.Scope($"{MainHeader2}Joints_Orig.Clone")
                Joints = Joints_Orig.Clone
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}Joints_Deflected.Clone")
                ' On the first pass of a case's first step the accumulated list is empty, so the
                ' model starts from the undeformed geometry.
                FEA.Joints = Joints.Joints_Deflected(DeflectionsForLoad, LoadInfo.LoadNum).Clone
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}UpdateJoints")
                FEA.Members.UpdateJoints(FEA.Joints)
            End Using

            Dim JointForcesBC
            Dim KGlob_BC_Inv As DenseMatrix
            Dim AnyGapEngaged

            Using New PerformanceLogger.Scope($"{MainHeader2}Set_Guy_Memb_Props")
                ' Cable preload is applied into the caller's force vector only on the first load
                ' step. Guy member properties are refreshed from the current tensions on every
                ' pass.
                If LoadStep = 1 And IsGuyed() Then FEA.Apply_Cable_Preload_Forces(LoadInfo.LoadNum, JointForces_NoBC)
                If IsGuyed() Then Riser.GuySys.GuySets.Set_Guy_Memb_Props(FEA.Members, LoadInfo.LoadNum, FEA.GuyTensions)
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}JointForces_NoBC.clone")
                ' Setup_Matrices works on a clone, so the boundary conditions it applies do not
                ' alter the caller's vector between passes.
                JointForcesBC = JointForces_NoBC.Clone
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}Setup_Matrices")
                FEA.Setup_Matrices(JointForcesBC, IsVortexLoad)
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}KGlobBC.Inverse")
                Try
                    ' Any failure of the inversion is logged, breaks into the debugger for master
                    ' users, and is rethrown.
                    KGlob_BC_Inv = FEA.KGlobBC.Inverse
                Catch ex As Exception
                    ValretroLogAppend("Error: ClsStackSys.DeflectionsForGapIterations - FEA.KGlobBC.Inverse")
                    If IsValretroMasterUser Then Stop
                    Throw ex
                End Try
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader2}Flex.Multiply")
                ' Defl becomes a single column for this load, which is why GetDeflections reads
                ' column 0 in this path.
                FEA.Defl = KGlob_BC_Inv.Multiply(JointForcesBC)
            End Using

            'Get the deflections for this particular step
            Using New PerformanceLogger.Scope($"{MainHeader2}GetDeflections")
                JointDeflectionsForLoad_SingleStep = GetDeflections(FEA, LoadIndex, IsVortexLoad)
            End Using

            If WriteData Then
                JointDeflectionsForLoad_SingleStep.ConsoleWriteLine(FEA.Restraints, "      ")
            End If

            Using New PerformanceLogger.Scope($"{MainHeader2}Any Gap Engaged")
                ' Earlier deflections are added before the gap test, so engagement is judged on
                ' the total displacement.
                JointDeflectionsForLoad_SingleStep.Add(DeflectionsForLoad, 0, "")
                AnyGapEngaged = FEA.Restraints.AnyGapEngaged(JointDeflectionsForLoad_SingleStep, LoadInfo.LoadNum, IsVortexLoad)
            End Using
            If WriteData Then
                FEA.Restraints.ConsoleWriteline("      ")
            End If
            ' The loop ends only when the model has no gaps or no gap is engaged; each pass with
            ' an engaged gap repeats the solve.
            If AnyGap AndAlso AnyGapEngaged Then
                IterationNumber += 1
            Else
                DoNewAnal = True
            End If
        Loop Until DoNewAnal

        Return JointDeflectionsForLoad_SingleStep

    End Function
    ''' <summary>
    ''' Copies one load column into an n-by-1 matrix and scales it by 1/LoadSteps. The division is
    ''' floating point, so a LoadSteps of zero gives infinite forces.
    ''' </summary>
    Private Function SetupJointVector(LoadIndex As Integer, FEA As ClsRisFEA, LoadSteps As Integer) As DenseMatrix
        Dim JointForces_Orig As New DenseMatrix(FEA.Loads.Column(LoadIndex).Count, 1)
        JointForces_Orig.SetColumn(0, FEA.Loads.Column(LoadIndex))

        JointForces_Orig = JointForces_Orig.Multiply(1 / LoadSteps)
        Return JointForces_Orig
    End Function
    ''' <summary>
    ''' Linear solve of all load columns at once. The load matrix is copied to LoadsBC,
    ''' Setup_Matrices applies the boundary conditions, and the constrained stiffness is inverted
    ''' once and multiplied by every column. Deflections are then extracted column by column. Member
    ''' forces and reactions are computed from an unconstrained copy of the loads with step 0, and
    ''' then the reaction signs are flipped.
    ''' </summary>
    Public Sub Solve_Linear(ByRef FEA As ClsRisFEA, Optional ProgressSuffix As String = "")
        Const MainHeader As String = "  Solve_Linear: "
        Using New PerformanceLogger.Scope($"{MainHeader}Loads.Clone")
            FEA.LoadsBC = FEA.Loads.Clone
        End Using


        Using New PerformanceLogger.Scope($"{MainHeader}Setup Matrices")
            FEA.Setup_Matrices(FEA.LoadsBC, False)
        End Using

        Dim KGlob_BC_Inv As DenseMatrix
        Using New PerformanceLogger.Scope($"{MainHeader}KGlobBC.Inverse")
            Try

                KGlob_BC_Inv = FEA.KGlobBC.Inverse
            Catch ex As Exception
                ValretroLogAppend("Error: ClsStackSys.Solve_Linear - FEA.KGlobBC.Inverse")
                If IsValretroMasterUser Then Stop
                Throw ex
            End Try
        End Using

        Using New PerformanceLogger.Scope($"{MainHeader}Flex.Multiply(LoadsBC)")
            FEA.Defl = KGlob_BC_Inv.Multiply(FEA.LoadsBC)
        End Using

        Using New PerformanceLogger.Scope($"{MainHeader}Deflections")
            ' Deflections are cleared first, so solving the same model again does not duplicate
            ' them.
            FEA.JointDeflections.Clear()
            For LoadIndex = 0 To FEA.Loads.ColumnCount - 1
                Dim LoadInfo As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo(LoadIndex)
                FEA.JointDeflections.AddRange(GetDeflections(FEA, LoadIndex, False))
            Next LoadIndex
        End Using


        Using New PerformanceLogger.Scope($"{MainHeader}Member Forces & Reactions")
            FEA.Calc_MembForces_Reactions(FEA.MemberEndForces, FEA.Reactions, FEA.Loads.Clone, 0)
            FEA.Flip_All_Signs(FEA.Reactions)
        End Using


    End Sub
#End Region
#Region "Linear"
    ''' <summary>
    ''' Set to Nothing at the start of AnalysisMain and filled after the primary loads, so outside
    ''' callers see the combinations from the last run that reached that point.
    ''' </summary>
    Public Property ComboLoads As ClsLoadCombo_Collection
    ''' <summary>
    ''' Performs the complete analysis of the stack.
    ''' </summary>
    ''' <param name="DampPadEst">Indicates that an analysis of a damping pad using arbitrary units is being performed</param>
    Public Function AnalysisMain(Optional DampPadEst As Boolean = False, Optional Retirement As Boolean = False) As ClsOutput_Collection
        ' Runs the full static design analysis and returns the report. On failure it returns
        ' whatever part of the report was built before the error.
        Dim g As New ClsOutput_Collection()
        Try
            ' Performance logging is switched off for the run, and markers left from earlier runs
            ' are removed.
            PerformanceLogger.Enabled = False 'Turn off logging

            PerformanceLogger.DeleteAllMarkers()


            Const MainHeader As String = "Analysis Main:"
            PerformanceLogger.StartMarker($"{MainHeader}")
            Using New PerformanceLogger.Scope($"{MainHeader}ValretroLogAppend")
                ValretroLogAppend("MainAnalysis")
            End Using


            ' A full collection before the run, and another in Finally, release memory held by
            ' models from previous analyses.
            Using New PerformanceLogger.Scope($"{MainHeader}GC.Collect")
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End Using


            ComboLoads = Nothing
            ' Guyed stacks cannot be analysed under the None or Standard license levels in
            ' interactive use. In that case Nothing is returned instead of an empty report, and
            ' callers must handle it.
            If IsGuyed() AndAlso SecurityLibrary.LicenseLevel.In("None", "Standard") AndAlso BatchTools.IsBatchProcess = False Then
                ValretroBox.Show("This file has guy wires, and guy wires can not be analyzed using the Standard version of ValretroStack.  Please contact Valretro to get a quote to upgrade to the Pro version.")
                Return Nothing
            End If

            'Clear all of the Check Outputs from previous runs of the program
            CheckOut.Clear()


            ' Configurations must exist before Loads_Combo runs, because every combination is
            ' multiplied over them.
            Using New PerformanceLogger.Scope($"{MainHeader}Config Setup")
                WPFProgress.Update("Setup")
                'Create the unique configurations to be run
                ConfigsSetup()
            End Using


            Using New PerformanceLogger.Scope($"{MainHeader}SequenceAll")
                ' Only included risers are sequenced. Risers always lists the liner, so this
                ' filter keeps an unused liner out.
                For Each Ris In Risers.Where(Function(Ris1) Ris1.Include)
                    Ris.SequenceAll()
                Next Ris
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader}InputEcho")
                g.Add(InputEcho(0))
            End Using

            Using New PerformanceLogger.Scope($"{MainHeader}AnalysisDynamic")
                ' The modal analysis fills FEA_Dynamic, and Loads_Primary reads its
                ' minimum-frequency and minimum-period models, so this step must come first.
                g.Add(AnalysisDynamic("Stack "))
            End Using

            Dim FEAStack As ClsRisFEA
            Using New PerformanceLogger.Scope($"{MainHeader}FEA Setup")
                WPFProgress.Update("Setup Structural Analysis Model")
                ' The static model is built from the first configuration only. The direction and
                ' hot flags of each combination travel with that combination's own configuration.
                FEAStack = FEA_Setup(Configs(0))
                WorstRisStresses = New ClsWorstRisStress_Collection(FEAStack.RisElems.Count)
            End Using

            Dim StackPrimaryLoads As ClsLoadPrimary_Collection
            Using New PerformanceLogger.Scope($"{MainHeader}PrimaryLoads")
                WPFProgress.Update("Generate Primary Loads")
                ' DynMode_Vortex is updated ByRef with the governing vortex mode, and the
                ' primary-load output is added to the report as it is made.
                StackPrimaryLoads = Loads_Primary(0, "Stack ", FEA_Dynamic.FEA_MinFreq, FEA_Dynamic.FEA_MinPeriod(1), FEA_Dynamic, DynMode_Vortex, FEAStack, g)
                g.Add(StackPrimaryLoads.Generate_Output)
            End Using

            ' A damping pad estimate for master users stops here, before the combinations and the
            ' solve.
            If DampPadEst AndAlso (DampCriteria.Vortex_Device = "Damping Pad") AndAlso IsValretroMasterUser Then
                ValretroLogAppend("DampPadEst")
                g.Add(Riser.DampPad.Estimate_Damping(FEA_Dynamic, DampPadEst))
                Return g
            End If

            Using New PerformanceLogger.Scope($"{MainHeader}ComboLoads")
                'Stack Combo Loads
                WPFProgress.Update("Generate Combo Loads")
                ' Combination numbers continue after the primary loads, matching the column order
                ' that Create_Load_Matrix builds next.
                ComboLoads = Loads_Combo(StackPrimaryLoads)
                g.Add(ComboLoads.Generate_Output(StackPrimaryLoads, IsPressure))
            End Using

            'Put everything together in order to perform the analyses
            'Create the load vector that corresponds to each of the loads, primary & combined loads, to be analyzed
            Using New PerformanceLogger.Scope($"{MainHeader}Create_Load_Matrix")
                WPFProgress.Update("Perform Analysis")
                ' Create_Load_Matrix appends one entry per column to FEAStack.LoadInfo, which both
                ' solvers use to label and number the cases.
                FEAStack.Loads = Create_Load_Matrix(FEAStack.Joints, StackPrimaryLoads, ComboLoads, FEAStack.LoadInfo)
            End Using

            ' Input files for an external solver are written only for master users who have that
            ' setting on.
            If Settings.StaadPro AndAlso IsValretroMasterUser Then
                Using New PerformanceLogger.Scope($"{MainHeader}StaadPro")
                    g.Add(AnalysisStaadPro(FEAStack, StackPrimaryLoads, ComboLoads))
                End Using
            End If

            'First perform the structural analysis
            PerformanceLogger.StartMarker($"{MainHeader}Solver")
            ' The linear path runs only when the non-linear setting is off and no active gap
            ' exists. Otherwise the stepped solver runs with Settings.LoadSteps.
            If Not Settings.Nonlinear AndAlso Not IsGap() Then
                WPFProgress.Update($"Analysis Linear")
                ValretroLogAppend("Solve_Linear")
                Solve_Linear(FEAStack)
            Else
                WPFProgress.Update($"Analysis Non-Linear")
                ValretroLogAppend("Solve_Non-Linear")
                Solve_NonLinear(FEAStack, ComboLoads, StackPrimaryLoads, IsGuyed(), Riser.GuySys, Settings.LoadSteps)
            End If
            PerformanceLogger.StopMarker($"{MainHeader}Solver")


            'Print the results to the report
            Using New PerformanceLogger.Scope($"{MainHeader}Post Processing")
                ' With a liner, each riser's sections are nested one level down under a header for
                ' that riser. With only the main riser they stay at level 0 and no extra header is
                ' added.
                Dim RiserNameCount As Integer = If(RiserNames.Count > 1, 1, 0)

                For Each RiserName As String In RiserNames
                    Dim g2 As New OutputResultCollection
                    g2.Add(AnalysisRiserStress(RiserNameCount, FEAStack, ComboLoads, StackPrimaryLoads, RiserName))
                    g2.Add(AnalysisDeflections(RiserNameCount, FEAStack, ComboLoads, RiserName))
                    g2.AddRange(AnalysisDetails(RiserNameCount, FEAStack, ComboLoads))

                    If RiserNames.Count > 1 Then
                        g.AddHdr(0, $"{RiserName}Analysis", $"{RiserName}Analysis Results are Provided in this Section of the Report", "", g2.Result, HorizontalAlignment.Center)
                        g.AddBlank()
                    End If
                    g.Add(g2.Output)

                Next RiserName
                g.Add(AnalysisReactions(FEAStack))
            End Using

            ' Retirement runs keep WorstRisStresses so that AnalysisRetirement can clone it;
            ' normal runs drop it.
            If Retirement = False Then
                WorstRisStresses = Nothing
            End If
            CheckOut.Add("Finished", True)
            PerformanceLogger.StopMarker($"{MainHeader}")
            PerformanceLogger.DisplayAllMarkers()

        Catch ex As Exception
            ' When validation has unresolved errors, a plain message is shown instead of the
            ' exception. Otherwise the exception is shown on the UI thread through
            ' Dispatcher.Invoke.
            Dim ShowErr As Exception = ex
            If IsValretroMasterUser Then Stop
            If ValidationClass.AllErrors.Any(Function(x) x.Severity = Severity.Error) Then
                ValretroBox.Show("The Analysis was not able to complete due to unresolved error(s), please Perform Analysis again after resolving any errors listed under Issues on the Analysis Settings Screen", "Analysis Not Complete")
            Else
                Application.Current.Dispatcher.Invoke(
                    Sub()
                        WPFError.ShowMessage(ShowErr)
                    End Sub)
            End If
        Finally
            GC.Collect(2)
            GC.WaitForPendingFinalizers()
        End Try
        Return g
    End Function

    ''' <summary>
    ''' Performs the lifting analysis of the stack.
    ''' </summary>
    Public Function AnalysisLift() As ClsOutput_Collection
        ' Lift mode is signalled to other code through Lift.Active and the global IsLiftAnalysis,
        ' which change the deflection limits and the input echo. Both are reset at the end, except
        ' IsLiftAnalysis in batch runs.
        Lift.Active = True
        IsLiftAnalysis = True

        Dim g As New ClsOutput_Collection()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        'Clear all of the Check Outputs from previous runs of the program
        CheckOut.Clear()

        WPFProgress.Update("Setup")
        'Create the unique configurations to be run
        ConfigSetupLift()

        Dim TOCLevel = 0
        g.Add(InputEchoLift(TOCLevel, "Stack "))


        WPFProgress.Update("Setup Structural Analysis Model")
        ' One model per lift angle is built from the configurations that ConfigSetupLift just
        ' made.
        Dim FEAStack_Col As ClsRisFEA_Collection = FEA_Setup_Col(Configs, Lift)
        ' This local collection gathers the worst stresses over every angle; the class field of
        ' the same name is not touched by this method.
        Dim WorstRisStresses As New ClsWorstRisStress_Collection(FEAStack_Col(0).RisElems.Count)

        WPFProgress.Update("Generate Primary Loads")
        Dim StackPrimaryLoads As ClsLoadPrimary_Collection = Loads_Lift(FEAStack_Col(0))
        g.Add(StackPrimaryLoads.Generate_Output)
        Dim g_ASD As New ClsOutput_Collection
        Dim ASD_Results As New ClsOutput_Collection
        Dim g_StressLimit As New ClsOutput_Collection
        Dim g_DeflLimit As New ClsOutput_Collection
        Dim g_Cone As New ClsOutput_Collection

        Dim LiftAngle_List As New List(Of Double)
        Dim Lift_Lift_List As New List(Of Double)
        Dim Lift_Tail_List As New List(Of Double)
        Dim LiftImpact_Lift_List As New List(Of Double)
        Dim LiftImpact_Tail_List As New List(Of Double)


        WPFProgress.Update("Perform Analysis")
        Dim AnalysisCount As Integer = 1
        Dim g2 As New OutputResultCollection

        ' Allowable stresses are reported once, from the first angle's model.
        Dim AllowableStress As ClsOutput_Collection = Codes.RiserAllowableStress(1, "Stack ", FEAStack_Col(0))
        For AnalysisNumber = 0 To FEAStack_Col.Count - 1
            Dim FEAStack = FEAStack_Col(AnalysisNumber)

            Dim CheckString As String
            CheckString = "Analysis " + AnalysisCount.ToString + ": "
            WPFProgress.Update(CheckString + "Generate Combo Loads")
            ' Primary loads and the two lift combinations are rebuilt for each angle's model. The
            ' combinations are numbered load 3 (dead) and load 4 (dead plus impact).
            Dim StackPrimaryLoadsLiftAnal As ClsLoadPrimary_Collection = Loads_Lift(FEAStack)
            Dim ComboLoadsLiftAnal As ClsLoadCombo_Collection = Loads_Combo_Lift(FEAStack, StackPrimaryLoadsLiftAnal, Lift)
            ComboLoadsLiftAnal.ASD = True
            If AnalysisNumber = 0 Then g.Add(ComboLoadsLiftAnal.Generate_Output(StackPrimaryLoadsLiftAnal, IsPressure))
            FEAStack.Loads = Create_Load_Matrix(FEAStack.Joints, StackPrimaryLoadsLiftAnal, ComboLoadsLiftAnal, FEAStack.LoadInfo)
            If AnalysisNumber = 0 Then g.Add(FEAStack.Restraints.Restraint_Summary(FEAStack.Joints))

            WPFProgress.Update(CheckString + "Perform Analysis")
            ' This calls the model's own Solve_Linear, not the one in this class.
            FEAStack.Solve_Linear()


            g2.Add(Codes.Perform_Analysis_Lift(0, "Stack ", FEAStack, StackPrimaryLoadsLiftAnal, ComboLoadsLiftAnal, WorstRisStresses, AnalysisNumber, g_Cone))
            ' The deflection table is taken from the first angle only, and only its first output
            ' item is kept.
            If AnalysisNumber = 0 Then CType(g, List(Of ReportItem)).Add(AnalysisDeflections(0, FEAStack, ComboLoadsLiftAnal, GlobalValretroStack.StackSys.RiserNames(0)).Output(0))
            WPFProgress.Update(CheckString + "Reactions")
            If IsValretroMasterUser AndAlso Riser.IsSpring Then
                g_ASD.Add(FEAStack.Reactions.Summary1(FEAStack))
            Else
                g_ASD.Add(FEAStack.Reactions.Summary(FEAStack))
            End If

            ' The first restraint is read as the lifting point. Below 90 degrees the second
            ' restraint is read as the tailing point; at 90, tailing loads are recorded as 0.
            ' Example: angles 0, 45 and 90 give three rows, and the last has zero tailing load.
            Dim JointRestraint1 As ClsJointRestraint = FEAStack.Restraints(0)

            LiftAngle_List.Add(FEAStack.Config.RiserAngle)
            Dim Reactions1 As ClsReactions = FEAStack.Reactions.Find_Reactions(JointRestraint1.JointNum, 3, 0)
            ' Vertical reactions under loads 3 and 4 are stored in pounds for the two summary
            ' tables.
            Lift_Lift_List.Add(CDbl(Reactions1.Fy.Pounds))
            Reactions1 = FEAStack.Reactions.Find_Reactions(JointRestraint1.JointNum, 4, 0)
            LiftImpact_Lift_List.Add(CDbl(Reactions1.Fy.Pounds))

            If FEAStack.Config.RiserAngle < 90 Then
                JointRestraint1 = FEAStack.Restraints(1)
                Reactions1 = FEAStack.Reactions.Find_Reactions(JointRestraint1.JointNum, 3, 0)
                Lift_Tail_List.Add(CDbl(Reactions1.Fy.Pounds))
                Reactions1 = FEAStack.Reactions.Find_Reactions(JointRestraint1.JointNum, 4, 0)
                LiftImpact_Tail_List.Add(CDbl(Reactions1.Fy.Pounds))
            Else
                Lift_Tail_List.Add(0)
                LiftImpact_Tail_List.Add(0)
            End If

            WPFProgress.Update("Analyzing the Cones")
            g_DeflLimit.Add(Riser.Dims.DiameterCol.Cones.Cone_analysis(TOCLevel, FEAStack, ComboLoadsLiftAnal, True, CheckOut).Output)

            WPFProgress.Update("Analyzing the Structural Flanges")
            g_StressLimit.Add(Riser.StrucFlanges.StrucFlg_Analysis(0, FEAStack, ComboLoadsLiftAnal, Codes.Code_Stress, True, Flg_Bolt_Spacing_Multiple(), Flg_Bolt_Spacing(), CheckOut).Output)
        Next AnalysisNumber
        WPFProgress.Update("Prepare Output")

        g.Add(AllowableStress)

        g.Add(WorstRisStresses.WorstSummary(TOCLevel, "Stack ", CheckOut).Output)

        g.Add(g2.Output)
        g.Add(g_StressLimit)

        g.Add(g_DeflLimit)

        g.Add(ASD_Results)


        Dim LiftingTable As New Reports.Add.ClsTableData(Me, TOCLevel, "Lifting Reactions (Dead Load)", "Lifting Reactions Summary - Dead Load", "* Angle of Lift relative to grade.  0 Deg is Horizontal and 90 Deg is vertical", False, True)
        LiftingTable.Cols.AddDouble("Lift Angle", "", PublicUnits.Unit.Angular.Degrees.Places2, LiftAngle_List)
        LiftingTable.Cols.AddDouble("Lifting Load", "", PublicUnits.Unit.Force.Lb_N, Lift_Lift_List)
        LiftingTable.Cols.AddDouble("Tailing Load", "", PublicUnits.Unit.Force.Lb_N, Lift_Tail_List)

        g.Add(LiftingTable.Output(AddBlankLine:=True))
        LiftingTable = Nothing

        Dim LiftingTableImpact As New Reports.Add.ClsTableData(Me, TOCLevel, "Lifting Reactions (Impact Load)", "Lifting Reactions Summary - Dead + Impact Load", "* Angle of Lift relative to grade.  0 Deg is Horizontal and 90 Deg is vertical", False, True)
        LiftingTableImpact.Cols.AddDouble("Lift Angle", "", PublicUnits.Unit.Angular.Degrees.Places2, LiftAngle_List)
        LiftingTableImpact.Cols.AddDouble("Lifting Load", "", PublicUnits.Unit.Force.Lb_N, LiftImpact_Lift_List)
        LiftingTableImpact.Cols.AddDouble("Tailing Load", "", PublicUnits.Unit.Force.Lb_N, LiftImpact_Tail_List)

        g.Add(LiftingTableImpact.Output(AddBlankLine:=True))
        LiftingTableImpact = Nothing

        'Set the Dims to Lifting Dims            
        Lift.Wt = Riser.Weights(0).Item("Dead").Weight
        ' After the analyses, the lift summary values are taken from the dead weight and from the
        ' riser diameter, thickness and material at the upper and lower lift elevations.
        Lift.COG = Riser.Weights(0).Item("Dead").COG
        Lift.Lift_Dcyl = Riser.Dims.FindOD(Lift.LiftUpr, 0).Inches.Value
        Lift.Lift_Tcyl = Riser.Dims.FindThk(Lift.LiftUpr, False, 0).Inches.Value
        Lift.Lift_Matl = Riser.RisMatls.FindMaterial(Lift.LiftUpr).MaterialSpecificationLookup
        Lift.Tail_Dcyl = Riser.Dims.FindOD(Lift.LiftLwr, 0).Inches.Value
        Lift.Tail_Tcyl = Riser.Dims.FindThk(Lift.LiftLwr, False, 0).Inches.Value
        Lift.Tail_Matl = Riser.RisMatls.FindMaterial(Lift.LiftLwr).MaterialSpecificationLookup

        'Set Lifting Options as In active
        Lift.Active = False
        ' In batch processing IsLiftAnalysis stays set after the lift run.
        If BatchTools.IsBatchProcess = False Then
            IsLiftAnalysis = False
        End If

        Return g

    End Function
    ''' <summary>
    ''' Fills Configs with one cold, uncorroded configuration per lift angle, stepping from 0 up to
    ''' StartAngle. Example: _90Deg gives only 0; _45Deg gives 0, 45 and 90; _10Deg gives ten
    ''' angles; _5Deg gives nineteen.
    ''' </summary>
    Private Sub ConfigSetupLift()
        'Clear out all of the previous items

        Configs.Clear()
        'First determine the angles to be used in the analysis
        Dim AngleInc As Double
        Dim StartAngle As Double

        Select Case Lift.LiftAngles
            Case enumLiftAngles._90Deg
                AngleInc = 90
                StartAngle = 0
            Case enumLiftAngles._45Deg
                AngleInc = 45
                StartAngle = 90
            Case enumLiftAngles._10Deg
                AngleInc = 10
                StartAngle = 90
            Case enumLiftAngles._5Deg
                AngleInc = 5
                StartAngle = 90
        End Select


        ' The angle goes into the riser-angle slot with direction 0; AnalysisLift reads it back as
        ' Config.RiserAngle for its tables.
        For Angle As Double = 0 To StartAngle Step AngleInc
            Configs.Add(False, False, 0, Angle, $"Lift Angle {Angle} Deg", False)
        Next Angle

    End Sub
    ''' <summary>
    ''' Prepares the riser and echoes its inputs for a lift run. The riser is sequenced with all
    ''' five options on, stiffening rings are set up for the stress code, and section properties,
    ''' weights and effective lengths are reported. Setting MyRiser to Nothing only drops the local
    ''' reference.
    ''' </summary>
    Private Function InputEchoLift(TOCLevel As Integer, RiserType As String) As ClsOutput_Collection
        Dim g As New ClsOutput_Collection
        Dim MyRiser = Riser

        MyRiser.SequenceAll(True, True, True, True, True)

        g.Add(InputEcho(TOCLevel))

        MyRiser.RiserStiffRings.Setup(Codes.Code_Stress, True)

        g.Add(MyRiser.RisElems.SectionProperties(TOCLevel, RiserType, True))

        'Display the weight data
        g.Add(MyRiser.CalcWeightSummary(0, CheckOut))
        MyRiser.CalcRisEffLen(True)
        MyRiser = Nothing

        Return g
    End Function
    ''' <summary>
    ''' Evaluates the retirement thickness of the structure
    ''' </summary>
    ''' <returns></returns>
    Public Function AnalysisRetirement() As ClsOutput_Collection
        ' Finds retirement thicknesses through repeated full analyses. A first run sets corrosion
        ' so that each element is left 0.125 thick. Each loop then asks the retirement collection
        ' for a new corrosion estimate, reruns AnalysisMain in retirement mode, and records the
        ' corrosion and the worst stresses. The loop ends when every recorded case passes.
        Dim Retirement As New ClsRetirement_Collection()
        Dim g As New ClsOutput_Collection()
        Dim MyRiser = Riser

        MyRiser.Dims.CorrosionCol.Clear()

        MyRiser.SequenceAll()
        WorstRisStresses = New ClsWorstRisStress_Collection(MyRiser.RisElems.Count)

        ' Example: an element 0.375 thick gets a corrosion value of 0.25, which leaves 0.125.
        Set_Corrosion_MinThk(0.125)

        AnalysisMain(False, True)

        Retirement.Add(MyRiser.Dims.CorrosionCol.Clone, WorstRisStresses.Clone)

        g.AddHdr(0, "Retirement Thickness", "Retirement Thickness", "", "NEUTRAL")
        g.AddBlank()


        Dim count As Integer = 0
        Dim Pass As Boolean
        Dim Failures As Integer

        ' AllPass reports the failure count ByRef, and that count feeds the progress line of the
        ' next pass.
        Retirement.AllPass(Failures)

        Do
            count += 1
            WPFProgress.Update("Iteration # " & count.ToString & "  Failures = " & Failures.ToString)
            'Analysis
            WorstRisStresses = New ClsWorstRisStress_Collection(MyRiser.RisElems.Count)
            MyRiser.Dims.CorrosionCol = Retirement.Est_Corrosion_BruteForce()

            ' Stress entries must line up one to one with corrosion entries; a mismatch breaks
            ' into the debugger through Stop.
            If WorstRisStresses.Count <> MyRiser.Dims.CorrosionCol.Count Then
                Stop
            End If
            AnalysisMain(Retirement:=True)
            Retirement.Add(MyRiser.Dims.CorrosionCol.Clone, WorstRisStresses.Clone)

            Pass = Retirement.AllPass(Failures)
        Loop Until Pass

        g.Add(Retirement.Generate_Output)

        ' The corrosion collection is disposed once the report is built.
        MyRiser.Dims.CorrosionCol.Dispose()

        Return g
    End Function
#End Region
#Region "Dynamic"

    ''' <summary>
    ''' Holds all of the global FEA for dynamic analyses
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized> Dim FEA_DynamicCollection As ClsRisFEA_Collection

    ''' <summary>
    ''' Runs the natural frequency analysis: one model per configuration in Configs_NF, each with
    ''' its matrices set up and its mode shapes solved. Frequency and mode summaries follow for the
    ''' number of modes in DampCriteria. The resulting FEA_Dynamic is read later by the load
    ''' generators.
    ''' </summary>
    Public Function AnalysisDynamic(RiserType As String) As ClsOutput_Collection
        Dim g As New ClsOutput_Collection

        Dim MainStack As Boolean = RiserType.In("Stack ")


        WPFProgress.Update($"{RiserType} - Calculate Frequencies and Mode Shapes")
        FEA_Dynamic = FEA_Setup_Col(Configs_NF, FreqAnal:=True)

        WPFProgress.Update($"{RiserType} - Setup FEA for each configuration")
        For Each FEA As ClsRisFEA In FEA_Dynamic
            WPFProgress.Update($"    {FEA.Config.Desc}: Setup Matrices")
            FEA.Setup_Matrices(FEA.LoadsBC, False)
            WPFProgress.Update($"    {FEA.Config.Desc}: Solve Modes")
            FEA.Solve_Modes()

        Next FEA

        WPFProgress.Update($"     Frequency Summary")
        g.Add(FEA_Dynamic.Summary_Frequency(DampCriteria.NumOfModes, CheckOut))

        WPFProgress.Update($"     Mode Summary")
        g.Add(FEA_Dynamic.Summary_Mode(DampCriteria.NumOfModes))

        Return g
    End Function
#End Region
    ''' <summary>
    ''' Checks the riser details against the combination results in a fixed order. Cones, structural
    ''' flanges and breach openings come first, then nozzle loads when that flag is on. The
    ''' baseplate and support chair follow unless their type is "None", then guy wires and lugs for
    ''' guyed stacks, and finally the floor.
    ''' </summary>
    Private Function AnalysisDetails(TOCLevel As Integer, FEA As ClsRisFEA,
                             ComboLoads As ClsLoadCombo_Collection) As OutputResultCollection

        Dim g As New OutputResultCollection

        WPFProgress.Update($"Analyzing the Cones")
        g.Add(Riser.Dims.DiameterCol.Cones.Cone_analysis(TOCLevel, FEA, ComboLoads, False, CheckOut))

        WPFProgress.Update($"Analyzing the Structural Flanges")
        g.Add(Riser.StrucFlanges.StrucFlg_Analysis(TOCLevel, FEA, ComboLoads, Codes.Code_Stress, False, Flg_Bolt_Spacing_Multiple(), Flg_Bolt_Spacing(), CheckOut))
        WPFProgress.Update($"Analyzing the Breach Openings")
        g.Add(Riser.BreachCol.Analysis(TOCLevel, FEA, ComboLoads, False, FEA.Riser.NozzleCol, CheckOut))
        If Flags.Stack.NozzleLocalStress Then
            WPFProgress.Update($"Analyzing the Nozzle Loads")
            g.Add(FEA.Riser.NozzleCol.CheckNozLoads(TOCLevel))
        End If

        If Riser.Baseplate.BaseplateType <> "None" Then
            WPFProgress.Update($"Analyzing the Baseplate")
            g.Add(Riser.Baseplate.Analysis(TOCLevel, FEA, ComboLoads, ComboLoads.ASD, CheckOut))
        End If

        If Riser.SupportChair.SupportChairType <> "None" Then
            WPFProgress.Update($"Analyzing the Support Chair")
            g.Add(Riser.SupportChair.Analysis(TOCLevel, FEA, ComboLoads, ComboLoads.ASD, CheckOut))
        End If

        'Analyzes the Guy wires
        If IsGuyed() Then
            ValretroLogAppend("Out_Guys")
            If Riser.GuySys.GuySets.IsCustomGuySet = False Then
                ' In VB, CInt of a Boolean gives -1 for True and 0 for False, so the guy result
                ' routines receive -1 under ASD.
                g.Add(Riser.GuySys.GuyWire_Results(TOCLevel, FEA.LoadInfo, CInt(ComboLoads.ASD), FEA.GuyTensions, CheckOut))
            Else
                g.Add(Riser.GuySys.GuyWire_Results_Custom(TOCLevel, FEA.LoadInfo, CInt(ComboLoads.ASD), FEA.GuyTensions, CheckOut))
            End If
            WPFProgress.Update($"Guy Lug Analysis")
            g.Add(Riser.GuySys.GuyLugAnal(FEA, ComboLoads.ASD, CheckOut))
        End If

        'Check out the floor
        g.Add(Riser.Floor.Calculation(TOCLevel, CheckOut))


        Return g.With
    End Function
    ''' <summary>
    ''' Runs the code stress checks, which fill WorstRisStresses and the per-elevation detail, and
    ''' then appends the worst-stress summary. The overall result comes from WorstRisStresses.
    ''' </summary>
    Private Function AnalysisRiserStress(TOCLevel As Integer, FEA As ClsRisFEA, ComboLoads As ClsLoadCombo_Collection, PrimaryLoads As ClsLoadPrimary_Collection, RiserName As String) As OutputResult
        Dim g As New OutputResultCollection
        Dim AnalysisResults_StressElevDetail As New ClsOutput_Collection
        ValretroLogAppend("Perform_Analysis")

        g.AddRange(Codes.PerformAnalysis(TOCLevel, RiserName, FEA, PrimaryLoads, ComboLoads, List_WindPress.ToListOfDouble, List_qz.ToListOfDouble, WorstRisStresses, DynMode_Vortex, Settings.Nonlinear, AnalysisResults_StressElevDetail))

        WPFProgress.Update("Prepare Output")
        ValretroLogAppend("WorstRisStresses.WorstSummary")
        g.Add(WorstRisStresses.WorstSummary(TOCLevel, RiserName, CheckOut))
        ValretroLogAppend("Output_Stress")

        Dim ResultsCol As New ClsOutput_Collection

        ResultsCol.Add(g.Output)
        If AnalysisResults_StressElevDetail IsNot Nothing Then ResultsCol.Add(AnalysisResults_StressElevDetail)

        Return New OutputResult(ResultsCol, WorstRisStresses.Result)

    End Function
    Private Function AnalysisLinerFatigue(TOCLevel As Integer, FEAStack As ClsRisFEA, StackPrimaryLoads As ClsLoadPrimary_Collection, Configs As ClsConfig_Collection) As ClsOutput_Collection
        Dim g As New ClsOutput_Collection
        Return g
    End Function

    ''' <summary>
    ''' Builds deflection tables, filtered to this riser's joints, for every combination flagged for
    ''' deflection. A summary of the worst lateral deflections is placed before the tables. A
    ''' missing combination set, model or riser name gives an empty PASS result.
    ''' </summary>
    Private Function AnalysisDeflections(TOCLevel As Integer, FEA As ClsRisFEA, ComboLoads As ClsLoadCombo_Collection, RiserName As String) As OutputResult

        WPFProgress.Update("Analysis Deflections")
        Dim g1 As New OutputResult(New ClsOutput_Collection, "PASS")

        If ComboLoads Is Nothing OrElse FEA Is Nothing OrElse IsBlank(RiserName) Then Return g1

        Dim g As New ClsOutput_Collection
        Dim Notes As New List(Of String)
        Dim WorstDeflections As New ClsWorstDefl_Collection
        Dim HeadStr As String
        For Each combo As ClsLoadCombo In ComboLoads
            If combo.Defl Then
                Dim DeflCol As ClsJointDefl_Collection = FEA.JointDeflections.Filtered(Function(JointDeflection) JointDeflection.RiserName = RiserName AndAlso JointDeflection.LoadNum = combo.Number)
                DeflCol.UpdateWorstDeflections(WorstDeflections, "", CheckOut)

                ' Spring-support allowances are skipped for lift analyses.
                If GlobalVars.IsLiftAnalysis = False Then CheckDeflectionsAtSpringSupports(RiserName, DeflCol, Notes)

                g.Add(DeflCol.BuildTable(TOCLevel + 1, $"{RiserName}Deflection Load # {combo.Number}", $"Load Combination {combo.Desc_Long}", Notes, CheckOut))

            End If
        Next combo

        HeadStr = $"{RiserName}Deflection Summary"
        With g1
            .Output = New ClsOutput_Collection From {
                WorstDeflections.Report(TOCLevel, HeadStr, HeadStr, "A summary of the worst lateral deflections for the stack and the load case the produced them."),
                g}
            .Result = WorstDeflections.Result
        End With

        Return g1

    End Function
    ''' <summary>
    ''' When the riser has a spring support that is fixed laterally, the Dx deflection of the first
    ''' joint at that support's elevation is added to every joint's deflection limit for this load.
    ''' Example: a support that moves 0.5 in, with a 6 in limit, gives 6.5 in, and an existing
    ''' override is raised again by the same amount. With no matching support or joint the limits
    ''' stay unchanged.
    ''' </summary>
    Private Sub CheckDeflectionsAtSpringSupports(RiserName As String, JointDeflections As ClsJointDefl_Collection, ByRef Notes As List(Of String))
        'Find the fixed lateral supports

        Dim Riser = GetRiser(RiserName)
        Dim Supports As ClsSupport = Riser.Supports.SpringFixedLateral

        If Supports Is Nothing Then Exit Sub
        Dim SpringFixedTranslation As Units.Length = Nothing
        ' Joint elevations in feet are compared with the support elevation, and only the first
        ' match is used.
        For Each JointDeflection As ClsJointDefl In JointDeflections.Where(Function(JointDeflection1) JointDeflection1.Joint.Y.Feet.IsEqual(Supports.Elevation))
            SpringFixedTranslation = JointDeflection.Dx
            Exit For
        Next JointDeflection
        If SpringFixedTranslation Is Nothing Then Exit Sub

        For Each JointDeflection As ClsJointDefl In JointDeflections
            With JointDeflection
                If .DeflectionLimitOverride Is Nothing Then
                    .DeflectionLimitOverride = JointDeflection.DeflectionLimit
                    .DeflectionLimitOverride.Inches.Value += SpringFixedTranslation.Inches.Value
                Else
                    .DeflectionLimitOverride.Inches.Value += SpringFixedTranslation.Inches.Value
                End If
            End With
        Next
        Notes.Add($"* Since Fixed spring support has lateral displacement of {SpringFixedTranslation.DisplayUnit}, this was added to each deflection limit")
    End Sub
    ''' <summary>
    ''' Builds the reaction report: summed forces per load with their checks, notes that depend on
    ''' the guy count, a per-joint summary, and the maxima.
    ''' </summary>
    Private Function AnalysisReactions(FEA As ClsRisFEA) As ClsOutput_Collection
        WPFProgress.Update("Analysis Reactions")

        Dim Reactions As New ClsOutput_Collection

        Reactions.Add(FEA.Reactions.Summation_Forces(FEA.LoadInfo, CheckOut))
        Reactions.Add(FEA.Reactions.Notes(NumGuys))

        Reactions.Add(FEA.Reactions.Summary1(FEA))

        Reactions.Add(FEA.Reactions.Summary_Max(FEA))
        Reactions.AddBlank()

        Return Reactions
    End Function
    ''' <summary>
    ''' Writes two input files for an external structural program next to the project. The first is
    ''' for natural frequency: load 1 is a unit load in X and load 2 is dead load in -Y. The second
    ''' holds all primary and combination cases. Names are the project path minus its last four
    ''' characters plus a suffix, so a path ending in ".stk" keeps its folder and base name. Only
    ''' the second file's content is returned.
    ''' </summary>
    Private Function AnalysisStaadPro(FEA As ClsRisFEA, PrimaryLoads As ClsLoadPrimary_Collection, ComboLoads As ClsLoadCombo_Collection) As ClsOutput_Collection
        ValretroLogAppend("StaadPro")
        Dim StaadProRTB As New StaadPro(FEA)
        Dim g As ClsOutput_Collection = StaadProRTB.Geometry
        Dim NatFreqLoadNumber As Integer = 1
        Dim DeadLoadNumber As Integer = 2
        g.Add(StaadProRTB.DeadLoad(NatFreqLoadNumber, "Natural Frequency", "X", 1.0, False))
        g.Add(StaadProRTB.DeadLoad(DeadLoadNumber, "Dead Load", "Y", -1.0, False))
        g.Add(StaadProRTB.PerformAnal)
        ValretroRTB.SaveRTBFile(g, Left(FileMgmt.CurrentFileName, FileMgmt.CurrentFileName.Length - 4) + "_NF_STAADPRO.std")

        g = StaadProRTB.Geometry
        g.Add(StaadProRTB.LoadCases(PrimaryLoads, ComboLoads, FEA, Settings.InstallationTemperature))
        g.Add(StaadProRTB.PerformAnal)
        ValretroRTB.SaveRTBFile(g, Left(FileMgmt.CurrentFileName, FileMgmt.CurrentFileName.Length - 4) + "_STAADPRO.std")
        Return g
    End Function
    ''' <summary>
    ''' Only combination cases whose stress check is enabled in LoadCombos are returned; primary
    ''' cases never are.
    ''' </summary>
    Public Function GetComboLoadNumbers(FEAStack As ClsRisFEA) As List(Of Integer)
        Return FEAStack.LoadInfo.Where(Function(LoadInfo) Not LoadInfo.PrimaryLoad AndAlso LoadCombos.CheckStress(LoadInfo.LoadNum)).Select(Function(LoadInfo) LoadInfo.LoadNum).ToList
    End Function
    Private Function GetPrimaryLoadNumbers(FEAStack As ClsRisFEA) As List(Of Integer)
        Return FEAStack.LoadInfo.Where(Function(LoadInfo) LoadInfo.PrimaryLoad).Select(Function(LoadInfo) LoadInfo.LoadNum).ToList
    End Function
    Private Function AnalysisLiner(FEAStack As ClsRisFEA, FEAStackDynamic As ClsRisFEA_Collection, _LoadCombos As ClsLoadCombo_Collection, _DynMode_Vortex As ClsDynMode) As ClsOutput_Collection

        Dim Out As New ClsOutput_Collection
        Return Out

    End Function


    ''' <summary>
    ''' Sets one corrosion entry per riser element, at its elevation, so that the remaining
    ''' thickness equals MinThk. Elements thinner than MinThk get a negative value.
    ''' </summary>
    Public Sub Set_Corrosion_MinThk(MinThk As Double)
        Riser.Dims.CorrosionCol.Clear()

        For Each RisElem As ClsRisElem In Riser.RisElems
            Riser.Dims.CorrosionCol.Add(RisElem.Elevation, RisElem.Thk - MinThk)
        Next RisElem
    End Sub
    ''' <summary>
    ''' Creates one configuration per angle returned by DirectionList for the chosen increment. All
    ''' of them share the current hot and corrosion flags and a riser angle of 90.
    ''' </summary>
    Public Sub ConfigsSetup()
        Configs.Clear()

        For Each Angle As Double In Riser.DirectionList(Settings.DirectionAngleIncrement)
            Configs.Add(IsHot, IsCorroded, Angle, 90.0, If(IsCorroded(), "Corroded", "UnCorroded"), False)
        Next
    End Sub
    ''' <summary>
    ''' A disabled maximum bolt spacing check is signalled with 0, both for the multiple and for the
    ''' spacing.
    ''' </summary>
    Public Function Flg_Bolt_Spacing_Multiple() As Double
        Return If(CBool(Codes.CurrentStress.DisableFlangeMaxBoltSpacing), 0, Codes.CurrentStress.FlangeMaxBoltSpacingMultiple)
    End Function
    Public Function Flg_Bolt_Spacing() As Double
        Return If(CBool(Codes.CurrentStress.DisableFlangeMaxBoltSpacing), 0, Codes.CurrentStress.FlangeMaxBoltSpacing)
    End Function
#Region "Loads"
    ''' <summary>
    ''' Does all of the gathering of primary loads
    ''' </summary>
    ''' <returns></returns>
    Public Function Loads_Primary(TOCLevel As Integer,
                                  RiserType As String,
                                  FEA_MinFreq As ClsRisFEA,
                                  FEA_MinPer As ClsRisFEA,
                                  Optional _FEA_Dynamic As ClsRisFEA_Collection = Nothing,
                                  Optional ByRef DynModeVortex As ClsDynMode = Nothing,
                                  Optional FEA As ClsRisFEA = Nothing,
                                  Optional Output As ClsOutput_Collection = Nothing
                                  ) As ClsLoadPrimary_Collection
        ' Builds the primary loads in a fixed order, which becomes load numbers 1, 2 and so on in
        ' Create_Load_Matrix. The order is: dead (plus lining under the INDIAN stress code),
        ' pretension for guyed stacks, live, operating, thermal hot, thermal cold for guyed
        ' stacks, wind (plus static wind under the Indian wind codes), seismic (plus vertical),
        ' and vortex. The thermal and pretension vectors are zero vectors here.
        Dim PrimaryLoadCollection As New ClsLoadPrimary_Collection
        WPFProgress.Update($"{RiserType} - Setup")

        ' The FEA_Dynamic field is overwritten with the argument, so calling without that argument
        ' clears the field that Loads_Vortex reads.
        FEA_Dynamic = _FEA_Dynamic
        Dim VectorZero As New DenseVector(FEA_MinFreq.NEQ)

        Using New PerformanceLogger.Scope("  Dead")
            Dim DeadLoad As PrimaryLoadStructure = Loads_Dead(RiserType, FEA, FEA_MinFreq)
            Output?.Add(DeadLoad.Output)
            PrimaryLoadCollection.AddRange(DeadLoad.PrimaryLoads)
        End Using

        If IsGuyed() Then
            Using New PerformanceLogger.Scope("  Pretension")
                PrimaryLoadCollection.Add(CreatePrimaryLoadVector(RiserType, NameOf(LoadPrimaryType_Enum.Pretension), VectorZero))
                ' Pretension's number is set to its position, for example 2 after a single dead
                ' load.
                PrimaryLoadCollection.Last.Number = PrimaryLoadCollection.Count
            End Using
        End If

        Using New PerformanceLogger.Scope("  Live")
            PrimaryLoadCollection.Add(CreatePrimaryLoadVector(RiserType, NameOf(LoadPrimaryType_Enum.Live), Load_Live(FEA_MinFreq)))
        End Using

        Using New PerformanceLogger.Scope("  Operating")
            Dim output1 As New ClsOutput_Collection
            PrimaryLoadCollection.Add(CreatePrimaryLoadVector(RiserType, NameOf(LoadPrimaryType_Enum.Operating), Load_Oper(FEA_MinFreq, output1)))
            Output?.Add(output1)
        End Using

        Using New PerformanceLogger.Scope("  Thermal Hot")
            PrimaryLoadCollection.Add(CreatePrimaryLoadVector(RiserType, "Thermal Hot", VectorZero))
        End Using

        Using New PerformanceLogger.Scope("  Thermal Cold")
            If IsGuyed() Then
                PrimaryLoadCollection.Add(CreatePrimaryLoadVector(RiserType, "Thermal Cold", VectorZero))
            End If
        End Using

        Using New PerformanceLogger.Scope("  Wind")
            Dim WindLoad As PrimaryLoadStructure = Loads_Wind(RiserType, FEA_MinFreq)
            Output?.Add(WindLoad.Output)
            PrimaryLoadCollection.AddRange(WindLoad.PrimaryLoads)
        End Using

        Using New PerformanceLogger.Scope("  Seismic")
            Dim SeismicLoads As PrimaryLoadStructure = Loads_Seismic(TOCLevel, RiserType, FEA_MinPer)
            Output?.Add(SeismicLoads.Output)
            PrimaryLoadCollection.AddRange(SeismicLoads.PrimaryLoads)
        End Using

        Using New PerformanceLogger.Scope("  Vortex")
            Dim VortexLoad As PrimaryLoadStructure = Loads_Vortex(RiserType, DynModeVortex)
            ' Liner vortex loads are generated, but their forces are set to zero.
            If RiserType.In("Liner ") Then VortexLoad.PrimaryLoads.SetForcesToZero()

            Output?.Add(VortexLoad.Output)
            PrimaryLoadCollection.AddRange(VortexLoad.PrimaryLoads)
        End Using

        Return PrimaryLoadCollection
    End Function

    ''' <summary>
    ''' Builds the primary loads for the liner. The stack routine is reused with the given dynamic
    ''' models, the wind forces are cleared, and zero vortex loads are appended until the count
    ''' matches the main stack's primary loads. Example: 9 liner loads against 11 stack primaries
    ''' adds two, described by stack load info entries 9 and 10.
    ''' </summary>
    Private Function Loads_Primary_Liner(TOCLevel As Integer,
            RiserType As String, FEAStack As ClsRisFEA, FEA_MinFreq As ClsRisFEA, FEA_MinPer As ClsRisFEA,
            Optional FEA_Dynamic As ClsRisFEA_Collection = Nothing,
            Optional DynModeVortex As ClsDynMode = Nothing,
            Optional FEA As ClsRisFEA = Nothing,
            Optional Output As ClsOutput_Collection = Nothing
            )

        ' Inside this function FEA_Dynamic is the parameter, while DynMode_Vortex is the class
        ' field.
        Dim StackPrimaryLoads As ClsLoadPrimary_Collection = Loads_Primary(TOCLevel, RiserType, FEA_Dynamic.FEA_MinFreq, FEA_Dynamic.FEA_MinPeriod(1), FEA_Dynamic, DynMode_Vortex, FEA, Output)

        StackPrimaryLoads.Find_LoadType("Wind").Forces.Clear() 'Clear out all of the Wind Forces

        Dim Lst_LoadNums As List(Of Integer) = GetPrimaryLoadNumbers(FEAStack) 'All of the primary loads that exist in the main stack are needed when running the liner.

        For i As Integer = StackPrimaryLoads.Count - 1 + 1 To Lst_LoadNums.Count - 1
            StackPrimaryLoads.Add(New ClsLoadPrimary(FEAStack.LoadInfo(i).LoadDesc_Long, FEAStack.LoadInfo(i).Desc(), LoadPrimaryType_Enum.Vortex.ToString, New DenseVector(StackPrimaryLoads(i - 1).Forces.Count)))
        Next

        Return StackPrimaryLoads
    End Function

    ''' <summary>
    ''' Dead and lining loads come from separate clones of the minimum-frequency model, so its own
    ''' masses stay unchanged. Riser masses and liner masses are each applied to a clone and turned
    ''' into downward loads with factor 1. External and nozzle dead loads are added only when a
    ''' static model is supplied, and lining becomes a load of its own only under the INDIAN stress
    ''' code.
    ''' </summary>
    Private Function Loads_Dead(RiserType As String, FEA As ClsRisFEA, FEA_MinFreq As ClsRisFEA) As PrimaryLoadStructure
        ProgressUpdate(RiserType, "Dead")
        Dim FEA_MinFreqDead = FEA_MinFreq.Clone
        FEA_MinFreqDead.Masses = Riser.RisMasses.ConvertToMembJointLoads(FEA_MinFreqDead, False)
        FEA_MinFreqDead.Apply_Masses_to_MembJoints()
        Dim DeadFEA As DenseVector = FEA_MinFreqDead.Create_Mass_Load_Vector(Direction_Vector(Dy:=-1), 1.0)
        'Create the proper Forces
        Dim FEA_MinFreqLining = FEA_MinFreq.Clone
        FEA_MinFreqLining.Masses = Riser.LinerMasses.ConvertToMembJointLoads(FEA_MinFreqLining, False)
        FEA_MinFreqLining.Apply_Masses_to_MembJoints()
        Dim LinerFEA As DenseVector = FEA_MinFreqLining.Create_Mass_Load_Vector(Direction_Vector(Dy:=-1), 1.0)

        If FEA IsNot Nothing Then
            If Riser.ExtLoads.Count > 0 Then DeadFEA = DeadFEA.Add(Riser.ExtLoads.LoadVector(FEA, "Dead", False))
            If Riser.NozzleCol.Count > 0 Then DeadFEA = DeadFEA.Add(Riser.NozzleCol.LoadVector(FEA, "Dead", False))
        End If

        Dim PrimaryLoads As New PrimaryLoadStructure
        PrimaryLoads.PrimaryLoads.Add(LoadPrimaryType_Enum.Dead.ToString, LoadAbbreviation("Dead"), "Dead", DeadFEA)
        If Codes.Code_Stress = "INDIAN" Then
            PrimaryLoads.PrimaryLoads.Add("Lining", LoadAbbreviation("Lining"), "Lining", LinerFEA)
        End If
        Return PrimaryLoads
    End Function
    ''' <summary>
    ''' Creates the primary load vector for wind
    ''' </summary>
    ''' <param name="RiserType"></param>
    ''' <param name="FEA_MinFreq"></param>
    ''' <returns></returns>
    Private Function Loads_Wind(RiserType As String, FEA_MinFreq As ClsRisFEA) As PrimaryLoadStructure
        ' Guyed stacks may prompt about low damping first. Without modes, a zero matrix with two
        ' columns is used. The Indian wind codes take column 1 as a separate static wind load;
        ' other codes use only column 0.
        ProgressUpdate(RiserType, "Wind")

        Dim PrimaryLoads As New PrimaryLoadStructure

        If IsGuyed() Then
            CheckGuyedDamping()
        End If

        Dim WindFEA As DenseMatrix
        If FEA_MinFreq.DynModes.Count > 0 Then
            WindFEA = CreateWindVector(FEA_MinFreq, PrimaryLoads.Output)
        Else
            WindFEA = New DenseMatrix(FEA_MinFreq.NEQ, 2)
        End If

        If Codes.Code_Wind.In("Code_Wind_Indian", "Code_Wind_Indian16") Then
            PrimaryLoads.PrimaryLoads.Add(LoadPrimaryType_Enum.Wind.ToString, LoadAbbreviation("Wind"), "Wind", WindFEA.Column(0))
            PrimaryLoads.PrimaryLoads.Add("Wind Static", LoadAbbreviation("Wind Static"), "Wind Static", WindFEA.Column(1))
        Else
            PrimaryLoads.PrimaryLoads.Add(LoadPrimaryType_Enum.Wind.ToString, LoadAbbreviation("Wind"), "Wind", WindFEA.Column(0))
        End If

        Return PrimaryLoads
    End Function

    ''' <summary>
    ''' Seismic loads exist only when the minimum-period model has modes; otherwise no seismic
    ''' primary load is added at all. CreateSeismicVector always returns two columns, so a Seismic
    ''' Vertical load is added as well, and it is zero when the code gives no vertical loads.
    ''' </summary>
    Private Function Loads_Seismic(TOCLevel As Integer, RiserType As String, FEA_MinPer As ClsRisFEA) As PrimaryLoadStructure
        ProgressUpdate(RiserType, "Seismic")
        Dim PrimaryLoads As New PrimaryLoadStructure
        Dim Fea_SeisVector As DenseMatrix = Nothing
        If FEA_MinPer.DynModes.Count > 0 Then
            Fea_SeisVector = CreateSeismicVector(TOCLevel, RiserType, FEA_MinPer, PrimaryLoads.Output)
        End If
        If Fea_SeisVector IsNot Nothing Then
            PrimaryLoads.PrimaryLoads.Add(LoadPrimaryType_Enum.Seismic.ToString, LoadAbbreviation("Seismic"), "Seismic", Fea_SeisVector.Column(0))
            If Fea_SeisVector.ColumnCount = 2 Then
                PrimaryLoads.PrimaryLoads.Add("Seismic Vertical", LoadAbbreviation("Seismic Vertical"), "Seismic Vertical", Fea_SeisVector.Column(1))
            End If
        End If
        Return PrimaryLoads
    End Function

    ''' <summary>
    ''' Without a vortex mode, a single zero vortex load sized to the first dynamic model is added,
    ''' so a vortex load still takes its place in the numbering.
    ''' </summary>
    Private Function Loads_Vortex(RiserName As String, ByRef DynModeVortex As ClsDynMode) As PrimaryLoadStructure
        ProgressUpdate(RiserName, "Vortex")
        Dim PrimaryLoads As New PrimaryLoadStructure

        If DynModeVortex IsNot Nothing Then
            PrimaryLoads.Output = Load_Vortex(RiserName, FEA_Dynamic, DynModeVortex, PrimaryLoads.PrimaryLoads)
        Else
            Dim Load_Vortex_Vector = New DenseVector(FEA_Dynamic(0).NEQ)
            PrimaryLoads.PrimaryLoads.Add(LoadPrimaryType_Enum.Vortex.ToString, LoadAbbreviation("Vortex"), "Vortex", Load_Vortex_Vector)
        End If
        Return PrimaryLoads
    End Function
    ''' <summary>
    ''' Non-finite forces are logged, and break into the debugger for master users, but the load is
    ''' still created.
    ''' </summary>
    Private Function CreatePrimaryLoadVector(RiserType As String, LoadType As String, LoadVector As DenseVector) As ClsLoadPrimary
        ProgressUpdate(RiserType, LoadType)
        If LoadVector.Any(Function(x) x.IsNotFinite) Then
            ValretroLogAppend($"Error - ClsStackSys.CreatePrimaryLoadVector - {RiserType} {LoadType} has NaN or infinity")
            If IsValretroMasterUser Then Stop
        End If
        Return New ClsLoadPrimary(LoadType, LoadAbbreviation(LoadType), LoadType, LoadVector)
    End Function


    Private Sub ProgressUpdate(RiserType As String, LoadType As String)
        WPFProgress.Update($"{RiserType} - {LoadType}")
        ValretroLogAppend($"{RiserType}.Loads_Primary:{LoadType}")
    End Sub
    ''' <summary>
    ''' Determines the load abbreviation based upon the load type
    ''' </summary>
    ''' <param name="LoadType">Type of Load</param>
    ''' <returns></returns>
    Private Function LoadAbbreviation(LoadType As String) As String
        ' Unknown load types get an empty abbreviation. Several types return subscripted markup
        ' built by Html.Subscript.
        Select Case LoadType
            Case NameOf(LoadPrimaryType_Enum.Dead) : Return "D"
            Case NameOf(LoadPrimaryType_Enum.Live) : Return "L"
            Case NameOf(LoadPrimaryType_Enum.Operating) : Return "O"
            Case "Thermal Hot" : Return "TH"
            Case "Thermal Cold" : Return "TC"
            Case NameOf(LoadPrimaryType_Enum.Wind) : Return "W"
            Case "Wind Static" : Return Html.Subscript("W", "s")
            Case NameOf(LoadPrimaryType_Enum.Seismic) : Return Html.Subscript("E", "h")
            Case "Seismic Vertical" : Return Html.Subscript("E", "v")
            Case NameOf(LoadPrimaryType_Enum.Vortex) : Return "V"
            Case NameOf(LoadPrimaryType_Enum.Pretension) : Return Html.Subscript("P", "t")
            Case NameOf(LoadPrimaryType_Enum.Lining) : Return Html.Subscript("L", "n")
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Does all of the gathering of primary loads for the lifting condition
    ''' </summary>
    ''' <returns></returns>
    Private Function Loads_Lift(FEA As ClsRisFEA) As ClsLoadPrimary_Collection

        ' Determine the Empty Wt of the Structure to be lifted

        Dim PrimaryLoads As New ClsLoadPrimary_Collection

        ' The dead load is the model's own masses pulled downward with factor 1. The impact load
        ' uses ImpactFac minus 1, so dead plus impact equals ImpactFac times dead; with ImpactFac
        ' 1.5, the impact load is half the dead load.
        Dim Forces As DenseVector = FEA.Create_Mass_Load_Vector(Direction_Vector(Dy:=-1), 1.0)
        PrimaryLoads.Add(LoadPrimaryType_Enum.Dead.ToString, LoadAbbreviation(LoadPrimaryType_Enum.Dead.ToString), LoadPrimaryType_Enum.Dead.ToString, Forces)


        Dim ImpactLoad = FEA.Create_Mass_Load_Vector(Direction_Vector(Dy:=-1), Lift.ImpactFac - 1)
        PrimaryLoads.Add("Impact Load", "I", "Impact Load", ImpactLoad)
        Return PrimaryLoads
    End Function

#Region "Primary_Wind"

    ''' <summary>
    ''' Computes wind pressures using the model's minimum-frequency mode, keeps the pressure and qz
    ''' lists, and turns the code's wind loads into a +X load column. A second column is added when
    ''' the code also gives static wind loads, and external wind loads are added to every column.
    ''' </summary>
    Private Function CreateWindVector(FEA As ClsRisFEA, Output As ClsOutput_Collection) As DenseMatrix

        Codes.CurrentWind.FEA = FEA
        Output.Add(Codes.CurrentWind.Calc_Wind_Press(Riser, FEA, IsLined, False, FEA.DynModes.MinFreqMode))
        List_WindPress = Codes.CurrentWind.WindPress
        List_qz = Codes.CurrentWind.List_qz
        Dim WindLoad = FEA.Create_Load_Vector(Codes.CurrentWind.WindLoads, Direction_Vector(Dx:=1), 1)

        Dim Fea_WindVector As New DenseMatrix(WindLoad.Count, If(Codes.CurrentWind.WindLoadsStatic Is Nothing, 1, 2))
        Fea_WindVector.SetColumn(0, WindLoad)
        If Codes.CurrentWind.WindLoadsStatic IsNot Nothing Then
            Fea_WindVector.SetColumn(1, FEA.Create_Load_Vector(Codes.CurrentWind.WindLoadsStatic, Direction_Vector(Dx:=1), 1))
        End If

        Output.Add(Codes.CurrentWind.WindLoadsOutput(FEA))
        Output.Add(Codes.CurrentWind.WindLoadsStaticOutput(FEA))

        'Add in the external loads to the WindVector
        Dim ExtLoadVector As New DenseVector(FEA.Joints.Count * 6)
        ' With no external loads, a zero vector with six freedoms per joint is added instead.
        If Riser.ExtLoads.Count > 0 Then
            ExtLoadVector = Riser.ExtLoads.LoadVector(FEA, "Wind", True)
        End If

        For CurrentColumn As Integer = 0 To Fea_WindVector.ColumnCount - 1
            Dim CurrentVector As Vector(Of Double) = Fea_WindVector.Column(CurrentColumn)
            CurrentVector = CurrentVector.Add(ExtLoadVector)
            Fea_WindVector.SetColumn(CurrentColumn, CurrentVector)
        Next
        Return Fea_WindVector
    End Function
#End Region
#Region "Primary_Seismic"
    ''' <summary>
    ''' Performs the seismic analysis
    ''' </summary>
    ''' <param name="TOCLevel"></param>
    ''' <param name="RiserType"></param>
    ''' <param name="FEA"></param>
    ''' <param name="Output"></param>
    ''' <returns></returns>
    Private Function CreateSeismicVector(TOCLevel As Integer, RiserType As String, FEA As ClsRisFEA, Output As ClsOutput_Collection) As DenseMatrix
        ' Builds the seismic masses and loads. Seismic weight is the dead weight plus the live and
        ' operating weights, scaled by the code factors rounded to three places and relabelled
        ' "Seismic". These masses are applied to the model before the code calculation fills in
        ' the horizontal and vertical seismic loads. The result always has two columns: horizontal
        ' plus external seismic loads, then vertical loads or zeros.
        Dim SeismicLoad As DenseVector
        Dim SeismicLoadVertical As DenseVector
        Dim Fea_SeisVector As DenseMatrix
        Dim ExtLoadVector As DenseVector

        With Codes.CurrentSeismic
            Dim SeismicWeights As WeightDetailsCollection = Riser.Weights(TOCLevel).Item("Dead").Clone
            If Riser.Weights(0).ContainsKey("Live") Then SeismicWeights.AddToCollection(Riser.Weights(TOCLevel).Item("Live").ApplyFactor(.Fac_Live.Places3.Value))
            If Riser.Weights(0).ContainsKey("Operating") Then SeismicWeights.AddToCollection(Riser.Weights(TOCLevel).Item("Operating").ApplyFactor(.Fac_Oper.Places3.Value))
            SeismicWeights.ChangeLoadType("Seismic")
            ' The new weights are appended to any existing "Seismic" weight entry instead of
            ' replacing it, so each run adds to that entry.
            If Riser.Weights(0).ContainsKey("Seismic") Then
                Dim SeismicCollection As WeightDetailsCollection = Riser.Weights(0).Item("Seismic")
                For Each Weight As WeightDetails In SeismicWeights
                    SeismicCollection.Add(Weight)
                Next
            Else
                Riser.Weights(0).Add("Seismic", SeismicWeights)
            End If
            If Codes.Code_Seismic <> "Code_Seismic_None" Then
                Output.Add(Riser.Weights(TOCLevel).Item("Seismic").Summary(TOCLevel, RiserType, "Seismic"))
            End If

            FEA.Masses = SeismicWeights.MemberJointLoads.ConvertToMembJointLoads(FEA, False)
            FEA.Apply_Masses_to_MembJoints()
            ' Loads from an earlier run are cleared before Calculations fills them again.
            .SeismicLoads.Clear()
            Output.Add(.Calculations(FEA))

            SeismicLoad = FEA.Create_Load_Vector(.SeismicLoads, Direction_Vector(1), 1)
            ' Vertical loads act downward, and the vector is Nothing when the code gives none.
            SeismicLoadVertical = If(.SeismicLoadsVertical.Count = 0, Nothing, FEA.Create_Load_Vector(.SeismicLoadsVertical, Direction_Vector(Dy:=-1), 1))

            If Codes.CurrentSeismic.Code_Seismic <> "Code_Seismic_None" Then
                Output.Add(.SeismicLoads.Output(TOCLevel + 1, FEA, RefElevs.Elev_Adj, "Seismic Loads Applied to Model", "Seismic Loads Applied to Model"))
            End If
        End With

        ' Only the listed seismic codes keep the computed horizontal load. Any other code value
        ' gets a zero vector with six freedoms per joint.
        Select Case Codes.Code_Seismic
            Case "Code_Seismic_IBC12", "Code_Seismic_IBC15", "Code_Seismic_IBC21", "Code_Seismic_IBC24", "Code_Seismic_Indian", "Code_Seismic_Indian2015", "Code_Seismic_NBCC10", "Code_Seismic_NBCC15", "Code_Seismic_NBCC20", "Code_Seismic_UBC", "Code_Seismic_Response", "Code_Seismic_Euro", "Code_Seismic_Manual"
            Case Else
                SeismicLoad = New DenseVector(FEA.Joints.Count * 6)
        End Select

        Fea_SeisVector = New DenseMatrix(SeismicLoad.Count, 1)
        Fea_SeisVector.SetColumn(0, SeismicLoad)

        'Add in the external Loads
        ExtLoadVector = New DenseVector(FEA.Joints.Count * 6)
        If Riser.ExtLoads.Count > 0 Then
            ExtLoadVector = Riser.ExtLoads.LoadVector(FEA, "Seismic", True)
        End If

        ' External seismic loads are added to the horizontal column only.
        SeismicLoad = SeismicLoad.Add(ExtLoadVector)

        If SeismicLoadVertical Is Nothing Then
            Fea_SeisVector = New DenseMatrix(SeismicLoad.Count, 2)
            Fea_SeisVector.SetColumn(0, SeismicLoad)
        Else
            Fea_SeisVector = New DenseMatrix(SeismicLoad.Count, 2)
            Fea_SeisVector.SetColumn(0, SeismicLoad)
            Fea_SeisVector.SetColumn(1, SeismicLoadVertical)
        End If


        Return Fea_SeisVector

    End Function
#End Region
#Region "Primary_Vortex"
    ''' <summary>
    ''' Vortex shedding analysis. Strakes (outside the Euro code) return a strake report, and a
    ''' disabled vortex check or the None and BS4076 codes return an empty report; neither adds
    ''' vortex loads. ISO13705 goes to VortexSimplified. Otherwise every model is analysed for each
    ''' mode, up to the smaller of the two mode limits, and the modes are collected in DynModeCol
    ''' mode by mode. The first entry becomes the governing DynModeVortex, and when it shows
    ''' deflection, or the code is Euro, the code's vortex loads are added to Loads.
    ''' </summary>
    Private Function Load_Vortex(RiserName As String, FEA_Collection As ClsRisFEA_Collection, ByRef DynModeVortex As ClsDynMode, Loads As ClsLoadPrimary_Collection) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        Dim StrakesExist As Boolean = DampCriteria.Vortex_Device = "Helical Strakes"

        Dim VortexDisable = Codes.CurrentVortex.Disable_Vortex Or Codes.CurrentVortex.Code_Vortex.In("Code_Vortex_None", "Code_Vortex_BS4076")

        Dim TOCLevel As Integer = 1

        If StrakesExist And Not Codes.CurrentVortex.Code_Vortex.In("Code_Vortex_Euro") Then
            Return VortexStrakes()
        ElseIf VortexDisable Then
            Return New ClsOutput_Collection
        End If

        CheckGuyedDamping()

        If Codes.CurrentVortex.Code_Vortex.In("Code_Vortex_ISO13705") Then Return VortexSimplified(TOCLevel, RiserName, FEA_Collection, DynModeVortex)

        Dim RisFEAIndex As Integer = 0
        Dim Out1 As New List(Of ClsOutput_Collection)
        Dim DynMode_Vortex As New List(Of ClsDynMode)
        Dim FEA As New List(Of ClsRisFEA)

        If FEA_Collection IsNot Nothing Then

            DynModeCol.Clear()

            'This is being used for the new reduced vortex, reduced to reduce the PDF filesize and complexity
            Dim TotModes As Integer = Math.Min(DampCriteria.NumOfModes, Codes.CurrentVortex.NumOfModes_Vortex)
            ' Example: 4 damping modes, a code limit of 2 and 2 models give 2 modes and 4 entries,
            ' in the order mode 1 of each model, then mode 2 of each.
            For ModeIndex = 0 To TotModes - 1
                For Each RisFEA In FEA_Collection

                    Dim ModeLoad As ClsDynMode = If(RisFEA.DynModes.Count - 1 >= ModeIndex, RisFEA.DynModes(ModeIndex), New ClsDynMode)
                    Dim Membs As ClsMemb_Collection = GetMembersCorroded(RisFEA.Config, FEA_Collection)
                    ' When a corroded model with the same hot flag exists, uncorroded models take
                    ' its members, and the swap stays on the model after this loop.
                    If Membs IsNot Nothing AndAlso RisFEA.Config.Corroded = False Then
                        RisFEA.Members = Membs
                    End If
                    ' Missing modes are padded with blank ones, so each model has an entry at this
                    ' index.
                    If RisFEA.DynModes.Count - 1 < ModeIndex Then
                        RisFEA.DynModes.Add(New ClsDynMode)
                    End If
                    If DynModeVortex IsNot Nothing Then
                        Codes.CurrentVortex.UpdateSupportingInfo(RiserName, RisFEA, ModeLoad)
                        Out1.Add(Codes.CurrentVortex.Analysis(TOCLevel))
                        ModeLoad = Codes.CurrentVortex.DynMode

                        ' When the code produced static or fatigue loads, a zero deflection is
                        ' replaced by the tip deflection from solving a clone of the model. A
                        ' blank result and comment are then filled in: PASS when the deflection is
                        ' within the limit, with a 0.01 tolerance, and FAIL otherwise.
                        If Codes.CurrentVortex.StaticLoads.Count + Codes.CurrentVortex.FatigueLoads.Count > 0 Then
                            If ModeLoad.Deflection.Inches.IsZero Then
                                ModeLoad.Deflection = VortexTipDeflection(RisFEA.Clone)
                            End If
                            If IsBlank(ModeLoad.Result) Then ModeLoad.Result = If(ModeLoad.Deflection.Inches.Value.IsLessThanOrEqual(ModeLoad.Deflection_Limit.Inches, 0.01), "PASS", "FAIL")

                            If IsBlank(ModeLoad.Comment) Then ModeLoad.Comment = ModeLoad.Result
                        End If
                    End If
                    DynMode_Vortex.Add(ModeLoad)
                    FEA.Add(RisFEA)
                    If ModeLoad IsNot Nothing Then DynModeCol.Add(ModeLoad)
                    If CheckOut IsNot Nothing Then CheckOut.AddRange(ModeLoad.CheckOut())
                Next RisFEA
            Next ModeIndex


            Dim Bl As Boolean = StrakesExist = False AndAlso Codes.Deflection.Vortex_Criteria <> "None"
            Dim PassFail = ""
            Out.Add(DynModeCol.Vortex_Shedding_Summary(RisFEAIndex, True, False, True, Bl, False, False, PassFail))
            ' Index 0 makes the first mode of the first model the governing one; an empty
            ' collection gives a blank mode.
            DynModeVortex = If(DynModeCol.Count - 1 >= RisFEAIndex, DynModeCol(RisFEAIndex), New ClsDynMode)
            If DynModeVortex.Deflection.Inches.Value.IsZero AndAlso Not Codes.CurrentVortex.Code_Vortex.In("Code_Vortex_Euro", "Code_Vortex_ISO13705") Then
                Out.AddLineMulti("There are no vortex shedding issues on this stack, no further analysis needs to be performed.", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Else
                Out.AddBlank()
                If CBool(Codes.CurrentVortex.ShowAllCases) Then
                    For VortexResultNum = 0 To Out1.Count - 1
                        Out.Add(Out1(VortexResultNum))
                    Next
                Else
                    If Out1.Count > 0 Then
                        Out.Add(Out1(RisFEAIndex))
                    End If
                End If
                Dim RisFEA As ClsRisFEA = FEA(RisFEAIndex)
                Codes.CurrentVortex.UpdateSupportingInfo(RiserName, RisFEA, DynMode_Vortex(RisFEAIndex))

                ' The analysis is rerun for the governing model and mode because the load cases
                ' read values that it sets. The code's DynMode is then set before the loads are
                ' taken.
                Codes.CurrentVortex.Analysis(TOCLevel) 'Put this in to load the Low Points.  LoadCase takes the low point
                Codes.CurrentVortex.DynMode = DynMode_Vortex(RisFEAIndex)
                Loads.AddRange(VortexLoads(Out))

            End If
        End If
        Return Out
    End Function
    ''' <summary>
    ''' Returns the members of the first corroded model with the same hot flag. The result is
    ''' Nothing when no such model exists or the inputs are empty.
    ''' </summary>
    Private Function GetMembersCorroded(Config As ClsConfig, FEACol As ClsRisFEA_Collection) As ClsMemb_Collection
        Dim Membs As ClsMemb_Collection
        If Config Is Nothing OrElse FEACol Is Nothing OrElse FEACol.Count = 0 Then Return Nothing
        For Each FEA In FEACol
            With FEA.Config
                If Config.IsHot = FEA.Config.IsHot AndAlso .Corroded Then
                    Membs = FEA.Members
                    Exit For
                End If
            End With
        Next FEA
        Return Membs
    End Function
    ''' <summary>
    ''' For guyed stacks, any mode with damping below 0.006 triggers a yes/no prompt on the UI
    ''' thread in interactive use. Yes sets each mode's damping to 0.006 under manual criteria, or
    ''' sets the support type to "GUYED" otherwise. Both the wind and the vortex routines call this,
    ''' so after a No answer the prompt can appear again later in the same run.
    ''' </summary>
    Private Sub CheckGuyedDamping()
        If IsGuyed() Then
            Dim AnyLowDamping As Boolean = False
            For FreqNum = 0 To DampCriteria.NumOfModes - 1
                ' The check reads DampCriteria at positions 1 to NumOfModes, while the update
                ' below writes DampFreqCol at positions 0 to NumOfModes-1.
                If DampCriteria(FreqNum + 1) < 0.006 Then
                    AnyLowDamping = True
                End If
            Next
            If AnyLowDamping Then
                If BatchTools.IsBatchProcess = False Then
                    Try

                        Dim DialogRes As MessageBoxResult = Application.Current.Dispatcher.Invoke(Function()
                                                                                                      Return ValretroBox.Show("The stack has guy wires which usually results in a structural damping value of 0.006 or " &
                                                                                                      "greater, but a value less than this has been entered on this project.  Do you wish to have all of the " &
                                                                                                      "values increased to the minimum value of 0.006?", "Use Bs of 0.006?", MessageBoxButton.YesNo)
                                                                                                  End Function)
                        If DialogRes = MessageBoxResult.Yes Then
                            If DampCriteria.Criteria_Struc = "MANUAL" Then
                                For FreqNum = 0 To DampCriteria.NumOfModes - 1
                                    DampCriteria.DampFreqCol(FreqNum).Damping = 0.006
                                Next
                            Else
                                DampCriteria.STS_Support = "GUYED"
                            End If
                        End If
                    Catch ex As Exception
                        Stop
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With strakes no shedding loads are computed. Incomplete strake data gives a red FAIL header
    ''' instead of the disclaimer.
    ''' </summary>
    Private Function VortexStrakes() As ClsOutput_Collection
        'Put a check here, to see if all of the strakes are entered in correctly.
        Dim Out As New ClsOutput_Collection
        Dim Empty As Boolean

        Empty = Riser.Strakes.IsStrakeEmpty

        If Empty Then
            Out.AddHdr(0, "Strakes not Entered", "Helical Strakes have been selected, but the data is incomplete. Very Unsafe!", "", "FAIL", HorizontalAlignment.Left, Colors.Red)
        Else
            Out.AddHdr(0, "Vortex Shedding Analysis", "Vortex Shedding Analysis not Performed Due to use of Helical Strakes", "", "NEUTRAL")
            Out.AddBlank()
            Out.Add(DampCriteria.Strake_Disclaimer)
        End If

        Return Out


    End Function
    ''' <summary>
    ''' Creates the Vortex Loads to be added into the FEA model
    ''' </summary>
    ''' <param name="Out"></param>
    ''' <returns></returns>
    Private Function VortexLoads(Out As ClsOutput_Collection) As ClsLoadPrimary_Collection
        ' Collects whichever static, fatigue and along-wind vortex loads the current vortex code
        ' produced into primary loads. Their output is added only when Out is given.
        Dim PrimaryLoads As New ClsLoadPrimary_Collection
        Dim OutVortexLoads As New ClsOutput_Collection

        If Codes.CurrentVortex.StaticLoads.Count > 0 Then
            OutVortexLoads.AddBlank()
            OutVortexLoads.Add(Codes.CurrentVortex.StaticLoadsOutput())

            PrimaryLoads.Add(Codes.CurrentVortex.StaticLoadsPrimary)

        End If

        If Codes.CurrentVortex.FatigueLoads.Count > 0 Then
            OutVortexLoads.AddBlank()
            OutVortexLoads.Add(Codes.CurrentVortex.FatigueLoadsOutput())
            PrimaryLoads.Add(Codes.CurrentVortex.FatigueLoadsPrimary)
        End If

        If Codes.CurrentVortex.AlongLoads.Count > 0 Then

            OutVortexLoads.Add(Codes.CurrentVortex.AlongLoadsOutput())
            PrimaryLoads.Add(Codes.CurrentVortex.AlongLoadsPrimary)
        End If

        If Out IsNot Nothing Then Out.Add(OutVortexLoads)

        Return PrimaryLoads

    End Function
    ''' <summary>
    ''' Determines the total tip deflection of the entire stack due to Vortex Shedding Loads
    ''' </summary>
    ''' <returns></returns>
    Function VortexTipDeflection(FEA As ClsRisFEA) As Units.Length

        ' Solves a model for the current vortex loads and returns its maximum deflection. Each
        ' "Vortex" or "Vortex Fatigue" load gets a combination with Vortex at 1.0, plus Pretension
        ' at 1.0 for guyed stacks and Vortex Along at 1.0 when that load has forces. With no
        ' vortex loads, 9.0E+99 inches is returned. The model's loads and deflections are
        ' replaced, so callers pass a clone.
        Dim Loads = VortexLoads(Nothing)

        If Loads.Count.IsZero Then Return Units.Length.From.Inches(9.0E+99)

        Dim LoadCombos As New ClsLoadCombo_Collection
        For Each Load In Loads
            Dim LoadFacs As New ClsLoadFac_Collection
            Select Case Load.LoadType
                Case "Vortex", "Vortex Fatigue"
                Case Else
                    Continue For
            End Select

            Dim VortexAlong = Loads.Find_LoadType("Vortex Along")

            LoadFacs.Add(New ClsLoadFac("Vortex", 1.0))
            If IsGuyed() Then
                LoadFacs.Add(New ClsLoadFac("Pretension", 1.0))
            End If

            Dim ComboDesc As String = Load.LoadType

            If VortexAlong IsNot Nothing AndAlso VortexAlong.Forces.Count > 0 Then
                LoadFacs.Add(New ClsLoadFac("Vortex Along", 1.0))
                ComboDesc += $" + {"Vortex Along"}"
            End If
            LoadCombos.Add(ComboDesc, ComboDesc, FEA.Config, True, True, 1.0, LoadFacs, Loads)
        Next Load

        FEA.JointDeflections.Clear()

        FEA.Loads = Create_Load_Matrix(FEA.Joints, Loads, LoadCombos, FEA.LoadInfo)
        If Settings.Nonlinear Then
            Solve_NonLinear(FEA, LoadCombos, Loads, IsGuyed(), Riser.GuySys, Settings.LoadSteps, FEA.Config.Desc)
        Else
            Solve_Linear(FEA, FEA.Config.Desc)
        End If
        Return FEA.JointDeflections.DresMax
    End Function
    ''' <summary>
    ''' Simplified vortex check for ISO13705. Each model is analysed for each mode as in
    ''' Load_Vortex, but no members are swapped and no vortex loads are created. The report is FAIL
    ''' when any mode's result is FAIL, and it is followed by one analysis output per collected
    ''' mode.
    ''' </summary>
    Private Function VortexSimplified(TOCLevel As Integer, RiserName As String, FEA_Collection As ClsRisFEA_Collection, ByRef DynModeVortex As ClsDynMode) As ClsOutput_Collection
        Dim Out As New ClsOutput_Collection
        Dim RisFEAIndex As Integer = 0
        CheckGuyedDamping()
        Dim Out1 As New List(Of ClsOutput_Collection)
        Dim DynMode_Vortex As New List(Of ClsDynMode)
        Dim FEA As New List(Of ClsRisFEA)

        Dim PassFail As String = "PASS"

        If FEA_Collection IsNot Nothing Then

            DynModeCol.Clear()

            'This is being used for the new reduced vortex, reduced to reduce the PDF filesize and complexity
            Dim TotModes As Integer = Math.Min(DampCriteria.NumOfModes, Codes.CurrentVortex.NumOfModes_Vortex)
            For ModeIndex = 0 To TotModes - 1
                For Each RisFEA As ClsRisFEA In FEA_Collection

                    Dim ModeLoad As ClsDynMode = If(RisFEA.DynModes.Count - 1 >= ModeIndex, RisFEA.DynModes(ModeIndex), New ClsDynMode)
                    If RisFEA.DynModes.Count - 1 < ModeIndex Then
                        RisFEA.DynModes.Add(New ClsDynMode)
                    End If
                    If DynModeVortex IsNot Nothing Then
                        Codes.CurrentVortex.UpdateSupportingInfo(RiserName, RisFEA, ModeLoad)
                        Out1.Add(Codes.CurrentVortex.Analysis(TOCLevel))
                    End If
                    DynMode_Vortex.Add(ModeLoad)
                    If ModeLoad.Result = "FAIL" Then PassFail = "FAIL"
                    FEA.Add(RisFEA)
                    If ModeLoad IsNot Nothing Then DynModeCol.Add(ModeLoad)
                Next RisFEA
            Next ModeIndex
            Out.Add(DynModeCol.Vortex_Shedding_Summary(RisFEAIndex, False, False, True, False, False, True, PassFail))

            For RisFEAIndex1 = 0 To DynModeCol.Count - 1
                Out.AddBlank()
                If Out1.Count > 0 Then Out.Add(Out1(RisFEAIndex1))
            Next

        End If

        Return Out

    End Function
#End Region

    ''' <summary>
    ''' Operating load: operating member and joint loads from the riser weights, applied downward,
    ''' plus external and nozzle operating loads. A riser without operating weights adds no member
    ''' loads.
    ''' </summary>
    Private Function Load_Oper(FEA As ClsRisFEA, Optional Output As ClsOutput_Collection = Nothing) As DenseVector
        Dim _Load_Oper As Object
        Dim ExtLoadVector As New DenseVector(FEA.Joints.Count * 6)
        Dim NozLoadVector As New DenseVector(FEA.Joints.Count * 6)

        With Riser
            Dim MemberJointLoads As New ClsRisMembJointLoad_Collection
            If Riser.Weights(0).ContainsKey("Operating") AndAlso Riser.Weights(0)("Operating").MemberJointLoads IsNot Nothing Then
                MemberJointLoads.AddRange(Riser.Weights(0)("Operating").MemberJointLoads)
            End If
            If .ExtLoads.Count > 0 Then
                ExtLoadVector = ExtLoadVector.Add(.ExtLoads.LoadVector(FEA, "Operating", False))
            End If
            If .NozzleCol.Count > 0 Then
                NozLoadVector = NozLoadVector.Add(.NozzleCol.LoadVector(FEA, "Operating", False))
            End If

            Dim MJL As ClsMembJointLoad_Collection
            MJL = MemberJointLoads.ConvertToMembJointLoads(FEA, False)

            _Load_Oper = FEA.Create_Load_Vector(MJL, Direction_Vector(Dy:=-1), 1.0)

            If _Load_Oper IsNot Nothing Then
                _Load_Oper = _Load_Oper.Add(ExtLoadVector)
                _Load_Oper = _Load_Oper.Add(NozLoadVector)
            End If

        End With
        Return _Load_Oper
    End Function


    ''' <summary>
    ''' The live load is built the same way, from live weights, external loads and nozzle live
    ''' loads. The nozzle call passes True where the other calls pass False.
    ''' </summary>
    Private Function Load_Live(FEA As ClsRisFEA) As DenseVector
        Dim MemberJointLoads As New ClsRisMembJointLoad_Collection


        If Riser.Weights(0).ContainsKey("Live") Then
            MemberJointLoads.AddRange(Riser.Weights(0)("Live").MemberJointLoads)
        End If

        Dim ExtLoadVector As New DenseVector(FEA.Joints.Count * 6)
        Dim NozLoadVector As New DenseVector(FEA.Joints.Count * 6)


        If Riser.ExtLoads.Count > 0 Then
            ExtLoadVector = ExtLoadVector.Add(Riser.ExtLoads.LoadVector(FEA, "Live", False))
        End If
        If Riser.NozzleCol.Count > 0 Then

            NozLoadVector = Riser.NozzleCol.LoadVector(FEA, "Live", True)

        End If

        Dim _LoadsMembJoints_Live As ClsMembJointLoad_Collection = MemberJointLoads.ConvertToMembJointLoads(FEA, False)
        Dim AxisVector = Direction_Vector(Dy:=-1)
        Dim LoadVector_Live As DenseVector = FEA.Create_Load_Vector(_LoadsMembJoints_Live, AxisVector, 1.0)
        If ExtLoadVector.HasItems Then LoadVector_Live = LoadVector_Live.Add(ExtLoadVector)
        If NozLoadVector.HasItems Then LoadVector_Live = LoadVector_Live.Add(NozLoadVector)


        Return LoadVector_Live

    End Function


#End Region
#Region "Load Combinations"

    ''' <summary>
    ''' Expands the combinations over every configuration. The source is the given main-stack
    ''' combination on its own, the code's standard combinations when automatic, or otherwise the
    ''' user's combinations. Each combination and configuration pair takes the next number after the
    ''' primary loads. Example: 10 primaries, 3 combinations and 8 directions give 24 combinations,
    ''' numbered 11 to 34.
    ''' </summary>
    Public Function Loads_Combo(LoadsPrimary As ClsLoadPrimary_Collection, Optional MainStackCombo As ClsLoadCombo = Nothing) As ClsLoadCombo_Collection
        Dim LoadComboCol As New ClsLoadCombo_Collection
        Dim ComboCol As Object

        If MainStackCombo Is Nothing Then
            If LoadCombos.Automatic Then
                ComboCol = Codes.StdLoadCombinations(CBool(NumGuys), IsHot, IsPressure, LoadsPrimary)
            Else
                ComboCol = LoadCombos
            End If
        Else
            ComboCol = New ClsLoadCombo_Collection From {MainStackCombo}
        End If
        With LoadComboCol
            .ASD = ComboCol.ASD
            .Automatic = ComboCol.Automatic
            .Description = ComboCol.Description
        End With

        Dim LoadNumber As Integer = LoadsPrimary.Count + 1
        'Add in LRFD, or ASD Load Combinations
        For Each LoadCombo As ClsLoadCombo In ComboCol
            ' Redundant factors are removed from the source combination itself, so user-defined
            ' combinations are changed in place.
            LoadCombo.Load_Factors.Remove_Redundant_Entries()
            For Each config As ClsConfig In Configs
                'Copy the Config, so that the original one is not modified.
                Dim Config2 As ClsConfig = config.Clone
                ' The hot flag comes from the combination's own configuration, or is set to hot
                ' when it has none. Corrosion and direction come from the analysis configuration,
                ' which is cloned so that Configs stays untouched.
                If LoadCombo.Config IsNot Nothing Then
                    Config2.IsHot = LoadCombo.Config.IsHot
                Else
                    Config2.IsHot = True
                End If

                Dim ConfigCH As String = If(Config2.IsHot, "H", "C")
                Dim ConfigUC As String = If(Config2.Corroded, "C", "U")
                ' The short code is H or C for hot or cold, then C or U for corroded or
                ' uncorroded, then the direction; for example, "HU45" is hot and uncorroded at 45
                ' degrees. The long description gets " 45 Deg" appended.
                Dim ConfigCHUCDirection As String = ConfigCH & ConfigUC & config.Direction.ToString


                'This enables really long descriptions of each combo load
                With LoadCombo
                    LoadComboCol.Add(LoadCombo.Desc_Long & " " & config.Direction.ToString & " Deg", ConfigCHUCDirection, Config2,
                                     .Stress,
                                     .Defl,
                                     .SF.Places4,
                                     LoadCombo.Load_Factors,
                                     LoadsPrimary,
                                     LoadNumber)
                End With

                LoadNumber += 1

            Next config
        Next LoadCombo

        Return LoadComboCol

    End Function
    Public Function Loads_Combo_Liner(PrimaryLoads As ClsLoadPrimary_Collection, MainStackCombo As ClsLoadCombo) As ClsLoadCombo_Collection
        MainStackCombo.PrimaryLoads = PrimaryLoads
        Return New ClsLoadCombo_Collection From {MainStackCombo}
    End Function

    ''' <summary>
    ''' Calculates the Lifting Load Combinations
    ''' </summary>
    ''' <param name="FEA"></param>
    ''' <param name="LoadsPrimary"></param>
    ''' <param name="Lifting"></param>
    ''' <returns></returns>
    Private Function Loads_Combo_Lift(FEA As ClsRisFEA, LoadsPrimary As ClsLoadPrimary_Collection, Lifting As ClsLift) As ClsLoadCombo_Collection
        'Calculate all of the Load Combinations as LRFD
        Dim LoadComboCol As New ClsLoadCombo_Collection
        ' Builds the two lift combinations, dead weight and dead weight plus impact. They are
        ' numbered 3 and 4 to follow the two lift primary loads, and AnalysisLift looks up
        ' reactions by these numbers.
        Dim LoadFacCol As New ClsLoadFac_Collection

        LoadComboCol.ASD = False
        LoadComboCol.Automatic = True

        Dim StressFactor As Double = Lifting.StressFac
        Dim impact As Boolean = Not Lifting.UseImpact
        Dim ASD As Boolean = Lifting.UseImpact

        LoadFacCol.Add("Dead", 1.0)
        ' Each combination gets a clone of the factors, so adding the impact factor afterwards
        ' leaves the first combination with dead load only.
        LoadComboCol.AddStandard("Dead Weight", False, impact, False, StressFactor, LoadFacCol.Clone)
        With LoadComboCol(0)
            .Config = FEA.Config
            .PrimaryLoads = LoadsPrimary
            .Number = 3
        End With

        LoadFacCol.Add("Impact Load", 1.0)

        LoadComboCol.AddStandard("Dead Weight + Impact", True, ASD, False, StressFactor, LoadFacCol.Clone)
        With LoadComboCol(1)
            .Config = FEA.Config
            .PrimaryLoads = LoadsPrimary
            .Number = 4
        End With

        Return LoadComboCol

    End Function
#End Region
    ''' <summary>
    ''' Builds the full load matrix and keeps only its last column, as a one-column matrix. LoadInfo
    ''' still receives an entry for every column.
    ''' </summary>
    Public Function Create_Load_Matrix_Liner(Joints As ClsJoint_Collection, PrimaryLoads As ClsLoadPrimary_Collection, ComboLoads As ClsLoadCombo_Collection, LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection) As DenseMatrix

        Dim Loads As DenseMatrix = Create_Load_Matrix(Joints, PrimaryLoads, ComboLoads, LoadInfo)

        Dim I As Integer = Loads.ColumnCount - 1
        Dim LoadVector As Vector(Of Double) = Loads.Column(I)

        Loads = New DenseMatrix(Loads.RowCount, 1)
        Loads.SetColumn(0, LoadVector)
        Return Loads

    End Function
    ''' <summary>
    ''' The columns hold the primary loads first and then the combinations, each numbered from 1 in
    ''' LoadInfo, which is appended to rather than cleared. There is one row per freedom, six per
    ''' joint. Example: 10 primaries and 24 combinations give 34 columns, and combination 0 sits in
    ''' column 10 as load 11, matching Loads_Combo's numbering.
    ''' </summary>
    Public Function Create_Load_Matrix(Joints As ClsJoint_Collection, PrimaryLoadings As ClsLoadPrimary_Collection, ComboLoads As ClsLoadCombo_Collection, LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection) As DenseMatrix 'define the types

        Dim TotPrimaryLoads As Integer = PrimaryLoadings.Count
        Dim TotComboLoads As Integer = ComboLoads.Count


        Dim Loads As New DenseMatrix(Joints.Count * 6, TotPrimaryLoads + TotComboLoads)
        Dim LoadIndex As Integer
        For LoadIndex = 0 To PrimaryLoadings.Count - 1 'Put the primary loads in first
            Dim Primary_Load As ClsLoadPrimary = PrimaryLoadings(LoadIndex)
            Loads.SetColumn(LoadIndex, Primary_Load.Forces)
            LoadInfo.Add(LoadIndex + 1, Primary_Load.Desc_Long, 0, LoadIndex, True)
        Next


        LoadIndex = TotPrimaryLoads - 1
        If ComboLoads.HasItems Then 'Put all of the combination of loads in
            For ComboIndex As Integer = 0 To ComboLoads.Count - 1
                Dim ComboLoad As ClsLoadCombo = ComboLoads(ComboIndex)
                Dim LoadMatrix As DenseMatrix = ComboLoad.LoadMatrix
                LoadIndex += 1
                Loads.SetColumn(LoadIndex, LoadMatrix.Column(0))
                LoadInfo.Add(LoadIndex + 1, ComboLoad.Desc_Long, ComboLoad.Config.Direction, ComboIndex, False)
            Next ComboIndex
        End If

        Return Loads

    End Function
    ''' <summary>
    ''' Builds one model per configuration, in the same order as the configurations.
    ''' </summary>
    Public Function FEA_Setup_Col(ConfigCol As ClsConfig_Collection, Optional Lifting As ClsLift = Nothing, Optional FreqAnal As Boolean = False) As ClsRisFEA_Collection

        Dim FEACol As New ClsRisFEA_Collection
        For Idx = 0 To ConfigCol.Count - 1
            FEACol.Add(FEA_Setup(ConfigCol(Idx), Lifting, FreqAnal))
        Next Idx
        Return FEACol
    End Function
    ''' <summary>
    ''' The main riser model starts its joint and member numbers at 1, and a clone of it is extended
    ''' so the riser's own model stays unchanged. An included liner is numbered after the stack's
    ''' highest joint and member and offset by a unit vector in X. It is then appended and tied to
    ''' the stack by connector members at the liner supports, which are taken from the global stack
    ''' system.
    ''' </summary>
    Public Function FEA_Setup(Config As ClsConfig, Optional Lifting As ClsLift = Nothing, Optional FreqAnal As Boolean = False) As ClsRisFEA
        Dim RisFEAMain As ClsRisFEA = Riser.FEA(1, 1, New devDept.Geometry.Vector3D(0, 0, 0), Config, Lifting, FreqAnal)

        Dim FEAStack As ClsRisFEA = RisFEAMain.Clone

        If Liner.Include Then
            Dim FEALiner As ClsRisFEA = Liner.FEA(FEAStack.Joints.MaxJointNum + 1, FEAStack.Members.MaxMembNum + 1, New devDept.Geometry.Vector3D(1, 0, 0), Config, Lifting, FreqAnal)
            FEAStack.Joints.AddRange(FEALiner.Joints)
            FEAStack.Members.AddRange(FEALiner.Members)
            AddConnectors(GlobalValretroStack.StackSys.Liner.Supports,
                      FEAStack,
                      RisFEAMain,
                      FEALiner)
        End If
        Return FEAStack
    End Function
    ''' <summary>
    ''' For each support, finds the joint at the support's elevation in both models. When both are
    ''' found (numbers above 0), a rigid member is added from the stack joint to the liner joint
    ''' with the next free member number. A "Guide" support releases four force and moment
    ''' components at the start end.
    ''' </summary>
    Private Sub AddConnectors(Supports As ClsSupport_Collection, CombinedFEA As ClsRisFEA, RisFEAParent As ClsRisFEA, RisFEAChild As ClsRisFEA)
        For Each Support In Supports
            Dim JointNumMain As Integer = RisFEAParent.Joints.FindJointNum(Support.Elevation)
            Dim JointMain As ClsJoint = RisFEAParent.Joints.FirstOrDefault(Function(x) x.Num = JointNumMain)
            Dim JointNumLiner As Integer = RisFEAChild.Joints.FindJointNum(Support.Elevation)
            Dim JointLiner As ClsJoint = RisFEAChild.Joints.FirstOrDefault(Function(x) x.Num = JointNumLiner)

            If JointNumMain > 0 AndAlso JointNumLiner > 0 Then
                Dim NewMemb As New ClsMemb With
                    {
                        .Num = CombinedFEA.Members.MaxMembNum + 1,
                        .JointStart = JointMain,
                        .JointEnd = JointLiner,
                        .MembType = "RIGID"}
                NewMemb.Rigid_Props(CombinedFEA.Members)
                If Support.SupportType = "Guide" Then 'Add in releases, in new version will be part of the regular support
                    NewMemb.FyRelStart = True
                    NewMemb.FzRelStart = True
                    NewMemb.MyRelStart = True
                    NewMemb.MzRelStart = True
                End If
                CombinedFEA.Members.Add(NewMemb)
            End If
        Next
    End Sub


#End Region
#Region "Input Echo"
    ''' <summary>
    ''' Echoes the inputs. With liners enabled and included, each riser gets its own header and
    ''' settings one level deeper; otherwise only the main riser is echoed. The code, deflection
    ''' (skipped for lift) and damping inputs follow once, at the outer level.
    ''' </summary>
    Private Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection

        Dim g As New ClsOutput_Collection
        Dim AddLinerHdr As Boolean = Flags.Stack.StackLiners AndAlso RiserNames.Count > 1
        If AddLinerHdr Then TOCLevel += 1
        Dim RiserNameList As IEnumerable(Of String)
        If AddLinerHdr = False Then
            RiserNameList = New List(Of String) From {RiserNames(0)}
        Else
            RiserNameList = RiserNames
        End If
        For Each RiserName In RiserNameList
            Dim Riser = RiserDictionary(RiserName)
            If Riser.Name = Risers.Item(0).Name Then g.AddReportHeader("")
            If AddLinerHdr Then
                g.AddHdr(TOCLevel - 1, $"{Riser.Name}Inputs", Nothing, "", "NEUTRAL")
                g.Add(Riser.Settings.InputEcho(TOCLevel))
            End If
            g.AddHdr(TOCLevel, $"{RiserName}Input Parameters", $"{RiserName}Input Parameters:", "", "NEUTRAL", HorizontalAlignment.Left, PublicConst.ColorHdr)

            ' The non-linear note is printed for any guyed stack, or whenever the non-linear
            ' setting is on.
            If NumGuys > 0 Or (NumGuys = 0 AndAlso Settings.Nonlinear = True) Then
                g.AddLine("*Non-Linear P-Delta Analysis", Nothing, HorizontalAlignment.Left, 12)
                g.AddLine("Loads applied in " & Settings.LoadSteps.ToString & " steps, with the forces And deflections calculated after each step.", Nothing, HorizontalAlignment.Left, 12)
            Else
                g.AddLine("* Linear Static Analysis", Nothing, HorizontalAlignment.Left, 12)
            End If

            ' Combinations are built against an empty primary collection only to read their ASD
            ' flag. This also removes redundant factors from the source combinations.
            If Loads_Combo(New ClsLoadPrimary_Collection).ASD Then
                g.AddLine("* Stress analysis based upon Allowable Stress Design", Nothing, HorizontalAlignment.Left, 12)
            Else 'LRFD
                g.AddLine("* Stress analysis based upon Limit States Design", Nothing, HorizontalAlignment.Left, 12)
            End If

            g.AddBlank()
            g.AddDescVal2Col("Total Stack Height", StackHt(), PublicUnits.Unit.Length.Ft_m_2places, "Top of Stack Elevation", StackHt(), PublicUnits.Unit.Elevation.Flex3, Nothing)
            g.AddDescVal2Col("Grade Elevation", RefElevs.Grade_Elev, PublicUnits.Unit.Length.Ft_m_2places, "Bottom  of Stack", 0, PublicUnits.Unit.Elevation.Flex3, Nothing)
            g.AddBlank()

            If RefElevs.Plant_Elevs Then
                g.AddLine(RefElevs.Elev_Adj_Note(), Nothing, HorizontalAlignment.Left, 12)

            Else
                g.AddLine("All elevations are based upon the bottom of stack being at 0 " & PublicUnits.Unit.Elevation.Flex3.Units(), Nothing, HorizontalAlignment.Left, 12)
            End If

            g.AddLine(Ref.Abbreviations, Colors.DarkGreen, HorizontalAlignment.Left, 12)

            g.AddBlank()

            Dim Output As New ClsOutput_Collection
            ' Riser properties are set up, with their checks, only outside lift analyses, and
            ' their output follows the riser echo.
            If Not GlobalVars.IsLiftAnalysis Then Output.Add(Riser.SetupProperties(TOCLevel, CheckOut))
            g.Add(Riser.InputEcho(TOCLevel + 1))


            g.Add(Output)


        Next RiserName
        g.Add(Me.Codes.InputEcho(TOCLevel - 1, GlobalVars.IsLiftAnalysis, Lift))
        If GlobalVars.IsLiftAnalysis = False Then
            g.Add(Codes.Deflection.InputEcho(TOCLevel - 1, Riser.Dims.DiameterCol(0).Diameter, NumGuys))
        End If
        g.AddBlank()
        g.Add(DampCriteria.InputEcho(TOCLevel - 1))

        Return g.With
    End Function
    Public Function StackHt() As Double
        Return Riser.Ht
    End Function
    ''' <summary>
    ''' Always holds two entries, the main riser and then the liner, whether or not the liner is
    ''' included; callers filter by Include or IsRiser.
    ''' </summary>
    Private Function Risers() As List(Of ClsRiser)
        Dim RiserList As New List(Of ClsRiser)
        RiserList.Add(Riser)
        RiserList.Add(Riser.Liner)
        Return RiserList

    End Function
    ''' <summary>
    ''' The liner is selected by the RiserType "Liner ", including its trailing space.
    ''' </summary>
    Public Function Liner() As ClsLiner
        Return CType(Risers.FirstOrDefault(Function(Ris) Ris.RiserType = "Liner "), ClsLiner)
    End Function
    Public Function MainStack() As ClsRiser
        Return Risers.FirstOrDefault(Function(Ris) Ris.RiserType = "Stack ")
    End Function

#End Region
#Region "Eyeshot"
    ''' <summary>
    ''' Stores the Eyeshot3D Object that is used to draw the base and doubling plates.  This is a temporary item and
    ''' should not be saved as part of the file.
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized> Dim Eyeshot3D As UCEyeshot3D

    ''' <summary>
    ''' Stores the viewport for later drawing calls and draws the shell of each riser flagged
    ''' IsRiser on the "Stack Shell" layer; the main stack's sub-items are added as well. A failing
    ''' sub-item is skipped so the rest still draw, and any other error is swallowed after a
    ''' debugger break for master users.
    ''' </summary>
    Public Sub Entities(_Eyeshot3D As UCEyeshot3D)
        Try

            Eyeshot3D = _Eyeshot3D

            For Each Ris In Risers()
                Ris.EntitiesChanged = True
                Ris.Eyeshot3DSet(Eyeshot3D)

                If Ris.IsRiser Then
                    LayerDraw(Eyeshot3D.VPDesign, "Stack Shell", Ris.Entities_Riser(), Ris.IsMainRiser(), True)
                    If Ris.RiserType = "Stack " Then
                        For Each EyeshotEntity As IEyeshotEntity In Ris.RiserSubItems

                            Try

                                Dim entityList = EyeshotEntity.Entities()
                                If entityList.HasItems Then
                                    Eyeshot3D.VPDesign.Entities.AddRange(entityList)
                                End If
                            Catch ex As Exception
                                If IsValretroMasterUser Then Stop
                            End Try

                        Next


                        ' The changed flag is cleared once the main stack and its sub-items have
                        ' been drawn.
                        If Ris.EntitiesChanged Then Ris.EntitiesChanged = False
                    End If
                End If
            Next

        Catch ex As Exception
            If IsValretroMasterUser Then Stop
        End Try
    End Sub
    ''' <summary>
    ''' Draws the Riser Elevations on the Eyeshot3D screen.  
    ''' </summary>
    ''' <remarks>
    ''' This program has not been tested and may be modified or dropped in the future.
    ''' 
    ''' Used for teaching purposes to show in the 3D view by clicking on a menu item the Riser along with the corresponding elevations.
    ''' Does not hold all of the riser sub items such as various breaches, flanges, or even the support system.
    ''' 
    ''' </remarks>
    Public Sub Entities_Elevations()
        ' Draws elevation markers for each riser flagged IsRiser and then refreshes the view.
        For Each Ris In Risers.Where(Function(x) x.IsRiser)
            Ris.Entities_Elevations().Entities(Eyeshot3D, Ris, Ris.IsMainRiser)
        Next
        UpdateEyeshot3D()
    End Sub
    ''' <summary>
    ''' Used to determine the pad thickness and sorts the items based upon the thickness
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Entities_Thickness()
        ' Each layer routine exits when Entities has not yet stored a viewport.
        If Eyeshot3D Is Nothing Then Exit Sub

        For Each Ris In Risers.Where(Function(x) x.IsRiser)
            LayerDraw(Eyeshot3D.VPDesign, "Thickness", Ris.Entities_Thickness, Ris.IsMainRiser, True)
        Next
        UpdateEyeshot3D()
    End Sub

    ''' <summary>
    ''' Gives the size of the corrosion plates that require pad welding.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Entities_Material()
        If Eyeshot3D Is Nothing Then Exit Sub

        For Each Ris In Risers.Where(Function(x) x.IsRiser)
            LayerDraw(Eyeshot3D.VPDesign, "Material", Ris.Entities_Material, Ris.IsMainRiser, True)
        Next
        UpdateEyeshot3D()
    End Sub

    ''' <summary>
    ''' Draws the Riser with all of its dimensions pertaining to the pads
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Entities_Dimensions()
        If Eyeshot3D Is Nothing Then Exit Sub

        For Each Ris In Risers.Where(Function(x) x.IsRiser)
            LayerDraw(Eyeshot3D.VPDesign, "Dimensions", Ris.Entities_Dimensions, Ris.IsMainRiser, True)
        Next
        UpdateEyeshot3D()
    End Sub

    ''' <summary>
    ''' Regen rebuilds the entity geometry, and Invalidate repaints the viewport.
    ''' </summary>
    Private Sub UpdateEyeshot3D()
        If Eyeshot3D Is Nothing Then Exit Sub

        Eyeshot3D.VPDesign.Entities.Regen()
        Eyeshot3D.VPDesign.Invalidate()
    End Sub


#End Region
#Region ""
    ''' <summary>
    ''' Lift analyses use the lift limit at the given elevation; otherwise the code's limit for the
    ''' riser, vortex flag and guy count applies. A NaN limit is replaced by a new default Length.
    ''' </summary>
    Public Function DeflectionLimit(RiserName As String, ElevationFt As Double, IsVortex As Boolean) As Units.Length
        Dim Riser = GetRiser(RiserName)
        Dim DeflLimit As Units.Length
        If Lift?.Active Then
            DeflLimit = Lift?.DeflectionLimit(ElevationFt)
        Else
            DeflLimit = Codes?.Deflection.DeflectionLimit(Riser, ElevationFt, IsVortex, NumGuys)
        End If
        If Double.IsNaN(DeflLimit) Then Return New Units.Length
        Return DeflLimit
    End Function

#End Region

End Class
