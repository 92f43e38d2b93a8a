''' <summary>
''' Builds and reports the list of stiffening rings on a riser stack, drawn from several kinds of
''' riser component. Setup clears the list and adds rings from the user's stiffening rings, the
''' virtual stiffeners made from breaches, the structural flanges, the guy lug rings, the baseplate
''' plates and the floor. It then sorts them top-down and works out each ring's share of shell above
''' and below. It also works out the Lsr of every riser element, using a copy of the list with a
''' ring added at each support. InputEcho reads the per-ring section properties into a summary
''' table, then groups identical rings through Find_Unique_Rings and Equal_Rings so each distinct
''' section is printed once. Entities reruns Setup before drawing, so the list always reflects the
''' current riser.
''' </summary>
<Serializable()>
Public Class RiserStiffeningRingCol
    Inherits StackAttachDiscreteCollection(Of RiserStiffeningRing)
    Public Property Stress_Code As String
    Public Property Stiff_Ring_Collection As StiffenerCollection = New StiffenerCollection
    ''' <summary>
    ''' Unique_Elevs, Unique_Index and Unique_ID are parallel lists that Find_Unique_Rings fills.
    ''' Entry i holds the elevation text, the list position of the representative ring, and the
    ''' bracketed 1-based ring numbers for one group of equal rings.
    ''' </summary>
    Private Property Unique_Elevs As List(Of Object) = New List(Of Object)
    Private Property Unique_Index As List(Of Double) = New List(Of Double)
    Private Property Unique_ID As List(Of Object) = New List(Of Object)
    ''' <summary>
    ''' These are defaults only. Setup replaces Stress_Code with the code it is given.
    ''' </summary>
    Public Sub New()
        Header = "Stiffening Rings"
        Stress_Code = "STS16"
        StackAttachLoadType = "Point"
        Layer = "Stiffeners - Rings"
        LayerElevations = "Elevations Stiffeners"
    End Sub

    ''' <summary>
    ''' Elevations are in feet. The shell lengths above and below each ring are passed to Add in
    ''' inches, which is why every difference is multiplied by 12. Most sources skip rings at or
    ''' below elevation 0. The baseplate and floor rings are added without that check.
    ''' </summary>
    Public Sub Setup(_Stress_Code As String, Optional Include_Guylug As Boolean = True, Optional Include_Baseplate As Boolean = True)

        ' Clearing first makes Setup idempotent, which matters because Entities calls it on every
        ' redraw.
        Clear()

        If (Riser() Is Nothing) Then Exit Sub

        Stress_Code = _Stress_Code

        ' This keeps a reference to the riser's own collection, not a copy.
        Stiff_Ring_Collection = Riser.StiffRings

        For i1 = 0 To Riser.StiffRings.Count - 1
            Dim stiff = Riser.StiffRings(i1)

            Dim elev_list = stiff.ElevationsList

            If (elev_list Is Nothing = False) Then

                For j1 = 0 To elev_list.Count - 1
                    Dim Elev = elev_list(j1)

                    Dim AboveElev = (RiserHt - Elev) * 12
                    Dim BelowElev = (Elev - 0) * 12

                    ' The Elev > 0 test comes after this lookup, so OD and thickness are also
                    ' looked up for rings that are then skipped.
                    Dim OD As CommonUnit = Me.FindOD(Elev, 0).Feet
                    Dim Thk As CommonUnit = Me.FindThk(Elev, True, 0).Inches

                    ' The label comes from the ring's index in StiffRings, not from its elevation
                    ' index. All elevations of one stiffener therefore share a label.
                    Dim Label = ValretroFunctions.Letter(i1)

                    If (Elev > 0) Then
                        ' Each elevation gets its own clone of the stiffener, so later changes to
                        ' one ring's section leave the others alone.
                        Me.Add(Elev, "Stiff Ring", _Stress_Code, stiff.Clone, AboveElev, BelowElev, CDbl(OD), CDbl(Thk), stiff.IsInside, Label)

                    End If

                Next

            End If
        Next

        ' This empty collection exists only to call Virtual_Stiffener_Collection, which builds
        ' stiffeners from the riser's breaches.
        Dim StiffRingCol As New StiffenerCollection
        Dim VirtualStiffCol = StiffRingCol.Virtual_Stiffener_Collection(Riser.BreachCol)

        For i1 = 0 To VirtualStiffCol.Count - 1
            Dim stiff = VirtualStiffCol(i1)

            Dim elev_list = stiff.ElevationsList

            ' Breach stiffeners whose type is "None" give no ring at all.
            If (elev_list Is Nothing = False) And Not (stiff.StiffType.In("None")) Then

                For j1 = 0 To elev_list.Count - 1

                    Dim Elev = elev_list(j1)

                    Dim AboveElev = (RiserHt - Elev) * 12
                    Dim BelowElev = (Elev - 0) * 12

                    Dim OD As Double = Me.FindOD(Elev, 0).Feet
                    Dim Thk As Double = Me.FindThk(Elev, True, 0).Inches
                    Dim Label = ValretroFunctions.Letter(i1)

                    If (Elev > 0) Then
                        ' Breach rings are labelled with their formatted elevation instead of a
                        ' letter.
                        Me.Add(Elev, "Breach", _Stress_Code, stiff.Clone, AboveElev, BelowElev, OD, Thk, stiff.IsInside, $"Breach El {PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elev, True, True)}")

                    End If

                Next

            End If
        Next

        '' Add Structural flanges

        If (Riser.StrucFlanges Is Nothing = False) Then

            For j2 = 0 To Riser.StrucFlanges.Count - 1
                Dim StrucFlange = Riser.StrucFlanges(j2)
                Dim D_Stack As Double = StrucFlange.Dstack.Inches
                Dim Tstack As Double = Me.FindThk(StrucFlange.Elevation, True, 0).Inches
                Dim FlangeOD = StrucFlange.FlangeOD.Inches.Value

                ' The flange is modelled as a flat ring whose width is the radial overhang past
                ' the stack. For example, FlangeOD 40 in and Dstack 30 in give a width of 5 in.
                Dim width = Math.Abs(FlangeOD - D_Stack) * 0.5

                ' The thickness is twice Tf, treating the two mating flanges as one plate. For
                ' example, Tf 0.75 in gives 1.5 in.
                Dim Thk = StrucFlange.Tf.Inches * 2

                ' Validation is switched off because these rectangles are built from other
                ' components' dimensions, not entered as stiffeners.
                Dim rect = New Stiffener(width, Thk, StrucFlange.MatlSpec_Flange, 0, "Stiffening Ring") With {.DisableValidation = True}

                Dim AboveElev = (RiserHt - StrucFlange.Elevation) * 12
                Dim BelowElev = (StrucFlange.Elevation - 0) * 12

                Dim StackOD As Double = Me.FindOD(StrucFlange.Elevation, 0)
                Dim StackThk As Double = Me.FindThk(StrucFlange.Elevation, True, 0)

                If (StrucFlange.Elevation > 0) Then
                    Me.Add(StrucFlange.Elevation, "Flange", _Stress_Code, rect, AboveElev, BelowElev, StackOD, StackThk, False, "Flange")
                End If

            Next
        End If

        ' GuySets is indexed from 0 while the loop counts from 1, hence the i1 - 1.
        If (Riser.GuySys.NumGuys > 0) And (Include_Guylug = True) Then
            ''create stiffener plate section
            For i1 = 1 To Riser.GuySys.NumGuys

                Dim GuySet = Riser.GuySys.GuySets(i1 - 1)
                Dim Elev = GuySet.Elevation
                Dim GuyLug = GuySet.GuyLug
                Dim GL = GuyLug
                Dim StackOD = Me.FindOD(Elev, 0).Feet
                Dim StackThk = Me.FindThk(Elev, True, 0)

                If (GL.EffGuyLugType = "Double") Then

                    Dim GuyLugHt = GL.LugHt_H.Inches

                    Dim GuyLugStiffHt = GL.StiffDepth_Hs
                    Dim GuyLugStiffThk = GL.StiffThk_Ts

                    ' A double lug gives two rings, one each side of the guy elevation. For
                    ' example, Hs = 12 in and Ts = 1 in put the top ring (6 - 0.5)/12 = 0.458 ft
                    ' above Elev. The bottom offset uses the lug height H instead of Hs.
                    Dim Elev_Top = Elev + ((GuyLugStiffHt / 2) - (GuyLugStiffThk / 2)) / 12
                    Dim Elev_Bot = Elev - ((GuyLugHt / 2) - (GuyLugStiffThk / 2)) / 12


                    ' The top and bottom rings share this one Stiffener object.
                    Dim rect = New Stiffener(GuyLugStiffHt, GuyLugStiffThk, "A-36", 0, "Stiffening Ring") With {.DisableValidation = True}

                    ' Both the top and bottom rings get these same above and below lengths: the
                    ' shell from the top ring up to the riser top, and from the bottom ring down
                    ' to 0.
                    Dim AboveElev = (RiserHt - Elev_Top) * 12
                    Dim BelowElev = (Elev_Bot - 0) * 12

                    ' A ring is added only when its elevation is positive and the stiffener depth
                    ' and thickness are both non-zero.
                    If (Elev_Top > 0 And GuyLugStiffHt > 0 And GuyLugStiffThk > 0) Then
                        Me.Add(Elev_Top, "Guy Wire Ring", _Stress_Code, rect, AboveElev, BelowElev, StackOD, StackThk, False, "Guy Wire Ring Top")
                    End If

                    If (Elev_Bot > 0 And GuyLugStiffHt > 0 And GuyLugStiffThk > 0) Then
                        Me.Add(Elev_Bot, "Guy Wire Ring", _Stress_Code, rect, AboveElev, BelowElev, StackOD, StackThk, False, "Guy Wire Ring Bot")
                    End If


                ElseIf (GL.EffGuyLugType = "Single") Then

                    Dim StiffThk = GL.StiffThk_Rt
                    Dim BandThk = GL.BandThk_Rt1
                    Dim Distance = GL.RadialDistToHole_A
                    Dim R_Hole As Double = GL.Radius_R.Inches
                    Dim Dist_Hole As Double = GL.DistTopToHole_D.Inches
                    Dim Band_Ext = GL.BandExt_Rs

                    ' A single lug is modelled as a built-up section of up to two rectangles. One
                    ' is a band against the shell, and one is a ring plate set outside it, with
                    ' its centroid offset by the band thickness.
                    Dim Stiff_Out_Rad = Distance + R_Hole
                    Dim Stiff_In_Rad = StiffThk
                    Dim Band_Out_Rad = Dist_Hole + R_Hole + StiffThk + 2 * Band_Ext
                    Dim Band_In_Rad = BandThk

                    Dim rectCol = New ClsRectangle_Collection

                    If (Band_In_Rad > 0 And Band_Out_Rad > 0) Then
                        rectCol.AddRect("GuyLug Band", Band_In_Rad, Band_Out_Rad, Band_In_Rad / 2, 0, 0, True, 0)
                    End If

                    ' The ring plate is added when its outer size is positive and either the
                    ' stiffener thickness or the band thickness is positive.
                    If (Stiff_Out_Rad > 0 And (Stiff_In_Rad > 0 Or Band_In_Rad > 0)) Then
                        rectCol.AddRect("GuyLug Ring", Stiff_Out_Rad, Stiff_In_Rad, Band_In_Rad + Stiff_Out_Rad / 2, 0, 0, True, 0)
                    End If


                    ' If neither rectangle qualified, no guy ring is added for this set.
                    If (rectCol.Count > 0) Then
                        Dim StiffRing = New Stiffener(rectCol, "Stiffening Ring") With {.DisableValidation = True}
                        Dim AboveElev = (RiserHt - Elev) * 12
                        Dim BelowElev = (Elev) * 12

                        If (Elev > 0) Then
                            Me.Add(Elev, "Guy Wire Ring", _Stress_Code, StiffRing, AboveElev, BelowElev, StackOD, StackThk, False, "Guy Wire Ring")
                        End If

                    End If
                End If

            Next

        End If

        '' create baseplate stiffeners

        Dim BasePlate = Riser.Baseplate

        If (BasePlate.BaseplateType <> "None" And Include_Baseplate = True) Then
            ' A continuous chair is modelled as two plates: a bottom plate at the support
            ' elevation and a top plate Hg higher.
            If (BasePlate.BaseplateType = "Chair Continuous Plate") Then

                'get the bottom support elevation
                Dim Bottom_Support As Double

                ' With no supports, the chair is assumed to sit at elevation 0.
                If (Riser.Supports.Count = 0) Then
                    Bottom_Support = 0
                Else
                    Bottom_Support = Riser.Supports.FindSupportEl
                End If


                Dim Top_Support = Bottom_Support + BasePlate.Hg.Inches.Value / 12

                Dim Top_OD_Insul As Double = FindOD(Top_Support, 0).Inches
                Dim Bot_OD_Insul As Double = FindOD(Bottom_Support, 0).Inches
                Dim Top_ID = BasePlate.ID.Inches.Value

                Dim Tstack As Double = FindThk(Top_Support, True, 0)
                Dim Bstack As Double = FindThk(Bottom_Support, True, 0)

                ' The top plate's width runs from the shell OD at the top plate up to the
                ' baseplate OD. The bottom plate's width runs from the baseplate ID up to the OD.
                Dim Top_Width = ((BasePlate.OD.Inches.Value - Top_OD_Insul) / 2)
                Dim BotWidth = ((BasePlate.OD.Inches.Value - Top_ID) / 2)
                Dim Top_Thk = BasePlate.TT.Inches.Value
                Dim Bot_Thk = BasePlate.Tb.Inches.Value

                Dim top_plate = New Stiffener(Top_Width, Top_Thk, "A-36", 0, "Stiffening Ring") With {.DisableValidation = True}
                Dim bot_plate = New Stiffener(BotWidth, Bot_Thk, "A-36", 0, "Stiffening Ring") With {.DisableValidation = True}

                Dim Elev_Top = Top_Support
                Dim Elev_Bot = Bottom_Support

                Dim Elev2Top = (RiserHt - Elev_Top) * 12
                ' For the top plate, the shell below is measured from the top plate down to 0.
                Dim Elev2Bot = (Elev_Top - 0) * 12

                Dim Elev2TopBP = (RiserHt - Elev_Bot) * 12
                Dim Elev2BotBP = (Elev_Bot - 0) * 12

                Me.Add(Elev_Top, "Baseplate", _Stress_Code, top_plate, Elev2Top, Elev2Bot, Top_OD_Insul, Tstack, False, "Baseplate Top")
                Me.Add(Elev_Bot, "Baseplate", _Stress_Code, bot_plate, Elev2TopBP, Elev2BotBP, Bot_OD_Insul, Bstack, False, "Baseplate Bot")

            ElseIf (BasePlate.BaseplateType = "Single Baseplate" Or BasePlate.BaseplateType = "Single Baseplate with Gussets" Or BasePlate.BaseplateType = "Chair Segmented Plate") Then

                ' Single baseplates, gusseted baseplates and segmented chairs all give a single
                ' plate at the support elevation, or at 0 without supports.
                Dim Elev As Double

                If (Riser.Supports.Count > 0) Then
                    Elev = Riser.Supports.FindSupportEl()
                Else
                    Elev = 0
                End If

                Dim OD As Double = FindOD(Elev, 0).Inches
                Dim ID = BasePlate.ID.Inches.Value
                Dim Tstack As Double = FindThk(Elev, True, 0).Inches

                Dim PlateWidth = ((BasePlate.OD.Inches.Value - ID) / 2)
                Dim Thk = BasePlate.Tb.Inches.Value

                Dim bot_plate = New Stiffener(PlateWidth, Thk, "A-36", 0, "Stiffening Ring") With {.DisableValidation = True}

                Dim Elev2Top = (RiserHt - Elev) * 12
                Dim Elev2Bot = (Elev - 0) * 12

                Me.Add(Elev, "Baseplate", _Stress_Code, bot_plate, Elev2Top, Elev2Bot, OD, Tstack, False, "Baseplate Bot")

            End If

        End If

        ''Add floor

        If Riser.Floor.IsFloor Then
            Dim OD = Me.FindOD(Riser.Floor.Elevation, 0).Inches
            Dim Thk = Me.FindThk(Riser.Floor.Elevation, False, 0).Inches

            ' The floor ring's width is taken as a quarter of the shell OD at the floor. Unlike
            ' the other rings, it is flagged as inside the stack and given zero shell lengths.
            Dim rect = New Stiffener(OD / 4, CDbl(Riser.Floor.T.Inches), "A-36", 0, "Stiffening Ring") With {.DisableValidation = True}
            Me.Add(Riser.Floor.Elevation, "Baseplate", _Stress_Code, rect, 0, 0, CDbl(OD), CDbl(Thk), True, "Floor")
        End If

        'Start by sorting the collection in descending order based on elevation

        Dim originalStiffCol = Me.OrderByDescending(Function(x) x.Elevation).ToList()

        Me.Clear()

        For Each ring In originalStiffCol
            ' MyBase.Add appends the existing ring objects, so their set-up data is kept.
            MyBase.Add(ring)
        Next

        'Add elevation above and below current ring

        For i1 = 0 To Me.Count - 1

            Dim CurStiffRing = Me.Item(i1)
            Dim NextStiffRing As New RiserStiffeningRing
            If (i1 < Me.Count - 1) Then
                NextStiffRing = Me.Item(i1 + 1)
            End If
            Dim LastStiffRing As New RiserStiffeningRing
            If (i1 > 0) Then
                LastStiffRing = Me.Item(i1 - 1)
            End If

            ' Each ring takes half the gap to each neighbour. The top ring takes the whole
            ' distance up to RiserHt and the bottom ring the whole distance down to 0. For
            ' example, RiserHt 100 with rings at 80, 50 and 20 gives spacings of 20+15, 15+15 and
            ' 15+20. With two or more rings, the spacings add up to RiserHt.
            If (i1 = 0) Then
                CurStiffRing.Stiffener_Spacing_Above = (RiserHt - CurStiffRing.Elevation)
                ' With a single ring, this branch uses a new RiserStiffeningRing as the neighbour
                ' below.
                CurStiffRing.Stiffener_Spacing_Below = (CurStiffRing.Elevation - NextStiffRing.Elevation) / 2

            ElseIf (i1 = Me.Count - 1) Then
                CurStiffRing.Stiffener_Spacing_Above = (LastStiffRing.Elevation - CurStiffRing.Elevation) / 2
                CurStiffRing.Stiffener_Spacing_Below = (CurStiffRing.Elevation - 0)

            Else
                CurStiffRing.Stiffener_Spacing_Above = (LastStiffRing.Elevation - CurStiffRing.Elevation) / 2
                CurStiffRing.Stiffener_Spacing_Below = (CurStiffRing.Elevation - NextStiffRing.Elevation) / 2

            End If

            CurStiffRing.Stiffener_Spacing = (CurStiffRing.Stiffener_Spacing_Above + CurStiffRing.Stiffener_Spacing_Below)

        Next

        ''add congalley support rings
        Dim ringsClone = Me.Clone
        ''find the congo support elevations
        For Each Support In Riser.Supports
            ' Support rings go into a copy only. They shorten the Lsr spans, but they never appear
            ' in this collection's report or geometry. Each gets a fixed 3 x 0.5 in A-36 section.
            ringsClone.Add(New RiserStiffeningRing(Support.Elevation, "Baseplate", "STS21", New Stiffener(3, 0.5, "A-36", 100, "Stiffening Ring"), 0, 0, 12, 0.25, False, "") With {.DisableValidation = True})
        Next

        ''calculate lsr with ring supports and other supports
        For i1 = 0 To Riser.RisElems.Count - 1
            Dim riserElem As ClsRisElem = Riser.RisElems(i1)
            ' Lsr is measured against the copy, so supports count as ring lines here.
            riserElem.Lsr = ringsClone.Riser_Lsr(riserElem.Elevation, Riser.Dims)
        Next


    End Sub

    ''' <summary>
    ''' This overload builds the ring from raw values and appends it with the base collection's Add.
    ''' </summary>
    Public Overloads Sub Add(_Elevation As Double, _Ring_Type As String, _Stress_Code As String, _Stiffening_Ring As Stiffener, _Stack_Above_Stiff As Double, _
                   _Stack_Below_Stiff As Double, _Stack_OD As Double, _Stack_Thk As Double, _InsideOfTheStack As Boolean?, Optional _Stiff_Ring_ID As String = "")

        Dim NewRing As New RiserStiffeningRing(_Elevation, _Ring_Type, _Stress_Code, _Stiffening_Ring, _Stack_Above_Stiff, _Stack_Below_Stiff, _
                                               _Stack_OD, _Stack_Thk, _InsideOfTheStack, _Stiff_Ring_ID)

        MyBase.Add(NewRing)
    End Sub

    ''' <summary>
    ''' The string and the lists are cloned, but Parent is shared. Each ring is cloned, so changes
    ''' to the copy's rings leave the originals alone.
    ''' </summary>
    Public Function Clone() As RiserStiffeningRingCol
        Dim newCol As New RiserStiffeningRingCol With
            {
            .Stress_Code = Me.Stress_Code.Clone.ToString,
            .Stiff_Ring_Collection = Me.Stiff_Ring_Collection.Clone,
            .Unique_Elevs = Me.Unique_Elevs.Clone,
            .Unique_Index = Me.Unique_Index.Clone,
            .Unique_ID = Me.Unique_ID.Clone,
            .Parent = Me.Parent
            }
        For Each item As RiserStiffeningRing In Me
            newCol.Add(item.Clone())
        Next
        Return newCol

    End Function

    ''' <summary>
    ''' The per-ring loop must run before Find_Unique_Rings. It calls RectangleCol on each ring, and
    ''' Equal_Rings then reads the combined section values that the ring's Rectangles expose.
    ''' </summary>
    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        If (Me.Count = 0) Then Return Output

        'Get the data

        Dim Elevations As New List(Of Object)
        Dim Thk_pl_above As New List(Of Object)
        Dim Thk_pl_below As New List(Of Object)
        Dim Agross As New List(Of Object)
        Dim IGross As New List(Of Object)
        Dim SGross As New List(Of Object)
        Dim Xc_gross As New List(Of Object)
        Dim Spacing As New List(Of Double)
        Dim Index As New List(Of Integer)
        Dim StiffIDs As New List(Of Object)
        Dim StiffCA As New List(Of Object)


        Dim Notes As New List(Of String)

        ' This check can never succeed, because an empty collection has already returned above.
        If (Me.Count = 0) Then Return Nothing

        For i1 = 0 To Me.Count - 1
            Dim Stiff = Me(i1)
            Elevations.Add(Stiff.Elevation)
            StiffIDs.Add(Stiff.Stiff_Ring_ID)
            ' This call comes before the reads below and is needed before Rectangles is read. The
            ' two True arguments are passed unchanged.
            Stiff.RectangleCol(True, True)


            ' Thk_pl_above carries the effective shell width and feeds the W_eff column.
            ' Thk_pl_below carries the stack thickness and feeds the Tstk column.
            Thk_pl_above.Add(Stiff.Effective_Shell_Width)
            Thk_pl_below.Add(Stiff.Stack_Thk)
            Agross.Add(Stiff.Rectangles.Comb_Area)
            IGross.Add(Stiff.Rectangles.Comb_Iy)
            SGross.Add(Stiff.Rectangles.Comb_Sy)
            Xc_gross.Add(Stiff.Rectangles.Comb_Xc)


            Spacing.Add(Stiff.Stiffener_Spacing)

            StiffCA.Add(Stiff.StiffRing.CAValue)

            Index.Add(i1 + 1)

            ' Notes are taken only from the first, highest ring. Shell-width notes from other
            ' rings are not printed.
            If (i1 = 0) Then
                Notes = Stiff.Shell_Width_Notes
            End If
        Next

        Dim Shell_Lt = New Parameter(Html.Subscript("L", "s"), "Ring Spacing, 1/2 of shell on each side of ring")
        Dim Area = New Parameter("A", "Area")
        Dim Inertia = New Parameter("I", "Moment of Inertia")
        Dim Sec_Mod = New Parameter("S", "Section Modulus")
        Dim Comb_Xc = New Parameter(Html.Subscript("X", "c"), "Centroid of combined section from OD of stack shell")
        Dim W_eff = New Parameter(Html.Subscript("W", "eff"), "Effective Shell Width")
        Dim Tstack = New Parameter(Html.Subscript("T", "stk"), "Corroded Thickness of Stack Shell")
        Dim StiffCA_Param = New Parameter("CA", "Stiffener Corrosion Allowance")

        ' Riser.Name is joined straight onto the title text, with no separator.
        Dim Table As New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.Name}Stiffening Ring Property Summary", Nothing, "", False, True, True)

        Table.Cols.AddInteger(Index, "Ring", "Num")

        Table.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevations)

        Table.Cols.AddCol("Stiff", "Ring", PublicUnits.Unit.String, 1, 1, StiffIDs)

        Table.Cols.AddCol(W_eff.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Thk_pl_above)
        Table.Cols.AddCol(Tstack.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Thk_pl_below)
        Table.Cols.AddCol(StiffCA_Param.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, StiffCA)

        Table.Cols.AddDouble(Shell_Lt.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Spacing)
        Table.Cols.AddCol(Area.Parameter, "", PublicUnits.Unit.Area.In_Cm, 2, 1, Agross)
        Table.Cols.AddCol(Inertia.Parameter, "", PublicUnits.Unit.MomOfInertia.In_Cm, 2, 1, IGross)
        Table.Cols.AddCol(Sec_Mod.Parameter, "", PublicUnits.Unit.Volume.In_Cm, 2, 1, SGross)
        Table.Cols.AddCol(Comb_Xc.Parameter, "", PublicUnits.Unit.Length.In_mm, 2, 1, Xc_gross)

        Table.Notes.AddLine({"Properties are for the combined stiffener and effective shell (Corroded)"})
        Table.Notes.Add2Col({W_eff, Tstack, StiffCA_Param, Shell_Lt, Area, Inertia, Sec_Mod, Comb_Xc})
        Table.Notes.AddLine({"If a corrosion allowance specified it is applied to all exposed surfaces of the stiffener."})
        For Each Line In Notes
            Table.Notes.AddLine({Line})
        Next

        Output.Add(Table.Output(Nothing, True))
        Table = Nothing
        Output.AddBlank()
        Output.AddLine(" ", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        ' After the summary table comes one section-property table for each distinct ring. Its
        ' title lists the 1-based ring numbers that share that section.
        Find_Unique_Rings()

        For i1 = 0 To Unique_Index.Count - 1
            ' Unique_Index holds 0-based list positions, so Me(Index_Val) is the representative
            ' ring of the group.
            Dim Index_Val = CInt(Unique_Index(i1))

            Dim StiffRing = Me(Index_Val)
            Dim Title = $"{Riser.Name}Stiffening Ring: " & Unique_ID(i1).ToString & " " & StiffRing.Stiff_Ring_ID
            Dim Vessel_ID = Riser.RiserType & Unique_Elevs(i1).ToString
            Output.AddBlank()
            Output.AddHdr(TOCLevel + 1, Title, Title.Trim, Vessel_ID, "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            Output.Add(StiffRing.Rectangles.Sect_Prop_Table(False, True))


        Next


        Return Output

    End Function
    ''' <summary>
    ''' This returns the first ring between elev - distBelow and elev + distAbove, or one that
    ''' ElevMatch pairs with elev, and Nothing when none matches. With both distances 0, only a ring
    ''' at exactly elev, or one ElevMatch accepts, is returned.
    ''' </summary>
    Public Function Does_Stiff_Ring_Exist(elev As Double, Optional distAbove As Double = 0, Optional distBelow As Double = 0) As RiserStiffeningRing

        Return Me.FirstOrDefault(Function(stiffeningRing) (stiffeningRing.Elevation <= elev + distAbove And
                                                         stiffeningRing.Elevation >= elev - distBelow) OrElse ValretroFunctions.ElevMatch(stiffeningRing.Elevation, elev), Nothing)
    End Function
    ''' <summary>
    ''' The grouping is greedy. A ring starts a new group unless it equals an earlier
    ''' representative, so the first ring of each group in list order (highest first) represents it.
    ''' </summary>
    Private Sub Find_Unique_Rings()
        'Find the unique rings and the elevations of the rings

        If (Unique_Index.Count > 0) Then
            Unique_Elevs.Clear()
            Unique_ID.Clear()
            Unique_Index.Clear()

        End If

        For i1 = 0 To Me.Count - 1
            Dim IsUnique = True
            If (Unique_Index.Count > 0) Then

                For i2 = 0 To Unique_Index.Count - 1
                    Dim CheckRing = CInt(Unique_Index(i2))
                    ' The i1 <> CheckRing test stops a ring from being matched against itself.
                    If (Equal_Rings(i1, CheckRing) = True And i1 <> CheckRing) Then
                        IsUnique = False
                        Exit For
                    End If
                Next
            End If
            If (IsUnique = True) Then
                Unique_Index.Add(i1)
            End If
        Next


        For i1 = 0 To Unique_Index.Count - 1
            Dim Match = CInt(Unique_Index(i1))

            Dim Elevations As New List(Of Double)
            Dim StiffID As New List(Of Object)

            For i2 = 0 To Me.Count - 1
                ' Members are gathered again by comparing every ring with the representative. For
                ' example, if rings 1 and 3 match, Unique_ID gets "[1, 3]" and Unique_Elevs gets
                ' both elevations after "El ".
                If (Equal_Rings(Match, i2) = True) Then
                    Dim Ring = Me(i2)
                    Elevations.Add(Ring.Elevation)
                    StiffID.Add(i2 + 1)
                End If
            Next

            Dim Elev_String = "El "

            Dim Stiff_ID_String = "["

            For i2 = 0 To Elevations.Count - 1
                Dim last As Boolean
                If (i2 = Elevations.Count - 1) Then
                    last = True
                Else
                    last = False
                End If

                ' Only the last elevation is formatted with last = True, so the list reads as one
                ' phrase.
                Dim Elev = PublicUnits.Unit.Elevation.Flex3.SendStrToForm(Elevations(i2), last, True)


                If (i2 = 0) Then
                    Elev_String += Elev
                    Stiff_ID_String += StiffID(i2).ToString
                Else
                    Elev_String += $", {Elev}"
                    Stiff_ID_String += $", {StiffID(i2).ToString}"
                End If

            Next

            Stiff_ID_String += "]"

            Unique_Elevs.Add(Elev_String)
            Unique_ID.Add(Stiff_ID_String)

        Next

    End Sub
    ''' <summary>
    ''' Two rings count as equal when shell width, stack thickness, area, both inertias and both
    ''' centroid coordinates each match within 0.01. A mismatch on any one of these ends the check
    ''' early.
    ''' </summary>
    Private Function Equal_Rings(Index1 As Integer, Index2 As Integer) As Boolean

        Dim StiffRing1 = Me.Item(Index1)
        Dim StiffRing2 = Me.Item(Index2)

        If (ValretroFunctions.IsNotMatch(StiffRing1.Effective_Shell_Width, StiffRing2.Effective_Shell_Width, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Stack_Thk, StiffRing2.Stack_Thk, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Rectangles.Comb_Area, StiffRing2.Rectangles.Comb_Area, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Rectangles.Comb_Ix, StiffRing2.Rectangles.Comb_Ix, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Rectangles.Comb_Iy, StiffRing2.Rectangles.Comb_Iy, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Rectangles.Comb_Xc, StiffRing2.Rectangles.Comb_Xc, 0.01)) Then Return False

        If (ValretroFunctions.IsNotMatch(StiffRing1.Rectangles.Comb_Yc, StiffRing2.Rectangles.Comb_Yc, 0.01)) Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Above = True collects rings higher than Elev, and also rings within 0.01 of it, with a
    ''' distance near zero. Above = False collects only rings strictly lower. The returned ring is
    ''' the one List_Find_ClosestIndex picks from the distance list for a target of 0, or Nothing if
    ''' no ring qualified.
    ''' </summary>
    Private Function FindClosestRing(Elev As Double, Above As Boolean) As RiserStiffeningRing

        If (Me.Count <= 0) Then Return Nothing

        Dim elevations As New List(Of Double)
        Dim rings As New List(Of RiserStiffeningRing)

        For Each Ring In Me
            If (Above = True) Then

                If (Ring.Elevation.IsNotEqual(Elev, 0.01) AndAlso Ring.Elevation > Elev) Then
                    elevations.Add(Ring.Elevation - Elev)
                    rings.Add(Ring)
                ElseIf (Ring.Elevation.IsEqual(Elev, 0.01) And Above = True) Then
                    elevations.Add(Ring.Elevation - Elev)
                    rings.Add(Ring)
                End If
            Else
                If (Ring.Elevation.IsNotEqual(Elev, 0.01) AndAlso Ring.Elevation < Elev) Then
                    elevations.Add(Elev - Ring.Elevation)
                    rings.Add(Ring)
                End If
            End If

        Next

        If (rings.HasItems = False) Then Return Nothing
        Return rings(ValretroFunctions.List_Find_ClosestIndex(elevations, 0))

    End Function
    ''' <summary>
    ''' This returns the unsupported shell length at Elev. Between two rings it is the gap between
    ''' them. Above the top ring it is RiserHt minus that ring's elevation. Below the bottom ring it
    ''' is that ring's elevation.
    ''' </summary>
    Private Function Riser_Lsr(Elev As Double, riserDims As RiserDims.ClsRiserDims) As Double
        If (Me.Count = 0) Then
            Return riserDims.RiserHt
        ElseIf (Me.Count > 1) Then

            Dim above = FindClosestRing(Elev, True)
            Dim below = FindClosestRing(Elev, False)

            If (above Is Nothing) Then
                If below Is Nothing Then
                    ' The message is shown only to master users. All users still fall back to the
                    ' full riser height.
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then ValretroBox.Show("Houston we have a problem, something happened that seems impossible.", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
                    Return riserDims.RiserHt

                Else
                    Return riserDims.RiserHt - below.Elevation
                End If
            Else
                If below Is Nothing Then
                    Return above.Elevation

                Else
                    Return above.Elevation - below.Elevation
                End If
            End If

        Else

            Dim StiffRing = Me(0)

            ' With exactly one ring, the length is the shell above it plus half the shell below
            ' it. For example, RiserHt 100 with a ring at 40 gives 60 + 20 = 80.
            Return riserDims.RiserHt - StiffRing.Elevation + 0.5 * (StiffRing.Elevation - 0)

        End If
    End Function

    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection


        ' Only rings with non-zero weight are listed. The row titled "Total" carries the combined
        ' COG and weight.
        Dim Table As New Reports.Add.ClsTableData(Me.Where(Function(x) x.Weight.Lb.IsNotZero), TOCLevel, $"{Riser.RiserType}{[StackComponent]} [{LoadType}]", Nothing, "", True, True, True)


        Table.Cols.Add(Me.Props.DescriptionUI, "Total")
        Table.Cols.Add(Me.Props.COGUI, COG())
        Table.Cols.Add(Me.Props.Weight, Weight())

        Return Table.Output(Nothing, True)

    End Function

    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList

        ' The list is rebuilt from the riser with guy and baseplate rings included before any
        ' geometry is made. Any rings added by hand since the last Setup are discarded here.
        Setup(GlobalValretroStack.StackSys.Codes.Code_Stress, True, True)

        Return MyBase.Entities(Adjust)

    End Function
End Class
