' Computes net pressure coefficients (Cnet) and the resulting wind pressures on the walls,
' parapets, roof planes and overhangs of an enclosed or partially enclosed building for one wind
' direction. It writes them as report output, check-out values and 3D-model wind elements.
' Generate_Output is the entry point: it derives the roof-area reduction, builds a roof
' coefficient collection through Cnet_Roof_NormRidge_Panels or Cnet_Roof_ParRidge_Panels, then
' walks Elev_List band by band and turns wall and parapet Cnet values into pressures with
' Calc_Pnet. The Cnet helpers choose their values by Building.BuildingType and RoofType and find
' overhangs through the default indexer, so Building and Wind_Direction must be set before any
' call. Generate_Output also changes the building's panel collection by inserting splits at every
' elevation, and the arched normal-to-ridge path rewrites panel Location strings.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Reports.Add
''' <summary>
''' Marked Serializable so that instances can pass through .NET serialization formatters; when an
''' instance is serialized that way, the objects held in its properties, such as the ClsBuilding,
''' must be serializable too.
''' </summary>
<Serializable()>
Public Class ClsFBC17_Table1609_6_2

#Region "Properties"
    ''' <summary>
    ''' Used as the report header text; Generate_Output appends a reference suffix to it that
    ''' depends on whether the roof is domed.
    ''' </summary>
    Public Property Description As String
    ''' <summary>
    ''' Reported in degrees as the roof slope, and compared with the first slope breakpoint (10) in
    ''' Cnet_Roof_NormRidge_Windward to decide whether the lowest-slope coefficient is used
    ''' directly.
    ''' </summary>
    Public Property Roof_Slope As Double
    Public Property B_NormWind As Double
    ''' <summary>
    ''' Building length along the wind. Half of it plus an overhang width gives the offset By_Par_L
    ''' that turns panel coordinates into distances from the windward edge, and it sets the ends of
    ''' the roof bands in the normal-to-ridge path, e.g. 60 with a 2 ft windward overhang gives a
    ''' roof band from 2 to 62.
    ''' </summary>
    Public Property L_ParWind As Double
    ''' <summary>
    ''' Mean roof height h. Determine_Roof_Cnet_ParRidge labels and starts its later bands at h/2, h
    ''' and 2h, so h = 20 gives band starts of 10, 20 and 40.
    ''' </summary>
    Public Property H_Meanht As Double
    ''' <summary>
    ''' Overwritten by Generate_Output with the panels' roof area in square feet before Reduction
    ''' reads it, so a value assigned by the caller does not survive that call.
    ''' </summary>
    Public Property Roof_Area As Double
    ''' <summary>
    ''' Matched as literal strings such as "Normal to Ridge", "Wind Dir +X" or "Parallel to Ridge
    ''' -X". A string that no Select lists makes that Select do nothing, except in Generate_Output's
    ''' panel-insertion loop, which shows a message box. It is also passed to each
    ''' ClsCp_Roof_Collection the class creates.
    ''' </summary>
    Public Property Wind_Direction As String
    ''' <summary>
    ''' Returns Nothing when Building or its Overhangs is Nothing, because the null-conditional
    ''' chain stops before the arguments are evaluated. Several roof band calls read
    ''' OH_Windward.Width directly, so a Nothing result there raises a NullReferenceException.
    ''' </summary>
    ReadOnly Property OH_Windward As ClsOverhang
        Get
            Return Building?.Overhangs?.Windward(Wind_Direction, Building.RoofType)
        End Get
    End Property
    ''' <summary>
    ''' Default indexer, which lets the class write Me("OH_X") or Me("OH_-Y"). The key goes straight
    ''' to Overhangs.Location1, and the result is Nothing when Building or Overhangs is missing.
    ''' </summary>
    Default ReadOnly Property OH_Find(OHType As String) As ClsOverhang
        Get
            Return Building?.Overhangs?.Location1(OHType)
        End Get
    End Property
    ''' <summary>
    ''' Same null-conditional lookup as OH_Windward, but it asks the overhang collection for the
    ''' leeward member for this direction and roof type.
    ''' </summary>
    ReadOnly Property OH_Leeward As ClsOverhang
        Get
            Return Building?.Overhangs?.Leeward(Wind_Direction, Building.RoofType)
        End Get
    End Property
    ''' <summary>
    ''' Source of building type, roof type, heights, slopes, parapet, L-shape and mansard dimensions
    ''' and overhangs. Most methods dereference it without a null check, so it has to be assigned
    ''' first.
    ''' </summary>
    Public Property Building As ClsBuilding
    ''' <summary>
    ''' Reset to False at the start of each Determine_Roof_Cnet_ParRidge call. While True, band
    ''' descriptions get a "**" prefix, and Generate_Output prints the reduction-factor note.
    ''' Because of the reset, Generate_Output sees the value left by the last banding call.
    ''' </summary>
    Public Property Used_Reduction As Boolean

    ''' <summary>
    ''' List of Elev
    ''' </summary>
    ''' <returns></returns>  
    Public Property Elev_List As New List(Of Double)
#End Region

#Region "Common Variables"
    ''' <summary>
    ''' Gives access to the end and wall overhangs used by the L-shaped offsets in
    ''' Determine_Roof_Cnet_ParRidge; it is Nothing when Building is Nothing.
    ''' </summary>
    Private ReadOnly Property Overhangs As ClsOverhang_Collection
        Get
            Return Building?.Overhangs
        End Get
    End Property
#End Region

#Region "Common Methods"

    ''' <summary>
    ''' Returns error text instead of throwing when the type is neither enclosed form, so an
    ''' unsupported type shows up inside each coefficient description while BuildCnet returns 0 for
    ''' the same case.
    ''' </summary>
    Private Function BuildingTypeString() As String
        If Building.BuildingType.In(New String() {"Enclosed", "Partially Enclosed"}) = False Then
            Return "Error --> Bldg is not Encl or Part Encl"
        End If
        Return Building.BuildingType
    End Function

    ''' <summary>
    ''' Chooses the enclosed or partially enclosed value by Building.BuildingType and returns 0 for
    ''' any other type. Output is optional: passing Nothing computes the value without reporting it,
    ''' which Generate_Output does for the wall pairs it reports later with Add2vals. Example:
    ''' Cnet_Wall_Windward_Pos on a partially enclosed building returns 0.11.
    ''' </summary>
    Private Function BuildCnet(Param As String, Enclosed As Double, PartialEnclosed As Double, Desc As String, Output As ClsOutput_Collection) As Double
        Dim Cnet As Double
        Select Case Building.BuildingType
            Case "Enclosed"
                Cnet = Enclosed
            Case ("Partially Enclosed")
                Cnet = PartialEnclosed
            Case Else
                Cnet = 0
        End Select
        ' Reports after the Select, so the row shown matches the returned value, the 0 fallback
        ' included.
        Output?.Add(Param, Desc, Cnet, "ENGLISH", PublicUnits.Unit.None.Places2)
        Return Cnet
    End Function

