' Builds Eyeshot LinearDim entities for the span between two points. The two Create overloads
' share the same placement logic and differ only in where the label text comes from. Each overload
' picks a text anchor from the dimension plane: the midpoint along the measured axis, moved half a
' unit toward the chosen side, with TextLoc offsetting it away from the points. Some planes are
' rotated before the LinearDim is constructed, and FlipText adds a half-turn. The finished entity
' is passed with Position to Entity_ShiftRotate and then returned.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DimensionHorizontal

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
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Pt1 As Point3D, ByVal Pt2 As Point3D, ByVal Len As Double, ByVal Units As ClsUnit, ByVal Variable As String, ByVal Position As ClsEntityTransformation,
                                            ByVal TextSz As Double, ByVal TextLoc As Double, Optional TextLocPositiveDirection As Boolean = True, Optional DimPointPositiveDirection As Boolean = True, Optional FlipText As Boolean = False, Optional ShowUnits As Boolean = True) As LinearDim         'Vertical Dimensions for lines, squares etc
        Dim DimValue As Double
        Dim DimLoc As New Point3D

        ' MULT is ±0.5 and is added to the midpoint along the measured axis. For example, Pt1.X=0
        ' and Pt2.X=10 give 5.5 when TextLocPositiveDirection is True and 4.5 when it is False.
        Dim MULT As Double = If(TextLocPositiveDirection, 1, -1) * 0.5   'Offset depending on which position you want the text on the line
        ' ptPlus decides which side of the points TextLoc goes on, but only the XY, YX and YZ/ZY
        ' branches use it; ZX and XZ always add TextLoc. For example, Pt1.Y=3 and TextLoc=2 give
        ' Y=5 with ptPlus 1 and Y=1 with ptPlus -1.
        Dim ptPlus As Integer = If(DimPointPositiveDirection, 1, -1)

        'Get Dimension location
        Select Case DimPlane
            ' Select Case compares DimPlane with each predefined plane. If none matches, DimLoc
            ' keeps the Point3D created above and the plane is used as passed in.
            Case Plane.XY
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                ' The text moves off Pt1 along Y by TextLoc on the ptPlus side, and keeps Pt1's Z.
                DimLoc = New Point3D(DimValue, Pt1.Y + TextLoc * ptPlus, Pt1.Z)
                If FlipText Then  'Fixes flipped text
                    If DimPlane = Plane.XY Then
                        ' A half-turn about X turns the plane over so the text is drawn the other
                        ' way up. It must happen before the LinearDim is constructed, because the
                        ' constructor takes the plane.
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    End If
                End If

            Case Plane.YX
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                ' For YX the TextLoc offset goes along X, and Y is the midpoint of both points.
                DimLoc = New Point3D(DimValue + TextLoc * ptPlus, 0.5 * (Pt1.Y + Pt2.Y), Pt1.Z)
                If FlipText Then DimPlane.Rotate(-Math.PI, Vector3D.AxisY)

            Case Plane.YZ, Plane.ZY
                ' For YZ/ZY the measured axis is Z, so the midpoint plus MULT becomes the Z
                ' coordinate and TextLoc offsets Y.
                DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT
                ' IsYZ is read before the quarter-turn, so the flip axis chosen below depends on
                ' the plane as passed in.
                Dim IsYZ As Boolean = (DimPlane = Plane.YZ)
                ' Both YZ and ZY get this quarter-turn about X before any flip is applied.
                DimPlane.Rotate(-Math.PI / 2, Vector3D.AxisX)
                DimLoc = New Point3D(Pt1.X, Pt1.Y + TextLoc * ptPlus, DimValue)
                If FlipText Then  'Fixes flipped text
                    If IsYZ Then
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisZ)
                    End If
                End If

            Case Plane.ZX
                DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT
                ' ZX measures along Z. TextLoc moves the anchor along X without ptPlus.
                DimLoc = New Point3D(Pt1.X + TextLoc, Pt1.Y, DimValue)
                If FlipText Then  'Fixes flipped text
                    If DimPlane = Plane.XZ Then
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    End If
                End If

            Case Plane.XZ
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                ' XZ measures along X, and TextLoc is added to Pt2's Z rather than Pt1's.
                DimLoc = New Point3D(DimValue, Pt1.Y, Pt2.Z + TextLoc)
                If FlipText Then  'Fixes flipped text
                    DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                End If

        End Select

        ' The LinearDim takes the plane as rotated above for its orientation, Pt1 and Pt2 as the
        ' measured span, and DimLoc as the text anchor.
        Dim DimHoriz As New LinearDim(DimPlane, Pt1, Pt2, DimLoc, TextSz)
        ' Both overloads use the same settings: empty prefix and suffix, a fixed alignment value
        ' and arrowheads of 0.5.
        DimHoriz.TextPrefix = ""
        DimHoriz.Alignment = CType(2, Text.alignmentType)
        DimHoriz.TextSuffix = ""
        DimHoriz.ArrowheadSize = 0.5

        ' With a variable name the label reads "name=" followed by the length formatted by
        ' Units.SendStrToForm. With an empty name only the formatted length appears. ShowUnits is
        ' passed through to the formatter in both cases.
        If Variable <> "" Then
            DimHoriz.TextOverride = String.Format("{0}={1}", Variable, Units.SendStrToForm(Len, ShowUnits))
        Else
            DimHoriz.TextOverride = Units.SendStrToForm(Len, ShowUnits)
        End If

        ' Position is handed over last, so it acts on the fully configured entity.
        Entity_ShiftRotate(DimHoriz, Position)

        Return DimHoriz
    End Function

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
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Pt1 As Point3D, ByVal Pt2 As Point3D, ByVal UnitVar As Measurement, ByVal Position As ClsEntityTransformation,
                                            ByVal TextSz As Double, ByVal TextLoc As Double, Optional TextLocPositiveDirection As Boolean = True, Optional DimPointPositiveDirection As Boolean = True, Optional FlipText As Boolean = False,
                                            Optional ShowUnits As Boolean = True) As LinearDim         'Vertical Dimensions for lines, squares etc
        Dim DimValue As Double
        Dim DimLoc As New Point3D

        ' Placement here is identical to the other overload, including the MULT and ptPlus rules;
        ' only the label source differs.
        Dim MULT As Double = If(TextLocPositiveDirection, 1, -1) * 0.5   'Offset depending on which position you want the text on the line
        Dim ptPlus As Integer = If(DimPointPositiveDirection, 1, -1)

        'Get Dimension location
        Select Case DimPlane
            Case Plane.XY
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                DimLoc = New Point3D(DimValue, Pt1.Y + TextLoc * ptPlus, Pt1.Z)
                If FlipText Then  'Fixes flipped text
                    If DimPlane = Plane.XY Then
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    End If
                End If

            Case Plane.YX
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                DimLoc = New Point3D(DimValue + TextLoc * ptPlus, 0.5 * (Pt1.Y + Pt2.Y), Pt1.Z)
                If FlipText Then DimPlane.Rotate(-Math.PI, Vector3D.AxisY)

            Case Plane.YZ, Plane.ZY
                DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT
                Dim IsYZ As Boolean = (DimPlane = Plane.YZ)
                ' The quarter-turn about X for YZ/ZY runs after IsYZ is read, as in the other
                ' overload.
                DimPlane.Rotate(-Math.PI / 2, Vector3D.AxisX)
                DimLoc = New Point3D(Pt1.X, Pt1.Y + TextLoc * ptPlus, DimValue)
                If FlipText Then  'Fixes flipped text
                    If IsYZ Then
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisZ)
                    End If
                End If

            Case Plane.ZX
                DimValue = 0.5 * (Pt1.Z + Pt2.Z) + MULT
                DimLoc = New Point3D(Pt1.X + TextLoc, Pt1.Y, DimValue)
                If FlipText Then  'Fixes flipped text
                    If DimPlane = Plane.XZ Then
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                    Else
                        DimPlane.Rotate(-Math.PI, Vector3D.AxisY)
                    End If
                End If

            Case Plane.XZ
                DimValue = 0.5 * (Pt1.X + Pt2.X) + MULT
                DimLoc = New Point3D(DimValue, Pt1.Y, Pt2.Z + TextLoc)
                If FlipText Then  'Fixes flipped text
                    DimPlane.Rotate(-Math.PI, Vector3D.AxisX)
                End If

        End Select

        Dim DimHoriz As New LinearDim(DimPlane, Pt1, Pt2, DimLoc, TextSz)
        DimHoriz.TextPrefix = ""
        DimHoriz.Alignment = CType(2, Text.alignmentType)
        DimHoriz.TextSuffix = ""
        DimHoriz.ArrowheadSize = 0.5

        ' The label comes from the Measurement: its Parameter, passed through
        ' RemoveSubscriptsSuperscripts, is joined to DisplayUnit with "=". An empty Parameter
        ' leaves only DisplayUnit.
        If UnitVar.Parameter <> "" Then
            DimHoriz.TextOverride = String.Format("{0}={1}", UnitVar.Parameter.RemoveSubscriptsSuperscripts, UnitVar.DisplayUnit)
        Else
            DimHoriz.TextOverride = UnitVar.DisplayUnit
        End If

        ' Position is applied after the label and styling are set.
        Entity_ShiftRotate(DimHoriz, Position)

        Return DimHoriz
    End Function

End Class
