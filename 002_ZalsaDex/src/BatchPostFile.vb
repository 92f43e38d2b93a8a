' Backs a settings panel for comparing old and new result files: it holds the file entry
' collection and exposes buttons, a checkbox and two tolerances as IEntry items through UserInput.
' The four excluded-keyword lists are not stored here; each property reaches into the first file
' entry's duplicate, unique, input or output comparison object. The Excluded buttons open an edit
' dialog through ShowExcluded, and for duplicates, inputs and outputs a confirmed edit makes the
' BatchPost owner recompute that result set. Percentage and Difference keep their values on
' BatchPost, not on this object, and Validate uses DisableValidation to block re-entry.
Imports System.Xml.Serialization
Imports System.ComponentModel

<Serializable()>
Public Class BatchPostFile
    Inherits BatchPostBase
    Implements IUserInput

    ''' <summary>
    ''' Both constructors create this collection with Parent set to this panel, so it is not Nothing
    ''' after construction unless a caller later assigns Nothing through FileEntryCol.
    ''' </summary>
    Private _fileEntryCol As BatchPostFileEntryCol
    Private _ExcludedDuplicatesUI As UIButton
    Private _ExcludedUniquesUI As UIButton
    Private _ExcludedInputsUI As UIButton
    Private _ExcludedOutputsUI As UIButton
    Private _RefreshAllUI As UIButton
    Private _HidePassing As Units.Boolean
    Private _SummaryReportUI As UIButton
    ''' <summary>
    ''' These two entries carry no value of their own; the get and set delegates given in the
    ''' constructors route every read and write to BatchPost.
    ''' </summary>
    Private _Percentage As Units.Dimensionless
    Private _Difference As Units.Dimensionless
    Private _CheckOldUI As UIButton

    ''' <summary>
    ''' Assigning a new collection runs Validate so the Qty labels and the collection's own
    ''' validation follow the new entries.
    ''' </summary>
    Public Property FileEntryCol As BatchPostFileEntryCol
        Get
            Return _fileEntryCol
        End Get
        Set(ByVal value As BatchPostFileEntryCol)
            _fileEntryCol = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Builds every entry without a Parent, then applies Defaults; any owner must be assigned
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        _fileEntryCol = New BatchPostFileEntryCol With {.Parent = Me}

        ' The string arguments repeat member names of this class, such as ExcludedDuplicatesText
        ' and ExcludedDuplicatesUI, so keep them in step with those properties when renaming.
        ExcludedDuplicatesUI = New UIButton(Me, "ExcludedDuplicatesText", "Excluded Duplicates", "Excluded Duplicates", "ExcludedDuplicatesUI") With {.Description = "Excluded Duplicate Keys", .ClickMethod = AddressOf ExcludedDuplicatesClick}
        ExcludedUniquesUI = New UIButton(Me, "ExcludedUniquesText", "Excluded Uniques", "Excluded Uniques", "ExcludedUniquesUI") With {.Description = "Excluded Unique Keys", .ClickMethod = AddressOf ExcludedUniquesClick}
        ExcludedInputsUI = New UIButton(Me, "ExcludedInputsText", "Excluded Inputs", "Excluded Inputs", "ExcludedInputsUI") With {.Description = "Excluded Input Comparison Keywords", .ClickMethod = AddressOf ExcludedInputsClick}
        ExcludedOutputsUI = New UIButton(Me, "ExcludedOutputsText", "Excluded Outputs", "Excluded Outputs", "ExcludedOutputsUI") With {.Description = "Excluded Output Comparison Keywords", .ClickMethod = AddressOf ExcludedOutputsClick}
        RefreshAllUI = New UIButton(Me, "RefreshAllText", "Refresh All", "Refresh all of the files and update data.", "RefreshAllUI") With {.Description = "Refresh All", .ClickMethod = AddressOf RefreshAllClick}
        HidePassing = New Units.Boolean(Me, "HidePass", "Hide Passing Rows", "Check to hide all rows that are passing", "HidePassing")
        SummaryReportUI = New UIButton(Me, "SummaryReportText", "Summary", "Generate a Summary Report of all Output failures", "SummaryReportUI") With {.Description = "Generate Summary Report", .ClickMethod = AddressOf SummaryReportClick}

        ' With no BatchPost the getter reports 0 and the setter drops the value. Otherwise a
        ' change runs both RefreshInputs and RefreshOutputs, since the tolerance applies to both
        ' comparisons. For example, entering 0.1 stores 0.1 in BatchPost.Percentage and then
        ' recomputes both result sets.
        Percentage = New Units.Dimensionless(Me, "Percentage", "New values must be within this % of Old", "Specify the percentage variance that is permissible when comparing the new to old files.  If 0% is entered then the values must match exactly, and with floating point values this is not likely.  Recommend using at least a nominal 0.1% value to filter out the noise.", PublicConst.Sign.UnSigned, "Percentage") With {
            .BaseOverrideGet = Function(x As BatchPostFile) If(x.BatchPost?.Percentage, 0),
            .BaseOverrideSet = Sub(x As BatchPostFile, value As Double)
                                   If x.BatchPost IsNot Nothing Then
                                       x.BatchPost.Percentage = value
                                       x.BatchPost.RefreshInputs()
                                       x.BatchPost.RefreshOutputs()
                                   End If
                               End Sub}
        ' Follows the same routing as Percentage. A value set with no BatchPost present is lost,
        ' and the getter then reads 0.
        Difference = New Units.Dimensionless(Me, "Difference", "", "Specify the minimum difference between the old and new values. This is used for cases where we have two tiny values but they create percentage that is bigger than our threshold, but the number is still meaningless", PublicConst.Sign.UnSigned, "Difference") With {
            .BaseOverrideGet = Function(x As BatchPostFile) If(x.BatchPost?.Difference, 0),
            .BaseOverrideSet = Sub(x As BatchPostFile, value As Double)
                                   If x.BatchPost IsNot Nothing Then
                                       x.BatchPost.Difference = value
                                       x.BatchPost.RefreshInputs()
                                       x.BatchPost.RefreshOutputs()
                                   End If
                               End Sub}
        ' The click handler is CheckOldClick, which takes the version from the first file entry.
        CheckOldUI = New UIButton(Me, "CheckOldText", "Launch", "If you have the Old application installed then it will launch that version of the application. For example, if the old version is ValretroStack v5755 then it will search to see if 'C:\Program Files\ValretroStack_v5755.exe' exists, and if it does exist then it will be launches.  If it does not exist, then the download link will be sent to the browser so that you can install and run it.  When you install this version, you should install it in the following direction: C:\Program Files\{App Name}_vXXXX.", "CheckOldUI") With {.Description = "Launch Old Application", .ClickMethod = AddressOf CheckOldClick}

        ' Runs last, after every entry exists, so Validate can later reach the collection and the
        ' text properties.
        Defaults()
    End Sub
    ''' <summary>
    ''' Builds the same entries as the parameterless constructor, then swaps in the supplied
    ''' collection and attaches it to this panel.
    ''' </summary>
    Public Sub New(ByVal _Parent As Object, ByVal newFileEntryCol As BatchPostFileEntryCol)
        _fileEntryCol = New BatchPostFileEntryCol With {.Parent = Me}

        ExcludedDuplicatesUI = New UIButton(Me, "ExcludedDuplicatesText", "Excluded Duplicates", "Excluded Duplicates", "ExcludedDuplicatesUI") With {.Description = "Excluded Duplicate Keys", .ClickMethod = AddressOf ExcludedDuplicatesClick}
        ExcludedUniquesUI = New UIButton(Me, "ExcludedUniquesText", "Excluded Uniques", "Excluded Uniques", "ExcludedUniquesUI") With {.Description = "Excluded Unique Keys", .ClickMethod = AddressOf ExcludedUniquesClick}
        ExcludedInputsUI = New UIButton(Me, "ExcludedInputsText", "Excluded Inputs", "Excluded Inputs", "ExcludedInputsUI") With {.Description = "Excluded Input Comparison Keywords", .ClickMethod = AddressOf ExcludedInputsClick}
        ExcludedOutputsUI = New UIButton(Me, "ExcludedOutputsText", "Excluded Outputs", "Excluded Outputs", "ExcludedOutputsUI") With {.Description = "Excluded Output Comparison Keywords", .ClickMethod = AddressOf ExcludedOutputsClick}
        RefreshAllUI = New UIButton(Me, "RefreshAllText", "Refresh All", "Refresh all of the files and update data.", "RefreshAllUI") With {.Description = "Refresh All", .ClickMethod = AddressOf RefreshAllClick}
        HidePassing = New Units.Boolean(Me, "HidePass", "Hide Passing Rows", "Check to hide all rows that are passing", "HidePassing")
        SummaryReportUI = New UIButton(Me, "SummaryReportText", "Summary", "Generate a Summary Report of all Output failures", "SummaryReportUI") With {.Description = "Generate Summary Report", .ClickMethod = AddressOf SummaryReportClick}

        Percentage = New Units.Dimensionless(Me, "Percentage", "New values must be within this % of Old", "Specify the percentage variance that is permissible when comparing the new to old files.  If 0% is entered then the values must match exactly, and with floating point values this is not likely.  Recommend using at least a nominal 0.1% value to filter out the noise.", PublicConst.Sign.UnSigned, "Percentage") With {
            .BaseOverrideGet = Function(x As BatchPostFile) If(x.BatchPost?.Percentage, 0),
            .BaseOverrideSet = Sub(x As BatchPostFile, value As Double)
                                   If x.BatchPost IsNot Nothing Then
                                       x.BatchPost.Percentage = value
                                       x.BatchPost.RefreshInputs()
                                       x.BatchPost.RefreshOutputs()
                                   End If
                               End Sub}
        Difference = New Units.Dimensionless(Me, "Difference", "", "Specify the minimum difference between the old and new values. This is used for cases where we have two tiny values but they create percentage that is bigger than our threshold, but the number is still meaningless", PublicConst.Sign.UnSigned, "Difference") With {
            .BaseOverrideGet = Function(x As BatchPostFile) If(x.BatchPost?.Difference, 0),
            .BaseOverrideSet = Sub(x As BatchPostFile, value As Double)
                                   If x.BatchPost IsNot Nothing Then
                                       x.BatchPost.Difference = value
                                       x.BatchPost.RefreshInputs()
                                       x.BatchPost.RefreshOutputs()
                                   End If
                               End Sub}
        CheckOldUI = New UIButton(Me, "CheckOldText", "Launch", "If you have the Old application installed then it will launch that version of the application. For example, if the old version is ValretroStack v5755 then it will search to see if 'C:\Program Files\ValretroStack_v5755.exe' exists, and if it does exist then it will be launches.  If it does not exist, then the download link will be sent to the browser so that you can install and run it.  When you install this version, you should install it in the following direction: C:\Program Files\{App Name}_vXXXX.", "CheckOldUI") With {.Description = "Launch Old Application", .ClickMethod = AddressOf CheckOldClick}

        Parent = _Parent
        ' This replaces the empty collection made above. Its Parent is set to this panel here.
        newFileEntryCol.Parent = Me
        ' Going through the property rather than the field runs Validate, unless DisableValidation
        ' is already set at this point.
        Me.FileEntryCol = newFileEntryCol

        Defaults()
    End Sub
    ''' <summary>
    ''' Turning DisableValidation off here lets every later property set and confirmed dialog run
    ''' Validate.
    ''' </summary>
    Private Sub Defaults()
        FileEntryCol.ShowUC = True
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' This returns True only when the list has at least one row and the dialog is confirmed. An
    ''' empty or missing list opens no dialog. Callers recompute only on True.
    ''' </summary>
    Private Function ShowExcluded(ByVal userInputClass As IUserInput, ByVal userInputDGClass As IUserInputs, ByVal windowTitle As String) As Boolean
        ' AndAlso short-circuits, so a Nothing collection is never asked for Count.
        If userInputDGClass IsNot Nothing AndAlso userInputDGClass.Count > 0 Then
            ' Opens a 500 by 450 dialog that edits the rows of the given collection in place.
            If WPFUserInputAndDG.Edit(userInputClass, userInputDGClass, windowTitle, 500, 450, True, "Parameters", "Description", "Value", "Units", True, True, True, True) Then
                Validate()
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' All four excluded lists come from FileEntryCol(0) only. With an empty collection the getter
    ''' returns Nothing, which makes the label blank and makes the click open no dialog.
    ''' </summary>
    Public Property ExcludedDuplicates As BatchPostExcluded
        Get
            If FileEntryCol.HasItems Then Return FileEntryCol(0)?.NewDuplicates?.Excluded
            Return Nothing
        End Get
        Set(ByVal value As BatchPostExcluded)
            ' A Nothing value is ignored, but Validate still runs.
            If value IsNot Nothing Then FileEntryCol(0).NewDuplicates.Excluded = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ExcludedDuplicatesText As String
        Get
            ' Example: three excluded keys give the label "Qty = 3". A missing list gives an empty
            ' label.
            If ExcludedDuplicates IsNot Nothing Then Return "Qty = " & ExcludedDuplicates.ExcludedCol.Count.ToString
            Return ""
        End Get
    End Property
    Public Property ExcludedDuplicatesUI As UIButton
        Get
            Return _ExcludedDuplicatesUI
        End Get
        Set(ByVal value As UIButton)
            _ExcludedDuplicatesUI = value
        End Set
    End Property
    Private Sub ExcludedDuplicatesClick()

        ' On confirmation only duplicates are recomputed; if BatchPost is Nothing the refresh is
        ' skipped.
        If ShowExcluded(ExcludedDuplicates, ExcludedDuplicates?.ExcludedCol, "Excluded Keywords for Input Duplicates") Then BatchPost?.RefreshDuplicates()

    End Sub
    Public Property ExcludedUniques As BatchPostExcluded
        Get
            If FileEntryCol.HasItems Then Return FileEntryCol(0)?.NewInputUniques?.Excluded
            Return Nothing
        End Get
        Set(ByVal value As BatchPostExcluded)
            If value IsNot Nothing Then FileEntryCol(0).NewInputUniques.Excluded = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ExcludedUniquesText As String
        Get
            ' When ExcludedUniques is Nothing the null-conditional chain yields Nothing, which
            ' concatenates as an empty string, so the label reads "Qty = " with no number.
            Return "Qty = " & ExcludedUniques?.ExcludedCol.Count.ToString
        End Get
    End Property
    Public Property ExcludedUniquesUI As UIButton
        Get
            Return _ExcludedUniquesUI
        End Get
        Set(ByVal value As UIButton)
            _ExcludedUniquesUI = value
        End Set
    End Property
    Private Sub ExcludedUniquesClick()

        ShowExcluded(ExcludedUniques, ExcludedUniques?.ExcludedCol, "Excluded Keywords for Input Uniques")

    End Sub
    Public Property ExcludedInputs As BatchPostExcluded
        Get
            If FileEntryCol.HasItems Then Return FileEntryCol(0)?.InputComparisons?.Excluded
            Return Nothing
        End Get
        Set(ByVal value As BatchPostExcluded)
            ' Unlike the duplicate and unique setters, this assigns even a Nothing value; it
            ' checks only that the first entry and its input comparison exist.
            If FileEntryCol(0)?.InputComparisons IsNot Nothing Then FileEntryCol(0).InputComparisons.Excluded = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ExcludedInputsText As String
        Get
            If ExcludedInputs IsNot Nothing Then Return "Qty = " & ExcludedInputs.ExcludedCol.Count.ToString
            Return ""
        End Get
    End Property
    Public Property ExcludedInputsUI As UIButton
        Get
            Return _ExcludedInputsUI
        End Get
        Set(ByVal value As UIButton)
            _ExcludedInputsUI = value
        End Set
    End Property
    Private Sub ExcludedInputsClick()

        ' A confirmed edit recomputes only the input comparisons.
        If ShowExcluded(ExcludedInputs, ExcludedInputs?.ExcludedCol, "Excluded Keywords for Input Value Comparisons") Then BatchPost?.RefreshInputs()

    End Sub
    Public Property ExcludedOutputs As BatchPostExcluded
        Get
            If FileEntryCol.HasItems Then Return FileEntryCol(0)?.OutputComparisons?.Excluded
            Return Nothing
        End Get
        Set(ByVal value As BatchPostExcluded)
            ' Mirrors the ExcludedInputs setter, applied to the output comparison object.
            If FileEntryCol(0)?.OutputComparisons IsNot Nothing Then FileEntryCol(0).OutputComparisons.Excluded = value
            Validate()
        End Set
    End Property
    Public ReadOnly Property ExcludedOutputsText As String
        Get
            If ExcludedOutputs IsNot Nothing Then Return "Qty = " & ExcludedOutputs.ExcludedCol.Count.ToString
            Return ""
        End Get
    End Property
    Public Property ExcludedOutputsUI As UIButton
        Get
            Return _ExcludedOutputsUI
        End Get
        Set(ByVal value As UIButton)
            _ExcludedOutputsUI = value
        End Set
    End Property
    Private Sub ExcludedOutputsClick()

        ' A confirmed edit recomputes only the output comparisons.
        If ShowExcluded(ExcludedOutputs, ExcludedOutputs?.ExcludedCol, "Excluded Keywords for Input Value Comparisons") Then BatchPost?.RefreshOutputs()

    End Sub
    Public ReadOnly Property RefreshAllText As String
        Get
            Return "Refresh"
        End Get
    End Property
    Public Property RefreshAllUI As UIButton
        Get
            Return _RefreshAllUI
        End Get
        Set(ByVal value As UIButton)
            _RefreshAllUI = value
        End Set
    End Property
    ''' <summary>
    ''' The files are read again first, so that RefreshAll works on their current contents. The
    ''' message box appears even when BatchPost is Nothing.
    ''' </summary>
    Private Sub RefreshAllClick()
        FileEntryCol.FileIO("READ")
        BatchPost?.RefreshAll()
        ValretroBox.Show("All files have been refreshed!", "Complete!", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
    End Sub
    Public Property HidePassing As Units.Boolean
        Get
            Return _HidePassing
        End Get
        Set(ByVal value As Units.Boolean)
            _HidePassing = value
        End Set
    End Property
    Public ReadOnly Property SummaryReportText As String
        Get
            Return "Generate Summary"
        End Get
    End Property
    Public Property SummaryReportUI As UIButton
        Get
            Return _SummaryReportUI
        End Get
        Set(ByVal value As UIButton)
            _SummaryReportUI = value
        End Set
    End Property
    Private Sub SummaryReportClick()
        ' Only entries with at least one output failure add a bold header and a failure table. If
        ' none fail, an empty collection still goes to the viewer.
        Dim output As New ClsOutput_Collection

        ' Iterates the file collection reached through BatchPost, not this panel's own
        ' FileEntryCol field.
        For Each bpfe As BatchPostFileEntry In BatchPost.Files.FileEntryCol
            If bpfe.OutputComparisons.FailQty > 0 Then
                output.AddHdr(0, bpfe.FileName, bpfe.FileName, "", "NEUTRAL", System.Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                ' The table is added at level 1, under the level 0 header that names the same
                ' file.
                output.Add(bpfe.OutputComparisons.KeyCol.TableOutput(1, $"Output Comparisons: {bpfe.FileName}"))
            End If
        Next

        WPFOutput.ViewRevisions(output)

    End Sub
    Public Property Percentage As Units.Dimensionless
        Get
            Return _Percentage
        End Get
        Set(ByVal value As Units.Dimensionless)
            _Percentage = value
        End Set
    End Property
    Public Property Difference As Units.Dimensionless
        Get
            Return _Difference
        End Get
        Set(ByVal value As Units.Dimensionless)
            _Difference = value
        End Set
    End Property
    Public ReadOnly Property CheckOldText As String
        Get
            Return "Launch"
        End Get
    End Property
    Public Property CheckOldUI As UIButton
        Get
            Return _CheckOldUI
        End Get
        Set(ByVal value As UIButton)
            _CheckOldUI = value
        End Set
    End Property
    Private Sub CheckOldClick()
        ' The version of the first file entry decides which application is launched or downloaded.
        Dim oldVersion As String = FileEntryCol(0).OldVersionNumber
        ' The folder name is the application name, an underscore, then the version. For example, a
        ' name of App and a version of v100 give a folder named App_v100, from which App.exe is
        ' started.
        Dim oldFolder As String = $"C:\Program Files\{Valretro_ApplicationInfo.AppInfo.Name}_{oldVersion}"
        ' DirectoryExists is called on the String as an extension method; when it returns False,
        ' the download branch runs instead.
        If oldFolder.DirectoryExists Then
            'It exists, so launch it.
            Process.Start($"{oldFolder}\{Valretro_ApplicationInfo.AppInfo.Name}.exe")
            ValretroBox.Show($"Launching {Valretro_ApplicationInfo.AppInfo.Name} {oldVersion}", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        Else
            'Download the file then.
            Process.Start($"https://downloads.example/downloads/software/{Valretro_ApplicationInfo.AppInfo.Name}install_{oldVersion}.exe")
            ValretroBox.Show($"Downloading {Valretro_ApplicationInfo.AppInfo.Name} {oldVersion}, check browser.", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
    End Sub
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' This array is the set of entries the panel offers, and Help below documents the same
            ' entries in the same order.
            Return {ExcludedDuplicatesUI, ExcludedUniquesUI, ExcludedInputsUI, ExcludedOutputsUI, Percentage, Difference, RefreshAllUI, SummaryReportUI, HidePassing, CheckOldUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Builds the standard help page from the same entries, under the title "Excluded
            ' Keywords".
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Excluded Keywords", "Excluded Keywords", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ' The flag makes any nested call that these steps trigger return at once, and it is
        ' cleared only at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ' Only the four Qty labels are raised; the other label properties return constant text.
        RaisePropertyChanged("ExcludedDuplicatesText")
        RaisePropertyChanged("ExcludedUniquesText")
        RaisePropertyChanged("ExcludedInputsText")
        RaisePropertyChanged("ExcludedOutputsText")

        ' Runs after the notifications, while the flag is still set, so any call back into this
        ' method returns immediately.
        FileEntryCol.Validate()

        DisableValidation = False
    End Sub
    Public Overrides Sub FileIO(ByVal ReadOrWrite As String)
        ' Reading and writing are passed to the file entry collection with the same mode string,
        ' for example "READ" as used by RefreshAllClick.
        FileEntryCol.FileIO(ReadOrWrite)
    End Sub
End Class
