' Computes main wind-force-resisting-system pressure coefficients and design pressures on a
' building for one wind direction, and turns them into report tables, check-output entries and 3D
' wind elements. Generate_Output is the entry point: it clears the cached building, sends domed
' roofs to Generate_Output_Domed, and otherwise writes the header entries, then the wall table
' from Generate_Output_Wall (which loops over elevations and calls Pwall) and the roof table from
' Generate_Output_Roof (which picks Cp_Roof_ParRidge, Cp_Roof_NormRidge or Cp_Roof_LShaped). Roof
' coefficients come from hard-coded tables, read by linear interpolation on h/L or through
' DoubleInterpolation, and the largest suction is scaled by ReductionForRoofArea. RoofAreaManual
' must be set before any of those coefficient calls. The row lists, Elevations and windElems are
' instance state shared by the output methods, while velocity pressures, gust factor and internal
' pressure come from the shared ASCE.Standard object.
Imports ZalsaDex
Imports ZalsaDex.Ref

<Serializable> Public Class ClsMWFRSCh27Pt1
    Implements IMWFRSCh27Pt1

#Region "Declarations"
    Private _Description As String
    ''' <summary>
    ''' The output helpers read B, L and h as feet. The thresholds in ReductionForRoofArea read
    ''' RoofAreaManual as square feet. Generate_Output and Generate_Output_Domed overwrite
    ''' RoofAreaManual with the panel or roof-type area before any coefficient is built.
    ''' </summary>
    Private _Roof_Slope, _B_NormWind, _L_ParWind, _H_Meanht, _RoofAreaManual As Double
    Private _Wind_Direction As String
    ''' <summary>
    ''' The dome and arch helpers exist from construction, so Determine_Roof_Cp_NormRidge and
    ''' Determine_Roof_Cp_ParRidge can call them for any roof type without a null check.
    ''' Constructors that receive a configured helper replace the default.
    ''' </summary>
    Private _MWFRSDomed As New ClsMWFRSDomed
    Private _MWFRSArched As New ClsMWFRSArched

    ''' <summary>
    ''' Backing store for the wall-table elevations. Read it through Elev_List, whose getter can add
    ''' an entry to this same list and re-sort it in place.
    ''' </summary>
    Private _Elev_List As New List(Of Double)
    ''' <summary>
    ''' Holds the panel set handed to Generate_Output. The wall, roof and L-shaped builders read it
    ''' from here, apart from Determine_Roof_Cp_ParRidge, whose parameter of the same name shadows
    ''' it.
    ''' </summary>
    Private Panels As New ClsPanel_Collection
    ''' <summary>
    ''' Created once with the instance and never cleared in this class. Wall and roof elements from
    ''' every Generate_Output call on the same instance gather here before being added to the model.
    ''' </summary>
    Private windElems As New ClsWindElementCollection
    ''' <summary>
    ''' Nothing means "not resolved yet": the Building getter then fetches the active building.
    ''' Generate_Output sets it back to Nothing so each run picks up the current building.
    ''' </summary>
    Private _Building As ClsBuilding
#End Region

#Region "Properties"
    Protected Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Protected Property Roof_Slope As Double
        Get
            Return _Roof_Slope
        End Get
        Set(value As Double)
            _Roof_Slope = value
        End Set
    End Property
    Protected Property B_NormWind As Double
        Get
            Return _B_NormWind
        End Get
        Set(value As Double)
            _B_NormWind = value
        End Set
    End Property
    Protected Property L_ParWind As Double
        Get
            Return _L_ParWind
        End Get
        Set(value As Double)
            _L_ParWind = value
        End Set
    End Property
    Protected Property H_Meanht As Double
        Get
            Return _H_Meanht
        End Get
        Set(value As Double)
            _H_Meanht = value
        End Set
    End Property
    Protected Property RoofAreaManual As Double
        Get
            Return _RoofAreaManual
        End Get
        Set(value As Double)
            _RoofAreaManual = value
        End Set
    End Property
    Public Property Wind_Direction As String
        Get
            Return _Wind_Direction
        End Get
        Set(value As String)
            _Wind_Direction = value
        End Set
    End Property
    Protected Property MWFRSDomed As ClsMWFRSDomed
        Get
            Return _MWFRSDomed
        End Get
        Set(value As ClsMWFRSDomed)
            _MWFRSDomed = value
        End Set
    End Property
    Protected Property MWFRSArched As ClsMWFRSArched
        Get
            Return _MWFRSArched
        End Get
        Set(value As ClsMWFRSArched)
            _MWFRSArched = value
        End Set
    End Property

    Protected ReadOnly Property Parapet As ClsParapet
        Get
            ' Uses a null-conditional read, so this yields Nothing when no building can be
            ' resolved. Callers such as Pwall and the parapet helpers then read members of the
            ' result directly.
            Return Building?.Parapet
        End Get
    End Property

    Protected Property Elev_List As List(Of Double)
        Get
            ' result is the same list object as _Elev_List, not a copy. The elevation added below
            ' and the descending sort therefore persist in the stored list.
            Dim result As List(Of Double) = _Elev_List
            ' With the base MeetsElevatedCriteria always False, any elevated roof type adds its
            ' Helev here. List_Add_Unique_Object keeps the value from appearing twice when the
            ' getter runs repeatedly.
            If ASCE.Standard.Building.CurrentRoofType.IsElevated AndAlso Not MeetsElevatedCriteria() Then
                ValretroFunctions.List_Add_Unique_Object(result, CDbl(ASCE.Standard.Building.CurrentRoofType.Helev))
            End If
            ' Descending order puts the highest elevation first. Generate_Output_Wall depends on
            ' this: row i spans from Elevations(i) down to Elevations(i + 1), and the first row is
            ' treated as the top of the windward wall.
            ValretroFunctions.List_Sort_Descending(result)
            Return result
        End Get
        Set(value As List(Of Double))
            _Elev_List = value
        End Set
    End Property

    Protected Property Building As ClsBuilding
        Get
            ' The active building is fetched lazily and then cached. Any constructor that assigns
            ' Building stops this lookup until _Building is cleared again.
            If _Building Is Nothing Then
                _Building = ASCE?.Standard?.ActiveBuilding
            End If
            Return _Building
        End Get
        Set(value As ClsBuilding)
            _Building = value
        End Set
    End Property
#End Region

#Region "New [ Overloads ]"
    ''' <summary>
    ''' Leaves every input at its default of zero or Nothing. Building then resolves lazily from the
    ''' active building, and the numeric inputs must be supplied through the copy constructor or a
    ''' derived class before coefficients are meaningful.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a stand-alone instance with a fresh building of the given roof type. The roof-type
    ''' string drives every Select Case on Building.RoofType below, for example "Arched" or "Domed"
    ''' versus the default table-based branch.
    ''' </summary>
    Public Sub New(H As Double, B As Double, L As Double,
                   Slope As Double, _RoofArea As Double,
                   _RoofType As String, _Wind_Direction As String)
        H_Meanht = H
        B_NormWind = B
        L_ParWind = L
        Roof_Slope = Slope
        RoofAreaManual = _RoofArea
        Wind_Direction = _Wind_Direction

        Building = New ClsBuilding With {.RoofType = _RoofType}
    End Sub
    ''' <summary>
    ''' The dome helper receives the geometry, and RoofType "Domed" routes Generate_Output to
    ''' Generate_Output_Domed and routes both Cp dispatchers to the dome load cases. The H, B and L
    ''' fields stay at zero here.
    ''' </summary>
    Public Sub New(Dome_Ht As Double, Dia As Double, Cyl_Ht As Double,
                   Optional _Include_Cylinder As Boolean = True)
        MWFRSDomed = New ClsMWFRSDomed(Dome_Ht:=Dome_Ht, Dia:=Dia, Cyl_Ht:=Cyl_Ht, _Include_Cylinder:=_Include_Cylinder)
        Building = New ClsBuilding With {.RoofType = "Domed"}
    End Sub
    ''' <summary>
    ''' Sets up an arched roof. Determine_Roof_Cp_NormRidge then reads its windward, center and
    ''' leeward coefficients from the arch helper instead of the tables.
    ''' </summary>
    Public Sub New(_r As Double, _Roof_on_Elevated_Struc As Boolean)
        MWFRSArched = New ClsMWFRSArched(_r:=_r, _Roof_on_Elevated_Struc:=_Roof_on_Elevated_Struc)
        Building = New ClsBuilding With {.RoofType = "Arched"}
    End Sub
    ''' <summary>
    ''' Copies a full state in one call. A Nothing dome or arch argument keeps the default helper
    ''' created by the field initializers, so later dome or arch lookups still have an object to
    ''' call.
    ''' </summary>
    Public Sub New(_Description As String, _Roof_Slope As Double,
                   _B_NormWind As Double, _L_ParWind As Double, _h_Meanht As Double,
                   _Roof_Area As Double,
                   _Wind_Direction As String, _Building As ClsBuilding,
                   _Elev_List As List(Of Double),
                   _MWFRSFigDomed As ClsMWFRSDomed,
                   _MWFRSFigArched As ClsMWFRSArched)
        Description = _Description
        Roof_Slope = _Roof_Slope
        B_NormWind = _B_NormWind
        L_ParWind = _L_ParWind
        H_Meanht = _h_Meanht
        RoofAreaManual = _Roof_Area
        Wind_Direction = _Wind_Direction
        Building = _Building
        ' Goes through the setter, which stores the caller's list reference without copying it.
        ' Later Elev_List reads will sort, and may extend, that same list.
        Elev_List = _Elev_List

        If Not _MWFRSFigDomed Is Nothing Then
            MWFRSDomed = _MWFRSFigDomed
        End If
        If Not _MWFRSFigArched Is Nothing Then
            MWFRSArched = _MWFRSFigArched
        End If
    End Sub
#End Region

#Region "Functions formerly located in Fig27_4_1"

    ''' <summary>
    ''' Returns the parallel-to-ridge Cp range at a given distance from the windward edge. For h/L
    ''' of 0.5 or less it reads the h/L ≤ 0.5 table, for 1.0 or more the h/L ≥ 1.0 table, and in
    ''' between it interpolates the min and max of the two tables linearly on h/L.
    ''' </summary>
    Public Function Cp_Roof_ParRidge(Distance As Double) As ClsCpRange Implements IMWFRSCh27Pt1.Cp_Roof_ParRidge
        Dim val As Double = HL()

        If val <= 0.5 Then
            Return Cp_Roof_ParRidge_HL05.Cp(Distance)
        ElseIf val >= 1.0 Then
            Return Cp_Roof_ParRidge_HL10.Cp(Distance)
        Else
            ' Example: with h/L = 0.75 at distance 0, the two table minima are -0.9 and -1.3 × R.
            ' With R = 1 this gives -1.1. The maxima are both -0.18, so the max stays -0.18.
            Dim min As Double =
ValretroFunctions.Interpolate_LinLin(0.5, HL, 1.0,
Cp_Roof_ParRidge_HL05.Cp(Distance).Min, Cp_Roof_ParRidge_HL10.Cp(Distance).Min, False)
            Dim maxval As Double =
ValretroFunctions.Interpolate_LinLin(0.5, HL, 1.0,
Cp_Roof_ParRidge_HL05.Cp(Distance).Max, Cp_Roof_ParRidge_HL10.Cp(Distance).Max, False)
            ' The interpolated range is rebuilt with the distance as its own lower limit and is
            ' marked not reduction-applicable. The reduction already sits inside the h/L ≥ 1.0
            ' value that was interpolated.
            Return New ClsCpRange(_Min:=min, _Max:=maxval, _LowerComparision:="=", _LowerLimit:=Distance, _LowerDescription:=Distance.ToString_LenBig, _ReductionFactorApplicable:=False)
        End If
    End Function
    ''' <summary>
    ''' Collection form of the same rule, used by Determine_Roof_Cp_ParRidge. Below 0.5 or above 1.0
    ''' the matching table is returned as is. Otherwise a new collection is built that keeps the
    ''' breakpoints, comparison and labels of the h/L ≤ 0.5 table.
    ''' </summary>
    Public Function Cp_Roof_ParRidge_Col() As ClsCpRange_Collection
        Dim val As Double = HL()

        If val <= 0.5 Then
            Return Cp_Roof_ParRidge_HL05
        ElseIf val >= 1.0 Then
            Return Cp_Roof_ParRidge_HL10
        Else
            Dim _new As New ClsCpRange_Collection
            Dim HL05 As ClsCpRange_Collection = Cp_Roof_ParRidge_HL05
            Dim HL10 As ClsCpRange_Collection = Cp_Roof_ParRidge_HL10
            ' The h/L ≥ 1.0 table is looked up at the h/L ≤ 0.5 table's lower limits. With h = 30
            ' those are 0, 15, 30 and 60, so the result always has the four zones of the h/L ≤ 0.5
            ' table.
            For Each rng As ClsCpRange In HL05
                Dim min As Double = ValretroFunctions.Interpolate_LinLin(0.5, HL, 1.0, HL05.Cp(rng.LowerLimit).Min, HL10.Cp(rng.LowerLimit).Min, False)
                Dim maxval As Double = ValretroFunctions.Interpolate_LinLin(0.5, HL, 1.0, HL05.Cp(rng.LowerLimit).Max, HL10.Cp(rng.LowerLimit).Max, False)
                _new.Add(_Min:=min, _Max:=maxval, _LowerComparision:=rng.LowerComparision, _LowerLimit:=rng.LowerLimit, _LowerDescription:=rng.LowerDescription, _ReductionFactorApplicable:=False)
            Next
            Return _new
        End If
    End Function
