Imports System.Net

''' <summary>
''' Sends mail through one fixed SMTP host using fixed credentials.
''' </summary>
Public Module email

    Private Const SmtpClientHost As String = "mail.example"

    Private Const SmtpClientUserName As String = "reports@mail.example"

    Private Const SmtpClientPassword As String = "YOUR_SMTP_PASSWORD"

    ''' <summary>
    ''' Private sub, do not call. Use SendEmail function.
    ''' </summary>
    ''' <param name="message"></param>
    ''' <returns></returns>
    Private Function MailServerSend(ByVal message As System.Net.Mail.MailMessage) As Boolean
        ' Any send failure is logged, shown in a message box and returned as False instead of
        ' being thrown.
        Try
            ' if you dont wish to use TLS change EnableSSl to False (although recommended)
            Using server As New System.Net.Mail.SmtpClient(email.SmtpClientHost) With {.UseDefaultCredentials = False,
                                                                                    .Port = 587,
                                                                                    .EnableSsl = True,
                                                                                    .Credentials = New Net.NetworkCredential(email.SmtpClientUserName, email.SmtpClientPassword)}
                server.Send(message)
            End Using
            Return True
        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Failed to Send Email:")
            ValretroLog.ValretroLogAppend(ex.Message)
            ValretroBox.Show(ex.Message, "Failed to Send Email")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends an email through the configured SMTP server.
    ''' </summary>
    ''' <param name="MailFrom">Sender's email.</param>
    ''' <param name="Subject">Subject of email.</param>
    ''' <param name="MailTo">Recipiant of email.</param>
    ''' <param name="MessageBody">Body text of email.</param>
    ''' <param name="fileAttachments">List of file paths to attach.</param>
    ''' <returns>Returns true/false if sending succeeded/failed.</returns>
    Public Function SendEmail(ByVal MailFrom As String, ByVal Subject As String, ByVal MailTo As String, ByVal MessageBody As String, Optional ByVal fileAttachments As List(Of String) = Nothing) As Boolean
        Try
            ' IsBodyHtml is True, so MessageBody is sent as HTML and plain line breaks will not
            ' show.
            Using message As New System.Net.Mail.MailMessage With {.Subject = Subject, .From = New Mail.MailAddress(MailFrom), .IsBodyHtml = True, .Body = MessageBody}
                ' MailTo may hold several comma-separated addresses. A malformed address throws here
                ' and ends in the Catch below.
                message.To.Add(MailTo)

                'Add files as attachments, if any.
                If (fileAttachments IsNot Nothing) Then
                    ' Paths that do not exist are skipped without notice. A Nothing list sends no
                    ' attachments.
                    For Each ff As String In fileAttachments.Where(Function(x As String) IO.File.Exists(x))
                        message.Attachments.Add(New System.Net.Mail.Attachment(ff))
                    Next
                End If

                SendEmail = email.MailServerSend(message)

                ' Disposing the message also disposes its attachments, which releases the attached
                ' files.
            End Using

        Catch ex As Exception
            ValretroLog.ValretroLogAppend("Failed to Send Email:")
            ValretroLog.ValretroLogAppend(ex.Message)
            ValretroBox.Show(ex.Message, "Failed to Send Email")
            Return False
        End Try

    End Function

End Module
