' Builds a stiffener's cross-section as a set of rectangles and draws it in an Eyeshot design
' viewport. RectangleCol chooses flat bars, a structural shape or a custom collection according to
' StiffType, and reduces sizes by the corrosion allowance. Entities2D first refreshes the stack OD
' and thickness from the parent breach or vertical stiffener. It then draws the shell as lines or
' circles according to StiffenerApplication, and hands the rectangles to Entities2D_Stiffener,
' which places each one as a region. ArcAdjustment supplies the x offset of the shell circles for
' vertical stiffeners, and SectProp caches the section properties it reads.
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports MathNet.Numerics.Interpolation
Imports ZalsaDex.ValretroEquipDLL

Partial Public Class Stiffener
    Inherits Module_StrucShapes.ShapeProperties
    Implements IUserInput



  ''' <summary>
  ''' The prefix gains "AttachBeam.", so the keys read like prefix + "AttachBeam.Country". Each
  ''' LineIO call gets both the backing field and the property, and section properties are refreshed
  ''' only after all four values have been handled.
  ''' </summary>
  Public Sub FileIOLug(prefix As String)
    prefix = prefix + "AttachBeam."
    ValretroFileIO.LineIO(prefix + "Country", Me._Country, Me.Country)
    ValretroFileIO.LineIO(prefix + "Shape", Me._Shape, Me.Shape)
    ValretroFileIO.LineIO(prefix + "Size", Me._SizeString, Me.Size)
    ValretroFileIO.LineIO(prefix + "Material", Me._Material, Me.Material)

    UpdateSectionProperties(False)
  End Sub


  ''' <summary>
  ''' Each branch except Else calls Analyze on the collection before returning it. Passing False
  ''' sets CA to zero, so the rectangles come out at their nominal sizes.
  ''' </summary>
  Public Function RectangleCol(Optional UseCorrosionAllowance As Boolean = True) As ClsRectangle_Collection
    '- Links stack to stiffener properties and shape properties

    '------------- Caclaute Stiffener Rectangles----------------------
    Dim CA As Double = If(UseCorrosionAllowance, Me.CAValue, 0)
    Dim Rect_Collection As ClsRectangle_Collection
    Select Case Me.StiffType
      Case "Flat Bar(s)"
        Rect_Collection = New ClsRectangle_Collection
        ' Centers the bars about y = 0. For example, 3 bars at 2 in spacing give Start =
        ' -(3-1)*2/2 = -2, so the bar centers sit at -2, 0 and 2.
        Dim Start As Double = -(Me.FlatQty.Value - 1) * Me.FlatSpacing.Inches / 2
        For jj As Integer = 0 To CInt(Me.FlatQty.Value - 1)
          ' Depth is reduced by CA once and thickness by 2*CA, one for each face. The x center is
          ' half the reduced depth, so each bar runs from x = 0 outward.
          Rect_Collection.AddRect("Flat # " & CStr(jj + 1), Me.FlatDepth.Inches - CA, Me.FlatThk.Inches - 2 * CA, (Me.FlatDepth.Inches - CA) / 2, Start + Me.FlatSpacing.Inches * jj, 0, True, 0)
        Next
        ' And evaluates both conditions. The shell strip is added only when more than one bar is
        ' present.
        If Me.FlatIncludeShell And Me.FlatQty.All > 1 Then
          ' Spans from the outer face of the first bar to the outer face of the last. For example,
          ' 0.5 in bars, 3 of them at 2 in spacing, give 0.5 + 2*2 = 4.5.
          Dim ThickSum As Double = Me.FlatThk.Inches + (Me.FlatQty.Value - 1) * Me.FlatSpacing.Inches
          ' Centered at x = -StackThk/2, so the shell occupies x from -StackThk to 0, on the
          ' opposite side of the bars.
          Rect_Collection.AddRect("Shell", StackThk, ThickSum, -StackThk / 2, 0, 0, True, 0)
        End If
        Rect_Collection.Analyze()
        Return Rect_Collection


      Case "Structural Shape"
        Dim OldCA As Double = Me.CAValue
        With Me
          ' Validation is switched off only for the CAValue write, and the previous setting is
          ' restored right after it.
          Dim OldDisableValidation As Boolean = .DisableValidation
          .DisableValidation = True
          ' CA is written to CAValue for the call below, and the stored value is put back
          ' afterwards. StrucShapeSimple.RectangleCol reads it from Me.
          .CAValue = CA
          .DisableValidation = OldDisableValidation
        End With
        Rect_Collection = StrucShapeSimple.RectangleCol(Me)
        ' The field is written directly, so putting the stored value back runs no validation.
        _caValue = OldCA
        Rect_Collection.Analyze()
        Return Rect_Collection
      Case "Custom"
        Rect_Collection = Me.StiffenerCustomCol.RectangleCol
        Rect_Collection.Analyze()
        Return Rect_Collection
      ' An unrecognized StiffType returns an empty collection, which Entities2D treats as nothing
      ' to draw and clears the viewport.
      Case Else
        Return New ClsRectangle_Collection
    End Select

  End Function

  Private ReadOnly Property SectProp As Module_StrucShapes.ShapeProperties
    Get
      ' Computed on first access and then kept in _SectProp. The corrosion flag passed in is true
      ' whenever CAValue is positive.
      If Me._SectProp Is Nothing Then Me._SectProp = StrucShapeSimple.SectionProperties(Me, Me.CAValue > 0)
      Return Me._SectProp
    End Get
  End Property

  ''' <summary>
  ''' Returns 0 for any application other than the two vertical stiffener types. Otherwise r is the
  ''' inner shell radius for inside stiffeners or the outer radius for outside ones. Config then
  ''' selects which half-dimension of the section goes to ArcDrop together with the diameter 2*r.
  ''' Entities2D uses the result as the x position of both shell circle centers.
  ''' </summary>
  Public Function ArcAdjustment() As Double
    '(Flat bar OD) Locates tightest outside radius of the flat-bar attached to barrel
    'Equal Angle 'Bulb Angle 'Channel 'WF or IBeam

    If Me.StiffenerApplication <> "Vertical Stiffener" AndAlso
       Me.StiffenerApplication <> "Breach Vertical Stiffener" Then Return 0


    '    Half Extention: Web Depth goes into r
    '    STD Fillet Radius = Thickness   ????
    '    Flange goes into theta, with additional corner shift not added
    '    Deflection: r value minus triangle with h Half Extension Web Depth and width Half the Flange

    With Me.SectProp
      Dim Web_Height As CommonUnit = .D.Inches  'just web
      Dim Web_thick As CommonUnit = .Tf.Inches
      Dim flange_width As CommonUnit = .Bf.Inches

      Dim r As Double
      If Me.IsInside Then
        r = (Me.StackOD / 2) - Me.StackThk

        Select Case Me.Config

          Case "Channel in Weak Direction with Flanges Welded", "IBeam Weak Direction",
                   "Channel in Weak Direction with web Welded", "Unequal Angle w/ Short Leg Outward"
            Return ValretroFunctions.ArcDrop(r * 2, Web_Height / 2)
          Case "Channel in Strong Direction", "IBeam Strong Direction",
               "Unequal Angle w/ Long Leg Outward", "Tee with the Web Directed Outward"
            Return ValretroFunctions.ArcDrop(r * 2, flange_width / 2)
          Case "Tee with the Web Directed Inward"
            Return ValretroFunctions.ArcDrop(r * 2, Web_thick / 2)
          Case Else
            ' Configurations not listed here give no shift.
            Return 0 'No Adjustment
        End Select
      Else
        r = Me.StackOD / 2
        Select Case Me.Config
          Case "Channel in Weak Direction with Flanges Welded", "IBeam Weak Direction"
            ' For example, D = 8 and Tf = 0.5 give 8/2 - 0.5 = 3.5.
            Dim Web_Centerline As Double = (Web_Height / 2) - (Web_thick)
            Return ValretroFunctions.ArcDrop(r * 2, Web_Centerline)
          Case Else
            Return 0
        End Select
      End If
    End With
  End Function

  ''' <summary>
  ''' Reads OD and thickness from the riser at the parent's elevation: Elevation for a breach,
  ''' ElevBot for a vertical stiffener. If no parent is found, or the application is another type,
  ''' the current stack values stay as they are.
  ''' </summary>
  Private Sub UpdateStack()
    If Me.StiffenerApplication = "Breach Vertical Stiffener" Then
      Dim Breach As ClsBreach
      Breach = Parents.FindParent(Of ClsBreach)(Me)
      If Breach IsNot Nothing Then
        Me.StackOD = GlobalValretroStack.StackSys.Riser.Dims.FindOD(Breach.Elevation, 0)
        Me.StackThk = GlobalValretroStack.StackSys.Riser.Dims.FindThk(Breach.Elevation, False, 0)
      End If
    ElseIf Me.StiffenerApplication = "Vertical Stiffener" Then
      Dim SV As ClsStiffVer
      SV = Parents.FindParent(Of ClsStiffVer)(Me)
      If SV IsNot Nothing Then
        Me.StackOD = GlobalValretroStack.StackSys.Riser.Dims.FindOD(SV.ElevBot, 0)
        Me.StackThk = GlobalValretroStack.StackSys.Riser.Dims.FindThk(SV.ElevBot, False, 0)
      End If
    End If
  End Sub

  Public Sub Entities2D(ByRef vpd As devDept.Eyeshot.Control.Design)
    Try
      '########################################################################################
      '             Initialization of Entities2D
      '########################################################################################

      Me.UpdateStack()

      ' Fallbacks for when the parent lookup left the values at zero. This also guarantees that
      ' the circle drawing further down has positive sizes.
      If Me.StackOD = 0 Then Me.StackOD = 36
      If Me.StackThk = 0 Then Me.StackThk = 0.25

      Dim Rect_Collection As ClsRectangle_Collection = Me.RectangleCol(True) 'Calculate rectangles with the calculated corrosion allowance
      ' An empty collection clears the viewport, and the method returns before any layers are
      ' built.
      If Rect_Collection.HasNoItems() Then
        vpd.Clear()
        Exit Sub
      End If

      '###############################################################################################
      '                                      For All Types
      '###############################################################################################
      If Not Me.StiffType.In("None") Then


        Select Case Me.StiffenerApplication
          Case "Stiffening Ring", "Breach Circumferential Stiffener"
            'self explanatary cases
            '#######################################################################################
            '                                  Stiffening Rings
            '#######################################################################################

            Eyeshot_Methods.BuildLayers(vpd, {"Stack Shell", "Stiffeners", "Dimensions"})
            Dim Length As Double = Rect_Collection.Max_X_Dim
            ' The shell lines extend 2 units beyond the stiffener at both top and bottom.
            Dim ex As Integer = 2

            '----------------------Add Line that Separates Stiffener to Vessel
            Dim TopY As Double = Rect_Collection.Max_Y_Dim1
            Dim BotY As Double = Rect_Collection.Min_Y_Dim
            ' The shell appears as two vertical lines at x = 0 and x = -StackThk. For example,
            ' BotY = -2 and TopY = 3 give lines running from y = 5 to y = -4.
            Dim Dim_TopRight As New Point3D(0, (TopY + ex), 0)
            Dim Dim_BotRight As New Point3D(0, (BotY - ex), 0)
            Dim Dim_TopLeft As New Point3D(-Me.StackThk, (TopY + ex), 0)
            Dim Dim_BotLeft As New Point3D(-Me.StackThk, (BotY - ex), 0)

            Dim Line_Right As New Line(Dim_TopRight, Dim_BotRight)
            Dim Line_Left As New Line(Dim_TopLeft, Dim_BotLeft)


            ' For inside rings the shell moves to x from StackThk to 0. Entities2D_Stiffener then
            ' flips the stiffener by rotating it pi about the Y axis, putting it on the negative x
            ' side.
            If Me.IsInside Then
              Line_Right.Translate(Me.StackThk, 0, 0)
              Line_Left.Translate(Me.StackThk, 0, 0)
            End If


            vpd.Entities.Add(Line_Right, "Stack Shell")
            vpd.Entities.Add(Line_Left, "Stack Shell")
            Me.Entities2D_Stiffener(vpd, Rect_Collection, 0, 0)
          Case "Vertical Stiffener", "Breach Vertical Stiffener"
            '#######################################################################################
            '                                  Vertical Stiffener
            '#######################################################################################
            Eyeshot_Methods.BuildLayers(vpd, {"Stack Shell", "Stiffeners", "Dimensions"})


            ' The rectangles are shifted along x by this radius, so their x = 0 edge lands on the
            ' inner or outer shell surface.
            Dim Dim_Radius As Double = If(Me.IsInside, Me.StackOD / 2 - Me.StackThk, Me.StackOD / 2)

            If Me.StackOD > 0 AndAlso Me.StackThk > 0 Then
              Dim Circle_Outside As Region = Region.CreateCircle(Me.ArcAdjustment, 0, Me.StackOD / 2)
              ' The inner circle is drawn at radius OD/2 - StackThk, so the two circles bound the
              ' shell wall.
              Dim Circle_Inside As Region = Region.CreateCircle(Me.ArcAdjustment, 0, Me.StackOD / 2 - Me.StackThk)

              Circle_Outside.Regen(0.00001)
              Circle_Inside.Regen(0.00001)
              vpd.Entities.Add(Circle_Outside, "Stack Shell")
              vpd.Entities.Add(Circle_Inside, "Stack Shell")
            End If

            ' Mirroring makes the inside stiffener extend toward negative x, that is, into the
            ' stack from the inner surface.
            If Me.IsInside Then Rect_Collection.Mirror_About_Yaxis()

            Me.Entities2D_Stiffener(vpd, Rect_Collection, Dim_Radius, 0)

          Case "LugAttachment"
            '#######################################################################################
            '                                  Lugs
            '#######################################################################################
            Eyeshot_Methods.BuildLayers(vpd, {"Stiffeners", "Dimensions"})
            Me.Entities2D_Stiffener(vpd, Rect_Collection, 0, 0)

        End Select
      End If

      '##############################################################################################
      '                                         Final Calculations
      '##############################################################################################
      For i = 0 To vpd.Entities.Count - 1
        ' Marks every entity from index 2 onward as selected before zooming; all selections are
        ' cleared again after Regen.
        vpd.Entities(i).Selected = i > 1
      Next

      Select Case Me.StiffenerApplication
          Case "Stiffening Ring", "Breach Circumferential Stiffener", "LugAttachment"
            vpd.ZoomFit(False)
          Case Else
            vpd.ZoomFit(True, 40)
      End Select

      vpd.Invalidate()

      vpd.Entities.Regen()
      For i = 0 To vpd.Entities.Count - 1
        vpd.Entities(i).Selected = False
      Next

    Catch ex As Exception
      ' Errors are shown in a message box with the full exception text, and drawing stops at that
      ' point.
      ValretroBox.Show("An error occurred: " + ex.ToString, "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
    End Try

  End Sub

  ''' <summary>
  ''' Radius shifts each region along x and Orientation rotates it in degrees about Z at the origin.
  ''' Both happen before the application-specific flips. A Nothing collection returns without
  ''' drawing.
  ''' </summary>
  Public Sub Entities2D_Stiffener(ByRef vpd As devDept.Eyeshot.Control.Design, Rect_Collection As ClsRectangle_Collection, Radius As Double, Orientation As Double)
    '######################################################
    '    Build Stiffener Profile
    '######################################################
    Try
      If Rect_Collection Is Nothing Then
        Exit Sub
      End If

      ' Rectangles with a non-positive width or height are skipped. Each center is converted to a
      ' lower-left corner; for example, Xc = 2 and Dx = 4 give Xll = 0.
      For Each Region As Region In From Rect In Rect_Collection
                                   Where Rect.Dx > 0 And Rect.Dy > 0
                                   Let Xll = Rect.Xc - Rect.Dx / 2
                                   Let Yll = Rect.Yc - Rect.Dy / 2
                                   Select devDept.Eyeshot.Entities.Region.CreateRectangle(Xll, Yll, Rect.Dx, Rect.Dy, 0, False)
        Region.Translate(Radius, 0, 0)
        Region.Rotate(ValretroFunctions.DegToRad(Orientation), New Point3D(0, 0, 0), New Point3D(0, 0, 1))
        If Me.IsInside Then
          Select Case Me.StiffenerApplication
            Case "Stiffening Ring", "Breach Circumferential Stiffener"
              ' Rotating pi about Y mirrors x, so inside rings flip across the shell line.
              Region.Rotate(Math.PI, Vector3D.AxisY)
            Case "Vertical Stiffener"

          End Select

        Else
          Select Case Me.StiffenerApplication
            Case "LugAttachment"
              ' Outside lugs are turned 90 degrees about Z, so their x extent becomes vertical.
              Region.Rotate(Math.PI / 2, Vector3D.AxisZ)
          End Select

        End If

        vpd.Entities.Add(Region, "Stiffeners")

      Next
      ' Zooms and repaints after each call. Entities2D zooms again afterwards using its own
      ' per-application settings.
      vpd.CreateControl()
      vpd.ZoomFit()
      vpd.Invalidate()
    Catch ex As Exception

    End Try
  End Sub


End Class
