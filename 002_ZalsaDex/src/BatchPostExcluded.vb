' Keeps a user-editable list of excluded keywords, saves it to and loads it from a text file, and
' answers whether a given keyword is on the list. BatchPostExcluded wraps a
' BatchPostExcludedEntryCol and forwards FileName, FileIO and ContainsKeyword to it, adding only a
' Reset button. The collection can seed two standard keywords, which Clear1 puts back after
' emptying it. Each BatchPostExcludedEntry revalidates whenever its keyword is set.
Imports System.IO
Imports System.Windows

<Serializable>
Public Class BatchPostExcluded
    Inherits WPFNotificationsBase
    Implements IUserInput


    Public Sub New()
        ' With no arguments the collection gets no standard keywords and the type "Excluded", so
        ' FileIO uses the file name "ExcludedExcluded.txt".
        ResetUI = New UIButton(Me, "ResetText", "Reset", "Click to reset keywords and return to the initial default excluded keywords.", "ResetUI") With {.Description = "Reset to Standard Excluded Keywords", .ClickMethod = AddressOf ResetClick, .SetEnable = Function(x As BatchPostExcluded) True}
        ExcludedCol = New BatchPostExcludedEntryCol(False, "Excluded")

        ' Defaults touches ExcludedCol, so it must run after the collection is created.
        Defaults()
    End Sub

    Public Sub New(IncludeDefaultKeywords As Boolean, ExcludedType As String)
        ResetUI = New UIButton(Me, "ResetText", "Reset", "Click to reset keywords and return to the initial default excluded keywords.", "ResetUI") With {.Description = "Reset to Standard Excluded Keywords", .ClickMethod = AddressOf ResetClick, .SetEnable = Function(x As BatchPostExcluded) True}
        ExcludedCol = New BatchPostExcludedEntryCol(IncludeDefaultKeywords, ExcludedType)

        Defaults()
    End Sub

    Private Sub Defaults()
        ExcludedCol.ShowUC = True
    End Sub

    Public Property ExcludedCol As BatchPostExcludedEntryCol

    Public Property FileName As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
            ' Copies the name down so the wrapper and the collection hold the same FileName.
            ExcludedCol.FileName = value
        End Set
    End Property
    Private _FileName As String

