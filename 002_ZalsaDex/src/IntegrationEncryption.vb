Imports System.Runtime.ExceptionServices
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Converts ASCII strings to Base64 TripleDES text and back, using one fixed key and IV shared by
''' Encrypt and Decrypt, so Decrypt reverses Encrypt.
''' </summary>
Public Class IntegrationEncryption

    Private Shared ReadOnly _Vector As Byte() = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    ''' <summary>
    ''' After ASCII encoding, the key must be a length TripleDES accepts (16 or 24 bytes), or
    ''' setting Key throws; the 8-byte IV matches the 64-bit block size.
    ''' </summary>
    Private Shared ReadOnly _CryptoKey As String = "PLACEHOLDER_KEY1"

    Public Shared Function Decrypt(pQueryString As String) As String
        ' Blank input returns an empty string; malformed Base64 or undecryptable data throws to
        ' the caller.
        If IsBlank(pQueryString) Then Return ""

        Dim buffer As Byte()
        Dim tdsp As New TripleDESCryptoServiceProvider
        Try
            buffer = Convert.FromBase64String(pQueryString)
            tdsp.Key = Encoding.ASCII.GetBytes(_CryptoKey)
            tdsp.IV = _Vector
            Return Encoding.ASCII.GetString(tdsp.CreateDecryptor().TransformFinalBlock(buffer, 0, buffer.Length))
        Catch ex As Exception
            Throw
        Finally
            ' Clear releases the provider and its key material whether or not decryption
            ' succeeded.
            tdsp.Clear()
        End Try
    End Function

    Public Shared Function Encrypt(pInputString As String) As String
        Dim outputValue As String = Nothing
        Dim tdsp As New TripleDESCryptoServiceProvider
        Dim data As Byte()
        Dim output As Byte()
        Try
            data = ASCIIEncoding.ASCII.GetBytes(pInputString)
            tdsp.Key = Encoding.ASCII.GetBytes(_CryptoKey)
            tdsp.IV = _Vector
            output = tdsp.CreateEncryptor.TransformFinalBlock(data, 0, data.Length)
            pInputString = Convert.ToBase64String(output)
            outputValue = pInputString
        Catch ex As CryptographicException
            ' ExceptionDispatchInfo rethrows with the original stack trace, and every branch does
            ' this, so outputValue is returned only on success.
            ExceptionDispatchInfo.Capture(ex).Throw()
        Catch ex As FormatException
            ExceptionDispatchInfo.Capture(ex).Throw()
        Catch ex As Exception
            ExceptionDispatchInfo.Capture(ex).Throw()
        Finally
            tdsp.Clear()
        End Try
        Return outputValue
    End Function

End Class
