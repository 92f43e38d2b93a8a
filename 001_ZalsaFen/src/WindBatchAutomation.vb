' Runs the batch tool with the *.wnd pattern on the source folder. It writes into a new folder
' under BatchMainPath, named from today's date and the short SHA of the Main branch tip in a local
' Git repository. IsBatchAutomation is set for the run and cleared afterward.
Imports ZalsaDex
Imports ZalsaDex.BatchTools
Imports LibGit2Sharp
Public Module WindBatchAutomation
    'Variables used in multiple batch functions
    Private gitShaShort As String
    Private gitShaLong As String
    Private IsBatchAutomation As Boolean = True
    Private DestinationFolder As String
    Private BatchMainPath As String = "\\fileserver.example\BatchTool\Main\ZalsaFen"
    Private SourceFolder As String = ValretroFunctions.GetSourceFolder()

    Public Sub BatchMain()

        AutomatedBatch()

    End Sub
    Public Sub AutomatedBatch()
        IsBatchAutomation = True
        'Build Folder Names
        BatchPerformAnalysis = AddressOf MainMenuGlobal.BatchPerFormAnalysisWind
        ' Must run before the folder name is built, since gitShaShort is unset until then.
        GetMainGitID()

        Dim TodaysDate = DateTime.Today.ToString("MM-dd-yyyy")
        ' The name is the MM-dd-yyyy date followed by the eight-character SHA prefix in
        ' parentheses.
        DestinationFolder = String.Format("{0}({1})", TodaysDate, gitShaShort)
        Dim fullpath As String
        fullpath = String.Format("{0}\{1}", BatchMainPath, DestinationFolder)

        BatchToolProcess("*.wnd", IsBatchAutomation, SourceFolder, fullpath)
        IsBatchAutomation = False
    End Sub
    Private Sub GetMainGitID()
        Dim FullPath As String
        FullPath = String.Format("{0}\source\repos\SoldeRex", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))

        Using Repo As New Repository(FullPath)
            gitShaLong = Repo.Branches("Main").Tip.Sha
            gitShaShort = gitShaLong.Substring(0, 8)
        End Using
    End Sub

End Module
