' Estimates how many rectangular sheets are needed to cut a ring-shaped pad, split into equal arc
' segments, together with a number of rectangular wash pieces, and draws the layout in an Eyeshot
' Design viewport. Estimate_Nesting must run first: it derives the segment geometry (Wpad, Wod,
' Wid, Ht) from the baseplate OD and ID, refills the three ClsDampNest collections with one entry
' per sheet, and returns a report of the intermediate values. Draw_All calls it and then places
' the sheets side by side along X. It draws the segments either upright in rows, with an optional
' rotated margin column, or turned a quarter turn in columns. It then fills the free rectangles
' with wash through Wash_Fit_in_Rect, drawing down a wash count taken from the baseplate.
Imports System.Math
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.Windows.Media.Media3D

''' <summary>
''' Binary serialization of this class also needs ClsBaseplate and ClsDampNest_Collection to be
''' serializable, because both are held in properties.
''' </summary>
<Serializable()> Public Class ClsDampPadValretro
    ''' <summary>
    ''' Minimum clearance used in every pitch: between segments, between wash pieces and at sheet
    ''' edges.
    ''' </summary>
    Public Property Gap As Double
    ''' <summary>
    ''' Subtracted from both ends of each segment's arc length in Estimate_Nesting.
    ''' </summary>
    Public Property CutBack As Double
    ''' <summary>
    ''' Len is the sheet size along Y and Width the sheet size along X in every drawing and fit
    ''' calculation.
    ''' </summary>
    Public Property Len As Double
    Public Property Width As Double
    ''' <summary>
    ''' Wpad, Wod, Wid and Ht are outputs written by Estimate_Nesting and read by the drawing code,
    ''' so they are stale until it has run.
    ''' </summary>
    Public Property Wpad As Double
    Public Property Num_Segs_Tot As Integer
    Public Property BP As New ClsBaseplate
    Public Property Wod As Double
    Public Property Wid As Double
    Public Property Ht As Double
    ''' <summary>
    ''' Each collection holds one ClsDampNest per sheet and is cleared and rebuilt on every
    ''' Estimate_Nesting call.
    ''' </summary>
    Public Property Nest_Hor_Col As New ClsDampNest_Collection
    Public Property Nest_Hor_Margin_Col As New ClsDampNest_Collection
    Public Property Nest_Ver_Col As New ClsDampNest_Collection
    ''' <summary>
    ''' Sheet counts may be fractional: the last sheet counts as its used length divided by Len, and
    ''' 99 marks a layout where nothing fits.
    ''' </summary>
    Public Property Num_Sheets_Hor As Double
    Public Property Num_Sheets_Ver As Double

    ''' <summary>
    ''' _Wid sets the sheet Width, not the segment width Wid. CInt rounds _NumSeg to the nearest
    ''' integer, with halves going to the even value.
    ''' </summary>
    Public Sub New(ByVal _Gap As Double, ByVal _CutBack As Double, ByVal _Len As Double, ByVal _Wid As Double, ByVal _NumSeg As Double, ByVal _BP As ClsBaseplate)
        Me.Gap = _Gap
        Me.CutBack = _CutBack
        Len = _Len
        Width = _Wid
        Num_Segs_Tot = CInt(_NumSeg)
        Me.BP = _BP
    End Sub

    ''' <summary>
    ''' Defaults describe a 96 by 48 sheet with a 0.25 gap and a 1/32 cutback; BP starts from its
    ''' own initializer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Len = 96
        Width = 48
        Gap = 0.25
        CutBack = 0.03125
        Num_Segs_Tot = 1
    End Sub

