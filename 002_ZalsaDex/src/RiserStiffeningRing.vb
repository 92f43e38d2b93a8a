' Models one stiffening ring on a stack at a single elevation. StiffRing supplies the ring's
' cross-section as rectangles, and Calc_Shell_Width can add strips of stack shell beside it
' according to the stress code. RectangleCol replaces Rectangles on every call. WeightValue and
' Entities rebuild it without shell strips, while SectProp lets the caller choose, so the contents
' of Rectangles depend on the last call. Calc_Shell_Width runs only from RectangleCol with
' Include_Shell set, and it refreshes the effective widths and Shell_Width_Notes.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports System.ComponentModel
Imports ZalsaDex.Eyeshot_Methods
Imports ZalsaDex.Units

<Serializable> Public Class RiserStiffeningRing
    Inherits StackAttachDiscrete
    Implements IEntities

#Region "Public Variables"
    Public Property Ring_Type As String
    Private Property Stress_Code As String
    Public Property StiffRing As Stiffener = New Stiffener
    Private Property Stack_Above_Stiff As Double
    Private Property Stack_Below_Stiff As Double
    Private Property Stack_OD As Double
    Public Property Stack_Thk As Double

    Private Property Effective_Shell_Width_Above As Double
    Private Property Effective_Shell_Width_Below As Double
    Property Effective_Shell_Width As Double
    Property Shell_Width_Notes As List(Of String) = New List(Of String)
    Property Stiffener_Spacing_Above As Double
    Property Stiffener_Spacing_Below As Double
    Property Stiffener_Spacing As Double
    Property Stiff_Ring_ID As String
    Property Rectangles As ClsRectangle_Collection = New ClsRectangle_Collection
    Property InsideOfTheStack As Boolean?

    Private _WeightValue As Double
#End Region

