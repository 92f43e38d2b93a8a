Option Strict Off

Imports System.Data
Imports Res = ZalsaDex.My.Resources.Resources

''' <summary>
''' The catalogue and code-list resources, read through the library's own table reader
''' (XMLReadMultipleFiles, Datatable_BuildIndex) with the table names, key columns and row filters
''' the library uses. XMLResources and the catalogue classes are not used here: their methods name
''' WPF windows and do not run under Mono.
''' </summary>
Public Class ResourceTests

    Private Shared Function Load(xml As String, tableName As String, Optional dropdownColumn As String = Nothing) As XMLReadMultipleFiles
        Dim data As New XMLReadMultipleFiles
        data.AddDatatables(xml, tableName, dropdownColumn, 0)
        Return data
    End Function

    Private Shared Function Table(xml As String, tableName As String) As DataTable
        Return Load(xml, tableName).DataSet_Data.Tables(tableName)
    End Function

#Region "Design code lists (ClsCodes and the code base classes)"

    <Fact>
    Public Sub CodeLists_HoldOneRowPerRegisteredCodeClass()
        Dim registries As New Dictionary(Of String, String()) From {
            {"Stress", {"EURO", "AISC36016", "BS4076", "CICIND10", "INDIAN", "ISO13705", "NBCC10", "NBCC15", "NBCC20", "STS16", "STS21"}},
            {"Wind", {"Code_Wind_ASCE705", "Code_Wind_ASCE710", "Code_Wind_ASCE716", "Code_Wind_ASCE722", "Code_Wind_BS6399", "Code_Wind_BSCP3", "Code_Wind_CFE2008", "Code_Wind_CICIND10", "Code_Wind_EURO", "Code_Wind_Indian", "Code_Wind_Indian16", "Code_Wind_Manual", "Code_Wind_NBCC10", "Code_Wind_NBCC15", "Code_Wind_NBCC20", "Code_Wind_NBR6123", "Code_Wind_None"}},
            {"Vortex", {"Code_Vortex_BS4076", "Code_Vortex_CFE2008", "Code_Vortex_CICIND10", "Code_Vortex_Euro", "Code_Vortex_Indian", "Code_Vortex_ISO13705", "Code_Vortex_STS16", "Code_Vortex_STS21", "Code_Vortex_None"}},
            {"Fatigue", {"Code_Fatigue_AISC36010", "Code_Fatigue_CICIND10", "Code_Fatigue_Euro", "Code_Fatigue_None"}},
            {"Seismic", {"Code_Seismic_Euro", "Code_Seismic_IBC12", "Code_Seismic_IBC15", "Code_Seismic_IBC21", "Code_Seismic_IBC24", "Code_Seismic_Indian2015", "Code_Seismic_Manual", "Code_Seismic_NBCC10", "Code_Seismic_NBCC15", "Code_Seismic_NBCC20", "Code_Seismic_Response", "Code_Seismic_UBC", "Code_Seismic_None"}}}
        Dim sources As New Dictionary(Of String, String) From {
            {"Stress", Res.Stress}, {"Wind", Res.Wind}, {"Vortex", Res.Vortex}, {"Fatigue", Res.Fatigue}, {"Seismic", Res.Seismic}}

        For Each group In registries
            Dim data = Load(sources(group.Key), group.Key, "Short_Description")
            For Each code In group.Value
                Dim row = data.GetRow(group.Key, "Codes", code)
                Assert.True(row IsNot Nothing, $"{group.Key}: no row for {code}")
                Assert.False(String.IsNullOrWhiteSpace(row("Long_Description").ToString), $"{group.Key}: {code} has no Long_Description")
                Assert.False(String.IsNullOrWhiteSpace(row("Basis").ToString), $"{group.Key}: {code} has no Basis")
            Next
            ' The display names map back to one code each (Code_X getters look up by Short_Description).
            Dim names = data.DataSet_Data.Tables(group.Key).Rows.Cast(Of DataRow).Select(Function(r) r("Short_Description").ToString).Distinct.Count
            Assert.Equal(group.Value.Length, names)
        Next
    End Sub

    <Fact>
    Public Sub CodeLists_DefaultSelectionsResolve()
        ' ClsCodes starts Stress at "AISC 360-16" and the other groups at "NONE".
        Assert.Equal("AISC36016", Load(Res.Stress, "Stress").GetRow("Stress", "Short_Description", "AISC 360-16")("Codes").ToString)
        Assert.Equal("Code_Wind_None", Load(Res.Wind, "Wind").GetRow("Wind", "Short_Description", "NONE")("Codes").ToString)
        Assert.Equal("Code_Vortex_None", Load(Res.Vortex, "Vortex").GetRow("Vortex", "Short_Description", "NONE")("Codes").ToString)
        Assert.Equal("Code_Fatigue_None", Load(Res.Fatigue, "Fatigue").GetRow("Fatigue", "Short_Description", "NONE")("Codes").ToString)
        Assert.Equal("Code_Seismic_None", Load(Res.Seismic, "Seismic").GetRow("Seismic", "Short_Description", "NONE")("Codes").ToString)
        ' An unknown code falls back to the setter's default code (Code_Stress setter: "STS16").
        Dim stress = Load(Res.Stress, "Stress")
        Assert.Equal(stress.GetRow("Stress", "Codes", "STS16")("Short_Description").ToString,
                     stress.GetField("Stress", "Codes", "NoSuchCode", "STS16", "Short_Description"))
    End Sub

    <Fact>
    Public Sub Standards_FillTheFourCodesFromExistingRows()
        Dim standard = Load(Res.Standard, "Standard", "Short_Description")
        Dim wind = Load(Res.Wind, "Wind")
        Dim stress = Load(Res.Stress, "Stress")
        Dim vortex = Load(Res.Vortex, "Vortex")
        Dim fatigue = Load(Res.Fatigue, "Fatigue")

        ' ClsCodes.New selects Code_Std_STS21; FileIO defaults to Code_Std_STS16; old files map to NBCC10.
        For Each code In {"Code_Std_STS21", "Code_Std_STS16", "Code_Std_NBCC10", "Code_Std_NBCC15", "Code_Std_NBCC20", "Code_Std_EuroCode", "Code_Std_CICIND10"}
            Dim row = standard.GetRow("Standard", "StandardCode", code)
            Assert.True(row IsNot Nothing, code)
            Assert.NotNull(wind.GetRow("Wind", "Codes", row("Wind_Loads")))
            Assert.NotNull(stress.GetRow("Stress", "Codes", row("Stress_Criteria")))
            Assert.NotNull(vortex.GetRow("Vortex", "Codes", row("Vortex_Shedding")))
            Assert.NotNull(fatigue.GetRow("Fatigue", "Codes", row("Fatigue_Criteria")))
        Next

        ' Any code containing "custom" selects the display name "Custom", whose code must read back.
        Dim custom = standard.GetRow("Standard", "Short_Description", "Custom")
        Assert.Equal("Code_Std_Custom", custom("StandardCode").ToString)
        Assert.True(String.IsNullOrEmpty(custom("Wind_Loads").ToString))
    End Sub

    <Fact>
    Public Sub FatigueCategories_MatchTheSelectFilterTheClassBuilds()
        Dim categories = Table(Res.FatigueAISC36010Categories, "FatigueAISC36010Category")
        ' Category C is the default; Cf 44e8, Fth 10 ksi (AISC 360-10 Table A-3.1).
        Dim c = categories.Select("Category='C'")
        Assert.Single(c)
        Assert.Equal(4400000000.0, Convert.ToDouble(c(0)("Cf").ToString))
        Assert.Equal(10.0, Convert.ToDouble(c(0)("Fth").ToString))
        ' Apostrophes are doubled in the filter; C' has no threshold, so its Fth cell is blank.
        Dim cPrime = categories.Select("Category='C'''")
        Assert.Single(cPrime)
        Assert.Equal("", cPrime(0)("Fth").ToString)
        Assert.Single(categories.Select("Category='C'''''"))
    End Sub