#End Region

#Region "ReductionForRoofArea"

#Region "Functions"
    ''' <summary>
    ''' Reduction Factor for roofarea as per figure 27.4-1
    ''' </summary>
    ''' <returns>Reduction factor R1for roof area</returns>
    Protected Function ReductionForRoofArea(EffectiveWindDirection As String) As Double
        ' Decides whether the roof-area reduction applies. Normal-to-ridge or normal-to-eave
        ' directions qualify only when the slope is at most 15 and h/L exceeds 0.5. Either
        ' parallel-to-ridge label qualifies whenever h/L exceeds 0.5. Any other direction string
        ' gets 1.0.
        Dim ValidReductionApplies As Boolean = False
        Select Case EffectiveWindDirection
            Case "Normal to Ridge", "Normal to Eave"
                If Building.CurrentRoofType.SlopeValue <= 15 Then
                    If HL() > 0.5 Then
                        ValidReductionApplies = True
                    End If
                Else
                    ValidReductionApplies = False
                End If
            Case "Parallel to Ridge", "Parallel to Ridge -X"
                If HL() > 0.5 Then
                    ValidReductionApplies = True
                End If
        End Select
        If ValidReductionApplies = True Then
            ' Piecewise linear in the area: 1.0 up to 100, falling to 0.9 at 250, then to 0.8 at
            ' 1000, and held at 0.8 beyond. The two slopes meet at 0.9 when the area is 250.
            If RoofAreaManual <= 100 Then
                Return 1.0
            ElseIf RoofAreaManual >= 1000 Then
                Return 0.8
            ElseIf RoofAreaManual <= 250 Then
                ' Example: an area of 175 gives 75 × -0.000667 + 1.0 = 0.95.
                Return (RoofAreaManual - 100) * -0.0006666666666666668 + 1.0
            Else
                ' Example: an area of 500 gives 250 × -0.000133 + 0.9 ≈ 0.867. At 1000 this
                ' reaches exactly 0.8, matching the branch above.
                Return (RoofAreaManual - 250.0) * -0.00013333333333333334 + 0.9
            End If
        End If
        Return 1.0 'Return default value or value that should not be reduced further
    End Function

    ''' <summary>
    ''' Tells Generate_Output_Domed whether to print the reduction note. It is only True when h/L ≥
    ''' 1.0, and for "Normal to Ridge" it also needs the slope to be from 10 up to, but not
    ''' including, 15. Every other direction counts as reduced.
    ''' </summary>
    Protected Function ReductionUsed() As Boolean
        If HL() >= 1.0 Then
            Select Case Wind_Direction
                Case "Normal to Ridge"
                    If 10 <= Building.CurrentRoofType.SlopeValue AndAlso Building.CurrentRoofType.SlopeValue < 15 Then
                        Return True
                    Else
                        Return False
                    End If
                Case Else
                    Return True
            End Select
        End If
        Return False
    End Function
#End Region

#End Region

#Region "Cp Values"
    ''' <summary>
    ''' Rebuilt on every read because the zone limits scale with the current H_Meanht. Each tuple is
    ''' min, max, comparison, lower limit, label and reduction flag, in that order. With h = 20 the
    ''' zones start at 0, 10, 20 and 40.
    ''' </summary>
    Protected ReadOnly Property Cp_Roof_ParRidge_HL05 As ClsCpRange_Collection
        Get
            Return New ClsCpRange_Collection From {
                {-0.9, -0.18, "≥", 0, "0", False},
                {-0.9, -0.18, "≥", H_Meanht / 2, "h/2", False},
                {-0.5, -0.18, "≥", H_Meanht, "h", False},
                {-0.3, -0.18, "≥", 2 * H_Meanht, "2•h", False}}
        End Get
    End Property
    ''' <summary>
    ''' Only the first zone, from 0 to h/2, carries the area reduction: its min is -1.3 ×
    ''' ReductionForRoofArea and it is flagged True. The zone from h/2 onward stays at -0.7. Because
    ''' RoofAreaManual feeds this value, it must be set before this property is read.
    ''' </summary>
    Protected ReadOnly Property Cp_Roof_ParRidge_HL10 As ClsCpRange_Collection
        Get
            Return New ClsCpRange_Collection From {
                {-1.3 * ReductionForRoofArea("Parallel to Ridge"), -0.18, "≥", 0, "0", True},
                {-0.7, -0.18, "≥", H_Meanht / 2, "h/2", False}}
        End Get
    End Property
#End Region

#Region "DetermineRoofCpParRidge"
    ''' <summary>
    ''' Builds the roof Cp rows for one group of panels. Domed roofs get one row per panel with a
    ''' point value from the dome load case. Every other roof type expands the interpolated
    ''' parallel-to-ridge zones over each panel, using the panel's span measured from the windward
    ''' edge.
    ''' </summary>
    Protected Function Determine_Roof_Cp_ParRidge(Var As String, Desc As String, Loc As String,
                                                  Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim RoofCpCol As New ClsCp_Roof_Collection(Wind_Direction)
        Select Case Building.RoofType
            Case "Domed"
                For Each p As ClsPanel In Panels
                    Dim Cp_Dome As Double
                    Dim P_MidPt As devDept.Geometry.Point3D = p.MidPoint
                    ' The location is compared in upper case, so "b" and "B" both select load case
                    ' B, which uses both the Y and Z of the panel midpoint. Any other value falls
                    ' to load case A, which uses Y only.
                    If UCase(Loc) = "B" Then               'Select Roof Quarter
                        Cp_Dome = MWFRSDomed.Cp_LoadCase_B(P_MidPt.Y, P_MidPt.Z)
                    Else                                                    'If Style = "A" Then Use Load Case A
                        Cp_Dome = MWFRSDomed.Cp_LoadCase_A(P_MidPt.Y)
                    End If
                    ' Wrapping the single panel keeps each dome coefficient tied to its own panel.
                    ' A shared collection would give every panel the last value computed.
                    Dim _Panels As New ClsPanel_Collection From {p}
                    RoofCpCol.Add_Norm(Var:=Var, Description:=Desc, x0:=0, x1:=0, Cp0:=Cp_Dome, Cp01:=Cp_Dome, Panels:=_Panels)
                Next
            Case Else
                For Each Panel As ClsPanel In Panels
                    ' The centroid distance and the panel start and end, all measured from the
                    ' windward edge for the current direction, let Generate_CpCol pick the zones
                    ' each panel overlaps.
                    Dim Distance As Double = Building.CurrentRoofType.Dist_Windward_Edge_To_Centroid(Wind_Direction, Panel)
                    Dim x1 As Double = Panel.StartRelativeWindwardEdge(Distance, Wind_Direction)
                    Dim x2 As Double = Panel.EndRelativeWindwardEdge(Distance, Wind_Direction)
                    RoofCpCol.AddRange(Cp_Roof_ParRidge_Col.Generate_CpCol(Var, Desc, Loc, Panel, Wind_Direction, x1, x2, Distance))
                Next
        End Select
        Return RoofCpCol
    End Function

    ''' <summary>
    ''' The current roof type decides how the parallel-to-ridge rows are assembled. It receives this
    ''' class's parallel, normal and windward-wall coefficient routines as delegates and calls back
    ''' into them. The resulting collection is marked to use parallel-ridge criteria.
    ''' </summary>
    Protected Function Cp_Roof_ParRidge(Optional IsFloor As Boolean = False) As ClsCp_Roof_Collection
        Dim o As New ClsCp_Roof_Collection(Wind_Direction) With {.UseParRidgeCriteria = True}
        o.AddRange(Building.CurrentRoofType.Cp_Roof_ParRidge(
            Wind_Direction, AddressOf Determine_Roof_Cp_ParRidge, AddressOf Determine_Roof_Cp_NormRidge, AddressOf Cp_Wall_Windward, IsFloor))
        Return o
    End Function
#End Region

#Region "NormRidge"
#Region "Windward"
    Protected Function Cp_Roof_NormRidge_Windward_Max(Slope As Double) As Double
        Dim dia(5) As Double, von(9) As Double, cp(5, 9) As Double
        ' Column headers are roof slopes in degrees. Row headers, in dia, are h/L values.
        ' DoubleInterpolation uses index 1 onward, so index 0 of each array is never read.
        von(1) = 10 : von(2) = 15 : von(3) = 20 : von(4) = 25 : von(5) = 30 : von(6) = 35 : von(7) = 45 : von(8) = 60 : von(9) = 90
        dia(1) = 0.0 : cp(1, 1) = -0.7 : cp(1, 2) = -0.5 : cp(1, 3) = -0.3 : cp(1, 4) = -0.2 : cp(1, 5) = -0.2 : cp(1, 6) = 0 : cp(1, 7) = 0 : cp(1, 8) = 0 : cp(1, 9) = 0
        dia(2) = 0.25 : cp(2, 1) = -0.7 : cp(2, 2) = -0.5 : cp(2, 3) = -0.3 : cp(2, 4) = -0.2 : cp(2, 5) = -0.2 : cp(2, 6) = 0.0 : cp(2, 7) = 0 : cp(2, 8) = 0 : cp(2, 9) = 0
        dia(3) = 0.5 : cp(3, 1) = -0.9 : cp(3, 2) = -0.7 : cp(3, 3) = -0.4 : cp(3, 4) = -0.3 : cp(3, 5) = -0.2 : cp(3, 6) = -0.2 : cp(3, 7) = 0 : cp(3, 8) = 0 : cp(3, 9) = 0
        dia(4) = 1.0 : cp(4, 1) = -1.3 : cp(4, 2) = -1.0 : cp(4, 3) = -0.7 : cp(4, 4) = -0.5 : cp(4, 5) = -0.3 : cp(4, 6) = -0.2 : cp(4, 7) = 0 : cp(4, 8) = 0 : cp(4, 9) = 0
        ' The last row repeats the h/L = 1.0 row, so any h/L above 1.0 interpolates between
        ' identical values and returns the h/L = 1.0 coefficients.
        dia(5) = 990000 : cp(5, 1) = -1.3 : cp(5, 2) = -1.0 : cp(5, 3) = -0.7 : cp(5, 4) = -0.5 : cp(5, 5) = -0.3 : cp(5, 6) = -0.2 : cp(5, 7) = 0 : cp(5, 8) = 0 : cp(5, 9) = 0
        ' Clamping just below 90 keeps the column search inside the table, since a slope of
        ' exactly 90 or more has no upper column to pair with.
        If Slope >= 90 Then Slope = 89.0
        ' Slopes under 10 return 0. Below 10 degrees, Cp_Roof_NormRidge uses the parallel-to-ridge
        ' tables instead.
        If Slope >= 10 Then Return DoubleInterpolation(HL(), Slope, dia, von, cp) Else Return 0.0
    End Function
    ''' <summary>
    ''' Windward minimum, or least suction, coefficients. This table adds an 80-degree column, so it
    ''' has ten slope columns, and its values run from -0.18 up to positive pressures as the slope
    ''' grows.
    ''' </summary>
    Protected Function Cp_Roof_NormRidge_Windward_Min(Slope As Double) As Double
        Dim dia(5) As Double, von(10) As Double, cp(5, 10) As Double
        von(1) = 10 : von(2) = 15 : von(3) = 20 : von(4) = 25 : von(5) = 30 : von(6) = 35 : von(7) = 45 : von(8) = 60 : von(9) = 80 : von(10) = 90
        dia(1) = 0.0 : cp(1, 1) = -0.18 : cp(1, 2) = 0 : cp(1, 3) = 0.2 : cp(1, 4) = 0.3 : cp(1, 5) = 0.3 : cp(1, 6) = 0.4 : cp(1, 7) = 0.4 : cp(1, 8) = 0.6 : cp(1, 9) = 0.8 : cp(1, 10) = 0.9
        dia(2) = 0.25 : cp(2, 1) = -0.18 : cp(2, 2) = 0 : cp(2, 3) = 0.2 : cp(2, 4) = 0.3 : cp(2, 5) = 0.3 : cp(2, 6) = 0.4 : cp(2, 7) = 0.4 : cp(2, 8) = 0.6 : cp(2, 9) = 0.8 : cp(2, 10) = 0.9
        dia(3) = 0.5 : cp(3, 1) = -0.18 : cp(3, 2) = -0.18 : cp(3, 3) = 0 : cp(3, 4) = 0.2 : cp(3, 5) = 0.2 : cp(3, 6) = 0.3 : cp(3, 7) = 0.4 : cp(3, 8) = 0.6 : cp(3, 9) = 0.8 : cp(3, 10) = 0.9
        dia(4) = 1.0 : cp(4, 1) = -0.18 : cp(4, 2) = -0.18 : cp(4, 3) = -0.18 : cp(4, 4) = 0 : cp(4, 5) = 0.2 : cp(4, 6) = 0.2 : cp(4, 7) = 0.3 : cp(4, 8) = 0.6 : cp(4, 9) = 0.8 : cp(4, 10) = 0.9
        dia(5) = 990000 : cp(5, 1) = -0.18 : cp(5, 2) = -0.18 : cp(5, 3) = -0.18 : cp(5, 4) = 0 : cp(5, 5) = 0.2 : cp(5, 6) = 0.2 : cp(5, 7) = 0.3 : cp(5, 8) = 0.6 : cp(5, 9) = 0.8 : cp(5, 10) = 0.9
        If Slope >= 90 Then Slope = 89.0
        If Slope >= 10 Then Return DoubleInterpolation(HL(), Slope, dia, von, cp) Else Return 0.0
    End Function
#End Region

#Region "Leeward"
    ''' <summary>
    ''' Leeward coefficient for normal-to-ridge wind. It reads the Roof_Slope property, not a
    ''' parameter, so callers such as Cp_Roof_LShaped get the main roof slope regardless of the
    ''' slope they passed to the windward functions.
    ''' </summary>
    Protected Function Cp_Roof_NormRidge_Leeward() As Double
        Dim dia(5) As Double, von(9) As Double, cp(5, 9) As Double
        von(1) = 10 : von(2) = 15 : von(3) = 20 : von(4) = 90
        dia(1) = 0.0 : cp(1, 1) = -0.3 : cp(1, 2) = -0.5 : cp(1, 3) = -0.6 : cp(1, 4) = -0.6
        dia(2) = 0.25 : cp(2, 1) = -0.3 : cp(2, 2) = -0.5 : cp(2, 3) = -0.6 : cp(2, 4) = -0.6
        dia(3) = 0.5 : cp(3, 1) = -0.5 : cp(3, 2) = -0.5 : cp(3, 3) = -0.6 : cp(3, 4) = -0.6
        dia(4) = 1.0 : cp(4, 1) = -0.7 : cp(4, 2) = -0.6 : cp(4, 3) = -0.6 : cp(4, 4) = -0.6
        dia(5) = 990000 : cp(5, 1) = -0.7 : cp(5, 2) = -0.6 : cp(5, 3) = -0.6 : cp(5, 4) = -0.6
        ' The clamp assigns through the Roof_Slope setter, so a stored slope of 90 or more remains
        ' 89 afterwards.
        If Roof_Slope >= 90 Then Roof_Slope = 89.0
        ' Only the first four slope columns are filled (10, 15, 20, 90). Any slope from 20 to 89
        ' therefore interpolates between two equal values and returns the 20-degree coefficient.
        If Roof_Slope >= 10 Then Return DoubleInterpolation(Math.Max(0, HL()), Roof_Slope, dia, von, cp) Else Return 0
    End Function
