' Stand-in for the SoftwareKey licensing client (com.softwarekey.Client.Licensing), written from the
' members ZalsaDex calls. There is no licence server behind it: every server call is refused, no
' licence file, alias or response is ever accepted, nothing validates and no key is made. The
' objects keep only what the caller gives them.
Imports Microsoft.Win32

Namespace com.softwarekey.Client.Licensing

    Public Class LicenseError
        ''' <summary>The one error number this stand-in reports: the licence server refused.</summary>
        Public Const Refused As Integer = 9900

        Public ReadOnly Property ErrorNumber As Integer
        Public ReadOnly Property ExtendedErrorNumber As Integer
        Public ReadOnly Property ErrorString As String

        Public Sub New(errorNumber As Integer)
            Me.New(errorNumber, 0, If(errorNumber = 0, "", $"Licence error {errorNumber}."))
        End Sub

        Friend Sub New(errorNumber As Integer, extendedErrorNumber As Integer, errorString As String)
            _ErrorNumber = errorNumber
            _ExtendedErrorNumber = extendedErrorNumber
            _ErrorString = errorString
        End Sub

        Friend Shared Function RefusedBecause(reason As String) As LicenseError
            Return New LicenseError(Refused, 0, $"{reason} (no licence server is available to this build; every request is refused).")
        End Function

        Public Shared Function GetWebServiceErrorMessage(extendedErrorNumber As Integer) As String
            Return If(extendedErrorNumber = 0, "No response from the licence server.", $"Licence server error {extendedErrorNumber}.")
        End Function

        Public Overrides Function ToString() As String
            Return $"({ErrorNumber}:{ExtendedErrorNumber}) {ErrorString}"
        End Function
    End Class

    ''' <summary>Holds no key material: this stand-in encrypts, decrypts and signs nothing.</summary>
    Public Class EncryptionKey
        Public ReadOnly Property LastError As New LicenseError(0)
    End Class

    Public Class SystemIdentifierAlgorithm
        Public Sub New(type As String)
        End Sub
    End Class

    Public Class SystemIdentifier
        Public Property Type As String
    End Class

    Public Class LicenseProduct
        Public Property ProductID As Integer
        Public Property ProductName As String = ""
    End Class

    Public Class LicenseProductOption
        Public Property ProdOptionID As Integer
    End Class

    Public Class LicenseCustomer
        Public Property CustomerID As Integer
        Public Property FirstName As String = ""
        Public Property LastName As String = ""
        Public Property CompanyName As String = ""
        Public Property Email As String = ""
        Public Property Phone As String = ""
        Public Property Address1 As String = ""
        Public Property Address2 As String = ""
        Public Property City As String = ""
        Public Property StateProvince As String = ""
        Public Property PostalCode As String = ""
        Public Property Country As String = ""
    End Class

    ''' <summary>A stored copy of the licence. The stand-in can read none, so Contents stays empty.</summary>
    Public MustInherit Class LicenseAlias
        Public ReadOnly Property Contents As String = ""
        Public ReadOnly Property LastUpdated As Date

        Public Shared Function GetMostCurrentAlias(aliases As IEnumerable(Of LicenseAlias)) As LicenseAlias
            Return aliases.OrderByDescending(Function(a) a.LastUpdated).FirstOrDefault()
        End Function
    End Class

    Public Class LicenseFileSystemAlias
        Inherits LicenseAlias
        Private ReadOnly Path As String
        ''' <summary>
        ''' The key and encrypted flag are ignored, and the file at path is never read.
        ''' </summary>
        Public Sub New(path As String, key As EncryptionKey, encrypted As Boolean)
            Me.Path = path
        End Sub
        Public Overrides Function ToString() As String
            Return Path
        End Function
    End Class

    Public Class LicenseWindowsRegistryAlias
        Inherits LicenseAlias
        Private ReadOnly KeyPath As String
        Private ReadOnly Hive As RegistryHive
        Private ReadOnly ValueName As String
        Public Sub New(keyPath As String, key As EncryptionKey, encrypted As Boolean, hive As RegistryHive, valueName As String)
            Me.KeyPath = keyPath
            Me.Hive = hive
            Me.ValueName = valueName
        End Sub
        ''' <summary>Removes the registry value a real client may have left.</summary>
        Public Function DeleteAlias() As Boolean
            Try
                Using Key = RegistryKey.OpenBaseKey(Hive, RegistryView.Default).OpenSubKey(KeyPath, True)
                    Key?.DeleteValue(ValueName, False)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        Public Overrides Function ToString() As String
            Return $"{Hive}\{KeyPath}\{ValueName}"
        End Function
    End Class

    Public Class WritableLicense
        ''' <summary>
        ''' The key, encrypted, signed and algorithms arguments are ignored; only the product ID and
        ''' installation name are kept.
        ''' </summary>
        Public Sub New(key As EncryptionKey, encrypted As Boolean, signed As Boolean, productID As Integer, installationName As String, algorithms As IEnumerable(Of SystemIdentifierAlgorithm))
            Product.ProductID = productID
            Me.InstallationName = installationName
        End Sub

        Public Property LastError As New LicenseError(0)
        Public Overridable Property LicenseID As Integer
        Public Property InstallationID As String = ""
        Public Property InstallationName As String = ""
        Public Property ActivationPassword As String = ""
        Public Property EffectiveEndDate As Date
        Public Property SignatureDate As Date
        Public Property LastUpdated As Date
        Public Property UserDefinedString1 As String = ""
        Public Property UserDefinedString2 As String = ""
        Public Property UserDefinedString3 As String = ""
        Public Property UserDefinedString4 As String = ""
        Public Property UserDefinedNumber2 As Integer
        Public Property QuantityOrdered As Integer
        Public Property CurrentSessionCode As String = ""
        Public ReadOnly Property Product As New LicenseProduct
        Public ReadOnly Property ProductOption As New LicenseProductOption
        Public ReadOnly Property Customer As New LicenseCustomer
        Public ReadOnly Property AuthorizedIdentifiers As New List(Of SystemIdentifier)
        ''' <summary>Empty: the stand-in reads no identifiers of this computer.</summary>
        Public ReadOnly Property CurrentIdentifiers As New List(Of SystemIdentifier)
        Public ReadOnly Property Aliases As New List(Of LicenseAlias)

        Private Function Fail(reason As String) As Boolean
            LastError = LicenseError.RefusedBecause(reason)
            Return False
        End Function

        Public Sub AddAlias([alias] As LicenseAlias)
            Aliases.Add([alias])
        End Sub
        ''' <summary>
        ''' Every alias counts as checked and none as valid, because no alias content can be read
        ''' here.
        ''' </summary>
        Public Sub CheckAliases(ByRef checkedCount As Integer, ByRef validCount As Integer)
            checkedCount = Aliases.Count
            validCount = 0
        End Sub
        Public Sub WriteAliases(ByRef aliasCount As Integer, ByRef writtenCount As Integer)
            aliasCount = Aliases.Count
            writtenCount = 0
            Fail("The licence aliases were not written: there is no key to encrypt them with")
        End Sub
        Public Function WriteAliasToLicenseFile([alias] As LicenseAlias, path As String) As Boolean
            Return Fail("The licence alias was not written")
        End Function

        ''' <summary>
        ''' A missing file and an existing one both fail; only the reason text in LastError tells
        ''' the two apart.
        ''' </summary>
        Public Function LoadFile(path As String) As Boolean
            Return Fail(If(IO.File.Exists(path), "The licence file could not be verified", "The licence file does not exist"))
        End Function
        Public Function Load(xml As String) As Boolean
            Return Fail("The licence could not be verified")
        End Function
        Public Function WriteLicenseFile(path As String) As Boolean
            Return Fail("The licence file was not written: there is no key to sign it with")
        End Function

        Public Function ActivateInstallationLicenseFile(licenseID As Integer, password As String, service As Object, ByRef licenseXml As String) As Boolean
            licenseXml = ""
            Return Fail("Activation was refused")
        End Function
        Public Function DeactivateInstallation(service As Object) As Boolean
            Return Fail("Deactivation was refused")
        End Function
        Public Function RefreshLicense(service As Object, ByRef licenseXml As String) As Boolean
            licenseXml = ""
            Return Fail("The licence refresh was refused")
        End Function

        Public Sub ResetSessionCode()
            CurrentSessionCode = ""
        End Sub
        Public Function GetActivationInstallationLicenseFileRequest(licenseID As Integer, password As String) As String
            Fail("No manual activation request can be made")
            Return ""
        End Function
        Public Function GetDeactivateInstallationRequest() As String
            Fail("No manual deactivation request can be made")
            Return ""
        End Function
        Public Function ProcessActivateInstallationLicenseFileResponse(response As String, ByRef errorMessage As String) As Boolean
            Fail("The activation code was not accepted")
            errorMessage = LastError.ErrorString
            Return False
        End Function
        Public Function ProcessDeactivateInstallationResponse(response As String) As Boolean
            Return Fail("The deactivation code was not accepted")
        End Function
    End Class

    Public Class SystemClockValidation
        ''' <summary>
        ''' The refusal is stored when the object is created, before Validate runs, and Validate
        ''' returns False even when the clock is correct, whereas the real check passes when the
        ''' clock is in order.
        ''' </summary>
        Public ReadOnly Property LastError As LicenseError = LicenseError.RefusedBecause("The system clock could not be validated")
        Public Function Validate() As Boolean
            Return False
        End Function
    End Class

    Public Class LicenseEffectiveDateValidation
        Public ReadOnly Property LastError As LicenseError = LicenseError.RefusedBecause("The licence dates could not be validated")
        Public Sub New(license As WritableLicense)
        End Sub
        Public Function Validate() As Boolean
            Return False
        End Function
    End Class

    ''' <summary>Detects nothing: reports no virtual machine.</summary>
    Public Class VirtualMachineValidation
        Public Enum VirtualMachineType
            None = 0
            Parallels
        End Enum
        Public ReadOnly Property IsVirtual As Boolean = False
        Public ReadOnly Property Type As VirtualMachineType = VirtualMachineType.None
    End Class

End Namespace
