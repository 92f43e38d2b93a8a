' Runs manual license activation in two steps, with the user visiting a web page in between.
' Generating a request resets the session code, builds the request text from the license ID and
' password, and stores that session code as OldSessionCode in the license file. Activating
' restores that code before processing the pasted response, so the response is handled under the
' session that produced the request. A successful single-user activation then rewrites the license
' with a new session code and placeholder identity fields. A floating network license is rejected
' and deactivated online when possible; otherwise the application exits.
Imports System.Windows
Imports ZalsaDex.UnmanagedLicense

Public Class WPFActivateManually
    Private Sub BtnActivate_Click(sender As Object, e As EventArgs) Handles BtnActivate.Click
        Dim strErrorMessage As String = ""

        Dim result As Boolean = False

        Try
            ' The response was generated for the request's session, so the code saved by
            ' BtnGenerateRequest_Click must be current before processing.
            MLicense.CurrentSessionCode = MLicense.OldSessionCode

            result = MLicense.ProcessActivateInstallationLicenseFileResponse(TxtActivationCode.Text, strErrorMessage)

            If Not result Then

                PostSingleData("Act Manual Fail")

                ValretroBox.Show($"Activation Failed.  Reason: {Convert.ToString(MLicense.LastError.ErrorString)}", "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation)

                Return

            End If
            SetupModules()

            ' If writing the license file fails, the Else branch reports LastError and the window
            ' stays open.
            If MLicense.WriteLicenseFile() Then

                If MLicense.IsFloatingNetwork() Then

                    ' CInt throws on a non-numeric ID, and the outer Catch reports it.
                    MLicense.LicenseID = CInt(TxtLicenseID.Text)
                    MLicense.Password = TxtPassword.Text

                    PostSingleData("Act Man Net")
                    ValretroBox.Show("This license is a network license, manual activation is only for a single user license.")

                    ' Only a successful online deactivation closes the window and keeps the
                    ' application running. Otherwise the license registry entry is removed and the
                    ' application exits.
                    If MLicense.DeactivateOnline Then
                        Me.Close()
                        Return
                    Else
                        ValretroBox.Show("Please email support@licensing.example and have them reset the license, because it is currently in an unusable state.")
                    End If
                    MLicense.RemoveLicenseRegistry()
                    ExitApplication()
                End If

                'enter a password since he won't be able to login
                '------------------------------------------------
                With MLicense
                    ' A new session code replaces the one used for activation, and OldSessionCode
                    ' is synced to it so a later manual activation does not restore the stale
                    ' code.
                    .ResetSessionCode()
                    .Password = TxtPassword.Text
                    .Email = "Manual Activation"
                    .PCName = "Manual Activation"
                    .Type = 3

                    .OldSessionCode = .CurrentSessionCode
                End With
                MLicense.WriteLicenseFile()
                '------------------------------------------------

                PostSingleData("Activate Manual")

                ValretroBox.Show("Activation Successful!  The software lease will expire on " & MLicense.EffectiveEndDate, "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Asterisk)

                Me.Close()
            Else
                ValretroBox.Show($"Activation Failed.  Reason: {Convert.ToString(MLicense.LastError.ErrorString)}", "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation)

            End If

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try


    End Sub

    Private Sub BtnGenerateRequest_Click(sender As Object, e As EventArgs) Handles BtnGenerateRequest.Click
        Dim iLicenseID As Integer = 0

        Dim strPassword As String = TxtPassword.Text

        Try
            ' Each request starts from a new session code. The validation returns below happen
            ' after this reset but before OldSessionCode is updated, so the file keeps the
            ' previous saved code.
            MLicense.ResetSessionCode()

            If TxtLicenseID.Text = "" Then
                ValretroBox.Show("Please enter a License ID.", "Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                TxtLicenseID.Focus()
                Return
            End If

            ' Rejects input such as "12a" and values too large for Integer.
            If Not Integer.TryParse(TxtLicenseID.Text, iLicenseID) Then
                ValretroBox.Show("The License ID may only contain numbers.", "Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                TxtLicenseID.Focus()
                Return
            End If

            If TxtPassword.Text = "" Then
                ValretroBox.Show("Please enter a password.", "Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation)
                TxtPassword.Focus()
                Return
            End If

            Dim activationRequest As String = MLicense.GetActivationInstallationLicenseFileRequest(iLicenseID, strPassword)

            ' Persists this request's session code so BtnActivate_Click can restore it when the
            ' response is pasted in.
            MLicense.OldSessionCode = MLicense.CurrentSessionCode
            MLicense.WriteLicenseFile()

            TxtActivationRequest.Text = activationRequest
            ' The copy, paste, web page and activation code controls are enabled only once a
            ' request exists.
            BtnCopy.IsEnabled = True
            BtnPaste.IsEnabled = True
            BtnActivationPage.IsEnabled = True
            TxtActivationCode.IsEnabled = True

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub TxtActivationCode_TextChanged(sender As Object, e As EventArgs) Handles TxtActivationCode.TextChanged
        ' Activate stays disabled while the code box is blank, as judged by IsBlank.
        BtnActivate.IsEnabled = Not IsBlank(TxtActivationCode.Text)
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        Try
            Clipboard.SetDataObject(TxtActivationRequest.Text)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub BtnPaste_Click(sender As Object, e As EventArgs) Handles BtnPaste.Click
        Try
            TxtActivationCode.Text = Clipboard.GetText()
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

    Private Sub BtnActivationPage_Click(sender As Object, e As EventArgs) Handles BtnActivationPage.Click
        WebServiceHelper.OpenManualRequestUrl()
    End Sub

    Private Sub WPFActivateManually_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' A stored license ID above zero is filled in and focus goes to the password;
            ' otherwise the user starts at the ID field.
            If MLicense.LicenseID > 0 Then
                TxtLicenseID.Text = MLicense.LicenseID.ToString
                TxtPassword.Focus()
            Else
                TxtLicenseID.Focus()
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub

End Class