#End Region

#Region "Overall"
    ''' <summary>
    ''' Single dispatcher handed out as a delegate to the roof types. The meaning of RoofLocation
    ''' depends on the roof: quarter names for arched roofs, load-case names for domes, and
    ''' WindwardMax, WindwardMin or Leeward for the table-based roofs. An unrecognised location
    ''' yields 0.
    ''' </summary>
    Protected Function Determine_Roof_Cp_NormRidge(RoofLocation As String, Slope As Double, Optional Dome_Y As Double = 0, Optional Dome_Z As Double = 0) As Double
        Dim cp As Double
        Select Case Building.RoofType
            Case "Arched"
                Select Case RoofLocation
                    Case "Windward Quarter"
                        ' The arch windward value is asked for with Nothing as its argument. Only
                        ' the arch helper, not this class, decides what that argument affects.
                        cp = MWFRSArched.Cp_Windward(Nothing)
                    Case "Leeward Quarter"
                        cp = MWFRSArched.Cp_Leeward
                    Case "Center Half"
                        cp = MWFRSArched.Cp_Center
                    Case Else
                        cp = 0
                End Select
            Case "Domed"
                Select Case RoofLocation
                    Case "Load Case A"
                        cp = MWFRSDomed.Cp_LoadCase_A(Dome_Y)
                    Case "Load Case B"
                        cp = MWFRSDomed.Cp_LoadCase_B(Dome_Y, Dome_Z)
                    Case Else
                        cp = 0
                End Select
            Case Else
                Select Case RoofLocation
                    Case "WindwardMax"
                        cp = Cp_Roof_NormRidge_Windward_Max(Slope)
                    Case "WindwardMin"
                        cp = Cp_Roof_NormRidge_Windward_Min(Slope)
                    Case "Leeward"
                        cp = Cp_Roof_NormRidge_Leeward()
                    Case Else
                        cp = 0
                End Select
        End Select
        Return cp
    End Function
    ''' <summary>
    ''' Arched, domed and L-shaped roofs, and any roof sloped at least 10 degrees within a 0.01
    ''' tolerance, are handed to the roof type with the normal-ridge delegates. Flatter roofs reuse
    ''' the parallel-to-ridge result.
    ''' </summary>
    Protected Function Cp_Roof_NormRidge() As ClsCp_Roof_Collection
        Dim o As New ClsCp_Roof_Collection(Wind_Direction)
        If Building.RoofType.In("Arched", "Domed", "L Shaped") OrElse Roof_Slope.IsGreaterThanOrEqual(10, 0.01) Then
            o.UseParRidgeCriteria = False
            o.AddRange(Building.CurrentRoofType.Cp_Roof_NormRidge(
                Wind_Direction, AddressOf Determine_Roof_Cp_NormRidge, AddressOf Determine_Roof_Cp_ParRidge, AddressOf Cp_Wall_Windward))
        Else
            ' The fresh collection is discarded and replaced by the parallel-to-ridge one, which
            ' keeps UseParRidgeCriteria True.
            o = Cp_Roof_ParRidge()
            o.UseParRidgeCriteria = True
        End If
        Return o
    End Function
#End Region

#End Region

#Region "Walls"
    ''' <summary>
    ''' Fixed windward and side wall coefficients, 0.8 and -0.7. They do not depend on geometry.
    ''' </summary>
    Protected Function Cp_Wall_Windward() As Parameter
        Return New Parameter(0.8, Html.Subscript("Cp", "WW"), "Windward Wall Coefficient", PublicUnits.Unit.None.Places3)
    End Function
    Protected Function Cp_Wall_Side() As Parameter
        Return New Parameter(-0.7, Html.Subscript("Cp", "SW"), "Side Wall Coefficient", PublicUnits.Unit.None.Places3)
    End Function
    ''' <summary>
    ''' Leeward wall coefficient from L/B: -0.5 up to 1, -0.3 at 2, -0.2 from 4, and linear between.
    ''' Example: L/B = 1.5 gives -0.4, and L/B = 3 gives -0.25.
    ''' </summary>
    Protected Function Cp_Wall_Leeward() As Parameter
        Dim LB As Double = L_ParWind / B_NormWind
        Dim val As Double
        If LB <= 1 Then
            val = -0.5
        ElseIf LB >= 4 Then
            val = -0.2
        ElseIf LB.IsEqual(2, 0.01) Then
            val = -0.3
        ElseIf LB < 2 And LB > 1 Then
            val = ValretroFunctions.Interpolate_LinLin(1, LB, 2, -0.5, -0.3, True)
        ElseIf LB < 4 And LB > 2 Then
            val = ValretroFunctions.Interpolate_LinLin(2, LB, 4, -0.3, -0.2, True)
        End If
        Return New Parameter(val, Html.Subscript("Cp", "LW"), "Leeward Wall Coefficient", PublicUnits.Unit.None.Places3)
    End Function
#End Region