#Region "Reset Keywords"

    Public ReadOnly Property ResetText() As String
        Get
            Return "Click to Reset"
        End Get
    End Property

    Public Property ResetUI As UIButton
        Get
            Return _ResetUI
        End Get
        Set(value As UIButton)
            _ResetUI = value
        End Set
    End Property
    Private _ResetUI As UIButton

    Private Sub ResetClick()
        Dim result As MessageBoxResult = ValretroBox.Show("This will delete all of the keywords except the standard keywords.  Proceed?",
                            "Delete Keywords?", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")

        If result = MessageBoxResult.Yes Then
            ' Clear1 restores the standard keywords only if the collection was built with
            ' IncludeDefaultKeywords True; otherwise a reset leaves the list empty.
            ExcludedCol.Clear1()
            ' Re-runs each remaining entry's Validate after the list changes.
            ExcludedCol.Validate()
        End If

    End Sub

#End Region

#Region "Help and User Input"

    Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The Reset button is the only input this object exposes, and Help is built from it.
            Return {ResetUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Excluded Keywords", "Excluded Keywords", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#End Region

    Public Overloads Function ContainsKeyword(keyword As String, Optional looseMatch As Boolean = False) As Boolean
        ' Exact match by default; pass looseMatch True to treat any stored keyword found inside
        ' the given text as a match.
        Return ExcludedCol.ContainsKeyword(keyword, looseMatch)
    End Function

    Public Overrides Sub FileIO(ByVal readOrWrite1 As String)
        ExcludedCol.FileIO(readOrWrite1)
    End Sub

End Class

<Serializable>
Public Class BatchPostExcludedEntryCol
    Inherits WPFNotificationsCollectionBase(Of BatchPostExcludedEntry)
    Implements IUserInputs

    Public Sub New()
        ' Overrides the field's True default, and excludedType stays Nothing, so the file name
        ' becomes "Excluded.txt".
        includeDefaultKeywords = False
        Defaults()
    End Sub

    Public Sub New(_IncludeDefaults As Boolean, _ExcludedType As String)
        includeDefaultKeywords = _IncludeDefaults
        excludedType = _ExcludedType
        Defaults()
    End Sub

    Public Overloads Sub Clear1()
        Clear()
        Defaults()
    End Sub

    Private Sub Defaults()
        ' Does nothing unless the constructor asked for the standard keywords.
        If includeDefaultKeywords = False Then Exit Sub
        Me.Add(New BatchPostExcludedEntry("versionnum"))
        Me.Add(New BatchPostExcludedEntry("outputtoc"))
    End Sub

    ''' <summary>
    ''' Both constructors assign this field, so the True initializer never decides anything.
    ''' </summary>
    Private includeDefaultKeywords As Boolean = True
    Private excludedType As String
    Public Property FileName As String = ""

    Public Overrides Function Edit() As Boolean
        Return WPFUserInputDG.Edit(Me, "Excluded Keywords", 500, 450, True, False, Nothing)
    End Function

    Public Sub AddKeyword(Keyword As String)
        ' Unlike a file load, this adds the keyword even if it is already present.
        Add(New BatchPostExcludedEntry() With {.KeywordExcluded = Keyword})
    End Sub

    Public Sub RemoveKeyword(Keyword As String)
        ' Removes only the first case-insensitive match, and does nothing when there is none.
        Dim matchingEntry As BatchPostExcludedEntry = Me.FirstOrDefault(Function(excludedKeyword As BatchPostExcludedEntry) excludedKeyword.KeywordExcluded.Equals(Keyword, StringComparison.OrdinalIgnoreCase))
        If matchingEntry IsNot Nothing Then
            Remove(matchingEntry)
        End If

    End Sub

    Public Sub FileIO(ByVal readOrWrite1 As String)

        ValretroFileIO.ReadOrWrite = readOrWrite1
        Dim MySetting As New Setting("BatchTool", "NewFolder", "")
        ' The file sits beside the configured folder: a setting of "Work\Processed\" with type
        ' "Posts" gives "Work\ExcludedPosts.txt".
        Dim ExcludedPath As String = MySetting.Value.Replace("Processed\", "") & "Excluded" & excludedType & ".txt"

        If ValretroFileIO.ReadOrWrite = "READ" Then
            Dim keywordCount As Integer
            ' If the file is missing, the list keeps whatever it held, including any standard
            ' keywords.
            ReadFile(ExcludedPath, True)

            If File.Exists(ExcludedPath) Then
                LineIO("Excluded.COUNT", keywordCount, 0)
                ' Clearing before the load means the standard keywords come back only if the saved
                ' file lists them.
                Clear()

                For k As Integer = 0 To keywordCount - 1
                    Dim keyword As String = ""

                    LineIO("Excluded.KEYWORD." & k.ToString, keyword, "")

                    ' Keywords that the exact-mode check already finds are skipped, so the list
                    ' can end up with fewer entries than Excluded.COUNT.
                    If ContainsKeyword(keyword) Then
                        'duplicate
                    Else
                        Add(New BatchPostExcludedEntry(keyword))
                    End If

                Next
            End If
        Else
            ' write the data
            FileIOWriterList.Clear()

            ' Keys are numbered 0 to Count-1 from IndexOf, which matches the loop that reads them
            ' back.
            LineIO("Excluded.COUNT", Count, 0)
            For Each excl As BatchPostExcludedEntry In Me
                LineIO("Excluded.KEYWORD." & IndexOf(excl).ToString, excl.KeywordExcluded, "")
            Next

            FileIOWriter(ExcludedPath)

        End If

    End Sub

    Public Function ContainsKeyword(keyword As String, Optional LooseMatch As Boolean = False) As Boolean
        If LooseMatch Then
            ' Case-insensitive substring test on the given text: stored "toc" matches
            ' "OutputTOC_2".
            Return Me.Any(Function(excludedKeyword As BatchPostExcludedEntry) keyword.ToLower.Contains(excludedKeyword.KeywordExcluded.ToLower))
        Else
            ' Only the stored keyword is lower-cased before IsEqual compares it with the keyword
            ' as given.
            Return Me.Any(Function(excludedKeyword As BatchPostExcludedEntry) excludedKeyword.KeywordExcluded.ToLower.IsEqual(keyword))
        End If
    End Function

    Public Sub Validate()
        For Each exc In Me
            exc.Validate()
        Next
    End Sub

End Class

<Serializable>
Public Class BatchPostExcludedEntry
    Inherits WPFNotificationsBase
    Implements IUserInput

#Region "Properties"

    Public Property KeywordExcluded As String
        Get
            Return _KeywordExcluded
        End Get
        Set(value As String)
            _KeywordExcluded = value
            ' Every assignment, including the one in the constructor, triggers validation.
            Validate()
        End Set
    End Property
    Private _KeywordExcluded As String = ""

    ''' <summary>
    ''' Binds by the property name "KeywordExcluded", so renaming that property would break the
    ''' binding.
    ''' </summary>
    Public Property KeyWordExcludedUI As UIString = New UIString(Me, "KeywordExcluded", "Excluded Keyword", "Enter all keywords that you want excluded.  It is not case sensitive and if the entered keyword is contained anywhere in the keyword read from the file then it will be excluded.", "KeyWordExcludedUI")

    Public Overrides Sub Validate()
        ' The flag stops re-entry while errors are cleared and Header is set, in case those
        ' changes call back into validation.
        If DisableValidation Then Exit Sub

        DisableValidation = True
        ClearErrorsAll()
        ClearCollectionErrorsAll()

        Header = "Keyword Excluded"

        DisableValidation = False
    End Sub

#End Region

#Region "User Input"

    Public ReadOnly Property UserInput() As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {KeyWordExcludedUI}
        End Get
    End Property

    Public Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Keyword Excluded", "Keyword Excluded", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property


#End Region

#Region "Constructors"

    Public Sub New()
        DisableValidation = False
    End Sub

    Public Sub New(Keyword As String)
        KeywordExcluded = Keyword
        DisableValidation = False
    End Sub

#End Region

End Class
