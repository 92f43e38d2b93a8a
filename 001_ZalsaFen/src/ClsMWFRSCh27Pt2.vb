' Computes main wind-force pressures on walls, roof, overhangs and parapets for one wind
' direction, using pressure tables loaded from XML resources. It writes report rows and turns
' those pressures into wind elements on a 3D model. Generate_Output is the entry point. It first
' fills the instance pressures Ph, Po and Pz1–Pz5, then derives the side, leeward and windward
' wall pressures, writes the report, and last calls Cp_Roof to spread the roof pressures over
' panels. The roof and wall helpers read those instance fields, so they only give meaningful
' results after Generate_Output has filled them. Building geometry, exposure, wind speed and code
' edition come from the global ASCE.Standard object rather than from parameters.
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.PublicUnits

''' <summary>
''' Each instance is bound to one wind-direction label and one mean height given at construction. It
''' carries the per-run pressures in its private properties, so a single instance should not run
''' Generate_Output concurrently for two purposes.
''' </summary>
<Serializable()>
Public Class ClsMWFRSCh27Pt2
    ''' <summary>
    ''' The three wall tables are chosen by exposure letter in NetWindPressureOnWall_Table27_6_1.
    ''' They are read once, when the class is first used, and shared by every instance. Each is
    ''' table index 0 of its resource.
    ''' </summary>
    Private Shared ReadOnly TableB As DataTable = XMLResources.GetTable(My.Resources.A710_Table_27_6_1B, 0)
    Private Shared ReadOnly TableC As DataTable = XMLResources.GetTable(My.Resources.A710_Table_27_6_1C, 0)
    Private Shared ReadOnly TableD As DataTable = XMLResources.GetTable(My.Resources.A710_Table_27_6_1D, 0)
    ''' <summary>
    ''' The roof tables for the two code editions are filled by the shared constructor and picked at
    ''' run time by TableDataSet. Both are loaded up front whichever edition is active.
    ''' </summary>
    Private Shared ReadOnly TableDataSetA710 As New DataSet
    Private Shared ReadOnly TableDataSetA716 As New DataSet

    ''' <summary>
    ''' Runs once before first use of the class, after the shared field initialisers have built the
    ''' empty DataSets, so ReadXml has targets to fill.
    ''' </summary>
    Shared Sub New()
        TableDataSetA710.ReadXml(New StringReader(My.Resources.A710_Table_27_6_2))
        TableDataSetA716.ReadXml(New StringReader(My.Resources.A716_Table_27_5_2))
    End Sub

#Region "Properties"
    ''' <summary>
    ''' One of the direction labels compared against the constants below or the "Wind Dir ±X/±Y"
    ''' strings. It decides which building length is parallel to wind, which overhang is windward,
    ''' and which wall panels are windward, leeward or side.
    ''' </summary>
    Private Property Wind_Direction As String
    ''' <summary>
    ''' Net wall pressure at the top of the wall (load case 0 of the wall table) times the load
    ''' factor. Generate_Output sets it, and the side and leeward wall methods read it.
    ''' </summary>
    Private Property Ph As Double
    ''' <summary>
    ''' Net wall pressure at the base of the wall (load case 1 of the wall table) times the load
    ''' factor. It is set together with Ph.
    ''' </summary>
    Private Property Po As Double
    ''' <summary>
    ''' Pz1–Pz5 each hold two roof-zone pressures after Generate_Output: index 0 is load case 0 and
    ''' index 1 is load case 1. Reading them before that call fails, because a List indexer on an
    ''' empty list throws.
    ''' </summary>
    Private Property Pz1 As New List(Of Object)
    Private Property Pz2 As New List(Of Object)
    Private Property Pz3 As New List(Of Object)
    Private Property Pz4 As New List(Of Object)
    Private Property Pz5 As New List(Of Object)
    Private Property Description As String
    ''' <summary>
    ''' Mean height passed to the constructor. The parallel-to-ridge zone bounds h/2, h and 2h use
    ''' this value, while the table lookups use H() from the building instead.
    ''' </summary>
    Private Property H_mean As Double
#End Region

#Region "Property Shortcuts"
    ''' <summary>
    ''' Building height from the global standard, used to pick the roof-table height band. Nothing
    ''' is passed as the argument to Ht.
    ''' </summary>
    Private Function H() As Double
        Return ASCE.Standard.Building.Ht(Nothing)
    End Function

    Private Function Slope() As Double
        Return ASCE.Standard.Building.Slope_Deg()
    End Function

    ''' <summary>
    ''' Building length parallel to the wind for the current direction label.
    ''' </summary>
    Private Function L() As Double
        Return ASCE.Standard.Building.L_WidthParToWind(Wind_Direction)
    End Function

    Private Function B() As Double
        Return ASCE.Standard.Building.B_WidthNormToWind(Wind_Direction)
    End Function

    ''' <summary>
    ''' Length parallel to wind over width normal to wind. If B is 0 the Double division gives
    ''' infinity rather than throwing, and the wall lookup then takes its L/B ≥ 2 branch.
    ''' </summary>
    Private Function LBRatio() As Double
        Return L() / B()
    End Function
#End Region

#Region "Readability Functions"
    ''' <summary>
    ''' Direction labels that this class compares Wind_Direction against. Both Eave and Ridge are
    ''' treated as wind normal to the ridge, and ParRidge as wind along it.
    ''' </summary>
    Private Const Eave As String = "Normal to Eave"
    Private Const Ridge As String = "Normal to Ridge"

    Private Const ParRidge As String = "Parallel to Ridge"


    ''' <summary>
    ''' Counts both the eave-normal and the ridge-normal labels as normal to the ridge.
    ''' </summary>
    Private Function WindNormToRidge() As Boolean
        Return Wind_Direction = Ridge Or Wind_Direction = Eave
    End Function

    ''' <summary>
    ''' Null-conditional chain: it returns Nothing instead of throwing when ASCE or its Standard is
    ''' not set.
    ''' </summary>
    Private Function Building() As ClsBuilding
        Return ASCE?.Standard?.Building
    End Function

    Private ReadOnly Property Overhangs As ClsOverhang_Collection
        Get
            Return Building()?.Overhangs
        End Get
    End Property

    ''' <summary>
    ''' Looks up an overhang by its location key. It returns Nothing when there is no overhang
    ''' collection.
    ''' </summary>
    Private ReadOnly Property OH_Find(OHType As String) As ClsOverhang
        Get
            Return Overhangs?.Location1(OHType)
        End Get
    End Property
    ''' <summary>
    ''' Picks the overhang on the upwind face: the −Y overhang when wind is normal to the ridge,
    ''' otherwise the −X overhang, including for the Eave label. Unlike OH_Find it dereferences
    ''' Building() directly.
    ''' </summary>
    Private Function OH_Windward() As ClsOverhang
        Dim ohwin As ClsOverhang
        If Wind_Direction <> Ridge Then
            ohwin = Building().Overhangs.NegX()
        Else
            ohwin = Building().Overhangs.NegY()
        End If
        Return ohwin
    End Function
    ''' <summary>
    ''' Mirror of OH_Windward. It takes the +Y overhang for the Ridge label and the +X overhang for
    ''' any other label.
    ''' </summary>
    Private Function OH_Leeward() As ClsOverhang
        Dim ohLee As ClsOverhang
        If Wind_Direction <> Ridge Then
            ohLee = Building().Overhangs.PosX()
        Else
            ohLee = Building().Overhangs.PosY()
        End If
        Return ohLee
    End Function

    ''' <summary>
    ''' Same quantity as L(), but read through Building() instead of the full ASCE.Standard path.
    ''' The roof-coefficient code uses it for region limits.
    ''' </summary>
    Private Function L_ParWind() As Double
        Return Building().L_WidthParToWind(Wind_Direction)
    End Function

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Stores only the report description, the direction label and the mean height. No pressures
    ''' are computed until Generate_Output runs.
    ''' </summary>
    Public Sub New(_Description As String, _WindDir As String, _h_mean As Double)

        Description = _Description
        Wind_Direction = _WindDir
        H_mean = _h_mean

    End Sub

#End Region

    ''' <summary>
    ''' Selects the roof table by the exact long code name. Only "ASCE 7-10" maps to the A710 data,
    ''' and any other name, including an empty one, maps to the A716 data.
    ''' </summary>
    Private ReadOnly Property TableDataSet As DataSet
        Get
            Select Case ASCE.Standard.CodeNameLong
                Case "ASCE 7-10"
                    Return TableDataSetA710
                Case Else
                    Return TableDataSetA716
            End Select
        End Get
    End Property

#Region "Exposure Adjustment Factor"

    ''' <summary>
    ''' Roof adjustment factor λ by exposure. A zero height (within 0.0001) or a blank exposure
    ''' means "use the building's own value". Heights are clamped to 15–160 before interpolating in
    ''' the descending height list.
    ''' </summary>
    Private Function ExpAdjFac(Optional Manual_MeanHt As Double = 0, Optional Manual_Exposure As String = "") As Double
        Dim Exp = If(ValretroFunctions.IsBlank(Manual_Exposure), ASCE.Standard.Exposure, Manual_Exposure)
        ' IsZero with a tolerance treats tiny values as "not supplied", so a caller can pass 0 to
        ' get H().
        Dim Ht = If(Manual_MeanHt.IsZero(0.0001), H(), Manual_MeanHt)

        Dim Zg As Double
        ' Clamps the height into the list range. For example, a 200 ft building is looked up at
        ' 160 and gets the first entries (0.809 for B, 1.113 for D), and a 10 ft building is
        ' looked up at 15 and gets the last entries.
        Zg = If(Ht > 160, 160, If(Ht < 15, 15, Ht))

        Dim HtList = New List(Of Double) From {160, 150, 140, 130, 120, 110, 100, 90, 80, 70, 60, 50, 40, 30, 20, 15}
        Dim ListB = New List(Of Double) From {0.809, 0.805, 0.801, 0.796, 0.792, 0.786, 0.781, 0.775, 0.768, 0.76, 0.751, 0.741, 0.729, 0.713, 0.692, 0.677}
        Dim ListD = New List(Of Double) From {1.113, 1.116, 1.118, 1.121, 1.125, 1.128, 1.132, 1.137, 1.141, 1.147, 1.154, 1.161, 1.171, 1.1873, 1.201, 1.214}

        ' Only the exact upper-case letters B and D are interpolated. Any other exposure string,
        ' including C, returns 1, which leaves roof pressures unscaled.
        Select Case Exp
            Case "B"
                Return ValretroFunctions.Interpolate_List(HtList, ListB, Zg, False)
            Case "D"
                Return ValretroFunctions.Interpolate_List(HtList, ListD, Zg, False)
            Case Else
                Return 1
        End Select

    End Function

#End Region

