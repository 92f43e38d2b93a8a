' Loads a table of shackle dimensions from an embedded XML resource, picks a shackle entry by
' capacity and model, and builds an Eyeshot solid model of it. The shared constructor parses the
' table once. The shared entry collection stays empty until FindShackle first fills it from the
' table. Entities_Shackle draws in a local frame, with X along the pin and Y up through the bow.
' It then moves all four solids to RefPt through one combined transformation.
Imports devDept
Imports ZalsaDex

<Serializable> Public Class ClsShackleData
    Private Shared Property Shackle_DT As New DataTable
    Private Shared Property ShackleData As ClsShackleEntryCollection

    ''' <summary>
    ''' Runs once before the class is first used; only the first table in the resource is kept, and
    ''' it is given a fixed name.
    ''' </summary>
    Shared Sub New()
        Dim ds As New DataSet
        ds.ReadXml(New IO.StringReader(My.Resources.Shackle_Data))
        Shackle_DT = ds.Tables(0)
        Shackle_DT.TableName = "Shackle_Data"
        ShackleData = New ClsShackleEntryCollection
    End Sub

    ''' <summary>
    ''' Clears the shared collection and refills it from every row; a missing or non-numeric value
    ''' in a numeric column makes CDbl throw.
    ''' </summary>
    Private Sub GetDataTable()
        ShackleData.Clear()
        For i = 0 To Shackle_DT.Rows.Count - 1
            Dim DTrow As DataRow = Shackle_DT.Rows(i)
            Dim Cap As String = CStr(DTrow("Capacity"))
            ' Keeps the text before the first T, so "12 Tons" becomes "12 " with a trailing space;
            ' the numeric capacity is read separately from capacity_tons.
            If Cap.Contains("Ton") Then Cap = Cap.Split("T"c)(0)
            Dim Model As String = CStr(DTrow("Model"))
            Dim Size As String = CStr(DTrow("Size"))
            Dim Description As String = CStr(DTrow("Description"))
            Dim JawWidth As Double = CDbl(DTrow("Jaw_Width"))
            Dim InsideDia As Double = CDbl(DTrow("Inside_Dia"))
            Dim InsideDepth As Double = CDbl(DTrow("Inside_Depth"))
            Dim ShackleDia As Double = CDbl(DTrow("shackle_dia"))
            Dim BossSize As Double = CDbl(DTrow("boss_size"))
            Dim Fillet As Double = CDbl(DTrow("fillet_rad"))
            Dim PinShoulderDia As Double = CDbl(DTrow("pin_shoulder_dia"))
            Dim PinShoulder As Double = CDbl(DTrow("pin_shoulder"))
            Dim PinLength As Double = CDbl(DTrow("pin_length"))
            Dim PinHoleSize As Double = CDbl(DTrow("pin_holesize"))
            Dim PinSize As Double = CDbl(DTrow("pin_size"))
            Dim PinheadFillet As Double = CDbl(DTrow("pinhead_fillet"))
            Dim ClevisPinLength As Double = CDbl(DTrow("clevis_pin_length"))
            Dim dblCap As Double = CDbl(DTrow("capacity_tons"))
            ShackleData.Add(Cap, Model, Size, Description, JawWidth, InsideDia, InsideDepth, ShackleDia, BossSize, Fillet,
                                PinShoulderDia, PinShoulder, PinLength, PinHoleSize, PinSize, PinheadFillet, ClevisPinLength, dblCap)
            DTrow = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Returns the first entry whose capacity is within 0.01 of Cap and whose model equals Model.
    ''' Val reads Cap after "Tons" is removed, so "8.5 Tons" gives 8.5, and a Nothing Cap leaves the
    ''' value at 0.
    ''' </summary>
    Public Function FindShackle(Cap As String, Model As String) As ClsShackleEntry
        Dim Retval As New ClsShackleEntry
        If ShackleData.Count = 0 Then GetDataTable()
        Dim dblCap As Double
        If Cap IsNot Nothing Then dblCap = Val(Cap.Replace("Tons", "").Trim)
        For i = 0 To ShackleData.Count - 1
            Dim EntryLoop As ClsShackleEntry = ShackleData.Item(i)
            If EntryLoop IsNot Nothing Then
                If dblCap.IsEqual(EntryLoop.CapacityTons, 0.01) And Model = EntryLoop.Model Then
                    Retval = EntryLoop
                    Exit For
                End If
            End If
        Next
        ' If nothing matched, Retval is still the freshly made entry, whose Cap is tested for
        ' Nothing, and the first loaded entry is returned as a default.
        If Retval.Cap Is Nothing Then Retval = ShackleData.Item(0)
        Return Retval
    End Function
    ''' <summary>
    ''' Returns Nothing when the section radius is zero and an empty list if any step throws, so
    ''' callers must handle both results.
    ''' </summary>
    Public Function Entities_Shackle(RefPt As Geometry.Point3D, PinVector As Geometry.Vector3D, VerticalVector As Geometry.Vector3D,
                            ShackleSelected As ClsShackleEntry, Optional Angle_to_Pin As Double = 0, Optional ByRef Rad_To_Inside_Surf As Double = 0) As Eyeshot.EntityList
        Dim Retval As New Eyeshot.EntityList
        Try
            Dim RShackle As Double = ShackleSelected.ShackleDia
            Dim ShackleDia As Double = 2 * RShackle
            Dim JawWidth = ShackleSelected.JawWidth
            Dim InsideDepth = ShackleSelected.InsideDepth
            Dim InsideDia = ShackleSelected.InsideDia
            Dim BossSize = ShackleSelected.BossSize
            Dim PinSize = ShackleSelected.PinSize
            Dim Vpt(20) As Geometry.Point3D
            If RShackle.IsZero Then Return Nothing
            ' YLevel is the vertical gap between the shoulder-arc centre Vpt(7) and the crown-arc
            ' centre Vpt(9). With it, the centres lie InsideDia/2 + ShackleDia apart and the two
            ' arcs are tangent. For example, InsideDia 4, RShackle 0.5 and JawWidth 2 give
            ' sqrt(3^2 - 2^2) = 2.236. If InsideDia is below JawWidth, the square is negative and
            ' the result is NaN.
            Dim YLevel As Double = (InsideDia / 2 + 2 * RShackle) ^ 2 - (JawWidth / 2 + ShackleDia) ^ 2
            YLevel = Math.Pow(YLevel, 0.5)
            Dim YThickness As Double = InsideDepth - (InsideDia / 2 + YLevel)
            ' Jb is the angle of the line joining the two arc centres; Ja and Jc place the tangent
            ' point Vpt(2) on that line, ShackleDia from Vpt(7).
            Dim Jb = Math.Atan(YLevel / (JawWidth / 2 + ShackleDia))
            Dim Jc As Double = ShackleDia * Math.Sin(Jb)
            Dim Ja As Double = ShackleDia - Math.Cos(Jb) * ShackleDia

            Dim Ov As New Geometry.Point3D(0, 0, 0)
            Dim AxisX = Geometry.Vector3D.Cross(PinVector, VerticalVector)
            Dim PinTransf As New Geometry.Transformation
            PinTransf.Translation(New Geometry.Vector3D(RefPt.X, RefPt.Y, RefPt.Z))
            ' Sends local X to PinVector, Y to VerticalVector and Z to their cross product;
            ' PinTransf then moves the result to RefPt.
            Dim Transf1 As New Geometry.Transformation(New Geometry.Point3D(0, 0, 0), PinVector, VerticalVector, AxisX)
            Dim Transf = PinTransf * Transf1

            Dim OuterCurves As New List(Of Eyeshot.Entities.ICurve)
            ' The bow rail goes up the left leg at x = -JawWidth/2, round the shoulder arc and the
            ' crown arc through (0, InsideDepth), then down the mirrored right side.
            Vpt(0) = Eyeshot_Methods.RelativePoint(Ov, -JawWidth / 2, 0, 0)
            Vpt(1) = Eyeshot_Methods.RelativePoint(Ov, -JawWidth / 2, YThickness, 0)
            Vpt(2) = Eyeshot_Methods.RelativePoint(Ov, -JawWidth / 2 - Ja, YThickness + Jc, 0)
            Vpt(3) = Eyeshot_Methods.RelativePoint(Ov, 0, InsideDepth, 0)
            Vpt(4) = Eyeshot_Methods.RelativePoint(Ov, JawWidth / 2 + Ja, YThickness + Jc, 0)
            Vpt(5) = Eyeshot_Methods.RelativePoint(Ov, JawWidth / 2, YThickness, 0)
            Vpt(6) = Eyeshot_Methods.RelativePoint(Ov, JawWidth / 2, 0, 0)
            Vpt(7) = Eyeshot_Methods.RelativePoint(Ov, -JawWidth / 2 - ShackleDia, YThickness, 0)
            Vpt(8) = Eyeshot_Methods.RelativePoint(Ov, JawWidth / 2 + ShackleDia, YThickness, 0)
            Vpt(9) = Eyeshot_Methods.RelativePoint(Ov, 0, InsideDepth - InsideDia / 2, 0)
            Vpt(10) = Eyeshot_Methods.RelativePoint(Ov, -JawWidth / 2 - RShackle, 0, 0)
            Vpt(11) = Eyeshot_Methods.RelativePoint(Vpt(10), 1, 0, 0)
            With OuterCurves
                .Clear()
                .Add(New Eyeshot.Entities.Line(Vpt(0), Vpt(1)))
                .Add(New Eyeshot.Entities.Arc(Vpt(7), Vpt(1), Vpt(2)))
                .Add(New Eyeshot.Entities.Arc(Vpt(9), Vpt(2), Vpt(3)))
                .Add(New Eyeshot.Entities.Arc(Vpt(9), Vpt(3), Vpt(4)))
                .Add(New Eyeshot.Entities.Arc(Vpt(8), Vpt(4), Vpt(5)))
                .Add(New Eyeshot.Entities.Line(Vpt(5), Vpt(6)))
            End With

            Dim CompCrv1 As New Eyeshot.Entities.CompositeCurve(OuterCurves)
            ' The section circle is centred RShackle outside the start of the rail and turned a
            ' quarter turn about X, so it stands across the first, vertical segment.
            Dim Cir As New Eyeshot.Entities.Circle(Vpt(10), RShackle)
            Cir.Rotate(Math.PI / 2, Geometry.Vector3D.AxisX, Vpt(10))
            Dim CompCrv2 As New Eyeshot.Entities.CompositeCurve(Cir)
            Dim Reg As New Eyeshot.Entities.Region(CompCrv2)
            Dim Sld1 = Eyeshot.Entities.Solid.Sweep(CompCrv1, Reg, 0.01, Eyeshot.Entities.sweepMethodType.RightSideFrame, True)
            Sld1.TransformBy(Transf)
            Retval.Add(Sld1)

            ' The boss profile is a strip RShackle wide, running from the pin bore radius
            ' PinSize/2 up to BossSize/2, capped by a half circle of radius RShackle/2. Revolving
            ' it about X through Vpt(10) gives a ring with a rounded rim.
            Vpt(12) = Eyeshot_Methods.RelativePoint(Vpt(10), -RShackle, PinSize / 2, 0)
            Vpt(13) = Eyeshot_Methods.RelativePoint(Vpt(12), RShackle, 0, 0)
            Vpt(14) = Eyeshot_Methods.RelativePoint(Vpt(13), 0, BossSize / 2 - PinSize / 2, 0)
            Vpt(15) = Eyeshot_Methods.RelativePoint(Vpt(14), -RShackle, 0, 0)
            Vpt(16) = Eyeshot_Methods.RelativePoint(Vpt(15), RShackle / 2, 0, 0)
            Vpt(17) = Vpt(10)
            Vpt(18) = Eyeshot_Methods.RelativePoint(Vpt(10), -RShackle, 0, 0)

            Dim Crvs1 As New List(Of Eyeshot.Entities.ICurve) From {
                New Eyeshot.Entities.Line(Vpt(12), Vpt(13)),
                New Eyeshot.Entities.Line(Vpt(13), Vpt(14)),
                New Eyeshot.Entities.Arc(Vpt(16), RShackle / 2, 0, Math.PI),
               New Eyeshot.Entities.Line(Vpt(15), Vpt(12))}
            Dim CompCrv = New Eyeshot.Entities.CompositeCurve(Crvs1)
            Dim Reg1 = New Eyeshot.Entities.Region(CompCrv)
            Dim Sld2 = Reg1.RevolveAsSolid(0, 2 * Math.PI, Geometry.Vector3D.AxisX, Vpt(17))

            Dim Sld3 = CType(Sld2.Clone, Eyeshot.Entities.Solid)
            ' Copy for the opposite jaw, offset JawWidth + 2 * RShackle along local X before both take
            ' Transf.
            Sld3.Translate(JawWidth + 2 * RShackle, 0, 0)
            Sld2.TransformBy(Transf)
            Sld3.TransformBy(Transf)
            Retval.Add(Sld2)
            Retval.Add(Sld3)

            ' The pin is extruded 2*RShackle + JawWidth along -Z, then turned a quarter turn about
            ' Y so its length lies along local X.
            Dim CircPin = New Eyeshot.Entities.Circle(Vpt(18), PinSize / 2)
            Dim PinCopy = New Eyeshot.Entities.Region(CircPin).ExtrudeAsSolid(New Geometry.Vector3D(0, 0, -2 * RShackle - JawWidth), 0.01)
            PinCopy.Rotate(-Math.PI / 2, Geometry.Vector3D.AxisY, Vpt(18))
            PinCopy.TransformBy(Transf)
            Retval.Add(PinCopy)

            ' Casts a 100-unit ray at Angle_to_Pin radians from the local origin and returns,
            ' through the ByRef argument, the u value of its first hit on the bow rail. If the ray
            ' misses, Intpts(0) throws and the method returns an empty list.
            If Angle_to_Pin > 0 Then
                Dim LineInside As Eyeshot.Entities.ICurve
                LineInside = New Eyeshot.Entities.Line(Ov, New Geometry.Point3D(100 * Math.Cos(Angle_to_Pin), 100 * Math.Sin(Angle_to_Pin), 0))
                Dim Intpts = CompCrv1.IntersectWith(LineInside)
                Rad_To_Inside_Surf = CType(Intpts(0), Geometry.InterPoint).u
            End If
        Catch ex As Exception
            Return New Eyeshot.EntityList
        End Try
        Return Retval
    End Function
End Class
