Imports com.softwarekey.Client.Licensing

''' <summary>
''' The licence gate the programs call. MainStartup loads the licence (UnmanagedLicense makes a trial
''' when there is none), opens a network seat for a floating licence and sets LicenseLevel. The level
''' comes from the licence's product option only while that licence is in force (valid, or holding a
''' network seat); otherwise a registered copy runs as Demo and an unregistered one is None, which
''' opens the License Manager; a copy still at None after it ends. Flags follow LicenseLevel.
''' </summary>
Public Module SecurityLibrary

    Public Event SecurityStatusChanged()

    Public Property MLicense As UnmanagedLicense.UnmanagedLicense
    Public Property MWebServiceHelper As UnmanagedLicense.WebServiceHelper
    Public ReadOnly Property VMValidation As New VirtualMachineValidation

    Private _NetworkSession As NetworkSessionHelper
    ''' <summary>
    ''' Made on first use: at start for a floating licence, or when one is activated in WPFLicense.
    ''' </summary>
    Public ReadOnly Property NetworkSession As NetworkSessionHelper
        Get
            If _NetworkSession Is Nothing Then _NetworkSession = New NetworkSessionHelper
            Return _NetworkSession
        End Get
    End Property

    Private _LicenseLevel As String = LicenseLevels.None
    ''' <summary>
    ''' None, Demo, Standard, Pro or Ult. Setting it also sets the Flags and raises SecurityStatusChanged.
    ''' </summary>
    Public Property LicenseLevel As String
        Get
            Return _LicenseLevel
        End Get
        Set(value As String)
            _LicenseLevel = value
            SetFlags(value)
            RaiseEvent SecurityStatusChanged()
        End Set
    End Property

    ''' <summary>
    ''' Features by level. Demo has the Pro features (the code gives Demo the FBC standards, guy wires
    ''' and lifting systems), with its own Demo limits; None has none.
    ''' </summary>
    Private Sub SetFlags(level As String)
        Dim Std, Pro, Ult As Boolean
        Select Case level
            Case LicenseLevels.Ult : Std = True : Pro = True : Ult = True
            Case LicenseLevels.Pro, LicenseLevels.Demo : Std = True : Pro = True
            Case LicenseLevels.Standard : Std = True
        End Select
        Flags.Wind.A705 = Std
        Flags.Wind.A710 = Std
        Flags.Wind.A716 = Std
        Flags.Wind.A722 = Std
        Flags.Wind.FBC17 = Pro
        Flags.Wind.FBC20 = Pro
        Flags.Wind.FBC23 = Pro
        Flags.Wind.LShape = Pro
        Flags.Wind.BaseReactions = Pro
        Flags.Wind.MWFRSGraphics = Pro
        Flags.Wind.Tornado = Ult
        Flags.Wind.CustomRoof = Ult
        Flags.Wind.CCGraphics = Ult
        Flags.Wind.CCZoneValidation = Ult
        Flags.Stack.NozzleLocalStress = Pro
        Flags.Stack.VortexOverrideDiameter = Pro
        Flags.Stack.StackLiners = Pro
        Flags.Stack.Springs = Ult
        Flags.Stack.GuideWGap = Ult
        Flags.Stack.GuideWDisplacement = Ult
    End Sub

    Public Sub MainStartup()
        MWebServiceHelper = New UnmanagedLicense.WebServiceHelper
        MLicense = New UnmanagedLicense.UnmanagedLicense
        If MLicense.LoadFile() AndAlso MLicense.IsFloatingNetwork() Then
            NetworkSession.Load()
        Else
            SetupModules()
        End If
        If LicenseLevel = LicenseLevels.None Then OpenLicenseManager()
    End Sub

    ''' <summary>
    ''' Apart from MainStartup so that the licence steps before it name no window. At start the dialog
    ''' is the program's only window: the program is kept alive while it is open, and the window the
    ''' program opens after start still ends it when that closes. The level is then set again, and at
    ''' None the program ends here, with no main window: a Shutdown inside the start (as closing the
    ''' dialog at None calls) still lets WPF build the StartupUri window, and the mode cannot be set
    ''' once it is shutting down. Reached again from WPFLicense.New through MainStartup, while a
    ''' License Manager is open, it does nothing.
    ''' </summary>
    Private Sub OpenLicenseManager()
        If Application.Current.Windows.OfType(Of WPFLicense).Any() Then Exit Sub
        Dim Mode As ShutdownMode = Application.Current.ShutdownMode
        Application.Current.ShutdownMode = ShutdownMode.OnExplicitShutdown
        WPFLicense.Edit()
        SetupModules()
        If LicenseLevel = LicenseLevels.None Then Environment.Exit(0)
        Application.Current.ShutdownMode = Mode
    End Sub

    ''' <summary>
    ''' Sets LicenseLevel from the licence in force: a licence ID, and for a floating licence a
    ''' network seat, otherwise a valid licence.
    ''' </summary>
    Public Sub SetupModules()
        If MLicense IsNot Nothing AndAlso MLicense.LicenseID > 0 AndAlso
           If(MLicense.IsFloatingNetwork(), _NetworkSession?.Certificate IsNot Nothing, MLicense.IsValid()) Then
            LicenseLevel = AppInfo.ProductOptionIDs.Level
        Else
            LicenseLevel = If(IsRegistered(), LicenseLevels.Demo, LicenseLevels.None)
        End If
    End Sub

    Private ReadOnly Registered As New Setting(SettingsCategory.LicenseInformation, "Registered", "False")

    ''' <summary>
    ''' True once the user has entered the demo password or a licence has been activated.
    ''' </summary>
    Public Function IsRegistered() As Boolean
        Return Registered.Value = "True"
    End Function

    Public Sub RegisterInfoSave()
        Registered.Value = "True"
        If LicenseLevel = LicenseLevels.None Then LicenseLevel = LicenseLevels.Demo
    End Sub

    ''' <summary>
    ''' Gives back a floating seat that is not checked out.
    ''' </summary>
    Public Sub SecurityExit()
        _NetworkSession?.[End]()
    End Sub

    Public Sub ExitApplication()
        Application.Current.Shutdown()
    End Sub

    ''' <summary>
    ''' One digit for the usage counts: 1 single user, 2 floating network.
    ''' </summary>
    Public ReadOnly Property LicType As String
        Get
            Return If(MLicense IsNot Nothing AndAlso MLicense.IsFloatingNetwork(), "2", "1")
        End Get
    End Property

    ' The usage reports are written to the log; nothing is sent anywhere. Unused closing counts are Nothing.
    Public Sub PostSessionData(action As String, detail As String)
        ValretroLogAppend($"Usage (session): {action} {detail}")
    End Sub

    Public Sub PostSingleData(action As String)
        ValretroLogAppend($"Usage: {action}")
    End Sub

    Public Sub PostClosingDataToSolo(count1 As Integer?, count2 As Integer?, count3 As Integer?, count4 As Integer?, count5 As Integer?)
        ValretroLogAppend($"Usage (closing): {count1} {count2} {count3} {count4} {count5}")
    End Sub

    ''' <summary>
    ''' Reads the latest version number published beside the installer and, when it is newer, offers
    ''' the update (WPFUpdateVersion). showResult also reports an up-to-date copy or a failed check.
    ''' Returns the web client used, for the caller to dispose.
    ''' </summary>
    Public Function CheckForUpdates(showResult As Boolean) As IDisposable
        Dim Client As New Net.WebClient
        Try
            Dim Latest As Integer = CInt(Client.DownloadString($"https://www.vendor.example/downloads/software/{AppInfo.Name.ToLower()}version.txt").Trim)
            If Latest > AppInfo.CurrentVersion Then
                Dim UpdateForm As New WPFUpdateVersion
                UpdateForm.LaunchForm($"Version {Latest} of {AppInfo.Name} is available.", AppInfo.CurrentVersion.ToString, Latest.ToString)
            ElseIf showResult Then
                ValretroBox.Show($"Version {AppInfo.CurrentVersion} of {AppInfo.Name} is the latest version.", "Check for Updates")
            End If
        Catch ex As Exception
            ValretroLogAppend($"Check for updates failed: {ex.Message}")
            If showResult Then ValretroBox.Show($"Unable to check for updates: {ex.Message}", "Check for Updates")
        End Try
        Return Client
    End Function

    Private ReadOnly UpdateVersionDate As New Setting(SettingsCategory.General, "UpdateVersionDate", "")

    ''' <summary>
    ''' "Remind me later" on the update window: keeps the day the update was put off.
    ''' </summary>
    Public Sub SaveValretroUpdateVersionDate()
        UpdateVersionDate.Value = Today.ToString("yyyy-MM-dd")
    End Sub

    ''' <summary>
    ''' The stack height a Demo copy is held to (as ElevationHelper.StackHtGlobal).
    ''' </summary>
    Public Function Demo_Stack_Ht() As Double
        Return 260
    End Function

End Module
