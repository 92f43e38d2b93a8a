Imports com.softwarekey.Client.Licensing

''' <summary>
''' What the licence objects are built with: the encryption key and the computer identifiers a
''' licence is bound to (the three that UnmanagedLicense.ValidateIdentifiers requires).
''' </summary>
Public NotInheritable Class LicenseConfiguration
    Public Shared ReadOnly Property EncryptionKey As New EncryptionKey
    Public Shared ReadOnly Property SystemIdentifierAlgorithms As New List(Of SystemIdentifierAlgorithm) From {
        New SystemIdentifierAlgorithm("NicIdentifier"),
        New SystemIdentifierAlgorithm("ComputerNameIdentifier"),
        New SystemIdentifierAlgorithm("HardDiskVolumeSerialIdentifier")}
End Class

''' <summary>
''' The stored licence type. ProprietaryTesting is the manually activated licence (LicenseModule.ManualActivation).
''' </summary>
Public Enum LicenseType
    nonProprietary = 0
    ProprietaryTesting = 3
End Enum
