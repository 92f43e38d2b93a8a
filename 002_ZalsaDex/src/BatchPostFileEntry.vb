' Compares an old and a new version of the same run file as one grid row. It reads both files into
' keyword dictionaries, separating plain input keywords from "checkout|" keywords, and derives
' BatchPostKey lists of duplicates, one-sided keywords and failing value comparisons. Refresh
' drives this path: ReadFile fills the four dictionaries, set differences and intersections build
' the keys, and failing comparisons are collected in parallel. Each key has a text property and a
' UIButton whose click opens an edit grid and, when the grid returns True, asks the owning
' BatchPost to refresh; Validate then rebuilds warnings and raises change notifications.
' DisableValidation gates Validate: the file-based constructor keeps it True until Refresh ends,
' and Validate sets it around its own body.
<Serializable()>
Partial Public Class BatchPostFileEntry
    Inherits BatchPostBase
    Implements IUserInput

    ''' <summary>
    ''' Refresh, Rerun and the compare buttons all read FullName from these, so both files must be
    ''' set before any of them run.
    ''' </summary>
    Public Property OldFile As IO.FileInfo
    Public Property NewFile As IO.FileInfo
    Public Property OldVersionNumber As String
    Public Property NewVersionNumber As String
    ''' <summary>
    ''' Refresh rebuilds every key from the dictionaries. The Uniques keys hold keywords found in
    ''' only one file, the Duplicates keys hold repeated keywords, and the two Comparisons keys hold
    ''' only entries whose values fail.
    ''' </summary>
    Public Property OldInputUniques As BatchPostKey
    Public Property NewInputUniques As BatchPostKey
    Public Property OldCheckOutUniques As BatchPostKey
    Public Property NewCheckOutUniques As BatchPostKey
    Public Property OldDuplicates As BatchPostKey
    Public Property NewDuplicates As BatchPostKey
    Public Property InputComparisons As BatchPostKey
    Public Property OutputComparisons As BatchPostKey
    Public ReadOnly Property FileName As String
        Get
            ' Supplies the File column and every dialog title, and gives an empty string while
            ' NewFile is Nothing.
            Return If(NewFile?.Name(), "")
        End Get
    End Property

    Public Property FileNameUI As UIString
    ''' <summary>
    ''' Takes the last "ValretroStack\v&lt;digits&gt;" in the path, so the deepest folder wins. For
    ''' "C:\ValretroStack\v12\ValretroStack\v13\a.txt" the result is "v13". A null path or no match
    ''' gives "v????".
    ''' </summary>
    Function ExtractVersionNumber(path As String) As String
        If path Is Nothing Then Return "v????"
        ' The doubled backslash matches a literal backslash before the v, so a path counts only if
        ' a folder named ValretroStack is directly followed by a v-number folder.
        Dim matches = Text.RegularExpressions.Regex.Matches(path, "ValretroStack\\v(\d+)")
        If matches.Count > 0 Then
            Dim versionNumberString = matches(matches.Count - 1).Value
            ' The match value still begins with "ValretroStack\". Removing it leaves only "v" and
            ' the digits.
            Return versionNumberString.Replace("ValretroStack\", "")
        End If

        Return "v????"
    End Function

    ''' <summary>
    ''' Shows the version text built in Refresh: "v" plus the file's version value, or the "vOLD"
    ''' fallback.
    ''' </summary>
    Public ReadOnly Property OldVersionButtonText As String
        Get
            Return OldVersionNumber
        End Get
    End Property
    Public Property OldVersionUI As UIButton

    ''' <summary>
    ''' Any exception here is caught and dropped, including one from a Nothing OldFile, so the click
    ''' never shows an error.
    ''' </summary>
    Private Sub OldVersionClick()
        Try
            Windows.Forms.Clipboard.SetText(OldFile.FullName)
        Catch ex As Exception

        End Try
    End Sub
    Public ReadOnly Property NewVersionButtonText As String
        Get
            Return NewVersionNumber
        End Get
    End Property

    ''' <summary>
    ''' Gives the same text as the SetToolTip lambda that the constructors attach to the new-version
    ''' button.
    ''' </summary>
    Public ReadOnly Property NewVersion As String
        Get
            Return $"Click to copy file Name to clipboard: {NewFile?.FullName()}"
        End Get
    End Property
    Public Property NewVersionUI As UIButton

    Private Sub NewVersionClick()
        Try
            Windows.Forms.Clipboard.SetText(NewFile.FullName)
        Catch ex As Exception

        End Try
    End Sub

    Public ReadOnly Property OldInputUniquesText As String
        Get
            Return OldInputUniques.ButtonText
        End Get
    End Property
    Public Property OldInputUniquesUI As UIButton
    Sub OldInputUniquesClick()
        ' The Count check short-circuits, so an empty list never opens the grid. The parent
        ' refresh runs only when Edit returns True; the other unique and duplicate handlers follow
        ' this same pattern.
        If OldInputUniques.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(OldInputUniques, OldInputUniques.KeyCol, $"Old Input File Unique Keywords: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshUniques()
        End If
    End Sub
    Public ReadOnly Property OldCheckOutUniquesText As String
        Get
            Return OldCheckOutUniques.ButtonText
        End Get
    End Property
    Public Property OldCheckOutUniquesUI As UIButton
    Private Sub OldCheckOutUniquesClick()
        ' Uses the same guard as the input uniques handler. An accepted edit also triggers the
        ' parent's RefreshUniques.
        If OldCheckOutUniques.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(OldCheckOutUniques, OldCheckOutUniques.KeyCol, $"Old Output File Unique Keywords: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshUniques()
        End If
    End Sub

    Public ReadOnly Property OldDuplicatesText As String
        Get
            Return OldDuplicates.ButtonText
        End Get
    End Property
    Public Property OldDuplicatesUI As UIButton
    Private Sub OldDuplicatesClick()
        ' Duplicate edits trigger RefreshDuplicates on the parent rather than RefreshUniques.
        If OldDuplicates.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(OldDuplicates, OldDuplicates.KeyCol, $"Old Input File Duplicate Keywords: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshDuplicates()
        End If
    End Sub
    Public ReadOnly Property NewDuplicatesText As String
        Get
            Return NewDuplicates.ButtonText
        End Get
    End Property
    Public Property NewDuplicatesUI As UIButton
    Private Sub NewDuplicatesClick()
        If NewDuplicates.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(NewDuplicates, NewDuplicates.KeyCol, $"New Input File Duplicate Keywords: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshDuplicates()
        End If
    End Sub
    ''' <summary>
    ''' Raises the caption notifications, lets each key recompute through its own Refresh, and ends
    ''' with Validate so the warnings match the new counts. The files are not reread.
    ''' </summary>
    Sub RefreshDuplicates()
        RaisePropertyChanged("NewDuplicatesText")
        RaisePropertyChanged("OldDuplicatesText")
        NewDuplicates.Refresh()
        OldDuplicates.Refresh()
        Me.Validate()
    End Sub
    ''' <summary>
    ''' Uses the same order as RefreshDuplicates, applied to all four unique-keyword keys.
    ''' </summary>
    Sub RefreshUniques()
        RaisePropertyChanged("NewInputUniquesText")
        RaisePropertyChanged("OldInputUniquesText")
        RaisePropertyChanged("NewCheckOutUniquesText")
        RaisePropertyChanged("OldCheckOutUniquesText")
        NewInputUniques.Refresh()
        OldInputUniques.Refresh()
        NewCheckOutUniques.Refresh()
        OldCheckOutUniques.Refresh()
        Me.Validate()
    End Sub
    ''' <summary>
    ''' Recomputes only the comparison key and then revalidates. The dictionaries and the other keys
    ''' are left untouched.
    ''' </summary>
    Sub RefreshInputs()
        InputComparisons.Refresh()
        Me.Validate()
    End Sub

    Sub RefreshOutputs()
        OutputComparisons.Refresh()
        Me.Validate()
    End Sub
    Public ReadOnly Property NewInputUniquesText As String
        Get
            Return NewInputUniques.ButtonText
        End Get
    End Property
    Public Property NewInputUniquesUI As UIButton
    Private Sub NewInputUniquesClick()
        If NewInputUniques.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(NewInputUniques, NewInputUniques.KeyCol, $"New Input File Unique Keywords: : {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshUniques()
        End If
    End Sub
    Public ReadOnly Property NewCheckOutUniquesText As String
        Get
            Return NewCheckOutUniques.ButtonText
        End Get
    End Property
    Public Property NewCheckOutUniquesUI As UIButton
    Private Sub NewOutputUniquesClick()
        If NewCheckOutUniques.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(NewCheckOutUniques, NewCheckOutUniques.KeyCol, $"New Output File Unique Keywords: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.BatchPost.RefreshUniques()
        End If
    End Sub
    Public ReadOnly Property InputComparisonsText As String
        Get
            ' The comparison columns show ResultsSummary from the collection, unlike the unique
            ' and duplicate columns, which show ButtonText.
            Return InputComparisons.KeyCol.ResultsSummary
        End Get
    End Property
    Public Property InputComparisonsUI As UIButton
    Private Sub InputComparisonsClick()
        ' After an accepted edit this row is validated first, and then the owning BatchPost runs
        ' its RefreshInputs.
        If InputComparisons.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(InputComparisons, InputComparisons.KeyCol, $"Input Values Comparison: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.Validate()
            Me.BatchPost.RefreshInputs()
        End If

    End Sub
    Public ReadOnly Property OutputComparisonsText As String
        Get
            Return OutputComparisons.KeyCol.ResultsSummary
        End Get
    End Property
    Public Property OutputComparisonsUI As UIButton
    Private Sub OutputComparisonsClick()
        ' Mirrors InputComparisonsClick for the check-out values, ending with the parent's
        ' RefreshOutputs.
        If OutputComparisons.KeyCol.Count > 0 AndAlso WPFUserInputAndDG.Edit(OutputComparisons, OutputComparisons.KeyCol, $"Output Values Comparison: {FileName}", 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
            Me.Validate()
            Me.BatchPost.RefreshOutputs()
        End If
    End Sub

    Public ReadOnly Property RefreshText As String = "Refresh"
    Public Property RefreshUI As UIButton
    ''' <summary>
    ''' Rereads both files through Refresh and then confirms with a message box. Errors from reading
    ''' the files are not caught here.
    ''' </summary>
    Private Sub RefreshClick()
        Refresh()
        ValretroBox.Show("The values for this file has been reloaded and refreshed.", "Refresh Complete", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub
    ''' <summary>
    ''' Rebuilds every derived key from disk. Both files are read first because the uniques, version
    ''' texts and comparisons all come from the four dictionaries. Example: old inputs {a, b} and
    ''' new inputs {b, c} give OldInputUniques [a] and NewInputUniques [c], and only b is compared.
    ''' Throws if OldFile or NewFile is Nothing.
    ''' </summary>
    Sub Refresh()
        Dim newDuplicateKeywords As New List(Of String)
        Dim oldDuplicateKeywords As New List(Of String)
        ReadFile(OldFile.FullName, OldInputDictionary, OldOutputDictionary, oldDuplicateKeywords)
        ReadFile(NewFile.FullName, NewInputDictionary, NewOutputDictionary, newDuplicateKeywords)
        ' Duplicates are counted per file and per section. A keyword that appears three times in
        ' one file is listed twice.
        OldDuplicates = New BatchPostKey(Me, oldDuplicateKeywords, "Duplicates")
        NewDuplicates = New BatchPostKey(Me, newDuplicateKeywords, "Duplicates")
        Dim oldInputKeywords As New HashSet(Of String)(OldInputDictionary.Keys)
        Dim newInputKeywords As New HashSet(Of String)(NewInputDictionary.Keys)
        Dim oldCheckOutKeywords As New HashSet(Of String)(OldOutputDictionary.Keys)
        Dim newCheckOutKeywords As New HashSet(Of String)(NewOutputDictionary.Keys)
        ' Except keeps the keywords of the first set that are missing from the second, so each
        ' unique list is one-sided.
        OldInputUniques = New BatchPostKey(Me, oldInputKeywords.Except(newInputKeywords).ToList(), "Uniques")
        NewInputUniques = New BatchPostKey(Me, newInputKeywords.Except(oldInputKeywords).ToList(), "Uniques")
        OldCheckOutUniques = New BatchPostKey(Me, oldCheckOutKeywords.Except(newCheckOutKeywords).ToList(), "Uniques")
        NewCheckOutUniques = New BatchPostKey(Me, newCheckOutKeywords.Except(oldCheckOutKeywords).ToList(), "Uniques")

        ' Prefers versionnum and falls back to gprogvernum; both names are lowercase because
        ' ReadFile lowercases keywords. With neither key present the text becomes "vOLD" (or
        ' "vNEW" below), and a value of 12 gives "v12".
        Dim oldVersionKey = If(OldInputDictionary.ContainsKey("versionnum"), "versionnum", "gprogvernum")
        OldVersionNumber = $"v{If(OldInputDictionary.ContainsKey(oldVersionKey), OldInputDictionary(oldVersionKey), "OLD")}"

        Dim newVersionKey = If(NewInputDictionary.ContainsKey("versionnum"), "versionnum", "gprogvernum")
        NewVersionNumber = $"v{If(NewInputDictionary.ContainsKey(newVersionKey), NewInputDictionary(newVersionKey), "NEW")}"

        ' Only keywords present in both files are compared, and only entries with IsFailing True
        ' are kept. An empty collection therefore means every common value passed.
        InputComparisons = New BatchPostKey(Me, "Inputs")
        Dim commonInputKeywords As List(Of String) = newInputKeywords.Intersect(oldInputKeywords).ToList()
        ' Inside the parallel loop the dictionaries are only read, while additions to KeyCol are
        ' serialised by SyncLock. Because of the parallel loop, the order of entries in KeyCol can
        ' differ from run to run.
        Parallel.ForEach(commonInputKeywords,
                     Sub(Keyword)

                         Dim oldValue = OldInputDictionary(Keyword)
                         Dim newValue = NewInputDictionary(Keyword)
                         Dim entry As New BatchPostKeyEntry(Me, Keyword, CStr(oldValue), CStr(newValue), "Inputs")

                         SyncLock InputComparisons.KeyCol
                             If entry.IsFailing Then InputComparisons.KeyCol.Add(entry)
                         End SyncLock
                     End Sub)

        ' The check-out values go through the same parallel, lock-guarded collection of failing
        ' entries.
        OutputComparisons = New BatchPostKey(Me, "Outputs")
        Dim commonOutputKeywords As List(Of String) = newCheckOutKeywords.Intersect(oldCheckOutKeywords).ToList()
        Parallel.ForEach(commonOutputKeywords,
                     Sub(Keyword)

                         Dim oldValue = OldOutputDictionary(Keyword)
                         Dim newValue = NewOutputDictionary(Keyword)
                         Dim entry As New BatchPostKeyEntry(Me, Keyword, CStr(oldValue), CStr(newValue), "Outputs")

                         SyncLock OutputComparisons.KeyCol
                             If entry.IsFailing Then OutputComparisons.KeyCol.Add(entry)
                         End SyncLock
                     End Sub)
        ' Clears the suppression set by the file-based constructor, then computes warnings for the
        ' freshly built keys.
        DisableValidation = False
        Validate()
    End Sub

    Public ReadOnly Property Rerun As String = "Re-Run"
    Public Property RerunUI As UIButton

    Private Sub RerunClick()
        ' The flag stays True for the whole operation and is reset at the end.
        BatchTools.IsBatchProcess = True
        ' The delete comes first because File.Copy without the overwrite flag throws when the
        ' target already exists.
        IO.File.Delete(NewFile.FullName)
        IO.File.Copy(OldFile.FullName, NewFile.FullName)
        If ValretroBox.Show("The Old input file has been copied to the new version folder. Would you like to Perform Analysis on the file again?", "Perform Analysis?", Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel") = Windows.MessageBoxResult.Yes Then
            ' After the analysis, a fresh entry is built for the same pair, and its constructor
            ' rereads both files. Its keys and version texts are then copied into this row instead
            ' of replacing the row in FileEntryCol.
            BatchTools.BatchPerformAnalysis(NewFile.FullName)

            ' Only the first row whose new path matches is used. If none matches, the keys keep
            ' their earlier values, and the refresh calls below work on those.
            For Each BatchPostFile In Me.BatchPost.Files.FileEntryCol
                If BatchPostFile.NewFile.FullName = NewFile.FullName Then
                    Dim NewBatchPostFileEntry = New BatchPostFileEntry(Me.BatchPost, OldFile, NewFile)
                    With NewBatchPostFileEntry
                        InputComparisons = .InputComparisons
                        OutputComparisons = .OutputComparisons
                        NewDuplicates = .NewDuplicates
                        NewInputUniques = .NewInputUniques
                        OldInputUniques = .OldInputUniques
                        NewCheckOutUniques = .NewCheckOutUniques
                        OldCheckOutUniques = .OldCheckOutUniques
                        OldVersionNumber = .OldVersionNumber
                        NewVersionNumber = .NewVersionNumber
                    End With
                    Exit For
                End If
            Next
            ' Refreshes every key group and revalidates so the row's captions and warnings reflect
            ' the copied results.
            RefreshInputs()
            RefreshOutputs()
            RefreshDuplicates()
            RefreshUniques()
            Me.Validate()
            ValretroBox.Show("Analysis complete and Row refreshed!", "Complete!", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
        Me.Validate()
        BatchTools.IsBatchProcess = False
    End Sub

    Public ReadOnly Property BCInput As String = "Input"
    Public Property BCInputUI As UIButton
    Private Sub BCInputClick()
        With Me
            ' Passes both input files by full path to ValretroFunctions.BeyondCompare.
            ValretroFunctions.BeyondCompare(.OldFile.FullName, .NewFile.FullName)
        End With
    End Sub

    Public ReadOnly Property BCOutput As String = "Output"
    Public Property BCOutputUI As UIButton
    Private Sub BCOutputClick()
        With Me
            ' Derives the output PDF path in three steps: the path is lowercased,
            ' FileReplaceExtension replaces the extension with .PDF, and every "processed" becomes
            ' "processed\output". Example: "c:\runs\processed\job1…" becomes
            ' "c:\runs\processed\output\job1…". Because the path is lowercased first, a folder
            ' named "Processed" also matches.
            Dim oldCheckOutPDFFile = .OldFile.FullName().ToLower().FileReplaceExtension(".PDF").Replace("processed", "processed\output")
            Dim newCheckOutPDFFile = .NewFile.FullName.ToLower().FileReplaceExtension(".PDF").Replace("processed", "processed\output")
            ValretroFunctions.BeyondCompare(oldCheckOutPDFFile, newCheckOutPDFFile)
        End With
    End Sub

    Public ReadOnly Property DraftableOutput As String = "Output"
    Public Property DraftableOutputUI As UIButton
    Private Sub DraftableOutputClick()
        With Me
            ' Builds the same PDF paths as BCOutputClick but passes them to
            ' ValretroFunctions.Draftable.
            Dim oldCheckOutPDFFile = .OldFile.FullName().ToLower().FileReplaceExtension(".PDF").Replace("processed", "processed\output")
            Dim newCheckOutPDFFile = .NewFile.FullName.ToLower().FileReplaceExtension(".PDF").Replace("processed", "processed\output")
            ValretroFunctions.Draftable(oldCheckOutPDFFile, newCheckOutPDFFile)
        End With
    End Sub
    Public ReadOnly Property SummaryText As String = "Summary"
    Public Property SummaryUI As UIButton
    Sub SummaryClick()
        ' Builds a summary from this row and its parent, shows it in a viewer titled with the file
        ' name, and then revalidates.
        Dim BatchPostSummary As New BatchPostSummary(Me, Me.BatchPost)
        WPFOutput.ViewAnalysis($"Summary for {FileName}", BatchPostSummary.Summary, False, "", Nothing)
        Me.Validate()
    End Sub

    ''' <summary>
    ''' With HidePassing off, every row shows. With it on, a row shows only when it is not marked
    ''' Acceptable and IsFailure is True. The setter ignores assignments, so visibility is always
    ''' derived.
    ''' </summary>
    Public Overrides Property IsRowVisible As Boolean
        Get
            With Me
                Dim RowVisible As Boolean = True
                If Me.BatchPost.Files.HidePassing Then RowVisible = Not .Acceptable AndAlso .IsFailure
                Return RowVisible
            End With
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' When Acceptable is set, Validate clears every warning, and IsRowVisible hides the row while
    ''' passing rows are hidden.
    ''' </summary>
    Public Property Acceptable As Units.Boolean
    Public Property Comment As String
    Public Property CommentUI As UIString

    ''' <summary>
    ''' Sums the fail counts of the new duplicates, the new unique keys and both comparisons, plus
    ''' the old check-out uniques only when ShowOldInputChecks is on; OldDuplicates and
    ''' OldInputUniques never count. The row also fails when NewOutputDictionary lacks "finished",
    ''' which only a "checkout|finished" line supplies, even if every count is zero.
    ''' </summary>
    Public ReadOnly Property IsFailure() As Boolean
        Get
            With Me
                Return {.NewDuplicates.FailQty, .NewInputUniques.FailQty, .NewCheckOutUniques.FailQty, .InputComparisons.KeyCol.FailQty, .OutputComparisons.KeyCol.FailQty, If(Me.BatchPost.ShowOldInputChecks, .OldCheckOutUniques.KeyCol.FailQty, 0)}.Sum() > 0 OrElse Not NewOutputDictionary.ContainsKey("finished")
            End With
        End Get
    End Property
    ''' <summary>
    ''' Builds only the UI descriptors, leaving the files and keys Nothing and validation enabled.
    ''' Members that dereference the keys, such as IsFailure and the text properties, need those
    ''' keys assigned first.
    ''' </summary>
    Sub New()
        FileNameUI = New UIString(Me, "FileName", "File", "File name being compared", "FileNameUI")
        ' The second argument names a property of this class (here OldVersionButtonText). The same
        ' names appear in the RaisePropertyChanged calls, so keep the two in step when renaming.
        OldVersionUI = New UIButton(Me, "OldVersionButtonText", $"Old{Environment.NewLine}Version", "Click to copy file name to clipboard.", "OldVersionUI") With {.HeaderColor = ColorOld, .ClickMethod = AddressOf OldVersionClick, .SetToolTip = Function(x As BatchPostFileEntry) $"Click to copy file Name to clipboard: {x.OldFile?.FullName()}"}
        NewVersionUI = New UIButton(Me, "NewVersionButtonText", $"New{Environment.NewLine}Version", "Click to copy file name to clipboard.", "NewVersionUI") With {.HeaderColor = ColorNew, .ClickMethod = AddressOf NewVersionClick, .SetToolTip = Function(x As BatchPostFileEntry) $"Click to copy file Name to clipboard: {x.NewFile?.FullName()}"}
        ' SetEnable disables a unique or duplicate button while its list is empty, matching the
        ' Count guard in the click handlers.
        OldInputUniquesUI = New UIButton(Me, "OldInputUniquesText", $"Old{Environment.NewLine}Input{Environment.NewLine}Uniques", "The unique input keywords that do not exist in comparision file.", "OldInputUniquesUI") With {.ClickMethod = AddressOf OldInputUniquesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldInputUniques.KeyCol.HasItems}
        OldCheckOutUniquesUI = New UIButton(Me, "OldCheckOutUniquesText", $"Old{Environment.NewLine}CheckOut{Environment.NewLine}Uniques", "The unique CheckOut keywords that do not exist in comparison file.", "OldCheckOutUniquesUI") With {.ClickMethod = AddressOf OldCheckOutUniquesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldCheckOutUniques.KeyCol.HasItems}
        OldDuplicatesUI = New UIButton(Me, "OldDuplicatesText", $"Old{Environment.NewLine}Dup", "Duplicate keywords that are found, there should be only one unique keyword in each file.  When there are duplicates it's usually indicative of a problem.", "OldDuplicatesUI") With {.ClickMethod = AddressOf OldDuplicatesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldDuplicates.KeyCol.HasItems}
        NewDuplicatesUI = New UIButton(Me, "NewDuplicatesText", $"New{Environment.NewLine}Dup", "Duplicate keywords that are found, there should be only one unique keyword in each file.  When there are duplicates it's usually indicative of a problem.", "NewDuplicatesUI") With {.ClickMethod = AddressOf NewDuplicatesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewDuplicates.KeyCol.HasItems}
        NewInputUniquesUI = New UIButton(Me, "NewInputUniquesText", $"New{Environment.NewLine}Input{Environment.NewLine}Uniques", "The unique input keywords that do not exist in comparision file.", "NewInputUniquesUI") With {.ClickMethod = AddressOf NewInputUniquesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewInputUniques.KeyCol.HasItems}
        NewCheckOutUniquesUI = New UIButton(Me, "NewCheckOutUniquesText", $"New{Environment.NewLine}CheckOut{Environment.NewLine}Uniques", "The unique CheckOut keywords that do not exist in comparison file.", "NewCheckOutUniquesUI") With {.ClickMethod = AddressOf NewOutputUniquesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewCheckOutUniques.KeyCol.HasItems}
        InputComparisonsUI = New UIButton(Me, "InputComparisonsText", $"Input{Environment.NewLine}Compare", "Comparison of all of the Inputs between the Old and New files.", "InputComparisonsUI") With {.ClickMethod = AddressOf InputComparisonsClick}
        OutputComparisonsUI = New UIButton(Me, "OutputComparisonsText", $"CheckOut{Environment.NewLine}Compare", "Comparison of all of the CheckOuts between the Old and New files.", "OutputComparisonsUI") With {.ClickMethod = AddressOf OutputComparisonsClick}
        RefreshUI = New UIButton(Me, "RefreshText", "Refresh", "If the input file has been changed, click refresh to reload and update this row of data", "RefreshUI") With {.Description = "Refresh Input File", .ClickMethod = AddressOf RefreshClick}
        RerunUI = New UIButton(Me, "Rerun", "Re-Run", "Copy the input file from the old file into the new file, so that an analysis can be ran again.", "RerunUI") With {.Description = "Re-run the file again", .ClickMethod = AddressOf RerunClick}
        BCInputUI = New UIButton(Me, "BCInput", $"BC{Environment.NewLine}Input", "Beyond Compare of Input Files", "BCInputUI") With {.Description = "Beyond Compare of Input Files", .ClickMethod = AddressOf BCInputClick}

        BCOutputUI = New UIButton(Me, "BCOutput", $"BC{Environment.NewLine}Output", "Beyond Compare of Output Files", "BCOutputUI") With {.Description = "Beyond Compare of Output Files", .ClickMethod = AddressOf BCOutputClick}

        DraftableOutputUI = New UIButton(Me, "DraftableOutput", $"Draft{Environment.NewLine}-able", "Draftable Compare PDF Output Files", "DraftableOutputUI") With {.Description = "Draftable Comparison of Output Files", .ClickMethod = AddressOf DraftableOutputClick}
        SummaryUI = New UIButton(Me, "SummaryText", "Summary", "High level summary of some of the major differences.", "SummaryUI") With {.ClickMethod = AddressOf SummaryClick}
        Acceptable = New Units.Boolean(Me, "Ok?", "This file comparison is acceptable.", "", "Acceptable")
        Comment = ""
        CommentUI = New UIString(Me, "Comment", "Comments", "Comment to document the results for this file name.", "CommentUI")
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Builds the same descriptors as the parameterless constructor, then stores the parent and
    ''' both files and calls Refresh, which reads both files immediately.
    ''' </summary>
    Public Sub New(_Parent As Object, _OldFile As IO.FileInfo, _NewFile As IO.FileInfo)
        FileNameUI = New UIString(Me, "FileName", "File", "File name being compared", "FileNameUI")
        OldVersionUI = New UIButton(Me, "OldVersionButtonText", $"Old{Environment.NewLine}Version", "Click to copy file name to clipboard.", "OldVersionUI") With {.HeaderColor = ColorOld, .ClickMethod = AddressOf OldVersionClick, .SetToolTip = Function(x As BatchPostFileEntry) $"Click to copy file Name to clipboard: {x.OldFile?.FullName()}"}
        NewVersionUI = New UIButton(Me, "NewVersionButtonText", $"New{Environment.NewLine}Version", "Click to copy file name to clipboard.", "NewVersionUI") With {.HeaderColor = ColorNew, .ClickMethod = AddressOf NewVersionClick, .SetToolTip = Function(x As BatchPostFileEntry) $"Click to copy file Name to clipboard: {x.NewFile?.FullName()}"}
        OldInputUniquesUI = New UIButton(Me, "OldInputUniquesText", $"Old{Environment.NewLine}Input{Environment.NewLine}Uniques", "The unique input keywords that do not exist in comparision file.", "OldInputUniquesUI") With {.ClickMethod = AddressOf OldInputUniquesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldInputUniques.KeyCol.HasItems}
        OldCheckOutUniquesUI = New UIButton(Me, "OldCheckOutUniquesText", $"Old{Environment.NewLine}CheckOut{Environment.NewLine}Uniques", "The unique CheckOut keywords that do not exist in comparison file.", "OldCheckOutUniquesUI") With {.ClickMethod = AddressOf OldCheckOutUniquesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldCheckOutUniques.KeyCol.HasItems}
        OldDuplicatesUI = New UIButton(Me, "OldDuplicatesText", $"Old{Environment.NewLine}Dup", "Duplicate keywords that are found, there should be only one unique keyword in each file.  When there are duplicates it's usually indicative of a problem.", "OldDuplicatesUI") With {.ClickMethod = AddressOf OldDuplicatesClick, .HeaderColor = ColorOld, .SetEnable = Function(x As BatchPostFileEntry) x.OldDuplicates.KeyCol.HasItems}
        NewDuplicatesUI = New UIButton(Me, "NewDuplicatesText", $"New{Environment.NewLine}Dup", "Duplicate keywords that are found, there should be only one unique keyword in each file.  When there are duplicates it's usually indicative of a problem.", "NewDuplicatesUI") With {.ClickMethod = AddressOf NewDuplicatesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewDuplicates.KeyCol.HasItems}
        NewInputUniquesUI = New UIButton(Me, "NewInputUniquesText", $"New{Environment.NewLine}Input{Environment.NewLine}Uniques", "The unique input keywords that do not exist in comparision file.", "NewInputUniquesUI") With {.ClickMethod = AddressOf NewInputUniquesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewInputUniques.KeyCol.HasItems}
        NewCheckOutUniquesUI = New UIButton(Me, "NewCheckOutUniquesText", $"New{Environment.NewLine}CheckOut{Environment.NewLine}Uniques", "The unique CheckOut keywords that do not exist in comparison file.", "NewCheckOutUniquesUI") With {.ClickMethod = AddressOf NewOutputUniquesClick, .HeaderColor = ColorNew, .SetEnable = Function(x As BatchPostFileEntry) x.NewCheckOutUniques.KeyCol.HasItems}
        InputComparisonsUI = New UIButton(Me, "InputComparisonsText", $"Input{Environment.NewLine}Compare", "Comparison of all of the Inputs between the Old and New files.", "InputComparisonsUI") With {.ClickMethod = AddressOf InputComparisonsClick}
        OutputComparisonsUI = New UIButton(Me, "OutputComparisonsText", $"CheckOut{Environment.NewLine}Compare", "Comparison of all of the CheckOuts between the Old and New files.", "OutputComparisonsUI") With {.ClickMethod = AddressOf OutputComparisonsClick}
        RefreshUI = New UIButton(Me, "RefreshText", "Refresh", "If the input file has been changed, click refresh to reload and update this row of data", "RefreshUI") With {.Description = "Refresh Input File", .ClickMethod = AddressOf RefreshClick}
        RerunUI = New UIButton(Me, "Rerun", "Re-Run", "Copy the input file from the old file into the new file, so that an analysis can be ran again.", "RerunUI") With {.Description = "Re-run the file again", .ClickMethod = AddressOf RerunClick}
        BCInputUI = New UIButton(Me, "BCInput", $"BC{Environment.NewLine}Input", "Beyond Compare of Input Files", "BCInputUI") With {.Description = "Beyond Compare of Input Files", .ClickMethod = AddressOf BCInputClick}

        BCOutputUI = New UIButton(Me, "BCOutput", $"BC{Environment.NewLine}Output", "Beyond Compare of Output Files", "BCOutputUI") With {.Description = "Beyond Compare of Output Files", .ClickMethod = AddressOf BCOutputClick}

        DraftableOutputUI = New UIButton(Me, "DraftableOutput", $"Draft{Environment.NewLine}-able", "Draftable Compare PDF Output Files", "DraftableOutputUI") With {.Description = "Draftable Comparison of Output Files", .ClickMethod = AddressOf DraftableOutputClick}

        SummaryUI = New UIButton(Me, "SummaryText", "Summary", "High level summary of some of the major differences.", "SummaryUI") With {.ClickMethod = AddressOf SummaryClick}

        Acceptable = New Units.Boolean(Me, "Ok?", "This file comparison is acceptable.", "", "Acceptable")
        Comment = ""
        CommentUI = New UIString(Me, "Comment", "Comments", "Comment to document the results for this file name.", "CommentUI")

        ' Set before Refresh so that nothing validates half-built keys. Refresh clears the flag
        ' once all keys exist.
        DisableValidation = True
        Parent = _Parent
        OldFile = _OldFile
        NewFile = _NewFile
        Refresh()
    End Sub
    ''' <summary>
    ''' ReadFile fills these dictionaries and clears them first, so the same instances are reused on
    ''' every Refresh.
    ''' </summary>
    Private OldInputDictionary As New Dictionary(Of String, Object)
    Friend OldOutputDictionary As New Dictionary(Of String, Object)
    Private NewInputDictionary As New Dictionary(Of String, Object)
    Friend NewOutputDictionary As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Field initialisers run before either constructor body, so these brushes are already set when
    ''' the buttons take them as HeaderColor.
    ''' </summary>
    Public ColorOld As Windows.Media.Brush = Windows.Media.Brushes.LightSalmon
    Public ColorNew As Windows.Media.Brush = Windows.Media.Brushes.LightGoldenrodYellow
    ''' <summary>
    ''' Parses comma-separated keyword lines into input and check-out dictionaries. The first
    ''' occurrence of a keyword is kept, and every later occurrence is appended to Duplicates.
    ''' </summary>
    Private Sub ReadFile(FileName As String, InputDictionary As Dictionary(Of String, Object), OutputDictionary As Dictionary(Of String, Object), Duplicates As List(Of String))
        InputDictionary.Clear()
        OutputDictionary.Clear()
        Duplicates.Clear()

        Dim delimiters = New Char() {","c}
        Dim checkOutPrefix = "checkout|"
        Using sr As New IO.StreamReader(FileName)
            While Not sr.EndOfStream
                Dim s As String = sr.ReadLine()
                ' A split count of 2 cuts only at the first comma, so a value can itself contain
                ' commas.
                Dim pair As String() = s.Split(delimiters, 2, StringSplitOptions.None)
                If pair.Length <= 1 Then
                    ' If there aren't enough values then we'll skip this line
                    Continue While
                End If
                ' Keywords are unquoted, trimmed and lowercased; values only lose their quotes and
                ' keep any surrounding spaces. Example: the line "CheckOut|Stress", 1,2 gives the
                ' keyword checkout|stress and the value " 1,2".
                Dim Keyword As String = pair(0).Replace("""", "").Trim().ToLower()
                Dim value As Object = pair(1).Replace("""", "")

                ' The keyword is already lowercase, so a prefix in any case matches; stripping it
                ' stores the example above under stress. An input keyword and a check-out keyword
                ' with the same name are kept in separate dictionaries and never count as
                ' duplicates of each other.
                If Keyword.StartsWith(checkOutPrefix, StringComparison.OrdinalIgnoreCase) Then
                    Keyword = Keyword.Substring(checkOutPrefix.Length)
                    If OutputDictionary.ContainsKey(Keyword) Then
                        Duplicates.Add(Keyword)
                    Else
                        OutputDictionary(Keyword) = value
                    End If
                Else
                    If InputDictionary.ContainsKey(Keyword) Then
                        Duplicates.Add(Keyword)
                    Else
                        InputDictionary(Keyword) = value
                    End If
                End If
            End While
        End Using

    End Sub
    Private Function IsExcludedKeyword(Keyword As String) As Boolean
        Return Excluded.ExcludedCol.HasItems AndAlso Excluded.ExcludedCol.Any(Function(x) Keyword.Trim.ToLower.Contains(x.KeywordExcluded.Trim.ToLower))
    End Function
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' With ShowOldInputChecks on, the old duplicate and unique columns follow the old
            ' version column. Otherwise, or when BatchPost is Nothing, only the new-side columns
            ' appear, and the output comparison button also moves ahead of the compare buttons.
            If Me.BatchPost IsNot Nothing AndAlso CBool(Me.BatchPost.ShowOldInputChecks) Then
                Return {FileNameUI, OldVersionUI, OldDuplicatesUI, OldInputUniquesUI, OldCheckOutUniquesUI, NewVersionUI, NewDuplicatesUI, NewInputUniquesUI, NewCheckOutUniquesUI, InputComparisonsUI, BCInputUI, BCOutputUI, DraftableOutputUI, OutputComparisonsUI, RerunUI, RefreshUI, SummaryUI, Acceptable, CommentUI}
            Else
                Return {FileNameUI, OldVersionUI, NewVersionUI, NewDuplicatesUI, NewInputUniquesUI, NewCheckOutUniquesUI, InputComparisonsUI, OutputComparisonsUI, BCInputUI, BCOutputUI, DraftableOutputUI, RerunUI, RefreshUI, SummaryUI, Acceptable, CommentUI}
            End If
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help is built from the same UserInput list, so it follows whichever column set is
            ' active.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Batch File Comparison", "Batch File Comparison", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' The flag stays set while the body runs, so notifications raised below cannot start a
        ' nested Validate. The null-conditional checks let this run before the keys exist.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Batch Post Processing"
        ' With ?., a Nothing key yields Nothing, and Nothing > 0 does not count as True, so
        ' missing keys add no warning.
        If OldDuplicates?.KeyCol?.FailQty > 0 Then AddWarning("OldDuplicatesText", "There should not be any duplicates", Header)
        If NewDuplicates?.KeyCol?.FailQty > 0 Then AddWarning("NewDuplicatesText", "There should not be any duplicates", Header)
        If OldInputUniques?.KeyCol?.FailQty > 0 Then AddWarning("OldInputUniquesText", "These entries occur in one file but not the other.", Header)
        If NewInputUniques?.KeyCol?.FailQty > 0 Then AddWarning("NewInputUniquesText", "These entries occur in one file but not the other.", Header)
        If OldCheckOutUniques?.KeyCol?.FailQty > 0 Then AddWarning("OldCheckOutUniquesText", "These entries occur in one file but not the other.", Header)
        If NewCheckOutUniques?.KeyCol?.FailQty > 0 Then AddWarning("NewCheckOutUniquesText", "These entries occur in one file but not the other.", Header)
        If InputComparisons?.FailQty > 0 Then AddWarning("InputComparisonsText", "The comparison has failures", Header)
        If OutputComparisons?.FailQty > 0 Then AddWarning("OutputComparisonsText", "The comparison has failures", Header)
        ' A new output without a checkout|finished line is flagged on the output comparison column
        ' even when no value failed.
        If Not NewOutputDictionary.ContainsKey("finished") Then AddWarning("OutputComparisonsText", "The output file did not complete the analysis, no Finish keyword exists", Header)
        ' Marking the row acceptable wipes every warning just added, so an accepted row shows
        ' none.
        If Acceptable Then ClearErrorsAll()
        ' Notifies both the key properties and their caption properties so bound buttons reread
        ' their text. RaisePropertyChangedAll then covers everything else on the row.
        RaisePropertyChanged("OldDuplicatesText")
        RaisePropertyChanged("NewDuplicatesText")
        RaisePropertyChanged("OldInputUniques")
        RaisePropertyChanged("NewInputUniques")
        RaisePropertyChanged("OldCheckOutUniques")
        RaisePropertyChanged("NewCheckOutUniques")
        RaisePropertyChanged("InputComparisons")
        RaisePropertyChanged("OutputComparisons")
        RaisePropertyChanged("OldInputUniques")
        RaisePropertyChanged("OldInputUniquesText")
        RaisePropertyChanged("OldCheckOutUniques")
        RaisePropertyChanged("NewInputUniquesText")
        RaisePropertyChanged("NewCheckOutUniquesText")
        RaisePropertyChanged("InputComparisonsText")
        RaisePropertyChanged("OutputComparisonsText")
        RaisePropertyChanged("IsRowVisible")
        Me.RaisePropertyChangedAll()
        DisableValidation = False

    End Sub

End Class
