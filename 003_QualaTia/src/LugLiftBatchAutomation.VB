#Region "Imports"
Imports ZalsaDex
Imports LibGit2Sharp

Imports System.IO
#End Region '    Imports

Public Module LugLiftBatchAutomation

#Region "Members"

    Private gitShaShort As String
    Private gitShaLong As String

    Private SourceFolder As String
    Private DestinationFolder As String

    Private IsBatchAutomation As Boolean = True

    Private StackSourcePath As String = ValretroFunctions.GetSourceFolder
    Private BatchMainPath As String = "\\nas.example\BatchTool\Main\QualaTia"

#End Region '    Members

    Sub BatchMain()
        AutomatedBatch()
    End Sub

    Sub AutomatedBatch()
        IsBatchAutomation = True


        'Perform Analysis Lug
        IsLiftSys = False
        BatchPerformAnalysis = AddressOf BatchPerFormAnalysisLug
        GetMainGitID()
        Dim Currentdate = Date.Today.ToString("MM-dd-yyyy")

        SourceFolder = $"{StackSourcePath}\Lug"
        DestinationFolder = $"{Currentdate}({gitShaShort})"
        ' Perform Analysis for the Lug
        Dim DestinationPath = $"{BatchMainPath}\{DestinationFolder}\Lug"

        BatchToolProcess("*.lug", IsBatchAutomation, SourceFolder, DestinationPath)

        IsLiftSys = True
        'Perform Analysis Lift
        BatchPerformAnalysis = AddressOf BatchPerFormAnalysisLift

        SourceFolder = $"{StackSourcePath}\LiftSys"
        DestinationPath = $"{BatchMainPath}\{DestinationFolder}\LiftSys"

        BatchToolProcess("*.lft", IsBatchAutomation, SourceFolder, DestinationPath)
        IsBatchAutomation = False

    End Sub

    Private Sub GetMainGitID()

        'Get the Main Repo Path for Stack & Hoist
        Dim MainRepo As String
        Dim AppDataPath As String
        AppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        MainRepo = $"{AppDataPath}\source\repos\ValretroVB"
        Using repo As New Repository(MainRepo)
            gitShaLong = repo.Branches("Main").Tip.Sha
            gitShaShort = gitShaLong.Substring(0, 8)
        End Using

    End Sub

End Module '@LugLiftBatchAutomation

Public Module LugLiftGlobal

    Sub BatchPerFormAnalysisLift(ByVal fileName1 As String)
        Try
            'Perform the Manual Calculation and Draw
            If fileName1.Length <= 0 Or fileName1.ToUpper = ".LFT" Then
                BatchTools.IsBatchProcessPassed = False
                Exit Sub
            End If

            BatchTools.IsBatchProcessPassed = True
            'In the case of the batch process, pass the file name value
            ZalsaDex.FileMgmt.CurrentFileName = fileName1
            Try
                'clear global variable before starting new analysis
                Dim output As New ClsOutput_Collection
                LiftSys.Clear()
                LiftSys.FileIOTop("READ")
                LiftSys.Calculations(output)

                LiftSys.FileIOTop("WRITE")
                BatchTools.GenerateReport(fileName1, output)
            Catch ex As Exception

            End Try

            '----------------------------

        Catch ex As Exception
            BatchTools.IsBatchProcessPassed = False
        End Try

    End Sub

    Sub BatchPerFormAnalysisLug(ByVal fileName1 As String)

        BatchTools.IsBatchProcessPassed = True

        'In case of batchprocess ,pass filename value
        ZalsaDex.FileMgmt.CurrentFileName = fileName1

        Try
            'clear global variable before starting new analysis
            Dim output As New ClsOutput_Collection

            '------Perform Analysis---------

            If Len(ZalsaDex.FileMgmt.CurrentFileName) > 0 Then
                EyeshotLug.Lug = New ClsLug
                EyeshotLug.Lug.FileIOTop("READ")
            End If

            output.Add(EyeshotLug.Lug.Calculations(0, ""))
            EyeshotLug.Lug.FileIOTop("WRITE")

            '----------------------------

            BatchTools.GenerateReport(fileName1, output)

        Catch ex As Exception
            ValretroLog.ValretroLogAppend(ex.Message.ToString, False)
            BatchTools.IsBatchProcessPassed = False
        End Try

    End Sub

End Module '@LugLiftGlobal
