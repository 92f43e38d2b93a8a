' Defines a two-lift-point, one-crane layout with a spreader beam. In this layout Wcog is not
' user-editable: it is replaced with a disabled entry whose base value is taken from Wa, and
' FileIO re-forces it after loading. Create_LiftSys rebuilds MainMenuGlobal.LiftSys with both
' points at the same height and passes True for the crane flag. The crane is placed Wa from lift
' point 1, which matches the forced COG distance.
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
Public Class ClsLift_Lift2_Crane1Spreader : Inherits LiftBase : Implements IUserInput
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {Wa, Wb, H, Wcog, Wt, Lug1UI, Rotation1UI, Lug2UI, Rotation2UI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel% = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilder.Standard(UserInput,,,,, , TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


    Private _Wcog As Length
    ''' <summary>
    ''' The override lets the constructor swap in a Length entry built specifically for this layout,
    ''' in place of the inherited one.
    ''' </summary>
    Public Overrides Property Wcog As Length
        Get
            Return _Wcog
        End Get
        Set(value As Length)
            _Wcog = value
        End Set
    End Property

    ''' <summary>
    ''' The tooltip is stored in a field so it can be built before the Wcog entry that uses it.
    ''' </summary>
    Private ReadOnly TT_WCog As String

    Public Sub New()
        ' The interpolation embeds Wa's text as it stands at construction, so later changes to Wa
        ' do not update this tooltip.
        TT_WCog = $"The distance from Lift Pt 1 To the Center Of Gravity (COG), along the axis perpendicular To the axis between the two cranes.  This is forced to be equal To {Wa} in order to maintain static equilibrium."
        ' BaseOverrideGet feeds the entry from Wa in inches. SetEnable returns False for every
        ' instance, so the field is shown but cannot be edited.
        Wcog = New Length(Me, Html.Subscript("W", "cog"), "Distance from Lift Pt # 1 to COG Along Width", TT_WCog, PublicConst.Sign.Positive, NameOf(Wcog)) With {.BaseOverrideGet = Function(x As ClsLift_Lift2_Crane1Spreader) x.Wa.Inches.Value, .SetDefaultFeetMeters = True, .SetEnable = Function(x As ClsLift_Lift2_Crane1Spreader) False}
        ' The value is synced once now; the override above covers later reads through the base.
        Wcog.Feet.Value = Wa.Feet.Value

        WbPointNum = 2
        ' In this layout, H measures from the lug hole to the spreader beam rather than to the
        ' crane hook.
        HDescription = "Vertical distance from Lifting Lug hole To Spreader Beam"
        SoloPostID = 4 : AllowedLugs = NonCylinderLugs
        GridSelectItem = New GridSelectImageSettings($"Wiz_Lift2_Crane1Spreader", "2 Lift Points & 1 Crane w/Spreader", "2 lift points with 1 crane spreader beam", "/Resources/Wizard/Wiz_Lift2_Crane1Spreader_BW.png")
        DisableValidation = False

    End Sub

    Public Overrides Sub FileIO(Prefix As String)
        DisableValidation = True
        Prefix &= $"Wiz_Lift2_Crane1Spreader."
        Wa.Feet.LineIO($"{Prefix}Wa", 5)
        Wb.Feet.LineIO($"{Prefix}Wb", 5)
        H.Feet.LineIO($"{Prefix}H", 10)
        ' The stored Wcog key is still processed so the file layout matches the other layouts. The
        ' value read here is replaced a few lines below.
        Wcog.Feet.LineIO($"{Prefix}Wcog", Wa.Feet)
        Wt.Lb.LineIO($"{Prefix}Wt", 1000)
        ValretroFileIO.LineIO($"{Prefix}Lug1", Lug1, "None")
        ValretroFileIO.LineIO($"{Prefix}Lug2", Lug2, "None")

        'Previous code automatically made Wcog a distance from Wa, now its not, so force it here to the equation, 
        'so it agrees with the input where units changed to English
        Wcog.Feet.Value = Wa.Feet
        DisableValidation = False
    End Sub

    Public Overrides Sub Create_LiftSys()
        ' The rotations are captured before the clear; points 0 and 1 must exist in the returned
        ' collection.
        Dim LiftPts As ClsLiftPtCollection = UpdateLiftPoints(MainMenuGlobal.LiftSys.LiftPts)

        With MainMenuGlobal.LiftSys
            .LiftPts.Clear() : .Cranes.Clear()
            .LiftPts.Add(Lug1Selected, 1, 0, 0, 0, LiftPts(0).RotationX.Degrees, LiftPts(0).RotationY.Degrees, LiftPts(0).RotationZ.Degrees)
            ' Both points stay at zero height, so the only offset is the span Wa + Wb along the
            ' last coordinate.
            .LiftPts.Add(Lug2Selected, 1, 0, 0, Wa.Feet + Wb.Feet, LiftPts(1).RotationX.Degrees, LiftPts(1).RotationY.Degrees, LiftPts(1).RotationZ.Degrees)

            ' Wcog equals Wa at this point because of the constructor and FileIO, so the COG lines
            ' up with the crane pick point.
            .WtCog = New ClsWtCog(Wt.Lb, , , Wcog.Feet)

            Dim CraneLoc As CraneLocations = If(Wa.Feet.IsEqual(Wb.Feet, 0.01), CraneLocations.Central, CraneLocations.MidPoints)
            ' True marks the spreader case, in contrast to False in the plain crane layouts. Here
            ' Wa is passed as its raw numeric value.
            .Cranes.Add(True, H, CraneLoc, 0, Wa.Feet.Value)

        End With

    End Sub
    Public Overrides Function Entities_Dimensions(TextSz As Double) As EntityList
        ' This layout draws no extra dimensions beyond the shared two-point set.
        Return Entities_Dimensions_Lift2(TextSz)
    End Function

End Class
