Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports ZalsaDex.Valretro_ApplicationInfo

''' <summary>
''' Holds application-wide metadata, license-option lookups, the startup and exit sequence,
''' file-type registry registration and a master-user gate, all shared through the single AppInfo
''' instance. AppInfo's AppPath should be set before ApplicationHelper.Startup runs, because Startup
''' creates that folder and reads the master-user file from it. Startup fixes the invariant culture,
''' loads feature flags, checks the master user, prepares the data folder, sets up licensing and
''' then blocks versions that the flags mark "False". ProdOptionID converts the active license's
''' option ID into the level and type that window titles and headers read. Exit saves settings,
''' releases licensing, stops the log and removes temporary output folders.
''' </summary>
Public Module Valretro_ApplicationInfo

    ''' <summary>
    ''' String constants only, compared with LicenseLevel in the title and header methods; "Demo"
    ''' and "None" are also the fallbacks that ProdOptionID.Level returns.
    ''' </summary>
    Public Structure LicenseLevels
        Public Const None As String = "None"
        Public Const Demo As String = "Demo"
        Public Const Standard As String = "Standard"
        Public Const Pro As String = "Pro"
        Public Const Ult As String = "Ult"
    End Structure
    Public Structure LicenseTypes
        Public Const SingleUser As String = "SingleUser"
        Public Const Network As String = "Network"
    End Structure
    Public ContinueBatchProcess As Boolean? = False
    ''' <summary>
    ''' Compared with typed input in VerifyValretroMasterPassword, with both sides lowercased so
    ''' case does not matter.
    ''' </summary>
    Private Const ValretroMasterPassword As String = "<MASTER_PASSWORD>"
    ''' <summary>
    ''' Combined with IsValretroMasterUser in ShowValretroMasterUser, so master features can be
    ''' hidden without clearing the master-user state.
    ''' </summary>
    Public ValretroMasterVisible As Boolean = True

