' Defines a two-lift-point, one-crane layout in which lift point 2 is raised by Hb relative to
' lift point 1. Hb is added to the inputs, the file keys, the rebuilt lift points and the
' dimension drawing. Create_LiftSys clears and refills MainMenuGlobal.LiftSys, reusing the
' rotations of the first two existing points. Entities_Dimensions starts from the shared two-point
' dimensions and adds one vertical dimension for Hb.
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
Public Class ClsLift_Lift2_Crane1Point_Assymetric : Inherits LiftBase : Implements IUserInput
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Hb is listed after H, so it appears in that position in the help.
            Return {Wa, Wb, H, Hb, Wcog, Wt, Lug1UI, Rotation1UI, Lug2UI, Rotation2UI}
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel% = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput,,,,, , TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


    Public Sub New()
        ' These defaults are unequal, so a new instance gets MidPoints for the crane. The FileIO
        ' defaults of 5 and 5 would give Central instead.
        Wa.Feet.Value = 6 : Wb.Feet.Value = 4 : Wcog.Feet.Value = 7
        WbPointNum = 2
        SoloPostID = 6 : AllowedLugs = NonCylinderLugs
        GridSelectItem = New GridSelectImageSettings($"Wiz_Lift2_Crane1Point_Assymetric", "2 Lift Points & 1 Crane Asymmetric", "2 lift points with 1 crane asymmetric pick point", "/Resources/Wizard/Wiz_Lift2_Crane1Point_Assymetric_BW.png")
        DisableValidation = False
    End Sub
    Public Overrides Sub FileIO(Prefix As String)
        DisableValidation = True
        Prefix &= $"Wiz_Lift2_Crane1Point_Assymetric."
        Wa.Feet.LineIO($"{Prefix}Wa", 5)
        Wb.Feet.LineIO($"{Prefix}Wb", 5)
        H.Feet.LineIO($"{Prefix}H", 10)
        ' If no stored Hb exists, lift point 2 sits 5 ft above lift point 1.
        Hb.Feet.LineIO($"{Prefix}Hb", 5)
        ' This takes the just-read Wa as its default, so the order after Wa matters.
        Wcog.Feet.LineIO($"{Prefix}Wcog", Wa.Feet)
        Wt.Lb.LineIO($"{Prefix}Wt", 1000)
        ValretroFileIO.LineIO($"{Prefix}Lug1", Lug1, "None")
        ValretroFileIO.LineIO($"{Prefix}Lug2", Lug2, "None")
        DisableValidation = False
    End Sub

    Public Overrides Sub Create_LiftSys()
        ' Unlike the symmetric layout, this method reads LiftSys directly before using it. The
        ' rotations are captured here because the collection is cleared on the next lines.
        Dim LiftPts As ClsLiftPtCollection = UpdateLiftPoints(MainMenuGlobal.LiftSys.LiftPts)

        With MainMenuGlobal.LiftSys
            .LiftPts.Clear() : .Cranes.Clear()
            .LiftPts.Add(Lug1Selected, 1, 0, 0, 0, LiftPts(0).RotationX.Degrees, LiftPts(0).RotationY.Degrees, LiftPts(0).RotationZ.Degrees)
            ' Hb goes in the middle coordinate and the span in the last. For example, Wa = 6, Wb =
            ' 4 and Hb = 5 give (0, 5, 10) ft.
            .LiftPts.Add(Lug2Selected, 1, 0, Hb.Feet, Wa.Feet + Wb.Feet, LiftPts(1).RotationX.Degrees, LiftPts(1).RotationY.Degrees, LiftPts(1).RotationZ.Degrees)

            .WtCog = New ClsWtCog(Wt.Lb, , , Wcog.Feet)

            ' With the constructor defaults of 6 and 4, the inputs differ by more than 0.01, so
            ' MidPoints is chosen.
            Dim CraneLoc As CraneLocations = If(Wa.Feet.IsEqual(Wb.Feet, 0.01), CraneLocations.Central, CraneLocations.MidPoints)
            .Cranes.Add(False, H, CraneLoc, 0, Wa.Feet)

        End With

    End Sub
    Public Overrides Function Entities_Dimensions(TextSz As Double) As EntityList
        Dim ent As EntityList = Entities_Dimensions_Lift2(TextSz) : With ent
            ' The dimension runs in the YZ plane from lift point 1's height up to Hb at the far
            ' end. Both ends sit at z = (Wa + Wb) × 12 inches, which is 120 in for Wa = 6 and Wb =
            ' 4. The offset is 0.1 × the larger of Wa or Wb in inches, which is 7.2 in here. The
            ' dimension is added to the "Dimensions" layer.
            .Add(DimensionVertical.Create(Plane.YZ, New Point3D(0, 0, Wa.Inches + Wb.Inches), New Point3D(0, Hb.Inches, (Wa.Feet + Wb.Feet) * 12), Hb.Feet, Unit.Length.Ft_m_Flex, "Hb", Nothing, TextSz, 0.1 * Math.Max(Wa.Inches, Wb.Inches)), "Dimensions")
        End With
        Return ent
    End Function


End Class
