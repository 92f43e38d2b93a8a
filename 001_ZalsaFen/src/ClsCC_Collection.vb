' Holds the components-and-cladding rows for one location, such as a roof, wall, floor or overhang
' group, and turns them into report tables, notes, warnings and check lists. Most decisions read
' shared state through ASCE: the C&C basis and type from its settings, the active standard's
' analysis parts, the structure kind and the tornado flag. The same rows therefore render
' differently as those settings change. BuildTableDetailed is the entry point for the main table:
' it stores an optional type override, picks a builder from CCBasis, and each builder assembles
' columns, notes and warnings before calling CheckOut to append row values to the standard's check
' record. Parapet rows go through BuildTableParapet and CheckOutParapet instead, and
' Ch30Pt3Collection, ParapetCollection and ExcludeParapet return new collections that keep this
' one's CCLocation.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.Ref
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Extensions
Imports ZalsaDex.Html
Imports ZalsaDex.ValretroFunctions
Imports System.Windows.HorizontalAlignment

''' <summary>
''' Items added by any path pass through InsertItem, so each row after the first takes the first
''' row's IsElev. DisableValidation also serves as a guard so that Validate does not run its check
''' twice over.
''' </summary>
<Serializable>
Public Class ClsCC_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsCC)
    Implements IUserInputs

    ''' <summary>
    ''' Only this constructor and the building constructor set Header. Every constructor leaves
    ''' validation enabled.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Header = "C&C"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Starts with one default row, so a new building location begins with a row rather than none.
    ''' </summary>
    Public Sub New(ByVal _Description As String, ByVal _Building As ClsBuilding)
        Me.CCLocation = _Description
        Me.Building = _Building
        Me.Header = "C&C"
        Me.Add(New ClsCC)
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Creates a single row from a zone and an area override instead of a width and length.
    ''' </summary>
    Public Sub New(ByVal _Description As String, ByVal Zone As String, ByVal AreaOverride As Double)
        MyBase.New()
        Me.CCLocation = _Description
        Me.Add(Zone, AreaOverride)
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds every area-zone pair with the area in the outer loop. Areas {10, 50} with Zones
    ''' {"1","2","3"} give six rows in the order 10/1, 10/2, 10/3, 50/1, 50/2, 50/3. If either list
    ''' is empty, no rows are made.
    ''' </summary>
    Public Sub New(ByVal _Description As String, Zones As List(Of String), Areas As List(Of Double))
        MyBase.New()
        Me.CCLocation = _Description
        For Each Area As Double In Areas
            For Each Zone As String In Zones
                Me.Add(Zone, Area)
            Next
        Next
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds a row from an explicit width and length. Like every Add, it goes through InsertItem
    ''' and picks up the first row's IsElev.
    ''' </summary>
    Public Overloads Sub Add(ByVal _Description As String, ByVal _Width As Single,
                             ByVal _Length As Single, ByVal _Zone As String)
        MyBase.Add(New ClsCC(_Description, _Width, _Length, _Zone))
    End Sub

    Public Overloads Sub Add(ByVal Zone As String, ByVal AreaOverride As Double)
        MyBase.Add(New ClsCC(Zone, AreaOverride))
    End Sub

    ''' <summary>
    ''' Copies IsElev from the current first row so all rows of one location agree. On an empty
    ''' collection the incoming item keeps its own value.
    ''' </summary>
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ClsCC)
        'Pass down the IsElev settings to new added items
        If Me.Any Then item.IsElev = Me.First.IsElev
        MyBase.InsertItem(index, item)
    End Sub

    Public Property CCLocation As String 'Is the name shown on report
    ''' <summary>
    ''' Set only by the building constructor. The expanded copy made by Ch30Pt3Collection is created
    ''' with CCLocation alone and does not receive it.
    ''' </summary>
    Public Property Building As ClsBuilding

    ''' <summary>
    ''' Part1 through Part7 are shortcuts into the active standard's C&amp;C analysis. Each returns
    ''' Nothing when ASCE or any link in the chain is missing. CCBinSurface reads Part7.
    ''' </summary>
    Private ReadOnly Property Part1 As ICC_LowRise
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCLowRise
        End Get
    End Property

    Private ReadOnly Property Part2 As ICC_LowRiseSimplified
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCLowRiseSimplified
        End Get
    End Property

    Private ReadOnly Property Part3 As ICC_HiRise
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCHiRise
        End Get
    End Property

    Private ReadOnly Property Part3a As ICC_HiRiseSpecial
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCHiRiseSpecial
        End Get
    End Property

    Private ReadOnly Property Part4 As ICC_HiRiseSimplified
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCHiRiseSimplified
        End Get
    End Property

    Private ReadOnly Property Part5 As ICC_Open
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCOpen
        End Get
    End Property

    Private ReadOnly Property Part6 As ICC_Appurtenance
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCAppurtenance
        End Get
    End Property

    Private ReadOnly Property Part7 As ICC_Other
        Get
            Return ASCE?.Standard?.CCAnalysis?.CCOther
        End Get
    End Property

    Public Sub FileIO(Prefix As String)
        ' The prefix is concatenated directly, so a prefix of "Roof." gives the stem "Roof.CC.".
        ValretroFileIO.FileIOCollection(Me, Prefix & "CC.", "Num", ".", 1)
    End Sub

    '   ⁞ Reports
    ''' <summary>Is the C&C including parapet zones?</summary>
    Public Function IsParapet() As Boolean
        ' Matches any zone whose name holds "_P", so "2_P" counts. Returns False on an empty
        ' collection.
        Return Any(Function(cc As ClsCC) As Boolean
                       Return cc.Zone.Contains("_P")
                   End Function)
    End Function

    ''' <summary>Is the C&C report showing Floor C&C's?</summary>
    Public Function IsFloor() As Boolean
        ' The match ignores case, so "Floor 2" and "Upper floor" both count. A null location gives
        ' False.
        Return CCLocation IsNot Nothing AndAlso CCLocation.ToLower.Contains("floor")
    End Function

    ''' <summary>
    ''' Only exact matches of "4" or "5" count, so "4_P" does not make a wall. A collection with
    ''' both roof and wall zones is true for both IsWall and IsRoof.
    ''' </summary>
    Private Function IsWall() As Boolean
        'This is a wall. Walls only have GCp values for Zone 4 or Zone 5
        If HasItems Then Return Any(Function(CC As ClsCC) CC.Zone.In("4", "5"))
        Return False
    End Function

    Private Function IsWallReductionUsed() As Boolean
        ' Decides whether BuildTableCh30Pt1 adds the WallReduction note.
        Return Any(Function(x) x.IsWallReduction())
    End Function

    Private Function WallReduction() As Parameter
        Return New Parameter(
            Ref.Ch30.Part1.Walls,
            String.Format("*Since θ≤10°:  Zone 4 & 5 {0} reduced 10%",
                          Subscript("GC", "p")))
    End Function

    ''' <summary>
    ''' Any zone other than exactly "4" or "5" counts as roof, including parapet and overhang zones
    ''' such as "2_P" or "4_OH".
    ''' </summary>
    Private Function IsRoof() As Boolean
        If HasItems Then Return Any(Function(CC As ClsCC) CC.Zone.NotIn("4", "5"))
        Return False
    End Function

    Private Function IsOverhang() As Boolean
        Return Any(Function(cc As ClsCC) As Boolean
                       Return cc.IsOverhang()
                   End Function)
    End Function

    ''' <summary>
    ''' The test goes through CCBasis, which remaps overhangs to Appurtenance unless the settings
    ''' say HiRiseSimplified. So with overhang rows, only a HiRiseSimplified setting gives False.
    ''' </summary>
    Public Function IsOverhangGlobalMethod()
        If Not IsOverhang() Then Return False
        If CCBasis().NotIn(CCBases.HiRiseSimplified) Then Return True
        Return False
    End Function

    Public Function UseGCpiZero() As Boolean
        ' With overhangs present and no soffit on the active building's overhangs, internal
        ' pressure is taken as zero. NotesOverhang prints the matching note.
        If Not IsOverhang() Then Return False
        Return Not ASCE?.Standard?.ActiveBuilding?.Overhangs?.Is_Soffit()
    End Function

    Private Function IsZoneOH() As Boolean
        ' Every "_OHS" zone also contains "_OH", so soffit zones are excluded here. For example,
        ' "2_OHS" counts only for IsZoneOHS.
        Return Any(Function(cc As ClsCC) cc.Zone.Contains("_OH") AndAlso Not cc.Zone.Contains("_OHS"))
    End Function

    Private Function IsZoneOHS() As Boolean
        Return Any(Function(cc As ClsCC) cc.Zone.Contains("_OHS"))
    End Function

    Private Function IsTornado() As Boolean
        Return ASCE?.Standard?.UseTornadoLoads
    End Function

    ''' <summary>It is only required to determine C&C Windward Wall positive values if the CCBasis is high-rise</summary>
    Private Function IsWindwardWallTableRequired() As Boolean
        ' Requires the HiRise basis after the overhang remap in CCBasis, plus at least one exact
        ' "4" or "5" zone.
        Return CCBasis().In(CCBases.HiRise) AndAlso IsWall()
    End Function

    '   ⁞ Entering Data
    Public Overrides Sub Validate()
        ' DisableValidation stays set while the check runs, so a nested call to Validate skips the
        ' body. It is restored at the end.
        If Not DisableValidation Then
            DisableValidation = True

            ClearErrors("SaveEnabled")
            ' The error is raised only when all four conditions hold: the structure is not solar
            ' panels on a roof, the collection has no rows, the summary option is off, and a C&C
            ' type other than "None" is chosen. Adding one row or turning on the summary clears it
            ' on the next run.
            If ASCE?.Structure.Name.In("Solar Panels on Roof") = False _
                    AndAlso Not HasItems AndAlso ASCE?.CCSettings.CCSummary = False _
                    AndAlso ASCE?.Settings.CCType.NotIn("None") Then
                AddError("SaveEnabled", "C&C Method is selected, but there are no entries into the C&C table nor is the summary option selected.")
            End If
            DisableValidation = False
        End If
    End Sub

    Public ReadOnly Property ValidZoneList As IEnumerable(Of String)
        Get
            ' Falls back to an empty list when the analysis or its list is unavailable, so readers
            ' get a sequence rather than Nothing.
            Return If(ASCE?.Standard?.CCAnalysis?.ValidZoneList(), New List(Of String))
        End Get
    End Property

    Public Function Contains_OH() As Boolean
        ' Matches any zone holding a capital "H", such as "2_OH" or "3_OHS". The test is
        ' case-sensitive.
        Return Any(Function(cc As ClsCC) cc.Zone.Contains("H"))
    End Function

    ''' <summary>
    ''' Fills rows from one entry form, roof zones first and then wall zones, each with the entry's
    ''' width and span in feet. When ClearData is False the new rows are appended to the existing
    ''' ones. For example, zones {"1","2","3","4","5"} on a non-bin structure give rows 1, 2 and 3,
    ''' then 4 and 5. Each row is described as "Zone n" unless the entry gives a description.
    ''' </summary>
    Public Sub PopulateCC(CCEntry As ClsCCEntryBase, ClearData As Boolean)
        ' OnlyValid limits rows to the zones the current analysis accepts. Otherwise every zone
        ' ASCE lists is used.
        Dim Zones = If(CCEntry.OnlyValid, ASCE.Standard.CCAnalysis.ValidZoneList, ASCE.List_Zones)
        If ClearData Then Me.Clear()
        If CCEntry.IncludeRoof Then
            Dim Zone1Primes As New List(Of String)
            ' Bins take every non-blank zone as a roof zone, which is why no wall rows are added
            ' for bins below. Other structures drop any zone containing "4" or "5".
            If Me.IsBin Then Zones.Where(Function(zone) IsNotBlank(zone)).ForEach(Sub(zone) Zone1Primes.Add(zone)) _
                Else Zones.Where(Function(zone) Not zone.Contains("4") And Not zone.Contains("5")) _
                    .ForEach(Sub(zone) Zone1Primes.Add(zone))


            'Order Zone1Primes in ascending order under Zone1
            Zone1Primes = CCExtensions.Reorder1PrimeBefore1(Zone1Primes)
            'Add the pressure zones
            For Each Zone As String In Zone1Primes
                Me.Add(If(IsBlank(CCEntry.Description), $"Zone {Zone}", CCEntry.Description),
                       CCEntry.Width.Feet.Value, CCEntry.Span.Feet.Value, Zone)
            Next
        End If
        ' Wall rows use the same containment test, so a zone such as "4_P" lands here rather than
        ' with the roof.
        If CCEntry.IncludeWall And Not IsBin() Then Zones.Where(Function(zone) zone.Contains("4") Or zone.Contains("5")) _
            .ForEach(Sub(zone) Me.Add(If(IsBlank(CCEntry.Description), $"Zone {zone}", CCEntry.Description),
                                      CCEntry.Width.Feet.Value, CCEntry.Span.Feet.Value, zone))
    End Sub

    Public Function ZoneContainsOnly(ZoneContains As String) As Boolean
        ' Tests each row's Description, not its Zone, for the given text. An empty collection
        ' returns True.
        Return All(Function(CC) CC.Description.Contains(ZoneContains))
    End Function

