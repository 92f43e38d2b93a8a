' Provides the shared logic of a components-and-cladding (C&C) wind analysis. Subclasses supply
' one calculator object per analysis part, and CCBasis, read from the global ASCE settings, picks
' the part that CCPart hands zones, figures, images and detailed tables to. Zone lists are rebuilt
' on demand into ZoneList through UpdateZones, and AddCore lets subclasses add wall, parapet and
' overhang zones to them. BuildTables walks the active C&C locations and sets the global current
' location before emitting the output for each one. BuildTableSummary takes its rows and area
' columns from SummaryColumns, and SummaryColumns also records every pressure in the standard's
' CheckOut store.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Ref.Ch30
Imports ZalsaFen.CCExtensions
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.Html
Imports ZalsaFen.MainMenuGlobal

<Serializable()>
Public MustInherit Class CC_Anal_Base
    Inherits WPFNotificationsBase
    Implements ICCAnalysis
    ''' <summary>
    ''' Each part property returns the calculator for one CCBases value. CCPart chooses among them
    ''' by CCBasis, and its callers guard against Nothing with ?.; SummaryNotesIEntry calls the
    ''' chosen part directly.
    ''' </summary>
    Public MustOverride ReadOnly Property CCLowRise As ICC_LowRise Implements ICCAnalysis.CCLowRise
    Public MustOverride ReadOnly Property CCLowRiseSimplified As ICC_LowRiseSimplified Implements ICCAnalysis.CCLowRiseSimplified
    Public MustOverride ReadOnly Property CCHiRise As ICC_HiRise Implements ICCAnalysis.CCHiRise
    Public MustOverride ReadOnly Property CCHiRiseSpecial As ICC_HiRiseSpecial Implements ICCAnalysis.CCHiRiseSpecial
    Public MustOverride ReadOnly Property CCHiRiseSimplified As ICC_HiRiseSimplified Implements ICCAnalysis.CCHiRiseSimplified
    Public MustOverride ReadOnly Property CCOpen As ICC_Open Implements ICCAnalysis.CCOpen
    Public MustOverride ReadOnly Property CCAppurtenance As ICC_Appurtenance Implements ICCAnalysis.CCAppurtenance
    Public MustOverride ReadOnly Property CCCanopyAlternate As ICC_Appurtenance Implements ICCAnalysis.CCCanopyAlternate
    Public MustOverride ReadOnly Property CCOther As ICC_Other Implements ICCAnalysis.CCOther

    ''' <summary>
    ''' Holds the selectable analysis methods. The constructor seeds it with "None", so the
    ''' selection can always fall back to no C&amp;C analysis.
    ''' </summary>
    Public Property MethodsCC As New ClsMethodCollection Implements ICCAnalysis.MethodsCC

    ''' <summary>
    ''' Maps the chosen method name to and from MethodsCC, so CCType is always the name of the
    ''' currently selected method.
    ''' </summary>
    Public Property CCType As String Implements ICCAnalysis.CCType
        Get
            Return MethodsCC.GetMethodSelectedName
        End Get
        Set(Value As String)
            MethodsCC.SelectMethod(Value)
            ' The main window is refreshed after every change of method, so the change shows up at
            ' once.
            MainMenuGlobal.MainWindowUpdate()
        End Set
    End Property

    Public ReadOnly Property CCBasis As CCBases Implements ICCAnalysis.CCBasis
        Get
            Return ASCE.Standard.CCSettings.CCBasis
        End Get
    End Property

    Public Function CCTypeAppurtenance() As String Implements ICCAnalysis.CCTypeAppurtenance
        ' A HiRiseSimplified basis gives "Ch 30 Pt 4", and every other basis gives "Ch 30 Pt 6".
        ' The result labels the parapet headers and sections, and it also labels overhang notes.
        Return If(CCBasis.In(CCBases.HiRiseSimplified), "Ch 30 Pt 4", "Ch 30 Pt 6")
    End Function

    Public Sub New()
        ' The "None" entry has an empty criteria collection. BuildTables and BuildTableSummary
        ' test CCType against this exact name.
        MethodsCC.Add(New ClsMethod With {.Name = "None", .ToolTip = "No analysis of the Components and Cladding (C&C) will be performed", .MethodCriteriaCol = New ClsMethodCriteriaCollection()})
    End Sub

    Public Overrides Sub FileIO(prefix As String) Implements ICCAnalysis.FileIO
        ' Both summary settings and the elevation control are stored under keys built from prefix.
        ASCE.CCSettings.CCSummary.All.LineIO(prefix & "CCSummary", False)
        ASCE.CCSettings.CCSummaryOH.All.LineIO(prefix & "CCSummary_InclOH", False)
        LineIO(prefix & "CCSettings.ElevationControl", ASCE.CCSettings.ElevationControl, "Local")

        ASCE?.CCSettings?.Elevs?.FileIO("CCSettings")
        ASCE.CCSettings.UniqueAreas.FileIO(prefix & "CCUniqueAreas")
    End Sub

    ''' <summary>
    ''' The base version returns an empty sequence. Subclasses override it to give the full zone
    ''' list.
    ''' </summary>
    Public Overridable Function ListZonesAll() As IEnumerable(Of String) Implements ICCAnalysis.ListZonesAll
        Return {}
    End Function

    ''' <summary>
    ''' Replaced, not appended, by UpdateZones and AddCore. GetFigureMain reads its first entry.
    ''' </summary>
    Public Property ZoneList As New List(Of String) Implements ICCAnalysis.ZoneList

    Protected Standard As IWindStandard
    ''' <summary>
    ''' Subscripted pressure labels that subclasses can use in their output.
    ''' </summary>
    Protected P1 As Object = Subscript("P", "1")
    Protected P2 As Object = Subscript("P", "2")
    Protected P3 As Object = Subscript("P", "3")
    Protected P4 As Object = Subscript("P", "4")

    Public Function List_Zones(Standard As IWindStandard) As List(Of String) Implements ICCAnalysis.List_Zones
        Return List_Zones(Standard.ActiveBuilding)
    End Function

    Public Function ValidZoneList() As List(Of String) Implements ICCAnalysis.ValidZoneList
        ' This takes the figure-based path only when graphics are on and the building is not L
        ' shaped. In every other case it falls back to the computed zone list.
        If ASCE?.Building?.BuildingType <> "L Shaped" AndAlso Flags.Wind.CCGraphics Then
            ' Union merges the valid zones of figures 1 and 4 without duplicates. A figure that is
            ' Nothing adds no zones.
            Dim ls As List(Of String) = If(GetFigure("1")?.ValidZones, Enumerable.Empty(Of String)()).Union(If(GetFigure("4")?.ValidZones, Enumerable.Empty(Of String)())).ToList
            Dim zg = GetFigure("1")?.ZoneGeometries
            If zg IsNot Nothing Then
                If ASCE.Standard.ActiveBuilding?.Overhangs.Is_Overhang = True Then
                    ' Overhang zones are appended after the Union, so they can repeat zones
                    ' already in the list.
                    Dim ApplicableZones = zg?.ApplicableOverhangZones
                    If HasItems(ApplicableZones) Then ls.AddRange(ApplicableZones) 'Some zones have overhangs in all directions except for one, but we want all to be selected
                End If
            End If
            Return ls
        Else
            Return List_Zones(ASCE.Standard)
        End If
    End Function
    ''' <summary>
    ''' Recomputes ZoneList on every call. Any caller therefore also refreshes the shared ZoneList
    ''' as a side effect.
    ''' </summary>
    Public Function List_Zones(Building As ClsBuilding) As List(Of String)
        UpdateZones(Building)
        Return ZoneList.Reorder1PrimeBefore1
    End Function

    Protected Overridable Sub UpdateZones(Building As ClsBuilding)
        ' The base version takes the zones from the active part through GetZones. GetZones never
        ' returns Nothing, so ZoneList always ends up as a list.
        ZoneList = GetZones()?.ToList
    End Sub

    Public Sub RefreshCC() Implements ICCAnalysis.RefreshCC
        UpdateZones(MainMenuGlobal.ASCE.Standard.ActiveBuilding)
    End Sub

    ''' <summary>
    ''' Builds the final zone list. Worked example: {"1","2","2_OH"} on a building with overhang and
    ''' soffit drops 2_OH and adds walls 4 and 5. It then adds 1_OH, 1_OHS, 2_OH and 2_OHS and sorts
    ''' the result. A Nothing input leaves ZoneList unchanged.
    ''' </summary>
    Protected Sub AddCore(newZones As IEnumerable(Of String), Optional allowedOverHangs As IEnumerable(Of String) = Nothing)
        If newZones Is Nothing Then Exit Sub
        Dim AL As List(Of String) = newZones.ToList
        Dim BuildingItem = ASCE.Standard.ActiveBuilding
        ' Removing the existing overhang zones first, including "_OHS", keeps AddOverHangs from
        ' building names such as "2_OH_OH".
        AL.RemoveAll(Function(x As String) x.Contains("_OH"))
        AddWalls(AL, BuildingItem.RoofType)
        AddParapet(AL, BuildingItem)
        AddOverHangs(AL, BuildingItem, allowedOverHangs)
        ' Walls, parapets and overhangs can repeat zones that are already present, so the list is
        ' deduplicated before it is sorted.
        AL = AL.Distinct.ToList
        AL.Sort()
        ZoneList = AL
    End Sub

    Protected Sub AddParapet(AL As List(Of String), Building As ClsBuilding)
        If Building.Parapet.IsParapet Then
            AL.AddRange({"4_P", "5_P"})
        End If
    End Sub

    Protected Sub AddWalls(AL As List(Of String), RoofType As String)
        ' The exact type check adds walls only when the structure is a ClsBuilding itself, not a
        ' subclass of it, and its roof is not domed.
        If ASCE.Standard.Structure.GetType() Is GetType(ClsBuilding) AndAlso RoofType <> "Domed" Then 'we only want to add the walls for Buildings
            AL.AddRange({"4", "5"})
        End If
    End Sub

    Protected Sub AddOverHangs(AL As List(Of String), Building As ClsBuilding, allowedOverHangs As IEnumerable(Of String))
        ' With no allow-list given, every zone already in AL may receive an overhang.
        If allowedOverHangs Is Nothing Then allowedOverHangs = AL 'Add all potential overhang zones
        If Building.Overhangs IsNot Nothing Then

            ' ToList takes a snapshot of the zones that qualify before AL is extended. Without it,
            ' AL would be changed while it is being enumerated. The snapshot also means the new
            ' "_OH" entries are never themselves given overhangs.
            For Each ZN As String In AL.
            Where(Function(x As String) Not x.In("4", "5", "4_P", "5_P", "1W", "1L", "1C") AndAlso 'These areas do not have an overhang user selectable option
                                            x.In(allowedOverHangs)
            ).ToList
                If Building.Overhangs.Is_Overhang Then AL.AddRange({ZN & "_OH"}) 'add the zone overhang
                If Building.Overhangs.Is_Soffit Then AL.AddRange({ZN & "_OHS"}) 'add the soffit zone
            Next

        End If
    End Sub

    Public Overridable Function BuildTables() As ClsOutput_Collection Implements ICCAnalysis.BuildTables
        Dim output As New ClsOutput_Collection
        ' Only locations that actually hold results get a full report. Empty locations are handled
        ' by the Else branch.
        Dim ActiveLocs As IEnumerable(Of ClsCC_Collection) = CC.CCLocations.ActiveLocations.Where(Function(x As ClsCC_Collection) x.Count <> 0)
        ' A full report needs at least one non-empty location and a method other than "None".
        ' Otherwise only summary output is produced.
        If ActiveLocs.HasItems AndAlso CCType <> "None" Then
            For Each Loc As ClsCC_Collection In ActiveLocs
                ' Sets the shared current C&C location before any table for this location is
                ' built. BuildTableSummary sets it again for the same location.
                ASCE.CCSettings.SetCCLocationWithoutValidation(Loc.CCLocation)
                With output
                    ' The header, the state line, the optional image, the input echo, the detailed
                    ' table and then the summary are emitted in the order they should appear.
                    .AddHdr(0, $"C&C {ASCE.Standard.WindLoadType} per {ASCE.Standard.CCAnalysis.CCType} {Loc.CCLocation}", $"Components and Cladding (C&C) {ASCE.Standard.WindLoadType} Loads per {ASCE.Standard.CCAnalysis.CCType} {Loc.CCLocation}", "", "NEUTRAL", HorizontalAlignment.Center)
                    .AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center)
                    If AnalysisMethods.ShowGraphics Then
                        .AddBlank()
                        .AddImage(CC_Image(), 450, HorizontalAlignment.Center)
                    End If
                    .Add(InputEcho)
                    .Add(BuildTableDetailed(Loc))
                    If ASCE.CCSettings.CCSummary Then output.Add(BuildTableSummary(Loc, False))
                    ' The parapet tables are added only for roof locations and only when the
                    ' building has a parapet.
                    If Loc.CCLocation.In("Roof & Wall", "Roof -Y", "Roof +Y") Then
                        If ASCE?.Building.IsParapet Then
                            If CC.CCLocations.ActiveLocations()(0).ParapetCollection.HasItems Or ASCE.CCSettings.CCSummary Then
                                'This is a kludge to prevent an excess parapet table when all summary tables are on
                                'The conditional parampeter will need to be modified when length/width direction results are specified
                                .AddHdr(0, "C&C " & ASCE.Standard.WindLoadType & " per " & ASCE.Standard.CCAnalysis.CCTypeAppurtenance & " Parapet", "Components and Cladding (C&C) " & ASCE.Standard.WindLoadType & " Loads per " & ASCE.Standard.CCAnalysis.CCTypeAppurtenance & " Parapet", "", "NEUTRAL", HorizontalAlignment.Center)
                                .AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center)
                                If AnalysisMethods.ShowGraphics Then .AddBlank() : .AddImage(Parapet.Image, 350, HorizontalAlignment.Center)
                                .Add(ASCE?.Standard.CCAnalysis.BuildTableParapet(False))
                            End If
                            ' The parapet summary uses the IsParapetSummary mode, which gives rows
                            ' for the 4_P and 5_P zones.
                            If ASCE.CCSettings.CCSummary Then output.Add(BuildTableSummary(Loc, True))
                        End If

                    End If

                End With
            Next
        Else
            ' This path covers every active location, including empty ones, and writes output only
            ' when the summary setting is on. When CCType is "None", BuildTableSummary returns an
            ' empty collection, so only headers, images and input echo appear.
            For Each CC_Col As ClsCC_Collection In CC.CCLocations.ActiveLocations
                ASCE.CCSettings.SetCCLocationWithoutValidation(CC_Col.CCLocation)

                If ASCE.CCSettings.CCSummary Then
                    output.AddHdr(0, $"C&C {ASCE.Standard.WindLoadType} per {ASCE.Standard.CCAnalysis.CCType} {CC_Col.CCLocation}", $"Components and Cladding (C&C) {ASCE.Standard.WindLoadType} Loads per {ASCE.Standard.CCAnalysis.CCType} {CC_Col.CCLocation}", "", "NEUTRAL", HorizontalAlignment.Center)
                    output.AddBlank()
                    If AnalysisMethods.ShowGraphics Then output.AddBlank() : output.AddImage(CC_Image(), 450, HorizontalAlignment.Center)
                    output.Add(InputEcho)
                    output.Add(BuildTableSummary(CC_Col))
                    If ASCE?.Building?.IsParapet Then
                        output.AddHdr(0, "C&C " & ASCE.Standard.WindLoadType & " per " & ASCE.Standard.CCAnalysis.CCTypeAppurtenance & " Parapet", "Components and Cladding (C&C) " & ASCE.Standard.WindLoadType & " Loads per " & ASCE.Standard.CCAnalysis.CCTypeAppurtenance & " Parapet", "", "NEUTRAL", HorizontalAlignment.Center)
                        output.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center)
                        If AnalysisMethods.ShowGraphics Then output.AddBlank() : output.AddImage(Parapet.Image, 350, HorizontalAlignment.Center)
                        output.Add(ASCE?.Standard.CCAnalysis.BuildTableParapet(False))
                        output.Add(BuildTableSummary(CC_Col, True))
                    End If

                End If

            Next

        End If

        Return output

    End Function
    ''' <summary>
    ''' Tells whether a zone is in the current zone list after the optional exclusions are applied.
    ''' </summary>
    Protected Function Is_Zone_Applicable(Zone As String, Incl_Overhangs As Boolean, Incl_Parapets As Boolean) As Boolean
        ' Any zone containing "H", such as "2_OH" or "2_OHS", is rejected when overhangs are
        ' excluded. With Incl_Overhangs False, "2_OH" returns False before the list is consulted.
        If Not Incl_Overhangs And Zone.Contains("H") Then Return False
        If Not Incl_Parapets And Zone.Contains("_P") Then Return False
        ' This calls List_Zones, which rebuilds ZoneList on every test.
        Return List_Zones(ASCE.Standard).Any(Function(item) item = Zone)
    End Function

    Public Overridable Function TableOverhang(Incl_Background_Calcs As Boolean, RoofLoc As String, _CCPartNo As Integer) As ClsOutput_Collection Implements ICCAnalysis.TableOverhang
        ' By default the overhang and parapet tables come from the Chapter 30 Part 6 routines.
        ' Subclasses may override them.
        Return CC716.A716Ch30Pt6.TableOverhang(Incl_Background_Calcs, RoofLoc, _CCPartNo)
    End Function

    Public Overridable Function BuildTableParapet(UseSimplifiedMethod As Boolean) As ClsOutput_Collection Implements ICCAnalysis.BuildTableParapet
        Return CC716.A716Ch30Pt6.TableParapet(UseSimplifiedMethod)
    End Function
    ''' <summary>
    ''' Gathers the effective areas that become the summary columns. It takes areas from figure 5
    ''' and from either figure 1 or, for a canopy structure, the "Lower Surface" figure.
    ''' </summary>
    Public Function GetUniqueAreas() As List(Of Double)
        Dim AL As New List(Of Double)

        Try

            Dim Fig = GetFigure("5")

            If Fig IsNot Nothing Then
                AL.AddRange(Fig.Unique_Areas)
            End If

            Dim Fig_All = GetFigure(If(ASCE.Structure.Name.In("Canopy"), "Lower Surface", "1"))

            If Fig_All IsNot Nothing Then
                AL.AddRange(Fig_All.Unique_Areas)
            End If

            ' When no figure supplies any areas, the default columns are 10, 20, 50 and 100.
            If Not AL.HasItems Then AL.AddRange({10, 20, 50, 100})

        Catch ex As Exception
        End Try

        Return Cleaned(AL).ToList

    End Function

    Private Function AreaUnits(Area As Double) As Units.Area
        ' Wraps a square-foot area in a unit object. Its display defaults are whole square feet in
        ' imperial units and one decimal square metre in metric units.
        Return New ZalsaDex.Units.Area(Me, "A", "Area") With {.SetDefaultImperial = "Square Feet (0 Places)", .SetDefaultMetric = "Square Meters (1 Place)", .SetDefaultValue = Units.Area.From.SquareFeet(Area)}
    End Function

    Protected Function IsParapet(Zones As IEnumerable(Of Object)) As Boolean
        ' A zone list counts as containing parapets when any entry holds "_P".
        Return Zones.Any(Function(x) x.Contains("_P"))
    End Function
    Protected Function IsOverhang() As Boolean
        ' Overhang notes apply only when the building has overhangs and the overhang summary
        ' setting is on.
        Return ASCE.Standard.Building.Overhangs IsNot Nothing AndAlso ASCE.Standard.Building.Overhangs.Is_Overhang And ASCE.CCSettings.CCSummaryOH
    End Function
    Protected Overridable ReadOnly Property SummaryNotes As IEnumerable(Of String)
        Get
            Return Nothing
        End Get
    End Property

    Protected Overridable ReadOnly Property SummaryNotesIEntry As IEnumerable(Of IEntry)
        Get
            ' The interpolation note is always present. Basis-specific notes are appended after
            ' it.
            Dim AL As New List(Of IEntry) From {
                New Parameter("Interpolate", "Interpolate for Areas between columns")
            }
            ' The overhang section note is skipped when the method is Ch 30 Pt 4.
            If CCType.NotIn("Ch 30 Pt 4") Then
                If ASCE?.Building?.Overhangs IsNot Nothing AndAlso ASCE.Building.Overhangs.Is_Overhang And ASCE.CCSettings.CCSummaryOH Then AL.Add(New Parameter($"{ZalsaDex.Ref.Ch30.Overhang.Section}", $"Overhang pressures calculated per {ZalsaDex.Ref.Ch30.Overhang.Section}"))
            End If
            Select Case CCBasis
                Case CCBases.LowRise : AL.AddRange(CCLowRise.SpecialNotesIEntry)
                Case CCBases.LowRiseSimplified : AL.AddRange(CCLowRiseSimplified.SpecialNotesIEntry)
                Case CCBases.HiRise : AL.AddRange(CCHiRise.SpecialNotesIEntry)
                Case CCBases.HiRiseSpecial : AL.AddRange(CCHiRiseSpecial.SpecialNotesIEntry)
                Case CCBases.HiRiseSimplified : AL.AddRange(CCHiRiseSimplified.SpecialNotesIEntry)
                Case CCBases.Open : AL.AddRange(CCOpen.SpecialNotesIEntry)
                ' Every basis not listed above uses the appurtenance part's notes, including
                ' Appurtenance, CanopyAlternate, Other and FBC17.
                Case Else : AL.AddRange(CCAppurtenance.SpecialNotesIEntry)
            End Select
            Return AL
        End Get
    End Property

    ''' <summary>
    ''' Builds one or more summary tables for a location. Each area is a pair of max and min
    ''' columns, and each zone is a row. IsParapetSummary switches the rows to the 4_P and 5_P
    ''' parapet pressures.
    ''' </summary>
    Protected Overridable Function BuildTableSummary(CCLoc As ClsCC_Collection, Optional IsParapetSummary As Boolean = False) As ClsOutput_Collection
        If CCType = "None" Then Return New ClsOutput_Collection ' This property is retrieiving the section number
        Dim Output As New ClsOutput_Collection
        Dim LoadFacCol As String = ASCE.Standard.LoadFac_String
        ASCE.CCSettings.SetCCLocationWithoutValidation(CCLoc.CCLocation)
        Dim ffBool As Boolean = CCLoc.CCLocation.ToLower.Contains("floor")
        ' The location prefix goes into the CheckOut keys. For example, a location containing
        ' "Floor" gives "Floor|", "End 1" gives "End 1|", and roof or wall locations give "".
        Dim Loc As String = If(ffBool, "Floor|", If(CCLoc.CCLocation.In("End 1", "End 2"), CCLoc.CCLocation & "|", ""))

        Dim Zones As New List(Of Object)
        Dim Figures As New List(Of String)
        ' SummaryColumns fills Zones and Figures ByRef. These become the shared row labels of
        ' every table.
        Dim Columns As List(Of ClsCC_Column) = SummaryColumns(Loc, ffBool, Zones, Figures, IsParapetSummary)
        ' Splits the area columns into table-sized groups, with 4 as the limit argument. Each
        ' entry is the number of columns in one table.
        Dim SummCols As List(Of Integer) = Num_of_Cols_Per_Table(Columns.Count, 4)
        Dim NumSummTbls As Integer = SummCols.Count
        Dim section As String

        section = If(IsParapetSummary, CCTypeAppurtenance, CCType)

        Dim Hdr As String = "C&C " & ASCE.Standard.WindLoadType & " " & CCLoc.CCLocation & " Summary",
        HdrDetailed As String = "C&C " & ASCE.Standard.WindLoadType & " " & CCLoc.CCLocation & " Summary per " & section

        Dim LabelP_Max As New Parameter(Subscript("P", "max"), "Maximum Pressure")
        Dim LabelP_Min As New Parameter(Subscript("P", "min"), "Minimum Pressure")

        If Columns.HasItems Then
            ' ZoneCount is a running 1-based index into Columns that carries across tables. With
            ' groups {4,2}, the first table uses Columns(0 to 3) and the second uses Columns(4 to
            ' 5).
            Dim ZoneCount As Integer = 1

            For I As Integer = 0 To SummCols.Count - 1
                Dim Hdr_Summ As String = If(SummCols.Count <= 1, "", $"(Table {I + 1} of {SummCols.Count})")
                With New ClsTableData(Me, 1, $"{Hdr} Table: {I + 1}", $"{HdrDetailed} {Hdr_Summ}", LoadFacCol, False, True, True)
                    .Cols.AddCol("Zone", "", PublicUnits.Unit.String, 0, 1, Zones)
                    .Cols.AddStrings(Figures, "Reference", "", HorizontalAlignment.Left)
                    ' The bounds of a VB For loop are evaluated once, so incrementing ZoneCount
                    ' inside the loop only moves the start of the next table.
                    For J As Integer = ZoneCount To ZoneCount + SummCols(I) - 1
                        ZoneCount += 1 ' Increment counter
                        Try
                            Dim col = Columns(J - 1)
                            .Cols.AddDivider(Zones.Count)
                            .Cols.AddCol($"{LabelP_Max} {col.Col_Desc}", $"{col.Col_Desc1}", col.Col_Units, 1, col.PressListPos)
                            .Cols.AddCol($"{LabelP_Min} {col.Col_Desc}", $"{col.Col_Desc1}", col.Col_Units, 1, col.PressListNeg)

                        Catch ex As Exception
                            ' A missing column is swallowed. Master users also get a debugger
                            ' break here.
                            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                        End Try
                    Next
                    ' Notes are attached only to the last table of the group.
                    If I = SummCols.Count - 1 Then
                        Dim ccNote As New ClsCC
                        Dim CompOHNote As Parameter = If(IsOverhang, New Parameter("#_OH", "Represents an Overhang in the Zone # Specified"), Nothing)
                        Dim PnetNotes() As Units.WindPress = If(IsParapetSummary, {ccNote.P1, ccNote.P2, ccNote.P4, ccNote.PnetA, ccNote.PnetB}, Nothing)
                        .Notes.Add2Col(LabelP_Max, LabelP_Min, ccNote.Area, ccNote.Width, ccNote.Span, ccNote.ReferenceUI, ASCE.Standard.MinimumPressCC, CompOHNote, PnetNotes, SummaryNotesIEntry)
                        .Notes.AddLine(SummaryNotes)
                    End If

                    ' Tables are added only when the summary setting is on, so with the setting
                    ' off an empty collection is returned.
                    If ASCE.CCSettings.CCSummary Then Output.Add(.Output(Nothing, True).Clone)
                End With
            Next
        End If
        Return Output
    End Function

    ''' <summary>
    ''' Returns one column per unique area, built from the ClsCC_Collection for this location. Zones
    ''' and Figures get one entry per output row, taken from the first area only.
    ''' </summary>
    Private Function SummaryColumns(Location As String, IsFloor As Boolean, ByRef Zones As List(Of Object), ByRef Figures As List(Of String), IsParapetSummary As Boolean) As List(Of ClsCC_Column)
        Dim AreasNone As New List(Of Double)
        Dim Areas As List(Of Double) = GetUniqueAreas()

        ' Normal summaries use every non-parapet zone in their reordered form. Parapet summaries
        ' use only 4_P and 5_P.
        Dim Zones_All As List(Of String) = If(
            Not IsParapetSummary,
            List_Zones(ASCE.Standard).
            Reorder1PrimeBefore1.
            Where(Function(x As String) Not x.Contains("_P")).ToList,
            New List(Of String) From {"4_P", "5_P"})

        Figures = New List(Of String)

        Zones = New List(Of Object)
        Dim List As New List(Of ClsCC_Column)
        Dim CC_Col As New ClsCC_Collection(Location, Zones_All, Areas)

        For I As Integer = 0 To Areas.Count - 1
            Dim Area = AreaUnits(Areas(I))

            Dim MaxCol As New ClsCC_Column With {.Col_Units = ZalsaDex.PublicUnits.Unit.WindPress.Psf_KPa}

            For J As Integer = 0 To Zones_All.Count - 1
                ' Matches a result by zone and by area within 0.01 square feet, so rounding in the
                ' stored area does not hide it.
                Dim CC = CC_Col.FirstOrDefault(Function(x As ClsCC) x.Area.SquareFeet.IsEqual(Area.SquareFeet, 0.01) AndAlso x.Zone.IsEqual(Zones_All(J)))

                If CC Is Nothing Then
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                Else
                    ' The first area column reads "A ≤", the last reads "A >" (or "A ≥" for Ch 30
                    ' Pt 5), and the middle columns read "A =".
                    If I = 0 Then
                        MaxCol.Col_Desc1 = $"A ≤ {Area.DisplayUnit}"
                    ElseIf I = Areas.Count - 1 Then
                        MaxCol.Col_Desc1 = $"{If(CCType = "Ch 30 Pt 5", "A ≥ ", "A > ")} {Area.DisplayUnit}"
                    ElseIf CCType.In("Ch 30 Pt 5") Then
                        MaxCol.Col_Desc1 = $"{AreaUnits(Areas(0)).DisplayValueFormatted} > A ≥ {AreaUnits(Areas(2)).DisplayValueFormatted}"
                    Else
                        MaxCol.Col_Desc = ""
                        MaxCol.Col_Desc1 = $"A = {Area.DisplayUnit}"
                    End If
                    ' A parapet zone gives five rows (P1, P2, P4, PnetA, PnetB). Each row uses
                    ' only one pressure sign, and the other side is filled with 0.
                    If CC.IsParapet And IsNotBlank(CC.Reference) Then
                        AreasNone.Add(CC.Eff_Area(True))
                        AreasNone.Add(CC.Eff_Area(True))
                        AreasNone.Add(CC.Eff_Area(True))
                        ' Row labels and references are added only for the first area. Every later
                        ' area then appends its pressures in the same zone order, which keeps the
                        ' rows aligned.
                        If I = 0 Then

                            Figures.Add(CC.Reference)
                            Figures.Add(CC.Reference)
                            Figures.Add(CC.Reference)
                            Figures.Add(CC.Reference)
                            Figures.Add(CC.Reference)

                            Zones.Add($"{CC.Zone} ({CC.P1})")
                            Zones.Add($"{CC.Zone} ({CC.P2})")
                            Zones.Add($"{CC.Zone} ({CC.P4})")
                            Zones.Add($"{CC.Zone} ({CC.PnetA})")
                            Zones.Add($"{CC.Zone} ({CC.PnetB})")
                        End If
                        ' Positive pressures are raised to at least the minimum, and negative
                        ' pressures are lowered to at most its negative. For example, with a
                        ' minimum of 16 and P2 = -10, the stored value is Min(-10,-16) = -16.
                        Dim minPressure As Double = ASCE.Standard.MinimumPressure(False)
                        MaxCol.Press_Pos.Add(New Double() {CC.P1.Psf, minPressure}.Max) : MaxCol.Press_Neg.Add(0)
                        MaxCol.Press_Pos.Add(0) : MaxCol.Press_Neg.Add(New Double() {CC.P2.Psf, -minPressure}.Min)
                        MaxCol.Press_Pos.Add(0) : MaxCol.Press_Neg.Add(New Double() {CC.P4.Psf, -minPressure}.Min)
                        MaxCol.Press_Pos.Add(New Double() {CC.PnetA.Psf, minPressure}.Max) : MaxCol.Press_Neg.Add(0)
                        MaxCol.Press_Pos.Add(New Double() {CC.PnetB.Psf, minPressure}.Max) : MaxCol.Press_Neg.Add(0)

                        ' The CheckOut key pairs the zone with the area in square feet, for
                        ' example "Zone=4_P|A=10".
                        Dim ZA As String = $"Zone={CC.Zone}|A={Area.SquareFeet.Value}"

                        ASCE.Standard.CheckOut.Add($"CC|{ASCE.Standard.Tornado}Figure|" & ZA, CC.Reference)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P1|" & ZA, CC.P1)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P2|" & ZA, CC.P2)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P3|" & ZA, CC.P3)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P4|" & ZA, CC.P4)
                    ElseIf IsNotBlank(CC.Reference) Then
                        AreasNone.Add(CC.Eff_Area(True))
                        If I = 0 Then
                            Zones.Add(CC.Zone)
                            Figures.Add(CC.Reference)
                        End If
                        ' Pdown fills the max column and Puplift fills the min column.
                        MaxCol.Press_Pos.Add(CC.Pdown.Psf.Value) : MaxCol.Press_Neg.Add(CC.Puplift.Psf.Value)
                        Dim ZA As String = $"Zone={CC.Zone}|A={Area.SquareFeet.Value}"
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}Figure|" & ZA, CC.ReferenceCheckOut)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P_Max|" & ZA, CC.Pdown.Psf.Value)
                        ASCE.Standard.CheckOut.Add($"CC|{Location}{ASCE.Standard.Tornado}P_Min|" & ZA, CC.Puplift.Psf.Value)
                    End If
                End If
            Next

            List.Add(MaxCol)
        Next

        Return List
    End Function

