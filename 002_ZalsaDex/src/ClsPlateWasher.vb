' Holds a plate washer's shape (none, round or rectangular) and sizes as editable inputs. It
' checks those sizes against the bolt and the enclosing baseplate and support, exchanges them with
' a prefixed line file, and builds a 3D solid of the washer. Setting WasherType runs Validate,
' which finds the support and baseplate through Parents and Parent and uses DisableValidation to
' block re-entry. IsWasher gates RadialDistMin and ModelSolid, so a chosen shape with any needed
' size at zero yields 0 or Nothing.
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports ZalsaDex.General


<Serializable()>
Public Class ClsPlateWasher
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

    Private _WasherType As String = "None"
    Public Property WasherType As String
        Set(ByVal value As String)
            ' List.Contains compares exactly, so Nothing, a misspelling or a different letter case
            ' is stored as "None" rather than rejected.
            If Not WasherTypeList.Contains(value) Then value = "None"
            _WasherType = value
            ' Errors are recomputed for the new shape on every assignment, including the one
            ' FileIO makes when it demotes a shape to "None".
            Validate()
        End Set
        Get
            Return _WasherType
        End Get
    End Property
    Public ReadOnly Property WasherTypeList As List(Of String)
        Get
            ' A new list is built on each read, so callers may change it without affecting the
            ' allowed values.
            Return New String() {"None", "Rectangular", "Round"}.ToList
        End Get
    End Property
    Public Property WasherTypeUI As New UIDropDown(Me, "WasherType", Html.Subscript("P", "type"),
                                                   "Select the type of plate washer to be utilized.  It could either be rectangular or round.", "WasherTypeUI") With {.Description = "The Type of Plate Washer", .BindItemSource = "WasherTypeList"}
    ''' <summary>
    ''' Width and Length are shown only for the rectangular shape, Diameter only for round, while
    ''' Thickness and HoleDia are shown for either.
    ''' </summary>
    Public Property Width As New Units.Length(Me, Html.Subscript("P", "w"), "Width Perpendicular to Shell",
                                     "The width of the Rectangular Plate washer.  The width is the dimension that is in the radial direction or approximately perpendicular to the cylindrical shell.",
                                     PublicConst.Sign.UnSigned, "Width") With {.SetVisibility = Function(x As ClsPlateWasher) x.WasherType = "Rectangular"}
    Public Property Length As New Units.Length(Me, Html.Subscript("P", "l"), "Length Parallel to Shell",
                                     "The length of the rectangular plate washer.  The length is the dimension that is tangent to the cylindrical shell", PublicConst.Sign.UnSigned, "Length") With {.SetVisibility = Function(x As ClsPlateWasher) x.WasherType = "Rectangular"}
    Public Property Diameter As New Units.Length(Me, Html.Subscript("P", "d"), "The diameter of the plate washer",
                                     "The diameter of the circular plate washer.", PublicConst.Sign.UnSigned, "Diameter") With {.SetVisibility = Function(x As ClsPlateWasher) x.WasherType = "Round"}
    Public Property Thickness As New Units.Length(Me, Html.Subscript("P", "t"), "Plate Washer Thickness",
                                     "The thickness of the plate washer, typically this would be >= 1/2 in [12 mm].", PublicConst.Sign.UnSigned, "Thickness") With {.SetVisibility = Function(x As ClsPlateWasher) x.WasherType <> "None"}
    Public Property HoleDia As New Units.Length(Me, Html.Subscript("P", "dh"), "Bolt Hole Diameter",
                                     "The diameter of the hole in the plate washer.  Since plate washers are usually fitted loose, they can be just slightly larger than the diameter of the bolt.  Typically the hole is about 1/8 [3 mm] larger than the bolt diameter.", PublicConst.Sign.UnSigned, "HoleDia") With {.SetVisibility = Function(x As ClsPlateWasher) x.WasherType <> "None"}

    Public Overrides ReadOnly Property ButtonText As String
        Get
            ' Case Else covers "Rectangular" and prints length x width x thickness in the
            ' thickness unit. The round text gives only the outside and hole diameters and leaves
            ' out thickness.
            Select Case WasherType
                Case "None" : Return "None"
                Case "Round" : Return String.Format("{0:0.0000} OD x {1:0.0000} ID {2}", Diameter.DisplayValue, HoleDia.DisplayValue, Diameter.DisplayUnit.Symbol)
                Case Else : Return String.Format("{0:0.0000} x {1:0.0000} x {2:0.0000} {3}", Length.DisplayValue, Width.DisplayValue, Thickness.DisplayValue, Thickness.DisplayUnit.Symbol)
            End Select
        End Get
    End Property

    Sub New()
        DisableValidation = False
        Validate()
    End Sub
    ''' <summary>
    ''' Sizes are given in inches. The type is set after the sizes, and validation is then enabled
    ''' and run once more on the finished object.
    ''' </summary>
    Sub New(_Diameter As Double, _HoleDia As Double, _Thickness As Double)
        Me.Diameter.Inches.Value = _Diameter
        Me.HoleDia.Inches.Value = _HoleDia
        Me.Thickness.Inches.Value = _Thickness
        Me.WasherType = "Round"
        DisableValidation = False
        Validate()
    End Sub
    Sub New(_Length As Double, _Width As Double, _HoleDia As Double, _Thickness As Double)
        Me.Length.Inches.Value = _Length
        Me.Width.Inches.Value = _Width
        Me.HoleDia.Inches.Value = _HoleDia
        Me.Thickness.Inches.Value = _Thickness
        Me.WasherType = "Rectangular"
        DisableValidation = False
        Validate()
    End Sub

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {WasherTypeUI, Thickness, Diameter, Width, Length, HoleDia}
        End Get
    End Property
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim output As New ClsOutput_Collection
            output.AddLineMulti("A plate washer is used to spread the load from the head of the bolt over the bearing surface of the baseplate.  Since the washer hole can be slid over the bolt easily, the hole diameter is typically just slightly larger than the bolt diameter.  Typically the plate washers are rectangular, but in some special cases they are round.  Rectangular generally works better on a double anchor bolt chair because the length can be made wide enough so that the washer carries the load to each gusset.  ")
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Plate Washer", "Plate Washer",, , output.With(), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Radial room between the stack and the bolt circle: half of Dbc minus Dstk minus twice Fw.
    ''' For example, Dbc 30, Dstk 24 and Fw 0.5 give (30 - 24 - 1) / 2 = 2.5 in. With no baseplate
    ''' parent it returns Double.MaxValue, so the limit never binds.
    ''' </summary>
    Private Function MaxRadialInside() As Double
        Dim bp As ClsBaseplate = Parents.FindParent(Of ClsBaseplate)(Me)
        If Not bp Is Nothing Then
            Return (bp.Dbc.Inches - bp.Dstk.Inches - 2 * bp.Fw) * 0.5
        End If
        Return Double.MaxValue
    End Function
    ''' <summary>
    ''' Radial room outside the bolt circle on the parent, for example OD 36 and Dbc 30 give 3 in.
    ''' Without a parent it returns Double.MaxValue.
    ''' </summary>
    Private Function MaxRadialOutside() As Double
        If Not Parent Is Nothing Then
            Return (Parent.OD - Parent.Dbc) * 0.5
        End If
        Return Double.MaxValue
    End Function


    ''' <summary>
    ''' Each value goes through LineIO under Prefix plus a fixed key, so existing files depend on
    ''' these key strings staying unchanged.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)
        ValretroFileIO.LineIO(Prefix & "WasherType", WasherType, "Rectangular")
        Width.Inches.LineIO(Prefix & "Pw")
        Length.Inches.LineIO(Prefix & "Pl")
        Thickness.Inches.LineIO(Prefix & "Pt")
        HoleDia.Inches.LineIO(Prefix & "Pdh")
        Diameter.Inches.LineIO(Prefix & "Dia")

        ' After the exchange, a shape whose needed sizes are within 0.01 in of zero falls back to
        ' "None". The rectangular check ignores HoleDia, while the round check includes it.
        If WasherType = "Rectangular" Then
            If ValretroFunctions.IsMatch(Width.Inches, 0, 0.01) OrElse ValretroFunctions.IsMatch(Length.Inches, 0, 0.01) OrElse ValretroFunctions.IsMatch(Thickness.Inches, 0, 0.01) Then
                WasherType = "None"
            End If
        End If
        If WasherType = "Round" AndAlso (ValretroFunctions.IsMatch(Diameter.Inches, 0, 0.01) OrElse ValretroFunctions.IsMatch(Thickness.Inches, 0, 0.01) OrElse ValretroFunctions.IsMatch(HoleDia.Inches, 0, 0.01)) Then
            WasherType = "None"
        End If
    End Sub
    Public Overrides Sub Validate()
        ' DisableValidation is raised for the whole run and lowered at the end, so a nested
        ' Validate call returns at once.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        Dim supp As ClsSupportBase = ZalsaDex.Parents.FindParent(Of ClsSupportBase)(Me)
        ' Checks run only inside a support whose BaseplateType is not "None". Otherwise errors are
        ' only cleared and change notifications are still raised.
        If supp IsNot Nothing AndAlso supp?.BaseplateType <> "None" Then
            If Not WasherType = "None" Then
                Header = "Plate Washer"
                ' The bolt diameter comes from Parent when there is one, otherwise from the
                ' riser's baseplate.
                Dim HoleSize As Object = If(Not Parent Is Nothing, Parent.Dbolt.inches.value, Riser.Baseplate.Dbolt.Inches.Value)
                ' In metric the hole must be more than 0.25 mm and at most 3.18 mm over the bolt,
                ' converted to inches by /25.4. In imperial it must be over the bolt and at most
                ' 1/8 in over it, so a 1.0 in bolt allows holes in (1.0, 1.125].
                Dim HoleMin As Object = If(UnitsGlobal = "METRIC", HoleSize + 0.25 / 25.4, HoleSize)
                Dim HoleMax As Object = If(UnitsGlobal = "METRIC", HoleSize + 3.18 / 25.4, HoleSize + 0.125)
                HoleDia.Inches.ValueMeets(">", HoleMin)
                HoleDia.Inches.ValueMeets("<=", HoleMax, , , True)

                Select Case WasherType
                    Case "Round"
                        ' The outside diameter must exceed the larger of the entered hole and the
                        ' minimum hole, so a hole entered too small cannot lower the limit.
                        Diameter.Inches.ValueMeets(">", Math.Max(HoleDia.Inches, CDbl(HoleMin)))
                        ' Both limits are radial room doubled into a diameter. No room on the
                        ' inside is an error, while no room on the outside is only a warning.
                        If Me.MaxRadialInside > 0 Then
                            Diameter.Inches.ValueMeets("<", 2 * MaxRadialInside)
                        Else
                            Diameter.AddError("Baseplate BCD is too low or Baseplate FW is too large")
                        End If

                        If Me.MaxRadialOutside > 0 Then
                            Diameter.Inches.ValueMeets("<", 2 * MaxRadialOutside, , , True)
                        Else
                            Diameter.AddWarning("Baseplate BCD is too large or Baseplate OD is too small")
                        End If

                        ' On a single baseplate with gussets, the washer must fit in Bx("b") less
                        ' twice the support's Fw.
                        If supp.BaseplateType = "Single Baseplate with Gussets" Then
                            Diameter.Inches.ValueMeets("<=", supp.Bx("b").Inches - 2 * supp.Fw.Inches)
                        End If
                        ' The outside diameter is expected to be at least twice the hole, so a
                        ' 1.125 in hole expects 2.25 in or more.
                        Diameter.ValueMeets(">=", Units.Length.From.Inches(HoleDia.Inches * 2), "OD Appears smaller than typical", , True)


                    Case "Rectangular"
                        ' Width is the radial dimension, so it gets the same inside and outside
                        ' limits as the round diameter. Length gets only the hole limit and the
                        ' gusset limit.
                        Width.Inches.ValueMeets(">", Math.Max(HoleDia.Inches, CDbl(HoleMin)))
                        If Me.MaxRadialInside > 0 Then
                            Width.Inches.ValueMeets("<=", 2 * MaxRadialInside)
                        Else
                            Width.AddError("Baseplate BCD is too low or Baseplate FW is too large")
                        End If

                        If Me.MaxRadialOutside > 0 Then
                            Width.Inches.ValueMeets("<=", 2 * MaxRadialOutside, , , True)
                        Else
                            Width.AddWarning("Baseplate BCD is too large or Baseplate OD is too small")
                        End If

                        Length.Inches.ValueMeets(">", Math.Max(HoleDia.Inches, CDbl(HoleMin)), , True)
                        ' This test reads BaseplateType from Riser.Baseplate, while the round case
                        ' reads it from supp.
                        If Me.Riser?.Baseplate?.BaseplateType = "Single Baseplate with Gussets" Then
                            Length.Inches.ValueMeets("<=", supp.Bx("b").Inches - 2 * supp.Fw.Inches)
                        End If

                End Select
                ' Thickness must be positive for either shape.
                Thickness.Inches.ValueMeets(">", 0)
            End If
        End If
        ' Notifications are raised even when no checks ran, so the UI refreshes after errors are
        ' cleared.
        Me.RaisePropertyChangedAll()
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Radial half-extent of the washer from the bolt centre: the radius when round and half the
    ''' width when rectangular. A 3 in wide washer gives 1.5.
    ''' </summary>
    Public ReadOnly Property RadialDistMin As Double
        Get
            If IsWasher() = False Then Return 0
            Select Case WasherType
                Case "Round" : Return Diameter.Inches / 2
                Case "Rectangular" : Return Width.Inches / 2
                Case Else : Return 0
            End Select
        End Get
    End Property
    Public Overrides Function Edit() As Boolean
        Return WPFUserInput.Edit(Me, "Plate Washer")
    End Function
    Public Function IsWasher() As Boolean
        Select Case WasherType
            ' Every size the shape uses must be nonzero. And does not short-circuit, so all the
            ' tests are evaluated.
            Case "Rectangular" : Return Width.IsNotZero And Length.IsNotZero And Thickness.IsNotZero And HoleDia.IsNotZero
            Case "Round" : Return Diameter.IsNotZero And Thickness.IsNotZero And HoleDia.IsNotZero
            Case Else : Return False
        End Select
    End Function
    ''' <summary>
    ''' The solid is built in feet with the hole centred at the origin. It is extruded along +Z by
    ''' the thickness and then turned -90° about X, which puts the thickness along +Y and the
    ''' original +Y along -Z.
    ''' </summary>
    Public Function ModelSolid() As Solid
        If Not IsWasher() Then Return Nothing

        Select Case WasherType
            Case "Rectangular"
                ' Only indices 1 to 5 are used. Point 1 is the hole centre, and points 2 to 5 are
                ' the corners (W/2, L/2), (-W/2, L/2), (-W/2, -L/2) and (W/2, -L/2). For W = L =
                ' 0.5 ft these are ±0.25.
                Dim x(10) As Double
                Dim y(10) As Double
                x(1) = 0.0
                y(1) = 0.0
                x(2) = x(1) + Width.Feet / 2
                y(2) = y(1) + Length.Feet / 2
                x(3) = x(2) - Width.Feet
                y(3) = y(2)
                x(4) = x(3)
                y(4) = y(3) - Length.Feet
                x(5) = x(2)
                y(5) = y(4)

                Dim crvs As New List(Of devDept.Eyeshot.Entities.ICurve)

                Dim circ As New Circle(x(1), y(1), 0, HoleDia.Feet / 2)
                ' The edges run 2→3, 3→4 and 4→5, and the next line closes 5→2, giving a
                ' counterclockwise loop that cc.Reverse then turns clockwise.
                For i As Integer = 2 To 4
                    crvs.Add(New Line(x(i), y(i), x(i + 1), y(i + 1)))
                Next
                crvs.Add(New Line(x(5), y(5), x(2), y(2)))
                Dim cc As New devDept.Eyeshot.Entities.CompositeCurve(crvs)
                cc.Reverse()
                Dim profile As New devDept.Eyeshot.Entities.Region(cc)
                Dim washerSolid As Solid = profile.ExtrudeAsSolid(New Vector3D(0, 0, Thickness.Feet), 0.01)
                Dim rr As New devDept.Eyeshot.Entities.Region(circ)
                ' The hole is cut by extruding the hole circle through the same thickness.
                washerSolid.ExtrudeRemove(rr, New Vector3D(0, 0, Thickness.Feet), PublicConst.DwgTol, False)
                washerSolid.Rotate(-Math.PI / 2, Vector3D.AxisX)
                Return washerSolid

            Case "Round"
                ' Two concentric circles at the origin: the outer one becomes the extruded
                ' profile, and the inner one is cut out as the bolt hole.
                Dim c1 As New Circle(0, 0, 0, Diameter.Feet / 2)
                Dim c2 As New Circle(0, 0, 0, HoleDia.Feet / 2)
                Dim crv As New devDept.Eyeshot.Entities.CompositeCurve(c1)
                crv.Reverse()

                Dim profile As New devDept.Eyeshot.Entities.Region(crv)
                Dim washerSolid As Solid = profile.ExtrudeAsSolid(New Vector3D(0, 0, Thickness.Feet), 0.01)
                Dim rr As New devDept.Eyeshot.Entities.Region(c2)
                washerSolid.ExtrudeRemove(rr, New Vector3D(0, 0, Thickness.Feet), PublicConst.DwgTol, False)
                washerSolid.Rotate(-Math.PI / 2, Vector3D.AxisX)
                Return washerSolid

            Case Else
                Return Nothing
        End Select

    End Function
    Public ReadOnly Property InputEcho As ClsOutput_Collection
        Get
            Return InputEchoBuilder.Standard(Me, 0, "", "Plate Washer:  ")
        End Get
    End Property
End Class
