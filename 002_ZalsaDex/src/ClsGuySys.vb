' Models a guyed stack's guy wire system and turns it into finite-element input, iterative guy
' tensions, weights, 3D entities and report tables. The guys-per-set count and the symmetry flag
' are held here and pushed into the GuySets and DMSets collections whenever they change. Geometry
' is built in a fixed order: deadman joints (Add_Joints_DM) and lug-side dummy joints
' (Add_Joints_Dummy) first, both keyed by KeyDM and stored on each GuySet; then guy and rigid
' members, which look those joint numbers up. GuyPT and GuyThermal fill the per-guy PT and thermal
' lists that Set_Initial_Tensions combines into first-iteration tensions, which Calc_New_Tensions
' then updates from the solved member forces. The results methods read the last iteration of those
' tensions back to build unity-ratio tables and check entries.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports ZalsaDex.General.MathNet
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.RiserDims
Imports System.Windows
Imports System.Windows.Media
''' <summary>
''' Holds the guy system state shared with its children: GuysPerSet and Symmetrical are mirrored
''' into GuySets and DMSets by the property setter and the override lambda, so a maintainer changing
''' either must keep that propagation.
''' </summary>
<Serializable>
Public Class ClsGuySys
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput, IStackWeight, IInputEcho


#Region " Properties:  Guy Wire System Specification "

    ''' <summary>
    ''' Choices offered to the GuysPerSet dropdown; the list depends on whether the current user has
    ''' the master-user flag.
    ''' </summary>
    Public ReadOnly Property GuysPerSetList As IEnumerable(Of Integer)
        Get
            ' Enumerable.Range takes a start and a count, so the master user gets 1 through 10
            ' while everyone else gets 3, 4, 5 and 6.
            Return If(Valretro_ApplicationInfo.IsValretroMasterUser, Enumerable.Range(1, 10), Enumerable.Range(3, 4))
        End Get
    End Property

    Private _GuysPerSet As Integer = 3
    ''' <summary>
    ''' Every per-guy loop in this class runs 0 To GuysPerSet - 1, so this value sets how many
    ''' deadman keys, joints, members and tensions each guy set produces.
    ''' </summary>
    Public Property GuysPerSet As Integer
        Get
            Return _GuysPerSet
        End Get
        Set(value As Integer)
            ' A zero, as from an unset or unread value, is replaced by 3, so the stored count is
            ' never zero and the loops below never run empty because of it.
            If value = 0 Then value = 3
            _GuysPerSet = value
            ' The null checks matter because the GuySets and DMSets property initializers may not
            ' have run yet when this setter is first called, for example during construction or
            ' deserialization.
            If GuySets IsNot Nothing Then GuySets.GuysPerSet = value
            If DMSets IsNot Nothing Then DMSets.GuysPerSet = value
        End Set
    End Property

    ''' <summary>
    ''' Dropdown bound by name to GuysPerSet, with its item list bound to GuysPerSetList, so the
    ''' choices follow the user check above.
    ''' </summary>
    Public Property GuysPerSetUI As New UIDropDown(Me, NameOf(GuysPerSet), "Guys Per Set", "Enter the number of guy wires per set.  A set is defined as all of the guy wires attached at a given elevation on the stack.  The minimum number of guy wires per set is 3, but in some instances 4 guy wires per set may be used.  If a number other than 3 or 4 is desired, this is beyond the capability of the software.", NameOf(GuysPerSetUI)) With {.Description = "Guys Per Set", .BindItemSource = NameOf(GuysPerSetList)}


    ''' <summary>
    ''' Boolean input whose BaseOverrideSet copies each new value into both child collections,
    ''' keeping their symmetry setting equal to this one.
    ''' </summary>
    Public Property Symmetrical As New Units.Boolean(Me, "Symmetrical Deadmen", "Deadmen are Located Symmetrical", "If the deadmen are symmetrically located, then check this option.  For example, if there are 3 guy wires per set then the deadmen are all 120 degrees apart, with the same radius and elevation above grade.  If any of these parameters are different, then do not check this box.  ", NameOf(Symmetrical)) With {
        .BaseOverrideSet = Sub(x As ClsGuySys, Value As Boolean)
                               ' The lambda receives the owning ClsGuySys as x, so it updates that
                               ' instance's collections rather than capturing a specific object.
                               If x.GuySets IsNot Nothing Then x.GuySets.Symmetrical = Value
                               If x.DMSets IsNot Nothing Then x.DMSets.Symmetrical = Value
                           End Sub
    }

    Public ReadOnly Property SettingsBtn As String = "Settings"
    ''' <summary>
    ''' Guy-wire design settings (safety factors, weight factor, clip extra length and others) read
    ''' throughout the tension, weight and length calculations below.
    ''' </summary>
    Public Property Settings As New ClsSettings_Guy

    Public Sub SettingsBtnClick()
        ' Validation reruns only when the settings dialog returns True, so cancelling the dialog
        ' leaves warnings unchanged.
        If WPFUserInput.Edit(Settings, "Guywire System Settings") Then Validate()
    End Sub

    ''' <summary>
    ''' Button bound to SettingsBtn for its caption text and to SettingsBtnClick for its action.
    ''' </summary>
    Public Property SettingsBtnUI As New UIButton(Me, NameOf(SettingsBtn), "Guy Wire Settings", "Enter the guy wire settings which are used for the guy wire design and dimensional checks.", NameOf(SettingsBtnUI)) With {
        .Description = "Specify Guy Wire Settings ",
        .ClickMethod = AddressOf SettingsBtnClick
    }

    ''' <summary>
    ''' Within this class these two values are only read, by InputEcho, to print the load-direction
    ''' step and installation temperature.
    ''' </summary>
    Public Property DirectionAngleIncrement As Double
    Public Property InstallationTemperature As Double

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Order of this array is the order the inputs are presented and documented by the help
            ' builder below.
            Return {GuysPerSetUI, Symmetrical, SettingsBtnUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Collects free-text guidance and article links that HelpBuilder.Standard appends
            ' after the standard help for the inputs.
            Dim x As New ClsOutput_Collection

            x.AddLineMulti("A stack that is tall and slender must have lateral support, and this is often accomplished by attaching guy wires.  The guy wires will attach at one or more level, and will provide lateral force resistance for loads such as wind and seismic.  There are a some rough rules of thumb that can be used to provide general guidance, but these are not always appropriate and need to be evaluated on a case by case basis.  Please generally follow these recommendations:")
            x.AddBlank()
            x.AddLineMulti("* The top set of guy wires should be near the top of the stack, and recommend not having too much unsupported stack (Cantilever) above the top set, as this can make a stack more prone to wind induced vibration.  Recommend not having more than about 10% of the stack length unsupported at the top.")
            x.AddBlank()
            x.AddLineMulti("*  If a stack is hot (> 300 Deg F [177 Deg C] then thermal expansion can be excessive and using wire rope is more flexible and accommodating of the thermal expansion.")
            x.AddBlank()
            x.AddLineMulti("* One set of guy wires are usually used for approximately every 100 ft [30.48 m] of stack length.  For example, a 300 ft [91.4 m] would typically have 3 sets of guy wires.")
            x.AddBlank()
            x.AddLineMulti("* The radius of deeadmen (guy wire anchors) is typically about 0.7 x stack height.  For example, a 300 ft [91.4 m] stack would have a deadman radius of about 210 ft [64 m].  The elevation of the deadman is usually about 2 ft [0.61 m] above the bottom of the stack.")
            x.AddBlank()
            x.AddHdr(TOCLevel + 1, "Guy Wire Articles", "Guy Wire Articles")
            x.AddBlank()
            x.AddLineMulti("Here are some guy wire related articles that might be helpful:")
            x.AddBlank()
            x.AddURL("", "https://support.example/a/solutions/articles/43000539764", "How to consider a broken or damaged guy wire?")
            x.AddURL("", "https://support.example/a/solutions/articles/43000640427", "Ice Load on Guy Wires")
            x.AddURL("", "https://support.example/a/solutions/articles/43000566412", "Does Guy Wire Length include Sag?")
            x.AddURL("", "https://support.example/a/solutions/articles/43000539764", "How to consider a broken or damaged guy wire?")
            x.AddURL("", "https://support.example/a/solutions/articles/43000519972", "Why do I have negative vertical reactions on my deadman?")
            x.AddURL("", "https://support.example/a/solutions/articles/43000502183", "How does ValretroStack size Turnbuckles?")
            x.AddURL("", "https://support.example/a/solutions/articles/43000484425", "ValretroStack Effective Length Factors")
            x.AddBlank()


            ' x.With is passed as the extra help content; TOCLevel and the header alignment come
            ' straight from the caller.
            Return HelpBuilder.Standard(UserInput, "Guy System", "Guy System", , , x.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


#End Region


    ''' <summary>
    ''' Called only from the constructor to set the display layer, header and the default symmetric
    ''' state.
    ''' </summary>
    Private Sub Defaults()
        Layer = "Guy Wire"
        Header = "Guy Wire(s)"

        ' The comment below refers to the default deadman layout paired with the symmetric
        ' setting.
        Symmetrical.Value = True
        'Symmetrical.  Default is symmetrical, and DM_Num = 0.
    End Sub


    Public Sub New()
        Defaults()
    End Sub

    ''' <summary>
    ''' Editing is delegated to the dedicated guy-wire window, whose Boolean result is returned
    ''' unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return WPFGuyWires.Edit(Me)
    End Function

    ''' <summary>
    ''' Empties both child collections; GuysPerSet, Symmetrical and Settings keep their values.
    ''' </summary>
    Public Sub Clear()
        GuySets.Clear()
        DMSets.Clear()
    End Sub


#Region " Child Arrays "

    ''' <summary>
    ''' Parent is set to this object at creation so children can reach their owning system.
    ''' </summary>
    Public Property GuySets As New ClsGuySet_Collection With {.Parent = Me}
    Public Property DMSets As New ClsDMSet_Collection With {.Parent = Me}

    ''' <summary>
    ''' Builds a fresh collection of each guy set's lug, in GuySets order, without storing it.
    ''' </summary>
    Public Function GuyLugs() As ClsGuyLug_Collection
        Dim Lugs As ClsGuyLug_Collection
        Lugs = New ClsGuyLug_Collection With {.Parent = Me}

        For Each GuySet As ClsGuySet In GuySets
            Lugs.Add(GuySet.GuyLug)
            ' After adding, each lug's Parent is reassigned to the GuySets collection, so the lug
            ' points at the guy set collection rather than at this object.
            Lugs.Last.Parent = GuySets
        Next

        Return Lugs
    End Function

#End Region

#Region " File IO "

    ''' <summary>
    ''' Reads or writes the system through a shared prefix; the guys-per-set count and the symmetry
    ''' flag are handled before the child collections and the settings.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        ' The third argument is the fallback of 3, matching the setter's rule that the count is
        ' never zero.
        ValretroFileIO.LineIO(prefix & "_Guy_Guys_Per_Set", GuysPerSet, 3) ' Gets the number of guys at each set.  
        Symmetrical.All.LineIO(prefix & "_Guy_Symmetrical")
        ' Symmetrical = True means all guysets must have the same number of guy wires and they are evenly spaced 

        If LiftExtraction.Extract Then
            ' During lift extraction only the part of the stack above LiftExtraction.Bottom is
            ' kept, so deadman sets and elevations are trimmed and rebased here before the child
            ' IO.
            GuySets.ExtractionPrep()
            ' Each guy set names its deadman set by DM_NumString; those strings are compared with
            ' DMSet labels on the next line.
            Dim idsToKeep = GuySets.Select(Function(GuySet) GuySet.DM_NumString)
            ' Deadman sets not referenced by any remaining guy set are removed.
            DMSets.RemoveAll(Function(DMSet) DMSet.Label.NotIn(idsToKeep))

            For Each GuySet In GuySets
                ' Rebase each set's elevation so it is measured from the extracted bottom; for
                ' example a set at 120 ft with Bottom 40 ft becomes 80 ft.
                GuySet.Elevation -= LiftExtraction.Bottom
            Next

        End If


        ' DMSets and GuySets share the same prefix; the settings use their own prefix so their
        ' keys stay separate.
        DMSets.FileIO(prefix)
        GuySets.FileIO(prefix)

        Settings.FileIO($"{prefix}_SETTINGS_GUY_")


    End Sub

#End Region

#Region " Add Joints, Members, Tensions, Springs "

    ''' <summary>
    ''' Computes a deadman joint number by position: one block of GuysPerSet numbers per deadman set
    ''' after the riser elements, plus one more because the deadman joint is a substructure.
    ''' </summary>
    Private Function DMJointNum(DM_Num As Integer, Orien_Num As Integer, RisElems As ClsRisElem_Collection) As Integer

        ' Example: 20 riser elements, 3 guys per set, DM_Num 1, Orien_Num 2 gives 20 + 1 + 3 + 2 +
        ' 1 = 27.
        Return RisElems.Count + 1 + GuysPerSet * DM_Num + Orien_Num + 1
        ' Add + 1 here, because DMJoint is a substructure.

    End Function
    ''' <summary>
    ''' Same positional scheme as DMJointNum without the substructure offset; with the numbers above
    ''' it gives 26.
    ''' </summary>
    Private Function MembNum_Guy(DM_Num As Integer, Orien_Num As Integer, RisElems As ClsRisElem_Collection) As Integer

        Return RisElems.Count + 1 + GuysPerSet * DM_Num + Orien_Num

    End Function

    Private Function MembNum_Dummy(DM_Num As Integer, Orien_Num As Integer, RisElems As ClsRisElem_Collection) As Integer

        ' Starts after the guy-member block, taken as MembNum_Guy of the last guy set at Orien_Num
        ' = GuysPerSet, then adds the same per-set block and position.
        Return MembNum_Guy(GuySets.Count - 1, GuysPerSet, RisElems) + GuysPerSet * DM_Num + Orien_Num

    End Function
    Private Function DummyJointNum(DM_Num As Integer, Orien_Num As Integer, RisElems As ClsRisElem_Collection) As Integer

        ' Starts after the deadman-joint block, taken as DMJointNum of the last deadman set at
        ' Orien_Num = GuysPerSet, then adds the per-set block and position.
        Return DMJointNum(NumDM() - 1, GuysPerSet, RisElems) + GuysPerSet * DM_Num + Orien_Num

    End Function

    ''' <summary>
    ''' Adds one deadman joint per guy to Joints and gives each GuySet its own ordered list of
    ''' deadman joints; ByRef lets the caller see the shared collection grow.
    ''' </summary>
    Public Sub Add_Joints_DM(ByRef Joints As ClsJoint_Collection, Optional XShift_inch As Double = 0.0, Optional YShift_inch As Double = 0.0, Optional ZShift_inch As Double = 0.0)

        ' Deadmen are added for the stack and the dead man together.

        Dim Joints_new As New ClsJoint_Collection

        ' Coordinates are keyed by KeyDM; a missing key means that guy set has no deadman set, so
        ' those guys get no deadman joint.
        Dim Coordinates = DM_Coordinates(XShift_inch, YShift_inch, ZShift_inch)
        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            ' Create Deadman joints for each Guyset
            Dim Joints_DM As New ClsJoint_Collection


            For GuyNumber = 0 To GuysPerSet - 1

                If Not Coordinates.ContainsKey(KeyDM(GuySetNumber, GuyNumber)) Then Continue For


                Dim Joint = Coordinates(KeyDM(GuySetNumber, GuyNumber))

                ' Add deadmen joint, or find it in the DMset
                Dim JointNumber = Joints_new.FindJointNum(Joint.X.Feet, Joint.Y.Feet, Joint.Z.Feet)
                ' Joints_new spans all guy sets, so a deadman at the same location in feet for two
                ' sets becomes one shared joint, and FindJointNum returning 0 means no match yet.
                If JointNumber = 0 Then 'Add the joint
                    ' Numbering follows the current maximum of the whole collection; the joint is
                    ' added to Joints below, so the next new deadman gets the next number.
                    Joint.Num = Joints.MaxJointNum + 1
                    Joint.Description = $"Deadman {GuySetNumber + 1}-{GuyNumber + 1}"
                    Joint.Tags.Add(Riser.RiserType)
                    Joint.Tags.Add("Deadman")
                    Joints_new.Add(Joint)
                    Joints_DM.Add(Joint)
                    Joints.Add(Joint)

                Else ' Joint was found
                    ' Duplicate location: the earlier joint is reused in this set's list so each
                    ' GuySet still has one entry per guy, in guy order.
                    Dim ItemDM = Joints_new.FindInst(JointNumber)
                    Joints_DM.Add(ItemDM)
                End If


            Next

            'Move the Deadman Joints to the Guyset
            GuySet.Joints_DM = Joints_DM

        Next

    End Sub

    ''' <summary>
    ''' Builds the string key shared by all coordinate dictionaries from zero-based indexes; the
    ''' second set's third guy is "1-2".
    ''' </summary>
    Public Function KeyDM(GuySetNumber As Integer, GuyNumber As Integer) As String
        Return $"{GuySetNumber}-{GuyNumber}"
    End Function

    Public Function GuySetIndex(Elevation As Double) As Integer
        ' Returns the index of the first set whose elevation matches by ElevMatch; when none
        ' matches, FirstOrDefault yields 0.
        Dim index = (From GuySet In GuySets Where ElevMatch(GuySet.Elevation, Elevation) Select GuySets.IndexOf(GuySet)).FirstOrDefault
        Return index
    End Function

    ''' <summary>
    ''' Builds deadman positions in inches for every guy that has a deadman set, keyed by KeyDM;
    ''' joint numbers here are placeholders counting from 0 and are replaced when joints are added.
    ''' </summary>
    Public Function DM_Coordinates(Optional XShift_inch As Double = 0.0, Optional YShift_inch As Double = 0.0, Optional ZShift_inch As Double = 0.0) As Dictionary(Of String, ClsJoint)
        Dim JointNumber = 0

        Dim Coordinates As New Dictionary(Of String, ClsJoint)
        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            For GuyNumber = 0 To GuysPerSet - 1
                ' Guys are skipped when there are no deadman sets at all or the set's DM_Num is
                ' -1, so callers must check ContainsKey before reading.
                If DMSets.HasItems = False OrElse GuySet.DM_Num = -1 Then Continue For
                Dim DMSet = DMSets(GuySet.DM_Num)


                ' Vertical axis is Y: the deadman lies at Radius along its Orientation in the X-Z
                ' plane, and radius and elevation are multiplied by 12 to go from feet to inches
                ' before the shifts are added.
                Dim X_inch = DMSet(GuyNumber).Radius * Cos(DMSet(GuyNumber).Orientation, True) * 12 + XShift_inch
                Dim Y_inch = DMSet(GuyNumber).Elevation * 12 + YShift_inch
                Dim Z_inch = DMSet(GuyNumber).Radius * Sin(DMSet(GuyNumber).Orientation, True) * 12 + ZShift_inch

                Coordinates.Add(KeyDM(GuySetNumber, GuyNumber), New ClsJoint(Riser?.Name, JointNumber, X_inch, Y_inch, Z_inch, 0, "", Nothing))
                JointNumber += 1

            Next
        Next
        Return Coordinates
    End Function

    ''' <summary>
    ''' Adds one lug-side dummy joint per guy and records, per GuySet, both those joints and the
    ''' existing stack centerline joints at the guy elevations.
    ''' </summary>
    Public Sub Add_Joints_Dummy(ByRef Joints As ClsJoint_Collection, Optional XShift_inch As Double = 0.0, Optional YShift_inch As Double = 0.0, Optional ZShift_inch As Double = 0.0)
        ' New dummy joints are numbered upward from the current maximum, so they follow any
        ' deadman joints already added.
        Dim JointNumber = Joints.MaxJointNum()
        Dim Coordinates = Dummy_Coordinates(XShift_inch, YShift_inch, ZShift_inch)
        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            ' Create Joints for each Guyset
            Dim Joints_new As New ClsJoint_Collection

            ' For the stack we are going to use an existing joint on the stack 
            ' so we can easily apply moments from the guy wire to the stack
            Dim Joints_Stack As New ClsJoint_Collection


            For GuyNumber = 0 To GuysPerSet - 1
                If Not Coordinates.ContainsKey(KeyDM(GuySetNumber, GuyNumber)) Then Continue For

                Dim Joint = Coordinates(KeyDM(GuySetNumber, GuyNumber))
                ' The tag goes on the temporary coordinate joint only; the joint actually added on
                ' the next lines is a new object with its own description.
                Joint.Tags.Add("Dummy")

                JointNumber += 1
                Joints_new.Add(Riser?.Name, JointNumber, Joint.X.Inches, Joint.Y.Inches, Joint.Z.Inches, 0, "Dummy Node", Nothing)

                ' The stack joint must already exist on the centerline at X = 0, Z = 0 at the
                ' guy's ElevAct; List_Elev supplies those elevations for the stack model.
                Dim StackJointNumber = Joints.FindJointNum(0, GuySet.ElevAct(GuyNumber), 0) ' Find the stack Joint in the center
                Dim StackItem = Joints.FindInst(StackJointNumber)
                StackItem.Tags.Add("Dummy")
                Joints_Stack.Add(StackItem)

            Next


            ' New joints are added only after the loop, so the stack-joint searches above look
            ' only at joints that existed before this call.
            Joints.AddRange(Joints_new)


            ' Move the Dummy Joints into the GuySet Class
            GuySet.Joints_Dummy = Joints_new
            GuySet.Joints_Stack = Joints_Stack

        Next

    End Sub

    ''' <summary>
    ''' Lug-hole positions in inches for every guy with a deadman set, pointing toward that guy's
    ''' deadman orientation, so each guy member runs from the lug hole rather than the stack axis.
    ''' </summary>
    Public Function Dummy_Coordinates(Optional XShift_inch As Double = 0.0, Optional YShift_inch As Double = 0.0, Optional ZShift_inch As Double = 0.0) As Dictionary(Of String, ClsJoint)
        Dim JointNumber = 0

        Dim Coordinates As New Dictionary(Of String, ClsJoint)

        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            For GuyNumber = 0 To GuysPerSet - 1
                If DMSets.HasItems = False OrElse GuySet.DM_Num = -1 Then Continue For
                Dim DMSet = DMSets(GuySet.DM_Num)

                ' Outside diameter of the stack at the guy's actual elevation, in inches, sets the
                ' base radius before the lug depth is added.
                Dim StackODInch = FindOD(GuySet.ElevAct(GuyNumber), 0).Inches.Value
                Dim GuyLug = GuySet.GuyLug
                Dim LugRadius As Double
                ' Lug type picks the radial offset; a type other than "Double" or "Single",
                ' including Nothing when there are no sets, leaves the point on the stack surface.
                If Lug_Type(GuySetNumber) = "Double" Then
                    LugRadius = StackODInch / 2 + GuyLug.StiffDepth_Hs + GuyLug.DistStiffToHole_Hl.Inches
                ElseIf Lug_Type(GuySetNumber) = "Single" Then
                    LugRadius = StackODInch / 2 + GuyLug.RadialDistToHole_A
                Else
                    LugRadius = StackODInch / 2            ' Or if lugs aren't modeled then this just gets the stack end point
                End If

                ' Rounding to six decimals removes floating residue such as 1e-15 at 90 degrees so
                ' later coordinate matching finds the same point; with a 24 in OD and a Single lug
                ' offset of 6 in, the radius is 18 in.
                Dim X_inch = Math.Round(LugRadius * Cos(DMSet(GuyNumber).Orientation, True) + XShift_inch, 6)
                Dim Y_inch = Math.Round(GuySet.ElevAct(GuyNumber) * 12 + YShift_inch, 6)
                Dim Z_inch = Math.Round(LugRadius * Sin(DMSet(GuyNumber).Orientation, True) + ZShift_inch, 6)

                Coordinates.Add(KeyDM(GuySetNumber, GuyNumber), New ClsJoint(Riser?.Name, JointNumber, X_inch, Y_inch, Z_inch, 0, "", Nothing))

            Next
        Next
        Return Coordinates
    End Function

    ''' <summary>
    ''' Creates one "GUY" member per guy from the dummy joint to the deadman joint and records a
    ''' starting tension at load number 0 with the member length.
    ''' </summary>
    Public Sub Add_Membs_Guy(ByRef Members As ClsMemb_Collection, Joints As ClsJoint_Collection, Hot As Boolean, ByRef Tensions As ClsGuyTension_Collection)


        ' Member numbers continue from the current maximum and are advanced even for skipped guys,
        ' so each guy position keeps a fixed number within the set.
        Dim MembernNumber = Members.MaxMembNum()

        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            Dim Membs_Guy As New ClsMemb_Collection

            ' When the PT list length differs from GuysPerSet it is rebuilt with GuysPerSet copies
            ' of the set's Pretension, so indexing by guy below stays in range.
            If GuySet.PT.Count <> GuysPerSet Then GuySet.PT = List_Create(GuySet.Pretension, GuysPerSet)

            For GuyNumber = 0 To GuysPerSet - 1 ' Add the Guys
                MembernNumber += 1

                With GuySet
                    ' Guys without both a deadman joint and a dummy joint are skipped; this
                    ' Continue For moves to the next guy and no tension is recorded for it.
                    If Not (.Joints_DM.Count > GuyNumber AndAlso .Joints_Dummy.Count > GuyNumber) Then Continue For

                    Dim JointNum_Dummy = .JointNum_Dummy(GuyNumber)
                    Dim JointNum_DM = .JointNum_DM(GuyNumber)

                    Dim Jt_Stack = Joints.FirstOrDefault(Function(x) x.Num = JointNum_Dummy)
                    Dim Jt_DM = Joints.FirstOrDefault(Function(x) x.Num = JointNum_DM)

                    ' Joints are found by number in the supplied collection, so Add_Joints_DM and
                    ' Add_Joints_Dummy must have run first.
                    Membs_Guy.Add(Riser?.Name, Jt_Stack, Jt_DM, "GUY", , MembernNumber) ' Can't load here since tensions have not yet been calculated.

                End With

                Dim Memb = Membs_Guy.FindInst(MembernNumber)
                ' The PT value is multiplied by 1000 before it is stored; the length passed is the
                ' new member's length in inches.
                Dim Pretension_kN = GuySet.PT(GuyNumber) * 1000
                Tensions.Add(GuySetNumber, GuyNumber, 0, Pretension_kN, Memb.L.Inches)

            Next
            GuySet.Membs_Guy = Membs_Guy

            Members.Add(Membs_Guy)
        Next


    End Sub

    ''' <summary>
    ''' Creates one "RIGID" member per guy from the stack centerline joint to the lug dummy joint,
    ''' tying the guy to the stack.
    ''' </summary>
    Public Sub Add_Membs_Dummy(ByRef Members As ClsMemb_Collection, Joints As ClsJoint_Collection)
        Dim MembernNumber = Members.MaxMembNum()

        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            Dim Membs_Dummy As New ClsMemb_Collection

            For GuyNumber = 0 To GuysPerSet - 1 ' Add the dummy members
                MembernNumber += 1

                With GuySet
                    ' Same presence check as the guy members, so rigid and guy members exist for
                    ' the same guys.
                    If .Joints_DM.Count > GuyNumber AndAlso .Joints_Dummy.Count > GuyNumber Then
                        Dim JointNum_Stack = .JointNum_Stack(GuyNumber)
                        Dim JointNum_Dummy = .JointNum_Dummy(GuyNumber)

                        Dim Jt_Stack = Joints.FirstOrDefault(Function(x) x.Num = JointNum_Stack)
                        Dim Jt_Dummy = Joints.FirstOrDefault(Function(x) x.Num = JointNum_Dummy)

                        ' The member is named by its own number; numbering again continues from
                        ' the collection's maximum.
                        Membs_Dummy.Add(CStr(MembernNumber), Jt_Stack, Jt_Dummy, "RIGID", , MembernNumber)

                    End If

                End With

            Next
            GuySet.Membs_Dummy = Membs_Dummy

            Members.Add(Membs_Dummy)
        Next

    End Sub

#End Region

#Region " Tensions "

    ''' <summary>
    ''' Despite the name this is the number of guy sets, not the number of individual guys.
    ''' </summary>
    Public Function NumGuys() As Integer

        Return GuySets.Count

    End Function

    Public Function NumDM() As Integer

        Return DMSets.Count

    End Function



    ''' <summary>
    ''' Computes each guy's ideal angle, straight length and unit direction, then sets the per-guy
    ''' PT list, solving for equilibrium when the system is not symmetrical.
    ''' </summary>
    Public Sub GuyPT(riserDims As ClsRiserDims)
        ' Runs before the loops, which then append to each set's lists; ClearCalcVals is called
        ' per set as well.
        GuySets.Clear_list()


        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            ' DM_Num indexes DMSets directly here, so each guy set needs a valid deadman set
            ' before this runs.
            Dim DMSet = DMSets(GuySet.DM_Num)

            GuySet.ClearCalcVals()

            For GuyNumber = 0 To GuysPerSet - 1   ' Range is zero based                                        

                Dim X_Dist_DM = DMSet(GuyNumber).Radius
                Dim Y_Dist_DM = DMSet(GuyNumber).Elevation

                Dim StackODFt = riserDims.FindOD(GuySet.ElevAct(GuyNumber), 0).Feet.Value

                ' Attach radius in feet is half the OD plus the lug offset, which is stored in
                ' inches; for a 4 ft OD and a 6 in offset it is 2.5 ft.
                Dim X_Dist_StackBase = StackODFt / 2 + GuySet.Stack_Offset_Rad / 12 '<--- this is at Guy Hole radius, thermal expansion calcs account for movement in pin radius.
                Dim Y_Dist_StackBase = GuySet.ElevAct(GuyNumber)

                ' Angle above horizontal from rise over run: attach at 100 ft, deadman 2 ft high
                ' at 210 ft radius gives rise 98, run 207.5, so atan(0.4723) is about 0.441 rad
                ' (25.3 degrees).
                Dim Ang_Guy_Elev As Double = Math.Atan((Y_Dist_StackBase - Y_Dist_DM) / (X_Dist_DM - X_Dist_StackBase))


                GuySet.AngIdeal.Add(Ang_Guy_Elev)
                ' Straight length by Pythagoras; the same example gives the square root of 98
                ' squared plus 207.5 squared, about 229.5 ft.
                GuySet.LenIdeal.Add(Math.Pow(Math.Pow(Y_Dist_DM - Y_Dist_StackBase, 2) + Math.Pow(X_Dist_DM - X_Dist_StackBase, 2), 0.5))

            Next

        Next

        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            Dim DMSet = DMSets(GuySet.DM_Num)

            For GuyNumber = 0 To GuysPerSet - 1
                ' Unit direction of each guy: the horizontal part cos(angle) is split by the
                ' deadman orientation into X and Z, and sin(angle) is the vertical Y part.
                GuySet.Xvector.Add(Math.Cos(GuySet.AngIdeal(GuyNumber)) * Math.Cos(DegToRad(DMSet(GuyNumber).Orientation)))
                GuySet.Yvector.Add(Math.Sin(GuySet.AngIdeal(GuyNumber)))
                GuySet.Zvector.Add(Math.Cos(GuySet.AngIdeal(GuyNumber)) * Math.Sin(DegToRad(DMSet(GuyNumber).Orientation)))
            Next

            For GuyNumber = 0 To GuysPerSet - 1
                ' Every guy starts at the set's Pretension; the branches below may overwrite
                ' entries.
                GuySet.PT.Add(GuySet.Pretension)
            Next

            ' Symmetrical converts implicitly to Boolean; when it is unchecked, per-guy values
            ' come either from the guy set modifications or from the equilibrium solve below.
            If Not Symmetrical Then

                ' A positive pretension on the first modification entry switches the whole set to
                ' the per-guy values from that collection, indexed by guy.
                If GuySet.GuySetMod_Collection.HasItems AndAlso GuySet.GuySetMod_Collection(0).Pretension > 0 Then ' Guy assym
                    For guyIndex = 0 To GuySet.GuysPerSet - 1
                        GuySet.PT(guyIndex) = GuySet.GuySetMod_Collection(guyIndex).Pretension
                    Next
                Else


                    Dim PT1 As Double
                    Dim PT2 As Double
                    Dim PT3 As Double

                    Dim A11 As Double
                    Dim A12 As Double
                    Dim A13 As Double

                    Dim A21 As Double
                    Dim A22 As Double
                    Dim A23 As Double

                    Dim PT4 As Double
                    Dim A41 As Double
                    Dim A43 As Double

                    'This Uses Matrix Math to solve for the pretensions that result in a force equal to the PT at the stack guy lug
                    PT1 = GuySet.PT(0)

                    A11 = GuySet.Xvector(0)
                    A12 = GuySet.Xvector(1)
                    A13 = GuySet.Xvector(2)

                    A21 = GuySet.Zvector(0)
                    A22 = GuySet.Zvector(1)
                    A23 = GuySet.Zvector(2)

                    If GuysPerSet = 3 Then
                        PT4 = 0
                        A41 = 0
                        A43 = 0
                    Else
                        'Use only when there are 4 guys
                        PT4 = GuySet.PT(3)
                        A41 = GuySet.Xvector(3)
                        A43 = GuySet.Zvector(3)
                    End If


                    'Solving For PT
                    If GuysPerSet = 3 Or GuysPerSet = 4 Then

                        ' Guy 1 (and guy 4 when there are four) keep their tension, and guys 2 and
                        ' 3 are solved so the X sum and the Z sum of tension times direction are
                        ' zero; three guys at 0, 120 and 240 degrees with guy 1 at 10 give 10 for
                        ' both.
                        PT3 = (-(PT1 * A21 + PT4 * A43) + A22 / A12 * (PT1 * A11 + PT4 * A41)) * (1 / (A23 - A13 * A22 / A12))

                        ' When guy 2 has almost no X component the X equation cannot be divided by
                        ' it, so guy 2 is taken from the Z equation instead.
                        If Math.Abs(A12) < 0.01 Then
                            PT2 = -(PT1 * A21 + PT4 * A43 + PT3 * A23) / A22
                        Else
                            PT2 = -(PT1 * A11 + PT4 * A41 + PT3 * A13) / A12
                        End If

                        'Sets the New Pretension
                        GuySet.PT(1) = PT2
                        GuySet.PT(2) = PT3

                        If GuysPerSet = 4 Then
                            'If 4 guys then assign this also
                            GuySet.PT(3) = PT4
                        End If

                    End If

                End If

            Else
                ' Symmetrical systems give every guy the set's Pretension with no solve.
                GuySet.PT = List_Create(GuySet.Pretension, GuysPerSet)
            End If

        Next

    End Sub


    ''' <summary>
    ''' Stores, for every guy, the thermal tension for the stack's cold and hot expansion at that
    ''' guy's elevation.
    ''' </summary>
    Public Sub GuyThermal(riserDims As ClsRiserDims, RisElems As ClsRisElem_Collection)


        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            'Expansion due to heating or cooling of Stack

            Dim StackExpansion_inch As Double

            For GuyNumber = 0 To GuysPerSet - 1
                Dim Elev_Rounded = GuySet.ElevAct(GuyNumber)
                ' The riser element containing the guy's actual elevation supplies the stack
                ' expansion values in inches.
                Dim RisElem_Index = RisElems.FindElevIndex(Elev_Rounded)
                Dim RisElem0 = RisElems(RisElem_Index)

                StackExpansion_inch = RisElem0.Expansion_Cold
                GuySet.GuyTh_Cold.Add(GuySet.Guy_Tension_Thermal_Expansion(GuyNumber, StackExpansion_inch))
                ' These fields are overwritten for each guy, so after the loop they hold the last
                ' guy's expansions.
                GuySet.Stack_Cold_Exp = StackExpansion_inch

                StackExpansion_inch = RisElem0.Expansion_Hot
                GuySet.GuyTh_Hot.Add(GuySet.Guy_Tension_Thermal_Expansion(GuyNumber, StackExpansion_inch))
                GuySet.Stack_Hot_Exp = StackExpansion_inch

            Next

        Next

    End Sub

    ''' <summary>
    ''' Writes the first-iteration tension for each guy and load case from PT and the thermal
    ''' tensions, each scaled by its load factor.
    ''' </summary>
    Public Sub Set_Initial_Tensions(LI As FEA_LoadInfo.ClsLoadInfo, LoadsCombo As ClsLoadCombo_Collection, ByRef Tensions As ClsGuyTension_Collection)
        'Sets the Initial tension before the iterations are used to update this. Initial guess of additve forces due to thermal and pretension...that's it....next iteration will then just vary based on the tension of the guys due to lateral displacement of the stack.

        Dim LoadCombo = If(LoadsCombo Is Nothing OrElse LI.PrimaryLoad, Nothing, LoadsCombo(LI.ComboColIndex))

        ' Primary cases use factor 1 for PT and for the matching thermal case only; combinations
        ' use the factors stored on the combination at the load's ComboColIndex.
        Dim PT_Factor As Double = If(LI.PrimaryLoad, 1, LoadCombo.Load_Factors.Get_Factor("Pretension"))
        Dim TempHot_Factor As Double = If(LI.PrimaryLoad, If(LI.LoadDesc_Long = "Thermal Hot", 1, 0), LoadCombo.Load_Factors.Get_Factor("Thermal Hot"))
        Dim TempCold_Factor As Double = If(LI.PrimaryLoad, If(LI.LoadDesc_Long = "Thermal Cold", 1, 0), LoadCombo.Load_Factors.Get_Factor("Thermal Cold"))

        For guySetIndex As Integer = 0 To GuySets.Count - 1    ' range is zero based
            Dim GuySet = GuySets(guySetIndex)
            '------ Here we can set the guy tensions to take into account pretension and thermal effects
            For guyIndex = 0 To GuysPerSet - 1 ' range is zero based
                With GuySet

                    ' Example: PT 5 with factor 1.0 and hot thermal 1.2 with factor 1.0 gives 5000
                    ' + 1200 = 6200.
                    Dim PT = .PT(guyIndex) * 1000 * PT_Factor
                    ' A thermal list shorter than the guy index contributes 0, so GuyThermal need
                    ' not have run for this to work.
                    Dim TH_Hot = If(.GuyTh_Hot.Count >= guyIndex + 1, .GuyTh_Hot(guyIndex) * 1000 * TempHot_Factor, 0)
                    Dim TH_Cold = If(.GuyTh_Cold.Count >= guyIndex + 1, .GuyTh_Cold(guyIndex) * 1000 * TempCold_Factor, 0)

                    Dim Tension As Double = PT + TH_Hot + TH_Cold
                    ' Negative sums are clipped to 0 for every case, primary or combination.
                    If Tension < 0 Then Tension = 0 ' Don't allow the initial tension to be negative

                    ' Initial length comes from the guy set itself, not from the joint coordinates
                    ' used in later iterations.
                    Dim InitialLen = GuySet.Guy_Length(guyIndex)

                    Tensions.Add(guySetIndex, guyIndex, LI.LoadNum, Tension, InitialLen)

                End With
            Next
        Next

    End Sub

    ''' <summary>
    ''' Adds the solved axial force change to the previous iteration's tension for every guy and
    ''' appends the result as a new iteration with the current length.
    ''' </summary>
    Public Sub Calc_New_Tensions(LoadNum As Integer, MemberEndForces As ClsMembEndForce_Collection, Joints As ClsJoint_Collection, ByRef Tensions As ClsGuyTension_Collection, PrimaryLoad As Boolean)
        'Updates the tension based on the computed axial compression/tension.


        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            For GuyNumber = 0 To GuysPerSet - 1
                With GuySet

                    ' Reads the latest recorded iteration for this guy and load, so
                    ' Set_Initial_Tensions or an earlier call must have added one.
                    Dim Tension = Tensions.LastIteration(GuySetNumber, GuyNumber, LoadNum)

                    Dim MaxIteration = MemberEndForces.Max_Iterations()

                    ' Axial force change is read from this guy's member at the highest iteration
                    ' in the member end force results.
                    Dim DeltaPT = MemberEndForces.GetForce(GuySet.MembNum_Guy(GuyNumber), 2, 1, 1, MaxIteration)

                    Dim PT As Double = Tension.Tension + DeltaPT
                    ' Only combinations are held at zero or above; primary cases may go negative,
                    ' which the reports show as reductions in tension.
                    If Not PrimaryLoad Then ' Force a guy wire to be at a minimum zero tension
                        If PT < 0 Then PT = 0
                    End If

                    ' Length is recomputed from the current joint coordinates so it follows the
                    ' displaced geometry.
                    Dim L = GuySet.Guy_Length(Joints, GuyNumber)

                    Tensions.Add(GuySetNumber, GuyNumber, LoadNum, PT, L)

                End With
            Next

        Next


    End Sub

#End Region

#Region " Input Echo "

    ''' <summary>
    ''' Builds the input echo: a deadman table, a system summary with settings, then specification,
    ''' property, hardware and length tables for the guys.
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        ' Excludes having to do with lifting the stack

        Dim x_Summ As New ClsOutput_Collection

        ' With no guy sets nothing is echoed and an empty collection is returned.
        If NumGuys() = 0 Then Return x_Summ

        If GuySets.Count > 0 Then

            ' Deadman Arrays

            Dim Rad_Guy As New List(Of Double)
            Dim Elev_Guy As New List(Of Double)
            Dim Arr_Guy As New List(Of Double)
            Dim DM_No As New List(Of Integer)
            Dim StacDMNo As New List(Of String)

            ' One deadman row per guy position in each deadman set, labelled with the one-based
            ' set and guy numbers.
            For DMNumber = 0 To NumDM() - 1

                For GuyNumer = 0 To GuysPerSet - 1
                    Dim itm = DMSets(DMNumber)

                    StacDMNo.Add((DMNumber + 1).ToString)
                    DM_No.Add(GuyNumer + 1)

                    Rad_Guy.Add(Val(itm(GuyNumer).Radius))
                    Elev_Guy.Add(Val(itm(GuyNumer).Elevation))
                    Arr_Guy.Add(itm(GuyNumer).Orientation)
                Next

            Next

            '       DEADMEN TABLE
            Dim td As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Deadmen", , , False, True)
            td.Cols.AddStrings(StacDMNo, "Set #", "", HorizontalAlignment.Center)
            td.Cols.AddInteger(DM_No, "DM #", "")
            td.Cols.AddDouble("Deadman", "Radius", Unit.Length.Ft_m_2places, Rad_Guy)
            td.Cols.AddDouble("Deadman", "Elevation", Unit.Elevation.Places3, Elev_Guy)
            td.Cols.AddDouble("Deadman", "Orientation", Unit.Angular.Degrees.Places2, Arr_Guy)
            x_Summ.Add(td.Output)

            x_Summ.AddHdr(TOCLevel, $"{Riser.RiserType}Guy Wire Information", $"{Riser.RiserType}Guy Wire Information:")
            x_Summ.AddBlank()
            x_Summ.AddLine("Number of Sets of Guy Wires = " & Str(NumGuys()))
            If Symmetrical Then
                ' Spacing is 360 divided by the guy count; with 3 guys this prints 120 degrees.
                x_Summ.AddLine("Each guy set consists of " & GuysPerSet.ToString & " guy wires evenly spaced " & (360 / GuysPerSet).ToString & " Deg. apart.")
                ' Symmetry lets loads sweep only half of one spacing, 0 to 60 degrees for 3 guys,
                ' while the unsymmetrical text below sweeps the full 360.
                x_Summ.AddLine("Loads applied from 0 to " & (360 / GuysPerSet / 2).ToString & " degrees in increments of " & DirectionAngleIncrement & " Deg,")
                x_Summ.AddLine("to find the worst case for the system.")
            Else
                x_Summ.AddLine("Each Guy set consists of " & GuysPerSet.ToString & " guys which are not symmetrical.")
                x_Summ.AddLine("Loads applied from 0 to 360 degrees in increments of " & DirectionAngleIncrement & " Deg,")
                x_Summ.AddLine("to find the worst case for the system." & Environment.NewLine)
            End If
            x_Summ.AddBlank()

            Dim InstallTemp As String = Unit.Temperature.SendStrToForm(InstallationTemperature, GlobalVars.UnitsGlobal, True, False, "", False)
            x_Summ.AddLine("Installation Temperature = " & InstallTemp)
            x_Summ.Add(Settings.InputEcho)
            x_Summ.AddBlank()

            ' Guy Wire Arrays
            Elev_Guy.Clear()
            StacDMNo.Clear()

            Dim xk_Type_Guy As New List(Of String)
            Dim Classification As New List(Of String)
            Dim Core As New List(Of String)
            Dim Grade As New List(Of String)
            Dim Galvanized As New List(Of String)
            Dim GalvanizeSpec As New List(Of String)
            Dim xv_Override As New List(Of Object)
            Dim xv_Basis As New List(Of Object)
            Dim xr_Eff As New List(Of Object)
            Dim xu_Unit As New List(Of Object)
            Dim xs_Modulus_Guy As New List(Of Double)
            Dim xt_Area_Guy As New List(Of Double)
            Dim xu_BS_Guy As New List(Of Double)
            Dim xx_Wt_Guy_UT As New List(Of Double)
            Dim xv_PT As New List(Of Double)
            Dim StackTerm As New List(Of Object)
            Dim DMTerm As New List(Of Object)
            Dim AdjSize As New List(Of Object)
            Dim AdjType As New List(Of Object)
            Dim ModelNo As New List(Of Object)
            Dim PinDia_Stack As New List(Of Double)
            Dim JawWidth_Stack As New List(Of Double)
            Dim JawDepth_Stack As New List(Of Double)
            Dim Turnback_Stack As New List(Of Object)
            Dim Torque_Stack As New List(Of Object)
            Dim Elev_Term As New List(Of Object)
            Dim PinDia_DM As New List(Of Object)
            Dim JawWidth_DM As New List(Of Object)
            Dim JawDepth_DM As New List(Of Object)
            Dim Torque_DM As New List(Of Object)
            Dim Turnback_DM As New List(Of Object)
            Dim LenPToP As New List(Of Double)
            Dim LenStraightLine_Guy As New List(Of Double)
            Dim TuGlPlus As New List(Of Double)
            Dim TuDMPlus As New List(Of Double)
            Dim LenAdjHalf As New List(Of Double)
            Dim ExtGuy As New List(Of Double)
            Dim LenPurchased As New List(Of Double)
            Dim OverrideDesc As New List(Of Object)
            Dim NumClips_Stack As New List(Of String)
            Dim NumClips_DM As New List(Of String)
            Dim DMClips As Boolean = False
            Dim StackClips As Boolean = False

            For GuyNum = 0 To NumGuys() - 1

                ' Symmetrical systems report only the first guy of each set, since every guy
                ' matches; otherwise every guy gets a row.
                Dim GuyIndex As Integer = If(Symmetrical, 0, GuysPerSet - 1)
                Dim GuySet = GuySets(GuyNum)

                ' Elev_Guy and StacDMNo were cleared above and are refilled here for the guy
                ' tables.
                For GuyNumber = 0 To GuyIndex
                    Elev_Guy.Add(GuySet.ElevAct(GuyNumber))
                    StacDMNo.Add($"{GuySet.DM_Num + 1}-{GuyNumber + 1}")

                    If GuySet.Cable.CableUnits = "ENGLISH" Then
                        xu_Unit.Add(GuySet.Cable.Diameter_Inch.ToString & " in")
                    Else
                        xu_Unit.Add(GuySet.Cable.Diameter_mm.ToString & " mm")
                    End If

                    Dim Type_Guy As String = GuySet.Type_Guy(GuyNumber)
                    xk_Type_Guy.Add(Type_Guy.Replace("STRUCTURAL", "STRUC"))
                    Classification.Add(GuySet.Cable.Classification)
                    Core.Add(GuySet.Cable.Core.Replace("Not Applicable", "N/A"))
                    Grade.Add(GuySet.Cable.Grade.Replace("Not Applicable", "N/A"))
                    Galvanized.Add(GuySet.Cable.Galvanized.ToString)
                    GalvanizeSpec.Add(GuySet.Cable.GalvanizeSpec.Replace("Not Applicable", "N/A"))
                    xv_Override.Add(GuySet.Cable.Override.ToString)
                    xv_Basis.Add(GuySet.PretensionBasis.BasisDesc)
                    OverrideDesc.Add(GuySet.Cable.OverrideDescription)

                    xs_Modulus_Guy.Add(GuySet.Modulus(GuyNumber))
                    xt_Area_Guy.Add(GuySet.Area(GuyNumber))
                    xu_BS_Guy.Add(GuySet.BS(GuyNumber))
                    ' An empty PT list reports 0 rather than failing on the index.
                    xv_PT.Add(If(GuySet.PT.Count = 0, 0, GuySet.PT(GuyNumber)))

                    xr_Eff.Add(Int(GuySet.Eff * 100).ToString & "%")
                    xx_Wt_Guy_UT.Add(GuySet.Wt(GuyNumber))

                    ' Pin-to-pin length and hardware lengths are divided by 12 here, going from
                    ' inches to feet for the length table.
                    LenPToP.Add(GuySet.Len_PinToPin(GuyNumber) / 12)
                    TuGlPlus.Add(GuySet.GuyHardware.Turnback / 12)
                    TuDMPlus.Add(GuySet.GuyHardware.DM_Turnback / 12)
                    LenAdjHalf.Add(GuySet.GuyHardware.Adj_HalfLen / 12)
                    LenPurchased.Add(GuySet.Len_Purchased(GuyNumber, Settings))
                    LenStraightLine_Guy.Add(GuySet.Guy_Length(GuyNumber) / 12)

                    ' Extra length from the settings applies when either end uses rope clips;
                    ' otherwise it is 0.
                    Dim ExtItem As Double = If(GuySet.GuyHardware.StackTermination = "Rope Clips" Or GuySet.GuyHardware.DMTermination = "Rope Clips", Settings.Clips_Extra, 0)
                    ExtGuy.Add(ExtItem)


                    ' Hardware columns get one entry per guy set, taken from the first guy, so the
                    ' hardware tables have one row per set.
                    If GuyNumber = 0 Then '----- pick up stack for 1st guy wire as the next fields are only displayed once
                        Elev_Term.Add(GuySet.ElevAct(GuyNumber))    '---- elev at first guy wire
                        If GuySet.GuyHardware.StackTermination = "Rope Clips" Then
                            StackTerm.Add("Shackle/Clips")
                        Else
                            StackTerm.Add(GuySet.GuyHardware.StackTermination)
                            If GuySet.GuyHardware.StackTermination <> "" And GuySet.GuyHardware.StackTermination <> "0" Then StackClips = True
                        End If
                        If GuySet.GuyHardware.StackTermination = "Rope Clips" Then
                            ModelNo.Add(GuySet.GuyHardware.GuyLug_ModelNo)
                        Else
                            ModelNo.Add("N/A")
                        End If

                        DMTerm.Add(GuySet.GuyHardware.DMTermination)
                        If GuySet.GuyHardware.DMTermination <> "" And GuySet.GuyHardware.DMTermination <> "0" Then DMClips = True


                        PinDia_Stack.Add(GuySet.GuyHardware.GuyLug_PinDia)
                        JawWidth_Stack.Add(GuySet.GuyHardware.GuyLug_JawWidth)
                        JawDepth_Stack.Add(GuySet.GuyHardware.GuyLug_JawDepth)

                        If GuySet.GuyHardware.NumClips.IsZero Then
                            NumClips_Stack.Add("N/A")
                            Turnback_Stack.Add("N/A")
                            Torque_Stack.Add("N/A")
                        Else
                            NumClips_Stack.Add(GuySet.GuyHardware.NumClips.ToString)
                            Turnback_Stack.Add(GuySet.GuyHardware.Turnback)
                            Torque_Stack.Add(GuySet.GuyHardware.Torque)
                        End If


                        AdjType.Add(GuySet.GuyHardware.AdjType)
                        AdjSize.Add(GuySet.GuyHardware.AdjSize)


                        '-------- Deadman -----------
                        If GuySet.GuyHardware.DM_NumClips.IsZero Then
                            NumClips_DM.Add("N/A")
                            Torque_DM.Add("N/A")
                            Turnback_DM.Add("N/A")
                        Else
                            NumClips_DM.Add(GuySet.GuyHardware.DM_NumClips.ToString)
                            Torque_DM.Add(GuySet.GuyHardware.DM_Torque)
                            Turnback_DM.Add(GuySet.GuyHardware.DM_Turnback)
                        End If
                        PinDia_DM.Add(GuySet.GuyHardware.DM_PinDia)
                        JawWidth_DM.Add(GuySet.GuyHardware.DM_JawWidth)
                        JawDepth_DM.Add(GuySet.GuyHardware.DM_Jawdepth)

                    End If

                Next
            Next


            '       SIZES TABLE
            Dim tg As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Guy Wire Specification", , , False, True)
            tg.Cols.AddDouble("Guy", "Elev", Unit.Elevation.Places3, Elev_Guy)
            tg.Cols.AddStrings(StacDMNo, "Deadman", "Number", HorizontalAlignment.Center)
            tg.Cols.AddCol("Diameter", "", Unit.String, 2, 1, xu_Unit)
            tg.Cols.AddStrings(xk_Type_Guy, "Type", "", HorizontalAlignment.Center)
            tg.Cols.AddStrings(Classification, "Classif-", "ication", HorizontalAlignment.Center)
            tg.Cols.AddStrings(Core, "Core", "", HorizontalAlignment.Center)
            tg.Cols.AddStrings(Grade, "Grade", "", HorizontalAlignment.Center)
            tg.Cols.AddStrings(Galvanized, "Galv-", "anized", HorizontalAlignment.Center)
            tg.Cols.AddStrings(GalvanizeSpec, "Galvanize", "Spec", HorizontalAlignment.Center)

            x_Summ.Add(tg.Output)

            '       PROPERTIES  TABLE
            Dim tp As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Guy Wire Properties",,, False, True)

            tp.Cols.AddDouble("Guy", "Elev", Unit.Elevation.Places3, Elev_Guy)
            tp.Cols.AddCol("User", "Entered", Unit.String, 1, 1, xv_Override)
            tp.Cols.AddDouble("Elastic", "Modulus", Unit.Stress.Ksi_Mpa.Places2, xs_Modulus_Guy)
            tp.Cols.AddDouble("Area", "", Unit.Area.In_Cm, xt_Area_Guy)
            tp.Cols.AddDouble("Breaking", "Strength", Unit.Force.Kip_KN, xu_BS_Guy)
            tp.Cols.AddDouble("Uniform", "Weight", Unit.Weight.LbPerFt_KgPerm, xx_Wt_Guy_UT)
            tp.Cols.AddCol("Pre-Tension", "Basis", Unit.String, 1, 1, xv_Basis)
            tp.Cols.AddDouble("Pre-Tension", "Force", Unit.Force.Kip_KN, xv_PT)
            tp.Cols.AddCol("End Connection", "Efficiency", Unit.String, 1, 1, xr_Eff)

            ' The note explains that unsymmetrical pretensions are the equilibrium values from
            ' GuyPT rather than the entered ones.
            If Not Symmetrical Then tp.Notes.AddLine("Initial Tensions shown are those required to achieve stack Equilibrium")

            x_Summ.Add(tp.Output)

            '       Hardware Guy Wire Lug
            Dim th_Stack As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Guy Wire Hardware at Stack Guy lug", $"{Riser.RiserType}Guy Wire Hardware at Stack Guy lug Attachment",, False, True)

            th_Stack.Cols.AddCol("Guy", "Elev", Unit.Elevation.Places3, 2, 1, Elev_Term)
            th_Stack.Cols.AddCol("Guy Lug", "Termination", Unit.String, 0, 1, StackTerm)
            th_Stack.Cols.AddCol("Model", "& Size", Unit.String, 0, 1, ModelNo)
            th_Stack.Cols.AddDouble("Pin", "Dia", Unit.Length.In_mm, PinDia_Stack)
            th_Stack.Cols.AddDouble("Jaw", "Width", Unit.Length.In_mm, JawWidth_Stack)
            th_Stack.Cols.AddDouble("Jaw", "Depth", Unit.Length.In_mm, JawDepth_Stack)
            th_Stack.Cols.AddStrings(NumClips_Stack, "# Rope", "Clips", HorizontalAlignment.Center)

            th_Stack.Cols.AddCol("Rope Clip", "Turnback", Unit.Length.In_mm, 2, 1, Turnback_Stack)
            th_Stack.Cols.AddCol("Rope Clip", "Torque", Unit.Moment.Lbft_Nm, 2, 1, Torque_Stack)

            th_Stack.Notes.AddLine("N/A = Not Applicable")
            th_Stack.Notes.AddLine("Pin Dia:  The pin diameter of the hardware attached to the guy lug")
            th_Stack.Notes.AddLine("Jaw Width: Width of clevis jaw attached to guy lug")
            th_Stack.Notes.AddLine("Jaw Depth: Distance from OD of pin to crotch of spelter or shackle.")

            x_Summ.Add(th_Stack.Output)

            '       Guy Hardware Dead Man
            Dim th_DM As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Guy Wire Hardware at Deadman",, , False, True)

            th_DM.Cols.AddCol("Guy", "Elev", Unit.Elevation.Places3, 2, 1, Elev_Term)
            th_DM.Cols.AddCol("Deadman", "Termination", Unit.String, 0, 1, DMTerm)
            th_DM.Cols.AddCol("Adjustment", "Type", Unit.String, 2, 1, AdjType)
            th_DM.Cols.AddCol("Adjustment", "Size", Unit.String, 2, 1, AdjSize)
            th_DM.Cols.AddCol("Pin", "Dia", Unit.Length.In_mm, 2, 1, PinDia_DM)
            th_DM.Cols.AddCol("Jaw", "Width", Unit.Length.In_mm, 2, 1, JawWidth_DM)
            th_DM.Cols.AddCol("Jaw", "Depth", Unit.Length.In_mm, 2, 1, JawDepth_DM)
            th_DM.Cols.AddStrings(NumClips_DM, "# Rope", "Clips", HorizontalAlignment.Center)
            th_DM.Cols.AddCol("Rope Clip", "Turnback", Unit.Length.In_mm, 2, 1, Turnback_DM)
            th_DM.Cols.AddCol("Rope Clip", "Torque", Unit.Moment.Lbft_Nm, 2, 1, Torque_DM)

            th_DM.Notes.AddLine("N/A = Not Applicable")
            th_DM.Notes.AddLine("Pin Dia:  The pin diameter of the hardware attached to the guy lug")
            th_DM.Notes.AddLine("Jaw Width: Width of clevis jaw attached to guy lug")
            th_DM.Notes.AddLine("Jaw Depth: Distance from centerline of pin to crotch of spelter or shackle.")

            x_Summ.Add(th_DM.Output)

            If DMClips Then
            End If

            '       Dimension Guy Wire
            Dim tl As New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"{Riser.RiserType}Guy Wire Lengths", , , False, True)

            tl.Cols.AddDouble("Guy", "Elev", Unit.Elevation.Places3, Elev_Guy)
            tl.Cols.AddStrings(StacDMNo, "Deadman", "Number", HorizontalAlignment.Center)
            tl.Cols.AddDouble("Turnback", "@ Guy Lug", Unit.Length.Ft_m_3places, TuGlPlus)
            tl.Cols.AddDouble("Turnback", "@ Deadman", Unit.Length.Ft_m_3places, TuDMPlus)
            tl.Cols.AddDouble("Adjustment", "Half Len", Unit.Length.Ft_m_3places, LenAdjHalf)
            tl.Cols.AddDouble("Extra", "Length", Unit.Length.Ft_m_3places, ExtGuy)
            tl.Cols.AddDouble("Length", "Straight Line", Unit.Length.Ft_m_3places, LenStraightLine_Guy)
            tl.Cols.AddDouble("Length", "Pin to Pin", Unit.Length.Ft_m_3places, LenPToP)
            tl.Cols.AddDouble("Length", "Purchased", Unit.Length.Ft_m_3places, LenPurchased)

            tl.Notes.AddLine("Length Purchased: Pin to Pin - Half Len + Turnback @ GL + Turnback @ DM + Turnback @ Stack + Extra ")
            tl.Notes.AddLine("                  length that would be purchased.  If spelters are used then the ")
            tl.Notes.AddLine("                  lengths go to the spelter pin(s).  ")
            tl.Notes.AddLine("Pin to Pin:       Length from the pin at the guy lug to the pin at the deadman w/ sag")
            tl.Notes.AddLine("Straight Length:  Ideal straight length from Guy Lug Pin to Deadman Pin with no sag.")
            x_Summ.Add(tl.Output)

        End If
        Return x_Summ

    End Function

    ''' <summary>
    ''' Returns the lug type of the given set, or Nothing when there are no guy sets; callers
    ''' compare it to "Double" and "Single".
    ''' </summary>
    Private Function Lug_Type(GuySetNo As Integer) As String
        'Determines guy lug type
        If GuySets.Count > 0 Then
            Return GuySets(GuySetNo).GuyLug.GuyLugType
        End If
        Return Nothing
    End Function


#End Region

#Region " Weights "

    ''' <summary>
    ''' Guy wire weight is reported only under the "Dead" key.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Return New Dictionary(Of String, WeightDetails) From {{"Dead", WtGuyWires_COG(TOCLevel)}}
    End Function

    ''' <summary>
    ''' Adds up guy wire and hardware weight per set, applies the settings weight factor and places
    ''' the result as a joint load at each set's elevation, also returning the combined centre of
    ''' gravity.
    ''' </summary>
    Protected Function WtGuyWires_COG(TOCLevel As Integer) As WeightDetails

        Dim x As New WeightDetails("Dead", Header, 0, 0, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)

        If GuySets.Count > 0 Then


            Dim GuySetNum As New List(Of Object)
            Dim Wt_GuyUT As New List(Of Object)
            Dim FactorGuyW As New List(Of Object)
            Dim Len_Guy_Tot As New List(Of Double)
            Dim Wt_GuySPercent100 As New List(Of Double)
            Dim Wt_Guy_Tot As New List(Of Double)
            Dim WtDM As New List(Of Double)
            Dim WtHdwe_Stack As New List(Of Double)
            Dim WtToGuyLug As New List(Of Double)

            'Compute Weight of guys at full 100% load intensity
            CalcGuyLen()
            ' CalcGuyLen runs just before this loop so the purchased lengths used below start from
            ' fresh ideal lengths.
            For GuySetNumber = 0 To GuySets.Count - 1
                Dim GuySet = GuySets(GuySetNumber)
                Dim Wt_Guy_Set As Double = 0
                For GuyNumber = 0 To GuysPerSet - 1

                    ' Wire weight is purchased length times unit weight; the length uses the set's
                    ' Orien_Num and the unit weight the first guy, so every guy in a set gets the
                    ' same value.
                    Dim Pct100 = GuySet.Len_Purchased(GuySet.Orien_Num, Settings) * GuySet.Wt(0)

                    WtToGuyLug.Add(GuySet.HardwareDMWeight)
                    WtHdwe_Stack.Add(GuySet.HardwareStackWeight)
                    GuySetNum.Add($"{GuySetNumber + 1}-{GuyNumber + 1}")
                    Wt_GuyUT.Add(GuySet.Wt(0))
                    Len_Guy_Tot.Add(GuySet.Len_Purchased(GuySet.Orien_Num, Settings))
                    WtDM.Add(Pct100)

                    Dim Wt_Guy = Pct100 + GuySet.HardwareStackWeight + GuySet.HardwareDMWeight

                    Wt_Guy_Tot.Add(Wt_Guy)

                    FactorGuyW.Add(Settings.WeightFactor)
                    ' Effective weight is the total times the settings factor; for example 250 lb
                    ' with a factor of 0.5 gives 125 lb.
                    Wt_GuySPercent100.Add(Wt_Guy_Tot(Wt_Guy_Tot.Count - 1) * Settings.WeightFactor)

                    ' This factor accounts for less than 100% wind load intensity
                    Wt_Guy_Set += Wt_GuySPercent100(Wt_GuySPercent100.Count - 1)

                Next

                x.Weight += Wt_Guy_Set
                ' Adds each set's weight moment about elevation 0; it is divided by the total
                ' weight after the loop.
                x.COG += Wt_Guy_Set * GuySet.Elevation

                x.MemberJointLoads.AddJointLd("GuyWire Elev " & Unit.Elevation.Flex3.SendStrToForm(GuySet.Elevation, True, False), GuySet.Elevation, Wt_Guy_Set, "Dead", Wt_Guy_Set, "Guy Wire(s)", True)

            Next

            ' Example: 300 lb at 100 ft and 200 lb at 200 ft give (30000 + 40000) / 500 = 140 ft;
            ' zero total weight gives a COG of 0 instead of a division by zero.
            If x.Weight.IsZero Then x.COG = 0 Else x.COG /= x.Weight

            'Add Total
            GuySetNum.Add("")
            ' Totals row: numeric columns get sums, and the Object-typed columns get blanks
            ' because a sum has no meaning for them.
            Len_Guy_Tot.Add(Len_Guy_Tot.Sum)
            Wt_GuyUT.Add("")
            FactorGuyW.Add("")
            WtHdwe_Stack.Add(WtHdwe_Stack.Sum)

            WtToGuyLug.Add(WtToGuyLug.Sum)

            WtDM.Add(WtDM.Sum)
            Wt_GuySPercent100.Add(Wt_GuySPercent100.Sum)
            Wt_Guy_Tot.Add(Wt_Guy_Tot.Sum)

            ' The weight table is added only when some weight exists; the joint loads above are
            ' added regardless.
            If x.Weight > 0 Then
                Dim tbl_Wt_g As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}{"Guy Wire(s)"} [{"Dead"}]", , , True, True)


                tbl_Wt_g.Cols.AddCol("Guy Set", "Number", Unit.String, 0, 1, GuySetNum)
                tbl_Wt_g.Cols.AddDouble("Length", "", Unit.Length.Ft_m_3places, Len_Guy_Tot)
                tbl_Wt_g.Cols.AddCol("Uniform", "Weight", Unit.Weight.LbPerFt_KgPerm, 2, 1, Wt_GuyUT)

                tbl_Wt_g.Cols.AddDouble("Hardware", "@ Stack", Unit.Weight.Lb_Kg.Places0, WtHdwe_Stack)
                tbl_Wt_g.Cols.AddDouble("Hardware", "@ Deadman", Unit.Weight.Lb_Kg.Places0, WtToGuyLug)


                tbl_Wt_g.Cols.AddDouble("Guy Wire", "Weight", Unit.Weight.Lb_Kg.Places0, WtDM)
                tbl_Wt_g.Cols.AddDouble("Total", "Weight", Unit.Weight.Lb_Kg.Places0, Wt_Guy_Tot)
                tbl_Wt_g.Cols.AddCol("Stack Joint", "Factor", Unit.None.Places3, 2, 1, FactorGuyW)
                tbl_Wt_g.Cols.AddDouble("Effective Guy", "Wire Weight", Unit.Weight.Lb_Kg.Places0, Wt_GuySPercent100)

                tbl_Wt_g.Notes.AddLine("Effective Guy Wire Weight at Guy Lug Elevation = Total Guy Wire Weight * Factor ")


                x.WeightTable.Add(tbl_Wt_g.Output)

            End If

        End If


        Return x

    End Function


#End Region

#Region " GuyWires Analysis "

    ''' <summary>
    ''' Checks guy tensions against BS(0) times Eff divided by the safety factor for every
    ''' stress-checked combination, reports all rows, then reduces to one governing row per set for
    ''' the summary and check output.
    ''' </summary>
    Public Function GuyWire_Results(TOCLevel As Integer, LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection, ASD As Double, ByRef Tensions As ClsGuyTension_Collection, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult

        ' Prepare Output Table
        Dim x_Out As New ClsOutput_Collection

        ' Declare Lists
        Dim LoadDesc As New List(Of Object)
        Dim LoadDir As New List(Of Double)
        Dim LoadPlMax As New List(Of Double)
        Dim LoadPlAllow As New List(Of Double)
        Dim LoadPlRatio As New List(Of Double)

        ' Holds one list per guy column; rows for all sets are appended to the same first
        ' GuysPerSet lists, in the same order as SetNum.
        Dim Ten_DM_All As New List(Of List(Of Double))

        Dim Al_DM_Ten As New List(Of Double)
        Dim DM_BS As New List(Of Double)
        Dim DMDia As New List(Of Double)
        Dim Eff_DM As New List(Of Double)
        Dim SF_DM As New List(Of Double)

        Dim SetNum As New List(Of Integer)
        Dim LoadNum As New List(Of Integer)
        Dim DMSet_DM As New List(Of Integer)


        For GuySetNumber = 0 To GuySets.Count - 1
            ' Create empty GuySet lists
            Dim GuySet = GuySets(GuySetNumber)

            For GuyNumber = 0 To GuysPerSet - 1
                Dim Ten_DM_All_ByDir As New List(Of Double)
                Ten_DM_All.Add(Ten_DM_All_ByDir)
            Next

            'Set allowable tension for guy wires
            Dim Cap_BS As Double = GuySet.BS(0)
            Dim Eff As Double = GuySet.Eff

            ' A nonzero ASD value selects the ASD safety factor; zero selects the strength factor.
            Dim SF As Double = If(ASD <> 0, Settings.Guy_SF_ASD, Settings.Guy_SF_Strength)
            ' Example: 40 times 0.8 divided by 2 gives an allowable of 16 in the same force units
            ' as the tensions below.
            Dim Al_Ten As Double = Cap_BS * Eff / SF

            Al_DM_Ten.Add(Al_Ten)
            Eff_DM.Add(Eff)
            SF_DM.Add(SF)

            DMDia.Add(GuySet.Dia(0))
            DM_BS.Add(Cap_BS)

            DMSet_DM.Add(GuySetNumber + 1)

            Dim Ten_DM_Max_PL = List_Create(0.0, GuysPerSet)

            ' Only combinations whose combo load has its Stress flag set are checked here.
            For Each LI In LoadInfo.Filtered(Function(L) Not L.PrimaryLoad AndAlso GlobalValretroStack.StackSys.ComboLoads(L.ComboColIndex).Stress.Value)
                SetNum.Add(GuySetNumber + 1)
                LoadNum.Add(LI.LoadNum)
                LoadDesc.Add(LI.Desc)
                LoadDir.Add(LI.Direction)

                Dim TenMax_ScaqLoad As Double = 0

                For GuyNum = 0 To GuysPerSet - 1

                    ' Tensions are divided by 1000 for reporting; a load with no recorded
                    ' iteration reports 0.
                    Dim Ten_DM = If(Tensions.LastIteration(GuySetNumber, GuyNum, LI.LoadNum) IsNot Nothing, Tensions.LastIteration(GuySetNumber, GuyNum, LI.LoadNum).Tension / 1000, 0)

                    Ten_DM_All(GuyNum).Add(Ten_DM)
                    If Ten_DM > TenMax_ScaqLoad Then TenMax_ScaqLoad = Ten_DM

                    ' Each guy's maximum over the checked combinations is kept and stored on the
                    ' set as MaxTension.
                    If Not LI.PrimaryLoad Then 'If combination load take the max tension in the guy rather than the combination as the equipibillum tension is recorded. This is used for the UR
                        If Ten_DM > Ten_DM_Max_PL(GuyNum) Then Ten_DM_Max_PL(GuyNum) = Ten_DM

                    End If

                Next

                ' Ratio uses the largest tension of any guy in the set for this load against the
                ' set's single allowable.
                Dim UR_Sum As Double = TenMax_ScaqLoad / Al_Ten

                LoadPlMax.Add(TenMax_ScaqLoad)

                If LI.PrimaryLoad Then
                    LoadPlAllow.Add(0.001)
                    LoadPlRatio.Add(0)
                Else
                    LoadPlAllow.Add(Al_Ten)
                    LoadPlRatio.Add(UR_Sum)
                End If

            Next


            'Places max combo load into the guy set
            GuySet.MaxTension = Ten_DM_Max_PL

        Next


        '       MAX ALL LOADS (C)
        Dim sm As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Detailed Guy Wire Loads",
                                                $"{Riser.Name}Detailed Guy Wire Loads", "Positive Forces are Tensile Loads, and Negative are Reductions in Tensile Loads", False, True)
        sm.Cols.AddInteger(SetNum, "Set", "Num")
        sm.Cols.AddInteger(LoadNum, "Load", "Num")
        sm.Cols.AddCol("Load Case", "(P)=Primary (C)=Combo", Unit.String, 0, 1, LoadDesc)
        sm.Cols.AddDouble("Dir", "", Unit.Angular.Degrees.Places0, LoadDir)
        For GuyDir = 0 To GuysPerSet - 1
            Dim GuyTitle = $"# {GuyDir + 1}"
            sm.Cols.AddDouble("Guy", GuyTitle, Unit.Force.Kip_KN, Ten_DM_All(GuyDir))
        Next

        sm.Cols.AddDouble("Max", "Tension", Unit.Force.Kip_KN, LoadPlMax)
        sm.Cols.AddDouble("Allow", "Tension", Unit.Force.Kip_KN, LoadPlAllow)
        sm.Cols.AddDouble("Unity", "Ratio", Unit.Unity.Places3, LoadPlRatio)

        sm.Notes.AddLine("Unity Ratio = Max Tension / Allowable Tension (<= 1 is Passing)")
        sm.Notes.AddLine("Only Combination load cases checked, since not all primary cases can occur in isolation")
        sm.Notes.AddLine("All Primary (P) load cases (except Guy Pretension) have the Pretension force removed")
        x_Out.Add(sm.Output)

        '    DETAILS (AlDMTen)
        Dim al As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Summary Guy Wire Allowables",
                                    $"{Riser.Name}Summary of Guy Wire Allowable Tensile Load", "The maximum allowable load for each set of guy wires = BS * Eff / SF", False, True)
        al.Cols.AddInteger(DMSet_DM, "Set", "Num")
        al.Cols.AddDouble("Guy", "Dia", Unit.Length.In_mm, DMDia)
        al.Cols.AddDouble("Breaking", "Strength", Unit.Force.Kip_KN, DM_BS)
        al.Cols.AddDouble("End", "Efficiency", Unit.None.Places3, Eff_DM)
        al.Cols.AddDouble("Safety", "Factor", Unit.None.Places2, SF_DM)
        al.Cols.AddDouble("Allowable", "Tension", Unit.Force.Kip_KN, Al_DM_Ten)

        al.Notes.AddLine($"Safety Factor taken as {Settings.Guy_SF_ASD} for ASD loads, and {Settings.Guy_SF_Strength} for LRFD loads")
        x_Out.Add(al.Output)

        'Combine data so there is only one max load per guy set
        Dim LoadDescSum As New List(Of Object)
        Dim SetNumSum As New List(Of Integer)
        Dim LoadNumSum As New List(Of Integer)
        Dim LoadDirSum As New List(Of Object)
        Dim LoadPMaxSum As New List(Of Object)
        Dim LoadPAllowSum As New List(Of Object)
        Dim LoadPRatioSum As New List(Of Object)


        Dim TenMax_All_SLSum As New List(Of List(Of Double))

        For GuyDir = 0 To GuysPerSet - 1
            Dim Ten_DM_All_ByDirSum As New List(Of Double)
            TenMax_All_SLSum.Add(Ten_DM_All_ByDirSum)
        Next

        ' Counts the leading primary cases in LoadInfo, stopping at the first combination.
        Dim NumPrimary = LoadInfo.TakeWhile(Function(loadInfo1) loadInfo1.PrimaryLoad).Count

        For GuySetNumber = 0 To GuySets.Count - 1

            Dim Ten_DM_Max_SLSum = 0.0  'Compile the max tension between both directions
            Dim Location_DM_Max_SLSum = 0
            Dim LoadCounter = 0

            ' Scans every detail row belonging to this set; LoadCounter numbers those rows within
            ' the set.
            For index = 0 To SetNum.Count - 1
                If SetNum(index) = GuySetNumber + 1 Then
                    For GuyNum = 0 To GuysPerSet - 1
                        ' Rows of this set whose position is below NumPrimary are not considered
                        ' for the maximum.
                        If LoadCounter >= NumPrimary Then
                            Dim Ten_DM = Ten_DM_All(GuyNum)(index)
                            If Ten_DM > Ten_DM_Max_SLSum Then
                                Ten_DM_Max_SLSum = Ten_DM
                                ' Remembers the row of the highest tension across all guys; if no
                                ' tension exceeds zero, row 0 is used.
                                Location_DM_Max_SLSum = index
                            End If
                        End If
                    Next
                    LoadCounter += 1
                End If
            Next

            SetNumSum.Add(GuySetNumber + 1)
            ' Summary values are copied from the governing detail row, so the load number,
            ' direction and ratio all refer to the same case.
            LoadDescSum.Add(LoadDesc(Location_DM_Max_SLSum))
            LoadNumSum.Add(LoadNum(Location_DM_Max_SLSum))
            LoadDirSum.Add(LoadDir(Location_DM_Max_SLSum))
            LoadPMaxSum.Add(LoadPlMax(Location_DM_Max_SLSum))
            LoadPRatioSum.Add(LoadPlRatio(Location_DM_Max_SLSum))
            LoadPAllowSum.Add(LoadPlAllow(Location_DM_Max_SLSum))

            'Now pull in the tensions of the load case with the max tension
            For GuyNum = 0 To GuysPerSet - 1
                TenMax_All_SLSum(GuyNum).Add(Ten_DM_All(GuyNum)(Location_DM_Max_SLSum))
            Next
        Next

        '       MAX ALL LOADS (C)

        Dim msm As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Summary Guy Wire Loads",
                                                     $"{Riser.Name}Summary Guy Wire Loads", "Positive Forces are Tensile Loads, and Negative are Reductions in Tensile Loads", False, True)
        msm.Cols.AddInteger(SetNumSum, "Set", "Num")
        msm.Cols.AddInteger(LoadNumSum, "Load", "Num")
        msm.Cols.AddCol("Load Case", "(P)=Primary (C)=Combo", Unit.String, 0, 1, LoadDescSum)
        msm.Cols.AddCol("Dir", "", Unit.Angular.Degrees.Places0, 2, 1, LoadDirSum)
        For GuyDir = 0 To GuysPerSet - 1
            Dim GuyTitle = "# " & (GuyDir + 1).ToString
            msm.Cols.AddDouble("Guy", GuyTitle, Unit.Force.Kip_KN, TenMax_All_SLSum(GuyDir))
        Next
        msm.Cols.AddCol("Max", "Tension", Unit.Force.Kip_KN, 2, 1, LoadPMaxSum)
        msm.Cols.AddCol("Allow", "Tension", Unit.Force.Kip_KN, 2, 1, LoadPAllowSum)
        msm.Cols.AddCol("Unity", "Ratio", Unit.Unity.Places3, 2, 1, LoadPRatioSum)

        msm.Notes.AddLine("Unity Ratio = Max Tension / Allowable Tension (<= 1 is Passing)")
        msm.Notes.AddLine("All Primary (P) load cases (except Guy Pretension) have the Pretension force removed")
        x_Out.Add(msm.Output)

        ' One unity ratio per guy set is registered under the riser name so the overall check
        ' output can list it.
        CheckOut.AddLists($"{Riser.Name.Trim}|Guy Wire UR", SetNumSum.ToListOfString, LoadPRatioSum)

        Return New OutputResult(x_Out, LoadPRatioSum.ToListOfDouble.ToResult)
    End Function


    ''' <summary>
    ''' Per-guy variant: each guy gets its own allowable from its own BS entry, every load case
    ''' including primaries is listed, and the summary keeps one governing row per set and guy.
    ''' </summary>
    Public Function GuyWire_Results_Custom(TOCLevel As Integer, LoadInfo As FEA_LoadInfo.ClsLoadInfo_Collection, ASD As Double, ByRef Tensions As ClsGuyTension_Collection, ByRef CheckOut As ClsCheckOutput_Collection) As OutputResult

        ' Prepare Output Table
        Dim x_Out As New ClsOutput_Collection

        ' Declare Lists
        Dim LoadDesc As New List(Of Object)
        Dim LoadDir As New List(Of Double)
        Dim LoadPlMax As New List(Of Double)
        Dim LoadPlAllow As New List(Of Double)
        Dim LoadPlRatio As New List(Of Double)

        Dim Al_DM_Ten As New List(Of Double)
        Dim DM_BS As New List(Of Double)
        Dim DMDia As New List(Of Double)
        Dim Eff_DM As New List(Of Double)
        Dim SF_DM As New List(Of Double)

        Dim SetNum As New List(Of Integer)
        Dim DMNum As New List(Of Integer)
        Dim LoadNum As New List(Of Integer)
        Dim DMSet_Guy As New List(Of Integer)
        Dim DMSet_DM As New List(Of Integer)

        'Set allowable tension for guy wires
        Dim SF As Double = If(ASD <> 0, Settings.Guy_SF_ASD, Settings.Guy_SF_Strength)

        ' SF is chosen once before this loop because it depends only on ASD.
        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)

            Dim Ten_DM_Max_PL = List_Create(0.0, GuysPerSet)
            For DMNumber = 0 To GuySet.GuysPerSet - 1

                Dim Cap_BS As Double = GuySet.BS(DMNumber)
                Dim Eff As Double = GuySet.Eff

                Dim Al_Ten As Double = Cap_BS * Eff / SF

                DMSet_Guy.Add(GuySetNumber + 1)
                DMSet_DM.Add(DMNumber + 1)

                Al_DM_Ten.Add(Al_Ten)
                Eff_DM.Add(Eff)
                SF_DM.Add(SF)

                DMDia.Add(GuySet.Dia(0))
                DM_BS.Add(Cap_BS)

                ' All load cases are listed here, unlike the filtered loop in GuyWire_Results.
                For Each LI In LoadInfo

                    SetNum.Add(GuySetNumber + 1)
                    DMNum.Add(DMNumber + 1)
                    LoadNum.Add(LI.LoadNum)
                    LoadDesc.Add(LI.Desc)
                    LoadDir.Add(LI.Direction)

                    Dim Ten_DM = If(Tensions.LastIteration(GuySetNumber, DMNumber, LI.LoadNum) IsNot Nothing, Tensions.LastIteration(GuySetNumber, DMNumber, LI.LoadNum).Tension / 1000, 0)
                    If Ten_DM > Ten_DM_Max_PL(DMNumber) Then Ten_DM_Max_PL(DMNumber) = Ten_DM

                    Dim UR = Ten_DM / Al_Ten
                    LoadPlMax.Add(Ten_DM)

                    ' Primary rows show a placeholder allowable of 0.001 and a ratio of 0 so they
                    ' display without being checked.
                    If LI.PrimaryLoad Then
                        LoadPlAllow.Add(0.001)
                        LoadPlRatio.Add(0)
                    Else
                        LoadPlAllow.Add(Al_Ten)
                        LoadPlRatio.Add(UR)
                    End If

                Next
            Next


            'Places max combo load into the guy set
            GuySet.MaxTension = Ten_DM_Max_PL

        Next


        '       MAX ALL LOADS (C)

        Dim sm As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Detailed Guy Wire Loads", "Detailed Guy Wire Loads", "Positive Forces are Tensile Loads, and Negative are Reductions in Tensile Loads", False, True)

        sm.Cols.AddInteger(SetNum, "Set", "Num")
        sm.Cols.AddInteger(DMNum, "DM", "Num")
        sm.Cols.AddInteger(LoadNum, "Load", "Num")
        sm.Cols.AddCol("Load Case", "(P)=Primary (C)=Combo", Unit.String, 0, 1, LoadDesc)
        sm.Cols.AddDouble("Dir", "", Unit.Angular.Degrees.Places0, LoadDir)
        sm.Cols.AddDouble("Tension", "", Unit.Force.Kip_KN, LoadPlMax)
        sm.Cols.AddDouble("Allow", "Tension", Unit.Force.Kip_KN, LoadPlAllow)
        sm.Cols.AddDouble("Unity", "Ratio", Unit.Unity.Places3, LoadPlRatio)

        sm.Notes.AddLine("Unity Ratio = Max Tension / Allowable Tension (<= 1 is Passing)")
        sm.Notes.AddLine("Only Combination load cases checked, since not all primary cases can occur in isolation")
        sm.Notes.AddLine("All Primary (P) load cases (except Guy Pretension) have the Pretension force removed")
        x_Out.Add(sm.Output)

        '    DETAILS (AlDMTen)
        Dim al As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Summary Guy Wire Allowables", $"{Riser.Name}Summary of Guy Wire Allowable Tensile Load", "The maximum allowable load for each set of guy wires = BS * Eff / SF", False, True)
        al.Cols.AddInteger(DMSet_Guy, "Set", "Num")
        al.Cols.AddInteger(DMSet_DM, "DM", "Num")
        al.Cols.AddDouble("Guy", "Dia", Unit.Length.In_mm, DMDia)
        al.Cols.AddDouble("Breaking", "Strength", Unit.Force.Kip_KN, DM_BS)
        al.Cols.AddDouble("End", "Efficiency", Unit.None.Places3, Eff_DM)
        al.Cols.AddDouble("Safety", "Factor", Unit.None.Places2, SF_DM)
        al.Cols.AddDouble("Allowable", "Tension", Unit.Force.Kip_KN, Al_DM_Ten)

        al.Notes.AddLine($"Safety Factor taken as {Settings.Guy_SF_ASD} for ASD loads, and {Settings.Guy_SF_Strength} for LRFD loads")
        x_Out.Add(al.Output)

        'Combine data so there is only one max load per deadman
        Dim LoadDescSum As New List(Of Object)
        Dim SetNumSum As New List(Of Integer)
        Dim DMNumSum As New List(Of Integer)
        Dim LoadNumSum As New List(Of Integer)
        Dim LoadDirSum As New List(Of Double)
        Dim LoadPMaxSum As New List(Of Double)
        Dim LoadPAllowSum As New List(Of Double)
        Dim LoadPRatioSum As New List(Of Double)

        For GuySetNumber = 0 To GuySets.Count - 1
            For DMNumber = 0 To GuysPerSet - 1

                Dim Ten_DM_Max_SLSum = 0.0  'Compile the max tension between all load cases
                Dim Location_DM_Max_SLSum = 0

                For index = 0 To SetNum.Count - 1
                    ' Finds the largest tension for this set and guy across all rows, primaries
                    ' included, because no primary filter is applied in this search.
                    If SetNum(index) = GuySetNumber + 1 And DMNum(index) = DMNumber + 1 Then
                        Dim Ten_DM = LoadPlMax(index)
                        If Ten_DM > Ten_DM_Max_SLSum Then
                            Ten_DM_Max_SLSum = Ten_DM
                            Location_DM_Max_SLSum = index
                        End If
                    End If
                Next

                SetNumSum.Add(GuySetNumber + 1)
                DMNumSum.Add(DMNumber + 1)
                LoadDescSum.Add(LoadDesc(Location_DM_Max_SLSum))
                LoadNumSum.Add(LoadNum(Location_DM_Max_SLSum))
                LoadDirSum.Add(LoadDir(Location_DM_Max_SLSum))
                LoadPMaxSum.Add(Ten_DM_Max_SLSum)
                Dim GuySet = GuySets(GuySetNumber)

                ' The allowable is recomputed for the summary so the ratio uses this guy's own BS
                ' entry.
                Dim Al_Ten As Double = GuySet.BS(DMNumber) * GuySet.Eff / SF

                LoadPAllowSum.Add(Al_Ten)
                LoadPRatioSum.Add(Ten_DM_Max_SLSum / Al_Ten)
            Next
        Next

        '       MAX ALL LOADS (C)

        Dim msm As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Summary Guy Wire Loads", $"{Riser.Name}Summary Guy Wire Loads", "Positive Forces are Tensile Loads, and Negative are Reductions in Tensile Loads", False, True)

        msm.Cols.AddInteger(SetNumSum, "Set", "Num")
        msm.Cols.AddInteger(DMNumSum, "DM", "Num")
        msm.Cols.AddInteger(LoadNumSum, "Load", "Num")
        msm.Cols.AddCol("Load Case", "(P)=Primary (C)=Combo", Unit.String, 0, 1, LoadDescSum)
        msm.Cols.AddDouble("Dir", "", Unit.Angular.Degrees.Places0, LoadDirSum)
        msm.Cols.AddDouble("Max", "Tension", Unit.Force.Kip_KN, LoadPMaxSum)
        msm.Cols.AddDouble("Allow", "Tension", Unit.Force.Kip_KN, LoadPAllowSum)
        msm.Cols.AddDouble("Unity", "Ratio", Unit.Unity.Places3, LoadPRatioSum)

        msm.Notes.AddLine("Unity Ratio = Max Tension / Allowable Tension (<= 1 is Passing)")
        msm.Notes.AddLine("All Primary (P) load cases (except Guy Pretension) have the Pretension force removed")
        x_Out.Add(msm.Output)

        ' The check key adds the riser index number before the name, unlike the key used by
        ' GuyWire_Results.
        CheckOut.AddLists($"{Riser.IndexNumber}|{Riser.Name}|Guy Wire UR", SetNumSum.ToListOfString, LoadPRatioSum)

        Return New OutputResult(x_Out, LoadPRatioSum.ToListOfDouble.ToResult)
    End Function


    ''' <summary>
    ''' Recomputes each guy's ideal angle and straight length using the set's nominal Elevation for
    ''' every guy, instead of the per-guy ElevAct used by GuyPT.
    ''' </summary>
    Public Sub CalcGuyLen()
        For GuySetNumber = 0 To GuySets.Count - 1
            Dim GuySet = GuySets(GuySetNumber)
            Dim DMSet = DMSets(GuySet.DM_Num)

            GuySet.ClearCalcVals()

            For GuyNumber = 0 To GuysPerSet - 1   ' Range is zero based                                        

                Dim X_Dist_DM = DMSet(GuyNumber).Radius
                Dim Y_Dist_DM = DMSet(GuyNumber).Elevation

                ' The OD comes from the FindOD available on this object, at the set elevation with
                ' a second argument of 0.
                Dim StackODFt = FindOD(GuySet.Elevation, 0).Feet.Value

                Dim X_Dist_StackBase = StackODFt / 2 + GuySet.Stack_Offset_Rad / 12
                Dim Y_Dist_StackBase = GuySet.Elevation

                Dim Ang_Guy_Elev As Double = Math.Atan((Y_Dist_StackBase - Y_Dist_DM) / (X_Dist_DM - X_Dist_StackBase))


                GuySet.AngIdeal.Add(Ang_Guy_Elev)
                ' Length is rounded to 1e-6 ft so repeated runs give stable values for later
                ' length and weight tables.
                GuySet.LenIdeal.Add(Round_Precision(Math.Pow(Math.Pow(Y_Dist_DM - Y_Dist_StackBase, 2) + Math.Pow(X_Dist_DM - X_Dist_StackBase, 2), 0.5), 0.000001))
            Next

        Next
    End Sub

    ''' <summary>
    ''' Runs the lug analysis for each guy set whose lug is enabled and whose type is not "None",
    ''' and concatenates the outputs.
    ''' </summary>
    Public Function GuyLugAnal(FEA As ClsRisFEA, ASD As Boolean, ByRef CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        For Each GuySet In GuySets
            If GuySet.GuyLug.IsDisableGuyLug = False And Not GuySet.GuyLug.GuyLugType.In({"None"}) Then
                output.Add(GuySet.GuyLug.Analysis(GuySet, FEA, ASD, CheckOut))
            End If
        Next


        Return output.With
    End Function


#End Region

#Region " Entities - Guy Wires and Dead Men "

    ''' <summary>
    ''' Builds 3D bars for the guys, the lug entities and deadman spring supports, moved by the
    ''' optional adjustment; any exception returns an empty list instead of failing the view.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        ' Creates the mechanical objects for the guy wires and the deadmen
        Dim x As New EntityList
        Try


            For Each GuySet In GuySets
                ' Sets with a DM_Num outside DMSets are skipped entirely, so no guy or lug
                ' geometry is drawn for them.
                If GuySet.DM_Num >= 0 AndAlso GuySet.DM_Num < DMSets.Count Then

                    Dim GuySet_DM = DMSets(GuySet.DM_Num)

                    For guyNumber = 0 To GuysPerSet - 1
                        ' component of bar in X direction
                        Dim X_DM As Double = GuySet_DM(guyNumber).Radius * Math.Cos(DegToRad(GuySet_DM(guyNumber).Orientation))

                        ' component of bar in Z direction
                        Dim Z_DM As Double = GuySet_DM(guyNumber).Radius * Math.Sin(DegToRad(GuySet_DM(guyNumber).Orientation))

                        ' calculates the dead man elevation wrt the reference elev
                        Dim Elev_Base = GuySet_DM(guyNumber).Elevation + GlobalVars.RefElevs.Elev_Adj()

                        ' The top end of each bar sits at the lug hole radius for the stack OD at
                        ' the guy's actual elevation, along the same orientation as its deadman.
                        Dim GuyLugRadius = GuySet.GuyLug.RadiusCtrStackToHole(FindOD(GuySet.ElevAct(guyNumber)).Feet)
                        Dim X_Shift_Lug = GuyLugRadius * Math.Cos(DegToRad(GuySet_DM(guyNumber).Orientation))
                        Dim Z_Shift_Lug = GuyLugRadius * Math.Sin(DegToRad(GuySet_DM(guyNumber).Orientation))
                        Dim Elev_StrLug = GuySet.ElevAct(guyNumber) + GlobalVars.RefElevs.Elev_Adj()

                        ' Bar radius is the guy diameter divided by 24, that is halved and
                        ' converted from inches to feet; both ends are raised by the reference
                        ' elevation adjustment.
                        Dim BarGuy As New Bar(X_DM, Elev_Base, Z_DM, X_Shift_Lug, Elev_StrLug, Z_Shift_Lug, GuySet.Dia(guyNumber) / 24, 8) With {.ColorMethod = colorMethodType.byLayer, .Color = Eyeshot3D.LayerColors("Guy Wire").ToDrawingColor}

                        x.Add(BarGuy, "Guy Wire")

                    Next
                    ' Generate mech objects for the guy lugs
                    x.AddRange(GuySet.GuyLug.Entities)

                End If

            Next

            ' Generate mech objects for dead men
            For Each DMSet In DMSets
                ' Only deadmen with some spring defined get support entities.
                For Each DeadMan In DMSet.Where(Function(d) d.Springs.IsAnySpring)
                    x.AddRange(DeadMan.Springs.EntitiesDeadman(DeadMan), "Supports")
                Next
            Next

            ' Adjust is optional; with Nothing the entities stay in model coordinates.
            Adjust?.TranslateOrigin(x)
            Return x

        Catch ex As Exception
            Return New EntityList()

        End Try
    End Function

    ''' <summary>
    ''' Collects elevations in feet where the stack model needs joints: each guy's actual elevation
    ''' and the top and bottom of its lug.
    ''' </summary>
    Public Function List_Elev() As List(Of Double)
        'Creates the Floors List
        Dim elev As New List(Of Double)

        For guySetNumber = 0 To NumGuys() - 1
            Dim GuySet = GuySets(guySetNumber)
            For guyNumber = 0 To GuySet.GuysPerSet - 1
                ' Non-positive elevations are left out, so a guy at or below 0 adds no joint
                ' elevation here.
                If GuySet.ElevAct(guyNumber) > 0 Then
                    elev.Add(GuySet.ElevAct(guyNumber))
                End If
            Next

            Dim GuyLug1 = GuySet.GuyLug
            ' The effective lug type decides the band around the set elevation: half the lug
            ' height each way for a double lug, measured distances for a single lug.
            If GuyLug1.EffGuyLugType = "Double" Then
                Dim GuyLugHeightAboveStiff_ft = GuyLug1.LugHt_H.Feet / 2
                Dim GuyLugHeightBelowStiff_ft = GuyLugHeightAboveStiff_ft

                'Edge Case
                If GuyLugHeightAboveStiff_ft.IsZero(0.0001) And GuyLug1.LugHt_H.IsNotZero(0.0001) Then GuyLugHeightAboveStiff_ft = 0.25
                'Edge Case
                If GuyLugHeightBelowStiff_ft.IsZero(0.0001) And GuyLug1.LugHt_H.IsNotZero(0.0001) Then GuyLugHeightBelowStiff_ft = 0.25

                ' Example: a 10 in double lug adds points 0.4167 ft above and below the set
                ' elevation; a zero half-height on a nonzero lug falls back to 0.25 ft.
                elev.Add(GuySet.Elevation + GuyLugHeightAboveStiff_ft)
                elev.Add(GuySet.Elevation - GuyLugHeightBelowStiff_ft)


            ElseIf GuyLug1.EffGuyLugType = "Single" Then
                ' Above the set elevation: top-to-hole distance plus stiffener thickness plus band
                ' extension, in inches divided by 12; below it: lug radius plus band extension.
                Dim GuyLugHeightAboveStiff_ft = ((GuyLug1.DistTopToHole_D.Inches + GuyLug1.StiffThk_Rt + GuyLug1.BandExt_Rs) / 12) ' Add Guylug stiffThk top and bottom for more accurate FEA members rather than choosing the avg.
                Dim GuyLugHeightBelowStiff_ft = (GuyLug1.Radius_R.Inches + GuyLug1.BandExt_Rs) / 12
                'Edge Case
                If GuyLugHeightAboveStiff_ft.IsZero(0.0001) And GuyLug1.LugHt_H.IsNotZero(0.0001) Then GuyLugHeightAboveStiff_ft = 0.25
                'Edge Case
                If GuyLugHeightBelowStiff_ft.IsZero(0.0001) And GuyLug1.LugHt_H.IsNotZero(0.0001) Then GuyLugHeightBelowStiff_ft = 0.25

                elev.Add(GuySet.Elevation + GuyLugHeightAboveStiff_ft)
                elev.Add(GuySet.Elevation - GuyLugHeightBelowStiff_ft)


            End If


        Next
        Return elev
    End Function

    ''' <summary>
    ''' Button caption shows the current number of guy sets.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonText As String
        Get
            Return $"Number of Guy Sets = {GuySets.Count}"
        End Get
    End Property

#End Region

#Region " Validation "

    ''' <summary>
    ''' True when every deadman in the set has the first deadman's elevation, compared exactly.
    ''' </summary>
    Private Function IsElevationsEqual(DM As ClsDMSet) As Boolean
        Return DM.All(Function(x) x.Elevation = DM.First.Elevation)
    End Function

    ''' <summary>
    ''' Requires orientations at 0, 360/n, 2*360/n and so on, in list order, within 0.001; three
    ''' deadmen listed as 0, 120, 240 pass, but 120, 240, 0 do not.
    ''' </summary>
    Private Function IsOrientationsSymmetrical(DM As ClsDMSet) As Boolean
        Dim angle = 360 / DM.Count
        For i = 0 To DM.Count - 1
            If Not DM(i).Orientation.IsEqual(i * angle, 0.001) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when every radius equals the first, compared exactly.
    ''' </summary>
    Private Function IsRadiusesEqual(DM As ClsDMSet) As Boolean
        Return DM.All(Function(x) x.Radius = DM.First.Radius)
    End Function

    ''' <summary>
    ''' Splits the combined spring text on "/" and trims each part, so spacing differences do not
    ''' count.
    ''' </summary>
    Private Function IsSpringsEqual(DM As ClsDMSet) As Boolean
        Dim springs As List(Of String) = DM.SpringsText.Split("/"c).ToList
        springs = springs.TrimCollection
        Return springs.All(Function(x) x = springs.First)
    End Function

    ''' <summary>
    ''' Clears all errors, warns when the symmetric option is off though every deadman set is
    ''' symmetric, then validates each guy set.
    ''' </summary>
    Public Overrides Sub Validate()
        ClearErrorsAll()

        ' A system with no deadman sets counts as all symmetric, which is why the next check also
        ' requires DMSets.HasItems.
        Dim allSymmetrical = DMSets.All(Function(x) IsElevationsEqual(x) And IsRadiusesEqual(x) And IsOrientationsSymmetrical(x) And IsSpringsEqual(x))

        If Not Symmetrical.Value And allSymmetrical And DMSets.HasItems Then
            Symmetrical.AddWarning("All your deadmen sets are symmetrical, this option should be checked.  When running as asymmetrical the analysis time will be increased significantly due to more load combinations being considered. ")
        End If

        For Each GuySet In GuySets
            GuySet.Validate()
        Next

        ' Raising the change notification lets the view pick up the warning just added or cleared.
        Symmetrical.RaisePropertyChanged()

    End Sub


#End Region

    ''' <summary>
    ''' Writes a cable member block that lists each guy member number with its tension formatted in
    ''' pound or newton units.
    ''' </summary>
    Public Function StaadPro() As ClsOutput_Collection
        Dim StaadOutput As New ClsOutput_Collection

        If NumGuys() > 0 Then
            StaadOutput.AddLine("MEMBER CABLE")
            For Each GuySet In GuySets
                If Symmetrical Then
                    ' Symmetrical sets are written as one range from the first to the last guy
                    ' member number with the first guy's PT value.
                    StaadOutput.AddLine($"{GuySet.MembNum_Guy(0)} TO {GuySet.MembNum_Guy(GuysPerSet - 1)}  TENSION {PublicUnits.Unit.Force.Lb_N.SendStrToForm(GuySet.PT(0), False, False)}")

                Else
                    For GuyIndex = 0 To GuysPerSet - 1
                        ' Unsymmetrical sets get one line per guy so each member carries its own
                        ' PT value.
                        StaadOutput.AddLine(GuySet.MembNum_Guy(GuyIndex).ToString & "  TENSION " & PublicUnits.Unit.Force.Lb_N.SendStrToForm(GuySet.PT(GuyIndex), False, False))
                    Next
                End If
            Next
            StaadOutput.AddBlank()
        End If

        Return StaadOutput
    End Function


End Class
