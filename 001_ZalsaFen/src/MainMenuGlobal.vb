' Holds the main window's shared state and its analysis entry points. It raises update events that
' the window handles and keeps the ASCE object that every step reads and changes. PerformAnalysis
' runs a chain of checks, and each check can stop the run with a message. It then builds a
' collection from a report header plus the standard's own output and passes it to the output
' viewer. BatchPerFormAnalysisWind does the same work for a file: read, generate, write and
' report. It shows no dialogs for failures and reports success through
' BatchTools.IsBatchProcessPassed. PerformingAnalysis is true only while PerformAnalysis is
' running.
Imports System.Windows
Imports ZalsaDex

Public Module MainMenuGlobal
    Public Property DisableMainWindowUpdate As Boolean = False

    Public Event WindowUpdateNeeded()
    Public Property MainWindowMaster As MainWindow
    Public Sub MainWindowUpdate()
        ' When updates are disabled the event is dropped, not queued, so a caller that sets this
        ' flag must call again after clearing it.
        If DisableMainWindowUpdate Then Exit Sub
        RaiseEvent WindowUpdateNeeded()
    End Sub

    Public Event CCDiagramUpdateNeeded()
    Public Sub MainWindowCCDiagramUpdate()
        ' Batch runs skip the diagram event entirely.
        If BatchTools.IsBatchProcess Then Exit Sub
        RaiseEvent CCDiagramUpdateNeeded()
    End Sub

    Public Property ASCE As New ClsASCE7
    Public Sub RefreshCC()
        ' The null-conditional chain makes this do nothing if Standard or CCAnalysis is Nothing.
        ASCE?.Standard?.CCAnalysis?.RefreshCC()
    End Sub

    Public Property PerformingAnalysis As Boolean = False
    Public Sub PerformAnalysis()
        Try
            'Analysis Method
            'Leave at top
            PerformingAnalysis = True

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click", False)
            Dim window As New WPFWindAnalysisIssues
            window.LaunchForm()
            ' Cancelling the issues dialog ends the run here, and the outer Finally still resets
            ' PerformingAnalysis.
            If window.FormCancelled Then
                Exit Sub
            End If

            ' This earlier wind-speed check stops the run before any output is built, while the
            ' later check at the end only warns.
            If ASCE.Standard.V.IsZero(0.0001) Then
                ValretroBox.Show("There was no wind speed entered, and so the pressures will be zero.", Valretro_ApplicationInfo.AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            End If

            ASCE.Standard.CheckOut.Clear()

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Check Version", False)
            If ASCE.Standard.Building.BuildingType = "L Shaped" AndAlso Not Flags.Wind.LShape Then
                ValretroBox.Show("Error, an L-Shaped building is selected but this a Pro or Ultimate feature.  Must upgrade to Pro or Ultimate in order to use this option.", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            End If

            ' Without the BaseReactions flag, reactions are forced to "None" before output is
            ' generated.
            If Not Flags.Wind.BaseReactions Then ASCE.Settings.ShowReacs = "None"

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Validate C&C", False)
            ' The colon puts Exit Sub inside the same single-line If, so a zero increment shows
            ' the message and stops the run.
            If ASCE.Settings.Elevs.Elev_Inc.IsMatch(0, 0.01) Then ValretroBox.Show("Automatically Increment Elevations should be greater then zero.", Valretro_ApplicationInfo.AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel") : Exit Sub

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Generate_Output & ASCE.Standard.Generate_Output", False)
            ASCE.Standard.UseTornadoLoads = False

            ' Validation is switched off while output is generated and restored in the inner
            ' Finally, so an exception in Generate_Output still restores the previous state before
            ' the outer Catch reports it.
            Dim ValidationState = Validation.ValidationGlobal
            Validation.ValidationGlobal = False
            Dim OutputCollection As ClsOutput_Collection = Nothing
            Try
                ' The header collection goes first, so the report lists the header before the
                ' standard's results.
                OutputCollection = New ClsOutput_Collection From {Generate_Output(), ASCE.Standard.Generate_Output()}
            Finally
                Validation.ValidationGlobal = ValidationState
            End Try

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Validate Parapet", False)
            ' Output generation can set this flag, so it is cleared here to let the next run start
            ' fresh, and the built output is discarded.
            If App.IsParapetValidation Then
                ValretroBox.Show("Please check the Parapet value, the Ridge is above the top of the Parapet.", Valretro_ApplicationInfo.AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                App.IsParapetValidation = False
                Exit Sub
            End If

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Check WindSpeed", False)
            If ASCE.Standard.V.IsMatch(0, 0.01) Then
                ValretroBox.Show("There was no wind speed entered, and so the pressures will be zero.", Valretro_ApplicationInfo.AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If

            ' AndAlso short-circuits, so MethodsMWFRS is never indexed with "None". Graphics are
            ' offered only when all four conditions hold.
            Dim GraphicsYN As Boolean = Flags.Wind.MWFRSGraphics AndAlso
                                        ASCE.Settings.StrucType.In("Building") AndAlso
                                        Not ASCE.Settings.MWFRSType = "None" AndAlso
                                        Not ASCE.Standard.MethodsMWFRS(ASCE.Settings.MWFRSType).IsFailing

            ValretroLog.ValretroLogAppend("BtnPerformAnalysis.Click Output", False)
            WPFOutput.ViewAnalysis("ZalsaFen Calculations", OutputCollection, GraphicsYN, "MWFRS Graphics", Sub() ButtonMWFRS())

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        Finally
            PerformingAnalysis = False
        End Try
    End Sub

    Private Sub ButtonMWFRS()
        Dim Model3D As New WPFModel3D()
        Model3D.LaunchForm()
    End Sub

    ''' <summary>
    ''' Holds only an empty report header, which is placed ahead of the standard's output.
    ''' </summary>
    Private Function Generate_Output() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection()
        Output.AddReportHeader("")

        Return Output
    End Function

    Private ReadOnly BatchModifications As Boolean = False
    ''' <summary>
    ''' Because this flag is cleared after the first display, the modification warning appears once
    ''' per run of the program.
    ''' </summary>
    Private ShowBatchModificationWarning As Boolean = True
    Public Sub BatchPerFormAnalysisWind(fileName1 As String)
        ' A blank name fails the batch step without changing the current file name or the model.
        If fileName1.IsBlank Then
            BatchTools.IsBatchProcessPassed = False
            Exit Sub
        End If
        BatchTools.IsBatchProcessPassed = True

        FileMgmt.CurrentFileName = fileName1
        ASCE.Standard.UseTornadoLoads = False

        ASCE.Standard.CheckOut.Clear()
        ' The project is read into ASCE before generation, so the output reflects the file's
        ' contents.
        ASCE.FileIOTop("READ")

        If BatchModifications Then
            If ShowBatchModificationWarning Then ValretroBox.Show("The batch file is being modified, if this is not your intent then pull your head out and comment out the changes", "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            ShowBatchModificationWarning = False

            ' The user's choices are saved before SetStandard because the lines after it read
            ' ASCE.Standard and ASCE.Structure again and copy these values onto them.
            Dim UserCollected_Structure As IStructure = ASCE.Structure
            Dim UserCollected_MWFRSType As String = ASCE.Standard.MWFRSType
            Dim UserCollected_CCType As String = ASCE.Standard.CCAnalysis.CCType
            Dim UserCollected_CCSummary As Units.Boolean = ASCE.Standard.CCSettings.CCSummary
            Dim UserCollected_CCSummaryOH As Units.Boolean = ASCE.Standard.CCSettings.CCSummaryOH

            Dim CodeStandard As New ClsFBC_17
            ASCE.Standards.SetStandard(CodeStandard.CodeNameLong)
            ' The user's structure name is kept only if the structure changed and the new standard
            ' still offers it; otherwise StrucType stays as it was.
            ASCE.Settings.StrucType = If(
            UserCollected_Structure IsNot ASCE.Structure AndAlso
            UserCollected_Structure.In(ASCE.Standard.Structures), UserCollected_Structure.Name, ASCE.Settings.StrucType)
            ASCE.Standard.CCAnalysis.CCType = UserCollected_CCType
            ASCE.Standard.MWFRSType = "None"
            ASCE.Settings.DynType = "Rigid"
            ASCE.Standard.CCSettings.CCSummary = UserCollected_CCSummary
            ASCE.Standard.CCSettings.CCSummaryOH.Value = CBool(UserCollected_CCSummaryOH)
        End If

        AnalysisMethods.ShowGraphics = True

        Dim OutputCollection As New ClsOutput_Collection() From {Generate_Output(), ASCE.Standard.Generate_Output()}

        ' In batch mode a parapet failure is logged instead of shown, and the batch is marked
        ' failed, so the file is neither written nor reported.
        If App.IsParapetValidation Then
            App.IsParapetValidation = False
            ValretroLog.ValretroLogAppend("Please check the Parapet value, the Ridge is above the top of the Parapet", False)
            BatchTools.IsBatchProcessPassed = False
            Exit Sub
        End If

        ' The model is written back to the file before the report is generated from the collection
        ' built earlier.
        ASCE.FileIOTop("WRITE")
        BatchTools.GenerateReport(fileName1, OutputCollection)
    End Sub

End Module
