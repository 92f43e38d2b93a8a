' Defines a lift setup in which four lugs at the corners of a rectangular footprint all hang from
' a single crane pick point, offered as one choice in the wizard grid. FileIO loads or saves the
' dimensions and lug choices. Create_LiftSys rebuilds the shared MainMenuGlobal.LiftSys from those
' values and keeps each lug's previous rotations. Entities_Dimensions draws labelled dimension
' lines for the same geometry. Lengths are held in feet, and the drawing places points using the
' Inches accessors.
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits

<Serializable()>
Public Class ClsLift_Lift4_Crane1Point
    Inherits LiftBase
    Implements IUserInput

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The same array feeds Help, so HelpBuilder.Standard receives the entries in this
            ' order.
            Return {Wa, Wb, La, Lb, H, Lcog, Wcog, Wt, Lug1UI, Rotation1UI, Lug2UI, Rotation2UI, Lug3UI, Rotation3UI, Lug4UI, Rotation4UI}
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Sub New()
        ' A Wcog of 5 ft matches the FileIO default Wa of 5 ft, so a new instance starts with the
        ' COG on the crane line across the width.
        Wcog.Feet.Value = 5
        SoloPostID = 3
        AllowedLugs = NonCylinderLugs
        GridSelectItem = New GridSelectImageSettings("Wiz_Lift4_Crane1Point", "4 Lift Points & 1 Crane", "4 lift points with 1 crane pick point", "/Resources/Wizard/Wiz_Lift4_Crane1Point_BW.png")
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        ' Validation stays off while fields are read or written one at a time and is turned back
        ' on at the end of the method.
        DisableValidation = True
        prefix &= "Wiz_Lift4_Crane1Point."

        'Specific to this setup
        Wa.Feet.LineIO(prefix & "Wa", 5)
        Wb.Feet.LineIO(prefix & "Wb", 5)
        La.Feet.LineIO(prefix & "La", 10)
        Lb.Feet.LineIO(prefix & "Lb", 10)
        H.Feet.LineIO(prefix & "H", 10)
        ' These defaults depend on earlier lines: Lcog falls back to half of La and Wcog to Wa, so
        ' La and Wa must be handled first. With the default La of 10 ft, Lcog defaults to 5 ft.
        Lcog.Feet.LineIO(prefix & "Lcog", La.Feet / 2)
        Wcog.Feet.LineIO(prefix & "Wcog", Wa.Feet)
        Wt.Lb.LineIO(prefix & "Wt", 1000)
        ' A lug that is not set is stored as "None".
        ValretroFileIO.LineIO(prefix & "Lug1", Lug1, "None")
        ValretroFileIO.LineIO(prefix & "Lug2", Lug2, "None")
        ValretroFileIO.LineIO(prefix & "Lug3", Lug3, "None")
        ValretroFileIO.LineIO(prefix & "Lug4", Lug4, "None")
        DisableValidation = False
    End Sub
    Public Overrides Sub Create_LiftSys()
        ' Rotations are captured from the current lift points before the list is cleared below.
        ' The result is indexed 0 to 3, one entry per lug.
        Dim liftPts = UpdateLiftPoints(MainMenuGlobal.LiftSys.LiftPts)
        With MainMenuGlobal.LiftSys
            'Create Lift Points
            .LiftPts.Clear()
            .Cranes.Clear()
            ' The location is CL when Wa and Wb agree within 0.001 ft and LC otherwise. For
            ' example, Wa=5 and Wb=5 give CL, while Wa=4 and Wb=6 give LC.
            Dim LLc As CraneLocations = If(Wa.Feet.IsEqual(Wb.Feet, 0.001), CraneLocations.CL, CraneLocations.LC)
            ' The single crane sits at x=La, z=Wa, which is the point where La meets Lb and Wa
            ' meets Wb, at height H.
            .Cranes.Add(False, H, LLc, La.Feet, Wa.Feet, Nothing)
            ' Lugs go around the rectangle in the y=0 plane and all use 1 as their second
            ' argument, to match the one crane. With La=Lb=10 and Wa=Wb=5, the corners are (0,0),
            ' (20,0), (20,10) and (0,10) in x,z, and the crane is at (10,5).
            .LiftPts.Add(Lug1Selected, 1, 0, 0, 0, liftPts(0).RotationX.Degrees, liftPts(0).RotationY.Degrees, liftPts(0).RotationZ.Degrees)
            .LiftPts.Add(Lug2Selected, 1, La.Feet + Lb.Feet, 0, 0, liftPts(1).RotationX.Degrees, liftPts(1).RotationY.Degrees, liftPts(1).RotationZ.Degrees)
            .LiftPts.Add(Lug3Selected, 1, La.Feet + Lb.Feet, 0, Wa.Feet + Wb.Feet, liftPts(2).RotationX.Degrees, liftPts(2).RotationY.Degrees, liftPts(2).RotationZ.Degrees)
            .LiftPts.Add(Lug4Selected, 1, 0, 0, Wa.Feet + Wb.Feet, liftPts(3).RotationX.Degrees, liftPts(3).RotationY.Degrees, liftPts(3).RotationZ.Degrees)
            ' The COG lies in the lug plane at y=0, at x=Lcog and z=Wcog.
            .WtCog = New ClsWtCog(Wt.Lb, Lcog.Feet, 0, Wcog.Feet)
        End With
    End Sub

    Public Overrides Function Entities_Dimensions(TextSz As Double) As devDept.Eyeshot.EntityList
        Dim rtn As New devDept.Eyeshot.EntityList
        ' PT1 is the crane pick point raised by H. The other points are plan corners at y=0, all
        ' in inches.
        Dim PT1 As New Point3D(La.Inches, H.Inches, Wa.Inches)
        Dim PTcm As New Point3D(Lcog.Inches, 0, Wcog.Inches)
        Dim PT0 As New Point3D(0, 0, 0)
        Dim PTLa As New Point3D(La.Inches + Lb.Inches, 0, 0)
        Dim PTWa = New Point3D(PTLa.X, 0, Wa.Inches + Wb.Inches)
        Dim PTWB = New Point3D(0, 0, PTWa.Z)
        ' The offset for the width dimensions is 10% of the larger of Wa and Wb. For example,
        ' Wa=60 in and Wb=48 in give 6 in, and the total Wa+Wb line sits at twice that offset.
        Dim DimOS = 0.1 * Math.Max(Wa.Inches, Wb.Inches)
        'Dimensions Wa - Wt
        rtn.Add(DimensionHorizontal.Create(Plane.ZX, PT0, New Point3D(PT1.X, 0, PT1.Z), Wa.Feet, Unit.Length.Ft_m_Flex, "Wa", Nothing, TextSz, -DimOS, True, True, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.ZX, PTWB, New Point3D(PT1.X, 0, PT1.Z), Wb.Feet, Unit.Length.Ft_m_Flex, "Wb", Nothing, TextSz, -DimOS, True, True, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.ZX, PT0, PTWB, Wa.Feet + Wb.Feet, Unit.Length.Ft_m_Flex, "Wa+Wb", Nothing, TextSz, 2 * -DimOS, True, True, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.ZX, New Point3D(PTcm.X, 0, PT0.Z), PTcm, Wcog.Feet, Unit.Length.Ft_m_Flex, "Wcog", Nothing, TextSz, DimOS, True, True, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.XZ, New Point3D(0, 0, -PT0.Z), New Point3D(PTcm.X, 0, PTcm.Z), Lcog.Feet, Unit.Length.Ft_m_Flex, "Lcog", Nothing, TextSz, 0.1 * La.Inches, False, False, True, True), "Dimensions")
        ' H runs from the pick point down to its plan projection and is pushed sideways by 1.2
        ' times Wb.
        rtn.Add(DimensionVertical.Create(Plane.YZ, PT1, New Point3D(PT1.X, 0, PT1.Z), H.Feet, Unit.Length.Ft_m_Flex, "H", Nothing, TextSz, 1.2 * Wb.Inches, True, True), "Dimensions")
        ' The La and Lb dimensions are offset by 10% of La, and their total is offset by 20%, so
        ' the three lines do not overlap.
        rtn.Add(DimensionHorizontal.Create(Plane.XZ, New Point3D(La.Inches, 0, Wa.Inches), PT0, La.Feet, Unit.Length.Ft_m_Flex, "La", Nothing, TextSz, -0.1 * La.Inches, False, False, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.XZ, New Point3D(La.Inches, 0, Wa.Inches), PTLa, Lb.Feet, Unit.Length.Ft_m_Flex, "Lb", Nothing, TextSz, -0.1 * La.Inches, False, False, True, True), "Dimensions")
        rtn.Add(DimensionHorizontal.Create(Plane.XZ, PT0, PTLa, La.Feet + Lb.Feet, Unit.Length.Ft_m_Flex, "La+Lb", Nothing, TextSz, -0.2 * La.Inches, False, False, True, True), "Dimensions")
        Return rtn
    End Function
End Class
