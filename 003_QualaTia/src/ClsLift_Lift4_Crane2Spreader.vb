' Defines the two-crane, four-lug setup in which each crane lifts through a spreader beam, so H is
' measured from the lug hole to the beam. It loads and saves the same keys and builds the same
' lift points and cranes as the two-point case, but passes True as the first crane argument. Wcog
' is always set equal to Wa, both on construction and after FileIO. Dimension drawing is handed to
' Entities_Dimensions_Lift4.
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.PublicConst

<Serializable()>
Public Class ClsLift_Lift4_Crane2Spreader
    Inherits LiftBase
    Implements IUserInput

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Wa, Wb, L, H, Lcog, Wcog, Wt, Lug1UI, Rotation1UI, Lug2UI, Rotation2UI, Lug3UI, Rotation3UI, Lug4UI, Rotation4UI}
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput, "", "", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Sub New()
        ' Wcog is tied to Wa here, and FileIO repeats the same step after loading.
        Wcog.Feet.Value = Wa.Feet
        ' This replaces the text describing H so that it refers to the spreader beam.
        HDescription = "Vertical distance from Lifting Lug hole To Spreader Beam"
        SoloPostID = 2
        AllowedLugs = NonCylinderLugs
        GridSelectItem = New GridSelectImageSettings("Wiz_Lift4_Crane2Spreader", "4 Lift Points & 2 Cranes w/Spreaders",
                                                    "4 lift points with 2 crane spreader beam", "/Resources/Wizard/Wiz_Lift4_Crane2Spreader_BW.png")
        DisableValidation = False
    End Sub

    Public Overrides Sub FileIO(prefix As String)
        DisableValidation = True
        prefix &= "Wiz_Lift4_Crane2Spreader."

        'Specific to this setup
        Wa.Feet.LineIO(prefix & "Wa", 5)
        Wb.Feet.LineIO(prefix & "Wb", 5)
        L.Feet.LineIO(prefix & "L", 15)
        H.Feet.LineIO(prefix & "H", 10)
        Lcog.Feet.LineIO(prefix & "Lcog", L.Feet / 2)
        ' The value read here is overwritten a few lines below, so a stored Wcog has no lasting
        ' effect.
        Wcog.Feet.LineIO(prefix & "Wcog", Wa.Feet)
        Wt.Lb.LineIO(prefix & "Wt", 1000)
        ValretroFileIO.LineIO(prefix & "Lug1", Lug1, "None")
        ValretroFileIO.LineIO(prefix & "Lug2", Lug2, "None")
        ValretroFileIO.LineIO(prefix & "Lug3", Lug3, "None")
        ValretroFileIO.LineIO(prefix & "Lug4", Lug4, "None")
        ' This puts the COG across the width on the crane line z=Wa, whatever value was loaded.
        Wcog.Feet.Value = Wa.Feet
        DisableValidation = False
    End Sub
    Public Overrides Sub Create_LiftSys()
        ' Lug rotations must be captured before LiftPts is cleared, and entries 0 to 3 feed Lug1
        ' through Lug4.
        Dim liftPts = UpdateLiftPoints(MainMenuGlobal.LiftSys.LiftPts)
        With MainMenuGlobal.LiftSys
            'Create Lift Points
            .LiftPts.Clear()
            .Cranes.Clear()
            ' Lugs at x=0 use 1 and lugs at x=L use 2, matching the order in which the cranes are
            ' added below.
            .LiftPts.Add(Lug1Selected, 1, 0, 0, 0, liftPts(0).RotationX.Degrees, liftPts(0).RotationY.Degrees, liftPts(0).RotationZ.Degrees)
            .LiftPts.Add(Lug2Selected, 2, L.Feet, 0, 0, liftPts(1).RotationX.Degrees, liftPts(1).RotationY.Degrees, liftPts(1).RotationZ.Degrees)
            .LiftPts.Add(Lug3Selected, 2, L.Feet, 0, Wa.Feet + Wb.Feet, liftPts(2).RotationX.Degrees, liftPts(2).RotationY.Degrees, liftPts(2).RotationZ.Degrees)
            .LiftPts.Add(Lug4Selected, 1, 0, 0, Wa.feet + Wb.Feet, liftPts(3).RotationX.Degrees, liftPts(3).RotationY.Degrees, liftPts(3).RotationZ.Degrees)
            .WtCog = New ClsWtCog(Wt.Lb, Lcog.Feet, 0, Wcog.Feet)
            ' Wa and Wb within 0.01 ft of each other give CL, and otherwise LC.
            Dim LLc As CraneLocations = If(Wa.Feet.IsEqual(Wb.Feet, 0.01), CraneLocations.CL, CraneLocations.LC)
            ' True as the first argument is the only difference from the two-point setup's crane
            ' creation.
            .Cranes.Add(True, H, LLc, 0, Wa.feet, Nothing)
            .Cranes.Add(True, H, LLc, L.Feet, Wa.feet, Nothing)
        End With
    End Sub

    Public Overrides Function Entities_Dimensions(TextSz As Double) As devDept.Eyeshot.EntityList
        Return Entities_Dimensions_Lift4(TextSz)
    End Function
End Class