#End Region

    ''' <summary>
    ''' Cnet values windward wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Windward_Pos(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Windward wall coefficient for positive internal pressure: 0.43 enclosed, 0.11 partially
        ' enclosed.
        Return BuildCnet(Param:="Cnet_WW_P", Enclosed:=0.43, PartialEnclosed:=0.11, Desc:=$"Windward Wall Coefficient {BuildingTypeString()} (+Int Press)", Output:=Output)
    End Function
    Private Function Cnet_Roof_NormRidge_Leeward_Pos(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Reports under the key "Cnet_LW_P", which Cnet_Wall_Leeward_Pos also uses, so the two
        ' rows share a key if both go to the same output.
        Return BuildCnet(Param:="Cnet_LW_P", Enclosed:=-0.66, PartialEnclosed:=-0.97, Desc:=$"Leeward Roof Coefficient {BuildingTypeString()} (+Int Press)", Output:=Output)
    End Function
    Private Function Cnet_Roof_NormRidge_Leeward_Neg(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Shares the key "Cnet_LW_N" with Cnet_Wall_Leeward_Neg. Its values match
        ' Cnet_Wall_Side_Neg.
        Return BuildCnet(Param:="Cnet_LW_N", Enclosed:=-0.35, PartialEnclosed:=-0.04, Desc:=$"Leeward Roof Coefficient {BuildingTypeString()} (-Int Press)", Output:=Output)
    End Function
    ''' <summary>
    ''' Cnet values windward wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Windward_Neg(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' For the negative internal pressure case the windward wall value is larger than in the
        ' positive case, 0.73 against 0.43 when enclosed and 1.05 against 0.11 when partially
        ' enclosed.
        Return BuildCnet(Param:="Cnet_WW_N", Enclosed:=0.73, PartialEnclosed:=1.05, Desc:=$"Windward Wall Coefficient {BuildingTypeString()} (-Int Press)", Output:=Output)
    End Function
    ''' <summary>
    ''' Cnet values leeward wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Leeward_Pos(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Leeward wall, positive internal pressure: −0.51 enclosed, −0.83 partially enclosed. With
        ' the sign rule printed under the second wall table, these values act away from the
        ' surface.
        Return BuildCnet(Param:="Cnet_LW_P", Enclosed:=-0.51, PartialEnclosed:=-0.83, Desc:=$"Leeward Wall Coefficient {BuildingTypeString()} (+Int Press)", Output:=Output)

    End Function
    ''' <summary>
    ''' Cnet values leeward wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Leeward_Neg(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' The partially enclosed value here is +0.11, so under the negative internal pressure case
        ' the leeward wall pressure acts toward the surface.
        Return BuildCnet(Param:="Cnet_LW_N", Enclosed:=-0.21, PartialEnclosed:=0.11, Desc:=$"Leeward Wall Coefficient {BuildingTypeString()} (-Int Press)", Output:=Output)
    End Function
    ''' <summary>
    ''' Cnet values side wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Side_Pos(Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Uses the same pair of values as Cnet_Roof_NormRidge_Leeward_Pos, −0.66 and −0.97, under
        ' a different key and description.
        Return BuildCnet(Param:="Cnet_SW_P", Enclosed:=-0.66, PartialEnclosed:=-0.97, Desc:=$"Side Wall Coefficient {BuildingTypeString()} (+Int Press)", Output:=Output)
    End Function
    ''' <summary>
    ''' Cnet values side wall, Fig 27.4-1
    ''' </summary>
    ''' <returns></returns>
    Private Function Cnet_Wall_Side_Neg(Optional Output As ClsOutput_Collection = Nothing) As Double
        Return BuildCnet(Param:="Cnet_SW_N", Enclosed:=-0.35, PartialEnclosed:=-0.04, Desc:=$"Side Wall Coefficient {BuildingTypeString()} (-Int Press)", Output:=Output)
    End Function

    ''' <summary>
    ''' Enclosed and partially enclosed values are the same, so BuildCnet only changes the
    ''' description here; any other building type still gets 0.
    ''' </summary>
    Private Function Cnet_Parapet_Windward(Optional Output As ClsOutput_Collection = Nothing) As Double
        Return BuildCnet(Param:="Cnet_PW", Enclosed:=1.28, PartialEnclosed:=1.28, Desc:=$"Parapet Windward Wall Coefficient {BuildingTypeString()}", Output:=Output)
    End Function

    ''' <summary>
    ''' Leeward parapet coefficient, −0.85 for both enclosed forms. Generate_Output uses it for both
    ''' internal pressure cases inside the leeward parapet region.
    ''' </summary>
    Private Function Cnet_Parapet_Leeward(Optional Output As ClsOutput_Collection = Nothing) As Double
        Return BuildCnet(Param:="Cnet_PL", Enclosed:=-0.85, PartialEnclosed:=-0.85, Desc:=$"Parapet Leeward Wall Coefficient {BuildingTypeString()}", Output:=Output)
    End Function

    ''' <summary>
    ''' cnet values windward roof, Fig 27.4-1, determined by condition
    ''' </summary>
    ''' <param name="Condition">Condition 1 or 2 </param>
    ''' <param name="PosIntPress"></param>
    ''' <returns></returns>
    Private Function Cnet_Roof_NormRidge_Windward(Condition As Integer, PosIntPress As Boolean, Optional Output As ClsOutput_Collection = Nothing) As Double
        ' Stays empty when the building type is neither enclosed form. Coeff_List(0) then throws
        ' an ArgumentOutOfRangeException for slopes below 10, and the lookup gets an empty
        ' coefficient list.
        Dim Coeff_List As New List(Of Double)
        Dim Slope_List As List(Of Double)
        Dim Cnet_Slope As Double
        Select Case Building.BuildingType
            Case "Enclosed"
                ' Any Condition other than 1 takes the condition 2 table.
                If Condition = 1 Then
                    If PosIntPress = True Then 'data comes from interpolated values for fig 27.4-2B
                        Coeff_List.AddRange(New Double() {-1.09, -0.73, -0.58, -0.47, -0.37, -0.27, 0.14})
                    Else
                        Coeff_List.AddRange(New Double() {-0.79, -0.42, -0.28, -0.16, -0.06, 0.04, 0.44})
                    End If
                Else
                    'cnd=2
                    If PosIntPress = True Then
                        Coeff_List.AddRange(New Double() {-0.28, -0.05, 0.03, 0.06, 0.07, 0.14, 0.14})
                    Else
                        Coeff_List.AddRange(New Double() {0.02, 0.25, 0.34, 0.37, 0.37, 0.44, 0.44})
                    End If
                End If
            Case "Partially Enclosed"
                If Condition = 1 Then
                    If PosIntPress = True Then 'data comes from interpolated values for fig 27.4-2C
                        Coeff_List.AddRange(New Double() {-1.41, -1.04, -0.9, -0.78, -0.68, -0.58, -0.18})
                    Else
                        Coeff_List.AddRange(New Double() {-0.47, -0.11, 0.04, 0.15, 0.25, 0.35, 0.76})
                    End If
                Else
                    'condition ==2
                    If PosIntPress = True Then
                        Coeff_List.AddRange(New Double() {-0.6, -0.37, -0.29, -0.25, -0.25, -0.18, -0.18})
                    Else
                        Coeff_List.AddRange(New Double() {0.34, 0.57, 0.65, 0.68, 0.69, 0.76, 0.76})
                    End If
                End If
        End Select

        ' Seven slope breakpoints in degrees that pair by position with the seven coefficients
        ' chosen above; for example, enclosed, condition 1, positive internal pressure gives −0.37
        ' at 30.
        Slope_List = Extensions.ToListOfDouble(New Double() {10, 18, 23, 27, 30, 37, 45})
        ' Slopes below the first breakpoint take the first coefficient, e.g. Roof_Slope 5 on an
        ' enclosed building, condition 2, negative internal pressure gives 0.02. The clamp test
        ' reads Roof_Slope, whereas the lookup reads Building.Slope_Deg.
        If Roof_Slope < Slope_List(0) Then
            Cnet_Slope = Coeff_List(0)
        Else
            Cnet_Slope = ValretroFunctions.List_Lookup(Slope_List, Coeff_List, Building.Slope_Deg, False, True)
        End If
        ' The sign character is used only in the report description.
        Dim posneg As String = If(PosIntPress, "+", "-")
        ' Each of the four condition and pressure combinations reports under "Cnet_WW", so a
        ' caller that passes Output gets four rows with the same key.
        Output?.Add("Cnet_WW", $"Windward Roof Coefficient ({posneg}Integer Press) [Cond 1, Cond 2]", Cnet_Slope, "ENGLISH", PublicUnits.Unit.None.Places2)
        Return Cnet_Slope
    End Function

    ''' <summary>
    ''' Coefficient for wind parallel to the ridge and for flat roofs. The values equal the first
    ''' entries of the condition 1 windward lists (−1.09/−0.79 enclosed, −1.41/−0.47 partially
    ''' enclosed); any other building type leaves the Double at its default of 0.
    ''' </summary>
    Private Function Cnet_Roof_ParRidge(PosIntPress As Boolean, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Coeff As Double
        Select Case Building.BuildingType
            Case "Enclosed"
                Coeff = If(PosIntPress, -1.09, -0.79)
            Case "Partially Enclosed"
                Coeff = If(PosIntPress, -1.41, -0.47)
        End Select
        Output?.Add("Cnet_RF", "Wind Parallel to Ridge & Flat Roof", Coeff, "ENGLISH", PublicUnits.Unit.None.Places2)
        Return Coeff
    End Function

    ''' <summary>
    ''' Converts each panel's extent along the wind into distances from the windward edge, then
    ''' sends the panel through up to four band tests. Each band asks the panel to split itself for
    ''' that range and adds the pieces to the result: the first band with the parallel-ridge Cnet
    ''' pair through Add_Norm, the later ones through Add_Par labelled h/2, h, 2h and &gt;2h with Cp
    ''' values of 0. The caller merges the returned collection with Add or AddRange.
    ''' </summary>
    Private Function Determine_Roof_Cnet_ParRidge(Var As String, Desc As String, Loc As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        ' At this magnitude a Double cannot represent an added 1, so Xl_Zero and Xl_H compare
        ' equal to Xl_Min and the band tests below share one threshold.
        Dim Xl_Min As Double = 9.0E+99 'large number
        Dim Xl_Zero As Double = Xl_Min + 1
        Dim Xl_H As Double = Xl_Zero + 1

        ' Cleared per call, so a reduction marker from an earlier banding call does not carry over
        ' to this one.
        Used_Reduction = False
        ' Computed once per call rather than per panel, and without Output, so these lookups add
        ' no report rows.
        Dim Cnet_Neg_Mid As Double = Cnet_Roof_ParRidge(False)
        Dim Cnet_Pos_Mid As Double = Cnet_Roof_ParRidge(True)

        ' Zero Cp pairs passed to the h/2, h and 2h bands.
        Dim Cp_Neg_Zero As Double = 0
        Dim Cp_Pos_Zero As Double = 0
        Dim Cp_Neg_h2 As Double = 0
        Dim Cp_Pos_h2 As Double = 0
        Dim Cp_Neg_h As Double = 0
        Dim Cp_Pos_h As Double = 0
        ' OH_Long and OH_X both look up "OH_X", and OH_Short and OH_Y both look up "OH_Y", so each
        ' pair refers to the same overhang.
        Dim OH_Long As ClsOverhang = Me("OH_X")
        Dim OH_Short As ClsOverhang = Me("OH_Y")
        Dim OH_X As ClsOverhang = Me("OH_X")
        Dim OH_Y As ClsOverhang = Me("OH_Y")
        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction)

        'expand panels 
        Dim By_Par_L As Double
        Dim By_Par_Front As Double
        Dim By_Par_Back As Double
        ' Counts the panels as the loop runs over them.
        Dim Ct As Integer = -1
        For Each P As ClsPanel In Panels
            Ct += 1

            ' Chooses how panel coordinates map to distances from the windward edge. Positive
            ' directions add the offset to the minimum coordinate, negative directions subtract
            ' the maximum coordinate from the offset, so the windward side always ends up at the
            ' small distance.
            Select Case Wind_Direction
                ' Example: L_ParWind 60 and an OH_X width of 2 give By_Par_L 32; a panel from X
                ' −10 to 5 then covers distances 22 to 37.
                Case "Parallel to Ridge", "Wind Dir +X"
                    'width and length parallel
                    If Building.BuildingType = "L Shaped" Then
                        Dim OH_Yn As ClsOverhang = Overhangs.End1_NegY
                        ' On an L-shaped building, panels at the End2 roof or overhang or at the
                        ' X-side roof and overhang locations use half of L4 plus the End1_NegY
                        ' overhang width; the others use L2 minus half of L4 plus that width. With
                        ' L4 = 20, L2 = 50 and width 2 this gives 12 and 42.
                        By_Par_L = If(P.Location = "RoofLocations.End2" Or P.Location = "OH_END2_-X" Or P.Location = "Roof_-X" Or P.Location = "Roof_+X" Or P.Location = "OH_-X" Or P.Location = "OH_+X",
                                      Building.LShaped.L4.Feet / 2 + OH_Yn.Width,
                                      Building.LShaped.L2.Feet - (Building.LShaped.L4.Feet) / 2 + OH_Yn.Width)
                    Else
                        By_Par_L = L_ParWind / 2 + OH_X.Width
                    End If
                    By_Par_Front = P.X_min + By_Par_L
                    By_Par_Back = P.X_max + By_Par_L
                ' Mirror of the +X case: with By_Par_L 32, the panel from X −10 to 5 covers 27 to
                ' 42.
                Case "Wind Dir -X", "Parallel to Ridge -X"
                    If Building.BuildingType = "L Shaped" Then
                        Dim OH_Yn As ClsOverhang = Overhangs.End1_NegY
                        ' In this direction both branches of the If give L4/2 plus the End1_NegY
                        ' width.
                        By_Par_L = If(P.Location = "RoofLocations.End2" Or P.Location = "OH_END2_-X" Or P.Location = "Roof_-X" Or P.Location = "Roof_+X" Or P.Location = "OH_-X" Or P.Location = "OH_+X",
                                     Building.LShaped.L4.Feet / 2 + OH_Yn.Width,
                                     Building.LShaped.L4.Feet / 2 + OH_Yn.Width)
                    Else
                        By_Par_L = L_ParWind / 2 + OH_Long.Width
                    End If
                    By_Par_Front = By_Par_L - P.X_max
                    By_Par_Back = By_Par_L - P.X_min
                ' Y-direction winds use the panels' Y coordinates and the OH_Y width. On an
                ' L-shaped building the offset is L3 − L1/2 + OH_Y.Width, e.g. 40 − 15 + 2 = 27.
                Case "Normal to Ridge", "Wind Dir +Y"
                    'width and length reverse
                    Dim OH_Yn As ClsOverhang
                    If Building.BuildingType = "L Shaped" Then
                        OH_Yn = Overhangs.End2_NegX
                        By_Par_L = Building.LShaped.L3.Feet - Building.LShaped.L1.Feet / 2 + OH_Y.Width
                    Else
                        By_Par_L = L_ParWind / 2 + OH_Y.Width

                    End If
                    By_Par_Front = P.Y_min + By_Par_L
                    By_Par_Back = P.Y_max + By_Par_L
                ' On an L-shaped building the offset is half of L1 plus the width of
                ' Overhangs.Walls.
                Case "Normal to Eave", "Wind Dir -Y"
                    'width and length reverse
                    If Building.BuildingType = "L Shaped" Then
                        By_Par_L = Building.LShaped.L1.Feet / 2 + Overhangs.Walls.Width
                    Else
                        By_Par_L = L_ParWind / 2 + OH_Short.Width
                    End If
                    By_Par_Front = By_Par_L - P.Y_max
                    By_Par_Back = By_Par_L - P.Y_min
            End Select

            'four conditions
            'and even if within range call this code
            If By_Par_Front < Xl_Min Then
                Dim Xci As Double = Math.Max(0, By_Par_Front)
                Dim Xcf As Double = Math.Min(Xl_Min, By_Par_Back)
                Dim Panels_In_Range As ClsPanel_Collection = P.Split_Panels_For_Range(Wind_Direction, Xci, Xcf, By_Par_L)
                'add cp values
                'determine if panels match the range and split if so.
                Dim Desc_FAQ As String = ""
                ' Marks band descriptions with "**" while Used_Reduction is set; Generate_Output
                ' prints the matching footnote.
                If Used_Reduction = True Then
                    Desc_FAQ = "**"
                End If
                Cp_Roof.Add_Norm(Var, Desc_FAQ & Desc, 0, Xcf, Cnet_Pos_Mid, Cnet_Neg_Mid, Panels_In_Range, Nothing, "", False)
            End If

            ' The four tests are not exclusive, so one panel can feed several bands, each with its
            ' own split for that range.
            If By_Par_Front < Xl_Zero And By_Par_Back >= Xl_Min Then
                Dim XCi As Double = Math.Max(Me.H_Meanht / 2, By_Par_Front)
                Dim XCf As Double = Math.Min(Xl_Zero, By_Par_Back)
                Dim Panels_In_Range As ClsPanel_Collection = P.Split_Panels_For_Range(Wind_Direction, XCi, XCf, By_Par_L)
                'add cp values
                'determine if panels match the range and split if so.
                Cp_Roof.Add_Par(Var, Desc, Loc, Me.H_Meanht / 2, "h/2", Me.H_Meanht, "h", XCi, XCf, Cp_Pos_Zero, Cp_Neg_Zero, Panels_In_Range, Nothing, False)
            End If

            ' Third band, labelled h to 2h, starting at h or the panel front, whichever is larger.
            If By_Par_Front < Xl_H And By_Par_Back >= Xl_Zero Then
                Dim XCi As Double = Math.Max(Me.H_Meanht, By_Par_Front)
                Dim XCf As Double = Math.Min(Xl_H, By_Par_Back)
                Dim Panels_In_Range As ClsPanel_Collection = P.Split_Panels_For_Range(Wind_Direction, XCi, XCf, By_Par_L)
                'add cp values
                'determine if panels match the range and split if so.
                Cp_Roof.Add_Par(Var, Desc, Loc, Me.H_Meanht, "h", 2 * Me.H_Meanht, "2h", XCi, XCf, Cp_Pos_h2, Cp_Neg_h2, Panels_In_Range, Nothing, False)
            End If
            ' Last band, labelled >2h, from 2h or the panel front, whichever is larger, to the
            ' panel back; it is the only band whose end comes from the panel itself.
            If By_Par_Back > Xl_H Then
                Dim XCi As Double = Math.Max(Me.H_Meanht * 2, By_Par_Front)
                Dim XCf As Double = By_Par_Back
                Dim Panels_In_Range As ClsPanel_Collection = P.Split_Panels_For_Range(Wind_Direction, XCi, XCf, By_Par_L)
                'add cp values
                'determine if panels match the range and split if so.
                Cp_Roof.Add_Par(Var, Desc, Loc, 2 * Me.H_Meanht, ">2h", By_Par_Back, "", XCi, XCf, Cp_Pos_h, Cp_Neg_h, Panels_In_Range, Nothing, False)
            End If
        Next
        Return Cp_Roof

    End Function

    ''' <summary>
    ''' Builds roof and overhang coefficients for wind parallel to the ridge by roof type. Overhang
    ''' and roof location groups go through Determine_Roof_Cnet_ParRidge, and some roof types add
    ''' fixed entries for underside surfaces. UseParRidgeCriteria is set to True on the returned
    ''' collection, and the normal-to-ridge path also gets it whenever it delegates here.
    ''' </summary>
    Private Function Cnet_Roof_ParRidge_Panels(Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction) With {
           .UseParRidgeCriteria = True
        }

        ' Domed and any roof type not listed return an empty collection.
        Select Case Building.RoofType
            Case "Monoslope", "Flat", "Sawtooth", "Stepped"
                'potential for one or two overhangs
                Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                Dim OH_Y As ClsOverhang = Me("OH_Y")
                Dim OH_X As ClsOverhang = Me("OH_X")
                Dim OH_Y2 As ClsOverhang = Me("OH_Y")
                Dim P_Roof_All As ClsPanel_Collection = Panels.Find_Panels(Functions_ZalsaFen.List_Roof(), 0)
                Dim P_OH_All As ClsPanel_Collection = New ClsPanel_Collection From {P_OHxn, P_OHyn, P_OHxp, P_OHyp}
                ' The combined overhang group is banded as one set, and 0 is passed as the second
                ' argument of Add.
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_OH", "Cnet - Overhang Coefficient (+Int Press, -Int Press)", "", P_OH_All), 0)
                Dim Cnet_Pos_Mid As Double = Cnet_Roof_ParRidge(PosIntPress:=True)
                Dim Cnet_Neg_Mid As Double = Cnet_Roof_ParRidge(PosIntPress:=False)
                ' The roof is one band from the windward overhang width to L_ParWind plus that
                ' width, e.g. 2 to 62 for L 60 and a 2 ft overhang; this needs OH_Windward to
                ' exist.
                Cp_Roof.Add_Norm("Cnet_RF", "Cnet - Roof Coefficient (+Int Press, -Int Press)", OH_Windward.Width, L_ParWind + OH_Windward.Width, Cnet_Pos_Mid, Cnet_Neg_Mid, P_Roof_All, Nothing, "", False)
            Case "Gabled", "MultiGabled"
                'potential for up to seven overhangs
                Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                Dim P_OHxypp As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y", 0, 0)
                Dim P_OHxypn As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y", 0, 0)
                Dim P_OHxynp As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y", 0, 0)
                Dim P_OHxynn As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y", 0, 0)

                Dim OH_X As ClsOverhang = Me("OH_+X")
                Dim OH_Xn As ClsOverhang = Me("OH_-X")
                Dim OH_Yn As ClsOverhang = Me("OH_-Y")
                Dim Psoff As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                Dim Proof As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                Dim P_OH_All As ClsPanel_Collection = New ClsPanel_Collection From {P_OHxypp, P_OHxypn, P_OHxynp, P_OHxynn, P_OHyn, P_OHyp}
                ' Six overhang locations, the four corner pieces included, are banded together and
                ' added with the GCPI of the "OH_+X" overhang; the two roof slopes follow with
                ' Nothing in its place.
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_OH", "Cnet - Overhang Coefficient (+Int Press, -Int Press) ", "All", P_OH_All), OH_X.GCPI)
                Dim P_roof As ClsPanel_Collection = New ClsPanel_Collection From {Proof, Psoff}
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_RF", "Cnet - Roof Coefficient (+Int Press, -Int Press) ", "All", P_roof), Nothing)

            Case "Hipped"
                'up to four overhangs
                Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                Dim OH_Y As ClsOverhang = Me("OH_+Y")
                Dim OH_Xn As ClsOverhang = Me("OH_-X")
                Dim OH_Yn As ClsOverhang = Me("OH_-Y")

                'four roofs
                Dim Psoff As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                Dim Proof As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                Dim Psyp As ClsPanel_Collection = Panels.Find_Panels("Roof_-X", 0, 0)
                Dim Psyn As ClsPanel_Collection = Panels.Find_Panels("Roof_+X", 0, 0)
                Dim P_OH_All As ClsPanel_Collection = New ClsPanel_Collection From {P_OHxp, P_OHxn, P_OHyn, P_OHyp}
                ' Hipped roofs band four overhangs together using the +Y overhang's GCPI, and then
                ' all four roof planes.
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_OH", "Cnet - Overhang Coefficient (+Int Press, -Int Press)", "", P_OH_All), OH_Y.GCPI)
                Dim P_roof As ClsPanel_Collection = New ClsPanel_Collection From {Proof, Psoff, Psyn, Psyp}
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_RF", "Cnet - Roof Coefficient (+Int Press, -Int Press)", "", P_roof), Nothing)
            Case "Mansard"
                'up to eight overhangs
                Dim P_OH_Yp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                Dim P_OH_Yn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                Dim P_OH_Xp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                Dim P_OH_Xn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                Dim P_OH_xypp As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y", 0, 0)
                Dim P_OH_xypn As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y", 0, 0)
                Dim P_OH_xynp As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y", 0, 0)
                Dim P_OH_xynn As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y", 0, 0)
                Dim OH_X As ClsOverhang = Me("OH_+X")
                Dim OH_Y As ClsOverhang = Me("OH_+Y")
                Dim OH_Xn As ClsOverhang = Me("OH_-X")
                Dim OH_Yn As ClsOverhang = Me("OH_-Y")

                'four roofs
                Dim P_Soffit_Yn As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                Dim P_Roof_Yp As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                Dim P_Roof_Top As ClsPanel_Collection = Panels.Find_Panels("RoofLocations.Flat", 0, 0)


                'roof top flagged as flat
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "+Y", P_OH_Yp), OH_Y.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "-Y", P_OH_Yn), OH_Yn.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "+X", P_OH_Xp), OH_X.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "-X", P_OH_Xn), OH_Xn.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "+X-Y", P_OH_xypn), OH_X.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "+X+Y", P_OH_xypp), OH_X.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "-X+Y", P_OH_xynp), OH_Xn.GCPI)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("OH_Top", "Overhang Top ", "-X-Y", P_OH_xynn), OH_Xn.GCPI)

                ' Underside entries use a fixed 0.8 for both internal pressure cases and are added
                ' only for "Parallel to Ridge" and "Normal to Ridge"; a Soffit under "Parallel to
                ' Ridge" adds nothing.
                Select Case Wind_Direction
                    Case "Parallel to Ridge"
                        Select Case OH_Xn.OverhangType
                            Case "Overhang"
                                'three underside panels 
                                Cp_Roof.Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, OH_Xn.Width, 0.8, 0.8, P_OH_Xn, 0, "", False)
                                Cp_Roof.Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, OH_Xn.Width, 0.8, 0.8, P_OH_xynn, 0, "", False)
                                Cp_Roof.Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, OH_Xn.Width, 0.8, 0.8, P_OH_xynp, 0, "", False)

                            Case "Soffit"
                                'two underside panels
                        End Select
                    Case "Normal to Ridge"
                        Select Case OH_Yn.OverhangType
                            Case "Overhang"
                                'one underside panel 
                                Cp_Roof.Add_Norm("OH_Bot", "Overhang Bottom (Windward Face Only)", 0, OH_Yn.Width, 0.8, 0.8, P_OH_Yn, 0, "", False)
                            Case "Soffit"
                                'one underside panel
                                Cp_Roof.Add_Norm("Soffit", "Soffit (Windward Face only)", 0, OH_Yn.Width, 0.8, 0.8, P_OH_Yn, OH_Yn.GCPI, "", False)
                        End Select
                End Select
                ' The mansard's +Y slope, −Y slope and flat top are each banded separately with
                ' Nothing as the second argument.
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Roof", "Roof ", "+Y", P_Roof_Yp), Nothing)
                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Roof", "Roof ", "-Y", P_Soffit_Yn), Nothing)

                Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Roof", "Roof ", "Flat", P_Roof_Top), Nothing)

            Case "Arched"
                'four overhangs
                Dim P_Roof_Top As ClsPanel_Collection = Panels.Find_Panels("Roof", 0, 0)
                Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                Dim OH_X As ClsOverhang = Me("OH_X")
                Dim OH_Y As ClsOverhang = Me("OH_Y")

                ' Arched roofs band the whole "Roof" group first and merge it with AddRange rather
                ' than Add.
                Cp_Roof.AddRange(Determine_Roof_Cnet_ParRidge("Cnet_RF", "Cnet - Roof Coefficient (+Int Press, -Int Press)", " ", P_Roof_Top))
                'two x overhangs if overhang
                Dim P_OHxyn As New ClsPanel_Collection
                ' X overhangs are included only when their type is not "None", and Y overhangs the
                ' same way; if neither qualifies, no overhang banding happens. The combined group
                ' uses OH_Y's GCPI even when it holds only X overhangs.
                If OH_X.OverhangType <> "None" Then
                    P_OHxyn.Add(P_OHxp)
                    P_OHxyn.Add(P_OHxn)
                End If
                'two y overhangs
                If OH_Y.OverhangType <> "None" Then
                    P_OHxyn.Add(P_OHyp)
                    P_OHxyn.Add(P_OHyn)
                End If
                If P_OHxyn.Count > 0 Then
                    Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_OH", "Cnet - Overhang Coefficient (+Int Press, -Int Press)", "", P_OHxyn), OH_Y.GCPI)
                End If

            Case "Domed"

        End Select
        Return Cp_Roof
    End Function

    ''' <summary>
    ''' Builds roof and overhang coefficients for winds across the ridge or eave. L-shaped buildings
    ''' return an empty collection. For the other types, each roof type picks windward or leeward
    ''' Cnet pairs and adds bands measured from the windward edge. Where the windward lookup is
    ''' used, the more severe of condition 1 and condition 2 is kept for each internal pressure
    ''' case. "Parallel to Ridge" replaces the collection with Cnet_Roof_ParRidge_Panels.
    ''' </summary>
    Private Function Cnet_Roof_NormRidge_Panels(Panels As ClsPanel_Collection, Optional Output As ClsOutput_Collection = Nothing) As ClsCp_Roof_Collection
        'uses Elevation Panels to generate Cp Roof values
        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction)

        'question how to handle Normal to Eve and Normal to Ridge & Parralle to Ridge and Normal to Ridge if L Shaped
        Dim Cnet_Pos As Double
        Dim Cnet_Neg As Double

        Dim Cnet_Pos2 As Double
        Dim Cnet_Neg2 As Double

        If Not Building.BuildingType = "L Shaped" Then
            Cp_Roof.UseParRidgeCriteria = False
            'non L-shaped elevations 
            'determine overhang collections
            Dim Panel_Width As Double = L_ParWind
            If Not OH_Windward Is Nothing Then
                Panel_Width += OH_Windward.Width
            End If
            If Not OH_Leeward Is Nothing Then
                Panel_Width += OH_Leeward.Width
            End If

            Select Case Building.RoofType
                Case "Monoslope", "Flat", "Sawtooth", "Stepped"
                    'potential for one or two overhangs
                    Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                    Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                    Dim P_soffitxp As ClsPanel_Collection = Panels.Find_Panels("Soffit_+X", 0, 0) 'maybe an issue
                    Dim P_soffitxn As ClsPanel_Collection = Panels.Find_Panels("Soffit_-X", 0, 0) 'maybe an issue
                    Dim P_soffityp As ClsPanel_Collection = Panels.Find_Panels("Soffit_+Y", 0, 0) 'maybe an issue
                    Dim P_soffityn As ClsPanel_Collection = Panels.Find_Panels("Soffit_-Y", 0, 0) 'maybe an issue
                    Dim OH_Xc As ClsOverhang = Me("OH_+X")
                    Dim OH_Y As ClsOverhang = Me("OH_+Y")
                    Dim OH_Xn As ClsOverhang = Me("OH_-X")
                    Dim OH_Yn As ClsOverhang = Me("OH_-Y")
                    'determines what to output based upon the wind direction and location of nonexistant overhang
                    Select Case Wind_Direction
                        ' For these roof types, "Normal to Ridge" uses the leeward roof
                        ' coefficients and "Normal to Eave" uses the windward ones.
                        Case "Normal to Ridge"
                            Cnet_Pos = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                            Cnet_Pos2 = Cnet_Pos
                            Cnet_Neg2 = Cnet_Neg
                            Dim By_Added As Double
                            'if there is an OH
                            If OH_Yn.OverhangType <> "None" Then
                                'add Panels
                                Select Case OH_Yn.OverhangType
                                    Case "Overhang"
                                        By_Added = 0
                                    Case "Soffit"
                                        By_Added = 0
                                End Select
                                Dim ALL_Panels As ClsPanel_Collection = New ClsPanel_Collection From {P_OHxp, P_OHxn, P_OHyp, P_OHyn}
                                ' The overhang band runs from Panel_Width minus the +Y overhang
                                ' width up to Panel_Width, e.g. 32 to 33.5 for a width of 33.5 and
                                ' a 1.5 ft overhang.
                                Cp_Roof.Add_Norm("Cnet_OH_LW", "Cnet - Overhang Leeward Coefficient (+Int Press, -Int Press)", Panel_Width - OH_Y.Width, Panel_Width, Cnet_Pos, Cnet_Neg, ALL_Panels, By_Added, "", False)
                            End If

                            'Add Roof Panels
                            Dim P_RF_all As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                            Cp_Roof.Add_Norm("Cnet_RF_LW", "Cnet - Leeward Roof Coefficient (+Int Press, -Int Press)", OH_Windward.Width, L_ParWind + OH_Windward.Width, Cnet_Pos, Cnet_Neg, P_RF_all, Nothing, "", False)
                        Case "Normal to Eave"
                            'only windward faces
                            Cnet_Pos = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=True, Output:=Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=False, Output:=Output)
                            Cnet_Pos2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=True, Output:=Output)
                            Cnet_Neg2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=False, Output:=Output)

                            ' Keeps the more severe value in each case. On an enclosed building at
                            ' 10°, condition 1 and condition 2 give −1.09 and −0.28 for the
                            ' positive case, so Min keeps −1.09; for the negative case they give
                            ' −0.79 and 0.02, so Max keeps 0.02.
                            Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                            Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)

                            ' The guard tests the +Y overhang, while the band's start uses the −Y
                            ' overhang width.
                            If OH_Y.OverhangType <> "None" Then
                                'add overhang windward coefficients if there is an overhang
                                Dim All_Panels As ClsPanel_Collection = New ClsPanel_Collection From {P_OHxp, P_OHxn, P_OHyp, P_OHyn}
                                Cp_Roof.Add_Norm("Cnet_OH_WW", "Cnet - Overhang Windward Coefficient (+Int Press, -Int Press)", Panel_Width - OH_Yn.Width, Panel_Width, Cnet_Pos, Cnet_Neg, All_Panels, 0, "", False)
                            End If

                            'add x roof windward
                            Dim P_RF_all As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                            ' The roof band runs from the windward overhang width to L_ParWind
                            ' plus that width.
                            Cp_Roof.Add_Norm("Cnet_RF_WW", "Cnet - Windward Roof Coefficient (+Int Press, -Int() Press)", OH_Windward.Width, L_ParWind + OH_Windward.Width, Cnet_Pos, Cnet_Neg, P_RF_all, Nothing, "", False)

                        Case "Parallel to Ridge"
                            ' Replaces the whole collection, and the callee sets
                            ' UseParRidgeCriteria to True, so the False set above does not apply
                            ' on this path.
                            Cp_Roof = Cnet_Roof_ParRidge_Panels(Panels)
                    End Select
                Case "Gabled", "MultiGabled"
                    'potential for up to seven overhangs
                    Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim P_OHxypp As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y", 0, 0)
                    Dim P_OHxypn As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y", 0, 0)
                    Dim P_OHxynp As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y", 0, 0)
                    Dim P_OHxynn As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y", 0, 0)
                    Dim P_soffityp As ClsPanel_Collection = Panels.Find_Panels("Soffit_+Y", 0, 0) 'maybe an issue
                    Dim P_soffityn As ClsPanel_Collection = Panels.Find_Panels("Soffit_-Y", 0, 0) 'maybe an issue
                    Dim OH_Xc As ClsOverhang = Me("OH_+X")
                    Dim OH_Y As ClsOverhang = Me("OH_+Y")
                    Dim OH_Xn As ClsOverhang = Me("OH_-X")
                    Dim OH_Yn As ClsOverhang = Me("OH_-Y")
                    Dim P_roofyn As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim P_roofyp As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Select Case Wind_Direction
                        Case "Normal to Ridge"
                            Cnet_Pos = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=True, Output:=Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=False, Output:=Output)
                            Cnet_Pos2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=True, Output:=Output)
                            Cnet_Neg2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=False, Output:=Output)
                            ' Same severity rule as above: the smaller positive-case value and the
                            ' larger negative-case value are kept.
                            Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                            Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)
                            If OH_Yn.OverhangType <> "None" Then
                                'overhang windward coefficients
                                Dim All_Panels As ClsPanel_Collection = New ClsPanel_Collection From {P_OHyn, P_OHxypn, P_OHxynn}
                                ' The windward overhang group is the −Y edge plus the two −Y
                                ' corner pieces, banded from 0 to the −Y overhang width with that
                                ' overhang's GCPI.
                                Cp_Roof.Add_Norm("Cnet_OH_WW", "Cnet - Overhang Coefficient Windward", 0, OH_Yn.Width, Cnet_Pos, Cnet_Neg, All_Panels, OH_Yn.GCPI, "", False)
                            End If
                            ' Flips the −Y roof panels returned by Find_Panels in place before
                            ' they are banded.
                            P_roofyn.Flip_About_Y()

                            'two roof windward coefficients
                            Cp_Roof.Add_Norm("Cnet_RF_WW", "Cnet - Roof Windward Coefficient (+Int Press, -Int Press)", OH_Windward.Width, L_ParWind / 2 + (OH_Yn.Width), Cnet_Pos, Cnet_Neg, P_roofyn, Nothing, "", False)

                            'two leeward roof max and min (sort of)
                            Cnet_Pos = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                            Cnet_Pos2 = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                            Cnet_Neg2 = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                            Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                            Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)

                            If OH_Yn.OverhangType <> "None" Then
                                'overhang leeward coefficients
                                Dim All_Panels As ClsPanel_Collection = New ClsPanel_Collection From {P_OHyp, P_OHxypp, P_OHxynp}
                                ' The leeward overhang band starts at the far wall line, e.g. 62
                                ' to 64 for L 60 and a 2 ft overhang.
                                Cp_Roof.Add_Norm("Cnet_OH_LW", "Cnet - Overhang Coefficient Leeward (+Int Press, -Int Press)", OH_Yn.Width + L_ParWind, OH_Yn.Width * 2 + L_ParWind, Cnet_Pos, Cnet_Neg, All_Panels, OH_Yn.GCPI, "", False)
                            End If
                            'two roof leeward coefficients
                            Cp_Roof.Add_Norm("Cnet_RF_LW", "Cnet - Leeward Roof Coefficient (+Int Press, -Int Press)", L_ParWind / 2, L_ParWind + (OH_Yn.Width * 2), Cnet_Pos, Cnet_Neg, P_roofyp, Nothing, "", False)

                        Case "Parallel to Ridge"
                            Cp_Roof = Cnet_Roof_ParRidge_Panels(Panels)
                    End Select
                Case "Hipped"
                    'up to four overhangs
                    Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                    Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                    Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim P_soffityp As ClsPanel_Collection = Panels.Find_Panels("Soffit_+Y", 0, 0) 'maybe an issue
                    Dim P_soffityn As ClsPanel_Collection = Panels.Find_Panels("Soffit_-Y", 0, 0) 'maybe an issue
                    Dim P_roofyn As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim P_roofyp As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Dim P_roofxp As ClsPanel_Collection = Panels.Find_Panels("Roof_+X", 0, 0)
                    Dim P_roofxn As ClsPanel_Collection = Panels.Find_Panels("Roof_-X", 0, 0)
                    Dim OH_Xc As ClsOverhang = Me("OH_+X")
                    Dim OH_Yc As ClsOverhang = Me("OH_+Y")
                    Dim OH_Xn As ClsOverhang = Me("OH_-X")
                    Dim OH_Yn As ClsOverhang = Me("OH_-Y")
                    'determines what to output based upon the wind direction and location of nonexistant overhang
                    Select Case Wind_Direction
                        Case "Normal to Ridge"
                            'only windward faces
                            Cnet_Pos = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=True, Output:=Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=False, Output:=Output)
                            Cnet_Pos2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=True, Output:=Output)
                            Cnet_Neg2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=False, Output:=Output)
                            Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                            Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)
                            'overhang windward coeff if corresponding overhang
                            If OH_Yn.OverhangType <> "None" Then
                                Cp_Roof.Add_Norm("Cnet_OH_WW", "Cnet - Overhang Windward Coefficient (+Int Press, -Int Press)", 0, OH_Yn.Width, Cnet_Pos, Cnet_Neg, P_OHyn, OH_Yn.GCPI, "", False)
                            End If
                            'windward roof coefficient
                            P_roofyn.Flip_About_Y()
                            ' The windward set includes the two end hip planes together with the
                            ' −Y plane; a clone of the same end planes also goes through the
                            ' parallel-ridge banding under "Cnet_RF_RP".
                            Dim P_Roof_Windward As New ClsPanel_Collection From {P_roofyn, P_roofxp, P_roofxn}
                            Cp_Roof.Add_Norm("Cnet_RF_WW", "Cnet - Roof Windward Coefficient (+Int Press, -Int Press)", OH_Windward.Width, L_ParWind / 2 + OH_Yn.Width, Cnet_Pos, Cnet_Neg, P_Roof_Windward, Nothing, "", False)
                            Dim P_Roof_Filterin_X As New ClsPanel_Collection From {P_roofxp, P_roofxn}
                            Cp_Roof.Add(Determine_Roof_Cnet_ParRidge("Cnet_RF_RP", "Cnet - Roof Ridge Parallel to Wind (+Int Press, -Int Press)", "", ZalsaDex.Extensions.Clone(P_Roof_Filterin_X)), Nothing)

                            'two leeward roof max
                            Cnet_Pos = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                            Cnet_Pos = Cnet_Pos
                            Cnet_Neg = Cnet_Neg
                            If OH_Yn.OverhangType <> "None" Then
                                Dim P_Overhang_LW As New ClsPanel_Collection From {P_OHyp, P_OHxp, P_OHxn}
                                'leeward overhang coeff
                                Cp_Roof.Add_Norm("Cnet_OH_LW", "Cnet - Overhang Leeward Coefficient (+Int Press, -Int Press)", OH_Yn.Width + L_ParWind, OH_Yn.Width * 2 + L_ParWind, Cnet_Pos, Cnet_Neg, P_Overhang_LW, OH_Yn.GCPI, "", False)
                            End If
                            'roof leeward coefficients
                            Cp_Roof.Add_Norm("Cnet_RF_LW", "Cnet - Roof Leeward Coefficient (+Int Press, -Int Press)", L_ParWind / 2, L_ParWind + (OH_Yc.Width * 2), Cnet_Pos, Cnet_Neg, P_roofyp.Clone, Nothing, "", False)
                        Case "Parallel to Ridge"
                            Cp_Roof = Cnet_Roof_ParRidge_Panels(Panels)
                    End Select
                Case "Mansard"
                    'up to eight overhangs
                    Dim P_OHxp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                    Dim P_OHxn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                    Dim P_OHyp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)
                    Dim P_OHyn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim P_OHxynn As ClsPanel_Collection = Panels.Find_Panels("OH_-X-Y", 0, 0)
                    Dim P_OHxynp As ClsPanel_Collection = Panels.Find_Panels("OH_-X+Y", 0, 0)
                    Dim P_OHxypn As ClsPanel_Collection = Panels.Find_Panels("OH_+X-Y", 0, 0)
                    Dim P_OHxypp As ClsPanel_Collection = Panels.Find_Panels("OH_+X+Y", 0, 0)
                    Dim P_soffityn As ClsPanel_Collection = Panels.Find_Panels("Soffit_-Y", 0, 0) 'maybe an issue
                    Dim P_roofyn As ClsPanel_Collection = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Dim P_roofyp As ClsPanel_Collection = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Dim P_Roof_Top As ClsPanel_Collection = Panels.Find_Panels("RoofLocations.Flat", 0, 0)
                    ' Here both "OH_X" lookups and both "OH_Y" lookups use the same key, so each
                    ' signed pair refers to one overhang.
                    Dim OH_X As ClsOverhang = Me("OH_X")
                    Dim OH_Y As ClsOverhang = Me("OH_Y")
                    Dim OH_Xn As ClsOverhang = Me("OH_X")
                    Dim OH_Yn As ClsOverhang = Me("OH_Y")
                    'determines what to output based upon the wind direction and location of nonexistant overhang
                    Select Case Wind_Direction
                        Case "Normal to Ridge"
                            ' Example: W = 40, F_W = 20 and a 2 ft −Y overhang give By_Added = 0.5
                            ' × 20 + 2 = 12, the distance from the windward edge to the start of
                            ' the flat top.
                            Dim TopF As CommonUnit = Building.Mansard.F_W.Feet
                            Dim TopW As CommonUnit = Building.Mansard.W.Feet
                            Dim By_Added As Double
                            ' An overhang bottom is cloned, renamed and flipped before it gets the
                            ' fixed 0.8 pair with zero GCPI; a soffit uses the soffit panels with
                            ' its own GCPI; any other type adds no underside entry.
                            If OH_Yn.OverhangType = "Overhang" Then
                                Dim P_OHWWi As ClsPanel_Collection = P_OHyn.Clone
                                P_OHWWi.Chg_Desc("Overhang Bottom")
                                P_OHWWi.Flip_About_Y()
                                Cp_Roof.Add_Norm("OH_Bot_WW", "Overhang Bottom Surface (Windward Only)", 0, OH_Yn.Width, 0.8, 0.8, P_OHWWi, 0, "", False)
                            ElseIf OH_Yn.OverhangType = "Soffit" Then
                                'one overhang add to windward
                                Cp_Roof.Add_Norm("Soffit_WW", "Overhang Soffit Windward", 0, OH_Yn.Width, 0.8, 0.8, P_soffityn, OH_Yn.GCPI, "", False)
                            Else
                                'Undercut so it's three sides (no overhang top)
                            End If
                            By_Added = 0.5 * (TopW - TopF) + OH_Yn.Width
                            Cnet_Pos = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=True, Output:=Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=False, Output:=Output)
                            Cnet_Pos2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=True, Output:=Output)
                            Cnet_Neg2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=False, Output:=Output)
                            Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                            Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)
                            'overhang windward
                            If OH_Yn.OverhangType <> "None" Then
                                ' The −Y overhang top is banded to its own width, and the −Y
                                ' corner pieces run to By_Added with their X-side GCPI.
                                Cp_Roof.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, OH_Yn.Width, Cnet_Pos, Cnet_Neg, P_OHyn, OH_Yn.GCPI, "", False)
                                Cp_Roof.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, By_Added, Cnet_Pos, Cnet_Neg, P_OHxynn, OH_Xn.GCPI, "", False)
                                Cp_Roof.Add_Norm("OH_WW", "Overhang Top Windward Edge", 0, By_Added, Cnet_Pos, Cnet_Neg, P_OHxypn, OH_X.GCPI, "", False)
                            End If
                            'two roof windward
                            Cp_Roof.Add_Norm("Roof_WW", "Roof (Windward)", OH_Yn.Width, By_Added, Cnet_Pos, Cnet_Neg, P_roofyn, Nothing, "", False)

                            'leeward roof coefficients
                            Cnet_Pos = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                            Cnet_Neg = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                            ' Position of the leeward wall line: windward overhang width plus
                            ' building length.
                            Dim XCF_LW As Double = OH_Yn.Width + L_ParWind

                            '2 roof leeward coeff
                            Cp_Roof.Add_Norm("Roof_LW", "Cnet - Roof (Leeward)", By_Added, By_Added + TopF, Cnet_Pos, Cnet_Neg, P_roofyp, Nothing, "", False)
                            Cp_Roof.Add_Norm("Roof_LW", "Cnet - Roof (Leeward)", By_Added, XCF_LW, Cnet_Pos, Cnet_Neg, P_Roof_Top, Nothing, "", False)

                            If OH_Yn.OverhangType <> "None" Then
                                'overhang is leeward
                                'leeward overhang coeff
                                Cp_Roof.Add_Norm("OH_LW", "Overhang Top (Leeward)", XCF_LW, OH_Yn.Width * 2 + L_ParWind, Cnet_Pos, Cnet_Neg, P_OHyp, OH_Y.GCPI, "", False)

                                'normal to ridge
                                Cp_Roof.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", XCF_LW, L_ParWind + OH_Yn.Width + OH_Y.Width, Cnet_Pos, Cnet_Neg, P_OHxynp.Clone, OH_Xn.GCPI, "", False)
                                Cp_Roof.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", XCF_LW, L_ParWind + OH_Yn.Width + OH_Y.Width, Cnet_Pos, Cnet_Neg, P_OHxypp.Clone, OH_X.GCPI, "", False)

                                'Normal to eave
                                Cp_Roof.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", By_Added, XCF_LW, Cnet_Pos, Cnet_Neg, P_OHxn.Clone, OH_Xn.GCPI, "", False)
                                Cp_Roof.Add_Norm("OH_LW", "Overhang Top Leeward Edge ", By_Added, XCF_LW, Cnet_Pos, Cnet_Neg, P_OHxp.Clone, OH_X.GCPI, "", False)
                            End If
                        Case "Parallel to Ridge"
                            Cp_Roof = Cnet_Roof_ParRidge_Panels(Panels)
                    End Select
                Case "Arched"
                    ' Arched roofs get no Select on wind direction, so the same windward and
                    ' leeward assignment applies whatever Wind_Direction holds.
                    Dim P_xn As ClsPanel_Collection = Panels.Find_Panels("OH_-X", 0, 0)
                    Dim P_xp As ClsPanel_Collection = Panels.Find_Panels("OH_+X", 0, 0)
                    Dim P_yn As ClsPanel_Collection = Panels.Find_Panels("OH_-Y", 0, 0)
                    Dim P_yp As ClsPanel_Collection = Panels.Find_Panels("OH_+Y", 0, 0)

                    'place all roof panels in appropiate -Y or +Y sections
                    Dim Pr As ClsPanel
                    Dim PN As ClsPanel_Collection
                    Dim Pp As ClsPanel_Collection
                    ' X-side overhang panels whose Y_max is 0.01 or less join the −Y group and the
                    ' rest join the +Y group, so the X overhangs are split at the ridge line Y = 0
                    ' with a small tolerance.
                    For Each Pr In P_xn
                        If Pr.Y_max <= 0.01 Then
                            P_yn.Add(Pr)
                        Else
                            P_yp.Add(Pr)
                        End If
                    Next
                    For Each Pr In P_xp
                        If Pr.Y_max <= 0.01 Then
                            P_yn.Add(Pr)
                        Else
                            P_yp.Add(Pr)
                        End If
                    Next
                    ' Renames "Roof" panels in the Panels collection passed in to "Roof_−Y" or
                    ' "Roof_+Y" by the same 0.01 test. The change stays on those panel objects, so
                    ' a later lookup of "Roof" no longer matches them.
                    For Each Pr In Panels
                        If Pr.Location = "Roof" Then
                            Select Case Pr.Y_max
                                Case Is <= 0.01
                                    Pr.Location = "Roof_-Y"
                                Case Else
                                    Pr.Location = "Roof_+Y"
                            End Select
                        End If
                    Next

                    PN = Panels.Find_Panels("Roof_-Y", 0, 0)
                    Pp = Panels.Find_Panels("Roof_+Y", 0, 0)
                    Dim OH_X As ClsOverhang = Me("OH_X")
                    Dim OH_Y As ClsOverhang = Me("OH_Y")
                    Cnet_Pos = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=True, Output:=Output)
                    Cnet_Neg = Cnet_Roof_NormRidge_Windward(Condition:=1, PosIntPress:=False, Output:=Output)
                    Cnet_Pos2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=True, Output:=Output)
                    Cnet_Neg2 = Cnet_Roof_NormRidge_Windward(Condition:=2, PosIntPress:=False, Output:=Output)
                    Cnet_Pos = Math.Min(Cnet_Pos, Cnet_Pos2)
                    Cnet_Neg = Math.Max(Cnet_Neg, Cnet_Neg2)
                    'two overhang windward
                    Dim Cnet_ppos As Double = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                    Dim Cnet_pneg As Double = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                    Dim Cnet_ppos2 As Double = Cnet_Roof_NormRidge_Leeward_Pos(Output)
                    Dim Cnet_pneg2 As Double = Cnet_Roof_NormRidge_Leeward_Neg(Output)
                    Dim Cnet_pPos3 As Double = Math.Min(Cnet_ppos, Cnet_ppos2)
                    Dim Cnet_ppneg3 As Double = Math.Max(Cnet_pneg, Cnet_pneg2)

                    ' Both arched overhang bands depend only on the +Y overhang's type and use its
                    ' width and GCPI: the windward band runs from 0 to that width, the leeward
                    ' band from L plus that width outward.
                    If OH_Y.OverhangType <> "None" Then
                        Cp_Roof.Add_Norm("Cnet_OH_WW", "Cnet - Overhang Windward (+Int Press, -Int Press)", 0, OH_Y.Width, Cnet_Pos, Cnet_Neg, P_yn, OH_Y.GCPI, "", False)
                        Cp_Roof.Add_Norm("Cnet_OH_LW", "Cnet - Overhang Leeward (+Int Press, -Int Press)", L_ParWind + OH_Y.Width, L_ParWind + (OH_Y.Width * 2), Cnet_pPos3, Cnet_ppneg3, P_yp, OH_Y.GCPI, "", False)
                    End If
                    'roof windward
                    Cp_Roof.Add_Norm("Cnet_RF_WW", "Cnet - Windward Roof Coefficient (+Int Press, -Int Press)", OH_Windward.Width, L_ParWind / 2 + (OH_Y.Width), Cnet_Pos, Cnet_Neg, PN.Clone, Nothing, "", False)
                    'roof leeward
                    Cp_Roof.Add_Norm("Cnet_RF_LW", "Cnet - Leeward Roof Coefficient (+Int Press, -Int Press)", L_ParWind / 2, L_ParWind + (OH_Y.Width * 2), Cnet_pPos3, Cnet_ppneg3, Pp.Clone, Nothing, "", False)
                Case "Domed"

            End Select
        End If
        Return Cp_Roof

    End Function

    ''' <summary>
    ''' Returns a new empty collection tagged with the current wind direction.
    ''' </summary>
    Private Function Generate_Cp_Roof_Table() As ClsCp_Roof_Collection
        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction)
        Return Cp_Roof
    End Function

    ''' <summary>
    ''' Roof-area reduction factor: 1 up to 100 sq ft, 0.8 from 1000 sq ft, and linear in between
    ''' with a change of slope at 250. Example: 175 gives 1 − 75/1500 = 0.95, and 625 gives 0.9 −
    ''' 375/7500 = 0.85. Both formulas give 0.9 at 250, and the second gives 0.8 at 1000, so the
    ''' factor has no jumps.
    ''' </summary>
    Private Function Reduction(Optional Output As ClsOutput_Collection = Nothing) As Double

        Dim RF As Double
        If Roof_Area <= 100 Then
            RF = 1
        ElseIf Roof_Area >= 1000 Then
            RF = 0.8
        ElseIf Roof_Area <= 250 Then
            RF = (Roof_Area - 100) * -1.0 / 1500 + 1
        Else
            RF = (Roof_Area - 250) * -1.0 / 7500 + 0.9
        End If
        Output?.Add("RF", "Reduction Factor based upon Roof Area per Fig 27.4-1", RF, "ENGLISH", PublicUnits.Unit.None.Places2)
        Return RF
    End Function
    ''' <summary>
    ''' Produces the full report for this wind direction. It sets Roof_Area and the reduction,
    ''' writes the header rows, builds the roof coefficient collection, reports the wall and parapet
    ''' Cnet values, and then for each elevation band computes wall and parapet pressures and
    ''' creates wind elements. It writes both wall tables and the check-out values, builds the roof
    ''' pressure tables, and hands the wind elements to the 3D model. The order matters: panels are
    ''' inserted at every elevation before the band loop looks them up.
    ''' </summary>
    Function Generate_Output(standard As ClsFBC_17) As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        ' Panels come from standard.Building, while the geometry and type tests use this object's
        ' Building property.
        Dim Panels As ClsPanel_Collection = standard.Building.Panels
        Dim Caption As String = ""

        ' Domed roofs label the two ridge directions as load cases A and B; every other case shows
        ' the wind direction itself.
        If Building.RoofType = "Domed" Then
            Select Case Wind_Direction
                Case "Normal to Ridge"
                    Caption = "Load Case A"
                Case "Parallel to Ridge"
                    Caption = "Load Case B"
                Case Else
                    Caption = Wind_Direction
            End Select

        Else
            Caption = Wind_Direction
        End If

        ' Must run before Reduction, which reads Roof_Area; any earlier value is replaced here.
        Roof_Area = Panels.Roof_Area().SquareFeet
        Dim RF As Double = Reduction()

        'Calc Pressures
        Dim Pmin As Double = standard.MinimumPressure(False)
        Dim Pminu As Double = standard.MinimumPressure(True)
        Dim EHt_PressCalcs As Double = 0
        Dim Parap As ClsParapet = Building.Parapet


        'parapet bypasses elevation
        If Parap.IsParapet Then
            EHt_PressCalcs = Building.RHt + Parap.Parapet_Ht
        End If

        Select Case Building.RoofType
            Case "Domed"
                Output.AddHdr(0, Description, Description & " (Ref Fig 27.4-2 & Fig 29.5-1}", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                If Wind_Direction = "Normal to Ridge" Then
                    Output.AddLine("Cp values between A & B and B & C determined by linear interpolation on ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                    Output.AddLine("arcs parallel with the wind.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                Else
                    Output.AddLine("Same As Case A, except Cp values Of A For Theta <= 25 are assumed constant.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
                End If
                Output.Add("h", "Mean Roof Height Of Building", H_Meanht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                Output.Add("RHt", "Ridge Height Of Roof", Building.RHt, PublicUnits.Unit.Length.Ft_m_3places)
            Case Else
                Output.AddHdr(0, Description, Description & " (Ref Table 1609.6.2)", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                Output.Add("h", "Mean Roof Height Of Building", H_Meanht, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                If Parap.IsParapet Then
                    Output.Add("hp", "Height to the top of the Parapet", EHt_PressCalcs, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
                End If
                Output.Add("RHt", "Ridge Height Of Roof", Building.RHt, PublicUnits.Unit.Length.Ft_m_3places)
        End Select
        ' Arched roofs also fall under Case Else above, so they get the ridge-height row twice,
        ' followed by the rise-to-span, elevated and slope rows.
        Select Case Building.RoofType
            Case "Arched"
                'add Arched roof
                Output.Add("RHt", "Ridge Height Of Roof", Building.RHt, PublicUnits.Unit.Length.Ft_m_3places)
                Output.Add("r", "Rise To Span Ratio  (RHt-EHt)/W", Building.Arched.ArchRiseToSpan, PublicUnits.Unit.None.Places3)
                Output.Add("Elev", "Is roof on Elevated Structure (Is EHt>0)", Building.Arched.Elevated.ToString, PublicUnits.Unit.String)
                Output.Add("Slope", "Slope of Roof", Roof_Slope, "ENGLISH", PublicUnits.Unit.Angular.Degrees.Places2)
            Case "Domed"

            Case Else
                Output.Add("Slope", "Slope of Roof", Roof_Slope, "ENGLISH", PublicUnits.Unit.Angular.Degrees.Places2)
        End Select

        Output.AddLine("Where Cnet has more than one value, the more severe wind load condition is used", Colors.Green, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italics)
        Dim WLE As New ClsWindElementCollection
        Dim Cp_Roof As New ClsCp_Roof_Collection(Wind_Direction)
        Dim Cp_Roof_S As New ClsCp_Roof_Collection(Wind_Direction)
        Dim Cp_Roof_P As New ClsCp_Roof_Collection(Wind_Direction)
        ' For L-shaped buildings Cp_Roof is not filled, so both consolidated collections come from
        ' an empty collection and no roof coefficients are reported.
        If Building.BuildingType = "L Shaped" Then
            'need to find neg/pos
            Cp_Roof_S = Cp_Roof.Consolidate(True)
            Cp_Roof_P = Cp_Roof.Consolidate(False)
        Else
            ' Only the exact text "Parallel to Ridge" takes the parallel path; the signed "Wind
            ' Dir" strings go to Cnet_Roof_NormRidge_Panels, whose roof-type branches match only
            ' some direction strings and add nothing for the rest.
            If Wind_Direction = "Parallel to Ridge" Then
                Cp_Roof = Cnet_Roof_ParRidge_Panels(Panels)
                Cp_Roof_S = Cp_Roof.Consolidate(False)
                Cp_Roof_P = Cp_Roof.Consolidate(False)
            Else
                Cp_Roof = Cnet_Roof_NormRidge_Panels(Panels, Nothing)
                Cp_Roof_S = Cp_Roof.Consolidate(False)
                Cp_Roof_P = Cp_Roof.Consolidate(False)
            End If
        End If
        Output.Add(Cp_Roof_P.Generate_Output)
        ' Reflects the last banding call made while building Cp_Roof. RF prints with format
        ' "0.0#", so 0.95 shows as "0.95" and 0.8 as "0.8".
        If Used_Reduction = True Then
            Output.AddLine("**Includes Reduction Factor " & Format(RF, "0.0#") & " For roof area, applied To Cp=-1.3 For h/L>=1 & (0 To h/2)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
        End If

        Output.AddBlank()

        Dim Elevs_Pos As New List(Of Object)
        Dim Kzs_Pos As New List(Of Object)
        Dim Kzts_Pos As New List(Of Object)
        Dim Notes_Pos As New List(Of Object)
        ' GCPi_Pos fills the positive internal pressure list directly, and its negation fills the
        ' negative list for each non-parapet band.
        Dim GCPi_Pos As Parameter = standard.GCPi_Pos(False)
        Dim Load_Fac As Double = standard.LF()
        ' Computed without Output so that each pair is reported once, as a two-value row.
        Dim Cnet_WW_N As Double = Cnet_Wall_Windward_Neg(Nothing)
        Dim Cnet_WW_P As Double = Cnet_Wall_Windward_Pos(Nothing)
        Output.Add2vals("Cnet_WW", "Cnet - Windward Wall Coefficent (+Int Press, -Int Press)", Cnet_WW_P, Cnet_WW_N, PublicUnits.Unit.None.Places4)
        Dim Cnet_LW_P As Double = Cnet_Wall_Leeward_Pos(Nothing)
        Dim Cnet_LW_N As Double = Cnet_Wall_Leeward_Neg(Nothing)
        Output.Add2vals("Cnet_LW", "Cnet - Leeward Wall Coefficent (+Int Press, -Int Press)", Cnet_LW_P, Cnet_LW_N, PublicUnits.Unit.None.Places4)
        Dim Cnet_SW_P As Double = Cnet_Wall_Side_Pos(Nothing)
        Dim Cnet_SW_N As Double = Cnet_Wall_Side_Neg(Nothing)
        Output.Add2vals("Cnet_SW", "Cnet - Side Wall Coefficent (+Int Press, -Int Press)", Cnet_SW_P, Cnet_SW_N, PublicUnits.Unit.None.Places4)
        Output.AddBlank()
        ' The parapet coefficients are passed Output, so they report themselves as single rows.
        Dim Cnet_PW As Double = Cnet_Parapet_Windward(Output)
        Dim Cnet_PL As Double = Cnet_Parapet_Leeward(Output)
        Output.AddBlank()

        Dim Windward_Press_Positive As New List(Of Double)
        Dim Windward_Press_Negative As New List(Of Double)
        Dim Leeward_Press_Positive As New List(Of Double)
        Dim Leeward_Press_Negative As New List(Of Double)
        Dim Side_Press_Positive As New List(Of Double)
        Dim Side_Press_Negative As New List(Of Double)
        Dim Total_Press_Positive As New List(Of Double)
        Dim Total_Press_Negative As New List(Of Double)
        Dim Min_Press As New List(Of Double)
        Dim GCPi_Pos_List As New List(Of Object)
        Dim GCPi_Neg_List As New List(Of Object)

        'insert wall and parapet panels at each elevation
        For Z As Integer = 0 To Elev_List.Count - 1
            Dim Elev As Double = Elev_List(Z)
            Select Case Wind_Direction
                Case "Normal to Ridge", "Wind Dir +Y"
                    If Building.RoofType <> "Domed" Or Elev >= Building.EHt Then
                        Panels.InsertPanel("Wall_-Y", "Z", Elev)
                    End If
                    If Parap.IsParapet Then
                        Panels.InsertPanel("Parapet_-Y", "Z", Elev)
                    End If
                Case "Normal to Eave", "Wind Dir -Y"
                    Panels.InsertPanel("Wall_+Y", "Z", Elev)
                    If Parap.IsParapet Then
                        Panels.InsertPanel("Parapet_+Y", "Z", Elev)
                    End If
                Case "Parallel to Ridge", "Wind Dir +X"
                    Panels.InsertPanel("Wall_-X", "Z", Elev)
                    If Parap.IsParapet Then
                        Panels.InsertPanel("Parapet_-X", "Z", Elev)
                    End If
                Case "Parallel to Ridge -X", "Wind Dir -X"
                    Panels.InsertPanel("Wall_+X", "Z", Elev)
                    If Parap.IsParapet Then
                        Panels.InsertPanel("Parapet_+X", "Z", Elev)
                    End If
                Case Else
                    ' Any other direction shows this message box once per elevation and inserts no
                    ' panels.
                    ValretroBox.Show("What In the world are you doing????", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            End Select
        Next

        'Step through each Elev_List and panels up to max elevation
        'indicated by Elev list
        For Z As Integer = 0 To Elev_List.Count - 2
            Dim Elev As Double = Elev_List(Z)
            Dim Upper_Elev As Double = If(Z < Elev_List.Count - 1, Elev_List(Z + 1), 0)
            Dim K As Parameter
            ' Kz and Kzt are taken at the lower elevation of each band, so the band's pressure
            ' uses its bottom height.
            K = standard.Kz(False, False, Elev, "")

            Dim Ktz As Parameter
            ' Kzt comes from the shared ASCE.Standard rather than from the standard argument.
            Ktz = ASCE.Standard.Kzt(Elev)

            ' DirectCast needs Ktz to actually be an Entry(Of Double); any other runtime type
            ' throws an InvalidCastException.
            Output.Add(DirectCast(Ktz, Entry(Of Double)).Output(Nothing, True))
            Elevs_Pos.Add(Elev)
            Kzs_Pos.Add(K)
            Kzts_Pos.Add(Ktz)
            ' Bands inside the windward parapet region get a "*" note and the text "Parapet" in
            ' place of the GCPi values.
            If Parap.InParapetRegion_WW(Elev, Building, Wind_Direction) = True Then
                Notes_Pos.Add("*")
                GCPi_Pos_List.Add("Parapet")
                GCPi_Neg_List.Add("Parapet")
            Else
                Notes_Pos.Add("")
                GCPi_Pos_List.Add(GCPi_Pos)
                GCPi_Neg_List.Add(-GCPi_Pos)
            End If

            Dim Parameter_Veff As Double = standard.Veff
            ' Example with V = 150, Kz = 0.85, Kzt = 1 on an enclosed building: 0.00256 × 22500 ×
            ' 0.85 × 0.43 ≈ 21.05 psf for the positive case.
            Dim Windward_Pos As Double = Calc_Pnet(Cnet_Wall_Windward_Pos(Nothing), Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            Dim Windward_Neg As Double = Calc_Pnet(Cnet_Wall_Windward_Neg(Nothing), Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            ' Inside the windward parapet region both cases use Cnet_PW, so positive and negative
            ' windward pressures are the same there.
            If Parap.InParapetRegion_WW(Elev, Building, Wind_Direction) = True Then
                Windward_Pos = Calc_Pnet(Cnet_PW, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
                Windward_Neg = Calc_Pnet(Cnet_PW, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            End If
            Windward_Press_Positive.Add(Windward_Pos)
            Windward_Press_Negative.Add(Windward_Neg)

            'Add Leeward Values (Elevation Exceeds Parapet, Parapet uncovered otherwise wall)
            Dim Leeward_Pos As Double = Calc_Pnet(Cnet_LW_P, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            Dim Leeward_Neg As Double = Calc_Pnet(Cnet_LW_N, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            ' Inside the leeward parapet region both leeward cases use Cnet_PL, as the windward
            ' side does with Cnet_PW.
            If Parap.InParapetRegion_LW(Elev, Building, Wind_Direction) = True Then
                Leeward_Pos = Calc_Pnet(Cnet_PL, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
                Leeward_Neg = Calc_Pnet(Cnet_PL, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            End If
            Leeward_Press_Positive.Add(Leeward_Pos)
            Leeward_Press_Negative.Add(Leeward_Neg)

            'Add Side Values
            Dim Side_Pos As Double = Calc_Pnet(Cnet_SW_P, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            Dim Side_Neg As Double = Calc_Pnet(Cnet_SW_N, Parameter_Veff, CDbl(K), CDbl(Ktz), Nothing)
            Side_Press_Positive.Add(Side_Pos)
            Side_Press_Negative.Add(Side_Neg)

            'Add In Total Values
            Dim Total_Pressure_Pos As Double = Windward_Pos - Leeward_Pos
            Dim Total_Pressure_Neg As Double = Windward_Neg - Leeward_Neg
            Total_Press_Positive.Add(Total_Pressure_Pos)
            Total_Press_Negative.Add(Total_Pressure_Neg)
            ' The same minimum pressure is repeated on each row so the column lines up with the
            ' other lists.
            Min_Press.Add(Pmin)

            'create list of panels and check to establish current wind elements
            Dim PW_current As New ClsPanel_Collection
            Dim PL_current As New ClsPanel_Collection
            Dim PS_current As New ClsPanel_Collection
            Dim PP_W_current As New ClsPanel_Collection
            Dim PP_L_current As New ClsPanel_Collection
            Dim PP_S_current As New ClsPanel_Collection
            ' Windward walls and all parapets are looked up within the current band, while leeward
            ' and side walls are looked up with bounds 0 and 0.
            Select Case Wind_Direction
                Case "Normal to Ridge", "Wind Dir +Y"
                    PW_current = Panels.Find_Panels("Wall_-Y", Elev, Upper_Elev)
                    PL_current = Panels.Find_Panels("Wall_+Y", 0, 0)
                    PS_current = Panels.Find_Panels("Wall_+X", 0, 0)
                    PS_current.Add(Panels.Find_Panels("Wall_-X", 0, 0))
                    ' Interior walls of an L-shaped building count as side walls for +Y wind,
                    ' leeward walls for −Y and −X wind, and windward walls for +X wind.
                    If Building.BuildingType = "L Shaped" Then
                        PS_current.Add(Panels.Find_Panels("WallLocations.Interior", 0, 0))
                    End If

                    If Parap.IsParapet = True Then
                        PP_W_current.Add(Panels.Find_Panels("Parapet_-Y", Elev, Upper_Elev))
                        PP_L_current.Add(Panels.Find_Panels("Parapet_+Y", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_-X", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_+X", Elev, Upper_Elev))
                    End If
                Case "Normal to Eave", "Wind Dir -Y"
                    PW_current = Panels.Find_Panels("Wall_+Y", Elev, Upper_Elev)
                    PS_current = Panels.Find_Panels("Wall_+X", 0, 0)
                    PL_current = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PS_current.Add(Panels.Find_Panels("Wall_-X", 0, 0))
                    If Building.BuildingType = "L Shaped" Then
                        PL_current.Add(Panels.Find_Panels("WallLocations.Interior", 0, 0))
                    End If

                    If Parap.IsParapet = True Then
                        PP_W_current.Add(Panels.Find_Panels("Parapet_+Y", Elev, Upper_Elev))
                        PP_L_current.Add(Panels.Find_Panels("Parapet_-Y", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_-X", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_+X", Elev, Upper_Elev))
                    End If
                Case "Parallel to Ridge", "Wind Dir +X"
                    PW_current = Panels.Find_Panels("Wall_-X", Elev, Upper_Elev)
                    PL_current = Panels.Find_Panels("Wall_+X", 0, 0)
                    'X - is not always side panel
                    PS_current = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PS_current.Add(Panels.Find_Panels("Wall_+Y", 0, 0))
                    If Building.BuildingType = "L Shaped" Then
                        PW_current.Add(Panels.Find_Panels("WallLocations.Interior", Elev, Upper_Elev))
                    End If
                    If Parap.IsParapet = True Then
                        PP_W_current.Add(Panels.Find_Panels("Parapet_-X", Elev, Upper_Elev))
                        PP_L_current.Add(Panels.Find_Panels("Parapet_+X", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_-Y", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_+Y", Elev, Upper_Elev))
                    End If

                Case "Wind Dir -X", "Parallel to Ridge -X"
                    'x- is windward
                    PW_current = Panels.Find_Panels("Wall_+X", Elev, Upper_Elev)
                    PL_current = Panels.Find_Panels("Wall_-X", 0, 0)
                    PS_current = Panels.Find_Panels("Wall_-Y", 0, 0)
                    PS_current.Add(Panels.Find_Panels("Wall_+Y", 0, 0))
                    If Building.BuildingType = "L Shaped" Then
                        PL_current.Add(Panels.Find_Panels("WallLocations.Interior", 0, 0))
                    End If

                    If Parap.IsParapet Then
                        PP_W_current.Add(Panels.Find_Panels("Parapet_+X", Elev, Upper_Elev))
                        PP_L_current.Add(Panels.Find_Panels("Parapet_-X", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_-Y", Elev, Upper_Elev))
                        PP_S_current.Add(Panels.Find_Panels("Parapet_+Y", Elev, Upper_Elev))
                    End If

            End Select

            'step through each Z elevation 
            If ValretroFunctions.ElevMatch(Elev, Building.EHt) Then
                PL_current.Create_Elements("Leeward Wall", Leeward_Pos, Leeward_Neg, 0, Wind_Direction, WLE, False)
                PS_current.Create_Elements("Side Wall", Side_Pos, Side_Neg, 0, Wind_Direction, WLE, False)
            End If
            ' Windward wall elements are created for each band, with Pmin as the minimum pressure.
            PW_current.Create_Elements("Windward Wall", Windward_Pos, Windward_Neg, Pmin, Wind_Direction, WLE, False)
            If Parap.IsParapet Then
                If Parap.InParapetRegion_WW(Elev, Building, Wind_Direction) = True Then
                    PP_W_current.Create_Elements("Windward Parapet", Windward_Pos, Windward_Neg, Pmin, Wind_Direction, WLE, False)
                End If

                'Add Parapet
                'only if elevation is within parapet Zone
                If Parap.InParapetRegion_LW(Elev, Building, Wind_Direction) = True Then
                    ' Side parapet elements get zero positive and negative pressures and only the
                    ' minimum pressure.
                    PP_S_current.Create_Elements("Side Parapet", 0, 0, Pmin, Wind_Direction, WLE, False)
                    PP_L_current.Create_Elements("Leeward Parapet", Leeward_Pos, Leeward_Neg, Pmin, Wind_Direction, WLE, False)
                End If
            End If
        Next

        ' First wall table, for the positive internal pressure case; the elevation, Kz and Kzt
        ' columns are shared with the second table.
        Dim T_Wall_Press1 As New ClsTableData(Me,
               1,
               $"Wall Pressures +Int Press {Caption}", $"Wall Wind Pressures based On +Internal Pressure - {Caption}",
               Functions_ZalsaFen.LoadFac_String(Load_Fac), False, True, True)
        T_Wall_Press1.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevs_Pos)
        T_Wall_Press1.Cols.AddCol("Kz", "", PublicUnits.Unit.None.Places3, 2, 1, Kzs_Pos)
        T_Wall_Press1.Cols.AddCol("Kzt", "", PublicUnits.Unit.None.Places3, 2, 1, Kzts_Pos)
        T_Wall_Press1.Cols.AddDouble("Windward", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Windward_Press_Positive)
        T_Wall_Press1.Cols.AddDouble("Leeward", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Leeward_Press_Positive)
        T_Wall_Press1.Cols.AddDouble("Side", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Side_Press_Positive)
        T_Wall_Press1.Cols.AddDouble("Total", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Total_Press_Positive)
        T_Wall_Press1.Cols.AddDouble("Minimum", "Pressure*", PublicUnits.Unit.WindPress.Psf_KPa, Min_Press)

        T_Wall_Press1.Notes.AddLine("  Notes Wall Pressures:")
        T_Wall_Press1.Notes.AddLine("  Kz       = Velocity Press Exp Coeff      Kzt      = Topographical Factor")
        ' These notes spell out the same product that Calc_Pnet computes.
        T_Wall_Press1.Notes.AddLine("  Side   = 0.00256*V^2*Kz*Cnet_SW_P*Kzt    Windward = 0.00256*V^2*Kz*Cnet_WW_P*Kzt")
        T_Wall_Press1.Notes.AddLine("  Leeward= 0.00256*V^2*Kz*Cnet_LW_P*Kzt    Total    = Windward Press - Leeward Press")
        T_Wall_Press1.Notes.AddLine(standard.MinimumPressMWFRS_String(False))
        If Parap.IsParapet Then
            T_Wall_Press1.Notes.AddLine("  Windward Parapet= 0.00256*V^2*Kz*Cnet_PW*Kzt Leeward Parapet = 0.00256*V^2*Kz*Cnet_LP*Kzt")
        End If

        Output.Add(T_Wall_Press1.Output(Nothing, True))
        T_Wall_Press1 = Nothing

        'negative internal press
        Dim T_Wall_Press2 As New ClsTableData(Me, 2, $"Wall Pressures -Int Press {Caption}", $"Wall Wind Pressures based on -Internal Pressure - {Caption}", Functions_ZalsaFen.LoadFac_String(Load_Fac), False, True, True)
        T_Wall_Press2.Cols.AddCol("Elev", "", PublicUnits.Unit.Elevation.Places3, 2, 1, Elevs_Pos)
        T_Wall_Press2.Cols.AddCol("Kz", "", PublicUnits.Unit.None.Places3, 2, 1, Kzs_Pos)
        T_Wall_Press2.Cols.AddCol("Kzt", "", PublicUnits.Unit.None.Places3, 2, 1, Kzts_Pos)
        T_Wall_Press2.Cols.AddDouble("Windward", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Windward_Press_Negative)
        T_Wall_Press2.Cols.AddDouble("Leeward", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Leeward_Press_Negative)
        T_Wall_Press2.Cols.AddDouble("Side", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Side_Press_Negative)
        T_Wall_Press2.Cols.AddDouble("Total", "Press", PublicUnits.Unit.WindPress.Psf_KPa, Total_Press_Negative)
        T_Wall_Press2.Cols.AddDouble("Minimum", "Pressure*", PublicUnits.Unit.WindPress.Psf_KPa, Min_Press)
        T_Wall_Press2.Notes.AddLine("  Notes Wall Pressures:")
        T_Wall_Press2.Notes.AddLine("  Kz       = Velocity Press Exp Coeff      Kzt      = Topographical Factor")
        T_Wall_Press2.Notes.AddLine("  Side   = 0.00256*V^2*Kz*Cnet_SW_N*Kzt    Windward = 0.00256*V^2*Kz*Cnet_WW_N*Kzt")
        T_Wall_Press2.Notes.AddLine("  Leeward= 0.00256*V^2*Kz*Cnet_LW_N*Kzt    Total    = Windward Press - Leeward Press")
        T_Wall_Press2.Notes.AddLine(standard.MinimumPressMWFRS_String(False))
        If Parap.IsParapet Then
            T_Wall_Press2.Notes.AddLine("  Windward Parapet = 0.00256*V^2*Kz*Cnet_PW*Kzt Leeward Parapet = 0.00256*V^2*Kz*Cnet_LP*Kzt")
        End If
        T_Wall_Press2.Notes.AddLine("  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")
        Output.Add(T_Wall_Press2.Output(Nothing, True))
        T_Wall_Press2 = Nothing
        ' Check-out keys have the form "MWFRS|direction|Wall|face|±GCPi". Windward pressures go in
        ' as lists per elevation, while leeward and side pressures go in as the first band's
        ' single value.
        If Not standard.CheckOut Is Nothing Then
            Dim Elev_Strings As New List(Of String)
            For i As Integer = 0 To Elevs_Pos.Count - 1
                ' Formats elevations with up to three decimals, e.g. 12.5 becomes "12.5" and
                ' 10.12345 becomes "10.123".
                Elev_Strings.Add(String.Format("{0:#.###}", Elevs_Pos(i)))
            Next
            standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|Windward|-GCPi", Elev_Strings, Windward_Press_Negative, False)
            standard.CheckOut.AddLists($"MWFRS|{Wind_Direction}|Wall|Windward|+GCPi", Elev_Strings, Windward_Press_Positive, False)
            standard.CheckOut.Add($"MWFRS|{Wind_Direction}|Wall|Leeward|-GCPi", Leeward_Press_Negative(0))
            standard.CheckOut.Add($"MWFRS|{Wind_Direction}|Wall|Leeward|+GCPi", Leeward_Press_Positive(0))
            standard.CheckOut.Add($"MWFRS|{Wind_Direction}|Wall|Side|-GCPi", Side_Press_Negative(0))
            standard.CheckOut.Add($"MWFRS|{Wind_Direction}|Wall|Side|+GCPi", Side_Press_Positive(0))
        End If

        ' Roof pressures use Kzt at the building height from Building.Ht and the Kz that
        ' standard.Kz returns for these arguments.
        Dim Elev_Top As Double = Building.Ht(Nothing)
        Dim Elev_Horz_Flat As Parameter = standard.Kz(True, False, 0, "")
        Dim Kzt_Top As Parameter = ASCE.Standard.Kzt(Elev_Top)

        ' This call fills WLE with roof wind elements, and its returned output is discarded. The
        ' next call builds the reported table and check-out values, and its elements go to
        ' WLE_Balcony, which is not added to the model.
        Cp_Roof.Generate_Press_Table_Cnet("Roof", standard.Veff, CDbl(Elev_Horz_Flat), CDbl(Kzt_Top), Load_Fac, Wind_Direction, WLE, Building, Pminu, Cp_Roof_S, Caption, Nothing)

        Dim WLE_Balcony As New ClsWindElementCollection
        Output.Add(Cp_Roof_P.Generate_Press_Table_Cnet("Roof", standard.Veff, CDbl(Elev_Horz_Flat), CDbl(Kzt_Top), Load_Fac, Wind_Direction, WLE_Balcony, Building, Pminu, Cp_Roof_S, Caption, standard.CheckOut))
        ' WLE gets the wall, parapet and roof elements from above and is added to the model before
        ' Setup_3DModel runs.
        standard.Model3D.WindElems.Add(WLE)
        'generate eyeshot
        standard.Model3D.Setup_3DModel(1, Wind_Direction, Output, ASCE.Standard.MWFRSType)
        Return Output
    End Function

    ''' <summary>
    ''' Pressure = 0.00256 × V² × Kz × Cnet × Kzt. Example: V = 150, Kz = 0.85, Cnet = 0.43 and Kzt
    ''' = 1 give 57.6 × 0.85 × 0.43 ≈ 21.05. A negative Cnet gives a negative pressure, and the
    ''' result is reported only when Output is passed.
    ''' </summary>
    Private Function Calc_Pnet(Cnet As Double, V As Double, Kz As Double, Kzt As Double, Optional Output As ClsOutput_Collection = Nothing) As Double
        Dim Press As Double = 0.00256 * V ^ 2 * Kz * Cnet * Kzt
        Output?.Add("Pnet", "0.00256 * V^2 * Kz * Cnet * Kzt  {Eqn 16-35}", Press, "ENGLISH", PublicUnits.Unit.WindPress.Psf_KPa)
        Return Press
    End Function
End Class
