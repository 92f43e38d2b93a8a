' Builds area-to-GCp lookup tables grouped by named zone. A CCZones holds its zone names, a
' positive and a negative CCZoneLines table, and a figure whose geometries come from a delegate.
' CCZoneLines cuts the area axis into consecutive CCZoneLine segments running from zero to
' Double.MaxValue and reads a GCp from the segment holding the area. Its h/B variant keeps two
' such tables and picks or blends them by the building height over its least horizontal dimension.
' Segment values come either from fixed doubles or from GetDouble delegates read on every access.
Imports ZalsaDex.Extensions
Imports ZalsaDex.Parents
Imports ZalsaDex.ValretroFunctions

Public Module CCZonesModule

  <Runtime.CompilerServices.Extension>
  Function GetZone(Zones As List(Of CCZones), Zone As String) As CCZones
    ' Returns the first CCZones whose Zones contains the name, so an earlier entry wins when two
    ' share a name; yields Nothing when no entry matches.
    Return Zones.FirstOrDefault(Function(x) x.Zones.Contains(Zone))
  End Function
End Module
<Serializable>
Public Class CCSpecialCriteria : Inherits ClsMethodCriteria
  Property AlternateZone As String
  Property AlternateClass As CCFigureBase
  Property AlternateNotes As IEnumerable(Of String)
  ''' <summary>
  ''' Both validity flags start True until a caller sets them otherwise.
  ''' </summary>
  Property ValidPositive As Boolean = True
  Property ValidNegative As Boolean = True
  Property AddedZone As String
  Property AddedClass As CCFigureBase
End Class
<Serializable> Public Class CCZones
  Public Property Zones As IEnumerable(Of String)
  Public Property GCpPositive As CCZoneLines
  Public Property GCpNegative As CCZoneLines
  <NoParent()> <NoClone()> Public Property CCFigure As CCFigureBase
  ''' <summary>
  ''' Marked NonSerialized, so a deserialized copy has no delegate and Geometries returns an empty
  ''' collection until DelegateGeometries is assigned again.
  ''' </summary>
  <NonSerialized> Private _DelegateGeometries As GetZoneGeometries
  Public Property DelegateGeometries As GetZoneGeometries
    Get
      Return _DelegateGeometries
    End Get
    Set(value As GetZoneGeometries)
      _DelegateGeometries = value
    End Set
  End Property

  Public ReadOnly Property Geometries As ClsZoneGeometryCollection
    Get
      ' Nothing is cached: each read calls the delegate again with the current CCFigure, and a
      ' missing delegate or figure gives a new empty collection.
      If DelegateGeometries Is Nothing OrElse CCFigure Is Nothing Then
        Return New ClsZoneGeometryCollection
      Else
        Return DelegateGeometries(CCFigure)
      End If
    End Get
  End Property

  Sub New()

  End Sub
  Sub New(_CCFigure As CCFigureBase)
    CCFigure = _CCFigure
  End Sub
  Function Unique_Areas() As IEnumerable(Of Double)
    '^
    '|--- Creates Collection of All the Unique Area Boundaries
    Dim Areas As New List(Of Double)
    ' Either table may be unset; only the tables present add their boundaries.
    If GCpPositive IsNot Nothing Then Areas.AddRange(GCpPositive?.Unique_Areas)
    If GCpNegative IsNot Nothing Then Areas.AddRange(GCpNegative?.Unique_Areas)
    Return Areas.Cleaned
  End Function
End Class
<Serializable> Public Class CCZoneLines
  ''' <summary>
  ''' GCp compares against this exact text, and only the h/B constructor sets the other value, so
  ''' the two strings must change together.
  ''' </summary>
  Private ReadOnly CCZoneLinesType As String = "Normal"
  Private ReadOnly ZoneLines As New List(Of CCZoneLine)
  ''' <summary>
  ''' Stands for the open upper end of the last segment; Unique_Areas strips it back out.
  ''' </summary>
  Private ReadOnly Infinity As Object = Double.MaxValue
  Private ReadOnly hb, hb1 As Double
  ''' <summary>
  ''' Filled only by the h/B constructor and empty otherwise.
  ''' </summary>
  Private ReadOnly ZoneLines1 As New List(Of CCZoneLine)
  ''' <summary>
  ''' The delegates are stored, not called, so the boundaries follow later changes in whatever they
  ''' read.
  ''' </summary>
  Sub New(LowerArea As GetDouble, UpperArea As GetDouble, LowerGCp As GetDouble, UpperGCp As GetDouble)
    'First Constructor
    CCZoneLinesType = "Normal"
    ' Three segments: flat at LowerGCp up to LowerArea, sloped from LowerGCp to UpperGCp, then
    ' flat at UpperGCp beyond UpperArea. With LowerArea 10 and LowerGCp -1.0, an area of 5 lands
    ' in the first segment, whose two ends are both -1.0.
    ZoneLines.Add(New CCZoneLine(Function() 0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, UpperArea, LowerGCp, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Function() Infinity, UpperGCp, UpperGCp))
  End Sub
  Sub New(LowerArea As GetDouble, MiddleArea As GetDouble, UpperArea As GetDouble, LowerGCp As GetDouble, MiddleGCp As GetDouble, UpperGCp As GetDouble)
    'First Constructor
    CCZoneLinesType = "Normal"
    ZoneLines.Add(New CCZoneLine(Function() 0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, MiddleArea, LowerGCp, MiddleGCp))
    ZoneLines.Add(New CCZoneLine(MiddleArea, UpperArea, MiddleGCp, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Function() Infinity, UpperGCp, UpperGCp))
  End Sub
  Sub New(LowerArea As Double, UpperArea As Double, LowerGCp As Double, UpperGCp As Double)
    'First Constructor
    CCZoneLinesType = "Normal"
    ZoneLines.Add(New CCZoneLine(0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, UpperArea, LowerGCp, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Infinity, UpperGCp, UpperGCp))
  End Sub
  Sub New(LowerArea As Double, MiddleArea As Double, UpperArea As Double, LowerGCp As Double, MiddleGCp As Double, UpperGCp As Double)
    'First Constructor
    CCZoneLinesType = "Normal"
    ZoneLines.Add(New CCZoneLine(0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, MiddleArea, LowerGCp, MiddleGCp))
    ZoneLines.Add(New CCZoneLine(MiddleArea, UpperArea, MiddleGCp, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Infinity, UpperGCp, UpperGCp))
  End Sub
  ''' <summary>
  ''' Same layout as the other constructors, but with two sloped segments meeting at the two middle
  ''' points.
  ''' </summary>
  Sub New(LowerArea As Double, LowerMiddleArea As Double, UpperMiddleArea As Double, UpperArea As Double, LowerGCp As Double, LowerMiddleGCp As Double, UpperMiddleGCP As Double, UpperGCp As Double)
    'First Constructor
    CCZoneLinesType = "Normal"
    ZoneLines.Add(New CCZoneLine(0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, LowerMiddleArea, LowerGCp, LowerMiddleGCp))
    ZoneLines.Add(New CCZoneLine(LowerMiddleArea, UpperMiddleArea, LowerMiddleGCp, UpperMiddleGCP))
    ZoneLines.Add(New CCZoneLine(UpperMiddleArea, UpperArea, UpperMiddleGCP, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Infinity, UpperGCp, UpperGCp))
  End Sub
  ''' <summary>
  ''' Builds two three-segment tables, ZoneLines tied to _hb and ZoneLines1 tied to _hb1, so GCp can
  ''' choose between them.
  ''' </summary>
  Sub New(_hb As Double, LowerArea As Double, UpperArea As Double, LowerGCp As Double, UpperGCp As Double,
          _hb1 As Double, LowerArea1 As Double, UpperArea1 As Double, LowerGCp1 As Double, UpperGCp1 As Double)
    'First Constructor
    CCZoneLinesType = "Interpolate based upon h/B"
    hb = _hb
    ZoneLines.Add(New CCZoneLine(0, LowerArea, LowerGCp, LowerGCp))
    ZoneLines.Add(New CCZoneLine(LowerArea, UpperArea, LowerGCp, UpperGCp))
    ZoneLines.Add(New CCZoneLine(UpperArea, Infinity, UpperGCp, UpperGCp))
    'Secondary

    hb1 = _hb1
    ZoneLines1.Add(New CCZoneLine(0, LowerArea1, LowerGCp1, LowerGCp1))
    ZoneLines1.Add(New CCZoneLine(LowerArea1, UpperArea1, LowerGCp1, UpperGCp1))
    ZoneLines1.Add(New CCZoneLine(UpperArea1, Infinity, UpperGCp1, UpperGCp1))
  End Sub
  ''' <summary>
  ''' Takes both ends of every segment in both tables, then sorts them, drops the 0 and MaxValue
  ''' ends, and removes duplicates. Distinct keeps the first-seen order, so the result stays sorted.
  ''' For example, ends 0, 10, 10, 100, 100 and MaxValue give 10 and 100.
  ''' </summary>
  Function Unique_Areas() As List(Of Double)
    '^
    '|--- Creates Lists of All the Unique Area Boundaries
    Dim Areas As List(Of Double) = (From line In ZoneLines Select line.AreaLower).ToList
    Areas.AddRange(From line In ZoneLines Select line.AreaUpper)
    Areas.AddRange(From line In ZoneLines1 Select line.AreaLower)
    Areas.AddRange(From line In ZoneLines1 Select line.AreaUpper)
    'Remove Zero and Infinities
    Areas.Sort()
    Areas.RemoveAll(Function(x) x.In(0, Double.MaxValue))
    Return Areas.Distinct.ToList
  End Function
  ''' <summary>
  ''' Segments are half-open, lower bound included and upper excluded, so an area exactly on a
  ''' boundary is read from the higher segment.
  ''' </summary>
  Function GCp(Area As Double) As Double
    'H = Case GCp Factor Based Upon h/B
    If CCZoneLinesType = "Interpolate based upon h/B" Then
      ' The ratio is read from the global standard on every call, not fixed when the table is
      ' built.
      Dim HtOverB As Double = MainMenuGlobal.ASCE.Standard.Ht(Nothing) / MainMenuGlobal.ASCE.Standard.Building.Least_Hor_Dim()
      ' If no segment holds the area, the value stays at its default of 0.
      Dim GCpHigh As Double, GCpLow As Double
      If ZoneLines.Count > 1 AndAlso ZoneLines.Count > 1 Then
        For Each line As CCZoneLine In ZoneLines
          If Area >= line.AreaLower And Area < line.AreaUpper Then
            GCpHigh = ChartVal(line.AreaLower, Area, line.AreaUpper, line.GCpLower, line.GCpUpper)
            Exit For
          End If
        Next
        For Each line As CCZoneLine In ZoneLines1
          If Area >= line.AreaLower And Area < line.AreaUpper Then
            GCpLow = ChartVal(line.AreaLower, Area, line.AreaUpper, line.GCpLower, line.GCpUpper)
            Exit For
          End If
        Next
        ' This branch is for ZoneLines belonging to the larger ratio. With hb 2.5 and hb1 0.5, a
        ' ratio of 0.3 takes GCpLow, a ratio of 3 takes GCpHigh, and a ratio of 1.5 goes to
        ' Interpolate_LinLin between the two.
        If hb > hb1 Then
          If HtOverB < hb1 Then
            ' Assigning to the function name makes this value the return value when the function
            ' ends.
            GCp = GCpLow
          ElseIf HtOverB > hb Then
            GCp = GCpHigh
          Else
            Return Interpolate_LinLin(hb1, HtOverB, hb, GCpLow, GCpHigh, True)
          End If
        Else
          ' Mirror case, where ZoneLines belongs to the smaller ratio, so the roles of the two
          ' tables swap.
          If HtOverB < hb Then
            GCp = GCpHigh
          ElseIf HtOverB > hb1 Then
            GCp = GCpLow
          Else

            Return Interpolate_LinLin(hb, HtOverB, hb1, GCpHigh, GCpLow, True)

          End If
        End If
      Else
        ' A table with one segment or none gives 0.
        Return 0
      End If
    Else
      'H = Case must be normal (no Factor Based Upon h/B)
      If ZoneLines.Count > 1 Then
        For Each line As CCZoneLine In ZoneLines
          If Area >= line.AreaLower And Area < line.AreaUpper Then
            Return ChartVal(line.AreaLower, Area, line.AreaUpper, line.GCpLower, line.GCpUpper)
          End If
        Next
        ' Reached only when no segment holds the area, for example a negative area.
        Return 0
      Else
        Return 0
      End If

    End If
  End Function