#Region "WW & LW"

    ''' <summary>
    ''' Reads the wall table for the active exposure and returns a pressure for one load-case row.
    ''' It brackets wind speed, mean height and L/B, then interpolates: first over speed and height
    ''' for the lower and the higher L/B column, then linearly in L/B between those two results.
    ''' LoadCase_0or1 picks the first (0) or second (1) row of each height pair.
    ''' </summary>
    Private Function NetWindPressureOnWall_Table27_6_1(LoadCase_0or1 As Integer, Ht As Double, LB_Ratio As Double) As Double

        Dim V As Double = ASCE.Standard.V
        Dim MeanHt As Double = Ht
        Dim L_B_Ratio = LB_Ratio
        Dim Exp As String = ASCE.Standard.Exposure

        Dim LowWindMap, HightWindMap As Single
        Dim LowWindForc, HightWindForce As Single

        ' Each speed bracket advances the column base by 3. Columns base+0..base+2 belong to the
        ' lower speed and base+3..base+5 to the higher one. For example V = 125 falls in 120–130
        ' and gives V_Offset 6.
        Dim V_Offset As Integer
        ' Speeds below 110 are raised to 110, so the lowest bracket is read at its lower edge.
        If V < 110 Then
            V = 110
            LowWindMap = 110
            HightWindMap = 115
            V_Offset = 0
        ElseIf V >= 110 And V < 115 Then
            LowWindMap = 110
            HightWindMap = 115
            V_Offset = 0
        ElseIf V >= 115 And V < 120 Then
            LowWindMap = 115
            HightWindMap = 120
            V_Offset = 3
        ElseIf V >= 120 And V < 130 Then
            LowWindMap = 120
            HightWindMap = 130
            V_Offset = 6
        ElseIf V >= 130 And V < 140 Then
            LowWindMap = 130
            HightWindMap = 140
            V_Offset = 9
        ElseIf V >= 140 And V < 160 Then
            LowWindMap = 140
            HightWindMap = 160
            V_Offset = 12
        ElseIf V >= 160 And V < 180 Then
            LowWindMap = 160
            HightWindMap = 180
            V_Offset = 15
        ElseIf V >= 180 And V <= 200 Then
            LowWindMap = 180
            HightWindMap = 200
            V_Offset = 18
        Else
            LowWindMap = 180
            HightWindMap = 200
            V = 200
            V_Offset = 18
        End If

        ' Within a speed's three columns, a ratio below 1 uses the first two columns and a ratio
        ' of 1 or more adds one to use the second and third. Ratios outside 0.5–2 are clamped to
        ' the nearest end.
        Dim LowRatio, HighLRatio As Single
        If L_B_Ratio < 0.5 Then
            LowRatio = 0.5
            HighLRatio = 1
            L_B_Ratio = 0.5
        ElseIf L_B_Ratio >= 2 Then
            LowRatio = 1
            HighLRatio = 2
            L_B_Ratio = 2
            V_Offset += 1
        ElseIf L_B_Ratio >= 0.5 And L_B_Ratio < 1 Then
            LowRatio = 0.5
            HighLRatio = 1
        Else
            LowRatio = 1
            HighLRatio = 2
            V_Offset += 1
        End If


        ' Height bands step 2 rows apiece from 160 ft downward, with Low holding the upper height
        ' of the band. For example a mean height of 35 ft falls in the 40–30 band and gives
        ' M_Offset 24.
        Dim M_Offset As Integer
        If MeanHt > 160 Then
        ElseIf MeanHt <= 160 And MeanHt > 150 Then
            LowWindForc = 160
            HightWindForce = 150
            M_Offset = 0
        ElseIf MeanHt <= 150 And MeanHt > 140 Then
            LowWindForc = 150
            HightWindForce = 140
            M_Offset = 2
        ElseIf MeanHt <= 140 And MeanHt > 130 Then
            LowWindForc = 140
            HightWindForce = 130
            M_Offset = 4
        ElseIf MeanHt <= 130 And MeanHt > 120 Then
            LowWindForc = 130
            HightWindForce = 120
            M_Offset = 6
        ElseIf MeanHt <= 120 And MeanHt > 110 Then
            LowWindForc = 120
            HightWindForce = 110
            M_Offset = 8
        ElseIf MeanHt <= 110 And MeanHt > 100 Then
            LowWindForc = 110
            HightWindForce = 100
            M_Offset = 10
        ElseIf MeanHt <= 100 And MeanHt > 90 Then
            LowWindForc = 100
            HightWindForce = 90
            M_Offset = 12
        ElseIf MeanHt <= 90 And MeanHt > 80 Then
            LowWindForc = 90
            HightWindForce = 80
            M_Offset = 14
        ElseIf MeanHt <= 80 And MeanHt > 70 Then
            LowWindForc = 80
            HightWindForce = 70
            M_Offset = 16
        ElseIf MeanHt <= 70 And MeanHt > 60 Then
            LowWindForc = 70
            HightWindForce = 60
            M_Offset = 18
        ElseIf MeanHt <= 60 And MeanHt > 50 Then
            LowWindForc = 60
            HightWindForce = 50
            M_Offset = 20
        ElseIf MeanHt <= 50 And MeanHt > 40 Then
            LowWindForc = 50
            HightWindForce = 40
            M_Offset = 22
        ElseIf MeanHt <= 40 And MeanHt > 30 Then
            LowWindForc = 40
            HightWindForce = 30
            M_Offset = 24
        ElseIf MeanHt <= 30 And MeanHt > 20 Then
            LowWindForc = 30
            HightWindForce = 20
            M_Offset = 26
        ElseIf MeanHt <= 20 And MeanHt > 15 Then
            LowWindForc = 20
            HightWindForce = 15
            M_Offset = 28
        Else
            LowWindForc = 15
            HightWindForce = 0
            M_Offset = 30
        End If

        ' Z_Offset is the row pair of the next lower height. For heights of 15 ft or less it
        ' equals M_Offset, so both height rows are the same pair.
        Dim Z_Offset = If(MeanHt <= 15, M_Offset, M_Offset + 2)

        Dim Table As DataTable
        Select Case UCase(Exp)
            Case "B"
                Table = TableB
            Case "D"
                Table = TableD
            Case Else
                Table = TableC
        End Select

        ' Tables B and D have their first data row at index 5 and table C at index 4. Column 0 is
        ' skipped by windspoffset.
        Dim offset As Integer = 5
        Dim windspoffset As Integer = 1

        ' Unlike the Select above, any exposure other than B, C or D still uses table C but keeps
        ' the offset of 5.
        If UCase(Exp) = "C" Then offset -= 1

        ' Worked case for exposure B, V = 125, L/B = 1.5, height 35, load case 0: V_Offset = 6 + 1
        ' = 7, so the columns are 8 and 11. The rows are 5+24 = 29 and 5+26 = 31.
        Dim Col1 As Single = Table.Rows(offset + M_Offset + LoadCase_0or1).Item(windspoffset + V_Offset)
        Dim Col2 As Single = Table.Rows(offset + M_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 3)
        Dim Col3 As Single = Table.Rows(offset + Z_Offset + LoadCase_0or1).Item(windspoffset + V_Offset)
        Dim Col4 As Single = Table.Rows(offset + Z_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 3)
        ' Col1/Col2 are the upper height row at the low and high speeds, and Col3/Col4 are the
        ' lower height row. The call combines the speed bracket and the height bracket into a
        ' single value for the lower-ratio column.
        Dim LowLower As Single = ValretroFunctions.Interpolate_DoublePair(LowWindMap, V, HightWindMap, LowWindForc, MeanHt, HightWindForce, Col1, Col2, Col3, Col4)

        ' Same four cells shifted one column right, which is the higher-L/B column of each speed.
        Col1 = Table.Rows(offset + M_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 1)
        Col2 = Table.Rows(offset + M_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 3 + 1)
        Col3 = Table.Rows(offset + Z_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 1)
        Col4 = Table.Rows(offset + Z_Offset + LoadCase_0or1).Item(windspoffset + V_Offset + 3 + 1)
        Dim HighLower As Single = ValretroFunctions.Interpolate_DoublePair(LowWindMap, V, HightWindMap, LowWindForc, MeanHt, HightWindForce, Col1, Col2, Col3, Col4)

        Dim LowerPress As Double
        ' The final step is between the two ratio results, with L_B_Ratio already clamped into the
        ' LowRatio–HighLRatio bracket.
        LowerPress = ValretroFunctions.Interpolate_LinLin(LowRatio, L_B_Ratio, HighLRatio, LowLower, HighLower, True)
        Return LowerPress

    End Function

    ''' <summary>
    ''' Reads the roof table for one zone (1–5) and load case, interpolating over wind speed, roof
    ''' slope and building height H(). It returns 0 when H() exceeds 160 ft or when the selected
    ''' cell reads "NA". Generate_Output calls it ten times, once per zone and load case.
    ''' </summary>
    Private Function NetWindPressureOnRoof_Table27_6_2(LoadCase_0or1 As Integer, Zone As Integer) As Double

        Dim V As Double = ASCE.Standard.V
        Dim LowWindMap, HightWindMap As Single
        Dim LowWindPress, HightWindPress As Single
        Dim LowSlope, HightSlope As Single
        Dim LowLower, LowUpper, HighLower, HighUpper As Single


        ' Works on a copy of the first table in the active edition's dataset, taken through its
        ' default view.
        Dim Table As DataTable = TableDataSet.Tables(0).DefaultView.ToTable

        ' Speeds under 110 are lifted to 110. Each speed bracket then owns five zone columns: 1–5,
        ' 6–10 and so on, so the column five to the right is the same zone at the next speed.
        If V < 110 Then V = 110
        Dim wsOffsetCC As Integer
        If V >= 110 And V < 115 Then
            wsOffsetCC = 1
            LowWindMap = 110
            HightWindMap = 115
        ElseIf V >= 115 And V < 120 Then
            wsOffsetCC = 6
            LowWindMap = 115
            HightWindMap = 120
        ElseIf V >= 120 And V < 130 Then
            wsOffsetCC = 11
            LowWindMap = 120
            HightWindMap = 130
        ElseIf V >= 130 And V < 140 Then
            wsOffsetCC = 16
            LowWindMap = 130
            HightWindMap = 140
        ElseIf V >= 140 And V < 150 Then
            wsOffsetCC = 21
            LowWindMap = 140
            HightWindMap = 150
        ElseIf V >= 150 And V < 160 Then
            wsOffsetCC = 26
            LowWindMap = 150
            HightWindMap = 160
        ElseIf V >= 160 And V < 180 Then
            wsOffsetCC = 31
            LowWindMap = 160
            HightWindMap = 180
        ElseIf V >= 180 And V < 200 Then
            wsOffsetCC = 36
            LowWindMap = 180
            HightWindMap = 200
        Else
            wsOffsetCC = 36
            LowWindMap = 180
            HightWindMap = 200
        End If

        ' Shifts to the zone's column within the bracket. For example V = 125 with zone 2 gives 11
        ' + 1 = 12, and its higher-speed partner is column 17.
        wsOffsetCC += (Zone - 1)

        ' Rows start at 6. Each height band spans 14 rows (seven slope bands of two load-case
        ' rows), and the band 14 rows further down is the next lower height.
        Dim MeanRowOffest As Integer = 6
        Dim WindPRow As Single

        ' Buildings above 160 ft get 0 for every zone and load case, so every roof pressure
        ' becomes zero.
        If H() > 160 Then
            Return 0
        ElseIf H() <= 160 And H() > 150 Then
            LowWindPress = 160
            HightWindPress = 150
        ElseIf H() <= 150 And H() > 140 Then
            LowWindPress = 150
            HightWindPress = 140
            MeanRowOffest += 14
        ElseIf H() <= 140 And H() > 130 Then
            LowWindPress = 140
            HightWindPress = 130
            MeanRowOffest += 28
        ElseIf H() <= 130 And H() > 120 Then
            LowWindPress = 130
            HightWindPress = 120
            MeanRowOffest += 42
        ElseIf H() <= 120 And H() > 110 Then
            LowWindPress = 120
            HightWindPress = 110
            MeanRowOffest += 56
        ElseIf H() <= 110 And H() > 100 Then
            LowWindPress = 110
            HightWindPress = 100
            MeanRowOffest += 70
        ElseIf H() <= 100 And H() > 90 Then
            LowWindPress = 100
            HightWindPress = 90
            MeanRowOffest += 84
        ElseIf H() <= 90 And H() > 80 Then
            LowWindPress = 90
            HightWindPress = 80
            MeanRowOffest += 98
        ElseIf H() <= 80 And H() > 70 Then
            LowWindPress = 80
            HightWindPress = 70
            MeanRowOffest += 112
        ElseIf H() <= 70 And H() > 60 Then
            LowWindPress = 70
            HightWindPress = 60
            MeanRowOffest += 126
        ElseIf H() <= 60 And H() > 50 Then
            LowWindPress = 60
            HightWindPress = 50
            MeanRowOffest += 140
        ElseIf H() <= 50 And H() > 40 Then
            LowWindPress = 50
            HightWindPress = 40
            MeanRowOffest += 154
        ElseIf H() <= 40 And H() > 30 Then
            LowWindPress = 40
            HightWindPress = 30
            MeanRowOffest += 168
        ElseIf H() <= 30 And H() > 20 Then
            LowWindPress = 30
            HightWindPress = 20
            MeanRowOffest += 182
        ElseIf H() <= 20 And H() > 15 Then
            LowWindPress = 20
            HightWindPress = 15
            MeanRowOffest += 196
        ElseIf H() <= 15 Then
            LowWindPress = 15
            HightWindPress = 15
            MeanRowOffest += 210
        End If

        ' Each slope band adds 2 rows. At 9.46° or less both slope bounds are 9.46, so the slope
        ' interpolation collapses to a single row.
        If Slope() <= 9.46 Then
            LowSlope = 9.46
            HightSlope = 9.46
        ElseIf Slope() <= 14 Then
            LowSlope = 9.46
            HightSlope = 14
        ElseIf Slope() <= 18.4 Then
            LowSlope = 14
            HightSlope = 18.4
            MeanRowOffest += 2
        ElseIf Slope() <= 22.6 Then
            LowSlope = 18.4
            HightSlope = 22.6
            MeanRowOffest += 4
        ElseIf Slope() <= 26.6 Then
            LowSlope = 22.6
            HightSlope = 26.6
            MeanRowOffest += 6
        ElseIf Slope() <= 36.9 Then
            LowSlope = 26.6
            HightSlope = 36.9
            MeanRowOffest += 8
        ElseIf Slope() <= 45 Then
            LowSlope = 36.9
            HightSlope = 45
            MeanRowOffest += 10
        End If

        ' Load case 1 reads the first row of the slope pair and any other value reads the second.
        If LoadCase_0or1 <> 1 Then MeanRowOffest += 1

        ' Worked case: H = 35, slope 20°, load case 0 gives 6 + 168 + 4 + 1 = 179. The rows read
        ' are then 179, 181, 193 and 195.
        Dim MainString As String = Table.Rows(MeanRowOffest)(wsOffsetCC)

        ' "NA" in the base cell ends the lookup with 0, which the report notes as not applicable.
        ' Only this cell is checked for "NA".
        If UCase(MainString) = "NA" Then
            Return 0
        End If

        WindPRow = Val(MainString)
        LowLower = Table.Rows(MeanRowOffest)(wsOffsetCC + 5)
        ' Interpolates over speed at the upper height and lower slope. The main cell is parsed
        ' with Val and its higher-speed partner is converted implicitly.
        LowUpper = ValretroFunctions.Interpolate_LinLin(LowWindMap, V, HightWindMap, WindPRow, LowLower, True)

        ' For low slopes the same value stands in for the upper-slope row; otherwise the row two
        ' below supplies it.
        If Slope() <= 9.46 Then
            HighLower = LowUpper
        Else
            WindPRow = Table.Rows(MeanRowOffest + 2)(wsOffsetCC)
            LowLower = Table.Rows(MeanRowOffest + 2)(wsOffsetCC + 5)
            HighLower = ValretroFunctions.Interpolate_LinLin(LowWindMap, V, HightWindMap, WindPRow, LowLower, True)
        End If
        ' HighUpper now holds the value at the upper height of the band for the actual slope.
        HighUpper = ValretroFunctions.Interpolate_LinLin(LowSlope, Slope(), HightSlope, LowUpper, HighLower, True)

        ' At 15 ft or less the upper-height results are reused as the lower-height pair. That
        ' makes the final height interpolation a no-op between equal bounds.
        If H() <= 15 Then
            LowLower = LowUpper
            LowUpper = HighLower
        Else
            ' Repeats the speed interpolation on the next lower height band, 14 and 16 rows down.
            WindPRow = Table.Rows(MeanRowOffest + 14)(wsOffsetCC)
            LowLower = Table.Rows(MeanRowOffest + 14)(wsOffsetCC + 5)
            LowLower = ValretroFunctions.Interpolate_LinLin(LowWindMap, V, HightWindMap, WindPRow, LowLower, True)

            If Slope() <= 9.46 Then
                LowUpper = LowLower
            Else
                WindPRow = Table.Rows(MeanRowOffest + 16)(wsOffsetCC)
                LowUpper = Table.Rows(MeanRowOffest + 16)(wsOffsetCC + 5)
                LowUpper = ValretroFunctions.Interpolate_LinLin(LowWindMap, V, HightWindMap, WindPRow, LowUpper, True)
            End If
        End If
        ' Slope interpolation at the lower height of the band.
        HighLower = ValretroFunctions.Interpolate_LinLin(LowSlope, Slope(), HightSlope, LowLower, LowUpper, True)

        ' Last step: height interpolation between the upper-height and lower-height results, at
        ' H().
        Return ValretroFunctions.Interpolate_LinLin(LowWindPress, H(), HightWindPress, HighUpper, HighLower, True)

    End Function
#End Region

#Region "Side Wall & Leeward Wall Pressures"
    ''' <summary>
    ''' Side wall pressure as a negative fraction of Ph, chosen by L/B. It also writes a "Ps" row
    ''' when an output collection is given. A nonzero PhOverride replaces Ph.
    ''' </summary>
    Private Function Side_Wall_Pressure(Optional Output As ClsOutput_Collection = Nothing, Optional PhOverride As Double = 0) As Double

        Dim L_B_Ratio = L() / B()
        Try
            Dim Coeff As Double
            Dim SourceStr As String
            ' L/B values between 1 and 2, and also those below 0.2 or above 5, fall through to the
            ' interpolation branch between 0.54 at L/B = 1 and 0.64 at L/B = 2.
            If (L_B_Ratio >= 0.2 And L_B_Ratio <= 1) Then
                Coeff = 0.54
                SourceStr = Ref.Ch27.Pt2.Ref + ": 0.2<= L/B <= 1, use 0.54*Ph"
            ElseIf (L_B_Ratio >= 2 And L_B_Ratio <= 5) Then
                Coeff = 0.64
                SourceStr = Ref.Ch27.Pt2.Ref + ": 2<= L/B <= 5, use 0.64*Ph"
            Else
                Coeff = ValretroFunctions.Interpolate_LinLin(1, L_B_Ratio, 2, 0.54, 0.64, True)
                SourceStr = Ref.Ch27.Pt2.Ref + ": 1 < L/B < 2, interpolate"
            End If

            ' The sign is flipped so the result is a suction. For example, Ph = 20 with L/B = 0.8
            ' gives −10.8.
            Dim Press = -If(PhOverride = 0, Ph, PhOverride) * Coeff

            Output?.Add("Ps", "Side Wall Press: " + SourceStr, Press, "ENGLISH", Unit.WindPress.Psf_KPa)

            Return Press
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Leeward wall pressure as a negative fraction of Ph, with coefficients falling from 0.38 to
    ''' 0.27 as L/B grows. It writes a "Pl" row when an output collection is given.
    ''' </summary>
    Private Function Leeward_Wall_Pressure(Optional Output As ClsOutput_Collection = Nothing, Optional PhOverride As Double = 0) As Double

        Dim L_B_Ratio = L() / B()
        Try

            Dim Coeff As Double
            Dim SourceStr As String
            If (L_B_Ratio >= 0.2 And L_B_Ratio <= 1) Then
                Coeff = 0.38
                SourceStr = Ref.Ch27.Pt2.Ref + " : 0.2<= L/B <= 1, use 0.38*Ph"
            ElseIf (L_B_Ratio >= 2 And L_B_Ratio <= 5) Then
                Coeff = 0.27
                SourceStr = Ref.Ch27.Pt2.Ref + " : 2<= L/B <= 5, use 0.27*Ph"
            Else
                Coeff = ValretroFunctions.Interpolate_LinLin(1, L_B_Ratio, 2, 0.38, 0.27, True)
                SourceStr = Ref.Ch27.Pt2.Ref + " : 1 < L/B < 2, interpolate"
            End If

            ' Only a positive override replaces Ph here. For example, Ph = 20 with L/B = 1 gives
            ' −7.6.
            Dim Press = -If(PhOverride > 0, PhOverride, Ph) * Coeff
            Output?.Add("Pl", "Leeward Wall Press: " + SourceStr, Press, "ENGLISH", Unit.WindPress.Psf_KPa)
            Return Press
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Roof"
    ''' <summary>
    ''' Only the exact ParRidge label goes to the parallel-to-ridge path. Every other label,
    ''' including the "Wind Dir" forms, goes to the normal-to-ridge method, which can itself fall
    ''' back to the parallel path.
    ''' </summary>
    Private Function Cp_Roof(Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        If Wind_Direction = ParRidge Then
            Return Cp_Roof_ParRidge(Panels)
        Else
            Return Cp_Roof_NormRidge(Panels)
        End If
    End Function

    ''' <summary>
    ''' Builds roof and overhang coefficients for wind along the ridge, branching on roof type.
    ''' Overhang tops and roof surfaces go through Determine_Roof_Cp_ParRidge, which zones them by
    ''' distance from the windward edge. Overhang bottoms and soffits on the windward face get a
    ''' flat 0.75·|Pz3| pair. Unknown roof types return an empty collection flagged for parallel
    ''' criteria.
    ''' </summary>
    Private Function Cp_Roof_ParRidge(Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim Cps As New ClsCp_Roof_Collection(Wind_Direction)

        ' Marks the collection so later element creation applies the parallel-to-ridge rules.
        Cps.UseParRidgeCriteria = True

        'Used for Mansard Tpoi Overhang Coeff
        Dim Tpos As Double = 0.75 * Math.Abs(Pz3(1)) 'Leeward
        ' Index 1 (load case 1) feeds the positive value and index 0 (load case 0) the negative
        ' one, both as magnitudes scaled by 0.75.
        Dim Tnegs As Double = 0.75 * Math.Abs(Pz3(0)) '- def is Windward

        With Cps
            ' The roof type must match one of these strings exactly. Anything else adds nothing.
            Select Case Building.RoofType
                Case "Monoslope", "Flat"
                    ' Panels are picked by component type and location key. The top and bottom
                    ' faces of the same overhang therefore land in separate sets.
                    Dim PanelsOHPosY = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang" AndAlso x.Location = "OH_+Y")
                    Dim PanelsOHNegY = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang" AndAlso x.Location = "OH_-Y")
                    Dim PanelsOHPosX = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang" AndAlso x.Location = "OH_+X")
                    Dim PanelsOHNegX = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang" AndAlso x.Location = "OH_-X")


                    Dim PanelsBotOHNegX = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang Bottom" AndAlso x.Location = "OH_-X")
                    Dim PanelsBotOHNegY = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang Bottom" AndAlso x.Location = "OH_-Y")
                    Dim PanelsBotOHPosY = Panels.Filtered(Function(x) x.MWFRSComponent = "Overhang Bottom" AndAlso x.Location = "OH_+Y")

                    Dim OH_X = OH_Find("OH_X")
                    Dim OH_Y = OH_Find("OH_Y")

                    Dim ohnx = OH_Find("OH_X")
                    Dim ohny = OH_Find("OH_Y")

                    ' For flat and monoslope roofs the whole roof is one panel set labelled "All".
                    Dim PanelsRoof = Panels.Find_Panels(Functions_ZalsaFen.List_Roof(), 0)

                    'This method is similar to CH28 except for the peak height value we use
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-X", PanelsOHNegX), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-Y", PanelsOHNegY), ohny.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+Y", PanelsOHPosY), OH_Y.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+X", PanelsOHPosX), OH_X.GCPI)

                    ' Inside Cp_Roof_ParRidge only the ParRidge case can normally occur. The Ridge
                    ' and Eave cases apply only when this method is reached with one of those
                    ' labels.
                    Select Case Wind_Direction
                        Case ParRidge
                            Select Case ohnx.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot_-X", "Overhang Bottom -X (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsBotOHNegX, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit_-X", "Soffit -X (Windward Face only)", 0, ohnx.Width, Tpos, Tnegs, PanelsBotOHNegX, ohnx.GCPI, "", False)
                                Case Else
                            End Select
                        Case Ridge
                            Select Case ohny.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot_-Y", "Overhang Bottom -Y (Windward Face Only)", 0, ohny.Width, Tpos, Tnegs, PanelsBotOHNegY, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit_-Y", "Soffit -Y (Windward Face only)", 0, ohny.Width, Tpos, Tnegs, PanelsBotOHNegY, ohny.GCPI, "", False)
                                Case Else
                            End Select
                        Case Eave
                            Select Case OH_Y.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot_+Y", "Overhang Bottom +Y (Windward Face Only)", 0, OH_Y.Width, Tpos, Tnegs, PanelsBotOHPosY, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit_+Y", "Soffit +Y (Windward Face only)", 0, OH_Y.Width, Tpos, Tnegs, PanelsBotOHPosY, OH_Y.GCPI, "", False)
                                Case Else
                            End Select
                    End Select

                    ' The roof itself passes Nothing as the internal-pressure value, unlike the
                    ' overhang tops, which pass their overhang's GCPI.
                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof", "All", PanelsRoof), Nothing)

                ' Gabled roofs split overhang corner panels by corner key and keep only those
                ' whose description is "Overhang" for the tops. Only the two long roof planes (±Y)
                ' are zoned.
                Case "Gabled", "MultiGabled"

                    Dim PanelsOHPosY = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim PanelsOHNegY = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim PanelSoffitY = Panels.Find_Panels("Soffit_-Y", 0, 0)
                    Dim PanelOHPnPx = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_+X+Y", 0, 0), New String() {"Overhang Bottom"})
                    Dim PanelOHPnNx = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_+X-Y", 0, 0), New String() {"Overhang Bottom"})
                    Dim PanelOHNnPx = Panels.Find_Panels("OH_-X+Y", 0, 0)
                    Dim PanelOHNnNx = Panels.Find_Panels("OH_-X-Y", 0, 0)
                    Dim ohpx = OH_Find("OH_+X")
                    Dim ohpy = OH_Find("OH_+Y")
                    Dim ohnx = OH_Find("OH_-X")
                    Dim ohny = OH_Find("OH_-Y")
                    Dim RoofLocs As New List(Of Object) From {"Roof_+X", "Roof_-X", "Roof_+Y", "Roof_-Y"}

                    Dim PanelsRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim PanelsRoofPy = Panels.Find_Panels("Roof_+Y", 0, 0)

                    ' Corner overhangs take the GCPI of the ±X overhang on their own side.
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+X+Y", Functions_ZalsaFen.[In](PanelOHPnPx, New String() {"Overhang"})), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+X-Y", Functions_ZalsaFen.[In](PanelOHPnNx, New String() {"Overhang"})), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-X+Y", Functions_ZalsaFen.[In](PanelOHNnPx, New String() {"Overhang"})), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-X-Y", Functions_ZalsaFen.[In](PanelOHNnNx, New String() {"Overhang"})), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-Y", Functions_ZalsaFen.[In](PanelsOHNegY, New String() {"Overhang"})), ohny.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+Y", Functions_ZalsaFen.[In](PanelsOHPosY, New String() {"Overhang"})), ohpy.GCPI)

                    Select Case Wind_Direction
                        Case ParRidge
                            Select Case ohnx.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, Functions_ZalsaFen.[In](PanelOHNnPx, New String() {"Overhang Bottom"}), 0, "", False)
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, Functions_ZalsaFen.[In](PanelOHNnNx, New String() {"Overhang Bottom"}), 0, "", False)
                                Case "Soffit"
                            End Select
                        Case Ridge
                            Select Case ohny.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohny.Width, Tpos, Tnegs, Functions_ZalsaFen.[In](PanelsOHNegY, New String() {"Overhang Bottom"}), 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit", "Soffit", 0, ohny.Width, Tpos, Tnegs, Functions_ZalsaFen.[In](PanelSoffitY, New String() {"Soffit"}), ohny.GCPI, "", False)
                            End Select
                    End Select

                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "+Y", PanelsRoofPy), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "-Y", PanelsRoofNy), Nothing)

                ' Hipped roofs zone all four roof planes, with the ±X planes labelled as hipped
                ' ends. Overhang bottoms on the windward face reuse the corner overhang panel
                ' sets.
                Case "Hipped"
                    Dim PanelsOHPosYPosX = Panels.Find_Panels("OH_+Y+X", 0, 0)
                    Dim PanelsOHPosYNegX = Panels.Find_Panels("OH_+Y-X", 0, 0)
                    Dim PanelsOHNegYPosX = Panels.Find_Panels("OH_-Y+X", 0, 0)
                    Dim PanelsOHNegYNegX = Panels.Find_Panels("OH_-Y-X", 0, 0)
                    Dim PanelsOHPosXPosY = Panels.Find_Panels("OH_+X+Y", 0, 0)
                    Dim PanelsOHPosXNegY = Panels.Find_Panels("OH_+X-Y", 0, 0)
                    Dim PanelsOHNegXPosY = Panels.Find_Panels("OH_-X+Y", 0, 0)
                    Dim PanelsOHNegXNegY = Panels.Find_Panels("OH_-X-Y", 0, 0)
                    Dim PanelsSoffitPosY = Panels.Find_Panels("Soffit_+Y", 0, 0)
                    Dim PanelsSoffitNegY = Panels.Find_Panels("Soffit_-Y", 0, 0)
                    Dim PanelsSoffitPosX = Panels.Find_Panels("Soffit_+X", 0, 0)
                    Dim PanelsSoffitNegX = Panels.Find_Panels("Soffit_-X", 0, 0)
                    Dim ohpx = OH_Find("OH_+X")
                    Dim ohpy = OH_Find("OH_+Y")
                    Dim ohnx = OH_Find("OH_-X")
                    Dim ohny = OH_Find("OH_-Y")
                    Dim PanelsRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim PanelsRoofPy = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Dim PanelsRoofNx = Panels.Find_Panels("Roof_-X", 0, 0)
                    Dim PanelsRoofPx = Panels.Find_Panels("Roof_+X", 0, 0)

                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-X", PanelsOHNegXPosY), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-X", PanelsOHNegXNegY), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-Y", PanelsOHNegYPosX), ohny.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "-Y", PanelsOHNegYNegX), ohny.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+Y", PanelsOHPosYPosX), ohpy.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+Y", PanelsOHPosYNegX), ohpy.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+X", PanelsOHPosXPosY), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top", "+X", PanelsOHPosXNegY), ohpx.GCPI)

                    Select Case Wind_Direction
                        Case ParRidge
                            Select Case ohnx.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsOHNegXPosY, 0, "", False)
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsOHNegXNegY, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit", "Soffit (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsSoffitNegX, ohnx.GCPI, "", False)
                            End Select
                        Case Ridge
                            Select Case ohny.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohny.Width, Tpos, Tnegs, PanelsOHNegYPosX, 0, "", False)
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohny.Width, Tpos, Tnegs, PanelsOHNegYNegX, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit", "Soffit (Windward Face only)", 0, ohny.Width, Tpos, Tnegs, PanelsSoffitNegY, ohny.GCPI, "", False)
                            End Select
                    End Select

                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "+Y", PanelsRoofPy), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "-Y", PanelsRoofNy), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Hip_End", "Hipped End ", "+X", PanelsRoofPx), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Hip_End", "Hipped End ", "-X", PanelsRoofNx), Nothing)

                ' Mansard roofs zone the two sloped ±Y planes and the flat top, which is looked up
                ' by the literal key "RoofLocations.Flat".
                Case "Mansard"
                    Dim PanelsOHPosY = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim PanelsOHNegY = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim PanelsOHPosX = Panels.Find_Panels("OH_+X", 0, 0)
                    Dim PanelsOHNegX = Panels.Find_Panels("OH_-X", 0, 0)
                    Dim PanelsOHPnPy = Panels.Find_Panels("OH_+X+Y", 0, 0)
                    Dim PanelsOHPnNy = Panels.Find_Panels("OH_+X-Y", 0, 0)
                    Dim PanelsOHNnPy = Panels.Find_Panels("OH_-X+Y", 0, 0)
                    Dim PanelsOHNnNy = Panels.Find_Panels("OH_-X-Y", 0, 0)
                    Dim ohpx = OH_Find("OH_+X")
                    Dim ohpy = OH_Find("OH_+Y")
                    Dim ohnx = OH_Find("OH_-X")
                    Dim ohny = OH_Find("OH_-Y")
                    Dim PanelsRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim PanelsRoofPy = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Dim PanelsRoofFlat = Panels.Find_Panels("RoofLocations.Flat", 0, 0)

                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+Y", PanelsOHPosY), ohpy.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-Y", PanelsOHNegY), ohny.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+X", PanelsOHPosX), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-X", PanelsOHNegX), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+X-Y", PanelsOHPnNy), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "+X+Y", PanelsOHPnPy), ohpx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-X+Y", PanelsOHNnPy), ohnx.GCPI)
                    .Add(Determine_Roof_Cp_ParRidge("OH_Top", "Overhang Top ", "-X-Y", PanelsOHNnNy), ohnx.GCPI)

                    Select Case Wind_Direction
                        Case ParRidge
                            Select Case ohnx.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsOHNegX, 0, "", False)
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsOHNnNy, 0, "", False)
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohnx.Width, Tpos, Tnegs, PanelsOHNnPy, 0, "", False)
                                Case "Soffit"
                            End Select
                        Case Ridge
                            Select Case ohny.OverhangType
                                Case "Overhang"
                                    .Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, ohny.Width, Tpos, Tnegs, PanelsOHNegY, 0, "", False)
                                Case "Soffit"
                                    .Add_Norm("Soffit", "Soffit (Windward Face only)", 0, ohny.Width, Tpos, Tnegs, PanelsOHNegY, ohny.GCPI, "", False)
                            End Select
                    End Select

                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "+Y", PanelsRoofPy), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "-Y", PanelsRoofNy), Nothing)
                    .Add(Determine_Roof_Cp_ParRidge("Roof", "Roof ", "Flat", PanelsRoofFlat), Nothing)
                ' Unlisted roof types, such as Domed, produce an empty collection.
                Case Else

            End Select
        End With

        Return Cps

    End Function

    ''' <summary>
    ''' Splits each panel into up to three strips by distance x from the windward edge: 0–h/2 gets
    ''' Pz3, h/2–h gets Pz4, and h and beyond gets Pz5, where h is H_mean. Each strip carries load
    ''' case 1 as positive and load case 0 as negative. A panel crossing a boundary is cut so the
    ''' strips do not overlap.
    ''' </summary>
    Private Function Determine_Roof_Cp_ParRidge(Var As String, Desc As String, Loc As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection

        ' The zone limits come from the constructor's mean height, not from H(). A different
        ' H_mean therefore moves every boundary.
        Dim Ht_Mean_Over_2 As Double = H_mean / 2.0
        Dim Ht_Mean As Double = H_mean

        Dim L_building As Double = Building.L_WidthParToWind(Wind_Direction)

        Dim setBackSet = False

        ' Reading Pz3–Pz5 here requires Generate_Output to have filled them first.
        Dim TposLIPH As Double = Pz3(1)
        Dim TnegLIPH As Double = Pz3(0)

        Dim TposLIPH_Over_2 As Double = Pz4(1)
        Dim TnegLIPH_Over_2 As Double = Pz4(0)

        Dim TposGTLIPH As Double = Pz5(1)
        Dim TnegGTLIPH As Double = Pz5(0)

        'Elements need to be Created from the center of the ridge to the final point.
        'Each panel will be trimmed as to not create overlapping panels.

        Dim Cps As New ClsCp_Roof_Collection(Wind_Direction)

        ' Panel coordinates are converted to distances measured downwind from the windward edge,
        ' including the overhang, by adding or subtracting StartDepth.
        For Each Panel In Panels

            Dim StartDepth As Double
            Dim X_min, X_max As Double
            ' Labels outside these four pairs leave StartDepth and the x range at 0. Such panels
            ' then fall only into the first zone.
            Select Case Wind_Direction
                Case ParRidge, "Wind Dir +X"
                    ' For L-shaped buildings the offset depends on which wing the panel belongs
                    ' to, judged by its location key and using the LShaped dimensions.
                    If Building.BuildingType = "L Shaped" Then
                        Dim OH_End1 = Overhangs.End1_NegY()
                        StartDepth = If(Panel.Location = "RoofLocations.End2" Or
                                        Panel.Location = "OH_END2_-X" Or
                                        Panel.Location = "Roof_-X" Or
                                        Panel.Location = "Roof_+X" Or
                                        Panel.Location = "OH_-X" Or
                                        Panel.Location = "OH_+X",
                                        Building.LShaped.L4.Feet / 2 + OH_End1.Width,
                                        Building.LShaped.L2.Feet - Building.LShaped.L4.Feet / 2 + OH_End1.Width)
                    Else
                        ' Half the building length plus the windward (−X) overhang width. For
                        ' example L = 100 and a 2 ft overhang give 52, so a panel spanning −52 to
                        ' −40 maps to x = 0–12.
                        StartDepth = L_building / 2 + Overhangs.NegX.Width
                    End If
                    X_min = Panel.X_min() + StartDepth
                    X_max = Panel.X_max() + StartDepth
                ' Wind toward −X measures from the +X edge, so coordinates are subtracted and the
                ' min and max swap roles.
                Case ParRidge & " -X", "Wind Dir -X"
                    If Building.BuildingType = "L Shaped" Then
                        Dim OH_End1 = Overhangs.End1_NegY()
                        StartDepth = If(Panel.Location = "RoofLocations.End2" Or
                                        Panel.Location = "OH_END2_-X" Or
                                        Panel.Location = "Roof_-X" Or
                                        Panel.Location = "Roof_+X" Or
                                        Panel.Location = "OH_-X" Or
                                        Panel.Location = "OH_+X",
                                        Building.LShaped.L4.Feet / 2 + OH_End1.Width,
                                        Building.LShaped.L4.Feet / 2 + OH_End1.Width)
                    Else
                        StartDepth = L_building / 2 + Overhangs.PosX.Width
                    End If
                    ' Flipping keeps X_min ≤ X_max: the panel's largest coordinate becomes its
                    ' smallest distance.
                    X_min = StartDepth - Panel.X_max()
                    X_max = StartDepth - Panel.X_min()
                ' Wind along +Y uses the panel's Y extent and the −Y overhang.
                Case Ridge, "Wind Dir +Y"
                    If Building.BuildingType = "L Shaped" Then
                        StartDepth = Building.LShaped.L3.Feet - Building.LShaped.L1.Feet / 2 + Overhangs.NegY.Width
                    Else
                        StartDepth = L_building / 2 + Overhangs.NegY.Width
                    End If
                    X_min = Panel.Y_min() + StartDepth
                    X_max = Panel.Y_max() + StartDepth
                ' The Eave label is measured from the +Y side, mirroring the −X case.
                Case Eave, "Wind Dir -Y"
                    If Building.BuildingType = "L Shaped" Then
                        StartDepth = Building.LShaped.L1.Feet / 2 + Overhangs.Walls.Width
                    Else
                        StartDepth = L_building / 2 + Overhangs.PosY.Width
                    End If
                    X_min = StartDepth - Panel.Y_max()
                    X_max = StartDepth - Panel.Y_min()
            End Select

            ' With h = 30, a panel at x = 12–42 gets three strips: 12–15 (Pz3), 15–30 (Pz4) and
            ' 30–42 (Pz5). A panel at x = 0–12 gets only the first.
            If X_min < Ht_Mean_Over_2 Then 'x1 >= 0 And x2 < 0.5h

                Dim Panelsp = Panel.Split_Panels_For_Range(Wind_Direction, Math.Max(0, X_min), Math.Min(Ht_Mean_Over_2, X_max), StartDepth)

                Dim Note As String = ""
                If setBackSet Then Note = "**"

                Cps.Add_Par(Var, Note + Desc, Loc, 0, "0", H_mean / 2, "h/2", Math.Max(0, X_min), Math.Min(Ht_Mean_Over_2, X_max), TposLIPH, TnegLIPH, Panelsp, Nothing, False)

            End If

            ' The middle strip needs overlap with [h/2, h). A panel wholly beyond h skips it.
            If X_min < Ht_Mean And X_max >= Ht_Mean_Over_2 Then 'x1 < h AND x2 >= 0.5h

                Dim Panelsp = Panel.Split_Panels_For_Range(Wind_Direction, Math.Max(H_mean / 2, X_min), Math.Min(Ht_Mean, X_max), StartDepth)
                Cps.Add_Par(Var, Desc, Loc, H_mean / 2, "h/2", H_mean, "h", Math.Max(H_mean / 2, X_min), Math.Min(Ht_Mean, X_max), TposLIPH_Over_2, TnegLIPH_Over_2, Panelsp, Nothing, False)

            End If

            ' The last strip is open-ended: it runs to the panel's own far edge, while 2h is
            ' passed only as a label bound.
            If X_max >= Ht_Mean Then
                Dim Panelsp = Panel.Split_Panels_For_Range(Wind_Direction, Math.Max(Ht_Mean, X_min), X_max, StartDepth)
                Cps.Add_Par(Var, Desc, Loc, H_mean, "h", 2 * H_mean, "2h", Math.Max(Ht_Mean, X_min), X_max, TposGTLIPH, TnegGTLIPH, Panelsp, Nothing, False)
            End If

        Next

        Return Cps

    End Function

    ''' <summary>
    ''' Builds roof and overhang coefficients for wind normal to the ridge. The windward part takes
    ''' Pz1 and the leeward part Pz2, with overhang bottoms at 0.75·|Pz1|. Region limits are
    ''' measured from the windward overhang edge. L-shaped buildings return an empty collection, and
    ''' slopes under 10° are handed to the parallel-to-ridge method.
    ''' </summary>
    Private Function Cp_Roof_NormRidge(Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim Cps As New ClsCp_Roof_Collection(Wind_Direction)

        If Building.BuildingType <> "L Shaped" Then
            ' If Slope >= 10 and <= 45 Deg in most roofs NORMAL to Ridge the center of ridge coeff will be to the middle of the 
            ' building L/2 and this value is set by ParRidge Option.
            ' if the slope is less than 10 deg the the Building is treated as flat (normal or parallel)
            If Building.Slope_Deg >= 10 Then
                ' Turns off the parallel-to-ridge rules that Cp_Roof_ParRidge would set.
                Cps.UseParRidgeCriteria = False

                Dim Tpos As Double
                Dim Tneg As Double
                ' L_building becomes the full roof-plus-overhang depth along the wind, used as the
                ' far limit for side overhang tops.
                Dim L_building As Double = L_ParWind()

                'Used for Mansard Tpoi Overhang Coeff
                Dim Tpos3 As Double = 0.75 * Math.Abs(Pz1(1)) 'Leeward
                Dim Tneg3 As Double = 0.75 * Math.Abs(Pz1(0))  '- def is Windward

                ' OH_Windward and OH_Leeward are each called twice here. They are tested for
                ' Nothing before their width is added.
                If OH_Windward() IsNot Nothing Then L_building = L_building + OH_Windward.Width
                If OH_Leeward() IsNot Nothing Then L_building = L_building + OH_Leeward.Width

                ' Exact roof-type strings again. "MultiGabled" has no branch here, so it yields an
                ' empty collection when the slope is 10° or more.
                Select Case Building.RoofType
                    Case "Monoslope", "Flat"
                        Dim PanelsOHPosY = Panels.Find_Panels("OH_+Y", 0, 0)
                        Dim PanelsOHNegY = Panels.Find_Panels("OH_-Y", 0, 0)
                        Dim PanelsOHPosX = Panels.Find_Panels("OH_+X", 0, 0)
                        Dim PanelsOHNegX = Panels.Find_Panels("OH_-X", 0, 0)
                        Dim PanelRoofNy As ClsPanel_Collection

                        Dim ohpx = OH_Find("OH_+X")
                        Dim ohpy = OH_Find("OH_+Y")
                        Dim ohnx = OH_Find("OH_-X")
                        Dim ohny = OH_Find("OH_-Y")

                        ' Each direction case sets Tpos and Tneg itself. A label not listed here
                        ' adds nothing.
                        Select Case Wind_Direction
                            Case Ridge
                                Tpos = Pz1(0)
                                Tneg = Pz1(1)
                                ' Overhang Normal to Ridge
                                If ohpy.OverhangType <> "None" Then
                                    ' The bottom surface is built from the −Y overhang panels:
                                    ' relabelled "Overhang Bottom", flipped about Y, and given the
                                    ' 0.75·|Pz1| pair.
                                    Dim piRNegY As ClsPanel_Collection = PanelsOHNegY.Clone
                                    piRNegY.Chg_Desc("Overhang Bottom")
                                    piRNegY.Flip_About_Y()
                                    Cps.Add_Norm("OH_Bot_-Y", "Overhang Coefficient Bottom Surface (Windward Only)", 0, OH_Windward.Width, Tpos3, Tneg3, piRNegY, 0, "", False)
                                    Cps.Add_Norm("OH_Top_-Y", "Overhang Coefficient Top Windward Edge", 0, OH_Windward.Width, Tpos, Tneg, PanelsOHNegY, 0, "", False)
                                End If
                                If ohpx.OverhangType <> "None" Then Cps.Add_Norm("OH_Top_+X", "Overhang Coefficient Top +X Edge", 0, L_building, Tpos, Tneg, PanelsOHPosX, 0, "", False)
                                If ohnx.OverhangType <> "None" Then Cps.Add_Norm("OH_Top_-X", "Overhang Coefficient Top -X Edge", 0, L_building, Tpos, Tneg, PanelsOHNegX, 0, "", False)
                                'Overhang Top -Y
                                Dim GCPIByOHType As Double
                                If ohny.OverhangType <> "None" Then
                                    If ohny.OverhangType = "Overhang" Then
                                        GCPIByOHType = 0
                                    ElseIf ohny.OverhangType = "Soffit" Then
                                        GCPIByOHType = 0
                                    End If
                                    ' This top region is limited to the last ohpy.Width of the
                                    ' depth, so it covers only the downwind overhang strip. Both
                                    ' overhang types give an internal value of 0.
                                    Cps.Add_Norm("OH_Top_+Y", "Overhang Coefficient Top +Y Edge", L_building - ohpy.Width, L_building, Tpos, Tneg, PanelsOHPosY, GCPIByOHType, "", False)
                                End If
                                'Roof
                                PanelRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                                ' The roof region starts after the windward overhang and spans the
                                ' full length parallel to the wind.
                                Cps.Add_Norm("Roof_LW", "Roof Coefficient (Leeward)", OH_Windward.Width, L_ParWind() + OH_Windward.Width, Tpos, Tneg, PanelRoofNy, Nothing, "", False)
                            Case Eave
                                ' The Eave label uses the Pz2 pair throughout, with the +Y
                                ' overhang on the windward side.
                                Tpos = Pz2(0)
                                Tneg = Pz2(1)
                                ' Overhang Normal to Eave - Risk is Category 2

                                If ohpy.OverhangType <> "None" Then
                                    Select Case ohpy.OverhangType
                                        Case "Soffit"
                                            Dim piROPosY = Panels.Find_Panels("Soffit", 0, 0)
                                            piROPosY.Chg_Desc("Overhang Soffit")
                                            piROPosY.Flip_About_Y()
                                            Cps.Add_Norm("OH_Soffit", "Overhang Coefficient for Soffit", 0, ohpy.Width, Tpos3, Tneg3, piROPosY, Nothing, "", False)
                                            Cps.Add_Norm("OH_Top_+Y", "Overhang Coefficient Top Windward Edge", 0, ohpy.Width, Tpos, Tneg, PanelsOHPosY, Nothing, "", False)
                                        Case "Overhang"
                                            Dim piROPosY1 = PanelsOHPosY.Clone
                                            piROPosY1.Chg_Desc("Overhang Bottom")
                                            piROPosY1.Flip_About_Y()
                                            Cps.Add_Norm("OH_Bot_+Y", "Overhang Coefficient Bottom Surface (Windward Only)", 0, OH_Windward.Width, Tpos3, Tneg3, piROPosY1, 0, "", False)
                                            Cps.Add_Norm("OH_Top_+Y", "Overhang Coefficient Top Windward Edge", 0, ohpy.Width, Tpos, Tneg, PanelsOHPosY, 0, "", False)
                                        Case Else
                                    End Select
                                End If
                                If ohpx.OverhangType <> "None" Then Cps.Add_Norm("OH_Top_+X", "Overhang Coefficient Top +X Edge", 0, L_building, Tpos, Tneg, PanelsOHPosX, 0, "", False)
                                If ohnx.OverhangType <> "None" Then Cps.Add_Norm("OH_Top_-X", "Overhang Coefficient Top -X Edge", 0, L_building, Tpos, Tneg, PanelsOHNegX, 0, "", False)
                                If ohpy.OverhangType <> "None" Then
                                    Cps.Add_Norm("OH_Top_+Y", "Overhang Coefficient Top +Y Edge", L_building - ohny.Width, L_building, Tpos, Tneg, PanelsOHNegY, 0, "", False)
                                End If
                                'Roof
                                PanelRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                                Cps.Add_Norm("Roof", "Roof Coefficient (Windward)", OH_Windward.Width, L_ParWind() + OH_Windward.Width, Tpos, Tneg, PanelRoofNy, Nothing, "", False)
                            ' Wind along the ridge discards anything built so far and uses the
                            ' parallel-to-ridge result instead.
                            Case ParRidge
                                Cps = Cp_Roof_ParRidge(Panels)
                        End Select

                    ' Gabled roofs split at the ridge. The windward half uses Pz1 from the
                    ' windward overhang edge to L/2 plus the overhang, and the leeward half
                    ' switches to Pz2.
                    Case "Gabled"
                        Dim PanelsOHPosY = Panels.Find_Panels("OH_+Y", 0, 0)
                        Dim PanelsOHNegY = Panels.Find_Panels("OH_-Y", 0, 0)
                        Dim PanelOHPnPy = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_+X+Y", 0, 0), New String() {"Overhang Bottom"})
                        Dim PanelOHPnNy = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_+X-Y", 0, 0), New String() {"Overhang Bottom"})
                        Dim PanelOHNnPy = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_-X+Y", 0, 0), New String() {"Overhang Bottom"})
                        Dim PanelOHNnNy = Functions_ZalsaFen.NotIn(Panels.Find_Panels("OH_-X-Y", 0, 0), New String() {"Overhang Bottom"})
                        Dim PanelSoffitNy = Panels.Find_Panels("Soffit_-Y", 0, 0)
                        Dim ohny = OH_Find("OH_-Y")
                        Dim PanelRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                        Dim PanelRoofPy = Panels.Find_Panels("Roof_+Y", 0, 0)

                        Select Case Wind_Direction
                            Case Ridge
                                ' Only the Ridge and ParRidge labels have cases here. Eave and the
                                ' "Wind Dir" labels add nothing for gabled roofs.
                                Tpos = Pz1(0)
                                Tneg = Pz1(1)

                                ' Overhang Normal to Ridge
                                If ohny.OverhangType = "Overhang" Then
                                    Dim piRNegY As ClsPanel_Collection = PanelsOHNegY.Clone
                                    piRNegY.Chg_Desc("Overhang Bottom")
                                    piRNegY.Flip_About_Y()
                                    Cps.Add_Norm("OH_Bot_-Y", "Overhang Coefficient Bottom Surface (Windward Only)", 0, ohny.Width, Tpos3, Tneg3, piRNegY, 0, "", False)
                                ElseIf ohny.OverhangType = "Soffit" Then
                                    Cps.Add_Norm("Soffit_-Y", "Overhang Coefficient Soffit -Y", 0, ohny.Width, Tpos3, Tneg3, PanelSoffitNy, ohny.GCPI, "", False)
                                End If
                                If ohny.OverhangType <> "None" Then
                                    Cps.Add_Norm("OH_Top_-Y", "Overhang Coefficient Top Windward Edge", 0, ohny.Width, Tpos, Tneg, PanelsOHNegY, ohny.GCPI, "", False)
                                    Cps.Add_Norm("OH_Top_+X-Y", "Overhang Coefficient Overhang +X-Y (Windward)", 0, L_ParWind() / 2 + ohny.Width, Tpos, Tneg, PanelOHPnNy, 0, "", False)
                                    Cps.Add_Norm("OH_Top_-X-Y", "Overhang Coefficient Overhang -X-Y (Windward)", 0, L_ParWind() / 2 + ohny.Width, Tpos, Tneg, PanelOHNnNy, 0, "", False)
                                End If
                                'Roof
                                PanelRoofNy.Flip_About_Y()
                                ' The windward roof runs from the windward overhang width to L/2 +
                                ' ohny.Width. For example L = 40 and a 2 ft overhang give 2–22.
                                Cps.Add_Norm("Roof_WW", "Roof Coefficient (Windward)", OH_Windward.Width, L_ParWind() / 2 + ohny.Width, Tpos, Tneg, PanelRoofNy, Nothing, "", False)

                                ' Tpos and Tneg are reassigned here, so everything added below
                                ' uses the leeward Pz2 pair.
                                Tpos = Pz2(0)
                                Tneg = Pz2(1)
                                If ohny.OverhangType <> "None" Then
                                    ' The leeward overhang is assumed to have the windward
                                    ' overhang's width (ohny.Width is used twice).
                                    Cps.Add_Norm("OH_Top_+Y", "Overhang Coefficient Top +Y (Leeward)", ohny.Width + L_ParWind(), ohny.Width * 2 + L_ParWind(), Tpos, Tneg, PanelsOHPosY, ohny.GCPI, "", False)
                                    Cps.Add_Norm("OH_Top_+X+Y", "Overhang Coefficient Overhang +X+Y (Leeward)", L_ParWind() / 2 + ohny.Width, L_ParWind() + ohny.Width * 2, Tpos, Tneg, PanelOHPnPy, 0, "", False)
                                    Cps.Add_Norm("OH_Top_-X+Y", "Overhang Coefficient Overhang -X+Y (Leeward)", L_ParWind() / 2 + ohny.Width, L_ParWind() + ohny.Width * 2, Tpos, Tneg, PanelOHNnPy, 0, "", False)
                                End If
                                ' The leeward roof region starts at L/2 without adding the
                                ' overhang width.
                                Cps.Add_Norm("Roof_LW", "Roof Coefficient (Leeward)", L_ParWind() / 2, L_ParWind() + ohny.Width * 2, Tpos, Tneg, PanelRoofPy, Nothing, "", False)
                            Case ParRidge
                                Cps = Cp_Roof_ParRidge(Panels)
                        End Select
                    ' Hipped roofs treat the ±Y planes like the gabled case. The hip ends (±X) are
                    ' zoned along the wind by Determine_Roof_Cp_ParRidge.
                    Case "Hipped"
                        Dim PanelsOHPosYPosX = Panels.Find_Panels("OH_+Y+X", 0, 0)
                        Dim PanelsOHPosYNegX = Panels.Find_Panels("OH_+Y-X", 0, 0)
                        Dim PanelsOHNegYPosX = Panels.Find_Panels("OH_-Y+X", 0, 0)
                        Dim PanelsOHNegYNegX = Panels.Find_Panels("OH_-Y-X", 0, 0)
                        Dim PanelsOHPosXPosY = Panels.Find_Panels("OH_+X+Y", 0, 0)
                        Dim PanelsOHPosXNegY = Panels.Find_Panels("OH_+X-Y", 0, 0)
                        Dim PanelsOHNegXPosY = Panels.Find_Panels("OH_-X+Y", 0, 0)
                        Dim PanelsOHNegXNegY = Panels.Find_Panels("OH_-X-Y", 0, 0)
                        Dim PanelsSoffitNegY = Panels.Find_Panels("Soffit_-Y", 0, 0)
                        Dim PanelRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                        Dim PanelsRoofPosY = Panels.Find_Panels("Roof_+Y", 0, 0)
                        Dim PanelsRoofPosX = Panels.Find_Panels("Roof_+X", 0, 0)
                        Dim PanelsRoofNegX = Panels.Find_Panels("Roof_-X", 0, 0)
                        Dim ohny = OH_Find("OH_-Y")

                        Select Case Wind_Direction
                            Case Ridge
                                Tpos = Pz1(0)
                                Tneg = Pz1(1)

                                ' Overhang Normal to Ridge
                                If ohny.OverhangType = "Overhang" Then
                                    Dim piRNegY1 As ClsPanel_Collection = PanelsOHNegYPosX.Clone
                                    Dim piRNegY2 As ClsPanel_Collection = PanelsOHNegYNegX.Clone
                                    piRNegY1.Chg_Desc("Overhang Bottom")
                                    piRNegY2.Chg_Desc("Overhang Bottom")
                                    piRNegY1.Flip_About_Y()
                                    piRNegY2.Flip_About_Y()
                                    Cps.Add_Norm("OH_Bot_-Y", "Overhang Bottom Surface (Windward Only)", 0, ohny.Width, Tpos3, Tneg3, piRNegY1, 0, "", False)
                                    Cps.Add_Norm("OH_Bot_-Y", "Overhang Bottom Surface (Windward Only)", 0, ohny.Width, Tpos3, Tneg3, piRNegY2, 0, "", False)
                                ElseIf ohny.OverhangType = "Soffit" Then
                                    Cps.Add_Norm("Soffit_-Y", "Overhang Soffit -Y", 0, ohny.Width, Tpos3, Tneg3, PanelsSoffitNegY, ohny.GCPI, "", False)
                                End If
                                If ohny.OverhangType <> "None" Then
                                    Cps.Add_Norm("OH_Top_-Y", "Overhang Top Windward Edge", 0, ohny.Width, Tpos, Tneg, PanelsOHNegYPosX, ohny.GCPI, "", False)
                                    Cps.Add_Norm("OH_Top_-Y", "Overhang Top Windward Edge", 0, ohny.Width, Tpos, Tneg, PanelsOHNegYNegX, ohny.GCPI, "", False)
                                End If
                                PanelRoofNy.Flip_About_Y()
                                Cps.Add_Norm("Roof_WW", "Roof (Windward)", OH_Windward.Width, L_ParWind() / 2 + ohny.Width, Tpos, Tneg, PanelRoofNy, Nothing, "", False)
                                ' Determine_Roof_Cp_ParRidge zones these panels with Pz3–Pz5 by
                                ' distance along the current direction label, not with Pz1/Pz2.
                                Cps.Add(Determine_Roof_Cp_ParRidge("Roof_X", "Roof +/-X", "+X", PanelsRoofPosX), Nothing)
                                Cps.Add(Determine_Roof_Cp_ParRidge("Roof_X", "Roof +/-X", "-X", PanelsRoofNegX), Nothing)

                                ' From here on the leeward Pz2 pair applies.
                                Tpos = Pz2(0)
                                Tneg = Pz2(1)
                                If ohny.OverhangType <> "None" Then
                                    Cps.Add_Norm("OH_Top_+Y", "Overhang Top +Y (Leeward)", ohny.Width + L_ParWind(), ohny.Width * 2 + L_ParWind(), Tpos, Tneg, PanelsOHPosYNegX, ohny.GCPI, "", False)
                                    Cps.Add_Norm("OH_Top_+Y", "Overhang Top +Y (Leeward)", ohny.Width + L_ParWind(), ohny.Width * 2 + L_ParWind(), Tpos, Tneg, PanelsOHPosYPosX, ohny.GCPI, "", False)
                                    Cps.Add(Determine_Roof_Cp_ParRidge("OH_X", "Overhang Top +/-X", "+X", PanelsOHPosXNegY), Nothing)
                                    Cps.Add(Determine_Roof_Cp_ParRidge("OH_X", "Overhang Top +/-X", "+X", PanelsOHPosXPosY), Nothing)
                                    Cps.Add(Determine_Roof_Cp_ParRidge("OH_X", "Overhang Top +/-X", "-X", PanelsOHNegXPosY), Nothing)
                                    Cps.Add(Determine_Roof_Cp_ParRidge("OH_X", "Overhang Top +/-X", "-X", PanelsOHNegXNegY), Nothing)
                                End If
                                Cps.Add_Norm("Roof_LW", "Roof (Leeward)", L_ParWind() / 2, L_ParWind() + ohny.Width * 2, Tpos, Tneg, PanelsRoofPosY, Nothing, "", False)

                            Case ParRidge

                                Cps = Cp_Roof_ParRidge(Panels)

                        End Select
                    ' Mansard roofs divide the windward side at half the difference between the
                    ' total width W and the flat width F_W. The leeward slope and the flat top
                    ' follow.
                    Case "Mansard"
                        Dim PanelsOHPosX = Panels.Find_Panels("OH_+X", 0, 0)
                        Dim PanelsOHNegX = Panels.Find_Panels("OH_-X", 0, 0)
                        Dim PanelsOHPosY = Panels.Find_Panels("OH_+Y", 0, 0)
                        Dim PanelsOHNegY = Panels.Find_Panels("OH_-Y", 0, 0)
                        Dim PanelsOHNnNy = Panels.Find_Panels("OH_-X-Y", 0, 0)
                        Dim PanelsOHNnPy = Panels.Find_Panels("OH_-X+Y", 0, 0)
                        Dim PanelsOHPnNy = Panels.Find_Panels("OH_+X-Y", 0, 0)
                        Dim PanelsOHPnPy = Panels.Find_Panels("OH_+X+Y", 0, 0)
                        Dim PanelsSoffitNy = Panels.Find_Panels("Soffit_-Y", 0, 0)
                        Dim PanelsRoofNy = Panels.Find_Panels("Roof_-Y", 0, 0)
                        Dim PanelsRoofPy = Panels.Find_Panels("Roof_+Y", 0, 0)
                        Dim PanelsRoofFlat = Panels.Find_Panels("RoofLocations.Flat", 0, 0)

                        Dim OH_X As ClsOverhang = OH_Find("OH_X")
                        Dim OH_Y As ClsOverhang = OH_Find("OH_Y")

                        Dim ohnx = OH_Find("OH_X")
                        Dim ohny = OH_Find("OH_Y")

                        Select Case Wind_Direction
                            Case Ridge
                                Tpos = Pz1(0)
                                Tneg = Pz1(1)

                                ' dFront and dTotal are read in feet from the mansard geometry.
                                Dim dFront As Double = Building.Mansard.F_W.Feet
                                Dim dTotal As Double = Building.Mansard.W.Feet

                                ' Overhang Normal to Ridge

                                If ohny.OverhangType = "Overhang" Then
                                    Dim piRNegY As ClsPanel_Collection = PanelsOHNegY.Clone

                                    piRNegY.Chg_Desc("Overhang Bottom")
                                    piRNegY.Flip_About_Y()

                                    Cps.Add_Norm("OH_Bot_WW", "Overhang Bottom Surface (Windward Only)", 0, ohny.Width, Tpos3, Tneg3, piRNegY, 0, "", False)
                                ElseIf ohny.OverhangType = "Soffit" Then
                                    Cps.Add_Norm("Soffit_WW", "Overhang Soffit Windward", 0, ohny.Width, Tpos3, Tneg3, PanelsSoffitNy, ohny.GCPI, "", False)
                                End If

                                ' End of the windward sloped region measured from the windward
                                ' overhang edge. For example W = 40, F_W = 20 and a 2 ft overhang
                                ' give 0.5·(40−20)+2 = 12.
                                Dim dDistMansFrontWWRegion As Double = 0.5 * (dTotal - dFront) + ohny.Width
                                If ohny.OverhangType <> "None" Then
                                    Cps.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, ohny.Width, Tpos, Tneg, PanelsOHNegY, ohny.GCPI, "", False)
                                    Cps.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, dDistMansFrontWWRegion, Tpos, Tneg, PanelsOHNnNy, ohnx.GCPI, "", False)
                                    Cps.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, dDistMansFrontWWRegion, Tpos, Tneg, PanelsOHPnNy, OH_X.GCPI, "", False)
                                End If
                                Cps.Add_Norm("Roof_WW", "Roof (Windward)", ohny.Width, dDistMansFrontWWRegion, Tpos, Tneg, PanelsRoofNy, Nothing, "", False)

                                Tpos = Pz2(0)
                                Tneg = Pz2(1)

                                ' Far end of the roof proper: overhang width plus length parallel
                                ' to wind.
                                Dim dDistMansFrontLWRegion As Double = ohny.Width + L_ParWind()

                                Cps.Add_Norm("Roof_LW", "Roof (Leeward)", dDistMansFrontWWRegion, dDistMansFrontWWRegion + dFront, Tpos, Tneg, PanelsRoofPy, Nothing, "", False)
                                Cps.Add_Norm("Roof_LW", "Roof (Leeward)", dDistMansFrontWWRegion, dDistMansFrontLWRegion, Tpos, Tneg, PanelsRoofFlat, Nothing, "", False)

                                ' Without an overhang the method returns here and skips the
                                ' leeward overhang entries.
                                If ohny.OverhangType = "None" Then Return Cps

                                Cps.Add_Norm("OH_LW", "Overhang Top (Leeward)", dDistMansFrontLWRegion, ohny.Width * 2 + L_ParWind(), Tpos, Tneg, PanelsOHPosY, OH_Y.GCPI, "", False)
                                Cps.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", dDistMansFrontLWRegion, L_ParWind() + ohny.Width + OH_Y.Width, Tpos, Tneg, PanelsOHNnPy, ohnx.GCPI, "", False)
                                Cps.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", dDistMansFrontLWRegion, L_ParWind() + ohny.Width + OH_Y.Width, Tpos, Tneg, PanelsOHPnPy, OH_X.GCPI, "", False)

                                Cps.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", dDistMansFrontWWRegion, dDistMansFrontLWRegion, Tpos, Tneg, PanelsOHNegX, ohnx.GCPI, "", False)
                                Cps.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", dDistMansFrontWWRegion, dDistMansFrontLWRegion, Tpos, Tneg, PanelsOHPosX, OH_X.GCPI, "", False)

                            Case ParRidge

                                Cps = Cp_Roof_ParRidge(Panels)

                        End Select
                End Select
            Else
                ' Slopes under 10° reuse the parallel-to-ridge zoning whatever the direction and
                ' reassert its criteria flag.
                Cps = Cp_Roof_ParRidge(Panels)
                Cps.UseParRidgeCriteria = True
            End If
        End If
        Return Cps
    End Function
#End Region

#Region "Generate Output"
    ''' <summary>
    ''' Main entry. It computes every pressure, writes the report, and adds wind elements to
    ''' Model3D. The order matters: the Pz lists are cleared and refilled before anything reads
    ''' them, and Ph is set before the side and leeward pressures that scale it. Cp_Roof runs only
    ''' after the lists are full. Wall panels are split at each elevation in Panels before the
    ''' windward strips are looked up.
    ''' </summary>
    Public Function Generate_Output(Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        Dim Building = ASCE.Standard.Building
        Dim Parapet = Building.Parapet
        Dim lf = ASCE.Standard.LF()

        'Initialize List
        Pz1.Clear()
        ' Clearing first keeps exactly two entries per list on repeated calls. Without it the
        ' indexes 0 and 1 would keep stale values from an earlier run.
        Pz2.Clear()
        Pz3.Clear()
        Pz4.Clear()
        Pz5.Clear()

        'Windward & Leeward Walls
        Ph = NetWindPressureOnWall_Table27_6_1(0, Building.Ht(Nothing), LBRatio()) * lf
        ' Ph is the top-of-wall row (load case 0) and Po the base row (load case 1), both at the
        ' building height and current L/B, scaled by the load factor.
        Po = NetWindPressureOnWall_Table27_6_1(1, Building.Ht(Nothing), LBRatio()) * lf

        'Exposure Adjustment Factor
        Dim lambda As Double = ExpAdjFac(0, "")

        'Roof
        For LoadCase As Integer = 0 To 1
            ' Zones 1–5 for load case 0 fill index 0 and load case 1 fills index 1. Only the roof
            ' values are scaled by the exposure factor λ.
            Pz1.Add(NetWindPressureOnRoof_Table27_6_2(LoadCase, 1) * lf * lambda)
            Pz2.Add(NetWindPressureOnRoof_Table27_6_2(LoadCase, 2) * lf * lambda)
            Pz3.Add(NetWindPressureOnRoof_Table27_6_2(LoadCase, 3) * lf * lambda)
            Pz4.Add(NetWindPressureOnRoof_Table27_6_2(LoadCase, 4) * lf * lambda)
            Pz5.Add(NetWindPressureOnRoof_Table27_6_2(LoadCase, 5) * lf * lambda)
        Next

        'For Checking Purposes
        Dim TposList As New List(Of Object)
        ' These lists feed the report table only. TposList takes index 1 and is shown as "Case 1",
        ' and TnegList takes index 0 and is shown as "Case 2".
        Dim TnegList As New List(Of Object)
        Dim ZoneNoList As New List(Of Integer) From {1, 2, 3, 4, 5}

        ' These values feed only the report rows below. The roof-coefficient methods compute their
        ' own 0.75 factors.
        With TposList
            .Add(Pz1(1))
            .Add(Pz2(1))
            .Add(Pz3(1))
            .Add(Pz4(1))
            .Add(Pz5(1))
        End With
        With TnegList
            .Add(Pz1(0))
            .Add(Pz2(0))
            .Add(Pz3(0))
            .Add(Pz4(0))
            .Add(Pz5(0))
        End With

        ' Pz2a is 0.75 times the load-case-0 value of Pz1, not of Pz2, matching its report label.
        Dim Pz1a As Double = 0.75 * Math.Abs(Pz1(1))
        Dim Pz2a As Double = 0.75 * Math.Abs(Pz1(0))
        Dim Pz3a As Double = 0.75 * Math.Abs(Pz3(1))
        Dim Pz3b As Double = 0.75 * Math.Abs(Pz3(0))


        ' Output rows are added in report order, so moving an Add changes where a value appears.
        Dim Output As New ClsOutput_Collection

        Dim Psid As Double
        Dim Pleew As Double
        Dim Pwwh As Double
        Dim Pwwo As Double
        Dim Pp As Double = 0

        With Output
            ' Brackets() formats the direction label for the header text.
            .AddHdr(1, $"MWFRS Wind Loads {Wind_Direction.Brackets()}", $"MWFRS Wind Loads {Wind_Direction.Brackets()}", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
            .AddBlank()

            .AddHdr(2, $"Wall Pressures {Wind_Direction.Brackets()}", $"Wall Pressures {Wind_Direction.Brackets()}", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Normal)

            .AddImage("A716_Ch27Pt2", 350, HorizontalAlignment.Center)

            Dim Stds = ASCE.Standard

            Dim MeanHt = Stds.Ht(Nothing)
            Dim L_B_Ratio As Double = L() / B()
            .Add("L", "Building Length Parallel To the Direction Of Wind", L(), "ENGLISH", Unit.Length.Ft_m_3places)
            .Add("B", "Building Width Normal To the Wind Direction", B(), "ENGLISH", Unit.Length.Ft_m_3places)
            .Add("L/B", "Ratio Of L / B", L_B_Ratio, "ENGLISH", Unit.None.Places3)
            .Add(ASCE.Standard.Calc_a(0).Output())
            .Add("0.5*h", "Parameter used to define zone width:  0.5*h", 0.5 * MeanHt, "ENGLISH", Unit.Length.Ft_m_3places)

            .AddBlank()
            .Add("Ph", $"Net pressure at the top Of the wall per {Ref.Ch27.Pt2.Ref}", Ph, "ENGLISH", Unit.WindPress.Psf_KPa)
            .Add("Po", $"Net pressure at the base Of the wall per {Ref.Ch27.Pt2.Ref}", Po, "ENGLISH", Unit.WindPress.Psf_KPa)

            ' Output.With() is passed so the side and leeward methods add their own rows at this
            ' point in the report.
            Psid = Side_Wall_Pressure(Output.[With](), 0)
            Pleew = Leeward_Wall_Pressure(Output.[With](), 0)
            ' Subtracting the negated leeward pressure adds it. With Ph = 20 and Pl = −7.6 this
            ' gives 12.4.
            Pwwh = Ph - -Pleew 'Windward Wall at Ht
            Pwwo = Po - -Pleew 'WindWard Wall at Base

            .Add("Pwh", $"Windward Wall Pressure at the Top  per {Ref.Ch27.Pt2.Ref}: Ph + Pl", Pwwh, "ENGLISH", Unit.WindPress.Psf_KPa)
            .Add("Pwo", $"Windward Wall Pressure at the Base per {Ref.Ch27.Pt2.Ref}: Po + Pl", Pwwo, "ENGLISH", Unit.WindPress.Psf_KPa)

#Region "CheckOutputRegion"

            ' The overhang rows depend on slope: 10° or more reports both Pz1- and Pz3-based
            ' bottom pressures, and under 10° only the Pz3-based ones.
            If Building.Overhangs.Is_Overhang_Or_Soffit Then
                .AddBlank()
                If Building.Slope_Deg >= 10 Then
                    .Add("Povh1", "Overhang Bottom with Roof Slope > 10 Deg, Load Case 1: 0.75*Pz1", Pz1a, "ENGLISH", Unit.WindPress.Psf_KPa)
                    .Add("Povh1", "Overhang Bottom with Roof Slope > 10 Deg, Load Case 2: 0.75*Pz1", Pz2a, "ENGLISH", Unit.WindPress.Psf_KPa)
                    .Add("Povh3", "Overhang Bottom with Wind Par to Ridge, Load Case 1: 0.75*Pz3", Pz3a, "ENGLISH", Unit.WindPress.Psf_KPa)
                    .Add("Povh3", "Overhang Bottom With Wind Par to Ridge, Load Case 2: 0.75*Pz3", Pz3b, "ENGLISH", Unit.WindPress.Psf_KPa)
                Else
                    .Add("Povh3", "Overhang Bottom with Roof Slope < 10 Deg, Load Case 1: 0.75*Pz3", Pz3a, "ENGLISH", Unit.WindPress.Psf_KPa)
                    .Add("Povh3", "Overhang Bottom with Roof Slope < 10 Deg, Load Case 2: 0.75*Pz3", Pz3b, "ENGLISH", Unit.WindPress.Psf_KPa)
                End If


            End If
            ' Every recognised label writes the same six check values, keyed by the direction
            ' label. A label outside these cases records nothing, and nothing is recorded when
            ' CheckOut is Nothing.
            Select Case Wind_Direction
                Case Ridge, "Wind Dir +Y"
                    If Not (ASCE.Standard.CheckOut Is Nothing) Then
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ph", Ph)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Po", Po)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ps", Psid)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pl", Pleew)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwh", Pwwh)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwo ", Pwwo)
                    End If
                Case Eave, "Wind Dir -Y"
                    If Not (ASCE.Standard.CheckOut Is Nothing) Then
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ph", Ph)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Po", Po)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ps", Psid)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pl", Pleew)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwh", Pwwh)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwo ", Pwwo)
                    End If
                Case ParRidge, "Wind Dir +X"
                    If Not (ASCE.Standard.CheckOut Is Nothing) Then
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ph", Ph)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Po", Po)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ps", Psid)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pl", Pleew)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwh", Pwwh)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwo ", Pwwo)
                    End If
                Case "Wind Dir -X"
                    If Not (ASCE.Standard.CheckOut Is Nothing) Then
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ph", Ph)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Po", Po)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Ps", Psid)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pl", Pleew)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwh", Pwwh)
                        ASCE.Standard.CheckOut.Add("MWFRS|" & Wind_Direction & "|Pwo ", Pwwo)
                    End If
            End Select


