' Application startup and shutdown. On startup it starts a shared stopwatch, fills the shared
' application info with metadata and licensing option IDs, runs the shared helper startup, and
' loads colour defaults and then colours from XML. If the `--batch` argument is present, it runs
' batch processing and ends the process. On exit it posts counter data for users who are not
' master users, then runs the helper exit.
Imports System.Windows
Imports ZalsaDex
Imports ZalsaDex.Valretro_ApplicationInfo
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.ValretroLog
Imports ZalsaDex.WPFError

Class Application

    Private Sub Testing()
    End Sub

    Private Sub Application_Startup(sender As Object, e As System.Windows.StartupEventArgs) Handles Me.Startup
        Testing()

        ' SWP must hold a Stopwatch or this cast throws; starting it first means it is running
        ' before any other startup step.
        DirectCast(SWP, Stopwatch).Start()
        AppInfoSetup()

        Valretro_ApplicationInfo.ApplicationHelper.Startup()

        EyeShotColorDefault()

        Eyeshot3D.LoadColorsXML()

        ' The match is exact and case-sensitive against each argument. Environment.Exit(0) ends
        ' the process at once, so the startup log line below is never written in batch mode.
        If e.Args.Contains("--batch") Then
            BatchMain()
            Environment.Exit(0)
        End If

        ValretroLogAppend("Application_Startup End", False)

    End Sub

    Private Sub AppInfoSetup()

        AppInfo.FileExtensions = {"wnd"}
        AppInfo.ProductID = 5512

        AppInfo.BuyNowLink = "https://www.vendor.example/software-pricing/#pricing|1"

        AppInfo.Description = "ZalsaFen is a cost effective program used by engineers and designers to perform wind calculations per ASCE 7-05, 7-10, and 7-16, as well as the Florida Building Code. The program is simple to use and offers a professional looking output with all necessary wind calculations. The user also has a great deal of control at their fingertips to customize their output to suit their needs."


        AppInfo.UpdateVersionCheck = "2.4.7.7"


        ' One kind/tier pair can appear in several calls with different flag pairs; for example,
        ' SingleUser/Standard is registered with True/False, False/False and False/True.
        With AppInfo.ProductOptionIDs

            'Single User Regular
            .AddIDs("SingleUser", "Standard", True, {1083, 1106, 1110, 1114}, False)
            .AddIDs("SingleUser", "Pro", True, {1084, 1108, 1118, 1111, 1116}, False)


            'Network Regular
            .AddIDs("Network", "Standard", True, {1086, 1107, 1115, 1119}, False)
            .AddIDs("Network", "Pro", True, {1085, 1109, 1117, 1120, 1121, 1122}, False)

            'Single User Maint
            .AddIDs("SingleUser", "Standard", False, {1170, 1190}, False)
            .AddIDs("SingleUser", "Pro", False, {1171, 1195}, False)
            .AddIDs("SingleUser", "Ult", False, {1176, 1194, 1197, 1205, 1206}, False)


            .AddIDs("Network", "Standard", False, {1172, 1193}, False)
            .AddIDs("Network", "Pro", False, {1173, 1192}, False)
            .AddIDs("Network", "Ult", False, {1177, 1191, 1196, 1207, 1208, 1209, 1210, 1211}, False)


            'Single User Regular
            .AddIDs("SingleUser", "Standard", False, {1166}, True)
            .AddIDs("SingleUser", "Pro", False, {1168}, True)
            .AddIDs("SingleUser", "Ult", False, {1174}, True)


            'Network Regular
            .AddIDs("Network", "Standard", False, {1167}, True)
            .AddIDs("Network", "Pro", False, {1169}, True)
            .AddIDs("Network", "Ult", False, {1175}, True)


            '=1199 for Ult Single User Maint/Support SKU

            .AddIDs("SingleUser", "Ult", False, {1199}, False)

        End With


        AppInfo.ResourceManager = My.Resources.Resources.ResourceManager

        ' This runs after the AppInfo fields above are set, and before settings are loaded from
        ' XML.
        GlobalInfo.AppInfoSetup()
        FileIOUpdater.WindListUpdate()

        Settings.LoadXML()
        ' The lambda reads ASCE each time it is called, so it reports the current value; the
        ' null-conditional gives Nothing instead of throwing while ASCE is unset.
        RefEntry.GetCurrent =
            Function()
                Return ASCE?.StandardName
            End Function

    End Sub

    Private Sub App_DispatcherUnhandledException(sender As Object, e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs)
        Dim excep As Exception = e.Exception
        ShowMessage(excep)
        ValretroLogStop()
        ' Marking the exception handled stops the dispatcher from ending the application after the
        ' message is shown and the log is stopped.
        e.Handled = True
    End Sub

    Private Sub Application_Exit(sender As Object, e As ExitEventArgs) Handles Me.Exit
        If Not IsValretroMasterUser Then
            Dim CD As New ClsCountPostData
            CD.CounterPostData()
        End If

        ' This runs for every user, whether or not counter data was posted.
        ApplicationHelper.Exit()
    End Sub 'Exit

End Class
