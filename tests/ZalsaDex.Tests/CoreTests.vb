Option Strict Off

''' <summary>
''' The library's WPF-free jobs: the project-file lines (ValretroFileIO), the check output, unit
''' conversion (ClsUnit with an explicit unit system), the settings store, the AISC allowable axial
''' stress and the report layout helpers.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' Every temp file goes into one shared folder under the system temp path. CreateDirectory does
    ''' nothing if the folder already exists, so any test can call this helper. A given name maps to
    ''' the same path on every run.
    ''' </summary>
    Private Shared Function TempFile(name As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "ZalsaDexCoreTests")
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>
    ''' Fills FileIODictionary from written lines as ValretroFileIO.ReadFile does (split at the
    ''' first comma, quotes removed), without ReadFile's file upgrade, which needs WPF.
    ''' </summary>
    Private Shared Sub ReadBack(lines As IEnumerable(Of String))
        ' Split with a count of 2 cuts only at the first comma, so a line such as "Name","Stack,
        ' North" gives the key Name and the value Stack, North. Every quote character is then
        ' removed from both parts. The call replaces the whole dictionary. ToDictionary throws on
        ' a repeated key, so the lines passed in must have distinct keys.
        ValretroFileIO.FileIODictionary = lines.Select(Function(l) l.Split({","c}, 2)).ToDictionary(Function(p) p(0).Replace("""", ""), Function(p) p(1).Replace("""", ""))
    End Sub

#Region "Project file lines"

    <Fact>
    Public Sub LineIO_WritesQuotedKeyValueLines()
        Dim file = TempFile("write.stk")
        ' FileIOWriterList is shared state. It is cleared first so that lines left by an earlier
        ' test do not end up in this file.
        ValretroFileIO.FileIOWriterList.Clear()
        ValretroFileIO.ReadOrWrite = "WRITE"
        ' The name holds a comma and a CR LF pair. The expected line keeps the comma inside the
        ' quotes and drops the line break, so the written value stays on one line.
        Dim name = "Stack, North" & vbCrLf & "Side"
        Dim height = 12.5
        Dim guyed = True
        ' LineIO takes a key, a variable and a default. In WRITE mode it adds a line to
        ' FileIOWriterList, and FileIOWriter then saves that list to the path.
        ValretroFileIO.LineIO("Name", name, "")
        ValretroFileIO.LineIO("Height", height, 0.0)
        ValretroFileIO.LineIO("Guyed", guyed, False)
        ValretroFileIO.FileIOWriter(file)

        ' In these expected lines, keys and text are quoted, while the Double and the Boolean are
        ' written bare.
        Assert.Equal({"""Name"",""Stack, NorthSide""", """Height"",12.5", """Guyed"",True"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub LineIO_UnsetTextIsWrittenAsEmptyTextAndReadsBackEmpty()
        Dim file = TempFile("unset.stk")
        ValretroFileIO.FileIOWriterList.Clear()
        ValretroFileIO.ReadOrWrite = "WRITE"
        Dim note As String = Nothing
        ValretroFileIO.LineIO("Note", note, "")
        ValretroFileIO.FileIOWriter(file)
        Dim line = IO.File.ReadAllLines(file).Single()
        ' A Nothing string is written as an empty quoted value rather than being left out.
        Assert.Equal("""Note"",""""", line)

        ReadBack({line})
        ValretroFileIO.ReadOrWrite = "READ"
        ' readNote starts as "x", so the assertion shows that LineIO assigned the variable instead
        ' of leaving it unchanged.
        Dim readNote As String = "x"
        ValretroFileIO.LineIO("Note", readNote, "")
        Assert.Equal("", readNote)
    End Sub

    <Fact>
    Public Sub Rectangle_FileIOKeepsTheRotationAndMaterialValues()
        ValretroFileIO.FileIOWriterList.Clear()
        ValretroFileIO.ReadOrWrite = "WRITE"
        Dim bar As New ClsRectangle("Bar", 2, 6, 1, 3, 10, 36, 58, 29000, 2, "ENGLISH", 30)
        ' The same FileIO call writes or reads depending on ReadOrWrite. The same "R_" prefix is
        ' passed on both passes so that the read finds the keys the write produced.
        bar.FileIO("R_")

        ' Feeding the writer list straight back through ReadBack stands in for saving the file and
        ' opening it again.
        ReadBack(ValretroFileIO.FileIOWriterList)
        ValretroFileIO.ReadOrWrite = "READ"
        Dim reread As New ClsRectangle
        reread.FileIO("R_")

        Assert.Equal(30.0, reread.Angle_Deg)
        For Each field In {"LbValue", "FyValue", "FuValue", "EValue", "NdValue"}
            ' These properties are not public, so they are reached by reflection with NonPublic
            ' and Instance. A misspelled name would make GetProperty return Nothing and fail the
            ' test at GetValue.
            Dim prop = GetType(ClsRectangle).GetProperty(field, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Assert.Equal(prop.GetValue(bar), prop.GetValue(reread))
        Next
    End Sub

    <Fact>
    Public Sub LineIO_ReadsStoredValuesAndFallsBackToDefaults()
        ValretroFileIO.ReadOrWrite = "READ"
        ValretroFileIO.FileIODictionary = New Dictionary(Of String, String) From {
            {"Height", "12.5"}, {"Name", "Stack, North"}, {"Guyed", "#TRUE#"}, {"Lined", "maybe"}, {"Blank", ""}}

        Dim height As Double, missing As Double, blank As Double
        Dim name As String = Nothing
        Dim guyed As Boolean, lined As Boolean = False
        ' Stored values are text, as ReadFile leaves them. The cases checked below are: a parsable
        ' number, a missing key (default 7.0), empty text (default 3.0), "#TRUE#" (True), and
        ' unparsable "maybe" (default True). lined starts as False, so its True can only come from
        ' the default.
        ValretroFileIO.LineIO("Height", height, 0.0)
        ValretroFileIO.LineIO("Missing", missing, 7.0)
        ValretroFileIO.LineIO("Blank", blank, 3.0)
        ValretroFileIO.LineIO("Name", name, "")
        ValretroFileIO.LineIO("Guyed", guyed, False)
        ValretroFileIO.LineIO("Lined", lined, True)

        Assert.Equal(12.5, height)
        Assert.Equal(7.0, missing)
        Assert.Equal(3.0, blank)
        Assert.Equal("Stack, North", name)
        Assert.True(guyed)
        Assert.True(lined)
    End Sub

    <Fact>
    Public Sub LineIO_CommaCultureKeepsDotsInTextButReadsDecimals()
        ' The culture is saved here and restored in Finally. Without that, de-DE, whose decimal
        ' separator is a comma, would stay on this thread for later tests.
        Dim before = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ValretroFileIO.ReadOrWrite = "READ"
            ValretroFileIO.FileIODictionary = New Dictionary(Of String, String) From {{"File", "C:\Jobs\stack.1.stk"}, {"Height", "12.5"}, {"Blank", ""}}
            Dim file As String = Nothing
            Dim height As Double, blank As Double
            ValretroFileIO.LineIO("File", file, "")
            ValretroFileIO.LineIO("Height", height, 0.0)
            ValretroFileIO.LineIO("Blank", blank, 3.0)
            ' Text comes back unchanged, so the dots in the path are not touched. "12.5" still
            ' reads as 12.5 under the comma culture.
            Assert.Equal("C:\Jobs\stack.1.stk", file)
            Assert.Equal(12.5, height)
            Assert.Equal(3.0, blank)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    <Fact>
    Public Sub FileIOListUpdater_ReplacesTheKeyIgnoringCaseAndQuotesText()
        Dim file = TempFile("update.stk")
        ' FileIOList holds raw file lines, quotes included. "height" differs in case from the
        ' stored "Height".
        ValretroFileIO.FileIOList = New List(Of String) From {"""Height"",12.5", """NAME"",""Old""", """Other"",1"}
        ValretroFileIO.FileIOListUpdater("height", 20)
        ValretroFileIO.FileIOListUpdater("Name", "New")
        ValretroFileIO.FileIOListWriter(file)

        ' The stored key takes the casing passed to the updater. The number is written bare and
        ' the text is quoted. The Other line and the line order stay as they were.
        Assert.Equal({"""height"",20", """Name"",""New""", """Other"",1"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub FindReplace_UpdateFileIOWritesTheNewValueInPlace()
        Dim file = TempFile("findreplace.stk")
        IO.File.WriteAllLines(file, {"""Height"",10", """Name"",""A"""})
        Dim updates As New ValretroFileIO.ClsFileFindReplace_Collection
        updates.Add("Height", 12.5)
        ' UpdateFileIO rewrites the file on disk. Only the Height line changes, and the Name line
        ' is kept in place.
        updates.UpdateFileIO(file)

        Assert.Equal({"""Height"",12.5", """Name"",""A"""}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub OldStk_TmdStepRenamesKeysByPattern()
        ' The 5615 step renames keys with regular expressions, moving a trailing index forward.
        FileIOUpdater.StackListUpdate()
        ' Single fails the test unless the list built by StackListUpdate holds exactly one step
        ' with this ID.
        Dim step5615 = FileIOUpdater.FileIOUpdaterList.Single(Function(u) u.NewVersionID = "5615")
        ' FileIODictionary is shared, so it is cleared to leave only these four keys in play.
        ValretroFileIO.FileIODictionary.Clear()
        ValretroFileIO.FileIODictionary("R0_TMD_Num") = "1"
        ValretroFileIO.FileIODictionary("R0_TMD_Mass_0") = "100"
        ValretroFileIO.FileIODictionary("R0_T_Len_0") = "5"
        ValretroFileIO.FileIODictionary("R0_Steel_Weight") = "3"

        step5615.Updater.Invoke()

        Dim keys = ValretroFileIO.FileIODictionary
        Assert.Equal("1", keys("R0_TMD_Count"))
        Assert.Equal("100", keys("R0_TMD_0_Mass"))
        Assert.Equal("5", keys("R0_TMD_0_Len"))
        Assert.Equal("3", keys("R0_TLD_Steel_Weight"))
        ' The old keys must be removed, not just copied under the new names.
        Assert.False(keys.ContainsKey("R0_TMD_Num") OrElse keys.ContainsKey("R0_TMD_Mass_0") OrElse keys.ContainsKey("R0_Steel_Weight"))
    End Sub

    <Fact>
    Public Sub OldStk_5490StepKeepsTheStiffenerOrientationCount()
        ' The orientation count key must not be caught by the rename of the orientation key.
        FileIOUpdater.StackListUpdate()
        Dim step5490 = FileIOUpdater.FileIOUpdaterList.Single(Function(u) u.NewVersionID = "5490")
        ValretroFileIO.FileIODictionary.Clear()
        ValretroFileIO.FileIODictionary("R0_VerStiff_NUM") = "1"
        ValretroFileIO.FileIODictionary("R0_VerStiff_0_Orientation") = "15"
        ' Both keys begin with R0_VerStiff_0_Orientation. The count key must still end up as its
        ' own Orientations_Count key.
        ValretroFileIO.FileIODictionary("R0_VerStiff_0_Orientation_Count") = "3"

        step5490.Updater.Invoke()

        Assert.Equal("3", ValretroFileIO.FileIODictionary("R0_StiffVer_0_Orientations_Count"))
        Assert.Equal("15", ValretroFileIO.FileIODictionary("R0_StiffVer_0_OrienFirst"))
    End Sub

    <Fact>
    Public Sub OldLug_1067StepMovesConfigKeysToTheNewLugID()
        ' Before 1067 a lug file named its type in Config_selected and prefixed its keys with it.
        FileIOUpdater.LugListUpdate()
        Dim step1067 = FileIOUpdater.FileIOUpdaterList.Single(Function(u) u.NewVersionID = "1067")
        ValretroFileIO.FileIODictionary.Clear()
        ' The Config_Stub type maps to the ID Lug_Cylinder_Stub. IsStiff True is expected to
        ' become the StiffenerType "Partial Stiffeners".
        ValretroFileIO.FileIODictionary("Config_selected") = "Config_Stub"
        ValretroFileIO.FileIODictionary("Config_Stub.Hl") = "3"
        ValretroFileIO.FileIODictionary("Config_Stub.LugStiffeners.IsStiff") = "True"

        step1067.Updater.Invoke()

        Dim keys = ValretroFileIO.FileIODictionary
        Assert.Equal("Lug_Cylinder_Stub", keys("ID"))
        Assert.Equal("3", keys("Lug_Cylinder_Stub.Hl"))
        Assert.Equal("Partial Stiffeners", keys("Lug_Cylinder_Stub.LugStiffeners.StiffenerType"))
        ' No key may keep the old Config_Stub prefix, and no Lug_Stack_Stub key may appear.
        Assert.False(keys.Keys.Any(Function(k) k.StartsWith("Config_Stub") OrElse k.StartsWith("Lug_Stack_Stub")))
    End Sub

#End Region

#Region "Check output"

    <Fact>
    Public Sub CheckOutput_FileIOKeepsDecimalsUnderACommaCulture()
        Dim file = TempFile("checkout.stk")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ValretroFileIO.FileIOWriterList.Clear()
            ValretroFileIO.ReadOrWrite = "WRITE"
            Dim checks As New ClsCheckOutput_Collection
            ' 0.873449 is expected on disk as 0.8734: four decimals with a dot, even though the
            ' culture is de-DE.
            checks.Add("UR", 0.873449)
            ' The empty prefix leaves the key as plain "UR".
            checks.FileIO("")
            ValretroFileIO.FileIOWriter(file)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Assert.Equal({"""UR"",0.8734"}, IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub CheckOutput_AppendDictionaryTakesAnEmptyText()
        Dim checks As New ClsCheckOutput_Collection
        checks.Add("Note", CStr(Nothing))
        checks.Add("UR", 0.5)

        ' Entries come back keyed "CheckOut|" plus the name. The Nothing text is stored as
        ' Nothing, and the number is stored as given.
        Dim dict = checks.AppendDictionary(New Dictionary(Of String, Object))

        Assert.Null(dict("CheckOut|Note"))
        Assert.Equal(0.5, dict("CheckOut|UR"))
    End Sub

#End Region

#Region "Units"

    <Fact>
    Public Sub Length_ConvertsBetweenFeetAndMetres()
        Dim unit = PublicUnits.Unit.Length.Ft_m_3places
        ' The code's foot is 0.304801 m (PublicUnits.ft_per_m).
        Assert.Equal(3.04801, unit.Conversion(10, "ENGLISH", "METRIC"), 6)
        ' With the foot at 0.304801 m, 10 ft is 3.04801 m. Converting back returns 10 to six
        ' places, so the two directions are inverses.
        Assert.Equal(10, unit.Conversion(3.04801, "METRIC", "ENGLISH"), 6)
    End Sub

#End Region

#Region "Settings"

    <Fact>
    Public Sub Settings_SaveAndLoadRoundTrip()
        ' The store is pointed at a temp file. Deleting it first makes LoadXML start with no file,
        ' so every Setting below takes its default.
        Settings.FilePath = TempFile("Settings.xml")
        If IO.File.Exists(Settings.FilePath) Then IO.File.Delete(Settings.FilePath)
        Settings.LoadXML()

        Dim lastFile As New Setting("PreviousFiles", "File1", "")
        Dim tolerance As New Setting("BatchTool", "PercentageTolerance", 0.1)
        Assert.Equal("", lastFile.Value)
        ' CDbl on a Setting gives its stored value as a Double.
        Assert.Equal(0.1, CDbl(tolerance))

        lastFile.Value = "C:\Jobs\North.stk"
        Settings.Value("WindowSizes", "Main.Width") = "1024"
        Settings.Collection("StructureLayerColors") = New Dictionary(Of String, String) From {{"Roof", "-16776961"}, {"Walls", "-65536"}}
        Settings.SaveXML()

        ' These changes are made after the save. The LoadXML that follows must bring back the
        ' saved values.
        lastFile.Value = "changed"
        Settings.Collection("StructureLayerColors") = New Dictionary(Of String, String)
        Settings.LoadXML()

        ' lastFile shows the reloaded value, so a Setting reads through to the store rather than
        ' holding its own copy.
        Assert.Equal("C:\Jobs\North.stk", lastFile.Value)
        ' Section and key are matched without regard to case.
        Assert.Equal("1024", Settings.Value("windowsizes", "main.width"))
        ' The third argument is returned when the key is absent.
        Assert.Equal("800", Settings.Value("WindowSizes", "Main.Height", "800"))
        ' The collection keeps its keys in the order they were saved.
        Assert.Equal({"Roof", "Walls"}, Settings.Collection("StructureLayerColors").Keys.ToArray)
        Assert.Equal("-65536", Settings.Collection("StructureLayerColors")("Walls"))
    End Sub

#End Region

#Region "AISC"

    <Fact>
    Public Sub AISCAllowAxial_UsesTheGivenFyAndE()
        ' AISC ASD column table: Fy = 50 ksi, KL/r = 40 gives 25.83 ksi; KL/r = 150 gives 6.64 ksi
        ' (E = 29,000 ksi).
        Assert.InRange(AISC_Functions.AISCAllowAxial(50000, 29000000, 40), 25820.0, 25840.0)
        ' KL/r 150 is above Cc ≈ 107, so the elastic ASD formula applies: 12π²E/(23·150²) = 12 ×
        ' 9.8696 × 29000 / 517500 ≈ 6.637 ksi, inside the 6,630 to 6,645 psi range.
        Assert.InRange(AISC_Functions.AISCAllowAxial(50000, 29000000, 150), 6630.0, 6645.0)
    End Sub

#End Region

#Region "Report layout"

    <Fact>
    Public Sub ReportLayout_KeepsEveryColumnAndCharacterWithinTheLimits()
        ' The C&C summary (cc_anal_base.BuildTableSummary) splits its columns into tables of at
        ' most four: 21 columns give six tables and none is lost.
        Assert.Equal({4, 4, 4, 3, 3, 3}, ValretroFunctions.Num_of_Cols_Per_Table(21, 4).ToArray)
        ' A word longer than the line is cut at the line length.
        Assert.Equal({"ABCDE", "FGHIJ"}, ValretroFunctions.Split_Into_List("ABCDEFGHIJ", 5).ToArray)
    End Sub

#End Region

End Class
