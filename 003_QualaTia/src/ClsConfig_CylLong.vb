' Defines the lug configuration for a lug welded lengthwise on the outside of a cylinder, either
' alone or as a pair that is radial or tangential, with stiffening rings or partial stiffeners. It
' overrides LugBase members to supply attachment sizes, axes, key images, file keys, 3D entities,
' dimensions, load points, validation and stress checks. User inputs such as L1, Dr, PairAngle and
' PairSpacing feed the private geometry helpers (Rcyl, the pair angles, PairDy/PairDz,
' LugThicknessGeometry), and both the drawing and the checks read those helpers. Drawing parts
' built relative to the hole are raised by YShift so they line up with the lugs. Validate is
' guarded by DisableValidation, DrValue and L1Value update each other through Stiffeners.Ds and
' DsOverride, and the stress checks are cached in _StressChecks.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.Engineering.Metal.AISC
Imports ZalsaDex.Engineering.Metal
Imports ZalsaDex.ClsLugErr
Imports ZalsaDex.ClsWeldParams
Imports ZalsaDex.ClsWeldParams.ClsWeld
Imports ZalsaDex.Engineering.Pressure_Vessels
Imports ZalsaDex.Engineering.Pressure_Vessels.Bednar
Imports ZalsaDex.Engineering.Pressure_Vessels.WRC

<Serializable>
Public Class ClsConfig_CylLong
    Inherits LugBase
    ''' <summary>
    ''' Sets the grid tile, Id, analysis type and cylinder attachment. DisableValidation is cleared
    ''' last, so Validate only does work once the object is fully built.
    ''' </summary>
    Sub New()
        GridSelectItem = New GridSelectImageSettings() With {
                .Text = "Cylinder Longitudinal",
                .ToolTip = "Lug welded onto the Outer Diameter of the cylinder so that the mid-plane of the lug is Parallel with the longitudinal axis of the cylinder. This lug configuration has options for 1 or 2 lugs, and when multiple lugs the lug can be radial or tangential. There are also options for stiffening rings, partial stiffeners.",
                .ImageSource = "/Resources/Config/Lug_Cylinder_Longitudinal.png"
            }
        ' Id is also the FileIO key prefix and is passed to the stiffener set below, so changing
        ' it changes the saved keys.
        Id = "Lug_Cylinder_Longitudinal"
        SoloPostID = 15
        AnalysisType = LugAnalysisTypes.PltPer

        AttachmentType = "Cylinder"
        IsPairVisible = True
        AttachCylinder = New ClsAttachCylinder(True, False)
        Stiffeners = New LugStiffeners.ClsLugStiffeners(Id)

        DisableValidation = False
    End Sub
