' Treats text as valid when MailAddress can parse it; any exception means invalid.
Imports System.Net.Mail

Public Module EmailValidator
    Public Function IsValid(ByVal emailAddress As String) As Boolean
        Try
            Dim m = New MailAddress(emailAddress)
        Catch
            Return False
        End Try

        Return True
    End Function
End Module
