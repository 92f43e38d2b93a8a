' Holds what one diameter dimension on a circle needs and turns it into an Eyeshot DiametricDim
' entity on demand. The constructor turns a polar placement (a distance and an angle in degrees
' from the center, in the chosen principal plane) into the text point and may flip the plane.
' AddToViewport then builds a circle from the stored plane, center and diameter, attaches the
' dimension and adds it to the Design on the named layer.
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities

<Serializable>
Public Class ClsDiametricDim
    Inherits Object

    Private Property Dim_Plane As Plane
    Private Property Center_Pt As Point3D
    Private Property Diameter As Double
    Private Property Dim_Pt As Point3D
    Private Property Text_String As String
    Private Property Text_Size As Single
    Private Property LayerName As String
    Private Property Rotation_Vector As Vector3D
    Private Property Rotation_Angle As Single

    Public Sub New(ByVal _Dim_Plane As Plane, ByVal _Center_Pt As Point3D,
                   ByVal _Diameter As Double, ByVal Dim_Radius As Double, ByVal Dim_Ang As Double,
                   ByVal _Text_String As String, ByVal _LayerName As String, Optional ByVal _Text_Size As Single = 0.25,
                   Optional ByVal Flip_DimPlane As Boolean = False)


        Dim P3D As Point3D
        Dim DimAng_Rad As Double

        Dim_Plane = _Dim_Plane
        Center_Pt = _Center_Pt
        Diameter = _Diameter

        ' Only XY, YZ and ZX are handled, and any other plane leaves Dim_Pt unset. In XY with
        ' center (1,1,0), Dim_Radius 2 and Dim_Ang 90, Dim_Pt is (1,3,0).
        Select Case Dim_Plane
            Case Plane.XY
                DimAng_Rad = DegToRad(Dim_Ang)
                P3D = New Point3D(_Center_Pt.X + Dim_Radius * Math.Cos(DimAng_Rad), _Center_Pt.Y + Dim_Radius * Math.Sin(DimAng_Rad), _Center_Pt.Z)
                Dim_Pt = P3D
                ' A half turn about X takes the XY normal from +Z to -Z, so the dimension is seen
                ' from the other side.
                If Flip_DimPlane = True Then _Dim_Plane.Rotate(Math.PI, Vector3D.AxisX)
            Case Plane.YZ
                DimAng_Rad = DegToRad(Dim_Ang)
                ' In YZ the cosine term moves along Y and the sine term along Z.
                P3D = New Point3D(_Center_Pt.X, _Center_Pt.Y + Dim_Radius * Math.Cos(DimAng_Rad), _Center_Pt.Z + Dim_Radius * Math.Sin(DimAng_Rad))
                Dim_Pt = P3D
                If Flip_DimPlane = True Then _Dim_Plane.Rotate(Math.PI, Vector3D.AxisY)
            Case Plane.ZX
                DimAng_Rad = DegToRad(Dim_Ang)
                P3D = New Point3D(_Center_Pt.X + Dim_Radius * Math.Cos(DimAng_Rad), _Center_Pt.Y, _Center_Pt.Z + Dim_Radius * Math.Sin(DimAng_Rad))
                Dim_Pt = P3D
                If Flip_DimPlane = True Then _Dim_Plane.Rotate(Math.PI, Vector3D.AxisX)
        End Select


        Text_String = _Text_String
        Text_Size = _Text_Size
        LayerName = _LayerName

        Rotation_Vector = Vector3D.AxisY
        Rotation_Angle = 0.0

    End Sub

    Public Sub AddToViewport(ByVal vpd As Design)

        ' A zero or negative diameter gives no circle, so nothing is added.
        If Me.Diameter <= 0 Then
            Exit Sub
        End If

        Try
            'Diametric Dim
            Dim CircleDim As New Entities.Circle(Dim_Plane, Center_Pt, Diameter / 2)
            ' Text_Size sets both the text height and the arrowhead size, and TextOverride shows
            ' Text_String in place of the measured value.
            Dim DiametricDimension As New DiametricDim(CircleDim, Dim_Pt, Text_Size) With {.ArrowheadSize = Text_Size, .TextOverride = Text_String}

            If Rotation_Angle > 0.0 Then
                DiametricDimension.Rotate(Rotation_Angle, Rotation_Vector)
            End If

            vpd.Entities.Add(DiametricDimension, LayerName)

        Catch ex As Exception

        End Try

    End Sub

End Class
