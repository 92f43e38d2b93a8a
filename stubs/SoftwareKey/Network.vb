' Stand-in for the SoftwareKey floating-network session (com.softwarekey.Client.Licensing.Network),
' written from the members ZalsaDex calls. The licence server refuses every session: no seat is
' opened, polled, checked out or in, and no session certificate is ever read or made.
Namespace com.softwarekey.Client.Licensing.Network

    Public Class NetworkSessionCertificate
        Public Property SessionID As String = ""
        Public Property TotalSeats As Integer
        Public Property SeatsAvailable As Integer
        Public Property PollFrequency As Integer
        Public Property PollRetryCount As Integer
        Public Property PollRetryFrequency As Integer
        Public Property CheckedOut As Boolean
        Public Property CheckoutDurationMinimum As Decimal
        Public Property CheckoutDurationMaximum As Decimal
        Public Property AllocatedUntilDate As Date
    End Class

    Public Class NetworkSession
        ''' <summary>
        ''' The certificatePath and loadCertificate arguments are ignored.
        ''' </summary>
        Public Sub New(key As EncryptionKey, encrypted As Boolean, signed As Boolean, algorithms As IEnumerable(Of SystemIdentifierAlgorithm), certificatePath As String, loadCertificate As Boolean)
        End Sub

        Public Property AlwaysSaveCertificate As Boolean
        ''' <summary>Always Nothing: no session is ever granted or read back.</summary>
        Public ReadOnly Property Certificate As NetworkSessionCertificate
        Public Property LastError As New LicenseError(0)

        Private Function Fail(reason As String) As Boolean
            LastError = LicenseError.RefusedBecause(reason)
            Return False
        End Function

        Public Function OpenSession(licenseID As Integer, password As String, installationName As String, service As Object) As Boolean
            Return Fail("The network session was refused")
        End Function
        Public Function PollSession(service As Object) As Boolean
            Return Fail("The network session poll was refused")
        End Function
        Public Function CloseSession(service As Object) As Boolean
            Return Fail("The network session close was refused")
        End Function
        Public Function CheckoutSession(hours As Decimal, service As Object) As Boolean
            Return Fail("The network session checkout was refused")
        End Function
        Public Function CheckinSession(service As Object) As Boolean
            Return Fail("The network session check-in was refused")
        End Function
        Public Sub ClearSession()
            _Certificate = Nothing
        End Sub
        Public Sub LockCertificate()
        End Sub
        Public Sub UnlockCertificate()
        End Sub
    End Class

End Namespace