#Region "L Shaped"
    ''' <summary>
    ''' Roof and overhang coefficients for an L-shaped building, where each wing has its own slope
    ''' and roof type. For each of the four wind directions, a wing sloped 10 degrees or more uses
    ''' the normal-ridge windward and leeward coefficients, and other surfaces use
    ''' Determine_Roof_Cp_ParRidge. The strings "1" to "12" are passed through to the collection as
    ''' location tags.
    ''' </summary>
    Protected Function Cp_Roof_LShaped(Wind_Direction As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim CpWW_Max, CpWW_Min, CpLW As Double
        ' Replaces the cached building with the global one. The L-shaped data read below, and
        ' later Building reads, then refer to that object.
        Building = ASCE.Building
        Dim CpCol As New ClsCp_Roof_Collection(Wind_Direction)
        ' Panels are picked by their tag strings. Roof faces, top overhangs and end overhangs are
        ' fetched once and reused across the direction branches below.
        Dim Panels_OH_Top_PosY As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")
        Dim Panels_OH_Top_NegY As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")
        Dim Panels_OH_Top_PosX As ClsPanel_Collection = Panels.Find_Panels("OH_+X")
        Dim Panels_OH_Top_NegX As ClsPanel_Collection = Panels.Find_Panels("OH_-X")
        Dim Panels_OH_End1_NegX As ClsPanel_Collection = Panels.Find_Panels("OH_END1_-X")
        Dim Panels_OH_End1_NegY As ClsPanel_Collection = Panels.Find_Panels("OH_END1_-Y")
        Dim Panels_OH_End1_PosY As ClsPanel_Collection = Panels.Find_Panels("OH_END1_+Y")
        Dim Panels_OH_End2_NegX As ClsPanel_Collection = Panels.Find_Panels("OH_END2_-X")
        Dim Panels_OH_End2_PosX As ClsPanel_Collection = Panels.Find_Panels("OH_END2_+X")
        Dim AllOH As ClsOverhang = Building.Overhangs.Walls
        Dim OH_End1 As ClsOverhang = Building.Overhangs.End1_NegY
        Dim OH_End2 As ClsOverhang = Building.Overhangs.End2_NegX

        Dim Panels_Roof_NegY As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y")
        Dim Panels_Roof_PosY As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y")
        Dim Panels_Roof_PosX As ClsPanel_Collection = Panels.Find_Panels("Roof_+X")
        Dim Panels_Roof_NegX As ClsPanel_Collection = Panels.Find_Panels("Roof_-X")

        Dim Panels_Roof_End1 As ClsPanel_Collection = Panels.Find_Panels("RoofLocations.End1")
        Dim Panels_Roof_End2 As ClsPanel_Collection = Panels.Find_Panels("RoofLocations.End2")

        ' Set before the branches run. Both Add_Norm rows and Determine_Roof_Cp_ParRidge rows end
        ' up in this one collection, marked with parallel-ridge criteria.
        CpCol.UseParRidgeCriteria = True

        'limited to selected wind direction.
        With Building.LShaped

            Select Case Wind_Direction
                Case "Wind Dir +X"                ' LShaped
                    ' The wing whose faces are -X and +X uses Slope2. At 10 degrees or more, its
                    ' -X faces are windward and its +X faces are leeward for this direction.
                    If .Slope2 >= 10 Then
                        CpWW_Max = Cp_Roof_NormRidge_Windward_Max(.Slope2)
                        CpWW_Min = Cp_Roof_NormRidge_Windward_Min(.Slope2)
                        CpLW = Cp_Roof_NormRidge_Leeward()
                        CpCol.Add_Norm("Roof", "Roof Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_Roof_NegX, Nothing, "11")
                        CpCol.Add_Norm("Roof", "Roof Leeward", 0, 0, CpLW, CpLW, Panels_Roof_PosX, Nothing, "10")
                        If .Overhang_End2.OverhangType <> "None" Then
                            'Overhang Walls
                            CpCol.Add_Norm("OH_Top", "Overhang Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_Top_NegX, AllOH.GCPI(), "11")
                            CpCol.Add_Norm("OH_Top", "Overhang Leeward", 0, 0, CpLW, CpLW, Panels_OH_Top_PosX, AllOH.GCPI(), "10")
                            If .RoofType2 = "Gabled" Then
                                'Overhang Endcaps
                                CpCol.Add_Norm("OH_Top", "Overhang Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_End2_NegX, 0, "11")
                                CpCol.Add_Norm("OH_Top", "Overhang Leeward", 0, 0, CpLW, CpLW, Panels_OH_End2_PosX, 0, "10")
                            End If
                        End If
                    Else
                        ' For a flatter wing both X faces take the zoned parallel-to-ridge
                        ' coefficients. Position along the wind then comes from each panel's
                        ' distance to the windward edge.
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "11", Panels_Roof_NegX))
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "10", Panels_Roof_PosX))
                        If .Overhang_End2.OverhangType <> "None" Then
                            'Overhang
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "11", Panels_OH_Top_NegX))
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "10", Panels_OH_Top_PosX))
                            If .RoofType2 = "Hipped" Then
                                '1Fig28.1-1: Hipped Roof OH Top = -0.9
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "12", Panels_OH_End2_NegX))
                            ElseIf .RoofType2 = "Gabled" Then
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "11", Panels_OH_End2_NegX))
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "10", Panels_OH_End2_PosX))
                            End If
                        End If
                    End If
                    ' The Y-facing roof of the other wing is always zoned parallel to ridge for
                    ' X-direction wind, whatever its slope.
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "9", Panels_Roof_NegY))    'Roof
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "8", Panels_Roof_PosY))    'Roof
                    If .RoofType1 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "7", Panels_Roof_End1))
                    End If
                    If .RoofType2 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "12", Panels_Roof_End2))

                    End If

                    If .RoofType1 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "7", Panels_OH_End1_NegX), OH_End1.GCPI)
                        If .Overhang_End1.OverhangType <> "None" Then
                            'Fig28.1-1 - "OH End1 -X means FLAT"
                        End If
                    End If

                    If .Overhang_End1.OverhangType <> "None" Then
                        'Overhang Walls
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "1", Panels_OH_End1_NegY), AllOH.GCPI)
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "1", Panels_OH_End1_PosY), AllOH.GCPI)
                        'Overhang Windward
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "9", Panels_OH_Top_NegY), AllOH.GCPI)
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "8", Panels_OH_Top_PosY), AllOH.GCPI)
                        'Overhang Bottom                                                        GCpn    G*GCpn            GCpi
                        Dim Panel1 As ClsPanel_Collection = Panels_OH_End1_NegY.Clone
                        ' Works on clones so the underside rows do not move or relabel the
                        ' top-overhang panels that were already added. Mirroring and the small
                        ' downward shift place the copy under the top surface instead of on it.
                        Panel1.Flip_About_Y()
                        Panel1.Move(0, 0, -0.01)
                        Dim Panel2 As ClsPanel_Collection = Panels_OH_End1_PosY.Clone
                        Panel2.Flip_About_Y()
                        Panel2.Move(0, 0, -0.01)
                        Panel1.Chg_Desc("Overhang Bottom")
                        Panel2.Chg_Desc("Overhang Bottom")
                        ' Underside panels take a fixed coefficient of 0.8, given as both max and
                        ' min, with zero internal-pressure value and the end overhang width as
                        ' their extent.
                        CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, OH_End1.Width, 0.8, 0.8, Panel1, 0, "9")  'use GCpn for STD 7-10 fig 29.4-2? | 28.4-1
                        CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, OH_End1.Width, 0.8, 0.8, Panel2, 0, "8")  'STD 7-10 fig 29.4-2 | 28.4-1
                    End If

                    If .RoofType2 = "Hipped" Then
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH", "Overhang", "12", Panels_OH_End2_NegX), OH_End2.GCPI)    'OH handling end
                        End If
                    End If
                ' Mirror of the +X case: +X faces become windward and -X faces leeward when Slope2
                ' is 10 degrees or more.
                Case "Wind Dir -X"                ' LShaped
                    If .Slope2 >= 10 Then
                        CpWW_Max = Cp_Roof_NormRidge_Windward_Max(.Slope2)
                        CpWW_Min = Cp_Roof_NormRidge_Windward_Min(.Slope2)
                        CpLW = Cp_Roof_NormRidge_Leeward()
                        CpCol.Add_Norm("Roof", "Roof Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_Roof_PosX, Nothing, "10")
                        CpCol.Add_Norm("Roof", "Roof Leeward", 0, 0, CpLW, CpLW, Panels_Roof_NegX, Nothing, "11")
                        If .Overhang_End2.OverhangType <> "None" Then
                            'Overhang Walls
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_Top_PosX, AllOH.GCPI(), "3")
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_Top_NegX, AllOH.GCPI(), "5")
                        End If
                    Else
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "11", Panels_Roof_NegX))
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "10", Panels_Roof_PosX))
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_Top_NegX))
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_Top_PosX))
                            If .RoofType2 <> "Hipped" Then
                                If .RoofType2 = "Gabled" Then
                                    CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_End2_NegX))
                                    CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_End2_PosX))
                                End If
                            End If
                        End If
                    End If
                    If .RoofType2 = "Gabled" And .Overhang_End2.OverhangType <> "None" Then
                        CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_End2_PosX, 0, "10")
                        CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_End2_NegX, 0, "11")
                    End If

                    If .Overhang_End2.OverhangType <> "None" Then
                        ' The underside here is cloned from the +X top overhang panels and shifted
                        ' along Y by 0.1, not down by 0.01 as in the +X case.
                        Dim Panels_OH_End2_NegX_Clone = Panels_OH_Top_PosX.Clone : Panels_OH_End2_NegX_Clone.Flip_About_Y()
                        Panels_OH_End2_NegX_Clone.Move(0, -0.1, 0) : Panels_OH_End2_NegX_Clone.Chg_Desc("Overhang Bottom")
                        CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, AllOH.Width, 0.8, 0.8, Panels_OH_End2_NegX_Clone, 0, "3")     'STD 7-10 fig 29.4-2 | 28.4-1
                    End If


                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "9", Panels_Roof_NegY))
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "8", Panels_Roof_PosY))
                    If .RoofType1 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "7", Panels_Roof_End1))
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "6", Panels_OH_End1_NegY), .Overhang_End1.GCPI)  'STD 7-10 fig 29.4-2... Shows - for OH End1 on the hipped letter
                        End If
                    Else
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "6", Panels_OH_End1_NegY), OH_End1.GCPI)
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "2", Panels_OH_End1_PosY), OH_End1.GCPI)
                        End If
                    End If

                    If .RoofType2 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "12", Panels_Roof_End2))
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "4", Panels_OH_End2_NegX), OH_End2.GCPI)    'OH handling end
                        End If
                    End If


                    If .Overhang_End1.OverhangType <> "None" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "6", Panels_OH_Top_NegY), AllOH.GCPI)
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "2", Panels_OH_Top_PosY), AllOH.GCPI)
                        'Overhang End
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "1", Panels_OH_End1_NegX.Clone), OH_End1.GCPI)
                    End If
                ' The wing whose faces are ±Y uses Slope1. For -Y wind the +Y faces are windward,
                ' and the ±X wing is zoned parallel to ridge.
                Case "Wind Dir -Y"                ' LShaped
                    If .Slope1 >= 10 Then
                        CpWW_Max = Cp_Roof_NormRidge_Windward_Max(.Slope1)
                        CpWW_Min = Cp_Roof_NormRidge_Windward_Min(.Slope1)
                        CpLW = Cp_Roof_NormRidge_Leeward()
                        CpCol.Add_Norm("Roof", "Roof Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_Roof_PosY, Nothing, "8")
                        CpCol.Add_Norm("Roof", "Roof Leeward", 0, 0, CpLW, CpLW, Panels_Roof_NegY, Nothing, "9")
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_Top_PosY, AllOH.GCPI(), "8")
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_Top_NegY, AllOH.GCPI(), "9")
                            If .RoofType1 = "Gabled" Then
                                CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_End1_PosY, 0, "8")
                                CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_End1_NegY, 0, "8")
                            End If
                        End If
                    Else
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "8", Panels_Roof_PosY))
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "9", Panels_Roof_NegY))
                        If .Overhang_End1.OverhangType <> "None" Then
                            If .RoofType1 = "Hipped" Then
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_NegY), OH_End1.GCPI()) 'AKA OH_Top_Slope1
                            ElseIf .RoofType1 = "Gabled" Then
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "8", Panels_OH_End1_PosY))
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "9", Panels_OH_End1_NegY))
                            End If
                        End If
                    End If

                    ' The underside clone is always built, but it is only added when the wing's
                    ' end overhang exists.
                    Dim Panels_OH_Top_PosY_Clone As ClsPanel_Collection = Panels_OH_Top_PosY.Clone
                    Panels_OH_Top_PosY_Clone.Flip_About_Y()
                    Panels_OH_Top_PosY_Clone.Move(0, 0, -0.01)
                    Panels_OH_Top_PosY_Clone.Chg_Desc("Overhang Bottom")
                    If .Overhang_End1.OverhangType <> "None" Then
                        CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, AllOH.Width, 0.8, 0.8, Panels_OH_Top_PosY_Clone, 0, "8") 'STD 7-10 fig 29.4-2 | 28.4-1
                    End If

                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "10", Panels_Roof_PosX))
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "11", Panels_Roof_NegX))
                    If .Overhang_End2.OverhangType <> "None" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_Top_PosX), AllOH.GCPI) 'AKA OH_Top_Slope1
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_Top_NegX), AllOH.GCPI)
                    End If


                    If .RoofType2 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "12", Panels_Roof_End2))
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "12", Panels_OH_End2_NegX), OH_End2.GCPI)  'AKA OH_Top_Slope1
                        End If
                    Else
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_End2_PosX), AllOH.GCPI) 'AKA OH_Top_Slope1
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_End2_NegX), AllOH.GCPI)
                        End If
                    End If

                    If .RoofType1 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "7", Panels_Roof_End1))
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_PosY), OH_End1.GCPI)
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_NegX), OH_End1.GCPI)
                        End If
                    End If
                ' Mirror of the -Y case: the -Y faces are windward. Underside panels are cloned
                ' from the -Y top overhang and added only when the other wing has an overhang.
                Case "Wind Dir +Y"
                    If .Slope1 >= 10 Then
                        CpWW_Max = Cp_Roof_NormRidge_Windward_Max(.Slope1)
                        CpWW_Min = Cp_Roof_NormRidge_Windward_Min(.Slope1)
                        CpLW = Cp_Roof_NormRidge_Leeward()
                        CpCol.Add_Norm("Roof", "Roof Windward", 0, 0, CpWW_Max, CpWW_Min, Panels_Roof_NegY, Nothing, "9")
                        CpCol.Add_Norm("Roof", "Roof Leeward", 0, 0, CpLW, CpLW, Panels_Roof_PosY, Nothing, "8")
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_Top_NegY, AllOH.GCPI(), "9")
                            CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_Top_PosY, AllOH.GCPI(), "8")
                            If .RoofType1 = "Gabled" Then
                                CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpWW_Max, CpWW_Min, Panels_OH_End1_NegY, 0, "9")
                                CpCol.Add_Norm("OH_Top", "Overhang", 0, 0, CpLW, CpLW, Panels_OH_End1_PosY, 0, "8")
                            End If
                        End If
                    Else
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "9", Panels_Roof_NegY))
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "8", Panels_Roof_PosY))
                        If .Overhang_End1.OverhangType <> "None" Then
                            If .RoofType1 = "Hipped" Then
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_PosY), OH_End1.GCPI)
                            ElseIf .RoofType1 = "Gabled" Then
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "9", Panels_OH_End1_NegY))
                                CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "8", Panels_OH_End1_PosY))
                            End If
                        End If
                    End If
                    If .RoofType1 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "7", Panels_Roof_End1))
                        If .Overhang_End1.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_PosY), OH_End1.GCPI)
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "7", Panels_OH_End1_NegX), OH_End1.GCPI)
                        End If
                    End If
                    ' Cloned and relabelled before the overhang check. The copy is only used when
                    ' End2 has an overhang.
                    Dim Panels_OH_Bottom = Panels_OH_Top_NegY.Clone : Panels_OH_Bottom.Flip_About_Y()
                    Panels_OH_Bottom.Move(0, -0.1, 0) : Panels_OH_Bottom.Chg_Desc("Overhang Bottom")
                    If .Overhang_End2.OverhangType <> "None" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_End2_PosX), AllOH.GCPI)
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_End2_NegX), AllOH.GCPI)
                        CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, AllOH.Width, 0.8, 0.8, Panels_OH_Bottom, 0, "9") 'STD 7-10 fig 29.4-2 | 28.4-1
                        'End caps handled below because .Overhang_End2.Overhangtype =  None is a global Condition to avoid recalc of windward and leward overhang edge

                        If .RoofType2 = "Gabled" Then
                            Dim Panels_OH_End2_NegX_Clone As ClsPanel_Collection = Panels_OH_End2_NegX.Clone
                            Panels_OH_End2_NegX_Clone.Flip_About_Y() : Panels_OH_End2_NegX_Clone.Move(0, -0.1, 0)
                            Dim Panels_OH_End2_PosX_Clone As ClsPanel_Collection = Panels_OH_End2_PosX.Clone
                            Panels_OH_End2_PosX_Clone.Flip_About_Y() : Panels_OH_End2_PosX_Clone.Move(0, -0.1, 0)
                            Panels_OH_End2_NegX_Clone.Chg_Desc("Overhang Bottom")
                            Panels_OH_End2_PosX_Clone.Chg_Desc("Overhang Bottom")
                            CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, OH_End2.Width, 0.8, 0.8, Panels_OH_End2_NegX_Clone, 0, "11") 'STD 7-10 fig 29.4-2 | 28.4-1
                            CpCol.Add_Norm("OH_Bot", "Overhang Bottom", 0, OH_End2.Width, 0.8, 0.8, Panels_OH_End2_PosX_Clone, 0, "10") 'STD 7-10 fig 29.4-2 | 28.4-1
                        End If
                    End If
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "10", Panels_Roof_PosX))
                    CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "11", Panels_Roof_NegX))
                    If .Overhang_End2.OverhangType <> "None" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_Top_PosX), AllOH.GCPI) 'AKA OH_Top_Slope1
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_Top_NegX), AllOH.GCPI)
                    End If

                    If .RoofType2 = "Hipped" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "12", Panels_Roof_End2))
                        If .Overhang_End2.OverhangType <> "None" Then
                            CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "12", Panels_OH_End2_NegX), OH_End2.GCPI)  'AKA OH_Top_Slope1
                        End If
                    ' For a non-hipped second wing, these rows are added only when End2 has no
                    ' overhang. The overhang case already added the same tags in the block above.
                    ElseIf .Overhang_End2.OverhangType = "None" Then
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "10", Panels_OH_End2_PosX), AllOH.GCPI) 'AKA OH_Top_Slope1
                        CpCol.Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang", "11", Panels_OH_End2_NegX), AllOH.GCPI)
                    End If
            End Select
        End With

        Return CpCol
    End Function
#End Region

#Region "Domed"
    ''' <summary>
    ''' Summary rows for the three dome reference points, windward, center and leeward. Each row has
    ''' the same value as both coefficients and no panels, so the resulting press table is tabular
    ''' only.
    ''' </summary>
    Protected Function Generate_Cp_DomeRoof_Table() As ClsCp_Roof_Collection
        'Table 1-C: Cp values used to determine roof loads using Fig27.4-5
        Dim empty_col As New ClsPanel_Collection
        Dim CpCol As New ClsCp_Roof_Collection(Wind_Direction)

        ' The shared empty panel collection keeps these rows out of the 3D model.
        CpCol.Add_Norm(Var:="Cp_A", Description:="Cp at Roof Point A (Windward Point)", x0:=0, x1:=0, Cp0:=MWFRSDomed.Calc_Cp_A(), Cp01:=MWFRSDomed.Calc_Cp_A(), Panels:=empty_col)
        CpCol.Add_Norm(Var:="Cp_B", Description:="Cp at Roof Point B (Center Point)", x0:=0, x1:=0, Cp0:=MWFRSDomed.Calc_Cp_B(), Cp01:=MWFRSDomed.Calc_Cp_B(), Panels:=empty_col)
        CpCol.Add_Norm(Var:="Cp_C", Description:="Cp at Roof Point C (Leeward Point)", x0:=0, x1:=0, Cp0:=MWFRSDomed.Calc_Cp_C(), Cp01:=MWFRSDomed.Calc_Cp_C(), Panels:=empty_col)
        Return CpCol
    End Function
