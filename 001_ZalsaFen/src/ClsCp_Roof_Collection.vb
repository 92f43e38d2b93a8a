' Holds a wind direction's roof pressure-coefficient entries as a list and turns them into report
' tables, checkout values and wind elements. Entries come in through the Add_Par, Add_Norm and Add
' overloads. Generate_Press_Table sorts and merges them with Consolidate, builds the table,
' creates wind elements from the unmerged list and then records checkout values. The collection's
' WindDirection is copied into every derived collection (sorted, unique or consolidated), so it
' stays the same through each step. Consolidate and Unique_Collection build their results from
' clones, while SortByDistStart rebuilds the list in place.
Imports System.Windows
Imports ZalsaDex

<Serializable> Public Class ClsCp_Roof_Collection
    Inherits List(Of ClsCp_Roof)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the items one at a time with Me.Add, in the order given. WindDirection is left unset,
    ''' so callers that need it set it afterwards, as Generate_Press_Table does with a With block.
    ''' </summary>
    Public Sub New(ByVal List As IEnumerable(Of ClsCp_Roof))
        For Each x In List
            Me.Add(x)
        Next
    End Sub

    ''' <summary>
    ''' Starts an empty collection tagged with a wind direction. SortByDistStart, Unique_Collection
    ''' and Consolidate use this overload so their results keep the direction.
    ''' </summary>
    Public Sub New(ByVal _WindDirection As String)
        WindDirection = _WindDirection
    End Sub

    Public Property UseParRidgeCriteria As Boolean
    Public Property WindDirection As String

    Public Sub Add_Par(ByVal Var As String, ByVal Desc_Short As String, ByVal Location As String, ByVal Zone_Start As Double, ByVal Zone_Start_String As String,
                       ByVal Zone_End As Double, ByVal Zone_End_String As String,
                       ByVal Dist_Start As Double, ByVal Dist_End As Double, ByVal Cp_Min As Double, ByVal Cp_Max As Double,
                       ByVal Panels As ClsPanel_Collection, Optional ByVal Override_GCPI As Object = Nothing, Optional ByVal HorPress As Boolean = False)
        Dim NewCp As New ClsCp_Roof
        ' The new entry gets Panels.Clone, not the caller's Panels object. Override_GCPI goes in
        ' as given, without passing through FixGCPi.
        NewCp.SetAll_ParToRidge(Var, Desc_Short, Location, Zone_Start, Zone_Start_String, Zone_End, Zone_End_String, Dist_Start, Dist_End, Cp_Min, Cp_Max, Panels.Clone, Override_GCPI, HorPress)
        Me.Add(NewCp)
    End Sub

    ''' <summary>
    ''' Turns an override of -1 into Nothing, so -1 is never stored as a real GCpi override. For
    ''' master users it also shows a message and then hits Stop, which breaks into an attached
    ''' debugger. A Nothing argument compares as zero against -1, so it is returned unchanged.
    ''' </summary>
    Private Function FixGCPi(ByVal Override_GCPi As Object) As Object
        If Override_GCPi = -1 Then
            Override_GCPi = Nothing
            If Valretro_ApplicationInfo.IsValretroMasterUser Then
                ValretroBox.Show("This Override_GCPi value is -1 and it should be nothing, trace down the problem and fix it", "", MessageBoxButton.OK)
                Stop
            End If
        End If
        Return Override_GCPi
    End Function

    Public Overloads Sub Add_Norm(ByVal Var As String, ByVal Description As String, ByVal x0 As Double, ByVal x1 As Double, ByVal Cp0 As Double,
                                  ByVal Cp01 As Double, ByVal Panels As ClsPanel_Collection, Optional ByVal GCpi As Object = Nothing, Optional ByVal Location As String = "",
                                  Optional ByVal _BasisNA As Boolean = False)
        Dim NewCp As New ClsCp_Roof
        ' The GCpi override goes through FixGCPi before it is stored. BasisNA is set after
        ' SetAll_NormToRidge, so it is not overwritten by that call.
        NewCp.SetAll_NormToRidge(Var, Description, x0, x1, Cp0, Cp01, Panels.Clone, FixGCPi(GCpi), Location)
        NewCp.BasisNA = _BasisNA
        Me.Add(NewCp)
    End Sub
    ''' <summary>
    ''' Changes the passed entry's Override_GCPI before adding that same entry, not a clone.
    ''' </summary>
    Public Overloads Sub Add(ByVal Inst As ClsCp_Roof, ByVal Override_GCPI As Object)
        Inst.Override_GCPI = FixGCPi(Override_GCPI)
        Me.Add(Inst)
    End Sub
    Public Overloads Sub Add(ByVal Cp_Col As ClsCp_Roof_Collection)
        ' Adds the other collection's items directly, with no clone and no GCpi change.
        AddRange(Cp_Col)
    End Sub
    Public Overloads Sub Add(ByVal Cp_Col As ClsCp_Roof_Collection, ByVal Override_GCPI As Object)
        For Each x In Cp_Col
            ' FixGCPi runs here and again inside Add(Inst, Override). The second call sees Nothing
            ' if the first one replaced -1, so the warning is shown once per item.
            Me.Add(x, FixGCPi(Override_GCPI))
        Next
    End Sub

    Public Sub SortByDistStart()
        ' Despite the name, Var is the primary sort key, with Dist_Start second and Description
        ' third. For example, Var "R2" at 0 ft comes after Var "R1" at 30 ft. OrderBy and ThenBy
        ' are stable, so full ties keep their insertion order.
        Dim Sorted As List(Of ClsCp_Roof) = Me.Clone.OrderBy(Function(k) k.Var).ThenBy(Function(k) k.Dist_Start).ThenBy(Function(k) k.Description).ToList
        Dim NewCol As New ClsCp_Roof_Collection(WindDirection)
        For Each Cp In Sorted
            NewCol.Add(Cp)
        Next
        ' The list is cleared only after the sorted copy exists. It is then refilled with Cp.Clone
        ' of each sorted entry, so the collection no longer holds the entry objects it had before
        ' the call.
        Me.Clear()
        For Each Cp In NewCol
            Me.Add(Cp.Clone)
        Next
    End Sub

    Public Function Generate_Output() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' Rows come from Unique_Collection, so entries with the same Var, Description, Cp_Min and
        ' Cp_Max give one line, in the Var, Dist_Start, Description order.
        For Each Cp In Unique_Collection()
            Output.Add(Cp.LineOut)
        Next
        Return Output
    End Function

    ''' <summary>
    ''' Builds one MWFRS pressure table. Entries with zero internal-pressure coefficients are listed
    ''' before those with GCpi. This method also creates wind elements in windElems and finishes by
    ''' writing checkout values.
    ''' </summary>
    Public Function Generate_Press_Table(ByVal TOClevel As Integer, ByVal Description As String, ByRef windElems As ClsWindElementCollection, ByVal TitleDesc As String,
                                         Optional ByVal ReductionFactor As Parameter = Nothing) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' An entry goes in the no-GCPi group only if both GCPiPos and GCPiNeg are within 0.0001 of
        ' zero. The GCPi group takes entries where either one tests non-zero.
        Dim Cp_NoGCPi As New ClsCp_Roof_Collection(Me.Where(Function(x) x.GCPiPos.IsZero(0.0001) AndAlso x.GCPiNeg.IsZero(0.0001)).ToList) With {.WindDirection = WindDirection}
        Dim Cp_GCPi As New ClsCp_Roof_Collection(Me.Where(Function(x) x.GCPiPos.IsNotZero OrElse x.GCPiNeg.IsNotZero).ToList) With {.WindDirection = WindDirection}
        ' Each group is merged separately with GCpi overrides compared. Entries with different
        ' overrides therefore stay as separate rows, and the two groups are never merged with each
        ' other.
        Cp_NoGCPi = Cp_NoGCPi.Consolidate(True)
        Cp_GCPi = Cp_GCPi.Consolidate(True)

        ' Every column uses the same nesting of DashesList, with the no-GCPi group first and the
        ' GCPi group second. This keeps row i aligned across all columns. Text-only columns pass
        ' Nothing as the second sequence for the GCPi group.
        Dim Descriptions As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.TableDescription), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.TableDescription), Nothing, True).ToListOfString, True)
        Dim Vars As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.Var), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.Var), Nothing, True).ToListOfString, True)
        Dim Locations As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.LocationString), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.LocationString), Nothing, True).ToListOfString, True)
        Dim DistStarts As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.DistStartText), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.DistStartText), Nothing, True).ToListOfString, True)
        Dim DistEnds As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.DistEndText), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.DistEndText), Nothing, True).ToListOfString, True)
        Dim Bases As List(Of Object) = ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.Basis), ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.Basis), Nothing, True).ToListOfString, True)

        ' Wind elements come from the full, unconsolidated list, not from the merged rows shown in
        ' the table.
        CreateWindElements(windElems)

        ' The check ignores case, so "Floor" and "2nd FLOOR" both match. In that case only the
        ' component and description texts are renamed from "Roof" to "Floor".
        Dim IsFloor As Boolean = Description.ToLower.Contains("floor")
        If IsFloor Then
            Vars = Vars.ToListOfString.ReplaceString("Roof", "Floor").ToListOfObject
            Descriptions = Descriptions.ToListOfString.ReplaceString("Roof", "Floor").ToListOfObject
        End If

        Dim ParComponent As New Parameter("Component", "The building component for pressures")
        Dim ParBasis As New Parameter("Basis", "P=Parallel to Ridge: N=Normal to Ridge")
        Dim ParLocation As New Parameter("Location", "Reference Graphic in Output for Values")
        Dim ParStart As New Parameter("Start", "Start Dist from Windward Edge")
        Dim ParEnd As New Parameter("End", "End Dist from Windward Edge")
        Dim ParSlope As New Parameter("θ", "Roof Slope Relative to Wind")
        Dim ParCpMin As New Parameter(Html.Subscript("C", "pMin"), "Smallest Coefficient Magnitude")
        Dim ParCpMax As New Parameter(Html.Subscript("C", "pMax"), "Largest Coefficient Magnitude")
        Dim ParPmin As New Parameter(Html.Subscript("P", "min"), String.Format("Min Press projected on vertical plane {0}", Ref.Ch26.MinPress.Subscript()))
        Dim ParGCPi As New Parameter(MainMenuGlobal.ASCE.Standard.GCpi(False, True).Parameter.Replace("piTu", "piT"), MainMenuGlobal.ASCE.Standard.GCpi(False, True).Description.Replace("Uplift ", ""))
        ' The gust factor depends on WindDirection. The two Proof parameters combine it with
        ' Cp_Min and Cp_Max to form the legend entries for minimum and maximum pressure.
        Dim ParG As Parameter = MainMenuGlobal.ASCE?.Standard.G(WindDirection, 1)
        Dim ParPressMin As Parameter = MainMenuGlobal.ASCE.Standard.Proof(Html.Subscript("P", "min"), ParCpMin, False, 0, ParG)
        Dim ParPressMax As Parameter = MainMenuGlobal.ASCE.Standard.Proof(Html.Subscript("P", "max"), ParCpMax, True, 0, ParG)

        Dim TableData As New ZalsaDex.Reports.Add.ClsTableData(Me, TOClevel,
                                                                    String.Format("{0} {1} Pressures {2}", Description, MainMenuGlobal.ASCE.Standard.WindLoadType, TitleDesc.Brackets),
                                                                    String.Format("{0} {1} Pressures {2}", Description, MainMenuGlobal.ASCE.Standard.WindLoadType, TitleDesc.Brackets),
                                                                    Functions_ZalsaFen.LoadFac_String(MainMenuGlobal.ASCE.Standard.LF), False, True, True)
        TableData.Cols.AddOldColIEntry(ParComponent, Vars, PublicUnits.Unit.[String], 0, "")
        TableData.Cols.AddCol("Description", "", PublicUnits.Unit.[String], 0, 1, Descriptions)
        TableData.Cols.AddCol(ParLocation.Parameter, "", PublicUnits.Unit.[String], 1, 1, Locations)
        TableData.Cols.AddOldColIEntry(ParStart, DistStarts, PublicUnits.Unit.Length.Ft_m_3places, 1, "")
        TableData.Cols.AddOldColIEntry(ParEnd, DistEnds, PublicUnits.Unit.Length.Ft_m_3places, 1, "")
        TableData.Cols.AddOldColIEntry(ParSlope, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.Slope.Abs),
                                                                          ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.Slope.Abs), Nothing, True).ToListOfObject, True),
                                       PublicUnits.Unit.Angular.Degrees.Places2, 1, "")
        TableData.Cols.AddOldColIEntry(ParBasis, Bases, PublicUnits.Unit.[String], 1, "")
        TableData.Cols.AddDivider(Vars.Count)
        ' No-GCPi rows show GCPiPos as plain text. GCPi rows put "+" before a non-zero GCPiPos,
        ' and their GCPiNeg values go in as the second sequence. For example, 0.18 and -0.18 would
        ' show as "+0.18" and "-0.18".
        TableData.Cols.AddOldColIEntry(ParGCPi, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) String.Format("{0}", x.GCPiPos)),
                                                                         ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) String.Format("{0}{1}", If(x.GCPiPos.IsZero(0.0001), "", "+"), x.GCPiPos)),
                                                                                                  Cp_GCPi.Select(Function(x) String.Format("{0}", x.GCPiNeg)), True).ToListOfString, True),
                                       PublicUnits.Unit.[String], 2, "")
        TableData.Cols.AddOldColIEntry(ParCpMin, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.Cp_Min),
                                                                          ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.Cp_Min), Nothing, True), True),
                                       PublicUnits.Unit.None.Flex3, 1, "")
        TableData.Cols.AddOldColIEntry(ParCpMax, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.Cp_Max),
                                                                          ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.Cp_Max), Nothing, True), True),
                                       PublicUnits.Unit.None.Flex3, 1, "")
        TableData.Cols.AddDivider(Vars.Count)
        ' For GCPi rows the positive- and negative-GCpi pressures are both passed, in the same
        ' layout as the GCpi column above. Only the positive-GCpi pressure is given for no-GCPi
        ' rows.
        TableData.Cols.AddOldColIEntry(ParPressMin, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.PressCpMinGCpiPos.Value),
                                                                             ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.PressCpMinGCpiPos.Value),
                                                                                                      Cp_GCPi.Select(Function(x) x.PressCpMinGCpiNeg.Value).ToListOfObject, True), True),
                                       PublicUnits.Unit.WindPress.Psf_KPa, 2, "")
        TableData.Cols.AddOldColIEntry(ParPressMax, ValretroFunctions.DashesList(Cp_NoGCPi.Select(Function(x) x.PressCpMaxGCpiPos.Value),
                                                                             ValretroFunctions.DashesList(Cp_GCPi.Select(Function(x) x.PressCpMaxGCpiPos.Value),
                                                                                                      Cp_GCPi.Select(Function(x) x.PressCpMaxGCpiNeg.Value).ToListOfObject, True), True),
                                       PublicUnits.Unit.WindPress.Psf_KPa, 2, "")
        TableData.Cols.AddDivider(Vars.Count)
        ' The same minimum pressure is repeated once per consolidated row in each group, so this
        ' column has as many rows as the others.
        TableData.Cols.AddOldColIEntry(ParPmin, ValretroFunctions.DashesList(Enumerable.Repeat(MainMenuGlobal.ASCE.Standard.MinimumPressure(True), Cp_NoGCPi.Count),
                                                                         ValretroFunctions.DashesList(Enumerable.Repeat(MainMenuGlobal.ASCE.Standard.MinimumPressure(True), Cp_GCPi.Count), Nothing, True), True),
                                       PublicUnits.Unit.WindPress.Psf_KPa, 2, "")
        TableData.Notes.AddLine(String.Format("Roof Pressures based upon {0}:", Ref.Ch27.Pt1.Ref))

        ' These parameters form the two-column legend under the table. Optional entries are added
        ' below only when their condition holds.
        Dim Params As New List(Of IEntry) From {ParComponent, ParLocation, ParStart, ParEnd, ParCpMin, ParCpMax, ParPressMin, ParPressMax, ParGCPi, ParBasis, ParPmin, ParSlope,
                                                MainMenuGlobal.ASCE.Standard.MinimumPressMWFRS(False)}
        ' The reduction factor is listed only when it is below 1.
        If ReductionFactor < 1 Then
            Params.Add(ReductionFactor)
        End If
        If MainMenuGlobal.ASCE.Standard.UseTornadoLoads Then
            Dim KvtNeg As Parameter = MainMenuGlobal.ASCE.Standard.KvT(True, True, False, "", False)
            ' The negative tornado factor is described as uplift for roofs. For floors its text
            ' says no uplift applies, and the positive factor keeps its downward description.
            KvtNeg.Description = If(IsFloor, "Floor doesn't experience uplift", String.Format("{0} for Negative Uplift Pressures", PublicUnits.Unit.None.Places1.SendStrToForm(KvtNeg.Value, False, False)))
            Dim KvtPos As Parameter = MainMenuGlobal.ASCE.Standard.KvT(True, False, False, "", False)
            KvtPos.Description = String.Format("{0} for Positive Downward Pressures", PublicUnits.Unit.None.Places1.SendStrToForm(KvtPos.Value, False, False))
            Params.AddRange(New IEntry() {KvtNeg, KvtPos})
        End If
        ' Floors get their own height note and sign legend, with -Press as downward and +Press as
        ' upward. Roofs use the standard's sign convention instead.
        If IsFloor Then
            Params.Add(New Parameter("h", String.Format("Floor Height above Grade: {0}", MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.Helev)))
            Params.Add(New Parameter("-Press", "Downward on Floor"))
            Params.Add(New Parameter("+Press", "Upward on Floor"))
            Params.Add(New Parameter("Warning", "Don't use Floor loads to reduce overturning moment"))
        Else
            Params.AddRange(MainMenuGlobal.ASCE.Standard.PressureSignConvention)
        End If
        TableData.Notes.Add2Col(Params)
        ' The note about uplift combined with live or snow load is added for roofs only.
        If Not IsFloor Then
            TableData.Notes.AddLine(String.Format("• The smaller uplift pressures due to {0} can become critical when wind is combined  with roof live load or snow load; load combinations are given in ASCE 7", ParCpMin.Parameter))
        End If
        Output.Add(TableData.Output(Nothing, True))
        TableData = Nothing
        ' Checkout values are written after the table is output. They come from a fresh
        ' Consolidate of this collection.
        CheckOut()
        Return Output
    End Function

    ''' <summary>
    ''' Records PressMax and PressMin for each consolidated entry under a text key. Domed roofs are
    ''' skipped entirely.
    ''' </summary>
    Private Sub CheckOut()
        If MainMenuGlobal.ASCE.Building.RoofType.NotIn({"Domed"}) Then
            Dim Consolidated As ClsCp_Roof_Collection = Consolidate(True)
            ' All six sequences come from the same Consolidated list, so ElementAtOrDefault(i)
            ' refers to the same entry in each one.
            Dim PressMins As IEnumerable(Of Double) = Consolidated.Select(Function(x) x.PressMinOverall)
            Dim PressMaxs As IEnumerable(Of Double) = Consolidated.Select(Function(x) x.PressMaxOverall)
            Dim Descs As IEnumerable(Of String) = Consolidated.Select(Function(x) x.TableDescription)
            Dim Locs As IEnumerable(Of String) = Consolidated.Select(Function(x) x.LocationString)
            Dim Starts As IEnumerable(Of String) = Consolidated.Select(Function(x) x.DistStartText)
            Dim Ends As IEnumerable(Of String) = Consolidated.Select(Function(x) x.DistEndText)
            For i As Integer = 0 To PressMins.Count - 1
                ' A value whose runtime type is String is used as it is. Any other value is
                ' converted to a double and formatted with ToString_LenBig.
                Dim StartText As String = If(Starts.ElementAtOrDefault(i).GetType Is GetType(String), Starts.ElementAtOrDefault(i), ZalsaDex.Extensions.ConvertToDouble(Starts.ElementAtOrDefault(i)).ToString_LenBig)
                Dim EndText As String = If(Ends.ElementAtOrDefault(i).GetType Is GetType(String), Ends.ElementAtOrDefault(i), ZalsaDex.Extensions.ConvertToDouble(Ends.ElementAtOrDefault(i)).ToString_LenBig)
                Dim Tornado As String = If(MainMenuGlobal.ASCE.Standard.UseTornadoLoads, "Tornado|", "")
                ' The key is built from fields joined by "|", and commas in the location are
                ' replaced by spaces. For example, with direction "X", description "Roof",
                ' location "A,B", start "0" and end "10", the result is "MWFRS|X|Roof|Loc=A
                ' B|Start=0|End=10". When tornado loads are on, "Tornado|" is inserted before the
                ' direction.
                Dim Key As String = String.Format("MWFRS|{0}{1}|{2}|Loc={3}|Start={4}|End={5}", Tornado, WindDirection, Descs.ElementAtOrDefault(i), Locs.ElementAtOrDefault(i).Replace(",", " "), StartText, EndText)
                ' The null-conditional call skips both Adds when the standard has no CheckOut
                ' collection.
                MainMenuGlobal.ASCE.Standard.CheckOut?.Add(String.Format("{0}|PressMax", Key), PressMaxs.ElementAtOrDefault(i))
                MainMenuGlobal.ASCE.Standard.CheckOut?.Add(String.Format("{0}|PressMin", Key), PressMins.ElementAtOrDefault(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a simpler net-coefficient (Cnet) table directly from this list, without consolidating
    ''' it. The velocity pressure is computed here from V, Kz and Kzt instead of coming from the
    ''' entries.
    ''' </summary>
    Public Function Generate_Press_Table_Cnet(ByVal Description As String, ByVal V As Double, ByVal Kz As Double, ByVal Kzt As Double, ByVal LF As Double, ByVal Wind_Direction As String,
                                              ByRef windElems As ClsWindElementCollection, ByVal Building As ClsBuilding, ByVal MinimumPressure As Double,
                                              ByVal Cp_Col_Consolidated As ClsCp_Roof_Collection, ByVal TitleDesc As String,
                                              Optional ByRef CheckOut As ClsCheckOutput_Collection = Nothing) As ClsOutput_Collection
        Dim Vars As New List(Of Object)
        Dim CpMins As New List(Of Object)
        Dim CpMaxs As New List(Of Object)
        Dim PressMins As New List(Of Object)
        Dim PressMaxs As New List(Of Object)
        Dim Count As Integer = 0
        Dim CpMin, CpMax, PressMin, PressMax As Double
        For Each Cp In Me
            Vars.Add(Cp.Var_Detailed)
            CpMin = Cp.Cp_Min
            CpMax = Cp.Cp_Max
            ' Pressure is 0.00256·V²·Kz·Kzt·Cp. For example, V=100, Kz=0.85, Kzt=1 and Cp_Min=-0.8
            ' gives 25.6 × 0.85 × -0.8 = -17.408. LF only feeds the load-factor text and does not
            ' change this value.
            PressMin = 0.00256 * V ^ 2 * Kz * Kzt * CpMin
            CpMins.Add(CpMin)
            PressMins.Add(PressMin)
            PressMax = 0.00256 * V ^ 2 * Kz * Kzt * CpMax
            CpMaxs.Add(CpMax)
            PressMaxs.Add(PressMax)
            ' Each entry's panels get elements from the computed pressures, not from the raw
            ' coefficients, together with the given minimum pressure.
            Cp.Panels.Create_Elements(Cp.Var_Detailed, PressMin, PressMax, MinimumPressure, Wind_Direction, windElems)
            Count += 1
        Next

        Dim TableData As New ZalsaDex.Reports.Add.ClsTableData(Me, 1, String.Format("Roof Pressures: {0}", TitleDesc),
                                                                    String.Format("Roof Wind Pressures for +/-Internal Pressure - {0}", TitleDesc),
                                                                    Functions_ZalsaFen.LoadFac_String(LF), False, True, True)
        TableData.Cols.AddCol("Roof Var", "", PublicUnits.Unit.[String], 0, 1, Vars)
        ' As the notes below state, Cp_Min fills the +Int Press column and Cp_Max fills the -Int
        ' Press column.
        TableData.Cols.AddCol("Cnet", "+Int Press", PublicUnits.Unit.None.Places3, 2, 1, CpMins)
        TableData.Cols.AddCol("Cnet", "-Int Press", PublicUnits.Unit.None.Places3, 2, 1, CpMaxs)
        TableData.Cols.AddCol("Pressure", "+Int Press", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, PressMins)
        TableData.Cols.AddCol("Pressure", "-Int Press", PublicUnits.Unit.WindPress.Psf_KPa, 2, 1, PressMaxs)
        TableData.Notes.AddLine("  Notes Roof Pressures:")
        TableData.Notes.AddLine(String.Format("  Kz       = Velocity Press Exp Coefficient taken at 'h' [ASCE 7-10 Table 27.3-1] = {0}", Format(Kz, "0.0##")))
        TableData.Notes.AddLine(String.Format("  Kzt      = Topographic Factor [ASCE 7-10 Fig 26.8-1] = {0}", Format(Kzt, "0.0##")))
        TableData.Notes.AddLine("  C_net    = Cnet from Table 1609.6.2, +Int Press uses Min val, -Int Press uses Max Val")
        TableData.Notes.AddLine("  Pressure = 0.00256 * V^2 * Kz * Cnet * Kzt  {Eqn 16-35}")
        TableData.Notes.AddLine("  OH = Overhang    X = Dir along Ridge   Y = Dir Perpendicular to Ridge  Z = Vertical  ")
        TableData.Notes.AddLine("  * A smaller uplift pressure can become critical when wind is combined")
        TableData.Notes.AddLine("    with roof live load or snow load;  load combinations are given in ASCE 7")
        TableData.Notes.AddLine(String.Format("  {0}", "• Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface"))
        Return TableData.Output(Nothing, True)
    End Function

    ''' <summary>
    ''' Only entries that have panels create elements. The raw Cp_Min and Cp_Max coefficients are
    ''' passed, with a minimum pressure of 0.
    ''' </summary>
    Public Sub Create_Elements_Ch27Pt2(ByVal Wind_Direction As String, ByRef windElems As ClsWindElementCollection)
        For Each x In Me.Where(Function(p) p.Panels.Count > 0)
            x.Panels.Create_Elements(x.Var_Detailed, x.Cp_Min, x.Cp_Max, 0, Wind_Direction, windElems) ' 0 MinPress for roof
        Next
    End Sub
    Public Sub Create_Elements_Ch28Pt1(ByVal Wind_Direction As String, ByRef windElems As ClsWindElementCollection, ByVal MinPress_Roof As Double, ByVal MinPress_Wall As Double)
        For Each x In Me.Where(Function(p) p.Panels.Count > 0)
            ' The first panel decides the minimum for the whole entry. The roof minimum applies if
            ' its MWFRS component is Roof or Overhang, or if its location matches ROOF, END or OH.
            ' Every other case gets the wall minimum.
            Dim MinimumPressure As Double = If(x.Panels.Item(0).MWFRSComponent.In({"Roof", "Overhang"}) OrElse x.Panels.Item(0).Location.InAny({"ROOF", "END", "OH"}), MinPress_Roof, MinPress_Wall)
            ' Unlike the Ch27 variant, this passes the entry's HorPress flag through to element
            ' creation.
            x.Panels.Create_Elements(x.Var_Detailed, x.Cp_Min, x.Cp_Max, MinimumPressure, Wind_Direction, windElems, x.HorPress)
        Next
    End Sub
    ''' <summary>
    ''' Removes duplicates by keeping the first entry for each combination of Var, Description,
    ''' Cp_Min and Cp_Max. Coefficients count as equal within 0.01. Distances and locations are
    ''' ignored, so a later duplicate zone is dropped rather than merged.
    ''' </summary>
    Public Function Unique_Collection() As ClsCp_Roof_Collection
        Dim Cp_Col As New ClsCp_Roof_Collection(Me.WindDirection)
        For Each Cp In Me
            If Cp_Col.Count > 0 Then
                Dim Dupe As Boolean = False
                For Each Cp_Added In Cp_Col
                    Dim DupeThis As Boolean = True
                    ' Each later entry is compared against every entry kept so far, so the time
                    ' taken grows with the square of the list length.
                    If Cp_Added.Var <> Cp.Var Then DupeThis = False
                    If Cp_Added.Description <> Cp.Description Then DupeThis = False
                    If Cp_Added.Cp_Min.IsNotEqual(Cp.Cp_Min, 0.01) Then DupeThis = False
                    If Cp_Added.Cp_Max.IsNotEqual(Cp.Cp_Max, 0.01) Then DupeThis = False
                    If DupeThis = True Then Dupe = True : Exit For
                Next
                ' Kept entries are clones, so the result can be sorted without touching this
                ' collection.
                If Dupe = False Then Cp_Col.Add(Cp.Clone)
            Else
                Cp_Col.Add(Cp.Clone)
            End If
        Next

        ' Sorted by Var, then Dist_Start, then Description, which is the order Generate_Output
        ' prints.
        Cp_Col.SortByDistStart()
        Return Cp_Col

    End Function

    ''' <summary>
    ''' Merges entries that match on Var, Description and Cp_Min/Cp_Max (within 0.01) into one entry
    ''' covering their combined span. The GCpi override must also match when Check_GCPI is True.
    ''' </summary>
    Public Function Consolidate(ByVal Check_GCPI As Boolean) As ClsCp_Roof_Collection
        Dim NewConsolidated As New ClsCp_Roof_Collection(Me.WindDirection)
        ' Works on a sorted clone, so this collection keeps its order and its entries.
        Dim Me_Clone As ClsCp_Roof_Collection = Me.Clone

        Me_Clone.SortByDistStart()

        For Each Cp In Me_Clone
            If NewConsolidated.Count > 0 Then
                Dim Dupe As Boolean = False
                ' Inside the parentheses, AndAlso binds before OrElse. With Check_GCPI False the
                ' override test is therefore skipped. With it True, both overrides must be
                ' Nothing, or Equals must be true. For boxed numbers, Equals also needs the same
                ' type, so 0.18 as Double does not match a Single 0.18.
                For Each Cp_Added In NewConsolidated.Where(Function(x) x.Cp_Min.IsEqual(Cp.Cp_Min, 0.01) AndAlso
                                                                      x.Cp_Max.IsEqual(Cp.Cp_Max, 0.01) AndAlso
                                                                      x.Var = Cp.Var AndAlso
                                                                      x.Description = Cp.Description AndAlso
                                                                     (Check_GCPI = True AndAlso ((x.Override_GCPI Is Nothing AndAlso Cp.Override_GCPI Is Nothing) OrElse
                                                                                                 (x.Override_GCPI IsNot Nothing AndAlso x.Override_GCPI.Equals(Cp.Override_GCPI))) OrElse
                                                                      Check_GCPI = False)
                                                           )
                    ' The merged entry takes this entry's end, so zones 0–10 and 10–20 become one
                    ' zone from 0 to 20. Zones do not have to touch: a match farther down the list
                    ' still stretches the entry over any gap.
                    Cp_Added.Zone_End = Cp.Zone_End
                    Cp_Added.Dist_End = Cp.Dist_End
                    Cp_Added.Zone_End_String = Cp.Zone_End_String
                    ' Each merged entry gains this entry's location, so Locations ends up as A, B
                    ' for the example above.
                    Cp_Added.Locations.Add(Cp.Location)
                    Dupe = True
                Next
                ' An entry with no match starts a new consolidated entry, listing its own location
                ' first.
                If Dupe = False Then
                    Dim AddNew As ClsCp_Roof = Cp.Clone
                    ' The clone's Parent is set to the new collection, not this one.
                    AddNew.Parent = NewConsolidated
                    AddNew.Locations.Add(Cp.Location)
                    NewConsolidated.Add(AddNew)
                End If
            Else
                Dim Newclone As ClsCp_Roof = Cp.Clone
                Newclone.Parent = NewConsolidated
                Newclone.Locations.Add(Cp.Location)
                NewConsolidated.Add(Newclone)
            End If
        Next
        ' The constructor already set WindDirection, so this line assigns the same value again.
        NewConsolidated.WindDirection = Me.WindDirection
        Return NewConsolidated
    End Function
    ''' <summary>
    ''' Makes each entry's Parent this collection before it creates its elements. This replaces any
    ''' Parent that Consolidate set on those entries.
    ''' </summary>
    Private Sub CreateWindElements(ByRef WindElems As ClsWindElementCollection)
        For Each Cp In Me
            Cp.Parent = Me
            Cp.CreateElements(WindElems)
        Next
    End Sub

End Class