#End Region

#Region "Structural shapes"

    <Fact>
    Public Sub AiscShapes_IndexUppercaseSizesWithoutRepeats()
        Dim seen As New HashSet(Of String)
        For Each source In {Res.AISC_Angle, Res.AISC_Tee, Res.AISC_Ibeam, Res.AISC_Channel, Res.AISC_TubeRect}
            ' Same reading as Module_AISC_Shapes.LoadStructure.
            Dim ds As New DataSet("StrucShape")
            ds.ReadXml(New StringReader(source))
            Dim index = ValretroFunctions.Datatable_BuildIndex(ds.Tables(0), 0)
            For Each row As DataRow In ds.Tables(0).Rows
                Dim size = row("Size").ToString
                Assert.Equal(size.ToUpper, size)
                Assert.True(index.ContainsKey(size))
                ' AiscShapes keeps all shapes in one dictionary: a repeated size would drop a shape.
                Assert.True(seen.Add(size), $"size {size} repeated")
                ' Every value a ShapeProperties member reads must parse as a number.
                For Each col In {"A", "D", "Ix", "Sx"}
                    Dim v As Double
                    Assert.True(Double.TryParse(row(col).ToString, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v), $"{size} {col}")
                Next
            Next
        Next
        ' Sizes QualaTia's lug configurations start with.
        Assert.Contains("W6X15", seen)
        Assert.Contains("C8X11.5", seen)
    End Sub

    <Fact>
    Public Sub StrucShapeSimple_KeysAreCountryShapeSize()
        Dim ds As New DataSet("Struc_Shapes_Simple")
        ds.ReadXml(New StringReader(Res.StrucShape_Simple))
        Dim index = ValretroFunctions.Datatable_BuildIndex(ds.Tables(0), 0)
        Dim row = index("American_IBEAM_W6X15")
        Assert.Equal("American", row("Country").ToString)
        Assert.Equal(5.99, CDbl(row("D")), 2)
        Assert.True(index.ContainsKey("American_CHANNEL_C8X11.5"))
        Assert.True(index.ContainsKey("American_TUBE RECT_HSS6X4X1/4"))
        ' Every row's key is built from its own Country, Shape and Size.
        For Each r As DataRow In ds.Tables(0).Rows
            Assert.Equal($"{r("Country")}_{r("Shape")}_{r("Size")}", r("ID").ToString)
        Next
    End Sub

