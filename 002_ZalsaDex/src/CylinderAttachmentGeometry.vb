<Serializable>
Partial Public Class CylinderAttachmentGeometry
    ''' <summary>
    ''' Fixed by the constructor; it chooses which calculation fills the derived points.
    ''' </summary>
    Private IsTangential As Boolean
    Public Angle, AngleInside, AngleOutside As Units.Angular
    Public Radius, X, XInside, XOffset, XOutside, Y, YInside, YOutside As Units.Length
    Sub New()
    End Sub
    ''' <summary>
    ''' All derived angles and coordinates are computed here. The parameterless constructor leaves
    ''' them unset.
    ''' </summary>
    Sub New(_Angle As Units.Angular, _XOffset As Units.Length, _Radius As Units.Length, _IsTangential As Boolean)
        Angle = _Angle
        XOffset = _XOffset
        Radius = _Radius
        IsTangential = _IsTangential
        If IsTangential Then
            CalculateTangential()
        Else
            CalculateRadial()
        End If
    End Sub
    ''' <summary>
    ''' The point lies on the circle with Angle measured from the Y axis. The offset moves it
    ''' horizontally, and each shifted X is projected back onto the circle. X/R is clamped to [-1,
    ''' 1], so an offset beyond the radius gives ±90°. For example, R = 10, Angle 30° and offset 2
    ''' give X = 5, XOutside = 7, AngleOutside = asin(0.7) ≈ 44.4° and YOutside ≈ 7.14.
    ''' </summary>
    Private Sub CalculateTangential()
        X = Units.Length.From.Inches(Radius.Inches * Math.Sin(CDbl(Angle.Radians)))
        XOutside = Units.Length.From.Inches(X.Inches + XOffset.Inches)
        XInside = Units.Length.From.Inches(X.Inches - XOffset.Inches)
        Y = Units.Length.From.Inches(Radius.Inches * Math.Cos(CDbl(Angle.Radians)))
        AngleOutside = Units.Angular.From.Radians(Math.Asin(Math.Max(-1.0, Math.Min(1.0, XOutside.Inches / Radius.Inches))))
        AngleInside = Units.Angular.From.Radians(Math.Asin(Math.Max(-1.0, Math.Min(1.0, XInside.Inches / Radius.Inches))))
        YOutside = Units.Length.From.Inches(Radius.Inches * Math.Cos(CDbl(AngleOutside.Radians)))
        YInside = Units.Length.From.Inches(Radius.Inches * Math.Cos(CDbl(AngleInside.Radians)))
    End Sub
    ''' <summary>
    ''' The offset runs perpendicular to the radius, along (cos, -sin), so the inside and outside
    ''' points stay off the circle. Their angles come from atan(X/Y). For example, Angle 0 gives
    ''' XOutside = offset, YOutside = R and AngleOutside = atan(offset/R).
    ''' </summary>
    Private Sub CalculateRadial()
        X = Units.Length.From.Inches(Radius.Inches * Math.Sin(CDbl(Angle.Radians)))
        XOutside = Units.Length.From.Inches(X.Inches + XOffset.Inches * Math.Cos(CDbl(Angle.Radians)))
        XInside = Units.Length.From.Inches(X.Inches - XOffset.Inches * Math.Cos(CDbl(Angle.Radians)))
        Y = Units.Length.From.Inches(Radius.Inches * Math.Cos(CDbl(Angle.Radians)))
        YOutside = Units.Length.From.Inches(Y.Inches - XOffset.Inches * Math.Sin(CDbl(Angle.Radians)))
        YInside = Units.Length.From.Inches(Y.Inches + XOffset.Inches * Math.Sin(CDbl(Angle.Radians)))
        AngleOutside = Units.Angular.From.Radians(Math.Atan(XOutside.Inches / YOutside.Inches))
        AngleInside = Units.Angular.From.Radians(Math.Atan(XInside.Inches / YInside.Inches))
        ' atan is negative when X and Y have opposite signs, for example past 90° where Y turns
        ' negative. Such results are raised by 180 degrees.
        If AngleOutside.Degrees < 0 Then AngleOutside.Degrees.Value += 180
        If AngleInside.Degrees < 0 Then AngleInside.Degrees.Value += 180
    End Sub
End Class
