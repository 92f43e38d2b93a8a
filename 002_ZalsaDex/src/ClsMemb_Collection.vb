' Holds a riser model's members and adds them from joint pairs and a type string. It finds them by
' number, tag, joint or plan position, and writes their incidences, properties and releases as
' analysis input text through StaadPro. Members carry ClsJoint references, while IsError,
' FindMembNum and UpdateJoints look joints up by number in a passed joint collection. Rigid
' members get their properties from Rigid_Props(Me) before they join the collection. StaadPro
' writes incidences in collection order, then properties, then releases, so the order of adding
' shapes the output.
Imports System.IO
Imports System.Linq
Imports MathNet.Numerics.LinearAlgebra.Double
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports MathNet.Numerics.LinearAlgebra
Imports Ookii.Dialogs.Wpf
Imports PdfSharp

<Serializable()>
Public Class ClsMemb_Collection
    Inherits ParentCollection(Of ClsMemb)
#Region "Add"

    ''' <summary>
    ''' The number is used exactly as given, even zero, and no check stops both ends sitting on one
    ''' joint. A Tags list, when given, replaces the member's tags.
    ''' </summary>
    Public Overloads Sub Add(_RiserName As String, Num As Integer, JointStart As ClsJoint, JointEnd As ClsJoint, MembType As String, Optional _Description As String = Nothing, Optional Tags As List(Of String) = Nothing)

        Dim inst = New ClsMemb

        With inst
            .Num = Num
            .JointStart = JointStart
            .JointEnd = JointEnd
            .MembType = MembType
            ' The collection is passed while inst is not yet in it, and before Description and
            ' RiserName are set below.
            If MembType = "RIGID" Then inst.Rigid_Props(Me)
            .Description = _Description
            .RiserName = _RiserName
            If Tags IsNot Nothing Then .Tags = Tags
        End With

        Add(inst)

    End Sub
    ''' <summary>
    ''' Members whose two joints share a number are dropped without notice. A zero Num becomes one
    ''' more than the highest member number, so numbers 1, 2 and 5 give 6 next.
    ''' </summary>
    Public Overloads Sub Add(_RiserName As String, JointStart As ClsJoint, JointEnd As ClsJoint, MemberType As String, Optional Tag As String = "", Optional Num As Integer = 0)

        If JointStart.Num = JointEnd.Num Then Exit Sub

        Dim inst As New ClsMemb With {
            .Num = If(Num.IsNotZero, Num, MaxMembNum() + 1),
            .JointStart = JointStart,
            .JointEnd = JointEnd,
            .MembType = MemberType,
            .RiserName = _RiserName
        }

        If MemberType = "RIGID" Then inst.Rigid_Props(Me)

        inst.AddUniqueTag(Tag)

        Add(inst)

    End Sub
    ''' <summary>
    ''' Any type other than RIGID or SPRING is stored unchanged with no property call. Support and
    ''' SpringFactor are read only in the SPRING case.
    ''' </summary>
    Public Overloads Sub Add(Num As Integer, JointStart As ClsJoint, JointEnd As ClsJoint, MembType As String, Support As ClsSupport, SpringFactor As Double)

        Dim inst = New ClsMemb

        With inst
            .Num = Num
            .JointStart = JointStart
            .JointEnd = JointEnd
            .MembType = MembType

        End With

        ' The type is tested in capitals and then stored as "Rigid" or "Spring". The rigid check in
        ' NumMembsConnectedToJoint ignores case, so members added here match it.
        Select Case inst.MembType

            Case "RIGID"
                inst.Rigid_Props(Me)
                inst.MembType = "Rigid"

            Case "SPRING"
                inst.SpringProperties(Support, SpringFactor)
                inst.MembType = "Spring"

        End Select

        Add(inst)

    End Sub
    ''' <summary>
    ''' Members keep their own numbers; nothing here renumbers them or looks for clashes with
    ''' members already present.
    ''' </summary>
    Public Overloads Sub Add(Members As ClsMemb_Collection)

        For Each memb In Members
            Add(memb)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' A number not in the list returns 0, the same as a match on the first member. FindInst
    ''' returns Nothing in that case.
    ''' </summary>
    Function FindMemberNumIndex(MemberNum As Integer) As Integer

        For i = 0 To Count - 1
            With Item(i)
                If MemberNum = .Num Then Return i
            End With
        Next

        Return 0

    End Function
    ''' <summary>
    ''' If numbers repeat, the first member in collection order is returned, and Nothing if there is
    ''' no match. GetMembNum below applies the same test.
    ''' </summary>
    Function FindInst(MemberNum As Integer) As ClsMemb

        Return FirstOrDefault(Function(x) x.Num = MemberNum)

    End Function
    ''' <summary>
    ''' Returns the number of the first member whose chosen end joint matches the rotated plan point
    ''' and Z, all in feet. It returns 0 when no member matches.
    ''' </summary>
    Function FindMembNum(FEA As ClsRisFEA, StartOrEnd As Integer, X As Double, Y As Double, Optional Z As Double = 0) As Integer

        Dim joints = FEA.Joints
        Dim angle As Double = FEA.Config.RiserAngle * Math.PI / 180
        ' With RiserAngle 0, X = 2 and Y = 5 give dX = 5 and dY = -2, a quarter turn of the plan
        ' axes before matching. With 90 they stay as given.
        Dim dX As Double = (Y * Math.Cos(angle) + X * Math.Sin(angle))
        Dim dY As Double = (Y * Math.Sin(angle) - X * Math.Cos(angle))
        Dim dZ As Double = Z

        For i = 0 To Count - 1

            Dim member = Item(i)
            ' StartOrEnd 1 tests the start joint; any other value tests the end joint.
            Dim jointNum = If(StartOrEnd = 1, member.JointStart.Num, member.JointEnd.Num)
            Dim joint = joints.FindInst(jointNum)

            With joint
                If (ElevMatch(dX, .X.Feet) And ElevMatch(dY, .Y.Feet) And ElevMatch(dZ, .Z.Feet)) Then
                    Return member.Num
                End If
            End With

        Next

        Return 0

    End Function
    Function GetMembNum(MembNum As Integer) As ClsMemb

        Return FirstOrDefault(Function(x) x.Num = MembNum)

    End Function
    ''' <summary>
    ''' Both ends are tested separately, so a member with both ends at JointNum counts twice.
    ''' Rigid exclusion ignores case; guy exclusion needs an exact type of "GUY".
    ''' </summary>
    Function NumMembsConnectedToJoint(JointNum As Integer, Optional Incl_Rigid As Boolean = True, Optional Incl_Guy As Boolean = True) As Integer

        ' VB names ignore case, so this local hides the collection's Count property inside the
        ' function.
        Dim count As Integer = 0

        For Each memb In Me

            If memb.JointStart.Num = JointNum Then

                ' Type checks run only when a flag is off. With both flags on, every end on the
                ' joint counts whatever the type.
                If Incl_Rigid = False Or Incl_Guy = False Then

                    Dim Include As Boolean = True

                    If Not Incl_Rigid AndAlso String.Equals(memb.MembType, "RIGID", StringComparison.OrdinalIgnoreCase) Then Include = False
                    If Not Incl_Guy AndAlso memb.MembType = "GUY" Then Include = False

                    If Include Then
                        count += 1
                    End If

                Else
                    count += 1
                End If

            End If

            If memb.JointEnd.Num = JointNum Then

                If Incl_Rigid = False Or Incl_Guy = False Then

                    Dim Include As Boolean = True

                    If Not Incl_Rigid AndAlso String.Equals(memb.MembType, "RIGID", StringComparison.OrdinalIgnoreCase) Then Include = False
                    If Not Incl_Guy AndAlso memb.MembType = "GUY" Then Include = False

                    If Include Then
                        count += 1
                    End If

                Else
                    count += 1
                End If

            End If

        Next

        Return count

    End Function
    ''' <summary>
    ''' Numbers go in as Doubles. List_Add_Unique_Object is called once per matching end, so a
    ''' member with both ends on the joint is offered twice.
    ''' </summary>
    Function MembsConnectedToJoint(JointNum As Integer) As List(Of Double)

        Dim list As New List(Of Double)

        For Each member In Me
            If member.JointStart.Num = JointNum Then List_Add_Unique_Object(list, member.Num)
            If member.JointEnd.Num = JointNum Then List_Add_Unique_Object(list, member.Num)
        Next

        Return list

    End Function
    ''' <summary>
    ''' Takes members whose start lies in [JointStart, JointEnd) and whose end is at most JointEnd.
    ''' With 10 and 20, member 12→15 and member 19→20 qualify, but 20→21, 15→22 and 5→12 do not.
    ''' Numbers come back as Objects in collection order.
    ''' </summary>
    Function GetMembRange(JointStart As Integer, JointEnd As Integer) As List(Of Object)

        Dim list As New List(Of Object)

        For i = 0 To Count - 1
            With Item(i)
                If .JointStart.Num >= JointStart And .JointStart.Num < JointEnd And .JointEnd.Num <= JointEnd Then
                    list.Add(.Num)
                End If
            End With
        Next

        Return list

    End Function

    ''' <summary>
    ''' Add uses this to number a member given Num 0.
    ''' </summary>
    Function MaxMembNum() As Integer

        Return MaxOrDefault(Function(x As ClsMemb) x.Num)

    End Function
    ''' <summary>
    ''' Returns True at the first member whose two joints, looked up by number in Joints, lie at the
    ''' same point. Positions come from the passed collection, not from the member's own joint
    ''' references.
    ''' </summary>
    Function IsError(Joints As ClsJoint_Collection) As Boolean

        For Each memb In Me

            Dim JointStart As ClsJoint = Joints.FindInst(memb.JointStart.Num)
            Dim JointEnd As ClsJoint = Joints.FindInst(memb.JointEnd.Num)

            Dim length = New Vector3D(JointStart.Pt, JointEnd.Pt)

            If length.Length <= 0 Then Return True

        Next

        Return False

    End Function
#Region "Entities"

    ''' <summary>
    ''' Each member's entities are appended in collection order into one list.
    ''' </summary>
    Function Entities(Joints As ClsJoint_Collection, Eyeshot3D As UCEyeshot3D) As EntityList

        Dim entList As New EntityList

        For Each memb In Me
            entList.AddRange(memb.Entities(Joints, Eyeshot3D))
        Next

        Return entList

    End Function