#Region "Non-Bin"
    Private Function Warnings() As ClsWarning_Collection
        ' Bin floors get no warnings. Otherwise only the LowRiseSimplified basis contributes,
        ' through that analysis part's own warnings. The list is rebuilt on every call.
        Dim warn As New ClsWarning_Collection
        If IsBin() AndAlso CCBinSurface = CCBinSurfaces.Floor Then Return warn
        Select Case CCBasis()
            Case CCBases.LowRiseSimplified
                warn.AddRange(ASCE?.Standard?.CCAnalysis?.CCLowRiseSimplified.GetWarnings())
        End Select
        Return warn
    End Function

    Private Function WarningsOutput() As ClsOutput_Collection
        ' Returns an empty output when there are no warnings, so builders can append it
        ' unconditionally.
        Dim co As New ClsOutput_Collection
        If Warnings.HasItems Then
            co.AddLine("Warnings & Notes:", Colors.Goldenrod, HorizontalAlignment.Left, 12)
            co.Add(Warnings.Generate_Output(HorizontalAlignment.Left))
            co.AddBlank()
        End If
        Return co.With()
    End Function

    ''' <summary>
    ''' Overhangs take priority: location "Roof" with any overhang row becomes "Roof Overhangs",
    ''' even on a bin. Without overhangs, bins use BinLocation and roof pavers use a fixed name.
    ''' </summary>
    Private Function CCLocationCorrected() As String
        If Not IsOverhang() Then
            If Not IsBin() Then
                If Not IsPaver() Then Return CCLocation Else Return "Roof Pavers"
            Else
                Return BinLocation()
            End If
        Else
            Return $"{CCLocation} Overhangs"
        End If
    End Function

    Private Function CCType() As String
        ' A stored override from the last BuildTableDetailed call wins. Nothing means the
        ' settings' C&C type is used.
        If _CCType Is Nothing Then
            Return ASCE.CCSettings.CCType
        Else
            Return _CCType
        End If
    End Function
    ''' <summary>
    ''' Overwritten on every BuildTableDetailed call, including with Nothing when no override is
    ''' passed, so an override lasts only until the next call.
    ''' </summary>
    Dim _CCType As String = Nothing

    Private Function CCTypeAppurtenance() As String
        Return ASCE.Standard.CCAnalysis.CCTypeAppurtenance
    End Function

    Private Function IsParapetCh30Pt4() As Boolean
        ' True selects the simplified parapet tables in BuildTableParapet.
        Return ASCE?.Standard?.CCAnalysis.CCTypeAppurtenance.In("Ch 30 Pt 4")
    End Function

    Private Function CCBasis() As CCBases
        Dim ccb = ASCE?.CCSettings?.CCBasis
        ' Overhang rows move the basis to Appurtenance unless the settings say HiRiseSimplified.
        ' For example, a HiRise setting with one overhang row gives Appurtenance, and
        ' BuildTableDetailed then falls through to the Pt 1 table.
        Return If(IsOverhang And ccb.NotIn(CCBases.HiRiseSimplified), CCBases.Appurtenance, ccb)
    End Function

    ''' <summary>
    ''' Builds the expanded copy used for the high-rise table. Non-wall rows give one copy at the
    ''' structure height, and wall rows give one copy per elevation from Elev_List. Zero elevations
    ''' are dropped, so a wall with elevations {0, 15, 30} yields rows at 15 and 30. Every copy is
    ''' flagged IsWindwardWall.
    ''' </summary>
    Public Function Ch30Pt3Collection() As ClsCC_Collection
        ' The copy gets only CCLocation. Its _CCType is unset, so its table title uses the
        ' settings' type even when this collection received an override.
        Dim collect As New ClsCC_Collection With {.CCLocation = CCLocation}
        'go through each C&C row and expand windward walls into separate rows by elevs
        For Each entry In Me
            Dim elevs = If(Not entry.IsWall, New List(Of Double) From {ASCE?.Structure?.Ht}, entry.Elevs.Elev_List(ASCE?.Structure?.Ht))
            If elevs.HasItems Then
                For Each elev In elevs.Where(Function(x) x <> 0)
                    Dim newentry = entry.Clone()
                    newentry.IsWindwardWall = True
                    newentry.Elevation.Feet.Value = elev
                    collect.Add(newentry)
                Next
            End If
        Next

        Return collect
    End Function

    Public Function ParapetCollection() As ClsCC_Collection
        ' Keeps the rows whose IsParapet is true, labelled with this collection's location.
        Dim entries = Me.Filtered(Function(x As ClsCC) x.IsParapet)
        entries.CCLocation = CCLocation
        Return entries
    End Function

    Public Function BuildTableDetailed(Optional CCTypeOverride As String = Nothing) _
        As ClsOutput_Collection
        ' The override is stored before dispatch because TableCreateNew reads it through CCType
        ' for the long title.
        _CCType = CCTypeOverride
        Select Case CCBasis()
            ' HiRise renders from the elevation-expanded copy, so both its table and its check
            ' lists hold one row per elevation.
            Case CCBases.HiRise : Return Ch30Pt3Collection.BuildTableCh30Pt3()
            Case CCBases.HiRiseSimplified : Return BuildTableCh30Pt4()
            Case CCBases.Open : Return BuildTableCh30Pt5()
            Case CCBases.FBC17 : Return BuildTableFBC17()
            Case CCBases.Other
                ' Under Other, bins get the bin tables and every other structure gets the roof
                ' paver table.
                If IsBin() Then Return BuildTableCh30Pt7Bin() Else Return BuildTableRoofPavers()
            Case Else : Return BuildTableCh30Pt1()
        End Select
    End Function

    Private Function TableCreateNew() As ClsTableData
        ' The short and long titles differ only by the "per" type suffix. Location "Roof" with
        ' type override "Ch 30 Pt 1" makes the long title end "Roof Detailed per Ch 30 Pt 1".
        Return New ClsTableData(Me, 1,
                                $"C&C {ASCE.Standard.WindLoadType()} {CCLocationCorrected()} Detailed",
                                $"C&C {ASCE.Standard.WindLoadType()} {CCLocationCorrected()} Detailed per {CCType()}",
                                ASCE.Standard.LoadFac_String)
    End Function

    ''' <summary>
    ''' The default table, also reached for overhang rows, the low-rise bases and bin roofs. Columns
    ''' run in groups: basic, internal pressure, coefficients, then final pressures. The notes
    ''' follow their own order, with coefficients first.
    ''' </summary>
    Private Function BuildTableCh30Pt1() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        ColumnsBasic(Table)
        ColumnsGCpi(Table)
        ColumnsCoefficients(Table)
        Table.Cols.Add({Props.Pdown, Props.Puplift})
        '   Add notes
        Dim notes As New List(Of IEntry)
        notes.AddRange(NotesCoefficients)
        notes.AddRange({Props.Pdown, Props.Puplift})
        notes.AddRange(NotesBasics)
        notes.AddRange(NotesGCpi)
        notes.Add(Props.ReferenceUI)
        If IsWallReductionUsed() Then notes.Add(WallReduction())
        notes.AddRange(NotesDome)
        notes.AddRange(NotesOverhang)
        Table.Notes.Add2Col(notes.With)
        notes = Nothing
        '   Add table
        Table.FixLongDescriptions(25)
        co.Add(Table.Output())
        '   Add warnings
        If Warnings.HasItems Then
            ' Same block that WarningsOutput produces, written inline here.
            co.AddLine("Warnings & Notes:", Colors.Goldenrod, HorizontalAlignment.Left, 12)
            co.Add(Warnings.Generate_Output(HorizontalAlignment.Left))
            co.AddBlank()
        End If
        '   Add check
        CheckOut()
        Return co
    End Function

    Private Sub ColumnsBasic(Table As ClsTableData)
        ' Shared leading columns. They end with a divider so the next group starts cleanly.
        Table.Cols.Add({
                       Props.DescriptionUI, Props.ZoneUI, Props.Width, Props.Span, Props.Area,
                       Props.OneThirdRuleUI, Props.ReferenceUI, Props.a, ColumnDivider})
    End Sub

    Private Sub ColumnsGCpi(Table As ClsTableData)
        With Table.Cols
            ' Under tornado loads, the single GCpi column is replaced by the tornado factors and
            ' both internal coefficients. Either way a divider closes the group, and NotesGCpi
            ' mirrors the same choice.
            If IsTornado() Then
                .Add({
                    Props.Kdt, ColumnDivider, Props.Kvtd, Props.Kvtu, ColumnDivider, Props.GCpitd, Props.GCpitu})
            Else
                .Add({
                    Props.GCpi})
            End If
            .Add(ColumnDivider)
        End With
    End Sub

    Private Sub ColumnsCoefficients(Table As ClsTableData)
        With Table.Cols
            ' LowRiseSimplified shows the tabulated Pnet30 values in place of GCp.
            ' NotesCoefficients makes the same switch so the columns and notes agree.
            Select Case CCBasis()
                Case CCBases.LowRiseSimplified : .Add({Props.Pdn30, Props.Pun30})
                Case Else : .Add({Props.GCpd, Props.GCpu})
            End Select
            .Add(ColumnDivider)
        End With
    End Sub

    Private Sub ColumnsElevation(Table As ClsTableData)
        ' Used only by the high-rise table, whose rows each carry an elevation.
        Table.Cols.Add({Props.Elevation, ColumnDivider, Props.qz, Props.qh, ColumnDivider, Props.qid, Props.qiu, ColumnDivider})
    End Sub

    ''' <summary>
    ''' Appends this collection's values to the standard's check record, one list per quantity keyed
    ''' by location. When there is no check record, nothing happens. Each row id joins description,
    ''' tornado marker, zone, span and width. For example, "Roof 1" with tornado on, zone "2", span
    ''' 10 and width 2.125 gives "Roof 1|Tornado|2|L=10.0|W=2.125".
    ''' </summary>
    Public Sub CheckOut()
        Dim check = ASCE.Standard.CheckOut
        If check Is Nothing Then Exit Sub
        Dim TornadoName = If(ASCE.Standard.UseTornadoLoads, "|Tornado", "")
        ' A blank location adds no prefix, so keys start at "CC|". Location "Roof" gives keys such
        ' as "Roof|CC|P_Max".
        Dim LocationName = If(CCLocation <> "", $"{CCLocation}|", "")
        '   Add ID and Location
        Dim cc As New List(Of String)
        For i = 0 To Me.Count - 1
            With Item(i)
                cc.Add($"{.Description}{TornadoName}|{.Zone}|L={.Span.Feet.Value:0.0##}|W={.Width.Feet.Value:0.0##}")
            End With
        Next
        '   Wrap up
        Select Case CCBasis()
            Case CCBases.LowRiseSimplified
                check.AddLists($"{LocationName}CC|Pnet30_Max", cc, Me.Select(Function(x) x.Pdn30.Psf.Value).ToListOfDouble)
                check.AddLists($"{LocationName}CC|Pnet30_Min", cc, Me.Select(Function(x) x.Pun30.Psf.Value).ToListOfDouble)
            Case CCBases.HiRiseSimplified
                check.AddLists($"{LocationName}CC|RFd", cc, Me.Select(Function(x) x.RFd.Value).ToListOfDouble)
                check.AddLists($"{LocationName}CC|RFu", cc, Me.Select(Function(x) x.RFu.Value).ToListOfDouble)
                check.AddLists($"{LocationName}CC|Ptabled", cc, Me.Select(Function(x) x.PTabled.Psf.Value).ToListOfDouble)
                check.AddLists($"{LocationName}CC|Ptableu", cc, Me.Select(Function(x) x.PTableu.Psf.Value).ToListOfDouble)
            Case CCBases.Open
                check.AddLists($"{LocationName}CC|Cnd", cc, Me.Select(Function(x) x.Cnd.Value).ToListOfDouble)
                check.AddLists($"{LocationName}CC|Cnu", cc, Me.Select(Function(x) x.Cnu.Value).ToListOfDouble)
            ' Under Other, only a structure named exactly "Bin" adds coefficient lists: wall
            ' surfaces record GCpa, and other surfaces record the positive and negative GCp. Roof
            ' pavers and any other structure get only the two pressure lists below.
            Case CCBases.Other
                If ASCE.Structure.Name = "Bin" Then
                    Select Case CCBinSurface()
                        Case CCBinSurfaces.Wall : check.AddLists($"{LocationName}CC|GCpa", cc, Me.Select(Function(x) x.GCpa.Value).ToListOfDouble)
                        Case Else
                            check.AddLists($"{LocationName}CC|P_GCp_Pos", cc, Me.Select(Function(x) x.GCpdValue).ToListOfDouble)
                            check.AddLists($"{LocationName}CC|P_GCp_Neg", cc, Me.Select(Function(x) x.GCpuValue).ToListOfDouble)
                    End Select
                End If
            Case Else
                check.AddLists($"{LocationName}CC|P_GCp_Pos", cc, Me.Select(Function(x) x.GCpdValue).ToListOfDouble)
                check.AddLists($"{LocationName}CC|P_GCp_Neg", cc, Me.Select(Function(x) x.GCpuValue).ToListOfDouble)
        End Select
        ' Every basis ends with the final down and uplift pressure lists.
        check.AddLists($"{LocationName}CC|P_Max", cc, Me.Select(Function(x) x.Pdown.Psf.Value).ToListOfDouble)
        check.AddLists($"{LocationName}CC|P_Min", cc, Me.Select(Function(x) x.Puplift.Psf.Value).ToListOfDouble)
    End Sub

    Private Function NotesOverhang() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        ' Empty without overhangs. Legend entries appear only for the overhang zone kinds actually
        ' present, and the soffit note follows UseGCpiZero.
        If Not IsOverhang() Then Return ls
        If IsZoneOH() Then ls.Add(New Parameter("#_OH", "Roof Zone # on Overhang"))
        If IsZoneOHS() Then ls.Add(New Parameter("#_OHS", "Roof Zone # on Overhang Soffit"))
        Dim GCpi = Subscript("GC", "pi")
        If UseGCpiZero() Then
            ls.Add(New Parameter("Soffit", $"No soffit present so use {GCpi}=0"))
        Else
            ls.Add(New Parameter("Soffit", $"Soffit present so use building {GCpi}"))
        End If
        If IsBin() Then
            ls.Add(New Parameter("OH",
                                 $"Roof Overhangs Use Zone 1 {Subscript("GC", "p")} • 2.0"))
        End If
        Return ls
    End Function

    Private Function NotesDome() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        ' Only for domed roofs on the active building. It adds the domed GCp reference and the two
        ' zone angle ranges.
        If Not ASCE.Standard.ActiveBuilding.RoofType.In("Domed") Then Return ls
        ls.Add(New Parameter(Props.GCp.Parameter, $"External Pressure Coefficients {Ref.Ch30.Part1.Domed.Subscript}"))
        ls.Add(New Parameter("Zone 1", "Windward side: 0 to 60° from Horizontal"))
        ls.Add(New Parameter("Zone 2", "Windward side: 61 to 90° from Horizontal"))
        Return ls
    End Function

    Private Function NotesCoefficients() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        Select Case CCBasis()
            Case CCBases.LowRiseSimplified
                ls.AddRange({Props.Pdn30, Props.Pun30})
            Case Else
                ls.AddRange({Props.GCpd, Props.GCpu})
        End Select
        Return ls
    End Function

    Private Function NotesBasics() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        ' Shared legend: sign convention, minimum pressure and geometry columns, then each
        ' distinct a value from Uniquea.
        ls.AddRange(ASCE.Standard.PressureSignConvention)
        ls.AddRange({ASCE.Standard.MinimumPressCC,
                     Props.ZoneUI, Props.Width, Props.Span, Props.Area, Props.OneThirdRuleUI})
        ls.AddRange(Uniquea)
        Return ls
    End Function

    Private Function NotesGCpi() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        If IsTornado() Then
            ls.AddRange({Props.GCpitd, Props.GCpitu, Props.Kvtd, Props.Kvtu, Props.Kdt})
        Else
            ls.AddRange({Props.GCpi})
        End If
        Return ls
    End Function

    Private Function NotesElevation() As IEnumerable(Of IEntry)
        Return {Props.Elevation}
    End Function
#End Region

    ''' <summary>
    ''' Collects distinct a entries in first-seen order, comparing with IsEqual and skipping entries
    ''' without a header. Ten rows sharing one a give a single note.
    ''' </summary>
    Private Function Uniquea() As IEnumerable(Of IEntry)
        Dim ls As New List(Of IEntry)
        For Each cc In Where(Function(x) x.a.Header IsNot Nothing)
            If ls.NotAny(Function(x) x.IsEqual(cc.a)) Then ls.Add(cc.a)
        Next
        Return ls
    End Function

#Region "IBC Ch30 Pt 3"
    ''' <summary>
    ''' Called on the copy from Ch30Pt3Collection, so each row is one elevation. Elevation and
    ''' velocity pressure columns sit between the basic and GCpi groups, and their symbols join the
    ''' notes.
    ''' </summary>
    Private Function BuildTableCh30Pt3() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        ColumnsBasic(Table)
        ColumnsElevation(Table)
        ColumnsGCpi(Table)
        ColumnsCoefficients(Table)
        Table.Cols.Add({Props.Pdown, Props.Puplift})
        '   Add notes
        Dim notes As New List(Of IEntry)
        notes.AddRange(NotesCoefficients)
        notes.AddRange({Props.Pdown, Props.Puplift, Props.qiu, Props.qid, Props.qz, Props.qh})
        notes.AddRange(NotesBasics)
        notes.AddRange(NotesGCpi)
        notes.Add(Props.ReferenceUI)
        notes.AddRange(NotesDome)
        notes.AddRange(NotesOverhang)
        notes.AddRange(NotesElevation)
        Table.Notes.Add2Col(notes.With)
        notes = Nothing
        '   Add tables
        Table.FixLongDescriptions(25)
        co.Add(Table.Output(, False))
        co.Add(WarningsOutput)
        '   Add check
        CheckOut()
        Return co
    End Function