#End Region

#Region "Ratios"
    ''' <summary>
    ''' h/B ratio, with 0 when B is zero or negative so no division by zero occurs.
    ''' </summary>
    Public Function Hb() As Double
        If B_NormWind > 0 Then
            Return H_Meanht / B_NormWind
        End If
        Return 0
    End Function
    ''' <summary>
    ''' h/L ratio. It returns 0 when L is zero or negative and never goes below 0. Example: h = 30
    ''' and L = 60 give 0.5, which selects the h/L ≤ 0.5 table in the parallel-to-ridge lookups.
    ''' </summary>
    Public Function HL() As Double
        Return Math.Max(0, If(L_ParWind > 0, H_Meanht / L_ParWind, 0))
    End Function
#End Region

#Region "Wall Pressure"
    ''' <summary>
    ''' Design wall pressure at height z for one wall. Parapets use qp × GCpn. Other walls use q × G
    ''' × Cp minus qi × GCpi. Pstr overrides the output symbol, and OverrideG replaces the
    ''' standard's gust factor.
    ''' </summary>
    Public Overridable Function Pwall(MWFRSComponent As String, IsParapet As Boolean, z As Double, NegativeGCPi As Boolean,
                                      Pstr As String, OverrideG As Parameter) As Parameter
        ' Only the windward wall uses the height-dependent qz at z. Leeward and side walls use qh,
        ' so their pressures are the same at every elevation.
        Dim qRef As Parameter = If(MWFRSComponent = "Windward Wall", ASCE.Standard.Qz(False, z, False, ""), ASCE.Standard.Qh(False))
        Dim qParapet As Parameter = ASCE.Standard.Qz(False, z, False, Html.Subscript("q", "p"))
        ' Binary If returns OverrideG when it is not Nothing, and otherwise the standard's gust
        ' factor.
        Dim GustFactor As Parameter = If(OverrideG, ASCE.Standard.G("", 1))
        Dim qInternal As Parameter = If(NegativeGCPi, ASCE.Standard.Qi_neg(), ASCE.Standard.Qi_pos())
        Dim GCpiParam As Parameter = ASCE.Standard.GCpi(NegativeGCPi, False)
        Dim CpParam As Parameter
        Dim PressSymbol As String = If(Pstr, If(IsParapet, Html.Subscript("p", "p"), "p"))
        Select Case MWFRSComponent
            Case "Windward Wall"
                CpParam = If(IsParapet, Parapet.A710_Ch27Pt1_GCpn_WW(), Cp_Wall_Windward())
            Case "Leeward Wall"
                CpParam = If(IsParapet, Parapet.A710_Ch27Pt1_GCpn_LW(), Cp_Wall_Leeward())
            Case "Side Wall"
                CpParam = Cp_Wall_Side()
                ' Side-wall parapets get a Cp of zero, so their parapet pressure is 0.
                If IsParapet Then CpParam.Value = 0
            Case Else
                CpParam = New Parameter(0, "Cp", "none", PublicUnits.Unit.None.Places3)
        End Select
        If IsParapet Then
            ' The equation label follows the tornado flag, treated as False when the standard is
            ' Nothing. Only the parapet label switches here, while the non-parapet branch always
            ' uses the Chapter 27 equation.
            Dim Eqn As String = If(If(ASCE?.Standard.UseTornadoLoads, False), Ch32.ParapetEqn, Ch27.Pt1.ParapetEqn).Subscript()
            Return New Parameter(qParapet * CpParam, PressSymbol,
                                 $"{MWFRSComponent.Replace("Wall", "")}: {qParapet}•({CpParam}) {Eqn}", PublicUnits.Unit.WindPress.Psf_KPa)
        Else
            ' Example: q = 20, G = 0.85, Cp = 0.8, qi = 20 and GCpi = 0.18 give 13.6 - 3.6 = 10.0.
            ' With a negative GCpi the subtraction raises the pressure instead.
            Return New Parameter(qRef * GustFactor * CpParam - qInternal * GCpiParam, PressSymbol,
                                 $"{qRef}•{GustFactor}•{CpParam}-{qInternal}•({GCpiParam}) {Ch27.Pt1.Equation.Subscript()}", PublicUnits.Unit.WindPress.Psf_KPa)
        End If
    End Function
#End Region