#End Region

            .AddBlank()
            ' λ is reported once and has already been applied to every roof zone value above.
            .Add("Lambda", $"Exposure Adjustment Factor for Roofs per {Ref.Ch27.Pt2.Ref}", lambda, "ENGLISH", Unit.None.Places3)

            .AddBlank()
            Dim str = $"Roof Pressures per {Ref.Ch27.Pt2.Ref} {Wind_Direction.Brackets()}"
            .AddHdr(2, str, str, "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)

            ' Roof Figure
            Select Case ASCE.Standard.Building.RoofType
                Case "Flat"
                    .AddImage("A710_Table27_6_2_Flat", 600, HorizontalAlignment.Center)
                Case "Monoslope"
                    If ASCE.Standard.Building.Slope_Deg < 10 Then
                        .AddImage("A710_Table27_6_2_Flat", 600, HorizontalAlignment.Center)
                    Else
                        .AddImage("A710_Table27_6_2_Monoslope", 600, HorizontalAlignment.Center)
                    End If

                Case "Gabled"
                    .AddImage("A710_Table27_6_2_Gabled", 600, HorizontalAlignment.Center)
                Case "Hipped"
                    .AddImage("A710_Table27_6_2_Hipped", 600, HorizontalAlignment.Center)
                Case "Mansard"
                    .AddImage("A710_Table27_6_2_Mansard", 600, HorizontalAlignment.Center)
                Case Else
                    .AddImage("A710_Table27_6_2_Flat", 600, HorizontalAlignment.Center)
            End Select

            ' The zone table pairs zones 1–5 with the two load-case lists built earlier. Zero
            ' entries come from the "NA" or over-160 ft cases of the roof lookup.
            Dim TableData As New ZalsaDex.Reports.Add.ClsTableData(Me, 2, "", Nothing, "", False, True, True)
            TableData.Cols.AddInteger(ZoneNoList, "Zone", "")
            TableData.Cols.AddCol("Load", "Case 1", Unit.WindPress.Psf_KPa, 2, 1, TposList, "ENGLISH", "ENGLISH")
            TableData.Cols.AddCol("Load", "Case 2", Unit.WindPress.Psf_KPa, 2, 1, TnegList, "ENGLISH", "ENGLISH")
            TableData.Notes.AddLine(New String() {"A pressure of zero '0' indicates that the load case is not applicable for that zone."})
            .Add(TableData.Output(Nothing, True))

            'Parapet
            Pp = 0
            ' The parapet pressure is the wall table value at parapet height with L/B fixed at 1,
            ' times 2.25 and the load factor. Without a parapet Pp stays 0.
            If Building.Parapet.IsParapet Then
                Dim hp As Double = Building.HtParapet()
                ' Load case 0 is used here, the same top-of-wall row as Ph.
                Dim Pp_hp As Double = NetWindPressureOnWall_Table27_6_1(0, hp, 1)
                Pp = 2.25 * Pp_hp * lf

                .AddBlank()
                .AddHdr(2, $"Pressure on Parapet: {Wind_Direction}", $"Pressure on Parapet per {Ref.Ch28.Parapet} - {Wind_Direction}:",
                        "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                .AddLine("Pressure accounts for Windward & Leeward on both Windward & Leeward Building Surfaces", Colors.DarkGreen, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                .Add("hp", "Height to top of parapet", Building.HtParapet(), "ENGLISH", Unit.Length.Ft_m_3places)
                .Add("Pp_table", $"Pressure from {Ref.Ch27.Pt2.Ref} at hp And L/B = 1", Pp_hp, "ENGLISH", Unit.WindPress.Psf_KPa)
                .Add("Pp", "Net Pressure on Parapet:  2.25 * Pp_table * LF ", Pp, "ENGLISH", Unit.WindPress.Psf_KPa)
                .AddBlank()
            End If

        End With


#Region "Create Wind Elements"
        Dim WindElems = New ClsWindElementCollection

        'Create Roof Elements
        Dim PanelsRoof = Cp_Roof(Building.Panels())
        ' Roof coefficients come from the building's own panel collection, which is not
        ' necessarily the Panels argument. They are turned into elements before any wall elements
        ' are added.
        PanelsRoof.Create_Elements_Ch27Pt2(Wind_Direction, WindElems)

        ' Elevation levels ordered for the current direction. Each level splits the windward wall
        ' and parapet so the windward pressure can vary with height.
        Dim LvLst = Building.Elev_List_Dir(ASCE.Elev_List, Wind_Direction)

        'Create Sides 
        For i = 0 To LvLst.Count - 1
            ' Only the windward face is split at each level. The labels decide which face that is,
            ' and a Domed roof skips splitting below the eave height.
            Select Case Wind_Direction
                Case Ridge, "Wind Dir +Y"
                    If Not (Building.RoofType = "Domed" And LvLst(i) < Building.EHt) Then
                        Panels.InsertPanel("Wall_-Y", "Z", LvLst(i))
                    End If
                    If Parapet.IsParapet Then Panels.InsertPanel("Parapet_-Y", "Z", LvLst(i))
                Case Eave, "Wind Dir -Y"
                    Panels.InsertPanel("Wall_+Y", "Z", LvLst(i))
                    If Parapet.IsParapet Then Panels.InsertPanel("Parapet_+Y", "Z", LvLst(i))
                Case ParRidge, "Wind Dir +X"
                    Panels.InsertPanel("Wall_-X", "Z", LvLst(i))
                    If Parapet.IsParapet Then Panels.InsertPanel("Parapet_-X", "Z", LvLst(i))
                Case "Wind Dir -X"
                    Panels.InsertPanel("Wall_+X", "Z", LvLst(i))
                    If Parapet.IsParapet Then Panels.InsertPanel("Parapet_+X", "Z", LvLst(i))
                Case Else
                    ValretroBox.Show("What In the world are you doing????", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End Select
        Next


        ' Walks consecutive level pairs (Count − 1 strips), so a list with fewer than two levels
        ' creates no wall elements.
        For i = 0 To LvLst.Count - 2
            Dim Elev1 = LvLst(i)
            Dim Elev2 As Double
            If i < LvLst.Count - 1 Then
                Elev2 = LvLst(i + 1)
            Else
                Elev2 = 0
            End If
            Dim PanelsWWWallY As New ClsPanel_Collection
            Dim PanelsLWWallY As New ClsPanel_Collection
            Dim PanelsSWWallX As New ClsPanel_Collection
            Dim PanelsWWParapetY As New ClsPanel_Collection
            Dim PanelsLWParapetY As New ClsPanel_Collection
            Dim PanelsSWParapetX As New ClsPanel_Collection
            Select Case Wind_Direction
                Case Ridge, "Wind Dir +Y"
                    PanelsWWWallY = Panels.Find_Panels("Wall_-Y", Elev1, Elev2)
                    PanelsLWWallY = Panels.Find_Panels("Wall_+Y", 0, 0)
                    PanelsSWWallX = Panels.Find_Panels("Wall_+X", 0, 0)
                    PanelsSWWallX.Add(Panels.Find_Panels("Wall_-X", 0, 0))
                    If Parapet.IsParapet Then
                        PanelsWWParapetY.Add(Panels.Find_Panels("Parapet_-Y", Elev1, Elev2))
                        PanelsLWParapetY.Add(Panels.Find_Panels("Parapet_+Y", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_-X", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_+X", 0, 0))
                    End If
                Case Eave, "Wind Dir -Y"
                    PanelsWWWallY = Panels.Find_Panels("Wall_+Y", Elev1, Elev2)
                    PanelsSWWallX = Panels.Find_Panels("Wall_+X", 0, 0)
                    PanelsLWWallY = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PanelsSWWallX.Add(Panels.Find_Panels("Wall_-X", 0, 0))
                    If Parapet.IsParapet Then
                        PanelsWWParapetY.Add(Panels.Find_Panels("Parapet_+Y", Elev1, Elev2))
                        PanelsLWParapetY.Add(Panels.Find_Panels("Parapet_-Y", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_+X", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_-X", 0, 0))
                    End If
                Case ParRidge, "Wind Dir +X"
                    PanelsWWWallY = Panels.Find_Panels("Wall_-X", Elev1, Elev2)
                    PanelsLWWallY = Panels.Find_Panels("Wall_+X", 0, 0)
                    PanelsSWWallX = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PanelsSWWallX.Add(Panels.Find_Panels("Wall_+Y", 0, 0))
                    If Parapet.IsParapet Then
                        PanelsWWParapetY.Add(Panels.Find_Panels("Parapet_-X", Elev1, Elev2))
                        PanelsLWParapetY.Add(Panels.Find_Panels("Parapet_+X", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_-Y", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_+Y", 0, 0))
                    End If
                Case "Wind Dir -X"
                    PanelsWWWallY = Panels.Find_Panels("Wall_+X", Elev1, Elev2)
                    PanelsLWWallY = Panels.Find_Panels("Wall_-X", 0, 0)
                    PanelsSWWallX = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PanelsSWWallX.Add(Panels.Find_Panels("Wall_+Y", 0, 0))
                    If Parapet.IsParapet Then
                        PanelsWWParapetY.Add(Panels.Find_Panels("Parapet_+X", Elev1, Elev2))
                        PanelsLWParapetY.Add(Panels.Find_Panels("Parapet_-X", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_-Y", 0, 0))
                        PanelsSWParapetX.Add(Panels.Find_Panels("Parapet_+Y", 0, 0))
                    End If
            End Select


            ' Leeward and side walls carry one uniform pressure each, so they are created only on
            ' the first pass.
            If i = 0 Then
                'Leeward & Side Walls
                PanelsLWWallY.Create_Elements("Leeward Wall", Pleew, Pleew, 0, Wind_Direction, WindElems, False) 'Do not flip, because wind dir changes anyway
                PanelsSWWallX.Create_Elements("Side Wall", Psid, Psid, 0, Wind_Direction, WindElems, False) 'rather just get wind dir right
            End If
            'Have to create new levels on the WW parapet and wall. LW and SW need only be done once at the top of the structure.
            Dim Pwwq As Double = ValretroFunctions.Interpolate_LinLin(Building.Ht(Nothing), Elev1, 0, Pwwh, Pwwo, True)

            If Math.Abs(Pwwq) <= 0.1 Then System.Diagnostics.Debugger.Break()
            ' Pwwq is interpolated by the strip's lower elevation between Pwwh at building height
            ' and Pwwo at 0. For example, at mid-height with Pwwh = 12.4 and Pwwo = 8 it gives
            ' about 10.2.
            PanelsWWWallY.Create_Elements("Windward Wall", Pwwq, Pwwq, 0, Wind_Direction, WindElems, False)
            ' The windward parapet takes Pp with the standard's minimum pressure as its floor
            ' value. Leeward and side parapets are created with zero pressure when their region
            ' test passes.
            If Parapet.IsParapet Then
                If Parapet.InParapetRegion_WW(Elev1, Building, Wind_Direction) Then
                    PanelsWWParapetY.Create_Elements("Windward Parapet", Pp, Pp, ASCE.Standard.MinimumPressure(False), Wind_Direction, WindElems, False)
                End If
                If Parapet.InParapetRegion_LW(Elev1, Building, Wind_Direction) Then
                    PanelsLWParapetY.Create_Elements("Leeward Parapet", 0, 0, 0, Wind_Direction, WindElems, False)
                    PanelsSWParapetX.Create_Elements("Side Parapet", 0, 0, 0, Wind_Direction, WindElems, False)
                End If
            End If
        Next
        ' All roof, wall and parapet elements from this run are added to the model as one
        ' collection.
        Model3D.WindElems.Add(WindElems)

#End Region

        ' The model is set up for this direction after the elements are added, so that setup sees
        ' them.
        Model3D.Setup_3DModel(2, Wind_Direction, Output.[With](), ASCE.Standard.MWFRSType)

        Return Output.[With]()

    End Function
#End Region

End Class
