' Builds Eyeshot entities and does small geometry helpers for the model view: a cable drawn as a
' bar between two points, a text label on the "Dimensions" layer that can be rotated, feet-to-inch
' point scaling, midpoints, and comparison of rounded values. Each function stands alone, with no
' shared state.
Option Explicit On
Option Infer On
Option Strict On

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Imports ZalsaDex


Module Routines

    Public Function Entities_Cable(CranePointInches As Point3D, LiftPointInches As Point3D, Dia As Double, Description As String) As EntityList
        Dim cableEntities As New EntityList


        Dim bar As New Bar(CranePointInches, LiftPointInches, Dia, 8)

        ' byEntity makes the bar use its own colour rather than its layer's.
        bar.ColorMethod = colorMethodType.byEntity

        cableEntities.Add(bar, Description)

        Return cableEntities
    End Function

    Public Function Pt_Feet_To_Inch(Pt_orig As Point3D) As Point3D
        ' Scales all three coordinates by 12, e.g. (1, 2, 0.5) ft becomes (12, 24, 6) in.
        Return Pt_orig * 12
    End Function

    Public Function EyeshotText(LabelText As String, LabelPoint As Point3D, TextSize As Single, LabelPlane As Plane, Optional Align As Text.alignmentType = Text.alignmentType.MiddleLeft, Optional RotateVector As Vector3D = Nothing, Optional RotateAngleDeg As Double = 0) As EntityList
        Dim Label As EntityList

        Dim myTxt As New Text(LabelPlane, LabelText, TextSize, Align) With {.InsertionPoint = LabelPoint}
        myTxt.LayerName = "Dimensions"

        ' The label rotates only when both a vector and a nonzero angle are given, and it turns
        ' about its own insertion point.
        If Not RotateVector Is Nothing AndAlso Not RotateAngleDeg.IsZero Then
            myTxt.Rotate(DegToRad(RotateAngleDeg), RotateVector, LabelPoint)
        End If

        Label = New EntityList From {
            myTxt
        }

        Return Label

    End Function

    Public Function MidPoint(Pt1 As Point3D, Pt2 As Point3D) As Point3D
        Dim X As Double = 0.5 * (Pt1.X + Pt2.X)
        Dim Y As Double = 0.5 * (Pt1.Y + Pt2.Y)
        Dim Z As Double = 0.5 * (Pt1.Z + Pt2.Z)

        Return New Point3D(X, Y, Z)
    End Function

    Public Function MidPointList(Pt As IEnumerable(Of Point3D)) As Point3D
        ' Average throws on an empty sequence, so callers must pass at least one point.
        Dim X As Double = Pt.Select(Function(point) point.X).Average
        Dim Y As Double = Pt.Select(Function(point) point.Y).Average
        Dim Z As Double = Pt.Select(Function(point) point.Z).Average
        Return New Point3D(X, Y, Z)
    End Function

    Public Function Match_Values(Val1 As Double, val2 As Double, Significant_Digits As Integer) As Boolean
        ' Both values are rounded to Significant_Digits decimal places before comparing, e.g.
        ' 1.234 and 1.2349 with 2 digits both become 1.23 and match.
        Return (Math.Round(Val1, Significant_Digits).IsEqual(Math.Round(val2, Significant_Digits)))
    End Function

End Module
