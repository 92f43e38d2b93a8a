' Runs the Eurocode EN 1991-1-4 cross-wind vortex shedding check for a stack and produces report
' output, equivalent static loads and results stored on the current dynamic mode. Vortex_Select
' makes one pass per stack arrangement: it clears the cached collections, then runs either
' Vortex_Method1 (Approach 1, with iterated correlation lengths) or Vortex_Method2 (simplified
' Approach 2). Most quantities are built on demand as Parameter objects from the shared DynMode,
' FEA, Riser, DampCriteria and Wind state. Nodes, antinodes, correlation lengths and the
' mode-shape data collections are cached in backing fields, and ClearBackingFields empties them.
' The displacement Yf feeds back into the correlation-length iteration, and that iteration in turn
' sets B and Zcr, and through them Vc, Re, Sc and Clat. Loads from the governing displacement are
' written into StaticLoads and copied onto each arrangement.
Imports System.Windows.Media

<Serializable> Public Class ClsVortex_Euro
    Inherits VortexBase
    Implements IVortexStandard

    ''' <summary>
    ''' For EN 1991-1-4.  Two methods exist, the simplified method which is available to the user via 
    ''' the checkbox in the UI Tree.  If the checkbox is checked then all calculations are performed using the simplified method from Para E.1.5.3.
    ''' If the box is not checked then the more robust method from E.1.5.2 is utilized.  
    ''' Para E.1.5.3 states that this methodology is only applicable to a single cantilevered stack.
    ''' </summary>
    Public Sub New()
        ' Title supplies both the default value and the Description of the title UI entry built
        ' next.
        Title = "Standard: EN 1991-1-4"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, PublicUnits.Unit.String, Title,
                              "Eurocode: EN 1991-1-4:2005 'Actions on Structures'", "TitleUI") With {.Description = Title}
        ' Spacing only enters the group branches of St and Clat, so its entry is shown only while
        ' Arrangement is "Group".
        SpacingUI = New UIEntry(Me, "Spacing", PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, "D",
                                CStr(SpacingToolTip), "SpacingUI") With {
                                    .Description = CStr(SpacingDesc),
                                    .SetVisibility = Function(x As ClsVortex_Euro) x.Arrangement = "Group"}
        ' Long help text passed to the Simplified checkbox below.
        Text_Simp = MultiLine({"The simplified method is referring to Para E.1.5.3 'Approach 2', which is applicable",
                               "to only the first mode of vibration for a cantilevered structure such as a chimney.",
                               "If the simplified box is Unchecked, then the more thorough method of Para E.1.5.2",
                               "'Approach 1' is utilized."})
        ' Simplified is tested directly in If statements throughout the class. It switches how B
        ' and Zcr are found, makes CorLenMax return 0, and chooses between Vortex_Method1 and
        ' Vortex_Method2.
        Simplified = New Units.Boolean(Me, "Simplified", "Use the simplified method found in Para E.1.5.3 'Approach 2'", Text_Simp, "Simplified")
        Wind = New Wind_Euro
        ' These start as empty lists rather than Nothing. The lazy Antinodes and Nodes getters
        ' therefore only query DynMode after ClearBackingFields has set the fields back to
        ' Nothing, which Vortex_Select does before each method runs.
        _Antinodes = New List(Of Double)
        _Nodes = New List(Of Double)
        ' m and mtot carry a value of 0. They act as symbols and column headers in
        ' VortexLoadTable; the actual weights come from EuroVortexLoads.
        m = New Parameter("m", "Uniform Weight", 0, PublicUnits.Unit.Weight.LbPerFt_KgPerm, "ENGLISH")
        mtot = New Parameter(Html.Subscript("m", "tot"), "Total Weight", 0, PublicUnits.Unit.Weight.Lb_Kg.Places0, "ENGLISH")
        _Elevations = New List(Of Double)
        ' Phi is likewise only a column header; each element's mode-shape value is read per
        ' element in VortexLoadTable.
        Phi = New Parameter("φ", "Mode Shape", 0, PublicUnits.Unit.None.Places3, "ENGLISH")
        ' Eo is listed in the simplified method's output. GetNCycles builds its own E0 with the
        ' same 0.3 bandwidth factor.
        Eo = New Parameter(Html.Subscript("E", "0"), $"Bandwidth factor: 0.3 [{Ref.Eqn} E.10]", 0.3, "NONE", PublicUnits.Unit.None.Places3)
        Arrangement = "Single"
        Spacing = 0
        Custom_S = 0.2
        ' By default the detailed Approach 1 of E.1.5.2 is used.
        Simplified.Value = False
        ' Two modes matches Validate's rule that Approach 1 needs at least two modes.
        NumOfModes_Vortex = 2
        Code_Vortex = "Code_Vortex_Euro"
        Header = "Vortex Euro"

        ' Leaves validation enabled once construction is done, so Validate only does work after
        ' the object is fully set up.
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds a fresh instance and copies Simplified and the cached correlation lengths itself.
    ''' Everything else is copied by CloneBase.
    ''' </summary>
    Public Overloads Function Clone() As ClsVortex_Euro
        Dim V_Copy As New ClsVortex_Euro

        V_Copy.Simplified.Value = Simplified.Value
        ' A Nothing cache stays Nothing, so the copy rebuilds its correlation lengths on first
        ' access.
        V_Copy._CorrelationLengths = If(_CorrelationLengths Is Nothing, Nothing, _CorrelationLengths.Clone())

        With V_Copy
            ' CloneBase is called on this instance, with the new copy as its target; the With
            ' block only scopes the return.
            CloneBase(V_Copy)
            Return V_Copy
        End With
    End Function

    ''' <summary>
    ''' Every setting key shares the "EURO." prefix so it stays apart from other standards' entries.
    ''' Each LineIO call pairs a key with its backing field and the default used when no value is
    ''' present.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IVortexStandard.FileIO
        prefix &= "EURO."
        ValretroFileIO.LineIO(prefix & "GROUP", _Arrangement, "Single")
        ValretroFileIO.LineIO(prefix & "SPACING", _Spacing, 0.0)
        ValretroFileIO.LineIO(prefix & "CUSTOM_S", _Custom_S, 0.2)
        Simplified.All.LineIO(prefix & "Simplified", False)
        ValretroFileIO.LineIO(prefix & "NUMOFMODES_VORTEX", _NumOfModes_Vortex, 2)
        ShowAllCases.All.LineIO(prefix & "SHOWALLCASES", False)
    End Sub

    Private ReadOnly Property Antinodes As List(Of Double)
        Get
            ' Antinode elevations from DynMode are scaled by 0.304801 to metres, the inverse of
            ' the 3.2808 m=>ft factor used in B.
            If _Antinodes Is Nothing Then _Antinodes = List_Factor(DynMode.Find_AntiNodes(), 0.304801)
            Return _Antinodes
        End Get
    End Property

    Private ReadOnly Property Nodes As List(Of Double)
        Get
            ' Uses Find_Nodes(True). SummarizeNodesAntiNodes calls Find_Nodes(False) for its own
            ' table, so the two lists can differ.
            If _Nodes Is Nothing Then _Nodes = List_Factor(DynMode.Find_Nodes(True), 0.304801)
            Return _Nodes
        End Get
    End Property

    ''' <summary>
    ''' Gives the index of the correlation length with the largest Yf, which is the worst case used
    ''' for results, loads and cycles. It is 0 when the simplified method is on or the strakes pass
    ''' every check.
    ''' </summary>
    Private ReadOnly Property CorLenMax As Integer
        Get
            If Simplified Then
                Return 0
            ElseIf IsStraked() AndAlso AreStrakesAcceptable().Value Then
                Return 0
            Else
                ' Max starts at 0, so if no Yf is positive the index stays 0. For example, Yf
                ' values 0.012, 0.030 and 0.021 return index 1.
                Dim Max As Double
                Dim Imax As Integer
                For i = 0 To CorrelationLengths.Count - 1
                    ' Each Yf(i) call rebuilds K, Kw, Clat, St and Sc from scratch, so this loop
                    ' repeats the whole displacement calculation once per correlation length.
                    Dim Yfi As Parameter = Yf(i)
                    If Yf(i).Value > Max Then
                        Max = Yfi
                        Imax = i
                    End If
                Next
                Return Imax
            End If
        End Get
    End Property

    Private _CorrelationLengths As CorrelationLengthCollection
    ''' <summary>
    ''' Built lazily. Each correlation length is solved by fixed-point iteration: assume a
    ''' displacement Yf, derive the correlation length from Table E.4, recompute Yf with E.7, and
    ''' repeat until it settles.
    ''' </summary>
    Public ReadOnly Property CorrelationLengths() As CorrelationLengthCollection
        Get
            If _CorrelationLengths Is Nothing Then

                Dim Change As Double
                ' XP holds the previous displacement guess. It is reset to 0.1 for each
                ' correlation length, so the first change is measured from 0.1.
                Dim XP As Double = 0.1

                ' Created from the antinode elevations with the starting guess. The backing field
                ' is assigned before the loop, so calls to B, Zcr and Yf made inside the loop see
                ' this collection instead of building another.
                _CorrelationLengths = New CorrelationLengthCollection(Antinodes, XP, Riser)

                For Each Cor As CorrelationLength In _CorrelationLengths
                    XP = 0.1
                    Dim Iterations As Integer = 0
                    Dim i As Integer = 0

                    ' Yf, B and Zcr take a position in the collection, so the current item's index
                    ' is looked up once and reused on every pass.
                    Dim LjGuessIndex As Integer = _CorrelationLengths.IndexOf(Cor)
                    Do
                        Dim B As Parameter = Cor.B(True)
                        ' The first row records the assumed starting value; later rows record the
                        ' value recalculated with E.7.
                        If Iterations.IsZero Then
                            Cor.CorrelationIterations.Items(i).Description = $"Assume {Yf(LjGuessIndex)}={Cor.Yf.ToString_None4} & Calc {Cor.Lj(False)} using {Ref.Tbl} E.4"
                        Else
                            Cor.CorrelationIterations.Items(i).Description = $"Calculate {Yf(LjGuessIndex)}={XP.ToString_None4} using {Ref.Eqn} E.7"
                        End If
                        ' i moves to the current item count. The next pass then labels the
                        ' iteration row that has been added by that time.
                        i = Cor.CorrelationIterations.Items.Count

                        ' Yf reads B and Zcr from this same Cor, so the new displacement reflects
                        ' the correlation length implied by the current Cor.Yf.
                        Dim Yfi As Parameter = Yf(LjGuessIndex)
                        ' The iteration converges when Yf moves by less than 0.01 between passes.
                        ' Example: guess 0.1, new Yf 0.045, change 0.055, so Cor.Yf becomes 0.045.
                        ' Next Yf 0.043, change 0.002, so the loop stops and Cor.Yf keeps 0.045.
                        Change = Math.Abs(XP - Yfi)
                        XP = Yfi
                        If Change >= 0.01 Then
                            Cor.Yf = Yfi
                        End If

                        Iterations += 1
                    Loop Until Change < 0.01 Or Iterations = 20

                    Cor.CorrelationIterations.Items.Last.Description = "Converged Solution"
                Next

            End If
            Return _CorrelationLengths
        End Get
    End Property
    ''' <summary>
    ''' Reports one correlation length's iteration history as a table, one column per field of each
    ''' CorrelationIterations row.
    ''' </summary>
    Private Function CorrelationIterationsTable(ByVal CorLenIndex As Integer) As ClsOutput_Collection

        Dim Des As New Parameter("Description", "Description")
        Dim Bi As Parameter = B(CorLenIndex)
        Dim Yfi As Parameter = Yf(CorLenIndex)
        Dim LJ As Parameter = CorrelationLengths(CorLenIndex).Lj(False)
        LJ.Description = $"Correlation Length [{Ref.Tbl} E.4]"
        Dim LJt As Parameter = CorrelationLengths(CorLenIndex).Lj_Top
        Dim LJb As Parameter = CorrelationLengths(CorLenIndex).Lj_Bot
        Dim CorIterations = CorrelationLengths(CorLenIndex).CorrelationIterations
        ' The two ratio parameters have value 0. They only give symbols and descriptions for the
        ' Yf/b and Lj/b columns.
        Dim Ratio1 As New Parameter($"{Yfi}/{Bi}", $"Ratio used to calculate {LJ} using {Ref.Tbl} E.4", 0, PublicUnits.Unit.None.Places3, "ENGLISH")
        Dim Ratio2 As New Parameter($"{LJ}/{Bi}", $"Ratio determined from {Ref.Tbl} E.4 using {Ratio1}", 0, PublicUnits.Unit.None.Places3, "ENGLISH")

        ' Nested two levels below the analysis heading in the table of contents.
        With New Reports.Add.ClsTableData(Me, TOCLevel + 2, $"Solve for Correlation Length # {CorLenIndex + 1}",, "", True, True)
            .Cols.AddOldColMetric(Des, CorIterations.GetListOfObject(Function(x) CStr(x.Description)), 0, "METRIC")
            .Cols.AddOldColMetric(Yfi, CorIterations.GetListOfDouble(Function(x) x.Yf), 2, "METRIC")
            .Cols.AddOldColMetric(Bi, CorIterations.GetListOfDouble(Function(x) x.B), 2, "METRIC")
            .Cols.AddOldColMetric(Ratio1, CorIterations.GetListOfDouble(Function(x) x.Yf_B), 2, "METRIC")
            .Cols.AddOldColMetric(Ratio2, CorIterations.GetListOfDouble(Function(x) x.Lj_b), 2, "METRIC")
            .Cols.AddOldColMetric(LJ, CorIterations.GetListOfDouble(Function(x) x.Lj), 2, "METRIC")
            .Cols.AddOldColMetric(LJt, CorIterations.GetListOfDouble(Function(x) x.Ljt), 1, "METRIC")
            .Cols.AddOldColMetric(LJb, CorIterations.GetListOfDouble(Function(x) x.Ljb), 2, "METRIC")
            .Notes.Add2Col(Bi, Yfi, Ratio1, Ratio2, LJ, LJt, LJb)
            Return .Output()
        End With
    End Function


    ''' <summary>
    ''' Stays Nothing while there are no nodes. PhiDataTable and the K/Kw calculations test for that
    ''' before using it.
    ''' </summary>
    Private ReadOnly Property NodePhiDs() As EuroPhiDataCollection
        Get
            If _NodePhiDs Is Nothing AndAlso Nodes.Count > 0 Then
                _NodePhiDs = New EuroPhiDataCollection(False, FEA.RisElems, Nodes, CorrelationLengths, DynMode, False)

            End If
            Return _NodePhiDs
        End Get
    End Property
    Private _NodePhiDs As EuroPhiDataCollection
    ''' <summary>
    ''' Built with its last flag True, whereas NodePhiDs passes False. K and Kw use it as the
    ''' antinode counterpart of the node data.
    ''' </summary>
    <NonSerialized> Private Shadows _AntiNodePhiDs As EuroPhiDataCollection
    Private ReadOnly Property AntiNodePhiDs() As EuroPhiDataCollection
        Get
            If _AntiNodePhiDs Is Nothing AndAlso Nodes.Count > 0 Then
                _AntiNodePhiDs = New EuroPhiDataCollection(False, FEA.RisElems, Nodes, CorrelationLengths, DynMode, True)

            End If
            Return _AntiNodePhiDs
        End Get
    End Property
    Private _AntiNodePhi2Ds As EuroPhiDataCollection
    ''' <summary>
    ''' Built with its first flag True. K uses it in the denominator of E.9, and PhiDataTable shows
    ''' it as the last column.
    ''' </summary>
    Private ReadOnly Property AntiNodePhi2Ds() As EuroPhiDataCollection
        Get
            If _AntiNodePhi2Ds Is Nothing Then
                _AntiNodePhi2Ds = New EuroPhiDataCollection(True, FEA.RisElems, Nodes, CorrelationLengths, DynMode, True)

            End If
            Return _AntiNodePhi2Ds
        End Get
    End Property

    ''' <summary>
    ''' Gives the element-by-element mode-shape table behind K and Kw. It returns an empty
    ''' collection when there are no nodes.
    ''' </summary>
    Private Function PhiDataTable(Optional TOClevel As Integer = 0) As ClsOutput_Collection

        Dim ElTop As New Parameter(Html.Subscript("El", "top"), $"Elevation at top of Element", 0, PublicUnits.Unit.Elevation.Flex3)
        Dim ElBot As New Parameter(Html.Subscript("El", "bot"), $"Elevation at bottom of Element", 0, PublicUnits.Unit.Elevation.Flex3)
        Dim Mode As New Parameter("φ", $"Average Mode shape for element", 0, PublicUnits.Unit.None.Places4)
        Dim ds As New Parameter("ds", $"Length of Element: {ElTop}-{ElBot}", 0, PublicUnits.Unit.Length.Ft_m_3places)
        If NodePhiDs Is Nothing Then Return New ClsOutput_Collection

        ' Item 0 gives the symbol for the correlation-length column; its unit type is set to three
        ' decimal places before it is shown.
        Dim Phi1 As Parameter = NodePhiDs(0)
        Phi1.UnitType = PublicUnits.Unit.None.Places3
        Dim Phi2 As Parameter = AntiNodePhiDs(0)
        Phi2.UnitType = PublicUnits.Unit.None.Places3

        With New Reports.Add.ClsTableData(Me, TOClevel, "", $"Mode Shape Supporting Calculations used for determination of K and {Html.Subscript("K", "w")}", "", True, True)
            ' Element top elevations, with "Total" given as the label of the summary row.
            .Cols.AddOldColMetric(ElTop, NodePhiDs.Data.GetListOfObject(Function(x) x.TopEl, "Total"), 2, "METRIC")
            .Cols.AddOldColMetric(ElBot, NodePhiDs.Data.GetListOfObject(Function(x) x.BotEl), 2, "METRIC")
            .Cols.AddOldColMetric(ds, NodePhiDs.Data.GetListOfDouble(Function(x) x.Ds, True), 2, "METRIC")
            .Cols.AddOldColMetric(Mode, NodePhiDs.Data.GetListOfObject(Function(x) x.Phi), 2, "METRIC")
            .Cols.AddOldColMetric(Phi1, NodePhiDs.LjList(), 1, "METRIC")
            .Cols.AddOldColMetric(NodePhiDs.Parameter(), NodePhiDs.CalculatedValueList, 2, "METRIC")
            .Cols.AddOldColMetric(Phi2, AntiNodePhiDs.LjList(), 1, "METRIC")
            .Cols.AddOldColMetric(AntiNodePhiDs.Parameter(), AntiNodePhiDs.CalculatedValueList, 2, "METRIC")
            .Cols.AddOldColMetric(AntiNodePhi2Ds.Parameter(), AntiNodePhi2Ds.CalculatedValueList, 2, "METRIC")
            .Notes.Add2Col(ElTop, ElBot, ds, Mode, NodePhiDs(0), AntiNodePhiDs(0), NodePhiDs.Parameter(), AntiNodePhiDs.Parameter(), AntiNodePhi2Ds.Parameter())
            Return .Output()
        End With

    End Function
    Private Property Wind As Wind_Euro
    ''' <summary>
    ''' Length of the straked region in metres, measured from the first strake's bottom to its top.
    ''' It is zero without helical strakes. Example: strakes from 60 ft to 100 ft give 40 ft, which
    ''' is 12.19 m.
    ''' </summary>
    Private ReadOnly Property Ls() As Parameter
        Get
            Dim LenS As Double
            If DampCriteria.Vortex_Device = "Helical Strakes" Then
                With Riser.Strakes.Item(0)
                    LenS = .TopElev - .ElevBot
                End With
            Else
                LenS = 0.0#
            End If

            Return New Parameter(Html.Subscript("L", "s"), "Length of Straked Region", LenS * 0.304801,
                                 PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        End Get
    End Property
    Public Property Title As String
    Public Property TitleUI As UIEntry
    Public Overrides Property SpacingUI As UIEntry

    Public Property Simplified As Units.Boolean
    ''' <summary>
    ''' The settings shown for this standard, listed in this sequence.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries() As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, ArrangementUI, SpacingUI, Simplified, Custom_SUI, ShowAllCases, NumOfModes_VortexUI}
        End Get
    End Property

    ''' <summary>
    ''' Re-checks every input and records errors through ValueMeets. It skips out when
    ''' DisableValidation is already set.
    ''' </summary>
    Public Overrides Sub Validate()

        If DisableValidation Then Exit Sub
        ' Set before any work and cleared at the end, so the property-change notifications raised
        ' below cannot start a second validation pass.
        DisableValidation = True

        ClearErrorsAll()
        ' Approach 1 must consider at least two modes.
        If Not Simplified.Value Then ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, ">=", 2, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)

        Select Case Arrangement
            Case "Custom"
                ' A custom Strouhal number must lie between 0.1 and 0.3 inclusive.
                ValueMeets("Custom_S", Custom_S, ">=", 0.1, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)
                ValueMeets("Custom_S", Custom_S, "<=", 0.3, PublicUnits.Unit.None.Places0, Header, "", False, True, 0.01)
        End Select

        ' Uses the first diameter entry. It falls back to 0 when there is no Riser or no Dims, and
        ' that disables the spacing check.
        Dim Diameter As Double = If(Riser?.Dims Is Nothing, 0.0, Riser.Dims.DiameterCol.Item(0).Diameter)


        If Arrangement = "Group" AndAlso Diameter > 0 Then
            ' Grouped stacks must be spaced more than two diameters apart. For example, a 5 ft
            ' diameter needs spacing over 10 ft.
            ValueMeets("Spacing", Spacing, ">", 2 * Diameter, PublicUnits.Unit.Length.Ft_m_3places, Header, "", True, False, 0.01)
        End If

        If Simplified Then
            ' The simplified method only covers the first mode, so exactly one mode is required.
            ValueMeets("NumOfModes_Vortex", NumOfModes_Vortex, "=", 1, PublicUnits.Unit.Integer, Header, "Since the simplified method is selected this analysis is only applicable to the first mode.  This is not to say that the software has determined that modes 2 and higher can be ignored, that determination can only be made by the designer.  If modes 2 and higher are desired to be checked then the simplified method should not be utilized.", True, False, 0.01)
        End If

        IEntryHelper.RaisePropertyChangedAll(Me)
        DisableValidation = False

    End Sub

    ''' <summary>
    ''' Empties every lazy cache, so the next access recomputes it from the current DynMode,
    ''' arrangement and correlation state.
    ''' </summary>
    Public Overrides Sub ClearBackingFields()

        _CorrelationLengths = Nothing
        _NodePhiDs = Nothing
        _AntiNodePhi2Ds = Nothing
        _AntiNodePhiDs = Nothing
        _Nodes = Nothing
        _Antinodes = Nothing
        _Elevations = Nothing

    End Sub


    ''' <summary>
    ''' Figure E.2 lateral force coefficient as a function of Reynolds number. It is 0.7 up to 3e5,
    ''' 0.2 from 5e5 to 5e6, and 0.3 above 1e7, with log interpolation in the two transition bands.
    ''' For example, Re 2e6 gives 0.2.
    ''' </summary>
    Private Overloads Function Clat0(ByVal CorLenIndex As Integer) As Parameter
        'Figure E.2 of EN 1991-1-4
        Dim Rey As Parameter = Re(CorLenIndex)

        Dim XP As Double
        If Rey <= 300000 Then
            XP = 0.7
        ElseIf Rey > 300000 And Rey <= 500000 Then
            XP = Interpolate_LogLin(300000, Rey, 500000, 0.7, 0.2)
        ElseIf Rey > 500000 And Rey <= 5000000.0# Then
            XP = 0.2
        ElseIf Rey > 5000000 And Rey <= 10000000 Then
            XP = Interpolate_LogLin(5000000, Rey, 10000000, 0.2, 0.3)
        Else
            XP = 0.3
        End If
        Return New Parameter(Html.Subscript("C", "lat0"), $"Lateral Force Coefficient based upon {Rey} [{Ref.Fig} E.2]",
                             XP, PublicUnits.Unit.None.Places3, "ENGLISH")
    End Function


    ''' <summary>
    ''' Works out C_lat for every antinode's correlation length and returns the largest, so the
    ''' result doesn't depend on the index of the caller.
    ''' </summary>
    Private Function Clat() As Parameter
        Dim Vals As New List(Of Parameter)
        Dim Str As String = Html.Subscript("C", "lat(single)")
        For i = 0 To Antinodes.Count - 1
            Dim ClatSingle As Parameter
            'Table E.5 Correlation Length
            Dim Output = New ClsOutput_Collection
            Dim CorLen As CorrelationLength = CorrelationLengths(i)
            Dim Zcr = CorLen.Zcr
            Dim B = CorLen.B(False)
            Dim Vm = Wind.Vm(Zcr)
            Dim Vs = Vc(i)
            Dim Clat01 = Clat0(i)
            ' Ratio of critical to mean wind speed at the middle of the correlation length, used
            ' to choose the Table E.3 case.
            Dim VsVmRat As New Parameter(Html.Subscript("Ratio", Html.Subscript("V", "c")), $"Crtical Wind Velocity Ratio: {Vs}/{Vm} [{Ref.Tbl} E.3]",
                                           Vs / Vm, PublicUnits.Unit.None.Places3, "ENGLISH")


            ' Table E.3: the full C_lat0 applies at ratio 0.83 or below, zero at 1.25 or above,
            ' and a linear taper in between. Example: ratio 1.0 gives (3-2.4)•C_lat0 = 0.6•C_lat0.
            If VsVmRat <= 0.83 Then
                ClatSingle = New Parameter($"{Str}", $"Single Stack: Since {VsVmRat} ≤ 0.83: {Clat01} [{Ref.Tbl} E.3]",
                                      Clat01.Value, PublicUnits.Unit.None.Places3, "NONE")

            ElseIf VsVmRat >= 1.25 Then
                ClatSingle = New Parameter($"{Str}", $"Single Stack: Since {VsVmRat} ≥ 1.25: 0 [{Ref.Tbl} E.3]", 0, PublicUnits.Unit.None.Places3, "NONE")

            Else
                ClatSingle = New Parameter($"{Str}", $"Single Stack: 0.83 ≤ Ratio ≤ 1.25: (3-2.4•{VsVmRat})•{Clat01} [{Ref.Tbl} E.3]",
                                      (3 - 2.4 * VsVmRat) * Clat01.Value, PublicUnits.Unit.None.Places3, "NONE")

            End If
            ClatSingle.OutputPre.Add(VsVmRat)


            Dim LsLbd As Parameter
            ' Strakes that pass every check reduce the coefficient by (1-Ls/H)^3. Example: Ls 12 m
            ' and H 40 m give 0.7^3 = 0.343. Otherwise the factor is 1.
            If AreStrakesAcceptable().Value Then
                LsLbd = New Parameter("α", $"Strake Factor: (1-{Ls}/{H()}{Html.Superscript("", "3")})   [EN 1993-3-2 {Ref.Eqn} B.1]",
                                      (1 - Ls / H()) ^ 3, PublicUnits.Unit.None.Places3, "ENGLISH")
                LsLbd.OutputPre.Add({H(), Ls})
            Else
                LsLbd = New Parameter("α", $"Strake Factor: Since No Strakes use 1.0   [{Ref.Eqn} B.1]", 1, PublicUnits.Unit.None.Places3, "ENGLISH")
            End If

            Dim AoverBFcn As Parameter
            Dim Gr As String = Html.Subscript("F", "group")
            ' Spacing is in feet and b in metres, hence the 0.304801 factor. Example: 20 ft
            ' spacing and b 1.5 m give a/b 4.06, which falls in the 1.5 band.
            If Arrangement = "Group" Then
                Dim AOverB = New Parameter("a/b", "Ratio of stack spacing to stack diameter", Spacing * 0.304801 / B, PublicUnits.Unit.None.Places2, "ENGLISH")
                Dim AOverB_Out As New ClsOutput_Collection From {
                   AOverB
                }

                Select Case AOverB
                    ' Below 1 the standard requires testing. The factor of 1000 flags this case in
                    ' the output rather than giving a usable coefficient.
                    Case Is < 1
                        AoverBFcn = New Parameter(Gr,
                                                  $"Since {AOverB} < 1: Should be established by testing [{Ref.Eqn} E.11]", 1000, PublicUnits.Unit.None.Places3, "ENGLISH")

                    Case 1 To 10
                        AoverBFcn = New Parameter($"{Gr}",
                                                  $"Since 1 ≤ {AOverB} ≤ 10: 1.5  [{Ref.Eqn} E.11]", 1.5, PublicUnits.Unit.None.Places3, "ENGLISH")

                    Case Is >= 15
                        AoverBFcn = New Parameter($"{Gr}",
                                                  $"Since {AOverB} ≥ 15: 1.0  [{Ref.Eqn} E.11]", 1, PublicUnits.Unit.None.Places3, "ENGLISH")

                    ' Only values strictly between 10 and 15 reach this branch, because the cases
                    ' before it catch up to 10 and from 15 up.
                    Case Else
                        AoverBFcn = New Parameter($"{Gr}",
                                                  $"Since 10 < {AOverB} < 15: Interpolate between 1.5 & 1.0 [{Ref.Eqn} E.11]",
                                                  Interpolate_LinLin(10, AOverB, 15, 1.5, 1, True), PublicUnits.Unit.None.Places3, "ENGLISH")
                End Select
                AoverBFcn.OutputPre = AOverB_Out
            Else
                AoverBFcn = New Parameter($"{Gr}", $"Since a Single Stack  [{Ref.Eqn} E.11]", 1, PublicUnits.Unit.None.Places3, "ENGLISH")
            End If

            Output.Add({Clat01, ClatSingle, LsLbd, AoverBFcn})
            ' C_lat = single-stack value × strake factor × group factor. The intermediate values
            ' are attached as pre-output for the report.
            Dim AnsClat As New Parameter(Html.Subscript("C", "lat"), $"Lateral Force Coefficient: {ClatSingle}•{LsLbd}•{AoverBFcn} ", ClatSingle * LsLbd * AoverBFcn, PublicUnits.Unit.None.Places3, "ENGLISH") With {.OutputPre = Output}
            Vals.Add(AnsClat)

        Next

        ' Highest C_lat wins; an empty list gives a blank Parameter.
        Return Vals.OrderByDescending(Function(x) x.Value).FirstOrDefault(Function(x) True, New Parameter)

    End Function


    ''' <summary>
    ''' Mode shape factor K = A/(4πB) from E.9, where A and B come from the antinode mode-shape
    ''' collections.
    ''' </summary>
    Private Function K() As Parameter
        Dim Str As String = "K"
        ' The three phi caches are cleared on every call, so they are rebuilt against the
        ' correlation lengths as they stand. This matters while the correlation-length iteration
        ' is still changing them.
        _NodePhiDs = Nothing
        _AntiNodePhi2Ds = Nothing
        _AntiNodePhiDs = Nothing

        If AntiNodePhiDs Is Nothing Then Return New Parameter
        Dim A As Parameter = AntiNodePhiDs.Parameter(True)
        Dim B As Parameter = AntiNodePhi2Ds.Parameter(True)
        Dim OutPre As New ClsOutput_Collection
        OutPre.AddLine($"Calculate Mode Shape Factor {Str} per {Ref.Eqn} E.9:", Colors.Blue)
        OutPre.Add(A)
        OutPre.Add(B)

        Dim OutPost As New ClsOutput_Collection
        OutPost.AddBlank()

        Return New Parameter("K", $"Mode shape factor:  {A}/(4•π•{B})  [{Ref.Eqn} E.9]",
                             A / (4 * Math.PI * B), PublicUnits.Unit.None.Places3, "NONE") _
               With {.OutputPre = OutPre, .OutputPost = OutPost}

    End Function

    ''' <summary>
    ''' Correlation length factor Kw from E.8. It is the node-based result over the antinode-based
    ''' one, capped at 0.6. Example: 0.9/1.2 = 0.75, which is capped to 0.6.
    ''' </summary>
    Private ReadOnly Property Kw() As Parameter
        Get
            'Correlation Length Factor
            _NodePhiDs = Nothing
            _AntiNodePhi2Ds = Nothing
            _AntiNodePhiDs = Nothing

            Dim Str As String = Html.Subscript("K", "w")
            If AntiNodePhiDs Is Nothing Then Return New Parameter
            Dim A As Parameter = NodePhiDs.Parameter(True)
            Dim B As Parameter = AntiNodePhiDs.Parameter(True)
            Dim KwCalc As New Parameter($"{Html.Subscript(Str, "calc")}", $"{A}/{B}", A / B, PublicUnits.Unit.None.Places3, "ENGLISH")

            Dim Echo As New ClsOutput_Collection
            Echo.AddLine($"Calculate Correlation Length Factor {Str} per {Ref.Eqn} E.8:", Colors.Blue)
            Echo.Add({A, B, KwCalc})

            Return New Parameter(Str, $"Effective Correlation length Factor: Min(0.6, {KwCalc}) [{Ref.Eqn} E.8]",
                                 Math.Min(0.6, KwCalc), PublicUnits.Unit.None.Places3, "NONE") With {.OutputPre = Echo}

        End Get
    End Property


    ''' <summary>
    ''' Only a symbol and formula text with value 0. It labels the uniform-force column of
    ''' VortexLoadTable, and y is the displacement used there.
    ''' </summary>
    Private Function FwUni(y As Parameter) As Parameter 'y is the Yf value
        Return New Parameter($"{Html.Subscript("F", "w_uni")}", $"Uniform Weight: {m}•{Html.Superscript($"(2•π•{N()})", "2")}•{Phi}•{y}", 0,
                             PublicUnits.Unit.UniformForce.Lb_ft, "ENGLISH")

    End Function
    ''' <summary>
    ''' Same as FwUni but for the total-force column.
    ''' </summary>
    Private Function FwTot(y As Parameter) As Parameter 'y is the Yf value
        Return New Parameter($"{Html.Subscript("F", "w_tot")}", $"Total Weight: {mtot}•{Html.Superscript($"(2•π•{N()})", "2")}•{Phi}•{y}", 0,
                             PublicUnits.Unit.Force.Lb_N, "ENGLISH")

    End Function
    ''' <summary>
    ''' Equivalent mass per unit length from DynMode, converted to metric for the Scruton number.
    ''' </summary>
    Private Shadows Function Me1() As Parameter

        Return New Parameter($"{Html.Subscript("m", "e")}", "Equivalent mass per unit length",
                              DynMode.Me1 * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English,
                              PublicUnits.Unit.Weight.LbPerFt_KgPerm, "METRIC")

    End Function


    Private Shadows _Elevations As List(Of Double)
    Private Text_Simp As String
    Private _Antinodes As List(Of Double)
    Private _Nodes As List(Of Double)
    Private m As Parameter
    Private mtot As Parameter
    Private Phi As Parameter
    Private Eo As Parameter
    ''' <summary>
    ''' Lazily collects each riser element's elevation in FEA order.
    ''' </summary>
    Private ReadOnly Property Elevations() As List(Of Double)
        Get
            If _Elevations Is Nothing Then _Elevations = (From RisElem As ClsRisElem In FEA.RisElems
                                                          Select RisElem.Elevation).ToList
            Return _Elevations
        End Get
    End Property

    ''' <summary>
    ''' Structural damping for the current mode number.
    ''' </summary>
    Private Function Bs() As Parameter
        Return DampCriteria.BsParam(DynMode.ModeNum)
    End Function
    ''' <summary>
    ''' Log decrement δs = 2π × damping. Example: 0.005 gives 0.0314. Mode 1 is used when DynMode is
    ''' Nothing.
    ''' </summary>
    Private Function BsLogDec() As Parameter
        Dim ModeNum As Integer = If(DynMode Is Nothing, 1, DynMode.ModeNum)
        Return New Parameter($"{Html.Subscript("δ", "s")}", $"Structural Log Decrement Damping: 2•π•{Bs()}", DampCriteria.Calc_Bs(ModeNum, , "ENGLISH") * 2 * Math.PI, PublicUnits.Unit.None.Places4, "NONE")
    End Function
    Private Function Rho() As Parameter
        Return Wind.AirDensMetric()
    End Function
    Private Function AirViscosity() As Parameter
        Return Wind.AirViscosity()
    End Function
    ''' <summary>
    ''' Frequency parameter of the current mode. Its description is overwritten so reports name the
    ''' mode number.
    ''' </summary>
    Private Function N() As Parameter
        Dim LocalF = DynMode.FrequencyParam
        LocalF.Description = $"Frequency for Mode # {DynMode.ModeNum}"
        Return LocalF
    End Function
    ''' <summary>
    ''' Scruton number Sc = 2·me·δs/(ρ·b²). Example: me 300 kg/m, δs 0.0314, ρ 1.25 and b 1.5 m give
    ''' 18.84/2.8125 = 6.70.
    ''' </summary>
    Private Function Sc(ByVal CorLenIndex As Integer) As Parameter
        Return New Parameter($"{Html.Subscript("S", "c")}",
                             $"Scruton Number: 2•{Me1()}•{BsLogDec()}/({Rho()}•{B(CorLenIndex).Superscript("2")}) " &
                             $"[{Ref.Eqn} E.4]",
                             2 * Me1() * BsLogDec() / (Rho() * ((B(CorLenIndex) ^ 2))), PublicUnits.Unit.None.Places3)
    End Function
    ''' <summary>
    ''' Reynolds number Re = b·Vc/ν. It selects the bands of Clat0, Kamax and Cc. Example: b 1.5 m,
    ''' Vc 10 m/s and ν 1.5e-5 give 1.0e6.
    ''' </summary>
    Public Function Re(ByVal CorLenIndex As Integer) As Parameter
        Dim BTemp = B(CorLenIndex)
        ' This Parameter overload takes the value first, then symbol and description.
        Dim ReTemp As New Parameter(BTemp * Vc(CorLenIndex) / AirViscosity, $"{Html.Subscript("R", "e")}",
                                    $"Reynolds Number: {BTemp}•{Vc(CorLenIndex)}/{AirViscosity}  [{Ref.Eqn} 7.15]",
                                    PublicUnits.Unit.Scientific.Places2) _
                         With {.OutputPre = New ClsOutput_Collection From {AirViscosity}}
        Return ReTemp

    End Function
    ''' <summary>
    ''' Strouhal number chosen by arrangement. It is 0.18 for a single stack, the entered Custom_S
    ''' for "Custom", and E.11 from the spacing ratio for "Group".
    ''' </summary>
    Private Function St(ByVal CorLenIndex As Integer) As Parameter
        Dim Output As New ClsOutput_Collection
        Dim AnsSt As Parameter

        Dim Str As String = Html.Subscript("S", "t")
        Dim DArrangement As String = Arrangement

        If DArrangement = "Group" Then
            Dim Sp = New Parameter("a", "Horizontal Center to Center Spacing of Identical Stacks",
                                                  Spacing, PublicUnits.Unit.Length.Ft_m_3places, "ENGLISH")
            Dim AOverB = New Parameter("a/b", "Ratio of stack spacing to stack diameter",
                                       Spacing * 0.304801 / B(CorLenIndex), PublicUnits.Unit.None.Places2, "ENGLISH")
            Output.Add({Sp, AOverB})

            ' For 1 ≤ a/b ≤ 9, St = 0.1 + 0.085·log10(a/b). Example: a/b 4 gives 0.151.
            If AOverB >= 1 And AOverB <= 9 Then
                AnsSt = New Parameter($"{Str}",
                                      $"Strouhal Number: Since 1 ≤ {AOverB} ≤ 9:  " &
                                      $"0.1+0.085•{Html.Subscript("Log", "10")}({AOverB})" &
                                      $" [{Ref.Eqn} E.11]", 0.1 + 0.085 * Math.Log10(AOverB), PublicUnits.Unit.None.Places3, "ENGLISH")
            ElseIf AOverB > 9 Then
                AnsSt = New Parameter($"{Str}",
                                      $"Strouhal Number: Since {AOverB} > 9:  0.18  [{Ref.Eqn} E.11]", 0.18, PublicUnits.Unit.None.Places3, "ENGLISH")
            Else
                ' Below a ratio of 1 the standard gives no value. 0.18 is used and a red error
                ' line is added after the result.
                AnsSt = New Parameter($"{Str}",
                                      $"Strouhal Number: Since {AOverB} < 1:  No Guidance, Testing Required  " &
                                      $"[{Ref.Eqn} E.11]", 0.18, PublicUnits.Unit.None.Places3, "ENGLISH")
                AnsSt.OutputPost.AddLine("Error!! No criteria provided in standard for this case, requires testing to verify.", Colors.Red)
            End If

        ElseIf DArrangement = "Custom" Then
            AnsSt = New Parameter($"{Str}", $"Strouhal Number: Custom Entered",
                                  Custom_S, PublicUnits.Unit.None.Places3, "ENGLISH")
        Else
            AnsSt = New Parameter($"{Str}", $"Strouhal number for a single stack [{Ref.Tbl} E.1]",
                                  0.18, PublicUnits.Unit.None.Places3, "ENGLISH")
        End If
        Return AnsSt

    End Function

    ''' <summary>
    ''' Table E.6 Ka,max vs Reynolds number: 2 up to 1e5, then log interpolation down to 0.5 at 5e5,
    ''' then back up to 1 at 1e6 and above.
    ''' </summary>
    Private Function Kamax(ByVal CorLenIndex As Integer) As Parameter
        Dim Ka As Double
        Dim Reyn = Re(CorLenIndex)
        Select Case True
            Case Reyn <= 100000 : Ka = 2
            Case Reyn >= 1000000.0# : Ka = 1
            Case Reyn > 100000 And Reyn < 500000 : Ka = Interpolate_LogLin(100000, Reyn, 500000, 2, 0.5)
            Case Else : Ka = Interpolate_LogLin(500000, Reyn, 1000000, 0.5, 1)
        End Select
        Return New Parameter($"{Html.Subscript("K", "a,max")}", $"Constant From Table E.6", Ka, "NONE", PublicUnits.Unit.None.Places3)
    End Function
    ''' <summary>
    ''' Mean wind speed at Zcr of the given correlation length.
    ''' </summary>
    Private ReadOnly Property Vm(CorLenIndex As Integer) As Parameter
        Get 'Looked up at Zcr
            Return Wind.Vm(Zcr(CorLenIndex))

        End Get
    End Property

    ''' <summary>
    ''' Upper limit 1.25·Vm. Vortex shedding is ignored when the critical speed exceeds it.
    ''' </summary>
    Private ReadOnly Property Vupr(CorLenIndex As Integer) As Parameter
        Get
            Return New Parameter($"{Html.Subscript("V", "upr")}",
                                 $"Upper Limit for Vortex Shedding: 1.25•{Vm(CorLenIndex)} [{Ref.Eqn} E.1]",
                                 1.25 * Vm(CorLenIndex), PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        End Get
    End Property

    ''' <summary>
    ''' Reads or writes the critical speed of the worst correlation length. Each access builds a new
    ''' Parameter through Vc.
    ''' </summary>
    Public Overrides Property Vcrit As Double
        Get
            Return Vc(CorLenMax).Value
        End Get
        Set(value As Double)
            Vc(CorLenMax).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Critical wind speed Vc = b·n/St. Example: b 1.5 m, n 1.2 Hz and St 0.18 give 10 m/s.
    ''' </summary>
    Private Function Vc(CorLenIndex As Integer) As Parameter
        Return New Parameter($"{Html.Subscript("V", "c")}",
                             $"Critical Wind Speed:  {B(CorLenIndex)}•{N()}/{St(CorLenIndex)} [{Ref.Eqn} E.2]",
                             B(CorLenIndex) * DynMode.Frequency / St(CorLenIndex), PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
    End Function

    ''' <summary>
    ''' Diameter b in metres. In simplified mode it is the average wind OD of the top third of the
    ''' stack and the index is ignored.
    ''' </summary>
    Private ReadOnly Property B(CorLenIndex As Integer) As Parameter
        Get
            If Simplified Then
                Return New Parameter("b", $"Average Diameter For Top 1/3 of Stack",
                                     Riser.RisElems.AvgOD("Top Third", "WindOD") * 0.304801,
                                     PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
            End If

            ' A blank Parameter is returned when there are no correlation lengths, for example
            ' when there are no antinodes.
            If CorrelationLengths Is Nothing OrElse CorrelationLengths.HasNoItems Then Return New Parameter
            ' The correlation length bounds are in metres, but AvgODRange takes feet. The result
            ' is converted back to metres.
            Dim Ljt = CorrelationLengths(CorLenIndex).Lj_Top.Value * 3.280829131138021 'm=>ft
            Dim Ljb = CorrelationLengths(CorLenIndex).Lj_Bot.Value * 3.280829131138021
            Dim AvgOD = FEA.RisElems.AvgODRange(Ljt, Ljb, "WindOD") * 0.304801

            Return New Parameter("b", $"Average Diameter For Correlation Length",
                                 AvgOD, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        End Get
    End Property
    ''' <summary>
    ''' Table E.6 constant Cc: 0.02 up to Re 1e5, falling to 0.005 at 5e5, rising to 0.01 at 1e6,
    ''' with log interpolation between.
    ''' </summary>
    Private Function Cc(ByVal CorLenIndex As Integer) As Parameter
        Dim Reyn = Re(CorLenIndex)
        Dim CcVal As Double
        Select Case True
            Case Reyn <= 100000 : CcVal = 0.02
            Case Reyn >= 1000000.0# : CcVal = 0.01
            Case Reyn > 100000 And Reyn < 500000 : CcVal = Interpolate_LogLin(100000, Reyn, 500000, 0.02, 0.005)
            Case Else : CcVal = Interpolate_LogLin(500000, Reyn, 1000000, 0.005, 0.01)
        End Select
        Return New Parameter($"{Html.Subscript("C", "c")}", $"Constant taken from Table E.6", CcVal, PublicUnits.Unit.None.Places3, "NONE")
    End Function
    ''' <summary>
    ''' Allowed tip deflection; b and H are converted from metres to feet before the call.
    ''' </summary>
    Private Function DeflLimit(CorLenIndex As Integer) As Units.Length
        Return Codes.Deflection.MaxTipDefl_Vortex(B(CorLenIndex) * 3.280829131138021, H() * 3.280829131138021)
    End Function
    ''' <summary>
    ''' Displacement divided by the allowed deflection in metres. A value above 1 fails in
    ''' Vortex_Method2.
    ''' </summary>
    Private Function DeflRatio(CorLenIndex As Integer, _Yf As Parameter) As Parameter
        Dim Defls As Parameter =
                New Parameter($"{Html.Subscript("Defl", "ratio")}",
                              $"Deflection Ratio: {_Yf}/{DeflLimit(CorLenIndex)}", _Yf / DeflLimit(CorLenIndex).Meters,
                              PublicUnits.Unit.Unity.Places3, "ENGLISH") _
                    With {.OutputPre = New ClsOutput_Collection From {DeflLimit(CorLenIndex)}}
        Return Defls
    End Function
    ''' <summary>
    ''' Global stack height converted from feet to metres.
    ''' </summary>
    Private Function H() As Parameter
        Return New Parameter("H", "Height of Stack", ElevationHelper.StackHtGlobal * 0.304801,
                             PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
    End Function

    ''' <summary>
    ''' Reference height Zcr. In simplified mode it comes from the wind object; otherwise it is the
    ''' midpoint of the correlation length plus the base distance converted to metres. Example:
    ''' bounds 30 m and 20 m with a 2 ft base give 25 + 0.61 = 25.61 m.
    ''' </summary>
    Private Function Zcr(CorrelationIndex As Integer) As Parameter
        If Simplified Then
            Return Wind.Zcr
        Else
            'Table E.5 Correlation Length
            Dim Ljt = CorrelationLengths(CorrelationIndex).Lj_Top
            Dim Ljb = CorrelationLengths(CorrelationIndex).Lj_Bot
            'Vortex is referenced from the 0 datum and not the global wind zero
            Return New Parameter($"{Html.Subscript("Z", "cr")}",
                                 $"Elevation at Middle of Correlation Length: 0.5•({Ljt}+{Ljb}) [{Ref.Eqn} E.1]",
                                 0.5 * (Ljt + Ljb) + GlobalVars.RefElevs.Base_Dist * PublicUnits.Unit.Length.Ft_m_3places.Metric_Per_English,
                                 PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        End If
    End Function
    ''' <summary>
    ''' Displacement from E.7: Yf = (1/St²)(1/Sc)·K·Kw·C_lat·b. Example: St 0.18, Sc 6.7, K 0.13, Kw
    ''' 0.6, C_lat 0.7 and b 1.5 give about 0.377 m.
    ''' </summary>
    Private Function Yf(ByVal CorLenIndex As Integer) As Parameter
        Dim XR As New ClsOutput_Collection
        ' When the stack has lateral supports, a note says the displacement is worked out as if
        ' the riser were free-standing.
        If GlobalValretroStack.StackSys.AnyLateralSupport = True Then XR.AddLine("This calculated as if the riser was self supported without any lateral restraints:", , , 12, General.HTMLFontStyle.Regular)
        Return New Parameter($"{Html.Subscript("Y", "f")}",
                             $"Calculated Displacement: (1/{St(CorLenIndex).Superscript("2")})•(1/{Sc(CorLenIndex)})•{K()}•{Kw()}•{Clat()}•{B(CorLenIndex)} [{Ref.Eqn} E.7]",
                             (1 / St(CorLenIndex) ^ 2) * (1 / Sc(CorLenIndex)) * K() * Kw() * Clat() * B(CorLenIndex), "METRIC", PublicUnits.Unit.Length.Ft_m_3places) With {.OutputPre = XR}
    End Function


    ''' <summary>
    ''' Number of load cycles from E.10 for the worst correlation length: N =
    ''' 2·T·n·ε0·(Vc/V0)²·exp(-(Vc/V0)²), with at least 10^4.
    ''' </summary>
    Public Overrides Function GetNCycles() As Parameter
        Dim VmCrit As Parameter = Vm(CorLenMax) 'Worst case correlation length
        Dim Vs As Parameter = Vc(CorLenMax) 'Worst case correlation length
        Dim Output As New ClsOutput_Collection
        Output.AddLine($"Number Of cycles calculations based upon EN 1991-1-4 Section E.1.5.2.6", Colors.Blue)
        ' V0 = 0.2·Vm at the worst case's Zcr. Example: Vm 25 m/s gives V0 5 m/s.
        Dim Vo As New Parameter($"{Html.Subscript("V", "o")}",
                                $"Weibull probability distribution: 0.2•{VmCrit}  [{Ref.Eqn} E.10]",
                                VmCrit * 0.2, PublicUnits.Unit.Velocity.Mph_mPers, "METRIC")
        Dim Tyrs As New Parameter($"{Html.Subscript("T", "yrs")}", $"Life Of Structure In Years",
                                  Codes.CurrentFatigue.TyrsLife, PublicUnits.Unit.Time.Years, "NONE")

        ' Design life in seconds, taken as 3.2e7 per year. Example: 50 years gives 1.6e9 s.
        Dim TT As New Parameter("T", $"Life Of Structure In Seconds: 3.2•{Html.Superscript("10", "7")}•{Tyrs}",
                                Tyrs * 3.2 * (10.0# ^ 7), PublicUnits.Unit.Scientific.Places2, "NONE")

        Dim E0 As New Parameter(Html.Subscript("E", "0"),
                                $"Bandwidth factor: 0.3 [{Ref.Eqn} E.10]",
                                0.3, "NONE", PublicUnits.Unit.None.Places3)

        Dim Ncalc As New Parameter(Html.Subscript("N", "calc"),
                                   $"Num Cycles: 2•{TT}•{N()}•{E0}•" &
                                   $"{Html.Superscript($"({Vs}/{Vo})", "2")}•" &
                                   $"{Html.Superscript("e", Html.Superscript($"-({Vs}/{Vo})", "2"))}" &
                                   $" [{Ref.Eqn} E.10]",
                                   2 * TT * N() * E0 * ((Vs / Vo) ^ 2) * Math.Exp(-(Vs / Vo) ^ 2), PublicUnits.Unit.Scientific.Places3, "NONE")

        Output.Add({Zcr(CorLenMax), Vs, VmCrit, Vo, Tyrs, N(), TT, E0, Ncalc})

        ' Math.Max with 10000 keeps the count at 10^4 or more even when the exponential term makes
        ' Ncalc tiny.
        Dim Answer As New Parameter("N", $"Num Cycles: Max({Html.Superscript("10", "4")}, {Ncalc})" &
                                    $" [{Ref.Eqn} E.10 Note 1]", Math.Max(10000, Ncalc), PublicUnits.Unit.Scientific.Places3, "NONE") With {.OutputPre = Output}

        Return Answer

    End Function
    ''' <summary>
    ''' Table of node and antinode elevations in metres. The row count follows the node list, and
    ''' antinodes are read from the cached list.
    ''' </summary>
    Private Function SummarizeNodesAntiNodes() As ClsOutput_Collection

        'Table with summary of the Nodes and Antinodes
        Dim Nodes = List_Factor(DynMode.Find_Nodes(False), 0.304801)
        Dim Num As New List(Of Integer)
        For i = 0 To Nodes.Count - 1 : Num.Add(i + 1) : Next
        With New Reports.Add.ClsTableData(Me, 1, "", $"Summary of Nodes And Antinodes", "", False, True)
            .Cols.AddInteger(Num, "Num")
            .Cols.AddDouble("Node", "Elevation", PublicUnits.Unit.Elevation.Places3, Nodes, "METRIC", "METRIC")
            .Cols.AddDouble("Antinode", "Elevation", PublicUnits.Unit.Elevation.Places3, Antinodes, "METRIC", "METRIC")
            .Notes.AddLine({"Nodes are where the lateral deflection Is zero"})
            .Notes.AddLine({"Antinodes are the points between nodes where the deflection Is maximum"})
            Return .Output()
        End With
    End Function
    Private Property VortexLoads As GenericCollection(Of EuroVortexLoads)
    ''' <summary>
    ''' Converts a displacement into per-element equivalent static loads and returns them as a
    ''' table. It also replaces the model's static loads with these values.
    ''' </summary>
    Public Function VortexLoadTable(YfUsed As Parameter) As ClsOutput_Collection

        VortexLoads = New GenericCollection(Of EuroVortexLoads)
        ' Cleared first so StaticLoads holds only the loads added in this loop.
        StaticLoads.Clear()

        Dim LjList As List(Of Object) = NodePhiDs.LjList()

        For i = 0 To FEA.RisElems.Count - 1

            Dim RisElem = FEA.RisElems.Item(i)
            ' Element top elevation and the bottom from ElBot, both converted from feet to metres.
            Dim ElT As Double = RisElem.Elevation * 0.304801
            Dim ElB As Double = FEA.RisElems.ElBot(RisElem) * 0.304801
            Dim WtInAir As Double = FEA.RisMasses.Avg_Weight_of_RisElem(RisElem, FEA.RisElems, FEA.Config.Corroded) * PublicUnits.Unit.Weight.LbPerFt_KgPerm.Metric_Per_English
            ' NormalizedModeShapeList is read at the same index as the element, so it must follow
            ' FEA element order.
            Dim Phi As Double = DynMode.NormalizedModeShapeList.Item(i)
            Dim Load As New EuroVortexLoads(ElT, ElB, WtInAir, Phi, YfUsed.Value, N().Value, True)
            VortexLoads.Items.Add(Load)
            ' Element i is paired with FEA.Members(i), so members and riser elements must be in
            ' the same order. The metric uniform force is converted back to lb/ft for the model.
            StaticLoads.AddMembUni_lb_per_ft("Vortex Loads", FEA.Members(i).Num, Load.UniformForce * PublicUnits.Unit.UniformForce.Lb_ft.English_Per_Metric, "Vortex")
        Next

        Dim ElTop As New Parameter(Html.Subscript("EL", "top"), "Top Elevation", 0, PublicUnits.Unit.Elevation.Flex3)
        Dim ElBot As New Parameter(Html.Subscript("EL", "bot"), "Bottom Elevation", 0, PublicUnits.Unit.Elevation.Flex3)
        Dim Ht As New Parameter("Ht", $"Height of Element: {ElTop}-{ElBot}", 0, PublicUnits.Unit.Length.Ft_m_3places)
        Dim Phi1 As Parameter = NodePhiDs(0)
        Phi1.UnitType = PublicUnits.Unit.None.Places3

        With New Reports.Add.ClsTableData(Me, TOCLevel + 1, $"Equivalent Static Loads {DynMode.Description()}",
                                       $"Vortex Shedding Equivalent Static Loads {DynMode.Description()}",, True, True)
            ' "Total" labels the summary row, matching the totals requested for height, total
            ' weight and total force.
            .Cols.AddOldColMetric(ElTop, VortexLoads.GetListOfObject(Function(x) x.ElTop, "Total"), 2, "METRIC")
            .Cols.AddOldColMetric(ElBot, VortexLoads.GetListOfObject(Function(x) x.ElBot), 2, "METRIC")
            .Cols.AddOldColMetric(Ht, VortexLoads.GetListOfDouble(Function(x) x.Ht, True), 2, "METRIC")
            .Cols.AddOldColMetric(Phi1, NodePhiDs.LjList(), 1, "METRIC")
            .Cols.AddOldColMetric(Phi, VortexLoads.GetListOfObject(Function(x) x.Phi), 2, "METRIC")
            .Cols.AddOldColMetric(m, VortexLoads.GetListOfObject(Function(x) x.UniformWt), 2, "METRIC")
            .Cols.AddOldColMetric(mtot, VortexLoads.GetListOfDouble(Function(x) x.TotalWt, True), 2, "METRIC")
            .Cols.AddOldColMetric(FwUni(YfUsed), VortexLoads.GetListOfObject(Function(x) x.UniformForce), 2, "METRIC")
            .Cols.AddOldColMetric(FwTot(YfUsed), VortexLoads.GetListOfDouble(Function(x) x.TotalForce, True), 2, "METRIC")
            .Notes.Add2Col(ElTop, ElBot, Ht, Phi, mtot, m, FwUni(YfUsed), FwTot(YfUsed))
            Return .Output()
        End With

    End Function

    ''' <summary>
    ''' When the active wind code isn't the Eurocode one, the basic wind speed is first converted
    ''' into the Eurocode wind object. The conversion steps are written into the same output ahead
    ''' of the analysis.
    ''' </summary>
    Public Function Analysis(ByVal _TOCLevel As Integer) As ClsOutput_Collection Implements IVortexStandard.Analysis

        Dim Output As New ClsOutput_Collection

        TOCLevel = _TOCLevel
        If Codes.Code_Wind <> "Code_Wind_EURO" Then
            With Codes.Wind_EURO
                .Vbo.mph.Value = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_EURO.Basis, "ENGLISH",
                                                                                GlobalVars.UnitsGlobal, Output, 0, "Vortex Shedding Wind Conversion")
            End With
        End If

        Output.Add(Vortex_Select())
        Return Output

    End Function

    ''' <summary>
    ''' Records a mode where shedding is not required: zero displacement, the worst-case deflection
    ''' limit and critical speed, and the given reason.
    ''' </summary>
    Private Sub VortexNotRequired(ByVal Description As String)
        DynMode.SetResults(Bs, Units.Length.From.Feet(0), DeflLimit(CorLenMax),
                           "Not Required", Units.Velocity.From.MeterPerSec(Vcrit), Nothing, Nothing, 0, Description)
    End Sub

    ''' <summary>
    ''' Runs the analysis once per stack arrangement and stores each run's output and load
    ''' snapshots. It returns Nothing when there is no dynamic mode.
    ''' </summary>
    Public Shadows Function Vortex_Select() As ClsOutput_Collection
        If DynMode Is Nothing Then Return Nothing

        DynMode = If(DynMode Is Nothing, New ClsDynMode(FEA.RisElems.Count), DynMode)
        ' Wind is reassigned from the global stack's Eurocode wind on every run, so Vm, Zcr and
        ' air properties follow the current wind input.
        Wind = GlobalValretroStack.StackSys?.Codes?.Wind_EURO
        If DynMode Is Nothing Then Return Nothing

        StackArrangements = New StackArrangementCollection(Arrangement, DynMode)
        ' Arrangement is overwritten on each pass and keeps the last pass's value afterwards. csa
        ' keeps the chosen arrangement for the combined output.
        Dim csa As String = Arrangement
        For Each SA In StackArrangements
            Arrangement = SA.Arrangement

            ' Every cache depends on the arrangement and mode, so it is cleared before each pass.
            ClearBackingFields()
            ' Helical strakes force the detailed method, and this change is written to the setting
            ' itself.
            If DampCriteria.Vortex_Device = "Helical Strakes" And Simplified = True Then Simplified.Value = False

            Dim SAX = If(Simplified, Vortex_Method2(TOCLevel), Vortex_Method1(TOCLevel))

            With SA
                .Header = SAX.Header
                .Output = SAX.Output
                ' Cloned because the next pass clears and refills the shared mode and load
                ' collections.
                .DynMode = DynMode.Clone
                .StaticLoads = StaticLoads.Clone
                .FatigueLoads = FatigueLoads.Clone
                .AlongLoads = AlongLoads.Clone
            End With
        Next
        Return StackArrangementsOutput(csa)

    End Function

    ''' <summary>
    ''' Approach 1 (E.1.5.2). It solves each correlation length, reports all of them, then builds
    ''' loads and results from the worst one.
    ''' </summary>
    Public Overloads Function Vortex_Method1(ByVal TOCLevel As Integer) As StackArrangement

        StaticLoads.Clear()

        Dim SA As New StackArrangement
        ' Without nodes there is nothing to analyse, and an empty arrangement is returned.
        If Nodes.Count = 0 Then Return SA

        SA.Header.AddHdr(TOCLevel, $"Vortex Shedding Analysis {DynMode.Description()}",
                         $"Vortex Shedding Analysis per Eurocode EN 1991 - 1 - 4 2005+A1:2010 {DynMode.Description()}",
                         "Ref Para E.1.5.2 Approach 1 for calculation of cross wind amplitudes", "NEUTRAL", System.Windows.HorizontalAlignment.Center)
        SA.Header.AddBlank()

        SA.Output.Add({Blank(), Bs(), BsLogDec(), N(), Me1(), Blank()})
        If IsStraked() Then SA.Output.Add(AreStrakesAcceptable())
        ' K and Kw are reported before the loop; reading them here also builds the correlation
        ' lengths on first use.
        SA.Output.Add({SummarizeNodesAntiNodes(), PhiDataTable(1), Blank(), K(), Kw(), Blank()})

        Dim Valid As New List(Of Boolean)
        For i = 0 To CorrelationLengths.Count - 1
            Dim Bi = B(i)
            Dim Yfi = Yf(i)
            Dim Str = $"Correlation Length # {i + 1}:"
            SA.Output.AddHdr(TOCLevel + 1, Str, Str, "", "NEUTRAL", System.Windows.HorizontalAlignment.Left)
            ' A correlation length whose critical speed exceeds 1.25·Vm is shown but marked as not
            ' needing a shedding check.
            If Vc(i).Value > 1.25 * Vm(i).Value Then
                Valid.Add(False)
                SA.Output.Add({Blank(), Zcr(i), Bi, Vm(i), Vupr(i), Vc(i), Blank()})
                SA.Output.AddLine($"Since {Vc(i)} > 1.25•{Vm(i)}, per section C.2.1 vortex shedding can be ignored for Correlation Length # {i + 1}.")
                SA.Output.AddBlank()
            Else
                Valid.Add(True)

                SA.Output.Add({Blank(),
                               CorrelationIterationsTable(i), Blank(), Bi, Blank(),
                               NodePhiDs(i), NodePhiDs.Ljtop(i), NodePhiDs.Ljbot(i), Blank(),
                               AntiNodePhiDs(i), AntiNodePhiDs.Ljtop(i), AntiNodePhiDs.Ljbot(i), Blank(),
                               Zcr(i), Vm(i), Vupr(i), Vc(i), Blank(),
                               Re(i), Sc(i), St(i), Clat(), Blank(), Yfi, Blank()})

            End If
        Next

        ' With a single correlation length the worst case is the one already shown, so this
        ' heading is skipped.
        If CorrelationLengths.Count > 1 Then
            SA.Output.AddHdr(TOCLevel + 1, $"Worst Correlation Length {DynMode.Description()}",
                             $"Worst Case is Correlation Length # {CorLenMax + 1} {DynMode.Description()}:", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left)
            SA.Output.Add({Yf(CorLenMax), Blank()})
        End If

        ' Loads use the worst-case displacement even when some correlation lengths were marked as
        ' not needing a check.
        SA.Output.Add(VortexLoadTable(Yf(CorLenMax)))

        ' Fails when the worst displacement exceeds the allowed deflection in metres.
        Dim Status = If(Yf(CorLenMax) > DeflLimit(CorLenMax).Meters, "FAIL", "PASS")
        With SA
            .StaticLoads = StaticLoads
            .FatigueLoads = FatigueLoads
            .AlongLoads = AlongLoads
        End With

        ' Full results are stored only if at least one correlation length needed the check;
        ' otherwise the mode is recorded as not required.
        If Valid.Contains(True) Then
            DynMode.SetResults(Bs, Units.Length.From.Meters(Yf(CorLenMax)), DeflLimit(CorLenMax),
                          Status, Units.Velocity.From.MeterPerSec(Vc(CorLenMax).Value), Nothing,
                          Units.Force.From.Newtons(
                          VortexLoads.GetListOfDouble(Function(x) x.TotalForce).Sum), GetNCycles.Value, Status)
        Else
            VortexNotRequired($"{Vc(CorLenMax)}>1.25•{Vm(CorLenMax)}")
        End If
        Return SA

    End Function

    ''' <summary>
    ''' Simplified Approach 2 (E.1.5.3). It computes a peak displacement from the displacement
    ''' standard deviation and a peak factor, using index 0 because B and Zcr ignore the index in
    ''' this mode.
    ''' </summary>
    Private Function Vortex_Method2(TOCLevel As Integer) As StackArrangement

        'Vortex Shedding Analysis based upon EN 1991 - 1 - 4 2005+A1:2010 - Simplified Approach 2
        'This method is not applicable for stacks with multiple plume models as is indicated by the term 'Recommended' used 
        'in the standard.

        Dim SA As New StackArrangement
        ' As in Approach 1, an empty arrangement is returned when there are no nodes.
        If Nodes.Count = 0 Then Return SA

        StaticLoads.Clear()

        SA.Header.AddHdr(TOCLevel, $"Vortex Shedding Analysis {DynMode.Description()}",
                         $"EN 1991 - 1 - 4 2005+A1:2010 Vortex Shedding Analysis {DynMode.Description()}",
                         "Ref Para E.1.5.3 Approach 2 for calculation of cross wind amplitudes, Valid only for Mode 1", "NEUTRAL", System.Windows.HorizontalAlignment.Center)
        SA.Header.AddBlank()

        ' Modes above the first are recorded as not required, since this approach covers only mode
        ' 1.
        If DynMode.ModeNum > 1 Then

            VortexNotRequired($"Approach 2 Only Valid for Mode 1")
            SA.Output.AddBlank()
            SA.Output.AddLine($"Approach 2 is only valid for Mode 1")
            Return SA
        End If

        Dim Brms = B(0)
        Dim StRms = St(0)
        Dim Vsrms = Vc(0)
        Dim Vuprms = Vupr(0)


        ' The run stops with Nothing when St gives no value.
        If StRms Is Nothing Then Return Nothing

        SA.Output.Add({Blank(), Bs(), BsLogDec(), Brms, N(), StRms, Zcr(0), Vsrms, Vm(0), Vuprms, Blank()})

        ' When Vc exceeds 1.25·Vm the check is not needed, so the method stops after the input
        ' values are shown.
        If Vsrms > Vuprms Then
            SA.Output.AddBlank()
            VortexNotRequired($"{Vc(CorLenMax)}>1.25•{Vm(CorLenMax)}")
            Return SA
        End If

        ' Ka takes the Ka,max value from Table E.6, as the note to E.16 allows.
        Dim Ka As New Parameter($"{Html.Subscript("K", "a")}",
                                $"Conservatively assume equal to {Kamax(0)} [{Ref.Eqn} E.16 Note 4]",
                                        Kamax(0), PublicUnits.Unit.None.Places3, "ENGLISH")

        Dim itaL As New Parameter($"{Html.Subscript("a", "L")}",
                             $"Constant [{Ref.Tbl} E.6]",
                                     0.4, PublicUnits.Unit.None.Places3, "ENGLISH")

        ' Peak factor kp = √2·[1 + 1.2·arctan(0.75·(Sc/(4π·Ka))^4)].
        Dim KPeak As New Parameter($"{Html.Subscript("k", "p")}", $"Peak {Html.Superscript("2", "0.5")}•" &
                                           $"[1+1.2•ArcTan(0.75•[{Sc(0)}/(4•π•" &
                                           $"{Ka})]{Html.Superscript("", "4")})] [{Ref.Eqn} E.17]",
                                        2 ^ 0.5 * (1 + 1.2 * Math.Atan(0.75 * (Sc(0) / (4 * Math.PI * Ka)) ^ 4)), "METRIC", PublicUnits.Unit.None.Places3)

        ' c1 = (aL²/2)·(1 − Sc/(4π·Ka)), with aL 0.4. Example: Sc 6.7 and Ka 1 give 0.08·(1−0.533)
        ' = 0.0373.
        Dim Cl1 As New Parameter($"{Html.Subscript("c", "1")}",
                             $"Constant: ({itaL.Superscript("2")}/2)•(1-{Sc(0)}/(4•π•{Ka}))" &
                                       $"   [{Ref.Eqn} E.16]",
                                     (itaL ^ 2) / 2 * (1 - Sc(0) / (4 * Math.PI * Ka)), PublicUnits.Unit.Scientific.Places3, "ENGLISH")

        ' c2 = (ρ·b²/me)·(aL²/Ka)·(Cc²/St⁴)·(b/H), combining air mass, damping constant and
        ' slenderness.
        Dim Cl2 As New Parameter($"{Html.Subscript("c", "2")}",
                             $"Constant: ({Rho()}•{Brms.Superscript("2")}/{Me1()})•({itaL.Superscript("2")}/" &
                                       $"{Ka})•({Cc(0).Superscript("2")}/{StRms.Superscript("4")})•({Brms}/{H()})" &
                                       $"  [{Ref.Eqn} E.16]",
                                     Rho() * (Brms ^ 2) / Me1() * (itaL ^ 2 / Ka) * (Cc(0) ^ 2 / StRms ^ 4) * (Brms / H()), PublicUnits.Unit.Scientific.Places3, "ENGLISH")

        ' σy = b·√(c1 + √(c1² + c2)), from E.15.
        Dim Sy As New Parameter($"{Html.Subscript("S", "y")}",
                             $"Std Deviation of Displ [{Cl1}+({Cl1.Superscript("2")}+{Cl2})" &
                                       $"{Html.Superscript("", "0.5")}]{Html.Superscript("", "0.5")}•{Brms}" &
                                       $"  [{Ref.Eqn} E.15]", (Cl1 + (Cl1 ^ 2 + Cl2) ^ 0.5) ^ 0.5 * Brms, PublicUnits.Unit.None.Places4, "ENGLISH")


        ' Peak displacement ymax = σy·kp. It is used for the pass/fail check and for the loads.
        Dim Ymax As New Parameter($"{Html.Subscript("y", "max")}",
                              $"Max Displacement for Self Supported Riser: {Sy}•{KPeak} [{Ref.Eqn} E.13]",
                                      Sy * KPeak, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Dim DefRatio = DeflRatio(0, Ymax)

        SA.Output.Add({Rho(), Me1(), Sc(0), Re(0), Blank(), Cc(0), Kamax(0), Ka, itaL, KPeak, Cl1, Cl2, Eo, Sy, Ymax, Blank()})
        ' Fails when ymax exceeds the allowed tip deflection.
        Dim Status = If(DefRatio > 1, "FAIL", "PASS")
        SA.Output.Add(VortexLoadTable(Ymax))

        DynMode.SetResults(Bs, Units.Length.From.Meters(Ymax), DeflLimit(0), Status, Units.Velocity.From.MeterPerSec(Vc(0)),
                           Nothing, Units.Force.From.Newtons(VortexLoads.GetListOfDouble(Function(x) x.TotalForce, False).Sum),
                           Me1 * PublicUnits.Unit.Weight.Lb_Kg.Places0.English_Per_Metric, Status)

        With SA
            .StaticLoads = StaticLoads
            .FatigueLoads = FatigueLoads
            .AlongLoads = AlongLoads
        End With

        Return SA

    End Function
    ''' <summary>
    ''' True only when the chosen vortex device is "Helical Strakes".
    ''' </summary>
    Private Function IsStraked() As Boolean
        Return DampCriteria.Vortex_Device = "Helical Strakes"
    End Function

    ''' <summary>
    ''' Checks the first strake against EN 1993-3-2 B.2(3): pitch, depth, length, unstraked length
    ''' at the top, and a Scruton number above 8. All five must hold, and the report is attached as
    ''' pre-output.
    ''' </summary>
    Private Function AreStrakesAcceptable() As Units.Boolean

        If Not IsStraked() Then Return New Units.Boolean(Me, "IsStraked", "Strakes not being utilized",,
                                                         "AreStrakesAcceptable") With {.Value = False}

        Dim Report As New ClsOutput_Collection
        Dim Strake As ClsStrake = Riser.Strakes.Item(0)

        Report.AddHdr(2, "Are Strakes Valid",
                      "Stack has Strakes but Check to Determine if they Meet EN 1993-3-22006 Sec B.2(3)", "", "NEUTRAL", System.Windows.HorizontalAlignment.Left)


        ' Average wind OD over the first strake's elevation range. It is recomputed each time its
        ' value is read.
        Dim Bx = New Units.Length(Me, "b", "Average Wind OD in Strake Region",,, "AreStrakesAcceptable") With {.BaseOverrideGet = Function(x) CType(x, ClsVortex_Euro).FEA.RisElems.AvgODRange(Riser.Strakes.Item(0).TopElev, Riser.Strakes.Item(0).ElevBot, "WindOD") * 12, .SetDefaultFeetMeters = True}

        Report.Add({H(), Bx, Blank()})

        Dim p As Units.Length = Strake.Pitch
        p.Parameter = "p"
        ' Pitch limits are 4.5b and 5b. A limit within 0.01 of the actual pitch is shown as the
        ' pitch itself, so a boundary value passes.
        Dim pmin = New Units.Length(Me, Html.Subscript("P", "min"), $"Minimum Acceptable Pitch: 4.5•{Bx}",,,
                                    "AreStrakesAcceptable") With {
                                    .BaseOverrideGet = Function(x) DimCheck(4.5 * Bx.Inches, p.Inches),
                                    .SetDefaultFeetMeters = True
                                }
        Dim pmax = New Units.Length(Me, Html.Subscript("P", "max"), $"Maximum Acceptable Pitch: 5•{Bx}",,,
                                    "AreStrakesAcceptable") With {
                                    .BaseOverrideGet = Function(x) DimCheck(5.0 * Bx.Inches, p.Inches),
                                    .SetDefaultFeetMeters = True
                               }

        ' Compared in feet with a 0.01 tolerance on both bounds.
        Dim Chk1 As Units.Boolean = New Units.Boolean(Me, Html.Subscript("Chk", "1"),
                                                      $"Pitch in Acceptable Range: {pmin} ≤ P ≤ {pmax}",,
                                                      "AreStrakesAcceptable") With {
                                                          .Value = p.Feet.Value.IsGreaterThanOrEqual(pmin.Feet.Value, 0.01) And p.Feet.Value.IsLessThanOrEqual(pmax.Feet.Value, 0.01)
                                                      }

        Report.Add({p, pmin, pmax, Chk1, Blank()})

        Dim Tdepth As Units.Length = Strake.Width
        Tdepth.Parameter = "T"
        ' Depth limits are 0.1b and 0.12b, compared in inches.
        Dim Tmin = New Units.Length(Me, Html.Subscript("T", "min"), $"Minimum Acceptable Strake Depth: 0.1•{Bx}",,,
                                    "AreStrakesAcceptable") With {
                                    .BaseOverrideGet = Function(x) DimCheck(0.1 * Bx.Inches, Tdepth.Inches.Value)}
        Dim Tmax = New Units.Length(Me, Html.Subscript("T", "max"), $"Maximum Acceptable Strake Depth: 0.12•{Bx}",,,
                                    "AreStrakesAcceptable") With {
                                    .BaseOverrideGet = Function(x) DimCheck(0.12 * Bx.Inches, Tdepth.Inches.Value)}

        Dim Chk2 As Units.Boolean = New Units.Boolean(Me, Html.Subscript("Chk", "2"),
                                                      $"Depth in Acceptable Range: {Tmin} ≤ {Tdepth} ≤ {Tmax}",,
                                                      "AreStrakesAcceptable") With {
                                                          .Value = Tdepth.Inches.Value.IsGreaterThanOrEqual(Tmin.Inches.Value, 0.01) And Tdepth.Inches.Value.IsLessThanOrEqual(Tmax.Inches.Value, 0.01)
                                                      }
        Report.Add({Tdepth, Tmin, Tmax, Chk2, Blank()})

        ' Strakes must cover between 0.3H and 0.5H. Example: H 40 m needs 12 m to 20 m.
        Dim Lmin = New Parameter($"{Html.Subscript("L", "min")}", $"Minimum Req'd Strake Length: 0.3•{H()}",
                                 DimCheck(0.3 * H(), Ls), PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Dim Lmax = New Parameter($"{Html.Subscript("L", "max")}", $"Maximum Req'd Strake Length: 0.5•{H()}",
                                 DimCheck(0.5 * H(), Ls), PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Dim Chk3 As Units.Boolean = New Units.Boolean(Me, Html.Subscript("Chk", "3"),
                                                      $"Length in Acceptable Range:  {Lmin} ≤ {Ls} ≤ {Lmax}",,
                                                      "AreStrakesAcceptable") With {.Value = Ls.Value.IsGreaterThanOrEqual(Lmin, 0.01) And Ls.Value.IsLessThanOrEqual(Lmax, 0.01)}

        Report.Add({Ls, Lmin, Lmax, Chk3, Blank()})

        Dim LuMax = New Parameter($"{Html.Subscript("L", "u_max")}", $"Max Allowed Un-straked Length: b",
                                  Bx.Value, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        ' Unstraked length at the top is the stack height minus the strake top converted to
        ' metres. It may not exceed b.
        Dim Lu = New Parameter($"{Html.Subscript("L", "u")}", $"Length of Un-straked Portion at top of Stack",
                               H() - Strake.TopElev * 0.304801, PublicUnits.Unit.Length.Ft_m_3places, "METRIC")
        Dim Chk4 As Units.Boolean = New Units.Boolean(Me, Html.Subscript("Chk", "4"),
                                                      $"Un-straked Length @ Top Acceptable: {Lu} ≤ {LuMax}",,
                                                      "AreStrakesAcceptable") With {.Value = Lu.Value.IsLessThanOrEqual(LuMax, 0.01)}
        Report.Add({LuMax, Lu, Chk4, Blank()})
        ' Sc(0) uses B(0), so outside simplified mode it reads the first correlation length.
        Dim Chk5 As Units.Boolean = New Units.Boolean(Me, Html.Subscript("Chk", "5"), $"Scruton Number is Larger than 8",, "AreStrakesAcceptable") With {.Value = Sc(0) > 8}
        Report.Add({Sc(0), Chk5, Blank()})

        ' Any failed check fails the whole result; the strakes are then ignored and the strake
        ' factor is 1.
        Dim Result As Boolean = Chk1 And Chk2 And Chk3 And Chk4 And Chk5
        ' The result is shown on the report's heading line.
        Report.First.Result = If(Result, "PASS", "FAIL")

        Dim R1 As New ClsOutput_Collection
        If Result Then
            Report.AddLine($"The Vortex Shedding Analysis will be performed considering the strakes", Colors.Green, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
        Else
            Report.AddLine($"Strakes are not meeting the requirements and so they will be ignored for the vortex shedding analysis.", Colors.Red, System.Windows.HorizontalAlignment.Center, 12, General.HTMLFontStyle.Regular)
        End If
        Report.AddBlank()

        Return New Units.Boolean(Me, "IsStraked", "Are all strake criteria from EN 1993-3-2 Section B.2(3) Met?",,
                                 "AreStrakesAcceptable") With {.Value = Result, .OutputPre = Report}

    End Function

    ''' <summary>
    ''' Returns Master when it lies within 0.01 of Other, otherwise Other. Example: Other 4.500 and
    ''' Master 4.505 give 4.505, so the limit and the actual value compare as equal.
    ''' </summary>
    Private Function DimCheck(Other As Double, Master As Double) As Double
        If IsMatch(Master, Other, 0.01) Then Return Master Else Return Other
    End Function

    ''' <summary>
    ''' Gives an empty collection when no vortex loads have been applied.
    ''' </summary>
    Public Overrides Function StaticLoadsOutput() As ClsOutput_Collection
        If StaticLoads.Count > 0 Then
            Return StaticLoads.Output(TOCLevel + 1, FEA, 0, "Vortex Shedding Loads Applied to Model",
                                      "Vortex Shedding Loads Applied to Model")
        Else
            Return New ClsOutput_Collection
        End If
    End Function
    Public Overrides ReadOnly Property StaticLoadsPrimary() As ClsLoadPrimary
        Get
            ' The load vector uses direction (0, 0, 1), which is the cross-wind direction these
            ' loads act in.
            Return New ClsLoadPrimary("Vortex Across", "V", "Vortex", FEA.Create_Load_Vector(StaticLoads, Direction_Vector(0, 0, 1), 1))
        End Get
    End Property

End Class
