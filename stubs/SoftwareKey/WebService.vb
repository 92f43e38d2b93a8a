' Stand-in for the SoftwareKey web-service clients (com.softwarekey.Client.WebService), written from
' the members ZalsaDex calls. The clients keep their Url and Proxy; no call reaches a server, and
' every call reports failure.
Namespace com.softwarekey.Client.WebService

    Public MustInherit Class XmlWebServiceClient
        Public Property Url As String = ""
        Public Property Proxy As Net.IWebProxy
    End Class

    Public Class WebServiceCall
        Public Enum SOLOServerLicenseStatus
            None = 0
        End Enum
    End Class

    Namespace XmlActivationService
        Public Class XmlActivationService
            Inherits XmlWebServiceClient
        End Class
    End Namespace

    Namespace XmlLicenseFileService
        Public Class XmlLicenseFileService
            Inherits XmlWebServiceClient
        End Class
    End Namespace

    Namespace XmlNetworkFloatingService
        Public Class XmlNetworkFloatingService
            Inherits XmlWebServiceClient
        End Class
    End Namespace

    Namespace XmlLicenseService
        Public Class XmlLicenseService
            Inherits XmlWebServiceClient
        End Class

        ''' <summary>Account look-up. The server refuses it, so every answer stays empty.</summary>
        Public Class InfoCheck
            ''' <summary>
            ''' The service is not kept, so its Url and Proxy never affect CallWebService.
            ''' </summary>
            Public Sub New(service As XmlLicenseService)
            End Sub
            Public Property LicenseID As Integer
            Public Property Password As String = ""
            Public Function CallWebService() As Boolean
                Return False
            End Function
            Public ReadOnly Property ProdOptionID As Integer
            Public ReadOnly Property ProductName As String = ""
            Public ReadOnly Property CustomerID As Integer
            Public ReadOnly Property FirstName As String = ""
            Public ReadOnly Property LastName As String = ""
            Public ReadOnly Property Company As String = ""
            Public ReadOnly Property Email As String = ""
            Public ReadOnly Property Phone As String = ""
            Public ReadOnly Property Address1 As String = ""
            Public ReadOnly Property Address2 As String = ""
            Public ReadOnly Property City As String = ""
            Public ReadOnly Property StateProvince As String = ""
            Public ReadOnly Property PostalCode As String = ""
            Public ReadOnly Property Country As String = ""
            Public ReadOnly Property RemainingActivations As Integer
            Public ReadOnly Property RemainingDeactivations As Integer
            Public ReadOnly Property DownloadExpiration As Date
            Public ReadOnly Property LicenseStatus As WebServiceCall.SOLOServerLicenseStatus = WebServiceCall.SOLOServerLicenseStatus.None
        End Class
    End Namespace

End Namespace
