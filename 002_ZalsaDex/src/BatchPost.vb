''' <summary>
''' Keeps the Old and New folder choices for batch post-processing, lists each folder's files by the
''' application's extensions, and pairs files whose names appear in both folders into a comparison
''' collection. Each folder setter rescans its folder, drops the cached comparisons, saves settings
''' and revalidates. The Files property rebuilds the pairing lazily whenever its cache is empty. The
''' comparison button validates the pairs and opens them in an editor, and on acceptance it writes
''' them and the four exclusion lists. Paths, tolerance and display flags persist through the
''' private BatchTool settings, and BatchPostBase lets child objects find this parent and reach its
''' exclusion lists by a type name.
''' </summary>
<Serializable>
Public Class BatchPost
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Old folder"
    Public Property OldFolder As String
        Get
            Return _OldFolder
        End Get
        Set(value As String)
            ' The order matters here: the rescan runs first so that the cleared comparison cache,
            ' when it is next rebuilt, pairs against the new file list, and Validate runs last so
            ' the counts it compares are current.
            _OldFolder = value
            UpdateOldFiles()
            _FileComparisons = Nothing
            SaveSettings()
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Starts from the stored setting through the field, not the property, so construction does no
    ''' folder scan, save or validation.
    ''' </summary>
    Private _OldFolder As String = BatchTool.OldFolder.Value
    Public Property OldFolderUI As UIString = New UIString(Me, NameOf(OldFolder), "Old",
                                                            "Click to select the Old folder for the files that have already been ran in the past and are being used " +
                                                            "as the baseline.", NameOf(OldFolderUI)) With {.Description = "Old Folder"}
#End Region

#Region "Old Files"
    Private ReadOnly Property OldDirectory As IO.DirectoryInfo
        Get
            ' Nothing when the folder is missing, so callers check OldExists first, as
            ' UpdateOldFiles does before reading it.
            Return If(OldExists, New IO.DirectoryInfo(OldFolder), Nothing)
        End Get
    End Property

    Private Property OldFiles As IO.FileInfo()
        Get
            ' Scans lazily on first read; a missing folder leaves the field Nothing, so every read
            ' rescans until the folder exists.
            If _OldFiles Is Nothing Then UpdateOldFiles()
            Return _OldFiles
        End Get
        Set(value As IO.FileInfo())
            _OldFiles = value
        End Set
    End Property
    Private _OldFiles As IO.FileInfo()

    ''' <summary>
    ''' Gathers files with one GetFiles pattern per extension the application lists and joins them
    ''' into one array; a missing folder resets the list to Nothing, not to an empty array.
    ''' </summary>
    Private Sub UpdateOldFiles()
        If OldExists Then
            Dim start As Date = Now
            Dim fileCol As New List(Of IO.FileInfo)
            For Each extension As String In Valretro_ApplicationInfo.AppInfo.FileExtensions
                fileCol.AddRange(OldDirectory.GetFiles($"*.{extension}"))
            Next
            If BatchTime.WriteToConsole Then Debug.WriteLine($"Percent Tolerance: UpdateOldFiles() Time: {(Now - start).TotalSeconds}; Files Qty: {fileCol.Count}")
            _OldFiles = fileCol.ToArray()
        Else
            _OldFiles = Nothing
        End If
    End Sub

    Private ReadOnly Property OldExists As Boolean
        Get
            Return FileExtensions.DirectoryExists(OldFolder)
        End Get
    End Property

#End Region

#Region "Old Qty"
    Public ReadOnly Property OldQty As Integer
        Get
            ' Returns 0 without touching OldFiles when the folder is missing, because the list is
            ' Nothing in that case.
            Return If(OldExists, OldFiles.Count, 0)
        End Get
    End Property
    Public Property OldQtyUI As UIEntry = New UIEntry(Me, NameOf(OldQty), PublicConst.UITypes.IntegerU, PublicUnits.Unit.None.Places0, NameOf(OldQty),
                                                      "Number of files in the Old Folder", NameOf(OldQtyUI)) With {.Description = "Number of Files In Old Folder"}
#End Region

