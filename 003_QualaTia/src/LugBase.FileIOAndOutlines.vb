' Builds the drawing geometry and file I/O for a lug plate. Everything is placed in a frame whose
' origin is the hole center: the lug base lies at y = -(L1+L2), the base's left edge at x = -W1/2
' - W2, and the plate faces at z = ±T/2. Entities and Entities_Dimension collect labelled part
' entities and dimension groups at HoleCenterPoint. The FileIO* routines pass each parameter
' through LineIO under a prefixed key. The Calculated region derives outline curves, the hole
' circle and weld sweep paths and profiles from the same L1, L2, W1, W2, T, Twa and stiffener
' sizes.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase

#Region "Methods"

    ''' <summary>
    ''' Gathers the display entities for the whole lug, all placed at HoleCenterPoint, with each
    ''' group added under its own label. Rotation_Angle is passed on only to the shackle group.
    ''' </summary>
    Public Overridable Function Entities(ByVal X As Double,
                                          ByVal Y As Double,
                                          ByVal Z As Double,
                                          ByVal rX As Double,
                                          ByVal rY As Double,
                                          ByVal rZ As Double,
                                          ByVal Rotation_Angle As Double,
                                          ByVal Rotation_Vector As Vector3D,
                                          ByVal Rotation_Pt As Point3D,
                                          ByVal LugShiftRotate As ClsEntityTransformation,
                                          ByVal Chg_vpLug As ClsEntityChange_Collection,
                                          ByVal TextSize As Double,
                                          ByVal IsLiftSys As Boolean,
                                          Optional ByVal ShowDimensions As Boolean = True) As EntityList Implements ILugBase.Entities
        Dim pEnts As New EntityList
        ' If any builder throws, the groups added before the failure are still returned, so
        ' callers can get a partial list rather than an exception.
        Try
            'Entities
            pEnts.AddRange(Entities_Lug(HoleCenterPoint), "Lug")
            pEnts.AddRange(Entities_Cheek(HoleCenterPoint), "Cheek Plates")
            ' Weld entities are left out for a bolted lug, because the attachment is then drawn as
            ' bolts instead of welds.
            If Not IsBolt Then pEnts.AddRange(Entities_Welds(HoleCenterPoint), "Welds")
            pEnts.AddRange(Entities_Shackle(HoleCenterPoint, Rotation_Angle), "Shackle")
            Return pEnts

        Catch ex As Exception
            Return pEnts
        End Try
    End Function

    ''' <summary>
    ''' Collects every dimension group in a fixed order. All groups except the bolt group are
    ''' anchored at HoleCenterPoint and use the given transformation. If one group throws, the
    ''' groups already collected are returned and the rest are dropped.
    ''' </summary>
    Public Overridable Function Entities_Dimension(ByVal LugShiftRotate As ClsEntityTransformation,
                                                   ByVal Chg_vpLug As ClsEntityChange_Collection,
                                                   ByVal TextSize As Single) As EntityList
        Dim pEnts As New EntityList

        Try
            pEnts.AddRange(Me.Entities_Dimension_R(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_Dh(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_Cheek(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_W1(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_W2(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_L1(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_L2(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_T(HoleCenterPoint, LugShiftRotate, TextSize))
            pEnts.AddRange(Me.Entities_Dimension_Stiff(HoleCenterPoint, LugShiftRotate, TextSize))
            ' The bolt dimensions take only the text size, with no center point or transformation.
            pEnts.AddRange(Me.Entities_Dimension_Bolts(TextSize))

            Return pEnts
        Catch ex As Exception
            Return pEnts
        End Try

    End Function

    Public Overrides Sub FileIO(ByVal prefix As String) Implements ILugBase.FileIO
    End Sub

    ''' <summary>
    ''' Moves the shared lug parameters through LineIO. Each key is the prefix joined directly to
    ''' the field name, and the second argument is the default value in inches or a plain value.
    ''' Bolt fields and the IsFP flag are handled only when their visibility flags are set, so a
    ''' hidden group keeps whatever values it already has.
    ''' </summary>
    Public Sub FileIOGeneral(ByVal prefix As String)
        Me.Radius.Inches.LineIO(prefix & "R", 2)
        Me.Dh.Inches.LineIO(prefix & "Dh", 1.5)
        Me.T.Inches.LineIO(prefix & "T", 0.5)
        Me.Twa.Inches.LineIO(prefix & "Twa", 0.125)
        If Me.IsBoltVisible Then
            Me.IsBolt.All.LineIO(prefix & "IsBolt", False)
            Me.Nrow.All.LineIO(prefix & "Nrow", 2)
            Me.Ncol.All.LineIO(prefix & "Ncol", 2)
            Me.Srow.Inches.LineIO(prefix & "Srow", 3.0)
            Me.Scol.Inches.LineIO(prefix & "Scol", 3.0)
            Me.Erow.Inches.LineIO(prefix & "Erow", 0)
            Me.Ecol.Inches.LineIO(prefix & "Ecol", 0)
            Me.Dbh.Inches.LineIO(prefix & "Dbh", 1.0625)
            Me.Db.Inches.LineIO(prefix & "Db", 1.0)
            Me.IsSlip.All.LineIO(prefix & "IsSlip", False)
            ' The bolt material adds ".Bolts." between the prefix and its own keys, which keeps
            ' those keys apart from the lug's directly joined names.
            Me.BoltMaterial.FileIO(prefix & ".Bolts.")
        End If
        If Me.IsFPVisible Then
            Me.IsFP.All.LineIO(prefix & "IsFP", False)
        End If
        ' The cheek plate and attachment plate handle their own keys under the same prefix.
        Me.CheekPlate.FileIO(prefix)
        Me.AttachPlate.FileIO(prefix)
    End Sub

    ''' <summary>
    ''' Dimensions for a lug set perpendicular to its attachment plate: the shared L1, L2, W1 and W2
    ''' keys plus the stiffener set. The defaults are L1 = 8, L2 = 4, W1 = 5 and W2 = 0 inches.
    ''' </summary>
    Public Sub FileIOLugPltPer(ByVal prefix As String)
        Me.L1.Inches.LineIO(prefix & "L1", 8.0)
        Me.L2.Inches.LineIO(prefix & "L2", 4.0)
        Me.W1.Inches.LineIO(prefix & "W1", 5.0)
        Me.W2.Inches.LineIO(prefix & "W2", 0)
        Me.Stiffeners.FileIO(prefix)
    End Sub

    ''' <summary>
    ''' Parallel-plate variant: the same four size keys plus Hl, the distance from the hole center
    ''' down to the top of the attached region.
    ''' </summary>
    Public Sub FileIOLugPltPar(ByVal prefix As String)
        Me.L1.Inches.LineIO(prefix & "L1", 8.0)
        Me.L2.Inches.LineIO(prefix & "L2", 4.0)
        Me.W1.Inches.LineIO(prefix & "W1", 5.0)
        Me.W2.Inches.LineIO(prefix & "W2", 0)
        Me.Hl.Inches.LineIO(prefix & "Hl", 6.0)
        ' The weld arrangement is stored through its backing field and defaults to "Vertical
        ' Sides", which Welds_PltPar reads as a single vertical weld.
        ValretroFileIO.LineIO(prefix & "Nw", _Nw, "Vertical Sides")
    End Sub

    ''' <summary>
    ''' Plain inches version of LugWidthAtHole. Each side width is asked for with a fresh empty
    ''' Length argument.
    ''' </summary>
    Public Function WidthAtHoleValue() As Double
        Return WidthLeft(New Units.Length()).Inches + WidthRight(New Units.Length()).Inches
    End Function

    ''' <summary>
    ''' Wraps the same left-plus-right sum in a Length object. The object's description shows the
    ''' two side values, so a report can show how the total was formed.
    ''' </summary>
    Private Function LugWidthAtHole() As Units.Length Implements ILugBase.LugWidthAtHole
        Dim pW1 = WidthLeft(New Units.Length())
        Dim pW2 = WidthRight(New Units.Length())
        Return New Units.Length(Me,
                                Symbol:=Html.Subscript("W", "hole"),
                                description:=$"Lug Width at Hole: {pW1}+{pW2}",
                                parameter:=NameOf(LugWidthAtHole)
            ) With {.SetDefaultValue = Units.Length.From.Inches(pW1.Inches + pW2.Inches)}
    End Function


    ''' <summary> Lug Distance from pole to vertical lug edge. </summary>
    Public Function Be() As Units.Length Implements ILugBase.Be
        ' Edge distance is taken from the narrower side. For example, a left width of 3, a right
        ' width of 2.5 and Dh = 1.5 give 2.5 - 0.75 = 1.75 in.
        Be = New Units.Length(Me, Symbol:=Html.Subscript("b", "e"),
                          description:="Hole Edge Distance", parameter:=NameOf(Be)
        ) With {.SetDefaultValue = Units.Length.From.Inches(
                       Math.Min(WidthLeft(New Units.Length()).Inches, WidthRight(New Units.Length()).Inches) - Dh.Inches / 2)}
    End Function

    ''' <summary>
    ''' Returns the chord width that the hole cuts across the plate at a given distance from the
    ''' base, taking the hole center to sit CantileverLength from the base.
    ''' </summary>
    Public Overridable Function HoleWidthAtDist(Dist_From_Base As Double) As Double

        ' Below the hole's near edge the section is solid, so the hole removes no width.
        If Dist_From_Base >= (CantileverLength() - Dh.Inches / 2) Then
            Dim LengthFromHole As Double = CantileverLength() - Dist_From_Base
            ' Chord = 2·sqrt(r² - d²), where d is the distance from the section to the hole
            ' center. For example, Dh = 2, CantileverLength = 10 and distance 9.5 give d = 0.5 and
            ' a chord of 2·sqrt(0.75) ≈ 1.732. A distance beyond the far side of the hole makes r²
            ' - d² negative, and the power then yields NaN.
            HoleWidthAtDist = 2 * (((Dh.Inches / 2) ^ 2 - (LengthFromHole) ^ 2) ^ 0.5)
        Else
            HoleWidthAtDist = 0
        End If
    End Function


    ''' <summary>
    ''' Writes the output text of an earlier load that matches this one, framed by blank lines, so
    ''' identical load cases are not written out again.
    ''' </summary>
    Protected Sub DuplicateLoadFix(ByVal LoadIndex As Integer, ByVal Output As ClsOutput_Collection)
        'LoadIndex is index in Loads array'
        Output.AddBlank()
        Output.Add(Loads.IsPreviousMatchingLoad(LoadIndex).OutputPre)
        Output.AddBlank()
    End Sub