#End Region

#Region "Flanges, bolts, pipe, nozzle loads"

    <Fact>
    Public Sub Flanges_LookUpByNominalSizeForEachSpecification()
        Dim data As New XMLReadMultipleFiles
        data.AddDatatables(Res.ANSI_B16_5_150, "ANSI B16.5 150# Flange", "NominalPipeSize", 0)
        data.AddDatatables(Res.ANSI_B16_4_Series_A_150, "ANSI B16.47 Series A 150# Flange", "NominalPipeSize", 0)
        data.AddDatatables(Res.ANSI_B16_47_Series_B_150, "ANSI B16.47 Series B 150# Flange", "NominalPipeSize", 0)

        ' NPS 12 Class 150: OD 19, bolt circle 17, twelve 7/8 in. bolts.
        Dim nps12 = data.GetRow("ANSI B16.5 150# Flange", "NominalPipeSize", 12.0)
        Assert.Equal(19.0, Val(nps12("Do")))
        Assert.Equal(17.0, Val(nps12("Dbc")))
        Assert.Equal(12.0, Val(nps12("N")))
        Assert.Equal(0.875, Val(nps12("DBOLT")))
        For Each abbr As String In {"SO", "WN", "LWN"}
            Assert.True(Val(nps12($"WT_{abbr}")) > 0, abbr)
        Next
        ' The dropdown lists the sizes as numbers; half-inch sizes match through Double.ToString.
        Assert.Contains(0.5, data.DropDown_List(Of Double)("ANSI B16.5 150# Flange"))
        Assert.NotNull(data.GetRow("ANSI B16.5 150# Flange", "NominalPipeSize", 0.5))
        For Each series In {"ANSI B16.47 Series A 150# Flange", "ANSI B16.47 Series B 150# Flange"}
            Dim nps36 = data.GetRow(series, "NominalPipeSize", 36.0)
            Assert.True(Val(nps36("WT_WN")) > 0, series)
            Assert.True(Val(nps36("Do")) > 36, series)
        Next
        Assert.Null(data.GetRow("ANSI B16.5 150# Flange", "NominalPipeSize", 7.0))
    End Sub

    <Fact>
    Public Sub Bolts_ClosestRowOfThePitchTypeGivesThePitch()
        Dim data = Load(Res.Bolts, "Bolts")
        ' ClsBolt.GetProperties: closest diameter among rows of the pitch type, metric rows in mm.
        Dim closest = Function(pitchType As String, diameterInch As Double) As DataRow
                          Dim best As DataRow = Nothing
                          Dim gap = 9.0E+99
                          For Each row As DataRow In data.Filter_DataTable("Bolts", "PitchType", pitchType).Select()
                              Dim d = If(row("Units") = "METRIC", Val(row("Dia")) / 25.4, Val(row("Dia")))
                              If Math.Abs(d - diameterInch) < gap Then best = row : gap = Math.Abs(d - diameterInch)
                          Next
                          Return best
                      End Function
        Assert.Equal(0.125, CDbl(closest("COARSE", 1.0)("Pitch")), 5)     ' 1-8 UNC
        Assert.Equal(1 / 12, CDbl(closest("FINE", 1.0)("Pitch")), 4)        ' 1-12 UNF
        Dim m24 = closest("COARSE", 24 / 25.4)
        Assert.Equal("METRIC", m24("Units").ToString)
        Assert.Equal(3.0, CDbl(m24("Pitch")))
    End Sub

    <Fact>
    Public Sub PipeData_EveryNominalHasSchedulesWithoutRepeats()
        Dim pipe = Table(Res.PipeData, "PipeData")
        Dim keys As New HashSet(Of String)
        For Each row As DataRow In pipe.Rows
            Assert.True(keys.Add($"{row("NominalDiameter")}_{row("Schedule").ToString.ToLower}"), $"repeat {row("NominalDiameter")} {row("Schedule")}")
            Assert.True(CDbl(row("Thickness")) > 0)
        Next
        Dim std6 = pipe.Select("NominalDiameter='6' AND Schedule='Std'")
        Assert.Equal(6.625, CDbl(std6(0)("ActualDiameter")))
        Assert.Equal(0.28, CDbl(std6(0)("Thickness")))
        ' ConvertActualToNominalDia maps outside diameters up to 12.75 in. back to a nominal.
        Assert.Single(pipe.Select("NominalDiameter='12' AND Schedule='Std'"))
    End Sub

    <Fact>
    Public Sub ApiNozzleLoads_KeyedByTheSizeText()
        Dim loads = Table(Res.API537Loads, "API537Load")
        Dim sizes As New HashSet(Of String)
        For Each row As DataRow In loads.Rows
            ' ClsNozzleLoad keys its dictionary by PipeSize_Inch and converts each load to Double.
            Assert.True(sizes.Add(row("PipeSize_Inch").ToString))
            For Each col In {"Fx_lbs", "Fy_lbs", "Fz_lbs", "Mx_lb_ft", "My_lb_ft", "Mz_lb_ft"}
                Assert.True(CDbl(row(col)) > 0, col)
            Next
        Next
        ' Fx looks the row up by APINomDiaInch.ToString.
        Assert.Contains((6.0).ToString, sizes)
    End Sub

