Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DimensionDiameter
    ''' <summary>
    ''' DimAngle is measured in DimPlane from VecX and rotated about the plane normal VecZ. Any
    ''' plane other than XY or YZ uses the X axis as its vertical and the Z axis as its horizontal.
    ''' </summary>
    Public Function Create(DimPlane As Plane, Ctr As Point3D, Dia As Double, Units As ClsUnit, Variable As String, TextInside As Boolean, DimAngle As Double, Position As ClsEntityTransformation, TextSz As Double, TextLoc As Double) As DiametricDim
        Dim XAxis = Vector3D.AxisX
        Dim YAxis = Vector3D.AxisY
        Dim ZAxis = Vector3D.AxisZ
        Dim VecX, VecY, VecZ As Vector3D
        If DimPlane = Plane.XY Then
            VecY = YAxis
            VecX = XAxis
            VecZ = ZAxis
        ElseIf DimPlane = Plane.YZ Then
            VecY = YAxis
            VecX = ZAxis
            VecZ = XAxis
        Else
            VecY = XAxis
            VecX = ZAxis
            VecZ = YAxis
        End If

        ' A zero or negative diameter gets a 1e-7 radius, so the circle is never degenerate.
        Dim c1 As New Circle(DimPlane, Ctr, If(Dia > 0, Dia / 2.0, 0.0000001))
        Dim Pt As Point3D = CType(Ctr.Clone, Point3D)
        Dim V As Vector3D = VecX
        Dim Rt As New Rotation(DimAngle * (Math.PI / 180), VecZ)
        V.TransformBy(Rt)
        ' Inside text sits at 1% of the radius from the centre. Outside text sits TextLoc plus
        ' TextSz per character of Variable plus one from the centre: TextLoc 2, TextSz 0.5 and "D"
        ' give 2 + 0.5 × 2 = 3.
        If TextInside Then
            V.TransformBy(New Scaling(0.01 * Dia / 2.0))
        Else
            V.TransformBy(New Scaling(TextLoc + TextSz * (Len(Variable) + 1)))
        End If
        Pt.TransformBy(New Translation(V))
        Dim dd As DiametricDim = Nothing
        If c1 IsNot Nothing Then
            dd = New DiametricDim(c1, Pt, TextSz) With {
                .TextOverride = $"{Variable} = {Units.SendStrToForm(Dia, True, False)}",
                .Alignment = CType(9, devDept.Eyeshot.Entities.Text.alignmentType),
                .ArrowheadSize = 0.5
            }
            ' The finished dimension is moved by Position after its text is set, so all geometry
            ' above is built in local coordinates.
            EntityShiftRotate.Entity_ShiftRotate(dd, Position)
        End If
        Return dd
    End Function
End Class
