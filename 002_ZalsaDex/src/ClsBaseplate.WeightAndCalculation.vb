' Checks a stack baseplate for one load case and reports each step, and also supplies its dead
' weight and a small 3D view. Calculation drives the run: it stores the worst-case collection in
' WorstCases, echoes the inputs, and fixes Pbolt and FcMax first, because the shear, plate,
' gusset, local-shell and weld checks that follow all read them. Each check builds Units values
' whose default value holds the number and whose text shows the formula, and it adds ratios
' against a limit of 1 to the shared WorstCases. Weights is separate from Calculation and returns
' one "Dead" entry with the total weight, the centre of gravity and a table of the parts.
Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho

#Region " Components "

    ''' <summary>
    ''' Works out the shell thickness needed to carry the local bolt load and attaches its report to
    ''' the result. The radial lever a and the bolt arc m feed the Eqn 10.59 expression. For "Chair
    ''' Segmented Plate" m is taken from At instead of being computed. Any baseplate type not listed
    ''' returns Nothing, so a caller must handle that.
    ''' </summary>
    Private Function Local_Chair() As Units.Length

        Dim OutputPre As New ClsOutput_Collection
        Dim OutputPost As New ClsOutput_Collection
        Dim RadialDist As New Units.Length
        Dim BoltArc As New Units.Length
        Dim LocalThk As New Units.Length

        Select Case Me.BaseplateType

            Case "Chair Continuous Plate", "Single Baseplate", "Single Baseplate with Gussets"

                ' a is the radial distance from the stack wall to the bolt circle; for example,
                ' with Dbc = 30 in and Dstk = 24 in, a = (30 - 24)/2 = 3 in.
                RadialDist = New Units.Length(Me, "a", $"Radial Dist To Bolts:  ({Me.Dbc}-{Me.Dstk})/2", Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches((Me.Dbc.Inches - Me.Dstk.Inches) / 2)}

                BoltArc = New Units.Length(Me, "m", $"π•{Me.Dstk}/{Me.Nbolt}", Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches(Math.PI * Me.Dbc.Inches / Me.Nbolt.All)}

                ' Required thickness = 1.76·(Pbolt·a/(m·Hg·FbShell))^(2/3)·(Dstk/2)^(1/3), worked
                ' in pounds, inches and psi; the Html superscripts only format the displayed
                ' formula.
                LocalThk = New Units.Length(Me, Html.Subscript("t", "s"),
                    Html.Superscript($"1.76•[{Me.Pbolt}•{RadialDist}/({BoltArc}•{Me.Hg}•{Me.FbShell})]", "2/3") & Html.Superscript($"•[{Me.Dstk}/2]", "1/3") & "[Eqn 10.59]",
                    Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches(1.76 * (Me.Pbolt.Pounds * RadialDist.Inches / (BoltArc.Inches * Me.Hg.Inches * Me.FbShell.PSI)) ^ (2 / 3) * (Me.Dstk.Inches / 2) ^ (1 / 3))}

            Case "Chair Segmented Plate"

                RadialDist = New Units.Length(Me, "a", $"Radial Dist to Bolts:  ({Me.Dbc}-{Me.Dstk})/2", Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches((Me.Dbc.Inches - Me.Dstk.Inches) / 2)}

                BoltArc = New Units.Length(Me, "m", $"{Me.At}", Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches(Me.At.Inches)}

                LocalThk = New Units.Length(Me, Html.Subscript("t", "s"),
                    Html.Superscript($"1.76•({Me.Pbolt}•{RadialDist}/({BoltArc}•{Me.Hg}•{Me.FbShell}))", "2/3") & Html.Superscript($"•[{Me.Dstk}/2]", "1/3") & "[Eqn 10.59]",
                    Nothing, PublicConst.Sign.Signed, "Local_Chair") With {
                    .SetDefaultValue = Units.Length.From.Inches(1.76 * (Me.Pbolt.Pounds * RadialDist.Inches / (BoltArc.Inches * Me.Hg.Inches * Me.FbShell.PSI)) ^ (2 / 3) * (Me.Dstk.Inches / 2) ^ (1 / 3))}

            Case Else
                Return Nothing

        End Select

        With OutputPre
            .AddBlank()
            .AddLine("Shell Local Stress: ('Process Equipment Design' by Brownell & Young)", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            .Add(New IOutput() {RadialDist, BoltArc, Me.FbShell})
        End With

        With OutputPost
            ' The local unity ratio compares the required thickness with the actual stack wall;
            ' for example, ts = 0.30 in and Tstk = 0.375 in give 0.800.
            .Add(Html.Subscript("UR", "local"), $"Unity Ratio {LocalThk}/{Me.Tstk}", LocalThk.Inches / Me.Tstk.Inches, "ENGLISH", PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With

        ' The explanation lines and the unity ratio ride on the returned Length, so whoever adds
        ' it to an output collection prints the whole block around the value.
        LocalThk.OutputPre = OutputPre
        LocalThk.OutputPost = OutputPost

        Return LocalThk

    End Function

    ''' <summary>
    ''' Finds the governing strength of the weld between each bolt's plate and the shell: the weld
    ''' metal, base-metal yield and base-metal rupture are each checked, and the smallest wins. The
    ''' ASD branch divides by its factors and the LRFD branch multiplies. The result carries its own
    ''' report and its unity ratio against Pbolt.
    ''' </summary>
    Public Function WeldStrength() As Units.Force

        Dim OutputPre As New ClsOutput_Collection
        Dim OutputPost As New ClsOutput_Collection
        Dim WeldLen As Units.Length = Me.WeldLength
        Dim WeldLenTotal As Units.Length
        Dim WeldArea, BaseArea As Units.Area
        Dim NominalStress As Units.Stress
        Dim WeldRes, YieldRes, RuptureRes, MinRes As Units.Force
        Dim UnityRatio As Double

        ' Each bolt is counted as having two weld runs of WeldLength, so a 4 in weld gives Lw = 8
        ' in.
        WeldLenTotal = New Units.Length(Me, Html.Subscript("L", "w"), $"Weld Length per Bolt: 2•{WeldLen.Parameter}", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
            .SetDefaultValue = Units.Length.From.Inches(2 * WeldLen.Inches)}

        ' The effective weld area is the length times the weld size Fw divided by 1.414; for
        ' example, 8 in × 0.25 in / 1.414 = 1.414 in².
        WeldArea = New Units.Area(Me, Html.Subscript("A", "w"), $"Weld Area per Bolt: {WeldLenTotal}•{Me.Fw}/1.414", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
            .SetDefaultValue = Units.Area.From.SquareInches(WeldLenTotal.Inches * Me.Fw.Inches / 1.414)}

        ' The base-metal area uses the stack thickness over the same weld length, for example
        ' 0.375 × 8 = 3 in².
        BaseArea = New Units.Area(Me, Html.Subscript("A", "bm"), $"Area of Base Metal (Assumes {Me.Tstk} is thinnest): {Me.Tstk}•{WeldLenTotal}", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
            .SetDefaultValue = Units.Area.From.SquareInches(Me.Tstk.Inches * WeldLenTotal.Inches)}

        NominalStress = New Units.Stress(Me, Html.Subscript("F", "nw"), $"Nominal Stress of Weld Material: 0.6•{Me.Fuw}", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
            .SetDefaultValue = Units.Stress.From.PSI(0.6 * Me.Fuw.PSI),
            .SetDefaultMetric = "KPa"}

        WeldRes = New Units.Force
        YieldRes = New Units.Force
        RuptureRes = New Units.Force

        If Me.ASD Then

            ' Worked ASD case with Fuw = 70,000 psi: Fnw = 42,000 psi, so Rnw = 42,000 × 1.414 / 2
            ' ≈ 29,700 lb.
            WeldRes = New Units.Force(Me, Html.Subscript("R", "nw"), $"Allowable Weld Strength (ASD):  {NominalStress}•{WeldArea}/2 [Eqn J2-2]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(NominalStress.PSI * WeldArea.SquareInches / 2)}

            ' With FyShell = 36,000 psi and Abm = 3 in², the ASD yield strength is 0.6 × 36,000 ×
            ' 3 / 1.5 = 43,200 lb.
            YieldRes = New Units.Force(Me, Html.Subscript("R", "npy"), $"Allowable Base Metal Strength (ASD): 0.6•{Me.FyShell}•{BaseArea}/1.5 [Eqn J4-3]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(0.6 * Me.FyShell.PSI * BaseArea.SquareInches / 1.5)}

            ' With FuShell = 58,000 psi, the ASD rupture strength is 0.6 × 58,000 × 3 / 2 = 52,200
            ' lb, so in this example the weld metal governs.
            RuptureRes = New Units.Force(Me, Html.Subscript("R", "npr"), $"Allowable Base Rupture (ASD):  0.6•{Me.FuShell}•{BaseArea}/2 [Eqn J4-5]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(0.6 * Me.FuShell.PSI * BaseArea.SquareInches / 2)}

        Else

            WeldRes = New Units.Force(Me, Html.Subscript("R", "nw"), $"Design Weld Strength (LRFD): {NominalStress}•{WeldArea}•0.75 [Eqn J2-2]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(NominalStress * WeldArea.SquareInches * 0.75)}

            YieldRes = New Units.Force(Me, Html.Subscript("R", "npy"), $"Design Base Metal Strength (LRFD): 0.6•{Me.FyShell}•{BaseArea} [Eqn J4-3]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(0.6 * Me.FyShell.PSI * BaseArea.SquareInches * 1.0#)}

            RuptureRes = New Units.Force(Me, Html.Subscript("R", "npr"), $"Design Base Rupture (LRFD):  0.6•{Me.FuShell}•{BaseArea}•0.75 [Eqn J4-5]", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
                .SetDefaultValue = Units.Force.From.Pounds(0.6 * Me.FuShell.PSI * BaseArea.SquareInches * 0.75)}

        End If

        ' The governing strength is the smallest of the three resistances, using their Value in
        ' the units of each Force.
        MinRes = New Units.Force(Me, Html.Subscript("P", "nw"), $"Minimum of {WeldRes}, {YieldRes}, and {RuptureRes}", Nothing, PublicConst.Sign.Signed, "WeldStrength") With {
            .SetDefaultValue = Units.Force.From.Pounds({WeldRes.Value, YieldRes.Value, RuptureRes.Value}.Min)}

        With OutputPre
            .AddLine("Weld Stress: (Per AISC 15th ed)", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            .Add(New IOutput() {WeldLen, WeldArea, WeldLenTotal, BaseArea, NominalStress, WeldRes, YieldRes, RuptureRes})
        End With

        ' The weld unity ratio is the bolt tension over the governing strength; 20,000 lb against
        ' 29,700 lb gives 0.673.
        UnityRatio = Me.Pbolt.Pounds / MinRes

        With OutputPost
            .Add(Html.Subscript("UR", "weld"), Html.Subscript("Unity Ratio:  P", "bolt") & $"/{MinRes}", UnityRatio, "ENGLISH", PublicUnits.Unit.Unity.Places3)
            .AddBlank()
        End With

        MinRes.OutputPre = OutputPre
        MinRes.OutputPost = OutputPost

        Return MinRes

    End Function

    ''' <summary>
    ''' Checks the anchor-bolt spacing, only on a concrete foundation; for any other support it
    ''' returns Nothing. The spacing is measured as the chord between neighbouring bolts on the bolt
    ''' circle, expressed in bolt diameters.
    ''' </summary>
    Private Function BoltSpacing() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        If Me.SupportType = "Concrete Foundation" Then

            Dim Theta As Units.Angular
            Dim SpacingRatio, UR As Double

            Theta = New Units.Angular(Me, "θ", $"Angle between bolts:  360/{Me.Nbolt}", Nothing, PublicConst.Sign.Signed, "BoltSpacing") With {
                .SetDefaultValue = Units.Angular.From.Radians(2 * Math.PI / Me.Nbolt.All)}

            ' Chord = Dbc·sin(θ/2); for example, Nbolt = 8, Dbc = 30 in and Dbolt = 1 in give θ =
            ' 0.785 rad, so the chord is 30 × 0.383 ≈ 11.48 bolt diameters.
            SpacingRatio = 2 * (Me.Dbc.Inches / 2) * Math.Sin(Theta.Radians / 2) / Me.Dbolt.Inches
            ' The ratio is the required minimum over the actual spacing, so a required spacing of
            ' 4 diameters against 11.48 gives UR ≈ 0.348, and values above 1 mean the bolts are
            ' too close.
            UR = Me.Concrete.Spacing / SpacingRatio

            ' The spacing ratio enters the worst-case list only when WorstCases is set and the
            ' current load case is already the worst one recorded for "Bottom Plate", so it
            ' follows that case and not every case.
            If Me.WorstCases IsNot Nothing AndAlso Me.WorstCases.FindWorst_LoadNum("Bottom Plate") = Me.LoadNum Then Me.WorstCases.AddRatio("Bolt Spacing", UR, 1, Me.LoadNum, Me.Config.IsHot, Me.Config.Corroded, CInt(Me.Config.Direction), 0, False, "", Nothing, Nothing)

            With Output
                .AddLine("Anchor Bolt Spacing:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
                .Add(Theta)
                ' The actual and minimum spacings are shown as text, "ratio•bolt diameter", so
                ' they are added as string units and not as lengths.
                Dim ActualText As String = PublicUnits.Unit.None.Places3.SendStrToForm(SpacingRatio, GlobalVars.UnitsGlobal, False, False, "", False) & $"•{Me.Dbolt}"
                .Add("Actual", Html.Subscript($"Actual Spacing: 2•({Me.Dbc}/2)•Sin({Theta}/2)/D", "b"), ActualText, "ENGLISH", PublicUnits.Unit.String)
                Dim MinimumText As String = PublicUnits.Unit.None.Places3.SendStrToForm(Me.Concrete.Spacing, GlobalVars.UnitsGlobal, False, False, "", False) & $"•{Me.Dbolt}"
                .Add("Minimum", "Minimum required spacing ", MinimumText, "ENGLISH", PublicUnits.Unit.String)
                .Add(Html.Subscript("UR", "anchor"), "Minimum / Actual", Me.Concrete.Spacing / SpacingRatio, "ENGLISH", PublicUnits.Unit.Unity.Places3)
                .AddBlank()
            End With

            Return Output

        Else

            Return Nothing

        End If

    End Function

#End Region

#Region " Properties "
    Public Property StraddleCenterlines As Units.Boolean

    Private ReadOnly Property MyRiser As Object
        Get
            Dim t As Type = Me.Parent.GetType
            Dim mtch = (Me.Parent Is Riser)
            Return Riser
        End Get
    End Property

#End Region

    ''' <summary>
    ''' True only when the stack's vortex device is "Damping Pad" and the riser's pad has a positive
    ''' washer or pad thickness. If StackSys or DampCriteria is Nothing, the string comparison is
    ''' false and AndAlso never reaches Riser.
    ''' </summary>
    Private Function IsDampPad() As Boolean
        Dim ThisRiser = Me.MyRiser

        Return GlobalValretroStack.StackSys?.DampCriteria?.Vortex_Device = "Damping Pad" _
                AndAlso (Riser.DampPad.Wash_Thk > 0 Or Riser.DampPad.Pad_Thk > 0)
    End Function

    ''' <summary>
    ''' A washer is counted only on top of a damping pad that already qualifies, and only when its
    ''' own thickness is positive.
    ''' </summary>
    Private Function IsDampWasher() As Boolean
        Return Me.IsDampPad = True AndAlso Riser.DampPad.Wash_Thk > 0
    End Function

#Region " Weight "


    ''' <summary>
    ''' The stack weight interface receives a single "Dead" case built by WeightDetails; TOCLevel
    ''' only sets where the weight table sits in the report contents.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights

        Dim w_D = Me.WeightDetails(TOCLevel)

        Return New Dictionary(Of String, WeightDetails) From {
           {"Dead", w_D}
        }

    End Function

    ''' <summary>
    ''' Adds up the part weights in pounds from inch dimensions, converted to cubic feet by dividing
    ''' by 1728 and then multiplied by Density. The COG is each weight's moment about the plate's
    ''' bottom face, summed and then divided by the total weight.
    ''' </summary>
    Private Function WeightDetails(TOCLevel As Integer) As WeightDetails
        'Returns the Weight in MJL

        Try

            ' w starts with zero weight and zero COG; during the Select, COG holds the running sum
            ' of weight × lever arm, and it only becomes a position after the division further
            ' down.
            Dim w As New WeightDetails("Dead", Me.Header, 0.0#, 0.0#, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)

            Dim WeightColumn As New List(Of Object)
            Dim COGColumn As New List(Of Object)
            Dim NameColumn As New List(Of String)

            Dim Wm, Wt, Wg, Wp As Double 'Material weights 
            Dim Wtop As Double 'Weight of tank seal or tank roof
            Dim LeverArm As Double 'lever arms are measured from bottom of X-section 
            Dim IsDampZero As Boolean

            Select Case Me.BaseplateType

                Case "Single Baseplate", "Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"


                    '======================================================
                    '==  Base Plate Weights
                    '======================================================

                    'Base Plate Material weight (cubic inches to cubic feet)
                    Wm = PublicUnits.Pi / 4 * (OD.Inches.Value ^ 2 - ID.Inches.Value ^ 2) * Tb.Inches.Value * (1 / 1728) * Density
                    ' Only the continuous chair has a full top ring, an annulus from the stack
                    ' diameter out to OD of thickness TT; the other types get no top-plate weight.
                    Wt = If(Me.BaseplateType = "Chair Continuous Plate", PublicUnits.Pi / 4 * (OD.Inches.Value ^ 2 - Dstk.Inches ^ 2) * TT.Inches.Value * (1 / 1728) * Density, 0)


                    'Gusset Material weight
                    If (Me.BaseplateType = "Chair Segmented Plate") Or (Me.BaseplateType = "Chair Continuous Plate") Or (Me.BaseplateType = "Single Baseplate with Gussets") Then
                        ' One gusset is taken as a rectangle of the radial width (OD - Dstk)/2 by
                        ' the clear height between the plates by Tg; for example, (36 - 24)/2 = 6
                        ' in, Hg = 12 in and Tb = TT = 1 in give 6 × 10 × Tg.
                        Wg = (OD.Inches - Dstk.Inches) / 2 * (Hg.Inches - Tb.Inches - TT.Inches) * Tg.Inches * (1 / 1728) * Density

                        ' The gusset count is NumGusset at each bolt, so 8 bolts with 2 gussets
                        ' each multiply the single gusset by 16.
                        Wg = Wg * Nbolt.All * NumGusset
                    Else : Wg = 0
                    End If


                    '======================================================
                    '== Weight of tank roof, tank seal, or damping pad 
                    '======================================================

                    'Tank Roof, Tank Seal, or Damping Pad
                    If Washer.WasherType <> "None" AndAlso Pw > 0 AndAlso Pl > 0 AndAlso Pt > 0 Then
                        'Nearest pad weight by assuming volume of rectangle minus hole for riser
                        Wp = (Pw * Pl - (PublicUnits.Pi / 4 * Pdh ^ 2)) * Pt * (1 / 1728) * 490.0# * Nbolt.All
                        IsDampZero = False
                    Else : Wp = 0 : Wtop = 0
                    End If

                    'Damp Pad
                    IsDampZero = False
                    Dim Wdp As Double = 0.0#
                    Dim Wdw = 0.0#

                    '======================================================
                    '== Individual Component Element Reports
                    '======================================================

                    'Bottom Plate
                    NameColumn.Add("Bottom Plate")
                    ' Lever arms are in feet: Tb inches / 24 is half the plate thickness, so a 1
                    ' in bottom plate centres at 0.0417 ft.
                    LeverArm = (Tb.Inches.Value / 24)
                    COGColumn.Add(LeverArm)
                    WeightColumn.Add(Wm)
                    w.COG += Wm * LeverArm

                    'Top Plate
                    NameColumn.Add("Top Plate")
                    ' The top plate's centre sits half its thickness below the gusset height Hg,
                    ' measured from the bottom face.
                    LeverArm = Hg.Feet - ((TT.Inches.Value / 24))
                    COGColumn.Add(LeverArm)
                    WeightColumn.Add(Wt)
                    w.COG += Wt * LeverArm

                    'Gussets
                    NameColumn.Add("Gussets")
                    ' The gusset centre is midway up the clear height, above the bottom plate,
                    ' converted to feet; Hg = 12 in and Tb = TT = 1 in give (10/2 + 1)/12 = 0.5
                    ' ft.
                    LeverArm = ((Hg.Inches - Tb.Inches - TT.Inches) / 2 + Tb.Inches) / 12
                    WeightColumn.Add(Wg)
                    COGColumn.Add(LeverArm)
                    w.COG += Wg * LeverArm

                    'Tank Roof, Tank Seal, or Damping Pad
                    If Washer.WasherType <> "None" AndAlso Wp > 0 Then
                        NameColumn.Add("Washers")
                        LeverArm = ((Hg.Inches.Value - Tb.Inches.Value - TT.Inches.Value) / 2 + Tb.Inches.Value) / 12
                        WeightColumn.Add(Wp)
                        COGColumn.Add(LeverArm)

                        w.COG += Wp * LeverArm
                    End If

                    Dim IsAddWt As Boolean = False


                    '======================================================
                    '== Weight Summary (Sum & divide COG by weight)
                    '======================================================

                    w.Weight = Wm + Wt + Wg + Wp + Wdp + Wtop
                    ' This turns the summed moments into the COG elevation; for example, 300 lb at
                    ' 0.04 ft and 100 lb at 0.5 ft give (12 + 50)/400 = 0.155 ft.
                    w.COG /= w.Weight



                Case Else 'Other baseplate type

                    ' Any baseplate type not listed contributes no weight and has no table; it
                    ' returns early, so no joint load is added either.
                    w.Weight = 0
                    w.COG = 0
                    w.WeightTable = Nothing

                    Return w

            End Select

            '======================================================
            '== Weight Table
            '======================================================

            'Accumulations
            NameColumn.Add("Total")
            ' The "Total" row repeats the summed weight and the final COG, so the table's last
            ' line matches w.
            WeightColumn.Add(w.Weight)
            COGColumn.Add(w.COG)

            If Me.Hg.Inches.Value > 0 Then

                ' The whole dead weight goes in as a single joint load named "Baseplate" at
                ' position 0.
                w.MemberJointLoads.AddJointLd("Baseplate", 0, w.Weight, "Dead", w.Weight, "Baseplate", True)

            Else

                w.MemberJointLoads.AddJointLd("Baseplate", 0, w.Weight, "Dead", w.Weight, "Baseplate", True)

            End If


            ' The three columns line up by index with NameColumn, COGColumn and WeightColumn, so
            ' any new part must be added to all three lists in the same order.
            Dim WeightTable = New Reports.Add.ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Baseplate [{"Dead"}]", Nothing, "", True, True, True)
            WeightTable.Cols.AddStrings(NameColumn, "Description", "", System.Windows.HorizontalAlignment.Center)
            WeightTable.Cols.AddCol("Elevation", "COG", PublicUnits.Unit.Elevation.Places3, 2, 1, COGColumn)
            WeightTable.Cols.AddCol("Weight", "", PublicUnits.Unit.Weight.Lb_Kg.Places0, 2, 1, WeightColumn)
            w.WeightTable.Add(WeightTable.Output(Nothing, True))

            Return w

        Catch ex As Exception
            ' Rethrows without wrapping, which keeps the original exception and stack trace for
            ' the caller.
            Throw
        End Try

    End Function


#End Region

#Region " Calculation "

    ''' <summary>
    ''' Runs one load case and returns the full report; _Result comes back through ByRef. Validation
    ''' is switched off around the run and switched back on at the end, so an exception partway
    ''' through leaves it off.
    ''' </summary>
    Protected Overrides Function Calculation(ByRef _WorstCase As ClsWorstCase_Collection, ByRef _Result As String) As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        Me.DisableValidation = True
        ' Every later step records its ratios into this collection, so it has to be set before any
        ' check runs.
        Me.WorstCases = _WorstCase


        '=======================================================
        '== Images
        '=======================================================

        Select Case Me.BaseplateType
            Case "Single Baseplate"
                Output.AddImage("Single0GusHorz", 350, System.Windows.HorizontalAlignment.Center)
            Case "Chair Continuous Plate"
                ' Chair and gusseted sketches exist only for one or two gussets; any other count
                ' adds no image.
                If Me.NumGusset = 1 Then
                    Output.AddImage("ChairCont1GusHorz", 350, System.Windows.HorizontalAlignment.Center)
                ElseIf Me.NumGusset = 2 Then
                    Output.AddImage("ChairCont2GusHorz", 350, System.Windows.HorizontalAlignment.Center)
                End If
            Case "Single Baseplate with Gussets"
                If Me.NumGusset = 1 Then
                    Output.AddImage("Single1GusHorz", 350, System.Windows.HorizontalAlignment.Center)
                ElseIf Me.NumGusset = 2 Then
                    Output.AddImage("Single2GusHorz", 350, System.Windows.HorizontalAlignment.Center)
                End If
            Case "Chair Segmented Plate"
                Output.AddImage("ChairSegHorz", 350, System.Windows.HorizontalAlignment.Center)
            Case Else

        End Select

        '=======================================================
        '== Initial Properties 
        '==   InputEchoFull and Loading Tables
        '=======================================================

        Output.Add(Me.InputEchoFull(1, "", "", True))
        ' Pbolt and FcMax are fixed here, ahead of the shear and component checks, since those
        ' read the bolt load and bearing stress this call sets.
        Output.Add(Me.InputEchoMatlProperties)

        '=======================================================
        '== Calculate and save max values to the Global Max Table 
        '=======================================================

        Output.Add(Me.Calculation_PboltFcMax)

        ' ShearResistance can return Nothing; then no shear block and no blank line are added.
        Dim UR_Shear As Units.Unity = Me.ShearResistance
        If Not UR_Shear Is Nothing Then
            Output.Add(UR_Shear)
            Output.AddBlank()
        End If

        '=======================================================
        '== Calculation of Parameters. 
        '==   (calls all the individual methods)
        '=======================================================

        Select Case Me.BaseplateType
            ' An unlisted baseplate type adds no component checks, but the bolt spacing and the
            ' maxima below still run.
            Case "Single Baseplate"
                Output.Add(Me.Calculation_Single)
            Case "Single Baseplate with Gussets"
                Output.Add(Me.Calculation_SingleGus)
            Case "Chair Continuous Plate", "Chair Segmented Plate"
                Output.Add(Me.Calculation_Chair)
        End Select

        If Me.SupportType = "Concrete Foundation" Then
            Output.Add(Me.BoltSpacing)
        End If

        '=======================================================
        '== Save maximum values to the Global Max Table 
        '=======================================================

        If Me.Pbolt.Pounds > Max_Tension Then Max_Tension = Me.Pbolt.Pounds
        ' These three running maxima are updated after every load case, so after all cases they
        ' hold the largest bolt tension, bearing stress and shear seen.
        If Me.FcMax.PSI > Max_Comp_Stress Then Max_Comp_Stress = Me.FcMax.PSI
        If Me.Sbp.Pounds > Max_Shear Then Max_Shear = Me.Sbp.Pounds

        '=======================================================
        '== Result Collection.All Pass, Pass-Warn-Fail.
        '=======================================================

        _Result = Me.Result

        Me.DisableValidation = False

        Return Output.With

    End Function


    ''' <summary>
    ''' Sets Pbolt and FcMax, then reports the bearing stress check (concrete only) and the bolt
    ''' tension check. The solver's values are used only for a concrete foundation with the
    ''' "Brownell &amp; Young" basis and only when the solver converges; every other path falls back
    ''' to the _STS values.
    ''' </summary>
    Private Function Calculation_PboltFcMax() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        Dim IsSolverBY As Boolean = False

        If Me.SupportType = "Concrete Foundation" AndAlso Me.BasisTension = "Brownell & Young" Then

            Me.Pbolt = Me.SolverBY.Pbolt
            ' Pbolt is taken from the solver first, but if the solver did not converge the flag is
            ' set and the block below replaces both Pbolt and FcMax.
            If Not SolverBY.IsConverged Then IsSolverBY = True Else Me.FcMax = Me.SolverBY.FcMax

            Output.Add(SolverBY.Calculations)

        Else

            IsSolverBY = True

        End If

        If IsSolverBY Then

            Me.Pbolt = Me.Pbolt_STS
            Me.FcMax = Me.FcMax_STS

        End If

        If Me.SupportType = "Concrete Foundation" Then
            Output.AddLine("Concrete Compressive Stress:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Else
            Output.AddLine("Baseplate Compressive Stress:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        End If

        If Me.SupportType = "Concrete Foundation" Then
            ' The concrete ratio is FcMax / Fcallow; 400 psi against 1,000 psi gives 0.400, and
            ' the same pair is recorded as a maximum stress in WorstCases.
            Output.Add(New IOutput() {Me.FcMax, Me.Fcallow})
            Output.Add(Html.Subscript("UR", "conc"), $"Unity Ratio Concrete Compressive Stress: {Me.FcMax}/{Me.Fcallow}",
                       Me.FcMax.PSI / Me.Fcallow.PSI, PublicUnits.Unit.Unity.Places3)
            Output.AddBlank()
            ' Concrete stress is recorded against the allowable stress Fcallow.
            WorstCases.AddMaxStress("Concrete Compressive Stress", Me.FcMax.PSI, Me.Fcallow.PSI, PublicUnits.Unit.Stress.Psi_KPa, Me.LoadNum, Me.Config.IsHot, Me.Config.Corroded, Convert.ToInt32(Me.Config.Direction), True, Me.LoadDesc, Nothing, Nothing)
        End If

        Output.AddLine("Bolt Loading:", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Output.Add(New IOutput() {Me.Pbolt, PublicConst.Blank, Me.Pallow})
        ' The bolt tension ratio is Pbolt / Pallow; for example, 20,000 lb against 25,000 lb gives
        ' 0.800.
        Output.Add(Html.Subscript("UR", "bolt"), $"Unity Ratio for Bolt Tension: {Me.Pbolt}/{Me.Pallow}",
                   Me.Pbolt.Pounds / Me.Pallow.Pounds, PublicUnits.Unit.Unity.Places3)
        Output.AddBlank()
        WorstCases.AddMaxForce("Bolt Tension", Me.Pbolt.Pounds, Me.Pallow.Pounds, PublicUnits.Unit.Force.Lb_N, Me.LoadNum, Me.Config.IsHot, Me.Config.Corroded, CInt(Me.Config.Direction), Me.LoadDesc)


        Return Output.With

    End Function

    ''' <summary>
    ''' A single plate without gussets is checked for bottom-plate thickness and weld strength only.
    ''' </summary>
    Private Function Calculation_Single() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection

        Dim v As Double
        Dim Value As Double


        'Bottom Plate
        v = Me.BottomPlate(Nothing, Nothing, Nothing).Inches / Tb.Inches
        Output.Add(Me.BottomPlate(Nothing, Nothing, Nothing))
        WorstCases.AddMaxStress("Bottom Plate", v, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        'Weld
        Dim P As Units.Force = Me.WeldStrength
        ' The weld ratio repeats the unity ratio that WeldStrength shows in its own report, so
        ' WorstCases and the report agree.
        Value = Me.Pbolt.Pounds / P.Pounds
        Output.Add(P)
        WorstCases.AddMaxStress("Weld", Value, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        Return Output.With

    End Function

    ''' <summary>
    ''' Adds gusset and local shell checks to the single-plate checks; here the bottom plate's own
    ''' Output(Nothing, True) is added rather than the value.
    ''' </summary>
    Private Function Calculation_SingleGus() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection
        Dim v As Double
        Dim Value As Double


        'Bottom Plate
        v = Me.BottomPlate(Nothing, Nothing, Nothing).Inches / Tb.Inches
        Output.Add(Me.BottomPlate(Nothing, Nothing, Nothing).Output(Nothing, True))

        WorstCases.AddMaxStress("Bottom Plate", v, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        Output.Add(Me.Gussets(Nothing, Nothing, Nothing))
        Output.Add(Me.Local(Nothing, Nothing, Nothing))
        ' The local check is recorded as a minimum dimension: the actual Tstk must be no less than
        ' the required thickness that Local returns.
        WorstCases.AddMinDim("Local Stress", Tstk.Inches, Me.Local(Nothing, Nothing, Nothing).Inches, PublicUnits.Unit.Length.In_mm, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        'Weld
        Dim P As Units.Force = Me.WeldStrength
        Value = Me.Pbolt.Pounds / P.Pounds
        Output.Add(P)
        WorstCases.AddMaxStress("Weld", Value, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        Return Output.With

    End Function

    ''' <summary>
    ''' Chair types run the full set of checks: bottom plate, top plate against TT, gussets, local
    ''' shell thickness, then weld.
    ''' </summary>
    Private Function Calculation_Chair() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection
        Dim v As Double
        Dim Value As Double

        'Bottom Plate
        v = Me.BottomPlate(Nothing, Nothing, Nothing).Inches / Tb.Inches
        Output.Add(Me.BottomPlate(Nothing, Nothing, Nothing))
        WorstCases.AddMaxStress("Bottom Plate", v, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        'Top Plate
        Dim TopPlateThk As Units.Length = Me.TopPlate(Nothing, Nothing)
        ' The top-plate ratio is required over actual TT, limit 1, just as for the bottom plate.
        v = TopPlateThk.Inches / TT.Inches
        Output.Add(TopPlateThk)
        WorstCases.AddMaxStress("Top Plate", v, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        Output.Add(Me.Gussets(Nothing, Nothing, Nothing))

        Output.Add(Me.Local(Nothing, Nothing, Nothing))
        WorstCases.AddMinDim("Local", Tstk.Inches, Me.Local(Nothing, Nothing, Nothing).Inches, PublicUnits.Unit.Length.In_mm, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)

        'Weld
        Dim P As Units.Force = Me.WeldStrength
        Value = Me.Pbolt / P.Pounds
        Output.Add(P)
        WorstCases.AddMaxStress("Weld", Value, 1, PublicUnits.Unit.None.Places2, Me.LoadNum, Me.IsHot, Me.IsCorroded, Me.Dir, True, Me.LoadDesc, Nothing, Nothing)


        Return Output.With

    End Function


#End Region

#Region " Eyeshot "

    ''' <summary>
    ''' Builds the stack stub drawn with the baseplate, or an empty list when LocalModel is off or
    ''' DisplayStack is false.
    ''' </summary>
    Public Function DrawSmallSectionStack(DisplayStack As Boolean) As devDept.Eyeshot.EntityList

        Dim EL_Base As New devDept.Eyeshot.EntityList()
        If Not LocalModel Then Return EL_Base

        ' The stub length in feet is twice the gusset height, or 1 ft with no gussets, and never
        ' less than a third of the stack diameter; Hg = 12 in and Dstk = 9 ft give max(2, 2.97) =
        ' 2.97 ft.
        Dim L As Double = If(Me.Hg.Inches.Value > 0, 2 * Hg.Feet, 1.0#)
        L = Math.Max(L, (Me.Dstk.Feet) * 0.33)

        If DisplayStack Then

            'Stack Cone
            Dim Stack As devDept.Eyeshot.Entities.Entity = Eyeshot_Methods.DrawCone(Me.Dstk.Feet, Me.Dstk.Feet, Me.Tstk.Feet, L, 0, 0, 0)
            EL_Base.Add(Stack, "Stack")

        End If

        Return EL_Base

    End Function


#End Region

End Class