#End Region

#Region "Guy wires and hardware"

    <Fact>
    Public Sub Cables_DefaultCableAndEveryLabelAreUnique()
        Dim cables = Table(Res.Cables, "Cables")
        ' Same label as ClsCable's shared constructor; Dictionary.Add there fails on a repeat.
        Dim labels As New Dictionary(Of String, DataRow)
        For Each row As DataRow In cables.Rows
            Dim dia = row("Diameter")
            labels.Add($"{row("Type")} {row("Classification")} {row("Core")} {row("Grade")} {row("Galvanize_Spec")} {row("Units")}{If(dia > 0, $" {dia}", "")}".ToUpper, row)
        Next
        ' ClsCable.New: 6 X 19 IWRC EIPS galvanized, 0.75 in. (English) or 18 mm (metric).
        Dim english = labels($"WIRE ROPE 6 X 19 IWRC EIPS GALVANIZED ENGLISH {0.75}")
        Assert.True(CDbl(english("BS_Tons")) > 20)
        Assert.True(CDbl(english("A_sqin")) > 0)
        Assert.True(CDbl(english("E_psi")) > 0 AndAlso CDbl(english("E_psi_high")) > 0)
        Assert.True(labels.ContainsKey($"WIRE ROPE 6 X 19 IWRC EIPS GALVANIZED METRIC {18}"))
        ' Old .stk guy types: IWRC/FIBER ropes and A-586 strand with its Not Applicable core and grade.
        Assert.True(labels.ContainsKey($"WIRE ROPE 6 X 19 IWRC IPS GALVANIZED ENGLISH {1}"))
        Assert.True(labels.ContainsKey($"WIRE ROPE 6 X 19 FIBER IPS GALVANIZED ENGLISH {0.5}"))
        Assert.True(labels.ContainsKey($"STRUCTURAL STRAND ASTM A-586 NOT APPLICABLE NOT APPLICABLE GRADE 1: CLASS A THROUGHOUT ENGLISH {1}"))
    End Sub

    <Fact>
    Public Sub GuyLugs_RangesInTheFirstFourColumnsCoverCommonSizes()
        For Each name In {"GuyLugSingle", "GuyLugDouble"}
            Dim source = If(name = "GuyLugSingle", Res.GuyLugSingle, Res.GuyLugDouble)
            ' ClsGuyLug reads the table by this name and the dimensions by column index (up to 14).
            Dim ds As New DataSet
            ds.ReadXml(New StringReader(source))
            Dim lugs = ds.Tables(name)
            Assert.NotNull(lugs)
            Assert.True(lugs.Columns.Count >= 15, name)
            For Each dia In {0.5, 0.75, 1.0, 1.25}
                Dim rope = lugs.Rows.Cast(Of DataRow).Count(Function(r) dia >= Val(r(0)) AndAlso dia <= Val(r(1)))
                Dim strand = lugs.Rows.Cast(Of DataRow).Count(Function(r) dia >= Val(r(2)) AndAlso dia <= Val(r(3)))
                Assert.True(rope = 1 AndAlso strand = 1, $"{name} {dia}")
            Next
        Next
    End Sub

    <Fact>
    Public Sub Hardware_FiltersTheClassesBuildFindRows()
        ' ClsShackle.GetShackleData: capacity in lb and model, e.g. 3.25 t -> 6500 lb.
        Dim shackles = Table(Res.Shackle, "Shackle")
        Dim shackle = shackles.Select("Convert(Capacity, 'System.Decimal') =6500 And Model='G-2130/S-2130'")
        Assert.Single(shackle)
        Assert.Equal(0.625, Convert.ToDouble(shackle(0)("Size")))
        Assert.True(Convert.ToDouble(shackle(0)("Pin_size")) > 0)

        ' ClsTakeUp.GetTakeUpData: smallest rope at or above the size, with the take-up length (96 by default).
        Dim takeUps = Table(Res.TakeUp, "TakeUp")
        Dim takeUp = takeUps.Select("Convert(Dia_Rope, 'System.Decimal') >=0.75 And Take_Up='96'", "Dia_Rope ASC")
        Assert.Equal(0.75, Convert.ToDouble(takeUp(0)("Dia_Rope")))
        Assert.Equal(96, Convert.ToInt32(takeUp(0)("Take_Up")))
        Convert.ToInt32(takeUp(0)("Weight"))
        Convert.ToInt32(takeUp(0)("Capacity"))

        ' ClsSpelter.GetSpelterData reads strand sizes too, so no cell may be "none".
        Dim spelters = Table(Res.Spelter, "Spelter")
        Dim spelter = spelters.Select("Convert(Dia_Strand, 'System.Decimal') >=0.75", "Dia_Strand ASC")
        Assert.Equal(0.75, Val(spelter(0)("Dia_Strand")))
        Convert.ToInt32(spelter(0)("PartNo_G416"))

        ' ClsRopeClip and ClsThimble (model G-414) match the nearest diameter exactly.
        Dim clip = Table(Res.RopeClips, "RopeClips").Select("Convert(Dia, 'System.Decimal') =0.75")
        Assert.Equal(4.0, Convert.ToDouble(clip(0)("Num_Clips")))
        Convert.ToInt32(clip(0)("PartNo"))
        Assert.Single(Table(Res.Thimble, "Thimble").Select("Convert(Dia, 'System.Decimal') =0.75 And Model='G-414'"))
    End Sub

    <Fact>
    Public Sub Turnbuckles_SizesSplitIntoDiameterAndWholeTakeUp()
        Dim turnbuckles = Table(Res.Turnbuckle, "Turnbuckle")
        Dim lastLoad = 0.0
        For Each row As DataRow In turnbuckles.Rows
            ' ClsGuyHardware.Turnbuckle splits "DiaXTake_Up" and converts the take-up with Convert.ToInt32.
            Dim size = (row("Dia").ToString & "X" & row("Take_Up").ToString).Split("X"c)
            Assert.True(Val(size(0)) > 0)
            Convert.ToInt32(size(1))
            ' CalculateAdjSize takes the first row whose work load (kips) covers the load.
            Assert.True(Val(row("Work_Load")) >= lastLoad)
            lastLoad = Val(row("Work_Load"))
        Next
    End Sub

