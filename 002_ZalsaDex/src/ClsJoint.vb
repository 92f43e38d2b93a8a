Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports System.Linq

<Serializable()> Public Class ClsJoint : Inherits FEA_Base

    ''' <summary>Joint/Node Number</summary>
    Public Property Num As Integer

    ''' <summary>Joint Description</summary>
    Public Property Description As String

    ''' <summary>X Coordinate in inches</summary>
    Public Property X As Units.Length

    ''' <summary>Y Coordinate in inches</summary>
    Public Property Y As Units.Length
    
    ''' <summary>Z Coordinate in inches</summary>
    Public Property Z As Units.Length

    ''' <summary>Returns the hypotenuse distance in inches from the X & Y coordinates</summary>
    Public ReadOnly Property LengthXY As Units.Length
        Get
            ' Example: X = 36 in and Y = 48 in give 60 in. Z is not included.
            Return Units.Length.From.Inches(Math.Sqrt(X.Inches.Value ^ 2 + Y.Inches.Value ^ 2))
        End Get
    End Property

    ''' <summary>Joint Mass</summary>
    Public Property Mass As Double

    Public Sub New()

        X = New Units.Length(Me, "X", "X Coordinate", Nothing, PublicConst.Sign.Signed, "X") With {
            .SetDefaultFeetMeters = True
        }

        Y = New Units.Length(Me, "Y", "Y Coordinate", Nothing, PublicConst.Sign.Signed, "Y") With {
            .SetDefaultFeetMeters = True
        }

        Z = New Units.Length(Me, "Z", "Z Coordinate", Nothing, PublicConst.Sign.Signed, "Z") With {
            .SetDefaultFeetMeters = True
        }

    End Sub

    ''' <summary>_X is expected to be in inches. _Y is expected to be in inches.</summary>
    Public Sub New(ByVal _RiserName As String, _Num As Integer, ByVal _X As Double, ByVal _Y As Double, ByVal _Z As Double, Optional ByVal _Mass As Double = Nothing, Optional ByVal _Desc As String = "", Optional ByVal _Tags As List(Of String) = Nothing)
     
        X = New Units.Length(Me, "X", "X Coordinate", Nothing, PublicConst.Sign.Signed, "X") With {
            .SetDefaultFeetMeters = True
        }

        Y = New Units.Length(Me, "Y", "Y Coordinate", Nothing, PublicConst.Sign.Signed, "Y") With {
            .SetDefaultFeetMeters = True
        }

        Z = New Units.Length(Me, "Z", "Z Coordinate", Nothing, PublicConst.Sign.Signed, "Z") With {
            .SetDefaultFeetMeters = True
        }

        Me.RiserName = _RiserName
        Me.Num = _Num

        X.Inches.Value = _X
        Y.Inches.Value = _Y
        Z.Inches.Value = _Z

        ' An omitted mass arrives as Nothing, which is 0 for a Double.
        Mass = _Mass

        Description = _Desc
        If _Tags IsNot Nothing Then Me.Tags = _Tags

    End Sub

    ''' <summary>
    ''' The coordinates are written into the new joint's own Length objects, so rotating the clone
    ''' leaves this joint unchanged.
    ''' </summary>
    Public Function Clone() As ClsJoint

        Dim NewJt As New ClsJoint
        NewJt.RiserName = RiserName
        NewJt.Description = Description
        NewJt.Tags = Tags.Clone
        NewJt.Num = Num
        NewJt.X.Inches.Value = X.Inches.Value
        NewJt.Y.Inches.Value = Y.Inches.Value
        NewJt.Z.Inches.Value = Z.Inches.Value
        NewJt.Mass = Mass

        Return NewJt.With

    End Function

    ''' <summary>Returns current jt as point3d in inches</summary>
    Public Function Pt() As Point3D
        Return New Point3D(X.Inches.Value, Y.Inches.Value, Z.Inches.Value)
    End Function

    ''' <summary>Return Distance between joint coordinates</summary>
    Public Function Length(ByVal JointEnd As ClsJoint) As Units.Length
        Return Units.Length.From.Inches(New Vector3D(Pt, JointEnd.Pt).Length)
    End Function

    ''' <summary>Create eyeshot entities object to show entities of current joint</summary>
    Public Function Entities(ByVal Eyeshot3d As UCEyeshot3D) As EntityList
        ' Pt() returns a new point, so dividing by 12 converts the label position to feet without
        ' moving the joint. For example, 120 in becomes 10.
        Dim Jt1 As Point3D = Pt()

        With Jt1
            .X /= 12
            .Y /= 12
            .Z /= 12
        End With

        Dim eList As New EntityList
        eList.Add(New Entities.Text(Plane.XY, String.Format("J{0}", Num), Eyeshot3d.TextSize, Text.alignmentType.MiddleCenter) With {
            .InsertionPoint = Jt1})
        Return eList
    End Function

    ''' <summary>If Tag exists for member, this function simply returns back.  If Tag untaken, it is added to the member.</summary>
    Public Sub AddUniqueTag(ByVal NewTag As String)

        ' Blank tags and repeats are ignored.
        If IsNotBlank(NewTag) AndAlso Tags.Contains(NewTag) = False Then Call Tags.Add(NewTag)

    End Sub

    Public ReadOnly Property TagString As String
        Get
            Return List_to_String(Tags, 1000, True)(0)
        End Get
    End Property

    ''' <summary>Create test line in Staad Pro format.  Ex:  J2            20.1875        121.391           0 </summary>
    Public Function StaadPro() As String
        Return String.Format(JointFormat, Num, X.DisplayValueFormatted, Y.DisplayValueFormatted, Z.DisplayValueFormatted)
    End Function

    ''' <summary>Returns false if entities within 'desc' variable found </summary>
    Public Function IsNotSupport() As Boolean

        ' The match is on substrings of the lower-cased text, so "Deadman Anchor" also counts as a
        ' support.
        Return ContainsAny(Description.ToLower, New String() {"deadman", "spring", "dummy"}) = False

    End Function

