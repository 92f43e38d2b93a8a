' Models the support restraints at structural joints and a list of them that builds restraints
' from supports or explicit flags, writes them as STAAD-style SUPPORTS text and reports them as a
' boundary-condition table. Gap guides are handled iteratively: AnyGapEngaged compares each gapped
' joint's deflection for one load with its gap and engages at most one restraint per call, by
' fixing the matching translation and setting an initial displacement equal to the gap.
' SetGapToZero clears the displacement of gap restraints that are still unengaged. The GapEngaged
' getter reports True for every description except "Guide w/ Gap", so only those guides can ever
' count as unengaged.
Imports System
Imports System.Collections.Generic
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.General
Imports ZalsaDex.Extensions
Imports ZalsaDex.Reports.Add
Imports System.Windows

<Serializable()>
Public Class ClsJointRestraint

#Region "Properties"
    Public Property JointNum As Integer

    Public Property Desc As String
    Public Property Fx As Boolean 'restraint at this joint
    Public Property Fy As Boolean 'restraint at this joint
    Public Property Fz As Boolean 'restraint at this joint
    Public Property Mx As Boolean 'restraint at this joint
    Public Property My As Boolean 'restraint at this joint
    Public Property Mz As Boolean 'restraint at this joint
    Public Property Dx As Double 'initial deflection at this joint
    Public Property Dz As Double 'initial deflection at this joint
    Public Property Gap As Double 'gap at this joint for guides and pednant restraints
    ''' <summary>
    ''' Backing value for GapEngaged; it is only read back when Desc is "Guide w/ Gap".
    ''' </summary>
    Private _GapEngaged As Boolean
    Public Property GapEngaged As Boolean
        Set(value As Boolean)
            Me._GapEngaged = value
        End Set
        Get
            ' Example: Desc "Guide w/ Gap" with _GapEngaged False reads False, while Desc "Pinned"
            ' reads True whatever was set.
            Select Case Desc
                Case "Guide w/ Gap"
                    Return _GapEngaged
                Case Else
                    Return True
            End Select

        End Get
    End Property
    Public Property Support As ClsSupport
#End Region

#Region "Restraint Functions"
    Public Sub New()
        Me.Support = Nothing

    End Sub
    ''' <summary>
    ''' Support must not be Nothing because its members are read straight away. Flags go through
    ''' CBool, Dx and Gap are taken in inches through .Inches, and Dz always starts at zero.
    ''' </summary>
    Public Sub New(_JointNum As Integer, _Support As ClsSupport)
        Me.Support = Nothing

        Me.JointNum = _JointNum
        Me.Support = _Support

        Me.Desc = Me.Support.SupportType
        Me.Fx = CBool(Me.Support.Fx)
        Me.Fy = CBool(Me.Support.Fy)
        Me.Fz = CBool(Me.Support.Fz)
        Me.Mx = CBool(Me.Support.Mx)
        Me.My = CBool(Me.Support.My)
        Me.Mz = CBool(Me.Support.Mz)
        Me.Dx = Me.Support.DisplacementX.Inches
        Me.Dz = 0
        Me.Gap = Me.Support.Gap.Inches
    End Sub
    Public Sub New(_JointNum As Integer, _Desc As String, _Fx As Boolean, _Fy As Boolean, _Fz As Boolean, _Mx As Boolean, _My As Boolean, _Mz As Boolean, _Dx As Double, _Dz As Double, _Gap As Double, _Support As ClsSupport)
        Me.Support = Nothing

        Me.JointNum = _JointNum
        Me.Desc = _Desc
        Me.Support = _Support
        Me.Fx = _Fx
        Me.Fy = _Fy
        Me.Fz = _Fz
        Me.Mx = _Mx
        Me.My = _My
        Me.Mz = _Mz
        Me.Dx = _Dx
        Me.Dz = _Dz
        Me.Gap = _Gap
    End Sub

    ''' <summary>
    ''' Uses only its argument and ignores the instance's own flags; True gives "Fixed" and False
    ''' gives "Free".
    ''' </summary>
    Public Function Restraint_Desc(Param As Boolean) As String
        If Param = True Then
            Return "Fixed"
        Else
            Return "Free"
        End If
    End Function

    ''' <summary>
    ''' For descriptions other than the gap guide, GapEngaged already reads True, so the result
    ''' depends on the engagement state of gap guides.
    ''' </summary>
    Public Function IsValid() As Boolean
        Return (Me.Desc.In("Guide w/ Gap") AndAlso Me.GapEngaged) Or Not Me.Desc.In("Guide w/ Gap")
    End Function

    Public Function StaadPro() As String
        Dim Output As String = Me.JointNum.ToString & "  "
        ' All six fixed gives FIXED, and translations fixed with all rotations free gives PINNED.
        ' Any other mix lists the released components after FIXED BUT, each followed by a space.
        ' For example, joint 12 with only Mx and Mz free gives "12  FIXED BUT MX MZ ".
        If Me.Fx = True And Me.Fy = True And Me.Fz = True And Me.Mx = True And Me.My = True And Me.Mz = True Then
            Output = Output & "FIXED"
        ElseIf Me.Fx = True And Me.Fy = True And Me.Fz = True And Me.Mx = False And Me.My = False And Me.Mz = False Then
            Output = Output & "PINNED"
        Else
            Output = Output & "FIXED BUT "
            If Me.Fx = False Then Output = Output & "FX "
            If Me.Fy = False Then Output = Output & "FY "
            If Me.Fz = False Then Output = Output & "FZ "
            If Me.Mx = False Then Output = Output & "MX "
            If Me.My = False Then Output = Output & "MY "
            If Me.Mz = False Then Output = Output & "MZ "
        End If
        Return Output
    End Function
#End Region

End Class

<Serializable()>
Public Class ClsJointRestraint_Collection
    Inherits Generic.List(Of ClsJointRestraint)


    ''' <summary>
    ''' Dz is fixed at zero and no support is attached.
    ''' </summary>
    Public Overloads Sub Add(JointNum As Integer, Desc As String, Fx As Boolean, Fy As Boolean, Fz As Boolean, Mx As Boolean, My As Boolean, Mz As Boolean, Dx As Double, Gap As Double)
        Me.Add(New ClsJointRestraint(JointNum, Desc, Fx, Fy, Fz, Mx, My, Mz, Dx, 0, Gap, Nothing))
    End Sub

    Public Overloads Sub Add(JointNum As Integer, Support As ClsSupport)
        Me.Add(New ClsJointRestraint(JointNum, Support))
    End Sub

    Public Sub AddFixed(JointNum As Integer, Desc As String, _Support As ClsSupport)
        Me.Add(New ClsJointRestraint(JointNum, Desc, True, True, True, True, True, True, 0, 0, 0, _Support))
    End Sub

    Public Sub AddPinned(JointNum As Integer, Desc As String, _Support As ClsSupport)
        ' Releases Mx and Mz but keeps My fixed, so StaadPro writes this as "FIXED BUT MX MZ "
        ' rather than PINNED.
        Me.Add(New ClsJointRestraint(JointNum, Desc, True, True, True, False, True, False, 0, 0, 0, _Support))
    End Sub

    Public Overloads Sub Add(JointNum As Integer, Desc As String, Fx As Boolean, Fy As Boolean, Fz As Boolean, Mx As Boolean, My As Boolean, Mz As Boolean, Dx As Double, Gap As Double, Spring As ClsSupportSpring, _SUpport As ClsSupport)

        ' Dz is passed as zero; the restraint keeps the given support.
        Me.Add(New ClsJointRestraint(JointNum, Desc, Fx, Fy, Fz, Mx, My, Mz, Dx, 0, Gap, _SUpport))
    End Sub

    ''' <summary>
    ''' Builds parallel column lists with one entry per restraint in collection order, then hands
    ''' them to ClsTableData so that row i of every column belongs to the same joint.
    ''' </summary>
    Public Function Restraint_Summary(ByVal Joints As ClsJoint_Collection) As ZalsaDex.ClsOutput_Collection
        'Joint X Y Z Fx Fy Fz Mx My Mz Gap

        Dim Desc As New Generic.List(Of Object)
        Dim JointX As New Generic.List(Of Object)
        Dim JointY As New Generic.List(Of Object)
        Dim JointZ As New Generic.List(Of Object)
        Dim Gap As New Generic.List(Of Object)
        Dim TransDisp As New Generic.List(Of Object)

        Dim JointNum As New Generic.List(Of Integer)
        Dim Fx As New Generic.List(Of String)
        Dim Fy As New Generic.List(Of String)
        Dim Fz As New Generic.List(Of String)
        Dim Mx As New Generic.List(Of String)
        Dim My As New Generic.List(Of String)
        Dim Mz As New Generic.List(Of String)

        For SearchLoc As Integer = 0 To Me.Count - 1

            Dim JointRestraint As ClsJointRestraint = Me.Item(SearchLoc)
            ' Each restraint's joint is looked up in Joints, and its coordinates are read in feet.
            Dim X As Double = Joints.FindInst(JointRestraint.JointNum).X.Feet.Value
            Dim Y As Double = Joints.FindInst(JointRestraint.JointNum).Y.Feet.Value
            Dim Z As Double = Joints.FindInst(JointRestraint.JointNum).Z.Feet.Value

            With JointRestraint
                JointNum.Add(.JointNum)
                Desc.Add(.Desc)
                JointX.Add(X)
                JointY.Add(Y)
                JointZ.Add(Z)
                Fx.Add(.Restraint_Desc(.Fx))
                Fy.Add(.Restraint_Desc(.Fy))
                Fz.Add(.Restraint_Desc(.Fz))
                Mx.Add(.Restraint_Desc(.Mx))
                My.Add(.Restraint_Desc(.My))
                Mz.Add(.Restraint_Desc(.Mz))
                ' The lists hold Object so that a numeric gap or displacement can sit beside the
                ' text "N/A" for descriptions that have none.
                Gap.Add(If(.Desc = "Guide w/ Gap", .Gap, "N/A"))
                TransDisp.Add(If(.Desc = "Guide w/ Displacement", .Dx, "N/A"))
            End With
        Next

        Dim tableData As New ClsTableData(Me, 0, "Boundary Conditions", "Boundary Conditions Specified for System", "'F' is translational restraint and 'M' is rotational restraint", False, True, True)
        With tableData
            .Cols.AddInteger(JointNum, "Joint #", "")
            .Cols.AddCol("Description", "", Unit.String, 0, 1, Desc)
            .Cols.AddCol("X", "", Unit.Length.Ft_m_3places, 2, 1, JointX)
            .Cols.AddCol("Y", "", Unit.Length.Ft_m_3places, 2, 1, JointY)
            .Cols.AddCol("Z", "", Unit.Length.Ft_m_3places, 2, 1, JointZ)

            ' Restraint flags appear as Fixed or Free under subscripted F and M headings, centred.
            .Cols.AddStrings(Fx, Html.Subscript("F", "x"), "", HorizontalAlignment.Center)
            .Cols.AddStrings(Fy, Html.Subscript("F", "y"), "", HorizontalAlignment.Center)
            .Cols.AddStrings(Fz, Html.Subscript("F", "z"), "", HorizontalAlignment.Center)
            .Cols.AddStrings(Mx, Html.Subscript("M", "x"), "", HorizontalAlignment.Center)
            .Cols.AddStrings(My, Html.Subscript("M", "y"), "", HorizontalAlignment.Center)
            .Cols.AddStrings(Mz, Html.Subscript("M", "z"), "", HorizontalAlignment.Center)

            If Valretro_ApplicationInfo.IsValretroMasterUser Then

            End If
        End With

        Return tableData.Output(Nothing, True)

    End Function

    Public Function FindFixed() As List(Of Object)
        ' Requires all six flags to be set and returns the joint numbers as a list of Object.
        Return Me.Where(Function(Jointrestraint) Jointrestraint.Fx And Jointrestraint.Fy And Jointrestraint.Fz And Jointrestraint.Mx And Jointrestraint.My And Jointrestraint.Mz).Select(Function(Jointrestraint) Jointrestraint.JointNum).Cast(Of Object).ToList
    End Function

    Public Function FindPinned() As List(Of Integer)
        ' Checks only the three translations, so fully fixed joints are returned as well as pinned
        ' ones.
        Return Me.Where(Function(Jointrestraint) Jointrestraint.Fx And Jointrestraint.Fy And Jointrestraint.Fz).Select(Function(Jointrestraint) Jointrestraint.JointNum).ToList
    End Function

    Public Function AnyGap() As Boolean
        ' True when some restraint has a non-zero gap and is unengaged, which only a "Guide w/
        ' Gap" can be.
        Return Me.Any(Function(JointRestraint) JointRestraint.Gap.IsNotZero AndAlso Not JointRestraint.GapEngaged)
    End Function

    Public Sub SetGapToZero()
        If Me.Count > 0 Then
            ' Selects the same restraints that AnyGap tests. Fx and Fz set during an earlier
            ' engagement are left unchanged here.
            Dim FilteredCollection = Me.Where(Function(Restraint1) Restraint1.Gap.IsNotZero AndAlso Not Restraint1.GapEngaged)
            For Each Item As ClsJointRestraint In FilteredCollection
                With Item
                    .Dx = 0
                    .Dz = 0
                    .GapEngaged = False
                End With
            Next
        End If
    End Sub

    Public Function AnyGapEngaged(JointDeflections As ClsJointDefl_Collection, LoadNum As Integer, IsVortexLoad As Boolean) As Boolean

        Dim TempFlag As Boolean = False
        Dim Temp As New ClsJointRestraint_Collection
        ' Temp holds references to the same restraint objects, so the changes made through
        ' Temp.Item below apply to this collection.
        Temp.AddRange(Me.Where(Function(Restraint1) Restraint1.Gap.IsNotZero))

        If Temp.Count = 0 Then Return False

        Dim PercentGapEngaged As New List(Of Double)

        For Each Jointrestraint In Temp
            Dim Deflection As Double
            If IsVortexLoad = True Then
                ' Vortex loads are checked against the joint's Dz deflection and other loads
                ' against Dx, both in inches to match Gap.
                Deflection = Math.Abs(JointDeflections.GetItem(Jointrestraint.JointNum, LoadNum).Dz.Inches)
            Else
                Deflection = Math.Abs(JointDeflections.GetItem(Jointrestraint.JointNum, LoadNum).Dx.Inches)
            End If
            ' A positive value means the deflection has passed the gap. For example, a gap of 0.5
            ' with a deflection of -0.8 gives 0.3.
            Dim NetDef As Double = Deflection - Jointrestraint.Gap
            PercentGapEngaged.Add(NetDef)
        Next

        ' If no gapped joint has moved beyond its gap, nothing is engaged.
        If PercentGapEngaged.All(Function(x) x <= 0) Then Return False

        ' Only the joint with the largest overshoot is considered, and the first one wins a tie.
        ' If that restraint already reads as engaged, the method returns False even when another
        ' joint also overshoots.
        Dim IndexOfMax As Integer = PercentGapEngaged.IndexOf(PercentGapEngaged.Max)
        With Temp.Item(IndexOfMax)
            If .GapEngaged = False Then
                If IsVortexLoad = True Then
                    ' The displacement takes the sign of the deflection and the size of the gap.
                    ' For example, a Dz of -0.8 with a gap of 0.5 sets Dz to -0.5 and fixes Fz.
                    .Dz = Math.Sign(JointDeflections.GetItem(.JointNum, LoadNum).Dz.Inches) * .Gap
                    .Fz = True
                    .GapEngaged = True
                    TempFlag = True
                Else
                    .Dx = Math.Sign(JointDeflections.GetItem(.JointNum, LoadNum).Dx.Inches) * .Gap
                    .Fx = True
                    .GapEngaged = True
                    TempFlag = True
                End If
            End If
        End With

        Return TempFlag

    End Function

    Public Sub ConsoleWriteline(Optional ByVal Prefix As String = "")
        For Each item As ClsJointRestraint In Me
            With item
            End With
        Next
    End Sub

    Public Function FindRestraint(ByVal JtNum As Integer) As ClsJointRestraint
        ' Returns the first restraint for that joint, or Nothing when there is none.
        Return Me.Find(Function(JointRestraint) JointRestraint.JointNum = JtNum)
    End Function

    Public Function DoesJtNumExist(ByVal JtNum As Integer) As Boolean
        Return Me.Any(Function(jointRestraint) jointRestraint.JointNum = JtNum)
    End Function

    ''' <summary>
    ''' Wraps one line per restraint, produced by ClsJointRestraint.StaadPro, between a "*" line
    ''' plus the SUPPORTS heading and a closing "*" line.
    ''' </summary>
    Public Function StaadPro() As ZalsaDex.ClsOutput_Collection
        'Joint X Y Z Fx Fy Fz Mx My Mz Gap

        Dim Output As New ClsOutput_Collection
        'This section is for the joint restraints
        Output.AddLine("*", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        Output.AddLine("SUPPORTS", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        For Each item As ClsJointRestraint In Me

            Output.AddLine(item.StaadPro, Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)

        Next
        Output.AddLine("*", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)

        Return Output
    End Function

End Class