#Region "New Folder"
    Public Property NewFolder As String
        Get
            Return _NewFolder
        End Get
        Set(value As String)
            _NewFolder = value
            UpdateNewFiles()
            _FileComparisons = Nothing
            ' Unlike the Old setter, this also reloads the stored comparison data and exclusion
            ' lists; FileIOReadAll reads through Files, which rebuilds from the cache cleared just
            ' above.
            FileIOReadAll()
            SaveSettings()
            Validate()
        End Set
    End Property
    Private _NewFolder As String = BatchTool.NewFolder.Value
    Public Property NewFolderUI As UIString = New UIString(Me, NameOf(NewFolder), "New",
                                                            "Click to select the New folder for the files that have already been ran in the past and are being " +
                                                            "used as the baseline.", NameOf(NewFolderUI)) With {.Description = "New Folder"}
#End Region

#Region "New Files"
    Private ReadOnly Property NewDirectory As IO.DirectoryInfo
        Get
            Return If(NewExists, New IO.DirectoryInfo(NewFolder), Nothing)
        End Get
    End Property

    Private Property NewFiles As IO.FileInfo()
        Get
            ' The first scan of New also loads stored data; if the folder is missing, _NewFiles
            ' stays Nothing and the Files read inside FileIOReadAll does not come back here, since
            ' Files only scans when NewExists.
            If _NewFiles Is Nothing Then
                UpdateNewFiles()
                FileIOReadAll()
            End If
            Return _NewFiles
        End Get
        Set(value As IO.FileInfo())
            _NewFiles = value
        End Set
    End Property
    Private _NewFiles As IO.FileInfo()
    ''' <summary>
    ''' Reads stored data for the comparisons first and then the four exclusion lists; the Files
    ''' access can build the comparison collection before its data is read.
    ''' </summary>
    Private Sub FileIOReadAll()
        Files.FileIO("READ")
        FileIOExcluded("READ")
    End Sub
    Private Sub UpdateNewFiles()
        If NewExists Then
            Dim start As Date = Now
            Dim fileCol As New List(Of IO.FileInfo)
            For Each extension As String In Valretro_ApplicationInfo.AppInfo.FileExtensions
                fileCol.AddRange(NewDirectory.GetFiles($"*.{extension}"))
            Next
            If BatchTime.WriteToConsole Then Debug.WriteLine($"Percent Tolerance: UpdateNewFiles() Time: {(Now - start).TotalSeconds}; Files Qty: {fileCol.Count}")
            _NewFiles = fileCol.ToArray()
        Else
            _NewFiles = Nothing
        End If
    End Sub

    Private ReadOnly Property NewExists As Boolean
        Get
            Return FileExtensions.DirectoryExists(NewFolder)
        End Get
    End Property

#End Region

#Region "New Qty"
    Public ReadOnly Property NewQty As Integer
        Get
            Return If(NewExists, NewFiles.Count, 0)
        End Get
    End Property
    Public Property NewQtyUI As UIEntry = New UIEntry(Me, NameOf(NewQty), PublicConst.UITypes.IntegerU, PublicUnits.Unit.None.Places0, NameOf(NewQty),
                                                      "Number of files in the New Folder", NameOf(NewQtyUI)) With {.Description = "Number of Files In New Folder"}
