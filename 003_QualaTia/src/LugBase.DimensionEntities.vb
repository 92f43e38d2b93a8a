' Builds the drawing dimensions for a lug from its size properties, one function per dimension
' group. Each function starts a fresh EntityList, computes anchor points by offsetting the given
' CenterPoint with values read through .Inches, and adds horizontal, vertical or diameter
' dimension entities on the "Dimensions" layer. Most functions pass the caller's LugShiftRotate
' through to the dimension. Entities_Dimension_Bolts instead takes no center point, works from the
' origin and passes Nothing, so it relies on the bolt corner points already being in those
' coordinates. Functions whose condition fails return an empty list, so callers can merge results
' without checking.
Imports System.Xml.Serialization
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports DocumentFormat.OpenXml
Imports ZalsaDex.MoveTempSave
Imports ZalsaDex.PublicUnits
Imports ObjectsLib = ZalsaDex.ObjectsLib

Imports ZalsaDex.Converter.FootExtension
Imports ZalsaDex.Converter
Imports ZalsaDex.OpenXmlWriteExtension
Imports ZalsaDex.Units
Imports ZalsaDex
Imports ZalsaDex.OpenXmlExt

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput, ILugBase, IShackle
#Region "Properties --- L1 Dimension"
    ''' <summary>
    ''' Dimensions the span from the lug's left outer edge to CenterPoint. With W1=4 and W2=1, Pp
    ''' sits 3 to the left of the center and the value is 3. The label is empty, and L2 + 1.5*Radius
    ''' is passed after TextSize.
    ''' </summary>
    Public Function Entities_Dimension_W2(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        ' W2 values within 0.01 of zero produce no dimension and an empty list.
        If Not W2.Inches.IsEqual(0, 1 / 100) Then
            Dim Tpoint As New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z)
            Dim Pp As New Point3D(CenterPoint.X - W2.Inches - (W1.Inches / 2), CenterPoint.Y, CenterPoint.Z)
            ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, Pp, Tpoint, W2.Inches + W1.Inches / 2, PublicUnits.Unit.Length.In_mm, "", LugShiftRotate, TextSize, (L2.Inches + (Radius.Inches * 1.5)), False), "Dimensions")
        End If
        Return ListOfEnt
    End Function

    Public Function Entities_Dimension_L1(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        ' Both points share the X offset W1/2+W2+Ts left of center, so the vertical dimension
        ' spans exactly L1, from Y-L2 down to Y-L2-L1.
        Dim Tpoint As Point3D = New Point3D(CenterPoint.X - (W1.Inches / 2) - W2.Inches - Ts.Inches, CenterPoint.Y - L2.Inches, CenterPoint.Z)
        Dim Pp As Point3D = New Point3D(CenterPoint.X - (W1.Inches / 2) - W2.Inches - Ts.Inches, CenterPoint.Y - L2.Inches - L1.Inches, CenterPoint.Z)
        ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, Tpoint, Pp, L1.Inches, PublicUnits.Unit.Length.In_mm, "L1", LugShiftRotate, TextSize, -2 * (W1.Inches / 2), True), "Dimensions")
        Return ListOfEnt
    End Function

    ''' <summary>
    ''' Measures L2 from CenterPoint down to the top of the L1 span. The end point reuses the same
    ''' left offset as the L1 dimension, so the two stack in one column.
    ''' </summary>
    Public Function Entities_Dimension_L2(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        Dim Tpoint As Point3D = New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z)
        Dim Pp As Point3D = New Point3D(CenterPoint.X - ((W1.Inches / 2) + W2.Inches + Ts.Inches), CenterPoint.Y - L2.Inches, CenterPoint.Z)
        ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, Tpoint, Pp, L2.Inches, PublicUnits.Unit.Length.In_mm, "L2", LugShiftRotate, TextSize, -2.25 * (W1.Inches / 2), True), "Dimensions")
        Return ListOfEnt
    End Function

    ''' <summary>
    ''' Vertical dimension of Hl from CenterPoint to a point Hl below it.
    ''' </summary>
    Public Function Entities_Dimension_Hl(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        Dim Tpoint As Point3D = New Point3D(CenterPoint.X, CenterPoint.Y, CenterPoint.Z)

        ' The end point lies right of center by W1/2-W2, which is negative when W2 exceeds W1/2.
        Dim Pp As Point3D = New Point3D(CenterPoint.X + ((W1.Inches / 2) - W2.Inches), CenterPoint.Y - Hl.Inches, CenterPoint.Z)
        ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, Tpoint, Pp, Hl.Inches, PublicUnits.Unit.Length.In_mm, "Hl", LugShiftRotate, TextSize, -3.75 * (W1.Inches / 2), True), "Dimensions")
        Return ListOfEnt
    End Function

    ''' <summary>
    ''' Returns an empty list unless IsStiff is set and StiffType exactly matches one of the two
    ''' strings below; any other text adds nothing.
    ''' </summary>
    Public Function Entities_Dimension_Stiff(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        If IsStiff Then
            ' Case comparison is an ordinary string match, so spelling and capitalisation must
            ' match exactly.
            Select Case Stiffeners.StiffType
                Case "Partial Stiffeners"
                    Dim Pp As Point3D = New Point3D(CenterPoint.X + (W1.Inches / 2) - W2.Inches, CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    Dim PPTs As Point3D = New Point3D(CenterPoint.X + (W1.Inches / 2) - W2.Inches + Ts.Inches, CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    'dimension for Ts
                    ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, PPTs, Pp, Ts.Inches, PublicUnits.Unit.Length.In_mm, "Ts", LugShiftRotate, TextSize, (L1.Inches + L2.Inches) * 0.25, True, True, False, True), "Dimensions")

                    'dimension for Ws
                    Dim PPMs As Point3D = New Point3D(CenterPoint.X + (W1.Inches / 2) + W2.Inches + Ts.Inches, CenterPoint.Y - (L1.Inches + L2.Inches + Rt.Inches), CenterPoint.Z - Ws.Inches / 2)
                    ' The Ws dimension lies in the YZ plane, spanning Z from -Ws/2 to +Ws/2 at a
                    ' depth of L1+L2+Rt below center.
                    Dim PPMs2 As Point3D = New Point3D(CenterPoint.X + (W1.Inches / 2) + W2.Inches + Ts.Inches, CenterPoint.Y - (L1.Inches + L2.Inches + Rt.Inches), CenterPoint.Z + Ws.Inches / 2)
                    ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.YZ, PPMs, PPMs2, Ws.Inches, PublicUnits.Unit.Length.In_mm, "Ws", LugShiftRotate, TextSize, L1.Inches * 3, False, False, False, True), "Dimensions")
                Case "Stiffening Rings"
                    ' The Tsl dimension sits on the left side at X-(W1/2+W2), extending a further
                    ' Tsl outward at the L2 level.
                    Dim Pp As Point3D = New Point3D(CenterPoint.X - ((W1.Inches / 2) + W2.Inches), CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    Dim PPT As Point3D = New Point3D(CenterPoint.X - ((W1.Inches / 2) + W2.Inches + Tsl.Inches), CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, Pp, PPT, Tsl.Inches, PublicUnits.Unit.Length.In_mm, "Tsl", LugShiftRotate, TextSize, L2.Inches * 0.25, False, True, False, True), "Dimensions")

                    ' Mirrors the Tsl case on the right side with Tsu.
                    Dim Pp3 As Point3D = New Point3D(CenterPoint.X + ((W1.Inches / 2) + W2.Inches), CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    Dim PPT2 As Point3D = New Point3D(CenterPoint.X + ((W1.Inches / 2) + W2.Inches + Tsu.Inches), CenterPoint.Y - L2.Inches, CenterPoint.Z)
                    ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, Pp3, PPT2, Tsu.Inches, PublicUnits.Unit.Length.In_mm, "Tsu", LugShiftRotate, TextSize, L2.Inches * 0.25, True, True, False, True), "Dimensions")
                    ' Dsl is dimensioned only when nonzero. It runs downward from the bottom of
                    ' the L1 span (Y-L2-L1) at the outer face of the left ring.
                    If Dsl.Inches.IsNotZero Then
                        Dim Pp2 As Point3D = New Point3D(CenterPoint.X - ((W1.Inches / 2) + W2.Inches + Tsl.Inches), CenterPoint.Y - (L2.Inches + L1.Inches), CenterPoint.Z)
                        Dim Ppb2 As Point3D = New Point3D(CenterPoint.X - ((W1.Inches / 2) + W2.Inches + Tsl.Inches), CenterPoint.Y - (L2.Inches + L1.Inches + Dsl.Inches), CenterPoint.Z)
                        ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, Pp2, Ppb2, Dsl.Inches, PublicUnits.Unit.Length.In_mm, "Dsl", LugShiftRotate, TextSize, -2 * (W1.Inches / 2), False, True), "Dimensions")
                    End If
            End Select
        End If 'IsStiff
        Return ListOfEnt
    End Function

    ''' <summary>
    ''' Unlike the other functions, this one uses the origin, not a center point, and passes Nothing
    ''' as the transformation, so the results are not shifted or rotated here.
    ''' </summary>
    Public Function Entities_Dimension_Bolts(TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        If IsBolted Then
            ' Eccentricity
            Dim DimensionHeight As Double = -(L1.Inches + L2.Inches - Hl.Inches)
            Dim PT1 As New Point3D(-W1.Inches.Value / 2 - W2.Inches.Value, -(L1.Inches + L2.Inches), 0) ' end of beam, no shift
            ' PT2 is the bottom bolt of the left column: BoltUpperLeft moved down (Nrow-1)*Srow.
            ' For Nrow=3 and Srow=2 that is 4 lower.
            Dim PT2 As Point3D = BoltUpperLeft.AddRelative(0, -(Nrow.Value - 1) * Srow.Inches, 0)
            ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, PT1, PT2, CSng(PT2.X - PT1.X), PublicUnits.Unit.Length.In_mm, "EDl", Nothing, TextSize, DimensionHeight * 0.3, False, True), "Dimensions")
            ' Right side
            Dim PT1A As New Point3D(W1.Inches / 2 - W2.Inches, -(L1.Inches + L2.Inches), 0) ' end of beam, no shift
            Dim PT2A As Point3D = BoltLowerRight
            ' EDr's value is PT1A.X - PT2A.X, the gap from the lower-right bolt to the right edge
            ' point at W1/2-W2.
            ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, PT1A, PT2A, CSng(PT1A.X - PT2A.X), PublicUnits.Unit.Length.In_mm, "EDr", Nothing, TextSize, DimensionHeight * 0.3, True, True), "Dimensions")

            ' The column spacing is dimensioned only for three or more columns.
            If Ncol.Value > 2 Then
                Dim PT3 As Point3D = PT2.AddRelative(Scol.Inches, 0, 0)
                ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.XY, PT2, PT3, CSng(PT3.X - PT2.X), PublicUnits.Unit.Length.In_mm, "Scol", Nothing, TextSize, DimensionHeight * 1, False, True), "Dimensions")
            End If
            Dim PT5 As New Point3D(W1.Inches / 2 - W2.Inches, -(L1.Inches + L2.Inches), 0) ' end of beam, no shift
            ' PT5 is the same point as PT1A, so EDb measures vertically from that bottom-right
            ' corner to BoltLowerRight.
            ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, PT5, PT2A, CSng(PT2A.Y - PT5.Y), PublicUnits.Unit.Length.In_mm, "EDb", Nothing, TextSize, 1 * W1.Inches, False, True), "Dimensions")
            'height of EDt keeps the dimension clear of the outside wall
            Dim PT7 As Point3D = PT5.AddRelative(0, L1.Inches + L2.Inches - Hl.Inches, 0)
            ' PT6 is the upper-right bolt, reached by moving BoltUpperLeft (Ncol-1)*Scol to the
            ' right.
            Dim PT6 As Point3D = BoltUpperLeft.AddRelative((Ncol.Value - 1) * Scol.Inches, 0, 0)
            ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, PT7, PT6, CSng(PT7.Y - PT6.Y), PublicUnits.Unit.Length.In_mm, "EDt", Nothing, TextSize, 0.5 * W1.Inches, True, True), "Dimensions")

            ' Row spacing is shown only when there are more than two rows. It is measured from PT6
            ' down one Srow.
            If Nrow.Value > 2 Then
                Dim PT8 As Point3D = PT6.AddRelative(0, -Srow.Inches, 0)
                ListOfEnt.Add(ZalsaDex.DimensionVertical.Create(Plane.XY, PT8, PT6, Srow.Inches, PublicUnits.Unit.Length.In_mm, "Srow", Nothing, TextSize, 1 * W1.Inches, True, True), "Dimensions")
            End If

            ' The hole diameter is anchored at PT5, pushed along Z by Tc + T/2.
            Dim DimensionDiameter As New DimensionDiameter
            ' The dimension is shifted vertically higher than the holes in the lug by a factor of 200(because we do not know DimensionHeight factor is becauseof limitation in the dimension code place 190+ for this)
            ListOfEnt.Add(DimensionDiameter.Create(
                          Plane.XY,
                          PT5.AddRelative(0, 0, Tc.Inches + T.Inches / 2),
                          Db.Inches,
                          PublicUnits.Unit.Length.In_mm,
                          "Db",
                          False,
                          200,
                          Nothing,
                          TextSize,
                          Db.Inches * 5
                          ), "Dimensions")
        End If
        Return ListOfEnt
    End Function

    ''' <summary>
    ''' The base class yields no repad dimensions; being Overridable, a derived class can return its
    ''' own list instead.
    ''' </summary>
    Public Overridable Function Entities_Dimension_Repad(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Return New EntityList
    End Function
#End Region

#Region "Properties --- T Dimension"
    Public Function Entities_Dimension_T(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList()
        ' The T dimension is drawn in the YZ plane at Radius above center, between Z-T/2 and
        ' Z+T/2, so its value equals T.
        Dim Tpoint As Point3D = New Point3D(CenterPoint.X, CenterPoint.Y + Radius.Inches, CenterPoint.Z - (T.Inches / 2))
        Dim Pp As Point3D = New Point3D(CenterPoint.X, CenterPoint.Y + Radius.Inches, CenterPoint.Z + (T.Inches / 2))
        ListOfEnt.Add(ZalsaDex.DimensionHorizontal.Create(Plane.YZ, Tpoint, Pp, T.Inches, PublicUnits.Unit.Length.In_mm, "T", LugShiftRotate, TextSize, 2 * Radius.Inches, True, True), "Dimensions")

        Return ListOfEnt
    End Function
#End Region

#Region "Properties --- Dcyl Dimension"
    ''' <summary>
    ''' Places a single Dcyl diameter dimension in the YZ plane.
    ''' </summary>
    Public Function Entities_Dimension_Dcyl(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim ListOfEnt As New EntityList
        Dim DimensionDiameter As New DimensionDiameter
        ' Cyl_Len is used directly rather than through .Inches; the anchor sits at X + Cyl_Len/2 -
        ' W2, plus 0.01.
        ListOfEnt.Add(DimensionDiameter.Create(Plane.YZ, New Point3D(CenterPoint.X + Cyl_Len / 2 - W2.Inches + 0.01, CenterPoint.Y, CenterPoint.Z),
                                               Dcyl.Inches, PublicUnits.Unit.Length.In_mm, "Dcyl", False, 315, LugShiftRotate, TextSize, 0.25 * Dcyl.Inches), "Dimensions")
        Return ListOfEnt
    End Function
#End Region

End Class
