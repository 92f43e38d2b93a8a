' Holds a riser's refractory and insulation linings as elevation ranges and turns them into
' weights, dead loads and report tables. In WeightDetails, non-floor linings are spread as uniform
' loads over the riser weight elements they span, floor linings become one point load, and linings
' found at the mid-height of each nozzle or breach add a point load for that opening. Every row
' feeds a set of parallel table lists, a running weight and a weight-times-elevation sum that is
' divided by the total at the end to give the centre of gravity. The riser elements, nozzles and
' breaches are read through Riser() on each use. InputEcho reports the entered values, List_Elev
' supplies the elevations the linings occupy, and WeightDetails also marks each spanned riser
' element as lined or not.
Imports ZalsaDex.Reports
Imports ZalsaDex.Reports.Add

''' <summary>
''' Collection of ClsRefractory items, each a lining range or a floor, placed on the stack with a
''' uniform attachment load type.
''' </summary>
<Serializable>
Public Class ClsRefractory_Collection
    Inherits StackAttachRangeDoubleCollection(Of ClsRefractory)
    Implements IUserInputs, IInputEcho

    ''' <summary>
    ''' These three properties go back to Riser() on each read and yield Nothing through ?. when
    ''' Riser() returns Nothing.
    ''' </summary>
    Private ReadOnly Property RisElemsWt As ClsRisElem_Collection
        Get
            Return Riser()?.RisElemsWt
        End Get
    End Property
    Private ReadOnly Property BreachCol As ClsBreach_Collection
        Get
            Return Riser()?.BreachCol
        End Get
    End Property
    Private ReadOnly Property NozzleCol As ClsNozzle_Collection
        Get
            Return Riser()?.NozzleCol
        End Get
    End Property

#Region "CopyClone"
    ''' <summary>
    ''' Defaults runs after the base constructor, so its values replace any that the base sets for
    ''' the same properties.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Defaults()
    End Sub
    Private Sub Defaults()
        Header = "Refractory"
        StackAttachLoadType = "Uniform" '๐Ÿ“–PDF p33, Non-inclusive attachment topography_Uniform Wind p48"Uniform" (does not participate in topog effects)
        EditWindowWidth = 1000
        EditWindowHeight = 500
        FileIOKey = "_Refractory_"
    End Sub
#End Region 'CopyClone

#Region "Methods"
    ''' <summary>
    ''' Runs the shared overlap check on the lining ranges, then raises change notices so anything
    ''' bound to SaveEnabled and SaveToolTips reads them again after the check.
    ''' </summary>
    Public Overrides Sub Validate()
        ElevationHelper.ValidateElevationsOverlap(Me, "refractory")
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub
#End Region 'Methods

#Region "Helper Functions"
    ''' <summary>
    ''' Returns clones of the non-floor linings whose range holds elev, with the top end inclusive
    ''' and the bottom end exclusive. Floor items are never returned.
    ''' </summary>
    Private Function Find_Refrac(elev As Double) As ClsRefractory_Collection
        Find_Refrac = New ClsRefractory_Collection
        For Each refrac In Me
            If Not refrac.IsFloor Then
                ' A value within ElevMatch of an end is snapped onto that end. Example: for a
                ' lining running from 10 to 20, an elev of 9.9999 that matches 10 becomes 10 and
                ' is excluded because 10 > 10 fails, so a joint elevation falls to the lining
                ' below it. Since elev itself is reassigned, a snap carries into the checks on
                ' later items.
                If ElevMatch(elev, refrac.TopElev) Then elev = refrac.TopElev
                If ElevMatch(elev, refrac.ElevBot) Then elev = refrac.ElevBot
                If elev <= refrac.TopElev And elev > refrac.ElevBot Then _
                            Find_Refrac.Add(refrac.Clone)
            End If
        Next
    End Function
    ''' <summary>
    ''' Converts thickness in inches and density in pcf to weight per square foot, then compares it
    ''' with 16.66 psf. Example: 2 in at 100 pcf gives 2/12*100 = 16.67, which is lined; 1 in at 199
    ''' pcf gives 16.58, which is not.
    ''' </summary>
    Private Function IsLined(thkIn As Double, densPcf As Double) As Boolean
        Dim w_Psf As Double = thkIn / 12 * densPcf
        Return w_Psf > 16.66
    End Function