#End Region

#Region "Stack parts"

    <Fact>
    Public Sub HeadWeights_FillTheWholeDiameterThicknessGrid()
        Dim heads = Table(Res.HeadWeight, "Floor")
        ' ClsFloor drops two head columns and renames index 2, so ID and Thk come first.
        Assert.Equal("ID", heads.Columns(0).ColumnName)
        Assert.Equal("Thk", heads.Columns(1).ColumnName)
        Dim ids = heads.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("ID"))).Distinct.Count
        Dim thks = heads.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("Thk"))).Distinct.Count
        ' A missing diameter/thickness pair would read as a weight of 0.
        Assert.Equal(ids * thks, heads.Rows.Count)
        Dim row = heads.Select("ID='48' AND Thk='0.5'")(0)
        Assert.True(CDbl(row("Hemispherical")) > CDbl(row("Elliptical")))
        Assert.True(CDbl(row("Elliptical")) > CDbl(row("FandD")))
    End Sub

    <Fact>
    Public Sub Ladders_TypesOfferedHaveWeightAndArea()
        Dim ladders = Table(Res.LadderType, "LadderTypes")
        ' ClsLadder.Defaults takes the third row.
        Assert.True(ladders.Rows.Count >= 3)
        For Each ladderType In {"Caged Ladder Only", "Caged w/ Plat every 30' (9 m)", "Ladder Only"}
            Dim rows = ladders.Select("LadderType= '" & ladderType.Replace("'", "''") & "'")
            Assert.Single(rows)
            Assert.True(Val(rows(0)("Weight").ToString) > 0 AndAlso Val(rows(0)("Wind_Area").ToString) > 0, ladderType)
        Next
    End Sub

    <Fact>
    Public Sub WindEuroBS_FiguresHaveNumericCurvesInDistanceOrder()
        Dim ds As New DataSet
        ds.ReadXml(New StringReader(Res.WindEuroBS))
        Dim rows = ds.Tables(0).Rows.Cast(Of DataRow).ToList
        ' Wind_EuroBS reads NA3 to NA8 by name, and the A/B line from the first curve of NA7AB.
        For Each figure In {"NA3", "NA4", "NA5", "NA6", "NA7", "NA7AB", "NA8"}
            Dim curves = rows.Where(Function(r) r("Figure").ToString = figure).GroupBy(Function(r) Convert.ToDouble(r("Curve"))).ToList
            Assert.True(curves.Count > 0, figure)
            For Each curve In curves
                Dim dists = curve.Select(Function(r) Convert.ToDouble(r("Dist"))).ToList
                Assert.True(dists.Count >= 2, $"{figure} {curve.Key}")
                For i = 1 To dists.Count - 1
                    Assert.True(dists(i) > dists(i - 1), $"{figure} {curve.Key}")
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub MaterialFile_IsCopiedWithItsThreeTables()
        ' MaterialPropertiesMaster seeds the user's copy from <exe>\Resources\Material.XML.
        Dim path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Material.XML")
        Assert.True(File.Exists(path), path)
        Dim ds As New DataSet
        ds.ReadXml(path)
        Dim specs = ds.Tables("MaterialSpecification")
        ' SyncMaterials reads the id as column 8.
        Assert.Equal("MaterialSpecification_Id", specs.Columns(8).ColumnName)
        Dim a36 = specs.Select("MaterialValue='A-36'")(0)
        Assert.True(CBool(a36("ValretroDatabase")))
        Dim data = ds.Tables("MaterialData").Select("MaterialSpecification_Id = '" & a36(8).ToString & "'")
        Assert.True(data.Length > 1)
        Assert.Equal(36.0, Convert.ToDouble(data.First(Function(r) Convert.ToDouble(r("Temperature")) = 70)("YieldStress")))
        Assert.True(data.All(Function(r) Convert.ToDouble(r("Alpha")) > 0 AndAlso Convert.ToDouble(r("Allow")) > 0))
        Assert.NotNull(ds.Tables("ColdTemp"))
        ' List_BoltMatl filters on this product form.
        Assert.NotEmpty(specs.Select("ProductForm = 'Bolting'"))
    End Sub

    <Fact>
    Public Sub Bitmaps_LoadForReportImages()
        ' ClsPrintGuyHardware and the help pages reach these through the resource manager.
        For Each name In {"STK_SPELT", "STK_CLIPS", "DM_TakeUp", "HelpNavigate", "Lifting_Images"}
            Dim image = Res.ResourceManager.GetObject(name)
            Assert.True(image IsNot Nothing, name)
            Assert.Equal("System.Drawing.Bitmap", image.GetType.FullName)
        Next
    End Sub

#End Region

End Class