#Region "AppInfo"

    ''' <summary>
    ''' Shared instance; ApplicationInfo's title methods read AppInfo rather than Me, so they always
    ''' use this instance's name and version.
    ''' </summary>
    Public Property AppInfo As New ApplicationInfo

    ''' <summary>
    ''' One row of the lookup table: a product option ID with the type, level and flags that it
    ''' grants.
    ''' </summary>
    Private Class ProdOptionInfo
        Property ID As Integer
        Property Type As String
        Property Level As String
        Property Historical As Boolean
        Property Monthly As Boolean
        Sub New(type As String, level As String, historical As Boolean, id As Integer, monthly As Boolean)
            Me.Type = type
            Me.Level = level
            Me.Historical = historical
            Me.ID = id
            Me.Monthly = monthly
        End Sub
    End Class

    ''' <summary>
    ''' Each property resolves the active option ID from the license on every read, so a license
    ''' change takes effect without rebuilding the table; when IDs repeat, FirstOrDefault picks the
    ''' earliest added row.
    ''' </summary>
    Public Class ProdOptionID
        Private Property IDs As New List(Of ProdOptionInfo)
        ''' <summary>
        ''' Adds one row per ID, all sharing the same attributes, e.g. AddIDs("Network", "Pro",
        ''' False, {12, 13}) adds two rows; duplicates are not rejected.
        ''' </summary>
        Public Sub AddIDs(type As String, level As String, historical As Boolean, list As IEnumerable(Of Integer), Optional monthly As Boolean = False)
            For Each id As Integer In list
                IDs.Add(New ProdOptionInfo(type, level, historical, id, monthly))
            Next
        End Sub
        Public ReadOnly Property Level As String
            Get
                ' With no matching row, the result depends on registration: registered gives
                ' "Demo", unregistered gives "None".
                Return If(IDs.FirstOrDefault(Function(x) x.ID = ActiveID)?.Level, If(IsRegistered(), "Demo", "None"))
            End Get
        End Property
        Public ReadOnly Property Type As String
            Get
                Return If(IDs.FirstOrDefault(Function(x) x.ID = ActiveID)?.Type, LicenseTypes.SingleUser)
            End Get
        End Property
        Public ReadOnly Property IsHistorical As Boolean
            Get
                ' The ?. yields Nothing when no row matches, and the outer If turns that into
                ' False; IsMonthly works the same way.
                Return If(IDs.FirstOrDefault(Function(x) x.ID = ActiveID)?.Historical, False)
            End Get
        End Property
        Public ReadOnly Property IsMonthly As Boolean
            Get
                Return If(IDs.FirstOrDefault(Function(x) x.ID = ActiveID)?.Monthly, False)
            End Get
        End Property
        Private ReadOnly Property ActiveID As Integer
            Get
                ' Read fresh from MLicense each time, not cached.
                Return MLicense?.ProductOption?.ProdOptionID
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Plain settings bag filled by the host application; CurrentVersion and CurrentVersionString
    ''' are read-only and change only through SetVersion.
    ''' </summary>
    Public Class ApplicationInfo

        Public Property AppAssembly As Reflection.Assembly       ' Used to write output back to originating file.
        Public Property DocumentVersion As Integer              ' For opening of documents. What is this file's version
        Public ReadOnly Property CurrentVersion As Integer = 0             ' Used to set App Version for Menu Reporting..
        Public ReadOnly Property CurrentVersionString As String = "" ' Used to set App Version for Menu Reporting..
        Public Property Name As String                          ' Whole App Name ie. Duct Leakage Tester
        Public Property Copyright As String
        Public Property Description As String                       ' Sometimes talks a little about app
        Public Property ShortVersion As String
        Public Property LongVersion As String
        Public Property Year As String
        Public Property Company As String
        Public Property Address As String
        Public Property DescriptionText1 As String
        Public Property DescriptionText2 As String
        Public Property DescriptionText3 As String
        Public Property DescriptionText4 As String
        Public Property DescriptionText5 As String
        Public Property WebSiteURL1 As String
        Public Property WebSiteURL2 As String
        Public Property UpdateVersionCheck As String                ' Used for version Updates..
        Public ReadOnly Property GUID As String
            Get
                ' Requires AppAssembly to be set and to carry a GuidAttribute.
                Return AppAssembly.GetCustomAttribute(Of Runtime.InteropServices.GuidAttribute).Value
            End Get
        End Property
        Public Property BuyNowLink As String                        ' WebSite for Purchase Info
        Public Property FileExtensions As Generic.IEnumerable(Of String)    ' All used file types ("DLT", "Valretro")
        Public Property AppPath As String               ' AppData location       ie. ToolFunctions.AppData
        Public ReadOnly Property AppPath(file As String) As String
            Get
                Try
                    ' Nothing returns the root folder itself; otherwise the name is joined on,
                    ' e.g. root C:\Data and "a.txt" give C:\Data\a.txt. A failure is logged with
                    ' both parts and then rethrown, so the caller still sees it.
                    Return If(file Is Nothing, _AppPath, IO.Path.Combine(_AppPath, file))
                Catch ex As Exception
                    ValretroLogAppend($"Error in AppPath(file): {_AppPath} | {file}")
                    Throw
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Default indexer, so AppInfo("a.txt") is shorthand for AppInfo.AppPath("a.txt").
        ''' </summary>
        Default Public ReadOnly Property Item(file As String) As String
            Get
                Return AppPath(file)
            End Get
        End Property
        Public Property ProductID As Integer
        Public Property ProductOptionIDs As New ProdOptionID

        Public Property ResourceManager As System.Resources.ResourceManager
        Public Property SaveAs As Action
        Public Property SaveFileNew As Action
        Public ReadOnly Property UTMTag As String
            Get
                ' Name is trimmed but otherwise inserted as is, e.g. " Tester " gives
                ' "?utm_source=Help&utm_medium=Tester".
                Return "?utm_source=Help&utm_medium=" & Trim(Name)
            End Get
        End Property
        Public Sub SetVersion(ver1 As Integer, ver2 As Integer, ver3 As Integer, ver4 As Integer)
            _CurrentVersion = (ver1 * 1000) + (ver2 * 100) + (ver3 * 10) + ver4
            _CurrentVersionString = ver1.ToString & "." & ver2.ToString & "." & ver3.ToString & "." & ver4.ToString
        End Sub
        Public Function WindowTitleVersion(title As String) As String
            Return String.Format("{0} v{1}", title, CurrentVersionString)
        End Function
        Public Function WindowTitleShort(Optional suffix As String = Nothing) As String
            Dim value = If(LicenseLevel = LicenseLevels.Demo, "**DEMO** ", "") & AppInfo.Name
            Select Case LicenseLevel
                Case "Ult" : value &= " Ult"
                Case "Pro" : value &= " Pro"
                Case "Standard" : value &= " Std"
            End Select
            If Not IsBlank(suffix) Then value &= " - " & suffix
            Return AppInfo.WindowTitleVersion(value)
        End Function
        Public Function WindowTitleLong(Optional suffix As String = Nothing) As String
            Return WindowTitleShort(suffix) & " " & CurrentFileName
        End Function
        Public Function OutputHeader() As String
            Dim Header = AppInfo.WindowTitleVersion(AppInfo.Name)
            ' The demo marker wraps both ends, so the flag shows wherever the header is cut.
            Return If(LicenseLevel = LicenseLevels.Demo, $"**DEMO** {Header} **DEMO**", Header)
        End Function
        Public Function GetExePath(fileName As String) As String
            ' Resolves beside the running executable, not under AppPath.
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
        End Function
    End Class
    Public Class ApplicationHelper
        ''' <summary>
        ''' The step order matters: flags must be loaded before the version check, and licensing
        ''' must be set up before the license details are logged at the end.
        ''' </summary>
        Public Shared Sub Startup()
            Try

                ' Set Common Culture
                Globalization.CultureInfo.CurrentCulture = Globalization.CultureInfo.InvariantCulture
                ' The current thread and the defaults for new threads are both set, so threads
                ' started later also parse and format with the invariant culture.
                Globalization.CultureInfo.CurrentUICulture = Globalization.CultureInfo.InvariantCulture
                System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
                System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.InvariantCulture
                Globalization.CultureInfo.DefaultThreadCurrentCulture = Globalization.CultureInfo.InvariantCulture
                Globalization.CultureInfo.DefaultThreadCurrentUICulture = Globalization.CultureInfo.InvariantCulture

                ' Load Feature Flags..
                FeatureFlags.LoadXML()

                ' Tooltip Settings
                ToolTipService.ShowOnDisabledProperty.OverrideMetadata(GetType(FrameworkElement), New FrameworkPropertyMetadata(True))
                ' Durations are in milliseconds (100 s shown, 1.5 s delay). Overriding metadata on
                ' FrameworkElement covers every derived control, but WPF refuses a second override
                ' for the same type, so Startup must run only once.
                ToolTipService.ShowDurationProperty.OverrideMetadata(GetType(FrameworkElement), New FrameworkPropertyMetadata(100000))
                ToolTipService.InitialShowDelayProperty.OverrideMetadata(GetType(FrameworkElement), New FrameworkPropertyMetadata(1500))

                ' Log Feature Startup
                ValretroLogStart()

                Try
                    ' Kept in its own Try so that a failing master-user check never aborts
                    ' startup.
                    GetIsValretroMasterUser()
                Catch ex As Exception
                    ' Do Nothing
                End Try
                Try
                    ' Create and set AppDataPath. Copy DocManager if Needed..
                    IO.Directory.CreateDirectory(AppInfo.AppPath)
                Catch ex As Exception
                    ' Startup continues after this error; later steps that write under AppPath may
                    ' then fail as well.
                    ValretroBox.Show($"Error In MyApplication_Startup >> Creating/Copying App data files.. {ex.Message}")
                End Try

                ' Log system Information
                Computer_Sys_Info.UpdateValretroLog()

                ' Set/Get License
                MainStartup()
                ValretroLogAppend($"Security Setup End. {Environment.NewLine}")

                ' Check for Version..
                If FeatureFlags.Value("Versions", AppInfo.CurrentVersion.ToString, "True") = "False" Then
                    ' The flag lookup defaults to "True", so versions without an entry are
                    ' allowed. For a blocked version, an update check is offered and the flag is
                    ' read again, and the application shuts down only if it is still "False".
                    ValretroBox.Show($"Version {AppInfo.CurrentVersionString} of {AppInfo.Name} is not supported. You must upgrade to a newer version to continue using application.", $"Invalid Version of {AppInfo.Name}")
                    Using applicationDownload = CheckForUpdates(True)
                        If FeatureFlags.Value("Versions", AppInfo.CurrentVersion.ToString, "True") = "False" Then
                            Application.Current.Shutdown()
                        End If
                    End Using
                End If

                ValretroLogAppend($"License Level: {LicenseLevel}")
                ValretroLogAppend($"License IsSingle: {MLicense.IsSingleUser()}")
                ValretroLogAppend($"License IsFloating: {MLicense.IsFloatingNetwork()}")
                ValretroLogAppend($"Startup Complete{Environment.NewLine}")

            Catch ex As Exception
                ' Any failure ends Startup early but does not shut the application down; the user
                ' only sees the full exception text.
                ValretroLogAppend("Error Starting Application: " & Environment.NewLine & ex.Message.ToString())
                ValretroBox.Show("Error In MyApplication_Startup >> Creating/Copying App data files.. " & ex.ToString)
            End Try
        End Sub

        Public Shared Sub [Exit]()
            ' Colours and settings are saved first; licensing is released and logging stopped
            ' before the temporary folders are deleted.
            Eyeshot3D.AppColorSave()

            ' Save NonUser Settings ...
            Settings.SaveXML()

            ' Return Security
            SecurityExit()

            ' Log Exit
            ValretroLogStop()

            ' Delete HTML Files..
            DirectoryCleanup(HTMLOutputDirectory)
            ' Removes the CEF folder under AppPath along with the HTML output folder.
            DirectoriesCleanup($"{AppInfo.AppPath}\CEF\")
        End Sub

        Private Shared Sub RegistryKeyAdd(subKey As String, value As String)
            Try
                ' The key is opened read-only only to test whether it exists; an existing
                ' association is never overwritten. Failures, such as lacking rights to
                ' ClassesRoot, are logged and swallowed.
                Using existingKey = My.Computer.Registry.ClassesRoot.OpenSubKey(subKey, False)
                    If existingKey Is Nothing Then
                        ValretroLogAppend($"Registry: Adding SubKey {subKey}")
                        Using createdKey = My.Computer.Registry.ClassesRoot.CreateSubKey(subKey)
                            createdKey.SetValue("", value, Microsoft.Win32.RegistryValueKind.String)
                        End Using
                    End If
                End Using
            Catch ex As Exception
                ValretroLogAppend($"Registry: Adding SubKey {subKey} Failed")
            End Try
        End Sub
        ''' <summary>
        ''' Async Sub, so callers cannot await it or see its errors. Each write runs on the thread
        ''' pool, one at a time. The command key is the same for every extension, so it is created
        ''' on the first pass and skipped on later ones. For path C:\App.exe the stored command is
        ''' C:\App.exe "%l" with a trailing space.
        ''' </summary>
        Public Shared Async Sub RegistryKeysAdd(path As String)
            If AppInfo.FileExtensions IsNot Nothing Then
                For Each ext In AppInfo.FileExtensions
                    Await Task.Run(Sub() RegistryKeyAdd($".{ext}", AppInfo.Name))
                    Await Task.Run(Sub() RegistryKeyAdd($"{AppInfo.Name}\shell\open\command", path & " ""%l"" "))
                Next
            End If
        End Sub


    End Class

#End Region


#Region "New Mecha Master User"
    Public Function VerifyValretroMasterPassword() As Boolean
        ' The short-circuit means the input box is shown only to a master user; everyone else gets
        ' False without a prompt.
        Return IsValretroMasterUser AndAlso InputBox("", "Password").ToLower() = ValretroMasterPassword.ToLower()
    End Function
    Public ReadOnly Property IsValretroMasterUser As Boolean = False
    ''' <summary>
    ''' The local file under AppPath is checked first, then a shared network copy. Its whole content
    ''' must equal ExpectedText exactly and case-sensitively, so a trailing newline fails. Read
    ''' errors leave the previous value unchanged, while path errors from AppPath occur before the
    ''' Try and reach the caller.
    ''' </summary>
    Public Sub GetIsValretroMasterUser(Optional ExpectedText As String = "<MASTER_USER_KEY>")
        Dim filePath = AppInfo.AppPath("Jenny.txt")
        Try
            If IO.File.Exists(filePath) Then
                _IsValretroMasterUser = IO.File.ReadAllText(filePath).Equals(ExpectedText)
            ElseIf IO.File.Exists("\\fileserver.example\Shared\Software\MasterUser\Jenny.txt") Then
                _IsValretroMasterUser = IO.File.ReadAllText("\\fileserver.example\Shared\Software\MasterUser\Jenny.txt").Equals(ExpectedText)
            Else
                _IsValretroMasterUser = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub DisableValretroMaster()
        ' Clears the state for this session only; calling GetIsValretroMasterUser again can
        ' restore it.
        _IsValretroMasterUser = False
        ValretroBox.Show("Valretro User Disabled")
    End Sub
    Public Function ShowValretroMasterUser() As Boolean
        Try
            ' Both flags must hold: a master user with ValretroMasterVisible turned off gets
            ' False.
            Return ValretroMasterVisible AndAlso IsValretroMasterUser
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Module
