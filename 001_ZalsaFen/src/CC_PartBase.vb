' Base for one C&C sub-part. It works out which zone labels the part accepts and keeps only the
' C&C entries in those zones for the detailed table. Entries it rejects go into a separate table
' and a log message. GetZones feeds both the filter (Is_Zone_Applicable) and the rejection list
' (Zones_Not_Applicable), so overriding it changes both together. Building values are read from
' the active building of the shared ASCE standard on every call, not stored.
Imports System.Drawing
Imports ZalsaDex

''' <summary>
''' Contains everything for a specific sub-part of C&C.  For instance, MainWindForceResisting, Roof, Cladding, etc.
''' </summary>
<Serializable> Public MustInherit Class CC_PartBase
    Implements ICCPart
    Public Property Method As ClsMethod Implements ICCPart.Method

    ''' <summary>
    ''' The default list holds one empty label; subclasses override this to supply the part's real
    ''' zones.
    ''' </summary>
    Public Overridable Function GetZones() As IEnumerable(Of String) Implements ICCPart.GetZones
        Return {""}
    End Function

    Private Function Building() As ClsBuilding
        Return ASCE.Standard.ActiveBuilding
    End Function

    Public Overridable Function BuildTableDetailed(CCLoc As ClsCC_Collection) As ClsOutput_Collection Implements ICCPart.BuildTableDetailed
        Dim output As New ClsOutput_Collection
        ' Overhang zones stay in the main table only under the high-rise simplified basis.
        ' Otherwise the filter drops them and they appear in the separate overhang table added
        ' further down.
        Dim Incl_Overhangs = ASCE.Standard.CCAnalysis.CCBasis.In(CCBases.HiRiseSimplified)
        Dim ClsCC As ClsCC_Collection = CCLoc.Filtered(Function(cc As ClsCC) Is_Zone_Applicable(cc.Zone, Incl_Overhangs))
        ClsCC.Reorder1PrimeBefore1()

        ClsCC.CCLocation = CCLoc.CCLocation
        output.Add(ClsCC.BuildTableDetailed(Nothing))
        ' The rejection table is built from the unfiltered CCLoc, so every entry whose zone is
        ' missing from GetZones is reported.
        output.Add(Zones_Not_Applicable(CCLoc))

        If Not Incl_Overhangs Then output.Add(ASCE?.Standard.CCAnalysis.TableOverhang(True, CCLoc.CCLocation, 1))

        Return output.With()

    End Function

    Protected Overridable Function InputEchoParameters() As Entries Implements ICCPart.InputEchoParameters

        Dim entries As New Entries
        Dim Is_Arched As Boolean = Building.RoofType.In("Arched")

        ASCE.Standard.InputEchoCh26(ASCE?.StandardName.In("ASCE 7-05", "ASCE 7-10"), 0, "", False, True, False, entries)
        entries.Add(ASCE.Standard.Building.CurrentRoofType.SlopeCC)

        If Is_Arched Then entries.Add(Building.Arched.RiseToSpan)
        entries.AddRange(ASCE.Standard.Calc_a)

        ' The Zone 3 and Zone 1 & 2 parameters are echoed only when IsLowSlopeRoof holds.
        If IsLowSlopeRoof() Then entries.AddRange({h02, h06})

        Return entries

    End Function

    Public Overridable Function InputEcho() As ClsOutput_Collection Implements ICCPart.InputEcho

        Dim output As New ClsOutput_Collection
        output.AddEntries2Col(InputEchoParameters)
        output.AddBlank()

        Return output

    End Function

    ''' <summary>
    ''' The default is 0.2 times the building height, taken as feet. For example, Ht 50 gives 10 ft,
    ''' and h06 below gives 30 ft for the same building.
    ''' </summary>
    Protected Overridable Function h02() As Units.Length
        Dim _by As New Units.Length(Me, "0.2h", "Zone 3 Parameter")
        _by.SetDefaultValue = Units.Length.From.Feet(0.2 * Building.Ht())
        _by.SetDefaultFeetMeters = True
        Return _by
    End Function

    Protected Overridable Function h06() As Units.Length
        Dim _by As New Units.Length(Me, "0.6h", "Zone 1 & 2 Parameter")
        _by.SetDefaultValue = Units.Length.From.Feet(0.6 * Building.Ht())
        _by.SetDefaultFeetMeters = True
        Return _by
    End Function

    Protected Overridable Function IsLowSlopeRoof() As Boolean
        ' This is true only when height is at most 60, the roof is Gabled or Flat, and slope is at
        ' most 7 degrees. For example, a 45 ft gabled roof at 5° qualifies, but a 65 ft one does
        ' not.
        Return Building.Ht() <= 60 And Building.RoofType.In("Gabled", "Flat") And Building.Slope_Deg <= 7
    End Function

    Public Overridable Function CC_Image() As Image Implements ICCPart.CC_Image
        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects blank zones, then any zone containing H unless overhangs are included, then any
    ''' containing _P unless parapets are requested. What remains must match a GetZones entry
    ''' exactly. For example, 1_OH fails without overhangs, and 3_P fails by default.
    ''' </summary>
    Protected Overridable Function Is_Zone_Applicable(Zone As String, Incl_Overhangs As Boolean, Optional Incl_Parapets As Boolean = False) As Boolean

        If Zone.IsBlank Then Return False
        If Not Incl_Overhangs And Zone.Contains("H") Then Return False
        If Not Incl_Parapets And Zone.Contains("_P") Then Return False
        Return GetZones.Any(Function(item) item = Zone)

    End Function

    Public Function Zones_Not_Applicable(CC_Col As ClsCC_Collection) As ClsOutput_Collection Implements ICCPart.Zones_Not_Applicable

        Dim output As New ClsOutput_Collection
        Dim L_List = GetZones()

        ' This is a plain exact-match test against GetZones, without the overhang and parapet
        ' rules of Is_Zone_Applicable.
        Dim Zones_NA As List(Of ClsCC) = CC_Col.Where(Function(x) Not L_List.Contains(x.Zone)).ToList

        ' Nothing is output or logged when every zone is recognised.
        If Zones_NA.Count <= 0 Then
            Return output
        End If

        Dim L_Desc As IEnumerable(Of String) = Zones_NA.Select(Function(cc As ClsCC) cc.Description)
        Dim L_Zone As IEnumerable(Of String) = Zones_NA.Select(Function(cc As ClsCC) cc.Zone)

        Dim w_col As New List(Of Double)
        Dim s_col As New List(Of Double)

        For Each CC As ClsCC In Zones_NA
            w_col.Add(CC.Width.Feet.Value)
            s_col.Add(CC.Span.Feet.Value)

        Next

        Dim table As New Reports.Add.ClsTableData(Me, 1, "C&C Zones Not Applicable", $"C&C entries With Zones For which are Not Applicable To {CCType} And/Or Building Selections", "", False, True, True)

        table.Cols.AddStrings(L_Desc, "Description", "", Windows.HorizontalAlignment.Left)
        table.Cols.AddStrings(L_Zone, "Zone", "", Windows.HorizontalAlignment.Right)
        table.Cols.AddDouble("Width", "", PublicUnits.Unit.Length.Ft_m_3places, w_col)
        table.Cols.AddDouble("Span", "", PublicUnits.Unit.Length.Ft_m_3places, s_col)
        table.FixLongDescriptions(25)

        output.Add(table.Output(Nothing, True))

        ' Besides the table, the count of rejected entries is appended to the log for the user.
        ValretroLog.ValretroLogAppend($"{Zones_NA.Count} Zones were entered which are Not applicable To {CCType}.  Please refer To the output section titled 'C&C Zones Not Applicable' for a summary", False)
        Return output
    End Function

    Protected ReadOnly Property CCType As String
        Get
            ' The null-conditional chain yields Nothing when the standard or its C&C analysis is
            ' absent.
            Return ASCE?.Standard?.CCAnalysis?.CCType
        End Get
    End Property

    Public Property UseElevationOnWalls As Boolean = False Implements ICCPart.UseElevationOnWalls

End Class