#Region "DoubleInterpolation"
    ''' <summary>
    ''' Bilinear lookup in a 1-based table. lo is the row whose value lies below RowVal, or 1 when
    ''' RowVal is at or below the first row. k is the column with Col(k) ≤ ColVal &lt; Col(k+1). Two
    ''' row interpolations are then combined across columns k and k+1.
    ''' </summary>
    Protected Function DoubleInterpolation(RowVal As Double, ColVal As Double, Row() As Double, Col() As Double, Data(,) As Double) As Double
        Dim hi, lo, k As Integer
        Dim Low_Low, Low_High As Double
        ' An h/L at or below the first row uses rows 1 and 2. Both Cp tables give those rows the
        ' same value, 0 and 0.25, so the result is flat there.
        If RowVal <= Row(1) Then
            lo = 1
        Else
            For i As Integer = 1 To 19
                If RowVal > Row(i) And RowVal <= Row(i + 1) Then
                    lo = i
                    Exit For
                End If
            Next
        End If
        hi = lo + 1
        ' If no column brackets ColVal, the For loop exits with k = 10. The callers' clamp to 89
        ' keeps ColVal inside the filled columns.
        For k = 1 To 9
            If ColVal >= Col(k) And ColVal < Col(k + 1) Then
                Exit For
            End If
        Next
        ' A value within 0.01 of Col(9) is forced into the last bracket, columns 9 and 10.
        If ColVal.IsEqual(Col(9), 0.01) Then
            k = 9
        End If
        ' Example from the windward-max table with h/L = 0.75 and slope 20: lo = 3 and k = 3.
        ' Interpolating -0.4 to -0.7 gives -0.55, and -0.3 to -0.5 gives -0.4. At the 20-degree
        ' column the result is -0.55.
        Low_Low = ValretroFunctions.Interpolate_LinLin(Row(lo), RowVal, Row(hi), Data(lo, k), Data(hi, k), True)
        Low_High = ValretroFunctions.Interpolate_LinLin(Row(lo), RowVal, Row(hi), Data(lo, k + 1), Data(hi, k + 1), True)
        Return ValretroFunctions.Interpolate_LinLin(Col(k), ColVal, Col(k + 1), Low_Low, Low_High, True)
    End Function
#End Region

#Region "Outputs"

#Region "Wall"
#Region "Get Outputs Parameters"

#Region "Strongly Typed Variables - Common Parameters"
    'Pressures
    Private Function qin() As Parameter
        ' qin and qip are thin wrappers so the table loop and the check output read the standard's
        ' internal pressures through one name.
        Return ASCE.Standard.Qi_neg
    End Function
    Private Function qip() As Parameter
        Return ASCE.Standard.Qi_pos
    End Function
#End Region

#Region "Strongly Typed Variables - Limited Use Parameters"
    'Variables from ch 6
    Private Function RHt() As Units.Length
        ' The output helpers below wrap stored values in unit-aware report objects, each with a
        ' symbol, description and key. Lengths are given in feet and flagged for feet or metre
        ' display.
        Dim _RHt As New Units.Length(Me, Html.Subscript("R", "Ht"), "Ridge Height Of Roof", Nothing, ,
                                    "RHt") With {.SetDefaultValue = Units.Length.From.Feet(Building.RHt), .SetDefaultFeetMeters = True}
        Return _RHt
    End Function
    Private Function B() As Units.Length
        Dim _B As New Units.Length(Me, "B", "Building Width Normal To Wind", Nothing, ,
                                   "B") With {.SetDefaultValue = Units.Length.From.Feet(B_NormWind), .SetDefaultFeetMeters = True}
        Return _B
    End Function
    Private Function L() As Units.Length
        Dim _L As New Units.Length(Me, "L", "Building Width Parallel To Wind", Nothing, ,
                                   "L") With {.SetDefaultValue = Units.Length.From.Feet(L_ParWind), .SetDefaultFeetMeters = True}
        Return _L
    End Function
    ''' <summary>
    ''' L/B is computed directly here, so this helper, unlike Hb and HL, has no guard for B = 0.
    ''' </summary>
    Private Function L_B() As Units.Dimensionless
        Dim LB As New Units.Dimensionless(Me,
                                          "L/B", "Ratio: L/B", Nothing, ,
                                          "L_B") With {.SetDefaultValue = Units.Dimensionless.From.Places2(L_ParWind / B_NormWind)}
        Return LB
    End Function
    Private Function H_L() As Units.Dimensionless
        Dim HLRatio As New Units.Dimensionless(Me,
                                          "h/L", "Ratio: h/L", Nothing, ,
                                          "H_L") With {.SetDefaultValue = Units.Dimensionless.From.Places0(H_Meanht / L_ParWind)}
        Return HLRatio
    End Function
    Private Function h() As Units.Length
        Dim _h As New Units.Length(Me, "h", "Mean Roof Height of Building", Nothing, ,
                                   "h") With {.SetDefaultValue = Units.Length.From.Feet(H_Meanht), .SetDefaultFeetMeters = True}
        Return _h
    End Function
    ''' <summary>
    ''' The gust factor for the current direction, used for every wall pressure in the wall table
    ''' and its notes.
    ''' </summary>
    Public Function G() As Parameter
        Return ASCE.Standard.G(Wind_Direction, 2)
    End Function

    ''' <summary>
    ''' Returns Nothing when the building has no parapet, so the header entry list carries no value
    ''' for it.
    ''' </summary>
    Private Function Parapet_GCpn_WW() As Parameter
        If Not Parapet.IsParapet Then Return Nothing
        Return Parapet.A710_Ch27Pt1_GCpn_WW
    End Function
    Private Function Parapet_GCpn_LW() As Parameter
        If Not Parapet.IsParapet Then Return Nothing
        Return Parapet.A710_Ch27Pt1_GCpn_LW
    End Function

    'Ridge
    Private Function r() As Units.Dimensionless
        ' Rise-to-span and elevated-flag entries only apply to arched roofs and return Nothing for
        ' every other roof type.
        If ASCE.Building.RoofType <> "Arched" Then Return Nothing
        Dim _r As New Units.Dimensionless(Me, "r", "Rise To Span Ratio  (RHt-EHt)/W", Nothing, ,
                                         "r") With {.SetDefaultValue = Units.Dimensionless.From.Places2(ASCE.Building.Arched.ArchRiseToSpan)}
        Return _r
    End Function
    Private Function Elev() As Units.[Boolean]
        If ASCE.Building.RoofType <> "Arched" Then Return Nothing
        Dim _Elev As New Units.[Boolean](Me, "Elev", $"Is roof Elevated: {Html.Subscript("E", "Ht")}>0", Nothing,
                                   "Elev") With {.Value = ASCE.Building.Arched.Elevated}
        Return _Elev
    End Function

    ''' <summary>
    ''' A slope entry exists only for hipped and gabled roofs. Both read Roof_Slope and differ only
    ''' in the description.
    ''' </summary>
    Private Function Slope() As Units.Angular
        Select Case ASCE.Building.RoofType
            Case "Hipped"
                Dim _Slope As New Units.Angular(Me, "θ", "Slope of Main Roof", Nothing, , "Slope") With {.SetDefaultValue = Units.Angular.From.Degrees(Roof_Slope)}
                Return _Slope
            Case "Gabled"
                Dim _Slope As New Units.Angular(Me, "θ", "Slope of Roof", Nothing, , "Slope") With {.SetDefaultValue = Units.Angular.From.Degrees(Roof_Slope)}
                Return _Slope
            Case Else
                Return Nothing
        End Select
    End Function
    Private Function HipSlope() As Units.Angular
        If ASCE.Building.RoofType = "Hipped" Then
            ' Passes a getter lambda instead of a default value, so the hip end slope is read from
            ' the global building's hipped data.
            Dim _HipSlope As New Units.Angular(Me, Html.Subscript("θ", "Hip"), "Slope of Hipped Roof Ends", Nothing, ,
                                              "HipSlope") With {.BaseOverrideGet = Function(x As ClsMWFRSCh27Pt1) ASCE.Building.Hipped.End_Slope.Degrees}
            Return _HipSlope
        End If
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' The report titles use the raw wind-direction string.
    ''' </summary>
    Private ReadOnly Property TitleDesc As String
        Get
            Return Wind_Direction
        End Get
    End Property

    Private Function Tornado() As String
        Return ASCE.Standard.Tornado
    End Function
    ''' <summary>
    ''' Writes the shared inputs and wall coefficients to the standard's check output under keys
    ''' built from "MWFRS" and the direction. Geometry and internal pressures are written only for
    ''' non-tornado runs. The coefficient keys carry the Tornado() prefix so tornado and non-tornado
    ''' runs stay apart.
    ''' </summary>
    Private Sub UpdateGeneralCheckOut()
        Dim CheckOut As ClsCheckOutput_Collection = ASCE.Standard.CheckOut

        'Heights
        If Not ASCE.Standard.UseTornadoLoads Then
            CheckOut.Add($"MWFRS|{Wind_Direction}|Rht", Building.RHt)
            CheckOut.Add($"MWFRS|{Wind_Direction}|h", H_Meanht)
            CheckOut.Add($"MWFRS|{Wind_Direction}|B", B_NormWind)
            CheckOut.Add($"MWFRS|{Wind_Direction}|L", L_ParWind)
            CheckOut.Add($"MWFRS|{Wind_Direction}|RoofSlope", Roof_Slope)
            CheckOut.Add($"MWFRS|{Wind_Direction}|qin", qin)
            CheckOut.Add($"MWFRS|{Wind_Direction}|qip", qip)
        End If
        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|G", G)
        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|CP_WW", Cp_Wall_Windward)
        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|CP_LW", Cp_Wall_Leeward)
        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|CP_SW", Cp_Wall_Side)
        ' Parapet GCpn values are added only when the current roof type reports a parapet.
        ' Otherwise the helpers would return Nothing.
        If Building.CurrentRoofType.Parapet.IsParapet Then
            CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|GCpn_Parapet_WW", Parapet_GCpn_WW)
            CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|GCpn_Parapet_LW", Parapet_GCpn_LW)
        End If
    End Sub


    ''' <summary>
    ''' Resets every row list, and Elevations, before the wall table is filled. Without this, rows
    ''' from an earlier call on the same instance would stay in the table.
    ''' </summary>
    Private Sub ListClear()
        List_qi.Clear()
        List_z.Clear()
        List_Kz.Clear()
        List_Kzt.Clear()
        List_Kvt.Clear()
        List_qz.Clear()
        List_Parapet.Clear()
        List_Press_WW.Clear()
        List_Press_LW.Clear()
        List_Press_SW.Clear()
        List_Press_Tot.Clear()
        List_Press_Tot_Min.Clear()
        List_GCPi.Clear()
        List_GCPi_Neg.Clear()
        List_GCPi_LW.Clear()
        Elevations.Clear()
    End Sub
    Private ReadOnly List_qi As New List(Of Object)
    Private ReadOnly List_z As New List(Of Object)
    Private ReadOnly List_Kz As New List(Of Object)
    Private ReadOnly List_Kzt As New List(Of Object)
    Private ReadOnly List_Kvt As New List(Of Object)
    Private ReadOnly List_qz As New List(Of Object)

    Private ReadOnly List_Parapet As New List(Of Object)
    Private ReadOnly List_Press_WW As New List(Of Object)
    Private ReadOnly List_Press_LW As New List(Of Object)
    Private ReadOnly List_Press_SW As New List(Of Object)
    Private ReadOnly List_Press_Tot As New List(Of Object)
    Private ReadOnly List_Press_Tot_Min As New List(Of Object)
    Private ReadOnly List_GCPi As New List(Of Object)
    Private ReadOnly List_GCPi_Neg As New List(Of Object)
    Private ReadOnly List_GCPi_LW As New List(Of Object)
    Private Elevations As New List(Of Double)
    ''' <summary>
    ''' Read from the standard once, when the instance is created. A later change to the standard's
    ''' load factor is not seen by the wall table title.
    ''' </summary>
    Private ReadOnly LF As Object = ASCE.Standard.LF
    ''' <summary>
    ''' Adds a separator row to each column between the positive-GCpi and negative-GCpi blocks. The
    ''' dash counts differ per column. List_Parapet gets no separator.
    ''' </summary>
    Private Sub ListDashes()
        List_z.Add(Html.Dashes(6))
        List_Kz.Add(Html.Dashes(6))
        List_qi.Add(Html.Dashes(6))
        List_Kzt.Add(Html.Dashes(6))
        List_Kvt.Add(Html.Dashes(6))
        List_qz.Add(Html.Dashes(6))
        List_GCPi.Add(Html.Dashes(8))
        List_GCPi_Neg.Add(Html.Dashes(8))
        List_GCPi_LW.Add(Html.Dashes(7))
        List_Press_WW.Add(Html.Dashes(8))
        List_Press_LW.Add(Html.Dashes(7))
        List_Press_SW.Add(Html.Dashes(6))
        List_Press_Tot.Add(Html.Dashes(6))
        List_Press_Tot_Min.Add(Html.Dashes(9))
    End Sub

#Region "Elevation List"
    ''' <summary>
    ''' Builds the row elevations for the wall table, always ending in 0 so each row has a lower
    ''' bound.
    ''' </summary>
    Private Sub UpdateElevModifiedList()
        If Not ASCE.Standard.UseTornadoLoads Then 'Currently Tornado List does not have range and Elevation list has range
            ' Elevations is a copy of Elev_List, so adding 0 here and clearing it in ListClear
            ' leave the stored list unchanged. 0 stays at the end because it is the lowest value.
            Elevations = New List(Of Double)(Elev_List)
            If Not Elevations.Contains(0) Then Elevations.Add(0)
        Else
            Elevations.Clear()
            ' In tornado runs, an elevation is kept only when its Kzt differs from the last kept
            ' one by more than 0.01, or its parapet status changes. Consecutive elevations with
            ' the same factor then share one row.
            Dim Tornado_KzValues As New List(Of Boolean)
            Dim KzTable As New List(Of Double)
            For Each El As Double In Elev_List
                Dim KztVal As Double = ASCE.Standard.Kzt(El).Value
                Dim is_Parapet As Boolean = Parapet.InParapetRegion_WW(El, Building, Wind_Direction)
                ' The first elevation is always kept because KzTable starts empty.
                If KzTable.Count = 0 OrElse
                       KztVal.IsNotEqual(KzTable.Last, 0.01) OrElse
                       Tornado_KzValues.Count = 0 OrElse
                       is_Parapet <> Tornado_KzValues.Last Then
                    KzTable.Add(KztVal)
                    Elevations.Add(El)
                    Tornado_KzValues.Add(is_Parapet)
                End If
            Next
            ' 0 is appended without a duplicate check, so an Elev_List that already contains 0
            ' ends with two zeros and gives one row of zero height.
            Elevations.Add(0)
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Order matters: reset the cached building, add any substructure panels, branch off domes,
    ''' then set RoofAreaManual before anything reads a reduction factor. After that come header
    ''' entries, check output, the wall table, the roof table and, for parallel-to-ridge wind, the
    ''' transverse frame.
    ''' </summary>
    Public Function Generate_Output(_Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection Implements IMWFRSCh27Pt1.Generate_Output
        Dim Output As New ClsOutput_Collection
        Dim CheckOut = ASCE.Standard.CheckOut
        Panels = _Panels
        ' Forces the Building getter to fetch the currently active building. Any building given to
        ' a constructor is dropped at this point.
        _Building = Nothing

        'Add Substructure
        If IsStilts() And IsSubStructure() Then
            ' In the base class IsStilts and IsSubStructure are both False, so substructure panels
            ' are only added by a derived class that overrides them.
            Panels.Add(Roof.PanelsSubstructure)
        End If


        If Building.RoofType = "Domed" Then
            Return Generate_Output_Domed(Panels, Model3D)
        Else
            ' The roof area from the panels feeds ReductionForRoofArea, both in the roof table and
            ' inside the h/L ≥ 1.0 coefficients.
            RoofAreaManual = Panels.Roof_Area.SquareFeet
            Output.AddHdr(1, $"MWFRS {ASCE.Standard.WindLoadType()} Loads {Wind_Direction.Brackets}",
                          $"MWFRS {ASCE.Standard.WindLoadType()} Loads {Wind_Direction.Brackets}")

            ' The hip-end slope entry is included only when the current roof type's name is
            ' "Hipped".
            Dim has_hipslope As Boolean = Building.CurrentRoofType.RoofTypeName.In("Hipped")
            Output.AddEntries2Col(h,
                              If(Parapet.IsParapet, Building.HtParapet(), Nothing),
                              RHt,
                              B, L, L_B, H_L, r, Elev, Slope, If(has_hipslope, HipSlope, Nothing),
                              Cp_Wall_Windward, Cp_Wall_Leeward, Cp_Wall_Side,
                              Parapet_GCpn_WW, Parapet_GCpn_LW,
                              PublicConst.Blank)
            Output.AddBlank()
            Output.Add(G())
            Output.AddBlank()
            ' Check output for the shared inputs is written before the wall and roof outputs add
            ' their own keys.
            UpdateGeneralCheckOut()
            Output.Add(Generate_Output_Wall)
            Output.Add(Generate_Output_Roof)
            ' Only the exact string "Parallel to Ridge" adds the transverse frame section.
            If Wind_Direction = "Parallel to Ridge" Then Output.Add(ASCE.Standard.CalcTransverseFrame(Wind_Direction))
            ' Hands the accumulated wall and roof elements to the model passed in by reference.
            Model3D.WindElems.Add(windElems)
            Return Output
        End If
    End Function

#Region "Walls"
    ''' <summary>
    ''' Builds the wall pressure table. The outer loop fills the positive-GCpi block, then the
    ''' negative-GCpi block, separated by dashes. Each row covers one elevation band. Check output
    ''' and 3D wall elements are produced only in the positive pass, so each panel gets elements
    ''' once.
    ''' </summary>
    Private Function Generate_Output_Wall() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim CheckOut As ClsCheckOutput_Collection = ASCE.Standard.CheckOut

        ' The lists are cleared once before both passes. The second pass appends to the first,
        ' which is what stacks the two blocks in one table.
        ListClear()
        ' Step -2 makes the loop run exactly twice, with LoadCase = 1 and then -1.
        For LoadCase As Integer = 1 To -1 Step -2 'use 1 and -1
            If LoadCase = -1 Then
                ListDashes()
            End If

            ' Rebuilt on each pass. In tornado runs the list is cleared and refilled, and in other
            ' runs it is replaced with a fresh copy.
            UpdateElevModifiedList()

            ' Stops one short of the last entry, the trailing 0, so every row has a lower
            ' elevation. That bound also makes Elevations(i + 1) always a valid index.
            For i As Integer = 0 To Elevations.Count - 2
                Dim Elev As Double = Elevations(i)
                Dim NextElev As Double = If(i < Elevations.Count - 1, Elevations(i + 1), 0.0)
                ' An elevation inside the windward parapet region switches Pwall to the parapet
                ' formula and marks the GCpi column "Parapet".
                Dim IsParapet As Boolean = Parapet.InParapetRegion_WW(Elev, Building, Wind_Direction)

                List_qi.Add(If(LoadCase = -1, qin().Value, qip().Value))
                List_z.Add(Elev)
                List_Kz.Add(ASCE.Standard.Kz(False, False, Elev).Value)
                List_Kzt.Add(ASCE.Standard.Kzt(Elev).Value)
                Dim kvTParam As Parameter = ASCE?.Standard.KvT(False, False, False, False, False)
                If kvTParam IsNot Nothing Then List_Kvt.Add(kvTParam.Value)
                List_qz.Add(ASCE.Standard.Qz(False, Elev).Value)
                List_Parapet.Add(If(IsParapet, "*", ""))
                Dim GCpiLoad As Parameter = ASCE?.Standard.GCpi(UseNegative:=LoadCase = -1)
                ' The format shows a leading + for positive values, - for negative values and a
                ' bare 0 for zero, with up to two decimals.
                List_GCPi.Add(If(IsParapet, "Parapet", $"{GCpiLoad.Value:+0.##;-0.##;0}"))
                ' Both signs of GCpi are computed in every pass. The pass only picks which one
                ' goes in the table, while the 3D elements need both.
                Dim Pwallpos As Parameter = Pwall("Windward Wall", IsParapet, Elev, False, Nothing, G())
                Dim Pwallneg As Parameter = Pwall("Windward Wall", IsParapet, Elev, True, Nothing, G())
                List_Press_WW.Add(If(LoadCase = -1, Pwallneg, Pwallpos))
                Dim PLWallpos As Parameter = Pwall("Leeward Wall", IsParapet, Elev, False, Nothing, G())
                Dim PLWallneg As Parameter = Pwall("Leeward Wall", IsParapet, Elev, True, Nothing, G())
                List_Press_LW.Add(If(LoadCase = -1, PLWallneg, PLWallpos))
                List_GCPi_LW.Add(If(IsParapet, "Parapet", $"{GCpiLoad.Value:+0.##;-0.##;0}"))
                Dim PSWallpos As Parameter = Pwall("Side Wall", IsParapet, Elev, False, Nothing, G())
                Dim PSWallneg As Parameter = Pwall("Side Wall", IsParapet, Elev, True, Nothing, G())
                List_Press_SW.Add(If(LoadCase = -1, PSWallneg, PSWallpos))
                ' Total is windward minus leeward. Because the leeward pressure is negative, the
                ' total is usually larger than the windward value, and the internal pressure
                ' cancels out.
                Dim PTotpos As Double = Pwallpos.Value - PLWallpos.Value
                Dim PTotneg As Double = Pwallneg.Value - PLWallneg.Value
                List_Press_Tot.Add(If(LoadCase = -1, PTotneg, PTotpos))
                List_Press_Tot_Min.Add(ASCE.Standard.MinimumPressure())

                ' Check output and geometry use the positive pass only, keyed by elevation, so the
                ' negative pass adds table rows alone.
                If LoadCase = 1 Then
                    'Create checkOutput
                    If i = 0 Then
                        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Leeward|+GCpi", PLWallpos)
                        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Leeward|-GCpi", PLWallneg)
                        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Side|+GCpi", PSWallpos)
                        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Side|-GCpi", PSWallneg)
                        CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Min", List_Press_Tot_Min.Last)
                    End If
                    CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Windward|+GCpi|El={Elev.ToString_LenBig}", Pwallpos)
                    CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Windward|-GCpi|El={Elev.ToString_LenBig}", Pwallneg)
                    CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Total|+GCpi|El={Elev.ToString_LenBig}", PTotpos)
                    CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|Wall|Total|-GCpi|El={Elev.ToString_LenBig}", PTotneg)

                    ' The top band starts at least at ridge height plus Helev, so the windward
                    ' wall elements reach the top of the building even if the highest listed
                    ' elevation is lower.
                    Dim EleV_Windward As Double = If(i = 0, Math.Max(Elev, ASCE.Standard.Building.RHt + ASCE.Standard.Building.Helev), Elev)
                    ' Both panel sets are built from clones. The first is the wall band and the
                    ' second, with the parapet flag True, is the parapet band. The shared Panels
                    ' collection keeps its state for later bands.
                    Dim ee As ClsWallPanels = Building.CurrentRoofType.WallPanels(Panels.Clone, Wind_Direction, EleV_Windward, NextElev, False, False)
                    Dim pp As ClsWallPanels = Building.CurrentRoofType.WallPanels(Panels.Clone, Wind_Direction, Elev, NextElev, True, False)
                    ee.Leeward.Create_Elements("Leeward Wall", PLWallpos.Value, PLWallneg.Value, 0, Wind_Direction, windElems)
                    ee.Side.Create_Elements("Side Wall", PSWallpos.Value, PSWallneg.Value, 0, Wind_Direction, windElems)
                    ee.Windward.Create_Elements("Windward Wall", Pwallpos.Value, Pwallneg.Value, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                    ' The substructure call passes Panels itself, not a clone.
                    If IsSubStructure() Then
                        Dim ststruc As ClsWallPanels = Building.CurrentRoofType.WallPanels(Panels, Wind_Direction, EleV_Windward, NextElev, False, True)
                        ststruc.Leeward.Create_Elements("Leeward SubStruc", PLWallpos.Value, PLWallneg.Value, 0, Wind_Direction, windElems)
                        ststruc.Side.Create_Elements("Side SubStruc", PSWallpos.Value, PSWallneg.Value, 0, Wind_Direction, windElems)
                        ststruc.Windward.Create_Elements("Windward SubStruc", Pwallpos.Value, Pwallneg.Value, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                    End If
                    'Add Parapet to Geometry
                    If Building?.IsParapet Then
                        ' Windward and leeward parapet regions are tested separately. Side
                        ' parapets are given zero pressure, and only the leeward test adds them.
                        If Parapet.InParapetRegion_WW(Elev, Building, Wind_Direction) Then
                            pp.Windward.Create_Elements("Windward Parapet", Pwallpos.Value, Pwallneg.Value, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                        End If
                        If Parapet.InParapetRegion_LW(Elev, Building, Wind_Direction) Then
                            pp.Side.Create_Elements("Side Parapet", 0, 0, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                            pp.Leeward.Create_Elements("Leeward Parapet", PLWallpos.Value, PLWallneg.Value, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                        End If
                    End If
                End If
            Next
        Next
        ' Kz is taken at z = 0, while qz and Kzt are taken at the standard's height. These
        ' parameters supply column headers and the note entries below.
        Dim Kz As Parameter = ASCE.Standard.Kz(False, False, 0)
        Dim Qz0 As Parameter = ASCE.Standard.Qz(False, ASCE.Standard.Ht())
        Dim Kzt0 As Parameter = ASCE.Standard.Kzt(ASCE.Standard.Ht)
        Dim GCpi As Parameter = ASCE.Standard.GCpi(UseNegative:=False)
        ' Removes the positive wording so one GCpi header serves both sign blocks.
        GCpi.Description = GCpi.Description.Replace("Positive ", "")
        GCpi.Parameter = GCpi.Parameter.Replace("+", "")

        Dim TableRowCount As Integer = 2
        Dim tbl As New Reports.Add.ClsTableData(Me, TableRowCount,
                                                $"Wall {ASCE.Standard.WindLoadType} Press {TitleDesc.Brackets}",
                                                $"Wall {ASCE.Standard.WindLoadType} Pressures {TitleDesc.Brackets}",
                                                Functions_ZalsaFen.LoadFac_String(LF))
        tbl.Cols.AddCol(Header1:="Elev", Header2:="", Unit_Sys:=PublicUnits.Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_z)
        ' Monoslope roofs get separate windward and leeward GCpi columns. Every other roof type
        ' gets a single GCpi column.
        If Building.RoofType = "Monoslope" Then
            tbl.Cols.AddCol(Header1:=GCpi.Parameter, Header2:="Windward", Unit_Sys:=PublicUnits.Unit.None.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_GCPi)
            tbl.Cols.AddCol(Header1:=GCpi.Parameter, Header2:="Leeward", Unit_Sys:=PublicUnits.Unit.None.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_GCPi_LW)
        Else
            tbl.Cols.AddCol(Header1:=GCpi.Parameter, Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_GCPi)
        End If
        tbl.Cols.AddCol(Header1:=Html.Subscript("q", "i"), Header2:="", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_qi)
        tbl.Cols.AddCol(Header1:=Kz.Parameter, Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Kz)
        If Not ASCE.Standard.UseTornadoLoads Then
            tbl.Cols.AddCol(Header1:=Kzt0.Parameter, Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Kzt)
        Else
            tbl.Cols.AddCol(Header1:=ASCE.Standard.KvT(False, False, False, False, False).Parameter, Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Kvt)
        End If
        tbl.Cols.AddCol(Header1:=Qz0.Parameter, Header2:="", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_qz)

        ' The divider length matches the row count, including the separator row, so it lines up
        ' with the pressure columns.
        tbl.Cols.AddDivider(List_Press_WW.Count)
        tbl.Cols.AddCol(Header1:="Windward", Header2:="Press", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Press_WW)
        tbl.Cols.AddCol(Header1:="Leeward", Header2:="Press", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Press_LW)
        tbl.Cols.AddCol(Header1:="Side", Header2:="Press", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Press_SW)
        tbl.Cols.AddCol(Header1:="Total", Header2:="Press", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Press_Tot)
        tbl.Cols.AddDivider(List_Press_WW.Count)
        tbl.Cols.AddCol(Header1:="Minimum", Header2:="Pressure*", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=List_Press_Tot_Min)

        'Notes
        Dim qi_neg As Parameter = ASCE.Standard.Qi_neg
        Dim qi_pos As Parameter = ASCE.Standard.Qi_pos

        ' Sample pressures for the notes use positive GCpi. The side and leeward walls are taken
        ' at z = 0, which makes no difference because they use qh. The windward wall is taken at
        ' the building height.
        Dim SW_Pneg As Parameter = Pwall("Side Wall", False, 0, False, "Side", G())
        Dim WW_Pneg As Parameter = Pwall("Windward Wall", False, ASCE.Building.Ht(Nothing), False, "Windward", G())
        Dim LW_Pneg As Parameter = Pwall("Leeward Wall", False, 0, False, "Leeward", G())
        Dim Total_Pneg As New Parameter("Total", "Windward - Leeward")
        Dim WW_Parapet As Parameter = Pwall("Windward Wall", True, 0, False, Nothing, G())
        Dim LW_Parapet As Parameter = Pwall("Leeward Wall", True, 0, False, Nothing, G())

        ' The notes show KvT instead of Kzt in tornado runs, matching the column chosen for the
        ' table.
        Dim KzT = If(ASCE.Standard.UseTornadoLoads, ASCE.Standard.KvT(False, False, False, False, False), Kzt0)

        Dim lst As New List(Of IEntry) From {Kz, KzT, GCpi, Qz0, qi_pos, qi_neg, SW_Pneg, LW_Pneg, WW_Pneg, Total_Pneg}
        lst.AddRange(ASCE.Standard.PressureSignConvention)
        lst.Add(ASCE.Standard.MinimumPressMWFRS(False))

        ' Parapet formulas are added to the notes only when the building has a parapet.
        If Parapet.IsParapet Then
            lst.AddRange({WW_Parapet, LW_Parapet})
        End If
        tbl.Notes.Add2Col(lst)

        Output.Add(tbl.Output)
        tbl = Nothing

        Return Output
    End Function
#End Region

#Region "Roof"
    ''' <summary>
    ''' Chooses the roof coefficient source, then builds one roof pressure table with the reduction
    ''' factor shown. L-shaped buildings use Cp_Roof_LShaped. Parallel-to-ridge wind, or
    ''' normal-to-ridge wind on a roof under 10 degrees, uses Cp_Roof_ParRidge. Everything else uses
    ''' Cp_Roof_NormRidge.
    ''' </summary>
    Private Function Generate_Output_Roof() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' Resets the cached building to the global one before the coefficient builders read
        ' Building.
        Building = ASCE.Building

        Dim Roof_Cp As ClsCp_Roof_Collection
        If ASCE.Building.BuildingType.In("L Shaped") Then
            Roof_Cp = Cp_Roof_LShaped(Wind_Direction, Panels)
        ElseIf Wind_Direction = "Parallel to Ridge" Or
                (Wind_Direction = "Normal to Ridge" AndAlso Roof_Slope < 10) Then
            Roof_Cp = Cp_Roof_ParRidge()
        Else
            Roof_Cp = Cp_Roof_NormRidge()
        End If

        Output.AddBlank()
        Dim Red As Parameter
        ' The factor is always computed as for parallel-to-ridge wind, so only h/L > 0.5 and the
        ' roof area decide it. Example: an area of 175 shows "(.95)".
        Dim RedStr As String = $"({Format(ReductionForRoofArea("Parallel to Ridge"), "#.###")})"

        ' Every branch builds the same factor and writes the same check-output key. Only the
        ' description text changes with direction and slope.
        Select Case Wind_Direction
            Case "Normal to Ridge"
                If Building.Slope_Deg < 10 Then
                    Red = New Parameter(ReductionForRoofArea("Parallel to Ridge"), "Reduction",
                                    $"Reduction Factor {RedStr} for h/L≥1 & θ<10°", PublicUnits.Unit.None.Places3, "ENGLISH", "")
                    ASCE.Standard.CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|ReductionFactor", ReductionForRoofArea("Parallel to Ridge"))
                Else
                    Red = New Parameter(ReductionForRoofArea("Parallel to Ridge"), "Reduction",
                                    $"Reduction Factor {RedStr} for h/L≥1 & 10≤θ≤15°", PublicUnits.Unit.None.Places3)
                    ASCE.Standard.CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|ReductionFactor", ReductionForRoofArea("Parallel to Ridge"))
                End If
            Case Else
                Red = New Parameter(ReductionForRoofArea("Parallel to Ridge"), "Reduction",
                                $"Reduction Factor {RedStr} for h≥1 & (0 to h/2)", PublicUnits.Unit.None.Places3)
                ASCE.Standard.CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|ReductionFactor", ReductionForRoofArea("Parallel to Ridge"))
        End Select
        ' Arched roofs get no reduction parameter, because their coefficients come from the arch
        ' helper, not the reduced -1.3 zone.
        If Building.RoofType = "Arched" Then
            Output.Add(Roof_Cp.Generate_Press_Table(2, "Roof", windElems, TitleDesc, Nothing))
        Else
            Output.Add(Roof_Cp.Generate_Press_Table(2, "Roof", windElems, TitleDesc, Red))
        End If
        Return Output
    End Function
#End Region

#End Region

#Region "Domed"
    ''' <summary>
    ''' Domed output. It titles the load case from the direction, prints h and ridge height, builds
    ''' the roof coefficients, and, when the dome sits on a cylinder, adds a cylinder force table
    ''' per elevation band. It then adds the three-point dome table and sends the dome elements to
    ''' the model.
    ''' </summary>
    Public Function Generate_Output_Domed(Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' This local collection shadows the windElems field, so dome output never mixes with wall
        ' elements already stored on the instance.
        Dim windElems As New ClsWindElementCollection

        ' Normal-to-ridge maps to load case A and parallel-to-ridge to load case B. Any other
        ' direction keeps its own string as the title.
        Dim TitleDesc As String = ""
        'Classify roof 
        'For this case it is eaither gable or hip/arched curve/domed roof
        'OK so Figure 27.4-5 Applies to All cases
        Select Case Wind_Direction
            Case "Normal to Ridge"
                TitleDesc = "Load Case A"
            Case "Parallel to Ridge"
                TitleDesc = "Load Case B"
            Case Else
                TitleDesc = Wind_Direction
        End Select

        ' The locals LF and G shadow the field and method of the same names inside this method.
        Dim LF As Double = ASCE.Standard.LF
        Dim G As Parameter = ASCE.Standard.G(Wind_Direction, 1)
        ' The roof area comes from the roof type, not the panels. It has to be set before the
        ' reduction factor on the next line and before the coefficient builders read it.
        RoofAreaManual = ASCE.Standard.Building.CurrentRoofType.RoofArea.SquareFeet
        Dim Red As Double = ReductionForRoofArea("Parallel to Ridge")
        Output.AddHdr(1, Description, $"{Description} (Ref {Ch27.Pt1.Ref} & {Ch29.Chimney.Ref})")
        If Wind_Direction = "Normal to Ridge" Then
            'Figure 27.4-5 interpolation direction
            Output.AddLine("Cp values between A & B And B & C determined by linear interpolation On ")
            Output.AddLine("arcs parallel With the wind.")
        Else
            Output.AddLine("Same As Case A, except Cp values Of A For Theta <= 25 are assumed constant.")
        End If
        Output.Add("h", "Mean Roof Height Of Building", H_Meanht, "ENGLISH",
                       PublicUnits.Unit.Length.Ft_m_3places)
        Output.Add("RHt", "Ridge Height Of Roof", Building.RHt, PublicUnits.Unit.Length.Ft_m_3places)


        Output.AddBlank()

        'Table of CP Values for roof uses figure 27.4-5, NOT fig 27.4-1

        Dim Roof_Cp As ClsCp_Roof_Collection
        If Building.BuildingType = "L Shaped" Then
            Roof_Cp = Cp_Roof_LShaped(Wind_Direction, Panels)
        ElseIf Wind_Direction = "Parallel to Ridge" Then
            Roof_Cp = Cp_Roof_ParRidge()
        Else
            Roof_Cp = Cp_Roof_NormRidge()
        End If

        ' Consolidate(True) is applied to the collection before it is used for the dome element
        ' table further down.
        Roof_Cp.Consolidate(True)
        'Note for Parallel to Ridge:Solve for Y at the 25 deg from cf
        If Wind_Direction = "Parallel to Ridge" Then
            Dim Y25 As Double = MWFRSDomed.Solve_Y25
            Output.Add("Y25", "The Y value corresponding To the windward 25 deg Of dome", Y25, PublicUnits.Unit.Length.Ft_m_3places)
        End If
        ' The note and the check-output entry appear only when ReductionUsed holds, even though
        ' Red is computed for every direction.
        If ReductionUsed() Then
            Output.AddLine("**Includes Reduction Factor " & Format(Red, "0.0#") & " For roof area, applied To Cp= -1.3 For h/L≥1 & (0 To h/2)")
            ASCE.Standard.CheckOut.Add($"MWFRS|{Tornado()}{Wind_Direction}|ReductionFactor", Red)
        End If

        Dim Elv As New List(Of Object), Kz As New List(Of Object), KzT As New List(Of Object), qz As New List(Of Object)
        If MWFRSDomed.Include_Cylinder Then

            Dim AF As New List(Of Object), Cf As New List(Of Object), ForceRes As New List(Of Object)
            Dim EffPress As New List(Of Object), hD As New List(Of Object), Surf As New List(Of Object), DQZ As New List(Of Object)
            Output.AddBlank()
            'Outputs for The round chimney chapter 29.5
            Dim List_Elv As List(Of Double) = ValretroFunctions.List_InRange(Elev_List, 0, Building.EHt)
            If List_Elv.Contains(0) Then List_Elv.Remove(0.0)
            For i As Integer = 0 To List_Elv.Count - 1
                Dim Elev As Double = List_Elv(i)
                Dim NextElev As Double = If(i < List_Elv.Count - 1, List_Elv(i + 1), 0)
                Dim K_z As Parameter = ASCE.Standard.Kz(False, False, Elev, "")
                Dim K_zT As Parameter = ASCE.Standard.Kzt(Elev)
                Dim qz0 As Parameter = ASCE.Standard.Qz(False, Elev, False, "")
                Dim _Cyl_Dia As Units.Length = Building.Domed.Cyl_Dia
                Dim _Cyl_Ht As Units.Length = Building.Domed.Cyl_Ht

                Dim chimney As New ClsChimney(_Cyl_Ht, 0, _Cyl_Dia, "Round Moderately Smooth")
                ' The D·qz column is the cylinder diameter times qz, computed from the unit-aware
                ' length and parameter.
                Dim FCyl As Double = _Cyl_Dia * qz0
                chimney.Shape = "Round Moderately Smooth"
                chimney.ElevTop = _Cyl_Ht
                chimney.Diameter.Feet.Value = _Cyl_Dia
                Dim _Cf As Double = chimney.Cf
                ' Projected area of the band, diameter times band height. Example: D = 20 and a
                ' band from 30 down to 15 give 300.
                Dim _AF As Double = _Cyl_Dia * (Elev - NextElev)
                Dim Force As Double = qz0 * G * _Cf * _AF
                ' Dividing the force by the same area it was built from leaves qz × G × Cf.
                ' Example: qz = 25, G = 0.85 and Cf = 0.5 give an effective pressure of 10.625.
                Dim effPressure As Double = Force / (_Cyl_Dia * (Elev - NextElev))


                Elv.Add(Elev)
                Kz.Add(K_z.Value)

                KzT.Add(K_zT.Value)
                qz.Add(qz0.Value)
                AF.Add(_AF)
                Cf.Add(_Cf)
                ForceRes.Add(Force)
                EffPress.Add(effPressure)
                hD.Add(_Cyl_Ht / _Cyl_Dia)
                Surf.Add(chimney.Surface)
                DQZ.Add(FCyl)

                'Windward
                Dim El As ClsPanel_Collection = Panels.Find_Panels("Wall_-Y")
                'Leeward
                Dim Panels_Wall_PosY As ClsPanel_Collection = Panels.Find_Panels("Wall_+Y")
                ' The windward wall panels get the effective pressure as both signs, and the
                ' leeward wall panels get zero. This happens once per band on the same panel sets.
                El.Create_Elements("Windward Cylinder", effPressure, effPressure, ASCE.Standard.MinimumPressure, Wind_Direction, windElems)
                Panels_Wall_PosY.Create_Elements("Leeward Cylinder", 0, 0, 0, Wind_Direction, windElems)
            Next
            Dim tbl As New Reports.Add.ClsTableData(Me, 1, $"Press On Cyl Walls {TitleDesc}",
                                                                $"Pressure On Cylindrical Walls - {TitleDesc}",
                                                                Functions_ZalsaFen.LoadFac_String(LF))

            tbl.Cols.AddCol(Header1:="Elev", Header2:="", Unit_Sys:=PublicUnits.Unit.Elevation.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Elv)
            tbl.Cols.AddCol(Header1:="Kz", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Kz)
            tbl.Cols.AddCol(Header1:="Kzt", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=KzT)
            tbl.Cols.AddCol(Header1:="qz", Header2:="", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=qz)
            tbl.Cols.AddCol(Header1:="h/D", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=hD)
            tbl.Cols.AddCol(Header1:="Dqz", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places2, Justify_Num:=2, Justify_Hdr:=1, Rows:=DQZ)
            tbl.Cols.AddCol(Header1:="Cf", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Cf)
            tbl.Cols.AddCol(Header1:="Cf", Header2:="", Unit_Sys:=PublicUnits.Unit.None.Places3, Justify_Num:=2, Justify_Hdr:=1, Rows:=Cf)
            tbl.Cols.AddCol(Header1:="Af", Header2:="", Unit_Sys:=PublicUnits.Unit.Area.Ft_m_2place, Justify_Num:=2, Justify_Hdr:=1, Rows:=AF)
            tbl.Cols.AddCol(Header1:="Force", Header2:="", Unit_Sys:=PublicUnits.Unit.Force.Lb_N, Justify_Num:=1, Justify_Hdr:=1, Rows:=ForceRes)
            tbl.Cols.AddCol(Header1:="Eff", Header2:="Press", Unit_Sys:=PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Justify_Hdr:=1, Rows:=EffPress)
            tbl.Notes.AddLine({"  Notes Wall Pressures"})
            tbl.Notes.AddLine({"  Kz       = Velocity Press Exp Coeff        Kzt      = Topographical Factor"})
            tbl.Notes.AddLine({"  Af       = D * Ht                          Force    = qz*G*Cf*Af          "})
            tbl.Notes.AddLine({$"  Dqz      = D*qz^0.5 [Imperial Units]       h/D      = Ratio used For {Ch29.Chimney.Ref}"})
            tbl.Notes.AddLine({"  Cylinder surface Is considered To be moderately smooth (D'/D=0.02)"})
            tbl.Notes.AddLine({$"  Cf       = Force Coeff per {Ch29.Chimney.Ref}     Eff Press= Force / (π•D•0.5•Ht)"})
            tbl.Notes.AddLine({"  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface"})

            Output.Add(tbl.Output)
            tbl = Nothing
        End If
        'Table 1-B
        Dim domeElems As New ClsWindElementCollection
        ' The three-point dome table is added to the output, and its elements go to a separate
        ' collection that is not added to the model. The roof press table built next is not added
        ' to the output; it receives the method's windElems collection, and that collection is
        ' what goes to the model.
        Dim cp_roofcol As ClsCp_Roof_Collection = Generate_Cp_DomeRoof_Table()

        'RoofSlopes
        Output.Add(cp_roofcol.Generate_Press_Table(2, "Roof", domeElems, TitleDesc, Nothing))

        ' Figure 27.4-5 for main wind force resisting system in buildings with θ > 10°
        Roof_Cp.Generate_Press_Table(1, "Roof", windElems, TitleDesc, Nothing)

        If Wind_Direction = "Parallel to Ridge" Then
            Output.Add(ASCE.Standard.CalcTransverseFrame(Wind_Direction))
        End If
        ' Only the local collection is added, so dome elements appear once even though the
        ' instance field is not used.
        Model3D.WindElems.Add(windElems)

        Return Output
    End Function
#End Region

    ''' <summary>
    ''' Reads the roof type from the standard's building each time, not from the cached Building.
    ''' The two can differ until Generate_Output resets the cache.
    ''' </summary>
    Protected ReadOnly Property Roof As IRoofTypeBase
        Get
            Return ASCE.Standard.Building.CurrentRoofType
        End Get
    End Property
#End Region
#End Region

    ''' <summary>
    ''' The base version returns an empty collection. Derived classes can override it to produce
    ''' elevated-structure output.
    ''' </summary>
    Public Overridable Function Generate_Output_Elevated(ByRef Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Return New ClsOutput_Collection
    End Function
    ''' <summary>
    ''' The base class reports no substructure, so wall substructure elements and panels are skipped
    ''' unless a derived class overrides this.
    ''' </summary>
    Protected Overridable Function IsSubStructure() As Boolean
        Return False
    End Function
    Protected Overridable Function IsElevated() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Together with IsSubStructure, this gates adding the substructure panels in Generate_Output.
    ''' Both must be True.
    ''' </summary>
    Protected Overridable Function IsStilts() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Always False here, so the Elev_List getter adds the elevated height for any elevated roof
    ''' unless a derived class overrides this check.
    ''' </summary>
    Protected Overridable Function MeetsElevatedCriteria(Optional Output As ClsOutput_Collection = Nothing) As Boolean
        Return False
    End Function
End Class
