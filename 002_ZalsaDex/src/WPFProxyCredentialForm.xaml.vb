''' <summary>
''' Proxy address and credentials for the licence web services. Made with an address (by
''' WebServiceHelper), it shows at once and the caller applies the proxy. Made without one (from
''' WPFLicense), the caller shows it and a saved proxy goes straight to SecurityLibrary.MWebServiceHelper.
''' </summary>
Public Class WPFProxyCredentialForm

    Public Property Saved As Boolean = False
    Public Property ProxyAddress As String = ""
    Public Property Credentials As Net.NetworkCredential
    Private ReadOnly ApplyToWebServices As Boolean

    Sub New()
        InitializeComponent()
        ApplyToWebServices = True
        TxtProxyAddress.Text = MWebServiceHelper?.MConnectionInformation.ProxyAddress
    End Sub

    Sub New(address As String)
        InitializeComponent()
        TxtProxyAddress.Text = address
        ShowDialog()
    End Sub

    Private Sub BtnSave_Click(sender As Object, e As RoutedEventArgs) Handles BtnSave.Click
        ProxyAddress = TxtProxyAddress.Text.Trim
        Credentials = New Net.NetworkCredential(TxtUserName.Text, TxtPassword.Password)
        Saved = True
        If ApplyToWebServices AndAlso MWebServiceHelper IsNot Nothing AndAlso Not IsBlank(ProxyAddress) Then
            MWebServiceHelper.MConnectionInformation.Proxy = New Net.WebProxy(ProxyAddress) With {.Credentials = Credentials}
        End If
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        Close()
    End Sub
End Class
