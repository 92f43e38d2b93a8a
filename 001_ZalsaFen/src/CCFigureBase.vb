' Holds one components-and-cladding figure: its zones with their positive and negative GCp curves,
' a figure reference, an image name, warnings and special criteria that redirect some zones to
' other figures. GetGCp, GetReference and Unique_Areas first look for a special criterion that
' applies to the zone and hand off to its alternate figure. Only when none applies do they fall
' back to this figure's own Zones. Building dimensions, slope and roof data are not stored here;
' they are read from MainMenuGlobal.ASCE on every access, so results follow whatever structure is
' currently active.
Imports System.Drawing
Imports devDept.Eyeshot.Translators
Imports ZalsaDex
Imports ZalsaDex.Html
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Units
Imports ZalsaDex.Extensions

<Serializable()>
Public Class CCFigureBase

    ''' <summary>
    ''' A single CCZones entry can cover several zone names through its own Zones list, and lookups
    ''' below take the first entry whose list contains the name.
    ''' </summary>
    Public Property Zones As New List(Of CCZones)
    Private _ZoneGeometries As ClsZoneGeometryCollection
    ''' <summary>
    ''' Collection of geometry data for the zones
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ZoneGeometries As ClsZoneGeometryCollection
        Get
            ' Rebuilt from the geometries of all zones on every read, so the backing field only
            ' holds the most recently built collection.
            _ZoneGeometries = New ClsZoneGeometryCollection(Zones.SelectMany(Function(x) x.Geometries))
            Return _ZoneGeometries
        End Get
    End Property

    Private _ValidZones As List(Of String)
    ''' <summary>
    ''' A zone is valid if a closed polygon can be created from the geometry data
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ValidZones As List(Of String)
        Get
            ' Recomputed on each read; a zone name appears once even when several of its
            ' geometries form valid closed shapes.
            _ValidZones = If(ZoneGeometries.Where(Function(x) x.IsValidClosedShape).Select(Function(x) x.Zone).Distinct.ToList, New List(Of String))
            Return _ValidZones
        End Get
    End Property

    Private _Criteria As ClsMethodCriteria
    Public Property Criteria As ClsMethodCriteria
        Get
            Return _Criteria
        End Get
        Set(value As ClsMethodCriteria)
            _Criteria = value
            ' Copies the current Reference into the new criteria, so assigning Nothing here
            ' throws.
            _Criteria.Reference = Reference
        End Set
    End Property

    Private _SpecialCriteria As New List(Of CCSpecialCriteria)
    Public Property SpecialCriteria As List(Of CCSpecialCriteria)
        Get
            Return _SpecialCriteria
        End Get
        Set(value As List(Of CCSpecialCriteria))
            _SpecialCriteria = value
        End Set
    End Property


    Private _Reference As String = ""

    ''' <summary>
    ''' Criteria and CustomAreas are left unset here, so Criteria must be assigned before
    ''' Pt2a_NewConstructor or Pt3a_NewConstructor is called.
    ''' </summary>
    Sub New()

        Me.ImageName = ""
        Me.Warnings = New ClsWarning_Collection
    End Sub

    ''' <summary>
    ''' Reference of Figure from the standard (Ex: ASCE 7-22 Figure 29.4-1)
    ''' </summary>
    ''' <returns></returns>
    Public Property Reference As String
        Get
            Return _Reference
        End Get
        Set(value As String)
            _Reference = value
            ' Together with the Criteria setter, this keeps Criteria.Reference equal to Reference
            ' whichever of the two is assigned first.
            If Criteria IsNot Nothing Then Criteria.Reference = value
        End Set
    End Property

    Private _ImageName As String
    ''' <summary>
    ''' Name of the image that is located from in the resources;
    ''' </summary>
    ''' <returns></returns>
    Public Property ImageName As String
        Get
            Return _ImageName
        End Get
        Set(value As String)
            _ImageName = value
        End Set
    End Property

    Public Function GetImage() As Image
        Return GetImageFromName(ImageName)
    End Function

    Public Property Warnings As ClsWarning_Collection

    Public Property CustomAreas As IEnumerable(Of Double)


    Public Function GetReference(Zone As String) As String
        ' Uses the first special criterion that applies to the zone and points to another figure,
        ' recursing into that figure's own criteria. If the criterion covers both signs, only the
        ' alternate reference is returned; otherwise both are joined with "/".
        For Each Special In SpecialCriteria.Where(Function(x) x.AlternateClass IsNot Me AndAlso x(Zone))
            If Special.ValidNegative And Special.ValidPositive Then
                Return Special.AlternateClass.GetReference(Zone)
            Else
                Return Reference & "/" & Special.AlternateClass.GetReference(Zone)
            End If
        Next
        Return Reference
    End Function

    Public Function Unique_Areas() As List(Of Double)
        ' If any special criterion applies to zone "1", the alternate figure's area list replaces
        ' this one entirely.
        For Each Special In SpecialCriteria.Where(Function(x) x("1"))
            Return Special.AlternateClass.Unique_Areas
        Next
        Dim Areas As New List(Of Double)
        If CustomAreas.HasItems Then Areas.AddRange(CustomAreas)
        If MainMenuGlobal.ASCE.CCSettings.UniqueAreas.ListItems.HasItems Then Areas.AddRange(MainMenuGlobal.ASCE.CCSettings.UniqueAreas.ListItems)
        For Each Item In Zones
            Areas.AddRange(Item.Unique_Areas)
        Next
        ' Sorting before Distinct gives an ascending list without repeats, e.g. custom {50, 10}
        ' plus zone areas {10, 20} gives {10, 20, 50}.
        Areas.Sort()
        Return Areas.Distinct.ToList
    End Function

    ''' <summary>
    ''' Gets the GCp Value of the zone
    ''' </summary>
    ''' <param name="Zone">Name of the zone</param>
    ''' <param name="Area">Area for determining the GCp Value</param>
    ''' <param name="Positive">True = Positive, False = Negative</param>
    ''' <returns></returns>
    Public Overridable Function GetGCp(Zone As String, Area As Double, Positive As Boolean) As Double

        ' Only the first criterion that applies to the zone and allows the requested sign is used;
        ' the loop always returns on its first pass.
        For Each SpecialItem In SpecialCriteria.Where(Function(x) x(Zone) AndAlso ((x.ValidNegative AndAlso Not Positive) OrElse (x.ValidPositive AndAlso Positive)))
            If IsBlank(SpecialItem.AddedZone) Then
                'Use a different Zone for the Criteria (Ex: Figure 30.4-3 for 30.6-1 in the Canopy Corner)
                Return SpecialItem.AlternateClass.GetGCp(If(SpecialItem.AlternateZone, Zone), Area, Positive)
            Else
                'Use a different Zone and add or subtract the GCp found in the AlternateFigure's specified Zone
                If SpecialItem.AddedClass Is Nothing Then
                    'Roof Zone
                    Dim AddedZone = Zones.FirstOrDefault(Function(x) x.Zones.Contains(SpecialItem.AddedZone))
                    ' 99 is returned when the added zone is not found in this figure.
                    If AddedZone Is Nothing Then Return 99
                    ' The result is the added zone's negative GCp minus the alternate figure's
                    ' positive GCp at the same area, whatever Positive was; e.g. -2.0 and 0.5 give
                    ' -2.5.
                    Return AddedZone.GCpNegative.GCp(Area) - SpecialItem.AlternateClass.GetGCp(If(SpecialItem.AlternateZone, Zone), Area, True)
                Else
                    'AddedClass is not equal to Nothing... "Roof Zone"
                    Dim AddedZone = SpecialItem.AddedClass.Zones.FirstOrDefault(Function(x) x.Zones.Contains(SpecialItem.AddedZone))
                    If AddedZone Is Nothing Then Return 99
                    Return AddedZone.GCpNegative.GCp(Area) - SpecialItem.AlternateClass.GetGCp(If(SpecialItem.AlternateZone, Zone), Area, True)
                End If

            End If
        Next
        ' Fallback with no applicable special criterion; 99 again marks a zone name no entry
        ' covers.
        Dim Zone1 = Zones.FirstOrDefault(Function(x) x.Zones.Contains(Zone))
        If Zone1 Is Nothing Then Return 99
        If Positive Then Return Zone1.GCpPositive.GCp(Area)
        Return Zone1.GCpNegative.GCp(Area)
    End Function

    Public Function GetSpecialNotes(Zone As String) As List(Of String)
        Dim FinalList As New List(Of String)
        ' Unlike the methods above, notes are gathered from every matching criterion, not just the
        ' first.
        For Each Special In SpecialCriteria.Where(Function(Special1) Special1(Zone) AndAlso Special1.AlternateNotes IsNot Nothing AndAlso Special1.AlternateNotes.Count > 0)
            FinalList.AddRange(Special.AlternateNotes)
        Next
        Return FinalList
    End Function

    Public Function GetZones() As IEnumerable(Of String)
        ' Returns an empty sequence when Zones is Nothing; names shared by several entries appear
        ' more than once.
        Return If(Zones?.SelectMany(Function(x) x.Zones), New String() {})
    End Function

#Region "Criteria"
    Protected ReadOnly Property Ht As Double
        Get
            Return MainMenuGlobal.ASCE?.Standard?.Structure?.Ht
        End Get
    End Property
    Protected ReadOnly Property Slope As Double
        Get
            ' Bins, tanks and silos use the roof slope of the current structure, signs and
            ' freestanding walls use a fixed 11 degrees, and everything else uses the active
            ' building's slope.
            If MainMenuGlobal.ASCE?.Standard.Structure.Name.In({"Bin", "Tank", "Silo"}) Then Return CType(MainMenuGlobal.ASCE?.Standard?.Structures?.CurrentItem, ClsBin).SlopeRoof.Degrees.Value
            Return If(MainMenuGlobal.ASCE?.Standard.Structure.Name.In({"Solid Sign", "Freestanding Wall"}), 11.0, MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Slope_Deg())
        End Get
    End Property
    Protected ReadOnly Property ArchRiseToSpan As Double
        Get
            Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.ArchRiseToSpan()
        End Get
    End Property
    Protected ReadOnly Property ArchElevated As Boolean
        Get
            Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.ArchElevated
        End Get
    End Property
    Protected ReadOnly Property CanopyHcHe As Double
        Get
            ' The exact type check means a subclass of ClsCanopy falls through to 0. The ratio is
            ' taken in feet, e.g. Hc 10 ft over He 20 ft gives 0.5.
            If MainMenuGlobal.ASCE?.Standard?.Structure.GetType Is GetType(ClsCanopy) Then
                Dim CanopyI As ClsCanopy = MainMenuGlobal.ASCE.Standard.Structure
                Return CanopyI.Hc.Feet / CanopyI.He.Feet
            End If
            Return 0
        End Get
    End Property

    Public Sub Pt3a_NewConstructor()
        ' Adds the exception warning and replaces any existing height criteria with three
        ' conditions that must all be met.
        Warnings.Add("Ch 30 Pt 3 Exception", "Ch 30 Part 3 special exception, when 60 ft [18.28m] < h < 90 ft [27.43 m] and mean roof height ≤ least horizontal dimension then Fig 30.3-1 through 30.3-6 can be used", False)
        Criteria.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60), New ClsValueCriteria("<", 90), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
    End Sub

    Public Sub Pt2a_NewConstructor()
        Warnings.Add("Ch 30 Pt 2 Exception", "Ch 30 Part 2 special exception, when 60 ft [18.28m] < h < 90 ft [27.43 m] and the mean roof height ≤ least horizontal dimension then Fig 30.3-1 through 30.3-6 can be used", False)
        ' Same height conditions as the Part 3 variant, with a Part 2 warning.
        Criteria.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60), New ClsValueCriteria("<", 90), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
    End Sub

#End Region

#Region "Special Criteria"
    Public Sub AddNonOverhangZones(Figures As CCFigureBase)
        ' Adds every zone of the other figure whose name list does not contain "H".
        For Each Zone In Figures.Zones.Where(Function(Zone1) Not Zone1.Zones.Contains("H"))
            Me.Zones.Add(Zone)
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Xcoordinate of the RoofCenter
    ''' </summary>
    Public Function Xroof() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.Xroof.Feet.Value
    End Function

    ''' <summary>
    ''' Ycoordinate of the RoofCenter
    ''' </summary>
    Public Function Yroof() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.Yroof.Feet.Value
    End Function

    Public Function RoofCenter() As devDept.Geometry.Point2D
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.CurrentRoofType?.RoofCenter()
    End Function

    ''' <summary>
    ''' Returns the H or He, depending if the class is used for Components and Cladding (CC) or not CC figures
    ''' This was originally made due to ASCE 7-98 not having a figure for CC
    ''' </summary>
    ''' <returns></returns>
    Public Function H() As Double
        ' Any location other than "Floor" uses the mean roof height h; "Floor" uses Helev. Both
        ' are in feet.
        If MainMenuGlobal.ASCE?.CCSettings?.CCLocation <> "Floor" Then Return MainMenuGlobal.ASCE?.Building?.h.Feet.Value
        Return MainMenuGlobal.ASCE?.Building?.Helev?.Feet.Value
    End Function

    Public Function HipLength() As Double
        Return MainMenuGlobal.ASCE?.Standard?.ActiveBuilding?.Hipped?.HipLen.Feet.Value
    End Function

