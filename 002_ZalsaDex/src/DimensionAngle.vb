Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Public Class DimensionAngle

    ''' <summary>
    ''' Creates and returns an AngularDim.
    ''' </summary>
    ''' <param name="DimPlane"></param>
    ''' <param name="Pt1"></param>
    ''' <param name="Pt2"></param>
    ''' <param name="Angle"></param>
    ''' <param name="Units"></param>
    ''' <param name="Variable"></param>
    ''' <param name="Position"></param>
    ''' <param name="TextSz"></param>
    ''' <returns></returns>
    Public Overloads Shared Function Create(ByVal DimPlane As Plane, ByVal Pt1 As Point3D, ByVal Pt2 As Point3D, ByVal Angle As Double, ByVal Units As ClsUnit, ByVal Variable As String, ByVal Position As ClsEntityTransformation, ByVal TextSz As Double) As AngularDim
        ' DimLoc is the midpoint of Pt1 and Pt2; for example, (0,0,0) and (4,2,0) give (2,1,0).
        Dim DimLoc As Point3D = New Point3D(0.5 * (Pt1.X + Pt2.X), 0.5 * (Pt1.Y + Pt2.Y), 0.5 * (Pt1.Z + Pt2.Z))
        Dim APL As New AngularDim(DimPlane, Pt1, Pt2, DimLoc, TextSz)
        ' This label puts spaces around "=", unlike the linear and radial dimensions.
        APL.TextOverride = String.Format("{0} = {1}", Variable, Units.SendStrToForm(Angle))

        APL.Alignment = CType(10, Text.alignmentType)

        APL.ArrowheadSize = 0.5

        ' Position is applied last, after the text and arrowheads are set.
        Entity_ShiftRotate(APL, Position)

        Return APL
    End Function

End Class