#End Region 'Methods

#Region "Calculated"

    ''' <summary>
    ''' Defaults to True. Derived lug types can override it to skip the stiffener stress check.
    ''' </summary>
    Public Overridable ReadOnly Property CalculateStressInStiffener As Boolean Implements ILugBase.CalculateStressInStiffener
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds the closed lug profile in order: left side up, top arc, right side down, then the
    ''' base back to the start. The tapered sides are lines from the top of the straight part of
    ''' each side, at height L1, that touch a circle of the given Radius around the hole center.
    ''' </summary>
    Public Overridable ReadOnly Property OutlineLug(CenterPoint As Point3D) As List(Of ICurve)
        Get

            Dim Pt(40) As Point3D

            Dim Phi As Double, Theta As Double, Phi_p As Double, Theta_p As Double
            Dim H2 As Double, H3 As Double, H4 As Double
            Dim H2p As Double, H3p As Double, H4p As Double
            Dim Lc As Double, Lp As Double

            ' Lc is the distance from the left side's top point (-W1/2, L1) to the hole center
            ' (W2, L1+L2). Theta = acos(R/Lc) is the angle at the center between that line and the
            ' radius to the tangent point, so Lc must exceed R.
            Lc = (((W1.Inches.Value / 2 + W2.Inches.Value) ^ 2 + L2.Inches.Value ^ 2) ^ 0.5)
            Theta = Math.Acos(Radius.Inches.Value / Lc)
            Phi = Math.Atan(L2.Inches.Value / (W1.Inches.Value / 2 + W2.Inches.Value))
            ' Subtracting the slope angle Phi gives the tangent point's angle above horizontal.
            ' With the defaults (W1 = 5, W2 = 0, L1 = 8, L2 = 4, R = 2): Lc ≈ 4.717, Theta ≈
            ' 64.9°, Phi ≈ 58.0°, H2 ≈ 6.9°. This puts the left tangent point at about (-1.99,
            ' 12.24) from the base center.
            H2 = Theta - Phi
            H3 = L1.Inches + L2.Inches.Value + Radius.Inches.Value * Math.Sin(H2)
            H4 = W2.Inches.Value - Radius.Inches.Value * Math.Cos(H2)

            ' The right side mirrors the left side, but the horizontal distance is W1/2 - W2,
            ' because an offset W2 moves the hole toward the right edge.
            Lp = (((W1.Inches.Value / 2 - W2.Inches.Value) ^ 2 + L2.Inches.Value ^ 2) ^ 0.5)
            Theta_p = Math.Acos(Radius.Inches / Lp)
            Phi_p = Math.Atan(L2.Inches.Value / (W1.Inches.Value / 2 - W2.Inches.Value))
            H2p = Theta_p - Phi_p
            H3p = L1.Inches + L2.Inches.Value + Radius.Inches * Math.Sin(H2p)
            H4p = W2.Inches.Value + Radius.Inches.Value * Math.Cos(H2p)

            ' The base center sits W2 to the left of and L1+L2 below the hole center. Every
            ' outline point below is placed relative to it.
            Dim pCPt As New Point3D(CenterPoint.X - W2.Inches.Value, CenterPoint.Y - L1.Inches.Value - L2.Inches.Value, CenterPoint.Z)

            Pt(0) = RelativePoint(pCPt, -W1.Inches.Value / 2, 0, 0)
            Pt(1) = RelativePoint(pCPt, -W1.Inches.Value / 2, L1.Inches, 0)
            Pt(2) = RelativePoint(pCPt, H4, H3, 0)
            Pt(3) = RelativePoint(pCPt, H4p, H3p, 0)
            Pt(4) = RelativePoint(pCPt, W1.Inches.Value / 2, L1.Inches, 0)
            Pt(5) = RelativePoint(pCPt, W1.Inches.Value / 2, 0, 0)
            Pt(6) = RelativePoint(pCPt, W2.Inches.Value, L1.Inches + L2.Inches.Value, 0)

            OutlineLug = New List(Of ICurve)
            OutlineLug.Clear()
            ' When L1 is zero, Pt(1) and Pt(4) coincide with the base corners. A single line to
            ' the tangent point then avoids a zero-length segment.
            If L1.Inches > 0 Then
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(0), Pt(1)))
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(1), Pt(2)))

            Else
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(0), Pt(2)))
            End If

            ' When the hole diameter 2R matches the base width within 0.01, the top is drawn as a
            ' plain semicircle from 0 to π about the hole center. Otherwise the arc is built from
            ' the hole center and the two tangent points.
            If Radius.Inches.Value > 0 And W1.Inches.Value > 0 And ValretroFunctions.IsMatch(Radius.Inches.Value * 2, W1.Inches.Value, 0.01) Then
                OutlineLug.Add(New devDept.Eyeshot.Entities.Arc(Pt(6), Radius.Inches, 0, Math.PI))
            Else
                OutlineLug.Add(New devDept.Eyeshot.Entities.Arc(Pt(6), Pt(2), Pt(3)))
            End If

            If L1.Inches > 0 Then
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(3), Pt(4)))
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(4), Pt(5)))
            Else
                OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(3), Pt(5)))
            End If

            ' The base line closes the loop back to Pt(0).
            OutlineLug.Add(New devDept.Eyeshot.Entities.Line(Pt(5), Pt(0)))

            Return OutlineLug.With

        End Get
    End Property

    Public Overridable ReadOnly Property HoleOutline(centerPoint As Point3D) As devDept.Eyeshot.Entities.Circle
        Get
            ' A hole diameter of zero or less still yields a circle entity, using a tiny positive
            ' radius instead of zero.
            Return New devDept.Eyeshot.Entities.Circle(centerPoint, If(Dh.Inches > 0, Dh.Inches / 2, 0.0000001))
        End Get
    End Property

    ''' <summary>
    ''' Gives the triangular fillet cross-section of the cheek plate weld: a right triangle with
    ''' both legs of length Twc, starting at the cheek edge Dc/2 above the hole center. It returns
    ''' Nothing when the cheek is not valid or has no weld size.
    ''' </summary>
    Public ReadOnly Property CheekWeldPath(CenterPoint As Point3D) As List(Of ICurve)
        Get
            Dim pWeldPath As List(Of ICurve) = Nothing
            If IsCheekValid() AndAlso CheekPlate.Twc.Inches > 0 Then
                Dim Pt(3) As Point3D
                Pt(1) = RelativePoint(CenterPoint, 0, CheekPlate.Dc.Inches / 2, 0)
                Pt(2) = RelativePoint(Pt(1), 0, 0, CheekPlate.Twc.Inches)
                Pt(3) = RelativePoint(Pt(1), 0, CheekPlate.Twc.Inches, 0)
                pWeldPath = New List(Of ICurve)
                pWeldPath.Add(New devDept.Eyeshot.Entities.Line(Pt(1), Pt(2)))
                pWeldPath.Add(New devDept.Eyeshot.Entities.Line(Pt(2), Pt(3)))
                pWeldPath.Add(New devDept.Eyeshot.Entities.Line(Pt(3), Pt(1)))
            End If
            Return pWeldPath
        End Get
    End Property

    Public Overridable ReadOnly Property AttachmentDiameter As Double
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Weld sweeps for the perpendicular attachment. Each sweep pairs a path along a joint with a
    ''' triangular profile whose legs are Twa, and names the joint it belongs to.
    ''' </summary>
    Public ReadOnly Property Welds_PltPer(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Dim pSweeps As New ClsSweep_Collection

            Dim pLugPath As New ClsLineClosedLoop
            ' The lug weld runs the full base width W1 along the front face (z = +T/2), starting
            ' from the base's left corner.
            pLugPath.Add(CenterPoint, -W1.Inches.Value / 2 - W2.Inches.Value, -L1.Inches.Value - L2.Inches.Value, T.Inches / 2)
            pLugPath.AddRelativeToLast(W1.Inches.Value, 0, 0)
            Dim pLugProfile As New ClsLineClosedLoop
            ' The profile rises Twa up the plate face and then goes out Twa in z, forming the
            ' fillet triangle between the plate face and the base plane.
            pLugProfile.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, T.Inches / 2)
            pLugProfile.AddRelativeToLast(0, Twa.Inches, 0)
            pLugProfile.AddRelativeToLast(0, -Twa.Inches, Twa.Inches)
            pSweeps.Add(New ClsSweep("Lug", pLugPath.ListICurve, pLugProfile.ListICurve, Nothing, New List(Of Plane) From {Plane.XY}))

            ' Stiffener welds exist only when the stiffener set is valid. The stiffener lies just
            ' outside the lug's left edge, spanning Ws in z.
            If Stiffeners.IsStiffValid Then
                Dim pInsidePath As New ClsLineClosedLoop
                pInsidePath.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, -T.Inches / 2)
                ' The inside weld runs from the lug's back face (z = -T/2) out to the stiffener
                ' edge at z = -Ws/2, along the stiffener face that touches the lug edge.
                pInsidePath.AddRelativeToLast(0, 0, -Ws.Inches / 2 + T.Inches / 2)
                Dim pInsideProfile As New ClsLineClosedLoop
                pInsideProfile.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, -T.Inches / 2)
                pInsideProfile.AddRelativeToLast(Twa.Inches, 0, 0)
                pInsideProfile.AddRelativeToLast(-Twa.Inches, Twa.Inches, 0)
                pSweeps.Add(New ClsSweep("InsideStiff", pInsidePath.ListICurve, pInsideProfile.ListICurve, Nothing, New List(Of Plane) From {Plane.XY, PlaneLugCenter}))
            End If

            If Stiffeners.IsStiffValid Then
                Dim pOutsidePath As New ClsLineClosedLoop
                ' The outside weld sits on the stiffener's far face, Ts further left, and covers
                ' the full stiffener width from -Ws/2 to +Ws/2.
                pOutsidePath.Add(CenterPoint, -W1.Inches / 2 - W2.Inches - Ts.Inches, -L1.Inches - L2.Inches, -Ws.Inches / 2)
                pOutsidePath.AddRelativeToLast(0, 0, Ws.Inches)
                Dim pOutsideProfile As New ClsLineClosedLoop
                pOutsideProfile.Add(CenterPoint, -W1.Inches / 2 - W2.Inches - Ts.Inches, -L1.Inches - L2.Inches, -Ws.Inches / 2)
                pOutsideProfile.AddRelativeToLast(-Twa.Inches, 0, 0)
                pOutsideProfile.AddRelativeToLast(+Twa.Inches, Twa.Inches, 0)
                pSweeps.Add(New ClsSweep("OutsideStiff", pOutsidePath.ListICurve, pOutsideProfile.ListICurve, Nothing, New List(Of Plane) From {PlaneLugCenter}))
            End If

            Return pSweeps
        End Get
    End Property

    ''' <summary>
    ''' Weld sweeps for the parallel attachment, chosen by the Nw setting. Any text not listed in
    ''' the three checks yields an empty collection.
    ''' </summary>
    Public ReadOnly Property Welds_PltPar(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Dim pSweeps As New ClsSweep_Collection

            ' "Vertical Sides", "Vertical Sides & Bottom" and "All Sides" add the vertical weld
            ' along the left edge.
            If Nw.In({"Vertical Sides", "Vertical Sides & Bottom", "All Sides"}) Then
                Dim pVertPath As New ClsLineClosedLoop
                pVertPath.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -Hl.Inches, -T.Inches / 2)
                ' The vertical weld runs from y = -Hl down to the base at y = -(L1+L2), a length
                ' of L1 + L2 - Hl.
                pVertPath.AddRelativeToLast(0, -(L1.Inches + L2.Inches - Hl.Inches), 0)
                Dim pVertProfile As New ClsLineClosedLoop
                pVertProfile.Add(CenterPoint, -W1.Inches.Value / 2 - W2.Inches.Value, -Hl.Inches.Value, -T.Inches / 2)
                pVertProfile.AddRelativeToLast(-Twa.Inches, 0, 0)
                pVertProfile.AddRelativeToLast(Twa.Inches, 0, Twa.Inches)
                pSweeps.Add(New ClsSweep("Verticals", pVertPath.ListICurve, pVertProfile.ListICurve, Nothing, New List(Of Plane) From {PlaneLugCenter}))
            End If

            ' The bottom weld runs the width W1 along the base. It is added for "All Sides",
            ' "Vertical Sides & Bottom" and "Horizontal Sides".
            If Nw.In({"All Sides", "Vertical Sides & Bottom", "Horizontal Sides"}) Then
                Dim pBottomPath As New ClsLineClosedLoop
                pBottomPath.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, -T.Inches / 2)
                pBottomPath.AddRelativeToLast(W1.Inches, 0, 0)
                Dim pBottomProfile As New ClsLineClosedLoop
                pBottomProfile.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, -T.Inches / 2)
                pBottomProfile.AddRelativeToLast(0, 0, Twa.Inches)
                pBottomProfile.AddRelativeToLast(0, -Twa.Inches, -Twa.Inches)
                pSweeps.Add(New ClsSweep("Bottom", pBottomPath.ListICurve, pBottomProfile.ListICurve, Nothing, Nothing))
            End If

            ' The top weld runs W1 across at y = -Hl and is added only for "All Sides" and
            ' "Horizontal Sides".
            If Nw.In({"All Sides", "Horizontal Sides"}) Then
                Dim pTopPath As New ClsLineClosedLoop
                pTopPath.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -Hl.Inches, -T.Inches / 2)
                pTopPath.AddRelativeToLast(W1.Inches, 0, 0)
                Dim pTopProfile As New ClsLineClosedLoop
                pTopProfile.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -Hl.Inches, -T.Inches / 2)
                pTopProfile.AddRelativeToLast(0, 0, -Twa.Inches)
                pTopProfile.AddRelativeToLast(0, Twa.Inches, Twa.Inches)
                pSweeps.Add(New ClsSweep("Top", pTopPath.ListICurve, pTopProfile.ListICurve, Nothing, Nothing))
            End If

            Return pSweeps
        End Get
    End Property

    ''' <summary>
    ''' Side outline of the stiffener plate: the face Ts left of the lug edge, from y = -L2 down L1
    ''' to the base and across the width Ws in z. It returns Nothing when there is no valid
    ''' stiffener or L1 is not positive.
    ''' </summary>
    Public Overridable ReadOnly Property OutlineStiffener(CenterPoint As Point3D) As List(Of ICurve)
        Get
            If Stiffeners.IsStiffValid AndAlso L1.Inches > 0 Then
                Dim pLoop As New ClsLineClosedLoop
                pLoop.Add(CenterPoint, -W1.Inches / 2 - W2.Inches - Ts.Inches, -L2.Inches, -Ws.Inches / 2)
                pLoop.AddRelativeToLast(0, -L1.Inches, 0)
                pLoop.AddRelativeToLast(0, 0, Ws.Inches)
                pLoop.AddRelativeToLast(0, L1.Inches, 0)
                Return pLoop.ListICurve
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default load point: a single point at the origin, which is the hole center in this frame.
    ''' </summary>
    Public Overridable ReadOnly Property LoadPoints As IEnumerable(Of Point3D) Implements ILugBase.LoadPoints
        Get
            Return New List(Of Point3D) From {New Point3D(0, 0, 0)}
        End Get
    End Property

    ''' <summary>
    ''' Defaults to the zero vector. Derived types can override it to give an offset to a cylinder
    ''' centerline.
    ''' </summary>
    Public Overridable ReadOnly Property VectorOriginToCylinderCenterline As Vector3D Implements ILugBase.VectorOriginToCylinderCenterline
        Get
            Return New Vector3D()
        End Get
    End Property
#End Region 'Calculated
End Class