End Class
''' <summary>
''' One straight piece of a GCp-versus-area chart, running between two area bounds and two GCp
''' values.
''' </summary>
<Serializable> Public Class CCZoneLine
  ReadOnly _AreaLower, _AreaUpper, _GCpLower, _GCpUpper As Double
  ''' <summary>
  ''' For each value, a delegate is used when one was given and the stored double otherwise. The
  ''' delegate constructor leaves the doubles at 0, so a Nothing delegate there reads as 0.
  ''' </summary>
  Public ReadOnly Property AreaLower As Double
    Get
      'This Statement allows the feature of Older Internal Property
      '^                                -- _AreaLower, __GCpUpper...etc
      'While allowing new feature of Internal Property through GetDouble Function
      '^                               -- Delegate_AreaLower()...etc
      If Delegate_AreaLower Is Nothing Then Return _AreaLower Else Return Delegate_AreaLower()
    End Get
  End Property
  Public ReadOnly Property AreaUpper As Double
    Get
      If Delegate_AreaUpper Is Nothing Then Return _AreaUpper Else Return Delegate_AreaUpper()
    End Get
  End Property
  Public ReadOnly Property GCpLower As Double
    Get
      If Delegate_GCpLower Is Nothing Then Return _GCpLower Else Return Delegate_GCpLower()
    End Get
  End Property
  Public ReadOnly Property GCpUpper As Double
    Get
      If Delegate_GCpUpper Is Nothing Then Return _GCpUpper Else Return Delegate_GCpUpper()
    End Get
  End Property
  ReadOnly Delegate_AreaLower, Delegate_AreaUpper, Delegate_GCpLower, Delegate_GCpUpper As GetDouble
  Sub New(_AreaLower As Double, _AreaUpper As Double, _GCpLower As Double, _GCpUpper As Double)
    Me._AreaLower = _AreaLower
    Me._AreaUpper = _AreaUpper
    Me._GCpLower = _GCpLower
    Me._GCpUpper = _GCpUpper
  End Sub
  Sub New(_AreaLower As GetDouble, _AreaUpper As GetDouble, _GCpLower As GetDouble, _GCpUpper As GetDouble)
    'Delegate Constructor
    Delegate_AreaLower = _AreaLower
    Delegate_AreaUpper = _AreaUpper
    Delegate_GCpLower = _GCpLower
    Delegate_GCpUpper = _GCpUpper
  End Sub
End Class
