' Sets up and checks the connection to the licensing web services, and hands out service clients
' that are already configured. The constructor builds one shared InternetConnectionInformation
' aimed at the activation service. Initialize then runs a proxy check and a live test, unless that
' object already reports a connection. Proxy credentials saved in the dialog replace the Proxy on
' this shared object. Each Create...ServiceObject factory copies that Proxy into a new client, so
' clients built after initialization reuse whatever proxy the user supplied.
Imports System.Windows

Namespace UnmanagedLicense
    Public Class WebServiceHelper
        Private Const MDomain As String = "https://secure.licensing.example"
        Private Const m_ManualRequestUrl As String = MDomain & "/solo/customers/ManualRequest.aspx"

        Private Const m_XmlActivationServiceUrl As String = MDomain & "/solo/webservices/XmlActivationService.asmx"
        Private Const m_XmlLicenseServiceUrl As String = MDomain & "/solo/webservices/XmlLicenseService.asmx"
        Private Const m_XmlLicenseFileServiceUrl As String = MDomain & "/solo/webservices/XmlLicenseFileService.asmx"
        Private Const m_XmlNetworkFloatingServiceUrl As String = MDomain & "/solo/webservices/XmlNetworkFloatingService.asmx"

        Friend ReadOnly Property MConnectionInformation As com.softwarekey.Client.Utils.InternetConnectionInformation
        Friend ReadOnly Property LastError As com.softwarekey.Client.Licensing.LicenseError

        Public Sub New()
            ' Connection tests target the activation service URL, and 3000 is the timeout in
            ' milliseconds.
            Me._MConnectionInformation = New com.softwarekey.Client.Utils.InternetConnectionInformation(m_XmlActivationServiceUrl, 3000) '3 seconds
            Me._LastError = New com.softwarekey.Client.Licensing.LicenseError(0)
            Initialize()
        End Sub

        Private Sub Initialize()
            ' An existing connection skips both the proxy prompt and the live test.
            If Me.MConnectionInformation.IsConnected Then Return

            If Not InitializeProxyObject() Then
                ' The warning does not stop initialization. IsInternetLive still runs, and its
                ' Boolean result is discarded here, so the outcome only reaches the log.
                ValretroBox.Show($"Internet Proxy Error: {Me.LastError}{Environment.NewLine}{Environment.NewLine}Internet connection to {MDomain} is required.", "Internet Connection Issue", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If

            IsInternetLive()
        End Sub

        ''' <summary>
        ''' Returns True whenever the form was saved, even with an empty proxy address; in that case
        ''' the old Proxy is kept and the caller retests with it. False means the form was not
        ''' saved, which ends the caller's retry loop.
        ''' </summary>
        Private Function ShowProxyAuthenticationCredentialsDialog() As Boolean
            Dim frm As New WPFProxyCredentialForm(Me.MConnectionInformation.ProxyAddress)
            If frm.Saved Then
                If Not String.IsNullOrEmpty(frm.ProxyAddress) Then
                    Me.MConnectionInformation.Proxy = New System.Net.WebProxy(frm.ProxyAddress) With {
                        .Credentials = frm.Credentials
                    }
                End If
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns True at once when no proxy authentication is required. Otherwise it alternates
        ''' between test requests and credential prompts until a test succeeds (True) or the dialog
        ''' is not saved (False), so it keeps looping while saved credentials keep failing.
        ''' </summary>
        Private Function InitializeProxyObject() As Boolean
            If Not Me.MConnectionInformation.ProxyAuthenticationRequired Then
                Return True
            End If

            Do
                Dim success As Boolean = Me.MConnectionInformation.RunTestRequest()
                If success Then Return True

                success = ShowProxyAuthenticationCredentialsDialog()
                If Not success Then Return False
            Loop
        End Function

        Friend Shared Sub OpenManualRequestUrl()
            Try
                ' Any failure to open the page is shown to the user rather than propagated.
                Process.Start(m_ManualRequestUrl)
            Catch ex As Exception
                WPFError.ShowMessage(ex)
            End Try
        End Sub

        ''' <summary>
        ''' A failed test still returns True for master users, so callers cannot tell a bypass from
        ''' a real connection except through the log.
        ''' </summary>
        Friend Function IsInternetLive() As Boolean
            If Me.MConnectionInformation.RunTestRequest() Then
                ValretroLog.ValretroLogAppend($"Internet Connection Successful: {m_XmlActivationServiceUrl}", False)
                Return True
            Else
                If Valretro_ApplicationInfo.IsValretroMasterUser Then
                    ValretroLog.ValretroLogAppend($"Internet Connection Failed with IsValretroMasterUser Bypass: {m_XmlActivationServiceUrl}", False)
                    Return True
                End If
            End If

            ValretroLog.ValretroLogAppend($"Internet Connection Failed: {m_XmlActivationServiceUrl}", False)
            Return False
        End Function

        ''' <summary>
        ''' Each factory builds a new client and reads Proxy at call time, so proxy changes made
        ''' during initialization apply to clients created afterwards.
        ''' </summary>
        Friend Function CreateXmlActivationServiceObject() As com.softwarekey.Client.WebService.XmlActivationService.XmlActivationService
            Return New com.softwarekey.Client.WebService.XmlActivationService.XmlActivationService() With {.Url = m_XmlActivationServiceUrl, .Proxy = Me.MConnectionInformation.Proxy}
        End Function

        Friend Function CreateXmlLicenseServiceObject() As com.softwarekey.Client.WebService.XmlLicenseService.XmlLicenseService
            Return New com.softwarekey.Client.WebService.XmlLicenseService.XmlLicenseService() With {.Url = m_XmlLicenseServiceUrl, .Proxy = Me.MConnectionInformation.Proxy}
        End Function

        Friend Function CreateXmlLicenseFileServiceObject() As com.softwarekey.Client.WebService.XmlLicenseFileService.XmlLicenseFileService
            Return New com.softwarekey.Client.WebService.XmlLicenseFileService.XmlLicenseFileService() With {.Url = m_XmlLicenseFileServiceUrl, .Proxy = Me.MConnectionInformation.Proxy}
        End Function

        Friend Function CreateXmlNetworkFloatingServiceObject() As com.softwarekey.Client.WebService.XmlNetworkFloatingService.XmlNetworkFloatingService
            Return New com.softwarekey.Client.WebService.XmlNetworkFloatingService.XmlNetworkFloatingService() With {.Url = m_XmlNetworkFloatingServiceUrl, .Proxy = Me.MConnectionInformation.Proxy}
        End Function
    End Class
End Namespace
