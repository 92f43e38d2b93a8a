''' <summary>
''' Holds a stack's shell elements ordered from the top down, where each element's own Elevation is
''' its top and its bottom is the next element's Elevation, or BottomElevation for the last element.
''' Almost every method builds on that top/bottom pairing through ElBot and RisLen: OD, thickness
''' and property lookups, length-weighted averages, element ranges, thermal expansion and dead
''' weight. Several lookups compare elevations with ElevMatch or IsMatch tolerances rather than
''' exact equality, and FindElevIndex also snaps near-matching element elevations onto the value it
''' searches for. The thermal expansion and weight methods write results back onto the elements and
''' return report tables built from parallel lists.
''' </summary>
<Serializable> Public Class ClsRisElem_Collection : Inherits ParentCollection(Of ClsRisElem)
    Implements IStackWeight


#Region " Top and Bottom Elevations"

    ''' <summary>
    ''' Offset added only to the elevations shown in the thermal expansion report and its note;
    ''' stored element elevations are not changed.
    ''' </summary>
    Public Property Elev_Adj As Double

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary> Stores the Bottom Elevation </summary>
    Public Property BottomElevation As Double

#End Region

    ''' <summary>
    ''' Finds the owning ClsRiser through the parent chain; CalcThermalExpansion reads supports and
    ''' the report name from it.
    ''' </summary>
    Private Function Riser() As ClsRiser
        Return Parents.FindParent(Of ClsRiser)(Me)
    End Function

    ''' <returns> The stack Top Elevation </returns>
    Public ReadOnly Property RiserHt As Double
        Get
            ' Comes from the stack system height, not from the element elevations, so the "Top
            ' Third" averages depend on that value matching the topmost Elevation.
            Return StackSys.StackHt
        End Get
    End Property

    Public ReadOnly Property StackComponent As String
        Get
            Return "Stack"
        End Get
    End Property

    ''' <summary>
    ''' Segment length is top minus bottom; with tops 100 and 60, the first element has a length of
    ''' 40.
    ''' </summary>
    Public Function RisLen(RisElem As ClsRisElem) As Double
        Return RisElem.Elevation - ElBot(RisElem)
    End Function

    ''' <summary>
    ''' Gathers one row per element into parallel lists, then emits an ideal-property table and, if
    ''' any element uses a composite section, a second table of numerically analysed properties
    ''' keyed by the same running number.
    ''' </summary>
    Public Function SectionProperties(TOCLevel As Integer, RiserType As String, Corroded As Boolean) As ClsOutput_Collection
        Dim Outputs As New ClsOutput_Collection

        Dim VarList As New List(Of Object)
        Dim ElevTop As New List(Of Double)
        Dim ElevBot As New List(Of Double)
        Dim OD As New List(Of Double)
        Dim Thk As New List(Of Double)
        Dim Rog As New List(Of Double)
        Dim A As New List(Of Double)
        Dim SMp As New List(Of Double)
        Dim SMe As New List(Of Double)
        Dim I As New List(Of Double)

        Dim CompOD As New List(Of Double)
        Dim Comp_Xc As New List(Of Double)
        Dim Comp_Yc As New List(Of Double)
        Dim Comp_PrinAngle As New List(Of Double)
        Dim Comp_A As New List(Of Double)
        Dim Comp_Imin As New List(Of Double)
        Dim Comp_Imax As New List(Of Double)
        Dim Comp_Smin As New List(Of Double)
        Dim Comp_rgyr As New List(Of Double)

        Dim IndexComp As Integer = 1
        For ElemIndex = 0 To Me.Count - 1
            Dim RisElem = Me(ElemIndex)
            With RisElem
                ElevTop.Add(.Elevation)
                ElevBot.Add(Me.ElBot(RisElem))
                ' OD is multiplied by 12 because the column is in inches while OD is stored in the
                ' larger unit used by the elevations.
                OD.Add(.OD * 12)
                Thk.Add(.Thick(Corroded))
                Rog.Add(.RadOfGyration(Corroded))
                A.Add(.Area(Corroded))
                SMp.Add(.Zplastic(Corroded))
                SMe.Add(.SecMod(Corroded))
                I.Add(.MomOfInertia(Corroded))

                If .Use_Composite Then
                    VarList.Add(IndexComp.ToString)

                    ' Analyze runs on a clone, so the element's stored composite section is not
                    ' altered by the analysis.
                    Dim RectangleSection = If(Corroded, .Composite_Corroded.Clone, .Composite_Uncorroded.Clone)
                    RectangleSection.Analyze()

                    ' The running number (1, 2, 3…) also goes into VarList, linking each
                    ' main-table row to its row in the numerical-methods table.
                    CompOD.Add(IndexComp)
                    Comp_Xc.Add(Val(RectangleSection.Comb_Xc))
                    Comp_Yc.Add(Val(RectangleSection.Comb_Yc))
                    Comp_PrinAngle.Add(Val(RectangleSection.Comb_PrincipalAngleWeak))
                    Comp_A.Add(Val(RectangleSection.Comb_Area))
                    Comp_Imin.Add(Val(RectangleSection.Comb_Imin))
                    Comp_Imax.Add(Val(RectangleSection.Comb_Imax))
                    Comp_Smin.Add(Val(RectangleSection.Comb_Smin))
                    Comp_rgyr.Add(Val(RectangleSection.Comb_rmin))

                    IndexComp += 1
                Else
                    VarList.Add("Ideal")
                End If
            End With
        Next

        Dim Corr As String = If(Corroded, "Corroded", "Uncorroded")

        Outputs.AddBlank()
        With New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, String.Format("{0}Section Properties", RiserType), Nothing, String.Format("Properties calculated based upon {0} stack", Corr), False, True, True)
            .Cols.AddDouble("Top", "Elev", Unit.Elevation.Places3, ElevTop)
            .Cols.AddDouble("Bot", "Elev", Unit.Elevation.Places3, ElevBot)
            .Cols.AddDouble("Outer", "Diameter", Unit.Length.In_mm, OD)
            .Cols.AddDouble("Thick", "", Unit.Length.In_mm, Thk)
            .Cols.AddDouble("Rad of", "Gyration", Unit.Length.In_mm, Rog)
            .Cols.AddDouble("Area", "", Unit.Area.In_Cm, A)
            .Cols.AddDouble("Plastic", "Sec Mod", Unit.Volume.In_Cm, SMp)
            .Cols.AddDouble("Elastic", "Sec Mod", Unit.Volume.In_Cm, SMe)
            .Cols.AddDouble("Mom of", "Inertia", Unit.MomOfInertia.In_Cm, I)
            .Cols.AddCol("Section", "Props", Unit.String, 1, 1, VarList)
            .Notes.AddLine("Section Props: A number indicates that the section contains something unusual (Breach, nozzle, stiffeners, etc..) and so the properties were calculated using numerical methods. 'Ideal' indicates the properties calculated using ideal equations")
            Outputs.Add(.Output(Nothing, True))
        End With


        Dim Cx = New Parameter(Subscript("X", "c"), "X Distance from Origin to Centroid")
        Dim Cy = New Parameter(Subscript("Y", "c"), "Y Distance from Origin to Centroid")

        ' The second table appears only when at least one element has Use_Composite set.
        If CompOD.Count > 0 Then
            Dim TableOutput = New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel + 1, String.Format("{0}Section Properties Numerical Methods", RiserType),
                                                                           String.Format("{0}Section Properties calculated using Numerical Methods", RiserType),
                                                                           "These sections contains unusual geometry (Nozzles, Breach, stiffeners, etc..)", False, True, True)
            With TableOutput
                .Cols.AddDouble("Section", "Props", Unit.String, CompOD)
                .Cols.AddDouble("Principal", "Weak Axis", Unit.Angular.Degrees.Places2, Comp_PrinAngle)
                .Cols.AddDouble("Centroid", $"{Cx}", Unit.Length.In_mm, Comp_Xc)
                .Cols.AddDouble("Centroid", $"{Cy}", Unit.Length.In_mm, Comp_Yc)
                .Cols.AddDouble("Area", "", Unit.Area.In_Cm, Comp_A)
                .Cols.AddDouble("Minimum", "Mom of Inertia", Unit.MomOfInertia.In_Cm, Comp_Imin)
                .Cols.AddDouble("Maximum", "Mom of Inertia", Unit.MomOfInertia.In_Cm, Comp_Imax)
                .Cols.AddDouble("Min Elastic", "Sec Mod", Unit.Volume.In_Cm, Comp_Smin)
                .Cols.AddDouble("Minimum", "Rad of Gyr", Unit.Length.In_mm, Comp_rgyr)

                Outputs.Add(.Output(Nothing, True))
            End With

        End If

        Return Outputs
    End Function

    'returns the index of the element whose elevation is nearest to the given one
    Public Function FindElevIndex(ByVal Elev As Double) As Integer
        ' A NaN elevation or an empty collection gives index 0.
        If Double.IsNaN(Elev) Then Return 0
        Dim DistLst = New List(Of Double)

        For Each RisElem In Me
            ' This has a side effect: an element whose Elevation is within 0.01 of Elev is
            ' overwritten with Elev, so later ElevMatch comparisons line up exactly.
            If IsMatch(RisElem.Elevation, Elev, 0.01) Then
                RisElem.Elevation = Elev
            End If
            DistLst.Add(Math.Abs(RisElem.Elevation - Elev))
        Next
        Dim dist = If(DistLst.Count > 0, DistLst.Min, 0)
        ' IndexOf returns the first minimum, so on a tie the higher element, which has the lower
        ' index, wins.
        Return If(DistLst.Count > 0, DistLst.IndexOf(dist), 0)
    End Function


    Public Function FindElem(ElevTop As Double) As ClsRisElem
        If Count = 0 Then Return Nothing

        ' Any elevation at or below zero maps to the last, bottom, element instead of being
        ' matched by top elevation.
        If Count > 0 AndAlso (IsMatch(ElevTop, 0, 0.01) OrElse ElevTop <= 0) Then Return Me.Last

        Return FirstOrDefault(Function(x) x.TopElev.ElevMatch(ElevTop), Nothing)
    End Function

    ''' <summary>
    ''' Returns Nothing when no element's bottom matches within the ElevMatch tolerance.
    ''' </summary>
    Public Function FindElem_ElBot(ElevBot As Double) As ClsRisElem
        Return FirstOrDefault(Function(x) x.ElevBot.ElevMatch(ElevBot), Nothing)
    End Function

    ''' <summary>
    ''' Returns OD diameter at the specified Elevation
    ''' </summary>
    ''' <param name="elev">el</param>
    ''' <param name="useWindOd">True for wind, false for non-wind</param>
    ''' <returns></returns>
    Public Function Find_OD(ByVal elev As Double, ByVal useWindOd As Boolean) As Double
        ' Each element covers (bottom, top]. A boundary elevation therefore belongs to the lower
        ' element: with tops 100 and 60 and a bottom of 0, Find_OD(60) returns the second
        ' element's OD. If no element matches, the function falls through and returns the Double
        ' default of 0.
        For Each RisElem In Me
            Dim ElevTop = RisElem.Elevation
            Dim ElevBot = ElBot(RisElem)

            ' Snapping elev to a nearby boundary keeps rounding noise from pushing it just outside
            ' a range; the snapped value carries into later iterations.
            If elev.ElevMatch(ElevTop) Then elev = ElevTop
            If elev.ElevMatch(ElevBot) Then elev = ElevBot

            ' And binds tighter than Or, so the second clause lets an elevation of zero match an
            ' element whose bottom is also zero.
            If elev <= ElevTop And elev > ElevBot Or elev.IsZero(0.0001) And ElevBot.IsZero(0.0001) Then
                Return If(useWindOd, RisElem.WindOD, RisElem.OD)
            End If
        Next
    End Function

    ''' <summary>
    ''' Index is not range-checked here.
    ''' </summary>
    Public Function Thick(ByVal Index As Integer, ByVal Corroded As Boolean) As Double
        Return Me(Index).Thick(Corroded)
    End Function

    ''' <summary>
    ''' Matches by bottom elevation, not top; returns 0 when no element matches.
    ''' </summary>
    Public Function GetTemperatureHot(ElevBot As Double) As Double
        Return Where(Function(RisElem) ElBot(RisElem).ElevMatch(ElevBot)).Select(Function(RisElem) RisElem.TempH).DefaultIfEmpty(0).First
    End Function

    ''' <summary>
    ''' Returns Nothing when no element's bottom matches.
    ''' </summary>
    Public Function GetMaterial(ElevBot As Double) As String
        Return Where(Function(RisElem) ElBot(RisElem).ElevMatch(ElevBot)).Select(Function(RisElem) RisElem.MatlSpec).DefaultIfEmpty(Nothing).First
    End Function

    ''' <summary> Gets a collection of the elements between two elevations</summary>
    ''' <param name="ElevTop"> Provides the top elevation </param>
    ''' <param name="ElevBot"> Provides the bottom elevation </param>
    ''' <returns> A new collection containing the elements of this collection between the two elevations </returns>
    Public Function GetRisElems(ElevTop As Double, ElevBot As Double) As ClsRisElem_Collection
        ' An empty source gives Nothing, not an empty collection.
        If Me.Count = 0 Then Return Nothing

        ' The parent is copied so parent lookups from the subset still resolve.
        Dim RisElem_Lst = New ClsRisElem_Collection() With {.Parent = Me.Parent}

        ' Both ends use nearest top elevation, so the element whose top is nearest ElevBot is
        ' included. Inside the subset that element is last, and its ElBot becomes ElevBot, giving
        ' it a zero length when its top matches ElevBot.
        Dim IndexTop As Integer = FindElevIndex(ElevTop)
        Dim IndexBot As Integer = If(Me.Count = 1, IndexTop, FindElevIndex(ElevBot))

        RisElem_Lst.BottomElevation = ElevBot

        ' If the bottom index lands above the top index, the subset stays empty.
        If IndexBot >= IndexTop Then
            For i = IndexTop To IndexBot
                RisElem_Lst.Add(Me(i))
            Next
        End If

        Return RisElem_Lst
    End Function

    ''' <summary>
    ''' The Bot Elev for the given element.
    ''' 
    ''' if none exists then the bottom elevation is used
    ''' </summary>
    ''' <returns></returns>
    Public Function ElBot(RisElem As ClsRisElem) As Double
        ' Uses the collection's Next element; for the last element, where Next gives Nothing,
        ' BottomElevation is used instead.
        Dim Index = Me.Next(RisElem)
        Return If(Index IsNot Nothing, Index.Elevation, Me.BottomElevation)
    End Function

    ''' <summary>
    ''' Out-of-range indices clamp to the first or last element; an empty collection gives 0.
    ''' </summary>
    Public Function El(ByVal Index As Integer) As Double
        If Index >= 0 AndAlso Index <= Me.Count - 1 Then Return Me(Index).Elevation
        If Me.HasItems AndAlso Index < 0 Then Return Me.First.Elevation
        If Me.HasItems AndAlso Index >= Count Then Return Me.Last.Elevation
        Return 0
    End Function

    ''' <summary>
    ''' Get the average Diameter for whole or Top 1/3
    ''' </summary>
    ''' <param name="AvgDia_Type">Either 1/3 or whole</param>
    ''' <param name="DiaType">Wind or OD</param>
    ''' <returns></returns>
    ''' <remarks>This is used for Seismic and wind calculations</remarks>
    Function AvgOD(AvgDia_Type As String, DiaType As String) As Double
        ' An empty collection gives 0, as does an unrecognised AvgDia_Type.
        If Me.HasItems = False Then Return 0

        Dim SumWtd = 0.0 : Dim SumTot = 0.0
        Dim OD As Double

        ' Length-weighted mean: tops 100 and 60 with bottom 0 and ODs 10 and 8 give (10·40 +
        ' 8·60)/100 = 8.8.
        If AvgDia_Type = "Whole Stack" Then
            For Each RisElem In Me
                OD = If(DiaType = "OD", RisElem.OD, RisElem.WindOD)
                Dim DeltaEl = RisLen(RisElem)
                SumWtd += OD * DeltaEl
                SumTot += DeltaEl
            Next

            Return SumWtd / SumTot

        ElseIf AvgDia_Type = "Top Third" Then
            ' UpperBound is an absolute elevation at two thirds of RiserHt, so it marks the top
            ' third only when the base sits at elevation 0.
            Dim UpperBound = 2 * RiserHt / 3

            For i = 0 To Count - 1
                Dim RisElem = Me(i)
                Dim ElevTop = RisElem.Elevation
                Dim ElevBot = ElBot(RisElem)

                ' Snapping a bottom that lies just off UpperBound makes that element count fully
                ' and end the loop, rather than adding a sliver from the next element.
                If ElevBot.IsEqual(UpperBound, 0.01) Then ElevBot = UpperBound

                OD = If(DiaType = "OD", RisElem.OD, RisElem.WindOD)

                Dim DeltaEl As Double

                ' The loop walks down from the top and stops at the element that straddles
                ' UpperBound, adding only its part above the bound. With RiserHt 90 the bound is
                ' 60; elements 90–70 and 70–40 contribute lengths of 20 and 10.
                If ElevTop > UpperBound And ElevBot <= UpperBound Then
                    DeltaEl = ElevTop - UpperBound
                    SumWtd += DeltaEl * OD
                    SumTot += DeltaEl
                    Exit For
                Else
                    DeltaEl = RisLen(RisElem)
                    SumWtd += DeltaEl * OD
                    SumTot += DeltaEl
                End If
            Next

            Return SumWtd / SumTot
        End If

        Return 0
    End Function


    ''' <summary>
    ''' For wind speed
    ''' </summary>
    ''' <param name="Avg_Type">Specify whole or top 1/3 </param>
    ''' <returns>An average thickness</returns>
    Public Function AvgThk(Avg_Type As String, Corroded As Boolean) As Double
        ' Same weighting as AvgOD, using corroded or uncorroded thickness; an unrecognised
        ' Avg_Type falls through and returns the Double default of 0.
        Dim SumWtd As Double = 0.0, SumTot As Double = 0.0

        If Avg_Type = "Whole Stack" Then
            For Each RisElem In Me
                Dim Thk = RisElem.Thick(Corroded)
                Dim DeltaEl = RisLen(RisElem)
                SumWtd += Thk * DeltaEl
                SumTot += DeltaEl
            Next

            Return SumWtd / SumTot

        ElseIf Avg_Type = "Top Third" Then
            ' Unlike AvgOD, there is no snapping to UpperBound, so a bottom just above it adds a
            ' short piece from the next element.
            Dim UpperBound = 2 * Me.RiserHt / 3

            For i = 0 To Count - 1
                Dim RisElem = Me(i)
                Dim Thk = RisElem.Thick(Corroded)

                Dim ElevTop = RisElem.Elevation
                Dim ElevBot = ElBot(RisElem)

                If ElevTop > UpperBound And ElevBot <= UpperBound Then
                    Dim DeltEl = ElevTop - UpperBound
                    SumWtd += DeltEl * Thk
                    SumTot += DeltEl
                    Exit For
                Else
                    Dim DeltEl = RisLen(RisElem)
                    SumWtd += DeltEl * Thk
                    SumTot += DeltEl
                End If
            Next

            Return SumWtd / SumTot
        End If

    End Function

    ''' <summary> Finds the average diameter between the two elevations. This includes all diameters between top and bottom </summary>
    ''' <returns> A diameter </returns>
    ''' <remarks>Considers all diameters between two pts </remarks>
    Public Function AvgODRange(ByVal ytop As Double, ByVal ybot As Double,
                               ByVal DiaType As String) As Double

        ' The paired lists hold breakpoints from top to bottom; each diameter applies to the span
        ' below its elevation.
        Dim DiaList = New List(Of Double)
        Dim ElevList = New List(Of Double)

        ' Find_OD gives the OD of the element containing ytop, which is the segment just below
        ' ytop.
        DiaList.Add(Find_OD(ytop, DiaType = "WindOD"))
        ElevList.Add(ytop)

        If ytop > ybot Then
            For Each RisElem In Me
                Dim ElevTop = RisElem.Elevation
                Dim ElevBot = ElBot(RisElem)

                ' Range ends within tolerance of an element boundary are snapped to it, so the
                ' strict comparison below does not add a duplicate breakpoint.
                If ElevTop.ElevMatch(ytop) Then ytop = ElevTop
                If ElevBot.ElevMatch(ytop) Then ytop = ElevBot
                If ElevTop.ElevMatch(ybot) Then ybot = ElevTop
                If ElevBot.ElevMatch(ybot) Then ybot = ElevBot

                ' Only element tops strictly inside the range become extra breakpoints.
                If ElevTop < ytop And ElevTop > ybot Then
                    If DiaType = "WindOD" Then
                        DiaList.Add(RisElem.WindOD)
                    Else
                        DiaList.Add(RisElem.OD)
                    End If
                    ElevList.Add(ElevTop)
                End If
            Next
            DiaList.Add(Find_OD(ybot, DiaType = "WindOD"))
            ElevList.Add(ybot)

            Dim TotalDist = ytop - ybot
            Dim OD_Dist_Sum As Double

            ' With tops 100 (OD 10) and 60 (OD 8), the range 80–40 gives breakpoints 80/10, 60/8
            ' and 40/8, so (10·20 + 8·20)/40 = 9. The OD found at ybot only closes the list and is
            ' never weighted.
            For i = 1 To DiaList.Count - 1
                Dim OD = DiaList(i - 1)
                Dim dist = ElevList(i - 1) - ElevList(i)

                OD_Dist_Sum += OD * dist
            Next

            Return OD_Dist_Sum / TotalDist
        Else
            Return Find_OD(ytop, DiaType = "WindOD")
        End If

    End Function

    ''' <summary>
    ''' Picks an element whose top matches its own bottom, which is a zero-length element; if there
    ''' are several, the last one wins, and 0 is returned when there are none.
    ''' </summary>
    Public Function BaseOD() As Double
        Dim Diam As Double = 0

        For Each Element In Me
            With Element

                If .Elevation.ElevMatch(ElBot(Element)) Then
                    Diam = Element.OD
                End If
            End With
        Next
        Return Diam
    End Function

    ''' <summary>
    ''' Returns NaN when no element top matches RiserHt.
    ''' </summary>
    Private Function TopOD() As Double
        For Each RisElem In Me
            With RisElem
                If .Elevation.ElevMatch(RiserHt) Then Return .OD
            End With
        Next

        Return Double.NaN
    End Function

    ''' <summary>
    ''' Same as TopOD but returns WindOD; the loop returns on its first match.
    ''' </summary>
    Private Function TopWindOD() As Double
        For Each RisElem In Where(Function(Elem1) Elem1.Elevation.ElevMatch(RiserHt))
            Return RisElem.WindOD
        Next

        Return Double.NaN
    End Function

    Public Sub Delete_Zeros()
        ' Iterates backwards so that RemoveAt does not shift the indices still to be visited.
        For i = Me.Count - 1 To 0 Step -1
            Dim RisElem = Me(i)
            If RisElem.OD.IsZero(0.0001) AndAlso RisElem.Thk.IsZero(0.0001) Then Me.RemoveAt(i)
        Next
    End Sub

    ''' <summary>
    ''' Resets every element before CalcThermalExpansion writes fresh values, so elements the loops
    ''' skip do not keep stale results.
    ''' </summary>
    Private Sub ClearExpansion()
        For Each RisElem In Me
            RisElem.Expansion_Cold = 0.0
            RisElem.Expansion_Hot = 0.0
        Next
    End Sub

    ''' <summary>
    ''' Expansion is measured from the single Y restraint. Elements above it grow upward (positive)
    ''' and those below it grow downward (negative), each being the sum of alpha·(T − install
    ''' temperature)·length over the segments between it and the restraint.
    ''' </summary>
    Public Function CalcThermalExpansion(TOCLevel As Integer) As ClsOutput_Collection
        ' Without a parent riser or supports, an empty output is returned and nothing is cleared.
        Dim Supports As ClsSupport_Collection = Riser()?.Supports
        If Supports Is Nothing Then Return New ClsOutput_Collection

        Dim TempInstall As Double? = StackSys?.Settings?.InstallationTemperature

        Dim ELy = Supports.FindSupportEl

        ClearExpansion()

        ' More than one fixed or pinned support makes the restraint point ambiguous, so a message
        ' is shown and Nothing is returned.
        Dim PinFix = Supports.FixedCount + Supports.PinnedCount

        If PinFix > 1 Then
            ValretroBox.Show(String.Format("Error, there is more than one restraint in the FY direction. {0} This will be a problem for thermal expansion and must be corrected. {1}  Please go to the 'Geometry' 'Boundary Condition' screen to correct.", Environment.NewLine, Environment.NewLine), "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
            Return Nothing
        End If

        Dim ElLst = New List(Of Double)
        Dim Lst_Tmp_Hot = New List(Of Double)
        Dim Lst_Tmp_Cold = New List(Of Double)
        Dim Lst_Expand_Hot = New List(Of Double)
        Dim Lst_Expand_Cold = New List(Of Double)
        Dim Lst_TempInstall = New List(Of Double)

        ' IndexY is the element whose top is nearest the restraint; FindElevIndex may also snap
        ' that element's elevation onto ELy.
        Dim IndexY = FindElevIndex(ELy)

        'Hot
        'this first loop is only for the diaphram support 
        'calculates the expansion to the starting point
        For i = 0 To IndexY
            Dim RisElem = Me(i)

            With RisElem
                Dim Total_Expand_Hot As Double = 0
                Dim Total_Expand_Cold As Double = 0

                ' For a restraint above zero, element IndexY starts at the restraint, so it is
                ' excluded from upward sums and gets 0 in this loop. For a restraint at zero it is
                ' included.
                Dim FirstIndex = If(ELy.IsZero(0.0001), IndexY, IndexY - 1)
                ' Sums the segments from element i down to the restraint. For alpha 0.00001, a
                ' 100° rise and a 10-unit length, the term is 0.00001·100·10·12 = 0.12, where the
                ' 12 converts length to the inch column.
                For j = i To FirstIndex
                    Dim RisElem_gen = Me(j)

                    With RisElem_gen
                        Dim ElevTop = .Elevation
                        Dim ElevBot = ElBot(RisElem_gen)
                        Dim Leng = ElevTop - ElevBot

                        'Hot temp
                        Total_Expand_Hot += .AlphaH * (.TempH - TempInstall) * Leng * 12

                        'Cold temp
                        Total_Expand_Cold += .AlphaC * (.TempC - TempInstall) * Leng * 12
                    End With
                Next

                RisElem.Expansion_Hot = Total_Expand_Hot
                RisElem.Expansion_Cold = Total_Expand_Cold
                RisElem.TempInstall = TempInstall

                ' Upward rows are reported at each element's top.
                ElLst.Add(RisElem.Elevation + Elev_Adj)
                Lst_Tmp_Hot.Add(.TempH)
                Lst_Tmp_Cold.Add(.TempC)
                Lst_Expand_Hot.Add(.Expansion_Hot)
                Lst_Expand_Cold.Add(.Expansion_Cold)
                Lst_TempInstall.Add(TempInstall)
            End With
        Next

        'this is every thing after the diaphram support
        If IndexY < Me.Count - 1 Then
            ' Starts again at IndexY, so that element's stored expansion is overwritten with its
            ' downward value, while the 0 row added above stays in the table.
            For i = IndexY To Me.Count - 1
                Dim RisElem = Me(i)

                With RisElem
                    Dim Total_Expand_Hot As Double = 0
                    Dim Total_Expand_Cold As Double = 0

                    For j = IndexY To i
                        Dim RisElem_gen = Me(j)

                        With RisElem_gen
                            Dim ElevTop = .Elevation
                            Dim ElevBot = ElBot(RisElem_gen)

                            ' Bottom minus top is negative, so expansions below the restraint come
                            ' out negative, meaning downward.
                            Dim Leng = ElevBot - ElevTop

                            'Hot temp
                            Total_Expand_Hot += .AlphaH * (.TempH - TempInstall) * Leng * 12

                            'Cold temp
                            Total_Expand_Cold += .AlphaC * (.TempC - TempInstall) * Leng * 12
                        End With
                    Next

                    RisElem.Expansion_Hot = Total_Expand_Hot
                    RisElem.Expansion_Cold = Total_Expand_Cold
                    RisElem.TempInstall = TempInstall

                    ' Downward rows are reported at each element's bottom, the end that moves.
                    ElLst.Add(ElBot(RisElem) + Elev_Adj)
                    Lst_Tmp_Hot.Add(RisElem.TempH)
                    Lst_Tmp_Cold.Add(RisElem.TempC)
                    Lst_Expand_Hot.Add(RisElem.Expansion_Hot)
                    Lst_Expand_Cold.Add(RisElem.Expansion_Cold)
                    Lst_TempInstall.Add(TempInstall)
                End With
            Next
        Else
            ' When the restraint is at the last element, that element gets zero expansion and a
            ' single row at elevation 0 plus Elev_Adj.
            With Me(Count - 1)
                .Expansion_Hot = 0
                .Expansion_Cold = 0
                .TempInstall = TempInstall

                ElLst.Add(Elev_Adj)
                Lst_Tmp_Hot.Add(.TempH)
                Lst_Tmp_Cold.Add(.TempC)
                Lst_Expand_Hot.Add(0.0)
                Lst_Expand_Cold.Add(0.0)
                Lst_TempInstall.Add(TempInstall)
            End With
        End If

        With New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, String.Format("{0}Thermal Expansion", Riser().Name), Nothing, "+ values are in the +Y (up) direction and - values are in the -Y (Down)", False, True, True)
            .Cols.AddDouble("Elev", "", Unit.Elevation.Places3, ElLst)
            .Cols.AddDouble("Installation", "Temperature", Unit.Temperature, Lst_TempInstall)
            .Cols.AddDouble("Hot", "Temperature", Unit.Temperature, Lst_Tmp_Hot)
            .Cols.AddDouble("Hot", "Expansion", Unit.Length.In_mm, Lst_Expand_Hot)
            .Cols.AddDouble("Cold", "Temperature", Unit.Temperature, Lst_Tmp_Cold)
            .Cols.AddDouble("Cold", "Expansion", Unit.Length.In_mm, Lst_Expand_Cold)
            .Notes.AddLine("Elevation for Y restraint          = " & Unit.Elevation.Flex3.SendStrToForm(ELy + Elev_Adj, True, False))

            Return .Output(Nothing, True)
        End With

    End Function


    ''' <summary>
    ''' Elements are cloned one by one; BottomElevation is copied, but Parent and Elev_Adj are not.
    ''' </summary>
    Public Function Clone() As ClsRisElem_Collection
        Dim NewCOll = New ClsRisElem_Collection With {.BottomElevation = Me.BottomElevation}
        NewCOll.AddRange(Me.Select(Function(x) x.Clone))

        Return NewCOll
    End Function

    ''' <summary>
    ''' Only the "Dead" case is produced.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Return New Dictionary(Of String, WeightDetails) From {{"Dead", WeightDetails(TOCLevel)}}
    End Function

    ''' <summary>
    ''' Walks the elements from the top, treating a pair with equal diameters as a cylinder and
    ''' unequal diameters as a cone, and adds each segment's self-weight as a uniform member load.
    ''' </summary>
    Private Function WeightDetails(TOCLevel As Integer) As WeightDetails
        Dim Wts = New WeightDetails("Dead", "Cylindrical Shells", 0, 0, New ClsRisMembJointLoad_Collection(), New ClsOutput_Collection(), Nothing)

        ' These infer Integer, so corroded weights are held as rounded whole numbers via CInt.
        Dim SumWtC = 0
        Dim WtC = 0
        Dim SumWtNC = 0.0
        Dim WtNC = 0.0
        Dim LinkEX = ""

        Dim ElevTop As New List(Of Object)
        Dim ElevBot As New List(Of Object)
        Dim OD As New List(Of Object)
        Dim Thks As New List(Of Object)
        Dim Dens As New List(Of Object)
        Dim LinWts As New List(Of Object)

        Dim COGLst As New List(Of Double)
        Dim WtNCLst As New List(Of Double)
        Dim WtCLst As New List(Of Double)
        Dim COG = 0.0

        For i = 0 To Me.Count - 1
            Dim CurRisElem = Me(i)
            ' For the last element, a clone of itself stands in as the next element, so the
            ' diameters match and it is treated as a cylinder down to BottomElevation.
            Dim NextRisElem As ClsRisElem = If(i = Me.Count - 1, Me(i).Clone, Me(i + 1))

            Dim OD1 = CurRisElem.OD
            Dim Dia1 = CurRisElem.Dia
            Dim OD2 = NextRisElem.OD
            Dim Dia2 = NextRisElem.Dia

            Dim El1 = CurRisElem.Elevation
            Dim El2 = If(i = Me.Count - 1, BottomElevation, NextRisElem.Elevation)

            Dim Thickness = CurRisElem.Thk
            Dim CA = CurRisElem.CA

            Dim LenStart = El1 - El2

            ' This exits rather than skips, so every element after a zero-OD or zero-length one is
            ' left out of the weight.
            If OD1.IsZero(0.0001) Or LenStart.IsZero(0.0001) Then
                'there are some times where the zero thickness node is at the very bottom, don't want this element
                Exit For
            ElseIf IsMatch(Dia1, Dia2, 0.01) Then
                'Cylindrical shells
                WtNC = CurRisElem.WtUni(False) * LenStart
                WtC = CInt(CurRisElem.WtUni(True) * LenStart)

                OD.Add(OD1)
            Else
                'Conical shells
                WtNC = ConeWt(OD1 * 12, OD2 * 12, Thickness, LenStart * 12, CurRisElem.Dens)
                ' The corroded cone weight uses the thickness reduced by CA.
                WtC = CInt(ConeWt(OD1 * 12, OD2 * 12, Thickness - CA, LenStart * 12, CurRisElem.Dens))

                ' Solves W = π(D·t − t²)·L·ρ/1728 for D, the OD of a cylinder with the same length
                ' and thickness that weighs WtNC; /1728 turns the per-cubic-foot density into per
                ' cubic inch, and /12 returns feet.
                OD.Add((WtNC * 4 / (Math.PI * (LenStart * 12) * (CurRisElem.Dens / 1728)) + 4 * Thickness ^ 2) / (4 * Thickness) / 12)

                LinkEX = " Note: Conical Sections show equivalent Diameter that gives same uncorroded weight"
            End If

            'Sum corroded and uncorroded wt....Seismic and wind don't take into accout corrosion so .
            SumWtNC += WtNC
            SumWtC += WtC

            ' Each segment's centre of gravity is its midpoint, since the weight is taken as
            ' uniform along it.
            Dim COG_curElem = El2 + LenStart / 2

            Thks.Add(Thickness)
            Dens.Add(CurRisElem.Dens)
            WtNCLst.Add(WtNC)
            LinWts.Add(WtNC / LenStart)
            WtCLst.Add(WtC)

            ElevBot.Add(El2)
            ElevTop.Add(El1)
            COGLst.Add(COG_curElem)
            ' The overall centre of gravity is weighted by uncorroded weight: 4000 at 80 and 6000
            ' at 30 give 500000/10000 = 50.
            COG += WtNC * COG_curElem

            Wts.MemberJointLoads.AddMembUni_lb_per_ft("SELFWEIGHT", El1, El2, WtNC / LenStart, "Dead", WtNC / LenStart, "Stack", True)
        Next

        With Wts
            .Weight = SumWtNC
            ' Weight carries only the uncorroded total; the corroded sum is not assigned to it.
            .COG = COG / .Weight
            .StackComponent = "Stack"
        End With


        ' The Object lists let the totals row mix the label and blank strings with numbers.
        ElevTop.Add("Total")
        ElevBot.Add("")
        OD.Add("")
        Thks.Add("")
        Dens.Add("")
        COGLst.Add(Wts.COG)
        LinWts.Add("")
        WtNCLst.Add(WtNCLst.Sum)
        WtCLst.Add(WtCLst.Sum)

        Dim Stack = Parents.FindParent(Of ClsRiser)(Me)
        With New ZalsaDex.Reports.Add.ClsTableData(Me, TOCLevel, String.Format("{0}Cylindrical Shells [{1}]", Stack?.Name, "Dead"), Nothing, "", True, True, True)
            .Cols.AddCol("Top", "Elevation", Unit.Elevation.Places3, 2, 1, ElevTop)
            .Cols.AddCol("Bottom", "Elevation", Unit.Elevation.Places3, 2, 1, ElevBot)
            .Cols.AddDouble("COG", "Elevation", Unit.Elevation.Places3, COGLst)
            .Cols.AddCol("Outer", "Diameter", Unit.Length.Ft_m_3places, 2, 1, OD)
            .Cols.AddCol("Thickness", "", Unit.Length.In_mm, 2, 1, Thks)
            .Cols.AddCol("Density", "", Unit.Density.Pcf_kcm_1place, 2, 1, Dens)
            .Cols.AddDouble("Wt", "Corroded", Unit.Weight.Lb_Kg.Places0, WtCLst)
            .Cols.AddCol("Lin Wt", "UnCorroded", Unit.Weight.LbPerFt_KgPerm, 2, 1, LinWts)
            .Cols.AddDouble("Wt", "UnCorroded", Unit.Weight.Lb_Kg.Places0, WtNCLst)
            Wts.WeightTable.Add(.Output(Nothing, True))
        End With

        ' The note is added only when at least one conical section was found.
        If LinkEX <> "" Then Wts.WeightTable.AddLine(LinkEX, Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)

        Wts.WeightTable.AddBlank()

        Return Wts
    End Function

End Class