#End Region

#Region "IBC Ch30 Pt 4"
    ''' <summary>
    ''' Builds two tables: the first shows reduction factors per row, the second shows tabulated and
    ''' final pressures. The notes attach to the second table, so they print after both.
    ''' </summary>
    Private Function BuildTableCh30Pt4() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        '   Continue with the first table
        Dim Table = TableCreateNew()
        ColumnsBasic(Table)
        With Table.Cols
            .Add({Props.ZoneUI, ColumnDivider, Props.FOH, ColumnDivider, Props.RFdLtr, Props.RFd, ColumnDivider, Props.RFuLtr, Props.RFu, ColumnDivider})
        End With
        co.Add(Table.Output)
        '   Continue with the second table
        Dim Table2 As New ClsTableData(Me, 1, "", "", "", False)
        With Table2.Cols
            .Add({Props.DescriptionUI, Props.Area, Props.ZoneUI, ColumnDivider, Props.PTabled, Props.PTableu, ColumnDivider, Props.Pdown, Props.Puplift})
            Table2.FixLongDescriptions(25)
        End With
        Dim notes As New List(Of IEntry)
        notes.AddRange({Props.RFdLtr, Props.RFd, Props.RFuLtr, Props.RFu, Props.Pdown, Props.Puplift})
        notes.AddRange(NotesBasics)
        notes.Add(Props.ReferenceUI)
        notes.AddRange(NotesOverhang)
        Table2.Notes.Add2Col(notes)
        Table2.FixLongDescriptions(25)
        co.Add(Table2.Output)
        '   Add warnings at the end
        co.Add(WarningsOutput)
        '   Add check at the end
        CheckOut()
        Return co
    End Function

