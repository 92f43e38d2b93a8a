' Defines a lift layout with two lift points and one crane pick point. It lists its inputs for
' help and editing, and reads or writes them under a prefixed key set. Create_LiftSys rebuilds the
' shared MainMenuGlobal.LiftSys from those inputs. Before it clears the existing lift points, it
' captures their rotations, so the first two current points pass their rotations on to the rebuilt
' points.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.Extensions.ExtensionsEyeShot
Imports ZalsaDex.FileIO
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.Html
Imports ZalsaDex.Output
Imports ZalsaDex.Units
Imports ZalsaDex.Units.Length
Imports ZalsaDex.Units.Mass
Imports QualaTia.Utilities.Entities_Dimensions
Imports QualaTia.Utilities.LiftSysUpdate
Imports System.ComponentModel
Imports System.Windows

<Serializable>
Public Class ClsLift_Lift2_Crane1Point : Inherits LiftBase : Implements IUserInput
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help builds its output from this same sequence, so an entry added here also appears
            ' in the help text.
            Return {Wa, Wb, H, Wcog, Wt, Lug1UI, Rotation1UI, Lug2UI, Rotation2UI}
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel% = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput,,,,, , TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Sub New()
        ' Wa, Wb and H keep their base defaults; only the COG distance is given a starting value
        ' of 5 ft here.
        Wcog.Feet.Value = 5
        WbPointNum = 2
        SoloPostID = 5 : AllowedLugs = NonCylinderLugs
        GridSelectItem = New GridSelectImageSettings($"Wiz_Lift2_Crane1Point", "2 Lift Points & 1 Crane", "2 lift points with 1 crane pick point", "/Resources/Wizard/Wiz_Lift2_Crane1Point_BW.png")
        DisableValidation = False
    End Sub
    Public Overrides Sub FileIO(Prefix As String)
        ' Validation stays off while fields are read one at a time, so a half-loaded state, such
        ' as a new Wa with an old Wcog, is not checked.
        DisableValidation = True
        Prefix &= $"Wiz_Lift2_Crane1Point."
        Wa.Feet.LineIO($"{Prefix}Wa", 5)
        Wb.Feet.LineIO($"{Prefix}Wb", 5)
        H.Feet.LineIO($"{Prefix}H", 10)
        ' The default is the Wa value just read, so Wcog must be read after Wa.
        Wcog.Feet.LineIO($"{Prefix}Wcog", Wa.Feet)
        Wt.Lb.LineIO($"{Prefix}Wt", 1000)
        ValretroFileIO.LineIO($"{Prefix}Lug1", Lug1, "None")
        ValretroFileIO.LineIO($"{Prefix}Lug2", Lug2, "None")
        DisableValidation = False
    End Sub
    Public Overrides Sub Create_LiftSys()
        If MainMenuGlobal.LiftSys Is Nothing Then Exit Sub

        ' The rotations must be captured before the Clear below. The code indexes points 0 and 1,
        ' so it relies on at least two points coming back.
        Dim LiftPts As ClsLiftPtCollection = UpdateLiftPoints(MainMenuGlobal.LiftSys.LiftPts)

        With MainMenuGlobal.LiftSys
            .LiftPts.Clear() : .Cranes.Clear()

            .LiftPts.Add(Lug1Selected, 1, 0, 0, 0, LiftPts(0).RotationX.Degrees, LiftPts(0).RotationY.Degrees, LiftPts(0).RotationZ.Degrees)
            ' Lift point 2 is offset along the last coordinate by the full span. For example, Wa =
            ' 5 and Wb = 5 place it at 10 ft from lift point 1.
            .LiftPts.Add(Lug2Selected, 1, 0, 0, Wa.Feet + Wb.Feet, LiftPts(1).RotationX.Degrees, LiftPts(1).RotationY.Degrees, LiftPts(1).RotationZ.Degrees)

            .WtCog = New ClsWtCog(Wt.Lb, , , Wcog.Feet)

            ' The crane is Central only when Wa and Wb match within the 0.01 tolerance. For
            ' example, 5 and 5 give Central, while 6 and 4 give MidPoints.
            Dim CraneLoc As CraneLocations = If(Wa.Feet.IsEqual(Wb.Feet, 0.01), CraneLocations.Central, CraneLocations.MidPoints)
            ' False is passed here, while the spreader layout passes True. The pick point sits Wa
            ' from lift point 1.
            .Cranes.Add(False, H, CraneLoc, 0, Wa.Feet)

        End With

    End Sub

    Public Overrides Function Entities_Dimensions(TextSz As Double) As EntityList
        Return Entities_Dimensions_Lift2(TextSz)
    End Function

End Class
