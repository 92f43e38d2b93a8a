' Handles the WPF application's start and exit. On startup it takes the first command-line
' argument ending in .lug or .lft as the current file, fills the shared AppInfo, runs helper
' startup, and applies default colors before loaded ones. With --batch it runs BatchMain and ends
' the process instead of continuing. The exception handler shows the error, stops logging and
' marks it handled.
Imports ZalsaDex.FileIOUpdater
Imports ZalsaDex.Valretro_ApplicationInfo
Imports ZalsaDex
Imports System.Windows
Imports System.Windows.Threading

''' <summary>
''' Interaction logic for Application.xaml
''' </summary>
Partial Public Class Application

    Private Sub Testing()
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub Application_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup


        Testing()

        ' Only the first matching argument is used, and the check ignores case; with no match
        ' CurrentFileName is left as it was.
        For Each i In e.Args
            If i.ToLower.EndsWith(".lug") OrElse i.ToLower.EndsWith(".lft") Then
                ZalsaDex.FileMgmt.CurrentFileName = i
                Exit For
            End If
        Next

        AppInfoSetup()
        ApplicationHelper.Startup()

        ' Defaults are set first, so any colors LoadColorsXML sets replace them.
        DefaultColors.EyeShotColorDefault()
        LoadColorsXML()

        ' An exact, case-sensitive match; Exit(0) skips the closing log line below.
        If e.Args.Contains("--batch") Then
            BatchMain()
            System.Environment.Exit(0)
        End If
        ValretroLogAppend("Application_Startup End", False)
    End Sub

    Private Sub AppInfoSetup()
        With AppInfo
            ' Listed without the dot, matching the startup checks.
            .FileExtensions = {"lug", "lft"}

            .ProductID = 6040

            .BuyNowLink = "https://www.vendor.example/software-pricing/#pricing|2"
            .Description = "QualaTia is an easy to use software program effective in designing and analyzing lifting lugs per ASME BTM-1 ""Design Of Below-the-Hook Lifting Devices"". The program also has the added ability to apply those lugs to a lifting system and analyze what loads would be seen by the crane, cable, and lugs. Making it an all-in-one lifting design software."
            .UpdateVersionCheck = "1.0.5.8"
            With .ProductOptionIDs

                .AddIDs("SingleUser", "Standard", True, {1134, 1156}, False)
                .AddIDs("SingleUser", "Pro", True, {1136, 1151, 1157}, False)
                .AddIDs("Network", "Standard", True, {1135, 1152}, False)
                .AddIDs("Network", "Pro", True, {1137, 1153, 1154, 1155}, False)

            End With

            .ResourceManager = My.Resources.Resources.ResourceManager
        End With

        ' Runs only after AppInfo has been filled above.
        GlobalInfo.AppInfoSetup()

        LugListUpdate()
        Settings.LoadXML()

    End Sub

    Private Sub App_DispatcherUnhandledException(sender As Object, e As DispatcherUnhandledExceptionEventArgs)
        WPFError.ShowMessage(e.Exception)
        ValretroLog.ValretroLogStop()
        ' Marking it handled keeps the dispatcher from ending the application.
        e.Handled = True
    End Sub

    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.[Exit]
        ApplicationHelper.Exit()
    End Sub

End Class