#Region " Properties "
    ''' <summary>
    ''' True for every stiffener type except "Stiffening Rings". Ring cases are checked instead by
    ''' the ring checks that StressChecks adds.
    ''' </summary>
    Public Overrides ReadOnly Property CalculateStressInStiffener As Boolean
        Get
            With Me
                Return Not Stiffeners.StiffType.In({"Stiffening Rings"})
            End With
        End Get
    End Property
    ''' <summary>
    ''' Hands back LunbracedBacking1 through CopyTo under the key "Lunbraced".
    ''' </summary>
    Public Overrides ReadOnly Property Lunbraced As Units.Length
        Get
            Return LunbracedBacking1.CopyTo(Me, "Lunbraced")
        End Get
    End Property
#End Region
#Region " ReadWriteFile "
    ''' <summary>
    ''' Keys are namespaced as prefix + Id + ".", for example "…Lug_Cylinder_Longitudinal.IsPair".
    ''' The general and PltPer blocks run before this class's own keys, so the key order is the same
    ''' on every call.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        prefix &= Id & "."
        FileIOGeneral(prefix)
        FileIOLugPltPer(prefix)

        With Me
            .IsPair.All.LineIO(prefix & "IsPair", False)
            .IsRadial.All.LineIO(prefix & "IsRadial", False)
            ' PairAngle is stored in degrees, while AllowLocalStressUser below is stored in PSI,
            ' whatever units are shown on screen.
            .PairAngle.Degrees.LineIO(prefix & "PairAngle", 0)

            ' The cylinder attachment writes its own keys under the same prefix.
            .AttachCylinder.FileIO(prefix)

            LineIO(prefix & "LocalStressBasis", .LocalStressBasis, "WRC 537")
            .AllowLocalStressOverride.All.LineIO(prefix & "LocalStressOverride", False)
            .AllowLocalStressUser.PSI.LineIO(prefix & "AllowLocalStressUser", 0)
        End With

    End Sub
#End Region
#Region " KeyImage "
    ''' <summary>
    ''' Builds a pack URI from KeyImage, so every name KeyImage can return needs a matching png in
    ''' Resources/Key Config of the QualaTia assembly.
    ''' </summary>
    Public Overrides ReadOnly Property KeyDiagram() As System.Windows.Media.ImageSource
        Get
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri($"pack://application:,,,/QualaTia;component/Resources/Key Config/{KeyImage}.png"))
        End Get
    End Property
    ''' <summary>
    ''' Picks one of six diagram names. A single lug uses Ring or Partial. A pair adds Radial or
    ''' Tangential. Any stiffener type other than "Stiffening Rings", "None" included, falls to the
    ''' Partial image. For example, a tangential pair with partial stiffeners gives
    ''' "Key_Lug_Cylinder_Longitudinal_Partial_Tangential".
    ''' </summary>
    Public Overrides ReadOnly Property KeyImage As String
        Get
            Dim ImageStr As String
            With Me
                If Not .IsPair Then
                    If Stiffeners.StiffType.In({"Stiffening Rings"}) Then
                        ImageStr = "Key_Lug_Cylinder_Longitudinal_Ring_Single"
                    Else
                        ImageStr = "Key_Lug_Cylinder_Longitudinal_Partial_Single"
                    End If
                Else ' Two lugs
                    ImageStr = If(Stiffeners.StiffType.In({"Stiffening Rings"}),
                        If(.IsRadial, "Key_Lug_Cylinder_Longitudinal_Ring_Radial", "Key_Lug_Cylinder_Longitudinal_Ring_Tangential"),
                        If(.IsRadial, "Key_Lug_Cylinder_Longitudinal_Partial_Radial", "Key_Lug_Cylinder_Longitudinal_Partial_Tangential"))
                End If
            End With
            Return ImageStr
        End Get
    End Property
#End Region
#Region " Attachment Properties "
    ''' <summary>
    ''' Sum of L1 and L2 in inches. For example, L1 4 and L2 2 give 6.
    ''' </summary>
    Public Overrides ReadOnly Property DistHoleToBase As Double
        Get
            With Me
                Return .L1.Inches + .L2.Inches
            End With
        End Get
    End Property
    ''' <summary>
    ''' With a repad the diameter grows by twice Rt. For example, Dcyl 48 and Rt 0.5 give 49;
    ''' without a repad it stays 48.
    ''' </summary>
    Public Overrides ReadOnly Property AttachmentDiameter As Double
        Get
            With Me
                Return If(.IsRepad, .Dcyl.Inches + 2 * .Rt.Inches, .Dcyl.Inches)
            End With
        End Get
    End Property

    ''' <summary>
    ''' Starts on Y and turns about the X (cylinder) axis by PairHalfAngle only for radial pairs,
    ''' matching how Entities_Lugs rotates radial lugs. For example, 30° gives (0, 0.866, 0.5).
    ''' Tangential pairs and single lugs keep plain Y.
    ''' </summary>
    Public Overrides ReadOnly Property AxisAxial As Vector3D
        Get
            With Me
                Dim VectorAxial As Vector3D = Vector3D.AxisY
                If .IsPair And .IsRadial Then
                    VectorAxial = VectorAxial.Rotate(.PairHalfAngle.Radians, Vector3D.AxisX, New Point3D)
                End If
                Return VectorAxial
            End With
        End Get
    End Property
    ''' <summary>
    ''' Turned together with AxisAxial, so the two stay at right angles. For example, Z turned 30°
    ''' about X becomes (0, −0.5, 0.866).
    ''' </summary>
    Public Overrides ReadOnly Property AxisWeak As Vector3D
        Get
            With Me
                Dim VectorWeak As Vector3D = Vector3D.AxisZ
                If .IsPair And .IsRadial Then
                    VectorWeak = VectorWeak.Rotate(.PairHalfAngle.Radians, Vector3D.AxisX, New Point3D)
                End If
                Return VectorWeak
            End With
        End Get
    End Property
    ''' <summary>
    ''' Always X, the axis the cylinder runs along in both the Bednar and WRC setups below.
    ''' </summary>
    Public Overrides ReadOnly Property AxisStrong As Vector3D
        Get
            Return Vector3D.AxisX
        End Get
    End Property
    ''' <summary>
    ''' The cylinder axis is X and the attachment axis is Y for the Bednar local stress method.
    ''' AxisStrong and the drawing use the same frame.
    ''' </summary>
    Private ReadOnly _CylinderAxisBednar As Axes = Axes.X
    Public Overrides ReadOnly Property CylinderAxisBednar As Axes
        Get
            Return _CylinderAxisBednar
        End Get
    End Property
    Private ReadOnly _AttachAxisBednar As Axes = Axes.Y
    Public Overrides ReadOnly Property AttachAxisBednar As Axes
        Get
            Return _AttachAxisBednar
        End Get
    End Property
    Private ReadOnly _CylinderAxisWRC As Axes = Axes.X
    Public Overrides ReadOnly Property CylinderAxisWRC As Axes
        Get
            Return _CylinderAxisWRC
        End Get
    End Property
    ''' <summary>
    ''' Reference label appended to the AttachCirc and AttachLong descriptions, so reports show
    ''' where each factor comes from.
    ''' </summary>
    Private ReadOnly Moss As Object = Html.Subscript($"Moss 3rd ed, {Ref.Fig}5-10")
    ''' <summary>
    ''' Rectangular weld pattern of Rw by Rl, using the attachment's Rwld weld size.
    ''' </summary>
    Public Overrides ReadOnly Property LineModulusRepad As ClsLineModulus
        Get
            Return New ClsLineModulus("Rectangle", Me.Rw, Me.Rl, Me.AttachCylinder.Rwld, Axes.Z, Axes.X, Axes.Y)
        End Get
    End Property
    Public Overrides ReadOnly Property LineModulusAttach As ClsLineModulus
        Get
            Return If(Me.IsStiff,
                   New ClsLineModulus("I Shape Single Flange Welds", Me.Ws, Units.Length.From.Inches(W1.Inches + 2 * Ts.Inches), Me.T, Me.Ts, Me.Twa, Axes.Z, Axes.X, Axes.Y),
                  New ClsLineModulus("Double Vertical", Me.T, Me.W1, Me.Twa, Axes.Z, Axes.X, Axes.Y))
        End Get
    End Property
    ''' <summary>
    ''' Circumferential attachment width Wca. A stiffened single lug or radial pair uses 0.8·Ws (Ws
    ''' 10 gives 8). A stiffened tangential pair uses 0.8 of the arc that the stiffener footprint
    ''' covers on the shell. An unstiffened lug uses 0.6·(T + Twa); for example, T 1 and Twa 0.375
    ''' give 0.825.
    ''' </summary>
    Public Overrides ReadOnly Property AttachCirc As Units.Length
        Get
            With Me
                If .IsStiff Then
                    If .IsPair Then
                        If .IsRadial Then
                            Return New Units.Length(Me, Html.Subscript("W", "ca"), $"0.8•{ .Ws} {Moss}", , , "AttachCirc") With {.SetDefaultValue = Units.Length.From.Inches(0.8 * Me.Ws.Inches)}
                        Else
                            ' Half of Ws is the half-width handed to CylinderAttachmentGeometry,
                            ' which measures the footprint on either side of PairHalfAngle.
                            Dim Wcirc As Units.Length = .Ws.CopyTo(Me, "AttachCirc")
                            Wcirc.Value /= 2
                            Dim attachmentGeometry As New CylinderAttachmentGeometry(PairHalfAngle, Wcirc, Rcyl, True)
                            Dim WcircAttach As Units.Length = .Ws.CopyTo(Me, "AttachCirc")
                            ' Arc length along the shell is Rcyl times the angle between the
                            ' footprint's outside and inside edges. The result is then scaled by
                            ' 0.8 on the next lines.
                            Dim Ws1Circum As Units.Length = New Units.Length(Me, Html.Subscript("W", "s1"), "Circum Width along Cylinder", , , "AttachCirc") With {.SetDefaultValue = Units.Length.From.Inches(Rcyl.Inches * (attachmentGeometry.AngleOutside.Radians - attachmentGeometry.AngleInside.Radians))}
                            WcircAttach.Inches.Value = 0.8 * Ws1Circum.Inches
                            ' EntriesPre puts Ws1Circum into the report ahead of Wca, so the
                            ' intermediate arc length is shown with the result.
                            WcircAttach.EntriesPre = New Entries From {Ws1Circum}
                            WcircAttach.Parameter = Html.Subscript("W", "ca")
                            WcircAttach.Description = $"0.8•{Ws1Circum} {Moss}"
                            Return WcircAttach
                        End If
                    Else
                        Return New Units.Length(Me, Html.Subscript("W", "ca"), $"0.8•{.Ws} {Moss}", , , "AttachCirc") With {.SetDefaultValue = Units.Length.From.Inches(0.8 * Me.Ws.Inches)}
                    End If
                Else
                    ' The lambda reads T and Twa from the object it is given, so the value is
                    ' computed from that instance's current inputs.
                    Return New Units.Length(Me, Html.Subscript("W", "ca"), $"0.6•({.T}+{.Twa}) {Moss}", , , "AttachCirc") With {.BaseOverrideGet = Function(x As ClsConfig_CylLong) 0.6 * (x.T.Inches + x.Twa.Inches)}
                End If
            End With
        End Get
    End Property
    ''' <summary>
    ''' Longitudinal attachment width Wla is W1 plus two Ts when stiffened, or W1 plus two weld legs
    ''' when not. For example, W1 6 and Twa 0.375 give 6.75.
    ''' </summary>
    Public Overrides ReadOnly Property AttachLong As Units.Length
        Get
            With Me
                If .IsStiff Then
                    Return New Units.Length(Me, Html.Subscript("W", "la"), $"{.W1}+2•{.Ts} {Moss}", , , "AttachLong") With {.BaseOverrideGet = Function(x As ClsConfig_CylLong) x.W1.Inches + 2 * x.Ts.Inches}
                Else
                    Return New Units.Length(Me, Html.Subscript("W", "la"), $"{.W1}+2•{.Twa} {Moss}", , , "AttachLong") With {.BaseOverrideGet = Function(x As ClsConfig_CylLong) x.W1.Inches + 2 * x.Twa.Inches}
                End If
            End With
        End Get
    End Property
#End Region
#Region " Lug UI "
    ' Adding "Dr" to Lugs 
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' The standard lug entry list is built from UIEntries_Builder's flags, then Dr is
            ' appended. Dr's own visibility rule hides it unless stiffening rings are chosen.
            Dim EntriesLug As List(Of IEntry) = UIEntries_Builder(True, False, False, False, True, False, True)
            EntriesLug.Add(Dr)
            Return EntriesLug
        End Get
    End Property
#End Region
#Region " Lug EntityList "
    ''' <summary>
    ''' Builds two fillet-weld sweeps along W1, one on each face of the lug (Z = +T/2 and −T/2), at
    ''' depth −(L1 + L2) below CenterPoint, starting at x = −W1/2 − W2. Each profile is a triangle
    ''' with legs Twa. For tangential lugs the two faces meet the curved shell at different heights,
    ''' so the profiles are moved by Y offsets from CylinderAttachmentGeometry. Radial lugs use no
    ''' offset.
    ''' </summary>
    Default Public Overrides ReadOnly Property Welds_Lug(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Dim Welds As New ClsSweep_Collection
            'Weld Connecting Upper Lug to Vessel
            Dim PathWeldUp As New ClsLineClosedLoop
            PathWeldUp.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches, T.Inches / 2)
            PathWeldUp.AddRelativeToLast(W1.Inches, 0, 0)
            Dim attachmentGeometry As New CylinderAttachmentGeometry(LugThicknessGeometry.AngleInside, Twa, Rcyl, IsTangential)
            ' For tangential lugs, the vessel-side corner of the upper profile moves by YInside −
            ' Y of a Twa-wide footprint at the lug's inside angle, so the triangle follows the
            ' shell. For radial lugs it stays 0.
            Dim CutOofDyUp As Double = If(IsRadial, 0, attachmentGeometry.YInside.Inches - attachmentGeometry.Y.Inches)

            Dim PathVesselUp As New ClsLineClosedLoop
            PathVesselUp.Add(CenterPoint, -W1.Inches / 2 - W2.Inches.Value, -L1.Inches - L2.Inches, T.Inches / 2)
            PathVesselUp.AddRelativeToLast(0, Twa.Inches, 0)
            PathVesselUp.AddRelativeToLast(0, -Twa.Inches + CutOofDyUp, Twa.Inches)
            Welds.Add(New ClsSweep("Lug", PathWeldUp.ListICurve, PathVesselUp.ListICurve))
            'Weld Connecting Lower Lug to Vessel
            Dim CutOofDy As Double = If(IsRadial, 0, LugThicknessGeometry.YInside.Inches - LugThicknessGeometry.YOutside.Inches)

            Dim PathWeldUpLo As New ClsLineClosedLoop
            PathWeldUpLo.Add(CenterPoint, -W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches - CutOofDy, -T.Inches / 2)
            PathWeldUpLo.AddRelativeToLast(W1.Inches, 0, 0)
            Dim attachmentGeometry1 As New CylinderAttachmentGeometry(LugThicknessGeometry.AngleOutside, Twa, Rcyl, IsTangential)
            ' Same idea as above, measured at the lug's outside angle. It is subtracted because
            ' this profile's leg points toward −Z.
            Dim CutOofDyVessel As Double = If(IsRadial, 0, attachmentGeometry1.Y.Inches - attachmentGeometry1.YOutside.Inches)

            Dim PathVesselUpLo As New ClsLineClosedLoop
            PathVesselUpLo.Add(CenterPoint, -W1.Inches / 2 - W2.Inches.Value, -L1.Inches - L2.Inches - CutOofDy, -T.Inches / 2)
            PathVesselUpLo.AddRelativeToLast(0, Twa.Inches, 0)
            PathVesselUpLo.AddRelativeToLast(0, -Twa.Inches - CutOofDyVessel, -Twa.Inches)
            Welds.Add(New ClsSweep("Lug", PathWeldUpLo.ListICurve, PathVesselUpLo.ListICurve))
            Return Welds
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty collection when IsFPWeld is set or the stiffeners are not valid. Otherwise
    ''' it welds the inner face of the stiffener (at x = −W1/2 − W2) on both sides of the lug, then
    ''' the outer face (shifted a further Ts). The outer face is called with WeldFac −1, which
    ''' mirrors the profile in X and leaves out the weld running along the stiffener height.
    ''' </summary>
    Public ReadOnly Property Welds_PartialStiffener(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Dim WeldCol As New ClsSweep_Collection
            If IsFPWeld Then Return WeldCol

            With Me
                If .Stiffeners.IsStiffValid Then
                    ' Stiffener width projecting past each lug face. For example, Ws 10 and T 1
                    ' give 4.5 per side.
                    Dim Wt As Units.Length = Units.Length.From.Inches((.Ws.Inches - .T.Inches) / 2)
                    Dim xCoord As Double = -.W1.Inches / 2 - .W2.Inches
                    ' Arc center for the welds along the shell. Entities passes the origin, so
                    ' this point lies on the cylinder axis at xCoord.
                    Dim VectorGripPt As Point3D = Eyeshot_Methods.RelativePoint(CenterPoint, xCoord, 0, 0)
                    ' *******************************************************************
                    '              Inside of Partial Stiffener
                    ' *******************************************************************
                    Dim attachmentGeometry As New CylinderAttachmentGeometry(LugThicknessGeometry.AngleInside, Wt, Rcyl, IsTangential)
                    WeldCol.AddRange(Weld_PartialStiffener_CreateSweep("InsideStiff",
                                                                       xCoord, attachmentGeometry, True, 1.0, VectorGripPt,
                                                                       Plane.XY, Me.PlaneLugCenter))
                    Dim attachmentGeometry1 As New CylinderAttachmentGeometry(LugThicknessGeometry.AngleOutside, Wt, Rcyl, IsTangential)
                    WeldCol.AddRange(Weld_PartialStiffener_CreateSweep("InsideStiff",
                                                                       xCoord, attachmentGeometry1, False, 1.0, VectorGripPt,
                                                                       Plane.XY, Me.PlaneLugCenter))

                    ' *******************************************************************
                    '              OutSide of Partial Stiffener
                    ' *******************************************************************
                    xCoord = -.W1.Inches / 2 - .W2.Inches - .Ts.Inches
                    ' The outer face is measured with half of the whole stiffener width Ws,
                    ' centered on the lug angle. The same footprint is used for both of its welds.
                    Dim attachmentGeometry2 As New CylinderAttachmentGeometry(LugThicknessGeometry.Angle, Units.Length.From.Inches(.Ws.Inches / 2), Rcyl, IsTangential)
                    WeldCol.AddRange(Weld_PartialStiffener_CreateSweep("OutsideStiff",
                                                                       xCoord, attachmentGeometry2, True, -1.0, VectorGripPt,
                                                                       Plane.XY, Me.PlaneLugCenter))
                    WeldCol.AddRange(Weld_PartialStiffener_CreateSweep("OutsideStiff",
                                                                       xCoord, attachmentGeometry2, False, -1.0, VectorGripPt,
                                                                       Plane.XY, Me.PlaneLugCenter))
                End If
            End With
            Return WeldCol
        End Get
    End Property
    ''' <summary>
    ''' First sweep: an arc about centerPoint from the footprint center pt1 to its inside or outside
    ''' edge, traced along the shell with a Twa triangle profile. Second sweep: a straight line from
    ''' pt1 up the stiffener by L1, added only when WeldFac &gt; 0. Points use (Y, −X) of the
    ''' footprint, which places the stiffener on the −Z side.
    ''' </summary>
    Private Function Weld_PartialStiffener_CreateSweep(name As String, xCoord As Double, attachmentGeometry As CylinderAttachmentGeometry,
                                                       IsInside As Boolean, WeldFac As Double, centerPoint As Point3D, ParamArray planes() As Plane) As ClsSweep_Collection
        Dim pt1 As New Point3D(xCoord, attachmentGeometry.Y.Inches, -attachmentGeometry.X.Inches)
        Dim pt2 As Point3D = If(IsInside, New Point3D(xCoord, attachmentGeometry.YInside.Inches, -attachmentGeometry.XInside.Inches),
            New Point3D(xCoord, attachmentGeometry.YOutside.Inches, -attachmentGeometry.XOutside.Inches))
        Dim segs1 As New List(Of ICurve) From {New Arc(centerPoint, pt1, pt2)}

        Dim PathWeldUp As New ClsLineClosedLoop
        PathWeldUp.Add(pt1, 0, 0, 0)
        PathWeldUp.AddRelativeToLast(WeldFac * Twa.Inches, 0, 0)
        PathWeldUp.AddRelativeToLast(-WeldFac * Twa.Inches, Twa.Inches, 0)
        ' Tilts the profile about X by LugAngleToVertical. That angle is zero unless IsRadial, so
        ' it only rotates for radial lugs.
        PathWeldUp.Rotate(PathWeldUp.Points.First, Vector3D.AxisX, -LugAngleToVertical.Degrees)


        Dim WeldCol As New ClsSweep_Collection
        WeldCol.Add(New ClsSweep(name, segs1, PathWeldUp.ListICurve,, planes.ToList))

        ' Only the outside edge of a tangential lug gets the extra Y drop between its inside and
        ' outside faces. Inside edges and radial lugs get 0.
        Dim CutOofDy As Double = If(IsRadial, 0, If(IsInside, 0, LugThicknessGeometry.YInside.Inches - LugThicknessGeometry.YOutside.Inches))
        ' The line runs L1 along the lug direction (cos a, −sin a) in Y-Z, plus the drop. For
        ' example, with a = 0, L1 4 and no drop, pt1a is pt1 + (0, 4, 0).
        Dim pt1a As New Point3D(pt1.X, pt1.Y + CutOofDy + L1.Inches * Math.Cos(LugAngleToVertical.Radians), pt1.Z - L1.Inches * Math.Sin(LugAngleToVertical.Radians))
        Dim segs2 As New List(Of ICurve) From {New Line(pt1, pt1a)}

        Dim PathWeldUpLo As New ClsLineClosedLoop()
        PathWeldUpLo.Add(pt1, 0, 0, 0)
        PathWeldUpLo.AddRelativeToLast(WeldFac * Twa.Inches, 0, 0)
        ' The Z leg sign flips with IsInside, so each triangle sits on the side of its own edge.
        PathWeldUpLo.AddRelativeToLast(-WeldFac * Twa.Inches, 0, If(IsInside, 1, -1) * Twa.Inches)
        PathWeldUpLo.Rotate(PathWeldUpLo.Points.First, Vector3D.AxisX, -LugAngleToVertical.Degrees)

        If WeldFac > 0 Then
            WeldCol.Add(New ClsSweep(name, segs2, PathWeldUpLo.ListICurve,, planes.ToList))
        End If

        Return WeldCol
    End Function
    ''' <summary>
    ''' Returns an empty collection when the stiffeners are not valid. The lower ring weld is a Twa
    ''' triangle swept around a circle of radius Dcyl/2 in the YZ plane, centered on the cylinder
    ''' axis at x = −(W1/2 + W2). The upper ring weld is the same circle moved W1 in +X, with its
    ''' profile mirrored in X so it sits on the ring's other side.
    ''' </summary>
    Public ReadOnly Property WeldsRings(CenterPoint As Point3D) As ClsSweep_Collection
        Get
            Dim BackgroundRings As New ClsSweep_Collection
            If Stiffeners.IsStiffValid = False Then Return BackgroundRings

            Dim pt1 As New Point3D(CenterPoint.X - (W1.Inches.Value / 2 + W2.Inches.Value), CenterPoint.Y - L1.Inches - L2.Inches - Dcyl.Inches / 2, CenterPoint.Z)
            Dim RingCylLw As New Circle(Plane.YZ, pt1, Dcyl.Inches / 2)

            'Poly Line Rectangle Section for Revolve Loop
            Dim path2 As New ClsLineClosedLoop()
            path2.Add(CenterPoint, -(W1.Inches.Value / 2 + W2.Inches.Value), -L1.Inches.Value - L2.Inches.Value, 0)
            path2.AddRelativeToLast(Twa.Inches, 0, 0)
            path2.AddRelativeToLast(-Twa.Inches, Twa.Inches, 0)

            'Make ring at lower lug support
            If Dsl.Inches.IsZero(0.01) Then
                Dim RegionPlaneL As New Plane(New Point3D(CenterPoint.X - (W1.Inches.Value / 2 + W2.Inches.Value) - Tsl.Inches / 2, CenterPoint.Y - L1.Inches - L2.Inches, CenterPoint.Z), Vector3D.AxisX)
                BackgroundRings.Add(New ClsSweep("LowerInside",
                                                 {RingCylLw}.Cast(Of ICurve).ToList,
                                                 path2.ListICurve, , {RegionPlaneL}.ToList))
            Else
                'Make path for Weld on Inside of ring lower
                BackgroundRings.Add(New ClsSweep("LowerInside",
                                                 {RingCylLw}.Cast(Of ICurve).ToList,
                                                 path2.ListICurve))
                'Make path for Weld on Inside of Cylinder Wall
                Dim CylCircle As New Circle(Plane.YZ,
                                            New Point3D(CenterPoint.X - (W1.Inches.Value / 2 + W2.Inches.Value) - Tsl.Inches,
                                                        CenterPoint.Y - L1.Inches - L2.Inches - Dcyl.Inches / 2, CenterPoint.Z),
                                            Dcyl.Inches / 2 - Tcyl.Inches)
                Dim path3 As New ClsLineClosedLoop()
                path3.Add(CenterPoint, -(W1.Inches.Value / 2 + W2.Inches.Value), -L1.Inches - L2.Inches - Tcyl.Inches, 0)
                path3.AddRelativeToLast(Twa.Inches, 0, 0)
                path3.AddRelativeToLast(-Twa.Inches, -Twa.Inches, 0)
                BackgroundRings.Add(New ClsSweep("CylinderInside",
                                                 {CylCircle}.Cast(Of ICurve).ToList,
                                                 path3.ListICurve))
            End If


            'Make ring at upper lug support
            Dim RingCylUp As Circle = RingCylLw.Clone()

            ' A shift of W1 puts this circle at x = W1/2 − W2, the same x the upper profile starts
            ' from below.
            RingCylUp.Translate(W1.Inches.Value, 0, 0)
            'Poly Line Rectangle Section for Revolve Loop
            Dim path2u As New ClsLineClosedLoop()
            path2u.Add(CenterPoint, (W1.Inches.Value / 2 - W2.Inches.Value), -L1.Inches - L2.Inches, 0)
            path2u.AddRelativeToLast(-Twa.Inches, 0, 0)
            path2u.AddRelativeToLast(Twa.Inches, Twa.Inches, 0)

            ' The plane for the upper weld sits at the upper ring's mid-thickness (+Tsu/2). It
            ' passes through the cylinder center height, while the lower plane uses the hole
            ' depth.
            Dim RegionPlaneU As New Plane(New Point3D(CenterPoint.X + (W1.Inches / 2 - W2.Inches) + Tsu.Inches / 2, CenterPoint.Y - L1.Inches - L2.Inches - Dcyl.Inches / 2, CenterPoint.Z), Vector3D.AxisX)
            BackgroundRings.Add(New ClsSweep("UpperInside",
                                             {RingCylUp}.Cast(Of ICurve).ToList,
                                             path2u.ListICurve, , {RegionPlaneU}.ToList))

            Return BackgroundRings
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty list when there is no load and this is not a lifting system. It then adds,
    ''' in order, the lugs, the shell, the stiffeners or rings with their welds, the repad, and the
    ''' dimensions when ShowDimensions is set. Any exception returns whatever was added before it.
    ''' </summary>
    Public Overrides Function Entities(X As Double, Y As Double, Z As Double, rX As Double, rY As Double, rZ As Double,
                                       Rotation_Angle As Double, Rotation_Vector As Vector3D, Rotation_Pt As Point3D,
                                       LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection,
                                       TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList
        If Loads.IsLoad = False And IsLiftSys = False Then
            Return New EntityList
        Else
            Dim EntitiesOut As New EntityList
            Try
                EntitiesOut.AddRange(Entities_Lugs(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))
                ' Attachment Body Y,Z plane
                Dim Entities_Attach As EntityList = Entities_Cylinder(HoleCenterPoint)
                ' When a stiffened lug has a nonzero Dsl, the shell is moved by Cyl_Len/2 − W1/2
                ' in X.
                If IsStiff Then
                    If Not Dsl.Inches.IsZero(0.01) Then
                        Entities_Attach.Translate(Cyl_Len / 2 - W1.Inches.Value / 2, 0, 0)
                    End If
                End If
                ' The shell is built relative to the hole, so it is raised by YShift (Rcyl + L1 +
                ' L2) to match the lugs that Entities_Lugs raises by the same amount.
                Entities_Attach.Translate(0, YShift, 0)
                EntitiesOut.AddRange(Entities_Attach, "Attachment")
                Select Case Stiffeners.StiffType
                    ' Partial stiffener solids and their welds are built from Rcyl·cos/sin points,
                    ' with the cylinder axis at the origin. That is why they get no YShift.
                    Case "Partial Stiffeners"
                        EntitiesOut.AddRange(Entities_PartialStiffeners(New Point3D), "Stiffeners")
                        ' *******************************************************************
                        '              Add bevel weld fillets 
                        ' *******************************************************************
                        EntitiesOut.AddRange(Entities_Welds_PartialStiffeners(New Point3D), "Welds")
                    ' Every type other than "Partial Stiffeners" takes this branch. The ring
                    ' builders produce solids only when IsStiff holds and L1 and the ring
                    ' thickness are positive, and ring welds only when the stiffeners are valid.
                    Case Else
                        Dim EntitiesRing As New EntityList
                        ' *******************************************************************
                        '              Add Ring Lower and Upper
                        ' *******************************************************************
                        EntitiesRing.AddRange(Entities_Ring_Lower, "Stiffeners")
                        EntitiesRing.AddRange(Entities_Ring_Upper, "Stiffeners")
                        ' *******************************************************************
                        '              Add bevel weld fillets 
                        ' *******************************************************************
                        EntitiesRing.AddRange(Entities_Welds_Rings(HoleCenterPoint), "Welds")
                        ' *******************************************************************
                        '              Translate Ring in Y Direction and add to list 
                        ' *******************************************************************
                        EntitiesRing.Translate(0, YShift, 0)
                        EntitiesOut.AddRange(EntitiesRing, "Stiffeners")
                End Select

                ' *******************************************************************
                '              Repad
                ' *******************************************************************
                EntitiesOut.AddRange(Entities_Repad(New Point3D))
                ' *******************************************************************
                '              Dimensions
                ' *******************************************************************
                If ShowDimensions Then
                    EntitiesOut.AddRange(Entities_Dimension(New ClsEntityTransformation, Chg_vpLug, TextSize))
                End If

                Return EntitiesOut
            Catch ex As Exception
                Return EntitiesOut
            End Try
        End If
    End Function
    ''' <summary>
    ''' A single lug is drawn once by the base class. A radial pair draws the base lug twice and
    ''' turns the copies ±PairHalfAngle about X through CylinderCenterPoint. A tangential pair drops
    ''' both copies by Rcyl − PairDy, places them at −PairDz and −PairDz + PairSpacing in Z, and
    ''' adds two triangular fillers under their bases. Everything is then raised by YShift.
    ''' </summary>
    Private Function Entities_Lugs(X As Double, Y As Double, Z As Double,
                                        rX As Double, rY As Double, rZ As Double,
                                        Rotation_Angle As Double, Rotation_Vector As Vector3D,
                                        Rotation_Pt As Point3D,
                                        LugShiftRotate As ClsEntityTransformation,
                                        Chg_vpLug As ClsEntityChange_Collection, TextSize As Double, IsLiftSys As Boolean, Optional ShowDimensions As Boolean = True) As EntityList
        Dim Entities As New EntityList

        With Me
            If .IsPair Then
                If .IsRadial Then
                    Dim Entities_L1 As EntityList = MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions)
                    Entities_L1.Rotate(.PairHalfAngle.Radians, Vector3D.AxisX, Me.CylinderCenterPoint)

                    Dim Entities_L2 As EntityList = MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions)
                    Entities_L2.Rotate(-.PairHalfAngle.Radians, Vector3D.AxisX, Me.CylinderCenterPoint)

                    Entities.AddRange(Entities_L1)
                    Entities.AddRange(Entities_L2)
                Else
                    Dim Entities_L1 As EntityList = MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions)
                    Entities_L1.Translate(0, -(Rcyl.Inches - .PairDy), -.PairDz)

                    Dim Entities_L2 As EntityList = MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions)
                    ' The second copy sits PairSpacing beyond the first in Z.
                    Entities_L2.Translate(0, -(Rcyl.Inches - .PairDy), -.PairDz + .PairSpacing.Inches)

                    Entities.AddRange(Entities_L1)
                    Entities.AddRange(Entities_L2)

                    ' The filler under the first lug is unmirrored; the filler under the second is
                    ' mirrored through the XY plane to the +Z side.
                    Dim CutOut1 As EntityList = Entities_Lug_Triangle(False)
                    Dim CutOut2 As EntityList = Entities_Lug_Triangle(True)

                    Entities.AddRange(CutOut1)
                    Entities.AddRange(CutOut2)
                End If
            Else
                Entities.AddRange(MyBase.Entities(X, Y, Z, rX, rY, rZ, Rotation_Angle, Rotation_Vector, Rotation_Pt, LugShiftRotate, Chg_vpLug, TextSize, IsLiftSys, ShowDimensions))
            End If

            Entities.Translate(0, YShift, 0)
        End With

        Return Entities
    End Function
    ''' <summary>
    ''' Triangular prism that fills the gap between a tangential lug's flat base and the curved
    ''' shell. In the YZ plane it has a T-long edge in Z and a Y leg of YOutside − YInside. It is
    ''' extruded W1 along X. Near-zero PairSpacing or zero W1 gives no solid, and an exception gives
    ''' an empty list.
    ''' </summary>
    Private Function Entities_Lug_Triangle(Optional IsMirror As Boolean = False) As EntityList
        Dim EntitiesLugCutOut As EntityList
        Try
            Dim EntitiesTriangle As New EntityList
            If PairSpacing.Inches.Value.IsZero(0.0001) Then Return EntitiesTriangle
            Dim PathWeldUp As New ClsLineClosedLoop
            PathWeldUp.Add(New Point3D(-W1.Inches / 2 - W2.Inches, -L1.Inches - L2.Inches - (Rcyl.Inches - PairDy), PairDz - T.Inches / 2))
            PathWeldUp.AddRelativeToLast(0, 0, T.Inches)
            PathWeldUp.AddRelativeToLast(0, LugThicknessGeometry.YOutside.Inches - LugThicknessGeometry.YInside.Inches, 0)
            If IsMirror Then PathWeldUp.Mirror(Plane.XY)

            Dim regionSegment As Region = New Region(New CompositeCurve(PathWeldUp.ListICurve))
            If regionSegment Is Nothing = False AndAlso W1.Inches.IsNotZero Then
                Dim solidGap As Solid = regionSegment.ExtrudeAsSolid(New Vector3D(W1.Inches, 0, 0), 0.01)
                EntitiesTriangle.Add(solidGap)
            End If

            Return EntitiesTriangle
        Catch ex As Exception
            EntitiesLugCutOut = New EntityList()
        End Try
        Return EntitiesLugCutOut
    End Function

    ''' <summary>
    ''' Revolves the Create_Geometry_Cylinder section a full turn about Y, then turns it −90° about
    ''' Z so the ring axis becomes X. It then moves so its mid-thickness sits at x = −W1/2 − W2 −
    ''' Tsl/2 on the cylinder axis. For example, Dcyl 48 and Dr 3 give a 54 outer diameter. Dsl is
    ''' added to the second argument.
    ''' </summary>
    Private Function Entities_Ring_Lower() As EntityList
        Dim EntitiesRings As New EntityList
        If IsStiff AndAlso L1.Inches > 0 AndAlso Tsl.Inches > 0 Then
            Dim RingCurves As List(Of ICurve) = Eyeshot_Methods.Create_Geometry_Cylinder(Dcyl.Inches + 2 * Dr.Inches, Dr.Inches + Dsl.Inches, Tsl.Inches)
            Dim RingLower As Solid = New Region(New CompositeCurve(RingCurves)).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 350, 0.05)
            RingLower.Rotate(-Math.PI / 2, Vector3D.AxisZ)
            RingLower.Translate(New Vector3D(-W1.Inches.Value / 2 - W2.Inches.Value - Tsl.Inches / 2, -L1.Inches - L2.Inches - Dcyl.Inches / 2, 0))
            EntitiesRings.Add(RingLower, "Stiffeners")
        End If
        Return EntitiesRings
    End Function
    ''' <summary>
    ''' Mirror of the lower ring at x = W1/2 − W2 + Tsu/2. It uses Dr alone as its second argument,
    ''' with no Dsl.
    ''' </summary>
    Private Function Entities_Ring_Upper() As EntityList
        Dim EntitiesRings As New EntityList
        If IsStiff AndAlso L1.Inches > 0 AndAlso Tsu.Inches > 0 Then
            Dim RingCurvesU As List(Of ICurve) = Eyeshot_Methods.Create_Geometry_Cylinder(Dcyl.Inches + 2 * Dr.Inches, Dr.Inches, Tsu.Inches)
            Dim RingU As Solid = New Region(New CompositeCurve(RingCurvesU)).RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 350, 0.05)
            RingU.Rotate(-Math.PI / 2, Vector3D.AxisZ)
            RingU.Translate(New Vector3D(W1.Inches.Value / 2 - W2.Inches + Tsu.Inches / 2, -L1.Inches - L2.Inches - Dcyl.Inches / 2, 0))
            EntitiesRings.Add(RingU, "Stiffeners")
        End If
        Return EntitiesRings
    End Function

    ''' <summary>
    ''' Flattens each ring sweep's SweepsList into solids on the "Welds" layer. An exception gives
    ''' an empty list.
    ''' </summary>
    Public ReadOnly Property Entities_Welds_Rings(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim EntitiesOut As New EntityList
                For Each WeldSolid As Solid In WeldsRings(CenterPoint).SelectMany(Function(Sweep) Sweep.SweepsList(), Function(Sweep, Weld1) Weld1)
                    EntitiesOut.Add(WeldSolid, "Welds")
                Next
                Return EntitiesOut
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Collects each partial stiffener weld solid. For pairs it also adds a copy mirrored through
    ''' the XY plane, which welds the second lug's stiffeners on the +Z side. An exception gives an
    ''' empty list.
    ''' </summary>
    Public ReadOnly Property Entities_Welds_PartialStiffeners(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim EntitiesOut As New EntityList
                Dim EntitiesWeldUp As New EntityList
                For Each WeldSolid As Solid In Welds_PartialStiffener(CenterPoint).SelectMany(Function(Sweep) Sweep.SweepsList(), Function(Sweep, Weld1) Weld1)
                    EntitiesOut.Add(WeldSolid, "Welds")
                    If IsPair Then EntitiesWeldUp.Add(MirrorEntity(Plane.XY, WeldSolid), "Welds")
                Next
                EntitiesOut.AddRange(EntitiesWeldUp, "Welds")
                Return EntitiesOut
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property
    ''' <summary>
    ''' The outline starts at x = −W1/2 − W2 − Ts and is extruded Ts in +X. The copy is moved W1 +
    ''' Ts, so the plates span [−W1/2 − W2 − Ts, −W1/2 − W2] and [W1/2 − W2, W1/2 − W2 + Ts] and
    ''' bracket the lug. Pairs add two more plates from the mirrored outline. An exception gives an
    ''' empty list.
    ''' </summary>
    Public Overrides ReadOnly Property Entities_PartialStiffeners(CenterPoint As Point3D) As EntityList
        Get
            Try
                Dim EntitiesOut As New EntityList()
                Dim OutLine As New CompositeCurve(OutlinePartialStiffener(False))

                Dim solidStiffener As Solid = New Region(OutLine).ExtrudeAsSolid(New Vector3D(Ts.Inches, 0, 0), 0.01)
                Dim solidStiffener2 As Solid = solidStiffener.Clone
                solidStiffener2.Translate(W1.Inches + Ts.Inches, 0, 0)

                If IsPair Then
                    Dim EntitiesUpLo As New EntityList()
                    EntitiesUpLo.Add(solidStiffener.Clone, "Stiffeners")
                    EntitiesUpLo.Add(solidStiffener2.Clone, "Stiffeners")
                    EntitiesOut.AddRange(EntitiesUpLo)
                    Dim OutLine3 As New CompositeCurve(OutlinePartialStiffener(True))

                    Dim solidStiffener3 As Solid = New Region(OutLine3).ExtrudeAsSolid(New Vector3D(Ts.Inches, 0, 0), 0.01)
                    Dim solidStiffener4 As Solid = solidStiffener3.Clone
                    solidStiffener4.Translate(W1.Inches + Ts.Inches, 0, 0)
                    Dim EntitiesUpLo1 As New EntityList()
                    EntitiesUpLo1.Add(solidStiffener3.Clone, "Stiffeners")
                    EntitiesUpLo1.Add(solidStiffener4.Clone, "Stiffeners")
                    EntitiesOut.AddRange(EntitiesUpLo1)
                Else
                    EntitiesOut.Add(solidStiffener, "Stiffeners")
                    EntitiesOut.Add(solidStiffener2, "Stiffeners")
                End If
                Return EntitiesOut
            Catch ex As Exception
                Return New EntityList
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty list without a repad. Otherwise the base repad is raised by YShift. For a
    ''' pair, two copies are turned −RepadRotateAngle and +RepadRotateAngle about X, so each lug
    ''' gets a pad under it.
    ''' </summary>
    Public Overrides ReadOnly Property Entities_Repad(CenterPoint As Point3D) As EntityList
        Get
            Dim EntitiesRepad As New EntityList
            If Not IsRepad Then Return EntitiesRepad
            If IsRepad Then
                Dim EntityListRepad As EntityList = MyBase.Entities_Repad(CenterPoint)
                EntityListRepad.Translate(0, YShift, 0)
                If IsPair Then
                    EntityListRepad.Rotate(-RepadRotateAngle.Radians, Vector3D.AxisX)
                    Dim EntityListRepad1 As EntityList = MyBase.Entities_Repad(CenterPoint)
                    EntityListRepad1.Translate(0, YShift, 0)
                    EntityListRepad1.Rotate(RepadRotateAngle.Radians, Vector3D.AxisX)
                    EntitiesRepad.AddRange(EntityListRepad, "Attachment")
                    EntitiesRepad.AddRange(EntityListRepad1, "Attachment")
                Else
                    EntitiesRepad.AddRange(EntityListRepad)
                End If
            End If
            Return EntitiesRepad
        End Get
    End Property

    ''' <summary>
    ''' Adds the cylinder diameter dimension, then the base lug dimensions, moved onto the lug:
    ''' raised and turned by −PairHalfAngle for radial lugs, or raised by PairDy + L1 + L2 and
    ''' shifted PairDz for tangential lugs. Pair spacing and angle dimensions follow, then the ring
    ''' diameter dimension for ring pairs, then the repad dimensions. Any exception returns what was
    ''' built so far.
    ''' </summary>
    Public Overrides Function Entities_Dimension(LugShiftRotate As ClsEntityTransformation, Chg_vpLug As ClsEntityChange_Collection, TextSize As Single) As EntityList
        Dim EntitiesOut As New EntityList

        Try
            Dim CenterPoint As Point3D = New Point3D()

            EntitiesOut.AddRange(Entities_Dimension_Dcyl(CenterPoint, New ClsEntityTransformation(), TextSize))

            Dim EntitiesLug As New EntityList
            EntitiesLug.AddRange(MyBase.Entities_Dimension(LugShiftRotate, Chg_vpLug, TextSize))
            With Me
                If .IsPair Then
                    If .IsRadial Then
                        EntitiesLug.Translate(0, Rcyl.Inches + L1.Inches + L2.Inches, 0)
                        EntitiesLug.Rotate(-.PairHalfAngle.Radians, Vector3D.AxisX, CenterPoint)
                    Else ' Parallel
                        EntitiesLug.Translate(0, PairDy + L1.Inches + L2.Inches, PairDz)
                        ' The spacing dimension spans z = ±PairSpacing/2. Its height is lowered by
                        ' Rcyl·(1 − cos PairHalfAngle) from the single-lug height.
                        Dim pt1 As New Point3D(0, 0.5 * Dcyl.Inches + L1.Inches + L2.Inches + .Radius.Inches - Rcyl.Inches * (1 - Math.Cos(PairHalfAngle.Radians)), -0.5 * .PairSpacing.Inches)
                        Dim pt2 As New Point3D(pt1.X, pt1.Y, -1 * pt1.Z)
                        EntitiesOut.Add(DimensionHorizontal.Create(Plane.YZ, pt1, pt2, .PairSpacing.Inches, PublicUnits.Unit.Length.In_mm, "Spacing", LugShiftRotate, TextSize, .Radius.Inches * 1.0, True, True, False, True), "Dimensions")
                    End If
                    ' The angle dimension is only added when 0 < PairAngle < 180 degrees. After
                    ' creation it is flipped half a turn about Y.
                    If PairAngle.Degrees > 0 Then
                        Dim pt1 As New Point3D(0, PairDy, PairDz)
                        Dim pt2 As New Point3D(0, PairDy, -PairDz)
                        Dim dimAngleY As AngularDim = DimensionAngle.Create(Plane.ZY, pt1, pt2, .PairAngle.Degrees, PublicUnits.Unit.Angular.Degrees.Places2, CStr(PairAngle).RemoveSubscriptsSuperscripts, New ClsEntityTransformation, TextSize)
                        dimAngleY.Rotate(Math.PI, Vector3D.AxisY)
                        If PairAngle.Degrees < 180 Then
                            EntitiesOut.Add(dimAngleY, "Dimensions")
                        End If
                    End If
                Else
                    EntitiesLug.Translate(0, Rcyl.Inches + L1.Inches + L2.Inches, 0)
                End If

                EntitiesOut.AddRange(EntitiesLug)

                Select Case Stiffeners.StiffType
                    Case "Partial Stiffeners"
                    Case "Stiffening Rings"
                        If IsPair Then
                            Dim DimDiameter As New DimensionDiameter
                            EntitiesOut.Add(DimDiameter.Create(Plane.YZ, CenterPoint + New Point3D(W1.Inches * 0.5 + Tsu.Inches + 0.01, 0, 0),
                                                               Dcyl.Inches + 2 * .Dr.Inches,
                                                               PublicUnits.Unit.Length.In_mm, "Dring", False, 215,
                                                               New ClsEntityTransformation, TextSize, 0.5 * (Dcyl.Inches + 2 * .Dr.Inches)), "Dimensions")
                        End If
                End Select
                EntitiesOut.AddRange(Entities_Dimension_Repad(CenterPoint, LugShiftRotate, TextSize))

            End With

            Return EntitiesOut
        Catch ex As Exception
            ' Ignore error and proceed
            Return EntitiesOut
        End Try
    End Function

    ''' <summary>
    ''' Dimensions Rt, Rl and Rw at the lug base (depth L1 + L2), raises them by YShift, and for
    ''' pairs turns them by +RepadRotateAngle about X. No repad gives an empty list.
    ''' </summary>
    Public Overrides Function Entities_Dimension_Repad(CenterPoint As Point3D, LugShiftRotate As ClsEntityTransformation, TextSize As Single) As EntityList
        Dim EntitiesOut As New EntityList
        If Not IsRepad Then Return EntitiesOut

        Dim pt1Rt As New Point3D(CenterPoint.X - Rl.Inches / 2 - W2.Inches, CenterPoint.Y - (L1.Inches + L2.Inches.Value), CenterPoint.Z)
        Dim pt2Rt As New Point3D(CenterPoint.X - Rl.Inches / 2 - W2.Inches.Value, CenterPoint.Y - (L1.Inches.Value + L2.Inches.Value + Rt.Inches), CenterPoint.Z)
        EntitiesOut.Add(DimensionVertical.Create(Plane.XY, pt1Rt, pt2Rt, Rt.Inches,
                                                  PublicUnits.Unit.Length.In_mm, "Rt", LugShiftRotate, TextSize, -2.5 * (W1.Inches.Value / 2), True, True), "Dimensions")

        Dim ptRl1 As New Point3D(CenterPoint.X - W2.Inches - Rl.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value), CenterPoint.Z + Rw.Inches / 2)
        Dim ptRl2 As New Point3D(CenterPoint.X - W2.Inches.Value + Rl.Inches / 2, CenterPoint.Y - (L1.Inches.Value + L2.Inches.Value), CenterPoint.Z + Rw.Inches / 2)
        EntitiesOut.Add(DimensionHorizontal.Create(Plane.XZ, ptRl1, ptRl2, Rl.Inches,
                                                   PublicUnits.Unit.Length.In_mm, "Rl", LugShiftRotate, TextSize, 0.25 * Rw.Inches, False, True, True, True), "Dimensions")

        ' The Rw dimension is raised by the arc drop of Dcyl over Rw/2, so it sits where the pad
        ' edges meet the curved shell.
        Dim ArcDrop As Double = ValretroFunctions.ArcDrop(Dcyl.Inches, Rw.Inches / 2)
        Dim ptRw1 As New Point3D(CenterPoint.X + Rl.Inches / 2, CenterPoint.Y - (L1.Inches + L2.Inches.Value) + ArcDrop, CenterPoint.Z - Rw.Inches / 2)
        Dim ptRw2 As New Point3D(CenterPoint.X + Rl.Inches / 2, CenterPoint.Y - (L1.Inches.Value + L2.Inches.Value) + ArcDrop, CenterPoint.Z + Rw.Inches / 2)
        EntitiesOut.Add(DimensionVertical.Create(Plane.ZX, ptRw1, ptRw2, Rw.Inches,
                PublicUnits.Unit.Length.In_mm, "Rw", LugShiftRotate, TextSize, 0.25 * Rl.Inches, True, True), "Dimensions")

        EntitiesOut.Translate(0, YShift, 0)

        If IsPair Then EntitiesOut.Rotate(RepadRotateAngle.Radians, Vector3D.AxisX, CenterPoint)

        Return EntitiesOut
    End Function

#End Region
#Region " Geometry "
    ''' <summary>
    ''' Dcyl/2 + Rt in inches. For example, Dcyl 48 and Rt 0.5 give 24.5. Most pair geometry below
    ''' uses this radius.
    ''' </summary>
    Private Function Rcyl() As Units.Length
        Return Units.Length.From.Inches(Dcyl.Inches / 2 + Rt.Inches)
    End Function

    ''' <summary>
    ''' Angle of the far edge of a tangential lug's footprint: asin(max(T, Ws)/(2·Rcyl) + sin
    ''' PairHalfAngle). For example, Rcyl 24.5, Ws 10, T 1 and 30° give asin(0.7041) ≈ 44.76°.
    ''' Validate's MaxAngle keeps the argument at or below 1, since Math.Asin returns NaN above it.
    ''' </summary>
    Private Function PairParallelEndAngle() As Units.Angular
        Return Units.Angular.From.Radians(Math.Asin(Math.Max(T.Inches, Ws.Inches) / (2 * Rcyl.Inches) + Math.Sin(PairHalfAngle.Radians)))
    End Function
    ''' <summary>
    ''' Near edge: asin(sin PairHalfAngle − Ws/(2·Rcyl)). With the numbers above, asin(0.2959) ≈
    ''' 17.21°.
    ''' </summary>
    Private Function PairParallelStartAngle() As Units.Angular
        Return Units.Angular.From.Radians(Math.Asin(Math.Sin(PairHalfAngle.Radians) - Ws.Inches / (2 * Rcyl.Inches)))
    End Function
    ''' <summary>
    ''' Height difference on the shell between the near edge and PairHalfAngle. With the numbers
    ''' above, 24.5·(0.9552 − 0.8660) ≈ 2.19.
    ''' </summary>
    Private Function PairParallelDrop() As Units.Length
        Return Units.Length.From.Inches(Rcyl.Inches * (Math.Cos(PairParallelStartAngle.Radians) - Math.Cos(PairHalfAngle.Radians)))
    End Function
    ''' <summary>
    ''' A radial pair turns its repad by PairHalfAngle. A tangential pair uses the mid-angle of its
    ''' footprint, for example 0.5·(44.76 + 17.21) ≈ 30.99°.
    ''' </summary>
    Private Function RepadRotateAngle() As Units.Angular
        If IsRadial Then Return Units.Angular.From.Radians(PairHalfAngle.Radians)
        Return Units.Angular.From.Radians(0.5 * (PairParallelEndAngle.Radians + PairParallelStartAngle.Radians))
    End Function
    ''' <summary>
    ''' Half the angle subtended at the axis by the stiffener width Ws. It uses the arc drop to
    ''' measure from the chord. Start and end below are PairHalfAngle minus and plus this value.
    ''' </summary>
    Private Function PairRadialHalfAngle() As Units.Angular
        Dim Yo As Double = ValretroFunctions.ArcDrop((Rcyl.Inches * 2), 0.5 * Ws.Inches)
        Return Units.Angular.From.Radians(Math.Atan(0.5 * Ws.Inches / (Rcyl.Inches - Yo)))
    End Function
    Private Function PairRadialEndAngle() As Units.Angular
        Return Units.Angular.From.Radians(PairHalfAngle.Radians + PairRadialHalfAngle.Radians)
    End Function
    Private Function PairRadialStartAngle() As Units.Angular
        Return Units.Angular.From.Radians(PairHalfAngle.Radians - PairRadialHalfAngle.Radians)
    End Function
    ''' <summary>
    ''' Closed outline of a partial stiffener in the YZ plane at the outer plate face. It samples
    ''' the shell arc at radius Rcyl from the end angle to the start angle, on the −Z side. A radial
    ''' lug then runs out along the lug direction (cos, −sin) and closes back. A tangential lug runs
    ''' straight up by L1 − PairParallelDrop + LugThickAdjustmentY, then across −Ws in Z. IsMirror
    ''' reflects the outline to +Z.
    ''' </summary>
    Private ReadOnly Property OutlinePartialStiffener(Optional IsMirror As Boolean = False) As List(Of ICurve)
        Get
            Dim ICurveList As New ClsLineClosedLoop()
            Dim xCoord As Double = -W1.Inches / 2 - W2.Inches - Ts.Inches
            If IsPair And IsRadial Then
                Dim AngleList As List(Of Double) = CreateListOfDoubles(PairRadialEndAngle.Radians.Value, PairRadialStartAngle.Radians, 11)
                For Each angle As Double In AngleList
                    ICurveList.Add(New Point3D(xCoord, Rcyl.Inches * Math.Cos(angle), -Rcyl.Inches * Math.Sin(angle)))
                Next

                ' Radial height is L1 plus the arc drop over Ws/2, measured along the tilted lug
                ' direction. The last point is the same offset applied to the first arc point.
                Dim DeltaY As Double = L1.Inches + ValretroFunctions.ArcDrop(Rcyl.Inches * 2, Ws.Inches / 2)
                ICurveList.AddRelativeToLast(0, DeltaY * Math.Cos(PairHalfAngle.Radians), -DeltaY * Math.Sin(PairHalfAngle.Radians))
                ICurveList.Add(ICurveList.Points.First, 0, DeltaY * Math.Cos(PairHalfAngle.Radians), -DeltaY * Math.Sin(PairHalfAngle.Radians))
            Else
                Dim AngleList As List(Of Double) = CreateListOfDoubles(PairParallelEndAngle.Radians.Value, PairParallelStartAngle.Radians, 11)
                For Each angle As Double In AngleList
                    ICurveList.Add(New Point3D(xCoord, Rcyl.Inches * Math.Cos(angle), -Rcyl.Inches * Math.Sin(angle)))
                Next
                Dim DeltaY As Double = L1.Inches - PairParallelDrop.Inches + LugThickAdjustmentY()
                ICurveList.AddRelativeToLast(0, DeltaY, 0)
                ICurveList.AddRelativeToLast(0, 0, -Ws.Inches)
            End If
            If IsMirror Then ICurveList.Mirror(Plane.XY)


            Return ICurveList.ListICurve
        End Get
    End Property
    ''' <summary>
    ''' Y of the lug base center. It is 0 for a single lug. A radial pair gives Rcyl·cos
    ''' PairHalfAngle, for example 24.5·0.866 ≈ 21.22. A tangential pair works out to Rcyl·cos
    ''' PairHalfAngle + LugThickAdjustmentY.
    ''' </summary>
    Private ReadOnly Property PairDy As Double
        Get
            With Me
                If Not .IsPair Then Return 0
                If .IsRadial Then
                    Return Rcyl.Inches * Math.Cos(.PairHalfAngle.Radians)
                Else
                    Return Rcyl - (Rcyl * (1 - Math.Cos(.PairHalfAngle.Radians)) - 1 * LugThickAdjustmentY())
                End If
            End With
        End Get
    End Property
    ''' <summary>
    ''' Z of the lug base center. It is 0 for a single lug. A radial pair gives Rcyl·sin
    ''' PairHalfAngle (24.5 at 30° gives 12.25). A tangential pair gives the inside X of the
    ''' thickness footprint plus T/2.
    ''' </summary>
    Private ReadOnly Property PairDz As Double
        Get
            With Me
                If Not .IsPair Then Return 0
                If .IsRadial Then
                    Return Rcyl * Math.Sin(.PairHalfAngle.Radians)
                Else
                    Return LugThicknessGeometry.XInside.Inches + T.Inches / 2
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' PairHalfAngle whenever IsRadial is set, whether or not IsPair is set; 0 otherwise. The
    ''' partial stiffener welds tilt by this angle.
    ''' </summary>
    Private Function LugAngleToVertical() As Units.Angular
        With Me
            Return Units.Angular.From.Degrees(If(.IsRadial, .PairHalfAngle.Degrees.Value, 0))
        End With
    End Function
    ''' <summary>
    ''' Distance from the cylinder axis to the lug hole along Y. For example, Rcyl 24.5, L1 4 and L2
    ''' 2 give 30.5. Parts built relative to the hole are moved up by this amount.
    ''' </summary>
    Private ReadOnly Property YShift As Double
        Get
            With Me
                Return Rcyl.Inches + .L1.Inches + .L2.Inches
            End With
        End Get
    End Property
    ''' <summary>
    ''' Footprint of the lug's T/2 half-thickness on the shell at PairHalfAngle. The last flag is
    ''' True for tangential lugs and False for radial ones. The weld, filler, outline and
    ''' PairDy/PairDz geometry all read this footprint.
    ''' </summary>
    Private Function LugThicknessGeometry() As CylinderAttachmentGeometry
        Dim t2 As Units.Length = Units.Length.From.Inches(T.Inches / 2)
        Dim attachmentGeometry As CylinderAttachmentGeometry
        If Me.IsRadial Then
            attachmentGeometry = New CylinderAttachmentGeometry(PairHalfAngle, t2, Me.Rcyl, False)
        Else
            attachmentGeometry = New CylinderAttachmentGeometry(PairHalfAngle, t2, Me.Rcyl, True)
        End If
        Return attachmentGeometry
    End Function
    ''' <summary>
    ''' Y offset between the footprint's inside edge and its center. It adjusts tangential heights
    ''' in PairDy and in the stiffener outline.
    ''' </summary>
    Private Function LugThickAdjustmentY() As Double
        Return LugThicknessGeometry.YInside.Inches - LugThicknessGeometry.Y.Inches
    End Function
#End Region
#Region " Validate "
    ''' <summary>
    ''' DisableValidation is set for the whole run, so nested calls (the parent's Validate, setters
    ''' that call Validate) return at once instead of recursing. The parent is validated first,
    ''' errors are cleared, then the base rules, the PltPer rules and the pair limits run, and the
    ''' key diagram is raised last.
    ''' </summary>
    Public Overrides Sub Validate()
        If Me.DisableValidation Then Return
        DisableValidation = True
        Me.Parent?.Validate()


        MyBase.ClearErrorsAll()
        Loads.ClearErrorsAll()

        MyBase.Validate()
        Validate_Lug_PltPer()

        If IsPair = True Then
            If IsRadial Then
                ' A radial pair's angle must exceed twice PairRadialHalfAngle, which is the
                ' angular width of one stiffener, and be at most 180°.
                PairAngle.Degrees.ValueMeets(">", 2 * PairRadialHalfAngle.Degrees, "", True, False, 0.01)
                PairAngle.Degrees.ValueMeets("<=", 180, "", False, False, 0.01)
            Else 'Parallel
                ' Spacing must exceed the larger of T + 2·Tc and Ws. The angle is capped at
                ' 2·asin(1 − max(T, Ws)/(2·Rcyl)), which keeps PairParallelEndAngle's Asin
                ' argument ≤ 1. For example, Rcyl 24.5 and max 10 give 2·asin(0.7959) ≈ 105.5°.
                PairSpacing.Inches.ValueMeets(">", Math.Max(T.Inches + Tc.Inches * 2, Ws.Inches), "", True, False, 0.01)
                Dim MaxAngle As Double = 2 * Math.Asin(1 - Math.Max(T.Inches, Ws.Inches) / (2 * Rcyl.Inches))
                PairAngle.Radians.ValueMeets("<=", MaxAngle, "", True, False, 0.01)
                ' Because sin(asin(v)) = v, this is Dcyl·(1 − max(T, Ws)/(2·Rcyl)). With the
                ' numbers above, 48·0.7959 ≈ 38.2.
                Dim MaxDistance As Double = Dcyl.Inches * Math.Sin(MaxAngle / 2)
                PairSpacing.Inches.ValueMeets("<=", MaxDistance, "", False, False, 0.01)
            End If
        End If

        Dim lugDisplayFrame = Parents.GetParent(Of ClsLug)(Me)
        lugDisplayFrame?.RaiseKeyDiagram()

        DisableValidation = False
    End Sub
    Private _L1Value As Double
    ''' <summary>
    ''' Backing store that L1 reads through BaseOverride "L1Value".
    ''' </summary>
    Public Property L1Value As Double
        Get
            Return _L1Value
        End Get
        Set(value As Double)
            ' Negative input is clamped to 0. DsOverride is cleared so DrValue again follows L1,
            ' then the object revalidates.
            If value < 0 Then value = 0
            _L1Value = value
            Stiffeners.DsOverride.Value = False
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' L1 is shown only for lifting systems or lugs that have loads.
    ''' </summary>
    Private _L1 As Units.Length = New Units.Length(Me, Html.Subscript("L", "1"), "Straight Length", TT_L1, , "L1") With {
            .BaseOverride = "L1Value",
            .SetVisibility = Function(x As LugBase) PublicConst.IsLiftSys OrElse x.Loads.IsLoad}
    Public Overrides Property L1 As Units.Length
        Get
            Return _L1
        End Get
        Set(value As Units.Length)
            _L1 = value
        End Set
    End Property

#End Region
#Region " Entry Set "
    ''' <summary>
    ''' The local stress entries are shown for "Partial Stiffeners" and "None", and hidden for
    ''' rings.
    ''' </summary>
    Protected Overrides ReadOnly Property IsLocalStressVisible As Boolean
        Get
            Return Stiffeners.StiffType.In({"Partial Stiffeners", "None"})
        End Get
    End Property
    ''' <summary>
    ''' Every read forces the repad off when stiffening rings are chosen, so rings and a repad never
    ''' coexist in the result.
    ''' </summary>
    Public Overrides Property IsRepad As Boolean
        Get
            If Stiffeners.StiffType.In({"Stiffening Rings"}) Then AttachCylinder.IsRepad.Value = False
            Return AttachCylinder.IsRepad
        End Get
        Set(value As Boolean)
            AttachCylinder.IsRepad.Value = value
        End Set
    End Property
    ''' <summary>
    ''' Ring spacing W1 + Tsu/2 + Tsl/2. For example, W1 6 with 0.5 rings gives 6.5. The ring force
    ''' formulas divide by it.
    ''' </summary>
    Private Function Wr() As Units.Length
        With Me
            Return New Units.Length(Me, Html.Subscript("W", "r"), $"Ring Spacing: {.W1.Inches.Value}+{.Tsu}/2+{.Tsl}/2", , , "Wr") With {.SetDefaultValue = Units.Length.From.Inches(Me.W1.Inches + Me.Tsu.Inches / 2 + Me.Tsl.Inches / 2)}
        End With
    End Function

    ''' <summary>
    ''' Parent is set before the editor opens. On OK, the ring depth is pushed through DrValue,
    ''' which for tangential pairs also back-solves L1Value, then the description is refreshed and
    ''' the object revalidates.
    ''' </summary>
    Protected Overrides Sub StiffenersClick()
        Stiffeners.Parent = Me
        If WPFUserInput.Edit(Stiffeners, "Stiffeners", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) Then
            DrValue = Stiffeners.Ds.Inches
            RaisePropertyChanged("StiffenersDesc")
            Validate()
        End If
    End Sub

    Private _DrValue As Double
    ''' <summary>
    ''' The getter returns Ds when DsOverride is set. Otherwise it derives the depth and writes it
    ''' into Ds. For a tangential pair with positive spacing, depth = |(0, (Dcyl/2)·cos
    ''' PairHalfAngle + L1, PairSpacing/2 + T/2)| − Dcyl/2, so L1 4.09 with the setter's numbers
    ''' gives about 27 − 24 = 3. Any other case uses L1.
    ''' </summary>
    Public Property DrValue() As Double
        Get
            Dim pt1 As New Point3D
            Dim pt2 As New Point3D(pt1.X, pt1.Y + 0.5 * Dcyl.Inches * Math.Cos(PairHalfAngle.Radians) + L1.Inches, pt1.Z + (PairSpacing.Inches) / 2 + T.Inches / 2)
            Dim v1 As New Vector3D(pt1, pt2)
            If Stiffeners.DsOverride Then
                _DrValue = Stiffeners.Ds.Inches
            Else
                If IsPair And PairSpacing.Inches > 0 And Not IsRadial Then
                    _DrValue = v1.Length - Dcyl.Inches / 2
                Else
                    _DrValue = L1.Inches
                End If
                Stiffeners.Ds.Inches.Value = _DrValue
            End If
            Return _DrValue
        End Get
        Set(value As Double)
            _DrValue = value
            ' Only tangential pairs pin Ds with DsOverride and back-solve L1Value. Every other
            ' case sets L1 directly.
            If IsPair And Not IsRadial Then
                Dim h As Double = _DrValue + Dcyl.Inches / 2
                Dim x As Double = 0.5 * Dcyl.Inches * Math.Cos(PairHalfAngle.Radians)
                Dim y As Double = PairSpacing.Inches / 2 + T.Inches / 2
                Stiffeners.DsOverride.Value = True
                Stiffeners.Ds.Inches.Value = _DrValue
                ' This inverts the getter's geometry. With h = Dr + Dcyl/2, L1 = √(h² −
                ' (PairSpacing/2 + T/2)²) − (Dcyl/2)·cos(PairHalfAngle). For example, Dr 3, Dcyl 48,
                ' spacing 20, T 1 and a 30° half angle give h 27, L1 = 24.87 − 20.78 = 4.09.
                _L1Value = Math.Sqrt(h ^ 2 - y ^ 2) - x
            Else
                L1.Inches.Value = value
            End If
            Validate()
        End Set
    End Property

    ''' <summary>
    ''' Dr reads through BaseOverride "DrValue" and is shown only with stiffening rings.
    ''' </summary>
    Private ReadOnly _Dr As Units.Length = New Units.Length(Me, Html.Subscript("D", "s"), "Depth of Stiffening Ring", , , "Dr") With {
            .BaseOverride = "DrValue",
            .SetVisibility = Function(x As ClsConfig_CylLong) x.Stiffeners.StiffType.In({"Stiffening Rings"})}
    Public ReadOnly Property Dr() As Units.Length
        Get
            Return _Dr
        End Get
    End Property

#End Region
#Region " Stress Checks "
    ''' <summary>
    ''' Pivot for turning radial pair lugs. It sits at the cylinder axis height (hole Y − Dcyl/2 −
    ''' L1 − L2 − Rt) and at x = hole X + Cyl_Len/2 − W2 + 0.01.
    ''' </summary>
    Private Function CylinderCenterPoint() As Point3D
        Dim Rcyl As Single = Dcyl.Inches / 2
        Return New Point3D(HoleCenterPoint.X + Cyl_Len() / 2 - W2.Inches + 0.01, HoleCenterPoint.Y - Rcyl - L1.Inches - L2.Inches - Rt.Inches, HoleCenterPoint.Z)
    End Function
    ''' <summary>
    ''' Le/2 + min(W1, Le/2). For example, Le 8 and W1 6 give 4 + 4 = 8.
    ''' </summary>
    Private Function Leu() As Units.Length
        Le()
        Return New Units.Length(Me, Html.Subscript("L", "eu"), $"{Le}/2+Min({W1.Inches.Value}/2, {Le}/2)", , , "Leu") With {.SetDefaultValue = Units.Length.From.Inches(Le.Inches / 2 + Math.Min(W1.Inches, Le.Inches / 2))}
    End Function
    ''' <summary>
    ''' The upper ring section is a shell strip Tcyl by Leu plus a stiffener Dr by Tsu, analyzed
    ''' together as one composite section for the upper ring check.
    ''' </summary>
    Private Function RingRectanglesUpr() As ClsRectangle_Collection
        Dim RR As New ClsRectangle_Collection()
        RR.AddRect("Shell", Tcyl.Inches, Leu.Inches, -Tcyl.Inches / 2, W1.Inches.Value / 2 + Le.Inches / 2 - Leu.Inches / 2, 0, True, 0)
        RR.AddRect("Stiffener", Dr.Inches, Tsu.Inches, L1.Inches / 2, W1.Inches.Value / 2 + Tsu.Inches / 2, 0, True, 0)
        RR.Analyze()
        Return RR.[With]()
    End Function
    ''' <summary>
    ''' Report entries for the upper ring. Pairs also list IsPair, PairAngle and Dr.
    ''' </summary>
    Private Function RingParametersUpr() As Entries
        Dim Ens As New Entries()
        Ens.Add(Wr())
        Ens.Add(Le())
        Ens.Add(Leu())
        If IsPair.Value Then Ens.AddRange({IsPair, PairAngle, Dr})
        Return Ens
    End Function
    ''' <summary>
    ''' With a nonzero Dsl the effective shell length is min(W1, Le/2). Without it, it is Le/2 +
    ''' min(W1, Le/2). For example, Le 8 and W1 6 give 4 and 8.
    ''' </summary>
    Private Function Lel() As Units.Length
        Le()
        If Dsl.Inches.IsNotZero Then
            Return New Units.Length(Me, Html.Subscript("L", "e1"), $"Min({W1}/2, {Le}/2)", , , "Lel") With {.SetDefaultValue = Units.Length.From.Inches(Math.Min(W1.Inches, Le.Inches / 2))}
        Else
            Return New Units.Length(Me, Html.Subscript("L", "el"), $"{Le}/2+Min({W1.Inches}/2, {Le}/2)", , , "Lel") With {.SetDefaultValue = Units.Length.From.Inches(Le.Inches / 2 + Math.Min(W1.Inches, Le.Inches / 2))}
        End If
    End Function
    Private Function RingRectanglesLwr() As ClsRectangle_Collection
        Dim RR As New ClsRectangle_Collection()
        ' The shell strip's X position depends on the same Dsl test as Lel, so the strip stays
        ' aligned with the lower ring.
        Dim x As Double = If(Dsl.Inches.IsZero(0.01), -W1.Inches / 2 + Lel.Inches / 2, -W1.Inches / 2 + Le.Inches / 2 - Lel.Inches / 2)
        RR.AddRect("Shell", Tcyl.Inches, Lel.Inches, -Tcyl.Inches / 2, x, 0, True, 0)
        RR.AddRect("Stiffener", Dr.Inches, Tsl.Inches, L1.Inches / 2, -W1.Inches / 2 + Tsl.Inches / 2, 0, True, 0)
        RR.Analyze()
        Return RR.[With]()
    End Function
    Private Function RingParametersLwr() As Entries
        Dim Ens As New Entries()
        Ens.Add(Wr())
        Ens.Add(Le())
        Ens.Add(Lel())
        If IsPair.Value Then Ens.AddRange({IsPair, PairAngle, Dr})
        Return Ens
    End Function
    ''' <summary>
    ''' A radial pair loads at radius Rcyl + L1 + L2 at ±PairHalfAngle; for example, 30.5 at 30°
    ''' gives y 26.41 and z ±15.25. A tangential pair loads at y = Rcyl·cos PairHalfAngle + L1 + L2,
    ''' z = ±PairSpacing/2. A single lug loads at (−W2, Rcyl + L1 + L2, 0).
    ''' </summary>
    Public Overrides ReadOnly Property LoadPoints As IEnumerable(Of Point3D)
        Get
            Dim Pts As New List(Of Point3D)
            If IsPair Then
                If IsRadial Then
                    Dim Rloc As Double = Dcyl.Inches / 2 + Rt.Inches + L1.Inches + L2.Inches
                    Dim Y1 As Double = Rloc * Math.Cos(PairHalfAngle.Radians)
                    Dim z1 As Double = Rloc * Math.Sin(PairHalfAngle.Radians)
                    Pts.Add(New Point3D(0, Y1, -z1))
                    Pts.Add(New Point3D(0, Y1, z1))
                Else
                    Dim Y1 As Double = (Dcyl.Inches / 2 + Rt.Inches) * Math.Cos(PairHalfAngle.Radians) + L1.Inches + L2.Inches
                    Dim z1 As Double = PairSpacing.Inches / 2
                    Pts.Add(New Point3D(0, Y1, -z1))
                    Pts.Add(New Point3D(0, Y1, z1))
                End If
            Else
                Pts.Add(New Point3D(-W2.Inches.Value, Dcyl.Inches / 2 + Rt.Inches + L1.Inches + L2.Inches, 0))
            End If
            Return Pts
        End Get
    End Property
    ''' <summary>
    ''' Built only while _StressChecks is Nothing, then returned as is. Partial stiffeners add the
    ''' repad weld check, rings add the upper and lower ring checks, a repad adds one repad weld
    ''' check per load, and the local stress checks come last.
    ''' </summary>
    Protected Overrides ReadOnly Property StressChecks As List(Of ClsStressCheckCollection)
        Get
            If _StressChecks Is Nothing Then
                _StressChecks = MyBase.StressChecks
                Select Case Stiffeners.StiffType
                    Case "Partial Stiffeners"
                        'Weld Repad to attachment
                        AddCheckWeldRepad(_StressChecks)
                    Case "Stiffening Rings"
                        ' Upper Ring Stress 
                        _StressChecks.Add(StressCheckUpperRing)
                        ' Lower Ring Stress 
                        _StressChecks.Add(StressCheckLowerRing)
                End Select
                'Weld Repad to attachment
                If IsRepad Then
                    _StressChecks.Add(New ClsStressCheckCollection(Loads.Select(Function(Load) New ClsWeldStressRepad(Me, Load, WorstCases)).ToList))
                End If

                AddCheckLocalStress(_StressChecks)
            End If
            Return _StressChecks
        End Get
    End Property

    ''' <summary>
    ''' For each load, Fa and Fs come from the bearing stress. The couple Fs·L2 is carried over the
    ''' ring spacing Wr and taken off the upper ring. A single lug gives Fa/2 − Fs·L2/Wr: for
    ''' example, Fa 20, Fs 5, L2 2 and Wr 6.5 give 10 − 1.54 = 8.46 kips. A pair gives Fa −
    ''' 2·Fs·L2/Wr = 16.92.
    ''' </summary>
    Private Function StressCheckUpperRing() As ClsStressCheckCollection
        Dim RingLUprChecks As New ClsStressCheckCollection
        For Each Load As ClsPtLoad In Loads
            Dim CylStress As New ClsBearingStress(Me, Load, Nothing)
            Dim Fa As Units.Force = CylStress.Fa
            Dim Fs As Units.Force = CylStress.Fs
            If IsPair.Value Then
                Dim Forcer1 As New Units.Force(Me, "F", $"Ring Force: {Fa}-2•{Fs}•{L2}/{Wr()}", , , "StressCheckUpperRing") With {.SetDefaultValue = Units.Force.From.Kips(Fa.Kips - 2 * Fs.Kips * L2.Inches / Wr().Inches), .SetDefaultKipKN = True}
                RingLUprChecks.Add(New ClsRingTwoLoadsAtAngle(Me, Load, WorstCases, "Upper Ring Stress", Forcer1, RingRectanglesUpr, RingParametersUpr))
            Else
                Dim Forcer1 As New Units.Force(Me, "F", $"Ring Force: {Fa}/2-{Fs}•{L2}/{Wr()}", , , "StressCheckUpperRing") With {.SetDefaultValue = Units.Force.From.Kips(Fa.Kips / 2 - Fs.Kips * L2.Inches / Wr().Inches), .SetDefaultKipKN = True}

                RingLUprChecks.Add(New ClsRingOneLoadAtBottom(Me, Load, WorstCases, "Upper Ring Stress", Forcer1, RingRectanglesUpr, RingParametersUpr))
            End If
        Next

        Return RingLUprChecks
    End Function
    ''' <summary>
    ''' Same couple, added to the lower ring. The example above gives 11.54 kips for one lug and
    ''' 23.08 for a pair, so the upper and lower forces of a single lug always sum to Fa.
    ''' </summary>
    Private Function StressCheckLowerRing() As ClsStressCheckCollection
        Dim RingLwrChecks As New ClsStressCheckCollection

        For Each Load As ClsPtLoad In Loads
            Dim CylStress As New ClsBearingStress(Me, Load, Nothing)
            Dim Fa As Units.Force = CylStress.Fa
            Dim Fs As Units.Force = CylStress.Fs
            If IsPair.Value Then
                Dim Forcer2 As New Units.Force(Me, "F", $"Ring Force: {Fa}+2•{Fs}•{L2}/{Wr()}", , , "StressCheckLowerRing") With {.SetDefaultValue = Units.Force.From.Kips(Fa.Kips + 2 * Fs.Kips * L2.Inches / Wr().Inches), .SetDefaultKipKN = True}

                RingLwrChecks.Add(New ClsRingTwoLoadsAtAngle(Me, Load, WorstCases, "Lower Ring Stress", Forcer2, RingRectanglesLwr, RingParametersLwr))
            Else
                Dim Forcer2 As New Units.Force(Me, "F", $"Ring Force: {Fa}/2+{Fs}•{L2}/{Wr()}", , , "StressCheckLowerRing") With {.SetDefaultValue = Units.Force.From.Kips(Fa.Kips / 2 + Fs.Kips * L2.Inches / Wr().Inches), .SetDefaultKipKN = True}

                RingLwrChecks.Add(New ClsRingOneLoadAtBottom(Me, Load, WorstCases, "Lower Ring Stress", Forcer2, RingRectanglesLwr, RingParametersLwr))
            End If
        Next

        Return RingLwrChecks
    End Function
#End Region
End Class
