' Models a group of vertical stiffeners fastened to a stack over an elevation range, and keeps the
' stiffener profile in a `Stiffener` object that most of the profile properties here read and
' write through. Stiffeners are either symmetric, with angles generated from `Qty` and
' `OrienFirst`, or asymmetric, with angles taken from a manual list edited through
' `StiffVerAutoGenerate`. `Rectangles`, `Qty` and `Density` feed the uniform weight and its total
' over the height. `Entities` draws one extruded solid per profile rectangle, per orientation and
' per overlapping riser element. Setters and editors call `Validate`, which runs under a
' `DisableValidation` guard.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports Eyeshot_Extension
Imports ZalsaDex.HelpBuilders
Imports ZalsaDex.General
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.Eyeshot_Methods
Imports System.Windows
Imports ZalsaDex.Extensions
Imports PublicFunctions
Imports PublicFunctions.Angle
Imports PublicFunctions.Area
Imports PublicFunctions.Length
Imports PublicFunctions.ReplaceSpecialCharInString
Imports ValretroEnumerations
Imports ValretroInterfaces

<Serializable()>
Partial Public Class ClsStiffVer
    Inherits StackAttachRangeDouble
    Implements ValretroFileIO.IFileIO
    Implements IUserInput

    ''' <summary>
    ''' The weight is spread along the height, matching the per-foot value that `WtUniformValue`
    ''' computes.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property

    ''' <summary>
    ''' Holds the manual orientation list. `OrientationsClick` edits it, `Orientations` reads it
    ''' when asymmetric, and `FileIO` saves it through `Orientations_Manual`.
    ''' </summary>
    Private Property StiffVerAutoGenerate As New ClsStiffVerAutoButton

#Region "Stiffener"

    ''' <summary>
    ''' Created in the constructor with `Parent = Me`. The pass-through properties below store
    ''' nothing themselves and read and write this object, so it must exist before any of them is
    ''' touched.
    ''' </summary>
    Public Property Stiffener As Stiffener
    Public ReadOnly Property Stiffener_Desc() As String
        Get
            Return Stiff_Ring_Desc()
        End Get
    End Property

    Public Property [Stiffener_DefineUI] As UIButton

    ''' <summary>
    ''' Opens the stiffener editor with `UseSummaryUI` switched off and restores it afterwards.
    ''' `Validate` runs only when the editor reports a confirmed edit.
    ''' </summary>
    Public Sub VerticalStiffenerForm()
        Dim OD As CommonUnit = RiserDims.FindOD(TopElev, 0).Feet
        Dim Thk As Units.Length = RiserDims.FindThk(TopElev, False, 0)

        Stiffener.UseSummaryUI = False


        If WPFStiffener.Edit(Stiffener, Nothing) Then
            Me.Validate()
        End If

        Stiffener.UseSummaryUI = True
    End Sub
#Region "Bayonet"
    ''' <summary>
    ''' Of the pass-through values, only `StiffType` is written by this class's `FileIO`. The rest
    ''' rely on `Stiffener.FileIO`.
    ''' </summary>
    Public Property StiffType As String
        Get
            Return Me.Stiffener.StiffType
        End Get
        Set(ByVal value As String)
            Me.Stiffener.StiffType = value
        End Set
    End Property
    Public Property Country As String
        Get
            Return Me.Stiffener.Country
        End Get
        Set(ByVal value As String)
            Me.Stiffener.Country = value
        End Set
    End Property
    Public Property Shape As String
        Get

            Return Me.Stiffener.Shape
        End Get
        Set(ByVal value As String)
            Me.Stiffener.Shape = value
        End Set
    End Property
    Public Property Size As String
        Get

            Return Me.Stiffener.Size
        End Get
        Set(ByVal value As String)
            Me.Stiffener.Size = value
        End Set
    End Property
    Public Property Config As String
        Get

            Return Me.Stiffener.Config
        End Get
        Set(ByVal value As String)
            Me.Stiffener.Config = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as plain inches. The setter writes into the inch value of `FlatDepth`, which `Depth`
    ''' returns for the "FLAT" shape.
    ''' </summary>
    Public Property Flat_Depth As Double
        Get
            Return Me.Stiffener.FlatDepth.Inches
        End Get
        Set(value As Double)
            Me.Stiffener.FlatDepth.Inches.Value = value
        End Set
    End Property
    Public Property Material As String
        Get
            Return Me.Stiffener.Material
        End Get
        Set(ByVal value As String)
            Me.Stiffener.Material = value
        End Set
    End Property

