''' <summary>
''' Holds the point loads applied to one nozzle on a stack and turns them into stack-level results
''' and report tables. Each load is transformed from its own axes to global axes at the stack
''' centerline. The transform uses the parent nozzle's elevation, the stack OD there, and the
''' nozzle's tilt, orientation and length. From that come the vertical load, shear, moment and a
''' base moment for a self-supported stack. Global_Worst_Load picks the governing case per load
''' type, and TransformedLoadTable uses it to star those rows. InputEchoNozzle joins the input echo
''' with that table.
''' </summary>
<Serializable()> Public Class ClsNozzleLoad_Collection
    Inherits StackAttachDiscreteCollection(Of ClsNozzleLoad)
    Implements IUserInputs

    ''' <summary>
    ''' A new collection starts with the nozzle-load header, the point load type and this file key.
    ''' </summary>
    Public Sub New()
        Defaults()
    End Sub 'New

    Private Sub Defaults()
        Me.Header = "Nozzle Loads"
        Me.StackAttachLoadType = "Point"
        Me.FileIOKey = "NozzleLoads_"
    End Sub 'Defaults

    ''' <summary>
    ''' Holds the last value set through NomDiaDual; the setter also copies it onto each load
    ''' present at that moment, so loads added afterwards do not receive it from here.
    ''' </summary>
    Private _NomDiaDual As String
    Public Property NomDiaDual() As String
        Get
            Return _NomDiaDual
        End Get
        Set(ByVal Value As String)
            _NomDiaDual = Value
            For Each NozLoad As ClsNozzleLoad In Me
                NozLoad.APINomDiaDual = Value
            Next NozLoad
        End Set
    End Property


    ''' <summary>
    ''' Parent nozzle found through the Parents lookup; InputEchoNozzle relies on it for the
    ''' description and for the transformed table.
    ''' </summary>
    Private Function Nozzle() As ClsNozzle
        Return Parents.GetParent(Of ClsNozzle)(Me)
    End Function

    ''' <summary>
    ''' Among loads of LoadType (empty matches every load), picks the one with the largest signed
    ''' base moment Mz + Fx·Elevation after transforming to the stack centerline. Example at
    ''' elevation 30: Mz 10000 with Fx 200 gives 16000, and Mz 4000 with Fx 500 gives 19000, so the
    ''' second wins. Returns a new load holding only Fx, Fy and Mz, and sets Worst_Index to its
    ''' collection position. With no match it returns a zero load and leaves Worst_Index unchanged;
    ''' any exception returns Nothing.
    ''' </summary>
    Public Function Global_Worst_Load(ByVal Nozzle As ClsNozzle, ByRef Worst_Index As Integer, Optional ByVal LoadType As String = "") As ClsNozzleLoad
        Try
            Dim ListMy As New List(Of Double)
            Dim ListMx As New List(Of Double)
            Dim ListFx As New List(Of Double)
            Dim ListFy As New List(Of Double)
            Dim ListIndex As New List(Of Double)

            Dim Worst_Load As New ClsNozzleLoad With {.Parent = Me}
            For Load_Index = 0 To Me.Count - 1
                Dim AppliedLoad = Me(Load_Index)
                ' An empty filter takes every load; otherwise only loads whose LoadType matches
                ' exactly are ranked.
                If LoadType = "" Or (LoadType <> "" And LoadType = AppliedLoad.LoadType) Then
                    'Stack Properties
                    Dim Stack_OD_ft As Double = Nozzle.RiserDims.FindOD(Nozzle.Elevation, 0).Feet
                    'Apply Load
                    Dim L_NozLoad As ClsNozzleLoad = AppliedLoad.TransformLocalToGlobal("Centerline of Stack", Stack_OD_ft, Nozzle.Tilt.Degrees, Nozzle.Orientation.Degrees, Nozzle.NozLen())
                    'Get Moment and Shear About Stack Centerline
                    Dim Fx = L_NozLoad.Stack_Shear()
                    Dim Mz = L_NozLoad.Stack_Mom()
                    Dim Fy = L_NozLoad.Stack_Ver()
                    'Combine Moment and Shear to Get Total Moment at Base of Stack (For Self Supported Case)
                    Dim Moment_ToBase = Mz + Fx * Nozzle.Elevation
                    ' Only this list decides the winner; the other lists are read back at the same
                    ' position.
                    ListMy.Add(Moment_ToBase)
                    ListMx.Add(Mz)
                    ListFx.Add(Fx)
                    ListFy.Add(Fy)
                    ' Keeps the position in Me, since after filtering the list positions no longer
                    ' line up with the collection.
                    ListIndex.Add(Load_Index)
                End If
            Next Load_Index
            'Find Load That creates Greatest Total Moment at Base
            If ListMy.Count > 0 Then
                ' IndexOf returns the first occurrence, so on a tie the earliest matching load
                ' wins.
                Dim Worst_ListIndex = ListMy.IndexOf(ListMy.Max)
                With Worst_Load
                    .Fx = ListFx(Worst_ListIndex)
                    .Fy = ListFy(Worst_ListIndex)
                    ' Mz is the stack moment kept in ListMx, not the base moment used for the
                    ' ranking.
                    .Mz = ListMx(Worst_ListIndex)
                End With
                ' Converts the stored Double back into the Integer ByRef argument.
                Worst_Index = ListIndex(Worst_ListIndex)
            End If
            Return Worst_Load
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Among loads whose LoadType equals the argument exactly (no empty-string wildcard here),
    ''' finds the smallest vertical load at the stack centerline; for example, 1500, -800 and 300
    ''' give -800. The returned new load carries only that Fy and the LoadType. With no match it
    ''' keeps default values, and any exception returns Nothing.
    ''' </summary>
    Public Function Global_Worst_DeadWt(ByVal Nozzle As ClsNozzle, ByVal LoadType As String) As ClsNozzleLoad
        Try
            Dim List_MinWeight As New List(Of Double)

            Dim Worst_Load As New ClsNozzleLoad With {.Parent = Me}
            For Each AppliedLoad As ClsNozzleLoad In Me
                If AppliedLoad.LoadType = LoadType Then
                    'Stack Properties
                    Dim Stack_OD_ft As Double = Nozzle.RiserDims.FindOD(Nozzle.Elevation, 0).Feet
                    'Apply Load
                    Dim L_NozLoad As ClsNozzleLoad = AppliedLoad.TransformLocalToGlobal("Centerline of Stack", Stack_OD_ft, Nozzle.Tilt.Degrees, Nozzle.Orientation.Degrees, Nozzle.NozLen())
                    'Get Vertical Load At Stack Centerline
                    Dim Ver = L_NozLoad.Stack_Ver()
                    List_MinWeight.Add(Ver)
                End If
            Next AppliedLoad
            If List_MinWeight.Count > 0 Then
                Dim Worst_MinWeight = List_MinWeight.Min
                With Worst_Load
                    .Fy = Worst_MinWeight
                    .LoadType = LoadType
                End With
            End If
            Return Worst_Load
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Applied Nozzle Loads To Stack And Nozzle
    ''' </summary>
    Public Function TransformedLoadTable(ByVal TOC As String, ByVal Description As String, ByVal Nozzle As ClsNozzle) As ClsOutput_Collection
        'Declare
        Dim Descriptions As New List(Of Object)

        ' Each list is one table column and gets one entry per load in the loop below, so all of
        ' them stay row-aligned.
        Dim Fx, Fy, Fz As New List(Of Double)
        Dim Mx, My, Mz As New List(Of Double)
        Dim Blank, Stars As New List(Of Object)
        Dim Stack_Ver, Stack_Mom, Stack_Shear, Stack_Moment_ToBase As New List(Of Double)
        Dim LoadsApplied, WRC As New List(Of Object)
        'Table Num List
        Dim ListTableNum As New List(Of Integer)
        Dim LocorGlob, WRC107 As New List(Of Object)
        'Nozzle OD
        Dim Nozzle_OD As Double = Nozzle.RiserDims.FindOD(Nozzle.Elevation, 0).Feet

        'Get List Of Different Load Types
        Dim SortedList_Names As List(Of String) = (From Load In Nozzle.NozLoads Select Load.LoadType).Distinct.ToList()

        ' No load types means no loads, so an empty output collection is returned instead of a
        ' table.
        If SortedList_Names.Any Then
            Dim WorstLoadIndex As New Dictionary(Of String, Integer)
            ' One index variable is reused for every type; each distinct type comes from an
            ' existing load, so the call normally overwrites it before it is stored.
            Dim L_WorstCase_Index = 0
            For Each L_String In SortedList_Names
                ' Only the ByRef index is kept here; the returned worst load is discarded, and the
                ' index later decides which row gets a star.
                Nozzle.NozLoads.Global_Worst_Load(Nozzle, L_WorstCase_Index, L_String)
                WorstLoadIndex.Add(L_String, L_WorstCase_Index)
            Next

            'LoopEveryLoad
            For Load_Number As Integer = 0 To Me.Count - 1
                Dim L_NozLoad = Me(Load_Number)
                Dim TableData As New ClsOutput_Collection
                'Local To Global
                Dim Tg_NozLoad = L_NozLoad.TransformLocalToGlobal("Centerline of Stack", Nozzle_OD, Nozzle.Tilt.Degrees, Nozzle.Orientation.Degrees, Nozzle.NozLen())
                'TruncateString & Add To List(s)
                If L_NozLoad.Description = Nothing Then L_NozLoad.Description = "" 'Added 9/21/2023 - For HtM2 Import
                ' Descriptions longer than 15 characters are cut to their first 15 for the column
                ' width.
                If L_NozLoad.Description.Length > 15 Then
                    Descriptions.Add(Left(L_NozLoad.Description, 15))
                ElseIf L_NozLoad.Description = "" Then
                    Descriptions.Add("")
                Else
                    Descriptions.Add(L_NozLoad.Description)
                End If

                '-------------------------------------------------
                '-------------------------------------------------
                '-------------------------------------------------
                'Force& Moment Components
                Fx.Add(Tg_NozLoad.Fx / 1000)
                ' Like Fx above, each component is divided by 1000 to match the kip and kip-ft
                ' columns; for example, 2500 becomes 2.5.
                Fy.Add(Tg_NozLoad.Fy / 1000)
                Fz.Add(Tg_NozLoad.Fz / 1000)
                Mx.Add(Tg_NozLoad.Mx / 1000)
                My.Add(Tg_NozLoad.My / 1000)
                Mz.Add(Tg_NozLoad.Mz / 1000)

                'Effective Nozzle Loads Applied To Stack
                '-------------------------------------------------
                '-------------------------------------------------
                'Also Used In Void Cut Out Case That Stack Applied Tog Nozzle
                'but end result is same - Force & Adjustment Forces To Stack Centerline
                '---------------------
                Select Case L_NozLoad.LoadsApplied 'Noz Shell Junction 1 row space wider - squashes other columns to small
                    Case Is = "Nozzle-Shell Junction"
                        LoadsApplied.Add("Noz-Shell Junct")
                    Case Else
                        LoadsApplied.Add(L_NozLoad.LoadsApplied)
                End Select
                '-------------------------------------------------
                '-------------------------------------------------
                '-------------------------------------------------

                WRC.Add(L_NozLoad.LoadType)
                ListTableNum.Add(Load_Number + 1) : Blank.Add("|")
                LocorGlob.Add(L_NozLoad.Locorglob)
                WRC107.Add(ValretroFunctions.Boolean_To_YesNo(Nozzle.WRC107()))
                'Add Moments To List
                Stack_Mom.Add(Tg_NozLoad.Stack_Mom() / 1000)
                Stack_Ver.Add(Tg_NozLoad.Stack_Ver() / 1000)
                Stack_Shear.Add(Tg_NozLoad.Stack_Shear() / 1000)
                ' Base moment in the same scaled units. Stack_Mom 12000 plus shear 500 at
                ' elevation 40 gives 12 + 20 = 32.
                Stack_Moment_ToBase.Add((Tg_NozLoad.Stack_Mom() / 1000) + (Tg_NozLoad.Stack_Shear() * Nozzle.Elevation / 1000))

                ' Stars the row whose collection index was recorded as worst for its load type.
                If Load_Number = WorstLoadIndex(L_NozLoad.LoadType) Then
                    Stars.Add("*")
                Else
                    Stars.Add(" ")
                End If

                'Space Output Table
                TableData.AddBlank()
            Next
            '-------------------------------------------------
            'Declare Parameters-------------------------------
            '-------------------------------------------------
            Dim Px = New Parameter(Html.Subscript("F", "x"), "")
            Dim Py = New Parameter(Html.Subscript("F", "y"), "")
            Dim Pz = New Parameter(Html.Subscript("F", "z"), "")
            Dim Pmx = New Parameter(Html.Subscript("M", "x"), "")
            Dim Pmy = New Parameter(Html.Subscript("M", "y"), "")
            Dim Pmz = New Parameter(Html.Subscript("M", "z"), "")
            'Global
            Dim LocOrGlob_String As String = "transformed to Global & Stack Centerline"
            ' Each global symbol's description is built from the matching local parameter followed
            ' by LocOrGlob_String.
            Dim Pfx = New Parameter(Html.Subscript("F", "xC"), $"{Px} {LocOrGlob_String}")
            Dim Pfy = New Parameter(Html.Subscript("F", "yC"), $"{Py} {LocOrGlob_String}")
            Dim Pfz = New Parameter(Html.Subscript("F", "zC"), $"{Pz} {LocOrGlob_String}")
            Dim Pmxg = New Parameter(Html.Subscript("M", "xC"), $"{Pmx} {LocOrGlob_String}")
            Dim Pmyg = New Parameter(Html.Subscript("M", "yC"), $"{Pmy} {LocOrGlob_String}")
            Dim Pmzg = New Parameter(Html.Subscript("M", "zC"), $"{Pmz} {LocOrGlob_String}")
            'Force& Moment On StackComponent = General
            Dim PV = New Parameter("V", $"Vertical Load @ Nozzle Elev: {Pfy}")
            ' S and M are resultants of the two horizontal components; for example, Fxc 3 and Fzc
            ' 4 give S = 5.
            Dim PS = New Parameter("S", $"Shear Load @ Nozzle Elev: [{Pfx.Superscript("2")}+{Pfz.Superscript("2")}]{Html.Superscript("", "0.5")}")
            Dim PM = New Parameter("M", $"Moment Load @ Nozzle Elev: [{Pmxg.Superscript("2")}+{Pmzg.Superscript("2")}]{Html.Superscript("", "0.5")}")
            ' Describes the same sum computed for Stack_Moment_ToBase in the loop.
            Dim PMtb = New Parameter(Html.Subscript("M", "base"), $"Moment @ base if Self Supported*: {PM}+{PS}•Elev")
            '-------------------------------------------------
            '------------------------------------------------
            'Transposing For Output
            '------------------------------------------------
            'Add Load  (Horz - Double) Table to Output
            Dim Table As New Reports.Add.ClsTableData(Me, 2, TOC, Description,
                                                "Transformation of Loads to Global Coordinates and at Stack Centerline", False, True, True)
            ' Column order fixes the table layout; each column takes one of the row-aligned lists
            ' filled above.
            Table.Cols.AddInteger(ListTableNum, "Load", "Num")
            Table.Cols.AddCol("Description", "", PublicUnits.Unit.[String], 0, 1, Descriptions)
            Table.Cols.AddCol("Load", "Type", PublicUnits.Unit.[String], 1, 1, WRC)
            Table.Cols.AddCol(" ", " ", PublicUnits.Unit.[String], 1, 1, Stars)
            Table.Cols.AddDouble(Pfx.Parameter, "", PublicUnits.Unit.Force.Kip_KN, Fx)
            Table.Cols.AddDouble(Pfy.Parameter, "", PublicUnits.Unit.Force.Kip_KN, Fy)
            Table.Cols.AddDouble(Pfz.Parameter, "", PublicUnits.Unit.Force.Kip_KN, Fz)
            Table.Cols.AddDouble(Pmxg.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, Mx)
            Table.Cols.AddDouble(Pmyg.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, My)
            Table.Cols.AddDouble(Pmzg.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, Mz)
            ' The bar column separates the transformed components from the resulting stack loads.
            Table.Cols.AddCol("|", "", PublicUnits.Unit.[String], 2, 1, Blank)
            Table.Cols.AddDouble(PV.Parameter, "", PublicUnits.Unit.Force.Kip_KN, Stack_Ver)
            Table.Cols.AddDouble(PS.Parameter, "", PublicUnits.Unit.Force.Kip_KN, Stack_Shear)
            Table.Cols.AddDouble(PM.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, Stack_Mom)
            Table.Cols.AddDouble(PMtb.Parameter, "", PublicUnits.Unit.Moment.Kft_KNm, Stack_Moment_ToBase)
            Table.Notes.AddLine("Equivalent Nozzle Loads Applied on Stack:")
            Table.Notes.Add2Col(Pfx, Pmxg, Pfy, Pmyg, Pfz, Pmzg, PV, PS, PM, PMtb)
            Table.Notes.AddLine("** If there are no lateral guides or guy wires this is the moment at base")
            ' True only when some load type appears more than once, which is when the stars
            ' actually choose among loads.
            If Multiple_LoadTypes() Then
                Table.Notes.AddLine("")
                Table.Notes.AddLine("* Next to Load type indicates that is load case used in Stack Analysis")
                Table.Notes.AddLine($"  Worst case for each load type produces highest {PMtb}")
            End If
            Return Table.Output(Nothing, True)

        Else
            Return New ClsOutput_Collection
        End If
    End Function

    ''' <summary>
    ''' Compares every pair of loads and returns True at the first pair sharing a LoadType. An empty
    ''' or all-distinct collection gives False, and any exception gives True.
    ''' </summary>
    Private Function Multiple_LoadTypes() As Boolean
        Try
            For Item_Num = 0 To Me.Count - 1
                For Item_Num2 = Item_Num + 1 To Me.Count - 1
                    If Me(Item_Num).LoadType = Me(Item_Num2).LoadType Then
                        Multiple_LoadTypes = True
                        Exit Function
                    End If
                Next Item_Num2
            Next Item_Num
        Catch ex As Exception
            Multiple_LoadTypes = True
            Exit Function
        End Try
        Multiple_LoadTypes = False
    End Function
    ''' <summary>
    ''' Builds the header from the nozzle number and, when it is not blank, the nozzle description.
    ''' It echoes the inputs only if there are loads. The transformed table is appended either way,
    ''' and that table is itself empty when there are no loads.
    ''' </summary>
    Public Function InputEchoNozzle(ByVal TOCLevel As Integer, ByVal RiserType As String, ByVal NozzleNum As Integer) As ClsOutput_Collection

        Header = $"Nozzle # {NozzleNum} Nozzle Loads{If(Nozzle()?.Desc.IsBlank(), "", $" : {Nozzle().Desc}")}"
        Dim Output = If(Me.Count > 0, InputEchoBuilderCollection(TOCLevel, RiserType, Me.Props.UIEntries, Nothing, False), New ClsOutput_Collection)
        Dim TOC = $"{Riser().Name}Nozzle # {NozzleNum} Loads"
        Dim Description = $"{RiserType}Nozzle # {NozzleNum} Nozzle Loads Transformation{If(Nozzle()?.Desc.IsBlank(), "", $" : {Nozzle().Desc}")}"
        Output.Add(TransformedLoadTable(TOC, Description, Nozzle()))
        Return Output
    End Function

    ''' <summary>
    ''' Weight summary limited to loads of the table's load type whose weight is not zero within
    ''' 0.0001; the description column ends in a Total row beside the collection's COG and weight.
    ''' </summary>
    Protected Overrides Function OutputWeightTable(TOCLevel As Integer) As ClsOutput_Collection
        Dim Table As New Reports.Add.ClsTableData(Me.TableLoadType.Where(Function(x) x.Weight.IsNotZero(0.0001)),
                                                TOCLevel, $"{Riser().RiserType}{StackComponent} [{LoadType}]", Nothing, "", True, True, True)
        Table.Cols.Add(Me.Props.DescriptionUI, "Total")
        Table.Cols.Add(Me.Props.COGUI, COG())
        Table.Cols.Add(Me.Props.Weight, Weight())
        Return Table.Output(Nothing, True)
    End Function
End Class