#End Region 'Helper Functions

#Region "Overrides"
    ''' <summary>
    ''' Builds the weight, COG, member and joint loads and the weight table, using four row sources:
    ''' non-floor linings, floor linings, nozzle linings and breach linings. Each source adds
    ''' exactly one entry to every tbl_ list and to Wt_lb per row, which keeps the table columns
    ''' aligned. Any new column must be fed in all four places and in the Total row.
    ''' </summary>
    Public Overrides Function WeightDetails(TOCLevel As Integer) As WeightDetails
        WeightDetails = New WeightDetails(LoadType, StackComponent, 0, 0, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)
        ' An empty collection returns zero weight and no table. Past this point Count is positive,
        ' so the RisElemsCount test always passes.
        If Count = 0 Then Exit Function

        Dim RisElemsCount As Integer = Me.Count
        If RisElemsCount > 0 Then
            Dim ODin, IDin As Single
            Dim VoidArea As Single
            Dim W_lb_ft As Single
            Dim Wt_Kip As Double
            Dim El_COG As Double

            'Table Data
            Dim tbl_ElevTop As New List(Of Object)
            Dim tbl_ElevBot As New List(Of Object)
            Dim tbl_ElevCog As New List(Of Object)
            Dim tbl_thkIn As New List(Of Object)
            Dim tbl_Dens_pcf As New List(Of Object)
            Dim tbl_OD_Ft As New List(Of Object)
            Dim tbl_ID_Ft As New List(Of Object)
            Dim tbl_W_lb_lf As New List(Of Object)
            Dim tbl_Name As New List(Of Object)
            Dim tbl_IsFloor As New List(Of Object)

            Dim Wt_lb As New List(Of Double)
            Dim tbl_LiningFactor As New List(Of Object)

            For Each refrac In Me
                Dim nozRefrac As ClsRefractory = refrac

                'Update refractory elevations to house
                If RiserHt.IsNotZero AndAlso refrac.TopElev > RiserHt Then refrac.TopElev = RiserHt
                ' Together with the line above, any top above RiserHt or within ElevMatch of it
                ' becomes exactly RiserHt, and a zero RiserHt turns this clamp off. Bottoms near
                ' zero become exactly 0, which the ElevMatch(..., 0) tests below depend on.
                If RiserHt.IsNotZero AndAlso ElevMatch(refrac.TopElev, RiserHt) Then refrac.TopElev = RiserHt
                If ElevMatch(refrac.ElevBot, 0) Then refrac.ElevBot = 0


                With refrac

                    If Not nozRefrac.IsFloor Then

                        ' A non-floor lining whose top is at or below 0 adds no rows and no
                        ' weight.
                        If nozRefrac.TopElev > 0 Then
                            Dim ElevUp As Integer 'Index of the elevation above top of centerline node
                            ElevUp = RisElemsWt.FindElevIndex(nozRefrac.TopElev)

                            Dim ElevDown As Integer 'Index of the elevation below top of centerline node
                            ' When the bottom sits at 0, the index found for it is used as is.
                            ' Otherwise one is subtracted, so the loop ends at the index just
                            ' before the bottom's own index.
                            If ElevMatch(nozRefrac.ElevBot, 0) Then '*** Bug when du1[0] is equal to 0 (must have added new node...)
                                ElevDown = RisElemsWt.FindElevIndex(nozRefrac.ElevBot)
                            Else
                                ElevDown = RisElemsWt.FindElevIndex(nozRefrac.ElevBot) - 1
                            End If
                            Dim i1 As Integer = ElevUp
                            Dim i2 As Integer = ElevDown
                            ' Raising i2 to i1 guarantees that at least one riser element is
                            ' processed even when the index lookups cross.
                            If i2 < i1 Then i2 = i1
                            For j = i1 To i2
                                ' With no riser weight elements, the function returns the weight
                                ' gathered so far, with no COG division and no table.
                                If RisElemsWt.Count = 0 Then Exit Function
                                Dim re As ClsRisElem = RisElemsWt(j)
                                ' re1 is the next element (j+1) for averaging the OD. When i2
                                ' reaches or passes the last index, re itself is used, which keeps
                                ' j+1 in range.
                                Dim re1 As ClsRisElem = If(i2 > RisElemsWt.Count - 1, re, If(i2 = RisElemsWt.Count - 1, RisElemsWt(j), RisElemsWt(j + 1)))
                                Dim OD1 As Double = re.OD
                                Dim OD2 As Double = re1.OD
                                Dim AvgOD As Double = (OD1 + OD2) / 2
                                Dim thke As Double = re.Thk
                                Dim Eltop As Double = re.Elevation
                                Dim ElBot As Double = RisElemsWt.ElBot(re)

                                'Assume IDin is equal to Id of shell; this is to account for thinning of vessel wall in corroded areas 
                                If nozRefrac.Location = "External" Then
                                    ' For an external lining, the lining sits outside the shell,
                                    ' so its inner face is the averaged shell OD in inches and its
                                    ' outer face adds twice the lining thickness.
                                    ODin = AvgOD * 12 + 2 * nozRefrac.Thickness
                                    IDin = AvgOD * 12
                                    VoidArea = 3.1415 / 4 * (ODin ^ 2 - IDin ^ 2)
                                Else
                                    ' For an internal lining, the lining's outer face is the
                                    ' shell's inside face (OD minus twice the wall thickness), and
                                    ' its inner face is a further two lining thicknesses in.
                                    ODin = AvgOD * 12 - 2 * thke
                                    IDin = AvgOD * 12 - 2 * thke - 2 * nozRefrac.Thickness
                                    VoidArea = 3.1415 / 4 * (ODin ^ 2 - IDin ^ 2)
                                End If
                                Dim lgth As Double = Eltop - ElBot
                                Dim LiningFactor As Single = If(nozRefrac.Location = "External", 1.8, 1) 'Kane's Pressure Vessel Handbook
                                tbl_LiningFactor.Add(LiningFactor)
                                'Calc Wt (two conditions - assume General only)
                                W_lb_ft = nozRefrac.Density * VoidArea / 144 * LiningFactor   'pcf * in2 * 1/(144 in2/ft2)
                                WeightDetails.Weight += W_lb_ft * lgth
                                ' (ODin-IDin)/2 equals the entered lining thickness in both
                                ' branches, so the lined flag depends only on thickness and
                                ' density, not on the lining factor.
                                re.Lined = IsLined((ODin - IDin) / 2, nozRefrac.Density)
                                El_COG = (Eltop + ElBot) / 2

                                'Add values to table
                                tbl_Name.Add(nozRefrac.Description)
                                tbl_ElevTop.Add(Eltop)
                                tbl_ElevBot.Add(ElBot)
                                tbl_ElevCog.Add(El_COG)
                                tbl_thkIn.Add(nozRefrac.Thickness)
                                tbl_Dens_pcf.Add(nozRefrac.Density)
                                tbl_W_lb_lf.Add(W_lb_ft)
                                tbl_OD_Ft.Add(ODin / 12)
                                tbl_ID_Ft.Add(IDin / 12)
                                tbl_IsFloor.Add("No")
                                Wt_lb.Add(W_lb_ft * lgth)
                                ' COG holds the sum of weight times elevation here, and it becomes
                                ' an elevation only after the division at the end.
                                WeightDetails.COG += W_lb_ft * lgth * El_COG
                                WeightDetails.MemberJointLoads.AddMembUni_lb_per_ft(nozRefrac.Description, Eltop, ElBot, W_lb_ft, "Dead", W_lb_ft, "Refractory", True)

                            Next j
                        End If
                    Else 'Refractory is Floor
                        'Weight of nozzle refractory needs to be removed from existing Shell weight 
                        'from top of refractory to the elevation of the TopOfShell + 1/2 riser thickness
                        'only do the weirdness if thickness and density are both > 0
                        If nozRefrac.Thickness > 0 And nozRefrac.Density > 0 Then

                            ' The floor lining uses the single riser element found from its bottom
                            ' elevation, with the same minus-one rule as the non-floor bottom
                            ' index.
                            Dim ElevUp As Integer 'Do we have bottom ellipse or dome ??? (ok for now)
                            If ElevMatch(nozRefrac.ElevBot, 0) Then
                                ElevUp = RisElemsWt.FindElevIndex(nozRefrac.ElevBot)
                            Else
                                ElevUp = RisElemsWt.FindElevIndex(nozRefrac.ElevBot) - 1
                            End If

                            Dim re As ClsRisElem = RisElemsWt(ElevUp)
                            Dim OD1 As Double = re.OD
                            Dim Thk As Double = re.Thk
                            Dim ElBot As Double = RisElemsWt.ElBot(re)

                            IDin = OD1 * 12 - 2 * Thk
                            ' The floor is a full disk filling the shell's inside diameter, so
                            ' there is no inner void.
                            VoidArea = 3.1415 / 4 * (IDin ^ 2)

                            ' Weight is density times plan area in ft² times thickness in ft.
                            ' Example: ID 119 in and 6 in at 130 pcf give 11121.7 in², which is
                            ' 77.23 ft², and 77.23*0.5*130 is about 5020.
                            Wt_Kip = nozRefrac.Density * (VoidArea / 144) * (nozRefrac.Thickness / 12)
                            WeightDetails.Weight += Wt_Kip
                            Dim cog_Elev As Double = nozRefrac.Elev_COG_Floor()
                            'Add values to table
                            tbl_Name.Add(nozRefrac.Description)
                            tbl_LiningFactor.Add(1)
                            tbl_ElevBot.Add(ElBot)
                            ' A floor row has no top, line weight or ID, so "N/A" text fills those
                            ' cells to keep every column the same length.
                            tbl_ElevTop.Add("N/A")
                            tbl_ElevCog.Add(cog_Elev)
                            tbl_thkIn.Add(nozRefrac.Thickness)
                            tbl_Dens_pcf.Add(nozRefrac.Density)
                            tbl_W_lb_lf.Add("N/A")
                            ' The OD column for a floor row carries the shell inside diameter that
                            ' the floor fills.
                            tbl_OD_Ft.Add(IDin / 12)
                            tbl_ID_Ft.Add("N/A")
                            tbl_IsFloor.Add("Yes")
                            Wt_lb.Add(Wt_Kip)
                            WeightDetails.COG += Wt_Kip * cog_Elev
                            WeightDetails.MemberJointLoads.AddJointLd(nozRefrac.Description, cog_Elev, Wt_Kip, "Dead", Wt_Kip, "Refractory", True)
                        End If
                    End If
                End With
                nozRefrac = Nothing
            Next

            Dim nozzleCoverRefrac As Boolean = False
            If NozzleCol IsNot Nothing Then
                If NozzleCol.Count > 0 Then
                    For Each nozzle In NozzleCol
                        ' Each nozzle takes the linings that hold its mid-height (ELtop+ELbot)/2,
                        ' found with the top-inclusive, bottom-exclusive rule of Find_Refrac.
                        Dim Ro As Double = (nozzle.ELtop + nozzle.ELbot) * 0.5
                        Dim Refs_ As ClsRefractory_Collection = Find_Refrac(Ro)

                        If Refs_.Count > 0 Then
                            nozzleCoverRefrac = True
                            For Each refrac In Refs_
                                Dim ODft, IDft As Double

                                Dim name As String = "Nozzle @ El " & Unit.Elevation.Flex3.SendStrToForm(nozzle.Elevation, True, False)

                                'ClsOpening calcs need the opening object
                                nozzle.SolveNozzleGeometry() 'ClsOpening Method

                                ' ODft and IDft start at zero and are used afterwards as lever
                                ' values, and only these two calls can give them other values.
                                Dim duct_Wt As Double = nozzle.Duct_Wt(refrac.Density, refrac.Thickness, ODft)
                                Dim holeWt As Double = nozzle.Hole_Wt(refrac.Density, refrac.Thickness, True, IDft)

                                ' The row weight is the lining inside the nozzle minus the lining
                                ' cut out for the hole, so it can be negative, as the table note
                                ' states.
                                Dim ductArea As Double = duct_Wt - holeWt
                                ' el_COG is the same variable as El_COG, since VB names ignore
                                ' case. It is the moment of the two parts divided by their net
                                ' weight.
                                el_COG = (ODft * duct_Wt - IDft * holeWt) / ductArea

                                'Add values to table
                                tbl_LiningFactor.Add(1)
                                tbl_Name.Add(name)
                                tbl_ElevTop.Add(el_COG)
                                tbl_ElevBot.Add(el_COG)
                                tbl_ElevCog.Add(el_COG)
                                tbl_thkIn.Add(refrac.Thickness)
                                tbl_Dens_pcf.Add(refrac.Density)

                                Dim W_lb_ft_ As Double = ductArea
                                tbl_W_lb_lf.Add(W_lb_ft_)
                                Wt_lb.Add(ductArea)

                                ' The nozzle's inside diameter in feet is Dact less two walls, and
                                ' the lining's inner diameter subtracts twice the thickness
                                ' converted from inches and is floored at 0. Example: 2.9 ft with
                                ' a 4 in lining gives 2.233 ft.
                                Dim ODin_ As Double = nozzle.Dact.Feet - nozzle.T.Feet * 2
                                Dim IDin_ As Double = ODin_ - 2 * refrac.Thickness / 12
                                If IDin_ < 0 Then IDin_ = 0
                                tbl_OD_Ft.Add(ODin_)
                                tbl_ID_Ft.Add(IDin_)
                                tbl_IsFloor.Add("No")

                                WeightDetails.Weight += ductArea
                                WeightDetails.COG += ductArea * el_COG

                                WeightDetails.MemberJointLoads.AddJointLd(name, IDft, ductArea, "Dead", ductArea, "Refractory", True)
                            Next
                        End If
                    Next
                End If
            End If

            Dim breachCoverRefrac As Boolean = False
            If BreachCol IsNot Nothing Then
                If BreachCol.Count > 0 Then
                    For Each breach In BreachCol
                        ' Breaches use the same mid-height lookup as nozzles, but with the Feet
                        ' values of their elevation fields.
                        Dim Ro As Double = (breach.Eltop.Feet + breach.Elbot.Feet) * 0.5
                        Dim Refs_ As ClsRefractory_Collection = Find_Refrac(Ro)

                        If Refs_.Count > 0 Then
                            breachCoverRefrac = True
                            For Each refrac In Refs_
                                Dim ODft, IDft As Double

                                Dim name As String = "Breach @ El " & Unit.Elevation.Flex3.SendStrToForm(breach.Elevation, True, False)

                                Dim duct_Wt As Double = breach.Duct_Wt(refrac.Density, refrac.Thickness, True, ODft)
                                Dim holeWt As Double = breach.Hole_Wt(refrac.Density, refrac.Thickness, True, IDft)
                                ' Unlike the nozzle case, the breach duct and hole weights are
                                ' added, and el_COG is their weighted average.
                                Dim Addth_Wt As Double = duct_Wt + holeWt
                                el_COG = (ODft * duct_Wt + IDft * holeWt) / Addth_Wt

                                'Add values to table
                                tbl_LiningFactor.Add(1)
                                tbl_Name.Add(name)
                                tbl_ElevTop.Add(el_COG)
                                tbl_ElevBot.Add(el_COG)
                                tbl_ElevCog.Add(el_COG)
                                tbl_thkIn.Add(refrac.Thickness)
                                tbl_Dens_pcf.Add(refrac.Density)
                                Dim w_lb_ft_ As Double = Addth_Wt
                                tbl_W_lb_lf.Add(w_lb_ft_)
                                Wt_lb.Add(Addth_Wt)

                                Dim ODin_ As Double = breach.Width.Feet - breach.Thickness.Feet * 2
                                ' AtLeast(0) applies the same floor at zero that the nozzle rows
                                ' get from the explicit If.
                                Dim IDin_ As Double = (ODin_ - 2 * refrac.Thickness / 12).AtLeast(0)
                                tbl_OD_Ft.Add(ODin_)
                                tbl_ID_Ft.Add(IDin_)
                                tbl_IsFloor.Add("No")

                                WeightDetails.Weight += Addth_Wt
                                WeightDetails.COG += Addth_Wt * el_COG

                                WeightDetails.MemberJointLoads.AddJointLd(name, IDft, Addth_Wt, "Dead", Addth_Wt, "Refractory", True)
                            Next
                        End If
                    Next
                End If
            End If

            ' This turns the moment sum into the centroid elevation. If no row added weight, this
            ' is 0/0 and COG becomes NaN.
            WeightDetails.COG /= WeightDetails.Weight
            ' This equals the Weight total, because every addition to Weight above was also added
            ' to Wt_lb.
            Dim weightSummation As Double = Wt_lb.Sum

            'Table Data
            tbl_Name.Add("Total")
            ' The Total row leaves all detail columns blank and fills only Weight, with the sum,
            ' and Elev COG, with the overall centroid.
            tbl_ElevTop.Add("")
            tbl_ElevBot.Add("")
            tbl_OD_Ft.Add("")
            tbl_ID_Ft.Add("")
            tbl_thkIn.Add("")
            tbl_Dens_pcf.Add("")
            tbl_W_lb_lf.Add("")
            tbl_IsFloor.Add("")
            tbl_LiningFactor.Add("")

            Wt_lb.Add(weightSummation)
            tbl_ElevCog.Add(WeightDetails.COG)

            'Write table
            Dim dtblWeight As New ClsTableData(Me, TOCLevel, $"{Riser().RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)

            ' Each column takes a two-part heading, a unit formatter and one of the parallel
            ' lists. Text cells such as "N/A" and "" share the lists with numbers, which is why
            ' they are List(Of Object).
            dtblWeight.Cols.AddCol("Description", "", Unit.String, 0, 1, tbl_Name)
            dtblWeight.Cols.AddCol("Is", "Floor?", Unit.String, 1, 1, tbl_IsFloor)
            dtblWeight.Cols.AddCol("Elev", "Top", Unit.Elevation.Places3, 2, 1, tbl_ElevTop)
            dtblWeight.Cols.AddCol("Elev", "Bot", Unit.Elevation.Places3, 2, 1, tbl_ElevBot)
            dtblWeight.Cols.AddCol("Elev", "COG", Unit.Elevation.Places3, 2, 1, tbl_ElevCog)
            dtblWeight.Cols.AddCol("Thk", "", Unit.Length.In_mm, 2, 1, tbl_thkIn)
            dtblWeight.Cols.AddCol("Density", "", Unit.Density.Pcf_kcm_1place, 2, 1, tbl_Dens_pcf)
            dtblWeight.Cols.AddCol("OD", "", Unit.Length.Ft_m_3places, 2, 1, tbl_OD_Ft)
            dtblWeight.Cols.AddCol("ID", "", Unit.Length.Ft_m_3places, 2, 1, tbl_ID_Ft)
            dtblWeight.Cols.AddCol("Fac*", "", Unit.None.Places2, 2, 1, tbl_LiningFactor)
            dtblWeight.Cols.AddCol("Lin", "Wt", Unit.Weight.LbPerFt_KgPerm, 2, 1, tbl_W_lb_lf)
            ' Wt_lb is a List(Of Double), so it goes through AddDouble rather than AddCol.
            dtblWeight.Cols.AddDouble("Weight", "", Unit.Weight.Lb_Kg.Places0, Wt_lb)
            dtblWeight.Notes.AddLine("Nozzle weight includes the wt of refractory inside nozzle as well as the removal of weight " &
                                    "from the stack where hole is made, so it could be negative.")
            dtblWeight.Notes.AddLine("External Insulation uses a factor of 1.8 to account for weight of jacket and moisture per Pressure Vessel Handbook")
            ' The finished table is the only report output of this method, and it is reached only
            ' when the early exits above were not taken.
            WeightDetails.WeightTable.Add(dtblWeight.Output(Nothing, True))
            dtblWeight = Nothing
        End If
    End Function
    ''' <summary>
    ''' Echoes the entered lining values, one row per item in collection order, and returns an empty
    ''' collection when there are none.
    ''' </summary>
    Public Overrides Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection
        If Count.IsZero Then Return New ClsOutput_Collection
        '
        Dim tblName As New List(Of Object)
        Dim tblElevTop As New List(Of Object)
        Dim tblElevBot As New List(Of Object)
        Dim tbldens_lbft3 As New List(Of Object)
        Dim tblLocation As New List(Of Object)
        Dim tblThk As New List(Of Object)
        Dim tblSupport As New List(Of Object)
        Dim tblIsFloor As New List(Of Object)
        For i = 0 To Count - 1
            Dim thk = Me(i)
            With thk
                ' Two single quotes in a description are shown as one double-quote character.
                tblName.Add(.Description.Replace("''", """"))
                tblElevTop.Add(.TopElev)
                tblElevBot.Add(.ElevBot)
                tblThk.Add(.Thickness)
                tbldens_lbft3.Add(.Density)
                tblLocation.Add(.Location)
                tblSupport.Add(.Support)
                ' IsFloor passes through CBool before it is turned into Yes/No text.
                tblIsFloor.Add(Boolean_To_YesNo(CBool(.IsFloor)))
            End With
        Next
        '
        Dim dtblThk = New ClsTableData(Me, TOCLevel, $"{Riser().RiserType}Refractory/Insulation", Nothing, "", False, True, True)
        'Table Data
        dtblThk.Cols.AddCol("Description", "", Unit.String, 0, 1, tblName)
        dtblThk.Cols.AddCol("Top Elev", "", Unit.Elevation.Places3, 2, 1, tblElevTop)
        dtblThk.Cols.AddCol("Bot Elev", "", Unit.Elevation.Places3, 2, 1, tblElevBot)
        dtblThk.Cols.AddCol("Thickness", "", Unit.Length.In_mm, 2, 1, tblThk)
        dtblThk.Cols.AddCol("Density", "", Unit.Density.Pcf_kcm_1place, 2, 1, tbldens_lbft3)
        dtblThk.Cols.AddCol("Location", "", Unit.String, 2, 1, tblLocation)
        dtblThk.Cols.AddCol("Support", "", Unit.String, 2, 1, tblSupport)
        dtblThk.Cols.AddCol("IsFloor", "", Unit.String, 2, 1, tblIsFloor)
        dtblThk.Notes.AddLine("Internal - adds weight only")
        dtblThk.Notes.AddLine("External - adds Wt + wind area.(Add 80% to Wt for seal, jacket & moisture)")
        dtblThk.Notes.AddLine("Support of refractory dead load:")
        dtblThk.Notes.AddLine("      Linear - Wt evenly distributed along stack")
        dtblThk.Notes.AddLine("      Bottom - Wt is supported at bottom refractory elevation")
        dtblThk.Notes.AddLine("      Other - Wt supported at the elevation entered in the 'Sup El' field")
        Return dtblThk.Output(Nothing, True)

    End Function
    ''' <summary>
    ''' Returns all non-floor tops, then all non-floor bottoms, then each floor's COG elevation,
    ''' keeping duplicates and not sorting.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Dim elevs As New List(Of Double)
        With Me
            elevs.AddRange(.Where(Function(refractory) Not refractory.IsFloor).Select(Function(refractory) refractory.TopElev))
            elevs.AddRange(.Where(Function(refractory) Not refractory.IsFloor).Select(Function(refractory) refractory.ElevBot))
            elevs.AddRange(.Where(Function(refractory) CBool(refractory.IsFloor)).Select(Function(refractory) refractory.Elev_COG_Floor()))
        End With
        Return elevs
    End Function
    ''' <summary>
    ''' Sums FloorWt() over floor items only, using the function name as the accumulator, so the
    ''' result is 0 when there are no floors.
    ''' </summary>
    Public Function FloorWt() As Double
        For Each refractory In Me
            If refractory.IsFloor Then FloorWt += refractory.FloorWt()
        Next
    End Function
#End Region 'Overrides

End Class
