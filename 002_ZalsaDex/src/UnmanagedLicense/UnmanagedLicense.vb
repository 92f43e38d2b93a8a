Imports System.IO
Imports System.Security.Principal
Imports System.Windows
Imports Microsoft.Win32
Imports com.softwarekey.Client.Licensing
Imports com.softwarekey.Client.WebService

Namespace UnmanagedLicense
Public Class UnmanagedLicense
    Inherits WritableLicense

    Private Const RefreshLicenseAlwaysRequired As Boolean = False
    Private Property RefreshLicenseRequireFrequency As Integer = 7
    Private Const m_trialDays As Integer = 30

    Private _LastLicenseID As Integer

    Private Structure LicenseInfo
        Private Shared ReadOnly Category As String = "LicenseInformation"
        Public Shared ReadOnly Password As New Setting(Category, "Password", "")
        Public Shared ReadOnly User As New Setting(Category, "User", "")
        Public Shared ReadOnly Email As New Setting(Category, "Email", "")
        Public Shared ReadOnly PCName As New Setting(Category, "PCName", "")
        Public Shared ReadOnly OldSessionCode As New Setting(Category, "OldSessionCode", "")
        Public Shared ReadOnly Type As New Setting(Category, "Type", "0")
        Public Shared ReadOnly TotalSeats As New Setting(Category, "TotalSeats", "0")
    End Structure

    Sub New()
        MyBase.New(LicenseConfiguration.EncryptionKey, True, True, AppInfo.ProductID, "", LicenseConfiguration.SystemIdentifierAlgorithms)
        AddLicenseRegistry()
    End Sub

    Private ReadOnly Property IsRefreshLicenseAttemptDue() As Boolean
        Get
            Dim DaysSinceSignature = DateTime.UtcNow.Subtract(SignatureDate)

            Return (RefreshLicenseRequireFrequency > 0 AndAlso
                    DaysSinceSignature.TotalDays > RefreshLicenseRequireFrequency)
        End Get
    End Property

    ''' <summary>
    ''' Updates the temporary license file data so that it doesn't cause problems later if it becomes active
    ''' This includes password, email, PC name, old session code and type.
    ''' </summary>

    Private Sub UpdateUserInfoFromFile()
        If IsBlank(Password) AndAlso Not IsBlank(UserDefinedString1) Then Password = UserDefinedString1
        If IsBlank(Email) AndAlso Not IsBlank(UserDefinedString2) Then Email = UserDefinedString2
        If IsBlank(PCName) AndAlso Not IsBlank(UserDefinedString3) Then PCName = UserDefinedString3
        If IsBlank(OldSessionCode) AndAlso Not IsBlank(UserDefinedString4) Then OldSessionCode = UserDefinedString4
        If Type > 0 AndAlso UserDefinedNumber2 > 0 Then Type = UserDefinedNumber2
    End Sub

    ''' <summary>
    ''' Is the last non zero LicenseID if it has not been cleared and/or has never been set.
    ''' </summary>

    Public ReadOnly Property LastLicenseID() As Integer
        Get
            Return If(_LastLicenseID > 0, _LastLicenseID, LicenseID)
        End Get
    End Property

    ''' <summary>
    ''' This is overridden to keep track of the last non zero LicenseID.
    ''' Needed to help deal with buggy client libarary that zeros the licenseID
    ''' when it detects a duplicate and then refuses to allow the use of the 
    ''' license without entering a valid licenseid & password
    ''' </summary>

    Public Overrides Property LicenseID As Integer
        Get
            Return MyBase.LicenseID
        End Get
        Set(value As Integer)
            If value > 0 Then _LastLicenseID = value
            MyBase.LicenseID = value
            UpdateTeamViewerID()
        End Set
    End Property

    ''' <summary>
    ''' Update the ID for TeamViewer in the registry.  Normally this is left alone to auto generate
    ''' but when an IT department sets this value manually using a customer domain and the license id
    ''' is reset, this causes a problem.
    ''' </summary>
    ''' <remarks>Cannot use a customer domain defined, even if left blank, and always generate them
    ''' for each user (this is by design).
    ''' </remarks>

    Public Sub UpdateTeamViewerID()
        Dim LicenseIDstring As String = If(LicenseID > 0, LicenseID.ToString, "Demo")
        Dim ID As String = $"{LicenseIDstring} - {WindowsIdentity.GetCurrent.Name}"
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\TeamViewer", "Meeting_UserName", ID)
    End Sub

    Friend Property Type() As Integer
        Get
            Return If(LicenseInfo.Type.Value = "3", LicenseType.ProprietaryTesting, LicenseType.nonProprietary)
        End Get
        Set(value As Integer)
            LicenseInfo.Type.Value = CStr(value)
        End Set
    End Property

    Friend Property Password() As String
        Get
            Return IntegrationEncryption.Decrypt(LicenseInfo.Password.Value)
        End Get
        Set(value As String)
            LicenseInfo.Password.Value = IntegrationEncryption.Encrypt(value)
        End Set
    End Property

    Friend Property User() As String
        Get
            Return LicenseInfo.User.Value
        End Get
        Set(value As String)
            LicenseInfo.User.Value = value
        End Set
    End Property

    Friend Property Email() As String
        Get
            Return LicenseInfo.Email.Value
        End Get
        Set(value As String)
            LicenseInfo.Email.Value = value
        End Set
    End Property

    Friend Property PCName() As String
        Get
            Return LicenseInfo.PCName.Value
        End Get
        Set(value As String)
            LicenseInfo.PCName.Value = value
        End Set
    End Property

    Friend Property OldSessionCode() As String
        Get
            Return LicenseInfo.OldSessionCode.Value
        End Get
        Set(value As String)
            LicenseInfo.OldSessionCode.Value = value
        End Set
    End Property

    Friend Property TotalSeats() As String
        Get
            Return LicenseInfo.TotalSeats.Value
        End Get
        Set(value As String)
            LicenseInfo.TotalSeats.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Returns true if the current date is greater than the expiration date
    ''' </summary>

    Friend ReadOnly Property IsExpired() As Boolean
        Get
            Return EffectiveEndDate < Now
        End Get
    End Property

    ''' <summary>
    ''' Rerturns true if the PlusLM xml file says SingleUser.  False if it is missing or has another value
    ''' </summary>

    Public Function IsSingleUser() As Boolean
        Return AppInfo.ProductOptionIDs.Type = "SingleUser"
    End Function

    Public Function IsFloatingNetwork() As Boolean
        Return AppInfo.ProductOptionIDs.Type = "Network"
    End Function

    Friend Property Status() As WebServiceCall.SOLOServerLicenseStatus = WebServiceCall.SOLOServerLicenseStatus.None

    Friend ReadOnly Property DaysLeft() As Long
        Get
            Dim Days As Long = DateDiff(DateInterval.Day, Now, SecurityLibrary.MLicense.EffectiveEndDate)
            ValretroLogAppend("Days Left = " & Str(Days), False)
            Return Days
        End Get
    End Property

    Private Property RemainingActivations() As Integer = 0

    Friend Property RemainingDeactivations() As Integer = 0

    Friend ReadOnly Property ActivationsRemaining() As String
        Get
            If Type = LicenseType.ProprietaryTesting Then
                Return "0"
            ElseIf RemainingDeactivations = -1 Then
                Return "Unlimited"
            Else
                Dim Remaining = RemainingDeactivations + RemainingActivations
                Return If(Remaining >= 0, Remaining.ToString, "0")
            End If
        End Get
    End Property

    Public Sub ValretroLogAppendLicenseInfo()
        ValretroLogAppend("License Info:", False)
        ValretroLogAppend("  ID                 = " & LicenseID.ToString, False)
        ValretroLogAppend("  Email              = " & Email, False)
        ValretroLogAppend("  Description        = " & PCName, False)
        ValretroLogAppend("  Type               = " & Type.ToString, False)
        ValretroLogAppend("  Product ID         = " & Product.ProductID.ToString, False)
        ValretroLogAppend("  Product Option ID  = " & ProductOption.ProdOptionID.ToString, False)
        ValretroLogAppend("  Effective End Date = " & EffectiveEndDate.ToString, False)
    End Sub

#Region "Registry/File Aliases"

    Friend Property LicenseFilePath() As String = AppInfo("License.xml")
    Private Property AliasFilePath As String = AppInfo("LicenseAlias1.xml")
    Private Property AliasRegPath1 As String = "Software\" & AppInfo.Name & "\UnmanagedLicense"
    ' Older versions written directly by software kit library.  See RevBeforeAliasChange
    Private Property AliasRegPathOld() As String = "Software\\Classes\\CLSID\\{2315723E-63FC-4892-A719-92879798E60B}"
    Private Property AliasRegPath2 As String = $"Software\Classes\CLSID\{{{AppInfo.GUID}}}"
    Private Property UseEncriptionFile() As Boolean = True

    ''' <summary>
    ''' Adds Aliases to the license so that the license can be found on this PC as long as they
    ''' exist, even if the information is changed.  An attempt to delete the file and the registry entires
    ''' is made when the user manually deactivates the license to prevent the case were user deletes the 
    ''' primary file.  Otherwise a copy of the license is available and is restored by searching the alias
    ''' location.
    ''' </summary>

    Private Sub AddLicenseRegistry()
        AddAlias(New LicenseFileSystemAlias(AliasFilePath, LicenseConfiguration.EncryptionKey, UseEncriptionFile))

        AddAlias(New LicenseWindowsRegistryAlias(AliasRegPath1,
                                            LicenseConfiguration.EncryptionKey,
                                            UseEncriptionFile,
                                            RegistryHive.CurrentUser,
                                            "LicenseAlias2"))
        AddAlias(New LicenseWindowsRegistryAlias(AliasRegPath2,
                                            LicenseConfiguration.EncryptionKey,
                                            UseEncriptionFile,
                                            RegistryHive.CurrentUser,
                                            "Version"))
    End Sub

    Public Sub RemoveLicenseRegistry()
        ' Delete files
        File.Delete(LicenseFilePath)
        File.Delete(AliasFilePath)

        ' Delete registry entries
        Dim W1 As New LicenseWindowsRegistryAlias(AliasRegPath1,
                                            LicenseConfiguration.EncryptionKey,
                                            UseEncriptionFile,
                                            RegistryHive.CurrentUser,
                                            "LicenseAlias2")
        W1.DeleteAlias()

        ' Delete registry entries
        Dim W2 As New LicenseWindowsRegistryAlias(AliasRegPath2,
                                            LicenseConfiguration.EncryptionKey,
                                            UseEncriptionFile,
                                            RegistryHive.CurrentUser,
                                            "Version")
        W2.DeleteAlias()

        ' Older versions written directly by software kit library.  See RevBeforeAliasChange
        ' Delete registry entries
        Dim W3 As New LicenseWindowsRegistryAlias(AliasRegPathOld,
                                            LicenseConfiguration.EncryptionKey,
                                            UseEncriptionFile,
                                            RegistryHive.CurrentUser,
                                            "Version")
        W3.DeleteAlias()

    End Sub

    Public Function WriteLicenseFile() As Boolean
        If MyBase.WriteLicenseFile(LicenseFilePath) Then
            ValretroLogAppend("Write License File Successful: " & AppInfo.AppPath, False)
            Return True
        Else
            ValretroLogAppend("Write License File Failed: " & AppInfo.AppPath, False)
            PostSingleData("Write License File Failed")
            ValretroBox.Show("Unable to save License Information to the drive, therefore you will have to " &
                      "enter this data each time you launch the software.  Most likely you do not have write privileges to the directory " & AppInfo.AppPath,
                      "", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
            Return False
        End If
    End Function

    Public Function LoadFile() As Boolean
        Dim results = MyBase.LoadFile(LicenseFilePath)
        UpdateUserInfoFromFile()
        If Not results Then results = CreateFreshTrial()
        Return results
    End Function

#End Region

#Region " Validation Routines "

    ''' <summary>
    ''' Licenses are not activated until the first activation session code is retrieved.
    ''' If this is missing, therefore InstallationID as empty, then this is still a trial license
    ''' that has not yet been activated.
    ''' </summary>

    Private ReadOnly Property IsTrial() As Boolean
        Get
            Return InstallationID = ""
        End Get
    End Property

    ''' <summary>
    ''' Validation is done in several parts as detailed in the actual functions
    ''' </summary>

    Public Function IsValid() As Boolean

        ' This vaalidation checks the system clock to make sure that it has not set back by a 
        ' perpetual user in an attempt to get extra functionality.  This still occurs in rare instances.
        Dim ClockValidation As New SystemClockValidation
        If Not ClockValidation.Validate Then
            LastError = ClockValidation.LastError
            ValretroLogAppend($"Clock Validation Failed, Error = {LastError}", False)
            Return False
        Else
            ValretroLogAppend("Clock Validation Passed", False)
        End If

        ' Now use a different method to detect if a user has changed the clock:
        ' the license must not have been updated in the future.
        If DateTime.UtcNow.Subtract(LastUpdated).TotalMilliseconds < 1 Then
            LastError = New LicenseError(9301)
            ValretroLogAppend($"Clock Tampering Failed, Error = {LastError}", False)
            Return False
        Else
            ValretroLogAppend("Clock Tampering Passed", False)
        End If

        ' Here we are checking for (1) currently identifiers = authorized identifiers,
        ' (2) that the identifiers have not changed by one of the correct values, or
        ' (3) that we still have enough to call the license is OK.
        If Not ValidateIdentifiers() Then
            ValretroLogAppend($"Identifiers Validation Failed, Error = {LastError}", False)
            Return False
        Else
            ValretroLogAppend("Identifiers Validation Passed", False)
        End If

        ' If an effective end date is not set, we check if the license is expired.  This routine is
        ' insufficient for perpetual licenses where the effective end date will be set.
        Dim ELicenseDateValidation As New LicenseEffectiveDateValidation(Me)
        If Not ELicenseDateValidation.Validate Then
            LastError = ELicenseDateValidation.LastError
            ValretroLogAppend($"Effective Date Validation Failed, Error = {LastError}", False)
            Return False
        Else
            ValretroLogAppend("Effective Date Validation Passed", False)
        End If

        ' This performs the bulk of the security checking and must be connected to the web.  Can be avoided 
        ' either during store development or when software updates are due.
        If Not IsTrial AndAlso IsRefreshLicenseAttemptDue AndAlso Not RefreshLicense() Then
            ValretroLogAppend("   RefreshLicense = False", False)
            Return False
        End If

        ' Everything was successful.
        Return True
    End Function

    Private Function ValidateIdentifiers() As Boolean
        Dim ExistsNicIdentifier As Boolean = False
        Dim ExistsComputerNameIdentifier As Boolean = False
        Dim ExistsVolumeSerialIdentifier As Boolean = False
        Dim ExistsBiosUuidIdentifier As Boolean = False
        Dim NumberProcessorIdentifiers As Integer = 0
        Dim ProcessorValid As Boolean = False

        ' Check if current identifiers (i.e. hard disk, processor, etc..) are in
        ' the list of authorized identifiers
        For Each authorizedIdentifier In AuthorizedIdentifiers
            Dim currentIdentifier = CurrentIdentifiers.FirstOrDefault(Function(i) i.Equals(authorizedIdentifier))

            If currentIdentifier IsNot Nothing Then
                Select Case authorizedIdentifier.Type
                    Case "NicIdentifier"
                        ExistsNicIdentifier = True
                    Case "ComputerNameIdentifier"
                        ExistsComputerNameIdentifier = True
                    Case "HardDiskVolumeSerialIdentifier"
                        ExistsVolumeSerialIdentifier = True
                    Case "BiosUuidIdentifier"
                        ExistsBiosUuidIdentifier = True
                    Case "ProcessorNameIdentifier", "ProcessorVendorIdentifier", "ProcessorVersionIdentifier"
                        NumberProcessorIdentifiers += 1
                End Select
            End If
        Next

        If (NumberProcessorIdentifiers >= 3) Then ProcessorValid = True

        If (ExistsVolumeSerialIdentifier = False Or
            ExistsNicIdentifier = False Or
            ExistsComputerNameIdentifier = False) Then

            LastError = New LicenseError(9400)
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region " Trial Routines "

    Private Function CreateFreshTrial() As Boolean
        Dim AliasesChecked, AliasesValid As Integer
        Dim AliasCount, WrittenCount As Integer

        ' Check for recent alias and load it
        CheckAliases(AliasesChecked, AliasesValid)
        Dim LastAlias = LicenseAlias.GetMostCurrentAlias(Aliases)

        ' Check main license file for data if it exists
        If File.Exists(LastAlias.ToString) Then Load(LastAlias.Contents)

        ' Sometimes, a trial comes back disabled...
        If LastAlias.LastUpdated <> Nothing And Product.ProductID = AppInfo.ProductID Then
            WriteAliasToLicenseFile(LastAlias, LicenseFilePath)
            Load(LastAlias.Contents)
            WriteAliases(AliasCount, WrittenCount)
            Return True
        End If

        ' When starting a fresh trial with no license existing
        Product.ProductID = AppInfo.ProductID
        LicenseID = Nothing
        InstallationName = ""
        InstallationID = ""
        EffectiveEndDate = Date.Now.Date.AddDays(m_trialDays)
        WriteAliases(AliasCount, WrittenCount)
        If WrittenCount < 1 Then
            Return False
        Else
            Return WriteLicenseFile()
        End If
    End Function

    ''' <summary>
    ''' Used when the trial is expired by license validation routine
    ''' Actually sets EffectiveEndDate to Yesterday which forces an
    ''' immediate expire
    ''' </summary>

    Protected Function CreateExpiredTrial() As Boolean
        InstallationID = ""
        ActivationPassword = ""
        Password = ""
        LicenseID = Nothing
        Dim AliasCount, WrittenCount As Integer
        EffectiveEndDate = Date.Now.Date.AddDays(-1)
        WriteAliases(AliasCount, WrittenCount)
        If WrittenCount < 1 Then Return False Else Return WriteLicenseFile()
    End Function

#End Region

#Region " Activation / Deactivation Routines "

    ''' <summary>
    ''' This client method uses the floating license format.  Due to series of errors with this, a network enabled version should be used instead
    ''' For the initial Activation.
    ''' </summary>

    Private Function ActivateOnline() As Boolean
        Dim ActivationResults As String = ""

        Dim XmlWebService As XmlActivationService.XmlActivationService = MWebServiceHelper.CreateXmlActivationServiceObject()

        If XmlWebService Is Nothing Then
            LastError = MWebServiceHelper.LastError
            Return False

        Else
            If Not ActivateInstallationLicenseFile(LicenseID, Password, XmlWebService, ActivationResults) Then
                Return False
            Else
                If Not Load(ActivationResults) Then
                    Return False
                Else
                    Dim AliasCount, WrittenCount As Integer
                    WriteAliases(AliasCount, WrittenCount)
                    Return WriteLicenseFile()
                End If
            End If

        End If
    End Function

    Function DeactivateOnline() As Boolean

        Dim XmlWebService As XmlActivationService.XmlActivationService = MWebServiceHelper.CreateXmlActivationServiceObject()

        If XmlWebService Is Nothing Then
            LastError = MWebServiceHelper.LastError
            Return False
        Else
            Return DeactivateInstallation(XmlWebService)
        End If

    End Function

    Friend Sub ClearLicenseInfo()
        LicenseID = Nothing
        Password = ""
        Type = Nothing
        ProductOption.ProdOptionID = Nothing
        EffectiveEndDate = Today
        LicenseLevel = "Demo"
        WriteLicenseFile()
    End Sub

    Friend Sub Activate()
        Try
            If ActivateOnline() Then
                PostSingleData("Activate Online")
                SetupModules()
                ValretroLogAppend("Activate License Successful: " & "LicenseLevel: " & LicenseLevel, False)
                RegisterInfoSave()
                RemainingActivations -= 1
                WriteLicenseFile()

            ElseIf LastError.ExtendedErrorNumber = 5013 Then
                Dim errormsg As String = $"There are no remaining activations.{Environment.NewLine}" &
                                         $"{Environment.NewLine}Note: You must deactivate the license from a PC before reusing it." &
                                         $"{Environment.NewLine}{Environment.NewLine}If you feel there is some mistake or special circumstance then:" &
                                         $"{Environment.NewLine} - Email support@company.example" &
                                         $"{Environment.NewLine} - Provide the license ID {LicenseID}{Environment.NewLine}" &
                                         $" - Explain the situation."

                ValretroBox.Show(errormsg, "License Activation Unsuccessful", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                ClearLicenseInfo()

            ElseIf LastError.ExtendedErrorNumber = 5019 Then
                SecurityMessages.ExpiredLicense()
                ClearLicenseInfo()

            ElseIf LastError.ExtendedErrorNumber = 5006 Then
                Dim errormsg As String = $"The License ID {LicenseID} is Locked." &
                                         $"{Environment.NewLine}{Environment.NewLine}Please email support@company.example for assistance."
                ValretroBox.Show(errormsg, "License Locked", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                ClearLicenseInfo()

            ElseIf LastError.ExtendedErrorNumber = 5008 Then
                Dim errormsg As String = $"The License ID {LicenseID} or Password provided is invalid." &
                                         $"{Environment.NewLine}{Environment.NewLine}Please verify your License ID and/or Password and try again." &
                                         $"{Environment.NewLine}{Environment.NewLine}If you are still unable to activate please email support@company.example for assistance."
                ValretroBox.Show(errormsg, "License - Invalid Username or Password", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                ClearLicenseInfo()

            ElseIf LastError.ExtendedErrorNumber = 5010 Then
                Dim errormsg As String = $"The License ID {LicenseID} is for a different Valretro software product." &
                                         $"{Environment.NewLine}{Environment.NewLine}1. Please make sure you downloaded and installed the correct Valretro software product." &
                                         $"{Environment.NewLine}2. If you have more than 1 licensed Valretro software product, please make sure you are using the correct license number for this product." &
                                         $"{Environment.NewLine}{Environment.NewLine}Please email support@company.example for assistance."
                ValretroBox.Show(errormsg, "Incorrect Valretro Software Product License", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
                ClearLicenseInfo()

            Else
                ValretroLogAppend($"Activate License Failed: Error({LastError.ErrorNumber}:{LastError.ExtendedErrorNumber}) = {LastError.ErrorString}", False)
                PostSingleData($"Activation Failed {LastError.ErrorNumber}:{LastError.ExtendedErrorNumber}:{LastError.ErrorString}")
                SecurityMessages.UnkownError(LastError)
                ClearLicenseInfo()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DeactivateSuccessfull()
        ClearLicenseInfo()
        RemoveLicenseRegistry()
        PostSingleData("Deactivate Online")
        WriteLicenseFile()
        RemainingActivations += 1
        ValretroBox.Show("The license has been deactivated successfully.", "License Deactivation Successful",
                  MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.None, "Yes", "No", "Cancel")

    End Sub

    Public Sub Deactivate()

        If DeactivateOnline() Then
            DeactivateSuccessfull()

        ElseIf LastError.ErrorNumber = 9102 AndAlso LastError.ExtendedErrorNumber = 5016 Then
            ' 9102 = ValidationResultType.MaximumNumberOfDeactivationsExceeded
            ' 5016 = WebServiceCallResult.MaxDeactivationsExceeded 

            DeactivateSuccessfull()

        ElseIf LastError.ErrorNumber = 9009 Then
            DeactivateSuccessfull()

        ElseIf LastError.ExtendedErrorNumber = 5018 Then
            Dim errormsg As String = $"There are no remaining deactivations, a maximum of 6 are allowed per year.{Environment.NewLine}" &
                                          $"{Environment.NewLine}If you feel there is some mistake or special circumstance then:" &
                                          $"{Environment.NewLine} - Email support@company.example" &
                                          $"{Environment.NewLine} - Provide the license ID {LicenseID}{Environment.NewLine}" &
                                          $" - Explain the situation"

            ValretroBox.Show(errormsg, "License Deactivation Unsuccessful", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")

        Else
            PostSingleData("Deact Failed" & LastError.ExtendedErrorNumber.ToString)
            Dim errormsg As String = $"The license was not successfully deactivated." &
                                     $"{Environment.NewLine}{Environment.NewLine}Error ({LastError.ErrorNumber}):  {LastError.ErrorString}{Environment.NewLine}" &
                                     $"Extended Error ({LastError.ExtendedErrorNumber}):  {LicenseError.GetWebServiceErrorMessage(LastError.ExtendedErrorNumber)}" &
                                     $"{Environment.NewLine}{Environment.NewLine}{Environment.NewLine}Email support@company.example" &
                                          $"{Environment.NewLine} - Provide the license ID {LicenseID}{Environment.NewLine}" &
                                          $" - Explain the situation"

            ValretroBox.Show(errormsg, "License Deactivation Failed", MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.None, "Yes", "No", "Cancel")
        End If

    End Sub

#End Region

#Region " Update Routines "

    ''' <summary>
    ''' Updates License including InstallationID, ProdOptionID, ActivationPassword, ExtendedExpirationDate
    ''' </summary>

    Public Function RefreshLicense() As Boolean
        Dim XmlWebService As XmlLicenseFileService.XmlLicenseFileService = MWebServiceHelper.CreateXmlLicenseFileServiceObject()

        If XmlWebService Is Nothing Then
            LastError = MWebServiceHelper.LastError
            ValretroLogAppend("RefreshLicense: Error " & LastError?.ToString & "  --> Return False from Subroutine RefreshLicense", False)
            Return False

        Else
            Dim LicenseXml As String = ""
            If Not MyBase.RefreshLicense(XmlWebService, LicenseXml) Then
                ' If security error preventing further session codes, then force expiration
                If LastError.ErrorNumber.In(9009) OrElse
                       LastError.ExtendedErrorNumber.In(5010, 5015, 5016, 5017) Then
                    CreateExpiredTrial()
                    ValretroLogAppend("RefreshLicense: Error " & Str(LastError.ExtendedErrorNumber) & "  --> Create Expired Trial", False)
                End If
                Return False

            ElseIf Not Load(LicenseXml) Then
                Return False

            Else
                Dim AliasCount, WrittenCount As Integer
                WriteAliases(AliasCount, WrittenCount)
                Dim FileSaved As Boolean = WriteLicenseFile()

                ValretroLogAppend("RefreshLicense: WriteAliases " & LicenseFilePath, False)
                Return FileSaved
            End If
        End If
    End Function

    Friend Sub InfoCheckUpdate()
        Try
            If LicenseID = Nothing Then
                ValretroLogAppend("GetInfoCheck: License.ID = " & LicenseID.ToString, False)
                ValretroLogAppend("GetInfoCheck: License.Password = " & If(String.IsNullOrEmpty(Password), "", "********"), False)
                ValretroLogAppend("GetInfoCheck: (Function exit)", False)
                Exit Sub
            ElseIf MWebServiceHelper.IsInternetLive = False Then
                ValretroLogAppend("GetInfoCheck: Internet = False", False)
                ValretroLogAppend("GetInfoCheck: (Function exit)", False)
                Exit Sub
            End If

            Dim XmlWebService = MWebServiceHelper.CreateXmlLicenseServiceObject
            Dim InfoCheck As New XmlLicenseService.InfoCheck(XmlWebService) With {.LicenseID = LicenseID, .Password = Password}

            If InfoCheck.CallWebService Then
                ProductOption.ProdOptionID = InfoCheck.ProdOptionID
                Product.ProductName = InfoCheck.ProductName
                Dim CustomerID As Integer = InfoCheck.CustomerID
                If CustomerID > 0 Then
                    Customer.FirstName = InfoCheck.FirstName
                    Customer.LastName = InfoCheck.LastName
                    Customer.CustomerID = InfoCheck.CustomerID
                    Customer.CompanyName = InfoCheck.Company
                    Customer.Email = InfoCheck.Email
                    Customer.Phone = InfoCheck.Phone
                    Customer.Address1 = InfoCheck.Address1
                    Customer.Address2 = InfoCheck.Address2
                    Customer.City = InfoCheck.City
                    Customer.StateProvince = InfoCheck.StateProvince
                    Customer.PostalCode = InfoCheck.PostalCode
                    Customer.Country = InfoCheck.Country
                End If
                RemainingActivations = InfoCheck.RemainingActivations
                RemainingDeactivations = InfoCheck.RemainingDeactivations
                EffectiveEndDate = InfoCheck.DownloadExpiration
                Status = InfoCheck.LicenseStatus
            Else
                ValretroLogAppend("GetInfoCheck: CallWebService Failed", False)
                Status = WebServiceCall.SOLOServerLicenseStatus.None
            End If
            WriteLicenseFile()
        Catch
            ValretroLogAppend("GetInfoCheck: Failed Exception", False)
        End Try
    End Sub

#End Region

End Class
End Namespace
