''' <summary>
''' Holds a stack's attachment items and turns them into weights, centres of gravity, member and
''' joint loads, report tables, wind-area output and elevation sets. Many results are filtered by
''' the protected LoadType field through TableLoadType, so LoadType must be set before calling
''' Weight, COG, MemberJointLoads, OutputWeightTable or WeightDetails. Weights does this by setting
''' LoadType once for each load type in use and gathering one WeightDetails per type.
''' StackAttachLoadType chooses between a uniform and a point load layout. The three derived classes
''' differ only in which extraction routine FileIO runs before the shared collection file IO.
''' </summary>
<Serializable>
Public MustInherit Class StackAttachBaseCollection(Of T As {StackAttachBase})
    Inherits WPFNotificationsCollectionBaseRiser(Of T)
    Implements IStackWeight, IElevationEntities, IElevations, IUserInputs, IWindArea, IInputEcho

	''' <summary>
	''' Flattens every item's elevation list into one sequence, in item order.
	''' </summary>
	Public Overridable Function List_Elev() As IEnumerable(Of Double) Implements IElevations.List_Elev
		Return Me.SelectMany(Function(x As IElevations) x.List_Elev())
	End Function

	Protected Sub Delete_Zeros()
		' Removes an item only when both its top and bottom elevations are zero, so an item with
		' just one zero end is kept.
		RemoveAll(Function(x As T) x.TopElev.IsZero() And x.ElevBot.IsZero())
	End Sub
	Sub New()

    End Sub

    Public Overrides Function Edit() As Boolean
        ' Opens the shared data-grid editor on this collection, using the collection's header and
        ' edit window size.
        Return WPFUserInputDG.Edit(Me, Me.Header, EditWindowWidth, EditWindowHeight, True, False, Nothing)
    End Function

    Protected Property FileIOKey As String = ""
    Protected Property FileIOCounter As String = "Count"
    Protected Property StackAttachLoadType As String = "Uniform"

    ''' <summary>
    ''' Returns the component notation
    ''' </summary>
    Public ReadOnly Property StackComponent As String
        Get
            Return Me.Header
        End Get
    End Property

    Public Overridable Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        If Me.Count > 0 Then
            ' An empty collection gives an empty output rather than an echo with no rows.
            Return InputEchoBuilderCollection(TOCLevel, Riser.RiserType, Props.UIEntries, Nothing, False)
        Else
            Return New ClsOutput_Collection()
        End If
    End Function


    Public Function LoadTypesUsed() As IEnumerable(Of String)
        ' Each distinct LoadType appears once, in the order it first occurs among the items.
        Return Me.Select(Function(x) x.LoadType).Distinct()
    End Function

    Protected ReadOnly Property TableLoadType() As IEnumerable(Of StackAttachBase)
        Get
            ' Filters on the current LoadType value, so the result changes whenever Weights
            ' reassigns LoadType.
            Return Me.Where(Function(x) x.LoadType = LoadType)
        End Get
    End Property

    Protected Property LoadType As String = "Dead"


    Protected Overridable Function Weight() As Double
        ' Sums the Lb weight of only the items whose LoadType matches the current one.
        Return TableLoadType.Sum(Function(x) x.Weight.Lb)
    End Function

    ''' <summary>
    ''' Covers all items, whatever their LoadType. Point items add WeightLive directly, and any
    ''' other item adds WtLiveUniform times its length in feet; for example, 5 per foot over 20 ft
    ''' adds 100.
    ''' </summary>
    Protected Overridable Function WeightLive() As Double
        Dim val As Double = 0
        For Each item As T In Me
            If (item.StackAttachLoadType = "Point") Then
                val += item.WeightLive
            Else
                val += item.WtLiveUniform * item.Length.Feet
            End If
        Next

        Return val
    End Function


    Protected Overridable Function COG() As Double
        Dim totalWeight As Double = Me.Weight()
        ' Divides the summed WtCOG values by the total weight; WtCOG values 1000 and 4000 with
        ' weights 100 and 200 give 5000 / 300 ≈ 16.67. A zero total returns 0 and avoids the
        ' division.
        If Not totalWeight.IsZero() Then
            Return TableLoadType().Sum(Function(x) x.WtCOG) / totalWeight
        Else
            Return 0
        End If

    End Function

    Protected Overridable Function COGLive() As Double
        Dim totalWeight As Double = Me.WeightLive()
        If Not totalWeight.IsZero() Then
            ' Unlike COG, this sums WtCOGLive over every item and not only the current load type.
            Return Me.Sum(Function(x) x.WtCOGLive) / totalWeight
        Else
            Return 0
        End If

    End Function

    Protected Overridable Function MemberJointLoads() As ClsRisMembJointLoad_Collection

        Dim loads As New ClsRisMembJointLoad_Collection

        ' If StackAttachLoadType is neither "Uniform" nor "Point", no loads are added and an empty
        ' collection is returned.
        If StackAttachLoadType = "Uniform" Then
            ' The elevation lists and the weight list all come from TableLoadType in the same
            ' order, so index i refers to the same item in each. The extra LoadType filter on the
            ' weights repeats the TableLoadType filter, so the counts match.
            Dim AttachTopElevList As List(Of Double) = TableLoadType.Select(Function(x) x.TopElev).ToList()
            Dim AttachBotElevList As List(Of Double) = TableLoadType.Select(Function(x) x.ElevBot).ToList()
            Dim AttachWeightList As List(Of CommonUnit) =
                    TableLoadType.Where(Function(x) x.LoadType = LoadType).Select(Function(x) x.WtUniform.PoundPerFoot).ToList()
            If AttachWeightList.Count > 0 Then
                For i As Integer = 0 To AttachWeightList.Count - 1
                    ' Each item adds one uniform member load from its top to its bottom elevation,
                    ' under the current LoadType and component name.
                    loads.AddMembUni_lb_per_ft(StackComponent, AttachTopElevList(i), AttachBotElevList(i), AttachWeightList(i), LoadType, AttachWeightList(i), LoadType, True)
                Next
            End If

        ElseIf StackAttachLoadType = "Point" Then
            Dim AttachElevList As List(Of Double) = TableLoadType.Select(Function(x) x.Elevation).ToList()
            Dim AttachWeightList As List(Of CommonUnit) =
                    TableLoadType.Where(Function(x) x.LoadType = LoadType).Select(Function(x) x.Weight.Lb).ToList()
            If AttachWeightList.Count > 0 Then
                For i As Integer = 0 To AttachWeightList.Count - 1
                    ' Each item adds one joint load at its Elevation, using its weight in pounds.
                    loads.AddJointLd(StackComponent, AttachElevList(i), AttachWeightList(i), LoadType, AttachWeightList(i), LoadType, True)
                Next
            End If

        End If

        Return loads

    End Function

	Protected Overridable Function MemberJointLoadsDynamic() As ClsRisMembJointLoad_Collection
		' Returns the same loads as MemberJointLoads unless a derived class overrides it.
		Return MemberJointLoads()
	End Function


	Protected Overridable Function MemberJointLoadsLive() As ClsRisMembJointLoad_Collection
		Dim MemberJointLoads As New ClsRisMembJointLoad_Collection

        ' Returns an empty collection when WeightLive, which is summed over all items, is zero.
        If WeightLive().IsZero() Then Return MemberJointLoads

        If StackAttachLoadType = "Uniform" Then
            Dim AttachTopElevList As List(Of Double) = TableLoadType.Select(Function(x) x.TopElev).ToList()
            Dim AttachBotElevList As List(Of Double) = TableLoadType.Select(Function(x) x.ElevBot).ToList()
            Dim AttachWeightList As List(Of Double) = TableLoadType.Select(Function(x) x.WtLiveUniform).ToList()
            If AttachWeightList.Count > 0 Then
                For i As Integer = 0 To AttachWeightList.Count - 1
                    ' The per-item uniform live value is passed straight through with the fixed
                    ' "Live" label.
                    MemberJointLoads.AddMembUni_lb_per_ft(StackComponent, AttachTopElevList(i), AttachBotElevList(i), AttachWeightList(i), "Live", AttachWeightList(i), "Live", True)
                Next
            End If

        ElseIf StackAttachLoadType = "Point" Then
            Dim AttachElevList As List(Of Double) = TableLoadType.Select(Function(x) x.Elevation).ToList()
            Dim AttachWeightList As List(Of Double) = TableLoadType.Select(Function(x) x.WeightLive).ToList()
            If AttachWeightList.Count > 0 Then
                For i As Integer = 0 To AttachWeightList.Count - 1
                    MemberJointLoads.AddJointLd(StackComponent, AttachElevList(i), AttachWeightList(i), "Live", AttachWeightList(i), "Live", True)
                Next
            End If

        End If

        Return MemberJointLoads

    End Function


	Protected Overridable Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection

        ' Rows are only the current load type's items with non-zero weight. The title joins the
        ' riser type, component notation and load type in brackets.
        Dim ReportTable As New ZalsaDex.Reports.Add.ClsTableData(
            Me.TableLoadType.Where(Function(x) x.Weight.IsNotZero()),
            TOCLevel,
            $"{Riser.RiserType}{StackComponent} [{LoadType}]",
            Nothing, "", True, True, True)

        If StackAttachLoadType = "Uniform" Then
            ' Uniform tables add elevation, length and uniform-weight columns after the
            ' description. COG and Weight provide the values passed with those columns.
            ReportTable.Cols.Add(Props.DescriptionUI, "Total")
            ReportTable.Cols.Add({Props.TopElevUI, Props.BotElevUI, Props.Length, Props.WtUniform}, Nothing, False)
            ReportTable.Cols.Add(Props.COGUI, COG)
            ReportTable.Cols.Add(Props.Weight, Weight)

        ElseIf StackAttachLoadType = "Point" Then
            ' Point tables leave out the range columns and keep only description, COG and weight.
            ReportTable.Cols.Add(Props.DescriptionUI, "Total")
            ReportTable.Cols.Add(Props.COGUI, COG)
            ReportTable.Cols.Add(Props.Weight, Weight)
        End If

        Return ReportTable.Output(Nothing, True)

    End Function

    Protected Overridable Function WeightTableLive(TOCLevel As Integer) As ClsOutput_Collection
        Dim ReportTable As New ZalsaDex.Reports.Add.ClsTableData(
            Me.TableLoadType.Where(Function(x) x.WeightLive.IsNotZero()),
            TOCLevel,
            $"{Riser.RiserType}{StackComponent} [{"Live"}]",
            Nothing, "", True, True, True)

        If StackAttachLoadType = "Uniform" Then
            ReportTable.Cols.Add(Props.DescriptionUI, "Total")
            ReportTable.Cols.Add({Props.TopElevUI, Props.BotElevUI, Props.Length, Props.WtLiveUniformUI}, Nothing, False)
            ReportTable.Cols.Add(Props.COGUI, COGLive)
            ReportTable.Cols.Add(Props.WeightLiveUI, WeightLive)

        ElseIf StackAttachLoadType = "Point" Then
            ReportTable.Cols.Add(Props.DescriptionUI, "Total")
            ReportTable.Cols.Add(Props.COGUI, COGLive)
            ReportTable.Cols.Add(Props.WeightLiveUI, WeightLive)
        End If

        Return ReportTable.Output(Nothing, True)

    End Function

    Public Overridable Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Dim tmp As New Dictionary(Of String, WeightDetails)
        For Each LoadtypeTmp As String In LoadTypesUsed()
            ' Overwrites the shared LoadType, which stays at the last type used after the loop
            ' ends.
            LoadType = LoadtypeTmp
            Dim WD As WeightDetails = Me.WeightDetails(TOCLevel)
            If WD IsNot Nothing Then
                tmp.Add(LoadtypeTmp, WD)
            End If

            ' The live weight sums WeightLive over the current load type's items only.
            Dim wtLive As Double = TableLoadType.Sum(Function(x) x.WeightLive)
            ' A "Live" entry is added only while handling "Dead" and only if that live sum is
            ' non-zero, so at most one "Live" key is added. If an item also has LoadType "Live",
            ' Add throws on the duplicate key.
            If LoadtypeTmp = "Dead" AndAlso wtLive.IsNotZero() Then
                Dim COGLive As Double
                If Not wtLive.IsZero() Then
                    COGLive = TableLoadType.Sum(Function(x) x.WtCOGLive) / wtLive
                Else
                    COGLive = 0
                End If
                ' Puts the live weight and COG into a WeightDetails entry with the live loads, the
                ' live table and the same dynamic loads as the dead entry.
                tmp.Add("Live", New WeightDetails(
                        "Live",
                        StackComponent,
                        wtLive,
                        COGLive,
                        MemberJointLoadsLive(),
                        WeightTableLive(TOCLevel),
                        MemberJointLoadsDynamic()))
            End If
        Next

        Return tmp
    End Function


    Public Overridable Function WeightDetails(TOCLevel As Integer) As WeightDetails
        ' Every part of the result uses the current LoadType, so Weights sets it before calling
        ' this.
        Return New WeightDetails(LoadType, StackComponent, Weight, COG(), MemberJointLoads(), OutputWeightTable(TOCLevel), MemberJointLoadsDynamic())
    End Function


    Public Overridable Sub UpdateWindArea() Implements IWindArea.UpdateWindArea
        ' Only items with a top elevation above zero get their wind area updated.
        Me.Where(Function(x) x.TopElev > 0).ForEach(Sub(x) x.UpdateWindArea())
    End Sub

    Public Overridable Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection Implements IWindArea.OutputWindArea
        ' Items that do not implement IWindArea are skipped. The outputs of the rest are flattened
        ' in item order into one collection.
        Return New ClsOutput_Collection(Me.Where(Function(x) TypeOf x Is IWindArea).SelectMany(Function(x) CType(x, IWindArea).OutputWindArea(TOCLevel)))
    End Function

    ''' <summary>
    ''' Each read rebuilds the set from the items. AddUnique merges entities shared between items.
    ''' </summary>
    Public ReadOnly Property ElevationEntities As ElevationEntities Implements IElevationEntities.Entities
        Get
            If Me.HasItems() Then
                ' Assigning to the property name sets the Get's return value. A new set is built
                ' on every read, so changes to one returned set do not carry over to the next
                ' read.
                ElevationEntities = New ElevationEntities
                For Each item As T In Me
                    ElevationEntities.AddUnique(item.ElevationEntities)
                Next
                Return ElevationEntities
            Else
                Return New ElevationEntities
            End If
        End Get
    End Property

End Class

<Serializable>
Public MustInherit Class StackAttachDiscreteCollection(Of T As {StackAttachBase, New})
    Inherits StackAttachBaseCollection(Of T)

    Public Overridable Sub FileIO(Prefix As String)

        ' Runs the discrete extraction on this collection first, then reads or writes the items
        ' under the key Prefix & FileIOKey, with FileIOCounter as the count key.
        ValretroFileIO.FileIOExtractionDiscrete(Of T)(Me)
        ValretroFileIO.FileIOCollection(Of T)(Me, Prefix & FileIOKey, FileIOCounter, "_", 0)

    End Sub

End Class


<Serializable>
Public MustInherit Class StackAttachRangeSingleCollection(Of T As {StackAttachBase, New})
    Inherits StackAttachBaseCollection(Of T)

    Public Overridable Sub FileIO(Prefix As String)

        ' The range-single extraction runs before the same shared collection file IO used by the
        ' other two subclasses.
        ValretroFileIO.FileIOExtractionRangeSingle(Of T)(Me)
        ValretroFileIO.FileIOCollection(Of T)(Me, Prefix & FileIOKey, FileIOCounter, "_", 0)

    End Sub
End Class

<Serializable>
Public MustInherit Class StackAttachRangeDoubleCollection(Of T As {StackAttachBase, New})
    Inherits StackAttachBaseCollection(Of T)

    Public Overridable Sub FileIO(Prefix As String)

        ' The range-double extraction runs before the same shared collection file IO used by the
        ' other two subclasses.
        ValretroFileIO.FileIOExtractionRangeDouble(Of T)(Me)
        ValretroFileIO.FileIOCollection(Of T)(Me, Prefix & FileIOKey, FileIOCounter, "_", 0)

    End Sub

End Class
