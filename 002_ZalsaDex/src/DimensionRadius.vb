' Builds an Eyeshot RadialDim for a circle of radius Rad about Ctr, labelled as the variable name,
' "=", and the formatted radius. The leader point starts at the centre and is pushed out along an
' axis that depends on the plane. That axis is first rotated by DimAngle degrees about the plane
' normal. It is then scaled either to a small fraction of the radius or far enough out to fit the
' label.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DimensionRadius

    ''' <summary>
    ''' Creates and returns a RadialDim. 
    ''' </summary>
    ''' <param name="DimPlane"></param>
    ''' <param name="Ctr"></param>
    ''' <param name="Rad"></param>
    ''' <param name="Units"></param>
    ''' <param name="Variable"></param>
    ''' <param name="TextInside"></param>
    ''' <param name="DimAngle"></param>
    ''' <param name="Position"></param>
    ''' <param name="TextSz"></param>
    ''' <param name="TextLoc"></param>
    ''' <returns></returns>
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Ctr As Point3D, ByVal Rad As Double, ByVal Units As ClsUnit, ByVal Variable As String, ByVal TextInside As Boolean,
                                            ByVal DimAngle As Double, ByVal Position As ClsEntityTransformation, ByVal TextSz As Double, ByVal TextLoc As Double) As RadialDim
        Dim normalVector, startVector, ShiftVectorRoC As Vector3D

        ' XY pushes along X and rotates about Z, YZ pushes along Z and rotates about X, and every
        ' other plane pushes along Z and rotates about Y.
        If DimPlane = Plane.XY Then
            startVector = Vector3D.AxisY
            ShiftVectorRoC = Vector3D.AxisX
            normalVector = Vector3D.AxisZ
        ElseIf DimPlane = Plane.YZ Then
            startVector = Vector3D.AxisY
            ShiftVectorRoC = Vector3D.AxisZ
            normalVector = Vector3D.AxisX
        Else
            startVector = Vector3D.AxisX
            ShiftVectorRoC = Vector3D.AxisZ
            normalVector = Vector3D.AxisY
        End If

        ''''Use for Leaders
        Dim RadPoint As New Circle(DimPlane, Ctr, Rad)
        ' This is a new point built from Ctr's coordinates, so translating it leaves Ctr itself
        ' unchanged.
        Dim leaderPt As New Point3D(Ctr.X, Ctr.Y, Ctr.Z)
        Dim ShiftRoC As Vector3D = ShiftVectorRoC
        ' DimAngle is in degrees and is converted to radians here. For example, 90 in XY turns the
        ' X shift direction onto Y.
        ShiftRoC.TransformBy(New Rotation(DimAngle * (Math.PI / 180), normalVector))

        If TextInside Then
            ShiftRoC.TransformBy(New Scaling(0.01 * Rad))
        Else
            ' With text outside, the distance grows with the label length. For example, TextLoc=2,
            ' TextSz=1 and Variable "R" give 2+1*(1+1)=4.
            ShiftRoC.TransformBy(New Scaling(TextLoc + TextSz * (Len(Variable) + 1)))
        End If

        leaderPt.TransformBy(New devDept.Geometry.Translation(ShiftRoC))

        Dim RoCDim As New RadialDim(RadPoint, leaderPt, TextSz) With {
        .TextOverride = String.Format("{0}={1}", Variable, Units.SendStrToForm(Rad, True)),
        .ArrowheadSize = 0.5
        }

        Entity_ShiftRotate(RoCDim, Position)

        Return RoCDim

    End Function

End Class
