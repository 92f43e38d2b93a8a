''' <summary>
''' Models a stack or vessel lifted by a tail crane and a lift crane, possibly rotated upright. The
''' constructor sets default distances, spreaders and the allowed lug types. FileIO reads or writes
''' every input under one key prefix while validation is switched off. Create_LiftSys then clears
''' the shared MainMenuGlobal.LiftSys and rebuilds its lift points, cranes, weight and rotation
''' point from these inputs. The stack-file comparison list is cached per lift-lug type, and
''' Entities_Dimensions draws the three lengths along X.
''' </summary>
<Serializable>
Public Class ClsLift_Stack
    Inherits LiftBase
    Implements ZalsaDex.IUserInput


    Public Overrides ReadOnly Property LTailEnabled As Boolean
        Get
            ' The tail distance stays editable unless a stack link is on, the linked file exists
            ' and the comparison uses the file's "Lift.LiftLwr" value.
            Return Not IsValretroStackLink OrElse Not IO.File.Exists(ValretroStackFile) OrElse Not ValretroStackComparison.GetUseValretroStackValue("Lift.LiftLwr")
        End Get
    End Property

    Public Overrides Property SoloPostID As Integer
        Get
            ' Trunnion maps to 7 and Stub to 8. Vertical and every other ID, including
            ' Longitudinal, map to 9. The setter below ignores the value it is given.
            Select Case StackLiftLug.Id
                Case "Lug_Cylinder_Trunnion" : Return 7
                Case "Lug_Cylinder_Stub" : Return 8
                Case "Lug_Cylinder_Vertical" : Return 9
                Case Else : Return 9
            End Select
        End Get
        Set(value As Integer)

        End Set
    End Property

    Public Overrides ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ZalsaDex.ClsOutput_Collection Implements IUserInput.Help
        Get
            ' The help text is built from the UserInput entries below, in the order they are
            ' listed there.
            Return ZalsaDex.HelpBuilders.HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of ZalsaDex.IEntry) Implements ZalsaDex.IUserInput.UserInput
        Get
            Return {Ltail, Lcog, Llift, H, Wt, LiftLugUI, LiftSpreader, TailLugUI, TailSpreader, IncUI, IsValretroStackLink, ValretroStackFileUI, ValretroStackComparisonUI}
        End Get
    End Property

    Public Sub New()
        ' Only Lcog and Llift get defaults here. Ltail keeps whatever value the base class gives
        ' it.
        Lcog.Feet.Value = 50
        Llift.Feet.Value = 105

        LcogDescription = "Distance from Bottom Of Stack or Vessel to Center Of Gravity"
        LCogTT = "The distance from the bottom Of the stack or vessel to the Center Of Gravity (COG)."
        ValretroStackFileSupported = True
        HDescription = "Vertical distance from Pipe Trunnion to the Spreader"



        ' Longitudinal is allowed as a lift lug, but SoloPostID gives it the fallback 9.
        AllowedLiftLugs = {"Lug_Cylinder_Vertical", "Lug_Cylinder_Stub", "Lug_Cylinder_Trunnion", "Lug_Cylinder_Longitudinal"}
        AllowedTailLugs = {"Lug_Cylinder_Stub", "Lug_Cylinder_Trunnion", "Lug_Cylinder_Longitudinal"}
        ' The combined sequence keeps duplicates: Stub, Trunnion and Longitudinal appear in both
        ' lists.
        AllowedLugs = AllowedLiftLugs.Concat(AllowedTailLugs)

        LiftSpreader.Value = True
        TailSpreader.Value = True

        GridSelectItem = New ZalsaDex.GridSelectImageSettings("Wiz_Lift_Stack", "Stack or Vessel", "Stack or Vessel that is either lifted horizontally, or lifted and rotated into the vertical upright position.", "/Resources/Wizard/Wiz_Lift_Stack_BW.png")

        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(ByVal prefix As String)
        ' Validation is off while values load, so checks do not run on a half-loaded set of
        ' inputs. It is switched back on at the end.
        DisableValidation = True

        ' Keys are namespaced. For example, a prefix of "A." gives keys such as
        ' "A.Wiz_Lift_Stack.Ltail".
        prefix &= "Wiz_Lift_Stack."
        Ltail.Feet.LineIO(prefix & "Ltail", 10)
        Lcog.Feet.LineIO(prefix & "Lcog", 20)
        Llift.Feet.LineIO(prefix & "Llift", 30)


        H.Feet.LineIO(prefix & "h", 10)
        Wt.Lb.LineIO(prefix & "Wt", 1000)

        ZalsaDex.ValretroFileIO.LineIO(prefix & "LiftLug", LiftLug, "None")
        LiftSpreader.All.LineIO(prefix & "LiftSpreader", True)

        ZalsaDex.ValretroFileIO.LineIO(prefix & "TailLug", TailLug, "None")
        TailSpreader.All.LineIO(prefix & "TailSpreader", True)

        ZalsaDex.ValretroFileIO.LineIO(prefix & "Increment", Increment, 10.0)

        IsValretroStackLink.All.LineIO(prefix & "IsValretroStackLink", False)
        ZalsaDex.ValretroFileIO.LineIO(prefix & "ValretroStackFile", ValretroStackFile, "File Missing")

        DisableValidation = False
    End Sub
    Public Overrides Sub Create_LiftSys()
        Dim LS = MainMenuGlobal.LiftSys

        ' LiftSys is global and shared, so it is emptied first. Without this, each call would
        ' append a further set of points and cranes.
        LS.LiftPts.Clear()
        LS.Cranes.Clear()

        ' The tail crane sits over the COG when Ltail equals Lcog within 0.01. For example, Ltail
        ' 50 and Lcog 50 give CrnOverCOG, while Ltail 10 gives CrnBtwLugs.
        Dim CraneLoc As ZalsaDex.PublicConst.CraneLocations = If(Ltail.Feet.IsEqual(Lcog.Feet, 0.01), ZalsaDex.PublicConst.CraneLocations.CrnOverCOG, ZalsaDex.PublicConst.CraneLocations.CrnBtwLugs)
        If StackTailLug IsNot Nothing Then
            ' The tail lift point is number 1 and the lift point is number 2.
            LS.LiftPts.Add(Lug2Selected, 1, Ltail.Feet)
            If StackTailLug.IsPair Then
                ' A paired lug passes half its pair spacing as the crane's offset, so a spacing of
                ' 2 ft gives 1 ft.
                LS.Cranes.Add(TailSpreader.All, H, CraneLoc, Ltail.Feet, StackTailLug.PairSpacing.Feet / 2, "Tail Crane")
            Else
                LS.Cranes.Add(TailSpreader.All, H, CraneLoc, Ltail.Feet, 0, "Tail Crane")
            End If
        Else
            ' With no tail lug, a point and crane are still added, but the crane has no spreader.
            LS.LiftPts.Add(Nothing, 1, Ltail.Feet)
            LS.Cranes.Add(False, H, CraneLoc, Ltail.Feet, 0, "Tail Crane")
        End If


        ' The check is repeated for the lift crane against Llift.
        CraneLoc = If(Llift.Feet.IsEqual(Lcog.Feet, 0.01), ZalsaDex.PublicConst.CraneLocations.CrnOverCOG, ZalsaDex.PublicConst.CraneLocations.CrnBtwLugs)
        If StackLiftLug IsNot Nothing Then
            LS.LiftPts.Add(Lug1Selected, 2, Llift.Feet)
            ' The lift crane gets a zero offset in both branches.
            LS.Cranes.Add(LiftSpreader.All, H, CraneLoc, Llift.Feet, 0, "Lift Crane")
        Else
            LS.LiftPts.Add(Nothing, 2, Llift.Feet)
            LS.Cranes.Add(LiftSpreader.All, H, CraneLoc, Llift.Feet, 0, "Lift Crane")
        End If

        ' All weight is placed at Lcog along X, with zero for the other two coordinates.
        LS.WtCog = New ClsWtCog(Wt.Lb, Lcog.Feet, 0, 0)
        ' The load rotates about the tail point. This point is given in inches, while the lift
        ' points use feet.
        LS.Rotation_Pt = New devDept.Geometry.Point3D(Ltail.Inches, 0, 0)

        LS.LiftAngleIncrement = Increment
    End Sub
    ''' <summary>
    ''' These fields hold the cached list and the lift-lug ID it was built for.
    ''' </summary>
    Private _ValretroStackComparison As ClsMSDiff_Collection
    Private _ValretroStackComparisonLugID As String
    Public Overrides ReadOnly Property ValretroStackComparison As ClsMSDiff_Collection
        Get
            ' Built once and kept, so the refresh, the dialog and the read-back share one list; it is
            ' built again only when the lift lug's type, which decides the offset row, changes.
            If _ValretroStackComparison IsNot Nothing AndAlso _ValretroStackComparisonLugID = Lug1Selected?.SelectedID Then Return _ValretroStackComparison
            _ValretroStackComparisonLugID = Lug1Selected?.SelectedID
            ' Stub, Longitudinal or no lug get only the base rows. Trunnion and Vertical each add
            ' one offset row.
            Dim diffs = MyBase.ValretroStackComparisionBase
            Select Case Lug1Selected?.SelectedID
                Case "Lug_Cylinder_Trunnion" : diffs.Add("Lifting Offset from Trunnion Ctr to Hole Ctr", ZalsaDex.PublicUnits.Unit.Length.In_mm, "Lift.UprLongOffset", True)

                Case "Lug_Cylinder_Vertical" : diffs.Add("Lifting Offset from Top of Cylinder to Hole Ctr", ZalsaDex.PublicUnits.Unit.Length.In_mm, "Lift.UprLongOffset", True)
            End Select

            _ValretroStackComparison = diffs
            Return diffs
        End Get
    End Property
    Public Overrides Function Entities_Dimensions(TextSz As Double) As devDept.Eyeshot.EntityList
        Dim DimPtCog As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(0, H.Inches, 0)
        Dim DimPtLcog As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Lcog.Inches, 0, 0)
        Dim Origin As New devDept.Geometry.Point3D(0, 0, 0)
        Dim DimPtLtail As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ltail.Inches, 0, 0)
        Dim DimPtLlift As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Llift.Inches, 0, 0)
        ' All three dimensions start at the origin in the XZ plane and are pushed back by growing
        ' fractions of Llift so they do not overlap. For example, Llift of 105 ft is 1260 in,
        ' which gives offsets of -126, -189 and -252.
        Dim DimList As New devDept.Eyeshot.EntityList From {
            {ZalsaDex.DimensionHorizontal.Create(devDept.Geometry.Plane.XZ, Origin, DimPtLtail, Ltail.Feet, ZalsaDex.PublicUnits.Unit.Length.Ft_m_Flex, "Ltail", Nothing, TextSz, -0.1 * Llift.Inches, True, True, True, True), "Dimensions"},
            {ZalsaDex.DimensionHorizontal.Create(devDept.Geometry.Plane.XZ, Origin, DimPtLcog, Lcog.Feet, ZalsaDex.PublicUnits.Unit.Length.Ft_m_Flex, "Lcog", Nothing, TextSz, -0.15 * Llift.Inches, True, True, True, True), "Dimensions"},
            {ZalsaDex.DimensionHorizontal.Create(devDept.Geometry.Plane.XZ, Origin, DimPtLlift, Llift.Feet, ZalsaDex.PublicUnits.Unit.Length.Ft_m_Flex, "Llift", Nothing, TextSz, -0.2 * Llift.Inches, True, True, True, True), "Dimensions"}
        }

        Return DimList
    End Function

End Class