#Region "Public Functions"
    Public Sub New()
        DescriptionUI = New UIString(Me, NameOf(Description), NameOf(Description), "", NameOf(DescriptionUI)) With {.Description = "Stiffening Ring Description", .Justify = HorizontalAlignment.Right}
        Defaults()
    End Sub
    ''' <summary>
    ''' The stiffener is stored as passed, not copied, so the elevation added below lands in the
    ''' caller's Stiffener instance and its elevation list.
    ''' </summary>
    Public Sub New(_Elevation As Double, _Ring_Type As String, _Stress_Code As String, _Stiffening_Ring As Stiffener, _Stack_Above_Stiff As Double, _Stack_Below_Stiff As Double, _Stack_OD As Double, _Stack_Thk As Double, _InsideOfTheStack As Boolean?, Optional _Stiff_Ring_ID As String = "")
        DescriptionUI = New UIString(Me, NameOf(Description), NameOf(Description), "", NameOf(DescriptionUI)) With {.Description = "Stiffening Ring Description", .Justify = HorizontalAlignment.Right}
        Elevation = _Elevation
        Ring_Type = _Ring_Type
        Stress_Code = _Stress_Code
        StiffRing = _Stiffening_Ring
        StiffRing.Elevations.Elevations.Add(_Elevation)
        Stack_Above_Stiff = _Stack_Above_Stiff
        Stack_Below_Stiff = _Stack_Below_Stiff
        Stack_OD = _Stack_OD
        Stack_Thk = _Stack_Thk
        Stiff_Ring_ID = _Stiff_Ring_ID
        InsideOfTheStack = _InsideOfTheStack
        Defaults()
    End Sub

    ''' <summary>
    ''' Both constructors call this last, so Header and LayerElevation are the same for every ring.
    ''' </summary>
    Private Sub Defaults()
        Header = "Stiffening Rings"
        LayerElevation = "Elevations Stiffeners"
    End Sub

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Point"
        End Get
    End Property

    ''' <summary>
    ''' StiffRing, the notes and Rectangles are cloned, but Parent is shared. Unlike the full
    ''' constructor, this does not add the elevation to the stiffener's elevation list again.
    ''' </summary>
    Function Clone() As RiserStiffeningRing
        Dim _Clone As New RiserStiffeningRing
        With _Clone
            .Elevation = Elevation
            .Ring_Type = Ring_Type
            .Stress_Code = Stress_Code
            .StiffRing = StiffRing.Clone
            .Stack_Above_Stiff = Stack_Above_Stiff
            .Stack_Below_Stiff = Stack_Below_Stiff
            .Stack_OD = Stack_OD
            .Stack_Thk = Stack_Thk
            .Effective_Shell_Width_Above = Effective_Shell_Width_Above
            .Effective_Shell_Width_Below = Effective_Shell_Width_Below
            .Effective_Shell_Width = Effective_Shell_Width
            .Shell_Width_Notes = Shell_Width_Notes.Clone
            .Stiffener_Spacing_Above = Stiffener_Spacing_Above
            .Stiffener_Spacing_Below = Stiffener_Spacing_Below
            .Stiffener_Spacing = Stiffener_Spacing
            .Stiff_Ring_ID = Stiff_Ring_ID
            .Rectangles = Rectangles.Clone
            .InsideOfTheStack = InsideOfTheStack
            .Parent = Parent
        End With
        Return _Clone
    End Function


#End Region

    Overrides Property Description As String
        Get
            ' The null-conditional returns Nothing when no stiffener is assigned, instead of
            ' throwing.
            Return StiffRing?.Description
        End Get
        Set
            'Nothing insertered here because each stiffening ring is not directly user inputtable. It's calculated from the stiffeners. 
        End Set
    End Property

    Overrides Property DescriptionUI As UIString

    ''' <summary>
    ''' Any value set here is overwritten on the next read, because the getter recomputes it.
    ''' </summary>
    Public Overrides Property WeightValue As Double
        Get
            ' Ring types other than "Stiff Ring" weigh zero here.
            If Ring_Type = "Stiff Ring" Then
                RectangleCol(False)
                Rectangles.Analyze()
                Dim _OD As CommonUnit = FindOD(Elevation).Feet
                Dim _Thk As CommonUnit = FindThk(Elevation, False).Inches
                ' This is the ring's diameter in inches, taken from OD in feet and thickness in
                ' inches. Inside the stack it uses the inner shell face, and outside it adds the
                ' ring's full X extent. Example: OD 10 ft and Thk 0.5 in inside gives 120 - 1 =
                ' 119 in.
                Dim ID As Double = If(InsideOfTheStack, 12 * _OD - 2 * _Thk, 12 * _OD + Rectangles.Max_X_Dim)
                ' Square inches over 144 gives square feet, and the circumference is converted to
                ' feet, times 490. Example: 12 sq in at ID 119 gives 0.0833 × 31.15 × 490 ≈ 1272.
                _WeightValue = Rectangles.Comb_Area / 144 * (Math.PI * ID / 12) * 490
            Else
                _WeightValue = 0
            End If
            Return _WeightValue
        End Get
        Set(value As Double)
            _WeightValue = value
        End Set
    End Property

    Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {DescriptionUI, COGUI, Weight}
        End Get
    End Property

    ''' <summary>
    ''' Widths are half-widths on each side of the ring. Stack_OD is multiplied by 12 with
    ''' Stack_Thk, so the results come out in the same inch units as the rectangles.
    ''' </summary>
    Private Sub Calc_Shell_Width()

        'We need to find the arc length along the stack Above and below the ring 
        Dim Area As Double = Rectangles.Comb_Area

        Dim Shell_Width_to_Area As Boolean

        ' Reset Notes
        Shell_Width_Notes.Clear()

        ' An override splits ShellWidth equally above and below and skips every code rule and
        ' spacing cap.
        If StiffRing.ShellWidthOverride Then
            Effective_Shell_Width_Above = StiffRing.ShellWidth / 2
            Effective_Shell_Width_Below = StiffRing.ShellWidth / 2
            Shell_Width_Notes.Add("The user has manually specified the shell width that is to be considered. ")
        Else
            ' Only CICIND10 sets Shell_Width_to_Area, so only that code limits the shell strip
            ' area to the ring area.
            If Stress_Code = "CICIND10" Then
                Shell_Width_to_Area = True
                Shell_Width_Notes.Add("Effective Shell Width = (D * Shell_Thk)^0.5 but cannot exceed Stiffener Area")
            ElseIf Stress_Code = "EURO" Then
                Shell_Width_Notes.Add("Effective Shell Width Each Side of Stiff = 0.975*(0.5*D*Shell_Thk)^0.4  [EN 1993-1-6 Sec B3.1]")
            Else
                Shell_Width_Notes.Add("Effective Shell Width = 16 * Shell_Thk")
            End If
            If Shell_Width_to_Area Then
                ' Example: OD 10 ft and Thk 0.5 in give √60 ≈ 7.746, so at most 3.873 on each
                ' side, capped by the spacing.
                Dim _EffectiveShellWidth As Double = (Stack_OD * 12 * Stack_Thk) ^ 0.5
                Effective_Shell_Width_Above = Math.Min(0.5 * _EffectiveShellWidth, Stack_Above_Stiff)
                Effective_Shell_Width_Below = Math.Min(0.5 * _EffectiveShellWidth, Stack_Below_Stiff)
                Dim Shell_Area = (Effective_Shell_Width_Above + Effective_Shell_Width_Below) * Stack_Thk
                ' Scaling both sides by the same ratio makes the shell area equal the ring area.
                ' Example: ring area 2 against shell area 3.873 gives a ratio of 0.516, so each
                ' side becomes about 2.0.
                If Shell_Area > Area Then
                    Dim PercentArea = Area / Shell_Area
                    Effective_Shell_Width_Above *= PercentArea
                    Effective_Shell_Width_Below *= PercentArea
                End If
            ElseIf Stress_Code = "EURO" Then
                ' The EURO width is not capped by the spacing. Example: OD 10 ft and Thk 0.5 in
                ' give 0.975 × 30^0.4 ≈ 3.80 on each side.
                Effective_Shell_Width_Above = 0.975 * (0.5 * Stack_OD * 12 * Stack_Thk) ^ 0.4
                Effective_Shell_Width_Below = Effective_Shell_Width_Above
            Else
                ' Example: Thk 0.5 gives 8, so 4 on each side unless the spacing above or below is
                ' smaller.
                Dim CalcEffWidth = 16.0 * Stack_Thk
                Effective_Shell_Width_Above = Math.Min(CalcEffWidth * 0.5, Stack_Above_Stiff)
                Effective_Shell_Width_Below = Math.Min(CalcEffWidth * 0.5, Stack_Below_Stiff)
            End If
        End If

        Effective_Shell_Width = Effective_Shell_Width_Above + Effective_Shell_Width_Below

    End Sub


    ''' <summary>
    ''' This converts the maximum X dimension from inches to metres through millimetres. It uses
    ''' whatever Rectangles holds from the last RectangleCol call.
    ''' </summary>
    Public Function CICIND_Br_RingWidth() As Double
        Dim Xmax As Double = Rectangles.Max_X_Dim
        CICIND_Br_RingWidth = Xmax * 25.4 / 1000
    End Function

    Public Function SectProp(Incl_Shell As Boolean) As ClsRectangle_Collection
        ' The collection is rebuilt on each call, because WeightValue, Entities and the ring
        ' table rebuild it with or without the shell strips.
        RectangleCol(Incl_Shell)
        Return Rectangles
    End Function

    Public Sub RectangleCol(Include_Shell As Boolean, Optional UseCorrosionAllowance As Boolean = True)

        ' The collection is replaced, not appended to, so shell strips from an earlier call never
        ' accumulate.
        Rectangles = StiffRing.RectangleCol(UseCorrosionAllowance)

        If Include_Shell Then
            Calc_Shell_Width()
            ' Each shell strip is Stack_Thk wide in X, centred half a thickness inward of the ring
            ' origin, and extends in Y away from the ring centreline. The strip above is centred
            ' at +width/2 and the strip below at -width/2.
            Rectangles.AddRect("Shell Above", Stack_Thk, Effective_Shell_Width_Above, -Stack_Thk / 2, Effective_Shell_Width_Above / 2, 0, True)
            Rectangles.AddRect("Shell Below", Stack_Thk, Effective_Shell_Width_Below, -Stack_Thk / 2, -Effective_Shell_Width_Below / 2, 0, True)
        End If

    End Sub


    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements IEntities.Entities

        Try

            Entities = New EntityList
            Dim RingEntities As New EntityList
            ' Rings at elevation zero or below, or of another type, yield an empty list.
            If Elevation > 0 And Ring_Type = "Stiff Ring" Then
                'If the stiffening ring is a stiffening ring and not a rentforcing pad
                Dim _OD As Length = FindOD(Elevation)
                Dim _Thk As Length = FindThk(Elevation, False)
                ' For an inside ring, the diameter is reduced to the inner shell face so that the
                ' revolved rectangles start there.
                If InsideOfTheStack Then _OD.Feet.Value -= 2 * _Thk.Feet
                ' The -1 mirrors each rectangle's X offsets toward the stack axis for inside
                ' rings.
                Dim Radius_Adjust = CInt(If(InsideOfTheStack, -1, 1))
                Dim RingRadius As Double = _OD.Feet / 2
                RectangleCol(False)
                ' Degenerate rectangles with zero or negative width or height are skipped, so no
                ' empty region is revolved.
                For Each Rect In Rectangles.Where(Function(x) x.Dx > 0 And x.Dy > 0)
                    With Rect

                        ' Rectangle coordinates in inches are divided by 12 to match the radius in
                        ' feet. The path lies in the XY plane, with X radial and Y vertical.
                        Dim p1 = New Point3D(RingRadius + Radius_Adjust * (.Xc - .Dx / 2) / 12, (.Yc - .Dy / 2) / 12, 0.0) 'NORTH EAST
                        Dim p2 = New Point3D(RingRadius + Radius_Adjust * (.Xc + .Dx / 2) / 12, (.Yc - .Dy / 2) / 12, 0.0) 'SOUT EAST ------ (Flipped p2 with p4)
                        Dim p4 = New Point3D(RingRadius + Radius_Adjust * (.Xc + .Dx / 2) / 12, (.Yc + .Dy / 2) / 12, 0.0) 'SOUTH WEST  --- (Flipped p2 with p4)
                        Dim p3 = New Point3D(RingRadius + Radius_Adjust * (.Xc - .Dx / 2) / 12, (.Yc + .Dy / 2) / 12, 0.0) 'NORTH WEST

                        Dim RectPath As New LinearPath({p1, p2, p4, p3, p1})
                        Dim RectRegion As New Region(RectPath)
                        ' This makes a full 360° revolution about the vertical Y axis through the
                        ' origin, giving a ring solid centred on the stack axis.
                        Dim RectSolid As Solid = RectRegion.RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
                        RectSolid.Translate(0, Elevation + RefElevs.Elev_Adj, 0)

                        ' Each solid goes through the riser's breach and nozzle collections before
                        ' it is added to RingEntities.
                        Eyeshot_Methods.AddButRemoveBreachAndNozzle(RectSolid, RingEntities, Riser.BreachCol, Riser.NozzleCol, Elevation + RefElevs.Elev_Adj, Elevation + RefElevs.Elev_Adj, "Stiffeners - Rings", Nothing)

                    End With
                Next
                ' The optional adjustment moves only the ring entities, and only when one is
                ' supplied.
                Adjust?.TranslateOrigin(RingEntities)

            End If
            Entities = RingEntities

        Catch ex As Exception
            ' Any failure during building yields an empty list instead of a partial one.
            Entities = New EntityList
        End Try

    End Function

    Protected Overrides ReadOnly Property ElevationDescription As String
        Get
            ' An empty Stiff_Ring_ID, the constructor default, leaves just "Stiff Ring " with a
            ' trailing space.
            Return $"Stiff Ring {Stiff_Ring_ID}"
        End Get
    End Property
End Class