#End Region


    Public Property Percentage As Double = BatchTool.Percentage
    Public Property Difference As Double = 0.001
    Public Property ShowOldInputChecks As Units.Boolean = New Units.Boolean(Me, "OldInputs", "Show Old Input File Checks",
                                                      "The checks performed on the 'Old' file are not always " &
                                                      "needed and so by default they are hidden to make " &
                                                      "window less cluttered. If you want to include those checks " &
                                                      "then check this box, otherwise leave unchecked to have " &
                                                      "less data on following window.", NameOf(ShowOldInputChecks)) With {.SetDefaultValue = Units.Boolean.From.All(CBool(BatchTool.ShowOldInputChecks.Value))}
    ''' <summary>
    ''' Passes the same mode to all four exclusion lists; the callers here use "READ" and "WRITE".
    ''' </summary>
    Private Sub FileIOExcluded(ReadOrWrite As String)
        ExcludedDuplicates.FileIO(ReadOrWrite)
        ExcludedUniques.FileIO(ReadOrWrite)
        ExcludedInput.FileIO(ReadOrWrite)
        ExcludedOutput.FileIO(ReadOrWrite)
    End Sub

    ''' <summary>
    ''' The name given to each list is the key that BatchPostBase.Excluded matches through
    ''' ExcludedType to find that list on this object.
    ''' </summary>
    Public Property ExcludedDuplicates As BatchPostExcluded = New BatchPostExcluded(False, "Duplicates")
    Public Property ExcludedUniques As BatchPostExcluded = New BatchPostExcluded(True, "Uniques")
    Public Property ExcludedInput As BatchPostExcluded = New BatchPostExcluded(True, "Inputs")
    Public Property ExcludedOutput As BatchPostExcluded = New BatchPostExcluded(False, "Outputs")

#Region "Folders"

    Public ReadOnly Property Folders As String
        Get
            Return "Copy to Clipboard"
        End Get
    End Property
    Public Property FoldersUI As UIButton = New UIButton(Me, NameOf(Folders), NameOf(Folders), "Click to copy Old/New Folders to Clipboard, " &
                                                         "for example to communicate to others what the basis was for the batch testing.", NameOf(FoldersUI)) With {
        .ClickMethod = AddressOf FoldersClick, .Description = "Copy Old & New Folders to Clipboard"}
    Private Sub FoldersClick()
        Try
            Dim output = $"Old Folder: {OldFolder}{Environment.NewLine}New Folder: {NewFolder}"
            System.Windows.Forms.Clipboard.SetText(output)
        Catch ex As Exception

        End Try
    End Sub

#End Region


#Region "Comparisons"
    Public ReadOnly Property ComparisonsText As String
        Get
            ' Reports the smaller count because only names present in both folders can pair; e.g.
            ' 12 Old and 10 New files show "Qty = 10", an upper bound on the real number of pairs.
            Return $"Qty = {Math.Min(OldQty, NewQty)}"
        End Get
    End Property

    Public Property Files As BatchPostFile
        Get
            ' A first scan of the New folder reloads the stored data, which builds the comparisons
            ' itself, so that scan runs before the cache is checked.
            If _NewFiles Is Nothing AndAlso NewExists Then
                Dim newFileList As IO.FileInfo() = NewFiles
            End If
            ' An empty collection counts as no cache, so a build that found no matching names is
            ' redone on every read.
            If _FileComparisons Is Nothing OrElse _FileComparisons.FileEntryCol.Count = 0 Then
                Dim start As Date = Now
                _FileComparisons = New BatchPostFile() With {
                    .Parent = Me}
                If OldExists And NewExists Then
                    ' Pairing is by file name only; the set makes each membership test cheap, and
                    ' the First below cannot fail because the set has already confirmed the name
                    ' is in OldFiles.
                    Dim oldSet As HashSet(Of String) = New HashSet(Of String)(OldFiles.Select(Function(f) f.Name))
                    ' Global validation is off while entries are added so that each Add does not
                    ' trigger it; it is turned back on after the loop.
                    ValidationClass.DisableGlobalValidation = True
                    For Each newFile As IO.FileInfo In NewFiles
                        If oldSet.Contains(newFile.Name) Then
                            Dim oldFile As IO.FileInfo = OldFiles.First(Function(f) f.Name = newFile.Name)
                            _FileComparisons.FileEntryCol.Add(Me, oldFile, newFile)
                        End If
                    Next
                    ValidationClass.DisableGlobalValidation = False
                End If
                If BatchTime.WriteToConsole Then Debug.WriteLine($"Percent Tolerance: FileComparisons Value Time: {(Now - start).TotalSeconds}; Files in FileComparisons = {_FileComparisons.FileEntryCol.Count}")
            End If
            Return _FileComparisons
        End Get
        Set(value As BatchPostFile)
            _FileComparisons = value
        End Set
    End Property
    ''' <summary>
    ''' A list of files that are in both folders.
    ''' </summary>
    Private _FileComparisons As BatchPostFile

    Public Property ComparisonsUI As UIButton = New UIButton(Me, NameOf(ComparisonsText), "Comparision",
                                "Click to process a comparison between all files in selected folders", NameOf(ComparisonsUI)) With {
        .Description = "Compare All Files",
        .ClickMethod = AddressOf ComparisonsClick
    }
    Private Sub ComparisonsClick()
        If OldExists And NewExists Then
            ' Validates the pairs and refreshes the unique-value checks before the editor opens,
            ' so the grid shows current results; HidePassing then takes the saved preference.
            ValidationClass.ValidateMaster(New IValidation() {Files})
            RefreshUniques()
            Files.HidePassing.Value = BatchTool.HidePassing.Value
            SaveSettings()
            ' When Edit returns True, the edited pairs and exclusion lists are written out and
            ' this object is revalidated; otherwise the cache is dropped so the next Files read
            ' builds a fresh collection rather than keeping the edits.
            If WPFUserInputAndDG.Edit(Files, Files.FileEntryCol, "File Comparisons", 900, 900, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
                Files.FileIO("WRITE")
                FileIOExcluded("WRITE")
                Validate()
            Else
                _FileComparisons = Nothing
            End If
            ' Saves again to keep any HidePassing change made in the editor; after a cancel, the
            ' Files read inside SaveSettings rebuilds the collection.
            SaveSettings()
        End If
    End Sub
#End Region

#Region "Output"
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Sets which fields are shown, and in what order, both in the form and in Help;
            ' Percentage, Difference and Files are not among them.
            Return New IEntry() {OldFolderUI, OldQtyUI, NewFolderUI, NewQtyUI, ShowOldInputChecks, FoldersUI, ComparisonsUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                  Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Batch Tool Post Processing", "Batch Tool Post Processing", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

#Region "Validation"
    ''' <summary>
    ''' DisableValidation guards against re-entry: assigning OldFolder below runs its setter, which
    ''' calls Validate again, and that inner call returns at once.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        Dim start As Date = Now
        ClearErrorsAll()
        Header = "Batch Post Processing"
        ' Percentage must lie between 0 and 100.
        AcceptableRange(NameOf(Percentage), Percentage, 0, 100, 0.1, 2, PublicUnits.Unit.Percentage, Header, ">=", "<=", ">=", "<=")
        ' A blank Old folder is replaced with a default path before the existence checks run.
        If ValretroFunctions.IsBlank(OldFolder) Then OldFolder = "\\fileserver.example\BatchTool\"
        Dim oldAsDirectory As New IO.DirectoryInfo(OldFolder)
        If Not oldAsDirectory.Exists Then AddError(NameOf(OldFolder), $"The folder does not exist: {OldFolder}", Header)
        Dim newAsDirectory As New IO.DirectoryInfo(NewFolder)
        If Not newAsDirectory.Exists Then AddError(NameOf(NewFolder), $"The folder does not exist: {NewFolder}", Header)
        ' Each count is checked against the other so that both fields are flagged on a mismatch;
        ' e.g. Old 12 and New 10 mark both OldQty and NewQty.
        ValueMeets(NameOf(OldQty), OldQty, "=", NewQty, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)
        ValueMeets(NameOf(NewQty), NewQty, "=", OldQty, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)
        ' Notifies the bound fields after the checks so their shown values and error states
        ' refresh, including the paired quantity text.
        RaisePropertyChanged(NameOf(OldFolder))
        RaisePropertyChanged(NameOf(OldQty))
        RaisePropertyChanged(NameOf(NewFolder))
        RaisePropertyChanged(NameOf(NewQty))
        RaisePropertyChanged(NameOf(ComparisonsText))
        If BatchTime.WriteToConsole Then Debug.WriteLine($"Batch Post Processing Validate Time: {(Now - start).TotalSeconds}")
        DisableValidation = False
    End Sub
#End Region

#Region "Clone"

    Public Function Clone() As BatchPost
        Return Me
    End Function
#End Region

    Public Sub New()
        DisableValidation = False
    End Sub

#Region "Settings"
    ''' <summary>
    ''' Copies the current values into the shared settings and writes the settings XML; the Files
    ''' read here can build the whole comparison collection if none is cached.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            BatchTool.OldFolder.Value = OldFolder
            BatchTool.NewFolder.Value = NewFolder
            BatchTool.Percentage.Value = Percentage
            BatchTool.ShowOldInputChecks.Value = ShowOldInputChecks
            BatchTool.HidePassing.Value = Files.HidePassing
            Settings.SaveXML()
        Catch ex As Exception
            ' Not the end of the world if we could not save our settings
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Settings under the "BatchTool" category. Shared properties initialize in declaration order,
    ''' so Source and Destination already exist when OldFolder and NewFolder use their values as
    ''' defaults; the New default is the Destination path followed by \Processed.
    ''' </summary>
    Private Structure BatchTool
        Private Shared ReadOnly Property Category As String = "BatchTool"
        Friend Shared ReadOnly Property Source As Setting = New Setting(Category, "SourcePath", "")
        Friend Shared ReadOnly Property Destination As Setting = New Setting(Category, "DestinationPath", "")
        Friend Shared ReadOnly Property OldFolder As Setting = New Setting(Category, NameOf(OldFolder), Source.Value)
        Friend Shared ReadOnly Property NewFolder As Setting = New Setting(Category, NameOf(NewFolder), $"{Destination.Value}\Processed")
        Friend Shared ReadOnly Property Percentage As Setting = New Setting(Category, "PercentageTolerance", 0.1)
        Friend Shared ReadOnly Property ShowOldInputChecks As Setting = New Setting(Category, NameOf(ShowOldInputChecks), False)
        Friend Shared ReadOnly Property HidePassing As Setting = New Setting(Category, NameOf(HidePassing), True)
    End Structure

    ''' <summary>
    ''' Refreshes every pair and then validates the collection once after the loop, not once per
    ''' entry; the four methods below follow the same pattern, each for one kind of check.
    ''' </summary>
    Public Sub RefreshAll()
        For Each batchPostFile As BatchPostFileEntry In Files.FileEntryCol
            batchPostFile.Refresh()
        Next
        Files.Validate()
    End Sub

    Public Sub RefreshDuplicates()
        For Each batchPostFile As BatchPostFileEntry In Files.FileEntryCol
            batchPostFile.RefreshDuplicates()
        Next
        Files.Validate()
    End Sub

    Public Sub RefreshUniques()
        For Each batchPostFile As BatchPostFileEntry In Files.FileEntryCol
            batchPostFile.RefreshUniques()
        Next
        Files.Validate()
    End Sub

    Public Sub RefreshInputs()
        For Each batchPostFile As BatchPostFileEntry In Files.FileEntryCol
            batchPostFile.RefreshInputs()
        Next
        Files.Validate()
    End Sub
    Public Sub RefreshOutputs()
        For Each batchPostFile As BatchPostFileEntry In Files.FileEntryCol
            batchPostFile.RefreshOutputs()
        Next
        Files.Validate()
    End Sub

End Class

''' <summary>
''' Base for objects that sit under a BatchPost and need to reach its exclusion lists.
''' </summary>
<Serializable>
Public Class BatchPostBase
    Inherits WPFNotificationsBase

    ' no need to save this information at this time
    <NonSerialized> Private _BatchPost As BatchPost
    ''' <summary>
    ''' Finds the BatchPost ancestor once and caches it; the cache is not serialized, so a
    ''' deserialized object looks the parent up again on first use.
    ''' </summary>
    Protected Function BatchPost() As BatchPost
        If _BatchPost Is Nothing Then _BatchPost = Parents.FindParent(Of BatchPost)(Me)
        Return _BatchPost
    End Function

    ''' <summary>
    ''' Resolves ExcludedType to one of the parent's four lists on every read; an unknown type or a
    ''' missing parent gives Nothing. The setter writes to the parent only while _Excluded is still
    ''' Nothing, so for type "Inputs" a set that comes after a read has resolved the list is
    ''' ignored.
    ''' </summary>
    Public Property Excluded As BatchPostExcluded
        Get
            If ExcludedType Is Nothing Then
                Return Nothing
            Else
                Select Case ExcludedType
                    Case "Duplicates"
                        _Excluded = BatchPost()?.ExcludedDuplicates
                    Case "Uniques"
                        _Excluded = BatchPost()?.ExcludedUniques
                    Case "Inputs"
                        _Excluded = BatchPost()?.ExcludedInput
                    Case "Outputs"
                        _Excluded = BatchPost()?.ExcludedOutput
                    Case Else
                        _Excluded = Nothing
                End Select
                Return _Excluded
            End If
        End Get
        Set(value As BatchPostExcluded)
            If _Excluded Is Nothing AndAlso ExcludedType IsNot Nothing AndAlso BatchPost() IsNot Nothing Then
                Select Case ExcludedType
                    Case "Duplicates"
                        BatchPost().ExcludedDuplicates = value
                    Case "Uniques"
                        BatchPost().ExcludedUniques = value
                    Case "Inputs"
                        BatchPost().ExcludedInput = value
                    Case "Outputs"
                        BatchPost().ExcludedOutput = value
                    Case Else
                        ' no action for other types
                End Select
            End If
        End Set
    End Property
    <NonSerialized> Protected _Excluded As BatchPostExcluded = Nothing
    ''' <summary>
    ''' Must equal one of the names given to the four lists in BatchPost, such as "Duplicates", or
    ''' Excluded resolves to Nothing.
    ''' </summary>
    Public ExcludedType As String = Nothing
End Class
