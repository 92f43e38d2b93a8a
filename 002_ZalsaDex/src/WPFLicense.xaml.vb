' Runs the license dialog: it shows the current lease or floating-network seat state and lets the
' user activate or deactivate a license, register for a demo, or reach support, upgrade and buy
' pages. The constructor chooses LicenseLevel from internet availability and the shared MLicense
' state, then UpdateGroups decides which panels are visible. Every action (activation,
' deactivation, sub-dialogs, timer ticks, hidden hotkeys and password keywords) changes MLicense,
' NetworkSession or LicenseLevel and then calls UpdateGroups again. The shared Edit method is the
' entry point and guards against opening a second dialog while one is open.
Imports ZalsaDex.UnmanagedLicense
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.ComponentModel
Imports System.Text
Imports System.Collections.Specialized
Imports System.IO
Imports SWK = com.softwarekey
Imports com.softwarekey.Client.Licensing

Partial Public Class WPFLicense
    ''' <summary>
    ''' Shared across instances; Edit sets it before ShowDialog and clears it after, so a second
    ''' Edit call while the modal dialog is open does nothing.
    ''' </summary>
    Private Shared Property WindowActive As Boolean = False
    ''' <summary>
    ''' DataContext is set to Me in the constructor, so XAML bindings can read this property.
    ''' </summary>
    Public Property UriDemoLink As Uri
    ''' <summary>
    ''' Runs every 30 seconds. It is started in the constructor and again by NetworkActivation, and
    ''' stopped on closing and on floating-network deactivation.
    ''' </summary>
    Private WithEvents RefreshTimer As New System.Windows.Threading.DispatcherTimer With {.Interval = New System.TimeSpan(0, 0, 30)}

    ''' <summary>
    ''' Periodic refresh, so seat counts and the "No Available Seats" header follow changes in
    ''' NetworkSession while the window stays open.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTimer.Tick
        UpdateGroups()
    End Sub

    ''' <summary>
    ''' The manual buttons start hidden and the virtual machine check starts on; hotkeys and
    ''' password keywords can change both later.
    ''' </summary>
    Sub New()
        ' The fragment is the lowercased product name, e.g. a name of "QualaTia" gives the
        ' fragment "#qualatia".
        UriDemoLink = New Uri($"https://www.vendor.example/software-demo/#{AppInfo.Name.ToLower}")
        ManualVisible = False
        VirtualizationCheck = True

        InitializeComponent()
        RefreshTimer.Start()
        ' Set after InitializeComponent so bindings to UriDemoLink resolve against this window.
        DataContext = Me

        Me.CurrentLicenseExpDate.ToolTip = AppInfo.Name & " is leased, and this is the date when the lease expires.  After this date the software will no longer be able to run. Renew via Customer Portal or contact support@vendor.example to renew the lease."

        ' A registered user who has no license level is treated as a demo user.
        If IsRegistered() AndAlso LicenseLevel = "None" Then LicenseLevel = "Demo"

        ' Order matters: offline is checked first, then a non-zero Status runs MainStartup, then a
        ' level of "None" leaves everything unchanged, then a valid license runs SetupModules.
        ' Anything else falls back to Demo.
        If Not MWebServiceHelper.IsInternetLive Then
            If IsRegistered() Then LicenseLevel = "Demo"
        ElseIf MLicense.Status <> 0 Then
            MainStartup()
        ElseIf LicenseLevel = "None" Then
        ElseIf MLicense.IsValid Then
            SetupModules()
        Else
            LicenseLevel = "Demo"
        End If
        ' ValidateActivate runs after UpdateGroups has prefilled the activation fields, so the
        ' Activate button's enabled state and tooltip match those values from the start.
        UpdateGroups()
        ValidateActivate()
    End Sub

    ''' <summary>
    ''' Runs once layout is known. It warns if offline, then clamps the window so it fits the
    ''' working area of the screen that contains its top-left corner.
    ''' </summary>
    Private Sub WPFLicense_ContentRendered(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ContentRendered
        IsInternetLive()

        ' Example: with a working-area height of 1040 and a window 1200 tall, Height becomes 1040
        ' and Top moves to the working area's top.
        Dim workingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.FromPoint(New System.Drawing.Point(CInt(Me.Left), CInt(Me.Top))).WorkingArea
        If Me.Height > workingArea.Height Then
            Me.Height = workingArea.Height
            Me.Top = workingArea.Top
        End If
    End Sub

    ''' <summary>
    ''' Shows the connection help text and returns False when offline; the activate and deactivate
    ''' handlers exit early on False.
    ''' </summary>
    Private Function IsInternetLive() As Boolean
        If Not MWebServiceHelper.IsInternetLive Then
            Dim message As String = "A internet connection to HTTPS://secure.vendor.example is required to Manage  " & AppInfo.Name & " Licenses." & Environment.NewLine & Environment.NewLine &
                "You may try testing by opening HTTPS://secure.vendor.example in a internet browser and/or temporarily disabling any firewalls that may be blocking traffic." & Environment.NewLine & Environment.NewLine &
                "If you are still having an issue please contact support@vendor.example"
            ValretroBox.Show(message, "Internet Connection Currently Unavailable")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' A DaysLeft of exactly zero also counts as expired. On expiry it shows the end date, logs it,
    ''' drops LicenseLevel to Demo and returns True.
    ''' </summary>
    Private Function IsExpired() As Boolean
        If MLicense.DaysLeft <= 0 Then
            ValretroBox.Show("The lease (License ID = " & MLicense.LicenseID.ToString & ") expired on " &
                         Format(MLicense.EffectiveEndDate, "MMMM dd, yyyy") & "." & Environment.NewLine & Environment.NewLine &
                         "If you believe this information is inaccurate and you have renewed your lease, then you may need to go through the activation process again to get the license on your computer to update to the date on our server.",
                         "Current Lease Expired")
            ValretroLogAppend("Daysleft <= 0 --> Lease Expired on " & MLicense.EffectiveEndDate)
            LicenseLevel = "Demo"
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Refreshes a single-user license and runs InfoCheckUpdate before the window is constructed,
    ''' because the constructor reads MLicense state. ShowDialog blocks, so the flag is cleared only
    ''' after the window closes.
    ''' </summary>
    Public Shared Sub Edit()
        ValretroLogAppend("Security - Status")
        If Not WindowActive Then
            WindowActive = True
            If MLicense.IsSingleUser Then MLicense.RefreshLicense()
            MLicense.InfoCheckUpdate()
            Dim WinLicsense As New WPFLicense
            WinLicsense.ShowDialog()
            WindowActive = False
        End If
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing while LicenseLevel is still "None" ends the application, which is why the
    ''' unregistered layout labels this button "Exit Application". The timer is stopped so it no
    ''' longer refreshes this window.
    ''' </summary>
    Sub WPFLicense_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If LicenseLevel = "None" Then ExitApplication()
        RefreshTimer.Stop()
    End Sub

    ''' <summary>
    ''' Rebuilds the layout from scratch: it collapses every group, resets the Close button, then
    ''' shows either the not-yet-activated layout (LicenseID not above 0) or the active-license
    ''' layout. The account and offline sections are then added on top of either layout.
    ''' </summary>
    Sub UpdateGroups()
        ' Short-circuit checks guard against Nothing before Customer is read. A known customer who
        ' is not yet registered is saved as registered automatically.
        If MLicense IsNot Nothing AndAlso MLicense.Customer IsNot Nothing AndAlso MLicense.Customer.CustomerID > 0 AndAlso Not IsRegistered() Then RegisterInfoSave()
        ActiveLicenseGroup.Visibility = Visibility.Collapsed
        ActivateLicenseGroup.Visibility = Visibility.Collapsed
        BtnManualActivate.Visibility = Visibility.Collapsed
        BtnManualDeactivate.Visibility = Visibility.Collapsed
        DemoRegisterGroup.Visibility = Visibility.Collapsed
        DemoActivateGroup.Visibility = Visibility.Collapsed
        DemoGroup.Visibility = Visibility.Collapsed
        AccountOwnerInfo.Visibility = Visibility.Collapsed
        BtnClose.Visibility = Visibility.Visible
        BtnClose.Content = "Close"

        ' Without a license: a registered user sees the demo group and no Close button, while an
        ' unregistered user sees the demo activation group and an "Exit Application" button. Both
        ' layouts also show the activation form.
        If Not (MLicense.LicenseID > 0) Then
            If IsRegistered() Then
                DemoGroup.Visibility = Visibility.Visible
                BtnClose.Visibility = Visibility.Collapsed
            Else
                DemoActivateGroup.Visibility = Visibility.Visible
                BtnClose.Content = "Exit Application"
            End If
            ActivateLicenseGroup.Visibility = Visibility.Visible
            If ManualVisible Then BtnManualActivate.Visibility = Visibility.Visible
            ' Prefills the activation form only from non-blank stored values, so text the user has
            ' typed is not wiped by a blank field.
            If MLicense IsNot Nothing Then
                If MLicense.LicenseID > 0 Then NewLicenseID.Text = MLicense.LicenseID.ToString
                If Not IsBlank(MLicense.Password) Then NewLicensePassword.Password = MLicense.Password
                If Not IsBlank(MLicense.User) Then NewLicenseUserName.Text = MLicense.User
                If Not IsBlank(MLicense.Email) Then NewLicenseEmail.Text = MLicense.Email
                If Not IsBlank(MLicense.PCName) Then NewLicensePCName.Text = MLicense.PCName
            End If
            ' The computer description defaults to the machine name whenever it is empty or
            ' whitespace.
            If String.IsNullOrWhiteSpace(NewLicensePCName.Text) Then NewLicensePCName.Text = Environment.MachineName

        Else

            ' Expired takes precedence over seats full when the header is chosen.
            If MLicense.IsExpired Then
                ActiveLicenseGroup.Header = "Expired Current License"
            ElseIf NetworkSession.SeatsFull Then
                ActiveLicenseGroup.Header = "Active Current License - No Available Seats"
            Else
                ActiveLicenseGroup.Header = "Active Current License"
            End If
            ' Offers the demo group when the license is expired or no floating seats are free.
            DemoGroup.VisibilityUpdate(MLicense.IsExpired Or NetworkSession.SeatsFull)
            ActiveLicenseGroup.Visibility = Visibility.Visible
            BtnManualDeactivate.VisibilityUpdate(ManualVisible)
            ' The quantity and activation rows apply to non-floating licenses; the seat and
            ' session rows apply to floating ones.
            CurrentLicenseQuantityGroup.VisibilityUpdate(Not MLicense.IsFloatingNetwork)
            CurrentLicenseAvailableSeatsGroup.VisibilityUpdate(MLicense.IsFloatingNetwork)
            CurrentLicenseSessionIDGroup.VisibilityUpdate(MLicense.IsFloatingNetwork)
            CurrentLicenseActivationsGroup.VisibilityUpdate(Not MLicense.IsFloatingNetwork)
            CurrentLicenseSessionID.Text = NetworkSession.SessionID

            If MLicense IsNot Nothing Then
                CurrentLicenseID.Text = MLicense.LicenseID.ToString
                ' Example text: "QualaTia Pro - Single User".
                CurrentLicenseType.Text = $"{AppInfo.Name} {AppInfo.ProductOptionIDs.Level} - {If(MLicense.IsFloatingNetwork(), "Floating Network", "Single User")}"
                ' Upgrade link rules: QualaTia below Pro or Ult, ZalsaFen below Ult, and
                ' single-user ValretroStack below Ult. Floating ValretroStack below Ult gets the
                ' quote link instead.
                Dim ShowUpgradeLink As Boolean = AppInfo.Name = "QualaTia" AndAlso Not AppInfo.ProductOptionIDs.Level.In("Pro", "Ult")
                Dim ShowUpgradeLinkWind As Boolean = AppInfo.Name = "ZalsaFen" AndAlso Not AppInfo.ProductOptionIDs.Level.In("Ult")
                Dim ShowUpgradeLinkSW As Boolean = AppInfo.Name = "ValretroStack" AndAlso MLicense.IsSingleUser AndAlso Not AppInfo.ProductOptionIDs.Level.In("Ult")
                UpgradeLink.VisibilityUpdate(ShowUpgradeLink OrElse ShowUpgradeLinkWind OrElse ShowUpgradeLinkSW)
                Dim ShowUpgradeLinkSW_Stack As Boolean = AppInfo.Name = "ValretroStack" AndAlso MLicense.IsFloatingNetwork AndAlso Not AppInfo.ProductOptionIDs.Level.In("Ult")
                UpgradeLinkStack.VisibilityUpdate(ShowUpgradeLinkSW_Stack)

                ' License Type 3 shows "Manual Activation" in place of the quantity, and the same
                ' substitution is used for the status below.
                CurrentLicenseQty.Text = If(MLicense.Type = 3, "Manual Activation", MLicense.QuantityOrdered.ToString)
                ' If a certificate is present, the used count is total minus available, e.g. 10
                ' total and 3 available shows 7 used. If seats are full without a certificate,
                ' every seat is shown as used and none available. Otherwise all three counts show
                ' 0.
                If NetworkSession IsNot Nothing AndAlso NetworkSession.Certificate IsNot Nothing Then
                    CurrentLicenseUtilizedSeats.Text = (NetworkSession.Certificate.TotalSeats - NetworkSession.Certificate.SeatsAvailable).ToString
                    CurrentLicenseAvailableSeats.Text = NetworkSession.Certificate.SeatsAvailable.ToString
                    CurrentLicenseTotalSeats.Text = NetworkSession.Certificate.TotalSeats.ToString
                ElseIf NetworkSession.SeatsFull Then
                    CurrentLicenseUtilizedSeats.Text = MLicense.TotalSeats
                    CurrentLicenseAvailableSeats.Text = "0"
                    CurrentLicenseTotalSeats.Text = MLicense.TotalSeats
                Else
                    CurrentLicenseUtilizedSeats.Text = "0"
                    CurrentLicenseAvailableSeats.Text = "0"
                    CurrentLicenseTotalSeats.Text = "0"
                End If


                CurrentLicenseActivations.Text = MLicense.ActivationsRemaining
                ' Fractional days until the end date; anything under 30 (e.g. 29.5) turns the date
                ' red.
                Dim DaysLeft As Double = (MLicense.EffectiveEndDate - Now).TotalDays
                CurrentLicenseExpDate.Foreground = If(DaysLeft < 30, Media.Brushes.Red, Media.Brushes.DarkGreen)
                CurrentLicenseExpDate.Text = Format(MLicense.EffectiveEndDate, "MMMM dd, yyyy")
                CurrentLicenseStatus.Text = If(MLicense.Type = 3, "Manual Activation", MLicense.Status.ToString)
                CurrentLicenseActivationsGroup.VisibilityUpdate(Not MLicense.IsFloatingNetwork)
            End If


        End If
        ' Shown in both layouts whenever a customer record with a positive ID exists.
        If MLicense IsNot Nothing AndAlso MLicense.Customer IsNot Nothing AndAlso MLicense.Customer.CustomerID > 0 Then
            AccountOwnerInfo.Visibility = Visibility.Visible
            With MLicense.Customer
                AccountOwner.Text = .FirstName & " " & .LastName
                AccountID.Text = .CustomerID
                AccountCompany.Text = .CompanyName
                AccountEmail.Text = .Email
                AccountPhone.Text = .Phone
                ' Parts are joined with single spaces, so blank parts leave doubled spaces.
                AccountAddress.Text = .Address1 & " " & .Address2 & " " & .City & " " & .StateProvince & " " & .PostalCode & " " & .Country
            End With
        End If
        ' When offline, the demo group is always shown, even over the active-license layout, so
        ' the user can still continue.
        If Not MWebServiceHelper.IsInternetLive() Then
            DemoGroup.Visibility = Visibility.Visible
        End If
        ' Resizes the window after the visibility changes above.
        Me.SizeToContent = SizeToContent.WidthAndHeight
    End Sub


    ''' <summary>
    ''' When True, the manual activate and deactivate buttons are shown. It is set by Alt+M or the
    ''' "manual" password keyword.
    ''' </summary>
    Private Property ManualVisible As Boolean
    ''' <summary>
    ''' When False, SingleUserActivation skips the virtual machine refusal. It is cleared by Alt+V,
    ''' Alt+P or the "mac" password keyword.
    ''' </summary>
    Private Property VirtualizationCheck As Boolean

    ''' <summary>
    ''' Hidden shortcuts: Alt+V silently disables the VM check, Alt+P disables it and shows a
    ''' confirmation, Alt+M reveals the manual buttons, and Alt+Shift+R runs the rebuild. The
    ''' rebuild combination is tested last, after the single-letter Alt keys.
    ''' </summary>
    Private Sub WPFDeactivateOnline_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles Me.PreviewKeyDown
        If WPF.IsAltDown(e, Input.Key.V) Then
            VirtualizationCheck = False
        ElseIf WPF.IsAltDown(e, Input.Key.P) Then
            VirtualizationCheck = False
            ValretroBox.Show($"Parallels Desktop for Mac is now allowed.{vbCrLf}You may now active your License normally.", "Parallels Desktop for Mac")
        ElseIf WPF.IsAltDown(e, Input.Key.M) Then
            ManualVisible = True
            UpdateGroups()
        ElseIf WPF.IsAltDown(e) AndAlso WPF.IsShiftDown(e) AndAlso WPF.IsKeyDown(e, Input.Key.R) Then
            FailSafeRebuild()
        End If
    End Sub

    ''' <summary>
    ''' Online deactivation is attempted only for single-user licenses, and any error is swallowed
    ''' so the local cleanup still runs. The method clears the license info, removes the registry
    ''' entries, replaces MLicense with a fresh instance and refreshes the layout from it.
    ''' </summary>
    Private Sub FailSafeRebuild()
        Try
            If MLicense.IsSingleUser Then MLicense.DeactivateOnline()
        Catch ex As Exception

        End Try
        MLicense.ClearLicenseInfo()
        MLicense.RemoveLicenseRegistry()
        MLicense = New UnmanagedLicense.UnmanagedLicense
        UpdateGroups()
    End Sub

    ''' <summary>
    ''' Modal sub-dialog; UpdateGroups runs after it closes because the dialog may have changed the
    ''' license state.
    ''' </summary>
    Private Sub BtnManualDeactivate_Click(sender As Object, e As RoutedEventArgs) Handles BtnManualDeactivate.Click
        Dim DeactivateForm As New WPFDeActivateManually
        DeactivateForm.ShowDialog()
        UpdateGroups()
    End Sub


    ''' <summary>
    ''' Same pattern as manual deactivation: show the modal dialog, then refresh the layout.
    ''' </summary>
    Private Sub BtnManualActivate_Click(sender As Object, e As RoutedEventArgs) Handles BtnManualActivate.Click
        Dim ActivateForm As New WPFActivateManually
        ActivateForm.ShowDialog()
        UpdateGroups()
    End Sub

    ''' <summary>
    ''' Proxy settings can affect later online calls; the layout is refreshed after the dialog
    ''' closes.
    ''' </summary>
    Private Sub ProxyServer_Button_Click(sender As Object, e As RoutedEventArgs) Handles BtnManualProxy.Click
        Dim ProxyForm As New WPFProxyCredentialForm
        ProxyForm.ShowDialog()
        UpdateGroups()
    End Sub


    ''' <summary>
    ''' Builds an HTML page holding a POST form with one hidden input per collection entry, plus a
    ''' script that submits it as soon as the page loads. The script looks the form up as
    ''' document.PostForm, so formID must stay "PostForm". Values are concatenated directly into the
    ''' attributes.
    ''' </summary>
    Private Shared Function PreparePOSTForm(url As String, data As NameValueCollection) As String
        Const formID As String = "PostForm"
        Dim strForm As New StringBuilder()
        strForm.Append("<form id=""" & formID & """ name=""" &
        formID & """ action=""" & url &
        """ method=""POST"">")
        For Each key As String In data
            strForm.Append("<input type=""hidden"" name=""" & key &
            """ value=""" & data(key) & """>")
        Next
        strForm.Append("</form>")
        Dim strScript As New StringBuilder()
        strScript.Append("<script language='javascript'>")
        strScript.Append("var vPostForm = document.PostForm;")
        strScript.Append("vPostForm.submit();")
        strScript.Append("</" & "script>")
        Return strForm.ToString() & strScript.ToString()
    End Function

    ''' <summary>
    ''' Posts the trimmed first name, last name and email, and overwrites localFile with the
    ''' generated page.
    ''' </summary>
    Private Sub BuildDemoLink(url As String, localFile As String)
        Dim data As NameValueCollection = New NameValueCollection()
        data.Add("inf_field_FirstName", inf_field_FirstName.Text.Trim())
        data.Add("inf_field_LastName", inf_field_LastName.Text.Trim())
        data.Add("inf_field_Email", inf_field_Email.Text.Trim())
        Dim FinalForm As String = PreparePOSTForm(url, data)
        File.WriteAllText(localFile, FinalForm)
    End Sub

    ''' <summary>
    ''' Writes the auto-submitting page next to the application and opens it through the shell, so
    ''' the default browser posts the signup form.
    ''' </summary>
    Private Sub DemoSignup_Click(sender As Object, e As RoutedEventArgs) Handles DemoSignup.Click
        Dim LocalFile As String = AppInfo("Demo.html")
        Dim URI As String = "https://YOUR-ACCOUNT.infusionsoft.com/app/form/process/YOUR-FORM-ID"
        BuildDemoLink(URI, LocalFile)
        Process.Start(LocalFile)
    End Sub

    ''' <summary>
    ''' The Tag holds "Valid" or "Invalid", the same markers ValidateActivate puts on the activation
    ''' fields.
    ''' </summary>
    Private Sub DemoPasswordBox_PasswordChanged(sender As Object, e As RoutedEventArgs) Handles DemoPasswordBox.PasswordChanged
        DemoPasswordBox.Tag = If(IsBlank(DemoPasswordBox.Password), "Invalid", "Valid")
    End Sub

    ''' <summary>
    ''' Pressing Enter in the password box behaves like clicking the demo activation button.
    ''' </summary>
    Private Sub DemoPasswordBox_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles DemoPasswordBox.PreviewKeyDown
        If e.Key = Input.Key.Return Then DemoActivate_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The input is lowercased before the comparison, so case is ignored. A match saves the
    ''' registration and refreshes the layout; a miss shows the error, clears the box and refocuses
    ''' it.
    ''' </summary>
    Private Sub DemoActivate_Click(sender As Object, e As RoutedEventArgs) Handles DemoActivation.Click
        If DemoPasswordBox.Password.ToLower = "demo-password-placeholder" Then
            RegisterInfoSave()
            UpdateGroups()

        Else
            InvalidPassword.Visibility = Visibility.Visible
            DemoPasswordBox.Password = ""
            DemoPasswordBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Only closes the window; the Closing handler exits the application just when LicenseLevel is
    ''' still "None".
    ''' </summary>
    Private Sub BtnDemoLaunch_Click(sender As Object, e As RoutedEventArgs) Handles BtnDemoLaunch.Click
        Me.Close()
    End Sub

    Private Sub BuyNow(sender As Object, e As EventArgs) Handles BtnBuyNow.Click
        Process.Start(AppInfo.BuyNowLink)
    End Sub

    Private Sub NewLicenseID_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles NewLicenseID.PreviewKeyDown
        TextBoxValidator.IntegerNoSign(sender, e)
    End Sub

    ''' <summary>
    ''' The password box doubles as a keyword entry. "manual", "mac" and "rebuildall" (matched
    ''' case-insensitively) are cleared and acted on, and Exit Sub skips validation for them. Every
    ''' other change falls through to validation.
    ''' </summary>
    Private Sub Activate_TextChanged(sender As Object, e As EventArgs) Handles NewLicenseID.TextChanged, NewLicenseUserName.TextChanged, NewLicenseEmail.TextChanged, NewLicensePCName.TextChanged, NewLicensePassword.PasswordChanged
        Select Case NewLicensePassword.Password.ToLower
            Case "manual"
                NewLicensePassword.Password = ""
                ManualVisible = True
                UpdateGroups()
                Exit Sub
            Case "mac"
                NewLicensePassword.Password = ""
                VirtualizationCheck = False
                ValretroBox.Show($"Parallels Desktop for Mac is now allowed.{vbCrLf}You may now activate your License normally.", "Parallels Desktop for Mac")
                Exit Sub
            Case "rebuildall"
                NewLicensePassword.Password = ""
                FailSafeRebuild()
                Exit Sub
        End Select
        ' Once the ID passes 6 characters, a simulated Backspace removes one character, e.g.
        ' typing a seventh digit takes it away again.
        If NewLicenseID.Text.Count > 6 Then Forms.SendKeys.SendWait("{BACKSPACE}")
        ValidateActivate()
    End Sub
    ''' <summary>
    ''' Although named for the password, this handles the computer description losing focus,
    ''' restoring the machine name if the field was emptied.
    ''' </summary>
    Private Sub NewLicensePassword_LostFocus(sender As Object, e As RoutedEventArgs) Handles NewLicensePCName.LostFocus
        If String.IsNullOrWhiteSpace(NewLicensePCName.Text) Then NewLicensePCName.Text = Environment.MachineName
        ValidateActivate()
    End Sub

    ''' <summary>
    ''' Recomputes every rule on each change. The ID must be exactly 6 characters and start with
    ''' "2": "212345" passes, "21234" fails on length and "312345" fails on the prefix. All failure
    ''' messages are collected into the button tooltip.
    ''' </summary>
    Private Sub ValidateActivate()
        Dim bOK As Boolean = True
        Dim sTT As String = ""
        NewLicenseID.Tag = "Valid"
        NewLicensePassword.Tag = "Valid"
        NewLicenseUserName.Tag = "Valid"
        NewLicenseEmail.Tag = "Valid"
        If NewLicenseID.Text.Count <> 6 Then
            bOK = False
            NewLicenseID.Tag = "Invalid"
            sTT &= "License ID must be 6 Numbers long" & Environment.NewLine
        End If
        If NewLicenseID.Text.Count = 0 OrElse NewLicenseID.Text.Substring(0, 1) <> "2" Then
            bOK = False
            NewLicenseID.Tag = "Invalid"
            sTT &= "License ID must start with the number 2" & Environment.NewLine
        End If
        ' An empty ID is not marked red even though the button stays disabled; blank email gets
        ' the same treatment at the email check below.
        If NewLicenseID.Text.Count = 0 Then NewLicenseID.Tag = "Valid"
        If IsBlank(NewLicensePassword.Password) Then
            bOK = False
            NewLicensePassword.Tag = "Invalid"
            sTT &= "Password is required" & Environment.NewLine
        End If
        If IsBlank(NewLicenseUserName.Text) Then
            bOK = False
            sTT &= "Valid End User Name is required" & Environment.NewLine
        End If
        If IsBlank(NewLicenseEmail.Text) OrElse Not EmailValidator.IsValid(NewLicenseEmail.Text) Then
            bOK = False
            NewLicenseEmail.Tag = If(IsBlank(NewLicenseEmail.Text), "Valid", "Invalid")
            sTT &= "Valid Email is required" & Environment.NewLine
        End If
        If IsBlank(NewLicensePCName.Text) Then
            bOK = False
            sTT &= "Computer description is required" & Environment.NewLine
        End If

        ' The user name and computer description affect only the button and tooltip; they receive
        ' no Tag.
        BtnActivate.IsEnabled = bOK
        If sTT = "" Then sTT = "Click to activate the above license on this computer (there is a limited number of activations allowed per year)"
        BtnActivate.ToolTip = sTT
    End Sub
    ''' <summary>
    ''' Copies the form into the shared MLicense before activation. CInt converts the ID text, and
    ''' BtnActivate is enabled only after ValidateActivate's checks pass.
    ''' </summary>
    Private Sub BuildMLicenseFromForm()
        MLicense.LicenseID = CInt(NewLicenseID.Text)
        MLicense.Password = NewLicensePassword.Password
        MLicense.User = NewLicenseUserName.Text
        MLicense.Email = NewLicenseEmail.Text
        MLicense.PCName = NewLicensePCName.Text

        ValretroLogAppend("Activate License")
        MLicense.ValretroLogAppendLicenseInfo()
    End Sub

    ''' <summary>
    ''' Requires internet, then loads the form into MLicense and calls InfoCheckUpdate; the license
    ''' type decides the path. When neither type applies, the method explains why (product option 0,
    ''' a product name other than this app, or anything else) and clears the license info.
    ''' </summary>
    Private Sub BtnActivate_Click(sender As Object, e As RoutedEventArgs) Handles BtnActivate.Click
        If Not IsInternetLive() Then Exit Sub
        BuildMLicenseFromForm()
        MLicense.InfoCheckUpdate()

        If MLicense.IsSingleUser Then
            SingleUserActivation()
        ElseIf MLicense.IsFloatingNetwork Then
            NetworkActivation()
        ElseIf MLicense.ProductOption.ProdOptionID = 0 Then
            ValretroBox.Show("Please double check the License ID and Password.", "Invalid Activation Information")
            MLicense.ClearLicenseInfo()
        ElseIf MLicense.Product.ProductName <> AppInfo.Name Then
            ValretroBox.Show("The License ID entered is for the incorrect product: " & MLicense.Product.ProductName & Environment.NewLine & Environment.NewLine &
                         "Please enter a valid " & AppInfo.Name & " License ID and Password.", "Invalid " & AppInfo.Name & " License ID")
            MLicense.ClearLicenseInfo()
        Else
            ValretroBox.Show("This license number appears to be invalid, please try again. If this is a renewal of the software, typically you won't be using the license # associated with the renewal, you will usually use your original license #.")
            MLicense.ClearLicenseInfo()
        End If

        UpdateGroups()
    End Sub

    ''' <summary>
    ''' Single-user licenses go through the confirmed deactivation. Floating licenses close the
    ''' session, stop the timer and clear the local info. Any other type drops LicenseLevel to Demo.
    ''' </summary>
    Private Sub BtnDeactivate_Click(sender As Object, e As RoutedEventArgs) Handles BtnDeactivate.Click
        If Not IsInternetLive() Then Exit Sub
        If MLicense.IsSingleUser Then
            SingleUserDeactivation()
        ElseIf MLicense.IsFloatingNetwork Then
            NetworkSession.Close()
            RefreshTimer.Stop()
            MLicense.ClearLicenseInfo()
        Else
            ValretroBox.Show($"This license number appears to be invalid, please try again. {Environment.NewLine} If this is a renewal of the software, typically you won't be using the license # associated with the renewal, you will usually use your original license #.")
            LicenseLevel = "Demo"
        End If
        UpdateGroups()
    End Sub

    ''' <summary>
    ''' Refuses activation on a detected virtual machine unless the check was disabled or the type
    ''' is the one VirtualMachineType value the condition exempts. A refusal logs the VM type,
    ''' removes the license registry data and closes the window. Exceptions from activation are
    ''' caught, so control returns to the caller, which refreshes the layout.
    ''' </summary>
    Private Sub SingleUserActivation()
        Try
            If VirtualizationCheck AndAlso VMValidation.IsVirtual AndAlso VMValidation.Type <> SWK.Client.Licensing.VirtualMachineValidation.VirtualMachineType.Parallels Then
                ValretroBox.Show($"Error, a single user license is being used on a Virtual Machine installation which is not allowed as part of Valretro’s End User License Agreement (EULA).{Environment.NewLine} Please contact support@vendor.example if you feel this is in error.", AppInfo.Name, MessageBoxButton.OK, MessageBoxImage.Information)
                ValretroLogAppend($"Single user license on a Virtual Machine ({VMValidation.Type}).")
                MLicense.RemoveLicenseRegistry()
                Close()
                Exit Sub
            Else
                MLicense.Activate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When ActivationsRemaining is the string "0", OrElse skips the confirmation prompt and
    ''' deactivates directly; otherwise deactivation needs a Yes answer.
    ''' </summary>
    Private Sub SingleUserDeactivation()
        Dim AreYouSureHere As String = $"This option is used to deactivate the license on this computer, so that it may be activated on another computer.{Environment.NewLine}{Environment.NewLine}The deactivate option can only be used 6 times per year for each license ({MLicense.RemainingDeactivations} dectivations remain)."
        If MLicense.ActivationsRemaining = "0" OrElse ValretroBox.Show(AreYouSureHere, "Deactivate License?", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
            MLicense.Deactivate()
        End If
    End Sub

    ''' <summary>
    ''' The timer is restarted so seat information refreshes while the session is open.
    ''' </summary>
    Private Sub NetworkActivation()
        NetworkSession.Open()

        RefreshTimer.Start()
    End Sub

    Private Sub ActiveUsers_RequestNavigate(sender As Object, e As Navigation.RequestNavigateEventArgs)
        NetworkSession.ShowActiveSessions()
    End Sub
    ''' <summary>
    ''' Builds a mailto subject, e.g. "License Support" with customer 42 and license 212345 gives
    ''' "License Support - Customer ID (42) - License ID (212345)". Each suffix is added only when
    ''' its ID is present.
    ''' </summary>
    Private Sub HyperLinkMail(subject As String)
        Dim email As String = "mailto:support@vendor.example"
        email &= $"?subject={subject}"
        If Not IsBlank(AccountID.Text) Then email &= $" - Customer ID ({AccountID.Text})"
        If MLicense.LicenseID > 0 Then email &= $" - License ID ({MLicense.LicenseID.ToString})"
        Process.Start(email)
    End Sub

    Private Sub Hyperlink_RequestNavigate2(sender As Object, e As Navigation.RequestNavigateEventArgs)
        HyperLinkMail("License Support")
        ' Marking the event handled stops the hyperlink from also navigating to its own
        ' NavigateUri.
        e.Handled = True
    End Sub
    Private Sub Hyperlink_RequestNavigate3(sender As Object, e As Navigation.RequestNavigateEventArgs)
        ' Used by the quote link that UpdateGroups shows to floating ValretroStack licenses below
        ' Ult.
        HyperLinkMail("Quote for ValretroStack Floating Network Upgrade")
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Opens the hyperlink's own address through the shell and marks the event handled.
    ''' </summary>
    Private Sub Hyperlink_RequestNavigate(sender As Object, e As Navigation.RequestNavigateEventArgs)
        Process.Start(e.Uri.AbsoluteUri)
        e.Handled = True
    End Sub


End Class
