' Builds Eyeshot LinearDim entities for the span between two points. Of the two Create overloads,
' one is labelled from a Measurement and the other from a length, a units object and a variable
' name. Both place the text at the midpoint of the measured axis, moved a quarter unit toward the
' chosen side, with TextLoc offsetting it sideways. The XY and ZY planes are rotated before the
' LinearDim is built. The result is passed with Position to Entity_ShiftRotate and returned.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DimensionVertical

    ''' <summary>
    ''' Creates and returns a LinearDim.
    ''' </summary>
    ''' <param name="DimPlane"></param>
    ''' <param name="Pt1"></param>
    ''' <param name="Pt2"></param>
    ''' <param name="UnitVar"></param>
    ''' <param name="Position"></param>
    ''' <param name="TextSz"></param>
    ''' <param name="TextLoc"></param>
    ''' <returns></returns>
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Pt1 As Point3D, ByVal Pt2 As Point3D, ByVal UnitVar As Measurement, ByVal Position As ClsEntityTransformation, ByVal TextSz As Double, ByVal TextLoc As Double,
                                            Optional TextLocPositiveDirection As Boolean = True, Optional ShowUnits As Boolean = True) As LinearDim         'Vertical Dimensions for lines, squares etc
        Dim DimValue As Double
        Dim DimLoc As Point3D

        ' MULT is ±0.5 and is halved again below, so the shift is ±0.25. For example, Pt1.Y=0 and
        ' Pt2.Y=4 give 2.25 or 1.75.
        Dim MULT As Double = If(TextLocPositiveDirection, 1, -1) * 0.5   'Offset depending on which position you want the text on the line

        If DimPlane = Plane.XY Then
            ' A quarter-turn about Z turns the plane's X axis onto Y, matching the Y midpoint used
            ' for the text. It must come before the constructor, which takes the plane.
            DimPlane.Rotate(Math.PI / 2, Vector3D.AxisZ)
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X + TextLoc, DimValue, Pt1.Z)
        ElseIf DimPlane = Plane.YZ Then
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, DimValue + TextLoc, Pt1.Z)
        ElseIf DimPlane = Plane.ZY Then
            ' ZY gets a half-turn about Y; its text anchor is computed the same way as for YZ.
            DimPlane.Rotate(Math.PI, Vector3D.AxisY)
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, DimValue + TextLoc, Pt1.Z)
        ElseIf (DimPlane = Plane.XZ) Or (DimPlane = Plane.ZX) Then
            DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, Pt1.Y + TextLoc, DimValue)
        Else
            ' Every plane not matched above, YX included, measures along X and puts the TextLoc
            ' offset on Z.
            DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT * 0.5

            DimLoc = New Point3D(DimValue, Pt1.Y, Pt1.Z + TextLoc)

        End If

        ' The LinearDim takes the plane as rotated above, so any rotation must already be applied
        ' at this point.
        Dim DimVertic = New LinearDim(DimPlane, Pt1, Pt2, DimLoc, TextSz)
        DimVertic.TextPrefix = ""
        DimVertic.Alignment = CType(2, Text.alignmentType)
        DimVertic.TextSuffix = ""
        DimVertic.ArrowheadSize = 0.5

        ' Parameter has its subscripts and superscripts removed before being joined to DisplayUnit
        ' with "=". An empty Parameter leaves just DisplayUnit.
        If UnitVar.Parameter <> "" Then
            DimVertic.TextOverride = String.Format("{0}={1}", UnitVar.Parameter.RemoveSubscriptsSuperscripts, UnitVar.DisplayUnit)
        Else
            DimVertic.TextOverride = UnitVar.DisplayUnit
        End If

        Entity_ShiftRotate(DimVertic, Position)

        Return DimVertic
    End Function

    ''' <summary>
    ''' Creates and returns a LinearDim.
    ''' </summary>
    ''' <param name="DimPlane"></param>
    ''' <param name="Pt1"></param>
    ''' <param name="Pt2"></param>
    ''' <param name="Len"></param>
    ''' <param name="Units"></param>
    ''' <param name="Variable"></param>
    ''' <param name="Position"></param>
    ''' <param name="TextSz"></param>
    ''' <param name="TextLoc"></param>
    ''' <returns></returns>
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Pt1 As Point3D, ByVal Pt2 As Point3D, ByVal Len As Double, ByVal Units As ClsUnit, ByVal Variable As String, ByVal Position As ClsEntityTransformation, ByVal TextSz As Double, ByVal TextLoc As Double,
                                            Optional TextLocPositiveDirection As Boolean = True, Optional ShowUnits As Boolean = True) As LinearDim         'Vertical Dimensions for lines, squares etc
        Dim DimValue As Double
        Dim DimLoc As Point3D

        Dim MULT As Double = If(TextLocPositiveDirection, 1, -1) * 0.5   'Offset depending on which position you want the text on the line

        If DimPlane = Plane.XY Then
            DimPlane.Rotate(Math.PI / 2, Vector3D.AxisZ)
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X + TextLoc, DimValue, Pt1.Z)

        ElseIf DimPlane = Plane.YZ Then
            ' This overload differs from the first in three branches: YZ puts TextLoc on Z, only
            ' XZ uses the Z midpoint, and ZX has its own branch with Pt1.X plus TextLoc as X.
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, DimValue, Pt1.Z + TextLoc)
        ElseIf DimPlane = Plane.ZY Then
            ' ZY is half-turned about Y here too, before the LinearDim reads the plane.
            DimPlane.Rotate(Math.PI, Vector3D.AxisY)
            DimValue = 0.5 * (Pt1.Y + Pt2.Y) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, DimValue + TextLoc, Pt1.Z)
        ElseIf DimPlane = Plane.XZ Then
            DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X, Pt1.Y + TextLoc, DimValue)
        ElseIf DimPlane = Plane.ZX Then
            DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT * 0.5
            DimLoc = New Point3D(Pt1.X + TextLoc, Pt1.Y, DimValue)
        Else
            DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT * 0.5

            DimLoc = New Point3D(DimValue, Pt1.Y, Pt1.Z + TextLoc)

        End If

        Dim DimVertic = New LinearDim(DimPlane, Pt1, Pt2, DimLoc, TextSz)
        DimVertic.TextPrefix = ""
        DimVertic.TextOverride = Variable + "=" + Format(Len, "0.0##")
        DimVertic.TextSuffix = ""
        DimVertic.ArrowheadSize = 0.5
        ' The label ends as the variable name, "=", and Units.SendStrToForm(Len, ShowUnits). When
        ' Variable is empty it is only the formatted length.
        DimVertic.TextOverride = If(Variable <> "", String.Format("{0}={1}", Variable, Units.SendStrToForm(Len, ShowUnits)), Units.SendStrToForm(Len, ShowUnits))
        ' Position is applied after the label is final.
        Entity_ShiftRotate(DimVertic, Position)

        Return DimVertic
    End Function

End Class
