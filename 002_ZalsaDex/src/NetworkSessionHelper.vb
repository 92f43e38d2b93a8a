' Manages one floating network licence seat for the running application: it loads or opens a
' server session, polls it, closes it, and checks it out for offline use or back in. Every server
' call goes through the shared session object, the shared web service object and the session
' certificate file. When a session is lost or refused, the code resets the licence level to
' "Demo". Messages about no seats, expiry or a lost internet connection are shown once, and flags
' suppress repeats until a later success.
Imports com.softwarekey.Client.Licensing
Imports com.softwarekey.Client.Licensing.Network
Imports com.softwarekey.Client.WebService
Imports System.Windows.Threading
Imports System.Windows
Imports System.IO

Public Class NetworkSessionHelper
    'Original Object that are used by Main Library
    Private _MCertificatePath As String = Valretro_ApplicationInfo.AppInfo("Session.xml")
    ''' <summary>
    ''' Built when the helper is created, passing whether the certificate file already exists.
    ''' AlwaysSaveCertificate is forced on here and again in Load.
    ''' </summary>
    Private _MNetworkSession As New NetworkSession(LicenseConfiguration.EncryptionKey, True, True, LicenseConfiguration.SystemIdentifierAlgorithms, _MCertificatePath, File.Exists(_MCertificatePath)) With {.AlwaysSaveCertificate = True}
    ''' <summary>
    ''' Created once and reused by every open, poll, close, checkout and checkin call.
    ''' </summary>
    Private _XMLWebFloatingService As XmlNetworkFloatingService.XmlNetworkFloatingService = SecurityLibrary.MWebServiceHelper.CreateXmlNetworkFloatingServiceObject
    ''' <summary>
    ''' Counts consecutive failed polls that were retried. A successful poll sets it back to zero.
    ''' </summary>
    Private _RetryCount As Integer = 0

    Private Property MCertificatePath As String
        Get
            Return _MCertificatePath
        End Get
        Set(value As String)
            _MCertificatePath = value
        End Set
    End Property
    Private Property MNetworkSession As NetworkSession
        Get
            Return _MNetworkSession
        End Get
        Set(value As NetworkSession)
            _MNetworkSession = value
        End Set
    End Property
    Private Property XMLWebFloatingService As XmlNetworkFloatingService.XmlNetworkFloatingService
        Get
            Return _XMLWebFloatingService
        End Get
        Set(value As XmlNetworkFloatingService.XmlNetworkFloatingService)
            _XMLWebFloatingService = value
        End Set
    End Property
    Private Property RetryCount As Integer
        Get
            Return _RetryCount
        End Get
        Set(value As Integer)
            _RetryCount = value
        End Set
    End Property
    ''' <summary>
    ''' Set True only in Open's no-seats branch, and cleared each time Open starts.
    ''' </summary>
    Friend Property SeatsFull As Boolean = False


    Friend ReadOnly Property Certificate As NetworkSessionCertificate
        Get
            Return MNetworkSession.Certificate
        End Get
    End Property
    Friend ReadOnly Property SessionID As String
        Get
            ' Falls back to the text "Inactive" both when there is no certificate and when its
            ' session ID is blank.
            If Certificate IsNot Nothing AndAlso Not ValretroFunctions.IsBlank(Certificate.SessionID) Then
                Return Certificate.SessionID
            Else
                Return "Inactive"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Resumes a session from an existing certificate file by polling it, or opens a new one when
    ''' no usable certificate loads.
    ''' </summary>
    Friend Sub Load()
        ValretroLog.ValretroLogAppend("Load Session", False)
        ' Reports one specific encryption-key error to the user and then continues loading anyway.
        If LicenseConfiguration.EncryptionKey.LastError.ErrorNumber = 9019 Then
            ValretroBox.Show(String.Format("Warning: ({0}) {1}", LicenseConfiguration.EncryptionKey.LastError.ErrorNumber, LicenseConfiguration.EncryptionKey.LastError.ErrorString), "Warning", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
        'Check for and load existing session
        If File.Exists(MCertificatePath) Then
            Try
                ' Rebuilds the session so the certificate is read from the file, replacing the
                ' session built by the field initializer.
                MNetworkSession = New NetworkSession(LicenseConfiguration.EncryptionKey, True, True, LicenseConfiguration.SystemIdentifierAlgorithms, MCertificatePath, True) With {.AlwaysSaveCertificate = True}
                MNetworkSession.UnlockCertificate()
                If MNetworkSession.Certificate IsNot Nothing Then
                    'Poll existing session
                    Poll()
                Else
                    'No valid existing session
                    Reset()
                    ' Reset runs first so the old session is cleared and the licence level is
                    ' "Demo" before a fresh open is tried.
                    Open()
                End If
            Catch ex As IOException
                ' An IOException while loading the file is treated as another running instance
                ' holding it. Only non-master users get the application shut down.
                Reset()
                ValretroBox.Show($"Another copy of {Valretro_ApplicationInfo.AppInfo.Name} is already running, this copy will now terminate.{vbCrLf}{vbCrLf}Please use the existing copy, or close all running copies and try again, or restart your computer and try again.",
                    "Error", MessageBoxButton.OK, MessageBoxImage.Information)
                If Valretro_ApplicationInfo.IsValretroMasterUser = False Then
                    System.Windows.Application.Current.Shutdown()
                End If
            End Try
        Else
            'No session cert file exists
            Open()
        End If
    End Sub
    ''' <summary>
    ''' These flags keep the no-seats and expired dialogs from reappearing on every retry. Open
    ''' re-arms them once a seat is obtained.
    ''' </summary>
    Private Property ShowMessageNoSeats As Boolean = True
    Private Property ShowMessageExpired As Boolean = True
    Private Property ShowMessageInternet As Boolean = True
    Friend Sub Open()
        ValretroLog.ValretroLogAppend("Open Session", False)
        Me.SeatsFull = False
        ' OrElse means PollSession only runs when there is no certificate. An existing certificate
        ' counts as logged in without contacting the server.
        If Not MNetworkSession.Certificate Is Nothing OrElse MNetworkSession.PollSession(XMLWebFloatingService) Then
            SecurityLibrary.PostSessionData("Login via Poll", "")
            SecurityLibrary.SetupModules()
        ElseIf MNetworkSession.OpenSession(SecurityLibrary.MLicense.LicenseID, SecurityLibrary.MLicense.Password, String.Concat(SecurityLibrary.MLicense.PCName, "|", SecurityLibrary.MLicense.Email), XMLWebFloatingService) Then
            'Session Opened
            SecurityLibrary.PostSessionData("Login", "")
            ' An expired local licence is refreshed after the server grants a seat.
            If SecurityLibrary.MLicense.IsExpired Then SecurityLibrary.MLicense.InfoCheckUpdate()
            SecurityLibrary.SetupModules()
            SecurityLibrary.MLicense.TotalSeats = CStr(MNetworkSession.Certificate.TotalSeats)
            Me.SeatsFull = False

            ' A false flag means a no-seats or expired notice was shown earlier. The user is told
            ' once that a seat is now active, and both flags are re-armed.
            If ShowMessageNoSeats = False OrElse ShowMessageExpired = False Then
                ShowMessageNoSeats = True
                ShowMessageExpired = True
                ValretroBox.Show("You are now using an available network seat", "Network Seat Now Active", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

        ElseIf MNetworkSession.LastError.ExtendedErrorNumber = 5028 Then

            'No seats available
            Me.SeatsFull = True
            ' Clears the session and restarts the timer at 300 seconds, which is 5 minutes.
            Reset()
            If ShowMessageNoSeats Then
                ValretroBox.Show("All available network seats are currently in use.", "No Network Seats Available", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                WPFLicense.Edit()
            End If
            ' Set False after the first notice, so later failed opens stay silent until a seat is
            ' granted.
            ShowMessageNoSeats = False
        ElseIf MNetworkSession.LastError.ExtendedErrorNumber = 5019 Then
            'Expired Account
            Reset()
            If SecurityLibrary.MLicense.IsExpired = False Then SecurityLibrary.MLicense.InfoCheckUpdate()
            If ShowMessageExpired Then
                SecurityMessages.ExpiredLicense()
                WPFLicense.Edit()
            End If
            ShowMessageExpired = False
        Else
            'Error
            Dim errorNumber As String = MNetworkSession.LastError.ExtendedErrorNumber.ToString
            ' Any other failure is logged, posted with its extended error number, shown to the
            ' user, and then reset to "Demo".
            ValretroLog.ValretroLogAppend($"Open Session Floating Network Failed: Error({errorNumber}) = {MNetworkSession.LastError.ErrorString}", False)
            SecurityLibrary.PostSessionData("Open Session Failed " & errorNumber, "")
            SecurityMessages.UnkownError(MNetworkSession.LastError)
            Reset()
        End If

    End Sub
    ''' <summary>
    ''' Keeps an existing session alive. Branch order matters: success, a known missing-session
    ''' error, bounded retries, reopening when the internet is live, and then a single notice when
    ''' it is not.
    ''' </summary>
    Private Sub Poll()
        ValretroLog.ValretroLogAppend("Poll Session", False)
        If MNetworkSession.PollSession(XMLWebFloatingService) Then
            'Poll Good
            TimerRestart(MNetworkSession.Certificate.PollFrequency)
            RetryCount = 0
            ShowMessageInternet = True
        ElseIf MNetworkSession.LastError.ExtendedErrorNumber = 5005 OrElse MNetworkSession.LastError.ExtendedErrorNumber = 5019 OrElse MNetworkSession.LastError.ErrorNumber = 9206 Then
            'Missing Session
            'Just Open a new session
            Close()
            Open()
            ShowMessageInternet = True
        ElseIf Not MNetworkSession.Certificate Is Nothing AndAlso RetryCount < MNetworkSession.Certificate.PollRetryCount Then
            'Do Retries
            TimerRestart(MNetworkSession.Certificate.PollRetryFrequency)
            RetryCount += 1
        ElseIf SecurityLibrary.MWebServiceHelper.IsInternetLive Then
            'Close and reopen session
            Close()
            Open()
            ShowMessageInternet = True
        ElseIf ShowMessageInternet AndAlso Not SecurityLibrary.MWebServiceHelper.IsInternetLive Then
            Reset()
            WPFLicense.Edit()
            ShowMessageInternet = False
        Else
            'General Error
            SecurityMessages.UnkownError(MNetworkSession.LastError)
            Close()
            Reset()
            WPFLicense.Edit()
        End If
    End Sub
    ''' <summary>
    ''' Drops the local session and downgrades to "Demo" without telling the server. Close, by
    ''' contrast, tries to release the seat.
    ''' </summary>
    Private Sub Reset()
        MNetworkSession.ClearSession()
        SecurityLibrary.LicenseLevel = "Demo"
        TimerRestart(300)
    End Sub
    ''' <summary>
    ''' Whatever the server replies, this always ends with the session cleared, the level set to
    ''' "Demo" and the timer stopped.
    ''' </summary>
    Friend Sub Close()
        ValretroLog.ValretroLogAppend("Close Session", False)
        If MNetworkSession.Certificate Is Nothing Then
            SecurityLibrary.PostSessionData("Logout - Missing Certificate", "")
        Else

            If MNetworkSession.CloseSession(XMLWebFloatingService) Then
                'Logout Good
                SecurityLibrary.PostSessionData("Logout", "")
            Else
                'Logout Fail
                SecurityLibrary.PostSessionData($"Logout Fail {MNetworkSession.LastError.ErrorNumber}", $"{MNetworkSession.LastError}")
                ' The wait is rounded up to whole minutes until the allocation ends, so 7.2
                ' minutes left shows as 8. If Certificate is Nothing, 10 is used.
                Dim TotalMinutes As Double = If(Certificate IsNot Nothing,
                    Math.Ceiling((MNetworkSession.Certificate.AllocatedUntilDate - Now).TotalMinutes), 10.0R)
                ValretroBox.Show($"The session could not be closed (The Server will automatically close the session within {TotalMinutes} Minutes).{vbCrLf}" & MNetworkSession.LastError.ToString, "Error Closing Session", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End If
        MNetworkSession.ClearSession()
        SecurityLibrary.LicenseLevel = "Demo"
        PollTimer2.Stop()
    End Sub
    ''' <summary>
    ''' Only sessions that are not checked out are closed, so a checked-out seat stays allocated
    ''' after shutdown.
    ''' </summary>
    Friend Sub [End]()
        If MNetworkSession.Certificate IsNot Nothing AndAlso MNetworkSession.Certificate.CheckedOut = False Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Checked against the certificate's minimum and maximum in CheckOut. The messages there call
    ''' the unit hours.
    ''' </summary>
    Friend Property RequestedCheckoutDuration As Decimal = 0

    Friend Sub CheckOut()
        If MNetworkSession.Certificate.CheckedOut Then
            ValretroBox.Show("Your network session has already been checked out.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            If MNetworkSession.AlwaysSaveCertificate = False And File.Exists(MCertificatePath) Then
                ValretroBox.Show("Another process has checked out a network session.  You may only check out from one instance of this application at a time.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Else
                ' A value outside the certificate's range is rejected before any server call. When
                ' the minimum equals the maximum, that single value is the only one offered.
                If (RequestedCheckoutDuration < MNetworkSession.Certificate.CheckoutDurationMinimum) OrElse (RequestedCheckoutDuration > MNetworkSession.Certificate.CheckoutDurationMaximum) Then
                    If MNetworkSession.Certificate.CheckoutDurationMinimum = MNetworkSession.Certificate.CheckoutDurationMaximum Then
                        ValretroBox.Show("You may only request to check out the session for " & MNetworkSession.Certificate.CheckoutDurationMinimum.ToString & " hours.", "Invalid Input", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Else
                        ValretroBox.Show("You may only request to check out the session for between " & MNetworkSession.Certificate.CheckoutDurationMinimum.ToString & " and " & MNetworkSession.Certificate.CheckoutDurationMaximum.ToString & " hours.", "Invalid Input", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    End If
                Else
                    ' On failure, ShouldLastResponseRevokeSession decides between closing the
                    ' session and just reporting the error.
                    If MNetworkSession.CheckoutSession(RequestedCheckoutDuration, XMLWebFloatingService) = False Then
                        If ShouldLastResponseRevokeSession() Then
                            ValretroBox.Show("Reason: " & LicenseError.GetWebServiceErrorMessage(MNetworkSession.LastError.ExtendedErrorNumber), "The session will be closed.", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            Close()
                        Else
                            ValretroBox.Show(MNetworkSession.LastError.ToString, "The session could not be checked out.", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        End If
                    Else
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called for a checked-out session. While time remains, the timer is set to the remaining
    ''' seconds and the certificate is locked; otherwise the certificate is unlocked.
    ''' </summary>
    Friend Sub CheckOutVerify()

        If MNetworkSession.Certificate.CheckedOut Then
            If (MNetworkSession.Certificate.AllocatedUntilDate.Subtract(DateTime.UtcNow).TotalMilliseconds > 0) Then

                ' CInt rounds the remaining seconds, so 90.4 seconds becomes 90.
                TimerRestart(CInt(MNetworkSession.Certificate.AllocatedUntilDate.Subtract(DateTime.UtcNow).TotalSeconds))
                MNetworkSession.LockCertificate()
            Else
                MNetworkSession.UnlockCertificate()

                ' Time remaining is re-read after unlocking. Only an allocation already in the
                ' past shows the expiry message and resets.
                If MNetworkSession.Certificate.AllocatedUntilDate.Subtract(DateTime.UtcNow).TotalMilliseconds < 0 Then
                    ValretroBox.Show("Your session has expired!", "Expired", MessageBoxButton.OK, MessageBoxImage.Information)
                    Reset()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors CheckOut's handling: the call must follow a checkout, and a failure either closes
    ''' the session or is only reported.
    ''' </summary>
    Friend Sub CheckIn()
        If MNetworkSession.Certificate.CheckedOut = False Then
            ValretroBox.Show("Your network session must be checked out before you can check it back in.", "Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            If MNetworkSession.CheckinSession(XMLWebFloatingService) = False Then
                If ShouldLastResponseRevokeSession() Then
                    ValretroBox.Show("Reason: " & LicenseError.GetWebServiceErrorMessage(MNetworkSession.LastError.ExtendedErrorNumber), "The session will be closed", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Close()
                Else
                    ValretroBox.Show(MNetworkSession.LastError.ToString, "The session could not be checked in", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            Else
            End If
        End If
    End Sub
    Private WithEvents PollTimer2 As DispatcherTimer = New DispatcherTimer
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles PollTimer2.Tick
        'Interval Based Action
    End Sub
    ''' <summary>
    ''' A zero or negative value leaves the timer stopped. TimeSpan(0, 0, s) accepts values above
    ''' 59, so 300 gives 5 minutes.
    ''' </summary>
    Private Sub TimerRestart(secounds As Integer)
        PollTimer2.Stop()
        If secounds > 0 Then
            PollTimer2.Interval = New TimeSpan(0, 0, secounds)
            PollTimer2.Start()
        End If
    End Sub
    ''' <summary>
    ''' Builds a web page address with the licence ID and activation password as query parameters,
    ''' then opens it with the system's default handler.
    ''' </summary>
    Friend Sub ShowActiveSessions()
        Dim text As String = "https://licensing.example/solo/customers/NetworkSessions.aspx"
        text &= "?LicenseID=" & SecurityLibrary.MLicense.LicenseID.ToString
        text &= "&ActivationPassword=" & SecurityLibrary.MLicense.Password
        System.Diagnostics.Process.Start(text)
    End Sub

    ''' <summary>
    ''' Returns True only when the error number is 9102 and the extended number is 5027. The codes
    ''' 5017 and 5022 are matched explicitly but still leave the flag False.
    ''' </summary>
    Private Function ShouldLastResponseRevokeSession() As Boolean
        Dim flag As Boolean = False
        If MNetworkSession.LastError.ErrorNumber = 9102 Then
            Select Case MNetworkSession.LastError.ExtendedErrorNumber
                Case 5017, 5022
                Case 5027
                    flag = True
            End Select
        End If
        Return flag
    End Function

End Class
