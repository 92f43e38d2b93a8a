' Holds the data for a linear dimension in plain properties and builds the matching Eyeshot
' LinearDim in a design when asked. The constructor turns the dimension plane so its axis follows
' the line between the two extension points. Shift moves the stored points, and AddToViewport
' creates the entity and adds it to a layer. ClsLinearDimCollection applies one shift to every
' item.
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports System.Xml.Serialization

<Serializable()>
Public Class ClsLinearDimCollection
    Inherits List(Of ClsLinearDim)

    Public Sub Shift(ByVal Shift_X As Double, ByVal Shift_Y As Double, ByVal Shift_Z As Double)
        For Each item As ClsLinearDim In Me
            item.Shift(Shift_X, Shift_Y, Shift_Z)
        Next
    End Sub


End Class

<Serializable()>
Public Class ClsLinearDim

    Private Property Dim_Plane As Plane
    Private Property Ext_Pt1 As Point3D
    Private Property Ext_Pt2 As Point3D
    Private Property Dim_Pt As Point3D
    Private Property Text_String As String
    Private Property Text_Size As Double
    Private Property LayerName As String

    Private Property Rotation_Vector As Vector3D
    Private Property Rotation_Angle As Double

    Public Sub New()


    End Sub
    ''' <summary>
    ''' When unit testing is active the constructor returns before storing anything, so every
    ''' property stays unset. Text_Size defaults to 0.25.
    ''' </summary>
    Public Sub New(ByVal _Dim_Plane As Plane, ByVal _Ext_Pt1 As Point3D, ByVal _Ext_Pt2 As Point3D, _
                   ByVal _Dim_Pt As Point3D, ByVal _Text_String As String, ByVal _LayerName As String, _
                   Optional _Text_Size As Double = 0.25)
        If GlobalInfo.UnitTestingActive Then Exit Sub

        Dim_Plane = _Dim_Plane
        Ext_Pt1 = _Ext_Pt1
        Ext_Pt2 = _Ext_Pt2
        Dim_Pt = _Dim_Pt
        Text_String = _Text_String
        Text_Size = _Text_Size
        LayerName = _LayerName
        Rotation_Vector = Vector3D.AxisY
        Rotation_Angle = 0

        ' On a main plane, the angle of the line between the extension points rotates the plane
        ' about that plane's normal axis. Example on XY: points (0,0) and (2,2) give Atan(1), a
        ' quarter of pi. A vertical pair divides by zero and gives pi/2, while equal points give
        ' 0/0, which is NaN, and leave the plane unturned. Any other plane is left unturned.
        If Dim_Plane = Plane.XY Then
            Dim TempAngle As Double = Math.Atan(((_Ext_Pt2.Y - _Ext_Pt1.Y) / (_Ext_Pt2.X - _Ext_Pt1.X)))
            If Not Double.IsNaN(TempAngle) Then Dim_Plane.Rotate(TempAngle, Vector3D.AxisZ)
        ElseIf Dim_Plane = Plane.YZ Then
            Dim TempAngle As Double = Math.Atan(((_Ext_Pt2.Z - _Ext_Pt1.Z) / (_Ext_Pt2.Y - _Ext_Pt1.Y)))
            If Not Double.IsNaN(TempAngle) Then Dim_Plane.Rotate(TempAngle, Vector3D.AxisX)
        ElseIf Dim_Plane = Plane.ZX Then
            Dim TempAngle As Double = Math.Atan(((_Ext_Pt2.Z - _Ext_Pt1.Z) / (_Ext_Pt2.X - _Ext_Pt1.X)))
            If Not Double.IsNaN(TempAngle) Then Dim_Plane.Rotate(TempAngle, Vector3D.AxisY)
        End If
    End Sub

    ''' <summary>
    ''' Only the three points move; the plane stays as it was built.
    ''' </summary>
    Public Sub Shift(ByVal Shift_X As Double, ByVal Shift_Y As Double, ByVal Shift_Z As Double)
        Ext_Pt1.X += Shift_X : Ext_Pt1.Y += Shift_Y : Ext_Pt1.Z += Shift_Z
        Ext_Pt2.X += Shift_X : Ext_Pt2.Y += Shift_Y : Ext_Pt2.Z += Shift_Z
        Dim_Pt.X += Shift_X : Dim_Pt.Y += Shift_Y : Dim_Pt.Z += Shift_Z
    End Sub
    Public Sub AddToViewport(ByVal vpd As devDept.Eyeshot.Control.Design, Optional Layer_Override As String = Nothing)
        Try

            ' A zero size, as left by the parameterless constructor, falls back to 0.25.
            If Text_Size.IsZero(0.0001) Then Text_Size = 0.25

            Dim NewLinearDim As New LinearDim(Dim_Plane, Ext_Pt1, Ext_Pt2, Dim_Pt, Text_Size) With {.TextOverride = PublicUnits.Unit.Length.In_mm.SendStrToForm(Text_String, True, False)}

            With NewLinearDim

                ' Rotation applies only for a positive angle; the constructor sets the angle to 0.
                If Rotation_Angle > 0 Then .Rotate(Rotation_Angle, Rotation_Vector)

                ' Layer_Override, when given, replaces the stored layer name.
                vpd.Entities.Add(NewLinearDim, If(Layer_Override Is Nothing, LayerName, Layer_Override))
            End With

        Catch ex As Exception
        End Try

    End Sub



End Class