#End Region
    ''' <summary>
    ''' Returns the first member whose Tags list contains MembTag exactly, or Nothing.
    ''' </summary>
    Function GetTag(MembTag As String) As ClsMemb

        Return Where(Function(memb) memb.Tags.Contains(MembTag)).Select(Function(memb) memb).FirstOrDefault

    End Function
    Function StaadPro() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        Output.AddLine("*")
        Output.AddLine("MEMBER INCIDENCES")
        Output.AddLine(String.Format(MemberModule.MemberFormat, "*Member #", "Start Joint #", "End Joint #"))

        Dim MemberType As String = ""
        Dim memb_prior As ClsMemb = Nothing

        For Each memb In Me

            ' A "* type" heading is written whenever the type differs from the previous member's.
            ' Riser, Riser, Rigid, Riser therefore gives three headings, so members of one type
            ' should sit together.
            If (Not MemberType = memb.MembType) Then
                MemberType = memb.MembType
                Output.AddLine($"* {MemberType}")
            End If

            ' A bare "*" line marks a break in the chain. Members 1→2 and 2→3 run on, but 3→4
            ' followed by 7→8 gets a separator.
            If Not memb_prior Is Nothing AndAlso memb.JointStart.Num <> memb_prior.JointEnd.Num Then
                Output.AddLine("*")

            End If

            Output.AddLine(memb.StaadPro_MemberIncidence)

            memb_prior = memb

        Next

        Output.Add(StaadPro_Properties())

        Output.Add(StaadPro_Releases)


        Return Output

    End Function
    ''' <summary>
    ''' Builds parallel lists with one entry per member, so index i in nums, Props, Ex, Pois, Dens,
    ''' Therm and ListDesc all refer to the same member. The lists are later written in unit blocks:
    ''' E and POIS under the lb-in units, DENS and ALPHA under lb-ft, and member properties back
    ''' under lb-in.
    ''' </summary>
    Private Function StaadPro_Properties() As ClsOutput_Collection

        Dim Output = New ClsOutput_Collection

        Dim nums As New List(Of Object)
        Dim Props As New List(Of Object)
        Dim Ex As New List(Of Object)
        Dim Dens As New List(Of Object)
        Dim Pois As New List(Of Object)
        Dim Fy As New List(Of Object)
        Dim Therm As New List(Of Object)
        Dim ListDesc As New List(Of Object)

        For Each inst In Me
            With inst

                'Each member has it's own properties. For example:
                '      TA ST PIPE OD 20.21 ID 18.192 Material 1
                Dim strProps As String = If(.MembType = "CYLINDER",
                                            $" TA ST PIPE OD {PublicUnits.Unit.Length.In_mm.SendStrToForm(.Cyl_OD.Inches.Value, False, False)} ID {PublicUnits.Unit.Length.In_mm.SendStrToForm(.Cyl_OD.Inches.Value - 2 * .Cyl_Thk.Inches.Value, False, False)}",
                                            $"PRIS AX {PublicUnits.Unit.Area.In_mm.SendStrToForm(.Ax.SquareInches.Value, False, False)} Ix {PublicUnits.Unit.MomOfInertia.In_mm.SendStrToForm(.J.InchesToFourth.Value, False, False)} " &
                                            $"Iy {PublicUnits.Unit.MomOfInertia.In_mm.SendStrToForm(.Iy.InchesToFourth.Value, False, False)} Iz {PublicUnits.Unit.MomOfInertia.In_mm.SendStrToForm(.Iz.InchesToFourth.Value, False, False)}")
                Props.Add(strProps)
                nums.Add(.Num)

                'Add line assigning Youngs Modulous property to member
                Ex.Add($"E {PublicUnits.Unit.Stress.Psi_MPa.SendStrToForm(.E.PSI.Value, False, False)} MEMB ")

                'add line assigning weight density property to member
                Fy.Add($"FYLD {PublicUnits.Unit.Stress.Psi_MPa.SendStrToForm(.Fy.PSI.Value, False, False)} MEMB ")
                Dens.Add($"DENS {PublicUnits.Unit.Density.Pcf_kcm_1place.SendStrToForm(.Dens.LbPerCubicFt.Value, False, False)} MEMB ")
                'add line assigning Poisson's ratio property to member
                Pois.Add("POIS 0.3 MEMB ")

                'Add to list of thermal properties
                Therm.Add($"ALPHA {.Alpha.DisplayValueFormatted} MEMB ")
                ' A member without a description is labelled by its type.
                ListDesc.Add(If(.Description IsNot Nothing, .Description, .MembType))

            End With
        Next
        Output.AddLine("*")
        Output.Add(StaadPro_Units_lbin_Nmms())
        Output.AddLine("CONSTANTS")
        ConsolidateAndAddToOutput(Output, nums, Ex, ListDesc)
        ConsolidateAndAddToOutput(Output, nums, Pois, ListDesc)
        Output.AddLine("*")
        Output.Add(StaadPro_Units_lbft_kgm())
        ConsolidateAndAddToOutput(Output, nums, Dens, ListDesc)
        ConsolidateAndAddToOutput(Output, nums, Therm, ListDesc)
        Output.AddLine("*")
        Output.Add(StaadPro_Units_lbin_Nmms())
        Output.AddLine("*")
        Output.AddLine("MEMBER PROPERTIES")
        Output.AddLine("*RISER CORRODED")
        'Condense member references to single line
        Dim propsGrouped As List(Of Object) = StaadPro_Consolidate(nums, Props, ListDesc, 1, True)
        For Each lineProps In propsGrouped
            Output.AddLine($"* {ListDesc(propsGrouped.IndexOf(lineProps))}")
            Output.AddLine(lineProps)
        Next

        Return Output

    End Function
    ''' <summary>
    ''' Does the same grouping as the member property block but with the last flag False. It writes
    ''' a "* description" line above each grouped line.
    ''' </summary>
    Private Sub ConsolidateAndAddToOutput(output As ClsOutput_Collection, nums As List(Of Object), props As List(Of Object), ListDesc As List(Of Object))

        'Condense member references to single line
        Dim propsGrouped As List(Of Object) = StaadPro_Consolidate(nums, props, ListDesc, 1, False)
        For Each lineProps In propsGrouped
            output.AddLine($"* {ListDesc(propsGrouped.IndexOf(lineProps))}")
            output.AddLine(lineProps)
        Next

    End Sub
    ''' <summary>
    ''' Blank start or end release strings are skipped. The header lines are written only when at
    ''' least one release exists, so with none the result is empty.
    ''' </summary>
    Private Function StaadPro_Releases() As ClsOutput_Collection

        Dim Output = New ClsOutput_Collection

        Dim ReleasesOutput As New ClsOutput_Collection

        For Each inst In Me
            Dim ReleasesStart = inst.StaadPro_ReleasesStart
            Dim ReleasesEnd = inst.StaadPro_ReleasesEnd

            If IsNotBlank(ReleasesStart) Then
                ReleasesOutput.AddLine(ReleasesStart)
            End If

            If IsNotBlank(ReleasesEnd) Then
                ReleasesOutput.AddLine(ReleasesEnd)
            End If
        Next

        If ReleasesOutput.Count > 0 Then
            Output.AddLine("*")
            Output.AddLine("Member Release")
            Output.Add(ReleasesOutput)
        End If

        Return Output

    End Function
    Function FilteredByRiserName(RiserName As String) As ClsMemb_Collection

        ' A blank name gives an empty collection rather than the members whose riser name is
        ' blank.
        If RiserName.IsBlank Then Return New ClsMemb_Collection

        Return Filtered(Of ClsMemb)(Function(x) x.RiserName = RiserName)

    End Function
    ''' <summary>
    ''' Re-points each member's ends to the joint in Joints with the same number. Use it after
    ''' joints are replaced, so members stop referring to the old instances.
    ''' </summary>
    Sub UpdateJoints(Joints As ClsJoint_Collection)

        For Each member In Me
            member.JointStart = Joints.FindInst(member.JointStart.Num)
            member.JointEnd = Joints.FindInst(member.JointEnd.Num)
        Next

    End Sub
    ''' <summary>
    ''' Each member is cloned in order into a fresh collection.
    ''' </summary>
    Function Clone() As ClsMemb_Collection
        Dim inst As New ClsMemb_Collection

        For Each memb In Me
            inst.Add(memb.Clone)
        Next

        Return inst.With
    End Function
    ''' <summary>
    ''' Passes the same Hot, Corroded and Material flags to every member.
    ''' </summary>
    Sub ConsoleWriteline(Hot As Boolean, Corroded As Boolean, Material As String)

        For Each memb In Me
            memb.ConsoleWriteline(Hot:=Hot, Corroded:=Corroded, Material:=Material)
        Next

    End Sub
    ''' <summary>
    ''' Builds one text holding each member's number, type and local stiffness matrix. It writes the
    ''' text in a single call to LocalStiff_Liner.txt under the user profile's Downloads folder,
    ''' replacing any file already there.
    ''' </summary>
    Sub WriteLocalMatrix()

        Dim Out As String = ""

        For Each memb In Me
            Out &= $"Member Number={memb.Num}, MembType={memb.MembType}"
            Out &= Environment.NewLine
            Out &= memb.Local_Stiff_Matrix.ToString
            Out &= Environment.NewLine
        Next

        Dim fullpath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads", "LocalStiff_Liner.txt")

        File.WriteAllText(fullpath, Out)

    End Sub


End Class
