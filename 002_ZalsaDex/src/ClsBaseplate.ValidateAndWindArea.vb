' Checks a riser baseplate's geometry against required and recommended limits and works out how
' much wind area the plate adds to the riser. Validate clears earlier findings and runs the
' base-class checks. It then checks hole clearance, bolt count, plate OD and bolt circle, welds,
' plate thicknesses and gusset or chair geometry, choosing checks by BaseplateType and reporting
' each through ValueMeets. UpdateWindArea adds the shaped baseplate-minus-riser width to each
' riser element below the gusset top, and OutputWindArea prints the same figures as a table.
' DisableValidation is set at the start of a pass and cleared at both exits, so a nested call to
' Validate returns at once.
Imports ZalsaDex.Units
Imports ZalsaDex.Units.Length
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Units.TypeOfLengthUnit

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho

    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        ' Clearing first means only findings from this pass remain once it finishes.
        DisableValidation = True : ClearErrorsAll() : ClearCollectionErrorsAll()

        ' With no baseplate no checks apply, but the properties are still raised and the guard is
        ' released so that the next call can run.
        If BaseplateType = "None" Then RaiseProperties() : DisableValidation = False : Exit Sub

        MyBase.Validate()

        If StackSys IsNot Nothing Then
            ' A riser may carry a support chair or a baseplate, not both, so having both set is an
            ' error.
            If Riser.SupportChair.SupportChairType <> "None" AndAlso BaseplateType <> "None" Then
                AddError("BaseplateType", "Only one type can be selected. Set the Type back to None and SAVE in the currently selected Type to change.", Header)
            End If

        End If

        GetErrors(AnchorBoltPretension, "PretensionDesc", Header, True)

        ' Diff is the hole diameter minus the bolt diameter and is used only in message text. For
        ' example, a 1.125 in hole with a 1 in bolt gives 0.125 in.
        Dim Diff As Length = From.Inches(Dbh.Inches - Dbolt.Inches)
        Select Case BaseplateType
            Case "Chair Continuous Plate", "Chair Segmented Plate"
                ' Chair types get a wider clearance band of 1/8 to 1/2 in. Every other type is
                ' held to 1/16 to 1/4 in.
                Dbh.Inches.ValueMeets(">=", Dbolt.Inches + 0.125, $"Recommend that the bolt holes are at least {From.Inches(0.125)} or more larger than the bolt diameter in order to allow the plate to slide over the bolts during construction, currently the clearance is ({Diff.DisplayUnit})", False, True, 0.01)
                Dbh.Inches.ValueMeets("<=", Dbolt.Inches + 0.5, $"Recommend that the clearance ({Diff.DisplayUnit}) not be greater than {From.Inches(0.5).DisplayUnit}.  This recommended clearance provides adequate clearance needed for erection, but not so much clearance that the structure could move too much laterally if slippage occurred between baseplate and foundation.", False, True, 0.01)
            Case Else
                Dbh.Inches.ValueMeets(">=", Dbolt.Inches + 0.0625, $"The clearance ({Diff.DisplayUnit}) is recommended to be at least {From.Inches(0.0625).DisplayUnit}.", False, True, 0.01)
                Dbh.Inches.ValueMeets("<=", Dbolt.Inches + 0.25, $"The clearance ({Diff.DisplayUnit}) exceeds the recommended value of {From.Inches(0.25).DisplayUnit}. When the clearance is larger it won't allow the bolts to resist shear loads if needed.", False, True, 0.01)
        End Select

        ' The bolt count divided by 4 is compared with its whole part. For example, 6 bolts gives
        ' 1.5 against 1 and a warning, while 8 gives 2 against 2 and no warning.
        If Not IsMatch(Nbolt.All / 4, Int(Nbolt.All / 4), 0.01) Then Nbolt.AddWarning("Typically the number of bolts should be divisible by 4 so that the bolt holes straddle center lines and are symmetrical in two planes.")
        Nbolt.All.ValueMeets(">=", 4, Header, False, False, 0.01)

        'Baseplate Dimensions
        If Dstk.Inches > 0 Then ' Some baseplates don't have a stack defined and are dealt with alternately

            ' For example, Dstk 24, Tstk 0.5 and Fw 0.25 give 23 and then 22.5, so an ID above
            ' 22.5 in is an error.
            Dim StackODIn As Length = From.Inches(Dstk.Inches - 2 * Tstk.Inches)
            Dim StackIDIn As Length = From.Inches(StackODIn.Inches - 2 * Fw.Inches)
            ID.ValueMeets("<=", StackIDIn, $"The ID ({ID.DisplayUnit}) must be less than the ID of the Stack ({StackIDIn.DisplayUnit}) {ID}<({Dstk}-2•{Tstk}-2•{Fw})", True, False, 0.01)

            ' DiffProj is (Dstk − 2·Tstk) − (OD − Dstk). With Dstk 24, Tstk 0.5 and OD 30 it is 23
            ' − 6 = 17, so an ID below 17 in draws the warning.
            Dim DiffProj As Double = StackODIn.Inches - (OD.Inches - Dstk.Inches)
            ID.Inches.ValueMeets(">=", DiffProj, $"Typically the projection on the ID and OD of the stack would be comparable.  If this was deliberately done then please disregard this warning.", False, True, 0.01)

            'Recommendations for minimum OD:
            Dim DODmin1 As Length = From.Inches(New Double() {Dbc.Inches.Value + New Double() {Washer.RadialDistMin, Dbh.Inches.Value / 2, Dbolt.Inches.Value}.Max(), Dstk.Inches + 4}.Max())
            ' DODmin1 takes the larger of two values: the bolt circle plus the largest of washer
            ' radial distance, half the hole and the bolt diameter; or the stack plus 4 in.
            ' DODmin2 adds two welds and uses twice the washer distance or four bolt diameters.
            ' With Dbc 30, Dbolt 1, Dbh 1.125, washer 1.5, Dstk 24 and Fw 0.25, these give 31.5
            ' and 34.5.
            Dim DODmin2 As Length = From.Inches(New Double() {Dbc.Inches.Value + 2 * Fw.Inches.Value + New Double() {Washer.RadialDistMin * 2, 4 * Dbolt.Inches.Value}.Max(), Dstk.Inches + 4}.Max())
            ' Only an OD below the larger bound is looked at here. Below DODmin1 it is an error.
            ' Otherwise it is compared with DODmin2, so in the example an OD of 32 reaches the
            ' second check.
            If OD < Math.Max(CDbl(DODmin1), CDbl(DODmin2)) Then
                If OD < DODmin1 Then 'if is less that the bare minimum allow then..
                    OD.ValueMeets(">=", DODmin1, $"The OD ({OD.DisplayUnit}) must be large enough to allow bolt hole and/or plate washer to fit on plate ({DODmin1.DisplayUnit})", True, False, 0.01)
                Else
                    OD.ValueMeets("<=", DODmin2, $"The OD ({OD.DisplayUnit}) should not have too much material outside of the bolt circle, recommend a Maximum OD of ({DODmin2.DisplayUnit})", False, True, 0.01)
                End If
            End If
            'Recommendations For Bolt Circle Diameter (Dbc)
            Dim DbcMin As Length = From.Inches(Dstk.Inches + 2 * Fw.Inches + New Double() {Washer.RadialDistMin * 2, Dbh.Inches, Dbolt.Inches}.Max()) '2x because there are washer on both sides of the baseplate
            ' DbcMin adds both welds and the largest of two washer widths, hole and bolt to the
            ' stack diameter. With the numbers above it is 24 + 0.5 + 3 = 27.5, and DbcMin2 is 24
            ' + 2 = 26.
            Dim DbcMin2 As Length = From.Inches(Dstk.Inches + 2 * Dbolt.Inches)  'For now just putting it outside the bolt because two nuts are being used to prevent the bolt from rotating.  option: put the nut inside the bolt circle, but you do this by making the bolt hole larger than the nut height and welding the nut in place.
            ' DbcMax is the larger of OD less the biggest of two washer widths and two bolt
            ' diameters, or the stack plus two bolt diameters. An OD of 34 gives max(31, 26) = 31.
            Dim DbcMax As Length = From.Inches(New Double() {OD - New Double() {Washer.RadialDistMin * 2, 2 * Dbolt.Inches.Value, 0}.Max(), Dstk.Inches + 2 * Dbolt.Inches}.Max()) 'nut hole  + both washer

            ' Below the larger minimum, the message names whichever minimum governs. Above DbcMax
            ' it is an error. Only a circle inside both bounds reaches the mid-plate band check.
            If Dbc.Inches < Math.Max(CDbl(DbcMin.Inches), CDbl(DbcMin2.Inches)) Then
                If DbcMin > DbcMin2 Then
                    Dbc.ValueMeets(">=", DbcMin, $"The Bolt Circle Diameter ({Dbc.DisplayUnit}) must be large enough to fit outside of stack and accommodate the fillet weld and plate washer (If Applicable) ({DbcMin.DisplayUnit})", True, False, 0.01)
                Else
                    Dbc.ValueMeets(">=", DbcMin2, $"The Bolt Circle Diameter ({Dbc.DisplayUnit}) must be large enough to allow bolt to fit into baseplate ({DbcMin2.DisplayUnit})", True, False, 0.01)
                End If
            ElseIf Dbc.Inches > DbcMax Then
                Dbc.ValueMeets("<=", DbcMax, $"The Bolt Circle Diameter ({Dbc.DisplayUnit}) must not be too large to allow the bolt holes and/or plate washer (If Applicable) to fit onto baseplate ({DbcMax.DisplayUnit})", True, False, 0.01)
            Else
                ' The band is ±5% around the mean of OD and stack diameter. With OD 34 and Dstk 24
                ' the mean is 29, so the band runs from 27.55 to 30.45.
                Dim DbcMin5p As Length = From.Inches(0.5 * (OD.Inches + Dstk.Inches) * 0.95)
                Dim Dbc5p As Length = From.Inches(0.5 * (OD.Inches + Dstk.Inches) * 1.05)
                Dim TolText As String = $"{DbcMin5p.DisplayUnit} ≤ {Dbc} ≤ {Dbc5p.DisplayUnit}"
                Dbc.ValueMeets("<=", Dbc5p, $"Typically Bolt Circle would be approximately in the middle of the plate:  {TolText}", True, True, 0.01)
                Dbc.ValueMeets(">=", DbcMin5p, $"Typically Bolt Circle would be approximately in the middle of the plate:  {TolText}", False, True, 0.01)

            End If
        End If

        'Baseplate Weld and Fillet Welds
        Fw.Inches.ValueMeets(">", 0, $"Must have a weld that is > 0.", False, False, 0.01)

        ' The thinnest joined part is the stack wall, the baseplate, the gusset when gussets exist
        ' and the top plate for chair types. The value 99 keeps an absent part from ever being the
        ' minimum.
        Dim MaxFwT1Tb = New Double() {Tstk.Inches.Value, If(IsGusset, Tg.Inches.Value, 99), If({"Chair Continuous Plate", "Chair Segmented Plate"}.Contains(BaseplateType), TT.Inches.Value, 99), Tb.Inches.Value}.Min()
        Fw.Inches.ValueMeets("<=", MaxFwT1Tb, "Weld should not be greater than the thinnest part joined.", False, False, 0.01)

        ' The lower weld bound comes from FilletWeldDims.MinimumSize and has no message of its
        ' own.
        Fw.Inches.ValueMeets(">=", FilletWeldDims.MinimumSize, "", False, True, 0.01)

        'Baseplate thickness
        Tb.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        ' The baseplate thickness is recommended to lie between 0.5 and 3 in. A thickness of zero
        ' or less is an error.
        Tb.Inches.ValueMeets("<=", 3, $"Typically the baseplate thickness ({Tb.DisplayUnit}) would be no greater than {From.Inches(3).DisplayUnit}.  It can be difficult to source material that exceeds this thickness.", False, True, 0.01)
        Tb.Inches.ValueMeets(">=", 0.5, $"The baseplate thickness ({Tb.DisplayUnit}) is typically ≥ {From.Inches(0.5).DisplayUnit}. If it was intentionally made this thin then  please disregard this warning.", False, True, 0.01)

        'Top plate thickness
        If {"Chair Continuous Plate", "Chair Segmented Plate"}.Contains(BaseplateType) Then
            ' Only chair types have a top plate, so its thickness is checked only for them,
            ' against the same limits as the baseplate.
            TT.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            TT.Inches.ValueMeets("<=", 3, $"Typically the top plate thickness ({TT.DisplayUnit}) would be no greater than {From.Inches(3).DisplayUnit}.  It can be difficult To source material that exceeds this thickness.", False, True, 0.01)
            TT.Inches.ValueMeets(">=", 0.5, $"The baseplate thickness ({TT.DisplayUnit}) is typically ≥ {From.Inches(0.5).DisplayUnit}. If it was intentionally made this thin then  please disregard this warning.", False, True, 0.01)
        End If

        'Gussets Spacing (Wg) : For the case of 2 Gussets per chair, distance between gussets is measured from center line to center line relative to bolt circle.  It is currently set to measured from edge to edge.
        If {"Chair Continuous Plate", "Chair Segmented Plate", "Single Baseplate with Gussets"}.Contains(BaseplateType) Then
            If NumGusset = 2 Then

                ' The angle 360/(2·Nbolt) is half the bolt spacing in degrees. With 8 bolts, sin
                ' 22.5° ≈ 0.383 × 24 = 9.18, minus 2·0.5 for the gussets and 2·0.25 for the welds,
                ' gives about 7.68 in.
                Dim MaxGWidth As Length = From.Inches(Sin(360 / (2 * Nbolt), True) * Dstk.Inches - 2 * Tg.Inches.Value - 2 * Fw.Inches.Value)
                Wg.ValueMeets("<=", MaxGWidth,
                              $"The inside gusset spacing ({Wg.DisplayUnit}) must be less than ({MaxGWidth.DisplayUnit}) In order To avoid gussets interfering With Each other.", True, False, 0.01)

                ' The clear gap between two gussets must take the larger of the hole or the bolt
                ' plus a weld on each side. For example, 1.125 + 0.5 = 1.625 in.
                Dim MinGSpcbetween As Length = From.Inches(Math.Max(Dbh.Inches.Value + 2 * Fw.Inches.Value, Dbolt.Inches.Value + 2 * Fw.Inches.Value))
                Wg.ValueMeets(">=", MinGSpcbetween,
                              $"The inside gusset spacing ({Wg.DisplayUnit}) must be ≥  ({MinGSpcbetween.DisplayUnit}) In order To provide minimal clearance To the bolts.  Typically this Is the bare minimum, And the actual value should be greater.", False, False, 0.01)
            End If
        End If

        'Gusset Thickness
        If {"Chair Continuous Plate", "Chair Segmented Plate", "Single Baseplate with Gussets"}.Contains(BaseplateType) Then
            ' Gusset types must have a thickness above zero. A thickness between 0.25 and 1 in is
            ' recommended.
            Tg.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            Tg.Inches.ValueMeets(">=", 0.25, $"The gusset thickness ({Tg.DisplayUnit})Is typically ≥ {From.Inches(0.25).DisplayUnit}.  It can be thinner, but it's not common.", False, True, 0.01)
            Tg.Inches.ValueMeets("<=", 1, $"The gusset thickness ({Tg.DisplayUnit}) is typically less than {From.Inches(1).DisplayUnit}.  It can be larger, but it's not common.", False, True, 0.01)
        End If

        'Creates Minimum Gusset Height
        Dim MinGHdue2ODStk As Length = From.Inches(0.5 * (OD.Inches - Dstk.Inches))
        ' MinGHdue2ODStk is the radial width of the plate outside the stack. For example, OD 34
        ' and Dstk 24 give 5 in. For chairs, a height of 12 to 24 in is recommended.
        If {"Chair Continuous Plate", "Chair Segmented Plate"}.Contains(BaseplateType) Then
            Hg.Inches.ValueMeets(">=", 12, $"Typically the chair height ({Hg.DisplayUnit}) is ≥ {From.Inches(12).DisplayUnit}.  It can be shorter, but it doesn't transfer the loads into the shell as efficiently and so the local stress increases.", False, True, 0.01)
            Hg.Inches.ValueMeets("<=", 24, $"Typically the chair height ({Hg.DisplayUnit}) is ≤ {From.Inches(24).DisplayUnit}.  Increasing the height of the chair helps transfer the loads into the cylindrical shell more efficiently and reduce local stress, but it also requires a longer projection on the anchor bolts.", False, True, 0.01)
        ElseIf BaseplateType = "Single Baseplate with Gussets" Then
            ' A single baseplate with gussets needs a height of at least 1 in and is recommended
            ' to reach the radial plate width.
            Hg.Inches.ValueMeets(">=", 1, $"Typically the gusset height ({Hg.DisplayUnit}) is ≥ {From.Inches(1).DisplayUnit}, which would be considered a bare minimum value.  Typically it's {From.Inches(6).DisplayUnit} or larger.", True, False, 0.01)
            Hg.ValueMeets(">=", MinGHdue2ODStk, $"Recommend that the gusset height ({Hg.DisplayUnit}) is at least as big as the radial dimension of the baseplate ({MinGHdue2ODStk.DisplayUnit})", False, True, 0.01)
        End If

        'gusset flat spot size
        If BaseplateType = "Single Baseplate with Gussets" Then
            Fg.ValueMeets(">", From.Inches(0), "", True, False, 0.01)
            ' The flat spot is compared with the smaller of the gusset height and the radial
            ' width. When it exceeds that, it is checked against each bound separately, so the
            ' message names the limit involved.
            If Fg.Inches > Math.Min(CDbl(Hg), CDbl(From.Inches(MinGHdue2ODStk))) Then
                Fg.ValueMeets("<=", Hg, $"The flat spot on the gusset ({Fg.DisplayUnit}) can not be bigger than the gusset height ({Hg.DisplayUnit}), it's physically impossible.", False, False, 0.01)
                Fg.ValueMeets("<=", From.Inches(MinGHdue2ODStk), $"The flat spot on the gusset ({Fg.DisplayUnit}) can not be bigger than the radial distance on the baseplate ({From.Inches(MinGHdue2ODStk).DisplayUnit}), it's physically impossible.", False, False, 0.01)
            Else
                ' Reached only when the flat spot is at most both the gusset height and the
                ' radial plate distance.
                Fg.Inches.ValueMeets("<=", 2, $"Typically the flat spot on gusset ({Fg.DisplayUnit}) would be ≤ {From.Inches(2)}", False, True, 0.01)
            End If
        End If

        'Top plate width
        If BaseplateType = "Chair Segmented Plate" Then
            ' A segmented top plate must span the gap, both gussets and both welds. For example,
            ' Wg 6, Tg 0.5 and Fw 0.25 give 7.5 in, and the recommended maximum is 1.5 times that,
            ' 11.25 in.
            Dim TWidthMn As Length = From.Inches(Wg.Inches + 2 * Tg.Inches + 2 * Fw.Inches)
            At.Inches.ValueMeets(">=", CDbl(TWidthMn), $"The top plate width ({At.DisplayUnit}) must be ≥ ({TWidthMn.DisplayUnit}) in order to span the gussets.", True, False, 0.01)
            Dim TWidthMx As Length = From.Inches(1.5 * TWidthMn)
            At.Inches.ValueMeets("<=", CDbl(TWidthMx), $"Typically the top plate width ({At.DisplayUnit}) would be ≤ ({TWidthMx.DisplayUnit}), because having a wider plate has little benefit other than reducing local stress in the cylindrical shell.", False, True, 0.01)
        End If
        ' The properties are raised before the guard is released, so work triggered by them does
        ' not start another pass.
        RaiseProperties()
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' The plate's wind area counts only for gusseted or chair types with a positive OD whose
    ''' gusset top lies above Encl_Elev. Attach is added to, not set, so each call adds again. The
    ''' width added per element is Cf_LandP·OD − Cf_Riser·riser OD. For example, 1.2·3 − 0.7·2 = 2.2
    ''' ft.
    ''' </summary>
    Public Overridable Sub UpdateWindArea() Implements IWindArea.UpdateWindArea
        If Not {"None", "Single Baseplate"}.Contains(BaseplateType) AndAlso OD.Inches.Value > 0 AndAlso Hg.Feet > RefElevs.Encl_Elev Then

            Riser.RisElems.Where(Function(x) ElevLessOrMatch(x.TopElev, Hg.Feet)).
                ForEach(Sub(x) x.WindAreas.Attach += x.WindAreas.Cf_LandP * OD.Feet - x.WindAreas.Cf_Riser * x.OD)

        End If
    End Sub
    ''' <summary>
    ''' The same types and non-positive ODs give an empty collection. Unlike UpdateWindArea, this
    ''' method does not compare against Encl_Elev.
    ''' </summary>
    Public Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection Implements IWindArea.OutputWindArea
        If {"None", "Single Baseplate"}.Contains(BaseplateType) OrElse OD.Inches.Value <= 0 Then Return New ClsOutput_Collection

        Dim myTable As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: {Header}", Nothing, "", False, True, True)
        ' A row is shown for each riser element whose top is at or below the gusset height and
        ' whose bottom is at or above elevation 0.
        Dim RiserAreas = Riser.RisElems.Where(Function(x) ElevLessOrMatch(x.TopElev, Hg.Feet) AndAlso ElevMoreOrMatch(x.ElevBot, 0))

        myTable.Cols.AddDouble("Top", "Elevation", Unit.Elevation.Places3, RiserAreas.Select(Function(x) x.TopElev))
        myTable.Cols.AddDouble("Bottom", "Elevation", Unit.Elevation.Places3, RiserAreas.Select(Function(x) x.ElevBot))
        myTable.Cols.AddDouble("Wind Area", "Riser", Unit.WindArea, RiserAreas.Select(Function(x) x.OD()))
        ' The baseplate column repeats the plate OD in feet on every row, beside each element's
        ' own riser OD.
        myTable.Cols.AddDouble("Wind Area", "Baseplate", Unit.WindArea, RiserAreas.Select(Function(x) OD.Feet.Value))
        myTable.Cols.AddDouble("Shape Factor", "Riser", Unit.None.Places3, RiserAreas.Select(Function(x) x.WindAreas.Cf_Riser))
        myTable.Cols.AddDouble("Shape Factor", "Baseplate", Unit.None.Places3, RiserAreas.Select(Function(x) x.WindAreas.Cf_LandP))
        myTable.Cols.AddDouble("Wind Area", "Factored", Unit.WindArea, RiserAreas.Select(Function(x) x.WindAreas.Cf_LandP * OD.Feet - x.WindAreas.Cf_Riser * x.OD))
        ' The total multiplies the factored width by the element's length in feet. For example,
        ' 2.2 × 1.5 ft gives 3.3.
        myTable.Cols.AddDouble("Wind Area", "Total", Unit.WindArea, RiserAreas.Select(Function(x) (x.WindAreas.Cf_LandP * OD.Feet - x.WindAreas.Cf_Riser * x.OD) * x.Length.Feet))

        myTable.Notes.AddLine("Wind Area Shaped = (Wind Area Baseplate * Shape Factor Baseplate) - (Wind Area Riser * Shape Factor Riser).")
        myTable.Notes.AddLine($"The {Header} Wind Area accounted for in the 'Attachment' Category.")
        myTable.AddShieldedNote(0)   'Yes this is shielded due to being located downstream of the riser.
        ' The table, with its notes and shielding note, is returned as the only output of this
        ' method.
        Return myTable.Output(Nothing, True)
    End Function

End Class