#End Region

#Region "IBC Ch30 Pt 5"
    ''' <summary>
    ''' Open structures use the net coefficients Cnd and Cnu in place of the GCp and internal
    ''' pressure columns.
    ''' </summary>
    Private Function BuildTableCh30Pt5() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        ColumnsBasic(Table)
        With Table.Cols
            .Add({Props.ZoneUI, ColumnDivider,
                  Props.Cnd, Props.Cnu, ColumnDivider,
                  Props.Pdown, Props.Puplift})
        End With
        Table.FixLongDescriptions(25)
        Dim notes As New List(Of IEntry)
        notes.AddRange({Props.Cnd, Props.Pdown, Props.Cnu, Props.Puplift})
        notes.AddRange(NotesBasics)
        notes.Add(Props.ReferenceUI)
        Table.Notes.Add2Col(notes)
        co.Add(Table.Output)
        '   Add warnings
        co.Add(WarningsOutput)
        '   Add check
        CheckOut()
        Return co
    End Function

#End Region

    '  ⁞ Bin
    Public ReadOnly Property CCBinSurface As CCBinSurfaces
        Get
            ' Warnings, CheckOut, BinLocation and BuildTableCh30Pt7Bin all branch on this surface
            ' value.
            Return Part7?.CCBinSurface
        End Get
    End Property

    Private Function Bin() As ClsBin
        ' Returns the current structure item as ClsBin, or Nothing when ASCE is missing.
        If ASCE Is Nothing Then Return Nothing Else Return ASCE.Standard.Structures.CurrentItem
    End Function

    Private Function IsBin() As Boolean
        Return ASCE?.IsBin
    End Function

    Private Function IsPaver() As Boolean
        Return ASCE?.Structure.Name.In("Roof Pavers")
    End Function

    Private Function IsBinIsolated() As Boolean
        ' An ungrouped bin counts as isolated. Anything that is not a bin returns False.
        If Not IsBin() Then Return False
        Return Not Bin()?.Group
    End Function

    Private Function BinUpliftNote() As Parameter
        Return New Parameter(Subscript("P", "uplift"), "Floor Uplift Press Acts Up & Toward Floor")
    End Function

    Private Function BinDownNote() As Parameter
        Return New Parameter(Subscript("P", "down"), "Floor Down Press Acts Down & Away from Floor")
    End Function

    ''' <summary>
    ''' Walls get the isolated-bin table and floors get the floor table. Roofs, and any other
    ''' surface value, fall back to the Pt 1 table.
    ''' </summary>
    Private Function BuildTableCh30Pt7Bin() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Select Case CCBinSurface
            Case CCBinSurfaces.Wall : co.Add(BuildTableBinIsolated)
            Case CCBinSurfaces.Floor : co.Add(BuildTableBinFloor)
            Case Else : co.Add(BuildTableCh30Pt1())
        End Select
        Return co.With()
    End Function

    Private Function BinLocation() As String
        Select Case CCBinSurface
            Case CCBinSurfaces.Wall : Return "External Wall"
            Case CCBinSurfaces.Floor : Return "Floor"
            Case Else
                ' Roofs read "Roof" for an isolated bin and "Roof & Wall" otherwise. This text
                ' feeds the table title through CCLocationCorrected.
                If Bin.IsIsolated Then Return "Roof" Else Return "Roof & Wall"
        End Select
    End Function

    ''' <summary>
    ''' Wall surfaces show only angle, GCpa and the two pressures, with no geometry columns.
    ''' </summary>
    Private Function BuildTableBinIsolated() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        '   Add columns
        Table.Cols.Add({
            Props.Alpha, Props.GCpa, Props.Pdown, Props.Puplift})
        '   Add notes
        Dim notes As New List(Of IEntry)
        notes.AddRange({Props.Alpha, Props.GCpa, Props.Pdown, Props.Puplift})
        Table.Notes.Add2Col(notes)
        '   Add tables
        Table.FixLongDescriptions(25)
        co.Add(Table.Output)
        Table = Nothing
        '   Add warnings
        co.Add(WarningsOutput)
        '   Add check
        CheckOut()
        Return co
    End Function

    ''' <summary>
    ''' The floor table puts uplift before down and adds notes on each pressure's direction for
    ''' floors. Warnings returns nothing for bin floors, so WarningsOutput contributes nothing here.
    ''' </summary>
    Private Function BuildTableBinFloor() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        '   Add columns
        Table.Cols.Add({
                       Props.DescriptionUI, Props.ZoneUI, Props.ReferenceUI, ColumnDivider})
        ColumnsGCpi(Table)
        ColumnsCoefficients(Table)
        Table.Cols.Add({Props.Puplift, Props.Pdown})
        '   Add notes
        Dim notes As New List(Of IEntry)
        notes.AddRange(NotesCoefficients)
        notes.AddRange({Props.Puplift, Props.Pdown, BinDownNote, BinUpliftNote})
        notes.AddRange(ASCE.Standard.PressureSignConvention)
        notes.AddRange({ASCE.Standard.MinimumPressCC, Props.ZoneUI})
        notes.AddRange(NotesGCpi)
        notes.Add(Props.ReferenceUI)
        Table.Notes.Add2Col(notes.With)
        notes = Nothing
        '   Add tables
        Table.FixLongDescriptions(25)
        co.Add(Table.Output)
        '   Add warnings
        co.Add(WarningsOutput)
        '   Add check
        CheckOut()
        Return co
    End Function

    ''' <summary>
    ''' Roof pavers show only the net lift coefficient and uplift, with no down pressure column.
    ''' </summary>
    Private Function BuildTableRoofPavers() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        With Table
            ColumnsBasic(Table)
            .Cols.Add({Props.CLnet, ColumnDivider, Props.Puplift})
            Table.Notes.Add2Col(Props.CLnet, Props.Puplift, ASCE.Standard.PressureSignConvention, ASCE.Standard.MinimumPressCC, Props.ZoneUI, Props.ReferenceUI)
            '   Add table
            Table.FixLongDescriptions(25)
            co.Add(Table.Output())
        End With
        '   Add warnings
        co.Add(WarningsOutput)
        '   Add check
        CheckOut()
        Return co
    End Function

    ''' <summary>
    ''' The FBC17 basis uses the net coefficients Cnetd and Cnetu, with no internal pressure group.
    ''' </summary>
    Private Function BuildTableFBC17() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        Dim Table = TableCreateNew()
        ColumnsBasic(Table)
        Table.Cols.Add({Props.Cnetd, Props.Cnetu, ColumnDivider, Props.Pdown, Props.Puplift})
        '   Add notes
        Dim notes As New List(Of IEntry)
        notes.AddRange({Props.Cnetd, Props.Cnetu, Props.Pdown, Props.Puplift})
        notes.AddRange(ASCE.Standard.PressureSignConvention)
        notes.AddRange({ASCE.Standard.MinimumPressCC, Props.ZoneUI})
        notes.Add(Props.ReferenceUI)
        Table.Notes.Add2Col(notes.With)
        notes = Nothing
        '   Add tables
        Table.FixLongDescriptions(25)
        co.Add(Table.Output())
        '   Add warnings
        co.Add(WarningsOutput)
        CheckOut()
        Return co
    End Function

#Region "Parapets"
    Public Function BuildTableParapet() As ClsOutput_Collection
        ' An appurtenance type of "Ch 30 Pt 4" selects the simplified parapet tables. Any other
        ' type gets the detailed Pt 6 table.
        If Not IsParapetCh30Pt4() Then Return BuildTableParapetCh30Pt6()
        Return BuildTableParapetCh30Pt4()
    End Function

    Private Function BuildTableParapetCh30Pt6() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        ' The early return when no zone holds "_P" also ensures Me(0) below exists.
        If Not IsParapet() Then Return co
        ' The first row supplies the column definitions for the parapet value columns. The values
        ' come from every row.
        Dim cc = Me(0)
        Dim Table4 As New ClsTableData(Me, 1,
                                       $"C&C {ASCE.Standard.WindLoadType()} Parapet Detailed",
                                       $"C&C {ASCE.Standard.WindLoadType()} per {CCTypeAppurtenance()} Parapet Detailed",
                                       ASCE.Standard.LoadFac_String, False)
        With Table4.Cols
            .Add({Props.DescriptionUI, Props.Width, Props.Span, Props.Area, Props.OneThirdRuleUI, Props.ReferenceUI, ColumnDivider, Props.ZoneUI}, , True)
            ' The zone columns pass the same list twice to DashesList. The value columns pass each
            ' quantity's True and False variants.
            Dim WallZones = Me.Select(Function(x) x.ParapetWallZone).ToListOfObject
            .AddCol("Wall", "Zone", Unit.String, 1, 1, ValretroFunctions.DashesList(Of Object)(WallZones, WallZones, True))
            Dim RoofZones = Me.Select(Function(x) x.ParapetRoofZone).ToListOfObject
            .AddCol("Roof", "Zone", Unit.String, 1, 1, ValretroFunctions.DashesList(Of Object)(RoofZones, RoofZones, True))
            .AddOldColIEntry(cc.GCpip(True), ValretroFunctions.DashesList(Of Object)(Me.Select(Function(x) x.GCpip(True).Value).ToListOfObject, Me.Select(Function(x) x.GCpip(False).Value).ToListOfObject))
            .Add({ColumnDivider, Props.GCp1, Props.GCp2, Props.GCp4, ColumnDivider}, , True)
            .AddOldColIEntry(cc.P1(True), ValretroFunctions.DashesList(Of Object)(Me.Select(Function(x) x.P1(True).Value).ToListOfObject, Me.Select(Function(x) x.P1(False).Value).ToListOfObject))
            .AddOldColIEntry(cc.P2(True), ValretroFunctions.DashesList(Of Object)(Me.Select(Function(x) x.P2(True).Value).ToListOfObject, Me.Select(Function(x) x.P2(False).Value).ToListOfObject))
            .AddOldColIEntry(cc.P3(True), ValretroFunctions.DashesList(Of Object)(Me.Select(Function(x) x.P3(True).Value).ToListOfObject, Me.Select(Function(x) x.P3(False).Value).ToListOfObject))
            .AddOldColIEntry(cc.P4(True), ValretroFunctions.DashesList(Of Object)(Me.Select(Function(x) x.P4(True).Value).ToListOfObject, Me.Select(Function(x) x.P4(False).Value).ToListOfObject))
            .Add({ColumnDivider, Props.PnetA, Props.PnetB}, , True)
        End With
        '   Add notes
        Dim notes As New List(Of IEntry)
        With notes
            .AddRange(NotesCoefficients)
            .AddRange({Props.GCp1, Props.GCp2, Props.GCp4, Props.GCpip(True)})
            .AddRange({Props.P1(False), Props.P2(False), Props.P4(False), Props.PnetA, Props.PnetB})
            .AddRange(NotesBasics)
            .Add(Props.ReferenceUI)
            .AddRange(NotesDome)
            .AddRange({ASCE?.Standard?.LFNote})
            Dim GCpSubscript = Subscript("GC", "p")
            Dim ParapetWallZone = New Parameter("Wall Zone", $"Wall Zone for {GCpSubscript} coefficients")
            Dim ParapetRoofZone = New Parameter("Roof Zone", $"Roof Zone used for {GCpSubscript} coefficients")
            .AddRange({ParapetWallZone, ParapetRoofZone})
        End With
        Table4.Notes.Add2Col(notes)
        '   Add tables
        Table4.FixLongDescriptions(25)
        co.Add(Table4.Output)
        Table4 = Nothing
        CheckOutParapet()
        Return co
    End Function

    ''' <summary>
    ''' Simplified path: a reference image and effective area note, then a table of reduction
    ''' factors per parapet row, then a table of tabulated and final pressures carrying the notes.
    ''' </summary>
    Private Function BuildTableParapetCh30Pt4() As ClsOutput_Collection
        Dim co As New ClsOutput_Collection
        If Not IsParapet() Then Return co
        '   Add Reference Image and Table
        co.AddImage(Ref.Ch30.Parapet.Image, 350, Center)
        co.Add({Props.EAF})
        Dim Table = New ClsTableData(Me, 1,
                                     $"Parapet C&C {ASCE.Standard.WindLoadType()} Press {CCTypeAppurtenance()}",
                                     $"Parapet C&C {ASCE.Standard.WindLoadType()} Pressures per {CCTypeAppurtenance()}",
                                     ASCE.Standard.LoadFac_String, False)
        With Table.Cols
            .Add({Props.DescriptionUI, Props.Width, Props.Span, Props.Area, Props.OneThirdRuleUI, Props.ReferenceUI, ColumnDivider, Props.ZoneUI})
            .AddCol("Wall", "Zone", Unit.String, , , Me.Select(Function(x) x.ParapetWallZone).ToListOfObject)
            .AddCol("Roof", "Zone", Unit.String, , , Me.Select(Function(x) x.ParapetRoofZone).ToListOfObject)
            .Add({ColumnDivider, Props.RF1Ltr, Props.RF1, ColumnDivider, Props.RF2Ltr, Props.RF2, ColumnDivider, Props.RF4Ltr, Props.RF4, ColumnDivider})
        End With
        Table.FixLongDescriptions(25)
        co.Add(Table.Output)
        Table = Nothing
        '   Add Pressure Table
        Dim Table2 As New ClsTableData(Me, 1, "", "", "", False)
        With Table2.Cols
            .Add({Props.DescriptionUI, Props.Area, Props.ZoneUI, ColumnDivider, Props.PTable1, Props.PTable2, Props.PTable4, ColumnDivider, Props.P1(False), Props.P2(False), Props.P4(False), ColumnDivider, Props.PnetA, Props.PnetB})
            Table2.FixLongDescriptions(25)
        End With
        '   Add notes
        Dim notes As New List(Of IEntry)
        With notes
            .AddRange({Props.RF1Ltr, Props.RF1, Props.RF2Ltr, Props.RF2, Props.RF4Ltr, Props.RF4, Props.PTable1, Props.P1(False), Props.PTable2, Props.P2(False), Props.PTable4, Props.P4(False), Props.PnetA, Props.PnetB})
            .Add(Props.ReferenceUI)
            .AddRange({ASCE?.Standard?.LFNote})
            Dim GCpSubscript = Subscript("GC", "p")
            .AddRange({
                        New Parameter("Wall Zone", $"Wall Zone for {GCpSubscript} coefficients"),
                        New Parameter("Roof Zone", $"Roof Zone used for {GCpSubscript} coefficients")
                      })
        End With
        Table2.Notes.Add2Col(notes)
        '   Add Table
        co.Add(Table2.Output)
        CheckOutParapet()
        Return co
    End Function

    ''' <summary>
    ''' Uses the same row ids and key prefix as CheckOut. It records the False variant of P1 to P4
    ''' and both net values, and P3 is recorded even though no parapet note lists it.
    ''' </summary>
    Public Sub CheckOutParapet()
        Dim check = ASCE.Standard.CheckOut
        If check Is Nothing Then Exit Sub
        Dim TornadoName = If(ASCE.Standard.UseTornadoLoads, "|Tornado", "")
        Dim LocationName = If(CCLocation <> "", CCLocation & "|", "")
        '   Add ID and Location
        Dim cc As New List(Of String)
        For i = 0 To Me.Count - 1
            With Item(i)
                cc.Add($"{.Description}{TornadoName}|{.Zone}|L={.Span.Feet.Value:0.0##}|W={.Width.Feet.Value:0.0##}")
            End With
        Next
        '   Wrap up
        check.AddLists(LocationName & "CC|P1", cc, Me.Select(Function(x) x.P1(False).Psf.Value).ToListOfDouble)
        check.AddLists(LocationName & "CC|P2", cc, Me.Select(Function(x) x.P2(False).Psf.Value).ToListOfDouble)
        check.AddLists(LocationName & "CC|P3", cc, Me.Select(Function(x) x.P3(False).Psf.Value).ToListOfDouble)
        check.AddLists(LocationName & "CC|P4", cc, Me.Select(Function(x) x.P4(False).Psf.Value).ToListOfDouble)
        check.AddLists(LocationName & "CC|PnetA", cc, Me.Select(Function(x) x.PnetA.Psf.Value).ToListOfDouble)
        check.AddLists(LocationName & "CC|PnetB", cc, Me.Select(Function(x) x.PnetB.Psf.Value).ToListOfDouble)
    End Sub

    Public Function NotesParapet() As IEnumerable(Of IEntry)
        Dim notes As New List(Of IEntry)
        ' Holds the same pressure entries as the Pt 6 notes, without the coefficient or basic
        ' entries.
        notes.AddRange({Props.P1(False), Props.P2(False), Props.P4(False), Props.PnetA, Props.PnetB})
        Return notes
    End Function

    Public Sub Reorder1PrimeBefore1()
        ' Swaps only the first two rows, and only when they are "1" then "1'". ["1","1'","2"]
        ' becomes ["1'","1","2"], while ["2","1","1'"] is left as is.
        If Me.Count > 1 Then
            If Me(0).Zone = "1" _
                And Me(1).Zone = "1'" Then
                Dim cc1 = Me(0)
                Dim cc2 = Me(1)
                Me(0) = cc2
                Me(1) = cc1
            End If
        End If
    End Sub

    Public Function ExcludeParapet() As ClsCC_Collection
        ' Keeps rows whose zone text lacks "_P" and carries the location name. The test is on zone
        ' text, whereas ParapetCollection uses each row's IsParapet.
        Dim entries = Me.Filtered(Function(x) Not x.Zone.Contains("_P"))
        entries.CCLocation = CCLocation
        Return entries
    End Function
#End Region
End Class