#Region "ICCLocationResults Interface"

    Public Overridable ReadOnly Property CCFBC17 As ICC_FBC17
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property CCPart As ICC_Base
        Get
            ' Any basis without a case yields Nothing. Every delegating member below then falls
            ' back to an empty result or a default value.
            Select Case CCBasis
                Case CCBases.LowRise : Return CCLowRise
                Case CCBases.LowRiseSimplified : Return CCLowRiseSimplified
                Case CCBases.HiRise : Return CCHiRise
                Case CCBases.HiRiseSpecial : Return CCHiRiseSpecial
                Case CCBases.HiRiseSimplified : Return CCHiRiseSimplified
                Case CCBases.Open : Return CCOpen
                Case CCBases.Appurtenance : Return CCAppurtenance
                Case CCBases.CanopyAlternate : Return CCCanopyAlternate
                Case CCBases.Other : Return CCOther
                Case CCBases.FBC17 : Return CCFBC17
                Case Else : Return Nothing
            End Select
        End Get
    End Property

    Public Function GetZones() As IEnumerable(Of String) Implements ICCAnalysis.GetZones
        ' Never returns Nothing. When no part is active, the result is an empty list.
        Return If(CCPart?.GetZones, New List(Of String))
    End Function
    Public Function CC_Image() As System.Drawing.Image Implements ICCAnalysis.CC_Image
        Return CCPart?.CC_Image
    End Function
    Public Overridable Function UseElevationOnWalls() As Boolean Implements ICCAnalysis.UseElevationOnWalls
        Return If(CCPart?.UseElevationOnWalls, False)
    End Function 'Applicable only when Low-Rise options are available
    Public Function Zones_Not_Applicable(CC_Col As ClsCC_Collection) As ClsOutput_Collection
        Return If(CCPart?.Zones_Not_Applicable(CC_Col), New ClsOutput_Collection)
    End Function
    Public Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection
        Return If(CCPart?.BuildTableDetailed(CCLoc), New ClsOutput_Collection)
    End Function
    Public Function InputEcho() As ClsOutput_Collection
        Return If(CCPart?.InputEcho, New ClsOutput_Collection)
    End Function

    Public Overridable Function GetFigure(zone As String) As CCFigureBase Implements ICCAnalysis.GetFigure
        ' Always returns a figure object and never Nothing. "None" gets an empty figure.
        If zone = "None" Then
            Return New CCFigureBase
        ElseIf zone.IsOverhang OrElse zone.IsParapet Then
            ' Only "_P" is stripped, so "4_P" is looked up as "4" while an overhang zone keeps its
            ' suffix.
            zone = zone.Replace("_P", "")
            ' For overhang and parapet zones, the high-rise simplified basis uses its own figures.
            ' Every other basis uses the appurtenance figures.
            If CCBasis = CCBases.HiRiseSimplified Then
                Return If(CCHiRiseSimplified?.GetFigure(zone), New CCFigureBase)
            Else
                Return If(CCAppurtenance?.AppurtenanceFigures.GetFigure(zone), New CCFigureBase)
            End If
        Else
            Return If(CCPart?.GetFigure(zone), New CCFigureBase)
        End If
    End Function

    Public Overridable Function GetFigureMain() As CCFigureBase Implements ICCAnalysis.GetFigureMain
        ' Uses the first zone of the current ZoneList, or "1" when the list is empty.
        Dim key = If(ZoneList.HasItems, ZoneList.First, "1")
        Return GetFigure(key)
    End Function
    Public Overridable Function GetFigureResults(zone As String) As IEnumerable(Of String) Implements ICCAnalysis.GetFigureResults
        Return If(CCPart?.GetFigureResults(zone), New List(Of String))
    End Function

#End Region

End Class