#Region "Common Used in Figures"
    Protected ReadOnly Property IsLowRiseFlatRoof As Boolean
        Get
            ' Every condition must hold: the standard is not ASCE 7-05 or 7-10, the basis is
            ' LowRise, the slope is at most 7° within 0.01, and the roof is Flat or Gabled.
            Return MainMenuGlobal.ASCE?.StandardName.NotIn({"ASCE 7-05", "ASCE 7-10"}) AndAlso MainMenuGlobal.ASCE?.CCSettings?.CCBasis.In({CCBases.LowRise}) AndAlso MainMenuGlobal.ASCE?.Building?.Slope_Deg().IsLessThanOrEqual(7, 0.01) AndAlso MainMenuGlobal.ASCE.Building.CurrentRoofType.RoofTypeName.In({"Flat", "Gabled"})
        End Get
    End Property

    ''' <summary>
    ''' Default indexer, written as Me(Zone) in a(): true only for zones "4" and "5" on a low-rise
    ''' flat roof whose B exceeds 300 ft.
    ''' </summary>
    Default Protected ReadOnly Property UseLowRiseWallException(Zone As String) As Boolean
        Get
            Return IsLowRiseFlatRoof AndAlso Zone.In({"4", "5"}) AndAlso MainMenuGlobal.ASCE?.Building?.B?.Feet > 300
        End Get
    End Property

    ''' <summary>
    ''' This function is the basic equation used in the figure.
    ''' Ex: Max(Min(.1•B,.4•h),.04•B,3') per Figure 29.4-2 (Zones 1)
    ''' </summary>
    ''' <param name="Zone">Zone to be used when extra definition is needed</param>
    ''' <returns></returns>
    Public Overridable Function a(Optional Zone As String = "1") As Units.Length
        Dim B As Units.Length = MainMenuGlobal.ASCE?.Building?.B
        Dim Height As Units.Length = MainMenuGlobal.ASCE?.Building?.h
        ' The flag only chooses the displayed minimum ("3" or "0.9"); the default value is 3 ft
        ' either way.
        Dim Is7_98 As Boolean = UnitsGlobal = "ENGLISH"
        Dim SpecificValue As Units.Length = New Units.Length(Me, $"{If(Is7_98, "3", "0.9")}", "") With {.SetDefaultValue = Units.Length.From.Feet(3), .SetDefaultFeetMeters = True}
        If IsLowRiseFlatRoof Then
            If Me(Zone) Then
                ' Capped form: Min(Max(Min(.1B,.4h),.04B,3),.8h). For B=400 and h=30:
                ' Min(40,12)=12, .04B=16, Max(12,16,3)=16, .8h=24, so a = 16 ft.
                Return New Length(Me, "a", $"Min(Max[Min(.1•{B},.4•{Height}),.04•{B},{SpecificValue})],.8•{Height}) {Subscript(Reference)}") With {.SetDefaultValue = Units.Length.From.Feet(New Double() {New Double() {System.Math.Min(.1 * B.Feet, .4 * Height.Feet), .04 * B.Feet, SpecificValue.Feet}.Max, .8 * Height.Feet}.Min), .SetDefaultFeetMetersFlex = True}
            Else
                ' Other zones of a low-rise flat roof get a width of 0.6h, e.g. h=30 gives 18 ft.
                Return New Length(Me, "a", $"Zone 2 width: 0.6•{Height}     {Subscript(Reference)}") With {.SetDefaultValue = Units.Length.From.Feet(.6 * Height.Feet), .SetDefaultFeetMetersFlex = True}
            End If
        Else
            ' General form: Max(Min(.1B,.4h),.04B,3). For B=100 and h=20: Min(10,8)=8 beats
            ' Max(4,3)=4, so a = 8 ft. For B=50 and h=5 the 3 ft floor wins.
            Return New Length(Me, "a", $"Max[Min(.1•{B},.4•{Height}),.04•{B},{SpecificValue}]{Subscript(Reference)}") With {.SetDefaultValue = Units.Length.From.Feet(System.Math.Max(System.Math.Min(.1 * B.Feet, .4 * Height.Feet), System.Math.Max(.04 * B.Feet, SpecificValue.Feet))), .SetDefaultFeetMetersFlex = True}
        End If
    End Function
#End Region

End Class
