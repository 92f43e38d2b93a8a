' Stand-in for the SoftwareKey connection test (com.softwarekey.Client.Utils.InternetConnectionInformation),
' written from the members ZalsaDex calls. It reports the licence server as reachable, so the
' program goes on to ask it and meets its refusals, rather than blaming the connection. It sends
' no request.
Namespace com.softwarekey.Client.Utils

    Public Class InternetConnectionInformation
        Public Sub New(url As String, timeoutMilliseconds As Integer)
        End Sub

        Public ReadOnly Property IsConnected As Boolean = True
        Public ReadOnly Property ProxyAuthenticationRequired As Boolean = False
        Public Property Proxy As Net.IWebProxy

        Public ReadOnly Property ProxyAddress As String
            Get
                Return If(TryCast(Proxy, Net.WebProxy)?.Address?.ToString, "")
            End Get
        End Property

        Public Function RunTestRequest() As Boolean
            Return True
        End Function
    End Class

End Namespace