End Class

<Serializable()> Public Class ClsJoint_Collection : Inherits ParentCollection(Of ClsJoint)

    Public Sub New()
    End Sub

    Public Sub New(joints As IEnumerable(Of ClsJoint))
        MyBase.New()

        Me.AddRange(joints)

    End Sub

    Public Function Clone() As ClsJoint_Collection

        Dim NewJts As New ClsJoint_Collection()
        For Each Jt In Me
            NewJts.Add(Jt.Clone)
        Next

        Return NewJts.With

    End Function

    ''' <summary>_X is expected to be in inches. _Y is expected to be in inches.</summary>
    Public Overloads Sub Add(ByVal RiserName As String, Num As Integer, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, Optional ByVal Mass As Double = Nothing, Optional ByVal Desc As String = "", Optional ByVal Tags As List(Of String) = Nothing)
        MyBase.Add(New ClsJoint(RiserName, Num, X, Y, Z, Mass, Desc, Tags))
    End Sub

    ''' <summary>Add joints to Collection if they do not already exist in the collection.  
    ''' Comparison of joints includes all properties except mass.
    '''  - Joints should be the same coordinates in other collections to be considered unique.
    ''' </summary>
    Public Sub AddUnique(ByVal joints As ClsJoint_Collection)

        ' A joint counts as a duplicate only when Num and all three inch coordinates match.
        ' Description, Tags, Mass and RiserName are not compared. A joint with an existing Num but
        ' different coordinates is still added, so numbers can repeat.
        For Each Jt In joints
            If Me.Count = 0 Then
                ' The same instance is added, not a copy. Moving it through either collection
                ' moves it in both.
                MyBase.Add(Jt)
            Else

                Dim UniqueJt As New List(Of Boolean)
                For i = 0 To Me.Count - 1

                    Dim Found As Boolean = True

                    If Me(i).Num <> Jt.Num Then Found = False
                    If Me(i).X.Inches.IsEqual(Jt.X.Inches) = False Then Found = False
                    If Me(i).Y.Inches.IsEqual(Jt.Y.Inches) = False Then Found = False
                    If Me(i).Z.Inches.IsEqual(Jt.Z.Inches) = False Then Found = False

                    UniqueJt.Add(Found)

                Next

                ' Me grows during the loop, so a repeat within the incoming joints is also
                ' skipped.
                If UniqueJt.Contains(True) = False Then
                    MyBase.Add(Jt)
                End If

            End If

        Next

    End Sub
    Public Sub AddUnique(ByVal joint As ClsJoint)
        Call Me.AddUnique(New ClsJoint_Collection From {joint})
    End Sub

    ''' <summary>If joint matches other collection joint, then exsting tag is applied.  If no joint match, then new joint is added to collection and tag is applied.</summary>
    Public Sub AddUnique(RiserName As String, ByVal PointInch As Point3D, Optional ByVal Tag As String = "")

        ' An existing joint within the default inch tolerance keeps its number and riser name and
        ' only gains the tag.
        Dim ExJt As ClsJoint = FindJoint(PointInch)
        If ExJt IsNot Nothing Then
            ExJt.AddUniqueTag(Tag)
        Else
            ' Numbers continue from the highest, e.g. joints 3 and 7 give 8. Gaps are not reused,
            ' and an empty collection starts at 1.
            Dim NewJointNum As Integer = MaxJointNum() + 1
            Dim NewJt As New ClsJoint(RiserName, NewJointNum, PointInch.X, PointInch.Y, PointInch.Z)
            NewJt.AddUniqueTag(Tag)
            MyBase.Add(NewJt)
        End If

    End Sub

    ''' <summary>Convert joint number to index.  If joint does not exist, 0 is returned.</summary>
    Public Function FindJointNumIndex(ByVal JointNum As Integer) As Integer

        For i = 0 To Me.Count - 1
            If JointNum = Me(i).Num Then Return i
        Next
        ' Nothing becomes 0 for an Integer, which is also the index of the first joint.
        Return Nothing

    End Function

    ''' <summary>Return reference to item joint number.  If joint does not exist, Nothing is returned.</summary>
    Public Function FindInst(ByVal JointNum As Integer) As ClsJoint
        Return FirstOrDefault(Function(x) x.Num = JointNum)
    End Function

    ''' <summary>Return JointNum at specified X,Y,Z point.  If search criteria not matched, 0 is returned.</summary>
    ''' <param name="X_ft">X coordinate in feet</param>
    ''' <param name="Y_ft">Y coordinate in feet</param>
    ''' <param name="Z_ft">Z coordinate in feet</param>
    Public Function FindJointNum(ByVal X_ft As Double, ByVal Y_ft As Double, ByVal Z_ft As Double, Optional ByVal FindClosestJointIfNoMatch As Boolean = False) As Integer

        Dim Jt As ClsJoint = FindJoint(X_ft, Y_ft, Z_ft, FindClosestJointIfNoMatch)
        If Jt Is Nothing Then Return Nothing Else Return Jt.Num

    End Function
    ''' <summary>Return joint at specified X,Y,Z point.  If search criteria not matched, nothing is returned.</summary>
    ''' <param name="X_ft">X coordinate in feet</param>
    ''' <param name="Y_ft">Y coordinate in feet</param>
    ''' <param name="Z_ft">Z coordinate in feet</param>
    Public Function FindJoint(ByVal X_ft As Double, ByVal Y_ft As Double, ByVal Z_ft As Double, Optional ByVal FindClosestJointIfNoMatch As Boolean = False) As ClsJoint

        Dim JtsAtPt = From j In Me Where ElevMatch(X_ft, j.X.Feet) And ElevMatch(Y_ft, j.Y.Feet) And ElevMatch(Z_ft, j.Z.Feet)
        For Each Jt In JtsAtPt
            Return Jt
        Next

        ' Min throws on an empty sequence, so the empty case returns before the distance search.
        If Me.Count = 0 Then Return Nothing

        If FindClosestJointIfNoMatch = False Then Return Nothing

        Dim Distance = From jt In Me Select ((X_ft - jt.X.Feet) ^ 2 + (Y_ft - jt.Y.Feet) ^ 2 + (Z_ft - jt.Z.Feet) ^ 2) ^ 0.5
        Dim DistanceList As List(Of Double) = Distance.ToList
        Dim MinDist As Double = Distance.Min
        Dim jtList As List(Of ClsJoint) = Me.ToList

        ' IndexOf picks the first joint at the minimum distance when there is a tie. Example: from
        ' (0, 0, 0) ft, joints at (3, 4, 0) and (0, 0, 6) are 5 and 6 ft away, so the first is
        ' returned.
        Return jtList(DistanceList.IndexOf(MinDist))

    End Function

    ''' <summary>Return JointNum at specified Y elevation point and LiftAngle.  If search criteria not matched, nothing is returned.</summary>
    Public Function FindJoint(ByVal Elev As Double, ByVal LiftAngle As Double, Optional ByVal FindClosestJointIfNoMatch As Boolean = False) As ClsJoint

        ' Elev is used as a radius in the XY plane with Z fixed at 0. An angle of 0 with Elev 10
        ' searches at (10, 0, 0) ft.
        Dim X_ft As Double = Elev * Math.Cos(LiftAngle.ToRadians)
        Dim Y_ft As Double = Elev * Math.Sin(LiftAngle.ToRadians)
        Return FindJoint(X_ft, Y_ft, 0, FindClosestJointIfNoMatch)

    End Function

    ''' <summary>Return JointNum at specified Y elevation point.  If search criteria not matched, 0 is returned.</summary>
    Public Function FindJointNum(ByVal Elev As Double) As Integer

        ' Only Y is compared, and X and Z are ignored. The first joint at that elevation wins, and
        ' 0 is returned when none match.
        Return (From joint In Me Where ElevMatch(Elev, joint.Y.Feet)).Select(Function(joint) joint.Num).FirstOrDefault
        End Function

    ''' <summary>Return JointNum at specified point.  If search criteria not matched, 0 is returned.</summary>
    Public Function FindJointNum(ByVal Pt As Point3D) As Integer

        ' Pt is compared against feet values, unlike FindJoint(Point3D), which takes inches.
        Return (From joint In Me Where ElevMatch(Pt.X, joint.X.Feet) And ElevMatch(Pt.Y, joint.Y.Feet) And ElevMatch(Pt.Z, joint.Z.Feet)).Select(Function(joint) joint.Num).FirstOrDefault
        End Function

    ''' <summary>Return Jt at specified point.  If search criteria not matched, Nothing is returned.  If tolerance is set, then it allows for point to be within a tolerance away from the original point.</summary>
    Public Function FindJoint(ByVal PtInch As Point3D, Optional ByVal Tolerance As Double = 0.01) As ClsJoint

        Return (From joint In Me Where PtInch.X.IsEqual(joint.X.Inches, Tolerance) AndAlso PtInch.Y.IsEqual(joint.Y.Inches, Tolerance) AndAlso PtInch.Z.IsEqual(joint.Z.Inches, Tolerance)).Select(Function(joint) joint).FirstOrDefault
    End Function

    ''' <summary>Return JointNums with specific description.  If search criteria not matched, blank list will be returned.  Casing is not accounted for in search criteria.</summary>
    Public Function FindJointNumsWithDescs(ByVal DescContains As String) As IEnumerable(Of Integer)
        Return From joint In Me Where joint.Description.ToUpper.Contains(DescContains.ToUpper) Select joint.Num
    End Function

    ''' <summary>Return Jt if Tag is found.  If tag does not exist, then Nothing is returned.</summary>
    Public Function GetTag(ByVal JointTag As String) As ClsJoint

        Return (From joint In Me Where joint.Tags.Contains(JointTag) Select joint).FirstOrDefault

    End Function

    ''' <summary>Return Maximum Joint Num</summary>
    Public Function MaxJointNum() As Integer

        ' An empty collection gives 0, so the first generated joint number is 1.
        Return (From x In Me).MaxOrDefault(Function(x) x.Num, 0)

    End Function

    ''' <summary>Convert joints to deflected joints based on Node Deflections and LoadNum</summary>
    Public Function Joints_Deflected(JointDefls As ClsJointDefl_Collection, LoadNum As Integer) As ClsJoint_Collection

        Joints_Deflected = New ClsJoint_Collection(From joint In Me Select JointDefls.ForceJointCoordinatesToMatchDeflection(joint, LoadNum))

        Return Joints_Deflected

    End Function

    ''' <summary>Determine offset angle of COG based on the supplied Load/Crane joint and the COG Joint.  Angle returned is in Degrees.
    ''' <p>The structures joints are also rotate by this angle.</p>
    ''' <p><b>When XorZ = "X";</b>  Center the Joints about the crane in the X direction</p>
    ''' <p><b>When XorZ = "Z";</b>  Center the Joints about the crane in the Z direction</p>
    ''' <p><b>When XorZ = "";</b>  This routine will center along both X and Z direction</p>
    ''' </summary>
    ''' <param name="CraneJt">Crane/Center Joint</param>
    ''' <param name="COGJt">Used in conjunction with the crane joint to offset angle</param>
    ''' <param name="XorZ">"X" = center about X, "Z" = center about Z, "" = center about X and Z</param>
    Public Sub Rotate_Jts_About_Pt_To_Match_XandZ(ByVal CraneJt As ClsJoint, ByVal COGJt As ClsJoint, ByRef Equilibrium_Angle_Deg As Double, Optional ByVal XorZ As String = "")

        If XorZ = "" Then
            'Center about both X and Z

            'If Crane and COG joints already equal each other in X and Z direction then exit
            If ElevMatch(CraneJt.X.Inches.Value, COGJt.X.Inches.Value) AndAlso ElevMatch(CraneJt.Z.Inches.Value, COGJt.Z.Inches.Value) Then
                'Determine Angle needed to offset joints to center COG about Crane
                Equilibrium_Angle_Deg = 0  'Angle is zero
                Exit Sub
            End If

            Dim X_in As Double = CraneJt.X.Inches - COGJt.X.Inches
            Dim Y_in As Double = CraneJt.Y.Inches - COGJt.Y.Inches
            Dim Z_in As Double = CraneJt.Z.Inches - COGJt.Z.Inches
            ' Y_in is crane Y minus COG Y, so the tilt is computed only when the crane is above
            ' the COG. Otherwise the sub exits and Equilibrium_Angle_Deg keeps the caller's value.
            ' Y_in > 0 also makes R_in > 0, so Y_in / R_in lies in (0, 1] and Acos is defined.
            Dim R_in As Double = (X_in ^ 2 + Y_in ^ 2 + Z_in ^ 2) ^ 0.5

            'If Crane and COG joint already equal each other in Y direction then return
            If Y_in <= 0 Then Exit Sub

            'Determine Angle needed to offset joints to center COG about Crane
            Dim TiltAngle As Double = Math.Acos(Y_in / R_in)


            'Create Plane to rotate COG and joints about
            Dim PlaneCraneToCOG As New Vector3D(CraneJt.Pt(), COGJt.Pt())
            Dim PlaneVertical As Vector3D = -1 * Vector3D.AxisY
            ' The axis is perpendicular to both the crane-to-COG line and vertical, so the
            ' rotation stays in their common vertical plane. It is a zero vector when the
            ' crane-to-COG line is vertical.
            Dim ZXPlane As Vector3D = Vector3D.Cross(PlaneCraneToCOG, PlaneVertical)


            'Rotate COG and Joints to center about X and Z
            Call Rotate_Joints(CraneJt, ZXPlane, RadToDeg(TiltAngle))


            'returns back equilibrium angle
            Equilibrium_Angle_Deg = RadToDeg(TiltAngle)

            Exit Sub

        Else

        ' Upper-casing lets "x" select X. Any value other than "X" is handled as Z.
        XorZ = XorZ.ToUpper

        Dim X_in As Double = CraneJt.X.Inches - COGJt.X.Inches
        Dim Y_in As Double = CraneJt.Y.Inches - COGJt.Y.Inches
        Dim Z_in As Double = CraneJt.Z.Inches - COGJt.Z.Inches
        ' For "X" the Z offset is ignored, and for Z the X offset is ignored, so the tilt is
        ' measured in that one vertical plane only.
        Dim LiftToCOG_in As Double = If(XorZ = "X", (X_in ^ 2 + Y_in ^ 2) ^ 0.5, (Z_in ^ 2 + Y_in ^ 2) ^ 0.5)

        'If Crane and COG joint already equal each other in Y direction then exit
        If Y_in <= 0 Then Exit Sub


        'Determine Angle needed to offset joints to center COG about Crane
        Dim TiltAngle As Double = Math.Acos(Y_in / LiftToCOG_in)

        'Create Plane to rotate COG and joints about
        Dim PlaneCraneToCOG As Vector3D = If(XorZ = "X", New Vector3D(-X_in, Y_in, 0), New Vector3D(0, Y_in, -Z_in))
        Dim PlaneVertical As Vector3D = -1 * Vector3D.AxisY
        Dim ZXPlane As Vector3D = Vector3D.Cross(PlaneCraneToCOG, PlaneVertical)

        'Rotate COG and Joints to center about X and Z
        Call Rotate_Joints(CraneJt, ZXPlane, RadToDeg(TiltAngle))

        'returns back equilibrium angle
        Equilibrium_Angle_Deg = RadToDeg(TiltAngle)
        End If
    End Sub

    Private Sub Rotate_Joints(ByVal CenterJoint As ClsJoint, ByVal Rotate_Vector As Vector3D, ByVal Rotate_Angle As Double)

        For Each Joint In Me
            ' Every joint turns about CenterJoint.Pt, which is read again on each pass. If the
            ' centre joint is in this collection it rotates about itself and stays put. A COG
            ' joint held in this collection moves with the rest.
            Dim NewPt As Point3D = Rotate_Pt(Joint.Pt, Rotate_Angle, Rotate_Vector, CenterJoint.Pt)
            Joint.X.Inches.Value = NewPt.X
            Joint.Y.Inches.Value = NewPt.Y
            Joint.Z.Inches.Value = NewPt.Z
        Next

    End Sub

    Public Overloads Function TakeLast(NumEntries As Integer) As ClsJoint_Collection

        ' Example: 5 joints and TakeLast(2) skip 3. A request larger than Count returns every
        ' joint. The joints are shared with this collection, not copied.
        TakeLast = New ClsJoint_Collection(Me.Skip(Math.Max(0, Me.Count - NumEntries)))

    End Function

    ''' <summary>Create eyeshot entities object to show entities of current surface</summary>
    Public Function Entities(ByVal Eyeshot3d As UCEyeshot3D) As EntityList
        Dim eList As New EntityList

        For Each Jt In Me
            eList.AddRange(Jt.Entities(Eyeshot3d))
        Next

        Return eList
    End Function

    ''' <summary>Create test line in Staad Pro format.  Ex:  J2            20.1875        121.391           0</summary>
    Public Function StaadPro() As ClsOutput_Collection
        Dim strLines As New ClsOutput_Collection
        strLines.AddLine("*", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        strLines.AddLine("JOINT COORDINATES", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        ' The header uses the same JointFormat as each joint line, so the columns line up.
        strLines.AddLine(String.Format(Format:=JointFormat, "*Joint #", "X (ft)", "Y (ft)", "Z (ft)"), Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
        Dim CurrentTitle As String = ""

        ' A "* Description" heading is written whenever the description differs from the previous
        ' joint's, so joints need to be grouped by description to avoid repeated headings. A
        ' leading joint with an empty description gets no heading.
        For Each Jt In Me

            'If Description has changed then add text line that reflects such
            If CurrentTitle <> Jt.Description Then
                CurrentTitle = Jt.Description
                strLines.AddLine($"* {CurrentTitle}", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
            End If

            strLines.AddLine(Jt.StaadPro, Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)

        Next
        Return strLines
    End Function

End Class
