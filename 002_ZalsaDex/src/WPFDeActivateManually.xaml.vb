' Runs a two-step manual deactivation of the installed license through SecurityLibrary.MLicense.
' Generating a request resets the session code, builds the request text and saves the current
' session code in OldSessionCode. It then enables the copy, paste, web-page and response controls.
' Deactivating restores that saved code before processing the pasted response. After a successful
' license file write, it clears the session and license info, posts the event, removes the
' registry entry and closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports com.softwarekey.Client.Licensing

Public Class WPFDeActivateManually
#Region "Private Sub"
    Private Sub BtnDeActivate_Click(sender As Object, e As EventArgs) Handles BtnDeActivate.Click
        Try
            ' The response has to be processed under the session code that was current when the
            ' request was built, which BtnGenerateRequest_Click stored in OldSessionCode.
            SecurityLibrary.MLicense.CurrentSessionCode = SecurityLibrary.MLicense.OldSessionCode
            Dim success As Boolean = SecurityLibrary.MLicense.ProcessDeactivateInstallationResponse(TxtActivationCode.Text)

            ' On a rejected response nothing local is changed, so the user can paste a corrected
            ' code and try again.
            If success = False Then
                ValretroBox.Show("Deactivation Failed.  Reason: " & Convert.ToString(SecurityLibrary.MLicense.LastError.ErrorString),
                        "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            End If

            ' Processing the response does not persist anything by itself; local license data is
            ' cleared only after the license file is written successfully.
            If SecurityLibrary.MLicense.WriteLicenseFile = True Then
                SecurityLibrary.MLicense.ResetSessionCode()
                SecurityLibrary.MLicense.ClearLicenseInfo()
                SecurityLibrary.PostSingleData("Deactivate Manual")
                SecurityLibrary.MLicense.RemoveLicenseRegistry()
                ValretroBox.Show("Deactivation Successful!",
                        "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.None, "Yes", "No", "Cancel")
                Me.Close()
            Else
                ' A failed write is still reported through PostSingleData, under a separate label
                ' from the success case.
                SecurityLibrary.PostSingleData("Deactivate Manual Failed")
                ValretroBox.Show("Activation Failed.  Reason: " & Convert.ToString(SecurityLibrary.MLicense.LastError.ErrorString),
                        "Manual Activation", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
            End If
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub BtnGenerateRequest_Click(sender As Object, e As EventArgs) Handles BtnGenerateRequest.Click
        Dim licenseID As Integer = 0
        Dim password As String = TxtPassword.Text  '  This retains the cased version of the password
        Try
            ' The checks run in order: empty ID, then non-numeric ID, then empty password. Focus
            ' goes to the first field that fails.
            If TxtLicenseID.Text = "" Then
                ValretroBox.Show("Please enter a License ID.",
                        "Deactivation", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                TxtLicenseID.Focus()
                Exit Sub
            End If
            ' TryParse rejects text such as "12a" and numbers beyond the Integer range such as
            ' "99999999999".
            If Not Integer.TryParse(TxtLicenseID.Text, licenseID) Then
                ValretroBox.Show("The License ID may only contain numbers.",
                        "Deactivation", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                TxtLicenseID.Focus()
                Exit Sub
            End If
            If TxtPassword.Text = "" Then
                ValretroBox.Show("Please enter a password.",
                        "Deactivation", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                TxtPassword.Focus()
                Exit Sub
            End If
            ' A fresh session code is created before the request is built, so each generated
            ' request gets its own code.
            SecurityLibrary.MLicense.ResetSessionCode()
            Dim deactivationRequest As String = SecurityLibrary.MLicense.GetDeactivateInstallationRequest()
            ' This is saved after the request is built, so BtnDeActivate_Click can restore the
            ' exact code this request was made with.
            SecurityLibrary.MLicense.OldSessionCode = SecurityLibrary.MLicense.CurrentSessionCode
            TxtActivationRequest.Text = deactivationRequest
            BtnCopy.IsEnabled = True
            BtnPaste.IsEnabled = True
            BtnActivationPage.IsEnabled = True
            TxtActivationCode.IsEnabled = True
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub TxtActivationCode_TextChanged(sender As Object, e As EventArgs) Handles TxtActivationCode.TextChanged
        ' Deactivate is clickable only while the response box holds any text, including text that
        ' is pasted.
        If TxtActivationCode.Text <> "" Then
            BtnDeActivate.IsEnabled = True
        Else
            BtnDeActivate.IsEnabled = False
        End If
    End Sub
    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopy.Click
        Try
            System.Windows.Clipboard.SetDataObject(TxtActivationRequest.Text)
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub BtnPaste_Click(sender As Object, e As EventArgs) Handles BtnPaste.Click
        Try
            TxtActivationCode.Text = System.Windows.Clipboard.GetText
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    Private Sub BtnActivationPage_Click(sender As Object, e As EventArgs) Handles BtnActivationPage.Click
        UnmanagedLicense.WebServiceHelper.OpenManualRequestUrl()
    End Sub
    Private Sub WPFDeActivateManually_Loaded(sender As Object, e As RoutedEventArgs)
        Try
            ' A stored license ID above zero prefills both credential boxes; otherwise the cursor
            ' goes to the empty ID box.
            If SecurityLibrary.MLicense.LicenseID > 0 Then
                TxtLicenseID.Text = SecurityLibrary.MLicense.LicenseID.ToString
                TxtPassword.Text = SecurityLibrary.MLicense.Password
            Else
                TxtLicenseID.Focus()
            End If

        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
#End Region
End Class