#End Region





#End Region

    Private _Shape_Fac As Double
    ''' <summary>
    ''' Setting it runs `Validate`, which compares the value with 1.4 using a 0.01 tolerance.
    ''' </summary>
    Public Property Shape_Fac As Double
        Get

            Return _Shape_Fac
        End Get
        Set(value As Double)
            _Shape_Fac = value
            Validate()
        End Set
    End Property

    Public Property Shape_FacUI As UIEntry


    Public ReadOnly Property AsymmetricEnabled As Boolean
        Get
            Return Asymmetric
        End Get
    End Property

    ''' <summary>
    ''' A `Units.Boolean` used directly as a condition. It switches `Qty`, `OrienFirst` and
    ''' `Orientations` between the stored symmetric values and the manual list.
    ''' </summary>
    Public Property Asymmetric As Units.Boolean
    Private _Qty As Integer
    ''' <summary>
    ''' When asymmetric, the count of `Orientations` is returned, which is then the manual list
    ''' count. This cannot loop, because the asymmetric branch of `Orientations` never reads `Qty`.
    ''' Otherwise the stored `_Qty` is returned.
    ''' </summary>
    Public Property Qty As Integer
        Get
            If Asymmetric Then
                If Orientations.Count > 0 Then
                    Return Orientations.Count
                Else
                    Return 0
                End If

            End If

            Return _Qty
        End Get
        Set(value As Integer)
            _Qty = value
            Validate()
        End Set
    End Property
    Public Property QtyUI As UIEntry

    Private _OrienFirst As Double
    ''' <summary>
    ''' When asymmetric, the first manual angle is returned, or 0 if the list is empty. The stored
    ''' value is used only for symmetric spacing.
    ''' </summary>
    Public Property OrienFirst As Double
        Get
            If Asymmetric Then
                If Orientations.Count > 0 Then
                    Return Orientations(0)
                Else
                    Return 0
                End If
            End If
            Return _OrienFirst
        End Get
        Set(value As Double)
            _OrienFirst = value
            Validate()
        End Set
    End Property
    Public Property OrienFirstUI As UIEntry
    Public ReadOnly Property OrientationButton As String
        Get
            ' The button caption is the orientation list rendered by `List_to_String`, and only
            ' the first string it returns is shown.
            Return ValretroFunctions.List_to_String(Orientations.ToListOfString, 100, True)(0)
        End Get
    End Property
    Public ReadOnly Property Orientations As List(Of Double)
        Get
            ' Rebuilt on every read, never cached. Each angle is formatted through the two-place
            ' degree unit and parsed back with `Val`.
            Dim List As New List(Of Double)
            If Asymmetric Then
                'user must enter the values
                List.AddRange(StiffVerAutoGenerate.Orientations_Manual.Select(Function(item) Val(PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(item.Orientation, "ENGLISH", False, False, "", False))))
            Else

                Dim Orientation_First = OrienFirst
                ' The circle is divided evenly by the count. For example, `Qty` 4 and `OrienFirst`
                ' 45 give a spacing of 90 and the angles 45, 135, 225 and 315. With `Qty` 0 the
                ' Double division does not throw and the loop adds nothing, so the list is empty.
                Dim Orientation_Spacing = 360 / Qty

                For i = 1 To Qty
                    List.Add(Val(PublicUnits.Unit.Angular.Degrees.Places2.SendStrToForm(Orientation_First, "ENGLISH", False, False, "", False)))
                    Orientation_First += Orientation_Spacing
                Next

            End If
            Return List
        End Get
    End Property
    Public Property OrientationButtonUI As UIButton

    ''' <summary>
    ''' `ShowUC` is set before the editor opens. `Validate` runs only when the edit is confirmed.
    ''' </summary>
    Private Sub OrientationsClick()
        StiffVerAutoGenerate.Orientations_Manual.ShowUC = True
        If WPFUserInputAndDG.Edit(StiffVerAutoGenerate, StiffVerAutoGenerate.Orientations_Manual, "Vertical Stiffeners Orientation", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the helper's list rather than a field of this class. `FileIO` replaces it with
    ''' an empty list when it is Nothing.
    ''' </summary>
    Public Property Orientations_Manual As List(Of Double)
        Get
            Return StiffVerAutoGenerate.Orientations_Manual_List
        End Get
        Set(value As List(Of Double))
            StiffVerAutoGenerate.Orientations_Manual_List = value
        End Set
    End Property

    Public ReadOnly Property RiserDims As RiserDims.ClsRiserDims
        Get
            Return Riser.Dims
        End Get
    End Property

    ''' <summary>
    ''' A stiffener counts only if there is at least one of them and the profile has a nonzero
    ''' combined area.
    ''' </summary>
    Public Overloads Function IsStiff() As Boolean
        Return (Qty > 0 AndAlso Rectangles.Comb_Area > 0)
    End Function
#Region "IEntries Implementation"
    'Condition the UIEntries
    Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            ' This order sets the order of the entries in the form and in `Help`. `Asymmetric` is
            ' listed itself because it serves as its own entry. `StiffAreaUI` is left out.
            Return {Stiffener_DefineUI, TopElevUI, BotElevUI, Shape_FacUI, Asymmetric, QtyUI, OrienFirstUI, OrientationButtonUI}
        End Get
    End Property
    Overrides ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output = New ClsOutput_Collection()
            Output.AddLineMulti("A vertical stiffener can be added to a stack in order to provide additional stiffness to the cylinder.  Although it does increase the section properties of the cylinder, the addition of a vertical stiffener can increase the wind drag.  A smooth cylinder has a relative low wind drag coefficient (Shape Factor), usually around 0.7.  Adding a vertical stiffener can significantly increase this wind drag.  In light of better information, we recommend using the shape factor which is considered when helical strakes are specified, which is typically 1.4", Nothing,
            HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)

            Return HelpBuilder.Standard(UIEntries, "Vertical Stiffener", "Vertical Stiffener", "", "", Output.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Setters on this class call `Validate`, so the guard stops it from re-entering while it
    ''' raises property changes. It is cleared again only on the last line.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub

        DisableValidation = True

        ' Errors from the previous run are dropped first, so only the current checks remain. The
        ' header is set before the base checks use it.
        ClearErrorsAll()

        Header = "Vertical Stiffener"

        MyBase.Validate()


        ValueMeets(NameOf(Shape_Fac), Shape_Fac, "=", 1.4, PublicUnits.Unit.None.Places2, Me.Header, "", True, True, 0.01)

        ' A description of "None" means no stiffener profile has been chosen yet.
        If Stiffener_Desc = "None" Then
            AddError(NameOf(Stiffener_Desc), "Must select a Stiffener Type", header)
        End If


        ' The two cases are exclusive. An asymmetric set needs at least one manual angle, and the
        ' error is shown on the orientation button. A symmetric set needs a nonzero quantity.
        If Asymmetric And Orientations_Manual.Count = 0 Then
            AddError(NameOf(OrientationButton), "At least one orientation must be entered", header)
        ElseIf Not Asymmetric AndAlso Qty = 0 Then
            AddError(NameOf(Qty), "At least one stiffener must be entered", header)
        End If


        ValidateParent()


        ' The caption and description are not backed by setters, so they are raised explicitly
        ' around the bulk refresh.
        RaisePropertyChanged(NameOf(OrientationButton))
        RaisePropertyChanged(NameOf(Stiffener_Desc))


        IEntryHelper.RaisePropertyChangedAll(Me)

        RaisePropertyChanged(NameOf(OrientationButton))

        DisableValidation = False


    End Sub


    ''' <summary>
    ''' The area in square inches, times the count, times the density in pounds per cubic foot,
    ''' divided by 144, gives pounds per foot. For example, 3 in² × 4 × 490 / 144 ≈ 40.83. The
    ''' getter overwrites the backing field on every read, so a value set through the setter lasts
    ''' only until the next read.
    ''' </summary>
    Public Overrides Property WtUniformValue() As Double
        Get

            Dim Rectangles = Me.Rectangles
            ' The guard checks `Comb_Axc`, while the product uses `Comb_Area`.
            If Rectangles.Comb_Axc > 0 And Qty > 0 Then
                _WtUniformValue = Rectangles.Comb_Area * Qty * Density.LbPerCubicFt * (1 / 144)
            Else
                _WtUniformValue = 0
            End If

            Return _WtUniformValue
        End Get
        Set(value As Double)
            _WtUniformValue = value
        End Set
    End Property
    ''' <summary>
    ''' The per-foot weight is multiplied by the elevation span. For example, 40.83 over 50 − 10 =
    ''' 40 gives about 1633. The setter discards its value.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get
            Return WtUniform.PoundPerFoot * (TopElev - ElevBot)
        End Get
        Set(value As Double)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The combined rectangle area of one stiffener profile, which the area entry labels "Area of
    ''' One Stiffener".
    ''' </summary>
    Public ReadOnly Property StiffArea As Double
        Get
            Return Rectangles.Comb_Area
        End Get
    End Property

    Public Property StiffAreaUI As UIEntry

    Public Property Density As Units.Density
    ''' <summary>
    ''' Built by the stiffener with the argument True. `Depth` asks for the collection with False
    ''' instead.
    ''' </summary>
    Public ReadOnly Property Rectangles As ClsRectangle_Collection
        Get
            Return Stiffener.RectangleCol(True)
        End Get
    End Property

    Public Sub New()

        ' Must come first, because the pass-through setters further down write into this object.
        Stiffener = New Stiffener("Vertical Stiffener", Nothing, 0) With {.Parent = Me}


        ' The button's caption is bound to `Stiffener_Desc`, so it shows the chosen profile's
        ' description.
        Stiffener_DefineUI = New UIButton(Me, NameOf(Stiffener_Desc), " Define Stiffener", "Click to Make detailed selection of the vertical stiffener shape profile.  The description of the stiffener chosen is shown on this button.", NameOf(Stiffener_DefineUI))
        Stiffener_DefineUI.ClickMethod = AddressOf VerticalStiffenerForm


        Shape_FacUI = New UIEntry(Me, NameOf(Shape_Fac), PublicConst.UITypes.DoubleU, PublicUnits.Unit.None.Places3, "ShapeFac", "Enter the effective shape factor for the cylinder section with these vertical stiffeners.   To be conservative, we typically recommend that 1.4 is used, which is what is used if a section has helical strakes.  Since a vertical stiffener increases wind drag, then this will account for this increase in wind drag.", NameOf(Shape_FacUI)) With
                         {.Description = "Shape factor for the Cylinder with Stiffeners"}

        Asymmetric = New Units.Boolean(Me, NameOf(Asymmetric), "Stiffeners are Asymmetric", "Check if the stiffeners are asymmetric, meaning that they are not evenly spaced around the circumference of the cylinder.  If the stiffeners are symmetric, which is evenly spaced around the circumference, then leave this box unchecked.", NameOf(Asymmetric))
        ' Enabled only while the set is symmetric, since the asymmetric count comes from the
        ' manual list.
        QtyUI = New UIEntry(Me, NameOf(Qty), PublicConst.UITypes.IntegerU, PublicUnits.Unit.Integer, NameOf(Qty), "The quantity of the stiffeners to be evenly spaced around the circumference of the cylinder.  This entry is only required if the stiffeners are symmetric.", NameOf(QtyUI)) With
                        {.Description = "Quantity of Stiffeners", .SetEnable = Function(x As ClsStiffVer) Not x.AsymmetricEnabled}

        OrienFirstUI = New UIEntry(Me, NameOf(OrienFirst), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Angular.Degrees.Places2, "First" & System.Environment.NewLine & "Orientation", "Enter the orientation for the first stiffener.  For example, if there are 4 stiffeners specified and the first orientation is entered as 45 degrees, then the stiffeners will be located at 45, 135, 225 and 315 deg.  This option is only used when symmetrical stiffeners are specified, and it primarily impacts the graphics.  The worst case section properties for the combined section are always used, and so the orientation doesn't impact those results.", NameOf(OrienFirstUI)) With
                         {.Description = "Orientation of the First Stiffener", .SetEnable = Function(x As ClsStiffVer) (Not x.Asymmetric)}

        OrientationButtonUI = New UIButton(Me, NameOf(OrientationButton), "Orientations", "The orientation for the stiffeners.  If the stiffeners are symmetric, then these orientations are automatically calculated based upon the Qty and First Orientation that are specified.  If the stiffeners are Asymmetric then the user must click this button and enter the values manually.", NameOf(OrientationButtonUI)) With
                         {.Description = "Orientations for Stiffener", .ClickMethod = AddressOf OrientationsClick, .SetEnable = Function(x As ClsStiffVer) x.Asymmetric}

        StiffAreaUI = New UIEntry(Me, NameOf(StiffArea), PublicConst.UITypes.DoubleU, PublicUnits.Unit.Area.In_Cm, "Area of One" & System.Environment.NewLine & "Stiffener", "", NameOf(StiffAreaUI)) With
                         {.Description = "Single Stiffener Area"}
        ' Reads the riser material density at the top elevation. A value within 0.01 lb/ft³ of
        ' zero falls back to a fixed 490 lb/ft³.
        Density = New Units.Density(Me, NameOf(Density), "", "Density of Material", PublicConst.Sign.UnSigned, NameOf([Density])) With
                         {.BaseOverrideGet = Function(x As ClsStiffVer)
                                                 Dim MatlDensity = x.Riser.RisMatls.FindMatl(x.TopElev).Density
                                                 Return If(MatlDensity.LbPerCubicFt.IsZero(0.01), Units.Density.From.LbPerCubicFt(490), MatlDensity)
                                             End Function}


        ' Default profile: a 3-inch flat bar with no size or configuration.
        Country = "American"
        Shape = "FLAT"
        Size = ""
        Config = "Not Applicable"
        Material = "A-36"
        Flat_Depth = 3

        ' Each of these setters calls `Validate` again as it runs.
        OrienFirst = 0
        Qty = 4
        Asymmetric.Value = False
        Shape_Fac = 1.4

        ' The default range covers the stack from elevation 0 to the global stack height.
        TopElev = ElevationHelper.StackHtGlobal
        ElevBot = 0
        ' Cleared last, so setter calls after construction run `Validate`.
        DisableValidation = False
    End Sub


    ''' <summary>
    ''' Returns the same profile description as `Size_Desc`. `Validate` compares it with "None".
    ''' </summary>
    Private Function Stiff_Ring_Desc() As String

        Return Stiffener.Description
    End Function

    Public Function Size_Desc() As String

        Return Stiffener.Description
    End Function


    ''' <summary>
    ''' Treats the range as including the bottom and excluding the top, each with a 0.01 tolerance.
    ''' For example, with TopElev 50 and ElevBot 10, an elevation of 9.995 returns True, 50 returns
    ''' False and 30 returns True.
    ''' </summary>
    Public Function Elev_In_VerStiff(Elev As Double) As Boolean
        If IsEqual(Elev, TopElev, 0.01) Then
            Return False
        ElseIf IsEqual(Elev, ElevBot, 0.01) Then
            Return True
        End If

        Return Elev < TopElev And IsGreaterThanOrEqual(Elev, ElevBot, 0.01)

    End Function


    ''' <summary>
    ''' The "FLAT" shape returns the entered depth. Other shapes return the X extent of all
    ''' rectangle corners.
    ''' </summary>
    Public Function Depth() As Double
        Select Case Shape
            Case "FLAT"
                Return Flat_Depth
            Case Else
                Dim Rectangles = Stiffener.RectangleCol(False)

                ' Both bounds start at 0, so the extent always includes X = 0. For example,
                ' rectangles spanning X 1 to 4 give 4, not 3.
                Dim MinX As Double = 0
                Dim MaxX As Double = 0
                For Each Rectangle In Rectangles
                    Dim Points As List(Of Point2D) = Rectangle.Corner_Pts
                    For Each point In Points
                        If point.X > MaxX Then
                            MaxX = point.X
                        End If
                        If point.X < MinX Then
                            MinX = point.X
                        End If
                    Next
                Next

                Return Math.Abs(MaxX - MinX)
        End Select
    End Function


    ''' <summary>
    ''' Any exception discards everything built so far and returns an empty list.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList

        Dim EList As New EntityList

        Try
            Dim RisElems = Riser.RisElemsDwg
            For i = 0 To RisElems.Count - 1
                Dim RisElem = RisElems(i)
                Dim RisElevTop = RisElems.El(i)
                Dim RisElevBot = RisElems.ElBot(RisElem)
                ' Only riser elements that overlap the stiffener range are drawn. Each one gets
                ' stiffeners along its full height, from its top down.
                If ValretroFunctions.IsOverlapping(RisElevTop, RisElevBot, TopElev, ElevBot) Then
                    Dim RisODtop = RisElems.Find_OD(RisElevTop, False)
                    Dim RisODbot = RisElems.Find_OD(RisElevBot, False)

                    Dim RisHt = RisElevTop - RisElevBot

                    ' Half the difference between the bottom and top diameters is the radial
                    ' change over the element. For example, 10 − 8 gives 1, so the extrusion
                    ' vector (1, −height) follows the taper.
                    Dim RisR_Avg = 0.5 * (RisODbot - RisODtop)

                    Dim Vector As New Vector3D(RisR_Avg, -RisHt, 0)

                    'Draw one vertical stiffener for any portions which overlap with this riser element and are inside the cylinder



                    For Each Rectangle In Me.Rectangles.Where(Function(x) x.Dx > 0 And x.Dy > 0)

                        With Rectangle

                            ' OD is in feet and Thk in inches. An inside stiffener sits on the
                            ' inner face, so 10 ft with 0.5 in thickness gives 10 − 1/12 ≈ 9.917
                            ' ft.
                            Dim StackODNew = If(Stiffener.IsInside, RisElem.OD - 2 * RisElem.Thk / 12, RisElem.OD)

                            Dim StackR = StackODNew / 2
                            ' Flips the radial direction so an inside profile extends toward the
                            ' axis instead of outward.
                            Dim DirIn_Out = If(Stiffener.IsInside, -1, 1)
                            ' Assigned from this element in inches before `ArcAdjustment` is read
                            ' on the next lines.
                            Stiffener.StackOD = StackODNew * 12
                            Stiffener.StackThk = RisElem.Thk
                            'These move the stiffener to fit on the ID of the stack element
                            Dim ArcAdjust = -Stiffener.ArcAdjustment / 12
                            ' Corners of the rectangle, converted from inches to feet and measured
                            ' radially out from the stack radius, with Y about the rectangle
                            ' centre.
                            Dim P1 = New Point3D(StackR + DirIn_Out * (.Xc - .Dx / 2) / 12 + ArcAdjust, (.Yc - .Dy / 2) / 12, 0)
                            Dim P2 = New Point3D(StackR + DirIn_Out * (.Xc + .Dx / 2) / 12 + ArcAdjust, (.Yc - .Dy / 2) / 12, 0)
                            Dim P3 = New Point3D(StackR + DirIn_Out * (.Xc + .Dx / 2) / 12 + ArcAdjust, (.Yc + .Dy / 2) / 12, 0)
                            Dim P4 = New Point3D(StackR + DirIn_Out * (.Xc - .Dx / 2) / 12 + ArcAdjust, (.Yc + .Dy / 2) / 12, 0)

                            Dim L = New LinearPath(New Point3D() {P1, P2, P3, P4, P1})
                            Dim R = New Region(L)
                            ' Turns the profile from the XY plane to lie horizontal, since Y is
                            ' vertical in this drawing, then lifts it to the element top.
                            R.Rotate(Math.PI / 2, Vector3D.AxisX)
                            R.Translate(New Vector3D(0, RisElevTop, 0))

                            'R AS REGION IN XY PLANE NEED TO ROTATE AND ADD LENGTH

                            For Each Orientation In Orientations
                                ' A clone is taken for each orientation so the shared region stays
                                ' unrotated for the next angle.
                                Dim R1 As Region = R.Clone
                                Dim Stiff_Extrude = R1.ExtrudeAsSolid(Vector, 0.01)
                                ' Converts degrees to radians about the vertical axis. For
                                ' example, 90° becomes π/2.
                                Stiff_Extrude.Rotate(Orientation / 360 * Math.PI * 2, Vector3D.AxisY)
                                Stiff_Extrude.Translate(0, GlobalVars.RefElevs.Elev_Adj(), 0)
                                ' Adds the solid through a helper that also receives the riser's
                                ' breach and nozzle collections.
                                Eyeshot_Methods.AddButRemoveBreachAndNozzle(Stiff_Extrude, EList, Riser.BreachCol, Riser.NozzleCol, 0, RiserHt, "Stiffeners - Vertical", Nothing)

                            Next
                        End With
                    Next


                End If
            Next

        Catch ex As Exception

            Return New EntityList
        End Try


        Return EList

    End Function


#Region "IO"


    ''' <summary>
    ''' Reads or writes each value under a prefixed key with the default shown. `Asymmetric` comes
    ''' before `OrienFirst` and `Qty`. The manual list is made non-null before `ListIO` uses it, and
    ''' the stiffener's own fields are then handled with the same prefix.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)

        LineIO(prefix & "Top_Elev", TopElev, 0)
        LineIO(prefix & "Bot_Elev", ElevBot, 0)
        LineIO(prefix & "StiffType", StiffType, "None")
        Me.Asymmetric.All.LineIO(prefix & "Asymmetric", False)

        LineIO(prefix & "OrienFirst", OrienFirst, 0)
        LineIO(prefix & "Qty", Qty, 4)
        LineIO(prefix & "Shape_Fac", Shape_Fac, 1.4)
        If Me.Orientations_Manual Is Nothing Then
            Me.Orientations_Manual = New List(Of Double)
        End If
        ListIO(prefix & "Orientations", Me.Orientations_Manual)

        'Calls the Stiffener io
        Me.Stiffener.FileIO(prefix)

    End Sub


#End Region


End Class
