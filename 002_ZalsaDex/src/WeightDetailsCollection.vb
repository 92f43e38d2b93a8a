' Serializable collection of WeightDetails entries, one per stack component and load type, that
' aggregates them into a total weight and a weight-averaged centre of gravity, report tables, and
' member and joint load lists. AddToCollection merges another collection in by stack component.
' Extract clips every entry to an elevation window. ApplyFactor returns a scaled copy. Entries
' whose weight is zero are skipped when tables and load lists are gathered, so a component with no
' weight contributes nothing downstream.
<Serializable>
Partial Public Class WeightDetailsCollection
    Inherits WPFNotificationsCollectionBaseRiser(Of WeightDetails)

    Public Function Weight() As Double
        Return Me.Sum(Function(WtDetail As WeightDetails) WtDetail.Weight)
    End Function

    Public Function COG() As Double
        ' Weight-averaged COG over all entries: for example, 100 at COG 10 and 300 at COG 30 give
        ' (1000 + 9000) / 400 = 25.
        Return Me.Sum(Function(WtDetail As WeightDetails) WtDetail.Weight * WtDetail.COG) / Weight()
    End Function

    ''' <summary>
    ''' Starts with the summary table for LoadType, then adds each weighted entry's own tables. A
    ''' WeightTable with more than one item is appended item by item, otherwise it is passed to Add
    ''' whole.
    ''' </summary>
    Public Function WeightTables(TOCLevel As Integer, LoadType As String) As ClsOutput_Collection
        Dim Tables As New ClsOutput_Collection From {
            Summary(TOCLevel, Riser.Name, LoadType)
       }

        For Each _WeightDetails In Me
            If _WeightDetails.Weight.IsNotZero Then
                If _WeightDetails.WeightTable.Count > 1 Then _
                    Tables.AddRange(_WeightDetails.WeightTable) Else _
                    Tables.Add(_WeightDetails.WeightTable)
            End If
        Next

        Return Tables
    End Function

    Public Function MemberJointLoads() As ClsRisMembJointLoad_Collection
        Dim JointLoads As New ClsRisMembJointLoad_Collection

        For Each _WeightDetails In Me
            If _WeightDetails.Weight.IsNotZero Then
                If _WeightDetails.MemberJointLoads.Count > 0 Then _
                    JointLoads.AddRange(_WeightDetails.MemberJointLoads)
            End If
        Next

        Return JointLoads
    End Function

    Public Function MemberJointLoadsDynamic() As ClsRisMembJointLoad_Collection
        Dim DynamicLoads As New ClsRisMembJointLoad_Collection

        For Each _WeightDetails In Me
            If _WeightDetails.Weight.IsNotZero Then
                If _WeightDetails.MemberJointLoadsDynamic.Count > 0 Then _
                    DynamicLoads.AddRange(_WeightDetails.MemberJointLoadsDynamic)
            End If
        Next

        Return DynamicLoads
    End Function

    Public Function Summary(TOCLevel As Integer, RiserName As String, LoadType As String) As ClsOutput_Collection
        ' Only rows of the requested load type are listed, but the COG value passed to the COG
        ' column comes from COG(), which spans every entry in the collection.
        Dim Data = Me.Where(Function(x) x.LoadType = LoadType)
        ' Besides the selector, each TableList call gets one extra value: "Total" for the
        ' component column, the collection COG for the COG column, and NaN for the weight column.
        Dim StackComponentColumn = Data.TableList(Function(x) x.StackComponent, "Total")
        Dim COGColumn = Data.TableList(Function(x) x.COG, COG)
        Dim WeightColumn = Data.TableList(Function(x) x.Weight, Double.NaN)

        With New Reports.Add.ClsTableData(Me, TOCLevel, $"{RiserName}{LoadType} Load Summary")
            .Cols.AddStrings(StackComponentColumn, "Stack Component")
            .Cols.AddDouble("COG", , PublicUnits.Unit.Elevation.Flex3, COGColumn)
            .Cols.AddDouble("Weight", , PublicUnits.Unit.Weight.Lb_Kg.Places0, WeightColumn)

            ' Under metric units the same weights are also shown in a force column.
            If GlobalVars.UnitsGlobal = "METRIC" Then
                Dim FCol = Data.TableList(Function(x) x.Weight, Double.NaN)
                .Cols.AddDouble("Weight", , PublicUnits.Unit.Force.Lb_N, FCol)
            End If

            Return .Output()
        End With
    End Function

    Public Function ApplyFactor(Factor As Double) As WeightDetailsCollection
        ' Works on a clone, so the receiver keeps its values. Only Weight and MemberJointLoads are
        ' scaled, and COG is left as is because scaling every weight keeps the weighted average
        ' the same.
        ApplyFactor = Me.Clone()
        For Each _WeightDetails In ApplyFactor
            With _WeightDetails
                .Weight *= Factor
                .MemberJointLoads = .MemberJointLoads.ApplyFactor(Factor)
            End With
        Next
    End Function

    Public Sub AddToCollection(AddCollection As WeightDetailsCollection)
        'Create List of All Stack Components
        Dim StackComponents As List(Of String) = Me.Select(Function(WtDetail As WeightDetails) WtDetail.StackComponent).ToList

        For Each _WeightDetails In AddCollection
            If StackComponents.Contains(_WeightDetails.StackComponent) = False Then
                StackComponents.Add(_WeightDetails.StackComponent)
            End If
        Next

        Dim TmpWtDetailsCollection = New WeightDetailsCollection()

        For Each _StackComponent In StackComponents
            ' For a component missing from one side, FindStackComponent hands back a new
            ' WeightDetails instead of Nothing.
            Dim WtDetails As WeightDetails = FindStackComponent(_StackComponent)
            Dim AddWtDetails As WeightDetails = AddCollection.FindStackComponent(_StackComponent)

            ' A StackComponent set on the found entry shows that AddCollection really holds this
            ' component. For example, 100 at COG 10 merged with 50 at COG 40 gives COG (1000 +
            ' 2000) / 150 = 20 and weight 150.
            If AddWtDetails.StackComponent IsNot Nothing Then
                'Addition of Weight Details
                WtDetails.COG = (WtDetails.Weight * WtDetails.COG + AddWtDetails.Weight * AddWtDetails.COG) /
                        (WtDetails.Weight + AddWtDetails.Weight)
                WtDetails.Weight += AddWtDetails.Weight
                WtDetails.StackComponent = AddWtDetails.StackComponent

                'Addition of Load Cases
                WtDetails.MemberJointLoads.AddRange(AddWtDetails.MemberJointLoads)
            End If
            TmpWtDetailsCollection.Add(WtDetails)
        Next

        ' Contents are rebuilt from the temporary list only after every merge is done, so the
        ' collection is never cleared while it is being read.
        Clear()

        For Each _WtDetail In TmpWtDetailsCollection
            Add(_WtDetail)
        Next
    End Sub

    Private Function FindStackComponent(StackComponent As String) As WeightDetails
        Return Me.FirstOrDefault(Function(WtDetail As WeightDetails) WtDetail.StackComponent = StackComponent,
                                                                     New WeightDetails)
    End Function

    Public Function Extract(TopElev As Double, BotElev As Double) As WeightDetailsCollection

        Extract = New WeightDetailsCollection With {.Parent = Parent}

        For Each _WtDetails In Me
            Dim Wt As Double = 0, Mom As Double = 0 ' these will be taken to the centroid of the collection before extraction
            Dim JtLds As New ClsRisMembJointLoad_Collection
            Dim tmpTable As New ClsOutput_Collection()

            ' Rebuilds each entry's weight, moment and loads from its member and joint loads
            ' alone, and the window's COG is then moment divided by weight.
            For Each Load In _WtDetails.MemberJointLoads
                Select Case Load.LoadingType
                    Case "Member Uniform Load"
                        Dim Top As Double
                        Dim Bot As Double

                        'Heights
                        If ElevMatch(Load.ElevTop, TopElev) Then Load.ElevTop = TopElev Else _
                        If ElevMatch(Load.ElevBot, BotElev) Then Load.ElevBot = BotElev

                        ' The overlapping part of the load is weighed. For example, 10 lb/ft from
                        ' 50 down to 0 with a window of 30 to 20 gives 10 × 10 = 100 of weight
                        ' acting at 25, so 2500 of moment.
                        If OverlappingRange(TopElev, BotElev, Load.ElevTop, Load.ElevBot, Top, Bot) Then
                            Dim TmpWt As Double = Load.UniformLoad * (Top - Bot)
                            Wt += TmpWt
                            Mom += TmpWt * (Top + Bot) / 2
                            If Wt.IsNotZero Then JtLds.AddMembUni_lb_per_ft(Load.Desc, Top, Bot, Load.UniformLoad,
                                                                        Load.LoadType,
                                                                        Load.UniformLoadCorroded,
                                                                        Load.Filter, Load.InclLift)
                        End If

                    Case "Joint Load"
                        Dim Fact As Double
                        ' A joint load on a window edge is split half to each adjacent window. At
                        ' the stack height or at zero there is no neighbour, so the full load is
                        ' kept. For example, 200 lb at 20 with BotElev 20 gives 100 here.
                        If ElevMatch(Load.Elev, TopElev) Or
                           ElevMatch(Load.Elev, BotElev) Then
                            If ElevMatch(Load.Elev, ElevationHelper.StackHtGlobal) _
                            Or ElevMatch(Load.Elev, 0) Then Fact = 1 _
                            Else Fact = 0.5
                        ElseIf Load.Elev < TopElev And Load.Elev > BotElev Then
                            Fact = 1
                        Else : Fact = 0
                        End If

                        Wt += Fact * Load.JtLoad
                        Mom += Fact * Load.JtLoad * Load.Elev
                        ' The check is on the running total Wt, so loads are recorded once any
                        ' weight has built up in this window.
                        If Wt.IsNotZero AndAlso Fact.IsNotZero Then JtLds.Add(Load.ApplyFactor(Fact))
                End Select
            Next

            Extract.Add(New WeightDetails(_WtDetails.LoadType, _WtDetails.StackComponent, Wt,
                                          If(Wt.IsNotZero, Mom / Wt, 0), JtLds, New ClsOutput_Collection(), Nothing))
        Next

    End Function

    Public Function StackComponentList() As IEnumerable(Of String)
        StackComponentList = Me.Select(Function(WtDetail As WeightDetails) WtDetail.StackComponent).ToList
    End Function

    ''' <summary>
    ''' Returns weights aligned one to one with the given component names, or with this collection's
    ''' own order when no list is given. This allows several collections to be tabulated side by
    ''' side.
    ''' </summary>
    Public Function WeightList(Optional _StackComponentList As List(Of String) = Nothing) As List(Of Double)
        Dim CalculatedStackComponentList As IEnumerable(Of String) = Nothing

        'check if stack component list has been provided
        If _StackComponentList Is Nothing Then
            CalculatedStackComponentList = StackComponentList()
        Else
            CalculatedStackComponentList = _StackComponentList
        End If

        WeightList = CalculatedStackComponentList.
                        Select(Function(x) FindWeight(x)).ToListOfDouble
    End Function

    Private Function FindWeight(_StackComponent As String) As Double
        ' A component that is not present yields the Weight of a new WeightDetails, so the list
        ' keeps one value per name.
        Return Me.FirstOrDefault(Function(WtDetail As WeightDetails) WtDetail.StackComponent = _StackComponent,
                              New WeightDetails).Weight
    End Function

    Public Function LiveLoadsAutomatic() As WeightDetailsCollection
        LiveLoadsAutomatic = New WeightDetailsCollection With {.Parent = Parent}

        For Each _WeightDetails In Me
        Next
    End Function

    Public Sub ChangeLoadType(NewLoadType As String)
        ' Sets the load type on the entries in place, and no copy is made.
        For Each _WeightDetails In Me
            _WeightDetails.LoadType = NewLoadType
        Next
    End Sub


End Class