#Region " Methods "

    ''' <summary>
    ''' Works entirely on dp rather than Me. It redraws the viewport from scratch: sheets first,
    ''' then segments, then wash. Chk carries the remaining wash count across all the fill steps, so
    ''' the order of the fills decides which free rectangles receive wash first.
    ''' </summary>
    Public Sub Draw_All(ByVal vpd As Design, ByVal dp As ClsDampPadValretro, ByVal Sheet_Gap As Double, ByVal RdHorizontal As System.Windows.Controls.RadioButton)

        vpd.Entities.Clear()
        ' Recomputing here keeps Wod, Ht, Wpad and the nest collections consistent with the
        ' current inputs before any coordinate is derived from them.
        dp.Estimate_Nesting()

        Draw_Sheet(vpd, dp, Sheet_Gap, RdHorizontal)

        Dim Xoff As Double
        Dim Yoff As Double
        Dim Sheet_Num As Integer

        Dim Nest As ClsDampNest
        Dim Chk As Double
        Dim lm_Length As Double
        Dim x As Integer
        Dim TempInt As Integer
        Dim x_Num_in_Rect As Integer
        Dim y_Num_in_Rect As Integer
        Dim Dim_Width As Double
        Dim Dim_Length As Double
        Dim Xctr As Double
        Dim Yupr As Double

        Dim Length_Start_Col As Double
        Dim Length_Margin_Col As Double

        ' This check applies in vertical mode too, because Nest (the first horizontal entry)
        ' supplies Gap and the column count used by both layouts.
        If dp.Nest_Hor_Col.Count = 0 Then
            ValretroBox.Show("ClsDampNest_Collection can not be Empty", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
            Exit Sub
        End If
        Nest = dp.Nest_Hor_Col(0)

        ' Chk is the number of wash pieces still to place. Each fill subtracts what it placed and
        ' clamps the result at zero.
        Chk = dp.BP.Nbolt.All.Value

        If RdHorizontal.IsChecked Then    'Horizontal nesting
            'Each row of segments is equivalent to one sheet
            '-----------------------------------------------------
            Sheet_Num = 1
            For Each nestemp In dp.Nest_Hor_Col
                'Determine the offsets for the sheets
                Xoff = (Sheet_Num - 1) * (dp.Width + Sheet_Gap)
                Yoff = 0

                'Cycle through the rows and columns of segments for the first sheet.
                '  If any segments are left over on the first sheet, then they start
                '  in the following Col and are held in DampNest_Col.
                '-----------------------------------------------------------------
                For x = 0 To nestemp.Num_Seg_Length - 1
                    For y = 0 To nestemp.Num_Seg_Width - 1
                        ' Xctr is the apex of the outer arc. The first column sits at Wod/2 so
                        ' that its left tip lands on the sheet edge, and later columns step by Wod
                        ' + Gap.
                        Xctr = dp.Wod / 2 + y * (dp.Wod + dp.Gap)
                        ' The first row's apex is at Ht, the full segment height, so the row sits
                        ' on the sheet bottom. Each later row steps by the radial width plus the
                        ' nest's row gap, for example 6 + 0.481 = 6.481.
                        Yupr = dp.Ht + x * ((dp.BP.OD.Inches.Value - dp.BP.ID.Inches.Value) * 0.5 + nestemp.Gap)
                        Draw_Seg(Xoff + Xctr, Yoff + Yupr, 0, dp, vpd)
                    Next y
                Next x
                ' Only the first sheet sets this value. It is the apex Y of that sheet's top row
                ' and later bounds the wash strips on every sheet.
                If Sheet_Num = 1 Then Length_Start_Col = Yupr

                Sheet_Num += 1
            Next

            'Draw the Wash that fit in the segments for the first sheet. 
            '   If any wash left then will be placed on the next sheet.
            '------------------------------------------------------
            Sheet_Num = 1
            For Each nest_margin In dp.Nest_Hor_Margin_Col
                'Determine the offsets for the sheets
                Xoff = (Sheet_Num - 1) * (dp.Width + Sheet_Gap)
                Yoff = 0

                'Draw Seg in the margin
                For x = 0 To nest_margin.Num_Seg_Length - 1
                    For y = 0 To nest_margin.Num_Seg_Width - 1
                        ' The margin column starts past the main columns, using the first sheet's
                        ' column count. The first apex is Ht further right, and each further
                        ' segment steps by Wpad + Gap.
                        Xctr = (dp.Wod + dp.Gap) * Nest.Num_Seg_Width + (Nest.Gap + dp.Wpad) * y + dp.Ht
                        ' Along the length, segments are centred at (Wod + Gap)(x + 0.5). For
                        ' example, with Wod 7.6 and Gap 0.25 the centres fall at 3.925 and 11.775.
                        Yupr = (dp.Wod + dp.Gap) * (x + 0.5)
                        ' The -90 degree turn about the apex lays each margin segment on its side,
                        ' so its Wod span runs along Y.
                        Draw_Seg(Xoff + Xctr, Yoff + Yupr, -90, dp, vpd)

                    Next y
                Next x
                ' When the margin is empty its loops never assign Xctr, so Xctr still holds the
                ' last main-column apex. For example, 6 columns of Wod 7.6 give 3.8 + 5 × 7.85 =
                ' 43.05, and adding 3.8 + 0.25 gives 47.1, the right edge of the block plus the
                ' gap.
                lm_Length = If(nest_margin.Num_Seg_Length = 0 And nest_margin.Num_Seg_Width = 0, Xctr + dp.Wod / 2 + dp.Gap, Xctr + dp.Gap)

                'Add wash in the margin 
                If Sheet_Num = 1 And (Yupr + dp.Wod * 0.5 + dp.Gap > Length_Start_Col) Then    ' Add wash next to the segments
                    Length_Start_Col = Yupr + dp.Wod * 0.5 + dp.Gap
                End If
                ' Fills the strip to the right of the segments, from the sheet bottom up to the
                ' boundary. With lm_Length 47.1 on a 48-wide sheet, only 0.65 of width is left.
                TempInt = dp.Wash_Fit_in_Rect(Length_Start_Col - dp.Gap, dp.Width - lm_Length - dp.Gap, CInt(Chk), x_Num_in_Rect, y_Num_in_Rect, Dim_Width, Dim_Length)
                Chk -= TempInt
                If Chk < 0 Then Chk = 0
                'place all wash in the rectangle
                For y = 0 To y_Num_in_Rect - 1
                    For x = 0 To x_Num_in_Rect - 1
                        ' Wash starts half a gap inside the strip and steps by the chosen piece
                        ' size plus Gap.
                        Xctr = lm_Length + dp.Gap * 0.5 + x * (Dim_Width + dp.Gap)
                        Yupr = 0.5 * dp.Gap + y * (Dim_Length + dp.Gap)
                        Draw_Wash(Xoff + Xctr, Yupr, Dim_Width, Dim_Length, vpd)
                    Next
                Next
                Sheet_Num += 1
            Next

            'Draw the rest of the addiational wash on each sheet
            For n = 0 To dp.Nest_Hor_Col.Count - 1
                ' Fills the full-width strip above the segment block on each sheet. It uses the
                ' first sheet's boundary for all sheets.
                TempInt = dp.Wash_Fit_in_Rect(dp.Len - Length_Start_Col - dp.Gap, dp.Width - dp.Gap, CInt(Chk), x_Num_in_Rect, y_Num_in_Rect, Dim_Width, Dim_Length)
                Chk -= TempInt
                If Chk < 0 Then Chk = 0
                For y = 0 To y_Num_in_Rect - 1
                    For x = 0 To x_Num_in_Rect - 1
                        ' The middle term is always zero, so wash starts at the sheet's left edge.
                        Xctr = n * (dp.Width + Sheet_Gap) + 0 * dp.Gap / 2 + x * (Dim_Width + dp.Gap)
                        Yupr = Length_Start_Col + dp.Gap + y * (Dim_Length + dp.Gap)

                        Draw_Wash(Xctr, Yupr, Dim_Width, Dim_Length, vpd)
                    Next
                Next
            Next
            ' Wash still unplaced reuses the grid counts and piece size from the last
            ' Wash_Fit_in_Rect call, with no new fit. It is drawn at slot Sheet_Num - 1, which
            ' after the margin loop equals the number of margin entries.
            If Chk > 0 Then
                For y = 0 To y_Num_in_Rect - 1
                    For x = 0 To x_Num_in_Rect - 1
                        Xctr = (dp.Width + Sheet_Gap) * (Sheet_Num - 1) + dp.Wod + dp.Gap + x * (Dim_Width + dp.Gap)
                        Yupr = 0.5 * dp.Gap + y * (Dim_Length + dp.Gap)

                        Draw_Wash(Xctr, Yupr, Dim_Width, Dim_Length, vpd)
                    Next
                Next
            End If

        Else        'Vertical Nesting 
            '=============================================================
            Sheet_Num = 1
            ' Vertical nesting lays every segment on its side across the whole sheet, with no
            ' separate margin column.
            For Each nestemp In dp.Nest_Ver_Col
                'Determine the offsets for the sheets
                Xoff = (Sheet_Num - 1) * (dp.Width + Sheet_Gap)
                Yoff = 0

                'Cycle through the rows and columns of segments for the first sheet.
                '-----------------------------------------------------------------
                For x = 0 To nestemp.Num_Seg_Length - 1
                    For y = 0 To nestemp.Num_Seg_Width - 1
                        ' Columns across the width step by Wpad plus the first horizontal nest's
                        ' Gap, with the first apex at Ht. This matches the column count computed
                        ' in Estimate_Nesting.
                        Xctr = (Nest.Gap + dp.Wpad) * y + dp.Ht
                        Yupr = (dp.Wod + dp.Gap) * (x + 0.5)
                        Draw_Seg(Xoff + Xctr, Yoff + Yupr, -90, dp, vpd)
                    Next y
                Next x

                'DampPad.BP.Pw = Baseplate Width
                'DampPad.BP.Pl = Baseplate Length
                'DampPad.Wpad = width of damping pad
                'DampPad.Wod = maximum width of a pad segment
                'DampPad.Ht = heigth of the largest pad segment

                'Add the additional wash on each sheet

                'Results in the lower most left edge of the rectangle 
                Length_Start_Col = Yupr + dp.Wod / 2 + dp.Gap
                ' Length_Margin_Col is the apex X of the last column plus Gap, and marks the left
                ' edge of the free strip to the right.
                Length_Margin_Col = Xctr + dp.Gap

                ' Fills the strip beside the segments, up to the top of the segment block.
                TempInt = dp.Wash_Fit_in_Rect(Length_Start_Col - dp.Gap, dp.Width - Length_Margin_Col - dp.Gap, CInt(Chk), x_Num_in_Rect, y_Num_in_Rect, Dim_Width, Dim_Length)
                Chk -= TempInt
                If Chk < 0 Then Chk = 0
                ' Draw all wash in the rectangle
                For y = 0 To y_Num_in_Rect - 1
                    For x = 0 To x_Num_in_Rect - 1
                        Xctr = (Sheet_Num - 1) * (dp.Width + Sheet_Gap) + Length_Margin_Col + dp.Gap * 0.5 + x * (Dim_Width + dp.Gap)
                        Yupr = 0.5 * dp.Gap + y * (Dim_Length + dp.Gap)
                        Draw_Wash(Xctr, Yupr, Dim_Width, Dim_Length, vpd)
                    Next
                Next

                ' This inner loop runs once per entry in Nest_Ver_Col for every sheet. Each pass
                ' uses the same rectangle and the current sheet's offset, and only Chk changes
                ' between passes.
                For n = 0 To dp.Nest_Ver_Col.Count - 1
                    'Results in the lower most left edge of the rectangle 
                    TempInt = dp.Wash_Fit_in_Rect(dp.Len - Length_Start_Col - dp.Gap, dp.Width - dp.Gap, CInt(Chk), x_Num_in_Rect, y_Num_in_Rect, Dim_Width, Dim_Length)
                    Chk -= TempInt
                    If Chk < 0 Then Chk = 0
                    ' Draw all wash in the rectangle
                    For y = 0 To y_Num_in_Rect - 1
                        For x = 0 To x_Num_in_Rect - 1
                            Xctr = (Sheet_Num - 1) * (dp.Width + Sheet_Gap) + dp.Gap / 2 + x * (Dim_Width + dp.Gap)
                            Yupr = Length_Start_Col + dp.Gap + y * (Dim_Length + dp.Gap)
                            Draw_Wash(Xctr, Yupr, Dim_Width, Dim_Length, vpd)
                        Next
                    Next
                Next
                Sheet_Num += 1
            Next

        End If

        ' Refreshes the viewport and fits the view to all the new entities.
        vpd.CreateControl()
        vpd.Invalidate()
        vpd.ZoomFit()

    End Sub

    ''' <summary>
    ''' Draws one Width by Len outline per entry of the active collection, with its lower-left
    ''' corner at the sheet offset. Any exception ends the loop silently, so later sheets are not
    ''' drawn.
    ''' </summary>
    Private Sub Draw_Sheet(ByVal vpd As Design, ByVal dp As ClsDampPadValretro, Sheet_Gap As Double, ByVal RdHorizontal As System.Windows.Controls.RadioButton)

        Dim Num As Integer
        Try
            Num = If(RdHorizontal.IsChecked = False, dp.Nest_Ver_Col.Count, dp.Nest_Hor_Col.Count)
            For i = 0 To Num - 1
                Dim Xoff As Double = i * (dp.Width + Sheet_Gap)
                Dim plate As Entities.Region = devDept.Eyeshot.Entities.Region.CreateRectangle(Xoff, 0.0, dp.Width, dp.Len, 0.0, False)
                vpd.Entities.Add(plate, "Default")
            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Draw_Seg(ByVal Xctr As Double, ByVal Yupr As Double, ByVal Rotation_Deg As Double, ByVal dp As ClsDampPadValretro, ByVal vpd As Design)
        Try
            Dim Ptx(), Pty(), Ptz() As Double
            ReDim Ptx(20)
            ReDim Pty(20)
            ReDim Ptz(20)

            ' Points 4-5-6 form the outer arc: the apex at (Xctr, Yupr) and two ends half of Wod
            ' to either side, lowered by ArcDrop at the OD.
            Ptx(5) = Xctr
            Pty(5) = Yupr
            Ptx(4) = Ptx(5) - dp.Wod / 2
            Pty(4) = Pty(5) - ValretroFunctions.ArcDrop(dp.BP.OD.Inches.Value, dp.Wod / 2)
            Ptx(6) = Ptx(5) + (dp.Wod) / 2
            Pty(6) = Pty(5) - ValretroFunctions.ArcDrop(dp.BP.OD.Inches.Value, dp.Wod / 2)

            Ptx(2) = Xctr
            ' The inner arc's apex lies the radial pad width below the outer apex, and its ends
            ' sit half of Wid to either side.
            Pty(2) = Yupr - ((dp.BP.OD.Inches - dp.BP.ID.Inches.Value) * 0.5)
            Ptx(1) = Ptx(2) - (dp.Wid) / 2
            Pty(1) = Pty(2) - ValretroFunctions.ArcDrop(dp.BP.ID.Inches.Value, dp.Wid / 2)
            Ptx(3) = Ptx(2) + dp.Wid / 2
            Pty(3) = Pty(2) - ValretroFunctions.ArcDrop(dp.BP.ID.Inches.Value, dp.Wid / 2)

            Dim p1 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(1), Pty(1), 0.0)
            Dim p2 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(2), Pty(2), 0.0)
            Dim p3 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(3), Pty(3), 0.0)

            Dim p4 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(4), Pty(4), 0.0)
            Dim p5 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(5), Pty(5), 0.0)
            Dim p6 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(6), Pty(6), 0.0)

            ' Ptz holds only zeros, so Pz lies one unit above the apex and the rotation axis
            ' points along +Z through p5.
            Dim Pz As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(5), Pty(5), Ptz(5) + 1)

            Dim VzAxis As New devDept.Geometry.Vector3D(p5, Pz)

            Dim seg1D As Arc = New Arc(p1, p2, p3, False)
            Dim seg1U As Arc = New Arc(p4, p5, p6, False)
            Dim lin1L As Line = New Line(p1, p4)
            Dim lin2L As Line = New Line(p3, p6)

            ' The closed outline is made of two side lines and the outer and inner arcs, and
            ' becomes a Region. The rotation about p5 keeps the apex fixed.
            Dim comp As New CompositeCurve(lin1L, seg1U, lin2L, seg1D)
            comp.Rotate(ValretroFunctions.DegToRad(Rotation_Deg), VzAxis, p5)
            Dim PadSeg As New Entities.Region(comp)

            vpd.Entities.Add(PadSeg, "Default")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds one Rect_Wid by Rect_Len rectangle region with its lower-left corner at (Xlwr, Ylwr).
    ''' Any exception is swallowed, so the piece is simply not drawn.
    ''' </summary>
    Private Sub Draw_Wash(ByVal Xlwr As Double, ByVal Ylwr As Double, ByVal Rect_Wid As Double, ByVal Rect_Len As Double, ByVal vpd As Design)
        Try
            Dim Ptx(), Pty(), Ptz() As Double
            ReDim Ptx(20)
            ReDim Pty(20)
            ReDim Ptz(20)

            Ptx(1) = Xlwr
            Pty(1) = Ylwr

            Ptx(2) = Xlwr + Rect_Wid
            Pty(2) = Pty(1)

            Ptx(3) = Ptx(2)
            Pty(3) = Pty(2) + Rect_Len

            Ptx(4) = Ptx(1)
            Pty(4) = Pty(3)

            Dim p1 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(1), Pty(1), 0.0)
            Dim p2 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(2), Pty(2), 0.0)
            Dim p3 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(3), Pty(3), 0.0)
            Dim p4 As devDept.Geometry.Point3D = New devDept.Geometry.Point3D(Ptx(4), Pty(4), 0.0)

            Dim lin1 As Line = New Line(p1, p2)
            Dim lin2 As Line = New Line(p2, p3)
            Dim lin3 As Line = New Line(p3, p4)
            Dim lin4 As Line = New Line(p4, p1)

            Dim comp As New CompositeCurve(lin1, lin2, lin3, lin4)
            Dim Square As New Entities.Region(comp)
            vpd.Entities.Add(Square, "Default")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the nest collections and sheet counts for both layouts and returns the report of the
    ''' derived geometry. If OD is zero, it stops right after the sheet inputs and leaves the
    ''' collections empty.
    ''' </summary>
    Public Function Estimate_Nesting() As ClsOutput_Collection

        ' Clearing first keeps repeated calls from piling up sheet entries.
        Nest_Hor_Col.Clear()
        Nest_Hor_Margin_Col.Clear()
        Nest_Ver_Col.Clear()

        Dim OC As New ClsOutput_Collection

        Dim Nest_Hor As New ClsDampNest
        Dim Nest_Hor_Margin As New ClsDampNest
        With OC
            .AddHdr(0, "Damp Pad Nesting", "Damping Pad Material Estimate", "", "NEUTRAL", System.Windows.HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

            .AddBlank()

            .Add("NumSeg", "Number of Segments", Num_Segs_Tot, "ENGLISH", PublicUnits.Unit.Integer)
            .Add("Gap", "Minimum Gap between segments", Gap, "ENGLISH", PublicUnits.Unit.Length.In_mm)
            .Add("CutBack", "Cut back on ends of each segment", CutBack, "ENGLISH", PublicUnits.Unit.Length.In_mm)
            .Add("Len", "Length of Sheet", Len, "ENGLISH", PublicUnits.Unit.Length.In_mm)
            .Add("Wid", "Width of Sheet", Width, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            .AddBlank()
            ' Returning here avoids dividing by a zero radius in the angle calculation below.
            If BP.OD.Inches.Value.IsZero(0.0001) Then
                ValretroBox.Show("BP.OD can not be Zero", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
                Return .With()
            End If
            Dim OR1 = BP.OD.Inches.Value / 2
            .Add("Ro", "Outer Radius of Pad", OR1, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            Dim IR = BP.ID.Inches.Value / 2
            .Add("Ri", "Inner Radius of Pad", IR, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            Me.Wpad = OR1 - IR
            .Add("W", "Width of Pad", Wpad, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            .AddBlank()
            ' Each segment gets an equal share of the OD circumference, less the cutback at both
            ' ends. For example, OD 24, 8 segments and a 1/32 cutback give 3π - 0.0625 ≈ 9.362.
            Dim Chord_Len = PI * (2 * OR1) / Num_Segs_Tot - 2 * CutBack
            .Add("Chord_Len", "Chord Length of Segment at Outer Diameter", Chord_Len, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            ' The arc length divided by the radius gives the angle: 9.362 / 12 ≈ 0.780 rad, or
            ' about 44.7 degrees.
            Dim Ang_Rad = Chord_Len / OR1
            .Add("Ang", "Total Angle of Segment", ValretroFunctions.RadToDeg(Ang_Rad), "ENGLISH", PublicUnits.Unit.Angular.Degrees.Places2)

            .AddBlank()
            ' These are straight chord widths across the segment ends. In the example, 24
            ' sin(0.390) ≈ 9.13 at the OD and 12 sin(0.390) ≈ 4.56 at the ID.
            Me.Wod = 2 * OR1 * Sin(Ang_Rad / 2)
            .Add("Wod", "Width of Segment at OD", Wod, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            Me.Wid = 2 * IR * Sin(Ang_Rad / 2)
            .Add("Wid", "Width of Segment at ID", Wid, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            .AddBlank()
            ' Ht runs from the outer apex down to the inner arc's ends. In the example it is 12 -
            ' 6 cos(0.390) ≈ 6.45.
            Dim Htemp = OR1 - IR * Cos(Ang_Rad / 2)
            Me.Ht = Htemp
            .Add("Ht", "Vertical Total Height of Segment", Ht, "ENGLISH", PublicUnits.Unit.Length.In_mm)


            .AddBlank()
            ' Wa, Va and Va2 feed the row gap below. In the example, Wa ≈ 2.187, Va ≈ 0.201 and
            ' Va2 ≈ 0.682.
            Dim Wa = (IR - Gap) * Sin(Ang_Rad / 2)
            .Add("Wa", "Width of Gap Segment at 2nd Segment", Wa, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            .AddBlank()
            Dim Ang_a = 2 * Asin(Wa / OR1)
            .Add("Ang1", "Total Angle for 2nd Segment at the Gap Segment", ValretroFunctions.RadToDeg(Ang_a), "ENGLISH", PublicUnits.Unit.Angular.Degrees.Places2)

            Dim CL1 = OR1 * Cos(Ang_a / 2)
            Dim Va = OR1 - CL1
            .Add("Va", "Ver Dist from Gap Segment to OD of 2nd Pad", Va, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            Dim Va1 = CL1
            .Add("Va1", "Ver Dist from Ctr 1 to Gap Segment", Va1, "ENGLISH", PublicUnits.Unit.Length.In_mm)
            Dim Va2 = IR - IR * Cos(Ang_Rad / 2) + Gap * Cos(Ang_Rad / 2)
            .Add("Va2", "Ver Dist from Ctr 2 to Gap Segment", Va2, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            ' The row gap is Va2 - Va, about 0.481 in the example. The row pitch used everywhere
            ' is Wpad plus this value.
            Nest_Hor.Gap = Va2 - Va
            .Add("Gap1", "Ver Dist from ID of Pad 1 to OD of Pad 2", Nest_Hor.Gap, "ENGLISH", PublicUnits.Unit.Length.In_mm)

            .AddBlank()
        End With
        With Nest_Hor
            ' In the example, Int(47.75 / 7.85) = 6 columns. Margin_Width below uses Wod + Gap per
            ' column.
            .Num_Seg_Width = Int((Width - (Gap)) / (Wod + Gap))
            ' The first row takes Ht and each further row one pitch. With Len 96 the example gives
            ' Int(89.3 / 6.481) + 1 = 14 rows, and 47.75 / 9.38 gives 5 columns.
            .Num_Seg_Length = Int((Len - Gap - Ht) / (Wpad + Nest_Hor.Gap)) + 1
            ' In the example the margin is 48 - 5 × 9.38 = 1.1.
            .Margin_Width = Width - (Gap + Wod) * .Num_Seg_Width
        End With
        With Nest_Hor_Margin
            ' A margin column is used only if one sideways segment height plus Gap fits in the
            ' leftover width. In the example 6.70 > 1.1, so the margin stays empty.
            If Ht + Gap <= Nest_Hor.Margin_Width Then
                .Num_Seg_Length = Int(Len / (Wod + Gap))
                .Num_Seg_Width = Int((Nest_Hor.Margin_Width - (Ht)) / (Nest_Hor.Gap + Wpad)) + 1
            Else
                .Num_Seg_Length = 0
                .Num_Seg_Width = 0
            End If
        End With

        Dim Num_Per_Sheet = Nest_Hor.Num_Seg_Length * Nest_Hor.Num_Seg_Width
        ' The margin is counted by its length count only, not by length times width.
        Dim Num_Margin_Col_Seg As Integer = Nest_Hor_Margin.Num_Seg_Length
        ' When one sheet holds more than needed, the row count shrinks to the total divided by the
        ' column count, rounded up, and no margin segments are used.
        If Num_Per_Sheet > Num_Segs_Tot Then
            Num_Per_Sheet = Num_Segs_Tot
            Nest_Hor.Num_Seg_Length = Ceiling(Num_Segs_Tot / Nest_Hor.Num_Seg_Width)
            Num_Margin_Col_Seg = 0
        ElseIf Num_Segs_Tot <= Num_Per_Sheet + Num_Margin_Col_Seg Then
            Num_Margin_Col_Seg = Num_Segs_Tot - Num_Per_Sheet
        Else
            Num_Margin_Col_Seg = Nest_Hor_Margin.Num_Seg_Length
        End If

        Dim NestXtions As Double
        If Num_Per_Sheet + Num_Margin_Col_Seg > 0 Then
            ' NestXtions is the number of sheets needed, as a fraction of full sheet plus margin
            ' capacity.
            NestXtions = Num_Segs_Tot / (Num_Per_Sheet + Num_Margin_Col_Seg)

            If NestXtions > 1 Then
                For i = 0 To Int(NestXtions) - 1
                    Dim Full_Sheet = Nest_Hor.Clone
                    Dim Full_Margin = Nest_Hor_Margin.Clone
                    Nest_Hor_Col.Add(Full_Sheet)
                    Nest_Hor_Margin_Col.Add(Full_Margin)
                Next
            End If
            ' Example: 100 segments at 70 per sheet give 1.43. That is one full sheet plus 30
            ' leftover in Ceiling(30 / 5) = 6 rows, so Num_Sheets_Hor = 1 + (5 × 6.481 + 6.45) /
            ' 96 ≈ 1.40.
            If NestXtions > Int(NestXtions) Then
                Dim Seg_Left As Integer = Num_Segs_Tot - (Num_Per_Sheet + Num_Margin_Col_Seg) * Int(NestXtions)
                Dim Nest_hr = Nest_Hor.Clone
                If Nest_hr.Num_Seg_Length * Nest_hr.Num_Seg_Width >= Seg_Left Then
                    Nest_hr.Num_Seg_Length = Ceiling(Seg_Left / Nest_hr.Num_Seg_Width)
                    Nest_Hor_Col.Add(Nest_hr)
                Else
                    Nest_hr.Num_Seg_Length = Ceiling(Seg_Left / Nest_hr.Num_Seg_Width)
                    Nest_Hor_Col.Add(Nest_hr)
                    Nest_hr.Num_Seg_Length = Ceiling(Seg_Left / Nest_hr.Num_Seg_Width)
                    Nest_Hor_Margin_Col.Add(Nest_hr)
                End If

                Num_Sheets_Hor = (Nest_Hor_Col.Count - 1) + ((Nest_hr.Num_Seg_Length - 1) * (Nest_hr.Gap + Wpad) + Ht) / Len
            ElseIf NestXtions.IsEqual(1, 0.01) Then
                Dim Nest_hr = Nest_Hor.Clone
                Dim Ht1 = Ht + (Wpad + Nest_Hor.Gap) * Nest_Hor.Num_Seg_Length
                Dim Ht2 = (Wod + Gap) * Nest_Hor_Margin.Num_Seg_Length
                Nest_Hor_Col.Add(Nest_hr)
                If Num_Margin_Col_Seg > 0 Then Nest_Hor_Margin_Col.Add(Nest_Hor_Margin)
                Num_Sheets_Hor = Max(Ht1, Ht2) / Len
            ElseIf NestXtions.IsEqual(Int(NestXtions), 0.01) And NestXtions.IsNotEqual(1, 0.01) Then
                Num_Sheets_Hor = NestXtions
            End If
        Else
            ' The value 99 marks a layout where no segment fits on a sheet.
            Num_Sheets_Hor = 99
        End If

        Dim Nest_Ver As New ClsDampNest
        With Nest_Ver
            ' In vertical nesting, segments lie sideways: Wod + Gap per step along the length, and
            ' Ht then one pitch per column across the width. The example gives Int(96 / 9.38) = 10
            ' by Int(41.55 / 6.481) + 1 = 7, so 70.
            .Num_Seg_Length = Int(Len / (Wod + Gap))
            .Num_Seg_Width = Int((Width - Ht) / (Nest_Hor.Gap + Wpad)) + 1

        End With

        Dim TotNum = Nest_Ver.Num_Seg_Length * Nest_Ver.Num_Seg_Width
        If TotNum > 0 Then
            If TotNum > Num_Segs_Tot Then
                Nest_Ver.Num_Seg_Length = Num_Segs_Tot / Nest_Ver.Num_Seg_Width
            End If
            ' This uses TotNum from before the trim above, so the ratio is still against
            ' full-sheet capacity.
            Num_Sheets_Ver = Num_Segs_Tot / TotNum
            If Num_Sheets_Ver > 1 Then
                For i = 0 To Int(Num_Sheets_Ver) - 1
                    Nest_Ver_Col.Add(Nest_Ver.Clone)
                Next
            End If
            ' For 8 segments, 8 / 70 leaves all 8 over. Rows_Left = 8 / 7 rounds up to 2 rows, so
            ' Num_Sheets_Ver = 2 × 9.38 / 96 ≈ 0.195.
            If Num_Sheets_Ver > Int(Num_Sheets_Ver) Then
                Dim Num_Leftover_Seg As Integer = Num_Segs_Tot - TotNum * Int(Num_Sheets_Ver)
                Dim Nest_V = Nest_Ver.Clone
                Dim Rows_Left As Double = Num_Leftover_Seg / Nest_Ver.Num_Seg_Width
                ' Fewer than one full row left produces a single partial row holding just the
                ' leftover segments.
                If Rows_Left < 1 Then
                    Nest_V.Num_Seg_Width = Num_Leftover_Seg
                    Nest_V.Num_Seg_Length = 1
                    Nest_Ver_Col.Add(Nest_V)
                    Num_Sheets_Ver = Int(Num_Sheets_Ver) + (Wod + Gap) / Len
                Else
                    Nest_V.Num_Seg_Length = Ceiling(Rows_Left)
                    Nest_Ver_Col.Add(Nest_V.Clone)
                    Num_Sheets_Ver = Int(Num_Sheets_Ver) + Nest_V.Num_Seg_Length * (Wod + Gap) / Len
                End If

            ElseIf Num_Sheets_Ver.IsEqual(1, 0.01) Then
                With Nest_Ver
                    Nest_Ver.Num_Seg_Length = Ceiling(Num_Segs_Tot / Nest_Ver.Num_Seg_Width)
                End With
                Dim Ht1 = Ht + (Wpad + Nest_Ver.Gap) * Nest_Ver.Num_Seg_Length
                Nest_Ver_Col.Add(Nest_Ver.Clone)
                Num_Sheets_Ver = Ht1 / Len
            End If
        Else
            ' The value 99 marks a layout where no segment fits vertically.
            Num_Sheets_Ver = 99
        End If

        Return OC

    End Function

    ''' <summary>
    ''' Tries the baseplate's Pw by Pl piece in both orientations inside a Width by Length rectangle
    ''' and keeps the one that fits more. It returns the count placed, capped at Tot_Num, and writes
    ''' the chosen grid and piece size back through the ByRef arguments.
    ''' </summary>
    Public Function Wash_Fit_in_Rect(ByVal Length As Double, ByVal Width As Double, ByVal Tot_Num As Integer, ByRef Num_Width As Integer, ByRef Num_Length As Integer, ByRef Dim_Width As Double, ByRef Dim_Length As Double) As Integer
        Dim Num_Width_Fit As Integer = Int(Width / (BP.Pw + Gap))
        Dim Num_Along_Length_Fit As Integer = Int(Length / (BP.Pl + Gap))
        Dim Num_Width_Fit1 As Integer = Int(Width / (BP.Pl + Gap))
        Dim Num_Along_Length_Fit1 As Integer = Int(Length / (BP.Pw + Gap))
        Dim Num1 As Integer = Num_Width_Fit * Num_Along_Length_Fit
        Dim Num2 As Integer = Num_Width_Fit1 * Num_Along_Length_Fit1
        Dim Num_Fit_in_Rect As Integer
        'determine if the wash nests vertically or horizontally 
        If Num1 > Num2 Then
            Num_Fit_in_Rect = Num1
            Num_Width = Num_Width_Fit
            Num_Length = Num_Along_Length_Fit
            Dim_Width = BP.Pw
            Dim_Length = BP.Pl

        Else
            Num_Fit_in_Rect = Num2
            Num_Width = Num_Width_Fit1
            Num_Length = Num_Along_Length_Fit1
            Dim_Width = BP.Pl
            Dim_Length = BP.Pw
        End If

        'determine the number of wash left in the rectangle
        If Num_Fit_in_Rect > Tot_Num Then
            Num_Fit_in_Rect = Tot_Num
            Dim x = Num_Fit_in_Rect / Num_Width
            Num_Length = Ceiling(x)
        End If
        Return (Num_Fit_in_Rect)
    End Function

#End Region

End Class
